''' <summary>
''' Holds a pattern's settings in public fields, marked serializable so .NET serializers can save
''' and restore whole instances.
''' </summary>
<Serializable()>
Public Class CreatePatternSerialized
    Public Type As String
    Public Value As String
    Public cochedradio As String

    Public number1 As Integer
    Public number2 As Integer
    Public number3 As Integer
    Public numDepart As Integer
    Public numFin As Integer
    Public numIndex As Integer
    Public number As Integer

    Public characere As String
    Public oldCarac As String
    Public NewCarac As String

    ''' <summary>
    ''' Unset flags default to False, and unset integers default to zero.
    ''' </summary>
    Public excFirst As Boolean
    Public excLast As Boolean

    Public index As Integer
    Public comboindex As Integer
    Public conditionNumber As Integer
End Class

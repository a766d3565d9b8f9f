''' <summary>
''' Keeps one lazily created instance, returned by GetInstance; the private constructor prevents any
''' other.
''' </summary>
Public Class clCollection
    Implements ICollection

    Private Shared instance As clCollection
    Private Sub New()
    End Sub
    Friend Shared Function GetInstance() As clCollection
        If instance Is Nothing Then instance = New clCollection()
        Return instance
    End Function
End Class

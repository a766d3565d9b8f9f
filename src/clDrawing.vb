Imports System.Drawing

''' <summary>
''' A single shared instance, created on the first GetInstance call; the private constructor keeps
''' other code from making more.
''' </summary>
Public Class clDrawing
    Implements IDrawing

    Private Shared instance As clDrawing
    Private Sub New()
    End Sub
    Friend Shared Function GetInstance() As clDrawing
        If instance Is Nothing Then instance = New clDrawing()
        Return instance
    End Function

    ''' <summary>
    ''' Converts through millimetres: the input is multiplied into mm, then divided by the target's
    ''' factor. Example: 72 Point × 0.3527778 = 25.4 mm, and 25.4 / 25.4 = 1 Inch. Pixel or World on
    ''' either side returns -1, as does any exception. _Digit 0 or above rounds the result.
    ''' </summary>
    Public Function ConvertGraphicsUnit(_Value As Double, _FromUnit As GraphicsUnit, _ToUnit As GraphicsUnit, Optional _Digit As Integer = -1) As Double Implements IDrawing.ConvertGraphicsUnit
        Try
            ' Conversion des entrées en millimètres
            Select Case _FromUnit
                Case GraphicsUnit.Display
                    ' Display is taken as 1/100 inch (0.254 mm), Document as 1/300 inch (25.4/300
                    ' ≈ 0.0846667 mm) and Point as 1/72 inch (25.4/72 ≈ 0.3527778 mm).
                    _Value *= 0.254
                Case GraphicsUnit.Document
                    _Value *= 0.08466666666666667
                Case GraphicsUnit.Inch
                    _Value *= 25.4
                Case GraphicsUnit.Millimeter
                    _Value = _Value
                Case GraphicsUnit.Pixel
                    Return -1 '? 96e pouce = 1 pixel
                Case GraphicsUnit.Point
                    _Value *= 0.35277777777777775
                Case GraphicsUnit.World
                    Return -1
            End Select

            Select Case _ToUnit
                Case GraphicsUnit.Display
                    _Value /= 0.254
                Case GraphicsUnit.Document
                    _Value /= 0.08466666666666667
                Case GraphicsUnit.Inch
                    _Value /= 25.4
                Case GraphicsUnit.Millimeter
                    _Value = _Value
                Case GraphicsUnit.Pixel
                    Return -1 '? 96e pouce = 1 pixel
                Case GraphicsUnit.Point
                    _Value /= 0.35277777777777775
                Case GraphicsUnit.World
                    Return -1
            End Select
            ' Math.Round accepts 0 to 15 digits; a larger _Digit throws, and the catch turns that
            ' into -1.
            If _Digit > -1 Then Return Math.Round(_Value, _Digit)
            Return _Value
        Catch ex As Exception
            Return -1
        End Try
    End Function
End Class

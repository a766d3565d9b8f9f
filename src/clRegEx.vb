Imports System.Text.RegularExpressions

Public Class clRegEx
    Implements IRegEx

    Private Shared instance As clRegEx
    Private Sub New()
    End Sub
    Friend Shared Function GetInstance() As clRegEx
        If instance Is Nothing Then instance = New clRegEx()
        Return instance
    End Function

    ''' <summary>
    ''' True for a path of this system or a Windows drive path; False for an empty text and for a
    ''' path holding a character that no path can hold (&lt; &gt; " | ? *, control characters, or a
    ''' colon other than the drive's).
    ''' </summary>
    Public Function IsCorrectPathName(_Path As String) As Boolean Implements IRegEx.IsCorrectPathName
        If String.IsNullOrEmpty(_Path) Then Return False
        Return Regex.IsMatch(_Path, "^([a-zA-Z]:)?[^<>:""|?*\x00-\x1F]+$")
    End Function
End Class

Imports System.Windows.Forms

Namespace FolderSelect
''' <summary>
''' Lets the user choose a folder: hands on to WinForms' FolderBrowserDialog.
''' </summary>
Public Class FolderSelectDialog

    Public Property Title As String = ""
    Public Property InitialDirectory As String = ""

    ''' <summary>
    ''' The folder chosen, once ShowDialog has returned True.
    ''' </summary>
    Public Property FileName As String = ""

    Public Function ShowDialog() As Boolean
        Return ShowDialog(IntPtr.Zero)
    End Function

    Public Function ShowDialog(ByVal hWndOwner As IntPtr) As Boolean
        Using _Dialog As New FolderBrowserDialog With {.Description = Title, .SelectedPath = InitialDirectory}
            Dim _Owner As IWin32Window = If(hWndOwner = IntPtr.Zero, Nothing, New WindowWrapper(hWndOwner))
            If _Dialog.ShowDialog(_Owner) <> DialogResult.OK Then Return False
            FileName = _Dialog.SelectedPath
            Return True
        End Using
    End Function

End Class
End Namespace

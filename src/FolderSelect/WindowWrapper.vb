Imports System.Windows.Forms

Namespace FolderSelect
''' <summary>
''' Exposes a raw window handle as an IWin32Window so it can serve as the owner for Windows Forms
''' dialogs.
''' </summary>
Public Class WindowWrapper
    Implements IWin32Window

    Public Sub New(ByVal handle As IntPtr)
        _hwnd = handle
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements _
            System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property

    Private _hwnd As IntPtr

End Class
End Namespace

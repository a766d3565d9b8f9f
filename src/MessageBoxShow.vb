Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' A message box with a "don't show this message again" check box. A ticked box remembers the
''' answer in the application's DataSettings, one key per message, which DontShowMessages lists
''' and releases.
''' </summary>
Public Class MessageBoxShow

    Friend Const KeyPrefix As String = "DontShow"

    Private pDataSettings As IDataSettings
    Private pKey As String

#Region "Initialisation"
    ''' <summary>
    ''' When this message of this application was hidden, _Result is set to the remembered answer,
    ''' and the caller shows nothing.
    ''' </summary>
    Public Sub New(ByVal _Text As String, ByVal _Buttons As MessageBoxButtons, ByVal _Icons As MessageBoxIcon, ByRef _Result As DialogResult,
                   ByVal _Application As String, ByVal _ApplicationVersion As String, ByVal _Hyperlink As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Text = _Application
        swflMessage.Text = _Text
        swfllHyperlink.Text = _Hyperlink
        swfllHyperlink.Visible = Not String.IsNullOrEmpty(_Hyperlink)
        swfpbIcon.Image = GetIconImage(_Icons)
        For Each _DialogResult As DialogResult In GetDialogResults(_Buttons)
            swfflpButtons.Controls.Add(New Button With {.Name = "swfb" & _DialogResult.ToString(), .DialogResult = _DialogResult})
        Next

        ' Element names can't hold any text, so a message's key is made from its hash.
        Using _MD5 As MD5 = MD5.Create()
            pKey = KeyPrefix & BitConverter.ToString(_MD5.ComputeHash(Encoding.UTF8.GetBytes(_Text))).Replace("-", "")
        End Using
        pDataSettings = DataSettings.LoadDataSettings(_ApplicationVersion, _Application)
        Dim _Remembered As String = pDataSettings.GetXMLSetting(pKey, pKey & ".Result", "")
        If _Remembered <> "" Then _Result = CType(CInt(_Remembered), DialogResult)
    End Sub
#End Region

    ''' <summary>
    ''' The buttons of _Buttons, in the order MessageBox shows them; a FlowLayoutPanel from right
    ''' to left shows the last one rightmost.
    ''' </summary>
    Private Shared Function GetDialogResults(ByVal _Buttons As MessageBoxButtons) As DialogResult()
        Select Case _Buttons
            Case MessageBoxButtons.OKCancel
                Return {DialogResult.Cancel, DialogResult.OK}
            Case MessageBoxButtons.AbortRetryIgnore
                Return {DialogResult.Ignore, DialogResult.Retry, DialogResult.Abort}
            Case MessageBoxButtons.YesNoCancel
                Return {DialogResult.Cancel, DialogResult.No, DialogResult.Yes}
            Case MessageBoxButtons.YesNo
                Return {DialogResult.No, DialogResult.Yes}
            Case MessageBoxButtons.RetryCancel
                Return {DialogResult.Cancel, DialogResult.Retry}
            Case Else
                Return {DialogResult.OK}
        End Select
    End Function

    Private Shared Function GetIconImage(ByVal _Icons As MessageBoxIcon) As Image
        Select Case _Icons
            Case MessageBoxIcon.Error
                Return SystemIcons.Error.ToBitmap()
            Case MessageBoxIcon.Question
                Return SystemIcons.Question.ToBitmap()
            Case MessageBoxIcon.Warning
                Return SystemIcons.Warning.ToBitmap()
            Case MessageBoxIcon.Information
                Return SystemIcons.Information.ToBitmap()
            Case Else
                Return Nothing
        End Select
    End Function

    Private Sub MessageBoxShow_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        swfcbDontShowAgain.Text = IoCServiceLocator.pStandardTranslator.Traduction("MessageBoxShow.swfcbDontShowAgain.Text")
        For Each _Button As Button In swfflpButtons.Controls
            _Button.Text = IoCServiceLocator.pStandardTranslator.Traduction("MessageBoxShow." & _Button.DialogResult.ToString())
        Next
    End Sub

    ''' <summary>
    ''' With the box ticked, the answer is remembered with the message's text.
    ''' </summary>
    Private Sub MessageBoxShow_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If Not swfcbDontShowAgain.Checked OrElse DialogResult = DialogResult.None Then Return
        pDataSettings.SaveXMLSetting(pKey, pKey & ".Text", swflMessage.Text)
        pDataSettings.SaveXMLSetting(pKey, pKey & ".Result", CStr(CInt(DialogResult)))
    End Sub

    Private Sub swfllHyperlink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles swfllHyperlink.LinkClicked
        Process.Start(swfllHyperlink.Text)
    End Sub

End Class

Public Class InputBoxMessage

    Private pApplicationName As String
    Private pMessage As String
    Public pReply As String = String.Empty

#Region "Initialisation"
    Public Sub New(ByVal _Message As String, ByVal _Reply As String, ByVal _Title As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = _Title
        swflMessage.Text = _Message
        swftbInput.Text = _Reply
    End Sub
#End Region

    ''' <summary>
    ''' Sauvegarde le résultat de l'inputbox dans pReply
    ''' pour pouvoir être exploitable par l'application appelante.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles swfbOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        pReply = swftbInput.Text
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles swfbCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        pReply = String.Empty
        Me.Close()
    End Sub

    Private Sub InputBox_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        swfbOK.Text = IoCServiceLocator.pStandardTranslator.Traduction("msg004")
        swfbCancel.Text = IoCServiceLocator.pStandardTranslator.Traduction("msg005")
    End Sub
End Class

Namespace RdForms
''' <summary>
''' Password dialog: the caller gets DialogResult OK only when the typed text equals the decoded
''' stored password, while Cancel returns Cancel.
''' </summary>
Public Class swfformPassword

#Region "Declaration des variables globales"
    Private _RdMyCAD As clmyCAD

    ''' <summary>
    ''' Version key that OK_Click passes to LoadDataSettings to find the settings file holding the
    ''' stored password.
    ''' </summary>
    Private _Version As String
#End Region

#Region "Propertys"
#End Region

    ''' <summary>
    ''' Initialise une nouvelle instance de la classe
    ''' swfformPassword
    ''' </summary>
    Sub New(ByVal _Version As String)

        ' The Catch only rethrows, so a failure in the singleton lookup or in designer
        ' initialisation reaches whoever constructs the dialog.
        Try

            Me._Version = _Version
            _RdMyCAD = clmyCAD.GetInstance

            ' Cet appel est requis par le concepteur Windows Form.
            InitializeComponent()

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click

        Try

            Dim oDataSettings As IDataSettings = Nothing
            ' Settings are loaded afresh on each click rather than kept in a field.
            oDataSettings = DataSettings.LoadDataSettings(_Version, "myCADpassport", False, MyProductType.MYCADTOOLS)
            ' Returns the given default when the Settings entry is absent.
            Dim sPassword As String = oDataSettings.GetXMLSetting("Settings", "swfTbPasswordTools.Text", "")

            ' The stored value is kept encoded, so it goes through DecodingText before being
            ' compared with the typed text.
            If PasswordTextBox.Text <> DecodingText(sPassword, "OL") Then
                ShowMessage(IoCServiceLocator.pStandardTranslator.Traduction("msgPassword"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Me, "myCADtools")
                ' On mismatch the field is cleared and refocused and the dialog stays open without
                ' setting DialogResult.
                PasswordTextBox.Text = ""
                PasswordTextBox.Focus()
                Exit Sub
            End If

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' Errors such as settings that cannot be loaded are only logged, which leaves the
            ' dialog open.
            pRdStandardFileLogger.Err(ex)
        End Try

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Try

            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
            pRdStandardFileLogger.Err(ex)
        End Try

    End Sub

    Private Sub swfformPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            ' Captions come from the translator at Load, replacing the designer texts with the
            ' current language.
            swflPassWord.Text = IoCServiceLocator.pStandardTranslator.Traduction("swflPassWord.Text")

            ' pour la form
            Me.Text = IoCServiceLocator.pStandardTranslator.Traduction("swfformPassword.Text")

        Catch ex As Exception
            pRdStandardFileLogger.Err(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the owner's TopMost while the MessageBox is shown so the box is not hidden behind it,
    ''' then puts back the saved value; an empty Title becomes RdStandard.
    ''' </summary>
    Private Function ShowMessage(ByVal Text As String, ByVal Buttons As MessageBoxButtons, ByVal Icons As MessageBoxIcon, Optional ByVal oForm As System.Windows.Forms.Form = Nothing, Optional ByVal Title As String = "") As System.Windows.Forms.DialogResult

        Try

            Dim mTopMost As Boolean
            If Not oForm Is Nothing Then
                mTopMost = oForm.TopMost
                oForm.TopMost = False
            End If

            If Title = "" Then Title = "RdStandard"
            Dim oDialogResult As System.Windows.Forms.DialogResult = MessageBox.Show(Text, Title, Buttons, Icons)

            If Not oForm Is Nothing Then oForm.TopMost = mTopMost
            Return oDialogResult

        Catch
            Throw
        End Try

    End Function

End Class
End Namespace

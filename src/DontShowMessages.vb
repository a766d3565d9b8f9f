''' <summary>
''' Lists the messages hidden for an application through MessageBoxShow, and shows the ticked
''' ones again by releasing what MessageBoxShow remembered for them.
''' </summary>
Public Class DontShowMessages

    Private pDataSettings As IDataSettings
    ' The key of each listed message, in the list's order.
    Private pKeys As New List(Of String)

#Region "Initialisation"
    Public Sub New(ByVal _ApplicationName As String, ByVal _ApplicationVersion As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        pDataSettings = DataSettings.LoadDataSettings(_ApplicationVersion, _ApplicationName)
        For Each _Key As String In pDataSettings.GetXMLKeys()
            If _Key.StartsWith(MessageBoxShow.KeyPrefix) Then
                pKeys.Add(_Key)
                swfclbMessages.Items.Add(pDataSettings.GetXMLSetting(_Key, _Key & ".Text", ""))
            End If
        Next
    End Sub
#End Region

    Private Sub swfbShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles swfbShow.Click
        For i As Integer = swfclbMessages.Items.Count - 1 To 0 Step -1
            If swfclbMessages.GetItemChecked(i) Then
                pDataSettings.SuppressXMLKey(pKeys(i))
                pKeys.RemoveAt(i)
                swfclbMessages.Items.RemoveAt(i)
            End If
        Next
    End Sub

    Private Sub DontShowMessages_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = IoCServiceLocator.pStandardTranslator.Traduction("DontShowMessages.Text")
        swfbShow.Text = IoCServiceLocator.pStandardTranslator.Traduction("DontShowMessages.swfbShow.Text")
        swfbClose.Text = IoCServiceLocator.pStandardTranslator.Traduction("DontShowMessages.swfbClose.Text")
    End Sub

End Class

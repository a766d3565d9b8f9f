''' <summary>
''' Popup form that displays a title, description and picture pushed in through write-only
''' properties that write directly into its controls; it has no getters and closes itself as soon as
''' it loses focus.
''' </summary>
Public Class PopUp

    Public WriteOnly Property Title() As String
        Set(ByVal value As String)
            swflTitle.Text = value
        End Set
    End Property

    Public WriteOnly Property Description() As String
        Set(ByVal value As String)
            swflDescription.Text = value
        End Set
    End Property

    Public WriteOnly Property Image() As Image
        Set(ByVal value As Image)
            swfpbPicture.Image = value
        End Set
    End Property

    Private Sub PopUp_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub PopUp_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LostFocus
        Me.Close()
    End Sub

End Class

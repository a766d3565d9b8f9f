''' <summary>
''' GetInstance creates the single instance on first call; the private constructor blocks all
''' others.
''' </summary>
Public Class clProcess
    Implements IProcess

    Private Shared instance As clProcess
    Private Sub New()
    End Sub
    Friend Shared Function GetInstance() As clProcess
        If instance Is Nothing Then instance = New clProcess()
        Return instance
    End Function
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DontShowMessages
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.swfclbMessages = New System.Windows.Forms.CheckedListBox
        Me.swfbShow = New System.Windows.Forms.Button
        Me.swfbClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'swfclbMessages
        '
        Me.swfclbMessages.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.swfclbMessages.CheckOnClick = True
        Me.swfclbMessages.Location = New System.Drawing.Point(12, 12)
        Me.swfclbMessages.Name = "swfclbMessages"
        Me.swfclbMessages.Size = New System.Drawing.Size(386, 199)
        Me.swfclbMessages.TabIndex = 0
        '
        'swfbShow
        '
        Me.swfbShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.swfbShow.Location = New System.Drawing.Point(186, 222)
        Me.swfbShow.Name = "swfbShow"
        Me.swfbShow.Size = New System.Drawing.Size(124, 23)
        Me.swfbShow.TabIndex = 1
        Me.swfbShow.Text = "Afficher à nouveau"
        '
        'swfbClose
        '
        Me.swfbClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.swfbClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.swfbClose.Location = New System.Drawing.Point(316, 222)
        Me.swfbClose.Name = "swfbClose"
        Me.swfbClose.Size = New System.Drawing.Size(82, 23)
        Me.swfbClose.TabIndex = 2
        Me.swfbClose.Text = "Fermer"
        '
        'DontShowMessages
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.swfbClose
        Me.ClientSize = New System.Drawing.Size(410, 257)
        Me.Controls.Add(Me.swfbClose)
        Me.Controls.Add(Me.swfbShow)
        Me.Controls.Add(Me.swfclbMessages)
        Me.MinimizeBox = False
        Me.Name = "DontShowMessages"
        Me.ShowInTaskbar = False
        Me.Text = "Messages masqués"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents swfclbMessages As System.Windows.Forms.CheckedListBox
    Friend WithEvents swfbShow As System.Windows.Forms.Button
    Friend WithEvents swfbClose As System.Windows.Forms.Button

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageBoxShow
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
        Me.swfpbIcon = New System.Windows.Forms.PictureBox
        Me.swflMessage = New System.Windows.Forms.Label
        Me.swfllHyperlink = New System.Windows.Forms.LinkLabel
        Me.swfcbDontShowAgain = New System.Windows.Forms.CheckBox
        Me.swfflpButtons = New System.Windows.Forms.FlowLayoutPanel
        CType(Me.swfpbIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'swfpbIcon
        '
        Me.swfpbIcon.Location = New System.Drawing.Point(12, 12)
        Me.swfpbIcon.Name = "swfpbIcon"
        Me.swfpbIcon.Size = New System.Drawing.Size(32, 32)
        Me.swfpbIcon.TabIndex = 0
        Me.swfpbIcon.TabStop = False
        '
        'swflMessage
        '
        Me.swflMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.swflMessage.Location = New System.Drawing.Point(56, 12)
        Me.swflMessage.Name = "swflMessage"
        Me.swflMessage.Size = New System.Drawing.Size(342, 60)
        Me.swflMessage.TabIndex = 1
        '
        'swfllHyperlink
        '
        Me.swfllHyperlink.AutoSize = True
        Me.swfllHyperlink.Location = New System.Drawing.Point(56, 76)
        Me.swfllHyperlink.Name = "swfllHyperlink"
        Me.swfllHyperlink.TabIndex = 2
        '
        'swfcbDontShowAgain
        '
        Me.swfcbDontShowAgain.AutoSize = True
        Me.swfcbDontShowAgain.Location = New System.Drawing.Point(12, 104)
        Me.swfcbDontShowAgain.Name = "swfcbDontShowAgain"
        Me.swfcbDontShowAgain.TabIndex = 3
        Me.swfcbDontShowAgain.Text = "Ne plus afficher ce message"
        '
        'swfflpButtons
        '
        Me.swfflpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.swfflpButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.swfflpButtons.Location = New System.Drawing.Point(130, 126)
        Me.swfflpButtons.Name = "swfflpButtons"
        Me.swfflpButtons.Size = New System.Drawing.Size(268, 31)
        Me.swfflpButtons.TabIndex = 4
        '
        'MessageBoxShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(410, 169)
        Me.Controls.Add(Me.swfflpButtons)
        Me.Controls.Add(Me.swfcbDontShowAgain)
        Me.Controls.Add(Me.swfllHyperlink)
        Me.Controls.Add(Me.swflMessage)
        Me.Controls.Add(Me.swfpbIcon)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MessageBoxShow"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.swfpbIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents swfpbIcon As System.Windows.Forms.PictureBox
    Friend WithEvents swflMessage As System.Windows.Forms.Label
    Friend WithEvents swfllHyperlink As System.Windows.Forms.LinkLabel
    Friend WithEvents swfcbDontShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents swfflpButtons As System.Windows.Forms.FlowLayoutPanel

End Class

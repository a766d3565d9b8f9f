<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class InputBoxMessage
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.swfbOK = New System.Windows.Forms.Button
        Me.swfbCancel = New System.Windows.Forms.Button
        Me.swflMessage = New System.Windows.Forms.Label
        Me.swftbInput = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.swfbOK, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.swfbCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(252, 80)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'swfbOK
        '
        Me.swfbOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.swfbOK.Location = New System.Drawing.Point(3, 3)
        Me.swfbOK.Name = "swfbOK"
        Me.swfbOK.Size = New System.Drawing.Size(67, 23)
        Me.swfbOK.TabIndex = 0
        Me.swfbOK.Text = "OK"
        '
        'swfbCancel
        '
        Me.swfbCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.swfbCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.swfbCancel.Location = New System.Drawing.Point(76, 3)
        Me.swfbCancel.Name = "swfbCancel"
        Me.swfbCancel.Size = New System.Drawing.Size(67, 23)
        Me.swfbCancel.TabIndex = 1
        Me.swfbCancel.Text = "Annuler"
        '
        'swflMessage
        '
        Me.swflMessage.AutoSize = True
        Me.swflMessage.Location = New System.Drawing.Point(12, 21)
        Me.swflMessage.Name = "swflMessage"
        Me.swflMessage.Size = New System.Drawing.Size(103, 13)
        Me.swflMessage.TabIndex = 1
        Me.swflMessage.Text = "Entrez ici votre texte"
        '
        'swftbInput
        '
        Me.swftbInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.swftbInput.Location = New System.Drawing.Point(15, 52)
        Me.swftbInput.Name = "swftbInput"
        Me.swftbInput.Size = New System.Drawing.Size(380, 20)
        Me.swftbInput.TabIndex = 2
        '
        'InputBoxMessage
        '
        Me.AcceptButton = Me.swfbOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.swfbCancel
        Me.ClientSize = New System.Drawing.Size(410, 121)
        Me.Controls.Add(Me.swftbInput)
        Me.Controls.Add(Me.swflMessage)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1000, 160)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 160)
        Me.Name = "InputBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "InputBoxMessage"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents swfbOK As System.Windows.Forms.Button
    Friend WithEvents swfbCancel As System.Windows.Forms.Button
    Friend WithEvents swflMessage As System.Windows.Forms.Label
    Friend WithEvents swftbInput As System.Windows.Forms.TextBox

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PopUp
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
        Me.swflTitle = New System.Windows.Forms.Label
        Me.swflDescription = New System.Windows.Forms.Label
        Me.swfpbPicture = New System.Windows.Forms.PictureBox
        CType(Me.swfpbPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'swflTitle
        '
        Me.swflTitle.AutoSize = True
        Me.swflTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.swflTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.swflTitle.Location = New System.Drawing.Point(0, 0)
        Me.swflTitle.Name = "swflTitle"
        Me.swflTitle.Size = New System.Drawing.Size(33, 13)
        Me.swflTitle.TabIndex = 0
        Me.swflTitle.Text = "Titre"
        '
        'swflDescription
        '
        Me.swflDescription.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.swflDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.swflDescription.Location = New System.Drawing.Point(0, 120)
        Me.swflDescription.Name = "swflDescription"
        Me.swflDescription.Size = New System.Drawing.Size(324, 71)
        Me.swflDescription.TabIndex = 1
        Me.swflDescription.Text = "Description"
        '
        'swfpbPicture
        '
        Me.swfpbPicture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.swfpbPicture.Location = New System.Drawing.Point(0, 13)
        Me.swfpbPicture.Name = "swfpbPicture"
        Me.swfpbPicture.Size = New System.Drawing.Size(324, 107)
        Me.swfpbPicture.TabIndex = 2
        Me.swfpbPicture.TabStop = False
        '
        'PopUp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(324, 191)
        Me.Controls.Add(Me.swfpbPicture)
        Me.Controls.Add(Me.swflDescription)
        Me.Controls.Add(Me.swflTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "PopUp"
        CType(Me.swfpbPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents swflTitle As System.Windows.Forms.Label
    Friend WithEvents swflDescription As System.Windows.Forms.Label
    Friend WithEvents swfpbPicture As System.Windows.Forms.PictureBox

End Class

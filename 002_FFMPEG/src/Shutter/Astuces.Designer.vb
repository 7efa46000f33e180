Namespace Shutter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Astuces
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
        Me.AstuceN = New System.Windows.Forms.Label()
        Me.News = New System.Windows.Forms.TextBox()
        Me.after = New System.Windows.Forms.Button()
        Me.before = New System.Windows.Forms.Button()
        Me.NoNews = New System.Windows.Forms.CheckBox()
        Me.AddNew = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'AstuceN
        '
        Me.AstuceN.AutoSize = True
        Me.AstuceN.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AstuceN.ForeColor = System.Drawing.Color.Firebrick
        Me.AstuceN.Location = New System.Drawing.Point(12, 14)
        Me.AstuceN.Name = "AstuceN"
        Me.AstuceN.Size = New System.Drawing.Size(127, 17)
        Me.AstuceN.TabIndex = 0
        Me.AstuceN.Text = "Astuce N° 1 sur 32"
        '
        'News
        '
        Me.News.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.News.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.News.Enabled = False
        Me.News.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.News.ForeColor = System.Drawing.Color.White
        Me.News.Location = New System.Drawing.Point(12, 50)
        Me.News.Multiline = True
        Me.News.Name = "News"
        Me.News.ReadOnly = True
        Me.News.Size = New System.Drawing.Size(550, 84)
        Me.News.TabIndex = 1
        '
        'after
        '
        Me.after.Location = New System.Drawing.Point(247, 11)
        Me.after.Name = "after"
        Me.after.Size = New System.Drawing.Size(87, 23)
        Me.after.TabIndex = 4
        Me.after.Text = "Suivante >>"
        Me.after.UseVisualStyleBackColor = True
        '
        'before
        '
        Me.before.Location = New System.Drawing.Point(154, 11)
        Me.before.Name = "before"
        Me.before.Size = New System.Drawing.Size(87, 23)
        Me.before.TabIndex = 5
        Me.before.Text = "<< Précedente"
        Me.before.UseVisualStyleBackColor = True
        '
        'NoNews
        '
        Me.NoNews.AutoSize = True
        Me.NoNews.ForeColor = System.Drawing.Color.White
        Me.NoNews.Location = New System.Drawing.Point(340, 15)
        Me.NoNews.Name = "NoNews"
        Me.NoNews.Size = New System.Drawing.Size(224, 17)
        Me.NoNews.TabIndex = 6
        Me.NoNews.Text = "Ne plus afficher les astuces au démarrage"
        Me.NoNews.UseVisualStyleBackColor = True
        '
        'AddNew
        '
        '
        'Astuces
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(574, 146)
        Me.Controls.Add(Me.NoNews)
        Me.Controls.Add(Me.before)
        Me.Controls.Add(Me.after)
        Me.Controls.Add(Me.News)
        Me.Controls.Add(Me.AstuceN)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Astuces"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Astuces Shutter Encoder"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AstuceN As System.Windows.Forms.Label
    Friend WithEvents News As System.Windows.Forms.TextBox
    Friend WithEvents after As System.Windows.Forms.Button
    Friend WithEvents before As System.Windows.Forms.Button
    Friend WithEvents NoNews As System.Windows.Forms.CheckBox
    Friend WithEvents AddNew As System.ComponentModel.BackgroundWorker
End Class
End Namespace

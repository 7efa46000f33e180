Namespace FFMPEG
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form6
    Inherits DevComponents.DotNetBar.Office2007Form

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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.adresse = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.utilisateur = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.motdepasse = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.limite = New System.Windows.Forms.ComboBox()
        Me.rvideo = New System.Windows.Forms.RadioButton()
        Me.rmp3 = New System.Windows.Forms.RadioButton()
        Me.rwav = New System.Windows.Forms.RadioButton()
        Me.OK = New System.Windows.Forms.Button()
        Me.Annuler = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Adresse vidéo :"
        '
        'adresse
        '
        Me.adresse.Location = New System.Drawing.Point(110, 6)
        Me.adresse.Name = "adresse"
        Me.adresse.Size = New System.Drawing.Size(260, 20)
        Me.adresse.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(6, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Compte :"
        '
        'utilisateur
        '
        Me.utilisateur.Location = New System.Drawing.Point(110, 32)
        Me.utilisateur.Name = "utilisateur"
        Me.utilisateur.Size = New System.Drawing.Size(260, 20)
        Me.utilisateur.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(6, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Mot de passe :"
        '
        'motdepasse
        '
        Me.motdepasse.Location = New System.Drawing.Point(110, 58)
        Me.motdepasse.Name = "motdepasse"
        Me.motdepasse.Size = New System.Drawing.Size(260, 20)
        Me.motdepasse.TabIndex = 5
        Me.motdepasse.UseSystemPasswordChar = True
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(6, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Débit maximum :"
        '
        'limite
        '
        Me.limite.FormattingEnabled = True
        Me.limite.Items.AddRange(New Object() {"Aucune", "100K", "500K", "1M", "5M"})
        Me.limite.Location = New System.Drawing.Point(110, 84)
        Me.limite.Name = "limite"
        Me.limite.Size = New System.Drawing.Size(80, 21)
        Me.limite.TabIndex = 7
        Me.limite.Text = "Aucune"
        '
        'rvideo
        '
        Me.rvideo.Checked = True
        Me.rvideo.ForeColor = System.Drawing.Color.White
        Me.rvideo.Location = New System.Drawing.Point(6, 112)
        Me.rvideo.Name = "rvideo"
        Me.rvideo.Size = New System.Drawing.Size(100, 17)
        Me.rvideo.TabIndex = 8
        Me.rvideo.TabStop = True
        Me.rvideo.Text = "Vidéo"
        '
        'rmp3
        '
        Me.rmp3.ForeColor = System.Drawing.Color.White
        Me.rmp3.Location = New System.Drawing.Point(110, 112)
        Me.rmp3.Name = "rmp3"
        Me.rmp3.Size = New System.Drawing.Size(100, 17)
        Me.rmp3.TabIndex = 9
        Me.rmp3.Text = "Audio MP3"
        '
        'rwav
        '
        Me.rwav.ForeColor = System.Drawing.Color.White
        Me.rwav.Location = New System.Drawing.Point(214, 112)
        Me.rwav.Name = "rwav"
        Me.rwav.Size = New System.Drawing.Size(100, 17)
        Me.rwav.TabIndex = 10
        Me.rwav.Text = "Audio WAV"
        '
        'OK
        '
        Me.OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK.Location = New System.Drawing.Point(6, 136)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(180, 23)
        Me.OK.TabIndex = 11
        Me.OK.Text = "Télécharger"
        Me.OK.UseVisualStyleBackColor = True
        '
        'Annuler
        '
        Me.Annuler.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Annuler.Location = New System.Drawing.Point(190, 136)
        Me.Annuler.Name = "Annuler"
        Me.Annuler.Size = New System.Drawing.Size(180, 23)
        Me.Annuler.TabIndex = 12
        Me.Annuler.Text = "Annuler"
        Me.Annuler.UseVisualStyleBackColor = True
        '
        'Form6
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.CancelButton = Me.Annuler
        Me.ClientSize = New System.Drawing.Size(376, 165)
        Me.Controls.Add(Me.Annuler)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.rwav)
        Me.Controls.Add(Me.rmp3)
        Me.Controls.Add(Me.rvideo)
        Me.Controls.Add(Me.limite)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.motdepasse)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.utilisateur)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.adresse)
        Me.Controls.Add(Me.Label1)
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form6"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Web vidéo"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents adresse As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents utilisateur As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents motdepasse As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents limite As System.Windows.Forms.ComboBox
    Friend WithEvents rvideo As System.Windows.Forms.RadioButton
    Friend WithEvents rmp3 As System.Windows.Forms.RadioButton
    Friend WithEvents rwav As System.Windows.Forms.RadioButton
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Annuler As System.Windows.Forms.Button
End Class
End Namespace

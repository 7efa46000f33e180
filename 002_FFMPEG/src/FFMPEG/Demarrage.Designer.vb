Namespace FFMPEG
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class demarrage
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Download = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.zip = New System.Windows.Forms.Label()
        Me.mediainfo = New System.Windows.Forms.Label()
        Me.ProgressBar4 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.handbrake = New System.Windows.Forms.Label()
        Me.ProgressBar3 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.ffmpeg = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.cdburnerxp = New System.Windows.Forms.Label()
        Me.ProgressBar6 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.dvdauthor = New System.Windows.Forms.Label()
        Me.ProgressBar7 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.r128gain = New System.Windows.Forms.Label()
        Me.ProgressBar8 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.youtube = New System.Windows.Forms.Label()
        Me.ProgressBar5 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.cdrtools = New System.Windows.Forms.Label()
        Me.ProgressBar9 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BackgroundDowload = New System.ComponentModel.BackgroundWorker()
        Me.etat = New System.Windows.Forms.Label()
        Me.totalprogress = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.details = New System.Windows.Forms.Button()
        Me.BackgroundInstall = New System.ComponentModel.BackgroundWorker()
        Me.exiv2 = New System.Windows.Forms.Label()
        Me.ProgressBar10 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'Download
        '
        Me.Download.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Download.Location = New System.Drawing.Point(12, 58)
        Me.Download.Name = "Download"
        Me.Download.Size = New System.Drawing.Size(281, 27)
        Me.Download.TabIndex = 0
        Me.Download.Text = "Télécharger les drivers pour Shutter Encoder"
        Me.Download.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        '
        '
        '
        Me.ProgressBar1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar1.Location = New System.Drawing.Point(100, 158)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(193, 13)
        Me.ProgressBar1.TabIndex = 17
        Me.ProgressBar1.Text = "ProgressBar1"
        '
        'zip
        '
        Me.zip.AutoSize = True
        Me.zip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zip.ForeColor = System.Drawing.Color.White
        Me.zip.Location = New System.Drawing.Point(12, 158)
        Me.zip.Name = "zip"
        Me.zip.Size = New System.Drawing.Size(30, 13)
        Me.zip.TabIndex = 18
        Me.zip.Text = "7zip"
        '
        'mediainfo
        '
        Me.mediainfo.AutoSize = True
        Me.mediainfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mediainfo.ForeColor = System.Drawing.Color.White
        Me.mediainfo.Location = New System.Drawing.Point(12, 215)
        Me.mediainfo.Name = "mediainfo"
        Me.mediainfo.Size = New System.Drawing.Size(63, 13)
        Me.mediainfo.TabIndex = 20
        Me.mediainfo.Text = "MediaInfo"
        '
        'ProgressBar4
        '
        '
        '
        '
        Me.ProgressBar4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar4.Location = New System.Drawing.Point(100, 215)
        Me.ProgressBar4.Name = "ProgressBar4"
        Me.ProgressBar4.Size = New System.Drawing.Size(193, 13)
        Me.ProgressBar4.TabIndex = 19
        Me.ProgressBar4.Text = "ProgressBar4"
        '
        'handbrake
        '
        Me.handbrake.AutoSize = True
        Me.handbrake.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.handbrake.ForeColor = System.Drawing.Color.White
        Me.handbrake.Location = New System.Drawing.Point(12, 196)
        Me.handbrake.Name = "handbrake"
        Me.handbrake.Size = New System.Drawing.Size(70, 13)
        Me.handbrake.TabIndex = 22
        Me.handbrake.Text = "HandBrake"
        '
        'ProgressBar3
        '
        '
        '
        '
        Me.ProgressBar3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar3.Location = New System.Drawing.Point(100, 196)
        Me.ProgressBar3.Name = "ProgressBar3"
        Me.ProgressBar3.Size = New System.Drawing.Size(193, 13)
        Me.ProgressBar3.TabIndex = 21
        Me.ProgressBar3.Text = "ProgressBar3"
        '
        'ffmpeg
        '
        Me.ffmpeg.AutoSize = True
        Me.ffmpeg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ffmpeg.ForeColor = System.Drawing.Color.White
        Me.ffmpeg.Location = New System.Drawing.Point(12, 177)
        Me.ffmpeg.Name = "ffmpeg"
        Me.ffmpeg.Size = New System.Drawing.Size(45, 13)
        Me.ffmpeg.TabIndex = 24
        Me.ffmpeg.Text = "ffmpeg"
        '
        'ProgressBar2
        '
        '
        '
        '
        Me.ProgressBar2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar2.Location = New System.Drawing.Point(100, 177)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(193, 13)
        Me.ProgressBar2.TabIndex = 23
        Me.ProgressBar2.Text = "ProgressBar2"
        '
        'cdburnerxp
        '
        Me.cdburnerxp.AutoSize = True
        Me.cdburnerxp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdburnerxp.ForeColor = System.Drawing.Color.White
        Me.cdburnerxp.Location = New System.Drawing.Point(12, 253)
        Me.cdburnerxp.Name = "cdburnerxp"
        Me.cdburnerxp.Size = New System.Drawing.Size(77, 13)
        Me.cdburnerxp.TabIndex = 32
        Me.cdburnerxp.Text = "CDBurnerXP"
        '
        'ProgressBar6
        '
        '
        '
        '
        Me.ProgressBar6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar6.Location = New System.Drawing.Point(100, 253)
        Me.ProgressBar6.Name = "ProgressBar6"
        Me.ProgressBar6.Size = New System.Drawing.Size(193, 13)
        Me.ProgressBar6.TabIndex = 31
        Me.ProgressBar6.Text = "ProgressBar6"
        '
        'dvdauthor
        '
        Me.dvdauthor.AutoSize = True
        Me.dvdauthor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dvdauthor.ForeColor = System.Drawing.Color.White
        Me.dvdauthor.Location = New System.Drawing.Point(12, 272)
        Me.dvdauthor.Name = "dvdauthor"
        Me.dvdauthor.Size = New System.Drawing.Size(64, 13)
        Me.dvdauthor.TabIndex = 30
        Me.dvdauthor.Text = "dvdauthor"
        '
        'ProgressBar7
        '
        '
        '
        '
        Me.ProgressBar7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar7.Location = New System.Drawing.Point(100, 272)
        Me.ProgressBar7.Name = "ProgressBar7"
        Me.ProgressBar7.Size = New System.Drawing.Size(193, 13)
        Me.ProgressBar7.TabIndex = 29
        Me.ProgressBar7.Text = "ProgressBar7"
        '
        'r128gain
        '
        Me.r128gain.AutoSize = True
        Me.r128gain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.r128gain.ForeColor = System.Drawing.Color.White
        Me.r128gain.Location = New System.Drawing.Point(12, 291)
        Me.r128gain.Name = "r128gain"
        Me.r128gain.Size = New System.Drawing.Size(56, 13)
        Me.r128gain.TabIndex = 28
        Me.r128gain.Text = "r128gain"
        '
        'ProgressBar8
        '
        '
        '
        '
        Me.ProgressBar8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar8.Location = New System.Drawing.Point(100, 291)
        Me.ProgressBar8.Name = "ProgressBar8"
        Me.ProgressBar8.Size = New System.Drawing.Size(193, 13)
        Me.ProgressBar8.TabIndex = 27
        Me.ProgressBar8.Text = "ProgressBar8"
        '
        'youtube
        '
        Me.youtube.AutoSize = True
        Me.youtube.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.youtube.ForeColor = System.Drawing.Color.White
        Me.youtube.Location = New System.Drawing.Point(12, 234)
        Me.youtube.Name = "youtube"
        Me.youtube.Size = New System.Drawing.Size(66, 13)
        Me.youtube.TabIndex = 26
        Me.youtube.Text = "youtube-dl"
        '
        'ProgressBar5
        '
        '
        '
        '
        Me.ProgressBar5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar5.Location = New System.Drawing.Point(100, 234)
        Me.ProgressBar5.Name = "ProgressBar5"
        Me.ProgressBar5.Size = New System.Drawing.Size(193, 13)
        Me.ProgressBar5.TabIndex = 25
        Me.ProgressBar5.Text = "ProgressBar5"
        '
        'cdrtools
        '
        Me.cdrtools.AutoSize = True
        Me.cdrtools.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cdrtools.ForeColor = System.Drawing.Color.White
        Me.cdrtools.Location = New System.Drawing.Point(12, 310)
        Me.cdrtools.Name = "cdrtools"
        Me.cdrtools.Size = New System.Drawing.Size(52, 13)
        Me.cdrtools.TabIndex = 34
        Me.cdrtools.Text = "cdrtools"
        '
        'ProgressBar9
        '
        '
        '
        '
        Me.ProgressBar9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar9.Location = New System.Drawing.Point(100, 310)
        Me.ProgressBar9.Name = "ProgressBar9"
        Me.ProgressBar9.Size = New System.Drawing.Size(193, 13)
        Me.ProgressBar9.TabIndex = 33
        Me.ProgressBar9.Text = "ProgressBar9"
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = My.Resources.Resources.Bienvenue
        Me.Panel1.Location = New System.Drawing.Point(-18, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(348, 52)
        Me.Panel1.TabIndex = 35
        '
        'BackgroundDowload
        '
        Me.BackgroundDowload.WorkerSupportsCancellation = True
        '
        'etat
        '
        Me.etat.AutoSize = True
        Me.etat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.etat.ForeColor = System.Drawing.Color.White
        Me.etat.Location = New System.Drawing.Point(12, 93)
        Me.etat.Name = "etat"
        Me.etat.Size = New System.Drawing.Size(193, 13)
        Me.etat.TabIndex = 37
        Me.etat.Text = "Etat du téléchargement général :"
        '
        'totalprogress
        '
        '
        '
        '
        Me.totalprogress.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.totalprogress.Location = New System.Drawing.Point(12, 109)
        Me.totalprogress.Maximum = 1000
        Me.totalprogress.Name = "totalprogress"
        Me.totalprogress.Size = New System.Drawing.Size(281, 14)
        Me.totalprogress.TabIndex = 36
        Me.totalprogress.Text = "ProgressBar0"
        '
        'details
        '
        Me.details.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.details.Location = New System.Drawing.Point(197, 129)
        Me.details.Name = "details"
        Me.details.Size = New System.Drawing.Size(99, 23)
        Me.details.TabIndex = 38
        Me.details.Text = "Plus de détails..."
        Me.details.UseVisualStyleBackColor = True
        '
        'BackgroundInstall
        '
        Me.BackgroundInstall.WorkerSupportsCancellation = True
        '
        'exiv2
        '
        Me.exiv2.AutoSize = True
        Me.exiv2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.exiv2.ForeColor = System.Drawing.Color.White
        Me.exiv2.Location = New System.Drawing.Point(12, 329)
        Me.exiv2.Name = "exiv2"
        Me.exiv2.Size = New System.Drawing.Size(37, 13)
        Me.exiv2.TabIndex = 40
        Me.exiv2.Text = "exiv2"
        '
        'ProgressBar10
        '
        '
        '
        '
        Me.ProgressBar10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar10.Location = New System.Drawing.Point(100, 329)
        Me.ProgressBar10.Name = "ProgressBar10"
        Me.ProgressBar10.Size = New System.Drawing.Size(193, 13)
        Me.ProgressBar10.TabIndex = 39
        Me.ProgressBar10.Text = "ProgressBarX1"
        '
        'demarrage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(308, 349)
        Me.Controls.Add(Me.exiv2)
        Me.Controls.Add(Me.ProgressBar10)
        Me.Controls.Add(Me.details)
        Me.Controls.Add(Me.etat)
        Me.Controls.Add(Me.totalprogress)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cdrtools)
        Me.Controls.Add(Me.ProgressBar9)
        Me.Controls.Add(Me.cdburnerxp)
        Me.Controls.Add(Me.ProgressBar6)
        Me.Controls.Add(Me.dvdauthor)
        Me.Controls.Add(Me.ProgressBar7)
        Me.Controls.Add(Me.r128gain)
        Me.Controls.Add(Me.ProgressBar8)
        Me.Controls.Add(Me.youtube)
        Me.Controls.Add(Me.ProgressBar5)
        Me.Controls.Add(Me.ffmpeg)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.handbrake)
        Me.Controls.Add(Me.ProgressBar3)
        Me.Controls.Add(Me.mediainfo)
        Me.Controls.Add(Me.ProgressBar4)
        Me.Controls.Add(Me.zip)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Download)
        Me.DoubleBuffered = True
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "demarrage"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Démarrage Shutter Encoder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Download As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents zip As System.Windows.Forms.Label
    Friend WithEvents mediainfo As System.Windows.Forms.Label
    Friend WithEvents ProgressBar4 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents handbrake As System.Windows.Forms.Label
    Friend WithEvents ProgressBar3 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents ffmpeg As System.Windows.Forms.Label
    Friend WithEvents ProgressBar2 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents cdburnerxp As System.Windows.Forms.Label
    Friend WithEvents ProgressBar6 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents dvdauthor As System.Windows.Forms.Label
    Friend WithEvents ProgressBar7 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents r128gain As System.Windows.Forms.Label
    Friend WithEvents ProgressBar8 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents youtube As System.Windows.Forms.Label
    Friend WithEvents ProgressBar5 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents cdrtools As System.Windows.Forms.Label
    Friend WithEvents ProgressBar9 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BackgroundDowload As System.ComponentModel.BackgroundWorker
    Friend WithEvents etat As System.Windows.Forms.Label
    Friend WithEvents totalprogress As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents details As System.Windows.Forms.Button
    Friend WithEvents BackgroundInstall As System.ComponentModel.BackgroundWorker
    Friend WithEvents exiv2 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar10 As DevComponents.DotNetBar.Controls.ProgressBarX

End Class
End Namespace

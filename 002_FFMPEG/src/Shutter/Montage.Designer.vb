Namespace Shutter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Montage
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
        Me.Sequence = New System.Windows.Forms.ListView()
        Me.Thumbnails = New System.Windows.Forms.ListView()
        Me.Generate = New System.ComponentModel.BackgroundWorker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.liste = New System.Windows.Forms.Label()
        Me.Chargement = New System.Windows.Forms.Label()
        Me.Play = New System.Windows.Forms.Button()
        Me.SetSize = New System.Windows.Forms.TrackBar()
        Me.Export = New System.Windows.Forms.Button()
        Me.Timeline = New System.Windows.Forms.TrackBar()
        Me.NoSound = New System.Windows.Forms.CheckBox()
        Me.Save = New System.Windows.Forms.Button()
        Me.Audio = New System.Windows.Forms.CheckBox()
        Me.Musiques = New System.Windows.Forms.ListBox()
        Me.Loading = New System.Windows.Forms.ProgressBar()
        CType(Me.SetSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Timeline, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Sequence
        '
        Me.Sequence.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.Sequence.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sequence.Location = New System.Drawing.Point(12, 26)
        Me.Sequence.MultiSelect = False
        Me.Sequence.Name = "Sequence"
        Me.Sequence.Size = New System.Drawing.Size(1346, 146)
        Me.Sequence.TabIndex = 0
        Me.Sequence.TileSize = New System.Drawing.Size(168, 30)
        Me.Sequence.UseCompatibleStateImageBehavior = False
        '
        'Thumbnails
        '
        Me.Thumbnails.Location = New System.Drawing.Point(12, 279)
        Me.Thumbnails.Name = "Thumbnails"
        Me.Thumbnails.Size = New System.Drawing.Size(1325, 287)
        Me.Thumbnails.TabIndex = 1
        Me.Thumbnails.UseCompatibleStateImageBehavior = False
        '
        'Generate
        '
        Me.Generate.WorkerSupportsCancellation = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Séquence :"
        '
        'liste
        '
        Me.liste.AutoSize = True
        Me.liste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.liste.ForeColor = System.Drawing.Color.White
        Me.liste.Location = New System.Drawing.Point(12, 260)
        Me.liste.Name = "liste"
        Me.liste.Size = New System.Drawing.Size(111, 13)
        Me.liste.TabIndex = 19
        Me.liste.Text = "Liste des fichiers :"
        Me.liste.Visible = False
        '
        'Chargement
        '
        Me.Chargement.AutoSize = True
        Me.Chargement.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chargement.ForeColor = System.Drawing.Color.Firebrick
        Me.Chargement.Location = New System.Drawing.Point(608, 260)
        Me.Chargement.Name = "Chargement"
        Me.Chargement.Size = New System.Drawing.Size(159, 13)
        Me.Chargement.TabIndex = 20
        Me.Chargement.Text = "Chargement des fichiers ..."
        '
        'Play
        '
        Me.Play.Enabled = False
        Me.Play.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Play.Location = New System.Drawing.Point(1091, 248)
        Me.Play.Name = "Play"
        Me.Play.Size = New System.Drawing.Size(188, 23)
        Me.Play.TabIndex = 21
        Me.Play.Text = "Lire la séquence"
        Me.Play.UseVisualStyleBackColor = True
        '
        'SetSize
        '
        Me.SetSize.Location = New System.Drawing.Point(1343, 277)
        Me.SetSize.Maximum = 100
        Me.SetSize.Minimum = 1
        Me.SetSize.Name = "SetSize"
        Me.SetSize.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.SetSize.Size = New System.Drawing.Size(45, 289)
        Me.SetSize.TabIndex = 22
        Me.SetSize.TickStyle = System.Windows.Forms.TickStyle.None
        Me.SetSize.Value = 50
        '
        'Export
        '
        Me.Export.Enabled = False
        Me.Export.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Export.Location = New System.Drawing.Point(1285, 248)
        Me.Export.Name = "Export"
        Me.Export.Size = New System.Drawing.Size(73, 23)
        Me.Export.TabIndex = 23
        Me.Export.Text = "Exporter"
        Me.Export.UseVisualStyleBackColor = True
        '
        'Timeline
        '
        Me.Timeline.Location = New System.Drawing.Point(12, 204)
        Me.Timeline.Maximum = 0
        Me.Timeline.Name = "Timeline"
        Me.Timeline.Size = New System.Drawing.Size(1346, 45)
        Me.Timeline.TabIndex = 24
        '
        'NoSound
        '
        Me.NoSound.AutoSize = True
        Me.NoSound.ForeColor = System.Drawing.Color.White
        Me.NoSound.Location = New System.Drawing.Point(979, 252)
        Me.NoSound.Name = "NoSound"
        Me.NoSound.Size = New System.Drawing.Size(106, 17)
        Me.NoSound.TabIndex = 25
        Me.NoSound.Text = "Supprimer l'audio"
        Me.NoSound.UseVisualStyleBackColor = True
        '
        'Save
        '
        Me.Save.Location = New System.Drawing.Point(1204, 3)
        Me.Save.Name = "Save"
        Me.Save.Size = New System.Drawing.Size(154, 21)
        Me.Save.TabIndex = 27
        Me.Save.Text = "Sauvegarder la séquence"
        Me.Save.UseVisualStyleBackColor = True
        '
        'Audio
        '
        Me.Audio.AutoSize = True
        Me.Audio.ForeColor = System.Drawing.Color.White
        Me.Audio.Location = New System.Drawing.Point(12, 178)
        Me.Audio.Name = "Audio"
        Me.Audio.Size = New System.Drawing.Size(150, 17)
        Me.Audio.TabIndex = 30
        Me.Audio.Text = "Ajouter des fichiers audio :"
        Me.Audio.UseVisualStyleBackColor = True
        '
        'Musiques
        '
        Me.Musiques.AllowDrop = True
        Me.Musiques.BackColor = System.Drawing.Color.White
        Me.Musiques.Cursor = System.Windows.Forms.Cursors.Default
        Me.Musiques.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Musiques.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Musiques.FormattingEnabled = True
        Me.Musiques.Location = New System.Drawing.Point(168, 178)
        Me.Musiques.MultiColumn = True
        Me.Musiques.Name = "Musiques"
        Me.Musiques.Size = New System.Drawing.Size(1190, 17)
        Me.Musiques.TabIndex = 31
        Me.Musiques.Visible = False
        '
        'Loading
        '
        Me.Loading.Location = New System.Drawing.Point(12, 573)
        Me.Loading.Name = "Loading"
        Me.Loading.Size = New System.Drawing.Size(1346, 23)
        Me.Loading.TabIndex = 32
        '
        'Montage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1370, 604)
        Me.Controls.Add(Me.Loading)
        Me.Controls.Add(Me.Musiques)
        Me.Controls.Add(Me.Audio)
        Me.Controls.Add(Me.Save)
        Me.Controls.Add(Me.NoSound)
        Me.Controls.Add(Me.Timeline)
        Me.Controls.Add(Me.Export)
        Me.Controls.Add(Me.SetSize)
        Me.Controls.Add(Me.Play)
        Me.Controls.Add(Me.Chargement)
        Me.Controls.Add(Me.liste)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Thumbnails)
        Me.Controls.Add(Me.Sequence)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1376, 633)
        Me.MinimumSize = New System.Drawing.Size(1376, 633)
        Me.Name = "Montage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Montage"
        Me.TopMost = True
        CType(Me.SetSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Timeline, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Sequence As System.Windows.Forms.ListView
    Friend WithEvents Thumbnails As System.Windows.Forms.ListView
    Friend WithEvents Generate As System.ComponentModel.BackgroundWorker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents liste As System.Windows.Forms.Label
    Friend WithEvents Chargement As System.Windows.Forms.Label
    Friend WithEvents Play As System.Windows.Forms.Button
    Friend WithEvents SetSize As System.Windows.Forms.TrackBar
    Friend WithEvents Export As System.Windows.Forms.Button
    Friend WithEvents Timeline As System.Windows.Forms.TrackBar
    Friend WithEvents NoSound As System.Windows.Forms.CheckBox
    Friend WithEvents Save As System.Windows.Forms.Button
    Friend WithEvents Audio As System.Windows.Forms.CheckBox
    Friend WithEvents Musiques As System.Windows.Forms.ListBox
    Friend WithEvents Loading As System.Windows.Forms.ProgressBar
End Class
End Namespace

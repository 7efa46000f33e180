Namespace Shutter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StoryBoardForm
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
        Me.components = New System.ComponentModel.Container()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.plan = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.number = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.start = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.time = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.wait = New System.Windows.Forms.Label()
        Me.visio = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.Analyse = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tolerance = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Quit = New System.Windows.Forms.Panel()
        Me.save = New System.Windows.Forms.Button()
        Me.visio.SuspendLayout()
        CType(Me.tolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.plan, Me.number, Me.start, Me.time})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(11, 79)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(297, 434)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 2
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'plan
        '
        Me.plan.Text = "Plans"
        Me.plan.Width = 110
        '
        'number
        '
        Me.number.Text = "N°"
        Me.number.Width = 36
        '
        'start
        '
        Me.start.Text = "Timecode"
        Me.start.Width = 70
        '
        'time
        '
        Me.time.Text = "Durée"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(100, 57)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1
        '
        'wait
        '
        Me.wait.AutoSize = True
        Me.wait.ForeColor = System.Drawing.Color.Red
        Me.wait.Location = New System.Drawing.Point(165, 520)
        Me.wait.Name = "wait"
        Me.wait.Size = New System.Drawing.Size(96, 13)
        Me.wait.TabIndex = 5
        Me.wait.Text = "Veuillez patienter..."
        Me.wait.Visible = False
        '
        'visio
        '
        Me.visio.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Open})
        Me.visio.Name = "ContextMenuStrip1"
        Me.visio.Size = New System.Drawing.Size(159, 26)
        '
        'Open
        '
        Me.Open.BackgroundImage = Global.My.Resources.Resources.boutton
        Me.Open.Name = "Open"
        Me.Open.Size = New System.Drawing.Size(158, 22)
        Me.Open.Text = "Afficher l'image"
        '
        'Analyse
        '
        Me.Analyse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Analyse.Location = New System.Drawing.Point(129, 50)
        Me.Analyse.Name = "Analyse"
        Me.Analyse.Size = New System.Drawing.Size(179, 23)
        Me.Analyse.TabIndex = 7
        Me.Analyse.Text = "Nouvelle Analyse"
        Me.Analyse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(9, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Sensibilité :"
        '
        'tolerance
        '
        Me.tolerance.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.tolerance.Location = New System.Drawing.Point(70, 51)
        Me.tolerance.Name = "tolerance"
        Me.tolerance.ReadOnly = True
        Me.tolerance.Size = New System.Drawing.Size(39, 20)
        Me.tolerance.TabIndex = 18
        Me.tolerance.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(112, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(15, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "%"
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = Global.My.Resources.Resources.StoryBoard
        Me.Panel1.Controls.Add(Me.Quit)
        Me.Panel1.Location = New System.Drawing.Point(-11, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(334, 45)
        Me.Panel1.TabIndex = 20
        '
        'Quit
        '
        Me.Quit.BackgroundImage = Global.My.Resources.Resources.quit2
        Me.Quit.Location = New System.Drawing.Point(295, 0)
        Me.Quit.Name = "Quit"
        Me.Quit.Size = New System.Drawing.Size(35, 15)
        Me.Quit.TabIndex = 130
        '
        'save
        '
        Me.save.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.save.Location = New System.Drawing.Point(11, 515)
        Me.save.Name = "save"
        Me.save.Size = New System.Drawing.Size(138, 23)
        Me.save.TabIndex = 21
        Me.save.Text = "Enregistrer dossier EDL"
        Me.save.UseVisualStyleBackColor = True
        '
        'StoryBoardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(319, 541)
        Me.Controls.Add(Me.save)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tolerance)
        Me.Controls.Add(Me.Analyse)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.wait)
        Me.Controls.Add(Me.ListView1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.Name = "StoryBoardForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Détection de scènes"
        Me.visio.ResumeLayout(False)
        CType(Me.tolerance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents plan As System.Windows.Forms.ColumnHeader
    Friend WithEvents start As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents number As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents wait As System.Windows.Forms.Label
    Friend WithEvents visio As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Analyse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tolerance As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents time As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents save As System.Windows.Forms.Button
    Friend WithEvents Quit As System.Windows.Forms.Panel
End Class
End Namespace

Namespace Shutter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form3))
        Me.total4 = New System.Windows.Forms.TextBox
        Me.total3 = New System.Windows.Forms.TextBox
        Me.total2 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.total1 = New System.Windows.Forms.TextBox
        Me.fh = New System.Windows.Forms.TextBox
        Me.fin = New System.Windows.Forms.GroupBox
        Me.sh = New System.Windows.Forms.TextBox
        Me.smin = New System.Windows.Forms.TextBox
        Me.ssec = New System.Windows.Forms.TextBox
        Me.sframe = New System.Windows.Forms.TextBox
        Me.fmin = New System.Windows.Forms.TextBox
        Me.sec = New System.Windows.Forms.Label
        Me.entree = New System.Windows.Forms.GroupBox
        Me.dh = New System.Windows.Forms.TextBox
        Me.dmin = New System.Windows.Forms.TextBox
        Me.dsec = New System.Windows.Forms.TextBox
        Me.dframe = New System.Windows.Forms.TextBox
        Me.fsec = New System.Windows.Forms.TextBox
        Me.suivante2 = New System.Windows.Forms.Button
        Me.arret2 = New System.Windows.Forms.Button
        Me.précédente2 = New System.Windows.Forms.Button
        Me.play2 = New System.Windows.Forms.Button
        Me.volume = New System.Windows.Forms.TrackBar
        Me.i = New System.Windows.Forms.Label
        Me.sortie = New System.Windows.Forms.CheckBox
        Me.TrackBar2 = New System.Windows.Forms.TrackBar
        Me.durée = New System.Windows.Forms.GroupBox
        Me.min = New System.Windows.Forms.Label
        Me.fframe = New System.Windows.Forms.TextBox
        Me.h = New System.Windows.Forms.Label
        Me.manuel = New System.Windows.Forms.CheckBox
        Me.suivante = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.précédente = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.duration = New System.Windows.Forms.Label
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.arret = New System.Windows.Forms.Button
        Me.Timerglobal = New System.Windows.Forms.Timer(Me.components)
        Me.play = New System.Windows.Forms.Button
        Me.reset = New System.Windows.Forms.Button
        Me.QTplayer2 = New AxQTOControlLib.AxQTControl
        Me.QTplayer = New AxQTOControlLib.AxQTControl
        Me.Full = New System.Windows.Forms.Button
        Me.Screenshot = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Quit = New System.Windows.Forms.Panel
        Me.Reduce = New System.Windows.Forms.Panel
        Me.Maximize = New System.Windows.Forms.Panel
        Me.Fond = New System.Windows.Forms.Panel
        Me.Quit2 = New System.Windows.Forms.Panel
        Me.Reduce2 = New System.Windows.Forms.Panel
        Me.Maximize2 = New System.Windows.Forms.Panel
        Me.fin.SuspendLayout()
        Me.entree.SuspendLayout()
        CType(Me.volume, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.durée.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.QTplayer2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.QTplayer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Fond.SuspendLayout()
        Me.SuspendLayout()
        '
        'total4
        '
        Me.total4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.total4.ForeColor = System.Drawing.Color.Black
        Me.total4.Location = New System.Drawing.Point(79, 14)
        Me.total4.MaxLength = 2
        Me.total4.Name = "total4"
        Me.total4.Size = New System.Drawing.Size(19, 20)
        Me.total4.TabIndex = 12
        Me.total4.Text = "00"
        Me.total4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.total4.Visible = False
        '
        'total3
        '
        Me.total3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.total3.ForeColor = System.Drawing.Color.Black
        Me.total3.Location = New System.Drawing.Point(54, 14)
        Me.total3.MaxLength = 2
        Me.total3.Name = "total3"
        Me.total3.Size = New System.Drawing.Size(19, 20)
        Me.total3.TabIndex = 11
        Me.total3.Text = "00"
        Me.total3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.total3.Visible = False
        '
        'total2
        '
        Me.total2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.total2.ForeColor = System.Drawing.Color.Black
        Me.total2.Location = New System.Drawing.Point(29, 14)
        Me.total2.MaxLength = 2
        Me.total2.Name = "total2"
        Me.total2.Size = New System.Drawing.Size(19, 20)
        Me.total2.TabIndex = 10
        Me.total2.Text = "00"
        Me.total2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.total2.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button1.BackColor = System.Drawing.Color.Transparent
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Location = New System.Drawing.Point(336, 446)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(74, 23)
        Me.Button1.TabIndex = 89
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'total1
        '
        Me.total1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.total1.ForeColor = System.Drawing.Color.Black
        Me.total1.Location = New System.Drawing.Point(4, 14)
        Me.total1.MaxLength = 2
        Me.total1.Name = "total1"
        Me.total1.Size = New System.Drawing.Size(19, 20)
        Me.total1.TabIndex = 9
        Me.total1.Text = "00"
        Me.total1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.total1.Visible = False
        '
        'fh
        '
        Me.fh.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.fh.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.fh.Cursor = System.Windows.Forms.Cursors.Default
        Me.fh.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fh.ForeColor = System.Drawing.Color.White
        Me.fh.Location = New System.Drawing.Point(2, 17)
        Me.fh.MaxLength = 2
        Me.fh.Name = "fh"
        Me.fh.Size = New System.Drawing.Size(13, 13)
        Me.fh.TabIndex = 68
        Me.fh.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.fh.Visible = False
        '
        'fin
        '
        Me.fin.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.fin.BackColor = System.Drawing.Color.Transparent
        Me.fin.Controls.Add(Me.sh)
        Me.fin.Controls.Add(Me.smin)
        Me.fin.Controls.Add(Me.ssec)
        Me.fin.Controls.Add(Me.sframe)
        Me.fin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fin.ForeColor = System.Drawing.Color.White
        Me.fin.Location = New System.Drawing.Point(112, 390)
        Me.fin.Name = "fin"
        Me.fin.Size = New System.Drawing.Size(104, 40)
        Me.fin.TabIndex = 81
        Me.fin.TabStop = False
        Me.fin.Text = "Point de sortie"
        '
        'sh
        '
        Me.sh.Enabled = False
        Me.sh.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sh.ForeColor = System.Drawing.Color.Black
        Me.sh.Location = New System.Drawing.Point(4, 14)
        Me.sh.MaxLength = 2
        Me.sh.Name = "sh"
        Me.sh.Size = New System.Drawing.Size(19, 20)
        Me.sh.TabIndex = 5
        Me.sh.Text = "00"
        Me.sh.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'smin
        '
        Me.smin.Enabled = False
        Me.smin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.smin.ForeColor = System.Drawing.Color.Black
        Me.smin.Location = New System.Drawing.Point(29, 14)
        Me.smin.MaxLength = 2
        Me.smin.Name = "smin"
        Me.smin.Size = New System.Drawing.Size(19, 20)
        Me.smin.TabIndex = 6
        Me.smin.Text = "00"
        Me.smin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ssec
        '
        Me.ssec.Enabled = False
        Me.ssec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ssec.ForeColor = System.Drawing.Color.Black
        Me.ssec.Location = New System.Drawing.Point(54, 14)
        Me.ssec.MaxLength = 2
        Me.ssec.Name = "ssec"
        Me.ssec.Size = New System.Drawing.Size(19, 20)
        Me.ssec.TabIndex = 7
        Me.ssec.Text = "00"
        Me.ssec.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sframe
        '
        Me.sframe.Enabled = False
        Me.sframe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sframe.ForeColor = System.Drawing.Color.Black
        Me.sframe.Location = New System.Drawing.Point(79, 14)
        Me.sframe.MaxLength = 2
        Me.sframe.Name = "sframe"
        Me.sframe.Size = New System.Drawing.Size(19, 20)
        Me.sframe.TabIndex = 8
        Me.sframe.Text = "00"
        Me.sframe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'fmin
        '
        Me.fmin.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.fmin.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.fmin.Cursor = System.Windows.Forms.Cursors.Default
        Me.fmin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fmin.ForeColor = System.Drawing.Color.White
        Me.fmin.Location = New System.Drawing.Point(27, 17)
        Me.fmin.MaxLength = 2
        Me.fmin.Name = "fmin"
        Me.fmin.Size = New System.Drawing.Size(12, 13)
        Me.fmin.TabIndex = 69
        Me.fmin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.fmin.Visible = False
        '
        'sec
        '
        Me.sec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sec.ForeColor = System.Drawing.Color.White
        Me.sec.Location = New System.Drawing.Point(73, 17)
        Me.sec.Name = "sec"
        Me.sec.Size = New System.Drawing.Size(24, 13)
        Me.sec.TabIndex = 74
        Me.sec.Text = "sec"
        Me.sec.Visible = False
        '
        'entree
        '
        Me.entree.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.entree.BackColor = System.Drawing.Color.Transparent
        Me.entree.Controls.Add(Me.dh)
        Me.entree.Controls.Add(Me.dmin)
        Me.entree.Controls.Add(Me.dsec)
        Me.entree.Controls.Add(Me.dframe)
        Me.entree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.entree.ForeColor = System.Drawing.Color.White
        Me.entree.Location = New System.Drawing.Point(112, 344)
        Me.entree.Name = "entree"
        Me.entree.Size = New System.Drawing.Size(104, 40)
        Me.entree.TabIndex = 79
        Me.entree.TabStop = False
        Me.entree.Text = "Point d'entrée"
        '
        'dh
        '
        Me.dh.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dh.ForeColor = System.Drawing.Color.Black
        Me.dh.Location = New System.Drawing.Point(4, 14)
        Me.dh.MaxLength = 2
        Me.dh.Name = "dh"
        Me.dh.Size = New System.Drawing.Size(19, 20)
        Me.dh.TabIndex = 1
        Me.dh.Text = "00"
        Me.dh.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'dmin
        '
        Me.dmin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dmin.ForeColor = System.Drawing.Color.Black
        Me.dmin.Location = New System.Drawing.Point(29, 14)
        Me.dmin.MaxLength = 2
        Me.dmin.Name = "dmin"
        Me.dmin.Size = New System.Drawing.Size(19, 20)
        Me.dmin.TabIndex = 2
        Me.dmin.Text = "00"
        Me.dmin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'dsec
        '
        Me.dsec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dsec.ForeColor = System.Drawing.Color.Black
        Me.dsec.Location = New System.Drawing.Point(54, 14)
        Me.dsec.MaxLength = 2
        Me.dsec.Name = "dsec"
        Me.dsec.Size = New System.Drawing.Size(19, 20)
        Me.dsec.TabIndex = 3
        Me.dsec.Text = "00"
        Me.dsec.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'dframe
        '
        Me.dframe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dframe.ForeColor = System.Drawing.Color.Black
        Me.dframe.Location = New System.Drawing.Point(79, 14)
        Me.dframe.MaxLength = 2
        Me.dframe.Name = "dframe"
        Me.dframe.Size = New System.Drawing.Size(19, 20)
        Me.dframe.TabIndex = 4
        Me.dframe.Text = "00"
        Me.dframe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'fsec
        '
        Me.fsec.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.fsec.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.fsec.Cursor = System.Windows.Forms.Cursors.Default
        Me.fsec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fsec.ForeColor = System.Drawing.Color.White
        Me.fsec.Location = New System.Drawing.Point(61, 17)
        Me.fsec.MaxLength = 2
        Me.fsec.Name = "fsec"
        Me.fsec.Size = New System.Drawing.Size(12, 13)
        Me.fsec.TabIndex = 70
        Me.fsec.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.fsec.Visible = False
        '
        'suivante2
        '
        Me.suivante2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.suivante2.BackColor = System.Drawing.Color.Transparent
        Me.suivante2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.suivante2.Location = New System.Drawing.Point(538, 258)
        Me.suivante2.Name = "suivante2"
        Me.suivante2.Size = New System.Drawing.Size(24, 23)
        Me.suivante2.TabIndex = 99
        Me.suivante2.Text = ">"
        Me.suivante2.UseVisualStyleBackColor = False
        Me.suivante2.Visible = False
        '
        'arret2
        '
        Me.arret2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.arret2.BackColor = System.Drawing.Color.Transparent
        Me.arret2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.arret2.Location = New System.Drawing.Point(568, 258)
        Me.arret2.Name = "arret2"
        Me.arret2.Size = New System.Drawing.Size(65, 23)
        Me.arret2.TabIndex = 100
        Me.arret2.Text = "Annuler"
        Me.arret2.UseVisualStyleBackColor = False
        Me.arret2.Visible = False
        '
        'précédente2
        '
        Me.précédente2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.précédente2.BackColor = System.Drawing.Color.Transparent
        Me.précédente2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.précédente2.Location = New System.Drawing.Point(508, 258)
        Me.précédente2.Name = "précédente2"
        Me.précédente2.Size = New System.Drawing.Size(24, 23)
        Me.précédente2.TabIndex = 98
        Me.précédente2.Text = "<"
        Me.précédente2.UseVisualStyleBackColor = False
        Me.précédente2.Visible = False
        '
        'play2
        '
        Me.play2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.play2.BackColor = System.Drawing.Color.Transparent
        Me.play2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.play2.Location = New System.Drawing.Point(427, 258)
        Me.play2.Name = "play2"
        Me.play2.Size = New System.Drawing.Size(65, 23)
        Me.play2.TabIndex = 97
        Me.play2.Text = "Lire"
        Me.play2.UseVisualStyleBackColor = False
        Me.play2.Visible = False
        '
        'volume
        '
        Me.volume.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.volume.AutoSize = False
        Me.volume.LargeChange = 1
        Me.volume.Location = New System.Drawing.Point(458, 315)
        Me.volume.Name = "volume"
        Me.volume.Size = New System.Drawing.Size(82, 23)
        Me.volume.TabIndex = 95
        Me.volume.TickStyle = System.Windows.Forms.TickStyle.None
        Me.volume.Value = 5
        '
        'i
        '
        Me.i.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.i.ForeColor = System.Drawing.Color.White
        Me.i.Location = New System.Drawing.Point(108, 17)
        Me.i.Name = "i"
        Me.i.Size = New System.Drawing.Size(9, 13)
        Me.i.TabIndex = 75
        Me.i.Text = "i"
        Me.i.Visible = False
        '
        'sortie
        '
        Me.sortie.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.sortie.BackColor = System.Drawing.Color.Transparent
        Me.sortie.ForeColor = System.Drawing.Color.White
        Me.sortie.Location = New System.Drawing.Point(237, 443)
        Me.sortie.Name = "sortie"
        Me.sortie.Size = New System.Drawing.Size(93, 17)
        Me.sortie.TabIndex = 87
        Me.sortie.Text = "Point de sortie"
        Me.sortie.UseVisualStyleBackColor = False
        '
        'TrackBar2
        '
        Me.TrackBar2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.TrackBar2.Enabled = False
        Me.TrackBar2.LargeChange = 1
        Me.TrackBar2.Location = New System.Drawing.Point(222, 395)
        Me.TrackBar2.Name = "TrackBar2"
        Me.TrackBar2.Size = New System.Drawing.Size(308, 45)
        Me.TrackBar2.TabIndex = 86
        Me.TrackBar2.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.TrackBar2.Value = 10
        '
        'durée
        '
        Me.durée.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.durée.BackColor = System.Drawing.Color.Transparent
        Me.durée.Controls.Add(Me.total4)
        Me.durée.Controls.Add(Me.total3)
        Me.durée.Controls.Add(Me.total2)
        Me.durée.Controls.Add(Me.total1)
        Me.durée.Controls.Add(Me.fh)
        Me.durée.Controls.Add(Me.i)
        Me.durée.Controls.Add(Me.fmin)
        Me.durée.Controls.Add(Me.sec)
        Me.durée.Controls.Add(Me.fsec)
        Me.durée.Controls.Add(Me.min)
        Me.durée.Controls.Add(Me.fframe)
        Me.durée.Controls.Add(Me.h)
        Me.durée.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.durée.ForeColor = System.Drawing.Color.White
        Me.durée.Location = New System.Drawing.Point(112, 436)
        Me.durée.Name = "durée"
        Me.durée.Size = New System.Drawing.Size(119, 40)
        Me.durée.TabIndex = 82
        Me.durée.TabStop = False
        Me.durée.Text = "Durée totale"
        '
        'min
        '
        Me.min.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.min.ForeColor = System.Drawing.Color.White
        Me.min.Location = New System.Drawing.Point(39, 17)
        Me.min.Name = "min"
        Me.min.Size = New System.Drawing.Size(23, 13)
        Me.min.TabIndex = 73
        Me.min.Text = "min"
        Me.min.Visible = False
        '
        'fframe
        '
        Me.fframe.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.fframe.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.fframe.Cursor = System.Windows.Forms.Cursors.Default
        Me.fframe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fframe.ForeColor = System.Drawing.Color.White
        Me.fframe.Location = New System.Drawing.Point(96, 17)
        Me.fframe.MaxLength = 2
        Me.fframe.Name = "fframe"
        Me.fframe.Size = New System.Drawing.Size(12, 13)
        Me.fframe.TabIndex = 71
        Me.fframe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.fframe.Visible = False
        '
        'h
        '
        Me.h.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h.ForeColor = System.Drawing.Color.White
        Me.h.Location = New System.Drawing.Point(14, 17)
        Me.h.Name = "h"
        Me.h.Size = New System.Drawing.Size(13, 13)
        Me.h.TabIndex = 72
        Me.h.Text = "h"
        Me.h.Visible = False
        '
        'manuel
        '
        Me.manuel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.manuel.BackColor = System.Drawing.Color.Transparent
        Me.manuel.ForeColor = System.Drawing.Color.White
        Me.manuel.Location = New System.Drawing.Point(237, 459)
        Me.manuel.Name = "manuel"
        Me.manuel.Size = New System.Drawing.Size(90, 17)
        Me.manuel.TabIndex = 88
        Me.manuel.Text = "Mode manuel"
        Me.manuel.UseVisualStyleBackColor = False
        '
        'suivante
        '
        Me.suivante.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.suivante.BackColor = System.Drawing.Color.Transparent
        Me.suivante.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.suivante.Location = New System.Drawing.Point(222, 315)
        Me.suivante.Name = "suivante"
        Me.suivante.Size = New System.Drawing.Size(24, 23)
        Me.suivante.TabIndex = 83
        Me.suivante.Text = ">"
        Me.suivante.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(432, 320)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 93
        Me.Label2.Text = "Vol."
        '
        'précédente
        '
        Me.précédente.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.précédente.BackColor = System.Drawing.Color.Transparent
        Me.précédente.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.précédente.Location = New System.Drawing.Point(192, 315)
        Me.précédente.Name = "précédente"
        Me.précédente.Size = New System.Drawing.Size(24, 23)
        Me.précédente.TabIndex = 80
        Me.précédente.Text = "<"
        Me.précédente.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.TextBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.Firebrick
        Me.TextBox1.Location = New System.Drawing.Point(215, 52)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(226, 13)
        Me.TextBox1.TabIndex = 92
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'duration
        '
        Me.duration.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.duration.AutoSize = True
        Me.duration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.duration.ForeColor = System.Drawing.Color.Firebrick
        Me.duration.Location = New System.Drawing.Point(6, 315)
        Me.duration.Name = "duration"
        Me.duration.Size = New System.Drawing.Size(0, 13)
        Me.duration.TabIndex = 91
        '
        'TrackBar1
        '
        Me.TrackBar1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.TrackBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.TrackBar1.Location = New System.Drawing.Point(222, 344)
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(308, 45)
        Me.TrackBar1.TabIndex = 85
        '
        'arret
        '
        Me.arret.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.arret.BackColor = System.Drawing.Color.Transparent
        Me.arret.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.arret.Location = New System.Drawing.Point(252, 315)
        Me.arret.Name = "arret"
        Me.arret.Size = New System.Drawing.Size(65, 23)
        Me.arret.TabIndex = 84
        Me.arret.Text = "Arrêter"
        Me.arret.UseVisualStyleBackColor = False
        '
        'Timerglobal
        '
        Me.Timerglobal.Enabled = True
        '
        'play
        '
        Me.play.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.play.BackColor = System.Drawing.Color.Transparent
        Me.play.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.play.Location = New System.Drawing.Point(121, 315)
        Me.play.Name = "play"
        Me.play.Size = New System.Drawing.Size(65, 23)
        Me.play.TabIndex = 78
        Me.play.Text = "Lire"
        Me.play.UseVisualStyleBackColor = False
        '
        'reset
        '
        Me.reset.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.reset.BackColor = System.Drawing.Color.Transparent
        Me.reset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.reset.Location = New System.Drawing.Point(416, 446)
        Me.reset.Name = "reset"
        Me.reset.Size = New System.Drawing.Size(72, 23)
        Me.reset.TabIndex = 90
        Me.reset.Text = "Reset"
        Me.reset.UseVisualStyleBackColor = False
        '
        'QTplayer2
        '
        Me.QTplayer2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QTplayer2.Enabled = True
        Me.QTplayer2.Location = New System.Drawing.Point(423, 113)
        Me.QTplayer2.Name = "QTplayer2"
        Me.QTplayer2.OcxState = CType(resources.GetObject("QTplayer2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.QTplayer2.Size = New System.Drawing.Size(192, 192)
        Me.QTplayer2.TabIndex = 103
        Me.QTplayer2.Visible = False
        '
        'QTplayer
        '
        Me.QTplayer.Enabled = True
        Me.QTplayer.Location = New System.Drawing.Point(9, 71)
        Me.QTplayer.Name = "QTplayer"
        Me.QTplayer.OcxState = CType(resources.GetObject("QTplayer.OcxState"), System.Windows.Forms.AxHost.State)
        Me.QTplayer.Size = New System.Drawing.Size(421, 237)
        Me.QTplayer.TabIndex = 102
        '
        'Full
        '
        Me.Full.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Full.BackColor = System.Drawing.Color.Transparent
        Me.Full.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Full.Location = New System.Drawing.Point(550, 47)
        Me.Full.Name = "Full"
        Me.Full.Size = New System.Drawing.Size(86, 23)
        Me.Full.TabIndex = 104
        Me.Full.Text = "2nd Visualiseur"
        Me.Full.UseVisualStyleBackColor = False
        '
        'Screenshot
        '
        Me.Screenshot.Enabled = False
        Me.Screenshot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Screenshot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Screenshot.ForeColor = System.Drawing.Color.Black
        Me.Screenshot.Location = New System.Drawing.Point(9, 47)
        Me.Screenshot.Name = "Screenshot"
        Me.Screenshot.Size = New System.Drawing.Size(97, 23)
        Me.Screenshot.TabIndex = 128
        Me.Screenshot.Text = "Capture d'image"
        Me.Screenshot.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Panel1.BackgroundImage = My.Resources.lecteur
        Me.Panel1.Controls.Add(Me.Quit)
        Me.Panel1.Controls.Add(Me.Reduce)
        Me.Panel1.Controls.Add(Me.Maximize)
        Me.Panel1.Location = New System.Drawing.Point(103, -6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(440, 52)
        Me.Panel1.TabIndex = 94
        '
        'Quit
        '
        Me.Quit.BackgroundImage = My.Resources.quit2
        Me.Quit.Location = New System.Drawing.Point(407, 6)
        Me.Quit.Name = "Quit"
        Me.Quit.Size = New System.Drawing.Size(35, 15)
        Me.Quit.TabIndex = 130
        '
        'Reduce
        '
        Me.Reduce.BackgroundImage = CType(resources.GetObject("Reduce.BackgroundImage"), System.Drawing.Image)
        Me.Reduce.Location = New System.Drawing.Point(367, 6)
        Me.Reduce.Name = "Reduce"
        Me.Reduce.Size = New System.Drawing.Size(21, 15)
        Me.Reduce.TabIndex = 130
        '
        'Maximize
        '
        Me.Maximize.BackgroundImage = My.Resources.max2
        Me.Maximize.Location = New System.Drawing.Point(388, 6)
        Me.Maximize.Name = "Maximize"
        Me.Maximize.Size = New System.Drawing.Size(21, 15)
        Me.Maximize.TabIndex = 129
        '
        'Fond
        '
        Me.Fond.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Fond.BackgroundImage = My.Resources.FondNeutre
        Me.Fond.Controls.Add(Me.Quit2)
        Me.Fond.Controls.Add(Me.Reduce2)
        Me.Fond.Controls.Add(Me.Maximize2)
        Me.Fond.Location = New System.Drawing.Point(0, -6)
        Me.Fond.Name = "Fond"
        Me.Fond.Size = New System.Drawing.Size(81, 52)
        Me.Fond.TabIndex = 129
        '
        'Quit2
        '
        Me.Quit2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Quit2.BackgroundImage = My.Resources.quit2
        Me.Quit2.Location = New System.Drawing.Point(46, 6)
        Me.Quit2.Name = "Quit2"
        Me.Quit2.Size = New System.Drawing.Size(35, 15)
        Me.Quit2.TabIndex = 132
        Me.Quit2.Visible = False
        '
        'Reduce2
        '
        Me.Reduce2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Reduce2.BackgroundImage = CType(resources.GetObject("Reduce2.BackgroundImage"), System.Drawing.Image)
        Me.Reduce2.Location = New System.Drawing.Point(6, 6)
        Me.Reduce2.Name = "Reduce2"
        Me.Reduce2.Size = New System.Drawing.Size(21, 15)
        Me.Reduce2.TabIndex = 133
        Me.Reduce2.Visible = False
        '
        'Maximize2
        '
        Me.Maximize2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Maximize2.BackgroundImage = My.Resources.max2
        Me.Maximize2.Location = New System.Drawing.Point(27, 6)
        Me.Maximize2.Name = "Maximize2"
        Me.Maximize2.Size = New System.Drawing.Size(21, 15)
        Me.Maximize2.TabIndex = 131
        Me.Maximize2.Visible = False
        '
        'Form3
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(646, 482)
        Me.Controls.Add(Me.Fond)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Screenshot)
        Me.Controls.Add(Me.Full)
        Me.Controls.Add(Me.QTplayer2)
        Me.Controls.Add(Me.QTplayer)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.fin)
        Me.Controls.Add(Me.entree)
        Me.Controls.Add(Me.suivante2)
        Me.Controls.Add(Me.arret2)
        Me.Controls.Add(Me.précédente2)
        Me.Controls.Add(Me.play2)
        Me.Controls.Add(Me.volume)
        Me.Controls.Add(Me.sortie)
        Me.Controls.Add(Me.TrackBar2)
        Me.Controls.Add(Me.durée)
        Me.Controls.Add(Me.manuel)
        Me.Controls.Add(Me.suivante)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.précédente)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.duration)
        Me.Controls.Add(Me.TrackBar1)
        Me.Controls.Add(Me.arret)
        Me.Controls.Add(Me.play)
        Me.Controls.Add(Me.reset)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(440, 482)
        Me.Name = "Form3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Changement du point d'entrée et de sortie"
        Me.fin.ResumeLayout(False)
        Me.fin.PerformLayout()
        Me.entree.ResumeLayout(False)
        Me.entree.PerformLayout()
        CType(Me.volume, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.durée.ResumeLayout(False)
        Me.durée.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.QTplayer2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.QTplayer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Fond.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents total4 As System.Windows.Forms.TextBox
    Friend WithEvents total3 As System.Windows.Forms.TextBox
    Friend WithEvents total2 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents total1 As System.Windows.Forms.TextBox
    Friend WithEvents fh As System.Windows.Forms.TextBox
    Friend WithEvents fin As System.Windows.Forms.GroupBox
    Friend WithEvents sh As System.Windows.Forms.TextBox
    Friend WithEvents smin As System.Windows.Forms.TextBox
    Friend WithEvents ssec As System.Windows.Forms.TextBox
    Friend WithEvents sframe As System.Windows.Forms.TextBox
    Friend WithEvents fmin As System.Windows.Forms.TextBox
    Friend WithEvents sec As System.Windows.Forms.Label
    Friend WithEvents entree As System.Windows.Forms.GroupBox
    Friend WithEvents dh As System.Windows.Forms.TextBox
    Friend WithEvents dmin As System.Windows.Forms.TextBox
    Friend WithEvents dsec As System.Windows.Forms.TextBox
    Friend WithEvents dframe As System.Windows.Forms.TextBox
    Friend WithEvents fsec As System.Windows.Forms.TextBox
    Friend WithEvents suivante2 As System.Windows.Forms.Button
    Friend WithEvents arret2 As System.Windows.Forms.Button
    Friend WithEvents précédente2 As System.Windows.Forms.Button
    Friend WithEvents play2 As System.Windows.Forms.Button
    Friend WithEvents volume As System.Windows.Forms.TrackBar
    Friend WithEvents i As System.Windows.Forms.Label
    Friend WithEvents sortie As System.Windows.Forms.CheckBox
    Friend WithEvents TrackBar2 As System.Windows.Forms.TrackBar
    Friend WithEvents durée As System.Windows.Forms.GroupBox
    Friend WithEvents min As System.Windows.Forms.Label
    Friend WithEvents fframe As System.Windows.Forms.TextBox
    Friend WithEvents h As System.Windows.Forms.Label
    Friend WithEvents manuel As System.Windows.Forms.CheckBox
    Friend WithEvents suivante As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents précédente As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents duration As System.Windows.Forms.Label
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents arret As System.Windows.Forms.Button
    Friend WithEvents Timerglobal As System.Windows.Forms.Timer
    Friend WithEvents play As System.Windows.Forms.Button
    Friend WithEvents reset As System.Windows.Forms.Button
    Friend WithEvents QTplayer2 As AxQTOControlLib.AxQTControl
    Friend WithEvents QTplayer As AxQTOControlLib.AxQTControl
    Friend WithEvents Full As System.Windows.Forms.Button
    Friend WithEvents Screenshot As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Reduce As System.Windows.Forms.Panel
    Friend WithEvents Maximize As System.Windows.Forms.Panel
    Friend WithEvents Quit As System.Windows.Forms.Panel
    Friend WithEvents Fond As System.Windows.Forms.Panel
    Friend WithEvents Quit2 As System.Windows.Forms.Panel
    Friend WithEvents Reduce2 As System.Windows.Forms.Panel
    Friend WithEvents Maximize2 As System.Windows.Forms.Panel
End Class
End Namespace

Namespace Shutter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
        Me.h264 = New System.Windows.Forms.GroupBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.H264pixels = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.t = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.sec = New System.Windows.Forms.TextBox()
        Me.min = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.h = New System.Windows.Forms.TextBox()
        Me.CalculName = New System.Windows.Forms.TextBox()
        Me.lossless = New System.Windows.Forms.CheckBox()
        Me.vdebit = New System.Windows.Forms.ComboBox()
        Me.vaudio = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.crop = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.passages = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.H264OK = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape4 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.TcOk = New System.Windows.Forms.Button()
        Me.tc4 = New System.Windows.Forms.TextBox()
        Me.tc3 = New System.Windows.Forms.TextBox()
        Me.tc2 = New System.Windows.Forms.TextBox()
        Me.tc1 = New System.Windows.Forms.TextBox()
        Me.tc = New System.Windows.Forms.CheckBox()
        Me.inandout = New System.Windows.Forms.CheckBox()
        Me.Reset1 = New System.Windows.Forms.Button()
        Me.timelapse = New System.Windows.Forms.GroupBox()
        Me.wide = New System.Windows.Forms.CheckBox()
        Me.autotime = New System.Windows.Forms.CheckBox()
        Me.compress = New System.Windows.Forms.CheckBox()
        Me.raw = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.fsec = New System.Windows.Forms.TextBox()
        Me.fmin = New System.Windows.Forms.TextBox()
        Me.frame = New System.Windows.Forms.TextBox()
        Me.pointentree = New System.Windows.Forms.GroupBox()
        Me.timecode = New System.Windows.Forms.GroupBox()
        Me.tcin = New System.Windows.Forms.CheckBox()
        Me.resolution = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.vpixels = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.bpixels = New System.Windows.Forms.Button()
        Me.Advanced = New System.Windows.Forms.GroupBox()
        Me.FieldOrder = New System.Windows.Forms.Label()
        Me.ForceProgressive = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxFPS = New System.Windows.Forms.ComboBox()
        Me.ConvFPS = New System.Windows.Forms.CheckBox()
        Me.fps = New System.Windows.Forms.CheckBox()
        Me.Force709 = New System.Windows.Forms.CheckBox()
        Me.ForceRGB = New System.Windows.Forms.CheckBox()
        Me.ForceInterlace = New System.Windows.Forms.CheckBox()
        Me.ForceDeinterlace = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Preview = New System.Windows.Forms.ToolTip(Me.components)
        Me.Develop = New System.Windows.Forms.ToolTip(Me.components)
        Me.h264.SuspendLayout()
        Me.timelapse.SuspendLayout()
        Me.pointentree.SuspendLayout()
        Me.timecode.SuspendLayout()
        Me.resolution.SuspendLayout()
        Me.Advanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'h264
        '
        Me.h264.BackColor = System.Drawing.Color.Transparent
        Me.h264.Controls.Add(Me.Panel3)
        Me.h264.Controls.Add(Me.Label6)
        Me.h264.Controls.Add(Me.H264pixels)
        Me.h264.Controls.Add(Me.Label12)
        Me.h264.Controls.Add(Me.Label14)
        Me.h264.Controls.Add(Me.Label11)
        Me.h264.Controls.Add(Me.t)
        Me.h264.Controls.Add(Me.Label17)
        Me.h264.Controls.Add(Me.Label16)
        Me.h264.Controls.Add(Me.Label15)
        Me.h264.Controls.Add(Me.sec)
        Me.h264.Controls.Add(Me.min)
        Me.h264.Controls.Add(Me.Label10)
        Me.h264.Controls.Add(Me.h)
        Me.h264.Controls.Add(Me.CalculName)
        Me.h264.Controls.Add(Me.lossless)
        Me.h264.Controls.Add(Me.vdebit)
        Me.h264.Controls.Add(Me.vaudio)
        Me.h264.Controls.Add(Me.Label18)
        Me.h264.Controls.Add(Me.crop)
        Me.h264.Controls.Add(Me.Label7)
        Me.h264.Controls.Add(Me.passages)
        Me.h264.Controls.Add(Me.Label3)
        Me.h264.Controls.Add(Me.H264OK)
        Me.h264.Controls.Add(Me.Label2)
        Me.h264.Controls.Add(Me.ShapeContainer1)
        Me.h264.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h264.ForeColor = System.Drawing.Color.White
        Me.h264.Location = New System.Drawing.Point(6, 204)
        Me.h264.Name = "h264"
        Me.h264.Size = New System.Drawing.Size(235, 191)
        Me.h264.TabIndex = 3
        Me.h264.TabStop = False
        Me.h264.Text = "H.264/H.265 Paramètres"
        '
        'Panel3
        '
        Me.Panel3.BackgroundImage = CType(resources.GetObject("Panel3.BackgroundImage"), System.Drawing.Image)
        Me.Panel3.Location = New System.Drawing.Point(9, 68)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(16, 16)
        Me.Panel3.TabIndex = 35
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(31, 68)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "Taille :"
        '
        'H264pixels
        '
        Me.H264pixels.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.H264pixels.ForeColor = System.Drawing.Color.Black
        Me.H264pixels.FormattingEnabled = True
        Me.H264pixels.ItemHeight = 13
        Me.H264pixels.Items.AddRange(New Object() {"Source", "1920x1080", "1440x1080", "1280x720", "1024x768", "1024x576", "854x480", "720x576", "640x360", "320x180"})
        Me.H264pixels.Location = New System.Drawing.Point(73, 65)
        Me.H264pixels.Name = "H264pixels"
        Me.H264pixels.Size = New System.Drawing.Size(80, 21)
        Me.H264pixels.TabIndex = 32
        Me.H264pixels.Text = "Source"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(153, 68)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(33, 13)
        Me.Label12.TabIndex = 36
        Me.Label12.Text = "pixels"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(153, 148)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(22, 13)
        Me.Label14.TabIndex = 31
        Me.Label14.Text = "Mo"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(24, 148)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(38, 13)
        Me.Label11.TabIndex = 30
        Me.Label11.Text = "Taille :"
        '
        't
        '
        Me.t.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.t.Location = New System.Drawing.Point(98, 144)
        Me.t.Name = "t"
        Me.t.Size = New System.Drawing.Size(55, 20)
        Me.t.TabIndex = 28
        Me.t.Text = "2000"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(169, 41)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(24, 13)
        Me.Label17.TabIndex = 27
        Me.Label17.Text = "sec"
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(127, 41)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(23, 13)
        Me.Label16.TabIndex = 26
        Me.Label16.Text = "min"
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(93, 41)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(13, 13)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "h"
        '
        'sec
        '
        Me.sec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sec.Location = New System.Drawing.Point(151, 38)
        Me.sec.MaxLength = 3
        Me.sec.Name = "sec"
        Me.sec.ReadOnly = True
        Me.sec.Size = New System.Drawing.Size(18, 20)
        Me.sec.TabIndex = 23
        Me.sec.Text = "00"
        Me.sec.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'min
        '
        Me.min.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.min.Location = New System.Drawing.Point(107, 38)
        Me.min.MaxLength = 2
        Me.min.Name = "min"
        Me.min.ReadOnly = True
        Me.min.Size = New System.Drawing.Size(19, 20)
        Me.min.TabIndex = 22
        Me.min.Text = "00"
        Me.min.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(24, 42)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(42, 13)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "Durée :"
        '
        'h
        '
        Me.h.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h.Location = New System.Drawing.Point(73, 38)
        Me.h.MaxLength = 2
        Me.h.Name = "h"
        Me.h.ReadOnly = True
        Me.h.Size = New System.Drawing.Size(19, 20)
        Me.h.TabIndex = 21
        Me.h.Text = "00"
        Me.h.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CalculName
        '
        Me.CalculName.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.CalculName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CalculName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CalculName.ForeColor = System.Drawing.Color.Firebrick
        Me.CalculName.Location = New System.Drawing.Point(6, 19)
        Me.CalculName.Name = "CalculName"
        Me.CalculName.Size = New System.Drawing.Size(223, 13)
        Me.CalculName.TabIndex = 13
        Me.CalculName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lossless
        '
        Me.lossless.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lossless.Location = New System.Drawing.Point(169, 168)
        Me.lossless.Name = "lossless"
        Me.lossless.Size = New System.Drawing.Size(66, 17)
        Me.lossless.TabIndex = 10
        Me.lossless.Text = "Lossless"
        Me.lossless.UseVisualStyleBackColor = True
        '
        'vdebit
        '
        Me.vdebit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.vdebit.ForeColor = System.Drawing.Color.Black
        Me.vdebit.FormattingEnabled = True
        Me.vdebit.Items.AddRange(New Object() {"50000", "40000", "30000", "25000", "20000", "15000", "10000", "8000", "5000", "2500", "2000", "1500", "1000", "500"})
        Me.vdebit.Location = New System.Drawing.Point(98, 92)
        Me.vdebit.Name = "vdebit"
        Me.vdebit.Size = New System.Drawing.Size(55, 21)
        Me.vdebit.TabIndex = 2
        Me.vdebit.Text = "5000"
        '
        'vaudio
        '
        Me.vaudio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.vaudio.ForeColor = System.Drawing.Color.Black
        Me.vaudio.FormattingEnabled = True
        Me.vaudio.Items.AddRange(New Object() {"320", "256", "192", "128", "96", "0"})
        Me.vaudio.Location = New System.Drawing.Point(98, 119)
        Me.vaudio.Name = "vaudio"
        Me.vaudio.Size = New System.Drawing.Size(55, 21)
        Me.vaudio.TabIndex = 3
        Me.vaudio.Text = "256"
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(24, 121)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(68, 13)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "Débit Audio :"
        '
        'crop
        '
        Me.crop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.crop.Location = New System.Drawing.Point(87, 168)
        Me.crop.Name = "crop"
        Me.crop.Size = New System.Drawing.Size(82, 17)
        Me.crop.TabIndex = 9
        Me.crop.Text = "Format 2:39"
        Me.crop.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(154, 121)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "kb/s"
        '
        'passages
        '
        Me.passages.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.passages.Location = New System.Drawing.Point(6, 168)
        Me.passages.Name = "passages"
        Me.passages.Size = New System.Drawing.Size(80, 17)
        Me.passages.TabIndex = 8
        Me.passages.Text = "2 passages"
        Me.passages.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(154, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "kb/s"
        '
        'H264OK
        '
        Me.H264OK.BackColor = System.Drawing.Color.Transparent
        Me.H264OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.H264OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.H264OK.ForeColor = System.Drawing.Color.Black
        Me.H264OK.Location = New System.Drawing.Point(187, 65)
        Me.H264OK.Name = "H264OK"
        Me.H264OK.Size = New System.Drawing.Size(42, 21)
        Me.H264OK.TabIndex = 5
        Me.H264OK.Text = "OK"
        Me.H264OK.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(24, 95)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Débit Vidéo :"
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(3, 16)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape4, Me.LineShape3, Me.LineShape2, Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(229, 172)
        Me.ShapeContainer1.TabIndex = 37
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape4
        '
        Me.LineShape4.BorderColor = System.Drawing.Color.White
        Me.LineShape4.BorderStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.LineShape4.BorderWidth = 2
        Me.LineShape4.Cursor = System.Windows.Forms.Cursors.Default
        Me.LineShape4.Enabled = False
        Me.LineShape4.Name = "LineShape4"
        Me.LineShape4.SelectionColor = System.Drawing.Color.White
        Me.LineShape4.X1 = 206
        Me.LineShape4.X2 = 206
        Me.LineShape4.Y1 = 70
        Me.LineShape4.Y2 = 139
        '
        'LineShape3
        '
        Me.LineShape3.BorderColor = System.Drawing.Color.White
        Me.LineShape3.BorderStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.LineShape3.BorderWidth = 2
        Me.LineShape3.Cursor = System.Windows.Forms.Cursors.Default
        Me.LineShape3.Enabled = False
        Me.LineShape3.Name = "LineShape3"
        Me.LineShape3.SelectionColor = System.Drawing.Color.White
        Me.LineShape3.X1 = 181
        Me.LineShape3.X2 = 206
        Me.LineShape3.Y1 = 88
        Me.LineShape3.Y2 = 88
        '
        'LineShape2
        '
        Me.LineShape2.BorderColor = System.Drawing.Color.White
        Me.LineShape2.BorderStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.LineShape2.BorderWidth = 2
        Me.LineShape2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LineShape2.Enabled = False
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.SelectionColor = System.Drawing.Color.White
        Me.LineShape2.X1 = 181
        Me.LineShape2.X2 = 205
        Me.LineShape2.Y1 = 113
        Me.LineShape2.Y2 = 113
        '
        'LineShape1
        '
        Me.LineShape1.BorderColor = System.Drawing.Color.White
        Me.LineShape1.BorderStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.LineShape1.BorderWidth = 2
        Me.LineShape1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LineShape1.Enabled = False
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.SelectionColor = System.Drawing.Color.White
        Me.LineShape1.X1 = 174
        Me.LineShape1.X2 = 205
        Me.LineShape1.Y1 = 138
        Me.LineShape1.Y2 = 138
        '
        'TcOk
        '
        Me.TcOk.BackColor = System.Drawing.Color.Transparent
        Me.TcOk.Enabled = False
        Me.TcOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TcOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TcOk.ForeColor = System.Drawing.Color.Black
        Me.TcOk.Location = New System.Drawing.Point(187, 12)
        Me.TcOk.Name = "TcOk"
        Me.TcOk.Size = New System.Drawing.Size(42, 20)
        Me.TcOk.TabIndex = 6
        Me.TcOk.Text = "OK"
        Me.TcOk.UseVisualStyleBackColor = False
        '
        'tc4
        '
        Me.tc4.Enabled = False
        Me.tc4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tc4.ForeColor = System.Drawing.Color.Black
        Me.tc4.Location = New System.Drawing.Point(164, 13)
        Me.tc4.MaxLength = 2
        Me.tc4.Name = "tc4"
        Me.tc4.Size = New System.Drawing.Size(19, 20)
        Me.tc4.TabIndex = 5
        Me.tc4.Text = "00"
        Me.tc4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tc3
        '
        Me.tc3.Enabled = False
        Me.tc3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tc3.ForeColor = System.Drawing.Color.Black
        Me.tc3.Location = New System.Drawing.Point(139, 13)
        Me.tc3.MaxLength = 2
        Me.tc3.Name = "tc3"
        Me.tc3.Size = New System.Drawing.Size(19, 20)
        Me.tc3.TabIndex = 4
        Me.tc3.Text = "00"
        Me.tc3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tc2
        '
        Me.tc2.Enabled = False
        Me.tc2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tc2.ForeColor = System.Drawing.Color.Black
        Me.tc2.Location = New System.Drawing.Point(114, 13)
        Me.tc2.MaxLength = 2
        Me.tc2.Name = "tc2"
        Me.tc2.Size = New System.Drawing.Size(19, 20)
        Me.tc2.TabIndex = 3
        Me.tc2.Text = "00"
        Me.tc2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tc1
        '
        Me.tc1.Enabled = False
        Me.tc1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tc1.ForeColor = System.Drawing.Color.Black
        Me.tc1.Location = New System.Drawing.Point(89, 13)
        Me.tc1.MaxLength = 2
        Me.tc1.Name = "tc1"
        Me.tc1.Size = New System.Drawing.Size(19, 20)
        Me.tc1.TabIndex = 2
        Me.tc1.Text = "10"
        Me.tc1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tc
        '
        Me.tc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tc.ForeColor = System.Drawing.Color.White
        Me.tc.Location = New System.Drawing.Point(6, 15)
        Me.tc.Name = "tc"
        Me.tc.Size = New System.Drawing.Size(82, 17)
        Me.tc.TabIndex = 1
        Me.tc.Text = "Afficher :"
        Me.tc.UseVisualStyleBackColor = True
        '
        'inandout
        '
        Me.inandout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.inandout.ForeColor = System.Drawing.Color.White
        Me.inandout.Location = New System.Drawing.Point(6, 17)
        Me.inandout.Name = "inandout"
        Me.inandout.Size = New System.Drawing.Size(223, 17)
        Me.inandout.TabIndex = 1
        Me.inandout.Text = "Changement du point d'entrée et de sortie"
        Me.inandout.UseVisualStyleBackColor = True
        '
        'Reset1
        '
        Me.Reset1.BackColor = System.Drawing.Color.Transparent
        Me.Reset1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Reset1.Location = New System.Drawing.Point(6, 539)
        Me.Reset1.Name = "Reset1"
        Me.Reset1.Size = New System.Drawing.Size(235, 22)
        Me.Reset1.TabIndex = 5
        Me.Reset1.Text = "Reset"
        Me.Reset1.UseVisualStyleBackColor = False
        '
        'timelapse
        '
        Me.timelapse.BackColor = System.Drawing.Color.Transparent
        Me.timelapse.Controls.Add(Me.wide)
        Me.timelapse.Controls.Add(Me.autotime)
        Me.timelapse.Controls.Add(Me.compress)
        Me.timelapse.Controls.Add(Me.raw)
        Me.timelapse.Controls.Add(Me.Label22)
        Me.timelapse.Controls.Add(Me.Button7)
        Me.timelapse.Controls.Add(Me.Button6)
        Me.timelapse.Controls.Add(Me.Label21)
        Me.timelapse.Controls.Add(Me.Label20)
        Me.timelapse.Controls.Add(Me.Label19)
        Me.timelapse.Controls.Add(Me.fsec)
        Me.timelapse.Controls.Add(Me.fmin)
        Me.timelapse.Controls.Add(Me.frame)
        Me.timelapse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.timelapse.ForeColor = System.Drawing.Color.White
        Me.timelapse.Location = New System.Drawing.Point(6, 98)
        Me.timelapse.Name = "timelapse"
        Me.timelapse.Size = New System.Drawing.Size(235, 100)
        Me.timelapse.TabIndex = 2
        Me.timelapse.TabStop = False
        Me.timelapse.Text = "Timelapse"
        '
        'wide
        '
        Me.wide.AutoSize = True
        Me.wide.Checked = True
        Me.wide.CheckState = System.Windows.Forms.CheckState.Checked
        Me.wide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wide.Location = New System.Drawing.Point(174, 73)
        Me.wide.Name = "wide"
        Me.wide.Size = New System.Drawing.Size(49, 17)
        Me.wide.TabIndex = 9
        Me.wide.Text = "16/9"
        Me.wide.UseVisualStyleBackColor = True
        '
        'autotime
        '
        Me.autotime.Checked = True
        Me.autotime.CheckState = System.Windows.Forms.CheckState.Checked
        Me.autotime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.autotime.Location = New System.Drawing.Point(121, 73)
        Me.autotime.Name = "autotime"
        Me.autotime.Size = New System.Drawing.Size(48, 17)
        Me.autotime.TabIndex = 8
        Me.autotime.Text = "Auto"
        Me.autotime.UseVisualStyleBackColor = True
        '
        'compress
        '
        Me.compress.Checked = True
        Me.compress.CheckState = System.Windows.Forms.CheckState.Checked
        Me.compress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.compress.Location = New System.Drawing.Point(65, 73)
        Me.compress.Name = "compress"
        Me.compress.Size = New System.Drawing.Size(55, 17)
        Me.compress.TabIndex = 7
        Me.compress.Text = "H.264"
        Me.compress.UseVisualStyleBackColor = True
        '
        'raw
        '
        Me.raw.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.raw.Location = New System.Drawing.Point(9, 73)
        Me.raw.Name = "raw"
        Me.raw.Size = New System.Drawing.Size(56, 17)
        Me.raw.TabIndex = 6
        Me.raw.Text = "RAW"
        Me.raw.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.White
        Me.Label22.Location = New System.Drawing.Point(33, 47)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(42, 13)
        Me.Label22.TabIndex = 24
        Me.Label22.Text = "Durée :"
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.Transparent
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.ForeColor = System.Drawing.Color.Black
        Me.Button7.Location = New System.Drawing.Point(187, 44)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(42, 20)
        Me.Button7.TabIndex = 5
        Me.Button7.Text = "OK"
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.Transparent
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.ForeColor = System.Drawing.Color.Black
        Me.Button6.Location = New System.Drawing.Point(187, 18)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(42, 20)
        Me.Button6.TabIndex = 2
        Me.Button6.Text = "OK"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(10, 21)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(109, 13)
        Me.Label21.TabIndex = 22
        Me.Label21.Text = "Images par seconde :"
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.White
        Me.Label20.Location = New System.Drawing.Point(154, 47)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(24, 13)
        Me.Label20.TabIndex = 21
        Me.Label20.Text = "sec"
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(99, 47)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(23, 13)
        Me.Label19.TabIndex = 3
        Me.Label19.Text = "min"
        '
        'fsec
        '
        Me.fsec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fsec.ForeColor = System.Drawing.Color.Black
        Me.fsec.Location = New System.Drawing.Point(122, 44)
        Me.fsec.MaxLength = 3
        Me.fsec.Name = "fsec"
        Me.fsec.Size = New System.Drawing.Size(31, 20)
        Me.fsec.TabIndex = 4
        Me.fsec.Text = "30"
        Me.fsec.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'fmin
        '
        Me.fmin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fmin.ForeColor = System.Drawing.Color.Black
        Me.fmin.Location = New System.Drawing.Point(79, 44)
        Me.fmin.MaxLength = 2
        Me.fmin.Name = "fmin"
        Me.fmin.Size = New System.Drawing.Size(19, 20)
        Me.fmin.TabIndex = 3
        Me.fmin.Text = "1"
        Me.fmin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frame
        '
        Me.frame.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frame.ForeColor = System.Drawing.Color.Black
        Me.frame.Location = New System.Drawing.Point(122, 18)
        Me.frame.MaxLength = 4
        Me.frame.Name = "frame"
        Me.frame.Size = New System.Drawing.Size(31, 20)
        Me.frame.TabIndex = 1
        Me.frame.Text = "25"
        Me.frame.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pointentree
        '
        Me.pointentree.BackColor = System.Drawing.Color.Transparent
        Me.pointentree.Controls.Add(Me.inandout)
        Me.pointentree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pointentree.ForeColor = System.Drawing.Color.White
        Me.pointentree.Location = New System.Drawing.Point(247, 123)
        Me.pointentree.Name = "pointentree"
        Me.pointentree.Size = New System.Drawing.Size(235, 39)
        Me.pointentree.TabIndex = 5
        Me.pointentree.TabStop = False
        Me.pointentree.Text = "Point d'entrée et sortie"
        '
        'timecode
        '
        Me.timecode.BackColor = System.Drawing.Color.Transparent
        Me.timecode.Controls.Add(Me.tcin)
        Me.timecode.Controls.Add(Me.tc)
        Me.timecode.Controls.Add(Me.tc1)
        Me.timecode.Controls.Add(Me.tc2)
        Me.timecode.Controls.Add(Me.tc3)
        Me.timecode.Controls.Add(Me.tc4)
        Me.timecode.Controls.Add(Me.TcOk)
        Me.timecode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.timecode.ForeColor = System.Drawing.Color.White
        Me.timecode.Location = New System.Drawing.Point(247, 53)
        Me.timecode.Name = "timecode"
        Me.timecode.Size = New System.Drawing.Size(235, 64)
        Me.timecode.TabIndex = 4
        Me.timecode.TabStop = False
        Me.timecode.Text = "Timecode"
        '
        'tcin
        '
        Me.tcin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tcin.ForeColor = System.Drawing.Color.White
        Me.tcin.Location = New System.Drawing.Point(6, 39)
        Me.tcin.Name = "tcin"
        Me.tcin.Size = New System.Drawing.Size(223, 17)
        Me.tcin.TabIndex = 7
        Me.tcin.Text = "Afficher le timecode interne de la vidéo"
        Me.tcin.UseVisualStyleBackColor = True
        '
        'resolution
        '
        Me.resolution.BackColor = System.Drawing.Color.Transparent
        Me.resolution.Controls.Add(Me.Panel2)
        Me.resolution.Controls.Add(Me.Label9)
        Me.resolution.Controls.Add(Me.vpixels)
        Me.resolution.Controls.Add(Me.Label8)
        Me.resolution.Controls.Add(Me.bpixels)
        Me.resolution.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.resolution.ForeColor = System.Drawing.Color.White
        Me.resolution.Location = New System.Drawing.Point(6, 53)
        Me.resolution.Name = "resolution"
        Me.resolution.Size = New System.Drawing.Size(235, 39)
        Me.resolution.TabIndex = 7
        Me.resolution.TabStop = False
        Me.resolution.Text = "Résolution"
        '
        'Panel2
        '
        Me.Panel2.BackgroundImage = CType(resources.GetObject("Panel2.BackgroundImage"), System.Drawing.Image)
        Me.Panel2.Location = New System.Drawing.Point(9, 16)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(16, 16)
        Me.Panel2.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(31, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(38, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Taille :"
        '
        'vpixels
        '
        Me.vpixels.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.vpixels.ForeColor = System.Drawing.Color.Black
        Me.vpixels.FormattingEnabled = True
        Me.vpixels.ItemHeight = 13
        Me.vpixels.Items.AddRange(New Object() {"Source", "2:1", "4:1", "8:1", "1920x1080", "1440x1080", "1280x720", "1024x768", "1024x576", "1000x1000", "854x480", "720x576", "640x360", "500x500", "320x180", "200x200", "100x100", "86x73", "50x50"})
        Me.vpixels.Location = New System.Drawing.Point(73, 12)
        Me.vpixels.Name = "vpixels"
        Me.vpixels.Size = New System.Drawing.Size(80, 21)
        Me.vpixels.TabIndex = 1
        Me.vpixels.Text = "Source"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(153, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(33, 13)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "pixels"
        '
        'bpixels
        '
        Me.bpixels.BackColor = System.Drawing.Color.Transparent
        Me.bpixels.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bpixels.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bpixels.ForeColor = System.Drawing.Color.Black
        Me.bpixels.Location = New System.Drawing.Point(187, 12)
        Me.bpixels.Name = "bpixels"
        Me.bpixels.Size = New System.Drawing.Size(42, 21)
        Me.bpixels.TabIndex = 2
        Me.bpixels.Text = "OK"
        Me.bpixels.UseVisualStyleBackColor = False
        '
        'Advanced
        '
        Me.Advanced.BackColor = System.Drawing.Color.Transparent
        Me.Advanced.Controls.Add(Me.FieldOrder)
        Me.Advanced.Controls.Add(Me.ForceProgressive)
        Me.Advanced.Controls.Add(Me.Label5)
        Me.Advanced.Controls.Add(Me.ComboBoxFPS)
        Me.Advanced.Controls.Add(Me.ConvFPS)
        Me.Advanced.Controls.Add(Me.fps)
        Me.Advanced.Controls.Add(Me.Force709)
        Me.Advanced.Controls.Add(Me.ForceRGB)
        Me.Advanced.Controls.Add(Me.ForceInterlace)
        Me.Advanced.Controls.Add(Me.ForceDeinterlace)
        Me.Advanced.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Advanced.ForeColor = System.Drawing.Color.White
        Me.Advanced.Location = New System.Drawing.Point(247, 168)
        Me.Advanced.Name = "Advanced"
        Me.Advanced.Size = New System.Drawing.Size(235, 119)
        Me.Advanced.TabIndex = 8
        Me.Advanced.TabStop = False
        Me.Advanced.Text = "Fonctions avancées"
        '
        'FieldOrder
        '
        Me.FieldOrder.AutoSize = True
        Me.FieldOrder.BackColor = System.Drawing.Color.DimGray
        Me.FieldOrder.Location = New System.Drawing.Point(161, 49)
        Me.FieldOrder.Name = "FieldOrder"
        Me.FieldOrder.Size = New System.Drawing.Size(29, 13)
        Me.FieldOrder.TabIndex = 10
        Me.FieldOrder.Text = "TFF"
        '
        'ForceProgressive
        '
        Me.ForceProgressive.AutoSize = True
        Me.ForceProgressive.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForceProgressive.Location = New System.Drawing.Point(6, 16)
        Me.ForceProgressive.Name = "ForceProgressive"
        Me.ForceProgressive.Size = New System.Drawing.Size(119, 17)
        Me.ForceProgressive.TabIndex = 9
        Me.ForceProgressive.Text = "Forcer en progressif"
        Me.ForceProgressive.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(210, 97)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(19, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "i/s"
        '
        'ComboBoxFPS
        '
        Me.ComboBoxFPS.Enabled = False
        Me.ComboBoxFPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxFPS.FormattingEnabled = True
        Me.ComboBoxFPS.Items.AddRange(New Object() {"23,976", "24", "25", "29,97", "30", "48", "50", "59,94", "60"})
        Me.ComboBoxFPS.Location = New System.Drawing.Point(174, 93)
        Me.ComboBoxFPS.Name = "ComboBoxFPS"
        Me.ComboBoxFPS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboBoxFPS.Size = New System.Drawing.Size(36, 21)
        Me.ComboBoxFPS.TabIndex = 7
        Me.ComboBoxFPS.Text = "25"
        '
        'ConvFPS
        '
        Me.ConvFPS.AutoSize = True
        Me.ConvFPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConvFPS.Location = New System.Drawing.Point(108, 96)
        Me.ConvFPS.Name = "ConvFPS"
        Me.ConvFPS.Size = New System.Drawing.Size(68, 17)
        Me.ConvFPS.TabIndex = 6
        Me.ConvFPS.Text = "Convertir"
        Me.ConvFPS.UseVisualStyleBackColor = True
        '
        'fps
        '
        Me.fps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fps.ForeColor = System.Drawing.Color.White
        Me.fps.Location = New System.Drawing.Point(6, 96)
        Me.fps.Name = "fps"
        Me.fps.Size = New System.Drawing.Size(102, 17)
        Me.fps.TabIndex = 5
        Me.fps.Text = "Forcer en 25 i/s"
        Me.fps.UseVisualStyleBackColor = True
        '
        'Force709
        '
        Me.Force709.AutoSize = True
        Me.Force709.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Force709.Location = New System.Drawing.Point(6, 80)
        Me.Force709.Name = "Force709"
        Me.Force709.Size = New System.Drawing.Size(146, 17)
        Me.Force709.TabIndex = 3
        Me.Force709.Text = "Forcer la sortie en 16-235"
        Me.Force709.UseVisualStyleBackColor = True
        '
        'ForceRGB
        '
        Me.ForceRGB.AutoSize = True
        Me.ForceRGB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForceRGB.Location = New System.Drawing.Point(6, 64)
        Me.ForceRGB.Name = "ForceRGB"
        Me.ForceRGB.Size = New System.Drawing.Size(140, 17)
        Me.ForceRGB.TabIndex = 2
        Me.ForceRGB.Text = "Forcer la sortie en 0-255"
        Me.ForceRGB.UseVisualStyleBackColor = True
        '
        'ForceInterlace
        '
        Me.ForceInterlace.AutoSize = True
        Me.ForceInterlace.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForceInterlace.Location = New System.Drawing.Point(6, 32)
        Me.ForceInterlace.Name = "ForceInterlace"
        Me.ForceInterlace.Size = New System.Drawing.Size(130, 17)
        Me.ForceInterlace.TabIndex = 1
        Me.ForceInterlace.Text = "Forcer l'entrelacement"
        Me.ForceInterlace.UseVisualStyleBackColor = True
        '
        'ForceDeinterlace
        '
        Me.ForceDeinterlace.AutoSize = True
        Me.ForceDeinterlace.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForceDeinterlace.Location = New System.Drawing.Point(6, 48)
        Me.ForceDeinterlace.Name = "ForceDeinterlace"
        Me.ForceDeinterlace.Size = New System.Drawing.Size(160, 17)
        Me.ForceDeinterlace.TabIndex = 0
        Me.ForceDeinterlace.Text = "Forcer le désentrelacement :"
        Me.ForceDeinterlace.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(492, 563)
        Me.ControlBox = False
        Me.Controls.Add(Me.Advanced)
        Me.Controls.Add(Me.resolution)
        Me.Controls.Add(Me.timecode)
        Me.Controls.Add(Me.pointentree)
        Me.Controls.Add(Me.timelapse)
        Me.Controls.Add(Me.Reset1)
        Me.Controls.Add(Me.h264)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = New System.Drawing.Point(280, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.h264.ResumeLayout(False)
        Me.h264.PerformLayout()
        Me.timelapse.ResumeLayout(False)
        Me.timelapse.PerformLayout()
        Me.pointentree.ResumeLayout(False)
        Me.timecode.ResumeLayout(False)
        Me.timecode.PerformLayout()
        Me.resolution.ResumeLayout(False)
        Me.Advanced.ResumeLayout(False)
        Me.Advanced.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents h264 As System.Windows.Forms.GroupBox
    Friend WithEvents H264OK As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Reset1 As System.Windows.Forms.Button
    Friend WithEvents timelapse As System.Windows.Forms.GroupBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents fsec As System.Windows.Forms.TextBox
    Friend WithEvents fmin As System.Windows.Forms.TextBox
    Friend WithEvents frame As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents compress As System.Windows.Forms.CheckBox
    Friend WithEvents raw As System.Windows.Forms.CheckBox
    Friend WithEvents tc As System.Windows.Forms.CheckBox
    Friend WithEvents tc4 As System.Windows.Forms.TextBox
    Friend WithEvents tc3 As System.Windows.Forms.TextBox
    Friend WithEvents tc2 As System.Windows.Forms.TextBox
    Friend WithEvents tc1 As System.Windows.Forms.TextBox
    Friend WithEvents TcOk As System.Windows.Forms.Button
    Friend WithEvents passages As System.Windows.Forms.CheckBox
    Friend WithEvents crop As System.Windows.Forms.CheckBox
    Friend WithEvents vaudio As System.Windows.Forms.ComboBox
    Friend WithEvents vdebit As System.Windows.Forms.ComboBox
    Friend WithEvents lossless As System.Windows.Forms.CheckBox
    Friend WithEvents autotime As System.Windows.Forms.CheckBox
    Friend WithEvents inandout As System.Windows.Forms.CheckBox
    Friend WithEvents pointentree As System.Windows.Forms.GroupBox
    Friend WithEvents timecode As System.Windows.Forms.GroupBox
    Friend WithEvents resolution As System.Windows.Forms.GroupBox
    Friend WithEvents vpixels As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents bpixels As System.Windows.Forms.Button
    Friend WithEvents wide As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tcin As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CalculName As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents sec As System.Windows.Forms.TextBox
    Friend WithEvents min As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents h As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents t As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents H264pixels As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Advanced As System.Windows.Forms.GroupBox
    Friend WithEvents ForceDeinterlace As System.Windows.Forms.CheckBox
    Friend WithEvents ForceInterlace As System.Windows.Forms.CheckBox
    Friend WithEvents Force709 As System.Windows.Forms.CheckBox
    Friend WithEvents ForceRGB As System.Windows.Forms.CheckBox
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape4 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxFPS As System.Windows.Forms.ComboBox
    Friend WithEvents ConvFPS As System.Windows.Forms.CheckBox
    Friend WithEvents fps As System.Windows.Forms.CheckBox
    Friend WithEvents ForceProgressive As System.Windows.Forms.CheckBox
    Friend WithEvents FieldOrder As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Preview As System.Windows.Forms.ToolTip
    Friend WithEvents Develop As System.Windows.Forms.ToolTip
End Class
End Namespace

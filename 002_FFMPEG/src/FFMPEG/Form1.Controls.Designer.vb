Namespace FFMPEG
Partial Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    Friend WithEvents h264_TBD As System.ComponentModel.BackgroundWorker
    Friend WithEvents h264_BD As System.ComponentModel.BackgroundWorker
    Friend WithEvents h264_DS As System.ComponentModel.BackgroundWorker
    Friend WithEvents h264_THD As System.ComponentModel.BackgroundWorker
    Friend WithEvents Loudness As System.ComponentModel.BackgroundWorker
    Friend WithEvents Vignettes As System.ComponentModel.BackgroundWorker
    Friend WithEvents settings As System.Windows.Forms.Button
    Friend WithEvents h264_parametrable As System.ComponentModel.BackgroundWorker
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents dest As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox

    Friend WithEvents demarrer As System.Windows.Forms.Button
    Friend WithEvents vider As System.Windows.Forms.Button
    Friend WithEvents cancel As System.Windows.Forms.Button
    Friend WithEvents parcourir As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents encodage As System.Windows.Forms.GroupBox
    Friend WithEvents choix As System.Windows.Forms.GroupBox
    Friend WithEvents destination As System.Windows.Forms.GroupBox
    Friend WithEvents ffmpeg As System.Windows.Forms.TextBox
    Friend WithEvents wave As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents fencode As System.Windows.Forms.Label
    Friend WithEvents Timelapse As System.ComponentModel.BackgroundWorker
    Friend WithEvents slash As System.Windows.Forms.Label
    Friend WithEvents proreshq As System.ComponentModel.BackgroundWorker
    Friend WithEvents prores As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dvd As System.ComponentModel.BackgroundWorker
    Friend WithEvents progress As System.ComponentModel.BackgroundWorker
    Friend WithEvents boxencode As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents showffmpeg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DNxHD36 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar1 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ffmpegshow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents remaining As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tempsrestant As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents metadata As System.ComponentModel.BackgroundWorker
    Friend WithEvents jpeg As System.ComponentModel.BackgroundWorker
    Friend WithEvents mp3 As System.ComponentModel.BackgroundWorker
    Friend WithEvents info As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mediainfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rip As System.ComponentModel.BackgroundWorker
    Friend WithEvents youtube As System.ComponentModel.BackgroundWorker
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents filter As System.Windows.Forms.Label
    Friend WithEvents ripcd As System.ComponentModel.BackgroundWorker

    Friend WithEvents truepeak As System.ComponentModel.BackgroundWorker
End Class
End Namespace

Namespace Shutter
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents youtube As System.ComponentModel.BackgroundWorker
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents filter As System.Windows.Forms.Label
    Friend WithEvents ripcd As System.ComponentModel.BackgroundWorker
    Friend WithEvents truepeak As System.ComponentModel.BackgroundWorker
    Friend WithEvents server As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cserver As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Eserver As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents directupload As System.ComponentModel.BackgroundWorker
    Friend WithEvents checkdevice As System.ComponentModel.BackgroundWorker
    Friend WithEvents showfolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents directcode As System.ComponentModel.BackgroundWorker
    Friend WithEvents StoryBoard As System.ComponentModel.BackgroundWorker
    Friend WithEvents Scene As System.ComponentModel.BackgroundWorker
    Friend WithEvents ZIP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UNZIP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackgroundZIP As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundUNZIP As System.ComponentModel.BackgroundWorker
    Friend WithEvents RAW As System.ComponentModel.BackgroundWorker
    Friend WithEvents newversion As System.ComponentModel.BackgroundWorker
    Friend WithEvents proxy As System.ComponentModel.BackgroundWorker
    Friend WithEvents Background As System.Windows.Forms.CheckBox
    Friend WithEvents Inactivity As System.Windows.Forms.Timer
    Friend WithEvents Normalisation As System.ComponentModel.BackgroundWorker
    Friend WithEvents BaB As System.ComponentModel.BackgroundWorker
    Friend WithEvents Play As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrSong As System.Windows.Forms.Button
    Friend WithEvents NSong As System.Windows.Forms.Button
    Friend WithEvents PaSong As System.Windows.Forms.Button
    Friend WithEvents PSong As System.Windows.Forms.Button
    Friend WithEvents Playing As System.Windows.Forms.Label
    Friend WithEvents BackPlay As System.ComponentModel.BackgroundWorker
    Friend WithEvents Playlist As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents moins As System.Windows.Forms.Button
    Friend WithEvents plus As System.Windows.Forms.Button
    Friend WithEvents Random As System.Windows.Forms.CheckBox
    Friend WithEvents Animation As System.ComponentModel.BackgroundWorker
    Friend WithEvents directplay As System.ComponentModel.BackgroundWorker
    Friend WithEvents h265_parametrable As System.ComponentModel.BackgroundWorker
    Friend WithEvents Cut As System.ComponentModel.BackgroundWorker
    Friend WithEvents DNxHD185 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProxyConvert As System.ComponentModel.BackgroundWorker
    Friend WithEvents OpenFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EmailEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InputMail As System.Windows.Forms.TextBox
    Friend WithEvents ConversionFPS As System.ComponentModel.BackgroundWorker
    Friend WithEvents Quit As System.Windows.Forms.Panel
    Friend WithEvents Reduce As System.Windows.Forms.Panel
End Class
End Namespace

Namespace FFMPEG
''' <summary>
''' Media information window. Form1.videoinfo adds one tab per selected file to TabControl1 and
''' advances ProgressBar1 by one per file.
''' </summary>
Public Class Form5

    Private Sub Form5_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.icon
    End Sub
End Class
End Namespace

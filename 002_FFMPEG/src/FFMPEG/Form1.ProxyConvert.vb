Imports System.IO

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

#Region "Proxy de lecture"
    ''' <summary>
    ''' The playable copy that ProxyConvert makes of a file Form3 could not play. It sits alone in
    ''' its own folder, because Form3 deletes that folder with all its content when it closes.
    ''' </summary>
    Public Shared ProxyFile As String

    Private Sub ProxyConvert_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ProxyConvert.DoWork
        Control.CheckForIllegalCrossThreadCalls = False
        boxencode.ForeColor = Color.DarkGray
        ' Form3 lives on the UI thread, so the file it tried to play is read there.
        Dim source As String = Invoke(New Func(Of String)(Function() Form3.TextBox1.Text))
        Dim proxyfolder As String = Path.GetTempPath() & Path.GetRandomFileName() & "\"
        Directory.CreateDirectory(proxyfolder)
        ProxyFile = proxyfolder & Path.GetFileNameWithoutExtension(source) & ".mov"
        boxencode.Text = "Conversion pour la lecture : " & Path.GetFileName(source)
        ' H.264 in a QuickTime file, which the player reads.
        objProcess.StartInfo.Arguments = " -threads 8 -i " & Chr(34) & source & Chr(34) & " -vcodec libx264 -preset ultrafast -pix_fmt yuv420p -acodec aac -y " & Chr(34) & ProxyFile & Chr(34)
        start()
    End Sub

    ''' <summary>
    ''' Form3 comes back and plays the proxy: its play button opens the file named in TextBox1,
    ''' which its timer sets back to the source on the next tick.
    ''' </summary>
    Private Sub ProxyConvert_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ProxyConvert.RunWorkerCompleted
        termine()
        Form3.Show()
        If cancelled = False And File.Exists(ProxyFile) Then
            boxencode.Text = "Conversion terminée !"
            Form3.TextBox1.Text = ProxyFile
            Form3.play.PerformClick()
        End If
    End Sub
#End Region

End Class
End Namespace

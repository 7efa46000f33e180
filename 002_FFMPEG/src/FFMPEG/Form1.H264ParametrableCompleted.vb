' Closes out the background H.264 encode with custom settings and reports completion in the status
' box.
Imports System
Imports System.Timers
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Security.AccessControl
Imports System.Net.Sockets
Imports System.Security.Permissions
Imports System.Threading.Thread
Imports AxQTOControlLib
Imports QTOLibrary
Imports Microsoft.WindowsAPICodePack.Shell
Imports DevComponents.DotNetBar

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Raised when the h264_parametrable worker ends, whether it finished, failed or was cancelled.
    ''' </summary>
    Private Sub h264_parametrable_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles h264_parametrable.RunWorkerCompleted
        termine()
        ' termine() runs in every case; the success text appears only when neither cancelled nor
        ' cancelftp is set.
        If (cancelled = False) And (cancelftp = False) Then boxencode.Text = "Encodage en H.264 terminé !"
    End Sub

End Class
End Namespace

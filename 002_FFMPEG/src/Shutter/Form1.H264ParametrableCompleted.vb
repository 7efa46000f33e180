' Handles the end of the h264_parametrable background worker by calling termine and, only when
' neither cancellation flag is set, showing the H.264 encoding-finished message in boxencode.
Option Explicit On

Imports System.IO, System.Math, System.Drawing.Drawing2D
Imports System.Drawing.Imaging, System.ComponentModel
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports System.Text, System.Threading

Namespace Shutter
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub h264_parametrable_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles h264_parametrable.RunWorkerCompleted
        ' Runs on every completion, cancelled or not, before the status text is written.
        termine()
        ' If either flag is True, boxencode is not given the finished message here.
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en H.264 terminé !"
        End If
    End Sub

End Class
End Namespace

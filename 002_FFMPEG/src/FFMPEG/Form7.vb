Namespace FFMPEG
''' <summary>
''' FTP upload settings. Every encoder uploads its output to FTP when FTP is not empty, with
''' FTPuser and FTPpass, and sends a notice to FTPmail when that is not empty.
''' </summary>
Public Class Form7

    ''' <summary>
    ''' Shared so the encoders read the same values from their worker threads.
    ''' FTP is a folder address such as "ftp://server/folder".
    ''' </summary>
    Public Shared FTP, FTPuser, FTPpass, FTPmail As String

    Private Sub Form7_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.icon
        adresse.Text = FTP
        utilisateur.Text = FTPuser
        motdepasse.Text = FTPpass
        mail.Text = FTPmail
    End Sub

    ''' <summary>
    ''' An empty address turns the upload off.
    ''' </summary>
    Private Sub OK_Click(sender As System.Object, e As System.EventArgs) Handles OK.Click
        FTP = adresse.Text.Trim().TrimEnd("/"c)
        ' The callers make a Uri of it, so a bare server name gets the ftp scheme.
        If FTP <> "" And Not FTP.Contains("://") Then FTP = "ftp://" & FTP
        FTPuser = utilisateur.Text
        FTPpass = motdepasse.Text
        FTPmail = mail.Text.Trim()
        Me.Close()
    End Sub
End Class
End Namespace

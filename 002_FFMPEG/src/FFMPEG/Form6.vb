Namespace FFMPEG
''' <summary>
''' Web video choices, shown modally by the youtube worker. buttonweb is 1 only when OK was
''' pressed; the worker then downloads webvideo, and converts it to mp3 or wav when that flag is 1.
''' </summary>
Public Class Form6

    ''' <summary>
    ''' Shared, because the worker reads them from its own thread. bandwith is spliced in before
    ''' the quoted address, so when set it ends with a space; account is spliced in after it, so
    ''' when set it starts with one.
    ''' </summary>
    Public Shared webvideo, account, bandwith, mp3, wav, buttonweb As String

    Private Sub Form6_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.icon
        buttonweb = Nothing
    End Sub

    Private Sub OK_Click(sender As System.Object, e As System.EventArgs) Handles OK.Click
        If adresse.Text.Trim() = "" Then Exit Sub
        webvideo = adresse.Text.Trim()
        If utilisateur.Text <> "" Then
            account = " -u " & Chr(34) & utilisateur.Text & Chr(34) & " -p " & Chr(34) & motdepasse.Text & Chr(34)
        Else
            account = Nothing
        End If
        ' The download rate limit, e.g. "500K" or "2M".
        If limite.Text <> "" And limite.Text <> "Aucune" Then
            bandwith = "-r " & limite.Text & " "
        Else
            bandwith = Nothing
        End If
        If rmp3.Checked Then mp3 = 1 Else mp3 = Nothing
        If rwav.Checked Then wav = 1 Else wav = Nothing
        buttonweb = 1
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Annuler_Click(sender As System.Object, e As System.EventArgs) Handles Annuler.Click
        buttonweb = Nothing
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace

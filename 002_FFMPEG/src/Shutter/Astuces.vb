Imports System.IO
Namespace Shutter
''' <summary>
''' Shows tips stored as numbered text files (1.txt, 2.txt, …) in an Astuces folder beside the
''' executable. On load it counts the local files and shows a random tip. It then disables
''' navigation while a background worker lists a remote FTP folder. If the remote .txt count
''' differs, the worker deletes local files numbered past the remote count and downloads every
''' numbered file again. On completion the count is recomputed and navigation re-enabled. The
''' previous/next handlers read the current number back out of the AstuceN label, so that label's
''' "Astuce N° x sur n" format is shared state.
''' </summary>
Public Class Astuces
    ''' <summary>
    ''' Holds the local file count plus one, so i - 1 is the number of tips; five files give i = 6.
    ''' </summary>
    Dim i As Integer = 1
    ''' <summary>
    ''' Starts at 1 and gains one per remote ".txt" entry, so it is also count plus one and can be
    ''' compared with i directly.
    ''' </summary>
    Dim Newer As Integer = 1
    Private Sub Astuces_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim Astuces As DirectoryInfo = New DirectoryInfo(Application.StartupPath & "\Astuces\")
        Dim files() As FileInfo
        files = Astuces.GetFiles()
        Dim tipFile As FileInfo
        For Each tipFile In files
            i = i + 1
        Next
        Randomize()
        ' Rnd() is in [0, 1), so y falls in 0..i-1; with i = 6 that is 0..5, and 0 is raised to 1
        ' below.
        Dim y As Integer = Int(Rnd() * i)
        If y = 0 Then
            y = 1
        End If
        News.Text = File.ReadAllText(Application.StartupPath & "\Astuces\" & y & ".txt", System.Text.Encoding.Default)
        AstuceN.Text = "Astuce N° " & y & " sur " & (i - 1)
        ' Navigation stays off until the worker finishes, since it may delete or replace the files
        ' being browsed.
        after.Enabled = False
        before.Enabled = False
        AddNew.RunWorkerAsync()
    End Sub
    Private Sub after_Click(sender As System.Object, e As System.EventArgs) Handles after.Click
        ' Splitting "Astuce N° 3 sur 5" on spaces gives "3" in fields(2); the comparison and
        ' arithmetic below rely on VB converting that string to a number.
        Dim fields() As String = AstuceN.Text.Split(" "c)
        ' Past the last tip, navigation wraps round to tip 1.
        If fields(2) = i - 1 Then
            News.Text = File.ReadAllText(Application.StartupPath & "\Astuces\" & 1 & ".txt", System.Text.Encoding.Default)
            AstuceN.Text = "Astuce N° 1 sur " & (i - 1)
        Else
            News.Text = File.ReadAllText(Application.StartupPath & "\Astuces\" & fields(2) + 1 & ".txt", System.Text.Encoding.Default)
            AstuceN.Text = "Astuce N° " & fields(2) + 1 & " sur " & (i - 1)
        End If
    End Sub
    Private Sub before_Click(sender As System.Object, e As System.EventArgs) Handles before.Click
        Dim fields() As String = AstuceN.Text.Split(" "c)
        ' Before tip 1, navigation wraps round to the last tip, i - 1.
        If fields(2) = 1 Then
            News.Text = File.ReadAllText(Application.StartupPath & "\Astuces\" & i - 1 & ".txt", System.Text.Encoding.Default)
            AstuceN.Text = "Astuce N° " & i - 1 & " sur " & i - 1
        Else
            News.Text = File.ReadAllText(Application.StartupPath & "\Astuces\" & fields(2) - 1 & ".txt", System.Text.Encoding.Default)
            AstuceN.Text = "Astuce N° " & fields(2) - 1 & " sur " & (i - 1)
        End If
    End Sub
    Private Sub NoNews_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles NoNews.CheckedChanged
        If NoNews.Checked Then
            Try
                ' Dispose releases the handle that File.Create returns, so the marker file is not
                ' left open.
                IO.File.Create(Application.StartupPath & "\NoNews.txt").Dispose()
                MessageBox.Show("Pour pouvoir de nouveau accéder aux astuces, supprimez le fichier ""NoNews.txt"" dans le dossier de l'application.", "Ne plus afficher les astuces", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch
                MessageBox.Show("Veuillez lancer le logiciel en mode administrateur", "Impossible de créer le fichier", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            Try
                ' Unchecking removes the marker; any failure is reported as a permissions problem.
                My.Computer.FileSystem.DeleteFile(Application.StartupPath & "\NoNews.txt")
            Catch
                MessageBox.Show("Veuillez lancer le logiciel en mode administrateur", "Impossible de supprimer le fichier", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The outer Try swallows every error, so an unreachable server leaves the local tips as they
    ''' were.
    ''' </summary>
    Private Sub Update_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles AddNew.DoWork
        Try
            Dim request As System.Net.FtpWebRequest = DirectCast _
            (System.Net.WebRequest.Create("ftp://tips.example/Astuces"),  _
            System.Net.FtpWebRequest)
            Dim InfosX As String
            'Provide credentials for your ftp server
            request.Credentials = New System.Net.NetworkCredential("<FTP_USER>", "<FTP_PASSWORD>")
            request.KeepAlive = True
            ' ListDirectory returns one entry name per line, read until the stream ends.
            request.Method = System.Net.WebRequestMethods.Ftp.ListDirectory
            Dim reader As StreamReader = Nothing
            Try
                Dim response As System.Net.FtpWebResponse = _
                DirectCast(request.GetResponse(), System.Net.FtpWebResponse)
                reader = New StreamReader(response.GetResponseStream())
                While reader.EndOfStream = False
                    InfosX = reader.ReadLine
                    If InfosX.Contains(".txt") Then
                        Newer = Newer + 1
                    End If
                End While
                ' Equal counts mean no sync; with 5 tips on each side, Newer and i are both 6.
                If (Newer - i) = 0 Then
                Else
                    Dim Astuces As DirectoryInfo = New DirectoryInfo(Application.StartupPath & "\Astuces\")
                    Dim files() As FileInfo
                    files = Astuces.GetFiles()
                    Dim oldFile As FileInfo
                    For Each oldFile In files
                        ' Val reads the numeric file name; with 3 remote tips Newer is 4, so local
                        ' 4.txt, 5.txt and so on are removed.
                        If Val(Path.GetFileNameWithoutExtension(oldFile.Name)) >= Newer Then
                            IO.File.Delete(oldFile.FullName)
                        End If
                    Next
                    Dim m As Integer = 0
                    Dim RemoteUri As Uri
                    Dim LocalUri As Uri

                    ' Downloads 1.txt upward, m = 1 to Newer - 1, replacing existing files as well
                    ' as adding new ones; with Newer = 4 it fetches 1.txt to 3.txt.
                    Do
                        m = m + 1
                        RemoteUri = New Uri("ftp://tips.example/Astuces/" & m & ".txt")
                        LocalUri = New Uri(Application.StartupPath & "/Astuces/" & m & ".txt")

                        Dim st As System.IO.Stream = Nothing
                        Dim rs As FileStream = Nothing
                        Dim objReader As StreamReader = Nothing
                        Dim sFileName As String

                        Dim downFtp As System.Net.FtpWebRequest
                        downFtp = CType(System.Net.FtpWebRequest.Create(RemoteUri), System.Net.FtpWebRequest)
                        downFtp.Credentials = New System.Net.NetworkCredential("<FTP_USER>", "<FTP_PASSWORD>")

                        Dim downFtpResp As System.Net.FtpWebResponse
                        downFtpResp = CType(downFtp.GetResponse(), System.Net.FtpWebResponse)

                        st = downFtpResp.GetResponseStream()
                        sFileName = LocalUri.LocalPath.ToString()
                        ' The download goes to a temporary file first, so a tip file is only
                        ' overwritten after its read loop has finished.
                        Dim tmpName As String = Path.GetTempFileName()
                        rs = File.Create(tmpName)

                        ' A VB array bound is the upper index, so this buffer holds 1025 bytes.
                        Dim buffer As Byte() = New Byte(1024) {}
                        Dim bytesRead As Integer
                        Try
                            While True
                                bytesRead = st.Read(buffer, 0, buffer.Length)
                                If bytesRead = 0 Then
                                    Exit While
                                End If
                                rs.Write(buffer, 0, bytesRead)
                            End While
                        Catch
                            ' A read failure discards the partial temp file; Continue Do jumps to
                            ' the loop test and moves on to the next number, after the Finally
                            ' block runs.
                            rs.Close()
                            File.Delete(tmpName)
                            Continue Do
                        Finally
                            If Not objReader Is Nothing Then
                                objReader.Close()
                            Else
                                ' Closes the FTP response stream once the copy to the temp file
                                ' ends or fails.
                                If Not st Is Nothing Then
                                    st.Close()
                                End If
                            End If
                            If Not rs Is Nothing Then
                                rs.Close()
                            End If
                        End Try
                        ' The overwrite flag lets an existing tip with the same number be
                        ' replaced.
                        File.Copy(tmpName, sFileName, True)
                        File.Delete(tmpName)
                    Loop Until (m + 1) = Newer
                End If
            Catch
            End Try
        Catch
        End Try
    End Sub
    Private Sub Update_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles AddNew.RunWorkerCompleted
        ' The form may have been closed while the worker ran, and its controls can then no longer
        ' be used.
        If Me.IsDisposed Then
            Return
        End If
        ' Recounts after any deletions or downloads, keeping i as count plus one.
        i = New DirectoryInfo(Application.StartupPath & "\Astuces\").GetFiles().Length + 1
        Dim fields() As String = AstuceN.Text.Split(" "c)
        Dim y As Integer = CInt(fields(2))
        ' If the tip being shown was deleted by the sync, the display falls back to tip 1.
        If y > i - 1 Then
            y = 1
        End If
        News.Text = File.ReadAllText(Application.StartupPath & "\Astuces\" & y & ".txt", System.Text.Encoding.Default)
        AstuceN.Text = "Astuce N° " & y & " sur " & (i - 1)
        after.Enabled = True
        before.Enabled = True
    End Sub
End Class
End Namespace

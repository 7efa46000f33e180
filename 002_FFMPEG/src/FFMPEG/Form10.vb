Imports System.IO
Imports System.Net
Namespace FFMPEG
Public Class Form10
    ''' <summary>
    ''' Set when the window is closed. The download loop checks it after each written chunk, then
    ''' deletes the partial file and restarts the application.
    ''' </summary>
    Private cancel As Boolean = False
    ''' <summary>
    ''' Holds the total size in bytes from the SIZE query, kept as text. It is the divisor for the
    ''' percentage shown in the title.
    ''' </summary>
    Dim filesize As String

    Private Sub Form10_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Me.Icon = My.Resources.icon

    End Sub

    Private Sub form10_shown() Handles MyBase.Shown
        ' The download starts only once the form is visible, so the progress controls exist before
        ' the worker updates them through Invoke.
        download.RunWorkerAsync()
    End Sub

    Private Sub form10_close() Handles MyBase.FormClosed
        cancel = True
    End Sub

    '*****************************************************
    ' DOWNLOAD
    '*****************************************************

    Private Sub download_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles download.DoWork

        Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

        Try

            ' First stage: ask the server for the file size, so the progress bar maximum and the
            ' total label are set before any bytes arrive.
            Dim request As FtpWebRequest = WebRequest.Create(New Uri("ftp://downloads.example/updates/" & Form1.downloadfile))

            request.Credentials = New NetworkCredential("FTP_USERNAME", "FTP_PASSWORD")

            request.Method = "SIZE"
            request.UseBinary = True
            Dim response As FtpWebResponse = request.GetResponse()

            Dim response0 As FtpWebResponse = request.GetResponse()
            response0 = request.GetResponse()
            Dim sizeInBytes = response0.ContentLength
            response0.Close()
            ' Sizes are shown in decimal megabytes. Assigning the division to an Integer rounds
            ' it, so 2,500,000 bytes shows as 2 (banker's rounding) and 3,600,000 shows as 4.
            Dim sizeInMB As Integer = sizeInBytes / 1000000
            Me.Invoke(Sub()
                          ProgressBar1.Maximum = sizeInBytes
                          total.Text = "/ " & sizeInMB & " Mo"
                      End Sub)
            filesize = sizeInBytes

        Catch
            ' If the size query fails, any file of that name on the desktop is removed. The main
            ' form is shown again before the worker returns.
            Try
                My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
            Catch
            End Try
            Me.Invoke(Sub()
                          Form1.Show()
                          Me.Close()
                      End Sub)
            MessageBox.Show("Téléchargement Echoué !", "Problème de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' Second stage: fetch the same remote name into the desktop folder. File.Create overwrites
        ' any existing file there.
        Dim ftpURI As Uri = New Uri("ftp://downloads.example/updates/" & Form1.downloadfile)
        Dim localURI As Uri = New Uri(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)

        Dim sourceStream As Stream = Nothing
        Dim targetStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing

        Dim r As FtpWebRequest
        Dim download As FtpWebResponse = Nothing
        Try
        r = WebRequest.Create(ftpURI)
        r.Credentials = New NetworkCredential("FTP_USERNAME", "FTP_PASSWORD")
        download = r.GetResponse()

        sourceStream = download.GetResponseStream()
        Dim txt As String = localURI.LocalPath.ToString()
        targetStream = File.Create(txt)

        Dim buffer(1024) As Byte
        Dim bytesRead As Integer

            ' Reads until the server signals end of stream with zero bytes. Each chunk is written
            ' before the cancel check, so closing mid-transfer leaves a file that the cancel
            ' branch then deletes.
            Do
                bytesRead = sourceStream.Read(buffer, 0, buffer.Length)

                If bytesRead = 0 Then Exit Do

                targetStream.Write(buffer, 0, bytesRead)

                If cancel = True Then
                    targetStream.Close()
                    Try
                        My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
                    Catch
                    End Try
                    MessageBox.Show("Téléchargement Echoué !", "Problème de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Application.Restart()
                    Exit Sub
                End If

                ' Progress comes from the file's length on disk, not from a running count.
                ' Example: 2,500,000 bytes of a 5,000,000-byte file gives 50% in the title and 2
                ' in the label.
                Dim info1 As FileInfo = New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
                Dim count1 As Integer = info1.Length.ToString / 1000000
                Dim count As Integer = (100 * info1.Length.ToString) / filesize
                Me.Invoke(Sub()
                              actual.Text = count1
                              ProgressBar1.Value = info1.Length.ToString
                              Me.Text = count & "% - Mise à jour Shutter Encoder"
                          End Sub)

            Loop
        Catch
            ' Any failure during the transfer removes the partial file. The worker then ends and
            ' the completion handler runs.
            Try
                My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
            Catch
            End Try
            MessageBox.Show("Téléchargement Echoué !", "Problème de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            ' Closes the reader if one exists, otherwise the raw response stream, then the file
            ' and the FTP response. This runs on every exit path, including the early Exit Sub
            ' calls.
            If Not streamReader Is Nothing Then
                streamReader.Close()
            ElseIf Not sourceStream Is Nothing Then 'streamReader is nothing
                sourceStream.Close()
            End If
            If Not targetStream Is Nothing Then
                targetStream.Close()
            End If
            If Not download Is Nothing Then
                download.Close()
            End If
        End Try
    End Sub


    Private Sub download_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles download.RunWorkerCompleted
        ' Runs after every DoWork exit. A missing or empty desktop file counts as failure.
        ' Otherwise the user either launches the installer, which exits this application, or keeps
        ' the file and returns to the main form.
        Me.Hide()
        If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile) Then
            Dim file As FileInfo = New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
            If file.Length <> 0 Then
                Try
                    Dim questionavant As String = MessageBox.Show("Voulez-vous installer la nouvelle version ?", "Téléchargement terminé", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If questionavant = vbYes Then
                        Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
                        Application.Exit()
                    Else
                        Form1.Show()
                        MessageBox.Show("La nouvelle version se trouve sur votre bureau !", "Téléchargement terminé", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Catch ex As Exception
                    ' If launching fails, the downloaded file is deleted and the exception text is
                    ' reported.
                    Try
                        My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
                    Catch
                    End Try
                    Form1.Show()
                    MessageBox.Show(ex.Message, "Problème d'installation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Else
                MessageBox.Show("Téléchargement Echoué !", "Problème de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Try
                    My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
                Catch
                End Try
            End If
        Else
            Try
                My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
            Catch
            End Try
            Form1.Show()
        End If

    End Sub

End Class
End Namespace

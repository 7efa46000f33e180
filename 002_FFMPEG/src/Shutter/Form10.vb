Imports System.IO
Imports System.Net

Namespace Shutter
Public Class Form10

    ''' <summary>
    ''' Set only when the form closes; the worker checks it after writing each chunk, so closing
    ''' mid-transfer stops the download at the next chunk.
    ''' </summary>
    Dim cancel As Boolean = False
    ''' <summary>
    ''' Remote size in bytes, kept as text from the SIZE query and used later as the divisor for the
    ''' percentage.
    ''' </summary>
    Dim filesize As String

    Private Sub Form10_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.icon
    End Sub

    ''' <summary>
    ''' The download starts only once the form is shown, so the worker's Invoke calls have a window
    ''' handle to marshal onto.
    ''' </summary>
    Private Sub form10_shown() Handles MyBase.Shown
        Me.download.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' This only raises the flag; the background thread itself deletes the partial file and
    ''' restarts the application.
    ''' </summary>
    Private Sub form10_close() Handles MyBase.FormClosed
        cancel = True
    End Sub

    ''' <summary>
    ''' Runs on the BackgroundWorker thread in two phases: a SIZE query that sets the progress bar
    ''' range, then the transfer into the desktop file named by Form1.downloadfile. If either phase
    ''' fails, the desktop file is deleted and an error is shown. RunWorkerCompleted judges the
    ''' outcome from the file on disk, not from any result set here.
    ''' </summary>
    Private Sub download_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles download.DoWork

        Dim mySize As Int32

        Try

            Dim sizeRequest As FtpWebRequest = WebRequest.Create(New Uri("ftp://ftp.downloads.example/updates/" & Form1.downloadfile))
            sizeRequest.Credentials = New NetworkCredential("FTP_USER", "FTP_PASSWORD")
            ' SIZE returns the byte count in ContentLength rather than in a response body.
            sizeRequest.Method = "SIZE"
            sizeRequest.UseBinary = True

            Dim response As FtpWebResponse = sizeRequest.GetResponse
            Dim response2 As FtpWebResponse = sizeRequest.GetResponse

            response2 = sizeRequest.GetResponse()

            Dim size As Long = response2.ContentLength

            response2.Close()

            ' Assigning to Int32 rounds, so 2,600,000 bytes gives 2.6, shown as 3 Mo.
            mySize = size / 1000000

            filesize = size

            ' Controls may only be touched on the form's own thread, so updates from the worker go
            ' through Invoke.
            Me.Invoke(New MethodInvoker(Sub()
                                            Me.ProgressBar1.Maximum = size
                                            Me.total.Text = "/ " & mySize & " Mo"
                                        End Sub))
        Catch

            Try
                My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
            Catch
            End Try

            ' When the size cannot be read, the form closes back to Form1 and the transfer phase
            ' never runs.
            Me.Invoke(New MethodInvoker(Sub()
                                            Form1.Show()
                                            Me.Close()
                                        End Sub))
            MessageBox.Show("Téléchargement Echoué !", "Problème de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Dim source_uri As New Uri("ftp://ftp.downloads.example/updates/" & Form1.downloadfile)
        Dim destination_uri As New Uri(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)

        Dim responseStream As Stream = Nothing
        Dim fileStream As FileStream = Nothing
        Dim streamReader As StreamReader = Nothing

        Dim myDestination As FileInfo
        Dim percentage As Int32
        Dim localDestination As String

        Dim request As FtpWebRequest = WebRequest.Create(source_uri)
        Dim credential As New NetworkCredential("FTP_USER", "FTP_PASSWORD")
        request.Credentials = credential

        Dim download As FtpWebResponse = Nothing
        Dim streamSize As Int32
        ' An upper bound of 1024 gives 1025 bytes; Read reports how many bytes it filled, and only
        ' that count is written.
        Dim buffer(1024) As Byte

        Try
            download = request.GetResponse()

            responseStream = download.GetResponseStream()

            localDestination = destination_uri.LocalPath.ToString

            fileStream = File.Create(localDestination)

            Do
                streamSize = responseStream.Read(buffer, 0, buffer.Length)
                ' A zero-byte read means end of stream; Exit Sub still runs the Finally block, so
                ' the streams close before RunWorkerCompleted inspects the file.
                If streamSize = 0 Then
                    Exit Sub
                Else
                    fileStream.Write(buffer, 0, streamSize)
                    ' The stream is closed before the delete so the partial file is no longer held
                    ' open.
                    If cancel = True Then
                        fileStream.Close()
                        Try
                            My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
                        Catch

                        End Try
                        MessageBox.Show("Téléchargement Echoué !", "Problème de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Application.Restart()
                        Exit Sub
                    End If
                    ' Progress comes from the length of the file on disk rather than from a
                    ' running count of bytes read.
                    myDestination = New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
                    mySize = myDestination.Length.ToString() / 1000000
                    ' The string operands convert to Double, so 1,300,000 of 2,600,000 bytes gives
                    ' 50, stored as Int32.
                    percentage = 100.0 * myDestination.Length.ToString() / filesize
                    Me.Invoke(New MethodInvoker(Sub()
                                                    Me.actual.Text = mySize
                                                    Me.ProgressBar1.Value = myDestination.Length.ToString()
                                                    Me.Text = percentage & "% - Mise à jour Shutter Encoder"
                                                End Sub))
                End If
            Loop
        Catch
            Try
                My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
            Catch

            End Try
            MessageBox.Show("Téléchargement Echoué !", "Problème de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            ' Runs after a normal end, a cancel or an error, releasing the response stream, the
            ' local file and the FTP response.
            If Not streamReader Is Nothing Then
                streamReader.Close()
            ElseIf Not responseStream Is Nothing Then
                responseStream.Close()
            End If
            If Not fileStream Is Nothing Then
                fileStream.Close()
            End If
            If Not download Is Nothing Then
                download.Close()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' The outcome depends on the desktop file. A non-empty file leads to the install prompt. An
    ''' empty file is reported as a failure and deleted. A missing file returns the user to Form1.
    ''' </summary>
    Private Sub download_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles download.RunWorkerCompleted

        Me.Hide()

        If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) + "/" + Form1.downloadfile) Then

            Dim myDestinationTest As New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) + "/" + Form1.downloadfile)

            If Not myDestinationTest.Length = 0 Then

                Try
                    Dim choice As String
                    choice = MessageBox.Show("Voulez-vous installer la nouvelle version ?", "Téléchargement terminé", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)

                    ' 6 is DialogResult.Yes; Yes launches the downloaded file and exits the
                    ' application, while No keeps the file on the desktop.
                    If choice = 6 Then
                        Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
                        Application.Exit()
                        Exit Sub
                    Else
                        Form1.Show()
                        MessageBox.Show("La nouvelle version se trouve sur votre bureau !", "Téléchargement terminé", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If

                Catch ex As Exception
                    Form1.Show()
                    MessageBox.Show(ex.Message, "Problème de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Try
                        My.Computer.FileSystem.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/" & Form1.downloadfile)
                    Catch

                    End Try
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

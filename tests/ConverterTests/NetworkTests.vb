' The network jobs against the local stand-ins that run.sh starts (stubs/net, folder in NET_STUBS):
' FTP upload with its mail notice, the update check and download, the web video download.
Public Class NetworkTests

    ''' <summary>
    ''' This is the stub folder. Uploads arrive in upload, delivered mails in mail/new, and the
    ''' update files the stub site serves sit in site/ShutterEncoder.
    ''' </summary>
    Private Shared ReadOnly Net As String = Environment.GetEnvironmentVariable("NET_STUBS")
    ''' <summary>
    ''' Update and web video downloads land here, so each test that downloads deletes its file in
    ''' Finally.
    ''' </summary>
    Private Shared ReadOnly Desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

    <Fact>
    Public Sub EserverUploadsSelectedFileAndMailsNotice()
        Dim form = Ui.MainForm()
        ' A random part in the name keeps files from other runs in the shared upload folder from
        ' matching.
        Dim file = Media.Tone(Media.NewFolder(), "upload-" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".wav")
        ' A unique address lets Single below pick out exactly this run's mail among older ones.
        Dim address = "notice-" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@example.org"
        UploadServer(form, address)
        Try
            form.ListBox1.Items.Add(file)
            form.ListBox1.SelectedIndex = 0
            form.Eserver.PerformClick()
            Ui.WaitFor(Function() form.boxencode.Text = "Envoi sur serveur FTP terminé !")
            Assert.Equal(IO.File.ReadAllBytes(file), IO.File.ReadAllBytes(Path.Combine(Net, "upload", Path.GetFileName(file))))
            Assert.Equal("1", form.fencode.Text)
            Assert.Contains(Ui.Messages, Function(m) m.Contains("Mail envoyé !"))
            ' Single fails if no mail, or more than one, went to this address.
            Dim mail = Directory.GetFiles(Path.Combine(Net, "mail", "new")).Select(Function(f) IO.File.ReadAllText(f)).Single(Function(t) t.Contains("To: " & address))
            ' This is a MIME encoded-word subject in UTF-8, quoted-printable, where =20 is a space
            ' and =C3=A9 is é.
            Assert.Contains("Subject: =?utf-8?Q?Shutter=20Encoder=20envoi=20FTP=20r=C3=A9ussi?=", mail)
        Finally
            ' Form7.FTP and FTPmail are shared, so they are cleared here or later tests in the
            ' same process would upload too.
            FFMPEG.Form7.FTP = Nothing
            FFMPEG.Form7.FTPmail = Nothing
        End Try
    End Sub

    ' An encode that fails leaves the older output of the same name in place; that is not uploaded.
    <Fact>
    Public Sub FailedEncodeUploadsNothing()
        Dim form = Ui.MainForm()
        Dim folder = Media.NewFolder()
        Dim name = "stale-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim source = Path.Combine(folder, name & ".wav")
        ' The source is not a sound, so its encode fails.
        IO.File.WriteAllText(source, "not a sound")
        ' This stale output has the name the failed encode would have written.
        IO.File.WriteAllText(Path.Combine(folder, name & ".mp3"), "older output")
        UploadServer(form, "")
        Try
            ' The Yes is queued for the message box the run raises.
            Ui.Answers.Enqueue(DialogResult.Yes)
            form.ListBox1.Items.Add(source)
            form.ComboBox1.Text = "MP3"
            form.demarrer.PerformClick()
            Ui.WaitFor(Function() form.demarrer.Enabled)
            Assert.False(IO.File.Exists(Path.Combine(Net, "upload", name & ".mp3")))
            ' The failure message names the source that failed.
            Assert.Contains(Ui.Messages, Function(m) m.Contains(source))
        Finally
            FFMPEG.Form7.FTP = Nothing
            FFMPEG.Form7.FTPmail = Nothing
        End Try
    End Sub

    ' The user's upload server of stubs/net, set in Form7, with the mail address for its notice.
    Private Shared Sub UploadServer(form As FFMPEG.Form1, mail As String)
        ' cserver opens the settings form. The fields are filled and then OK stores them as the
        ' upload server.
        form.cserver.PerformClick()
        Dim settings = My.MyProject.Forms.Form7
        settings.adresse.Text = "127.0.0.1"
        settings.utilisateur.Text = "user"
        settings.motdepasse.Text = "password"
        settings.mail.Text = mail
        settings.OK.PerformClick()
    End Sub

    <Fact>
    Public Sub UpdateCheckOffersNewerVersionAndDownloadsIt()
        Dim served = Path.Combine(Net, "site", "ShutterEncoder", "Shutter Encoder (Version 9.2).exe")
        Dim newer = Path.Combine(Net, "site", "ShutterEncoder", "Shutter Encoder (Version 9.3).exe")
        Dim downloaded = Path.Combine(Desktop, Path.GetFileName(newer))
        ' With the served file renamed, the stub site offers version 9.3 against the running 9.2.
        IO.File.Move(served, newer)
        Try
            ' The Yes accepts the update offer checked below, and the No answers the next box
            ' asked.
            Ui.Answers.Enqueue(DialogResult.Yes)
            Ui.Answers.Enqueue(DialogResult.No)
            ' Opening the main window starts the update check.
            Ui.MainForm()
            Ui.WaitFor(Function() Ui.Messages.Any(Function(m) m.Contains("La nouvelle version se trouve sur votre bureau !")))
            Assert.StartsWith("Une nouvelle mise à jour est disponible: ", Ui.Messages(0))
            Assert.Equal(IO.File.ReadAllBytes(newer), IO.File.ReadAllBytes(downloaded))
            Dim progress = My.MyProject.Forms.Form10.ProgressBar1
            ' The progress maximum is the download's size in bytes, and the value must show at
            ' least one step.
            Assert.Equal(CInt(New FileInfo(newer).Length), progress.Maximum)
            Assert.InRange(progress.Value, 1, progress.Maximum)
        Finally
            ' The served name is restored so the other update tests see 9.2 again.
            IO.File.Move(newer, served)
            IO.File.Delete(downloaded)
        End Try
    End Sub

    ' 10.0 is newer than 9.2, though "100" sorts before "92" as text.
    <Fact>
    Public Sub UpdateCheckOffersVersion10()
        Dim served = Path.Combine(Net, "site", "ShutterEncoder", "Shutter Encoder (Version 9.2).exe")
        Dim newer = Path.Combine(Net, "site", "ShutterEncoder", "Shutter Encoder (Version 10.0).exe")
        IO.File.Move(served, newer)
        Try
            ' No declines the offer, so nothing is downloaded and there is nothing to clean from
            ' the Desktop.
            Ui.Answers.Enqueue(DialogResult.No)
            Ui.MainForm()
            Ui.WaitFor(Function() Ui.Messages.Any())
            Assert.StartsWith("Une nouvelle mise à jour est disponible: ", Ui.Messages(0))
        Finally
            IO.File.Move(newer, served)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateCheckAsksNothingForSameVersion()
        ' The stub serves 9.2, the running version, so no message box may appear.
        Ui.MainForm()
        Assert.Empty(Ui.Messages)
    End Sub

    ' Starts "Web vidéo" and fills the Form6 that its worker shows with the given address.
    Private Shared Function WebVideo(address As String, Optional mp3 As Boolean = False) As FFMPEG.Form1
        Dim form = Ui.MainForm()
        form.ComboBox1.Text = "Web vidéo"
        ' The timer polls every 100 ms for a visible Form6. It stops itself before filling, so the
        ' form is filled and confirmed only once.
        Dim filler As New Timer With {.Interval = 100}
        AddHandler filler.Tick, Sub()
                                    Dim choices = Application.OpenForms.OfType(Of FFMPEG.Form6)().FirstOrDefault(Function(f) f.Visible)
                                    If choices Is Nothing Then Return
                                    filler.Stop()
                                    choices.adresse.Text = address
                                    choices.rmp3.Checked = mp3
                                    choices.OK.PerformClick()
                                End Sub
        filler.Start()
        form.demarrer.PerformClick()
        ' The job has ended only when start is enabled again and the youtube worker is no longer
        ' busy.
        Ui.WaitFor(Function() form.demarrer.Enabled AndAlso Not form.youtube.IsBusy)
        filler.Dispose()
        Return form
    End Function

    <Fact>
    Public Sub WebVideoDownloadsClipAsMp3OnDesktop()
        Dim output = Path.Combine(Desktop, "clip.mp3")
        Try
            Dim form = WebVideo("http://localhost/clip.mp4", mp3:=True)
            Assert.Equal("Téléchargement terminé !", form.boxencode.Text)
            Assert.Equal("mp3", Media.Probe(output, "stream=codec_name", "a:0"))
            ' The download leaves no temp folder on the Desktop.
            Assert.False(Directory.Exists(Path.Combine(Desktop, "temp")))
        Finally
            IO.File.Delete(output)
        End Try
    End Sub

    ' The session's second video job finds the clip already on the Desktop: Yes replaces it.
    <Fact>
    Public Sub WebVideoSecondJobAsksThenReplacesTheFile()
        Dim output = Path.Combine(Desktop, "clip.mp4")
        Try
            Assert.Equal("Téléchargement terminé !", WebVideo("http://localhost/clip.mp4").boxencode.Text)
            ' Overwriting the first result with text lets the probe below prove that the second
            ' job replaced it.
            IO.File.WriteAllText(output, "old")
            ' The Yes answers the overwrite question checked below.
            Ui.Answers.Enqueue(DialogResult.Yes)
            Assert.Equal("Téléchargement terminé !", WebVideo("http://localhost/clip.mp4").boxencode.Text)
            Assert.Contains(Ui.Messages, Function(m) m.Contains("Voulez-vous écraser le fichier ?"))
            ' An h264 video stream shows the file is a clip again, not the "old" text.
            Assert.Equal("h264", Media.Probe(output, "stream=codec_name", "v:0"))
        Finally
            IO.File.Delete(output)
        End Try
    End Sub

    <Fact>
    Public Sub WebVideoBadAddressEndsInUrlError()
        ' Nothing is served at this path, so the job must end in the invalid URL message.
        WebVideo("http://127.0.0.1/nothing")
        Assert.Contains(Ui.Messages, Function(m) m.Contains("URL invalide"))
    End Sub

End Class

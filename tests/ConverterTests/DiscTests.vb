' The disc jobs of the main window on the stand-in drive (the folder "D:" in the working folder, see
' stubs/tools/cdburner/cdbxpcmd.exe; ejected discs go to ejected/<n>) with the stand-in disc that
' run.sh makes (STANDIN_DISC: a DVD-Video and two CD audio tracks).
Public Class DiscTests

    ' Empties the drive and the pile of ejected discs, then lays the stand-in disc in the drive.
    Private Shared Sub Drive(withDisc As Boolean)
        If Directory.Exists("D:") Then Directory.Delete("D:", True)
        If Directory.Exists("ejected") Then Directory.Delete("ejected", True)
        If withDisc Then FileIO.FileSystem.CopyDirectory(Environment.GetEnvironmentVariable("STANDIN_DISC"), "D:")
    End Sub

    ' Acts as the user, on its own thread, on a form that a job shows (the first open T, once
    ' visible). A timer looks for it: it also ticks while a dialog that the job shows through the
    ' window's thread waits.
    Private Shared Sub Answer(Of T As Form)(title As String, user As Action(Of T))
        Dim answered = False
        Dim clock As New Timer With {.Interval = 100}
        AddHandler clock.Tick, Sub()
                                   Dim found = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso f.IsHandleCreated AndAlso (title Is Nothing OrElse f.Text = title))
                                   If found Is Nothing Then Return
                                   clock.Stop()
                                   found.Invoke(Sub() user(found))
                                   answered = True
                               End Sub
        clock.Start()
        Ui.WaitFor(Function() answered)
        clock.Dispose()
    End Sub

    <Fact>
    Public Sub DvdBurnsEachClipOnABlankDisc()
        Dim folder = Media.NewFolder()
        Drive(True)
        ' Burn? Yes; the disc in the drive is not blank (it is taken out); new copy? Yes, on a new disc;
        ' new copy? No; keep the file? No; then the second clip, on the blank disc in the drive.
        For Each reply In {DialogResult.Yes, DialogResult.OK, DialogResult.Yes, DialogResult.OK, DialogResult.No, DialogResult.No, DialogResult.Yes, DialogResult.No, DialogResult.No}
            Ui.Answers.Enqueue(reply)
        Next
        Dim form = Ui.MainForm()
        form.ListBox1.Items.AddRange({Media.Clip(folder, "one.mp4", 1), Media.Clip(folder, "two.mp4", 1)})
        form.ComboBox1.Text = "DVD"
        form.demarrer.PerformClick()
        Ui.WaitFor(Function() form.demarrer.Enabled)
        Assert.Equal("Création DVD terminé !", form.boxencode.Text)
        Assert.Equal("3", form.fencode.Text)
        Assert.Contains(Ui.Messages, Function(m) m.Contains("Veuillez insérer un DVD vierge"))
        ' ejected/1 is the stand-in disc; 2, 3 (the copy) and 4 the burned ones, each ejected after burning.
        Assert.Equal("mpeg2video,720,576", Media.Run("ffprobe", "-v error -select_streams v:0 -show_entries stream=codec_name,width,height -of csv=p=0 ejected/3/VIDEO_TS/VTS_01_1.VOB").TrimEnd(","c))
        Assert.True(File.Exists("ejected/2/VIDEO_TS/VIDEO_TS.IFO"))
        Assert.True(File.Exists("ejected/4/VIDEO_TS/VIDEO_TS.IFO"))
        Assert.False(Directory.Exists("D:"))
        Assert.False(Directory.Exists(Path.Combine(folder, "temp")))
    End Sub

    <Fact>
    Public Sub DvdRipAsksForADiscThenConvertsTheTitle()
        Dim folder = Media.NewFolder()
        Drive(False)
        Dim form = Ui.MainForm()
        form.ComboBox1.Text = "DVD RIP"
        form.ComboBox2.Text = "N° 1"
        form.demarrer.PerformClick()
        ' The disc goes in while the message asking for it is up (not yet answered).
        Ui.WaitFor(Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Text = "Lecteur DVD" AndAlso f.DialogResult = DialogResult.None))
        Drive(True)
        ' Mono's save dialog, filled in as a user would: its owner's file name box and Save button.
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Answer(Of Form)("Sauvegarde fichier", Sub(f)
                                                  Dim dialog = f.GetType().GetField("owner", flags).GetValue(f)
                                                  CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = Path.Combine(folder, "film")
                                                  CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
                                              End Sub)
        Ui.WaitFor(Function() form.demarrer.Enabled)
        Assert.Equal("Récupération du DVD terminé !", form.boxencode.Text)
        Assert.Contains(Ui.Messages, Function(m) m.Contains("Veuillez insérer un DVD"))
        Assert.Equal("h264,352,12", Media.Run("ffprobe", "-v error -select_streams v:0 -show_entries stream=codec_name,width:format=duration -of csv=p=0 """ & Path.Combine(folder, "film.mp4") & """").Replace(ControlChars.Lf, ",").Split("."c)(0))
    End Sub

    <Fact>
    Public Sub CdRipRipsAllTracksChosenInForm9()
        Dim folder = Media.NewFolder()
        Drive(True)
        Dim form = Ui.MainForm()
        form.ComboBox1.Text = "CD RIP"
        form.dest.Text = folder
        form.demarrer.PerformClick()
        Dim choices As New List(Of String)
        Answer(Of FFMPEG.Form9)(Nothing, Sub(f)
                                             choices.AddRange(f.ComboBox1.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
                                             f.ComboBox1.Text = "Tous"
                                             f.OK.PerformClick()
                                         End Sub)
        Assert.Equal({"Tous", "1", "2"}, choices)
        Ui.WaitFor(Function() form.demarrer.Enabled)
        Assert.Equal("Récupération du CD terminé !", form.boxencode.Text)
        Assert.Equal({"Titre_01.wav", "Titre_02.wav"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Equal("pcm_s16le,44100,2,2.000000", Media.Run("ffprobe", "-v error -show_entries stream=codec_name,sample_rate,channels,duration -of csv=p=0 """ & Path.Combine(folder, "Titre_02.wav") & """"))
        Assert.False(Directory.Exists(Path.Combine(folder, "temp")))
    End Sub

End Class

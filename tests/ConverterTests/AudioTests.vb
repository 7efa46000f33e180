' The sound functions, the joins, the players and the typed commands of the main window, and the
' checks of its start button, each driven through Form1 as a user would.
Public Class AudioTests

    ''' <summary>
    ''' Gives a fresh main window with CheckBox2 unticked, the files in ListBox1 and the function
    ''' typed into ComboBox1. Nothing starts yet, so a test can set more controls (extension,
    ''' destination) before calling Run.
    ''' </summary>
    Private Shared Function Form(functionName As String, ParamArray files As String()) As FFMPEG.Form1
        Dim f = Ui.MainForm()
        f.CheckBox2.Checked = False
        f.ListBox1.Items.AddRange(files)
        f.ComboBox1.Text = functionName
        Return f
    End Function

    ''' <summary>
    ''' demarrer is disabled while a job runs, so its being enabled again is the sign that the job
    ''' is over. Returning the same form lets a test chain Run(Form(...)).
    ''' </summary>
    Private Shared Function Run(f As FFMPEG.Form1) As FFMPEG.Form1
        f.demarrer.PerformClick()
        Ui.WaitFor(Function() f.demarrer.Enabled)
        Return f
    End Function

    ' Answers the next save dialog with the given name, as a user typing it and clicking Save.
    Private Shared Sub SaveAs(file As String)
        ' A Windows Forms timer ticks on the window's thread, and it keeps ticking while the modal
        ' save dialog runs its own loop. That is why it can be armed before the click that opens
        ' the dialog.
        Dim clock As New Timer With {.Interval = 100}
        AddHandler clock.Tick, Sub()
                                   Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(d) d.GetType().Name = "DialogForm")
                                   If box Is Nothing Then Return
                                   ' Stopped before acting, so only one dialog is answered.
                                   clock.Stop()
                                   ' The visible DialogForm is not the FileDialog itself: its
                                   ' private "owner" field holds that, and the name box and Save
                                   ' button are private fields of the owner.
                                   Dim owner = Field(box, "owner")
                                   CType(Field(owner, "fileNameComboBox"), ComboBox).Text = file
                                   CType(Field(owner, "openSaveButton"), Button).PerformClick()
                               End Sub
        clock.Start()
    End Sub

    ''' <summary>
    ''' GetField with NonPublic does not find private fields declared on a base class, so the search
    ''' climbs the base types. The field must exist somewhere in o's type chain.
    ''' </summary>
    Private Shared Function Field(o As Object, name As String) As Object
        Dim t = o.GetType()
        Do Until t.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) IsNot Nothing
            t = t.BaseType
        Loop
        Return t.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(o)
    End Function

    ' The command line of the player started on the file ("" while there is none).
    Private Shared Function Player(file As String) As String
        Try
            ' pgrep -af prints the PID and full command line of each process matching ^ffplay
            ' followed by the file. Any failure of the call counts as no player.
            Return Media.Run("pgrep", "-af ""^ffplay .*" & file & """")
        Catch
            Return ""
        End Try
    End Function

    <Fact>
    Public Sub WavKeepsTheFilteredFilesSoundInTheChosenFolder()
        Dim folder = Media.NewFolder(), target = Media.NewFolder()
        Dim f = Form("WAV", Media.Clip(folder, "clip.mp4"), Media.Tone(folder, "tone.flac"))
        ' The ".mp4" extension filters the list, so tone.flac drops out and one file is left.
        f.ComboBox2.Text = ".mp4"
        Assert.Equal(1, f.ListBox1.Items.Count)
        f.dest.Text = target
        f.CheckBox3.Checked = True
        Run(f)
        ' The clip's sound, written as 16-bit PCM in target and nowhere else.
        Assert.Equal("pcm_s16le", Media.Probe(Path.Combine(target, "clip.wav"), "stream=codec_name", "a:0"))
        Assert.Equal(1, Directory.GetFileSystemEntries(target).Length)
        Assert.Equal("1", f.fencode.Text)
        Assert.Equal(100, f.ProgressBar1.Value)
        Assert.Equal("Conversion en WAV terminée !", f.boxencode.Text)
    End Sub

    <Fact>
    Public Sub BoutABoutJoinsTheFilesUnderTheChosenName()
        Dim folder = Media.NewFolder()
        Dim f = Form("Bout à Bout", Media.Clip(folder, "a.mp4"), Media.Clip(folder, "b.mp4"))
        ' Armed before Run because the save dialog appears in the middle of the job.
        SaveAs(Path.Combine(folder, "joined"))
        Run(f)
        ' The joined file's duration, rounded to whole seconds, must be 4.
        Assert.Equal(4.0, Double.Parse(Media.Probe(Path.Combine(folder, "joined.mp4"), "format=duration"), Globalization.CultureInfo.InvariantCulture), 0)
        Assert.Equal("2", f.fencode.Text)
        Assert.Equal(100, f.ProgressBar1.Value)
        Assert.Equal("Bout à Bout terminé !", f.boxencode.Text)
        Assert.False(Directory.Exists(Path.Combine(folder, "temp")))
    End Sub

    <Fact>
    Public Sub LoudnessShowsLoudnessAndTruePeak()
        Dim folder = Media.NewFolder()
        Dim f = Form("Loudness & True Peak", Media.Clip(folder, "clip.mp4", 3))
        ' The analysis's two dialogs take these in order: OK to the result, then No.
        Ui.Answers.Enqueue(DialogResult.OK)
        Ui.Answers.Enqueue(DialogResult.No)
        Run(f)
        ' In the regex, \n\r means a line feed followed by a carriage return, in that order.
        Assert.Matches("^Analyse Loudness & True Peak: Loudness :  -[0-9.]+ LUFS\n\rTrue Peak :  -[0-9.]+ dBTP", Ui.Messages(0))
        Assert.Equal("1", f.fencode.Text)
        Assert.Equal(100, f.ProgressBar1.Value)
        Assert.Equal("Analyse terminée !", f.boxencode.Text)
        ' Only the clip stays in the folder: answering No wrote nothing.
        Assert.Equal(1, Directory.GetFileSystemEntries(folder).Length)
    End Sub

    <Fact>
    Public Sub NormalisationBringsTheSoundToTheTarget()
        Dim folder = Media.NewFolder()
        Dim f = Run(Form("Normalisation Audio", Media.Tone(folder, "tone.wav", 3)))
        ' ebur128 reports integrated loudness frame by frame. The last line holds the value over
        ' the whole file, which must round to -23 LUFS.
        Dim loudness = Media.Run("ffprobe", "-v error -f lavfi -i ""amovie=" & Path.Combine(folder, "tone_Norme.wav") & ",ebur128=metadata=1"" -show_entries frame_tags=lavfi.r128.I -of csv=p=0").Split(ControlChars.Lf).Last()
        Assert.Equal(-23.0, Double.Parse(loudness, Globalization.CultureInfo.InvariantCulture), 0)
        Assert.Equal("1", f.fencode.Text)
        Assert.Equal(100, f.ProgressBar1.Value)
        Assert.Equal("Normalisation terminée !", f.boxencode.Text)
    End Sub

    <Fact>
    Public Sub FfmpegCommandNeedsAnExtensionThenEncodesWithIt()
        Dim folder = Media.NewFolder()
        Dim f = Form("ffmpeg -s 160x120", Media.Clip(folder, "clip.mp4"))
        ' The first click has no extension, so it yields exactly one message and no job. Picking
        ' .mkv then lets the command run.
        f.demarrer.PerformClick()
        Assert.Equal("Problème d'extension: Vous devez choisir une extension", Ui.Messages.Single().Trim())
        f.ComboBox2.Text = ".mkv"
        Run(f)
        Assert.Equal("160", Media.Probe(Path.Combine(folder, "clip.mkv"), "stream=width", "v:0"))
        Assert.Equal("1", f.fencode.Text)
        Assert.Equal(100, f.ProgressBar1.Value)
        Assert.Equal("Encodage terminé !", f.boxencode.Text)
    End Sub

    Private Shared Sub Plays(functionName As String, filter As String)
        ' A 30-second clip keeps the player running while it is checked.
        Dim clip = Media.Clip(Media.NewFolder(), "clip.mp4", 30)
        Dim f = Form(functionName, clip)
        f.demarrer.PerformClick()
        Try
            Ui.WaitFor(Function() Player(clip) <> "", 20)
            Threading.Thread.Sleep(1000)
            Assert.Contains(filter, Player(clip))
            ' The window stays usable while the player runs.
            Assert.True(f.ListBox1.Enabled And f.demarrer.Enabled)
            f.Close()
            ' Closing the window must end the player within 10 seconds.
            Ui.WaitFor(Function() Player(clip) = "", 10)
        Finally
            ' Any player still running is killed by its PID, the first field of each pgrep line.
            For Each line In Player(clip).Split(ControlChars.Lf).Where(Function(l) l <> "")
                Process.GetProcessById(CInt(line.Split(" "c)(0))).Kill()
            Next
        End Try
    End Sub

    <Fact>
    Public Sub WaveformPlaysTheFileUnderItsWaveform()
        ' The text expected in the player's command line.
        Plays("Waveform vidéo", "-vf split[a][b];[a]format=gray,waveform=mode=column:mirror=0,vflip")
    End Sub

    <Fact>
    Public Sub HistogrammePlaysTheFileWithItsHistogramAndWaveforms()
        Plays("Histogramme vidéo", "[d]histogram=display_mode=overlay:level_height=244[dd],[a]waveform=mode=row:mirror=0:components=7:display=overlay[aa]")
    End Sub

    <Fact>
    Public Sub FfplayCommandPlaysTheFileWithTheTypedOptions()
        Plays("ffplay -vf hflip -an", "-vf hflip -an")
    End Sub

    <Fact>
    Public Sub StartRefusesWhatIsMissing()
        Dim f = Ui.MainForm()
        ' Each click runs into a different refusal: no function, an empty list, no resolution,
        ' then (after bpixels) no video bitrate, and with autotime unticked for Timelapse, no
        ' frame rate.
        f.ComboBox1.Text = ""
        f.demarrer.PerformClick()
        f.ComboBox1.Text = "WAV"
        f.demarrer.PerformClick()
        f.ListBox1.Items.Add(Media.Clip(Media.NewFolder(), "clip.mp4"))
        f.ComboBox1.Text = "H.264 (paramétrable)"
        f.demarrer.PerformClick()
        My.MyProject.Forms.Form2.bpixels.PerformClick()
        f.demarrer.PerformClick()
        Dim settings = My.MyProject.Forms.Form2
        settings.autotime.Checked = False
        f.ComboBox1.Text = "Timelapse"
        f.demarrer.PerformClick()
        ' Form2 is a shared instance, so its settings are put back for later tests.
        settings.autotime.Checked = True
        settings.Reset1.PerformClick()
        Assert.Equal({"Problème d'encodage: Choisir un encodeur", "Liste vide: Aucun Fichier", "Problème de résolution: Vous devez choisir une résolution",
                      "Problème de débit vidéo: Vous devez choisir un débit vidéo", "Problème de réglage d'image: Vous devez choisir le nombre d'images par seconde"}, Ui.Messages.Select(Function(m) m.Trim()))
        Assert.True(f.demarrer.Enabled)
    End Sub

    <Fact>
    Public Sub CancelStopsTheEncodeAndLeavesNoHalfFile()
        Dim folder = Media.NewFolder()
        ' realtime holds the encode to playback speed, so a 60-second clip is still encoding when
        ' cancel is clicked.
        Dim f = Form("ffmpeg -vf realtime", Media.Clip(folder, "clip.mkv", 60))
        f.ComboBox2.Text = ".mp4"
        f.demarrer.PerformClick()
        ' Progress above 0 shows the encode has started before it is cancelled.
        Ui.WaitFor(Function() f.ProgressBar1.Value > 0)
        Ui.Answers.Enqueue(DialogResult.Yes)
        f.cancel.PerformClick()
        Ui.WaitFor(Function() f.demarrer.Enabled, 20)
        ' Only the source is left, so no partial .mp4 remains.
        Assert.Equal({"clip.mkv"}, Directory.GetFileSystemEntries(folder).Select(AddressOf Path.GetFileName))
        Assert.Equal(0, f.ProgressBar1.Value)
        Assert.Equal("Opération annulée", f.boxencode.Text)
    End Sub

End Class

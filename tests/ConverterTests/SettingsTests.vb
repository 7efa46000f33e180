' The functions that read their values from the settings panel (Form2): each test opens the panel
' with the main window's button and enters the values there as a user would, then starts the job.
Public Class SettingsTests

    ''' <summary>
    ''' Lists the files in the main window, picks the function by its combo box text and opens the
    ''' panel. ParamArray lets a test pass one clip or all the files of a folder, as the Timelapse
    ''' test does. CheckBox2 is unticked here, as in VideoTests.Convert.
    ''' </summary>
    Private Shared Function Panel(functionName As String, ParamArray files As String()) As FFMPEG.Form2
        Dim form = Ui.MainForm()
        form.CheckBox2.Checked = False
        form.ListBox1.Items.AddRange(files)
        form.ComboBox1.Text = functionName
        form.settings.PerformClick()
        Dim settings = My.MyProject.Forms.Form2
        ' The panel keeps its values in shared fields: Reset clears those of an earlier test.
        settings.Reset1.PerformClick()
        Return settings
    End Function

    ' Picks a value in a box of the panel and confirms it with the OK button beside it.
    Private Shared Sub Enter(box As Control, value As String, ok As Button)
        ' PerformClick does nothing while a button is disabled or hidden, so the wait comes first.
        ' The panel enables its groups some time after it opens, and WaitFor pumps events for up
        ' to 5 s until then. The value is typed only once its OK button can take it.
        Ui.WaitFor(Function() ok.Enabled AndAlso ok.Visible, 5)
        box.Text = value
        ok.PerformClick()
    End Sub

    ''' <summary>
    ''' The job has ended when demarrer is enabled again, so the wait relies on the program
    ''' disabling it while it works. The wait uses WaitFor's default of 120 s. The main window is
    ''' returned so that a test can read boxencode and the file count.
    ''' </summary>
    Private Shared Function Start() As FFMPEG.Form1
        Dim form = Ui.MainForm()
        form.demarrer.PerformClick()
        Ui.WaitFor(Function() form.demarrer.Enabled)
        Return form
    End Function

    <Fact>
    Public Sub H264TakesSizeAndBitratesFromThePanel()
        Dim folder = Media.NewFolder()
        Dim settings = Panel("H.264 (paramétrable)", Media.Clip(folder, "clip.mov"))
        ' The size, video bitrate and audio bitrate are each confirmed by their own button. A
        ' value typed without its click is not used by the job.
        Enter(settings.vpixels, "640x360", settings.bpixels)
        Enter(settings.vdebit, "500", settings.Button3)
        Enter(settings.vaudio, "96", settings.Button5)
        Dim form = Start()
        ' The output is written beside the clip as its base name plus "_H.264.mp4".
        Dim output = Path.Combine(folder, "clip_H.264.mp4")
        Assert.Equal("h264", Media.Probe(output, "stream=codec_name", "v:0"))
        Assert.Equal("640", Media.Probe(output, "stream=width", "v:0"))
        Assert.Equal("360", Media.Probe(output, "stream=height", "v:0"))
        Assert.Equal("aac", Media.Probe(output, "stream=codec_name", "a:0"))
        ' ffprobe gives bit_rate in b/s, and the integer division turns it into kb/s. AAC does not
        ' hit 96 exactly, so the test accepts any value from 90 to 100.
        Assert.InRange(CInt(Media.Probe(output, "stream=bit_rate", "a:0")) \ 1000, 90, 100)
        Assert.Equal("Encodage en H.264 terminé !", form.boxencode.Text)
        ' The job must remove the temp folder it uses once it is done.
        Assert.False(Directory.Exists(Path.Combine(folder, "temp")))
    End Sub

    ' The 2.39 crop on a clip that also holds a cover picture: the size is read from the clip.
    <Fact>
    Public Sub H264CropsAClipThatHoldsACoverPicture()
        Dim folder = Media.NewFolder()
        Dim clip = Path.Combine(folder, "cover.mp4")
        ' Builds two video streams: a 320x240 test pattern, and a 64x64 red PNG marked
        ' attached_pic that holds one frame. If the program measured the cover instead of the
        ' clip, the crop would come out at the wrong size.
        Media.Run("ffmpeg", "-v error -f lavfi -i testsrc=duration=1:size=320x240 -f lavfi -i color=red:size=64x64 -map 0 -map 1 -frames:v:1 1 -c:v:1 png -disposition:v:1 attached_pic -pix_fmt:v:0 yuv420p """ & clip & """")
        Dim settings = Panel("H.264 (paramétrable)", clip)
        settings.crop.Checked = True
        ' For the 2.39 crop, 320 / 2.39 = 133.9, which rounds to 134.
        Enter(settings.vpixels, "320x134", settings.bpixels)
        Enter(settings.vdebit, "500", settings.Button3)
        Enter(settings.vaudio, "96", settings.Button5)
        Start()
        Dim output = Path.Combine(folder, "cover_H.264.mp4")
        ' A width of 320 rather than 64 shows that the size was taken from the first video stream,
        ' not from the cover.
        Assert.Equal("320", Media.Probe(output, "stream=width", "v:0"))
        Assert.Equal("134", Media.Probe(output, "stream=height", "v:0"))
    End Sub

    ' A timecode burnt in while the program runs with a decimal point: its white figures are sized
    ' from the picture's height (7.5 %), so they show on a plain red picture.
    <Fact>
    Public Sub H264BurnsATimecodeSizedToThePictureUnderADecimalPoint()
        Dim folder = Media.NewFolder()
        Dim clip = Path.Combine(folder, "red.mov")
        Media.Run("ffmpeg", "-v error -f lavfi -i color=red:d=1:s=320x240 -pix_fmt yuv420p """ & clip & """")
        ' Keeps the thread's culture so that the Finally block can put it back.
        Dim french = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            ' Setting DefaultThreadCurrentCulture as well makes threads created later, such as the
            ' program's workers, use en-US too. A thread does not inherit CurrentCulture from the
            ' thread that starts it.
            Globalization.CultureInfo.DefaultThreadCurrentCulture = Threading.Thread.CurrentThread.CurrentCulture
            Dim settings = Panel("H.264 (paramétrable)", clip)
            settings.tc.Checked = True
            ' The test checks only the timecode's figures, not the value typed in tc1.
            Enter(settings.tc1, "10", settings.Button8)
            Enter(settings.vpixels, "320x240", settings.bpixels)
            Enter(settings.vdebit, "500", settings.Button3)
            Enter(settings.vaudio, "96", settings.Button5)
            Start()
            ' The box is unticked inside the Try so that the shared field is cleared before later
            ' tests run.
            settings.tc.Checked = False ' the timecode is a shared field too
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = french
            ' Nothing sends threads created later back to the system culture.
            Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
        End Try
        ' -read_intervals %+#1 reads only the first frame, and YMAX is that frame's highest luma.
        ' A plain red picture stays well below 200, so a high value needs the white figures. The
        ' output name carries the extra "_TC".
        Dim brightest = Media.Run("ffprobe", "-v error -f lavfi -i ""movie=" & Path.Combine(folder, "red_H.264_TC.mp4") & ",signalstats"" -read_intervals %+#1 -show_entries frame_tags=lavfi.signalstats.YMAX -of csv=p=0")
        ' Val reads the leading number with a decimal point whatever the culture, and ignores any
        ' text after it.
        Assert.InRange(Val(brightest), 200, 255)
    End Sub

    <Fact>
    Public Sub H265TakesSizeSoundAndFrameRateFromThePanel()
        Dim folder = Media.NewFolder()
        Dim clip = Path.Combine(folder, "clip.mkv")
        ' The source runs at 30 fps and has a sine sound track. The forced 25 fps and the missing
        ' sound in the output therefore both come from the panel.
        Media.Run("ffmpeg", "-v error -f lavfi -i testsrc=duration=2:size=320x240:rate=30 -f lavfi -i sine=duration=2 -pix_fmt yuv420p """ & clip & """")
        Dim settings = Panel("H.265 (paramétrable)", clip)
        Enter(settings.vpixels, "320x180", settings.bpixels)
        Enter(settings.vdebit, "500", settings.Button3)
        ' A sound bitrate of 0 drops the sound. The "a" probe further down finds no audio stream
        ' and returns an empty string.
        Enter(settings.vaudio, "0", settings.Button5)
        Ui.WaitFor(Function() settings.fps.Enabled, 5)
        ' The fps box is ticked only after it becomes enabled, because a disabled box could be
        ' ignored.
        settings.fps.Checked = True
        Dim form = Start()
        settings.fps.Checked = False ' the forced rate is a shared field too
        Dim output = Path.Combine(folder, "clip_H.265.mp4")
        Assert.Equal("hevc", Media.Probe(output, "stream=codec_name", "v:0"))
        Assert.Equal("320", Media.Probe(output, "stream=width", "v:0"))
        Assert.Equal("180", Media.Probe(output, "stream=height", "v:0"))
        ' The output runs at 25/1 rather than the source's 30, which shows the forced rate.
        Assert.Equal("25/1", Media.Probe(output, "stream=r_frame_rate", "v:0"))
        Assert.Equal("", Media.Probe(output, "stream=codec_name", "a"))
        Assert.Equal("Encodage en H.265 terminé !", form.boxencode.Text)
    End Sub

    <Fact>
    Public Sub TimelapseJoinsThePhotosAtTheRateAndSizeOfThePanel()
        Dim folder = Media.NewFolder()
        ' The image2 muxer numbers from 1, so this writes IMG_01.jpg to IMG_10.jpg, ten 320x240
        ' photos.
        Media.Run("ffmpeg", "-v error -f lavfi -i testsrc=size=320x240:rate=25 -frames 10 """ & Path.Combine(folder, "IMG_%02d.jpg") & """")
        Dim settings = Panel("Timelapse", Directory.GetFiles(folder))
        Ui.WaitFor(Function() settings.autotime.Enabled, 5)
        ' With autotime off, the frame rate comes from the frame box.
        settings.autotime.Checked = False
        Enter(settings.frame, "5", settings.Button6)
        Enter(settings.vpixels, "640x360", settings.bpixels)
        Enter(settings.vdebit, "1000", settings.Button3)
        Dim form = Start()
        Dim output = Path.Combine(folder, "Timelapse.mp4")
        Assert.Equal("h264", Media.Probe(output, "stream=codec_name", "v:0"))
        Assert.Equal("640", Media.Probe(output, "stream=width", "v:0"))
        Assert.Equal("360", Media.Probe(output, "stream=height", "v:0"))
        Assert.Equal("5/1", Media.Probe(output, "stream=r_frame_rate", "v:0"))
        ' Ten photos at 5 fps give 10 frames, a 2 s film, so no photo was dropped or repeated.
        Assert.Equal("10", Media.Probe(output, "stream=nb_frames", "v:0"))
        Assert.Equal("Timelapse terminé !", form.boxencode.Text)
        ' The job empties the file list when it ends.
        Assert.Equal(0, form.ListBox1.Items.Count)
        ' The photos are expected under "photos" with six-digit numbers; the tenth is 000010.jpg.
        Assert.True(File.Exists(Path.Combine(folder, "photos", "000010.jpg")))
    End Sub

    <Fact>
    Public Sub ImageResizesAStillToThePanelSize()
        Dim folder = Media.NewFolder()
        Dim still = Path.Combine(folder, "still.png")
        Media.Run("ffmpeg", "-v error -f lavfi -i testsrc=size=320x240 -frames 1 """ & still & """")
        Dim settings = Panel("Image", still)
        Enter(settings.vsize, "100x100", settings.Button2)
        Dim form = Start()
        Dim output = Path.Combine(folder, "still.jpg")
        Assert.Equal("mjpeg", Media.Probe(output, "stream=codec_name"))
        ' 100x100 from a 320x240 source shows that the size is applied as typed, without keeping
        ' the 4:3 shape.
        Assert.Equal("100", Media.Probe(output, "stream=width"))
        Assert.Equal("100", Media.Probe(output, "stream=height"))
        Assert.Equal("Création d'image(s) terminée !", form.boxencode.Text)
    End Sub

    ' A raw camera file is a TIFF whose directories each point at a JPEG preview (thumbnail,
    ' medium, full size); "RAW vers JPEG" takes the third with exiv2. It has no settings: the
    ' program closes the panel for it.
    <Fact>
    Public Sub RawGivesItsLargestPreviewAsJpeg()
        Dim folder = Media.NewFolder()
        Dim previews As New List(Of Byte())
        ' The sizes are in ascending order, so the third directory, the one the program reads,
        ' points at the 640x480 preview.
        For Each size In {"160x120", "320x240", "640x480"}
            Dim jpg = Path.Combine(folder, size & ".jpg")
            Media.Run("ffmpeg", "-v error -f lavfi -i testsrc=size=" & size & " -frames 1 """ & jpg & """")
            previews.Add(File.ReadAllBytes(jpg))
            ' Each JPEG is kept only in memory, so the raw file is the only file left in the
            ' folder.
            File.Delete(jpg)
        Next
        Dim raw = Path.Combine(folder, "IMG_0001.cr2")
        Using w As New BinaryWriter(File.Create(raw))
            ' Four header bytes and then, as an Int32, the position of the first directory, 8,
            ' which is just after these eight bytes.
            w.Write(New Byte() {&H49, &H49, 42, 0}) : w.Write(8)
            ' Each directory takes 30 bytes: 2 for its entry count, two 12-byte entries and a
            ' 4-byte pointer to the next one. With three directories, the first preview starts at
            ' 8 + 90 = 98.
            Dim offset = 8 + 30 * previews.Count
            For i = 0 To previews.Count - 1
                ' One directory: JPEGInterchangeFormat and its length, then the next directory.
                w.Write(CShort(2))
                w.Write(CShort(&H201)) : w.Write(CShort(4)) : w.Write(1) : w.Write(offset)
                w.Write(CShort(&H202)) : w.Write(CShort(4)) : w.Write(1) : w.Write(previews(i).Length)
                ' The next-directory pointers are 38, then 68, and 0 after the last one, which
                ' ends the chain.
                w.Write(If(i < previews.Count - 1, 8 + 30 * (i + 1), 0))
                offset += previews(i).Length
            Next
            ' The previews are written in the same order as the directories, so each offset
            ' counted above lands on its preview.
            previews.ForEach(Sub(b) w.Write(b))
        End Using
        ' There is no Panel call here, because this function has no settings.
        Dim form = Ui.MainForm()
        form.CheckBox2.Checked = False
        form.ListBox1.Items.Add(raw)
        form.ComboBox1.Text = "RAW vers JPEG"
        Start()
        Dim output = Path.Combine(folder, "IMG_0001.jpg")
        Assert.Equal("640", Media.Probe(output, "stream=width"))
        Assert.Equal("480", Media.Probe(output, "stream=height"))
        Assert.Equal("Conversion en JPEG terminée !", form.boxencode.Text)
        ' fencode shows 1 done file, as VideoTests.Convert also checks.
        Assert.Equal("1", form.fencode.Text)
    End Sub

    ' The bitrate calculator (Form4) opened from the panel: 1 Mo over the 2 s clip with 128 kb/s
    ' of sound leaves (1 / 2 - 128 / 8 / 1024) * 8192 = 3968 kb/s for the picture.
    <Fact>
    Public Sub CalculatorResultBecomesThePanelBitrate()
        Dim folder = Media.NewFolder()
        Dim settings = Panel("H.264 (paramétrable)", Media.Clip(folder, "clip.mov"))
        Enter(settings.vaudio, "128", settings.Button5)
        ' Ticking calcul opens the calculator only once the box is enabled.
        Ui.WaitFor(Function() settings.calcul.Enabled, 5)
        settings.calcul.Checked = True
        Dim calculator = My.MyProject.Forms.Form4
        Assert.Equal("clip.mov", calculator.TextBox1.Text)
        ' The calculator shows the clip's name and reads its length as 2 s.
        Assert.Equal(2, calculator.secondes)
        ' 1 is the target file size in Mo.
        calculator.t.Text = "1"
        Ui.WaitFor(Function() settings.Button1.Enabled, 5)
        ' Button1 takes the calculator's result back into the panel once it is enabled.
        settings.Button1.PerformClick()
        ' debit and audio are shared String fields of Form2, so the test reads them from the type
        ' and not from the panel instance.
        Assert.Equal("3968", FFMPEG.Form2.debit)
        Assert.Equal("128", FFMPEG.Form2.audio)
        ' The calcul box is unticked again after the transfer.
        Assert.False(settings.calcul.Checked)
    End Sub

End Class

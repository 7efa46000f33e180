' The video conversions of the main window, each started on one small clip as a user would, the
' output read back with ffprobe ("codec,profile,width,height,pix_fmt" of its first video stream).
Public Class VideoTests

    ''' <summary>
    ''' Each call uses a new folder with one clip, of the given size, named clip.mp4. The optional
    ''' beforeStart hook runs after the function is chosen and before the start click;
    ''' QtJpegAtTheChosenSize uses it to open the panel. After the checks on the main window, the
    ''' function returns the ffprobe line of the output named "clip" plus suffix.
    ''' </summary>
    Private Shared Function Convert(functionName As String, suffix As String, doneText As String, Optional size As String = "320x240", Optional beforeStart As Action(Of FFMPEG.Form1) = Nothing) As String
        Dim folder = Media.NewFolder()
        Dim form = Ui.MainForm()
        form.CheckBox2.Checked = False
        form.ListBox1.Items.Add(Media.Clip(folder, "clip.mp4", 1, size))
        form.ComboBox1.Text = functionName
        If beforeStart IsNot Nothing Then beforeStart(form)
        form.demarrer.PerformClick()
        Ui.WaitFor(Function() form.demarrer.Enabled)
        ' Each test ends its job with one done file, a full progress bar, the function's own done
        ' text and the temp folder removed.
        Assert.Equal("1", form.fencode.Text)
        Assert.Equal(100, form.ProgressBar1.Value)
        Assert.Equal(doneText, form.boxencode.Text)
        Assert.False(Directory.Exists(Path.Combine(folder, "temp")))
        ' With csv=p=0, ffprobe prints only the values, separated by commas, with no section name.
        Return Media.Run("ffprobe", "-v error -select_streams v:0 -show_entries stream=codec_name,profile,width,height,pix_fmt -of csv=p=0 """ & Path.Combine(folder, "clip" & suffix) & """")
    End Function

    <Fact>
    Public Sub DNxHD36ScalesTo1080()
        ' A 1280x72 source differs from 1920x1080 in both width and height, so the result shows a
        ' full rescale to 1080 without keeping the source shape.
        Assert.Equal("dnxhd,DNXHD,1920,1080,yuv422p", Convert("DNxHD 36", "_DNxHD_36.mov", "Encodage en DNxHD 36 terminé !", "1280x72"))
    End Sub

    <Fact>
    Public Sub DNxHD120ScalesSmallTo720()
        ' A 320x240 source comes out at 1280x720.
        Assert.Equal("dnxhd,DNXHD,1280,720,yuv422p", Convert("DNxHD 120", "_DNxHD_120.mov", "Encodage en DNxHD 120 terminé !"))
    End Sub

    <Fact>
    Public Sub DNxHD185XIsTenBit1080()
        ' This variant must give a 10-bit picture, yuv422p10le, at 1080.
        Assert.Equal("dnxhd,DNXHD,1920,1080,yuv422p10le", Convert("DNxHD 185 X", "_DNxHD_185_X.mov", "Encodage en DNxHD 185 X terminé !", "1280x72"))
    End Sub

    <Fact>
    Public Sub ProResProxy()
        ' ffprobe names the ProRes profile, so the three ProRes tests differ only in Proxy,
        ' Standard and HQ. All three share one done text and keep 320x240 in 10-bit 4:2:2.
        Assert.Equal("prores,Proxy,320,240,yuv422p10le", Convert("Apple ProRes Proxy", "_ProRes_Proxy.mov", "Encodage en Apple ProRes terminé !"))
    End Sub

    <Fact>
    Public Sub ProRes422()
        Assert.Equal("prores,Standard,320,240,yuv422p10le", Convert("Apple ProRes 422", "_ProRes_422.mov", "Encodage en Apple ProRes terminé !"))
    End Sub

    <Fact>
    Public Sub ProRes422HQ()
        Assert.Equal("prores,HQ,320,240,yuv422p10le", Convert("Apple ProRes 422 HQ", "_ProRes_422_HQ.mov", "Encodage en Apple ProRes terminé !"))
    End Sub

    <Fact>
    Public Sub QtAnimation()
        ' ffprobe reports no profile for qtrle, so the line reads "unknown".
        Assert.Equal("qtrle,unknown,320,240,rgb24", Convert("QT Animation", "_QT_Animation.mov", "Encodage en QT Animation terminé !"))
    End Sub

    <Fact>
    Public Sub H264VeryLowRate()
        ' All four H.264 functions write "_H.264.mp4" with the High profile. These tests check the
        ' format only, not the bitrate that the functions' names differ by.
        Assert.Equal("h264,High,320,240,yuv420p", Convert("H.264 (très bas débit)", "_H.264.mp4", "Encodage en H.264 terminé !"))
    End Sub

    <Fact>
    Public Sub H264LowRate()
        Assert.Equal("h264,High,320,240,yuv420p", Convert("H.264 (bas débit)", "_H.264.mp4", "Encodage en H.264 terminé !"))
    End Sub

    <Fact>
    Public Sub H264StandardRate()
        Assert.Equal("h264,High,320,240,yuv420p", Convert("H.264 (débit standard)", "_H.264.mp4", "Encodage en H.264 terminé !"))
    End Sub

    <Fact>
    Public Sub H264VeryHighRate()
        Assert.Equal("h264,High,320,240,yuv420p", Convert("H.264 (très haut débit)", "_H.264.mp4", "Encodage en H.264 terminé !"))
    End Sub

    <Fact>
    Public Sub DvPalIs720x576()
        ' The output is 720x576 whatever the 320x240 source.
        Assert.Equal("dvvideo,unknown,720,576,yuv420p", Convert("DV PAL", "_DV.mov", "Encodage en DV PAL terminé !"))
    End Sub

    ' The picture size is chosen in the settings panel first (its size group opens on the window's timer).
    <Fact>
    Public Sub QtJpegAtTheChosenSize()
        Try
            ' 320x180 is the size typed by ChooseSize. ffprobe reports full-range JPEG as
            ' yuvj420p.
            Assert.Equal("mjpeg,Baseline,320,180,yuvj420p", Convert("QT JPEG", "_QT_JPEG.mov", "Encodage en QT JPEG terminé !", beforeStart:=AddressOf ChooseSize))
        Finally
            ' The fields are cleared even when the assertion fails.
            FFMPEG.Form2.pixels = Nothing : FFMPEG.Form2.jpgpixels = Nothing ' shared: later tests start without a size
        End Try
    End Sub

    ''' <summary>
    ''' Unlike SettingsTests.Enter, this opens the panel without Reset, waits with WaitFor's default
    ''' of 120 s and checks only that bpixels is enabled.
    ''' </summary>
    Private Shared Sub ChooseSize(form As FFMPEG.Form1)
        Dim settings = My.MyProject.Forms.Form2
        form.settings.PerformClick()
        Ui.WaitFor(Function() settings.bpixels.Enabled)
        settings.vpixels.Text = "320x180"
        settings.bpixels.PerformClick()
    End Sub

End Class

Public Class StartTests

    <Fact>
    Public Sub MainWindowListsTheFunctions()
        Dim form = Ui.MainForm()
        Dim functions = form.ComboBox1.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToList()
        Assert.Contains("MP3", functions)
        Assert.Contains("H.264 (débit standard)", functions)
        Assert.Contains("Loudness & True Peak", functions)
    End Sub

    ' A copy of the program without its tools, started as a user would: it starts the tools
    ' installer (download.exe beside it, reaching the download site stand-in that run.sh starts);
    ' once the download button has installed them, the main window opens.
    <Fact>
    Public Sub MissingToolsAreInstalledBeforeTheMainWindowOpens()
        Dim folder = Media.NewFolder()
        For Each file In Directory.GetFiles(".")
            IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
        Dim program = Process.Start(New ProcessStartInfo("mono", "FFMPEG.exe") With {.UseShellExecute = False, .WorkingDirectory = folder})
        Try
            Ui.WaitFor(Function() ListTests.Windows("^D.*marrage Shutter Encoder$") <> "", 60)
            Threading.Thread.Sleep(1000)
            Media.Run("xdotool", "mousemove --window " & ListTests.Windows("^D.*marrage Shutter Encoder$") & " 150 70 click 1")
            Ui.WaitFor(Function() ListTests.Windows("GUI Version 9.2") <> "", 60)
        Finally
            program.Kill()
        End Try
        For Each tool In {"FFMPEG/ffmpeg.exe", "zip/7za.exe", "HandBrake/HandBrakeCLI.exe", "cdburner/StarBurnX15.dll", "youtubedl/youtube-dl.exe", "r128/r128gain-tools/sox.exe", "dvdauthor/dvd.xml"}
            Assert.True(IO.File.Exists(Path.Combine(folder, tool)), tool)
        Next
    End Sub

End Class

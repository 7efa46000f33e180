''' <summary>
''' Each test drives the main window as a user would. Encode puts the given files in the list, sets
''' the function by its combo text and clicks start. It then waits until the start button is enabled
''' again, which the test takes as the end of the job, and returns the form. The tests then check
''' the outputs written beside each source, the counter, progress and status texts, and what happens
''' to a folder named temp beside the sources.
''' </summary>
Public Class EncodeTests

    Private Shared Function Encode(functionName As String, ParamArray files As String()) As FFMPEG.Form1
        Dim form = Ui.MainForm()
        form.ListBox1.Items.AddRange(files)
        form.ComboBox1.Text = functionName
        form.demarrer.PerformClick()
        Ui.WaitFor(Function() form.demarrer.Enabled)
        Return form
    End Function

    <Fact>
    Public Sub Mp3ConvertsEachFileBesideItsSource()
        Dim folder = Media.NewFolder()
        Dim form = Encode("MP3", Media.Tone(folder, "one.wav"), Media.Tone(folder, "two.flac"))
        Assert.Equal("mp3", Media.Probe(Path.Combine(folder, "one.mp3"), "stream=codec_name", "a:0"))
        Assert.Equal("mp3", Media.Probe(Path.Combine(folder, "two.mp3"), "stream=codec_name", "a:0"))
        ' fencode counts the files done, so it reads "2" after the two sources.
        Assert.Equal("2", form.fencode.Text)
        Assert.Equal(100, form.ProgressBar1.Value)
        Assert.Equal("Conversion en MP3 terminée !", form.boxencode.Text)
        ' No temp folder is left beside the sources once the job has ended.
        Assert.False(Directory.Exists(Path.Combine(folder, "temp")))
    End Sub

    ' A folder of the user's named temp beside the sources is neither used nor deleted.
    <Fact>
    Public Sub TheUsersTempFolderIsKept()
        Dim folder = Media.NewFolder()
        Dim notes = Path.Combine(folder, "temp", "notes.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(notes))
        File.WriteAllText(notes, "notes")
        Encode("MP3", Media.Tone(folder, "one.wav"))
        Assert.Equal("mp3", Media.Probe(Path.Combine(folder, "one.mp3"), "stream=codec_name", "a:0"))
        Assert.Equal("notes", File.ReadAllText(notes))
        ' The user's temp is still the only subfolder, so the encode made no other folder beside
        ' the source.
        Assert.Equal({"temp"}, Directory.GetDirectories(folder).Select(Function(d) Path.GetFileName(d)))
    End Sub

End Class

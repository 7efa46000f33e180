' The main window's file list, destination and list menu, used as a user would: file and folder
' dialogs are answered with a path, drops and keys are raised on the controls, the keyboard
' shortcut and the command line go through X (xdotool) and a second start of the program.
Imports System.ComponentModel
Imports System.Reflection

Public Class ListTests

    Private Shared ReadOnly answers As New Queue(Of String)
    Private Shared WithEvents answerer As Timer
    Private Shared answered As Form

    <Fact>
    Public Sub FileListTakesBrowsedAndDroppedFilesDeletesPlaysAndClears()
        Dim folder = Media.NewFolder()
        Dim one = Media.Tone(folder, "one.wav")
        Dim dropped = Path.Combine(folder, "dropped")
        Dim deep = Path.Combine(dropped, "sub", "deep")
        Directory.CreateDirectory(deep)
        Dim two = Media.Tone(dropped, "two.wav"), three = Media.Tone(Path.GetDirectoryName(deep), "three.wav"), four = Media.Tone(deep, "four.wav")
        Dim form = Ui.MainForm()
        Answer(one)
        form.parcourir.PerformClick()
        Raise(form.ListBox1, "OnDragDrop", Drop(dropped))
        Assert.Equal({four, three, two, one}, Items(form))
        form.ListBox1.SelectedItem = two
        Raise(form.ListBox1, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Equal({four, three, one}, Items(form))
        form.ListBox1.SelectedItem = four
        Assert.Contains(four, Played(folder, Sub() Raise(form.ListBox1, "OnDoubleClick", EventArgs.Empty)))
        form.vider.PerformClick()
        Assert.Empty(form.ListBox1.Items)
        ' With the loudness target as the filter (Normalisation Audio), a dropped folder gives the
        ' files of its subfolders too.
        form.ListBox1.Items.Add(one)
        form.ComboBox1.Text = "Normalisation Audio"
        Ui.WaitFor(Function() form.filter.Text = " à :")
        Raise(form.ListBox1, "OnDragDrop", Drop(dropped))
        Assert.Equal({one, two, three, four}, Items(form))
    End Sub

    <Fact>
    Public Sub CtrlSSavesAPresetThatTheCommandLineRestores()
        Dim folder = Path.Combine(Media.NewFolder(), "with space")
        Dim sources = Path.Combine(folder, "sources")
        Directory.CreateDirectory(Path.Combine(sources, "sub"))
        Media.Tone(sources, "a.wav")
        Media.Tone(Path.Combine(sources, "sub"), "b.wav")
        Dim form = Ui.MainForm()
        form.ListBox1.Items.Add(Path.Combine(sources, "a.wav"))
        form.ComboBox1.Text = "MP3"
        form.ListBox1.Focus()
        Answer(Path.Combine(folder, "mp3 320"))
        Media.Run("xdotool", "key --window " & form.Handle.ToString() & " ctrl+s")
        Ui.WaitFor(Function() File.Exists(Path.Combine(folder, "mp3 320.enc")) AndAlso form.demarrer.Enabled)
        Assert.Equal("ffmpeg -vn -acodec mp3 -b:a 320k " & vbCrLf & vbCrLf & ".mp3", File.ReadAllText(Path.Combine(folder, "mp3 320.enc")))
        Assert.False(File.Exists(Path.Combine(sources, "a.mp3")))
        form.Close()
        ' A folder, two files and the preset on the command line: the folder's files, those of its
        ' subfolders, the files, and the preset's function and extension; Enter starts it.
        Dim plain = Media.NewFolder()
        Dim mp3s = {Path.Combine(sources, "a.mp3"), Path.Combine(sources, "sub", "b.mp3"), Path.ChangeExtension(Media.Tone(plain, "c.wav"), ".mp3"), Path.ChangeExtension(Media.Tone(plain, "d.wav"), ".mp3")}
        Start("""" & sources & """ " & Path.Combine(plain, "c.wav") & " " & Path.Combine(plain, "d.wav") & " """ & Path.Combine(folder, "mp3 320.enc") & """", "GUI Version 9.2", "Return", Function() mp3s.All(AddressOf File.Exists))
        Assert.All(mp3s, Sub(mp3) Assert.Equal("mp3", Media.Probe(mp3, "stream=codec_name", "a:0")))
        ' A montage project (Projet.enc) on the command line opens the montage window on it, in
        ' place of the main window.
        Dim project = Path.Combine(folder, "Montage")
        Directory.CreateDirectory(project)
        File.WriteAllText(Path.Combine(project, "Projet.enc"), "Source : " & Media.Clip(folder, "clip.mp4") & vbCrLf)
        Start("""" & Path.Combine(project, "Projet.enc") & """", "^Montage$", Nothing, Function() Windows("GUI Version 9.2") = "")
    End Sub

    <Fact>
    Public Sub DestinationIsChosenDroppedKeptAndOpened()
        Dim folder = Media.NewFolder(), chosen = Media.NewFolder(), dropped = Media.NewFolder()
        Dim form = Ui.MainForm()
        Answer(chosen)
        form.CheckBox3.Checked = True
        Assert.Equal(chosen, form.dest.Text)
        form.ListBox1.Items.Add(Media.Tone(folder, "one.wav"))
        form.ComboBox1.Text = "MP3"
        form.CheckBox2.Checked = False
        form.demarrer.PerformClick()
        Ui.WaitFor(Function() form.demarrer.Enabled)
        Assert.True(File.Exists(Path.Combine(chosen, "one.mp3")))
        Assert.Equal(chosen, form.dest.Text)
        Assert.True(form.CheckBox3.Checked)
        Raise(form.dest, "OnDragDrop", Drop(Path.Combine(folder, "one.wav")))
        Assert.Equal(folder, form.dest.Text)
        Raise(form.dest, "OnDragDrop", Drop(dropped))
        Assert.Equal(dropped, form.dest.Text)
        form.showfolder.PerformClick()
        Raise(form, "OnHelpButtonClicked", New CancelEventArgs())
        Dim opened = {dropped, "http://www.videotools.example/doc/Documentation%20Shutter%20Encoder.pdf"}
        ' Each is opened by its own opener process, so the two lines may come in either order.
        Ui.WaitFor(Function() File.ReadAllLines(Environment.GetEnvironmentVariable("DESKTOP_OPEN_LOG")).Reverse().Take(2).OrderBy(Function(l) l).SequenceEqual(opened.OrderBy(Function(l) l)), 10)
    End Sub

    <Fact>
    Public Sub PlaylistModePlaysThroughTheListNextAndPrevious()
        Dim folder = Media.NewFolder()
        Dim form = Ui.MainForm()
        form.ListBox1.Items.AddRange({Media.Tone(folder, "a.wav", 5), Media.Tone(folder, "b.wav", 5), Media.Tone(folder, "c.wav", 1)})
        form.Playlist.PerformClick()
        Assert.True(form.PSong.Visible)
        form.PSong.PerformClick()
        For Each track In {"a.wav", "next", "b.wav", "previous", "a.wav", "next", "b.wav", "next", "c.wav"}
            If track = "next" Then
                form.NSong.PerformClick()
            ElseIf track = "previous" Then
                form.PrSong.PerformClick()
            Else
                Ui.WaitFor(Function() form.Playing.Text = track AndAlso Players(folder).Count = 1, 20)
            End If
        Next
        Ui.WaitFor(Function() Not form.BackPlay.IsBusy, 20)
        Assert.Equal("Aucun titre en écoute", form.Playing.Text)
        form.Playlist.PerformClick()
        Assert.False(form.PSong.Visible)
    End Sub

    <Fact>
    Public Sub MediainfoShowsOneTabPerSelectedFile()
        Dim folder = Media.NewFolder()
        Dim form = Ui.MainForm()
        form.ListBox1.Items.AddRange({Media.Tone(folder, "a.wav"), Media.Clip(folder, "b.mp4"), Media.Tone(folder, "c.wav")})
        form.ListBox1.SetSelected(0, True)
        form.ListBox1.SetSelected(1, True)
        form.mediainfo.PerformClick()
        Dim info = My.MyProject.Forms.Form5
        Assert.Equal({"a.wav", "b.mp4"}, info.TabControl1.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
        Assert.Contains("Format                                   : MPEG-4", info.TabControl1.TabPages(1).Controls.OfType(Of TextBox)().Single().Text)
        Assert.Equal(2, info.ProgressBar1.Value)
        Assert.Equal(2, info.ProgressBar1.Maximum)
    End Sub

    <Fact>
    Public Sub ZipAndUnzipTheSelectedFilesShowingTheToolOutput()
        Dim folder = Media.NewFolder(), unpacked = Media.NewFolder()
        Dim form = Ui.MainForm()
        form.ListBox1.Items.AddRange({Media.Tone(folder, "one.wav"), Media.Tone(folder, "two.wav")})
        form.ListBox1.SetSelected(0, True)
        form.ListBox1.SetSelected(1, True)
        Raise(form.info, "OnOpening", New CancelEventArgs())
        Assert.False(form.UNZIP.Available)
        Answer(Path.Combine(folder, "both"))
        form.ZIP.PerformClick()
        Ui.WaitFor(Function() form.demarrer.Enabled)
        Assert.Equal("Compression ZIP terminée !", form.boxencode.Text)
        Assert.Equal("one.wav" & vbLf & "two.wav", Media.Run("unzip", "-Z1 """ & Path.Combine(folder, "both.zip") & """"))
        form.ListBox1.Items.Clear()
        form.ListBox1.Items.Add(Path.Combine(folder, "both.zip"))
        form.ListBox1.SetSelected(0, True)
        Raise(form.info, "OnOpening", New CancelEventArgs())
        Assert.True(form.UNZIP.Available)
        Answer(unpacked)
        form.UNZIP.PerformClick()
        Ui.WaitFor(Function() form.demarrer.Enabled)
        Assert.Equal("Décompression terminée !", form.boxencode.Text)
        Assert.Equal(File.ReadAllBytes(Path.Combine(folder, "two.wav")), File.ReadAllBytes(Path.Combine(unpacked, "both", "two.wav")))
        form.ffmpegshow.PerformClick()
        Assert.True(form.ffmpeg.Visible)
        Assert.False(form.ProgressBar1.Visible)
        Assert.Contains("2 files", form.ffmpeg.Text)
    End Sub

    Private Shared Function Items(form As FFMPEG.Form1) As String()
        Return form.ListBox1.Items.Cast(Of String)().ToArray()
    End Function

    Private Shared Function Drop(path As String) As DragEventArgs
        Return New DragEventArgs(New DataObject(DataFormats.FileDrop, {path}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    End Function

    ' Raises a control's event (a protected On... method) as the toolkit would.
    Private Shared Sub Raise(target As Object, method As String, args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    ' The next file or folder dialog the program opens is answered with this path and OK (one
    ' opened with no answer waiting is cancelled), until the test's main window is closed.
    Private Shared Sub Answer(path As String)
        If answerer Is Nothing OrElse CType(answerer.Tag, Form).IsDisposed Then
            answerer?.Dispose()
            answers.Clear()
            answerer = New Timer With {.Interval = 100, .Tag = Ui.MainForm()}
            answerer.Start()
        End If
        answers.Enqueue(path)
    End Sub

    Private Shared Sub answerer_Tick(sender As Object, e As EventArgs) Handles answerer.Tick
        If CType(answerer.Tag, Form).IsDisposed Then answerer.Stop() : Return
        Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
        If box Is Nothing OrElse box Is answered Then Return
        answered = box
        Dim dialog = Field(box, "owner")
        Dim answer = If(answers.Count > 0, answers.Dequeue(), Nothing)
        box.BeginInvoke(Sub()
                            If answer Is Nothing Then
                                box.DialogResult = DialogResult.Cancel
                            ElseIf TypeOf dialog Is FolderBrowserDialog Then
                                CType(dialog, FolderBrowserDialog).SelectedPath = answer
                                CType(Field(dialog, "okButton"), Button).PerformClick()
                            Else
                                CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = answer
                                CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                            End If
                        End Sub)
    End Sub

    Private Shared Function Field(owner As Object, name As String) As Object
        Dim type = owner.GetType()
        Do Until type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic) IsNot Nothing OrElse type.BaseType Is Nothing
            type = type.BaseType
        Loop
        Return type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(owner)
    End Function

    ' Runs what starts the player and closes the player (ffplay) once it has played a second on a
    ' file of the folder; returns its command line.
    Private Shared Function Played(folder As String, start As Action) As String
        Dim line As String = Nothing
        Dim closer = Threading.Tasks.Task.Run(Sub()
                                                  Dim clock = Stopwatch.StartNew()
                                                  Do While line Is Nothing AndAlso clock.Elapsed.TotalSeconds < 30
                                                      For Each pid In Players(folder)
                                                          Threading.Thread.Sleep(1000)
                                                          If Players(folder).Contains(pid) Then line = File.ReadAllText("/proc/" & pid & "/cmdline").Replace(ControlChars.NullChar, " ")
                                                          Process.GetProcessById(pid).Kill()
                                                      Next
                                                      Threading.Thread.Sleep(100)
                                                  Loop
                                              End Sub)
        start()
        closer.Wait()
        Return line
    End Function

    ' The players (ffplay) running on files of the folder.
    Private Shared Function Players(folder As String) As List(Of Integer)
        Dim found As New List(Of Integer)
        For Each entry In Directory.GetDirectories("/proc")
            Try
                Dim args = File.ReadAllText(entry & "/cmdline")
                If args.StartsWith("ffplay") AndAlso args.Contains(folder) Then found.Add(CInt(Path.GetFileName(entry)))
            Catch
            End Try
        Next
        Return found
    End Function

    ' Starts the program (mono FFMPEG.exe) with this command line, waits for its window of this
    ' title, presses the key (if any) there, waits until done, then ends it.
    Private Shared Sub Start(arguments As String, title As String, key As String, done As Func(Of Boolean))
        Dim program = Process.Start(New ProcessStartInfo("mono", "FFMPEG.exe " & arguments) With {.UseShellExecute = False})
        Try
            Ui.WaitFor(Function() Windows(title) <> "", 60)
            ' The window's timer puts the preset's extension in place on its first ticks.
            Dim shown = Stopwatch.StartNew()
            Ui.WaitFor(Function() shown.Elapsed.TotalSeconds > 3)
            If key IsNot Nothing Then Media.Run("xdotool", "key --window " & Windows(title) & " " & key)
            Ui.WaitFor(done, 120)
        Finally
            program.Kill()
        End Try
    End Sub

    ' The first visible window of this title, or "" when there is none. xdotool ends on an X error
    ' when a window goes while it reads it: it is asked again.
    Friend Shared Function Windows(title As String) As String
        Do
            Try
                Return Media.Run("xdotool", "search --onlyvisible --name """ & title & """").Split(ControlChars.Lf)(0)
            Catch ex As Exception When ex.Message.Contains("X Error")
            Catch
                Return ""
            End Try
        Loop
    End Function

End Class

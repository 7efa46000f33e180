' Cut without compression (in and out points in Form3), StoryBoard and Montage, each worked from
' the main window as a user would.
Public Class EditTests

    ' In point by stepping the player, out point by stepping its second player, the full screen view
    ' open meanwhile; the cut replaces the source (overwrite answered Yes).
    <Fact>
    Public Sub CutBetweenPointsChosenInThePlayer()
        Dim clip = Media.Clip(Media.NewFolder(), "clip.mp4", 3)
        Dim form = Ui.MainForm()
        Dim points = OpenPoints(form, clip)
        Try
            points.play.PerformClick()
            points.play.PerformClick()
            Ui.WaitFor(Function() points.suivante.Enabled AndAlso points.Full.Enabled)
            For n = 1 To 100 : points.précédente.PerformClick() : Next
            For n = 1 To 12 : points.suivante.PerformClick() : Next
            points.sortie.Checked = True
            Ui.WaitFor(Function() points.précédente2.Visible AndAlso Not points.suivante2.Enabled)
            For n = 1 To 100 : points.précédente2.PerformClick() : Next
            Ui.WaitFor(Function() points.suivante2.Enabled)
            For n = 1 To 50 : points.suivante2.PerformClick() : Next
            points.Full.PerformClick()
            Dim full = My.MyProject.Forms.Fullscreen
            Ui.WaitFor(Function() points.dframe.Text = "12" AndAlso points.ssec.Text = "02" AndAlso full.QTplayerClone2.URL = clip)
            points.Button1.PerformClick()
            Assert.Equal(" -ss 00:00:00.480", Shutter.Form3.start)
            Ui.Answers.Enqueue(DialogResult.Yes)
            form.demarrer.PerformClick()
            Ui.WaitFor(Function() form.demarrer.Enabled)
            Assert.Equal("Coupe terminée !", form.boxencode.Text)
            Assert.InRange(Val(Media.Probe(clip, "format=duration")), 1.5, 1.6)
            points.Close()
            Assert.False(full.Visible)
        Finally
            My.MyProject.Forms.Form2.inandout.Checked = False
        End Try
    End Sub

    ' An .mkv has no movie in the player: Yes converts it to a proxy and the window comes back
    ' playing it; closing the window removes the proxy.
    <Fact>
    Public Sub FileThePlayerCannotReadIsPlayedFromAProxy()
        Dim clip = Media.Clip(Media.NewFolder(), "clip.mkv", 1)
        Dim form = Ui.MainForm()
        Dim points = OpenPoints(form, clip)
        Try
            Ui.Answers.Enqueue(DialogResult.Yes)
            points.play.PerformClick()
            Assert.False(points.Visible)
            Ui.WaitFor(Function() points.Visible)
            Assert.Equal(FFMPEG.Form1.ProxyFile, points.QTplayer.URL)
            Assert.Equal("Pause", points.play.Text)
            Assert.Equal("h264", Media.Probe(FFMPEG.Form1.ProxyFile, "stream=codec_name", "v:0"))
            points.Close()
            Assert.False(Directory.Exists(Path.GetDirectoryName(FFMPEG.Form1.ProxyFile)))
        Finally
            My.MyProject.Forms.Form2.inandout.Checked = False
        End Try
    End Sub

    ' An in point typed in manual mode, then the in/out option unticked: a later conversion takes
    ' the whole file again.
    <Fact>
    Public Sub UntickedPointsNoLongerTrim()
        Dim folder = Media.NewFolder()
        Dim form = Ui.MainForm()
        Dim points = OpenPoints(form, Media.Clip(folder, "clip.mp4", 2))
        points.manuel.Checked = True
        points.dframe.Text = "12"
        points.Button1.PerformClick()
        My.MyProject.Forms.Form2.inandout.Checked = False
        form.ComboBox1.Text = "WAV"
        form.demarrer.PerformClick()
        Ui.WaitFor(Function() form.demarrer.Enabled)
        Assert.InRange(Val(Media.Probe(Path.Combine(folder, "clip.wav"), "format=duration")), 2, 2.1)
    End Sub

    ' An in point past 10 s, saved with Ctrl+S: the preset holds the cut's options, and the in
    ' point on its own line.
    <Fact>
    Public Sub CutPresetHoldsTheInPointOnItsOwnLine()
        Dim folder = Media.NewFolder()
        Dim form = Ui.MainForm()
        Dim points = OpenPoints(form, Media.Clip(folder, "clip.mp4", 12))
        Try
            points.manuel.Checked = True
            points.dsec.Text = "11"
            points.Button1.PerformClick()
            form.ListBox1.Focus()
            Answer(Path.Combine(folder, "cut"))
            Media.Run("xdotool", "key --window " & form.Handle.ToString() & " ctrl+s")
            Ui.WaitFor(Function() File.Exists(Path.Combine(folder, "cut.enc")) AndAlso form.demarrer.Enabled)
            Assert.Equal("ffmpeg -ss 00:00:10.000 -acodec copy -vcodec copy " & vbCrLf & " -ss 00:00:01.000" & vbCrLf & ".mp4", File.ReadAllText(Path.Combine(folder, "cut.enc")))
        Finally
            My.MyProject.Forms.Form2.inandout.Checked = False
        End Try
    End Sub

    ' Cut chosen as the function with no points yet: the settings' in/out option opens Form3 on
    ' the first file of the list.
    Private Shared Function OpenPoints(form As FFMPEG.Form1, clip As String) As Shutter.Form3
        form.CheckBox2.Checked = False
        form.ListBox1.Items.Add(clip)
        form.ComboBox1.Text = "Coupe sans compression"
        form.demarrer.PerformClick()
        Dim points = My.MyProject.Forms.Form3
        Ui.WaitFor(Function() points.Visible AndAlso points.TextBox1.Text = clip AndAlso form.Label2.Text = "1")
        Return points
    End Function

    ' The analysis runs at once with the default sensitivity (80), again at 40 (only the sharpest
    ' cut), then the shots are saved (edit list, script, thumbnails) in a folder named in the dialog.
    <Fact>
    Public Sub StoryBoardFindsTheShotsAndSavesThem()
        Dim folder = Media.NewFolder()
        Dim form = Ui.MainForm()
        form.CheckBox2.Checked = False
        form.ListBox1.Items.Add(Shots(folder))
        form.ComboBox1.Text = "StoryBoard"
        form.demarrer.PerformClick()
        Dim board = My.MyProject.Forms.StoryBoardForm
        Dim expected = {"00:00:00:01 2 sec", "00:00:02:00 3 sec", "00:00:05:00 2 sec", "00:00:07:00 3 sec"}
        Dim colours = {"RGB", "B", "RG", "R"}
        For analysis = 1 To 2 ' the second by "Nouvelle Analyse"
            If analysis = 2 Then board.Analyse.PerformClick()
            Ui.WaitFor(Function() board.save.Enabled AndAlso Shutter.StoryBoardForm.ended)
            Assert.Equal(expected, Rows(board))
            Assert.Equal(colours, board.ListView1.Items.Cast(Of ListViewItem)().Select(Function(r) Colour(board.ImageList1.Images(r.ImageKey))))
        Next
        Dim saved = Path.Combine(folder, "plans")
        Answer(saved)
        board.save.PerformClick()
        Assert.Contains("003  AY       AA/V  C        00:00:05:00 00:00:07:00 00:00:05:00 00:00:07:00", File.ReadAllText(Path.Combine(saved, "plans.edl")))
        Assert.Equal("Plan : 4  Timecode : 00:00:07:00  Durée : 3 sec", File.ReadAllLines(Path.Combine(saved, "script.txt")).Last())
        Assert.Equal(colours, Enumerable.Range(1, 4).Select(Function(n) Colour(Drawing.Image.FromFile(Path.Combine(saved, "Vignettes", n & ".bmp")))))
        Assert.Equal("Analyse terminée !", form.boxencode.Text)
        Dim settled = Stopwatch.StartNew()
        Ui.WaitFor(Function() settled.Elapsed.TotalSeconds > 1)
        Assert.DoesNotContain(Ui.Messages, Function(m) m.Contains("Veuillez recommencer"))
        ' Every shot selected and deleted: the last one stays, and holds the whole time.
        For Each row As ListViewItem In board.ListView1.Items : row.Selected = True : Next
        Raise(board.ListView1, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Equal({"00:00:07:00 10 sec"}, Rows(board))
        board.Close()
        Assert.False(Directory.Exists(Path.Combine(folder, "temp")))
    End Sub

    ' Eleven shots of a second, red and blue in turn, saved twice in one folder: the thumbnails
    ' keep the shots' order past the ninth, and the second save replaces those of the first.
    <Fact>
    Public Sub StoryBoardSavesElevenShotsInOrderTwice()
        Dim folder = Media.NewFolder()
        Dim shots = Path.Combine(folder, "eleven.mp4")
        Dim colours = Enumerable.Range(0, 11).Select(Function(n) If(n Mod 2 = 0, "R", "B")).ToArray()
        Media.Run("ffmpeg", "-v error" & String.Concat(colours.Select(Function(c) " -f lavfi -i color=" & If(c = "R", "red", "blue") & ":d=1:s=320x180:r=25")) & " -filter_complex concat=n=11:v=1:a=0 -pix_fmt yuv420p """ & shots & """")
        Dim form = Ui.MainForm()
        form.CheckBox2.Checked = False
        form.ListBox1.Items.Add(shots)
        form.ComboBox1.Text = "StoryBoard"
        form.demarrer.PerformClick()
        Dim board = My.MyProject.Forms.StoryBoardForm
        Ui.WaitFor(Function() board.save.Enabled AndAlso Shutter.StoryBoardForm.ended)
        Assert.Equal(11, board.ListView1.Items.Count)
        Dim saved = Path.Combine(folder, "plans")
        For save = 1 To 2
            Answer(saved)
            board.save.PerformClick()
        Next
        Assert.Equal(colours, Enumerable.Range(1, 11).Select(Function(n) Colour(Drawing.Image.FromFile(Path.Combine(saved, "Vignettes", n & ".bmp")))))
    End Sub

    Private Shared Function Rows(board As Shutter.StoryBoardForm) As String()
        Return board.ListView1.Items.Cast(Of ListViewItem)().Select(Function(r) r.SubItems(2).Text & " " & r.SubItems(3).Text).ToArray()
    End Function

    ' The channels (R, G, B) that are bright in the middle of a thumbnail.
    Private Shared Function Colour(picture As Drawing.Image) As String
        Dim p = New Drawing.Bitmap(picture).GetPixel(picture.Width \ 2, picture.Height \ 2)
        Return If(p.R > 128, "R", "") & If(p.G > 128, "G", "") & If(p.B > 128, "B", "")
    End Function

    ' Four plain shots at 0, 2, 5 and 7 seconds (white, blue, yellow, red), 640x360.
    Private Shared Function Shots(folder As String) As String
        Dim file = Path.Combine(folder, "shots.mp4")
        Media.Run("ffmpeg", "-v error -y -f lavfi -i color=white:d=2:s=640x360:r=25 -f lavfi -i color=blue:d=3:s=640x360:r=25 -f lavfi -i color=yellow:d=2:s=640x360:r=25 -f lavfi -i color=red:d=3:s=640x360:r=25 -filter_complex concat=n=4:v=1:a=0 -pix_fmt yuv420p """ & file & """")
        Return file
    End Function

    ' Montage in a chosen folder: thumbnails of the list, a sequence built by double clicks and
    ' trimmed with Delete, music added, played from the timeline position (the player closes at the
    ' end), the project saved, and the sequence exported without its sound.
    <Fact>
    Public Sub MontagePlaysSavesAndExportsASequence()
        Dim folder = Media.NewFolder()
        Dim form = Ui.MainForm()
        form.CheckBox2.Checked = False
        form.ListBox1.Items.AddRange({Media.Clip(folder, "a.mov", 1), Media.Clip(folder, "b.mov", 2), Media.Tone(folder, "music.wav", 3)})
        form.ComboBox1.Text = "Montage"
        Answer(folder)
        form.demarrer.PerformClick()
        Dim edit = My.MyProject.Forms.Montage
        Ui.WaitFor(Function() edit.liste.Visible)
        Dim work = folder & "\Montage"
        Assert.Equal({"a.jpg", "b.jpg"}, Directory.GetFiles(work & "\Thumbnails").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        For Each name In {"a.mov", "b.mov", "a.mov", "music.wav"}
            edit.Thumbnails.SelectedItems.Clear()
            edit.Thumbnails.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = name).Selected = True
            Raise(edit.Thumbnails, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Next
        edit.Timeline.Value = 2
        Raise(edit.Timeline, "OnScroll", EventArgs.Empty)
        Raise(edit.Sequence, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Equal({"a.mov", "b.mov"}, edit.Sequence.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        Assert.Equal({"music.wav"}, edit.Musiques.Items.Cast(Of String)())
        edit.Timeline.Value = 1
        Raise(edit.Timeline, "OnScroll", EventArgs.Empty)
        Threading.Tasks.Task.Run(Sub() ' a player left running would hold the window
                                                  Threading.Thread.Sleep(30000)
                                                  For Each p In Process.GetProcessesByName("ffplay")
                                                      If File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(folder) Then p.Kill()
                                                  Next
                                              End Sub)
        edit.Play.PerformClick()
        Assert.Equal("h264,2.000000" & vbLf & "pcm_s16le,3.000000", Media.Run("ffprobe", "-v error -show_entries stream=codec_name,duration -of csv=p=0 """ & work & "\Rendus\Video.mov" & """"))
        edit.Save.PerformClick()
        Assert.Equal({work & "\Thumbnails\a.mov", work & "\Thumbnails\b.mov", "Source : " & form.ListBox1.Items(0), "Source : " & form.ListBox1.Items(1), "Source : " & form.ListBox1.Items(2)}, File.ReadAllLines(work & "\Projet.enc"))
        edit.NoSound.Checked = True
        edit.Export.PerformClick()
        Assert.False(edit.Visible)
        Dim export = work & "\Export.mov"
        Assert.Equal({export}, form.ListBox1.Items.Cast(Of String)())
        Assert.Equal("qtrle", Media.Run("ffprobe", "-v error -show_entries stream=codec_name -of csv=p=0 """ & export & """"))
        Assert.InRange(Val(Media.Probe(export, "format=duration")), 3, 3.1)
        Assert.Contains(Ui.Messages, Function(m) m.Contains("Export non compressé terminé"))
    End Sub

    ' An unsaved montage exported with the music turned back on (no sound ticked, then unticked)
    ' and no music in the list, then its renders deleted at the close: the export is kept.
    <Fact>
    Public Sub MontageExportOutlivesTheDeletedRenders()
        Dim folder = Media.NewFolder()
        Dim form = Ui.MainForm()
        form.CheckBox2.Checked = False
        form.ListBox1.Items.Add(Media.Clip(folder, "a.mov", 1))
        form.ComboBox1.Text = "Montage"
        Answer(folder)
        form.demarrer.PerformClick()
        Dim edit = My.MyProject.Forms.Montage
        Ui.WaitFor(Function() edit.liste.Visible)
        edit.Thumbnails.Items(0).Selected = True
        Raise(edit.Thumbnails, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        edit.NoSound.Checked = True
        edit.NoSound.Checked = False
        For Each reply In {DialogResult.OK, DialogResult.OK, DialogResult.Yes} ' the command, the end, the deletion
            Ui.Answers.Enqueue(reply)
        Next
        edit.Export.PerformClick()
        Dim work = folder & "\Montage"
        Assert.Contains(Ui.Messages, Function(m) m.Contains("Voulez vous supprimer les fichiers de rendu"))
        Assert.False(Directory.Exists(work & "\Rendus"))
        Assert.Equal({work & "\Export.mov"}, form.ListBox1.Items.Cast(Of String)())
        Assert.True(File.Exists(work & "\Export.mov"))
    End Sub

    ' Cuts in the montage (a length typed in the points window): a clip cut twice, its first cut
    ' deleted, then cut again, keeps both later cuts; a cut music entry leaves the list as it was.
    <Fact>
    Public Sub MontageCutsKeepEveryRenderAndTheMusicList()
        Dim folder = Media.NewFolder()
        Dim clip = Path.Combine(folder, "a.mov") ' no B-frames, so a stream copy from 0 s keeps the picture
        Media.Run("ffmpeg", "-v error -f lavfi -i testsrc=duration=3:size=320x240:rate=25 -bf 0 -pix_fmt yuv420p """ & clip & """")
        Dim form = Ui.MainForm()
        form.CheckBox2.Checked = False
        form.ListBox1.Items.AddRange({clip, Media.Tone(folder, "m1.wav", 3), Media.Tone(folder, "m2.wav", 3)})
        form.ComboBox1.Text = "Montage"
        Answer(folder)
        form.demarrer.PerformClick()
        Dim edit = My.MyProject.Forms.Montage
        Ui.WaitFor(Function() edit.liste.Visible)
        Dim add = Sub(name As String)
                      edit.Thumbnails.SelectedItems.Clear()
                      edit.Thumbnails.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = name).Selected = True
                      Raise(edit.Thumbnails, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
                  End Sub
        For Each name In {"a.mov", "a.mov", "m1.wav"} : add(name) : Next
        Dim cut = Sub(entry As Integer)
                      trims.Enqueue("01")
                      edit.Sequence.SelectedItems.Clear()
                      edit.Sequence.Items(entry).Selected = True
                      Raise(edit.Sequence, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
                  End Sub
        cut(0)
        cut(1)
        edit.Sequence.SelectedItems.Clear()
        edit.Sequence.Items(0).Selected = True
        Raise(edit.Sequence, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        add("a.mov")
        cut(1)
        Assert.Equal({"a_coupe_2.mov", "a_coupe_3.mov"}, edit.Sequence.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        trims.Enqueue("02")
        edit.Musiques.SelectedIndex = 0
        Raise(edit.Musiques, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Assert.Equal({"m1_coupe_4.wav"}, edit.Musiques.Items.Cast(Of String)())
    End Sub

    ' Cancel at Montage's work-folder prompt: no montage window, the main window back for a job.
    <Fact>
    Public Sub MontageCancelledAtItsFolderLeavesTheMainWindow()
        Dim folder = Media.NewFolder()
        Dim form = Ui.MainForm()
        form.CheckBox2.Checked = False
        form.ListBox1.Items.Add(Media.Tone(folder, "a.wav"))
        form.ComboBox1.Text = "Montage"
        Answer(Nothing)
        form.demarrer.PerformClick()
        Ui.WaitFor(Function() answers.Count = 0)
        Dim settled = Stopwatch.StartNew()
        Ui.WaitFor(Function() settled.Elapsed.TotalSeconds > 2)
        Assert.True(form.Visible)
        Assert.False(Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Name = "Montage" AndAlso f.Visible))
        form.ComboBox1.Text = "MP3"
        form.demarrer.PerformClick()
        Ui.WaitFor(Function() File.Exists(Path.Combine(folder, "a.mp3")) AndAlso form.demarrer.Enabled)
    End Sub

    Private Shared Sub Raise(target As Object, method As String, args As EventArgs)
        target.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    ' The next file or folder dialog is answered with this path and its OK button, as a user would;
    ' the next points window is given a length of this many seconds in manual mode, then OK.
    Private Shared WithEvents answerer As Timer
    Private Shared ReadOnly answers As New Queue(Of String)
    Private Shared ReadOnly trims As New Queue(Of String)

    Private Shared Sub Answer(path As String)
        If answerer Is Nothing Then answerer = New Timer With {.Interval = 100} : answerer.Start()
        answers.Enqueue(path)
    End Sub

    Private Shared Sub answerer_Tick(sender As Object, e As EventArgs) Handles answerer.Tick
        Dim points = Application.OpenForms.OfType(Of Shutter.Form3)().FirstOrDefault(Function(f) f.Visible)
        If points IsNot Nothing AndAlso trims.Count > 0 Then
            points.manuel.Checked = True
            points.total3.Text = trims.Dequeue()
            points.Button1.PerformClick()
        End If
        Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
        If box Is Nothing OrElse answers.Count = 0 Then Return
        Dim dialog = Field(box, "owner")
        Dim answer = answers.Dequeue()
        If answer Is Nothing Then
            box.DialogResult = DialogResult.Cancel
        ElseIf TypeOf dialog Is FolderBrowserDialog Then
            CType(dialog, FolderBrowserDialog).SelectedPath = answer
            CType(Field(dialog, "okButton"), Button).PerformClick()
        Else
            CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = answer
            CType(Field(dialog, "openSaveButton"), Button).PerformClick()
        End If
    End Sub

    Private Shared Function Field(owner As Object, name As String) As Object
        Dim type = owner.GetType()
        Do Until type.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) IsNot Nothing
            type = type.BaseType
        Loop
        Return type.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(owner)
    End Function

End Class

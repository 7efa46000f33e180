' Builds an editing sequence from the files listed in Form1.ListBox1 and drives ffmpeg through
' Form1.objProcess and Form1.start. On load it either asks for a working folder and renders a
' small jpg for each video source on a background worker, or rebuilds its state from Projet.enc
' through UpdateSeq. Double-clicking a library item appends it to the Sequence view or the
' Musiques list. Double-clicking an entry there opens Form3 for trim points, renders a "_coupe_N"
' cut into Rendus and swaps the cut into the list. Play and Export write ffmpeg concat lists from
' those lists, then preview with ffplay or encode Export.mov. Seqfiles, listfile, Audiofiles, the
' Render counter and the shared workflow path carry state between the handlers.
Imports System.IO

Namespace Shutter
Public Class Montage

    ''' <summary>
    ''' When True, Montage_Load asks for a new working folder and generates thumbnails. When False,
    ''' it expects workflow to already hold a Projet.enc and rebuilds everything from that file.
    ''' </summary>
    Public Shared ask As Boolean = True
    ''' <summary>
    ''' Working folder that holds Thumbnails, Rendus, the temporary concat lists, Projet.enc and
    ''' Export.mov. Choosing D:\Work in the dialog gives D:\Work\Montage.
    ''' </summary>
    Public Shared workflow As String
    ''' <summary>
    ''' Full path of the file being trimmed, or of a source whose extension names the preview output
    ''' in Play_Click. Handlers set it and later ones read it, so its value depends on which handler
    ''' ran last.
    ''' </summary>
    Public Shared ToRead As String

    ''' <summary>
    ''' Ctrl+S clicks Save and Space clicks Play, whatever control has focus. Returning True
    ''' consumes the key, so the focused control never receives it. Every other message goes to the
    ''' base handler.
    ''' </summary>
    Protected Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean

        If m.Msg = 256 Then ' Keydown
            Dim keyPressed As Keys = m.WParam
            If keyPressed = Keys.S And My.Computer.Keyboard.CtrlKeyDown Then
                Save.PerformClick()
                Return True
            ElseIf keyPressed = Keys.Space Then
                Play.PerformClick()
                Return True
            End If
        End If

        Return MyBase.ProcessKeyPreview(m)
    End Function

    ''' <summary>
    ''' Runs however the form closes, including the Me.Close calls in Montage_Load and Export_Click.
    ''' </summary>
    Private Sub Montage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Without Projet.enc the user may delete the working folder, but for an export; with it,
        ' a save is offered instead. Form1.cancelled is set when the folder choice is dismissed,
        ' and then neither question is asked.
        If System.IO.File.Exists(workflow & "\Projet.enc") = False And Form1.cancelled = False Then
            Dim result As String = MessageBox.Show("Voulez vous supprimer les fichiers de rendu ?", "Montage", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = vbYes Then
                Try
                    If System.IO.File.Exists(workflow & "\Export.mov") Then
                        ' Export.mov exists only after Export_Click, which then closes this form.
                        ' In that case only the scratch folders are removed and the export is
                        ' kept. Delete errors are ignored by the empty Catch.
                        My.Computer.FileSystem.DeleteDirectory(workflow & "\Thumbnails", FileIO.DeleteDirectoryOption.DeleteAllContents)
                        My.Computer.FileSystem.DeleteDirectory(workflow & "\Rendus", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Else
                        My.Computer.FileSystem.DeleteDirectory(workflow, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If
                Catch

                End Try
            End If


        ElseIf Form1.cancelled = False Then
            Dim resultsave As String = MessageBox.Show("Voulez-vous enregistrer les modifications du projet ?", "Enregistrement du projet", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If resultsave = vbYes Then
                Save.PerformClick()
            End If
        End If

        ' On every path Form1's progress bar is reset, the controls disabled in Montage_Load are
        ' enabled again, and Form1, hidden by Montage_Shown, reappears.
        Form1.ProgressBar1.Value = Form1.ProgressBar1.Minimum
        Form1.ComboBox1.Enabled = True
        Form1.demarrer.Enabled = True
        Form1.Show()

    End Sub



    ''' <summary>
    ''' ffplay process used by Play_Click to preview the rendered sequence. It is configured once in
    ''' Montage_Load and started again on each preview.
    ''' </summary>
    Dim PlayFilm As New Process

    ''' <summary>
    ''' Non-audio sources, as full paths. Generate makes one thumbnail per entry, and ChangeSize
    ''' shows only the thumbnails that match one of them.
    ''' </summary>
    Dim listfile As New List(Of String)
    ''' <summary>
    ''' Ordered paths behind the Sequence items. Plain clips sit under Thumbnails with the source
    ''' file name, and cuts sit under Rendus. Swapping the extension for .jpg gives each one's
    ''' image.
    ''' </summary>
    Dim Seqfiles As New List(Of String)
    ''' <summary>
    ''' Audio entries shown in the clip library and in Musiques. Depending on the handler that
    ''' filled it, an entry is either a full path or a bare file name.
    ''' </summary>
    Dim Audiofiles As New List(Of String)

    ''' <summary>
    ''' Image list for the clip library. ChangeSize clears and refills it, so an item's image index
    ''' is only valid until the next resize.
    ''' </summary>
    Dim imageListLargeThumbs As New ImageList
    ''' <summary>
    ''' Form1's combo box and start button are disabled while this form is open. The cancel branch
    ''' below and FormClosing re-enable them.
    ''' </summary>
    Private Sub Montage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.icon
        PlayFilm.StartInfo.FileName = "FFMPEG" & "\" & "ffplay.exe"
        PlayFilm.StartInfo.UseShellExecute = False
        PlayFilm.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        PlayFilm.StartInfo.CreateNoWindow = True

        Form1.ComboBox1.Enabled = False
        Form1.demarrer.Enabled = False
        Chargement.Visible = True
        liste.Visible = False
        Dim filear1 As String

        Thumbnails.View = View.LargeIcon
        Me.Controls.Add(Thumbnails)

        Sequence.View = View.LargeIcon
        Me.Controls.Add(Sequence)



        ' Both branches end with the library filled. Thumbnails are generated here through
        ' Generate, or they are already on disk when a saved project is reopened.
        If ask = True Then
            Dim filedialog As New FolderBrowserDialog
            filedialog.RootFolder = Environment.SpecialFolder.Desktop
            filedialog.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            filedialog.Description = "Choisir un lieu de travail"
            If filedialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' CreateDirectory does not fail when the folder exists, so reusing a workspace
                ' keeps its earlier Thumbnails and Rendus content.
                workflow = filedialog.SelectedPath.ToString() & "\Montage"
                My.Computer.FileSystem.CreateDirectory(workflow)
                My.Computer.FileSystem.CreateDirectory(workflow & "\Thumbnails\")
                My.Computer.FileSystem.CreateDirectory(workflow & "\Rendus\")
            Else
                ' Setting cancelled makes FormClosing skip both questions. Exit Sub is needed
                ' because Close does not stop the rest of the Load handler from running.
                Form1.cancelled = True
                Form1.ComboBox1.Enabled = True
                Form1.demarrer.Enabled = True
                Me.Close()
                Exit Sub
            End If

            Dim i As Integer


            ' Any extension outside the seven audio ones counts as video. "Song.MP3" is lowercased
            ' to ".mp3" and goes to Audiofiles, while "clip.mkv" goes to listfile.
            For Each element As String In Form1.ListBox1.Items
                filear1 = Path.GetExtension(element).ToLower
                If filear1 <> ".aac" And filear1 <> ".aif" And filear1 <> ".aiff" And filear1 <> ".wav" And filear1 <> ".mp3" And filear1 <> ".wma" And filear1 <> ".flac" Then
                    listfile.Add(element)
                    i += 1
                Else
                    Audiofiles.Add(element)
                End If
            Next

            ' Generate adds one to Loading for each listfile entry, so with 3 videos and 2 audio
            ' files the bar ends full at 3.
            Loading.Maximum = i
            Generate.RunWorkerAsync()
        Else
            ' Reopening a project. UpdateSeq reads workflow\Projet.enc, and ChangeSize runs before
            ' it so the library has its size and images.
            Chargement.Visible = False
            liste.Visible = True
            ChangeSize()
            UpdateSeq()
        End If
    End Sub

    ''' <summary>
    ''' Form1 is hidden once this form is visible. FormClosing shows it again.
    ''' </summary>
    Private Sub Montage_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Form1.Hide()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, one ffmpeg call per video source, in the order of listfile.
    ''' </summary>
    Private Sub Generate_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles Generate.DoWork
        For Each element As String In listfile
            ' The jpg is named after the source's base name, so C:\v\clip.mp4 gives
            ' workflow\Thumbnails\clip.jpg. ChangeSize later pairs thumbnails with sources by that
            ' base name, so two sources with the same base name share one thumbnail.
            Dim ffmpeg As String = " -threads 8" & " -i " & Chr(34) & element & Chr(34) & " -q:v 1 -s 177x100 -r 1 -an -y " & Chr(34) & workflow & "\Thumbnails\" & Path.GetFileNameWithoutExtension(element) & ".jpg" & Chr(34)
            Form1.objProcess.StartInfo.Arguments = ffmpeg
            Form1.start()
            ' Loading belongs to the UI thread, so the increment is marshalled through Invoke
            ' rather than done from the worker.
            Loading.Invoke(New MethodInvoker(Sub() Loading.Value += 1))
        Next
    End Sub

    ''' <summary>
    ''' Runs back on the UI thread once every thumbnail call has returned. It swaps the loading
    ''' panel for the list and fills the library.
    ''' </summary>
    Private Sub Generate_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Generate.RunWorkerCompleted
        Chargement.Visible = False
        liste.Visible = True
        ChangeSize()
    End Sub
    ''' <summary>
    ''' Rebuilds the clip library at the size chosen on SetSize. Video thumbnails come first, in
    ''' Directory.GetFiles order, followed by the audio entries. The result is always 0, and the
    ''' shown callers ignore it.
    ''' </summary>
    Public Function ChangeSize()
        ' Any error, such as a missing Thumbnails folder, ends the rebuild quietly and leaves the
        ' items added so far.
        Try

            Dim a As Integer
            Thumbnails.Clear()
            imageListLargeThumbs.Images.Clear()
            ' The height keeps the 177x100 aspect. SetSize at 100 gives 200 by CInt(200 / 1.77) =
            ' 113 pixels.
            imageListLargeThumbs.ImageSize = New Size(SetSize.Value * 2, CInt(SetSize.Value * 2 / 1.77))
            Thumbnails.LargeImageList = imageListLargeThumbs

            Dim rootDir As String = workflow & "\Thumbnails\"

            Dim filearray() As String = Directory.GetFiles(rootDir)
            For Each element1 As String In filearray

                For Each element2 As String In listfile
                    ' Exit For below stops after the first source with the same base name, so each
                    ' thumbnail file yields at most one item.
                    If Path.GetFileNameWithoutExtension(element1) = Path.GetFileNameWithoutExtension(element2) Then
                        Thumbnails.Items.Add(New ListViewItem(New String() {Path.GetFileName(element2)}, a))
                        imageListLargeThumbs.Images.Add(Path.GetFileName(element1), LoadThumb(element1))
                        a += 1
                        Exit For
                    End If
                Next

            Next

            ' Audio items have no image. Their indexes continue past the last image added, so they
            ' show no picture.
            For Each element2 As String In Audiofiles
                Thumbnails.Items.Add(New ListViewItem(New String() {Path.GetFileName(element2)}, a))
                a += 1
            Next
        Catch

        End Try
        Return 0
    End Function


    ''' <summary>
    ''' The file is decoded into a new Bitmap and the original is disposed. Image.FromFile keeps its
    ''' file locked until disposal, and the copy lets the jpgs be deleted later while still on
    ''' screen.
    ''' </summary>
    Private Function LoadThumb(ByVal file As String) As Image
        Using img As Image = Image.FromFile(file)
            Return New Bitmap(img)
        End Using
    End Function

    ''' <summary>
    ''' Appends the chosen library clip to the end of the sequence, or an audio file to Musiques.
    ''' Play and Export are enabled, as there is now something to render.
    ''' </summary>
    Private Sub Thumbnails_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Thumbnails.MouseDoubleClick
        If Thumbnails.SelectedItems.Count > 0 Then

            Play.Enabled = True
            Export.Enabled = True
            Dim filear As String = Path.GetExtension(Thumbnails.SelectedItems(0).Text).ToLower
            If filear <> ".aac" And filear <> ".aif" And filear <> ".aiff" And filear <> ".wav" And filear <> ".mp3" And filear <> ".wma" And filear <> ".flac" Then
                ' The Sequence view and its image list are rebuilt from Seqfiles on every
                ' addition, so item indexes always equal positions in Seqfiles.
                Sequence.Clear()
                Dim imageListLargeSeq As New ImageList
                Dim a As Integer
                imageListLargeSeq.ImageSize = New Size(177, 100)

                ' The Thumbnails path with the source name is not a file itself. Swapping its
                ' extension for .jpg gives the thumbnail that Generate wrote.
                Seqfiles.Add(workflow & "\Thumbnails\" & Thumbnails.SelectedItems(0).Text)

                Dim item As String

                For Each item In Seqfiles

                    Sequence.Items.Add(New ListViewItem(New String() {Path.GetFileName(item)}, a))
                    ' Cuts keep their jpg in Rendus next to the rendered clip, rather than in
                    ' Thumbnails.
                    If item.Contains("_coupe_") Then
                        imageListLargeSeq.Images.Add(Path.GetFileName(item), LoadThumb(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(item) & ".jpg"))
                    Else : imageListLargeSeq.Images.Add(Path.GetFileName(item), LoadThumb(item.Replace(Path.GetExtension(item), ".jpg")))
                    End If


                    a += 1

                Next
                Sequence.LargeImageList = imageListLargeSeq
                ' The timeline covers item indexes 0 to count - 1. Three clips give a range of 0
                ' to 2.
                Timeline.Maximum = Sequence.Items.Count - 1
            Else
                ' Checking Audio also clears NoSound and shows Musiques through
                ' Audio_CheckedChanged.
                Audio.Checked = True
                Musiques.Items.Add(Path.GetFileName(Thumbnails.SelectedItems(0).Text))

            End If


        Else
            Timeline.Maximum = 0

        End If
    End Sub

    ''' <summary>
    ''' Moves the timeline slider to the clicked item, so Play starts from it.
    ''' </summary>
    Private Sub Sequence_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Sequence.MouseClick
        Timeline.Value = Sequence.SelectedItems.Item(0).Index
    End Sub


    ''' <summary>
    ''' Trims one sequence item. The form is hidden while Form3 and ffmpeg run, and it reappears
    ''' whether or not a cut was made.
    ''' </summary>
    Private Sub Sequence_MouseDoubleClick(sender As Object, e As System.EventArgs) Handles Sequence.MouseDoubleClick
        If Sequence.SelectedItems.Count > 0 Then
            Me.Hide()


            Dim cut As Boolean = False

            ' A cut is located among the files in Rendus. cut remembers it, so the older render is
            ' deleted once the new one replaces it.
            If Sequence.SelectedItems.Item(0).Text.Contains("_coupe_") Then
                Dim folderbefcut As New IO.DirectoryInfo(workflow & "\Rendus\")
                Dim listRésultatbefcut() As IO.FileInfo = folderbefcut.GetFiles()
                Dim monfichierbefcut As IO.FileInfo
                For Each monfichierbefcut In listRésultatbefcut
                    If Path.GetFileName(monfichierbefcut.Name) = Sequence.SelectedItems.Item(0).Text Then
                        ToRead = monfichierbefcut.FullName
                        cut = True
                    End If
                Next
            Else

                ' A plain clip maps back to its source in Form1.ListBox1 by file name. With no
                ' Exit For, the last match wins.
                For Each element As String In Form1.ListBox1.Items
                    If Path.GetFileName(element) = Sequence.SelectedItems.Item(0).Text Then
                        ToRead = element
                    End If
                Next
            End If

            ' Form3 collects the trim. reset and inoutfunction run afterwards, and Form1.inpoint
            ' and Form1.outpoint are read only after them.
            Form3.ShowDialog()
            Form3.reset.PerformClick()
            Form1.inoutfunction()

            ' A cut is rendered only if at least one of the eight Form3 values is set. Otherwise
            ' the sequence is left as it was.
            If Form3.start1 <> Nothing Or Form3.start2 <> Nothing Or Form3.start3 <> Nothing Or Form3.start4 <> Nothing Or Form3.length1 <> Nothing Or Form3.length2 <> Nothing Or Form3.length3 <> Nothing Or Form3.length4 <> Nothing Then

                ' Render is one counter shared by video and audio cuts, and it goes down when a
                ' cut is deleted; a number whose render is still on disk is skipped. Its value
                ' forms the output name: trimming clip.mp4 at Render 3 gives
                ' Rendus\clip_coupe_3.mp4 and clip_coupe_3.jpg. Trimming that cut again at Render 4
                ' gives clip_coupe_3_coupe_4.mp4.
                Do : Render += 1 : Loop While File.Exists(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & Path.GetExtension(ToRead))
                ' Stream copy keeps both codecs, and the cut keeps the source's extension. Only
                ' the trim arguments from Form1 and Form3 change what is kept.
                Dim bef As String = " -threads 8" & Form1.inpoint & " -i " & Chr(34) & ToRead & Chr(34) & Form3.start & Form1.outpoint & " -acodec copy -vcodec copy -y" & " " & Chr(34) & workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & Path.GetExtension(ToRead) & Chr(34)
                Form1.objProcess.StartInfo.Arguments = bef
                Form1.start()

                ' Reads the cut just written by the previous call, so the two calls must stay in
                ' this order. The jpg gets the same base name in Rendus, where the sequence later
                ' finds it by swapping the extension.
                Dim aft As String = " -threads 8" & " -i " & Chr(34) & workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & Path.GetExtension(ToRead) & Chr(34) & " -q:v 1 -s 177x100 -r 1 -an -y " & Chr(34) & workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & ".jpg" & Chr(34)
                Form1.objProcess.StartInfo.Arguments = aft
                Form1.start()
                Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum
                Me.Show()

                ' Re-trimming a cut replaces it. The older render and its jpg are removed, since
                ' the new cut takes its place in Seqfiles.
                If cut Then
                    Dim thumb As String = ToRead.Replace(Path.GetExtension(ToRead), ".jpg")
                    My.Computer.FileSystem.DeleteFile(thumb)
                    My.Computer.FileSystem.DeleteFile(ToRead)
                End If

                ' ajout becomes the new Seqfiles, with the clip just trimmed replaced by its
                ' render.
                Dim ajout As New List(Of String)
                Dim add As Boolean = True

                ' Only the first entry whose render exists is swapped. With Seqfiles [clip.mp4,
                ' other.mp4, clip.mp4] and Render 3, ajout becomes [Rendus\clip_coupe_3.mp4,
                ' other.mp4, clip.mp4], because the third entry finds clip_coupe_3 already in
                ' ajout.
                For Each element1 As String In Seqfiles

                    For Each element2 As String In ajout
                        If Path.GetFileNameWithoutExtension(element2) = Path.GetFileNameWithoutExtension(element1) & "_coupe_" & Render Then
                            add = False
                        End If
                    Next
                    If System.IO.File.Exists(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(element1) & "_coupe_" & Render & Path.GetExtension(ToRead)) = True And add = True Then
                        ajout.Add(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(element1) & "_coupe_" & Render & Path.GetExtension(ToRead))
                    Else
                        ajout.Add(element1)
                    End If
                    add = True
                Next
                Seqfiles.Clear()

                ' Cuts are re-rooted into Rendus by file name, and every other entry is kept as it
                ' was.
                For Each element As String In ajout
                    If Path.GetFileName(element).Contains("_coupe_") Then
                        Seqfiles.Add(workflow & "\Rendus\" & Path.GetFileName(element))
                    Else
                        Seqfiles.Add(element)
                    End If

                Next
                Dim a As Integer
                Sequence.Clear()
                Dim imageListLargeView As New ImageList


                imageListLargeView.ImageSize = New Size(177, 100)
                ' The thumbnail for each entry is found by swapping its extension for .jpg. Plain
                ' clips take theirs from Thumbnails and cuts from Rendus.
                For Each coupe As String In Seqfiles
                    Sequence.Items.Add(New ListViewItem(New String() {Path.GetFileName(coupe)}, a))
                    imageListLargeView.Images.Add(Path.GetFileName(coupe), LoadThumb(coupe.Replace(Path.GetExtension(coupe), ".jpg")))
                    a += 1
                Next

                Sequence.LargeImageList = imageListLargeView

            End If
            Me.Show()
        End If
    End Sub

    ''' <summary>
    ''' Starts at zero for each form instance. UpdateSeq raises it by one for each Rendus line read
    ''' from Projet.enc.
    ''' </summary>
    Dim Render As Integer
    ''' <summary>
    ''' Delete or Backspace removes every selected item, and the timeline and buttons are refreshed
    ''' after any key.
    ''' </summary>
    Private Sub Sequence_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Sequence.KeyDown
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
            ' Each pass removes the first selected item, so the loop ends when the selection is
            ' empty.
            While Sequence.SelectedItems.Count > 0

                ' Only items whose file exists in Rendus are cuts. Their render and jpg are
                ' deleted, while plain clips just leave the list.
                If System.IO.File.Exists(workflow & "\Rendus\" & Sequence.SelectedItems(0).Text) = True Then
                    Dim filerender As String = Sequence.SelectedItems(0).Text
                    Dim thumb As String = Sequence.SelectedItems(0).Text.Replace(Path.GetExtension(Sequence.SelectedItems(0).Text), ".jpg")
                    Try
                        My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & filerender)
                        My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & thumb)
                    Catch
                        ' One retry after a second covers a file that is still busy. A second
                        ' failure is not caught here.
                        Threading.Thread.Sleep(1000)
                        My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & filerender)
                        My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & thumb)
                    End Try
                    Render -= 1
                End If
                Sequence.Items.Remove(Sequence.SelectedItems.Item(0))
            End While

            ' Seqfiles is rebuilt from the remaining item texts, each prefixed with the Thumbnails
            ' folder.
            Seqfiles.Clear()

            For Each item As ListViewItem In Sequence.Items
                Seqfiles.Add(workflow & "\Thumbnails\" & item.Text)
            Next
        End If
        ' An empty sequence has nothing to play or export, so Play and Export are disabled and the
        ' timeline is reset to 0.
        If Sequence.Items.Count = 0 Then
            Timeline.Maximum = 0
            Play.Enabled = False
            Export.Enabled = False
        Else : Timeline.Maximum = Sequence.Items.Count - 1

        End If

    End Sub

    ''' <summary>
    ''' Previews the sequence from the timeline position onward. ffmpeg concatenates the clips into
    ''' Rendus\Video&lt;ext&gt; without re-encoding, then ffplay plays the result while this form is
    ''' hidden.
    ''' </summary>
    Private Sub Play_Click(sender As Object, e As EventArgs) Handles Play.Click

        Me.Hide()

        ' The list uses the concat format, one "file '<path>'" line per clip, in sequence order.
        Dim seqwriter As New StreamWriter(workflow & "\Sequence.txt")
        Dim item As ListViewItem
        For Each item In Sequence.Items

            ' Items before Timeline.Value are left out, so with the slider at 2 the preview starts
            ' at the third clip.
            If item.Index.ToString >= Timeline.Value Then
                ' For a cut, ToRead becomes the first video source whose file name occurs in the
                ' item text. Its extension names the output file below.
                If item.Text.Contains("_coupe_") Then
                    For Each element As String In Form1.ListBox1.Items
                        Dim filear As String = Path.GetExtension(element).ToLower
                        If item.Text.Contains(Path.GetFileName(element)) And filear <> ".aac" And filear <> ".aif" And filear <> ".aiff" And filear <> ".wav" And filear <> ".mp3" And filear <> ".wma" And filear <> ".flac" Then
                            ToRead = element
                            Exit For
                        End If
                    Next
                    seqwriter.Write("file " & Chr(39) & workflow & "\Rendus\" & Path.GetFileName(item.Text) & Chr(39) & vbCrLf)
                Else
                    For Each element As String In Form1.ListBox1.Items
                        If Path.GetFileName(element) = item.Text Then
                            seqwriter.Write("file " & Chr(39) & element & Chr(39) & vbCrLf)
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        ' Musiques entries are listed the same way in Audio.txt. Cuts are taken from Rendus and
        ' the rest are matched to Form1.ListBox1 by file name.
        If Audio.Checked = True And Musiques.Items.Count > 0 Then
            Dim audioseq As New StreamWriter(workflow & "\Audio.txt")
            For Each music As String In Musiques.Items
                If music.Contains("_coupe_") Then
                    audioseq.Write("file " & Chr(39) & workflow & "\Rendus\" & Path.GetFileName(music) & Chr(39) & vbCrLf)
                Else
                    For Each element As String In Form1.ListBox1.Items
                        If Path.GetFileName(element) = music Then
                            audioseq.Write("file " & Chr(39) & element & Chr(39) & vbCrLf)
                            Exit For
                        End If
                    Next

                End If
            Next
            audioseq.Close()
        End If
        seqwriter.Close()

        Dim noson As String

        ' NoSound adds -an, so the preview carries no audio.
        If NoSound.Checked = True Then
            noson = "-an "
        Else
            noson = Nothing
        End If

        Dim audio2 As String

        ' The audio list is first concatenated into Rendus\Audio.wav. audio2 then adds that file
        ' as a second input.
        If Audio.Checked = True And Musiques.Items.Count > 0 Then
            ' The first stream of the video list and the first stream of Audio.wav are mapped, so
            ' the music replaces the clips' own sound.
            audio2 = " -i " & Chr(34) & workflow & "\Rendus\Audio.wav" & Chr(34) & " -map 0:0 -map 1:0"
            Dim bef As String = " -threads 8" & " -f concat" & " -i " & Chr(34) & workflow & "\Audio.txt" & Chr(34) & " -acodec copy" & " -c copy" & " -y " & Chr(34) & workflow & "\Rendus\Audio.wav" & Chr(34)
            Form1.objProcess.StartInfo.Arguments = bef
            Form1.start()
        Else
            audio2 = Nothing
        End If
        Dim Playback As String = " -threads 8" & " -f" & " concat" & " -i " & Chr(34) & workflow & "\Sequence.txt" & Chr(34) & audio2 & " " & noson & " -acodec copy" & " -vcodec copy" & " " & Chr(34) & workflow & "\Rendus\" & "Video" & Path.GetExtension(ToRead) & Chr(34)
        Form1.objProcess.StartInfo.Arguments = Playback
        Form1.start()

        ' -autoexit closes ffplay at the end of the file. WaitForExit blocks this handler until
        ' the player closes.
        PlayFilm.StartInfo.Arguments = " -autoexit " & Chr(34) & workflow & "\Rendus\" & "Video" & Path.GetExtension(ToRead) & Chr(34)
        PlayFilm.Start()
        PlayFilm.WaitForExit()

        ' The lists and Audio.wav are only needed for one run, so they are deleted after the
        ' preview. Video<ext> stays in Rendus.
        My.Computer.FileSystem.DeleteFile(workflow & "\Sequence.txt")
        If Audio.Checked = True And Musiques.Items.Count > 0 Then
            My.Computer.FileSystem.DeleteFile(workflow & "\Audio.txt")
            My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\Audio.wav")
        End If
        Me.Show()
    End Sub

    Private Sub SetSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetSize.ValueChanged
        ChangeSize()
    End Sub

    ''' <summary>
    ''' Exports the whole sequence, without the timeline filter, to workflow\Export.mov. The lists
    ''' and audio step match Play_Click, but the video is re-encoded with the qtrle codec instead of
    ''' stream-copied.
    ''' </summary>
    Private Sub Export_Click(sender As Object, e As EventArgs) Handles Export.Click
        Me.Hide()

        Dim seqwriter As New StreamWriter(workflow & "\Sequence.txt")


        Dim item As ListViewItem
        ' Same list building as Play_Click. For cuts, ToRead is set the same way, although the
        ' output here is always .mov.
        For Each item In Sequence.Items
            If item.Text.Contains("_coupe_") Then
                For Each element As String In Form1.ListBox1.Items
                    Dim filear As String = Path.GetExtension(element).ToLower
                    If item.Text.Contains(Path.GetFileName(element)) And filear <> ".aac" And filear <> ".aif" And filear <> ".aiff" And filear <> ".wav" And filear <> ".mp3" And filear <> ".wma" And filear <> ".flac" Then
                        ToRead = element
                        Exit For
                    End If
                Next

                seqwriter.Write("file " & Chr(39) & workflow & "\Rendus\" & Path.GetFileName(item.Text) & Chr(39) & vbCrLf)
            Else
                For Each element As String In Form1.ListBox1.Items
                    If Path.GetFileName(element) = item.Text Then
                        seqwriter.Write("file " & Chr(39) & element & Chr(39) & vbCrLf)


                        Exit For
                    End If
                Next
            End If
        Next
        seqwriter.Close()

        If Audio.Checked = True And Musiques.Items.Count > 0 Then
            Dim audioseq As New StreamWriter(workflow & "\Audio.txt")
            For Each music As String In Musiques.Items
                If music.Contains("_coupe_") Then
                    audioseq.Write("file " & Chr(39) & workflow & "\Rendus\" & Path.GetFileName(music) & Chr(39) & vbCrLf)
                Else
                    For Each element As String In Form1.ListBox1.Items
                        If Path.GetFileName(element) = music Then
                            audioseq.Write("file " & Chr(39) & element & Chr(39) & vbCrLf)
                            Exit For
                        End If
                    Next

                End If
            Next
            audioseq.Close()
        End If

        seqwriter.Close()

        Dim noson As String

        If NoSound.Checked = True Then
            noson = "-an "
        Else
            noson = Nothing
        End If

        Dim audio2 As String

        ' Same audio handling as Play_Click. The merged Audio.wav is mapped over the video's own
        ' sound.
        If Audio.Checked = True And Musiques.Items.Count > 0 Then
            audio2 = " -i " & Chr(34) & workflow & "\Rendus\Audio.wav" & Chr(34) & " -map 0:0 -map 1:0"

            Dim bef As String = " -threads 8" & " -f concat" & " -i " & Chr(34) & workflow & "\Audio.txt" & Chr(34) & " -acodec copy" & " -c copy" & " -y " & Chr(34) & workflow & "\Rendus\Audio.wav" & Chr(34)
            Form1.objProcess.StartInfo.Arguments = bef
            Form1.start()
        Else
            audio2 = Nothing
        End If


        ' The yuv422p10 pixel format and -y are passed, so an existing Export.mov is overwritten.
        Dim exportargs As String = " -threads 8" & " -f concat" & " -i " & Chr(34) & workflow & "\Sequence.txt" & Chr(34) & audio2 & " " & noson & " -vcodec qtrle -pix_fmt yuv422p10 -y" & " " & Chr(34) & workflow & "\Export.mov" & Chr(34)
        Form1.objProcess.StartInfo.Arguments = exportargs
        ' Form1 is shown during the export with its second progress bar visible, and that bar is
        ' hidden again after Form1.start.
        Form1.Show()
        Form1.ProgressBar2.Show()
        MsgBox(Form1.objProcess.StartInfo.Arguments)
        Form1.start()
        Form1.boxencode.Text = "Export de la séquence en cours..."
        Form1.ProgressBar2.Hide()
        Form1.boxencode.Text = "Aucun fichier en cours d'encodage"

        My.Computer.FileSystem.DeleteFile(workflow & "\Sequence.txt")
        If Audio.Checked = True And Musiques.Items.Count > 0 Then
            My.Computer.FileSystem.DeleteFile(workflow & "\Audio.txt")

            My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\Audio.wav")
        End If

        Form1.ProgressBar1.Value = Form1.ProgressBar1.Minimum
        ' Form1's file list is replaced with the single export, so Form1 can go on to process it.
        Form1.ListBox1.Items.Clear()
        Form1.ListBox1.Items.Add(workflow & "\Export" & ".mov")
        MessageBox.Show("Veuillez choisir une fonction", "Export non compressé terminé", MessageBoxButtons.OK, MessageBoxIcon.Information)

        ' Closing runs FormClosing. Since Export.mov now exists, answering Yes there removes only
        ' Thumbnails and Rendus.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The item at the slider position is selected. Focusing the list first makes the selection
    ''' visible.
    ''' </summary>
    Private Sub Timeline_Scroll(sender As Object, e As EventArgs) Handles Timeline.Scroll
        Sequence.Focus()
        Sequence.Items.Item(Timeline.Value).Selected = True
    End Sub

    ''' <summary>
    ''' Writes Projet.enc, which UpdateSeq reads back. Sequence paths come first, one per line,
    ''' under Rendus for cuts or Thumbnails for plain clips, followed by one "Source : " line per
    ''' source.
    ''' </summary>
    Private Sub Save_CheckedChanged(sender As Object, e As EventArgs) Handles Save.Click
        Dim sav As New StreamWriter(workflow & "\Projet.enc")


        ' A plain item with no source of the same name in Form1.ListBox1 is not written.
        For Each element As ListViewItem In Sequence.Items
            If element.Text.Contains("_coupe_") Then
                sav.WriteLine(workflow & "\Rendus\" & Path.GetFileName(element.Text))
            Else
                For Each element2 In Form1.ListBox1.Items
                    If Path.GetFileName(element2) = element.Text Then
                        sav.WriteLine(workflow & "\Thumbnails\" & Path.GetFileName(element2))
                        Exit For
                    End If
                Next
            End If
        Next

        For Each element3 In Form1.ListBox1.Items
            Dim filear As String = Path.GetExtension(element3).ToLower
            If filear <> ".aac" And filear <> ".aif" And filear <> ".aiff" And filear <> ".wav" And filear <> ".mp3" And filear <> ".wma" And filear <> ".flac" Then
                sav.WriteLine("Source : " & element3)
            Else
                ' Without an initializer, x is not reset on each pass of the For Each. It counts
                ' the audio sources met so far and pairs the n-th audio source with the n-th entry
                ' of Musiques. An audio source with no matching entry in Musiques is written as
                ' it is.
                Dim x As Integer
                ' Sources a.wav then b.wav with Musiques [a_coupe_2.wav, b.wav] give "Source :
                ' <workflow>\Rendus\a_coupe_2.wav" and then "Source : <path of b.wav>".
                If x >= Musiques.Items.Count OrElse Musiques.Items.Item(x) = Path.GetFileName(element3) Then
                    sav.WriteLine("Source : " & element3)
                Else
                    sav.WriteLine("Source : " & (workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(Musiques.Items.Item(x)) & Path.GetExtension(element3)))
                End If

                x += 1

            End If
        Next

        sav.Close()
        ' Once Projet.enc exists, FormClosing offers to save instead of deleting the working
        ' files.
        MessageBox.Show("Projet sauvegardé dans : " & vbCrLf & workflow & "\Projet.enc", "Sauvegarde terminée", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Rebuilds the project from workflow\Projet.enc. Source lines refill listfile, Audiofiles and
    ''' Form1.ListBox1, and the remaining lines become Seqfiles in file order. The result is always
    ''' 0.
    ''' </summary>
    Public Function UpdateSeq()
        Form1.ComboBox1.Text = "Montage"

        Play.Enabled = True
        Export.Enabled = True
        Sequence.Clear()
        Dim imageListLargeView As New ImageList
        Dim i As Integer
        imageListLargeView.ImageSize = New Size(177, 100)
        ' Opening fails if Projet.enc is missing, so this is called only when the file is present.
        Dim read As New StreamReader(workflow & "\Projet.enc")

        Dim line As String
        ' ReadLine returns Nothing at the end of the file. On that last pass, the Try absorbs the
        ' error from line.Contains, and Loop Until ends the loop.
        Do
            line = read.ReadLine
            Try
                ' The "Source : " prefix is removed, and the same audio-extension test as
                ' Montage_Load decides between listfile and Audiofiles.
                If line.Contains("Source : ") Then
                    Dim filear As String = Path.GetExtension(line.Replace("Source : ", "")).ToLower
                    If filear <> ".aac" And filear <> ".aif" And filear <> ".aiff" And filear <> ".wav" And filear <> ".mp3" And filear <> ".wma" And filear <> ".flac" Then
                        listfile.Add(line.Replace("Source : ", ""))
                    Else
                        Audio.Checked = True
                        Audiofiles.Add(line.Replace("Source : ", ""))
                    End If
                    Form1.ListBox1.Items.Add(line.Replace("Source : ", ""))
                ElseIf line <> Nothing And line <> "" Then

                    ' Each cut in the saved sequence raises Render. Names already on disk are
                    ' skipped later anyway.
                    If line.Contains("Rendus") Then
                        Render += 1
                    End If

                    Seqfiles.Add(line)
                End If
            Catch

            End Try


        Loop Until line = Nothing
        read.Close()

        For Each element1 As String In Seqfiles

            For Each element2 As String In Form1.ListBox1.Items

                If Path.GetFileName(element1.Contains(Path.GetFileName(element2))) Then
                    ToRead = element2
                End If

            Next
            Sequence.Items.Add(New ListViewItem(New String() {Path.GetFileName(element1)}, i))
            imageListLargeView.Images.Add(Path.GetFileName(element1), LoadThumb(element1.Replace(Path.GetExtension(element1), ".jpg")))

            i += 1
        Next

        ' Audio sources are shown in Musiques by file name only.
        For Each element3 As String In Audiofiles

            For Each element4 As String In Form1.ListBox1.Items

                If Path.GetFileName(element3.Contains(Path.GetFileName(element4))) Then
                    ToRead = element4
                End If

            Next

            Musiques.Items.Add(Path.GetFileName(element3))
            i += 1
        Next

        ' The image list is attached after every image is added, and the timeline range matches
        ' the restored item count.
        Sequence.LargeImageList = imageListLargeView
        Timeline.Maximum = Sequence.Items.Count - 1
        ChangeSize()

        Return 0
    End Function

    ''' <summary>
    ''' Audio and NoSound are kept exclusive. Musiques is visible only while Audio is checked.
    ''' </summary>
    Private Sub Audio_CheckedChanged(sender As Object, e As EventArgs) Handles Audio.CheckedChanged
        If Audio.Checked = True Then
            NoSound.Checked = False
            Musiques.Visible = True
        Else
            Musiques.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Unchecking NoSound re-checks Audio, so turning sound back on brings back the music list.
    ''' </summary>
    Private Sub NoSound_CheckedChanged(sender As Object, e As EventArgs) Handles NoSound.CheckedChanged
        If NoSound.Checked = True Then
            Audio.Checked = False
        Else
            Audio.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Only file drops are accepted by Musiques, and any other data is refused.
    ''' </summary>
    Private Sub Musiques_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Musiques.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Adds dropped files until Musiques holds 9. A file counts only if it has an extension. Its
    ''' full path goes to Form1.ListBox1 and its name to Musiques and Audiofiles.
    ''' </summary>
    Private Sub Musiques_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Musiques.DragDrop
        Dim i As Integer

        Dim filelist() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        For i = 0 To filelist.Length - 1

            Dim filear As String = Path.GetExtension(filelist(i))

            ' The limit is checked per file. With 8 entries and 3 files dropped, the first file is
            ' added and the warning is shown twice.
            If Musiques.Items.Count < 9 Then
                If filear <> Nothing Then
                    Form1.ListBox1.Items.Add(filelist(i))
                    Musiques.Items.Add(Path.GetFileName(filelist(i)))
                    Audiofiles.Add(Path.GetFileName(filelist(i)))
                End If
            Else
                MessageBox.Show("Vous avez atteint le nombre maximal de fichiers audio !", "Impossible d'ajouter le(s) fichier(s)", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Removes the first selected music entry. If a file of that name exists in Rendus, it is a
    ''' cut, so the file is deleted and Render lowered by one.
    ''' </summary>
    Private Sub Musiques_KeyDown(sender As Object, e As KeyEventArgs) Handles Musiques.KeyDown
        If e.KeyCode = Keys.Delete And Musiques.SelectedItems.Count > 0 Or e.KeyCode = Keys.Back And Musiques.SelectedItems.Count > 0 Then

            If System.IO.File.Exists(workflow & "\Rendus\" & Musiques.SelectedItems(0)) = True Then
                Try
                    My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & Musiques.SelectedItems(0))
                Catch
                    ' As in Sequence_KeyDown, a busy file gets one retry after a second.
                    Threading.Thread.Sleep(1000)
                    My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & Musiques.SelectedItems(0))
                End Try
                Render -= 1
            End If

            ' Audiofiles is rebuilt from Musiques, so it holds bare file names afterwards.
            Musiques.Items.Remove(Musiques.SelectedItems.Item(0))
            Audiofiles.Clear()
            For Each item As String In Musiques.Items

                Audiofiles.Add(item)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Audio version of Sequence_MouseDoubleClick. Form3 sets the trim, a "_coupe_N" copy of the
    ''' audio is rendered into Rendus, and it replaces the entry in Musiques.
    ''' </summary>
    Private Sub Musiques_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Musiques.MouseDoubleClick
        If Musiques.SelectedItems.Count > 0 Then
            Me.Hide()

            Dim cutaudio As Boolean = False

            ' A cut is found among the files in Rendus by name, and cutaudio marks it for deletion
            ' after the new render.
            If Musiques.SelectedItems.Item(0).ToString.Contains("_coupe_") Then
                Dim folderbefcut As New IO.DirectoryInfo(workflow & "\Rendus\")
                Dim listRésultatbefcut() As IO.FileInfo = folderbefcut.GetFiles()
                Dim monfichierbefcut As IO.FileInfo
                For Each monfichierbefcut In listRésultatbefcut
                    If Path.GetFileName(monfichierbefcut.Name) = Musiques.SelectedItems.Item(0) Then
                        ToRead = monfichierbefcut.FullName
                        cutaudio = True
                    End If
                Next

            Else
                For Each element As String In Form1.ListBox1.Items
                    If Path.GetFileName(element) = Musiques.SelectedItems.Item(0) Then
                        ToRead = element
                    End If
                Next

            End If

            Form3.ShowDialog()

            Form3.reset.PerformClick()
            Form1.inoutfunction()


            If Form3.start1 <> Nothing Or Form3.start2 <> Nothing Or Form3.start3 <> Nothing Or Form3.start4 <> Nothing Or Form3.length1 <> Nothing Or Form3.length2 <> Nothing Or Form3.length3 <> Nothing Or Form3.length4 <> Nothing Then

                ' Same numbering as video cuts. Render is shared, so audio and video cuts never
                ' reuse a number.
                Do : Render += 1 : Loop While File.Exists(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & Path.GetExtension(ToRead))

                ' -vn drops any video stream and the audio is copied. No jpg is made for audio
                ' cuts.
                Dim bef As String = " -threads 8" & Form1.inpoint & " -i " & Chr(34) & ToRead & Chr(34) & Form3.start & Form1.outpoint & " -acodec copy -vn -y" & " " & Chr(34) & workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & Path.GetExtension(ToRead) & Chr(34)
                Form1.objProcess.StartInfo.Arguments = bef

                Form1.start()
                Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum

                Me.Show()

                If cutaudio Then

                    My.Computer.FileSystem.DeleteFile(ToRead)

                End If

                Dim ajout As New List(Of String)
                Dim add As Boolean = True

                ' Same replacement as the sequence. Only the first Musiques entry whose cut exists
                ' and is not yet in ajout is swapped for the render.
                For Each element1 As String In Musiques.Items

                    For Each element2 As String In ajout

                        If Path.GetFileNameWithoutExtension(element2) = Path.GetFileNameWithoutExtension(element1 & "_coupe_" & Render) Then
                            add = False
                        End If
                    Next

                    If System.IO.File.Exists(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(element1) & "_coupe_" & Render & Path.GetExtension(ToRead)) = True And add = True Then
                        ajout.Add((workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(element1) & "_coupe_" & Render & Path.GetExtension(ToRead)))
                    Else
                        ajout.Add(element1)
                    End If
                    add = True
                Next

                ' Cuts go into Audiofiles as full Rendus paths and other entries as they stood in
                ' Musiques, and Musiques is then refilled with bare file names.
                Audiofiles.Clear()

                For Each element As String In ajout
                    If Path.GetFileName(element).Contains("_coupe_") Then
                        Audiofiles.Add(workflow & "\Rendus\" & Path.GetFileName(element))
                    Else
                        Audiofiles.Add(element)
                    End If
                Next

                Dim u As Integer
                Musiques.Items.Clear()

                For Each coupeaudio As String In Audiofiles
                    Musiques.Items.Add(Path.GetFileName(coupeaudio))
                    u += 1
                Next

            End If
            Me.Show()
        End If
    End Sub
End Class
End Namespace

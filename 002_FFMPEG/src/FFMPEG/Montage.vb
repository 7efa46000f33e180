' Runs a video montage window. It splits the files listed in Form1 into video clips and audio
' tracks, makes clip thumbnails with ffmpeg in a work folder, and lets the user build a sequence,
' trim clips or music through Form3, preview the result with ffplay and export it. The shared
' field workflow names that folder, which holds Thumbnails, Rendus (cuts named base_coupe_n), the
' Sequence.txt and Audio.txt concat lists, and the Projet.enc save file. With ask True, Load
' creates a new folder and generates thumbnails in the background; otherwise UpdateSeq rebuilds
' everything from Projet.enc. Seqfiles, Audiofiles and Render must stay in step with the Sequence
' and Musiques lists, because the handlers redraw those views from them.
Imports System.IO
Namespace FFMPEG
Public Class Montage

    ''' <summary>
    ''' The Montage folder under the place the user picks; every path the form builds starts from
    ''' it. It is Shared, so it keeps its value between instances of the form.
    ''' </summary>
    Public Shared workflow As String
    ''' <summary>
    ''' ffplay process, configured once in Load and started by Play_Click to show the joined
    ''' preview.
    ''' </summary>
    Dim PlayFilm As New Process
    ''' <summary>
    ''' Full paths of the non-audio sources; ChangeSize matches thumbnail files against these by
    ''' name without extension.
    ''' </summary>
    Dim listfile As New List(Of String)
    ''' <summary>
    ''' Paths of the clips in the Sequence list, in order: either workflow\Thumbnails\&lt;source
    ''' file name&gt; or workflow\Rendus\&lt;cut name&gt;. The Sequence view is redrawn from this
    ''' list.
    ''' </summary>
    Dim Seqfiles As New List(Of String)
    ''' <summary>
    ''' Audio sources: full paths when filled from the source list in Load or UpdateSeq, bare file
    ''' names when filled from Musiques.
    ''' </summary>
    Dim Audiofiles As New List(Of String)
    Dim imageListLargeThumbs As New ImageList
    ''' <summary>
    ''' True makes Load start a new project in a chosen folder; False makes it reload Projet.enc
    ''' from the current workflow.
    ''' </summary>
    Public Shared ask As Boolean = True
    ''' <summary>
    ''' Path of the file being trimmed, or the source last matched; Play_Click takes the preview
    ''' file's extension from it.
    ''' </summary>
    Public Shared ToRead As String
    ''' <summary>
    ''' Counter for _coupe_ numbers. It is raised before each cut until the name is free, lowered
    ''' when a render is deleted, and counted up from the Rendus lines when a project is loaded.
    ''' </summary>
    Dim Render As Integer
    ''' <summary>
    ''' Sees key-down messages (WM_KEYDOWN, &amp;H100) before the focused control does. Ctrl+S
    ''' clicks Save and Space clicks Play, and returning True keeps the control from also getting
    ''' the key; anything else goes to the base class.
    ''' </summary>
    Protected Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean
        If m.Msg = &H100 Then
            Dim key As Keys = CType(m.WParam, Keys)
            If key = Keys.S And My.Computer.Keyboard.CtrlKeyDown = True Then
                Save.PerformClick()
                Return True
            End If
            If key = Keys.Space Then
                Play.PerformClick()
                Return True
            End If
        End If
        Return MyBase.ProcessKeyPreview(m)
    End Function
    ''' <summary>
    ''' With no Projet.enc, nothing has been saved, so the form offers to delete the renders; with
    ''' one, it offers to save. Form1.cancelled, set when folder picking is cancelled in Load, skips
    ''' both prompts. In every case Form1's controls are re-enabled and Form1 is shown again.
    ''' </summary>
    Private Sub Montage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not File.Exists(workflow & "\Projet.enc") And Form1.cancelled = False Then
            Dim suppression As String = MessageBox.Show("Voulez vous supprimer les fichiers de rendu ?", "Montage", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If suppression = vbYes Then
                Try
                    ' Deletes the thumbnails and renders, and the whole work folder unless it holds
                    ' the export that Form1's list now points to. Any error is ignored so closing
                    ' the form is never blocked.
                    If File.Exists(workflow & "\Export.mov") Then
                        My.Computer.FileSystem.DeleteDirectory(workflow & "\Thumbnails", Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        My.Computer.FileSystem.DeleteDirectory(workflow & "\Rendus", Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Else
                        My.Computer.FileSystem.DeleteDirectory(workflow, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If
                Catch
                End Try
            End If
        ElseIf Form1.cancelled = False Then
            Dim Sauvegarde As String = MessageBox.Show("Voulez-vous enregistrer les modifications du projet ?", "Enregistrement du projet", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If Sauvegarde = vbYes Then
                Save.PerformClick()
            End If
        End If
        Form1.ProgressBar1.Value = Form1.ProgressBar1.Minimum
        Form1.ComboBox1.Enabled = True
        Form1.demarrer.Enabled = True
        Form1.Show()
    End Sub
    ''' <summary>
    ''' The ffplay process gets no console window and no shell. The Thumbnails and Sequence list
    ''' views are shown in large-icon mode before either project branch runs.
    ''' </summary>
    Private Sub Montage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = My.Resources.icon
        PlayFilm.StartInfo.FileName = "FFMPEG\ffplay.exe"
        PlayFilm.StartInfo.UseShellExecute = False
        PlayFilm.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        PlayFilm.StartInfo.CreateNoWindow = True
        ' Form1's ComboBox1 and demarrer stay locked while the montage is open; FormClosing and
        ' the cancel branch below unlock them.
        Form1.ComboBox1.Enabled = False
        Form1.demarrer.Enabled = False
        Chargement.Visible = True
        liste.Visible = False
        Thumbnails.View = View.LargeIcon
        Me.Controls.Add(Thumbnails)
        Sequence.View = View.LargeIcon
        Me.Controls.Add(Sequence)
        If ask = True Then
            Dim folderBrowserDialog1 As New FolderBrowserDialog
            folderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
            folderBrowserDialog1.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            folderBrowserDialog1.Description = "Choisir un lieu de travail"
            If folderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Picking D:\Work gives workflow = D:\Work\Montage, with Thumbnails and Rendus
                ' inside it. CreateDirectory does nothing for folders that already exist.
                workflow = folderBrowserDialog1.SelectedPath.ToString & "\Montage"
                My.Computer.FileSystem.CreateDirectory(workflow)
                My.Computer.FileSystem.CreateDirectory(workflow & "\Thumbnails\")
                My.Computer.FileSystem.CreateDirectory(workflow & "\Rendus\")
            Else
                ' Marks the cancel so FormClosing skips its prompts; Exit Sub stops the rest of
                ' Load from running on an empty workflow.
                Form1.cancelled = True
                Form1.ComboBox1.Enabled = True
                Form1.demarrer.Enabled = True
                Me.Close()
                Exit Sub
            End If
            ' i counts only the video files, so the progress bar's maximum equals the number of
            ' thumbnail jobs Generate will run.
            Dim i As Integer
            For Each Fichier As String In Form1.ListBox1.Items
                Dim extension = Path.GetExtension(Fichier).ToLower
                ' Any file whose extension is not one of these seven audio types counts as video.
                ' The same test is repeated in several handlers, so a change to the list must be
                ' made in each of them.
                If extension <> ".aac" And extension <> ".aif" And extension <> ".aiff" And extension <> ".wav" And extension <> ".mp3" And extension <> ".wma" And extension <> ".flac" Then
                    listfile.Add(Fichier)
                    i += 1
                Else
                    Audiofiles.Add(Fichier)
                End If
            Next
            Loading.Maximum = i
            ' Thumbnails are made on the worker's thread; the list view is filled only in
            ' RunWorkerCompleted, back on the UI thread.
            Generate.RunWorkerAsync()
        Else
            ' Reloading a saved project: no thumbnails are generated; UpdateSeq reads Projet.enc
            ' and fills the lists.
            Chargement.Visible = False
            liste.Visible = True
            ChangeSize()
            UpdateSeq()
        End If
    End Sub
    ''' <summary>
    ''' A copy of the picture, so that its file is not held open and can be deleted.
    ''' </summary>
    Private Function LoadThumb(ByVal file As String) As Image
        Using img As Image = Image.FromFile(file)
            Return New Bitmap(img)
        End Using
    End Function

    ''' <summary>
    ''' Hides Form1 once this form is on screen. BeginInvoke defers the call until the Shown event
    ''' has returned. When Load closed the form, Visible is False and Form1 stays visible.
    ''' </summary>
    Private Sub Montage_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Visible Then BeginInvoke(New MethodInvoker(AddressOf Form1.Hide))
    End Sub

    ''' <summary>
    ''' One ffmpeg call per video: -s 177x100 scales, -r 1 sets one frame per second, -an drops
    ''' audio and -y overwrites. The output is Thumbnails\&lt;base&gt;.jpg, so two sources with the
    ''' same base name share one file.
    ''' </summary>
    Private Sub Generate_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Generate.DoWork
        For Each files In listfile
            Dim args As String
            args = " -threads 8 -i " & Chr(34) & files & Chr(34) & " -q:v 1 -s 177x100 -r 1 -an -y " & Chr(34) & workflow & "\Thumbnails\" & Path.GetFileNameWithoutExtension(files) & ".jpg" & Chr(34)
            Form1.objProcess.StartInfo.Arguments = args
            Form1.start()
            ' The progress bar belongs to the UI thread, so the worker increments it through
            ' Invoke.
            Loading.Invoke(New MethodInvoker(Sub() Loading.Value += 1))
        Next
    End Sub
    Private Sub Generate_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Generate.RunWorkerCompleted
        Chargement.Visible = False
        liste.Visible = True
        ChangeSize()
    End Sub

    ''' <summary>
    ''' Rebuilds the Thumbnails view at the slider size: width SetSize*2 and height width/1.77. For
    ''' example, SetSize 50 gives 100 by 56 (56.497 rounded). Each video item is added together with
    ''' its image, so item index i equals the image's position in the list. Audio items get indexes
    ''' past the last image and so show no picture. The Catch swallows errors, such as a missing
    ''' folder, leaving whatever was added so far. Callers ignore the returned 0.
    ''' </summary>
    Function ChangeSize()
        Dim i As Integer
        Try
            Thumbnails.Clear()
            imageListLargeThumbs.Images.Clear()
            imageListLargeThumbs.ImageSize = New Size(SetSize.Value * 2, SetSize.Value * 2 / 1.77)
            Thumbnails.LargeImageList = imageListLargeThumbs
            Dim files() As String = Directory.GetFiles(workflow & "\Thumbnails\")
            ' Items follow the order Directory.GetFiles returns. Each thumbnail is paired with the
            ' first source in listfile that has the same base name.
            For Each file In files
                For Each Folder In listfile
                    If Path.GetFileNameWithoutExtension(file) = Path.GetFileNameWithoutExtension(Folder) Then
                        Thumbnails.Items.Add(New ListViewItem(New String() {Path.GetFileName(Folder)}, i))
                        imageListLargeThumbs.Images.Add(Path.GetFileName(file), LoadThumb(file))
                        i += 1
                        Exit For
                    End If
                Next
            Next
            For Each audio As String In Audiofiles
                Thumbnails.Items.Add(New ListViewItem(New String() {Path.GetFileName(audio)}, i))
                i += 1
            Next
        Catch
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Double-clicking a video appends it to the sequence; double-clicking audio adds it to
    ''' Musiques. A video is stored as workflow\Thumbnails\&lt;source file name&gt;, e.g.
    ''' Thumbnails\clip.mp4. No such file needs to exist: only the .jpg with the same base name is
    ''' loaded.
    ''' </summary>
    Private Sub Thumbnails_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Thumbnails.MouseDoubleClick
        If Thumbnails.SelectedItems.Count > 0 Then
            Play.Enabled = True
            Export.Enabled = True
            Dim extension = Path.GetExtension(Thumbnails.SelectedItems(0).Text).ToLower
            If extension <> ".aac" And extension <> ".aif" And extension <> ".aiff" And extension <> ".wav" And extension <> ".mp3" And extension <> ".wma" And extension <> ".flac" Then
                Sequence.Clear()
                Dim imageListLargeThumbs2 As New ImageList
                imageListLargeThumbs2.ImageSize = New Size(177, 100)
                Seqfiles.Add(workflow & "\Thumbnails\" & Thumbnails.SelectedItems(0).Text)
                Dim i As Integer
                For Each file In Seqfiles
                    Sequence.Items.Add(New ListViewItem(New String() {Path.GetFileName(file)}, i))
                    ' The picture of a cut is in Rendus under its own name; for any other clip it
                    ' is the Thumbnails path with the extension swapped for .jpg.
                    If file.Contains("_coupe_") Then
                        imageListLargeThumbs2.Images.Add(Path.GetFileName(file), LoadThumb(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(file) & ".jpg"))
                    Else
                        imageListLargeThumbs2.Images.Add(Path.GetFileName(file), LoadThumb(file.Replace(Path.GetExtension(file), ".jpg")))
                    End If
                    i += 1
                Next
                Sequence.LargeImageList = imageListLargeThumbs2
                ' One timeline tick per clip: three clips give a range of 0 to 2.
                Timeline.Maximum = (Sequence.Items.Count - 1)
            Else
                Audio.Checked = True
                Musiques.Items.Add(Path.GetFileName(Thumbnails.SelectedItems(0).Text))
            End If
        Else
            Timeline.Maximum = 0
        End If
    End Sub
    Private Sub Sequence_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Sequence.MouseClick
        ' Keeps the timeline on the clicked clip, so Play starts from it.
        Timeline.Value = Sequence.SelectedItems.Item(0).Index
    End Sub


    ''' <summary>
    ''' Opens Form3 for the double-clicked clip, then cuts it if any start or length value was set.
    ''' The cut is stream-copied to Rendus\&lt;base&gt;_coupe_&lt;n&gt;&lt;ext&gt;, given a
    ''' thumbnail, and swapped into Seqfiles. If the clip was already a cut, the old render and its
    ''' picture are deleted.
    ''' </summary>
    Private Sub Sequence_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Sequence.MouseDoubleClick
        If Sequence.SelectedItems.Count > 0 Then
            Me.Hide()
            Dim Rendu As Boolean = False
            ' A cut is looked up in Rendus by exact file name; any other clip is matched against
            ' the full paths in Form1.ListBox1. When several match, the last one wins.
            If Sequence.SelectedItems(0).Text.Contains("_coupe_") Then
                Dim folder As New DirectoryInfo(workflow & "\Rendus\")
                Dim fileList As FileInfo() = folder.GetFiles()
                For Each file As FileInfo In fileList
                    If Path.GetFileName(file.Name) = Sequence.SelectedItems(0).Text Then
                        ToRead = file.FullName
                        Rendu = True
                    End If
                Next
            Else
                For Each file In Form1.ListBox1.Items
                    If Path.GetFileName(file) = Sequence.SelectedItems(0).Text Then
                        ToRead = file
                    End If
                Next
            End If
            Form3.ShowDialog()
            Form3.reset.PerformClick()
            ' Form1.inpoint and Form1.outpoint, used in the command below, are read only after
            ' this call.
            Form1.inoutfunction()
            If Form3.start1 <> Nothing Or Form3.start2 <> Nothing Or Form3.start3 <> Nothing Or Form3.start4 <> Nothing Or Form3.length1 <> Nothing Or Form3.length2 <> Nothing Or Form3.length3 <> Nothing Or Form3.length4 <> Nothing Then
                ' A number whose render is still on disk is skipped, so no render is overwritten.
                Do : Render = Render + 1 : Loop While File.Exists(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & Path.GetExtension(ToRead))
                ' -acodec copy -vcodec copy copies the streams with no re-encoding. As a worked
                ' example: Render 2 with clip_coupe_3.mp4 on disk makes the loop above end on 4,
                ' so the cut is written to clip_coupe_4.mp4.
                Form1.objProcess.StartInfo.Arguments = " -threads 8" & Form1.inpoint & " -i " & Chr(34) & ToRead & Chr(34) & Form3.start & Form1.outpoint & " -acodec copy -vcodec copy -y " & Chr(34) & workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & Path.GetExtension(ToRead) & Chr(34)
                Form1.start()
                ' The cut's picture goes beside it in Rendus as <base>_coupe_<n>.jpg, which is
                ' where the Sequence redraw looks for it.
                Form1.objProcess.StartInfo.Arguments = " -threads 8 -i " & Chr(34) & workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & Path.GetExtension(ToRead) & Chr(34) & " -q:v 1 -s 177x100 -r 1 -an -y " & Chr(34) & workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & ".jpg" & Chr(34)
                Form1.start()
                Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum
                Me.Show()
                If Rendu = True Then
                    ' Here ToRead is the old render, so the old cut and its picture are removed
                    ' only after the new cut exists.
                    My.Computer.FileSystem.DeleteFile(ToRead.Replace(Path.GetExtension(ToRead), ".jpg"))
                    My.Computer.FileSystem.DeleteFile(ToRead)
                End If
                Dim Seqfilesblacklist As New List(Of String)
                Dim OK As Boolean = True
                For Each fichier In Seqfiles
                    For Each blacklist In Seqfilesblacklist
                        ' "clip.mp4" gives "clip_coupe_3": once one entry of a clip has been
                        ' swapped for the new cut, the others keep their old path.
                        If Path.GetFileNameWithoutExtension(blacklist) = Path.GetFileNameWithoutExtension(fichier) & "_coupe_" & Render Then
                            OK = False
                        End If
                    Next
                    ' Recutting Rendus\a_coupe_1.mp4 with Render 2 gives a_coupe_1_coupe_2.mp4.
                    ' The entry whose base is a_coupe_1 finds that file on disk and is replaced.
                    ' The check uses ToRead's extension, so only entries with that extension's
                    ' renders match.
                    If File.Exists(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(fichier) & "_coupe_" & Render & Path.GetExtension(ToRead)) And OK = True Then
                        Seqfilesblacklist.Add(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(fichier) & "_coupe_" & Render & Path.GetExtension(ToRead))
                    Else
                        Seqfilesblacklist.Add(fichier)
                    End If
                    OK = True
                Next
                Seqfiles.Clear()
                ' Entries named _coupe_ are placed in Rendus by file name; the others keep their
                ' path.
                For Each fichier In Seqfilesblacklist
                    If Path.GetFileName(fichier).Contains("_coupe_") = True Then
                        Seqfiles.Add(workflow & "\Rendus\" & Path.GetFileName(fichier))
                    Else
                        Seqfiles.Add(fichier)
                    End If
                Next
                Sequence.Clear()
                Dim imageListLargeThumbs2 As New ImageList
                imageListLargeThumbs2.ImageSize = New Size(177, 100)
                Dim i As Integer
                For Each file In Seqfiles
                    Sequence.Items.Add(New ListViewItem(New String() {Path.GetFileName(file)}, i))
                    ' The picture comes from the entry's path with the extension changed to .jpg.
                    ' That is Thumbnails\base.jpg for a source clip and Rendus\base_coupe_n.jpg
                    ' for a cut.
                    imageListLargeThumbs2.Images.Add(Path.GetFileName(file), LoadThumb(file.Replace(Path.GetExtension(file), ".jpg")))
                    i += 1
                Next
                Sequence.LargeImageList = imageListLargeThumbs2
            End If
            Me.Show()
        End If
    End Sub
    ''' <summary>
    ''' Delete or Backspace removes every selected clip. A clip whose file is in Rendus also loses
    ''' the render and its .jpg; if the first delete throws, it is retried once after one second.
    ''' Render is lowered once for each render deleted.
    ''' </summary>
    Private Sub Sequence_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Sequence.KeyDown
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
            While Sequence.SelectedItems.Count > 0
                If File.Exists(workflow & "\Rendus\" & Sequence.SelectedItems(0).Text) Then
                    Try
                        My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & Sequence.SelectedItems(0).Text)
                        My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & Sequence.SelectedItems(0).Text.Replace(Path.GetExtension(Sequence.SelectedItems(0).Text), ".jpg"))
                    Catch
                        Threading.Thread.Sleep(1000)
                        My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & Sequence.SelectedItems(0).Text)
                        My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & Sequence.SelectedItems(0).Text.Replace(Path.GetExtension(Sequence.SelectedItems(0).Text), ".jpg"))
                    End Try
                    Render = Render - 1
                End If
                Sequence.Items.Remove(Sequence.SelectedItems(0))
            End While
            ' Seqfiles is rebuilt from the remaining item texts, all under Thumbnails. For _coupe_
            ' items, Thumbnails_MouseDoubleClick still finds the picture in Rendus by name.
            Seqfiles.Clear()
            For Each fichier As ListViewItem In Sequence.Items
                Seqfiles.Add(workflow & "\Thumbnails\" & fichier.Text)
            Next
        End If
        ' This runs for every key, not only deletions, keeping the timeline range and the Play and
        ' Export buttons in line with the item count.
        If Sequence.Items.Count = 0 Then
            Timeline.Maximum = 0
            Play.Enabled = False
            Export.Enabled = False
        Else
            Timeline.Maximum = (Sequence.Items.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Writes a concat list of the clips from the timeline position onward, with cuts pointing into
    ''' Rendus and other clips to their full source path. It joins them with stream copy into
    ''' Rendus\Video&lt;ext&gt; and plays that with ffplay. WaitForExit holds the UI thread until
    ''' playback ends; the temporary lists are then deleted and the form shown again.
    ''' </summary>
    Private Sub Play_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Play.Click
        Me.Hide()
        Dim ResolutionAudio As String
        Dim sw As New StreamWriter(workflow & "\Sequence.txt")
        For Each Fichier As ListViewItem In Sequence.Items
            Dim id As Integer = Fichier.Index
            ' Only clips at or after the timeline position are written: Timeline.Value 2 skips
            ' items 0 and 1.
            If id.ToString >= Timeline.Value Then
                Dim extension As String
                If Fichier.Text.Contains("_coupe_") Then
                    For Each fichier1 In Form1.ListBox1.Items
                        extension = Path.GetExtension(fichier1).ToLower
                        If Fichier.Text.Contains(Path.GetFileName(fichier1)) And extension <> ".aac" And extension <> ".aif" And extension <> ".aiff" And extension <> ".wav" And extension <> ".mp3" And extension <> ".wma" And extension <> ".flac" Then
                            ToRead = fichier1
                            Exit For
                        End If
                    Next
                    ' Lines follow the ffmpeg concat demuxer format, file '<path>', one per clip.
                    sw.Write("file '" & workflow & "\Rendus\" & Path.GetFileName(Fichier.Text) & "'" & vbCrLf)
                Else
                    For Each Fichier2 In Form1.ListBox1.Items
                        If Path.GetFileName(Fichier2) = Fichier.Text Then
                            sw.Write("file '" & Fichier2 & "'" & vbCrLf)
                            ToRead = Fichier2
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        ' Music is listed in Audio.txt and joined separately into Rendus\Audio.wav before the main
        ' command reads it.
        If Audio.Checked = True And Musiques.Items.Count > 0 Then
            Dim sw2 As New StreamWriter(workflow & "\Audio.txt")
            For Each Fichier As String In Musiques.Items
                If Fichier.Contains("_coupe_") Then
                    sw2.Write("file '" & workflow & "\Rendus\" & Path.GetFileName(Fichier) & "'" & vbCrLf)
                Else
                    For Each Fichier2 In Form1.ListBox1.Items
                        If Path.GetFileName(Fichier2) = Fichier Then
                            sw2.Write("file '" & Fichier2 & "'" & vbCrLf)
                            Exit For
                        End If
                    Next
                End If
            Next
            sw2.Close()
        End If
        sw.Close()
        Dim Suppression As String
        ' With NoSound checked, -an is added to the main command; otherwise Suppression is Nothing
        ' and adds no text.
        If NoSound.Checked = True Then
            Suppression = "-an "
        Else
            Suppression = Nothing
        End If
        If Audio.Checked = True And Musiques.Items.Count > 0 Then
            ' With music in the list, the joined music in Rendus\Audio.wav is the second input. The
            ' maps take stream 0 of the sequence and stream 0 of the music.
            ResolutionAudio = " -i " & Chr(34) & workflow & "\Rendus\Audio.wav" & Chr(34) & " -map 0:0 -map 1:0"
            ' The music is joined with stream copy first, because the sequence command below takes
            ' Audio.wav as its second input.
            Form1.objProcess.StartInfo.Arguments = " -threads 8 -f concat -i " & Chr(34) & workflow & "\Audio.txt" & Chr(34) & " -acodec copy -c copy -y " & Chr(34) & workflow & "\Rendus\Audio.wav" & Chr(34)
            Form1.start()
        Else
            ResolutionAudio = Nothing
        End If
        ' -y overwrites any previous preview. The output extension comes from ToRead, so a ToRead
        ' ending in .mov gives Rendus\Video.mov. Stream copy requires the joined clips to share
        ' codec settings.
        Form1.objProcess.StartInfo.Arguments = " -threads 8 -y -f concat " & Suppression & "-i " & Chr(34) & workflow & "\Sequence.txt" & Chr(34) & ResolutionAudio & " -acodec copy -vcodec copy " & Chr(34) & workflow & "\Rendus\Video" & Path.GetExtension(ToRead) & Chr(34)
        Form1.start()
        ' -autoexit makes ffplay quit at the end of the file, which lets WaitForExit return.
        PlayFilm.StartInfo.Arguments = " -autoexit " & Chr(34) & workflow & "\Rendus\Video" & Path.GetExtension(ToRead) & Chr(34)
        PlayFilm.Start()
        PlayFilm.WaitForExit()
        ' Only the lists and Audio.wav are removed; Rendus\Video<ext> stays until the next preview
        ' overwrites it.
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
    ''' Like Play_Click, but it takes the whole sequence and re-encodes it to qtrle video with
    ''' yuv422p10 pixels in workflow\Export.mov. Afterwards Form1.ListBox1 holds only the export and
    ''' the form closes. Because Export.mov now exists, FormClosing deletes only Thumbnails and
    ''' Rendus if asked, keeping the export.
    ''' </summary>
    Private Sub Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Export.Click
        Me.Hide()
        Dim ResolutionAudio As String
        Dim sw As New StreamWriter(workflow & "\Sequence.txt")
        For Each Fichier As ListViewItem In Sequence.Items
            ' Unlike Play_Click, every clip is written, whatever the timeline position.
            If Fichier.Text.Contains("_coupe_") Then
                Dim extension As String
                For Each fichier1 In Form1.ListBox1.Items
                    extension = Path.GetExtension(fichier1).ToLower
                    If Fichier.Text.Contains(Path.GetFileName(fichier1)) And extension <> ".aac" And extension <> ".aif" And extension <> ".aiff" And extension <> ".wav" And extension <> ".mp3" And extension <> ".wma" And extension <> ".flac" Then
                        ToRead = fichier1
                        Exit For
                    End If
                Next
                sw.Write("file '" & workflow & "\Rendus\" & Path.GetFileName(Fichier.Text) & "'" & vbCrLf)
            Else
                For Each Fichier2 In Form1.ListBox1.Items
                    If Path.GetFileName(Fichier2) = Fichier.Text Then
                        sw.Write("file '" & Fichier2 & "'" & vbCrLf)
                        Exit For
                    End If
                Next
            End If
        Next
        sw.Close()
        If Audio.Checked = True And Musiques.Items.Count > 0 Then
            Dim sw2 As New StreamWriter(workflow & "\Audio.txt")
            For Each Fichier As String In Musiques.Items
                If Fichier.Contains("_coupe_") Then
                    sw2.Write("file '" & workflow & "\Rendus\" & Path.GetFileName(Fichier) & "'" & vbCrLf)
                Else
                    For Each Fichier2 In Form1.ListBox1.Items
                        If Path.GetFileName(Fichier2) = Fichier Then
                            sw2.Write("file '" & Fichier2 & "'" & vbCrLf)
                            Exit For
                        End If
                    Next
                End If
            Next
            sw2.Close()
        End If
        sw.Close()
        Dim Suppression As String
        If NoSound.Checked = True Then
            Suppression = "-an "
        Else
            Suppression = Nothing
        End If
        If Audio.Checked = True And Musiques.Items.Count > 0 Then
            ResolutionAudio = " -i " & Chr(34) & workflow & "\Rendus\Audio.wav" & Chr(34) & " -map 0:0 -map 1:0"
            Form1.objProcess.StartInfo.Arguments = " -threads 8 -f concat -i " & Chr(34) & workflow & "\Audio.txt" & Chr(34) & " -acodec copy -c copy -y " & Chr(34) & workflow & "\Rendus\Audio.wav" & Chr(34)
            Form1.start()
        Else
            ResolutionAudio = Nothing
        End If
        ' No -y here, unlike the preview command. The export is always encoded, so clips need not
        ' share codec settings.
        Form1.objProcess.StartInfo.Arguments = " -threads 8 -f concat " & Suppression & "-i " & Chr(34) & workflow & "\Sequence.txt" & Chr(34) & ResolutionAudio & " -vcodec qtrle -pix_fmt yuv422p10 -y " & Chr(34) & workflow & "\Export.mov" & Chr(34)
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
        ' From here Form1 works on the export alone, so the original sources leave its list.
        Form1.ListBox1.Items.Clear()
        Form1.ListBox1.Items.Add(workflow & "\Export.mov")
        MessageBox.Show("Veuillez choisir une fonction", "Export non compressé terminé", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
    End Sub

    Private Sub Timeline_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timeline.Scroll
        Sequence.Focus()
        ' Selects the clip at the timeline index. Focus goes to Sequence first so the selection is
        ' drawn as active.
        Sequence.Items.Item(Timeline.Value).Selected = True
    End Sub
    ''' <summary>
    ''' Writes Projet.enc in the format UpdateSeq reads: first one line per sequence clip, then one
    ''' "Source : &lt;path&gt;" line per entry of Form1.ListBox1. A cut is written as
    ''' workflow\Rendus\&lt;name&gt;; any other clip as workflow\Thumbnails\&lt;source file
    ''' name&gt;.
    ''' </summary>
    Private Sub Save_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Save.Click
        Dim sw As New StreamWriter(workflow & "\Projet.enc")
        For Each Fichier As ListViewItem In Sequence.Items
            If Fichier.Text.Contains("_coupe_") Then
                sw.WriteLine(workflow & "\Rendus\" & Path.GetFileName(Fichier.Text))
            Else
                For Each Fichier2 In Form1.ListBox1.Items
                    If Path.GetFileName(Fichier2) = Fichier.Text Then
                        sw.WriteLine(workflow & "\Thumbnails\" & Path.GetFileName(Fichier2))
                        Exit For
                    End If
                Next
            End If
        Next
        Dim i As Integer = 0
        For Each Fichier In Form1.ListBox1.Items
            Dim extension = Path.GetExtension(Fichier).ToLower
            If extension <> ".aac" And extension <> ".aif" And extension <> ".aiff" And extension <> ".wav" And extension <> ".mp3" And extension <> ".wma" And extension <> ".flac" Then
                sw.WriteLine("Source : " & Fichier)
            Else
                ' Audio sources are paired by position with Musiques entries. The i-th audio file
                ' in ListBox1 is compared with the i-th Musiques item; one with no entry is written
                ' as it is. When the names differ, the path of the trimmed render is written instead.
                If i >= Musiques.Items.Count OrElse Musiques.Items.Item(i) = Path.GetFileName(Fichier) Then
                    sw.WriteLine("Source : " & Fichier)
                Else
                    ' Source D:\m\song.mp3 paired with Musiques item song_coupe_2.mp3 gives
                    ' "Source : <workflow>\Rendus\song_coupe_2.mp3".
                    sw.WriteLine("Source : " & workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(Musiques.Items.Item(i)) & Path.GetExtension(Fichier))
                End If
                i += 1
            End If
        Next
        sw.Close()
        MessageBox.Show("Projet sauvegardé dans : " & vbCrLf & workflow & "\Projet.enc", "Sauvegarde terminée", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Loads Projet.enc. Source lines go back into Form1.ListBox1 and into listfile or Audiofiles,
    ''' and any audio source checks Audio. Every other non-empty line is a clip for Seqfiles, and
    ''' each line containing Rendus raises Render, so new cuts number after the saved ones.
    ''' </summary>
    Function UpdateSeq()
        Form1.ComboBox1.Text = "Montage"
        Play.Enabled = True
        Export.Enabled = True
        Sequence.Clear()
        Dim imageListLargeThumbs2 As New ImageList
        imageListLargeThumbs2.ImageSize = New Size(177, 100)
        Dim sr As New StreamReader(workflow & "\Projet.enc")
        Dim ligne As String
        Do
            ' ReadLine returns Nothing at end of file, and the Try swallows the error Contains
            ' then throws. In VB an empty string also equals Nothing, so a blank line ends the
            ' loop as well.
            ligne = sr.ReadLine()
            Try
                If ligne.Contains("Source : ") Then
                    Dim extension = Path.GetExtension(ligne.Replace("Source : ", "")).ToLower
                    If extension <> ".aac" And extension <> ".aif" And extension <> ".aiff" And extension <> ".wav" And extension <> ".mp3" And extension <> ".wma" And extension <> ".flac" Then
                        listfile.Add(ligne.Replace("Source : ", ""))
                    Else
                        Audio.Checked = True
                        Audiofiles.Add(ligne.Replace("Source : ", ""))
                    End If
                    Form1.ListBox1.Items.Add(ligne.Replace("Source : ", ""))
                ElseIf ligne <> Nothing And ligne <> "" Then
                    If ligne.Contains("Rendus") Then
                        Render = Render + 1
                    End If
                    Seqfiles.Add(ligne)
                End If
            Catch

            End Try
        Loop Until ligne = Nothing
        sr.Close()
        Dim i As Integer
        For Each file In Seqfiles
            For Each file2 As String In Form1.ListBox1.Items
                If Path.GetFileName(file.Contains(Path.GetFileName(file2))) Then
                    ToRead = file2
                End If
            Next
            ' Clip pictures are loaded from the .jpg beside each saved path, in Thumbnails or
            ' Rendus.
            Sequence.Items.Add(New ListViewItem(New String() {Path.GetFileName(file)}, i))
            imageListLargeThumbs2.Images.Add(Path.GetFileName(file), LoadThumb(file.Replace(Path.GetExtension(file), ".jpg")))
            i += 1
        Next
        For Each Fichier In Audiofiles
            For Each file2 As String In Form1.ListBox1.Items
                If Path.GetFileName(Fichier.Contains(Path.GetFileName(file2))) Then
                    ToRead = file2
                End If
            Next
            ' Musiques shows only file names; i still counts up, but no image is added for audio.
            Musiques.Items.Add(Path.GetFileName(Fichier))
            i += 1
        Next
        Sequence.LargeImageList = imageListLargeThumbs2
        Timeline.Maximum = (Sequence.Items.Count - 1)
        ' Fills the Thumbnails view from the listfile just loaded.
        ChangeSize()
        Return 0
    End Function

    ''' <summary>
    ''' Audio and NoSound exclude each other: checking Audio clears NoSound and shows the music
    ''' list; unchecking hides it.
    ''' </summary>
    Private Sub Audio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audio.CheckedChanged
        If Audio.Checked = True Then
            NoSound.Checked = False
            Musiques.Visible = True
        Else
            Musiques.Visible = False
        End If
    End Sub

    Private Sub NoSound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoSound.CheckedChanged
        If NoSound.Checked = True Then
            ' Each box sets the other to the opposite state. The two handlers call each other only
            ' until a value stops changing, which happens after one round.
            Audio.Checked = False
        Else
            Audio.Checked = True
        End If
    End Sub

    Private Sub Musiques_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Musiques.DragEnter
        ' Only file drops are accepted; other data shows the no-drop cursor.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ''' <summary>
    ''' Adds each dropped file with an extension, of any type, to ListBox1 as a full path and to
    ''' Musiques and Audiofiles as a name. The cap is 9 entries, with one warning per file over it:
    ''' 8 entries and 3 dropped files add one file and show two warnings.
    ''' </summary>
    Private Sub Musiques_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Musiques.DragDrop
        Dim files() As String = e.Data.GetData("FileDrop", False)
        Dim j As Integer
        For j = 0 To (files.Length - 1)
            Dim extension = Path.GetExtension(files(j))
            If Musiques.Items.Count < 9 Then
                ' Path.GetExtension gives an empty string for a file with no extension, and in VB
                ' that equals Nothing, so such files are skipped.
                If extension <> Nothing Then
                    Form1.ListBox1.Items.Add(files(j))
                    Musiques.Items.Add(Path.GetFileName(files(j)))
                    Audiofiles.Add(Path.GetFileName(files(j)))
                End If
            Else
                MessageBox.Show("Vous avez atteint le nombre maximal de fichiers audio !", "Impossible d'ajouter le(s) fichier(s)", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Next
    End Sub
    Private Sub Musiques_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Musiques.KeyDown
        ' And binds tighter than Or, so either key works only when an item is selected. Only the
        ' first selected item is removed.
        If e.KeyCode = Keys.Delete And Musiques.SelectedItems.Count > 0 Or e.KeyCode = Keys.Back And Musiques.SelectedItems.Count > 0 Then
            ' A trimmed track exists in Rendus under its shown name. It is deleted with one retry
            ' after a second, and Render is lowered.
            If File.Exists(workflow & "\Rendus\" & Musiques.SelectedItems(0)) Then
                Try
                    My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & Musiques.SelectedItems(0))
                Catch
                    Threading.Thread.Sleep(1000)
                    My.Computer.FileSystem.DeleteFile(workflow & "\Rendus\" & Musiques.SelectedItems(0))
                End Try
                Render = Render - 1
            End If
            Musiques.Items.Remove(Musiques.SelectedItems(0))
            ' Audiofiles is rebuilt from the names left in Musiques.
            Audiofiles.Clear()
            For Each fichier As String In Musiques.Items
                Audiofiles.Add(fichier)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The same trimming flow as Sequence_MouseDoubleClick, applied to a music track. Here -vn
    ''' keeps audio only, no picture is made, and only the old render file is deleted.
    ''' </summary>
    Private Sub Musiques_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Musiques.MouseDoubleClick
        If Musiques.SelectedItems.Count > 0 Then
            Me.Hide()
            Dim Rendu As Boolean = False
            If Musiques.SelectedItems(0).ToString.Contains("_coupe_") Then
                Dim folder As New DirectoryInfo(workflow & "\Rendus\")
                Dim fileList As FileInfo() = folder.GetFiles()
                For Each file As FileInfo In fileList
                    If Path.GetFileName(file.Name) = Musiques.SelectedItems(0) Then
                        ToRead = file.FullName
                        Rendu = True
                    End If
                Next
            Else
                For Each file In Form1.ListBox1.Items
                    If Path.GetFileName(file) = Musiques.SelectedItems(0) Then
                        ToRead = file
                    End If
                Next
            End If
            Form3.ShowDialog()
            Form3.reset.PerformClick()
            Form1.inoutfunction()
            If Form3.start1 <> Nothing Or Form3.start2 <> Nothing Or Form3.start3 <> Nothing Or Form3.start4 <> Nothing Or Form3.length1 <> Nothing Or Form3.length2 <> Nothing Or Form3.length3 <> Nothing Or Form3.length4 <> Nothing Then
                Do : Render = Render + 1 : Loop While File.Exists(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & Path.GetExtension(ToRead))
                ' -acodec copy -vn copies the audio stream unchanged and drops any video.
                Form1.objProcess.StartInfo.Arguments = " -threads 8" & Form1.inpoint & " -i " & Chr(34) & ToRead & Chr(34) & Form3.start & Form1.outpoint & " -acodec copy -vn -y " & Chr(34) & workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(ToRead) & "_coupe_" & Render & Path.GetExtension(ToRead) & Chr(34)
                Form1.start()
                Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum
                Me.Show()
                If Rendu = True Then
                    My.Computer.FileSystem.DeleteFile(ToRead)
                End If
                Dim Audioblacklist As New List(Of String)
                Dim OK As Boolean = True
                ' Musiques entries are bare file names, so the rename check works on names.
                ' song.mp3 with Render 2 becomes Rendus\song_coupe_2.mp3 if that file exists and
                ' no earlier entry has taken it.
                For Each fichier In Musiques.Items
                    For Each blacklist In Audioblacklist
                        If Path.GetFileNameWithoutExtension(blacklist) = Path.GetFileNameWithoutExtension(fichier) & "_coupe_" & Render Then
                            OK = False
                        End If
                    Next
                    If File.Exists(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(fichier) & "_coupe_" & Render & Path.GetExtension(ToRead)) And OK = True Then
                        Audioblacklist.Add(workflow & "\Rendus\" & Path.GetFileNameWithoutExtension(fichier) & "_coupe_" & Render & Path.GetExtension(ToRead))
                    Else
                        Audioblacklist.Add(fichier)
                    End If
                    OK = True
                Next
                ' Audiofiles gets Rendus paths for cuts and keeps the other entries as names;
                ' Musiques is then redrawn with names only.
                Audiofiles.Clear()
                For Each fichier In Audioblacklist
                    If Path.GetFileName(fichier).Contains("_coupe_") = True Then
                        Audiofiles.Add(workflow & "\Rendus\" & Path.GetFileName(fichier))
                    Else
                        Audiofiles.Add(fichier)
                    End If
                Next
                Musiques.Items.Clear()
                Dim i As Integer
                For Each file In Audiofiles
                    Musiques.Items.Add(Path.GetFileName(file))
                    i += 1
                Next
            End If
            Me.Show()
        End If
    End Sub
End Class
End Namespace

' Handles the main window's start, clear and stop buttons and its two destination check boxes.
' demarrer_Click checks the encoder chosen in ComboBox1 and the settings held on Form2, then
' starts the matching BackgroundWorker and calls comboxbox. cancel_Click raises the cancelled flag
' and kills every external process object a worker may have started. vider_Click empties the list,
' restores the extension filter and leaves playlist mode. directplay_DoWork launches ffplay on one
' listed file, and TempFolderName picks a free work-folder name and stores its full path in
' worktemp.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.IO.Ports
Imports DevComponents.DotNetBar
Imports System.Drawing

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    Dim g As Integer

    ''' <summary>
    ''' Each check that fails shows a message and exits before any worker starts. Settings checks
    ''' first click the settings button, but only while its text reads "Paramètres &gt;&gt;".
    ''' RunWorkerAsync needs its worker to be idle, so a worker that is still running cannot be
    ''' started again for a new job.
    ''' </summary>
    Public Sub demarrer_Click(sender As Object, e As EventArgs) Handles demarrer.Click
        ' Assigning Nothing resets each flag to its type's default, so a stop requested during an
        ' earlier run does not carry into this one.
        cancelled = Nothing
        cancelftp = Nothing
        burncancel = Nothing
        boxencode.ForeColor = Color.DarkGray
        If ComboBox1.Text = Nothing Then MessageBox.Show("Choisir un encodeur", "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
        ' DVD RIP, Web vidéo and CD RIP are let through with an empty list. For example, MP3 with
        ' no files stops here, while CD RIP with no files goes on.
        If ListBox1.Items.Count = 0 And ComboBox1.Text <> "DVD RIP" And ComboBox1.Text <> "Web vidéo" And ComboBox1.Text <> "CD RIP" Then MessageBox.Show("Aucun Fichier", "Liste vide", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
        ProgressBar1.Value = 0 'réinitialisation de la progression
        Me.Text = nom
        boxencode.ForeColor = Color.DarkGray
        boxencode.Text = "Aucun fichier en cours d'encodage"
        If ComboBox1.Text = "Montage" Then
            ' Montage opens a form instead of starting a worker. It skips comboxbox, and the final
            ' line leaves the list enabled for it.
            Try : Montage.Show() : Catch : End Try
        ElseIf ComboBox1.Text = "Coupe sans compression" Then
            ' A cut needs an in and out point in Form2.inout. Otherwise inandout is ticked, so the
            ' user lands on the option to set.
            If Form2.inout = Nothing Then
                If settings.Text = "Paramètres >>" Then settings.PerformClick()
                Form2.inandout.Checked = True
                MessageBox.Show("Vous devez choisir un point d'entrée et de sortie", "Pas de coupe possible", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                Cut.RunWorkerAsync()
                comboxbox()
            End If
        ElseIf ComboBox1.Text = "WAV" Then
            wave.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "MP3" Then
            mp3.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "Bout à Bout" Then
            BaB.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "DNxHD 36" Then
            DNxHD36.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "DNxHD 120" Then
            DNxHD120.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "DNxHD 185 X" Then
            DNxHD185X.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "Apple ProRes Proxy" Then
            proxy.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "Apple ProRes 422" Then
            prores.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "Apple ProRes 422 HQ" Then
            proreshq.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "QT Animation" Then
            Animation.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "DV PAL" Then
            DV.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "H.264 (très bas débit)" Then
            h264_TBD.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "H.264 (bas débit)" Then
            h264_BD.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "H.264 (débit standard)" Then
            h264_DS.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "H.264 (très haut débit)" Then
            h264_THD.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "H.264 (paramétrable)" Or ComboBox1.Text = "H.265 (paramétrable)" Then
            ' The resolution is always required here. The video and audio rates are required only
            ' when Form2.nocompression is unset. For example, with nocompression set and debit
            ' empty, the job still starts.
            If Form2.pixels = Nothing Then
                If settings.Text = "Paramètres >>" Then settings.PerformClick()
                MessageBox.Show("Vous devez choisir une résolution", "Problème de résolution", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Form2.debit = Nothing And Form2.nocompression = Nothing Then
                If settings.Text = "Paramètres >>" Then settings.PerformClick()
                MessageBox.Show("Vous devez choisir un débit vidéo", "Problème de débit vidéo", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Form2.audio = Nothing And Form2.nocompression = Nothing Then
                If settings.Text = "Paramètres >>" Then settings.PerformClick()
                MessageBox.Show("Vous devez choisir un débit audio", "Problème de débit audio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Both parametrable modes pass the same three checks, and only the worker that is
            ' started differs.
            If ComboBox1.Text = "H.264 (paramétrable)" Then
                h264_parametrable.RunWorkerAsync()
            ElseIf ComboBox1.Text = "H.265 (paramétrable)" Then
                h265_parametrable.RunWorkerAsync()
            End If
            comboxbox()

        ElseIf ComboBox1.Text = "Timelapse" Then
            ' Form2.auto bypasses all three Timelapse checks. The video rate is demanded only when
            ' compression = 1 and neither auto nor nocompression is set.
            If Form2.framerate = Nothing And Form2.auto = Nothing Then
                If settings.Text = "Paramètres >>" Then settings.PerformClick()
                MessageBox.Show("Vous devez choisir le nombre d'images par seconde", "Problème de réglage d'image", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Form2.pixels = Nothing And Form2.auto = Nothing Then
                If settings.Text = "Paramètres >>" Then settings.PerformClick()
                MessageBox.Show("Vous devez choisir une résolution", "Problème de résolution", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Form2.debit = Nothing And Form2.compression = 1 And Form2.auto = Nothing And Form2.nocompression = Nothing Then
                If settings.Text = "Paramètres >>" Then settings.PerformClick()
                MessageBox.Show("Vous devez choisir un débit vidéo dans les paramètres H.264", "Problème de débit vidéo", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Timelapse.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "Loudness & True Peak" Then
            truepeak.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "Normalisation Audio" Then
            Normalisation.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "StoryBoard" Then
            ' With two or more files, one must be selected. A single file needs no selection, and
            ' an empty list was already rejected above.
            If ListBox1.Items.Count > 1 And ListBox1.SelectedItems.Count = 0 Then MessageBox.Show("Vous devez sélectionner un fichier dans la liste", "Choix du fichier", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            StoryBoardForm.Show()
            ' Analyse is clicked in code, so the storyboard analysis starts as soon as the form
            ' opens.
            StoryBoardForm.Analyse.PerformClick()
        ElseIf ComboBox1.Text = "QT JPEG" Then
            If Form2.jpgpixels = Nothing Then
                If settings.Text = "Paramètres >>" Then settings.PerformClick()
                MessageBox.Show("Vous devez choisir une résolution", "Problème de résolution", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            jpeg.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "RAW vers JPEG" Then
            RAW.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "Image" Then
            If Form2.taille = Nothing Then
                If settings.Text = "Paramètres >>" Then settings.PerformClick()
                MessageBox.Show("Vous devez choisir une résolution", "Problème de résolution", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Vignettes.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "DVD" Then
            dvd.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text = "DVD RIP" Then
            ' For the two RIP modes, comboxbox runs before the worker starts, the reverse of the
            ' other branches.
            comboxbox()
            rip.RunWorkerAsync()
        ElseIf ComboBox1.Text = "CD RIP" Then
            comboxbox()
            ripcd.RunWorkerAsync()
        ElseIf ComboBox1.Text = "Web vidéo" Then
            youtube.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text.Contains("ffmpeg") Then
            ' Raw ffmpeg command lines need a real extension. "aucun" is also the value
            ' vider_Click selects, so after clearing, an extension must be picked again.
            If ComboBox2.Text = "aucun" Then MessageBox.Show("Vous devez choisir une extension", "Problème d'extension", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            directcode.RunWorkerAsync()
            comboxbox()
        ElseIf ComboBox1.Text.Contains("ffplay") Or ComboBox1.Text = "Waveform vidéo" Or ComboBox1.Text = "Histogramme vidéo" Then
            directplay.RunWorkerAsync()
        End If
        ' Runs only when no check above exited. It locks the list for every mode except playback
        ' and Montage.
        If Not ComboBox1.Text.Contains("ffplay") And ComboBox1.Text <> "Waveform vidéo" And ComboBox1.Text <> "Histogramme vidéo" And ComboBox1.Text <> "Montage" Then ListBox1.Enabled = 0
    End Sub
    ''' <summary>
    ''' When the Playlist button reads "Quitter Mode Playlist", playlist mode is left first. The
    ''' player controls are hidden, the window is restored and the player process is killed. The
    ''' list, filter, title and progress are then reset.
    ''' </summary>
    Private Sub vider_Click(ByVal sender As Object, ByVal e As EventArgs) Handles vider.Click
        If Playlist.Text = "Quitter Mode Playlist" Then
            ListBox1.Size = New Size(244, 208)
            PrSong.Visible = False
            PaSong.Visible = False
            PSong.Visible = False
            NSong.Visible = False
            plus.Visible = False
            moins.Visible = False
            Playing.Visible = False
            Random.Visible = False
            ' Size is set equal to the new minimum, which shrinks the window back to its normal
            ' layout.
            MinimumSize = New Size((288), (624))
            StatusStrip1.Visible = 1
            Size = MinimumSize
            settings.Enabled = 1
            Playlist.Text = "Mode Playlist"
            'afficher le tableau de bord à la destrcution de la playliste 
            Try : player.Kill() : Catch : End Try
            StopPlay = 1
            PSong.Enabled = True
            PaSong.Enabled = False
        End If

        codeEXT = Nothing
        filter.Size = New System.Drawing.Size(43, 13)
        filter.Location = New System.Drawing.Point(163, 22)
        filter.Text = "Filtre :"
        ' The filter list is rebuilt from scratch, so extensions added elsewhere are dropped and
        ' "aucun" is always the first entry.
        ComboBox2.Items.Clear()
        ComboBox2.Items.Add("aucun")
        ComboBox2.Items.Add(".mp3")
        ComboBox2.Items.Add(".wav")
        ComboBox2.Items.Add(".avi")
        ComboBox2.Items.Add(".mp4")
        ComboBox2.Items.Add(".mov")
        ComboBox2.Items.Add(".mkv")
        ComboBox2.Items.Add(".mts")
        ComboBox2.Items.Add(".mxf")
        ComboBox2.Items.Add(".mpg")
        ComboBox2.Items.Add(".jpg")
        ComboBox2.Items.Add(".png")
        ComboBox2.Items.Add(".tif")
        ComboBox2.Items.Add(".cr2")
        ComboBox2.Items.Add(".nef")
        ComboBox2.Text = "aucun"
        Me.Text = nom
        boxencode.ForeColor = Color.DarkGray
        boxencode.Text = "Aucun fichier en cours d'encodage"
        tc = Nothing
        slash.Visible = False
        fencode.Visible = False
        ListBox1.Items.Clear()
        ' Label2 and the hidden counters are reset along with the list, so no count from the
        ' previous batch stays visible.
        Label2.text = 0
        ffmpeg.Text = Nothing
        ProgressBar1.Value = 0

    End Sub
    ''' <summary>
    ''' wait stays True while the confirmation box is open. It is cleared on No, or after the kills
    ''' on Yes.
    ''' </summary>
    Public Sub cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cancel.Click
        wait = True
        Dim result As System.Windows.Forms.DialogResult
        result = MessageBox.Show("Êtes-vous sûr ?", "Arrêt du processus", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        If result = Windows.Forms.DialogResult.No Then wait = Nothing : Exit Sub
        If result = Windows.Forms.DialogResult.Yes Then
            ' cancelled is set before any process is killed.
            cancelled = True
            cancel.Enabled = False
            ' Each Kill has its own Try, so a process object that is not running does not stop the
            ' others from being killed.
            Try : objraw.Kill() : Catch : End Try
            Try : objzip.Kill() : Catch : End Try
            Try : objlufs.Kill() : Catch : End Try
            Try : objweb.Kill() : Catch : End Try
            Try : objProcess.Kill() : Catch : End Try
            Try : objframe.Kill() : Catch : End Try
            Try : objburn.Kill() : Catch : End Try
            Try : objripcd.Kill() : Catch : End Try
            Try : objrip.Kill() : Catch : End Try
            Try : objdvd.Kill() : Catch : End Try
            wait = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Unchecking resets dest to the Desktop for Web vidéo and CD RIP, and to "Identique à la
    ''' source" for other modes. And binds tighter than Or, so this reads (unchecked And Web vidéo)
    ''' Or (unchecked And CD RIP).
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked = False And ComboBox1.Text = "Web vidéo" Or CheckBox3.Checked = False And ComboBox1.Text = "CD RIP" Then
            dest.Text = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        ElseIf CheckBox3.Checked = False Then
            dest.Text = "Identique à la source"
        End If
        ' Changing Checked from code raises this handler again. For example, in MP3 mode, checking
        ' the box with dest "Identique à la source" reaches the folder dialog. Cancelling it
        ' unchecks the box, and the re-entered handler resets dest and stops there.
        If dest.Text <> "Identique à la source" And ComboBox1.Text <> "Web vidéo" And ComboBox1.Text <> "CD RIP" Then
            CheckBox3.Checked = True
        ElseIf ComboBox1.Text = "Web vidéo" And dest.Text <> System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) Or ComboBox1.Text = "CD RIP" And dest.Text <> System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) Then
            CheckBox3.Checked = True
        ElseIf CheckBox3.Checked = True Then
            Dim FolderBrowserDialog1 As New FolderBrowserDialog
            FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
            FolderBrowserDialog1.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            FolderBrowserDialog1.Description = "Choisir dossier de destination"
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                dest.Text = FolderBrowserDialog1.SelectedPath
                ' Choosing a folder unchecks CheckBox2, and its handler then clears
                ' showdestination.
                CheckBox2.Checked = False
            Else
                CheckBox3.Checked = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' showdestination mirrors CheckBox2: 1 when ticked, the default value otherwise.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            showdestination = 1
        Else
            showdestination = Nothing
        End If
    End Sub

    Private Sub directplay_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles directplay.DoWork
        ' Lets this worker thread read ListBox1 and ComboBox1 without the cross-thread check
        ' raising an exception.
        Control.CheckForIllegalCrossThreadCalls = False
        Dim fic As String
        Dim arguments As String
        Dim errorDetected As New List(Of String)
        ' Item 0 exists because demarrer_Click rejects an empty list in playback modes. With
        ' several files selected, SelectedItem returns only the first, so one file is played.
        If ListBox1.SelectedItems.Count = 0 Then fic = ListBox1.Items(0) Else fic = ListBox1.SelectedItem

        If ComboBox1.Text = "Waveform vidéo" Then
            ' The picture is padded with 256 rows below it. A column waveform of the gray image is
            ' flipped, tinted and overlaid at the bottom (H-h).
            arguments = " -i " + """" + fic + """" + " -vf " + """" + "split[a][b];[a]format=gray,histogram=mode=waveform:waveform_mode=column,vflip,split[c][d];[b]pad=iw:ih+256[padded];[c]geq=g=1:b=1[red];[d]geq=r=1:b=1,crop=in_w:220:0:16[mid];[red][mid]overlay=0:16[wave];[padded][wave]overlay=0:H-h" + """"
        ElseIf ComboBox1.Text = "Histogramme vidéo" Then
            ' Four copies of the picture are made. The picture is padded by 256 pixels to the
            ' right and below, with a row waveform on the right, a column waveform at the bottom
            ' and a histogram in the corner.
            arguments = " -i " + """" + fic + """" + " -vf " + """" + "split=4[a][b][c][d],[d]histogram=display_mode=overlay:level_height=244[dd],[a]histogram=mode=waveform:waveform_mode=row:display_mode=overlay[aa],[b]histogram=mode=waveform:waveform_mode=column:display_mode=overlay[bb],[c]pad=iw+256:ih+256[cc],[cc][aa]overlay=x=W-256[ccc],[ccc][bb]overlay=y=H-256[x],[x][dd]overlay=y=H-256:x=W-256" + """"
        Else
            ' The rest of the mode text, with "ffplay" removed, is appended as extra options. For
            ' example, "ffplay -an" on a.mp4 gives ` -i "a.mp4" -an`.
            arguments = " -i " + """" + fic + """" + ComboBox1.Text.Replace("ffplay", "")
        End If
        Try
            objProcess.StartInfo.Arguments = arguments
            ' A relative path is resolved against the process's current directory, not against the
            ' executable's folder.
            objProcess.StartInfo.FileName = "FFMPEG\ffplay.exe"
            objProcess.StartInfo.UseShellExecute = False
            objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            objProcess.StartInfo.CreateNoWindow = True
            ' Start does not wait for the player, so the worker ends at once. Only a failure to
            ' launch lands in errorDetected, which therefore holds at most one file.
            objProcess.Start()
        Catch : errorDetected.Add(fic)
        End Try
        If Not errorDetected.Count = 0 Then MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" + vbCrLf + vbCrLf + String.Join(Environment.NewLine, errorDetected.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' The name of the hidden work folder that a job creates in parent and deletes with all its
    ''' contents: "temp", or "temp1", "temp2"... when a folder of that name is already there, so
    ''' that no folder of the user's is used and deleted. The closing window deletes the last one.
    ''' </summary>
    Private Function TempFolderName(ByVal parent As String) As String
        Dim tempname As String = "temp"
        Dim tempindex As Integer = 0
        ' The loop tries "temp" and then numbered names until one is free. For example, if
        ' parent\temp and parent\temp1 exist, it returns "temp2".
        Do While My.Computer.FileSystem.DirectoryExists(parent & "\" & tempname)
            tempindex += 1
            tempname = "temp" & tempindex
        Loop
        ' worktemp is set as a side effect, so this must be called before worktemp is read for a
        ' new job.
        worktemp = parent & "\" & tempname
        Return tempname
    End Function

End Class
End Namespace

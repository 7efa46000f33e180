' Manages the main form's file list, its right-click menu, and an ffplay-based audio player with a
' playlist mode, and cleans up when the form closes. In playlist mode the BackPlay worker plays
' ListBox1 items one after another, starting at the shared index iplay. The player buttons kill or
' suspend the shared player process and adjust iplay so that the worker's own increment lands on
' the wanted item. StopPlay = 1 makes the worker quit after the current ffplay process exits.
' Outside playlist mode, Play and double-click run ffplay on the UI thread and read its error
' output. The combo-box handlers keep the destination controls and the list contents consistent
' with the chosen output mode.
Imports System.IO
Imports System.IO.Compression
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.Management
Imports Microsoft.Win32
Imports AxQTOLibrary
Imports QTOLibrary

Namespace Shutter
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each Kill sits in its own Try, so a process that was never started or has already exited
    ''' does not stop the rest of the cleanup.
    ''' </summary>
    Private Sub Form1_FormClosed(sender As Object, e As System.EventArgs) Handles Me.FormClosed
        Try
            objinfo.Kill()
        Catch
        End Try
        Try
            objinfo2.Kill()
        Catch
        End Try
        Try
            objlufs.Kill()
        Catch
        End Try
        Try
            objweb.Kill()
        Catch
        End Try
        Try
            objProcess.Kill()
        Catch
        End Try
        Try
            objframe.Kill()
        Catch
        End Try
        Try
            objburn.Kill()
        Catch
        End Try
        Try
            objripcd.Kill()
        Catch
        End Try
        Try
            objrip.Kill()
        Catch
        End Try
        Try
            objdvd.Kill()
        Catch
        End Try
        ' StopPlay is raised before player is killed, so BackPlay_DoWork returns when WaitForExit
        ' comes back instead of moving on to the next item.
        StopPlay = 1
        Try
            player.Kill()
        Catch
        End Try
        ' CancelAsync only raises the cancellation flag, and each worker stops only where its own
        ' DoWork checks it. BackPlay is not in this list and depends on StopPlay instead.
        directupload.CancelAsync()
        Cut.CancelAsync()
        wave.CancelAsync()
        mp3.CancelAsync()
        DNxHD36.CancelAsync()
        DNxHD120.CancelAsync()
        DNxHD185.CancelAsync()
        DNxHD185X.CancelAsync()
        prores.CancelAsync()
        proreshq.CancelAsync()
        Animation.CancelAsync()
        h264_TBD.CancelAsync()
        h264_BD.CancelAsync()
        h264_DS.CancelAsync()
        h264_THD.CancelAsync()
        h264_parametrable.CancelAsync()
        DV.CancelAsync()
        Timelapse.CancelAsync()
        jpeg.CancelAsync()
        Vignettes.CancelAsync()
        dvd.CancelAsync()
        rip.CancelAsync()
        ripcd.CancelAsync()
        youtube.CancelAsync()
        Try
            ' The temp folder lives under the destination path. A missing folder, a locked file,
            ' or a destination text that is not a path is ignored.
            My.Computer.FileSystem.DeleteDirectory(dest.Text & "\temp", FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try
        Try
            My.Computer.FileSystem.DeleteDirectory(thumbnails, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The MdiClient is the control that hosts MDI children. With BackColor set to Color.Empty, it
    ''' takes the form's background instead of the default dark MDI color.
    ''' </summary>
    Private Sub SetBackGroundColorOfMDIForm()
        For Each c As Control In Me.Controls
            If TypeOf c Is MdiClient Then
                c.BackColor = Color.Empty
            End If
        Next
    End Sub

    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
        player.StartInfo.FileName = "FFMPEG\ffplay.exe"
        player.StartInfo.CreateNoWindow = True
        player.StartInfo.UseShellExecute = False
        player.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        player.StartInfo.RedirectStandardError = True
        ' The Playlist button's caption doubles as the mode flag: "Quitter Mode Playlist" means
        ' playlist mode is active.
        If Playlist.Text = "Quitter Mode Playlist" Then
            If BackPlay.IsBusy Then
                ' The worker adds 1 to iplay after the killed process exits, so this stores one
                ' less than the wanted index. For example, double-clicking item 3 sets iplay to 2,
                ' and the worker then plays item 3.
                iplay = ListBox1.SelectedIndex - 1
                Try
                    player.Kill()
                Catch
                End Try
            Else
                StopPlay = 0
                ' The count is used as a Boolean, so any selection counts as true. With nothing
                ' selected, iplay keeps its value, which RunWorkerCompleted resets to 0.
                If ListBox1.SelectedItems.Count Then
                    iplay = ListBox1.SelectedIndex
                End If
                BackPlay.RunWorkerAsync()
            End If
            PSong.Enabled = False
            PaSong.Enabled = True
        Else
            ' This runs on the UI thread. ReadToEnd returns only when ffplay closes its error
            ' stream, so the form is blocked until playback ends, and the check looks for ffplay's
            ' own error text.
            player.StartInfo.Arguments = "-i " & """" & ListBox1.SelectedItem & """"
            player.Start()
            Do
                Dim erreur As System.IO.StreamReader
                erreur = player.StandardError
                Dim sErr As String
                sErr = erreur.ReadToEnd()
                If sErr.Contains("Invalid data found") Then
                    Call MessageBox.Show("Impossible de lire le fichier : " & Path.GetFileName(ListBox1.SelectedItem), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Loop Until player.HasExited
        End If
    End Sub

    ''' <summary>
    ''' Space, + and - act only in playlist mode. Space clicks whichever of play or pause is
    ''' currently enabled. Delete, Backspace and Ctrl+A work in both modes.
    ''' </summary>
    Private Sub Listbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        If Playlist.Text = "Quitter Mode Playlist" Then
            If e.KeyCode = Keys.Space Then
                If PSong.Enabled Then
                    PSong.PerformClick()
                ElseIf PaSong.Enabled Then
                    PaSong.PerformClick()
                End If
            ElseIf e.KeyCode = Keys.Add Then
                plus.PerformClick()
            ElseIf e.KeyCode = Keys.Subtract Then
                moins.PerformClick()
            End If
        End If
        ' Remove takes out the first selected item, so the loop repeats until the selection is
        ' empty.
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
            While ListBox1.SelectedItems.Count > 0
                ListBox1.Items.Remove(ListBox1.SelectedItem)
            End While
        End If
        ' The test compares ModifierKeys with Keys.Control exactly, so Ctrl+Shift+A does not
        ' select all.
        If e.KeyCode = Keys.A And Control.ModifierKeys = Keys.Control Then
            Dim i As Integer
            For i = 0 To ListBox1.Items.Count - 1
                ListBox1.SetSelected(i, True)
            Next
        End If
        comboxbox2()
    End Sub

    Private Sub ListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
        ' When nothing is selected, the late-bound comparison with Nothing is false, so the
        ' context menu only opens over a selected item.
        If ListBox1.SelectedItem <> Nothing Then
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                info.Show(MousePosition)
            End If
        End If
    End Sub

    ''' <summary>
    ''' There is no Handles clause here, so this runs only if it is attached with AddHandler.
    ''' </summary>
    Private Sub Dest_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            server.Show(MousePosition)
        End If
    End Sub

    Private Sub mediainfo_Click(sender As Object, e As System.EventArgs) Handles mediainfo.Click
        videoinfo()
    End Sub

    Private Sub StructureGOP_Click(sender As Object, e As System.EventArgs) Handles StructureGOP.Click
        AnalyseGOP()
    End Sub

    Private Sub Eserver_click(sender As Object, e As System.EventArgs) Handles Eserver.Click
        ' An empty FTP setting opens the settings form instead of uploading. Otherwise the cancel
        ' flags are cleared before the upload worker starts.
        If Form7.FTP = Nothing Then
            Form7.Show()
            MessageBox.Show("Veuillez renseigner une adresse FTP ainsi que vos identifiants", "Envoi sur serveur FTP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            cancelled = False
            cancelftp = False
            comboxbox()
            cancelled = False
            cancelftp = False
            ' The worker must be idle here, because RunWorkerAsync throws
            ' InvalidOperationException on a busy worker.
            directupload.RunWorkerAsync()
        End If
    End Sub

    Private Sub showfolder_click(sender As Object, e As System.EventArgs) Handles showfolder.Click
        Try
            ' Process.Start on a folder path opens it in Explorer. Errors such as a missing folder
            ' or the "Identique à la source" text are swallowed.
            Process.Start(dest.Text)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each selected item is played in turn, and each ffplay run blocks the UI thread until the
    ''' player window is closed.
    ''' </summary>
    Private Sub Play_click(sender As Object, e As System.EventArgs) Handles Play.Click
        player.StartInfo.FileName = "FFMPEG\ffplay.exe"
        player.StartInfo.CreateNoWindow = True
        player.StartInfo.UseShellExecute = False
        player.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        player.StartInfo.RedirectStandardError = True
        Dim sErr As String
        For Each item In ListBox1.SelectedItems
            player.StartInfo.Arguments = "-i " & """" & item & """"
            player.Start()
            Do
                Dim erreur As System.IO.StreamReader
                erreur = player.StandardError
                sErr = erreur.ReadToEnd()
                If sErr.Contains("Invalid data found") Then
                    Call MessageBox.Show("Impossible de lire le fichier : " & Path.GetFileName(item), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Loop Until player.HasExited
        Next
    End Sub

    ''' <summary>
    ''' Entering playlist mode clears ComboBox1, shows the player controls and hides the status
    ''' strip. Leaving it restores the full layout and stops playback.
    ''' </summary>
    Private Sub Playlist_Click(sender As Object, e As System.EventArgs) Handles Playlist.Click
        If Playlist.Text = "Mode Playlist" Then
            ComboBox1.Text = ""
            ListBox1.Size = New Size(244, 182)
            PrSong.Visible = True
            PaSong.Visible = True
            PSong.Visible = True
            NSong.Visible = True
            plus.Visible = True
            moins.Visible = True
            Playing.Visible = True
            Random.Visible = True
            ' MinimumSize is set first so that assigning Size = MinimumSize snaps the form to
            ' exactly this size. Leaving playlist mode raises the minimum height to 586, so the
            ' form cannot be shrunk below the full layout.
            Me.MinimumSize = New Size(280, 328)
            StatusStrip1.Visible = False
            Me.Size = Me.MinimumSize
            Playlist.Text = "Quitter Mode Playlist"
        Else
            ListBox1.Size = New Size(244, 208)
            PrSong.Visible = False
            PaSong.Visible = False
            PSong.Visible = False
            NSong.Visible = False
            plus.Visible = False
            moins.Visible = False
            Playing.Visible = False
            Random.Visible = False
            Me.MinimumSize = New Size(280, 586)
            StatusStrip1.Visible = True
            Me.Size = Me.MinimumSize
            Playlist.Text = "Mode Playlist"
            ' Set before the kill, so the worker stops instead of starting the next item.
            StopPlay = 1
            Try
                player.Kill()
            Catch
            End Try
            ' These button states match what BackPlay_RunWorkerCompleted sets once the worker
            ' ends.
            PSong.Enabled = True
            PaSong.Enabled = False
        End If
    End Sub

    Private Sub cserver_click(sender As Object, e As System.EventArgs) Handles cserver.Click
        Form7.Show()
    End Sub

    Private Sub info_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles info.Opening
        Dim allow As Boolean = True
        ' UNZIP stays visible only when every selected path contains one of the archive
        ' extensions. The test is a plain case-sensitive substring match on the whole path.
        If ListBox1.SelectedItems.Count > 1 Then
            UNZIP.Text = "Décompresser les archives"
        Else
            UNZIP.Text = "Décompresser l'archive"
        End If
        For Each item In ListBox1.SelectedItems
            If item.contains(".zip") = False And item.contains(".rar") = False And item.contains(".7z") = False And item.contains(".iso") = False Then
                allow = False
            End If
        Next
        ' GOP analysis is offered only when exactly one item is selected.
        If ListBox1.SelectedItems.Count = 1 Then
            StructureGOP.Visible = True
        Else
            StructureGOP.Visible = False
        End If
        If allow = True Then
            UNZIP.Visible = True
        Else
            UNZIP.Visible = False
        End If
    End Sub

    Private Sub ZIP_Click(sender As Object, e As System.EventArgs) Handles ZIP.Click
        Me.Size = Me.MinimumSize
        cancelled = False
        comboxbox()
        BackgroundZIP.RunWorkerAsync()
    End Sub

    Private Sub UNZIP_Click(sender As Object, e As System.EventArgs) Handles UNZIP.Click
        Me.Size = Me.MinimumSize
        cancelled = False
        comboxbox()
        ' The target folder is chosen before the worker starts and is passed to it through the
        ' unzipfile field. Cancelling the dialog goes straight to termine with cancelled set.
        Dim dialog As New FolderBrowserDialog

        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            unzipfile = dialog.SelectedPath
            BackgroundUNZIP.RunWorkerAsync()
        Else
            cancelled = True
            termine()
        End If
    End Sub

    Private Sub OpenFolder_Click(sender As Object, e As System.EventArgs) Handles OpenFolder.Click
        ' Explorer's "/select," switch opens the parent folder with the file highlighted.
        ' SelectedItem must not be Nothing here, which holds when the menu was opened through
        ' ListBox1_MouseDown.
        Process.Start("explorer", "/select," & ListBox1.SelectedItem.ToString)
    End Sub

    Private Sub PSong_Click(sender As Object, e As System.EventArgs) Handles PSong.Click
        ' A busy worker means playback was paused, so the suspended player is resumed. Otherwise a
        ' new run starts at the selected item, or at iplay if nothing is selected.
        If BackPlay.IsBusy Then
            ResumeProcess(player)
        Else
            StopPlay = 0
            player.StartInfo.FileName = "FFMPEG\ffplay.exe"
            player.StartInfo.CreateNoWindow = True
            player.StartInfo.UseShellExecute = False
            player.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            If ListBox1.SelectedItems.Count Then
                iplay = ListBox1.SelectedIndex
            End If
            BackPlay.RunWorkerAsync()
        End If
        PSong.Enabled = False
        PaSong.Enabled = True
    End Sub
    Private Sub NSong_Click(sender As Object, e As EventArgs) Handles NSong.Click
        ' Killing ffplay ends the worker's WaitForExit, and its increment moves playback to the
        ' next item. When no worker is running, Kill throws and the error is ignored.
        ListBox1.ClearSelected()
        Try
            player.Kill()
        Catch
        End Try
        If BackPlay.IsBusy Then
            PSong.Enabled = False
            PaSong.Enabled = True
        End If
    End Sub
    Private Sub PrSong_Click(sender As Object, e As EventArgs) Handles PrSong.Click
        ' The worker adds 1 after the kill, so going back one item needs a step of two. For
        ' example, iplay 4 becomes 2 and the worker plays 3. The iplay >= 1 guard keeps the lowest
        ' result at -1, which becomes 0.
        If iplay >= 1 Then
            ListBox1.ClearSelected()
            iplay = iplay - 2 'Retour de deux éléments
            Try
                player.Kill()
            Catch
            End Try
            If BackPlay.IsBusy Then
                PSong.Enabled = False
                PaSong.Enabled = True
            End If
        End If
    End Sub
    Private Sub PaSong_Click(sender As Object, e As EventArgs) Handles PaSong.Click
        ' This pairs with ResumeProcess in PSong_Click. The worker stays blocked in WaitForExit
        ' while the process is suspended.
        SuspendProcess(player)
        PSong.Enabled = True
        PaSong.Enabled = False
    End Sub

    Private Sub BackPlay_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackPlay.DoWork
        Dim waveinfo() As String
        Dim aleatoire As Integer
        Dim audio As String
        ' The worker reads ListBox1 directly, so cross-thread checks are turned off here; changes
        ' to ListBox1 and Playing go through Invoke.
        Control.CheckForIllegalCrossThreadCalls = False
' The GoTo at the end jumps back here for the next item.
Boucle:
        If Random.Checked Then
            Randomize()
            ' Rnd returns a value in [0,1), so the index falls in 0 to Count-1. For example, with
            ' 5 items and Rnd = 0.73, the result is Int(3.65) = 3. The later iplay + 1 ends the
            ' loop once the random pick is the last item.
            aleatoire = Int(Rnd() * ListBox1.Items.Count)
            iplay = aleatoire
        End If
        audio = "-i " & """" & ListBox1.Items(iplay) & """"
        objdata.StartInfo.Arguments = audio
        data()
        ' duree is read right after data() returns. Its first comma-separated field is the length
        ' used for the fade-out.
        waveinfo = duree.Split(",")
        ' -autoexit makes ffplay quit at the end of the file so WaitForExit returns, and -nodisp
        ' plays audio without a window. For example, with a length of 185 the filter fades in over
        ' the first second and fades out from 184 to 185.
        player.StartInfo.Arguments = "-i " & """" & ListBox1.Items(iplay) & """" & " -autoexit -nodisp -af " & """" & "afade=t=in:ss=0:d=1,afade=t=out:st=" & waveinfo(0) - 1 & ":d=1" & """"
        ' sel copies iplay so the Invoke lambdas use this item even if a button changes iplay
        ' meanwhile.
        Dim sel As Integer = iplay
        Me.Invoke(New MethodInvoker(Sub()
                                        ListBox1.ClearSelected()
                                        ListBox1.SetSelected(sel, True)
                                    End Sub))
        ' Nothing reads the error stream while this thread waits, so it is left unredirected.
        player.StartInfo.RedirectStandardError = False
        player.Start()
        Me.Invoke(New MethodInvoker(Sub() Playing.Text = Path.GetFileName(ListBox1.Items(sel))))
        ' The wait ends when the file finishes, or when NSong, PrSong, a double-click, leaving
        ' playlist mode or closing the form kills ffplay.
        player.WaitForExit()
        If StopPlay = 1 Then Exit Sub
        iplay = iplay + 1
        ' The loop ends once iplay reaches the item count, which is past the last item.
        If iplay <> ListBox1.Items.Count Then GoTo Boucle
    End Sub

    Private Sub BackPlay_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackPlay.RunWorkerCompleted
        Playing.Text = "Aucun titre en écoute"
        PSong.Enabled = True
        PaSong.Enabled = False
        ' Resetting iplay makes the next run start at the top of the list unless an item is
        ' selected.
        iplay = 0
    End Sub

    Private Sub parcourir_Click(sender As Object, e As System.EventArgs) Handles parcourir.Click
        Dim browse As New OpenFileDialog
        browse.RestoreDirectory = True
        browse.Multiselect = True
        browse.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        browse.Title = "Importer les éléments"
        browse.Filter = "Tous les fichiers|*.*|" & "*.mp3|*.mp3|" & "*.wav|*.wav|" & "*.avi|*.avi|" & "*.mp4|*.mp4|" & "*.mov|*.mov|" & "*.mkv|*.mkv|" & "*.mts|*.mts|" & "*.mxf|*.mxf|" & "*.mpg|*.mpg|" & "*.jpg|*.jpg|" & "*.png|*.png|" _
                    & "*.tif|*.tif|" & "*.cr2|*.cr2|" & "*.nef|*.nef"
        If browse.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' AddRange adds every chosen path, including ones already in the list.
            ListBox1.Items.AddRange(browse.FileNames)
            comboxbox2()
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        ' And binds tighter than Or, so this reads as (H.264 and a non-empty list) or (H.265 and a
        ' non-empty list).
        If ComboBox1.Text = "H.264" And ListBox1.Items.Count <> 0 Or ComboBox1.Text = "H.265" And ListBox1.Items.Count <> 0 Then
            Form2.calcul()
        End If
        ClicDroit.SetToolTip(ListBox1, "Clic-droit disponible...")
        ClicDroit.Active = True
    End Sub
    Private Sub ListBox1_MouseLeave(sender As Object, e As EventArgs) Handles ListBox1.MouseLeave
        ClicDroit.Active = False
    End Sub
    Private Sub dest_MouseMove(sender As Object, e As MouseEventArgs) Handles dest.MouseMove
        ClicDroit.Active = True
    End Sub
    Private Sub dest_MouseLeave(sender As Object, e As EventArgs) Handles dest.MouseLeave
        ClicDroit.Active = False
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text = "H.264" And ListBox1.Items.Count <> 0 Or ComboBox1.Text = "H.265" And ListBox1.Items.Count <> 0 Then
            Form2.calcul()
        End If
        ' Web vidéo and CD RIP clear CheckBox3 first, so the test further down always sends their
        ' output to the desktop.
        If CheckBox3.Checked = True And ComboBox1.Text = "Web vidéo" Or CheckBox3.Checked = True And ComboBox1.Text = "CD RIP" Then CheckBox3.Checked = False
        ' In other modes, an unchecked CheckBox3 resets the destination to the source folder.
        If ComboBox1.Text <> "Web vidéo" And ComboBox1.Text <> "CD RIP" And CheckBox3.Checked = False Then dest.Text = "Identique à la source"
        If dest.Text = "Identique à la source" Then CheckBox3.Checked = False
        If ComboBox1.Text = "Web vidéo" Or ComboBox1.Text = "CD RIP" Then
            If showdestination = 1 Then
                CheckBox2.Checked = False
                showdestination = 1
            Else
                CheckBox2.Checked = False
            End If
        Else
            ' CheckBox2 is re-checked in other modes only when showdestination is non-zero.
            If showdestination <> Nothing Then CheckBox2.Checked = True
        End If
        If CheckBox3.Checked = False And ComboBox1.Text = "Web vidéo" Or CheckBox3.Checked = False And ComboBox1.Text = "CD RIP" Then
            dest.Text = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        End If
        If ComboBox1.Text = "Timelapse" Then
            Form2.vaudio.Enabled = False
        ElseIf Form2.audio = Nothing Then
            Form2.vaudio.Enabled = True
        End If
        ' These modes hide and disable all destination controls.
        If ComboBox1.Text = "Loudness & True Peak" Or ComboBox1.Text = "DVD" Or ComboBox1.Text = "DVD RIP" Or ComboBox1.Text = "Détection de scènes" Or ComboBox1.Text = "Bout à Bout" Then
            CheckBox2.Enabled = False
            CheckBox3.Enabled = False
            destination.Enabled = False
            dest.Visible = False
        Else
            CheckBox2.Enabled = True
            CheckBox3.Enabled = True
            destination.Enabled = True
            dest.Visible = True
        End If
        comboxbox2()
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim i As Integer
        ' ComboBox2 acts as an extension filter, except when it reads "aucun" or in the excluded
        ' modes. Its text must include the leading dot to match GetExtension.
        If ComboBox2.Text <> "aucun" And Not ComboBox1.Text.Contains("ffmpeg") And Not ComboBox1.Text.Contains("H.264") And Not ComboBox1.Text.Contains("H.265") And ComboBox1.Text <> "DV PAL" And ComboBox1.Text <> "DVD RIP" And ComboBox1.Text <> "Normalisation Audio" Then
            Try
                ' After a removal, i steps back one so the increment revisits the same index. For
                ' example, with a.mp3 and b.wav and the filter ".mp3", i goes 0→1, b.wav is
                ' removed, i goes back to 0 and then to 1, which equals Count, so the loop stops.
                ' An empty list throws on SetSelected(0), and the Catch ends the filtering.
                Do
                    ListBox1.ClearSelected()
                    ListBox1.SetSelected(i, True)
                    If Path.GetExtension(ListBox1.Items(i)).ToLower <> ComboBox2.Text Then
                        ListBox1.Items.RemoveAt(i)
                        i = i - 1
                    End If
                    i = i + 1
                Loop Until i = ListBox1.Items.Count
            Catch
            End Try
        End If
    End Sub
End Class
End Namespace

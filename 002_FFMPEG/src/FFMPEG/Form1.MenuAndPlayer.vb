' Handles the form's menu and button actions: FTP upload, opening the destination, previewing
' files in ffplay, a playlist mode, archive compression and extraction, file import, and the
' destination and filter rules tied to the two combo boxes. Long jobs go to background workers
' (directupload, BackgroundZIP, BackgroundUNZIP, BackPlay) after cancelled is reset and
' comboxbox() is called. Playlist playback shares the player process, the track index iplay and
' the StopPlay flag between the UI thread and BackPlay. The buttons only move iplay or suspend,
' resume or kill player, and the worker loop reacts when player exits.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Shell.PropertySystem
Imports System.Security.Permissions
Imports System.Runtime.InteropServices

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

#Region " Player "

    Private Sub Eserver_click(sender As System.Object, e As System.EventArgs) Handles Eserver.Click
        ' Without FTP details in Form7 the upload is not started; Form7 is opened so they can be
        ' entered first.
        If Form7.FTP = Nothing Then
            Form7.Show()
            MessageBox.Show("Veuillez renseigner une adresse FTP ainsi que vos identifiants", "Envoi sur serveur FTP", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            cancelled = False
            cancelftp = False
            comboxbox()
            cancelled = False
            cancelftp = False
            directupload.RunWorkerAsync()
        End If
    End Sub

    Private Sub showfolder_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showfolder.Click
        ' dest may also hold an FTP address; a text that cannot be opened is ignored.
        Try
            Process.Start(dest.Text)
        Catch
        End Try
    End Sub

    Private Sub Play_click(sender As Object, e As EventArgs) Handles Play.Click
        player.StartInfo.FileName = "FFMPEG\ffplay.exe"
        player.StartInfo.CreateNoWindow = True
        player.StartInfo.UseShellExecute = False
        player.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        player.StartInfo.RedirectStandardError = True
        ' Each selected file is played in turn: ReadToEnd returns only when ffplay closes its
        ' error stream, so the next file starts after the previous player has exited.
        For Each l As Object In ListBox1.SelectedItems
            player.StartInfo.Arguments = "-i " & ControlChars.Quote & l & ControlChars.Quote
            player.Start()

            Do
                Dim sortieerreur As StreamReader = player.StandardError
                Dim erreur As String = sortieerreur.ReadToEnd()
                ' The whole error output is checked at once, so an unreadable file gives a single
                ' message after ffplay has closed.
                If erreur.Contains("Invalid data found") Then
                    MessageBox.Show("Impossible de lire le fichier : " & Path.GetFileName(l), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Loop Until player.HasExited
        Next
    End Sub
#End Region
#Region " Playlist "
    Private Sub Playlist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Playlist.Click
        ' The button's own text holds the mode, so both branches must keep swapping it between
        ' these exact strings.
        If Playlist.Text = "Mode Playlist" Then

            ListBox1.Size = New Size(244, 182)
            PrSong.Visible = True
            PaSong.Visible = True
            PSong.Visible = True
            NSong.Visible = True
            plus.Visible = True
            moins.Visible = True
            Playing.Visible = True
            Random.Visible = True
            ' The smaller minimum size and hidden status strip give the compact playlist layout;
            ' Form2 is closed and settings disabled while in this mode.
            Me.MinimumSize = New Size(288, 359)
            StatusStrip1.Visible = False
            Me.Size = Me.MinimumSize
            Form2.Close()
            settings.Text = "Paramètres >>"
            settings.Enabled = False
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
            Me.MinimumSize = New Size(288, 624)
            StatusStrip1.Visible = True
            Me.Size = Me.MinimumSize
            settings.Enabled = True
            Playlist.Text = "Mode Playlist"
            StopPlay = 1
            ' Kill throws when no player process is running; that case is ignored.
            Try
                player.Kill()
            Catch
            End Try
            ' Buttons return to the stopped state, as BackPlay_RunWorkerCompleted also sets them
            ' when the loop ends.
            PSong.Enabled = True
            PaSong.Enabled = False
        End If
    End Sub
#End Region
#Region " Serveur "
    Private Sub cserver_click(sender As System.Object, e As System.EventArgs) Handles cserver.Click
        Form7.Show()
    End Sub

#End Region

#Region " Info "
    Private Sub info_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles info.Opening
        Dim iszip2 As Boolean = True
        If ListBox1.SelectedItems.Count > 1 Then
            UNZIP.Text = "Décompresser les archives"
        Else
            UNZIP.Text = "Décompresser l'archive"
        End If

        ' The unzip entry stays visible only if every selected path contains one of these
        ' extensions anywhere in it; the test is case-sensitive, so ".ZIP" does not count, and
        ' with nothing selected iszip2 stays True.
        For Each d As Object In ListBox1.SelectedItems
            If d.contains(".zip") = False And d.contains(".rar") = False And d.contains(".7z") = False And d.contains(".iso") = False Then
                iszip2 = False
            End If
        Next


        If iszip2 = True Then
            UNZIP.Visible = True
        Else
            UNZIP.Visible = False
        End If

    End Sub

    Private Sub ZIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZIP.Click
        ' Shrinks the form and closes Form2 before BackgroundZIP works on the list.
        Me.Size = Me.MinimumSize
        Form2.Close()
        cancelled = False
        comboxbox()
        BackgroundZIP.RunWorkerAsync()
    End Sub

    Private Sub UNZIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UNZIP.Click
        Me.Size = Me.MinimumSize
        Form2.Close()
        cancelled = False
        comboxbox()
        Dim FBD As New FolderBrowserDialog
        ' The chosen folder goes into unzipfile for BackgroundUNZIP; cancelling the dialog marks
        ' the job cancelled and calls termine() instead of starting the worker.
        If FBD.ShowDialog = DialogResult.OK Then
            unzipfile = FBD.SelectedPath
            BackgroundUNZIP.RunWorkerAsync()
        Else
            cancelled = True
            termine()
        End If
    End Sub
#End Region

#Region " Song Player "
    Private Sub PSong_Click(sender As System.Object, e As System.EventArgs) Handles PSong.Click
        ' A busy BackPlay means the current track was paused by PaSong, so the suspended player is
        ' resumed rather than a new loop started.
        If BackPlay.IsBusy Then
            'resume
            ResumeProcess(player)
        Else

            ' StopPlay is cleared so a 1 left from leaving playlist mode does not stop the new
            ' loop after its first track.
            StopPlay = 0

            player.StartInfo.FileName = "FFMPEG\ffplay.exe"
            player.StartInfo.CreateNoWindow = True
            player.StartInfo.UseShellExecute = False
            player.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            ' Error output is not redirected here, since nothing reads it while BackPlay waits on
            ' the player.
            player.StartInfo.RedirectStandardError = False

            ' With no selection iplay keeps its value, which BackPlay_RunWorkerCompleted resets to
            ' 0, so playback then starts at the first item.
            If ListBox1.SelectedItems.Count <> 0 Then
                iplay = ListBox1.SelectedIndex
            End If
            BackPlay.RunWorkerAsync()
        End If
        PSong.Enabled = False
        PaSong.Enabled = True
    End Sub

    Private Sub NSong_Click(sender As System.Object, e As System.EventArgs) Handles NSong.Click
        ListBox1.ClearSelected()

        ' Killing player makes WaitForExit in BackPlay return, and the loop then adds 1 to iplay,
        ' so this skips to the next item.
        Try
            player.Kill()
        Catch
        End Try

        If BackPlay.IsBusy Then
            PSong.Enabled = False
            PaSong.Enabled = True
        End If

    End Sub

    Private Sub PrSong_Click(sender As System.Object, e As System.EventArgs) Handles PrSong.Click

        ' Subtracting 2 offsets the +1 the BackPlay loop applies after the killed player exits:
        ' iplay 3 becomes 1, then 2, the previous item. At iplay 0 nothing happens.
        If iplay >= 1 Then
            ListBox1.ClearSelected()

            iplay = iplay - 2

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

    Private Sub PaSong_Click(sender As System.Object, e As System.EventArgs) Handles PaSong.Click

        'pause
        SuspendProcess(player)

        PSong.Enabled = True
        PaSong.Enabled = False

    End Sub

    Private Sub BackPlay_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackPlay.DoWork

        ' Lets this worker read ListBox1 and Random directly instead of raising cross-thread
        ' exceptions; changes to ListBox1 and Playing go through Invoke.
        CheckForIllegalCrossThreadCalls = False

        Do

            ' When Random is checked the index is replaced on each pass by Int(Rnd() * Count),
            ' giving 0 to Count - 1; with 5 items and Rnd 0.83 it is Int(4.15) = 4. Since the loop
            ' still stops when iplay + 1 equals Count, a random pick of the last item ends
            ' playback.
            If Random.Checked = True Then
                Randomize()
                Dim carte As Integer = Int(Rnd() * ListBox1.Items.Count)
                iplay = carte
            End If


            Dim arg As String = "-i " & ControlChars.Quote & ListBox1.Items(iplay) & ControlChars.Quote
            ' objdata probes the current item through data(); the first comma-separated field of
            ' duree is then used as the track length in seconds.
            objdata.StartInfo.Arguments = arg
            data()

            Dim dataduree() As String = duree.Split(",")

            ' The filter fades in over the first second and out over the last: a duration of 200
            ' gives afade out at st=199 with d=1. -autoexit makes ffplay quit at the end so
            ' WaitForExit returns, and -nodisp keeps it windowless.
            player.StartInfo.Arguments = "-i " & ControlChars.Quote & ListBox1.Items(iplay) & ControlChars.Quote & " -autoexit -nodisp -af " & ControlChars.Quote & "afade=t=in:ss=0:d=1,afade=t=out:st=" & (CDbl(dataduree(0)) - 1) & ":d=1" & ControlChars.Quote
            ' sel fixes the index for the invoked lambdas, since the buttons can change iplay on
            ' the UI thread while this track plays.
            Dim sel As Integer = iplay
            Me.Invoke(New MethodInvoker(Sub()
                                            ListBox1.ClearSelected()
                                            ListBox1.SetSelected(sel, True)
                                        End Sub))
            player.Start()

            Me.Invoke(New MethodInvoker(Sub() Playing.Text = Path.GetFileName(ListBox1.Items(sel))))

            player.WaitForExit()

            ' StopPlay is set to 1 only when leaving playlist mode, before the player is killed.
            ' This makes the loop stop instead of moving to the next track.
            If StopPlay = 1 Then
                Exit Do
            End If

            ' Moves to the next item; the loop ends once iplay reaches the item count, that is
            ' after the last item.
            iplay = iplay + 1
        Loop Until iplay = ListBox1.Items.Count

    End Sub

    Private Sub BackPlay_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackPlay.RunWorkerCompleted

        ' Runs after the loop exits, whether at the end of the list or through StopPlay; iplay
        ' goes back to 0 for the next start.
        Playing.Text = "Aucun titre en écoute"
        PSong.Enabled = True
        PaSong.Enabled = False
        iplay = 0

    End Sub
#End Region

#Region "ParcourirFichiers"

    Private Sub parcourir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles parcourir.Click
        Dim parcourirfile As New OpenFileDialog
        With parcourirfile

            .RestoreDirectory = True
            .Multiselect = True
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Title = "Importer les éléments"
            .Filter = "Tous les fichiers|*.*|*.mp3|*.mp3|*.wav|*.wav|*.avi|*.avi|*.mp4|*.mp4|*.mov|*.mov|*.mkv|*.mkv|*.mts|*.mts|*.mxf|*.mxf|*.mpg|*.mpg|*.jpg|*.jpg|*.png|*.png|*.tif|*.tif|*.cr2|*.cr2|*.nef|*.nef"

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' All chosen paths are appended as they are, so a file already in the list is
                ' added again; comboxbox2() then runs on the changed list.
                ListBox1.Items.AddRange(parcourirfile.FileNames)
                comboxbox2()
            End If
        End With
    End Sub


#End Region


#Region "destination : boutons"
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        'si combobox1="web vidéo" alors bouton destination = false
        If CheckBox3.Checked = True And ComboBox1.Text = "Web vidéo" Or CheckBox3.Checked = True And ComboBox1.Text = "CD RIP" Then
            CheckBox3.Checked = False
        End If

        'si aucun est selectionnée alors destination ="identique à la source"
        If ComboBox1.Text <> "Web vidéo" And ComboBox1.Text <> "CD RIP" And CheckBox3.Checked = False Then
            dest.Text = "Identique à la source"
        End If

        If dest.Text = "Identique à la source" Then
            CheckBox3.Checked = False
        End If


        ' Both inner branches uncheck CheckBox2 for these two modes; for other modes it is checked
        ' again only when showdestination differs from Nothing.
        If ComboBox1.Text = "Web vidéo" Or ComboBox1.Text = "CD RIP" Then
            If showdestination = 1 Then
                CheckBox2.Checked = False
                showdestination = (1)
            Else
                CheckBox2.Checked = False
            End If
        ElseIf showdestination <> Nothing Then
            CheckBox2.Checked = True
        End If

        ' For Web vidéo and CD RIP, CheckBox3 has already been unchecked by the first test, so the
        ' destination becomes the Desktop.
        If CheckBox3.Checked = False And ComboBox1.Text = "Web vidéo" Or CheckBox3.Checked = False And ComboBox1.Text = "CD RIP" Then
            dest.Text = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        End If


        ' Timelapse turns off Form2's audio controls; other modes turn them back on only when
        ' Form2.audio is Nothing.
        If ComboBox1.Text = "Timelapse" Then
            Form2.vaudio.Enabled = False
            Form2.Button5.Enabled = False
        Else

            If Form2.audio = Nothing Then
                Form2.vaudio.Enabled = True
                Form2.Button5.Enabled = True
            End If

        End If

        ' These modes take no chosen destination, so the destination controls are disabled and
        ' dest hidden.
        If ComboBox1.Text = "Loudness & True Peak" Or ComboBox1.Text = "DVD" Or ComboBox1.Text = "DVD RIP" Or ComboBox1.Text = "StoryBoard" Or ComboBox1.Text = "Bout à Bout" Then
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

        'comboxbox
        comboxbox2()

    End Sub

#End Region

#Region "Mp3"
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Filtering by extension is skipped when ComboBox2 is aucun and for the modes named here.
        If ComboBox2.Text <> "aucun" And Not ComboBox1.Text.Contains("ffmpeg") And Not ComboBox1.Text.Contains("H.264") And Not ComboBox1.Text.Contains("H.265") And ComboBox1.Text <> "DV PAL" And ComboBox1.Text <> "DVD RIP" And ComboBox1.Text <> "Normalisation Audio" Then
            ' An empty list makes SetSelected(0) throw at once; the Catch then leaves the list
            ' unchanged.
            Try
                Dim numero As Integer
                ' numero starts at 0; after a removal it is stepped back so the item that moved
                ' into that index is tested next. With a.mp3, b.wav, c.mp3 and .mp3 chosen, b.wav
                ' is removed and c.mp3 is then checked at index 1.
                Do
                    ListBox1.ClearSelected()
                    ListBox1.SetSelected(numero, True)

                    ' An item is kept only when its lowercased extension, dot included, equals
                    ' ComboBox2.Text exactly.
                    If Path.GetExtension(ListBox1.Items(numero)).ToLower <> ComboBox2.Text Then
                        ListBox1.Items.RemoveAt(numero)
                        numero = numero - 1
                    End If

                    numero = numero + 1
                Loop Until numero = ListBox1.Items.Count

            Catch

            End Try
        End If
    End Sub

#End Region

End Class
End Namespace

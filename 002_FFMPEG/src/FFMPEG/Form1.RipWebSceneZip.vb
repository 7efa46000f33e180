' Runs five background jobs for the main form: ripping a DVD title to MP4, ripping audio CD tracks
' to WAV, downloading a web video with optional audio conversion, extracting scene-change
' thumbnails, and adding selected files to a ZIP archive. Each DoWork handler reads controls and
' other forms' fields, builds a command line into a process's StartInfo.Arguments, and then calls
' a helper or starts that process. The shared cancelled flag is checked after these steps and
' stops the job. The CD, web and ZIP jobs work in a hidden temporary subfolder that they delete
' afterwards, while the scene job keeps its folder as thumbnails. Each RunWorkerCompleted handler
' calls termine and shows a success message only when nothing was cancelled.
Imports System.Runtime.InteropServices
Imports System.IO
Imports DevComponents.DotNetBar
Imports System.Drawing
Imports System.Threading
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.IO.Path
Imports Microsoft.WindowsAPICodePack.Shell
Imports System.Media
Imports System.Math

Namespace FFMPEG
Partial Public Class Form1

#Region "RIP"

    Private Sub rip_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles rip.DoWork
        ' Turned off so this worker thread can set control properties such as boxencode directly;
        ' with it on, those cross-thread accesses throw while debugging.
        Control.CheckForIllegalCrossThreadCalls = False
        boxencode.ForeColor = Color.DarkGray
        boxencode.Text = "Vérification du disque"
        ' Polls every 100 ms until both drive and disk have been set; there is no timeout.
        Do
            Thread.Sleep(100)
        Loop Until drive <> Nothing And disk <> Nothing

        ' Repeats closes and checkdisk until check becomes True; cancelled is only examined after
        ' this loop ends.
        Do : closes() : checkdisk() : Loop Until check

        If cancelled Then
            Exit Sub
        Else

            ComboBox1.Enabled = False
            demarrer.Enabled = False

            ' drive is both the displayed name and the root of the VIDEO_TS path, so it must end
            ' with a separator, e.g. "D:\" gives "D:\VIDEO_TS".
            Dim dvdtitle As String = drive
            Dim inputini As String = drive & "VIDEO_TS"

            Dim dlg As New SaveFileDialog
            dlg.RestoreDirectory = True
            dlg.ShowHelp = True
            dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            dlg.Title = "Sauvegarde fichier"
            dlg.Filter = "Tous les fichiers|*.*"

            Dim finaloutput As String

            ' The dialog is shown through Me.Invoke so it runs on the UI thread with the form as
            ' owner, and its DialogResult is handed back to this worker.
            If CType(Me.Invoke(New Func(Of DialogResult)(Function() dlg.ShowDialog(Me))), DialogResult) = Windows.Forms.DialogResult.OK Then

                ' ".mp4" is always appended, so choosing "film.mp4" produces "film.mp4.mp4".
                finaloutput = dlg.FileName & ".mp4"
            Else
                cancelled = True
                Exit Sub
            End If

            Dim outputfile As String = finaloutput
            ' The overwrite check uses the name with the added extension; No cancels before any
            ' encoding, and Yes resets cancelled to Nothing, which is False for a Boolean.
            If File.Exists(finaloutput) Then
                Dim result As System.Windows.Forms.DialogResult
                result = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & outputfile & " existe déjà", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If result = Windows.Forms.DialogResult.No Then
                    cancelled = True
                    Exit Sub
                ElseIf result = Windows.Forms.DialogResult.Yes Then
                    cancelled = Nothing
                End If
            End If

            ' Converts Form3's hour, minute and second fields to seconds, e.g. 1, 2, 3 gives 3600
            ' + 120 + 3 = 3723, kept as the text "3723"; start4 and length4 are not summed but
            ' must be set for the range to apply.
            Dim start As String = Form3.start1 * 3600 + Form3.start2 * 60 + Form3.start3
            Dim length As String = Form3.length1 * 3600 + Form3.length2 * 60 + Form3.length3

            Dim timesetting As String

            ' A full range needs all eight Form3 fields set; with only the four start fields set
            ' just a start offset is passed; otherwise no time options are added and the whole
            ' title is encoded.
            If Form3.start1 <> Nothing And Form3.start2 <> Nothing And Form3.start3 <> Nothing And Form3.start4 <> Nothing _
                And Form3.length1 <> Nothing And Form3.length2 <> Nothing And Form3.length3 <> Nothing And Form3.length4 <> Nothing Then
                timesetting = " --start-at duration:" & start & " --stop-at duration:" & length & ""
            ElseIf Form3.start1 <> Nothing And Form3.start2 <> Nothing And Form3.start3 <> Nothing And Form3.start4 <> Nothing Then
                timesetting = " --start-at duration:" & start & ""
            Else
                timesetting = Nothing
            End If

            ' The title number comes from ComboBox2 with the "N° " prefix stripped, e.g. "N° 3"
            ' becomes "3"; the time options go last so they can be empty.
            Dim paras As String = "-i " & Chr(34) & inputini & Chr(34) & " --deinterlace=0:-1:0 -t " & ComboBox2.Text.Replace("N° ", "") _
                                  & " -e x264 -b 20000 -f mp4 -E copy:aac -o " & Chr(34) & finaloutput & Chr(34) & timesetting

            objrip.StartInfo.Arguments = paras
            boxencode.Text = "DVD en cours : " & dvdtitle
            ' After ripdvd returns, a cancellation deletes the partial MP4; any exception from the
            ' rip or the delete is swallowed and flow continues to the upload check.
            Try : ripdvd()
                If cancelled Then : My.Computer.FileSystem.DeleteFile(finaloutput) : Exit Sub
                End If
            Catch : End Try

            ' The path is handed to upload through uploadfile, and this worker polls every 100 ms
            ' until uploadfile is cleared, so the completion handler does not run while the upload
            ' is still going.
            If Form7.FTP <> Nothing And Not cancelled Then
                uploadfile = finaloutput
                upload()
                Do : Thread.Sleep(100) : Loop Until uploadfile = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs after DoWork returns; a set cancelftp also suppresses the success text.
    ''' </summary>
    Private Sub rip_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles rip.RunWorkerCompleted
        termine()
        If Not cancelled And Not cancelftp Then
            boxencode.Text = "Récupération du DVD terminé !"
        End If
    End Sub

#End Region

#Region "Ripcd"

    Private Sub ripcd_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ripcd.DoWork

        Control.CheckForIllegalCrossThreadCalls = False
        boxencode.ForeColor = Color.DarkGray
        boxencode.Text = "Vérification du disque"
        Do
            Thread.Sleep(100)
        Loop Until drive <> Nothing And disk <> Nothing

        Do : closes() : checkdisk() : Loop Until check

        If cancelled Then
            Exit Sub
        Else

            ' TempFolderName is given the destination folder, and the hidden subfolder created
            ' there receives each WAV before it is moved into dest.Text.
            Dim finalfolder As String = dest.Text
            Dim mydirectory As New IO.DirectoryInfo(finalfolder)
            Dim tempname As String = TempFolderName(finalfolder)
            mydirectory.CreateSubdirectory(tempname)

            Dim output As String = finalfolder & "\" & tempname & "\"
            Dim di As New IO.DirectoryInfo(output)
            di.Attributes = IO.FileAttributes.Hidden

            Try
                ' An empty Form9.selectedtrack after the dialog means no choice, which cancels and
                ' removes the temporary folder; "Tous" selects every track and any other value is
                ' one track number.
                tracksaudio()
                Form9.ShowDialog()
                If Form9.selectedtrack = Nothing Then
                    cancelled = True
                    My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Exit Sub
                End If

                Dim sortiewav As String
                Dim cpt As Integer = 0
                ' cpt counts up from 1 and restant counts down, e.g. with tracks = 12 the first
                ' pass shows "12 sur 12" and the last shows "1 sur 12".
                Dim restant As Integer = 1 + tracks

                If Form9.selectedtrack = "Tous" Then
                    ' The loop ends once cpt reaches tracks or Form2.inout becomes set.
                    Do
                        cpt += 1
                        restant -= 1
                        Dim t As String = cpt
                        Dim tr As String = restant
                        tempsrestant.Visible = True
                        tempsrestant.Text = "Titre(s) restant(s) : " & tr & " sur " & tracks
                        ' Pads single digits, so track 7 gives "Titre_07.wav" and track 12 gives
                        ' "Titre_12.wav".
                        If cpt < 10 Then
                            boxencode.Text = "En cours : " & drive & "Titre_0" & t & ".wav"
                            sortiewav = "Titre_0" & t & ".wav"
                        Else
                            boxencode.Text = "En cours : " & drive & "Titre_" & t & ".wav"
                            sortiewav = "Titre_" & t & ".wav"
                        End If

                        ' No deletes the temporary folder and cancels the whole job; Yes deletes
                        ' the old file because the later File.Move throws when the target already
                        ' exists.
                        If File.Exists(dest.Text & "\" & sortiewav) Then
                            Dim result As System.Windows.Forms.DialogResult
                            result = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & sortiewav & " existe déjà", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                            If result = Windows.Forms.DialogResult.No Then
                                My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                                cancelled = True
                                Exit Sub
                            ElseIf result = Windows.Forms.DialogResult.Yes Then
                                My.Computer.FileSystem.DeleteFile(dest.Text & "\" & sortiewav)
                                cancelled = Nothing
                            End If
                        End If

                        ' Writes the WAV inside the temporary folder for track t, reading from
                        ' device disk.
                        objripcd.StartInfo.Arguments = "-H -t " & t & " " & Chr(34) & output & sortiewav & Chr(34) & " -max -no-infofile -device " & disk
                        ripaudio()
                        ' Exit Do skips the move but still reaches the folder opening and
                        ' temporary folder deletion after the loop.
                        If cancelled Then
                            Exit Do
                        Else
                            Dim outputfile As New IO.DirectoryInfo(output)

                            ' Moves every file in the temporary folder, not only the WAV, into the
                            ' final folder after each track.
                            For Each outputfiles As IO.FileInfo In outputfile.GetFiles

                                File.Move(outputfiles.FullName, (Combine(finalfolder, outputfiles.Name)))

                            Next outputfiles
                        End If

                    Loop Until cpt = tracks Or Form2.inout <> Nothing

                Else
                    Dim selectedtitle As String = Form9.selectedtrack
                    Dim selectedvalue As String = Form9.selectedtrack
                    tempsrestant.Visible = True
                    tempsrestant.Text = "Titre(s) restant(s) : 1 sur 1"
                    ' Val parses the selection only for the padding test, e.g. "3" gives
                    ' "Titre_03.wav"; the raw text is used in the name and after -t.
                    If Val(selectedtitle) < 10 Then
                        boxencode.Text = "En cours : " & drive & "Titre_0" & selectedtitle & ".wav"
                        sortiewav = "Titre_0" & selectedtitle & ".wav"
                    Else
                        boxencode.Text = "En cours : " & drive & "Titre_" & selectedtitle & ".wav"
                        sortiewav = "Titre_" & selectedtitle & ".wav"
                    End If

                    If File.Exists(dest.Text & "\" & sortiewav) Then
                        Dim result As System.Windows.Forms.DialogResult
                        result = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & sortiewav & " existe déjà", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                        If result = Windows.Forms.DialogResult.No Then
                            My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                            cancelled = True
                            Exit Sub
                        ElseIf result = Windows.Forms.DialogResult.Yes Then
                            My.Computer.FileSystem.DeleteFile(dest.Text & "\" & sortiewav)
                            cancelled = Nothing
                        End If
                    End If

                    objripcd.StartInfo.Arguments = "-H -t " & selectedtitle & " " & Chr(34) & output & sortiewav & Chr(34) & " -max -no-infofile -device " & disk
                    ripaudio()
                    If cancelled Then
                        Exit Sub
                    Else
                        Dim outputfile As New IO.DirectoryInfo(output)

                        For Each outputfiles As IO.FileInfo In outputfile.GetFiles

                            File.Move(outputfiles.FullName, (Combine(finalfolder, outputfiles.Name)))

                        Next outputfiles
                    End If
                End If

                ' Opens the destination folder in the shell once ripping has succeeded.
                If CheckBox2.Checked Then
                    System.Diagnostics.Process.Start(dest.Text)
                End If
                ' Removes the hidden temporary folder, which is empty by now since its files were
                ' moved out.
                My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)

            Catch
                ' Any exception in the rip sequence cancels the job, reports it and removes the
                ' temporary folder.
                cancelled = True
                MessageBox.Show("Problème de récupération", "Erreur CD", MessageBoxButtons.OK, MessageBoxIcon.Error)
                My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End Try

        End If

    End Sub

    Private Sub ripcd_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ripcd.RunWorkerCompleted
        termine()
        If Not cancelled And Not cancelftp Then
            boxencode.Text = "Récupération du CD terminé !"
        End If
    End Sub

#End Region

#Region "YouTube Downloader"

    Private Sub youtube_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles youtube.DoWork
        Control.CheckForIllegalCrossThreadCalls = False
        boxencode.ForeColor = Color.DarkGray
        Form6.ShowDialog()

        ' buttonweb = 1 means the user confirmed Form6; anything else clears uploadfile and
        ' cancels, so no upload follows.
        If Form6.buttonweb = 1 Then

            webnameext = Nothing
            webname = Nothing

            ' The URL has its double quotes removed and is then requoted, so a pasted quoted URL
            ' yields one quoted argument; webname is cleared first and read after dloadtitle and
            ' dloadtitlecomplete, so one of them must fill it.
            objweb.StartInfo.Arguments = "" & Form6.bandwith & Chr(34) & Form6.webvideo.Replace(Chr(34), "") & Chr(34) & " --get-filename" & Form6.account & ""
            dloadtitle()
            If cancelled Then
                Exit Sub
            End If
            objweb.StartInfo.Arguments = Chr(34) & Form6.webvideo.Replace(Chr(34), "") & Chr(34) & " -e"
            dloadtitlecomplete()
            If cancelled Then
                Exit Sub
            End If

            Dim finalfolder As String = dest.Text
            destinationpath = finalfolder
            ' webnameext is where the finished download will land, used for the overwrite check
            ' below.
            webnameext = finalfolder & "\" & webname.Replace(Chr(34), "")

            Dim webnamesrt As String = webname.Replace(Chr(34), "")
            Dim mydirectory As New IO.DirectoryInfo(finalfolder)
            Dim tempname As String = TempFolderName(finalfolder)
            mydirectory.CreateSubdirectory(tempname)

            Dim output As String = finalfolder & "\" & tempname & "\"
            Dim di As New IO.DirectoryInfo(output)
            di.Attributes = IO.FileAttributes.Hidden

            ' The download is written under its reported name inside the temporary folder, then
            ' moved or converted from there.
            Dim inputytb As String = finalfolder & "\" & tempname & "\" & webnamesrt

            If File.Exists(webnameext) Then
                Dim result As System.Windows.Forms.DialogResult
                result = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & Path.GetFileName(webnameext) & " existe déjà", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If result = Windows.Forms.DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf result = Windows.Forms.DialogResult.Yes Then
                    ' The old file is deleted because MoveFile without an overwrite argument
                    ' throws when the target exists.
                    My.Computer.FileSystem.DeleteFile(Path.GetFullPath(webnameext))
                    cancelled = Nothing
                End If
            End If

            ' Same prefix and account suffix as the name query, but with -o pointing into the
            ' temporary folder.
            objweb.StartInfo.Arguments = "" & Form6.bandwith & Chr(34) & Form6.webvideo.Replace(Chr(34), "") & Chr(34) & " -o " & Chr(34) & inputytb & Chr(34) & Form6.account & ""
            Try
                dload()
                Thread.Sleep(200)
                tempsrestant.Visible = False
                If cancelled Then
                    My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Exit Sub
                End If
            Catch
                MessageBox.Show("Problème de téléchargement", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                cancelled = True
                My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Exit Sub
            End Try

            ' Strips the extension for converted names, e.g. "clip.webm" becomes "clip".
            Dim webnameshort As String = GetFileNameWithoutExtension(webnamesrt)

            Dim finaloutput As String = finalfolder & "\" & tempname & "\" & webnamesrt

            ' mp3 wins if both mp3 and wav are 1; finaloutput equals inputytb, so conversion
            ' writes "clip.webm.mp3" in the temporary folder, which is then moved to
            ' "<folder>\clip.mp3"; uploadfile is set before converting.
            If Form6.mp3 = 1 Then
                Dim outputmp3 As String = finalfolder & "\" & webnameshort & ".mp3"
                uploadfile = outputmp3
                ' Drops the video stream and encodes audio as MP3 at 256 kbit/s.
                objProcess.StartInfo.Arguments = " -threads 8 -i " & Chr(34) & inputytb & Chr(34) & " -vn -acodec mp3 -b:a 256k " & Chr(34) & finaloutput & ".mp3" & Chr(34)
                boxencode.Text = "Conversion en mp3 en cours"
                start()
                If cancelled Then
                    My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Exit Sub
                Else
                    My.Computer.FileSystem.MoveFile(inputytb & ".mp3", outputmp3)
                    My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
            ElseIf Form6.wav = 1 Then
                Dim outputwav As String = finalfolder & "\" & webnameshort & ".wav"
                uploadfile = outputwav
                ' Drops the video stream; the WAV format follows from the ".wav" extension of the
                ' output.
                objProcess.StartInfo.Arguments = " -threads 8 -i " & Chr(34) & inputytb & Chr(34) & " -vn " & Chr(34) & finaloutput & ".wav" & Chr(34)
                boxencode.Text = "Conversion en wav en cours"
                start()
                If cancelled Then
                    My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Exit Sub
                Else
                    My.Computer.FileSystem.MoveFile(inputytb & ".wav", outputwav)
                    My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
            Else
                ' Without conversion the download itself is moved out; an exception here, such as
                ' no file having been produced, is reported as a failed download.
                Dim outputyt As String = finalfolder & "\" & webnamesrt
                uploadfile = outputyt
                Try
                    My.Computer.FileSystem.MoveFile(inputytb, outputyt)
                    My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch
                    MessageBox.Show("Impossible de télécharger cette vidéo", "Erreur de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    cancelled = True
                    My.Computer.FileSystem.DeleteDirectory(output, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Exit Sub
                End Try
            End If

            If CheckBox2.Checked Then
                System.Diagnostics.Process.Start(dest.Text)
            End If

        Else
            uploadfile = Nothing
            cancelled = True
            Exit Sub
        End If

        ' Upload requires an FTP setting, no cancellation and a non-empty uploadfile, then waits
        ' until upload clears uploadfile.
        If Form7.FTP <> Nothing And Not cancelled And Not uploadfile = Nothing Then
            upload()
            Do : Thread.Sleep(100) : Loop Until uploadfile = Nothing
        End If
    End Sub

    Private Sub youtube_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles youtube.RunWorkerCompleted
        termine()
        If Not cancelled And Not cancelftp Then
            boxencode.Text = "Téléchargement terminé !"
        End If
    End Sub

#End Region

#Region "Scenes"

    ''' <summary>
    ''' Fills a hidden cache folder next to the video with numbered bitmaps, one per detected scene
    ''' change, for StoryBoardForm.
    ''' </summary>
    Private Sub Scene_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Scene.DoWork
        Control.CheckForIllegalCrossThreadCalls = False
        boxencode.ForeColor = Color.DarkGray
        StoryBoardForm.save.Enabled = False

        ' Deletes the previous analysis folder first; thumbnails is then pointed at the new cache.
        If FileIO.FileSystem.DirectoryExists(thumbnails) Then
            FileIO.FileSystem.DeleteDirectory(thumbnails, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        Dim videopath As String
        Dim filename As String
        Dim folder As String

        ' With more than one item the first selected item is analysed, with exactly one item that
        ' item; an empty list throws.
        If ListBox1.Items.Count > 1 Then
            videopath = ListBox1.SelectedItems(0)
        Else
            videopath = ListBox1.Items(0)
        End If
        filename = GetFileName(videopath)
        folder = GetDirectoryName(videopath)

        Dim mydirectory As New IO.DirectoryInfo(folder)
        Dim tempname As String = TempFolderName(folder)
        mydirectory.CreateSubdirectory(tempname)

        Dim cache As String = folder & "\" & tempname
        thumbnails = cache

        Dim di As New IO.DirectoryInfo(cache)
        di.Attributes = IO.FileAttributes.Hidden

        ' First pass saves only the opening frame as 0.bmp, 400 pixels wide with height kept to
        ' aspect by -1.
        objProcess.StartInfo.Arguments = " -threads 8 -i " & Chr(34) & videopath & Chr(34) & " -f image2 -vframes 1 -vf scale=400:-1 -y " & Chr(34) & cache & "\0.bmp" & Chr(34)
        boxencode.Text = "Analyse en cours : " & filename
        start()

        ' The timecode starts at "00:00:00:01" and ended is reset before the second pass.
        StoryBoardForm.timecode = "00:00:00:01"
        StoryBoardForm.ended = False
        ' Keeps frames whose scene-change score exceeds sensibility, the escaped comma staying
        ' inside the gt expression; showinfo logs each kept frame, -vsync 2 avoids duplicated
        ' frames, and output is numbered 1.bmp, 2.bmp and so on.
        objProcess.StartInfo.Arguments = " -threads 8 -i " & Chr(34) & videopath & Chr(34) & " -vf select=" & Chr(34) & "gt(scene\," & StoryBoardForm.sensibility & ")" & Chr(34) & ",scale=400:-1,showinfo -vsync 2 -f image2 -y " & Chr(34) & cache & "\%01d.bmp" & Chr(34)
        start()

        If Not cancelled Then
            ' fencode holds a count as text, and += 1 adds numerically, e.g. "3" becomes "4".
            fencode.Text += 1
        End If
    End Sub

    ''' <summary>
    ''' The StoryBoardForm controls are re-enabled whether or not the analysis was cancelled.
    ''' </summary>
    Private Sub Scene_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Scene.RunWorkerCompleted
        termine()

        If Not cancelled Then
            boxencode.Text = "Analyse terminée !"
        End If

        StoryBoardForm.save.Enabled = True
        StoryBoardForm.wait.Visible = False
        StoryBoardForm.Analyse.Enabled = True
        StoryBoardForm.tolerance.Enabled = True
    End Sub

#End Region

#Region "Zip"

    Private Sub BackgroundZIP_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundZIP.DoWork
        Control.CheckForIllegalCrossThreadCalls = False

        ListBox1.Enabled = False
        settings.Enabled = False
        boxencode.ForeColor = Color.DarkGray
        ProgressBar1.Value = 0
        Dim dlg As New SaveFileDialog
        dlg.Reset()
        dlg.RestoreDirectory = True
        dlg.ShowHelp = True
        dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        dlg.Title = "Créer une archive ZIP"
        dlg.Filter = "Tous les fichiers|*.*"

        Dim zip As String
        Dim destination As String

        If CType(Me.Invoke(New Func(Of DialogResult)(Function() dlg.ShowDialog(Me))), DialogResult) = Windows.Forms.DialogResult.OK Then

            ' zip.exe is found relative to the current working directory, with no console window
            ' shown.
            objzip.StartInfo.FileName = "zip\zip.exe"
            objzip.StartInfo.CreateNoWindow = True
            objzip.StartInfo.WindowStyle = ProcessWindowStyle.Hidden

            ' Removes every ".zip" then appends one, so "backup" and "backup.zip" both give
            ' "backup.zip".
            zip = dlg.FileName.Replace(".zip", "") & ".zip"
            ' Only the file name is cut out, leaving a trailing separator, e.g.
            ' "C:\Out\backup.zip" gives "C:\Out\", which is why cache is joined without "\".
            destination = GetFullPath(dlg.FileName).Replace(GetFileName(dlg.FileName), "")
            dest.Text = destination
            Dim path As Object
            ' Each selected file gets its own temporary folder and its own zip run, all adding to
            ' the same archive.
            For Each path In ListBox1.SelectedItems

                Dim sDirectory As String = destination
                Dim mydirectory As New IO.DirectoryInfo(sDirectory)
                Dim tempname As String = TempFolderName(destination)
                mydirectory.CreateSubdirectory(tempname)

                Dim cache As String = destination & tempname
                Dim di As New IO.DirectoryInfo(cache)
                di.Attributes = IO.FileAttributes.Hidden
                ' -b places zip's temporary files in the hidden cache folder and -j stores entries
                ' without their directory paths.
                Me.objzip.StartInfo.Arguments = ("-b " & Chr(34) & cache & Chr(34) & " -j " & Chr(34) & zip & Chr(34) & " " & Chr(34) & path & Chr(34))

                Try
                    ProgressBar2.Show()
                    ' cancel is only enabled once the process has started, and WaitForExit keeps
                    ' the files processed one at a time.
                    objzip.Start()
                    cancel.Enabled = True
                    boxencode.Text = "Compression en cours : " & GetFileName(path)
                    objzip.WaitForExit()
                Catch : MessageBox.Show("Problème de compression", GetFileName(path), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    cancelled = True
                End Try

                ' The counter is advanced even on cancellation; the cache folder and partial
                ' archive are then removed, ignoring a failed archive delete, and later files are
                ' skipped.
                If Not cancelled Then
                    fencode.Text += 1
                Else
                    My.Computer.FileSystem.DeleteDirectory(cache, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Try : My.Computer.FileSystem.DeleteFile(zip) : Catch : End Try
                    fencode.Text += 1
                    Exit Sub
                End If

                My.Computer.FileSystem.DeleteDirectory(cache, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Next

        Else
            cancelled = True
        End If

    End Sub

    ''' <summary>
    ''' Restores the list, the settings and the ProgressBar1 maximum before termine runs.
    ''' </summary>
    Private Sub BackgroundZIP_RunWorkerCompleted1(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundZIP.RunWorkerCompleted
        ProgressBar2.Hide()
        ListBox1.Enabled = True
        settings.Enabled = True
        ProgressBar1.Maximum = 100
        termine()
        If Not cancelled Then
            boxencode.Text = "Compression ZIP terminée !"
        End If
    End Sub

#End Region

End Class
End Namespace

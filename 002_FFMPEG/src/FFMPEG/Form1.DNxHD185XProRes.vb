' Runs three batch encoders as BackgroundWorker handlers on the main form: one writes DNxHD at 185
' Mb/s with 10-bit 4:2:2 video, and two write ProRes 422 and ProRes 422 HQ. Each DoWork handler
' walks the ListBox1 items and creates a hidden temporary subfolder in the destination. It then
' builds an ffmpeg argument string from form, Form2 and Form3 state, hands it to objProcess
' through start(), and moves the result out of the temp folder to a suffixed .mov name. The
' handlers share form-level flags: cancelled stops the batch, savecode turns the first item into a
' saved .enc command file instead of an encode, and uploadfile is polled while an FTP upload runs.
' Each RunWorkerCompleted handler calls termine() and reports success only when nothing was
' cancelled.
Imports System.IO

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Binds the Windows multimedia function mciSendStringA from winmm.dll under the name s; the
    ''' ANSI alias means string arguments are marshalled as single-byte text.
    ''' </summary>
    Public Declare Function s Lib "winmm.dll" Alias "mciSendStringA" (ByVal ab As String, ByVal ass As String, ByVal ss As Integer, ByVal aas As Integer) As Integer

    ''' <summary>
    ''' DNxHD worker: for each queued file it probes frames first, because the scaling and interlace
    ''' options built below read dnxhdwidth, entrelace and tff after that probe call.
    ''' </summary>
    Private Sub DNxHD185X_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles DNxHD185X.DoWork
        ' Turns off the cross-thread check so this worker thread can read and write form controls
        ' such as boxencode, dest and fencode directly without an InvalidOperationException.
        CheckForIllegalCrossThreadCalls = False
        ' Collects source paths whose encode threw or produced an empty file; they are reported
        ' once after the loop, so the batch keeps running past a failure.
        Dim problemlist As New List(Of String)
        For Each item As String In ListBox1.Items
            boxencode.ForeColor = Color.DarkGray

            ' objframe gets the quoted source path plus -show_frames before framedata() is called,
            ' so it must be set up before that call.
            Dim framecode As String = "-i " & Chr(34) & item & Chr(34) & " -show_frames"
            objframe.StartInfo.Arguments = framecode
            framedata()

            Dim destination As String
            ' With CheckBox3 checked, every output goes to the folder typed in dest; otherwise
            ' each output goes next to its source, and dest.Text is overwritten so the box shows
            ' the current item's folder.
            If CheckBox3.Checked Then
                destination = dest.Text
            Else
                destination = Path.GetDirectoryName(item)
                dest.Text = destination
            End If

            Dim ffilename As String = Path.GetFileName(item)

            Dim infodirectory As New DirectoryInfo(destination)
            ' The encode writes into this hidden subfolder first, and the final name is only
            ' written by the move that follows start().
            Dim tempname As String = TempFolderName(destination)
            infodirectory.CreateSubdirectory(tempname)
            Dim ftemp As String = destination & "\" & tempname & "\"
            Dim directory As New DirectoryInfo(ftemp)
            directory.Attributes = FileAttributes.Hidden
            ' Example: item D:\clips\a.mxf with destination D:\clips and temp name T gives
            ' finaltemp D:\clips\T\a.mxf.mov, the same path the encoder writes (finaldestination2
            ' & ".mov"), and finaldestination D:\clips\a_DNxHD_185_X.mov.
            Dim finaltemp As String = ftemp & ffilename & ".mov"
            Dim fnamewithoutextension As String = Path.GetFileNameWithoutExtension(ffilename)
            Dim finaldestination As String = destination & "\" & fnamewithoutextension & "_DNxHD_185_X" & ".mov"
            Dim finaldestination2 As String = ftemp & ffilename

            Dim fullTC As String
            ' A start timecode is passed only when all four Form2 parts are set; for example 10,
            ' 00, 00, 00 gives "-timecode 10:00:00:00 ", whose trailing space keeps the next
            ' option separate.
            If Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing Then
                fullTC = "-timecode " & Form2.btimecode1 & ":" & Form2.btimecode2 & ":" & Form2.btimecode3 & ":" & Form2.btimecode4 & " "
            Else
                fullTC = Nothing
            End If

            ' Must run before args is built, since inpoint and outpoint are concatenated into it.
            inoutfunction()

            Dim frameratevalue As String
            ' Any value in Form2.rate forces 25 fps output; the padding spaces keep neighbouring
            ' options apart in both cases.
            If Form2.rate <> Nothing Then
                frameratevalue = " -r 25 "
            Else
                frameratevalue = " "
            End If
            Dim entrelacestring As String
            ' When entrelace is 1, the video is encoded with interlaced DCT (+ildct) and the field
            ' order in tff is passed to -top; otherwise no interlace flags are added.
            If entrelace = 1 Then
                entrelacestring = "-flags +ildct -top " & tff
            Else
                entrelacestring = Nothing
            End If

            Dim dnxhdwidthstring As String
            ' The frame size is raised to the next DNxHD size: a width of 720 gives -s 1280x720,
            ' 1440 gives -s 1920x1080, and 1920 or more adds no scaling.
            If dnxhdwidth < 1280 Then
                dnxhdwidthstring = "-s 1280x720 "
            ElseIf dnxhdwidth < 1920 Then
                dnxhdwidthstring = "-s 1920x1080 "
            Else
                dnxhdwidthstring = Nothing
            End If

            Dim condition As Integer = 1
            ' An existing output opens a three-way prompt. Cancel removes the temp folder, sets
            ' cancelled and ends the whole batch. No removes the temp folder and skips only this
            ' item. Yes keeps condition at 1, and the later move overwrites the file.
            If File.Exists(finaldestination) Then
                Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fnamewithoutextension & "_DNxHD_185_X.mov" & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If result = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf result = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    condition = 0
                End If
            End If

            If condition = 1 Then
                ' Option order matters: inpoint comes before -i so it applies to the input, while
                ' Form3.start and outpoint follow it. Output goes into the temp folder at 185
                ' Mb/s, 10-bit 4:2:2, with 16-bit PCM audio.
                Dim args As String = " -threads 8" & inpoint & " -i " & Chr(34) & item & Chr(34) & Form3.start & outpoint & frameratevalue & dnxhdwidthstring & fullTC & "-acodec pcm_s16le -vcodec dnxhd -b:v 185M " & entrelacestring & " -pix_fmt yuv422p10 " & Chr(34) & finaldestination2 & ".mov" & Chr(34)
                ' Set only when a non-empty file reached finaldestination; it gates the FTP upload
                ' below.
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " & ffilename
                    objProcess.StartInfo.Arguments = args
                    ' In save mode nothing is encoded. The temp folder is removed and a save
                    ' dialog is shown on the UI thread through Invoke. The handler then exits
                    ' after this first item and clears savecode, so the next run encodes normally.
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim save As New SaveFileDialog
                        save.RestoreDirectory = True
                        save.ShowHelp = True
                        save.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        save.Title = "Sauvegarde fichier"
                        save.Filter = "Tous les fichiers|*.*"
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() save.ShowDialog(Me))), DialogResult) = Windows.Forms.DialogResult.OK Then
                            ' .enc is appended to whatever name the user picked, so choosing "job"
                            ' writes job.enc.
                            Dim savefilename As String = save.FileName & ".enc"
                            Dim objStreamWriter As New StreamWriter(savefilename)
                            ' The saved text is "ffmpeg" plus args with the thread count, inpoint,
                            ' " -i " and both quoted paths stripped, followed by inpoint and the
                            ' output suffix on their own lines. For example, with no in or out
                            ' point, " -threads 8 -i "a.mxf" -r 25 -s 1920x1080 ..." becomes
                            ' "ffmpeg -r 25 -s 1920x1080 ...".
                            If inpoint <> Nothing Then
                                objStreamWriter.Write("ffmpeg" & args.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & finaldestination2 & ".mov" & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_DNxHD_185_X" & ".mov")
                            Else
                                objStreamWriter.Write("ffmpeg" & args.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & finaldestination2 & ".mov" & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_DNxHD_185_X" & ".mov")
                            End If
                            objStreamWriter.Close()
                        Else
                            ' Dismissing the dialog counts as a cancellation, so the completion
                            ' handler shows no success text.
                            cancelled = True
                        End If
                        savecode = False
                        Exit Sub
                    End If

                    ' Launches objProcess with args; the steps after it move the output, so they
                    ' rely on the encode having finished by the time start() returns.
                    start()

                    ' If cancelled is set once start() returns, the output is discarded with its
                    ' temp folder and the remaining items are skipped.
                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If

                    ' CheckBox2 opens the output folder in the shell: the typed destination when
                    ' CheckBox3 is checked, otherwise the source file's folder. This happens
                    ' before the move below.
                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        Dim p As FileInfo = My.Computer.FileSystem.GetFileInfo(item)
                        Process.Start(p.DirectoryName)
                    End If

                    ' Moves the encoded file out of the hidden folder with overwrite on, which is
                    ' how a Yes to the earlier prompt replaces the old output; the temp folder is
                    ' deleted right after.
                    My.Computer.FileSystem.MoveFile(finaltemp, finaldestination, True)
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)

                    ' A zero-length result counts as a failure: the file is deleted, the source is
                    ' listed as a problem and the fencode count on the form is lowered by one.
                    Dim flength As Long = My.Computer.FileSystem.GetFileInfo(finaldestination).Length
                    If flength = 0 Then
                        My.Computer.FileSystem.DeleteFile(finaldestination)
                        problemlist.Add(item)
                        ' fencode.Text holds a number as text; the subtraction converts it,
                        ' subtracts 1 and stores the result back as text.
                        fencode.Text -= 1
                    Else
                        encoded = True
                    End If
                Catch
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    problemlist.Add(item)
                    fencode.Text -= 1
                End Try
                ' Only successful, uncancelled outputs are uploaded, and only when Form7.FTP is
                ' set. The worker then polls every 100 ms until uploadfile is Nothing again, so
                ' files upload one at a time and the wait depends on upload() clearing uploadfile.
                If Form7.FTP <> Nothing And cancelled = False And encoded Then
                    uploadfile = finaldestination
                    destinationpath = destination
                    upload()
                    Do
                        Threading.Thread.Sleep(100)
                    Loop While uploadfile <> Nothing
                End If
                ' Called after every item not skipped at the overwrite prompt, whether the encode
                ' succeeded or failed.
                TimecodeUpgrade()
            End If
        Next
        ' A single message lists every failed source path, one per line.
        If problemlist.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(Environment.NewLine, problemlist.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread when DoWork ends, including after an early Exit Sub. termine() always
    ''' runs first, and the success text appears only if neither the encode nor the FTP step was
    ''' cancelled.
    ''' </summary>
    Private Sub DNxHD185X_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DNxHD185X.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en DNxHD 185 X terminé !"
        End If
    End Sub

    ''' <summary>
    ''' ProRes 422 HQ worker: same per-file steps as the DNxHD handler, but with no frame probe,
    ''' scaling or interlace flags, and with the _ProRes_422_HQ suffix.
    ''' </summary>
    Private Sub proreshq_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles proreshq.DoWork
        CheckForIllegalCrossThreadCalls = False
        Dim problemlist As New List(Of String)
        For Each item As String In ListBox1.Items
            ' Reset to grey for each item, as in the DNxHD handler, before the status text
            ' changes.
            boxencode.ForeColor = Color.DarkGray

            Dim destination As String
            If CheckBox3.Checked Then
                destination = dest.Text
            Else
                destination = Path.GetDirectoryName(item)
                dest.Text = destination
            End If

            Dim ffilename As String = Path.GetFileName(item)

            Dim infodirectory As New DirectoryInfo(destination)
            Dim tempname As String = TempFolderName(destination)
            infodirectory.CreateSubdirectory(tempname)
            Dim ftemp As String = destination & "\" & tempname & "\"
            Dim directory As New DirectoryInfo(ftemp)
            directory.Attributes = FileAttributes.Hidden
            Dim finaltemp As String = ftemp & ffilename & ".mov"
            Dim fnamewithoutextension As String = Path.GetFileNameWithoutExtension(ffilename)
            Dim finaldestination As String = destination & "\" & fnamewithoutextension & "_ProRes_422_HQ" & ".mov"
            ' Built from its parts rather than from ftemp but gives the same path, so the encoder
            ' output finaldestination2 & ".mov" still equals finaltemp.
            Dim finaldestination2 As String = destination & "\" & tempname & "\" & ffilename

            Dim fullTC As String
            If Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing Then
                ' Unlike the DNxHD string there is no trailing space here; the " -vcodec" that
                ' follows in args brings its own leading space.
                fullTC = "-timecode " & Form2.btimecode1 & ":" & Form2.btimecode2 & ":" & Form2.btimecode3 & ":" & Form2.btimecode4
            Else
                fullTC = Nothing
            End If

            inoutfunction()

            Dim frameratevalue As String
            If Form2.rate <> Nothing Then
                frameratevalue = " -r 25 "
            Else
                frameratevalue = " "
            End If

            Dim condition As Integer = 1
            ' Same three-way overwrite prompt as the DNxHD handler, naming the _ProRes_422_HQ.mov
            ' file.
            If File.Exists(finaldestination) Then
                Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fnamewithoutextension & "_ProRes_422_HQ.mov" & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If result = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf result = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    condition = 0
                End If
            End If

            If condition = 1 Then
                ' -profile:v 3 selects the HQ profile of the ffmpeg prores encoder; audio is
                ' 24-bit little-endian PCM.
                Dim args As String = " -threads 8" & inpoint & " -i " & Chr(34) & item & Chr(34) & Form3.start & outpoint & frameratevalue & fullTC & " -vcodec prores -profile:v 3 -acodec pcm_s24le " & Chr(34) & finaldestination2 & ".mov" & Chr(34)
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " & ffilename
                    objProcess.StartInfo.Arguments = args
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim save As New SaveFileDialog
                        save.RestoreDirectory = True
                        save.ShowHelp = True
                        save.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        save.Title = "Sauvegarde fichier"
                        save.Filter = "Tous les fichiers|*.*"
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() save.ShowDialog(Me))), DialogResult) = Windows.Forms.DialogResult.OK Then
                            Dim savefilename As String = save.FileName & ".enc"
                            Dim objStreamWriter As New StreamWriter(savefilename)
                            If inpoint <> Nothing Then
                                ' Same .enc layout as the DNxHD handler, with _ProRes_422_HQ.mov
                                ' as the last line.
                                objStreamWriter.Write("ffmpeg" & args.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & finaldestination2 & ".mov" & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_ProRes_422_HQ" & ".mov")
                            Else
                                objStreamWriter.Write("ffmpeg" & args.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & finaldestination2 & ".mov" & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_ProRes_422_HQ" & ".mov")
                            End If
                            objStreamWriter.Close()
                        Else
                            cancelled = True
                        End If
                        savecode = False
                        Exit Sub
                    End If

                    ' As in the DNxHD handler, the move below assumes the encode has finished when
                    ' start() returns.
                    start()

                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If

                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        Dim p As FileInfo = My.Computer.FileSystem.GetFileInfo(item)
                        Process.Start(p.DirectoryName)
                    End If

                    My.Computer.FileSystem.MoveFile(finaltemp, finaldestination, True)
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)

                    Dim flength As Long = My.Computer.FileSystem.GetFileInfo(finaldestination).Length
                    If flength = 0 Then
                        My.Computer.FileSystem.DeleteFile(finaldestination)
                        problemlist.Add(item)
                        fencode.Text -= 1
                    Else
                        encoded = True
                    End If
                Catch
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    problemlist.Add(item)
                    fencode.Text -= 1
                End Try
                ' Same one-at-a-time FTP wait as the DNxHD handler: it blocks until upload()
                ' clears uploadfile.
                If Form7.FTP <> Nothing And cancelled = False And encoded Then
                    uploadfile = finaldestination
                    destinationpath = destination
                    upload()
                    Do
                        Threading.Thread.Sleep(100)
                    Loop While uploadfile <> Nothing
                End If
                TimecodeUpgrade()
            End If
        Next
        If problemlist.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(Environment.NewLine, problemlist.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Shares termine() and the cancellation checks with the other completion handlers; both ProRes
    ''' variants use the same success text.
    ''' </summary>
    Private Sub proreshq_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles proreshq.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en Apple ProRes terminé !"
        End If
    End Sub

    ''' <summary>
    ''' ProRes 422 worker: identical to the HQ handler except for the _ProRes_422 suffix and
    ''' -profile:v 2.
    ''' </summary>
    Private Sub prores_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles prores.DoWork
        CheckForIllegalCrossThreadCalls = False
        Dim problemlist As New List(Of String)
        For Each item As String In ListBox1.Items
            boxencode.ForeColor = Color.DarkGray

            Dim destination As String
            If CheckBox3.Checked Then
                destination = dest.Text
            Else
                destination = Path.GetDirectoryName(item)
                dest.Text = destination
            End If

            Dim ffilename As String = Path.GetFileName(item)

            Dim infodirectory As New DirectoryInfo(destination)
            Dim tempname As String = TempFolderName(destination)
            infodirectory.CreateSubdirectory(tempname)
            Dim ftemp As String = destination & "\" & tempname & "\"
            Dim directory As New DirectoryInfo(ftemp)
            directory.Attributes = FileAttributes.Hidden
            Dim finaltemp As String = ftemp & ffilename & ".mov"
            Dim fnamewithoutextension As String = Path.GetFileNameWithoutExtension(ffilename)
            Dim finaldestination As String = destination & "\" & fnamewithoutextension & "_ProRes_422" & ".mov"
            ' Same path as ftemp & ffilename, so the encoder's output matches finaltemp for the
            ' move below.
            Dim finaldestination2 As String = destination & "\" & tempname & "\" & ffilename

            Dim fullTC As String
            If Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing Then
                fullTC = "-timecode " & Form2.btimecode1 & ":" & Form2.btimecode2 & ":" & Form2.btimecode3 & ":" & Form2.btimecode4
            Else
                fullTC = Nothing
            End If

            inoutfunction()

            Dim frameratevalue As String
            If Form2.rate <> Nothing Then
                frameratevalue = " -r 25 "
            Else
                frameratevalue = " "
            End If

            Dim condition As Integer = 1
            ' Same overwrite prompt: Cancel ends the batch, No skips this file, Yes lets the move
            ' overwrite it.
            If File.Exists(finaldestination) Then
                Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fnamewithoutextension & "_ProRes_422.mov" & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If result = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf result = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    condition = 0
                End If
            End If

            If condition = 1 Then
                ' -profile:v 2 selects standard ProRes 422 in the ffmpeg prores encoder, one step
                ' below the HQ profile used by proreshq; audio is again 24-bit PCM.
                Dim args As String = " -threads 8" & inpoint & " -i " & Chr(34) & item & Chr(34) & Form3.start & outpoint & frameratevalue & fullTC & " -vcodec prores -profile:v 2 -acodec pcm_s24le " & Chr(34) & finaldestination2 & ".mov" & Chr(34)
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " & ffilename
                    objProcess.StartInfo.Arguments = args
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim save As New SaveFileDialog
                        save.RestoreDirectory = True
                        save.ShowHelp = True
                        save.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        save.Title = "Sauvegarde fichier"
                        save.Filter = "Tous les fichiers|*.*"
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() save.ShowDialog(Me))), DialogResult) = Windows.Forms.DialogResult.OK Then
                            Dim savefilename As String = save.FileName & ".enc"
                            Dim objStreamWriter As New StreamWriter(savefilename)
                            If inpoint <> Nothing Then
                                ' The .enc file ends with _ProRes_422.mov, which tells it apart
                                ' from the HQ variant.
                                objStreamWriter.Write("ffmpeg" & args.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & finaldestination2 & ".mov" & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_ProRes_422" & ".mov")
                            Else
                                objStreamWriter.Write("ffmpeg" & args.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & finaldestination2 & ".mov" & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_ProRes_422" & ".mov")
                            End If
                            objStreamWriter.Close()
                        Else
                            cancelled = True
                        End If
                        savecode = False
                        Exit Sub
                    End If

                    start()

                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If

                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        Dim p As FileInfo = My.Computer.FileSystem.GetFileInfo(item)
                        Process.Start(p.DirectoryName)
                    End If

                    ' The overwrite flag lets a Yes at the prompt replace the existing
                    ' _ProRes_422.mov.
                    My.Computer.FileSystem.MoveFile(finaltemp, finaldestination, True)
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)

                    Dim flength As Long = My.Computer.FileSystem.GetFileInfo(finaldestination).Length
                    If flength = 0 Then
                        My.Computer.FileSystem.DeleteFile(finaldestination)
                        problemlist.Add(item)
                        fencode.Text -= 1
                    Else
                        encoded = True
                    End If
                Catch
                    My.Computer.FileSystem.DeleteDirectory(ftemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    problemlist.Add(item)
                    fencode.Text -= 1
                End Try
                ' Uploads only when an encode succeeded and nothing was cancelled, then waits for
                ' uploadfile to clear.
                If Form7.FTP <> Nothing And cancelled = False And encoded Then
                    uploadfile = finaldestination
                    destinationpath = destination
                    upload()
                    Do
                        Threading.Thread.Sleep(100)
                    Loop While uploadfile <> Nothing
                End If
                TimecodeUpgrade()
            End If
        Next
        If problemlist.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(Environment.NewLine, problemlist.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Same completion logic as proreshq, including the shared ProRes success text.
    ''' </summary>
    Private Sub prores_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles prores.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en Apple ProRes terminé !"
        End If
    End Sub

End Class
End Namespace

' Three BackgroundWorker handlers turn each path in ListBox1 into a new file by building ffmpeg
' arguments for objProcess: MP3 audio at 320k, or a .mov with DNxHD video at 36M or 120M and
' 16-bit PCM audio. Each file is encoded into a hidden temporary subfolder of its destination
' folder, then moved beside the other outputs, and deleted again if it is empty. Settings come
' from shared state (inpoint, outpoint, Form2, Form3, Form7, savecode, cancelled), so these must
' be set before a worker runs. Failed paths are collected for one closing message, and each
' RunWorkerCompleted handler calls termine() before showing its done message.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO
Imports System.Diagnostics
Imports System.ComponentModel

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Runs on the mp3 worker's thread and handles every ListBox1 path in turn. Per file: pick the
    ''' destination folder, make a hidden temp folder, ask about overwriting, then either save the
    ''' command line or encode, move, check size and optionally upload.
    ''' </summary>
    Private Sub mp3_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles mp3.DoWork
        ' Lets this worker thread read and write controls such as boxencode, dest and fencode
        ' directly, which the whole loop does.
        CheckForIllegalCrossThreadCalls = False
        Dim listbox1_itemerr As New List(Of String)
        Dim msdir, pathdestination, namefrom, destination, fichier, arguments, dir3 As String
        Dim foldercreat As DirectoryInfo
        Dim ddeleted As DirectoryInfo

        For Each item As String In ListBox1.Items
            Me.boxencode.ForeColor = Color.DarkGray
            ' With CheckBox3 ticked every output goes to the folder typed in dest. Otherwise each
            ' output goes beside its own source, and dest is updated to show that folder.
            If Me.CheckBox3.Checked Then
                pathdestination = dest.Text
            Else
                pathdestination = IO.Path.GetDirectoryName(item)
                dest.Text = pathdestination
            End If
            namefrom = Path.GetFileName(item)
            foldercreat = New DirectoryInfo(pathdestination)
            ' The temp folder is made inside the destination folder itself. This keeps the later
            ' MoveFile within one folder tree.
            Dim tempname As String = TempFolderName(pathdestination)
            foldercreat.CreateSubdirectory(tempname)
            ' Example: item C:\clips\a.avi with tempname T gives dir3 C:\clips\T\. This temp
            ' folder is deleted with all its contents on every exit path below, except the two
            ' exception-free successes where it is deleted after the move.
            dir3 = (pathdestination & "\" & tempname & "\")
            ddeleted = New DirectoryInfo(dir3)
            ' Assigning Hidden replaces the folder's other attributes rather than adding to them.
            ddeleted.Attributes = IO.FileAttributes.Hidden
            ' msdir must match the path that ffmpeg writes, which is destination & ".mp3". With
            ' the example above, both are C:\clips\T\a.avi.mp3, and the file is then moved to
            ' destchemin, C:\clips\a.mp3.
            msdir = (dir3 & namefrom & ".mp3")
            fichier = Path.GetFileNameWithoutExtension(namefrom)
            Dim destchemin As String = (pathdestination & "\" & fichier & ".mp3")
            destination = (pathdestination & "\" & tempname & "\" & namefrom)
            ' inoutfunction() runs before arguments is built, and inpoint and outpoint are read
            ' there.
            inoutfunction()
            Dim encodecheck As Integer = 1
            ' Yes keeps encodecheck at 1, and the later MoveFile overwrites the old file. No
            ' removes the temp folder and skips only this file. Cancel stops the whole run and
            ' also skips the failure summary at the end.
            If File.Exists(destchemin) Then
                Dim popup As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fichier & ".mp3 existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                If popup = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf popup = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    encodecheck = 0
                End If
            End If
            If encodecheck = 1 Then
                ' The argument order is threads, inpoint, quoted input, Form3.start, outpoint, the
                ' audio-only MP3 options, and the quoted output. Example with empty inpoint, start
                ' and outpoint: -threads 8 -i "C:\clips\a.avi" -vn -acodec mp3 -b:a 320k
                ' "C:\clips\T\a.avi.mp3".
                arguments = " -threads 8" & inpoint & " -i " & Chr(34) & item & Chr(34) & Form3.start & outpoint & " -vn -acodec mp3 -b:a 320k " & Chr(34) & destination & ".mp3" & Chr(34)
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "En cours d'encodage : " & namefrom
                    objProcess.StartInfo.Arguments = arguments
                    ' In save mode nothing is encoded. The temp folder is removed first, and the
                    ' sub exits after this first item, so a save request covers only the first
                    ' path in ListBox1.
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim sfd As New SaveFileDialog()
                        sfd.RestoreDirectory = True
                        sfd.ShowHelp = True
                        sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        sfd.Title = "Sauvegarde fichier"
                        sfd.Filter = "Tous les fichiers|*.*"
                        ' The dialog is shown on the UI thread through Invoke, with the form as
                        ' its owner. The worker waits for the answer.
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() sfd.ShowDialog(Me))), DialogResult) = DialogResult.OK Then
                            Dim fichiersave As String = sfd.FileName & ".enc"
                            Dim sw As New StreamWriter(fichiersave)
                            If inpoint <> vbNullString Then
                                ' Writes "ffmpeg" plus the options, with the threads flag,
                                ' inpoint, the -i marker and both quoted paths removed, then
                                ' inpoint and the output suffix on their own lines. Form3.start
                                ' and outpoint stay in the first line. For the example above, the
                                ' file holds "ffmpeg -vn -acodec mp3 -b:a 320k ", an empty line,
                                ' then ".mp3".
                                sw.Write("ffmpeg" & arguments.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & destination & ".mp3" & Chr(34), "") & vbCrLf & inpoint & vbCrLf & ".mp3")
                            Else
                                sw.Write("ffmpeg" & arguments.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & destination & ".mp3" & Chr(34), "") & vbCrLf & inpoint & vbCrLf & ".mp3")
                            End If
                            sw.Close()
                        Else
                            cancelled = True
                        End If
                        ' Clearing savecode here means the next run encodes normally unless it is
                        ' set again.
                        savecode = False
                        Exit Sub
                    Else
                        ' The arguments set above on objProcess are in place before start() is
                        ' called. Only after start() returns is cancelled checked and the temp
                        ' folder removed.
                        start()
                        If cancelled = True Then
                            My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                            Exit Sub
                        End If
                        ' Opens the output folder in the shell. This happens before the new file
                        ' has been moved there from the temp folder.
                        If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                            Process.Start(dest.Text)
                        ElseIf CheckBox2.Checked = True Then
                            Dim fld As FileInfo = My.Computer.FileSystem.GetFileInfo(item)
                            ' item keeps the file path for the rest of this pass, including what
                            ' is added to listbox1_itemerr.
                            Process.Start(fld.DirectoryName)
                        End If
                        ' Overwrite is True, which is why a Yes answer at the prompt replaces the
                        ' existing file.
                        My.Computer.FileSystem.MoveFile(msdir, destchemin, True)
                        My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        ' A zero-length output counts as a failure. The file is deleted, the path
                        ' is listed, and the number shown in fencode is lowered by one.
                        If My.Computer.FileSystem.GetFileInfo(destchemin).Length = 0 Then
                            My.Computer.FileSystem.DeleteFile(destchemin)
                            listbox1_itemerr.Add(item)
                            Me.fencode.Text -= 1
                        Else
                            encoded = True
                        End If
                    End If
                Catch
                    ' Any exception in the block above lands here, including a failed move or size
                    ' check, and is handled like an empty output.
                    My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    listbox1_itemerr.Add(item)
                    Me.fencode.Text -= 1
                End Try
                ' Uploads only files that encoded with a non-zero size while an FTP target is set
                ' in Form7.FTP.
                If Form7.FTP <> vbNullString And cancelled = False And encoded Then
                    uploadfile = destchemin
                    destinationpath = pathdestination
                    upload()
                    ' Polls every 100 ms until uploadfile is emptied again. Each upload therefore
                    ' ends before the next file starts, and the worker waits for as long as
                    ' uploadfile stays set.
                    Do
                        Thread.Sleep(100)
                    Loop While uploadfile <> vbNullString
                End If
            End If
        Next
        ' Failures are reported once, after the loop, with one path per line.
        If listbox1_itemerr.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf & vbCrLf & String.Join(Environment.NewLine, listbox1_itemerr.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub mp3_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles mp3.RunWorkerCompleted
        termine()
        ' The done message appears only when neither the encode nor the FTP step was cancelled.
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Conversion en MP3 terminée !"
        End If
    End Sub

    ''' <summary>
    ''' Follows the same per-file flow as the MP3 worker. It also probes each file first and builds
    ''' frame rate, deinterlace, size and timecode options for a DNxHD 36M .mov named with the
    ''' _DNxHD_36 suffix.
    ''' </summary>
    Private Sub DNxHD36_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles DNxHD36.DoWork
        CheckForIllegalCrossThreadCalls = False
        Dim listbox1_itemerr As New List(Of String)
        Dim tc, msdir, pathdestination, namefrom, destination, fichier, arguments, dir3, drop, timecode, taille As String
        Dim foldercreat As DirectoryInfo
        Dim ddeleted As DirectoryInfo
        Dim vitesse As String

        For Each item As String In ListBox1.Items
            Me.boxencode.ForeColor = Color.DarkGray
            ' objframe gets "-i "path" -show_frames", and framedata() runs before entrelace, tff
            ' and dnxhdwidth are read further down.
            tc = "-i " & Chr(34) & item & Chr(34) & " -show_frames"
            objframe.StartInfo.Arguments = tc
            framedata()
            If CheckBox3.Checked Then
                pathdestination = Me.dest.Text
            Else
                pathdestination = Path.GetDirectoryName(item)
                dest.Text = pathdestination
            End If
            namefrom = Path.GetFileName(item)
            foldercreat = New DirectoryInfo(pathdestination)
            Dim tempname As String = TempFolderName(pathdestination)
            foldercreat.CreateSubdirectory(tempname)
            dir3 = pathdestination & "\" & tempname & "\"
            ddeleted = New DirectoryInfo(dir3)
            ddeleted.Attributes = IO.FileAttributes.Hidden
            msdir = dir3 & namefrom & ".mov"
            fichier = Path.GetFileNameWithoutExtension(namefrom)
            Dim destchemin As String = pathdestination & "\" & fichier & "_DNxHD_36.mov"
            destination = pathdestination & "\" & tempname & "\" & namefrom
            ' Timecode is added only when all four parts are set. Example: 10, 00, 00, 00 gives
            ' "-timecode 10:00:00:00 ". If any part is empty, no timecode is added.
            If Form2.btimecode1 <> vbNullString And Form2.btimecode2 <> vbNullString And Form2.btimecode3 <> vbNullString And Form2.btimecode4 <> vbNullString Then
                timecode = "-timecode " & Form2.btimecode1 & ":" & Form2.btimecode2 & ":" & Form2.btimecode3 & ":" & Form2.btimecode4 & " "
            Else
                timecode = vbNullString
            End If
            inoutfunction()
            ' Any non-empty Form2.rate forces 25 fps. The value of rate itself is never put into
            ' the arguments.
            If Form2.rate <> vbNullString Then
                vitesse = " -r 25 "
            Else
                vitesse = " "
            End If
            ' When entrelace is 1, the yadif filter deinterlaces, with tff passed as its second
            ' parameter (parity).
            If entrelace = 1 Then
                drop = "-filter:v yadif=0:" & tff & ":0 "
            Else
                drop = vbNullString
            End If
            ' Smaller sources are scaled up to the next DNxHD frame size. Width 720 gives
            ' 1280x720, 1280 gives 1920x1080, and 1920 or more adds no size option.
            If dnxhdwidth < 1280 Then
                taille = "-s 1280x720 "
            ElseIf dnxhdwidth < 1920 Then
                taille = "-s 1920x1080 "
            Else
                taille = vbNullString
            End If
            Dim encodecheck As Integer = 1
            If File.Exists(destchemin) Then
                Dim popup As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fichier & "_DNxHD_36.mov existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                If popup = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf popup = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    encodecheck = " 0"
                End If
            End If
            If encodecheck = 1 Then
                ' Option order: threads, inpoint, input, Form3.start, outpoint, rate, deinterlace
                ' filter, size, timecode, PCM audio and DNxHD video at 36M, then the quoted temp
                ' output ending in .mov.
                arguments = " -threads 8" & inpoint & " -i " & Chr(34) & item & Chr(34) & Form3.start & outpoint & vitesse & drop & taille & timecode & "-acodec pcm_s16le -vcodec dnxhd -b:v 36M " & Chr(34) & destination & ".mov" & Chr(34)
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " & namefrom
                    objProcess.StartInfo.Arguments = arguments
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim sfd As New SaveFileDialog()
                        sfd.RestoreDirectory = True
                        sfd.ShowHelp = True
                        sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        sfd.Title = "Sauvegarde fichier"
                        sfd.Filter = "Tous les fichiers|*.*"
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() sfd.ShowDialog(Me))), DialogResult) = DialogResult.OK Then
                            Dim fichiersave As String = sfd.FileName & ".enc"
                            Dim sw As New StreamWriter(fichiersave)
                            If inpoint <> vbNullString Then
                                ' The saved file is built as in the MP3 worker, with the .mov
                                ' output path removed and _DNxHD_36.mov as the last line.
                                sw.Write("ffmpeg" & arguments.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & destination & ".mov" & Chr(34), "") & vbCrLf & inpoint & vbCrLf & "_DNxHD_36.mov")
                            Else
                                sw.Write("ffmpeg" & arguments.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & destination & ".mov" & Chr(34), "") & vbCrLf & inpoint & vbCrLf & "_DNxHD_36.mov")
                            End If
                            sw.Close()
                        Else
                            cancelled = True
                        End If
                        savecode = False
                        Exit Sub
                    Else
                        start()
                        If cancelled = True Then
                            My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                            Exit Sub
                        End If
                        If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                            Process.Start(dest.Text)
                        ElseIf CheckBox2.Checked = True Then
                            Dim fld As FileInfo = My.Computer.FileSystem.GetFileInfo(item)
                            Process.Start(fld.DirectoryName)
                        End If
                        ' Moves the temp .mov to destchemin, for example C:\clips\a_DNxHD_36.mov
                        ' for the source a.avi.
                        My.Computer.FileSystem.MoveFile(msdir, destchemin, True)
                        My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        If My.Computer.FileSystem.GetFileInfo(destchemin).Length = 0 Then
                            My.Computer.FileSystem.DeleteFile(destchemin)
                            listbox1_itemerr.Add(item)
                            Me.fencode.Text -= 1
                        Else
                            encoded = True
                        End If
                    End If
                Catch
                    My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    listbox1_itemerr.Add(item)
                    Me.fencode.Text -= 1
                End Try
                ' The upload wait works as in the MP3 worker. The next file starts only after
                ' uploadfile is emptied.
                If Form7.FTP <> vbNullString And cancelled = False And encoded Then
                    uploadfile = destchemin
                    destinationpath = pathdestination
                    upload()
                    Do
                        Thread.Sleep(100)
                    Loop While uploadfile <> vbNullString
                End If
                ' TimecodeUpgrade() runs after every file that reached encoding, whether it
                ' succeeded or failed. It does not run for files skipped with No.
                TimecodeUpgrade()
            End If
        Next
        If listbox1_itemerr.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf & vbCrLf & String.Join(Environment.NewLine, listbox1_itemerr.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Shows the DNxHD 36 done message only when neither cancelled nor cancelftp is set.
    ''' </summary>
    Private Sub DNxHD36_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DNxHD36.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en DNxHD 36 terminé !"
        End If
    End Sub

    ''' <summary>
    ''' Same flow as DNxHD36_DoWork, but it encodes at 120M to a _DNxHD_120.mov. Interlaced sources
    ''' are kept interlaced rather than deinterlaced.
    ''' </summary>
    Private Sub DNxHD120_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles DNxHD120.DoWork
        CheckForIllegalCrossThreadCalls = False
        Dim listbox1_itemerr As New List(Of String)
        Dim tc, msdir, pathdestination, namefrom, destination, fichier, arguments, dir3, drop, timecode, taille As String
        Dim foldercreat As DirectoryInfo
        Dim ddeleted As DirectoryInfo
        Dim vitesse As String

        For Each item As String In ListBox1.Items
            Me.boxencode.ForeColor = Color.DarkGray
            tc = "-i " & Chr(34) & item & Chr(34) & " -show_frames"
            objframe.StartInfo.Arguments = tc
            framedata()
            If CheckBox3.Checked Then
                pathdestination = Me.dest.Text
            Else
                pathdestination = Path.GetDirectoryName(item)
                dest.Text = pathdestination
            End If
            namefrom = Path.GetFileName(item)
            foldercreat = New DirectoryInfo(pathdestination)
            Dim tempname As String = TempFolderName(pathdestination)
            foldercreat.CreateSubdirectory(tempname)
            dir3 = pathdestination & "\" & tempname & "\"
            ddeleted = New DirectoryInfo(dir3)
            ddeleted.Attributes = IO.FileAttributes.Hidden
            msdir = dir3 & namefrom & ".mov"
            fichier = Path.GetFileNameWithoutExtension(namefrom)
            Dim destchemin As String = pathdestination & "\" & fichier & "_DNxHD_120.mov"
            destination = pathdestination & "\" & tempname & "\" & namefrom
            If Form2.btimecode1 <> vbNullString And Form2.btimecode2 <> vbNullString And Form2.btimecode3 <> vbNullString And Form2.btimecode4 <> vbNullString Then
                timecode = "-timecode " & Form2.btimecode1 & ":" & Form2.btimecode2 & ":" & Form2.btimecode3 & ":" & Form2.btimecode4 & " "
            Else
                timecode = vbNullString
            End If
            inoutfunction()
            If Form2.rate <> vbNullString Then
                vitesse = " -r 25 "
            Else
                vitesse = " "
            End If
            ' When entrelace is 1, +ildct encodes the video as interlaced and -top passes tff as
            ' the field order. Otherwise drop is a single space that still separates 120M from the
            ' output path.
            If entrelace = 1 Then
                drop = " -flags +ildct -top " & tff & " "
            Else
                drop = " "
            End If
            If dnxhdwidth < 1280 Then
                taille = "-s 1280x720 "
            ElseIf dnxhdwidth < 1920 Then
                taille = "-s 1920x1080 "
            Else
                taille = vbNullString
            End If
            Dim encodecheck As Integer = 1
            If File.Exists(destchemin) Then
                Dim popup As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fichier & "_DNxHD_120.mov existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                If popup = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf popup = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    encodecheck = 0
                End If
            End If
            If encodecheck = 1 Then
                ' Here drop comes after "-b:v 120M" and just before the output path. Its leading
                ' and trailing spaces keep the options apart.
                arguments = " -threads 8" & inpoint & " -i " & Chr(34) & item & Chr(34) & Form3.start & outpoint & vitesse & taille & timecode & "-acodec pcm_s16le -vcodec dnxhd -b:v 120M" & drop & Chr(34) & destination & ".mov" & Chr(34)
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " & namefrom
                    objProcess.StartInfo.Arguments = arguments
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim sfd As New SaveFileDialog()
                        sfd.RestoreDirectory = True
                        sfd.ShowHelp = True
                        sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        sfd.Title = "Sauvegarde fichier"
                        sfd.Filter = "Tous les fichiers|*.*"
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() sfd.ShowDialog(Me))), DialogResult) = DialogResult.OK Then
                            Dim fichiersave As String = sfd.FileName & ".enc"
                            Dim sw As New StreamWriter(fichiersave)
                            If inpoint <> vbNullString Then
                                ' Same reduction as the other workers, with _DNxHD_120.mov as the
                                ' suffix line.
                                sw.Write("ffmpeg" & arguments.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & destination & ".mov" & Chr(34), "") & vbCrLf & inpoint & vbCrLf & "_DNxHD_120.mov")
                            Else
                                sw.Write("ffmpeg" & arguments.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & destination & ".mov" & Chr(34), "") & vbCrLf & inpoint & vbCrLf & "_DNxHD_120.mov")
                            End If
                            sw.Close()
                        Else
                            cancelled = True
                        End If
                        savecode = False
                        Exit Sub
                    Else
                        start()
                        If cancelled = True Then
                            My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                            Exit Sub
                        End If
                        If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                            Process.Start(dest.Text)
                        ElseIf CheckBox2.Checked = True Then
                            Dim fld As FileInfo = My.Computer.FileSystem.GetFileInfo(item)
                            Process.Start(fld.DirectoryName)
                        End If
                        My.Computer.FileSystem.MoveFile(msdir, destchemin, True)
                        My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        If My.Computer.FileSystem.GetFileInfo(destchemin).Length = 0 Then
                            My.Computer.FileSystem.DeleteFile(destchemin)
                            listbox1_itemerr.Add(item)
                            Me.fencode.Text -= 1
                        Else
                            encoded = True
                        End If
                    End If
                Catch
                    My.Computer.FileSystem.DeleteDirectory(dir3, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    listbox1_itemerr.Add(item)
                    Me.fencode.Text -= 1
                End Try
                If Form7.FTP <> vbNullString And cancelled = False And encoded Then
                    uploadfile = destchemin
                    destinationpath = pathdestination
                    upload()
                    Do
                        Thread.Sleep(100)
                    Loop While uploadfile <> vbNullString
                End If
                ' Runs after each file that reached encoding, just as in the 36M worker.
                TimecodeUpgrade()
            End If
        Next
        If listbox1_itemerr.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf & vbCrLf & String.Join(Environment.NewLine, listbox1_itemerr.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Shows the DNxHD 120 done message only when neither cancelled nor cancelftp is set.
    ''' </summary>
    Private Sub DNxHD120_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DNxHD120.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en DNxHD 120 terminé !"
        End If
    End Sub


End Class
End Namespace

' Batch-encodes every file listed in ListBox1 with an external encoder, run from two
' BackgroundWorker handlers: one makes PAL DV .mov files, optionally with a burned-in or metadata
' timecode, and the other makes H.264 files. For each source the worker picks an output folder and
' creates a hidden work folder inside it. It builds an argument string on objProcess and calls
' start(), then moves the result out of the work folder and deletes the folder. Progress,
' cancellation, the save-arguments-only mode and FTP upload are shared through form fields such as
' cancelled, savecode and uploadfile. Each RunWorkerCompleted handler calls termine() and reports
' success only when neither cancelled nor cancelftp is set.
Imports System.IO
Imports System.ComponentModel
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading
Imports System.Windows
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Security.AccessControl
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form
    ''' <summary>
    ''' Runs on the DV worker thread, one source file per pass; files that fail are gathered and
    ''' reported together once the loop ends.
    ''' </summary>
    Private Sub DV_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles DV.DoWork
        ' Turns off cross-thread checking so this worker thread can read and write ListBox1, dest,
        ' boxencode, fencode and the checkboxes directly.
        Control.CheckForIllegalCrossThreadCalls = False
        Dim error_files As List(Of String) = New List(Of String)
        Dim source_file As String
        For Each source_file In ListBox1.Items
            boxencode.ForeColor = Color.DarkGray
            ' The source is probed through objdata and data() only when all four Form2 timecode
            ' parts are non-empty; in VB a String compared with Nothing is treated as "".
            If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                Dim paramsDATA As String = "-i """ & source_file & """"
                objdata.StartInfo.Arguments = paramsDATA
                data()
            End If

            Dim outputfolder As String
            ' With CheckBox3 unchecked, each file is written next to its source, and dest.Text is
            ' overwritten to show that folder.
            If CheckBox3.Checked Then
                outputfolder = dest.Text
            Else
                outputfolder = Path.GetDirectoryName(source_file)
                dest.Text = outputfolder
            End If
            Dim outputfile_noext_srcfile As String = Path.GetFileName(source_file)
            Dim directory As New DirectoryInfo(outputfolder)
            ' The work folder takes a name that no folder there has yet. It is hidden so intermediate
            ' files stay out of view in the output folder.
            Dim tempname As String = TempFolderName(outputfolder)
            directory.CreateSubdirectory(tempname)
            Dim tempPath As String = outputfolder & "\" & tempname & "\"
            Dim info As DirectoryInfo = New DirectoryInfo(tempPath)
            info.Attributes = FileAttributes.Hidden
            ' Must match the path that the end of params produces: finalname & ".mov". For
            ' "clip.avi", both give workfolder\clip.avi.mov.
            Dim outputfile As String = tempPath & outputfile_noext_srcfile & ".mov"
            ' Only the base name ("clip") is used to build the final destination name.
            Dim nomdefichierfinalAVI = Path.GetFileNameWithoutExtension(outputfile_noext_srcfile)
            Dim finalname As String = outputfolder & "\" & tempname & "\" & outputfile_noext_srcfile
            Dim timecode_really1 As String = Form2.timecode1
            Dim timecode_really2 As String = Form2.timecode2
            Dim timecode_really3 As String = Form2.timecode3
            Dim timecode_really4 As String = Form2.timecode4
            Dim b_timecode As String
            ' When all four btimecode parts are set, the result is " -timecode h:m:s:f ", which
            ' writes a start timecode into the output. Otherwise it is a single space that keeps
            ' the arguments separated.
            If Not Form2.btimecode1 = Nothing And Not Form2.btimecode2 = Nothing And Not Form2.btimecode3 = Nothing And Not Form2.btimecode4 = Nothing Then
                b_timecode = (" -timecode " & Form2.btimecode1 & ":" & Form2.btimecode2 & ":" & Form2.btimecode3 & ":" & Form2.btimecode4 & " ")
            Else
                b_timecode = " "
            End If
            ' When all eight Form3 start and length parts are set, the burned-in timecode is
            ' shifted back by the start point. Each part is shifted on its own, with no carry
            ' between parts.
            If Not Form3.start1 = Nothing And Not Form3.start2 = Nothing And Not Form3.start3 = Nothing And Not Form3.start4 = Nothing And Not Form3.length1 = Nothing And Not Form3.length2 = Nothing And Not Form3.length3 = Nothing And Not Form3.length4 = Nothing Then
                Dim hour_in_sec As Double = CDbl(timecode_really1) - CDbl(Form3.start1)
                timecode_really1 = CStr(hour_in_sec)
                Dim minute_in_sec As Double = CDbl(timecode_really2) - CDbl(Form3.start2)
                timecode_really2 = CStr(minute_in_sec)
                Dim second_in_sec As Double = CDbl(timecode_really3) - CDbl(Form3.start3)
                timecode_really3 = CStr(second_in_sec)
                ' The frame part subtracts start4 divided by 40. For example, timecode4 "12" with
                ' start4 "20" gives 12 − 0.5 = 11.5.
                Dim frame_in_sec As Double = CDbl(timecode_really4) - (CDbl(Form3.start4) / 40)
                timecode_really4 = CStr(frame_in_sec)
            End If
            ' The inpoint and outpoint strings spliced around -i in the arguments below are read
            ' after this call.
            inoutfunction()
            Dim encode_dv As Integer = 1
            Dim destinationfile2 As String
            Dim params As String
            ' And binds tighter than Or, so this branch runs when all four timecode parts are set
            ' or when all four btimecode parts are set. Either case gives the _DV_TC.mov suffix.
            If Not Form2.timecode1 = Nothing And Not Form2.timecode2 = Nothing And Not Form2.timecode3 = Nothing And Not Form2.timecode4 = Nothing Or Not Form2.btimecode1 = Nothing And Not Form2.btimecode2 = Nothing And Not Form2.btimecode3 = Nothing And Not Form2.btimecode4 = Nothing Then
                destinationfile2 = outputfolder & "\" & nomdefichierfinalAVI & "_DV_TC.mov"

                ' Cancel removes the work folder, sets cancelled and ends the whole batch. No
                ' removes the work folder and skips only this file. Yes keeps going, and MoveFile
                ' later overwrites the existing file.
                If File.Exists(destinationfile2) Then
                    Dim ans As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & nomdefichierfinalAVI & "_DV_TC.mov existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If ans = Windows.Forms.DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf ans = Windows.Forms.DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                        encode_dv = 0
                    End If
                End If
                If Not Form2.timecode1 = Nothing And Not Form2.timecode2 = Nothing And Not Form2.timecode3 = Nothing And Not Form2.timecode4 = Nothing Then
                    ' The timecode is burned in with ffmpeg's drawtext filter. It is centred
                    ' horizontally two line heights above the bottom edge, drawn in white on a
                    ' semi-transparent black box, at font size tc and 25 fps. ComboBox2's "16/9"
                    ' style text becomes "16:9" for -aspect.
                    params = " -threads 8" & inpoint & " -i """ & source_file & """" & Form3.start & outpoint & " -aspect " & ComboBox2.Text.Replace("/", ":") & " -acodec pcm_s16le -ar 48000 -ac 2 -s 720x576 -vcodec dvvideo -b:v 25000 -r 25" & " -vf ""drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" & timecode_really1 & "\:" & timecode_really2 & "\:" & timecode_really3 & "\:" & timecode_really4 & "': r=25: x=(w-tw)/2: y=h-(2*lh): fontcolor=white: fontsize=" & tc & ": box=1: boxcolor=0x00000099""" + b_timecode + """" & finalname & ".mov"""
                Else
                    ' Without burned-in timecode, only the optional -timecode metadata from
                    ' b_timecode is added. The output is still PAL DV: 720x576 at 25 fps with
                    ' 16-bit PCM stereo audio at 48 kHz.
                    params = " -threads 8" & inpoint & " -i """ & source_file & """" & Form3.start & outpoint & " -aspect " & ComboBox2.Text.Replace("/", ":") & " -acodec pcm_s16le -ar 48000 -ac 2 -s 720x576 -vcodec dvvideo -b:v 25000 -r 25" + b_timecode + """" & finalname & ".mov"""
                End If
            Else

                destinationfile2 = outputfolder & "\" & nomdefichierfinalAVI & "_DV.mov"

                If File.Exists(destinationfile2) Then
                    Dim ans As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & nomdefichierfinalAVI & "_DV.mov existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If ans = Windows.Forms.DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf ans = Windows.Forms.DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                        encode_dv = 0
                    End If
                End If
                ' Neither timecode set is present, so the output carries no timecode and is named
                ' _DV.mov.
                params = " -threads 8" & inpoint & " -i """ & source_file & """" & Form3.start & outpoint & " -aspect " & ComboBox2.Text.Replace("/", ":") & " -acodec pcm_s16le -ar 48000 -ac 2 -s 720x576 -vcodec dvvideo -b:v 25000 -r 25 """ & finalname & ".mov"""
            End If
            If encode_dv = 1 Then
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " & outputfile_noext_srcfile
                    objProcess.StartInfo.Arguments = params
                    ' In save mode nothing is encoded. The work folder is removed at once, and the
                    ' arguments are written to a file the user picks.
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                        Dim selectcodepath As SaveFileDialog = New SaveFileDialog
                        selectcodepath.RestoreDirectory = True
                        selectcodepath.ShowHelp = True
                        selectcodepath.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
                        selectcodepath.Title = "Sauvegarde fichier"
                        selectcodepath.Filter = "Tous les fichiers|*.*"
                        ' The dialog is shown through Invoke so it opens on the UI thread with the
                        ' form as owner; its result decides whether a file is written.
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() selectcodepath.ShowDialog(Me))), DialogResult) = DialogResult.OK Then
                            ' ".enc" is appended to whatever name the user typed.
                            Dim writecode As String = selectcodepath.FileName & ".enc"
                            Dim filewrite As New StreamWriter(writecode)
                            If Not inpoint = Nothing Then
                                ' The threads option, inpoint, " -i ", the quoted source and the
                                ' quoted output are stripped out, leaving the reusable options.
                                ' Line two holds inpoint and line three the output suffix.
                                filewrite.Write(("ffmpeg" & params.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace("""" & source_file & """", "").Replace("""" & finalname & ".mov""", "")) & vbNewLine & inpoint & vbNewLine & "_DV.mov")
                            Else
                                filewrite.Write(("ffmpeg" & params.Replace(" -threads 8", "").Replace(" -i ", "").Replace("""" & source_file & """", "").Replace("""" & finalname & ".mov""", "")) & vbNewLine & inpoint & vbNewLine & "_DV.mov")
                            End If
                            filewrite.Close()
                        Else
                            cancelled = True
                        End If
                        savecode = False
                        ' Save mode is reset and the whole handler ends, so only the first listed
                        ' file's arguments are ever saved.
                        Exit Sub
                    End If
                    start()
                    ' If cancelled is set after start(), the work folder is removed and the rest
                    ' of the batch is skipped.
                    If cancelled Then
                        My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If

                    ' Process.Start with a folder path opens that folder in the shell. With
                    ' CheckBox3 off, dest.Text already holds the source folder, so both branches
                    ' open the output location.
                    If CheckBox2.Checked And CheckBox3.Checked Then
                        Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked Then
                        Dim dateiInfoReader As System.IO.FileInfo
                        dateiInfoReader = My.Computer.FileSystem.GetFileInfo(source_file)
                        Process.Start(dateiInfoReader.DirectoryName)
                    End If
                    ' MoveFile overwrites any existing destination. If the encoder left no output,
                    ' this throws, and the Catch below counts the file as failed.
                    My.Computer.FileSystem.MoveFile(outputfile, destinationfile2, True)
                    My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                    Dim filedestination As System.IO.FileInfo
                    filedestination = My.Computer.FileSystem.GetFileInfo(destinationfile2)
                    ' A zero-byte result counts as a failed encode: it is deleted, listed as an
                    ' error and subtracted from the fencode counter.
                    If filedestination.Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(destinationfile2)
                        error_files.Add(source_file)
                        ' fencode.Text holds a number, and late-bound conversion lets it be
                        ' decremented as text.
                        fencode.Text = fencode.Text - 1
                    Else
                        encoded = True
                    End If
                Catch
                    ' Any exception in this file's steps removes the work folder and marks only
                    ' this file as failed; the loop goes on to the next one.
                    My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                    error_files.Add(source_file)
                    fencode.Text = fencode.Text - 1
                End Try

                ' Upload runs only when an FTP target is set, the file encoded with non-zero
                ' length and nothing was cancelled.
                If Not Form7.FTP = Nothing And Not cancelled And encoded Then
                    uploadfile = destinationfile2
                    destinationpath = outputfolder
                    upload()
                    ' Polls every 100 ms and blocks this worker until uploadfile is set back to
                    ' Nothing, so files are uploaded one at a time.
                    Do
                        System.Threading.Thread.Sleep(100)
                    Loop While uploadfile <> Nothing
                End If
                ' Called after every file that passed the overwrite prompt, whether the encode
                ' succeeded or not.
                TimecodeUpgrade()
            End If
        Next
        ' Not reached when the batch ended through Cancel or save mode, since those paths leave
        ' with Exit Sub.
        If error_files.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(System.Environment.NewLine, error_files.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' termine() always runs. The completion text is shown only when neither encoding nor FTP was
    ''' cancelled.
    ''' </summary>
    Private Sub DV_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DV.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en DV PAL terminé !"
        End If
    End Sub
    ''' <summary>
    ''' Same per-file flow as the DV worker, but it produces H.264 and never applies timecodes or
    ''' Form3 trim points.
    ''' </summary>
    Private Sub h264_TBD_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles h264_TBD.DoWork
        Control.CheckForIllegalCrossThreadCalls = False

        Dim error_files As List(Of String) = New List(Of String)
        Dim source_file As String
        For Each source_file In ListBox1.Items
            boxencode.ForeColor = Color.DarkGray
            ' Frames are probed with -show_frames through objframe and framedata() before
            ' entrelace and tff are read below.
            Dim paramsFRAMES As String = "-i """ & source_file & """ -show_frames"
            objframe.StartInfo.Arguments = paramsFRAMES
            framedata()
            Dim outputfolder As String
            If CheckBox3.Checked Then
                outputfolder = dest.Text
            Else
                outputfolder = Path.GetDirectoryName(source_file)
                dest.Text = outputfolder
            End If
            Dim outputfile_noext_srcfile As String = Path.GetFileName(source_file)
            Dim directory As New DirectoryInfo(outputfolder)
            Dim tempname As String = TempFolderName(outputfolder)
            directory.CreateSubdirectory(tempname)
            Dim tempPath As String = outputfolder & "\" & tempname & "\"
            Dim info As DirectoryInfo = New DirectoryInfo(tempPath)
            info.Attributes = FileAttributes.Hidden
            ' ComboBox2.Text is used here as the container suffix, so this path matches finalname
            ' & ComboBox2.Text at the end of params.
            Dim outputfile As String = tempPath & outputfile_noext_srcfile & ComboBox2.Text
            Dim nomdefichierfinalAVI = Path.GetFileNameWithoutExtension(outputfile_noext_srcfile)
            Dim destinationfile As String = outputfolder & "\" & nomdefichierfinalAVI & "_H.264" & ComboBox2.Text
            Dim finalname As String = outputfolder & "\" & tempname & "\" & outputfile_noext_srcfile
            ' The trailing space keeps the pixel-format option apart from the quoted output path
            ' that follows it.
            Dim cinqcinq As String = "-pix_fmt yuv420p "
            Dim deinter As String

            If entrelace = 1 Then
                ' yadif is used with mode 0 (one output frame per input frame), field parity from
                ' tff, and 0 to deinterlace every frame. When not interlaced, deinter is Nothing,
                ' which concatenates as nothing.
                deinter = " -filter:v yadif=0:" & tff & ":0"
            Else
                deinter = Nothing
            End If

            Dim encode_420 As Integer = 1
            ' Same three-way overwrite prompt as the DV worker: Cancel ends the batch, No skips
            ' this file, Yes overwrites on move.
            If File.Exists(destinationfile) Then
                Dim ans As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & nomdefichierfinalAVI & "_H.264" & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If ans = Windows.Forms.DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf ans = Windows.Forms.DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                    encode_420 = 0
                End If
            End If
            If encode_420 = 1 Then
                ' The settings are AAC audio at 192k and 48 kHz, and x264 High profile at level 51
                ' and 1400k video, with yuv420p pixels.
                Dim params As String = " -threads 8 -i """ & source_file & """" & deinter & " -b:a 192k -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v 1400k " & cinqcinq & """" & finalname & ComboBox2.Text & """"
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " & outputfile_noext_srcfile
                    objProcess.StartInfo.Arguments = params
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                        Dim selectcodepath As SaveFileDialog = New SaveFileDialog
                        selectcodepath.RestoreDirectory = True
                        selectcodepath.ShowHelp = True
                        selectcodepath.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        selectcodepath.Title = "Sauvegarde fichier"
                        selectcodepath.Filter = "Tous les fichiers|*.*"
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() selectcodepath.ShowDialog(Me))), DialogResult) = DialogResult.OK Then
                            Dim writecode As String = selectcodepath.FileName & ".enc"
                            Dim filewrite As New StreamWriter(writecode)
                            If Not inpoint = Nothing Then
                                ' Stripping inpoint still runs if it is set, even though it never
                                ' appears in these H.264 arguments. The third line records
                                ' "_H.264" plus the container suffix.
                                filewrite.Write(("ffmpeg" & params.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace("""" & source_file & """", "").Replace("""" & finalname & ComboBox2.Text & """", "")) & vbNewLine & inpoint & vbNewLine & "_H.264" & ComboBox2.Text)
                            Else
                                filewrite.Write(("ffmpeg" & params.Replace(" -threads 8", "").Replace(" -i ", "").Replace("""" & source_file & """", "").Replace("""" & finalname & ComboBox2.Text & """", "")) & vbNewLine & inpoint & vbNewLine & "_H.264" & ComboBox2.Text)
                            End If
                            filewrite.Close()
                        Else
                            cancelled = True
                        End If
                        savecode = False
                        Exit Sub
                    End If
                    ' start() is the only hand-off to the encoder, so objProcess's arguments must
                    ' already be set.
                    start()
                    If cancelled Then
                        My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If
                    If CheckBox2.Checked And CheckBox3.Checked Then
                        Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked Then
                        Dim dateiInfoReader As System.IO.FileInfo
                        dateiInfoReader = My.Computer.FileSystem.GetFileInfo(source_file)
                        Process.Start(dateiInfoReader.DirectoryName)
                    End If
                    ' A missing output makes MoveFile throw, and the Catch below treats this file
                    ' as failed.
                    My.Computer.FileSystem.MoveFile(outputfile, destinationfile, True)
                    My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                    Dim filedestination As System.IO.FileInfo
                    filedestination = My.Computer.FileSystem.GetFileInfo(destinationfile)
                    ' Zero-length output is deleted, listed as an error and taken off the fencode
                    ' count.
                    If filedestination.Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(destinationfile)
                        error_files.Add(source_file)
                        fencode.Text = fencode.Text - 1
                    Else
                        encoded = True
                    End If
                Catch
                    My.Computer.FileSystem.DeleteDirectory(tempPath, DeleteDirectoryOption.DeleteAllContents)
                    error_files.Add(source_file)
                    fencode.Text = fencode.Text - 1
                End Try


                ' Same upload gate as the DV worker: the file must be encoded, nothing cancelled
                ' and an FTP target set.
                If Not Form7.FTP = Nothing And Not cancelled And encoded Then
                    uploadfile = destinationfile
                    destinationpath = outputfolder
                    upload()
                    ' The worker stays here until uploadfile is cleared, so the next file starts
                    ' only after the upload ends.
                    Do
                        System.Threading.Thread.Sleep(100)
                    Loop While uploadfile <> Nothing
                End If
            End If
        Next
        If error_files.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(System.Environment.NewLine, error_files.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the DV completion handler, with the H.264 success text.
    ''' </summary>
    Private Sub h264_TBD_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles h264_TBD.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en H.264 terminé !"
        End If
    End Sub
End Class
End Namespace

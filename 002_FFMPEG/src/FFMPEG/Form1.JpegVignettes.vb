' Runs two background encoding jobs over every path in ListBox1: jpeg turns each source into a
' QuickTime MJPEG .mov, optionally with a burned-in timecode and a metadata timecode, and
' Vignettes turns each source into a .jpg still. Both follow the same path per file: pick the
' destination folder, create a hidden temp subfolder, build an ffmpeg argument string on
' objProcess, call start(), move the temp output to its final name, then delete the temp folder.
' Both share form state: the cancelled and savecode flags, inpoint and outpoint, uploadfile for
' the FTP step, and the fencode counter. Files that fail are collected and reported in one message
' box after the loop, and each RunWorkerCompleted handler calls termine() before setting the final
' status text.
Imports System.IO
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports System.Threading
Imports System.Windows
Imports System.Runtime.InteropServices
Imports System.Security
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Convert
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.Net.Mail

Namespace FFMPEG
Partial Public Class Form1

    ''' <summary>
    ''' Encodes each listed file to MJPEG .mov. For each file the user may be asked whether to
    ''' overwrite: Cancel stops the whole batch, No skips only that file, Yes lets the move replace
    ''' it. When savecode is set, the ffmpeg command is written to a file instead of being run, and
    ''' the worker ends after the first file.
    ''' </summary>
    Private sub jpeg_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles jpeg.DoWork
        ' DoWork runs on a background thread, so the cross-thread check is turned off to let this
        ' loop read and write the form's controls directly.
        Control.CheckForIllegalCrossThreadCalls = False
        Dim lines As New List(Of String)
        For Each line As String In ListBox1.Items
        boxencode.ForeColor = Color.DarkGray
            Dim destination As String
            ' With CheckBox3 checked, every output goes to the folder in dest; otherwise the
            ' source's own folder is used and copied into dest, which the open-folder step below
            ' then relies on.
            If CheckBox3.Checked = True Then
                destination = dest.Text
            Else : destination = Path.GetDirectoryName(line)
                dest.Text = destination
            End If
            ' In VB, And binds tighter than Or, so this reads (all four burn-in timecode fields
            ' set) Or croped set. In that case objdata is run through data() with only the quoted
            ' input path as its arguments.
            If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Or Form2.croped <> Nothing Then
                Dim arguments As String
                arguments = "-i " + Chr(34) + line + Chr(34)
                objdata.StartInfo.Arguments = arguments
                data()
            End If

            Dim filename2 As String = Path.GetFileName(line)

            ' The temp subfolder holds ffmpeg's output until it is moved to its final name. It is
            ' deleted again on every exit path shown below: cancel, skip, save-code, success and
            ' exception.
            Dim stemp As New DirectoryInfo(destination)
            Dim tempname As String = TempFolderName(destination)
            stemp.CreateSubdirectory(tempname)

            Dim pathfichiertemp As String = destination + "\" + tempname + "\"

            Dim tempfolder As DirectoryInfo = New DirectoryInfo(pathfichiertemp)

            tempfolder.Attributes = FileAttributes.Hidden

            ' outq and outputfile + ".mov" name the same file, for example
            ' D:\out\tmp\clip.mxf.mov. ffmpeg writes to the second name and MoveFile reads from
            ' the first, so the two expressions must stay in step.
            Dim outq As String = (pathfichiertemp) + (filename2) + (".mov")

            Dim filename As String = System.IO.Path.GetFileNameWithoutExtension(filename2)

            Dim outputfile As String = destination + "\" + tempname + "\" + filename2


            ' This call comes before the argument strings below read inpoint and outpoint.
            inoutfunction()
            Dim TC1, TC2, TC3, TC4 As String
            TC1 = Form2.timecode1
            TC2 = Form2.timecode2
            TC3 = Form2.timecode3
            TC4 = Form2.timecode4

            Dim tc5 As String
            ' Builds the metadata timecode option only when all four btimecode fields are set. For
            ' example, 10, 00, 00 and 00 give " -timecode 10:00:00:00 ". Otherwise the option is
            ' just a space.
            If Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing Then
                tc5 = " -timecode " + Form2.btimecode1 + ":" + Form2.btimecode2 + ":" + Form2.btimecode3 + ":" + Form2.btimecode4 + (" ")
            Else : tc5 = (" ")
            End If

            ' When Form3 has a full start and length, the burned-in timecode fields are shifted
            ' back by the start fields. The strings are converted to numbers for the subtraction
            ' and back to strings afterwards, and the fourth field subtracts Form3.start4 divided
            ' by 40.
            If Form3.start1 <> Nothing And Form3.start2 <> Nothing And Form3.start3 <> Nothing And Form3.start4 <> Nothing And Form3.length1 <> Nothing And Form3.length2 <> Nothing And Form3.length3 <> Nothing And Form3.length4 <> Nothing Then
                TC1 = TC1 - Form3.start1
                TC2 = TC2 - Form3.start2
                TC3 = TC3 - Form3.start3
                TC4 = TC4 - Form3.start4 / 40
            End If

            Dim entre As String
            ' With a full burn-in timecode, the deinterlace filter starts with a comma so it is
            ' appended to the drawtext chain inside the quoted -vf. Without a timecode it needs
            ' its own " -vf". The two forms must not be swapped.
            If entrelace = 1 And Form2.timecode1 = Nothing And Form2.timecode2 = Nothing And Form2.timecode3 = Nothing And Form2.timecode4 = Nothing Then
                entre = " -vf yadif=0:" + tff + ":0"
            ElseIf entrelace = 1 And Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                entre = "," + "yadif=0:" + tff + ":0"
            Else
                entre = Nothing
            End If

            Dim aspect2, aspect3 As String
            ' "Source" keeps the source frame size. Any other value is passed to ffmpeg as the -s
            ' frame size.
            If Form2.jpgpixels = "Source" Then
                aspect2 = Nothing
                aspect3 = Nothing
            Else
                aspect2 = " -s "
                aspect3 = Form2.jpgpixels
            End If

            Dim ckreplace As Integer
            ckreplace = 1

            Dim QTname As String
            Dim argumentsqt As String
            ' Either kind of timecode adds the _QT_JPEG_TC suffix to the final name. A plain
            ' encode ends in _QT_JPEG.mov.
            If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Or Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing Then
                QTname = destination + "\" + filename + "_QT_JPEG_TC.mov"
                If System.IO.File.Exists(QTname) Then
                    ' Cancel deletes the temp folder, sets cancelled and leaves the whole batch.
                    ' No deletes the temp folder and sets ckreplace to 0, so this file is skipped
                    ' by Continue For. Yes changes nothing here, and MoveFile later overwrites the
                    ' existing file.
                    Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " + filename + "_QT_JPEG_TC.mov existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If result = System.Windows.Forms.DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf result = System.Windows.Forms.DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        ckreplace = 0
                    End If
                End If
                If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                    ' The drawtext filter burns the timecode, centred near the bottom, in white on
                    ' a semi-transparent black box, counting at r=25. Its font size comes from
                    ' Form1.tc, and entre and tc5 follow the closing quote of the filter.
                    argumentsqt = " -threads 8" + inpoint + " -i " + Chr(34) + line + Chr(34) + Form3.start + outpoint + aspect2 + aspect3 + " -qscale:v 2 -vcodec mjpeg -vf " + Chr(34) + "drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" + TC1 + "\:" + TC2 + "\:" + TC3 + "\:" + TC4 + "': r=25: x=(w-tw)/2: y=h-(2*lh): fontcolor=white: fontsize=" + Form1.tc + ": box=1: boxcolor=0x00000099" + (entre) + Chr(34) + (tc5) + Chr(34) + outputfile + ".mov" + Chr(34)
                Else : argumentsqt = " -threads 8" + inpoint + " -i " + Chr(34) + line + Chr(34) + Form3.start + outpoint + aspect2 + aspect3 + " -qscale:v 2 -vcodec mjpeg" + (entre) + (tc5) + Chr(34) + outputfile + ".mov" + Chr(34)
                End If
            Else
                QTname = destination + "\" + filename + "_QT_JPEG.mov"
                If System.IO.File.Exists(QTname) Then
                    Dim result2 As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " + filename + "_QT_JPEG.mov existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If result2 = System.Windows.Forms.DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf result2 = System.Windows.Forms.DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        ckreplace = 0
                    End If
                End If
                argumentsqt = " -threads 8" + inpoint + " -i " + Chr(34) + line + Chr(34) + Form3.start + outpoint + aspect2 + aspect3 + (entre) + " -qscale:v 2 -vcodec mjpeg " + Chr(34) + outputfile + ".mov" + Chr(34)
            End If

            If ckreplace = 1 Then
                Dim encodeok As Boolean = False

                Try


                    boxencode.Text = "En cours d'encodage : " + filename2
                    objProcess.StartInfo.Arguments = argumentsqt

                    ' Save-code mode: no encode runs. The temp folder is removed and a save dialog
                    ' is shown on the UI thread through Invoke. Dismissing the dialog sets
                    ' cancelled.
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim SaveFileDialog As New System.Windows.Forms.SaveFileDialog
                        SaveFileDialog.RestoreDirectory = True
                        SaveFileDialog.ShowHelp = True
                        SaveFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        SaveFileDialog.Title = "Sauvegarde fichier"
                        SaveFileDialog.Filter = "Tous les fichiers|*.*"
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() SaveFileDialog.ShowDialog(Me))), DialogResult) = System.Windows.Forms.DialogResult.OK Then
                            Dim Sauvefile As String = SaveFileDialog.FileName + ".enc"
                            Dim sw As New System.IO.StreamWriter(Sauvefile)
                            If Not Form1.inpoint = Nothing Then
                                ' The .enc file holds "ffmpeg" followed by the arguments without
                                ' threads, inpoint, every " -i ", the quoted input and the quoted
                                ' output. After that come a CRLF, inpoint, a CRLF and the output
                                ' suffix, so the input and output can be filled back in when the
                                ' file is reused.
                                sw.Write("ffmpeg" + argumentsqt.Replace(" -threads 8", "").Replace(Form1.inpoint, "").Replace(" -i ", "").Replace(Chr(34) + line + Chr(34), "").Replace(Chr(34) + outputfile + ".mov" + Chr(34), "") + (Chr(13)) + (Chr(10)) + Form1.inpoint + (Chr(13)) + (Chr(10)) + "_QT_JPEG.mov")
                            Else : sw.Write("ffmpeg" + argumentsqt.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) + line + Chr(34), "").Replace(Chr(34) + outputfile + ".mov" + Chr(34), "") + (Chr(13)) + (Chr(10)) + Form1.inpoint + (Chr(13)) + (Chr(10)) + "_QT_JPEG.mov")
                            End If
                            sw.Close()
                        Else
                            Form1.cancelled = True
                        End If
                        ' savecode is cleared so the next run encodes normally. Exit Sub ends the
                        ' batch after writing one command.
                        savecode = False : Exit Sub
                    End If

                    ' start() is called only after objProcess.StartInfo.Arguments holds this
                    ' file's command. cancelled is checked straight afterwards so that a stopped
                    ' encode never moves a partial output.
                    start()


                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If

                    ' Opens the output folder in the shell. With CheckBox3 checked that is dest;
                    ' otherwise it is the folder of the source file.
                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        System.Diagnostics.Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        Dim pathfichier As FileInfo = My.Computer.FileSystem.GetFileInfo(line)
                        System.Diagnostics.Process.Start(pathfichier.DirectoryName)
                    End If

                    ' The overwrite flag is True because the user has already agreed to replace
                    ' any existing QTname.
                    My.Computer.FileSystem.MoveFile(outq, QTname, True)

                    My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)


                    Dim fip As FileInfo = My.Computer.FileSystem.GetFileInfo(QTname)
                    ' A zero-length result counts as a failure rather than an output. encodeok
                    ' then stays False, which keeps the file out of the FTP upload below.
                    If fip.Length = 0 Then ' If file is empty remove it and count a + 1 (display error)
                        My.Computer.FileSystem.DeleteFile(QTname)
                        ' line still holds the source file, so its name is what gets listed.
                        lines.Add(line)
                        fencode.Text = fencode.Text - 1
                    End If
                    encodeok = fip.Length <> 0

                Catch ex As Exception
                    ' Any exception in the encode, move or size check records the source as failed
                    ' and lowers the fencode count by one, the same as an empty output.
                    My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    lines.Add(line)
                    fencode.Text = fencode.Text - 1

                End Try

                ' Upload runs only when an FTP target is set in Form7, the batch was not cancelled
                ' and the output is non-empty. The loop blocks the worker, polling every 100 ms,
                ' until uploadfile is set back to Nothing, so uploads happen one file at a time.
                If Not Form7.FTP = Nothing And cancelled = False And encodeok Then

                    uploadfile = QTname
                    destinationpath = destination
                    upload()
                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing

                End If

                ' TimecodeUpgrade runs once per file that was not skipped, after any upload.
                TimecodeUpgrade()

            Else
                Continue For
            End If

        Next
        ' Lists the source path of every failed file, one per line, in one error box after the
        ' loop.
        If lines.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" + vbNewLine + vbNewLine + String.Join(Environment.NewLine, lines.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' termine() always runs. The success text is set only when neither the encode nor the FTP step
    ''' was cancelled.
    ''' </summary>
    Private sub jpeg_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles jpeg.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en QT JPEG terminé !"
        End If
    End Sub
    ''' <summary>
    ''' Extracts one JPEG still per listed file into the destination as &lt;name&gt;.jpg. It follows
    ''' the same temp-folder, overwrite-prompt, save-code, failure-list and FTP flow as jpeg_DoWork,
    ''' but without timecode options.
    ''' </summary>
    Private sub Vignettes_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles Vignettes.DoWork
        Control.CheckForIllegalCrossThreadCalls = False
        Dim lines As New List(Of String)
        For Each line As String In ListBox1.Items
        boxencode.ForeColor = Color.DarkGray
            ' Before the encode, objframe is set to probe the file with -show_frames and
            ' framedata() is called.
            Dim arguments2 As String = "-i " + Chr(34) + line + Chr(34) + " -show_frames"
            objframe.StartInfo.Arguments = arguments2
            framedata()
            Dim values As String()
            Dim aspect As String
            ' A size with a colon divides both dimensions by its first number. For example, "2:1"
            ' gives "-vf scale=iw/2:ih/2 ". Any other non-Source value is passed as "-s <size> ".
            If Form2.taille = "Source" Then
                aspect = Nothing
            ElseIf Form2.taille.Contains(":") Then
                values = Form2.taille.Split(New Char(0) {":"c})
                aspect = "-vf scale=iw/" + values(0) + ":ih/" + values(0) + " "
            Else : aspect = "-s " + Form2.taille + " "

            End If


            Dim destination As String
            If CheckBox3.Checked = True Then
                destination = dest.Text
            Else
                destination = Path.GetDirectoryName(line)
                dest.Text = destination
            End If

            Dim filename2 As String = Path.GetFileName(line)

            Dim stemp As New DirectoryInfo(destination)
            Dim tempname As String = TempFolderName(destination)
            stemp.CreateSubdirectory(tempname)

            Dim pathfichiertemp As String = destination + "\" + tempname + "\"

            Dim tempfolder As DirectoryInfo = New DirectoryInfo(pathfichiertemp)

            tempfolder.Attributes = FileAttributes.Hidden

            ' outq equals outputfile + ".jpg" (for example D:\out\tmp\clip.mov.jpg), the name
            ' ffmpeg writes to. destfile drops the source extension, giving D:\out\clip.jpg.
            Dim outq As String = (pathfichiertemp) + (filename2) + (".jpg")

            Dim filename As String = System.IO.Path.GetFileNameWithoutExtension(filename2)

            Dim destfile As String = destination + "\" + filename + ".jpg"

            Dim outputfile As String = destination + "\" + tempname + "\" + filename2
            Dim entre As String
            ' Deinterlacing uses -filter:v here. It can stand alone because this command has no
            ' other video filter, although aspect may add its own -vf.
            If entrelace = 1 Then
                entre = " -filter:v yadif=0:" + tff + ":0"
            Else
                entre = Nothing
            End If

            inoutfunction()
            Dim ckname As Integer
            ckname = 1

            If System.IO.File.Exists(destfile) Then
                ' Cancel ends the whole batch. No skips only this file through ckname = 0. Yes
                ' lets the later MoveFile overwrite destfile.
                Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " + filename + ".jpg existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If result = System.Windows.Forms.DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf result = System.Windows.Forms.DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    ckname = 0
                End If
            End If

            If ckname = 1 Then

                ' -q:v 1 asks for the highest JPEG quality, -r 1 sets an output rate of one frame
                ' per second, and -an drops audio. Form3.start is placed after the input, and the
                ' scaling option comes last before the quoted output.
                Dim argumentsjpg As String = " -threads 8" + inpoint + " -i " + "" + Chr(34) + line + Chr(34) + Form3.start + entre + " -q:v 1 -r 1 -an " + (aspect) + Chr(34) + outputfile + ".jpg" + Chr(34)
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " + filename2
                    objProcess.StartInfo.Arguments = argumentsjpg
                    ' Save-code mode works as in jpeg_DoWork, but the .enc file records ".jpg" as
                    ' the output suffix.
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim SaveFileDialog As New System.Windows.Forms.SaveFileDialog
                        SaveFileDialog.RestoreDirectory = True
                        SaveFileDialog.ShowHelp = True
                        SaveFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        SaveFileDialog.Title = "Sauvegarde fichier"
                        SaveFileDialog.Filter = "Tous les fichiers|*.*"
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() SaveFileDialog.ShowDialog(Me))), DialogResult) = System.Windows.Forms.DialogResult.OK Then
                            Dim Sauvefile As String = SaveFileDialog.FileName + ".enc"
                            Dim sw As New System.IO.StreamWriter(Sauvefile)
                            If Not Form1.inpoint = Nothing Then
                                sw.Write("ffmpeg" + argumentsjpg.Replace(" -threads 8", "").Replace(Form1.inpoint, "").Replace(" -i ", "").Replace(Chr(34) + line + Chr(34), "").Replace(Chr(34) + outputfile + ".jpg" + Chr(34), "") + Chr(13) + Chr(10) + Form1.inpoint + Chr(13) + Chr(10) + ".jpg")
                            Else : sw.Write("ffmpeg" + argumentsjpg.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) + line + Chr(34), "").Replace(Chr(34) + outputfile + ".jpg" + Chr(34), "") + Chr(13) + Chr(10) + Form1.inpoint + Chr(13) + Chr(10) + ".jpg")
                            End If
                            sw.Close()
                        Else
                            Form1.cancelled = True
                        End If
                        savecode = False : Exit Sub
                    End If
                    start()
                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If
                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        System.Diagnostics.Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        Dim pathfichier As FileInfo = My.Computer.FileSystem.GetFileInfo(line)
                        System.Diagnostics.Process.Start(pathfichier.DirectoryName)
                    End If

                    ' Moves the still from the temp folder to its final name, replacing any file
                    ' the user agreed to overwrite.
                    My.Computer.FileSystem.MoveFile(outq, destfile, True)

                    My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Dim fip As FileInfo = My.Computer.FileSystem.GetFileInfo(destfile)
                    If fip.Length = 0 Then ' Si le fichier est vide le supprimer et +1 sur le n° d'erreur
                        My.Computer.FileSystem.DeleteFile(destfile)
                        lines.Add(line)
                        fencode.Text = fencode.Text - 1
                    Else
                        ' Only a non-empty still sets encoded, which is the condition for
                        ' uploading it.
                        encoded = True
                    End If

                Catch ex As Exception
                    My.Computer.FileSystem.DeleteDirectory(pathfichiertemp, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    lines.Add(line)
                    fencode.Text = fencode.Text - 1
                End Try


                ' Upload is blocking in the same way as in jpeg_DoWork: the worker polls every 100
                ' ms until uploadfile is reset.
                If Not Form7.FTP = Nothing And cancelled = False And encoded Then

                    uploadfile = destfile
                    destinationpath = destination
                    upload()
                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing

                End If

            Else : Continue For

            End If
        Next
        If lines.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" + vbNewLine + vbNewLine + String.Join(Environment.NewLine, lines.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' termine() always runs. The completion text is shown only when neither cancelled nor
    ''' cancelftp is set.
    ''' </summary>
    Private sub Vignettes_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles Vignettes.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Création d'image(s) terminée !"
        End If
    End Sub
End Class

End Namespace

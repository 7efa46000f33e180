' Encodes the files listed in ListBox1 to H.265 on a background worker by building ffmpeg command
' lines, one file at a time, until a cancel ends the loop. For each file it sets up objframe and
' objdata and calls framedata() and data(), then turns settings from Form2, Form3 and fields of
' this form into filter and option fragments. It picks one of six variants: timecode lossless,
' timecode, timecode two-pass, two-pass, lossless or plain. The variant fixes both the command
' text and the final file-name suffix. Output goes to a hidden work folder and is moved to its
' final name afterwards. Failed files are listed in one message at the end.
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.Threading
Imports System.IO
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices

Namespace FFMPEG
Partial Public Class Form1
    Inherits Office2007Form

    ''' <summary>
    ''' Handler for the h265_parametrable worker. sb collects the full path of every file that could
    ''' not be encoded, so one summary can be shown after the loop instead of one error per file.
    ''' </summary>
    Private Sub h265_parametrable_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles h265_parametrable.DoWork
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        Dim sb As New List(Of String)

        For Each file As String In ListBox1.Items

            boxencode.ForeColor = Color.DarkGray

            ' The arguments are built from the quoted input path plus -show_frames and stored on
            ' objframe before framedata() runs, so the call sees the current file rather than the
            ' previous one.
            Dim framecount1 As String = "-i " + Chr(34) + file + Chr(34) + " -show_frames"
            objframe.StartInfo.Arguments = framecount1
            framedata()

            ' objdata is only prepared and data() only called when all four burned-in timecode
            ' parts are set or a crop is requested. These are the cases that later read cropwidth,
            ' cropheight and croppixels.
            If (Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing) Or Form2.croped <> Nothing Then
                Dim getdata1 As String = "-i " + Chr(34) + file + Chr(34)
                objdata.StartInfo.Arguments = getdata1
                data()
            End If

            Dim tcpos As String
            Dim qualite As String = Form2.pixels

            Dim bitrate As String = Form2.debit
            Dim entrance As String
            Dim fileout2 As String
            Dim dest As String
            Dim sizeopt As String
            Dim shorterfile As String
            Dim fileout As String
            Dim fullname2 As String
            Dim finalname As String
            Dim fullname3 As String
            Dim bframesadd As String
            Dim fullname4 As String
            Dim tc1 As String
            Dim tc2 As String
            Dim tc3 As String
            Dim tc4 As String
            Dim btc As String
            Dim tcheight As String
            Dim audiobitrate As String

            ' An audio setting of "0" drops the audio stream with -an. Any other value is read as
            ' kilobits, so "128" gives " -b:a 128k".
            If Form2.audio = "0" Then
                audiobitrate = " -an"
            Else
                audiobitrate = " -b:a " & Form2.audio & "k"
            End If

            ' With CheckBox3 ticked, the output goes to the folder typed in the dest box.
            ' Otherwise it goes next to the source file, and that folder is written back into the
            ' box so later steps that read Me.dest.Text see it.
            If CheckBox3.Checked = True Then
                dest = Me.dest.Text
            Else
                dest = Path.GetDirectoryName(file)
                Me.dest.Text = dest
            End If
            shorterfile = Path.GetFileName(file)
            Dim createsubdirectory As New DirectoryInfo(dest)
            ' The encoder writes into a work folder in dest whose name no folder there has yet,
            ' and the file is only moved to its final name after a successful run.
            Dim tempname As String = TempFolderName(dest)
            ' The folder is made hidden so the partial output is not visible beside finished
            ' files. Every exit path below deletes it again.
            createsubdirectory.CreateSubdirectory(tempname)
            Dim folder As String = dest & "\" & tempname & "\"
            Dim tempfolder As New DirectoryInfo(folder)
            tempfolder.Attributes = FileAttributes.Hidden

            ' fullname2 and fullname3 & ComboBox2.Text name the same path, because folder is
            ' dest\tempname\. For example, with clip.mov and ".mp4" both give
            ' dest\tempname\clip.mov.mp4. The encoder writes to that file and the final move reads
            ' it back.
            fullname2 = folder & shorterfile & ComboBox2.Text
            fullname4 = Path.GetFileNameWithoutExtension(shorterfile)
            fullname3 = dest & "\" & tempname & "\" & shorterfile
            inoutfunction()

            ' Any rate setting forces a fixed output rate of 25 with -r 25. Otherwise nothing is
            ' added to the command.
            If Form2.rate <> Nothing Then
                bframesadd = " -r 25"
            Else
                bframesadd = Nothing
            End If

            ' The deinterlace filter starts its own -vf option when there is no burned-in
            ' timecode. With a timecode it becomes ",yadif…" so it chains after the drawtext
            ' filter inside the same quoted -vf. With a partial timecode, or entrelace other than
            ' 1, nothing is added.
            If entrelace = 1 And Form2.timecode1 = Nothing And Form2.timecode2 = Nothing And Form2.timecode3 = Nothing And Form2.timecode4 = Nothing Then
                fileout = " -vf yadif=0:" & tff & ":0"
            ElseIf entrelace = 1 And Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                fileout = ",yadif=0:" & tff & ":0"
            Else
                fileout = Nothing
            End If

            ' A source setting of 1 keeps the input resolution by dropping both -s and the pixel
            ' size. Otherwise sizeopt and qualite join into, for example, " -s 1280x720".
            If Form2.source = 1 Then
                sizeopt = Nothing
                qualite = Nothing
            Else
                sizeopt = " -s "
            End If

            tc1 = Form2.timecode1
            tc2 = Form2.timecode2
            tc3 = Form2.timecode3
            tc4 = Form2.timecode4

            ' The -timecode metadata option is written only when all four btimecode parts are set,
            ' for example " -timecode 10:00:00:00". It is independent of the timecode drawn on the
            ' picture.
            If Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing Then
                btc = " -timecode " + Form2.btimecode1 + ":" + Form2.btimecode2 + ":" + Form2.btimecode3 + ":" + Form2.btimecode4 + ""
            Else
                btc = Nothing
            End If

            ' When a start point and a length are both fully set in Form3, the drawn timecode is
            ' shifted back by the start so it matches the trimmed output. The last part is shifted
            ' by start4 / 40, so tc4 = 10 with start4 = 80 gives 10 - 2 = 8.
            If Form3.start1 <> Nothing And Form3.start2 <> Nothing And Form3.start3 <> Nothing And Form3.start4 <> Nothing And Form3.length1 <> Nothing And Form3.length2 <> Nothing And Form3.length3 <> Nothing And Form3.length4 <> Nothing Then
                tc1 = tc1 - Form3.start1
                tc2 = tc2 - Form3.start2
                tc3 = tc3 - Form3.start3
                tc4 = tc4 - (Form3.start4 / 40)

            End If

            'gestion du crop
            If Form2.croped <> Nothing And Form2.timecode1 = Nothing And Form2.timecode2 = Nothing And Form2.timecode3 = Nothing And Form2.timecode4 = Nothing And entrelace = 1 Then
                ' The crop fragment's prefix depends on what comes before it. After a yadif -vf it
                ' is ",crop". Alone it opens its own " -vf crop". With a drawn timecode it is ",
                ' crop" inside the drawtext chain.
                tcpos = ",crop=" & cropwidth & ":" & cropheight & ":0:" & croppixels
            ElseIf Form2.croped <> Nothing And Form2.timecode1 = Nothing And Form2.timecode2 = Nothing And Form2.timecode3 = Nothing And Form2.timecode4 = Nothing And entrelace = 0 Then
                tcpos = " -vf crop=" & cropwidth & ":" & cropheight & ":0:" & croppixels
            ElseIf Form2.croped <> Nothing And Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                tcpos = ", crop=" & cropwidth & ":" & cropheight & ":0:" & croppixels
            Else
                tcpos = Nothing
            End If

            ' The timecode's vertical drawtext position depends on cropping. Without a crop it
            ' sits two line heights above the bottom edge (h-(2*lh)). With a crop it uses
            ' (h-lh)/1.4, so it stays inside the kept area.
            If Form2.croped <> Nothing Then
                tcheight = "(h-lh)/1.4"
            Else
                tcheight = "h-(2*lh)"
            End If

            ' tester stays 1 unless the user declines to overwrite an existing output. At 0 the
            ' file is skipped, with its work folder already deleted, and the loop goes on to the
            ' next file.
            Dim tester As Integer = 1

            ' In VB, And binds tighter than Or. So this branch needs lossless plus either a full
            ' drawn timecode or a full metadata timecode. The branches are tested in order:
            ' timecode lossless, timecode single pass, timecode two-pass, two-pass, lossless, then
            ' plain. So a timecode always takes priority over the other settings.
            If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing And Form2.nocompression <> Nothing Or Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing And Form2.nocompression <> Nothing Then
                finalname = dest & "\" & fullname4 & "_H.265_TC_Lossless" & ComboBox2.Text

                If System.IO.File.Exists(finalname) Then
                    ' Every branch asks the same question. Cancel deletes the work folder, sets
                    ' cancelled and leaves the handler, which stops the whole batch and skips the
                    ' failure summary. No only skips this file. Yes keeps tester at 1, and the
                    ' later MoveFile overwrites the existing file.
                    Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fullname4 & "_H.265_TC_Lossless" & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    If result = DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf result = DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        tester = 0

                    End If
                End If

                If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                    ' In lossless mode the codec options come entirely from Form2.nocompression.
                    ' No -b:v, audio bitrate or audio codec is added. The drawtext filter, tcpos
                    ' and fileout form a single quoted -vf chain here, which is why those
                    ' fragments start with commas.
                    entrance = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & Form2.nocompression & bframesadd & sizeopt & qualite & " -vf " & Chr(34) & "drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" & tc1 & "\:" & tc2 & "\:" & tc3 & "\:" & tc4 & "': r=25: x=(w-tw)/2: y=" & tcheight & ": fontcolor=white: fontsize=" & tc & ": box=1: boxcolor=0x00000099" & tcpos & fileout & Chr(34) & btc & " -pix_fmt yuv420p " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34)
                    fileout2 = Nothing
                Else
                    ' Without a drawn timecode, fileout and tcpos supply any -vf themselves, and
                    ' btc may still add metadata timecode.
                    entrance = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & Form2.nocompression & bframesadd & sizeopt & qualite & fileout & tcpos & btc & " -pix_fmt yuv420p " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34) ' qualite et nocompression inversés
                    fileout2 = Nothing
                End If

            ElseIf Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing And Form2.pass = Nothing Or Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing And Form2.pass = Nothing Then
                finalname = dest & "\" & fullname4 & "_H.265_TC" & ComboBox2.Text

                If System.IO.File.Exists(finalname) Then
                    Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fullname4 & "_H.265_TC" & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    If result = DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf result = DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        tester = 0
                    End If
                End If

                If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                    ' The single-pass lossy command adds the audio settings, AAC at 48000 Hz, and
                    ' libx265 at the bitrate from Form2.debit in kilobits.
                    entrance = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & bframesadd & sizeopt & qualite & audiobitrate & " -vf " & Chr(34) & "drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" & tc1 & "\:" & tc2 & "\:" & tc3 & "\:" & tc4 & "': r=25: x=(w-tw)/2: y=" & tcheight & ": fontcolor=white: fontsize=" & tc & ": box=1: boxcolor=0x00000099" & tcpos & fileout & Chr(34) & btc & " -acodec libvo_aacenc -ar 48000 -vcodec libx265 -b:v " & bitrate & "k -pix_fmt yuv420p " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34) ' tc modifié
                    fileout2 = Nothing

                Else
                    entrance = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & bframesadd & sizeopt & qualite & fileout & tcpos & btc & audiobitrate & " -acodec libvo_aacenc -ar 48000 -vcodec libx265 -b:v " & bitrate & "k -pix_fmt yuv420p " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34) 'Ajout TC + audio
                    fileout2 = Nothing
                End If


            ElseIf Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing And Form2.pass <> Nothing Or Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing And Form2.pass <> Nothing Then
                finalname = dest & "\" & fullname4 & "_H.265_TC_2pass" & ComboBox2.Text

                If System.IO.File.Exists(finalname) Then
                    Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fullname4 & "_H.265_TC_2pass" & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    If result = DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf result = DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        tester = 0
                    End If
                End If

                If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                    ' The two passes differ only in -pass 1 and -pass 2. Both share a pass log
                    ' named after fullname3 inside the work folder, so the log is removed with the
                    ' folder. -y lets the second pass overwrite the output written by the first.
                    entrance = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & bframesadd & sizeopt & qualite & " -pass 1 -passlogfile " & Chr(34) & fullname3 & Chr(34) & audiobitrate & " -vf " & Chr(34) & "drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" & tc1 & "\:" & tc2 & "\:" & tc3 & "\:" & tc4 & "': r=25: x=(w-tw)/2: y=" & tcheight & ": fontcolor=white: fontsize=" & tc & ": box=1: boxcolor=0x00000099" & tcpos & fileout & Chr(34) & btc & " -acodec libvo_aacenc -ar 48000 -vcodec libx265 -b:v " & bitrate & "k -pix_fmt yuv420p -y " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34)
                    fileout2 = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & bframesadd & sizeopt & qualite & " -pass 2 -passlogfile " & Chr(34) & fullname3 & Chr(34) & audiobitrate & " -vf " & Chr(34) & "drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" & tc1 & "\:" & tc2 & "\:" & tc3 & "\:" & tc4 & "': r=25: x=(w-tw)/2: y=" & tcheight & ": fontcolor=white: fontsize=" & tc & ": box=1: boxcolor=0x00000099" & tcpos & fileout & Chr(34) & btc & " -acodec libvo_aacenc -ar 48000 -vcodec libx265 -b:v " & bitrate & "k -pix_fmt yuv420p -y " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34)


                Else
                    ' Without a drawn timecode, the pass options come before the size and filter
                    ' fragments. The resulting command is otherwise the same as the single-pass
                    ' lossy one.
                    entrance = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & bframesadd & " -pass 1 -passlogfile " & Chr(34) & fullname3 & Chr(34) & sizeopt & qualite & fileout & tcpos & btc & audiobitrate & " -acodec libvo_aacenc -ar 48000 -vcodec libx265 -b:v " & bitrate & "k -pix_fmt yuv420p -y " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34)
                    fileout2 = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & bframesadd & " -pass 2 -passlogfile " & Chr(34) & fullname3 & Chr(34) & sizeopt & qualite & fileout & tcpos & btc & audiobitrate & " -acodec libvo_aacenc -ar 48000 -vcodec libx265 -b:v " & bitrate & "k -pix_fmt yuv420p -y " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34)
                End If

            ElseIf Form2.pass <> Nothing Then

                finalname = dest & "\" & fullname4 & "_H.265_2pass" & ComboBox2.Text

                If System.IO.File.Exists(finalname) Then
                    Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fullname4 & "_H.265_2pass" & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    If result = DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf result = DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        tester = 0

                    End If

                End If
                ' Two-pass without any timecode. fileout2 holds the second command and is run only
                ' by the two-pass path further down.
                entrance = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & bframesadd & " -pass 1 -passlogfile " & Chr(34) & fullname3 & Chr(34) & sizeopt & qualite & fileout & tcpos & audiobitrate & " -acodec libvo_aacenc -ar 48000 -vcodec libx265 -b:v " & bitrate & "k -pix_fmt yuv420p -y " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34)
                fileout2 = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & bframesadd & " -pass 2 -passlogfile " & Chr(34) & fullname3 & Chr(34) & sizeopt & qualite & fileout & tcpos & audiobitrate & " -acodec libvo_aacenc -ar 48000 -vcodec libx265 -b:v " & bitrate & "k -pix_fmt yuv420p -y " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34)

            ElseIf Form2.nocompression <> Nothing Then
                finalname = dest & "\" & fullname4 & "_H.265_Lossless" & ComboBox2.Text

                If System.IO.File.Exists(finalname) Then
                    Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fullname4 & "_H.265_Lossless" & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    If result = DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf result = DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        tester = 0
                    End If
                End If
                ' Lossless without timecode adds no audio options and no -timecode metadata.
                entrance = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & Form2.nocompression & bframesadd & sizeopt & qualite & fileout & tcpos & " -pix_fmt yuv420p " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34)
                fileout2 = Nothing
            Else
                finalname = dest & "\" & fullname4 & "_H.265" & ComboBox2.Text

                If System.IO.File.Exists(finalname) Then
                    Dim result As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & fullname4 & "_H.265" & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    If result = DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf result = DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        tester = 0
                    End If
                End If
                ' The default variant is a single lossy pass saved with the plain _H.265 suffix.
                entrance = " -threads 8" & inpoint & " -i " & Chr(34) & file & Chr(34) & Form3.start & outpoint & bframesadd & sizeopt & qualite & fileout & tcpos & audiobitrate & " -acodec libvo_aacenc -ar 48000 -vcodec libx265 -b:v " & bitrate & "k -pix_fmt yuv420p " & Chr(34) & fullname3 & ComboBox2.Text & Chr(34)
                fileout2 = Nothing
            End If

            If tester = 1 Then
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " & shorterfile

                    ' In save mode nothing is encoded. The work folder is deleted at once and the
                    ' command is written to a file chosen by the user. Exit Sub ends the whole
                    ' batch after this one file, and savecode is reset so the next run encodes
                    ' normally.
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim savedialog As New SaveFileDialog()
                        savedialog.RestoreDirectory = True
                        savedialog.ShowHelp = True
                        savedialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        savedialog.Title = "Sauvegarde fichier"
                        savedialog.Filter = "Tous les fichiers|*.*"

                        Dim code As String

                        ' ShowDialog runs through Invoke because this handler runs on the worker
                        ' thread. The dialog is shown on the form's thread and owned by the form.
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() savedialog.ShowDialog(Me))), DialogResult) = DialogResult.OK Then
                            code = savedialog.FileName & ".enc"

                            Dim export As New StreamWriter(code)
                            If inpoint <> Nothing Then
                                ' The saved text removes the thread count, the -i flag, the in
                                ' point, and the quoted input and output paths from the command.
                                ' It is written as three lines: "ffmpeg" plus the remaining
                                ' options, the in point, and the suffix with the extension.
                                export.Write("ffmpeg" + entrance.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace(Chr(34) & file & Chr(34), "").Replace(Chr(34) & fullname3 & ComboBox2.Text & Chr(34), "") + vbCrLf & inpoint + vbCrLf & "_H.265" & ComboBox2.Text)
                            Else
                                export.Write("ffmpeg" + entrance.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) & file & Chr(34), "").Replace(Chr(34) & fullname3 & ComboBox2.Text & Chr(34), "") + vbCrLf & inpoint + vbCrLf & "_H.265" & ComboBox2.Text)
                            End If
                            export.Close()
                        Else
                            ' Closing the save dialog without choosing a file sets cancelled and
                            ' writes nothing.
                            cancelled = True
                        End If
                        savecode = False
                        Exit Sub
                    End If

                    ' Two-pass runs entrance, then fileout2. The fencode counter is lowered by one
                    ' between the passes, and a cancel after the first pass deletes the work
                    ' folder and stops without running the second.
                    If Form2.pass <> Nothing Then
                        objProcess.StartInfo.Arguments = entrance
                        Call start()
                        fencode.Text = fencode.Text - 1
                        If cancelled = True Then
                            My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                            Exit Sub
                        Else
                            objProcess.StartInfo.Arguments = fileout2
                            Call start()
                        End If
                    Else
                        objProcess.StartInfo.Arguments = entrance
                        Call start()
                    End If

                    ' On cancel the partial output is discarded with its folder. Otherwise
                    ' CheckBox2 opens the output folder: the typed destination when CheckBox3 is
                    ' ticked, or else the source file's folder.
                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    Else
                        If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                            System.Diagnostics.Process.Start(Me.dest.Text)
                        Else
                            If CheckBox2.Checked = True Then
                                Dim file2 As IO.FileInfo
                                file2 = My.Computer.FileSystem.GetFileInfo(file)
                                System.Diagnostics.Process.Start(file2.DirectoryName)
                            End If
                        End If
                    End If
                    ' The move overwrites any existing final file, which the user allowed by
                    ' answering Yes earlier. The work folder is deleted only after the move, so
                    ' the result is never lost with it.
                    My.Computer.FileSystem.MoveFile(fullname2, finalname, True)
                    My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)

                    ' A zero-length result counts as a failed encode. The empty file is deleted,
                    ' the source is listed in sb and the counter is lowered. Only a non-empty
                    ' result sets encoded.
                    If My.Computer.FileSystem.GetFileInfo(finalname).Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(finalname)
                        sb.Add(file)
                        fencode.Text = fencode.Text - 1

                    Else
                        encoded = True
                    End If


                Catch ex As Exception
                    ' Any exception while encoding or moving removes the work folder if it still
                    ' exists, and records the file as failed without stopping the batch.
                    If Directory.Exists(folder) Then My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    sb.Add(file)
                    fencode.Text = fencode.Text - 1

                End Try
                ' An upload starts only when Form7.FTP is set, the run was not cancelled and a
                ' non-empty file was produced. The loop polls every 100 ms until uploadfile is set
                ' back to Nothing, so each upload finishes before the next file begins.
                If Form7.FTP <> Nothing And cancelled = False And encoded Then
                    uploadfile = finalname
                    destinationpath = dest


                    Call upload()
                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing

                End If

                ' TimecodeUpgrade runs after every file that was not skipped, whether the encode
                ' succeeded or failed.
                Call TimecodeUpgrade()

            End If

        Next

        ' The failure summary lists each failed source path on its own line. It is shown only if
        ' at least one file failed.
        If sb.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf & vbCrLf & String.Join(System.Environment.NewLine, sb.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub
End Class
End Namespace

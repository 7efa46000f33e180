' Encodes each file listed in ListBox1 to H.264 with ffmpeg command lines built here, as the
' DoWork handler of the h264_parametrable worker. For each item it probes the source, builds
' filter and option fragments from settings on Form2, Form3 and Form7, and picks one of six output
' modes. It encodes into a hidden work folder, moves the result to its final name and removes the
' folder. Form fields such as cancelled, savecode, uploadfile, inpoint, outpoint, entrelace and
' tff link it to framedata, data, inoutfunction, start, upload and TimecodeUpgrade. Failed items
' are reported together at the end.
Imports System.IO
Imports System.Io.Path
Imports DevComponents.DotNetBar
Imports System.ComponentModel
Imports System.Threading
Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Runs on the worker thread. Returning early through Exit Sub (cancel, or saving a command
    ''' file) ends the whole batch, so the remaining items are not processed and the final error
    ''' summary is not shown.
    ''' </summary>
    Private Sub h264_parametrable_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles h264_parametrable.DoWork
        ' The loop reads ListBox1 and writes boxencode, dest and fencode from this worker thread.
        ' Turning the check off lets those calls run without raising cross-thread exceptions.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        Dim errorlist As New List(Of String)

        ' Every value below is rebuilt per item. Only the work folder, the output path and the
        ' error list carry results out of an iteration.
        For Each item As String In ListBox1.Items
            Dim infile, outfile, pass1, timecode, batchtimecode As String
            Dim srcdirectory, srcfile, compdirectory, compdirectory1 As String
            Dim resultdirectory As System.IO.DirectoryInfo
            Dim deinterlace, crop As String
            Dim dataframe, data1, pixelsf, dbt, audio, r25, tailleframe, croph As String
            Dim destinationsw As Integer

            boxencode.ForeColor = Drawing.Color.DarkGray
            ' Both probes run before entrelace, tff, cropwidth, cropheight and croppixels are read
            ' further down. The second probe runs only when needed.
            dataframe = "-i """ + item + """ -show_frames"
            objframe.StartInfo.Arguments = dataframe
            framedata()

            ' And binds tighter than Or, so this reads as (all four timecode fields set) Or (crop
            ' set). Either condition alone starts the plain -i probe.
            If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Or Form2.croped <> Nothing Then
                data1 = "-i """ + item + """"
                objdata.StartInfo.Arguments = data1
                data()
            End If

            pixelsf = Form2.pixels
            dbt = Form2.debit

            ' An audio setting of "0" drops the audio stream. Any other value becomes a bitrate in
            ' kbit/s; for example, "128" gives " -b:a 128k".
            If Form2.audio = "0" Then
                audio = " -an"
            Else
                audio = " -b:a " + Form2.audio + "k"
            End If
            ' With CheckBox3 the output goes to the folder typed in dest. Otherwise dest is
            ' overwritten with the source file's folder, so it always shows the folder used for
            ' the current item.
            If CheckBox3.Checked Then
                srcdirectory = dest.Text
            Else
                srcdirectory = System.IO.Path.GetDirectoryName(item)
                dest.Text = srcdirectory
            End If
            srcfile = System.IO.Path.GetFileName(item)
            resultdirectory = New System.IO.DirectoryInfo(srcdirectory)
            ' The work folder takes a name that no folder there has yet. Assigning Hidden
            ' replaces the folder's other attributes.
            Dim tempname As String = TempFolderName(srcdirectory)
            resultdirectory.CreateSubdirectory(tempname)
            compdirectory1 = srcdirectory + "\" + tempname + "\"

            Dim objParent3 As New System.IO.DirectoryInfo(compdirectory1)
            objParent3.Attributes = IO.FileAttributes.Hidden
            ' Holds the path the encoder writes to. It matches the quoted output path pass1 +
            ' ComboBox2.Text in every command below, so MoveFile later finds the encoded file
            ' here.
            timecode = compdirectory1 + srcfile + ComboBox2.Text

            Dim sname = System.IO.Path.GetFileNameWithoutExtension(srcfile)
            ' Also serves as the -passlogfile prefix in two-pass mode, so the pass log files land
            ' in the work folder and are removed with it.
            pass1 = srcdirectory + "\" + tempname + "\" + srcfile
            ' Called before the command strings below read inpoint and outpoint.
            Call inoutfunction()

            ' Any non-empty rate setting forces 25 frames per second. The drawtext overlay also
            ' counts at r=25.
            If Form2.rate <> Nothing Then
                r25 = " -r 25"
            Else
                r25 = Nothing
            End If

            ' Without a timecode overlay, yadif starts its own -vf option. With a full timecode,
            ' it is a comma-joined filter appended inside the quoted drawtext chain. If only some
            ' timecode fields are set, no deinterlacing is applied.
            If entrelace = 1 And Form2.timecode1 = Nothing And Form2.timecode2 = Nothing And Form2.timecode3 = Nothing And Form2.timecode4 = Nothing Then
                deinterlace = " -vf yadif=0:" + tff + ":0"
            ElseIf entrelace = 1 And Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                deinterlace = ",yadif=0:" + tff + ":0"
            Else
                deinterlace = Nothing
            End If

            ' When source is 1, both the -s flag and the pixel size are cleared, so no resize
            ' option reaches the command.
            If Form2.source = 1 Then
                tailleframe = Nothing
                pixelsf = Nothing
            Else
                tailleframe = " -s "
            End If

            ' These are copies, so the Form3 offset below changes only the overlay text, not the
            ' Form2 fields that the branch tests read.
            Dim temps1 As String = Form2.timecode1
            Dim temps2 As String = Form2.timecode2
            Dim temps3 As String = Form2.timecode3
            Dim temps4 As String = Form2.timecode4

            If Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing Then
                batchtimecode = " -timecode " + Form2.btimecode1 + ":" + Form2.btimecode2 + ":" + Form2.btimecode3 + ":" + Form2.btimecode4 + ""
            Else
                batchtimecode = Nothing
            End If

            ' Works through implicit string-to-number conversion. For example, temps1 "10" with
            ' start1 2 gives "8". The last field is offset by start4 divided by 40, so temps4 "10"
            ' with start4 80 gives 8.
            If Form3.start1 <> Nothing And Form3.start2 <> Nothing And Form3.start3 <> Nothing And Form3.start4 <> Nothing And Form3.length1 <> Nothing And Form3.length2 <> Nothing And Form3.length3 <> Nothing And Form3.length4 <> Nothing Then

                temps1 -= Form3.start1
                temps2 -= Form3.start2
                temps3 -= Form3.start3
                temps4 -= Form3.start4 / 40
            End If

            ' Crop must join whichever -vf option already exists. Interlaced without timecode, it
            ' follows " -vf yadif..." as ",crop=". Progressive without timecode, it opens its own
            ' " -vf". With a full timecode, it joins the drawtext chain. The x offset is 0 and the
            ' y offset is croppixels.
            If Form2.croped <> Nothing And Form2.timecode1 = Nothing And Form2.timecode2 = Nothing And Form2.timecode3 = Nothing And Form2.timecode4 = Nothing And entrelace = 1 Then
                crop = ",crop=" + cropwidth + ":" + cropheight + ":0:" + croppixels
            ElseIf Form2.croped <> Nothing And Form2.timecode1 = Nothing And Form2.timecode2 = Nothing And Form2.timecode3 = Nothing And Form2.timecode4 = Nothing And entrelace = 0 Then
                crop = " -vf crop=" + cropwidth + ":" + cropheight + ":0:" + croppixels
            ElseIf Form2.croped <> Nothing And Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                crop = ", crop=" + cropwidth + ":" + cropheight + ":0:" + croppixels
            Else
                crop = Nothing
            End If

            ' This is the vertical position of the timecode text. Uncropped, the text sits two
            ' line heights above the bottom edge. Cropped, it uses (h-lh)/1.4 instead.
            If Form2.croped <> Nothing Then
                croph = "(h-lh)/1.4"
            Else
                croph = "h-(2*lh)"
            End If

            ' 1 means encode this item. Answering No in an overwrite prompt sets it to 0, which
            ' skips the item and keeps the batch going.
            destinationsw = 1

            ' The branches are tested in this order. Timecode with no compression, timecode
            ' single-pass, timecode two-pass, two-pass, no compression, then default single-pass.
            ' A timecode mode starts when either all four source timecode fields or all four batch
            ' timecode fields are set.
            If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing And Form2.nocompression <> Nothing Or Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing And Form2.nocompression <> Nothing Then
                'Si fichier entrée avec TC et fichier de sortie avec TC pas de compression
                compdirectory = srcdirectory + "\" + sname + "_H.264_TC_Lossless" + ComboBox2.Text
                ' The same prompt appears in every branch. Yes keeps destinationsw at 1, and the
                ' later MoveFile overwrites the existing file. No removes the work folder and
                ' skips this item. Cancel removes the folder and stops the whole batch.
                If IO.File.Exists(compdirectory) Then
                    Dim DialogResult As DialogResult
                    DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " + sname + "_H.264_TC_Lossless" + ComboBox2.Text + " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If DialogResult = Windows.Forms.DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf DialogResult = Windows.Forms.DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        destinationsw = 0
                    End If
                End If
                ' The burned-in overlay appears only when the source timecode is set. With only
                ' the batch timecode, the output just gets the -timecode tag. The no-compression
                ' string supplies the codec options, so no audio or x264 options are added.
                If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                    ' inpoint comes before -i, so it applies to the input, while Form3.start and
                    ' outpoint follow it. Colons inside the timecode are escaped because drawtext
                    ' separates its options with colons. For example, temps "10","00","00","0"
                    ' becomes timecode='10\:00\:00\:0'.
                    infile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + Form2.nocompression + r25 + tailleframe + pixelsf + " -vf ""drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" + temps1 + "\:" + temps2 + "\:" + temps3 + "\:" + temps4 + "': r=25: x=(w-tw)/2: y=" + croph + ": fontcolor=white: fontsize=" + tc + ": box=1: boxcolor=0x00000099" + crop + deinterlace + """" + batchtimecode + " -pix_fmt yuv420p " + """" + pass1 + ComboBox2.Text + """"
                    outfile = Nothing
                Else
                    infile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + Form2.nocompression + r25 + tailleframe + pixelsf + deinterlace + crop + batchtimecode + " -pix_fmt yuv420p " + """" + pass1 + ComboBox2.Text + """"
                    outfile = Nothing
                End If

            ElseIf Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing And Form2.pass = Nothing Or Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing And Form2.pass = Nothing Then
                'Si fichier d'entrée avec TC et fichier de sortie avec TC en réduction du débit
                compdirectory = srcdirectory + "\" + sname + "_H.264_TC" + ComboBox2.Text
                ' For a source clip.mov with extension ".mp4", this branch targets
                ' clip_H.264_TC.mp4 next to the source, while the encoder writes <work
                ' folder>\clip.mov.mp4.
                If IO.File.Exists(compdirectory) Then
                    Dim DialogResult As DialogResult
                    DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " + sname + "_H.264_TC" + ComboBox2.Text + " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If DialogResult = Windows.Forms.DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf DialogResult = Windows.Forms.DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        destinationsw = 0
                    End If
                End If
                If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                    ' This single-pass bitrate command uses libvo_aacenc at 48 kHz for audio and
                    ' libx264 high profile at the Form2 bitrate in kbit/s.
                    infile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + r25 + tailleframe + pixelsf + audio + " -vf ""drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" + temps1 + "\:" + temps2 + "\:" + temps3 + "\:" + temps4 + "': r=25: x=(w-tw)/2: y=" + croph + ": fontcolor=white: fontsize=" + tc + ": box=1: boxcolor=0x00000099" + crop + deinterlace + """" + batchtimecode + " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " + dbt + "k" + " -pix_fmt yuv420p " + """" + pass1 + ComboBox2.Text + """"
                    outfile = Nothing
                Else

                    infile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + r25 + tailleframe + pixelsf + deinterlace + crop + batchtimecode + audio + " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " + dbt + "k" + " -pix_fmt yuv420p " + """" + pass1 + ComboBox2.Text + """"
                    outfile = Nothing
                End If

            ElseIf Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing And Form2.pass <> Nothing Or Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing And Form2.pass <> Nothing Then
                'Si fichier d'entrée avec TC et fichier de sortie avec TC en réduction du débit
                compdirectory = srcdirectory + "\" + sname + "_H.264_TC_2pass" + ComboBox2.Text
                ' Two-pass output. Both passes share the same log prefix and output path. The -y
                ' flag lets pass 2 overwrite the pass 1 file without ffmpeg prompting.
                If IO.File.Exists(compdirectory) Then
                    Dim DialogResult As DialogResult
                    DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " + sname + "_H.264_TC_2pass" + ComboBox2.Text + " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If DialogResult = Windows.Forms.DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf DialogResult = Windows.Forms.DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        destinationsw = 0
                    End If
                End If
                If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Then
                    ' Pass 1 builds the log that pass 2 reads. The two strings differ only in
                    ' "-pass 1" versus "-pass 2", so a change to one must be mirrored in the
                    ' other.
                    infile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + r25 + tailleframe + pixelsf + " -pass 1 -passlogfile """ + pass1 + """" + audio + " -vf ""drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" + temps1 + "\:" + temps2 + "\:" + temps3 + "\:" + temps4 + "': r=25: x=(w-tw)/2: y=" + croph + ": fontcolor=white: fontsize=" + tc + ": box=1: boxcolor=0x00000099" + crop + deinterlace + """" + batchtimecode + " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " + dbt + "k" + " -pix_fmt yuv420p -y """ + pass1 + ComboBox2.Text + """"

                    outfile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + r25 + tailleframe + pixelsf + " -pass 2 -passlogfile """ + pass1 + """" + audio + " -vf ""drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" + temps1 + "\:" + temps2 + "\:" + temps3 + "\:" + temps4 + "': r=25: x=(w-tw)/2: y=" + croph + ": fontcolor=white: fontsize=" + tc + ": box=1: boxcolor=0x00000099" + crop + deinterlace + """" + batchtimecode + " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " + dbt + "k" + " -pix_fmt yuv420p -y """ + pass1 + ComboBox2.Text + """"
                Else
                    infile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + r25 + " -pass 1 -passlogfile """ + pass1 + """" + tailleframe + pixelsf + deinterlace + crop + batchtimecode + audio + " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " + dbt + "k" + " -pix_fmt yuv420p -y """ + pass1 + ComboBox2.Text + """"

                    outfile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + r25 + " -pass 2 -passlogfile """ + pass1 + """" + tailleframe + pixelsf + deinterlace + crop + batchtimecode + audio + " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " + dbt + "k" + " -pix_fmt yuv420p -y """ + pass1 + ComboBox2.Text + """"
                End If

            ElseIf Form2.pass <> Nothing Then
                ' Reached only when the batch timecode is incomplete, so batchtimecode is left out
                ' of these commands.
                compdirectory = srcdirectory + "\" + sname + "_H.264_2pass" + ComboBox2.Text
                If IO.File.Exists(compdirectory) Then
                    Dim DialogResult As DialogResult
                    DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " + sname + "_H.264_2pass" + ComboBox2.Text + " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If DialogResult = Windows.Forms.DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf DialogResult = Windows.Forms.DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        destinationsw = 0
                    End If
                End If
                infile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + r25 + " -pass 1 -passlogfile """ + pass1 + """" + tailleframe + pixelsf + deinterlace + crop + audio + " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " + dbt + "k" + " -pix_fmt yuv420p -y """ + pass1 + ComboBox2.Text + """"

                outfile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + r25 + " -pass 2 -passlogfile """ + pass1 + """" + tailleframe + pixelsf + deinterlace + crop + audio + " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " + dbt + "k" + " -pix_fmt yuv420p -y """ + pass1 + ComboBox2.Text + """"
            ElseIf Form2.nocompression <> Nothing Then
                ' The raw no-compression string supplies the codec settings here. No audio or x264
                ' options are added, and batchtimecode is not needed for the same reason as the
                ' two-pass branch.
                compdirectory = srcdirectory + "\" + sname + "_H.264_Lossless" + ComboBox2.Text
                If IO.File.Exists(compdirectory) Then
                    Dim DialogResult As DialogResult
                    DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " + sname + "_H.264_Lossless" + ComboBox2.Text + " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If DialogResult = Windows.Forms.DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf DialogResult = Windows.Forms.DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        destinationsw = 0
                    End If
                End If
                infile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + Form2.nocompression + r25 + tailleframe + pixelsf + deinterlace + crop + " -pix_fmt yuv420p " + """" + pass1 + ComboBox2.Text + """"
                outfile = Nothing
            Else
                ' This is the default mode: one pass with AAC audio and x264 at the chosen
                ' bitrate. For example, clip.mov with ".mp4" becomes clip_H.264.mp4.
                compdirectory = srcdirectory + "\" + sname + "_H.264" + ComboBox2.Text
                If IO.File.Exists(compdirectory) Then
                    Dim DialogResult As DialogResult
                    DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " + sname + "_H.264" + ComboBox2.Text + " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If DialogResult = Windows.Forms.DialogResult.Cancel Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        cancelled = True
                        Exit Sub
                    ElseIf DialogResult = Windows.Forms.DialogResult.No Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        destinationsw = 0

                    End If
                End If
                infile = " -threads 8" + inpoint + " -i """ + item + """" + Form3.start + outpoint + r25 + tailleframe + pixelsf + deinterlace + crop + audio + " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " + dbt + "k" + " -pix_fmt yuv420p " + """" + pass1 + ComboBox2.Text + """"
                outfile = Nothing
            End If

            ' A skipped item (No) leaves no work folder behind, since each prompt branch already
            ' deleted it.
            If destinationsw = 1 Then
                Dim encoded As Boolean = False
                Try

                    boxencode.Text = "Fichier en cours : " + srcfile

                    ' Saving a command file replaces encoding. The work folder is removed first,
                    ' and the dialog is shown through Invoke because ShowDialog has to run on the
                    ' UI thread.
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim SaveFileDialog As New SaveFileDialog
                        SaveFileDialog.RestoreDirectory = True
                        SaveFileDialog.ShowHelp = True
                        SaveFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        SaveFileDialog.Title = "Sauvegarde fichier"
                        SaveFileDialog.Filter = "Tous les fichiers|*.*"
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() SaveFileDialog.ShowDialog(Me))), DialogResult) = System.Windows.Forms.DialogResult.OK Then

                            Dim strFile As String
                            ' The file name always gets ".enc" appended to whatever the user
                            ' chose.
                            strFile = SaveFileDialog.FileName + ".enc"

                            Dim s As New StreamWriter(strFile)
                            If inpoint <> Nothing Then
                                ' The thread count, input path, output path and inpoint are
                                ' removed, so the first line is a reusable option template. The
                                ' inpoint and the "_H.264" suffix with extension follow on
                                ' separate lines. Only infile is written, so in two-pass mode the
                                ' pass 2 command is not saved.
                                s.Write("ffmpeg" + infile.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace("""" + item + """", "").Replace("""" + pass1 + ComboBox2.Text + """", "") + vbNewLine + inpoint + vbNewLine + "_H.264" + ComboBox2.Text)
                            Else
                                s.Write("ffmpeg" + infile.Replace(" -threads 8", "").Replace(" -i ", "").Replace("""" + item + """", "").Replace("""" + pass1 + ComboBox2.Text + """", "") + vbNewLine + inpoint + vbNewLine + "_H.264" + ComboBox2.Text)
                            End If
                            s.Close()

                        Else
                            cancelled = True
                        End If
                        ' Resetting the flag makes the next run encode normally. The Exit Sub then
                        ' ends the batch after this first item.
                        savecode = False
                        Exit Sub

                    ElseIf Form2.pass <> Nothing Then

                        objProcess.StartInfo.Arguments = infile
                        Call start()
                        ' fencode.Text is used as a number and lowered by one after pass 1. Cancel
                        ' is checked between passes, so pass 2 never starts after a cancel.
                        fencode.Text -= 1
                        If cancelled = True Then
                            My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                            Exit Sub
                        End If
                        objProcess.StartInfo.Arguments = outfile
                        Call start()

                    Else
                        objProcess.StartInfo.Arguments = infile
                        Call start()
                    End If
                    ' If cancelled, the work folder and any partial output are deleted and the
                    ' batch stops before anything is moved.
                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If
                    ' This opens the output folder: dest when CheckBox3 is set, otherwise the
                    ' source file's folder. The move below runs afterwards.
                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        System.Diagnostics.Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        Dim SourceFileInfo1 As System.IO.FileInfo
                        SourceFileInfo1 = My.Computer.FileSystem.GetFileInfo(item)
                        ' item still holds the file, and that is the value the error list
                        ' receives below.
                        System.Diagnostics.Process.Start(SourceFileInfo1.DirectoryName)
                    End If

                    ' The move overwrites any existing file at the destination. If the encoder
                    ' produced no file, the move throws and the Catch block records the item.
                    My.Computer.FileSystem.MoveFile(timecode, compdirectory, True)
                    My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    ' A zero-byte result counts as a failure. The empty file is deleted and the
                    ' item is added to the error list, so the upload below is skipped.
                    If My.Computer.FileSystem.GetFileInfo(compdirectory).Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(compdirectory)
                        errorlist.Add(item)
                        fencode.Text -= 1
                    Else
                        encoded = True
                    End If

                Catch ex As Exception
                    ' Any exception while encoding, moving or checking the result ends up here.
                    ' The item is recorded and the loop moves on to the next file.
                    My.Computer.FileSystem.DeleteDirectory(compdirectory1, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    errorlist.Add(item)
                    fencode.Text -= 1
                End Try

                ' Upload runs only for a non-empty result of a batch that was not cancelled, and
                ' only when an FTP setting exists.
                If Form7.FTP <> Nothing And Not cancelled And encoded Then
                    uploadfile = compdirectory
                    destinationpath = srcdirectory
                    upload()
                    ' Polls every 100 ms until uploadfile reads Nothing again. Nothing in this
                    ' method clears it, so this item waits until that happens, and uploadfile is
                    ' not set for the next item before then.
                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing
                End If

                ' Runs for every item that reached the encode step, whether or not it succeeded.
                TimecodeUpgrade()

            End If

        Next

        ' Only reached when the loop finishes without an Exit Sub. Failed items are listed one per
        ' line.
        If errorlist.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" + vbCrLf + vbCrLf + String.Join(Environment.NewLine, errorlist.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

End Class
End Namespace

' Three background jobs push every file in ListBox1 through an external encoder to H.264; they
' differ only in audio bitrate (256k or 320k) and video bitrate (8000k, 20000k or 50000k). For
' each item the worker probes the file with framedata, picks a destination folder and encodes into
' a fresh hidden subfolder. It then moves the result beside the destination with an _H.264 suffix
' and deletes the subfolder. The shared flags cancelled and savecode steer the loop: cancelled
' stops the batch, and savecode writes the command line to a .enc file instead of encoding.
' Failures are listed in one message after the loop, and each RunWorkerCompleted handler calls
' termine before posting the final status.
Imports System.Threading
Imports System.IO
Imports Microsoft.WindowsAPICodePack.Shell
Imports System.Math
Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Runs on the worker thread and handles the items in list order, one at a time. It reads and
    ''' writes form fields shared with framedata, start and upload: entrelace, tff, cancelled,
    ''' savecode, inpoint, uploadfile and destinationpath. Leaving through Exit Sub skips the
    ''' remaining items and the error summary at the end.
    ''' </summary>
    Private Sub h264_BD_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles h264_BD.DoWork

        ' This switches off the cross-thread check for every control, so the loop can read
        ' ListBox1, the check boxes and ComboBox2 and write boxencode, dest and fencode straight
        ' from the worker thread.
        Control.CheckForIllegalCrossThreadCalls = False

        ' Holds the source path of each item whose encode threw or left a zero-length file. It is
        ' shown only if the loop runs to its end.
        Dim errlist As New List(Of String)

        For Each item As String In ListBox1.Items

            boxencode.ForeColor = Color.DarkGray

            Dim args As String
            Dim interlaceinfo As String
            Dim dim2 As String
            Dim encodefolder As String
            Dim output As String
            Dim namenoextension As String
            Dim invisiblefoldercreation As DirectoryInfo
            Dim hiddenfolder As String
            Dim nomtemp As String
            Dim cheminsortie As String
            Dim interlacefilter As String
            Dim progord As Integer
            Dim confirmation As DialogResult
            Dim argumentsh As String
            Dim savefile As SaveFileDialog
            Dim filecodename As String
            Dim enc As StreamWriter
            Dim filename As IO.FileInfo

            ' framedata runs with these probe arguments before entrelace and tff are read below,
            ' so this call has to stay ahead of the filter choice.
            args = "-i " & Chr(34) & item & Chr(34) & " -show_frames"
            objframe.StartInfo.Arguments = args
            framedata()

            ' With CheckBox3 off, each result goes beside its own source file, and dest.Text is
            ' rewritten for every item to show that folder.
            If CheckBox3.Checked = True Then
                encodefolder = dest.Text
            Else
                encodefolder = Path.GetDirectoryName(item)
                'Mise à jour de la destination
                dest.Text = encodefolder
            End If

            nomtemp = Path.GetFileName(item)
            invisiblefoldercreation = New IO.DirectoryInfo(encodefolder)
            Dim encoded As Boolean = False
            ' A folder named temp that is already there is left untouched, and another unused
            ' name is taken instead.
            Dim tempname As String = TempFolderName(encodefolder)
            invisiblefoldercreation.CreateSubdirectory(tempname)
            ' The trailing backslash lets file names be appended directly. For example,
            ' encodefolder C:\v and a folder name T give C:\v\T\.
            hiddenfolder = encodefolder + "\" + tempname + "\"
            Dim attributes = New IO.DirectoryInfo(hiddenfolder)
            attributes.Attributes = IO.FileAttributes.Hidden
            ' Worked example with item C:\v\clip.mov and ComboBox2 text .mp4: cheminsortie is
            ' C:\v\T\clip.mov.mp4 and output is C:\v\clip_H.264.mp4. The extension chosen in
            ' ComboBox2 is appended after the full source name here, but after the name without
            ' extension in output.
            cheminsortie = hiddenfolder + nomtemp + ComboBox2.Text
            namenoextension = Path.GetFileNameWithoutExtension(nomtemp)
            output = encodefolder + "\" & namenoextension & "_H.264" & ComboBox2.Text
            dim2 = hiddenfolder + nomtemp
            interlaceinfo = "-pix_fmt yuv420p "

            If entrelace = 1 Then
                ' The three yadif values are mode 0, the field parity taken from tff, and 0 so
                ' that every frame is deinterlaced. When the item is not interlaced, Nothing
                ' concatenates as an empty string and adds no filter.
                interlacefilter = " -filter:v" & " yadif=0:" & tff & ":0"
            Else
                interlacefilter = Nothing
            End If


            ' A value of 1 means encode this item. Only a No answer below sets it to 0.
            progord = 1

            If System.IO.File.Exists(output) Then
                Dim mesg As String = "Voulez-vous écraser le fichier ?"
                confirmation = MessageBox.Show(mesg, "Le fichier " & namenoextension & "_H.264" & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                ' Cancel removes the temp folder and ends the whole batch, with no error summary.
                ' No skips only this item. Yes leaves progord at 1, and the later MoveFile with
                ' overwrite True replaces the existing file.
                If confirmation = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf confirmation = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    progord = 0
                End If
            End If

            If progord = 1 Then

                ' The quoted output path is dim2 & ComboBox2.Text, which is exactly cheminsortie,
                ' so the encoder writes into the hidden folder and the move later takes the file
                ' from there. interlacefilter sits between the input and the codec options.
                argumentsh = " -threads 8 -i " & Chr(34) & item & Chr(34) & interlacefilter & " -b:a 256k -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v 8000k " & interlaceinfo & Chr(34) & dim2 & ComboBox2.Text & Chr(34)

                Try

                    boxencode.Text = "Fichier en cours : " & nomtemp

                    objProcess.StartInfo.Arguments = argumentsh

                    ' In save mode nothing is encoded. The temp folder is removed first, because
                    ' this branch never reaches the move or cleanup below.
                    If savecode = True Then

                        My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)

                        savefile = New SaveFileDialog
                        savefile.RestoreDirectory = True
                        savefile.ShowHelp = True
                        savefile.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        savefile.Title = "Sauvegarde fichier"
                        savefile.Filter = "Tous les fichiers|*.*"

                        ' ShowDialog is marshalled to the UI thread through Invoke, with the form
                        ' as owner. The boxed result is cast back to DialogResult.
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() savefile.ShowDialog(Me))), DialogResult) = DialogResult.OK Then

                            ' .enc is always appended to the chosen name, so job becomes job.enc
                            ' and job.txt becomes job.txt.enc.
                            filecodename = savefile.FileName + ".enc"

                            enc = New StreamWriter(filecodename)

                            ' VB treats a string compared with Nothing as equal to an empty
                            ' string, so this branch runs only for a non-empty inpoint.
                            ' String.Replace throws when the text to replace is empty.
                            If inpoint <> Nothing Then
                                ' Trace for a progressive file: argumentsh is  -threads 8 -i
                                ' "C:\v\clip.mov" -b:a 256k … -pix_fmt yuv420p
                                ' "C:\v\T\clip.mov.mp4". Removing the threads option, the -i
                                ' switch and both quoted paths leaves ffmpeg -b:a 256k … -pix_fmt
                                ' yuv420p with a trailing space. Lines two and three carry inpoint
                                ' and the _H.264 suffix with its extension.
                                enc.Write("ffmpeg" & argumentsh.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & dim2 + ComboBox2.Text & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_H.264" & ComboBox2.Text)
                            Else
                                enc.Write("ffmpeg" & argumentsh.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & dim2 + ComboBox2.Text & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_H.264" & ComboBox2.Text)
                            End If

                            enc.Close()

                        Else
                            cancelled = True
                        End If

                        ' Clearing savecode lets the next run encode normally. Exit Sub follows
                        ' whatever the dialog answer was, so only the first list item is ever
                        ' written.
                        savecode = False
                        Exit Sub

                    End If

                    ' start uses the objProcess arguments set just above. cancelled is checked
                    ' right after it returns, and on cancel the half-written output is removed
                    ' with the folder.
                    start()

                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If


                    ' The folder is opened before the move, so the new file may not be in it yet.
                    ' With CheckBox3 off, dest.Text already equals the item's own folder, so both
                    ' branches open the same place.
                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        System.Diagnostics.Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        filename = My.Computer.FileSystem.GetFileInfo(item)
                        System.Diagnostics.Process.Start(filename.DirectoryName)
                    End If

                    ' The overwrite flag True is what makes a Yes at the prompt replace the old
                    ' output. The hidden folder is deleted only after the file has left it.
                    My.Computer.FileSystem.MoveFile(cheminsortie, output, True)
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)

                    ' A zero-length result counts as a failure. It is deleted, so no empty _H.264
                    ' file stays behind.
                    If My.Computer.FileSystem.GetFileInfo(output).Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(output)
                        errlist.Add(item)
                        ' Text goes through VB's implicit number conversion, so "5" becomes 4 and
                        ' is stored back as "4".
                        fencode.Text -= 1
                    Else
                        encoded = True
                    End If

                Catch
                    ' Any exception lands here, for example MoveFile finding no output because the
                    ' encoder produced none. The item is counted as a failure just like an empty
                    ' file.
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    errlist.Add(item)
                    fencode.Text -= 1
                End Try


                ' Upload runs only when an FTP setting is present, the item was encoded and the
                ' batch has not been cancelled.
                If Form7.FTP <> Nothing And cancelled = False And encoded Then

                    ' Only successfully encoded items are handed to upload, through the shared
                    ' fields uploadfile and destinationpath.
                    uploadfile = output
                    destinationpath = encodefolder
                    upload()

                    ' This polls every 100 ms and blocks the worker until uploadfile reads as
                    ' Nothing or empty. The next item therefore starts only after this upload is
                    ' released.
                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing

                End If

            End If

        Next

        ' Lists every failed source path, one per line, in a single error box after the loop.
        If errlist.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(Environment.NewLine, errlist.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Raised after DoWork returns, including after an early Exit Sub. The success text is shown
    ''' only when neither the batch nor an FTP transfer was cancelled.
    ''' </summary>
    Private Sub h264_BD_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles h264_BD.RunWorkerCompleted

        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en H.264 terminé !"
        End If

    End Sub

    ''' <summary>
    ''' Same per-item flow as h264_BD_DoWork, with 320k audio and 20000k video. A change to the
    ''' shared steps has to be made in all three workers.
    ''' </summary>
    Private Sub h264_DS_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles h264_DS.DoWork

        Control.CheckForIllegalCrossThreadCalls = False

        Dim errlist As New List(Of String)

        For Each item As String In ListBox1.Items

            boxencode.ForeColor = Color.DarkGray

            Dim args As String
            Dim interlaceinfo As String
            Dim dim2 As String
            Dim encodefolder As String
            Dim output As String
            Dim namenoextension As String
            Dim invisiblefoldercreation As DirectoryInfo
            Dim hiddenfolder As String
            Dim nomtemp As String
            Dim cheminsortie As String
            Dim interlacefilter As String
            Dim progord As Integer
            Dim confirmation As DialogResult
            Dim argumentsh As String
            Dim savefile As SaveFileDialog
            Dim filecodename As String
            Dim enc As StreamWriter
            Dim filename As IO.FileInfo

            args = "-i " & Chr(34) & item & Chr(34) & " -show_frames"
            objframe.StartInfo.Arguments = args
            ' The probe runs before each item, so entrelace and tff describe the current file and
            ' not the previous one.
            framedata()

            If CheckBox3.Checked = True Then
                encodefolder = dest.Text
            Else
                encodefolder = Path.GetDirectoryName(item)
                'Mise à jour de la destination
                dest.Text = encodefolder
            End If

            nomtemp = Path.GetFileName(item)
            invisiblefoldercreation = New IO.DirectoryInfo(encodefolder)
            Dim encoded As Boolean = False
            ' The subfolder is created per item and removed on every path out of this iteration,
            ' so a fresh name is looked up each time.
            Dim tempname As String = TempFolderName(encodefolder)
            invisiblefoldercreation.CreateSubdirectory(tempname)
            hiddenfolder = encodefolder + "\" + tempname + "\"
            Dim attributes = New IO.DirectoryInfo(hiddenfolder)
            attributes.Attributes = IO.FileAttributes.Hidden
            cheminsortie = hiddenfolder + nomtemp + ComboBox2.Text
            namenoextension = Path.GetFileNameWithoutExtension(nomtemp)
            ' output always lands directly in encodefolder, never in the hidden folder. Its name
            ' keeps the _H.264 marker that the overwrite prompt also shows.
            output = encodefolder + "\" & namenoextension & "_H.264" & ComboBox2.Text
            dim2 = hiddenfolder + nomtemp
            interlaceinfo = "-pix_fmt yuv420p "

            If entrelace = 1 Then
                interlacefilter = " -filter:v" & " yadif=0:" & tff & ":0"
            Else
                interlacefilter = Nothing
            End If


            progord = 1

            ' The existence check looks only at the final output, not at cheminsortie.
            If System.IO.File.Exists(output) Then
                Dim mesg As String = "Voulez-vous écraser le fichier ?"
                confirmation = MessageBox.Show(mesg, "Le fichier " & namenoextension & "_H.264" & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                If confirmation = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf confirmation = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    progord = 0
                End If
            End If

            If progord = 1 Then

                ' The bitrate figures are the only difference from the other two workers, so the
                ' .enc text written below differs in the same places.
                argumentsh = " -threads 8 -i " & Chr(34) & item & Chr(34) & interlacefilter & " -b:a 320k -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v 20000k " & interlaceinfo & Chr(34) & dim2 & ComboBox2.Text & Chr(34)

                Try

                    boxencode.Text = "Fichier en cours : " & nomtemp

                    objProcess.StartInfo.Arguments = argumentsh

                    ' As in the BD worker, save mode handles one item and exits without encoding.
                    If savecode = True Then

                        My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)

                        savefile = New SaveFileDialog
                        savefile.RestoreDirectory = True
                        savefile.ShowHelp = True
                        savefile.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        savefile.Title = "Sauvegarde fichier"
                        savefile.Filter = "Tous les fichiers|*.*"

                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() savefile.ShowDialog(Me))), DialogResult) = DialogResult.OK Then

                            filecodename = savefile.FileName + ".enc"

                            enc = New StreamWriter(filecodename)

                            If inpoint <> Nothing Then
                                enc.Write("ffmpeg" & argumentsh.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & dim2 + ComboBox2.Text & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_H.264" & ComboBox2.Text)
                            Else
                                enc.Write("ffmpeg" & argumentsh.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & dim2 + ComboBox2.Text & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_H.264" & ComboBox2.Text)
                            End If

                            enc.Close()

                        Else
                            cancelled = True
                        End If

                        savecode = False
                        Exit Sub

                    End If

                    ' Encoding runs inside this call. Any exception it raises is caught below and
                    ' counted as a failed item.
                    start()

                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If


                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        System.Diagnostics.Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        filename = My.Computer.FileSystem.GetFileInfo(item)
                        System.Diagnostics.Process.Start(filename.DirectoryName)
                    End If

                    ' Moving overwrites an existing output; the temp folder is then deleted
                    ' together with anything else left in it.
                    My.Computer.FileSystem.MoveFile(cheminsortie, output, True)
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)

                    If My.Computer.FileSystem.GetFileInfo(output).Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(output)
                        errlist.Add(item)
                        fencode.Text -= 1
                    Else
                        encoded = True
                    End If

                Catch
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    errlist.Add(item)
                    fencode.Text -= 1
                End Try


                ' And evaluates all three operands; the upload starts only if the FTP setting is
                ' present, the batch is not cancelled and this item produced output.
                If Form7.FTP <> Nothing And cancelled = False And encoded Then

                    uploadfile = output
                    destinationpath = encodefolder
                    upload()

                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing

                End If

            End If

        Next

        ' Not reached after a Cancel at the overwrite prompt, a cancel during encoding or save
        ' mode, since each of those leaves through Exit Sub.
        If errlist.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(Environment.NewLine, errlist.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Completion handler for the 20000k job, identical to the other two.
    ''' </summary>
    Private Sub h264_DS_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles h264_DS.RunWorkerCompleted

        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en H.264 terminé !"
        End If

    End Sub

    ''' <summary>
    ''' Same per-item flow as the other workers, with 320k audio and the highest video rate, 50000k.
    ''' </summary>
    Private Sub h264_THD_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles h264_THD.DoWork

        Control.CheckForIllegalCrossThreadCalls = False

        Dim errlist As New List(Of String)

        For Each item As String In ListBox1.Items

            boxencode.ForeColor = Color.DarkGray

            Dim args As String
            Dim interlaceinfo As String
            Dim dim2 As String
            Dim encodefolder As String
            Dim output As String
            Dim namenoextension As String
            Dim invisiblefoldercreation As DirectoryInfo
            Dim hiddenfolder As String
            Dim nomtemp As String
            Dim cheminsortie As String
            Dim interlacefilter As String
            Dim progord As Integer
            Dim confirmation As DialogResult
            Dim argumentsh As String
            Dim savefile As SaveFileDialog
            Dim filecodename As String
            Dim enc As StreamWriter
            Dim filename As IO.FileInfo

            args = "-i " & Chr(34) & item & Chr(34) & " -show_frames"
            objframe.StartInfo.Arguments = args
            ' framedata must run before the interlace choice, as in the other workers.
            framedata()

            If CheckBox3.Checked = True Then
                encodefolder = dest.Text
            Else
                encodefolder = Path.GetDirectoryName(item)
                'Mise à jour de la destination
                dest.Text = encodefolder
            End If

            nomtemp = Path.GetFileName(item)
            invisiblefoldercreation = New IO.DirectoryInfo(encodefolder)
            Dim encoded As Boolean = False
            ' Each item gets its own temp subfolder under the destination. It is hidden right
            ' after creation.
            Dim tempname As String = TempFolderName(encodefolder)
            invisiblefoldercreation.CreateSubdirectory(tempname)
            hiddenfolder = encodefolder + "\" + tempname + "\"
            Dim attributes = New IO.DirectoryInfo(hiddenfolder)
            attributes.Attributes = IO.FileAttributes.Hidden
            cheminsortie = hiddenfolder + nomtemp + ComboBox2.Text
            namenoextension = Path.GetFileNameWithoutExtension(nomtemp)
            output = encodefolder + "\" & namenoextension & "_H.264" & ComboBox2.Text
            dim2 = hiddenfolder + nomtemp
            interlaceinfo = "-pix_fmt yuv420p "

            If entrelace = 1 Then
                interlacefilter = " -filter:v" & " yadif=0:" & tff & ":0"
            Else
                interlacefilter = Nothing
            End If


            ' Reset to 1 for every item, so a No answer skips only the file that triggered it.
            progord = 1

            If System.IO.File.Exists(output) Then
                Dim mesg As String = "Voulez-vous écraser le fichier ?"
                confirmation = MessageBox.Show(mesg, "Le fichier " & namenoextension & "_H.264" & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                If confirmation = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf confirmation = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    progord = 0
                End If
            End If

            If progord = 1 Then

                ' Same layout as the other presets: input, optional yadif filter, AAC audio at
                ' 48000 Hz, libx264 high profile level 51, and the quoted temp output.
                argumentsh = " -threads 8 -i " & Chr(34) & item & Chr(34) & interlacefilter & " -b:a 320k -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v 50000k " & interlaceinfo & Chr(34) & dim2 & ComboBox2.Text & Chr(34)

                Try

                    boxencode.Text = "Fichier en cours : " & nomtemp

                    objProcess.StartInfo.Arguments = argumentsh

                    If savecode = True Then

                        My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)

                        savefile = New SaveFileDialog
                        savefile.RestoreDirectory = True
                        savefile.ShowHelp = True
                        savefile.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        savefile.Title = "Sauvegarde fichier"
                        savefile.Filter = "Tous les fichiers|*.*"

                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() savefile.ShowDialog(Me))), DialogResult) = DialogResult.OK Then

                            filecodename = savefile.FileName + ".enc"

                            enc = New StreamWriter(filecodename)

                            If inpoint <> Nothing Then
                                enc.Write("ffmpeg" & argumentsh.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & dim2 + ComboBox2.Text & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_H.264" & ComboBox2.Text)
                            Else
                                enc.Write("ffmpeg" & argumentsh.Replace(" -threads 8", "").Replace(" -i ", "").Replace(Chr(34) & item & Chr(34), "").Replace(Chr(34) & dim2 + ComboBox2.Text & Chr(34), "") & vbNewLine & inpoint & vbNewLine & "_H.264" & ComboBox2.Text)
                            End If

                            enc.Close()

                        Else
                            cancelled = True
                        End If

                        savecode = False
                        Exit Sub

                    End If

                    ' objProcess.StartInfo.Arguments was set above for this item, so start encodes
                    ' this file and not an earlier one.
                    start()

                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If


                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        System.Diagnostics.Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        filename = My.Computer.FileSystem.GetFileInfo(item)
                        System.Diagnostics.Process.Start(filename.DirectoryName)
                    End If

                    My.Computer.FileSystem.MoveFile(cheminsortie, output, True)
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)

                    ' An empty result is treated like an exception: the file is deleted, listed in
                    ' errlist and taken off the fencode count.
                    If My.Computer.FileSystem.GetFileInfo(output).Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(output)
                        errlist.Add(item)
                        fencode.Text -= 1
                    Else
                        encoded = True
                    End If

                Catch
                    My.Computer.FileSystem.DeleteDirectory(hiddenfolder, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                    errlist.Add(item)
                    fencode.Text -= 1
                End Try


                ' Uploads run one at a time, because the worker waits below before moving on.
                If Form7.FTP <> Nothing And cancelled = False And encoded Then

                    uploadfile = output
                    destinationpath = encodefolder
                    upload()

                    ' The wait ends only when uploadfile is cleared, so while an upload is still
                    ' pending the loop keeps the worker here.
                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing

                End If

            End If

        Next

        ' Shown from the worker thread once the loop has finished all items.
        If errlist.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(Environment.NewLine, errlist.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Completion handler for the 50000k job. termine always runs, and the final status text only
    ''' when nothing was cancelled.
    ''' </summary>
    Private Sub h264_THD_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles h264_THD.RunWorkerCompleted

        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en H.264 terminé !"
        End If

    End Sub


End Class
End Namespace

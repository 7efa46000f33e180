' Runs batch jobs for a Windows Forms front end to an ffmpeg-style encoder on background workers:
' full re-encode, lossless cut, audio-only WAV export, and plain FTP upload. Each job worker walks
' ListBox1, writes into a hidden work folder beside the chosen destination, runs start() on
' objProcess with an argument line built from form controls and other forms' fields, then moves
' the result to its final name and removes the work folder. The workers share form state with the
' rest of the class: inoutfunction must run before inpoint and outpoint are read, cancelled stops
' a job, and savecode saves the argument line to a .enc file instead of encoding. An upload is
' handed off by setting uploadfile and destinationpath, calling upload(), and polling until
' uploadfile is Nothing again; the completed handlers call termine() and report success only when
' neither cancel flag is set.
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports System.Media
Imports System.Text.Encoding
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.Editors
Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Re-encodes every listed file, using the option text in ComboBox1 and the output extension in
    ''' ComboBox2, optionally making a second pass and an upload, and lists failed files at the end.
    ''' </summary>
    Private Sub directcode_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles directcode.DoWork

        ' Turning this check off lets the worker thread write boxencode, dest and fencode directly
        ' instead of going through Invoke.
        Control.CheckForIllegalCrossThreadCalls = False
        ' Collects source paths whose run threw or whose output was empty; it is reported once,
        ' after the loop.
        Dim FailedFiles As New List(Of String)
        Dim startoption As String
        Dim destfolder As String
        Dim destname As String
        Dim encode As String
        Dim encode2 As String
        Dim destination As String
        Dim selectfile As String
        Dim di As DirectoryInfo
        Dim destnamewithoutext As String
        Dim tmpfolderpath As String
        Dim dirInfo As DirectoryInfo
        Dim tcode As String
        Dim overwrite As Integer
        ' Verifier si fichier existe 
        For Each itm As String In ListBox1.Items
            Me.boxencode.ForeColor = Color.DarkGray
            ' objframe gets a -show_frames argument line for the current input before framedata()
            ' is called, so each file is probed with its own path.
            Dim encframe As String = "-i """ & itm & """" & " -" & "show_frames"
            objframe.StartInfo.Arguments = encframe
            'Create subprocess for duration

            framedata()

            ' With CheckBox3 set every output goes to the folder in dest; otherwise the source's
            ' own folder is used and copied back into dest, so later reads of dest.Text see the
            ' current file's folder.
            If CheckBox3.Checked Then
                destfolder = dest.Text
            Else
                destfolder = Path.GetDirectoryName(itm)
                dest.Text = destfolder
            End If
            selectfile = Path.GetFileName(itm)
            di = New DirectoryInfo(destfolder)
            ' The work folder takes a name that no folder there has yet. Output only gets its
            ' final name through the move after the encoder returns, so an interrupted run leaves
            ' nothing under the destination name.
            Dim tempname As String = TempFolderName(destfolder)
            di.CreateSubdirectory(tempname)
            tmpfolderpath = destfolder & "\" & tempname & "\"
            dirInfo = New DirectoryInfo(tmpfolderpath)
            dirInfo.Attributes = FileAttributes.Hidden
            ' For source C:\v\clip.mov and ComboBox2 ".mp4", destname is C:\v\<work>\clip.mov.mp4
            ' and destination is C:\v\clip.mp4; encode2 is the work path without the extension,
            ' and the argument line appends ComboBox2.Text, so the encoder writes exactly
            ' destname.
            destname = tmpfolderpath & selectfile & ComboBox2.Text
            destnamewithoutext = Path.GetFileNameWithoutExtension(selectfile)
            destination = destfolder & "\" & destnamewithoutext & ComboBox2.Text
            encode2 = destfolder & "\" & tempname & "\" & selectfile
            ' The timecode option is added only when all four Form2 parts are set; parts 10, 00,
            ' 00, 00 give "-timecode 10:00:00:00 ".
            If Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing Then
                tcode = "-" & "timecode " & Form2.btimecode1 & ":" & Form2.btimecode2 & ":" & Form2.btimecode3 & ":" & Form2.btimecode4 & " "
            Else
                tcode = Nothing
            End If

            ' Must run before the argument line below, which reads inpoint and outpoint.
            inoutfunction()

            ' Only the presence of Form2.rate matters; when it is set the frame rate is always
            ' forced to 25, whatever its value.
            If Form2.rate <> Nothing Then
                encode = " -" & "r 25 "
            Else
                encode = " "
            End If

            ' 1 means the file is encoded; answering No sets it to 0 and skips only this file,
            ' while Cancel ends the whole worker and leaves the remaining files untouched.
            overwrite = 1

            If File.Exists(destination) Then 'pas besoin de systeme d'alerte pour le syncho remove
                Dim tagret As DialogResult
                tagret = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & destnamewithoutext & ComboBox2.Text & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If tagret = System.Windows.Forms.DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf tagret = System.Windows.Forms.DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    overwrite = 0
                End If
            End If

            If overwrite = 1 Then

                ' inpoint sits before -i, where ffmpeg reads options as input options, and
                ' outpoint after it; the word "ffmpeg" is removed from ComboBox1 so a preset such
                ' as "ffmpeg -vcodec libx264" becomes " -vcodec libx264".
                startoption = " -threads 8" & inpoint & " -" & "i """ & itm & """" & Form3.start & outpoint & encode & tcode & ComboBox1.Text.Replace("ffmpeg", "") & " """ & encode2 & ComboBox2.Text & """"

                ' Set only once the moved output has a non-zero length, and it gates the upload
                ' below.
                Dim encoded As Boolean = False
                Try
                    Me.boxencode.Text = "Fichier en cours : " & selectfile
                    objProcess.StartInfo.Arguments = startoption


                    ' In save mode nothing is encoded, so the work folder is removed first;
                    ' whether the dialog is confirmed or cancelled, the worker ends after the
                    ' first file and savecode is cleared so the next run encodes again.
                    If savecode = True Then

                        My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        Dim SaveFileDialog1 As New SaveFileDialog

                        SaveFileDialog1.RestoreDirectory = True
                        SaveFileDialog1.ShowHelp = True
                        SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        SaveFileDialog1.Title = "Sauvegarde fichier"
                        SaveFileDialog1.Filter = "Tous les fichiers|*.*"

                        ' ShowDialog is marshalled onto the UI thread through Invoke, and the
                        ' Object that Invoke returns is cast back to DialogResult.
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() SaveFileDialog1.ShowDialog(Me))), DialogResult) = DialogResult.OK Then

                            ' ".enc" is always appended, even when the chosen name already has an
                            ' extension.
                            Dim filepath As String = SaveFileDialog1.FileName + ".enc"

                            Dim objWriter As New System.IO.StreamWriter(filepath)

                            ' The two branches differ only in stripping inpoint; String.Replace
                            ' throws on an empty or Nothing search string, so inpoint is removed
                            ' only when set. The saved text is "ffmpeg" plus the remaining
                            ' options, then inpoint and the output extension on separate lines.
                            If inpoint <> Nothing Then
                                objWriter.Write("ffmpeg" + startoption.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -" & "i ", "").Replace("""" & itm & """", "").Replace("""" & encode2 & ComboBox2.Text & """", "") & vbNewLine & inpoint & vbNewLine & ComboBox2.Text)
                            Else
                                objWriter.Write("ffmpeg" + startoption.Replace(" -threads 8", "").Replace(" -" & "i ", "").Replace("""" & itm & """", "").Replace("""" & encode2 & ComboBox2.Text & """", "") & vbNewLine & inpoint & vbNewLine & ComboBox2.Text)
                            End If

                            objWriter.Close()

                        Else

                            cancelled = True

                        End If

                        savecode = False
                        Exit Sub
                    End If

                    ' Runs objProcess with the Arguments set just above; the second-pass and
                    ' cancel checks come after it returns.
                    start()

                    ' Any "-pass" in the options triggers a second run with "-pass 1" turned into
                    ' "-pass 2", for example "-pass 1 -b:v 2M" becomes "-pass 2 -b:v 2M".
                    If startoption.Contains("-pass") Then
                        objProcess.StartInfo.Arguments = startoption.Replace("-pass 1", "-pass 2")
                        start()
                    End If
                    ' A cancel during the run discards the work folder with any partial output and
                    ' ends the worker without showing the failure summary.
                    If cancelled = True Then

                        My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        Exit Sub
                    Else
                        ' Process.Start on a folder path opens it in the shell: the fixed
                        ' destination when CheckBox3 is set, otherwise the source file's folder.
                        If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                            System.Diagnostics.Process.Start(dest.Text)
                        ElseIf CheckBox2.Checked = True Then
                            Dim info As FileInfo = My.Computer.FileSystem.GetFileInfo(itm)
                            itm = info.DirectoryName()
                            System.Diagnostics.Process.Start(itm)
                        End If

                        ' Overwrite is True so a file the user agreed to replace is swapped in;
                        ' only after this move does the output carry its final name.
                        My.Computer.FileSystem.MoveFile(destname, destination, True)

                        My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        ' An empty output counts as a failure: it is deleted and fencode, a number
                        ' kept as text, is lowered by one through implicit conversion, for example
                        ' "5" becomes "4".
                        If My.Computer.FileSystem.GetFileInfo(destination).Length = 0 Then

                            My.Computer.FileSystem.DeleteFile(destination)
                            FailedFiles.Add(itm)
                            fencode.Text -= 1
                        Else
                            encoded = True
                        End If
                    End If
                Catch
                    ' Any exception from the run, the move or the size check lands here and is
                    ' recorded as a failure for this file, and the loop continues with the next
                    ' one.
                    My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    FailedFiles.Add(itm)
                    fencode.Text -= 1

                End Try


                ' Uploads run one at a time: the worker hands over the final path and folder, then
                ' polls every 100 ms until uploadfile becomes Nothing again before moving on.
                If Form7.FTP <> Nothing And cancelled = False And encoded Then
                    uploadfile = destination
                    destinationpath = destfolder
                    upload()

                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing

                End If

                ' Called for each file that reached the encode step, but not for files skipped by
                ' answering No.
                TimecodeUpgrade()
            End If
        Next

        ' Skipped whenever the worker left early through a cancel or save-mode Exit Sub.
        If FailedFiles.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(Environment.NewLine, FailedFiles.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the UI thread; termine() always runs, and the success text
    ''' is shown only when neither cancel flag is set.
    ''' </summary>
    Private Sub directcode_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles directcode.RunWorkerCompleted

        termine()

        If cancelled = False And cancelftp = False Then
            Me.boxencode.Text = "Encodage terminé !"
        End If
    End Sub

    ''' <summary>
    ''' Uploads the selected ListBox1 entries to the path in dest, one at a time, through the same
    ''' uploadfile handshake, adding one to fencode per finished item.
    ''' </summary>
    Private Sub directupload_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles directupload.DoWork
        Control.CheckForIllegalCrossThreadCalls = False
        Me.boxencode.ForeColor = Color.DarkGray
        Try
            ' Any exception inside the loop is caught below and ends the loop without a message.
            For Each lvi As Object In Me.ListBox1.SelectedItems
                uploadfile = lvi
                destinationpath = dest.Text

                upload()


                Do
                    Thread.Sleep(100)
                Loop Until uploadfile = Nothing
                ' A cancel seen after an upload stops the loop before that item is counted in
                ' fencode.
                If cancelled = True Then
                    Exit For
                End If
                fencode.Text += 1
                If cancelled = True Then
                    Exit Sub
                End If
            Next
        Catch
        End Try

    End Sub

    Private Sub directupload_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles directupload.RunWorkerCompleted

        termine()

        If cancelled = False And cancelftp = False Then
            Me.boxencode.Text = "Envoi sur serveur FTP terminé !"
        End If

    End Sub

    ''' <summary>
    ''' Cuts every listed file between inpoint and outpoint by copying its streams, keeping the
    ''' source extension; unlike the encode worker it does no frame probe, timecode, rate option or
    ''' second pass.
    ''' </summary>
    Private Sub Cut_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Cut.DoWork
        Control.CheckForIllegalCrossThreadCalls = False
        Dim FailedFiles1 As New List(Of String)
        Dim startoption As String
        Dim destfolder As String
        Dim selectfile As String
        Dim di As DirectoryInfo
        Dim destnamewithoutext As String
        Dim tmpfolderpath As String
        Dim dirInfo As DirectoryInfo
        Dim overwrite As Integer
        Dim destname1 As String
        Dim destination1 As String
        Dim sortiecut1 As String

        For Each item As String In ListBox1.Items
            Me.boxencode.ForeColor = Color.DarkGray
            If CheckBox3.Checked = True Then
                destfolder = dest.Text

            Else
                destfolder = Path.GetDirectoryName(item)
                dest.Text = destfolder

            End If
            selectfile = Path.GetFileName(item)
            di = New DirectoryInfo(destfolder)
            Dim tempname As String = TempFolderName(destfolder)
            di.CreateSubdirectory(tempname)

            tmpfolderpath = destfolder & "\" & tempname & "\"
            dirInfo = New DirectoryInfo(tmpfolderpath)
            dirInfo.Attributes = FileAttributes.Hidden

            ' For C:\v\clip.mov the work output is C:\v\<work>\clip.mov.mov and the final path is
            ' C:\v\clip.mov; with CheckBox3 off that is the source file itself, so the overwrite
            ' prompt comes up for each file.
            destname1 = tmpfolderpath & selectfile & Path.GetExtension(item)
            destnamewithoutext = Path.GetFileNameWithoutExtension(selectfile)
            destination1 = destfolder & "\" & destnamewithoutext & Path.GetExtension(item)
            sortiecut1 = destfolder & "\" & tempname & "\" & selectfile

            inoutfunction()

            'vérification si fichier existe 

            overwrite = 1

            If File.Exists(destination1) Then 'pas besoin de systeme d'alerte pour le syncho remove

                Dim tagret2 As DialogResult
                tagret2 = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & destnamewithoutext & Path.GetExtension(item) & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If tagret2 = System.Windows.Forms.DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf tagret2 = System.Windows.Forms.DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    overwrite = 0
                End If
            End If

            If overwrite = 1 Then

                ' Copying both streams keeps the cut free of re-encoding; the output path gets the
                ' source extension appended, matching destname1.
                startoption = " -threads 8" & inpoint & " -" & "i """ & item & """" & Form3.start & outpoint & " -acodec copy -vcodec copy """ & sortiecut1 & Path.GetExtension(item) & """"



                Dim encoded As Boolean = False
                Try

                    Me.boxencode.Text = "En cours d'encodage : " & selectfile

                    objProcess.StartInfo.Arguments = startoption


                    If savecode = True Then

                        My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        Dim SaveFileDialog1 As New SaveFileDialog

                        SaveFileDialog1.RestoreDirectory = True
                        SaveFileDialog1.ShowHelp = True
                        SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        SaveFileDialog1.Title = "Sauvegarde fichier"
                        SaveFileDialog1.Filter = "Tous les fichiers|*.*"

                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() SaveFileDialog1.ShowDialog(Me))), DialogResult) = DialogResult.OK Then

                            Dim filepath As String = SaveFileDialog1.FileName + ".enc"

                            Dim objWriter As New System.IO.StreamWriter(filepath)

                            ' Here threads, inpoint and -i are removed as one joined string, which
                            ' is never empty, so no separate branch is needed when inpoint is
                            ' unset.
                            objWriter.Write("ffmpeg" + startoption.Replace(" -threads 8" & inpoint & " -" & "i ", "").Replace("""" & item & """", "").Replace("""" & sortiecut1 & Path.GetExtension(item) & """", "") & vbNewLine & inpoint & vbNewLine & Path.GetExtension(item))

                            objWriter.Close()
                        Else

                            cancelled = True
                        End If
                        savecode = False
                        Exit Sub
                    End If


                    ' Runs only once; a two-pass option has no effect on a stream copy.
                    start()


                    If cancelled = True Then

                        My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        Exit Sub
                    Else

                        If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                            System.Diagnostics.Process.Start(dest.Text)
                        ElseIf CheckBox2.Checked = True Then
                            Dim info2 As FileInfo = My.Computer.FileSystem.GetFileInfo(item)
                            item = info2.DirectoryName()
                            System.Diagnostics.Process.Start(item)
                        End If

                        ' Overwrite is True, so with CheckBox3 off a confirmed Yes replaces the
                        ' source file with its cut.
                        My.Computer.FileSystem.MoveFile(destname1, destination1, True)

                        My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        If My.Computer.FileSystem.GetFileInfo(destination1).Length = 0 Then

                            My.Computer.FileSystem.DeleteFile(destination1)
                            FailedFiles1.Add(item)
                            fencode.Text -= 1
                        Else
                            encoded = True
                        End If

                    End If


                Catch
                    My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    FailedFiles1.Add(item)
                    fencode.Text -= 1

                End Try

                ' Same sequential upload handshake as in the encode worker, reached only for a
                ' non-empty result.
                If Form7.FTP <> Nothing And cancelled = False And encoded Then
                    uploadfile = destination1
                    destinationpath = destfolder
                    upload()

                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing

                End If

            End If

        Next

        If FailedFiles1.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(Environment.NewLine, FailedFiles1.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    Private Sub Cut_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Cut.RunWorkerCompleted

        termine()

        If cancelled = False And cancelftp = False Then
            Me.boxencode.Text = "Coupe terminée !"
        End If
    End Sub

    ''' <summary>
    ''' Extracts the audio of every listed file into a .wav beside it or in the fixed folder, cut
    ''' between inpoint and outpoint, with the same work folder, overwrite, save and upload flow as
    ''' the cut worker.
    ''' </summary>
    Private Sub wave_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles wave.DoWork
        Control.CheckForIllegalCrossThreadCalls = False
        Dim FailedFiles1 As New List(Of String)
        Dim startoption As String
        Dim destfolder As String
        Dim selectfile As String
        Dim di As DirectoryInfo
        Dim destnamewithoutext As String
        Dim tmpfolderpath As String
        Dim dirInfo As DirectoryInfo
        Dim overwrite As Integer
        Dim destname1 As String
        Dim destination1 As String
        Dim sortiecut1 As String

        For Each item As String In ListBox1.Items
            Me.boxencode.ForeColor = Color.DarkGray
            If CheckBox3.Checked = True Then
                destfolder = dest.Text

            Else
                destfolder = Path.GetDirectoryName(item)
                dest.Text = destfolder

            End If
            selectfile = Path.GetFileName(item)
            di = New DirectoryInfo(destfolder)
            Dim tempname As String = TempFolderName(destfolder)
            di.CreateSubdirectory(tempname)

            tmpfolderpath = destfolder & "\" & tempname & "\"
            dirInfo = New DirectoryInfo(tmpfolderpath)
            dirInfo.Attributes = FileAttributes.Hidden

            ' For C:\v\clip.mov the work output is C:\v\<work>\clip.mov.wav and the final file is
            ' C:\v\clip.wav.
            destname1 = tmpfolderpath & selectfile & ".wav"
            destnamewithoutext = Path.GetFileNameWithoutExtension(selectfile)
            destination1 = destfolder & "\" & destnamewithoutext & ".wav"
            sortiecut1 = destfolder & "\" & tempname & "\" & selectfile

            inoutfunction()

            'vérification si fichier existe 

            overwrite = 1

            If File.Exists(destination1) Then 'pas besoin de systeme d'alerte pour le synchro removable

                Dim tagret2 As DialogResult
                tagret2 = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & destnamewithoutext & ".wav existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If tagret2 = System.Windows.Forms.DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf tagret2 = System.Windows.Forms.DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    overwrite = 0
                End If
            End If

            If overwrite = 1 Then

                ' -vn drops the video, and since no audio codec is named the encoder picks the
                ' audio format from the .wav extension.
                startoption = " -threads 8" & inpoint & " -" & "i """ & item & """" & Form3.start & outpoint & " -vn " & """" & sortiecut1 & ".wav" & """"

                Dim encoded As Boolean = False
                Try

                    Me.boxencode.Text = "En cours d'encodage : " & selectfile

                    objProcess.StartInfo.Arguments = startoption


                    If savecode = True Then

                        My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        Dim SaveFileDialog1 As New SaveFileDialog

                        SaveFileDialog1.RestoreDirectory = True
                        SaveFileDialog1.ShowHelp = True
                        SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        SaveFileDialog1.Title = "Sauvegarde fichier"
                        SaveFileDialog1.Filter = "Tous les fichiers|*.*"

                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() SaveFileDialog1.ShowDialog(Me))), DialogResult) = DialogResult.OK Then

                            Dim filepath As String = SaveFileDialog1.FileName + ".enc"

                            Dim objWriter As New System.IO.StreamWriter(filepath)

                            ' As in the encode worker, inpoint is stripped only when set, because
                            ' Replace throws on an empty search string.
                            If inpoint <> Nothing Then
                                objWriter.Write("ffmpeg" + startoption.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -" & "i ", "").Replace("""" & item & """", "").Replace("""" & sortiecut1 & ".wav" & """", "") & vbNewLine & inpoint & vbNewLine & ".wav")
                            Else
                                objWriter.Write("ffmpeg" + startoption.Replace(" -threads 8", "").Replace(" -" & "i ", "").Replace("""" & item & """", "").Replace("""" & sortiecut1 & ".wav" & """", "") & vbNewLine & inpoint & vbNewLine & ".wav")
                            End If

                            objWriter.Close()
                        Else

                            cancelled = True
                        End If
                        savecode = False
                        Exit Sub
                    End If


                    start()
                    If cancelled = True Then

                        My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        Exit Sub
                    Else

                        If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                            System.Diagnostics.Process.Start(dest.Text)
                        ElseIf CheckBox2.Checked = True Then
                            Dim info2 As FileInfo = My.Computer.FileSystem.GetFileInfo(item)
                            item = info2.DirectoryName()
                            System.Diagnostics.Process.Start(item)
                        End If

                        ' The final name is always the source base name plus .wav; overwrite is
                        ' True for a confirmed Yes.
                        My.Computer.FileSystem.MoveFile(destname1, destination1, True)

                        My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        If My.Computer.FileSystem.GetFileInfo(destination1).Length = 0 Then

                            My.Computer.FileSystem.DeleteFile(destination1)
                            FailedFiles1.Add(item)
                            fencode.Text -= 1
                        Else
                            encoded = True
                        End If

                    End If


                Catch
                    My.Computer.FileSystem.DeleteDirectory(tmpfolderpath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    FailedFiles1.Add(item)
                    fencode.Text -= 1

                End Try

                ' Same sequential upload handshake as the other workers, started only when the WAV
                ' has a non-zero length.
                If Form7.FTP <> Nothing And cancelled = False And encoded Then
                    uploadfile = destination1
                    destinationpath = destfolder
                    upload()

                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing

                End If

            End If

        Next

        If FailedFiles1.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbNewLine & vbNewLine & String.Join(Environment.NewLine, FailedFiles1.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Same completion rule as the other workers, with its own success text.
    ''' </summary>
    Private Sub wave_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles wave.RunWorkerCompleted

        termine()

        If cancelled = False And cancelftp = False Then
            Me.boxencode.Text = "Conversion en WAV terminée !"
        End If
    End Sub

End Class
End Namespace

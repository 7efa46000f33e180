' Two BackgroundWorker handlers batch-encode each path in ListBox1 with the external encoder: one
' makes ProRes proxies and the other makes QuickTime Animation files. Both run the same steps for
' each file. They choose a destination, create a hidden temp subfolder and build the argument
' string from state shared with Form2, Form3 and inoutfunction(). They ask before overwriting, run
' start(), then move the result out of the temp folder and optionally pass it to upload(). Form
' fields such as cancelled, savecode, inpoint, outpoint, uploadfile and objProcess carry state
' between these handlers and the helpers. Failures are collected per file and reported together,
' and each RunWorkerCompleted handler calls termine() and announces completion unless something
' was cancelled.
Imports System.IO
Imports System.Net.Sockets
Imports System.ComponentModel
Imports System.Math
Imports System.Threading

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

#Region "Encodage ProRes proxy"
    ''' <summary>
    ''' Runs on the worker thread. The loop handles one source file per pass, and an Exit Sub
    ''' anywhere inside it ends the whole batch, not just the current file.
    ''' </summary>
    Private Sub proxy_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles proxy.DoWork
        ' Lets this handler set boxencode, dest and fencode directly from the worker thread
        ' without a cross-thread exception.
        Control.CheckForIllegalCrossThreadCalls = False
        ' Collects source paths whose encode threw or produced an empty file, so they can be
        ' listed in one message after the loop.
        Dim errfilepath As New List(Of String)

        For Each filepath As String In ListBox1.Items

            boxencode.ForeColor = Color.DarkGray

            Dim destinationpath As String
            ' With CheckBox3 checked, all outputs go to the folder typed in dest. Otherwise each
            ' output goes beside its source, and dest.Text is updated to show that folder.
            If CheckBox3.Checked = True Then
                destinationpath = dest.Text
            Else
                destinationpath = Path.GetDirectoryName(filepath)
                dest.Text = destinationpath
            End If

            Dim filename As String = Path.GetFileName(filepath)

            Dim di As New IO.DirectoryInfo(destinationpath)
            ' The encoder writes into a new hidden subfolder first, and only a finished file is
            ' moved to its final name.
            Dim tempname As String = TempFolderName(destinationpath)
            di.CreateSubdirectory(tempname)

            Dim tempfolder As String = destinationpath & "\" & tempname & "\"

            Dim dff As New IO.DirectoryInfo(tempfolder)
            dff.Attributes = IO.FileAttributes.Hidden

            ' destinationfilepath and destinationfilepathbis name the same temp file. For example,
            ' source C:\v\clip.mxf with temp name T gives C:\v\T\clip.mxf.mov, and the final name
            ' is C:\v\clip_ProRes_Proxy.mov.
            Dim destinationfilepath As String = tempfolder & filename & ".mov"
            Dim filenameclean As String = Path.GetFileNameWithoutExtension(filename)
            Dim filenamecleanpath As String = destinationpath & "\" & filenameclean & "_ProRes_Proxy.mov"
            Dim destinationfilepathbis As String = destinationpath & "\" & tempname & "\" & filename
            Dim timecodeadd As String

            ' The timecode option is added only when all four Form2 parts are set, so 10,00,00,00
            ' becomes "-timecode 10:00:00:00". There is no trailing space because the codec part
            ' that follows starts with one.
            If Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing Then
                timecodeadd = "-timecode " & Form2.btimecode1 & ":" & Form2.btimecode2 & ":" & Form2.btimecode3 & ":" & Form2.btimecode4 & ""
            Else
                timecodeadd = Nothing
            End If

            ' Must run before the argument string is built, because that string reads inpoint and
            ' outpoint.
            inoutfunction()

            Dim raterccd As String
            ' Any set Form2.rate adds a fixed 25 fps output rate. The surrounding spaces keep the
            ' neighbouring options apart.
            If Not Form2.rate = Nothing Then
                raterccd = " -r 25 "
            Else : raterccd = " "
            End If

            ' A Cancel answer removes the temp folder and stops the batch. A No answer removes it
            ' and skips this file only. A Yes answer keeps vartest at 1, and the later MoveFile
            ' overwrites the existing output.
            Dim vartest As Integer = 1 'On teste si le fichier de sortie existe ou pas
            If System.IO.File.Exists(filenamecleanpath) = True Then
                Dim exist As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", _
                    "Le fichier " & filenameclean & "_ProRes_Proxy.mov existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If exist = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf exist = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    vartest = 0
                End If
            End If
            If vartest = 1 Then
                ' The in point comes before -i, so it applies to the input. Profile 0 of the
                ' prores encoder is the proxy profile, and audio is written as 24-bit
                ' little-endian PCM.
                Dim dim2 As String = " -threads 8" & inpoint & " -i """ & filepath & """" & Form3.start & outpoint & raterccd & timecodeadd & " -vcodec prores -profile:v 0 -acodec pcm_s24le """ & destinationfilepathbis & ".mov"""
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " & filename
                    objProcess.StartInfo.Arguments = dim2
                    ' In save mode nothing is encoded, so the temp folder is dropped at once. The
                    ' dialog is shown through Me.Invoke so that it runs on the UI thread, owned by
                    ' the form.
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim save As New SaveFileDialog
                        save.RestoreDirectory = True
                        save.ShowHelp = True
                        save.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        save.Title = "Sauvegarde fichier"
                        save.Filter = "Tous les fichiers|*.*"
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() save.ShowDialog(Me))), DialogResult) = Windows.Forms.DialogResult.OK Then
                            Dim savecodepath As String = save.FileName & ".enc"
                            Dim file As New System.IO.StreamWriter(savecodepath)
                            If inpoint <> Nothing Then
                                ' The saved file keeps "ffmpeg" plus the options left after
                                ' removing the thread count, in point, -i, quoted source and
                                ' quoted output. The in point goes on a second line and the output
                                ' suffix on a third. The branch avoids calling Replace with an
                                ' empty inpoint, which String.Replace rejects.
                                file.Write("ffmpeg" & dim2.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace("""" & filepath & """", "").Replace("""" & destinationfilepathbis & ".mov""", "") & vbNewLine & inpoint & vbNewLine & "_ProRes_Proxy.mov")
                            Else : file.Write("ffmpeg" & dim2.Replace(" -threads 8", "").Replace(" -i ", "").Replace("""" & filepath & """", "").Replace("""" & destinationfilepathbis & ".mov""", "") & vbNewLine & inpoint & vbNewLine & "_ProRes_Proxy.mov")
                            End If
                            file.Close()
                        Else : cancelled = True
                        End If
                        ' Reset so that the next run encodes normally. Because Exit Sub follows,
                        ' only the first listed file's options are saved.
                        savecode = False
                        Exit Sub
                    End If
                    ' Called after objProcess has its arguments. The cancelled flag is checked
                    ' right afterwards, because it can be set during the run.
                    start()

                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If

                    ' When CheckBox2 is checked, the output folder is opened in the shell:
                    ' dest.Text for a custom destination, or the source's own folder otherwise.
                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        Dim infohere As IO.FileInfo
                        infohere = My.Computer.FileSystem.GetFileInfo(filepath)
                        Process.Start(infohere.DirectoryName)
                    End If

                    ' Overwrite is True, so an existing final file the user agreed to replace is
                    ' overwritten. The temp folder is deleted only after the move.
                    My.Computer.FileSystem.MoveFile(destinationfilepath, filenamecleanpath, True)
                    My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)

                    ' A zero-length result counts as a failure: it is deleted, recorded, and the
                    ' fencode counter drops by one through VB's implicit text-to-number
                    ' conversion.
                    If My.Computer.FileSystem.GetFileInfo(filenamecleanpath).Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(filenamecleanpath)
                        errfilepath.Add(filepath)
                        fencode.Text -= 1
                    Else
                        encoded = True
                    End If
                Catch : My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    errfilepath.Add(filepath)
                    fencode.Text -= 1
                End Try

                ' Only a successful, uncancelled file is uploaded, and only when Form7.FTP is set.
                ' The loop polls every 100 ms until uploadfile is set back to Nothing, so the next
                ' file does not start while an upload is pending.
                If Not Form7.FTP = Nothing And cancelled = False And encoded Then
                    uploadfile = filenamecleanpath
                    ' Sets the form-level destinationpath field, which is distinct from the local
                    ' variable of the same name.
                    Me.destinationpath = destinationpath
                    upload()
                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing
                End If

                ' Runs after every file that was attempted, whether it succeeded or failed, but
                ' not after skipped files.
                TimecodeUpgrade()

            End If
        Next

        ' Shows one error dialog listing every failed source path, one per line.
        If errfilepath.Count <> 0 Then
            Dim result As String = "Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf & vbCrLf & String.Join(Environment.NewLine, errfilepath.ToArray)
            MessageBox.Show(result, "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns, including after an early Exit Sub.
    ''' </summary>
    Private Sub proxy_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles proxy.RunWorkerCompleted
        termine()
        ' The completion text is shown only if neither the encode nor the FTP step was cancelled.
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en Apple ProRes terminé !"
        End If
    End Sub
#End Region

#Region "Encodage QT Animation"
    ''' <summary>
    ''' Follows the same per-file flow as proxy_DoWork, but probes the source's frames first, can
    ''' add a deinterlace filter, and encodes with the qtrle codec.
    ''' </summary>
    Private Sub Animation_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Animation.DoWork
        Control.CheckForIllegalCrossThreadCalls = False
        Dim errfilepath As New List(Of String)

        For Each filepath As String In ListBox1.Items

            boxencode.ForeColor = Color.DarkGray

            ' Sets up objframe to list the source's frames. framedata() runs before entrelace and
            ' tff are read further down.
            Dim framearg As String = "-i """ & filepath & """ -show_frames"
            objframe.StartInfo.Arguments = framearg

            framedata()

            Dim destinationpath As String
            If CheckBox3.Checked = True Then
                destinationpath = dest.Text
            Else
                destinationpath = Path.GetDirectoryName(filepath)
                dest.Text = destinationpath
            End If

            Dim filename As String = Path.GetFileName(filepath)

            Dim di As New IO.DirectoryInfo(destinationpath)
            Dim tempname As String = TempFolderName(destinationpath)
            di.CreateSubdirectory(tempname)

            Dim tempfolder As String = destinationpath & "\" & tempname & "\"

            Dim dff As New IO.DirectoryInfo(tempfolder)
            dff.Attributes = IO.FileAttributes.Hidden

            Dim destinationfilepath As String = tempfolder & filename & ".mov"
            Dim filenameclean As String = Path.GetFileNameWithoutExtension(filename)
            Dim filenamecleanpath As String = destinationpath & "\" & filenameclean & "_QT_Animation.mov"
            Dim destinationfilepathbis As String = destinationpath & "\" & tempname & "\" & filename
            Dim timecodeadd As String

            If Form2.btimecode1 <> Nothing And Form2.btimecode2 <> Nothing And Form2.btimecode3 <> Nothing And Form2.btimecode4 <> Nothing Then
                ' The trailing space is needed here because the next piece, "-vcodec", has no
                ' leading space.
                timecodeadd = "-timecode " & Form2.btimecode1 & ":" & Form2.btimecode2 & ":" & Form2.btimecode3 & ":" & Form2.btimecode4 & " "
            Else
                timecodeadd = Nothing
            End If

            inoutfunction()

            Dim raterccd As String

            ' Any set Form2.rate forces 25 fps. The value of rate itself is not used.
            If Not Form2.rate = Nothing Then
                raterccd = " -r 25 "
            Else : raterccd = " "
            End If

            Dim filterad As String
            ' When entrelace is 1, yadif runs with mode 0 (one output frame per input frame), the
            ' parity taken from tff, and deint 0 (all frames). For example, tff 1 gives
            ' "yadif=0:1:0".
            If entrelace = 1 Then
                filterad = "-filter:v yadif=0:" & tff & ":0 "
            Else : filterad = Nothing
            End If

            Dim vartest As Integer = 1 'On teste si le fichier de sortie existe ou pas
            If System.IO.File.Exists(filenamecleanpath) = True Then
                Dim exist As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", _
                    "Le fichier " & filenameclean & "_QT_Animation.mov existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If exist = DialogResult.Cancel Then
                    My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                ElseIf exist = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    vartest = 0
                End If
            End If
            If vartest = 1 Then
                ' The order matches the proxy command, with the filter and timecode inserted after
                ' the rate and just before the codec options.
                Dim dim2 As String = " -threads 8" & inpoint & " -i """ & filepath & """" & Form3.start & outpoint & raterccd & filterad & timecodeadd & "-vcodec qtrle -pix_fmt yuv422p10 """ & destinationfilepathbis & ".mov"""
                Dim encoded As Boolean = False
                Try
                    boxencode.Text = "Fichier en cours : " & filename
                    objProcess.StartInfo.Arguments = dim2
                    If savecode = True Then
                        My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Dim save As New SaveFileDialog
                        save.RestoreDirectory = True
                        save.ShowHelp = True
                        save.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        save.Title = "Sauvegarde fichier"
                        save.Filter = "Tous les fichiers|*.*"
                        ' The save dialog is marshalled to the UI thread, and a Cancel answer
                        ' there marks the batch cancelled.
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() save.ShowDialog(Me))), DialogResult) = Windows.Forms.DialogResult.OK Then
                            Dim savecodepath As String = save.FileName & ".enc"
                            Dim file As New System.IO.StreamWriter(savecodepath)
                            If inpoint <> Nothing Then
                                ' The .enc layout is the same as the proxy save, with the
                                ' _QT_Animation.mov suffix on the third line.
                                file.Write("ffmpeg" & dim2.Replace(" -threads 8", "").Replace(inpoint, "").Replace(" -i ", "").Replace("""" & filepath & """", "").Replace("""" & destinationfilepathbis & ".mov""", "") & vbNewLine & inpoint & vbNewLine & "_QT_Animation.mov")
                            Else : file.Write("ffmpeg" & dim2.Replace(" -threads 8", "").Replace(" -i ", "").Replace("""" & filepath & """", "").Replace("""" & destinationfilepathbis & ".mov""", "") & vbNewLine & inpoint & vbNewLine & "_QT_Animation.mov")
                            End If
                            file.Close()
                        Else : cancelled = True
                        End If
                        savecode = False
                        Exit Sub
                    End If
                    start()

                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If

                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        Dim infohere As IO.FileInfo
                        infohere = My.Computer.FileSystem.GetFileInfo(filepath)
                        Process.Start(infohere.DirectoryName)
                    End If

                    My.Computer.FileSystem.MoveFile(destinationfilepath, filenamecleanpath, True)
                    My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    ' An empty output is treated as a failure and removed, just as in the proxy
                    ' path.
                    If My.Computer.FileSystem.GetFileInfo(filenamecleanpath).Length = 0 Then
                        My.Computer.FileSystem.DeleteFile(filenamecleanpath)
                        errfilepath.Add(filepath)
                        fencode.Text -= 1
                    Else
                        encoded = True
                    End If
                Catch
                    My.Computer.FileSystem.DeleteDirectory(tempfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    errfilepath.Add(filepath)
                    fencode.Text -= 1
                End Try

                ' Uploads one file at a time and blocks this worker until uploadfile is cleared.
                If Not Form7.FTP = Nothing And cancelled = False And encoded Then
                    uploadfile = filenamecleanpath
                    Me.destinationpath = destinationpath
                    upload()
                    Do
                        Thread.Sleep(100)
                    Loop Until uploadfile = Nothing
                End If

                TimecodeUpgrade()

            End If
        Next

        ' Lists every source path that failed during this batch.
        If errfilepath.Count <> 0 Then
            Dim result As String = "Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf & vbCrLf & String.Join(Environment.NewLine, errfilepath.ToArray)
            MessageBox.Show(result, "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Calls termine() first, then shows the Animation completion text only if nothing was
    ''' cancelled.
    ''' </summary>
    Private Sub Animation_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Animation.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Encodage en QT Animation terminé !"
        End If
    End Sub
#End Region

End Class
End Namespace

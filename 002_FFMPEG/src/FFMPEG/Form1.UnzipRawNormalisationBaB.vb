' Runs four batch jobs on background workers over the files in ListBox1 and can send each finished
' file to an FTP server. The jobs extract archives with 7za, pull an embedded JPEG preview out of
' raw files with exiv2, loudness-normalise audio through an analysis pass and a volume filter, and
' join files end to end with ffmpeg-style concat arguments. Each DoWork handler drives the form's
' controls directly and reports through ProgressBar1 and the counter text in fencode. Each
' RunWorkerCompleted handler calls termine() and shows a final message unless the job was
' cancelled. The shared cancelled flag is read after the external tools finish, so a recorded
' cancel ends the job and removes its partial output. To upload, a worker stores the path in
' uploadfile, calls upload(), then polls until uploadfile is Nothing, so only one transfer runs at
' a time.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form



#Region "UNZIP"
    Private Sub BackgroundUNZIP_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundUNZIP.DoWork
        ' Lets this worker thread read and set the form's controls directly, although DoWork does
        ' not run on the window's thread.
        CheckForIllegalCrossThreadCalls = False
        Me.ListBox1.Enabled = False
        Me.settings.Enabled = False
        Me.boxencode.ForeColor = Color.DarkGray
        Me.ProgressBar1.Value = 0

        ' One Process object serves every selected archive, first to list it and then to extract
        ' it; only Arguments changes between runs. The relative tool path is resolved against the
        ' current working directory.
        objzip.StartInfo.FileName = "zip\7za.exe"
        objzip.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objzip.StartInfo.CreateNoWindow = True
        objzip.StartInfo.UseShellExecute = False
        ' Standard output is redirected so the listing text can be read back; the extraction run
        ' inherits the same setting.
        objzip.StartInfo.RedirectStandardOutput = True

        ' Each selected archive gets its own folder under unzipfile, named after the archive
        ' without its extension. For example, "photos.zip" extracts into unzipfile & "\photos".
        ' Removing an older folder of that name first also makes the size polling below start from
        ' zero instead of counting leftover files.
        For Each item In ListBox1.SelectedItems
            'Unzips each files to the extraction folder
            Dim unzipfolder As String = unzipfile & "\" & Path.GetFileNameWithoutExtension(item)

            'Etape 1 :
            'Check if a folder has the same name and, if so, delete it
            If FileIO.FileSystem.DirectoryExists(unzipfolder) Then
                My.Computer.FileSystem.DeleteDirectory(unzipfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If

            'Etape 2 :
            'Unzip the file
            Try
                ' "l" lists the archive contents without extracting them; the path is wrapped in
                ' Chr(34) quotes so spaces survive.
                objzip.StartInfo.Arguments = "l" & Chr(32) & Chr(34) & item & Chr(34)
                objzip.Start()
                Dim sr As IO.StreamReader = objzip.StandardOutput
                ' All output is read before WaitForExit, so the child process cannot stall on a
                ' full output pipe while the form waits for it.
                Dim zipinfos As String = sr.ReadToEnd()
                ffmpeg.Text = zipinfos


                Dim stringReader As New StringReader(zipinfos)
                Dim line As String
                While True
                    line = stringReader.ReadLine
                    If line.Contains("files") Then
                        Dim words() As String = Regex.Split(line, "\s+")
                        ' The second whitespace-separated token of the first line containing
                        ' "files", in kilobytes, becomes the bar's maximum. Progress is later set to
                        ' the kilobytes on disk, so both must be in the same unit. If no line contains "files",
                        ' ReadLine returns Nothing, Contains throws, and the outer Catch reports a
                        ' failed extraction.
                        ProgressBar1.Maximum = CInt(CLng(words(1)) \ 1024)
                        Exit While
                    End If
                End While

                objzip.WaitForExit()
                dest.Text = unzipfile
                ' "x" extracts with full paths. "-o" must be followed directly by the folder with
                ' no space, which is why the quote comes right after it.
                objzip.StartInfo.Arguments = "x" & Chr(32) & Chr(34) & item & Chr(34) & " -o" & Chr(34) & unzipfolder & Chr(34)
                objzip.Start()

                cancel.Enabled = True

                boxencode.Text = "Décompression en cours : " & Path.GetFileName(item)

                ' Polls until 7za exits, summing the bytes of every file extracted so far and
                ' showing the total in kilobytes; three files of 1,048,576 bytes give 3072. Errors
                ' are swallowed because the folder may not exist yet, a file may vanish mid-scan,
                ' or the sum may pass Maximum, where setting Value throws.
                Do
                    Try
                        Dim dossier As New DirectoryInfo(unzipfolder)
                        Dim fichiers() As FileInfo = dossier.GetFiles("*.*", SearchOption.AllDirectories)
                        Dim TailleTotale As Long = 0
                        For Each file As FileInfo In fichiers
                            TailleTotale += file.Length
                        Next
                        Me.ProgressBar1.Value = CInt(TailleTotale \ 1024)
                    Catch
                    End Try
                Loop Until objzip.HasExited

                objzip.WaitForExit()
            Catch
                ' Any failure on an archive, including an unreadable listing, sets cancelled,
                ' which triggers the cleanup and stop below.
                MessageBox.Show("Problème de décompression", Path.GetFileName(item), MessageBoxButtons.OK, MessageBoxIcon.Error)
                cancelled = True
            End Try

            ' fencode holds a number as text; String + Integer adds numerically here, so "2"
            ' becomes "3". Both branches raise it, so it counts attempted archives, failed ones
            ' included.
            If cancelled = False Then
                fencode.Text += 1
            Else
                'Cleaning partially unzipped folders if necessary
                Try
                    ' Errors while removing a partial folder are ignored so that cleanup never
                    ' raises a second error.
                    My.Computer.FileSystem.DeleteDirectory(unzipfolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch
                End Try
                fencode.Text += 1

                ' After the first failure the remaining selected archives are not processed.
                Exit For
            End If

        Next
    End Sub

    Private Sub BackgroundUNZIP_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundUNZIP.RunWorkerCompleted
        ' Runs on the window's thread and re-enables the list and settings that DoWork locked at
        ' its start.
        Me.ListBox1.Enabled = True
        Me.settings.Enabled = True
        ' The unzip loop stored a size in kilobytes in Maximum. Resetting it to 100 gives the percentage
        ' used by the upload progress.
        Me.ProgressBar1.Maximum = 100
        Call termine()
        If cancelled = False Then
            Me.boxencode.Text = "Décompression terminée !"
        End If
    End Sub
#End Region

#Region "RAW to JPEG"
    Private Sub RAW_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles RAW.DoWork
        CheckForIllegalCrossThreadCalls = False
        Dim failedfile As New List(Of String)
        ' Every item in the list is converted, whereas the unzip job uses only the selected items.
        For Each item As String In ListBox1.Items
            Me.boxencode.ForeColor = Color.DarkGray
            Dim destination As String
            ' With CheckBox3 set, all JPEGs go to the folder in dest.Text; otherwise each goes
            ' next to its raw file and dest shows that folder.
            If CheckBox3.Checked = True Then
                destination = dest.Text
            Else
                destination = Path.GetDirectoryName(item)
                dest.Text = destination
            End If
            dest.Text = destination
            Dim fullnamewithext As String = Path.GetFileName(item)
            Dim filenamewithoutext As String = Path.GetFileNameWithoutExtension(fullnamewithext)
            ' exiv2 writes the preview next to the source as <name>-preview3.jpg. For example,
            ' "IMG_1.CR2" gives "IMG_1-preview3.jpg", which is later renamed to IMG_1.jpg or moved
            ' to the destination.
            Dim createdfile As String = Path.GetDirectoryName(item) & "\" & filenamewithoutext & "-preview3.jpg"
            Dim destinationfile As String = destination & "\" & filenamewithoutext & ".jpg"
            Dim arg As String = "-ep3 " & Chr(34) & item & Chr(34)
            Dim exportjpg As Boolean = True
            If File.Exists(destination & "\" & filenamewithoutext & ".jpg") Then
                ' Cancel ends the whole worker. Yes deletes the existing JPEG first so the later
                ' rename or move does not collide. No skips only this file and goes on with the
                ' next.
                Dim reponse As DialogResult = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & filenamewithoutext & ".jpg existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                If reponse = DialogResult.Cancel Then
                    cancelled = True

                    Exit Sub
                ElseIf reponse = DialogResult.Yes Then
                    My.Computer.FileSystem.DeleteFile(destination & "\" & filenamewithoutext & ".jpg")
                    cancelled = False
                ElseIf reponse = DialogResult.No Then
                    exportjpg = False
                End If
            End If

            objraw.StartInfo.FileName = "exiv2\exiv2.exe"
            objraw.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            objraw.StartInfo.CreateNoWindow = True
            Dim encoded As Boolean = False
            If exportjpg = True Then
                Try
                    boxencode.Text = "Fichier en cours : " & fullnamewithext
                    objraw.StartInfo.Arguments = arg
                    ' Maximum equals the item count and each converted file adds one, so with 4
                    ' files the bar moves a quarter per file.
                    ProgressBar1.Maximum = ListBox1.Items.Count
                    cancel.Enabled = True
                    objraw.Start()
                    objraw.WaitForExit()
                    ' cancelled is checked only once exiv2 has exited. The preview it just wrote
                    ' is then deleted and the worker ends without touching the remaining items.
                    If cancelled = True Then
                        Try
                            My.Computer.FileSystem.DeleteFile(createdfile)
                        Catch
                            'Do nothing.
                        End Try
                        Exit Sub
                    End If
                    ' CheckBox2 opens an output folder with the shell after each file: the shared
                    ' destination when CheckBox3 is set, otherwise the raw file's own folder.
                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        System.Diagnostics.Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        Dim source As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(item)
                        System.Diagnostics.Process.Start(source.DirectoryName)
                    End If

                    ProgressBar1.Value += 1
                    fencode.Text += 1
                    If CheckBox3.Checked = True Then
                        ' MoveFile carries the preview to the chosen folder under its final name.
                        ' RenameFile takes only a new name, so the JPEG stays in the source
                        ' folder.
                        My.Computer.FileSystem.MoveFile(createdfile, destinationfile)
                    Else
                        My.Computer.FileSystem.RenameFile(createdfile, filenamewithoutext & ".jpg")
                    End If
                    encoded = True



                Catch
                    ' An exception from the exiv2 run or from the file steps puts the item in the
                    ' final error list and lowers the counter.
                    failedfile.Add(item)
                    fencode.Text -= 1
                End Try

            End If

            'Send to FTP now!!!
            If Not Form7.FTP = Nothing And cancelled = False And encoded Then
                ' upload() reads uploadfile to name the remote file. The wait below holds this
                ' worker until uploadfile is Nothing again, so the next file cannot replace it
                ' during the transfer.
                uploadfile = destinationfile
                destinationpath = destination
                Call upload()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until uploadfile = Nothing
            End If
        Next
        ' Failures are gathered and reported together in one message after the whole list has been
        ' processed.
        If failedfile.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf & vbCrLf & String.Join(Environment.NewLine, failedfile.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    Private Sub RAW_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles RAW.RunWorkerCompleted
        ' Restores the percentage scale after the item-count Maximum used during conversion.
        ProgressBar1.Maximum = 100
        termine()
        ' cancelftp is checked as well, so a cancelled upload does not end with the success
        ' message.
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Conversion en JPEG terminée !"
        End If
    End Sub
#End Region

#Region "Normalisation"

    Private Sub Normalisation_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Normalisation.DoWork
        CheckForIllegalCrossThreadCalls = False
        Dim failedfile As New List(Of String)
        Dim destination As String
        Dim exportaudio As Integer
        For Each item As String In ListBox1.Items
            'Setting default settings
            Me.boxencode.ForeColor = Color.DarkGray
            If CheckBox3.Checked = True Then
                destination = dest.Text
            Else
                destination = Path.GetDirectoryName(item)
                dest.Text = destination
            End If
            'Setting name of the file
            Dim fullname As String = Path.GetFileName(item)
            Dim ext As String = Path.GetExtension(fullname)
            Dim returt As DialogResult
            'Creating temp folder to prevent errors
            Dim tempdirectory As New DirectoryInfo(destination)
            ' The work folder takes a name that no folder there has yet. Every exit path below
            ' deletes the folder again.
            Dim tempname As String = TempFolderName(destination)
            tempdirectory.CreateSubdirectory(tempname)
            Dim temppath As String = destination & "\" & tempname & "\"
            Dim folder As New DirectoryInfo(temppath)
            folder.Attributes = FileAttributes.Hidden
            Dim withoutextension As String = Path.GetFileNameWithoutExtension(fullname)
            ' Output keeps the source extension with "_Norme" added; "clip.mov" gives
            ' "clip_Norme.mov" in the destination folder.
            Dim destinationfile As String = destination & "\" & withoutextension & "_Norme" & ext
            Dim argentranslation As String
            Dim arg As String
            Dim anotheroption As String
            'Checking if destination files already exists
            exportaudio = 1
            If File.Exists(destination & "\" & withoutextension & "_Norme" & ext) Then
                returt = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & withoutextension & "_Norme" & ext & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                If returt = DialogResult.Cancel Then
                    ' The work folder is removed before leaving so no hidden folder stays behind
                    ' in the destination.
                    My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True

                    Exit Sub
                ElseIf returt = DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    exportaudio = 0
                End If
            End If
            Dim encoded As Boolean = False
            If exportaudio = 1 Then
                'Conversion du fichier en WAV pour analyse avec EBU FMPEG
                Dim translation As String = destination & "\" & tempname & "\Loudness"
                ' First pass: extracts only the audio (-vn) into Loudness.wav inside the work
                ' folder, so the analysis step always receives a WAV whatever the source
                ' container.
                argentranslation = " -threads 8 -i " & Chr(34) & item & Chr(34) & " -vn " & Chr(34) & translation & ".wav" & Chr(34)
                Try
                    Me.boxencode.ForeColor = Color.DarkGray
                    Me.boxencode.Text = "En cours de conversion : " & item
                    objProcess.StartInfo.Arguments = argentranslation
                    Call start()
                    ' After each external step, a cancel recorded in the meantime removes the work
                    ' folder and any partial output, then ends the worker.
                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        Exit Sub
                    End If

                    ProgressBar2.Show()
                    boxencode.Text = "Analyse en cours..."
                    ' These objlufs arguments point at the WAV from the first pass; analyse() runs
                    ' while ProgressBar2 is shown.
                    anotheroption = "--r128 --traditional --overwrite --range=off " & Chr(34) & translation & ".wav" & Chr(34)
                    objlufs.StartInfo.Arguments = anotheroption
                    ProgressBar1.Value = 0
                    Call analyse()
                    fencode.Text -= 1
                    ProgressBar2.Hide()

                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        Exit Sub
                    End If
                    ' An empty analysis result puts the item on the failure list, and the steps
                    ' below still run for it.
                    If analysedbfs = Nothing Then
                        failedfile.Add(item)
                    End If


                    'Normalisation du fichier
                    Dim normalisedfile As String
                    normalisedfile = temppath & fullname
                    ' The gain is applied with the volume filter while -vcodec copy keeps the
                    ' video stream unchanged. A decimal comma in volume becomes a dot, so "-3,5"
                    ' gives "volume=-3.5dB". The result is written into the work folder under the
                    ' source name before being moved.
                    arg = "-threads 8 -i " & Chr(34) & item & Chr(34) & " -af volume=" & volume.Replace(",", ".") & "dB" & " -vcodec copy " & Chr(34) & normalisedfile & Chr(34)

                    'Conversion en Normalisation

                    'Writing the change on the interface
                    boxencode.Text = "Fichier en cours : " & fullname
                    objProcess.StartInfo.Arguments = arg
                    Call start()
                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                        Exit Sub
                    End If
                    If CheckBox2.Checked = True And CheckBox3.Checked = True Then
                        System.Diagnostics.Process.Start(dest.Text)
                    ElseIf CheckBox2.Checked = True Then
                        Dim file As FileInfo = My.Computer.FileSystem.GetFileInfo(item)
                        System.Diagnostics.Process.Start(file.DirectoryName)
                    End If

                    'Déplacement du fichier
                    My.Computer.FileSystem.MoveFile(normalisedfile, destinationfile, True)
                    ' The move above overwrites, since any existing _Norme file was accepted for
                    ' overwrite earlier. The work folder, with its WAV, is removed only after the
                    ' result has left it.
                    My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                    'Controling the file that -0dbfs = 0
                    Dim duree As Long = My.Computer.FileSystem.GetFileInfo(destinationfile).Length
                    ' duree holds the output's size in bytes. A zero-length file counts as a
                    ' failure: it is deleted, listed and taken off the counter.
                    If duree = 0 Then
                        My.Computer.FileSystem.DeleteFile(destinationfile)
                        failedfile.Add(item)
                        fencode.Text -= 1
                    Else
                        encoded = True
                    End If

                Catch
                    ' Hides the analysis bar and removes the work folder whichever step threw,
                    ' then records the item as failed.
                    ProgressBar2.Hide()
                    My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    failedfile.Add(item)
                    fencode.Text -= 1
                End Try

                fencode.Text += 1
                'Send to FTP now!!!
                If Not Form7.FTP = Nothing And cancelled = False And encoded Then
                    uploadfile = destinationfile
                    destinationpath = destination

                    ' As in the raw job, this worker pauses until the transfer clears uploadfile
                    ' before it starts the next item.
                    Call upload()
                    Do
                        Threading.Thread.Sleep(100)
                    Loop Until uploadfile = Nothing
                End If


            End If
        Next
        If failedfile.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf & vbCrLf & String.Join(Environment.NewLine, failedfile.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If



    End Sub

    Private Sub Normalisation_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Normalisation.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Normalisation terminée !"
        End If
    End Sub


#End Region

#Region "Bout à Bout"

    Private Sub BaB_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BaB.DoWork
        CheckForIllegalCrossThreadCalls = False
        Dim destination As String
        Dim boutabout As String
        Dim fullnamewithext As String
        Dim extension As String
        Dim outputfile As String
        Dim returt As DialogResult
        Dim nottreated As New List(Of String)
        Dim treated As New List(Of String)
        Me.boxencode.ForeColor = Color.DarkGray
        ' The first list item decides the destination folder when CheckBox3 is clear, and the only
        ' extension that will be joined. An empty list throws here, before any folder is created.
        Dim title As String = ListBox1.Items(0)
        If CheckBox3.Checked = True Then
            destination = dest.Text
        Else
            destination = Path.GetDirectoryName(title)
            dest.Text = destination
        End If
        fullnamewithext = Path.GetFileName(title)
        extension = Path.GetExtension(fullnamewithext)
        'Creating temp folder to prevent errors
        Dim tempdirectory As New DirectoryInfo(destination)
        Dim tempname As String = TempFolderName(destination)
        tempdirectory.CreateSubdirectory(tempname)
        Dim temppath As String = destination & "\" & tempname & "\"
        Dim folder As New DirectoryInfo(temppath)
        folder.Attributes = FileAttributes.Hidden
        Dim dlg As New SaveFileDialog
        dlg.RestoreDirectory = True
        dlg.ShowHelp = True
        dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        dlg.Title = "Choix du nom du fichier"
        dlg.Filter = "Tous les fichiers|*.*"
        ' DoWork runs on a pool thread, so the dialog is shown through Invoke on the window's
        ' thread, as file dialogs need; the result is cast back to DialogResult.
        If CType(Me.Invoke(New Func(Of DialogResult)(Function() dlg.ShowDialog(Me))), DialogResult) = Windows.Forms.DialogResult.OK Then
            ' The first item's extension is appended to the chosen name, so "montage" with ".mp4"
            ' gives "montage.mp4". The join is first written inside the work folder under that
            ' name.
            outputfile = dlg.FileName & extension
            boutabout = destination & "\" & tempname & "\" & Path.GetFileNameWithoutExtension(dlg.FileName) & extension
        Else
            ' Closing the dialog without OK removes the work folder and marks the job as
            ' cancelled.
            My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)
            cancelled = True

            Exit Sub
        End If


        ' The list uses concat syntax, one "file '<path>'" line per input in list order; that
        ' order becomes the order of the joined output.
        Dim objWriter As New System.IO.StreamWriter(temppath & "BoutàBout.txt")
        For Each FILE As String In ListBox1.Items
            ' Files whose extension differs from the first item's, such as a ".mov" among ".mp4"
            ' files, are left out and reported at the end.
            If Path.GetExtension(FILE) <> extension Then
                nottreated.Add(FILE)
            Else
                objWriter.Write("file '" & FILE & "'" & vbCrLf)
                treated.Add(FILE)
            End If
        Next
        objWriter.Close()

        Dim exportaudio As Integer = 1

        ' The overwrite question comes after the list file is written, so both Cancel and No also
        ' remove that list along with the work folder.
        If File.Exists(outputfile) Then
            returt = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier " & dlg.FileName & extension & " existe déjà", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
            If returt = DialogResult.Cancel Then
                My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                cancelled = True

                Exit Sub
            ElseIf returt = DialogResult.No Then
                My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                exportaudio = 0
            End If
        End If
        Dim encoded As Boolean = False
        If exportaudio = 1 Then
            ' -safe 0 lets the concat input accept the absolute paths in the list. Stream copy
            ' joins without re-encoding, so the inputs need matching stream formats.
            Dim argentranslation As String = " -threads 8 -f concat -safe 0 -i " & Chr(34) & temppath & "BoutàBout.txt" & Chr(34) & " -acodec copy -c copy " & Chr(34) & boutabout & Chr(34)
            Try
                boxencode.Text = "Bout à bout en cours ..."
                objProcess.StartInfo.Arguments = argentranslation
                Call start()
                If cancelled = True Then
                    My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                    Exit Sub
                End If


                'Déplacement du fichier
                My.Computer.FileSystem.MoveFile(boutabout, outputfile, True)
                My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)

                'Controling the file that -0dbfs = 0
                Dim duree As Long = My.Computer.FileSystem.GetFileInfo(outputfile).Length
                ' An empty result is deleted and encoded stays False, so nothing is uploaded and
                ' the counter is left alone.
                If duree = 0 Then
                    My.Computer.FileSystem.DeleteFile(outputfile)
                Else
                    ' On success the counter is set to the number of joined files rather than
                    ' incremented.
                    fencode.Text = treated.Count
                    encoded = True
                End If

            Catch
                My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)
                fencode.Text -= 1
                MessageBox.Show("Bout à bout impossible", "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            'Send to FTP now!!!
            If Not Form7.FTP = Nothing And cancelled = False And encoded Then
                uploadfile = outputfile
                destinationpath = destination
                Call upload()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until uploadfile = Nothing
            End If

            'Upgrading Timecode name
            TimecodeUpgrade()
        End If
        ' Excluded files are reported even when the join was skipped or failed.
        If nottreated.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf & vbCrLf & String.Join(Environment.NewLine, nottreated.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub BaB_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BaB.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False Then
            boxencode.Text = "Bout à Bout terminé !"
        End If
    End Sub

#End Region

#Region "Upload"

    ''' <summary>
    ''' Called by the workers after they set uploadfile. It resets the bar and the title to a
    ''' percentage display, then starts the transfer and returns without waiting for it.
    ''' </summary>
    Private Sub upload()
        Me.boxencode.ForeColor = Color.DarkGray
        boxencode.Text = "Connexion en cours..."
        ProgressBar1.Value = 0
        Me.Text = ProgressBar1.Value & "%" & " - " & nom
        tempsrestant.Visible = False
        ' The workers set dest.Text to their local destination folder just before calling
        ' upload(), so destinationpath keeps that folder.
        destinationpath = dest.Text
        cancel.Enabled = True

        'DÉPLACEMENT DU FICHIER VERS LE FTP DU CLIENT
        Dim uurl As Uri

        Dim filename As String = System.IO.Path.GetFileName(uploadfile)
        ' The remote URI is the FTP base address plus "/" plus the local file name, so
        ' "clip_Norme.mov" keeps its name on the server.
        uurl = New Uri(Form7.FTP & "/" & filename)
        ' Credentials come from Form7's fields and are set again for each upload.
        myFtpUploadWebClient.Credentials = New NetworkCredential(Form7.FTPuser, Form7.FTPpass)
        ' UploadFileAsync returns at once. Progress and completion arrive through the WebClient
        ' events. The workers call upload(): started from the window's thread, the events arrive
        ' there one by one instead of on several pool threads setting the same controls at once.
        Invoke(Sub() myFtpUploadWebClient.UploadFileAsync(uurl, uploadfile))
        demarrer.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs for each progress report of the transfer. If cancelled is set, it stops the transfer
    ''' and tries to delete the partly uploaded file with an FTP DELETE request.
    ''' </summary>
    Private Sub myFtpUploadWebClient_UploadProgressChanged(ByVal sender As Object, ByVal e As System.Net.UploadProgressChangedEventArgs) Handles myFtpUploadWebClient.UploadProgressChanged

        If cancelled = True Then
            ' cancelftp lets the completion handlers tell that an upload was cancelled and skip
            ' their success message.
            cancelftp = True
            'Delete the file
            myFtpUploadWebClient.CancelAsync()
            ' A WebException from the delete request is ignored, for instance when the server
            ' holds no copy of the file yet.
            Try
                Dim UploadRequest As FtpWebRequest = CType(FtpWebRequest.Create(Form7.FTP & "/" & System.IO.Path.GetFileName(uploadfile)), FtpWebRequest)
                UploadRequest.Credentials = New NetworkCredential(Form7.FTPuser, Form7.FTPpass)
                UploadRequest.Method = WebRequestMethods.Ftp.DeleteFile
                UploadRequest.GetResponse().Close()
            Catch ex As WebException

            End Try
            cancel.Enabled = False
        Else
            boxencode.Text = "Envoi en cours : " & Path.GetFileName(uploadfile)
            dest.Text = Form7.FTP & "/" & Path.GetFileName(uploadfile)
            ' WebClient's upload percentage covers both sending the file and receiving the reply,
            ' so the sending phase reaches only about 50; doubling spreads it over 0 to 100.
            ProgressBar1.Value = e.ProgressPercentage * 2
            Me.Text = ProgressBar1.Value & "%" & " - " & nom
        End If

    End Sub

#End Region


End Class
End Namespace

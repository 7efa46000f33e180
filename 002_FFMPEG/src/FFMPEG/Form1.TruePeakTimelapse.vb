' Runs two background jobs on the paths in ListBox1, loudness/true-peak analysis and timelapse
' encoding, plus the completion handlers that close them. For analysis, each file is extracted to
' a WAV in a hidden scratch folder by objProcess through start(). objlufs then measures it through
' analyse(), and the strings analyselufs and analysedbfs are shown and can be saved to a .txt
' report. For a timelapse, the photos are moved into a "photos" subfolder under six-digit names
' counted by g, and an encoder command line is built from Form2 settings and run once or twice.
' Both jobs share the cancelled, cancelftp, uploadfile, destinationpath and fencode state, and an
' FTP upload waits by polling until uploadfile is cleared.
Imports System.IO
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Threading
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form


    '********************************Traitement audio - implémentation fichier wav, loudness, peaks********************************'

    Private Sub truepeak_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles truepeak.DoWork

        ' Disables the cross-thread check so this worker thread can set boxencode, the progress
        ' bars and fencode directly instead of marshalling each update.
        Control.CheckForIllegalCrossThreadCalls = False

        ' Gathers files that threw or gave no measurement, so they are reported in one message
        ' after the loop.
        Dim trash As New List(Of String)

        For Each fichier As String In ListBox1.Items

            boxencode.ForeColor = Color.DarkGray

            Dim dir As String = Path.GetDirectoryName(fichier)
            Dim sFile As String = Path.GetFileName(fichier)
            Dim dir_1 As New DirectoryInfo(dir)
            ' The scratch folder is named by TempFolderName, created beside the source and hidden,
            ' and every exit path for this file deletes it with its contents.
            Dim tempName As String = TempFolderName(dir)
            dir_1.CreateSubdirectory(tempName)
            Dim destWAV As String = dir & "\" & tempName & "\"
            Dim dir_2 As New DirectoryInfo(destWAV)
            dir_2.Attributes = FileAttributes.Hidden
            Dim fichiersource As String = destWAV & sFile & ".wav"
            Dim filename As String = Path.GetFileNameWithoutExtension(sFile)
            Dim fichierdest As String = dir & "\" & filename & ".wav"
            ' Each source is extracted to Loudness.wav inside its own temp folder.
            Dim wavfile = destWAV & "Loudness"
            ' Called before Arguments is built, because that line concatenates inpoint and
            ' outpoint.
            inoutfunction()


            ' inpoint comes before -i and outpoint after the input, Form3.start is inserted
            ' between them, and -vn drops video so only audio reaches Loudness.wav in the scratch
            ' folder.
            Dim Arguments As String = " -threads 8" & inpoint & " -i " & Chr(34) & fichier & Chr(34) & Form3.start & outpoint & " -vn " & Chr(34) & wavfile & ".wav" & Chr(34)

            Try

                boxencode.ForeColor = Color.DarkGray
                boxencode.Text = "En cours de conversion : " & fichier

                objProcess.StartInfo.Arguments = Arguments
                ' start() runs objProcess with these arguments; cancellation is then read from the
                ' shared cancelled flag, not from the worker's CancellationPending.
                Call start()

                ' On cancel the scratch folder is removed and the whole worker returns, so later
                ' files in the list are never processed.
                If cancelled = True Then
                    My.Computer.FileSystem.DeleteDirectory(destWAV, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Exit Sub
                End If

                ProgressBar2.Show()

                boxencode.Text = "Analyse en cours..."
                ' The measurement tool is pointed at the same Loudness.wav that the extraction
                ' just wrote.
                Arguments = "--r128 --traditional --overwrite --range=off " & Chr(34) & wavfile & ".wav" & Chr(34)
                objlufs.StartInfo.Arguments = Arguments
                ProgressBar1.Value = 0

                ' analyselufs and analysedbfs are tested after this call to decide between success
                ' and failure.
                Call analyse()
                ProgressBar2.Hide()

                If cancelled = True Then
                    My.Computer.FileSystem.DeleteDirectory(destWAV, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Exit Sub
                End If

                ' One non-empty string is enough to count as success; when both are empty the file
                ' goes to trash and fencode drops by one (for example 3 to 2) through VB's
                ' implicit string/number conversion.
                If analyselufs <> vbNullString Or analysedbfs <> vbNullString Then
                    MessageBox.Show(analyselufs & vbLf & vbCr & analysedbfs, "Analyse Loudness & True Peak", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' DialogResult.Yes and vbYes share the value 6, so the string "6" stored here
                    ' compares equal to vbYes after conversion.
                    Dim result As String = CInt(MessageBox.Show("Voulez-vous enregistrer le résultat ?", "Analyse terminée", MessageBoxButtons.YesNo, MessageBoxIcon.Question))

                    If result = vbYes Then
                        Dim SaveFileDialog1 As New SaveFileDialog
                        SaveFileDialog1.RestoreDirectory = True
                        SaveFileDialog1.ShowHelp = True
                        SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        SaveFileDialog1.Title = ("Sauvegarde fichier")
                        SaveFileDialog1.Filter = ("Tous les fichiers|*.*")

                        ' The save dialog is invoked on the form's thread, since a dialog owned by
                        ' Me cannot safely be shown from the worker thread.
                        If CType(Me.Invoke(New Func(Of DialogResult)(Function() SaveFileDialog1.ShowDialog(Me))), DialogResult) = DialogResult.OK Then
                            ' ".txt" is always appended, so typing "rapport.txt" produces
                            ' "rapport.txt.txt".
                            Dim filePath As String = SaveFileDialog1.FileName & ".txt"
                            ' A non-empty uploadfile is one of the conditions that let the FTP
                            ' step after the Try run for this file.
                            uploadfile = filePath
                            Dim fichier1 As New StreamWriter(filePath)

                            fichier1.Write("Analyse du fichier : " & sFile & vbCrLf & vbCrLf & analyselufs & vbCrLf & analysedbfs)
                            fichier1.Close()
                        Else
                            ' Closing the save dialog without a name acts as a full cancel: the
                            ' scratch folder is deleted, cancelled is set and the worker ends, so
                            ' the completion handler shows no status.
                            uploadfile = Nothing
                            My.Computer.FileSystem.DeleteDirectory(destWAV, FileIO.DeleteDirectoryOption.DeleteAllContents)
                            cancelled = True
                            Exit Sub
                        End If
                    End If
                Else
                    trash.Add(fichier)
                    fencode.Text -= 1
                End If

                ' Removed after each file so the next iteration starts from a new scratch folder.
                My.Computer.FileSystem.DeleteDirectory(destWAV, FileIO.DeleteDirectoryOption.DeleteAllContents)

            Catch

                ' Any exception during extraction or analysis is logged as a failed file, and the
                ' loop carries on with the next one.
                ProgressBar2.Hide()
                My.Computer.FileSystem.DeleteDirectory(destWAV, FileIO.DeleteDirectoryOption.DeleteAllContents)
                trash.Add(fichier)
                fencode.Text -= 1

            End Try

            ' An upload happens only when an FTP target is set in Form7, the run is not cancelled
            ' and a report path is pending.
            If Not Form7.FTP = vbNullString And Not cancelled And Not uploadfile = vbNullString Then

                destinationpath = dir
                'Ouverture du formulaire de dialogue d'upload
                upload()

                'attente de la fermeture du formulaire
                Do
                    ' Blocks this worker until the upload side clears uploadfile; nothing else
                    ' ends the loop.
                    System.Threading.Thread.Sleep(100)
                Loop Until uploadfile = vbNullString

            End If

        Next

        If trash.Count <> 0 Then
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf & vbCrLf & String.Join(Environment.NewLine, trash.ToArray()), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If


    End Sub

    Private Sub truepeak_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles truepeak.RunWorkerCompleted
        ' termine() runs on every outcome; the success text appears only when neither cancel flag
        ' is set.
        termine()
        If cancelled = True Then Exit Sub
        If cancelftp = True Then Exit Sub

        boxencode.Text = "Analyse terminée !"
    End Sub


    '*************************Transcodage Timelapse******************************

    Private Sub Timelapse_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Timelapse.DoWork
        Control.CheckForIllegalCrossThreadCalls = False
        boxencode.ForeColor = Color.DarkGray

        'Déplacement des photos dans le dossier photos
        Dim Arguments As String = "-i " & Chr(34) & ListBox1.Items.Item(0) & Chr(34)
        objdata.StartInfo.Arguments = Arguments
        ' objdata reads the first photo while it is still at its original path, before the loop
        ' below moves it.
        Call data()

        For Each photo As String In ListBox1.Items
            Dim dir As String = Path.GetDirectoryName(photo)
            Dim extension As String = Path.GetExtension(photo)
            Dim sFile As String = Path.GetFileName(photo)

            ' g is shared state and each photo takes the next value, so the first becomes 000001
            ' plus its extension; the exits and the end of a successful run set g back to 0.
            g += 1
            Dim newnumber = Format(g, "000000")
            Dim filename As String = newnumber & extension
            Dim newfile = sFile.Replace(sFile, filename)

            Dim dir_1 As New DirectoryInfo(dir)
            ' CreateSubdirectory does not fail when "photos" already exists, so calling it once
            ' per photo is harmless.
            dir_1.CreateSubdirectory("photos")
            Dim folder As String = dir & "\photos\"

            Dim fichiersource As String = dir & "\" & sFile
            Dim fichierdest As String = folder & newfile

            ' Overwrite is True, so a file already in "photos" with the same number is replaced.
            My.Computer.FileSystem.MoveFile(fichiersource, fichierdest, True)
        Next

        ' The list still holds the original paths; only the folder and extension of the first
        ' entry are used from here on.
        Dim newName As String = ListBox1.Items.Item(0)

        Dim destination As String

        ' With CheckBox3 the output goes to dest.Text; otherwise it goes to the photos' folder,
        ' which is also written back into dest.Text.
        If CheckBox3.Checked = True Then

            destination = dest.Text

        Else

            destination = Path.GetDirectoryName(newName)
            dest.Text = destination

        End If

        Dim sFile2 As String = Path.GetFileName(newName)
        Dim dir1 As String = Path.GetDirectoryName(newName)
        Dim extension1 As String = Path.GetExtension(newName)
        Dim source222 As String = dir1 & "\photos\"
        ' The %06d pattern matches the six-digit names given above; every frame is read with the
        ' first photo's extension.
        Dim sourcevideo As String = source222 & "%06d" & extension1
        Dim scale222 As String
        Dim croppax As String
        Dim debit As String
        Dim framerate As String

        ' Automatic mode fixes 1920x1080, 30000 kbit/s and 25 fps; both other branches take size,
        ' bitrate and rate from Form2, and "Source" adds no -s so the input size is kept.
        If Form2.auto = 1 Then
            croppax = " -s 1920x1080"
            debit = "30000"
            framerate = "25"
        ElseIf Form2.compression = vbNullString Then
            If Form2.pixels = "Source" Then
                croppax = vbNullString
            Else
                croppax = " -s " & Form2.pixels
            End If
            debit = Form2.debit
            framerate = Form2.framerate
        Else
            If Form2.pixels = "Source" Then
                croppax = vbNullString
            Else
                croppax = " -s " & Form2.pixels
            End If
            debit = Form2.debit
            framerate = Form2.framerate
        End If

        scale222 = Form2.pixels

        Dim crop As String

        ' A crop is added when either croped or widescreen is set, with x offset 0 and croppixels
        ' as the y offset.
        If Not Form2.croped = vbNullString Or Not Form2.widescreen = vbNullString Then
            crop = " -vf crop=" & cropwidth & ":" & cropheight & ":0:" & croppixels
        Else
            crop = vbNullString
        End If

        Dim v1 As String
        Dim v2 As String

        ' compression 1 produces H.264 MP4 output; any other value produces a QuickTime qtrle
        ' .mov.
        If Form2.compression = 1 Then 'H264

            If Not Form2.nocompression = vbNullString Then 'sans compression

                Dim result As DialogResult

                ' Answering No resets g and cancels, while the photos stay renamed inside
                ' "photos".
                If System.IO.File.Exists(destination & "\Timelapse.mp4") Then
                    result = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier Timelapse.mp4 existe déjà", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                    If result = DialogResult.No Then
                        g = 0
                        cancelled = True
                        Exit Sub
                    ElseIf result = DialogResult.Yes Then
                        cancelled = False
                    End If
                End If

                ' The text in Form2.nocompression is inserted as-is between the size option and
                ' the crop filter.
                v1 = "-r " & framerate & " -i " & Chr(34) & sourcevideo & Chr(34) & croppax & Form2.nocompression & crop & " -an -pix_fmt yuv420p -y " & Chr(34) & destination & "\Timelapse.mp4" & Chr(34)
                v2 = vbNullString

            Else

                If Not Form2.pass = vbNullString Then 'encodage 2 pass

                    Dim result As DialogResult

                    If System.IO.File.Exists(destination & "\Timelapse_2pass.mp4") Then
                        result = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier Timelapse_2pass.mp4 existe déjà", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                        If result = DialogResult.No Then
                            g = 0
                            cancelled = True
                            Exit Sub
                        ElseIf result = DialogResult.Yes Then
                            cancelled = False
                        End If
                    End If

                    ' Both passes share the passlogfile "2pass" in the destination so the second
                    ' pass reads the first pass's statistics; the second pass writes the same
                    ' output with -y.
                    v1 = "-r " & framerate & " -i " & Chr(34) & sourcevideo & Chr(34) & " -pass 1 -passlogfile " & Chr(34) & destination & "\2pass" & Chr(34) & croppax & " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " & debit & "k" & crop & " -an -pix_fmt yuv420p -y " & Chr(34) & destination & "\Timelapse_2pass.mp4" & Chr(34)
                    v2 = "-r " & framerate & " -i " & Chr(34) & sourcevideo & Chr(34) & " -pass 2 -passlogfile " & Chr(34) & destination & "\2pass" & Chr(34) & croppax & " -acodec libvo_aacenc -ar 48000 -vcodec libx264 -vprofile high -level 51 -b:v " & debit & "k" & crop & " -an -pix_fmt yuv420p -y " & Chr(34) & destination & "\Timelapse_2pass.mp4" & Chr(34)

                Else 'encodage standard

                    Dim result As DialogResult

                    If System.IO.File.Exists(destination & "\Timelapse.mp4") Then
                        result = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier Timelapse.mp4 existe déjà", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                        If result = DialogResult.No Then
                            g = 0
                            cancelled = True
                            Exit Sub
                        ElseIf result = DialogResult.Yes Then
                            cancelled = False
                        End If
                    End If

                    v1 = "-r " & framerate & " -i " & Chr(34) & sourcevideo & Chr(34) & croppax & " -an -vcodec libx264 -vprofile high -level 51 -b:v " & debit & "k" & crop & " -an -pix_fmt yuv420p -y " & Chr(34) & destination & "\Timelapse.mp4" & Chr(34)
                    v2 = vbNullString

                End If

            End If

        Else 'Quicktime

            Dim result As DialogResult

            If System.IO.File.Exists(destination & "\Timelapse.mov") Then
                result = MessageBox.Show("Voulez-vous écraser le fichier ?", "Le fichier Timelapse.mov existe déjà", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If result = DialogResult.No Then
                    g = 0
                    cancelled = True
                    Exit Sub
                ElseIf result = DialogResult.Yes Then
                    cancelled = False
                End If
            End If

            v1 = "-r " & framerate & " -i " & Chr(34) & sourcevideo & Chr(34) & croppax & crop & " -vcodec qtrle -an -y " & Chr(34) & destination & "\Timelapse.mov" & Chr(34)
            v2 = vbNullString

        End If

        '*********************************Traitement vidéo**************************************
        Dim farbfeld As String

        Try

            boxencode.Text = "Fichier en cours : " & newName

            ' An empty Form2.pass runs v1 alone at encodage; otherwise v1 and then v2 run before
            ' jumping to suite.
            If Form2.pass = vbNullString Then GoTo encodage

            objProcess.StartInfo.Arguments = v1
            Call start()

            ' fencode is lowered after the first pass and restored to the photo count at suite.
            fencode.Text -= 1

            If cancelled = True Then

                g = 0
                fencode.Text = 0
                ' A cancel during either pass deletes the partial two-pass output before
                ' returning.
                My.Computer.FileSystem.DeleteFile(destination & "\Timelapse_2pass.mp4")
                Exit Sub

            End If

            objProcess.StartInfo.Arguments = v2
            Call start()

            If cancelled = True Then

                g = 0
                fencode.Text = 0
                My.Computer.FileSystem.DeleteFile(destination & "\Timelapse_2pass.mp4")
                Exit Sub

            End If

            GoTo suite

encodage:

            objProcess.StartInfo.Arguments = v1
            Call start()

            If cancelled = True Then

                g = 0
                fencode.Text = 0

                ' The file removed depends on the same compression test used to name the output.
                If Form2.compression = 1 Then
                    My.Computer.FileSystem.DeleteFile(destination & "\Timelapse.mp4")
                Else
                    My.Computer.FileSystem.DeleteFile(destination & "\Timelapse.mov")
                End If

                Exit Sub

            End If

suite:

            ' Resets the displayed counter to the number of photos in the list.
            fencode.Text = ListBox1.Items.Count

            ' Opens dest.Text when a custom destination is used, otherwise the first photo's
            ' original folder.
            If CheckBox2.Checked = True And CheckBox3.Checked = True Then

                Process.Start(dest.Text)

            ElseIf CheckBox2.Checked = True Then

                Dim opento As FileInfo
                opento = My.Computer.FileSystem.GetFileInfo(newName)
                Process.Start(opento.DirectoryName)

            End If

            If Form2.compression = 1 Then
                If Not Form2.pass = vbNullString Then 'encodage 2 pass
                    ' A zero-length output is treated as a failed encode: it is deleted, reported
                    ' and the run is cancelled.
                    If My.Computer.FileSystem.GetFileInfo(destination & "\Timelapse_2pass.mp4").Length = 0 Then
                        ' si la taille du fichier est vide, cela signifie qu'il y a eu une erreur
                        My.Computer.FileSystem.DeleteFile(destination & "\Timelapse_2pass.mp4")
                        MessageBox.Show("Problème d'encodage", newName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        cancelled = True
                        Exit Sub
                    End If
                Else 'encodage standard
                    If My.Computer.FileSystem.GetFileInfo(destination & "\Timelapse.mp4").Length = 0 Then
                        ' si la taille du fichier est vide, cela signifie qu'il y a eu une erreur
                        My.Computer.FileSystem.DeleteFile(destination & "\Timelapse.mp4")
                        MessageBox.Show("Problème d'encodage", newName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        cancelled = True
                        Exit Sub
                    End If
                End If
            Else
                If My.Computer.FileSystem.GetFileInfo(destination & "\Timelapse.mov").Length = 0 Then
                    ' si la taille du fichier est vide, cela signifie qu'il y a eu une erreur
                    My.Computer.FileSystem.DeleteFile(destination & "\Timelapse.mov")
                    MessageBox.Show("Problème d'encodage", newName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    cancelled = True
                    Exit Sub
                End If
            End If


        Catch

            ' Any exception deletes the output chosen by the same compression and pass tests,
            ' reports it and cancels.
            fencode.Text = 0

            If Form2.compression = 1 Then
                If Not Form2.pass = vbNullString Then 'encodage 2 pass
                    My.Computer.FileSystem.DeleteFile(destination & "\Timelapse_2pass.mp4")
                Else 'encodage standard
                    My.Computer.FileSystem.DeleteFile(destination & "\Timelapse.mp4")
                End If
            Else
                My.Computer.FileSystem.DeleteFile(destination & "\Timelapse.mov")
            End If

            MessageBox.Show("Problème d'encodage", newName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            cancelled = True
        End Try

        ' Works out the output path again so the upload receives the file that was just encoded.
        If Form2.compression = 1 Then
            If Not Form2.pass = vbNullString Then 'encodage 2 pass
                farbfeld = destination & "\Timelapse_2pass.mp4"
            Else
                farbfeld = destination & "\Timelapse.mp4"
            End If
        Else
            farbfeld = destination & "\Timelapse.mov"
        End If

        ' Without an FTP target the upload is skipped and control goes straight to the final
        ' reset.
        If Form7.FTP = vbNullString Then GoTo sansftp
        If cancelled = True Then Exit Sub

        uploadfile = farbfeld
        ' destinationpath is the photos' original folder, even when the video was written to
        ' dest.Text.
        destinationpath = dir1
        'Ouverture du formulaire de dialogue d'upload
        upload()

        'attente de la fermeture du formulaire avant de continuer
        Do
            ' Waits here until the upload form clears uploadfile.
            System.Threading.Thread.Sleep(100)
        Loop Until uploadfile = vbNullString

sansftp:

        If cancelled = True Then Exit Sub
        g = 0

    End Sub

    Private Sub Timelapse_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Timelapse.RunWorkerCompleted
        ' The list is cleared before the cancel checks, so it is emptied after a cancelled run
        ' too, once its photos may already have been moved.
        termine()
        ListBox1.Items.Clear()
        If cancelled = True Then Exit Sub
        If cancelftp = True Then Exit Sub

        boxencode.Text = "Timelapse terminé !"
    End Sub


    ''' <summary>
    ''' Follows the same pattern for the H.265 job: termine() first, then the status text only when
    ''' no cancel flag is set.
    ''' </summary>
    Private Sub h265_parametrable_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles h265_parametrable.RunWorkerCompleted

        termine()
        If cancelled = True Then Exit Sub
        If cancelftp = True Then Exit Sub

        boxencode.Text = "Encodage en H.265 terminé !"

    End Sub

End Class
End Namespace

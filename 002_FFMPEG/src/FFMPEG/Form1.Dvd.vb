' Runs the form's DVD job on a background worker. It either burns an existing VIDEO_TS folder
' straight to disc, or encodes each listed video with ffmpeg in two passes to a PAL DVD MPEG,
' authors it with dvdauthor, and then burns it or moves the authored folder to a chosen place.
' Each video gets a hidden work folder beside it, which the code deletes again on cancel, on
' encoding failure, and once the result has been burned or moved. Shared form state drives the
' flow: the cancelled flag is read after each external step, drive and disk are waited on before
' any burn, and fencode's text is used as a counter. Failed files are gathered and reported
' together after the loop, and the completion handler calls termine and shows a done message only
' when no cancel flag is set.
Imports System
Imports System.IO
Imports System.IO.Path
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Threading
Imports shellobjects = Microsoft.WindowsAPICodePack.Shell
Imports System.ComponentModel
Imports System.Collections.Generic

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

#Region "DVD"

    ''' <summary>
    ''' The first loop handles a ready-made DVD folder and leaves the sub after burning the first
    ''' VIDEO_TS.IFO it finds, so nothing else in the list is encoded in that run. Only when no such
    ''' item exists does the second loop encode the list file by file.
    ''' </summary>
    Private Sub dvd_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles dvd.DoWork

        ' Lets this worker thread set control properties such as boxencode.Text and cancel.Enabled
        ' directly instead of throwing the cross-thread InvalidOperationException. The save
        ' dialogs further down are still shown through Invoke.
        Control.CheckForIllegalCrossThreadCalls = False

        Dim badlist As New List(Of String)
        Dim result As DialogResult

        For Each fich As String In ListBox1.Items
            boxencode.ForeColor = Color.DarkGray
            ' The name is compared exactly and case-sensitively, so a lower-case video_ts.ifo
            ' falls through to the second loop and is treated as an ordinary video.
            If Path.GetFileName(fich) = "VIDEO_TS.IFO" Then

                cancel.Enabled = False
                boxencode.Text = "Vérification du disque"
                Do
                    ' Polls every 100 ms with no time limit; the worker stays here until both
                    ' drive and disk hold values set by other code.
                    Threading.Thread.Sleep(100)
                Loop Until drive <> Nothing And disk <> Nothing
                Do
                    ' Repeats closes and checkdisk until check turns False; disk, read afterwards,
                    ' supplies the device for the burn command.
                    closes()
                    checkdisk()
                Loop While check = True
                Dim fichname = Path.GetDirectoryName(fich)
                Dim fichtab As String() = fichname.Split("\")
                ' The disc is named after the folder that holds VIDEO_TS. For
                ' D:\Films\Vacances\VIDEO_TS\VIDEO_TS.IFO the directory splits into D:, Films,
                ' Vacances and VIDEO_TS, and index Length-2 picks Vacances. A VIDEO_TS folder at a
                ' drive root splits into only two parts, so the name becomes D:.
                Dim fich1 As String = fichtab(fichtab.Length - 2)


                ' The burn source is the IFO's own directory, wrapped in quotes so paths with
                ' spaces stay one argument.
                objburn.StartInfo.Arguments = "--burn-video -device:" + disk + " -name:" + (fich1) + " -folder[\]:" + """" + Path.GetDirectoryName(fich) + """"

                burndvd()
                Dim burnagain As String
                Do
                    ' burnagain is a String, so the DialogResult is stored as its number: 6 is Yes
                    ' and 7 is No. Every Yes burns one more copy on a freshly checked disc; the
                    ' loop ends only on No.
                    burnagain = MessageBox.Show("Voulez-vous faire une nouvelle copie ?", "DVD terminé", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If burnagain = 6 Then
                        MessageBox.Show("Insérez un nouveau DVD", "Nouvelle copie", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        boxencode.ForeColor = Color.DarkGray
                        boxencode.Text = "Vérification du disque"
                        Do
                            closes()
                            checkdisk()
                        Loop While check = True
                        objburn.StartInfo.Arguments = "--burn-video -device:" + disk + " -name:" + (fich1) + " -folder[\]:" + """" + Path.GetDirectoryName(fich) + """"
                        burndvd()
                    End If
                Loop Until burnagain = 7
                ' Leaving here skips the badlist report at the end of the sub, but the completed
                ' handler still runs.
                Exit Sub


            End If
        Next

        For Each fich As String In ListBox1.Items


            ' And binds tighter than Or, so this reads as (all four timecodes set) Or croped set.
            ' In that case data runs with only the input file as its argument.
            If Form2.timecode1 <> Nothing And Form2.timecode2 <> Nothing And Form2.timecode3 <> Nothing And Form2.timecode4 <> Nothing Or Form2.croped <> Nothing Then
                Dim pathname = "-i " + """" + fich + """"
                objdata.StartInfo.Arguments = pathname
                data()
            End If
            Dim dirName = Path.GetDirectoryName(fich)
            Dim fileExt = Path.GetFileName(fich)
            Dim fileName = Path.GetFileNameWithoutExtension(fich)
            Dim subDir = New DirectoryInfo(dirName)
            ' The work folder takes a name that no folder there has yet.
            Dim tempname As String = TempFolderName(dirName)
            subDir.CreateSubdirectory(tempname)
            Dim dirTemp As String = dirName & "\" & tempname & "\"
            Dim dossierTemp2 = New DirectoryInfo(dirTemp)
            ' Only the work folder itself is hidden. The two-pass log, the MPEG, dvd.xml and the
            ' authored dvd folder are all written inside it.
            dossierTemp2.Attributes = FileAttributes.Hidden
            ' nouvExt is the same file the encoder writes as dirName2 & ".mpg". For C:\v\clip.avi
            ' it is the work folder plus clip.avi.mpg, so the original extension stays in the
            ' name.
            Dim nouvExt As String = dirTemp & fileExt & ".mpg"
            Dim nouvOut As String = Path.GetFileNameWithoutExtension(fileExt)
            Dim dirName2 = dirName & "\" & tempname & "\" & fileExt
            Dim timecode01 = Form2.timecode1
            Dim timecode02 = Form2.timecode2
            Dim timecode03 = Form2.timecode3
            Dim timecode04 = Form2.timecode4

            If Form3.start1 <> Nothing And Form3.start2 <> Nothing And Form3.start3 <> Nothing And Form3.start4 <> Nothing And Form3.length1 <> Nothing And Form3.length2 <> Nothing And Form3.length3 <> Nothing And Form3.length4 <> Nothing Then
                timecode01 = timecode01 - Form3.start1
                timecode02 = timecode02 - Form3.start2
                timecode03 = timecode03 - Form3.start3
                ' When all eight Form3 values are set, each start is subtracted from its timecode
                ' part. Division binds before subtraction, so only start4 is divided by 40:
                ' timecode04 12 with start4 80 gives 12 - 2 = 10.
                timecode04 = timecode04 - Form3.start4 / 40
            End If

            ' Runs before any argument string is built; the inpoint and outpoint values are
            ' concatenated into both passes right after.
            inoutfunction()

            ' A drawtext y expression: frame height minus two line heights. The text's top
            ' therefore sits two line heights above the bottom edge, leaving one line height of
            ' margin below it.
            Dim Hauteur = "h-(2*lh)"

            ' The question is asked for each file inside the loop, so one batch can mix burned
            ' discs and saved folders.
            Dim Graver = MessageBox.Show("Voulez-vous graver sur DVD ?", "Encodage DVD", MessageBoxButtons.YesNo, MessageBoxIcon.Information)


            If Graver = Windows.Forms.DialogResult.Yes Then
                boxencode.Text = "Vérification du disque"
                Do
                    Threading.Thread.Sleep(100)
                Loop Until drive <> Nothing And disk <> Nothing

                Do
                    closes()
                    checkdisk()
                    ' Cancelling while waiting for a disc removes this file's work folder and ends
                    ' the whole batch, not just this file.
                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If
                Loop While check = True
                Dim args1 As String
                Dim args2 As String
                ' The plain encode is chosen only when all four timecodes are Nothing; any part
                ' that is set selects the burned-in timecode command.
                If Form2.timecode1 = Nothing And Form2.timecode2 = Nothing And Form2.timecode3 = Nothing And Form2.timecode4 = Nothing Then
                    ' Both passes share one passlogfile, so pass 2 reads the statistics pass 1
                    ' wrote. -target pal-dvd sets the PAL DVD format, +ildct with -top 1 encodes
                    ' interlaced top field first, and -y lets pass 2 overwrite the pass-1 output.
                    args1 = " -threads 8" + inpoint + " -i " + """" + fich + """" + Form3.start + outpoint + " -pass 1 -passlogfile " + """" + dirName2 + """" + " -aspect 16:9 -target pal-dvd -flags +ildct -top 1 -y " + """" + dirName2 + ".mpg" + """"
                    args2 = " -threads 8" + inpoint + " -i " + """" + fich + """" + Form3.start + outpoint + " -pass 2 -passlogfile " + """" + dirName2 + """" + " -aspect 16:9 -target pal-dvd -flags +ildct -top 1 -y " + """" + dirName2 + ".mpg" + """"
                Else
                    ' drawtext counts the timecode at r=25, the PAL frame rate, centred by
                    ' x=(w-tw)/2 on a semi-transparent black box. The colons are escaped as \: so
                    ' the filter parser does not read them as option separators.
                    args1 = " -threads 8" + inpoint + " -i " + """" + fich + """" + Form3.start + outpoint + " -pass 1 -passlogfile " + """" + dirName2 + """" + " -aspect 16:9 -target pal-dvd -flags +ildct -top 1 -vf " + """" + "drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" + timecode01 + "\:" + timecode02 + "\:" + timecode03 + "\:" + timecode04 + "': r=25: x=(w-tw)/2: y=" + Hauteur + ": fontcolor=white: fontsize=" & tc & ": box=1: boxcolor=0x00000099" + """" + " -y " + """" + dirName2 + ".mpg" + """"
                    args2 = " -threads 8" + inpoint + " -i " + """" + fich + """" + Form3.start + outpoint + " -pass 2 -passlogfile " + """" + dirName2 + """" + " -aspect 16:9 -target pal-dvd -flags +ildct -top 1 -vf " + """" + "drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" + timecode01 + "\:" + timecode02 + "\:" + timecode03 + "\:" + timecode04 + "': r=25: x=(w-tw)/2: y=" + Hauteur + ": fontcolor=white: fontsize=" & tc & ": box=1: boxcolor=0x00000099" + """" + " -y " + """" + dirName2 + ".mpg" + """"
                End If
                Try
                    boxencode.Text = "Fichier en cours : " + fileExt
                    objProcess.StartInfo.Arguments = args1
                    start()
                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If
                    objProcess.StartInfo.Arguments = args2
                    start()

                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If
                Catch
                    ' Any exception while encoding empties the work folder, lists the file as
                    ' failed and takes one off the number shown in fencode.
                    My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    badlist.Add(fich)
                    fencode.Text -= 1
                End Try

                ' After the Catch above has deleted the temp folder this test also fires; the file
                ' is listed only once and the batch goes on with the next file.
                If Not System.IO.File.Exists(dirName2 & ".mpg") Then
                    If System.IO.Directory.Exists(dirTemp) Then My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    If Not badlist.Contains(fich) Then badlist.Add(fich)
                    Continue For
                End If

                tempsrestant.Visible = False

                boxencode.Text = "Préparation des fichiers pour la gravure..."


                ' The template is read from a path relative to the current working directory.
                ' Every occurrence of the text path is replaced by the MPEG's full path, so that
                ' word may appear in the template only where the file name belongs.
                Dim writer As StreamWriter = New StreamWriter(dirTemp & "dvd.xml")
                Using reader As StreamReader = New StreamReader("dvdauthor/dvd.xml")
                    Dim line = reader.ReadToEnd()
                    writer.WriteLine(line.Replace("path", nouvExt))
                    reader.Close()
                    writer.Close()
                End Using

                ' dvdauthor writes the DVD structure into the work folder's dvd subfolder; the
                ' burn below takes its VIDEO_TS folder.
                objdvd.StartInfo.Arguments = "-o " + """" + dirTemp + "dvd/" + """" + " -x " + """" + dirTemp & "dvd.xml" + """"
                ProgressBar2.Show()
                dvdauthor()
                ProgressBar2.Hide()

                If cancelled = True Then
                    My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Exit Sub
                End If
                cancel.Enabled = False
                ' The disc is named after the source file without its extension, for example clip
                ' for clip.avi.
                objburn.StartInfo.Arguments = "--burn-video -device:" + disk + " -name:" + (fileName) + " -folder[\]:" + """" + dirTemp + "dvd\VIDEO_TS" + """"
                burndvd()
                Dim burnagain As String
                Do
                    burnagain = MessageBox.Show("Voulez-vous faire une nouvelle copie ?", "DVD terminé", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If burnagain = 6 Then
                        MessageBox.Show("Insérez un nouveau DVD", "Nouvelle copie", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        boxencode.ForeColor = Color.DarkGray
                        boxencode.Text = "Vérification du disque"
                        Do
                            closes()
                            checkdisk()
                        Loop While check = True
                        objburn.StartInfo.Arguments = "--burn-video -device:" + disk + " -name:" + (fileName) + " -folder[\]:" + """" + dirTemp + "dvd\VIDEO_TS" + """"
                        burndvd()
                    End If
                Loop Until burnagain = 7

                ' After burning, the authored dvd folder can be kept. Answering No, or closing the
                ' save dialog, deletes the whole work folder.
                result = MessageBox.Show("Voulez-vous conserver le Fichier ?", "Gravure terminée", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If result = Windows.Forms.DialogResult.Yes Then

                    'conserver fichier
                    Dim sfd As SaveFileDialog = New SaveFileDialog()
                    sfd.RestoreDirectory = True
                    sfd.ShowHelp = True
                    sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                    sfd.Title = "Sauvegarde fichier"
                    sfd.Filter = "Tous les fichiers|*.*"

                    ' A BackgroundWorker runs on an MTA thread-pool thread, while common dialogs
                    ' need the STA UI thread. ShowDialog is therefore marshalled through Invoke
                    ' and its result cast back.
                    If CType(Me.Invoke(New Func(Of DialogResult)(Function() sfd.ShowDialog(Me))), DialogResult) = DialogResult.OK Then

                        Dim destination As String = sfd.FileName
                        ' The name picked in the save dialog becomes a folder: the dvd folder is
                        ' moved there, overwriting files of the same name.
                        My.Computer.FileSystem.MoveDirectory(dirTemp & "dvd", destination, True)
                        My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)

                    Else : My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If
                ElseIf result = Windows.Forms.DialogResult.No Then
                    My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
            ElseIf Graver = Windows.Forms.DialogResult.No Then
                ' Without burning, the destination is asked for before encoding, so refusing the
                ' dialog wastes no encoding time. Cancelling it sets cancelled and ends the whole
                ' batch.
                Dim sfd As SaveFileDialog = New SaveFileDialog()
                sfd.RestoreDirectory = True
                sfd.ShowHelp = True
                sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                sfd.Title = "Sauvegarde fichier"
                sfd.Filter = "Tous les fichiers|*.*"
                Dim destination As String
                If CType(Me.Invoke(New Func(Of DialogResult)(Function() sfd.ShowDialog(Me))), DialogResult) = DialogResult.OK Then

                    destination = sfd.FileName

                Else : My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    cancelled = True
                    Exit Sub
                End If
                Dim args1 As String
                Dim args2 As String
                If Form2.timecode1 = Nothing And Form2.timecode2 = Nothing And Form2.timecode3 = Nothing And Form2.timecode4 = Nothing Then
                    args1 = " -threads 8" + inpoint + " -i " + """" + fich + """" + Form3.start + outpoint + " -pass 1 -passlogfile " + """" + dirName2 + """" + " -aspect 16:9 -target pal-dvd -flags +ildct -top 1 -y " + """" + dirName2 + ".mpg" + """"
                    args2 = " -threads 8" + inpoint + " -i " + """" + fich + """" + Form3.start + outpoint + " -pass 2 -passlogfile " + """" + dirName2 + """" + " -aspect 16:9 -target pal-dvd -flags +ildct -top 1 -y " + """" + dirName2 + ".mpg" + """"
                Else
                    args1 = " -threads 8" + inpoint + " -i " + """" + fich + """" + Form3.start + outpoint + " -pass 1 -passlogfile " + """" + dirName2 + """" + " -aspect 16:9 -target pal-dvd -flags +ildct -top 1 -vf " + """" + "drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" + timecode01 + "\:" + timecode02 + "\:" + timecode03 + "\:" + timecode04 + "': r=25: x=(w-tw)/2: y=" + Hauteur + ": fontcolor=white: fontsize=" & tc & ": box=1: boxcolor=0x00000099" + """" + " -y " + """" + dirName2 + ".mpg" + """"
                    args2 = " -threads 8" + inpoint + " -i " + """" + fich + """" + Form3.start + outpoint + " -pass 2 -passlogfile " + """" + dirName2 + """" + " -aspect 16:9 -target pal-dvd -flags +ildct -top 1 -vf " + """" + "drawtext=fontfile=/Windows/Fonts/arial.ttf: timecode='" + timecode01 + "\:" + timecode02 + "\:" + timecode03 + "\:" + timecode04 + "': r=25: x=(w-tw)/2: y=" + Hauteur + ": fontcolor=white: fontsize=" & tc & ": box=1: boxcolor=0x00000099" + """" + " -y " + """" + dirName2 + ".mpg" + """"
                End If
                Try
                    boxencode.Text = "Fichier en cours : " + fileExt
                    objProcess.StartInfo.Arguments = args1
                    start()
                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If
                    objProcess.StartInfo.Arguments = args2
                    start()

                    If cancelled = True Then
                        My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        Exit Sub
                    End If
                Catch
                    My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    badlist.Add(fich)
                    fencode.Text -= 1
                End Try

                If Not System.IO.File.Exists(dirName2 & ".mpg") Then
                    If System.IO.Directory.Exists(dirTemp) Then My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    If Not badlist.Contains(fich) Then badlist.Add(fich)
                    Continue For
                End If

                boxencode.Text = "Création des fichiers au format DVD"


                Dim writer As StreamWriter = New StreamWriter(dirTemp & "dvd.xml")
                Using reader As StreamReader = New StreamReader("dvdauthor/dvd.xml")
                    Dim line = reader.ReadToEnd()
                    writer.WriteLine(line.Replace("path", nouvExt))
                    reader.Close()
                    writer.Close()
                End Using

                objdvd.StartInfo.Arguments = "-o " + """" + dirTemp + "dvd/" + """" + " -x " + """" + dirTemp & "dvd.xml" + """"
                ProgressBar2.Show()
                dvdauthor()
                ProgressBar2.Hide()
                ' The counter goes up only here, after dvdauthor has finished on the no-burn path.
                fencode.Text += 1
                If cancelled = True Then
                    My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Exit Sub
                End If
                My.Computer.FileSystem.MoveDirectory(dirTemp & "dvd", destination, True)
                My.Computer.FileSystem.DeleteDirectory(dirTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)

            End If
        Next

        ' Failures from both branches are shown once, one path per line, after the loop; the empty
        ' branch shows nothing when every file succeeded.
        If badlist.Count = 0 Then
        Else
            MessageBox.Show("Le ou les fichiers suivants n'ont pas pu être traités :" & vbCrLf + vbCrLf + String.Join(Environment.NewLine, badlist.ToArray), "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If



    End Sub
    ''' <summary>
    ''' Raised after DoWork returns by any path, including its early Exit Sub paths. The done text
    ''' is shown only when none of the three cancel flags is set.
    ''' </summary>
    Private Sub dvd_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles dvd.RunWorkerCompleted
        termine()
        If cancelled = False And cancelftp = False And burncancel = False Then
            boxencode.Text = "Création DVD terminé !"
        End If
    End Sub

#End Region

End Class
End Namespace

' Runs external command-line tools and reflects their progress in the form. dload starts objweb
' and reads its output line by line until it exits, turning lines that contain "ETA" into a
' progress value, window title and remaining-time text. analyse runs r128gain.exe through objlufs,
' reads its whole output, and pulls out the loudness and true peak text, deriving volume when the
' Normalisation worker is busy. termine restores the controls afterwards, choosing the status text
' from the cancelftp, cancelled and burncancel flags in that order, while the click handlers
' switch between the raw output view and the progress bars.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports Microsoft.Win32
Imports System.Security.Cryptography

Namespace Shutter
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Declare Function s Lib "winmm.dll" Alias "mciSendStringA" (ByVal ab As String, ByVal ass As String, ByVal sz As Integer, ByVal aas As Integer) As Integer

    Function dload()

        'décompte du temps restant et indications de téléchargement
        objweb.Start()
        cancel.Enabled = True
        ProgressBar1.Value = 0
        boxencode.Text = "En cours de téléchargement"
        ' When cancelled is already set, the read loop is skipped, but the process has still been
        ' started and is still waited for below.
        If cancelled = True Then
        Else

            Dim line As String
            Dim aa As String
            Dim res As String
            Dim progress1 As Integer
            Do

                Dim output As StreamReader
                output = objweb.StandardOutput()
                ' ReadLine blocks until a line arrives and returns Nothing at end of stream; in
                ' Visual Basic the comparison with Nothing is also true for an empty string, so
                ' blank lines are skipped.
                res = output.ReadLine
                ffmpeg.Text = res
                If Not res = Nothing Then
                    line = res


                    If line.Contains("ETA") = True Then
                        aa = line
                        Dim linea As String = aa
                        ' For a line such as "[download]  45.3% ... ETA 02:15", the text before
                        ' "%" becomes "  45,3" after the replacements, and CInt rounds it to 45 on
                        ' a culture that uses a comma as decimal separator.
                        Dim Words2 As String() = linea.Split(New Char() {"%"c})
                        Dim progress As String = Words2(0).Replace("[download]", "")
                        progress = progress.Replace(".", ",")
                        progress1 = CInt(progress)
                        ProgressBar1.Value = progress1
                        Me.Text = progress1 & "% - " & nom
                        Dim lineb As String = aa
                        ' The progress line has no capital E before "ETA", so element 1 starts "TA
                        ' 02:15"; splitting on ":" gives "TA 02" and "15".
                        Dim wordsb As String() = lineb.Split(New Char() {"E"c})
                        Dim tempsp As String = wordsb(1)
                        Dim word As String() = tempsp.Split(New Char() {":"c})
                        tempsrestant.Visible = True
                        Dim tempso As String
                        ' Zero minutes are dropped, leaving only the seconds, so "TA 00", "45"
                        ' shows "Temps restant : 45s".
                        If word(0).Contains("00") Then
                            tempso = Nothing
                        Else
                            tempso = word(0).Replace("TA", "") & "min "
                        End If
                        ' The remaining-time label is only updated when the ETA text held a colon.
                        If word.Length > 1 Then
                            tempsrestant.Text = "Temps restant : " & tempso & word(1) & "s"
                        End If
                    End If
                End If
            Loop While Not objweb.HasExited

        End If
        ' Waiting here means the exit code and all output are settled before the cancel button is
        ' disabled and the caller continues.
        objweb.WaitForExit()
        cancel.Enabled = False

        Return 0
    End Function

    ''' <summary>
    ''' Clears both result strings first, so they stay Nothing unless the output contains "ALBUM".
    ''' </summary>
    Function analyse()
        analysedbfs = Nothing
        analyselufs = Nothing
        objlufs.StartInfo.FileName = "r128\r128gain.exe"
        objlufs.StartInfo.UseShellExecute = False
        objlufs.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objlufs.StartInfo.RedirectStandardOutput = True
        objlufs.StartInfo.CreateNoWindow = True
        objlufs.Start()
        cancel.Enabled = True

        ' The whole output is read before WaitForExit, so the tool cannot stall on a full output
        ' pipe while this method waits for it.
        Dim sOutput As String = objlufs.StandardOutput.ReadToEnd

        If sOutput.Contains("ALBUM") = True Then
            Dim resul As String = sOutput.Substring(sOutput.IndexOf("ALBUM") - 1)
            resul = resul.Replace("done.", "")
            ' Fields are taken by position: the first comma-separated part after the first colon
            ' is the loudness, and the text after the third colon, cut at ")", is the true peak.
            Dim tempsp As String() = resul.Split(New Char() {":"c})
            Dim temsp As String() = tempsp(1).Split(New Char() {","c})
            Dim word As String() = tempsp(3).Split(New Char() {")"c})
            ProgressBar2.Hide()
            If Normalisation.IsBusy = True Then
                Dim dvbfs As String() = ComboBox2.Text.Split(New Char() {" "c})
                ' The target is the first word of ComboBox2, and the difference is computed
                ' through late-bound conversion. For example, a target of "-23" and a measured
                ' "-20.5 LUFS" give -23 - (-20,5) = -2,5, which is stored in volume.
                Dim differd As String = dvbfs(0) - temsp(0).Replace("LUFS", "").Replace(" ", "").Replace(".", ",")
                volume = differd
            End If
            analyselufs = "Loudness : " & temsp(0)
            analysedbfs = "True Peak : " & word(0)
        End If

        objlufs.WaitForExit()
        ' The label text is converted to a number and incremented, so it works as a count of
        ' finished analyses.
        fencode.Text += 1
        cancel.Enabled = False

        Return 0
    End Function
    ''' <summary>
    ''' Called at the end of an operation; the first matching flag wins, so a cancelled FTP send
    ''' also sets cancelled.
    ''' </summary>
    Function termine()
        'activation des controles lors de la fin d'opération
        ListBox1.Enabled = True
        savecode = False
        SendMail = Nothing
        Form2.Enabled = True
        If cancelftp = True Then
            cancelled = True
            Me.Text = nom
            tempsrestant.Visible = False
            parcourir.Enabled = True
            demarrer.Enabled = True
            vider.Enabled = True
            ComboBox1.Enabled = True
            dest.Enabled = True
            ProgressBar1.Value = 0
            boxencode.ForeColor = Color.Firebrick
            boxencode.Text = "Envoi annulé"
        ElseIf cancelled = True Or burncancel = True Then
            Me.Text = nom
            tempsrestant.Visible = False
            parcourir.Enabled = True
            demarrer.Enabled = True
            vider.Enabled = True
            ComboBox1.Enabled = True
            dest.Enabled = True
            ProgressBar1.Value = 0
            boxencode.ForeColor = Color.Firebrick
            ' A burn cancellation keeps whatever status text is already shown and only changes its
            ' colour.
            If burncancel = False Then
                boxencode.Text = "Opération annulée"
            End If
        ElseIf cancelled = False Then
            Me.Text = "100% - " & nom
            ProgressBar1.Value = 100
            boxencode.ForeColor = Color.Firebrick
            tempsrestant.Visible = False
            parcourir.Enabled = True
            demarrer.Enabled = True
            vider.Enabled = True
            ComboBox1.Enabled = True
            dest.Enabled = True
            My.Computer.Audio.Play(My.Resources.newalert, AudioPlayMode.Background)
        End If
        cancel.Enabled = False
        entrelace = Nothing
        tff = Nothing
        ' The destination is reset to the source folder unless CheckBox3 is checked or the mode
        ' keeps its own destination.
        If CheckBox3.Checked = False And ComboBox1.Text <> "Web vidéo" And ComboBox1.Text <> "CD RIP" Then dest.Text = "Identique à la source"
        If ComboBox1.Text.Contains("H.264") Then
            ComboBox2.Enabled = True
        Else
            ComboBox2.Enabled = False
        End If
        If ComboBox1.Text = "Loudness & True Peak" Or ComboBox1.Text = "DVD" Or ComboBox1.Text = "DVD RIP" Or ComboBox1.Text = "Détection de scènes" Or ComboBox1.Text = "Bout à Bout" Then
            CheckBox2.Enabled = False
            CheckBox3.Enabled = False
        Else
            CheckBox2.Enabled = True
            CheckBox3.Enabled = True
        End If


        Return 0
    End Function
    ''' <summary>
    ''' Toggles between the raw tool output and the progress bars; when returning to the bars, any
    ''' running secondary task switches the display to ProgressBar2.
    ''' </summary>
    Private Sub ffmpegshow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ffmpegshow.Click
        'barre de progression
        If ffmpegshow.Checked = False Then
            ffmpeg.Visible = True
            ffmpegshow.Checked = True
            ProgressBar1.Visible = False
            ProgressBar2.Visible = False
        ElseIf ffmpegshow.Checked = True Then
            ffmpeg.Visible = False
            ffmpegshow.Checked = False
            ProgressBar1.Visible = True
            ' Each check has its own Try, because querying a worker or a process that was never
            ' started may throw, and that should not stop the remaining checks.
            Try
                If BaB.IsBusy Then
                    ProgressBar2.Visible = True
                    ProgressBar1.Visible = False
                End If
            Catch
            End Try
            Try
                If objlufs.HasExited = False Then
                    ProgressBar2.Visible = True
                    ProgressBar1.Visible = False
                End If
            Catch
            End Try
            Try
                If objdvd.HasExited = False Then
                    ProgressBar2.Visible = True
                    ProgressBar1.Visible = False
                End If
            Catch
            End Try
            Try
                If ProxyConvert.IsBusy Then
                    ProgressBar2.Visible = True
                    ProgressBar1.Visible = False
                End If
            Catch
            End Try
        End If

    End Sub
    Private Sub GetFFMPEG_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GetFFMPEG.Click
        If GetFFMPEG.Checked = False Then
            GetFFMPEG.Checked = True
        Else
            GetFFMPEG.Checked = False
        End If
    End Sub
End Class
End Namespace

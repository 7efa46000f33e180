' Runs external command-line tools as child processes (a CD ripper, cdbxpcmd for device listing
' and burning, dvdauthor, youtube-dl and r128gain) and turns their redirected output, read line by
' line, into progress bar values, window titles and status text. The process objects keep the
' StartInfo set here or elsewhere, so a later Start reuses earlier settings, as dload and
' dloadtitlecomplete do with the youtube-dl setup made in dloadtitle. State is shared through
' fields: checkdevice sets drive before checkdisk tests it, dloadtitle sets webnameext before
' dloadtitlecomplete builds webname, and the cancelled, burncancel and cancelftp flags decide
' which branch termine uses to restore the form.
Imports System.Net.Sockets
Imports System.IO
Imports System.Net.Mail
Imports DevComponents.DotNetBar
Imports Microsoft.WindowsAPICodePack

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Starts objripcd with the StartInfo it already holds and parses its stderr, where the text
    ''' before the first "%" is the percentage. Each time a line reaches 100 the track counter
    ''' advances and the status names the next WAV file, zero-padded below 10 (cpt 3 gives
    ''' "Titre_03.wav", cpt 12 gives "Titre_12.wav"). Reading stops at end of stream, on a line
    ''' containing "successfully", or once cancelled is set.
    ''' </summary>
    Public Function ripaudio()
        objripcd.Start()
        cancel.Enabled = True
        Dim line As String
        Dim cpt As Integer = 1
        Do
            Dim reo As System.IO.StreamReader = objripcd.StandardError
            line = reo.ReadLine()
            ' Leaving here at end of stream matters, because the Loop Until test calls
            ' line.Contains and would fail on Nothing.
            If line Is Nothing Then Exit Do
            ffmpeg.Text = line
            If line.Contains("%") Then
                Dim str As String = line
                Dim pourcentage As String() = str.Split("%"c)
                Dim res As String = Int(CDbl(pourcentage(0)) / CDbl(tracks))

                ' The text before "%" must convert to a number from 0 to 100, because the VB
                ' conversion feeds it straight into the progress bar.
                ProgressBar1.Value = pourcentage(0)
                If CDbl(pourcentage(0)) = 100 Then
                    Dim result As String
                    cpt = cpt + 1
                    If cpt < 10 Then
                        result = "0" & cpt
                    Else
                        result = cpt
                    End If
                    boxencode.Text = "En cours : " & drive & "Titre_" & result & ".wav"
                End If
                Me.Text = ProgressBar1.Value & "% - " & nom
            End If
        Loop Until line.Contains("successfully") Or cancelled = True

        objripcd.WaitForExit()
        cancel.Enabled = False
        Return 0
    End Function

    ''' <summary>
    ''' Runs on a BackgroundWorker and turns off cross-thread checks so it can write to form
    ''' controls directly. It runs cdbxpcmd -listdevice and takes the first output line mentioning
    ''' DVD. For a line like "1: Writer DVD-RW (E:\)", disk becomes "1" (the text before the first
    ''' colon) and drive becomes "E:\" (the text after the first "(" with ")" removed).
    ''' </summary>
    Private Sub checkdevice_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles checkdevice.DoWork
        Control.CheckForIllegalCrossThreadCalls = False
        disk = Nothing
        drive = Nothing
        objburn.StartInfo.Arguments = "-listdevice"
        objburn.StartInfo.FileName = "cdburner\cdbxpcmd.exe"
        objburn.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objburn.StartInfo.CreateNoWindow = True
        objburn.StartInfo.UseShellExecute = False
        objburn.StartInfo.RedirectStandardOutput = True
        objburn.Start()

        Do
            Dim lorem As System.IO.StreamReader = objburn.StandardOutput
            Dim latin As String
            latin = lorem.ReadLine()
            ffmpeg.Text = latin
            ' If output ends without a DVD line, the sub returns with disk and drive still Nothing
            ' and does not wait for the tool.
            If latin = Nothing Then
                Exit Sub
            End If
            If latin.Contains("DVD") Or latin.Contains("dvd") Then
                Dim str As String = latin
                Dim strs As String() = str.Split(":"c)
                disk = strs(0)
                Dim st As String() = latin.Split("("c)
                drive = st(1).Replace(")", "")
            End If
        Loop Until disk <> Nothing And drive <> Nothing

        If disk <> Nothing And drive <> Nothing Then
            ' Once a drive is found, the tool is killed instead of being read to the end, so later
            ' devices are ignored.
            objburn.Kill()
        End If
        objburn.WaitForExit()

    End Sub

    ''' <summary>
    ''' Treats a readable drive root as meaning a disc is present, and stores the result in check.
    ''' In DVD burn mode a readable disc leads to open() and a request for a blank disc. In DVD RIP
    ''' mode an unreadable drive leads to open() and a request for a disc.
    ''' </summary>
    Public Function checkdisk()
        If Directory.Exists(drive) Then
            check = True
            If ComboBox1.Text = "DVD" Then
                open()
                MessageBox.Show("Veuillez insérer un DVD vierge", "Lecteur DVD", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            check = False
            If ComboBox1.Text = "DVD RIP" Then
                open()
                MessageBox.Show("Veuillez insérer un DVD", "Lecteur DVD", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Runs dvdauthor and reads its stderr until the process exits. A progress line ending like ",
    ''' 37%)" is split on commas, and its second part with ")" and "%" removed gives 37.
    ''' </summary>
    Public Function dvdauthor()


        objdvd.StartInfo.FileName = "dvdauthor\dvdauthor.exe"
        objdvd.StartInfo.UseShellExecute = False
        objdvd.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objdvd.StartInfo.CreateNoWindow = True
        objdvd.StartInfo.RedirectStandardError = True
        ProgressBar1.Value = 0
        Me.Text = nom
        objdvd.Start()
        cancel.Enabled = True

        Dim line As String
        Do
            Dim reo As System.IO.StreamReader = objdvd.StandardError
            line = reo.ReadLine()
            ffmpeg.Text = line

            ' Lines that don't fit the comma format, and the Nothing read at end of stream, raise
            ' exceptions here that are swallowed, so those lines leave the progress unchanged.
            Try
                If line.Contains("%") Then
                    Dim str As String = line
                    Dim init As String() = str.Split(","c)
                    Dim result As String = init(1).Replace(")", "").Replace("%", "")
                    ProgressBar1.Value = CInt(result)
                    Me.Text = result & "% - " & nom
                End If


            Catch ex As Exception

            End Try
        Loop Until objdvd.HasExited


        objdvd.WaitForExit()
        cancel.Enabled = False
        Return 0
    End Function

    ''' <summary>
    ''' Burns with cdbxpcmd, using arguments set elsewhere, and follows its stdout for "error" and
    ''' "NN%" lines. An error does not stop the loop: it only sets burncancel, and the process is
    ''' still awaited. At the end the success count in fencode goes up only when no error was seen,
    ''' and open() is called in both cases.
    ''' </summary>
    Public Function burndvd()
        burncancel = False
        objburn.StartInfo.FileName = "cdburner\cdbxpcmd.exe"
        objburn.StartInfo.UseShellExecute = False
        objburn.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objburn.StartInfo.CreateNoWindow = True
        objburn.StartInfo.RedirectStandardOutput = True
        objburn.Start()
        ProgressBar1.Value = 0
        Me.Text = "0% - " & nom
        boxencode.Text = "GRAVURE EN COURS"

        Dim line As String
        Do
            Dim reo As System.IO.StreamReader = objburn.StandardOutput
            line = reo.ReadLine()
            ffmpeg.Text = line

            If line Is Nothing Then
                Exit Do
            End If

            ' The match is case-sensitive, so only lowercase "error" marks the burn as failed.
            If line.Contains("error") Then
                MessageBox.Show("La gravure a échouée", "Erreur de gravure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                burncancel = True
            ElseIf line.Contains("%") Then
                Dim str As String = line
                Dim pourcentage As String() = str.Split("%"c)
                ProgressBar1.Value = pourcentage(0)
                Me.Text = pourcentage(0) & "% - " & nom
                If CDbl(pourcentage(0)) = 100 Then
                    boxencode.Text = "Finalisation du disque..."
                End If

            End If
        Loop Until objburn.HasExited

        objburn.WaitForExit()
        If burncancel Then
            boxencode.Text = "Gravure échouée"
        Else
            boxencode.Text = "Gravure terminée"
            fencode.Text += 1
        End If
        open()


        Return 0
    End Function

    ''' <summary>
    ''' Runs youtube-dl in two phases. First it drains stderr until exit, watching for three known
    ''' failures. Then it reads stdout for a title line whose extension becomes webnameext.
    ''' </summary>
    Public Function dloadtitle()
        objweb.StartInfo.FileName = "youtubedl\youtube-dl.exe"
        objweb.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objweb.StartInfo.RedirectStandardOutput = True
        objweb.StartInfo.RedirectStandardError = True
        objweb.StartInfo.UseShellExecute = False
        objweb.StartInfo.CreateNoWindow = True
        objweb.Start()
        ProgressBar1.Value = 0
        boxencode.Text = "Récupération du titre de la vidéo"
        Dim line As String

        Do
            Dim reo As System.IO.StreamReader = objweb.StandardError
            line = reo.ReadLine()
            If line <> Nothing Then

                If line.Contains("requested format not available") Then
                    MessageBox.Show("La qualité choisie n'est pas disponible", "Erreur de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    cancelled = True
                    Exit Do
                End If

                If line.Contains("Not Found") Or line.Contains("Invalid URL") Then
                    MessageBox.Show("URL invalide", "Erreur de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    cancelled = True
                    Exit Do
                End If

                If line.Contains("bad username or password") Then
                    ' MessageBox.Show returns a DialogResult, which VB converts to its numeric
                    ' text. DialogResult.No is 7, so answering No cancels and answering Yes goes
                    ' on.
                    Dim reponse As String = MessageBox.Show("Voulez-vous continuer ?", "Compte non valide", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    If CDbl(reponse) = 7 Then
                        cancelled = True
                        Exit Do
                    End If

                End If

            End If

        Loop Until objweb.HasExited

        If cancelled = False Then
            Do
                Dim reo As System.IO.StreamReader = objweb.StandardOutput
                Dim titre As String
                titre = reo.ReadLine()
                ffmpeg.Text = titre
                If cancelled Or titre Is Nothing Then
                    Exit Do
                Else
                    ' In VB, comparing a String with Nothing treats Nothing as "", so empty lines
                    ' and names without an extension leave webnameext empty and the loop keeps
                    ' reading.
                    If titre <> Nothing Then
                        webnameext = Path.GetExtension(titre)
                    End If

                End If
            Loop Until webnameext <> Nothing
        End If

        objweb.WaitForExit()
        Return 0
    End Function

    ''' <summary>
    ''' Starts youtube-dl again with its current StartInfo and joins the first non-empty stdout line
    ''' with the extension saved by dloadtitle. For example, "clip" plus ".mp4" gives "clip.mp4", so
    ''' this must run after dloadtitle.
    ''' </summary>
    Public Function dloadtitlecomplete()

        objweb.Start()
        If cancelled = False Then
            Do
                Dim reo As System.IO.StreamReader = objweb.StandardOutput
                Dim titre As String
                titre = reo.ReadLine()
                If titre Is Nothing Then Exit Do
                If titre <> Nothing Then
                    webname = titre & webnameext
                End If

            Loop Until webname <> Nothing
        End If

        objweb.WaitForExit()

        Return 0
    End Function

    ''' <summary>
    ''' Runs the download itself and follows stdout until youtube-dl exits, updating the progress
    ''' bar, the title and the remaining time shown from the ETA field.
    ''' </summary>
    Public Function dload()
        objweb.Start()
        cancel.Enabled = True
        ProgressBar1.Value = 0
        boxencode.Text = "En cours de téléchargement"

        If cancelled = False Then
            Do
                Dim reo As System.IO.StreamReader = objweb.StandardOutput
                Dim titre As String
                Dim pourcentage As Integer
                titre = reo.ReadLine()
                ffmpeg.Text = titre
                If titre <> Nothing Then

                    ' A line such as "[download]  45.3% of ... ETA 01:23" gives 45.3, read with the
                    ' decimal point whatever the current culture, and 45 in the Integer.
                    If titre.Contains("ETA") Then
                        Dim str As String = titre
                        Dim init As String() = str.Split("%"c)
                        pourcentage = Double.Parse(init(0).Replace("[download]", ""), Globalization.CultureInfo.InvariantCulture)
                        ProgressBar1.Value = pourcentage
                        Me.Text = pourcentage & "% - " & nom
                        'Temps restant'
                        Dim init2 As String() = titre.Split("E"c)
                        Dim tempsrest As String() = init2(1).Split(":"c)
                        tempsrestant.Visible = True
                        ' "ETA Unknown" has no seconds to show.
                        If tempsrest.Length > 1 Then
                            ' When the minutes field contains "00", only the seconds are shown, as
                            ' "Temps restant : 23s".
                            If tempsrest(0).Contains("00") Then
                                tempsrestant.Text = "Temps restant : " & Nothing & tempsrest(1) & "s"
                            Else
                                tempsrestant.Text = "Temps restant : " & tempsrest(0).Replace("TA", "") & "min " & tempsrest(1) & "s"
                            End If
                        End If
                    End If
                End If
            Loop Until objweb.HasExited
        End If

        objweb.WaitForExit()
        cancel.Enabled = False
        Return 0
    End Function

    ''' <summary>
    ''' Reads all of r128gain's stdout in one call, so this blocks until the tool closes its output.
    ''' The album summary starting just before "ALBUM" is then cut on colons: the second part up to
    ''' its first comma is the loudness, and the fourth part up to ")" is the true peak.
    ''' </summary>
    Public Function analyse()

        analysedbfs = Nothing
        analyselufs = Nothing

        objlufs.StartInfo.FileName = "r128\r128gain.exe"
        objlufs.StartInfo.UseShellExecute = False
        objlufs.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objlufs.StartInfo.RedirectStandardOutput = True
        objlufs.StartInfo.CreateNoWindow = True
        objlufs.Start()
        cancel.Enabled = True
        Dim reo As String
        reo = objlufs.StandardOutput.ReadToEnd

        If reo.Contains("ALBUM") Then
            Dim line As String = reo.Substring(reo.IndexOf("ALBUM") - 1).Replace("done.", "")
            Dim truc As String() = line.Split(":"c)
            Dim truc1 As String() = truc(1).Split(","c)
            Dim truc2 As String() = truc(3).Split(")"c)
            Me.ProgressBar2.Hide()
            If Normalisation.IsBusy Then
                Dim truc3 As String() = ComboBox2.Text.Split(" "c)
                ' During normalisation the gain is the target (the first word of ComboBox2) minus
                ' the measured loudness. With "-23 LUFS" and -20.5 measured, volume is -23 -
                ' (-20.5) = -2.5.
                volume = CDbl(truc3(0)) - Double.Parse(truc1(0).Replace("LUFS", "").Replace(" ", ""), Globalization.CultureInfo.InvariantCulture)
            End If
            analyselufs = "Loudness : " & truc1(0)
            analysedbfs = "True Peak : " & truc2(0)
        End If

        objlufs.WaitForExit()
        ' The processed-file counter goes up even when no ALBUM summary was found.
        fencode.Text += 1
        cancel.Enabled = False
        Return 0
    End Function

    ''' <summary>
    ''' Restores the form after a job in one of three ways: an FTP cancel (which also forces
    ''' cancelled), a cancel or failed burn, or success, which shows 100% and plays an alert. A
    ''' failed burn keeps the status text burndvd wrote. The mode-dependent controls are then
    ''' re-enabled to match ComboBox1.
    ''' </summary>
    Public Function termine()

        ListBox1.Enabled = True
        savecode = False
        If cancelftp Then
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
        ElseIf cancelled = True Or burncancel Then
            Me.Text = nom
            tempsrestant.Visible = False
            parcourir.Enabled = True
            demarrer.Enabled = True
            vider.Enabled = True
            ComboBox1.Enabled = True
            dest.Enabled = True
            ProgressBar1.Value = 0
            boxencode.ForeColor = Color.Firebrick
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

        Me.ProgressBar2.Hide()
        ffmpegshow.Enabled = True
        cancel.Enabled = False
        entrelace = Nothing
        tff = Nothing

        ' The destination goes back to "same as source" unless the checkbox is ticked or the mode
        ' is web download or CD rip.
        If CheckBox3.Checked = False And ComboBox1.Text <> "Web vidéo" And ComboBox1.Text <> "CD RIP" Then
            dest.Text = "Identique à la source"
        End If

        If ComboBox1.Text.Contains("H.264") Then
            ComboBox2.Enabled = True
        Else
            ComboBox2.Enabled = False
        End If

        If ComboBox1.Text = "Loudness & True Peak" Or ComboBox1.Text = "DVD" Or ComboBox1.Text = "DVD RIP" Or ComboBox1.Text = "StoryBoard" Or ComboBox1.Text = "Bout à Bout" Then
            CheckBox2.Enabled = False
            CheckBox3.Enabled = False
        Else
            CheckBox2.Enabled = True
            CheckBox3.Enabled = True
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Switches between the raw tool-output label and the progress bars. ProgressBar2 comes back
    ''' only while r128gain or dvdauthor is still running. Process.HasExited throws when a Process
    ''' object was never started, and the empty Catch blocks absorb that.
    ''' </summary>
    Private Sub ffmpegshow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ffmpegshow.Click
        If ffmpegshow.Checked = False Then
            ffmpeg.Visible = True
            ffmpegshow.Checked = True
            ProgressBar1.Visible = False
            ProgressBar2.Visible = False
        ElseIf ffmpegshow.Checked = True Then
            ffmpeg.Visible = False
            ffmpegshow.Checked = False
            ProgressBar1.Visible = True
            Try
                If objlufs.HasExited = False Then
                    ProgressBar2.Visible = True
                End If
            Catch

            End Try
            Try
                If objdvd.HasExited = False Then
                    ProgressBar2.Visible = True
                End If
            Catch

            End Try

        End If
    End Sub

End Class
End Namespace

' Drives several external command-line processes held in form fields (probe, encoder, DVD ripper,
' audio CD reader, DVD authoring, disc burner and downloader). Each runs with a hidden window and
' redirected streams, and its output is read line by line and turned into progress-bar values,
' remaining-time labels, window titles and shared fields. Encoder output from start is passed
' through the progress BackgroundWorker to progress_ProgressChanged, while the other runners parse
' their own output inline. Methods hand results to each other through form fields: checkdevice
' fills disk and drive for open, closes, checkdisk and tracksaudio; tracksaudio fills tracks for
' ripaudio; dloadtitle fills webnameext for dloadtitlecomplete. Runners that do not set Arguments
' themselves depend on the caller having set it before the call.
Imports System.ComponentModel
Imports System.IO

Namespace Shutter
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads objframe's output until width, interlaced_frame and top_field_first are all found or
    ''' 2000 lines have passed. The three fields are cleared first so that values from a previous
    ''' file cannot satisfy the stop test.
    ''' </summary>
    Private Function framedata()
        entrelace = Nothing
        tff = Nothing
        dnxhdwidth = Nothing
        objframe.StartInfo.FileName = "FFMPEG\ffprobe.exe"
        objframe.StartInfo.UseShellExecute = False
        objframe.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objframe.StartInfo.RedirectStandardError = True
        objframe.StartInfo.RedirectStandardOutput = True
        objframe.StartInfo.CreateNoWindow = True
        objframe.Start()
        ' cpte counts lines read, so a stream that lacks the three keys still ends the scan after
        ' 2000 lines.
        Dim cpte As Integer = Nothing
        Do
            Dim sReader As StreamReader = objframe.StandardOutput
            Dim sLine As String = sReader.ReadLine
            ffmpeg.Text = sLine

            ' When the output ends, or a blank line arrives, the function returns at once and
            ' skips WaitForExit and the 2000-line fallback, so the fields keep whatever was found
            ' so far.
            If sLine = Nothing Then : Return 0 : End If

            If sLine.Contains("width") Then
                ' The offset is the key length plus one to skip the separator: for "width=1920"
                ' IndexOf gives 0, +6 lands after "=", and the result is "1920". The same rule
                ' gives 16+1 and 15+1 below.
                Dim string1 = sLine.Substring(sLine.IndexOf("width") + 6)
                dnxhdwidth = string1
            End If

            If sLine.Contains("interlaced_frame") Then
                Dim string1 = sLine.Substring(sLine.IndexOf("interlaced_frame") + 17)
                entrelace = string1
            End If

            If sLine.Contains("top_field_first") Then
                Dim string1 = sLine.Substring(sLine.IndexOf("top_field_first") + 16)
                tff = string1
            End If

            cpte += 1
            ' And binds tighter than Or, so the process is killed after 2000 lines or once all
            ' three values are non-empty. The Loop Until repeats the same test, so reading stops
            ' right after the Kill.
            If cpte > 2000 Or entrelace <> Nothing And tff <> Nothing And dnxhdwidth <> Nothing Then : objframe.Kill() : End If
        Loop Until cpte > 2000 Or entrelace <> Nothing And tff <> Nothing And dnxhdwidth <> Nothing

        objframe.WaitForExit()
        ' When the limit was hit, entrelace is forced to 0, the same value an "interlaced_frame=0"
        ' line would give.
        If cpte > 2000 Then : entrelace = 0 : End If
        Return 0
    End Function

    ''' <summary>
    ''' Runs objProcess with the Arguments already set by the caller and streams each standard error
    ''' line to the ffmpeg label and to the progress worker.
    ''' </summary>
    Public Function start()

        'Définition du Process
        objProcess.StartInfo.FileName = "FFMPEG\ffmpeg.exe"
        objProcess.StartInfo.UseShellExecute = False
        objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objProcess.StartInfo.RedirectStandardError = True
        objProcess.StartInfo.RedirectStandardOutput = True
        objProcess.StartInfo.CreateNoWindow = True
        objProcess.Start() 'démarrage


        'Lecture du Process en direct
        cancel.Enabled = True
        Dim sLine As String
        Dim line As String = Nothing
        ' The scene-detection branch keeps no log, while the other branch also gathers every line
        ' into line for the optional FFMPEG_out.txt dump.
        If ComboBox1.Text = "Détection de scènes" Then
            Do
                Dim sReader As StreamReader = objProcess.StandardError
                sLine = sReader.ReadLine
                ffmpeg.Text = sLine
                ' ReportProgress raises progress_ProgressChanged with the line as UserState; the 0
                ' percent is not used there, because the handler derives its own percentage from
                ' the text.
                progress.ReportProgress(0, sLine)
            Loop Until sLine = Nothing
        Else
            Do
                Dim sReader As StreamReader = objProcess.StandardError
                sLine = sReader.ReadLine
                ' The final Nothing read is appended too, which adds only a trailing CRLF.
                line += sLine & vbCrLf
                ffmpeg.Text = sLine
                progress.ReportProgress(0, sLine)
            Loop Until sLine Is Nothing
        End If
        If GetFFMPEG.Checked Then
            ' The old file is deleted first because OpenTextFileWriter opens in append mode
            ' (True); otherwise each run would add to the previous log.
            If File.Exists(dest.Text + "\FFMPEG_out.txt") Then
                My.Computer.FileSystem.DeleteFile(dest.Text + "\FFMPEG_out.txt")
            End If
            Dim val As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(dest.Text + "\FFMPEG_out.txt", True)
            val.WriteLine(line)
            val.Close()
        End If
        ' Waiting after the stream ends makes sure the process has finished before cancel is
        ' disabled and the counter updated.
        objProcess.WaitForExit()
        cancel.Enabled = False
        ' fencode counts a finished job only for modes not listed here and only when the run was
        ' not cancelled. The += relies on VB converting the numeric text, so "3" becomes 4.
        If Not ComboBox1.Text = "DVD" And Not ComboBox1.Text = "Loudness & True Peak" And Not ComboBox1.Text = "Détection de scènes" And Not ComboBox1.Text = "Normalisation Audio" And Not ComboBox1.Text = "Bout à Bout" And cancelled = False Then
            fencode.Text += 1 'utilisé à l'origine pour compter le nbr de dossiers encodés
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Parses one encoder line sent by start. The whole body sits in a Try whose empty Catch drops
    ''' any line that does not fit the expected shape.
    ''' </summary>
    Private Sub progress_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles progress.ProgressChanged

        Try
            Dim sx As String = e.UserState.ToString()

            ' Trace: for "  Duration: 00:01:30.50, start: 0.000000", skipping ": " gives string1
            ' "00:01:30.50, start: ...", and dteam(0) is "00:01:30.50".
            If sx.Contains("Duration:") Then
                Dim string1 = sx.Substring(sx.IndexOf(":") + 2)
                Dim dteam() As String = string1.Split(",")
                StoryBoardForm.duration = dteam(0)
                ' When Form2.inout is set, the length built from Form3.length1 to length4 replaces
                ' the file duration, both in tcupgrade and in d.
                If Form2.inout <> Nothing Then
                    tcupgrade = Form3.length1 & ":" & Form3.length2 & ":" & Form3.length3 & "." & Form3.length4
                Else
                    tcupgrade = dteam(0)
                End If

                'conversion du string tcupgrade en valeur numérique (en secondes)
                If Form2.inout <> Nothing Then
                    ' d is the total in seconds used as the percentage denominator; for 0, 1, 30
                    ' and 500 it gives 0 + 60 + 30 + 0.5 = 90.5.
                    d = (Form3.length1 * 3600) + (Form3.length2 * 60) +
                       (Form3.length3) + (Form3.length4 / 1000)
                Else
                    ' Remove cuts from the first comma, so "00:01:30.50, start..." parses to 90.5
                    ' seconds.
                    Dim T = TimeSpan.Parse(string1.Remove(string1.IndexOf(",")))
                    d = T.TotalSeconds
                End If
            End If

            'ProgressBar
            If ComboBox1.Text = "Timelapse" Then
                If sx.Contains("frame=") And ComboBox1.Text = "Timelapse" Then
                    ' For "frame=  120 fps=...", splitting on "f" leaves "rame=  120 " in str(1).
                    ' After the Replace, CDbl gives 120, and with 240 images in ListBox1 the bar
                    ' shows 50.
                    Dim str() As String = sx.Split("f")
                    Dim strf = str(1).Replace("rame=", "")
                    ProgressBar1.Value = Int(CDbl(strf) * 100 / ListBox1.Items.Count)
                End If
            ElseIf sx.Contains("time=") Then
                ' Starting two characters before the first colon catches the hours of time=, and
                ' Remove cuts one character before the first "b". So "time=00:00:45.20
                ' bitrate=..." yields "00:00:45.20", which is 45.2 s, and with d = 90.5 the bar
                ' gets 50.
                Dim string1 = sx.Substring(sx.IndexOf(":") - 2)
                Dim T = TimeSpan.Parse(string1.Remove(string1.IndexOf("b") - 1))
                ProgressBar1.Value = Convert.ToInt32(T.TotalSeconds / d * 100)
            End If

            If sx.Contains("fps") Then
                ' Frames done is the text after "frame=" up to the next "f", so "frame= 1130 fps=
                ' 45 q=28.0" gives " 1130 ".
                Dim framecplt = sx.Substring(sx.IndexOf("frame") + 6)
                Dim str() As String = framecplt.Split("f")
                ' Speed is the text after "fps=" up to the next "q"; here " 45 " parses to 45.
                Dim fps = sx.Substring(sx.IndexOf("fps") + 4)
                Dim str2() As String = fps.Split("q")
                ' The fps value is written with a dot, so it is parsed with the invariant culture
                ' whatever the current culture is.
                Dim stringfps = Double.Parse(str2(0), System.Globalization.CultureInfo.InvariantCulture)
                ' Total frames are taken as the duration times 25, so the remaining seconds are
                ' (90.5*25 - 1130) / 45, about 25.2.
                Dim dureefps = (d * 25)
                Dim temps = (dureefps - CDbl(str(0))) / CDbl(stringfps)
                ' Hours and minutes use integer division of the rounded seconds. For 25.2 both are
                ' 0 and are dropped below, so the label reads "Temps restant : 25s".
                Dim heureestim As String = Int(CLng(temps) \ 3600) Mod 60
                Dim mininest As String = Int(CLng(temps) \ 60) Mod 60
                If CDbl(heureestim) > 1 Or CDbl(heureestim) = 1 Then
                    heureestim = heureestim & "h "
                Else
                    heureestim = Nothing
                End If
                If CDbl(mininest) > 1 Or CDbl(mininest) = 1 Then
                    mininest = mininest & "min "
                Else
                    mininest = Nothing
                End If
                ' If more frames are done than the 25-per-second total, the estimate is negative;
                ' Mod then gives parts below zero, which are all blanked.
                Dim secondesest As String = Int(temps) Mod 60
                If CDbl(secondesest) < 0 Then
                    secondesest = Nothing
                Else
                    secondesest = secondesest & "s"
                End If
                If Not ComboBox1.Text = "Timelapse" And Not ComboBox1.Text = "Détection de scènes" Then
                    tempsrestant.Visible = True
                    tempsrestant.Text = ("Temps restant : " & heureestim & mininest & secondesest)
                End If
                If ComboBox1.Text <> "Détection de scènes" Then Me.Text = ProgressBar1.Value & "% - " & nom
            End If

            ' Scene detection turns each pts_time into an hh:mm:ss:ff timecode stored in
            ' StoryBoardForm.timecode.
            If ComboBox1.Text = "Détection de scènes" And sx.Contains("pts") Then
                Dim timecode As String
                ' Adding 9 skips "pts_time:". The first space-separated token is the time, which
                ' is split on the dot into whole seconds and fraction digits.
                Dim ptstime() As String = sx.Substring(sx.IndexOf("pts_time") + 9).Split(" ") 'peut convient aulieu de 9
                Dim fsstr() As String = ptstime(0).Split(".")
                Dim tchour As String
                Dim tcmin As String
                Dim tcsec As String
                ' For "75.52": 75/3600 gives "00", 75/60 gives "01" and 75 Mod 60 gives "15". VB
                ' converts the string fsstr(0) to a number in each division.
                If Int(fsstr(0) / 3600) Mod 60 < 10 Then
                    tchour = "0" & Int(fsstr(0) / 3600) Mod 60
                Else
                    tchour = (Int(fsstr(0) / 3600) Mod 60)
                End If

                If (Int(fsstr(0) / 60) Mod 60) < 10 Then
                    tcmin = "0" & Int(fsstr(0) / 60) Mod 60
                Else
                    tcmin = Int(fsstr(0) / 60) Mod 60
                End If

                If Int(fsstr(0)) Mod 60 < 10 Then
                    tcsec = "0" & Int(fsstr(0)) Mod 60
                Else
                    tcsec = Int(fsstr(0)) Mod 60

                End If

                ' Dividing a two-digit fraction by 4 maps 0–99 to frames 0–24, so 52 gives 13 and
                ' the timecode is 00:01:15:13. A time with no fraction has no fsstr(1), and the
                ' Catch then sets "00".
                Try
                    If CDbl(fsstr(1)) < 10 Then
                        timecode = "0" & Math.Floor(fsstr(1) / 0.4)
                    Else
                        timecode = Math.Floor(fsstr(1) / 4)
                    End If
                    If CDbl(timecode) < 10 Then
                        timecode = "0" & timecode
                    End If
                Catch
                    timecode = "00"
                End Try
                ' Substring(0, 2) keeps only the first two characters of the frame part.
                StoryBoardForm.timecode = tchour & ":" & tcmin & ":" & tcsec & ":" & timecode.Substring(0, 2)
            End If

        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Ejects the tray of the device in disk through objburn and blocks until the command returns;
    ''' checkdisk and burndvd both call this.
    ''' </summary>
    Public Function open()
        'insertion du DVD
        objburn.StartInfo.Arguments = "-eject -device:" & disk & ""
        objburn.StartInfo.FileName = "cdburner\cdbxpcmd.exe"
        objburn.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objburn.StartInfo.CreateNoWindow = True
        objburn.Start()
        cancel.Enabled = True
        objburn.WaitForExit()
        cancel.Enabled = False
        Return 0
    End Function

    Public Function closes()
        ' The load command runs only when checkdevice found a device; otherwise the function
        ' returns 0 without starting a process.
        If disk <> Nothing Then
            'fermeture du DVD
            objburn.StartInfo.Arguments = "-load -device:" & disk & ""
            objburn.StartInfo.FileName = "cdburner\cdbxpcmd.exe"
            objburn.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            objburn.StartInfo.CreateNoWindow = True
            objburn.Start()
            cancel.Enabled = True
            objburn.WaitForExit()
            cancel.Enabled = False
            Return 0
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Runs objrip with caller-set Arguments and reads standard output until the muxing message,
    ''' the end of the stream or the process exit.
    ''' </summary>
    Function ripdvd()

        'Définition du Process
        objrip.StartInfo.FileName = "HandBrake\HandBrakeCLI.exe"
        objrip.StartInfo.UseShellExecute = False
        objrip.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objrip.StartInfo.RedirectStandardOutput = True
        objrip.StartInfo.CreateNoWindow = True
        objrip.Start() 'démarrage

        'Lecture du Process en direct
        cancel.Enabled = True
        Do
            Dim sReader As StreamReader = objrip.StandardOutput
            Dim sLine As String = sReader.ReadLine
            ffmpeg.Text = sLine
            If sLine Is Nothing Then : Exit Do : End If
            ' Leaves the loop and goes on to the wait, the Close and the cancel reset at the end
            ' of the function.
            If sLine.Contains("Muxing: this may take awhile...") Then
                ProgressBar1.Value = 100
                Me.Text = ProgressBar1.Value & "% - " & nom
                Exit Do
            End If
            If Not sLine.Contains("Searching") Then
                If sLine.Contains("Encoding:") Then
                    ' For "Encoding: task 1 of 1, 45.67 % (30.12 fps", split(1) is " 45.67 %
                    ' (30.12 fps". With "%" removed and the text split on ".", dteam(0) is " 45".
                    Dim split() As String = sLine.Split(",")
                    Dim split2 = split(1).Replace("%", "")
                    Dim dteam() As String = split2.Split(".")
                    ' IsNumeric skips lines whose second piece is not a number, which would
                    ' otherwise throw here outside any Try.
                    If IsNumeric(dteam(0)) Then
                        ProgressBar1.Value = dteam(0)
                        Me.Text = ProgressBar1.Value & "% - " & nom
                    End If
                End If
                If sLine.Contains("ETA") Then
                    ' For "... avg 31.00 fps, ETA 00h12m34s)", splitting on "E" puts "TA
                    ' 00h12m34s)" in str(2). The Replace calls turn it into " 00:12:34s", so
                    ' string2 is " 00", "12", "34s" and the label shows "12min 34s".
                    Dim str() As String = sLine.Split("E")
                    Dim string1 = str(2).Replace("TA", "").Replace(")", "").Replace("h", ":").Replace("m", ":")
                    Dim string2() As String = string1.Split(":")
                    Dim Hrstr As String
                    Dim Mnstr As String
                    ' The hours part is hidden whenever it contains "00", while minutes are hidden
                    ' only when both hours and minutes contain "00".
                    If string2(0).Contains("00") Then
                        Hrstr = Nothing
                    Else
                        Hrstr = string2(0) & "h "
                    End If
                    If string2(1).Contains("00") And string2(0).Contains("00") Then
                        Mnstr = Nothing
                    Else : Mnstr = string2(1) & "min "
                    End If

                    tempsrestant.Visible = True
                    tempsrestant.Text = ("Temps restant : " & Hrstr & Mnstr & string2(2))
                End If
            End If
        Loop Until objrip.HasExited
        ' Close releases the process resources once it has exited.
        objrip.WaitForExit()
        objrip.Close()
        cancel.Enabled = False

        Return 0

    End Function

    ''' <summary>
    ''' Reads objripcd's standard error for the first line holding "tracks:" and keeps the text
    ''' between the second colon and the following comma as tracks. Once tracks is found the process
    ''' is killed; if the stream ends first, tracks stays empty and no Kill happens.
    ''' </summary>
    Function tracksaudio()
        tracks = Nothing
        objripcd.StartInfo.Arguments = "-J -no-infofile " & drive
        objripcd.StartInfo.FileName = "cdda2wav\cdda2wav.exe"
        objripcd.StartInfo.UseShellExecute = False
        objripcd.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objripcd.StartInfo.RedirectStandardError = True
        objripcd.StartInfo.CreateNoWindow = True
        objripcd.Start() 'démarrage
        cancel.Enabled = True
        Do
            Dim sReader As StreamReader = objripcd.StandardError
            Dim sLine As String = sReader.ReadLine
            ffmpeg.Text = sLine
            If sLine Is Nothing Then : Exit Do : End If
            If sLine.Contains("tracks:") Then
                Dim str() As String = sLine.Split(":")
                Dim str2() As String = (str(2)).Split(",")
                tracks = str2(0)
            End If
        Loop Until tracks <> Nothing
        If tracks <> Nothing Then : objripcd.Kill() : End If
        objripcd.WaitForExit()
        cancel.Enabled = False

        Return 0

    End Function

    Function ripaudio()

        ' StartInfo is not set here, so RedirectStandardError must already be True and Arguments
        ' set, as tracksaudio and the caller leave them.
        objripcd.Start() 'démarrage

        'Lecture du Process en direct
        cancel.Enabled = True
        Dim sLine As String
        Dim cpt As Integer = 1
        Dim ct As String
        Do
            Dim sReader As StreamReader = objripcd.StandardError
            sLine = sReader.ReadLine
            ffmpeg.Text = sLine
            If sLine Is Nothing Then : Exit Do : End If
            ' The text before "%" is the current track's percentage and goes straight to the bar.
            If sLine.Contains("%") Then
                Dim sx = sLine.Split("%")
                Dim y As String = Int(sx(0) / tracks)

                ProgressBar1.Value = sx(0)
                ' Each 100 moves on to the next track. cpt starts at 1, so the first completed
                ' track shows "Titre_02.wav", and numbers below 10 are zero-padded.
                If sx(0) = 100 Then
                    cpt += 1
                    If cpt < 10 Then
                        ct = "0" & cpt
                    Else
                        ct = cpt
                    End If
                    boxencode.Text = "En cours : " & drive & "Titre_" & ct & ".wav"
                End If

                Me.Text = ProgressBar1.Value & "% - " & nom
            End If
        Loop Until sLine.Contains("successfully") Or cancelled
        objripcd.WaitForExit()
        cancel.Enabled = False

        Return 0

    End Function

    ''' <summary>
    ''' Runs on the checkdevice worker thread; setting CheckForIllegalCrossThreadCalls to False
    ''' stops the cross-thread exception when ffmpeg.Text is written from here. disk and drive are
    ''' cleared first so that no match leaves both empty.
    ''' </summary>
    Private Sub checkdevice_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles checkdevice.DoWork
        CheckForIllegalCrossThreadCalls = False
        disk = Nothing
        drive = Nothing

        objburn.StartInfo.Arguments = "-listdevice"
        objburn.StartInfo.FileName = "cdburner\cdbxpcmd.exe"
        objburn.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objburn.StartInfo.CreateNoWindow = True
        objburn.StartInfo.UseShellExecute = False
        objburn.StartInfo.RedirectStandardOutput = True
        objburn.Start() 'démarrage

        Do

            Dim sReader As StreamReader = objburn.StandardOutput
            Dim sLine As String = sReader.ReadLine
            ffmpeg.Text = sLine
            ' If the output ends without a match, the handler returns early and skips the Kill and
            ' WaitForExit.
            If sLine = Nothing Then : Return : End If
            ' From the first line naming a DVD device, "0: Writer DVD-RW (E:\)" gives disk "0" and
            ' drive "E:\".
            If sLine.Contains("DVD") Or sLine.Contains("dvd") Then
                Dim str() As String = sLine.Split(":")
                disk = str(0)
                Dim str2() As String = sLine.Split("(")
                drive = (str2(1)).Replace(")", "")

            End If
        Loop Until disk <> Nothing And drive <> Nothing

        ' Kill stops the device listing as soon as a drive is found.
        If disk <> Nothing And drive <> Nothing Then : objburn.Kill() : End If
        objburn.WaitForExit()
    End Sub

    ''' <summary>
    ''' Directory.Exists on the drive root serves as the disc-present test, and an empty drive
    ''' returns False.
    ''' </summary>
    Public Function checkdisk()
        If Directory.Exists(drive) Then
            check = True

            'détecte le DVD
            If ComboBox1.Text = "DVD" Then
                open()
                MessageBox.Show("Veuillez insérer un DVD vierge", "Lecteur DVD", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
        Else
            check = False
            'Pas de DVD
            If ComboBox1.Text = "DVD RIP" Then
                open()
                MessageBox.Show("Veuillez insérer un DVD", "Lecteur DVD", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Runs objdvd and reads standard error until the process exits. A "%" line's text after the
    ''' first comma, with ")" and "%" stripped, sets the bar, so "x, 45%)" gives " 45".
    ''' </summary>
    Function dvdauthor()


        'Définition du process
        objdvd.StartInfo.FileName = "dvdauthor\dvdauthor.exe"
        objdvd.StartInfo.UseShellExecute = False
        objdvd.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objdvd.StartInfo.CreateNoWindow = True
        objdvd.StartInfo.RedirectStandardError = True

        ProgressBar1.Value = 0
        Me.Text = nom

        objdvd.Start() 'démarrage


        'Lecture du Process en direct
        cancel.Enabled = True
        Do
            Dim sReader As StreamReader = objdvd.StandardError
            Dim sLine As String = sReader.ReadLine
            ffmpeg.Text = sLine
            ' The Try absorbs lines that do not convert, and also the Nothing read after the
            ' stream ends, whose Contains call throws; HasExited then ends the loop.
            Try
                If sLine.Contains("%") Then

                    Dim str = sLine.Split(",")
                    Dim str2 = str(1).Replace(")", "").Replace("%", "")


                    ProgressBar1.Value = str2

                    Me.Text = str2 & "% - " & nom
                End If
            Catch

            End Try
        Loop Until objdvd.HasExited
        objdvd.WaitForExit()
        cancel.Enabled = False
        Return 0
    End Function

    ''' <summary>
    ''' Runs objburn with caller-set Arguments and shows progress from "%" lines. After exit it
    ''' reports the result, counts the job only on success, and ejects the disc through open.
    ''' </summary>
    Function burndvd()
        burncancel = False
        objburn.StartInfo.FileName = "cdburner\cdbxpcmd.exe"
        objburn.StartInfo.UseShellExecute = False
        objburn.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objburn.StartInfo.CreateNoWindow = True
        objburn.StartInfo.RedirectStandardOutput = True
        objburn.Start() 'démarrage


        'Lecture du Process en direct

        ProgressBar1.Value = 0
        Me.Text = ("0% - " & nom)
        boxencode.Text = "GRAVURE EN COURS"

        Do
            Dim sReader As StreamReader = objburn.StandardOutput
            Dim sLine As String = sReader.ReadLine
            ffmpeg.Text = sLine
            If sLine = Nothing Then : Exit Do : End If
            ' An "error" line shows the message and marks the burn as failed, but reading
            ' continues until the process exits.
            If sLine.Contains("error") Then
                MessageBox.Show("La gravure a échouée", "Erreur de gravure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                burncancel = True
            ElseIf sLine.Contains("%") Then
                Dim str() As String = sLine.Split("%")

                ProgressBar1.Value = str(0)

                Me.Text = (str(0) & "% - " & nom)
                ' At 100 the status switches to finalising while the process keeps running.
                If CDbl(str(0)) = 100 Then : boxencode.Text = "Finalisation du disque..." : End If
            End If
        Loop Until objburn.HasExited
        objburn.WaitForExit()
        If burncancel Then
            boxencode.Text = "Gravure échouée"
        Else
            boxencode.Text = "Gravure terminée"
            fencode.Text += 1 'utilisé à l'origine pour compter le nbr de dossiers encodés
        End If

        open()
        Return 0
    End Function

    ''' <summary>
    ''' Reads standard error first, until the process exits, to catch download errors. Each known
    ''' error sets cancelled and leaves the loop, except bad credentials, which asks whether to go
    ''' on.
    ''' </summary>
    Function dloadtitle()

        'Définition du Process
        objweb.StartInfo.FileName = "youtubedl\youtube-dl.exe"
        objweb.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objweb.StartInfo.RedirectStandardOutput = True
        objweb.StartInfo.RedirectStandardError = True
        objweb.StartInfo.UseShellExecute = False
        objweb.StartInfo.CreateNoWindow = True
        objweb.Start() 'démarrage
        ProgressBar1.Value = 0
        boxencode.Text = "Récupération du titre de la vidéo"

        Do
            Dim sReader As StreamReader = objweb.StandardError
            Dim sLine As String = sReader.ReadLine
            If sLine <> Nothing Then
                If sLine.Contains("requested format not available") Then
                    MessageBox.Show("La qualité choisie n'est pas disponible", "Erreur de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    cancelled = True
                    Exit Do
                ElseIf sLine.Contains("Not Found") Or sLine.Contains("Invalid URL") Then
                    MessageBox.Show("URL invalide", "Erreur de téléchargement", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    cancelled = True
                    Exit Do
                ElseIf sLine.Contains("bad username or password") Then
                    Dim asnwer = MessageBox.Show("Voulez-vous continuer ?", "Compte non valide", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    ' The button result is compared as a number with DialogResult.No; answering
                    ' Yes keeps the loop reading.
                    If CDbl(asnwer) = DialogResult.No Then
                        cancelled = True
                        Exit Do
                    End If
                End If
            End If
        Loop Until objweb.HasExited
        ' Only when not cancelled, standard output is read until a line gives a non-empty
        ' extension: "clip.mp4" yields ".mp4" in webnameext, which dloadtitlecomplete appends.
        If cancelled = False Then
            Do
                Dim sReader As StreamReader = objweb.StandardOutput
                Dim sLine As String = sReader.ReadLine
                ffmpeg.Text = sLine
                If sLine Is Nothing Then : Exit Do : End If
                If cancelled Then : Exit Do : End If
                If sLine <> Nothing Then : webnameext = Path.GetExtension(sLine) : End If
            Loop Until webnameext <> Nothing
        End If
        objweb.WaitForExit()
        Return 0
    End Function

    ''' <summary>
    ''' Starts objweb again with the caller's Arguments and builds webname from the first non-empty
    ''' output line plus webnameext, so dloadtitle must run first: "My clip" becomes "My clip.mp4".
    ''' When cancelled, it still starts the process and only waits for it to exit.
    ''' </summary>
    Function dloadtitlecomplete()

        'récupère le début du titre avec la ref en ext pour ensuite activer la lecture de la sortie standard

        objweb.Start() 'démarrage
        ' webname is cleared here, so a value left from an earlier call does not end the loop.
        If cancelled = False Then
            webname = Nothing
            Do
                Dim sReader As StreamReader = objweb.StandardOutput
                Dim sLine As String = sReader.ReadLine
                If sLine Is Nothing Then : Exit Do : End If
                If sLine <> Nothing Then : webname = sLine & webnameext : End If
            Loop Until webname <> Nothing
        End If

        objweb.WaitForExit()
        Return 0
    End Function

End Class

End Namespace

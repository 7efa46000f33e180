' Runs the external command-line tools the form depends on and turns their console output into
' on-screen feedback. Each runner sets up a Process object held as a form field, starts it hidden
' with redirected output and reads it line by line; all of them except framedata enable the cancel
' control while the tool runs. Each ffmpeg stderr line goes to the progress BackgroundWorker,
' whose ProgressChanged handler updates the progress bar, the remaining-time label, the window
' title and the storyboard timecode from it. The Duration line has to be handled before any
' progress line, because it sets j, the total seconds that every later percentage and estimate
' divides by. TimecodeUpgrade then adds the duration kept in tcupgrade to the start timecode
' stored on Form2.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Diagnostics.Debug
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Threading.Thread
Imports System.Math
Imports System.Object
Imports System.DBNull
Imports DevComponents.DotNetBar.Core
Imports DevComponents.DotNetBar

Namespace FFMPEG
Partial Public Class Form1
    Inherits Office2007Form


    ''' <summary>
    ''' Runs ffprobe and reads its standard output until it has the width, the interlaced flag and
    ''' the field order, storing them as raw text in dnxhdwidth, entrelace and tff.
    ''' </summary>
    Private Function framedata() As Object

        ' These are cleared first so that the "all three found" test below can only pass on values
        ' read during this run.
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
        Dim i As Integer = 0
        Do
            Dim StreamReader As System.IO.StreamReader = objframe.StandardOutput
            Dim stderr As String = StreamReader.ReadLine
            ffmpeg.Text = stderr
            ' Comparing with = vbNullString is true for Nothing and for "", so both the end of the
            ' stream and a blank line return at once, without waiting for the process, and any
            ' value not yet found stays empty.
            If stderr = vbNullString Then
                Return 0
            End If
            If stderr.Contains("width") Then
                ' The offset skips the key plus one separator character, so "width=1920" gives
                ' "1920". The offsets 17 and 16 below do the same for their keys.
                Dim Output As String = stderr.Substring(stderr.IndexOf("width") + 6)
                dnxhdwidth = Output
            End If

            If stderr.Contains("interlaced_frame") Then

                Dim Output As String = stderr.Substring(stderr.IndexOf("interlaced_frame") + 17)
                entrelace = Output

            End If
            If stderr.Contains("top_field_first") Then

                Dim Output As String = stderr.Substring(stderr.IndexOf("top_field_first") + 16)
                tff = Output

            End If

            i = i + 1
            ' And binds tighter than Or, so the probe is killed after 2001 lines or as soon as all
            ' three values are present. Nothing after that point is needed.
            If i > 2000 Or entrelace <> vbNullString And tff <> vbNullString And dnxhdwidth <> vbNullString Then
                objframe.Kill()
            End If
        Loop Until i > 2000 Or entrelace <> vbNullString And tff <> vbNullString And dnxhdwidth <> vbNullString
        objframe.WaitForExit()
        ' When the line limit is reached, entrelace falls back to 0 so callers still get a value.
        If i > 2000 Then
            entrelace = 0
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Runs ffmpeg with whatever arguments objProcess already carries and forwards each stderr line
    ''' to the progress worker, blocking until the process exits.
    ''' </summary>
    Public Function start() As Object

        objProcess.StartInfo.FileName = "FFMPEG\ffmpeg.exe"
        objProcess.StartInfo.UseShellExecute = False
        objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objProcess.StartInfo.RedirectStandardError = True
        objProcess.StartInfo.RedirectStandardOutput = True
        objProcess.StartInfo.CreateNoWindow = True
        objProcess.Start()
        cancel.Enabled = True

        Dim sortie As String
        ' stderr is read to the end of the stream, so the lines still buffered when the process
        ' exits are reported too.
        If ComboBox1.Text = "StoryBoard" Then
            ' In StoryBoard mode the loop ends on an empty line as well as at the end of the
            ' stream, because = vbNullString matches both. The other branch stops only when
            ' ReadLine returns Nothing.
            Do
                Dim StreamReader As System.IO.StreamReader = objProcess.StandardError
                sortie = StreamReader.ReadLine
                ffmpeg.Text = sortie
                progress.ReportProgress(0, sortie)
            Loop Until sortie = vbNullString
        Else
            Do
                Dim StreamReader As System.IO.StreamReader = objProcess.StandardError
                sortie = StreamReader.ReadLine
                ffmpeg.Text = sortie
                progress.ReportProgress(0, sortie)
            Loop Until sortie Is Nothing
        End If
        objProcess.WaitForExit()
        cancel.Enabled = False
        ' The finished-file counter goes up only for the modes not listed here, and only when the
        ' run was not cancelled. Doing += 1 on the text converts it to a number, adds one and
        ' writes it back.
        If ComboBox1.Text <> "DVD" And ComboBox1.Text <> "Loudness & True Peak" And ComboBox1.Text <> "StoryBoard" And ComboBox1.Text <> "Normalisation Audio" And ComboBox1.Text <> "Bout à Bout" Then
            If cancelled = False Then
                fencode.Text += 1
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Any parse error, or a value outside the progress bar's range, is swallowed by the empty
    ''' Catch at the end, so a bad line is simply ignored.
    ''' </summary>
    Private Sub progress_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles progress.ProgressChanged
        Try
            Dim output As String = e.UserState.ToString
            Dim dparse() As String
            If output.Contains("Duration:") Then
                ' For "  Duration: 00:02:05.02, start: 0.000000" the text after the first colon is
                ' split on commas, giving "00:02:05.02" in dparse(0).
                Dim Outputd As String = output.Substring(output.IndexOf(":") + 2)
                dparse = Outputd.Split(",")
                StoryBoardForm.duration = dparse(0)
                ' When Form2.inout is set, the length held on Form3 replaces the file's duration,
                ' both for the timecode text and for j.
                If Form2.inout <> vbNullString Then
                    tcupgrade = Form3.length1 & ":" & Form3.length2 & ":" & Form3.length3 & "." & Form3.length4
                Else
                    tcupgrade = dparse(0)
                End If
                If Form2.inout <> vbNullString Then
                    ' For example, length values 0, 2, 5 and 20 give j = 0 + 120 + 5 + 0.02 =
                    ' 125.02 seconds.
                    j = Form3.length1 * 3600 + Form3.length2 * 60 + Form3.length3 + Form3.length4 / 1000
                Else
                    j = TimeSpan.Parse(Outputd.Remove(Outputd.IndexOf(","))).TotalSeconds
                End If
            End If

            If ComboBox1.Text = "Timelapse" Then
                ' "frame= 1634 fps= 16 q=29.0 size=  216210kB time=00:02:05.02 bitrate=14151.4kbits/s"

                If output.Contains("frame=") And ComboBox1.Text = "Timelapse" Then
                    ' On "frame= 1634 fps= 16" the text after the first "f" is "rame= 1634 ", so
                    ' frames becomes " 1634 ". With 3268 items in ListBox1 the bar shows 50.
                    Dim frames As String = output.Split("f")(1).Replace("rame=", "")
                    ProgressBar1.Value = Int((frames * 100) / ListBox1.Items.Count)
                End If
            Else
                If output.Contains("time=") Then
                    ' Starting two characters before the first colon catches the hours of
                    ' "time=00:02:05.02 bitrate=". Cutting one character before the first "b"
                    ' leaves "00:02:05.02", which is 125.02 s. With j = 250.04 that gives 50
                    ' percent.
                    Dim Outputt As String = output.Substring(output.IndexOf(":") - 2)
                    ProgressBar1.Value = (Convert.ToInt32(TimeSpan.Parse(Outputt.Remove(Outputt.IndexOf("b") - 1)).TotalSeconds / j * 100))
                End If
            End If
            If output.Contains("fps") Then

                Dim framer As String = output.Substring(output.IndexOf("frame") + 6)
                Dim ffps() As String = framer.Split("f")
                Dim fpsr As String = output.Substring(output.IndexOf("fps") + 4)
                Dim fps() As String = fpsr.Split("q")
                ' ffmpeg writes the rate with a decimal point, whatever the current culture.
                Dim fpsreplace As Double = Double.Parse(fps(0), Globalization.CultureInfo.InvariantCulture)
                Dim eta As Double
                ' The frame total assumes 25 frames per second. For j = 250.04, frame 1634 and fps
                ' 16: totalframes is 6251 and eta is (6251 − 1634) / 16 ≈ 288.6 s.
                Dim totalframes As Double = j * 25
                eta = (totalframes - ffps(0)) / fpsreplace

                ' Continuing that example: CLng gives 289, so hours is 0 and minutes is 4, while
                ' sec below is 288 Mod 60 = 48. The label reads "4min 48s" because a zero hour or
                ' minute count is dropped.
                Dim hours As String = Int(CLng(eta) \ 3600) Mod 60
                Dim minutes As String = Int(CLng(eta) \ 60) Mod 60

                If hours > 1 Or hours = 1 Then
                    hours = hours & "h "
                Else
                    hours = Nothing
                End If
                If minutes > 1 Or minutes = 1 Then
                    minutes = minutes & "min "
                Else
                    minutes = Nothing
                End If

                Dim sec As String = Int(eta) Mod 60
                ' A negative estimate, reached once the frame count passes the 25 fps total,
                ' leaves the seconds part blank.
                If sec < 0 Then
                    sec = Nothing
                Else
                    sec = sec & "s"
                End If
                If Not ComboBox1.Text = "Timelapse" And Not ComboBox1.Text = "StoryBoard" Then
                    tempsrestant.Visible = True
                    tempsrestant.Text = "Temps restant : " & (hours) & (minutes) & (sec)
                End If
                If ComboBox1.Text <> "StoryBoard" Then
                    Me.Text = ProgressBar1.Value & "%" & " - " & nom
                End If
            End If
            If ComboBox1.Text = "StoryBoard" And output.Contains("pts") Then
                ' The offset skips "pts_time:", so "pts_time:12.48 pos:" gives "12.48", which
                ' splits into the seconds "12" and the fraction "48".
                Dim pts As String = output.Substring(output.IndexOf("pts_time") + 9)
                Dim ptsparse() As String = pts.Split(" ")
                Dim ptsparse2() As String = ptsparse(0).Split(".")
                Dim hrtcupgrade As String
                Dim mintcupgrade As String
                Dim stotcupgrade As String
                Dim fmstcupgrade As String
                If Int(ptsparse2(0) / 3600) Mod 60 < 10 Then
                    hrtcupgrade = "0" & Int(ptsparse2(0) / 3600) Mod 60
                Else
                    hrtcupgrade = Int(ptsparse2(0) / 3600) Mod 60
                End If
                If Int(ptsparse2(0) / 60) Mod 60 < 10 Then
                    mintcupgrade = "0" & Int(ptsparse2(0) / 60) Mod 60
                Else
                    mintcupgrade = Int(ptsparse2(0) / 60) Mod 60
                End If
                If Int(ptsparse2(0)) Mod 60 < 10 Then
                    stotcupgrade = "0" & Int(ptsparse2(0)) Mod 60
                Else
                    stotcupgrade = Int(ptsparse2(0)) Mod 60
                End If

                ' A two-digit fraction maps to a frame number as Floor(fraction / 4) − 1, so ".48"
                ' gives frame 11 and the timecode 00:00:12:11. A missing fraction raises an index
                ' error, and the Catch turns that into "00".
                Try
                    If ptsparse2(1) < 10 Then
                        fmstcupgrade = "0" & Math.Floor(ptsparse2(1) / 0.4) - 1
                    Else
                        fmstcupgrade = Math.Floor(ptsparse2(1) / 4) - 1
                    End If
                    If fmstcupgrade < 10 Then
                        fmstcupgrade = "0" & fmstcupgrade
                    End If
                Catch
                    fmstcupgrade = "00"
                End Try
                ' Substring keeps only the first two characters of the frame field.
                StoryBoardForm.timecode = hrtcupgrade & ":" & mintcupgrade & ":" & stotcupgrade & ":" & fmstcupgrade.Substring(0, 2)
            End If

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Adds the duration in tcupgrade (hh:mm:ss.ff) to the start timecode held as four text fields
    ''' on Form2, carrying at 25 frames, 60 seconds and 60 minutes and padding values under 10 with
    ''' a leading zero. Nothing changes unless all four fields are non-empty.
    ''' </summary>
    Public Function TimecodeUpgrade() As Object
        If Form2.btimecode1 <> vbNullString And Form2.btimecode2 <> vbNullString And Form2.btimecode3 <> vbNullString And Form2.btimecode4 <> vbNullString Then


            Dim frtc22() As String
            Dim frtc2 As String
            Dim frtc As String
            Dim tcDvals() As String
            Dim tcnnm() As String

            ' tcDvals holds hours, minutes and "ss.ff"; frtc22(0) is the whole seconds, and
            ' tcnnm(1) is everything after the dot.
            frtc = tcupgrade
            tcDvals = frtc.Split(":")
            frtc2 = tcDvals(2)
            frtc22 = frtc2.Split(".")
            frtc = tcupgrade
            tcnnm = frtc.Split(".")

            If Form2.inout <> vbNullString Then
                ' When inout is set, the fraction is already a frame count and is added as it is.
                If CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) < 10 Then
                    Form2.btimecode4 = "0" & CDbl(Form2.btimecode4) + CDbl(tcnnm(1))
                ElseIf CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) > 25 Or CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) = 25 Then
                    Form2.btimecode3 = CDbl(Form2.btimecode3) + 1
                    If CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) - 25 < 10 Then
                        Form2.btimecode4 = "0" & CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) - 25
                    Else
                        Form2.btimecode4 = CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) - 25
                    End If
                Else
                    Form2.btimecode4 = CDbl(Form2.btimecode4) + CDbl(tcnnm(1))
                End If
            Else
                ' \ binds tighter than +, so only the hundredths are divided: ".48" becomes 48 \ 4
                ' = 12 frames, because 100 hundredths divided by 4 is 25. For example, a start of
                ' 10:00:00:20 plus 00:02:05.48 gives frames 32, which carries into 07 and leaves
                ' the result 10:02:06:07.
                If CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) \ 4 < 10 Then
                    Form2.btimecode4 = "0" & CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) \ 4
                ElseIf CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) \ 4 > 25 Or CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) \ 4 = 25 Then
                    Form2.btimecode3 = CDbl(Form2.btimecode3) + 1
                    If CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) \ 4 - 25 < 10 Then
                        Form2.btimecode4 = "0" & CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) \ 4 - 25
                    Else
                        Form2.btimecode4 = CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) \ 4 - 25
                    End If
                Else
                    Form2.btimecode4 = CDbl(Form2.btimecode4) + CDbl(tcnnm(1)) \ 4
                End If
            End If


            ' The frame carry has already been added to btimecode3, so it is included in this
            ' seconds sum. The same holds for each later field.
            If CDbl(Form2.btimecode3) + CDbl(frtc22(0)) < 10 Then
                Form2.btimecode3 = "0" & CDbl(Form2.btimecode3) + CDbl(frtc22(0))
            ElseIf CDbl(Form2.btimecode3) + CDbl(frtc22(0)) > 60 Or CDbl(Form2.btimecode3) + CDbl(frtc22(0)) = 60 Then
                Form2.btimecode2 = CDbl(Form2.btimecode2) + 1
                If CDbl(Form2.btimecode3) + CDbl(frtc22(0)) - 60 < 10 Then
                    Form2.btimecode3 = "0" & CDbl(Form2.btimecode3) + CDbl(frtc22(0)) - 60
                Else
                    Form2.btimecode3 = CDbl(Form2.btimecode3) + CDbl(frtc22(0)) - 60
                End If
            Else
                Form2.btimecode3 = CDbl(Form2.btimecode3) + CDbl(frtc22(0))
            End If
            If CDbl(Form2.btimecode2) + CDbl(tcDvals(1)) < 10 Then
                Form2.btimecode2 = "0" & CDbl(Form2.btimecode2) + CDbl(tcDvals(1))
            ElseIf CDbl(Form2.btimecode2) + CDbl(tcDvals(1)) > 60 Or CDbl(Form2.btimecode2) + CDbl(tcDvals(1)) = 60 Then
                Form2.btimecode1 = CDbl(Form2.btimecode1) + 1
                If CDbl(Form2.btimecode2) + CDbl(tcDvals(1)) - 60 < 10 Then
                    Form2.btimecode2 = "0" & CDbl(Form2.btimecode2) + CDbl(tcDvals(1)) - 60
                Else
                    Form2.btimecode2 = CDbl(Form2.btimecode2) + CDbl(tcDvals(1)) - 60
                End If
            Else
                Form2.btimecode2 = CDbl(Form2.btimecode2) + CDbl(tcDvals(1))
            End If
            ' Hours get no carry or wrap.
            If CDbl(Form2.btimecode1) + CDbl(tcDvals(0)) < 10 Then
                Form2.btimecode1 = "0" & CDbl(Form2.btimecode1) + CDbl(tcDvals(0))
            Else
                Form2.btimecode1 = CDbl(Form2.btimecode1) + CDbl(tcDvals(0))
            End If
        End If
        Return 0

    End Function
    ''' <summary>
    ''' Ejects the tray of the drive in disk with the burner command-line tool and waits for it to
    ''' finish.
    ''' </summary>
    Public Function open() As Object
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
    ''' <summary>
    ''' Loads the tray back in, but only when a drive has been chosen. Otherwise it returns at once.
    ''' </summary>
    Public Function closes() As Object
        If disk <> vbNullString Then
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
    ''' Total seconds of the source. It is set from the Duration line or from Form3, and it divides
    ''' every time-based percentage and remaining-time estimate.
    ''' </summary>
    Private j As Double
    ''' <summary>
    ''' Runs HandBrakeCLI and reads its standard output, turning "Encoding:" lines into the
    ''' percentage and the remaining time. It stops at the muxing line, at the end of the stream, or
    ''' when the process has exited.
    ''' </summary>
    Public Function ripdvd() As Object
        objrip.StartInfo.FileName = "HandBrake\HandBrakeCLI.exe"
        objrip.StartInfo.UseShellExecute = False
        objrip.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objrip.StartInfo.RedirectStandardOutput = True
        objrip.StartInfo.CreateNoWindow = True
        objrip.Start()
        cancel.Enabled = True
        Dim sortie As String

        Do
            Dim StreamReader As System.IO.StreamReader = objrip.StandardOutput
            sortie = StreamReader.ReadLine
            Dim eta As String
            Dim es As String
            Dim val() As String
            Dim esb As String
            ffmpeg.Text = sortie
            ' This line is taken as completion. The loop ends at 100%, and the WaitForExit, Close
            ' and cancel reset below then run.
            If sortie Is Nothing Then Exit Do
            If sortie.Contains("Muxing: this may take awhile...") Then
                ProgressBar1.Value = 100
                Me.Text = ProgressBar1.Value & "%" & " - " & nom
                Exit Do
            End If
            If Not sortie.Contains("Searching") Then
                If sortie.Contains("Encoding:") Then
                    ' For "Encoding: task 1 of 1, 45.67 % (30.12 fps, avg 29.80 fps, ETA
                    ' 00h12m34s)" the second comma field, without "%" and cut at the dot, is "
                    ' 45". IsNumeric accepts it, so the bar shows 45.
                    Dim es3 As String = sortie.Split(",")(1).Replace("%", "")
                    Dim es2() As String = es3.Split(".")
                    If IsNumeric(es2(0)) Then
                        ProgressBar1.Value = es2(0)
                        Me.Text = ProgressBar1.Value & "%" & " - " & nom
                    End If
                End If
                If sortie.Contains("ETA") Then
                    ' On the same line the text after the second capital E is "TA 00h12m34s)".
                    ' Removing "TA" and ")" and turning "h" and "m" into colons gives "
                    ' 00:12:34s", which splits into the hours, minutes and seconds parts.
                    eta = sortie.Split("E")(2).Replace("TA", "").Replace(")", "").Replace("h", ":").Replace("m", ":")
                    val = eta.Split(":")

                    ' Hours are hidden when they contain "00", and minutes only when both fields
                    ' do. The example therefore shows "12min 34s".
                    If val(0).Contains("00") Then
                        es = Nothing
                    Else
                        es = val(0) & "h "
                    End If
                    If val(1).Contains("00") And val(0).Contains("00") Then
                        esb = Nothing
                    Else
                        esb = val(1) & "min "
                    End If
                    tempsrestant.Visible = True
                    tempsrestant.Text = "Temps restant : " & (es) & (esb) & (val(2))
                End If
            End If
        Loop Until objrip.HasExited
        objrip.WaitForExit()
        objrip.Close()
        cancel.Enabled = False
        Return 0
    End Function
    ''' <summary>
    ''' Asks cdda2wav for the disc's table of contents on drive and keeps the track count in tracks.
    ''' It reads standard error until a "tracks:" line has been parsed or the stream ends.
    ''' </summary>
    Public Function tracksaudio() As Object
        tracks = Nothing
        objripcd.StartInfo.Arguments = "-J -no-infofile " & drive & ""
        objripcd.StartInfo.FileName = "cdda2wav\cdda2wav.exe"
        objripcd.StartInfo.UseShellExecute = False
        objripcd.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objripcd.StartInfo.RedirectStandardError = True
        objripcd.StartInfo.CreateNoWindow = True
        objripcd.Start()
        cancel.Enabled = True
        Dim sortie As String
        Dim esp2() As String
        Dim esp3() As String
        Do
            Dim StreamReader As System.IO.StreamReader = objripcd.StandardError
            sortie = StreamReader.ReadLine
            ffmpeg.Text = sortie
            If sortie Is Nothing Then Exit Do
            If sortie.Contains("tracks:") Then
                esp2 = sortie.Split(":")
                ' The count is the text between the second colon and the next comma of that line.
                esp3 = esp2(2).Split(",")
                tracks = esp3(0)
            End If
        Loop Until tracks <> vbNullString
        ' Once the count is known the rest of the output is not needed, so a still-running process
        ' is killed before waiting on it.
        If Not objripcd.HasExited Then objripcd.Kill()
        objripcd.WaitForExit()
        cancel.Enabled = False
        Return 0
    End Function

End Class
End Namespace

' Collects encoding settings from the user into shared string fields, where a value of Nothing
' means the option is not set and flags hold "1" when on. Most choices are confirmed by a button
' that copies a control's text into a field and then disables both the control and the button, so
' the value stays locked until Reset1 or a related checkbox re-enables them. Checkbox handlers
' keep modes exclusive (raw/compressed, lossless/two-pass, crop/widescreen) by setting each
' other's Checked, which re-runs the other handler. The form reads Form1's file list and mode
' combo, opens Form3 for in/out points and Form4 for a bitrate calculation, and launches ffplay to
' preview the selected or first listed file.
Namespace FFMPEG
Public Class Form2

    ''' <summary>
    ''' Shared, so these values belong to the class rather than to a form instance. Numeric
    ''' assignments such as "= 1" are stored as the string "1", and tests such as "compression
    ''' &lt;&gt; Nothing" treat Nothing like an empty string.
    ''' </summary>
    Public Shared taille As String
    Public Shared debit As String
    Public Shared audio As String
    Public Shared pixels As String
    Public Shared framerate As String
    Public Shared compression As String
    Public Shared hdformat As String
    Public Shared timecode1 As String
    Public Shared timecode2 As String
    Public Shared timecode3 As String
    Public Shared timecode4 As String
    Public Shared btimecode1 As String
    Public Shared btimecode2 As String
    Public Shared btimecode3 As String
    Public Shared btimecode4 As String
    Public Shared pass As String
    Public Shared croped As String
    Public Shared nocompression As String
    Public Shared auto As String
    Public Shared inout As String
    Public Shared source As String
    Public Shared rate As String
    Public Shared calc As String
    Public Shared jpgpixels As String
    Public Shared widescreen As String

    ''' <summary>
    ''' Scales only when the screen is not at 96 DPI. The factor is (dpisize + 1) / 96, and Int
    ''' truncates the result.
    ''' </summary>
    Private Sub form2_load(sender As Object, e As EventArgs) Handles MyBase.Load ' DPI
        If Form1.dpisize <> 96 Then
            ' For example, with dpisize 120 the factor is 121/96, so the X position becomes
            ' Int(33880/96) = 352.
            Me.Location = New Point(Int(280 * (Form1.dpisize + 1) / 96), 0) ' DPI 125% = move at right
            ' With the same dpisize of 120, the width becomes Int(29887/96) = 311 and the height
            ' becomes Int(68123/96) = 709.
            Me.Size = New Size(Int(247 * (Form1.dpisize + 1) / 96), Int(563 * (Form1.dpisize + 1) / 96)) 'DPI 125% = Big size

        End If
    End Sub

    ''' <summary>
    ''' Locks the chosen output size. Reset1 is the handler that unlocks it again.
    ''' </summary>
    Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        taille = vsize.Text
        vsize.Enabled = False
        Button2.Enabled = False
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        debit = vdebit.Text
        Button3.Enabled = False
        vdebit.Enabled = False
    End Sub

    Private Sub bpixels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bpixels.Click
        ' A "Source" choice also raises the source flag. Any other resolution clears it, so the
        ' two stay consistent with pixels.
        If vpixels.Text = "Source" Then
            source = 1
        Else
            source = Nothing
        End If

        ' Both pixels and jpgpixels take the same text, and Reset1 clears both of them together.
        pixels = vpixels.Text
        jpgpixels = vpixels.Text
        bpixels.Enabled = False
        vpixels.Enabled = False
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        audio = vaudio.Text
        Button5.Enabled = False
        vaudio.Enabled = False

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Non-numeric input is ignored. Nothing is stored and the controls stay editable.
        If IsNumeric(frame.Text) Then
            framerate = frame.Text
            frame.Enabled = False
            Button6.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Derives a frame rate so that the listed items fill the requested duration. For example, 1000
    ''' items over 1 min 30 s gives 1000 / 90 ≈ 11.11.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If IsNumeric(fmin.Text) And IsNumeric(fsec.Text) Then
            Dim tps As Integer = fsec.Text
            Dim tpm As Integer = fmin.Text
            ' Uses the number of entries in Form1.ListBox1 as the frame count.
            Dim durée As Integer = Form1.ListBox1.Items.Count
            framerate = durée / ((tpm * 60) + tps)
            ' Rounds up, so 11.11 becomes 12. The frame controls are then re-enabled so that
            ' Button6 can commit the value.
            frame.Text = Math.Ceiling(framerate * 1) / 1
            frame.Enabled = True
            Button6.Enabled = True
            ' PerformClick raises Click only when the button is enabled, which is why Button6 is
            ' enabled just above. Button6 then overwrites framerate with the rounded text ("12")
            ' and locks the controls.
            Button6.PerformClick()
        End If
    End Sub


    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' All four timecode parts must be numeric. Otherwise the boxes revert to 10:00:00:00.
        If IsNumeric(tc1.Text) And IsNumeric(tc2.Text) And IsNumeric(tc3.Text) And IsNumeric(tc4.Text) Then
            timecode1 = tc1.Text
            timecode2 = tc2.Text
            timecode3 = tc3.Text
            timecode4 = tc4.Text
            Button8.Enabled = False
            tc1.Enabled = False
            tc2.Enabled = False
            tc3.Enabled = False
            tc4.Enabled = False
        Else
            tc1.Text = "10"
            tc2.Text = "00"
            tc3.Text = "00"
            tc4.Text = "00"
            ' Unchecking tc runs tc_CheckedChanged, which disables the boxes and clears the four
            ' timecode fields.
            tc.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Raw mode clears framerate and compression and unchecks compress. It also disables autotime,
    ''' h264 and wide, and opens the manual frame-rate controls.
    ''' </summary>
    Private Sub raw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles raw.CheckedChanged
        If raw.Checked = True Then
            resolution.Enabled = True
            framerate = Nothing
            compression = Nothing
            ' Unchecking compress runs compress_CheckedChanged, which sets raw.Checked to True.
            ' Raw is already checked, so no further event fires.
            compress.Checked = False
            frame.Enabled = True
            compression = Nothing
            autotime.Checked = False
            autotime.Enabled = False
            h264.Enabled = False
            wide.Checked = False
            wide.Enabled = False
            Button6.Enabled = True
            Button7.Enabled = True
            fmin.Enabled = True
            fsec.Enabled = True
        Else
            ' Leaving raw mode turns compression back on. It then re-checks compress, autotime and
            ' wide, and each of those handlers runs if its state actually changes.
            compression = 1
            wide.Enabled = True
            fmin.Enabled = True
            fsec.Enabled = True
            frame.Enabled = True
            Button7.Enabled = True
            Button6.Enabled = True
            compress.Checked = True
            ' When autotime changes to checked here, its handler disables the frame-rate controls
            ' that were enabled a few lines above and clears framerate.
            autotime.Checked = True
            wide.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Compress and raw are kept opposite. CheckedChanged fires only on a real change, so the
    ''' handlers setting each other stop after one round.
    ''' </summary>
    Private Sub compress_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles compress.CheckedChanged
        If compress.Checked = True Then
            framerate = Nothing
            compression = 1
            raw.Checked = False
            autotime.Enabled = True
        Else
            compression = Nothing
            raw.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the timecode boxes for editing. Unchecking clears the stored timecode so that an
    ''' abandoned value is not kept.
    ''' </summary>
    Private Sub tc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tc.CheckedChanged
        If tc.Checked = True Then
            tc1.Enabled = True
            tc2.Enabled = True
            tc3.Enabled = True
            tc4.Enabled = True
            Button8.Enabled = True

        Else
            Button8.Enabled = False
            tc1.Enabled = False
            tc2.Enabled = False
            tc3.Enabled = False
            tc4.Enabled = False
            timecode1 = Nothing
            timecode2 = Nothing
            timecode3 = Nothing
            timecode4 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Two-pass and lossless exclude each other. Checking this box clears lossless, whose handler
    ''' then re-enables the bitrate controls.
    ''' </summary>
    Private Sub passages_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles passages.CheckedChanged
        If passages.Checked = True Then
            lossless.Checked = False
            pass = 1
        Else
            pass = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Cropped mode replaces the resolution list with cropped heights and unchecks wide, since crop
    ''' and widescreen exclude each other.
    ''' </summary>
    Private Sub crop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles crop.CheckedChanged
        If crop.Checked = True Then
            vpixels.Items.Clear()
            vpixels.Items.Add("1920x802")
            vpixels.Items.Add("1280x536")
            vpixels.Items.Add("854x356")
            vpixels.Items.Add("640x266")
            vpixels.Items.Add("320x134")
            wide.Checked = False

            ' The croped flag makes the reset to 1920x802 happen only on the first check. That
            ' reset clears pixels and reopens the resolution controls so the user must confirm a
            ' cropped size.
            If croped = Nothing Then
                pixels = Nothing
                vpixels.Text = "1920x802"
                bpixels.Enabled = True
                vpixels.Enabled = True
                croped = 1

            End If
        Else
            ' Leaving crop restores the standard list and "Source", and clears pixels and croped,
            ' so a resolution has to be confirmed again.
            vpixels.Items.Clear()
            vpixels.Items.Add("Source")
            vpixels.Items.Add("1920x1080")
            vpixels.Items.Add("1440x1080")
            vpixels.Items.Add("1280x720")
            vpixels.Items.Add("1024x768")
            vpixels.Items.Add("854x480")
            vpixels.Items.Add("720x576")
            vpixels.Items.Add("640x360")
            vpixels.Items.Add("320x180")
            vpixels.Text = "Source"
            croped = Nothing
            bpixels.Enabled = True
            vpixels.Enabled = True
            pixels = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Lossless disables the bitrate and audio controls, unchecks two-pass and stores a fixed x264
    ''' argument fragment with qp 0.
    ''' </summary>
    Private Sub lossless_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lossless.CheckedChanged
        If lossless.Checked = True Then
            passages.Checked = False
            Button5.Enabled = False
            Button3.Enabled = False
            vdebit.Enabled = False
            vaudio.Enabled = False
            nocompression = " -c:v libx264 -preset veryslow -qp 0"
        Else
            ' Audio controls come back only while the timelapse control is disabled. Bitrate
            ' controls always come back.
            If Not timelapse.Enabled Then
                Button5.Enabled = True
                vaudio.Enabled = True
            End If
            Button3.Enabled = True
            vdebit.Enabled = True
            nocompression = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Automatic timing disables every manual frame-rate control, clears framerate and sets the
    ''' auto flag.
    ''' </summary>
    Private Sub autotime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles autotime.CheckedChanged
        If autotime.Checked = True Then
            resolution.Enabled = False
            h264.Enabled = False
            frame.Enabled = False
            fmin.Enabled = False
            fsec.Enabled = False
            Button6.Enabled = False
            Button7.Enabled = False
            framerate = Nothing
            auto = 1
        Else
            ' When unchecked, the manual controls reopen only if compression is set. In raw mode,
            ' raw_CheckedChanged manages them instead. This branch also disables the audio
            ' controls.
            If autotime.Checked = False And compression <> Nothing Then
                resolution.Enabled = True
                vaudio.Enabled = False
                Button5.Enabled = False
                h264.Enabled = True
                frame.Enabled = True
                fmin.Enabled = True
                fsec.Enabled = True
                Button6.Enabled = True
                Button7.Enabled = True
                auto = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking wide unchecks crop, so crop_CheckedChanged restores the standard resolution list.
    ''' </summary>
    Private Sub wide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wide.CheckedChanged
        If wide.Checked = True Then
            widescreen = 1
            crop.Checked = False
        Else
            widescreen = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Restores default values and clears the size, bitrate, audio and resolution fields. Mode
    ''' flags such as compression, pass and nocompression are left as they are.
    ''' </summary>
    Private Sub Reset1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Reset1.Click
        Button2.Enabled = True
        vsize.Enabled = True
        taille = Nothing
        vsize.Text = "Source"
        fsec.Text = "30"
        fmin.Text = "1"
        framerate = Nothing

        ' The frame-rate default of 25 is applied only when automatic timing is off, because
        ' autotime keeps those controls disabled.
        If autotime.Checked = False Then
            frame.Enabled = True
            frame.Text = "25"
            Button6.Enabled = True
        End If

        bpixels.Enabled = True

        ' Audio stays locked in Timelapse mode and in lossless mode.
        If Form1.ComboBox1.Text <> "Timelapse" AndAlso lossless.Checked = False Then
            Button5.Enabled = True
            vaudio.Enabled = True
        End If

        vpixels.Enabled = True
        debit = Nothing
        audio = Nothing
        pixels = Nothing
        jpgpixels = Nothing
        source = Nothing
        vpixels.Text = "Source"

        ' Bitrate 10000 and audio 320 are restored only outside lossless mode, where those
        ' controls are meant to stay disabled.
        If lossless.Checked = False Then
            vdebit.Enabled = True
            vdebit.Text = "10000"
            vaudio.Text = "320"

            Button3.Enabled = True
        End If
        bpixels.Enabled = True
        vpixels.Enabled = True
        ' Disables Button1, which applies a calculated bitrate, until a new calculation enables
        ' it.
        Button1.Enabled = False

    End Sub

    ''' <summary>
    ''' For a DVD rip, the drive must be known and its root must exist before in/out points can be
    ''' chosen.
    ''' </summary>
    Private Sub inandout_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles inandout.CheckedChanged
        If inandout.Checked = True Then
            If Form1.ComboBox1.Text = "DVD RIP" Then
                If Form1.drive = Nothing Or Form1.disk = Nothing Then
                    MessageBox.Show("Le lecteur vidéo n'est pas prêt", "Changement point d'entrée et de sortie", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Setting Checked to False re-enters this handler. The unchecked branch below
                    ' clears Form3's points and closes Form3, and Exit Sub then stops the outer
                    ' call.
                    inandout.Checked = False
                    Exit Sub
                Else
                    Me.Cursor = Cursors.WaitCursor
                    ' A missing drive path also unchecks the box, which again runs the clearing
                    ' branch through the recursive event.
                    If System.IO.Directory.Exists(Form1.drive) = False Then
                        inandout.Checked = False
                        MessageBox.Show("Insérez un DVD", "Aucun DVD", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Form1.closes()
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        End If

        If inandout.Checked = True Then
            ' Form3 opens only when no start point has been stored yet, so re-checking keeps
            ' existing points.
            If Form3.start1 = Nothing And Form3.start2 = Nothing And Form3.start3 = Nothing And Form3.start4 = Nothing Then
                Try
                    Form3.Show()
                    ' inout is set only if Form3.Show did not throw. When it throws, the message
                    ' shown names QuickTime Player.
                    inout = 1
                Catch ex As Exception
                    MessageBox.Show("Veuillez télécharger Quicktime Player", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Else
            ' Unchecking resets Form3's display to 00:00:00, clears every start and length value,
            ' and closes Form3.
            Form3.dmin.Text = "00"
            Form3.dsec.Text = "00"
            Form3.dframe.Text = "00"
            Form3.start1 = Nothing
            Form3.start2 = Nothing
            Form3.start3 = Nothing
            Form3.start4 = Nothing
            Form3.start = Nothing
            Form3.length1 = Nothing
            Form3.length2 = Nothing
            Form3.length3 = Nothing
            Form3.length4 = Nothing
            inout = Nothing
            Form3.Close()
        End If
    End Sub


    Private Sub fps_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fps.CheckedChanged
        If fps.Checked = True Then
            ' Stores a ready-made argument fragment with a trailing space, so it can be joined
            ' directly in front of later arguments.
            rate = "-r 25 "
        Else
            rate = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Checking prepares a bitrate calculation in Form4 for the first listed file. Timer1 disables
    ''' this checkbox while the list is empty.
    ''' </summary>
    Public Sub calcul_CheckedChanged(sender As Object, e As EventArgs) Handles calcul.CheckedChanged

        If calcul.Checked Then
            calc = 1
            Form4.TextBox1.Text = IO.Path.GetFileName(Form1.ListBox1.Items(0))
            Me.Cursor = Cursors.WaitCursor
            ' Form1.data runs before Form4's duration fields are set. Those fields are then filled
            ' from Form1.duree.
            Form1.data()
            Form1.boxencode.ForeColor = Color.DarkGray
            Form1.boxencode.Text = "Aucun fichier en cours d'encodage"
            Form4.Show()
            Me.Cursor = Cursors.Default
            If Form1.duree <> Nothing Then
                Dim timecode As String = Form1.duree
                ' Splits a duration in seconds. For example, 3725 gives secondes 5, minutes
                ' Int(62.08) Mod 60 = 2 and heures Int(1.03) = 1.
                Form4.secondes = Int(timecode) Mod 60
                Form4.minutes = Int(timecode / 60) Mod 60
                Form4.heures = Int(timecode / 3600)
            End If
        Else
            ' Unchecking closes Form4 and disables Button1 so that a stale result cannot be
            ' applied.
            calc = Nothing
            Button1.Enabled = False
            Form4.Close()
        End If
    End Sub

    ''' <summary>
    ''' Applies Form4's result as the bitrate. Button3 is enabled first because PerformClick only
    ''' raises Click on an enabled button, and audio is stored only if Button5 is still enabled.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        vdebit.Text = Form4.resultat
        Button1.Enabled = False
        Button3.Enabled = True
        Button3.PerformClick()
        Button5.PerformClick()
        ' Unchecking calcul runs calcul_CheckedChanged, which closes Form4 and disables Button1.
        calcul.Checked = False
    End Sub

    ''' <summary>
    ''' Polls to keep calcul disabled when the list is empty, in Timelapse mode, or when lossless is
    ''' checked.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Form1.ListBox1.Items.Count = 0 Or Form1.ComboBox1.Text = "Timelapse" Or lossless.Checked Then
            calcul.Enabled = False
        Else : calcul.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Enables the burned-in timecode boxes. Unchecking stops tctimer and clears the stored values.
    ''' </summary>
    Private Sub tcburn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcburn.CheckedChanged
        If tcburn.Checked = True Then

            btc1.Enabled = True
            btc2.Enabled = True
            btc3.Enabled = True
            btc4.Enabled = True
            btcbutton.Enabled = True

        Else
            tctimer.Stop()
            btc1.Enabled = False
            btc2.Enabled = False
            btc3.Enabled = False
            btc4.Enabled = False
            btimecode1 = Nothing
            btimecode2 = Nothing
            btimecode3 = Nothing
            btimecode4 = Nothing
            btcbutton.Enabled = False

        End If
    End Sub

    Private Sub btcbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btcbutton.Click
        ' On valid numeric input, the values are stored, the boxes are locked and tctimer starts.
        ' Otherwise the boxes revert to 10:00:00:00 and tcburn is unchecked, which clears the
        ' fields.
        If IsNumeric(btc1.Text) And IsNumeric(btc2.Text) And IsNumeric(btc3.Text) And IsNumeric(btc4.Text) Then
            btimecode1 = btc1.Text
            btimecode2 = btc2.Text
            btimecode3 = btc3.Text
            btimecode4 = btc4.Text
            btcbutton.Enabled = False
            btc1.Enabled = False
            btc2.Enabled = False
            btc3.Enabled = False
            btc4.Enabled = False
            tctimer.Start()

        Else
            btc1.Text = "10"
            btc2.Text = "00"
            btc3.Text = "00"
            btc4.Text = "00"
            tcburn.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Rewrites the burn-timecode boxes from the stored fields on every tick, so the display
    ''' matches what was confirmed.
    ''' </summary>
    Private Sub tctimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tctimer.Tick
        btc1.Text = btimecode1
        btc2.Text = btimecode2
        btc3.Text = btimecode3
        btc4.Text = btimecode4
    End Sub

    ''' <summary>
    ''' Previews a file in ffplay at the size chosen in vsize. The selected list item is used if
    ''' there is one, otherwise the first item.
    ''' </summary>
    Private Sub Panel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.Click
        If Form1.ListBox1.Items.Count = 0 Then Exit Sub
        Dim proc As New Process
        proc.StartInfo.CreateNoWindow = True
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        proc.StartInfo.RedirectStandardError = True
        proc.StartInfo.FileName = "FFMPEG\ffplay.exe"

        Dim tailleget As String

        ' "Source" adds nothing. A value such as "2:1" uses only its first part, giving " -vf
        ' scale=iw/2:ih/2". A value such as "1280x720" gives " -x 1280 -y 720 -vf scale=1280:720".
        If vsize.Text = "Source" Then
            tailleget = Nothing

        ElseIf vsize.Text.Contains(":") Then
            Dim a As String() = vsize.Text.Split(":")
            tailleget = " -vf scale=iw/" + a(0) + ":ih/" + a(0)
        Else
            Dim a As String() = vsize.Text.Split("x")
            tailleget = " -x " + a(0) + " -y " + a(1) + " -vf scale=" + a(0) + ":" + a(1)
        End If

        If Form1.ListBox1.SelectedItems.Count <> 0 Then
            proc.StartInfo.Arguments = "-i """ & Form1.ListBox1.SelectedItem & Chr(34) & tailleget
        Else
            proc.StartInfo.Arguments = "-i """ & Form1.ListBox1.Items(0) & Chr(34) & tailleget

        End If

        proc.Start()

        ' ReadToEnd blocks the UI thread until ffplay closes its error stream, so the form waits
        ' for the preview to end. If the output contains "Invalid data found", a read error naming
        ' the file is shown.
        Do
            Dim myStreamReader As System.IO.StreamReader = proc.StandardError
            Dim strErrors As String = myStreamReader.ReadToEnd
            If strErrors.Contains("Invalid data found") Then
                If Form1.ListBox1.SelectedItems.Count <> 0 Then
                    MessageBox.Show("Impossible de lire le fichier : " + IO.Path.GetFileName(Form1.ListBox1.SelectedItem), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else : MessageBox.Show("Impossible de lire le fichier : " + IO.Path.GetFileName(Form1.ListBox1.Items(0)), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Loop Until proc.HasExited
        proc.Dispose()
    End Sub

    ''' <summary>
    ''' Previews the file as it would be cropped, or at the chosen resolution when crop is off.
    ''' </summary>
    Private Sub Panel2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel2.Click
        If Form1.ListBox1.Items.Count = 0 Then Exit Sub
        Dim croptowrite As String
        Dim sortie As String
        Dim proc As Process
        Dim vpixelscut As String
        Dim sources As String
        ' This local variable hides the shared source field inside this method, so the shared flag
        ' is left unchanged.
        Dim source As String
        Dim readsource As System.IO.StreamReader

        If crop.Checked = True Then
            If Form1.ListBox1.SelectedItems.Count <> 0 Then
                sources = Form1.ListBox1.SelectedItem
            Else
                sources = Form1.ListBox1.Items(0)
            End If

            ' Points Form1's probe at the chosen file. Form1.data then supplies cropwidth,
            ' cropheight and croppixels.
            source = "-i " + Chr(34) + sources + Chr(34)
            Form1.objdata.StartInfo.Arguments = source
            Form1.data()
            ' For example, width 1920, height 800 and offset 140 give " -vf crop=1920:800:0:140",
            ' keeping the full width and cutting from 140 pixels down.
            croptowrite = " -vf crop=" + Form1.cropwidth + ":" + Form1.cropheight + ":0:" + Form1.croppixels
        Else
            croptowrite = Nothing
        End If

        proc = New Process()
        proc.StartInfo.CreateNoWindow = True
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        proc.StartInfo.RedirectStandardError = True
        proc.StartInfo.FileName = "FFMPEG\ffplay.exe"

        ' The window size comes from vpixels only when not cropping. For example, "1280x720" gives
        ' " -x 1280 -y 720".
        If vpixels.Text <> "Source" And crop.Checked = False Then
            ' This local array hides the shared pixels field, so the stored resolution is not
            ' modified.
            Dim pixels As String() = vpixels.Text.Split("x")
            vpixelscut = " -x " + pixels(0) + " -y " + pixels(1)
        Else
            vpixelscut = Nothing
        End If

        If Form1.ListBox1.SelectedItems.Count <> 0 Then
            proc.StartInfo.Arguments = "-i " & Chr(34) & Form1.ListBox1.SelectedItem & Chr(34) & vpixelscut & croptowrite
        Else
            proc.StartInfo.Arguments = "-i " & Chr(34) & Form1.ListBox1.Items(0) & Chr(34) & vpixelscut & croptowrite
        End If

        proc.Start()

        ' Blocks the same way as the first preview until ffplay's error stream closes, and reports
        ' unreadable files with the file name.
        Do
            readsource = proc.StandardError
            sortie = readsource.ReadToEnd
            If sortie.Contains("Invalid data found") Then
                If Form1.ListBox1.SelectedItems.Count <> 0 Then
                    MessageBox.Show("Impossible de lire le fichier : " + IO.Path.GetFileName(Form1.ListBox1.SelectedItem), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else : MessageBox.Show("Impossible de lire le fichier : " + IO.Path.GetFileName(Form1.ListBox1.Items(0)), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

        Loop Until proc.HasExited


    End Sub

    ''' <summary>
    ''' Both preview panels show the TV2 image while the pointer hovers and return to the TV image
    ''' when it leaves.
    ''' </summary>
    Private Sub Panel1_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.MouseHover
        Panel1.BackgroundImage = My.Resources.TV2
    End Sub

    Private Sub Panel1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.MouseLeave
        Panel1.BackgroundImage = My.Resources.TV
    End Sub

    Private Sub Panel2_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel2.MouseHover
        Panel2.BackgroundImage = My.Resources.TV2
    End Sub

    Private Sub Panel2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel2.MouseLeave
        Panel2.BackgroundImage = My.Resources.TV
    End Sub


End Class
End Namespace

' Collects encoding options for the conversion tool and publishes them as shared fields, read
' through the class name. Checkbox handlers keep options mutually exclusive by setting each
' other's Checked property, which fires the partner's handler in turn. Confirm buttons copy a
' control's text into a field and disable the controls, locking that value until Reset1 turns them
' back on. calcul and Timer1 fill the duration boxes and keep video bitrate and target size in
' step. Panel2 and Panel3 start ffplay to preview the first or selected file of Form1.ListBox1.
Namespace Shutter
Public Class Form2
    ''' <summary>
    ''' Options are stored as text; several of them act as flags, holding "1" when on and Nothing
    ''' when off.
    ''' </summary>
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
    Public Shared pass As String
    Public Shared croped As String
    Public Shared nocompression As String
    Public Shared auto As String
    Public Shared inout As String
    Public Shared source As String
    Public Shared rate As String
    Public Shared Newrate As String
    Public Shared calc As String
    Public Shared jpgpixels As String
    Public Shared widescreen As String
    ''' <summary>
    ''' True while the tcin checkbox is on; it is reset together with the four timecode fields.
    ''' </summary>
    Public Shared tcincheck As Boolean = False

    ''' <summary>
    ''' Duration parts written by calcul and shown in the h, min and sec boxes.
    ''' </summary>
    Public Shared heures As String
    Public Shared minutes As String
    Public Shared secondes As String

    ''' <summary>
    ''' Video format flags, each mirroring one Force checkbox.
    ''' </summary>
    Public Shared FProgressive As Boolean = False
    Public Shared FInterlace As Boolean = False
    Public Shared FDeinterlace As Boolean = False
    Public Shared FRGB As Boolean = False
    Public Shared FYUV As Boolean = False
    ''' <summary>
    ''' Field order: 1 stands for TFF and 0 for BFF, switched by FieldOrder_Click.
    ''' </summary>
    Public Shared FieldType As Integer = 1

    Private Sub form2_load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Scales the position and size by (dpisize + 1) / 96, and Int drops the fraction: at 143
        ' dpi the factor is 1.5, so X becomes 420 and the width 370.
        If Form1.dpisize <> 96 Then
            Me.Location = New Point(Int(280 * (Form1.dpisize + 1) / 96), 0)
            Me.Size = New Size(Int(247 * (Form1.dpisize + 1) / 96), Int(563 * (Form1.dpisize + 1) / 96))
        End If
        ' Starts collapsed at height 14. Advanced_MouseClick switches only between 14 and 119, so
        ' any other height would stop the toggle.
        Advanced.Size = New Size(235, 14)
        'tooltip de la page avec les formules
        Preview.SetToolTip(Panel2, "Prévisualisation")
        Preview.SetToolTip(Panel3, "Prévisualisation")
        Develop.SetToolTip(Advanced, "Cliquez pour développer")

    End Sub

    Private Sub H264OK_Click(sender As Object, e As EventArgs) Handles H264OK.Click
        ' source becomes "1" only when the untouched "Source" size is chosen, so later code can
        ' tell that no rescaling was asked for.
        If H264pixels.Text = "Source" Then
            source = 1
        Else
            source = Nothing
        End If
        pixels = H264pixels.Text
        debit = vdebit.Text
        audio = vaudio.Text
        ' Locks the size, rate, audio and duration inputs. Reset1 and the lossless and crop
        ' handlers re-enable them.
        H264OK.Enabled = False
        H264pixels.Enabled = False
        vdebit.Enabled = False
        vaudio.Enabled = False
        h.Enabled = False
        min.Enabled = False
        sec.Enabled = False
        t.Enabled = False
    End Sub

    Private Sub bpixels_Click(sender As Object, e As EventArgs) Handles bpixels.Click
        If vpixels.Text = "Source" Then
            source = 1
        Else
            source = Nothing
        End If
        jpgpixels = vpixels.Text
        bpixels.Enabled = False
        vpixels.Enabled = False
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' A non-numeric frame rate is silently ignored, and the box stays editable.
        If IsNumeric(frame.Text) Then
            framerate = frame.Text
            frame.Enabled = False
            Button6.Enabled = False
        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If IsNumeric(fmin.Text) And IsNumeric(fsec.Text) Then
            ' The locals sec and min hide the form's sec and min controls for the rest of this
            ' method.
            Dim sec As Integer = CInt(fsec.Text), min As Integer = CInt(fmin.Text), items As Integer = Form1.ListBox1.Items.Count
            ' The rate is the number of listed images over the wanted duration: 900 images over 1
            ' min 30 s give 10.
            framerate = items / (min * 60 + sec)
            ' Rounds up to a whole rate: 300 images over 90 s give 3.33, shown as 4.
            frame.Text = Math.Ceiling(framerate * 1) / 1
            frame.Enabled = True
            Button6.Enabled = True
            ' Commits the value through Button6_Click, so it goes through the same numeric check
            ' and locking.
            Button6.PerformClick()
        End If
    End Sub

    Private Sub TcOk_Click(sender As Object, e As EventArgs) Handles TcOk.Click
        ' All four parts must be numeric. Otherwise the boxes return to 10:00:00:00 and tc is
        ' unchecked, which clears the stored timecodes through tc_CheckedChanged.
        If IsNumeric(tc1.Text) And IsNumeric(tc2.Text) And IsNumeric(tc3.Text) And IsNumeric(tc4.Text) Then
            timecode1 = tc1.Text
            timecode2 = tc2.Text
            timecode3 = tc3.Text
            timecode4 = tc4.Text
            TcOk.Enabled = False
            tc1.Enabled = False
            tc2.Enabled = False
            tc3.Enabled = False
            tc4.Enabled = False
        Else
            tc1.Text = "10"
            tc2.Text = "00"
            tc3.Text = "00"
            tc4.Text = "00"
            tc.Checked = False
        End If
    End Sub

    Private Sub raw_CheckedChanged(sender As Object, e As EventArgs) Handles raw.CheckedChanged
        If raw.Checked Then
            resolution.Enabled = True
            framerate = Nothing
            compression = Nothing
            ' Unchecking compress re-enters compress_CheckedChanged, which sets raw checked again;
            ' raw is already checked, so no further event follows.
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
            ' In this branch, setting compress and autotime to checked fires their handlers.
            ' autotime_CheckedChanged then disables frame, fmin, fsec and both buttons again, so
            ' the Enabled = True lines above do not last.
            compression = 1
            wide.Enabled = True
            fmin.Enabled = True
            fsec.Enabled = True
            frame.Enabled = True
            Button7.Enabled = True
            Button6.Enabled = True
            compress.Checked = True
            autotime.Checked = True
            wide.Checked = True
        End If
    End Sub

    Private Sub compress_CheckedChanged(sender As Object, e As EventArgs) Handles compress.CheckedChanged
        If compress.Checked Then
            framerate = Nothing
            compression = 1
            ' compress and raw are exclusive; each handler flips the other checkbox.
            raw.Checked = False
            autotime.Enabled = True
        Else
            compression = Nothing
            raw.Checked = True
        End If
    End Sub

    Private Sub tc_CheckedChanged(sender As Object, e As EventArgs) Handles tc.CheckedChanged
        ' tc, tcin and ConvFPS exclude each other; checking one unchecks the other two.
        If tc.Checked Then
            ConvFPS.Checked = False
            tcin.Checked = False
            tc1.Enabled = True
            tc2.Enabled = True
            tc3.Enabled = True
            tc4.Enabled = True
            TcOk.Enabled = True
        Else
            TcOk.Enabled = False
            tc1.Enabled = False
            tc2.Enabled = False
            tc3.Enabled = False
            tc4.Enabled = False
            ' Clearing the timecode fields means a timecode entered earlier is dropped once tc is
            ' off.
            timecode1 = Nothing
            timecode2 = Nothing
            timecode3 = Nothing
            timecode4 = Nothing
        End If
    End Sub

    Private Sub passages_CheckedChanged(sender As Object, e As EventArgs) Handles passages.CheckedChanged
        If passages.Checked Then
            ' Two-pass and lossless exclude each other.
            lossless.Checked = False
            pass = 1
        Else
            pass = Nothing
        End If
    End Sub

    Private Sub crop_CheckedChanged(sender As Object, e As EventArgs) Handles crop.CheckedChanged
        If crop.Checked Then
            ' While cropping is on, the size list offers only cropped sizes and leaves out
            ' "Source".
            H264pixels.Items.Clear()
            H264pixels.Items.Add("1920x802")
            H264pixels.Items.Add("1280x536")
            H264pixels.Items.Add("854x356")
            H264pixels.Items.Add("640x266")
            H264pixels.Items.Add("320x134")
            ' Cropping and widescreen exclude each other; wide_CheckedChanged unchecks crop in
            ' turn.
            wide.Checked = False
            ' croped records that the cropped default size has been applied. It is cleared in the
            ' other branch, so each new activation chooses 1920x802 again and drops any confirmed
            ' size.
            If croped = Nothing Then
                pixels = Nothing
                H264pixels.Text = "1920x802"
                H264pixels.Enabled = True
                croped = 1
            End If
            H264OK.Enabled = True
        Else
            H264pixels.Items.Clear()
            H264pixels.Items.Add("Source")
            H264pixels.Items.Add("1920x1080")
            H264pixels.Items.Add("1440x1080")
            H264pixels.Items.Add("1280x720")
            H264pixels.Items.Add("1024x768")
            H264pixels.Items.Add("854x480")
            H264pixels.Items.Add("720x576")
            H264pixels.Items.Add("640x360")
            H264pixels.Items.Add("320x180")
            ' Leaving crop mode returns to the uncropped list with "Source" selected, and clears
            ' any confirmed size.
            H264pixels.Text = "Source"
            croped = Nothing
            H264pixels.Enabled = True
            pixels = Nothing
            H264OK.Enabled = True
        End If
    End Sub

    Private Sub lossless_CheckedChanged(sender As Object, e As EventArgs) Handles lossless.CheckedChanged
        If lossless.Checked Then
            passages.Checked = False
            H264OK.Enabled = False
            H264pixels.Enabled = False
            vdebit.Enabled = False
            vaudio.Enabled = False
            h.Enabled = False
            min.Enabled = False
            sec.Enabled = False
            t.Enabled = False
            ' Lossless mode replaces the size and bitrate settings with fixed x264 arguments at
            ' quantizer 0. The leading space lets the string be appended to a command line.
            nocompression = " -c:v libx264 -preset veryslow -qp 0"
        Else
            ' The Timelapse check here is followed by an unconditional re-enable of vaudio a few
            ' lines below.
            If Not timelapse.Enabled Then
                vaudio.Enabled = True
            End If
            H264OK.Enabled = True
            H264pixels.Enabled = True
            vdebit.Enabled = True
            vaudio.Enabled = True
            h.Enabled = True
            min.Enabled = True
            sec.Enabled = True
            t.Enabled = True
            ' Clearing nocompression turns the fixed lossless arguments off again.
            nocompression = Nothing
        End If
    End Sub

    Private Sub autotime_CheckedChanged(sender As Object, e As EventArgs) Handles autotime.CheckedChanged
        If autotime.Checked Then
            resolution.Visible = False
            h264.Visible = False
            frame.Enabled = False
            fmin.Enabled = False
            fsec.Enabled = False
            Button6.Enabled = False
            Button7.Enabled = False
            ' Automatic timing clears any frame rate set by hand and hides the manual panels.
            framerate = Nothing
            auto = 1
        Else
            ' The manual panels are restored only while compression is set. In raw mode
            ' raw_CheckedChanged has already arranged the controls.
            If Not autotime.Checked And Not compression = Nothing Then
                resolution.Visible = True
                vaudio.Enabled = False
                h264.Visible = True
                frame.Enabled = True
                fmin.Enabled = True
                fsec.Enabled = True
                Button6.Enabled = True
                Button7.Enabled = True
                auto = Nothing
            End If
        End If
    End Sub

    Private Sub wide_CheckedChanged(sender As Object, e As EventArgs) Handles wide.CheckedChanged
        If wide.Checked Then
            ' widescreen is a flag: "1" when on, Nothing when off.
            widescreen = 1
            crop.Checked = False
        Else
            widescreen = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Restores default values and unlocks inputs that the confirm buttons disabled: 25 fps, 1 min
    ''' 30 s, bitrate 5000, audio 256, size 2000.
    ''' </summary>
    Private Sub Reset1_Click(sender As Object, e As EventArgs) Handles Reset1.Click
        fsec.Text = "30"
        fmin.Text = "1"
        framerate = Nothing
        ' With automatic timing on, the frame-rate input stays locked.
        If Not autotime.Checked Then
            frame.Enabled = True
            frame.Text = "25"
            Button6.Enabled = True
        End If
        bpixels.Enabled = True
        ' Audio stays locked for timelapse work and in lossless mode.
        If Not Form1.ComboBox1.Text = "Timelapse" Then
            If Not lossless.Checked Then
                vaudio.Enabled = True
            End If
        End If
        vpixels.Enabled = True
        debit = Nothing
        audio = Nothing
        pixels = Nothing
        jpgpixels = Nothing
        source = Nothing
        vpixels.Text = "Source"
        H264pixels.Text = "Source"
        ' In lossless mode the size, bitrate and duration inputs stay disabled, as
        ' lossless_CheckedChanged left them.
        If Not lossless.Checked Then
            H264pixels.Enabled = True
            vdebit.Enabled = True
            vdebit.Text = "5000"
            vaudio.Text = "256"
            t.Text = "2000"
            H264OK.Enabled = True
            vaudio.Enabled = True
            h.Enabled = True
            min.Enabled = True
            sec.Enabled = True
            t.Enabled = True
        End If
        ' Unchecking crop refills the size list through crop_CheckedChanged.
        crop.Checked = False
        ComboBoxFPS.Text = "25"
        bpixels.Enabled = True
        vpixels.Enabled = True
        ForceInterlace.Checked = False
        ForceDeinterlace.Checked = False
        Force709.Checked = False
        ForceRGB.Checked = False
        fps.Checked = False
        ConvFPS.Checked = False
    End Sub

    Private Sub inandout_CheckedChanged(sender As Object, e As EventArgs) Handles inandout.CheckedChanged
        If inandout.Checked Then
            ' DVD rips need a known drive and disk first; otherwise the box is unchecked again.
            If Form1.ComboBox1.Text = "DVD RIP" Then
                If Form1.drive = Nothing Or Form1.disk = Nothing Then
                    MessageBox.Show("Le lecteur vidéo n'est pas prêt", "Changement point d'entrée et de sortie", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Setting Checked to False re-enters this handler and runs the clearing branch
                    ' before Exit Sub returns.
                    Me.inandout.Checked = False
                    Exit Sub
                End If
                Me.Cursor = Cursors.WaitCursor
                If Not IO.Directory.Exists(Form1.drive) Then
                    Me.inandout.Checked = False
                    MessageBox.Show("Insérez un DVD", "Aucun DVD", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Form1.closes()
                End If
            End If
            Me.Cursor = Cursors.Default
        End If
        If inandout.Checked Then
            ' Form3 opens only when no start point has been recorded yet, so checking again does
            ' not reopen it over an existing selection.
            If Form3.start1 = Nothing And Form3.start2 = Nothing And Form3.start3 = Nothing And Form3.start4 = Nothing Then
                Try
                    Form3.Show()
                    inout = 1
                Catch
                    ' Any exception thrown while showing Form3 is reported here, and inout stays
                    ' unset.
                    MessageBox.Show("Veuillez télécharger Quicktime Player", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Else
            ' Turning in/out off resets every start and length value in Form3 and closes it, so a
            ' later calcul falls back to the full file duration.
            Form3.dmin.Text = "00"
            Form3.dsec.Text = "00"
            Form3.dframe.Text = "00"
            Form3.start1 = Nothing
            Form3.start2 = Nothing
            Form3.start3 = Nothing
            Form3.start4 = Nothing
            Form3.length1 = Nothing
            Form3.length2 = Nothing
            Form3.length3 = Nothing
            Form3.length4 = Nothing
            inout = Nothing
            Form3.manuelinout = Nothing
            Form3.Close()
        End If
        ' For H.264 and H.265 with at least one file listed, turning in/out off recomputes the
        ' duration of the whole file.
        If (Form1.ComboBox1.Text = "H.264" And Not inandout.Checked And Form1.ListBox1.Items.Count > 0) Or (Form1.ComboBox1.Text = "H.265" And Not inandout.Checked And Form1.ListBox1.Items.Count > 0) Then
            calcul()
        End If
    End Sub

    Private Sub fps_CheckedChanged(sender As Object, e As EventArgs) Handles fps.CheckedChanged
        If fps.Checked Then
            ConvFPS.Checked = False
            ' Forces 25 fps. The trailing space lets the string be followed directly by the next
            ' argument.
            rate = "-r 25 "
        Else
            rate = Nothing
        End If
    End Sub

    Private Sub ConvFPS_CheckedChanged(sender As Object, e As EventArgs) Handles ConvFPS.CheckedChanged
        If ConvFPS.Checked Then
            tcin.Checked = False
            tc.Checked = False
            ComboBoxFPS.Enabled = True
            fps.Checked = False
            ' Takes the current combo value at once; ComboBoxFPS_SelectedIndexChanged keeps it in
            ' step afterwards.
            Newrate = ComboBoxFPS.Text
        Else
            ComboBoxFPS.Enabled = False
            Newrate = Nothing
        End If
    End Sub

    Private Sub ComboBoxFPS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxFPS.SelectedIndexChanged
        ' Changes matter only while conversion is on, so Newrate stays Nothing otherwise.
        If ConvFPS.Checked Then
            Newrate = ComboBoxFPS.Text
        End If
    End Sub

    Public Sub calcul()
        ' calc is "1" while Form1.data runs and "0" afterwards, so code that Form1.data reaches
        ' can tell the call came from here.
        calc = 1
        ' Always uses the first listed file; the caller checks that the list is not empty.
        CalculName.Text = IO.Path.GetFileName(Form1.ListBox1.Items(0))

        Me.Cursor = Cursors.WaitCursor
        Call Form1.data()
        Form1.boxencode.ForeColor = Color.DarkGray
        Form1.boxencode.Text = "Aucun fichier en cours d'encodage"
        Me.Cursor = Cursors.Default

        ' The probed duration is used unless manual in/out points are set. If neither applies, the
        ' boxes keep their old values.
        If Not Form1.duree = Nothing And Form3.manuelinout = Nothing Then
            Dim a As String = Form1.duree
            ' Splits seconds into h:m:s: 3725 s gives 3725 mod 60 = 5 s, Int(3725/60) = 62, mod 60
            ' = 2 min, and Int(3725/3600) = 1 h, so 1:02:05.
            secondes = Int(a) Mod 60
            minutes = Int(a / 60) Mod 60
            heures = Int(a / 3600)
            h.Text = heures
            min.Text = minutes
            sec.Text = secondes
        ElseIf Form3.manuelinout = 1 Then
            ' With manual in/out, the clip length chosen in Form3 is used instead of the file
            ' duration.
            secondes = Form3.length3
            minutes = Form3.length2
            heures = Form3.length1
            h.Text = heures
            min.Text = minutes
            sec.Text = secondes
        End If
        calc = 0
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Only the field the user is not editing is overwritten. Editing the size recomputes the
        ' bitrate, and editing the bitrate or audio recomputes the size.
        If t.Focused Then
            If IsNumeric(min.Text) And IsNumeric(h.Text) And IsNumeric(sec.Text) And IsNumeric(vaudio.Text) And IsNumeric(t.Text) Then
                Dim minute As Integer = CInt(min.Text), heure As Integer = CInt(h.Text), seconde As Integer = CInt(sec.Text), audio As Integer = CInt(vaudio.Text), taille As Integer = CInt(t.Text)
                ' The size is in megabytes and the rates in kbit/s; /8/1024 turns kbit into MB.
                ' For 2000 MB over 1 h 30 min (5400 s) with 256 kbit/s audio: (2000/5400 −
                ' 0.03125) × 8192 ≈ 2778 kbit/s of video.
                Dim debit As Double = ((taille / ((heure * 3600 + minute * 60 + seconde)) - (audio / 8 / 1024)) * 8 * 1024)
                ' The format has no decimal places, so the bitrate is rounded to a whole number.
                debit = Format(debit, "#0,000")
                vdebit.Text = debit
            End If
        ElseIf vdebit.Focused Or vaudio.Focused Then
            If IsNumeric(min.Text) And IsNumeric(h.Text) And IsNumeric(sec.Text) And IsNumeric(vaudio.Text) And IsNumeric(vdebit.Text) Then
                Dim minute As Integer = CInt(min.Text), heure As Integer = CInt(h.Text), seconde As Integer = CInt(sec.Text), audio As Integer = CInt(vaudio.Text), debit As Integer = CInt(vdebit.Text)
                ' The reverse of the above: (5000 + 256) kbit/s over 5400 s gives 5256/8192 × 5400
                ' ≈ 3465 MB, rounded by the conversion to Integer.
                Dim taille As Integer = (debit / 8 / 1024 + audio / 8 / 1024) * (heure * 3600 + minute * 60 + seconde)
                taille = Format(taille, "#0,000")
                t.Text = taille
            End If
        End If
        ' The duration and size inputs stay disabled without files, for timelapse, or when
        ' lossless. Otherwise they are enabled only while H264OK is, so a confirmed set stays
        ' locked.
        If (Form1.ListBox1.Items.Count = 0) Or (Form1.ComboBox1.Text = "Timelapse") Or (lossless.Checked = True) Then
            h.Enabled = False
            min.Enabled = False
            sec.Enabled = False
            t.Enabled = False
        Else
            If H264OK.Enabled = True Then
                h.Enabled = True
                min.Enabled = True
                sec.Enabled = True
                t.Enabled = True
            End If
        End If

    End Sub

    Private Sub tcin_CheckedChanged(sender As Object, e As EventArgs) Handles tcin.CheckedChanged
        ' tcin, tc and ConvFPS exclude each other.
        If tcin.Checked Then
            ConvFPS.Checked = False
            tc.Checked = False
            tcincheck = True
        Else
            ' Clears any stored timecode together with the flag, so none is left behind when tcin
            ' is turned off.
            timecode1 = Nothing
            timecode2 = Nothing
            timecode3 = Nothing
            timecode4 = Nothing
            tcincheck = False
        End If
    End Sub

    Private Sub Panel2_Click(sender As Object, e As EventArgs) Handles Panel2.Click
        If Form1.ListBox1.Items.Count > 0 Then
            Dim objdata As New Process
            Dim sr As IO.StreamReader, Line As String
            objdata.StartInfo.CreateNoWindow = True
            objdata.StartInfo.UseShellExecute = False
            objdata.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            objdata.StartInfo.RedirectStandardError = True
            objdata.StartInfo.FileName = "FFMPEG\ffplay.exe"
            ' vpixels takes two forms. "WxH" sets the ffplay window to W by H. "n:…" scales by
            ' 1/n, so "2:1" gives scale=iw/2:ih/2. Any other text previews at the source size.
            Dim pixell, pixelp, x, y As String
            If vpixels.Text.Contains("x") Then
                x = vpixels.Text
                Dim resultlength() As String = x.Split(New Char() {"x"c})
                pixell = resultlength(0)
                pixelp = resultlength(1)
                If IsNumeric(pixell) And IsNumeric(pixelp) Then
                    y = " -x " & pixell & " -y " & pixelp
                Else
                    y = Nothing
                End If
            ElseIf vpixels.Text.Contains(":") Then
                Dim resultdivision() As String = vpixels.Text.Split(New Char() {":"c})
                x = resultdivision(0)
                If IsNumeric(x) Then
                    y = " -vf scale=iw/" & x & ":ih/" & x
                Else
                    y = Nothing
                End If
            Else
                y = Nothing
            End If


            ' The selected file is previewed if there is one; otherwise the first file in the
            ' list.
            If Form1.ListBox1.SelectedItems.Count <> 0 Then
                objdata.StartInfo.Arguments = "-i " & Chr(34) & Form1.ListBox1.SelectedItem & Chr(34) & y
            Else
                objdata.StartInfo.Arguments = "-i " & Chr(34) & Form1.ListBox1.Items(0) & Chr(34) & y
            End If
            objdata.Start()
            ' ReadToEnd blocks until ffplay closes its error stream, so this handler waits for the
            ' preview to end. Error output containing "Invalid data found" is reported as an
            ' unreadable file.
            Do
                sr = objdata.StandardError
                Line = sr.ReadToEnd()
                If Line.Contains("Invalid data found") Then
                    If Form1.ListBox1.SelectedItems.Count <> 0 Then
                        MessageBox.Show("Impossible de lire le fichier : " & IO.Path.GetFileName(Form1.ListBox1.SelectedItem), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        MessageBox.Show("Impossible de lire le fichier : " & IO.Path.GetFileName(Form1.ListBox1.Items(0)), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Loop Until objdata.HasExited
        End If
    End Sub

    Private Sub Panel3_Click(sender As Object, e As EventArgs) Handles Panel3.Click
        If Form1.ListBox1.Items.Count > 0 Then
            Dim objdata As New Process
            Dim sr As IO.StreamReader, Line As String

            Dim pixel, crops As String

            ' For a cropped preview the file is probed again through Form1.data, which supplies
            ' cropwidth, cropheight and croppixels. The filter is built as
            ' crop=width:height:0:croppixels, with the x offset fixed at 0.
            If crop.Checked Then
                Dim carree, file As String
                If Form1.ListBox1.SelectedItems.Count <> 0 Then
                    file = Form1.ListBox1.SelectedItem
                Else
                    file = Form1.ListBox1.Items(0)
                End If
                carree = "-i " & Chr(34) & file & Chr(34)
                Form1.objdata.StartInfo.Arguments = carree
                Form1.data()
                crops = " -vf crop=" + Form1.cropwidth + ":" + Form1.cropheight + ":0:" + Form1.croppixels
            Else
                crops = Nothing
            End If
            objdata.StartInfo.CreateNoWindow = True
            objdata.StartInfo.UseShellExecute = False
            objdata.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            objdata.StartInfo.RedirectStandardError = True
            objdata.StartInfo.FileName = "FFMPEG\ffplay.exe"

            ' A "WxH" window size is used only without cropping and when both parts are numeric.
            ' The Length check prevents an index error on text without an "x".
            If Not H264pixels.Text = "Source" And Not crop.Checked Then
                Dim resu() As String = H264pixels.Text.Split(New Char() {"x"c})
                If resu.Length > 1 AndAlso IsNumeric(resu(0)) AndAlso IsNumeric(resu(1)) Then
                    pixel = " -x " & resu(0) & " -y " & resu(1)
                Else
                    pixel = Nothing
                End If
            Else
                pixel = Nothing
            End If

            ' Size and crop options follow the quoted input path; either may be empty.
            If Form1.ListBox1.SelectedItems.Count <> 0 Then
                objdata.StartInfo.Arguments = "-i " & Chr(34) & Form1.ListBox1.SelectedItem & Chr(34) & pixel & crops
            Else
                objdata.StartInfo.Arguments = "-i " & Chr(34) & Form1.ListBox1.Items(0) & Chr(34) & pixel & crops
            End If
            objdata.Start()
            Do
                sr = objdata.StandardError
                Line = sr.ReadToEnd()
                If Line.Contains("Invalid data found") Then
                    If Form1.ListBox1.SelectedItems.Count <> 0 Then
                        MessageBox.Show("Impossible de lire le fichier : " & IO.Path.GetFileName(Form1.ListBox1.SelectedItem), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        MessageBox.Show("Impossible de lire le fichier : " & IO.Path.GetFileName(Form1.ListBox1.Items(0)), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Loop Until objdata.HasExited
        End If
    End Sub
    '/////////////BOUTON SUR GRAPHISME/////////////

    Private Sub Panel2_MouseHover(sender As Object, e As EventArgs) Handles Panel2.MouseHover
        ' Swaps the preview button image on hover and back on leave.
        Panel2.BackgroundImage = My.Resources.TV2
    End Sub

    Private Sub Panel2_MouseLeave(sender As Object, e As EventArgs) Handles Panel2.MouseLeave
        Panel2.BackgroundImage = My.Resources.TV
    End Sub

    Private Sub Panel3_MouseHover(sender As Object, e As EventArgs) Handles Panel3.MouseHover
        Panel3.BackgroundImage = My.Resources.TV2
    End Sub

    Private Sub Panel3_MouseLeave(sender As Object, e As EventArgs) Handles Panel3.MouseLeave
        Panel3.BackgroundImage = My.Resources.TV
    End Sub

    Private Sub Advanced_MouseClick(sender As Object, e As MouseEventArgs) Handles Advanced.MouseClick
        ' Toggles the advanced panel between collapsed (14) and expanded (119). The "click to
        ' expand" tooltip is active only while the panel is collapsed.
        If Advanced.Size.Height = 14 Then
            Advanced.Size = New Size(235, 119)
            Develop.Active = False
        ElseIf Advanced.Size.Height = 119 Then
            Advanced.Size = New Size(235, 14)
            Develop.Active = True
        End If

    End Sub

    Private Sub Force709_CheckedChanged(sender As Object, e As EventArgs) Handles Force709.CheckedChanged
        ' Forced YUV and forced RGB exclude each other.
        If Force709.Checked Then
            ForceRGB.Checked = False
            FYUV = True
        Else
            FYUV = False
        End If
    End Sub

    Private Sub ForceRGB_CheckedChanged(sender As Object, e As EventArgs) Handles ForceRGB.CheckedChanged
        If ForceRGB.Checked Then
            Force709.Checked = False
            FRGB = True
        Else
            FRGB = False
        End If
    End Sub

    Private Sub ForceDeinterlace_CheckedChanged(sender As Object, e As EventArgs) Handles ForceDeinterlace.CheckedChanged
        ' Deinterlacing implies progressive output: it checks ForceProgressive and unchecks
        ' ForceInterlace.
        If ForceDeinterlace.Checked Then
            ForceInterlace.Checked = False
            ForceProgressive.Checked = True
            FDeinterlace = True
        Else
            FDeinterlace = False
        End If
    End Sub

    Private Sub ForceInterlace_CheckedChanged(sender As Object, e As EventArgs) Handles ForceInterlace.CheckedChanged
        If ForceInterlace.Checked Then
            ' Forcing interlace unchecks both deinterlace and progressive.
            ForceDeinterlace.Checked = False
            ForceProgressive.Checked = False
            FInterlace = True
        Else
            FInterlace = False
        End If
    End Sub

    Private Sub ForceProgressive_CheckedChanged(sender As Object, e As EventArgs) Handles ForceProgressive.CheckedChanged
        If ForceProgressive.Checked Then
            ForceInterlace.Checked = False
            FProgressive = True
        Else
            FProgressive = False
            ' Unchecking progressive also drops deinterlace, so deinterlace is never left on
            ' without progressive.
            If ForceDeinterlace.Checked Then
                ForceDeinterlace.Checked = False
            End If
        End If
    End Sub

    Private Sub FieldOrder_Click(sender As Object, e As EventArgs) Handles FieldOrder.Click
        ' The button cycles TFF and BFF, with FieldType 1 and 0. Any other label leaves both
        ' unchanged.
        If FieldOrder.Text = "TFF" Then
            FieldOrder.Text = "BFF"
            FieldType = 0
        ElseIf FieldOrder.Text = "BFF" Then
            FieldOrder.Text = "TFF"
            FieldType = 1
        End If
    End Sub

End Class
End Namespace

' Lets the user mark an in point and, optionally, an out point on a video with two player
' controls, then turns them into seek and length strings for the command line. QTplayer drives the
' in point and QTplayer2 the out point. The text of play and play2 ("Lire", "Pause", "Reprendre")
' acts as the playback state that the two timers and the handlers test. Timerglobal keeps layout,
' source path and sliders in step, and Timer1 refreshes the time fields while playing. OK_Click,
' or ok() before a screenshot, writes the Shared start* and length* strings that other forms read.
Imports System.IO

Namespace Shutter
Public Class Form3
    Dim timeHour As Int32
    Dim timeSec As Int32
    Dim timeMin As Int32
    Dim dpi As String
    Dim newsize As Integer
    Dim iCapture As Integer
    Dim QTwidth, QTheight As Integer

    ''' <summary>
    ''' Shared, so the values outlive the form instance and other classes can read them.
    ''' start1–start4 hold hh, mm, ss and milliseconds of the seek point; start holds a ready " -ss"
    ''' argument. length1–length4 hold the clip length the same way. Nothing means "not set", which
    ''' FormClosed tests.
    ''' </summary>
    Public Shared start1, start2, start3, start4, start, length1, length2, length3, length4, manuelinout As String
    ''' <summary>
    ''' Read into total4 as the frame part of the total duration when manual mode fills the totals
    ''' from Form1.duree.
    ''' </summary>
    Public Shared frameend As Integer
    Public Shared index As Integer = 1

    ''' <summary>
    ''' Fond is the 52-pixel header strip that Timerglobal_Tick resizes. Sending it to the back
    ''' keeps the caption buttons drawn on top of it.
    ''' </summary>
    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.icon
        Me.AcceptButton = Button1
        Me.Size = New System.Drawing.Size(440, 482)
        Fond.SendToBack()

    End Sub

    ''' <summary>
    ''' In "Montage" mode every showing starts from a clean selection, because reset also clears the
    ''' Shared start/length strings left by the previous clip.
    ''' </summary>
    Private Sub Form3_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        If Form1.ComboBox1.Text = "Montage" Then
            reset.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Unlocks the in-point fields and the two mode checkboxes, and clears every Shared
    ''' start/length value so no stale range survives. Unchecking sortie also runs
    ''' sortie_CheckedChanged, which hides the out player.
    ''' </summary>
    Private Sub reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reset.Click
        dh.Enabled = True
        dmin.Enabled = True
        dsec.Enabled = True
        dframe.Enabled = True
        sortie.Checked = False
        manuel.Checked = False
        sortie.Enabled = True
        manuel.Enabled = True

        start1 = Nothing
        start2 = Nothing
        start3 = Nothing
        start4 = Nothing
        length1 = Nothing
        length2 = Nothing
        length3 = Nothing
        length4 = Nothing
        Button1.Enabled = True
        TrackBar2.Enabled = False
    End Sub

    Private Sub Form3_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        ' Make sure that the user dropped something that can be handled by this application.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Then make sure the drag and drop effects allow it to be copied or moved, not just linked.
            e.Effect = DragDropEffects.All
        Else
            ' If the type is not handled by this application then do not allow dragging.
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub Form3_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        ' Extract the data from the drop as an array of filenames.
        Dim filePaths() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        ' Label2 is kept equal to the list's item count after each add. Other handlers compare
        ' Label2 with 0 to decide whether a file is loaded.
        Dim i As Integer
        ' Loop through the array and add the files to the list.
        For i = 0 To filePaths.Length - 1
            Form1.ListBox1.Items.Add(filePaths(i))
            Form1.Label2.Text = Form1.ListBox1.Items.Count
        Next i
    End Sub
    Private Sub form3_FormClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.FormClosed

        ' When no in point and no length were ever set, Form2's inandout box is turned off so no
        ' empty range is applied.
        If start1 = Nothing And start2 = Nothing And start3 = Nothing And start4 = Nothing And length1 = Nothing And length2 = Nothing And length3 = Nothing And length4 = Nothing Then
            Form2.inandout.Checked = False
        End If

        ' Deletes the folder holding Form1.ProxyFile with all its contents. Any exception,
        ' including a missing folder, is swallowed so closing still proceeds.
        Try
            My.Computer.FileSystem.DeleteDirectory(Path.GetFullPath(Form1.ProxyFile).Substring(0, Form1.ProxyFile.LastIndexOf("\")) & "\", FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try

        Fullscreen.Close()
    End Sub

    ''' <summary>
    ''' play.Text is the state machine: "Lire" → "Pause" → "Reprendre" → "Pause" … Only the "Lire"
    ''' branch loads the file. Every handler that steps frames sets "Reprendre", so the next click
    ''' resumes.
    ''' </summary>
    Private Sub play_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles play.Click
        Fullscreen.QTplayerClone1.Visible = True
        Fullscreen.QTplayerClone2.Visible = False
        ' Each player handler shows the Fullscreen clone that mirrors the player being driven.
        If play.Text = "Lire" Then
            Dim unite As String

            ' Scales the label to the screen DPI. At dpisize 144 the size becomes Int(119·1.5)=178
            ' by Int(40·1.5)=60 pixels.
            If Form1.dpisize <> 96 Then
                durée.Size = New Size(Int(119 * Form1.dpisize / 96), Int(40 * Form1.dpisize / 96))
            Else
                durée.Size = New Size(119, 40)
            End If

            total1.Visible = False
            total2.Visible = False
            total3.Visible = False
            total4.Visible = False
            total1.Enabled = False
            total2.Enabled = False
            total3.Enabled = False
            total4.Enabled = False
            ' A file must be listed, or DVD mode selected, before a URL is loaded. Both players
            ' get the same source so the out player can later seek within it.
            If Form1.Label2.Text <> 0 Or Form1.ComboBox1.Text = "DVD RIP" Then
                Try
                    QTplayer.URL = TextBox1.Text
                    QTplayer2.URL = TextBox1.Text
                    QTplayer.Movie.Play()
                Catch
                    unite = MessageBox.Show("Impossible de lire fichier" & vbCrLf & _
"" & vbCrLf & _
                        "Cliquez sur OUI pour CONVERTIR le fichier" & vbCrLf & _
                        "Cliquez sur NON pour utiliser le mode MANUEL", "Problème de lecture", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    ' 6 is DialogResult.Yes. Yes starts the background proxy conversion through
                    ' Form1 and hides this form. No leaves the form open in the manual mode
                    ' suggested by the message.
                    If unite = 6 Then
                        Form1.comboxbox()
                        Form1.ProxyConvert.RunWorkerAsync()
                        Me.Hide()
                    End If
                    Exit Sub
                End Try

            End If

            ' A second Play attempt, so a source that fails now, including one never loaded above,
            ' ends here before the time fields are shown.
            Try
                QTplayer.Movie.Play()
            Catch
                MessageBox.Show("Impossible de lire fichier" & vbCrLf & _
"Utilisez le mode manuel", "Problème de lecture", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            Screenshot.Enabled = True
            fh.Visible = True
            h.Visible = True
            fmin.Visible = True
            min.Visible = True
            fsec.Visible = True
            sec.Visible = True
            fframe.Visible = True
            i.Visible = True
            play.Text = "Pause"
        ElseIf play.Text = "Pause" Then
            QTplayer.Movie.Pause()
            play.Text = "Reprendre"
        ElseIf play.Text = "Reprendre" Then
            QTplayer.Movie.Play()
            play.Text = "Pause"
        End If
    End Sub
    Private Sub play2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles play2.Click
        Fullscreen.QTplayerClone1.Visible = False
        Fullscreen.QTplayerClone2.Visible = True
        ' On first use the out player starts from the in player's position, so the out point can't
        ' default to the start of the movie.
        If play2.Text = "Lire" Then
            If QTplayer2.Movie.Time = 0 Then
                QTplayer2.Movie.Time = QTplayer.Movie.Time
            End If
            QTplayer2.Movie.Play()
            play2.Text = "Pause"
        ElseIf play2.Text = "Pause" Then
            ' After pausing it advances one frame through suivante2, then returns to "Lire" so the
            ' next click plays again.
            QTplayer2.Movie.Pause()
            suivante2.PerformClick()
            play2.Text = "Lire"
        End If
    End Sub
    ''' <summary>
    ''' Unchecking sortie hides the out player through its CheckedChanged handler. The stop calls
    ''' are wrapped because the Movie objects may not exist yet.
    ''' </summary>
    Private Sub arret_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles arret.Click
        sortie.Checked = False
        Try
            QTplayer.Movie.Stop()
            QTplayer2.Movie.Stop()
        Catch

        End Try
        Screenshot.Enabled = False
        fh.Visible = False
        h.Visible = False
        fmin.Visible = False
        min.Visible = False
        fsec.Visible = False
        sec.Visible = False
        fframe.Visible = False
        i.Visible = False
        play.Text = "Lire"
        play2.Text = "Lire"
        TrackBar1.Value = 0
        ' An empty URL makes Timerglobal_Tick treat the player as unloaded until play is clicked
        ' again.
        QTplayer.URL = ""
    End Sub
    Private Sub arret2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles arret2.Click
        QTplayer2.Movie.Stop()
        play2.Text = "Lire"
        sortie.Checked = False
    End Sub
    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll

        Fullscreen.QTplayerClone1.Visible = True
        Fullscreen.QTplayerClone2.Visible = False
        ' Seeking needs a loaded movie (Time ≠ 0) that is playing or paused. One slider step is
        ' 10000 movie time units, matching the Maximum of Duration/10000 that Timerglobal_Tick
        ' sets.
        If QTplayer.Movie.Time <> 0 AndAlso (play.Text = "Pause" Or play.Text = "Reprendre") Then
            QTplayer.Movie.Time = TrackBar1.Value * 10000
        End If
    End Sub
    Private Sub TrackBar2_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar2.Scroll
        Fullscreen.QTplayerClone1.Visible = False
        Fullscreen.QTplayerClone2.Visible = True
        If play.Text = "Pause" Or play.Text = "Reprendre" Then
            ' The out player is moved only once the main movie has started. The out-point fields
            ' are recomputed from the slider even when it hasn't.
            QTplayer2.Movie.Time = TrackBar2.Value * 10000
        End If
        ' tempsfin() first writes the full duration, then the lines below overwrite it with the
        ' slider position. With TimeScale 600 and value 12 that is 120000/600 = 200 s → 00:03:20,
        ' frame 200·25 Mod 25 = 00.
        If QTplayer.Movie.Duration <> 0 Then
            tempsfin()
            If Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale / 3600) Mod 60 < 10 Then
                sh.Text = "0" & Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale / 3600) Mod 60
            Else
                sh.Text = Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale / 3600) Mod 60
            End If
            If Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale / 60) Mod 60 < 10 Then
                smin.Text = "0" & Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale / 60) Mod 60
            Else
                smin.Text = Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale / 60) Mod 60
            End If
            If Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale) Mod 60 < 10 Then
                ssec.Text = "0" & Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale) Mod 60
            Else
                ssec.Text = Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale) Mod 60
            End If
            ' Frames assume 25 per second, so seconds ×25 Mod 25 is the frame within the current
            ' second.
            If Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale * 25) Mod 25 < 10 Then
                sframe.Text = "0" & Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale * 25) Mod 25
            Else
                sframe.Text = Int(TrackBar2.Value * 10000 / QTplayer.Movie.TimeScale * 25) Mod 25
            End If
        End If
    End Sub
    ''' <summary>
    ''' Left and Right step the in player, Up and Down step the out player. Returning True consumes
    ''' the key so a focused control doesn't also act on it.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Left
                précédente.PerformClick()
            Case Keys.Right
                suivante.PerformClick()
            Case Keys.Up
                suivante2.PerformClick()
            Case Keys.Down
                précédente2.PerformClick()
            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Frame stepping leaves the movie still, so play.Text becomes "Reprendre" and the next click
    ''' on play resumes.
    ''' </summary>
    Private Sub suivante_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles suivante.Click
        Fullscreen.QTplayerClone1.Visible = True
        Fullscreen.QTplayerClone2.Visible = False
        QTplayer.Movie.StepFwd()
        play.Text = "Reprendre"
    End Sub
    Private Sub précédente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles précédente.Click
        Fullscreen.QTplayerClone1.Visible = True
        Fullscreen.QTplayerClone2.Visible = False
        QTplayer.Movie.StepRev()
        play.Text = "Reprendre"
    End Sub
    Private Sub suivante2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles suivante2.Click
        Fullscreen.QTplayerClone1.Visible = False
        Fullscreen.QTplayerClone2.Visible = True
        ' play2.Text is left as is here because play2_Click calls this while pausing and sets
        ' "Lire" itself.
        QTplayer2.Movie.StepFwd()
    End Sub

    Private Sub précédente2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles précédente2.Click
        Fullscreen.QTplayerClone1.Visible = False
        Fullscreen.QTplayerClone2.Visible = True
        QTplayer2.Movie.StepRev()
        play2.Text = "Lire"
    End Sub
    ''' <summary>
    ''' Copies the in player's current position into dh:dmin:dsec:dframe, but only when all four
    ''' already hold numbers. The return value is always 0.
    ''' </summary>
    Function frame() As String
        If IsNumeric(dh.Text) And IsNumeric(dmin.Text) And IsNumeric(dsec.Text) And IsNumeric(dframe.Text) Then
            ' Time/TimeScale is seconds. The frame is Time divided by a 1/25-second tick, Mod 25.
            ' With TimeScale 600 and Time 39072: 65.12 s → 00:01:05, 39072/24 = 1628 Mod 25 = 3.
            Dim temp As String = CStr(QTplayer.Movie.Time / QTplayer.Movie.TimeScale)
            Dim iframeend = CInt(QTplayer.Movie.Time / (QTplayer.Movie.TimeScale / 25) Mod 25)
            If dsec.Text < 10 Then
                dsec.Text = "0" & Int(temp) Mod 60
            Else
                dsec.Text = Int(temp) Mod 60
            End If
            If dmin.Text < 10 Then
                dmin.Text = "0" & Int(temp / 60) Mod 60
            Else
                dmin.Text = Int(temp / 60) Mod 60
            End If
            If dh.Text < 10 Then
                dh.Text = "0" & Int(temp / 3600) Mod 60
            Else
                dh.Text = Int(temp / 3600) Mod 60
            End If
            If dframe.Text < 10 Then
                dframe.Text = "0" & iframeend
            Else
                dframe.Text = iframeend
            End If
            ' CInt can round a remainder such as 24.6 up to 25. That is shown as frame 00 of the
            ' next second, and the numeric string in dsec is incremented by 1.
            If dframe.Text = 25 Then
                dframe.Text = "00"
                dsec.Text += 1
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Same calculation as frame() for QTplayer2, filling the out-point fields. It uses QTplayer's
    ''' TimeScale because both players show the same file.
    ''' </summary>
    Function frameout() As String
        If IsNumeric(sh.Text) And IsNumeric(smin.Text) And IsNumeric(ssec.Text) And IsNumeric(sframe.Text) Then
            Dim temp As String = CStr(QTplayer2.Movie.Time / QTplayer.Movie.TimeScale)
            Dim iframeend = CInt(QTplayer2.Movie.Time / (QTplayer.Movie.TimeScale / 25) Mod 25)
            If ssec.Text < 10 Then
                ssec.Text = "0" & Int(temp) Mod 60
            Else
                ssec.Text = Int(temp) Mod 60
            End If
            If smin.Text < 10 Then
                smin.Text = "0" & Int(temp / 60) Mod 60
            Else
                smin.Text = Int(temp / 60) Mod 60
            End If
            If sh.Text < 10 Then
                sh.Text = "0" & Int(temp / 3600) Mod 60
            Else
                sh.Text = Int(temp / 3600) Mod 60
            End If
            If sframe.Text < 10 Then
                sframe.Text = "0" & iframeend
            Else
                sframe.Text = iframeend
            End If
            If sframe.Text = 25 Then
                sframe.Text = "00"
                ssec.Text += 1
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Writes the whole movie duration into the out-point fields. It serves as the default out
    ''' point when sortie is unchecked.
    ''' </summary>
    Function tempsfin()
        Dim temp As String = CStr(QTplayer.Movie.Duration / QTplayer.Movie.TimeScale)
        Dim iframeend = CInt(QTplayer.Movie.Duration / (QTplayer.Movie.TimeScale / 25) Mod 25)
        If ssec.Text < 10 Then
            ssec.Text = "0" & Int(temp) Mod 60
        Else
            ssec.Text = Int(temp) Mod 60
        End If
        If smin.Text < 10 Then
            smin.Text = "0" & Int(temp / 60) Mod 60
        Else
            smin.Text = Int(temp / 60) Mod 60
        End If
        If sh.Text < 10 Then
            sh.Text = "0" & Int(temp / 3600) Mod 60
        Else
            sh.Text = Int(temp / 3600) Mod 60
        End If
        If sframe.Text < 10 Then
            sframe.Text = "0" & iframeend
        Else
            sframe.Text = iframeend
        End If
        If sframe.Text = 25 Then
            sframe.Text = "00"
            ssec.Text += 1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Computes out minus in as a clip length in fh:fmin:fsec:fframe, with 0.04 s per frame.
    ''' Without a checked, numeric out point the movie's end is used. Example: in 00:01:05 frame 10
    ''' = 65.4 s, out 00:02:00 frame 0 = 120 s → 54.6 s → 00:00:54, frame 1365 Mod 25 = 15.
    ''' </summary>
    Function tempsfinal() As String
        Dim temp3 As String = CStr(QTplayer.Movie.Duration / QTplayer.Movie.TimeScale)
        Dim iframeend As Integer = QTplayer.Movie.Duration / (QTplayer.Movie.TimeScale / 25) Mod 25
        Dim tempdebut As String
        If IsNumeric(dh.Text) And IsNumeric(dmin.Text) And IsNumeric(dsec.Text) And IsNumeric(dframe.Text) Then
            tempdebut = (dh.Text * 3600) + (dmin.Text * 60) + (dsec.Text) + (dframe.Text * 0.04)
        Else
            tempdebut = Nothing
        End If
        Dim tempfin As String
        If sortie.Checked And IsNumeric(sh.Text) And IsNumeric(smin.Text) And IsNumeric(ssec.Text) And IsNumeric(sframe.Text) Then
            tempfin = (sh.Text * 3600) + (smin.Text * 60) + (ssec.Text) + (sframe.Text * 0.04)
        Else
            tempfin = Int(temp3) + (iframeend * 0.04)
        End If
        Dim total As String = tempfin - tempdebut
        Dim frame As Integer = total * 25 Mod 25
        Dim temp As String = total
        fsec.Text = Int(temp) Mod 60
        fmin.Text = Int(temp / 60) Mod 60
        fh.Text = Int(temp / 3600) Mod 60
        fframe.Text = frame
        If fframe.Text = 25 Then
            fframe.Text = "00"
            fsec.Text += 1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Shows the resize cursor when the mouse is within 20 pixels of the right edge and below the
    ''' 52-pixel header. Form3_MouseDown and Form3_MouseMove rely on that cursor to resize.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim Point = Control.MousePosition
        If Point.X - Me.Location.X > Me.Size.Width - 20 And Control.MousePosition.Y - Me.Location.Y > 52 Then
            Me.Cursor = Cursors.SizeNWSE
        Else
            Me.Cursor = Cursors.Default
        End If
        ' Frame stepping is allowed only while a movie is playing or paused.
        If play.Text = "Pause" Or play.Text = "Reprendre" Then
            suivante.Enabled = True
            précédente.Enabled = True

            If dh.Text <> Nothing And dmin.Text <> Nothing And dsec.Text <> Nothing And dframe.Text <> Nothing And sh.Text <> Nothing And smin.Text <> Nothing And ssec.Text <> Nothing And sframe.Text <> Nothing Then
                tempsfinal()
            End If

            ' Live tracking of the in and out fields runs only before validation (Button1 still
            ' enabled) and outside manual mode. Without an explicit out point the duration is
            ' shown as the out time.
            If Button1.Enabled = True And manuel.Checked = False Then
                If sortie.Checked And Form1.ComboBox1.Text <> "DVD RIP" Then
                    frameout()
                End If
                frame()
                tempsfinal()
                If sortie.Checked = False Then
                    tempsfin()
                End If
            End If
        Else
            suivante.Enabled = False
            précédente.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Validates the range and locks the fields. The start branch moves the seek point back 10 s so
    ''' that the coarse position start1–start4 plus the fixed " -ss 00:00:10.000" adds up to the
    ''' marked time.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If dh.Enabled = True And dmin.Enabled = True And dsec.Enabled = True And dframe.Enabled = True Then
            Dim a, b, c As Integer
            Dim d As Integer
            a = dh.Text
            b = dmin.Text
            c = dsec.Text
            ' Frames become milliseconds at 40 ms per frame (25 fps). Frame 10 → 400.
            d = CInt(dframe.Text * 40)
            ' Example 00:01:05 frame 10: b>0 and c<10, so b=0 and c=55, giving start1–4
            ' "00","00","55","400" plus a 10 s offset. When a=0, b=0 and c<10 there is no room to
            ' go back, so the start strings are cleared and start carries the exact time, e.g. "
            ' -ss 00:00:05.120".
            If a > 0 And b = 0 And c < 10 Then
                a = a - 1
                b = 59
                c = 50 + dsec.Text
                start = " -ss 00:00:10.000"
            ElseIf b > 0 And c < 10 Then
                b = b - 1
                c = 50 + dsec.Text
                start = " -ss 00:00:10.000"
            ElseIf c < 10 Then
                start1 = Nothing
                start2 = Nothing
                start3 = Nothing
                start4 = Nothing
                start = " -ss " & a.ToString("00") & ":" & b.ToString("00") & ":" & c.ToString("00") & "." & d.ToString("000")
            ElseIf c >= 10 Then
                c = c - 10
                start = " -ss 00:00:10.000"
            End If

            If c > 10 Or start = " -ss 00:00:10.000" Then
                start1 = a.ToString("00")
                start2 = b.ToString("00")
                start3 = c.ToString("00")
                start4 = d.ToString("000")
            End If

            ' With an out point, the length comes from the fields tempsfinal() filled, with frames
            ' turned into milliseconds and single digits padded to two.
            If sortie.Checked Then
                Dim g As String
                Dim h As Integer
                g = fsec.Text
                h = CInt(fframe.Text * 40)
                If fh.Text < 10 Then
                    length1 = "0" & fh.Text
                Else
                    length1 = fh.Text
                End If
                If fmin.Text < 10 Then
                    length2 = "0" & fmin.Text
                Else
                    length2 = fmin.Text
                End If
                If g < 10 Then
                    length3 = "0" & g
                Else
                    length3 = g
                End If
                length4 = h.ToString("000")
            ElseIf manuel.Checked = True And play.Text = "Lire" Then
                If total1.Text * 3600 + total2.Text * 60 + total3.Text <> Form1.duree Then
                    Dim totalframes As Integer
                    length1 = total1.Text
                    length2 = total2.Text
                    length3 = total3.Text
                    totalframes = total4.Text * 40
                    length4 = totalframes.ToString("000")
                End If
            Else
                length1 = Nothing
                length2 = Nothing
                length3 = Nothing
                length4 = Nothing
            End If

            dh.Enabled = False
            dmin.Enabled = False
            dsec.Enabled = False
            dframe.Enabled = False
            sh.Enabled = False
            smin.Enabled = False
            ssec.Enabled = False
            sframe.Enabled = False

            total1.Enabled = False
            total2.Enabled = False
            total3.Enabled = False
            total4.Enabled = False

            Button1.Enabled = False

            ' In manual mode during playback, seeks the in player to the typed in time (seconds ×
            ' TimeScale) and recomputes the length.
            If manuel.Checked = True And IsNumeric(dh.Text) And IsNumeric(dmin.Text) And IsNumeric(dsec.Text) And IsNumeric(dframe.Text) And play.Text <> "Lire" Then
                Dim qtte As String
                qtte = QTplayer.Movie.Duration
                QTplayer.Movie.Time = ((dh.Text * 3600) + (dmin.Text * 60) + (dsec.Text) + (dframe.Text * 0.04)) * QTplayer.Movie.TimeScale
                tempsfinal()
            End If

            If manuel.Checked = True And IsNumeric(sh.Text) And IsNumeric(smin.Text) And IsNumeric(ssec.Text) And IsNumeric(sframe.Text) And play.Text <> "Lire" And sortie.Checked Then
                Dim qtte As String
                qtte = QTplayer.Movie.Duration
                QTplayer2.Movie.Time = ((sh.Text * 3600) + (smin.Text * 60) + (ssec.Text) + (sframe.Text * 0.04)) * QTplayer.Movie.TimeScale
            End If

            ' After validation the mode checkboxes and the out slider stay locked until reset
            ' re-enables them.
            manuel.Enabled = False
            sortie.Enabled = False
            TrackBar2.Enabled = False
        End If
        ' In "Montage" the form closes at once. FormClosed then checks whether any range was set.
        If Form1.ComboBox1.Text = "Montage" Then
            Close()
        End If
        ' For H.264/H.265, re-runs Form2's calcul handler so it can take the new range into
        ' account.
        If Form1.ComboBox1.Text = "H.264" Or Form1.ComboBox1.Text = "H.265" Then
            If Form2.calcul.Checked Then Form2.calcul_CheckedChanged(Form2.calcul, EventArgs.Empty)
        End If

    End Sub

    ''' <summary>
    ''' Runs layout and playback bookkeeping on every tick. The window has no standard frame, so the
    ''' header, the buttons and the players are placed here rather than through anchors.
    ''' </summary>
    Private Sub Timerglobal_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timerglobal.Tick
        Fond.Size = New Size(Size.Width, 52)
        ' Above 600 pixels of width, the second set of caption buttons replaces the first.
        If Size.Width > 600 Then
            Quit.Visible = False
            Maximize.Visible = False
            Reduce.Visible = False
            Quit2.Visible = True
            Maximize2.Visible = True
            Reduce2.Visible = True
        Else
            Quit.Visible = True
            Maximize.Visible = True
            Reduce.Visible = True
            Quit2.Visible = False
            Maximize2.Visible = False
            Reduce2.Visible = False
        End If
        play.Location = New System.Drawing.Point((QTplayer.Location.X + QTplayer.Size.Width) / 2 - 93, QTplayer.Location.Y + QTplayer.Size.Height + 6)
        précédente.Location = New System.Drawing.Point(play.Location.X + play.Size.Width + 6, play.Location.Y)
        suivante.Location = New System.Drawing.Point(précédente.Location.X + précédente.Size.Width + 6, play.Location.Y)
        arret.Location = New System.Drawing.Point(suivante.Location.X + suivante.Size.Width + 6, play.Location.Y)

        ' With an out point the two players sit side by side, each QTwidth−18 wide, using the
        ' sizes Form3_Resize computes. Otherwise the single player fills the window below the
        ' header.
        If sortie.Checked Then
            play2.Location = New System.Drawing.Point(QTplayer2.Location.X + QTplayer2.Size.Width / 2 - 97, play.Location.Y)
            précédente2.Location = New System.Drawing.Point(play2.Location.X + play2.Size.Width + 6, play.Location.Y)
            suivante2.Location = New System.Drawing.Point(précédente2.Location.X + précédente2.Size.Width + 6, play.Location.Y)
            arret2.Location = New System.Drawing.Point(suivante2.Location.X + suivante2.Size.Width + 6, play.Location.Y)
            QTplayer.Size = New System.Drawing.Size(QTwidth - 18, QTheight)
            QTplayer2.Size = New System.Drawing.Size(QTwidth - 18, QTheight)
            QTplayer.Location = New System.Drawing.Point(9, Size.Height / 6.5)
            QTplayer2.Location = New System.Drawing.Point(QTplayer.Location.X + QTwidth, QTplayer.Location.Y)
        Else
            QTplayer.Location = New System.Drawing.Point(9, 71)
            QTplayer.Size = New System.Drawing.Size(Size.Width - 18, Size.Height - 245)
        End If
        Full.Enabled = Screenshot.Enabled.ToString()

        ' The source comes from Montage.ToRead, from the VIDEO_TS folder of Form1.drive in "DVD
        ' RIP", or from the first listed file. With none of these the players are stopped.
        Dim proxy As String
        If Form1.ComboBox1.Text = "Montage" Then
            TextBox1.Text = Montage.ToRead

        ElseIf Form1.ComboBox1.Text = "DVD RIP" Then
            proxy = Form1.drive & "VIDEO_TS"
            TextBox1.Text = proxy & "\VTS_01_0.IFO"
        ElseIf Form1.ListBox1.Items.Count <> 0 Then
            TextBox1.Text = Form1.ListBox1.Items.Item(0)
        Else
            TextBox1.Text = Nothing
            arret.PerformClick()
        End If
        ' Enables the slider and duration label only when a source is playing or paused. When
        ' stopped, fields stay editable only in manual mode.
        If Form1.Label2.Text <> 0 And play.Text <> "Lire" Then
            duration.Visible = True
            reset.Enabled = True
            TrackBar1.Enabled = True
        ElseIf Form1.ComboBox1.Text = "DVD RIP" And play.Text <> "Lire" Then
            reset.Enabled = True
            TrackBar1.Enabled = True
        Else
            duration.Visible = False
            sortie.Enabled = False
            TrackBar1.Enabled = False
            reset.Enabled = True
            If manuel.Checked = False Then
                dh.Enabled = False
                dmin.Enabled = False
                dsec.Enabled = False
                dframe.Enabled = False
                sh.Enabled = False
                smin.Enabled = False
                ssec.Enabled = False
                sframe.Enabled = False
                reset.Enabled = False
            End If
        End If
        If Form1.Label2.Text <> 0 And Button1.Enabled = True And play.Text <> "Lire" Then
            dh.Enabled = True
            dmin.Enabled = True
            dsec.Enabled = True
            dframe.Enabled = True
            sortie.Enabled = True
            manuel.Enabled = True
        End If
        If Form1.ComboBox1.Text = "DVD RIP" And Button1.Enabled = True And play.Text <> "Lire" Then
            dh.Enabled = True
            dmin.Enabled = True
            dsec.Enabled = True
            dframe.Enabled = True
            sortie.Enabled = True
            manuel.Enabled = True
        End If

        ' Slider ranges are Duration/10000. A Duration of 720000 gives 72 steps, which the Scroll
        ' handlers multiply back by 10000.
        If play.Text = "Pause" Or play.Text = "Reprendre" Then
            With TrackBar1
                .Minimum = 0
                .Maximum = CInt(QTplayer.Movie.Duration / 10000)
            End With
            With TrackBar2
                .Maximum = CInt(QTplayer.Movie.Duration / 10000)
                .Minimum = 0
            End With
            ' Reaching the end resets play to "Lire" so the next click reloads and plays again.
            If QTplayer.Movie.Time = QTplayer.Movie.Duration Then
                play.Text = "Lire"

            Else
                TrackBar1.Value = CInt(QTplayer.Movie.Time / 10000)
            End If
            Dim secondsec As String
            Dim secondmin As String
            Dim minsec As String
            Dim minmin As String
            Try
                ' The label reads "mm:ss/mm:ss" for elapsed time and length. Minutes are not
                ' wrapped at 60. Any error shows 00:00/00:00.
                Dim temp As String = CStr(QTplayer.Movie.Time / QTplayer.Movie.TimeScale)
                secondsec = Int(temp) Mod 60
                secondmin = Int(temp / 60)
                If secondsec < 10 Then
                    secondsec = "0" & Int(temp) Mod 60
                End If
                If secondmin < 10 Then
                    secondmin = "0" & Int(temp / 60)
                End If
                Dim tempmax As String = CStr(QTplayer.Movie.Duration / QTplayer.Movie.TimeScale)
                minsec = Int(tempmax) Mod 60
                minmin = Int(tempmax / 60)
                If minsec < 10 Then
                    minsec = "0" & Int(tempmax) Mod 60
                End If
                If minmin < 10 Then
                    minmin = "0" & Int(tempmax / 60)
                End If
                duration.Text = secondmin & ":" & secondsec & "/" & minmin & ":" & minsec
            Catch
                duration.Text = "00:00/00:00"
            End Try
            Try
                ' Both players follow the volume control scaled by 1/10.
                QTplayer.Movie.AudioVolume() = volume.Value / 10
                QTplayer2.Movie.AudioVolume() = volume.Value / 10
            Catch

            End Try
        End If

        ' When the out player reaches the end it pauses and jumps back to the slider's position,
        ' so the marked out point is kept.
        If play2.Text = "Pause" Then
            If QTplayer2.Movie.Time = Int(QTplayer.Movie.Duration) Or QTplayer2.Movie.Time > Int(QTplayer.Movie.Duration) Then
                QTplayer2.Movie.Pause()
                QTplayer2.Movie.Time = TrackBar2.Value * 10000
                play2.Text = "Lire"
            Else
                TrackBar2.Value = CInt(QTplayer2.Movie.Time / 10000)
            End If
        End If


        ' At or past the end, play and step-forward on the out player are disabled. Without an out
        ' point the slider is pinned to its maximum, the movie's end.
        If sortie.Checked Then
            If QTplayer2.Movie.Time = Int(QTplayer.Movie.Duration) Or QTplayer2.Movie.Time > Int(QTplayer.Movie.Duration) Then
                play2.Enabled = False
                suivante2.Enabled = False
            Else
                play2.Enabled = True
                suivante2.Enabled = True
            End If
        Else
            TrackBar2.Value = TrackBar2.Maximum
        End If

    End Sub

    ''' <summary>
    ''' Checking loads the source into QTplayer2 at the movie's end and shows its controls, except
    ''' in "DVD RIP", where only the fields are enabled. Unchecking hides them. Both paths reset the
    ''' out fields to the full duration.
    ''' </summary>
    Private Sub sortie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sortie.CheckedChanged
        If sortie.Checked Then
            TrackBar2.Enabled = True
            sh.Enabled = True
            smin.Enabled = True
            ssec.Enabled = True
            sframe.Enabled = True
            tempsfin()
            If Form1.ComboBox1.Text <> "DVD RIP" Then
                QTplayer2.URL = TextBox1.Text
                TrackBar2.Value = TrackBar2.Maximum
                QTplayer2.Movie.Time = TrackBar2.Value * 10000
                QTplayer2.Visible = True
                play2.Visible = True
                précédente2.Visible = True
                suivante2.Visible = True
                arret2.Visible = True
            End If
        Else
            QTplayer2.Visible = False
            play2.Visible = False
            précédente2.Visible = False
            suivante2.Visible = False
            arret2.Visible = False
            TrackBar2.Enabled = False
            sh.Enabled = False
            smin.Enabled = False
            ssec.Enabled = False
            sframe.Enabled = False
            tempsfin()
        End If
    End Sub

    ''' <summary>
    ''' Three cases: checked while playing pauses and unlocks the in fields; checked while stopped
    ''' reads the duration through Form1 and shows the editable totals; anything else, unchecking
    ''' included, hides the totals.
    ''' </summary>
    Private Sub manuel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles manuel.CheckedChanged
        If manuel.Checked And play.Text = "Pause" Then
            manuelinout = Nothing
            QTplayer.Movie.Pause()
            play.Text = "Reprendre"
            dh.Enabled = True
            dmin.Enabled = True
            dsec.Enabled = True
            dframe.Enabled = True
        Else
            If manuel.Checked And play.Text = "Lire" Then
                If Form1.ListBox1.Items.Count > 0 Then
                    ' calc and manuelinout mark manual mode for Form2 and other readers. The else
                    ' branch clears both.
                    Form2.calc = 1
                    manuelinout = 1
                    Cursor = Cursors.WaitCursor
                    Form1.data()
                    Form1.boxencode.Text = "Aucun fichier en cours d'encodage"
                    Cursor = Cursors.Default
                    ' Splits Form1.duree seconds into the totals. 3725 s → 01:02:05, with the
                    ' frame part taken from frameend. Hours are not wrapped.
                    If Form1.duree <> Nothing Then
                        Dim unite2 As String
                        unite2 = Form1.duree
                        total4.Text = frameend.ToString("00")
                        If (Int(unite2) Mod 60) < 10 Then
                            total3.Text = "0" & (Int(unite2) Mod 60)
                        Else
                            total3.Text = Int(unite2) Mod 60
                        End If
                        If Int(unite2 / 60) Mod 60 < 10 Then
                            total2.Text = "0" & Int(unite2 / 60) Mod 60
                        Else
                            total2.Text = Int(unite2 / 60) Mod 60
                        End If
                        If Int(unite2 / 3600) < 10 Then
                            total1.Text = "0" & Int(unite2 / 3600)
                        Else
                            total1.Text = Int(unite2 / 3600)
                        End If
                    End If
                End If
                If Form1.dpisize <> 96 Then
                    durée.Size = New Size(Int(104 * Form1.dpisize / 96), Int(40 * Form1.dpisize / 96))
                Else
                    durée.Size = New Size(104, 40)
                End If

                Screenshot.Enabled = True
                dh.Enabled = True
                dmin.Enabled = True
                dsec.Enabled = True
                dframe.Enabled = True
                total1.Visible = True
                total2.Visible = True
                total3.Visible = True
                total4.Visible = True
                total1.Enabled = True
                total2.Enabled = True
                total3.Enabled = True
                total4.Enabled = True
            Else
                Screenshot.Enabled = True
                Form2.calc = Nothing
                manuelinout = Nothing
                If Form1.dpisize <> 96 Then
                    durée.Size = New Size(Int(119 * Form1.dpisize / 96), Int(40 * Form1.dpisize / 96))
                Else
                    durée.Size = New Size(119, 40)
                End If
                total1.Visible = False

                total2.Visible = False
                total3.Visible = False
                total4.Visible = False
            End If
        End If
    End Sub

    Private Sub FullScreen_Click(sender As Object, e As EventArgs) Handles Full.Click
        Fullscreen.Show()
    End Sub

    ''' <summary>
    ''' Same range computation as OK_Click, but it leaves the fields and buttons unlocked.
    ''' Capture_Click calls it so the screenshot uses the current in point. The return value is
    ''' always 0.
    ''' </summary>
    Function ok()
        If dh.Enabled = True And dmin.Enabled = True And dsec.Enabled = True And dframe.Enabled = True Then
            Dim a, b, c As Integer
            Dim d As Integer
            a = dh.Text
            b = dmin.Text
            c = dsec.Text
            d = CInt(dframe.Text * 40)
            If a > 0 And b = 0 And c < 10 Then
                a = a - 1
                b = 59
                c = 50 + dsec.Text
                start = " -ss 00:00:10.000"
            ElseIf b > 0 And c < 10 Then
                b = b - 1
                c = 50 + dsec.Text
                start = " -ss 00:00:10.000"
            ElseIf c < 10 Then
                start1 = Nothing
                start2 = Nothing
                start3 = Nothing
                start4 = Nothing
                start = " -ss " & a.ToString("00") & ":" & b.ToString("00") & ":" & c.ToString("00") & "." & d.ToString("000")
            ElseIf c >= 10 Then
                c = c - 10
                start = " -ss 00:00:10.000"
            End If

            If c > 10 Or start = " -ss 00:00:10.000" Then
                start1 = a.ToString("00")
                start2 = b.ToString("00")
                start3 = c.ToString("00")
                start4 = d.ToString("000")
            End If

            If sortie.Checked Then
                Dim g As String
                Dim h As Integer
                g = fsec.Text
                h = CInt(fframe.Text * 40)
                If fh.Text < 10 Then
                    length1 = "0" & fh.Text
                Else
                    length1 = fh.Text
                End If
                If fmin.Text < 10 Then
                    length2 = "0" & fmin.Text
                Else
                    length2 = fmin.Text
                End If
                If g < 10 Then
                    length3 = "0" & g
                Else
                    length3 = g
                End If
                length4 = h.ToString("000")
            ElseIf manuel.Checked = True And play.Text = "Lire" Then
                If total1.Text * 3600 + total2.Text * 60 + total3.Text <> Form1.duree Then
                    Dim totalframes As Integer
                    length1 = total1.Text
                    length2 = total2.Text
                    length3 = total3.Text
                    totalframes = total4.Text * 40
                    length4 = totalframes.ToString("000")
                End If
            Else
                length1 = Nothing
                length2 = Nothing
                length3 = Nothing
                length4 = Nothing
            End If


            If manuel.Checked = True And IsNumeric(dh.Text) And IsNumeric(dmin.Text) And IsNumeric(dsec.Text) And IsNumeric(dframe.Text) And play.Text <> "Lire" Then
                Dim qtte As String
                qtte = QTplayer.Movie.Duration
                QTplayer.Movie.Time = ((dh.Text * 3600) + (dmin.Text * 60) + (dsec.Text) + (dframe.Text * 0.04)) * QTplayer.Movie.TimeScale
                tempsfinal()
            End If

            If manuel.Checked = True And IsNumeric(sh.Text) And IsNumeric(smin.Text) And IsNumeric(ssec.Text) And IsNumeric(sframe.Text) And play.Text <> "Lire" And sortie.Checked Then
                Dim qtte As String
                qtte = QTplayer.Movie.Duration
                QTplayer2.Movie.Time = ((sh.Text * 3600) + (smin.Text * 60) + (ssec.Text) + (sframe.Text * 0.04)) * QTplayer.Movie.TimeScale
            End If
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Each click raises iCapture, so captures get the names name_1.jpg, name_2.jpg … while this
    ''' form instance lives. The frame is first written into a hidden temp subfolder of the
    ''' destination.
    ''' </summary>
    Private Sub Capture_Click(sender As Object, e As EventArgs) Handles Screenshot.Click
        Dim video As String = TextBox1.Text
        Dim fullpath, fullpath2, tempo, pp, svp2, entrelacement As String
        iCapture = iCapture + 1
        ok()

        ' The destination is Form1.dest when CheckBox3 is checked. Otherwise it is the video's own
        ' folder, which is then written back into dest.
        If Form1.CheckBox3.Checked Then
            pp = Form1.dest.Text
        Else
            pp = Path.GetDirectoryName(video)
            Form1.dest.Text = pp
        End If

        Dim fileinfo = Path.GetFileName(video)
        Dim DirInfo As DirectoryInfo = New DirectoryInfo(pp)
        DirInfo.CreateSubdirectory("temp")
        Dim temppath = pp & "\temp\"
        Dim temp1 As DirectoryInfo = New DirectoryInfo(temppath)
        temp1.Attributes = FileAttributes.Hidden
        fullpath2 = temppath & fileinfo & ".jpg"
        Dim filename As String = System.IO.Path.GetFileNameWithoutExtension(fileinfo)
        fullpath = pp & "\" & filename & "_" & iCapture & ".jpg"
        ' svp2 & ".jpg" names the same file as fullpath2, so the move below picks up exactly what
        ' the process wrote.
        svp2 = pp & "\temp\" & fileinfo

        ' For interlaced sources a yadif deinterlace filter is added, using Form1.tff as its
        ' field-order value.
        If Form1.entrelace = 1 Then
            entrelacement = " -filter:v yadif=0:" & Form1.tff & ":0"
        Else : entrelacement = Nothing
        End If
        Form1.inoutfunction()

        ' Arguments in ffmpeg syntax: Form1.inpoint goes before -i, start after it, and one MJPEG
        ' frame without audio is written, overwriting any existing file.
        tempo = " -threads 8" & Form1.inpoint & " -i " & Chr(34) & video & Chr(34) & start & entrelacement & " -vcodec mjpeg -vframes 1 -an -f rawvideo -y " & Chr(34) & svp2 & ".jpg" & Chr(34)

        Try
            Form1.objProcess.StartInfo.Arguments = tempo
            Form1.start()
            My.Computer.FileSystem.MoveFile(fullpath2, fullpath, True)
            ' An empty output file means no frame was produced, so it is removed instead of left
            ' behind.
            If My.Computer.FileSystem.GetFileInfo(fullpath).Length = 0 Then
                My.Computer.FileSystem.DeleteFile(fullpath)
            End If
        Catch
            MessageBox.Show("Le fichier n'a pas pu être traité", "Problème d'encodage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs after both success and failure so the hidden temp folder doesn't remain.
        My.Computer.FileSystem.DeleteDirectory(temppath, FileIO.DeleteDirectoryOption.DeleteAllContents)
    End Sub

    Private Sub Quit_Click(sender As Object, e As EventArgs) Handles Quit.Click, Quit2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Quit and Quit2 are the two size-dependent copies of the same button, so both images change
    ''' together. Maximize and Reduce follow the same pattern.
    ''' </summary>
    Private Sub Quit_MouseHover(sender As Object, e As EventArgs) Handles Quit.MouseHover, Quit2.MouseHover
        Quit.BackgroundImage = My.Resources.quit
        Quit2.BackgroundImage = My.Resources.quit
    End Sub

    Private Sub Quit_MouseLeave(sender As Object, e As EventArgs) Handles Quit.MouseLeave, Quit2.MouseLeave
        Quit.BackgroundImage = My.Resources.quit2
        Quit2.BackgroundImage = My.Resources.quit2
    End Sub

    Private Sub Quit_MouseDown(sender As Object, e As MouseEventArgs) Handles Quit.MouseDown, Quit2.MouseDown
        Quit.BackgroundImage = My.Resources.quit3
        Quit2.BackgroundImage = My.Resources.quit3
    End Sub

    ''' <summary>
    ''' Toggles between the primary screen's size less 40 pixels of height at (0,0) and the minimum
    ''' size placed at a third of the screen.
    ''' </summary>
    Private Sub Maximize_Click(sender As Object, e As EventArgs) Handles Maximize.Click, Maximize2.Click
        If Me.Size.Width < Screen.PrimaryScreen.Bounds.Width And Me.Size.Height < Screen.PrimaryScreen.Bounds.Height - 40 Then
            Me.Location = New System.Drawing.Point(0, 0)
            Me.Size = New System.Drawing.Size(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height - 40)
        Else
            Me.Location = New System.Drawing.Point(Screen.PrimaryScreen.Bounds.Width / 3, Screen.PrimaryScreen.Bounds.Height / 3)
            Me.Size = Me.MinimumSize
        End If
    End Sub
    Private Sub Maximize_MouseHover(sender As Object, e As EventArgs) Handles Maximize.MouseHover, Maximize2.MouseHover
        Maximize.BackgroundImage = My.Resources.max
        Maximize2.BackgroundImage = My.Resources.max
    End Sub
    Private Sub Maximize_MouseLeave(sender As Object, e As EventArgs) Handles Maximize.MouseLeave, Maximize2.MouseLeave
        Maximize.BackgroundImage = My.Resources.max2
        Maximize2.BackgroundImage = My.Resources.max2
    End Sub
    Private Sub Maximize_MouseDown(sender As Object, e As MouseEventArgs) Handles Maximize.MouseDown, Maximize2.MouseDown
        Maximize.BackgroundImage = My.Resources.max3
        Maximize2.BackgroundImage = My.Resources.max3
    End Sub

    Private Sub Reduce_Click(sender As Object, e As EventArgs) Handles Reduce.Click, Reduce2.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub Reduce_MouseHover(sender As Object, e As EventArgs) Handles Reduce.MouseHover, Reduce2.MouseHover
        Reduce.BackgroundImage = My.Resources.reduce
        Reduce2.BackgroundImage = My.Resources.reduce
    End Sub
    Private Sub Reduce_MouseLeave(sender As Object, e As EventArgs) Handles Reduce.MouseLeave, Reduce2.MouseLeave
        Reduce.BackgroundImage = My.Resources.reduce2
        Reduce2.BackgroundImage = My.Resources.reduce2
    End Sub

    Private Sub Reduce_MouseDown(sender As Object, e As MouseEventArgs) Handles Reduce.MouseDown, Reduce2.MouseDown
        Reduce.BackgroundImage = My.Resources.reduce3
        Reduce2.BackgroundImage = My.Resources.reduce3
    End Sub

    ''' <summary>
    ''' Double-clicking the header does the same toggle as the Maximize buttons.
    ''' </summary>
    Private Sub Panel1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Fond.MouseDoubleClick, Panel1.MouseDoubleClick
        If Me.Size.Width < Screen.PrimaryScreen.Bounds.Width And Me.Size.Height < Screen.PrimaryScreen.Bounds.Height - 40 Then
            Me.Location = New System.Drawing.Point(0, 0)
            Me.Size = New System.Drawing.Size(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height - 40)
        Else
            Me.Location = New System.Drawing.Point(Screen.PrimaryScreen.Bounds.Width / 3, Screen.PrimaryScreen.Bounds.Height / 3)
            Me.Size = Me.MinimumSize
        End If
    End Sub

    ''' <summary>
    ''' drag is shared by moving (header) and resizing (form edge). mousex and mousey hold the
    ''' cursor's offset inside the window at the moment the button is pressed.
    ''' </summary>
    Dim drag As Boolean
    Dim mousex As Integer
    Dim mousey As Integer

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Fond.MouseDown, Panel1.MouseDown
        drag = True                        'Sets drag to true
        mousex = Windows.Forms.Cursor.Position.X - Me.Left 'Sets variable mousex(integer) as current X position of the cursor on the screan minus the X position of the form.
        mousey = Windows.Forms.Cursor.Position.Y - Me.Top  'Sets variable mousey(integer) as current Y position of the cursor on the screan minus the Y position of the form.
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Fond.MouseMove, Panel1.MouseMove
        If drag Then                       'If drag is true then
            Me.Top = Windows.Forms.Cursor.Position.Y - mousey  'Sets the position of the form (movement of the form) to the current Y position of the cursor minus the value of variable mousey.
            Me.Left = Windows.Forms.Cursor.Position.X - mousex 'Sets the position of the form (movement of the form) to the current X position of the cursor minus the value of variable mousex.
        End If
    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Fond.MouseUp, Panel1.MouseUp
        drag = False
    End Sub

    ''' <summary>
    ''' Resizing starts only when Timer1_Tick has already set the resize cursor near the right edge.
    ''' </summary>
    Private Sub Form3_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If Me.Cursor = Cursors.SizeNWSE Then
            drag = True
        End If
    End Sub

    Private Sub Form3_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        drag = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Form3_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If Me.Cursor = Cursors.SizeNWSE And drag = True Then
            ' e.X and e.Y are relative to the form, so the pointer position becomes the new width
            ' and height.
            Me.Size = New System.Drawing.Size(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Half the width and 1/2.3 of the height size each player in the split view. A 1000×690 window
    ''' gives 500×300.
    ''' </summary>
    Private Sub Form3_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        QTwidth = Me.Size.Width / 2
        QTheight = Me.Size.Height / 2.3
    End Sub

End Class
End Namespace

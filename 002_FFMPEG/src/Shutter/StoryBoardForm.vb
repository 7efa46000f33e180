' Builds a storyboard of scene shots and saves it. Analyse resets the list, turns the tolerance
' choice into the shared sensibility string and starts Form1's Scene background worker. Timer1
' then polls the shared timecode and the thumbnails folder, adding one row and image each time the
' timecode changes, while the process in Form1.objProcess is suspended around the read. Once the
' save button is enabled, the timer fills the last row's duration from the shared duration and
' sets ended. The Delete key merges shots into a neighbour, and save writes an EDL file, a text
' script and copies of the thumbnails.
Namespace Shutter
Public Class StoryBoardForm

    ''' <summary>
    ''' Latest shot timecode as colon-separated text; Timer1 treats every change of this value as a
    ''' new shot. Nothing in this class gives it a value other than Nothing.
    ''' </summary>
    Public Shared timecode As String = Nothing
    ''' <summary>
    ''' Timer1 does its polling work only while this is False; it sets it True on cancel and after
    ''' the last row's duration is written.
    ''' </summary>
    Public Shared ended As Boolean = True
    ''' <summary>
    ''' Timecode seen on the previous tick, kept so that a change in timecode is noticed once.
    ''' </summary>
    Private tc As String = Nothing
    Private count As String = Nothing
    ''' <summary>
    ''' Text from "0" to "1", set from the tolerance choice: the higher the tolerance, the lower the
    ''' value.
    ''' </summary>
    Public Shared sensibility As String
    ''' <summary>
    ''' Read by Timer1 as "hh:mm:ss.fraction" text, then overwritten with the whole number of
    ''' seconds.
    ''' </summary>
    Public Shared duration As String
    ''' <summary>
    ''' Number of shots added so far; also the image key of the newest row, whose thumbnail file is
    ''' numbered i - 1.
    ''' </summary>
    Public Shared i As Integer
    Private drag As Boolean
    ''' <summary>
    ''' Offset of the cursor from the form's top-left corner when the drag began, so the form keeps
    ''' the same point under the cursor while moving.
    ''' </summary>
    Private mousex As Integer
    Private mousey As Integer

    Private Declare Function SuspendThread Lib "kernel32.dll" (ByVal hThread As Long) As Long

    Private Declare Function ResumeThread Lib "kernel32.dll" (ByVal hThread As Long) As Long

    ''' <summary>
    ''' Returns a thread handle with the rights given in ThreadAccess, or IntPtr.Zero on failure,
    ''' which the suspend and resume helpers check.
    ''' </summary>
    Public Declare Function OpenThread Lib "kernel32.dll" (ByVal dwDesiredAccess As ThreadAccess, ByVal bInheritHandle As Boolean, ByVal dwThreadId As UInteger) As IntPtr
    Public Declare Function SuspendThread Lib "kernel32.dll" (ByVal hThread As IntPtr) As UInteger
    Public Declare Function ResumeThread Lib "kernel32.dll" (ByVal hThread As IntPtr) As UInteger
    Public Declare Function CloseHandle Lib "kernel32.dll" (ByVal hHandle As IntPtr) As Boolean

    Private Sub form19_load() Handles MyBase.Load
        Me.Icon = My.Resources.icon 'Set icon
        ' Enter in the form runs an analysis.
        Me.AcceptButton = Me.Analyse
    End Sub

    Private Sub form10_close() Handles Me.FormClosed 'Used when closing the form
        ' A disabled save button means the analysis has not finished, so Form1's cancel is clicked
        ' before the thumbnails folder is removed.
        If Me.save.Enabled = False Then
            Form1.cancel.PerformClick()
        End If
        ' Errors while deleting the folder are ignored so closing always completes.
        Try
            If FileIO.FileSystem.DirectoryExists(Form1.thumbnails) Then
                FileIO.FileSystem.DeleteDirectory(Form1.thumbnails, FileIO.DeleteDirectoryOption.DeleteAllContents) 'Suppr Dossier                
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Analyse_Click(sender As Object, e As EventArgs) Handles Analyse.Click
        'Analyse button
        Form1.comboxbox()
        ' Everything from the last run is reset before the worker starts again, including the shot
        ' counter i, which sets which thumbnail file the timer reads next.
        wait.Visible = False
        wait.Text = "Veuillez patienter..."
        Form1.fencode.Text = 0
        Form1.cancelled = False
        Analyse.Enabled = False
        tolerance.Enabled = False
        save.Enabled = False
        timecode = Nothing
        count = Nothing
        i = 0
        ImageList1.Images.Clear()
        ListView1.Items.Clear()
        ' Plain numbers map to 1 - tolerance / 100: for example "70" gives "0.3" and "0" gives
        ' "1".
        Select Case tolerance.Text 'Convert tolerance to sensibility
            Case 100
                sensibility = "0"
            Case 90
                sensibility = "0.1"
            Case 80
                sensibility = "0.2"
            Case 70
                sensibility = "0.3"
            Case 60
                sensibility = "0.4"
            Case 50
                sensibility = "0.5"
            Case 40
                sensibility = "0.6"
            Case 30
                sensibility = "0.7"
            Case 20
                sensibility = "0.8"
            Case 10
                sensibility = "0.9"
            Case 0
                sensibility = "1"
        End Select

        ' Texts with a percent sign are handled only for "100%" and "90%"; any other text leaves
        ' sensibility as the first Select set it.
        Select Case tolerance.Text
            Case "100%"
                sensibility = 0
            Case "90%"
                sensibility = 0.1
        End Select
        ' The worker is only started when it is idle, so a second run cannot overlap the first.
        If Form1.Scene.IsBusy <> True Then
            Form1.Scene.RunWorkerAsync() 'launch scene detection
        End If
    End Sub

    Private Sub ListView1_MouseDown(sender As Object, e As MouseEventArgs) Handles ListView1.MouseDown 'Afficher image context menu
        ' The context menu appears only for a right click while at least one row is selected.
        If ListView1.SelectedItems.Count <> 0 Then
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                ' Display your context menu here
                visio.Show(MousePosition)
            End If
        End If
    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick 'Open thumbnail on double click
        ' Opens the thumbnail with its default program; the image key is converted to a number and
        ' reduced by one to get the file name, as in Timer1.
        Process.Start(Form1.thumbnails + "\" + CStr(Me.ListView1.SelectedItems(0).ImageKey - 1) + ".bmp")
    End Sub

    Private Sub Listbox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ListView1.KeyDown
        'Undo an action
        If e.KeyCode = Keys.Delete And save.Enabled = True Then 'Detect delete key and save button to be sure the analyse is ended 
            ' Reads as "the list does not hold exactly one row".
            If ListView1.Items.Count = 1 = False Then 'Also detect that there is atleast 2 object
                ' The outer loop repeats until no row is selected, and stops as soon as one row is
                ' left.
                While Me.ListView1.SelectedItems.Count > 0
                    Dim item As ListViewItem
                    For Each item In Me.ListView1.SelectedItems 'Go on every selected object
                        ' The last shot stays, even when it is selected too.
                        If ListView1.Items.Count = 1 Then Exit While
                        Dim n As Integer = item.Index 'Get the index of the selected object
                        ' a holds the deleted row's duration, the number before the "s" of e.g.
                        ' "15 sec"; b holds that of its neighbour, the following row for the first
                        ' shot and the preceding row otherwise.
                        Dim a() As String = item.SubItems(3).Text.Split("s"c) '/!\ The time of the next object determined by the index and not his number in the listview
                        Dim b() As String
                        If n = 0 Then
                            b = Me.ListView1.Items(n + 1).SubItems(3).Text.Split("s"c)
                        Else
                            b = Me.ListView1.Items(n - 1).SubItems(3).Text.Split("s"c)
                        End If


                        ' The file goes with the row, so the save step copies only the thumbnails
                        ' of remaining shots.
                        My.Computer.FileSystem.DeleteFile(Form1.thumbnails + "\" + CStr(item.ImageKey - 1) + ".bmp") 'Delete the thumbnail
                        Dim i As Integer = item.Index - 1


                        'Re-index the list and re-add the time of the previous object to the object before the deleted one
                        Do
                            i = i + 1
                            If i < 0 Or i = 0 Then
                                Me.ListView1.Items(i).SubItems(1).Text = i
                            Else
                                Me.ListView1.Items(i - 1).SubItems(1).Text = i
                            End If

                            ListView1.Items.Remove(item)
                        Loop Until i = ListView1.Items.Count
                        ' The deleted time is added to the neighbour so the total stays the same:
                        ' removing a "15 sec" shot after a "20 sec" shot leaves "35 sec". For the
                        ' first shot the former second row, now at index 0, takes the sum.
                        If n = 0 Then
                            ListView1.Items(n).SubItems(3).Text = CStr(CDbl(a(0)) + CDbl(b(0))) + " sec"
                        Else
                            ListView1.Items(n - 1).SubItems(3).Text = CStr(CDbl(a(0)) + CDbl(b(0))) + " sec"
                        End If


                    Next
                End While
            End If
        ElseIf save.Enabled = False And e.KeyCode = Keys.Delete Then 'If you press delete before the end of the analyse
            ' The label tells the user to wait instead of deleting during analysis.
            wait.Visible = True
        End If

    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' On cancel the process is resumed so it is not left suspended by an earlier tick.
            If Form1.cancelled = True Then
                ended = True
                Try
                    ResumeProcess(Form1.objProcess)
                Catch
                End Try


            End If

            If Form1.cancelled = False And ended = False Then
                Dim dir As IO.DirectoryInfo = New IO.DirectoryInfo(Form1.thumbnails)
                Dim files As IO.FileInfo() = dir.GetFiles()
                ' Nothing is listed until the first thumbnail file exists.
                If files.Count <> 0 Then 'Check if there is at least 1 file

                    'Determine when a new thumbnail is detected

                    Dim last As String = tc
                    ' tc is updated on every tick so the same timecode does not add a second row.
                    tc = StoryBoardForm.timecode

                    'Compare the previous timcode to the new one to detect a new thumbnail 
                    If StoryBoardForm.timecode <> last And save.Enabled = False Then
                        Try
                            'Stop the ffmpeg's process to access the files 
                            Threading.Thread.Sleep(5)
                            ' A short pause, then every thread of the process is suspended while
                            ' the new thumbnail is read.
                            SuspendProcess(Form1.objProcess)
                        Catch
                        End Try

                        'Add the new thumbnail to the listview
                        i = i + 1
                        ' The thumbnail file is numbered one below the image key: the third shot
                        ' has key "3" and reads "2.bmp". The Delete handler and the open handlers
                        ' use the same offset.
                        ' A copy is listed, so that the file is not held open and can be deleted.
                        Using img As Image = Image.FromFile(Form1.thumbnails + "\" + CStr(i - 1) + ".bmp")
                            ImageList1.Images.Add(i, New Bitmap(img))
                        End Using
                        ' Columns are a blank first cell, the shot number, the timecode and a
                        ' duration filled in once the next shot or the end is known.
                        Dim item() As String = {"", i, timecode, ""}
                        Dim l As New ListViewItem(item)
                        l.ImageKey = i
                        ListView1.Items.Add(l)


                        'Show the timecode difference

                        If ListView1.Items.Count > 1 Then
                            ' Rows i - 2 and i - 1 are the previous and new rows, as the row count
                            ' equals i while the analysis runs and no row can be deleted.
                            Dim tc1() As String = ListView1.Items(i - 2).SubItems(2).Text.Split(":"c)
                            Dim tc2() As String = ListView1.Items(i - 1).SubItems(2).Text.Split(":"c)

                            ' The hour, minute and second fields of the two timecodes are used. For
                            ' example, "00:01:05" minus "00:00:50" gives 65 - 50 = 15, which is
                            ' written on the earlier row as "15 sec".
                            Dim tc3 As String = CStr((CDbl(tc2(0)) * 3600 + CDbl(tc2(1)) * 60 + CDbl(tc2(2)) - (CDbl(tc1(0)) * 3600 + CDbl(tc1(1)) * 60 + CDbl(tc1(2)))))
                            ListView1.Items(i - 2).SubItems(3).Text = tc3 + " sec"
                        End If
                        ' The process is resumed whether or not reading the thumbnail succeeded,
                        ' keeping suspend and resume calls paired.
                        Try
                            'Restart the process of ffmpeg
                            ResumeProcess(Form1.objProcess)
                        Catch
                        End Try
                    End If

                    'Add the time of the last file 
                    If save.Enabled = True Then
                        ' The last shot lasts until the end of the video. For duration
                        ' "00:02:10.48" the fraction is dropped, giving 130 seconds; with a last
                        ' timecode of "00:01:55" the last row shows "15 sec".
                        Dim tc4 = ListView1.Items(i - 1).SubItems(2).Text.Split(":"c)
                        Dim tc5 = StoryBoardForm.duration.Split(":"c)
                        Dim tc6 = tc5(2).Split("."c)
                        StoryBoardForm.duration = CStr(CDbl(tc5(0)) * 3600 + CDbl(tc5(1)) * 60 + CDbl(tc6(0)))
                        ListView1.Items(ListView1.Items.Count - 1).SubItems(3).Text = CStr(CDbl(StoryBoardForm.duration) - (CDbl(tc4(0)) * 3600 + CDbl(tc4(1)) * 60 + CDbl(tc4(2)))) + " sec"
                        wait.Text = "Edition possible via " + Chr(34) + "suppr." + Chr(34)
                        wait.Visible = True
                        ' Stops the timer's work, so the conversion of duration runs once per
                        ' analysis.
                        ended = True
                    End If
                End If
            End If
        Catch
            ' Any failure in the tick shows a message asking to start again.
            MessageBox.Show("Veuillez recommencer", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error) 'If error
        End Try
    End Sub

    Private Sub save_Click(sender As Object, e As EventArgs) Handles save.Click 'Save button
        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.ShowHelp = True
        SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        SaveFileDialog1.Title = "Sauvegarde StoryBoard"
        SaveFileDialog1.Filter = "Tous les fichiers|*.*"

        If SaveFileDialog1.ShowDialog = DialogResult.OK Then 'Choose folder to save
            ' The chosen name becomes a folder, and the EDL file inside it takes the folder's
            ' name, e.g. "Film\Film.edl".
            FileIO.FileSystem.CreateDirectory(SaveFileDialog1.FileName)
            Dim al As String
            ' The source clip name comes from the selected entry of Form1.ListBox1 when it holds
            ' several, otherwise from its only entry.
            If Form1.ListBox1.Items.Count > 1 Then
                al = Form1.ListBox1.SelectedItems(0)
            Else
                al = Form1.ListBox1.Items(0)
            End If
            Dim hourb As String
            Dim minb As String
            Dim sb As String
            Dim imb As String
            Dim houre As String
            Dim mine As String
            Dim se As String
            Dim ime As String

            'Create the edl file like on Premiere Pro
            Dim fs As New IO.StreamWriter(SaveFileDialog1.FileName + "/" + IO.Path.GetFileName(SaveFileDialog1.FileName) + ".edl")
            fs.Write("TITLE: " + (IO.Path.GetFileName(SaveFileDialog1.FileName)) + vbNewLine + vbNewLine)
            Dim i As Integer = 0

            Try 'Variable definitions
                ' Each pass pairs row i - 1 as the in point with row i as the out point, each
                ' timecode split into four fields hours, minutes, seconds and frames. The last row
                ' only ever serves as an out point.
                Do
                    i = i + 1
                    Dim a() As String = Me.ListView1.Items(i - 1).SubItems(2).Text.Split(":"c)
                    Dim b() As String = Me.ListView1.Items(i).SubItems(2).Text.Split(":"c)

                    houre = a(0)
                    mine = a(1)
                    se = a(2)
                    ime = a(3)
                    hourb = b(0)
                    minb = b(1)
                    sb = b(2)
                    imb = b(3)


                    Dim oule As String
                    Dim ouls As String
                    Dim first As String
                    Dim d As String

                    'Result calculation

                    If imb - ime < 0 Then
                        oule = CStr(25 + (imb - ime))
                    Else
                        oule = CStr(imb - ime)
                    End If

                    If sb - se < 0 Then
                        ouls = CStr(60 + (sb - se))
                    Else
                        ouls = CStr(sb - se)
                    End If

                    If minb - mine < 0 Then
                        first = CStr(60 + (minb - mine))
                    Else
                        first = CStr(minb - mine)
                    End If

                    If hourb - houre < 0 Then
                        d = CStr(60 + (hourb - houre))
                    Else
                        d = CStr(hourb - houre)
                    End If
                    ' Single digits are padded to two characters.
                    If CDbl(d) < 10 Then
                        d = "0" + d
                    End If
                    If CDbl(first) < 10 Then
                        first = "0" + first
                    End If
                    If CDbl(ouls) < 10 Then
                        ouls = "0" + ouls
                    End If

                    If CDbl(oule) < 10 Then
                        oule = "0" + oule
                    End If

                    Dim dure As String = d + ":" + first + ":" + ouls + ":" + oule

                    'Calcul sortie
                    Dim outi As String
                    If CDbl(ime) + CDbl(oule) > 25 Then
                        outi = CStr(CDbl(ime) + CDbl(oule) - 25)
                    Else
                        outi = CStr(CDbl(ime) + CDbl(oule))
                    End If

                    Dim outs As String
                    If CDbl(se) + CDbl(ouls) > 59 Then
                        outs = CStr(CDbl(se) + CDbl(ouls) - 60)
                    Else
                        outs = CStr(CDbl(se) + CDbl(ouls))
                    End If


                    Dim outm As String
                    If CDbl(mine) + CDbl(first) > 59 Then
                        outm = CStr(CDbl(mine) + CDbl(first) - 60)
                    Else
                        outm = CStr(CDbl(mine) + CDbl(first))
                    End If

                    Dim outh As String
                    If CDbl(houre) + CDbl(d) > 59 Then
                        outh = CStr(CDbl(houre) + CDbl(d) - 60)
                    Else
                        outh = CStr(CDbl(houre) + CDbl(d))
                    End If
                    If CDbl(outh) < 10 Then
                        outh = "0" + outh
                    End If

                    If CDbl(outm) < 10 Then
                        outm = "0" + outm
                    End If
                    If CDbl(outs) < 10 Then
                        outs = "0" + outs
                    End If
                    If CDbl(outi) < 10 Then
                        outi = "0" + outi
                    End If

                    Dim outv As String = outh + ":" + outm + ":" + outs + ":" + outi

                    Dim inv As String = houre + ":" + mine + ":" + se + ":" + ime
                    Dim outi2 As String = hourb + ":" + minb + ":" + sb + ":" + imb

                    ' Events alternate between "AX" and "AY" reel names, and source and record
                    ' in/out use the same two timecodes.
                    If i Mod 2 = 0 Then 'Each cut is divided between two lines in the edl file
                        ' The event number is written with three digits, e.g. 1 becomes "001".
                        fs.Write((String.Format("{0:000}", i)) + "  AX       AA/V  C        " + inv + " " + outi2 + " " + inv + " " + outi2 + vbNewLine)

                    Else
                        fs.Write((String.Format("{0:000}", i)) + "  AY       AA/V  C        " + inv + " " + outi2 + " " + inv + " " + outi2 + vbNewLine)
                    End If

                    'Add the source file
                    fs.Write("* FROM CLIP NAME: " + (IO.Path.GetFileName(al)) + vbNewLine + vbNewLine)
                Loop Until i = Me.ListView1.Items.Count
            Catch
            End Try
            ' script.txt gets one line per remaining row with its number, timecode and duration.
            Dim fs2 As New IO.StreamWriter(SaveFileDialog1.FileName + "\script.txt")

            Dim item As ListViewItem
            For Each item In ListView1.Items
                fs2.Write(("Plan : " + item.SubItems(1).Text) + "  Timecode : " + (item.SubItems(2).Text) + "  Durée : " + item.SubItems(3).Text + vbNewLine)

            Next

            Dim objDI As New IO.DirectoryInfo(Form1.thumbnails)
            Dim files As IO.FileInfo() = objDI.GetFiles()
            ' In shot order: "10.bmp" comes after "9.bmp".
            Array.Sort(files, Function(x, y) CInt(IO.Path.GetFileNameWithoutExtension(x.Name)).CompareTo(CInt(IO.Path.GetFileNameWithoutExtension(y.Name))))
            Dim ob As IO.FileInfo
            Dim SNS As Integer = 0
            For Each ob In files
                SNS = SNS + 1
                ' Thumbnails are copied into "Vignettes" and renumbered from 1, replacing those of
                ' an earlier save. Gaps left by deleted shots close up, so the numbers no longer
                ' match the "N°" column.
                My.Computer.FileSystem.CopyFile(ob.FullName, SaveFileDialog1.FileName + "\Vignettes\" + CStr(SNS) + ".bmp", True) 'Save files

            Next
            ' Both writers are closed only after the thumbnails have been copied.
            fs.Close()
            fs2.Close()
        End If
        ' The message and Form1.cancelled = True run even when the dialog is dismissed; cancelled
        ' makes Timer1 resume the process and set ended.
        MessageBox.Show("Terminé !", "Enregistrement script", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Form1.cancelled = True
    End Sub

    Private Sub Open_Click(sender As Object, e As EventArgs) Handles Open.Click
        ' Same file rule as the double-click handler: image key minus one.
        Process.Start(Form1.thumbnails + "\" + CStr(Me.ListView1.SelectedItems(0).ImageKey - 1) + ".bmp")
    End Sub

    ''' <summary>
    ''' Windows thread access rights; the helpers below request only SUSPEND_RESUME.
    ''' </summary>
    Enum ThreadAccess As Int32    'Necessary to suspend thread and then resume the suspended thread 
        TERMINATE = &H1
        SUSPEND_RESUME = &H2
        GET_CONTEXT = &H8
        SET_CONTEXT = &H10
        SET_INFORMATION = &H20
        QUERY_INFORMATION = &H40
        SET_THREAD_TOKEN = &H80
        IMPERSONATE = &H100
        DIRECT_IMPERSONATION = &H200
    End Enum

    ''' <summary>
    ''' Windows keeps a suspend count per thread, so each call here must be matched by one
    ''' ResumeProcess call before the threads run again. Threads that cannot be opened are skipped,
    ''' and each handle is closed right after use.
    ''' </summary>
    Private Sub SuspendProcess(ByVal process As Process)
        'Used to suspend the process of ffmpeg
        For Each pT As ProcessThread In process.Threads
            Dim pOpenThread As IntPtr = OpenThread(ThreadAccess.SUSPEND_RESUME, False, pT.Id)
            If pOpenThread <> IntPtr.Zero Then
                SuspendThread(pOpenThread)
                CloseHandle(pOpenThread)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lowers each thread's suspend count by one; a thread runs again once its count reaches zero.
    ''' </summary>
    Private Sub ResumeProcess(ByVal process As Process)
        'Used to resume the process of ffmpeg
        For Each pT As ProcessThread In process.Threads
            Dim pOpenThread As IntPtr = OpenThread(ThreadAccess.SUSPEND_RESUME, False, pT.Id)
            If pOpenThread <> IntPtr.Zero Then
                ResumeThread(pOpenThread)
                CloseHandle(pOpenThread)
            End If
        Next
    End Sub
    Private Sub Quit_Click(sender As Object, e As EventArgs) Handles Quit.Click
        'Quit button
        Me.Close()
    End Sub

    Private Sub Quit_MouseHover(sender As Object, e As EventArgs) Handles Quit.MouseHover
        ' Hover, leave and press each swap the Quit button's image to show its state.
        Me.Quit.BackgroundImage = My.Resources.quit
    End Sub

    Private Sub Quit_MouseLeave(sender As Object, e As EventArgs) Handles Quit.MouseLeave
        Me.Quit.BackgroundImage = My.Resources.quit2
    End Sub

    Private Sub Quit_MouseDown(sender As Object, e As MouseEventArgs) Handles Quit.MouseDown
        Me.Quit.BackgroundImage = My.Resources.quit3
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        'Enable form moving
        Me.drag = True
        Me.mousex = Cursor.Position.X - Me.Left
        ' Together with MouseMove, lets the form be dragged by Panel1.
        Me.mousey = Cursor.Position.Y - Me.Top
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        If drag = True Then
            Me.Top = Cursor.Position.Y - mousey
            ' The stored offset keeps the same point of the form under the cursor.
            Me.Left = Cursor.Position.X - mousex
        End If
    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        ' Releasing the button ends the drag, so later moves over Panel1 no longer move the form.
        Me.drag = False
    End Sub
End Class
End Namespace

' Test helper: pumps the UI thread while a job runs, and answers the modal message boxes that the
' program shows (recording their text) so that no test waits on a dialog.
Module Ui

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Private WithEvents watcher As Timer

    Public Function MainForm() As FFMPEG.Form1
        If watcher Is Nothing Then
            watcher = New Timer With {.Interval = 100}
            watcher.Start()
        End If
        Dim form = My.MyProject.Forms.Form1
        If Not form.Visible Then form.Show()
        Application.DoEvents()
        ' The update check started when the window shows may ask a question; its box blocks the
        ' window's buttons until answered, so a job starts once the check is over.
        WaitFor(Function() Not form.newversion.IsBusy)
        Return form
    End Function

    Public Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 120)
        Dim clock = Stopwatch.StartNew()
        Do Until condition()
            If clock.Elapsed.TotalSeconds > seconds Then Throw New TimeoutException("still waiting after " & seconds & " s; messages: " & String.Join(" | ", Messages))
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Sub watcher_Tick(sender As Object, e As EventArgs) Handles watcher.Tick
        Dim boxes As List(Of Form)
        Try
            boxes = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
        Catch ex As InvalidOperationException ' a worker's thread opened or closed a window meanwhile: look again on the next tick
            Return
        End Try
        For Each box In boxes
            Messages.Add(box.Text & ": " & String.Join(" ", TextsOf(box)))
            box.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
        Next
    End Sub

    Private Function TextsOf(box As Form) As IEnumerable(Of String)
        Return box.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box)))
    End Function

    Public Sub CloseAll()
        For Each form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
            form.Dispose()
        Next
        Messages.Clear()
        Answers.Clear()
        Application.DoEvents()
    End Sub

End Module

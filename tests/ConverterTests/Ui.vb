' Test helper: pumps the UI thread while a job runs, and answers the modal message boxes and the
' file and folder dialogs that the program shows (recording the boxes' text) so that no test waits
' on a dialog.
Imports System.Reflection

Module Ui

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Private WithEvents watcher As Timer
    Private ReadOnly paths As New Queue(Of String)
    Private WithEvents answerer As Timer
    Private answered As Form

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
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Messages.Add(box.Text & ": " & String.Join(" ", TextsOf(box)))
            box.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
        Next
    End Sub

    Private Function TextsOf(box As Form) As IEnumerable(Of String)
        Return box.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box)))
    End Function

    ' The next file or folder dialog the program opens is answered with this path and OK, as a
    ' user would (one opened with no answer waiting is cancelled), until the main window closes.
    Public Sub AnswerDialog(path As String)
        If answerer Is Nothing OrElse CType(answerer.Tag, Form).IsDisposed Then
            answerer?.Dispose()
            paths.Clear()
            answerer = New Timer With {.Interval = 100, .Tag = My.MyProject.Forms.Form1}
            answerer.Start()
        End If
        paths.Enqueue(path)
    End Sub

    Private Sub answerer_Tick(sender As Object, e As EventArgs) Handles answerer.Tick
        If CType(answerer.Tag, Form).IsDisposed Then answerer.Stop() : Return
        Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
        If box Is Nothing OrElse box Is answered Then Return
        answered = box
        Dim dialog = Field(box, "owner")
        Dim answer = If(paths.Count > 0, paths.Dequeue(), Nothing)
        box.BeginInvoke(Sub()
                            If answer Is Nothing Then
                                box.DialogResult = DialogResult.Cancel
                            ElseIf TypeOf dialog Is FolderBrowserDialog Then
                                CType(dialog, FolderBrowserDialog).SelectedPath = answer
                                CType(Field(dialog, "okButton"), Button).PerformClick()
                            Else
                                CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = answer
                                CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                            End If
                        End Sub)
    End Sub

    ' A private field of the object or of one of its base classes (Nothing when there is none).
    Public Function Field(owner As Object, name As String) As Object
        Dim type = owner.GetType()
        Do Until type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic) IsNot Nothing OrElse type.BaseType Is Nothing
            type = type.BaseType
        Loop
        Return type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(owner)
    End Function

    ' Raises a control's event (a protected On... method) as the toolkit would.
    Public Sub Raise(target As Object, method As String, args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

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

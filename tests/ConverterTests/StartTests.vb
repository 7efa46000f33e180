Public Class StartTests

    <Fact>
    Public Sub MainWindowListsTheFunctions()
        Dim form = Ui.MainForm()
        Dim functions = form.ComboBox1.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToList()
        Assert.Contains("MP3", functions)
        Assert.Contains("H.264 (débit standard)", functions)
        Assert.Contains("Loudness & True Peak", functions)
    End Sub

End Class

Namespace FFMPEG
Public Class Form9

    ''' <summary>
    ''' Shared so callers can read the choice after the form closes; Nothing means OK was not
    ''' pressed.
    ''' </summary>
    Public Shared selectedtrack As String

    Private Sub Form9_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        selectedtrack = Nothing
        ComboBox1.Items.Clear()
        Me.Icon = My.Resources.icon
        ' With 3 tracks the list becomes "Tous", 1, 2, 3; with 0, only "Tous".
        Dim i As String = 0
        Dim number_tracks As String = Form1.tracks
        ComboBox1.Items.Add("Tous")
        Do Until i = number_tracks
            i = i + 1
            ComboBox1.Items.Add(i)
        Loop
    End Sub

    Private Sub OK_Click(sender As System.Object, e As System.EventArgs) Handles OK.Click
        selectedtrack = ComboBox1.Text
        Me.Close()
    End Sub
End Class
End Namespace

Namespace Shutter
Public Class Form9

    ''' <summary>
    ''' Shared result that callers read after the dialog closes: "Tous", a track number as text, or
    ''' Nothing if the dialog closed without OK.
    ''' </summary>
    Public Shared selectedtrack As String

    Private Sub Form9_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        selectedtrack = Nothing

        Me.ComboBox1.Items.Clear()
        Me.Icon = My.Resources.icon

        ' Counts from 0 up to Form1.tracks, adding 1 through N, so tracks "3" gives the list Tous,
        ' 1, 2, 3.
        Dim increment As String = 0
        Dim limit As String = Form1.tracks
        Me.ComboBox1.Items.Add("Tous")

        Do Until increment = limit
            increment = increment + 1
            Me.ComboBox1.Items.Add(increment)
        Loop
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        selectedtrack = Me.ComboBox1.Text
        Me.Close()
    End Sub

End Class
End Namespace

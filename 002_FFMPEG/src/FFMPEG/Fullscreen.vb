Namespace FFMPEG
''' <summary>
''' Full screen view of Form3's viewers: QTplayerClone1 follows QTplayer and QTplayerClone2
''' follows QTplayer2. Form3 shows the clone of the viewer in use. Escape or a double click closes it.
''' </summary>
Public Class Fullscreen

    Private Sub Fullscreen_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.icon
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Each clone opens the movie of its viewer and keeps to its time.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If QTplayerClone1.URL <> Form3.QTplayer.URL Then QTplayerClone1.URL = Form3.QTplayer.URL
        If QTplayerClone2.URL <> Form3.QTplayer2.URL Then QTplayerClone2.URL = Form3.QTplayer2.URL
        If QTplayerClone1.Movie IsNot Nothing AndAlso Form3.QTplayer.Movie IsNot Nothing Then QTplayerClone1.Movie.Time = Form3.QTplayer.Movie.Time
        If QTplayerClone2.Movie IsNot Nothing AndAlso Form3.QTplayer2.Movie IsNot Nothing Then QTplayerClone2.Movie.Time = Form3.QTplayer2.Movie.Time
    End Sub

    Private Sub Fullscreen_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub QTplayerClone_DoubleClick(sender As Object, e As EventArgs) Handles QTplayerClone1.DoubleClick, QTplayerClone2.DoubleClick
        Me.Close()
    End Sub
End Class
End Namespace

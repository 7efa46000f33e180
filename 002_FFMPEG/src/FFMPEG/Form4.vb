Namespace FFMPEG
''' <summary>
''' Video bitrate from a target size. Form2 fills TextBox1 with the file name and the duration
''' through heures, minutes and secondes; the user types the size in Mo. resultat holds the video
''' bitrate in kb/s, which Form2's Button1 copies into its bitrate field.
''' </summary>
Public Class Form4

    ''' <summary>
    ''' Shared, so Form2 still reads the last result after this window is closed.
    ''' </summary>
    Public Shared resultat As String

    Public Property heures As Integer
        Get
            Return Val(h.Text)
        End Get
        Set(value As Integer)
            h.Text = value
        End Set
    End Property

    Public Property minutes As Integer
        Get
            Return Val(min.Text)
        End Get
        Set(value As Integer)
            min.Text = value
        End Set
    End Property

    Public Property secondes As Integer
        Get
            Return Val(sec.Text)
        End Get
        Set(value As Integer)
            sec.Text = value
        End Set
    End Property

    Private Sub Form4_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.icon
    End Sub

    ''' <summary>
    ''' Recomputed on every tick from the duration, the size and Form2's audio bitrate.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If IsNumeric(min.Text) And IsNumeric(h.Text) And IsNumeric(sec.Text) And IsNumeric(Form2.vaudio.Text) And IsNumeric(t.Text) Then
            Dim minute As Integer = CInt(min.Text), heure As Integer = CInt(h.Text), seconde As Integer = CInt(sec.Text), audio As Integer = CInt(Form2.vaudio.Text), taille As Integer = CInt(t.Text)
            If heure * 3600 + minute * 60 + seconde > 0 Then
                ' Size in Mo and bitrates in kb/s: 2000 Mo over 3600 s with 256 kb/s audio gives
                ' (0.5556 - 0.0313) * 8192, about 4295 kb/s for the video.
                Dim debit As Double = ((taille / ((heure * 3600 + minute * 60 + seconde)) - (audio / 8 / 1024)) * 8 * 1024)
                resultat = Int(debit)
                vdebit.Text = resultat & " kb/s"
                ' Form2's OK button takes the result; a size too small for the audio gives none.
                Form2.Button1.Enabled = debit > 0
            End If
        End If
    End Sub
End Class
End Namespace

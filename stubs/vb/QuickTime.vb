' Stand-in for the QuickTime ActiveX player (AxQTOControlLib.AxQTControl), a player control that
' can't be had here: a blank control that keeps the player's state. Setting URL opens the file's
' movie, whose Duration and TimeScale come from the file (read with ffprobe); a file it can't read
' leaves no movie. Time runs while it plays, and steps by one frame.
Imports System.ComponentModel
Imports System.Globalization

Namespace QTOLibrary

    Public Class QTMovie
        Private ReadOnly clock As New Stopwatch()
        Private startTime As Double
        Private ReadOnly frameRate As Double

        Public ReadOnly Property Duration As Integer
        Public ReadOnly Property TimeScale As Integer
        Public Property AudioVolume As Single = 1

        Private Sub New(info As Dictionary(Of String, String))
            TimeScale = 600
            frameRate = 25
            Dim rate = info("r_frame_rate").Split("/"c)
            If rate.Length = 2 AndAlso Val(rate(1)) <> 0 AndAlso Val(rate(0)) <> 0 Then frameRate = Val(rate(0)) / Val(rate(1))
            Dim timeBase = info("time_base").Split("/"c)
            If timeBase.Length = 2 AndAlso Val(timeBase(1)) > 0 Then TimeScale = CInt(Val(timeBase(1)))
            Duration = CInt(Double.Parse(info("duration"), CultureInfo.InvariantCulture) * TimeScale)
        End Sub

        ' The movie of a file QuickTime reads (a video stream in a QuickTime, AVI, DV or MPEG
        ' file), or Nothing, as the player has no movie for a file it can't open.
        Public Shared Function Open(file As String) As QTMovie
            Dim info = Probe(file)
            Dim readable = {"mov", "avi", "dv", "mpeg"}
            If Not info.ContainsKey("time_base") OrElse Not info.ContainsKey("duration") OrElse
               Not readable.Any(Function(f) info("format_name").Split(","c).Contains(f)) Then Return Nothing
            Return New QTMovie(info)
        End Function

        Private Shared Function Probe(file As String) As Dictionary(Of String, String)
            Dim info As New Dictionary(Of String, String)
            Try
                Dim p As New Process()
                p.StartInfo.FileName = "ffprobe"
                p.StartInfo.Arguments = "-v error -select_streams v:0 -show_entries stream=time_base,r_frame_rate:format=duration,format_name -of default=nw=1 """ & file & """"
                p.StartInfo.UseShellExecute = False
                p.StartInfo.RedirectStandardOutput = True
                p.Start()
                For Each line In p.StandardOutput.ReadToEnd().Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    Dim pair = line.Split(New Char() {"="c}, 2)
                    If pair.Length = 2 AndAlso pair(1) <> "N/A" Then info(pair(0)) = pair(1)
                Next
                p.WaitForExit()
            Catch ex As ComponentModel.Win32Exception
            End Try
            Return info
        End Function

        Public Property Time As Integer
            Get
                Return CInt(Math.Min(Duration, startTime + clock.Elapsed.TotalSeconds * TimeScale))
            End Get
            Set(value As Integer)
                startTime = Math.Max(0, Math.Min(Duration, value))
                If clock.IsRunning Then clock.Restart() Else clock.Reset()
            End Set
        End Property

        Public Sub Play()
            If Time >= Duration Then Time = 0
            clock.Start()
        End Sub

        Public Sub Pause()
            Time = Time
            clock.Stop()
            clock.Reset()
        End Sub

        Public Sub [Stop]()
            Pause()
        End Sub

        Public Sub StepFwd()
            Pause()
            Time = CInt(startTime + TimeScale / frameRate)
        End Sub

        Public Sub StepRev()
            Pause()
            Time = CInt(startTime - TimeScale / frameRate)
        End Sub
    End Class

End Namespace

Namespace AxQTOControlLib

    Public Class AxQTControl
        Inherits Control
        Implements ISupportInitialize

        Private movieUrl As String = ""

        Public Property OcxState As AxHost.State
        Public ReadOnly Property Movie As QTOLibrary.QTMovie

        Public Sub New()
            BackColor = Color.Black
        End Sub

        Public Property URL As String
            Get
                Return movieUrl
            End Get
            Set(value As String)
                movieUrl = If(value, "")
                _Movie = If(movieUrl = "", Nothing, QTOLibrary.QTMovie.Open(movieUrl))
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

' Test helper: makes small input files with Debian's ffmpeg and reads outputs with ffprobe.
Module Media

    Public Function NewFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "convtest-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Public Function Run(program As String, arguments As String) As String
        Dim p As New Process()
        p.StartInfo.FileName = program
        p.StartInfo.Arguments = arguments
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.RedirectStandardError = True
        p.Start()
        Dim errors = p.StandardError.ReadToEndAsync()
        Dim output = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New Exception(program & " " & arguments & " failed: " & errors.Result)
        Return output.Trim()
    End Function

    ' A sound of the given seconds (sine tone) in the given file.
    Public Function Tone(folder As String, name As String, Optional seconds As Integer = 2) As String
        Dim file = Path.Combine(folder, name)
        Run("ffmpeg", "-v error -y -f lavfi -i sine=frequency=440:duration=" & seconds & " """ & file & """")
        Return file
    End Function

    ' A clip with a test picture and a tone.
    Public Function Clip(folder As String, name As String, Optional seconds As Integer = 2, Optional size As String = "320x240") As String
        Dim file = Path.Combine(folder, name)
        Run("ffmpeg", "-v error -y -f lavfi -i testsrc=duration=" & seconds & ":size=" & size & ":rate=25 -f lavfi -i sine=duration=" & seconds & " -shortest -pix_fmt yuv420p """ & file & """")
        Return file
    End Function

    ' One ffprobe entry, e.g. Probe(file, "stream=codec_name", "a:0").
    Public Function Probe(file As String, entry As String, Optional stream As String = "") As String
        Return Run("ffprobe", "-v error " & If(stream = "", "", "-select_streams " & stream & " ") & "-show_entries " & entry & " -of default=nw=1:nk=1 """ & file & """").Split(ControlChars.Lf)(0).Trim()
    End Function

End Module

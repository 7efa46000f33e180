Namespace FFMPEG
Partial Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

End Class
End Namespace

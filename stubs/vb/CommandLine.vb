' Stand-in for Visual Basic's Command() as Windows gives it (the run-time library's member under
' Mono rebuilds the line and quotes only the arguments that hold a space): the program's
' arguments, each in quotes, as the Explorer and the shell pass them.
Public Module CommandLine

    Public Function Command() As String
        Return String.Join(" ", Environment.GetCommandLineArgs().Skip(1).Select(Function(arg) """" & arg & """"))
    End Function

End Module

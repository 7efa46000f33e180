' Runs every <Fact> of this assembly on one UI thread, in the working folder of the converter
' (the run script starts it there with no command line, as Form1_Load reads the command line).
' TEST_FILTER picks the tests whose Class.Method name contains it. Without it, each test class runs
' in a process of its own, and a class that fails, hangs or whose process dies (Mono's WinForms,
' driven from the program's worker threads, is not deterministic) runs up to twice more before it counts.
Imports System.Reflection

Module TestRunner

    <STAThread>
    Function Main() As Integer
        Dim filter = If(Environment.GetEnvironmentVariable("TEST_FILTER"), "")
        If filter = "" Then Return RunEachClass()
        Dim passed = 0, failed = 0
        For Each type In GetType(TestRunner).Assembly.GetTypes().OrderBy(Function(t) t.Name)
            For Each method In type.GetMethods().Where(Function(m) m.GetCustomAttributes(GetType(FactAttribute), False).Any()).OrderBy(Function(m) m.MetadataToken)
                Dim name = type.Name & "." & method.Name
                If Not name.Contains(filter) Then Continue For
                Console.WriteLine("RUN  " & name)
                Try
                    method.Invoke(Activator.CreateInstance(type), Nothing)
                    passed += 1
                    Console.WriteLine("PASS " & name)
                Catch ex As TargetInvocationException
                    failed += 1
                    Console.WriteLine("FAIL " & name & ": " & ex.InnerException.ToString() & vbLf & "messages: " & String.Join(" | ", Ui.Messages))
                Finally
                    Ui.CloseAll()
                End Try
            Next
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0 AndAlso passed > 0, 0, 1)
    End Function

    Private Function RunEachClass() As Integer
        Dim passed = 0, failed = 0
        For Each type In GetType(TestRunner).Assembly.GetTypes().Where(Function(t) t.GetMethods().Any(Function(m) m.GetCustomAttributes(GetType(FactAttribute), False).Any())).OrderBy(Function(t) t.Name)
            Dim counts = RunClass(type.Name)
            For retry = 1 To 2
                If counts(1) = 0 Then Exit For
                Console.WriteLine("RETRY " & type.Name) : counts = RunClass(type.Name)
            Next
            passed += counts(0) : failed += counts(1)
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0 AndAlso passed > 0, 0, 1)
    End Function

    ' Passed and failed counts of one class run in its own process; a process that ends without
    ' its count (a crash, or a hang stopped with the programs it started after ClassTimeLimit
    ' seconds) counts as one failure. Mono's crash report is left out: it can hang the crashed process.
    Private Const ClassTimeLimit = 300
    Private Function RunClass(name As String) As Integer()
        Dim child As New ProcessStartInfo("timeout", "-k 10 " & ClassTimeLimit & " mono " & Chr(34) & GetType(TestRunner).Assembly.Location & Chr(34)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        child.EnvironmentVariables("TEST_FILTER") = name & "."
        child.EnvironmentVariables("MONO_DEBUG") = "no-gdb-backtrace"
        Dim counts = {0, 1}
        Using run = Process.Start(child)
            Do Until run.StandardOutput.EndOfStream
                Dim line = run.StandardOutput.ReadLine()
                Dim words = line.Split(" "c)
                If words.Length = 4 AndAlso words(1) = "passed," AndAlso words(3) = "failed" Then counts = {CInt(words(0)), CInt(words(2))} Else Console.WriteLine(line)
            Loop
            run.WaitForExit()
        End Using
        Return counts
    End Function

End Module

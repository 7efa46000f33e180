' Runs every <Fact> of this assembly on one UI thread, in the working folder of the converter
' (the run script starts it there with no command line, as Form1_Load reads the command line).
' TEST_FILTER picks the tests whose Class.Method name contains it.
Imports System.Reflection

Module TestRunner

    <STAThread>
    Function Main() As Integer
        Dim filter = If(Environment.GetEnvironmentVariable("TEST_FILTER"), "")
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

End Module

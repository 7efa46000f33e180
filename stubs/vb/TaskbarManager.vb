' Stand-in for the Windows API Code Pack's taskbar (a Windows shell service that can't be had
' here): only the members that the converter calls. It keeps the last progress it was given.
Namespace Microsoft.WindowsAPICodePack.Taskbar

    Public Class TaskbarManager
        Public Shared ReadOnly Property Instance As New TaskbarManager()

        Public Property ProgressValue As Integer
        Public Property ProgressMaximum As Integer

        Public Sub SetProgressValue(currentValue As Integer, maximumValue As Integer)
            ProgressValue = currentValue
            ProgressMaximum = maximumValue
        End Sub
    End Class

End Namespace

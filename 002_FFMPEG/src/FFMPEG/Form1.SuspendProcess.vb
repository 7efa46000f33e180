' Pauses or resumes a whole process by walking its thread list, opening each thread for suspend
' and resume access, acting on it, then closing that handle; the shared fields hold process
' objects and a cancel flag common to every Form1.
Imports System.ComponentModel
Imports System.Threading
Imports System.Runtime.InteropServices
Imports DevComponents.DotNetBar
Imports System.Resources

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    Public Shared cancelled As Boolean = False

    Public Shared objdata As New Process
    Public Shared objProcess As New Process
    Private Sub SuspendProcess(ByVal process As System.Diagnostics.Process)
        For Each pT As ProcessThread In process.Threads
            Dim pOpenThread As IntPtr = OpenThread(ThreadAccess.SUSPEND_RESUME, False, CUInt(pT.Id))
            ' Threads whose handle cannot be opened are skipped, so the process may end up only
            ' partly paused.
            If pOpenThread = IntPtr.Zero Then
                Continue For
            End If
            SuspendThread(pOpenThread)
            ' Each handle is closed as soon as it is used.
            CloseHandle(pOpenThread)
        Next
    End Sub
    ''' <summary>
    ''' Mirrors SuspendProcess thread by thread.
    ''' </summary>
    Private Sub ResumeProcess(ByVal process As System.Diagnostics.Process)
        For Each pT As ProcessThread In process.Threads
            Dim pOpenThread As IntPtr = OpenThread(ThreadAccess.SUSPEND_RESUME, False, CUInt(pT.Id))
            If pOpenThread = IntPtr.Zero Then
                Continue For
            End If
            ResumeThread(pOpenThread)
            CloseHandle(pOpenThread)
        Next
    End Sub

End Class
End Namespace

' Pauses and restarts the form's external worker processes according to user activity, and also
' handles the volume, help and destination buttons. On each Inactivity tick, a set wait flag takes
' priority and parks every process. Otherwise, while Background is checked, GetLastInputInfo
' measures how long the user has been idle: an idle user lets the processes run, and recent input
' parks them. Unchecking Background resumes them. The shared suspend flag records whether the
' group is currently parked, so each transition runs only once and not on every tick.
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form


    ''' <summary>
    ''' Mirrors the Win32 LASTINPUTINFO layout, with cbSize and dwTime as 32-bit fields. dwTime
    ''' receives the tick count in milliseconds of the last keyboard or mouse input.
    ''' </summary>
    Public Structure LASTINPUTINFO
        Public cbSize As Integer
        Public dwTime As Integer
    End Structure

    ''' <summary>
    ''' Win32 thread access-right bits that can be combined with Or when opening a thread handle.
    ''' For example, SUSPEND_RESUME Or QUERY_INFORMATION gives &amp;H42.
    ''' </summary>
    Public Enum ThreadAccess As Integer
        TERMINATE = &H1
        SUSPEND_RESUME = &H2
        GET_CONTEXT = &H8
        SET_CONTEXT = &H10
        SET_INFORMATION = &H20
        QUERY_INFORMATION = &H40
        SET_THREAD_TOKEN = &H80
        IMPERSONATE = &H100
        DIRECT_IMPERSONATION = &H200
    End Enum

    ''' <summary>
    ''' Runs periodically and moves every tracked process between the suspended and running states,
    ''' changing the suspend flag only on a transition. The outer Try lets nothing escape the tick,
    ''' so a failure simply waits for the next tick.
    ''' </summary>
    Private Sub Inactivity_Tick(sender As Object, e As EventArgs) Handles Inactivity.Tick
        Try
            ' The wait check comes before the Background check, so while wait is set nothing is
            ' resumed even if the user is idle. The tick exits immediately after suspending.
            If wait = True Then
                If suspend = False Then
                    ' Each call has its own Try so that a process that is Nothing or has already
                    ' exited does not stop the remaining processes from being handled.
                    Try
                        SuspendProcess(objraw)
                    Catch
                    End Try
                    Try
                        SuspendProcess(objzip)
                    Catch
                    End Try
                    Try
                        SuspendProcess(objlufs)
                    Catch
                    End Try
                    Try
                        SuspendProcess(objweb)
                    Catch
                    End Try
                    Try
                        SuspendProcess(objProcess)
                    Catch
                    End Try
                    Try
                        SuspendProcess(objframe)
                    Catch
                    End Try
                    Try
                        SuspendProcess(objburn)
                    Catch
                    End Try
                    Try
                        SuspendProcess(objripcd)
                    Catch
                    End Try
                    Try
                        SuspendProcess(objrip)
                    Catch
                    End Try
                    Try
                        SuspendProcess(objdvd)
                    Catch
                    End Try
                    ' The flag is set even if some calls failed, so the next ticks do not retry
                    ' the failed ones.
                    suspend = True
                End If

                Exit Sub
            End If

            If Background.Checked = True Then
                ' cbSize must hold the structure size before every call, or GetLastInputInfo
                ' returns False.
                lastInput.cbSize = Marshal.SizeOf(lastInput)
                If GetLastInputInfo(lastInput) = True Then
                    ' Both values count milliseconds since boot. With TickCount 50000 and dwTime
                    ' 48500 the gap is 1500, so the user counts as idle and the processes resume.
                    ' With dwTime 49500 the gap is 500, so they are suspended.
                    If Environment.TickCount - lastInput.dwTime > 1000 Then
                        If suspend Then
                            Try
                                ResumeProcess(objraw)
                            Catch
                            End Try
                            Try
                                ResumeProcess(objzip)
                            Catch
                            End Try
                            Try
                                ResumeProcess(objlufs)
                            Catch
                            End Try
                            Try
                                ResumeProcess(objweb)
                            Catch
                            End Try
                            Try
                                ResumeProcess(objProcess)
                            Catch
                            End Try
                            Try
                                ResumeProcess(objframe)
                            Catch
                            End Try
                            Try
                                ResumeProcess(objburn)
                            Catch
                            End Try
                            Try
                                ResumeProcess(objripcd)
                            Catch
                            End Try
                            Try
                                ResumeProcess(objrip)
                            Catch
                            End Try
                            Try
                                ResumeProcess(objdvd)
                            Catch
                            End Try
                            suspend = False
                        End If
                    Else
                        If suspend = False Then
                            Try
                                SuspendProcess(objraw)
                            Catch
                            End Try
                            Try
                                SuspendProcess(objzip)
                            Catch
                            End Try
                            Try
                                SuspendProcess(objlufs)
                            Catch
                            End Try
                            Try
                                SuspendProcess(objweb)
                            Catch
                            End Try
                            Try
                                SuspendProcess(objProcess)
                            Catch
                            End Try
                            Try
                                SuspendProcess(objframe)
                            Catch
                            End Try
                            Try
                                SuspendProcess(objburn)
                            Catch
                            End Try
                            Try
                                SuspendProcess(objripcd)
                            Catch
                            End Try
                            Try
                                SuspendProcess(objrip)
                            Catch
                            End Try
                            Try
                                SuspendProcess(objdvd)
                            Catch
                            End Try
                            suspend = True
                        End If
                    End If
                    ' This is reached only when GetLastInputInfo succeeded. If it returns False,
                    ' the state stays unchanged until the next tick.
                    Exit Sub
                End If
            Else
                ' Once Background is unchecked, any group left suspended by either branch is
                ' resumed here, including one parked by wait after wait clears.
                If suspend = True Then
                    Try
                        ResumeProcess(objraw)
                    Catch
                    End Try
                    Try
                        ResumeProcess(objzip)
                    Catch
                    End Try
                    Try
                        ResumeProcess(objlufs)
                    Catch
                    End Try
                    Try
                        ResumeProcess(objweb)
                    Catch
                    End Try
                    Try
                        ResumeProcess(objProcess)
                    Catch
                    End Try
                    Try
                        ResumeProcess(objframe)
                    Catch
                    End Try
                    Try
                        ResumeProcess(objburn)
                    Catch
                    End Try
                    Try
                        ResumeProcess(objripcd)
                    Catch
                    End Try
                    Try
                        ResumeProcess(objrip)
                    Catch
                    End Try
                    Try
                        ResumeProcess(objdvd)
                    Catch
                    End Try
                    suspend = False
                End If
            End If
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Sends WM_APPCOMMAND to this form's own window. In the lParam, the high word carries the
    ''' command, &amp;HA here versus &amp;H9 for the other button, and the low word is zero.
    ''' </summary>
    Private Sub plus_Click(sender As Object, e As EventArgs) Handles plus.Click
        SendMessage(Me.Handle, WM_APPCOMMAND, &H30292, &HA0000)
    End Sub

    ''' <summary>
    ''' This is identical to plus_Click except for the command in lParam's high word.
    ''' </summary>
    Private Sub moins_Click(sender As Object, e As EventArgs) Handles moins.Click
        SendMessage(Me.Handle, WM_APPCOMMAND, &H30292, &H90000)
    End Sub

    ''' <summary>
    ''' e.Cancel is left False, so the standard help-button handling continues after help() runs.
    ''' </summary>
    Private Sub Form1_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        help()
    End Sub

    ''' <summary>
    ''' Adapts the Click signature to Dest_Click, which expects MouseEventArgs. The DirectCast
    ''' succeeds only when the click arrived with mouse event data.
    ''' </summary>
    Private Sub dest_Clicked(sender As Object, e As EventArgs) Handles dest.Click
        Dest_Click(sender, DirectCast(e, MouseEventArgs))
    End Sub

End Class
End Namespace

' Declares the main window's state: Win32 entry points for MCI playback, thread suspension,
' idle-input polling, scrollbar hiding and window messages, one Process object per kind of
' external job, and string fields readable across the class. Fields marked Public Shared exist
' once per application rather than once per form, so any code reading them sees the last value
' written by any instance. The constructor calls InitializeComponent before anything else, and
' Dispose releases the designer's components.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Net
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.Drawing.Imaging
Imports QTOControlLib

Namespace Shutter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Dim c As Integer
    Dim d As Double

    'PlaySong
    Public Declare Function s Lib "winmm.dll" Alias "mciSendStringA" (ByVal ab As String, ByVal ass As String, ByVal ss As Integer, ByVal aas As Integer) As Integer
    'Suspend Thread
    Private Declare Function SuspendThread Lib "kernel32.dll" Alias "SuspendThread" (ByVal hThread As Long) As Long
    ''' <summary>
    ''' This overload takes the handle as Long; the IntPtr overloads below share the same names, so
    ''' the compiler picks a declaration by the argument's type.
    ''' </summary>
    Private Declare Function ResumeThread Lib "kernel32.dll" Alias "ResumeThread" (ByVal hThread As Long) As Long

    ' OpenThread
    Public Declare Function SuspendThread Lib "kernel32.dll" (ByVal hThread As IntPtr) As UInteger
    Public Declare Function ResumeThread Lib "kernel32.dll" (ByVal hThread As IntPtr) As UInteger
    Public Declare Function CloseHandle Lib "kernel32.dll" (ByVal hHandle As IntPtr) As Boolean
    ''' <summary>
    ''' OpenThread turns a thread id into a handle with the requested access rights; a returned
    ''' handle must go to CloseHandle after SuspendThread or ResumeThread, and a zero IntPtr means
    ''' the open failed.
    ''' </summary>
    Public Declare Function OpenThread Lib "kernel32.dll" (ByVal dwDesiredAccess As ThreadAccess, ByVal bInheritHandle As Boolean, ByVal dwThreadId As UInteger) As IntPtr

    ''' <summary>
    ''' Cancellation flags for upload and burn work, False at construction.
    ''' </summary>
    Private cancelftp As Boolean = False
    Private burncancel As Boolean = False
    ''' <summary>
    ''' Each job kind has its own Process, created once with the form, so the StartInfo and exit
    ''' state of one do not touch another's.
    ''' </summary>
    Private objframe As New Process
    Private objinfo As New Process
    Private objinfo2 As New Process
    Private objdvd As New Process
    Private objburn As New Process
    Private objrip As New Process
    Private objripcd As New Process
    Private objweb As New Process
    Private objlufs As New Process
    Private objzip As New Process
    Private objraw As New Process
    Private player As New Process
    Private SendMail As String = Nothing
    Private iplay As Integer
    Private StopPlay As Integer
    Private volume As String
    ''' <summary>
    ''' Shared fields hold one value for the whole application, reachable without a Form1 instance.
    ''' </summary>
    Public Shared ProxyFile As String
    Public Shared entrelace As String
    Public Shared tff As String
    Public Shared cropheight As String
    Public Shared cropwidth As String
    Public Shared croppixels As String
    Private nom As String = "Shutter Encoder (GUI Version 9.5)"
    Public Shared duree As String
    Public Shared tc As String
    Public Shared check As Boolean
    Public Shared disk As String
    Public Shared drive As String
    Public Shared tracks As String
    Private webname As String
    Private webnameext As String
    Private analyselufs As String
    Private analysedbfs As String
    Private dnxhdwidth As String
    Private pause As Boolean = False
    Private uploadfile As String
    Private startupdate As String
    Public Shared downloadfile As String
    Private destinationpath As String
    Private tcupgrade As String
    Private showdestination As String
    Public Shared thumbnails As String
    Public Shared dpisize As String
    Private unzipfile As String
    Private suspend As Boolean = False
    Public Shared inpoint As String
    Public Shared outpoint As String
    Private savecode As Boolean = False
    Private codeEXT As String
    Private wait As Boolean = False
    Private FPS As String
    Private LumaLevel As String

    ' GET LAST MOUSE MOVEMENT
    Private lastInput As New LASTINPUTINFO
    Private Mouse As Boolean = False

    ''' <summary>
    ''' Fills lastInput with the tick count of the last keyboard or mouse input; the structure's
    ''' cbSize must be set to its size first, or the call returns False.
    ''' </summary>
    Private Declare Function GetLastInputInfo Lib "User32.dll" (ByRef lastInput As LASTINPUTINFO) As Boolean

    'HIDE SCROLLBAR

    Const SB_BOTH = &H3
    ''' <summary>
    ''' SB_BOTH (3) makes ShowScrollBar act on both the horizontal and vertical bars; WM_NCCALCSIZE
    ''' is the message sent while a window's client area is being computed.
    ''' </summary>
    Const WM_NCCALCSIZE As Integer = &H83

    <DllImport("user32.dll")> _
    Private Shared Function ShowScrollBar(ByVal hWnd As IntPtr, ByVal wBar As Integer, ByVal bShow As Integer) As Integer
    End Function

    ''' <summary>
    ''' Holds Nothing until assigned.
    ''' </summary>
    Dim mdiClient As MdiClient = Nothing

    ''' <summary>
    ''' SendMessage blocks until the target window has processed the message, then returns its
    ''' result.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' WithEvents lets handler methods attach to this WebClient's events with Handles clauses; the
    ''' instance is created along with the form.
    ''' </summary>
    Private WithEvents myFtpUploadWebClient As New WebClient

    Public Shared GOPcount As Integer
    Public Shared GOPspace As Integer


    Private drag As Boolean
    Private mousex As Integer
    Private mousey As Integer

    ' VOLUME + / -1
    Private Const WM_APPCOMMAND As UInt32 = &H319&
    ''' <summary>
    ''' When sent with WM_APPCOMMAND, the command goes in the upper word of lParam, so volume up
    ''' (10) becomes &amp;HA0000 and volume down (9) becomes &amp;H90000.
    ''' </summary>
    Private Const APPCOMMAND_VOLUME_UP As UInt32 = &HA&
    Private Const APPCOMMAND_VOLUME_DOWN As UInt32 = &H9&

    ''' <summary>
    ''' InitializeComponent must run first, since the WithEvents control fields below have no
    ''' initializer and stay Nothing until it assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False when called from the finalizer, so managed components are
            ' released only on an explicit Dispose, and components is Nothing if no designer
            ' components were added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form still releases its resources even if a component
            ' throws while disposing.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents etat As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' BackgroundWorkers run their DoWork handlers on pool threads, while their ProgressChanged and
    ''' RunWorkerCompleted events come back on the thread that started them.
    ''' </summary>
    Friend WithEvents bw As System.ComponentModel.BackgroundWorker
    Friend WithEvents AC3 As System.ComponentModel.BackgroundWorker
    Friend WithEvents DNxHD120 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Help As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Version As System.Windows.Forms.Label
    Friend WithEvents StructureGOP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClicDroit As System.Windows.Forms.ToolTip
    Friend WithEvents GetFFMPEG As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace

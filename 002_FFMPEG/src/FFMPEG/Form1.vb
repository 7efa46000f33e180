' Declares the main form's state: controls and background workers wired with WithEvents, a set of
' Process objects, flags, Shared string fields that other classes can read without a form
' instance, and native entry points. The constructor builds the controls through
' InitializeComponent, and Dispose releases the component container before the base form. The
' native imports cover MCI command strings, suspending and resuming threads by id, reading the
' time of the last user input, and sending app commands such as volume changes to another window.
Imports System
Imports System.Runtime.InteropServices ' For the Keyboard Hook and Scrollbar dll
Imports System.ComponentModel ' Background
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net
Imports Microsoft.WindowsAPICodePack ' For TaskBar access
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports System.Diagnostics
Imports System.Threading
Imports System.Threading.Thread

Namespace FFMPEG
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
	Inherits DevComponents.DotNetBar.Office2007Form

	''' <summary>
	''' InitializeComponent must run first; every WithEvents control field stays Nothing until it
	''' has created and assigned them.
	''' </summary>
	Public Sub New()
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' The Finally makes sure the base form is disposed even if disposing the components
		' throws.
		Try
			' When disposing is False the call comes from finalization, so managed components are
			' left alone.
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' With WithEvents, assigning an object to one of these fields attaches any Handles clauses for
	''' it, and replacing the object moves those handlers to the new one.
	''' </summary>
	Friend WithEvents ProgressBar2 As DevComponents.DotNetBar.Controls.ProgressBarX
	Friend WithEvents server As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents cserver As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents Eserver As System.Windows.Forms.ToolStripMenuItem
	''' <summary>
	''' A BackgroundWorker runs DoWork on a pool thread and raises ProgressChanged and
	''' RunWorkerCompleted on the UI thread, so controls should only be touched from those two
	''' events.
	''' </summary>
	Friend WithEvents directupload As System.ComponentModel.BackgroundWorker
	Friend WithEvents checkdevice As System.ComponentModel.BackgroundWorker
	Friend WithEvents showfolder As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents directcode As System.ComponentModel.BackgroundWorker
	Friend WithEvents StoryBoard As System.ComponentModel.BackgroundWorker
	Friend WithEvents Scene As System.ComponentModel.BackgroundWorker
	Friend WithEvents ZIP As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents UNZIP As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents BackgroundZIP As System.ComponentModel.BackgroundWorker
	Friend WithEvents BackgroundUNZIP As System.ComponentModel.BackgroundWorker
	Friend WithEvents RAW As System.ComponentModel.BackgroundWorker
	Friend WithEvents newversion As System.ComponentModel.BackgroundWorker
	Friend WithEvents proxy As System.ComponentModel.BackgroundWorker
	Friend WithEvents Background As System.Windows.Forms.CheckBox
	Friend WithEvents Inactivity As System.Windows.Forms.Timer
	Friend WithEvents Normalisation As System.ComponentModel.BackgroundWorker
	Friend WithEvents BaB As System.ComponentModel.BackgroundWorker
	Friend WithEvents Play As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents PrSong As System.Windows.Forms.Button
	Friend WithEvents NSong As System.Windows.Forms.Button
	Friend WithEvents PaSong As System.Windows.Forms.Button
	Friend WithEvents PSong As System.Windows.Forms.Button
	Friend WithEvents Playing As System.Windows.Forms.Label
	Friend WithEvents BackPlay As System.ComponentModel.BackgroundWorker
	Friend WithEvents Playlist As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents moins As System.Windows.Forms.Button
	Friend WithEvents plus As System.Windows.Forms.Button
	Friend WithEvents Random As System.Windows.Forms.CheckBox
	Friend WithEvents Animation As System.ComponentModel.BackgroundWorker
	Friend WithEvents directplay As System.ComponentModel.BackgroundWorker
	Friend WithEvents h265_parametrable As System.ComponentModel.BackgroundWorker
	Friend WithEvents Cut As System.ComponentModel.BackgroundWorker
	Friend WithEvents ProxyConvert As System.ComponentModel.BackgroundWorker


#Region "Declaration-Format"
	''' <summary>
	''' Windows reads the command from the high word of lParam, so volume up is sent as 10 shifted
	''' left by 16, which gives &amp;HA0000, and volume down as &amp;H90000.
	''' </summary>
	Const WM_APPCOMMAND As UInteger = &H319UI
	Const APPCOMMAND_VOLUME_UP As UInteger = &HAUI
	Const APPCOMMAND_VOLUME_DOWN As UInteger = &H9UI

	''' <summary>
	''' The ANSI alias is used, and MCI returns zero on success; a reply is written only into a
	''' string already sized to BufferSize characters.
	''' </summary>
	Public Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" ( _
		ByVal Command As String, _
		ByVal OutputBuffer As String, _
		ByVal BufferSize As Int32, _
		ByVal CallBack As Int32 _
		) As Int32
#End Region

#Region "Declaration-Interface"
	''' <summary>
	''' Cancel and pause flags all start False.
	''' </summary>
	Private cancelftp As Boolean = False
	Private burncancel As Boolean = False

	''' <summary>
	''' Each field is a distinct Process object created with the form; nothing here configures or
	''' starts them.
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
	''' <summary>
	''' Both integers start at zero.
	''' </summary>
	Private iplay As Integer
	Private StopPlay As Integer

	Private volume As String
	''' <summary>
	''' Shared fields hold one value for the whole application, not one per form.
	''' </summary>
	Public Shared entrelace As String
	Public Shared tff As String
	Public Shared cropheight As String
	Public Shared cropwidth As String
	Public Shared croppixels As String
	Private nom As String = "Shutter Encoder (GUI Version 9.2)"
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
	''' <summary>
	''' The work folder that the last job created (TempFolderName).
	''' </summary>
	Private worktemp As String
	Public Shared dpisize As String
	Private unzipfile As String
	Private suspend As Boolean = False
	''' <summary>
	''' Declares two Shared strings, both Nothing until assigned.
	''' </summary>
	Public Shared inpoint, outpoint As String
	Private savecode As Boolean = False
	Private codeEXT As String
	Private wait As Boolean = False

	Private Declare Function SuspendThread Lib "kernel32.dll" (ByVal hThread As Long) As Long
	Private Declare Function ResumeThread Lib "kernel32.dll" (ByVal hThread As Long) As Long

	''' <summary>
	''' The returned handle must be released with CloseHandle, and a zero result means the thread
	''' could not be opened.
	''' </summary>
	<DllImport("kernel32.dll", SetLastError:=True)> _
	Public Shared Function OpenThread(ByVal dwDesiredAccess As ThreadAccess, ByVal bInheritHandle As Boolean, ByVal dwThreadId As UInteger) As IntPtr
	End Function

	''' <summary>
	''' Returns the previous suspend count; a thread runs again only when ResumeThread has brought
	''' the count back to zero, so every suspend needs a matching resume.
	''' </summary>
	<DllImport("kernel32.dll", SetLastError:=True)> _
		Public Shared Function SuspendThread(ByVal hThread As IntPtr) As UInteger
	End Function

	<DllImport("kernel32.dll", SetLastError:=True)> _
		Public Shared Function ResumeThread(ByVal hThread As IntPtr) As UInteger
	End Function

	<DllImport("kernel32.dll", SetLastError:=True)> _
	 Public Shared Function CloseHandle(ByVal hHandle As IntPtr) As Boolean
	End Function


#Region "Anti-sleep"
	''' <summary>
	''' The cbSize member must be set to the structure's size before GetLastInputInfo is called, or
	''' the call fails.
	''' </summary>
	Private lastInput As New LASTINPUTINFO
	''' <summary>
	''' WithEvents lets upload progress and completion events be handled through Handles clauses.
	''' </summary>
	Private WithEvents myFtpUploadWebClient As New System.Net.WebClient

	''' <summary>
	''' dwTime is the tick count of the last input, so Environment.TickCount minus dwTime gives idle
	''' milliseconds.
	''' </summary>
	<DllImport("User32.dll", SetLastError:=True)> _
	Private Shared Function GetLastInputInfo(ByRef lastInput As LASTINPUTINFO) As Boolean
	End Function
#End Region

#End Region

#Region "SendMessage to Media Player"
	''' <summary>
	''' SendMessage waits until the target window has processed the message before it returns.
	''' </summary>
	<DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
	Private Shared Function SendMessage(hWnd As IntPtr, Msg As UInteger, wParam As IntPtr, lParam As IntPtr) As IntPtr
	End Function
#End Region

End Class
End Namespace

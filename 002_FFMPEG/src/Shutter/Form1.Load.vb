Imports System.IO
Imports System.ComponentModel
Imports System.Net
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO.FileSystem

Namespace Shutter
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets up the main window on load: it reads command-line paths into the file list, or applies
    ''' an .enc settings file, or opens Montage on a Projet.enc folder. When there are no arguments
    ''' it checks the age of the FFMPEG folder and the presence of every external tool, and runs
    ''' download.exe if any tool is missing. Both paths then reach the Code label, which writes
    ''' shell menu entries, fills the mode and extension lists and attaches Form2 as an MDI child.
    ''' Once the window is shown, the newversion worker lists an FTP folder and ranks the versions
    ''' it finds with CompareVersions. Its completion handler hides this window and opens Form10
    ''' when the user accepted an update.
    ''' </summary>
    Public Shared cancelled As Boolean = False
    Public Shared objdata As New Process()
    Public Shared objProcess As New Process()

    ''' <summary>
    ''' Suspends each thread of the process one by one through a native handle from OpenThread.
    ''' Windows keeps a suspend count per thread, so one ResumeProcess call is needed for each call
    ''' to this method.
    ''' </summary>
    Private Sub SuspendProcess(ByVal process As System.Diagnostics.Process)
        For Each pT As ProcessThread In process.Threads
            Dim pOpenThread As IntPtr = OpenThread(ThreadAccess.SUSPEND_RESUME, False, pT.Id)

            ' A zero handle means the thread could not be opened, for example because it has
            ' already ended or access was refused; that thread is skipped and the others are still
            ' suspended.
            If pOpenThread = IntPtr.Zero Then
                Continue For
            End If

            SuspendThread(pOpenThread)
            ' Closing the handle only releases it; the thread stays suspended.
            CloseHandle(pOpenThread)
        Next
    End Sub

    ''' <summary>
    ''' Resume a process
    ''' </summary>
    Private Sub ResumeProcess(ByVal process As System.Diagnostics.Process)
        ' Each thread present at the time of the call is resumed once, which lowers its suspend
        ' count by one.
        For Each pT As ProcessThread In process.Threads

            Dim pOpenThread As IntPtr = OpenThread(ThreadAccess.SUSPEND_RESUME, False, pT.Id)

            If pOpenThread = IntPtr.Zero Then
                Continue For
            End If

            ResumeThread(pOpenThread)
            CloseHandle(pOpenThread)
        Next
    End Sub

    'Validation du raccourci clavier
    Protected Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean
        ' 256 is WM_KEYDOWN, so only key presses are examined here.
        If (m.Msg = 256) Then
            Dim k As Keys = CType(m.WParam, System.Windows.Forms.Keys)
            ' Ctrl+S starts an encode with savecode set, in every mode except those listed. Each
            ' mode name is compared literally, so renaming an entry in ComboBox1 means updating
            ' this test as well.
            If (((k = System.Windows.Forms.Keys.S _
                        And My.Computer.Keyboard.CtrlKeyDown) _
                        And (ComboBox1.Text <> "Bout à Bout") _
                        And (ComboBox1.Text <> "Timelapse") _
                        And (ComboBox1.Text <> "Loudness & True Peak") _
                        And (ComboBox1.Text <> "DVD") _
                        And (ComboBox1.Text <> "DVD RIP") _
                        And (ComboBox1.Text <> "CD RIP") _
                        And (ComboBox1.Text <> "RAW vers JPEG") _
                        And (ComboBox1.Text <> "Normalisation Audio") _
                        And (ComboBox1.Text <> "Détection de scènes") _
                        And (ComboBox1.Text <> "Web vidéo"))) Then
                savecode = True
                demarrer.PerformClick()
                ' Returning True consumes the key so it does not reach the focused control.
                Return True
            End If
        End If
        Return MyBase.ProcessKeyPreview(m)
    End Function

    'Pour masque les scroll barres (bug WINDOWS 7)

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' mdiClient is Nothing until Form1_Load finds it. Because this runs on every message, the
        ' scroll bars are hidden again after each one; 3 selects both bars and 0 hides them.
        If Not Me.mdiClient Is Nothing Then
            Try
                ShowScrollBar(Me.mdiClient.Handle, 3, 0)
            Catch
            End Try
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Command() gives the raw argument string. Splitting it on quotes turns "a b" "c" into "",
        ' "a b", " ", "c", "", so the empty and single-space pieces are skipped, and i keeps
        ' files(i) equal to arg.
        Dim cmdArgs As String = Command()
        If cmdArgs <> String.Empty Then
            Dim files() As String = cmdArgs.Split(ControlChars.Quote)
            Dim TXT As String = ""
            Dim i As Integer = 0


            Try
                For Each arg In files
                    If Not arg = "" And Not arg = " " Then
                        TXT = IO.Path.GetExtension(files(i))

                        ' A project file opens Montage on the folder that contains it. GoTo Code
                        ' skips the remaining arguments and all the tool checks.
                        If IO.Path.GetFileName(files(i)) = "Projet.enc" Then
                            Montage.ask = False
                            Montage.workflow = IO.Path.GetFullPath(files(i)).Replace("\Projet.enc", "")
                            Montage.Show()
                            GoTo Code
                        End If

                        ' An .enc file holds the mode on its first line, an optional start time on
                        ' its second and codeEXT on its third. For example, " -ss 00:01:30.12"
                        ' gives start1 "00", start2 "01", start3 "30" and start4 "12". A file with
                        ' fewer than three lines throws, and the Catch below reports it.
                        If TXT = ".enc" Then

                            Dim reader As New StreamReader(files(i))
                            Dim texte As String = reader.ReadToEnd
                            reader.Close()
                            Dim fileText() As String = texte.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                            ComboBox1.Text = fileText(0)
                            If Not fileText(1) = Nothing Then
                                Dim text2 As String() = fileText(1).Split(":")
                                Dim text3 As String() = text2(2).Split(".")
                                Form3.start1 = text2(0).Replace(" -ss ", "")
                                Form3.start2 = text2(1)
                                Form3.start3 = text3(0)
                                Form3.start4 = text3(1)
                            End If
                            codeEXT = fileText(2)
                            GoTo Code
                        ElseIf Not TXT = Nothing Then
                            ListBox1.Items.Add(files(i))
                        Else
                            Dim di As New DirectoryInfo(files(i))
                            Dim diar1 As FileInfo() = di.GetFiles()
                            Dim dra As FileInfo
                            For Each dra In diar1
                                ListBox1.Items.Add(dra.FullName)
                            Next dra
                            FindFiles(files(i))
                        End If
                    End If
                    i += 1
                Next

                ' The first list entry is checked again, and a folder found there is expanded.
                ' When the list is empty, Items(0) throws, and the Catch shows the "no files"
                ' message.
                If IO.Path.GetExtension(ListBox1.Items(0)) = Nothing Then
                    Dim di As New DirectoryInfo(ListBox1.Items(0))
                    Dim diar1 As FileInfo() = di.GetFiles()
                    Dim dra As FileInfo
                    For Each dra In diar1
                        ListBox1.Items.Add(dra.FullName)
                    Next dra
                    FindFiles(ListBox1.Items(0))
                End If

            Catch ex As Exception
                MessageBox.Show("Votre dossier ne contient aucun fichier", "Ouvrir dans Shutter Encoder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        Else

            Try
                If DirectoryExists(System.Windows.Forms.Application.StartupPath & "\FFMPEG") = True Then
                    ' Only the year and month of the last write of ffmpeg.exe are compared. An
                    ' earlier year deletes the folder; in the same year, a gap of three months or
                    ' more deletes it (months 02 and 06 give 4). Removing the folder makes the
                    ' tool check below fail, so download.exe then runs. Any failure, such as a
                    ' delete that is refused, shows the administrator message.
                    Dim date1 As String() = My.Computer.FileSystem.GetFileInfo(System.Windows.Forms.Application.StartupPath & "\FFMPEG\ffmpeg.exe").LastWriteTime.ToString("yyyy-MM").Split("-")
                    Dim date2 As String() = My.Computer.Clock.LocalTime.ToString("yyyy-MM").Split("-")

                    If date1(0) < date2(0) Then
                        DeleteDirectory(System.Windows.Forms.Application.StartupPath & "\FFMPEG", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Else
                        If date2(1) - date1(1) >= 3 Then
                            DeleteDirectory(System.Windows.Forms.Application.StartupPath & "\FFMPEG", FileIO.DeleteDirectoryOption.DeleteAllContents)
                        End If
                    End If
                End If
            Catch
                MessageBox.Show("Veuillez lancer le logiciel en mode administrateur", "Une mise à jour des drivers est nécessaire", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try


            'Mise à jour des drivers si les outils sont manquants
            If IO.File.Exists("zip\zip.exe") = True _
            And IO.File.Exists("exiv2\libexpat.dll") = True _
            And IO.File.Exists("exiv2\exiv2.exe") = True _
            And IO.File.Exists("zip\7za.exe") = True _
            And IO.File.Exists("FFMPEG\ffmpeg.exe") = True _
            And IO.File.Exists("FFMPEG\ffprobe.exe") = True _
            And IO.File.Exists("FFMPEG\ffplay.exe") = True _
            And IO.File.Exists("HandBrake\HandBrakeCLI.exe") = True _
            And IO.File.Exists("cdda2wav\cdda2wav.exe") = True _
            And IO.File.Exists("cdda2wav\cygwin1.dll") = True _
            And IO.File.Exists("cdburner\cdbxpcmd.exe") = True _
            And IO.File.Exists("cdburner\cdbxpcmd.exe.manifest") = True _
            And IO.File.Exists("cdburner\CsLib.dll") = True _
            And IO.File.Exists("cdburner\Interop.RocketDivision.StarBurnX.dll") = True _
            And IO.File.Exists("cdburner\Native.CsLib.manifest") = True _
            And IO.File.Exists("cdburner\StarBurn.dll") = True _
            And IO.File.Exists("cdburner\StarBurnX15.dll") = True _
            And IO.File.Exists("youtubedl\youtube-dl.exe") = True _
             And IO.File.Exists("r128\r128gain.exe") = True _
             And IO.File.Exists("r128\r128gain-tools\libsox-2.dll") = True _
             And IO.File.Exists("r128\r128gain-tools\sox.exe") = True _
            And IO.File.Exists("mediainfo\MediaInfo.exe") = True _
            And IO.File.Exists("mediainfo\MediaInfo.dll") = True _
            And IO.File.Exists("dvdauthor\dvdauthor.exe") = True _
                  And IO.File.Exists("dvdauthor\cyggcc_s-1.dll") = True _
                  And IO.File.Exists("dvdauthor\cygz.dll") = True _
                  And IO.File.Exists("dvdauthor\cygwin1.dll") = True _
                  And IO.File.Exists("dvdauthor\cygiconv-2.dll") = True _
                  And IO.File.Exists("dvdauthor\cygxml2-2.dll") = True _
                 And IO.File.Exists("dvdauthor\dvd.xml") = True Then

                ' When every tool is present, a Drivers folder left in the application folder is
                ' removed. Errors are ignored.
                If DirectoryExists(System.Windows.Forms.Application.StartupPath & "\Drivers") Then
                    Try
                        DeleteDirectory(System.Windows.Forms.Application.StartupPath & "\Drivers", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Catch
                    End Try
                End If

            Else
                Try

                    ' The form waits until download.exe exits before it continues loading. If the
                    ' process cannot be started, the application closes.
                    objProcess.StartInfo.FileName = "download.exe"
                    objProcess.Start()
                    objProcess.WaitForExit()

                Catch
                    Application.Exit()
                End Try
            End If

        End If

' Reached by normal flow or by the GoTo jumps from .enc and Projet.enc handling, so this setup
' runs in every case.
Code:

        Try
            ' These keys add a context menu entry for every file and every folder, and associate
            ' .enc files with this executable, which receives the path as its argument. Writing
            ' under ClassesRoot can fail without enough rights; that failure is ignored so startup
            ' still goes on.
            My.Computer.Registry.ClassesRoot.CreateSubKey("*\shell\Ouvrir dans Shutter Encoder")
            My.Computer.Registry.ClassesRoot.CreateSubKey("*\shell\Ouvrir dans Shutter Encoder").SetValue("icon", System.Windows.Forms.Application.ExecutablePath, RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey("*\shell\Ouvrir dans Shutter Encoder\command").SetValue("", System.Windows.Forms.Application.ExecutablePath & " ""%1"" ", RegistryValueKind.String)

            My.Computer.Registry.ClassesRoot.CreateSubKey("Directory\shell\Ouvrir dans Shutter Encoder")
            My.Computer.Registry.ClassesRoot.CreateSubKey("Directory\shell\Ouvrir dans Shutter Encoder").SetValue("icon", System.Windows.Forms.Application.ExecutablePath, RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey("Directory\shell\Ouvrir dans Shutter Encoder\command").SetValue("", System.Windows.Forms.Application.ExecutablePath & " ""%1"" ", RegistryValueKind.String)

            My.Computer.Registry.ClassesRoot.CreateSubKey(".enc").SetValue("", ".enc", RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey(".enc\shell\open\command").SetValue("", System.Windows.Forms.Application.ExecutablePath & " ""%l"" ", RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey(".enc\DefaultIcon").SetValue("", System.Windows.Forms.Application.ExecutablePath)
        Catch
        End Try

        checkdevice.RunWorkerAsync()

        ' The Thumbnails folder is cleared at each start.
        If DirectoryExists(System.Windows.Forms.Application.StartupPath & "\Thumbnails") Then
            DeleteDirectory(System.Windows.Forms.Application.StartupPath & "\Thumbnails", FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If


        ProgressBar2.Hide()


        'CONTROLES POUR CREER LES MDI ET LA VERSION AFFICHEE

        Me.Text = nom

        ' The version is the text after the first "v" of the lowercase title, with "ersion", ")"
        ' and spaces removed. For example, "app (version 9.2)" splits into "app (" and "ersion
        ' 9.2)" and gives "v9.2". An earlier "v" in the title would move the split.
        Dim nom0 As String() = nom.ToLower.Split(CChar("v"))
        Dim num As String = nom0(1).Replace("ersion", "").Replace(")", "").Replace(" ", "")
        Version.Text = "v" & num


        Me.Icon = My.Resources.icon


        Dim graphic As Graphics = CreateGraphics()

        Using graphic

            ' The DPI is stored as text in dpisize. The comparison with 96 converts it back to a
            ' number, and any other value only triggers a warning.
            Dim couche As String = String.Format(graphic.DpiX)
            dpisize = couche
            If Not couche = 96 Then
                MessageBox.Show("Ce logiciel est fait pour un affichage en 96 dpi", "Votre affichage est en " & couche & " dpi", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Using


        ' The MdiClient is given the form's back color and saved for WndProc.
        For Each c As Control In Me.Controls

            If TypeOf c Is System.Windows.Forms.MdiClient Then
                Dim mdi As System.Windows.Forms.MdiClient = DirectCast(c, System.Windows.Forms.MdiClient)
                mdi.BackColor = Me.BackColor
                Me.mdiClient = TryCast(c, System.Windows.Forms.MdiClient)
            End If
        Next

        ' Empty entries and entries starting with "- " act as group headings, but they are
        ' ordinary items. The names are compared as literal text in ProcessKeyPreview and termine.
        ComboBox1.Items.Add("Coupe sans compression")
        ComboBox1.Items.Add("Bout à Bout")
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Conversions sonores :")
        ComboBox1.Items.Add("WAV")
        ComboBox1.Items.Add("MP3")

        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Codecs de montage :")
        ComboBox1.Items.Add("DNxHD 36")
        ComboBox1.Items.Add("DNxHD 120")
        ComboBox1.Items.Add("DNxHD 185")
        ComboBox1.Items.Add("DNxHD 185 X")
        ComboBox1.Items.Add("Apple ProRes Proxy")
        ComboBox1.Items.Add("Apple ProRes 422")
        ComboBox1.Items.Add("Apple ProRes 422 HQ")
        ComboBox1.Items.Add("QT Animation")
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Codecs de sortie :")
        ComboBox1.Items.Add("H.264")
        ComboBox1.Items.Add("Timelapse")
        ComboBox1.Items.Add("DV PAL")
        ComboBox1.Items.Add("QT JPEG")
        ComboBox1.Items.Add("H.265")
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Gravure et récupération :")
        ComboBox1.Items.Add("DVD")
        ComboBox1.Items.Add("DVD RIP")
        ComboBox1.Items.Add("CD RIP")
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Création d'images :")
        ComboBox1.Items.Add("RAW vers JPEG")
        ComboBox1.Items.Add("Image")
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Analyse :")
        ComboBox1.Items.Add("Loudness & True Peak")
        ComboBox1.Items.Add("Normalisation Audio")
        ComboBox1.Items.Add("Détection de scènes")
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Téléchargement :")
        ComboBox1.Items.Add("Web vidéo")


        'Ajout des formats vidéos
        ComboBox2.Items.Add("aucun")
        ComboBox2.Items.Add(".mp3")
        ComboBox2.Items.Add(".wav")
        ComboBox2.Items.Add(".avi")
        ComboBox2.Items.Add(".mp4")
        ComboBox2.Items.Add(".mov")
        ComboBox2.Items.Add(".mkv")
        ComboBox2.Items.Add(".mts")
        ComboBox2.Items.Add(".mxf")
        ComboBox2.Items.Add(".mpg")
        ComboBox2.Items.Add(".jpg")
        ComboBox2.Items.Add(".png")
        ComboBox2.Items.Add(".tif")
        ComboBox2.Items.Add(".cr2")
        ComboBox2.Items.Add(".nef")

        ' The first extension entry, "aucun", is the default selection.
        ComboBox2.Text = "aucun"


        ' Enter clicks demarrer.
        Me.AcceptButton = demarrer


        ' Form2 opens inside this window as an MDI child.
        Form2.MdiParent = Me
        Form2.Visible = True
        destination.AllowDrop = True

        ' The window starts at its minimum size.
        Me.Size = MinimumSize


        ClicDroit.SetToolTip(dest, "Clic-droit disponible...")

    End Sub

    Private Sub Form1_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Astuces opens unless NoNews.txt exists next to the executable. The update check starts
        ' here, after the window is shown, and runs in the background.
        If Not IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\NoNews.txt") Then
            Astuces.Show()
        End If
        newversion.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Runs on a worker thread. Every error, whether in the request or in the parsing, is swallowed
    ''' by the nested Try blocks, so a failed check is silent.
    ''' </summary>
    Private Sub newversion_DoWork(sender As Object, e As DoWorkEventArgs) Handles newversion.DoWork
        Try

            Dim request As FtpWebRequest
            Dim fileEntry As String
            request = DirectCast(WebRequest.Create("ftp://updates.example/ShutterEncoder/"), FtpWebRequest)
            request.Credentials = New NetworkCredential("<FTP_USER>", "<FTP_PASSWORD>")
            request.KeepAlive = True
            request.Method = WebRequestMethods.Ftp.ListDirectory
            Dim reader As StreamReader = Nothing
            Dim response As WebResponse = Nothing
            Dim latest As String = Nothing

            Try
                response = request.GetResponse()
                reader = New StreamReader(response.GetResponseStream())

                While Not reader.EndOfStream
                    fileEntry = reader.ReadLine()
                    ' Only entries that contain the product word in the test and do not contain
                    ' "portable" are considered.
                    If fileEntry.ToLower.Contains("shutter") And Not fileEntry.ToLower.Contains("portable") Then

                        'vérifier si une nouvelle version est disponible
                        Dim nom0 As String() = fileEntry.ToLower.Split(CChar("v"))
                        Dim nom1 As String() = nom.ToLower.Split(CChar("v"))

                        ' Same parsing as the title in Form1_Load, with the extension dropped. For
                        ' example, "app version 9.3.exe" splits into "app " and "ersion 9.3.exe"
                        ' and gives " 9.3"; CompareVersions trims the spaces.
                        Dim upnum As String = IO.Path.GetFileNameWithoutExtension(nom0(1).Replace("ersion", "").Replace(")", ""))
                        Dim num As String = nom1(1).Replace("ersion", "").Replace(")", "")

                        ' latest keeps the highest version seen so far, and downloadfile keeps the
                        ' entry that holds it, whatever order the listing comes in.
                        If latest Is Nothing OrElse CompareVersions(upnum, latest) > 0 Then
                            downloadfile = fileEntry
                            latest = upnum
                        End If

                        ' The user is asked once for each newer entry, and the last answer sets
                        ' startupdate; 6 is the value of DialogResult.Yes.
                        If CompareVersions(upnum, num) > 0 Then
                            Dim result As String = MessageBox.Show("Voulez-vous la télécharger ?", "Une nouvelle mise à jour est disponible", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                            If result = 6 Then
                                startupdate = 1
                            Else
                                startupdate = 0
                            End If
                        End If
                    End If
                End While

            Catch
            Finally
                ' The reader and the response are closed even when reading fails.
                If reader IsNot Nothing Then reader.Close()
                If response IsNot Nothing Then response.Close()
            End Try


        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Compares the dot-separated parts as numbers from left to right, with a missing part counting
    ''' as 0. So "9.10" ranks above "9.9", and "9.2" equals "9.2.0". The result is negative, zero or
    ''' positive.
    ''' </summary>
    Private Shared Function CompareVersions(ByVal a As String, ByVal b As String) As Integer
        Dim pa As String() = a.Trim().Split("."c)
        Dim pb As String() = b.Trim().Split("."c)
        For k As Integer = 0 To Math.Max(pa.Length, pb.Length) - 1
            ' Val reads only the leading digits of a part, so "3b" counts as 3 and a part with no
            ' digits counts as 0.
            Dim va As Integer = If(k < pa.Length, CInt(Val(pa(k))), 0)
            Dim vb As Integer = If(k < pb.Length, CInt(Val(pb(k))), 0)
            If va <> vb Then Return va.CompareTo(vb)
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Runs on the UI thread after the check. startupdate is 1 only if the user answered yes; the
    ''' main window is then hidden and Form10 is shown.
    ''' </summary>
    Private Sub newversion_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles newversion.RunWorkerCompleted
        If startupdate = 1 Then
            Me.Hide()
            Form10.Show()
        End If

    End Sub
End Class
End Namespace

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO
Imports System.Diagnostics
Imports System.IO.Ports
Imports System.IO.File
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Text
Imports System.Runtime.InteropServices.Marshal
Imports System.ComponentModel.Design

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form


    ''' <summary>
    ''' Runs once when the form loads and picks one of three start paths. If the program was
    ''' launched with arguments, it reads them as paths. If not, and every helper file listed below
    ''' exists, it removes the Drivers folder. Otherwise it runs download.exe and waits for it. All
    ''' three paths then reach the label suite, which registers the shell entries, starts device
    ''' detection, clears Thumbnails, checks the screen DPI and fills both combo boxes.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Lire depuis la ligne de commande
        Dim ligne As String = Command()

        ' Command() returns only the arguments after the executable name. An empty string means a
        ' plain launch, which goes to the helper-file check instead.
        If ligne <> String.Empty Then

            ' Only quoted paths are separated by this split. The shell command registered below
            ' passes "%1" followed by a space, so Command() gives "C:\a b.mp4" plus a trailing
            ' space. That splits into an empty string, C:\a b.mp4 and a single space, and the test
            ' at the next If skips the empty and space pieces.
            Dim tabligne() As String = ligne.Split(""""c) ' découper la chaine de caracteres

            Dim str As String
            ' i is advanced for every piece, skipped ones included, so tabligne(i) always names
            ' the same element as str.
            Dim i As Integer 'index du tableau
            Try
                For Each str In tabligne

                    If str <> "" And str <> " " Then
                        ' GetExtension returns an empty string for a path without a dot extension,
                        ' which sends that argument to the folder branch below.
                        Dim extension As String = System.IO.Path.GetExtension(tabligne(i)) 'définir l'extension du fichier

                        'A PROJECT FILE
                        If System.IO.Path.GetFileName(tabligne(i)) = "Projet.enc" Then
                            ' A file named exactly Projet.enc opens Montage, with the project's
                            ' folder as workflow and ask set to False. The GoTo then leaves the
                            ' loop, so any further arguments are ignored.
                            Montage.ask = False
                            Montage.workflow = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(tabligne(i)))
                            Montage.Show()
                            GoTo suite
                        End If

                        'METADATA & CROP FILE
                        If extension = ".enc" Then
                            Dim objReader As New System.IO.StreamReader(tabligne(i))
                            Dim metadata As String
                            metadata = objReader.ReadToEnd()
                            objReader.Close()
                            Dim tablig() As String = metadata.Split(New String() {vbCrLf}, StringSplitOptions.None)
                            ComboBox1.Text = tablig(0)
                            ' Comparing a string with Nothing treats Nothing as an empty string,
                            ' so an empty second line skips the start time. Example: " -ss
                            ' 00:01:02.50" splits on ":" into " -ss 00", "01", "02.50". That gives
                            ' start1 "00", start2 "01", start3 "02" and start4 "50". The seconds
                            ' part must contain a dot, or tablignou(1) throws.
                            If tablig(1) <> Nothing Then
                                Dim timeraw() As String = tablig(1).Split(":"c)
                                Dim tablignou() As String = timeraw(2).Split("."c)
                                Form3.start1 = timeraw(0).Replace(" -ss ", "")
                                Form3.start2 = timeraw(1)
                                Form3.start3 = tablignou(0)
                                Form3.start4 = tablignou(1)
                            End If
                            ' After a settings file, the GoTo skips the other arguments and the
                            ' post-loop folder expansion.
                            codeEXT = tablig(2)
                            GoTo suite
                        End If

                        ' A piece with an extension is added as a file. Without one, it is treated
                        ' as a folder: its top-level files are listed and the folder is then
                        ' passed to FindFiles.
                        If extension <> Nothing Then
                            ListBox1.Items.Add(tabligne(i))
                        Else
                            'lister le contenu du dossier
                            Dim dirInfo As New System.IO.DirectoryInfo(tabligne(i))
                            Dim fichiers As System.IO.FileInfo() = dirInfo.GetFiles()
                            Dim finfo As System.IO.FileInfo
                            For Each finfo In fichiers
                                ListBox1.Items.Add(finfo.FullName)
                            Next finfo

                            FindFiles(tabligne(i))
                        End If

                    End If

                    i = i + 1
                Next str

                'ajouter le contenu si un seul dossier est séléctionné
                If System.IO.Path.GetExtension(ListBox1.Items.Item(0)) = Nothing Then
                    Dim dirInfo As New System.IO.DirectoryInfo(ListBox1.Items.Item(0))
                    Dim fichiers As System.IO.FileInfo() = dirInfo.GetFiles()
                    Dim finfo As System.IO.FileInfo
                    For Each finfo In fichiers
                        ListBox1.Items.Add(finfo.FullName)
                    Next finfo

                    FindFiles(ListBox1.Items.Item(0))
                End If
            Catch ex As ArgumentOutOfRangeException
                ' Reached when a folder argument added nothing to the list, because of the Item(0)
                ' access above.
                MessageBox.Show("Votre dossier ne contient aucun fichier", "Ouvrir dans Shutter Encoder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Catch ex As Exception
                ' Any other failure, such as an unreadable .enc or a missing folder, shows the
                ' exception text. Execution then falls through to suite.
                MessageBox.Show(ex.Message, "Ouvrir dans Shutter Encoder", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try


        ElseIf File.Exists("zip\zip.exe") And File.Exists("exiv2\libexpat.dll") And File.Exists("exiv2\exiv2.exe") And File.Exists("zip\7za.exe") And File.Exists("FFMPEG\ffmpeg.exe") And File.Exists("FFMPEG\ffprobe.exe") And File.Exists("FFMPEG\ffplay.exe") And File.Exists("HandBrake\HandBrakeCLI.exe") And File.Exists("cdda2wav\cdda2wav.exe") And File.Exists("cdda2wav\cygwin1.dll") And File.Exists("cdburner\cdbxpcmd.exe") And File.Exists("cdburner\cdbxpcmd.exe.manifest") And File.Exists("cdburner\CsLib.dll") And File.Exists("cdburner\Interop.RocketDivision.StarBurnX.dll") And File.Exists("cdburner\Native.CsLib.manifest") And File.Exists("cdburner\StarBurn.dll") And File.Exists("cdburner\StarBurnX15.dll") And File.Exists("youtubedl\youtube-dl.exe") And File.Exists("r128\r128gain.exe") And File.Exists("r128\r128gain-tools\libsox-2.dll") And File.Exists("r128\r128gain-tools\sox.exe") And File.Exists("mediainfo\MediaInfo.exe") And File.Exists("mediainfo\MediaInfo.dll") And File.Exists("dvdauthor\dvdauthor.exe") And File.Exists("dvdauthor\cyggcc_s-1.dll") And File.Exists("dvdauthor\cygz.dll") And File.Exists("dvdauthor\cygwin1.dll") And File.Exists("dvdauthor\cygiconv-2.dll") And File.Exists("dvdauthor\cygxml2-2.dll") And File.Exists("dvdauthor\dvd.xml") Then

            ' Reached only on a plain launch when every listed helper exists. These File.Exists
            ' paths are relative, so they resolve against the current directory, while Drivers is
            ' located under StartupPath. Failures deleting it are ignored.
            If DirectoryExists(Application.StartupPath & "\Drivers") Then
                Try
                    DeleteDirectory(Application.StartupPath & "\Drivers", FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch
                End Try
            End If

        Else
            ' If any helper is missing, download.exe runs through the shared objProcess.
            ' WaitForExit blocks the UI thread until it ends. If the start fails, Application.Exit
            ' is requested.
            Try
                objProcess.StartInfo.FileName = "download.exe"
                objProcess.Start()
                objProcess.WaitForExit()
            Catch
                Application.Exit()
            End Try

        End If

' Target of both GoTo statements and the end of all three branches, so everything below runs on
' every launch.
suite:
        'Alimenter la BDD
        Try
            ' Writes context-menu verbs under HKEY_CLASSES_ROOT for all files (*) and for folders.
            ' Each command runs this executable with the quoted path, which is what the Command()
            ' parsing above receives on later launches. Writing there can fail without
            ' administrator rights, and the empty Catch then skips the remaining registrations.
            My.Computer.Registry.ClassesRoot.CreateSubKey("*\shell\" & "Ouvrir dans Shutter Encoder")
            My.Computer.Registry.ClassesRoot.CreateSubKey("*\shell\" & "Ouvrir dans Shutter Encoder").SetValue("icon", Application.ExecutablePath, RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey("*\shell\" & "Ouvrir dans Shutter Encoder\command").SetValue("", Application.ExecutablePath & " " & Chr(34) & "%1" & Chr(34) & " ", RegistryValueKind.String)
            '
            My.Computer.Registry.ClassesRoot.CreateSubKey("Directory\shell\" & "Ouvrir dans Shutter Encoder")
            My.Computer.Registry.ClassesRoot.CreateSubKey("Directory\shell\" & "Ouvrir dans Shutter Encoder").SetValue("icon", Application.ExecutablePath, RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey("Directory\shell\" & "Ouvrir dans Shutter Encoder\command").SetValue("", Application.ExecutablePath & " " & Chr(34) & "%1" & Chr(34) & " ", RegistryValueKind.String)
            ' Makes .enc its own type key, whose open command and default icon point at this
            ' executable. Double-clicking a .enc file therefore reaches the .enc branches above.
            My.Computer.Registry.ClassesRoot.CreateSubKey(".enc").SetValue("", ".enc", RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey(".enc\shell\open\command").SetValue("", Application.ExecutablePath & " " & Chr(34) & "%l" & Chr(34) & " ", RegistryValueKind.String)
            My.Computer.Registry.ClassesRoot.CreateSubKey(".enc\DefaultIcon").SetValue("", Application.ExecutablePath)
        Catch
        End Try

        'Detecter les périphériques
        checkdevice.RunWorkerAsync()

        ' Clears leftover thumbnails from a previous run. There is no Try here, so a deletion
        ' error leaves Load with an exception.
        If DirectoryExists(Application.StartupPath & "\Thumbnails") Then
            DeleteDirectory(Application.StartupPath & "\Thumbnails", FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If


        ProgressBar2.Hide()

        ' The title nom is also parsed in newversion_DoWork, which takes the running version from
        ' the text after its first "v".
        Me.Text = nom
        Me.Icon = My.Resources.icon

        Dim objGraphics As Graphics  ' récupérer la définition d'écran (preferences écran)
        objGraphics = CreateGraphics()
        Try
            ' String.Format turns DpiX into text, which is then compared with 96 by implicit
            ' conversion. Example: 125% scaling gives 120 and shows the warning. dpisize keeps the
            ' text value.
            Dim dpi As String = String.Format(objGraphics.DpiX)
            dpisize = dpi
            If dpi <> 96 Then
                MessageBox.Show("Ce logiciel est fait pour un affichage en 96 dpi", "Votre affichage est en " & dpi & " dpi", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Finally
            ' The Finally disposes the Graphics even if the message box throws.
            If Not (objGraphics Is Nothing) Then
                objGraphics.Dispose()
            End If
        End Try

        ' The assignment to MdiClient throws InvalidCastException for every other control, and the
        ' empty Catch skips it. Only the MDI client area therefore takes the form's BackColor.
        Dim ctl As Control ' enlever le background du fenêtre Mdi
        For Each ctl In Me.Controls
            Try
                Dim zoneMdi As MdiClient = ctl
                zoneMdi.BackColor = MyBase.BackColor
            Catch
            End Try
        Next

        'set combox
        ComboBox1.Items.Add("Coupe sans compression")
        ComboBox1.Items.Add("Bout à Bout")
        ' Empty strings and entries starting with "- " act as separators and headings between the
        ' real functions. Function names are compared as literal text elsewhere, for example in
        ' the Ctrl+S test, and the first line of a settings .enc is placed in ComboBox1.Text.
        ' Renaming an entry needs matching changes there.
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Conversions sonores :")
        ComboBox1.Items.Add("WAV")
        ComboBox1.Items.Add("MP3")
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Codecs de montage :")
        ComboBox1.Items.Add("DNxHD 36")
        ComboBox1.Items.Add("DNxHD 120")
        ComboBox1.Items.Add("DNxHD 185 X")
        ComboBox1.Items.Add("Apple ProRes Proxy")
        ComboBox1.Items.Add("Apple ProRes 422")
        ComboBox1.Items.Add("Apple ProRes 422 HQ")
        ComboBox1.Items.Add("QT Animation")
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Codecs de sortie :")
        ComboBox1.Items.Add("H.264 (très bas débit)")
        ComboBox1.Items.Add("H.264 (bas débit)")
        ComboBox1.Items.Add("H.264 (débit standard)")
        ComboBox1.Items.Add("H.264 (très haut débit)")
        ComboBox1.Items.Add("H.264 (paramétrable)")
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("H.265 (paramétrable)")
        ComboBox1.Items.Add("Timelapse")
        ComboBox1.Items.Add("DV PAL")
        ComboBox1.Items.Add("QT JPEG")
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
        ComboBox1.Items.Add("Waveform vidéo")
        ComboBox1.Items.Add("Histogramme vidéo")
        ComboBox1.Items.Add("StoryBoard")
        ComboBox1.Items.Add("")
        ComboBox1.Items.Add("- Téléchargement :")
        ComboBox1.Items.Add("Web vidéo")

        ' ComboBox2 lists extensions, with "aucun" as the initial choice.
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
        ComboBox2.Text = "aucun"


        ' Enter clicks demarrer; Ctrl+S reaches the same button through ProcessKeyPreview.
        Me.AcceptButton = demarrer


    End Sub

    ''' <summary>
    ''' The update check starts only once the form is visible, so the FTP listing does not delay the
    ''' first paint.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'vérifier la mise à jour
        newversion.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Message 256 is WM_KEYDOWN, and its WParam carries the virtual-key code, cast here to Keys.
    ''' For Ctrl+S, savecode is set before demarrer is clicked, and returning True keeps the key
    ''' from reaching the focused control. Every other key goes to the base handler.
    ''' </summary>
    Protected Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean 'raccourcis clavier Ctrl+S

        If m.Msg = 256 Then
            Dim key As Keys = CType(CInt(m.WParam), Keys)
            ' Ctrl+S is ignored for the functions listed here, such as concatenation, timelapse,
            ' disc, rip, analysis and download modes.
            If key = Keys.S And My.Computer.Keyboard.CtrlKeyDown = True And ComboBox1.Text <> "Bout à Bout" And ComboBox1.Text <> "Timelapse" And ComboBox1.Text <> "Loudness & True Peak" And ComboBox1.Text <> "DVD" And ComboBox1.Text <> "DVD RIP" And ComboBox1.Text <> "CD RIP" And ComboBox1.Text <> "RAW vers JPEG" And ComboBox1.Text <> "Normalisation Audio" And ComboBox1.Text <> "StoryBoard" And ComboBox1.Text <> "Web vidéo" And ComboBox1.Text <> "Waveform vidéo" And ComboBox1.Text <> "Histogramme vidéo" Then
                savecode = True
                demarrer.PerformClick()
                Return True
            End If
        End If

        Return MyBase.ProcessKeyPreview(m)
    End Function


    '===================================================================================================================================================================================================================================================================================================================================================================================================================================================
    'Chercher une nouvelle mise à jour
    '===================================================================================================================================================================================================================================================================================================================================================================================================================================================

    Private Sub newversion_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles newversion.DoWork
        ' Runs on the newversion worker thread. The outer empty Catch drops errors from building
        ' the request, and the inner one drops network or parsing errors, so a failed check is
        ' silent.
        Try
            Dim ftpthread As System.Net.FtpWebRequest = System.Net.WebRequest.Create("ftp://ftp.updates.example/ShutterEncoder/")
            ftpthread.Credentials = New System.Net.NetworkCredential("FTP_USER", "FTP_PASSWORD")
            ftpthread.KeepAlive = True
            ' ListDirectory returns one entry name per line, read below until the stream ends.
            ftpthread.Method = System.Net.WebRequestMethods.Ftp.ListDirectory
            Dim objReader As System.IO.StreamReader = Nothing ' declaration du lecteur de résultat FTP
            Dim ftpResponse As System.Net.WebResponse = Nothing
            Dim latest As String = Nothing

            Try

                ftpResponse = ftpthread.GetResponse()
                objReader = New System.IO.StreamReader(ftpResponse.GetResponseStream())
                Dim files As String = Nothing
                Do Until objReader.EndOfStream
                    files = objReader.ReadLine()
                    ' ToLower makes both substring tests case-insensitive. Entries containing
                    ' "portable" are never considered.
                    If files.ToLower.Contains("shutter") And Not files.ToLower.Contains("portable") Then
                        ' The version is the text after the first "v". Example: "app (version
                        ' 3.5).exe" lowercased splits into "app (" and "ersion 3.5).exe". Removing
                        ' "ersion" and ")" leaves " 3.5.exe", and dropping the extension gives "
                        ' 3.5".
                        Dim ListNumber() As String = files.ToLower.Split("v")
                        ' The title is cut the same way but without extension stripping. Example:
                        ' "app (version 3.4)" gives " 3.4".
                        Dim ListNamber() As String = nom.ToLower.Split("v")
                        Dim filenumber As String = Path.GetFileNameWithoutExtension(ListNumber(1).Replace("ersion", "").Replace(")", ""))
                        Dim Namnumber As String = ListNamber(1).Replace("ersion", "").Replace(")", "")
                        ' Keeps the highest version seen so far in latest, and its entry name in
                        ' downloadfile.
                        If latest Is Nothing OrElse CompareVersions(filenumber, latest) > 0 Then
                            downloadfile = files
                            latest = filenumber
                        End If
                        ' Each listed entry newer than the running version shows its own prompt.
                        ' When several are newer, the last answer decides startupdate.
                        If CompareVersions(filenumber, Namnumber) > 0 Then
                            Dim result As String = MessageBox.Show("Voulez-vous la télécharger ?", "Une nouvelle mise à jour est disponible", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                            If result = DialogResult.Yes Then
                                startupdate = 1
                            Else
                                startupdate = 0
                            End If
                        End If
                    End If
                Loop

            Catch
            Finally
                ' The Finally closes the reader and response even after the inner Catch has
                ' swallowed an error.
                If objReader IsNot Nothing Then
                    objReader.Close()
                End If
                If ftpResponse IsNot Nothing Then
                    ftpResponse.Close()
                End If
            End Try

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Compares dotted versions numerically, part by part, and returns the sign of the first
    ''' difference. Missing parts count as 0, and Val reads leading digits, ignoring the spaces Trim
    ''' leaves and any text after the digits. Example: "3.10" against "3.9" compares 10 with 9 and
    ''' returns 1, where a text comparison would rank it lower. "3.4" against "3.4.0" returns 0.
    ''' </summary>
    Private Shared Function CompareVersions(ByVal a As String, ByVal b As String) As Integer
        Dim pa As String() = a.Trim().Split("."c)
        Dim pb As String() = b.Trim().Split("."c)
        For k As Integer = 0 To Math.Max(pa.Length, pb.Length) - 1
            Dim va As Integer = If(k < pa.Length, CInt(Val(pa(k))), 0)
            Dim vb As Integer = If(k < pb.Length, CInt(Val(pb(k))), 0)
            If va <> vb Then Return va.CompareTo(vb)
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Runs on the UI thread once the check ends. Only a Yes answer hides this form and shows
    ''' Form10.
    ''' </summary>
    Private Sub newversion_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles newversion.RunWorkerCompleted
        If startupdate = 1 Then
            Me.Hide()
            Form10.Show()
        End If
    End Sub
    '=======================================================================================================================================================================================================================================================================================================================================================================================
    'fermer apps
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormClosed

        ' Each shared process is killed in its own Try, so one that never started or has already
        ' exited throws only inside its own block and the rest are still stopped.
        Try
            objinfo.Kill()
        Catch
        End Try
        Try
            objinfo2.Kill()
        Catch
        End Try
        Try
            objlufs.Kill()
        Catch
        End Try
        Try
            objweb.Kill()
        Catch
        End Try
        Try
            objProcess.Kill()
        Catch
        End Try
        Try
            objframe.Kill()
        Catch
        End Try
        Try
            objburn.Kill()
        Catch
        End Try
        Try
            objripcd.Kill()
        Catch
        End Try
        Try
            objrip.Kill()
        Catch
        End Try
        Try
            objdvd.Kill()
        Catch
        End Try
        Try
            player.Kill()
        Catch
        End Try


        ' CancelAsync only requests a stop; each worker ends early only if its own code checks
        ' CancellationPending.
        directupload.CancelAsync()
        Cut.CancelAsync()
        wave.CancelAsync()
        mp3.CancelAsync()
        DNxHD36.CancelAsync()
        DNxHD120.CancelAsync()
        DNxHD185X.CancelAsync()
        prores.CancelAsync()
        proreshq.CancelAsync()
        Animation.CancelAsync()
        h264_TBD.CancelAsync()
        h264_BD.CancelAsync()
        h264_DS.CancelAsync()
        h264_THD.CancelAsync()
        h264_parametrable.CancelAsync()
        DV.CancelAsync()
        Timelapse.CancelAsync()
        jpeg.CancelAsync()
        Vignettes.CancelAsync()
        dvd.CancelAsync()
        rip.CancelAsync()
        ripcd.CancelAsync()
        youtube.CancelAsync()


        ' The temporary and thumbnail folders are removed after the kills, since a running process
        ' could still hold files in them. Deletion errors are ignored.
        Try
            My.Computer.FileSystem.DeleteDirectory(worktemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try
        Try
            My.Computer.FileSystem.DeleteDirectory(thumbnails, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
        End Try

    End Sub


    '=========================================================================================================================================================================================================================================================================================================================================================

    Private Sub help()
        ' The document address is handed to the shell, which opens it in the default handler for
        ' that link. The cursor is reset afterwards.
        Dim launch As New Process()
        launch.StartInfo.FileName = "http://www.videotools.example/doc/Documentation%20Shutter%20Encoder.pdf"
        launch.Start()
        Cursor = Cursors.Default

    End Sub
    '======================================================================================================================================================================================================================================================================================================================================================================

    Private Sub SetBackGroundColorOfMDIForm()
        ' Sets the MDI client area's BackColor to Color.Empty, unlike Load, which copies the
        ' form's BackColor into it.
        Dim ctl As Control
        For Each ctl In Controls
            If TypeOf ctl Is MdiClient Then
                ' Set the background color to default color by called BackColor.Empty
                ctl.BackColor = Drawing.Color.Empty
            End If
        Next

    End Sub

    ''' <summary>
    ''' The shared player field is configured for a hidden ffplay whose standard error is
    ''' redirected, so LireErreursLecteur can read it.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        player.StartInfo.FileName = "FFMPEG\ffplay.exe"
        player.StartInfo.CreateNoWindow = True
        player.StartInfo.UseShellExecute = False
        player.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        player.StartInfo.RedirectStandardError = True

        ' In playlist mode, a running BackPlay gets iplay set one below the selection and the
        ' current player killed, and BackPlay is left running. Otherwise StopPlay is reset and
        ' BackPlay starts from the selection, or from the previous iplay when nothing is selected.
        If Playlist.Text = "Quitter Mode Playlist" Then
            If BackPlay.IsBusy Then
                iplay = ListBox1.SelectedIndex - 1
                Try
                    player.Kill()
                Catch
                End Try
            Else
                StopPlay = 0
                If ListBox1.SelectedItems.Count <> 0 Then
                    iplay = ListBox1.SelectedIndex
                End If

                BackPlay.RunWorkerAsync()
            End If
            PSong.Enabled = False
            PaSong.Enabled = True
        Else
            ' Outside playlist mode, ffplay opens the selected item directly. A background thread
            ' then reads its error output, and IsBackground keeps that thread from holding the
            ' application open.
            player.StartInfo.Arguments = "-i " & Chr(34) & ListBox1.SelectedItem & Chr(34)
            player.Start()
            Dim lecture As New System.Threading.Thread(AddressOf LireErreursLecteur)
            lecture.IsBackground = True
            ' The selected item is passed to the thread so the error message can name the file.
            lecture.Start(ListBox1.SelectedItem)

        End If

    End Sub

    ''' <summary>
    ''' ReadToEnd blocks until ffplay closes its error stream, normally when it exits. Draining the
    ''' redirected stream also keeps ffplay from stalling on a full pipe. The "Invalid data found"
    ''' text printed by ffmpeg tools triggers the read-error message.
    ''' </summary>
    Private Sub LireErreursLecteur(ByVal fichier As Object)
        Do
            Dim stderror As System.IO.StreamReader = player.StandardError
            Dim ErrorOut As String = stderror.ReadToEnd()
            If ErrorOut.Contains("Invalid data found") Then
                MessageBox.Show("Impossible de lire le fichier : " & Path.GetFileName(CStr(fichier)), "Erreur de lecture", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Loop Until player.HasExited = True
    End Sub


    ''' <summary>
    ''' In playlist mode, Space clicks whichever of play or pause is enabled, and the numeric keypad
    ''' + and - click plus and moins. These key tests run before the list edits below.
    ''' </summary>
    Private Sub Listbox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        If Playlist.Text = "Quitter Mode Playlist" Then
            If e.KeyCode = Keys.Space Then
                If PSong.Enabled Then
                    PSong.PerformClick()
                ElseIf PaSong.Enabled Then
                    PaSong.PerformClick()
                End If
            ElseIf e.KeyCode = Keys.Add Then
                plus.PerformClick()
            ElseIf e.KeyCode = Keys.Subtract Then
                moins.PerformClick()
            End If
        End If


        ' Delete and Backspace keep removing SelectedItem until nothing is selected, which clears
        ' a multi-selection one item at a time.
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
            Do While ListBox1.SelectedItems.Count > 0
                ListBox1.Items.Remove(ListBox1.SelectedItem)
            Loop
        End If

        ' ModifierKeys must equal Control exactly, so Ctrl+Shift+A does not select all.
        If (e.KeyCode = Keys.A) And (Control.ModifierKeys = Keys.Control) Then
            For index As Integer = 0 To ListBox1.Items.Count - 1
                ListBox1.SetSelected(index, True)
            Next
        End If

        ' comboxbox2 runs after every key press, including keys that changed nothing.
        comboxbox2()

    End Sub


    ''' <summary>
    ''' The info menu opens at the cursor only for a right click while an item is selected.
    ''' </summary>
    Private Sub ListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
        If ListBox1.SelectedItem <> Nothing Then
            If e.Button = Windows.Forms.MouseButtons.Right Then
                info.Show(MousePosition)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a right click opens the server menu, at the screen position of the cursor.
    ''' </summary>
    Private Sub Dest_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            server.Show(MousePosition)
        End If
    End Sub


    ''' <summary>
    ''' Clicking mediainfo passes straight to videoinfo.
    ''' </summary>
    Private Sub mediainfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mediainfo.Click
        videoinfo()
    End Sub

End Class
End Namespace

Imports System.IO
Imports Microsoft.Win32
Imports System.Net


Namespace FFMPEG
''' <summary>
''' Form that fetches the external command-line tools into a Drivers folder under the startup path,
''' unpacks them and sorts their files into per-tool folders. A download worker fetches the archives
''' one after another. When it completes, an extract step runs and then an install worker, which
''' closes the form when it is done. The shared fields url, urlfile and progressbar describe the
''' current download, so only one download may run at a time.
''' </summary>
Public Class demarrage

    Private WithEvents httpclient As WebClient
    ''' <summary>
    ''' Address of the file now being fetched; it is set before each completed() or downloadfile()
    ''' call and is also read by completed() to ask the server for its size.
    ''' </summary>
    Private url As String
    ''' <summary>
    ''' File name under Drivers for the current download; client_ProgressChanged also uses it to
    ''' pick the progress formula, and client_DownloadCompleted uses it to find a partial file to
    ''' delete.
    ''' </summary>
    Private urlfile As String
    ''' <summary>
    ''' The progress bar that belongs to the current tool group, held as Object so its Value is set
    ''' late-bound; it must be reassigned before each group, or the progress of one tool would land
    ''' on another tool's bar.
    ''' </summary>
    Private progressbar As Object
    ''' <summary>
    ''' Set to True by client_DownloadCompleted and polled every 100 ms by the download worker;
    ''' downloadfile resets it to False before each start.
    ''' </summary>
    Private complete As Boolean = False
    ''' <summary>
    ''' Result of the last completed() call: True when the file under Drivers exists and its length
    ''' agrees with the server's Content-Length.
    ''' </summary>
    Private completedfile As Boolean = False
    ''' <summary>
    ''' One WebClient is reused for every download, which is why the worker waits for each file to
    ''' finish before it starts the next one.
    ''' </summary>
    Private Client As WebClient = New WebClient()

    Private Sub LOAD_load() Handles MyBase.Load

        ' 314x184 is the collapsed size; details_Click switches between this and the expanded
        ' 314x381.
        Me.Size = New System.Drawing.Size(314, 184)

        Me.Icon = My.Resources.icon

        ' An existing Drivers folder shows that an earlier run got at least this far, so the
        ' button is relabelled to offer resuming instead of creating the folder.
        If FileIO.FileSystem.DirectoryExists(Application.StartupPath & "\Drivers") = False Then
            FileIO.FileSystem.CreateDirectory(Application.StartupPath & "\Drivers")

        Else

            Download.Text = "Reprendre le téléchargement des drivers"

        End If


    End Sub

    Private Sub LOAD_close() Handles MyBase.FormClosed

        ' Both the worker and the in-flight WebClient transfer are cancelled so that neither keeps
        ' writing into Drivers after the form is gone.
        BackgroundDowload.CancelAsync()
        Client.CancelAsync()

        '---------If a driver is missing--------'

        If File.Exists("zip\zip.exe") = True _
       And File.Exists("exiv2\libexpat.dll") = True _
        And File.Exists("exiv2\exiv2.exe") = True _
        And File.Exists("zip\7za.exe") = True _
       And File.Exists("FFMPEG\ffmpeg.exe") = True _
        And File.Exists("FFMPEG\ffprobe.exe") = True _
        And File.Exists("FFMPEG\ffplay.exe") = True _
            And File.Exists("HandBrake\HandBrakeCLI.exe") = True _
         And File.Exists("cdda2wav\cdda2wav.exe") = True _
        And File.Exists("cdda2wav\cygwin1.dll") = True _
            And File.Exists("cdburner\cdbxpcmd.exe") = True _
           And File.Exists("cdburner\cdbxpcmd.exe.manifest") = True _
            And File.Exists("cdburner\CsLib.dll") = True _
           And File.Exists("cdburner\Interop.RocketDivision.StarBurnX.dll") = True _
           And File.Exists("cdburner\Native.CsLib.manifest") = True _
           And File.Exists("cdburner\StarBurn.dll") = True _
           And File.Exists("cdburner\StarBurnX15.dll") = True _
        And File.Exists("youtubedl\youtube-dl.exe") = True _
         And File.Exists("r128\r128gain.exe") = True _
         And File.Exists("r128\r128gain-tools\libsox-2.dll") = True _
         And File.Exists("r128\r128gain-tools\sox.exe") = True _
        And File.Exists("mediainfo\MediaInfo.exe") = True _
         And File.Exists("mediainfo\MediaInfo.dll") = True _
         And File.Exists("dvdauthor\dvdauthor.exe") = True _
        And File.Exists("dvdauthor\cyggcc_s-1.dll") = True _
           And File.Exists("dvdauthor\cygz.dll") = True _
           And File.Exists("dvdauthor\cygwin1.dll") = True _
           And File.Exists("dvdauthor\cygiconv-2.dll") = True _
           And File.Exists("dvdauthor\cygxml2-2.dll") = True Then
            


        Else

            ' The warning is shown only when at least one of the listed files is missing; these
            ' paths are relative, so they resolve against the current directory.
            MessageBox.Show("Toutes les fonctions ne sont pas disponibles !", "Vous n'avez pas fini d'installer tous les logiciels requis", MessageBoxButtons.OK, MessageBoxIcon.Warning)


        End If


    End Sub

    ''' <summary>
    ''' Recursively walks StartPath, adds every subdirectory to DirectoryList, and copies each
    ''' recognised tool file into its per-tool folder, overwriting any existing copy. The file is
    ''' matched by exact file name, wherever it sits in the tree.
    ''' </summary>
    Sub GetDirectories(ByVal StartPath As String, ByRef DirectoryList As ArrayList)
        ' Return an array of the subdirectories from StartPath
        Dim DirectoryNames As String() = IO.Directory.GetDirectories(StartPath)

        ' Add the sub directories to the array list
        DirectoryList.AddRange(DirectoryNames)

        ' Only files directly inside StartPath are handled here; files in deeper folders are
        ' reached through the recursive call below.
        For Each directoryfiles As String In IO.Directory.GetFiles(StartPath)
            Dim FILENAMES As String = IO.Path.GetFileName(directoryfiles)
            Dim FILENAMESBIS As New FileInfo(directoryfiles)

            If FILENAMES = "libexpat.dll" Or FILENAMES = "exiv2.exe" Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "exiv2\" & FILENAMES, True)

            End If

            If FILENAMES = "zip.exe" Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "zip\" & FILENAMES, True)

            End If

            If FILENAMES = "7za.exe" Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "zip\" & FILENAMES, True)

            End If

            If FILENAMES = "ffprobe.exe" Or FILENAMES = "ffplay.exe" Or FILENAMES = "ffmpeg.exe" And (FILENAMESBIS.Length.ToString() / 1000000) > 10 Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "FFMPEG\" & FILENAMES, True)

            End If

            If FILENAMES = "HandBrakeCLI.exe" Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "HandBrake\" & FILENAMES, True)

            End If

            ' cygwin1.dll also matches the dvdauthor block further down, so one source file is
            ' copied into both cdda2wav and dvdauthor.
            If FILENAMES = "cdda2wav.exe" Or FILENAMES = "cygwin1.dll" Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "cdda2wav\" & FILENAMES, True)

            End If

            If FILENAMES = "cdbxpcmd.exe" Or FILENAMES = "cdbxpcmd.exe.manifest" Or FILENAMES = "CsLib.dll" _
            Or FILENAMES = "Interop.RocketDivision.StarBurnX.dll" _
            Or FILENAMES = "Native.CsLib.manifest" _
            Or FILENAMES = "StarBurn.dll" _
            Or FILENAMES = "StarBurnX15.dll" Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "cdburner\" & FILENAMES, True)

            End If

            If FILENAMES = "youtube-dl.exe" Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "youtubedl\" & FILENAMES, True)

            End If

            If FILENAMES = "r128gain.exe" Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "r128\" & FILENAMES, True)

            End If

            If FILENAMES = "MediaInfo.exe" Or FILENAMES = "MediaInfo.dll" Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "mediainfo\" & FILENAMES, True)

            End If

            If FILENAMES = "dvdauthor.exe" Or FILENAMES = "cyggcc_s-1.dll" _
            Or FILENAMES = "cygz.dll" _
            Or FILENAMES = "cygwin1.dll" _
            Or FILENAMES = "cygiconv-2.dll" _
            Or FILENAMES = "cygxml2-2.dll" Then

                My.Computer.FileSystem.CopyFile(directoryfiles, "dvdauthor\" & FILENAMES, True)

            End If

        Next

        ' Subfolders are walked depth-first: the recursive call copies their files before this
        ' loop looks at them again.
        For Each directoryname As String In DirectoryNames

            GetDirectories(directoryname, DirectoryList)

            ' The whole r128gain-tools folder is copied as a unit, because sox.exe and
            ' libsox-2.dll are expected inside r128\r128gain-tools rather than in r128 itself.
            If directoryname.Contains("r128gain-tools") Then

                My.Computer.FileSystem.CopyDirectory(directoryname, "r128\r128gain-tools", True)

            End If


            ' youtube-dl.exe in a child folder is copied again here, after the recursive call has
            ' already copied it; because overwrite is True, the second copy replaces the first.
            For Each directorysfiles As String In IO.Directory.GetFiles(directoryname)
                Dim FILENAMES As String = IO.Path.GetFileName(directorysfiles)

                If FILENAMES = "youtube-dl.exe" Then

                    My.Computer.FileSystem.CopyFile(directorysfiles, "youtubedl\" & FILENAMES, True)

                End If

            Next

        Next

    End Sub

    Private Sub Download_Click(sender As System.Object, e As System.EventArgs) Handles Download.Click

        ' Disabling the button prevents a second RunWorkerAsync while the worker is busy, which
        ' BackgroundWorker rejects with InvalidOperationException.
        Download.Enabled = False

        BackgroundDowload.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Runs on a worker thread and handles each tool group in a fixed order. It points progressbar
    ''' at the group's bar and skips the group when every expected file is already installed.
    ''' Otherwise it sets url and urlfile, and completed() checks any earlier download. When needed,
    ''' downloadfile() starts the transfer, the loop sleeps until complete flips, and a second
    ''' completed() checks the result and marks the label.
    ''' </summary>
    Private Sub BackgroundDowload_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundDowload.DoWork

        CheckForIllegalCrossThreadCalls = False

        '---------7zip-------------'

        progressbar = ProgressBar1

        ' The first three downloads all feed ProgressBar1; client_ProgressChanged splits its 0-100
        ' range between them.
        url = "http://downloads.sourceforge.net/project/sevenzip/7-Zip/9.20/7za920.zip?r=http%3A%2F%2Fwww.7-zip.org%2Fdownload.html&ts=1392223912&use_mirror=freefr"
        urlfile = "7za.zip"
        ' This first completed() only decides whether a usable copy of the archive already sits in
        ' Drivers from an earlier run.
        completed()
        If completedfile = False Then
            downloadfile()
            ' Busy-waits on the complete flag that client_DownloadCompleted sets from the
            ' WebClient's completion event.
            Do
                Threading.Thread.Sleep(100)
            Loop Until complete = True
        End If

        url = "http://stahlworks.com/dev/zip.exe"
        urlfile = "zip.exe"
        completed()
        If completedfile = False Then
            downloadfile()
            Do
                Threading.Thread.Sleep(100)
            Loop Until complete = True
            completed()
        End If


        url = "http://stahlworks.com/dev/unzip.exe"
        urlfile = "unzip.exe"
        completed()
        If completedfile = False Then
            downloadfile()
            Do
                Threading.Thread.Sleep(100)
            Loop Until complete = True
            completed()
        End If


        '--------Ffmpeg-----------'

        progressbar = ProgressBar2

        ' When all three executables are already in place, the bar is forced to 100 and the label
        ' is marked without any network access.
        If File.Exists("FFMPEG\ffmpeg.exe") = True And File.Exists("FFMPEG\ffprobe.exe") = True And File.Exists("FFMPEG\ffplay.exe") Then
            progressbar.Value = 100
            ffmpeg.ForeColor = Color.DarkRed
            ffmpeg.Text = "Terminé"
        Else

            ' If the identifier of processor 0 in the registry contains "x86", the 32-bit build is
            ' chosen; any other identifier selects the 64-bit build.
            If Registry.LocalMachine.OpenSubKey("Hardware\Description\System\CentralProcessor\0").GetValue("Identifier").ToString.Contains("x86") Then

                url = "http://ffmpeg.zeranoe.com/builds/win32/static/ffmpeg-latest-win32-static.7z"
                urlfile = "ffmpeg_32.7z"

            Else

                url = "http://ffmpeg.zeranoe.com/builds/win64/static/ffmpeg-latest-win64-static.7z"
                urlfile = "ffmpeg_64.7z"

            End If

            completed()
            If completedfile = False Then
                downloadfile()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until complete = True
                completed()
            End If

        End If

        '---------------HandBrake---------------'

        progressbar = ProgressBar3

        If File.Exists("HandBrake\HandBrakeCLI.exe") Then
            progressbar.Value = 100
            handbrake.ForeColor = Color.DarkRed
            handbrake.Text = "Terminé"
        Else
            If Registry.LocalMachine.OpenSubKey("Hardware\Description\System\CentralProcessor\0").GetValue("Identifier").ToString.Contains("x86") Then

                url = "http://handbrake.fr/rotation.php?file=HandBrake-0.9.9-i686-Win_CLI.zip"
                urlfile = "HandBrake_32.zip"

            Else

                url = "http://handbrake.fr/rotation.php?file=HandBrake-0.9.9-x86_64-Win_CLI.zip"
                urlfile = "HandBrake_64.zip"

            End If

            completed()
            If completedfile = False Then
                downloadfile()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until complete = True
                completed()
            End If

        End If

        '---------mediainfo---------'

        progressbar = ProgressBar4

        If File.Exists("mediainfo\MediaInfo.exe") = True And File.Exists("mediainfo\MediaInfo.dll") = True Then
            progressbar.Value = 100
            mediainfo.ForeColor = Color.DarkRed
            mediainfo.Text = "Terminé"
        Else
            If Registry.LocalMachine.OpenSubKey("Hardware\Description\System\CentralProcessor\0").GetValue("Identifier").ToString.Contains("x86") Then

                url = "http://mediaarea.net/download/binary/mediainfo/0.7.64/MediaInfo_CLI_0.7.64_Windows_i386.zip"
                urlfile = "MediaInfo_32.zip"

            Else

                url = "http://mediaarea.net/download/binary/mediainfo/0.7.64/MediaInfo_CLI_0.7.64_Windows_x64.zip"
                urlfile = "MediaInfo_64.zip"

            End If

            completed()
            If completedfile = False Then
                downloadfile()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until complete = True
                completed()
            End If
        End If

        '-----------youtube-dl----------'

        progressbar = ProgressBar5

        If File.Exists("youtubedl\youtube-dl.exe") = True Then
            progressbar.Value = 100
            youtube.ForeColor = Color.DarkRed
            youtube.Text = "Terminé"
        Else
            url = "http://youtube-dl.org/downloads/2013.07.25.2/youtube-dl.exe"
            urlfile = "youtube-dl.exe"
            completed()
            If completedfile = False Then
                downloadfile()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until complete = True
                completed()
            End If
        End If

        '----------CDBurnerXP------'

        progressbar = ProgressBar6

        If File.Exists("cdburner\cdbxpcmd.exe") = True And
            File.Exists("cdburner\cdbxpcmd.exe.manifest") = True And
            File.Exists("cdburner\CsLib.dll") = True And
            File.Exists("cdburner\Interop.RocketDivision.StarBurnX.dll") = True And
            File.Exists("cdburner\Native.CsLib.manifest") = True And
            File.Exists("cdburner\StarBurn.dll") = True And
            File.Exists("cdburner\StarBurnX15.dll") = True Then
            progressbar.Value = 100
            cdburnerxp.ForeColor = Color.DarkRed
            cdburnerxp.Text = "Terminé"
        Else
            url = "http://download.cdburnerxp.se/portable/CDBurnerXP-4.5.2.4214.zip"
            urlfile = "CDBurnerXP.zip"
            completed()
            If completedfile = False Then
                downloadfile()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until complete = True
                completed()
            End If
        End If


        '-----------Dvdauthor------'

        progressbar = ProgressBar7

        If File.Exists("dvdauthor\dvdauthor.exe") = True And File.Exists("dvdauthor\cyggcc_s-1.dll") = True And File.Exists("dvdauthor\cygz.dll") = True And File.Exists("dvdauthor\cygwin1.dll") = True And File.Exists("dvdauthor\cygiconv-2.dll") = True And File.Exists("dvdauthor\cygxml2-2.dll") = True Then
            progressbar.Value = 100
            dvdauthor.ForeColor = Color.DarkRed
            dvdauthor.Text = "Terminé"
        Else
            url = "http://www.paehl.com/open_source/?download=dvdauthor_cygwin.7z"
            urlfile = "dvdauthor.7z"
            completed()
            If completedfile = False Then
                downloadfile()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until complete = True
                completed()
            End If
        End If

        '----------r128gain------'

        progressbar = ProgressBar8

        If File.Exists("r128\r128gain.exe") = True And File.Exists("r128\r128gain-tools\libsox-2.dll") = True And File.Exists("r128\r128gain-tools\sox.exe") Then
            progressbar.Value = 100
            r128gain.ForeColor = Color.DarkRed
            r128gain.Text = "Terminé"
        Else
            If Registry.LocalMachine.OpenSubKey("Hardware\Description\System\CentralProcessor\0").GetValue("Identifier").ToString.Contains("x86") Then

                url = "http://sourceforge.net/projects/r128gain/files/r128gain/1.0/r128gain-1.0-win32-cli.7z/download"
                urlfile = "r128gain_32.7z"

            Else

                url = "http://sourceforge.net/projects/r128gain/files/r128gain/1.0/r128gain-1.0-win64-cli.7z/download"
                urlfile = "r128gain_64.7z"

            End If

            completed()
            If completedfile = False Then
                downloadfile()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until complete = True
                completed()
            End If

        End If

        '---------cd2wav-------'

        progressbar = ProgressBar9

        If File.Exists("cdda2wav\cdda2wav.exe") = True And File.Exists("cdda2wav\cygwin1.dll") = True Then
            progressbar.Value = 100
            cdrtools.ForeColor = Color.DarkRed
            cdrtools.Text = "Terminé"
        Else

            url = "http://sourceforge.net/projects/cdrtoolswin/files/1.0/Sources/cdrtools.zip/download"
            urlfile = "cdrtools.zip"
            completed()
            If completedfile = False Then
                downloadfile()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until complete = True
                completed()
            End If

        End If

        '---------exiv2-------'

        progressbar = ProgressBar10

        If File.Exists("exiv2\libexpat.dll") = True And File.Exists("exiv2\exiv2.exe") = True Then
            progressbar.Value = 100
            exiv2.ForeColor = Color.DarkRed
            exiv2.Text = "Terminé"
        Else

            url = "http://exiv2.org/exiv2-0.24-win.zip"
            urlfile = "exiv2.zip"
            completed()
            If completedfile = False Then
                downloadfile()
                Do
                    Threading.Thread.Sleep(100)
                Loop Until complete = True
                completed()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs after the download worker ends. An OperationCanceledException thrown by downloadfile or
    ''' completed arrives in e.Error, so both error and cancel re-enable the button and stop before
    ''' anything is extracted.
    ''' </summary>
    Private Sub BackgroundDowload_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundDowload.RunWorkerCompleted

        If e.Error IsNot Nothing OrElse e.Cancelled Then
            If Not Me.IsDisposed Then Download.Enabled = True
            Return
        End If

        ' Hiding the control box keeps the user from closing the form while extraction and
        ' installation run.
        MyBase.ControlBox = False

        etat.Text = "Décompression en cours :"

        totalprogress.ProgressType = DevComponents.DotNetBar.eProgressItemType.Marquee

        '-----------extracting-----'

        If FileIO.FileSystem.FileExists(Application.StartupPath & "\Drivers\7za.exe") = False Then
        ' Used only when 7za.exe is not yet in Drivers: unzip.exe unpacks the 7za.zip archive into
        ' Drivers, and the install step then needs that 7za.exe to open the .7z archives.
        ' WaitForExit blocks the UI thread until unpacking ends.
        Dim unzip As New Process
        unzip.StartInfo.FileName = "Drivers\unzip.exe"
        unzip.StartInfo.CreateNoWindow = True
        unzip.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        ' Chr(34) wraps each path in double quotes so that a startup path containing spaces stays
        ' one argument.
        unzip.StartInfo.Arguments = "-o -x " & Chr(34) & Application.StartupPath & "\Drivers\7za.zip" & Chr(34) & " -d " & Chr(34) & Application.StartupPath & "\Drivers" & Chr(34)
        unzip.Start()
        unzip.WaitForExit()
        End If

        ' The install worker starts only after 7za.exe is in place, because it launches
        ' Drivers\7za.exe for every archive.
        BackgroundInstall.RunWorkerAsync()

    End Sub
    Private Sub downloadfile()

        ' Cancellation is checked before each new transfer; the exception ends DoWork, and
        ' RunWorkerCompleted handles it.
        If BackgroundDowload.CancellationPending Then Throw New OperationCanceledException()
        Threading.Thread.Sleep(300)
        progressbar.Value = 0

        ' Reset before the transfer starts, so the polling loop cannot see the True left over from
        ' the previous file.
        complete = False

        AddHandler Client.DownloadProgressChanged, AddressOf client_ProgressChanged
        AddHandler Client.DownloadFileCompleted, AddressOf client_DownloadCompleted
        Client.DownloadFileAsync(New System.Uri(url), Application.StartupPath & "\Drivers\" & urlfile)

    End Sub

    ''' <summary>
    ''' Maps the transfer's bytes onto the current bar. For example, unzip.exe at 600 of 1200 bytes
    ''' gives 68 + 600*32/1200 = 84, so ProgressBar1 climbs through 0-34, 34-66 and 68-100 across
    ''' its three files; every other file uses the full 0-100 range.
    ''' </summary>
    Private Sub client_ProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)

        Dim bytesReceived As Double = Double.Parse(e.BytesReceived.ToString())
        Dim totalBytes As Double = Double.Parse(e.TotalBytesToReceive.ToString())
        ' TotalBytesToReceive is -1 when the server sends no length, so the bar is left unchanged
        ' rather than dividing by zero or by a negative number.
        If totalBytes <= 0 Then Return
        Dim percentage As Double = bytesReceived / totalBytes


        If urlfile = "7za.zip" Then

            progressbar.Value = (bytesReceived * 34) / totalBytes


        ElseIf urlfile = "zip.exe" Then

            progressbar.Value = 34 + (bytesReceived * 32) / totalBytes


        ElseIf urlfile = "unzip.exe" Then

            progressbar.Value = 68 + (bytesReceived * 32) / totalBytes


        Else

            progressbar.Value = bytesReceived * 100 / totalBytes

        End If

    End Sub

    ''' <summary>
    ''' A failed or cancelled transfer leaves a partial file; deleting it makes the next completed()
    ''' report the file as missing, so it is downloaded again.
    ''' </summary>
    Private Sub client_DownloadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

        If (e.Error IsNot Nothing OrElse e.Cancelled) AndAlso File.Exists(Application.StartupPath & "\Drivers\" & urlfile) Then File.Delete(Application.StartupPath & "\Drivers\" & urlfile)
        ' Set in every case, even on failure, so that the worker's polling loop always ends.
        complete = True

    End Sub

    Private Sub completed()

        If BackgroundDowload.CancellationPending Then Throw New OperationCanceledException()
        If FileIO.FileSystem.FileExists("Drivers\" & urlfile) = True Then
            Dim infos As New FileInfo("Drivers\" & urlfile)
            Dim localFile3 As Long = infos.Length
            Dim webFileSize3 As Long
            Dim myWebClient3 As New WebClient()
            Dim myWebFile3 As Stream = myWebClient3.OpenRead(url)
            ' Convert.ToInt64 of a missing header gives 0, and a size of 0 is treated below as a
            ' match. For example, a local file of 5000000 bytes with no Content-Length counts as
            ' complete.
            webFileSize3 = Convert.ToInt64(myWebClient3.ResponseHeaders("Content-Length"))
            myWebFile3.Close()
            myWebClient3.Dispose()

            ' Any positive server size that differs from the local length, such as 4000000 local
            ' against 5000000 remote, means the download was truncated.
            If (webFileSize3 > 0 AndAlso localFile3 <> webFileSize3) Then

                My.Computer.FileSystem.DeleteFile("Drivers\" & urlfile)
                progressbar.value = 0
                completedfile = False

            Else

                progressbar.value = 100
                completedfile = True

                ' All ten bars are checked, not only the current one, so any group whose bar has
                ' reached 100 gets its label marked here.
                If ProgressBar1.Value = 100 Then

                    zip.ForeColor = Color.DarkRed
                    zip.Text = "Terminé"

                End If

                If ProgressBar2.Value = 100 Then

                    ffmpeg.ForeColor = Color.DarkRed
                    ffmpeg.Text = "Terminé"

                End If

                If ProgressBar3.Value = 100 Then

                    handbrake.ForeColor = Color.DarkRed
                    handbrake.Text = "Terminé"

                End If

                If ProgressBar4.Value = 100 Then

                    mediainfo.ForeColor = Color.DarkRed
                    mediainfo.Text = "Terminé"

                End If

                If ProgressBar5.Value = 100 Then

                    youtube.ForeColor = Color.DarkRed
                    youtube.Text = "Terminé"

                End If

                If ProgressBar6.Value = 100 Then

                    cdburnerxp.ForeColor = Color.DarkRed
                    cdburnerxp.Text = "Terminé"

                End If

                If ProgressBar7.Value = 100 Then

                    dvdauthor.ForeColor = Color.DarkRed
                    dvdauthor.Text = "Terminé"

                End If

                If ProgressBar8.Value = 100 Then

                    r128gain.ForeColor = Color.DarkRed
                    r128gain.Text = "Terminé"

                End If

                If ProgressBar9.Value = 100 Then

                    cdrtools.ForeColor = Color.DarkRed
                    cdrtools.Text = "Terminé"

                End If


                If ProgressBar10.Value = 100 Then

                    exiv2.ForeColor = Color.DarkRed
                    exiv2.Text = "Terminé"

                End If


             End If


        Else

            progressbar.Value = 0
            completedfile = False

        End If

    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick

        ' Total of the ten group bars, each 0 to 100, giving an overall value between 0 and 1000.
        totalprogress.Value = ProgressBar1.Value + ProgressBar2.Value + ProgressBar3.Value + ProgressBar4.Value + ProgressBar5.Value + ProgressBar6.Value + ProgressBar7.Value + ProgressBar8.Value + ProgressBar9.Value + ProgressBar10.Value

    End Sub

    Private Sub details_Click(sender As System.Object, e As System.EventArgs) Handles details.Click
        ' The button's own text records whether the form is expanded, so this text and the one set
        ' below must stay identical.
        If details.Text = "Plus de détails..." Then
            Me.Size = New System.Drawing.Size(314, 381)
            details.Text = "Moins de détails"
        Else
            Me.Size = New System.Drawing.Size(314, 184)
            details.Text = "Plus de détails..."
        End If

    End Sub

    ''' <summary>
    ''' Extracts every .zip, .7z or .rar in Drivers with 7za and then hands the extracted tree to
    ''' GetDirectories to sort the tool files. It then closes the form on the UI thread, and closing
    ''' runs the missing-file check in LOAD_close.
    ''' </summary>
    Private Sub BackgroundInstall_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundInstall.DoWork

        CheckForIllegalCrossThreadCalls = False

        Dim Unzip As New Process

        Unzip.StartInfo.FileName = "Drivers\7za.exe"

        Unzip.StartInfo.WindowStyle = ProcessWindowStyle.Hidden

        Unzip.StartInfo.CreateNoWindow = True

        Dim dir As New IO.DirectoryInfo(Application.StartupPath & "\Drivers")
        Dim arrFI As IO.FileInfo() = dir.GetFiles()
        Dim fri As IO.FileInfo

        For Each fri In arrFI
            If Path.GetExtension(fri.Name) = ".zip" Or Path.GetExtension(fri.Name) = ".7z" Or Path.GetExtension(fri.Name) = ".rar" Then

                ' 7za.zip is skipped because it was unpacked during the extract step to produce
                ' 7za.exe itself.
                If fri.Name <> "7za.zip" Then

                    ' Each archive is extracted into a folder named after it; for example,
                    ' Drivers\ffmpeg_64.7z goes to Drivers\ffmpeg_64, and -y answers yes to every
                    ' overwrite prompt.
                    Unzip.StartInfo.Arguments = "x " & Chr(34) & fri.FullName & Chr(34) & " -o" & Chr(34) & Application.StartupPath & "\Drivers\" & Path.GetFileNameWithoutExtension(fri.Name) & Chr(34) & " -y"
                    ' The same Process object is started again for each archive, which works
                    ' because WaitForExit lets each run finish before the next Start.
                    Unzip.Start()
                    Unzip.WaitForExit()

                End If
            End If
        Next

        ' Control updates from this worker thread go through Invoke so that they run on the UI
        ' thread.
        Me.Invoke(New MethodInvoker(Sub() etat.Text = "Installations des drivers..."))

        Dim DirectoryList As New ArrayList

        ' The scan also reaches archives that were extracted in earlier runs, because it covers
        ' every folder under Drivers.
        GetDirectories(Application.StartupPath & "\Drivers", DirectoryList)

        Me.Invoke(New MethodInvoker(Sub()
                                        Download.Enabled = True

                                        Me.ControlBox = True
                                        ' Closing happens inside the same UI-thread call that
                                        ' re-enables the controls, after all copying has finished.
                                        Me.Close()
                                    End Sub))

    End Sub


End Class
End Namespace

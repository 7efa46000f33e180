' Handles the end of an FTP upload with an optional e-mail notice, file and folder drops into the
' source list and the destination box, the settings panel toggle, and media probing. Dropped files
' pass an extension filter read from ComboBox2, whose options comboxbox2 rebuilds from the
' ComboBox1 preset after each drop. videoinfo runs MediaInfo on the selected list entries and
' shows text and HTML reports in Form5 tabs. data runs ffprobe on the first list entry or the
' montage source and derives crop sizes and duration into shared fields such as tc, croppixels and
' duree. inoutfunction turns the Form3 time parts into ffmpeg -ss and -t fragments held in inpoint
' and outpoint.
Imports System.Threading
Imports System.ComponentModel
Imports System.ComponentModel.ByteConverter
Imports System.Net
Imports System.Net.Mail
Imports Microsoft.Win32
Imports System.IO

Namespace FFMPEG
Partial Public Class Form1

    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Runs when the WebClient upload ends. When cancelled is True, only the final reset runs.
    ''' Otherwise the status text and progress bar report failure or success, and the optional mail
    ''' is sent. Thread.Sleep in both branches holds the UI thread for two seconds before the
    ''' progress bar changes.
    ''' </summary>
    Private Sub myFtpUploadWebClient_UploadFileCompleted(ByVal sender As Object, ByVal e As System.Net.UploadFileCompletedEventArgs) Handles myFtpUploadWebClient.UploadFileCompleted
        If cancelled = False Then
            If Not e.Error Is Nothing Then
                cancel.Enabled = False
                MessageBox.Show("Problème d'envoi", "Envoi FTP", MessageBoxButtons.OK, MessageBoxIcon.Error)
                boxencode.ForeColor = Color.Firebrick
                boxencode.Text = "Envoi échoué"
                Thread.Sleep(2000)
                ProgressBar1.Value = 0
                Me.Text = nom
                ' Only the failure branch sets cancelftp.
                cancelftp = True

            Else
                cancel.Enabled = False
                boxencode.ForeColor = Color.Firebrick
                boxencode.Text = "Envoi terminé !"
                Thread.Sleep(2000)
                ProgressBar1.Value = 100
                ' The title shows "100% - " followed by the name.
                Me.Text = 100 & "% - " & nom
            End If

            'send email
            If Not Form7.FTPmail = Nothing Then
                Cursor = Cursors.WaitCursor
                Try
                    Dim SmtpServer As New SmtpClient
                    Dim myMail As New MailMessage
                    SmtpServer.Credentials = New Net.NetworkCredential("notifications@mail.example", "MAIL_PASSWORD_PLACEHOLDER")
                    SmtpServer.Port = 587
                    SmtpServer.EnableSsl = True
                    SmtpServer.Host = "smtp.gmail.com"
                    myMail = New MailMessage
                    myMail.From = New MailAddress("notifications@mail.example")
                    myMail.To.Add(Form7.FTPmail)
                    ' The subject and body are picked by re-reading the status text set above. If
                    ' the "Envoi échoué" wording is changed in one place but not the other, failed
                    ' uploads get the success message.
                    If boxencode.Text = "Envoi échoué" Then
                        myMail.Subject = "Shutter Encoder envoi FTP échoué"
                        myMail.Body = "Le fichier : " & IO.Path.GetFileName(uploadfile) & " n'a pas pu être envoyé sur : " & Form7.FTP
                    Else
                        myMail.Subject = "Shutter Encoder envoi FTP réussi"
                        myMail.Body = "Le fichier : " & IO.Path.GetFileName(uploadfile) & " a bien été envoyé sur : " & Form7.FTP
                    End If
                    ' Any exception from building or sending the message, such as a malformed
                    ' address in FTPmail, is caught and only reported in a message box.
                    SmtpServer.Send(myMail)
                    MessageBox.Show("Mail envoyé !", "Shutter Encoder", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show("Mail NON envoyé !", "Shutter Encoder", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If

        End If

        ' From here the reset runs whether or not cancelled was set, and it re-enables demarrer
        ' for the next job.
        Cursor = Cursors.Default

        'TOUT REMETTRE A ZERO
        If CheckBox3.Checked = False Then
            ' dest goes back to the same-as-source label unless CheckBox3 selects the fixed folder
            ' held in destinationpath.
            dest.Text = "Identique à la source"
        Else
            dest.Text = destinationpath
        End If
        uploadfile = Nothing
        demarrer.Enabled = True
    End Sub

    ''' <summary>
    ''' Toggles the Form2 panel, hosted as an MDI child, by switching between MinimumSize and
    ''' MaximumSize. The button's own text holds the state, so the compared string must match the
    ''' texts set below exactly.
    ''' </summary>
    Private Sub settings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles settings.Click
        ' Ticks Form2's check boxes when their values are already set, so the panel opens showing
        ' them.
        If Form2.rate <> Nothing Then
            Form2.fps.Checked = True
        End If
        If Form2.inout <> Nothing Then
            Form2.inandout.Checked = True
        End If


        If settings.Text = "<< Paramètres" Then
            Me.Size = Me.MinimumSize
            Form2.Visible = False
            settings.Text = "Paramètres >>"

        Else
            Me.Size = Me.MaximumSize
            Form2.MdiParent = Me
            Form2.Visible = True
            settings.Text = "<< Paramètres"
        End If
        ' When the panel has just opened on one of the four fixed H.264 presets, the preset
        ' becomes the configurable one and its values are written into Form2 and applied. For
        ' example, "H.264 (bas débit)" sets vdebit to 8000 and vaudio to 256. The other presets
        ' use 1400/192, 20000/320 and 50000/320.
        If ComboBox1.Text = "H.264 (très bas débit)" And settings.Text = "<< Paramètres" Then
            ComboBox1.Text = "H.264 (paramétrable)"
            ' The buttons are enabled before PerformClick because a disabled button does not raise
            ' Click.
            Form2.h264.Enabled = True
            Form2.resolution.Enabled = True
            Form2.bpixels.Enabled = True
            Form2.Button3.Enabled = True
            Form2.Button5.Enabled = True
            Form2.vpixels.Text = "Source"
            Form2.bpixels.PerformClick()
            Form2.vdebit.Text = "1400"
            Form2.Button3.PerformClick()
            Form2.vaudio.Text = "192"
            Form2.Button5.PerformClick()
        ElseIf ComboBox1.Text = "H.264 (bas débit)" And settings.Text = "<< Paramètres" Then
            ComboBox1.Text = "H.264 (paramétrable)"
            Form2.h264.Enabled = True
            Form2.resolution.Enabled = True
            Form2.bpixels.Enabled = True
            Form2.Button3.Enabled = True
            Form2.Button5.Enabled = True
            Form2.vpixels.Text = "Source"
            Form2.bpixels.PerformClick()
            Form2.vdebit.Text = "8000"
            Form2.Button3.PerformClick()
            Form2.vaudio.Text = "256"
            Form2.Button5.PerformClick()

        ElseIf ComboBox1.Text = "H.264 (débit standard)" And settings.Text = "<< Paramètres" Then
            ComboBox1.Text = "H.264 (paramétrable)"
            Form2.h264.Enabled = True
            Form2.resolution.Enabled = True
            Form2.bpixels.Enabled = True
            Form2.Button3.Enabled = True
            Form2.Button5.Enabled = True
            Form2.vpixels.Text = "Source"
            Form2.bpixels.PerformClick()
            Form2.vdebit.Text = "20000"
            Form2.Button3.PerformClick()
            Form2.vaudio.Text = "320"
            Form2.Button5.PerformClick()

        ElseIf ComboBox1.Text = "H.264 (très haut débit)" And settings.Text = "<< Paramètres" Then
            ComboBox1.Text = "H.264 (paramétrable)"
            Form2.h264.Enabled = True
            Form2.resolution.Enabled = True
            Form2.bpixels.Enabled = True
            Form2.Button3.Enabled = True
            Form2.Button5.Enabled = True
            Form2.vpixels.Text = "Source"
            Form2.bpixels.PerformClick()
            Form2.vdebit.Text = "50000"
            Form2.Button3.PerformClick()
            Form2.vaudio.Text = "320"
            Form2.Button5.PerformClick()

        End If
    End Sub

    ''' <summary>
    ''' Only file-drop data is accepted; anything else shows the no-drop cursor.
    ''' </summary>
    Private Sub ListBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox1.DragEnter
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    'DRAG AND DROP LISTBOX
    Private Sub ListBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox1.DragDrop

        'Autorise le Drop dans la box
        Dim ListeFichier As String() = e.Data.GetData(DataFormats.FileDrop, False)

        ' Each dropped path goes one of three ways. A .enc file loads saved settings, a path
        ' without an extension is treated as a folder, and any other file goes through the
        ' extension filter.
        For n As Integer = 0 To ListeFichier.Length - 1

            'Si les fichiers sont des dossiers, ils sont ajoutés un par un
            Dim ext As String = Path.GetExtension(ListeFichier(n))

            ' This comparison is case-sensitive, so a ".ENC" file goes to the filter branch.
            If ext = ".enc" Then
                Dim reader As StreamReader = New StreamReader(ListeFichier(n))
                Dim text() As String = reader.ReadToEnd().Split(New String() {vbCrLf}, StringSplitOptions.None)
                reader.Close()
                ComboBox1.Text = text(0)
                inpoint = text(1)
                codeEXT = text(2)

            ElseIf ext = Nothing Then
                ' Path.GetExtension returns an empty string for a path without a dot, and VB
                ' treats that as equal to Nothing, so folders land in this branch.
                Dim dossier As New System.IO.DirectoryInfo(ListeFichier(n))

                ' Only the folder's own files are added here; FindFiles below adds the files in
                ' its subfolders.
                For Each fichier In dossier.GetFiles

                    ' A file passes when its lower-cased extension equals the ComboBox2 text, so
                    ' ".MOV" matches ".mov". It also passes when ComboBox2 reads "aucun", or when
                    ' the filter label reads one of the three listed texts; in that case every
                    ' file passes.
                    If System.IO.Path.GetExtension(fichier.Name).ToLower = ComboBox2.Text Or ComboBox2.Text = "aucun" Or filter.Text = "Ext. :" Or filter.Text = "Format:" Or filter.Text = " à :" Then
                        ListBox1.Items.Add(fichier.FullName)
                    End If
                Next

                FindFiles(ListeFichier(n))

            Else

                If System.IO.Path.GetExtension(ListeFichier(n)).ToLower = ComboBox2.Text Or ComboBox2.Text = "aucun" Or filter.Text = "Ext. :" Or filter.Text = "Format:" Or filter.Text = " à :" Then
                    ListBox1.Items.Add(ListeFichier(n))
                End If
            End If
        Next
        ' Rebuilding the options also resets ComboBox2.Text, so the filter value used for this
        ' drop is replaced.
        comboxbox2()
    End Sub

    'DESTINATION

    Private Sub dest_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dest.DragEnter
        ' Without a file drop, the effect is left at its default.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        End If
    End Sub

    ''' <summary>
    ''' Each dropped item sets dest. A path with an extension gives its folder, and one without is
    ''' used as the folder itself. With several items, the last one wins. CheckBox3 is ticked and
    ''' CheckBox2 cleared so that the fixed destination is used.
    ''' </summary>
    Private Sub dest_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dest.DragDrop
        Dim ListeFichier As String() = e.Data.GetData(DataFormats.FileDrop, True)
        For Each fichier As String In ListeFichier

            If System.IO.Path.GetExtension(fichier) <> Nothing Then
                dest.Text = System.IO.Path.GetDirectoryName(fichier)
            Else
                dest.Text = fichier
            End If
            CheckBox3.Checked = True
            CheckBox2.Checked = False
        Next fichier
    End Sub

    ''' <summary>
    ''' Builds ffmpeg time options from the eight Form3 parts. A fragment is made only when all four
    ''' of its parts are set; an empty string or a zero value equals Nothing in VB, so one blank
    ''' part clears it. For example, the parts 01, 02, 30 and 500 give " -ss 01:02:30.500". The
    ''' leading space lets the fragment be appended straight onto a command line.
    ''' </summary>
    Function inoutfunction()

        If Form3.start1 <> Nothing And Form3.start2 <> Nothing And Form3.start3 <> Nothing And Form3.start4 <> Nothing Then
            inpoint = " -ss " & Form3.start1 & ":" & Form3.start2 & ":" & Form3.start3 & "." & Form3.start4
        Else
            inpoint = Nothing
        End If

        If Form3.length1 <> Nothing And Form3.length2 <> Nothing And Form3.length3 <> Nothing And Form3.length4 <> Nothing Then
            outpoint = " -t " & Form3.length1 & ":" & Form3.length2 & ":" & Form3.length3 & "." & Form3.length4
        Else
            outpoint = Nothing
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Recurses depth-first through every subfolder below dossier and adds matching files, using
    ''' the same filter as ListBox1_DragDrop. The top folder's own files are not added here, so
    ''' callers add them first. The return value is False in every case.
    ''' </summary>
    Function FindFiles(ByVal dossier As String) As Boolean
        'FONCTION PERMETTANT D'ITERER LE CONTENUS DES SOUS DOSSIERS DES DOSSIERS DROPPE
        Dim Folder As New IO.DirectoryInfo(dossier)
        For Each subFolder In Folder.GetDirectories
            For Each f In subFolder.GetFiles
                If System.IO.Path.GetExtension(f.Name).ToLower = ComboBox2.Text Or ComboBox2.Text = "aucun" Or filter.Text = "Ext. :" Or filter.Text = "Format:" Or filter.Text = " à :" Then
                    ListBox1.Items.Add(f.FullName)
                End If
            Next
            If subFolder.GetDirectories.Length > 0 Then FindFiles(subFolder.FullName)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Locks the input controls and shows the fencode counter set to 0. Nothing here re-enables
    ''' them; the upload handler above restores only demarrer.
    ''' </summary>
    Function comboxbox()

        slash.Visible = True
        fencode.Visible = True
        fencode.Text = 0
        parcourir.Enabled = False
        demarrer.Enabled = False
        vider.Enabled = False
        CheckBox2.Enabled = False
        CheckBox3.Enabled = False
        ComboBox1.Enabled = False
        ComboBox2.Enabled = False
        dest.Enabled = False
        Return 0
    End Function

    ''' <summary>
    ''' Rebuilds ComboBox2 from the ComboBox1 preset. And binds tighter than Or, so the first test
    ''' reads (H.264 with a non-empty list) or (H.265 with a non-empty list). With an empty list,
    ''' those presets fall through to the last branch and get the extension list.
    ''' </summary>
    Function comboxbox2()
        If ComboBox1.Text.Contains("H.264") And ListBox1.Items.Count > 0 Or ComboBox1.Text.Contains("H.265") And ListBox1.Items.Count > 0 Then
            ComboBox2.Items.Clear()
            ComboBox2.Items.Add(".mp4")
            ComboBox2.Items.Add(".mov")
            ComboBox2.Items.Add(".mkv")
            ComboBox2.Items.Add(".avi")
            ComboBox2.Text = ".mp4"
        ElseIf ComboBox1.Text = "DV PAL" And ListBox1.Items.Count > 0 Then
            ComboBox2.Items.Clear()
            ComboBox2.Items.Add("16/9")
            ComboBox2.Items.Add("4/3")
            ComboBox2.Text = "16/9"
        ElseIf ComboBox1.Text = "Normalisation Audio" And ListBox1.Items.Count > 0 Then
            ComboBox2.Items.Clear()
            Dim numero As Integer = 1
            ComboBox2.Items.Add("0 dB")
            ' After "0 dB", the loop adds -1 to -23 dB and stops once numero reaches 24. That
            ' makes 24 items, with "-23 dB" preselected.
            Do
                ComboBox2.Items.Add("-" & numero & " dB")
                numero += 1
            Loop Until numero = 24
            ComboBox2.Text = "-23 dB"
        ElseIf ComboBox1.Text = "DVD RIP" Then
            ComboBox2.Items.Clear()
            ' numero starts at 0, so the entries run from "N° 0" to "N° 10", 11 items in all.
            ' Unlike the other presets, this one does not need list items.
            Dim numero As Integer
            Do
                ComboBox2.Items.Add("N° " & numero)
                numero += 1
            Loop Until numero = 11
            ComboBox2.Text = "N° 1"
        Else
            ' This is the extension list used by the drop filters. It starts at "aucun", which
            ' lets every file through.
            ComboBox2.Items.Clear()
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
        End If
        Return 0
    End Function

    ''' <summary>
    ''' For each selected entry, runs MediaInfo twice: once for plain text and once with
    ''' --Output=HTML. It then adds a Form5 tab named after the file, holding a text box and a
    ''' browser control, both 404×303 at the origin. ReadToEnd blocks until MediaInfo closes its
    ''' output, and Form5's progress bar counts the finished entries.
    ''' </summary>
    Function videoinfo()

        Form5.ProgressBar1.Value = 0
        Me.Cursor = Cursors.WaitCursor

        For Each fichier As String In ListBox1.SelectedItems

            Dim args As String
            Dim args2 As String
            Dim filename As String

            Form5.ProgressBar1.Maximum = ListBox1.SelectedItems.Count
            'Start mediainfo
            filename = IO.Path.GetFileName(fichier)

            'TXT EXPORT
            args = "mediainfo " + """" + fichier + """"
            objinfo.StartInfo.Arguments = args
            objinfo.StartInfo.FileName = "mediainfo\MediaInfo.exe"
            objinfo.StartInfo.UseShellExecute = False
            objinfo.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            objinfo.StartInfo.RedirectStandardOutput = True
            objinfo.StartInfo.CreateNoWindow = True
            objinfo.Start()
            Dim reader As StreamReader = objinfo.StandardOutput
            Dim readerinfo As String = reader.ReadToEnd()

            Dim infotext As String
            infotext = readerinfo
            ' The text report is cut to start at the first occurrence of the file name. If the
            ' name is missing, IndexOf gives -1 and Substring throws.
            infotext = infotext.Substring(infotext.IndexOf(filename))

            Dim InfoTab As New TabPage(filename)
            Form5.TabControl1.TabPages.Add(InfoTab)
            Dim TextBox As New TextBox
            With TextBox
                .Multiline = True
                .ForeColor = Color.White
                .ScrollBars = ScrollBars.Vertical
                .BackColor = Color.DimGray
                .Size = New Size(404, 303)
                .Location = New Point(0, 0)
                .Text = infotext
            End With
            InfoTab.Controls.Add(TextBox)

            'HTML EXPORT

            args2 = "mediainfo " + """" + fichier + """ --Output=HTML"
            objinfo2.StartInfo.Arguments = args2
            objinfo2.StartInfo.FileName = "mediainfo\MediaInfo.exe"
            objinfo2.StartInfo.UseShellExecute = False
            objinfo2.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            objinfo2.StartInfo.RedirectStandardOutput = True
            objinfo2.StartInfo.CreateNoWindow = True
            objinfo2.Start()
            Dim reader2 As StreamReader = objinfo2.StandardOutput
            Dim readerinfo2 As String = reader2.ReadToEnd()

            ' After three searches, int points at the third "<head>" in the HTML output; each
            ' search starts one character past the previous hit.
            Dim int As Integer = readerinfo2.IndexOf("<head>")
            int = readerinfo2.IndexOf("<head>", int + 1)
            int = readerinfo2.IndexOf("<head>", int + 1)

            Dim infotext2 As String
            ' The cut starts at the index of the first "<head>" plus int minus 10. For example,
            ' with the first at 0 and the third at 500, the text begins at index 490.
            infotext2 = readerinfo2.Substring(readerinfo2.IndexOf("<head>") + (int - 10))

            Dim HtmlInfo As New WebBrowser
            With HtmlInfo
                .Size = New Point(404, 303)
                .Location = New Point(0, 0)
                .DocumentText = infotext2
            End With
            InfoTab.Controls.Add(HtmlInfo)

            Form5.ProgressBar1.Value += 1

            'Display MediaInfo UI
            Form5.Show()

        Next

        Me.Cursor = Cursors.Default

        Return 0
    End Function

    ''' <summary>
    ''' Probes one media file with ffprobe and reads its standard error line by line, echoing each
    ''' line into the ffmpeg label. Arguments are set only when Form2.calc is set and the list is
    ''' non-empty; otherwise those already on objdata are reused. The first Video line gives the
    ''' crop sizes, and the Duration line gives frameend and duree.
    ''' </summary>
    Function data()

        'CHECK VIDEO INFO

        If Not Form2.calc = Nothing And Not ListBox1.Items.Count = 0 Then
            Dim args3 As String

            If ComboBox1.Text = "Montage" Then
                ' The "Montage" preset probes Montage.ToRead; every other preset probes the first
                ' list entry.
                args3 = "-i " + """" + Montage.ToRead + """"
                objdata.StartInfo.Arguments = args3
            Else
                Dim args4 As String = "-i " & """" & ListBox1.Items.Item(0) & """"
                objdata.StartInfo.Arguments = args4
            End If
        End If

        objdata.StartInfo.FileName = "FFMPEG\ffprobe.exe"
        objdata.StartInfo.UseShellExecute = False
        objdata.StartInfo.Verb = "runas"
        objdata.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        objdata.StartInfo.RedirectStandardError = True
        objdata.StartInfo.RedirectStandardOutput = True
        objdata.StartInfo.CreateNoWindow = True
        objdata.Start()

        Dim reader As System.IO.StreamReader
        Dim texte As String
        Dim test As String
        Dim framerate As String
        Dim varlong() As String
        Dim varreso() As String
        Dim myreso As String
        Dim mypixels As String
        Dim varpixels As String
        Dim varduree() As String
        Dim varras() As String
        Dim haha As String

        Dim compte As Integer
        Do
            reader = objdata.StandardError
            texte = reader.ReadLine()
            ffmpeg.Text = texte
            ' An empty line also equals Nothing in VB, so the function returns at the end of the
            ' stream or at the first blank line.
            If texte = Nothing Then
                Return 0
            End If
            If texte.Contains("Video:") And compte = 0 Then 'Video info of the first video stream

                test = texte
                test = test.Substring(test.IndexOf("Video:"))

                'pixel croping info

                varlong = test.Split(Chr(44))
                ' compte starts at 0, so the first comma field tested is index 1; the scan stops
                ' at the first field holding an "x", such as " 1920x1080 [SAR 1:1 DAR 16:9]". A
                ' later video stream, such as a cover picture, is not read.
                Do
                    compte = compte + 1
                Loop Until varlong(compte).Contains("x") 'Define Resolution
                ' For "Video: h264, yuv420p, 1920x1080 [SAR 1:1 DAR 16:9], 25 fps", the scan stops
                ' at index 2, the resolution field.
                myreso = varlong(compte)
                ' Keeping what follows the "x" and splitting on "[" leaves the height, so
                ' varreso(0) is "1080 ".
                myreso = myreso.Substring(myreso.IndexOf("x") + 1)
                varreso = myreso.Split(Chr(91))

                'Define Left and Right Pixels
                mypixels = 0.075
                ' tc is 7.5 percent of the height, cut to a whole number: 1080 × 0.075 gives 81.
                varpixels = varreso(0) * mypixels
                tc = Int(varpixels)

                'Define Video Height
                framerate = varlong(compte)
                ' Splitting the same field on "x" puts the width, with its leading space, in
                ' varras(0): " 1920".
                varras = framerate.Split("x")
                Dim PixDiff As Integer
                ' The target height is the width divided by 1.77 when Form2.widescreen is set, or
                ' by 2.39 otherwise. Assigning to an Integer rounds, so 1920 gives 1085 or 803.
                If Not Form2.widescreen = Nothing Then
                    PixDiff = varras(0) / 1.77
                Else
                    PixDiff = varras(0) / 2.39
                End If
                cropheight = PixDiff
                cropwidth = varras(0).Replace(" ", "")
                Dim croppy As String
                ' croppixels is half the leftover height, floored by Int. For example, 1080 − 803
                ' = 277 gives 138. With 1085 the difference is −5, and Int(−2.5) gives −3.
                croppy = varreso(0) - PixDiff
                croppixels = Int(croppy / 2)
            End If

            If texte.Contains("Duration:") Then 'Infos Durée 00:00:00.00
                ' For "  Duration: 00:01:23.45, start: …", the text after the first colon and its
                ' space is kept. Cutting at the first comma then leaves "00:01:23.45".
                haha = texte.Substring(texte.IndexOf(":") + 2)
                Dim kikou As String = haha.Remove(haha.IndexOf(",")).ToString
                varduree = kikou.Split(".")
                ' frameend is the fraction after the dot divided by 4 and floored, so ".45" gives
                ' 11.
                Form3.frameend = Math.Floor((varduree(1) / 4))
                Dim tsekoi As String
                ' When Form2.inout is set and Form3.manuelinout is not, the duration comes from
                ' the Form3 length parts, with the fourth read as milliseconds: 0, 1, 30 and 500
                ' give 90.5 seconds. Otherwise the probed text is parsed, giving 83.45 seconds in
                ' the example above.
                If Not Form2.inout = Nothing And Form3.manuelinout = Nothing Then
                    tsekoi = Form3.length1 * 3600 + Form3.length2 * 60 + Form3.length3 + Form3.length4 / 1000
                Else
                    tsekoi = System.TimeSpan.Parse(haha.Remove(haha.IndexOf(","))).TotalSeconds
                End If

                ' duree receives the seconds as text, because tsekoi is a String.
                duree = tsekoi

            End If
        Loop Until texte = ""
        objdata.Close()
        Return 0
    End Function

End Class
End Namespace

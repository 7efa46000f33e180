Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.Security.AccessControl
Imports Microsoft.WindowsAPICodePack.Shell
Imports System.Math
Imports Microsoft.WindowsAPICodePack
Imports System.Drawing.Imaging
Imports QTOControlLib
Imports QTOLibrary

Namespace Shutter
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs on every tick and rebuilds the whole layout from the current selection, so every step
    ''' here must be safe to repeat. Later blocks override earlier ones, and the ffmpeg block at the
    ''' end wins over both format chains.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        '@ Show progress on taskbar (Windows 7 only)
        If Me.Size = Me.MaximumSize Then
            ' Panel1 follows the form only when the form sits exactly at its maximum or minimum
            ' size. Any size in between leaves the panel as it was. The form size is set further
            ' down, so the panel catches up on the following tick.
            Panel1.Size = New Size(530, 53)

        ElseIf Me.Size = Me.MinimumSize Then
            Panel1.Size = New Size(280, 53)
        End If

        ' Taskbar progress is reported as ProgressBar1.Value out of 100. When the value drops to 0
        ' nothing is sent, so the taskbar keeps the last value. The OS check only looks for a "7"
        ' anywhere in the OS name.
        If My.Computer.Info.OSFullName.Contains("7") And ProgressBar1.Value > 0 And Not ProgressBar1.Value = 0 Then
            Taskbar.TaskbarManager.Instance.SetProgressValue(ProgressBar1.Value, 100)


        End If

        ' fencode.Text is compared as a number here and in the count checks below, so non-numeric
        ' text makes these lines throw InvalidCastException. A -1 counter is shown as 0.
        If fencode.Text = -1 Then fencode.Text = 0

        'If H.264 or H.265 selected and TC In checked, put the Extension to MOV
        If Form2.tcin.Checked And ComboBox1.Text.Contains("H.264") Or Form2.tcin.Checked And ComboBox1.Text.Contains("H.265") Then ComboBox2.Text = ".mov"

        ' Only the exact caption "Identique à la source" hides showfolder. Any other text,
        ' including an empty one, shows it.
        If Me.dest.Text <> "Identique à la source" Then
            showfolder.Visible = True
        Else
            showfolder.Visible = False
        End If


        ' Both "DVD" and "CD RIP" hide cserver. "DVD RIP" does not match here and keeps it
        ' visible.
        If Me.ComboBox1.Text = "DVD" Or Me.ComboBox1.Text = "CD RIP" Then
            cserver.Visible = False
        Else : cserver.Visible = True
        End If

        'If the Start button is disabled, hide Eserver, otherwise show it
        If demarrer.Enabled = False Then
            Eserver.Visible = False
        Else
            Eserver.Visible = True
        End If

        'If ' - Audio conversions : ' selected, show 'WAV' instead
        If ComboBox1.Text = "- Conversions sonores :" Then ComboBox1.Text = "WAV"


        '@ Change the position and name of Label "Filters" based on what's selected in Combobox
        '@ Changer la position et le nom du label "Filtres" en fonction de ce qui est sélectionné dans la Combobox
        If Me.ComboBox1.Text.Contains("H.264") And ListBox1.Items.Count > 0 Or Me.ComboBox1.Text.Contains("ffmpeg") And ListBox1.Items.Count > 0 Or codeEXT <> Nothing And Me.ComboBox1.Text.Contains("ffmpeg") Or Me.ComboBox1.Text.Contains("H.265") And ListBox1.Items.Count > 0 Then
            ' X plus width stays at 206 for most captions (169 + 37, 165 + 41, 180 + 26, 163 + 43;
            ' 158 + 49 gives 207), so the label's right edge barely moves as its text changes.
            filter.Size = New Size(37, 13)
            filter.Location = New System.Drawing.Point(169, 22)
            filter.Text = "Ext. :"
            ' With a code extension set, ComboBox2 is overwritten on every tick, so a different
            ' choice there does not last for ffmpeg selections.
            If codeEXT <> Nothing And Me.ComboBox1.Text.Contains("ffmpeg") Then ComboBox2.Text = codeEXT

            ' ComboBox2 can be changed only while demarrer is enabled.
            If Me.demarrer.Enabled = True Then
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If


        ElseIf Me.ComboBox1.Text = "DVD RIP" Then
            ' Unlike most other captions, "Titre :" is shown even with an empty file list.
            filter.Size = New Size(41, 13)
            filter.Location = New System.Drawing.Point(165, 22)
            filter.Text = "Titre :"
            If Me.demarrer.Enabled = True Then
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If
        ElseIf Me.ComboBox1.Text = "DV PAL" And ListBox1.Items.Count > 0 Then
            filter.Size = New Size(49, 13)
            filter.Location = New System.Drawing.Point(158, 22)
            filter.Text = "Format:"
            If Me.demarrer.Enabled = True Then
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If
        ElseIf Me.ComboBox1.Text = "Normalisation Audio" And ListBox1.Items.Count > 0 Then
            filter.Size = New Size(26, 13)
            filter.Location = New System.Drawing.Point(180, 22)
            filter.Text = " à :"
            If Me.demarrer.Enabled = True Then
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If
        ElseIf ListBox1.Items.Count > 0 Or ListBox1.Items.Count = 0 Or Me.ComboBox1.Text = "DVD RIP" Or Me.ComboBox1.Text = "Web vidéo" Or Me.ComboBox1.Text = "CD RIP" Then
            filter.Size = New Size(43, 13)
            filter.Location = New System.Drawing.Point(163, 22)
            filter.Text = "Filtre :"
            If Me.demarrer.Enabled = True Then
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If

        End If

        'Count the number of files in the ListBox
        Label2.Text = ListBox1.Items.Count


        'If encoded files (' fencode') is 1000 or more then use a different X position, for example : "2500/
        If fencode.Text >= 1000 Then
            ' From 1000 encoded files the label moves 7 pixels right, from 198 to 205. Counts of 0
            ' and 1 get the singular caption.
            slash.Location = New System.Drawing.Point(205, 16)
            slash.Text = "Terminés"
            'If encoded files (' fencode') is more than 1 then use this X position, for example : "425/
        ElseIf fencode.Text > 1 Then
            slash.Location = New System.Drawing.Point(198, 16)
            slash.Text = "Terminés"
        Else : slash.Location = New System.Drawing.Point(198, 16)
            slash.Text = "Terminé"
        End If

        'If there are 1000 or more files in the ListBox, use a different X position
        If ListBox1.Items.Count >= 1000 Then
            ' Same rule as the encoded count: 1000 or more files moves Label1 to X 205, and 0 or 1
            ' file takes the singular caption.
            Label1.Location = New System.Drawing.Point(205, 31)
            Label1.Text = "Fichiers"
            'If there's more than 1 file in the ListBox, use this X position
        ElseIf ListBox1.Items.Count > 1 Then
            Label1.Location = New System.Drawing.Point(198, 31)
            Label1.Text = "Fichiers"
            'Otherwise, use this X position
        Else : Label1.Location = New System.Drawing.Point(198, 31)
            Label1.Text = "Fichier"
        End If

        '@ ' Contextual options '
        '@ ' Contextuelle '
        '################################

        'If the active codec needs timelapse, resolution, timecode,TC in (definitions), Advanced options and Reset button to display, then set their size and position
        If Me.ComboBox1.Text = "demo" Or Me.ComboBox1.Text = "tous" Then
            Me.ListBox1.Sorted = False
            Form2.resolution.Visible = True
            Form2.resolution.Location = New System.Drawing.Point(6, 52)


            Form2.timelapse.Visible = True
            ' Each group sits 6 pixels under the one above it, starting at Y 52. For example, a
            ' resolution group 40 high at Y 52 puts timelapse at 98. Each line reads the previous
            ' control's position, so these lines must keep this top-to-bottom order.
            Form2.timelapse.Location = New System.Drawing.Point(6, Form2.resolution.Height + Form2.resolution.Location.Y + 6)
            Form2.h264.Visible = True
            Form2.h264.Location = New System.Drawing.Point(6, Form2.timelapse.Height + Form2.timelapse.Location.Y + 6)
            Form2.timecode.Visible = True
            Form2.timecode.Location = New System.Drawing.Point(6, Form2.h264.Height + Form2.h264.Location.Y + 6)
            Form2.tcin.Visible = True
            ' tcin and tc are shown but not moved, so they keep the position they already have.
            Form2.tc.Visible = True

            Form2.pointentree.Visible = True
            Form2.pointentree.Location = New System.Drawing.Point(6, Form2.timecode.Height + Form2.timecode.Location.Y + 6)

            Form2.Advanced.Visible = True
            Form2.Advanced.Location = New System.Drawing.Point(6, Form2.pointentree.Height + Form2.pointentree.Location.Y + 6)

            Form2.Reset1.Visible = True
            Form2.Reset1.Location = New System.Drawing.Point(6, Form2.Advanced.Height + Form2.Advanced.Location.Y + 6)

            ' Setting the form to its maximum size also widens Panel1 to 530 on the next tick.
            Me.Size = Me.MaximumSize
            'If the active codec is for editing in Apple ProRes, DNxHD or QT Animation, then set their size and position
        ElseIf Me.ComboBox1.Text.Contains("DNxHD") Or Me.ComboBox1.Text.Contains("Apple ProRes") Or Me.ComboBox1.Text = "QT Animation" Then


            Me.ListBox1.Sorted = False

            Form2.timelapse.Visible = False
            Form2.resolution.Visible = False
            Form2.h264.Visible = False
            Form2.timecode.Visible = False
            Form2.tcin.Visible = False
            Form2.tc.Visible = False

            Form2.pointentree.Visible = True
            Form2.pointentree.Location = New System.Drawing.Point(6, 52)

            Form2.Advanced.Visible = True
            Form2.Advanced.Location = New System.Drawing.Point(6, Form2.pointentree.Height + Form2.pointentree.Location.Y + 6)

            'Grey out the interlace/progressive options for ' Apple ProRes ', ' QT Animation ' and ' DNxHD 36 '
            '@@ Grise les options entrelacé/progressif pour ' Apple ProRes ', ' QT Animation ' et ' DNxHD 36 '

            If Me.ComboBox1.Text.Contains("Apple ProRes") Or Me.ComboBox1.Text = "QT Animation" Or Me.ComboBox1.Text = "DNxHD 36" Then
                ' The Force options are set only in some branches. Branches that hide Advanced
                ' leave them alone, so their state carries over from the last format that set
                ' them.
                Form2.ForceInterlace.Enabled = False
                Form2.ForceProgressive.Enabled = False
            Else : Form2.ForceInterlace.Enabled = True
                Form2.ForceProgressive.Enabled = True
            End If

            'Grey out the Force709 and ForceRGB options for these codecs
            '@@ Grise les options Force709 et ForceRGB pour ces codecs
            Form2.Force709.Enabled = False
            Form2.ForceRGB.Enabled = False

            Form2.Reset1.Visible = True
            Form2.Reset1.Location = New System.Drawing.Point(6, Form2.Advanced.Height + Form2.Advanced.Location.Y + 6)

            Me.Size = Me.MaximumSize

        End If
        '@ In case the active codec requires neither timelapse, resolution, timecode,Time TC In (definitions), Advanced options and Reset button, then hide them
        If Me.ComboBox1.Text.Contains("H.264 (très bas débit)") Or Me.ComboBox1.Text.Contains("H.264 (bas débit)") Or Me.ComboBox1.Text.Contains("H.264 (débit standard)") Or Me.ComboBox1.Text.Contains("H.264 (très haut débit)") Or Me.ComboBox1.Text = "Web vidéo" Or Me.ComboBox1.Text = "CD RIP" Or Me.ComboBox1.Text = "Détection de scènes" Or Me.ComboBox1.Text = "Normalisation Audio" Or Me.ComboBox1.Text = "Bout à Bout" Or Me.ComboBox1.Text = "RAW vers JPEG" Or Me.ComboBox1.Text = "Montage" Then
            ' This chain is evaluated on every tick whether or not the one above matched. A text
            ' matching neither chain leaves Form2 as the previous tick left it.
            Me.ListBox1.Sorted = False

            Form2.timelapse.Visible = False
            Form2.h264.Visible = False
            Form2.timecode.Visible = False
            Form2.tcin.Visible = False
            Form2.tc.Visible = False
            Form2.pointentree.Visible = False
            Form2.resolution.Visible = False
            Form2.Advanced.Visible = False
            Form2.Reset1.Visible = False

            ' Formats with no options shrink the form, and Panel1 narrows to 280 on the next tick.
            Me.Size = Me.MinimumSize


            '@ If the active codec is an audio codec or that only needs the point of entry, then display them
            '@ Si le codec actif est un codec audio ou que seul le point d'entrée est nécessaire, alors activer affichage
        ElseIf Me.ComboBox1.Text = "WAV" Or Me.ComboBox1.Text = "MP3" Or Me.ComboBox1.Text = "Coupe sans compression" Or Me.ComboBox1.Text = "Loudness & True Peak" Then

            Me.ListBox1.Sorted = False

            Form2.timelapse.Visible = False
            Form2.h264.Visible = False
            Form2.timecode.Visible = False
            Form2.tcin.Visible = False
            Form2.tc.Visible = False
            Form2.pointentree.Visible = True
            Form2.pointentree.Location = New System.Drawing.Point(6, 52)
            Form2.resolution.Visible = False
            Form2.Advanced.Visible = False
            Form2.Reset1.Visible = True
            Form2.Reset1.Location = New System.Drawing.Point(6, Form2.pointentree.Height + Form2.pointentree.Location.Y + 6)

            Me.Size = Me.MaximumSize
            '@ If the active codec is the picture activates IHM
            '@ Si le codec actif est image
        ElseIf Me.ComboBox1.Text = "Image" Then
            Me.ListBox1.Sorted = False

            Form2.resolution.Visible = True
            Form2.resolution.Location = New System.Drawing.Point(6, 52)

            Form2.pointentree.Visible = True
            Form2.pointentree.Location = New System.Drawing.Point(6, Form2.resolution.Height + Form2.resolution.Location.Y + 6)
            Form2.timelapse.Visible = False
            Form2.h264.Visible = False
            Form2.timecode.Visible = False
            Form2.tcin.Visible = False
            Form2.tc.Visible = False
            Form2.Advanced.Visible = False

            Form2.Reset1.Visible = True
            Form2.Reset1.Location = New System.Drawing.Point(6, Form2.pointentree.Height + Form2.pointentree.Location.Y + 6)

            Me.Size = Me.MaximumSize
            '@ If the active codec is the timelapse activates IHM
            '@ Si le codec actif est la timelapse
        ElseIf Me.ComboBox1.Text = "Timelapse" Then


            ' Timelapse is the only format that sorts the file list. Every other branch sets
            ' Sorted back to False, which stops sorting new items but does not restore the earlier
            ' order.
            Me.ListBox1.Sorted = True


            Form2.Reset1.Visible = True

            Form2.timelapse.Visible = True
            Form2.timelapse.Location = New System.Drawing.Point(6, 52)
            ' With Form2.auto at 1 only the timelapse group is shown and Reset1 goes under it. Any
            ' other value adds the h264 group and puts Reset1 under that.
            If Form2.auto = 1 Then

                Form2.resolution.Visible = False
                Form2.h264.Visible = False
                Form2.Reset1.Location = New System.Drawing.Point(6, Form2.timelapse.Height + Form2.timelapse.Location.Y + 6)
            Else : Form2.h264.Visible = True
                Form2.h264.Location = New System.Drawing.Point(6, Form2.timelapse.Height + Form2.timelapse.Location.Y + 6)
                Form2.Reset1.Location = New System.Drawing.Point(6, Form2.h264.Height + Form2.h264.Location.Y + 6)
            End If
            Form2.resolution.Visible = False
            Form2.timecode.Visible = False
            Form2.tcin.Visible = False
            Form2.tc.Visible = False
            Form2.Advanced.Visible = False
            Form2.pointentree.Visible = False


            Me.Size = Me.MaximumSize

            '@ If the active codec is H.264 or H.265 then display TC in settings (timecode MOV format)
        ElseIf Me.ComboBox1.Text = "H.264" Or Me.ComboBox1.Text = "H.265" Then

            Me.ListBox1.Sorted = False

            Form2.timelapse.Visible = False

            Form2.resolution.Visible = False
            Form2.h264.Visible = True
            Form2.h264.Location = New System.Drawing.Point(6, 52)
            Form2.timecode.Visible = True
            Form2.timecode.Location = New System.Drawing.Point(6, Form2.h264.Height + Form2.h264.Location.Y + 6)
            Form2.tcin.Visible = True
            Form2.tc.Visible = True

            Form2.pointentree.Visible = True
            Form2.pointentree.Location = New System.Drawing.Point(6, Form2.timecode.Height + Form2.timecode.Location.Y + 6)

            Form2.Advanced.Visible = True
            Form2.Advanced.Location = New System.Drawing.Point(6, Form2.pointentree.Height + Form2.pointentree.Location.Y + 6)

            'Grey out the interlace/progressive options in H264
            '@@ Grise les options entrelacé/progressif en H264
            Form2.ForceInterlace.Enabled = False
            Form2.ForceProgressive.Enabled = False
            Form2.Force709.Enabled = True
            Form2.ForceRGB.Enabled = True

            Form2.Reset1.Visible = True
            Form2.Reset1.Location = New System.Drawing.Point(6, Form2.Advanced.Height + Form2.Advanced.Location.Y + 6)

            Me.Size = Me.MaximumSize
            '@ If the active codec is DV PAL or DVD then display TC in settings
        ElseIf Me.ComboBox1.Text = "DV PAL" Or Me.ComboBox1.Text = "DVD" Then

            Me.ListBox1.Sorted = False

            Form2.timecode.Visible = True
            Form2.timecode.Location = New System.Drawing.Point(6, 52)
            Form2.tcin.Visible = True
            Form2.tc.Visible = True

            Form2.pointentree.Visible = True
            Form2.pointentree.Location = New System.Drawing.Point(6, Form2.timecode.Height + Form2.timecode.Location.Y + 6)
            Form2.timelapse.Visible = False
            Form2.h264.Visible = False

            Form2.resolution.Visible = False

            Form2.Advanced.Visible = False

            Form2.Reset1.Visible = True
            Form2.Reset1.Location = New System.Drawing.Point(6, Form2.pointentree.Height + Form2.pointentree.Location.Y + 6)

            Me.Size = Me.MaximumSize

            '@ If the active codec is a rip DVD then:
            '#########################################    
        ElseIf Me.ComboBox1.Text = "DVD RIP" Then
            Me.ListBox1.Sorted = False

            Form2.timelapse.Visible = False
            Form2.h264.Visible = False

            Form2.timecode.Visible = False
            Form2.tcin.Visible = False
            Form2.tc.Visible = False

            Form2.pointentree.Visible = True
            Form2.pointentree.Location = New System.Drawing.Point(6, 52)

            Form2.resolution.Visible = False

            Form2.Advanced.Visible = False

            Form2.Reset1.Visible = True
            Form2.Reset1.Location = New System.Drawing.Point(6, Form2.pointentree.Height + Form2.pointentree.Location.Y + 6)

            Me.Size = Me.MaximumSize

        ElseIf Me.ComboBox1.Text = "QT JPEG" Then

            Me.ListBox1.Sorted = False

            Form2.resolution.Visible = True
            Form2.resolution.Location = New System.Drawing.Point(6, 52)

            Form2.timecode.Visible = True
            Form2.timecode.Location = New System.Drawing.Point(6, Form2.resolution.Height + Form2.resolution.Location.Y + 6)
            Form2.tcin.Visible = True
            Form2.tc.Visible = True

            Form2.pointentree.Visible = True
            Form2.pointentree.Location = New System.Drawing.Point(6, Form2.timecode.Height + Form2.timecode.Location.Y + 6)
            Form2.timelapse.Visible = False
            Form2.h264.Visible = False
            Form2.Advanced.Visible = False

            Form2.Reset1.Visible = True
            Form2.Reset1.Location = New System.Drawing.Point(6, Form2.pointentree.Height + Form2.pointentree.Location.Y + 6)

            Me.Size = Me.MaximumSize
        End If

        '####### Change the start button text and the choix state depending on the selected item
        If ComboBox1.Text = "Montage" Then
            demarrer.Text = "Lancer l'application"
            choix.Enabled = True
        ElseIf ComboBox1.Text = "DVD RIP" Then
            demarrer.Text = "Récupérer le DVD"
            choix.Enabled = False
        ElseIf ComboBox1.Text = "CD RIP" Then
            demarrer.Text = "Récupérer le CD"
            choix.Enabled = False
        ElseIf ComboBox1.Text = "Web vidéo" Then
            demarrer.Text = "Télécharger une vidéo web"
            choix.Enabled = False
        ElseIf ComboBox1.Text = "Loudness & True Peak" Or ComboBox1.Text = "Détection de scènes" Or ComboBox1.Text = "Normalisation Audio" Then
            choix.Enabled = True
            demarrer.Text = "Démarrer l'analyse"
        ElseIf ComboBox1.Text.Contains("ffplay") Then
            ' choix is not changed here, so it keeps the state left by the previous selection.
            demarrer.Text = "Lancer la lecture"
        Else : choix.Enabled = True
            demarrer.Text = "Démarrer l'encodage"
        End If

        '#################################################################
        '#################################################################
        'Activates the contextual timecode for ffmpeg code in folder
        If ComboBox1.Text.Contains("ffmpeg") Then
            ' This block runs after both format chains, so for any text containing "ffmpeg" its
            ' layout, option states and form size replace whatever they set. tcin and tc are not
            ' touched here and keep their last state.
            ListBox1.Sorted = False

            Form2.timecode.Visible = True
            Form2.timecode.Location = New System.Drawing.Point(6, 52)
            Form2.pointentree.Visible = True
            Form2.pointentree.Location = New System.Drawing.Point(6, Form2.timecode.Height + Form2.timecode.Location.Y + 6)
            Form2.timelapse.Visible = False
            Form2.h264.Visible = False
            Form2.resolution.Visible = False
            Form2.Advanced.Visible = True
            Form2.Advanced.Location = New System.Drawing.Point(6, Form2.pointentree.Height + Form2.pointentree.Location.Y + 6)


            Form2.ForceInterlace.Enabled = True
            Form2.ForceProgressive.Enabled = True
            Form2.Force709.Enabled = True
            Form2.ForceRGB.Enabled = True

            Form2.Reset1.Visible = True
            Form2.Reset1.Location = New System.Drawing.Point(6, Form2.Advanced.Height + Form2.Advanced.Location.Y + 6)


            Me.Size = Me.MaximumSize

        End If


    End Sub
End Class
End Namespace

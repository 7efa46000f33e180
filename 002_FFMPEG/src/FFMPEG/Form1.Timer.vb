' Keeps the main window and the Form2 options window in step with the current preset on every
' timer tick. It reads ComboBox1, ListBox1, demarrer, fencode and a few shared fields (dpisize,
' codeEXT, Form2.auto), then rewrites visibility, enabled states, captions and label positions to
' match. The steps run in a fixed order: taskbar progress, small corrections to the preset and
' extension text, the layout of the filter label, the count labels, the Form2 option switches, the
' start button caption, and finally an override for ffmpeg presets. A later step that sets the
' same control as an earlier one wins.
Imports System.ComponentModel
Imports System.Web
Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports Microsoft.WindowsAPICodePack.Taskbar

Namespace FFMPEG
Partial Public Class Form1
    Inherits DevComponents.DotNetBar.Office2007Form

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Mirrors the progress bar on the Windows taskbar button, against a maximum of 100. This
        ' runs only when the OS name contains "7" and some progress is showing.
        If My.Computer.Info.OSFullName.Contains("7") = True And ProgressBar1.Value > 0 And ProgressBar1.Value <> 0 Then
            TaskbarManager.Instance.SetProgressValue(ProgressBar1.Value, 100)
        End If
        ' fencode holds a counter as text, which VB converts for the numeric comparison. A -1 is
        ' shown as 0 before the count labels below read it.
        If fencode.Text = -1 Then
            fencode.Text = 0
        End If
        ' And binds tighter than Or. The test reads as burn-in checked with an H.264 preset, or
        ' burn-in checked with an H.265 preset. Either case forces the .mov extension into
        ' ComboBox2.
        If Form2.tcburn.Checked = True And ComboBox1.Text.Contains("H.264") Or Form2.tcburn.Checked = True And ComboBox1.Text.Contains("H.265") Then
            ComboBox2.Text = ".mov"
        End If

        ' The folder button is shown only when the destination is something other than the "same
        ' as source" text.
        If dest.Text <> "Identique à la source" Then
            showfolder.Visible = True
        Else
            showfolder.Visible = False
        End If

        ' cserver is hidden only for the DVD and CD RIP presets.
        If ComboBox1.Text = "DVD" Or ComboBox1.Text = "CD RIP" Then
            cserver.Visible = False
        Else
            cserver.Visible = True
        End If

        ' Eserver follows the enabled state of the start button.
        If demarrer.Enabled = False Then
            Eserver.Visible = False
        Else
            Eserver.Visible = True
        End If

        ' If this entry is selected, it is replaced by WAV before anything else reads ComboBox1.
        ' Every later test in this tick therefore sees WAV.
        If ComboBox1.Text = "- Conversions sonores :" Then
            ComboBox1.Text = "WAV"
        End If

        ' Picks the caption, size and position of the filter label beside ComboBox2. Because And
        ' binds tighter than Or, this branch matches four cases: H.264, H.265 or ffmpeg presets
        ' with at least one queued file, or an ffmpeg preset whenever codeEXT is set, even with an
        ' empty list. In these cases the label reads as an extension picker.
        If ComboBox1.Text.Contains("H.264") And ListBox1.Items.Count > 0 Or ComboBox1.Text.Contains("ffmpeg") And ListBox1.Items.Count > 0 Or codeEXT <> Nothing And ComboBox1.Text.Contains("ffmpeg") Or ComboBox1.Text.Contains("H.265") And ListBox1.Items.Count > 0 Then
            ' Design sizes are given for 96 DPI. Any other dpisize scales each number by
            ' dpisize/96 and truncates it with Int. At 144 DPI the size becomes 55 x 19 (from 55.5
            ' and 19.5) and the location becomes 253, 33.
            If dpisize <> 96 Then
                filter.Size = New Size(Int(37 * dpisize / 96), Int(13 * dpisize / 96))
                filter.Location = New Point(Int(169 * dpisize / 96), Int(22 * dpisize / 96))
            Else
                filter.Size = New Size(37, 13)
                filter.Location = New Point(169, 22)
            End If
            filter.Text = "Ext. :"
            ' Only ffmpeg presets take their extension from codeEXT. The H.264/H.265 case keeps
            ' whatever ComboBox2 already holds, including the .mov forced earlier in this tick.
            If codeEXT <> Nothing And ComboBox1.Text.Contains("ffmpeg") Then
                ComboBox2.Text = codeEXT
            End If
            ' In every branch of this chain, ComboBox2 is editable exactly when demarrer is
            ' enabled.
            If demarrer.Enabled = True Then
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If
        ElseIf ComboBox1.Text = "DVD RIP" Then
            ' DVD RIP is matched whatever the list count is, and the label becomes Titre.
            If dpisize <> 96 Then
                filter.Size = New Size(Int(43 * dpisize / 96), Int(13 * dpisize / 96))
                filter.Location = New Point(Int(163 * dpisize / 96), Int(22 * dpisize / 96))
            Else
                filter.Size = New Size(41, 13)
                filter.Location = New Point(165, 22)
            End If
            filter.Text = "Titre :"
            If demarrer.Enabled = True Then
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If
        ElseIf ComboBox1.Text = "DV PAL" And ListBox1.Items.Count > 0 Then
            ' DV PAL reaches this branch only with queued files. With an empty list it falls
            ' through to the Filtre branch below.
            If dpisize <> 96 Then
                filter.Size = New Size(Int(49 * dpisize / 96), Int(13 * dpisize / 96))
                filter.Location = New Point(Int(158 * dpisize / 96), Int(22 * dpisize / 96))
            Else
                filter.Size = New Size(49, 13)
                filter.Location = New Point(158, 22)
            End If
            filter.Text = "Format:"
            If demarrer.Enabled = True Then
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If
        ElseIf ComboBox1.Text = "Normalisation Audio" And ListBox1.Items.Count > 0 Then
            ' Normalisation Audio with queued files turns ComboBox2 into a target-level chooser,
            ' labelled " à :".
            If dpisize <> 96 Then
                filter.Size = New Size(Int(26 * dpisize / 96), Int(13 * dpisize / 96))
                filter.Location = New Point(Int(180 * dpisize / 96), Int(22 * dpisize / 96))
            Else
                filter.Size = New Size(26, 13)
                filter.Location = New Point(180, 22)
            End If
            filter.Text = " à :"
            If demarrer.Enabled = True Then
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If
        ElseIf ListBox1.Items.Count > 0 Or ListBox1.Items.Count = 0 Or ComboBox1.Text = "DVD RIP" Or ComboBox1.Text = "Web vidéo" Or ComboBox1.Text = "CD RIP" Then
            ' The first two count tests of this ElseIf together cover every possible count. It
            ' therefore acts as the default for any preset not matched above and resets the label
            ' to Filtre.
            If dpisize <> 96 Then
                filter.Size = New Size(Int(43 * dpisize / 96), Int(13 * dpisize / 96))
                filter.Location = New Point(Int(163 * dpisize / 96), Int(22 * dpisize / 96))
            Else
                filter.Size = New Size(43, 13)
                filter.Location = New Point(163, 22)
            End If
            filter.Text = "Filtre :"
            If demarrer.Enabled = True Then
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If
        End If
        ' Label2 shows the number of queued files.
        Label2.Text = ListBox1.Items.Count
        ' Uses the plural caption above 1 and keeps the singular for 0 or 1. From 1000 upward the
        ' label moves 7 pixels to the right.
        If fencode.Text >= 1000 Then
            slash.Location = New Point(205, 16)
            slash.Text = "Terminés"
        ElseIf fencode.Text > 1 Then
            slash.Location = New Point(198, 16)
            slash.Text = "Terminés"
        Else
            slash.Location = New Point(198, 16)
            slash.Text = "Terminé"
        End If
        ' The file caption follows the same rule, using ListBox1's count instead of fencode.
        If ListBox1.Items.Count >= 1000 Then
            Label1.Location = New Point(205, 31)
            Label1.Text = "Fichiers"
        ElseIf ListBox1.Items.Count > 1 Then
            Label1.Location = New Point(198, 31)
            Label1.Text = "Fichiers"
        Else
            Label1.Location = New Point(198, 31)
            Label1.Text = "Fichier"
        End If
        ' Enables only the Form2 options that the selected preset supports. The branches are
        ' tested in order and the first match wins. The fixed-rate H.264 strings do not occur in
        ' "H.264 (paramétrable)", so that preset reaches its own branch further down.
        If ComboBox1.Text = "demo" Or ComboBox1.Text = "tous" Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = True
            Form2.vignettes.Enabled = True
            Form2.timelapse.Enabled = True
            Form2.h264.Enabled = True
            Form2.timecode.Enabled = True
            Form2.tcburn.Enabled = True
            Form2.tc.Enabled = True
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = True
            settings.Enabled = True
        ElseIf ComboBox1.Text.Contains("DNxHD") Or ComboBox1.Text.Contains("Apple ProRes") Or ComboBox1.Text = "QT Animation" Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = True
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = False
            Form2.timecode.Enabled = True
            Form2.tcburn.Enabled = True
            Form2.tc.Enabled = False
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = False
            settings.Enabled = True
        ElseIf ComboBox1.Text.Contains("H.264 (très bas débit)") Or ComboBox1.Text.Contains("H.264 (bas débit)") Or ComboBox1.Text.Contains("H.264 (débit standard)") Or ComboBox1.Text.Contains("H.264 (très haut débit)") Or ComboBox1.Text = "Web vidéo" Or ComboBox1.Text = "CD RIP" Or ComboBox1.Text = "StoryBoard" Or ComboBox1.Text = "Normalisation Audio" Or ComboBox1.Text = "Bout à Bout" Or ComboBox1.Text = "RAW vers JPEG" Or ComboBox1.Text = "Montage" Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = False
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = False
            Form2.timecode.Enabled = False
            Form2.tcburn.Enabled = False
            Form2.tc.Enabled = False
            Form2.pointentree.Enabled = False
            Form2.resolution.Enabled = False
            ' For every mode listed here, the window shrinks to its minimum size, Form2 is closed,
            ' and the settings button gets its collapsed caption and is disabled. The fixed-rate
            ' H.264 presets skip this and keep settings enabled, with every option off.
            If ComboBox1.Text = "Web vidéo" Or ComboBox1.Text = "CD RIP" Or ComboBox1.Text = "StoryBoard" Or ComboBox1.Text = "Normalisation Audio" Or ComboBox1.Text = "Bout à Bout" Or ComboBox1.Text = "RAW vers JPEG" Or ComboBox1.Text = "Montage" Then
                Me.Size = Me.MinimumSize
                Form2.Close()
                settings.Text = "Paramètres >>"
                settings.Enabled = False
            Else
                settings.Enabled = True
            End If
        ElseIf ComboBox1.Text = "WAV" Or ComboBox1.Text = "MP3" Or ComboBox1.Text = "Coupe sans compression" Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = False
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = False
            Form2.timecode.Enabled = False
            Form2.tcburn.Enabled = False
            Form2.tc.Enabled = False
            ' Audio and lossless-cut presets keep only the in-point option.
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = False
            settings.Enabled = True

        ElseIf ComboBox1.Text = "Image" Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = False
            ' Image adds thumbnails to the in-point option.
            Form2.vignettes.Enabled = True
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = False
            Form2.timecode.Enabled = False
            Form2.tcburn.Enabled = False
            Form2.tc.Enabled = False
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = False
            settings.Enabled = True
        ElseIf ComboBox1.Text = "Loudness & True Peak" Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = False
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = False
            Form2.timecode.Enabled = False
            Form2.tcburn.Enabled = False
            Form2.tc.Enabled = False
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = False
            settings.Enabled = True
        ElseIf ComboBox1.Text = "Timelapse" Then
            ' Timelapse is the only preset that turns on alphabetic sorting of ListBox1. h264 is
            ' disabled only when Form2.auto is 1. Otherwise h264, and resolution in every case,
            ' keep the state an earlier tick left them in.
            ListBox1.Sorted = True
            If Form2.auto = 1 Then
                Form2.h264.Enabled = False
            End If
            Form2.DNxHD.Enabled = False
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = True
            Form2.timecode.Enabled = False
            Form2.tcburn.Enabled = False
            Form2.tc.Enabled = False
            Form2.pointentree.Enabled = False
            settings.Enabled = True
        ElseIf ComboBox1.Text = "H.264 (paramétrable)" Or ComboBox1.Text = "H.265 (paramétrable)" Then
            ListBox1.Sorted = False
            ' The configurable H.264/H.265 presets enable every option except thumbnails and
            ' timelapse.
            Form2.DNxHD.Enabled = True
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = True
            Form2.timecode.Enabled = True
            Form2.tcburn.Enabled = True
            Form2.tc.Enabled = True
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = True
            settings.Enabled = True
        ElseIf ComboBox1.Text = "DV PAL" Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = False
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = False
            Form2.timecode.Enabled = True
            Form2.tcburn.Enabled = True
            Form2.tc.Enabled = True
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = False
            settings.Enabled = True
        ElseIf ComboBox1.Text = "DVD" Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = False
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = False
            Form2.timecode.Enabled = True
            Form2.tcburn.Enabled = False
            Form2.tc.Enabled = True
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = False
            settings.Enabled = True
        ElseIf ComboBox1.Text = "DVD RIP" Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = False
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = False
            Form2.timecode.Enabled = False
            Form2.tcburn.Enabled = False
            Form2.tc.Enabled = False
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = False
            settings.Enabled = True
        ElseIf ComboBox1.Text = "QT JPEG" Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = False
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = False
            Form2.timecode.Enabled = True
            Form2.tcburn.Enabled = True
            Form2.tc.Enabled = True
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = True
            settings.Enabled = True
        End If
        ' Sets the start button caption and whether choix is usable for each mode. The ffplay,
        ' Waveform and Histogramme branch changes only the caption, so choix keeps the state an
        ' earlier tick left it in.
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
        ElseIf ComboBox1.Text = "Loudness & True Peak" Or ComboBox1.Text = "StoryBoard" Or ComboBox1.Text = "Normalisation Audio" Then
            choix.Enabled = True
            demarrer.Text = "Démarrer l'analyse"
        ElseIf ComboBox1.Text.Contains("ffplay") Or ComboBox1.Text = "Waveform vidéo" Or ComboBox1.Text = "Histogramme vidéo" Then
            demarrer.Text = "Lancer la lecture"
        Else
            choix.Enabled = True
            demarrer.Text = "Démarrer l'encodage"
        End If

        ' Runs after the preset chain. For any text containing ffmpeg, these settings replace the
        ' ones chosen above, whichever branch matched there.
        If ComboBox1.Text.Contains("ffmpeg") Then
            ListBox1.Sorted = False
            Form2.DNxHD.Enabled = True
            Form2.vignettes.Enabled = False
            Form2.timelapse.Enabled = False
            Form2.h264.Enabled = False
            Form2.timecode.Enabled = True
            Form2.tcburn.Enabled = True
            Form2.tc.Enabled = False
            Form2.pointentree.Enabled = True
            Form2.resolution.Enabled = False
            settings.Enabled = True
        End If
    End Sub
End Class
End Namespace

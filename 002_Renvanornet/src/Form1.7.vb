' Turns the files listed in ListView1 into one joined script and then either previews it or
' encodes it, and lets the user set each listed file's pixel or display aspect ratio.
' btn_joindre_Click gets a path string from joindre.joindre_cmd and sends it, by the
' joindre_encoder index, to the PictureBox1 preview (0), ffmpeg (1), x264 (2) or QuEnc (3). The
' context-menu handlers copy the fichier out of each selected item's Tag, change par and/or dar,
' and store it back in Tag. The combo handlers show, hide or move the option controls that the
' click handler later reads.
Imports Renvanor.net.Module1
Imports System.Runtime.InteropServices


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Encodage"
    Private Sub btn_joindre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_joindre.Click
        ' The form stays disabled with a wait cursor while the whole job runs, and the Finally
        ' block restores both even if an encoder call throws.
        Me.Cursor = Cursors.WaitCursor
        FormActivate(False)
        Try
            ' Index 0 skips the save dialog and goes straight to the preview branch at the bottom.
            If joindre_encoder.SelectedIndex <> 0 Then
                ' The Auto_ settings are copied into the ffmpeg combos only when isautomatique()
                ' returns less than 1. A setting that FindString cannot match sets that combo's
                ' SelectedIndex to -1, which leaves it with no selection.
                If joindre_encoder.SelectedIndex = 1 And isautomatique() < 1 Then
                    Codec_Video.SelectedIndex = Codec_Video.FindString(My.Settings.Auto_Codec_Video)
                    Resolution.SelectedIndex = Resolution.FindString(My.Settings.Auto_Resolution)
                    Bitrate_video.SelectedIndex = Bitrate_video.FindString(My.Settings.Auto_Bitrate_Video)
                    Framerate.SelectedIndex = Framerate.FindString(My.Settings.Auto_FrameRate)
                    Aspect_Ratio.SelectedIndex = Aspect_Ratio.FindString(My.Settings.Auto_AspectRatio)
                    Codec_Audio.SelectedIndex = Codec_Audio.FindString(My.Settings.Auto_Codec_Audio)
                    Sample_Rate.SelectedIndex = Sample_Rate.FindString(My.Settings.Auto_Sample_Rate)
                    Bitrate_Audio.SelectedIndex = Bitrate_Audio.FindString(My.Settings.Auto_Bitrate_Audio)
                End If
                Using fd As New SaveFileDialog
                    fd.Title = "Fichier vidéo"
                    ' Choose is 1-based, so encoder 1 offers Extension.Text, 2 offers mp4 and 3
                    ' offers mpg.
                    fd.Filter = "video|*." & Choose(joindre_encoder.SelectedIndex, Extension.Text, "mp4", "mpg") & "|Tous|*.*"

                    If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Dim aspectratio As String = ""
                        Dim h, w As Integer
                        ' Only the two DVD entries fill aspectratio. The Case 2 branch relies on
                        ' this, because it looks for "16/9" or "4/3" in that string.
                        Select Case joindre_dimension.Text
                            Case "VGA"
                                w = 640
                                h = 480
                            Case "DVD 4/3"
                                w = 720
                                h = 576
                                aspectratio = "DVD 4/3"
                            Case "DVD 16/9"
                                w = 720
                                h = 576
                                aspectratio = "DVD 16/9"
                            Case "HD READY"
                                w = 1280
                                h = 720
                            Case "FULL HD"
                                w = 1920
                                h = 1080
                            Case Else
                                ' QuEnc (3) leaves w and h at 0 here, because its own frame size
                                ' comes from QuEnc_Dimension further down.
                                If joindre_encoder.SelectedIndex <> 3 Then
                                    w = joindre_dimension_W.Text
                                    h = joindre_dimension_H.Text
                                End If
                        End Select

                        ' The frame rate (25), sample rate (44100), channel count (2) and colour
                        ' format (YV12) are fixed, whatever the sources are.
                        Dim cmdavs As String = joindre.joindre_cmd(ListView1, w, h, 25, 44100, 2, "YV12", aspectratio)
                        Select Case joindre_encoder.SelectedIndex
                            Case 1
                                Dim cmd As String
                                cmd = make_ffmpeg(cmdavs, fd.FileName, cmdavs)
                                ' Both passes run the same command line and share one log file
                                ' named after the script path plus ".log". TrimStart drops the
                                ' leading space of cmd so only one space follows the pass flags.
                                If Mode2pass.Checked Then
                                    shell_ffmpeg("-pass 1 -passlogfile """ & cmdavs & ".log"" " & cmd.TrimStart(CType(" ", Char)), fd.FileName)
                                    shell_ffmpeg("-pass 2 -passlogfile """ & cmdavs & ".log"" " & cmd.TrimStart(CType(" ", Char)), fd.FileName)
                                Else
                                    shell_ffmpeg(cmd.TrimStart(CType(" ", Char)), fd.FileName)
                                End If
                            Case 2
                                ' Standard 0 means no forced pixel aspect. Standard 1 takes the 25
                                ' fps values (64:45 or 16:15) and any other standard takes 32:27
                                ' or 8:9. For example, "DVD 16/9" with standard 1 becomes " -par
                                ' 1=64:45".
                                If joindre_standard.SelectedIndex <> 0 Then
                                    If InStr(aspectratio, "16/9") Then
                                        If joindre_standard.SelectedIndex = 1 Then
                                            aspectratio = " -par 1=64:45"
                                        Else
                                            aspectratio = " -par 1=32:27"
                                        End If
                                    End If

                                    If InStr(aspectratio, "4/3") Then
                                        If joindre_standard.SelectedIndex = 1 Then
                                            aspectratio = " -par 1=16:15"
                                        Else
                                            aspectratio = " -par 1=8:9"
                                        End If
                                    End If
                                Else
                                    aspectratio = ""
                                End If
                                ' Choose(index + 1) maps standard 0 to "", 1 to "25.000", 2 to
                                ' "29.970" and 3 to "23.976". The output name always ends in .mp4,
                                ' whatever extension the user typed.
                                AVStox264(cmdavs, sans_extension(fd.FileName) & ".mp4", sans_extension(fd.FileName) & ".mp4", Choose(joindre_standard.SelectedIndex + 1, "", "25.000", "29.970", "23.976"), aspectratio)
                            Case 3
                                Dim quencH, quencW As Integer
                                Dim quencAspect As String = ""
                                ' Standard 1 gives the taller frame and any other standard the
                                ' shorter one, so VCD is 352x288 or 352x240. An unmatched entry
                                ' leaves width and height at 0 and the aspect empty.
                                Select Case QuEnc_Dimension.Text
                                    Case "VCD"
                                        quencW = 352
                                        quencH = IIf(joindre_standard.SelectedIndex = 1, 288, 240)
                                        quencAspect = "DVD 4/3"
                                    Case "SVCD"
                                        quencW = 480
                                        quencH = IIf(joindre_standard.SelectedIndex = 1, 576, 480)
                                        quencAspect = "DVD 4/3"
                                    Case "DVD 4/3", "DVD 16/9"
                                        quencW = 720
                                        quencH = IIf(joindre_standard.SelectedIndex = 1, 576, 480)
                                        quencAspect = QuEnc_Dimension.Text
                                End Select
                                Dim quencAvs As String = joindre.joindre_cmd(ListView1, quencW, quencH, 25, 44100, 2, "YV12", quencAspect)
                                ' The executable path and both file paths are wrapped in double
                                ' quotes (Chr(34)) so paths with spaces survive.
                                Dim quencCMD As String = Chr(34) & GetPlugin() & "QuEnc.exe" & Chr(34) & " -i """ & quencAvs & """ -o """ & sans_extension(fd.FileName) & ".mpg" & """ "
                                ' VBR adds a maximum bitrate, and the no-VBR flag carries no
                                ' bitrate cap.
                                quencCMD += IIf(QuEnc_VBR.Checked, " -vbr -maxbitrate " & QuEnc_BitrateMax.Text, " -novbr")
                                quencCMD += IIf(QuEnc_DetectScene.Checked, " -scene", " -noscene")
                                quencCMD += IIf(QuEnc_2pass.Checked, " -2", " -1")
                                quencCMD += " -hq -b " & QuEnc_VideoBitrate.Text & " -dc " & My.Settings.QuEnc_DC & " " & IIf(QuEnc_DeInterlace.Checked, "-nointerlaced", "-interlaced")
                                quencCMD += " -audiocodec " & QuEnc_AudioCodec.Text.ToLower & " -audiobitrate " & QuEnc_Audiobitrate.Text
                                ' Both DVD entries map to the "dvd" profile. VCD and SVCD pass
                                ' their own name in lower case.
                                quencCMD += IIf(QuEnc_VideoCodec.Text = "MPEG-2", " -mpeg2mux", " -mpeg1mux") & " " & IIf(InStr(QuEnc_Dimension.Text, "DVD"), "dvd", QuEnc_Dimension.Text.ToLower)
                                ' Only the DVD entries add an aspect flag, and each adds exactly
                                ' one because the two names are tested separately.
                                If InStr(QuEnc_Dimension.Text, "DVD 16/9") Then
                                    quencCMD += " -aspectratio 16:9"
                                End If
                                If InStr(QuEnc_Dimension.Text, "DVD 4/3") Then
                                    quencCMD += " -aspectratio 4:3"
                                End If
                                quencCMD += " -auto -close"
                                getcli(quencCMD)
                        End Select
                    End If
                End Using
            Else
                ' The preview is rendered in RGB32 at the picture box size rounded up to even
                ' numbers, so a 301x199 box gives a 302x200 script.
                viewfile_Auto(joindre.joindre_cmd(ListView1, PictureBox1.Width + (PictureBox1.Width Mod 2), PictureBox1.Height + (PictureBox1.Height Mod 2), 25, 44100, 2, "RGB32", ""), PictureBox1)
            End If

        Finally
            Me.Cursor = Cursors.Default
            FormActivate(True)
        End Try
    End Sub
#End Region

#Region "0verouning"

    Private Sub joindre_dimension_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles joindre_dimension.SelectedIndexChanged
        ' The late-bound index counts as True when it is non-zero, so only entry 0 enables the
        ' width and height boxes and their labels.
        If sender.selectedindex Then
            joindre_dimension_W.Enabled = False
            joindre_dimension_H.Enabled = False
            joindre_dimension_w_lbl.Enabled = False
            joindre_dimension_h_lbl.Enabled = False
        Else
            joindre_dimension_W.Enabled = True
            joindre_dimension_H.Enabled = True
            joindre_dimension_w_lbl.Enabled = True
            joindre_dimension_h_lbl.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets square pixels (par = 1) on every selected file.
    ''' </summary>
    Private Sub CarréToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CarréToolStripMenuItem.Click
        Dim fich As fichier
        For Each item As ListViewItem In ListView1.SelectedItems
            fich = item.Tag
            fich.par = 1
            item.Tag = fich
        Next
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        Dim fich As fichier
        For Each item As ListViewItem In ListView1.SelectedItems
            fich = item.Tag
            ' Val reads the leading number of the reported frame rate, so "25.000" gives 25. A 25
            ' fps file gets the 4:3 ratio 16/15 (1.0667), and any other rate gets 8/9 (0.8889).
            If Val(getinfofile(item.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25 Then
                fich.par = 1.0666666666666667
            Else
                fich.par = 0.8888888888888888
            End If
            item.Tag = fich
        Next
    End Sub

    ''' <summary>
    ''' This is the 16:9 counterpart: 25 fps gets 64/45 (1.4222) and any other rate gets 32/27
    ''' (1.1852).
    ''' </summary>
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        Dim fich As fichier
        For Each item As ListViewItem In ListView1.SelectedItems
            fich = item.Tag
            If Val(getinfofile(item.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25 Then
                fich.par = 1.4222222222222223
            Else
                fich.par = 1.1851851851851851
            End If
            item.Tag = fich
        Next
    End Sub

    ''' <summary>
    ''' Enter moves focus back to the menu, which raises LostFocus and so applies the typed value.
    ''' </summary>
    Private Sub ToolStripTextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox1.KeyDown
        If e.KeyData = Keys.Enter Then ContextMenuStrip1.Focus()
    End Sub

    ''' <summary>
    ''' The text goes through Evaluate once per selected item, inside the loop. With nothing
    ''' selected, Evaluate is never called, and text that does not parse is reset to 1.000 below.
    ''' </summary>
    Private Sub ToolStripTextBox1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBox1.LostFocus
        Dim fich As fichier
        For Each item As ListViewItem In ListView1.SelectedItems
            sender.text = Evaluate(sender.text)
            Dim a As String = sender.text
            Dim test As Double = 0
            If Double.TryParse(a, test) Then
                fich = item.Tag
                fich.par = sender.text
                item.Tag = fich
            End If
        Next
        ' The box is always left showing three decimals, and anything that does not parse becomes
        ' 1.000.
        Dim b As String = sender.text
        Dim test2 As Double = 0
        If Not Double.TryParse(b, test2) Then
            sender.text = Format(1.0, "0.000")
        Else
            sender.text = Format(CDbl(sender.text), "0.000")
        End If
    End Sub

    ''' <summary>
    ''' Puts 1.000 into either menu text box whose text does not parse as a number before the menu
    ''' is shown.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim a As String = ToolStripTextBox1.Text
        Dim test As Double = 0
        If Not Double.TryParse(a, test) Then
            ToolStripTextBox1.Text = Format(1, "0.000")
        End If
        Dim f As String = ToolStripMenuItem7.Text
        test = 0
        If Not Double.TryParse(f, test) Then
            ToolStripMenuItem7.Text = Format(1, "0.000")
        End If
    End Sub

    ''' <summary>
    ''' The ffmpeg and tsMuxer groups are moved onto the Mplex group's position so that each
    ''' method's options appear in the same place. copy_Patchextend and Label75 are hidden only for
    ''' index 2.
    ''' </summary>
    Private Sub Copy_methode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Copy_methode.SelectedIndexChanged
        Select Case sender.selectedindex
            Case 1
                Ffmpeg_mux.Visible = True
                tsMuxerGroup.Visible = False
                Ffmpeg_mux.Top = Mplex_mux.Top
                Ffmpeg_mux.Left = Mplex_mux.Left
                Mplex_mux.Visible = False
                copy_Patchextend.Visible = True
                Label75.Visible = True
            Case 0
                Mplex_mux.Visible = True
                Ffmpeg_mux.Visible = False
                tsMuxerGroup.Visible = False
                copy_Patchextend.Visible = True
                Label75.Visible = True
            Case 2
                tsMuxerGroup.Visible = True
                tsMuxerGroup.Top = Mplex_mux.Top
                tsMuxerGroup.Left = Mplex_mux.Left
                Mplex_mux.Visible = False
                Ffmpeg_mux.Visible = False
                copy_Patchextend.Visible = False
                Label75.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Takes the display aspect ratio reported for the file in the second column, read through Val.
    ''' It leaves par unchanged.
    ''' </summary>
    Private Sub SourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceToolStripMenuItem.Click
        Dim fich As fichier
        For Each item As ListViewItem In ListView1.SelectedItems
            fich = item.Tag
            fich.dar = Val(getinfofile(item.SubItems(1).Text, "DisplayAspectRatio", StreamKind.Visual))
            item.Tag = fich
        Next
    End Sub

    Private Sub ToolStripMenuItem7_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripMenuItem7.KeyDown
        If e.KeyData = Keys.Enter Then ContextMenuStrip1.Focus()
    End Sub

    ''' <summary>
    ''' After dar is set, par is recomputed as dar divided by the frame's width/height. For a
    ''' 720x576 frame with dar 1.778, 720/576 = 1.25, so par = 1.4222.
    ''' </summary>
    Private Sub ToolStripMenuItem7_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.LostFocus
        Dim fich As fichier
        For Each item As ListViewItem In ListView1.SelectedItems
            sender.text = Evaluate(sender.text)
            Dim a As String = sender.text
            Dim test As Double = 0
            If Double.TryParse(a, test) Then
                fich = item.Tag
                fich.dar = sender.text
                fich.par = fich.dar / (CDbl(fich.width) / CDbl(fich.height))
                item.Tag = fich
            End If
        Next
        Dim b As String = sender.text
        Dim test2 As Double = 0
        If Not Double.TryParse(b, test2) Then
            sender.text = Format(1.0, "0.000")
        Else
            sender.text = Format(CDbl(sender.text), "0.000")
        End If
    End Sub


    Private Sub DAR43ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DAR43ToolStripMenuItem.Click
        Dim fich As fichier
        For Each item As ListViewItem In ListView1.SelectedItems
            fich = item.Tag
            ' For a 720x576 frame, 1.3333 / 1.25 gives par 1.0667, the same value the PAL 4:3 item
            ' sets directly.
            fich.dar = 1.3333333333333333
            fich.par = fich.dar / (CDbl(fich.width) / CDbl(fich.height))
            item.Tag = fich
        Next
    End Sub

    Private Sub DAR169ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DAR169ToolStripMenuItem.Click
        Dim fich As fichier
        For Each item As ListViewItem In ListView1.SelectedItems
            fich = item.Tag
            ' For a 720x576 frame, 1.7778 / 1.25 gives par 1.4222.
            fich.dar = 1.7777777777777777
            fich.par = fich.dar / (CDbl(fich.width) / CDbl(fich.height))
            item.Tag = fich
        Next
    End Sub

    ''' <summary>
    ''' Takes the pixel aspect ratio reported for the file. Unlike the DAR items, it leaves dar
    ''' unchanged.
    ''' </summary>
    Private Sub SourceToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceToolStripMenuItem1.Click
        Dim fich As fichier
        For Each item As ListViewItem In ListView1.SelectedItems
            fich = item.Tag
            fich.par = Val(getinfofile(item.SubItems(1).Text, "PixelAspectRatio", StreamKind.Visual))
            item.Tag = fich
        Next
    End Sub

    ''' <summary>
    ''' QuEnc (3) hides the generic dimension controls because QuEnc_Dimension supplies the size. It
    ''' also moves the standard off 0 to 1, so a QuEnc job always has a frame-rate standard.
    ''' </summary>
    Private Sub joindre_encoder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles joindre_encoder.SelectedIndexChanged
        Select Case sender.selectedindex
            Case 3
                joindre_dimension.Visible = False
                joindre_dimension_H.Visible = False
                joindre_dimension_h_lbl.Visible = False
                joindre_dimension_W.Visible = False
                joindre_dimension_w_lbl.Visible = False
                Label66.Visible = False
                If joindre_standard.SelectedIndex = 0 Then
                    joindre_standard.SelectedIndex = 1
                End If
            Case Else
                joindre_dimension.Visible = True
                joindre_dimension_H.Visible = True
                joindre_dimension_h_lbl.Visible = True
                joindre_dimension_W.Visible = True
                joindre_dimension_w_lbl.Visible = True
                Label66.Visible = True
        End Select
    End Sub

#End Region

End Class

' Shows media details for a file in the info labels, toggles and summarises list entries, and runs
' batch jobs over the checked items of ListView1: an HTML index through makehtml and an x264
' encode through make_avs and AVStox264. Both batch handlers follow the same pattern: wait cursor,
' FormActivate(False), ProgressBar1 narrowed to 474 with its maximum set to the checked count,
' then width 904 and FormActivate(True) afterwards. Other handlers show, hide or enable x264 and
' output controls from combo box choices. The menu handlers near the end save the current combo
' texts into My.Settings, but only when isautomatique() returns more than zero.
Imports System.Math
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This overload takes every label value from getinfofile queries on the file, including the
    ''' size and the aspect ratios.
    ''' </summary>
    Public Sub info_file_media(ByVal source As String)
        InfoLbl1.Text = getinfofile(source, "FileName", StreamKind.General)
        InfoLbl2.Text = getinfofile(source, "Format", StreamKind.General)
        InfoLbl3.Text = getinfofile(source, "Duration/String1", StreamKind.General)
        InfoLbl4.Text = getinfofile(source, "Format", StreamKind.Visual)
        ' Width and height are queried separately and joined, so "1920" and "1080" give
        ' "1920x1080".
        InfoLbl5.Text = getinfofile(source, "Width", StreamKind.Visual) & "x" & getinfofile(source, "Height", StreamKind.Visual)
        InfoLbl6.Text = getinfofile(source, "DisplayAspectRatio/String", StreamKind.Visual) & " (" & getinfofile(source, "PixelAspectRatio", StreamKind.Visual) & ")"
        InfoLbl7.Text = getinfofile(source, "Format_Profile", StreamKind.Visual)
        InfoLbl8.Text = getinfofile(source, "BitRate/String", StreamKind.Visual)
        InfoLbl9.Text = getinfofile(source, "FrameRate", StreamKind.Visual)
        InfoLbl10.Text = getinfofile(source, "ScanType", StreamKind.Visual)
        InfoLbl11.Text = getinfofile(source, "Format", StreamKind.Audio)
        InfoLbl12.Text = getinfofile(source, "BitRate/String", StreamKind.Audio)
        InfoLbl13.Text = getinfofile(source, "SamplingRate/String", StreamKind.Audio)
    End Sub
    ''' <summary>
    ''' This overload reads size and ratios from the item's Tag through late binding, so a Tag
    ''' without width, height, dar or par members fails at run time.
    ''' </summary>
    Public Sub info_file_media(ByVal source As String, ByVal i As ListViewItem)
        InfoLbl1.Text = getinfofile(source, "FileName", StreamKind.General)
        InfoLbl2.Text = getinfofile(source, "Format", StreamKind.General)
        InfoLbl3.Text = getinfofile(source, "Duration/String1", StreamKind.General)
        InfoLbl4.Text = getinfofile(source, "Format", StreamKind.Visual)
        InfoLbl5.Text = i.Tag.width & "x" & i.Tag.height
        ' Shows the stream's display-ratio string, then the Tag's dar and par to three decimals;
        ' dar 1.77777 and par 1 give " - 1.778 (1.000)".
        InfoLbl6.Text = getinfofile(source, "DisplayAspectRatio/String", StreamKind.Visual) & " - " & Format(i.Tag.dar, "0.000") & " (" & Format(i.Tag.par, "0.000") & ")"
        InfoLbl7.Text = getinfofile(source, "Format_Profile", StreamKind.Visual)
        InfoLbl8.Text = getinfofile(source, "BitRate/String", StreamKind.Visual)
        InfoLbl9.Text = getinfofile(source, "FrameRate", StreamKind.Visual)
        InfoLbl10.Text = getinfofile(source, "ScanType", StreamKind.Visual)
        InfoLbl11.Text = getinfofile(source, "Format", StreamKind.Audio)
        InfoLbl12.Text = getinfofile(source, "BitRate/String", StreamKind.Audio)
        InfoLbl13.Text = getinfofile(source, "SamplingRate/String", StreamKind.Audio)
    End Sub
    Private Sub SélectionnerToutToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SélectionnerToutToolStripMenuItem1.Click
        ' Works on highlighted rows, not checked ones; checking them adds them to CheckedItems,
        ' which the batch jobs process.
        For Each i As ListViewItem In ListView1.SelectedItems
            i.Checked = True
        Next
    End Sub
    Private Sub DésactiverToutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DésactiverToutToolStripMenuItem.Click
        For Each i As ListViewItem In ListView1.SelectedItems
            i.Checked = False
        Next
    End Sub
    Private Sub StoryboardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StoryboardToolStripMenuItem.Click
        ' Nothing happens when no item is checked.
        If ListView1.CheckedItems.Count > 0 Then
            Dim enr As New SaveFileDialog
            enr.Title = "Fichier index des séquences"
            enr.Filter = "HTML|*.htm|Tous|*.*"
            If enr.ShowDialog = Windows.Forms.DialogResult.OK Then
                Cursor = Cursors.WaitCursor
                FormActivate(False)
                ProgressBar1.Visible = True
                ProgressBar1.Minimum = 0
                ProgressBar1.Maximum = ListView1.CheckedItems.Count
                ProgressBar1.Value = 0
                ' The bar is narrowed while the job runs and set back to 904 afterwards.
                ProgressBar1.Width = 474

                makehtml(enr.FileName)

                ProgressBar1.Visible = False
                ProgressBar1.Width = 904
                FormActivate(True)
                Cursor = Cursors.Default
            End If
        End If
    End Sub
    Private Sub InformationsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InformationsToolStripMenuItem.Click
        Dim t As Integer
        Dim tpsec As Double
        ' The summary covers imported and checked counts, then totals taken over all items,
        ' checked or not.
        Dim msg As String = "nombre de fichiers importés : " & ListView1.Items.Count & vbCrLf
        msg &= "nombre de fichiers sélectionnés : " & ListView1.CheckedItems.Count & vbCrLf
        For Each i As ListViewItem In ListView1.Items
            t += i.Tag.duree
            ' Each clip's seconds are summed with their fractions kept, and the total is rounded
            ' only when shown. For example, 250 frames at 25 fps adds 10. An item with an fps of
            ' zero leads to an exception.
            tpsec += i.Tag.duree / i.Tag.fps
        Next
        msg &= "nombre total d'images : " & t & vbCrLf
        ' TimeSerial turns the summed seconds into a time, for example 3725 seconds shows as
        ' 01:02:05.
        msg &= "temps total d'enregistrement : " & TimeSerial(0, 0, tpsec) & vbCrLf
        MsgBox(msg, MsgBoxStyle.Information, "Détail des importations")
    End Sub
    Private Sub CheckBox1_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' A checked CheckBox1 disables the destination path box and Button4; sender is read
        ' late-bound.
        PathDest.Enabled = Not sender.Checked
        Button4.Enabled = Not sender.checked
    End Sub


    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        ' The message appears only while a debugger is attached.
        If Debugger.IsAttached Then
            MsgBox("hit")
        End If
    End Sub

    Private Sub Resolution_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolution.SelectedIndexChanged
        ' Sets the aspect ratio to the par_index of the video_format entry at the same index, so
        ' the Resolution list order must match video_format.
        Aspect_Ratio.SelectedIndex = video_format(sender.selectedindex).par_index
    End Sub

    ''' <summary>
    ''' For each checked item: creates the destination folder, picks a target size, gets a value
    ''' from make_avs, picks a pixel-aspect flag and calls AVStox264.
    ''' </summary>
    Private Sub bt_Convert_x264_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Convert_x264.Click
        Dim h As Integer
        Dim w As Integer
        Dim avs As String = ""
        ' flagpar stays empty unless the size name contains "16/9" or "4/3". Otherwise it is set
        ' again for each item from that item's frame rate.
        Dim flagpar As String = ""
        Cursor = Cursors.WaitCursor
        FormActivate(False)
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = ListView1.CheckedItems.Count
        ProgressBar1.Value = 0
        ProgressBar1.Width = 474
        Try
            For Each i As ListViewItem In ListView1.Items
                If i.Checked Then
                    LabelProgress.Visible = True
                    ' The counter is the bar value plus one over the checked count, so the third
                    ' of five items shows "(3/5)".
                    LabelProgress.Text = "Conversion de " & getinfofile(i.SubItems(1).Text, "FileName", StreamKind.General) & " (" & CStr(ProgressBar1.Value + 1) & "/" & CStr(ListView1.CheckedItems.Count) & ")"
                    ' DoEvents lets the label repaint before the long conversion starts.
                    Application.DoEvents()
                    ' The empty Finally catches nothing, so a folder that can't be created jumps
                    ' to the outer Catch and ends the whole batch.
                    Try
                        ' SubItems(2) holds the output path, and its folder is created if missing;
                        ' SubItems(1) is the source.
                        Dim f As New FileInfo(i.SubItems(2).Text)
                        Dim d As New System.IO.DirectoryInfo(f.DirectoryName)
                        If Not d.Exists Then d.Create()
                    Finally

                    End Try


                    Select Case x264_dimension.Text
                        Case "VGA"
                            w = 640
                            h = 480
                        Case "DVD 4/3"
                            w = 720
                            ' A frame rate of exactly 25 gives 576 lines; any other value gives
                            ' 480, including text that Val reads as 0. For example 29.97 gives
                            ' 480.
                            h = IIf(Val(getinfofile(i.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25, 576, 480)
                        Case "DVD 16/9"
                            w = 720
                            h = IIf(Val(getinfofile(i.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25, 576, 480)
                        Case "HD READY"
                            w = 1280
                            h = 720
                        Case "FULL HD"
                            w = 1920
                            h = 1080
                        Case Else
                            ' Any text outside the presets uses the two boxes, which are converted
                            ' to Integer implicitly. Non-numeric text throws and stops the batch
                            ' through the outer Catch.
                            w = x264_dimension_W.Text
                            h = x264_dimension_H.Text
                    End Select

                    avs = make_avs(i.SubItems(1).Text, x264_dimension.Text, w, h, False, "YV12", False, i, "")

                    ' InStr returns a position, and any nonzero position counts as True. With
                    ' 720x576, 64:45 gives 720*64/45 = 1024 displayed width, and 1024/576 is 16/9.
                    If InStr(x264_dimension.Text, "16/9") Then
                        If Val(getinfofile(i.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25 Then
                            flagpar = " -par 1=64:45"
                        Else
                            flagpar = " -par 1=32:27"
                        End If
                    End If
                    If InStr(x264_dimension.Text, "4/3") Then
                        If Val(getinfofile(i.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25 Then
                            ' Here 720*16/15 = 768, and 768/576 is 4/3; 8:9 is used for the
                            ' 480-line case.
                            flagpar = " -par 1=16:15"
                        Else
                            flagpar = " -par 1=8:9"
                        End If
                    End If
                    ' The output keeps the destination path and replaces its extension with
                    ' ".mp4".
                    AVStox264(avs, i.SubItems(1).Text, sans_extension(i.SubItems(2).Text) & ".mp4", "", flagpar)
                    ProgressBar1.Value += 1
                    LabelProgress.Visible = False
                    Application.DoEvents()
                End If
            Next
        Catch ex As Exception
            ' Any failure shows its message and ends the loop, so items after it are not encoded.
            MsgBox(ex.Message)
        Finally
            ' The Finally restores the cursor, bar and form whether or not the batch failed.
            Cursor = Cursors.Default
            ProgressBar1.Visible = False
            ProgressBar1.Width = 904
            FormActivate(True)
        End Try
    End Sub

    Private Sub x264_dimension_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles x264_dimension.SelectedIndexChanged
        ' The index is used as a Boolean: index 0 enables the width and height boxes, and any
        ' other index, including -1, disables them. Entry 0 must therefore be the custom size.
        If sender.selectedindex Then
            x264_dimension_W.Enabled = False
            x264_dimension_H.Enabled = False
            x264_dimension_W_lbl.Enabled = False
            x264_dimension_H_lbl.Enabled = False
        Else
            x264_dimension_W.Enabled = True
            x264_dimension_H.Enabled = True
            x264_dimension_W_lbl.Enabled = True
            x264_dimension_H_lbl.Enabled = True
        End If

    End Sub

    Private Sub x264_mode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles x264_mode.SelectedIndexChanged
        ' Modes 0 and 3 show the bitrate field. Modes 1 and 2 show the QP field moved into the
        ' bitrate field's place. Any other index changes nothing.
        Select Case sender.selectedindex
            Case 0, 3
                x264_VideoBitrate_lbl.Visible = True
                x264_VideoBitrate.Visible = True
                x264_modeQP.Visible = False
                x264_ModeQP_lbl.Visible = False
            Case 1, 2
                x264_VideoBitrate_lbl.Visible = False
                x264_VideoBitrate.Visible = False
                x264_modeQP.Visible = True
                x264_ModeQP_lbl.Visible = True
                x264_modeQP.Top = x264_VideoBitrate.Top
                x264_ModeQP_lbl.Top = x264_VideoBitrate_lbl.Top

        End Select
    End Sub

    ''' <summary>
    ''' Only acts when the list has items. The calc_debit dialog gets the current bitrates and a
    ''' fileexport of the source of the first selected item, or of the first item when none is
    ''' selected. The video bitrate is copied back unless the dialog leaves it below zero.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles x264_VideoBitrate_lbl.LinkClicked
        If ListView1.Items.Count Then
            Dim calc_debit As New calc_debit
            calc_debit.debit_video = Val(x264_VideoBitrate.Text)
            calc_debit.debit_audio = Val(x264_AudioBitrate.Text)
            If ListView1.SelectedItems.Count Then
                calc_debit.lvi = New fileexport(ListView1.SelectedItems(0).SubItems(1).Text)
            Else
                calc_debit.lvi = New fileexport(ListView1.Items(0).SubItems(1).Text)
            End If
            calc_debit.ShowDialog()
            If calc_debit.debit_video > -1 Then
                x264_VideoBitrate.Text = calc_debit.debit_video
            End If
        End If
    End Sub

    Private Sub DéfinirSurToutSurAutomatiqueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DéfinirSurToutSurAutomatiqueToolStripMenuItem.Click
        ' Changing Resolution here can fire its handler, which sets Aspect_Ratio; the later line
        ' then puts Aspect_Ratio back to 0.
        Codec_Video.SelectedIndex = 0
        Resolution.SelectedIndex = 0
        Bitrate_video.SelectedIndex = 0
        Framerate.SelectedIndex = 0
        Aspect_Ratio.SelectedIndex = 0
        Codec_Audio.SelectedIndex = 0
        Sample_Rate.SelectedIndex = 0
        Bitrate_Audio.SelectedIndex = 0
    End Sub

    Private Sub VideoAudioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VideoAudioToolStripMenuItem.Click
        ' Saves all eight automatic choices, video and audio.
        If isautomatique() > 0 Then
            My.Settings.Auto_Codec_Video = Codec_Video.Text
            My.Settings.Auto_Resolution = Resolution.Text
            My.Settings.Auto_Bitrate_Video = Bitrate_video.Text
            My.Settings.Auto_FrameRate = Framerate.Text
            My.Settings.Auto_AspectRatio = Aspect_Ratio.Text
            My.Settings.Auto_Codec_Audio = Codec_Audio.Text
            My.Settings.Auto_Sample_Rate = Sample_Rate.Text
            My.Settings.Auto_Bitrate_Audio = Bitrate_Audio.Text
            My.Settings.Save()
        End If
    End Sub

    Private Sub VideoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VideoToolStripMenuItem.Click
        ' Saves only the five video choices; the audio settings keep their stored values.
        If isautomatique() > 0 Then
            My.Settings.Auto_Codec_Video = Codec_Video.Text
            My.Settings.Auto_Resolution = Resolution.Text
            My.Settings.Auto_Bitrate_Video = Bitrate_video.Text
            My.Settings.Auto_FrameRate = Framerate.Text
            My.Settings.Auto_AspectRatio = Aspect_Ratio.Text
            My.Settings.Save()
        End If
    End Sub

    Private Sub AudioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioToolStripMenuItem.Click
        ' Saves only the three audio choices.
        If isautomatique() > 0 Then
            My.Settings.Auto_Codec_Audio = Codec_Audio.Text
            My.Settings.Auto_Sample_Rate = Sample_Rate.Text
            My.Settings.Auto_Bitrate_Audio = Bitrate_Audio.Text
            My.Settings.Save()
        End If
    End Sub

End Class

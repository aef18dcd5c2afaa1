' Runs batch jobs over the checked rows of ListView1 (column 1 holds the source path) and keeps
' the encoder option controls consistent with each other. The three batch buttons follow the same
' pattern: disable the form, size the progress bar to the checked count, and build each output
' path with make_filename. The QuEnc job builds a QuEnc.exe command line over an AviSynth script
' from make_avs and hands it to getcli, the VFW job passes the script to VFWtoAVI, and the copy
' job duplicates files. Each job can copy the source timestamps onto the output, and its Finally
' block restores the cursor, the progress bar and the form.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub GoQuenc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoQuenc.Click
        ' FormActivate(False) here is paired with FormActivate(True) in the Finally block, so the
        ' form is re-enabled even when the batch stops on an error.
        Me.Cursor = Cursors.WaitCursor
        FormActivate(False)
        Me.ProgressBar1.Visible = True
        Me.ProgressBar1.Minimum = 0
        Me.ProgressBar1.Maximum = Me.ListView1.CheckedItems.Count
        Me.ProgressBar1.Value = 0
        ' The bar is narrowed to 474 while a job runs and set back to 904 in Finally, leaving room
        ' for LabelProgress.
        Me.ProgressBar1.Width = 474
        Try
            ' Every row is visited but unchecked rows are skipped, so ProgressBar1.Value counts
            ' only processed checked rows. With 5 checked rows, the third one shows "(3/5)".
            For Each eachitem As ListViewItem In Me.ListView1.Items

                If Not eachitem.Checked Then Continue For

                Me.LabelProgress.Visible = True
                Me.LabelProgress.Text = "Conversion de " & getinfofile(eachitem.SubItems(1).Text, "FileName", StreamKind.General) & " (" & CStr(Me.ProgressBar1.Value + 1) & "/" & CStr(Me.ListView1.CheckedItems.Count) & ")"
                ' Pumps pending messages so the label repaints before the long encode starts on
                ' this thread.
                Application.DoEvents()

                Try
                    ' The destination folder is created up front because the encoder writes to
                    ' this exact path, recomputed from the same arguments when the command line is
                    ' built.
                    Dim fi As New IO.FileInfo(make_filename(eachitem.SubItems(1).Text, "", PathDest.Text, mask_file.Text, "mpg"))
                    Dim di As New IO.DirectoryInfo(fi.DirectoryName)
                    If Not di.Exists Then
                        di.Create()
                    End If
                Finally
                End Try
                Dim str As String
                Dim h, w As Integer


                ' Presets fix the width, and the height follows the source frame rate: 25 fps
                ' gives PAL heights, anything else gives NTSC. A 25 fps source under VCD becomes
                ' 352x288, while a 29.97 fps source becomes 352x240.
                Select Case QuEnc_Dimension.Text
                    Case "VCD"
                        w = 352
                        h = IIf(Val(getinfofile(eachitem.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25, 288, 240)
                    Case "SVCD"
                        w = 480
                        h = IIf(Val(getinfofile(eachitem.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25, 576, 480)
                    Case "DVD 4/3", "DVD 16/9"
                        w = 720
                        h = IIf(Val(getinfofile(eachitem.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25, 576, 480)
                    Case Else
                        ' For any other choice the source's own dimensions are kept; Val turns a
                        ' missing value into 0.
                        w = Val(getinfofile(eachitem.SubItems(1).Text, "Width", StreamKind.Visual))
                        h = Val(getinfofile(eachitem.SubItems(1).Text, "Height", StreamKind.Visual))

                End Select


                Dim strAVSPath As String = make_avs(eachitem.SubItems(1).Text, QuEnc_Dimension.Text, w, h, False, "YV12", False, eachitem, "")
                ' Path arguments are wrapped in double quotes so paths with spaces stay single
                ' arguments.
                str = """" & GetPlugin() & "QuEnc.exe"" -i """ & strAVSPath & """ -o """ & make_filename(eachitem.SubItems(1).Text, "", PathDest.Text, mask_file.Text, "mpg") & """ "


                ' QuEnc_BitrateMax is passed only in VBR mode, matching its visibility toggled in
                ' QuEnc_VBR_CheckedChanged.
                str += IIf(QuEnc_VBR.Checked, " -vbr -maxbitrate " & QuEnc_BitrateMax.Text, " -novbr")

                str += IIf(QuEnc_DetectScene.Checked, " -scene", " -noscene")

                str += IIf(QuEnc_2pass.Checked, " -2", " -1")

                ' A checked deinterlace box maps to -nointerlaced, so the output is flagged
                ' progressive.
                str += " -hq -b " & QuEnc_VideoBitrate.Text & " -dc " & My.Settings.QuEnc_DC & " " & IIf(QuEnc_DeInterlace.Checked, "-nointerlaced", "-interlaced")
                str += " -audiocodec " & QuEnc_AudioCodec.Text.ToLower & " -audiobitrate " & QuEnc_Audiobitrate.Text


                ' Any dimension containing "DVD" selects the dvd target, and other dimensions pass
                ' their lower-cased text, for example "SVCD" becomes "svcd".
                str += IIf(QuEnc_VideoCodec.Text = "MPEG-2", " -mpeg2mux", " -mpeg1mux") & " " & IIf(InStr(QuEnc_Dimension.Text, "DVD"), "dvd", QuEnc_Dimension.Text.ToLower())

                If InStr(QuEnc_Dimension.Text, "DVD 16/9") Then str += " -aspectratio 16:9"
                If InStr(QuEnc_Dimension.Text, "DVD 4/3") Then str += " -aspectratio 4:3"

                str += " -auto -close"

                ' The assembled command is run through getcli.
                getcli(str)

                ' Timestamps are copied only if the output file exists when this check runs, so a
                ' failed encode leaves nothing to update.
                If My.Settings.Migrate_Date Then
                    Try
                        Dim fico As New IO.FileInfo(eachitem.SubItems(1).Text)
                        Dim ficd As New IO.FileInfo(make_filename(eachitem.SubItems(1).Text, "", PathDest.Text, mask_file.Text, "mpg"))
                        If ficd.Exists Then
                            ficd.CreationTime = fico.CreationTime
                            ficd.LastAccessTime = fico.LastAccessTime
                            ficd.LastWriteTime = fico.LastWriteTime
                        End If
                    Finally
                    End Try
                End If

                Me.ProgressBar1.Value += 1
                Me.LabelProgress.Visible = False
                Application.DoEvents()

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            Me.ProgressBar1.Visible = False
            Me.ProgressBar1.Width = 904
            FormActivate(True)
        End Try
    End Sub

    Private Sub QuEnc_VideoBitrate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuEnc_VideoBitrate.LostFocus
        ' Clamps the average bitrate to 0..9000, so "abc" becomes 0 and 12000 becomes 9000.
        If Not IsNumeric(QuEnc_VideoBitrate.Text) Then QuEnc_VideoBitrate.Text = 0
        If Val(QuEnc_VideoBitrate.Text) < 0 Then QuEnc_VideoBitrate.Text = 0
        If Val(QuEnc_VideoBitrate.Text) > 9000 Then QuEnc_VideoBitrate.Text = 9000
    End Sub

    Private Sub QuEnc_Dimension_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuEnc_Dimension.SelectedIndexChanged

        ' The selected text is compared late-bound, so this works whatever the sender's static
        ' type is.
        Dim o As Object = sender.text

        ' VCD forces its fixed profile: MPEG-1 video at 1150 and MP2 audio at 224, not
        ' deinterlaced.
        If o = "VCD" Then
            QuEnc_AudioCodec.Text = "MP2"
            QuEnc_Audiobitrate.Text = "224"
            QuEnc_VideoCodec.Text = "MPEG-1"
            QuEnc_VideoBitrate.Text = "1150"
            QuEnc_DeInterlace.Checked = False
            Exit Sub
        End If
        If o = "SVCD" Then
            QuEnc_AudioCodec.Text = "MP2"
            ' SVCD only lowers bitrates that exceed its caps (audio 384, video 2600) and leaves
            ' smaller values as they are.
            If Val(QuEnc_Audiobitrate.Text) > 384 Then QuEnc_Audiobitrate.Text = "384"
            QuEnc_VideoCodec.Text = "MPEG-2"
            If Val(QuEnc_VideoBitrate.Text) > 2600 Then QuEnc_VideoBitrate.Text = "2600"

            Exit Sub
        End If
        ' The DVD presets only force MPEG-2 and leave the bitrates alone.
        If o = "DVD 16/9" Or o = "DVD 4/3" Then
            QuEnc_VideoCodec.Text = "MPEG-2"
        End If


    End Sub

    ''' <summary>
    ''' Shows the maximum bitrate box and its label only when VBR is checked.
    ''' </summary>
    Private Sub QuEnc_VBR_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuEnc_VBR.CheckedChanged
        If sender.checked = True Then
            QuEnc_BitrateMax.Visible = True
            Label50.Visible = True

        Else
            QuEnc_BitrateMax.Visible = False
            Label50.Visible = False

        End If
    End Sub

    Private Sub QuEnc_VideoCodec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuEnc_VideoCodec.SelectedIndexChanged
        Dim o As Object = sender.text
        ' Works with QuEnc_Dimension_SelectedIndexChanged to keep codec and dimension consistent:
        ' MPEG-1 implies VCD with MP2 audio, and MPEG-2 moves a VCD choice up to SVCD.
        If o = "MPEG-1" Then
            QuEnc_Dimension.Text = "VCD"
            QuEnc_AudioCodec.Text = "MP2"
            Exit Sub
        End If
        If o = "MPEG-2" Then
            If QuEnc_Dimension.Text = "VCD" Then
                QuEnc_Dimension.Text = "SVCD"
            End If
            Exit Sub
        End If

    End Sub

    Private Sub QuEnc_BitrateMax_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuEnc_BitrateMax.LostFocus
        If Not IsNumeric(sender.Text) Then sender.Text = QuEnc_VideoBitrate.Text

        ' A non-zero maximum below the average bitrate is raised to the average. With an average
        ' of 2000, a maximum of 1500 becomes 2000, while 0 is left unchanged.
        If Val(sender.Text) < Val(QuEnc_VideoBitrate.Text) And Val(sender.text) <> 0 Then sender.text = QuEnc_VideoBitrate.Text
        If Val(sender.Text) > 9000 Then sender.Text = 9000
    End Sub


    'CODEC VIDEO VFW
    Private Sub VFW_CodecVideo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VFW_CodecVideo.SelectedIndexChanged

        ' Scans iICINFO from 0 to countcodec inclusive and stops at the first entry whose
        ' description matches the selected codec name.
        For i As Integer = 0 To countcodec

            If iICINFO(i).szDescription = VFW_CodecVideo.SelectedItem Then

                ' Only the XVID FourCC gets the two-pass and bitrate controls, and every other
                ' codec hides them.
                Select Case FourCCToString(iICINFO(i).fccHandler)
                    Case "XVID"
                        VFW_2pass.Visible = True
                        VFW_VBitrate.Visible = True
                        VFW_VBitrate_Lbl.Visible = True
                    Case Else
                        VFW_2pass.Visible = False
                        VFW_VBitrate.Visible = False
                        VFW_VBitrate_Lbl.Visible = False
                End Select
                Exit For
            End If
        Next

    End Sub

    Private Sub VFW_CodecSetup_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VFW_CodecSetup.MouseUp

        ' A right click opens the codec's about dialog, and any other button opens its
        ' configuration form, both for the entries matching the selected description.
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right

                For i As Integer = 0 To countcodec

                    If iICINFO(i).szDescription = VFW_CodecVideo.SelectedItem Then
                        ShowAboutDialog(FourCCToString(iICINFO(i).fccHandler), Me.Handle)
                    End If
                Next
            Case Else
                For i As Integer = 0 To countcodec

                    If iICINFO(i).szDescription = VFW_CodecVideo.SelectedItem Then
                        ShowEncoderForm(FourCCToString(iICINFO(i).fccHandler), Me.Handle)
                    End If
                Next
        End Select

    End Sub

    Private Sub VFW_Dimension_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VFW_Dimension.SelectedIndexChanged

        ' Any non-zero index counts as True and locks the manual width and height boxes, and only
        ' index 0 unlocks them for custom sizes.
        If sender.selectedindex Then
            VFW_Dimension_W.Enabled = False
            VFW_Dimension_H.Enabled = False
            vfw_Dimension_W_lbl.Enabled = False
            vfw_Dimension_h_lbl.Enabled = False
        Else
            VFW_Dimension_W.Enabled = True
            VFW_Dimension_H.Enabled = True
            vfw_Dimension_W_lbl.Enabled = True
            vfw_Dimension_h_lbl.Enabled = True
        End If

    End Sub

    'CONVERSION VFW
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click

        'Fonction conversion a la volee.
        Dim strAVSPath As String = ""
        ' Holds the output .avi path, computed once per row and reused for the folder creation,
        ' the encode and the timestamp copy.
        Dim str As String = ""
        Me.Cursor = Cursors.WaitCursor

        FormActivate(False)

        Me.ProgressBar1.Visible = True
        Me.ProgressBar1.Minimum = 0
        Me.ProgressBar1.Maximum = Me.ListView1.CheckedItems.Count
        Me.ProgressBar1.Value = 0
        Me.ProgressBar1.Width = 474

        Try
            For Each eachitem As ListViewItem In Me.ListView1.Items

                If Not eachitem.Checked Then Continue For

                Me.LabelProgress.Visible = True
                Me.LabelProgress.Text = "Conversion de " & getinfofile(eachitem.SubItems(1).Text, "FileName", StreamKind.General) & " (" & CStr(Me.ProgressBar1.Value + 1) & "/" & CStr(Me.ListView1.CheckedItems.Count) & ")"
                Application.DoEvents()
                ' The output path gets the avi extension.
                str = make_filename(eachitem.SubItems(1).Text, "", PathDest.Text, mask_file.Text, "avi")

                Try
                    Dim fi As New IO.FileInfo(str)
                    Dim di As New IO.DirectoryInfo(fi.DirectoryName)
                    If Not di.Exists Then
                        di.Create()
                    End If
                Finally
                End Try

                Dim h, w As Integer

                ' Fixed presets ignore the source except for DVD, where 25 fps gives 720x576 and
                ' other rates give 720x480.
                Select Case VFW_Dimension.Text
                    Case "VGA"
                        w = 640
                        h = 480
                    Case "DVD 4/3", "DVD 16/9"
                        w = 720
                        h = IIf(Val(getinfofile(eachitem.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25, 576, 480)
                    Case "HD READY"
                        w = 1280
                        h = 720
                    Case "FULL HD"
                        w = 1920
                        h = 1080

                    Case Else
                        ' Custom sizes come from the text boxes, and non-numeric text raises a
                        ' conversion error that the outer Catch reports, ending the batch.
                        w = VFW_Dimension_W.Text
                        h = VFW_Dimension_H.Text
                End Select


                ' The colour space comes from My.Settings.AVS_ColorSpace, and YV12 is used when
                ' that setting is empty.
                strAVSPath = make_avs(eachitem.SubItems(1).Text, VFW_Dimension.Text, w, h, False, IIf(My.Settings.AVS_ColorSpace <> "", My.Settings.AVS_ColorSpace, "YV12"), False, eachitem, "")
                ' VFWtoAVI receives the script, the source path and the output path.
                VFWtoAVI(strAVSPath, eachitem.SubItems(1).Text, str)
                If My.Settings.Migrate_Date Then
                    Try
                        Dim fico As New IO.FileInfo(eachitem.SubItems(1).Text)
                        Dim ficd As New IO.FileInfo(str)
                        If ficd.Exists Then
                            ficd.CreationTime = fico.CreationTime
                            ficd.LastAccessTime = fico.LastAccessTime
                            ficd.LastWriteTime = fico.LastWriteTime
                        End If
                    Finally
                    End Try
                End If

                '-----------------------------------------------------------------

                Me.ProgressBar1.Value += 1
                ' Hidden after each row and shown again with new text at the start of the next
                ' one.
                Me.LabelProgress.Visible = False
                Application.DoEvents()
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            Me.ProgressBar1.Visible = False
            Me.ProgressBar1.Width = 904
            FormActivate(True)
        End Try
    End Sub

    Private Sub VFW_Dimension_H_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles VFW_Dimension_H.LostFocus
        ' Rounds the height down to a multiple of My.Settings.Multiple_MOD. With a multiple of 16,
        ' 487 becomes 480.
        sender.text = Val(sender.text) - (Val(sender.text) Mod My.Settings.Multiple_MOD)
    End Sub

    Private Sub Button19_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button19.Click
        Dim str As String = ""
        ' The modifier keys are read once at click time, so one extension rule applies to the
        ' whole batch.
        Dim ctrl_is_pressed As Boolean = My.Computer.Keyboard.CtrlKeyDown
        Dim shift_is_pressed As Boolean = My.Computer.Keyboard.ShiftKeyDown
        Me.Cursor = Cursors.WaitCursor
        FormActivate(False)
        Me.ProgressBar1.Visible = True
        Me.ProgressBar1.Minimum = 0
        Me.ProgressBar1.Maximum = Me.ListView1.CheckedItems.Count
        Me.ProgressBar1.Value = 0
        Me.ProgressBar1.Width = 474

        Try
            Try
                Dim FileOutput As String = ""
                For Each eachitem As ListViewItem In Me.ListView1.Items
                    If Not eachitem.Checked Then Continue For

                    Me.LabelProgress.Visible = True
                    Me.LabelProgress.Text = "Copie de " & getinfofile(eachitem.SubItems(1).Text, "FileName", StreamKind.General) & " (" & CStr(Me.ProgressBar1.Value + 1) & "/" & CStr(Me.ListView1.CheckedItems.Count) & ")"
                    Application.DoEvents()


                    Try
                        ' Ctrl+Shift forces an MPG extension, Ctrl alone uses the Extension box,
                        ' and without Ctrl the source's own extension is kept.
                        If ctrl_is_pressed Then


                            If shift_is_pressed Then
                                FileOutput = make_filename(eachitem.SubItems(1).Text, "", PathDest.Text, mask_file.Text, "MPG")

                            Else
                                FileOutput = make_filename(eachitem.SubItems(1).Text, "", PathDest.Text, mask_file.Text, Extension.Text)
                            End If

                        Else
                            FileOutput = make_filename(eachitem.SubItems(1).Text, "", PathDest.Text, mask_file.Text, getinfofile(eachitem.SubItems(1).Text, "FileExtension", StreamKind.General))
                        End If

                        Dim fi As New IO.FileInfo(FileOutput)
                        Dim di As New IO.DirectoryInfo(fi.DirectoryName)
                        If Not di.Exists Then
                            di.Create()
                        End If
                    Finally
                    End Try

                    Try
                        ' File.Copy without overwrite fails when the target exists, so any old
                        ' output is removed first, and deleting a missing file does not throw.
                        IO.File.Delete(FileOutput)
                        IO.File.Copy(eachitem.SubItems(1).Text, FileOutput)
                        ' The aspect-ratio patch runs only when a patch option beyond index 0 is
                        ' chosen and the source video format reads "mpeg video".
                        If copy_patchAR.SelectedIndex > 0 And getinfofile(eachitem.SubItems(1).Text, "Format", StreamKind.Visual).ToLower = "mpeg video" Then
                            patchAR(FileOutput)
                        End If
                    Catch ex As Exception
                        ' Errors for one file are reported and the loop moves on to the next
                        ' checked row.
                        MsgBox(ex.Message)
                    Finally
                        ' Runs in Finally so the timestamps and progress are updated even when the
                        ' copy failed, and errors while setting the dates are ignored.
                        If My.Settings.Migrate_Date Then
                            Try
                                Dim fico As New IO.FileInfo(eachitem.SubItems(1).Text)
                                Dim ficd As New IO.FileInfo(FileOutput)
                                If ficd.Exists Then
                                    ficd.CreationTime = fico.CreationTime
                                    ficd.LastAccessTime = fico.LastAccessTime
                                    ficd.LastWriteTime = fico.LastWriteTime
                                End If
                            Catch ex As Exception

                            Finally
                            End Try
                        End If

                        Me.ProgressBar1.Value += 1
                        Me.LabelProgress.Visible = False
                        Application.DoEvents()
                    End Try


                Next
            Catch ex As Exception
                ' Reports errors raised outside the per-file handler, such as while building the
                ' output path, and this ends the batch.
                MsgBox(ex.Message)
            Finally
            End Try

        Finally
            Me.Cursor = Cursors.Default
            Me.ProgressBar1.Visible = False
            Me.ProgressBar1.Width = 904
            FormActivate(True)
        End Try

    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        If ListView1.SelectedItems.Count > 0 Then
            ' The first selected row's Tag must hold a fichier, or CType throws. It is placed in
            ' fichier_temp so Form4 can work on it.
            fichier_temp = CType(ListView1.SelectedItems.Item(0).Tag(), fichier)

            Form4.ShowDialog(Me)
            ' Whatever fichier_temp holds once the modal dialog closes is written back to the
            ' row's Tag.
            ListView1.SelectedItems.Item(0).Tag = fichier_temp
        End If
    End Sub

    Private Sub VisualiserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VisualiserToolStripMenuItem.Click

        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim strPath As String = ListView1.SelectedItems.Item(0).SubItems(1).Text
        Dim fi As New IO.FileInfo(strPath)

        ' Media info is read and the preview is drawn only for a path that still exists on disk.
        If fi.Exists Then
            info_file_media(strPath, ListView1.SelectedItems.Item(0))
            viewfile(strPath, PictureBox1, ListView1.SelectedItems.Item(0))

        End If
    End Sub

End Class

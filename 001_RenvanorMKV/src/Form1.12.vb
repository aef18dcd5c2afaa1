#Region " Imports "
Imports System.IO
Imports System.IO.Pipes
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Pushes every setting of the current export object into the form: it rebuilds the preview,
    ''' then fills the lists, codec, track and encoder controls, and finally the trackbar. Any
    ''' exception not caught inside reaches the outer Catch. That skips every control update after
    ''' the failing one, so those controls keep their previous values, and the message is shown in a
    ''' box.
    ''' </summary>
    Public Sub import_export()
        Try
            AutoCrop_CB.Checked = export.crop
            ' Timer1 runs only while viewinfo(export) fills the information display.
            Timer1.Start()
            viewinfo(export)
            Timer1.Stop()
            ' The previous AVI viewer is released before either viewer is rebuilt for the new
            ' preview.
            Call release_AVIView()


            ' The preview script is computed and stored on export before a viewer opens, because
            ' the AviSynth path opens export.avs_preview.
            export.avs_preview = export.Get_AVS_Preview
            If useVFW Then
                ' Any existing DirectShow graph is stopped, hidden, released and set to Nothing.
                ' The check of p_GraphBuilder near the end of this method therefore only sees a
                ' graph if the DirectShow fallback below built one.
                If DShow.p_GraphBuilder IsNot Nothing Then
                    If DShow.p_MediaCtrl IsNot Nothing Then
                        DShow.p_MediaCtrl.Stop()
                        DShow.p_VideoWindow.put_Visible(DirectShowLib.OABool.[False])
                    End If
                    DShow.Release_Viewer()
                    DShow.p_GraphBuilder = Nothing
                End If

                Try
                    repaint_picturebox(PictureBox1)
                    ' This Throw always runs, so control always reaches the Catch after the
                    ' picture box is repainted. The AviSynth viewer is opened from there.
                    Throw New ApplicationException("Use AvisynthWrap")
                Catch ex As Exception
                    wtrace(ex)
                    Try
                        AVIview = open_avisynth(export.avs_preview)
                        ' The viewer is rewound to frame 0 and the trackbar follows it. If the
                        ' trackbar rejects that value, the failure is only traced.
                        AVIview.Position = 0
                        Try
                            TrackBar1.Value = AVIview.position
                        Catch x As Exception
                            wtrace(x)
                        End Try
                        Call init_trackbar(Nothing)
                        AVIview.Draw()
                        gettimeposition_str()
                    Catch ex2 As Exception
                        ' If the AviSynth viewer cannot be opened, the source file is shown
                        ' through DirectShow instead. useVFW is cleared at the end, so later calls
                        ' go straight to the DirectShow branch.
                        wtrace(String.Format("Form1.Import_Export() Exception :: {0}", ex2.Message))
                        DShow.viewfile(export.sourcefile, Me.PictureBox1, Me.TrackBar1)
                        Call init_trackbar(Nothing)
                        Dim hr As Integer = 0
                        ' The trackbar value is a frame number here and is converted to seconds
                        ' for the seek. For example, at 25 fps, 250 becomes 10 s, and the trackbar
                        ' is then rescaled to milliseconds (10000).
                        hr = DShow.p_MediaPosition.put_CurrentPosition((TrackBar1.Value * 1) / export.v_FrameRate)
                        Try
                            ' A value outside the trackbar range is ignored by the empty Catch.
                            TrackBar1.Value = ((TrackBar1.Value * 1) / export.v_FrameRate) * 1000
                        Catch x As Exception
                        End Try
                        useVFW = False

                    End Try
                End Try

            Else

                DShow.viewfile(export.sourcefile, Me.PictureBox1, Me.TrackBar1)
                Call init_trackbar(Nothing)


            End If
            ' Only index 2 of Dimension shows the manual width and height fields.
            Select Case Dimension.SelectedIndex
                Case 2
                    Width_Tx.Visible = True
                    Width_Lbl.Visible = True
                    Height_Tx.Visible = True
                    Height_Lbl.Visible = True

                Case Else
                    Width_Tx.Visible = False
                    Width_Lbl.Visible = False
                    Height_Tx.Visible = False
                    Height_Lbl.Visible = False

            End Select
            Width_Tx.Text = export.w_dest
            Height_Tx.Text = export.h_dest
            ' Clearing is repeated until the list reports no items.
            Do
                ListView1.Items.Clear()
            Loop Until ListView1.Items.Count = 0


            ' Each sync point becomes a list item with the SyncPoint in its Tag. The FrameIn,
            ' FrameOut and FrameDelay boxes end up showing the last sync point's values, and they
            ' are left unchanged when resync is empty.
            For Each sync As SyncPoint In export.resync
                Dim exp = ListView1.Items.Add(sync.debut)
                exp.Tag = sync
                refresh_item(exp)

                FrameIn.Text = sync.DebutToFrame
                FrameOut.Text = sync.FinToFrame
                FrameDelay.Text = sync.delay
            Next

            ListView2.Items.Clear()
            For Each ch In export.chapitres
                Dim ch_new = ListView2.Items.Add(ch.libelle)
                ch_new.Tag = ch
                refresh_item_chapitre(ch_new)
            Next
            ' Calling the column-click handler for column 1 sorts the chapter list the same way a
            ' user click would.
            ListView2_ColumnClick(Me.ListView2, New ColumnClickEventArgs(1))

            DebitMode.SelectedIndex = export.debitmode_Video
            DebitBitrate.Text = export.debit_video
            TauxBitrate.Value = export.taux_video
            Profile.Text = export.profile_video
            Tune.Text = export.tune_video
            Preset_Tb.Value = export.preset_video
            ' import_opts runs after the basic video fields are set. A non-empty profile or tune,
            ' or a preset above -1, in export.opts overrides the values just assigned.
            import_opts()


            Select Case export.type_fichier
                Case outmode.mp4
                    Me.RadioButton2.Checked = True
                Case Else
                    Me.RadioButton1.Checked = True
            End Select
            CheckBox5.Checked = export.ispremux
            Premux_cb.SelectedIndex = export.premux_mode

            ' The ffmpeg premux choice is matched by item text. When the text is not in the list
            ' (-1), the first item is used.
            premux_ffmpeg_CB.SelectedIndex = premux_ffmpeg_CB.Items.IndexOf(export.premux_ffmpeg_CB)
            If premux_ffmpeg_CB.SelectedIndex = -1 Then premux_ffmpeg_CB.SelectedIndex = 0

            premux_ffmpeg_acodec.SelectedIndex = premux_ffmpeg_acodec.Items.IndexOf(export.premux_ffmpeg_acodec)
            premux_ffmpeg_audiodelay.Value = export.premux_ffmpeg_audiodelay
            CodecAudio.SelectedIndex = export.Codec_Audio
            DebitAudio.SelectedIndex = export.Debit_Audio
            Frequence.SelectedIndex = export.Frequence_Audio
            ChanelAudio.SelectedIndex = export.Chanel_Audio

            ' The audio bitrate modes are kept in the label Tags rather than in a control
            ' selection.
            Label6.Tag = export.debitmode_Audio
            Taux_Bitrate_Audio.Value = export.debit_audio_constant
            CodecAudio2.SelectedIndex = export.Codec_Audio2
            DebitAudio2.SelectedIndex = export.Debit_Audio2
            Frequence2.SelectedIndex = export.Frequence_Audio2
            ChanelAudio2.SelectedIndex = export.Chanel_Audio2

            Label26.Tag = export.debitmode_Audio2
            Taux_Bitrate_Audio2.Value = export.debit_audio_constant2

            PisteVideo.Items.Clear()

            For Each i In export.videotrack
                PisteVideo.Items.Add(String.Concat(i.StreamKindPos.ToString, " :: ", i.info))
            Next
            ' IDtoStreamID turns the stored video stream ID into a position in PisteVideo.
            PisteVideo.SelectedIndex = export.IDtoStreamID(export.vstream)

            pisteaudio.Items.Clear()
            For Each i In export.audiotrack
                pisteaudio.Items.Add(String.Concat(i.StreamKindPos.ToString, " :: ", i.info))
            Next
            pisteaudio.Items.Clear()
            ' Index 0 of both audio lists is the "-" entry, so real tracks start at index 1.
            pisteaudio.Items.Add("-")
            PisteAudio2.Items.Clear()
            PisteAudio2.Items.Add("-")
            Dim idx = 0
            For Each i In export.audiotrack
                ' The label joins StreamKindPos, the language in parentheses, the commercial
                ' format and the channel count, and each part is dropped when empty. For example:
                ' "2 :: (fre) AAC 2 ch. ".
                idx = pisteaudio.Items.Add(String.Concat(String.Concat(String.Concat(i.StreamKindPos.ToString, " :: "), IIf(i.Language <> "", String.Format("({0}) ", i.Language), "")), IIf(i.Format_Commercial <> "", String.Format("{0} ", i.Format_Commercial), ""), IIf(i.channels <> "", String.Format("{0} ch. ", i.channels), "")))
                i.StreamListIndex = idx
                idx = PisteAudio2.Items.Add(String.Concat(String.Concat(String.Concat(i.StreamKindPos.ToString, " :: "), IIf(i.Language <> "", String.Format("({0}) ", i.Language), "")), IIf(i.Format_Commercial <> "", String.Format("{0} ", i.Format_Commercial), ""), IIf(i.channels <> "", String.Format("{0} ch. ", i.channels), "")))

                ' Both lists receive the same entries in the same order, so the index taken from
                ' PisteAudio2 matches pisteaudio too.
                i.StreamListIndex = idx
            Next


            Language_1.SelectedIndex = export.langage_Audio
            Language_2.SelectedIndex = export.langage_Audio2

            ' More than one item means at least one real track besides "-". Audio2 is shown only
            ' when there are two or more tracks.
            If pisteaudio.Items.Count > 1 Then
                Try
                    ' When IDtoListIndex returns -1 the stored stream is not listed, and index 0
                    ' ("-") is selected. Errors are only traced.
                    pisteaudio.SelectedIndex = IIf(export.IDtoListIndex(export.astream) > -1, export.IDtoListIndex(export.astream) + 0, 0)
                    PisteAudio2.SelectedIndex = IIf(export.IDtoListIndex(export.astream2) > -1, export.IDtoListIndex(export.astream2) + 0, 0)
                Catch ex As Exception
                    wtrace(ex.Message)
                End Try

                Audio1.Enabled = True
                If pisteaudio.Items.Count > 2 Then
                    Audio2.Visible = True
                Else
                    Audio2.Visible = False
                End If
            Else
                Audio1.Enabled = False

            End If

            PisteSubtitle_CLB.Items.Clear()
            ' The nonzero Count acts as True. The checklist is shown only when subtitles exist,
            ' while its Tag always receives the export's list.
            If export.subtitletrack.Count Then
                For Each i In export.subtitletrack
                    Dim sub_idx = PisteSubtitle_CLB.Items.Add(i.info)
                    PisteSubtitle_CLB.SetItemCheckState(sub_idx, i.state)
                Next
                PisteSubtitle_CLB.Visible = True
            End If
            PisteSubtitle_CLB.Tag = export.subtitletrack

            ' The minimum is 160, or the source width if that is smaller, so Minimum never exceeds
            ' Maximum. The value is capped at the source width: with a source of 1920 and w_dest
            ' of 2000, it becomes 1920.
            Width_TB.Minimum = Math.Min(160, export.v_Width)
            Width_TB.Maximum = export.v_Width
            Width_TB.Value = Math.Min(export.w_dest, Width_TB.Maximum)

            Destination_TB.Text = export.destination
            ' The cloned thumbnail is disposed immediately, so nothing here keeps a reference to
            ' it.
            Dim b As Bitmap = CType(export.get_thumbnail(-1).Clone, Bitmap)
            b.Dispose()
            b = Nothing

            ' The trackbar is configured only when no DirectShow graph exists. With the AviSynth
            ' viewer it spans frames, with a tick every ten seconds of frames (250 at 25 fps).
            ' Otherwise it spans seconds up to one frame before the end with ten ticks: 600 s at
            ' 25 fps gives 599.96, which is rounded to 600 when assigned.
            If DShow.p_GraphBuilder Is Nothing Then


                With Me.TrackBar1
                    If useVFW And AVIview IsNot Nothing Then
                        .Maximum = AVIview.FrameCount - 1

                        .Minimum = 0
                        .Value = 0
                        .TickFrequency = export.v_FrameRate * 10
                        Me.Update()
                    Else
                        If export IsNot Nothing Then
                            .Maximum = export.duration_s - (1 / export.v_FrameRate)
                            .Value = 0
                            .TickFrequency = (export.duration_s - (1 / export.v_FrameRate)) / 10
                            .Update()
                        End If
                    End If
                End With

                ' The crop rectangle is drawn on the picture box only when the AviSynth viewer is
                ' not in use. The And operator evaluates both conditions.
                If export IsNot Nothing And useVFW = False Then
                    Call viewcrop(export.croprectangle, Me.PictureBox1, True, False)
                End If
            End If

            Me.ComboBox1.SelectedIndex = export.avsmode

            ' The stored audio mode is first tried as a list index. If that fails, audio_CB_Tag is
            ' searched and the last matching position wins. The tag of whatever is selected is
            ' then written back, so the selection stays unchanged when no tag matches.
            Try
                Audio_CB.SelectedIndex = export.c_audio_mode
            Catch ex As Exception
                For i As Integer = 0 To audio_CB_Tag.Count - 1
                    If audio_CB_Tag(i) = export.c_audio_mode Then Audio_CB.SelectedIndex = i
                Next
                export.c_audio_mode = audio_CB_Tag(Audio_CB.SelectedIndex)
            End Try

            Try
                ' This follows the same scheme as the audio mode, but the search stops at the
                ' first matching tag and traces the old and new values.
                Video_CB.SelectedIndex = export.c_video_mode
            Catch ex As Exception
                For i As Integer = 0 To video_CB_Tag.Count - 1
                    If video_CB_Tag(i) = export.c_video_mode Then
                        Video_CB.SelectedIndex = i
                        wtrace(String.Format("{0} - > {1}", export.c_video_mode.ToString, video_CB_Tag(i).ToString))
                        Exit For
                    End If
                Next
                export.c_video_mode = video_CB_Tag(Video_CB.SelectedIndex)
            End Try

        Catch ex As Exception
            MsgBox(ex.Message)


        End Try
    End Sub
    ''' <summary>
    ''' Copies the encoder options in export.opts into the expert controls. Fractional options are
    ''' scaled to integer control values: an aq_strength of 1.0 becomes 10, and a psy_rd_trellis of
    ''' 0.15 becomes 15. merange is clamped to the control's range.
    ''' </summary>
    Sub import_opts()
        With export.opts
            If .profile <> "" Then Profile.Text = .profile
            If .tune <> "" Then Tune.Text = .tune
            If .preset > -1 Then Preset_Tb.Value = .preset
            CheckBox6.Checked = .isExpert
            cb_h264_level.SelectedIndex = .level
            cb_ref.SelectedIndex = .ref
            cb_bframes.SelectedIndex = .bframes
            cb_Cabac.Checked = .cabac
            cb_8x8dct.Checked = ._8x8dct
            cb_weightp.SelectedIndex = .weightp
            cb_b_pyramid.SelectedIndex = .b_pyramid

            cb_open_gop.SelectedIndex = .open_gop

            cb_no_mixed_refs.Checked = .no_mixed_refs
            cb_no_fast_pskip.Checked = .no_fast_pskip
            cb_no_weightb.Checked = .no_weightb

            cb_no_mbtree.Checked = .no_mbtree

            cb_b_adapt.SelectedIndex = .b_adapt
            cb_direct.SelectedIndex = .direct
            cb_me.SelectedIndex = ._me
            cb_subme.SelectedIndex = .subme
            cb_merange.Value = Math.Min(Math.Max(cb_merange.Minimum, .merange), cb_merange.Maximum)
            cb_analyse.SelectedIndex = .analyse
            cb_trellis.SelectedIndex = .trellis

            cb_aq_strength.Value = .aq_strength * 10

            cb_psy_rd.Value = .psy_rd * 10

            cb_psy_rd_trellis.Value = .psy_rd_trellis * 100

            cb_no_dct_decimate.Checked = .no_dct_decimate

            cb_deblock_1.SelectedIndex = .deblock_1
            cb_deblock_2.SelectedIndex = .deblock_2

            cb_rc_lookahead.Value = .rc_lookahead
            cb_extra_options.Text = .extra_options
            cb_pix_fmts.SelectedIndex = .pix_fmts
            cb_fps.SelectedIndex = .fps
            cb_options.Text = .options

        End With

    End Sub

    ''' <summary>
    ''' Saves the current export as a .cmkv file with BinaryFormatter. maj_export is called only
    ''' after the user confirms the dialog and before serializing. The form is disabled during the
    ''' operation and re-enabled in Finally whatever the outcome, and errors are traced and shown.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click

        If export IsNot Nothing Then

            Dim SaveDialog As New SaveFileDialog

            Try
                Me.Cursor = Cursors.WaitCursor
                FormActivate(False)
                SaveDialog.Filter = "Source|*.cmkv|Tous|*.*"
                SaveDialog.FilterIndex = 0
                SaveDialog.RestoreDirectory = True
                ' The suggested name is the destination file name without its extension.
                SaveDialog.FileName = Path.GetFileNameWithoutExtension(export.destination)
                If SaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    maj_export()

                    Dim format As New BinaryFormatter
                    Using fs As Stream = File.Create(SaveDialog.FileName)

                        format.Serialize(fs, export)
                        fs.Close()
                    End Using

                End If
            Catch ex As Exception
                wtrace(ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            Finally
                Me.Cursor = Cursors.Default
                FormActivate(True)
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Gathers the fileexport in each batch item's Tag and serializes the whole list into one
    ''' .clmkv file. Nothing happens when the batch is empty. The default name reads
    ''' export.source_base, so export must be set, and errors are only traced.
    ''' </summary>
    Public Sub save_alljobs()

        Dim alljobs As New List(Of fileexport)
        For Each item As ListViewItem In Batch_LV.Items
            alljobs.Add(CType(item.Tag, fileexport))
        Next
        If alljobs.Count > 0 Then
            Dim SaveDialog As New SaveFileDialog

            Try
                Me.Cursor = Cursors.WaitCursor
                FormActivate(False)
                SaveDialog.Filter = "Source|*.clmkv|Tous|*.*"
                SaveDialog.FilterIndex = 0
                SaveDialog.RestoreDirectory = True
                SaveDialog.FileName = export.source_base
                If SaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then


                    Dim format As New BinaryFormatter
                    Using fs As Stream = File.Create(SaveDialog.FileName)

                        format.Serialize(fs, alljobs)
                        fs.Close()
                    End Using

                End If
            Catch ex As Exception
                wtrace(ex.Message)
            Finally
                Me.Cursor = Cursors.Default
                FormActivate(True)
            End Try
        End If
        alljobs.Clear()
        alljobs = Nothing
    End Sub
    ''' <summary>
    ''' Loads a batch list saved by save_alljobs, asking for a file when source does not exist. The
    ''' binary deserializer uses the TypesDuProjet binder. ok starts from Button2's state and
    ''' becomes True only after every job has loaded.
    ''' </summary>
    Public Sub load_alljobs(Optional ByVal source As String = "")
        Dim ok As Boolean = Button2.Enabled
        Dim OpenDialog As New OpenFileDialog
        Dim alljobs As New List(Of fileexport)
        Try
            Me.Cursor = Cursors.WaitCursor
            FormActivate(False)
            If Not File.Exists(source) Then

                OpenDialog.Filter = "Source|*.clmkv|Tous|*.*"
                OpenDialog.FilterIndex = 0
                OpenDialog.RestoreDirectory = True
                OpenDialog.Multiselect = False
                If OpenDialog.ShowDialog() = DialogResult.OK Then
                    source = OpenDialog.FileName
                Else
                    source = ""
                End If

            End If

            If File.Exists(source) Then
                Using fs As Stream = File.OpenRead(source)
                    Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    formatter.Binder = New TypesDuProjet
                    alljobs = CType(formatter.Deserialize(fs), List(Of fileexport))
                    fs.Close()
                End Using
                For Each item As fileexport In alljobs
                    ' A job whose media file is missing shows a message and throws, which stops
                    ' the loop. Jobs added before it stay in the batch list.
                    If Not File.Exists(item.sourcefile) Then
                        MsgBox("Fichier media introuvable" & vbCrLf & "La liste de projet ne peut être chargé", MsgBoxStyle.Critical)
                        Throw New Exception(String.Format("fichier media '{0}' non trouvé", item.sourcefile))
                    Else
                        Dim new_item As ListViewItem = Batch_LV.Items.Add(item.source_base)
                        ' The list item holds its own clone, separate from the clone placed in
                        ' export below.
                        new_item.Tag = item.Clone()
                        new_item.SubItems.Add("en attente")
                        new_item.SubItems.Add(Path.GetFileNameWithoutExtension(item.destination))
                        ' The summary reads like "MPEG-4 / AVC (1920x1080) / AAC", built from the
                        ' container format, the video format and size, and the audio format.
                        new_item.SubItems.Add(String.Format("{0} / {1} ({2}x{3}) / {4}", item.p_Format, item.v_Format, item.v_Width, item.v_Height, item.a_Format))
                        new_item.ImageKey = item.ToString
                        export = Nothing
                        ' Each job in turn becomes the current export and is pushed into the form,
                        ' so the form ends up showing the last job loaded.
                        export = item.Clone()
                        import_export()

                        If export.source_premux <> "" Then
                            wtrace(export.premux(False))
                        End If
                    End If
                Next
                ok = True

            End If

        Catch ex As Exception
            wtrace(ex.Message)
        Finally

            Me.Cursor = Cursors.Default
            ' When ok is set the whole form is re-enabled. Otherwise only tabs 6 and 8, with their
            ' controls, and Buttons 1 and 6 are enabled, and tab 6 is selected.
            If ok Then
                FormActivate(ok)
            Else
                Me.TabControl1.SelectedTab = TabPage6
                Me.TabPage6.Enabled = True
                For Each ctrl In TabPage6.Controls
                    ctrl.enabled = True
                Next
                TabPage8.Enabled = True
                For Each ctrl In TabPage8.Controls
                    ctrl.enabled = True
                Next
                Me.Button1.Enabled = True
                Me.Button6.Enabled = True
            End If
        End Try
        alljobs.Clear()
        alljobs = Nothing

    End Sub

End Class

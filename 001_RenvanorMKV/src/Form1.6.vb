' Handles keyboard seeking in the preview and the form's initial setup. KeyPress collects digits,
' signs and colons in PosStr and, on Enter, reads the buffer as a frame count or an h:m:s time,
' absolute or relative to the current position. It then seeks either the DirectShow graph, which
' works in seconds, or the VFW AVI view, which works in frames. Load fills the language lists and
' restores most controls from My.Settings. It builds the list view columns and presets, and fills
' the decoder combos with matching tag lists. When a debugger is attached, developer-only tabs and
' columns are kept.
Imports System.io
Imports System.Runtime.InteropServices
Imports Renvanor.MKV.routine
Imports Renvanor.MKV.DShow
Imports System.text.RegularExpressions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Form1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' Seeking needs export's frame rate, so keys do nothing until a source is loaded.
        If export Is Nothing Then Exit Sub
        ' Keys typed into buttons, text boxes, check boxes, list views or combo boxes belong to
        ' those controls and must not feed the seek buffer.
        If TypeOf (ActiveControl) Is Button Or _
            TypeOf (ActiveControl) Is TextBox Or _
            TypeOf (ActiveControl) Is CheckBox Or _
            TypeOf (ActiveControl) Is ListView Or _
            TypeOf (ActiveControl) Is ComboBox Then Exit Sub
        ' Digits, signs and colons build up in PosStr one key at a time, and gettimeposition_str
        ' is called after each added character.
        If IsNumeric(e.KeyChar) Or CStr(e.KeyChar) = "+" Or CStr(e.KeyChar) = "-" Or CStr(e.KeyChar) = ":" Then
            PosStr = PosStr & e.KeyChar
            gettimeposition_str()
        ElseIf Asc(e.KeyChar) = 13 Then

            ' Allows one or two digits per field, e.g. "1:02:30"; TimeValue then yields hour 1,
            ' minute 2, second 30.
            Dim rgexsmpte As New Regex("^[\d]{1,2}[:][\d]{1,2}[:][\d]{1,2}$")

            ' The buffer must be numeric (IsNumeric accepts a leading sign, so "+12" passes) or a
            ' time once its signs are stripped; input like "1:2" matches neither, so no seek
            ' happens and the buffer is cleared below.
            If (IsNumeric(PosStr) Or rgexsmpte.IsMatch(PosStr.Replace("+", "").Replace("-", ""))) And e.KeyChar = Chr(13) And Not export Is Nothing Then
                Try
                    ' DirectShow branch: every position here is in seconds.
                    If Not p_GraphBuilder Is Nothing Then
                        Dim hr As Integer
                        Dim pos As Double = 0
                        ' The current position is read first so that relative entries can add to
                        ' it or subtract from it.
                        hr = p_MediaPosition.get_CurrentPosition(pos)
                        If PosStr.StartsWith("+") Or PosStr.StartsWith("-") Then
                            If rgexsmpte.IsMatch(PosStr.Replace("+", "").Replace("-", "")) Then
                                If PosStr.StartsWith("+") Then
                                    ' "+0:01:30" adds 30 + 1*60 + 0*3600 = 90 seconds to the
                                    ' current position.
                                    pos = pos + (TimeValue(PosStr.Replace("+", "").Replace("-", "")).Second + (Val(TimeValue(PosStr.Replace("+", "").Replace("-", "")).Minute) * 60) + (Val(TimeValue(PosStr.Replace("+", "").Replace("-", "")).Hour) * 3600))
                                Else
                                    pos = pos - (TimeValue(PosStr.Replace("+", "").Replace("-", "")).Second + (Val(TimeValue(PosStr.Replace("+", "").Replace("-", "")).Minute) * 60) + (Val(TimeValue(PosStr.Replace("+", "").Replace("-", "")).Hour) * 3600))
                                End If
                            Else
                                If PosStr.StartsWith("+") Then
                                    ' A signed number counts frames and is converted to seconds:
                                    ' at 25 fps, "+50" moves 50 / 25 = 2 seconds forward.
                                    pos = pos + ((Val(PosStr) * 1 / (CDbl(export.v_FrameRate))))
                                Else
                                    ' The sign is dropped with Substring(1) so that the positive
                                    ' frame count is subtracted; Val("-50") would be negative here
                                    ' and would move forward instead.
                                    pos = pos - ((Val(PosStr.Substring(1)) * 1 / (CDbl(export.v_FrameRate))))
                                End If
                            End If
                            ' The target is clamped to 0 through get_duration(), so a jump past
                            ' either end stops at that end.
                            hr = p_MediaPosition.put_CurrentPosition(Math.Max(0, Math.Min(pos, get_duration())))
                        Else
                            If rgexsmpte.IsMatch(PosStr) Then
                                ' An absolute time becomes seconds, e.g. "0:02:00" gives 120.
                                pos = (TimeValue(PosStr).Second + (Val(TimeValue(PosStr).Minute) * 60) + (Val(TimeValue(PosStr).Hour) * 3600))
                            Else
                                pos = ((Val(PosStr) * 1 / (CDbl(export.v_FrameRate))))
                            End If
                            hr = p_MediaPosition.put_CurrentPosition(Math.Max(0, Math.Min(pos, get_duration())))
                        End If
                        ' The position the graph actually accepted is read back for the track bar,
                        ' whose units are 1/10000 second: 12.5 s becomes 125000.
                        hr = p_MediaPosition.get_CurrentPosition(pos)
                        TrackBar1.Value = pos * 10000

                    ElseIf useVFW Then
                        ' VFW branch: positions are frame indexes, not seconds.
                        Dim pos As Integer
                        pos = AVIview.Position

                        If PosStr.StartsWith("+") Or PosStr.StartsWith("-") Then
                            ' Val keeps the sign, so "-10" moves back 10 frames and "+10" moves
                            ' forward 10.
                            pos = pos + Val(PosStr)
                        ElseIf rgexsmpte.IsMatch(PosStr) Then
                            ' Seconds are divided by the frame duration: "0:00:02" at 25 fps gives
                            ' 2 / 0.04 = 50 frames.
                            pos = (TimeValue(PosStr).Second + (Val(TimeValue(PosStr).Minute) * 60) + (Val(TimeValue(PosStr).Hour) * 3600)) / (1 / (CDbl(export.v_FrameRate)))
                        Else
                            pos = Val(PosStr)
                        End If
                        ' The frame is kept inside 0 through FrameCount - 1 before drawing.
                        AVIview.Position = Math.Min(Math.Max(pos, 0), AVIview.FrameCount - 1)
                        AVIview.Draw()
                        TrackBar1.Value = AVIview.Position
                    End If
                Catch ex As Exception

                End Try
                ' Parse or seek errors are swallowed by the empty Catch; the buffer is still reset
                ' and the display refreshed.
                PosStr = ""
                gettimeposition_str()
            End If

            ' Enter always empties the buffer, including when the entry was rejected.
            PosStr = ""
        Else
            ' Any other key throws away a partial entry.
            gettimeposition_str()
            PosStr = ""
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Both language combos and the menu are filled in the same order from liste_langues, so
        ' one saved index selects the same language in each.
        Language_1.Items.Clear()
        Language_2.Items.Clear()
        Dim tsmi As ToolStripItem
        For Each l In liste_langues
            Language_1.Items.Add(String.Format("{0} ({1})", l.iso639_2, l.Francais))
            Language_2.Items.Add(String.Format("{0} ({1})", l.iso639_2, l.Francais))

            ' Each menu item carries a clone of its language entry in Tag, for use by the shared
            ' click handler.
            tsmi = LanguageToolStripMenuItem.DropDownItems.Add(String.Format("{0} ({1})", l.iso639_2, l.Francais), Nothing, AddressOf Me.LanguageToolStripMenuSItem_clicked)
            tsmi.Tag = l.Clone()

        Next

        cb_fps.Items.Clear()
        cb_fps.Items.AddRange(t_fps)
        cb_pix_fmts.Items.Clear()
        cb_pix_fmts.Items.AddRange(t_pix_fmts)

        ' Saved indexes are applied as they are, so they rely on the items in each combo keeping
        ' the same order.
        DebitMode.SelectedIndex = My.Settings.DebitMode
        DebitBitrate.Text = My.Settings.DebitBitrate
        TauxBitrate.Value = My.Settings.TauxBitrate
        ToolTip1.SetToolTip(TauxBitrate, String.Format("{0}", TauxBitrate.Value))

        Tune.SelectedIndex = My.Settings.Tune
        Preset.SelectedIndex = My.Settings.Preset
        Preset_Tb.Value = My.Settings.Preset_TB
        Profile.SelectedIndex = My.Settings.Profile
        Dimension.SelectedIndex = My.Settings.Dimension

        CodecAudio.SelectedIndex = My.Settings.CodecAudio
        Frequence.SelectedIndex = My.Settings.Frequence
        DebitAudio.SelectedIndex = My.Settings.DebitAudio
        ChanelAudio.SelectedIndex = My.Settings.ChanelAudio

        Language_1.SelectedIndex = My.Settings.Audio_Langage_1

        ' Calling the click handler directly applies the saved audio bitrate mode as a user click
        ' would: 1 selects constant, any other value selects variable.
        Select Case My.Settings.debitmode_Audio
            Case 1
                ConstantToolStripMenuItem_Click(ConstantToolStripMenuItem, Nothing)
            Case Else
                VariableToolStripMenuItem_Click(VariableToolStripMenuItem, Nothing)
        End Select
        Taux_Bitrate_Audio.Value = My.Settings.debit_audio_constant
        ' Called after the codec and bitrate values are restored, so the handler sees the restored
        ' state.
        CodecAudio_SelectedIndexChanged(CodecAudio, Nothing)
        Audio2.Visible = False
        CodecAudio2.SelectedIndex = My.Settings.CodecAudio2
        Frequence2.SelectedIndex = My.Settings.Frequence2
        DebitAudio2.SelectedIndex = My.Settings.DebitAudio2
        ChanelAudio2.SelectedIndex = My.Settings.ChanelAudio2

        Language_2.SelectedIndex = My.Settings.Audio_Langage_2

        Select Case My.Settings.debitmode_Audio2
            Case 1
                ConstantToolStripMenuItem1_Click(ConstantToolStripMenuItem1, Nothing)
            Case Else
                VariableToolStripMenuItem1_Click(VariableToolStripMenuItem1, Nothing)
        End Select
        Taux_Bitrate_Audio2.Value = My.Settings.debit_audio_constant2
        CodecAudio2_SelectedIndexChanged(CodecAudio2, Nothing)

        AutoCrop_CB.Checked = My.Settings.AutoCrop

        ' With both DG index tools found, item 2 is removed, and the next line clamps the saved
        ' mode into the shorter list.
        If (get_dgAVCindex <> "") And (get_dgindex <> "") Then
            ComboBox1.Items.RemoveAt(2)
        End If
        ComboBox1.SelectedIndex = Math.Min(My.Settings.ModeAVS, ComboBox1.Items.Count - 1)
        ' no_combobox2 is True only while the saved destination folder index and path are being
        ' restored.
        no_combobox2 = True
        ComboBox2.SelectedIndex = My.Settings.DestFolder
        ComboBox2.Tag = My.Settings.DestFolder_Path
        no_combobox2 = False
        CheckBox4.Checked = My.Settings.DeleteFolder

        Premux_cb.Items.Clear()
        Premux_cb.Items.Add("Automatique")

        proc_thread.Items.Clear()
        proc_thread.Items.Add("Auto")
        ' "Auto" sits at index 0 and one entry per logical processor follows, so index n means n
        ' cores.
        For i As Integer = 1 To Environment.ProcessorCount
            proc_thread.Items.Add(String.Format("{0} core", i))
        Next
        ' The saved thread choice is clamped, which matters when the machine has fewer processors
        ' than the saved value.
        proc_thread.SelectedIndex = Math.Max(Math.Min(CLng(My.Settings.processor_thread), proc_thread.Items.Count - 1), 0)


        ChapterTextBox1.Text = My.Settings.Chapter_Pas

        Select Case My.Settings.opt_outmode
            Case 1
                RadioButton2.Checked = True
            Case Else
                RadioButton1.Checked = True
        End Select


        With My.Settings
            CheckBox6.Checked = My.Settings.Expert_mode
            cb_h264_level.SelectedIndex = .opt_level
            cb_ref.SelectedIndex = .opt_ref
            cb_bframes.SelectedIndex = .opt_bframes
            cb_Cabac.Checked = .opt_cabac
            cb_Cabac_CheckedChanged(cb_Cabac, Nothing)
            cb_8x8dct.Checked = .opt_8x8dct
            cb_weightp.SelectedIndex = .opt_weightp
            cb_b_pyramid.SelectedIndex = .opt_b_pyramid
            cb_open_gop.SelectedIndex = .opt_open_gop
            cb_b_adapt.SelectedIndex = .opt_b_adapt
            cb_direct.SelectedIndex = .opt_direct
            cb_me.SelectedIndex = .opt_me
            cb_subme.SelectedIndex = .opt_subme
            ' The motion search range is held between 4 and 64 before it is assigned.
            cb_merange.Value = Math.Min(Math.Max(4, .opt_merange), 64)
            cb_analyse.SelectedIndex = .opt_analyse
            cb_trellis.SelectedIndex = .opt_trellis
            cb_no_mixed_refs.Checked = .opt_no_mixed_ref
            cb_no_fast_pskip.Checked = .opt_no_fast_pskip
            cb_no_weightb.Checked = .opt_no_weightb
            cb_no_mbtree.Checked = .opt_no_mbtree
            cb_aq_strength.Value = .opt_aq_strength
            cb_psy_rd.Value = .opt_psy_rd
            cb_psy_rd_trellis.Value = .opt_psy_rd_trellis
            cb_no_dct_decimate.Checked = .opt_no_dct_decimate
            cb_deblock_1.SelectedIndex = .opt_deblock_1
            cb_deblock_2.SelectedIndex = .opt_deblock_2
            cb_rc_lookahead.Value = .opt_rc_lookahead
            cb_extra_options.Text = .opt_extra_options
            cb_fps.SelectedIndex = .opt_fps
            cb_pix_fmts.SelectedIndex = .opt_pix_fmts
            cb_options.Text = .opt_options
        End With

        ' The ProjectX entry is added only when get_projectX returns a path; otherwise only
        ' "Automatique" exists and index 0 is forced.
        If get_projectX() = "" Then
            Premux_cb.Visible = False
            Premux_cb.SelectedIndex = 0
        Else
            Premux_cb.Visible = True
            Premux_cb.Items.Add("ProjectX")
            Premux_cb.SelectedIndex = My.Settings.premux_mode
        End If
        CheckBox5.Checked = My.Settings.Premux
        CheckBox5_CheckedChanged(CheckBox5, Nothing)

        ' A saved sync frame outside SyncTrack's range throws here, and -1 is used instead.
        Try
            SyncTrack.Value = My.Settings.Syncframe
        Catch ex As Exception
            SyncTrack.Value = -1
        End Try
        TrackBar1_Scroll(SyncTrack, Nothing)

        ' Licensed and not under a debugger: the expert box is shown and the activation button is
        ' hidden. Unlicensed: the expert tab is removed. Under a debugger, neither branch runs.
        If get_licence And System.Diagnostics.Debugger.IsAttached = False Then
            CheckBox6.Visible = True
            Button13.Text = "Logiciel activé"
            Button13.Visible = False
        ElseIf System.Diagnostics.Debugger.IsAttached = False Then
            TabControl1.TabPages.Remove(TabPage11)
            CheckBox6.Visible = False
        End If
        For Each k In ListView1.Columns
            k.Width = ListView1.ClientRectangle.Width / ListView1.Columns.Count
        Next

        ' The AVS mode combo and its label are shown only when useVFW is set and either Avisynth
        ' is found or a debugger is attached.
        If GetAvisynth() Then
            If useVFW Then
                Label19.Visible = True
                ComboBox1.Visible = True
            Else
                Label19.Visible = False
                ComboBox1.Visible = False
            End If
        Else
            If System.Diagnostics.Debugger.IsAttached = False Then
                ComboBox1.Visible = False
                Label19.Visible = False
            Else
                If useVFW Then
                    Label19.Visible = True
                    ComboBox1.Visible = True
                Else
                    Label19.Visible = False
                    ComboBox1.Visible = False
                End If
            End If
        End If

        ' Without a debugger, the list keeps a single full-width column and Tune keeps only its
        ' first three items.
        If System.Diagnostics.Debugger.IsAttached = False Then
            TabControl1.TabPages.Remove(TabPage2)
            TabPage10.Visible = False

            ListView1.Columns.Clear()
            ListView1.Columns.Add(New ColHeader("Séquences", ListView1.ClientRectangle.Width, HorizontalAlignment.Center, True))
            ' The loop counts down so that each RemoveAt leaves the lower indexes still to be
            ' removed unchanged.
            For i As Integer = Tune.Items.Count - 1 To 3 Step -1
                Tune.Items.RemoveAt(i)
            Next

        Else
            ListView1.Columns.Clear()
            ListView1.Columns.Add(New ColHeader("Séquences", ListView1.ClientRectangle.Width / 3, HorizontalAlignment.Center, True))
            ListView1.Columns.Add(New ColHeader("Frames", ListView1.ClientRectangle.Width / 3, HorizontalAlignment.Center, False))
            ListView1.Columns.Add(New ColHeader("Delay", ListView1.ClientRectangle.Width / 3, HorizontalAlignment.Center, False))
        End If
        ListView2.Columns.Clear()
        ListView2.Columns.Add(New ColHeader("Texte", ListView2.ClientRectangle.Width / 3, HorizontalAlignment.Center, False))
        ListView2.Columns.Add(New ColHeader("Source", ListView2.ClientRectangle.Width / 3, HorizontalAlignment.Center, True))
        Dim columnIndex As Integer = ListView2.Columns.Add(New ColHeader("Destination", ListView2.ClientRectangle.Width / 3, HorizontalAlignment.Center, False))



        LV_Presets.Columns.Clear()
        LV_Presets.Columns.Add(New ColHeader("Titre", LV_Presets.ClientRectangle.Width / 2, HorizontalAlignment.Center, False))
        LV_Presets.Columns.Add(New ColHeader("Description", LV_Presets.ClientRectangle.Width / 2, HorizontalAlignment.Center, True))

        ' The "Défaut" row stores a default x264opts in Tag, and its title and description are
        ' taken from that object.
        With LV_Presets.Items.Add("Défaut")

            .Tag = New x264opts().defaut()
            .Text = CType(.Tag, x264opts).titre
            .SubItems.Add(CType(.Tag, x264opts).description)

            routine.make_default_preset(LV_Presets)

        End With
        ' A default.cpr next to the executable is loaded into the presets if it exists.
        If New FileInfo(My.Application.Info.DirectoryPath & "\default.cpr").Exists Then
            load_allpreset(My.Application.Info.DirectoryPath & "\default.cpr")
        End If



        ' Everything is deactivated first, and then only Button1 and Button6 are re-enabled.
        FormActivate(False)
        Button1.Enabled = True
        Button6.Enabled = True

        Dim title As String
        If My.Application.Info.Title <> "" Then
            title = My.Application.Info.Title
        Else
            title = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        Me.Text = String.Format("{0}", title)
        Me.LabelProductName.Text = My.Application.Info.ProductName & IIf(Is64bit, " x64", " x86")
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.TextBoxDescription.Text = My.Application.Info.Description & vbCrLf & vbCrLf
        If get_licence() Then
            TextBoxDescription.Text &= String.Format("Activé pour" & vbCrLf & "{0}", My.Settings.User)
        Else
            TextBoxDescription.Text &= ("Version de démonstration")
        End If

        TabControl1.SelectedTab = TabPage6

        TabPage6.Enabled = True
        For Each k In TabPage6.Controls
            k.enabled = True
        Next
        TabPage8.Enabled = True
        For Each k In TabPage8.Controls
            k.enabled = True
        Next
        ' audio_CB_Tag grows in step with Audio_CB's items, so an item's index finds its decoder
        ' mode in the list; video_CB_Tag pairs with Video_CB the same way.
        audio_CB_Tag = New List(Of audio_mode)
        With Audio_CB
            .Items.Clear()

            .Items.Add("Directe")
            audio_CB_Tag.Add(audio_mode.ffmpeg)

            ' Extra decoders are offered only in a 32-bit process with Avisynth or a debugger, and
            ' each plugin-based one also needs its DLL under the plugin folder.
            If (GetAvisynth() Or System.Diagnostics.Debugger.IsAttached) And Is64bit() = False Then
                .Items.Add("Via DirectShow")
                audio_CB_Tag.Add(audio_mode.directshow)

                If find_recursive_file(get_plugin_dir, "uNicAudio.dll") <> "" Then
                    .Items.Add("Via NicAudio")
                    audio_CB_Tag.Add(audio_mode.nicaudio)
                End If

                If find_recursive_file(get_plugin_dir, "ffms2.dll") <> "" Then
                    .Items.Add("Via FFmpegSource2")
                    audio_CB_Tag.Add(audio_mode.ffms)
                End If

            End If
        End With
        video_CB_Tag = New List(Of video_mode)
        With Video_CB
            .Items.Clear()
            .Items.Add("Directe")
            video_CB_Tag.Add(video_mode.ffmpeg)

            If (GetAvisynth() Or System.Diagnostics.Debugger.IsAttached) And Is64bit() = False Then
                .Items.Add("Via DirectShow")
                video_CB_Tag.Add(video_mode.directshow)

                ' DGDec is listed only when both the AVC and MPEG decoder DLLs are found.
                If find_recursive_file(get_plugin_dir, "DGAVCDecode.dll") <> "" And
                                 find_recursive_file(get_plugin_dir, "DGDecode.dll") <> "" Then
                    .Items.Add("Via DGDec")
                    video_CB_Tag.Add(video_mode.DGDec)
                End If
                If find_recursive_file(get_plugin_dir, "ffms2.dll") <> "" Then
                    .Items.Add("Via FFmpegSource2")
                    video_CB_Tag.Add(video_mode.ffms)
                End If

            End If
            ' The saved choice is clamped, so if a plugin has disappeared the selection falls back
            ' to the last entry still offered.
            .SelectedIndex = Math.Min(.Items.Count - 1, My.Settings.Video_CB)
        End With
        Audio_CB.SelectedIndex = Math.Min(Audio_CB.Items.Count - 1, My.Settings.audio_CB)
    End Sub

End Class

Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves to My.Settings what Form1_Load restores. A tool tab that Load disposed keeps the
    ''' settings it had.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Each list stores its SelectedIndex, so a saved value names a position in the list, not
        ' its text. Changing the order of a list's items changes what a stored index restores, and
        ' a list with nothing selected stores -1.
        My.Settings.typefichier = typefichier.SelectedIndex
        My.Settings.categorie = Categorie.SelectedIndex
        My.Settings.codec_video = Codec_Video.SelectedIndex
        My.Settings.resolution = Resolution.SelectedIndex
        My.Settings.bitrate_video = Bitrate_video.SelectedIndex
        My.Settings.framerate = Framerate.SelectedIndex
        My.Settings.aspect_ratio = Aspect_Ratio.SelectedIndex
        My.Settings.codec_audio = Codec_Audio.SelectedIndex
        My.Settings.bitrate_audio = Bitrate_Audio.SelectedIndex
        My.Settings.sample_rate = Sample_Rate.SelectedIndex
        My.Settings.extension = Extension.SelectedIndex
        My.Settings.mask_file = mask_file.Text
        My.Settings.PathAsSource = CheckBox1.Checked
        My.Settings.Mask_Dir = Mask_dir.Text
        My.Settings.ResizeMethod = ResizeMethod.SelectedIndex
        My.Settings.pathdest = PathDest.Text
        My.Settings.OtherParam = otherparam.Text
        My.Settings.Format_DVD = FormatDVD.SelectedIndex
        My.Settings.AR_DVD = ARDVD.SelectedIndex
        My.Settings.Bitrate_Video_DVD = BitrateVideoDVD.SelectedIndex
        My.Settings.Codec_Audio_DVD = CodecAudioDVD.SelectedIndex
        My.Settings.Bitrate_Audio_DVD = BitrateAudioDVD.SelectedIndex
        My.Settings.Make_Iso_DVD = MakeISO.Checked
        My.Settings.ISO_Name_DVD = ISO_Name.Text
        My.Settings.Chapitrage_DVD = Chapitrage_DVD.SelectedIndex
        My.Settings.Dvd_Subtitle = Subtitle.Checked
        My.Settings.Dvd_Subtitle_Mask = Mask_Subtitle.Text
        My.Settings.Font_Subtitle = Font_Subtitle.Text
        My.Settings.VPOS_Subtitle = V_Subtitle.SelectedIndex
        My.Settings.HPOS_Subtitle = H_Subtitle.SelectedIndex
        ' Video_Buffer is a numeric control, so its Value is saved rather than an index or text;
        ' Remux_mplex reads the same control for mplex's -b buffer.
        My.Settings.DVDAUTHOR_MPLEX_BUFFER_SD = Video_Buffer.Value
        My.Settings.DelayCheck = DelayCheck.Checked
        My.Settings.Copy_methode = Copy_methode.SelectedIndex
        My.Settings.Copy_PatchAR = copy_patchAR.SelectedIndex
        My.Settings.Copy_PatchExtend = copy_Patchextend.SelectedIndex
        My.Settings.Ffmpeg_mux_audio = Ffmpeg_mux_audio.SelectedIndex
        My.Settings.Ffmpeg_mux_dar = Ffmpeg_mux_DAR.SelectedIndex
        My.Settings.Ffmpeg_mux_mode = Ffmpeg_mux_Mode.SelectedIndex
        My.Settings.tsMuxer_Container = tsMuxer_Container.SelectedIndex
        My.Settings.DS_Video_Codec = DS_Video_Codec.SelectedIndex
        My.Settings.DS_Audio_Codec = DS_Audio_Codec.SelectedIndex
        My.Settings.DS_nSamplesPerSec = DS_nSamplesPerSec.SelectedIndex
        My.Settings.DS_Dimension = DS_Dimension.SelectedIndex
        My.Settings.DS_Dimension_W = DS_Dimension_W.Text
        My.Settings.DS_Dimension_H = DS_Dimension_H.Text
        ' Each tool tab block is skipped as a whole when its page is disposed. The matching
        ' settings then keep their earlier values when Save writes them out below.
        If Not TabPage6.IsDisposed Then
            My.Settings.QuEnc_VideoCodec = QuEnc_VideoCodec.Text
            My.Settings.QuEnc_AudioCodec = QuEnc_AudioCodec.Text
            My.Settings.QuEnc_Dimension = QuEnc_Dimension.Text
            My.Settings.QuEnc_AudioBitrate = QuEnc_Audiobitrate.Text
            My.Settings.QuEnc_VideoBitrate = QuEnc_VideoBitrate.Text
            My.Settings.QuEnc_DeInterlace = QuEnc_DeInterlace.Checked
            My.Settings.QuEnc_VBR = QuEnc_VBR.Checked
            My.Settings.QuEnc_MaxBitrate = QuEnc_BitrateMax.Text
            My.Settings.QuEnc_CheckDetect = QuEnc_DetectScene.Checked
        End If
        If Not TabPage10.IsDisposed Then
            My.Settings.HCEncoder_Dimension = HCEncoder_Dimension.SelectedIndex
            My.Settings.HCEncoder_Dimension_W = HCEncoder_Dimension_W.Text
            My.Settings.HCEncoder_Dimension_H = HCEncoder_Dimension_H.Text
            My.Settings.HCEncoder_AudioCodec = HCEncoder_AudioCodec.SelectedIndex
            My.Settings.HCEncoder_AudioBitRate = HCEncoder_AudioBitrate.SelectedIndex
            My.Settings.HCEncoder_FrameRate = HCEncoder_FrameRate.SelectedIndex
            My.Settings.HCEncoder_mode = HCEncoder_mode.SelectedIndex
            My.Settings.HCEncoder_VideoBitRate = HCEncoder_VideoBitRate.Text
            My.Settings.HCEncoder_VideoBitRateMax = HCEncoder_VideoBitRateMax.Text
            My.Settings.HCEncoder_OtherOptions = HCEncoder_OtherOptions.Text
        End If
        If Not TabPage7.IsDisposed Then
            ' The FourCC is taken from the VFW.iICINFO entry at the same position as the list
            ' selection, so VFW_CodecVideo and iICINFO must list codecs in the same order. With no
            ' codec selected (-1), the previously saved FourCC is kept instead of being cleared.
            If VFW_CodecVideo.SelectedIndex > -1 Then My.Settings.VFW_FourCC = VFW.FourCCToString(VFW.iICINFO(VFW_CodecVideo.SelectedIndex).fccHandler)
            My.Settings.VFW_Dimension = VFW_Dimension.SelectedIndex
            My.Settings.VFW_Dimension_W = VFW_Dimension_W.Text
            My.Settings.VFW_Dimension_H = VFW_Dimension_H.Text
            My.Settings.VFW_AudioBitrate = VFW_AudioBitrate.SelectedIndex
            My.Settings.VFW_Audioframerate = VFW_Audiorate.SelectedIndex
            My.Settings.VFW_AudioCodec = VFW_CodecAudio.SelectedIndex
            My.Settings.VFW_VBitrate = VFW_VBitrate.Text
        End If
        If Not TabPage8.IsDisposed Then
            My.Settings.x264_Dimension = x264_dimension.SelectedIndex
            My.Settings.x264_Dimension_W = x264_dimension_W.Text
            My.Settings.x264_Dimension_H = x264_dimension_H.Text
            My.Settings.X264_Tune = x264_tune.SelectedIndex
            My.Settings.x264_Preset = x264_preset.SelectedIndex
            My.Settings.x264_AudioCodec = x264_AudioCodec.SelectedIndex
            My.Settings.x264_AudioBitrate = x264_AudioBitrate.SelectedIndex
            My.Settings.x264_FrameRate = x264_FrameRate.SelectedIndex
            My.Settings.x264_Mode = x264_mode.SelectedIndex
            ' x264_modeQP.Value holds the number AVStox264 passes to --qp or --crf, depending on
            ' x264_mode.
            My.Settings.x264_ModeQP = x264_modeQP.Value
            My.Settings.x264_profile = x264_Profile.SelectedIndex
            My.Settings.x264_device = x264_Device.SelectedIndex
            My.Settings.x264_OtherOptions = x264_OtherOptions.Text
            My.Settings.x264_VideoBitrate = x264_VideoBitrate.Text
        End If
        ' The joining settings have no disposal guard, unlike the tool tabs above, so they are
        ' written on every close.
        My.Settings.Joindre_dimension = joindre_dimension.SelectedIndex
        My.Settings.Joindre_dimension_w = joindre_dimension_W.Text
        My.Settings.Joindre_dimension_h = joindre_dimension_H.Text
        My.Settings.Joindre_Encoder = joindre_encoder.SelectedIndex
        My.Settings.Joindre_Standard = joindre_standard.SelectedIndex
        ' Until Save runs, every assignment above lives only in memory and would be lost when the
        ' application exits.
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Import area: Button1 adds chosen files, Button2 every file of a folder matching the type
    ''' chosen in typefichier (its pattern between parentheses), Button3 empties the list.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Multiselect lets one dialog add several files, passed to add_picture in the order
        ' FileNames returns them.
        Dim ofd As New OpenFileDialog
        ofd.Multiselect = True
        ' The filter pairs the visible type name with its extracted pattern and adds a catch-all
        ' entry. For example, "Vidéos (*.avi; *.mpg)" gives "Vidéos (*.avi;
        ' *.mpg)|*.avi;*.mpg|Tous|*.*".
        ofd.Filter = typefichier.Text & "|" & filtre_typefichier() & "|Tous|*.*"
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each f As String In ofd.FileNames
                add_picture(f)
            Next
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim fbd As New FolderBrowserDialog
        If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The pattern list is split on ";" and the folder is searched once per pattern. Only
            ' the chosen folder is searched, not its subfolders, and a file matching two patterns
            ' reaches add_picture twice.
            For Each motif As String In filtre_typefichier().Split(";"c)
                For Each f As String In Directory.GetFiles(fbd.SelectedPath, motif)
                    add_picture(f)
                Next
            Next
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Only the rows are cleared; settings and the preview are left as they are.
        ListView1.Items.Clear()
    End Sub

    Private Function filtre_typefichier() As String
        Dim t As String = typefichier.Text
        ' The result is the text between the first "(" and the last ")" with every space removed.
        ' For example, "Images (*.jpg; *.png)" gives "*.jpg;*.png". A type name without both
        ' parentheses falls back to "*.*", which matches every file.
        If t.Contains("(") And t.Contains(")") Then Return t.Substring(t.IndexOf("(") + 1, t.LastIndexOf(")") - t.IndexOf("(") - 1).Replace(" ", "")
        Return "*.*"
    End Function

    Private Sub ListView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter, Me.DragEnter
        ' The effect is set only for file drops; for any other data it stays None, so the drop is
        ' refused. This handler serves both the list and the form itself.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub ListView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragDrop, Me.DragDrop
        ' Paths that are not existing files, such as dropped folders, fail File.Exists and are
        ' skipped, so dropping a folder adds nothing.
        For Each f As String In CType(e.Data.GetData(DataFormats.FileDrop), String())
            If File.Exists(f) Then add_picture(f)
        Next
    End Sub

    Private Sub QuitterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitterToolStripMenuItem.Click
        ' Close raises FormClosed, so quitting through the menu also saves the settings.
        Close()
    End Sub

    ''' <summary>
    ''' Effacer (menu Edition and list menu) removes the highlighted rows.
    ''' </summary>
    Private Sub EffacerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EffacerToolStripMenuItem.Click, EffacerToolStripMenuItem1.Click
        ' The selection is copied to an array first, because each Remove shrinks SelectedItems
        ' while the loop would still be walking it.
        For Each i As ListViewItem In ListView1.SelectedItems.Cast(Of ListViewItem).ToArray
            i.Remove()
        Next
    End Sub

    Private Sub SélectionnerToutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SélectionnerToutToolStripMenuItem.Click
        ' Selecting every row lets the Effacer handler then remove the whole list.
        For Each i As ListViewItem In ListView1.Items
            i.Selected = True
        Next
    End Sub

    Private Sub ExtraireImagesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtraireImagesToolStripMenuItem.Click
        ' Form6 opens modally with Form1 as its owner, and this call returns only after it closes.
        Form6.ShowDialog(Me)
    End Sub

    Private Sub MultiplexeurToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MultiplexeurToolStripMenuItem.Click
        ' Form7 opens the same way: modal, owned by Form1, returning when it closes.
        Form7.ShowDialog(Me)
    End Sub
End Class

' Builds the main form when it opens by restoring every tab's controls from My.Settings, after
' init_var and before the default profile is loaded, and keeps the file list's columns sortable.
' Each encoder tab is kept only when its helper lookup (a Dir check, get_HCEncoder,
' get_VirtualDubMod, get_x264 with get_MP4Box) finds the tool, and is disposed otherwise. Sections
' that can meet a stale saved index are wrapped in Try blocks that fall back to fixed defaults.
' Column clicks on ListView1 re-sort the rows through SortWrapper and the ColHeader sort flag.
Imports System.IO
Imports System.Windows.Forms
Imports DirectShowLib


Imports DirectShowLib.DES
Imports System.Diagnostics


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Declaration variable interne"


    ''' <summary>
    ''' Runs init_var before anything else, then fills the item lists and only afterwards sets
    ''' SelectedIndex values, because an index can only be set once its combo box holds enough
    ''' items.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        init_var()

        '***********************************************************************
        ' Début du chargement du formulaire
        '***********************************************************************
        traceinfo("***** Début d'initialisation", "Form1.Form_Open()")
        Dim i As Integer
        Dim j As Integer

        'résolution/Norme
        Resolution.Items.Clear()
        i = 0
        ' With i at 0 this copies every entry of video_format by its nom, in order, so a stored
        ' Resolution index refers to the position in video_format; an empty video_format leaves
        ' the list empty.
        For j = i To video_format.Count - 1
            Resolution.Items.Add(video_format(j).nom)
        Next j

        'Liste View
        ListView1.Columns.Add(New ColHeader("Info", 200, HorizontalAlignment.Left, True))
        ListView1.Columns.Add(New ColHeader("Source", 200, HorizontalAlignment.Left, True))
        ListView1.Columns.Add(New ColHeader("Destination", 200, HorizontalAlignment.Left, True))

        AddHandler ListView1.ColumnClick, AddressOf listView1_ColumnClick
        '***********************************
        'init
        '***********************************
        'Onglet général
        typefichier.SelectedIndex = My.Settings.typefichier
        Categorie.SelectedIndex = My.Settings.categorie
        Codec_Video.SelectedIndex = My.Settings.codec_video
        Resolution.SelectedIndex = My.Settings.resolution
        Bitrate_video.SelectedIndex = My.Settings.bitrate_video
        Framerate.SelectedIndex = My.Settings.framerate
        Aspect_Ratio.SelectedIndex = My.Settings.aspect_ratio
        Codec_Audio.SelectedIndex = My.Settings.codec_audio
        Bitrate_Audio.SelectedIndex = My.Settings.bitrate_audio
        Sample_Rate.SelectedIndex = My.Settings.sample_rate
        Extension.SelectedIndex = My.Settings.extension
        mask_file.Text = My.Settings.mask_file
        CheckBox1.Checked = My.Settings.PathAsSource
        Mask_dir.Text = My.Settings.Mask_Dir
        ResizeMethod.SelectedIndex = My.Settings.ResizeMethod
        PathDest.Text = My.Settings.pathdest
        otherparam.Text = My.Settings.OtherParam

        'Fin Onglet général
        'Onglet DVD
        FormatDVD.SelectedIndex = My.Settings.Format_DVD
        ARDVD.SelectedIndex = My.Settings.AR_DVD
        BitrateVideoDVD.SelectedIndex = My.Settings.Bitrate_Video_DVD
        CodecAudioDVD.SelectedIndex = My.Settings.Codec_Audio_DVD
        BitrateAudioDVD.SelectedIndex = My.Settings.Bitrate_Audio_DVD
        MakeISO.Checked = My.Settings.Make_Iso_DVD
        ISO_Name.Text = My.Settings.ISO_Name_DVD
        Chapitrage_DVD.SelectedIndex = My.Settings.Chapitrage_DVD
        'Sous-titres DVD
        Subtitle.Checked = My.Settings.Dvd_Subtitle
        subtitle_show(Subtitle)
        Mask_Subtitle.Text = My.Settings.Dvd_Subtitle_Mask
        'Fin Onglet général

        'vérifie et charge profil par défaut
        traceinfo("open_profile('')", "Form1.Form_Open()")
        ' An empty name is passed to open_profile after the general and DVD settings are restored,
        ' so whatever it loads is applied on top of them.
        open_profile("")
        'recuperation des polices de la config
        'C:\WINDOWS\Fonts
        Dim dirFonts As DirectoryInfo

        ' The system fonts folder, e.g. C:\Windows\Fonts.
        dirFonts = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Fonts))

        ' Only .ttf files directly in the system fonts folder are offered; the saved font name is
        ' then written to Text, so it shows even if that file is no longer listed.
        If dirFonts.Exists = True Then
            Dim files() As FileInfo
            files = dirFonts.GetFiles("*.ttf")
            For Each fi As FileInfo In files
                Font_Subtitle.Items.Add(fi.Name)
            Next
        End If
        Font_Subtitle.Text = My.Settings.Font_Subtitle
        V_Subtitle.SelectedIndex = My.Settings.VPOS_Subtitle
        H_Subtitle.SelectedIndex = My.Settings.HPOS_Subtitle

        'Onglet DirectShow----------------------------------------------------------------------------------------
        'codec recuperation
        Dim directshowfilter() As DsDevice
        Dim ds As DsDevice
        Dim ds2 As DsDevice
        'SD
        Try
            ' Choose is 1-based, hence the +1: a saved type of 0, 1, 2 or 4 to 7 gives index 0, 3
            ' gives 1, 8 gives 2 and 9 gives 3 (for example 8 becomes Choose(9, ...), the ninth
            ' value, 2).
            Mplex_Format.SelectedIndex = Choose(My.Settings.DVDAUTHOR_MPLEX_TYPE + 1, 0, 0, 0, 1, 0, 0, 0, 0, 2, 3)
            Video_Buffer.Value = My.Settings.DVDAUTHOR_MPLEX_BUFFER_SD
            DelayCheck.Checked = My.Settings.DelayCheck

            ' The tsMuxeR entry is appended only when get_tsMuxer finds it, so a saved
            ' Copy_methode index that points at it raises an exception when it is missing, and the
            ' Catch below resets the copy, mux and container choices to 0.
            If get_tsMuxer() <> "" Then
                Copy_methode.Items.Add("tsMuxeR")
            End If
            Copy_methode.SelectedIndex = My.Settings.Copy_methode
            copy_patchAR.SelectedIndex = My.Settings.Copy_PatchAR
            copy_Patchextend.SelectedIndex = My.Settings.Copy_PatchExtend

            Ffmpeg_mux_audio.SelectedIndex = My.Settings.Ffmpeg_mux_audio
            Ffmpeg_mux_DAR.SelectedIndex = My.Settings.Ffmpeg_mux_dar
            Ffmpeg_mux_Mode.SelectedIndex = My.Settings.Ffmpeg_mux_mode

            tsMuxer_Container.SelectedIndex = My.Settings.tsMuxer_Container
        Catch ex As Exception
            ' The fallback resets only these seven combo boxes; Mplex_Format, Video_Buffer and
            ' DelayCheck keep whatever was set before the failure.
            Copy_methode.SelectedIndex = 0
            copy_patchAR.SelectedIndex = 0
            copy_Patchextend.SelectedIndex = 0
            Ffmpeg_mux_audio.SelectedIndex = 0
            Ffmpeg_mux_DAR.SelectedIndex = 0
            Ffmpeg_mux_Mode.SelectedIndex = 0
            tsMuxer_Container.SelectedIndex = 0
        End Try


        ' When get_licence("") returns False, each control placed directly on TabPage4 is
        ' disabled, which also disables anything nested inside those controls.
        If Not get_licence("") Then
            'versionning modification
            Dim obj As Control
            For Each obj In TabPage4.Controls
                obj.Enabled = False
            Next
            'versionning modification
        End If

        'get dx codec
        traceinfo("Find DX Codec", "Form1.Form_Open()")
        ' Compressors are listed in the order DirectShow enumerates them, and the saved
        ' DS_Video_Codec and DS_Audio_Codec values are plain positions in those lists, so adding
        ' or removing a codec can shift which one is selected.
        directshowfilter = DsDevice.GetDevicesOfCat(FilterCategory.VideoCompressorCategory)
        For Each ds In directshowfilter
            DS_Video_Codec.Items.Add(ds.Name)
        Next
        DS_Video_Codec.SelectedIndex = My.Settings.DS_Video_Codec

        directshowfilter = DsDevice.GetDevicesOfCat(FilterCategory.AudioCompressorCategory)

        For Each ds2 In directshowfilter
            DS_Audio_Codec.Items.Add(ds2.Name)
        Next

        DS_Audio_Codec.SelectedIndex = My.Settings.DS_Audio_Codec
        DS_nSamplesPerSec.SelectedIndex = My.Settings.DS_nSamplesPerSec

        'Resolution
        DS_Dimension.SelectedIndex = My.Settings.DS_Dimension
        DS_Dimension_W.Text = My.Settings.DS_Dimension_W
        DS_Dimension_H.Text = My.Settings.DS_Dimension_H
        'Fin Onglet DirectShow---------------------------------------------------------------------------
        'Quenc ---------------------------------------------------------------------------
        traceinfo("QUENC init", "Form1.Form_Open()")
        ' Dir returns an empty string when the file is absent; disposing the page removes the tab
        ' from its control, so no QuEnc control is filled.
        If Dir(GetPlugin() + "QuEnc.exe") = "" Then
            TabPage6.Dispose()
        Else
            QuEnc_VideoCodec.Text = My.Settings.QuEnc_VideoCodec

            QuEnc_AudioCodec.Text = My.Settings.QuEnc_AudioCodec

            QuEnc_Dimension.Text = My.Settings.QuEnc_Dimension

            QuEnc_Audiobitrate.Text = My.Settings.QuEnc_AudioBitrate

            QuEnc_VideoBitrate.Text = My.Settings.QuEnc_VideoBitrate


            QuEnc_DeInterlace.Checked = My.Settings.QuEnc_DeInterlace

            QuEnc_VBR.Checked = My.Settings.QuEnc_VBR

            QuEnc_BitrateMax.Text = My.Settings.QuEnc_MaxBitrate

            ' Setting Checked raises CheckedChanged only when the value changes, so the handler is
            ' called directly to bring the dependent controls in line with the restored state in
            ' every case.
            QuEnc_VBR_CheckedChanged(QuEnc_VBR, Nothing)

            QuEnc_DetectScene.Checked = My.Settings.QuEnc_CheckDetect

        End If
        'Fin onglet Quenc ------------------------------------------------------------------------------
        'Debut HCEnc ---------------------------------------------------------------------------
        traceinfo("HCENC init", "Form1.Form_Open()")
        ' Not (x <> "") is true only when get_HCEncoder returns an empty string, so the tab is
        ' dropped exactly when no encoder path is found.
        If Not get_HCEncoder() <> "" Then
            TabPage10.Dispose()
        Else
            Try
                HCEncoder_Dimension.SelectedIndex = My.Settings.HCEncoder_Dimension 'index 5
                HCEncoder_Dimension_W.Text = My.Settings.HCEncoder_Dimension_W '1920
                HCEncoder_Dimension_H.Text = My.Settings.HCEncoder_Dimension_H '1080
                HCEncoder_AudioCodec.SelectedIndex = My.Settings.HCEncoder_AudioCodec ' 0
                HCEncoder_AudioBitrate.SelectedIndex = My.Settings.HCEncoder_AudioBitRate ' index 4
                HCEncoder_FrameRate.SelectedIndex = My.Settings.HCEncoder_FrameRate ' 7
                HCEncoder_mode.SelectedIndex = My.Settings.HCEncoder_mode ' 0
                HCEncoder_VideoBitRate.Text = My.Settings.HCEncoder_VideoBitRate ' 26000
                HCEncoder_VideoBitRateMax.Text = My.Settings.HCEncoder_VideoBitRateMax ' 28000
                HCEncoder_OtherOptions.Text = My.Settings.HCEncoder_OtherOptions ' ""
            Catch ex As Exception
                ' The fallback gives index 5, 1920x1080, audio bitrate index 4, frame-rate index 7
                ' and video bitrates of 26000 and 28000; numbers are assigned to Text through
                ' implicit conversion.
                HCEncoder_Dimension.SelectedIndex = 5 'index 5
                HCEncoder_Dimension_W.Text = 1920 '1920
                HCEncoder_Dimension_H.Text = 1080 '1080
                HCEncoder_AudioCodec.SelectedIndex = 0 ' 0
                HCEncoder_AudioBitrate.SelectedIndex = 4 ' index 4
                HCEncoder_FrameRate.SelectedIndex = 7 ' 7
                HCEncoder_mode.SelectedIndex = 0 ' 0
                HCEncoder_VideoBitRate.Text = 26000 ' 26000
                HCEncoder_VideoBitRateMax.Text = 28000 ' 28000
                HCEncoder_OtherOptions.Text = "" ' ""
            End Try

        End If
        'Fin HCEnc ----------------------------------------------------

        'onglet virtual dub Debut------------------------------------------------------------------------
        traceinfo("VDUB init", "Form1.Form_Open()")
        If Not get_VirtualDubMod() <> "" Then
            TabPage7.Dispose()
        Else
            'codec recuperation
            VFW.codeclist()
            VFW_CodecVideo.Items.Clear()
            ' The upper bound is inclusive, so countcodec + 1 entries are read from iICINFO
            ' starting at 0.
            For i = 0 To VFW.countcodec
                VFW_CodecVideo.Items.Add(VFW.iICINFO(i).szDescription)
                ' The entry whose FourCC string equals the saved VFW_FourCC is selected; when
                ' several match, the last one added wins.
                If VFW.FourCCToString(VFW.iICINFO(i).fccHandler) = My.Settings.VFW_FourCC Then
                    VFW_CodecVideo.SelectedItem = VFW_CodecVideo.Items(VFW_CodecVideo.Items.Count - 1)
                End If
            Next i
            ' With no match the first codec is used, which requires the list to contain at least
            ' one entry.
            If (VFW_CodecVideo.SelectedItem Is Nothing) Then
                VFW_CodecVideo.SelectedItem = VFW_CodecVideo.Items(0)
            End If


            'Resolution
            VFW_Dimension.SelectedIndex = My.Settings.VFW_Dimension
            VFW_Dimension_W.Text = My.Settings.VFW_Dimension_W
            VFW_Dimension_H.Text = My.Settings.VFW_Dimension_H

            VFW_AudioBitrate.SelectedIndex = My.Settings.VFW_AudioBitrate
            VFW_Audiorate.SelectedIndex = My.Settings.VFW_Audioframerate
            VFW_CodecAudio.SelectedIndex = My.Settings.VFW_AudioCodec

            VFW_VBitrate.Text = My.Settings.VFW_VBitrate
        End If
        'Onglet x264 ------------------------------------------------
        traceinfo("x264 init", "Form1.Form_Open()")

        ' The tab stays only when both get_x264 and get_MP4Box return a path; either being empty
        ' disposes it.
        If (get_x264() = "") Or (get_MP4Box() = "") Then
            TabPage8.Dispose()

        Else
            Try
                x264_dimension.SelectedIndex = My.Settings.x264_Dimension
                x264_dimension_W.Text = My.Settings.x264_Dimension_W
                x264_dimension_H.Text = My.Settings.x264_Dimension_H

                x264_tune.SelectedIndex = My.Settings.X264_Tune
                x264_preset.SelectedIndex = My.Settings.x264_Preset

                x264_AudioCodec.SelectedIndex = My.Settings.x264_AudioCodec
                x264_AudioBitrate.SelectedIndex = My.Settings.x264_AudioBitrate
                x264_FrameRate.SelectedIndex = My.Settings.x264_FrameRate

                x264_mode.SelectedIndex = My.Settings.x264_Mode
                x264_modeQP.Value = My.Settings.x264_ModeQP

                x264_Profile.SelectedIndex = My.Settings.x264_profile
                x264_Device.SelectedIndex = My.Settings.x264_device

                x264_OtherOptions.Text = My.Settings.x264_OtherOptions
                x264_VideoBitrate.Text = My.Settings.x264_VideoBitrate
            Catch ex As Exception
                ' The fallback values are 640x480, a QP of 23, a video bitrate of 1000 and index 0
                ' for every combo box.
                x264_dimension.SelectedIndex = 0
                x264_dimension_W.Text = 640
                x264_dimension_H.Text = 480

                x264_tune.SelectedIndex = 0
                x264_preset.SelectedIndex = 0

                x264_AudioCodec.SelectedIndex = 0
                x264_AudioBitrate.SelectedIndex = 0
                x264_FrameRate.SelectedIndex = 0

                x264_mode.SelectedIndex = 0
                x264_modeQP.Value = 23

                x264_Profile.SelectedIndex = 0
                x264_Device.SelectedIndex = 0

                x264_OtherOptions.Text = ""
                x264_VideoBitrate.Text = 1000
            End Try


        End If

        'Onglet joindre
        Try
            joindre_dimension.SelectedIndex = My.Settings.Joindre_dimension
            joindre_dimension_W.Text = My.Settings.Joindre_dimension_w
            joindre_dimension_H.Text = My.Settings.Joindre_dimension_h
            joindre_encoder.SelectedIndex = My.Settings.Joindre_Encoder
            joindre_standard.SelectedIndex = My.Settings.Joindre_Standard
        Catch ex As Exception
            joindre_dimension.SelectedIndex = 0
            joindre_dimension_W.Text = 640
            joindre_dimension_H.Text = 480

            joindre_encoder.SelectedIndex = 0
            joindre_standard.SelectedIndex = 0
        End Try


        'debugage : si on lance en mode débugage
        If Debugger.IsAttached = True Then
            Button13.Visible = True
            Button14.Visible = True
            ComboBox1.Visible = True
            ComboBox1.SelectedIndex = 0
        Else
            ComboBox1.Visible = False
            ComboBox1.SelectedIndex = 0
        End If

        traceinfo("Fin d'ouverture FORM1", "Form1_Open()")

    End Sub

#End Region

    Private Sub listView1_ColumnClick(ByVal sender As Object, _
    ByVal e As ColumnClickEventArgs)
        ' The flag lives on the ColHeader, so each column remembers its own direction and each
        ' click on it flips that direction; starting from True, the first click sorts with False.
        Dim cHead As ColHeader = CType(ListView1.Columns(e.Column), ColHeader)

        cHead.ascending = Not cHead.ascending

        Dim i As Integer

        Dim sz As Integer = ListView1.Items.Count
        ' BeginUpdate and EndUpdate bracket the clear-and-refill, so the list is repainted once
        ' instead of after every removal and insertion.
        ListView1.BeginUpdate()

        ' Each row is wrapped together with the clicked column index so that
        ' SortWrapper.SortComparer can compare rows on that column's text in the chosen direction.
        Dim alist As New ArrayList
        For i = 0 To sz - 1
            ' Get the list and wrap the target ListItem objects
            alist.Add(New SortWrapper(ListView1.Items(i), e.Column))
        Next i

        ' Sorting covers the whole ArrayList; with no rows, sz is 0, both loops are skipped and
        ' the sort handles an empty range.
        alist.Sort(0, alist.Count, New SortWrapper.SortComparer(cHead.ascending))

        ' Clear the lsit and rebuild
        ListView1.Items.Clear()
        For i = 0 To sz - 1
            ListView1.Items.Add(DirectCast(alist.Item(i), SortWrapper).sortItem)
        Next i

        ListView1.EndUpdate()

    End Sub

End Class

Partial Class Form1
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.typefichier = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.VisualiserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EffacerToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PARToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CarréToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.DARToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DAR43ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DAR169ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SélectionnerToutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DésactiverToutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.InformationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MiniatureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtraireImagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.InfoLbl1 = New System.Windows.Forms.TextBox()
        Me.InfoLbl13 = New System.Windows.Forms.Label()
        Me.InfoLbl12 = New System.Windows.Forms.Label()
        Me.InfoLbl11 = New System.Windows.Forms.Label()
        Me.InfoLbl10 = New System.Windows.Forms.Label()
        Me.InfoLbl9 = New System.Windows.Forms.Label()
        Me.InfoLbl8 = New System.Windows.Forms.Label()
        Me.InfoLbl7 = New System.Windows.Forms.Label()
        Me.InfoLbl6 = New System.Windows.Forms.Label()
        Me.InfoLbl5 = New System.Windows.Forms.Label()
        Me.InfoLbl4 = New System.Windows.Forms.Label()
        Me.InfoLbl3 = New System.Windows.Forms.Label()
        Me.InfoLbl2 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Modele = New System.Windows.Forms.ComboBox()
        Me.Categorie = New System.Windows.Forms.ComboBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Extension = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DéfinirParamètresAutomatiquesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VideoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AudioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VideoAudioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.DéfinirSurToutSurAutomatiqueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Bitrate_Audio = New System.Windows.Forms.ComboBox()
        Me.Sample_Rate = New System.Windows.Forms.ComboBox()
        Me.Codec_Audio = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Aspect_Ratio = New System.Windows.Forms.ComboBox()
        Me.Framerate = New System.Windows.Forms.ComboBox()
        Me.Bitrate_video = New System.Windows.Forms.ComboBox()
        Me.Resolution = New System.Windows.Forms.ComboBox()
        Me.Codec_Video = New System.Windows.Forms.ComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Mask_dir = New System.Windows.Forms.TextBox()
        Me.mask_file = New System.Windows.Forms.TextBox()
        Me.PathDest = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.otherparam = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.ResizeMethod = New System.Windows.Forms.ComboBox()
        Me.Mode2pass = New System.Windows.Forms.CheckBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.DeInterlace = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Ffmpeg_mux = New System.Windows.Forms.GroupBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Ffmpeg_mux_audio = New System.Windows.Forms.ComboBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Ffmpeg_mux_DAR = New System.Windows.Forms.ComboBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Ffmpeg_mux_Mode = New System.Windows.Forms.ComboBox()
        Me.tsMuxerGroup = New System.Windows.Forms.GroupBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.tsMuxer_Container = New System.Windows.Forms.ComboBox()
        Me.Mplex_mux = New System.Windows.Forms.GroupBox()
        Me.Mplex_Format = New System.Windows.Forms.ComboBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Video_Buffer = New System.Windows.Forms.NumericUpDown()
        Me.DelayCheck = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.copy_Patchextend = New System.Windows.Forms.ComboBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.copy_patchAR = New System.Windows.Forms.ComboBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Copy_methode = New System.Windows.Forms.ComboBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Mask_Subtitle = New System.Windows.Forms.TextBox()
        Me.ISO_Name = New System.Windows.Forms.TextBox()
        Me.Subtitle = New System.Windows.Forms.CheckBox()
        Me.MakeISO = New System.Windows.Forms.CheckBox()
        Me.BitrateVideoDVD = New System.Windows.Forms.ComboBox()
        Me.ARDVD = New System.Windows.Forms.ComboBox()
        Me.CodecAudioDVD = New System.Windows.Forms.ComboBox()
        Me.H_Subtitle = New System.Windows.Forms.ComboBox()
        Me.V_Subtitle = New System.Windows.Forms.ComboBox()
        Me.Font_Subtitle = New System.Windows.Forms.ComboBox()
        Me.Chapitrage_DVD = New System.Windows.Forms.ComboBox()
        Me.BitrateAudioDVD = New System.Windows.Forms.ComboBox()
        Me.FormatDVD = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.DS_Dimension_H = New System.Windows.Forms.TextBox()
        Me.DS_Dimension_W = New System.Windows.Forms.TextBox()
        Me.DS_Dimension = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.DS_nSamplesPerSec = New System.Windows.Forms.ComboBox()
        Me.DS_Dimension_H_lbl = New System.Windows.Forms.Label()
        Me.DS_Dimension_W_lbl = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.DS_Audio_Codec = New System.Windows.Forms.ComboBox()
        Me.DS_Video_Codec = New System.Windows.Forms.ComboBox()
        Me.button17 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.QuEnc_VBR = New System.Windows.Forms.CheckBox()
        Me.QuEnc_2pass = New System.Windows.Forms.CheckBox()
        Me.QuEnc_DetectScene = New System.Windows.Forms.CheckBox()
        Me.QuEnc_DeInterlace = New System.Windows.Forms.CheckBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.QuEnc_Audiobitrate = New System.Windows.Forms.ComboBox()
        Me.QuEnc_AudioCodec = New System.Windows.Forms.ComboBox()
        Me.QuEnc_VideoCodec = New System.Windows.Forms.ComboBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.QuEnc_BitrateMax = New System.Windows.Forms.ComboBox()
        Me.QuEnc_VideoBitrate = New System.Windows.Forms.ComboBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.QuEnc_Dimension = New System.Windows.Forms.ComboBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.GoQuenc = New System.Windows.Forms.Button()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.VFW_VBitrate = New System.Windows.Forms.ComboBox()
        Me.VFW_VBitrate_Lbl = New System.Windows.Forms.Label()
        Me.VFW_Audiorate = New System.Windows.Forms.ComboBox()
        Me.VFW_2pass = New System.Windows.Forms.CheckBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.VFW_AudioBitrate = New System.Windows.Forms.ComboBox()
        Me.VFW_CodecAudio = New System.Windows.Forms.ComboBox()
        Me.VFW_Dimension_H = New System.Windows.Forms.TextBox()
        Me.VFW_Dimension_W = New System.Windows.Forms.TextBox()
        Me.VFW_Dimension = New System.Windows.Forms.ComboBox()
        Me.vfw_Dimension_h_lbl = New System.Windows.Forms.Label()
        Me.vfw_Dimension_W_lbl = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.VFW_CodecVideo = New System.Windows.Forms.ComboBox()
        Me.VFW_CodecSetup = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.x264_VideoBitrate_lbl = New System.Windows.Forms.LinkLabel()
        Me.x264_Filesize = New System.Windows.Forms.TextBox()
        Me.x264_OtherOptions = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.x264_Device = New System.Windows.Forms.ComboBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.x264_Profile = New System.Windows.Forms.ComboBox()
        Me.x264_ModeQP_lbl = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.x264_modeQP = New System.Windows.Forms.NumericUpDown()
        Me.x264_mode = New System.Windows.Forms.ComboBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.x264_preset = New System.Windows.Forms.ComboBox()
        Me.x264_tune = New System.Windows.Forms.ComboBox()
        Me.x264_VideoBitrate = New System.Windows.Forms.ComboBox()
        Me.x264_FrameRate = New System.Windows.Forms.ComboBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.x264_AudioBitrate = New System.Windows.Forms.ComboBox()
        Me.x264_AudioCodec = New System.Windows.Forms.ComboBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.x264_dimension_H = New System.Windows.Forms.TextBox()
        Me.x264_dimension_W = New System.Windows.Forms.TextBox()
        Me.x264_dimension_H_lbl = New System.Windows.Forms.Label()
        Me.x264_dimension_W_lbl = New System.Windows.Forms.Label()
        Me.x264_dimension = New System.Windows.Forms.ComboBox()
        Me.bt_Convert_x264 = New System.Windows.Forms.Button()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.joindre_standard = New System.Windows.Forms.ComboBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.joindre_encoder = New System.Windows.Forms.ComboBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.joindre_dimension_H = New System.Windows.Forms.TextBox()
        Me.joindre_dimension_W = New System.Windows.Forms.TextBox()
        Me.joindre_dimension_h_lbl = New System.Windows.Forms.Label()
        Me.joindre_dimension_w_lbl = New System.Windows.Forms.Label()
        Me.joindre_dimension = New System.Windows.Forms.ComboBox()
        Me.btn_joindre = New System.Windows.Forms.Button()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.HCEncoder_OtherOptions = New System.Windows.Forms.TextBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.HCEncoder_mode = New System.Windows.Forms.ComboBox()
        Me.HCEncoder_VideoBitRateMax = New System.Windows.Forms.ComboBox()
        Me.HCEncoder_VideoBitRate = New System.Windows.Forms.ComboBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.HCEncoder_Dimension_H = New System.Windows.Forms.TextBox()
        Me.HCEncoder_Dimension_W = New System.Windows.Forms.TextBox()
        Me.HCEncoder_dimension_H_lbl = New System.Windows.Forms.Label()
        Me.HCEncoder_dimension_W_lbl = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.HCEncoder_Dimension = New System.Windows.Forms.ComboBox()
        Me.HCEncoder_FrameRate = New System.Windows.Forms.ComboBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.HCEncoder_AudioBitrate = New System.Windows.Forms.ComboBox()
        Me.HCEncoder_AudioCodec = New System.Windows.Forms.ComboBox()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FichierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PréférenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActiverToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StoryboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuitterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EffacerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SélectionnerToutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActiverDésactiverToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MultiplexeurToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerifyMAJToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AProposDeRenvanornetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.LabelProgress = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.GroupBox1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Ffmpeg_mux.SuspendLayout()
        Me.tsMuxerGroup.SuspendLayout()
        Me.Mplex_mux.SuspendLayout()
        CType(Me.Video_Buffer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        CType(Me.x264_modeQP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage9.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.typefichier)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'typefichier
        '
        Me.typefichier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.typefichier.FormattingEnabled = True
        Me.typefichier.Items.AddRange(New Object() {resources.GetString("typefichier.Items"), resources.GetString("typefichier.Items1"), resources.GetString("typefichier.Items2"), resources.GetString("typefichier.Items3"), resources.GetString("typefichier.Items4"), resources.GetString("typefichier.Items5"), resources.GetString("typefichier.Items6"), resources.GetString("typefichier.Items7"), resources.GetString("typefichier.Items8"), resources.GetString("typefichier.Items9"), resources.GetString("typefichier.Items10"), resources.GetString("typefichier.Items11"), resources.GetString("typefichier.Items12")})
        resources.ApplyResources(Me.typefichier, "typefichier")
        Me.typefichier.Name = "typefichier"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Name = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.CheckBoxes = True
        Me.ListView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.LargeImageList = Me.ImageList2
        resources.ApplyResources(Me.ListView1, "ListView1")
        Me.ListView1.Name = "ListView1"
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VisualiserToolStripMenuItem, Me.ToolStripMenuItem2, Me.EffacerToolStripMenuItem1, Me.ToolStripMenuItem4, Me.PARToolStripMenuItem, Me.DARToolStripMenuItem, Me.ToolStripSeparator1, Me.SélectionnerToutToolStripMenuItem1, Me.DésactiverToutToolStripMenuItem, Me.ToolStripSeparator3, Me.InformationsToolStripMenuItem, Me.MiniatureToolStripMenuItem, Me.ExtraireImagesToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'VisualiserToolStripMenuItem
        '
        Me.VisualiserToolStripMenuItem.Image = My.Resources.Resources.viewmag
        Me.VisualiserToolStripMenuItem.Name = "VisualiserToolStripMenuItem"
        resources.ApplyResources(Me.VisualiserToolStripMenuItem, "VisualiserToolStripMenuItem")
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Image = My.Resources.Resources.configure_shortcuts
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        '
        'EffacerToolStripMenuItem1
        '
        Me.EffacerToolStripMenuItem1.Image = My.Resources.Resources.edittrash
        Me.EffacerToolStripMenuItem1.Name = "EffacerToolStripMenuItem1"
        resources.ApplyResources(Me.EffacerToolStripMenuItem1, "EffacerToolStripMenuItem1")
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        resources.ApplyResources(Me.ToolStripMenuItem4, "ToolStripMenuItem4")
        '
        'PARToolStripMenuItem
        '
        Me.PARToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceToolStripMenuItem1, Me.CarréToolStripMenuItem, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripTextBox1})
        Me.PARToolStripMenuItem.Name = "PARToolStripMenuItem"
        resources.ApplyResources(Me.PARToolStripMenuItem, "PARToolStripMenuItem")
        '
        'SourceToolStripMenuItem1
        '
        Me.SourceToolStripMenuItem1.Name = "SourceToolStripMenuItem1"
        resources.ApplyResources(Me.SourceToolStripMenuItem1, "SourceToolStripMenuItem1")
        '
        'CarréToolStripMenuItem
        '
        Me.CarréToolStripMenuItem.Name = "CarréToolStripMenuItem"
        resources.ApplyResources(Me.CarréToolStripMenuItem, "CarréToolStripMenuItem")
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        resources.ApplyResources(Me.ToolStripMenuItem5, "ToolStripMenuItem5")
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        resources.ApplyResources(Me.ToolStripMenuItem6, "ToolStripMenuItem6")
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        resources.ApplyResources(Me.ToolStripTextBox1, "ToolStripTextBox1")
        '
        'DARToolStripMenuItem
        '
        Me.DARToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceToolStripMenuItem, Me.DAR43ToolStripMenuItem, Me.DAR169ToolStripMenuItem, Me.ToolStripMenuItem7})
        Me.DARToolStripMenuItem.Name = "DARToolStripMenuItem"
        resources.ApplyResources(Me.DARToolStripMenuItem, "DARToolStripMenuItem")
        '
        'SourceToolStripMenuItem
        '
        Me.SourceToolStripMenuItem.Name = "SourceToolStripMenuItem"
        resources.ApplyResources(Me.SourceToolStripMenuItem, "SourceToolStripMenuItem")
        '
        'DAR43ToolStripMenuItem
        '
        Me.DAR43ToolStripMenuItem.Name = "DAR43ToolStripMenuItem"
        resources.ApplyResources(Me.DAR43ToolStripMenuItem, "DAR43ToolStripMenuItem")
        '
        'DAR169ToolStripMenuItem
        '
        Me.DAR169ToolStripMenuItem.Name = "DAR169ToolStripMenuItem"
        resources.ApplyResources(Me.DAR169ToolStripMenuItem, "DAR169ToolStripMenuItem")
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        resources.ApplyResources(Me.ToolStripMenuItem7, "ToolStripMenuItem7")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'SélectionnerToutToolStripMenuItem1
        '
        Me.SélectionnerToutToolStripMenuItem1.Name = "SélectionnerToutToolStripMenuItem1"
        resources.ApplyResources(Me.SélectionnerToutToolStripMenuItem1, "SélectionnerToutToolStripMenuItem1")
        '
        'DésactiverToutToolStripMenuItem
        '
        Me.DésactiverToutToolStripMenuItem.Name = "DésactiverToutToolStripMenuItem"
        resources.ApplyResources(Me.DésactiverToutToolStripMenuItem, "DésactiverToutToolStripMenuItem")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'InformationsToolStripMenuItem
        '
        Me.InformationsToolStripMenuItem.Image = My.Resources.Resources.documentinfo
        Me.InformationsToolStripMenuItem.Name = "InformationsToolStripMenuItem"
        resources.ApplyResources(Me.InformationsToolStripMenuItem, "InformationsToolStripMenuItem")
        '
        'MiniatureToolStripMenuItem
        '
        Me.MiniatureToolStripMenuItem.Name = "MiniatureToolStripMenuItem"
        resources.ApplyResources(Me.MiniatureToolStripMenuItem, "MiniatureToolStripMenuItem")
        '
        'ExtraireImagesToolStripMenuItem
        '
        Me.ExtraireImagesToolStripMenuItem.Name = "ExtraireImagesToolStripMenuItem"
        resources.ApplyResources(Me.ExtraireImagesToolStripMenuItem, "ExtraireImagesToolStripMenuItem")
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.ImageList2, "ImageList2")
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.ImageList1, "ImageList1")
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.InfoLbl1)
        Me.GroupBox2.Controls.Add(Me.InfoLbl13)
        Me.GroupBox2.Controls.Add(Me.InfoLbl12)
        Me.GroupBox2.Controls.Add(Me.InfoLbl11)
        Me.GroupBox2.Controls.Add(Me.InfoLbl10)
        Me.GroupBox2.Controls.Add(Me.InfoLbl9)
        Me.GroupBox2.Controls.Add(Me.InfoLbl8)
        Me.GroupBox2.Controls.Add(Me.InfoLbl7)
        Me.GroupBox2.Controls.Add(Me.InfoLbl6)
        Me.GroupBox2.Controls.Add(Me.InfoLbl5)
        Me.GroupBox2.Controls.Add(Me.InfoLbl4)
        Me.GroupBox2.Controls.Add(Me.InfoLbl3)
        Me.GroupBox2.Controls.Add(Me.InfoLbl2)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'InfoLbl1
        '
        Me.InfoLbl1.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.InfoLbl1, "InfoLbl1")
        Me.InfoLbl1.Name = "InfoLbl1"
        Me.InfoLbl1.ReadOnly = True
        '
        'InfoLbl13
        '
        resources.ApplyResources(Me.InfoLbl13, "InfoLbl13")
        Me.InfoLbl13.Name = "InfoLbl13"
        '
        'InfoLbl12
        '
        resources.ApplyResources(Me.InfoLbl12, "InfoLbl12")
        Me.InfoLbl12.Name = "InfoLbl12"
        '
        'InfoLbl11
        '
        resources.ApplyResources(Me.InfoLbl11, "InfoLbl11")
        Me.InfoLbl11.Name = "InfoLbl11"
        '
        'InfoLbl10
        '
        resources.ApplyResources(Me.InfoLbl10, "InfoLbl10")
        Me.InfoLbl10.Name = "InfoLbl10"
        '
        'InfoLbl9
        '
        resources.ApplyResources(Me.InfoLbl9, "InfoLbl9")
        Me.InfoLbl9.Name = "InfoLbl9"
        '
        'InfoLbl8
        '
        resources.ApplyResources(Me.InfoLbl8, "InfoLbl8")
        Me.InfoLbl8.Name = "InfoLbl8"
        '
        'InfoLbl7
        '
        resources.ApplyResources(Me.InfoLbl7, "InfoLbl7")
        Me.InfoLbl7.Name = "InfoLbl7"
        '
        'InfoLbl6
        '
        resources.ApplyResources(Me.InfoLbl6, "InfoLbl6")
        Me.InfoLbl6.Name = "InfoLbl6"
        '
        'InfoLbl5
        '
        resources.ApplyResources(Me.InfoLbl5, "InfoLbl5")
        Me.InfoLbl5.Name = "InfoLbl5"
        '
        'InfoLbl4
        '
        resources.ApplyResources(Me.InfoLbl4, "InfoLbl4")
        Me.InfoLbl4.Name = "InfoLbl4"
        '
        'InfoLbl3
        '
        resources.ApplyResources(Me.InfoLbl3, "InfoLbl3")
        Me.InfoLbl3.Name = "InfoLbl3"
        '
        'InfoLbl2
        '
        resources.ApplyResources(Me.InfoLbl2, "InfoLbl2")
        Me.InfoLbl2.Name = "InfoLbl2"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        Me.ToolTip1.SetToolTip(Me.Label19, resources.GetString("Label19.ToolTip"))
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Modele)
        Me.GroupBox3.Controls.Add(Me.Categorie)
        Me.GroupBox3.Controls.Add(Me.GroupBox6)
        Me.GroupBox3.Controls.Add(Me.GroupBox5)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Modele
        '
        Me.Modele.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Modele.FormattingEnabled = True
        resources.ApplyResources(Me.Modele, "Modele")
        Me.Modele.Name = "Modele"
        '
        'Categorie
        '
        Me.Categorie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Categorie.FormattingEnabled = True
        Me.Categorie.Items.AddRange(New Object() {resources.GetString("Categorie.Items"), resources.GetString("Categorie.Items1"), resources.GetString("Categorie.Items2"), resources.GetString("Categorie.Items3"), resources.GetString("Categorie.Items4"), resources.GetString("Categorie.Items5"), resources.GetString("Categorie.Items6")})
        resources.ApplyResources(Me.Categorie, "Categorie")
        Me.Categorie.Name = "Categorie"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label11)
        Me.GroupBox6.Controls.Add(Me.Extension)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Extension
        '
        Me.Extension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Extension.FormattingEnabled = True
        Me.Extension.Items.AddRange(New Object() {resources.GetString("Extension.Items"), resources.GetString("Extension.Items1"), resources.GetString("Extension.Items2"), resources.GetString("Extension.Items3"), resources.GetString("Extension.Items4"), resources.GetString("Extension.Items5"), resources.GetString("Extension.Items6"), resources.GetString("Extension.Items7"), resources.GetString("Extension.Items8"), resources.GetString("Extension.Items9"), resources.GetString("Extension.Items10")})
        resources.ApplyResources(Me.Extension, "Extension")
        Me.Extension.Name = "Extension"
        '
        'GroupBox5
        '
        Me.GroupBox5.ContextMenuStrip = Me.ContextMenuStrip2
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.Label8)
        Me.GroupBox5.Controls.Add(Me.Bitrate_Audio)
        Me.GroupBox5.Controls.Add(Me.Sample_Rate)
        Me.GroupBox5.Controls.Add(Me.Codec_Audio)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DéfinirParamètresAutomatiquesToolStripMenuItem, Me.ToolStripMenuItem3, Me.DéfinirSurToutSurAutomatiqueToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        resources.ApplyResources(Me.ContextMenuStrip2, "ContextMenuStrip2")
        '
        'DéfinirParamètresAutomatiquesToolStripMenuItem
        '
        Me.DéfinirParamètresAutomatiquesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VideoToolStripMenuItem, Me.AudioToolStripMenuItem, Me.VideoAudioToolStripMenuItem})
        Me.DéfinirParamètresAutomatiquesToolStripMenuItem.Name = "DéfinirParamètresAutomatiquesToolStripMenuItem"
        resources.ApplyResources(Me.DéfinirParamètresAutomatiquesToolStripMenuItem, "DéfinirParamètresAutomatiquesToolStripMenuItem")
        '
        'VideoToolStripMenuItem
        '
        Me.VideoToolStripMenuItem.Name = "VideoToolStripMenuItem"
        resources.ApplyResources(Me.VideoToolStripMenuItem, "VideoToolStripMenuItem")
        '
        'AudioToolStripMenuItem
        '
        Me.AudioToolStripMenuItem.Name = "AudioToolStripMenuItem"
        resources.ApplyResources(Me.AudioToolStripMenuItem, "AudioToolStripMenuItem")
        '
        'VideoAudioToolStripMenuItem
        '
        Me.VideoAudioToolStripMenuItem.Name = "VideoAudioToolStripMenuItem"
        resources.ApplyResources(Me.VideoAudioToolStripMenuItem, "VideoAudioToolStripMenuItem")
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        resources.ApplyResources(Me.ToolStripMenuItem3, "ToolStripMenuItem3")
        '
        'DéfinirSurToutSurAutomatiqueToolStripMenuItem
        '
        Me.DéfinirSurToutSurAutomatiqueToolStripMenuItem.Name = "DéfinirSurToutSurAutomatiqueToolStripMenuItem"
        resources.ApplyResources(Me.DéfinirSurToutSurAutomatiqueToolStripMenuItem, "DéfinirSurToutSurAutomatiqueToolStripMenuItem")
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Bitrate_Audio
        '
        Me.Bitrate_Audio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Bitrate_Audio.FormattingEnabled = True
        Me.Bitrate_Audio.Items.AddRange(New Object() {resources.GetString("Bitrate_Audio.Items"), resources.GetString("Bitrate_Audio.Items1"), resources.GetString("Bitrate_Audio.Items2"), resources.GetString("Bitrate_Audio.Items3"), resources.GetString("Bitrate_Audio.Items4"), resources.GetString("Bitrate_Audio.Items5"), resources.GetString("Bitrate_Audio.Items6"), resources.GetString("Bitrate_Audio.Items7"), resources.GetString("Bitrate_Audio.Items8"), resources.GetString("Bitrate_Audio.Items9"), resources.GetString("Bitrate_Audio.Items10"), resources.GetString("Bitrate_Audio.Items11"), resources.GetString("Bitrate_Audio.Items12"), resources.GetString("Bitrate_Audio.Items13"), resources.GetString("Bitrate_Audio.Items14"), resources.GetString("Bitrate_Audio.Items15"), resources.GetString("Bitrate_Audio.Items16"), resources.GetString("Bitrate_Audio.Items17"), resources.GetString("Bitrate_Audio.Items18")})
        resources.ApplyResources(Me.Bitrate_Audio, "Bitrate_Audio")
        Me.Bitrate_Audio.Name = "Bitrate_Audio"
        '
        'Sample_Rate
        '
        Me.Sample_Rate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Sample_Rate.FormattingEnabled = True
        Me.Sample_Rate.Items.AddRange(New Object() {resources.GetString("Sample_Rate.Items"), resources.GetString("Sample_Rate.Items1"), resources.GetString("Sample_Rate.Items2"), resources.GetString("Sample_Rate.Items3"), resources.GetString("Sample_Rate.Items4"), resources.GetString("Sample_Rate.Items5"), resources.GetString("Sample_Rate.Items6"), resources.GetString("Sample_Rate.Items7"), resources.GetString("Sample_Rate.Items8")})
        resources.ApplyResources(Me.Sample_Rate, "Sample_Rate")
        Me.Sample_Rate.Name = "Sample_Rate"
        '
        'Codec_Audio
        '
        Me.Codec_Audio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Codec_Audio.FormattingEnabled = True
        Me.Codec_Audio.Items.AddRange(New Object() {resources.GetString("Codec_Audio.Items"), resources.GetString("Codec_Audio.Items1"), resources.GetString("Codec_Audio.Items2"), resources.GetString("Codec_Audio.Items3"), resources.GetString("Codec_Audio.Items4"), resources.GetString("Codec_Audio.Items5"), resources.GetString("Codec_Audio.Items6")})
        resources.ApplyResources(Me.Codec_Audio, "Codec_Audio")
        Me.Codec_Audio.Name = "Codec_Audio"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'GroupBox4
        '
        Me.GroupBox4.ContextMenuStrip = Me.ContextMenuStrip2
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Aspect_Ratio)
        Me.GroupBox4.Controls.Add(Me.Framerate)
        Me.GroupBox4.Controls.Add(Me.Bitrate_video)
        Me.GroupBox4.Controls.Add(Me.Resolution)
        Me.GroupBox4.Controls.Add(Me.Codec_Video)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Aspect_Ratio
        '
        Me.Aspect_Ratio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Aspect_Ratio.FormattingEnabled = True
        Me.Aspect_Ratio.Items.AddRange(New Object() {resources.GetString("Aspect_Ratio.Items"), resources.GetString("Aspect_Ratio.Items1"), resources.GetString("Aspect_Ratio.Items2")})
        resources.ApplyResources(Me.Aspect_Ratio, "Aspect_Ratio")
        Me.Aspect_Ratio.Name = "Aspect_Ratio"
        '
        'Framerate
        '
        Me.Framerate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Framerate.FormattingEnabled = True
        Me.Framerate.Items.AddRange(New Object() {resources.GetString("Framerate.Items"), resources.GetString("Framerate.Items1"), resources.GetString("Framerate.Items2")})
        resources.ApplyResources(Me.Framerate, "Framerate")
        Me.Framerate.Name = "Framerate"
        '
        'Bitrate_video
        '
        Me.Bitrate_video.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Bitrate_video.FormattingEnabled = True
        Me.Bitrate_video.Items.AddRange(New Object() {resources.GetString("Bitrate_video.Items"), resources.GetString("Bitrate_video.Items1"), resources.GetString("Bitrate_video.Items2"), resources.GetString("Bitrate_video.Items3"), resources.GetString("Bitrate_video.Items4"), resources.GetString("Bitrate_video.Items5"), resources.GetString("Bitrate_video.Items6"), resources.GetString("Bitrate_video.Items7"), resources.GetString("Bitrate_video.Items8"), resources.GetString("Bitrate_video.Items9"), resources.GetString("Bitrate_video.Items10"), resources.GetString("Bitrate_video.Items11"), resources.GetString("Bitrate_video.Items12"), resources.GetString("Bitrate_video.Items13"), resources.GetString("Bitrate_video.Items14"), resources.GetString("Bitrate_video.Items15"), resources.GetString("Bitrate_video.Items16"), resources.GetString("Bitrate_video.Items17"), resources.GetString("Bitrate_video.Items18"), resources.GetString("Bitrate_video.Items19"), resources.GetString("Bitrate_video.Items20"), resources.GetString("Bitrate_video.Items21")})
        resources.ApplyResources(Me.Bitrate_video, "Bitrate_video")
        Me.Bitrate_video.Name = "Bitrate_video"
        '
        'Resolution
        '
        Me.Resolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Resolution.FormattingEnabled = True
        Me.Resolution.Items.AddRange(New Object() {resources.GetString("Resolution.Items"), resources.GetString("Resolution.Items1"), resources.GetString("Resolution.Items2"), resources.GetString("Resolution.Items3"), resources.GetString("Resolution.Items4"), resources.GetString("Resolution.Items5"), resources.GetString("Resolution.Items6"), resources.GetString("Resolution.Items7"), resources.GetString("Resolution.Items8"), resources.GetString("Resolution.Items9")})
        resources.ApplyResources(Me.Resolution, "Resolution")
        Me.Resolution.Name = "Resolution"
        '
        'Codec_Video
        '
        Me.Codec_Video.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Codec_Video.FormattingEnabled = True
        Me.Codec_Video.Items.AddRange(New Object() {resources.GetString("Codec_Video.Items"), resources.GetString("Codec_Video.Items1"), resources.GetString("Codec_Video.Items2"), resources.GetString("Codec_Video.Items3"), resources.GetString("Codec_Video.Items4"), resources.GetString("Codec_Video.Items5"), resources.GetString("Codec_Video.Items6"), resources.GetString("Codec_Video.Items7"), resources.GetString("Codec_Video.Items8"), resources.GetString("Codec_Video.Items9"), resources.GetString("Codec_Video.Items10"), resources.GetString("Codec_Video.Items11"), resources.GetString("Codec_Video.Items12")})
        resources.ApplyResources(Me.Codec_Video, "Codec_Video")
        Me.Codec_Video.Name = "Codec_Video"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.Controls.Add(Me.TabPage10)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.CheckBox1)
        Me.TabPage1.Controls.Add(Me.Button11)
        Me.TabPage1.Controls.Add(Me.Button5)
        Me.TabPage1.Controls.Add(Me.Button4)
        Me.TabPage1.Controls.Add(Me.Mask_dir)
        Me.TabPage1.Controls.Add(Me.mask_file)
        Me.TabPage1.Controls.Add(Me.PathDest)
        Me.TabPage1.Controls.Add(Me.Label36)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.Label13)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button11
        '
        resources.ApplyResources(Me.Button11, "Button11")
        Me.Button11.Name = "Button11"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button5
        '
        resources.ApplyResources(Me.Button5, "Button5")
        Me.Button5.Name = "Button5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Name = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Mask_dir
        '
        Me.Mask_dir.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("Mask_dir.AutoCompleteCustomSource"), resources.GetString("Mask_dir.AutoCompleteCustomSource1"), resources.GetString("Mask_dir.AutoCompleteCustomSource2"), resources.GetString("Mask_dir.AutoCompleteCustomSource3"), resources.GetString("Mask_dir.AutoCompleteCustomSource4"), resources.GetString("Mask_dir.AutoCompleteCustomSource5")})
        Me.Mask_dir.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.Mask_dir.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        resources.ApplyResources(Me.Mask_dir, "Mask_dir")
        Me.Mask_dir.Name = "Mask_dir"
        '
        'mask_file
        '
        Me.mask_file.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("mask_file.AutoCompleteCustomSource"), resources.GetString("mask_file.AutoCompleteCustomSource1"), resources.GetString("mask_file.AutoCompleteCustomSource2"), resources.GetString("mask_file.AutoCompleteCustomSource3"), resources.GetString("mask_file.AutoCompleteCustomSource4")})
        Me.mask_file.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.mask_file.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        resources.ApplyResources(Me.mask_file, "mask_file")
        Me.mask_file.Name = "mask_file"
        '
        'PathDest
        '
        resources.ApplyResources(Me.PathDest, "PathDest")
        Me.PathDest.Name = "PathDest"
        Me.PathDest.ReadOnly = True
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label76)
        Me.TabPage3.Controls.Add(Me.ComboBox1)
        Me.TabPage3.Controls.Add(Me.Button6)
        Me.TabPage3.Controls.Add(Me.otherparam)
        Me.TabPage3.Controls.Add(Me.Label27)
        Me.TabPage3.Controls.Add(Me.ResizeMethod)
        Me.TabPage3.Controls.Add(Me.Mode2pass)
        Me.TabPage3.Controls.Add(Me.Label28)
        Me.TabPage3.Controls.Add(Me.DeInterlace)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label76
        '
        resources.ApplyResources(Me.Label76, "Label76")
        Me.Label76.Name = "Label76"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {resources.GetString("ComboBox1.Items"), resources.GetString("ComboBox1.Items1"), resources.GetString("ComboBox1.Items2"), resources.GetString("ComboBox1.Items3")})
        resources.ApplyResources(Me.ComboBox1, "ComboBox1")
        Me.ComboBox1.Name = "ComboBox1"
        '
        'Button6
        '
        Me.Button6.Image = My.Resources.Resources.save_all
        resources.ApplyResources(Me.Button6, "Button6")
        Me.Button6.Name = "Button6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'otherparam
        '
        resources.ApplyResources(Me.otherparam, "otherparam")
        Me.otherparam.Name = "otherparam"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'ResizeMethod
        '
        Me.ResizeMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ResizeMethod.FormattingEnabled = True
        Me.ResizeMethod.Items.AddRange(New Object() {resources.GetString("ResizeMethod.Items"), resources.GetString("ResizeMethod.Items1"), resources.GetString("ResizeMethod.Items2"), resources.GetString("ResizeMethod.Items3"), resources.GetString("ResizeMethod.Items4"), resources.GetString("ResizeMethod.Items5"), resources.GetString("ResizeMethod.Items6"), resources.GetString("ResizeMethod.Items7"), resources.GetString("ResizeMethod.Items8"), resources.GetString("ResizeMethod.Items9"), resources.GetString("ResizeMethod.Items10")})
        resources.ApplyResources(Me.ResizeMethod, "ResizeMethod")
        Me.ResizeMethod.Name = "ResizeMethod"
        '
        'Mode2pass
        '
        resources.ApplyResources(Me.Mode2pass, "Mode2pass")
        Me.Mode2pass.Name = "Mode2pass"
        Me.Mode2pass.UseVisualStyleBackColor = True
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'DeInterlace
        '
        resources.ApplyResources(Me.DeInterlace, "DeInterlace")
        Me.DeInterlace.Name = "DeInterlace"
        Me.DeInterlace.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Ffmpeg_mux)
        Me.TabPage4.Controls.Add(Me.tsMuxerGroup)
        Me.TabPage4.Controls.Add(Me.Mplex_mux)
        Me.TabPage4.Controls.Add(Me.GroupBox7)
        Me.TabPage4.Controls.Add(Me.Label74)
        Me.TabPage4.Controls.Add(Me.Button14)
        Me.TabPage4.Controls.Add(Me.Button13)
        Me.TabPage4.Controls.Add(Me.Button19)
        Me.TabPage4.Controls.Add(Me.Button12)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Ffmpeg_mux
        '
        Me.Ffmpeg_mux.Controls.Add(Me.Label69)
        Me.Ffmpeg_mux.Controls.Add(Me.Ffmpeg_mux_audio)
        Me.Ffmpeg_mux.Controls.Add(Me.Label71)
        Me.Ffmpeg_mux.Controls.Add(Me.Ffmpeg_mux_DAR)
        Me.Ffmpeg_mux.Controls.Add(Me.Label70)
        Me.Ffmpeg_mux.Controls.Add(Me.Ffmpeg_mux_Mode)
        resources.ApplyResources(Me.Ffmpeg_mux, "Ffmpeg_mux")
        Me.Ffmpeg_mux.Name = "Ffmpeg_mux"
        Me.Ffmpeg_mux.TabStop = False
        '
        'Label69
        '
        resources.ApplyResources(Me.Label69, "Label69")
        Me.Label69.Name = "Label69"
        '
        'Ffmpeg_mux_audio
        '
        Me.Ffmpeg_mux_audio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Ffmpeg_mux_audio.FormattingEnabled = True
        Me.Ffmpeg_mux_audio.Items.AddRange(New Object() {resources.GetString("Ffmpeg_mux_audio.Items"), resources.GetString("Ffmpeg_mux_audio.Items1"), resources.GetString("Ffmpeg_mux_audio.Items2")})
        resources.ApplyResources(Me.Ffmpeg_mux_audio, "Ffmpeg_mux_audio")
        Me.Ffmpeg_mux_audio.Name = "Ffmpeg_mux_audio"
        '
        'Label71
        '
        resources.ApplyResources(Me.Label71, "Label71")
        Me.Label71.Name = "Label71"
        '
        'Ffmpeg_mux_DAR
        '
        Me.Ffmpeg_mux_DAR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Ffmpeg_mux_DAR.FormattingEnabled = True
        Me.Ffmpeg_mux_DAR.Items.AddRange(New Object() {resources.GetString("Ffmpeg_mux_DAR.Items"), resources.GetString("Ffmpeg_mux_DAR.Items1"), resources.GetString("Ffmpeg_mux_DAR.Items2")})
        resources.ApplyResources(Me.Ffmpeg_mux_DAR, "Ffmpeg_mux_DAR")
        Me.Ffmpeg_mux_DAR.Name = "Ffmpeg_mux_DAR"
        '
        'Label70
        '
        resources.ApplyResources(Me.Label70, "Label70")
        Me.Label70.Name = "Label70"
        '
        'Ffmpeg_mux_Mode
        '
        Me.Ffmpeg_mux_Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Ffmpeg_mux_Mode.FormattingEnabled = True
        Me.Ffmpeg_mux_Mode.Items.AddRange(New Object() {resources.GetString("Ffmpeg_mux_Mode.Items"), resources.GetString("Ffmpeg_mux_Mode.Items1"), resources.GetString("Ffmpeg_mux_Mode.Items2"), resources.GetString("Ffmpeg_mux_Mode.Items3")})
        resources.ApplyResources(Me.Ffmpeg_mux_Mode, "Ffmpeg_mux_Mode")
        Me.Ffmpeg_mux_Mode.Name = "Ffmpeg_mux_Mode"
        '
        'tsMuxerGroup
        '
        Me.tsMuxerGroup.Controls.Add(Me.Label78)
        Me.tsMuxerGroup.Controls.Add(Me.tsMuxer_Container)
        resources.ApplyResources(Me.tsMuxerGroup, "tsMuxerGroup")
        Me.tsMuxerGroup.Name = "tsMuxerGroup"
        Me.tsMuxerGroup.TabStop = False
        '
        'Label78
        '
        resources.ApplyResources(Me.Label78, "Label78")
        Me.Label78.Name = "Label78"
        '
        'tsMuxer_Container
        '
        Me.tsMuxer_Container.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tsMuxer_Container.FormattingEnabled = True
        Me.tsMuxer_Container.Items.AddRange(New Object() {resources.GetString("tsMuxer_Container.Items"), resources.GetString("tsMuxer_Container.Items1")})
        resources.ApplyResources(Me.tsMuxer_Container, "tsMuxer_Container")
        Me.tsMuxer_Container.Name = "tsMuxer_Container"
        '
        'Mplex_mux
        '
        Me.Mplex_mux.Controls.Add(Me.Mplex_Format)
        Me.Mplex_mux.Controls.Add(Me.Label39)
        Me.Mplex_mux.Controls.Add(Me.Label40)
        Me.Mplex_mux.Controls.Add(Me.Video_Buffer)
        Me.Mplex_mux.Controls.Add(Me.DelayCheck)
        resources.ApplyResources(Me.Mplex_mux, "Mplex_mux")
        Me.Mplex_mux.Name = "Mplex_mux"
        Me.Mplex_mux.TabStop = False
        '
        'Mplex_Format
        '
        Me.Mplex_Format.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Mplex_Format.FormattingEnabled = True
        Me.Mplex_Format.Items.AddRange(New Object() {resources.GetString("Mplex_Format.Items"), resources.GetString("Mplex_Format.Items1"), resources.GetString("Mplex_Format.Items2"), resources.GetString("Mplex_Format.Items3")})
        resources.ApplyResources(Me.Mplex_Format, "Mplex_Format")
        Me.Mplex_Format.Name = "Mplex_Format"
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        '
        'Video_Buffer
        '
        resources.ApplyResources(Me.Video_Buffer, "Video_Buffer")
        Me.Video_Buffer.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.Video_Buffer.Name = "Video_Buffer"
        Me.ToolTip1.SetToolTip(Me.Video_Buffer, resources.GetString("Video_Buffer.ToolTip"))
        '
        'DelayCheck
        '
        resources.ApplyResources(Me.DelayCheck, "DelayCheck")
        Me.DelayCheck.Name = "DelayCheck"
        Me.DelayCheck.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label75)
        Me.GroupBox7.Controls.Add(Me.copy_Patchextend)
        Me.GroupBox7.Controls.Add(Me.Label73)
        Me.GroupBox7.Controls.Add(Me.copy_patchAR)
        Me.GroupBox7.Controls.Add(Me.Label72)
        Me.GroupBox7.Controls.Add(Me.Copy_methode)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'Label75
        '
        resources.ApplyResources(Me.Label75, "Label75")
        Me.Label75.Name = "Label75"
        '
        'copy_Patchextend
        '
        Me.copy_Patchextend.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.copy_Patchextend.FormattingEnabled = True
        Me.copy_Patchextend.Items.AddRange(New Object() {resources.GetString("copy_Patchextend.Items"), resources.GetString("copy_Patchextend.Items1")})
        resources.ApplyResources(Me.copy_Patchextend, "copy_Patchextend")
        Me.copy_Patchextend.Name = "copy_Patchextend"
        '
        'Label73
        '
        resources.ApplyResources(Me.Label73, "Label73")
        Me.Label73.Name = "Label73"
        '
        'copy_patchAR
        '
        Me.copy_patchAR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.copy_patchAR.FormattingEnabled = True
        Me.copy_patchAR.Items.AddRange(New Object() {resources.GetString("copy_patchAR.Items"), resources.GetString("copy_patchAR.Items1"), resources.GetString("copy_patchAR.Items2")})
        resources.ApplyResources(Me.copy_patchAR, "copy_patchAR")
        Me.copy_patchAR.Name = "copy_patchAR"
        '
        'Label72
        '
        resources.ApplyResources(Me.Label72, "Label72")
        Me.Label72.Name = "Label72"
        '
        'Copy_methode
        '
        Me.Copy_methode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Copy_methode.FormattingEnabled = True
        Me.Copy_methode.Items.AddRange(New Object() {resources.GetString("Copy_methode.Items"), resources.GetString("Copy_methode.Items1")})
        resources.ApplyResources(Me.Copy_methode, "Copy_methode")
        Me.Copy_methode.Name = "Copy_methode"
        '
        'Label74
        '
        resources.ApplyResources(Me.Label74, "Label74")
        Me.Label74.Name = "Label74"
        '
        'Button14
        '
        Me.Button14.BackColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.Button14, "Button14")
        Me.Button14.Name = "Button14"
        Me.Button14.UseVisualStyleBackColor = False
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.Color.DarkRed
        resources.ApplyResources(Me.Button13, "Button13")
        Me.Button13.Name = "Button13"
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Button19
        '
        Me.Button19.Image = My.Resources.Resources.save_all
        resources.ApplyResources(Me.Button19, "Button19")
        Me.Button19.Name = "Button19"
        Me.ToolTip1.SetToolTip(Me.Button19, resources.GetString("Button19.ToolTip"))
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Image = My.Resources.Resources.save_convert
        resources.ApplyResources(Me.Button12, "Button12")
        Me.Button12.Name = "Button12"
        Me.ToolTip1.SetToolTip(Me.Button12, resources.GetString("Button12.ToolTip"))
        Me.Button12.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Button10)
        Me.TabPage2.Controls.Add(Me.Mask_Subtitle)
        Me.TabPage2.Controls.Add(Me.ISO_Name)
        Me.TabPage2.Controls.Add(Me.Subtitle)
        Me.TabPage2.Controls.Add(Me.MakeISO)
        Me.TabPage2.Controls.Add(Me.BitrateVideoDVD)
        Me.TabPage2.Controls.Add(Me.ARDVD)
        Me.TabPage2.Controls.Add(Me.CodecAudioDVD)
        Me.TabPage2.Controls.Add(Me.H_Subtitle)
        Me.TabPage2.Controls.Add(Me.V_Subtitle)
        Me.TabPage2.Controls.Add(Me.Font_Subtitle)
        Me.TabPage2.Controls.Add(Me.Chapitrage_DVD)
        Me.TabPage2.Controls.Add(Me.BitrateAudioDVD)
        Me.TabPage2.Controls.Add(Me.FormatDVD)
        Me.TabPage2.Controls.Add(Me.Label31)
        Me.TabPage2.Controls.Add(Me.Label30)
        Me.TabPage2.Controls.Add(Me.Label35)
        Me.TabPage2.Controls.Add(Me.Label34)
        Me.TabPage2.Controls.Add(Me.Label33)
        Me.TabPage2.Controls.Add(Me.Label38)
        Me.TabPage2.Controls.Add(Me.Label37)
        Me.TabPage2.Controls.Add(Me.Label32)
        Me.TabPage2.Controls.Add(Me.Label29)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Image = My.Resources.Resources.disque_dvd_64x
        resources.ApplyResources(Me.Button10, "Button10")
        Me.Button10.Name = "Button10"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Mask_Subtitle
        '
        Me.Mask_Subtitle.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("Mask_Subtitle.AutoCompleteCustomSource"), resources.GetString("Mask_Subtitle.AutoCompleteCustomSource1"), resources.GetString("Mask_Subtitle.AutoCompleteCustomSource2"), resources.GetString("Mask_Subtitle.AutoCompleteCustomSource3"), resources.GetString("Mask_Subtitle.AutoCompleteCustomSource4"), resources.GetString("Mask_Subtitle.AutoCompleteCustomSource5"), resources.GetString("Mask_Subtitle.AutoCompleteCustomSource6"), resources.GetString("Mask_Subtitle.AutoCompleteCustomSource7")})
        Me.Mask_Subtitle.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.Mask_Subtitle.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        resources.ApplyResources(Me.Mask_Subtitle, "Mask_Subtitle")
        Me.Mask_Subtitle.Name = "Mask_Subtitle"
        '
        'ISO_Name
        '
        resources.ApplyResources(Me.ISO_Name, "ISO_Name")
        Me.ISO_Name.Name = "ISO_Name"
        '
        'Subtitle
        '
        resources.ApplyResources(Me.Subtitle, "Subtitle")
        Me.Subtitle.Name = "Subtitle"
        Me.Subtitle.UseVisualStyleBackColor = True
        '
        'MakeISO
        '
        resources.ApplyResources(Me.MakeISO, "MakeISO")
        Me.MakeISO.Name = "MakeISO"
        Me.MakeISO.UseVisualStyleBackColor = True
        '
        'BitrateVideoDVD
        '
        Me.BitrateVideoDVD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BitrateVideoDVD.FormattingEnabled = True
        Me.BitrateVideoDVD.Items.AddRange(New Object() {resources.GetString("BitrateVideoDVD.Items"), resources.GetString("BitrateVideoDVD.Items1"), resources.GetString("BitrateVideoDVD.Items2"), resources.GetString("BitrateVideoDVD.Items3"), resources.GetString("BitrateVideoDVD.Items4")})
        resources.ApplyResources(Me.BitrateVideoDVD, "BitrateVideoDVD")
        Me.BitrateVideoDVD.Name = "BitrateVideoDVD"
        '
        'ARDVD
        '
        Me.ARDVD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ARDVD.FormattingEnabled = True
        Me.ARDVD.Items.AddRange(New Object() {resources.GetString("ARDVD.Items"), resources.GetString("ARDVD.Items1")})
        resources.ApplyResources(Me.ARDVD, "ARDVD")
        Me.ARDVD.Name = "ARDVD"
        '
        'CodecAudioDVD
        '
        Me.CodecAudioDVD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CodecAudioDVD.FormattingEnabled = True
        Me.CodecAudioDVD.Items.AddRange(New Object() {resources.GetString("CodecAudioDVD.Items"), resources.GetString("CodecAudioDVD.Items1")})
        resources.ApplyResources(Me.CodecAudioDVD, "CodecAudioDVD")
        Me.CodecAudioDVD.Name = "CodecAudioDVD"
        '
        'H_Subtitle
        '
        Me.H_Subtitle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.H_Subtitle.FormattingEnabled = True
        Me.H_Subtitle.Items.AddRange(New Object() {resources.GetString("H_Subtitle.Items"), resources.GetString("H_Subtitle.Items1"), resources.GetString("H_Subtitle.Items2")})
        resources.ApplyResources(Me.H_Subtitle, "H_Subtitle")
        Me.H_Subtitle.Name = "H_Subtitle"
        '
        'V_Subtitle
        '
        Me.V_Subtitle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.V_Subtitle.FormattingEnabled = True
        Me.V_Subtitle.Items.AddRange(New Object() {resources.GetString("V_Subtitle.Items"), resources.GetString("V_Subtitle.Items1"), resources.GetString("V_Subtitle.Items2")})
        resources.ApplyResources(Me.V_Subtitle, "V_Subtitle")
        Me.V_Subtitle.Name = "V_Subtitle"
        '
        'Font_Subtitle
        '
        Me.Font_Subtitle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Font_Subtitle.FormattingEnabled = True
        resources.ApplyResources(Me.Font_Subtitle, "Font_Subtitle")
        Me.Font_Subtitle.Name = "Font_Subtitle"
        '
        'Chapitrage_DVD
        '
        Me.Chapitrage_DVD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Chapitrage_DVD.FormattingEnabled = True
        Me.Chapitrage_DVD.Items.AddRange(New Object() {resources.GetString("Chapitrage_DVD.Items"), resources.GetString("Chapitrage_DVD.Items1")})
        resources.ApplyResources(Me.Chapitrage_DVD, "Chapitrage_DVD")
        Me.Chapitrage_DVD.Name = "Chapitrage_DVD"
        '
        'BitrateAudioDVD
        '
        Me.BitrateAudioDVD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BitrateAudioDVD.FormattingEnabled = True
        Me.BitrateAudioDVD.Items.AddRange(New Object() {resources.GetString("BitrateAudioDVD.Items"), resources.GetString("BitrateAudioDVD.Items1"), resources.GetString("BitrateAudioDVD.Items2"), resources.GetString("BitrateAudioDVD.Items3"), resources.GetString("BitrateAudioDVD.Items4"), resources.GetString("BitrateAudioDVD.Items5"), resources.GetString("BitrateAudioDVD.Items6"), resources.GetString("BitrateAudioDVD.Items7")})
        resources.ApplyResources(Me.BitrateAudioDVD, "BitrateAudioDVD")
        Me.BitrateAudioDVD.Name = "BitrateAudioDVD"
        '
        'FormatDVD
        '
        Me.FormatDVD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FormatDVD.FormattingEnabled = True
        Me.FormatDVD.Items.AddRange(New Object() {resources.GetString("FormatDVD.Items"), resources.GetString("FormatDVD.Items1")})
        resources.ApplyResources(Me.FormatDVD, "FormatDVD")
        Me.FormatDVD.Name = "FormatDVD"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.DS_Dimension_H)
        Me.TabPage5.Controls.Add(Me.DS_Dimension_W)
        Me.TabPage5.Controls.Add(Me.DS_Dimension)
        Me.TabPage5.Controls.Add(Me.Label43)
        Me.TabPage5.Controls.Add(Me.Label42)
        Me.TabPage5.Controls.Add(Me.DS_nSamplesPerSec)
        Me.TabPage5.Controls.Add(Me.DS_Dimension_H_lbl)
        Me.TabPage5.Controls.Add(Me.DS_Dimension_W_lbl)
        Me.TabPage5.Controls.Add(Me.Label44)
        Me.TabPage5.Controls.Add(Me.Label41)
        Me.TabPage5.Controls.Add(Me.DS_Audio_Codec)
        Me.TabPage5.Controls.Add(Me.DS_Video_Codec)
        Me.TabPage5.Controls.Add(Me.button17)
        Me.TabPage5.Controls.Add(Me.Button16)
        Me.TabPage5.Controls.Add(Me.Button15)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'DS_Dimension_H
        '
        resources.ApplyResources(Me.DS_Dimension_H, "DS_Dimension_H")
        Me.DS_Dimension_H.Name = "DS_Dimension_H"
        '
        'DS_Dimension_W
        '
        resources.ApplyResources(Me.DS_Dimension_W, "DS_Dimension_W")
        Me.DS_Dimension_W.Name = "DS_Dimension_W"
        '
        'DS_Dimension
        '
        Me.DS_Dimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DS_Dimension.FormattingEnabled = True
        Me.DS_Dimension.Items.AddRange(New Object() {resources.GetString("DS_Dimension.Items"), resources.GetString("DS_Dimension.Items1"), resources.GetString("DS_Dimension.Items2"), resources.GetString("DS_Dimension.Items3"), resources.GetString("DS_Dimension.Items4"), resources.GetString("DS_Dimension.Items5")})
        resources.ApplyResources(Me.DS_Dimension, "DS_Dimension")
        Me.DS_Dimension.Name = "DS_Dimension"
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        '
        'Label42
        '
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Name = "Label42"
        '
        'DS_nSamplesPerSec
        '
        Me.DS_nSamplesPerSec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DS_nSamplesPerSec.FormattingEnabled = True
        Me.DS_nSamplesPerSec.Items.AddRange(New Object() {resources.GetString("DS_nSamplesPerSec.Items"), resources.GetString("DS_nSamplesPerSec.Items1"), resources.GetString("DS_nSamplesPerSec.Items2"), resources.GetString("DS_nSamplesPerSec.Items3"), resources.GetString("DS_nSamplesPerSec.Items4"), resources.GetString("DS_nSamplesPerSec.Items5"), resources.GetString("DS_nSamplesPerSec.Items6"), resources.GetString("DS_nSamplesPerSec.Items7"), resources.GetString("DS_nSamplesPerSec.Items8")})
        resources.ApplyResources(Me.DS_nSamplesPerSec, "DS_nSamplesPerSec")
        Me.DS_nSamplesPerSec.Name = "DS_nSamplesPerSec"
        '
        'DS_Dimension_H_lbl
        '
        resources.ApplyResources(Me.DS_Dimension_H_lbl, "DS_Dimension_H_lbl")
        Me.DS_Dimension_H_lbl.Name = "DS_Dimension_H_lbl"
        Me.ToolTip1.SetToolTip(Me.DS_Dimension_H_lbl, resources.GetString("DS_Dimension_H_lbl.ToolTip"))
        '
        'DS_Dimension_W_lbl
        '
        resources.ApplyResources(Me.DS_Dimension_W_lbl, "DS_Dimension_W_lbl")
        Me.DS_Dimension_W_lbl.Name = "DS_Dimension_W_lbl"
        Me.ToolTip1.SetToolTip(Me.DS_Dimension_W_lbl, resources.GetString("DS_Dimension_W_lbl.ToolTip"))
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Name = "Label44"
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Name = "Label41"
        '
        'DS_Audio_Codec
        '
        Me.DS_Audio_Codec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DS_Audio_Codec.FormattingEnabled = True
        resources.ApplyResources(Me.DS_Audio_Codec, "DS_Audio_Codec")
        Me.DS_Audio_Codec.Name = "DS_Audio_Codec"
        '
        'DS_Video_Codec
        '
        Me.DS_Video_Codec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DS_Video_Codec.FormattingEnabled = True
        resources.ApplyResources(Me.DS_Video_Codec, "DS_Video_Codec")
        Me.DS_Video_Codec.Name = "DS_Video_Codec"
        '
        'button17
        '
        resources.ApplyResources(Me.button17, "button17")
        Me.button17.Name = "button17"
        Me.button17.UseVisualStyleBackColor = True
        '
        'Button16
        '
        Me.Button16.Image = My.Resources.Resources.advancedsettings
        resources.ApplyResources(Me.Button16, "Button16")
        Me.Button16.Name = "Button16"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Image = My.Resources.Resources.advancedsettings
        resources.ApplyResources(Me.Button15, "Button15")
        Me.Button15.Name = "Button15"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.QuEnc_VBR)
        Me.TabPage6.Controls.Add(Me.QuEnc_2pass)
        Me.TabPage6.Controls.Add(Me.QuEnc_DetectScene)
        Me.TabPage6.Controls.Add(Me.QuEnc_DeInterlace)
        Me.TabPage6.Controls.Add(Me.Label46)
        Me.TabPage6.Controls.Add(Me.Label47)
        Me.TabPage6.Controls.Add(Me.QuEnc_Audiobitrate)
        Me.TabPage6.Controls.Add(Me.QuEnc_AudioCodec)
        Me.TabPage6.Controls.Add(Me.QuEnc_VideoCodec)
        Me.TabPage6.Controls.Add(Me.Label48)
        Me.TabPage6.Controls.Add(Me.QuEnc_BitrateMax)
        Me.TabPage6.Controls.Add(Me.QuEnc_VideoBitrate)
        Me.TabPage6.Controls.Add(Me.Label50)
        Me.TabPage6.Controls.Add(Me.Label49)
        Me.TabPage6.Controls.Add(Me.QuEnc_Dimension)
        Me.TabPage6.Controls.Add(Me.Label45)
        Me.TabPage6.Controls.Add(Me.GoQuenc)
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'QuEnc_VBR
        '
        resources.ApplyResources(Me.QuEnc_VBR, "QuEnc_VBR")
        Me.QuEnc_VBR.Name = "QuEnc_VBR"
        Me.QuEnc_VBR.UseVisualStyleBackColor = True
        '
        'QuEnc_2pass
        '
        resources.ApplyResources(Me.QuEnc_2pass, "QuEnc_2pass")
        Me.QuEnc_2pass.Name = "QuEnc_2pass"
        Me.QuEnc_2pass.UseVisualStyleBackColor = True
        '
        'QuEnc_DetectScene
        '
        resources.ApplyResources(Me.QuEnc_DetectScene, "QuEnc_DetectScene")
        Me.QuEnc_DetectScene.Name = "QuEnc_DetectScene"
        Me.QuEnc_DetectScene.UseVisualStyleBackColor = True
        '
        'QuEnc_DeInterlace
        '
        resources.ApplyResources(Me.QuEnc_DeInterlace, "QuEnc_DeInterlace")
        Me.QuEnc_DeInterlace.Name = "QuEnc_DeInterlace"
        Me.QuEnc_DeInterlace.UseVisualStyleBackColor = True
        '
        'Label46
        '
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.Name = "Label46"
        '
        'Label47
        '
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.Name = "Label47"
        '
        'QuEnc_Audiobitrate
        '
        Me.QuEnc_Audiobitrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.QuEnc_Audiobitrate.FormattingEnabled = True
        Me.QuEnc_Audiobitrate.Items.AddRange(New Object() {resources.GetString("QuEnc_Audiobitrate.Items"), resources.GetString("QuEnc_Audiobitrate.Items1"), resources.GetString("QuEnc_Audiobitrate.Items2"), resources.GetString("QuEnc_Audiobitrate.Items3"), resources.GetString("QuEnc_Audiobitrate.Items4"), resources.GetString("QuEnc_Audiobitrate.Items5"), resources.GetString("QuEnc_Audiobitrate.Items6"), resources.GetString("QuEnc_Audiobitrate.Items7")})
        resources.ApplyResources(Me.QuEnc_Audiobitrate, "QuEnc_Audiobitrate")
        Me.QuEnc_Audiobitrate.Name = "QuEnc_Audiobitrate"
        '
        'QuEnc_AudioCodec
        '
        Me.QuEnc_AudioCodec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.QuEnc_AudioCodec.FormattingEnabled = True
        Me.QuEnc_AudioCodec.Items.AddRange(New Object() {resources.GetString("QuEnc_AudioCodec.Items"), resources.GetString("QuEnc_AudioCodec.Items1")})
        resources.ApplyResources(Me.QuEnc_AudioCodec, "QuEnc_AudioCodec")
        Me.QuEnc_AudioCodec.Name = "QuEnc_AudioCodec"
        '
        'QuEnc_VideoCodec
        '
        Me.QuEnc_VideoCodec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.QuEnc_VideoCodec.FormattingEnabled = True
        Me.QuEnc_VideoCodec.Items.AddRange(New Object() {resources.GetString("QuEnc_VideoCodec.Items"), resources.GetString("QuEnc_VideoCodec.Items1")})
        resources.ApplyResources(Me.QuEnc_VideoCodec, "QuEnc_VideoCodec")
        Me.QuEnc_VideoCodec.Name = "QuEnc_VideoCodec"
        '
        'Label48
        '
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Name = "Label48"
        '
        'QuEnc_BitrateMax
        '
        Me.QuEnc_BitrateMax.FormattingEnabled = True
        Me.QuEnc_BitrateMax.Items.AddRange(New Object() {resources.GetString("QuEnc_BitrateMax.Items"), resources.GetString("QuEnc_BitrateMax.Items1"), resources.GetString("QuEnc_BitrateMax.Items2"), resources.GetString("QuEnc_BitrateMax.Items3"), resources.GetString("QuEnc_BitrateMax.Items4")})
        resources.ApplyResources(Me.QuEnc_BitrateMax, "QuEnc_BitrateMax")
        Me.QuEnc_BitrateMax.Name = "QuEnc_BitrateMax"
        Me.ToolTip1.SetToolTip(Me.QuEnc_BitrateMax, resources.GetString("QuEnc_BitrateMax.ToolTip"))
        '
        'QuEnc_VideoBitrate
        '
        Me.QuEnc_VideoBitrate.FormattingEnabled = True
        Me.QuEnc_VideoBitrate.Items.AddRange(New Object() {resources.GetString("QuEnc_VideoBitrate.Items"), resources.GetString("QuEnc_VideoBitrate.Items1"), resources.GetString("QuEnc_VideoBitrate.Items2"), resources.GetString("QuEnc_VideoBitrate.Items3"), resources.GetString("QuEnc_VideoBitrate.Items4")})
        resources.ApplyResources(Me.QuEnc_VideoBitrate, "QuEnc_VideoBitrate")
        Me.QuEnc_VideoBitrate.Name = "QuEnc_VideoBitrate"
        '
        'Label50
        '
        resources.ApplyResources(Me.Label50, "Label50")
        Me.Label50.Name = "Label50"
        '
        'Label49
        '
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Name = "Label49"
        '
        'QuEnc_Dimension
        '
        Me.QuEnc_Dimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.QuEnc_Dimension.FormattingEnabled = True
        Me.QuEnc_Dimension.Items.AddRange(New Object() {resources.GetString("QuEnc_Dimension.Items"), resources.GetString("QuEnc_Dimension.Items1"), resources.GetString("QuEnc_Dimension.Items2"), resources.GetString("QuEnc_Dimension.Items3")})
        resources.ApplyResources(Me.QuEnc_Dimension, "QuEnc_Dimension")
        Me.QuEnc_Dimension.Name = "QuEnc_Dimension"
        '
        'Label45
        '
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.Name = "Label45"
        '
        'GoQuenc
        '
        resources.ApplyResources(Me.GoQuenc, "GoQuenc")
        Me.GoQuenc.Name = "GoQuenc"
        Me.GoQuenc.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.VFW_VBitrate)
        Me.TabPage7.Controls.Add(Me.VFW_VBitrate_Lbl)
        Me.TabPage7.Controls.Add(Me.VFW_Audiorate)
        Me.TabPage7.Controls.Add(Me.VFW_2pass)
        Me.TabPage7.Controls.Add(Me.Label55)
        Me.TabPage7.Controls.Add(Me.Label52)
        Me.TabPage7.Controls.Add(Me.Label53)
        Me.TabPage7.Controls.Add(Me.VFW_AudioBitrate)
        Me.TabPage7.Controls.Add(Me.VFW_CodecAudio)
        Me.TabPage7.Controls.Add(Me.VFW_Dimension_H)
        Me.TabPage7.Controls.Add(Me.VFW_Dimension_W)
        Me.TabPage7.Controls.Add(Me.VFW_Dimension)
        Me.TabPage7.Controls.Add(Me.vfw_Dimension_h_lbl)
        Me.TabPage7.Controls.Add(Me.vfw_Dimension_W_lbl)
        Me.TabPage7.Controls.Add(Me.Label54)
        Me.TabPage7.Controls.Add(Me.Label51)
        Me.TabPage7.Controls.Add(Me.VFW_CodecVideo)
        Me.TabPage7.Controls.Add(Me.VFW_CodecSetup)
        Me.TabPage7.Controls.Add(Me.Button18)
        resources.ApplyResources(Me.TabPage7, "TabPage7")
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'VFW_VBitrate
        '
        Me.VFW_VBitrate.FormattingEnabled = True
        Me.VFW_VBitrate.Items.AddRange(New Object() {resources.GetString("VFW_VBitrate.Items"), resources.GetString("VFW_VBitrate.Items1"), resources.GetString("VFW_VBitrate.Items2"), resources.GetString("VFW_VBitrate.Items3"), resources.GetString("VFW_VBitrate.Items4"), resources.GetString("VFW_VBitrate.Items5")})
        resources.ApplyResources(Me.VFW_VBitrate, "VFW_VBitrate")
        Me.VFW_VBitrate.Name = "VFW_VBitrate"
        '
        'VFW_VBitrate_Lbl
        '
        resources.ApplyResources(Me.VFW_VBitrate_Lbl, "VFW_VBitrate_Lbl")
        Me.VFW_VBitrate_Lbl.Name = "VFW_VBitrate_Lbl"
        '
        'VFW_Audiorate
        '
        Me.VFW_Audiorate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VFW_Audiorate.FormattingEnabled = True
        Me.VFW_Audiorate.Items.AddRange(New Object() {resources.GetString("VFW_Audiorate.Items"), resources.GetString("VFW_Audiorate.Items1"), resources.GetString("VFW_Audiorate.Items2"), resources.GetString("VFW_Audiorate.Items3"), resources.GetString("VFW_Audiorate.Items4"), resources.GetString("VFW_Audiorate.Items5"), resources.GetString("VFW_Audiorate.Items6"), resources.GetString("VFW_Audiorate.Items7")})
        resources.ApplyResources(Me.VFW_Audiorate, "VFW_Audiorate")
        Me.VFW_Audiorate.Name = "VFW_Audiorate"
        '
        'VFW_2pass
        '
        resources.ApplyResources(Me.VFW_2pass, "VFW_2pass")
        Me.VFW_2pass.Name = "VFW_2pass"
        Me.VFW_2pass.UseVisualStyleBackColor = True
        '
        'Label55
        '
        resources.ApplyResources(Me.Label55, "Label55")
        Me.Label55.Name = "Label55"
        '
        'Label52
        '
        resources.ApplyResources(Me.Label52, "Label52")
        Me.Label52.Name = "Label52"
        '
        'Label53
        '
        resources.ApplyResources(Me.Label53, "Label53")
        Me.Label53.Name = "Label53"
        '
        'VFW_AudioBitrate
        '
        Me.VFW_AudioBitrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VFW_AudioBitrate.FormattingEnabled = True
        Me.VFW_AudioBitrate.Items.AddRange(New Object() {resources.GetString("VFW_AudioBitrate.Items"), resources.GetString("VFW_AudioBitrate.Items1"), resources.GetString("VFW_AudioBitrate.Items2"), resources.GetString("VFW_AudioBitrate.Items3"), resources.GetString("VFW_AudioBitrate.Items4"), resources.GetString("VFW_AudioBitrate.Items5"), resources.GetString("VFW_AudioBitrate.Items6"), resources.GetString("VFW_AudioBitrate.Items7")})
        resources.ApplyResources(Me.VFW_AudioBitrate, "VFW_AudioBitrate")
        Me.VFW_AudioBitrate.Name = "VFW_AudioBitrate"
        '
        'VFW_CodecAudio
        '
        Me.VFW_CodecAudio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VFW_CodecAudio.FormattingEnabled = True
        Me.VFW_CodecAudio.Items.AddRange(New Object() {resources.GetString("VFW_CodecAudio.Items"), resources.GetString("VFW_CodecAudio.Items1"), resources.GetString("VFW_CodecAudio.Items2")})
        resources.ApplyResources(Me.VFW_CodecAudio, "VFW_CodecAudio")
        Me.VFW_CodecAudio.Name = "VFW_CodecAudio"
        '
        'VFW_Dimension_H
        '
        resources.ApplyResources(Me.VFW_Dimension_H, "VFW_Dimension_H")
        Me.VFW_Dimension_H.Name = "VFW_Dimension_H"
        '
        'VFW_Dimension_W
        '
        resources.ApplyResources(Me.VFW_Dimension_W, "VFW_Dimension_W")
        Me.VFW_Dimension_W.Name = "VFW_Dimension_W"
        '
        'VFW_Dimension
        '
        Me.VFW_Dimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VFW_Dimension.FormattingEnabled = True
        Me.VFW_Dimension.Items.AddRange(New Object() {resources.GetString("VFW_Dimension.Items"), resources.GetString("VFW_Dimension.Items1"), resources.GetString("VFW_Dimension.Items2"), resources.GetString("VFW_Dimension.Items3"), resources.GetString("VFW_Dimension.Items4"), resources.GetString("VFW_Dimension.Items5")})
        resources.ApplyResources(Me.VFW_Dimension, "VFW_Dimension")
        Me.VFW_Dimension.Name = "VFW_Dimension"
        '
        'vfw_Dimension_h_lbl
        '
        resources.ApplyResources(Me.vfw_Dimension_h_lbl, "vfw_Dimension_h_lbl")
        Me.vfw_Dimension_h_lbl.Name = "vfw_Dimension_h_lbl"
        Me.ToolTip1.SetToolTip(Me.vfw_Dimension_h_lbl, resources.GetString("vfw_Dimension_h_lbl.ToolTip"))
        '
        'vfw_Dimension_W_lbl
        '
        resources.ApplyResources(Me.vfw_Dimension_W_lbl, "vfw_Dimension_W_lbl")
        Me.vfw_Dimension_W_lbl.Name = "vfw_Dimension_W_lbl"
        Me.ToolTip1.SetToolTip(Me.vfw_Dimension_W_lbl, resources.GetString("vfw_Dimension_W_lbl.ToolTip"))
        '
        'Label54
        '
        resources.ApplyResources(Me.Label54, "Label54")
        Me.Label54.Name = "Label54"
        '
        'Label51
        '
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        '
        'VFW_CodecVideo
        '
        Me.VFW_CodecVideo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VFW_CodecVideo.FormattingEnabled = True
        resources.ApplyResources(Me.VFW_CodecVideo, "VFW_CodecVideo")
        Me.VFW_CodecVideo.Name = "VFW_CodecVideo"
        '
        'VFW_CodecSetup
        '
        Me.VFW_CodecSetup.Image = My.Resources.Resources.advancedsettings
        resources.ApplyResources(Me.VFW_CodecSetup, "VFW_CodecSetup")
        Me.VFW_CodecSetup.Name = "VFW_CodecSetup"
        Me.VFW_CodecSetup.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.Image = My.Resources.Resources.Vdub
        resources.ApplyResources(Me.Button18, "Button18")
        Me.Button18.Name = "Button18"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.x264_VideoBitrate_lbl)
        Me.TabPage8.Controls.Add(Me.x264_Filesize)
        Me.TabPage8.Controls.Add(Me.x264_OtherOptions)
        Me.TabPage8.Controls.Add(Me.Label65)
        Me.TabPage8.Controls.Add(Me.Label64)
        Me.TabPage8.Controls.Add(Me.x264_Device)
        Me.TabPage8.Controls.Add(Me.Label63)
        Me.TabPage8.Controls.Add(Me.x264_Profile)
        Me.TabPage8.Controls.Add(Me.x264_ModeQP_lbl)
        Me.TabPage8.Controls.Add(Me.Label56)
        Me.TabPage8.Controls.Add(Me.x264_modeQP)
        Me.TabPage8.Controls.Add(Me.x264_mode)
        Me.TabPage8.Controls.Add(Me.Label62)
        Me.TabPage8.Controls.Add(Me.Label61)
        Me.TabPage8.Controls.Add(Me.x264_preset)
        Me.TabPage8.Controls.Add(Me.x264_tune)
        Me.TabPage8.Controls.Add(Me.x264_VideoBitrate)
        Me.TabPage8.Controls.Add(Me.x264_FrameRate)
        Me.TabPage8.Controls.Add(Me.Label57)
        Me.TabPage8.Controls.Add(Me.Label59)
        Me.TabPage8.Controls.Add(Me.Label60)
        Me.TabPage8.Controls.Add(Me.x264_AudioBitrate)
        Me.TabPage8.Controls.Add(Me.x264_AudioCodec)
        Me.TabPage8.Controls.Add(Me.Label58)
        Me.TabPage8.Controls.Add(Me.x264_dimension_H)
        Me.TabPage8.Controls.Add(Me.x264_dimension_W)
        Me.TabPage8.Controls.Add(Me.x264_dimension_H_lbl)
        Me.TabPage8.Controls.Add(Me.x264_dimension_W_lbl)
        Me.TabPage8.Controls.Add(Me.x264_dimension)
        Me.TabPage8.Controls.Add(Me.bt_Convert_x264)
        resources.ApplyResources(Me.TabPage8, "TabPage8")
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'x264_VideoBitrate_lbl
        '
        resources.ApplyResources(Me.x264_VideoBitrate_lbl, "x264_VideoBitrate_lbl")
        Me.x264_VideoBitrate_lbl.Name = "x264_VideoBitrate_lbl"
        Me.x264_VideoBitrate_lbl.TabStop = True
        Me.ToolTip1.SetToolTip(Me.x264_VideoBitrate_lbl, resources.GetString("x264_VideoBitrate_lbl.ToolTip"))
        '
        'x264_Filesize
        '
        resources.ApplyResources(Me.x264_Filesize, "x264_Filesize")
        Me.x264_Filesize.Name = "x264_Filesize"
        '
        'x264_OtherOptions
        '
        resources.ApplyResources(Me.x264_OtherOptions, "x264_OtherOptions")
        Me.x264_OtherOptions.Name = "x264_OtherOptions"
        '
        'Label65
        '
        resources.ApplyResources(Me.Label65, "Label65")
        Me.Label65.Name = "Label65"
        '
        'Label64
        '
        resources.ApplyResources(Me.Label64, "Label64")
        Me.Label64.Name = "Label64"
        '
        'x264_Device
        '
        Me.x264_Device.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.x264_Device.FormattingEnabled = True
        Me.x264_Device.Items.AddRange(New Object() {resources.GetString("x264_Device.Items"), resources.GetString("x264_Device.Items1"), resources.GetString("x264_Device.Items2"), resources.GetString("x264_Device.Items3"), resources.GetString("x264_Device.Items4"), resources.GetString("x264_Device.Items5"), resources.GetString("x264_Device.Items6"), resources.GetString("x264_Device.Items7"), resources.GetString("x264_Device.Items8")})
        resources.ApplyResources(Me.x264_Device, "x264_Device")
        Me.x264_Device.Name = "x264_Device"
        '
        'Label63
        '
        resources.ApplyResources(Me.Label63, "Label63")
        Me.Label63.Name = "Label63"
        '
        'x264_Profile
        '
        Me.x264_Profile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.x264_Profile.FormattingEnabled = True
        Me.x264_Profile.Items.AddRange(New Object() {resources.GetString("x264_Profile.Items"), resources.GetString("x264_Profile.Items1"), resources.GetString("x264_Profile.Items2")})
        resources.ApplyResources(Me.x264_Profile, "x264_Profile")
        Me.x264_Profile.Name = "x264_Profile"
        '
        'x264_ModeQP_lbl
        '
        resources.ApplyResources(Me.x264_ModeQP_lbl, "x264_ModeQP_lbl")
        Me.x264_ModeQP_lbl.Name = "x264_ModeQP_lbl"
        '
        'Label56
        '
        resources.ApplyResources(Me.Label56, "Label56")
        Me.Label56.Name = "Label56"
        '
        'x264_modeQP
        '
        resources.ApplyResources(Me.x264_modeQP, "x264_modeQP")
        Me.x264_modeQP.Maximum = New Decimal(New Integer() {51, 0, 0, 0})
        Me.x264_modeQP.Name = "x264_modeQP"
        '
        'x264_mode
        '
        Me.x264_mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.x264_mode.FormattingEnabled = True
        Me.x264_mode.Items.AddRange(New Object() {resources.GetString("x264_mode.Items"), resources.GetString("x264_mode.Items1"), resources.GetString("x264_mode.Items2"), resources.GetString("x264_mode.Items3")})
        resources.ApplyResources(Me.x264_mode, "x264_mode")
        Me.x264_mode.Name = "x264_mode"
        '
        'Label62
        '
        resources.ApplyResources(Me.Label62, "Label62")
        Me.Label62.Name = "Label62"
        '
        'Label61
        '
        resources.ApplyResources(Me.Label61, "Label61")
        Me.Label61.Name = "Label61"
        '
        'x264_preset
        '
        Me.x264_preset.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.x264_preset.FormattingEnabled = True
        Me.x264_preset.Items.AddRange(New Object() {resources.GetString("x264_preset.Items"), resources.GetString("x264_preset.Items1"), resources.GetString("x264_preset.Items2"), resources.GetString("x264_preset.Items3"), resources.GetString("x264_preset.Items4"), resources.GetString("x264_preset.Items5"), resources.GetString("x264_preset.Items6"), resources.GetString("x264_preset.Items7"), resources.GetString("x264_preset.Items8"), resources.GetString("x264_preset.Items9")})
        resources.ApplyResources(Me.x264_preset, "x264_preset")
        Me.x264_preset.Name = "x264_preset"
        '
        'x264_tune
        '
        Me.x264_tune.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.x264_tune.FormattingEnabled = True
        Me.x264_tune.Items.AddRange(New Object() {resources.GetString("x264_tune.Items"), resources.GetString("x264_tune.Items1"), resources.GetString("x264_tune.Items2"), resources.GetString("x264_tune.Items3"), resources.GetString("x264_tune.Items4"), resources.GetString("x264_tune.Items5"), resources.GetString("x264_tune.Items6"), resources.GetString("x264_tune.Items7")})
        resources.ApplyResources(Me.x264_tune, "x264_tune")
        Me.x264_tune.Name = "x264_tune"
        '
        'x264_VideoBitrate
        '
        Me.x264_VideoBitrate.FormattingEnabled = True
        Me.x264_VideoBitrate.Items.AddRange(New Object() {resources.GetString("x264_VideoBitrate.Items"), resources.GetString("x264_VideoBitrate.Items1"), resources.GetString("x264_VideoBitrate.Items2"), resources.GetString("x264_VideoBitrate.Items3"), resources.GetString("x264_VideoBitrate.Items4"), resources.GetString("x264_VideoBitrate.Items5")})
        resources.ApplyResources(Me.x264_VideoBitrate, "x264_VideoBitrate")
        Me.x264_VideoBitrate.Name = "x264_VideoBitrate"
        Me.ToolTip1.SetToolTip(Me.x264_VideoBitrate, resources.GetString("x264_VideoBitrate.ToolTip"))
        '
        'x264_FrameRate
        '
        Me.x264_FrameRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.x264_FrameRate.FormattingEnabled = True
        Me.x264_FrameRate.Items.AddRange(New Object() {resources.GetString("x264_FrameRate.Items"), resources.GetString("x264_FrameRate.Items1"), resources.GetString("x264_FrameRate.Items2"), resources.GetString("x264_FrameRate.Items3"), resources.GetString("x264_FrameRate.Items4"), resources.GetString("x264_FrameRate.Items5"), resources.GetString("x264_FrameRate.Items6"), resources.GetString("x264_FrameRate.Items7")})
        resources.ApplyResources(Me.x264_FrameRate, "x264_FrameRate")
        Me.x264_FrameRate.Name = "x264_FrameRate"
        '
        'Label57
        '
        resources.ApplyResources(Me.Label57, "Label57")
        Me.Label57.Name = "Label57"
        '
        'Label59
        '
        resources.ApplyResources(Me.Label59, "Label59")
        Me.Label59.Name = "Label59"
        '
        'Label60
        '
        resources.ApplyResources(Me.Label60, "Label60")
        Me.Label60.Name = "Label60"
        '
        'x264_AudioBitrate
        '
        Me.x264_AudioBitrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.x264_AudioBitrate.FormattingEnabled = True
        Me.x264_AudioBitrate.Items.AddRange(New Object() {resources.GetString("x264_AudioBitrate.Items"), resources.GetString("x264_AudioBitrate.Items1"), resources.GetString("x264_AudioBitrate.Items2"), resources.GetString("x264_AudioBitrate.Items3"), resources.GetString("x264_AudioBitrate.Items4"), resources.GetString("x264_AudioBitrate.Items5"), resources.GetString("x264_AudioBitrate.Items6"), resources.GetString("x264_AudioBitrate.Items7")})
        resources.ApplyResources(Me.x264_AudioBitrate, "x264_AudioBitrate")
        Me.x264_AudioBitrate.Name = "x264_AudioBitrate"
        '
        'x264_AudioCodec
        '
        Me.x264_AudioCodec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.x264_AudioCodec.FormattingEnabled = True
        Me.x264_AudioCodec.Items.AddRange(New Object() {resources.GetString("x264_AudioCodec.Items"), resources.GetString("x264_AudioCodec.Items1")})
        resources.ApplyResources(Me.x264_AudioCodec, "x264_AudioCodec")
        Me.x264_AudioCodec.Name = "x264_AudioCodec"
        '
        'Label58
        '
        resources.ApplyResources(Me.Label58, "Label58")
        Me.Label58.Name = "Label58"
        '
        'x264_dimension_H
        '
        resources.ApplyResources(Me.x264_dimension_H, "x264_dimension_H")
        Me.x264_dimension_H.Name = "x264_dimension_H"
        '
        'x264_dimension_W
        '
        resources.ApplyResources(Me.x264_dimension_W, "x264_dimension_W")
        Me.x264_dimension_W.Name = "x264_dimension_W"
        '
        'x264_dimension_H_lbl
        '
        resources.ApplyResources(Me.x264_dimension_H_lbl, "x264_dimension_H_lbl")
        Me.x264_dimension_H_lbl.Name = "x264_dimension_H_lbl"
        Me.ToolTip1.SetToolTip(Me.x264_dimension_H_lbl, resources.GetString("x264_dimension_H_lbl.ToolTip"))
        '
        'x264_dimension_W_lbl
        '
        resources.ApplyResources(Me.x264_dimension_W_lbl, "x264_dimension_W_lbl")
        Me.x264_dimension_W_lbl.Name = "x264_dimension_W_lbl"
        Me.ToolTip1.SetToolTip(Me.x264_dimension_W_lbl, resources.GetString("x264_dimension_W_lbl.ToolTip"))
        '
        'x264_dimension
        '
        Me.x264_dimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.x264_dimension.FormattingEnabled = True
        Me.x264_dimension.Items.AddRange(New Object() {resources.GetString("x264_dimension.Items"), resources.GetString("x264_dimension.Items1"), resources.GetString("x264_dimension.Items2"), resources.GetString("x264_dimension.Items3"), resources.GetString("x264_dimension.Items4"), resources.GetString("x264_dimension.Items5")})
        resources.ApplyResources(Me.x264_dimension, "x264_dimension")
        Me.x264_dimension.Name = "x264_dimension"
        '
        'bt_Convert_x264
        '
        resources.ApplyResources(Me.bt_Convert_x264, "bt_Convert_x264")
        Me.bt_Convert_x264.Name = "bt_Convert_x264"
        Me.bt_Convert_x264.UseVisualStyleBackColor = True
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.joindre_standard)
        Me.TabPage9.Controls.Add(Me.Label68)
        Me.TabPage9.Controls.Add(Me.Label67)
        Me.TabPage9.Controls.Add(Me.joindre_encoder)
        Me.TabPage9.Controls.Add(Me.Label66)
        Me.TabPage9.Controls.Add(Me.joindre_dimension_H)
        Me.TabPage9.Controls.Add(Me.joindre_dimension_W)
        Me.TabPage9.Controls.Add(Me.joindre_dimension_h_lbl)
        Me.TabPage9.Controls.Add(Me.joindre_dimension_w_lbl)
        Me.TabPage9.Controls.Add(Me.joindre_dimension)
        Me.TabPage9.Controls.Add(Me.btn_joindre)
        resources.ApplyResources(Me.TabPage9, "TabPage9")
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'joindre_standard
        '
        Me.joindre_standard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.joindre_standard.FormattingEnabled = True
        Me.joindre_standard.Items.AddRange(New Object() {resources.GetString("joindre_standard.Items"), resources.GetString("joindre_standard.Items1"), resources.GetString("joindre_standard.Items2"), resources.GetString("joindre_standard.Items3")})
        resources.ApplyResources(Me.joindre_standard, "joindre_standard")
        Me.joindre_standard.Name = "joindre_standard"
        '
        'Label68
        '
        resources.ApplyResources(Me.Label68, "Label68")
        Me.Label68.Name = "Label68"
        '
        'Label67
        '
        resources.ApplyResources(Me.Label67, "Label67")
        Me.Label67.Name = "Label67"
        '
        'joindre_encoder
        '
        Me.joindre_encoder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.joindre_encoder.FormattingEnabled = True
        Me.joindre_encoder.Items.AddRange(New Object() {resources.GetString("joindre_encoder.Items"), resources.GetString("joindre_encoder.Items1"), resources.GetString("joindre_encoder.Items2"), resources.GetString("joindre_encoder.Items3")})
        resources.ApplyResources(Me.joindre_encoder, "joindre_encoder")
        Me.joindre_encoder.Name = "joindre_encoder"
        '
        'Label66
        '
        resources.ApplyResources(Me.Label66, "Label66")
        Me.Label66.Name = "Label66"
        '
        'joindre_dimension_H
        '
        resources.ApplyResources(Me.joindre_dimension_H, "joindre_dimension_H")
        Me.joindre_dimension_H.Name = "joindre_dimension_H"
        '
        'joindre_dimension_W
        '
        resources.ApplyResources(Me.joindre_dimension_W, "joindre_dimension_W")
        Me.joindre_dimension_W.Name = "joindre_dimension_W"
        '
        'joindre_dimension_h_lbl
        '
        resources.ApplyResources(Me.joindre_dimension_h_lbl, "joindre_dimension_h_lbl")
        Me.joindre_dimension_h_lbl.Name = "joindre_dimension_h_lbl"
        Me.ToolTip1.SetToolTip(Me.joindre_dimension_h_lbl, resources.GetString("joindre_dimension_h_lbl.ToolTip"))
        '
        'joindre_dimension_w_lbl
        '
        resources.ApplyResources(Me.joindre_dimension_w_lbl, "joindre_dimension_w_lbl")
        Me.joindre_dimension_w_lbl.Name = "joindre_dimension_w_lbl"
        Me.ToolTip1.SetToolTip(Me.joindre_dimension_w_lbl, resources.GetString("joindre_dimension_w_lbl.ToolTip"))
        '
        'joindre_dimension
        '
        Me.joindre_dimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.joindre_dimension.FormattingEnabled = True
        Me.joindre_dimension.Items.AddRange(New Object() {resources.GetString("joindre_dimension.Items"), resources.GetString("joindre_dimension.Items1"), resources.GetString("joindre_dimension.Items2"), resources.GetString("joindre_dimension.Items3"), resources.GetString("joindre_dimension.Items4"), resources.GetString("joindre_dimension.Items5")})
        resources.ApplyResources(Me.joindre_dimension, "joindre_dimension")
        Me.joindre_dimension.Name = "joindre_dimension"
        '
        'btn_joindre
        '
        Me.btn_joindre.Image = My.Resources.Resources.save_all
        resources.ApplyResources(Me.btn_joindre, "btn_joindre")
        Me.btn_joindre.Name = "btn_joindre"
        Me.btn_joindre.UseVisualStyleBackColor = True
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.HCEncoder_OtherOptions)
        Me.TabPage10.Controls.Add(Me.Label87)
        Me.TabPage10.Controls.Add(Me.Label86)
        Me.TabPage10.Controls.Add(Me.HCEncoder_mode)
        Me.TabPage10.Controls.Add(Me.HCEncoder_VideoBitRateMax)
        Me.TabPage10.Controls.Add(Me.HCEncoder_VideoBitRate)
        Me.TabPage10.Controls.Add(Me.Label84)
        Me.TabPage10.Controls.Add(Me.Label85)
        Me.TabPage10.Controls.Add(Me.HCEncoder_Dimension_H)
        Me.TabPage10.Controls.Add(Me.HCEncoder_Dimension_W)
        Me.TabPage10.Controls.Add(Me.HCEncoder_dimension_H_lbl)
        Me.TabPage10.Controls.Add(Me.HCEncoder_dimension_W_lbl)
        Me.TabPage10.Controls.Add(Me.Label81)
        Me.TabPage10.Controls.Add(Me.HCEncoder_Dimension)
        Me.TabPage10.Controls.Add(Me.HCEncoder_FrameRate)
        Me.TabPage10.Controls.Add(Me.Label77)
        Me.TabPage10.Controls.Add(Me.Label79)
        Me.TabPage10.Controls.Add(Me.Label80)
        Me.TabPage10.Controls.Add(Me.HCEncoder_AudioBitrate)
        Me.TabPage10.Controls.Add(Me.HCEncoder_AudioCodec)
        Me.TabPage10.Controls.Add(Me.Button20)
        resources.ApplyResources(Me.TabPage10, "TabPage10")
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'HCEncoder_OtherOptions
        '
        resources.ApplyResources(Me.HCEncoder_OtherOptions, "HCEncoder_OtherOptions")
        Me.HCEncoder_OtherOptions.Name = "HCEncoder_OtherOptions"
        '
        'Label87
        '
        resources.ApplyResources(Me.Label87, "Label87")
        Me.Label87.Name = "Label87"
        '
        'Label86
        '
        resources.ApplyResources(Me.Label86, "Label86")
        Me.Label86.Name = "Label86"
        '
        'HCEncoder_mode
        '
        Me.HCEncoder_mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HCEncoder_mode.FormattingEnabled = True
        Me.HCEncoder_mode.Items.AddRange(New Object() {resources.GetString("HCEncoder_mode.Items"), resources.GetString("HCEncoder_mode.Items1"), resources.GetString("HCEncoder_mode.Items2")})
        resources.ApplyResources(Me.HCEncoder_mode, "HCEncoder_mode")
        Me.HCEncoder_mode.Name = "HCEncoder_mode"
        '
        'HCEncoder_VideoBitRateMax
        '
        Me.HCEncoder_VideoBitRateMax.FormattingEnabled = True
        Me.HCEncoder_VideoBitRateMax.Items.AddRange(New Object() {resources.GetString("HCEncoder_VideoBitRateMax.Items"), resources.GetString("HCEncoder_VideoBitRateMax.Items1"), resources.GetString("HCEncoder_VideoBitRateMax.Items2"), resources.GetString("HCEncoder_VideoBitRateMax.Items3"), resources.GetString("HCEncoder_VideoBitRateMax.Items4")})
        resources.ApplyResources(Me.HCEncoder_VideoBitRateMax, "HCEncoder_VideoBitRateMax")
        Me.HCEncoder_VideoBitRateMax.Name = "HCEncoder_VideoBitRateMax"
        Me.ToolTip1.SetToolTip(Me.HCEncoder_VideoBitRateMax, resources.GetString("HCEncoder_VideoBitRateMax.ToolTip"))
        '
        'HCEncoder_VideoBitRate
        '
        Me.HCEncoder_VideoBitRate.FormattingEnabled = True
        Me.HCEncoder_VideoBitRate.Items.AddRange(New Object() {resources.GetString("HCEncoder_VideoBitRate.Items"), resources.GetString("HCEncoder_VideoBitRate.Items1"), resources.GetString("HCEncoder_VideoBitRate.Items2"), resources.GetString("HCEncoder_VideoBitRate.Items3"), resources.GetString("HCEncoder_VideoBitRate.Items4")})
        resources.ApplyResources(Me.HCEncoder_VideoBitRate, "HCEncoder_VideoBitRate")
        Me.HCEncoder_VideoBitRate.Name = "HCEncoder_VideoBitRate"
        '
        'Label84
        '
        resources.ApplyResources(Me.Label84, "Label84")
        Me.Label84.Name = "Label84"
        '
        'Label85
        '
        resources.ApplyResources(Me.Label85, "Label85")
        Me.Label85.Name = "Label85"
        '
        'HCEncoder_Dimension_H
        '
        resources.ApplyResources(Me.HCEncoder_Dimension_H, "HCEncoder_Dimension_H")
        Me.HCEncoder_Dimension_H.Name = "HCEncoder_Dimension_H"
        '
        'HCEncoder_Dimension_W
        '
        resources.ApplyResources(Me.HCEncoder_Dimension_W, "HCEncoder_Dimension_W")
        Me.HCEncoder_Dimension_W.Name = "HCEncoder_Dimension_W"
        '
        'HCEncoder_dimension_H_lbl
        '
        resources.ApplyResources(Me.HCEncoder_dimension_H_lbl, "HCEncoder_dimension_H_lbl")
        Me.HCEncoder_dimension_H_lbl.Name = "HCEncoder_dimension_H_lbl"
        Me.ToolTip1.SetToolTip(Me.HCEncoder_dimension_H_lbl, resources.GetString("HCEncoder_dimension_H_lbl.ToolTip"))
        '
        'HCEncoder_dimension_W_lbl
        '
        resources.ApplyResources(Me.HCEncoder_dimension_W_lbl, "HCEncoder_dimension_W_lbl")
        Me.HCEncoder_dimension_W_lbl.Name = "HCEncoder_dimension_W_lbl"
        Me.ToolTip1.SetToolTip(Me.HCEncoder_dimension_W_lbl, resources.GetString("HCEncoder_dimension_W_lbl.ToolTip"))
        '
        'Label81
        '
        resources.ApplyResources(Me.Label81, "Label81")
        Me.Label81.Name = "Label81"
        '
        'HCEncoder_Dimension
        '
        Me.HCEncoder_Dimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HCEncoder_Dimension.FormattingEnabled = True
        Me.HCEncoder_Dimension.Items.AddRange(New Object() {resources.GetString("HCEncoder_Dimension.Items"), resources.GetString("HCEncoder_Dimension.Items1"), resources.GetString("HCEncoder_Dimension.Items2"), resources.GetString("HCEncoder_Dimension.Items3"), resources.GetString("HCEncoder_Dimension.Items4"), resources.GetString("HCEncoder_Dimension.Items5")})
        resources.ApplyResources(Me.HCEncoder_Dimension, "HCEncoder_Dimension")
        Me.HCEncoder_Dimension.Name = "HCEncoder_Dimension"
        '
        'HCEncoder_FrameRate
        '
        Me.HCEncoder_FrameRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HCEncoder_FrameRate.FormattingEnabled = True
        Me.HCEncoder_FrameRate.Items.AddRange(New Object() {resources.GetString("HCEncoder_FrameRate.Items"), resources.GetString("HCEncoder_FrameRate.Items1"), resources.GetString("HCEncoder_FrameRate.Items2"), resources.GetString("HCEncoder_FrameRate.Items3"), resources.GetString("HCEncoder_FrameRate.Items4"), resources.GetString("HCEncoder_FrameRate.Items5"), resources.GetString("HCEncoder_FrameRate.Items6"), resources.GetString("HCEncoder_FrameRate.Items7")})
        resources.ApplyResources(Me.HCEncoder_FrameRate, "HCEncoder_FrameRate")
        Me.HCEncoder_FrameRate.Name = "HCEncoder_FrameRate"
        '
        'Label77
        '
        resources.ApplyResources(Me.Label77, "Label77")
        Me.Label77.Name = "Label77"
        '
        'Label79
        '
        resources.ApplyResources(Me.Label79, "Label79")
        Me.Label79.Name = "Label79"
        '
        'Label80
        '
        resources.ApplyResources(Me.Label80, "Label80")
        Me.Label80.Name = "Label80"
        '
        'HCEncoder_AudioBitrate
        '
        Me.HCEncoder_AudioBitrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HCEncoder_AudioBitrate.FormattingEnabled = True
        Me.HCEncoder_AudioBitrate.Items.AddRange(New Object() {resources.GetString("HCEncoder_AudioBitrate.Items"), resources.GetString("HCEncoder_AudioBitrate.Items1"), resources.GetString("HCEncoder_AudioBitrate.Items2"), resources.GetString("HCEncoder_AudioBitrate.Items3"), resources.GetString("HCEncoder_AudioBitrate.Items4"), resources.GetString("HCEncoder_AudioBitrate.Items5"), resources.GetString("HCEncoder_AudioBitrate.Items6"), resources.GetString("HCEncoder_AudioBitrate.Items7")})
        resources.ApplyResources(Me.HCEncoder_AudioBitrate, "HCEncoder_AudioBitrate")
        Me.HCEncoder_AudioBitrate.Name = "HCEncoder_AudioBitrate"
        '
        'HCEncoder_AudioCodec
        '
        Me.HCEncoder_AudioCodec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HCEncoder_AudioCodec.FormattingEnabled = True
        Me.HCEncoder_AudioCodec.Items.AddRange(New Object() {resources.GetString("HCEncoder_AudioCodec.Items"), resources.GetString("HCEncoder_AudioCodec.Items1")})
        resources.ApplyResources(Me.HCEncoder_AudioCodec, "HCEncoder_AudioCodec")
        Me.HCEncoder_AudioCodec.Name = "HCEncoder_AudioCodec"
        '
        'Button20
        '
        resources.ApplyResources(Me.Button20, "Button20")
        Me.Button20.Name = "Button20"
        Me.Button20.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FichierToolStripMenuItem, Me.EditionToolStripMenuItem, Me.ToolStripMenuItem8, Me.ToolStripMenuItem1})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'FichierToolStripMenuItem
        '
        Me.FichierToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PréférenceToolStripMenuItem, Me.ActiverToolStripMenuItem, Me.StoryboardToolStripMenuItem, Me.QuitterToolStripMenuItem})
        Me.FichierToolStripMenuItem.Name = "FichierToolStripMenuItem"
        resources.ApplyResources(Me.FichierToolStripMenuItem, "FichierToolStripMenuItem")
        '
        'PréférenceToolStripMenuItem
        '
        Me.PréférenceToolStripMenuItem.Image = My.Resources.Resources.advancedsettings
        Me.PréférenceToolStripMenuItem.Name = "PréférenceToolStripMenuItem"
        resources.ApplyResources(Me.PréférenceToolStripMenuItem, "PréférenceToolStripMenuItem")
        '
        'ActiverToolStripMenuItem
        '
        Me.ActiverToolStripMenuItem.Image = My.Resources.Resources.password
        Me.ActiverToolStripMenuItem.Name = "ActiverToolStripMenuItem"
        resources.ApplyResources(Me.ActiverToolStripMenuItem, "ActiverToolStripMenuItem")
        '
        'StoryboardToolStripMenuItem
        '
        Me.StoryboardToolStripMenuItem.Image = My.Resources.Resources.xine
        Me.StoryboardToolStripMenuItem.Name = "StoryboardToolStripMenuItem"
        resources.ApplyResources(Me.StoryboardToolStripMenuItem, "StoryboardToolStripMenuItem")
        '
        'QuitterToolStripMenuItem
        '
        Me.QuitterToolStripMenuItem.Image = My.Resources.Resources.exit_icone
        Me.QuitterToolStripMenuItem.Name = "QuitterToolStripMenuItem"
        resources.ApplyResources(Me.QuitterToolStripMenuItem, "QuitterToolStripMenuItem")
        '
        'EditionToolStripMenuItem
        '
        Me.EditionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EffacerToolStripMenuItem, Me.SelectToolStripMenuItem, Me.ToolStripSeparator2, Me.SélectionnerToutToolStripMenuItem, Me.ActiverDésactiverToolStripMenuItem})
        Me.EditionToolStripMenuItem.Name = "EditionToolStripMenuItem"
        resources.ApplyResources(Me.EditionToolStripMenuItem, "EditionToolStripMenuItem")
        '
        'EffacerToolStripMenuItem
        '
        Me.EffacerToolStripMenuItem.Image = My.Resources.Resources.edittrash
        Me.EffacerToolStripMenuItem.Name = "EffacerToolStripMenuItem"
        resources.ApplyResources(Me.EffacerToolStripMenuItem, "EffacerToolStripMenuItem")
        '
        'SelectToolStripMenuItem
        '
        Me.SelectToolStripMenuItem.Name = "SelectToolStripMenuItem"
        resources.ApplyResources(Me.SelectToolStripMenuItem, "SelectToolStripMenuItem")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'SélectionnerToutToolStripMenuItem
        '
        Me.SélectionnerToutToolStripMenuItem.Name = "SélectionnerToutToolStripMenuItem"
        resources.ApplyResources(Me.SélectionnerToutToolStripMenuItem, "SélectionnerToutToolStripMenuItem")
        '
        'ActiverDésactiverToolStripMenuItem
        '
        Me.ActiverDésactiverToolStripMenuItem.Name = "ActiverDésactiverToolStripMenuItem"
        resources.ApplyResources(Me.ActiverDésactiverToolStripMenuItem, "ActiverDésactiverToolStripMenuItem")
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MultiplexeurToolStripMenuItem})
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        resources.ApplyResources(Me.ToolStripMenuItem8, "ToolStripMenuItem8")
        '
        'MultiplexeurToolStripMenuItem
        '
        Me.MultiplexeurToolStripMenuItem.Name = "MultiplexeurToolStripMenuItem"
        resources.ApplyResources(Me.MultiplexeurToolStripMenuItem, "MultiplexeurToolStripMenuItem")
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VerifyMAJToolStripMenuItem, Me.AProposDeRenvanornetToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'VerifyMAJToolStripMenuItem
        '
        Me.VerifyMAJToolStripMenuItem.Name = "VerifyMAJToolStripMenuItem"
        resources.ApplyResources(Me.VerifyMAJToolStripMenuItem, "VerifyMAJToolStripMenuItem")
        '
        'AProposDeRenvanornetToolStripMenuItem
        '
        Me.AProposDeRenvanornetToolStripMenuItem.Image = My.Resources.Resources.documentinfo
        Me.AProposDeRenvanornetToolStripMenuItem.Name = "AProposDeRenvanornetToolStripMenuItem"
        resources.ApplyResources(Me.AProposDeRenvanornetToolStripMenuItem, "AProposDeRenvanornetToolStripMenuItem")
        '
        'TrackBar1
        '
        resources.ApplyResources(Me.TrackBar1, "TrackBar1")
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'LabelProgress
        '
        resources.ApplyResources(Me.LabelProgress, "LabelProgress")
        Me.LabelProgress.Name = "LabelProgress"
        '
        'Button8
        '
        Me.Button8.Image = My.Resources.Resources.player_stop
        resources.ApplyResources(Me.Button8, "Button8")
        Me.Button8.Name = "Button8"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Image = My.Resources.Resources.player_pause
        resources.ApplyResources(Me.Button7, "Button7")
        Me.Button7.Name = "Button7"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Image = My.Resources.Resources.player_play
        resources.ApplyResources(Me.Button9, "Button9")
        Me.Button9.Name = "Button9"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'Form1
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelProgress)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TrackBar1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.Ffmpeg_mux.ResumeLayout(False)
        Me.Ffmpeg_mux.PerformLayout()
        Me.tsMuxerGroup.ResumeLayout(False)
        Me.tsMuxerGroup.PerformLayout()
        Me.Mplex_mux.ResumeLayout(False)
        Me.Mplex_mux.PerformLayout()
        CType(Me.Video_Buffer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        CType(Me.x264_modeQP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

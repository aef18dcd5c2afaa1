Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Les contrôles sont déclarés dans Form1.vb et Form1.*.Designer.vb.
    'Aucune valeur n'est sélectionnée ici : Form1_Load applique les préférences.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Button1 = New Button()
        pisteaudio = New ComboBox()
        PisteVideo = New ComboBox()
        Button2 = New Button()
        cmd = New RichTextBox()
        ProgressBar1 = New ProgressBar()
        StatusStrip1 = New StatusStrip()
        ToolStripStatusLabel1 = New ToolStripStatusLabel()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        DebitMode = New ComboBox()
        TabPage2 = New TabPage()
        DebitBitrate = New ComboBox()
        TauxBitrate = New TrackBar()
        LinkLabel1 = New LinkLabel()
        Label3 = New Label()
        Label2 = New Label()
        Label1 = New Label()
        Profile = New ComboBox()
        Preset = New ComboBox()
        Tune = New ComboBox()
        TabPage3 = New TabPage()
        Label5 = New Label()
        Label4 = New Label()
        DebitAudio = New ComboBox()
        Frequence = New ComboBox()
        CodecAudio = New ComboBox()
        Label7 = New Label()
        ChanelAudio = New ComboBox()
        Label8 = New Label()
        Dimension = New ComboBox()
        ToolStripProgressBar1 = New ToolStripProgressBar()
        CheckBox1 = New CheckBox()
        Label10 = New Label()
        Label9 = New Label()
        TabPage4 = New TabPage()
        TreeView1 = New TreeView()
        Label12 = New Label()
        Label11 = New Label()
        SyncTrack = New TrackBar()
        ToolTip1 = New ToolTip(Me.components)
        PictureBox1 = New PictureBox()
        TrackBar1 = New TrackBar()
        RunBtn = New Button()
        Timer1 = New Timer(Me.components)
        PauseBtn = New Button()
        StopBtn = New Button()
        AutoCrop_CB = New CheckBox()
        Button3 = New Button()
        TabPage5 = New TabPage()
        MarkIn = New Button()
        ListView1 = New ListView()
        FrameOut = New TextBox()
        FrameIn = New TextBox()
        MarkOut = New Button()
        Button5 = New Button()
        Button4 = New Button()
        ColumnHeader1 = New ColumnHeader()
        ColumnHeader2 = New ColumnHeader()
        ColumnHeader3 = New ColumnHeader()
        FrameDelay = New TextBox()
        Panel1 = New Panel()
        TabPage6 = New TabPage()
        Preset_Tb = New TrackBar()
        Label16 = New Label()
        Label15 = New Label()
        Label14 = New Label()
        Label17 = New Label()
        CheckBox3 = New CheckBox()
        cropmenu = New ContextMenuStrip(Me.components)
        ToolStripMenuItem1 = New ToolStripMenuItem()
        CropMenu_Width = New ToolStripTextBox()
        ToolStripMenuItem2 = New ToolStripMenuItem()
        CropMenu_Height = New ToolStripTextBox()
        MargeHautToolStripMenuItem = New ToolStripMenuItem()
        CropMenu_Top = New ToolStripTextBox()
        MargeGaucheToolStripMenuItem = New ToolStripMenuItem()
        CropMenu_Left = New ToolStripTextBox()
        Panel2 = New Panel()
        TableLayoutPanel = New TableLayoutPanel()
        LogoPictureBox = New PictureBox()
        LabelProductName = New Label()
        LabelVersion = New Label()
        LabelCopyright = New Label()
        LabelCompanyName = New Label()
        TextBoxDescription = New TextBox()
        LinkLabel2 = New LinkLabel()
        Width_TB = New TrackBar()
        Height_Tx = New TextBox()
        Width_Tx = New TextBox()
        Height_Lbl = New Label()
        Width_Lbl = New Label()
        Panel3 = New Panel()
        Button6 = New Button()
        Button7 = New Button()
        TabPage7 = New TabPage()
        Batch_LV = New ListView()
        Source = New ColumnHeader()
        Button8 = New Button()
        Button9 = New Button()
        Button10 = New Button()
        ColumnHeader4 = New ColumnHeader()
        Button11 = New Button()
        Label18 = New Label()
        Destination_TB = New TextBox()
        Button12 = New Button()
        Label19 = New Label()
        ComboBox1 = New ComboBox()
        ImageList1 = New ImageList(Me.components)
        ImageList2 = New ImageList(Me.components)
        ColumnHeader5 = New ColumnHeader()
        NotifyIcon1 = New NotifyIcon(Me.components)
        ContextMenuNotify = New ContextMenuStrip(Me.components)
        StopperToolStripMenuItem = New ToolStripMenuItem()
        AfficherToolStripMenuItem = New ToolStripMenuItem()
        Audio_CB = New ComboBox()
        Video_CB = New ComboBox()
        Label21 = New Label()
        Label20 = New Label()
        Batch_LV_Menu = New ContextMenuStrip(Me.components)
        OuvrirToolStripMenuItem = New ToolStripMenuItem()
        SauverToolStripMenuItem = New ToolStripMenuItem()
        SupprimerToolStripMenuItem = New ToolStripMenuItem()
        SupprimerToutToolStripMenuItem = New ToolStripMenuItem()
        ComboBox2 = New ComboBox()
        Label22 = New Label()
        DupliquerToolStripMenuItem = New ToolStripMenuItem()
        ColumnHeader6 = New ColumnHeader()
        ToolStripMenuItem3 = New ToolStripSeparator()
        ChangerVueToolStripMenuItem = New ToolStripMenuItem()
        CheckBox2 = New CheckBox()
        TabPage8 = New TabPage()
        CheckBox4 = New CheckBox()
        CheckBox5 = New CheckBox()
        GroupBox1 = New GroupBox()
        Label23 = New Label()
        Button13 = New Button()
        CodingMenu = New ContextMenuStrip(Me.components)
        ConversionToolStripMenuItem = New ToolStripMenuItem()
        ConversionEnModeSynchroToolStripMenuItem = New ToolStripMenuItem()
        ConversionEnModeIntroToolStripMenuItem = New ToolStripMenuItem()
        ConversionEnModeMultiCodecToolStripMenuItem = New ToolStripMenuItem()
        OuvrirDestinationToolStripMenuItem = New ToolStripMenuItem()
        ToolStripMenuItem4 = New ToolStripSeparator()
        Button14 = New Button()
        Button15 = New Button()
        Premux_cb = New ComboBox()
        premux_ffmpeg_CB = New ComboBox()
        premux_ffmpeg_audiodelay = New NumericUpDown()
        premux_ffmpeg_lbl2 = New Label()
        premux_ffmpeg_lbl1 = New Label()
        premux_ffmpeg_acodec = New ComboBox()
        TabPage9 = New TabPage()
        TabPage10 = New TabPage()
        PisteSubtitle_CLB = New CheckedListBox()
        Button16 = New Button()
        Label28 = New Label()
        Label27 = New Label()
        Label25 = New Label()
        Label24 = New Label()
        ChanelAudio2 = New ComboBox()
        DebitAudio2 = New ComboBox()
        Frequence2 = New ComboBox()
        CodecAudio2 = New ComboBox()
        PisteAudio2 = New ComboBox()
        Audio2 = New GroupBox()
        Audio1 = New GroupBox()
        ListView2 = New ListView()
        ColumnHeader7 = New ColumnHeader()
        ColumnHeader8 = New ColumnHeader()
        ColumnHeader9 = New ColumnHeader()
        Button17 = New Button()
        Button18 = New Button()
        Libelle_chapter_txt = New TextBox()
        Debut_chapter_txt = New TextBox()
        Label30 = New Label()
        Label29 = New Label()
        ToolTip2 = New ToolTip(Me.components)
        Panel5 = New Panel()
        Language_1 = New ComboBox()
        Label31 = New Label()
        Language_2 = New ComboBox()
        Label32 = New Label()
        ChapterMenu = New ContextMenuStrip(Me.components)
        GénérerToolStripMenuItem = New ToolStripMenuItem()
        ToolStripMenuItem5 = New ToolStripSeparator()
        SupprimerToolStripMenuItem1 = New ToolStripMenuItem()
        SupprimerToutToolStripMenuItem1 = New ToolStripMenuItem()
        ChapterTextBox1 = New ToolStripTextBox()
        ToolStripMenuItem6 = New ToolStripSeparator()
        ExporterToolStripMenuItem = New ToolStripMenuItem()
        CheckBox6 = New CheckBox()
        TabPage11 = New TabPage()
        mHD_chkbox = New CheckBox()
        cb_ref = New ComboBox()
        TabControl2 = New TabControl()
        TabPage12 = New TabPage()
        cb_Cabac = New CheckBox()
        Label35 = New Label()
        Label34 = New Label()
        cb_bframes = New ComboBox()
        TabPage13 = New TabPage()
        TabPage14 = New TabPage()
        Label36 = New Label()
        cb_me = New ComboBox()
        Label37 = New Label()
        cb_subme = New ComboBox()
        cb_merange = New NumericUpDown()
        Label38 = New Label()
        Label40 = New Label()
        cb_trellis = New ComboBox()
        Label39 = New Label()
        cb_analyse = New ComboBox()
        cb_aq_strength = New TrackBar()
        Label41 = New Label()
        Label45 = New Label()
        cb_b_pyramid = New ComboBox()
        TabPage15 = New TabPage()
        Label46 = New Label()
        cb_direct = New ComboBox()
        Label47 = New Label()
        cb_b_adapt = New ComboBox()
        cb_8x8dct = New CheckBox()
        cb_deblock_2 = New ComboBox()
        cb_deblock_1 = New ComboBox()
        Label44 = New Label()
        cb_no_dct_decimate = New CheckBox()
        cb_psy_rd_trellis = New TrackBar()
        cb_psy_rd = New TrackBar()
        Label43 = New Label()
        Label42 = New Label()
        cb_weightp = New ComboBox()
        Label48 = New Label()
        Label49 = New Label()
        cb_rc_lookahead = New NumericUpDown()
        Label50 = New Label()
        Label51 = New Label()
        cb_open_gop = New ComboBox()
        cb_no_mixed_refs = New CheckBox()
        cb_no_fast_pskip = New CheckBox()
        cb_no_weightb = New CheckBox()
        cb_no_mbtree = New CheckBox()
        Label33 = New Label()
        cb_h264_level = New ComboBox()
        cb_extra_options = New TextBox()
        Label52 = New Label()
        cb_pix_fmts = New ComboBox()
        Label53 = New Label()
        TabPage16 = New TabPage()
        cb_fps = New ComboBox()
        Label54 = New Label()
        Label55 = New Label()
        cb_options = New TextBox()
        RadioButton2 = New RadioButton()
        RadioButton1 = New RadioButton()
        LV_Presets = New ListView()
        ColumnHeader10 = New ColumnHeader()
        ColumnHeader11 = New ColumnHeader()
        Button19 = New Button()
        Button20 = New Button()
        Button21 = New Button()
        lv_presets_menu = New ContextMenuStrip(Me.components)
        SupprimerToutToolStripMenuItem2 = New ToolStripMenuItem()
        ToolStripMenuItem7 = New ToolStripSeparator()
        SupprimerToolStripMenuItem2 = New ToolStripMenuItem()
        DupliquerToolStripMenuItem1 = New ToolStripMenuItem()
        OuvrirToolStripMenuItem1 = New ToolStripMenuItem()
        SauverToolStripMenuItem1 = New ToolStripMenuItem()
        Lv_preset_menu_description = New ToolStripTextBox()
        ToolStripMenuItem8 = New ToolStripSeparator()
        ViewMenu = New ContextMenuStrip(Me.components)
        ModePrévisualisationToolStripMenuItem = New ToolStripMenuItem()
        DirectshowToolStripMenuItem = New ToolStripMenuItem()
        VideoForWindowsToolStripMenuItem = New ToolStripMenuItem()
        DirectshowToolStripMenuItem1 = New ToolStripMenuItem()
        FfmsindexToolStripMenuItem = New ToolStripMenuItem()
        DgindexToolStripMenuItem = New ToolStripMenuItem()
        Label56 = New Label()
        Label57 = New Label()
        Taux_Bitrate_Audio = New TrackBar()
        Label6 = New LinkLabel()
        AudioMenuStrip1 = New ContextMenuStrip(Me.components)
        VariableToolStripMenuItem = New ToolStripMenuItem()
        ConstantToolStripMenuItem = New ToolStripMenuItem()
        Label26 = New LinkLabel()
        Label58 = New Label()
        Label59 = New Label()
        Taux_Bitrate_Audio2 = New TrackBar()
        AudioMenuStrip2 = New ContextMenuStrip(Me.components)
        VariableToolStripMenuItem1 = New ToolStripMenuItem()
        ConstantToolStripMenuItem1 = New ToolStripMenuItem()
        ToolStripMenuItem9 = New ToolStripSeparator()
        ExportXMLToolStripMenuItem = New ToolStripMenuItem()
        ImportXMLToolStripMenuItem = New ToolStripMenuItem()
        AllerToolStripMenuItem = New ToolStripMenuItem()
        DébutToolStripMenuItem = New ToolStripMenuItem()
        FinToolStripMenuItem = New ToolStripMenuItem()
        PlageContextMenuStrip = New ContextMenuStrip(Me.components)
        SupprimerToolStripMenuItem3 = New ToolStripMenuItem()
        SupprimerToutToolStripMenuItem3 = New ToolStripMenuItem()
        ToolStripMenuItem10 = New ToolStripSeparator()
        ExporterXMLToolStripMenuItem = New ToolStripMenuItem()
        GrandesIcônesToolStripMenuItem = New ToolStripMenuItem()
        DétailsToolStripMenuItem = New ToolStripMenuItem()
        PetitesIcônesToolStripMenuItem = New ToolStripMenuItem()
        ListeToolStripMenuItem = New ToolStripMenuItem()
        MosaïquesToolStripMenuItem = New ToolStripMenuItem()
        Button22 = New Button()
        SubtitleMenuStrip = New ContextMenuStrip(Me.components)
        SupprimerToolStripMenuItem4 = New ToolStripMenuItem()
        LanguageToolStripMenuItem = New ToolStripMenuItem()
        DéfautToolStripMenuItem = New ToolStripMenuItem()
        ForcéToolStripMenuItem = New ToolStripMenuItem()
        ExporterToolStripMenuItem1 = New ToolStripMenuItem()
        IncrustationToolStripMenuItem = New ToolStripMenuItem()
        CapturerImageToolStripMenuItem = New ToolStripMenuItem()
        VoirRecadrageToolStripMenuItem = New ToolStripMenuItem()
        proc_thread = New ComboBox()
        Label13 = New Label()
        LargeurMenuStrip = New ContextMenuStrip(Me.components)
        PToolStripMenuItem = New ToolStripMenuItem()
        PToolStripMenuItem1 = New ToolStripMenuItem()
        PToolStripMenuItem2 = New ToolStripMenuItem()
        PToolStripMenuItem3 = New ToolStripMenuItem()
        PToolStripMenuItem4 = New ToolStripMenuItem()
        PToolStripMenuItem5 = New ToolStripMenuItem()
        Button23 = New Button()
        Me.SuspendLayout()
        '
        '--- Colonne de gauche : projet, conversion, destination, lecture ---
        '
        Button1.Location = New Point(8, 8)
        Button1.Size = New Size(180, 26)
        Button1.Text = "Importer une vidéo..."
        Button6.Location = New Point(8, 38)
        Button6.Size = New Size(88, 26)
        Button6.Text = "Ouvrir..."
        Button7.Location = New Point(100, 38)
        Button7.Size = New Size(88, 26)
        Button7.Text = "Enregistrer..."
        'clic droit : CodingMenu (Button2_MouseDown)
        Button2.Location = New Point(8, 70)
        Button2.Size = New Size(180, 32)
        Button2.Text = "Convertir"
        Label22.AutoSize = True
        Label22.Location = New Point(8, 112)
        Label22.Text = "Destination"
        'index lu par fileexport.destination : 0 dossier source, 1 Mes documents, 2 dossier choisi (Tag)
        With ComboBox2
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"Dossier de la source", "Mes documents", "Choisir un dossier..."})
            .Location = New Point(8, 128)
            .Width = 180
        End With
        Label18.AutoSize = True
        Label18.Location = New Point(8, 158)
        Label18.Text = "Fichier de sortie"
        Destination_TB.Location = New Point(8, 174)
        Destination_TB.Width = 150
        Button11.Location = New Point(160, 173)
        Button11.Size = New Size(28, 22)
        Button11.Text = "..."
        RadioButton1.Location = New Point(8, 202)
        RadioButton1.Size = New Size(80, 20)
        RadioButton1.Text = "MKV"
        RadioButton2.Location = New Point(100, 202)
        RadioButton2.Size = New Size(80, 20)
        RadioButton2.Text = "MP4"
        'volume (Panel3_Paint / Panel3_MouseDown)
        Panel3.Location = New Point(8, 616)
        Panel3.Size = New Size(180, 20)
        RunBtn.Location = New Point(8, 646)
        RunBtn.Size = New Size(42, 26)
        RunBtn.Text = "Lire"
        PauseBtn.Location = New Point(54, 646)
        PauseBtn.Size = New Size(42, 26)
        PauseBtn.Text = "Pause"
        StopBtn.Location = New Point(100, 646)
        StopBtn.Size = New Size(42, 26)
        StopBtn.Text = "Stop"
        'détection du recadrage ; clic droit : cropmenu
        Button3.ContextMenuStrip = cropmenu
        Button3.Location = New Point(146, 646)
        Button3.Size = New Size(42, 26)
        Button3.Text = "Crop"
        '
        '--- Image, position, progression (placés par Form1_Resize) ---
        '
        PictureBox1.BackColor = Color.Black
        PictureBox1.ContextMenuStrip = ViewMenu
        PictureBox1.Location = New Point(200, 8)
        PictureBox1.Size = New Size(482, 637)
        TrackBar1.Location = New Point(190, 650)
        TrackBar1.Size = New Size(503, 45)
        ProgressBar1.Location = New Point(200, 651)
        ProgressBar1.Size = New Size(482, 23)
        ProgressBar1.Visible = False
        StatusStrip1.Items.AddRange(New ToolStripItem() {ToolStripStatusLabel1, ToolStripProgressBar1})
        StatusStrip1.Location = New Point(0, 698)
        '
        '--- TabControl1 ---
        '
        TabControl1.Controls.AddRange(New Control() {TabPage6, TabPage1, TabPage3, TabPage9, TabPage5, TabPage10, TabPage4, TabPage7, TabPage8, TabPage11, TabPage2})
        TabControl1.Location = New Point(698, 8)
        TabControl1.Size = New Size(440, 666)
        '
        'TabPage6 : accueil (à propos, licence)
        '
        TabPage6.Controls.Add(Panel2)
        TabPage6.Text = "Accueil"
        Panel2.Controls.Add(TableLayoutPanel)
        Panel2.Location = New Point(4, 4)
        Panel2.Size = New Size(424, 320)
        With TableLayoutPanel
            .ColumnCount = 2
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.0!))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 67.0!))
            .RowCount = 6
            .RowStyles.Add(New RowStyle(SizeType.Percent, 10.0!))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 10.0!))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 10.0!))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 10.0!))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 50.0!))
            .RowStyles.Add(New RowStyle(SizeType.Percent, 10.0!))
            .Controls.Add(LogoPictureBox, 0, 0)
            .Controls.Add(LabelProductName, 1, 0)
            .Controls.Add(LabelVersion, 1, 1)
            .Controls.Add(LabelCopyright, 1, 2)
            .Controls.Add(LabelCompanyName, 1, 3)
            .Controls.Add(TextBoxDescription, 1, 4)
            .Controls.Add(LinkLabel2, 1, 5)
            .SetRowSpan(LogoPictureBox, 6)
            .Dock = DockStyle.Fill
        End With
        'double-clic : licence (Dialog1) ; Ctrl+Maj+double-clic : préférences par défaut
        LogoPictureBox.BorderStyle = BorderStyle.FixedSingle
        LogoPictureBox.Dock = DockStyle.Fill
        LabelProductName.Dock = DockStyle.Fill
        LabelVersion.Dock = DockStyle.Fill
        LabelCopyright.Dock = DockStyle.Fill
        LabelCompanyName.Dock = DockStyle.Fill
        With TextBoxDescription
            .Dock = DockStyle.Fill
            .Multiline = True
            .ReadOnly = True
            .ScrollBars = ScrollBars.Vertical
        End With
        LinkLabel2.AutoSize = True
        LinkLabel2.Text = "Site web"
        '
        'TabPage1 : vidéo
        '
        TabPage1.Controls.AddRange(New Control() {Label17, PisteVideo, LinkLabel1, DebitMode, DebitBitrate, TauxBitrate, Label9, Label10, Label14, Preset_Tb, Label15, Label16, Label2, Preset, Label1, Tune, Label3, Profile, Label8, Dimension, Width_TB, Width_Lbl, Width_Tx, Height_Lbl, Height_Tx, AutoCrop_CB, CheckBox6, LV_Presets, Button19, Button20, Button21})
        TabPage1.Text = "Vidéo"
        Label17.AutoSize = True
        Label17.Location = New Point(8, 11)
        Label17.Text = "Piste vidéo"
        PisteVideo.DropDownStyle = ComboBoxStyle.DropDownList
        PisteVideo.Location = New Point(120, 8)
        PisteVideo.Width = 300
        'calculateur de débit (calc_debit)
        LinkLabel1.AutoSize = True
        LinkLabel1.Location = New Point(8, 40)
        LinkLabel1.Text = "Débit vidéo"
        '0, 1 : débit (DebitBitrate) ; 2 : qualité (TauxBitrate)
        With DebitMode
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"Débit moyen (1 passe)", "Débit moyen (2 passes)", "Qualité constante (CRF)"})
            .Location = New Point(120, 37)
            .Width = 300
        End With
        'kb/s ; F1 : calculateur
        DebitBitrate.Items.AddRange(New Object() {"500", "800", "1000", "1500", "2000", "2500", "3000", "4000", "5000", "6000", "8000", "10000"})
        DebitBitrate.Location = New Point(120, 64)
        DebitBitrate.Width = 100
        'CRF de x264 (23 par défaut)
        TauxBitrate.Location = New Point(120, 64)
        TauxBitrate.Maximum = 51
        TauxBitrate.Size = New Size(300, 45)
        Label9.AutoSize = True
        Label9.Location = New Point(120, 106)
        Label9.Text = "Qualité +"
        Label10.AutoSize = True
        Label10.Location = New Point(365, 106)
        Label10.Text = "Qualité -"
        'index de Form1.preset_table
        Label14.AutoSize = True
        Label14.Location = New Point(8, 135)
        Label14.Text = "Préréglage"
        Preset_Tb.Location = New Point(120, 128)
        Preset_Tb.Maximum = 9
        Preset_Tb.Size = New Size(300, 45)
        Label15.AutoSize = True
        Label15.Location = New Point(120, 168)
        Label15.Text = "Rapide"
        Label16.AutoSize = True
        Label16.Location = New Point(385, 168)
        Label16.Text = "Lent"
        Label2.AutoSize = True
        Label2.Location = New Point(8, 193)
        Label2.Text = "Preset"
        Preset.DropDownStyle = ComboBoxStyle.DropDownList
        Preset.Items.AddRange(preset_table)
        Preset.Location = New Point(120, 190)
        Preset.Width = 200
        Label1.AutoSize = True
        Label1.Location = New Point(8, 220)
        Label1.Text = "Tune"
        Tune.DropDownStyle = ComboBoxStyle.DropDownList
        Tune.Items.AddRange(routine.t_tune)
        Tune.Location = New Point(120, 217)
        Tune.Width = 200
        Label3.AutoSize = True
        Label3.Location = New Point(8, 247)
        Label3.Text = "Profil"
        Profile.DropDownStyle = ComboBoxStyle.DropDownList
        Profile.Items.AddRange(routine.t_profile)
        Profile.Location = New Point(120, 244)
        Profile.Width = 200
        Label8.AutoSize = True
        Label8.Location = New Point(8, 274)
        Label8.Text = "Dimension"
        '2 : largeur et hauteur choisies (Width_TB, Width_Tx, Height_Tx)
        With Dimension
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"Identique à la source", "Pixels carrés", "Personnalisée"})
            .Location = New Point(120, 271)
            .Width = 200
        End With
        'bornes fixées à l'importation ; clic droit : hauteurs prédéfinies
        Width_TB.ContextMenuStrip = LargeurMenuStrip
        Width_TB.Location = New Point(120, 298)
        Width_TB.Size = New Size(300, 45)
        Width_Lbl.AutoSize = True
        Width_Lbl.Location = New Point(8, 348)
        Width_Lbl.Text = "Largeur"
        Width_Tx.Location = New Point(70, 345)
        Width_Tx.Width = 60
        Height_Lbl.AutoSize = True
        Height_Lbl.Location = New Point(150, 348)
        Height_Lbl.Text = "Hauteur"
        Height_Tx.ContextMenuStrip = LargeurMenuStrip
        Height_Tx.Location = New Point(210, 345)
        Height_Tx.Width = 60
        AutoCrop_CB.AutoSize = True
        AutoCrop_CB.ContextMenuStrip = cropmenu
        AutoCrop_CB.Location = New Point(8, 376)
        AutoCrop_CB.Text = "Recadrage automatique"
        'visible seulement avec une licence
        CheckBox6.AutoSize = True
        CheckBox6.Location = New Point(220, 376)
        CheckBox6.Text = "Mode expert"
        'préréglages x264 (colonnes remplacées par Form1_Load)
        With LV_Presets
            .Columns.AddRange(New ColumnHeader() {ColumnHeader10, ColumnHeader11})
            .ContextMenuStrip = lv_presets_menu
            .FullRowSelect = True
            .HideSelection = False
            .LabelEdit = True
            .Location = New Point(8, 402)
            .Size = New Size(416, 190)
            .View = View.Details
        End With
        ColumnHeader10.Text = "Titre"
        ColumnHeader11.Text = "Description"
        Button19.Location = New Point(8, 598)
        Button19.Size = New Size(100, 26)
        Button19.Text = "Mémoriser"
        Button20.Location = New Point(112, 598)
        Button20.Size = New Size(100, 26)
        Button20.Text = "Supprimer"
        Button21.Location = New Point(216, 598)
        Button21.Size = New Size(100, 26)
        Button21.Text = "Appliquer"
        '
        'TabPage3 : audio
        '
        TabPage3.Controls.AddRange(New Control() {Audio1, Audio2, Label11, SyncTrack, Label12})
        TabPage3.Text = "Audio"
        Audio1.Controls.AddRange(New Control() {pisteaudio, Label4, CodecAudio, Label5, Frequence, Label7, ChanelAudio, Label31, Language_1, Label6, DebitAudio, Taux_Bitrate_Audio, Label56, Label57})
        Audio1.Location = New Point(4, 4)
        Audio1.Size = New Size(424, 180)
        Audio1.Text = "Piste audio 1"
        'item 0 "-" : sans audio (rempli à l'importation)
        pisteaudio.DropDownStyle = ComboBoxStyle.DropDownList
        pisteaudio.Location = New Point(8, 20)
        pisteaudio.Width = 408
        Label4.AutoSize = True
        Label4.Location = New Point(8, 52)
        Label4.Text = "Codec"
        '2 : deux canaux au plus ; 4 : copie (ni fréquence, ni canaux, ni débit)
        With CodecAudio
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"AAC", "AC3", "MP3", "Vorbis", "Copie"})
            .Location = New Point(80, 49)
            .Width = 120
        End With
        Label5.AutoSize = True
        Label5.Location = New Point(216, 52)
        Label5.Text = "Fréquence"
        With Frequence
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"Source", "48000", "44100", "32000", "22050"})
            .Location = New Point(296, 49)
            .Width = 120
        End With
        Label7.AutoSize = True
        Label7.Location = New Point(8, 79)
        Label7.Text = "Canaux"
        With ChanelAudio
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"2 (stéréo)", "1 (mono)", "6 (5.1)"})
            .Location = New Point(80, 76)
            .Width = 120
        End With
        Label31.AutoSize = True
        Label31.Location = New Point(216, 79)
        Label31.Text = "Langue"
        'rempli par Form1_Load : "iso639_2 (Francais)"
        Language_1.DropDownStyle = ComboBoxStyle.DropDownList
        Language_1.Location = New Point(296, 76)
        Language_1.Width = 120
        'ouvre AudioMenuStrip1 (variable : DebitAudio, constant : Taux_Bitrate_Audio)
        Label6.AutoSize = True
        Label6.Location = New Point(8, 106)
        Label6.Text = "Débit (kb/s)"
        '0 "Auto" : débit de la piste source (calc_debit)
        With DebitAudio
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"Auto", "64", "96", "128", "160", "192", "224", "256", "320", "384", "448", "640"})
            .Location = New Point(80, 103)
            .Width = 120
        End With
        'négatif : auto
        Taux_Bitrate_Audio.Location = New Point(80, 103)
        Taux_Bitrate_Audio.Minimum = -1
        Taux_Bitrate_Audio.Size = New Size(250, 45)
        Label56.AutoSize = True
        Label56.Location = New Point(80, 150)
        Label56.Text = "Qualité -"
        Label57.AutoSize = True
        Label57.Location = New Point(280, 150)
        Label57.Text = "Qualité +"
        Audio2.Controls.AddRange(New Control() {PisteAudio2, Label24, CodecAudio2, Label25, Frequence2, Label27, ChanelAudio2, Label32, Language_2, Label26, DebitAudio2, Taux_Bitrate_Audio2, Label58, Label59})
        Audio2.Location = New Point(4, 190)
        Audio2.Size = New Size(424, 180)
        Audio2.Text = "Piste audio 2"
        PisteAudio2.DropDownStyle = ComboBoxStyle.DropDownList
        PisteAudio2.Location = New Point(8, 20)
        PisteAudio2.Width = 408
        Label24.AutoSize = True
        Label24.Location = New Point(8, 52)
        Label24.Text = "Codec"
        With CodecAudio2
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"AAC", "AC3", "MP3", "Vorbis", "Copie"})
            .Location = New Point(80, 49)
            .Width = 120
        End With
        Label25.AutoSize = True
        Label25.Location = New Point(216, 52)
        Label25.Text = "Fréquence"
        With Frequence2
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"Source", "48000", "44100", "32000", "22050"})
            .Location = New Point(296, 49)
            .Width = 120
        End With
        Label27.AutoSize = True
        Label27.Location = New Point(8, 79)
        Label27.Text = "Canaux"
        With ChanelAudio2
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"2 (stéréo)", "1 (mono)", "6 (5.1)"})
            .Location = New Point(80, 76)
            .Width = 120
        End With
        Label32.AutoSize = True
        Label32.Location = New Point(216, 79)
        Label32.Text = "Langue"
        Language_2.DropDownStyle = ComboBoxStyle.DropDownList
        Language_2.Location = New Point(296, 76)
        Language_2.Width = 120
        Label26.AutoSize = True
        Label26.Location = New Point(8, 106)
        Label26.Text = "Débit (kb/s)"
        With DebitAudio2
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"Auto", "64", "96", "128", "160", "192", "224", "256", "320", "384", "448", "640"})
            .Location = New Point(80, 103)
            .Width = 120
        End With
        Taux_Bitrate_Audio2.Location = New Point(80, 103)
        Taux_Bitrate_Audio2.Minimum = -1
        Taux_Bitrate_Audio2.Size = New Size(250, 45)
        Label58.AutoSize = True
        Label58.Location = New Point(80, 150)
        Label58.Text = "Qualité -"
        Label59.AutoSize = True
        Label59.Location = New Point(280, 150)
        Label59.Text = "Qualité +"
        'My.Settings.Syncframe : -1 auto, 0 désactivé
        Label11.AutoSize = True
        Label11.Location = New Point(8, 390)
        Label11.Text = "Synchronisation"
        SyncTrack.Location = New Point(120, 383)
        SyncTrack.Maximum = 50
        SyncTrack.Minimum = -1
        SyncTrack.Size = New Size(300, 45)
        Label12.AutoSize = True
        Label12.Location = New Point(120, 428)
        Label12.Text = "-1 = auto, 0 = désactivée"
        '
        'TabPage9 : sous-titres
        '
        TabPage9.Controls.AddRange(New Control() {Label28, PisteSubtitle_CLB, Button22})
        TabPage9.Text = "Sous-titres"
        Label28.AutoSize = True
        Label28.Location = New Point(8, 8)
        Label28.Text = "Pistes de sous-titres (clic droit : options)"
        PisteSubtitle_CLB.ContextMenuStrip = SubtitleMenuStrip
        PisteSubtitle_CLB.Location = New Point(8, 28)
        PisteSubtitle_CLB.Size = New Size(416, 300)
        Button22.Location = New Point(8, 334)
        Button22.Size = New Size(160, 26)
        Button22.Text = "Importer un SRT..."
        '
        'TabPage5 : plages (placées par Form1_Resize)
        '
        TabPage5.Controls.AddRange(New Control() {ListView1, Panel1, MarkIn, FrameIn, MarkOut, FrameOut, FrameDelay, Button4, Button5})
        TabPage5.Text = "Plages"
        'colonnes remplacées par Form1_Load
        With ListView1
            .AllowDrop = True
            .Columns.AddRange(New ColumnHeader() {ColumnHeader1, ColumnHeader2, ColumnHeader3})
            .ContextMenuStrip = PlageContextMenuStrip
            .FullRowSelect = True
            .HideSelection = False
            .Location = New Point(4, 4)
            .Size = New Size(424, 576)
            .View = View.Details
        End With
        ColumnHeader1.Text = "Séquences"
        ColumnHeader2.Text = "Frames"
        ColumnHeader3.Text = "Delay"
        'frise des plages et des chapitres
        Panel1.ContextMenuStrip = PlageContextMenuStrip
        Panel1.Location = New Point(4, 584)
        Panel1.Size = New Size(424, 25)
        MarkIn.Location = New Point(4, 613)
        MarkIn.Size = New Size(50, 23)
        MarkIn.Text = "Début"
        'nom lu par Form1_KeyDown
        FrameIn.Location = New Point(58, 614)
        FrameIn.Name = "FrameIn"
        FrameIn.Width = 56
        MarkOut.Location = New Point(118, 613)
        MarkOut.Size = New Size(50, 23)
        MarkOut.Text = "Fin"
        FrameOut.Location = New Point(172, 614)
        FrameOut.Name = "FrameOut"
        FrameOut.Width = 56
        'délai audio en secondes
        FrameDelay.Location = New Point(232, 614)
        FrameDelay.Width = 44
        Button4.Location = New Point(280, 613)
        Button4.Size = New Size(72, 23)
        Button4.Text = "Ajouter"
        Button5.Location = New Point(356, 613)
        Button5.Size = New Size(72, 23)
        Button5.Text = "Supprimer"
        '
        'TabPage10 : chapitres
        '
        TabPage10.Controls.AddRange(New Control() {ListView2, Panel5, Label29, Libelle_chapter_txt, Label30, Debut_chapter_txt, Button17, Button18})
        TabPage10.Text = "Chapitres"
        With ListView2
            .Columns.AddRange(New ColumnHeader() {ColumnHeader7, ColumnHeader8, ColumnHeader9})
            .ContextMenuStrip = ChapterMenu
            .FullRowSelect = True
            .HideSelection = False
            .Location = New Point(4, 4)
            .Size = New Size(424, 400)
            .View = View.Details
        End With
        ColumnHeader7.Text = "Texte"
        ColumnHeader8.Text = "Source"
        ColumnHeader9.Text = "Destination"
        Panel5.ContextMenuStrip = ChapterMenu
        Panel5.Location = New Point(4, 410)
        Panel5.Size = New Size(424, 25)
        Label29.AutoSize = True
        Label29.Location = New Point(8, 448)
        Label29.Text = "Libellé"
        Libelle_chapter_txt.Location = New Point(70, 445)
        Libelle_chapter_txt.Width = 200
        Label30.AutoSize = True
        Label30.Location = New Point(8, 475)
        Label30.Text = "Début"
        Debut_chapter_txt.Location = New Point(70, 472)
        Debut_chapter_txt.Width = 100
        Button17.Location = New Point(290, 443)
        Button17.Size = New Size(130, 23)
        Button17.Text = "Ajouter"
        Button18.Location = New Point(290, 470)
        Button18.Size = New Size(130, 23)
        Button18.Text = "Supprimer"
        '
        'TabPage4 : informations (placées par Form1_Resize)
        '
        TabPage4.Controls.Add(TreeView1)
        TabPage4.Text = "Infos"
        TreeView1.Location = New Point(4, 4)
        TreeView1.Size = New Size(424, 632)
        '
        'TabPage7 : liste de conversions (placée par Form1_Resize)
        '
        TabPage7.Controls.AddRange(New Control() {Batch_LV, Button8, Button9, Button10, Button12})
        TabPage7.Text = "Liste"
        'F10 / menu : change la vue ; ImageKey = fileexport.m_id
        With Batch_LV
            .AllowDrop = True
            .Columns.AddRange(New ColumnHeader() {Source, ColumnHeader4, ColumnHeader5, ColumnHeader6})
            .ContextMenuStrip = Batch_LV_Menu
            .FullRowSelect = True
            .HideSelection = False
            .LargeImageList = ImageList1
            .Location = New Point(4, 4)
            .Size = New Size(424, 605)
            .SmallImageList = ImageList2
            .View = View.Details
        End With
        Source.Text = "Source"
        Source.Width = 120
        ColumnHeader4.Text = "État"
        ColumnHeader4.Width = 80
        ColumnHeader5.Text = "Destination"
        ColumnHeader5.Width = 120
        ColumnHeader6.Text = "Format"
        ColumnHeader6.Width = 200
        Button8.Location = New Point(4, 613)
        Button8.Size = New Size(100, 23)
        Button8.Text = "Ajouter"
        Button9.Location = New Point(108, 613)
        Button9.Size = New Size(100, 23)
        Button9.Text = "Supprimer"
        Button10.Location = New Point(212, 613)
        Button10.Size = New Size(100, 23)
        Button10.Text = "Convertir la liste"
        Button12.Location = New Point(316, 613)
        Button12.Size = New Size(112, 23)
        Button12.Text = "Vider la liste"
        'miniatures (routine.get_thumbnail)
        ImageList1.ColorDepth = ColorDepth.Depth32Bit
        ImageList1.ImageSize = New Size(64, 64)
        ImageList2.ColorDepth = ColorDepth.Depth32Bit
        ImageList2.ImageSize = New Size(32, 32)
        '
        'TabPage8 : options
        '
        TabPage8.Controls.AddRange(New Control() {Label20, Video_CB, Label21, Audio_CB, Label19, ComboBox1, Label13, proc_thread, CheckBox4, CheckBox5, GroupBox1, Button14, Button23, Label23, Button13})
        TabPage8.Text = "Options"
        'Video_CB, Audio_CB, proc_thread et Premux_cb sont remplis par Form1_Load
        Label20.AutoSize = True
        Label20.Location = New Point(8, 11)
        Label20.Text = "Source vidéo"
        Video_CB.DropDownStyle = ComboBoxStyle.DropDownList
        Video_CB.Location = New Point(120, 8)
        Video_CB.Width = 200
        Label21.AutoSize = True
        Label21.Location = New Point(8, 38)
        Label21.Text = "Source audio"
        Audio_CB.DropDownStyle = ComboBoxStyle.DropDownList
        Audio_CB.Location = New Point(120, 35)
        Audio_CB.Width = 200
        Label19.AutoSize = True
        Label19.Location = New Point(8, 65)
        Label19.Text = "Mode AviSynth"
        'routine.avs_mode : 0 directshow, 1 ffms, 2 dg
        With ComboBox1
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"DirectShowSource", "FFmpegSource2", "DGIndex"})
            .Location = New Point(120, 62)
            .Width = 200
        End With
        Label13.AutoSize = True
        Label13.Location = New Point(8, 92)
        Label13.Text = "Processeurs"
        proc_thread.DropDownStyle = ComboBoxStyle.DropDownList
        proc_thread.Location = New Point(120, 89)
        proc_thread.Width = 200
        CheckBox4.AutoSize = True
        CheckBox4.Location = New Point(8, 118)
        CheckBox4.Text = "Supprimer les dossiers de travail à la fermeture"
        CheckBox5.AutoSize = True
        CheckBox5.Location = New Point(8, 142)
        CheckBox5.Text = "Pré-multiplexer la source"
        GroupBox1.Controls.AddRange(New Control() {Premux_cb, premux_ffmpeg_lbl1, premux_ffmpeg_CB, premux_ffmpeg_lbl2, premux_ffmpeg_acodec, premux_ffmpeg_audiodelay, Button16, Button15})
        GroupBox1.Location = New Point(8, 166)
        GroupBox1.Size = New Size(416, 140)
        GroupBox1.Text = "Pré-multiplexage"
        '0 "Automatique" (ffmpeg), 1 "ProjectX"
        Premux_cb.DropDownStyle = ComboBoxStyle.DropDownList
        Premux_cb.Location = New Point(8, 20)
        Premux_cb.Width = 200
        premux_ffmpeg_lbl1.AutoSize = True
        premux_ffmpeg_lbl1.Location = New Point(8, 53)
        premux_ffmpeg_lbl1.Text = "Vidéo"
        'texte repris par My.Settings.premux_vsync et fileexport.premux_ffmpeg
        With premux_ffmpeg_CB
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"copy", "vfr", "cfr", "passthrough"})
            .Location = New Point(110, 50)
            .Width = 120
        End With
        premux_ffmpeg_lbl2.AutoSize = True
        premux_ffmpeg_lbl2.Location = New Point(8, 80)
        premux_ffmpeg_lbl2.Text = "Audio / async"
        'texte repris par My.Settings.premux_acodec et fileexport.premux_ffmpeg
        With premux_ffmpeg_acodec
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"copy", "mp2", "mp3", "aac", "pcm"})
            .Location = New Point(110, 77)
            .Width = 120
        End With
        premux_ffmpeg_audiodelay.Location = New Point(240, 77)
        premux_ffmpeg_audiodelay.Maximum = 1000
        premux_ffmpeg_audiodelay.Width = 60
        Button16.Location = New Point(8, 106)
        Button16.Size = New Size(150, 26)
        Button16.Text = "Pré-multiplexer"
        Button15.Location = New Point(8, 106)
        Button15.Size = New Size(150, 26)
        Button15.Text = "Lancer ProjectX"
        Button14.Location = New Point(8, 316)
        Button14.Size = New Size(200, 26)
        Button14.Text = "Dossier des plugins"
        Button23.Location = New Point(216, 316)
        Button23.Size = New Size(200, 26)
        Button23.Text = "Mises à jour"
        Label23.AutoSize = True
        Label23.Location = New Point(8, 356)
        Label23.Text = "Licence"
        Button13.Location = New Point(120, 350)
        Button13.Size = New Size(200, 26)
        Button13.Text = "Activer le logiciel"
        '
        'TabPage11 : options x264 (retiré sans licence)
        '
        TabPage11.Controls.Add(TabControl2)
        TabPage11.Text = "Expert"
        TabControl2.Controls.AddRange(New Control() {TabPage12, TabPage13, TabPage14, TabPage15, TabPage16})
        TabControl2.Size = New Size(432, 640)
        'les index des listes sont lus par import_opts et make_optsx264
        TabPage12.Controls.AddRange(New Control() {Label33, cb_h264_level, Label34, cb_ref, Label35, cb_bframes, Label47, cb_b_adapt, Label45, cb_b_pyramid, Label46, cb_direct, Label48, cb_weightp, Label51, cb_open_gop, cb_Cabac, cb_8x8dct, cb_no_weightb})
        TabPage12.Text = "Trames"
        Label33.AutoSize = True
        Label33.Location = New Point(8, 11)
        Label33.Text = "Niveau"
        'routine.t_level
        cb_h264_level.DropDownStyle = ComboBoxStyle.DropDownList
        cb_h264_level.Items.AddRange(routine.t_level)
        cb_h264_level.Location = New Point(130, 8)
        cb_h264_level.Width = 120
        Label34.AutoSize = True
        Label34.Location = New Point(8, 38)
        Label34.Text = "Réf."
        With cb_ref
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16"})
            .Location = New Point(130, 35)
            .Width = 120
        End With
        Label35.AutoSize = True
        Label35.Location = New Point(8, 65)
        Label35.Text = "B-frames"
        With cb_bframes
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16"})
            .Location = New Point(130, 62)
            .Width = 120
        End With
        Label47.AutoSize = True
        Label47.Location = New Point(8, 92)
        Label47.Text = "B-adapt"
        With cb_b_adapt
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"0", "1", "2"})
            .Location = New Point(130, 89)
            .Width = 120
        End With
        Label45.AutoSize = True
        Label45.Location = New Point(8, 119)
        Label45.Text = "B-pyramid"
        'routine.t_b_pyramid (1 : défaut de x264)
        With cb_b_pyramid
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"none", "normal", "strict"})
            .Location = New Point(130, 116)
            .Width = 120
        End With
        Label46.AutoSize = True
        Label46.Location = New Point(8, 146)
        Label46.Text = "Direct"
        'routine.t_direct (1 : défaut de x264)
        With cb_direct
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"none", "spatial", "temporal", "auto"})
            .Location = New Point(130, 143)
            .Width = 120
        End With
        Label48.AutoSize = True
        Label48.Location = New Point(8, 173)
        Label48.Text = "Weightp"
        With cb_weightp
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"0", "1", "2"})
            .Location = New Point(130, 170)
            .Width = 120
        End With
        'double-clic : défaut
        Label51.AutoSize = True
        Label51.Location = New Point(8, 200)
        Label51.Text = "Open GOP"
        '0 : rien, 1 : open-gop, 2 : open-gop=0
        With cb_open_gop
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"Défaut", "Oui", "Non"})
            .Location = New Point(130, 197)
            .Width = 120
        End With
        cb_Cabac.AutoSize = True
        cb_Cabac.Location = New Point(8, 228)
        cb_Cabac.Text = "CABAC"
        cb_8x8dct.AutoSize = True
        cb_8x8dct.Location = New Point(8, 252)
        cb_8x8dct.Text = "8x8dct"
        cb_no_weightb.AutoSize = True
        cb_no_weightb.Location = New Point(8, 276)
        cb_no_weightb.Text = "no-weightb"
        TabPage13.Controls.AddRange(New Control() {Label36, cb_me, Label37, cb_subme, Label38, cb_merange, Label39, cb_analyse, Label40, cb_trellis, cb_no_mixed_refs, cb_no_fast_pskip})
        TabPage13.Text = "Mouvement"
        Label36.AutoSize = True
        Label36.Location = New Point(8, 11)
        Label36.Text = "ME"
        'routine.t_me (1 : hex, défaut de x264)
        With cb_me
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"dia", "hex", "umh", "esa", "tesa"})
            .Location = New Point(130, 8)
            .Width = 120
        End With
        Label37.AutoSize = True
        Label37.Location = New Point(8, 38)
        Label37.Text = "Subme"
        With cb_subme
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
            .Location = New Point(130, 35)
            .Width = 120
        End With
        Label38.AutoSize = True
        Label38.Location = New Point(8, 65)
        Label38.Text = "ME range"
        cb_merange.Location = New Point(130, 62)
        cb_merange.Maximum = 64
        cb_merange.Minimum = 4
        cb_merange.Width = 60
        Label39.AutoSize = True
        Label39.Location = New Point(8, 92)
        Label39.Text = "Analyse"
        'routine.t_analyse (0 : défaut de x264)
        With cb_analyse
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"Défaut", "none", "i4x4,i8x8", "all"})
            .Location = New Point(130, 89)
            .Width = 120
        End With
        Label40.AutoSize = True
        Label40.Location = New Point(8, 119)
        Label40.Text = "Trellis"
        With cb_trellis
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"0", "1", "2"})
            .Location = New Point(130, 116)
            .Width = 120
        End With
        cb_no_mixed_refs.AutoSize = True
        cb_no_mixed_refs.Location = New Point(8, 146)
        cb_no_mixed_refs.Text = "no-mixed-refs"
        cb_no_fast_pskip.AutoSize = True
        cb_no_fast_pskip.Location = New Point(8, 170)
        cb_no_fast_pskip.Text = "no-fast-pskip"
        TabPage14.Controls.AddRange(New Control() {Label41, cb_aq_strength, Label42, cb_psy_rd, Label43, cb_psy_rd_trellis, Label44, cb_deblock_1, cb_deblock_2, cb_no_dct_decimate})
        TabPage14.Text = "Psychovisuel"
        'valeur x 10
        Label41.AutoSize = True
        Label41.Location = New Point(8, 15)
        Label41.Text = "AQ strength"
        cb_aq_strength.Location = New Point(130, 8)
        cb_aq_strength.Maximum = 20
        cb_aq_strength.Size = New Size(250, 45)
        'valeur x 10
        Label42.AutoSize = True
        Label42.Location = New Point(8, 65)
        Label42.Text = "Psy-RD"
        cb_psy_rd.Location = New Point(130, 58)
        cb_psy_rd.Maximum = 20
        cb_psy_rd.Size = New Size(250, 45)
        'valeur x 100, visible avec CABAC
        Label43.AutoSize = True
        Label43.Location = New Point(8, 115)
        Label43.Text = "Psy-RD trellis"
        cb_psy_rd_trellis.Location = New Point(130, 108)
        cb_psy_rd_trellis.Maximum = 100
        cb_psy_rd_trellis.Size = New Size(250, 45)
        cb_psy_rd_trellis.TickFrequency = 10
        Label44.AutoSize = True
        Label44.Location = New Point(8, 163)
        Label44.Text = "Deblock"
        'index 6 : 0
        With cb_deblock_1
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"-6", "-5", "-4", "-3", "-2", "-1", "0", "1", "2", "3", "4", "5", "6"})
            .Location = New Point(130, 160)
            .Width = 60
        End With
        With cb_deblock_2
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.AddRange(New Object() {"-6", "-5", "-4", "-3", "-2", "-1", "0", "1", "2", "3", "4", "5", "6"})
            .Location = New Point(200, 160)
            .Width = 60
        End With
        cb_no_dct_decimate.AutoSize = True
        cb_no_dct_decimate.Location = New Point(8, 190)
        cb_no_dct_decimate.Text = "no-dct-decimate"
        TabPage15.Controls.AddRange(New Control() {Label49, cb_rc_lookahead, Label50, cb_no_mbtree, Label52, cb_extra_options})
        TabPage15.Text = "Débit"
        Label49.AutoSize = True
        Label49.Location = New Point(8, 11)
        Label49.Text = "RC lookahead"
        'double-clic : 40
        cb_rc_lookahead.Location = New Point(130, 8)
        cb_rc_lookahead.Maximum = 250
        cb_rc_lookahead.Width = 60
        Label50.AutoSize = True
        Label50.Location = New Point(196, 11)
        Label50.Text = "images"
        cb_no_mbtree.AutoSize = True
        cb_no_mbtree.Location = New Point(8, 38)
        cb_no_mbtree.Text = "no-mbtree"
        Label52.AutoSize = True
        Label52.Location = New Point(8, 66)
        Label52.Text = "Options x264 supplémentaires"
        cb_extra_options.Location = New Point(8, 84)
        cb_extra_options.Width = 400
        'cb_pix_fmts et cb_fps sont remplis par Form1_Load
        TabPage16.Controls.AddRange(New Control() {Label53, cb_pix_fmts, Label54, cb_fps, Label55, cb_options, mHD_chkbox})
        TabPage16.Text = "Sortie"
        Label53.AutoSize = True
        Label53.Location = New Point(8, 11)
        Label53.Text = "Format des pixels"
        cb_pix_fmts.DropDownStyle = ComboBoxStyle.DropDownList
        cb_pix_fmts.Location = New Point(130, 8)
        cb_pix_fmts.Width = 120
        Label54.AutoSize = True
        Label54.Location = New Point(8, 38)
        Label54.Text = "Images/s"
        cb_fps.DropDownStyle = ComboBoxStyle.DropDownList
        cb_fps.Location = New Point(130, 35)
        cb_fps.Width = 120
        Label55.AutoSize = True
        Label55.Location = New Point(8, 65)
        Label55.Text = "Options ffmpeg"
        cb_options.Location = New Point(8, 83)
        cb_options.Width = 400
        mHD_chkbox.AutoSize = True
        mHD_chkbox.Location = New Point(8, 112)
        mHD_chkbox.Text = "Compatible mHD"
        '
        'TabPage2 : journal (retiré hors débogueur ; placé par Form1_Resize)
        '
        TabPage2.Controls.AddRange(New Control() {cmd, CheckBox1, CheckBox2, CheckBox3})
        TabPage2.Text = "Journal"
        cmd.Location = New Point(4, 4)
        cmd.Size = New Size(424, 605)
        CheckBox1.AutoSize = True
        CheckBox1.Location = New Point(4, 619)
        CheckBox1.Text = "Synchro"
        CheckBox2.AutoSize = True
        CheckBox2.Location = New Point(110, 619)
        CheckBox2.Text = "N° d'image"
        CheckBox3.AutoSize = True
        CheckBox3.Location = New Point(220, 619)
        CheckBox3.Text = "AviSynth"
        '
        '--- Menus contextuels ---
        '
        cropmenu.Items.AddRange(New ToolStripItem() {ToolStripMenuItem1, ToolStripMenuItem2, MargeHautToolStripMenuItem, MargeGaucheToolStripMenuItem})
        ToolStripMenuItem1.DropDownItems.Add(CropMenu_Width)
        ToolStripMenuItem1.Text = "Largeur"
        ToolStripMenuItem2.DropDownItems.Add(CropMenu_Height)
        ToolStripMenuItem2.Text = "Hauteur"
        MargeHautToolStripMenuItem.DropDownItems.Add(CropMenu_Top)
        MargeHautToolStripMenuItem.Text = "Marge haut"
        MargeGaucheToolStripMenuItem.DropDownItems.Add(CropMenu_Left)
        MargeGaucheToolStripMenuItem.Text = "Marge gauche"
        ViewMenu.Items.AddRange(New ToolStripItem() {ModePrévisualisationToolStripMenuItem, AllerToolStripMenuItem, CapturerImageToolStripMenuItem, VoirRecadrageToolStripMenuItem})
        ModePrévisualisationToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {DirectshowToolStripMenuItem, VideoForWindowsToolStripMenuItem})
        ModePrévisualisationToolStripMenuItem.Text = "Mode de prévisualisation"
        DirectshowToolStripMenuItem.Text = "DirectShow"
        VideoForWindowsToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {DirectshowToolStripMenuItem1, FfmsindexToolStripMenuItem, DgindexToolStripMenuItem})
        VideoForWindowsToolStripMenuItem.Text = "AviSynth"
        DirectshowToolStripMenuItem1.Text = "DirectShowSource"
        FfmsindexToolStripMenuItem.Text = "FFmpegSource2"
        DgindexToolStripMenuItem.Text = "DGIndex"
        AllerToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {DébutToolStripMenuItem, FinToolStripMenuItem})
        AllerToolStripMenuItem.Text = "Aller à"
        DébutToolStripMenuItem.Text = "Début"
        FinToolStripMenuItem.Text = "Fin"
        CapturerImageToolStripMenuItem.Text = "Capturer l'image..."
        VoirRecadrageToolStripMenuItem.Text = "Voir le recadrage"
        LargeurMenuStrip.Items.AddRange(New ToolStripItem() {PToolStripMenuItem, PToolStripMenuItem1, PToolStripMenuItem2, PToolStripMenuItem3, PToolStripMenuItem4, PToolStripMenuItem5})
        PToolStripMenuItem.Text = "240p"
        PToolStripMenuItem1.Text = "360p"
        PToolStripMenuItem2.Text = "480p"
        PToolStripMenuItem3.Text = "576p"
        PToolStripMenuItem4.Text = "720p"
        PToolStripMenuItem5.Text = "1080p"
        AudioMenuStrip1.Items.AddRange(New ToolStripItem() {VariableToolStripMenuItem, ConstantToolStripMenuItem})
        VariableToolStripMenuItem.Text = "Variable"
        ConstantToolStripMenuItem.Text = "Constant"
        AudioMenuStrip2.Items.AddRange(New ToolStripItem() {VariableToolStripMenuItem1, ConstantToolStripMenuItem1})
        VariableToolStripMenuItem1.Text = "Variable"
        ConstantToolStripMenuItem1.Text = "Constant"
        SubtitleMenuStrip.Items.AddRange(New ToolStripItem() {LanguageToolStripMenuItem, DéfautToolStripMenuItem, ForcéToolStripMenuItem, IncrustationToolStripMenuItem, ExporterToolStripMenuItem1, SupprimerToolStripMenuItem4})
        'langues ajoutées par Form1_Load
        LanguageToolStripMenuItem.Text = "Langue"
        DéfautToolStripMenuItem.Text = "Par défaut"
        ForcéToolStripMenuItem.Text = "Forcé"
        IncrustationToolStripMenuItem.Text = "Incrustation"
        ExporterToolStripMenuItem1.Text = "Exporter..."
        SupprimerToolStripMenuItem4.Text = "Supprimer"
        PlageContextMenuStrip.Items.AddRange(New ToolStripItem() {SupprimerToolStripMenuItem3, SupprimerToutToolStripMenuItem3, ToolStripMenuItem10, ExporterXMLToolStripMenuItem})
        SupprimerToolStripMenuItem3.Text = "Supprimer"
        SupprimerToutToolStripMenuItem3.Text = "Supprimer tout"
        ExporterXMLToolStripMenuItem.Text = "Exporter en XML..."
        ChapterMenu.Items.AddRange(New ToolStripItem() {GénérerToolStripMenuItem, ToolStripMenuItem5, SupprimerToolStripMenuItem1, SupprimerToutToolStripMenuItem1, ToolStripMenuItem6, ExporterToolStripMenuItem})
        'nombre de chapitres à générer
        GénérerToolStripMenuItem.DropDownItems.Add(ChapterTextBox1)
        GénérerToolStripMenuItem.Text = "Générer"
        SupprimerToolStripMenuItem1.Text = "Supprimer"
        SupprimerToutToolStripMenuItem1.Text = "Supprimer tout"
        ExporterToolStripMenuItem.Text = "Exporter en XML..."
        lv_presets_menu.Items.AddRange(New ToolStripItem() {DupliquerToolStripMenuItem1, SupprimerToolStripMenuItem2, SupprimerToutToolStripMenuItem2, ToolStripMenuItem7, OuvrirToolStripMenuItem1, SauverToolStripMenuItem1, ToolStripMenuItem9, ExportXMLToolStripMenuItem, ImportXMLToolStripMenuItem, ToolStripMenuItem8, Lv_preset_menu_description})
        DupliquerToolStripMenuItem1.Text = "Dupliquer"
        SupprimerToolStripMenuItem2.Text = "Supprimer"
        SupprimerToutToolStripMenuItem2.Text = "Supprimer tout"
        OuvrirToolStripMenuItem1.Text = "Ouvrir..."
        SauverToolStripMenuItem1.Text = "Enregistrer..."
        ExportXMLToolStripMenuItem.Text = "Exporter en XML..."
        ImportXMLToolStripMenuItem.Text = "Importer du XML..."
        Batch_LV_Menu.Items.AddRange(New ToolStripItem() {OuvrirToolStripMenuItem, SauverToolStripMenuItem, ToolStripMenuItem3, DupliquerToolStripMenuItem, SupprimerToolStripMenuItem, SupprimerToutToolStripMenuItem, ToolStripMenuItem4, ChangerVueToolStripMenuItem, OuvrirDestinationToolStripMenuItem})
        OuvrirToolStripMenuItem.Text = "Ouvrir une liste... (F6)"
        SauverToolStripMenuItem.Text = "Enregistrer la liste... (F7)"
        DupliquerToolStripMenuItem.Text = "Dupliquer"
        SupprimerToolStripMenuItem.Text = "Supprimer"
        SupprimerToutToolStripMenuItem.Text = "Supprimer tout"
        ChangerVueToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {GrandesIcônesToolStripMenuItem, DétailsToolStripMenuItem, PetitesIcônesToolStripMenuItem, ListeToolStripMenuItem, MosaïquesToolStripMenuItem})
        ChangerVueToolStripMenuItem.Text = "Changer de vue"
        GrandesIcônesToolStripMenuItem.Text = "Grandes icônes"
        DétailsToolStripMenuItem.Text = "Détails"
        PetitesIcônesToolStripMenuItem.Text = "Petites icônes"
        ListeToolStripMenuItem.Text = "Liste"
        MosaïquesToolStripMenuItem.Text = "Mosaïques"
        OuvrirDestinationToolStripMenuItem.Text = "Ouvrir le dossier de destination"
        CodingMenu.Items.AddRange(New ToolStripItem() {ConversionToolStripMenuItem, ConversionEnModeIntroToolStripMenuItem, ConversionEnModeSynchroToolStripMenuItem, ConversionEnModeMultiCodecToolStripMenuItem})
        ConversionToolStripMenuItem.Text = "Conversion"
        ConversionEnModeIntroToolStripMenuItem.Text = "Conversion en mode intro"
        ConversionEnModeSynchroToolStripMenuItem.Text = "Conversion en mode synchro"
        ConversionEnModeMultiCodecToolStripMenuItem.Text = "Conversion en mode multi-codec"
        ContextMenuNotify.Items.AddRange(New ToolStripItem() {AfficherToolStripMenuItem, StopperToolStripMenuItem})
        AfficherToolStripMenuItem.Text = "Afficher"
        StopperToolStripMenuItem.Text = "Stopper"
        'icône de la zone de notification (affichée en réduction, Form1.WndProc)
        NotifyIcon1.ContextMenuStrip = ContextMenuNotify
        NotifyIcon1.Icon = SystemIcons.Application
        NotifyIcon1.Text = "Renvanor MKV"
        '
        'Form1
        '
        'les dépôts sur les listes passent par Form1_DragEnter / Form1_DragDrop
        AddHandler ListView1.DragEnter, AddressOf Form1_DragEnter
        AddHandler ListView1.DragDrop, AddressOf Form1_DragDrop
        AddHandler Batch_LV.DragEnter, AddressOf Form1_DragEnter
        AddHandler Batch_LV.DragDrop, AddressOf Form1_DragDrop
        'comme TabControl.DisplayRectangle sous .NET, crée le handle : sous Mono, sans lui, la rangée d'onglets
        'n'est pas comptée et Form1_Resize (appelé par ClientSize) place les contrôles des onglets trop bas
        TabControl1.Handle.ToInt64()
        Me.AllowDrop = True
        Me.ClientSize = New Size(1150, 720)
        Me.Controls.AddRange(New Control() {Button1, Button6, Button7, Button2, Label22, ComboBox2, Label18, Destination_TB, Button11, RadioButton1, RadioButton2, Panel3, RunBtn, PauseBtn, StopBtn, Button3, ProgressBar1, TrackBar1, PictureBox1, TabControl1, StatusStrip1})
        Me.KeyPreview = True
        Me.Text = "Renvanor MKV"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

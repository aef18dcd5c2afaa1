Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuNotify As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents StopperToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AfficherToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Audio_CB As System.Windows.Forms.ComboBox
    Friend WithEvents Video_CB As System.Windows.Forms.ComboBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Batch_LV_Menu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OuvrirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SauverToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupprimerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupprimerToutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents DupliquerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ChangerVueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents CodingMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ConversionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConversionEnModeSynchroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConversionEnModeIntroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConversionEnModeMultiCodecToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OuvrirDestinationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Premux_cb As System.Windows.Forms.ComboBox
    Friend WithEvents premux_ffmpeg_CB As System.Windows.Forms.ComboBox
    Friend WithEvents premux_ffmpeg_audiodelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents premux_ffmpeg_lbl2 As System.Windows.Forms.Label
    Friend WithEvents premux_ffmpeg_lbl1 As System.Windows.Forms.Label
    Friend WithEvents premux_ffmpeg_acodec As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents PisteSubtitle_CLB As System.Windows.Forms.CheckedListBox
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Label28 As System.Windows.Forms.Label

End Class

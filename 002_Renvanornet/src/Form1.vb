<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every control below is declared WithEvents. A Handles clause naming one of these fields
    ''' follows the field, not the object: assigning a new instance detaches those handlers from the
    ''' old control and attaches them to the new one. Renaming a field means renaming it in every
    ''' Handles clause as well. Friend makes each field reachable from any code in the assembly.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A Button raises Click from the mouse, from Enter or Space while it has focus, and from
    ''' PerformClick in code. It raises none of these while Enabled is False, so disabling a button
    ''' is enough to block its handler from user input.
    ''' </summary>
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    ''' <summary>
    ''' SelectedIndex is -1 when no item is chosen, and SelectedItem is then Nothing. Code that
    ''' reads the choice has to allow for that case before it uses the item. Assigning an index
    ''' above Items.Count - 1 throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents typefichier As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' If AutoSize is True, a Label resizes itself to fit each new Text. A longer text can then
    ''' grow the label over the controls placed next to it.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Items, SelectedItems and CheckedItems are live collections. Removing items while a For Each
    ''' walks one of them throws InvalidOperationException, so removal walks indices from the last
    ''' item down to zero. Each item's ImageIndex or ImageKey is looked up in whichever ImageList
    ''' the view's SmallImageList or LargeImageList points to.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    ''' <summary>
    ''' Images are picked by index or by key. Inserting an image ahead of the others shifts every
    ''' index that callers rely on.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' ImageList2 keeps the same index rule as ImageList1. Every image added is also scaled to the
    ''' list's ImageSize, so the original dimensions of a picture are not kept.
    ''' </summary>
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Setting Enabled or Visible on a GroupBox carries down to every control inside it. This shows
    ''' or hides a whole set of settings with one assignment, but a child keeps its own Enabled
    ''' value and picks the group's state back up once the group is enabled again.
    ''' </summary>
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' InfoLbl3 and the other InfoLbl labels raise TextChanged on each assignment that changes
    ''' Text. Handlers tied to that event run once per update, not once per batch of updates.
    ''' </summary>
    Friend WithEvents InfoLbl3 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl2 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl13 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl12 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl11 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl10 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl9 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl8 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl7 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl6 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl5 As System.Windows.Forms.Label
    Friend WithEvents InfoLbl4 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike the controls, this field is Private, so only this class reaches it. It raises no
    ''' events, which is why it is not declared WithEvents.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' GroupBox3, GroupBox5, GroupBox4 and GroupBox6 follow the same rule as GroupBox2. Their
    ''' Enabled and Visible states pass down to everything they contain.
    ''' </summary>
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' SelectedIndexChanged fires when code sets SelectedIndex or SelectedItem, as well as when the
    ''' user picks an item. A handler that fills the other combo boxes therefore also runs while the
    ''' form is being set up, and it can fire again if it changes its own selection.
    ''' </summary>
    Friend WithEvents Categorie As System.Windows.Forms.ComboBox
    Friend WithEvents Modele As System.Windows.Forms.ComboBox
    Friend WithEvents Aspect_Ratio As System.Windows.Forms.ComboBox
    Friend WithEvents Framerate As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Text comes back as a String, even when the items look numeric. Integer.Parse throws
    ''' FormatException on text that is not a number, while Integer.TryParse returns False instead.
    ''' With a DropDown style the user can also type a value that matches no item.
    ''' </summary>
    Friend WithEvents Bitrate_video As System.Windows.Forms.ComboBox
    Friend WithEvents Resolution As System.Windows.Forms.ComboBox
    Friend WithEvents Codec_Video As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    ''' <summary>
    ''' Extension has the same SelectedIndex -1 case as typefichier. When the box is editable, Text
    ''' may be set to a value that matches no item, and SelectedIndex then stays -1.
    ''' </summary>
    Friend WithEvents Extension As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Bitrate_Audio As System.Windows.Forms.ComboBox
    Friend WithEvents Sample_Rate As System.Windows.Forms.ComboBox
    Friend WithEvents Codec_Audio As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    ''' <summary>
    ''' Pages are indexed in TabPages order, and SelectedIndex follows that order. Removing or
    ''' inserting a page shifts the index of every page after it, so code that branches on
    ''' SelectedIndex must be updated whenever the page order changes.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' TextChanged fires on every keystroke and on every assignment to Text from code. Work done in
    ''' its handler runs for each character typed, not once per finished entry.
    ''' </summary>
    Friend WithEvents mask_file As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Text holds whatever the user typed. A path built from it still has to be checked for
    ''' existence, for example with Directory.Exists, before files are written there.
    ''' </summary>
    Friend WithEvents PathDest As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    ''' <summary>
    ''' CheckedChanged fires only when Checked actually changes value. It fires for assignments in
    ''' code as well as for clicks, so setting a value already in place raises nothing.
    ''' </summary>
    Friend WithEvents Mode2pass As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' DeInterlace follows the same CheckedChanged rule as Mode2pass.
    ''' </summary>
    Friend WithEvents DeInterlace As System.Windows.Forms.CheckBox
    Friend WithEvents ResizeMethod As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    ''' <summary>
    ''' Assigning Value outside Minimum..Maximum throws ArgumentOutOfRangeException, so a computed
    ''' progress has to be clamped before it is set.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ARDVD As System.Windows.Forms.ComboBox
    Friend WithEvents FormatDVD As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' MakeISO follows the same CheckedChanged rule. Reading Checked at the moment a job starts
    ''' captures the state at that time, and later clicks do not change a job already started.
    ''' </summary>
    Friend WithEvents MakeISO As System.Windows.Forms.CheckBox
    Friend WithEvents BitrateVideoDVD As System.Windows.Forms.ComboBox
    Friend WithEvents CodecAudioDVD As System.Windows.Forms.ComboBox
    Friend WithEvents BitrateAudioDVD As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Button10 As System.Windows.Forms.Button
    ''' <summary>
    ''' ISO_Name has the same rule as PathDest. Text is whatever was typed, including characters
    ''' that Path.GetInvalidFileNameChars reports as invalid in a file name.
    ''' </summary>
    Friend WithEvents ISO_Name As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A MenuStrip handles keyboard menu access for the form only when it is the form's
    ''' MainMenuStrip. Its top-level items each open their own DropDownItems.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FichierToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PréférenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Clicking a ToolStripMenuItem flips its Checked state only when CheckOnClick is True.
    ''' Otherwise the Click handler has to set Checked itself if the mark should change.
    ''' </summary>
    Friend WithEvents ActiverToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuitterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EffacerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SélectionnerToutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ActiverDésactiverToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' An item that has DropDownItems opens its submenu on hover or click. A Click handler on such
    ''' an item still runs, but only when the item itself is clicked.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AProposDeRenvanornetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Chapitrage_DVD As System.Windows.Forms.ComboBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents SelectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ToolStripSeparator2 only draws a dividing line, like ToolStripMenuItem3.
    ''' </summary>
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Mask_dir As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Mask_Subtitle As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    ''' <summary>
    ''' Subtitle follows the same CheckedChanged rule as Mode2pass. Any controls its handler enables
    ''' or disables only change when the value really changes.
    ''' </summary>
    Friend WithEvents Subtitle As System.Windows.Forms.CheckBox
    Friend WithEvents Font_Subtitle As System.Windows.Forms.ComboBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    ''' <summary>
    ''' H_Subtitle and V_Subtitle share the SelectedIndex -1 case of the other combo boxes. Reading
    ''' their Text as a number needs the same parse check as Bitrate_video.
    ''' </summary>
    Friend WithEvents H_Subtitle As System.Windows.Forms.ComboBox
    Friend WithEvents V_Subtitle As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' TabPage has a Visible property, but setting it does not hide the tab header. Removing the
    ''' page from TabControl1.TabPages hides it, and this shifts the indices of the pages after it.
    ''' </summary>
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents otherparam As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    ''' <summary>
    ''' InfoLbl1 is a TextBox, while InfoLbl2 to InfoLbl13 are Labels. Code that walks the InfoLbl
    ''' fields as one group has to allow for this different type.
    ''' </summary>
    Friend WithEvents InfoLbl1 As System.Windows.Forms.TextBox
    Friend WithEvents Button13 As System.Windows.Forms.Button
    ''' <summary>
    ''' One ToolTip serves the whole form; each control's text is set on it with SetToolTip.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread. A Tick handler may therefore touch the
    ''' controls of this form directly, but the whole form stops responding while that handler runs.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    ''' <summary>
    ''' Assigning a new Image does not dispose the previous one; whoever loaded that image remains
    ''' responsible for releasing it.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Value must stay within Minimum..Maximum, otherwise assigning it throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents VerifyMAJToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents DS_Audio_Codec As System.Windows.Forms.ComboBox
    Friend WithEvents DS_Video_Codec As System.Windows.Forms.ComboBox
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents button17 As System.Windows.Forms.Button
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents DS_nSamplesPerSec As System.Windows.Forms.ComboBox
    Friend WithEvents DS_Dimension As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Text in DS_Dimension_H and DS_Dimension_W is free input. Turning it into a number needs
    ''' Integer.TryParse or the like, because empty or non-numeric text makes Integer.Parse throw
    ''' FormatException.
    ''' </summary>
    Friend WithEvents DS_Dimension_H As System.Windows.Forms.TextBox
    Friend WithEvents DS_Dimension_W As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Hiding a Label through Visible keeps its place in the layout but draws nothing there. Its
    ''' paired TextBox has to be hidden separately.
    ''' </summary>
    Friend WithEvents DS_Dimension_H_lbl As System.Windows.Forms.Label
    Friend WithEvents DS_Dimension_W_lbl As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents GoQuenc As System.Windows.Forms.Button
    Friend WithEvents QuEnc_Dimension As System.Windows.Forms.ComboBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents QuEnc_Audiobitrate As System.Windows.Forms.ComboBox
    Friend WithEvents QuEnc_AudioCodec As System.Windows.Forms.ComboBox
    Friend WithEvents QuEnc_VideoCodec As System.Windows.Forms.ComboBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents QuEnc_VideoBitrate As System.Windows.Forms.ComboBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents QuEnc_DeInterlace As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' QuEnc_VBR follows the same CheckedChanged rule as Mode2pass.
    ''' </summary>
    Friend WithEvents QuEnc_VBR As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' QuEnc_BitrateMax has the same parse rule as Bitrate_video. Nothing in the control keeps its
    ''' value above or below QuEnc_VideoBitrate, so any such limit has to be checked in code.
    ''' </summary>
    Friend WithEvents QuEnc_BitrateMax As System.Windows.Forms.ComboBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents QuEnc_DetectScene As System.Windows.Forms.CheckBox
    Friend WithEvents QuEnc_2pass As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents VFW_CodecVideo As System.Windows.Forms.ComboBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents VFW_CodecSetup As System.Windows.Forms.Button
    Friend WithEvents VFW_Dimension_H As System.Windows.Forms.TextBox
    Friend WithEvents VFW_Dimension_W As System.Windows.Forms.TextBox
    Friend WithEvents VFW_Dimension As System.Windows.Forms.ComboBox
    Friend WithEvents vfw_Dimension_h_lbl As System.Windows.Forms.Label
    Friend WithEvents vfw_Dimension_W_lbl As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents VFW_2pass As System.Windows.Forms.CheckBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents VFW_AudioBitrate As System.Windows.Forms.ComboBox
    Friend WithEvents VFW_CodecAudio As System.Windows.Forms.ComboBox
    Friend WithEvents VFW_Audiorate As System.Windows.Forms.ComboBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents VFW_VBitrate As System.Windows.Forms.ComboBox
    Friend WithEvents VFW_VBitrate_Lbl As System.Windows.Forms.Label
    Friend WithEvents Button19 As System.Windows.Forms.Button
    ''' <summary>
    ''' Like every control here, LabelProgress belongs to the UI thread. A worker thread or a
    ''' process output callback has to reach it through Invoke or BeginInvoke, or Windows Forms
    ''' raises InvalidOperationException for a cross-thread call when that check is active.
    ''' </summary>
    Friend WithEvents LabelProgress As System.Windows.Forms.Label
    Friend WithEvents StoryboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' When ThreeState is True, CheckState can also be Indeterminate. In that state Checked still
    ''' returns True, so code that needs all three states reads CheckState instead.
    ''' </summary>
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents bt_Convert_x264 As System.Windows.Forms.Button
    Friend WithEvents x264_dimension As System.Windows.Forms.ComboBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents x264_dimension_H As System.Windows.Forms.TextBox
    Friend WithEvents x264_dimension_W As System.Windows.Forms.TextBox
    Friend WithEvents x264_dimension_H_lbl As System.Windows.Forms.Label
    Friend WithEvents x264_dimension_W_lbl As System.Windows.Forms.Label
    Friend WithEvents x264_VideoBitrate As System.Windows.Forms.ComboBox
    Friend WithEvents x264_FrameRate As System.Windows.Forms.ComboBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents x264_AudioBitrate As System.Windows.Forms.ComboBox
    Friend WithEvents x264_AudioCodec As System.Windows.Forms.ComboBox
    Friend WithEvents x264_tune As System.Windows.Forms.ComboBox
    Friend WithEvents x264_preset As System.Windows.Forms.ComboBox
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents x264_mode As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' NumericUpDown holds its Value as a Decimal kept within Minimum..Maximum. Assigning a value
    ''' outside that range throws ArgumentOutOfRangeException, and reading it into an Integer needs
    ''' an explicit conversion.
    ''' </summary>
    Friend WithEvents x264_modeQP As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents x264_ModeQP_lbl As System.Windows.Forms.Label
    Friend WithEvents x264_Profile As System.Windows.Forms.ComboBox
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents x264_Device As System.Windows.Forms.ComboBox
    Friend WithEvents x264_OtherOptions As System.Windows.Forms.TextBox
    Friend WithEvents Label65 As System.Windows.Forms.Label
    ''' <summary>
    ''' x264_Filesize has the same TryParse rule as DS_Dimension_H. A value of zero or less has to
    ''' be rejected before it is divided into or used to size anything.
    ''' </summary>
    Friend WithEvents x264_Filesize As System.Windows.Forms.TextBox
    ''' <summary>
    ''' x264_VideoBitrate_lbl is a LinkLabel rather than a plain Label, so it raises LinkClicked as
    ''' well as Click.
    ''' </summary>
    Friend WithEvents x264_VideoBitrate_lbl As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' A ContextMenuStrip appears on right-click only on controls whose ContextMenuStrip property
    ''' points to it. Its Opening event can set e.Cancel to keep it closed, and SourceControl tells
    ''' which control opened it.
    ''' </summary>
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DéfinirParamètresAutomatiquesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DéfinirSurToutSurAutomatiqueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ToolStripMenuItem3 is a ToolStripSeparator, as is ToolStripMenuItem4. It only draws a
    ''' dividing line and is not meant to be clicked.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents VideoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AudioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VideoAudioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents btn_joindre As System.Windows.Forms.Button
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents joindre_dimension_H As System.Windows.Forms.TextBox
    Friend WithEvents joindre_dimension_W As System.Windows.Forms.TextBox
    Friend WithEvents joindre_dimension_h_lbl As System.Windows.Forms.Label
    Friend WithEvents joindre_dimension_w_lbl As System.Windows.Forms.Label
    Friend WithEvents joindre_dimension As System.Windows.Forms.ComboBox
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents joindre_encoder As System.Windows.Forms.ComboBox
    Friend WithEvents joindre_standard As System.Windows.Forms.ComboBox
    Friend WithEvents Label68 As System.Windows.Forms.Label
    ''' <summary>
    ''' ContextMenuStrip1 follows the same rules as ContextMenuStrip2. Handlers can read
    ''' SourceControl to act on the control that was right-clicked.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents VisualiserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EffacerToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SélectionnerToutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DésactiverToutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InformationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PARToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CarréToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ToolStripTextBox1 has the same Text and TextChanged behaviour as ToolStripMenuItem7. It
    ''' keeps its text when the menu closes, so a value read later is the last one typed.
    ''' </summary>
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    ''' <summary>
    ''' Ffmpeg_mux follows the same Enabled and Visible rule as GroupBox2. Its combo boxes stay
    ''' readable in code even while the group is hidden, so hiding it does not clear their values.
    ''' </summary>
    Friend WithEvents Ffmpeg_mux As System.Windows.Forms.GroupBox
    Friend WithEvents Mplex_Format As System.Windows.Forms.ComboBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    ''' <summary>
    ''' Video_Buffer follows the same Decimal and Minimum..Maximum rule as x264_modeQP.
    ''' </summary>
    Friend WithEvents Video_Buffer As System.Windows.Forms.NumericUpDown
    Friend WithEvents DelayCheck As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Mplex_mux follows the same group rule as Ffmpeg_mux.
    ''' </summary>
    Friend WithEvents Mplex_mux As System.Windows.Forms.GroupBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Ffmpeg_mux_Mode As System.Windows.Forms.ComboBox
    Friend WithEvents Ffmpeg_mux_DAR As System.Windows.Forms.ComboBox
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Ffmpeg_mux_audio As System.Windows.Forms.ComboBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    ''' <summary>
    ''' The items under DARToolStripMenuItem are separate ToolStripMenuItems. Nothing in the menu
    ''' makes their Checked marks exclusive, so unchecking the other items when one is chosen is
    ''' left to the Click handlers.
    ''' </summary>
    Friend WithEvents DARToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DAR43ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DAR169ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ToolStripMenuItem7 is a ToolStripTextBox, as is ToolStripTextBox1. It offers Text and
    ''' TextChanged but has no Checked state and no DropDownItems.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SourceToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents copy_Patchextend As System.Windows.Forms.ComboBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents copy_patchAR As System.Windows.Forms.ComboBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Copy_methode As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' ShowDialog returns DialogResult.OK only when the user confirms the choice, and only then
    ''' should Font be read as the picked font.
    ''' </summary>
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    ''' <summary>
    ''' tsMuxerGroup follows the same group rule as Ffmpeg_mux.
    ''' </summary>
    Friend WithEvents tsMuxerGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents tsMuxer_Container As System.Windows.Forms.ComboBox
    Friend WithEvents MiniatureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtraireImagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label76 As System.Windows.Forms.Label
    ''' <summary>
    ''' ComboBox1 has the same SelectedIndex -1 case and parse rule as the other combo boxes.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' TabPage10 has the same index rule as every other page in TabControl1. Its position in
    ''' TabPages, not its name, decides its SelectedIndex.
    ''' </summary>
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents HCEncoder_FrameRate As System.Windows.Forms.ComboBox
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents HCEncoder_AudioBitrate As System.Windows.Forms.ComboBox
    Friend WithEvents HCEncoder_AudioCodec As System.Windows.Forms.ComboBox
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents HCEncoder_Dimension As System.Windows.Forms.ComboBox
    Friend WithEvents HCEncoder_Dimension_H As System.Windows.Forms.TextBox
    Friend WithEvents HCEncoder_Dimension_W As System.Windows.Forms.TextBox
    Friend WithEvents HCEncoder_dimension_H_lbl As System.Windows.Forms.Label
    Friend WithEvents HCEncoder_dimension_W_lbl As System.Windows.Forms.Label
    ''' <summary>
    ''' HCEncoder_VideoBitRateMax has the same parse rule as QuEnc_BitrateMax. Nothing in the
    ''' control ties it to HCEncoder_VideoBitRate, so how the two values relate has to be checked in
    ''' code.
    ''' </summary>
    Friend WithEvents HCEncoder_VideoBitRateMax As System.Windows.Forms.ComboBox
    Friend WithEvents HCEncoder_VideoBitRate As System.Windows.Forms.ComboBox
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    ''' <summary>
    ''' HCEncoder_mode follows the same SelectedIndexChanged rule as Categorie. Its handler also
    ''' runs when code sets the selection.
    ''' </summary>
    Friend WithEvents HCEncoder_mode As System.Windows.Forms.ComboBox
    Friend WithEvents HCEncoder_OtherOptions As System.Windows.Forms.TextBox
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' MultiplexeurToolStripMenuItem follows the same Checked rule as ActiverToolStripMenuItem. Its
    ''' Checked mark changes only through CheckOnClick or through its own handler.
    ''' </summary>
    Friend WithEvents MultiplexeurToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class

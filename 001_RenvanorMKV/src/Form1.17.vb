Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Imports System.Security.Permissions
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub ExporterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExporterToolStripMenuItem.Click
        If Not export Is Nothing Then
            Dim SaveFileDialog1 As New SaveFileDialog()
            Try
                Me.Cursor = Cursors.WaitCursor
                FormActivate(False)

                SaveFileDialog1.Filter = "Fichier XML|*.xml|Tous|*.*"
                SaveFileDialog1.FilterIndex = 0
                SaveFileDialog1.RestoreDirectory = True

                ' The suggested name is the destination's base name without its extension, so
                ' "C:\out\film.mkv" gives "film"; the chosen filter supplies the extension.
                SaveFileDialog1.FileName = Path.GetFileNameWithoutExtension(export.destination)

                If SaveFileDialog1.ShowDialog() = DialogResult.OK Then

                    Dim xdoc As XDocument
                    Dim xs As XNamespace = XNamespace.Get("")

                    ' maj_export runs only after the user confirms the dialog, and before
                    ' export.chapitres is read or counted.
                    maj_export()
                    ' The declaration gives version 1.0 and leaves the encoding and standalone
                    ' attributes unset.
                    xdoc = New XDocument(New XDeclaration("1.0", Nothing, Nothing))
                    Dim Chapters = New XElement(xs.GetName("Chapters"))

                    Dim EditionEntry = New XElement(xs.GetName("EditionEntry"))
                    Dim Nombre = New XElement(xs.GetName("Nombre"))

                    ' The count is written before the loop, so Nombre states how many Chapter
                    ' elements follow; with no chapters the file holds only Nombre.
                    Nombre.Add(export.chapitres.Count)
                    EditionEntry.Add(Nombre)

                    Chapters.Add(EditionEntry)
                    xdoc.Add(Chapters)

                    Dim xtbl As XDocument
                    ' xtbl and xdoc refer to the same document, so elements added through xtbl end
                    ' up in the saved file.
                    xtbl = xdoc

                    Dim Chapter As XElement

                    Dim ChapterString As XElement
                    Dim ChapterStart As XElement
                    Dim ChapterStartSource As XElement

                    Dim ChapterTimeStart As XElement
                    Dim ChapterFrameStart As XElement
                    Dim ChapterSecondStart As XElement

                    ' Each chapter gets two start blocks, ChapterStart from the get_chapter_pos
                    ' helpers and ChapterStartSource from the chapter's own debut values, each in
                    ' time, frame and seconds forms.
                    For Each chap As Chapitre In export.chapitres


                        Chapter = New XElement(xs.GetName("Chapter"))

                        ChapterString = New XElement(xs.GetName("ChapterString"))
                        ChapterString.Add(chap.libelle)
                        Chapter.Add(ChapterString)

                        ChapterStart = New XElement(xs.GetName("ChapterStart"))
                        ChapterTimeStart = New XElement(xs.GetName("ChapterTimeStart"))
                        ChapterTimeStart.Add(get_chapter_pos_totime(chap))
                        ChapterStart.Add(ChapterTimeStart)
                        ChapterFrameStart = New XElement(xs.GetName("ChapterFrameStart"))
                        ChapterFrameStart.Add(get_chapter_pos_toframe(chap))
                        ChapterStart.Add(ChapterFrameStart)
                        ChapterSecondStart = New XElement(xs.GetName("ChapterSecondStart"))
                        ChapterSecondStart.Add(get_chapter_pos(chap))
                        ChapterStart.Add(ChapterSecondStart)
                        Chapter.Add(ChapterStart)

                        ChapterStartSource = New XElement(xs.GetName("ChapterStartSource"))
                        ' New elements are created for the second block, so reusing the variables
                        ' leaves the ChapterStart children unchanged.
                        ChapterTimeStart = New XElement(xs.GetName("ChapterTimeStart"))
                        ChapterTimeStart.Add(chap.DebutToTime)
                        ChapterStartSource.Add(ChapterTimeStart)
                        ChapterFrameStart = New XElement(xs.GetName("ChapterFrameStart"))
                        ChapterFrameStart.Add(chap.DebutToFrame)
                        ChapterStartSource.Add(ChapterFrameStart)
                        ChapterSecondStart = New XElement(xs.GetName("ChapterSecondStart"))
                        ChapterSecondStart.Add(chap.debut)
                        ChapterStartSource.Add(ChapterSecondStart)
                        Chapter.Add(ChapterStartSource)

                        ' Chapters is reassigned to the current chapter, but the root stays
                        ' reachable through xtbl, so the lookup below still finds it.
                        Chapters = Chapter

                        ' Each chapter is appended under EditionEntry after Nombre and the earlier
                        ' chapters, so the file keeps the order of export.chapitres.
                        xtbl.Element(xs.GetName("Chapters")).Element(xs.GetName("EditionEntry")).Add(Chapters)

                    Next
                    xtbl.Save(SaveFileDialog1.FileName)

                End If

            Catch ex As Exception
                ' Failures in building or saving are only traced, and the Finally block still
                ' restores the cursor and re-enables the form.
                wtrace(ex.Message)
            Finally
                Me.Cursor = Cursors.Default
                FormActivate(True)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Sets every control on TabPage11 to CheckBox6's state; for a nested TabPage its children are
    ''' set one by one, then the page itself. obj and c are untyped, so enabled and controls are
    ''' resolved late.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        Dim obj, c

        wtrace(sender.checked)

        For Each c In TabPage11.Controls
            If TypeOf c Is TabPage Then
                For Each obj In c.controls
                    obj.enabled = CheckBox6.Checked
                Next
            End If
            c.enabled = CheckBox6.Checked
        Next

    End Sub


    Private Sub cb_Cabac_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_Cabac.CheckedChanged
        ' The trellis control and its label are visible only while cb_Cabac is checked.
        cb_psy_rd_trellis.Visible = sender.checked
        Label43.Visible = sender.checked
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only when attached with AddHandler.
    ''' </summary>
    Private Sub cb_psy_rd_trellis_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A nonzero remainder counts as True, so any value that is not a multiple of 5 is passed
        ' through GetNextMod. Setting the value raises ValueChanged again, and that call stops
        ' because the remainder is then 0.
        If sender.value Mod 5 Then
            sender.value = GetNextMod(sender.value, 5)
        End If

        ' The tooltip shows the value divided by 100, so 15 displays 0.15.
        ToolTip1.SetToolTip(sender, sender.value / 100)
    End Sub


    ''' <summary>
    ''' Despite its name, this handles cb_aq_strength; the tooltip shows the value divided by 10, so
    ''' 12 displays 1.2.
    ''' </summary>
    Private Sub cb_psy_rd_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_aq_strength.ValueChanged
        ToolTip1.SetToolTip(sender, sender.value / 10)
    End Sub

    Private Sub cb_rc_lookahead_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cb_rc_lookahead.MouseDoubleClick
        ' A double-click resets the lookahead to 40.
        sender.value = 40
    End Sub
    Private Sub Label51_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label51.DoubleClick
        ' A double-click on the label resets cb_open_gop to its first entry.
        cb_open_gop.SelectedIndex = 0
    End Sub


    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If Not export Is Nothing Then
            ' The handler runs both when the button is checked and when it is unchecked, so the
            ' container type and extension follow the button in both directions.
            If sender.checked Then
                export.type_fichier = outmode.matroska
                ' Replace changes every ".mp4" in the path, not only the extension; a path without
                ' ".mp4" is left as it is.
                export.destination = export.destination.Replace(".mp4", ".mkv")
                Destination_TB.Text = export.destination
            Else
                export.type_fichier = outmode.mp4
                export.destination = export.destination.Replace(".mkv", ".mp4")
                Destination_TB.Text = export.destination
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the current export.opts as a preset. Items whose Tag equals it have their description
    ''' refreshed, and the last match is reused; if none matches, a new item is titled with titre,
    ''' or "preset" when titre is blank.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        If Not export Is Nothing Then
            Dim i As ListViewItem
            Dim ii As ListViewItem
            i = Nothing
            For Each ii In LV_Presets.Items
                ' The cast needs every preset item's Tag to be an x264opts.
                If CType(ii.Tag, x264opts).Equals(export.opts) Then
                    i = ii
                    i.SubItems.Item(1).Text = export.opts.description
                End If
            Next

            If i Is Nothing Then
                i = LV_Presets.Items.Add(IIf(export.opts.titre.Trim = "", "preset", export.opts.titre))
                i.SubItems.Add(export.opts.description)
            End If

            ' The match search above uses export.opts before maj_export runs, while the stored
            ' clone is taken after it.
            maj_export()
            i.Tag = Nothing
            ' The Tag holds the result of Clone rather than export.opts itself.
            i.Tag = CType(export.opts.Clone, x264opts)
            i.ImageKey = Nothing

        End If
    End Sub
    Private Sub LV_Presets_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles LV_Presets.AfterLabelEdit
        ' In VB, = Nothing on a string is also true for "", so an empty label leaves here as well.
        If e.Label = Nothing Then Exit Sub
        If e.Label.ToString <> "" Then
            ' The trimmed label becomes the preset's titre, while the list shows the label as
            ' typed.
            CType(LV_Presets.Items.Item(e.Item).Tag, x264opts).titre = e.Label.Trim

        Else
            e.CancelEdit = True
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected presets except internal ones. The selection is copied to an array first
    ''' because Remove changes SelectedItems during the loop.
    ''' </summary>
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        If LV_Presets.SelectedItems.Count > 0 Then
            Dim l As ListViewItem

            For Each l In LV_Presets.SelectedItems.Cast(Of ListViewItem).ToArray
                If Not CType(l.Tag, x264opts).isinternal Then
                    l.Remove()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the first selected preset into export. Presets that are not expert switch the view to
    ''' TabPage1 and TabPage12, and import_opts then pushes the options to the form.
    ''' </summary>
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        If LV_Presets.SelectedItems.Count > 0 Then
            If Not export Is Nothing Then
                export.opts = Nothing
                export.opts = CType(LV_Presets.SelectedItems(0).Tag, x264opts).Clone
                If Not export.opts.isExpert Then
                    TabControl1.SelectedTab = TabPage1
                    TabControl2.SelectedTab = TabPage12
                End If

                ' An internal preset becomes a user copy with a new id, isinternal set to False
                ' and a "Copie de " prefix unless one is already present (checked trimmed and
                ' case-insensitive). For example "Rapide" becomes "Copie de Rapide", while "copie
                ' de Rapide" is kept.
                If export.opts.isinternal Then
                    export.opts.m_id = Guid.NewGuid
                    If Not export.opts.titre.ToLower.Trim.StartsWith("copie de ") Then
                        export.opts.titre = "Copie de " & export.opts.titre
                    End If

                    export.opts.isinternal = False
                End If
                import_opts()
            End If

        End If
    End Sub

    Private Sub LV_Presets_ItemMouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles LV_Presets.ItemMouseHover

        If Not (e.Item) Is Nothing Then
            ' Hovering shows the preset's aide text as the list's tooltip.
            ToolTip1.SetToolTip(sender, CType(e.Item.Tag, x264opts).aide)

        End If
    End Sub

    Private Sub LV_Presets_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LV_Presets.MouseDoubleClick
        ' A double-click follows the same load path as Button21; e is passed as Nothing, and that
        ' handler does not read it.
        Button21_Click(Button21, Nothing)
    End Sub

    Private Sub SupprimerToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprimerToolStripMenuItem2.Click
        ' Reuses Button20's removal, which skips internal presets.
        Button20_Click(Button20, Nothing)
    End Sub

    Private Sub SupprimerToutToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprimerToutToolStripMenuItem2.Click
        Dim l As ListViewItem

        ' Removes every non-internal preset, iterating over a snapshot array so the removals do
        ' not disturb the loop.
        For Each l In LV_Presets.Items.Cast(Of ListViewItem).ToArray
            If Not CType(l.Tag, x264opts).isinternal Then
                l.Remove()
            End If
        Next
    End Sub

    Private Sub DupliquerToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DupliquerToolStripMenuItem1.Click

        If LV_Presets.SelectedItems.Count > 0 Then
            Dim l As ListViewItem
            Dim o As x264opts

            For Each l In LV_Presets.SelectedItems
                ' Add appends the copy at the end, so the index Count - 1 below always refers to
                ' the item just added.
                LV_Presets.Items.Add(l.Clone)
                ' Tag is an Object, so clone is called late-bound. The copy gets a new id and
                ' isinternal False, which lets it be deleted and saved.
                o = LV_Presets.Items(LV_Presets.Items.Count - 1).Tag.clone
                o.m_id = Guid.NewGuid
                o.isinternal = False


                If Not o.titre.ToLower.Trim.StartsWith("copie de ") Then
                    o.titre = "Copie de " & o.titre
                End If
                LV_Presets.Items(LV_Presets.Items.Count - 1).Tag = o
                LV_Presets.Items(LV_Presets.Items.Count - 1).Text = o.titre
            Next
        End If

    End Sub

    ''' <summary>
    ''' Serializes every non-internal preset as a List(Of x264opts) with BinaryFormatter into a .cpr
    ''' file the user picks. When there are no user presets, no dialog is shown and nothing is
    ''' written.
    ''' </summary>
    Sub save_allpreset()
        Dim kk As New List(Of x264opts)
        For Each i As ListViewItem In LV_Presets.Items
            If Not CType(i.Tag, x264opts).isinternal Then kk.Add(CType(i.Tag, x264opts))
        Next
        If kk.Count > 0 Then
            Dim SaveFileDialog1 As New SaveFileDialog()
            Try
                Me.Cursor = Cursors.WaitCursor
                FormActivate(False)

                SaveFileDialog1.Filter = "Preset|*.cpr|Tous|*.*"
                SaveFileDialog1.FilterIndex = 0
                SaveFileDialog1.RestoreDirectory = True

                ' The suggested file name reads export.source_base without checking export for
                ' Nothing.
                SaveFileDialog1.FileName = export.source_base

                If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                    Dim binaryWrite As Stream
                    Dim bFormatter As BinaryFormatter

                    bFormatter = New BinaryFormatter()
                    binaryWrite = File.Create(SaveFileDialog1.FileName)
                    Try
                        bFormatter.Serialize(binaryWrite, kk)
                    Finally
                        ' The inner Finally closes the file even when Serialize throws, and the
                        ' outer Catch then traces the message.
                        binaryWrite.Close()
                    End Try
                End If
            Catch ex As Exception
                wtrace(ex.Message)
            Finally
                Me.Cursor = Cursors.Default
                FormActivate(True)
            End Try
        End If
        ' Clear empties only the temporary list; the preset objects still sit in the item Tags.
        kk.Clear()
        kk = Nothing
    End Sub

    ''' <summary>
    ''' Same as the dialog version, but writes straight to filename; File.Create replaces any
    ''' existing file.
    ''' </summary>
    Sub save_allpreset(ByVal filename As String)
        Dim kk As New List(Of x264opts)
        For Each i As ListViewItem In LV_Presets.Items
            If Not CType(i.Tag, x264opts).isinternal Then kk.Add(CType(i.Tag, x264opts))
        Next
        If kk.Count > 0 Then
            Try
                Me.Cursor = Cursors.WaitCursor
                FormActivate(False)

                Dim binaryWrite As Stream
                Dim bFormatter As BinaryFormatter

                bFormatter = New BinaryFormatter()
                binaryWrite = File.Create(filename)
                Try
                    bFormatter.Serialize(binaryWrite, kk)
                Finally
                    binaryWrite.Close()
                End Try
            Catch ex As Exception
                wtrace(ex.Message)
            Finally
                Me.Cursor = Cursors.Default
                FormActivate(True)
            End Try
        End If
        kk.Clear()
        kk = Nothing
    End Sub


    ''' <summary>
    ''' Loads presets from a .cpr file. A source_file that does not exist, including the default "",
    ''' brings up an open dialog. Loaded presets are merged the way Button19 does it: a match by
    ''' Equals updates the description, otherwise a new item is added.
    ''' </summary>
    Sub load_allpreset(Optional ByVal source_file As String = "")
        Dim b As Boolean
        ' Button2's state is taken before FormActivate(False) runs, and the Finally uses it to
        ' choose how the form is re-enabled.
        b = Button2.Enabled

        Dim j As New OpenFileDialog
        Dim old_ As Boolean
        old_ = False
        Dim kk As New List(Of x264opts)

        Try
            Me.Cursor = Cursors.WaitCursor
            FormActivate(False)
            If Not File.Exists(source_file) Then
                j.Filter = "Source|*.cpr|Tous|*.*"
                j.FilterIndex = 0
                j.RestoreDirectory = True
                j.Multiselect = False

                If j.ShowDialog() = DialogResult.OK Then
                    source_file = j.FileName
                Else
                    ' If the dialog is cancelled the path becomes "", so File.Exists fails and
                    ' nothing is loaded.
                    source_file = ""
                End If
            End If

            If File.Exists(source_file) Then

                Dim optionstream As New FileStream(source_file, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim binaryformatter As New BinaryFormatter()
                ' The binder resolves the type names read from the stream during Deserialize.
                binaryformatter.Binder = New TypesDuProjet
                Try
                    ' A file holding any other type makes the cast throw; the Catch below traces
                    ' the message and no presets are merged.
                    kk = CType(binaryformatter.Deserialize(optionstream), List(Of x264opts))
                Finally
                    optionstream.Close()
                End Try
                Dim i As ListViewItem
                Dim ii As ListViewItem
                For Each so As x264opts In kk
                    i = Nothing
                    For Each ii In LV_Presets.Items
                        If CType(ii.Tag, x264opts).Equals(so) Then
                            i = ii
                            i.SubItems.Item(1).Text = so.description
                        End If
                    Next
                    If i Is Nothing Then
                        i = LV_Presets.Items.Add(IIf(so.titre.Trim = "", "preset", so.titre))
                        i.SubItems.Add(so.description)
                    End If


                    i.Tag = Nothing
                    i.Tag = so.Clone
                    i.ImageKey = Nothing
                Next
            End If
        Catch ex As Exception
            wtrace(ex.Message)
        Finally
            Me.Cursor = Cursors.Default

            ' If Button2 was enabled the whole form is reactivated; otherwise only TabPage6's
            ' controls, TabPage8 and its controls, Button1 and Button6 are re-enabled.
            If b Then
                FormActivate(b)
            Else

                For Each c In TabPage6.Controls
                    c.enabled = True
                Next
                TabPage8.Enabled = True
                For Each c In TabPage8.Controls
                    c.enabled = True
                Next
                Button1.Enabled = True
                Button6.Enabled = True


            End If
        End Try
        kk.Clear()
        kk = Nothing
    End Sub
    Private Sub SauverToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SauverToolStripMenuItem1.Click
        Dim j As New SaveFileDialog
        Try
            Me.Cursor = Cursors.WaitCursor
            FormActivate(False)

            j.Filter = "Preset|*.cpr|Tous|*.*"
            j.FilterIndex = 0
            j.RestoreDirectory = True

            j.FileName = export.source_base

            If j.ShowDialog() = DialogResult.OK Then
                ' This overload calls FormActivate(False) and FormActivate(True) itself, so the
                ' form is active again before this Finally runs.
                save_allpreset(j.FileName)
            End If
        Catch ex As Exception
            wtrace(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            FormActivate(True)
        End Try

    End Sub

    Private Sub OuvrirToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OuvrirToolStripMenuItem1.Click
        ' Passing "" always makes load_allpreset ask for a file.
        load_allpreset("")
    End Sub

    Private Sub lv_presets_menu_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv_presets_menu.Opened
        ' The description box and ToolStripMenuItem8 show only when exactly one non-internal
        ' preset is selected; the XML export entry shows whenever any preset is selected.
        If LV_Presets.SelectedItems.Count = 1 Then
            If Not CType(LV_Presets.SelectedItems(0).Tag, x264opts).isinternal Then
                Lv_preset_menu_description.Visible = True
                ' Setting Text here raises TextChanged, which writes the same trimmed description
                ' back to the preset.
                Lv_preset_menu_description.Text = CType(LV_Presets.SelectedItems(0).Tag, x264opts).description
                ToolStripMenuItem8.Visible = True
            Else
                Lv_preset_menu_description.Visible = False
                ToolStripMenuItem8.Visible = False
            End If
        Else
            Lv_preset_menu_description.Visible = False
            ToolStripMenuItem8.Visible = False
        End If
        If LV_Presets.SelectedItems.Count = 0 Then
            ExportXMLToolStripMenuItem.Visible = False
        Else
            ExportXMLToolStripMenuItem.Visible = True
        End If
    End Sub

    Private Sub Lv_preset_menu_description_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lv_preset_menu_description.TextChanged
        If LV_Presets.SelectedItems.Count = 1 Then
            If Not CType(LV_Presets.SelectedItems(0).Tag, x264opts).isinternal Then
                ' Every keystroke writes the trimmed text into the preset's description and into
                ' the list's second column.
                CType(LV_Presets.SelectedItems(0).Tag, x264opts).description = sender.text.ToString.Trim
                LV_Presets.SelectedItems(0).SubItems(1).Text = sender.text.ToString.Trim

            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches the preview to DirectShow. It clears useVFW and AVIview, reopens the source file
    ''' through DShow and reinitializes the trackbar, then seeks back to the earlier position.
    ''' </summary>
    Private Sub DirectshowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DirectshowToolStripMenuItem.Click
        useVFW = False
        wtrace(String.Format("useVFW = {0}", useVFW.ToString))
        AVIview = Nothing
        If Not export Is Nothing Then

            Dim s As Double
            Dim a As Integer

            ' The trackbar value is read before viewfile and init_trackbar reset it.
            s = TrackBar1.Value
            DShow.viewfile(export.sourcefile, PictureBox1, TrackBar1)
            init_trackbar(Nothing)

            a = 0

            Try
                ' Dividing by the frame rate gives seconds, so a value of 250 at 25 fps seeks to
                ' 10 s, and the trackbar is then set to 10000. A seek failure is only traced.
                a = DShow.p_MediaPosition.put_CurrentPosition(s * 1 / export.v_FrameRate)
                TrackBar1.Value = (s * 1 / export.v_FrameRate) * 1000

            Catch ex As Exception
                wtrace("DirectshowToolStripMenuItem_Click :: " & ex.Message)
            End Try

        End If

        ' Label19 and ComboBox1 are hidden even when no export is loaded.
        Label19.Visible = False
        ComboBox1.Visible = False
    End Sub
End Class

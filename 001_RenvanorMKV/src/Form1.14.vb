' Keeps the premux, folder-deletion and ffmpeg premux choices in My.Settings, saving each as soon
' as it changes, and shows or hides the matching controls. It also switches the codec, frequency,
' channel and bitrate controls for both audio tracks, and maps the subtitle and second-audio combo
' indexes onto track ids of the shared export object. Chapters live in ListView2, and each row
' carries a Chapitre in its Tag. Adding, renaming, retiming and deleting all edit that Tag first,
' then call refresh_item_chapitre to rewrite the row's three columns and repaint the panels. Most
' handlers return at once while export is Nothing.
Imports System.Text.RegularExpressions
Imports System.IO.Compression
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.Media
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub CheckBox5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        ' sender is late-bound, so Checked is resolved at run time. The setting is saved
        ' immediately so the choice survives a restart.
        My.Settings.Premux = sender.Checked
        My.Settings.Save()
        ' The flag is only pushed into export when a source is loaded; otherwise only the setting
        ' records it.
        If export IsNot Nothing Then
            export.ispremux = (sender.checked)
        End If

        Premux_cb.Visible = sender.checked
        If sender.checked Then
            ' Index 0 of Premux_cb is ffmpeg mode, which shows the ffmpeg options and Button16.
            ' Any higher index shows Button15 instead. Premux_cb_SelectedIndexChanged applies the
            ' same split.
            If Premux_cb.SelectedIndex > 0 Then
                Button15.Visible = True
                premux_ffmpeg_CB.Visible = False
                premux_ffmpeg_audiodelay.Visible = False
                premux_ffmpeg_acodec.Visible = False
                premux_ffmpeg_lbl1.Visible = False
                premux_ffmpeg_lbl2.Visible = False

                Button16.Visible = False
            Else
                Button15.Visible = False
                Button16.Visible = True
                premux_ffmpeg_CB.Visible = True
                premux_ffmpeg_audiodelay.Visible = True
                premux_ffmpeg_acodec.Visible = True
                premux_ffmpeg_lbl1.Visible = True
                premux_ffmpeg_lbl2.Visible = True

            End If
            ' Holding Ctrl while ticking the box starts the premux at once through Button16_Click.
            If Control.ModifierKeys = Keys.Control Then Button16_Click(Button16, Nothing)
        Else
            Button15.Visible = False
            Button16.Visible = False
            premux_ffmpeg_CB.Visible = False
            premux_ffmpeg_audiodelay.Visible = False
            premux_ffmpeg_acodec.Visible = False
            premux_ffmpeg_lbl1.Visible = False
            premux_ffmpeg_lbl2.Visible = False
        End If

    End Sub
    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        My.Settings.DeleteFolder = sender.Checked
        My.Settings.Save()
    End Sub
    ''' <summary>
    ''' Shows either Button15 or the ffmpeg option set, restores the saved ffmpeg values into the
    ''' controls, and stores the chosen index as premux_mode.
    ''' </summary>
    Private Sub Premux_cb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Premux_cb.SelectedIndexChanged
        If Premux_cb.SelectedIndex > 0 Then
            Button15.Visible = True
            premux_ffmpeg_CB.Visible = False
            premux_ffmpeg_audiodelay.Visible = False
            premux_ffmpeg_acodec.Visible = False
            premux_ffmpeg_lbl1.Visible = False
            premux_ffmpeg_lbl2.Visible = False

            Button16.Visible = False
        Else
            Button15.Visible = False
            Button16.Visible = True

            ' IndexOf returns -1 when the saved text is not in the list, so the first item is
            ' used. Setting SelectedIndex raises premux_ffmpeg_CB_SelectedIndexChanged, which
            ' writes the fallback text back into the settings.
            premux_ffmpeg_CB.SelectedIndex = premux_ffmpeg_CB.Items.IndexOf(My.Settings.premux_vsync)
            If premux_ffmpeg_CB.SelectedIndex = -1 Then premux_ffmpeg_CB.SelectedIndex = 0
            premux_ffmpeg_CB.Visible = True

            premux_ffmpeg_audiodelay.Visible = True
            ' A NumericUpDown throws when Value falls outside its Minimum..Maximum, so the saved
            ' delay must stay within that range.
            premux_ffmpeg_audiodelay.Value = My.Settings.premux_async

            premux_ffmpeg_acodec.SelectedIndex = premux_ffmpeg_acodec.Items.IndexOf(My.Settings.premux_acodec)
            If premux_ffmpeg_acodec.SelectedIndex = -1 Then premux_ffmpeg_acodec.SelectedIndex = 0
            premux_ffmpeg_acodec.Visible = True

            premux_ffmpeg_lbl1.Visible = True
            premux_ffmpeg_lbl2.Visible = True
        End If
        My.Settings.premux_mode = Premux_cb.SelectedIndex
        My.Settings.Save()
    End Sub
    Private Sub premux_ffmpeg_audiodelay_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles premux_ffmpeg_audiodelay.ValueChanged
        ' Convert.ToInt32 on a Decimal rounds to the nearest even integer, so 2.5 is stored as 2.
        My.Settings.premux_async = Convert.ToInt32(premux_ffmpeg_audiodelay.Value)
        My.Settings.Save()
    End Sub
    Private Sub premux_ffmpeg_CB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles premux_ffmpeg_CB.SelectedIndexChanged
        ' The displayed text is stored rather than the index, because the value is restored later
        ' by matching it with Items.IndexOf.
        My.Settings.premux_vsync = sender.text
        My.Settings.Save()
    End Sub
    Private Sub premux_ffmpeg_acodec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles premux_ffmpeg_acodec.SelectedIndexChanged
        My.Settings.premux_acodec = sender.text
        My.Settings.Save()
    End Sub
    Private Sub PisteSubtitle_CLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If export Is Nothing Then Exit Sub
    End Sub
    Private Sub PisteSubtitle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Index 0 means no subtitle. Index n selects subtitletrack(n-1), so index 2 stores the id
        ' of subtitletrack(1).
        If export IsNot Nothing And sender.selectedindex > 0 Then
            export.sstream = export.subtitletrack(sender.selectedindex - 1).id
        Else
            export.sstream = 0
        End If
    End Sub
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        If export Is Nothing Then Exit Sub
        Cursor = Cursors.WaitCursor
        ' The premux runs on the UI thread, so the form is disabled and a wait cursor is shown
        ' until it returns.
        FormActivate(False)
        ProgressBar1.Visible = True
        ProgressBar1.Value = 0
        TrackBar1.Visible = False
        ToolStripStatusLabel1.Text = ""
        Try
            ' A failure is only logged. Execution continues, so the form is always re-enabled and
            ' the cursor restored below.
            export.source_premux = export.premux(True)
        Catch ex As Exception
            wtrace("Checkbox5.CheckedChanged->" & ex.Message)
        End Try
        keythreadexit = False
        ToolStripStatusLabel1.Text = ""
        gettimeposition_str()
        ProgressBar1.Visible = False
        TrackBar1.Visible = True
        Cursor = Cursors.Default
        FormActivate(True)
    End Sub
    Private Sub CodecAudio_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CodecAudio.SelectedIndexChanged
        ' Codec index 4 hides frequency, channel and bitrate controls. Any other codec shows them
        ' and replays the bitrate mode kept in Label6.Tag: 1 runs the constant menu handler,
        ' anything else runs the variable one.
        Select Case sender.selectedindex
            Case 4
                Frequence.Visible = False
                ChanelAudio.Visible = False
                DebitAudio.Visible = False
                Label5.Visible = False
                Label6.Visible = False
                Label7.Visible = False
                Label56.Visible = False
                Label57.Visible = False
                Taux_Bitrate_Audio.Visible = False
            Case Else
                Frequence.Visible = True
                ChanelAudio.Visible = True
                DebitAudio.Visible = True
                Label5.Visible = True
                Label6.Visible = True
                Label7.Visible = True
                Select Case Label6.Tag
                    Case 1
                        ConstantToolStripMenuItem_Click(ConstantToolStripMenuItem, Nothing)
                    Case Else
                        VariableToolStripMenuItem_Click(VariableToolStripMenuItem, Nothing)
                End Select
                ' With codec index 2, a channel index above 1 is reset to 0. For example, codec 2
                ' with channel index 3 ends at channel index 0.
                If ChanelAudio.SelectedIndex > 1 And sender.selectedindex = 2 Then ChanelAudio.SelectedIndex = 0
        End Select
    End Sub
    Private Sub PisteAudio2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PisteAudio2.SelectedIndexChanged
        Dim AudioActif As Boolean = False
        If export Is Nothing Then Exit Sub
        ' Index 0 turns the second audio stream off: id -1, no delay, no track in Tag, and every
        ' dependent control hidden.
        If sender.selectedindex = 0 Then
            export.astream2 = -1
            export.Delay2 = 0.0
            PisteAudio2.Tag = Nothing
            AudioActif = False
            Taux_Bitrate_Audio2.Visible = AudioActif
            Label58.Visible = AudioActif
            Label59.Visible = AudioActif
            DebitAudio2.Visible = AudioActif
        Else
            export.astream2 = export.audiotrack(sender.selectedindex - 1).id
            ' The track delay is divided by 1000, so a track delay of 250 becomes 0.25.
            export.Delay2 = export.audiotrack(sender.selectedindex - 1).Delay / 1000
            PisteAudio2.Tag = export.audiotrack(sender.selectedindex - 1)
            For Each l As Langages In langues
                ' The track's two-letter code is matched against iso639_1. The index of "iso639_2
                ' (Francais)" is found in Language_1's items but applied to Language_2, so both
                ' lists must hold the same entries in the same order. When no language matches,
                ' Language_2 keeps its selection.
                If l.iso639_1 = export.audiotrack(sender.SelectedIndex - 1).LanguageTwoLetter Then
                    Language_2.SelectedIndex = Language_1.Items.IndexOf(String.Format("{0} ({1})", l.iso639_2, l.Francais))
                    Exit For
                End If
            Next
            AudioActif = True
            ' Label26.Tag 0 shows the DebitAudio2 box; any other value shows the rate controls and
            ' their labels.
            If Label26.Tag = 0 Then
                DebitAudio2.Visible = AudioActif
            Else
                Taux_Bitrate_Audio2.Visible = AudioActif
                Label58.Visible = AudioActif
                Label59.Visible = AudioActif
            End If
        End If
        CodecAudio2.Visible = AudioActif
        Frequence2.Visible = AudioActif
        ChanelAudio2.Visible = AudioActif
        Language_2.Visible = AudioActif
        Label24.Visible = AudioActif
        Label25.Visible = AudioActif
        Label26.Visible = AudioActif
        Label27.Visible = AudioActif
        Label32.Visible = AudioActif
        ' Lets the codec handler hide the frequency, channel and bitrate controls again when codec
        ' index 4 is selected.
        If AudioActif Then CodecAudio2_SelectedIndexChanged(CodecAudio2, Nothing)
    End Sub
    ''' <summary>
    ''' Mirrors CodecAudio_SelectedIndexChanged for the second track, reading its bitrate mode from
    ''' Label26.Tag.
    ''' </summary>
    Private Sub CodecAudio2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CodecAudio2.SelectedIndexChanged
        Select Case sender.selectedindex
            Case 4
                Frequence2.Visible = False
                ChanelAudio2.Visible = False
                DebitAudio2.Visible = False

                Label25.Visible = False
                Label26.Visible = False
                Label27.Visible = False
                Label58.Visible = False
                Label59.Visible = False
                Taux_Bitrate_Audio2.Visible = False
            Case Else
                Frequence2.Visible = True
                ChanelAudio2.Visible = True
                DebitAudio2.Visible = True

                Label25.Visible = True
                Label26.Visible = True
                Label27.Visible = True


                Select Case Label26.Tag
                    Case 1
                        ConstantToolStripMenuItem1_Click(ConstantToolStripMenuItem1, Nothing)
                    Case Else
                        VariableToolStripMenuItem1_Click(VariableToolStripMenuItem1, Nothing)
                End Select
                If ChanelAudio2.SelectedIndex > 1 And sender.selectedindex = 2 Then ChanelAudio2.SelectedIndex = 0
        End Select
    End Sub
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        If export Is Nothing Then Exit Sub
        For Each item As ListViewItem In ListView2.Items
            ' No chapter is added when one already starts at the current position minus one frame
            ' period, floored at 0. At 25 fps that period is 0.04. The comparison is exact Double
            ' equality.
            If item.Tag.debut = Math.Max(get_currentpos() - (1 / export.v_FrameRate), 0) Then Exit Sub
        Next
        Dim i As ListViewItem
        i = ListView2.Items.Add(get_framepos())
        ' A new chapter takes the label "Texte", starts at the current frame, ends at the last
        ' frame (duree_frame - 1), and gets the frame rate, language and country from the
        ' settings.
        i.Tag = New Chapitre("Texte", CLng(get_framepos()), export.duree_frame - 1, CDbl(export.v_FrameRate), My.Settings.Chapter_Language, My.Settings.Chapter_Country)
        ListView2.SelectedItems.Clear()
        i.Selected = True
        Panel1.Refresh()
        refresh_item_chapitre(i)
        Debut_chapter_txt.Text = CType(i.Tag, Chapitre).DebutToFrame
        Libelle_chapter_txt.Text = CType(i.Tag, Chapitre).libelle
        ' Re-sorts by column 1 after the insert. Clicking column 1 never flips the direction, so
        ' the current order is kept.
        ListView2_ColumnClick(ListView2, New ColumnClickEventArgs(1))
    End Sub
    ''' <summary>
    ''' Called with no row, it recurses over every row. For one row it writes the label to column 0,
    ''' the start time to column 1 and get_chapter_pos_totime to column 2, adding subitems that do
    ''' not exist yet, as on a new row.
    ''' </summary>
    Sub refresh_item_chapitre(Optional ByVal i As ListViewItem = Nothing)
        If i Is Nothing Then
            For Each l As ListViewItem In ListView2.Items
                refresh_item_chapitre(l)
            Next
        Else
            i.Text = CType(i.Tag, Chapitre).libelle
            If i.SubItems.Count < 2 Then
                i.SubItems.Add(CType(i.Tag, Chapitre).DebutToTime)
            Else
                i.SubItems(1).Text = CType(i.Tag, Chapitre).DebutToTime
            End If
            If i.SubItems.Count < 3 Then
                i.SubItems.Add(get_chapter_pos_totime(i.Tag))
            Else
                i.SubItems(2).Text = get_chapter_pos_totime(i.Tag)
            End If
        End If
        Panel5.Refresh()
    End Sub
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        If ListView2.SelectedItems.Count > 0 Then
            ' The selection is copied to an array first, because removing rows changes
            ' SelectedItems while it is being enumerated.
            For Each i As ListViewItem In ListView2.SelectedItems.Cast(Of ListViewItem).ToArray
                i.Remove()
            Next
        End If
        Panel1.Refresh()
    End Sub
    ''' <summary>
    ''' Writes the same label into every selected chapter and refreshes each row.
    ''' </summary>
    Private Sub Libelle_chapter_txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Libelle_chapter_txt.TextChanged
        If ListView2.SelectedItems.Count > 0 Then
            Dim c As Chapitre
            Dim i As ListViewItem
            For Each i In ListView2.SelectedItems
                c = i.Tag
                c.libelle = sender.text
                i.Tag = c
                refresh_item_chapitre(i)
            Next
        End If
    End Sub
    Private Sub Debut_chapter_txt_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Debut_chapter_txt.MouseDoubleClick
        ' Shift+double-click loads the current frame into the box before the double-click is
        ' forwarded to ListView2 with no event arguments.
        If Control.ModifierKeys = Keys.Shift Then sender.text = get_framepos
        ListView2_MouseDoubleClick(ListView2, Nothing)
    End Sub
    Private Sub Debut_chapter_txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Debut_chapter_txt.TextChanged
        Dim RegexTime As New Regex("^(([0-1]?[0-9])|([2][0-3])):([0-5]?[0-9])(:([0-5]?[0-9]))?$|([\d+\.])")
        Dim regexFrame As New Regex("^(([0-9]+)(\.*)([0-9]*))$")

        ' The frame pattern takes digits, optional dots, then optional digits, as in "1200" or
        ' "12.5". Any other text, including empty, is replaced by the current frame, which raises
        ' this handler again with valid text.
        If Not (regexFrame.IsMatch(sender.text)) Then
            sender.text = String.Format("{0}", get_framepos)
            wtrace("Caractères erronés " & sender.text)
        End If
        If ListView2.SelectedItems.Count > 0 Then
            Dim d As Double
            Dim c As Chapitre
            Dim i As ListViewItem
            For Each i In ListView2.SelectedItems
                c = i.Tag
                ' When TryParse fails, d stays 0. For example, "1..2" passes the pattern but
                ' parses to 0, so the selected chapters move to frame 0.
                Double.TryParse(sender.text, d)
                c.DebutFromFrame = d
                i.Tag = c
                refresh_item_chapitre(i)
            Next
            Panel1.Refresh()
        End If
    End Sub
    Private Sub ListView2_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView2.ColumnClick
        ' Every header must be a ColHeader. Clicking any column other than 1 flips its direction;
        ' column 1 keeps its direction.
        LVColumnLVUsersLastHit2 = e.Column
        Dim column As ColHeader = ListView2.Columns(e.Column)
        If e.Column <> 1 Then
            column.ascending = Not column.ascending
        End If
        Dim itemCount As Integer = ListView2.Items.Count
        ListView2.BeginUpdate()
        ' Each row is wrapped with its column index, sorted with SortComparer, and re-added in
        ' order. BeginUpdate holds repainting until the list is rebuilt.
        Dim tempList As ArrayList = New ArrayList
        For i As Integer = 0 To itemCount - 1
            tempList.Add(New SortWrapper(ListView2.Items(i), _
             e.Column))
        Next
        tempList.Sort(0, tempList.Count, _
         New SortWrapper.SortComparer(column.ascending))
        ListView2.Items.Clear()
        For i As Integer = 0 To itemCount - 1
            ListView2.Items.Add(CType(tempList(i), SortWrapper).sortItem)
        Next
        ListView2.EndUpdate()
    End Sub
    Private Sub ListView2_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView2.MouseClick
        ' The flag is raised only while the start box is filled, so the TextChanged it triggers
        ' runs with the flag set. selecteditems(0) requires at least one selected row.
        listview2_click = True
        Debut_chapter_txt.Text = CType(sender.selecteditems(0).tag, Chapitre).DebutToFrame
        listview2_click = False
        Libelle_chapter_txt.Text = CType(sender.selecteditems(0).tag, Chapitre).libelle
        Panel5.Refresh()
    End Sub
End Class

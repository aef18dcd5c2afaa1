' Handlers for the main form's subtitle-track list, subtitle export, frame capture and a few
' encoding controls. The subtitle list keeps a List(Of MediaInfoSubtitleTrack) in its Tag, one
' entry per list item at the same index, so each handler reaches the track for the selected row
' through PisteSubtitle_CLB.Tag(SelectedIndex). Exports and captures read the shared export object
' for the source file, frame size and frame rate. Long actions disable the form with
' FormActivate(False) and a wait cursor, and restore both in a Finally block.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub MosaïquesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MosaïquesToolStripMenuItem.Click
        Me.Batch_LV.View = View.Tile
    End Sub

    Private Sub Taux_Bitrate_Audio_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Taux_Bitrate_Audio.Scroll, Taux_Bitrate_Audio2.Scroll
        ' A negative slider value is shown as "auto"; any other value is shown as the number.
        Me.ToolTip1.SetToolTip(sender, String.Format("{0}", IIf(sender.value < 0, "auto", sender.value)))
    End Sub

#Region "exportsubtitlestrack"
    ''' <summary>
    ''' Embedded (source) tracks can be checked only when their codec is UTF-8; any other embedded
    ''' codec has its new value forced back to Unchecked. External tracks always record the new
    ''' check state in the matching track object.
    ''' </summary>
    Private Sub PisteSubtitle_CLB_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles PisteSubtitle_CLB.ItemCheck
        If sender.selectedindex < 0 Then Exit Sub
        Dim bufsub As List(Of MediaInfoSubtitleTrack) = sender.tag
        Select Case bufsub(sender.selectedindex).sourcetype
            Case MediaInfoSubtitleType.source
                Select Case bufsub(sender.selectedindex).Codec
                    Case "UTF-8"
                        bufsub(sender.selectedindex).state = e.NewValue
                    Case Else
                        e.NewValue = CheckState.Unchecked
                End Select
            Case MediaInfoSubtitleType.externe
                bufsub(sender.selectedindex).state = e.NewValue
        End Select

    End Sub

    ''' <summary>
    ''' Imports an SRT file as a new track. It appends the track to export.subtitletrack and adds a
    ''' list item from that last entry, using its file name and initial state, so the list and the
    ''' track collection grow together.
    ''' </summary>
    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        Dim importsrt As New OpenFileDialog
        Try
            Me.Cursor = Cursors.WaitCursor
            FormActivate(False)
            ' The dialog opens on the source's base name.
            importsrt.Filter = "SubRip|*.srt|Tous|*.*" : importsrt.FilterIndex = 0 : importsrt.RestoreDirectory = True : importsrt.FileName = export.source_base
            If importsrt.ShowDialog = DialogResult.OK Then
                Try
                    Me.Cursor = Cursors.WaitCursor
                    FormActivate(False)

                    export.subtitletrack.Add(New MediaInfoSubtitleTrack(importsrt.FileName))
                    ' The new track is read back at Count - 1, so this line depends on the Add
                    ' just above having succeeded.
                    Me.PisteSubtitle_CLB.Items.Add(export.subtitletrack(export.subtitletrack.Count - 1).sourcefile.ToString, export.subtitletrack(export.subtitletrack.Count - 1).state)

                Catch ex As Exception
                    wtrace(ex.Message)
                    MsgBox(importsrt.FileName & " n'a pu être importé", MsgBoxStyle.Critical, "Erreur d'importation")
                Finally
                    Me.Cursor = Cursors.Default
                    FormActivate(True)
                End Try

            End If
        Catch ex As Exception
            wtrace(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            FormActivate(True)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the context menu for the selected track, or cancels it when nothing is selected.
    ''' Every item is made visible first, and then some are hidden again based on the track's origin
    ''' and codec.
    ''' </summary>
    Private Sub SubtitleMenuStrip_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SubtitleMenuStrip.Opening
        Dim itm
        If Me.PisteSubtitle_CLB.SelectedIndex = -1 Then e.Cancel = True : Exit Sub
        For Each itm In Me.SubtitleMenuStrip.Items
            itm.visible = True
        Next


        If CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).sourcetype <> MediaInfoSubtitleType.externe Then
            Select Case CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).Codec
                Case "UTF-8"
                    Me.SupprimerToolStripMenuItem4.Visible = False
                    Me.ExporterToolStripMenuItem1.Visible = True


                ' PGS tracks show only the export entry and return early, so language and flag
                ' checks are not refreshed for them.
                Case "PGS"
                    For Each itm In Me.SubtitleMenuStrip.Items
                        itm.visible = False
                    Next
                    Me.ExporterToolStripMenuItem1.Visible = True
                    Exit Sub
                Case Else
                    ' Embedded codecs other than UTF-8 and PGS get no menu at all.
                    e.Cancel = True
                    Exit Sub
            End Select


        Else
            ' External files can be removed but not exported.
            Me.SupprimerToolStripMenuItem4.Visible = True
            Me.ExporterToolStripMenuItem1.Visible = False

        End If


        For Each itm In Me.LanguageToolStripMenuItem.DropDownItems
            ' Marks the one language entry whose tag's lowercase ISO 639-1 code equals the track's
            ' two-letter code. If nothing matches, every entry is left unchecked.
            If CType(itm.tag, routine.Langages).iso639_1.ToString.ToLower = CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).LanguageTwoLetter Then
                itm.checked = True
            Else
                itm.checked = False
            End If
        Next
        Me.DéfautToolStripMenuItem.Checked = CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).defaut
        Me.ForcéToolStripMenuItem.Checked = CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).forcer
        Me.IncrustationToolStripMenuItem.Checked = CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).genlock
    End Sub

    Private Sub SupprimerToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprimerToolStripMenuItem4.Click
        If Me.PisteSubtitle_CLB.SelectedIndex <= -1 Then Exit Sub
        ' Removes the track object and the list item at the same index, so Tag and Items stay
        ' aligned.
        Dim BufferSTList As List(Of MediaInfoSubtitleTrack) = Me.PisteSubtitle_CLB.Tag : BufferSTList.RemoveAt(Me.PisteSubtitle_CLB.SelectedIndex) : Me.PisteSubtitle_CLB.Items.RemoveAt(Me.PisteSubtitle_CLB.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Copies both the ISO 639-1 and ISO 639-3 codes from the clicked language entry's tag, so the
    ''' two codes on the track always come from the same language.
    ''' </summary>
    Private Sub LanguageToolStripMenuSItem_clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        If Me.PisteSubtitle_CLB.SelectedIndex < 0 Then Exit Sub
        CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).LanguageTwoLetter = CType(sender.tag, routine.Langages).iso639_1
        CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).Language_iso639_3 = CType(sender.tag, routine.Langages).iso639_3
    End Sub

    Private Sub DéfautToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DéfautToolStripMenuItem.Click
        If Me.PisteSubtitle_CLB.SelectedIndex < 0 Then Exit Sub
        ' The check mark is toggled here before CheckState is read, so the track receives the new
        ' state. The same pattern is used for the forced and embed flags.
        sender.checked = Not sender.checked
        CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).defaut = sender.CheckState
    End Sub

    Private Sub ForcéToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForcéToolStripMenuItem.Click
        If Me.PisteSubtitle_CLB.SelectedIndex < 0 Then Exit Sub
        sender.checked = Not sender.checked
        CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).forcer = sender.CheckState
    End Sub

    ''' <summary>
    ''' Extracts the selected embedded subtitle stream to a file. When get_eac3to returns a path it
    ''' uses eac3to; otherwise it uses ffmpeg with a stream copy. The progress bar stands in for the
    ''' timeline slider while the command runs.
    ''' </summary>
    Private Sub ExporterToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExporterToolStripMenuItem1.Click
        If Me.PisteSubtitle_CLB.SelectedIndex < 0 Or export Is Nothing Then Exit Sub
        Dim sfd As New SaveFileDialog
        Try
            Me.Cursor = Cursors.WaitCursor
            FormActivate(False)
            Me.ProgressBar1.Visible = True : Me.ProgressBar1.Value = 0 : Me.TrackBar1.Visible = False
            Me.ToolStripStatusLabel1.Text = ""
            Dim s As MediaInfoSubtitleTrack = Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex)
            ' The ffmpeg output format depends on the codec. UTF-8 gives srt, PGS keeps rawvideo
            ' for a .sup file, and other codecs also keep rawvideo.
            Dim format$ = "rawvideo"
            Select Case s.Codec
                Case "UTF-8"
                    sfd.Filter = "SRT|*.srt|Tous|*.*" : format = "srt"
                Case "PGS"
                    sfd.Filter = "PGS|*.sup|Tous|*.*" : format = "rawvideo"
                Case Else
                    sfd.Filter = "Tous|*.*"
            End Select


            sfd.FilterIndex = 0 : sfd.RestoreDirectory = True
            ' Builds the suggested name from the last StreamOrder entry, the id, the language and
            ' the codec. For example, 3, 4, "fre" and "PGS" give "3#4_fre_PGS".
            ' GetFileNameWithoutExtension drops any text after a final dot.
            sfd.FileName = Path.GetFileNameWithoutExtension(String.Format("{0}#{1}_{2}_{3}", s.StreamOrder(s.StreamOrder.Count - 1), s.id, s.Language_iso639_3, s.Codec))
            If sfd.ShowDialog = DialogResult.OK Then

                Dim sc = New ShellCommande
                If get_eac3to() <> "" Then
                    'eac3to "d:\test.mkv" -progressnumbers 1: "sub.sup"
                    Dim eac3toarg$ = quote(export.sourcefile) & String.Format(" -progressnumbers {0}: {1}", Val(s.StreamOrder.Item(s.StreamOrder.Count - 1)) + 1, quote(sfd.FileName))
                    sc.filename = get_eac3to : sc.arguments = eac3toarg.TrimStart(" "c) : sc.tofexec = ShellCommande.typeofexec.eac3to : sc.outmode = ShellCommande.typeofout.standard
                    wtrace(quote(get_eac3to) & " " & eac3toarg.TrimStart(" "c), Color.Red)
                Else
                    'ffmpeg -i "d:\test.mkv" -vn -an  -map 0:3 -c:s copy -f rawvideo "sub.sup"
                    Dim ffargs = "-y -i " & quote(export.sourcefile) & String.Format(" -vn -an -map 0:{0} -c:s copy -f {1} ", s.StreamOrder.Item(s.StreamOrder.Count - 1), format) & quote(sfd.FileName)
                    sc.filename = get_ffmpeg : sc.arguments = ffargs.TrimStart(" "c) : wtrace(quote(get_ffmpeg) & " " & ffargs.TrimStart(" "c), Color.Red) : sc.tofexec = ShellCommande.typeofexec.ffmpeg
                End If

                ' Command output is traced to the cmd form only while a debugger is attached.
                If Debugger.IsAttached = True Then sc.trace_form = Me.cmd
                sc.out_form = Me.ProgressBar1 : sc.messagestr = "Extraction SOUS-TITRE de " & Path.GetFileName(export.destination) : Me.ToolStripStatusLabel1.Text = "Extraction SOUS-TITRE de " & Path.GetFileName(export.destination) : viewnotify("Extraction SOUS-TITRE de " & Path.GetFileName(export.destination))
                sc.run()
                sc = Nothing
            End If
        Catch ex As Exception
            wtrace(ex.Message)
        Finally
            ' Clears the status text, refreshes the position display and brings back the timeline
            ' slider, whether or not the extraction succeeded.
            Me.ToolStripStatusLabel1.Text = "" : gettimeposition_str() : Me.ProgressBar1.Visible = False : Me.TrackBar1.Visible = True
            FormActivate(True)
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub IncrustationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncrustationToolStripMenuItem.Click
        If Me.PisteSubtitle_CLB.SelectedIndex < 0 Then Exit Sub
        sender.checked = Not sender.checked
        CType(Me.PisteSubtitle_CLB.Tag(Me.PisteSubtitle_CLB.SelectedIndex), MediaInfoSubtitleTrack).genlock = sender.CheckState
    End Sub
#End Region

#Region "capture image"
    ''' <summary>
    ''' Saves the frame at the current position as an image. Without a DirectShow graph, the time is
    ''' the trackbar value halved, so a value of 120 gives 60 seconds. With a graph, the time comes
    ''' from p_MediaPosition.
    ''' </summary>
    Private Sub CapturerImageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CapturerImageToolStripMenuItem.Click
        If export Is Nothing Then Exit Sub
        Dim sfd As New SaveFileDialog
        Try
            Me.Cursor = Cursors.WaitCursor
            FormActivate(False)
            Dim time As Double
            Dim timeframe As Long = 0
            If p_GraphBuilder Is Nothing Then
                time = Me.TrackBar1.Value / 2
                ' The frame number is the time multiplied by the frame rate, rounded up. For
                ' example, 60 s at 25 fps gives frame 1500 and the name suffix "#f1500".
                timeframe = Math.Ceiling(time / (1 / export.v_FrameRate))
            Else
                p_MediaPosition.get_CurrentPosition(time)
                timeframe = Math.Ceiling(time / (1 / export.v_FrameRate))
            End If
            sfd.Filter = "JPEG|*.jpg|Windows BMP|*.bmp|PNG|*.png|Tous|*.*" : sfd.FilterIndex = 0 : sfd.RestoreDirectory = True
            sfd.FileName = Path.GetFileNameWithoutExtension(String.Format("{0}#f{1}", export.source_base, timeframe))
            If sfd.ShowDialog = DialogResult.OK Then
                Using bufImage As Bitmap = framegrabber.grab(export.sourcefile, export.v_Width, export.v_Height, time)
                    ' FilterIndex is one-based. 2 saves BMP and 3 saves PNG; 1 (JPEG) and 4
                    ' ("Tous") both save JPEG.
                    Select Case sfd.FilterIndex
                        Case 2
                            bufImage.Save(sfd.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                        Case 3
                            bufImage.Save(sfd.FileName, System.Drawing.Imaging.ImageFormat.Png)
                        Case Else
                            bufImage.Save(sfd.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                    End Select
                End Using

            End If
        Catch ex As Exception
            wtrace(ex.Message)
        Finally
            FormActivate(True)
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region
    Private Sub VoirRecadrageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VoirRecadrageToolStripMenuItem.Click
        ' Reuses the picture box click handler to show the crop, passing Nothing as the event
        ' arguments.
        PictureBox1_Click(Me.PictureBox1, Nothing)
    End Sub


    Private Sub proc_thread_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles proc_thread.SelectedIndexChanged
        ' The thread choice is saved to settings as soon as it changes.
        My.Settings.processor_thread = sender.SelectedIndex : My.Settings.Save()

    End Sub


    Private Sub ChanelAudio_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChanelAudio.SelectedIndexChanged
        ' When the codec at index 2 is selected, channel choices above index 1 are reset to index
        ' 0. ChanelAudio2 follows the same rule with CodecAudio2.
        If Me.CodecAudio.SelectedIndex = 2 And sender.selectedindex > 1 Then sender.selectedindex = 0
    End Sub
    Private Sub ChanelAudio2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChanelAudio2.SelectedIndexChanged
        If Me.CodecAudio2.SelectedIndex = 2 And sender.selectedindex > 1 Then sender.selectedindex = 0
    End Sub
    Private Sub PToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PToolStripMenuItem.Click
        ' Sets the height to 240 and derives the width from height times get_arcible(export,
        ' True). A product that is already a multiple of My.Settings.Modulo is used as is;
        ' otherwise it goes through GetNextMod. The result is capped at Width_TB.Maximum. For
        ' example, a product of 480 with modulo 16 stays 480. The 360 preset below works the same
        ' way.
        Me.Height_Tx.Text = 240 : Me.Width_TB.Value = Math.Min(IIf(((CDbl(Me.Height_Tx.Text) * get_arcible(export, True)) Mod My.Settings.Modulo) = 0, (CDbl(Me.Height_Tx.Text) * get_arcible(export, True)), GetNextMod((CDbl(Me.Height_Tx.Text) * get_arcible(export, True)), My.Settings.Modulo)), Width_TB.Maximum)
        Me.Height_Tx.Text = 240
    End Sub
    Private Sub PToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PToolStripMenuItem1.Click
        Me.Height_Tx.Text = 360 : Me.Width_TB.Value = Math.Min(IIf(((CDbl(Me.Height_Tx.Text) * get_arcible(export, True)) Mod My.Settings.Modulo) = 0, (CDbl(Me.Height_Tx.Text) * get_arcible(export, True)), GetNextMod((CDbl(Me.Height_Tx.Text) * get_arcible(export, True)), My.Settings.Modulo)), Width_TB.Maximum)
        Me.Height_Tx.Text = 360
    End Sub
End Class

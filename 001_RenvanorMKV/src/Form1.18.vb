Imports System.Drawing.Drawing2D
Imports Renvanor.MKV.mkv
Imports Renvanor.MKV.routine
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Renvanor.MKV.hddvd
Imports DirectShowLib

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Event handlers for the main form that switch the video preview between a frame viewer opened
    ''' from an Avisynth script (AVIview) and a DirectShow graph, switch the two audio bitrate
    ''' panels between variable and constant mode, save and load x264 presets with a SoapFormatter,
    ''' write the sync ranges to an XML file, seek the preview to its start or end, and change the
    ''' batch list layout. The handlers share form state: useVFW picks the preview path, AVIview and
    ''' the DirectShow objects hold whichever preview is open, and TrackBar1 holds the position. The
    ''' Directshow, Ffmsindex and Dgindex menu items first set ComboBox1.SelectedIndex and then run
    ''' the VideoForWindows handler, so every preview reload goes through that one routine.
    ''' </summary>
    Private Sub VideoForWindowsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VideoForWindowsToolStripMenuItem.Click
        useVFW = True
        wtrace(String.Format("useVFW = {0}", useVFW.ToString))
        ' The current trackbar value is read before any viewer is released, so the new viewer can
        ' reopen at the same point.
        AVIview = Nothing
        Dim pos As Double = TrackBar1.Value
        If export IsNot Nothing Then
            ' Any open DirectShow graph is stopped, hidden and released before the Avisynth viewer
            ' is opened, so the two previews are never active together.
            If p_GraphBuilder IsNot Nothing Then
                If p_MediaCtrl IsNot Nothing Then
                    p_MediaCtrl.StopWhenReady()
                    p_VideoWindow.put_Visible(OABool.False)
                End If
                Release_Viewer()
                p_GraphBuilder = Nothing
            End If
            Dim res As Integer
            Try
                ' The picture box gets a blank bitmap of its client size, and the throw on the
                ' next line then always sends control into the Catch block, where the Avisynth
                ' path runs.
                PictureBox1.Image = New Bitmap(PictureBox1.ClientSize.Width, PictureBox1.ClientSize.Height)
                Throw New ApplicationException("Use AvisynthWrap")
            Catch ex1 As Exception
                wtrace(ex1.Message)
                Try
                    AVIview = Nothing
                    AVIview = open_avisynth(export.avs_preview)
                    ' The trackbar value is turned into a frame index and clamped to
                    ' 0..FrameCount-1. For example, pos 20000 at 25 fps gives 20000 / 10000 /
                    ' (1/25) = 50, and 50 is kept if the clip has at least 51 frames.
                    AVIview.Position = Math.Max(0, Math.Min(AVIview.FrameCount - 1, CInt(pos / 10000.0R / (1 / export.v_FrameRate))))
                    Try
                        ' Setting the trackbar to the frame index can fail if the index is outside
                        ' the trackbar's current range. The error is only logged, so drawing still
                        ' goes ahead.
                        TrackBar1.Value = AVIview.position
                    Catch Z As Exception
                        wtrace(Z.Message)
                    End Try
                    init_trackbar(export)
                    AVIview.Draw()
                    gettimeposition_str()
                Catch ex As Exception
                    ' This is the fallback when the Avisynth viewer cannot be opened or
                    ' positioned. The source file is played through viewfile instead, and the
                    ' trackbar is reset with a Nothing export.
                    wtrace(String.Format("Form1.KeyDown() Exception :: {0}", ex.Message))
                    viewfile(export.sourcefile, PictureBox1, TrackBar1)
                    init_trackbar(Nothing)
                    res = 0
                    Try
                        ' The DirectShow position is set from the saved trackbar value divided by
                        ' the frame rate. Any error here and in the trackbar update below is
                        ' ignored, so the fallback preview stays open.
                        res = p_MediaPosition.put_CurrentPosition((pos * 1.0) / export.v_FrameRate)
                        TrackBar1.Value = (pos * 1.0) / export.v_FrameRate * 10000.0R
                    Catch ex2 As Exception
                    End Try
                    ' Clearing useVFW makes the Début and Fin handlers use their DirectShow branch
                    ' for this fallback preview.
                    useVFW = False
                End Try
            End Try
        End If
        ' These two controls are shown even when no export is loaded and nothing was reopened.
        Label19.Visible = True
        ComboBox1.Visible = True
    End Sub
    ''' <summary>
    ''' Each source menu item picks a ComboBox1 index (0, 1 or 2) and then reloads the preview
    ''' through the VideoForWindows handler.
    ''' </summary>
    Private Sub DirectshowToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DirectshowToolStripMenuItem1.Click
        ComboBox1.SelectedIndex = 0
        VideoForWindowsToolStripMenuItem_Click(VideoForWindowsToolStripMenuItem, Nothing)
    End Sub
    Private Sub FfmsindexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FfmsindexToolStripMenuItem.Click
        ComboBox1.SelectedIndex = 1
        VideoForWindowsToolStripMenuItem_Click(VideoForWindowsToolStripMenuItem, Nothing)
    End Sub
    Private Sub DgindexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DgindexToolStripMenuItem.Click
        ComboBox1.SelectedIndex = 2
        VideoForWindowsToolStripMenuItem_Click(VideoForWindowsToolStripMenuItem, Nothing)
    End Sub
    Private Sub ViewMenu_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewMenu.Opened
        ' The Dgindex entry is shown when either get_dgAVCindex or get_dgindex returns a non-empty
        ' string. Both are evaluated because Or does not short-circuit.
        If get_dgAVCindex <> "" Or get_dgindex <> "" Then
            DgindexToolStripMenuItem.Visible = True
        Else
            DgindexToolStripMenuItem.Visible = False
        End If
        ' The preview-mode entry is hidden when Is64bit() returns true and shown otherwise.
        If Is64bit() Then ModePrévisualisationToolStripMenuItem.Visible = False Else ModePrévisualisationToolStripMenuItem.Visible = True
    End Sub
    Private Sub LinkLabel3_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Label6.LinkClicked
        ' The audio mode menu opens at the cursor's screen position, read late-bound through the
        ' sender.
        AudioMenuStrip1.Show(sender.mouseposition.x, sender.mouseposition.y)
    End Sub
    Private Sub VariableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VariableToolStripMenuItem.Click
        DebitAudio.Visible = True
        Taux_Bitrate_Audio.Visible = False
        Label56.Visible = False
        Label57.Visible = False
        ' Label6.Tag records the mode of the first audio track: 0 for variable, with DebitAudio
        ' shown, and 1 for constant, with Taux_Bitrate_Audio and its labels shown.
        Label6.Tag = 0
    End Sub
    Private Sub ConstantToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConstantToolStripMenuItem.Click
        DebitAudio.Visible = False
        Taux_Bitrate_Audio.Visible = True
        Label56.Visible = True
        Label57.Visible = True
        Label6.Tag = 1
    End Sub
    Private Sub Label26_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Label26.LinkClicked
        AudioMenuStrip2.Show(sender.mouseposition.x, sender.mouseposition.y)
    End Sub
    Private Sub VariableToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VariableToolStripMenuItem1.Click
        DebitAudio2.Visible = True
        Taux_Bitrate_Audio2.Visible = False
        Label58.Visible = False
        Label59.Visible = False
        ' Same switch for the second audio track, with the mode kept in Label26.Tag (0 variable, 1
        ' constant).
        Label26.Tag = 0

    End Sub
    Private Sub ConstantToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConstantToolStripMenuItem1.Click
        DebitAudio2.Visible = False
        Taux_Bitrate_Audio2.Visible = True
        Label58.Visible = True
        Label59.Visible = True
        Label26.Tag = 1

    End Sub
    ''' <summary>
    ''' The preset is written with a SoapFormatter, so the file holds a SOAP envelope even though
    ''' the dialog offers .xml.
    ''' </summary>
    Private Sub ExportXMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportXMLToolStripMenuItem.Click
        Dim sfd As New SaveFileDialog
        Try
            Me.Cursor = Cursors.WaitCursor
            FormActivate(False)

            sfd.Filter = "Preset XML|*.xml|Tous|*.*"
            sfd.FilterIndex = 0
            sfd.RestoreDirectory = True

            sfd.FileName = export.source_base
            ' Because And does not short-circuit, the dialog is always shown first. If no preset
            ' is selected, nothing is written and no message appears.
            If sfd.ShowDialog() = Windows.Forms.DialogResult.OK And LV_Presets.SelectedItems.Count > 0 Then
                Try
                    ' si on veut sérialiser d'autre chose que des string ou un integer
                    ' dans une classe il est necessaire de rendre la classe serialisable en ajoutant 
                    ' l'attribut <Serializable()> avant le nom de la classe


                    ' sérialisation
                    Me.Cursor = Cursors.WaitCursor
                    FormActivate(False)
                    ' Presets marked isinternal are refused by throwing, so the Catch block below
                    ' reports the export as failed.
                    If Not CType(LV_Presets.SelectedItems(0).Tag, x264opts).isinternal Then

                        Dim fileStreamOut As Stream = File.Create(sfd.FileName)
                        Dim soapFormatterOut As New SoapFormatter()
                        Try
                            soapFormatterOut.Serialize(fileStreamOut, CType(LV_Presets.SelectedItems(0).Tag, x264opts))
                        Finally
                            ' The stream is closed in Finally, so a serialization error does not
                            ' leave the file open.
                            fileStreamOut.Close()
                        End Try
                    Else
                        Throw New RenvanorException("Tentative de sauvegarde d'un preset interne")
                    End If
                Catch ex3 As Exception
                    wtrace(ex3.Message)
                    MsgBox(sfd.FileName & " n'a pu être exporté", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Erreur d'exportation")
                Finally
                    Me.Cursor = Cursors.Default
                    FormActivate(True)
                End Try

            End If
        Catch ex As Exception
            ' The outer Finally restores the cursor and re-enables the form even if setting up the
            ' dialog fails; the inner Finally has already done this on the normal path.
            wtrace(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            FormActivate(True)
        End Try
    End Sub
    Private Sub ImportXMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportXMLToolStripMenuItem.Click
        Dim ofd As New OpenFileDialog
        Try
            Me.Cursor = Cursors.WaitCursor
            FormActivate(False)

            ofd.Filter = "Preset XML|*.xml|Tous|*.*"
            ofd.FilterIndex = 0
            ofd.RestoreDirectory = True

            ofd.FileName = export.source_base
            If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    ' si on veut sérialiser d'autre chose que des string ou un integer
                    ' dans une classe il est necessaire de rendre la classe serialisable en ajoutant 
                    ' l'attribut <Serializable()> avant le nom de la classe
                    Me.Cursor = Cursors.WaitCursor
                    FormActivate(False)

                    Dim fileStreamIn As Stream = File.OpenRead(ofd.FileName)
                    Dim new_x264 As x264opts
                    Try
                        Dim soapFormatterIn As New SoapFormatter()
                        ' TypesDuProjet is set as the formatter's Binder before Deserialize, so it
                        ' is used when the types named in the stream are resolved.
                        soapFormatterIn.Binder = New TypesDuProjet
                        new_x264 = CType(soapFormatterIn.Deserialize(fileStreamIn), x264opts)
                    Finally
                        fileStreamIn.Close()
                    End Try

                    ' An imported preset with an empty Guid gets a new one before it is compared
                    ' with the existing list.
                    If new_x264.m_id = Guid.Empty Then new_x264.m_id = Guid.NewGuid
                    For Each l As ListViewItem In LV_Presets.Items
                        ' If the imported id matches an internal preset's id, a fresh Guid is
                        ' given, so the import never takes the identity of an internal preset.
                        If CType(l.Tag, x264opts).isinternal And CType(l.Tag, x264opts).m_id.ToString = new_x264.m_id.ToString Then new_x264.m_id = Guid.NewGuid
                    Next
                    ' Imported presets are always marked non-internal, so the export handler will
                    ' accept them later.
                    new_x264.isinternal = False
                    Dim li As ListViewItem = Nothing
                    For Each l As ListViewItem In LV_Presets.Items
                        ' An existing item whose preset Equals the import is reused and only its
                        ' description is updated. If several items match, the last one is kept.
                        If CType(l.Tag, x264opts).Equals(new_x264) Then
                            li = l
                            li.SubItems(1).Text = new_x264.description
                        End If
                    Next
                    If li Is Nothing Then
                        ' When no item matched, a new row is added, titled "preset" if the
                        ' imported title is blank.
                        li = LV_Presets.Items.Add(IIf(new_x264.titre.Trim = "", "preset", new_x264.titre))
                        li.SubItems.Add(new_x264.description)
                    End If
                    li.Tag = Nothing
                    ' The tag holds a Clone of the imported preset rather than the deserialized
                    ' object itself.
                    li.Tag = new_x264.Clone
                    new_x264 = Nothing
                    li.ImageKey = Nothing

                Catch ex3 As Exception
                    wtrace(ex3.Message)
                    MsgBox(ofd.FileName & " n'a pu être importé", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Erreur d'importation")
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
    Private Sub FinToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinToolStripMenuItem.Click
        ' And evaluates both tests. The DirectShow branch runs only when a graph exists and useVFW
        ' is False; otherwise the Avisynth viewer is used if one is open.
        If Not DShow.p_GraphBuilder Is Nothing And Not useVFW Then
            Try
                Dim duration As Double = get_duration()
                Dim res As Integer
                Dim Delai As Double = Math.Round(10 ^ 7 / export.v_FrameRate, 3)
                Dim fs As FilterState
                ' Timer1 is started if it is stopped, and the graph state is then queried with a
                ' 1000 ms timeout before seeking.
                If Not Timer1.Enabled Then Timer1.Start()
                res = p_MediaCtrl.GetState(1000, fs)
                ' The seek goes to 12 frames before the end rather than to the exact end. For
                ' example, duration 120.456 s at 25 fps gives 120.456 - 0.48 = 119.976 s.
                res = p_MediaPosition.put_CurrentPosition(Math.Round(duration, 3) - Math.Round(12 / export.v_FrameRate, 2))
                gettimeposition_str()
            Catch ex As Exception
                wtrace(ex.Message)
            End Try

        ElseIf useVFW And AVIview IsNot Nothing Then
            ' The last frame index is FrameCount - 1. Max(0, …) keeps it at 0 when the clip has no
            ' frames.
            Dim duration As Long = AVIview.FrameCount - 1
            Try
                AVIview.Position = System.Math.Max(0, duration)
                TrackBar1.Value = System.Math.Max(0, duration)
                AVIview.Draw()
                gettimeposition_str()
            Catch ex3 As Exception
                wtrace(ex3.Message)
            End Try
        End If
    End Sub
    Private Sub DébutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DébutToolStripMenuItem.Click

        If Not DShow.p_GraphBuilder Is Nothing And Not useVFW Then
            Try
                ' Seeking to 0 moves the DirectShow preview to the start. The Avisynth branch
                ' below sets frame 0 and the trackbar together and redraws.
                p_MediaPosition.put_CurrentPosition(0)
                gettimeposition_str()
            Catch ex As Exception
                wtrace(ex.Message)
            End Try
        ElseIf useVFW And AVIview IsNot Nothing Then
            Try
                AVIview.Position = 0
                TrackBar1.Value = 0
                AVIview.Draw()
                gettimeposition_str()
            Catch ex3 As Exception
                wtrace(ex3.Message)
            End Try
        End If
    End Sub
    Private Sub SupprimerToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprimerToolStripMenuItem3.Click
        Button5_Click(Button5, Nothing)
    End Sub
    Private Sub SupprimerToutToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprimerToutToolStripMenuItem3.Click
        ' After confirmation, all ranges are removed from ListView1 and the single-delete handler
        ' is run. Both panels are then repainted so that the drawn ranges disappear.
        If MsgBox("Vous etes sur le point de supprimer tous les plages. Etes vous sur ?", MsgBoxStyle.OkCancel, "Alerte") = MsgBoxResult.Ok Then
            ListView1.Items.Clear()
            Button5_Click(Button5, Nothing)
            Panel1.Refresh()
            Panel5.Refresh()
        End If
    End Sub
    Private Sub ExporterXMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExporterXMLToolStripMenuItem.Click
        If export IsNot Nothing Then
            Dim sfd As New SaveFileDialog
            Try
                Me.Cursor = Cursors.WaitCursor
                FormActivate(False)

                sfd.Filter = "Fichier XML|*.xml|Tous|*.*"
                sfd.FilterIndex = 0
                sfd.RestoreDirectory = True

                sfd.FileName = IO.Path.GetFileNameWithoutExtension(export.destination)
                If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    ' maj_export runs before the document is built, and export.resync is read only
                    ' after it.
                    maj_export()

                    ' The empty namespace keeps every element name unqualified in the saved file.
                    Dim ns As XNamespace = XNamespace.Get("")
                    Dim Root As XName = ns.GetName("Clip")
                    Dim Edition As XName = ns.GetName("EditionEntry")
                    Dim Nombre As XName = ns.GetName("Nombre")

                    Dim Entity As XName = ns.GetName("Range")
                    Dim e1 As XName = ns.GetName("ClipRange2Time")
                    Dim e2 As XName = ns.GetName("ClipRange2Frame")

                    Dim sub1 As XName = ns.GetName("ClipStart")
                    Dim sub2a As XName = ns.GetName("ClipSecondStart")
                    Dim sub2b As XName = ns.GetName("ClipFrameStart")
                    Dim sub2c As XName = ns.GetName("ClipMSStart")
                    Dim sub2d As XName = ns.GetName("ClipTimeStart")

                    Dim sub3 As XName = ns.GetName("ChapterEnd")
                    Dim sub4a As XName = ns.GetName("ClipSecondEnd")
                    Dim sub4b As XName = ns.GetName("ClipFrameEnd")
                    Dim sub4c As XName = ns.GetName("ClipMSEnd")
                    Dim sub4d As XName = ns.GetName("ClipTimeEnd")

                    Dim doc As New XDocument(New XDeclaration("1.0", Nothing, Nothing))
                    ' The root is Clip > EditionEntry, with Nombre set to the number of sync
                    ' points. Each range is then appended under EditionEntry.
                    doc.Add(New XElement(Root, New XElement(Edition, New XElement(Nombre, export.resync.Count))))

                    ' xt refers to the same XDocument as doc, so nodes added through xt are what
                    ' gets saved.
                    Dim xt As XDocument = doc
                    ' Each SyncPoint becomes a Range element with its span as time and as frames,
                    ' then a ClipStart group and an end group named ChapterEnd. Each group holds
                    ' seconds, frame, milliseconds and time text.
                    For Each sp As SyncPoint In export.resync
                        Dim newnode As XElement = New XElement(Entity, New XElement(e1, sp.PlageToTime), New XElement(e2, sp.PlageToFrame), _
                        New XElement(sub1, New XElement(sub2a, sp.debut), New XElement(sub2b, sp.DebutToFrame), _
                        New XElement(sub2c, sp.DebutToMS), New XElement(sub2d, sp.DebutToTime)), _
                        New XElement(sub3, New XElement(sub4a, sp.fin), New XElement(sub4b, sp.FinToFrame), _
                         New XElement(sub4c, sp.FinToMS), New XElement(sub4d, sp.FinToTime)))

                        xt.Element("Clip").Element("EditionEntry").Add(newnode)

                    Next
                    ' Save writes to the file chosen in the dialog. Any exception is logged in the
                    ' Catch block, and the cursor and form are restored in Finally.
                    xt.Save(sfd.FileName)


                End If
            Catch ex As Exception
                wtrace(ex.Message)
            Finally
                Me.Cursor = Cursors.Default
                FormActivate(True)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' These four items only change how Batch_LV lays out its items: large icons, details, small
    ''' icons or list.
    ''' </summary>
    Private Sub GrandesIcônesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrandesIcônesToolStripMenuItem.Click
        Batch_LV.View = View.LargeIcon
    End Sub
    Private Sub DétailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DétailsToolStripMenuItem.Click
        Batch_LV.View = View.Details
    End Sub
    Private Sub PetitesIcônesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PetitesIcônesToolStripMenuItem.Click
        Batch_LV.View = View.SmallIcon
    End Sub
    Private Sub ListeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeToolStripMenuItem.Click
        Batch_LV.View = View.List
    End Sub
End Class

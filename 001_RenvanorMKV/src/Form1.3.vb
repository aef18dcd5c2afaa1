' Imports a media file and drives its encoding. import_file wraps the source in a fileexport,
' fills the info tree through viewinfo, and opens a preview: Avisynth through AVIview when useVFW
' is set, otherwise a DirectShow graph. It then seeds the sync-point and chapter lists from the
' file's duration, frame rate and text tracks. start_coding, started from Button2 with modifier
' keys choosing the mode, logs a summary of the shared export object to cmd, locks the form, runs
' the mode's routine and restores the UI in a Finally block. It then writes the elapsed time to
' the matching batch row.
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports DirectShowLib

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Holds the form's WindowState, captured in start_coding just before the encode routine runs.
    ''' </summary>
    Public _WindowState As Object
    Private n As Integer
    Private r As Integer

    Public Function import_file(ByVal sourcefile As String) As fileexport
        Dim fe As New fileexport(sourcefile)
        ' The crop flag comes from the auto-crop checkbox when the file is imported, so changing
        ' the box later does not change this fileexport.
        fe.crop = AutoCrop_CB.Checked
        Destination_TB.Text = fe.destination
        wtrace(String.Concat("Nom : ", fe.source_sansext, System.Environment.NewLine _
                        , "Codec/String : ", getmediainfofile(sourcefile, "Codec/String", StreamKind.General), System.Environment.NewLine _
                        , "Codec        : ", getmediainfofile(sourcefile, "Codec", StreamKind.General), System.Environment.NewLine _
                        , "Codec VIDEO  : ", getmediainfofile(sourcefile, "Codec", StreamKind.Visual), System.Environment.NewLine _
                        , "Codec AUDIO  : ", getmediainfofile(sourcefile, "Codec/String", StreamKind.Audio), System.Environment.NewLine))
        ' Timer1 runs only while viewinfo rebuilds the info tree.
        Timer1.Start()
        viewinfo(fe)
        Timer1.Stop()
        ' The previous preview is released before a new one is opened, in both the Avisynth and
        ' DirectShow paths.
        release_AVIView()
        If useVFW Then
            ' Any running DirectShow graph is stopped, hidden and dropped first, so the Avisynth
            ' preview does not draw alongside it.
            If p_GraphBuilder IsNot Nothing Then
                If p_MediaCtrl IsNot Nothing Then
                    p_MediaCtrl.Stop()
                    p_VideoWindow.put_Visible(OABool.False)
                End If
                Release_Viewer()
                p_GraphBuilder = Nothing
            End If
            Try
                repaint_picturebox(PictureBox1)
                ' The exception is always caught by the matching Catch below, so after the repaint
                ' control always continues in the Avisynth preview path.
                Throw New ApplicationException("Use AvisynthWrap")
            Catch ex As Exception
                wtrace(ex)
                Try
                    AVIview = open_avisynth(fe.avs_preview)
                    ' The preview starts at position 1, and the trackbar is set from it before
                    ' init_trackbar configures its range; a rejected value is only logged.
                    AVIview.Position = 1
                    Try
                        TrackBar1.Value = AVIview.position
                    Catch ex_avi As Exception
                        wtrace(ex_avi)
                    End Try
                    init_trackbar(fe)
                    AVIview.Draw()
                    gettimeposition_str()
                Catch ex1 As Exception
                    ' If Avisynth cannot open the preview script, the code falls back to
                    ' DirectShow and clears useVFW, so later imports go straight to the Else
                    ' branch.
                    wtrace(String.Format("Form1.Import_File() Exception :: {0}", ex1.Message))
                    viewfile(fe.sourcefile, PictureBox1, TrackBar1)
                    init_trackbar(Nothing)
                    Dim result As Integer = 0
                    ' The trackbar value is divided by the frame rate to give seconds. At 25 fps a
                    ' value of 50 seeks to 2 s, and the next line then turns the trackbar into
                    ' milliseconds (2000).
                    result = p_MediaPosition.put_CurrentPosition(TrackBar1.Value / fe.v_FrameRate)
                    Try
                        TrackBar1.Value = TrackBar1.Value / fe.v_FrameRate * 1000
                    Catch ex2 As Exception
                    End Try
                    useVFW = False
                End Try
            End Try
        Else
            viewfile(fe.sourcefile, PictureBox1, TrackBar1)
            init_trackbar(fe)
        End If
        If fe IsNot Nothing Then
            With fe
                ListView1.Items.Clear()
                Dim lvi As ListViewItem = ListView1.Items.Add(FrameIn.Text)
                lvi.Selected = True
                Dim sp As SyncPoint
                If p_GraphBuilder Is Nothing Then
                    ' The sync point spans the whole file and ends one frame before the duration.
                    ' A 10 s file at 25 fps gives an end of 10 - 0.04 = 9.96 s.
                    sp = New SyncPoint(0, CDbl(fe.duration_s - (1 / fe.v_FrameRate)), fe.Delay, CDbl(fe.v_FrameRate), fe.v_FrameCount)
                Else
                    'empeche le positionnement a 1 car muxage entrainNT un décalage
                    sp = New SyncPoint(0, CDbl(fe.duration_s - (1 / fe.v_FrameRate)), fe.Delay, CDbl(fe.v_FrameRate), fe.v_FrameCount)
                End If
                lvi.Tag = sp
                refresh_item(lvi)
                FrameIn.Text = String.Format("{0}", sp.DebutToFrame)
                FrameOut.Text = String.Format("{0}", sp.FinToFrame)
                FrameDelay.Text = String.Format("{0}", sp.Delay)
                ' The frame count is replaced by the sync point's last frame, so later code sees
                ' the frame count as computed by SyncPoint.
                fe.v_FrameCount = sp.FinToFrame
                ListView2.Items.Clear()
                For Each t As MediaInfoTextTrack In .texttrack
                    For Each ch As MediaInfoTextChapterTrack In t.chapter
                        Dim x As ListViewItem = ListView2.Items.Add(ch.libelle)
                        ' Each chapter is created with its start time as both start and end, at
                        ' the video frame rate and with the language and country from settings.
                        x.Tag = New Chapitre(ch.libelle, ch.starttime, ch.starttime, CDbl(.v_FrameRate), My.Settings.Chapter_Language, My.Settings.Chapter_Country)
                        ListView2.SelectedItems.Clear()
                        x.Selected = True
                        Panel1.Refresh()
                        refresh_item_chapitre(x)
                        Debut_chapter_txt.Text = DirectCast(x.Tag, Chapitre).DebutToFrame
                        Libelle_chapter_txt.Text = DirectCast(x.Tag, Chapitre).libelle
                        ' A click on column 1 is simulated after each chapter is added, so the
                        ' chapter list is re-sorted on every insertion.
                        ListView2_ColumnClick(ListView2, New ColumnClickEventArgs(1))
                    Next
                Next
            End With
        End If
        Return fe
    End Function

    Public Sub start_coding(ByVal mode_c As coding_mode)
        Dim debut_coding_time As DateTime = Now
        Dim end_coding_time As DateTime = Nothing
        Dim duration_coding_time As TimeSpan = Nothing
        Me.Cursor = Cursors.WaitCursor
        ' The form is disabled and the trackbar hidden until the Finally block restores them, even
        ' if encoding throws.
        FormActivate(False)
        ProgressBar1.Visible = True
        ProgressBar1.Value = 0
        TrackBar1.Visible = False
        ToolStripStatusLabel1.Text = ""
        If Debugger.IsAttached Then TabControl1.SelectedTab = TabPage2
        cmd.Clear()
        cmd.AppendText("Dossier de travail =" & export.pathwork)
        cmd.AppendText(vbNewLine)
        cmd.AppendText(String.Format("Taille d'origine = {0} x {1}", export.v_Width, export.v_Height))
        cmd.AppendText(vbNewLine)
        ' The crop rectangle is logged only when auto-crop is off, since it is then the rectangle
        ' that applies.
        If Not export.crop Then
            cmd.AppendText(String.Format("Crop x = {0} y = {1} w = {2} h = {3} ", export.croprectangle.X, export.croprectangle.Y, export.croprectangle.Width, export.croprectangle.Height))
            cmd.AppendText(vbNewLine)
        End If

        cmd.AppendText("Video Track" & vbNewLine)
        For Each x As MediaInfoVideoTrack In export.videotrack
            cmd.AppendText(x.id & " :: " & x.info & vbNewLine)
        Next
        cmd.AppendText("Audio Track" & vbNewLine)
        For Each x As MediaInfoAudioTrack In export.audiotrack
            cmd.AppendText(x.id & " :: " & x.info & vbNewLine)
        Next
        cmd.AppendText("Subtitle Track" & vbNewLine)
        For Each x As MediaInfoSubtitleTrack In export.subtitletrack
            cmd.AppendText(x.id & " :: " & x.info & vbNewLine)
        Next
        ' maj_export runs before export is cloned or encoded, so every mode receives the object as
        ' it stands after this call.
        Me.maj_export()
        _WindowState = Me.WindowState
        Try
            Select Case mode_c
                Case coding_mode.multi
                    wtrace(String.Format("Encodages multiples du fichier {0}", export.destination))
                    ' The multi, intro and synchro modes receive a clone of export, while the
                    ' normal mode encodes the shared export object itself.
                    Encodage_Multiple(export.Clone)
                Case coding_mode.intro
                    wtrace(String.Format("Encodage Intro du fichier {0}", export.destination))
                    Encodage_Intro(export.Clone)
                Case coding_mode.synchro
                    wtrace(String.Format("Encodage Synchro du fichier {0}", export.destination))
                    Encodage_Synchro(export.Clone)
                Case Else
                    wtrace(String.Format("Encodage du fichier {0}", export.destination))
                    encode(export, False)
            End Select
        Finally
            keythreadexit = False
            ToolStripStatusLabel1.Text = ""
            gettimeposition_str()
            ProgressBar1.Visible = False
            TrackBar1.Visible = True
            Me.Cursor = Cursors.Default
            FormActivate(True)
        End Try
        ' If an encode routine throws, the Finally block still runs but the exception propagates,
        ' so this timing and the batch update are skipped.
        end_coding_time = Now
        duration_coding_time = end_coding_time.Subtract(debut_coding_time)
        For Each x As ListViewItem In Batch_LV.Items
            ' Only batch rows whose Tag equals export are updated. A row shows the elapsed time if
            ' the destination file exists, otherwise "Erreur".
            If export.Equals(x.Tag) Then
                If IO.File.Exists(export.destination) Then
                    x.SubItems(1).Text = String.Format("{0:T}", duration_coding_time.ToString)
                Else
                    x.SubItems(1).Text = "Erreur"
                End If
            End If
        Next
        wtrace(String.Format("Temps d'encodage : {0}", duration_coding_time.ToString))
    End Sub

    Public Sub viewinfo(ByVal fe As fileexport)
        TreeView1.Nodes.Clear()
        TreeView1.Nodes.Add("General", "Général")
        TreeView1.Nodes.Add("Video", "Vidéo")
        ' Audio nodes are keyed "Audio" for one track and "Audio #1", "Audio #2"… for several;
        ' with no track a single "Audio" node is labelled as empty. Subtitle nodes follow the same
        ' scheme but are omitted when there are none.
        If fe.audiotrack.Count = 1 Then
            TreeView1.Nodes.Add("Audio", "Audio")
        ElseIf fe.audiotrack.Count > 1 Then
            For i As Integer = 1 To fe.audiotrack.Count
                TreeView1.Nodes.Add(String.Format("Audio #{0}", i), String.Format("Audio #{0}", i))
            Next
        Else
            TreeView1.Nodes.Add("Audio", "Audio :: aucune piste son")
        End If

        If fe.subtitletrack.Count = 1 Then
            TreeView1.Nodes.Add("Text", "Sous-Titre")
        ElseIf fe.subtitletrack.Count > 1 Then
            For i As Integer = 1 To fe.subtitletrack.Count
                TreeView1.Nodes.Add(String.Format("Text #{0}", i), String.Format("Sous-Titre #{0}", i))
            Next

        End If
        For Each x In fe.infomedia
            ' The key splits on the character ":", so "Video::Format" splits
            ' into "Video", "" and "Format". The node key is at index 0 and the field name at
            ' index 2.
            Dim i() As String = x.key.split(":"c)
            ' A section named in an infomedia key that has no node yet gets a new root node.
            If Not TreeView1.Nodes.ContainsKey(i(0)) Then TreeView1.Nodes.Add(i(0), i(0))
            ' Later ID and "Nom complet" entries insert at index 0 and push earlier ones down, so
            ' the last of them to arrive is shown first.
            If i(2).Equals("ID") Then
                TreeView1.Nodes(i(0)).Nodes.Insert(0, i(2) & " = " & x.value)
            ElseIf i(2).Equals("Format") Then
                ' Math.Min caps the insert index at the current child count, so a "Format" line
                ' goes second, or first when the node is still empty, and Insert is never given an
                ' index past the end.
                TreeView1.Nodes(i(0)).Nodes.Insert(Math.Min(1, TreeView1.Nodes(i(0)).Nodes.Count), i(2) & " = " & x.value)
            ElseIf i(2).Contains("Format") Then
                TreeView1.Nodes(i(0)).Nodes.Insert(Math.Min(2, TreeView1.Nodes(i(0)).Nodes.Count), i(2) & " = " & x.value)
            ElseIf i(2).Equals("Nom complet") Then
                TreeView1.Nodes(i(0)).Nodes.Insert(0, i(2) & " = " & x.value)
            Else
                TreeView1.Nodes(i(0)).Nodes.Add(i(2) & " = " & x.value)
            End If
        Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Modifier keys are compared exactly: Ctrl+Shift selects multi, Shift alone intro, Ctrl
        ' alone synchro, and any other combination, such as Alt with Shift, selects normal.
        If Control.ModifierKeys = (Keys.Control Or Keys.Shift) Then
            start_coding(coding_mode.multi)
        ElseIf Control.ModifierKeys = Keys.Shift Then
            start_coding(coding_mode.intro)
        ElseIf Control.ModifierKeys = Keys.Control Then
            start_coding(coding_mode.synchro)
        Else
            start_coding(coding_mode.normal)
        End If
    End Sub
End Class

Imports System.IO
Imports Structures
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Used by DShow
    Public useVFW As Boolean = False    ' use the AVI playing instead of the DirectShow Video Player ?
    Public AVIview As Object = Nothing 'VFW AVI Viewer
    Public PosStr As String = ""

    Public preset_table() As String = {"Automatique", "ultrafast", "superfast", "veryfast", "faster", "fast", "medium", "slow", "slower", "veryslow"}
    ''' <summary>
    ''' The text "0x8000" is parsed as base-16 and gives 32768, so WM_GRAPHNOTIFY below works out to
    ''' 32769.
    ''' </summary>
    Private He As Integer = Convert.ToInt32("0x8000", 16)
    Public WM_GRAPHNOTIFY As Integer = He + 1
    ''' <summary>
    ''' Pumps pending window messages first so the UI can repaint, traces the message, and mirrors
    ''' it into the tray icon only while that icon is visible.
    ''' </summary>
    Public Sub viewnotify(ByVal s As String)
        Application.DoEvents()
        wtrace(String.Format("Notification = '{0}'", s))
        If NotifyIcon1.Visible Then
            With NotifyIcon1
                .BalloonTipText = s
                ' NotifyIcon.Text rejects text of 64 characters or more, so the tooltip is cut to
                ' at most 63: a 100-character message keeps its first 63, and a 10-character one
                ' is left as is.
                .Text = s.Substring(0, Math.Min(63, s.Length))
            End With
        End If
    End Sub
    Public move_width As Boolean = True, no_combobox2 As Boolean = False

    Sub New()
        InitializeComponent()
        ' Under a debugger the default trace output is kept; otherwise the log file in local
        ' application data is overwritten on each start, and the cleared listeners leave that file
        ' as the only trace target.
        If Not System.Diagnostics.Debugger.IsAttached Then
            _sw = New IO.StreamWriter(IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)).FullName + "\renvanor.MKV.log", False)
            _tl = New TextWriterTraceListener(_sw)
            Trace.Listeners.Clear()
            Trace.Listeners.Add(_tl)
            ' AutoFlush pushes each wtrace line to disk at once, so the log is complete even if
            ' the process ends abruptly.
            Trace.AutoFlush = True
        End If
        wtrace(Application.ProductName)
        ' Underlines the product name with as many asterisks as it has characters.
        wtrace(StrDup(Len(Application.ProductName), "*"))
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' isdefault keeps Button2's state only if an exception skips both later assignments; that
        ' value then picks which controls the Finally block re-enables.
        Dim ofd As New OpenFileDialog, imported As Boolean = False, isdefault As Boolean = Button2.Enabled
        Try
            Cursor = Cursors.WaitCursor
            FormActivate(False)

            ofd.Filter = "Video MPEG|*.mpg;*.m2t;*.mod;*.tod;*.vob|Video AVI|*.avi;*.dv|Autres formats|*.mov;*.flv;*.mts;*.mp4;*.wmv;*.m2ts;*.ts;*.mkv|Tous|*.*"
            ofd.FilterIndex = My.Settings.OpenFileDialog_Filter
            ofd.RestoreDirectory = True
            ofd.Multiselect = False
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                imported = True
                wtrace(String.Concat("Importation du fichier ", ofd.FileName, " (", New IO.FileInfo(ofd.FileName).Length.ToString, " bytes)"))
                Dim affiche As Boolean = True
                ' If the current export is already queued in the batch list, its working folder
                ' must survive, so the cleanup below is skipped.
                For Each i As ListViewItem In Batch_LV.Items
                    If CType(i.Tag, fileexport).Equals(export) Then affiche = False
                Next
                If CheckBox4.Checked And export IsNot Nothing And affiche Then
                    If IO.Directory.Exists(export.pathwork) Then
                        IO.Directory.Delete(export.pathwork, True)
                    End If
                End If
                export = Nothing
                export = import_file(ofd.FileName)
                refresh_item()
                ' These throws land in the Catch below, which only traces the message; the form is
                ' then restored in Finally.
                If export.videotrack.Count < 1 Then Throw New RenvanorException("Le fichier ne comporte aucune piste vidéo" + vbCrLf + "Importation impossible", True, False)
                If export.audiotrack.Count < 1 Then Throw New RenvanorException("Le fichier ne comporte aucune piste audio" + vbCrLf + "Importation impossible", True, False)
                PisteVideo.Items.Clear()
                For Each mivt As MediaInfoVideoTrack In export.videotrack
                    PisteVideo.Items.Add(String.Concat(mivt.StreamKindPos.ToString, " :: ", mivt.info))
                Next
                PisteVideo.SelectedIndex = 0
                Dim idx As Integer
                pisteaudio.Items.Clear() : pisteaudio.Items.Add("-")
                PisteAudio2.Items.Clear() : PisteAudio2.Items.Add("-")
                For Each mioa As MediaInfoAudioTrack In export.audiotrack
                    idx = pisteaudio.Items.Add(String.Concat(mioa.StreamKindPos.ToString, " :: ", IIf(mioa.Language <> "", String.Format("({0}) ", mioa.Language), ""), _
                                                             IIf(mioa.Format_Commercial <> "", String.Format("{0} ", mioa.Format_Commercial), ""), _
                                                             IIf(mioa.channels <> "", String.Format("{0} ch. ", mioa.channels), "")))
                    mioa.StreamListIndex = idx
                    ' Each track with a known two-letter code overwrites the language choice, so
                    ' the last matching track wins here; Language_1 is then reset to the first
                    ' track below, while Language_2 keeps the last match.
                    For Each lg As Langages In langues
                        If lg.iso639_1 = mioa.LanguageTwoLetter Then
                            Language_1.SelectedIndex = Language_1.Items.IndexOf(String.Format("{0} ({1})", lg.iso639_2, lg.Francais))
                            Exit For
                        End If
                    Next
                    idx = PisteAudio2.Items.Add(String.Concat(mioa.StreamKindPos.ToString, " :: ", IIf(mioa.Language <> "", String.Format("({0}) ", mioa.Language), ""), _
                                                         IIf(mioa.Format_Commercial <> "", String.Format("{0} ", mioa.Format_Commercial), ""), _
                                                         IIf(mioa.channels <> "", String.Format("{0} ch. ", mioa.channels), "")))
                    mioa.StreamListIndex = idx
                    For Each lg As Langages In langues
                        If lg.iso639_1 = mioa.LanguageTwoLetter Then
                            Language_2.SelectedIndex = Language_2.Items.IndexOf(String.Format("{0} ({1})", lg.iso639_2, lg.Francais))
                            Exit For
                        End If
                    Next
                Next
                If pisteaudio.Items.Count Then
                    pisteaudio.SelectedIndex = 1
                    Audio1.Enabled = True
                    For Each lg As Langages In langues
                        If lg.iso639_1 = export.audiotrack(pisteaudio.SelectedIndex - 1).LanguageTwoLetter Then
                            Language_1.SelectedIndex = Language_1.Items.IndexOf(String.Format("{0} ({1})", lg.iso639_2, lg.Francais))
                            Exit For
                        End If
                    Next
                    PisteAudio2.SelectedIndex = 0
                    ' More than two items means at least two real tracks besides "-": one track
                    ' gives a count of 2 and keeps the second audio group hidden.
                    If pisteaudio.Items.Count > 2 Then
                        Audio2.Visible = True
                    Else
                        Audio2.Visible = False
                    End If
                Else
                    Audio1.Enabled = False
                End If
                PisteSubtitle_CLB.Items.Clear()
                If export.subtitletrack.Count Then
                    Dim idxsub As Integer
                    For Each msub As MediaInfoSubtitleTrack In export.subtitletrack
                        idxsub = PisteSubtitle_CLB.Items.Add(msub.info)
                        ' Each subtitle starts with the check state stored on its track object;
                        ' the collection itself is kept in Tag for later use.
                        PisteSubtitle_CLB.SetItemCheckState(idxsub, msub.state)
                    Next
                    PisteSubtitle_CLB.Visible = True
                End If
                PisteSubtitle_CLB.Tag = export.subtitletrack

                ' The minimum is 160 or the source width if that is smaller, so it never exceeds
                ' the maximum: a 120-pixel source gives 120 to 120.
                Width_TB.Minimum = Math.Min(160, export.v_Width)
                Width_TB.Maximum = export.v_Width
                Width_TB.Value = export.v_Width
                Width_TB_ValueChanged(Width_TB, Nothing)
                ' Only the third sizing choice (index 2) shows the explicit width and height
                ' boxes.
                Select Case Dimension.SelectedIndex
                    Case 2
                        Width_Tx.Visible = True : Width_Lbl.Visible = True
                        Height_Tx.Visible = True : Height_Lbl.Visible = True
                    Case Else
                        Width_Tx.Visible = False : Width_Lbl.Visible = False
                        Height_Tx.Visible = False : Height_Lbl.Visible = False
                End Select
                Width_Tx.Text = export.w_dest
                Height_Tx.Text = export.h_dest
                Width_TB_ValueChanged(Width_TB, Nothing)
                ' The chosen filter is saved so the next dialog opens on the same file type.
                My.Settings.OpenFileDialog_Filter = ofd.FilterIndex
                My.Settings.Save()
                isdefault = True
            Else
                isdefault = True
            End If

        Catch ex As Exception
            wtrace(String.Format("button1() Exception = {0}", ex.Message))
        Finally
            Cursor = Cursors.Default
            ' The else path reopens only the two tab pages and the two buttons, leaving the rest
            ' of the form disabled.
            If isdefault Then
                FormActivate(isdefault)
            Else
                TabControl1.SelectedTab = TabPage6
                TabPage6.Enabled = True
                ' ctrl is late-bound, so .enabled is resolved at run time on each control.
                For Each ctrl In TabPage6.Controls
                    ctrl.enabled = True
                Next
                TabPage8.Enabled = True
                For Each ctrl In TabPage8.Controls
                    ctrl.enabled = True
                Next
                Button1.Enabled = True
                Button6.Enabled = True
            End If

            ' Without a DirectShow graph, the seek bar is set up for either the VFW viewer (in
            ' frames) or the still preview (in seconds).
            If p_GraphBuilder Is Nothing Then
                With TrackBar1
                    If useVFW And AVIview IsNot Nothing Then
                        Try
                            .Maximum = AVIview.FrameCount - 1
                            .Minimum = 0
                            .Value = 0
                            ' A tick every ten seconds of frames: at 25 fps the tick spacing is
                            ' 250 frames.
                            .TickFrequency = CType(export.v_FrameRate * 10, Integer)
                            .Update()
                            AVIview.Position = 0
                        Catch ex As Exception
                            wtrace(String.Format("Button1.Click() Exception :: {0}", ex.Message))
                        End Try
                    ElseIf Not export Is Nothing Then
                        ' The maximum is the duration minus one frame, rounded to an integer: 120
                        ' s at 25 fps gives 119.96, stored as 120, and the tick spacing 11.996
                        ' becomes 12.
                        .Maximum = export.duration_s - 1 / export.v_FrameRate
                        .Value = 0
                        .TickFrequency = CType((export.duration_s - 1 / export.v_FrameRate) / 10, Integer)
                        .Update()
                    End If
                End With
                If export IsNot Nothing And Not useVFW Then
                    ' Draws the crop rectangle over the preview picture box.
                    viewcrop(export.croprectangle, PictureBox1, True, export.crop)
                End If
            End If
            ' An import was attempted but left no export, so any DirectShow window is hidden, the
            ' graph is dropped, the preview is blanked and the user is told the file cannot be
            ' converted.
            If export Is Nothing And imported Then
                If p_GraphBuilder IsNot Nothing Then
                    p_VideoWindow.put_Visible(DirectShowLib.OABool.False)
                    p_GraphBuilder = Nothing
                End If

                FormActivate(False)
                Button1.Enabled = True
                TabControl1.SelectedTab = TabPage6
                PictureBox1.Refresh()
                repaint_picturebox(PictureBox1)
                MsgBox(String.Format("Le fichier {0} ne peut être converti", New IO.FileInfo(ofd.FileName).Name), MsgBoxStyle.Critical)
                ' The trace records the path and the general "Format" that MediaInfo reports, to
                ' help identify unsupported files.
                wtrace(String.Format("Tentative d'importation d'un fichier incompatible" + vbCrLf + "{0}" + vbCrLf + "{1}", ofd.FileName, getmediainfofile(ofd.FileName, "Format", StreamKind.General)))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the box's image with a new bitmap of its current size, filled with black.
    ''' </summary>
    Public Sub repaint_picturebox(Optional ByVal pb As PictureBox = Nothing)
        ' effectue un rafraichissement du picturebox1
        Dim bmp As New Bitmap(pb.Width, pb.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.Clear(Color.Black)
        pb.Image = bmp
        ' Only the Graphics object is disposed; the bitmap stays in use as the box's image.
        g.Dispose()
        g = Nothing
    End Sub
    ''' <summary>
    ''' With no argument every row of ListView1 is refreshed through the recursive call; each row's
    ''' Tag must hold a SyncPoint.
    ''' </summary>
    Public Sub refresh_item(Optional ByVal i As System.Windows.Forms.ListViewItem = Nothing)
        If i Is Nothing Then
            For Each item As ListViewItem In ListView1.Items
                refresh_item(item)
            Next
        Else
            With i
                Dim plage As SyncPoint = CType(i.Tag, SyncPoint)
                .Text = plage.PlageToTime
                ' SubItems counts the item's own text as entry 0, so a count below 2 means the
                ' frame column is still missing and must be added rather than updated.
                If i.SubItems.Count < 2 Then
                    i.SubItems.Add(CType(i.Tag, SyncPoint).PlageToFrame)
                Else
                    i.SubItems(1).Text = CType(i.Tag, SyncPoint).PlageToFrame
                End If
                ' The delay goes in column 2 by the same add-or-update rule, so calling this again
                ' on a row never duplicates columns.
                If i.SubItems.Count < 3 Then
                    i.SubItems.Add(CType(i.Tag, SyncPoint).delay)
                Else
                    i.SubItems(2).Text = CType(i.Tag, SyncPoint).delay
                End If
            End With
        End If
    End Sub

End Class

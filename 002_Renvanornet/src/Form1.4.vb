' Runs batch jobs over the checked rows of ListView1, where sub-item 1 holds the source path and
' sub-item 2 the destination path. Button12 demuxes each MPEG source into the temp folder, picks
' the extracted video and audio files, remuxes them into a .mpg, then cleans up and can copy
' timestamps. Button17 builds a script per item with make_avs and hands it to AVS2AVI, and
' Button13 previews items in PictureBox1. Timer1 and TrackBar1 keep a playback position in step
' through the shared mp, bs and fg objects. Each batch handler locks the UI inside a Try whose
' Finally restores it, so one exception ends the whole batch.
Imports System.IO
Imports DirectShowLib

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The UI culture is changed before InitializeComponent so that the designer code loads its
    ''' localized resources for that culture.
    ''' </summary>
    Public Sub New()

        ' An empty Language setting falls back to French; any other value is passed to
        ' ChangeUICulture as a culture name.
        If My.Settings.Language = "" Then
            My.Application.ChangeUICulture("fr-FR")
        Else
            My.Application.ChangeUICulture(My.Settings.Language)
        End If


        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        subtitle_show(sender)
    End Sub


    ''' <summary>
    ''' sender is typed Object, so reading Checked is late-bound and sender must expose that
    ''' property at run time. The six subtitle controls are always shown or hidden together.
    ''' </summary>
    Public Sub subtitle_show(ByVal sender As Object)
        Mask_Subtitle.Visible = sender.checked
        Label37.Visible = sender.checked
        Label38.Visible = sender.checked
        Font_Subtitle.Visible = sender.checked
        V_Subtitle.Visible = sender.checked
        H_Subtitle.Visible = sender.checked
    End Sub

    ''' <summary>
    ''' The progress maximum is the checked count, but the bar only advances for items that are
    ''' actually converted, so skipped items leave it short. The width of 474 makes room for
    ''' LabelProgress, and Finally restores it to 904.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click


        Me.Cursor = Cursors.WaitCursor
        FormActivate(False)
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = ListView1.CheckedItems.Count
        ProgressBar1.Value = 0
        ProgressBar1.Width = 474


        Try
            ' Every row is visited, not just the checked ones, so each later step tests
            ' item.Checked itself.
            For Each item As ListViewItem In ListView1.Items
                Dim remplace As Boolean = True
                Dim audio_src As String = ""
                Dim isvideo_src As Boolean = False

                ' The output name is sub-item 2 passed through sans_extension with ".mpg"
                ' appended. The same expression is rebuilt each time the output path is needed
                ' below.
                Dim fic As New FileInfo(sans_extension(item.SubItems(2).Text) & ".mpg")
                ' The prompt appears only when the output exists, MsgRemplace is on and the row is
                ' checked. Answering No clears remplace, which skips the item.
                If fic.Exists = True And My.Settings.MsgRemplace = True Then
                    If item.Checked = True AndAlso MessageBox.Show("Le fichier " & sans_extension(item.SubItems(2).Text) & ".mpg" & " existe !" & Environment.NewLine & "Voulez vous le remplacer ?", _
               "Info", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        remplace = False
                    End If
                End If
                fic = Nothing

                ' A source is accepted only when the general format is BDAV or MPEG-PS and the
                ' visual format is MPEG Video. Any other pair is skipped without a message and
                ' without advancing the bar.
                If getinfofile(item.SubItems(1).Text, "Format", StreamKind.General) = "BDAV" And getinfofile(item.SubItems(1).Text, "Format", StreamKind.Visual) = "MPEG Video" Then isvideo_src = True
                If getinfofile(item.SubItems(1).Text, "Format", StreamKind.General) = "MPEG-PS" And getinfofile(item.SubItems(1).Text, "Format", StreamKind.Visual) = "MPEG Video" Then isvideo_src = True


                If item.Checked And remplace And isvideo_src Then
                    LabelProgress.Visible = True
                    ' The counter uses Value + 1 over the checked count, so after two finished
                    ' items out of five it reads "(3/5)".
                    LabelProgress.Text = "Conversion de " & getinfofile(item.SubItems(1).Text, "FileName", StreamKind.General) & " (" & (ProgressBar1.Value + 1) & "/" & ListView1.CheckedItems.Count & ")"

                    ' DoEvents lets the label repaint before the long demux blocks the UI thread.
                    Application.DoEvents()
                    Dim fi As FileInfo
                    Dim di As DirectoryInfo
                    Try
                        ' The destination folder is created if missing so the mux step has
                        ' somewhere to write.
                        fi = New FileInfo(item.SubItems(2).Text)
                        di = New DirectoryInfo(fi.DirectoryName)
                        If Not di.Exists Then di.Create()
                    Finally
                        di = Nothing
                        fi = Nothing
                    End Try

                    ' The demux output is prefixed "video" in the temp folder, and the Dir
                    ' patterns below depend on that prefix.
                    demux_DGIndex(item.SubItems(1).Text, GetTempDir_Windows() & "video", 2, True)

                    'extraction audio AC3 MP2

                    Dim audio_input As String = Dir(GetTempDir_Windows() & "video*.m2v")
                    ' Dir returns only the file name, so the temp folder is prepended again
                    ' wherever the path is used. When no file matches, the next extension is tried
                    ' in the order ac3, mp2, mpa, wav.
                    audio_src = Dir(GetTempDir_Windows() & "video*.ac3")
                    If audio_src = "" Then audio_src = Dir(GetTempDir_Windows() & "video*.mp2")
                    If audio_src = "" Then audio_src = Dir(GetTempDir_Windows() & "video*.mpa")
                    If audio_src = "" Then audio_src = Dir(GetTempDir_Windows() & "video*.wav")


                    Dim infos As String = "Fichier source = " & item.SubItems(1).Text & vbNewLine & _
                    "Fichier destination = " & sans_extension(item.SubItems(2).Text) & ".mpg" & vbCrLf & _
                    "Dossier temporaire : " & GetTempDir_Windows() & vbCrLf & _
                    " Dossier plugin : " & GetPlugin() & vbCrLf & _
                    "mplex = " & Chr(34) & GetPlugin() & "mplex.exe" & Chr(34) & vbCrLf & _
                    "Video = " & GetTempDir_Windows() & audio_input & vbCrLf & _
                    "Audio = " & GetTempDir_Windows() & audio_src

                    Application.DoEvents()

                    ' Muxing is attempted only when fileExists reports both files. Otherwise no
                    ' output is written, but the cleanup and progress steps below still run.
                    If fileExists(GetTempDir_Windows() & audio_input) And fileExists(GetTempDir_Windows() & audio_src) Then
                        ' Index 2 of Copy_methode selects tsMuxeR; every other index uses mplex.
                        Select Case Copy_methode.SelectedIndex
                            Case 2
                                Remux_tsMuxeR(item.SubItems(1).Text, GetTempDir_Windows() & audio_input, GetTempDir_Windows() & audio_src, sans_extension(item.SubItems(2).Text) & ".mpg")
                            Case Else
                                Remux_mplex(item.SubItems(1).Text, GetTempDir_Windows() & audio_input, GetTempDir_Windows() & audio_src, sans_extension(item.SubItems(2).Text) & ".mpg")
                        End Select
                    End If

                    If fileExists(GetTempDir_Windows() & audio_input) Then killfiles(GetTempDir_Windows() & audio_input)
                    If fileExists(GetTempDir_Windows() & audio_src) Then killfiles(GetTempDir_Windows() & audio_src)
                    ' This sweep also removes audio tracks that were extracted but not chosen, for
                    ' example an mp2 left beside the ac3 that was used.
                    For Each motif As String In New String() {"video*.ac3", "video*.mp2", "video*.mpa", "video*.wav"}
                        For Each reste As String In Directory.GetFiles(GetTempDir_Windows(), motif)
                            killfiles(reste)
                        Next
                    Next
                    If fileExists(GetTempDir_Windows() & "video.d2v") Then killfiles(GetTempDir_Windows() & "video.d2v")

                    ' The aspect-ratio patch runs only when an option above index 0 is chosen and
                    ' the mux was not done with tsMuxeR.
                    If copy_patchAR.SelectedIndex > 0 And Copy_methode.SelectedIndex <> 2 Then patchAR(sans_extension(item.SubItems(2).Text) & ".mpg")

                    If My.Settings.Migrate_Date = True Then
                        Dim source As New FileInfo(item.SubItems(1).Text)
                        Dim dest As New FileInfo(sans_extension(item.SubItems(2).Text) & ".mpg")
                        Try
                            ' Timestamps are copied only if the output exists, so a failed mux
                            ' leaves nothing to stamp.
                            If dest.Exists Then
                                dest.CreationTime = source.CreationTime
                                dest.LastAccessTime = source.LastAccessTime
                                dest.LastWriteTime = source.LastWriteTime
                            End If
                        Finally
                            source = Nothing
                            dest = Nothing
                        End Try
                    End If

                    ProgressBar1.Value += 1
                    LabelProgress.Visible = False
                    Application.DoEvents()
                End If


            Next
        Catch ex As Exception
            ' Any exception stops the remaining items; the user sees a single message box.
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            ProgressBar1.Visible = False
            ProgressBar1.Width = 904


            FormActivate(True)

        End Try
    End Sub
    ''' <summary>
    ''' Deletes the file if it is present. Any exception, such as a locked file, is swallowed so
    ''' that the cleanup loops keep going.
    ''' </summary>
    Sub killfiles(ByVal source As String)
        Dim fichier As New FileInfo(source)
        Try

            If fichier.Exists Then fichier.Delete()

        Catch ex As Exception
            If Debugger.IsAttached Then
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Previews each checked row. This handler disables the form through Me.Enabled instead of
    ''' FormActivate, and it leaves the progress bar width unchanged.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button13.Click
        Me.Cursor = Cursors.WaitCursor
        Me.Enabled = False
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = ListView1.CheckedItems.Count
        ProgressBar1.Value = 0



        Try
            For Each item As ListViewItem In ListView1.Items
                If item.Checked Then
                    Dim fi As FileInfo
                    Dim di As DirectoryInfo
                    Try
                        fi = New FileInfo(item.SubItems(2).Text)
                        di = New DirectoryInfo(fi.DirectoryName)
                        If Not di.Exists Then di.Create()
                    Finally
                        di = Nothing
                        fi = Nothing
                    End Try

                    ' The script uses fixed VGA 640x480 RGB32 arguments and no list item, unlike
                    ' Button17, which takes its size from DS_Dimension.
                    viewfile(AVS.make_avs(item.SubItems(1).Text, "VGA", 640, 480, False, "RGB32", False, Nothing, ""), PictureBox1, Nothing)

                    ProgressBar1.Value += 1
                    Application.DoEvents()
                End If


            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            ProgressBar1.Visible = False
            Me.Enabled = True
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Try
            ' The bar value is mp.CurrentPosition divided by bs.AvgTimePerFrame; for example, 2.0
            ' / 0.04 gives 50.
            TrackBar1.Value = CInt(mp.CurrentPosition / bs.AvgTimePerFrame)
            ' Within one step of the end, playback is stopped and rewound, the timer halts, and
            ' the bar returns to 0.
            If TrackBar1.Value >= TrackBar1.Maximum - 1 Then
                fg.Stop()
                mp.CurrentPosition = 0

                Timer1.Stop()
                TrackBar1.Value = 0
            End If
        Catch ex As Exception
            If Debugger.IsAttached Then
                MessageBox.Show(ex.Message, "Timer1_Tick")
            End If
        End Try
    End Sub


    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        Try
            If Not mp Is Nothing Then
                ' This is the inverse of the timer mapping: a bar value of 50 times 0.04 gives
                ' position 2.0. Only mp is checked for Nothing; other failures are swallowed.
                mp.CurrentPosition = sender.value * bs.AvgTimePerFrame

            End If
        Catch ex As Exception
            If Debugger.IsAttached Then
            End If
        End Try
    End Sub

    Private Sub TrackBar1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrackBar1.ValueChanged
        Try


            If Not fg Is Nothing Then
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub VerifyMAJToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VerifyMAJToolStripMenuItem.Click
        Call miseajournet.verifierMaj()
    End Sub

    Private Sub Button14_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button14.Click
        ' Acts only on the first row's source path, so the list must hold at least one row.
        patch_extended(ListView1.Items(0).SubItems.Item(1).Text, 0)

    End Sub

    Private Sub Button15_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button15.Click, Button16.Click
        ' One handler serves both buttons and dispatches on the late-bound sender name. Button16
        ' also passes the form handle and the audio compressor category.
        Select Case sender.name
            Case "Button15"
                config_VideoCompressor(DS_Video_Codec.Text)
            Case "Button16"
                config_filter_guid(DS_Audio_Codec.Text, Me.Handle, FilterCategory.AudioCompressorCategory)
        End Select

    End Sub
    Private Sub Button17_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button17.Click
        Dim Width As Integer
        Dim Height As Integer
        Dim avs_file As String = ""

        Me.Cursor = Cursors.WaitCursor
        FormActivate(False)
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = ListView1.CheckedItems.Count
        ProgressBar1.Value = 0
        ProgressBar1.Width = 474


        Try
            For Each item As ListViewItem In ListView1.Items
                If item.Checked Then
                    LabelProgress.Visible = True
                    LabelProgress.Text = "Conversion de " & getinfofile(item.SubItems(1).Text, "FileName", StreamKind.General) & " (" & (ProgressBar1.Value + 1) & "/" & ListView1.CheckedItems.Count & ")"
                    Application.DoEvents()
                    Dim fi As FileInfo
                    Dim di As DirectoryInfo
                    Try
                        fi = New FileInfo(item.SubItems(2).Text)
                        di = New DirectoryInfo(fi.DirectoryName)
                        If Not di.Exists Then di.Create()
                    Finally
                        di = Nothing
                        fi = Nothing
                    End Try

                    ' The text of DS_Dimension picks the output size; any text not listed falls to
                    ' the custom width and height boxes.
                    Select Case DS_Dimension.Text
                        Case "VGA"

                            Width = 640 : Height = 480
                        Case "DVD 4/3", "DVD 16/9"

                            ' DVD height is 576 when Val of the reported frame rate equals 25, and
                            ' 480 for any other rate, such as 29.970.
                            Width = 720 : Height = IIf(Val(getinfofile(item.SubItems(1).Text, "FrameRate", StreamKind.Visual)) = 25, 576, 480)
                        Case "HD READY" '1280 x 720
                            Width = 1280 : Height = 720

                        Case "FULL HD"
                            Width = 1920 : Height = 1080

                        Case Else
                            ' The box text is converted implicitly to Integer. Non-numeric text
                            ' throws, which ends the batch through the Catch below.
                            Width = DS_Dimension_W.Text
                            Height = DS_Dimension_H.Text

                    End Select


                    ' Unlike the preview, the list item itself is passed to make_avs along with
                    ' the chosen size.
                    avs_file = make_avs(item.SubItems(1).Text, DS_Dimension.Text, Width, Height, False, "RGB32", False, item, "")
                    Call AVS2AVI(avs_file, item.SubItems(1).Text, item.SubItems(2).Text)

                    ProgressBar1.Value += 1
                    LabelProgress.Visible = False
                    Application.DoEvents()
                End If


            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            ProgressBar1.Visible = False
            ProgressBar1.Width = 904


            FormActivate(True)

        End Try
    End Sub

    Private Sub DS_Dimension_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DS_Dimension.SelectedIndexChanged
        ' SelectedIndex is used as a Boolean, so any nonzero index disables the custom size boxes.
        ' Index 0 is the only one that enables them for Button17's Case Else branch.
        If sender.selectedindex Then
            DS_Dimension_W.Enabled = False
            DS_Dimension_H.Enabled = False
            DS_Dimension_W_lbl.Enabled = False
            DS_Dimension_H_lbl.Enabled = False

        Else
            DS_Dimension_W.Enabled = True
            DS_Dimension_H.Enabled = True
            DS_Dimension_W_lbl.Enabled = True
            DS_Dimension_H_lbl.Enabled = True

        End If


    End Sub
End Class

' Handlers for the main form's preview, tray icon, codec choices and batch list, plus the special
' encoding runs. Choosing a codec or preview mode saves it to My.Settings at once and copies it
' into the current export. A new preview is rebuilt through Avisynth, with the DirectShow player
' as the fallback. Each Encodage_* routine changes a fileexport's destination, resync list or
' codec fields and then hands it to encode. The shared keythreadexit flag stops tray mode and the
' multi-codec loop.
Imports System.IO

Imports System.Diagnostics

Imports DirectShowLib
Imports DirectShowLib.Utils

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the chosen Avisynth mode and, when a file is loaded, rebuilds the preview script and
    ''' reopens the preview on it.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        My.Settings.ModeAVS = sender.selectedindex
        My.Settings.Save()
        If export IsNot Nothing Then
            export.avsmode = sender.selectedindex
            Try
                ' The old preview is closed before a new script is made, and AVIview is cleared in
                ' Finally so a failed Close still leaves no stale handle.
                If AVIview IsNot Nothing Then AVIview.Close()
            Catch ex As Exception
                wtrace(String.Format("Erreur dans libération de AVIView = {0}", ex.Message))
            Finally
                AVIview = Nothing
            End Try
            export.avs_preview = export.Get_AVS_Preview
            Try
                repaint_picturebox(PictureBox1)
                ' This throw runs every time, so the Catch block below is the path that actually
                ' opens the Avisynth preview after the repaint.
                Throw New ApplicationException("Use AvisynthWrap")
            Catch err As Exception
                wtrace(err.Message)
                Try
                    AVIview = open_avisynth(export.avs_preview)
                    ' Starts on frame 1 and copies that position to the trackbar; a value outside
                    ' the trackbar's range is only traced.
                    AVIview.Position = 1
                    Try
                        TrackBar1.Value = AVIview.position
                    Catch exPos As Exception
                        wtrace(exPos.Message)
                    End Try
                    init_trackbar(export)
                    AVIview.Draw()
                    gettimeposition_str()
                Catch ex As Exception
                    ' If Avisynth fails, the source file is played through DirectShow instead and
                    ' the trackbar is reset for that player.
                    wtrace(String.Format("Form1.Import_File() Exception :: {0}", ex.Message))
                    viewfile(export.sourcefile, PictureBox1, TrackBar1)
                    init_trackbar(Nothing)
                    Dim ret As Integer = 0

                    ' The trackbar holds a frame number, so dividing by the frame rate gives
                    ' seconds: 250 at 25 fps seeks to 10 s.
                    ret = p_MediaPosition.put_CurrentPosition(TrackBar1.Value * 1 / export.v_FrameRate)

                    Try
                        ' The trackbar is then rescaled to milliseconds for the DirectShow view,
                        ' so 250 at 25 fps becomes 10000.
                        TrackBar1.Value = TrackBar1.Value * 1 / export.v_FrameRate * 1000
                    Catch
                    End Try
                    useVFW = False
                End Try
            End Try
            gettimeposition_str()
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' 0x112 is WM_SYSCOMMAND; the low four bits of WParam are masked off before comparing with
        ' SC_MINIMIZE (0xF020), as Windows requires.
        If m.Msg = &H112 Then
            If (m.WParam.ToInt32 And &HFFF0) = &HF020 Then
                ' Minimizing hides the form and shows the tray icon; the message is still passed
                ' on to the base WndProc.
                NotifyIcon1.Visible = True
                Me.ShowInTaskbar = False
                Me.Hide()
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub AfficherToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AfficherToolStripMenuItem.Click

        NotifyIcon1.Visible = False
        Me.ShowInTaskbar = True
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
        Me.Focus()
    End Sub

    Private Sub StopperToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopperToolStripMenuItem.Click
        ' Raising keythreadexit ends tray mode and makes the encoding loops below stop after the
        ' current encode.
        keythreadexit = True
        Me.Visible = True
        ' Restores the window state saved in _WindowState rather than forcing Normal as the other
        ' restore handlers do.
        Me.WindowState = _WindowState
        NotifyIcon1.Visible = False
    End Sub


    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        NotifyIcon1.Visible = False
        Me.ShowInTaskbar = True
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
        Me.Focus()
    End Sub

    Private Sub Audio_CB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audio_CB.SelectedIndexChanged
        My.Settings.audio_CB = sender.selectedindex
        My.Settings.Save()
        If export IsNot Nothing Then
            export.c_audio_mode = sender.selectedindex
        End If
        Dim selection As audio_mode = audio_CB_Tag(sender.selectedindex)
        ' An ffmpeg audio choice resets the video combo to index 0; that assignment raises
        ' Video_CB_SelectedIndexChanged, which saves its own setting.
        If selection = audio_mode.ffmpeg Then
            Video_CB.SelectedIndex = 0
        End If

    End Sub

    Private Sub Video_CB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Video_CB.SelectedIndexChanged
        My.Settings.Video_CB = sender.selectedindex

        My.Settings.Save()
        If export IsNot Nothing Then
            export.c_video_mode = sender.selectedindex
        End If
        Dim selection As video_mode = video_CB_Tag(sender.selectedindex)
        Select Case selection
            Case video_mode.DGDec
            Case video_mode.ffms
            Case video_mode.ffmpeg
                ' Likewise, an ffmpeg video choice resets the audio combo to index 0 and raises
                ' its handler.
                Audio_CB.SelectedIndex = 0
        End Select

    End Sub
    ''' <summary>
    ''' Encodes the same file once for every video × audio combination in the two combos, mapping
    ''' each index to its mode through the *_CB_Tag helpers.
    ''' </summary>
    Private Sub Encodage_Multiple(ByVal fe As fileexport)
        Dim ti As DateTime = Now
        Dim tf As Date
        Dim delaiencode As TimeSpan
        For vi As Integer = 0 To Video_CB.Items.Count - 1
            For ai As Integer = 0 To Audio_CB.Items.Count - 1

                ti = Now

                fe.c_video_mode = video_CB_Tag(vi)
                fe.c_audio_mode = audio_CB_Tag(ai)

                Select Case fe.type_fichier
                    Case outmode.mp4
                        ' Only the trace shows the ".v.X-a.Y" name; fe.destination itself is not
                        ' changed in this loop.
                        wtrace(String.Format("{0}", fe.destination.Replace(".mp4", String.Format(".v.{0}-a.{1}.mp4", fe.c_video_mode.ToString, fe.c_audio_mode.ToString))))
                    Case Else
                        wtrace(String.Format("{0}", fe.destination.Replace(".mkv", String.Format(".v.{0}-a.{1}.mkv", fe.c_video_mode.ToString, fe.c_audio_mode.ToString))))
                End Select

                encode(fe, True)

                tf = Now
                delaiencode = tf.Subtract(ti)
                wtrace(String.Format("            Temps d'encodage : {0}", delaiencode.ToString))

                ' Checked after each encode, so a stop request takes effect between combinations,
                ' not during one.
                If keythreadexit Then Exit Sub

            Next

        Next
    End Sub
    ''' <summary>
    ''' Encodes only the start and end of each resync segment, writing to a ".intro" file.
    ''' </summary>
    Private Sub Encodage_Intro(ByVal fe As fileexport)
        Dim ti As DateTime = Now
        Dim tf As Date
        Dim delaiencode As TimeSpan

        ti = Now
        Select Case fe.type_fichier
            Case outmode.mp4
                wtrace(String.Format("{0}", fe.destination.Replace(".mp4", ".intro.mp4")))
                ' Replace acts on every match of the extension, not only the final suffix.
                fe.destination = (fe.destination.Replace(".mp4", ".intro.mp4"))
            Case Else
                wtrace(String.Format("{0}", fe.destination.Replace(".mkv", ".intro.mkv")))
                fe.destination = (fe.destination.Replace(".mkv", ".intro.mkv"))
        End Select

        Dim ri As SyncPoint
        Dim rl As New List(Of SyncPoint)
        For Each r As SyncPoint In fe.resync
            ri = r.Clone

            ' The first clone ends IntroFrame frames after DebutToFrame, capped at FinToFrame:
            ' with 100, 1000 and IntroFrame 250, FinFromFrame becomes 350.
            ri.FinFromFrame = IIf(ri.DebutToFrame + My.Settings.IntroFrame > ri.FinToFrame, ri.FinToFrame, ri.DebutToFrame + My.Settings.IntroFrame)
            rl.Add(ri)
            ri = r.Clone
            ' The second clone starts IntroFrame frames before FinToFrame, floored at
            ' DebutToFrame: same numbers give 750; with FinToFrame 300 it gives max(50,100) = 100.
            ri.DebutFromFrame = IIf(ri.FinToFrame - My.Settings.IntroFrame < ri.DebutToFrame, ri.DebutToFrame, ri.FinToFrame - My.Settings.IntroFrame)
            rl.Add(ri)
        Next
        ' Each original segment becomes two, so the resync list doubles in length.
        fe.resync = rl

        encode(fe, False)

        tf = Now
        delaiencode = tf.Subtract(ti)
        wtrace(String.Format("            Temps d'encodage : {0}", delaiencode.ToString))
        If keythreadexit Then Exit Sub

    End Sub
    ''' <summary>
    ''' Splits the whole duration into Syncframe equal windows and encodes them through DirectShow
    ''' to check sync.
    ''' </summary>
    Private Sub Encodage_Synchro(ByVal fe As fileexport)
        Dim ti As DateTime = Now
        Dim tf As Date
        Dim delaiencode As TimeSpan

        ti = Now
        Select Case fe.type_fichier
            Case outmode.mp4
                ' Only the trace shows the ".intro" name; fe.destination is left as it is here.
                wtrace(String.Format("{0}", fe.destination.Replace(".mp4", ".intro.mp4")))
            Case Else
                wtrace(String.Format("{0}", fe.destination.Replace(".mkv", ".intro.mkv")))

        End Select

        Dim ri As SyncPoint
        Dim rl As New List(Of SyncPoint)
        Dim i As Double
        Dim df As Double
        If My.Settings.Syncframe > 0 Then
            ' Each window is one frame shorter than duration/Syncframe: 600 s, Syncframe 10 at 25
            ' fps gives df = 60 − 0.04 = 59.96.
            df = fe.duration_s / My.Settings.Syncframe - (1 / fe.v_FrameRate)
        Else
            ' With Syncframe at 0 or below a single window is used: 600 s gives df = 599.96 and
            ' one SyncPoint at 0.
            df = fe.duration_s / 1 - (1 / fe.v_FrameRate)
        End If
        ' With 600 s and df 59.96 the loop runs i = 0, 59.96 … 539.64, making ten windows [i,
        ' i+df].
        For i = 0 To fe.duration_s - df Step df
            ri = New SyncPoint(i, i + df, fe.Delay, fe.v_FrameRate, fe.v_FrameCount)
            rl.Add(ri)
        Next

        fe.c_video_mode = video_mode.directshow
        fe.resync = rl
        encode(fe, False)

        tf = Now
        delaiencode = tf.Subtract(ti)
        wtrace(String.Format("            Temps d'encodage : {0}", delaiencode.ToString))
        If keythreadexit Then Exit Sub

    End Sub

    Private Sub OuvrirToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OuvrirToolStripMenuItem.Click
        load_alljobs("")
    End Sub

    Private Sub SauverToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SauverToolStripMenuItem.Click
        save_alljobs()
    End Sub

    Private Sub SupprimerToutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupprimerToutToolStripMenuItem.Click, Button12.Click
        ' ToArray takes a snapshot, so items can be removed while looping.
        For Each item As ListViewItem In Batch_LV.Items.Cast(Of ListViewItem).ToArray
            item.Remove()
            ' Tag is still readable after Remove; the work folder is deleted recursively only when
            ' CheckBox4 is ticked.
            If CheckBox4.Checked AndAlso Directory.Exists(DirectCast(item.Tag, fileexport).pathwork) Then Directory.Delete(DirectCast(item.Tag, fileexport).pathwork, True)
        Next
    End Sub

    ''' <summary>
    ''' Saves the DirectShow frame, the Avisynth frame and a side-by-side image for the current
    ''' position into fe.pathwork, then shows the combined image.
    ''' </summary>
    Sub compare_frame(ByVal fe As fileexport)
        If p_GraphBuilder IsNot Nothing AndAlso p_MediaCtrl IsNot Nothing Then
            Dim bm1 As Bitmap
            Dim bm2 As Bitmap
            Dim timecode As Double
            Dim grfx As Graphics
            Dim width As Int32
            Dim height As Int32
            Dim x As Int32
            Dim y As Int32
            Dim decalage As Int32
            Dim avs As Object
            DShow.p_MediaPosition.get_CurrentPosition(timecode)
            ' The source frame is grabbed at the player's current time in seconds.
            bm1 = framegrabber.grab(export.sourcefile, export.v_Width, export.v_Height, timecode)
            bm2 = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            'rendering
            grfx = Graphics.FromImage(bm2)
            If p_GraphBuilder IsNot Nothing Then
                DShow.p_VideoWindow.GetWindowPosition(x, y, width, decalage)
            Else
                x = PictureBox1.Left
                y = PictureBox1.Top
                width = PictureBox1.Width
                decalage = PictureBox1.Height
            End If
            ' The drawn height is the width divided by the target aspect ratio, replacing the
            ' value read from the video window above.
            decalage = Math.Floor(width / get_arcible(routine.export, False))
            height = Math.Ceiling(PictureBox1.Width / (bm1.Width / bm1.Height))
            y = Math.Ceiling(((PictureBox1.Height - decalage) / 2))
            grfx.DrawImage(bm1, 0, y, width, decalage)
            grfx.Dispose()
            grfx = Nothing
            DShow.p_VideoWindow.put_Visible(DirectShowLib.OABool.False)

            ' pathwork is joined directly to the file name, so it needs a trailing separator for
            ' the PNGs to land inside it.
            bm2.Save(String.Format("{0}DSH_{1}_{2}.png", fe.pathwork, timecode, Math.Floor(timecode / (1 / export.v_FrameRate))), Imaging.ImageFormat.Png)

            avs = open_avisynth(export.avs_preview)
            ' Time is turned into a frame index, capped at FrameCount and minus one, never below
            ' 0: 2.0 s at 25 fps gives frame 49; 0 s gives frame 0.
            avs.Position = Math.Max(0, Math.Min(CDbl(avs.FrameCount), Math.Floor(timecode / (1 / export.v_FrameRate))) - 1)
            bm1.Dispose()
            bm1 = DirectCast(avs, AvisynthWrapper.AvsFile).GetDraw()
            bm1.Save(String.Format("{0}AVS_{1}_{2}.png", fe.pathwork, avs.position, avs.position * (1 / export.v_FrameRate)), Imaging.ImageFormat.Png)

            PictureBox1.Image = New Bitmap(PictureBox1.ClientSize.Width, PictureBox1.ClientSize.Height)
            'rendering
            grfx = Graphics.FromImage(bm2)
            ' The Avisynth frame is drawn over the right half of bm2, starting at half the picture
            ' box width, so the two renders sit side by side.
            grfx.DrawImage(bm1, New PointF(PictureBox1.Width / 2, 0))
            grfx.Dispose()
            grfx = Nothing
            bm2.Save(String.Format("{0}DIF_{1}_{2}.png", fe.pathwork, avs.position, avs.position * (1 / export.v_FrameRate)), Imaging.ImageFormat.Png)

            avs.Dispose()
            avs = Nothing

            'rendering
            grfx = Graphics.FromImage(PictureBox1.Image)
            grfx.DrawImage(bm2, New Point(0, 0))
            grfx.Dispose()
            grfx = Nothing
            bm1.Dispose()
            bm2.Dispose()
        End If


    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Index 2 asks for a folder unless no_combobox2 is set; cancelling sets the index back to
        ' 0, which raises this handler again and clears the tag.
        If ((sender.selectedindex = 2) And (no_combobox2 = False)) Then
            Dim dlg As New FolderBrowserDialog
            dlg.RootFolder = Environment.SpecialFolder.Desktop

            dlg.Description = "Sélectionnez un répertoire"
            dlg.ShowDialog()
            If (dlg.SelectedPath = String.Empty) Then
                sender.tag = ""
                sender.selectedindex = 0
            Else
                sender.tag = dlg.SelectedPath
            End If

        Else
            sender.tag = ""
        End If
        If export IsNot Nothing Then
            ' The destination is rebuilt in the source file's folder from the text box's base
            ' name, with the extension chosen by the output type.
            export.destination = Path.GetDirectoryName(export.sourcefile) + "\" + Path.GetFileNameWithoutExtension(Destination_TB.Text) & IIf(export.type_fichier = outmode.matroska, ".mkv", ".mp4")
            Destination_TB.Text = export.destination
        End If
    End Sub

    Private Sub LogoPictureBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogoPictureBox.DoubleClick
        ' Shift+Ctrl double-click resets all preferences; a plain double-click opens Dialog1.
        If Control.ModifierKeys = (Keys.Shift Or Keys.Control) Then
            If MsgBox("Vous allez ré-initialiser les préférences de " + Application.ProductName + vbCrLf + "Etes-vous sur", MsgBoxStyle.OkCancel, "Préférences") = MsgBoxResult.Ok Then
                Dim obool As Boolean
                Dim userobool, serialobool As String
                ' User and Serial are read before Reset and written back afterwards, so a reset
                ' keeps them.
                userobool = (My.Settings.User)
                serialobool = (My.Settings.Serial)
                My.Settings.Reset()
                My.Settings.Reload()
                ' DebitMode.Enabled is read before Form1_Load runs again, and FormActivate(True)
                ' is called afterwards when it was set.
                obool = DebitMode.Enabled
                Me.Form1_Load(Me, Nothing)
                If obool Then Me.FormActivate(True)
                My.Settings.User = userobool
                My.Settings.Serial = serialobool
                My.Settings.Save()
            End If
        Else
            Dialog1.ShowDialog()
        End If
    End Sub
    Private Sub DupliquerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DupliquerToolStripMenuItem.Click
        Dim resync_clone As fileexport
        If Me.Batch_LV.SelectedItems.Count > 0 Then
            For Each item As ListViewItem In Me.Batch_LV.SelectedItems
                ' The copied item first shares its Tag with the original; the lines below give it
                ' its own fileexport with a new Guid.
                Me.Batch_LV.Items.Add(item.Clone)
                resync_clone = Batch_LV.Items(Batch_LV.Items.Count - 1).Tag.clone
                resync_clone.m_id = Guid.NewGuid
                Dim resynclist As New List(Of SyncPoint)
                ' The copy gets a new List object, but its entries are the same SyncPoint
                ' instances as the source's.
                For Each r As SyncPoint In resync_clone.resync
                    resynclist.Add(r)
                Next
                resync_clone.resync = resynclist
                Batch_LV.Items(Batch_LV.Items.Count - 1).Tag = resync_clone
            Next
        End If
    End Sub
    Private Sub ChangerVueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangerVueToolStripMenuItem.Click
        Try
            ' Steps to the next View value; past the last one the setter throws and the view wraps
            ' back to LargeIcon.
            Batch_LV.View += 1
        Catch ex As Exception
            Batch_LV.View = View.LargeIcon
        End Try
    End Sub
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Dialog1.ShowDialog()
    End Sub

    Private Sub Button2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button2.MouseDown
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            ' A right click opens the encoding-mode menu at the pointer, placed relative to the
            ' button.
            CodingMenu.Show(sender, e.Location)
        End If
    End Sub

    Private Sub ConversionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConversionToolStripMenuItem.Click
        start_coding(coding_mode.normal)
    End Sub
    Private Sub ConversionEnModeIntroToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConversionEnModeIntroToolStripMenuItem.Click
        start_coding(coding_mode.intro)
    End Sub

    Private Sub ConversionEnModeSynchroToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConversionEnModeSynchroToolStripMenuItem.Click
        start_coding(coding_mode.synchro)
    End Sub
    Private Sub ConversionEnModeMultiCodecToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConversionEnModeMultiCodecToolStripMenuItem.Click
        start_coding(coding_mode.multi)
    End Sub

    Private Sub OuvrirDestinationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OuvrirDestinationToolStripMenuItem.Click
        If Me.Batch_LV.SelectedItems.Count > 0 Then
            ' Opens Explorer on the folder of the first selected job's destination.
            Dim info As New System.IO.FileInfo(DirectCast(DirectCast(Me.Batch_LV.SelectedItems(0), ListViewItem).Tag, fileexport).destination)
            Process.Start("explorer.exe", info.DirectoryName)
        End If
    End Sub
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        ' DirectoryName of "<dir>\Plugin" is <dir> itself, so Explorer opens the plugin directory.
        Dim info As New System.IO.FileInfo(get_plugin_dir(False) + "\Plugin")
        Process.Start("explorer.exe", info.DirectoryName)
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Dim info As New Diagnostics.ProcessStartInfo()
        info.FileName = get_java()
        info.Arguments = " -jar " + quote(get_projectX())
        ' Redirecting stdin requires UseShellExecute False; the Java window is still shown.
        info.RedirectStandardInput = True
        info.CreateNoWindow = False
        info.UseShellExecute = False
        Process.Start(info)
    End Sub
End Class

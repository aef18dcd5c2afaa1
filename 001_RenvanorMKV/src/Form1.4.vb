#Region "Imports"

Imports System
Imports System.IO.Path
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary

Imports System.IO
Imports System.Linq.Expressions
Imports System.Text
Imports DirectShowLib

#End Region


#Region "Form1 : Main program form"
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts text files to UTF-8, builds the demo watermark added to exports when
    ''' routine.get_licence returns False, and handles the main form's lifecycle: enabling controls,
    ''' importing dropped files, and saving state on close. Dropped media files become fileexport
    ''' jobs in Batch_LV. Dropped .cmkv project files are deserialized into jobs, and .clmkv lists
    ''' go to load_alljobs. The shared export field always holds a clone of the last job loaded, and
    ''' import_export reads it after the drop. On close, the form saves every setting, releases the
    ''' DirectShow and AVI/AviSynth viewers, and kills any running ffmpeg processes; free_task does
    ''' the same for ffmpeg and ffplay on demand.
    ''' </summary>
    Function file2utf8(source As String, dest As String) As String
        Dim fileReader As System.IO.StreamReader
        Dim F As String

        fileReader = New System.IO.StreamReader(source)

        Dim MyWriter As System.IO.StreamWriter

        MyWriter = New System.IO.StreamWriter(dest, False, System.Text.Encoding.UTF8)

        ' The loop body runs before EndOfStream is tested, so an empty source still gets one
        ' written line. Every line gets a new line ending, so the output always ends with one.
        Do
            F = fileReader.ReadLine
            MyWriter.WriteLine(F)
        Loop Until fileReader.EndOfStream = True

        fileReader.Close()
        MyWriter.Close()
        ' The source path is returned only if the destination file does not exist after writing,
        ' so callers can always use the returned path.
        If New FileInfo(dest).Exists Then
            Return dest

        End If
        Return source
    End Function

    Function insert_demo(ByVal fe As fileexport) As String
        Dim sOptions As String = ""
        Dim s As String = ""
        ' A licensed copy gets an empty string, so the caller appends no watermark filter.
        If routine.get_licence("") Then Return ""
        s = routine.find_recursive_file("c:\windows\fonts", "arial.ttf", "")
        If System.IO.File.Exists(s) Then
            ' Example: "c:\windows\fonts\arial.ttf" becomes "c:/windows/fonts/arial.ttf", and the
            ' loop strips it to "/windows/fonts/arial.ttf". No colon is left inside the value,
            ' because colons separate the drawtext options built below.
            s = s.Replace("\", "/")
            Do
                s = s.Substring(1, s.Length - 1)
            Loop Until s.StartsWith("/")
            s = ":fontfile=" & s
        Else
            s = ""
        End If
        ' The font size is 5% of the output width, rounded. For example, w_dest 1920 gives 96 and
        ' 1280 gives 64. The leading comma lets the caller append this after an existing filter
        ' chain.
        sOptions &= "," & String.Format("drawtext=text='{0}'{1}:fontsize={2}:x={3}:y={4}:fontcolor=red", Application.ProductName, s, Math.Round(fe.w_dest * 0.05), 20, 20)
        Return sOptions
    End Function
    Function insert_demo(ByVal fe As fileexport, ByVal filenumber As Integer) As String
        Dim x As Random
        Dim s As String = ""
        If routine.get_licence("") Then Return ""


        x = New Random()

        ' Random.Next excludes its upper bound, so n is in 1..8. The second draw replaces the
        ' first, and only that value reaches the align parameter.
        Dim n As Integer = x.Next(1, 9)

        n = x.Next(1, 9)


        s &= String.Format("Subtitle(last,{0},font={1}, size={2},text_color=$FF1010,align={3})", routine.quote(Application.ProductName), routine.quote("Arial"), Math.Round(fe.w_dest * 0.05), n)


        ' The script line is written to the file already open under filenumber, and it is also
        ' returned.
        PrintLine(filenumber, s)
        Return s
    End Function

    Sub FormActivate(ByVal etat As Boolean)

        ' Only the top two levels are walked, plus the controls inside a TabPage that is a direct
        ' child. Tab containers always stay enabled so the user can still switch tabs while their
        ' contents follow etat.
        For Each a As Object In Me.Controls
            If TypeOf (a) Is TabControl Then
                a.enabled = True
            ElseIf TypeOf (a) Is TabPage Then
                a.enabled = True
            Else
                a.enabled = etat
            End If
            For Each b As Object In a.Controls
                b.enabled = etat
                If TypeOf (b) Is TabPage Then
                    For Each c As Object In b.controls
                        c.enabled = etat
                    Next
                End If
            Next
        Next


        ' The form and status strip are forced on after the loop, whatever value etat has.
        Me.Enabled = True
        StatusStrip1.Enabled = True

        ' Calls the CheckBox6 handler directly so the state it derives is applied again after the
        ' blanket enable/disable above.
        CheckBox6_CheckedChanged(CheckBox6, Nothing)
    End Sub

    Private Sub Form1_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim sItems As String() = e.Data.GetData(DataFormats.FileDrop)

            Me.Cursor = Cursors.WaitCursor
            Me.ProgressBar1.Visible = True
            Me.ProgressBar1.Minimum = 0
            ' The progress bar counts one step per dropped item, whatever its type.
            Me.ProgressBar1.Maximum = sItems.Length
            Me.ProgressBar1.Value = 0

            ListView1.BeginUpdate()
            For Each sSource In sItems
                Dim x As String = My.Computer.FileSystem.GetFileInfo(sSource).Extension

                wtrace(String.Format("Importation  {0} ({1} - {2})", Path.GetFileName(sSource), getmediainfofile(sSource, "Format", StreamKind.General), getmediainfofile(sSource, "AspectRatio", StreamKind.Visual)))

                ' The extension is matched as a substring of this concatenated list, so any
                ' extension text found anywhere inside it is treated as a video source.
                If InStr(".avi.mpg.mts.wmv.mod.tod.m2t.dv.flv.vob.mp4.mov.mkv.ts", x.ToLower) <> 0 Then

                    Dim fe As fileexport = New fileexport(sSource)

                    If fe IsNot Nothing Then
                        With fe
                            Dim s As SyncPoint
                            ' The end time is in seconds. With VFW it is End_Frame divided by the
                            ' frame rate. Otherwise it is the duration minus one frame. For
                            ' example, a 10 s clip at 25 fps ends at 9.96 s.
                            If useVFW Then
                                s = New SyncPoint(0, fe.End_Frame * (1 / fe.v_FrameRate), 0, fe.v_FrameRate, fe.v_FrameCount)

                            Else
                                s = New SyncPoint(0, fe.duration_s - (1 / fe.v_FrameRate), 0, fe.v_FrameRate, fe.v_FrameCount)

                            End If
                            ' The frame count is replaced by the value derived from the sync
                            ' point, so later code uses the count from the clamped end time.
                            .v_FrameCount = s.FinToFrame
                            fe.resync.Add(s)
                        End With
                        Dim lvi = Batch_LV.Items.Add(fe.source_base)

                        lvi.Tag = fe
                        lvi.SubItems.Add("en attente")
                        lvi.SubItems.Add(Path.GetFileNameWithoutExtension(fe.destination))

                        lvi.SubItems.Add(String.Format("{0} / {1} ({2}x{3}) / {4}", fe.p_Format, fe.v_Format, fe.v_Width, fe.v_Height, fe.a_Format))
                        lvi.ImageKey = fe.ToString


                    End If

                    ' Each import overwrites export, so after the loop it holds a clone of the
                    ' last job loaded, not the first.
                    export = Nothing
                    export = fe.Clone
                    fe = Nothing

                End If



                ' InStr returns a position, and any nonzero value counts as True here.
                If InStr(".cmkv", x.ToLower) Then
                    Try

                        Dim ofe As fileexport = Nothing

                        Dim myStream As Stream = File.OpenRead(sSource)

                        Dim myBinaryFormatter As New BinaryFormatter()
                        ' The TypesDuProjet binder decides which types are mapped during
                        ' deserialization of the saved project.
                        myBinaryFormatter.Binder = New TypesDuProjet

                        Try
                            ' The stream is closed in Finally, so the file is released even when
                            ' deserialization throws.
                            ofe = DirectCast(myBinaryFormatter.Deserialize(myStream), fileexport)
                        Finally
                            myStream.Close()
                        End Try

                        ' A project whose media file is missing is reported to the user. The
                        ' exception then skips adding the job, and the outer Catch only traces its
                        ' message.
                        If File.Exists(ofe.sourcefile) = False Then
                            MsgBox(String.Format("Fichier media introuvable '{0}'", ofe.sourcefile) & vbCrLf & "Le projet ne peut être chargé", MsgBoxStyle.Critical)
                            Throw New Exception(String.Format("fichier media '{0}' non trouvé", ofe.sourcefile))

                        End If
                        Dim lvi = Batch_LV.Items.Add(ofe.source_base)

                        lvi.Tag = ofe
                        lvi.SubItems.Add("en attente")
                        lvi.SubItems.Add(Path.GetFileNameWithoutExtension(ofe.destination))

                        lvi.SubItems.Add(String.Format("{0} / {1} ({2}x{3}) / {4}", ofe.p_Format, ofe.v_Format, ofe.v_Width, ofe.v_Height, ofe.a_Format))
                        lvi.ImageKey = ofe.ToString

                        export = Nothing
                        export = ofe.Clone
                        ofe = Nothing

                    Catch ex As Exception
                        wtrace(ex.Message)
                    End Try
                End If

                If InStr(".clmkv", x.ToLower) Then
                    load_alljobs(sSource)
                End If
                Refresh()
                ' DoEvents lets the list and progress bar repaint between files during a long
                ' drop.
                Application.DoEvents()
                Me.ProgressBar1.Value = ProgressBar1.Value + 1
            Next

            ' The project is loaded into the editor only when a video or .cmkv import set export.
            ' A drop of only .clmkv lists leaves export unchanged.
            If export IsNot Nothing Then
                import_export()
                FormActivate(True)

            End If

            ListView1.EndUpdate()
            Cursor = Cursors.Default
            Me.ProgressBar1.Visible = False

        End If

    End Sub

    Private Sub Form1_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' If files are dragged, allow the copy operation to proceed.
            e.Effect = DragDropEffects.Copy
        Else
            ' Otherwise, prevent the copy from happening.
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try


            ' The Try covers only the temporary-file cleanup. Any failure there is traced, and the
            ' Finally still saves settings and releases resources.
            If File.Exists(GetTempDir_Windows() & "info.avs") Then File.Delete(GetTempDir_Windows() & "info.avs")


            ' CheckBox4 is the "delete work folders" option, also persisted below as DeleteFolder.
            ' When it is on, every job's pathwork tree and the current export's are removed
            ' recursively.
            If CheckBox4.Checked Then

                For Each lvi As ListViewItem In Batch_LV.Items
                    If Directory.Exists(DirectCast(lvi.Tag, fileexport).pathwork) Then Directory.Delete(DirectCast(lvi.Tag, fileexport).pathwork, True)

                Next
                If Directory.Exists(export.pathwork) Then Directory.Delete(export.pathwork, True)
            End If



        Catch ex As Exception
            wtrace(ex.Message)
        Finally

            ' Combo boxes are stored by SelectedIndex, so the stored values stay valid only while
            ' their item lists keep the same order.
            My.Settings.DebitMode = DebitMode.SelectedIndex
            My.Settings.DebitBitrate = Val(DebitBitrate.Text)
            My.Settings.TauxBitrate = TauxBitrate.Value
            My.Settings.Tune = Tune.SelectedIndex
            My.Settings.Preset = Preset.SelectedIndex
            My.Settings.Preset_TB = Preset_Tb.Value
            My.Settings.Profile = Profile.SelectedIndex

            My.Settings.Dimension = Dimension.SelectedIndex

            My.Settings.CodecAudio = CodecAudio.SelectedIndex
            My.Settings.Frequence = Frequence.SelectedIndex
            My.Settings.DebitAudio = DebitAudio.SelectedIndex
            My.Settings.ChanelAudio = ChanelAudio.SelectedIndex
            My.Settings.Audio_Langage_1 = Language_1.SelectedIndex
            ' The audio bitrate modes are kept in the Tag of these labels rather than in a control
            ' value.
            My.Settings.debitmode_Audio = Label6.Tag
            My.Settings.debit_audio_constant = Taux_Bitrate_Audio.Value

            My.Settings.CodecAudio2 = CodecAudio2.SelectedIndex
            My.Settings.Frequence2 = Frequence2.SelectedIndex
            My.Settings.DebitAudio2 = DebitAudio2.SelectedIndex
            My.Settings.ChanelAudio2 = ChanelAudio2.SelectedIndex
            My.Settings.Audio_Langage_2 = Language_2.SelectedIndex
            My.Settings.debitmode_Audio2 = Label26.Tag
            My.Settings.debit_audio_constant2 = Taux_Bitrate_Audio2.Value


            My.Settings.AutoCrop = AutoCrop_CB.Checked


            My.Settings.DestFolder = ComboBox2.SelectedIndex
            My.Settings.DestFolder_Path = ComboBox2.Tag
            My.Settings.DeleteFolder = CheckBox4.Checked
            My.Settings.Premux = CheckBox5.Checked
            My.Settings.premux_mode = Premux_cb.SelectedIndex
            My.Settings.Syncframe = SyncTrack.Value
            My.Settings.Chapter_Pas = Val(ChapterTextBox1.Text)

            ' The output mode is stored as 0 when RadioButton1 is checked and 1 otherwise.
            If RadioButton1.Checked Then
                My.Settings.opt_outmode = 0
            Else
                My.Settings.opt_outmode = 1
            End If

            With My.Settings

                .Expert_mode = CheckBox6.Checked
                .opt_level = cb_h264_level.SelectedIndex
                .opt_ref = cb_ref.SelectedIndex
                .opt_bframes = cb_bframes.SelectedIndex
                .opt_cabac = cb_Cabac.Checked
                .opt_8x8dct = cb_8x8dct.Checked
                .opt_weightp = cb_weightp.SelectedIndex
                .opt_b_pyramid = cb_b_pyramid.SelectedIndex
                .opt_open_gop = cb_open_gop.SelectedIndex
                .opt_b_adapt = cb_b_adapt.SelectedIndex
                .opt_direct = cb_direct.SelectedIndex
                .opt_me = cb_me.SelectedIndex
                .opt_subme = cb_subme.SelectedIndex
                .opt_merange = cb_merange.Value
                .opt_analyse = cb_analyse.SelectedIndex
                .opt_trellis = cb_trellis.SelectedIndex
                .opt_no_mixed_ref = cb_no_mixed_refs.Checked
                .opt_no_fast_pskip = cb_no_fast_pskip.Checked
                .opt_no_weightb = cb_no_weightb.Checked
                .opt_no_mbtree = cb_no_mbtree.Checked
                .opt_aq_strength = cb_aq_strength.Value
                .opt_psy_rd = cb_psy_rd.Value
                .opt_psy_rd_trellis = cb_psy_rd_trellis.Value
                .opt_no_dct_decimate = cb_no_dct_decimate.Checked
                .opt_deblock_1 = cb_deblock_1.SelectedIndex
                .opt_deblock_2 = cb_deblock_2.SelectedIndex
                .opt_rc_lookahead = cb_rc_lookahead.Value
                .opt_extra_options = cb_extra_options.Text.Trim
                .opt_pix_fmts = cb_pix_fmts.SelectedIndex
                .opt_fps = cb_fps.SelectedIndex
                .opt_options = cb_options.Text.Trim

            End With
            My.Settings.Save()
            ' Besides My.Settings, the current presets are written to default.cpr next to the
            ' executable.
            save_allpreset(My.Application.Info.DirectoryPath & "\default.cpr")
            ' Playback is stopped and the video window hidden before the graph is released.
            If DShow.p_GraphBuilder IsNot Nothing Then
                If DShow.p_MediaCtrl IsNot Nothing Then
                    DShow.p_MediaCtrl.Stop()
                    DShow.p_VideoWindow.put_Visible(OABool.False)
                End If

                DShow.Release_Viewer()
                DShow.p_GraphBuilder = Nothing
            End If
            If export IsNot Nothing Then
                export = Nothing
            End If

            ' Each job's Tag is disposed and cleared. Tag is typed Object, so the call is
            ' late-bound.
            For Each lvi As ListViewItem In Batch_LV.Items
                lvi.Tag.dispose()
                lvi.Tag = Nothing
            Next

            If AVIview IsNot Nothing Then
                Try
                    ' AVIview can hold either viewer type, and each type is released by its own
                    ' call. A failure is traced, and the field is cleared either way.
                    If TypeOf AVIview Is AVIFile Then
                        TryCast(AVIview, AVIFile).Close()
                    ElseIf TypeOf AVIview Is AvisynthWrapper.AvsFile Then
                        TryCast(AVIview, AvisynthWrapper.AvsFile).Dispose()
                    End If

                Catch ex As Exception
                    wtrace(String.Format("Form1.FormClosed() : Impossible de libérer la mémoire alloué à AVIVIEW ({0})", ex.Message))

                End Try
                AVIview = Nothing

            End If
            ' Processes are chosen by name, so every ffmpeg process on the machine is killed, not
            ' only those started by this program.
            For Each p As Process In Process.GetProcessesByName("ffmpeg")
                p.Kill()
            Next

        End Try


    End Sub


    Private Sub DebitBitrate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DebitBitrate.KeyDown
        ' F1 opens the bitrate calculator only when a job is loaded. Because "And" is used, both
        ' operands are always evaluated.
        If e.KeyCode = Keys.F1 And Not export Is Nothing Then


            calc_debit.debit_video = Val(sender.text)
            calc_debit.debit_audio = Val(DebitAudio.Text)
            calc_debit.debit_audio2 = 0
            calc_debit.lvi = export
            calc_debit.ShowDialog()
            ' A result of -1 or below leaves the field unchanged. Any other value is written back
            ' as text.
            If calc_debit.debit_video > -1 Then
                sender.Text = calc_debit.debit_video

            End If
        End If
    End Sub

    Function open_avisynth(ByVal filename As String)
        Dim avsfilefactory As AvisynthWrapper.AvsFileFactory = New AvisynthWrapper.AvsFileFactory()
        ' The factory opens the script and renders into PictureBox1. A script that yields no clip
        ' returns Nothing before the trackbar is touched.
        Dim avsFile As AvisynthWrapper.AvsFile = avsfilefactory.open(filename, PictureBox1)
        If avsFile.clip Is Nothing Then
            Return Nothing
        End If
        TrackBar1.Maximum = avsFile.GetVideoReader.FrameCount
        TrackBar1.Minimum = 0
        ' Ticks fall every ten seconds of video. For example, 25 fps gives a tick every 250
        ' frames.
        TrackBar1.TickFrequency = AvisynthWrapper.GetFPSFromAVSFile(filename) * 10

        Try
            ' The old trackbar value is divided by 10000 and then by one frame's duration, then
            ' clamped to 0..framecount. For example, 40000 at 25 fps gives 4 / 0.04 = 100. If
            ' export is Nothing, the error is only traced and the value is kept.
            TrackBar1.Value = Math.Max(0, Math.Min(avsFile.framecount, CInt(TrackBar1.Value / 10000 / (1 / export.v_FrameRate))))

        Catch ex As Exception
            wtrace(ex.Message)
        End Try
        gettimeposition_str()
        Return avsFile
    End Function

    Sub free_task()
        ' Every process named ffmpeg or ffplay is terminated, regardless of which program started
        ' it.
        For Each p As Process In Process.GetProcessesByName("ffmpeg")
            p.Kill()

        Next
        For Each p As Process In Process.GetProcessesByName("ffplay")
            p.Kill()

        Next

    End Sub

#Region "Windows Form"

#End Region

End Class
#End Region

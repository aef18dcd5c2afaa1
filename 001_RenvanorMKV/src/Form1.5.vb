' Routes every key press on the main form to job saving and loading, frame-field editing, list
' deletion, sync-point creation, external playback and preview navigation. The checks run top to
' bottom with no Else between them, so one key can trigger several blocks unless an Exit Sub ends
' the handler early. Much of the state is shared: the current export job, the useVFW flag that
' picks between the AVIview (AviSynth) preview and the DirectShow graph (p_GraphBuilder,
' p_MediaPosition), and TrackBar1, whose value is a frame index in the first mode. F9 switches
' between the two preview modes, and the arrow-key blocks at the end step through whichever one is
' active.
Option Explicit On


Imports System.Management
Imports System.IO
Imports DirectShowLib

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Non-short-circuit And is used throughout, but none of the combined conditions dereference
    ''' export, so evaluating every operand does no harm.
    ''' </summary>
    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.F7 Then

            save_alljobs()

        End If

        If e.KeyCode = Keys.F6 Then

            load_alljobs("")

        End If

        If e.KeyCode = Keys.Escape Then

            ' Escape only raises the shared keythreadexit flag, and nothing in this handler reads
            ' it.
            keythreadexit = True

        End If

        ' F5 runs compare_frame only in the DirectShow mode, with a job loaded and a debugger
        ' attached.
        If e.KeyCode = Keys.F5 And useVFW = False And export IsNot Nothing Then

            If Debugger.IsAttached Then

                compare_frame(export)

            End If

        End If

        If e.KeyCode = Keys.F1 And e.Modifiers = Keys.Shift Then

            If Debugger.IsAttached Then

                If export IsNot Nothing Then

                    ' maj_export is called before make_optsx264 reads export.opts, so keep this
                    ' order.
                    maj_export()

                    MsgBox(make_optsx264(export.opts), MsgBoxStyle.Information)

                End If

            End If

        End If

        ' This block runs for any key while either frame field has focus. tb is whichever of the
        ' two is active, so one set of code serves both.
        If FrameIn.Focused Or FrameOut.Focused Then

            Dim n As Integer = 0
            Dim tb As Control
            tb = Me.ActiveControl

            If e.KeyCode = Keys.PageDown Then

                Select Case e.Modifiers

                    Case Keys.Alt

                        ' Val returns 0 for text with no leading number, and Math.Max keeps the
                        ' result at 0 or above. For example, "5" with Alt+PageDown gives
                        ' Max(5-100, 0) = 0.
                        n = Math.Max(Val(tb.Text) - 100, 0)

                    Case Keys.Shift

                        n = Math.Max(Val(tb.Text) - 10, 0)

                    Case Else

                        n = Math.Max(Val(tb.Text) - 1, 0)

                End Select

                tb.Text = n

            End If

            ' Stepping up needs export, because the upper bound is v_FrameCount. For example,
            ' "990" with Shift+PageUp and 995 frames gives Min(1000, 995) = 995.
            If e.KeyCode = Keys.PageUp And export IsNot Nothing Then

                Select Case e.Modifiers

                    Case Keys.Alt

                        n = Math.Min(Val(tb.Text) + 100, export.v_FrameCount)

                    Case Keys.Shift

                        n = Math.Min(Val(tb.Text) + 10, export.v_FrameCount)

                    Case Else

                        n = Math.Min(Val(tb.Text) + 1, export.v_FrameCount)

                End Select

                tb.Text = n

            End If

            ' Beyond Enter, any key pressed while Shift+Alt are held also commits the field by
            ' calling its double-click handler directly.
            If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Or e.Modifiers = Keys.Shift + Keys.Alt Then

                Select Case tb.Name

                    Case "FrameIn"

                        FrameIn_DoubleClick(FrameIn, Nothing)

                    Case "FrameOut"

                        FrameOut_DoubleClick(FrameOut, Nothing)

                End Select

            End If

            ' The panel redraws after every key in these fields, so any marks drawn from FrameIn
            ' and FrameOut stay current.
            Panel1.Refresh()

        End If

        ' While either chapter field has focus, the handler always exits here, so no later
        ' shortcut (Delete, C, I, O, arrows) can fire. For the label field nothing else happens.
        If Debut_chapter_txt.Focused Or Libelle_chapter_txt.Focused Then

            If Debut_chapter_txt.Focused Then

                Dim n As Integer = 0

                If e.KeyCode = Keys.PageDown Then

                    Select Case e.Modifiers

                        Case Keys.Alt

                            n = Math.Max(Val(Debut_chapter_txt.Text) - 100, 0)

                        Case Keys.Shift

                            n = Math.Max(Val(Debut_chapter_txt.Text) - 10, 0)

                        Case Else

                            n = Math.Max(Val(Debut_chapter_txt.Text) - 1, 0)

                    End Select

                    Debut_chapter_txt.Text = n

                End If

                ' Same stepping rule as the frame fields: Alt moves 100, Shift 10, otherwise 1,
                ' and the value stays between 0 and v_FrameCount.
                If e.KeyCode = Keys.PageUp And export IsNot Nothing Then

                    Select Case e.Modifiers

                        Case Keys.Alt

                            n = Math.Min(Val(Debut_chapter_txt.Text) + 100, export.v_FrameCount)

                        Case Keys.Shift

                            n = Math.Min(Val(Debut_chapter_txt.Text) + 10, export.v_FrameCount)

                        Case Else

                            n = Math.Min(Val(Debut_chapter_txt.Text) + 1, export.v_FrameCount)

                    End Select

                    Debut_chapter_txt.Text = n

                End If

                Exit Sub

            End If

            Exit Sub

        End If

        ' Each Delete block ends with Exit Sub, so the focused list handles the key alone.
        If e.KeyCode = Keys.Delete And ListView2.Focused Then

            If e.Modifiers = Keys.Shift Then

                SupprimerToutToolStripMenuItem1_Click(SupprimerToutToolStripMenuItem1, Nothing)

            Else

                Button18_Click(Button18, Nothing)

            End If

            Exit Sub

        End If

        If e.KeyCode = Keys.Delete And PisteSubtitle_CLB.Focused Then

            SupprimerToolStripMenuItem4_Click(SupprimerToolStripMenuItem4, Nothing)

            Exit Sub

        End If

        If e.KeyCode = Keys.Delete And ListView1.Focused Then

            If e.Modifiers = Keys.Shift Then

                Button5_Click(Button5, Nothing)

            Else

                Button5_Click(Button5, Nothing)

            End If

            Exit Sub

        End If

        ' C, I, O and Insert are skipped when a TextBox is active, so typing those letters into a
        ' field does not trigger them.
        If e.KeyCode = Keys.C And e.Modifiers = Keys.None Then

            If TypeOf Me.ActiveControl IsNot TextBox Then

                TabControl1.SelectedTab = TabPage10

                Button17_Click(Button17, Nothing)

            End If

        End If

        If e.KeyCode = Keys.I And e.Modifiers = Keys.None And export IsNot Nothing Then

            If TypeOf Me.ActiveControl IsNot TextBox Then

                TabControl1.SelectedTab = TabPage5

                If useVFW = True And AVIview IsNot Nothing Then

                    FrameIn.Text = AVIview.Position

                Else

                    ' The current frame, as MarkIn takes it.
                    FrameIn.Text = get_framepos()

                End If

                Panel1.Refresh()

            End If

        End If

        ' Unlike I, O has no modifier check, so it also fires with Shift, Ctrl or Alt held.
        If e.KeyCode = Keys.O And export IsNot Nothing Then

            If TypeOf Me.ActiveControl IsNot TextBox Then

                TabControl1.SelectedTab = TabPage5

                If useVFW = True And AVIview IsNot Nothing Then

                    FrameOut.Text = AVIview.Position

                Else

                    FrameOut.Text = get_framepos()

                End If

                Panel1.Refresh()

            End If

        End If

        If e.KeyCode = Keys.Insert Or (e.KeyCode = Keys.I And e.Modifiers = Keys.Control) Then

            If TypeOf Me.ActiveControl IsNot TextBox Then

                If export Is Nothing Then Exit Sub

                TabControl1.SelectedTab = TabPage5

                ' The item text always comes from get_framepos(), even in the AviSynth mode.
                Dim Lv As ListViewItem = ListView1.Items.Add(get_framepos())

                If useVFW = True And AVIview IsNot Nothing Then

                    If e.Shift = True Then

                        ' Position*(1/fps) - 1/fps works out to (Position-1)/fps seconds. For
                        ' example, frame 251 at 25 fps starts at 10.0 s, and the end is computed
                        ' the same way from FrameCount.
                        Lv.Tag = New SyncPoint((AVIview.Position * (1 / export.v_FrameRate)) - (1 / export.v_FrameRate), (AVIview.FrameCount * (1 / export.v_FrameRate)) - (1 / export.v_FrameRate), export.Delay, export.v_FrameRate, export.v_FrameCount)

                    Else

                        Lv.Tag = New SyncPoint((AVIview.Position * (1 / export.v_FrameRate)) - (1 / export.v_FrameRate), (AVIview.FrameCount * (1 / export.v_FrameRate)) - (1 / export.v_FrameRate), 0.0, export.v_FrameRate, export.v_FrameCount)

                    End If

                Else

                    If e.Shift = True Then

                        ' In the DirectShow mode the start and end are already in seconds, and one
                        ' frame duration is taken off each.
                        Lv.Tag = New SyncPoint(get_currentpos() - 1 / export.v_FrameRate, get_duration() - 1 / export.v_FrameRate, export.Delay, export.v_FrameRate, export.v_FrameCount)

                    Else

                        Lv.Tag = New SyncPoint(get_currentpos() - 1 / export.v_FrameRate, get_duration() - 1 / export.v_FrameRate, 0.0, export.v_FrameRate, export.v_FrameCount)

                    End If

                End If

                ' Selecting only the new item makes it the one the edit fields below describe.
                ListView1.SelectedItems.Clear()

                Lv.Selected = True

                Panel1.Refresh()

                refresh_item(Lv)

                ' The new point's start, end and delay are copied back into the edit fields so
                ' they match the selection.
                FrameIn.Text = CType(Lv.Tag, SyncPoint).DebutToFrame

                FrameOut.Text = CType(Lv.Tag, SyncPoint).FinToFrame

                FrameDelay.Text = CType(Lv.Tag, SyncPoint).delay

            End If


        End If

        If e.KeyCode = Keys.F10 Then

            Try

                ' View values run from LargeIcon (0) to Tile (4). Going past Tile fails the enum
                ' check and throws, and the catch wraps the view back to LargeIcon.
                Batch_LV.View = Batch_LV.View + 1

            Catch ex As Exception

                Batch_LV.View = View.LargeIcon

            End Try

        End If


        If e.KeyCode = Keys.F12 And (export IsNot Nothing Or Batch_LV.SelectedItems.Count > 0) Then

            ' free_task runs before any player is started.
            free_task()

            ' When the batch list has focus and a selection, the first selected job is played, and
            ' Control.ModifierKeys reads the keys held right now. Shift plays a generated AviSynth
            ' script, and otherwise the job's mux file is played.
            If Batch_LV.Focused = True And Batch_LV.SelectedItems.Count > 0 Then

                If Control.ModifierKeys = Keys.Shift Then

                    Dim ex As fileexport = Batch_LV.SelectedItems(0).Tag
                    Shell(get_ffplay() & String.Format(" {0}", quote(make_avs(ex, ex.w_dest, ex.h_dest, avs_createmode.avs_video_audio, "audio", 0))), AppWinStyle.Hide)

                Else

                    ' Tag is accessed late-bound here, so muxfile is resolved at run time.
                    Shell(get_ffplay() & String.Format(" {0}", quote(Batch_LV.SelectedItems(0).Tag.muxfile)), AppWinStyle.Hide)

                End If

            Else

                ' A nonzero trackbar value adds a start offset taken from get_currentpos(), and a
                ' zero value starts at the beginning.
                If export IsNot Nothing Then

                    If Control.ModifierKeys = Keys.Shift Then

                        ' Shift plays the generated AviSynth script with last argument 0, and Ctrl
                        ' with 1. A nonzero position becomes an -ss start offset.
                        Shell(get_ffplay() & IIf(TrackBar1.Value <> 0, " -ss " & sec2timestr(get_currentpos()), "") & String.Format(" {0}", quote(make_avs(export, export.w_dest, export.h_dest, avs_createmode.avs_video_audio, "audio", 0))), AppWinStyle.Hide)

                    ElseIf Control.ModifierKeys = Keys.Control Then

                        Shell(get_ffplay() & IIf(TrackBar1.Value <> 0, " -ss " & sec2timestr(get_currentpos()), "") & String.Format(" {0}", quote(make_avs(export, export.w_dest, export.h_dest, avs_createmode.avs_video_audio, "audio", 1))), AppWinStyle.Hide)

                    Else

                        ' With no modifier the finished mux file is played instead of a script.
                        Shell(get_ffplay() & IIf(TrackBar1.Value <> 0, " -ss " & sec2timestr(get_currentpos()), "") & String.Format(" {0}", quote(export.muxfile)), AppWinStyle.Hide)

                    End If

                End If

            End If

        End If


        If e.KeyCode = Keys.Delete And Batch_LV.Focused = True Then

            If e.Modifiers = Keys.Shift Then

                ' ToArray takes a snapshot first, so removing items does not disturb the loop.
                ' With CheckBox4 checked, each job's work folder is also deleted recursively.
                For Each lvm As ListViewItem In Batch_LV.Items.Cast(Of ListViewItem).ToArray

                    lvm.Remove()

                    If CheckBox4.Checked = True Then

                        If Directory.Exists(CType(lvm.Tag, fileexport).pathwork) Then

                            Directory.Delete(CType(lvm.Tag, fileexport).pathwork, True)

                        End If

                    End If

                Next

            Else

                ' Plain Delete removes only the selected jobs and keeps the rest.
                If Batch_LV.SelectedItems.Count > 0 Then

                    For Each lvm As ListViewItem In Batch_LV.SelectedItems.Cast(Of ListViewItem).ToArray

                        lvm.Remove()

                        If CheckBox4.Checked = True Then

                            If Directory.Exists(CType(lvm.Tag, fileexport).pathwork) Then

                                Directory.Delete(CType(lvm.Tag, fileexport).pathwork, True)

                            End If

                        End If

                    Next

                End If

            End If

        End If

        If e.KeyCode = Keys.F8 Then

            If Debugger.IsAttached Then

                If export IsNot Nothing Then

                    If useVFW = True Then

                        Dim curpos As Double = TrackBar1.Value


                    Else

                        viewfile(export.muxfile, PictureBox1, TrackBar1)

                        Dim hr As Integer = 0
                        ' The trackbar value is passed as an absolute seek target.
                        Dim lngCurPosition As DsLong = DsLong.FromInt64(TrackBar1.Value)
                        init_trackbar(Nothing)

                        Try

                            ' Set the current position
                            hr = p_MediaSeeking.SetPositions(lngCurPosition, AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
                            ' A failed HRESULT becomes an exception, and the empty catch drops it,
                            ' leaving the trackbar unchanged.
                            DsError.ThrowExceptionForHR(hr)
                            TrackBar1.Value = lngCurPosition.ToInt64 * 1 / export.v_FrameRate

                        Catch ex As Exception

                        End Try

                    End If

                End If

            End If

        End If
        ' F9 toggles the preview engine only when Is64bit() returns False. The old AVIview is
        ' dropped either way before the new view is built.
        If e.KeyCode = Keys.F9 And Not Is64bit() Then

            useVFW = Not useVFW

            wtrace(String.Format("useVFW = {0}", useVFW.ToString))

            AVIview = Nothing

            If export IsNot Nothing Then

                Dim curpos As Double = TrackBar1.Value

                If useVFW = True Then

                    ' The modifier picks the ComboBox1 entry (Shift 1, Ctrl 2, Alt 0), and a plain
                    ' F9 leaves it unchanged.
                    Select Case e.Modifiers
                        Case Keys.Shift

                            ComboBox1.SelectedIndex = 1

                        Case Keys.Control

                            ComboBox1.SelectedIndex = 2

                        Case Keys.Alt

                            ComboBox1.SelectedIndex = 0

                    End Select

                    ' A running DirectShow graph is stopped, hidden and released before the
                    ' AviSynth view replaces it.
                    If p_GraphBuilder IsNot Nothing Then

                        If p_MediaCtrl IsNot Nothing Then

                            p_MediaCtrl.StopWhenReady()
                            p_VideoWindow.put_Visible(OABool.False)

                        End If

                        Release_Viewer()
                        p_GraphBuilder = Nothing

                    End If

                    Try

                        PictureBox1.Image = New Bitmap(PictureBox1.ClientSize.Width, PictureBox1.ClientSize.Height)

                        ' The exception is thrown on purpose, so the catch always runs and does
                        ' the real work of opening the AviSynth view. The message is only traced.
                        Throw New ApplicationException("Use AvisynthWrap")

                    Catch ex As Exception

                        wtrace(ex.Message)

                        Try

                            AVIview = Nothing

                            AVIview = open_avisynth(export.avs_preview)

                            ' The bar value becomes a frame index, clamped to 0..FrameCount. For
                            ' example, 400000 at 25 fps gives 400000/10000 = 40, then 40*25 =
                            ' 1000.
                            AVIview.Position = Math.Max(0, Math.Min(AVIview.FrameCount, CInt(curpos / 10000 / (1 / export.v_FrameRate))))

                            Try

                                TrackBar1.Value = AVIview.position

                            Catch ex1 As Exception

                                wtrace(ex1.Message)

                            End Try


                            init_trackbar(export)

                            AVIview.Draw()

                            gettimeposition_str()

                        Catch ex2 As Exception

                            wtrace(String.Format("Form1.KeyDown() Exception :: {0}", ex2.Message))

                            ' If the AviSynth view fails, the source file is reopened in
                            ' DirectShow and useVFW is reset to False, so the flag matches the
                            ' viewer actually shown.
                            viewfile(export.sourcefile, PictureBox1, TrackBar1)

                            init_trackbar(Nothing)

                            Dim rp As Integer = 0
                            Try

                                ' Left to right this is curpos/fps seconds. For example, 250 at 25
                                ' fps seeks to 10 s and sets the bar to 10000.
                                rp = p_MediaPosition.put_CurrentPosition(curpos * 1 / export.v_FrameRate)
                                TrackBar1.Value = curpos * 1 / export.v_FrameRate * 1000

                            Catch ex3 As Exception

                            End Try

                            useVFW = False

                        End Try

                    End Try

                Else

                    viewfile(export.sourcefile, PictureBox1, TrackBar1)

                    init_trackbar(Nothing)

                    Dim rp As Integer = 0

                    Try

                        rp = p_MediaPosition.put_CurrentPosition(curpos * 1 / export.v_FrameRate)
                        TrackBar1.Value = curpos * 1 / export.v_FrameRate * 1000

                    Catch ex As Exception

                    End Try

                End If

            End If

            ' The ComboBox1 choice and its label are shown only in the AviSynth mode.
            If useVFW = True Then

                Label19.Visible = True
                ComboBox1.Visible = True

            Else

                Label19.Visible = False
                ComboBox1.Visible = False

            End If

            ' Ending here keeps F9 from also reaching the navigation blocks below.
            Exit Sub

        End If

        ' AviSynth navigation works in frame indices. It is skipped while a button, text box,
        ' check box, list or combo box has focus, so those controls keep their own arrow keys.
        If useVFW = True And AVIview IsNot Nothing Then

            If TypeOf Me.ActiveControl Is System.Windows.Forms.Button Or TypeOf Me.ActiveControl Is System.Windows.Forms.TextBox Or TypeOf Me.ActiveControl Is System.Windows.Forms.CheckBox Or TypeOf Me.ActiveControl Is System.Windows.Forms.ListView Or TypeOf Me.ActiveControl Is System.Windows.Forms.ComboBox Then Exit Sub

            Dim pos As Integer = TrackBar1.Value

            If pos < 0 Then pos = 0

            If e.KeyCode = Keys.Down Then

                ' Up and Down move floor(fps) frames, about one second. For example, 29.97 fps
                ' moves 29 frames.
                pos += Math.Floor(Val(export.v_FrameRate))

            End If

            If e.KeyCode = Keys.Up Then

                pos -= Math.Floor(Val(export.v_FrameRate))

            End If

            If e.KeyCode = Keys.Right Then

                Select Case e.Modifiers

                    Case Keys.Shift

                        pos += 10

                    Case Keys.Control

                        pos += 100

                    Case Keys.Alt

                        ' Alt+Right and Alt+Left call the end and start menu handlers and leave
                        ' without seeking.
                        FinToolStripMenuItem_Click(FinToolStripMenuItem, Nothing)

                        Exit Sub

                    Case Keys.Shift + Keys.Alt

                        pos += Math.Floor(Val(export.v_FrameRate))

                    Case Keys.Shift + Keys.Control + Keys.Alt

                        pos += Math.Floor(Val(export.v_FrameRate) * 10)

                    Case Keys.Control + Keys.Alt

                        pos += Math.Floor(Val(export.v_FrameRate) * 1)

                    Case Else

                        pos += 1

                End Select

            End If

            If e.KeyCode = Keys.Left Then

                Select Case e.Modifiers

                    Case Keys.Shift

                        pos -= 10

                    Case Keys.Control

                        pos -= 100

                    Case Keys.Alt

                        DébutToolStripMenuItem_Click(FinToolStripMenuItem, Nothing)

                        Exit Sub

                    Case Keys.Shift + Keys.Alt

                        pos -= Math.Floor(Val(export.v_FrameRate))

                    Case Keys.Shift + Keys.Control + Keys.Alt

                        pos -= Math.Floor(Val(export.v_FrameRate) * 10)

                    Case Keys.Control + Keys.Alt

                        pos -= Math.Floor(Val(export.v_FrameRate) * 1)

                    Case Else

                        pos -= 1

                End Select

            End If

            Try

                If pos < 0 Then pos = 0

                ' The position stays within 0..FrameCount-1. If FrameCount is 0 the upper clamp
                ' gives -1, and Math.Max below brings it back to 0.
                If pos >= AVIview.FrameCount Then pos = AVIview.FrameCount - 1

                AVIview.Position = Math.Max(0, pos)

                TrackBar1.Value = Math.Max(0, pos)

                AVIview.Draw()

                gettimeposition_str()

            Catch ex As Exception

                wtrace(ex.Message)

            End Try


        End If

        ' DirectShow navigation works in seconds through put_CurrentPosition, with the same focus
        ' exclusions as above.
        If p_GraphBuilder IsNot Nothing Then

            If TypeOf Me.ActiveControl Is System.Windows.Forms.Button Or TypeOf Me.ActiveControl Is System.Windows.Forms.TextBox Or TypeOf Me.ActiveControl Is System.Windows.Forms.CheckBox Or TypeOf Me.ActiveControl Is System.Windows.Forms.ListView Or TypeOf Me.ActiveControl Is System.Windows.Forms.ComboBox Then Exit Sub

            Dim curtime As Double = get_currentpos()
            Dim duration As Double = get_duration()

            wtrace(String.Format("key = {0} - modifier = {1}", e.KeyCode.ToString, e.Modifiers.ToString))

            If e.KeyCode = Keys.Down Then

                curtime += 1

                If curtime > duration Then curtime = duration

                p_MediaPosition.put_CurrentPosition(curtime)

            End If

            If e.KeyCode = Keys.Up Then

                curtime -= 1

                If curtime < 0 Then curtime = 0

                p_MediaPosition.put_CurrentPosition(curtime)

            End If

            If e.KeyCode = Keys.Right Then

                Select Case e.Modifiers

                    Case Keys.Shift + Keys.Alt + Keys.Control

                        curtime += 10

                    Case Keys.Control + Keys.Alt

                        curtime += 1

                    Case Keys.Control

                        ' Ctrl moves 100 frame durations and Shift moves 10. For example, plain
                        ' Right at 25 fps adds 0.04 s, and the result is capped at duration.
                        curtime += 1 / export.v_FrameRate * 100

                    Case Keys.Shift

                        curtime += 1 / export.v_FrameRate * 10

                    Case Keys.Alt

                        FinToolStripMenuItem_Click(FinToolStripMenuItem, Nothing)

                        Exit Sub
                    Case Else

                        curtime += 1 / export.v_FrameRate


                End Select

                If curtime > duration Then curtime = duration

                p_MediaPosition.put_CurrentPosition(curtime)

            End If

            If e.KeyCode = Keys.Left Then

                Select Case e.Modifiers

                    Case Keys.Shift + Keys.Alt + Keys.Control

                        curtime -= 10

                    Case Keys.Control + Keys.Alt

                        curtime -= 1

                    Case Keys.Control

                        curtime -= 1 / export.v_FrameRate * 100

                    Case Keys.Shift

                        curtime -= 1 / export.v_FrameRate * 10

                    Case Keys.Alt

                        DébutToolStripMenuItem_Click(FinToolStripMenuItem, Nothing)

                        Exit Sub

                    Case Else

                        curtime -= 1 / export.v_FrameRate

                End Select

                ' Backward steps are floored at 0 seconds before seeking.
                If curtime < 0 Then curtime = 0

                Dim hr As Integer = p_MediaPosition.put_CurrentPosition(curtime)

            End If

            ' This Up and Down handling runs in addition to the one-second step above, using the
            ' already moved curtime.
            If e.KeyCode = Keys.Up Then

                curtime -= 1 / export.v_FrameRate

                Dim hr As Integer = p_MediaPosition.put_CurrentPosition(curtime)

            End If

            If e.KeyCode = Keys.Down Then

                curtime += 1 / export.v_FrameRate

                Dim hr As Integer = p_MediaPosition.put_CurrentPosition(curtime)

            End If

            ' A timeout of 0 does not wait, and the loop repeats until the returned event code is 0,
            ' once a pending completion has been read.
            Dim evCode As EventCode

            Do

                p_MediaEvent.WaitForCompletion(0, evCode)


            Loop Until evCode = 0


        End If

    End Sub

End Class

' Builds the x264 option string for the encoder command line, switches the bitrate and quality
' controls, opens the bitrate calculator, and keeps the preview position bar in step with
' whichever player is active. Position handling has three branches: a frame-based AVI viewer when
' useVFW is set and AVIview exists, a DirectShow graph when DShow.p_GraphBuilder exists, and
' otherwise the export's duration in whole seconds. Timer1 polls the DirectShow position into
' TrackBar1, and gettimeposition_str renders TrackBar1 or player positions into the status label.
' Dragging is bracketed: MouseDown stores the graph state in TrackBar1.Tag and stops both graph
' and timer, then MouseUp seeks, restores that state and restarts the timer.
Imports System.Environment
Imports System.Runtime.Serialization.Formatters.Soap.SoapFormatter
Imports DirectShowLib

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "global variable"
#End Region


#Region "encodage x264"
    ''' <summary>
    ''' Each option is appended as "name=value:" only when it differs from the value treated here as
    ''' the default, then the trailing colon is cut and the list is prefixed. For example, ref=4
    ''' with every other option at its default gives "ref=4:", then " -x264opts ref=4"; if nothing
    ''' differs the result is an empty string.
    ''' </summary>
    Public Function make_optsx264(ByVal opts As routine.x264opts) As String
        'ne pas afficher les valeurs par défaut pour chacune des options au démarrage

        Dim str As String = ""


        With opts
            'level
            Select Case .level
                Case Is > 0
                    ' Level is emitted only for positive indexes, mapped to its text through
                    ' routine.t_level keyed by the index as a string.
                    str &= String.Format("level={0}:", routine.t_level(.level.ToString))
                Case Else
                    str = str
            End Select

            'ref
            Select Case .ref
                ' A ref of 3 is omitted; any other count is written as is.
                Case 3 : str = str
                Case Else
                    str &= String.Format("ref={0}:", .ref.ToString)
            End Select

            'bframes
            Select Case .bframes
                Case 3 : str = str
                Case Else
                    str &= String.Format("bframes={0}:", .bframes.ToString)
            End Select

            'cabac
            Select Case .cabac
                ' CABAC and 8x8dct are written only when disabled, and then always as 0.
                Case True : str = str
                Case Else
                    str &= String.Format("cabac={0}:", 0)
            End Select

            '8x8dct
            Select Case ._8x8dct
                Case True : str = str
                Case Else
                    str &= String.Format("8x8dct={0}:", 0)
            End Select

            'weightp
            Select Case .weightp
                ' Any weightp other than 2 writes weightp=0, not the selected value.
                Case 2 : str = str
                Case Else
                    str &= String.Format("weightp={0}:", 0)
            End Select

            'b-pyramid
            Select Case .b_pyramid
                ' Indexes 0 and 2 are mapped through routine.t_b_pyramid; index 1 and anything
                ' else add nothing.
                Case 0, 2
                    str &= String.Format("b-pyramid={0}:", routine.t_b_pyramid(.b_pyramid.ToString))
                Case 1
                Case Else
                    str = str
            End Select

            'open-gop
            Select Case .open_gop
                ' 0 adds nothing, 1 writes the bare flag "open-gop:" with no value, any other
                ' value writes open-gop=0.
                Case 0
                    str = str
                Case 1
                    str &= String.Format("open-gop:")
                Case Else
                    str &= String.Format("open-gop={0}:", 0)
            End Select

            'no-mixed-refs
            If .no_mixed_refs Then
                ' Each of these boolean switches, when set, appends its name with =0.
                str &= String.Format("no-mixed-refs={0}:", 0)
            End If

            'no-fast-pskip
            If .no_fast_pskip Then
                str &= String.Format("no-fast-pskip={0}:", 0)
            End If

            'no_mbtree
            If .no_mbtree Then
                str &= String.Format("no-mbtree={0}:", 0)
            End If

            'no-weightb
            If .no_weightb Then
                str &= String.Format("no-weightb={0}:", 0)
            End If

            'b_adapt
            Select Case .b_adapt
                ' A b_adapt of 1 is omitted, other values are written as is.
                Case 1 : str = str
                Case Else
                    str &= String.Format("b-adapt={0}:", .b_adapt.ToString)
            End Select

            'direct
            Select Case .direct
                ' Index 1 is omitted; 0, 2 and 3 are mapped through routine.t_direct; values
                ' outside 0 to 3 add nothing.
                Case 0 : str &= String.Format("direct={0}:", routine.t_direct(.direct.ToString))
                Case 1 : str = str
                Case 2, 3 : str &= String.Format("direct={0}:", routine.t_direct(.direct.ToString))
                Case Else : str = str
            End Select

            'me
            Select Case ._me
                ' Same scheme as direct: index 1 is omitted, 0 and 2 to 4 are mapped through
                ' routine.t_me, others add nothing.
                Case 0 : str &= String.Format("me={0}:", routine.t_me(._me.ToString))
                Case 1 : str = str
                Case 2, 3, 4 : str &= String.Format("me={0}:", routine.t_me(._me.ToString))
                Case Else : str = str
            End Select

            'subme
            Select Case .subme
                Case 7 : str = str
                Case Else
                    str &= String.Format("subme={0}:", .subme.ToString)
            End Select

            'merange
            Select Case .merange
                Case 16 : str = str
                Case Else
                    str &= String.Format("merange={0}:", .merange.ToString)
            End Select

            'analyse
            Select Case .analyse
                ' Partition analysis is written only for positive indexes, mapped by
                ' routine.t_analyse.
                Case Is > 0
                    str &= String.Format("analyse={0}:", routine.t_analyse(.analyse.ToString))
                Case Else
                    str = str
            End Select

            'trellis 
            Select Case .trellis
                ' Index 1 is omitted, 0 and 2 go through routine.t_trellis, other values add
                ' nothing.
                Case 0 : str &= String.Format("trellis={0}:", routine.t_trellis(.trellis.ToString))
                Case 1 : str = str
                Case 2 : str &= String.Format("trellis={0}:", routine.t_trellis(.trellis.ToString))
                Case Else : str = str
            End Select

            'aq-strength 
            Select Case .aq_strength
                Case 1.0 : str = str
                Case Else
                    ' ToString follows the current culture, so a comma decimal separator such as
                    ' "1,2" is turned into "1.2" for the command line.
                    str &= String.Format("aq-strength={0}:", .aq_strength.ToString.Replace(",", "."))
            End Select

            'rc-lookahead
            Select Case .rc_lookahead
                Case 40 : str = str
                Case Else
                    str &= String.Format("rc-lookahead={0}:", .rc_lookahead.ToString)
            End Select

            'psy-rd 
            Select Case .psy_rd
                ' At 1.0 the pair is written only when CABAC is on and psy_rd_trellis is positive;
                ' for example psy_rd 1.0, trellis 0.2 and CABAC on give "psy-rd=1,0.2:". Without
                ' CABAC the second value is always 0.
                Case 1.0
                    If .cabac And .psy_rd_trellis > 0.0 Then
                        str &= String.Format("psy-rd={0},{1}:", .psy_rd.ToString.Replace(",", "."), IIf(.cabac, .psy_rd_trellis.ToString.Replace(",", "."), 0))
                    Else
                        str = str
                    End If
                Case Else : str &= String.Format("psy-rd={0},{1}:", .psy_rd.ToString.Replace(",", "."), IIf(.cabac, .psy_rd_trellis.ToString.Replace(",", "."), 0))
            End Select

            'no-dct-decimate
            Select Case .no_dct_decimate
                ' no-dct-decimate is written with value 1 only when the option is set.
                Case True : str &= String.Format("no-dct-decimate={0}:", 1)
                Case Else
                    str = str
            End Select

            'deblock 
            If .deblock_1 <> 6 Or .deblock_2 <> 6 Then
                ' Written when either deblock value differs from 6; both values go out unchanged.
                str &= String.Format("deblock={0},{1}:", .deblock_1.ToString, .deblock_2.ToString)
            End If

            'extpara
            If .extra_options.Trim <> "" Then str &= .extra_options.Trim
        End With

        ' Trimmed extra options are appended verbatim after the last separator, so only one
        ' trailing colon is stripped here; extra options must carry their own inner colons.
        If str.Trim.EndsWith(":") Then str = str.Trim.Substring(0, str.Trim.Length - 1)


        If str.Trim <> "" Then
            ' The leading space lets the caller concatenate the result straight onto the rest of
            ' the command line.
            str = String.Format(" -x264opts {0}", str.Trim)
        End If
        Return str
    End Function
#End Region

#Region "DynamicDebit"
    ''' <summary>
    ''' Indexes 0 and 1 (the two passes) use the bitrate text box; every other mode hides it and
    ''' shows the TauxBitrate slider with its two labels. sender is used late-bound.
    ''' </summary>
    Private Sub DebitMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DebitMode.SelectedIndexChanged
        Select Case sender.selectedindex
            Case 0, 1 'pass 1, pass 2
                DebitBitrate.Visible = True
                TauxBitrate.Visible = False
                Label9.Visible = False
                Label10.Visible = False
            Case Else
                DebitBitrate.Visible = False
                TauxBitrate.Visible = True
                Label9.Visible = True
                Label10.Visible = True
        End Select
    End Sub
#End Region

#Region "debit image calculator"
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The calculator applies only to the bitrate modes and needs a loaded export.
        If DebitMode.SelectedIndex >= 2 Then Exit Sub
        If export Is Nothing Then Exit Sub

        calc_debit.debit_video = Val(DebitBitrate.Text)
        calc_debit.debit_audio = 0
        calc_debit.debit_audio2 = 0

        If export IsNot Nothing Then
            If export.astream > -1 Then
                If DebitAudio.SelectedIndex < 1 Then
                    ' With the first entry (or none) selected, the source track's own bitrate is
                    ' used, divided by 1000; the track is found by matching its id against the
                    ' selected stream number.
                    calc_debit.debit_audio = export.audiotrack.Find(Function(t) Val(t.id) = export.astream).bitrate / 1000

                Else
                    calc_debit.debit_audio = Val(DebitAudio.Text)
                End If
            End If

            If export.astream2 > -1 Then
                If DebitAudio2.SelectedIndex < 1 Then
                    calc_debit.debit_audio2 = export.audiotrack.Find(Function(t) Val(t.id) = export.astream2).bitrate / 1000
                Else
                    calc_debit.debit_audio2 = Val(DebitAudio2.Text)
                End If
            End If
        Else
            calc_debit.debit_audio = 0
            calc_debit.debit_audio2 = 0
        End If

        ' calc_debit.lvi refers to the export itself, so clearing and refilling resync changes
        ' export's list; it is rebuilt from the Tag of each ListView1 row in list order.
        calc_debit.mode_calc = calc_debit.mode_calc_enum.mkv
        calc_debit.lvi = export
        calc_debit.lvi.resync.Clear()
        For Each x As ListViewItem In ListView1.Items
            calc_debit.lvi.resync.Add(x.Tag)
        Next

        calc_debit.ShowDialog()
        ' The dialog result is written back only when it is -1 or greater; lower values leave the
        ' text box as it was.
        If calc_debit.debit_video > -1 Then
            DebitBitrate.Text = calc_debit.debit_video
        End If

    End Sub
#End Region

#Region "resync"
    ''' <summary>
    ''' Slider -1 shows "auto", 0 shows "off", and other values show the number; every scroll step
    ''' writes the value to the user settings and saves them at once.
    ''' </summary>
    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyncTrack.Scroll
        Select Case sender.value
            Case -1 : ToolTip1.SetToolTip(sender, String.Format("auto", ""))
            Case 0 : ToolTip1.SetToolTip(sender, String.Format("off", ""))
            Case Else : ToolTip1.SetToolTip(sender, String.Format("{0}", sender.value))
        End Select
        My.Settings.Syncframe = sender.value
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Both branches set the same tooltip, so the 23 threshold has no effect on what is shown.
    ''' </summary>
    Private Sub TauxBitrate_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TauxBitrate.Scroll
        If sender.value < 23 Then
            ToolTip1.SetToolTip(sender, String.Format("{0}", sender.value))
        Else
            ToolTip1.SetToolTip(sender, String.Format("{0}", sender.value))
        End If
    End Sub
#End Region

#Region "trackbar de positionnement"
    ''' <summary>
    ''' DirectShow positions come in 100 ns units; dividing by 1000 puts the bar in 1/10000 s units,
    ''' matching the multiplication by 1000 when seeking in MouseUp.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If useVFW Then Exit Sub
        Dim ihr As Integer = 0
        Dim p_current As Long = 0
        Dim p_duration As Long = 0

        If DShow.p_GraphBuilder Is Nothing Then Exit Sub

        Try

            DShow.p_MediaSeeking.GetCurrentPosition(p_current)
            DShow.p_MediaSeeking.GetDuration(p_duration)
            p_current = p_current / 1000
            p_duration = p_duration / 1000
            ' One frame is taken off the end so the bar cannot reach the very last position; at 25
            ' fps that is 10000/25 = 400 units, 0.04 s.
            If export IsNot Nothing Then p_duration = p_duration - (10000.0 / export.v_FrameRate)

            ' The bar is updated only when the position has moved and lies within the trimmed
            ' duration; Maximum is set before Value so the new value fits the range.
            If Not TrackBar1.Value = p_current And p_current <= p_duration Then
                gettimeposition_str()
                wtrace("Timer")
                With TrackBar1
                    .Maximum = p_duration
                    .Value = p_current
                    .TickFrequency = p_duration / 10
                    .Update()
                End With
                Application.DoEvents()
            Else
                gettimeposition_str()
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Sets up TrackBar1 range, position and ticks for the active player; fe is used only in the
    ''' AVI branch for tick spacing.
    ''' </summary>
    Sub init_trackbar(Optional ByVal fe As fileexport = Nothing)
        Dim ihr As Integer = 0
        Dim p_current As Long = 0
        Dim p_duration As Long = 0


        If useVFW And AVIview IsNot Nothing Then
            With TrackBar1
                ' Value is zeroed first so that shrinking Maximum below the old position does not
                ' clash with the current value.
                .Value = 0
                .Maximum = AVIview.FrameCount - 1
                .Value = AVIview.Position
                .Minimum = 0

                If fe IsNot Nothing Then
                    ' Width in pixels per 10 s tick; a 500 px bar, 7500 frames at 25 fps gives
                    ' 7499/25/10 ≈ 30 ticks, about 16.7 px each, so ticks fall every 250 frames;
                    ' at 1 px or less they fall every 100 s instead.
                    Dim tickfreq As Double = .Width / (.Maximum / fe.v_FrameRate / 10)
                    If tickfreq > 1 Then
                        .TickFrequency = fe.v_FrameRate * 10
                    Else
                        .TickFrequency = fe.v_FrameRate * 100
                    End If
                End If
                .Update()
            End With
            Application.DoEvents()
            gettimeposition_str()
            Exit Sub
        End If


        If DShow.p_GraphBuilder IsNot Nothing Then
            Dim pState As FilterState = 0
            Dim ev As EventCode

            Try

                ' Running then pausing the graph, waiting with GetState until each state is
                ' reached, leaves it paused on a frame before seeking.
                DShow.p_MediaCtrl.Run()

                Do
                    DShow.p_MediaCtrl.GetState(-1, pState)
                Loop While pState <> FilterState.Running

                DShow.p_MediaCtrl.Pause()

                Do
                    DShow.p_MediaCtrl.GetState(-1, pState)
                Loop While pState <> FilterState.Paused

                Dim p1 As Integer, p2 As Integer
                ' Drains every queued graph event without waiting (timeout 0), freeing each
                ' event's parameters; the Complete case takes no action.
                Do While (DShow.p_MediaEvent.GetEvent(ev, p1, p2, 0) = 0)

                    DShow.p_MediaEvent.FreeEventParams(ev, p1, p2)
                    If (ev = EventCode.Complete) Then

                    End If
                Loop

                DShow.p_MediaSeeking.GetCurrentPosition(p_current)
                DShow.p_MediaSeeking.GetDuration(p_duration)

                p_duration = p_duration / 1000
                If export IsNot Nothing Then p_duration = p_duration - (10000.0 / export.v_FrameRate)
                ' The position just read is discarded: the graph is always sought back to the
                ' start and the bar set to 0.
                p_current = 0
                Dim timepos As DsLong = DsLong.FromInt64(p_current * 1000)
                DShow.p_MediaSeeking.SetPositions(timepos, AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)

                With TrackBar1
                    .Maximum = p_duration
                    .Minimum = 0
                    .Value = p_current
                    .TickFrequency = p_duration / 10
                    .Update()
                End With

                Application.DoEvents()
                gettimeposition_str()


            Finally

            End Try

        Else
            With TrackBar1
                If export IsNot Nothing Then
                    ' Without a player the bar counts whole seconds of export.duration_s minus one
                    ' frame; 120.5 s at 25 fps gives 120.46, stored as 120 once converted to the
                    ' integer Maximum.
                    .Maximum = export.duration_s - (1.0 / export.v_FrameRate)
                    .Value = 0
                    .TickFrequency = (export.duration_s - (1.0 / export.v_FrameRate)) / 10
                    .Update()
                End If

            End With
            Application.DoEvents()
            gettimeposition_str()

        End If
    End Sub

    Public Sub gettimeposition_str()
        ' Nothing is refreshed while an encode is running.
        If enc_busy Then Exit Sub
        Dim position_str As String

        If useVFW And AVIview IsNot Nothing Then
            ' AVI mode shows "position/last frame index", plus PosStr in brackets when it is not
            ' empty.
            ToolStripStatusLabel1.Text = String.Format(String.Format("{0}/{1}", AVIview.Position, AVIview.FrameCount - 1)) & IIf(PosStr <> "", String.Concat(" ", String.Format("[{0}]", PosStr)), "")
            ToolTip1.SetToolTip(TrackBar1, String.Format("{0}", AVIview.Position))
            Exit Sub
        End If

        If DShow.p_GraphBuilder IsNot Nothing Then
            Dim hr As Integer = 0
            Dim p_duration As Double = 0

            If Not (DShow.p_GraphBuilder Is Nothing) Then
                Try

                    hr = DShow.p_MediaPosition.get_Duration(p_duration)
                    DsError.ThrowExceptionForHR(hr)
                    Dim p_current As Double = 0
                    hr = DShow.p_MediaPosition.get_CurrentPosition(p_current)
                    DsError.ThrowExceptionForHR(hr)

                    ' IMediaPosition returns seconds as Double, converted to whole seconds for
                    ' TimeSpan; 83.6 s becomes 84 and shows as 00:01:24. Any failure is swallowed
                    ' by the empty Catch, leaving the label unchanged.
                    position_str = New TimeSpan(0, 0, p_current).ToString & " - " & New TimeSpan(0, 0, p_duration).ToString
                    ToolStripStatusLabel1.Text = position_str & IIf(PosStr <> "", String.Concat(" ", String.Format("[{0}]", PosStr)), "")
                    ToolTip1.SetToolTip(TrackBar1, String.Format("{0}", (New TimeSpan(0, 0, p_current)).ToString()))
                    p_current = 0
                    p_duration = 0
                Catch
                Finally
                End Try
            End If
        Else
            If useVFW And AVIview IsNot Nothing Then
                ToolStripStatusLabel1.Text = String.Format(String.Format("{0}/{1}", AVIview.Position, AVIview.FrameCount - 1)) & IIf(PosStr <> "", String.Concat(" ", String.Format("[{0}]", PosStr)), "")
                ToolTip1.SetToolTip(TrackBar1, String.Format("{0}", AVIview.Position))
            Else
                ' Fallback mode reads TrackBar1 directly as seconds, matching the range set by
                ' init_trackbar.
                Dim tpos As New TimeSpan(0, 0, TrackBar1.Value)
                Dim dpos As New TimeSpan(0, 0, TrackBar1.Maximum)
                position_str = tpos.ToString & " - " & dpos.ToString
                ToolStripStatusLabel1.Text = position_str & IIf(PosStr <> "", String.Concat(" ", String.Format("[{0}]", PosStr)), "")
                ToolTip1.SetToolTip(Me.TrackBar1, String.Format("{0}", (New TimeSpan(0, 0, TrackBar1.Value)).ToString()))
            End If
        End If


    End Sub

    ''' <summary>
    ''' The state before dragging is kept in TrackBar1.Tag for MouseUp to restore; the graph is
    ''' stopped and waited on, and Timer1 halted so ticks do not move the thumb while it is dragged.
    ''' </summary>
    Private Sub TrackBar1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseDown
        If useVFW And AVIview IsNot Nothing Then Exit Sub

        Dim dshowstate As FilterState = 0
        If DShow.p_GraphBuilder IsNot Nothing Then
            DShow.p_MediaCtrl.GetState(-1, dshowstate)
            TrackBar1.Tag = dshowstate
            DShow.p_MediaCtrl.Stop()
            Do
                DShow.p_MediaCtrl.GetState(-1, dshowstate)
            Loop While dshowstate <> FilterState.Stopped
            Timer1.Stop()
        End If

    End Sub

    Private Sub TrackBar1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseUp
        If useVFW And AVIview IsNot Nothing Then
            Try
                ' In AVI mode the bar value is a frame index, so the viewer jumps straight to that
                ' frame and redraws it.
                AVIview.Position = sender.value
                AVIview.Draw()
                gettimeposition_str()
            Catch ex As Exception
                wtrace(String.Format("TrackBar1.MouseUp() Exception :: {0}", ex.Message))
            End Try
            Timer1.Start()
            Exit Sub
        End If

        If DShow.p_GraphBuilder IsNot Nothing Then
            ' Converts back to 100 ns units; a value of 50000 (5 s) becomes 50,000,000.
            Dim timepos As DsLong = DsLong.FromInt64(sender.value * 1000)
            Dim ihr As Integer = 0

            ihr = DShow.p_MediaSeeking.SetPositions(timepos, AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
            ' An empty Tag converts to 0, the value of FilterState.Stopped, so the graph then
            ' stays stopped.
            Select Case CType(TrackBar1.Tag, Integer)
                Case FilterState.Running 'running
                    DShow.p_MediaCtrl.Run()
                Case FilterState.Paused 'pause
                    DShow.p_MediaCtrl.Pause()
                    wtrace(String.Format("pause()->{0}", timepos.ToString))
                Case FilterState.Stopped 'stop
                    wtrace(String.Format("stop()->{0}", timepos.ToString))
                    DShow.p_MediaCtrl.Stop()
            End Select
            TrackBar1.Tag = Nothing
            Timer1.Start()
            Exit Sub
        End If

        ' With no player, only the crop preview is redrawn for the new position.
        If export IsNot Nothing Then viewcrop(export.croprectangle, PictureBox1, True, False)

        Timer1.Start()
    End Sub

#End Region

#Region "trackbar"
    Private Sub TrackBar1_Scroll1(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        If useVFW And AVIview IsNot Nothing Then
        End If
    End Sub

    ''' <summary>
    ''' In AVI mode the label is refreshed by MouseUp after the seek instead.
    ''' </summary>
    Private Sub TrackBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged
        If useVFW And AVIview IsNot Nothing Then
            Exit Sub
        End If
        gettimeposition_str()
    End Sub
#End Region

#Region "direct show commandes"

    Private Sub PauseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PauseBtn.Click
        If DShow.p_GraphBuilder IsNot Nothing Then
            DShow.p_MediaCtrl.Pause()
            Timer1.Stop()
        End If
    End Sub

    ''' <summary>
    ''' After seeking to zero the graph is paused rather than left stopped, and the bar is reset to
    ''' match.
    ''' </summary>
    Private Sub StopBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopBtn.Click
        If DShow.p_GraphBuilder IsNot Nothing Then
            DShow.p_MediaCtrl.Stop()
            DShow.p_MediaSeeking.SetPositions(DsLong.FromInt64(CType(0, Long)), AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
            DShow.p_MediaCtrl.Pause()
            TrackBar1.Value = 0
            Timer1.Stop()
        End If
    End Sub

    ''' <summary>
    ''' In AVI mode this only shows the frame at the bar position; without any player ffplay is
    ''' started hidden and not waited on, with -ss from the bar value read as seconds when it is not
    ''' zero.
    ''' </summary>
    Private Sub RunBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunBtn.Click
        If useVFW And AVIview IsNot Nothing Then
            AVIview.Position = TrackBar1.Value
            AVIview.Draw()
        ElseIf DShow.p_GraphBuilder IsNot Nothing Then
            DShow.p_MediaCtrl.Run()
            Timer1.Start()
        ElseIf export IsNot Nothing Then
            Shell(get_ffplay() & IIf(TrackBar1.Value <> 0, " -ss " & sec2timestr(TrackBar1.Value), "") & String.Format(" {0}", quote(export.muxfile)), AppWinStyle.Hide, False, -1)
        End If
    End Sub

#End Region


#Region "autocrop"
    ''' <summary>
    ''' The checkbox value is stored on the export, then the width handler is called directly so the
    ''' same size recalculation runs as when the width changes.
    ''' </summary>
    Private Sub AutoCrop_CB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoCrop_CB.CheckedChanged
        If export Is Nothing Then Exit Sub
        export.crop = sender.checked
        Width_TB_ValueChanged(Width_TB, Nothing)
    End Sub
#End Region


End Class

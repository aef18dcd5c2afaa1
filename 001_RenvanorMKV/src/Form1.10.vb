' Event handlers for the main form that edit the crop rectangle, lay out the window, choose the
' audio track and set the output width. Most handlers act only when `export` (the loaded source)
' is not Nothing, and many write straight into its fields. Width and crop values are snapped with
' GetNextMod/GetPreviousMod using My.Settings.Modulo. Heights are derived from widths through
' get_arcible. The `move_width` flag and the Static `lastValue` carry state between calls to the
' width trackbar handlers.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO.Path
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.Serialization.Formatters.Soap

Imports System.Windows.Forms 'sauf mention contraire utilise le namespace complet (requis car DirectShowLib utilise DirectShowLib.NotifyCode : Microsoft.DirectX.AudioVideoPlayback.NotifyCode)
Imports Microsoft.Win32
Imports DirectShowLib
Imports Renvanor.MKV.IMDB_API.Imdb


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shared by the crop Top and Height boxes: Up lowers the value and Down raises it, by 10 with
    ''' Shift, 100 with Control, otherwise 1, and then snaps it to the modulo. For example,
    ''' Shift+Down on 40 gives 50 before GetNextMod.
    ''' </summary>
    Private Sub CropMenu_Top_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CropMenu_Height.KeyDown, CropMenu_Top.KeyDown
        wtrace(String.Format("Code = {0} Value = {1} Data = {2}", e.KeyCode, e.KeyValue, e.KeyData))
        Dim c As Integer
        ' If the text is not an integer, TryParse leaves c at 0, and Abs turns a typed negative
        ' into a positive value.
        Integer.TryParse(sender.text, c)
        c = Math.Abs(c)
        If e.KeyCode = Keys.Up Then
            Select Case e.Modifiers
                Case Keys.Shift
                    c = c - 10
                Case Keys.Control
                    c = c - 100
                Case Else
                    c = c - 1
            End Select
            c = GetPreviousMod(c, My.Settings.Modulo)
            ' After snapping, the Up path is floored at 0.
            If 0 > c Then
                c = 0
            End If
            sender.text = c
        End If
        ' The Down path needs `export`, because its upper bound is export.v_Height for both boxes.
        If e.KeyCode = Keys.Down AndAlso export IsNot Nothing Then
            Select Case e.Modifiers
                Case Keys.Shift
                    c = c + 10
                Case Keys.Control
                    c = c + 100
                Case Else
                    c = c + 1
            End Select
            c = GetNextMod(c, My.Settings.Modulo)
            If export.v_Height < c Then
                c = export.v_Height
            End If
            sender.text = c
        End If
    End Sub

    ''' <summary>
    ''' Non-numeric text is replaced by the current crop top when a source is loaded. Numeric text
    ''' is then rewritten as a whole number through CInt, so "12.6" becomes "13".
    ''' </summary>
    Private Sub CropMenu_Top_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CropMenu_Top.LostFocus
        If Not IsNumeric(sender.text) AndAlso export IsNot Nothing Then
            sender.text = export.croprectangle.Top
        End If
        If IsNumeric(sender.text) Then sender.text = CInt(sender.text)
    End Sub

    ''' <summary>
    ''' Assigning the text (also from the arrow-key handler) routes through here, so each numeric
    ''' value updates croprectangle.Y and redraws the preview overlay.
    ''' </summary>
    Private Sub CropMenu_Top_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CropMenu_Top.TextChanged
        If IsNumeric(sender.text) AndAlso export IsNot Nothing Then
            export.croprectangle.Y = CInt(sender.text)
            Me.viewcrop(export.croprectangle, PictureBox1, True, True)
        End If
    End Sub

    ''' <summary>
    ''' A click redraws the crop overlay on the preview.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        If export IsNot Nothing Then Me.viewcrop(export.croprectangle, PictureBox1, True, True)
    End Sub

    ''' <summary>
    ''' Layout is recomputed from the client width and the status strip's top. The order matters
    ''' because each control is placed relative to one moved before it: TabControl, then PictureBox
    ''' from TabControl.Left, then TrackBar from PictureBox.Width, then the buttons from
    ''' TrackBar.Top.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        _WindowState = Me.WindowState

        With TabControl1
            .Left = Me.ClientRectangle.Width - .Width - 12
            .Height = StatusStrip1.Top - .Top - 24
        End With
        With PictureBox1
            .Width = TabControl1.Left - .Left - 16 'image
            .Height = StatusStrip1.Top - .Top - 53
        End With

        With TrackBar1
            .Top = StatusStrip1.Top - 48
            .Width = PictureBox1.Width + 21
        End With
        RunBtn.Top = TrackBar1.Top - 4
        PauseBtn.Top = RunBtn.Top
        StopBtn.Top = RunBtn.Top
        Button3.Top = RunBtn.Top

        ProgressBar1.Top = TrackBar1.Top + 1
        ProgressBar1.Width = TrackBar1.Width - 21
        Panel3.Top = RunBtn.Top - Panel3.Height - 10

        'visionneuse d'image
        TabPage5.Height = TabControl1.DisplayRectangle.Height
        MarkIn.Top = TabPage5.Height - MarkIn.Height - 4
        MarkOut.Top = MarkIn.Top
        FrameIn.Top = MarkIn.Top
        FrameOut.Top = MarkIn.Top
        Button4.Top = MarkIn.Top
        Button5.Top = MarkIn.Top
        FrameDelay.Top = MarkIn.Top
        Panel1.Top = TabPage5.Height - MarkIn.Height - Panel1.Height - 8
        ListView1.Height = TabPage5.Height - MarkIn.Height - Panel1.Height - 12 - ListView1.Top


        'chargement en serie
        TabPage7.Height = TabControl1.DisplayRectangle.Height
        Button8.Top = TabPage7.Height - Button8.Height - 4
        Button9.Top = Button8.Top
        Button10.Top = Button8.Top
        Button12.Top = Button8.Top
        Batch_LV.Height = TabPage7.Height - 8 - Button8.Height - Batch_LV.Top

        TabPage4.Height = TabControl1.DisplayRectangle.Height
        TreeView1.Height = TabPage4.Height - TreeView1.Top - 4
        TabPage2.Height = TabControl1.DisplayRectangle.Height

        CheckBox2.Top = TabPage7.Height - CheckBox2.Height - 4
        CheckBox1.Top = CheckBox2.Top
        CheckBox3.Top = CheckBox2.Top
        cmd.Height = TabPage7.Height - CheckBox2.Height - 8 - cmd.Top


        TabPage11.Height = TabControl1.DisplayRectangle.Height
        TabControl2.Height = TabPage11.DisplayRectangle.Height

        TabPage12.Height = TabControl2.DisplayRectangle.Height
        TabPage13.Height = TabControl2.DisplayRectangle.Height
        TabPage14.Height = TabControl2.DisplayRectangle.Height
        TabPage15.Height = TabControl2.DisplayRectangle.Height
        TabPage16.Height = TabControl2.DisplayRectangle.Height

        'si c'est le cas bien placer le videowindow
        If DShow.p_GraphBuilder IsNot Nothing And DShow.p_VideoWindow IsNot Nothing Then
            ' When a DirectShow graph and video window exist, the video window is fitted to the
            ' picture box while keeping the video's aspect ratio.
            Try
                Dim hr As Integer
                Dim w, h As Integer
                Dim ar As Double
                With DShow.p_VideoWindow
                    hr = .get_Height(h)
                    hr = .get_Width(w)
                End With


                DsError.ThrowExceptionForHR(hr)
                ' If h is 0, the division gives Infinity or NaN. That case, or a zero ratio, falls
                ' back to the export's target ratio, or to 1 with no export.
                ar = w / h
                If ar = 0 Or h = 0 Then
                    If export IsNot Nothing Then
                        ar = get_arcible(export, True)
                    Else
                        ar = 1
                    End If
                End If

                Dim rc As routine.api.RECT
                rc = New routine.api.RECT(PictureBox1.ClientRectangle)

                Dim DestinationHeight As Integer
                Dim DestinationLeft As Integer
                ' The spare vertical space is the box height minus the height the width needs at
                ' ratio ar. For a 640x480 box at ar 2, 640/2 is 320, so the spare space is 160 and
                ' the top offset is 80.
                DestinationHeight = rc.Bottom - rc.Top - (rc.Right - rc.Left) / ar
                DestinationLeft = DestinationHeight / 2  ' top / 2 -> center


                With DShow.p_VideoWindow
                    ' The window gets the full width and the reduced height. put_Left and put_Top
                    ' then move it to x 0 and half the spare space, which centres it vertically.
                    hr = .SetWindowPosition(rc.Left, rc.Top, rc.Width, rc.Height - DestinationHeight)
                    DsError.ThrowExceptionForHR(hr)
                    hr = .put_Left(0)
                    DsError.ThrowExceptionForHR(hr)
                    hr = .put_Top(DestinationLeft)
                    DsError.ThrowExceptionForHR(hr)
                    hr = .put_Visible(OABool.True)
                End With
            Catch ex As Exception
                ' Errors are only traced; the rest of the layout has already been applied.
                wtrace(String.Format("Exception Form1.resize() = {0}", ex.Message))
            End Try
        ElseIf useVFW And AVIview Is Nothing = False Then
            ' On the VFW path the preview image is cleared to black and the current position is
            ' reassigned before Draw repaints the frame.
            With Graphics.FromImage(PictureBox1.Image)
                .Clear(Color.Black)
                .Dispose()
            End With
            AVIview.Position = AVIview.Position
            AVIview.Draw()
        End If
    End Sub

    Private Sub pisteaudio_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pisteaudio.SelectedIndexChanged
        Dim b As Boolean = False
        If export Is Nothing = False Then
            ' Index 0 means no audio track: the stream becomes -1, the delay 0 and the Tag
            ' Nothing, and all audio controls are hidden.
            If sender.selectedindex = 0 Then
                export.astream = -1
                export.Delay = 0
                pisteaudio.Tag = Nothing
                b = False
                DebitAudio.Visible = b
                Taux_Bitrate_Audio.Visible = b
                Label56.Visible = b
                Label57.Visible = b
            Else
                ' List entries are offset by one from export.audiotrack because of the "none"
                ' entry. The delay is divided by 1000, so 250 becomes 0.25.
                export.astream = export.audiotrack(sender.selectedindex - 1).id
                export.Delay = export.audiotrack(sender.selectedindex - 1).Delay / 1000
                pisteaudio.Tag = export.audiotrack(sender.selectedindex - 1)
                b = True
                ' The track's two-letter code is matched against `langues`, and the combo entry
                ' with the same "iso639_2 (Francais)" text is selected. If no entry has that text,
                ' IndexOf returns -1 and the selection is cleared.
                For Each langue As Langages In langues
                    If langue.iso639_1 = export.audiotrack(sender.SelectedIndex - 1).LanguageTwoLetter Then
                        Language_1.SelectedIndex = Language_1.Items.IndexOf(String.Format("{0} ({1})", langue.iso639_2, langue.Francais))
                        Exit For
                    End If
                Next

                ' Label6.Tag chooses which bitrate control is shown: DebitAudio for 0, otherwise
                ' Taux_Bitrate_Audio with its two labels.
                If Label6.Tag = 0 Then 'CBR
                    DebitAudio.Visible = b
                    Taux_Bitrate_Audio.Visible = Not b
                    Label56.Visible = Not b
                    Label57.Visible = Not b
                Else 'VBR ?
                    DebitAudio.Visible = Not b
                    Taux_Bitrate_Audio.Visible = b
                    Label56.Visible = b
                    Label57.Visible = b
                End If

            End If
            CodecAudio.Visible = b
            Frequence.Visible = b
            ChanelAudio.Visible = b
            Language_1.Visible = b
            Label4.Visible = b
            Label5.Visible = b
            Label6.Visible = b
            Label7.Visible = b
            Label31.Visible = b

            If b Then
                ' Calling the codec handler directly refreshes the controls that depend on the
                ' codec for the newly chosen track.
                CodecAudio_SelectedIndexChanged(CodecAudio, Nothing)
            End If
        End If
    End Sub

    Private Sub Width_TB_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Width_TB.Scroll 'hors multiple (tb)
        ' lastValue persists across calls and gives the scroll direction. move_width is cleared
        ' while the value is adjusted and restored afterwards, so code that checks the flag is
        ' skipped during the adjustment.
        Static lastValue As Integer
        If export Is Nothing = False And move_width Then
            move_width = False

            Dim valeur As Integer
            If (lastValue < sender.value) Then 'on monte
                ' Moving up snaps to the next multiple, capped at Maximum. Moving down snaps to
                ' the previous multiple, floored at Minimum. A failed assignment on the way down
                ' is ignored, and the trackbar keeps its value.
                sender.value = (Math.Min(GetNextMod(sender.value, My.Settings.Modulo), sender.maximum))
            Else 'on descend
                valeur = Math.Max(GetPreviousMod(sender.value, My.Settings.Modulo), sender.minimum)
                Try
                    sender.value = valeur
                Catch ex As Exception

                End Try
            End If
            lastValue = sender.value
            ' The tooltip shows the derived height: the ceiling of the width divided by the target
            ' ratio, raised to the next multiple when it is not already one. With width 600, ar 2
            ' and modulo 8, 300 Mod 8 is 4, so GetNextMod(300, 8) is shown. IIf evaluates every
            ' branch.
            ToolTip1.SetToolTip(sender, IIf(Math.Ceiling(sender.value / get_arcible(export, True)) Mod My.Settings.Modulo, GetNextMod(Math.Ceiling(sender.value / get_arcible(export, True)), My.Settings.Modulo), Math.Ceiling(sender.value / get_arcible(export, True))))
            move_width = True
        End If
    End Sub

    Private Sub Width_TB_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Width_TB.ValueChanged 'hors multiple (tx)
        Width_Tx.Text = String.Format("{0}", sender.value)
        ' Uses the same height formula as the tooltip, so the text boxes match the tooltip after
        ' any value change.
        Height_Tx.Text = String.Format("{0}", IIf(Math.Ceiling(sender.value / get_arcible(export, True)) Mod My.Settings.Modulo, GetNextMod(Math.Ceiling(sender.value / get_arcible(export, True)), My.Settings.Modulo), Math.Ceiling(sender.value / get_arcible(export, True))))
    End Sub

    Private Sub Dimension_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dimension.SelectedIndexChanged
        ' Index 2 is the only choice that shows the custom width trackbar and its four companion
        ' controls.
        If sender.selectedindex = 2 Then
            Width_TB.Visible = True
        Else
            Width_TB.Visible = False
        End If
        Width_Tx.Visible = Width_TB.Visible
        Width_Lbl.Visible = Width_TB.Visible
        Height_Lbl.Visible = Width_TB.Visible
        Height_Tx.Visible = Width_TB.Visible
    End Sub

    'on verifie si la hauteur n'est pas hors limite
    Private Sub Height_Tx_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Height_Tx.Validating
        ' The height is turned into a width by multiplying by the ratio. Input that is not
        ' numeric, or whose snapped width passes the trackbar maximum, cancels validation and
        ' keeps the focus.
        If IsNumeric(sender.text) Then
            If GetNextMod(sender.text * get_arcible(export, True), My.Settings.Modulo) > Width_TB.Maximum Then
                e.Cancel = True
            Else
                With Width_TB
                    ' Otherwise the width is the ceiling of that product, raised to a multiple
                    ' when needed and capped at Maximum. With height 300, ar 2 and modulo 8, 600
                    ' Mod 8 is 0, so 600 is used as is.
                    .Value = Math.Min(IIf(Math.Ceiling(sender.text * get_arcible(export, True)) Mod My.Settings.Modulo, GetNextMod(Math.Ceiling(sender.text * get_arcible(export, True)), My.Settings.Modulo), Math.Ceiling(sender.text * get_arcible(export, True))), .Maximum)
                End With
            End If
        Else
            e.Cancel = True
        End If
    End Sub

End Class

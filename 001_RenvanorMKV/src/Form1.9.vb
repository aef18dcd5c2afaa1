' Draws a timeline in Panel1 and edits the crop rectangle from a context menu, with both reading
' the form-level export object, which may be Nothing. The paint handler scales sync-point slices
' from ListView1 and chapter markers from ListView2 to the panel width, using export's frame
' count, and spaces the ticks by export's duration. The crop text boxes mirror
' export.croprectangle: opening the menu fills them, and each numeric TextChanged writes the value
' back and redraws the preview through viewcrop. LostFocus restores or rounds the text, and the
' arrow keys step the value, which again passes through TextChanged.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "DessinePanel"

    Private Sub Panel1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Try
            Dim g As Graphics = e.Graphics
            Dim position_x As Long

            g.FillRectangle(Brushes.Red, New RectangleF(1, 1, sender.bounds.width - 2, Panel1.Height - 2))
            Using pn As New Pen(Color.FromArgb(255, 80, 105, 80))
                e.Graphics.DrawRectangle(pn, New Rectangle(0, 0, sender.bounds.width - 1, 18))
            End Using
            If Not IsNothing(export) Then
                '---slice
                Dim slice_largeur As Integer = sender.Width - 2
                Dim slice_start_x As Integer
                Dim slice_fin_x As Integer
                Dim slice_position_x As Long = export.v_FrameCount
                'si le slice est issu d'un jeu de variable il n'est pas à sa "vrai place"
                For Each s As ListViewItem In ListView1.Items
                    ' Frames are mapped to pixels in proportion to the frame count. For example,
                    ' with 1000 frames, a 400 px usable width and a slice from frame 250 to 500,
                    ' the start is ceil(250/1000*400)+1 = 101.
                    slice_start_x = CType(Math.Ceiling((CType(s.Tag, routine.SyncPoint).DebutToFrame / slice_position_x) * slice_largeur) + 1, Integer)
                    ' Despite its name, this holds the slice's width and not its end. For the same
                    ' example it is ceil(250/1000*400) = 100, and FillBand receives the start and
                    ' that width.
                    slice_fin_x = CType(Math.Ceiling(((CType(s.Tag, routine.SyncPoint).FinToFrame) - CType(s.Tag, routine.SyncPoint).DebutToFrame) / slice_position_x * slice_largeur), Integer)
                    FillBand(e.Graphics, slice_start_x, slice_fin_x)
                Next s
                '---til
                Dim til_start_x As Integer
                For Each ch As ListViewItem In ListView2.Items
                    ' A chapter's start frame is placed the same way as a slice's start, including
                    ' the +1 offset.
                    til_start_x = CType(Math.Ceiling(((CType(ch.Tag, routine.Chapitre).DebutToFrame / slice_position_x) * slice_largeur) + 1), Integer)
                    Dim t As New routine.Chapitre
                    'ajouter les events chapitres
                    Degrade(position_x, 0)
                    ' The marker is a triangle pointing up, with its tip at row 1 on the chapter's
                    ' x and its base 10 px wide at row 17.
                    Dim TypeTriangle(2) As Point
                    TypeTriangle(0).X = til_start_x
                    TypeTriangle(0).Y = 1
                    TypeTriangle(1).X = til_start_x - 5
                    TypeTriangle(1).Y = 17
                    TypeTriangle(2).X = til_start_x + 5
                    TypeTriangle(2).Y = 17
                    e.Graphics.FillPolygon(Brushes.WhiteSmoke, TypeTriangle)
                    e.Graphics.DrawPolygon(Pens.Red, TypeTriangle)
                    refresh_item_chapitre(ch)
                Next
            End If
            Dim tick_space = 0
            Using tick_pen As New Pen(Color.FromArgb(255, 80, 105, 80))
                If Not IsNothing(export) Then
                    ' The panel width divided by the pixels per minute gives the number of visible
                    ' minutes, which picks the tick interval. With 600 px and 300 s there are 120
                    ' px per minute and a ratio of 5, so ticks fall every minute (120 px). With
                    ' 3000 s the ratio is 50, which takes the 5-minute branch (60 px).
                    If CInt(sender.bounds.width / Math.Ceiling((sender.bounds.width / export.duration_s) * 60)) < 10 Then
                        tick_space = Math.Ceiling(((sender.bounds.width / export.duration_s) * 60) * 1)
                    ElseIf CInt(sender.bounds.width / Math.Ceiling((sender.bounds.width / export.duration_s) * 60)) >= 10 And CInt(sender.bounds.width / Math.Ceiling((sender.bounds.width / export.duration_s) * 60)) <= 50 Then
                        tick_space = Math.Ceiling(((sender.bounds.width / export.duration_s) * 60) * 5)
                    ElseIf CInt(sender.bounds.width / Math.Ceiling((sender.bounds.width / export.duration_s) * 60)) >= 50 And CInt(sender.bounds.width / Math.Ceiling((sender.bounds.width / export.duration_s) * 60)) <= 200 Then
                        tick_space = Math.Ceiling(((sender.bounds.width / export.duration_s) * 60) * 10)
                    Else
                        tick_space = Math.Ceiling(((sender.bounds.width / export.duration_s) * 60) * 20)
                    End If
                    '-----
                    For x As Integer = 0 To sender.bounds.width Step CInt(tick_space)
                        ' Each tick is a short vertical stroke from row 19 to 24, just below the
                        ' top band.
                        e.Graphics.DrawLine(tick_pen, x, 19, x, 24)
                    Next
                End If
                ' The right-edge tick is drawn whether or not an export exists, so the scale
                ' always ends at the panel border.
                e.Graphics.DrawLine(tick_pen, sender.bounds.width - 1, 19, sender.bounds.width - 1, 24)
            End Using
        Catch ex As Exception
            ' An exception is logged through wtrace instead of being raised out of the paint
            ' event, and whatever drawing remained in that pass is skipped.
            wtrace("Panel1->Paint() :: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a one-pixel vertical gradient (light to dark green) down the 18 px band of Panel1,
    ''' at column x from row y.
    ''' </summary>
    Private Sub Degrade(ByVal x As Long, ByVal y As Integer)
        ' This creates its own Graphics from Panel1 instead of using the paint event's, so it
        ' draws directly on the panel.
        Using g As Graphics = Panel1.CreateGraphics(), b As New Drawing2D.LinearGradientBrush(New Rectangle(0, y, 1, 18), Color.FromArgb(255, 177, 250, 178), Color.FromArgb(255, 43, 91, 45), 90.0F)
            ' The height 18 - y keeps the strip inside the 18-row band when it starts lower than
            ' row 0.
            g.FillRectangle(b, New Rectangle(CInt(x), y, 1, 18 - y))
        End Using
    End Sub

#End Region

    Private Sub ListView1_MouseUp(sender As Object, e As MouseEventArgs) Handles ListView1.MouseUp
        ' Records where the mouse was released over ListView1 in the form-level LVUsersLastHit.
        LVUsersLastHit = e.Location
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start(" http://www.product-site.example/ ")
    End Sub

    Private Sub Preset_Tb_Scroll(sender As Object, e As System.EventArgs) Handles Preset_Tb.Scroll
        ' The tooltip shows the preset_table entry at the track bar's value, but only while a
        ' debugger is attached.
        If System.Diagnostics.Debugger.IsAttached Then ToolTip1.SetToolTip(sender, (String.Format("{0}", preset_table(sender.value))))
    End Sub

    Private Sub cropmenu_Closed(sender As System.Object, e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles cropmenu.Closed
        ' Closing the crop menu re-runs the width handler with no event arguments so that
        ' dependent controls follow the edited crop.
        Width_TB_ValueChanged(Width_TB, Nothing)
    End Sub

    Private Sub cropmenu_Opened(sender As Object, e As EventArgs) Handles cropmenu.Opened
        'récupère les infos de la fenetre cropped
        CropMenu_Width.Text = export.croprectangle.Width
        CropMenu_Height.Text = export.croprectangle.Height
        CropMenu_Top.Text = export.croprectangle.Top
        CropMenu_Left.Text = export.croprectangle.Left
    End Sub

    Private Sub CropMenu_Width_LostFocus(sender As System.Object, e As System.EventArgs) Handles CropMenu_Width.LostFocus
        ' Non-numeric text is replaced by the current crop value. Numeric text is then rounded by
        ' CInt, which rounds half to even, so "12.6" becomes 13 and "12.5" becomes 12.
        If IsNumeric(sender.text) = False Then If Not export Is Nothing Then sender.text = export.croprectangle.Width
        If IsNumeric(sender.text) Then sender.text = CInt(sender.text)
    End Sub

    Private Sub CropMenu_Width_TextChanged(sender As System.Object, e As System.EventArgs) Handles CropMenu_Width.TextChanged
        If IsNumeric(sender.text) AndAlso export IsNot Nothing Then
            ' The IsNumeric guard lets the text convert implicitly to the integer field. Each
            ' keystroke that leaves a number updates the crop and redraws it.
            export.croprectangle.Width = sender.text
            viewcrop(export.croprectangle, PictureBox1, True, True)
        End If
    End Sub

    Private Sub CropMenu_Height_LostFocus(sender As System.Object, e As System.EventArgs) Handles CropMenu_Height.LostFocus
        If IsNumeric(sender.text) = False Then If Not export Is Nothing Then sender.text = export.croprectangle.Height
        If IsNumeric(sender.text) Then sender.text = CInt(sender.text)
    End Sub

    Private Sub CropMenu_Height_TextChanged(sender As System.Object, e As System.EventArgs) Handles CropMenu_Height.TextChanged
        If IsNumeric(sender.text) AndAlso export IsNot Nothing Then
            export.croprectangle.Height = sender.text
            viewcrop(export.croprectangle, PictureBox1, True, True)
        End If
    End Sub

    Private Sub CropMenu_Left_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CropMenu_Width.KeyDown, CropMenu_Left.KeyDown
        'Code = Up Value = 38 Data = 38
        wtrace(String.Format("Code = {0} Value = {1} Data = {2}", e.KeyCode, e.KeyValue, e.KeyData))
        Dim v As Integer
        ' On a failed parse, TryParse leaves v at 0, and Abs discards a minus sign, so stepping
        ' always starts from a non-negative value.
        Int32.TryParse(sender.text, v)
        v = Math.Abs(v)
        If e.KeyCode = Keys.Up Then
            ' Only Shift alone or Control alone picks the larger step, and any other combination
            ' steps by 1. For example, Shift+Up on 50 gives 40 before the value passes through
            ' GetPreviousMod.
            Select Case e.Modifiers
                Case Keys.Shift
                    v = v - 10
                Case Keys.Control
                    v = v - 100
                Case Else
                    v = v - 1
            End Select
            v = routine.GetPreviousMod(v, My.Settings.Modulo)
            ' The result is clamped at 0 after routine.GetPreviousMod is applied with the Modulo
            ' setting.
            If 0 > v Then v = 0
            sender.text = v
        End If
        If e.KeyCode = Keys.Down Then
            ' Stepping with Down needs export, since the result is clamped to the video width from
            ' export.v_Width.
            If export IsNot Nothing Then
                Select Case e.Modifiers
                    Case Keys.Shift
                        v = v + 10
                    Case Keys.Control
                        v = v + 100
                    Case Else
                        v = v + 1
                End Select
                v = routine.GetNextMod(v, My.Settings.Modulo)

                If export.v_Width < v Then v = export.v_Width
                sender.text = v
            End If
        End If
    End Sub

    Private Sub CropMenu_Left_LostFocus(sender As System.Object, e As System.EventArgs) Handles CropMenu_Left.LostFocus
        If IsNumeric(sender.text) = False Then If Not export Is Nothing Then sender.text = export.croprectangle.Left
        If IsNumeric(sender.text) Then sender.text = CInt(sender.text)
    End Sub

    Private Sub CropMenu_Left_TextChanged(sender As System.Object, e As System.EventArgs) Handles CropMenu_Left.TextChanged
        If IsNumeric(sender.text) AndAlso export IsNot Nothing Then
            ' The left box moves the rectangle's X, while the width and height boxes change its
            ' size.
            export.croprectangle.X = sender.text
            viewcrop(export.croprectangle, PictureBox1, True, True)
        End If
    End Sub

End Class

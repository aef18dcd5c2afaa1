' Drives the crop preview and the in/out frame marking for a video being prepared for export. The
' shared `export` object supplies the source file, frame rate, frame count and crop rectangle.
' Whether `p_GraphBuilder` is set decides where the playback position comes from: the DirectShow
' media position, or otherwise `TrackBar1`. Preview drawing goes through `viewcrop`, which caches
' the last grabbed frame. The mark handlers keep `FrameIn` no greater than `FrameOut`, swapping
' the two when needed, then copy the range into the `SyncPoint` tag of every selected `ListView1`
' row and repaint `Panel1`.
Imports System.Text.RegularExpressions
Imports DirectShowLib

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private stateValue As Integer

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'crop click
        If export Is Nothing Then Exit Sub
        ' With a DirectShow graph the position is read in seconds and turned into a frame index as
        ' floor(seconds * frame rate); for example, 10.02 s at 25 fps gives frame 250.
        If Not (p_GraphBuilder Is Nothing) Then
            Dim hr As New Integer
            Dim o_pos As Double
            hr = p_MediaPosition.get_CurrentPosition(o_pos)
            DsError.ThrowExceptionForHR(hr)
            export.croprectangle = detectcrop(export.sourcefile, Math.Floor(o_pos / (1 / export.v_FrameRate)), export)
            o_pos = 0
            viewcrop(export.croprectangle, PictureBox1, True, export.crop)
        Else
            ' Without a graph the trackbar value is treated as seconds and converted to a frame
            ' index the same way.
            export.croprectangle = detectcrop(export.sourcefile, Math.Floor(TrackBar1.Value / (1 / export.v_FrameRate)), export)
            viewcrop(export.croprectangle, PictureBox1, True, export.crop)
        End If
        ' Re-running the width handler lets the controls that depend on width pick up the newly
        ' detected crop rectangle.
        Width_TB_ValueChanged(Width_TB, Nothing)
    End Sub

    ''' <summary>
    ''' Does nothing unless `forceview` is True. It draws the current frame into the picture box,
    ''' scaled to the source aspect ratio and centred vertically; when `cropview` is True it tints
    ''' everything outside `rect`.
    ''' </summary>
    Sub viewcrop(ByVal rect As Rectangle, ByVal pbox As Object, Optional ByVal forceview As Boolean = False, Optional ByVal cropview As Boolean = False)
        If forceview = False Then Exit Sub
        ' These statics survive between calls, so a frame is grabbed from the file again only when
        ' the position, the source file or the missing cache makes it necessary.
        Static lastFrame As Bitmap
        Static lastTrackValue As Double
        Static lastSource As String
        Dim croppedWidth As Integer
        Dim namedepart As Integer = 0
        Dim croppedHeight As Integer
        Dim targetheight As Integer
        Dim targetimage As Bitmap
        targetimage = New Bitmap(CInt(pbox.width), CInt(pbox.height))
        Dim graphic As Graphics
        Dim o_img As Graphics
        Dim sourceimage As Bitmap
        Dim o_pos As Double
        If TrackBar1.Value <> lastTrackValue Or lastFrame Is Nothing Or lastSource <> export.sourcefile Then
            If p_GraphBuilder Is Nothing Then
                o_pos = TrackBar1.Value
            Else
                p_MediaPosition.get_CurrentPosition(o_pos)
            End If
            lastFrame = grab(export.sourcefile, export.v_Width, export.v_Height, o_pos)
            lastTrackValue = TrackBar1.Value
            lastSource = export.sourcefile
        End If

        ' If the grab failed there is nothing to draw, so the new bitmap is released and the
        ' current picture is left as it is.
        If lastFrame Is Nothing Then
            targetimage.Dispose()
            Exit Sub
        End If
        ' The tint is painted on a copy, so the cached frame stays unmarked for later calls.
        sourceimage = New Bitmap(lastFrame)
        graphic = Graphics.FromImage(targetimage)
        o_img = Graphics.FromImage(sourceimage)
        ' Target Rectangle in the Source Bitmap coordinates. 
        If cropview = True Then

            ' A half-transparent blue brush is used to fill four bands: top full-width, left,
            ' bottom full-width and right. Together they cover everything outside `rect` without
            ' overlapping.
            Dim dimmedBrush As New SolidBrush(Color.FromArgb(128, 0, 0, 255))
            o_img.FillRectangle(dimmedBrush, 0, 0, sourceimage.Width, rect.Top)
            o_img.FillRectangle(dimmedBrush, 0, rect.Top, rect.Left, rect.Bottom - rect.Top)
            o_img.FillRectangle(dimmedBrush, 0, rect.Bottom, sourceimage.Width, sourceimage.Height - rect.Bottom)
            o_img.FillRectangle(dimmedBrush, rect.Right, rect.Top, sourceimage.Width - rect.Right, rect.Bottom - rect.Top)
            dimmedBrush.Dispose()
        End If
        Dim hr As Integer = 0
        If Not (p_GraphBuilder Is Nothing) Then
            ' The DirectShow video window is hidden so that the drawn picture box is what the user
            ' sees.
            hr = p_VideoWindow.put_Visible(OABool.False)
            DsError.ThrowExceptionForHR(hr)
        End If
        Dim targetx, targety As Integer
        If Not (p_GraphBuilder Is Nothing) Then
            p_VideoWindow.GetWindowPosition(targetx, targety, croppedWidth, croppedHeight)
        Else
            targetx = pbox.left
            targety = pbox.top
            croppedWidth = pbox.width
            croppedHeight = pbox.height
        End If

        ' The drawn height is derived from the width and the ratio returned by `get_arcible`. The
        ' offset centres the result: a width of 640 with ratio 16/9 gives a height of 360, and in
        ' a 480-high box the offset is ceil((480 - 360) / 2) = 60.
        croppedHeight = Math.Ceiling(croppedWidth / get_arcible(export))
        targetheight = Math.Ceiling(targetimage.Width / (sourceimage.Width / sourceimage.Height))
        namedepart = Math.Ceiling((pbox.height - croppedHeight) / 2)
        graphic.DrawImage(sourceimage, 0, namedepart, croppedWidth, croppedHeight)
        ' The new image is assigned before the old one is disposed, so the control never points at
        ' a disposed bitmap.
        Dim oldImage As Image = pbox.Image
        pbox.Image = targetimage
        If oldImage IsNot Nothing Then oldImage.Dispose()
        sourceimage.Dispose()
        o_img.Dispose()
        o_img = Nothing
        graphic.Dispose()
        graphic = Nothing


    End Sub


    ''' <summary>
    ''' Sets the in point to the current frame. If `FrameOut` is smaller, the old out value becomes
    ''' the in point and the current frame becomes the out point. A blank `FrameOut` parses as 0, so
    ''' any positive current frame triggers that swap.
    ''' </summary>
    Private Sub MarkIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkIn.Click
        Dim myframe As Long
        Long.TryParse(get_framepos(), myframe)
        Dim yy As Long = 0
        Long.TryParse(FrameOut.Text, yy)
        If yy < myframe Then
            FrameIn.Text = String.Format("{0}", yy)
            FrameOut.Text = String.Format("{0}", myframe)
        Else
            FrameIn.Text = String.Format("{0}", myframe)
        End If
        If ListView1.SelectedItems.Count > 0 Then
            For Each item As ListViewItem In ListView1.SelectedItems
                Dim tmp_sp As routine.SyncPoint = item.Tag
                If yy < myframe Then
                    tmp_sp.DebutFromFrame = yy
                    ' Time-based ends are taken one frame before the current position; at 25 fps,
                    ' a position of 10.00 s stores 9.96 s.
                    tmp_sp.fin = (get_currentpos() - (1 / export.v_FrameRate))
                Else
                    tmp_sp.debut = (get_currentpos() - (1 / export.v_FrameRate))
                End If
                ' The edited `SyncPoint` is stored back into the tag before `refresh_item` redraws
                ' the row.
                item.Tag = tmp_sp
                refresh_item(item)
                wtrace("MarkIn -> " & ListView1.Items(item.Index).Tag.DebutToTime & " - " & ListView1.Items(item.Index).Tag.FinToTime & String.Format("({0} - {1})", ListView1.Items(item.Index).Tag.DebutToFrame, ListView1.Items(item.Index).Tag.FinToFrame))
            Next
        End If
        Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' Mirror of `MarkIn_Click`: the current frame becomes the out point, unless it lies before
    ''' `FrameIn`, in which case it becomes the in point and the old in value becomes the out point.
    ''' </summary>
    Private Sub MarkOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkOut.Click
        Dim myframe As Long
        Long.TryParse(FrameIn.Text, myframe)
        Dim yy As Long = 0
        Long.TryParse(get_framepos(), yy)
        If yy < myframe Then
            FrameIn.Text = String.Format("{0}", yy)
            FrameOut.Text = String.Format("{0}", myframe)
        Else
            FrameOut.Text = String.Format("{0}", yy)
        End If
        If ListView1.SelectedItems.Count > 0 Then
            For Each item As ListViewItem In ListView1.SelectedItems
                Dim tmp_sp As routine.SyncPoint = item.Tag
                If yy < myframe Then
                    tmp_sp.debut = (get_currentpos() - (1 / export.v_FrameRate))
                    tmp_sp.FinFromFrame = myframe
                Else
                    tmp_sp.fin = (get_currentpos() - (1 / export.v_FrameRate))
                End If
                item.Tag = tmp_sp
                refresh_item(item)
                wtrace("MarkOut -> " & ListView1.Items(item.Index).Tag.DebutToTime & " - " & ListView1.Items(item.Index).Tag.FinToTime & String.Format("({0} - {1})", ListView1.Items(item.Index).Tag.DebutToFrame, ListView1.Items(item.Index).Tag.FinToFrame))
            Next
        End If
        Panel1.Refresh()
    End Sub


    ''' <summary>
    ''' Seeks to the frame number typed in the box. The trackbar unit depends on the playback path:
    ''' ten-thousandths of a second with DirectShow, frames with the VFW viewer, and seconds
    ''' otherwise.
    ''' </summary>
    Private Sub FrameIn_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrameIn.DoubleClick
        If (IsNumeric(sender.text) = False) Or (export Is Nothing) Then Exit Sub
        Try
            If Not (p_GraphBuilder Is Nothing) Then
                ' For example, frame 250 at 25 fps seeks to 10 s and sets the trackbar to 100000.
                Dim hr As Integer = p_MediaPosition.put_CurrentPosition(Val(sender.text) * 1 / export.v_FrameRate)
                ' The inner handler logs a trackbar value that the control rejects, without
                ' undoing the seek that already happened.
                Try
                    TrackBar1.Value = CLng(Val(sender.text) * 1 / export.v_FrameRate * 10000)
                    wtrace(String.Format("Trackbar1.value = {0} - Trackbar1.value = {1} - {2}", TrackBar1.Value, TrackBar1.Maximum, (Val(sender.text) * 1 / export.v_FrameRate * 10000)))
                Catch ex As Exception
                    wtrace(String.Format("FrameIn_DoubleClick->Directshow {0}", ex.Message))
                End Try
            Else

                wtrace(String.Format("Trackbar1.value = {0} - Trackbar1.value = {1} - {2}", TrackBar1.Value, TrackBar1.Maximum, (Val(sender.text) * 1 / export.v_FrameRate)))
                If useVFW Then
                    AVIview.Position = Val(sender.text)
                    AVIview.Draw()
                    TrackBar1.Value = AVIview.Position
                Else
                    TrackBar1.Value = (Val(sender.text) * 1 / export.v_FrameRate)
                    If export IsNot Nothing Then viewcrop(export.croprectangle, PictureBox1, True)
                End If
            End If
        Catch ex As Exception
            wtrace(String.Format("FrameIn_DoubleClick {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' On leaving the box, the in value is clamped to the frame count and non-numeric text is reset
    ''' to 0. If `FrameOut` is smaller, the two boxes are swapped, and the selected rows receive the
    ''' ordered range.
    ''' </summary>
    Private Sub FrameIn_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrameIn.LostFocus
        Dim zz As Long
        Dim yy As Long
        If IsNumeric(sender.text) Then
            Long.TryParse(sender.text, zz)
            If Not (export Is Nothing) Then
                If zz > export.v_FrameCount Then
                    zz = export.v_FrameCount
                End If
            End If
        Else
            sender.text = String.Format("{0}", 0)
        End If
        If IsNumeric(FrameOut.Text) Then
            Long.TryParse(FrameOut.Text, yy)
        End If
        ' For example, with in 300 and out 120, the boxes become 120 and 300, and each selected
        ' point starts at frame 120 and ends at frame 300.
        If yy < zz Then
            sender.text = String.Format("{0}", yy)
            FrameOut.Text = String.Format("{0}", zz)
        Else
            sender.text = String.Format("{0}", zz)
        End If
        If ListView1.SelectedItems.Count > 0 Then
            For Each item As ListViewItem In ListView1.SelectedItems
                Dim tmp_sp As routine.SyncPoint = item.Tag
                If yy < zz Then
                    tmp_sp.DebutFromFrame = yy
                    tmp_sp.FinFromFrame = zz

                Else
                    tmp_sp.DebutFromFrame = zz
                End If
                item.Tag = tmp_sp
                refresh_item(item)
            Next
        End If
        Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' Any text that does not match digits, optionally followed by dots and more digits, is
    ''' replaced by the current frame. That also applies to an empty box. The replacement fires this
    ''' handler once more, and the numeric value then passes the check.
    ''' </summary>
    Private Sub FrameIn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrameIn.TextChanged
        Dim myRegex As Regex = New Regex("^(([0-1]?[0-9])|([2][0-3])):([0-5]?[0-9])(:([0-5]?[0-9]))?$|([\d+\.])")
        Dim numberRegex As Regex = New Regex("^(([0-9]+)(\.*)([0-9]*))$")
        Dim zz As Double
        If Not numberRegex.IsMatch(sender.text) Then
            sender.text = String.Format("{0}", get_framepos())
            wtrace("Caractères erronés " & sender.text)
        End If
        If ListView1.SelectedItems.Count > 0 Then
            For Each item As ListViewItem In ListView1.SelectedItems
                Dim tmp_sp As routine.SyncPoint = item.Tag
                ' Every keystroke that leaves valid text immediately updates the start frame of
                ' each selected row.
                Double.TryParse(sender.text, zz)
                tmp_sp.DebutFromFrame = zz
                item.Tag = tmp_sp
                refresh_item(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same seek as `FrameIn_DoubleClick`, except that in DirectShow mode the trackbar value is
    ''' capped at its maximum, so a frame past the end still moves the slider to its last position.
    ''' </summary>
    Private Sub FrameOut_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrameOut.DoubleClick
        If (IsNumeric(sender.text) = False) Or (export Is Nothing) Then Exit Sub
        Try
            If Not (p_GraphBuilder Is Nothing) Then
                Dim hr As Integer = p_MediaPosition.put_CurrentPosition(Val(sender.text) * 1 / export.v_FrameRate)
                Try
                    Dim minitrack As Long
                    minitrack = CLng(Val(sender.text) * 1 / export.v_FrameRate * 10000)
                    TrackBar1.Value = Math.Min(minitrack, TrackBar1.Maximum)
                Catch ex As Exception
                    wtrace(String.Format("FrameOut_DoubleClick->Directshow {0}", ex.Message))
                End Try
            Else
                If useVFW Then
                    AVIview.Position = Val(sender.text)
                    AVIview.Draw()
                    TrackBar1.Value = AVIview.Position


                Else
                    TrackBar1.Value = (Val(sender.text) * 1 / export.v_FrameRate)
                    If export IsNot Nothing Then viewcrop(export.croprectangle, PictureBox1, True)
                End If
            End If
        Catch ex As Exception
            wtrace(String.Format("FrameOut_DoubleClick {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of `FrameIn_LostFocus` for the out box: the out value is clamped to the frame count
    ''' and swapped with `FrameIn` when it is smaller, and only the end frame of each selected row
    ''' changes when no swap occurs.
    ''' </summary>
    Private Sub FrameOut_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrameOut.LostFocus
        Dim zz As Long
        Dim yy As Long
        If IsNumeric(sender.text) Then
            Long.TryParse(sender.text, yy)

            If Not (export Is Nothing) Then
                If yy > export.v_FrameCount Then
                    yy = export.v_FrameCount
                End If
            End If
        Else
            sender.text = String.Format("{0}", 0)
        End If
        If IsNumeric(FrameIn.Text) Then
            Long.TryParse(FrameIn.Text, zz)
        End If
        If yy < zz Then
            sender.text = String.Format("{0}", zz)
            FrameIn.Text = String.Format("{0}", yy)
        Else

            sender.text = String.Format("{0}", yy)
        End If
        If ListView1.SelectedItems.Count > 0 Then
            For Each item As ListViewItem In ListView1.SelectedItems
                Dim tmp_sp As routine.SyncPoint = item.Tag

                If yy < zz Then
                    tmp_sp.DebutFromFrame = yy
                    tmp_sp.FinFromFrame = zz
                Else
                    tmp_sp.FinFromFrame = yy

                End If
                item.Tag = tmp_sp
                refresh_item(item)
            Next
        End If
        Panel1.Refresh()
    End Sub

End Class

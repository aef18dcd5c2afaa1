' Event handlers that let the user edit a list of sync points and inspect chapter markers against
' a video that is previewed in one of three ways: the AVIview control when useVFW is set, a
' DirectShow graph through p_MediaPosition, or just TrackBar1. Each ListView1 item keeps a
' SyncPoint in its Tag. The FrameIn, FrameOut and FrameDelay boxes show the selected item, and
' edits to them are written back to every selected item, followed by refresh_item. Most handlers
' do nothing until export is set, because frame rate, delay and frame count come from it.
Imports System.Globalization
Imports DirectShowLib
Imports System.Text.RegularExpressions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub FrameOut_TextChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles FrameOut.TextChanged
        ' Accepts digits, then any number of dots, then optional digits.
        Dim rx As Regex = New Regex("^(([0-9]+)(\.*)([0-9]*))$")
        If Not rx.IsMatch(sender.text) Then

            ' Invalid text is replaced by the current frame. That assignment raises this handler
            ' again, but a floored frame number always matches, so the re-entry stops after one
            ' pass.
            sender.text = String.Format("{0}", get_framepos())
            wtrace("Caractères erronés " & sender.text)
        End If

        Dim myframeout As Double
        ' Every selected item, not just the first, gets the same end frame. The Tag is assigned
        ' again after the change.
        For Each item As ListViewItem In ListView1.SelectedItems
            Dim myitem As SyncPoint = item.Tag
            myframeout = Val(sender.text)
            myitem.FinFromFrame = myframeout
            item.Tag = myitem
            refresh_item(item)
        Next
    End Sub
    ''' <summary>
    ''' Returns the current frame number. In VFW mode TrackBar1 already counts frames. Otherwise the
    ''' position is in seconds and is multiplied by the frame rate, since dividing by 1/fps is the
    ''' same thing.
    ''' </summary>
    Function get_framepos() As Double
        get_framepos = 0

        Dim IFrameCount As Double = Nothing


        If useVFW And (Not AVIview Is Nothing) Then

            get_framepos = TrackBar1.Value

        ElseIf p_GraphBuilder IsNot Nothing Then
            Dim hr As Integer
            hr = p_MediaPosition.get_CurrentPosition(IFrameCount)
            DsError.ThrowExceptionForHR(hr)

            ' Example: 2.5 s at 25 fps gives 2.5 / 0.04 = 62.5, which floors to frame 62.
            get_framepos = Math.Floor((IFrameCount / (1 / export.v_FrameRate)))

            IFrameCount = Nothing
        Else

            get_framepos = Math.Floor((TrackBar1.Value / (1 / export.v_FrameRate)))

        End If

    End Function
    ''' <summary>
    ''' Returns the position in seconds. In VFW mode AVIview.Position is a frame index, so 50 at 25
    ''' fps gives 2.0. It stays 0 if export is Nothing.
    ''' </summary>
    Function get_currentpos() As Double

        Dim hr As Integer
        Dim value As Double
        If useVFW And (Not AVIview Is Nothing) Then
            If Not export Is Nothing Then
                value = (AVIview.Position * 1) / export.v_FrameRate
            End If
        ElseIf p_GraphBuilder IsNot Nothing Then

            hr = p_MediaPosition.get_CurrentPosition(value)

            DsError.ThrowExceptionForHR(hr)
        Else
            value = TrackBar1.Value
        End If

        Return value

    End Function
    ''' <summary>
    ''' The unit depends on the mode: frames from AVIview, seconds from DirectShow, or
    ''' TrackBar1.Maximum. Callers must convert the VFW value themselves.
    ''' </summary>
    Function get_duration() As Double

        Dim hr As Integer
        Dim value As Double

        If useVFW And (Not AVIview Is Nothing) Then
            value = AVIview.FrameCount
        ElseIf p_GraphBuilder IsNot Nothing Then

            hr = p_MediaPosition.get_Duration(value)

            DsError.ThrowExceptionForHR(hr)
        Else
            value = TrackBar1.Maximum
        End If

        Return value

    End Function
    Private Sub Button5_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
     ) Handles Button5.Click

        'btn rem les marques
        For Each item As ListViewItem In ListView1.SelectedItems.Cast(Of ListViewItem).ToArray
            ' The loop walks an array copy of the selection, because removing items changes the
            ' live SelectedItems collection.
            item.Remove()
        Next

        ' When the list becomes empty and media is loaded, one default point is created that spans
        ' the whole video.
        If ListView1.Items.Count = 0 And (Not export Is Nothing) Then
            ListView1.Items.Clear()
            Dim titem As ListViewItem
            titem = ListView1.Items.Add(FrameIn.Text)
            titem.Selected = True
            Dim point As SyncPoint
            If p_GraphBuilder Is Nothing Then
                ' The end is one frame before the duration. Example: 10 s at 25 fps gives 9.96 s.
                point = New SyncPoint(0, export.duration_s - (1 / export.v_FrameRate), export.Delay, export.v_FrameRate, export.v_FrameCount)
            Else
                point = New SyncPoint(0, export.duration_s - (1 / export.v_FrameRate), export.Delay, export.v_FrameRate, export.v_FrameCount)
            End If

            titem.Tag = point
            refresh_item(titem)

            ' Because titem is selected, these assignments feed back through the TextChanged
            ' handlers into the new point.
            FrameIn.Text = String.Format("{0}", point.DebutToFrame)
            FrameOut.Text = String.Format("{0}", point.FinToFrame)
            FrameDelay.Text = String.Format("{0}", point.delay)

            ' The export frame count is set to the default point's end frame.
            export.v_FrameCount = point.FinToFrame
        End If
        Panel1.Refresh()
    End Sub

    ''' <summary>
    ''' Adds a point at the current position that runs to the end of the video.
    ''' </summary>
    Private Sub Button4_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles Button4.Click

        If export Is Nothing Then Exit Sub

        Dim myitem As ListViewItem
        myitem = ListView1.Items.Add(get_framepos)
        Dim myduration As Double = get_duration
        ' get_duration returns frames in VFW mode, so it is divided by the frame rate to get
        ' seconds like the other modes.
        If useVFW And (Not AVIview Is Nothing) Then myduration = myduration / export.v_FrameRate
        If ModifierKeys = Keys.Shift Then
            ' The start is one frame before the current position. Example: 4.0 s at 25 fps gives
            ' 3.96. Holding Shift alone copies export.Delay, and any other modifier state gives a
            ' zero delay.
            myitem.Tag = New SyncPoint(get_currentpos - (1 / export.v_FrameRate), myduration - (1 / export.v_FrameRate), export.Delay, export.v_FrameRate, export.v_FrameCount)
        Else
            myitem.Tag = New SyncPoint(get_currentpos - (1 / export.v_FrameRate), myduration - (1 / export.v_FrameRate), 0, export.v_FrameRate, export.v_FrameCount)
        End If

        ' The new item becomes the only selection, so the box assignments below are written back
        ' to it alone.
        ListView1.SelectedItems.Clear()
        myitem.Selected = True
        Panel1.Refresh()

        refresh_item(myitem)

        FrameIn.Text = CType(myitem.Tag, SyncPoint).DebutToFrame
        FrameOut.Text = CType(myitem.Tag, SyncPoint).FinToFrame
        FrameDelay.Text = CType(myitem.Tag, SyncPoint).delay

    End Sub
    ''' <summary>
    ''' Sorts ListView1 by the clicked column and flips the direction on each click. Every column
    ''' must be a ColHeader, or the CType fails.
    ''' </summary>
    Private Sub ListView1_ColumnClick( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.ColumnClickEventArgs _
    ) Handles ListView1.ColumnClick
        LVColumnLVUsersLastHit = e.Column
        Dim clickedCol As ColHeader = CType( _
            Me.ListView1.Columns(e.Column), ColHeader)

        ' Set the ascending property to sort in the opposite order.
        clickedCol.ascending = Not clickedCol.ascending

        ' Get the number of items in the list.
        Dim numItems As Integer = Me.ListView1.Items.Count

        ' BeginUpdate/EndUpdate stop the list redrawing while it is cleared and refilled.
        Me.ListView1.BeginUpdate()

        ' Create an ArrayList to use for sorting and populate it with 
        ' SortWrapper objects.
        Dim lviSorter As ArrayList = New ArrayList()
        Dim i As Integer
        For i = 0 To numItems - 1
            ' Each item is wrapped together with the column index, so SortComparer can compare
            ' that column's text.
            lviSorter.Add(New SortWrapper(Me.ListView1.Items(i), e.Column))
        Next

        ' Sort the SortWrapper objects using the Sort() method.
        lviSorter.Sort(0, lviSorter.Count, New _
            SortWrapper.SortComparer(clickedCol.ascending))

        'Load the list with the sorted items.
        Me.ListView1.Items.Clear()
        Dim j As Integer
        For j = 0 To numItems - 1
            Me.ListView1.Items.Add( _
                CType(lviSorter.Item(j), SortWrapper).sortItem)
        Next
        Me.ListView1.EndUpdate()
    End Sub

    Private Sub ListView1_DoubleClick( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles ListView1.DoubleClick

        Dim hittestinfo As System.Windows.Forms.ListViewHitTestInfo

        ' Hit-tests at the stored point LVUsersLastHit, not at this event's own coordinates. Both
        ' an item and a sub-item are needed.
        hittestinfo = ListView1.HitTest(LVUsersLastHit)
        If hittestinfo.Item Is Nothing Then Exit Sub
        If hittestinfo.SubItem Is Nothing Then Exit Sub

        wtrace("doubleClicked the " & hittestinfo.Item.ToString _
             & " Item  on the " & hittestinfo.SubItem.ToString & " sub Item")

        wtrace(String.Format("LVColumnLVUsersLastHit = {0}", LVColumnLVUsersLastHit))

        Dim hr As Integer
        Try
            If p_MediaPosition IsNot Nothing Then

                ' Seeks the DirectShow graph to the point's start through a late-bound call. Any
                ' exception is caught and discarded.
                hr = p_MediaPosition.put_CurrentPosition(hittestinfo.Item.Tag.debut())

            End If
        Catch ex As Exception

        End Try


    End Sub
    Private Sub ListView1_DrawColumnHeader( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs _
    ) Handles ListView1.DrawColumnHeader
        Dim sf As New StringFormat()

        Try
            e.DrawBackground()
            e.DrawText()
        Finally
            sf.Dispose()
        End Try
    End Sub 'ListView1_DrawColumnHeader


    Private Sub ListView1_DrawItem( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DrawListViewItemEventArgs _
        ) Handles ListView1.DrawItem

        wtrace(String.Format("{0}", e.ItemIndex))

        ' Odd-indexed rows get a beige background, which stripes the list, and the text is then
        ' drawn over it.
        If e.ItemIndex Mod 2 <> 0 Then
            e.Graphics.FillRectangle(Brushes.Beige, e.Bounds)
        End If

        e.DrawText()

    End Sub 'ListView1_DrawItem

    Private Sub ListView1_DrawSubItem( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs _
    ) Handles ListView1.DrawSubItem


        If e.ItemIndex Mod 2 <> 0 Then
            e.Graphics.FillRectangle(Brushes.Beige, e.Bounds)
        End If
        e.DrawText()
    End Sub
    Private Sub FrameDelay_DoubleClick( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles FrameDelay.DoubleClick

        If export Is Nothing Then Exit Sub
        ' Resets the box to the global delay. The TextChanged handler then applies it to the
        ' selected items.
        sender.text = export.Delay
    End Sub

    Private Sub FrameDelay_LostFocus( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles FrameDelay.LostFocus


        Dim mydelay As Double

        ' On leaving the box, numeric text is normalised through a Double round trip, and anything
        ' else becomes 0.
        If IsNumeric(sender.text) Then
            Double.TryParse(sender.text, mydelay)
            sender.text = mydelay
        Else
            sender.text = 0
        End If

        For Each item As ListViewItem In ListView1.SelectedItems
            Dim myitem As SyncPoint = item.Tag

            Double.TryParse(sender.text, mydelay)
            myitem.delay = mydelay
            item.Tag = myitem


            refresh_item(item)
        Next

    End Sub
    Private Sub FrameDelay_TextChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
    ) Handles FrameDelay.TextChanged
        Dim decimal_separator As Char
        decimal_separator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' The pattern uses the current culture's decimal separator, escaped. With a comma
        ' separator, "-1,5" is accepted while "-1.5" fails and becomes 0. Leading minus signs are
        ' allowed.
        Dim rx As Regex = New Regex("^((\-*)([0-9]+)(\" & decimal_separator & "*)([0-9]*))$")

        If Not rx.IsMatch(sender.text) Then

            ' Setting "0" re-enters this handler once, and it matches.
            sender.text = String.Format("{0}", 0)
        End If

        Dim mydelay As Double
        For Each item As ListViewItem In ListView1.SelectedItems
            Dim myitem As SyncPoint = item.Tag

            Double.TryParse(sender.text, mydelay)
            myitem.delay = mydelay
            item.Tag = myitem

            refresh_item(item)
        Next
    End Sub
    Private Sub ListView1_MouseClick( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs _
    ) Handles ListView1.MouseClick

        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' Shows the first selected item in the boxes. Their change handlers push the FrameOut and
        ' FrameDelay values to every selected item.
        FrameIn.Text = CType(sender.selecteditems(0).tag, SyncPoint).DebutToFrame
        FrameOut.Text = CType(sender.selecteditems(0).tag, SyncPoint).FinToFrame
        FrameDelay.Text = CType(sender.selecteditems(0).tag, SyncPoint).delay

    End Sub

    Private Sub Panel1_MouseMove( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs _
    ) Handles Panel1.MouseMove

        ' Static, so it keeps the last mouse X that showed a tooltip across calls. The value -100
        ' lets the first marker trigger.
        Static last As Integer = -100
        If Not export Is Nothing Then
            Dim mywidth As Integer = CType(sender, Panel).Width - 2
            Dim pos As Integer = 2

            Dim myframecount As Long = export.v_FrameCount
            For Each item As ListViewItem In ListView2.Items
                Dim myitem As Chapitre = item.Tag
                ' Maps a chapter's start frame to a pixel column. Example: frame 500 of 1000 on a
                ' panel 402 wide gives mywidth 400 and pos 201.
                pos = CInt(Math.Ceiling((myitem.DebutToFrame / myframecount) * mywidth) + 1)

                ' A tooltip is shown when the mouse is within 5 px of a marker that is more than 5
                ' px from the last shown position. This stops it being set again while hovering,
                ' and only the first matching chapter is used.
                If Math.Abs(e.X - pos) < 5 And Math.Abs(last - pos) > 5 Then
                    ToolTip2.SetToolTip(CType(sender, Panel), String.Format("{0}{1}", CType(item.Tag, Chapitre).libelle & vbCrLf, CType(item.Tag, Chapitre).DebutToTime))
                    last = e.X
                    Exit For
                End If
            Next
        End If

    End Sub

End Class

' Draws the chapter timeline strip on Panel5 and handles the chapter menu and generation actions.
' The kept segments are the SyncPoint items in ListView1, laid end to end. A chapter from
' ListView2 is placed by finding the first segment that contains its start and adding the lengths
' of all segments before it. Panel5_Paint and the get_chapter_pos functions share this mapping, in
' frames or in seconds. Painting and generation do nothing while export is Nothing, and the panels
' are repainted after the chapter list changes.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Panel 5"


    ''' <summary>
    ''' Reads sender.bounds through late binding. Any exception during drawing is caught and only
    ''' traced, which can leave the strip partly painted.
    ''' </summary>
    Private Sub Panel5_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel5.Paint
        Try
            ' The red fill shows only while export is Nothing; otherwise FillBand paints over the
            ' same 17 rows.
            e.Graphics.FillRectangle(Brushes.Red, New System.Drawing.RectangleF(1, 1, sender.bounds.width - 2, 17))
            Using pn As New Pen(Color.FromArgb(255, 80, 105, 80))
                e.Graphics.DrawRectangle(pn, New Rectangle(0, 0, sender.bounds.width - 1, 18))
            End Using

            If export Is Nothing = False Then
                Dim size As Integer = CType(sender, Panel).Width - 2
                Dim nbframe As Long = export.v_FrameCount
                Dim t As Long = 0
                Dim s As SyncPoint

                Dim duree As Double
                For Each it As ListViewItem In ListView1.Items
                    s = CType(it.Tag, SyncPoint)
                    'ajout
                    t = t + (s.FinToFrame - s.DebutToFrame)
                    duree = duree + (s.fin - s.debut)
                Next

                Dim p As Integer = 1
                Dim pw As Integer = sender.bounds.width - 2
                FillBand(e.Graphics, p, pw)

                For Each it As ListViewItem In ListView2.Items
                    Dim c As Chapitre = CType(it.Tag, Chapitre)
                    Dim psum As Long = 0
                    For Each it2 As ListViewItem In ListView1.Items
                        Dim s2 As SyncPoint = CType(it2.Tag, SyncPoint)
                        ' The chapter start is tested against each segment with inclusive bounds,
                        ' and the first containing segment wins. A chapter outside every segment
                        ' gets no marker and keeps its old third-column text.
                        If (c.DebutToFrame >= s2.DebutToFrame And c.DebutToFrame <= s2.FinToFrame) Then
                            Dim c2 As Chapitre = CType(it.Tag, Chapitre)
                            ' psum2 is the chapter's frame offset within the joined segments.
                            ' Example: segments of frames 0–1000 and 3000–4000 with a chapter at
                            ' 3500 give 1000 + 500 = 1500; with t = 2000 and size 398, p =
                            ' ceiling(1500/2000*398)+1 = 300.
                            Dim psum2 As Long = c2.DebutToFrame - s2.DebutToFrame + psum
                            it.SubItems.Item(2).Text = get_chapter_pos_totime(CType(it.Tag, Chapitre))
                            p = Math.Ceiling(psum2 / t * size) + 1
                            ' An upward triangle with its apex at p on row 1 and a 10-pixel base
                            ' on row 17.
                            Dim myPoints(2) As System.Drawing.Point
                            myPoints(0).X = p
                            myPoints(0).Y = 1
                            myPoints(1).X = p - 5
                            myPoints(1).Y = 17
                            myPoints(2).X = p + 5
                            myPoints(2).Y = 17
                            e.Graphics.FillPolygon(Brushes.WhiteSmoke, myPoints)
                            e.Graphics.DrawPolygon(Pens.Red, myPoints)
                            Exit For
                        End If
                        psum = psum + (s2.FinToFrame - s2.DebutToFrame)
                    Next
                Next

                Dim e0 As Integer = 0
                ' The ratio reduces to duree/60, the total length in minutes rounded up, which
                ' picks a tick interval of 1, 5, 10 or 20 minutes. A value of exactly 50 matches
                ' the first range that lists it, so it gets 5 minutes.
                Select Case Math.Ceiling(sender.bounds.width / (sender.bounds.width / duree * 60))
                    ' e0 is pixels per minute times that interval. Example: width 600 and duree
                    ' 1800 s give 30 minutes and 20 pixels per minute, so ticks fall every 100
                    ' pixels.
                    Case < 10 : e0 = Math.Ceiling(sender.bounds.width / duree * 60 * 1)
                    Case 10 To 50 : e0 = Math.Ceiling(sender.bounds.width / duree * 60 * 5)
                    Case 50 To 200 : e0 = Math.Ceiling(sender.bounds.width / duree * 60 * 10)
                    Case Else : e0 = Math.Ceiling(sender.bounds.width / duree * 60 * 20)
                End Select

                Using pn As New Pen(Color.FromArgb(255, 80, 105, 80))
                    For x = 0 To sender.bounds.width - 2 Step e0
                        e.Graphics.DrawLine(pn, x, 19, x, 24)
                    Next
                    ' A final tick always marks the right edge, whether or not the step lands on
                    ' it.
                    e.Graphics.DrawLine(pn, sender.bounds.width - 1, 19, sender.bounds.width - 1, 24)
                End Using
            End If
        Catch ex As Exception
            wtrace("Panel5->Paint() :: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Seventeen shades running from light at the top to dark at the bottom. FillBand maps entry
    ''' y-1 to row y, so the band height follows the length of this array.
    ''' </summary>
    Private Shared ReadOnly couleurs_bande() As Color = { _
        Color.FromArgb(255, 177, 250, 178), Color.FromArgb(255, 132, 241, 133), Color.FromArgb(255, 107, 232, 109), _
        Color.FromArgb(255, 103, 225, 106), Color.FromArgb(255, 100, 219, 103), Color.FromArgb(255, 96, 212, 101), _
        Color.FromArgb(255, 92, 205, 98), Color.FromArgb(255, 88, 198, 95), Color.FromArgb(255, 85, 191, 92), _
        Color.FromArgb(255, 22, 170, 37), Color.FromArgb(255, 24, 160, 38), Color.FromArgb(255, 27, 149, 38), _
        Color.FromArgb(255, 29, 138, 39), Color.FromArgb(255, 32, 128, 40), Color.FromArgb(255, 32, 118, 40), _
        Color.FromArgb(255, 36, 107, 41), Color.FromArgb(255, 43, 91, 45)}

    ''' <summary>
    ''' Fills the green gradient band of Panel1 and Panel5, w pixels wide from x: one colour per
    ''' one-pixel row, rows 1 to 17.
    ''' </summary>
    Private Sub FillBand(ByVal g As Graphics, ByVal x As Integer, ByVal w As Integer)
        For y As Integer = 1 To couleurs_bande.Length
            Using br As New SolidBrush(couleurs_bande(y - 1))
                g.FillRectangle(br, New System.Drawing.RectangleF(x, y, w, 1))
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Returns the chapter start in seconds on the joined timeline, using debut/fin rather than
    ''' frame numbers, or -1 when the start lies outside every segment.
    ''' </summary>
    Function get_chapter_pos(ByVal c As Chapitre) As Double
        Dim duree As Double = 0
        Dim t As Long = 0
        Dim s As SyncPoint
        For Each it As ListViewItem In ListView1.Items
            s = CType(it.Tag, SyncPoint)
            'ajout
            t = t + (s.FinToFrame - s.DebutToFrame)
            duree = duree + (s.fin - s.debut)
        Next
        Dim psum As Double = 0
        For Each it As ListViewItem In ListView1.Items
            Dim s2 As SyncPoint = CType(it.Tag, SyncPoint)
            ' Example: with segments 0–100 s and 300–500 s and a chapter at 350 s, psum is 100
            ' after the first segment, so the result is 50 + 100 = 150.
            If (c.debut >= s2.debut And c.debut <= s2.fin) Then
                Return (c.debut - s2.debut) + psum
            End If
            psum = psum + (s2.fin - s2.debut)
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Uses the same mapping as get_chapter_pos, formatted by sec2timestr; Panel5_Paint writes this
    ''' result into each chapter's third column.
    ''' </summary>
    Function get_chapter_pos_totime(ByVal c As Chapitre) As String
        Dim duree As Double = 0
        Dim t As Long = 0
        Dim s As SyncPoint
        For Each it As ListViewItem In ListView1.Items
            s = CType(it.Tag, SyncPoint)
            'ajout
            t = t + (s.FinToFrame - s.DebutToFrame)
            duree = duree + (s.fin - s.debut)
        Next
        Dim psum As Double = 0
        For Each it As ListViewItem In ListView1.Items
            Dim s2 As SyncPoint = CType(it.Tag, SyncPoint)
            If (c.debut >= s2.debut And c.debut <= s2.fin) Then
                Return sec2timestr((c.debut - s2.debut) + psum)
            End If
            psum = psum + (s2.fin - s2.debut)
        Next
        ' Text shown for a chapter that lies outside every kept segment.
        Return "Hors selection"
    End Function
    ''' <summary>
    ''' Frame-based counterpart that uses the same containment test as the marker drawing in
    ''' Panel5_Paint, so its result equals psum2 there.
    ''' </summary>
    Function get_chapter_pos_toframe(ByVal c As Chapitre) As Long
        Dim duree As Double = 0
        Dim t As Long = 0
        Dim s As SyncPoint
        For Each it As ListViewItem In ListView1.Items
            s = CType(it.Tag, SyncPoint)
            'ajout
            t = t + (s.FinToFrame - s.DebutToFrame)
            duree = duree + (s.fin - s.debut)
        Next
        Dim psum As Long = 0
        For Each it As ListViewItem In ListView1.Items
            Dim s2 As SyncPoint = CType(it.Tag, SyncPoint)
            If (c.DebutToFrame >= s2.DebutToFrame And c.DebutToFrame <= s2.FinToFrame) Then
                Return (c.DebutToFrame - s2.DebutToFrame) + psum
            End If
            psum = psum + (s2.FinToFrame - s2.DebutToFrame)
        Next
        Return -1
    End Function

#End Region

    Private Sub SupprimerToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupprimerToolStripMenuItem1.Click
        ' Menu deletion goes through the Button18 handler.
        Button18_Click(Button18, Nothing)
    End Sub

    Private Sub SupprimerToutToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupprimerToutToolStripMenuItem1.Click
        ' The list is cleared only on an OK answer; both panels are then repainted so the bands
        ' and markers drop the deleted chapters.
        If MsgBox("Vous etes sur le point de supprimer tous les chapitres. Etes vous sur ?", MsgBoxStyle.OkCancel, "Alerte") = MsgBoxResult.Ok Then
            ListView2.Items.Clear()
            Panel1.Refresh()
            Panel5.Refresh()
        End If
    End Sub

    Private Sub ChapterTextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChapterTextBox1.LostFocus
        Dim cr As Integer
        ' A non-numeric entry leaves cr at 0. The box is rewritten with the absolute value, but
        ' the generation below still requires cr itself to be above 0.
        Integer.TryParse(sender.text, cr)
        sender.text = String.Format("{0:g}", Math.Abs(cr))

        If (export Is Nothing = False And cr > 0) Then
            Dim i As ListViewItem
            Dim nc As Integer = 0
            ' The step is the frame duration divided by cr, rounded by CLng, with a minimum of 1.
            ' The loop includes the end frame, so duree_frame 1000 and cr 4 give starts at 0, 250,
            ' 500, 750 and 1000.
            For d As Long = 0 To export.duree_frame Step Math.Max(1L, CLng(export.duree_frame / cr))
                Dim b As Boolean = False
                For Each it As ListViewItem In ListView2.Items
                    ' Skips a frame whose start already belongs to a chapter in ListView2,
                    ' compared through a temporary Chapitre built at d; it.Tag is accessed
                    ' late-bound.
                    If it.Tag.debut = New Chapitre("", d, d).debut Then
                        b = True
                        Exit For
                    End If
                Next
                If b = False Then
                    i = ListView2.Items.Add(get_framepos())
                    i.Tag = New Chapitre(String.Format("Chapitre {0:g}", nc), d, d, CDbl(export.v_FrameRate), My.Settings.Chapter_Language, My.Settings.Chapter_Country)
                    ' nc counts only the chapters actually added, so their names stay consecutive
                    ' when duplicates are skipped.
                    nc = nc + 1
                    Panel1.Refresh()
                    refresh_item_chapitre(i)
                End If
            Next
            ' Once all chapters are in, calls the column-click handler for column 1 as if its
            ' header had been clicked.
            ListView2_ColumnClick(ListView2, New ColumnClickEventArgs(1))
        End If
    End Sub

    Private Sub GénérerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GénérerToolStripMenuItem.Click
        ' Reruns generation using the box's current text.
        ChapterTextBox1_LostFocus(ChapterTextBox1, Nothing)
    End Sub
End Class

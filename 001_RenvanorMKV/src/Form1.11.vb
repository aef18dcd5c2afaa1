Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing.Drawing2D
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Accepts the typed width only if it is numeric and not above Width_TB.Maximum; otherwise the
    ''' cancel keeps focus in the box.
    ''' </summary>
    Private Sub Width_Tx_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Width_Tx.Validating
        If IsNumeric(sender.text) Then
            If Val(sender.text) > Width_TB.Maximum Then
                e.Cancel = True
            Else
                ' A value that is not a multiple of My.Settings.Modulo is replaced by GetNextMod's
                ' result; the result is then clamped between Width_TB.Minimum and Maximum. With a
                ' modulo of 16, "1280" gives 1280 Mod 16 = 0, so Val's 1280 is used unchanged.
                Width_TB.Value = Math.Max(Math.Min(IIf(sender.text Mod My.Settings.Modulo, GetNextMod(sender.text, My.Settings.Modulo), Val(sender.text)), Width_TB.Maximum), Width_TB.Minimum)
            End If
        Else
            e.Cancel = True
        End If
    End Sub


    Private Sub Panel3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseDown
        ' Maps the click position across the panel onto -10000..0, the DirectShow IBasicAudio
        ' volume scale in hundredths of a decibel. For a 200-pixel panel, a click at X = 150 gives
        ' 10000 * 0.75 - 10000 = -2500.
        volume_audio = Math.Floor(10000 * (e.X / sender.width) - 10000)
        wtrace(String.Format("Volume_audio = {0}", Form1.volume_audio))
        ' The volume is stored even with no graph built, so the bar still shows it.
        If Not (DShow.p_GraphBuilder Is Nothing) And Not (DShow.p_BasicAudio Is Nothing) Then DShow.p_BasicAudio.put_Volume(volume_audio)
        wtrace(String.Format(" delta = {0} button = {1}", e.Delta.ToString, e.Button.ToString))
        ' Repainting makes Panel3_Paint redraw the bar at the new level.
        sender.refresh()
    End Sub

    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        ' Reverses the mapping from the mouse handler to get the filled width: -2500 on a
        ' 200-pixel panel gives 0.75 * 200 = 150 pixels.
        Dim i As Double = Math.Floor((10000 + volume_audio) / 10000 * sender.width)
        Dim gradientBrush As LinearGradientBrush = New LinearGradientBrush(New Rectangle(0, 0, sender.width, sender.height), Color.GreenYellow, Color.Red, LinearGradientMode.Horizontal)

        Dim bl As New Blend(4)
        ' The colour climbs to its midpoint over the first half, stays there until three quarters,
        ' then reaches red at the right edge.
        bl.Factors = New Single() {0.0F, 0.5F, 0.5F, 1.0F}
        bl.Positions = New Single() {0.0F, 0.5F, 0.75F, 1.0F}
        gradientBrush.Blend = bl

        e.Graphics.FillRectangle(gradientBrush, New RectangleF(0, 0, i, sender.ClientRectangle.height))
        gradientBrush.Dispose()
        Using borderPen As New Pen(Color.FromArgb(255, 80, 105, 80))
            e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, sender.clientrectangle.width - 1, sender.ClientRectangle.height - 1))
        End Using
        ' The label is the filled fraction in percent format, so 150 of 200 pixels shows 75 %. It
        ' is measured first so that it can be centred on the panel.
        Dim sizef As SizeF = e.Graphics.MeasureString(String.Format("{0:p}", i / sender.clientrectangle.width), Me.Font, sender.width)
        e.Graphics.DrawString(String.Format("{0:p}", i / sender.clientrectangle.width), Me.Font, Brushes.Black, (sender.width - sizef.Width) / 2, (sender.height - sizef.Height) / 2)

    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' b starts from Button2's state and becomes True only after a load completes. The Finally
        ' block uses it to choose between full form activation and re-enabling only the project
        ' tabs.
        Dim b As Boolean = Button2.Enabled
        Dim c As Boolean = False
        Dim od As New OpenFileDialog
        Dim lfexp As routine.fileexport = Nothing
        Dim flstream As Stream = Nothing
        Try
            Cursor = Cursors.WaitCursor
            FormActivate(False)

            od.Filter = "Projet|*.cmkv|Liste de projets|*.clmkv|Tous|*.*"
            ' Holding Shift opens the dialog on the project-list filter, and Control opens it on
            ' all files.
            If Control.ModifierKeys = Keys.Shift Then
                od.FilterIndex = 2
            ElseIf Control.ModifierKeys = Keys.Control Then
                od.FilterIndex = 3
            Else
                od.FilterIndex = 1
            End If
            od.RestoreDirectory = True
            od.Multiselect = False

            If od.ShowDialog = Windows.Forms.DialogResult.OK Then
                If File.Exists(od.FileName) Then
                    flstream = File.OpenRead(od.FileName)
                    Dim flformatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    ' The binder resolves the type names stored in the file during
                    ' deserialization.
                    flformatter.Binder = New routine.TypesDuProjet
                    Dim extfile As String = Path.GetExtension(od.FileName)
                    ' The comparison is case sensitive, so any other extension, including
                    ' ".CLMKV", is read as a single project.
                    If extfile = ".clmkv" Then ' chargement d'une liste
                        Dim lflexp As New List(Of routine.fileexport)
                        lflexp = flformatter.Deserialize(flstream)
                        flstream.Close()
                        For Each fileexp As routine.fileexport In lflexp
                            ' One missing media file aborts the entire list through the Catch
                            ' block. Entries added before it stay in Batch_LV.
                            If Not File.Exists(fileexp.sourcefile) Then
                                MsgBox("Fichier media introuvable" & vbCrLf & _
                                    "La liste de projet ne peut être chargé", MsgBoxStyle.Critical)
                                Throw New Exception(String.Format("fichier media '{0}' non trouvé", fileexp.sourcefile))
                            End If
                            Dim i As ListViewItem = Batch_LV.Items.Add(fileexp.source_base)
                            ' The item keeps its own clone, so later changes to routine.export do
                            ' not alter the queued entry.
                            i.Tag = fileexp.Clone
                            i.SubItems.Add("en attente")
                            i.SubItems.Add(Path.GetFileNameWithoutExtension(fileexp.destination))
                            i.SubItems.Add(String.Format("{0} / {1} ({2}x{3}) / {4}", fileexp.p_Format, fileexp.v_Format, fileexp.v_Width, fileexp.v_Height, fileexp.a_Format))
                            i.ImageKey = fileexp.ToString
                            Dim reimport As Boolean = True
                            ' If the current export matches any batch item, including one just
                            ' added, its work folder is kept.
                            For Each batchitem As ListViewItem In Batch_LV.Items
                                If DirectCast(batchitem.Tag, routine.fileexport).Equals(routine.export) Then reimport = False
                            Next

                            ' With CheckBox4 checked, the work folder of the export being replaced
                            ' is deleted before it is overwritten.
                            If CheckBox4.Checked And Not routine.export Is Nothing And reimport Then
                                If Directory.Exists(routine.export.pathwork) Then Directory.Delete(routine.export.pathwork, True)
                            End If
                            routine.export = Nothing

                            routine.export = fileexp.Clone

                            ' The premux is rebuilt only when a premux path is recorded but that
                            ' file no longer exists.
                            If Not fileexp.source_premux = "" AndAlso Not New FileInfo(fileexp.source_premux).Exists Then wtrace(fileexp.premux(False))
                            ' Each entry is imported in turn, so routine.export ends as the last
                            ' entry of the list.
                            Call import_export()

                        Next
                    Else ' chargement d'un projet
                        ' A single project is used as deserialized, without cloning, since no
                        ' batch item shares it.
                        lfexp = flformatter.Deserialize(flstream)
                        flstream.Close()
                        If Not File.Exists(lfexp.sourcefile) Then
                            MsgBox("Fichier media introuvable" & vbCrLf & _
                                "Le projet ne peut être chargé", MsgBoxStyle.Critical)
                            Throw New Exception(String.Format("fichier media '{0}' non trouvé", lfexp.sourcefile))
                        End If
                        Dim reimport As Boolean = True
                        For Each batchitem As ListViewItem In Batch_LV.Items
                            If DirectCast(batchitem.Tag, routine.fileexport).Equals(routine.export) Then reimport = False
                        Next

                        If CheckBox4.Checked And Not routine.export Is Nothing And reimport Then
                            If Directory.Exists(routine.export.pathwork) Then Directory.Delete(routine.export.pathwork, True)
                        End If
                        routine.export = lfexp

                        If Not routine.export.source_premux = "" AndAlso Not New FileInfo(routine.export.source_premux).Exists Then wtrace(routine.export.premux(False))
                        Call import_export()
                    End If

                    b = True
                End If
            End If

        Catch ex As Exception

            ' Exceptions are only traced, so a failed load leaves b unchanged.
            wtrace(ex)
        Finally
            Cursor = Cursors.Default
            If b = True Then
                FormActivate(b)
            Else
                TabControl1.SelectedTab = TabPage6
                TabPage6.Enabled = True
                ' Controls are handled late-bound, which lets every child's Enabled property be
                ' set without casting.
                For Each ctrl As Object In TabPage6.Controls
                    ctrl.enabled = True
                Next
                TabPage8.Enabled = True
                For Each ctrl As Object In TabPage8.Controls
                    ctrl.enabled = True
                Next
                Button1.Enabled = True
                Button6.Enabled = True
            End If
            lfexp = Nothing
            ' This closes the stream again on the path where deserialization threw before the
            ' inline Close.
            If flstream IsNot Nothing Then flstream.Close()

        End Try
    End Sub


End Class

' Builds chapter files from a source's chapter list and handles two mouse interactions on the main
' form. xml_chapter picks a format from the output type: for MP4 either a GPAC 3GPP timed-text XML
' or a numbered CHAPTERxx text file, otherwise a Matroska chapters XML, each written beside the
' source as fe.source_sansext plus extension. Chapters whose get_chapter_pos is -1 are left out of
' every format. Double-clicking a chapter in ListView2 seeks the preview to it, and moving over
' Panel5 maps chapter frames to pixel positions to show a tooltip.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml
Imports System.Xml.XPath
Imports DirectShowLib
Imports System.Runtime.InteropServices
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the path of the file it wrote. The text branch returns "" if writing fails, but the
    ''' XML branches have no handler, so a failed Save throws to the caller.
    ''' </summary>
    Function xml_chapter(ByVal fe As fileexport) As String

        'a partir des chapitres de la source vidéo
        'créer un fichier XML ou Ogm

        xml_chapter = ""

        Select Case fe.type_fichier
            Case outmode.mp4

                ' Only the value 1 selects the GPAC XML; any other setting value falls through to
                ' the plain text format.
                Select Case My.Settings.opt_format_chap_mp4
                    Case 1

                        ' An empty namespace keeps every element and attribute name unqualified in
                        ' the saved XML.
                        Dim XDONS As XNamespace = ""
                        Dim TextStream As XName = XDONS.GetName("TextStream")
                        Dim version As XName = XDONS.GetName("version")
                        Dim TextStreamHeader As XName = XDONS.GetName("TextStreamHeader")
                        Dim width As XName = XDONS.GetName("width")
                        Dim height As XName = XDONS.GetName("height")
                        Dim layer As XName = XDONS.GetName("layer")
                        Dim translation_x As XName = XDONS.GetName("translation_x")
                        Dim translation_y As XName = XDONS.GetName("translation_y")
                        Dim TextSampleDescription As XName = XDONS.GetName("TextSampleDescription")
                        Dim horizontalJustification As XName = XDONS.GetName("horizontalJustification")
                        Dim verticalJustification As XName = XDONS.GetName("verticalJustification")
                        Dim backcolor As XName = XDONS.GetName("backcolor")
                        Dim verticalText As XName = XDONS.GetName("verticalText")
                        Dim fillTextRegion As XName = XDONS.GetName("fillTextRegion")
                        Dim continuousKaraoke As XName = XDONS.GetName("continuousKaraoke")
                        Dim scroll As XName = XDONS.GetName("scroll")
                        Dim FontTable As XName = XDONS.GetName("FontTable")
                        Dim FontTableEntry As XName = XDONS.GetName("FontTableEntry")
                        Dim fontName As XName = XDONS.GetName("fontName")
                        Dim fontID As XName = XDONS.GetName("fontID")
                        Dim textBox As XName = XDONS.GetName("textBox")
                        Dim top As XName = XDONS.GetName("top")
                        Dim left As XName = XDONS.GetName("left")
                        Dim bottom As XName = XDONS.GetName("bottom")
                        Dim right As XName = XDONS.GetName("right")
                        Dim Style As XName = XDONS.GetName("Style")
                        Dim styles As XName = XDONS.GetName("styles")
                        Dim fontsize As XName = XDONS.GetName("fontsize")
                        Dim color As XName = XDONS.GetName("color")
                        Dim TextSample As XName = XDONS.GetName("TextSample")
                        Dim sampleTime As XName = XDONS.GetName("sampleTime")

                        Dim gpac308 As New XDocument( _
             New XDeclaration("1.0", "UTF-8", Nothing), Nothing)
                        gpac308.Add(New XComment(" GPAC 3GPP Text Stream "))

                        ' The header is fixed at a 480x368 text box with 32-point white Arial,
                        ' whatever the size of the source video.
                        gpac308.Add(New XElement(TextStream, New XAttribute(version, "1.1"), _
                         New XElement(TextStreamHeader, New XAttribute(width, "480"), New XAttribute(height, "368"), New XAttribute(layer, "0"), New XAttribute(translation_x, "0"), New XAttribute(translation_y, "0"), _
                          New XElement(TextSampleDescription, New XAttribute(horizontalJustification, "center"), New XAttribute(verticalJustification, "bottom"), New XAttribute(backcolor, "0 0 0 0"), New XAttribute(verticalText, "no"), New XAttribute(fillTextRegion, "no"), New XAttribute(continuousKaraoke, "no"), New XAttribute(scroll, "None"), _
                           New XElement(FontTable, _
                               New XElement(FontTableEntry, New XAttribute(fontName, "Arial"), New XAttribute(fontID, "1"))), _
                               New XElement(textBox, New XAttribute(top, "0"), New XAttribute(left, "0"), New XAttribute(bottom, "368"), New XAttribute(right, "480")), _
                               New XElement(Style, New XAttribute(styles, "Normal"), New XAttribute(fontID, "1"), New XAttribute(fontsize, "32"), New XAttribute(color, "ff ff ff ff"))))))

                        Dim ts As XElement

                        ' gpacxml and gpac308 refer to the same XDocument object, so samples added
                        ' here end up in the document built above.
                        Dim gpacxml As XDocument = gpac308
                        For Each ch As Chapitre In fe.chapitres
                            'debut(chaqu'element)	
                            If get_chapter_pos(ch) <> -1 Then
                                'fin debut(chaqu'element)
                                ts = (New XElement(TextSample, New XAttribute(sampleTime, get_chapter_pos_totime(ch)), ch.libelle))


                                ' Each TextSample is appended after the header in list order; the
                                ' times are not sorted here.
                                gpacxml.Element("TextStream").Add(ts)

                            End If
                        Next

                        gpacxml.Save(String.Format("{0}{1}", fe.source_sansext, ".xml"))

                        xml_chapter = String.Format("{0}{1}", fe.source_sansext, ".xml")

                    Case Else
                        ' The return value is set before opening so FileOpen can use it as the
                        ' path; it is cleared again if anything throws.
                        xml_chapter = String.Format("{0}{1}", fe.source_sansext, ".txt")

                        Dim filenum As Integer = FreeFile()

                        Try
                            FileOpen(filenum, xml_chapter, OpenMode.Output, OpenAccess.Default)

                            ' p counts only the chapters that are written, so numbering stays
                            ' consecutive; with positions valid, -1, valid the output is CHAPTER01
                            ' and CHAPTER02. The 00 format pads to two digits but does not cap, so
                            ' a hundredth chapter becomes CHAPTER100.
                            Dim p As Integer = 0
                            For Each ch2 As Chapitre In fe.chapitres
                                'debut(chaqu'element)	
                                If get_chapter_pos(ch2) <> -1 Then
                                    p += 1
                                    PrintLine(filenum, String.Format("CHAPTER{0}={1}", String.Format("{0:00}", p), get_chapter_pos_totime(ch2)))
                                    PrintLine(filenum, String.Format("CHAPTER{0}NAME={1}", String.Format("{0:00}", p), ch2.libelle))

                                    'fin debut(chaqu'element)
                                End If
                            Next
                            FileClose(filenum)


                        Catch ex As Exception
                            xml_chapter = ""
                        End Try

                End Select

            ' Any output type other than MP4 gets Matroska chapters.
            Case Else
                'mks
                Dim ChapterUID As Int64 = 5899522582955237810
                Dim XDONS As XNamespace = ""

                Dim _selfXml As New XDocument( _
                 New XDeclaration("1.0", Nothing, Nothing), Nothing)
                ' The DOCTYPE line is written as an XML comment, not as a real document type
                ' declaration.
                _selfXml.Add(New XComment(" <!DOCTYPE Chapters SYSTEM ""matroskachapters.dtd""> "))

                _selfXml.Add(New XElement(XDONS.GetName("Chapters"), _
                 New XElement(XDONS.GetName("EditionEntry"), _
                  New XElement(XDONS.GetName("EditionFlagHidden"), "0"), _
                  New XElement(XDONS.GetName("EditionFlagDefault"), "0"), _
                  New XElement(XDONS.GetName("EditionUID"), ChapterUID))))

                Dim lang As String
                lang = "und"
                Dim chapterAtom As XElement = Nothing

                Dim _saveXml = _selfXml
                For Each ch As Chapitre In fe.chapitres
                    ChapterUID += 1
                    If get_chapter_pos(ch) <> -1 Then
                        ' ChapterCountry is written only when Country is non-empty; otherwise the
                        ' display holds just the string and language.
                        If ch.Country <> "" Then

                            chapterAtom = (New XElement(XDONS.GetName("ChapterAtom"), _
                            New XElement(XDONS.GetName("ChapterDisplay"), New XElement(XDONS.GetName("ChapterString"), ch.libelle), New XElement(XDONS.GetName("ChapterLanguage"), ch.langage), New XElement(XDONS.GetName("ChapterCountry"), ch.Country)), _
                             New XElement(XDONS.GetName("ChapterUID"), ChapterUID), _
                             New XElement(XDONS.GetName("ChapterFlagHidden"), "0"), _
                             New XElement(XDONS.GetName("ChapterFlagEnabled"), "1"), _
                             New XElement(XDONS.GetName("ChapterTimeStart"), get_chapter_pos_totime(ch))))
                        Else

                            chapterAtom = (New XElement(XDONS.GetName("ChapterAtom"), _
                             New XElement(XDONS.GetName("ChapterDisplay"), New XElement(XDONS.GetName("ChapterString"), ch.libelle), New XElement(XDONS.GetName("ChapterLanguage"), ch.langage)), _
                             New XElement(XDONS.GetName("ChapterUID"), ChapterUID), _
                             New XElement(XDONS.GetName("ChapterFlagHidden"), "0"), _
                             New XElement(XDONS.GetName("ChapterFlagEnabled"), "1"), _
                             New XElement(XDONS.GetName("ChapterTimeStart"), get_chapter_pos_totime(ch))))

                        End If


                    End If

                    ' The position test is repeated so that a chapterAtom left over from an
                    ' earlier pass is not added a second time for a skipped chapter.
                    If get_chapter_pos(ch) <> -1 Then _saveXml.Element("Chapters").Element("EditionEntry").Add(chapterAtom)

                Next

                _saveXml.Save(String.Format("{0}{1}", fe.source_sansext, ".xml"))

                xml_chapter = String.Format("{0}{1}", fe.source_sansext, ".xml")


        End Select
    End Function

    Private Sub ListView2_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView2.MouseDoubleClick

        ' Or evaluates both sides; the handler stops if the chapter item has no tag or no export
        ' is loaded.
        If ListView2.SelectedItems(0).Tag Is Nothing Or export Is Nothing Then Exit Sub
        Try

            ' Seeking tries DirectShow first, then the VFW viewer, and otherwise only moves the
            ' trackbar.
            If Not DShow.p_GraphBuilder Is Nothing Then
                ' The DirectShow position is in seconds, frame divided by frame rate; frame 250 at
                ' 25 fps seeks to 10 s.
                Dim hr As Integer = DShow.p_MediaPosition.put_CurrentPosition(CType(ListView2.SelectedItems(0).Tag, Chapitre).DebutToFrame * 1 / export.v_FrameRate)
                Try
                    Dim t As Long
                    ' On this path the trackbar uses 10000 units per second, so 10 s becomes
                    ' 100000. An out-of-range value is caught and traced without undoing the seek.
                    t = CLng(CType(ListView2.SelectedItems(0).Tag, Chapitre).DebutToFrame * 1 / export.v_FrameRate * 10000)
                    TrackBar1.Value = t
                Catch ex As Exception
                    wtrace(String.Format("FrameOut_DoubleClick->Directshow {0}", ex.Message))
                End Try

            ElseIf useVFW Then
                ' AVIview is driven late-bound: its Position is set in frames from debut, the
                ' frame is drawn, and the trackbar is then read back from that Position.
                CallByName(AVIview, "Position", CallType.Set, ListView2.SelectedItems(0).Tag.debut)
                CallByName(AVIview, "Draw", CallType.Method)
                TrackBar1.Value = CallByName(AVIview, "Position", CallType.Get)
            Else
                ' Without a player the trackbar is set in plain seconds, with no 10000 scale, and
                ' the crop overlay is redrawn on PictureBox1.
                TrackBar1.Value = ListView2.SelectedItems(0).Tag.debut * 1 / export.v_FrameRate
                If Not export Is Nothing Then viewcrop(export.croprectangle, PictureBox1, True, False)
            End If


        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Shows a chapter's name and time as a tooltip when the mouse comes near that chapter's marker
    ''' on the panel.
    ''' </summary>
    Private Sub Panel5_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel5.MouseMove
        ' O keeps, across calls, the x position where the tooltip was last set; starting at -100
        ' keeps the first hover from being suppressed.
        Static O As Integer = -100
        Dim dblTotalDuration As Double
        Dim total_frame As Long = 0

        ' The timeline length in frames is the sum of the frame spans of all sync points in
        ' ListView1.
        For Each item In ListView1.Items
            With CType(CType(item, ListViewItem).Tag, SyncPoint)
                total_frame = total_frame + (.FinToFrame - .DebutToFrame)
                dblTotalDuration += .fin - .debut
            End With
        Next

        If Not export Is Nothing Then
            's'il y a une video source alors
            Dim ListView2Length As Integer = CType(sender, Panel).Width - 2
            Dim other_chapter As Integer = 2

            Dim ma_frame As Long = total_frame

            Dim s As Integer

            For Each item In ListView2.Items


                ' Marker x is the ceiling of frame over total frames times width, plus one; frame
                ' 500 of 1000 on a 200-pixel span gives 101.
                s = Math.Ceiling((get_chapter_pos_toframe(CType(CType(item, ListViewItem).Tag, Chapitre)) / ma_frame) * ListView2Length) + 1

                ' The tooltip is set when the mouse is within 5 px of a marker and that marker is
                ' more than 5 px from the last tooltip position, which stops it being reset on
                ' every small move. Only the first matching chapter is used.
                If Math.Abs(e.X - s) < 5 And Math.Abs(O - s) > 5 Then
                    ToolTip2.SetToolTip(sender, String.Format("{0}{1}", CType(CType(item, ListViewItem).Tag, Chapitre).libelle & vbCrLf, get_chapter_pos_totime(CType(CType(item, ListViewItem).Tag, Chapitre))))
                    O = e.X
                    Exit Sub
                End If

            Next
        End If


    End Sub


End Class

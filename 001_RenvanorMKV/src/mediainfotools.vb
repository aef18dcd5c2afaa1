' Reads stream details from media files through the MediaInfo library and turns them into single
' values, a label table or lists of track objects. Each public function creates its own MediaInfo
' instance on the given path, queries it, closes it and drops the reference, so calls share no
' state and can come in any order. The track functions walk the streams of one kind by index and
' copy selected fields into track objects; the audio, video and subtitle readers also write a
' one-line summary per track to the trace. When the library reports no stream order for an audio
' track, the audio reader recovers it from the lines returned by get_finfo.
Imports System.Text.RegularExpressions

Public Module mediainfotools

    ''' <summary>
    ''' Returns one field of the first stream of the given kind, found by field name and read as
    ''' text. The result stays empty when the file has no stream of that kind or the lookup throws.
    ''' </summary>
    Public Function getmediainfofile(ByVal source As String, ByVal parametre As String, ByVal stream As StreamKind) As String

        Dim MI As MediaInfo = New MediaInfo
        ' The version option is set before the file is opened, as in the track readers; the string
        ' it returns is not used.
        Dim below As String = MI.Option_("Info_Version", "0.7.0.0;MediaInfoDLL_Example_MSVB;0.7.0.0")

        getmediainfofile = ""
        MI.Open(source)
        If MI.Count_Get(stream) > 0 Then
            Try
                getmediainfofile = MI.Get_(stream, 0, parametre, InfoKind.Text, InfoKind.Name)
            Catch ex As Exception
                getmediainfofile = ""
            End Try
        End If
        MI.Close()
        MI = Nothing
    End Function

    ''' <summary>
    ''' Writes the complete MediaInfo report for the file to the trace. The result is never set
    ''' after its initial False, so callers always get False.
    ''' </summary>
    Public Function getallinfo(ByVal source As String) As Boolean
        Dim MI As MediaInfo = New MediaInfo

        getallinfo = False


        MI.Open(source)
        ' Complete mode makes Inform produce the full field list. The string returned by the
        ' option call is placed in front of the report.
        Dim output As String = MI.Option_("Complete", "1")
        output &= MI.Inform
        wtrace(output)
        MI.Close()
        MI = Nothing
    End Function

    ''' <summary>
    ''' Parses the text report into a flat table keyed by section and label, with each label's value
    ''' as text. Section headers are told apart from fields by having no colon.
    ''' </summary>
    Public Function GetInfoMedia(ByVal source As String) As Hashtable
        ' Maps lower-case English report labels to the French names used in keys. Labels are
        ' trimmed and lower-cased before lookup, so the report's capitalisation does not matter.
        Dim dico As New Dictionary(Of String, String)

        dico.Add("complete name", "Nom complet")
        dico.Add("width", "Largeur")
        dico.Add("height", "Hauteur")
        dico.Add("duration", "Durée")
        dico.Add("file size", "Taille du fichier")
        dico.Add("bit rate", "Débit")
        dico.Add("bit rate mode", "Mode de débit")
        dico.Add("channel(s)", "Nombre de canaux")
        dico.Add("frame rate", "Images/seconde")
        dico.Add("color space", "Espace colorimétrique")
        dico.Add("delay relative to video", "Décalage audio")
        dico.Add("stream size", "Taille du flux")
        dico.Add("compression mode", "Mode de compression")
        dico.Add("sampling rate", "Fréquence")

        Dim MI As MediaInfo = New MediaInfo
        Dim info As String
        Dim arInfoMedia As String()
        Dim arFile As String()
        Dim myhash As Hashtable
        Dim nameBloc As String

        MI.Open(source)
        info = MI.Option_("Complete", "")
        info &= MI.Inform()
        wtrace(info)

        arInfoMedia = info.Split(Environment.NewLine)

        myhash = New Hashtable
        nameBloc = ""
        Try
            For Each blocInfo As String In arInfoMedia
                ' Any CR or LF left on a piece is removed. The piece is then cut at its first
                ' colon only, so values that contain colons stay whole: "Delay : 00:00:01.000"
                ' gives the label "Delay " and the value " 00:00:01.000".
                arFile = blocInfo.Replace(vbLf, "").Replace(vbCr, "").Split(":", 2, StringSplitOptions.RemoveEmptyEntries)
                If arFile.Length > 1 Then
                    ' Known labels are stored under their French name, for example "Video::Largeur"
                    ' with the value "1 920 pixels". A label already stored in the same section is
                    ' skipped, so the first value is kept.
                    Dim cle As String = IIf(nameBloc.Length > 0, nameBloc & "::", "") & If(dico.ContainsKey(arFile(0).TrimStart.TrimEnd.ToLower), dico(arFile(0).TrimStart.TrimEnd.ToLower), arFile(0).TrimStart().TrimEnd)
                    If myhash.ContainsKey(cle) Then Continue For
                    myhash.Add(cle, arFile(1).TrimStart().TrimEnd)
                Else
                    Try
                        ' A piece without a colon is a section header such as "Video" and becomes
                        ' the key prefix. An empty piece yields no entries and clears the prefix,
                        ' so the fields after it get no section.
                        If arFile.Count <> 0 Then
                            nameBloc = arFile(0).TrimStart().TrimEnd
                        Else
                            nameBloc = ""
                        End If

                    Catch Ex As Exception
                        wtrace(Ex.Message)
                    End Try
                End If

            Next
        Catch ex As Exception
            wtrace(ex.Message)
        End Try

        ' When the report has no label lines, the table is returned empty.
        MI.Close()
        MI = Nothing

        Return myhash

    End Function
    ''' <summary>
    ''' Builds one MediaInfoVideoTrack per visual stream, numbering them from 0 in stream.
    ''' </summary>
    Public Function GetVideoTracks(ByVal source As String) As List(Of MediaInfoVideoTrack)
        Dim trackStatsContainer As List(Of MediaInfoVideoTrack) = Nothing
        Dim MI As MediaInfo = New MediaInfo
        Dim Version As String = MI.Option_("Info_Version", "0.7.0.0;MediaInfoDLL_Example_MSVB;0.7.0.0")
        Dim Handle As IntPtr = MI.Open(source)

        If trackStatsContainer Is Nothing Then trackStatsContainer = New List(Of MediaInfoVideoTrack)

        Dim trackCount As Integer = MI.Count_Get(StreamKind.Visual)

        If trackCount > 0 Then
            For i As Integer = 0 To trackCount - 1
                Dim trackStats As MediaInfoVideoTrack = New MediaInfoVideoTrack
                trackStats.stream = i
                ' Val reads the leading number of a field and gives 0 for an empty or non-numeric
                ' one. A missing width therefore becomes "0" rather than staying empty, while a
                ' frame rate of "23.976" stays 23.976.
                trackStats.id = String.Format("{0}", Val(MI.Get_(StreamKind.Visual, i, "ID")))
                trackStats.Codec = MI.Get_(StreamKind.Visual, i, "Codec/String")
                trackStats.format = MI.Get_(StreamKind.Visual, i, "Format/Info")
                trackStats.dar = String.Format("{0}", Val(MI.Get_(StreamKind.Visual, i, "DisplayAspectRatio")))
                trackStats.par = String.Format("{0}", Val(MI.Get_(StreamKind.Visual, i, "PixelAspectRatio")))
                trackStats.framerate = String.Format("{0}", Val(MI.Get_(StreamKind.Visual, i, "FrameRate")))
                trackStats.width = String.Format("{0}", Val(MI.Get_(StreamKind.Visual, i, "Width")))
                trackStats.height = String.Format("{0}", Val(MI.Get_(StreamKind.Visual, i, "Height")))
                trackStats.framecount = String.Format("{0}", Val(MI.Get_(StreamKind.Visual, i, "FrameCount")))
                trackStats.duration = String.Format("{0}", Val(MI.Get_(StreamKind.Visual, i, "Duration")))

                ' All four track readers read StreamKind, StreamKindID, StreamKindPos and
                ' StreamOrder with the same calls, so every track type carries the same position
                ' data.
                trackStats.StreamKind = MI.Get_(StreamKind.Visual, i, "StreamKind", InfoKind.Text, InfoKind.Name)
                trackStats.StreamKindID = Val(MI.Get_(StreamKind.Visual, i, "StreamKindID", InfoKind.Text, InfoKind.Name))
                trackStats.StreamKindPos = Val(MI.Get_(StreamKind.Visual, i, "StreamKindPos", InfoKind.Text, InfoKind.Name))
                trackStats.StreamOrder = New List(Of String)
                ' StreamOrder can hold several numbers joined by hyphens: "0-1" becomes two
                ' entries. An empty value becomes a single empty entry.
                trackStats.StreamOrder.AddRange(MI.Get_(StreamKind.Visual, i, "StreamOrder", InfoKind.Text, InfoKind.Name).Split("-"c))

                ' The summary joins the library's display strings with spaces. An empty string
                ' still leaves its separating space.
                trackStats.info = String.Format("{0} {1} {2} {3} {4} {5}", MI.Get_(StreamKind.Visual, i, "ID/String"), trackStats.Codec, trackStats.format, MI.Get_(StreamKind.Visual, i, "DisplayAspectRatio/String"), MI.Get_(StreamKind.Visual, i, "FrameRate/String"), MI.Get_(StreamKind.Visual, i, "Duration/String"))
                wtrace(String.Format("{0} Stream#{1} {2}", source, CStr(i), trackStats.info))
                trackStatsContainer.Add(trackStats)
            Next
        End If
        MI.Close()
        MI = Nothing

        Return trackStatsContainer

    End Function

    ''' <summary>
    ''' Builds one MediaInfoAudioTrack per audio stream, classifying its codec and combining its
    ''' delays. The Finally block closes the library even when a field read or the stream-order
    ''' fallback throws; the exception still reaches the caller.
    ''' </summary>
    Public Function GetAudioTracks(ByVal source As String) As List(Of MediaInfoAudioTrack)
        Dim trackStatsContainer As List(Of MediaInfoAudioTrack) = Nothing
        Dim MI As MediaInfo = New MediaInfo
        Dim Version As String = MI.Option_("Info_Version", "0.7.0.0;MediaInfoDLL_Example_MSVB;0.7.0.0")
        Dim Handle As IntPtr = MI.Open(source)
        Try

            If trackStatsContainer Is Nothing Then trackStatsContainer = New List(Of MediaInfoAudioTrack)

            Dim trackCount As Integer = MI.Count_Get(StreamKind.Audio)

            If trackCount > 0 Then
                For i As Integer = 0 To trackCount - 1
                    Dim trackStats As MediaInfoAudioTrack = New MediaInfoAudioTrack

                    trackStats.stream = i
                    trackStats.id = String.Format("{0}", Val(MI.Get_(StreamKind.Audio, i, "ID")))
                    trackStats.Format = MI.Get_(StreamKind.Audio, i, "Format")
                    trackStats.Format_Commercial = MI.Get_(StreamKind.Audio, i, "Format_Commercial")
                    trackStats.Codec = MI.Get_(StreamKind.Audio, i, "Codec/String")
                    trackStats.Title = MI.Get_(StreamKind.Audio, i, "Title")

                    ' recuperation du delay
                    Dim delay As String = MI.Get_(StreamKind.Audio, i, "Delay")
                    ' Each delay is added only when it is numeric, so a missing value leaves the
                    ' sum unchanged. With Delay "0" and Video_Delay "-120" the track gets -120.
                    ' CInt rounds a fractional value to a whole number.
                    If IsNumeric(delay) Then
                        trackStats.Delay = CInt(delay)
                    End If

                    delay = MI.Get_(StreamKind.Audio, i, "Video_Delay")
                    If IsNumeric(delay) Then
                        trackStats.Delay += CInt(delay)
                    End If

                    ' The codec string must match exactly. MP3 is split by bit-rate mode, and an
                    ' MP3 stream whose mode is neither VBR nor CBR keeps the AudioType the new
                    ' track object started with. Any other unlisted codec becomes Unknown.
                    Select Case trackStats.Codec

                        Case "MPEG-1 Audio layer 3"
                            Dim bitratemode As String = MI.Get_(StreamKind.Audio, i, "BitRate_Mode")
                            If bitratemode = "VBR" Then
                                trackStats.AudioType = MediaInfoAudioType.MP3VBR
                            ElseIf bitratemode = "CBR" Then
                                trackStats.AudioType = MediaInfoAudioType.MP3CBR
                            End If

                        Case "AC3", "AC-3"
                            trackStats.AudioType = MediaInfoAudioType.AC3

                        Case "PCM"
                            trackStats.AudioType = MediaInfoAudioType.WAV
                        Case "DTS"
                            trackStats.AudioType = MediaInfoAudioType.DTS
                        Case "AAC LC-SBR", "AAC LC-SBR-PS"
                            trackStats.AudioType = MediaInfoAudioType.AACHE
                        Case "AAC LC"
                            trackStats.AudioType = MediaInfoAudioType.AACLC
                        Case "MPEG-1 Audio layer 2"
                            trackStats.AudioType = MediaInfoAudioType.MP2
                        Case "AC3+"
                            trackStats.AudioType = MediaInfoAudioType.EAC3
                        Case Else
                            trackStats.AudioType = MediaInfoAudioType.Unknown
                    End Select

                    trackStats.LanguageTwoLetter = MI.Get_(StreamKind.Audio, i, "Language")
                    trackStats.LanguageInfo = MI.Get_(StreamKind.Audio, i, "Language_More")
                    trackStats.Language = MI.Get_(StreamKind.Audio, i, "Language/String")

                    trackStats.bitrate = MI.Get_(StreamKind.Audio, i, "BitRate")
                    trackStats.bitrate_mode = MI.Get_(StreamKind.Audio, i, "BitRate_Mode")
                    trackStats.SamplingRate = MI.Get_(StreamKind.Audio, i, "SamplingRate")
                    trackStats.channels = MI.Get_(StreamKind.Audio, i, "Channel(s)")

                    trackStats.StreamKind = MI.Get_(StreamKind.Audio, i, "StreamKind", InfoKind.Text, InfoKind.Name)
                    trackStats.StreamKindID = Val(MI.Get_(StreamKind.Audio, i, "StreamKindID", InfoKind.Text, InfoKind.Name))
                    trackStats.StreamKindPos = Val(MI.Get_(StreamKind.Audio, i, "StreamKindPos", InfoKind.Text, InfoKind.Name))
                    trackStats.StreamOrder = New List(Of String)
                    trackStats.StreamOrder.AddRange(MI.Get_(StreamKind.Audio, i, "StreamOrder", InfoKind.Text, InfoKind.Name).Split("-"c))

                    ' When the library gives no stream order, the number is taken from the lines
                    ' of get_finfo instead. A matching line starts with "Stream #a:b[0x1" followed
                    ' by the hex form of the track ID.
                    If (trackStats.StreamOrder.Count = 1 AndAlso trackStats.StreamOrder(0).Trim = "") Then

                        For Each line As String In get_finfo(source)

                            ' Example: ID 2 gives the prefix "[0x12", so "Stream #0:3[0x12]..."
                            ' matches. Split with the two capture groups returns "", "0", "3" and
                            ' the rest of the line, and "3" is stored. A later matching line
                            ' overwrites an earlier one.
                            If (System.Text.RegularExpressions.Regex.IsMatch(line.Trim, "^Stream #([0-9]{1,3}):([0-9]{1,3})\[0x1" & Hex(trackStats.id).Trim.ToLower())) Then
                                Dim regex As New System.Text.RegularExpressions.Regex("^Stream #([0-9]{1,3}):([0-9]{1,3})")
                                Dim arResult As String() = regex.Split(line.Trim)
                                wtrace(arResult(0))
                                trackStats.StreamOrder(0) = arResult(2)
                            End If

                        Next

                    End If


                    ' The language appears in parentheses only when it is present, and the channel
                    ' count closes the line in parentheses.
                    trackStats.info = String.Format("{0} {1} {2} {3} {4} {5} ({6})", MI.Get_(StreamKind.Audio, i, "ID/String"), IIf(trackStats.Language = "", "", String.Format("({0})", trackStats.Language)), trackStats.Format_Commercial, MI.Get_(StreamKind.Audio, i, "BitRate/String"), MI.Get_(StreamKind.Audio, i, "BitRate_Mode"), MI.Get_(StreamKind.Audio, i, "SamplingRate/String"), MI.Get_(StreamKind.Audio, i, "Channel(s)/String"))
                    wtrace(String.Format("{0} Stream#{1} {2}", source, CStr(i), trackStats.info))
                    trackStatsContainer.Add(trackStats)
                Next
            End If
        Finally
            MI.Close()
            MI = Nothing
        End Try

        Return trackStatsContainer

    End Function

    ''' <summary>
    ''' Reads the menu streams, which hold chapter lists. Each chapter line becomes a
    ''' MediaInfoTextChapterTrack with its start time in seconds and the frame where it starts.
    ''' </summary>
    Public Function GetTextTracks(ByVal source As String) As List(Of MediaInfoTextTrack)
        Dim trackStatsContainer As List(Of MediaInfoTextTrack) = Nothing
        Dim MI As MediaInfo = New MediaInfo
        Dim Version As String = MI.Option_("Info_Version", "0.7.0.0;MediaInfoDLL_Example_MSVB;0.7.0.0")
        Dim Handle As IntPtr = MI.Open(source)

        If trackStatsContainer Is Nothing Then trackStatsContainer = New List(Of MediaInfoTextTrack)
        ' The frame rate of the first video stream is used for every chapter. With no video
        ' stream, Val gives 0, 1/0 becomes infinity, and every frame position comes out as 0.
        Dim framerate As String = String.Format("{0}", Val(MI.Get_(StreamKind.Visual, 0, "FrameRate")))
        Dim trackCount As Integer = MI.Count_Get(StreamKind.Menu)
        Dim arChapitre As String()
        If trackCount > 0 Then

            For i As Integer = 0 To trackCount - 1
                Dim trackStats As MediaInfoTextTrack = New MediaInfoTextTrack
                trackStats.stream = i
                trackStats.id = String.Format("{0}", Val(MI.Get_(StreamKind.Menu, i, "ID")))


                trackStats.StreamKind = MI.Get_(StreamKind.Menu, i, "StreamKind", InfoKind.Text, InfoKind.Name)
                trackStats.StreamKindID = Val(MI.Get_(StreamKind.Menu, i, "StreamKindID", InfoKind.Text, InfoKind.Name))
                trackStats.StreamKindPos = Val(MI.Get_(StreamKind.Menu, i, "StreamKindPos", InfoKind.Text, InfoKind.Name))
                trackStats.StreamOrder = New List(Of String)
                trackStats.StreamOrder.AddRange(MI.Get_(StreamKind.Menu, i, "StreamOrder", InfoKind.Text, InfoKind.Name).Split("-"c))

                trackStats.Inform = MI.Get_(StreamKind.Menu, i, "Inform")
                ' Inform holds one chapter per line, separated by carriage returns.
                arChapitre = trackStats.Inform.Split(vbCr)

                Dim chapterTime As Double = 0.0R
                Dim chapterFramePos As Long = 0
                Dim chapterElement As String()
                For Each chapter As String In arChapitre
                    ' A line like "00:05:12.500 : en:Intro" splits at every colon into hours,
                    ' minutes, seconds, a language part and the title at index 4. Lines with fewer
                    ' parts throw inside the Try and are only traced, so headers and blank lines
                    ' add no chapter.
                    chapterElement = chapter.Split(":")
                    Try
                        chapterTime = (Val(chapterElement(0).Trim) * 60 * 60) + (Val(chapterElement(1).Trim) * 60) + Val(chapterElement(2).Trim)
                        ' The frame position is the time multiplied by the frame rate, rounded up.
                        ' 0*3600 + 5*60 + 12.5 = 312.5 s at 25 frames per second gives 7812.5,
                        ' stored as 7813.
                        chapterFramePos = Math.Ceiling(chapterTime / (1 / Val(framerate)))
                        trackStats.chapter.Add(New MediaInfoTextChapterTrack(chapterTime, chapterElement(4).Trim, chapterFramePos))
                    Catch ex As Exception
                        wtrace("GetTextTracks :: " & ex.Message)
                    End Try
                Next

                trackStatsContainer.Add(trackStats)
            Next
        End If

        MI.Close()
        MI = Nothing

        Return trackStatsContainer

    End Function
    ''' <summary>
    ''' Builds one MediaInfoSubtitleTrack per text stream and traces a summary of each.
    ''' </summary>
    Public Function GetSubtitleTracks(ByVal source As String) As List(Of MediaInfoSubtitleTrack)
        Dim trackStatsContainer As List(Of MediaInfoSubtitleTrack) = Nothing
        Dim MI As MediaInfo = New MediaInfo
        Dim Version As String = MI.Option_("Info_Version", "0.7.0.0;MediaInfoDLL_Example_MSVB;0.7.0.0")
        Dim Handle As IntPtr = MI.Open(source)

        If trackStatsContainer Is Nothing Then trackStatsContainer = New List(Of MediaInfoSubtitleTrack)

        Dim trackCount As Integer = MI.Count_Get(StreamKind.Text)

        If trackCount > 0 Then
            For i As Integer = 0 To trackCount - 1
                Dim trackStats As MediaInfoSubtitleTrack = New MediaInfoSubtitleTrack
                trackStats.stream = i
                trackStats.id = String.Format("{0}", Val(MI.Get_(StreamKind.Text, i, "ID")))
                trackStats.Codec = MI.Get_(StreamKind.Text, i, "Codec/String")
                trackStats.Format = MI.Get_(StreamKind.Text, i, "Format/Info")
                trackStats.LanguageTwoLetter = MI.Get_(StreamKind.Text, i, "Language")
                trackStats.LanguageInfo = MI.Get_(StreamKind.Text, i, "Language_More")

                trackStats.StreamKind = MI.Get_(StreamKind.Text, i, "StreamKind", InfoKind.Text, InfoKind.Name)
                trackStats.StreamKindID = Val(MI.Get_(StreamKind.Text, i, "StreamKindID", InfoKind.Text, InfoKind.Name))
                trackStats.StreamKindPos = Val(MI.Get_(StreamKind.Text, i, "StreamKindPos", InfoKind.Text, InfoKind.Name))
                trackStats.StreamOrder = New List(Of String)
                trackStats.StreamOrder.AddRange(MI.Get_(StreamKind.Text, i, "StreamOrder", InfoKind.Text, InfoKind.Name).Split("-"c))

                ' The two-letter language is added in parentheses only when it is not blank.
                If trackStats.LanguageTwoLetter.Trim <> "" Then
                    trackStats.info = String.Format("{0} {1} {2} ({3})", MI.Get_(StreamKind.Text, i, "ID/String"), trackStats.Codec, trackStats.Format, trackStats.LanguageTwoLetter)
                Else
                    trackStats.info = String.Format("{0} {1} {2}", MI.Get_(StreamKind.Text, i, "ID/String"), trackStats.Codec, trackStats.Format)
                End If

                wtrace(String.Format("{0} Stream#{1} {2}", source, CStr(i), trackStats.info))
                trackStatsContainer.Add(trackStats)
            Next
        End If

        MI.Close()
        MI = Nothing

        Return trackStatsContainer

    End Function

End Module

' Turns a video or image file into a thumbnail Bitmap drawn on a black canvas. grab asks the
' DirectShow media detector for a frame at a given time. It falls back to MakePicFFmpeg, which
' runs ffmpeg to write one JPEG to the temp folder and loads it, when the detector throws, reports
' an unsupported format block or returns no bitmap bytes. MakepicSG and MakepicSG_Version0 build a
' filter graph by hand around a one-shot sample grabber, seek one percent into the file, copy the
' grabbed RGB24 buffer into a bitmap and use ffmpeg if anything throws. loadpicture and
' load_picture fit still images into fixed canvases, keeping their proportions. Aspect ratios come
' from the stream's format block when it has one, otherwise from mediainfotools, and otherwise
' from pixel dimensions.
#Region "Imports"

Imports DirectShowLib
Imports System.Runtime.InteropServices
Imports DirectShowLib.DES

#End Region
''' <summary>
'''
''' http://www.codeproject.com/Articles/12371/An-Efficient-and-Accurate-Video-Frame-Extractor-Onc
'''
'''
''' </summary>

Public Module framegrabber


    ''' <summary>
    ''' MediaDet Interface Implements helper functions for 
    ''' pre-processing a file before inserting it on the timeline.
    ''' </summary>
    ''' <param name="source">Video file</param>
    ''' <param name="width_max">Width of the picture</param>
    ''' <param name="height_max">Height of the picture</param>
    ''' <param name="frame">Position in seconds</param>
    ''' <returns>Bitmap</returns>
    Public Function grab(ByVal source As String, _
                         Optional ByVal width_max As Integer = 720, Optional ByVal height_max As Integer = 576, Optional ByVal frame As Double = 1.0) As Bitmap
        ' grab returns a width_max x height_max canvas with the frame at `frame` seconds drawn
        ' full width and centred vertically. aspect_ratio sets the drawn height. It comes from
        ' mediainfotools when source exists on disk, otherwise from pixel width divided by height.
        Dim aspect_ratio As Double

        ' Byte count reported by the size-only GetBitmapBits call. Zero sends grab to the ffmpeg
        ' path instead of copying pixels.
        Dim buffer As Integer
        Dim lHr As Integer
        Dim Pic As Bitmap = Nothing


        ' Multiplied by width to get the unpadded row length of the 24-bit DIB returned by the
        ' detector.
        Const BytesPerPixel As Integer = 3 ' 24 bit


        Dim mdc As IMediaDet = New MediaDet
        Dim ammedia = New AMMediaType()

        ' Every exception in this block is logged and replaced by the ffmpeg picture, so grab
        ' returns whatever MakePicFFmpeg returns, which can be Nothing.
        Try
            Dim frame_rate As Double
            Dim number_frames As Integer
            Dim height, width As Integer
            Dim length As Double

            Dim Length2 As Integer
            Dim current_stream As Integer
            Dim media As AMMediaType
            Dim stream_type As New Guid

            Dim FormatObject As Object


            ' All detector calls below go through this instance.
            Dim media_Det As IMediaDet
            media_Det = New MediaDet
            ' Opening the file must come first. ThrowExceptionForHR turns a failing HRESULT into
            ' an exception, which lands in the ffmpeg fallback.
            lHr = media_Det.put_Filename(source)
            DsError.ThrowExceptionForHR(lHr)

            ' Starting at stream 0 with an empty type guarantees the loop body runs at least once
            ' whenever the file has any output stream.
            current_stream = 0
            stream_type = Guid.Empty

            media_Det.get_OutputStreams(Length2)

            ' Selects streams in order until the selected one reports the video major type or all
            ' have been tried. For streams audio(0), video(1): the first pass selects 0 and reads
            ' audio, the second selects 1 and reads video, and the loop exits with stream 1
            ' current. With no video stream, the last stream stays selected.
            While (stream_type.ToString() <> MediaType.Video.ToString And current_stream < Length2)
                media_Det.put_CurrentStream(current_stream)
                current_stream = current_stream + 1
                Call media_Det.get_StreamType(stream_type)
            End While

            ' Get Frame Rate
            media_Det.get_FrameRate(frame_rate)

            ' A zero rate from the detector is replaced by the container's FrameRate field. Val
            ' reads the leading number, so "25.000" gives 25 and non-numeric text gives 0.
            If frame_rate = 0 Then
                frame_rate = Val(mediainfotools.getmediainfofile(source, "FrameRate", StreamKind.Visual))
            End If

            ' Reads the format block of the stream left current by the loop above.
            media = New AMMediaType()
            media_Det.get_StreamMediaType(media)
            Dim format_type As Guid = media.formatType
            ' VideoInfo and VideoInfo2 both carry a BmiHeader. FormatObject is typed Object, so
            ' BmiHeader is read late-bound and the same code serves either structure.
            If format_type = FormatType.VideoInfo Then
                FormatObject = Marshal.PtrToStructure(media.formatPtr, GetType(VideoInfoHeader))
                height = FormatObject.BmiHeader.Height
                width = FormatObject.BmiHeader.Width
            ElseIf format_type = FormatType.VideoInfo2 Then
                FormatObject = Marshal.PtrToStructure(media.formatPtr, GetType(VideoInfoHeader2))
                height = FormatObject.BmiHeader.Height
                width = FormatObject.BmiHeader.Width
            Else
                ' Any other format type returns the ffmpeg picture at once and skips the detector
                ' path entirely.
                FormatObject = Marshal.PtrToStructure(media.formatPtr, GetType(WaveFormatEx))
                ' return unknown format.
                Return MakePicFFmpeg(source, frame, width_max, height_max)
            End If

            ' PtrToStructure made a managed copy, so FormatObject stays usable for Marshal.SizeOf
            ' after the native block is freed here.
            DsUtils.FreeAMMediaType(media)
            media = Nothing


            ' Header dimensions of zero are filled from the container metadata. CInt(Val(...))
            ' yields 0 if that text is not numeric either.
            If width = 0 Then width = CInt(Val(mediainfotools.getmediainfofile(source, "Width", StreamKind.Visual)))
            If height = 0 Then height = CInt(Val(mediainfotools.getmediainfofile(source, "Height", StreamKind.Visual)))

            Call media_Det.get_StreamLength(length)
            number_frames = frame_rate * length


            ' get aspect_ratio from media info
            If System.IO.File.Exists(source) Then
                ' Val of the AspectRatio text gives, for example, 1.778 for a 16:9 stream.
                aspect_ratio = Val(mediainfotools.getmediainfofile(source, "AspectRatio", StreamKind.Visual))
            Else
                ' Pixel ratio, for example 720 / 576 = 1.25.
                aspect_ratio = width / height
            End If

            ' Passing a null buffer asks the detector only for the byte count needed for this
            ' frame at this size. That count covers a bitmap info header followed by the pixel
            ' bits.
            Call media_Det.GetBitmapBits(frame, buffer, IntPtr.Zero, width, height)
            ' Canvas that grab returns; the decoded frame is drawn into it further down.
            Pic = New Bitmap(width_max, height_max)

            If buffer <> 0 Then


                ' Unmanaged buffer sized from the first call. The second call with the same frame,
                ' width and height fills it with the header and pixels.
                Dim tempBuffer As IntPtr = Marshal.AllocHGlobal(buffer)
                Call media_Det.GetBitmapBits(frame, buffer, tempBuffer, width, height)

                ' Create Bitmap
                Dim bmpImage As New Bitmap(width, height, Imaging.PixelFormat.Format24bppRgb)
                ' LockBits exposes the bitmap's pixel memory so the DIB bytes can be copied
                ' straight in.
                Dim bmpData As System.Drawing.Imaging.BitmapData = bmpImage.LockBits(New Rectangle(0, 0, width, height), System.Drawing.Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
                Dim bmpPtr As IntPtr = bmpData.Scan0

                Dim ptrDifference As Integer
                ' Image is flipped vertically
                Dim dwords As Byte()
                ' For 24-bit rows the padding to a 4-byte boundary equals width Mod 4, because
                ' 3·width ≡ −width (mod 4). Width 721 gives 2163 + 1 = 2164 = 4·541, and width 720
                ' gives 2160 with no padding.
                Dim Stride As Integer = width * BytesPerPixel + width Mod 4 ' Must be a multiple of 4
                ReDim dwords(Stride * height - 1)
                ' The detector buffer starts with the bitmap info header. Its managed size is the
                ' number of bytes skipped to reach the first pixel row.
                ptrDifference = Marshal.SizeOf(FormatObject.BmiHeader)
                Dim tmp As IntPtr = New IntPtr(tempBuffer.ToInt64() + ptrDifference)

                ' Copies only the pixel part (buffer minus header) through a managed array into
                ' the bitmap. This relies on GDI+ 24bpp rows using the same 4-byte padding as the
                ' DIB.
                Marshal.Copy(tmp, dwords, 0, buffer - ptrDifference)
                Marshal.Copy(dwords, 0, bmpPtr, buffer - ptrDifference)
                bmpImage.UnlockBits(bmpData)
                ' DIB rows are stored bottom-up, so a vertical flip makes the image upright.
                bmpImage.RotateFlip(RotateFlipType.RotateNoneFlipY)

                ' The bytes now live in bmpImage, so the unmanaged buffer can be released.
                Marshal.FreeHGlobal(tempBuffer)

                Dim g As System.Drawing.Graphics
                g = Graphics.FromImage(Pic)
                g.Clear(Color.Black)
                ' Draws at full canvas width with height Width / aspect_ratio, centred vertically
                ' over the black clear. On 720x576 with 16:9, the height is 405 and the top offset
                ' is (576 − 405) / 2 = 85.5, leaving black bars above and below.
                g.DrawImage(bmpImage, 0, CSng((Pic.Height - (CInt(Pic.Width / aspect_ratio))) / 2), Pic.Width, CSng(Pic.Width / aspect_ratio))

            Else
                ' No bytes from the detector, so the frame comes from ffmpeg at the requested
                ' size.
                Pic = MakePicFFmpeg(source, frame, width_max, height_max)
            End If

        Catch ex As Exception
            ' routine.wtrace logs the message before the fallback replaces Pic.
            routine.wtrace(String.Format("Exception Grap() = {0}", ex.Message))
            ' Some strange error happened.
            Pic = MakePicFFmpeg(source, frame, width_max, height_max)
        Finally
        End Try

        ' Either the letterboxed detector frame or the bitmap produced by ffmpeg.
        Return Pic
    End Function

    ''' <summary>
    ''' MakePicFFmpeg
    ''' </summary>
    ''' <param name="source">Filename</param>
    ''' <param name="seconds">Sec</param>
    ''' <param name="w">Default:720</param>
    ''' <param name="h">Default:576</param>
    ''' <returns>Bitmap</returns>
    Public Function MakePicFFmpeg(ByVal source As String, Optional ByVal seconds As Double = 0, _
    Optional ByVal w As Integer = 720, Optional ByVal h As Integer = 576) As Bitmap
        ' MakePicFFmpeg runs ffmpeg synchronously to write one JPEG frame into the temp directory,
        ' then returns a copy of it. It returns Nothing when the file is missing or empty, or when
        ' loading it throws.
        Dim bSD As System.Drawing.Bitmap = Nothing
        Dim bmNew As System.Drawing.Bitmap
        Dim g As System.Drawing.Graphics
        ' Holds the seek option placed before -i, so ffmpeg seeks in the input before decoding.
        ' With seconds = 0 it stays empty and the first frame is taken.
        Dim sInfile As String = ""
        Dim ssize As String = ""
        Dim objFso As System.IO.FileInfo

        If seconds <> 0 Then
            sInfile = String.Format(" -ss {0}", routine.sec2timestr(seconds))
        End If

        ' Scale the picture unless a size of -1 is given
        If Not (h = -1) And Not (w = -1) Then
            ' Forces exactly w x h without keeping the aspect ratio; the defaults give
            ' scale=720:576. Passing -1 for either w or h leaves the native size.
            ssize = String.Format(" -vf scale={0}:{1}", w, h)
        End If

        ' Shell with Wait = True blocks until ffmpeg exits. -y overwrites any previous image.jpg,
        ' -vframes 1 stops after one frame and -f mjpeg writes JPEG data. Every call uses the same
        ' output name in the temp directory.
        Shell(routine.quote(routine.get_ffmpeg()) & sInfile & " -y -i " & routine.quote(source) & ssize & " -vframes 1 -f mjpeg " & routine.quote(routine.GetTempDir_Windows() & "image" & ".jpg"), IIf(Debugger.IsAttached, AppWinStyle.Hide, AppWinStyle.Hide), True)


        ' Stays Nothing unless a non-empty JPEG is loaded below.
        bmNew = Nothing
        objFso = New System.IO.FileInfo(routine.GetTempDir_Windows() & "image" & ".jpg")
        Try
            ' A zero-length file means ffmpeg produced nothing, so nothing is loaded and Nothing
            ' is returned.
            If System.IO.File.Exists(routine.GetTempDir_Windows() & "image" & ".jpg") = True And (New System.IO.FileInfo(routine.GetTempDir_Windows() & "image" & ".jpg")).Length > 0 Then


                ' Image.FromFile keeps the file open while the image lives, so the pixels are
                ' copied into a separate bitmap before the file is deleted.
                bSD = System.Drawing.Image.FromFile(routine.GetTempDir_Windows() & "image" & ".jpg")

                bmNew = New System.Drawing.Bitmap(bSD.Width, bSD.Height)
                g = Graphics.FromImage(bmNew)
                ' Draws the loaded JPEG at the origin of an independent bitmap of the same pixel
                ' size.
                g.DrawImage(bSD, New PointF(0.0!, 0.0!))

                g.Dispose()
                g = Nothing
                ' Disposing the loaded image releases the file handle, which the Delete call below
                ' needs.
                bSD.Dispose()
                bSD = Nothing
                ' Removes the temp JPEG so a later call cannot pick up a stale frame.
                objFso.Delete()

            End If


        Catch ex As Exception

            ' Errors are only logged, and bmNew is returned as it stands.
            routine.wtrace(ex.Message)
        End Try


        ' A bitmap not tied to any file, or Nothing.
        Return bmNew

    End Function

    ''' <summary>
    ''' loadpicture letterboxes the image file `source` into a 720x576 black canvas. The ratio comes
    ''' from the media file `filename` when one is named, otherwise from the image itself.
    ''' </summary>
    Function loadpicture(ByVal filename As String, ByVal source As String) As Bitmap
        Dim aspect_ratio As Double
        Dim Pic As Bitmap
        Pic = New Bitmap(720, 576)
        ' FromFile holds the image file until the Dispose call after drawing.
        Dim source_image As Bitmap = DirectCast(Bitmap.FromFile(source), Bitmap)

        ' An empty filename means a standalone picture with no video to take metadata from.
        If filename <> "" Then
            aspect_ratio = Val(mediainfotools.getmediainfofile(filename, "AspectRatio", StreamKind.Visual))
        Else
            aspect_ratio = source_image.Width / source_image.Height ' new picture
        End If

        ' A missing or non-numeric AspectRatio becomes 0 through Val and is replaced by the
        ' image's own ratio.
        If aspect_ratio = 0 Then aspect_ratio = source_image.Width / source_image.Height

        Dim g = Graphics.FromImage(Pic)
        g.Clear(Color.Black)
        ' An 800x600 image with no filename gives a ratio of 1.333, a drawn height of 540 and a
        ' top offset of (576 − 540) / 2 = 18.
        g.DrawImage(source_image, 0, CSng((Pic.Height - (CInt(Pic.Width / aspect_ratio))) / 2), Pic.Width, CSng(Pic.Width / aspect_ratio))
        source_image.Dispose()

        Return Pic
    End Function

    ''' <summary>
    ''' OpenVideoStream opens videofile in a new media detector and looks for a video stream. It
    ''' returns True and hands back, by reference, the detector and that stream's media type for the
    ''' first stream whose major type is video.
    ''' </summary>
    Function OpenVideoStream(ByVal videofile As String, ByRef mdc As IMediaDet, ByRef ammedia As AMMediaType) As Boolean
        ' Generic open function
        Dim _mdc As IMediaDet = New MediaDet
        Dim hr As Int32
        hr = _mdc.put_Filename(videofile)

        ' Check if the file contains a mediastream of type video
        ' Assume first video stream is the one we need
        Dim length As Integer
        hr = _mdc.get_OutputStreams(length)
        ' Streams are tried in index order, so the first video stream wins even if later ones
        ' exist.
        For i As Integer = 0 To length - 1
            hr = _mdc.put_CurrentStream(i)
            Dim am As New AMMediaType
            hr = _mdc.get_StreamMediaType(am)
            ' Returning here leaves the detector's current stream set to the video stream found.
            If am.majorType.Equals(MediaType.Video) Then
                mdc = _mdc
                ammedia = am
                Return True
            Else
                If am.majorType.Equals(MediaType.Audio) Then
                End If
            End If
        Next
        ' With no video stream, mdc is Nothing and ammedia is a fresh, empty media type, never a
        ' previous value.
        mdc = Nothing
        ammedia = New AMMediaType
        Return False

    End Function

    ''' <summary>
    ''' MPEG-2 video format block
    ''' </summary>
    Public Structure MPEG2VideoInfo
        ''' <summary>
        ''' Read with Marshal.PtrToStructure from an Mpeg2Video format block; MakepicSG uses only
        ''' hdr, for the picture aspect ratio and frame duration.
        ''' </summary>
        Dim hdr As VideoInfoHeader2
        Dim dwStartTimeCode As UInt32
        Dim cbSequenceHeader As UInt32
        Dim dwProfile As UInt32
        Dim dwLevel As UInt32
        Dim dwFlags As UInt32
        Dim dwSequenceHeader As IntPtr
    End Structure

    ''' <summary>
    ''' MakepicSG wires source, splitter, decoder, an intermediate filter, the sample grabber and a
    ''' null renderer into one graph. It runs the graph to a frame one percent into the file and
    ''' letterboxes that frame into a 232x165 bitmap. duree receives the graph duration in seconds.
    ''' </summary>
    Function MakepicSG(ByVal source As String, Optional ByRef duree As Double = 0) As Bitmap

        Dim FilterGraph As IFilterGraph2
        Dim mediaControl As IMediaControl = Nothing

        Dim posStream As IMediaPosition

        Dim CaptureGraphBuilder As ICaptureGraphBuilder2
        Dim hr As Integer
        Dim evCode As EventCode = 0


        ' -------------------
        Dim ImageHeight As Integer
        Dim ImageWidth As Integer
        Dim Pic As Bitmap

        ' Fixed thumbnail size; the frame is scaled to this width and centred vertically.
        ImageWidth = 232
        ImageHeight = 165
        Pic = New Bitmap(ImageWidth, ImageHeight)

        ' Create The Graph Builder

        FilterGraph = DirectCast(New FilterGraph(), IFilterGraph2)
        CaptureGraphBuilder = DirectCast(New CaptureGraphBuilder2(), ICaptureGraphBuilder2)
        hr = CaptureGraphBuilder.SetFiltergraph(DirectCast(FilterGraph, IGraphBuilder))

        ' mediaControl is reassigned from FilterGraph itself before Run, so Run acts on the graph
        ' that holds the filters.
        mediaControl = DirectCast(New FilterGraph(), IMediaControl)
        Dim mediaEvent As IMediaEvent = DirectCast(FilterGraph, IMediaEvent)
        Dim videoWnd As IVideoWindow = DirectCast(FilterGraph, IVideoWindow)

        posStream = DirectCast(FilterGraph, IMediaPosition)

        ' Filters start as Nothing, and the Finally block passes every one of them to
        ' DShow.ReleaseObjet, whether or not it was created.
        Dim fileSourceFilter As IBaseFilter = Nothing
        Dim splitterFilter As IBaseFilter = Nothing

        Dim videoDecoder As IBaseFilter = Nothing


        ' Replaced by a grabber added through FilterGraphTools when the sample grabber CLSID is
        ' installed.
        Dim SampleGrabber As ISampleGrabber = DirectCast(New SampleGrabber, ISampleGrabber)
        Dim nullRenderer As IBaseFilter = Nothing
        Dim CSC As IBaseFilter = Nothing

        ' Directshow
        Dim CLSID_GuidFileSource As Guid = New Guid("{E436EBB5-524F-11CE-9F53-0020AF0BA770}") ' File Source (Async.)
        Dim CLSID_GuidSplitter As Guid = New Guid("{171252A0-8820-4AFE-9DF8-5C92B2D66B04}")
        Dim CLSID_GuidLavfSplitterSource As Guid = New Guid("{B98D13E7-55DB-4385-A33D-09FD1BA26338}") ' LAV Splitter Source
        Dim CLSID_GuidLAVVideo As Guid = New Guid("{EE30215D-164F-4A92-A4EB-9D4C13390F9F}") ' LAV Video Decoder
        Dim CLSID_GuidCSG As Guid = New Guid("{04FE9017-F873-410E-871E-AB91661A4EF7}")
        Dim CLSID_GuidSampleGrabber As Guid = New Guid("{C1F400A0-3F08-11D3-9F0B-006008039E37}") ' sample grabber
        Dim nullrnd As Guid = New Guid("{C1F400A4-3F08-11D3-9F0B-006008039E37}")
        Dim CLSID_smartTeeFilter As Guid = New Guid("{CC58E280-8AA1-11D1-B3F1-00AA003761C5}") ' smart tee filter

        ' Any exception below leads to a 720x576 ffmpeg frame taken at second 0 instead of the
        ' grabbed one.
        Try

            Dim duration As Double
            Dim aspect_ratio As Double
            Dim frameDuration As Double
            Dim verticalScan As Integer

            ' Source
            If (FilterGraphTools.IsThisComObjectInstalled(CLSID_GuidLavfSplitterSource) = True) _
                And splitterFilter Is Nothing Then
                ' Release and make it again
                DShow.ReleaseObjet(fileSourceFilter)
                ' Add 
                fileSourceFilter = FilterGraphTools.AddFilterFromClsid(FilterGraph, CLSID_GuidLavfSplitterSource, "LAV Splitter Source")
                ' When this source filter is installed it both reads and splits the file, so it is
                ' stored in fileSourceFilter and splitterFilter stays Nothing. Load opens source
                ' and a failing HRESULT throws.
                Dim fsc As IFileSourceFilter = DirectCast(fileSourceFilter, IFileSourceFilter)
                hr = fsc.Load(source, Nothing)
                DsError.ThrowExceptionForHR(hr)
            End If

            ' The async file source is used only if the first branch did not set fileSourceFilter.
            ' It needs a separate splitter after it.
            If (FilterGraphTools.IsThisComObjectInstalled(CLSID_GuidFileSource) = True) _
                And fileSourceFilter Is Nothing Then
                fileSourceFilter = FilterGraphTools.AddFilterFromClsid(FilterGraph, CLSID_GuidFileSource, "FileSource")
                Dim fileSource As IFileSourceFilter = DirectCast(fileSourceFilter, IFileSourceFilter)
                hr = fileSource.Load(source, Nothing)
                DsError.ThrowExceptionForHR(hr)

                ' Add a splitter that fits the output pin of the file source
                Dim outputPins As New System.Collections.Generic.List(Of IPin)
                outputPins = FilterGraphTools.ListPin_list(fileSourceFilter, PinDirection.Output)
                ' FilterGraphTools picks a splitter from the legacy filter category using the name
                ' of the source's first output pin; that splitter is added and then connected to
                ' the source.
                splitterFilter = FilterGraphTools.AddFilterByName(FilterGraph, FilterCategory.LegacyAmFilterCategory, FilterGraphTools.FindFilter_media(fileSourceFilter, FilterGraphTools.GetPinName(outputPins(0))))
                FilterGraph.Connect(DsFindPin.ByDirection(fileSourceFilter, PinDirection.Output, 0), _
                                    DsFindPin.ByDirection(splitterFilter, PinDirection.Input, 0))
            End If

            ' Get Video Stream Dimension and AspectRatio
            Dim strmSelect As IAMStreamSelect = DirectCast(IIf(splitterFilter Is Nothing, fileSourceFilter, splitterFilter), IAMStreamSelect)
            ' Stream information comes from the splitter when present, otherwise from the source.
            ' A filter without IAMStreamSelect makes DirectCast throw, which sends the call to the
            ' ffmpeg fallback.
            hr = strmSelect.Count(verticalScan)

            Dim mt As New AMMediaType
            hr = strmSelect.Info(0, mt, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            ' Only the Mpeg2Video case assigns aspect_ratio; for every other format type it stays
            ' 0 and is filled after the frame is grabbed.
            Select Case mt.formatType
                Case FormatType.VideoInfo
                    Dim videoInfo As VideoInfoHeader = Marshal.PtrToStructure(mt.formatPtr, GetType(VideoInfoHeader))

                Case FormatType.Mpeg2Video
                    Dim mpeg2Info As MPEG2VideoInfo = CType(Marshal.PtrToStructure(mt.formatPtr, GetType(MPEG2VideoInfo)), MPEG2VideoInfo)
                    ' Width, height, aspect ratio
                    Dim w As Integer = mpeg2Info.hdr.PictAspectRatioX
                    Dim h As Integer = mpeg2Info.hdr.PictAspectRatioY
                    ' A picture aspect of 16 by 9 gives 1.778 here; VB's / on integers yields a
                    ' Double.
                    aspect_ratio = CDbl(w / h)
                    ' Average Time per Frame (ATPF)
                    frameDuration = mpeg2Info.hdr.AvgTimePerFrame

                Case FormatType.MpegStreams
                    ' MpegStreams format type


                Case FormatType.MpegVideo
                    Dim mpegInfo As VideoInfoHeader = CType(Marshal.PtrToStructure(mt.formatPtr, GetType(VideoInfoHeader)), VideoInfoHeader)

            End Select
            If mt.majorType = MediaType.Video Then
            End If


            ' Each optional filter is added only when its CLSID is registered; otherwise its
            ' variable keeps the value it had.
            If FilterGraphTools.IsThisComObjectInstalled(CLSID_GuidLAVVideo) Then
                videoDecoder = FilterGraphTools.AddFilterFromClsid(FilterGraph, CLSID_GuidLAVVideo, "LAV Video Decoder")
            End If
            If FilterGraphTools.IsThisComObjectInstalled(CLSID_GuidSampleGrabber) Then
                SampleGrabber = DirectCast(FilterGraphTools.AddFilterFromClsid(FilterGraph, CLSID_GuidSampleGrabber, "SampleGrabber"), ISampleGrabber)

                ' Buffering keeps a copy of the last sample, so GetCurrentBuffer can still read it
                ' after the graph has stopped.
                hr = SampleGrabber.SetBufferSamples(True)
                DsError.ThrowExceptionForHR(hr)

                ' One-shot mode stops the stream after the first sample reaches the grabber, which
                ' is what lets the wait below return.
                hr = SampleGrabber.SetOneShot(True)
                DsError.ThrowExceptionForHR(hr)
            End If

            If FilterGraphTools.IsThisComObjectInstalled(nullrnd) Then
                nullRenderer = FilterGraphTools.AddFilterFromClsid(FilterGraph, nullrnd, "Null Renderer")
            End If

            If FilterGraphTools.IsThisComObjectInstalled(CLSID_smartTeeFilter) Then
                ' Filter placed between the decoder and the grabber in the connection chain below.
                CSC = FilterGraphTools.AddFilterFromClsid(FilterGraph, CLSID_smartTeeFilter, "Smart Tee")
            End If


            ' Set the media type of ISampleGrabber
            Dim sampleGrabberMediaType As New AMMediaType
            ' A partial RGB24 video type with no format block makes the grabber accept only 24-bit
            ' RGB and leaves the frame size to negotiation. That matches the Format24bppRgb bitmap
            ' and the 3 bytes per pixel used in the copy.
            sampleGrabberMediaType.majorType = MediaType.Video
            sampleGrabberMediaType.subType = MediaSubType.RGB24
            sampleGrabberMediaType.formatType = FormatType.VideoInfo
            sampleGrabberMediaType.formatPtr = IntPtr.Zero
            hr = SampleGrabber.SetMediaType(sampleGrabberMediaType)
            DsError.ThrowExceptionForHR(hr)

            DsUtils.FreeAMMediaType(sampleGrabberMediaType)

            ' Connect Filters
            Call FilterGraphTools.ListPin(fileSourceFilter)
            Call FilterGraphTools.ListPin(videoDecoder)

            Call FilterGraphTools.ListPin(DirectCast(SampleGrabber, IBaseFilter))

            ' Chain built in order: first output pin of the splitter (or of the source) → decoder
            ' → intermediate filter → grabber → null renderer. Each Connect may insert extra
            ' filters if the pins cannot connect directly.
            FilterGraph.Connect(DsFindPin.ByDirection(DirectCast(IIf(splitterFilter Is Nothing, fileSourceFilter, splitterFilter), IBaseFilter), PinDirection.Output, 0), _
                                DsFindPin.ByDirection(videoDecoder, PinDirection.Input, 0))

            FilterGraph.Connect(DsFindPin.ByDirection(videoDecoder, PinDirection.Output, 0), _
                                DsFindPin.ByDirection(CSC, PinDirection.Input, 0))

            FilterGraph.Connect(DsFindPin.ByDirection(CSC, PinDirection.Output, 0), _
                                DsFindPin.ByDirection(DirectCast(SampleGrabber, IBaseFilter), PinDirection.Input, 0))

            FilterGraph.Connect(DsFindPin.ByDirection(DirectCast(SampleGrabber, IBaseFilter), PinDirection.Output, 0), _
                                DsFindPin.ByDirection(nullRenderer, PinDirection.Input, 0))

            ' These casts all come from the same FilterGraph, so control, events and position
            ' refer to the graph that was just built.
            mediaControl = DirectCast(FilterGraph, IMediaControl)
            mediaEvent = DirectCast(FilterGraph, IMediaEvent)
            posStream = DirectCast(FilterGraph, IMediaPosition)
            FilterGraphTools.listfilter(FilterGraph)


            ' IMediaPosition durations are in seconds; the value is used for the seek below and is
            ' also returned through duree.
            posStream.get_Duration(duration)
            ' The graph must be running before the seek. A failed Run throws and ends in the
            ' ffmpeg fallback.
            hr = mediaControl.Run()
            DsError.ThrowExceptionForHR(hr)
            hr = posStream.put_StopTime(0)
            ' Seeks to one percent of the duration, for example 36 seconds into a 3600-second
            ' file, to avoid a black first frame.
            hr = posStream.put_CurrentPosition(duration * 0.01)

            ' Callers passing a variable get the duration back even though it plays no part in the
            ' bitmap.
            duree = duration

            ' A timeout of -1 waits with no limit until the graph signals completion, which the
            ' one-shot grabber triggers after its sample.
            mediaEvent.WaitForCompletion(-1, evCode)


            sampleGrabberMediaType = New AMMediaType()
            ' The negotiated type gives the real frame size. Anything other than VideoInfo with a
            ' format block cannot be read here and throws.
            hr = SampleGrabber.GetConnectedMediaType(sampleGrabberMediaType)
            DsError.ThrowExceptionForHR(hr)

            If (sampleGrabberMediaType.formatType <> FormatType.VideoInfo) Or _
               (sampleGrabberMediaType.formatPtr = IntPtr.Zero) Then
                Throw New NotSupportedException("Unknown Grabber Media Format")
            End If

            ' Grab the size info
            Dim grabberHeader As VideoInfoHeader = Marshal.PtrToStructure(sampleGrabberMediaType.formatPtr, GetType(VideoInfoHeader))
            ' The grabber buffer holds only pixel rows, unlike the detector buffer in grab, so
            ' nothing is skipped.
            Dim offset As Integer = 0
            Dim length As Integer = grabberHeader.BmiHeader.Height
            Dim width = grabberHeader.BmiHeader.Width

            ' The header copy is already in grabberHeader, so the native format block can be
            ' released now.
            Marshal.FreeCoTaskMem(sampleGrabberMediaType.formatPtr)
            sampleGrabberMediaType.formatPtr = IntPtr.Zero

            ' Create Bitmap
            Dim bmpImage As New Bitmap(width, length, Imaging.PixelFormat.Format24bppRgb)
            Dim bmpData As System.Drawing.Imaging.BitmapData = bmpImage.LockBits(New Rectangle(0, 0, width, length), System.Drawing.Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
            Dim bmpPtr As IntPtr = bmpData.Scan0

            Dim bufferSize As Integer = 0
            ' First call with a null pointer reports the sample size; the second, after
            ' allocation, copies the sample in.
            hr = SampleGrabber.GetCurrentBuffer(bufferSize, IntPtr.Zero)
            DsError.ThrowExceptionForHR(hr)

            Dim tmpBuffer As IntPtr = Marshal.AllocHGlobal(bufferSize)
            hr = SampleGrabber.GetCurrentBuffer(bufferSize, tmpBuffer)
            DsError.ThrowExceptionForHR(hr)

            Dim tmp As IntPtr = New IntPtr(tmpBuffer.ToInt64() + offset)
            ' Image is flipped vertically
            Dim dwords As Byte()
            ' Same alignment rule as in grab: width 721 → 2163 + 1 = 2164 bytes per row.
            Dim Stride As Integer = width * 3 + width Mod 4 ' Must be a multiple of 4
            ReDim dwords(Stride * length - 1)

            Marshal.Copy(tmp, dwords, 0, bufferSize - offset)
            ' Copies the sample bytes into the locked bitmap; the grabbed RGB24 rows are
            ' bottom-up, so the flip that follows makes the image upright.
            Marshal.Copy(dwords, 0, bmpPtr, bufferSize - offset)
            bmpImage.UnlockBits(bmpData)
            bmpImage.RotateFlip(RotateFlipType.RotateNoneFlipY)

            Marshal.FreeHGlobal(tmpBuffer)


            ' Formats other than Mpeg2Video left the ratio at 0, so it is filled from container
            ' metadata or from the grabbed pixel size.
            If aspect_ratio = 0 Then
                ' get aspect_ratio from media info
                If System.IO.File.Exists(source) Then
                    aspect_ratio = Val(mediainfotools.getmediainfofile(source, "AspectRatio", StreamKind.Visual))
                Else
                    aspect_ratio = width / length
                End If
            End If

            Dim g = Graphics.FromImage(Pic)
            g.Clear(Color.Black)
            ' On the 232x165 canvas a 16:9 frame has a drawn height of 232·9/16 = 130.5, and the
            ' offset (165 − 130) / 2 = 17.5 centres it. A 4:3 frame would be 174 high, giving an
            ' offset of −4.5, so its top and bottom are cropped.
            g.DrawImage(bmpImage, 0, CSng((Pic.Height - (CInt(Pic.Width / aspect_ratio))) / 2), Pic.Width, CSng(Pic.Width / aspect_ratio))
            g.Dispose()
            g = Nothing
            bmpImage.Dispose()
            bmpImage = Nothing




        Catch ex As Exception
            ' The canvas is cleared before being replaced. The returned bitmap is then the 720x576
            ' ffmpeg result, which may be Nothing.
            Dim g = Graphics.FromImage(Pic)
            g.Clear(Color.Black)
            g.Dispose()
            g = Nothing

            ' ffmpeg is asked for second 0 here, not the one-percent position used by the graph.
            Pic = MakePicFFmpeg(source, 0, 720, 576)


        Finally

            ' Release and remove everything
            DShow.ReleaseObjet(fileSourceFilter)
            DShow.ReleaseObjet(splitterFilter)
            DShow.ReleaseObjet(videoDecoder)
            DShow.ReleaseObjet(SampleGrabber)
            DShow.ReleaseObjet(nullRenderer)
            DShow.ReleaseObjet(CSC)

            ' Interfaces cast from the graph are released before the graph object itself, which
            ' goes last.
            DShow.ReleaseObjet(videoWnd)
            DShow.ReleaseObjet(mediaEvent)
            DShow.ReleaseObjet(mediaControl)
            DShow.ReleaseObjet(posStream)
            DShow.ReleaseObjet(CaptureGraphBuilder)

            ' Setting the local to Nothing drops the last managed reference held by this method.
            DShow.ReleaseObjet(FilterGraph)
            FilterGraph = Nothing
        End Try
        Return Pic


    End Function

    ''' <summary>
    ''' MakepicSG_Version0 builds a similar graph, but sends the grabber's output to a windowless
    ''' video renderer clipped to Form1.PictureBox1. Audio is routed to an audio renderer, and the
    ''' end of playback is found by polling graph events. The frame is letterboxed into a 180x144
    ''' bitmap, with ffmpeg as the fallback on any exception.
    ''' </summary>
    Function MakepicSG_Version0(ByVal source As String) As Bitmap

        Dim FilterGraph As IFilterGraph2
        Dim mediaControl As IMediaControl = Nothing

        Dim posStream As IMediaPosition

        Dim CaptureGraphBuilder As ICaptureGraphBuilder2
        Dim hr As Integer
        Dim evCode As EventCode = 0


        ' -------------------
        Dim ImageHeight As Integer
        Dim ImageWidth As Integer
        Dim Pic As Bitmap

        ' Thumbnail size for this variant.
        ImageWidth = 180
        ImageHeight = 144
        Pic = New Bitmap(ImageWidth, ImageHeight)

        ' Create The Graph Builder

        FilterGraph = DirectCast(New FilterGraph(), IFilterGraph2)
        CaptureGraphBuilder = DirectCast(New CaptureGraphBuilder2(), ICaptureGraphBuilder2)
        hr = CaptureGraphBuilder.SetFiltergraph(DirectCast(FilterGraph, IGraphBuilder))

        mediaControl = DirectCast(New FilterGraph(), IMediaControl)
        Dim mediaEvent As IMediaEvent = DirectCast(FilterGraph, IMediaEvent)
        Dim videoWnd As IVideoWindow = DirectCast(FilterGraph, IVideoWindow)

        posStream = DirectCast(FilterGraph, IMediaPosition)

        Dim fileSourceFilter As IBaseFilter = Nothing
        Dim deintdecoder As IBaseFilter = Nothing
        Dim videoDecoder As IBaseFilter = Nothing


        Dim SampleGrabber As ISampleGrabber = DirectCast(New SampleGrabber, ISampleGrabber)
        Dim nullRenderer As IBaseFilter = Nothing
        ' Replaced by a renderer added to the graph when VMR9 or VMR7 is present.
        Dim videoRenderer As IBaseFilter = New VideoMixingRenderer9
        Dim CSC As IBaseFilter = Nothing


        Dim Audiodecoder As IBaseFilter = Nothing
        Dim audiorender As IBaseFilter
        audiorender = New AudioRender

        ' Directshow
        Dim CLSID_GuidLavfSplitterSource As Guid = New Guid("{B98D13E7-55DB-4385-A33D-09FD1BA26338}") ' LAV Splitter Source
        Dim CLSID_GuidLAVVideo As Guid = New Guid("{EE30215D-164F-4A92-A4EB-9D4C13390F9F}") ' LAV Video Decoder
        Dim CLSID_GuidSampleGrabber As Guid = New Guid("{C1F400A0-3F08-11D3-9F0B-006008039E37}") ' sample grabber
        Dim CLSID_DEC_VID As Guid = New Guid("{70E102B0-5556-11CE-97C0-00AA0055595A}")
        Dim CLSID_GuidColorSpaceConverterFx As Guid = New Guid("{1643E180-90F5-11CE-97D5-00AA0055595A}") ' Color Space Converter
        Dim CLSID_GuidAudioRender As Guid = New Guid("{79376820-07D0-11CF-A24D-0020AFD79767}") ' Audio render
        Dim GuidLAVAudioDecoder As Guid = New Guid("{E8E73B6B-4CB3-44A4-BE99-4F7BCB96E491}") ' audio decoder

        Dim _Drawarea As Object
        ' Late-bound reference whose Handle becomes the renderer's clipping window, so the video
        ' appears inside that picture box.
        _Drawarea = Form1.PictureBox1

        Try

            Dim duration As Double
            Dim aspect_ratio As Double
            Dim frameDuration As Double
            Dim verticalScan As Integer
            ' Without the splitter-source filter no source is added, and fileSourceFilter stays
            ' Nothing for the connections below.
            If (FilterGraphTools.IsThisComObjectInstalled(CLSID_GuidLavfSplitterSource) = True) Then

                fileSourceFilter = FilterGraphTools.AddFilterFromClsid(FilterGraph, CLSID_GuidLavfSplitterSource, "LAV Splitter Source")
                Dim fsc As IFileSourceFilter = DirectCast(fileSourceFilter, IFileSourceFilter)
                hr = fsc.Load(source, Nothing)
                DsError.ThrowExceptionForHR(hr)


                ' The source filter itself exposes the streams here, since no separate splitter is
                ' used in this variant.
                Dim strmSelect As IAMStreamSelect = DirectCast(fileSourceFilter, IAMStreamSelect)
                hr = strmSelect.Count(verticalScan)

                Dim ammedia As New AMMediaType


                hr = strmSelect.Info(0, ammedia, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)


                Select Case ammedia.formatType
                    Case FormatType.VideoInfo
                        Dim videoInfo As VideoInfoHeader = Marshal.PtrToStructure(ammedia.formatPtr, GetType(VideoInfoHeader))

                    Case FormatType.Mpeg2Video
                        Dim mpeg2Info As MPEG2VideoInfo = CType(Marshal.PtrToStructure(ammedia.formatPtr, GetType(MPEG2VideoInfo)), MPEG2VideoInfo)
                        ' Width, height, aspect ratio
                        Dim w As Integer = mpeg2Info.hdr.PictAspectRatioX
                        Dim h As Integer = mpeg2Info.hdr.PictAspectRatioY
                        aspect_ratio = CDbl(w / h)
                        ' Average Time per Frame (ATPF)
                        frameDuration = mpeg2Info.hdr.AvgTimePerFrame

                    Case FormatType.MpegStreams
                        ' MpegStreams format type


                    Case FormatType.MpegVideo
                        Dim mpegInfo As VideoInfoHeader = CType(Marshal.PtrToStructure(ammedia.formatPtr, GetType(VideoInfoHeader)), VideoInfoHeader)

                End Select


                If ammedia.majorType = MediaType.Video Then
                    ' A decoder is looked up by name in the legacy category only when stream 0 is
                    ' video. If the LAV decoder CLSID below is installed, that filter replaces
                    ' this reference.
                    videoDecoder = FilterGraphTools.AddFilterByName(FilterGraph, _
                        FilterCategory.LegacyAmFilterCategory, "ffdshow Video Decoder")
                    DsError.ThrowExceptionForHR(hr)
                End If


            End If


            ' VMR9 is preferred and VMR7 is used only when VMR9 is absent. Both are set to
            ' windowless mode with one input stream.
            If FilterGraphTools.IsVMR9Present Then
                videoRenderer = New VideoMixingRenderer9

                ' Add Video Renderer
                videoRenderer = FilterGraphTools.AddFilterFromClsid(FilterGraph, _
                           GetType(VideoMixingRenderer9).GUID, "Video Mixing Renderer 9")

                Dim config9 = DirectCast(videoRenderer, IVMRFilterConfig9)
                ' Windowless mode makes the renderer draw into the supplied window rather than
                ' opening its own.
                config9.SetRenderingMode(VMR9Mode.Windowless)
                config9.SetNumberOfStreams(1)

                ' Set the clipping window
                Dim windowlessCntl9 = DirectCast(videoRenderer, IVMRWindowlessControl9)
                If _Drawarea IsNot Nothing Then
                    ' The clipping window is set only when a draw area exists.
                    windowlessCntl9.SetVideoClippingWindow(_Drawarea.Handle)
                End If
            ElseIf FilterGraphTools.IsVMR7Present Then
                ' Same setup through the VMR7 interfaces.
                videoRenderer = DirectCast(New VideoMixingRenderer, IBaseFilter)

                ' Add Video Renderer
                videoRenderer = FilterGraphTools.AddFilterFromClsid(FilterGraph, _
                           GetType(VideoMixingRenderer).GUID, "Video Renderer")
                ' config filter
                Dim config7 = DirectCast(videoRenderer, IVMRFilterConfig)
                config7.SetRenderingMode(VMRMode.Windowless)
                config7.SetNumberOfStreams(1)

                ' Set the clipping window
                Dim windowlessCntl7 = DirectCast(videoRenderer, IVMRWindowlessControl)
                If _Drawarea IsNot Nothing Then
                    windowlessCntl7.SetVideoClippingWindow(_Drawarea.Handle)
                End If
            End If


            ' Each filter below is added only when its CLSID is registered.
            If (FilterGraphTools.IsThisComObjectInstalled(CLSID_GuidLAVVideo) = True) Then
                videoDecoder = FilterGraphTools.AddFilterFromClsid(FilterGraph, CLSID_GuidLAVVideo, "LAV Video Decoder")
                DsError.ThrowExceptionForHR(hr)
            End If

            If (FilterGraphTools.IsThisComObjectInstalled(CLSID_GuidSampleGrabber) = True) Then
                SampleGrabber = DirectCast(FilterGraphTools.AddFilterFromClsid(FilterGraph, CLSID_GuidSampleGrabber, "SampleGrabber"), ISampleGrabber)

                hr = SampleGrabber.SetBufferSamples(True)
                DsError.ThrowExceptionForHR(hr)

                hr = SampleGrabber.SetOneShot(True)
                DsError.ThrowExceptionForHR(hr)

            End If

            ' The color space converter sits between the grabber and the video renderer.
            If (FilterGraphTools.IsThisComObjectInstalled(CLSID_GuidColorSpaceConverterFx) = True) Then
                CSC = FilterGraphTools.AddFilterFromClsid(FilterGraph, CLSID_GuidColorSpaceConverterFx, "Color Space Converter")
                DsError.ThrowExceptionForHR(hr)
            End If

            If (FilterGraphTools.IsThisComObjectInstalled(CLSID_GuidAudioRender) = True) Then
                audiorender = FilterGraphTools.AddFilterFromClsid(FilterGraph, CLSID_GuidAudioRender, "Audio Renderer")
                DsError.ThrowExceptionForHR(hr)
            End If

            If (FilterGraphTools.IsThisComObjectInstalled(GuidLAVAudioDecoder) = True) Then
                Audiodecoder = FilterGraphTools.AddFilterFromClsid(FilterGraph, GuidLAVAudioDecoder, "LAV Audio Decoder")
                DsError.ThrowExceptionForHR(hr)
            End If


            ' Set the media type of ISampleGrabber
            Dim sampleGrabberMediaType As New AMMediaType
            sampleGrabberMediaType.majorType = MediaType.Video
            sampleGrabberMediaType.subType = MediaSubType.RGB24
            sampleGrabberMediaType.formatType = FormatType.VideoInfo
            sampleGrabberMediaType.formatPtr = IntPtr.Zero
            hr = SampleGrabber.SetMediaType(sampleGrabberMediaType)
            DsError.ThrowExceptionForHR(hr)

            DsUtils.FreeAMMediaType(sampleGrabberMediaType)

            ' Connect Filters
            Call FilterGraphTools.ListPin(fileSourceFilter)
            Call FilterGraphTools.ListPin(videoDecoder)

            Call FilterGraphTools.ListPin(DirectCast(SampleGrabber, IBaseFilter))

            Call FilterGraphTools.ListPin(videoRenderer)
            Call FilterGraphTools.ListPin(CSC)
            Call FilterGraphTools.ListPin(audiorender)
            Call FilterGraphTools.ListPin(Audiodecoder)


            FilterGraph.Connect(DsFindPin.ByDirection(fileSourceFilter, PinDirection.Output, 0), _
                                DsFindPin.ByDirection(videoDecoder, PinDirection.Input, 0))


            FilterGraph.Connect(DsFindPin.ByDirection(videoDecoder, PinDirection.Output, 0), _
                                DsFindPin.ByDirection(DirectCast(SampleGrabber, IBaseFilter), PinDirection.Input, 0))


            ' Joins the grabber's pin named Output to the converter's pin named Input, then the
            ' converter feeds the video renderer.
            Call FilterGraphTools.ConnectFilters(DirectCast(FilterGraph, IGraphBuilder), DirectCast(SampleGrabber, IBaseFilter), "Output", CSC, "Input", True)
            FilterGraph.Connect(DsFindPin.ByDirection(CSC, PinDirection.Output, 0), _
                                DsFindPin.ByDirection(videoRenderer, PinDirection.Input, 0))

            ' Audio

            Call FilterGraphTools.ConnectFilters(DirectCast(FilterGraph, IGraphBuilder), fileSourceFilter, "Audio", Audiodecoder, "Input", True)
            ' Audio path: the source's pin named Audio → audio decoder → audio renderer.
            FilterGraph.Connect(DsFindPin.ByDirection(Audiodecoder, PinDirection.Output, 0), _
                                DsFindPin.ByDirection(audiorender, PinDirection.Input, 0))

            mediaControl = DirectCast(FilterGraph, IMediaControl)
            mediaEvent = DirectCast(FilterGraph, IMediaEvent)
            posStream = DirectCast(FilterGraph, IMediaPosition)
            FilterGraphTools.listfilter(FilterGraph)


            posStream.get_Duration(duration)
            hr = mediaControl.Run()
            DsError.ThrowExceptionForHR(hr)
            hr = posStream.put_StopTime(0)
            hr = posStream.put_CurrentPosition(duration * 0.01)

            ' Wait until the graph has finished
            Dim flag As Boolean = False
            Dim lastEvent As EventCode
            Dim p1 As IntPtr
            Dim p2 As IntPtr
            ' Polls every 500 ms and lets DoEvents keep the window responsive while the renderer
            ' plays. It then drains queued events with a zero timeout; GetEvent returns 0 while an
            ' event is available. Complete, UserAbort, ErrorAbort or Paused ends the outer loop,
            ' and ErrorAbort also stops the graph.
            While flag = False
                System.Threading.Thread.Sleep(500)
                Application.DoEvents()

                ' The inner loop ends when the queue is empty, or early on Paused.
                While mediaEvent.GetEvent(lastEvent, p1, p2, 0) = 0
                    If lastEvent = EventCode.Complete Or lastEvent = EventCode.UserAbort Then
                        flag = True
                    End If
                    If lastEvent = EventCode.ErrorAbort Then
                        mediaControl.Stop()
                        flag = True
                    End If
                    ' Paused frees its parameters here because Exit While skips the shared
                    ' FreeEventParams call.
                    If lastEvent = EventCode.Paused Then
                        mediaEvent.FreeEventParams(lastEvent, p1, p2)
                        flag = True
                        Exit While
                    End If

                    ' Every event taken from the queue has its parameters freed once.
                    mediaEvent.FreeEventParams(lastEvent, p1, p2)
                End While

            End While


            sampleGrabberMediaType = New AMMediaType()
            hr = SampleGrabber.GetConnectedMediaType(sampleGrabberMediaType)
            DsError.ThrowExceptionForHR(hr)

            If (sampleGrabberMediaType.formatType <> FormatType.VideoInfo) Or _
               (sampleGrabberMediaType.formatPtr = IntPtr.Zero) Then
                Throw New NotSupportedException("Unknown Grabber Media Format")
            End If

            ' Grab the size info
            Dim grabberHeader As VideoInfoHeader = Marshal.PtrToStructure(sampleGrabberMediaType.formatPtr, GetType(VideoInfoHeader))
            ' As in MakepicSG, the grabber buffer holds pixels only, so nothing is skipped.
            Dim offset As Integer = 0
            Dim length As Integer = grabberHeader.BmiHeader.Height
            Dim width = grabberHeader.BmiHeader.Width

            Marshal.FreeCoTaskMem(sampleGrabberMediaType.formatPtr)
            sampleGrabberMediaType.formatPtr = IntPtr.Zero

            ' Create Bitmap
            Dim bmpImage As New Bitmap(width, length, Imaging.PixelFormat.Format24bppRgb)
            Dim bmpData As System.Drawing.Imaging.BitmapData = bmpImage.LockBits(New Rectangle(0, 0, width, length), System.Drawing.Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
            Dim bmpPtr As IntPtr = bmpData.Scan0

            Dim bufferSize As Integer = 0
            hr = SampleGrabber.GetCurrentBuffer(bufferSize, IntPtr.Zero)
            DsError.ThrowExceptionForHR(hr)

            Dim tmpBuffer As IntPtr = Marshal.AllocHGlobal(bufferSize)
            hr = SampleGrabber.GetCurrentBuffer(bufferSize, tmpBuffer)
            DsError.ThrowExceptionForHR(hr)

            Dim tmp As IntPtr = New IntPtr(tmpBuffer.ToInt64() + offset)
            ' Image is flipped vertically
            Dim dwords As Byte()
            ' For width 180: 540 + 0 = 540 bytes per row, already a multiple of 4.
            Dim Stride As Integer = width * 3 + width Mod 4 ' Must be a multiple of 4
            ReDim dwords(Stride * length - 1)

            Marshal.Copy(tmp, dwords, 0, bufferSize - offset)
            Marshal.Copy(dwords, 0, bmpPtr, bufferSize - offset)
            bmpImage.UnlockBits(bmpData)
            bmpImage.RotateFlip(RotateFlipType.RotateNoneFlipY)

            Marshal.FreeHGlobal(tmpBuffer)


            If aspect_ratio = 0 Then
                ' get aspect_ratio from media info
                If System.IO.File.Exists(source) Then
                    aspect_ratio = Val(mediainfotools.getmediainfofile(source, "AspectRatio", StreamKind.Visual))
                Else
                    aspect_ratio = width / length
                End If
            End If

            Dim g = Graphics.FromImage(Pic)
            g.Clear(Color.Black)
            ' On 180x144, a 16:9 frame has a drawn height of 101.25 and an offset of (144 − 101) /
            ' 2 = 21.5. A 4:3 frame is 135 high with an offset of 4.5.
            g.DrawImage(bmpImage, 0, CSng((Pic.Height - (CInt(Pic.Width / aspect_ratio))) / 2), Pic.Width, CSng(Pic.Width / aspect_ratio))
            g.Dispose()
            g = Nothing
            bmpImage.Dispose()
            bmpImage = Nothing


        Catch ex As Exception

            ' Graph failures fall back to a 720x576 ffmpeg frame at second 0.
            Pic = MakePicFFmpeg(source, 0, 720, 576)

        Finally

            ' Release and remove everything
            DShow.ReleaseObjet(fileSourceFilter)
            ' Renderer and audio filters are released too, then the graph interfaces and finally
            ' the graph itself.
            DShow.ReleaseObjet(deintdecoder)
            DShow.ReleaseObjet(videoDecoder)
            DShow.ReleaseObjet(SampleGrabber)
            DShow.ReleaseObjet(nullRenderer)
            DShow.ReleaseObjet(videoRenderer)
            DShow.ReleaseObjet(CSC)
            DShow.ReleaseObjet(Audiodecoder)
            DShow.ReleaseObjet(audiorender)

            DShow.ReleaseObjet(videoWnd)
            DShow.ReleaseObjet(mediaEvent)
            DShow.ReleaseObjet(mediaControl)
            DShow.ReleaseObjet(posStream)
            DShow.ReleaseObjet(CaptureGraphBuilder)

            DShow.ReleaseObjet(FilterGraph)
            FilterGraph = Nothing
        End Try
        Return Pic

    End Function

    ''' <summary>
    ''' Square 180x180 thumbnail of an image file.
    ''' </summary>
    Function MakepicImage(ByVal source As String) As Bitmap
        Return load_picture(source, 180)
    End Function

    ''' <summary>
    ''' load_picture fits an image into a black square of side width, so the longer side fills the
    ''' square and the shorter one is centred.
    ''' </summary>
    Function load_picture(ByVal filename As String, ByVal width As Integer) As Bitmap

        Dim Pic As Bitmap
        ' Square canvas: width is used for both sides.
        Pic = New Bitmap(width, width)
        Dim g = Graphics.FromImage(Pic)
        g.Clear(Color.Black)

        ' FromFile keeps the image file open for as long as sourcepic is alive.
        Dim sourcepic As Bitmap = DirectCast(Bitmap.FromFile(filename), Bitmap)

        Dim w, h, y, x As Integer
        ' calculate for heigthest size
        x = 0
        y = 0
        w = sourcepic.Width
        h = sourcepic.Height

        ' Portrait: full height, with the width scaled by w/h. For 1080x1920 into 180: w =
        ' CInt(180 / 1.778) = 101 and x = CInt(79 / 2) = 40, because banker's rounding takes 39.5
        ' to 40.
        If h > w Then 'portrait or iphone
            ' make nice picture landscape        
            w = CInt(Pic.Width / ((h / w)))
            h = Pic.Height
            x = CInt((Pic.Width - w) / 2)

        Else ' normal image pal/ntsc 4:3 or 16:9
            ' make nice picture landscape
            h = CInt(Pic.Height / ((w / h)))
            ' Landscape or square: full width. For 1920x1080, h = 101 and y = 40; a square image
            ' gives h = 180 and y = 0.
            w = Pic.Width
            y = CInt((Pic.Height - h) / 2)
        End If


        ' Draws the scaled image at the computed offset over the black background.
        g.DrawImage(sourcepic, x, y, w, h)

        Return Pic
    End Function


End Module

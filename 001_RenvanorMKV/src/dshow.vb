' Plays a media file inside a WinForms PictureBox through DirectShow, keeping the playback
' interfaces in public module fields that the rest of the module shares. One set of fields comes
' from QuartzTypeLib and is used only by viewfile_Auto_old; the other comes from DirectShowLib.
' viewfile closes any earlier viewer and stores the graph returned by viewfile_Auto, which lets
' DirectShow build the filter chain itself, then fits the video window to the box's aspect and
' pauses at position zero. viewfile_Manuel instead adds and connects each filter by class id,
' choosing VMR9, VMR7 or the plain renderer. Release_Viewer and ReleaseObjet free the COM
' references before any new graph is built.
Imports System.Runtime.InteropServices
Imports DirectShowLib
Imports DirectShowLib.Dvd
Public Module DShow
    ''' <summary>
    ''' QuartzTypeLib views of one FilgraphManager, all assigned together in viewfile_Auto_old.
    ''' </summary>
    Public fg As QuartzTypeLib.FilgraphManager
    Public bs As QuartzTypeLib.IBasicVideo2
    Public ba As QuartzTypeLib.IBasicAudio
    Public mp As QuartzTypeLib.IMediaPosition
    Public vw As QuartzTypeLib.IVideoWindow
    Public mv As QuartzTypeLib.IMediaEvent

    ''' <summary>
    ''' DirectShowLib views of the current graph. Each is a cast of the same graph object, so they
    ''' are valid only while that graph is alive.
    ''' </summary>
    Public p_GraphBuilder As DirectShowLib.IFilterGraph2
    Public p_MediaCtrl As DirectShowLib.IMediaControl
    Public p_MediaEvent As DirectShowLib.IMediaEventEx
    Public p_MediaPosition As DirectShowLib.IMediaPosition
    Public p_VideoWindow As DirectShowLib.IVideoWindow
    Public p_BasicAudio As DirectShowLib.IBasicAudio
    Public p_BasicVideo As DirectShowLib.IBasicVideo2
    Public p_MediaSeeking As DirectShowLib.IMediaSeeking


#Region "viewfile(source,pbox,tbr)"
    ''' <summary>
    ''' Entry point for showing a file. Any previous viewer is torn down first, so only one graph at
    ''' a time is held in p_GraphBuilder.
    ''' </summary>
    Public Sub viewfile(ByVal source As String, ByVal pbox As PictureBox, ByVal tbr As TrackBar)
        Try
            ' A failure while closing Form1.AVIview is only passed to wtrace, so the new graph is
            ' still built.
            If Form1.AVIview IsNot Nothing Then Form1.AVIview.Close() : Form1.AVIview = Nothing
        Catch ex As Exception : wtrace(String.Format("Erreur dans libération de AVIView = {0}", ex.Message))
        End Try
        If p_GraphBuilder IsNot Nothing Then
            ' Playback is stopped and the old video window is hidden before its interfaces are
            ' released, so it does not stay drawn over pbox.
            If p_MediaCtrl IsNot Nothing Then p_MediaCtrl.Stop() : p_VideoWindow.put_Visible(False)
            Release_Viewer()
            p_GraphBuilder = Nothing
        End If
        ' Stores the graph returned by viewfile_Auto. That function returns Nothing when its
        ' cleanup branch ran, and the field is then left empty.
        p_GraphBuilder = viewfile_Auto(source, pbox, tbr)
    End Sub
#End Region
#Region "get_volume()"
    ''' <summary>
    ''' Reads a volume from a separate, throwaway graph that holds one audio filter. It never
    ''' touches the playback graph in the module fields, and it returns 0 when the read fails,
    ''' because volume starts at 0.
    ''' </summary>
    Public Function get_volume() As Int32
        Dim r As IBaseFilter = Nothing
        Dim cl_directsound As New Guid("{79376820-07D0-11CF-A24D-0020AFD79767}")
        Dim i As Integer
        Dim p_BasicAudio As IBasicAudio
        ' These locals shadow the module fields of the same names, so the release calls in Finally
        ' do not affect the playback graph.
        Dim p_GraphBuilder As IFilterGraph2 = New DirectShowLib.FilterGraph
        p_BasicAudio = CType(p_GraphBuilder, IBasicAudio)

        Dim volume As Integer = 0
        ' When the cl_directsound class is not installed, r stays Nothing.
        If FilterGraphTools.IsThisComObjectInstalled(cl_directsound) Then
            r = FilterGraphTools.AddFilterFromClsid(p_GraphBuilder, cl_directsound, "Default DirectSound Device")
        End If
        i = p_GraphBuilder.AddFilter(r, "Audio")


        Dim dsAudio As IAMDirectSound = CType(r, IAMDirectSound)

        Try
            ' Any HRESULT failure becomes an exception here, and the Catch only traces it, so the
            ' caller still gets the initial 0.
            i = p_BasicAudio.get_Volume(volume)
            DsError.ThrowExceptionForHR(i)
        Catch ex As Exception
            wtrace(String.Format("Get_Volume() = {0}", ex.Message))
        Finally
            ' The three references are released in every case, success or failure.
            ReleaseObjet(p_BasicAudio)
            ReleaseObjet(r)
            ReleaseObjet(p_GraphBuilder)
            p_GraphBuilder = Nothing
        End Try
        Return volume
    End Function
#End Region
#Region "viewfile_auto(Source,pbox,tbr)"

    ''' <summary>
    ''' Lets DirectShow choose the filters with RenderFile, then exposes the graph through the
    ''' module fields and embeds the video in pbox. It returns its local graph, which viewfile
    ''' stores in the module field.
    ''' </summary>
    Public Function viewfile_Auto(ByVal Source As String, ByVal pbox As PictureBox, ByVal tbr As TrackBar)
        Dim iok As Integer
        Dim evCode As EventCode = 0
        Dim vratio As Double
        Dim clid_LDVD As New System.Guid("{EE30215D-164F-4A92-A4EB-9D4C13390F9F}")
        Dim clid_lav As New System.Guid("{171252A0-8820-4AFE-9DF8-5C92B2D66B04}")

        ' Stops the previous graph while p_MediaCtrl still points to it, before Release_Viewer
        ' frees the fields.
        If Not DShow.p_GraphBuilder Is Nothing And Not p_MediaCtrl Is Nothing Then p_MediaCtrl.Stop()
        Release_Viewer()
        ' This local shadows DShow.p_GraphBuilder, so the module field is only updated by the
        ' caller from the return value.
        Dim p_GraphBuilder As IFilterGraph2 = New DirectShowLib.FilterGraph
        Try
            ' RenderFile builds the whole source, decoder and renderer chain from the file alone.
            p_GraphBuilder.RenderFile(Source, Nothing)

            ' Every interface below is a cast of the same graph object, so the module fields all
            ' follow this graph from here on.
            p_MediaCtrl = CType(p_GraphBuilder, IMediaControl)
            p_MediaEvent = CType(p_GraphBuilder, IMediaEventEx)
            p_MediaPosition = CType(p_GraphBuilder, IMediaPosition)
            p_MediaSeeking = CType(p_GraphBuilder, IMediaSeeking)
            p_VideoWindow = CType(p_GraphBuilder, IVideoWindow)
            p_BasicAudio = CType(p_GraphBuilder, IBasicAudio)

            If Not pbox Is Nothing Then
                Dim height As Integer
                Dim width As Integer
                Dim capture_ratio As Double

                Try
                    With p_VideoWindow
                        iok = .get_Height(height)
                        iok = .get_Width(width)
                    End With
                    ' If the window size cannot be read, the size comes from getmediainfofile for
                    ' the visual stream instead.
                    DsError.ThrowExceptionForHR(iok)
                Catch ex As Exception
                    width = getmediainfofile(Source, "Width", StreamKind.Visual)
                    height = getmediainfofile(Source, "Height", StreamKind.Visual)
                Finally
                    capture_ratio = CDbl(width / height)
                End Try


                Dim rc_pbox As New routine.api.RECT()
                rc_pbox = New routine.api.RECT(pbox.ClientRectangle)
                ' d is the height to trim so the picture keeps its ratio at full box width.
                ' Example: a 400x300 box at ratio 16/9 gives d = 300 - 400/1.778 = 75 and e =
                ' CInt(37.5) = 38, so the window is 400x225 placed 38 pixels down. For a 400x200
                ' box, d is -25, so w = 400 - 355.6, which rounds to 44; the window is then 356
                ' wide at left 22.
                Dim d As Integer = CInt(rc_pbox.Bottom - rc_pbox.Top - ((rc_pbox.Right - rc_pbox.Left) / capture_ratio))
                ' When the box is wider than the picture, w is the width to trim instead and the
                ' video is centred horizontally.
                Dim w As Integer = 0
                If d < 0 Then w = CInt(rc_pbox.Right - rc_pbox.Left - ((rc_pbox.Bottom - rc_pbox.Top) * capture_ratio)) : d = 0
                Dim e As Integer = CInt(d / 2)
                With p_VideoWindow
                    ' Graph events are posted to pbox as Form1.WM_GRAPHNOTIFY, so the form's
                    ' message handling receives playback notifications.
                    iok = p_MediaEvent.SetNotifyWindow(pbox.Handle, Form1.WM_GRAPHNOTIFY, IntPtr.Zero)
                    DsError.ThrowExceptionForHR(iok)
                    ' Making pbox the owner with a child style embeds the video window inside the
                    ' box rather than in a separate top-level window.
                    iok = .put_Owner(pbox.Handle)
                    DsError.ThrowExceptionForHR(iok)
                    iok = .put_WindowStyle(CInt(WindowStyle.Child Or WindowStyle.ClipSiblings Or WindowStyle.ClipChildren))
                    DsError.ThrowExceptionForHR(iok)
                    ' The window takes the box size minus the trimmed width or height; put_Left
                    ' and put_Top then centre it within the box.
                    iok = .SetWindowPosition(rc_pbox.Left, rc_pbox.Top, rc_pbox.Width - w, (rc_pbox.Height - d))
                    DsError.ThrowExceptionForHR(iok)
                    iok = .put_Left(CInt(w / 2))
                    DsError.ThrowExceptionForHR(iok)
                    iok = .put_Top(CInt(e))
                    DsError.ThrowExceptionForHR(iok)
                    iok = .put_Visible(True)

                End With

            End If

            ' Once the graph is built, FilterGraphTools.listfilter is given it.
            FilterGraphTools.listfilter(p_GraphBuilder)
            Dim pDuration As Double
            p_MediaPosition.get_Duration(pDuration)
            ' Seeks to the start without changing the stop position, and Pause then leaves the
            ' graph cued on the first frame.
            p_MediaSeeking.SetPositions(0, AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
            p_MediaCtrl.Pause()
            ' The graph is saved through SaveGraphFile only while a debugger is attached.
            If Debugger.IsAttached Then SaveGraphFile(p_GraphBuilder, Source)
            p_MediaEvent.WaitForCompletion(-1, evCode)

            With p_BasicAudio
                ' The graph's current volume is copied into Form1.volume_audio for the form's own
                ' use.
                .get_Volume(Form1.volume_audio)
            End With
        Catch ex As Exception
            wtrace(String.Format("Exception viewfile_auto() = {0}", ex.Message))
            ' Cleanup runs only when the last stored HRESULT is non-zero. An exception while iok
            ' is still zero returns the graph as far as it was built.
            If iok <> 0 Then
                wtrace(String.Format("Exception viewfile_auto() = {0}", DsError.GetErrorText(iok)))
                Release_Viewer()
                ReleaseObjet(p_GraphBuilder)
                p_GraphBuilder = Nothing
            End If
        Finally

        End Try
        Return p_GraphBuilder
    End Function
#End Region
#Region "viewfile_auto_old(Source,pbox,tbr)"
    ''' <summary>
    ''' Uses the QuartzTypeLib automation objects instead of DirectShowLib. An empty source returns
    ''' at once without touching the existing graph.
    ''' </summary>
    Public Sub viewfile_Auto_old(ByVal Source As String, ByVal pbox As PictureBox, ByVal tbr As TrackBar)
        If Source = "" Then Exit Sub
        ' The previous graph is stopped and its COM reference released before the fields are
        ' cleared and rebuilt.
        If Not fg Is Nothing Then
            fg.Stop()
            If Marshal.IsComObject(fg) Then Marshal.ReleaseComObject(fg)
        End If
        fg = Nothing
        bs = Nothing
        mp = Nothing
        vw = Nothing
        ' bs, mv, mp and vw are all casts of the single new FilgraphManager.
        fg = New QuartzTypeLib.FilgraphManager
        bs = fg
        mv = fg
        mp = fg
        vw = fg
        Try

            fg.RenderFile(Source)

            vw.WindowStyle = 268435456
            vw.SetWindowPosition(pbox.Left, pbox.Top, pbox.Width, pbox.Height)
            vw.Left = 0
            vw.Top = 0
            ' The automation interface takes window handles as Int32, so the pbox handle is
            ' narrowed to fit.
            vw.Owner = pbox.Handle.ToInt32
            vw.MessageDrain = pbox.Handle.ToInt32
        Catch ex As Exception
            routine.wtrace(ex.Message)
        End Try
        ' SaveGraphFile runs even when the Try above traced an exception.
        SaveGraphFile(fg, Source)

        ' Run followed at once by Pause leaves the graph paused and ready.
        fg.Run()
        fg.Pause()
        Dim vratio As Double
        ' Val gives 0 for text it cannot parse, which is the case the vratio = 0 check catches.
        Dim pixelratio As Double = Val(getmediainfofile(Source, "PixelAspectRatio", StreamKind.Visual))
        Dim vDur As Double
        Dim dRatio As Double = Val(getmediainfofile(Source, "DisplayAspectRatio", StreamKind.Visual))
        Try
            vratio = Val(getmediainfofile(Source, "AspectRatio", StreamKind.Visual))
        Catch ex As Exception
            Dim lWidth As Long
            Dim lHeight As Long
            ' In the Catch branch the ratio comes from the renderer's preferred aspect ratio.
            bs.GetPreferredAspectRatio(lWidth, lHeight)
            vratio = lWidth / lHeight
        End Try

        ' Last fallbacks: the window's own width/height, then a square ratio of 1 if even that
        ' throws.
        If vratio = 0 Then
            Try
                vratio = vw.Width / vw.Height
            Catch ex As Exception
                vratio = 1
            End Try
        End If
        Try
            ' Fits the video to the box width and centres it vertically. Example: a 401x300 box at
            ' ratio 16/9 gives width 400, height 225 and top CInt(37.5) = 38.
            vw.Width = pbox.Width - 1
            vw.Height = CInt(vw.Width / vratio)
            vw.Top = CInt((pbox.Height - vw.Height) / 2)
            ' The track bar is reset to a 0 to 100 scale with a tick every 10.
            If Not tbr Is Nothing Then tbr.Minimum = 0 : tbr.Maximum = 100 : tbr.Value = 0 : tbr.TickFrequency = 10
        Catch ex As Exception
            wtrace(ex.Message)
        End Try

    End Sub
#End Region
#Region "release_viewer()"
    ''' <summary>
    ''' Releases each DirectShowLib field through ReleaseObjet. Only p_GraphBuilder is reset to
    ''' Nothing; the other fields keep their old references until the next build reassigns them.
    ''' </summary>
    Public Sub Release_Viewer()
        Dim a As Integer
        ReleaseObjet(p_MediaCtrl)
        ReleaseObjet(p_MediaEvent)
        ReleaseObjet(p_MediaPosition)
        ReleaseObjet(p_VideoWindow)
        ReleaseObjet(p_BasicVideo)
        ReleaseObjet(p_BasicAudio)
        ReleaseObjet(p_MediaSeeking)
        ReleaseObjet(p_GraphBuilder)
        p_GraphBuilder = Nothing
    End Sub
#End Region
#Region "viewfile_manuel(Source,pbox,tbr)"
    ''' <summary>
    ''' Builds the graph filter by filter: source or splitter, video decoder, then VMR9, VMR7 or the
    ''' plain Video Renderer, whichever is present, and audio through a decoder to DirectSound.
    ''' After an exception, it is logged, the graph is released and Nothing is returned.
    ''' </summary>
    Public Function viewfile_Manuel(ByVal Source As String, ByVal pbox As PictureBox, ByVal tbr As TrackBar) As IFilterGraph2
        Dim hr As Integer
        Dim evCode As EventCode = 0
        ' The previous graph's module fields are freed before this new graph is created.
        Release_Viewer()


        Dim p_GraphBuilder As DirectShowLib.IFilterGraph2 = New DirectShowLib.FilterGraph

        ' These implicit casts give the module fields this graph's interfaces from the start; they
        ' are assigned again once the graph is complete.
        p_MediaCtrl = p_GraphBuilder
        p_MediaEvent = p_GraphBuilder
        p_VideoWindow = p_GraphBuilder
        p_MediaPosition = p_GraphBuilder
        p_BasicAudio = p_GraphBuilder
        Dim p_Renderer As IBaseFilter
        Dim p_Source As IBaseFilter = Nothing
        Dim p_Splitter As IBaseFilter = Nothing
        p_Renderer = Nothing
        Dim p_VideoDecoder As IBaseFilter = Nothing
        Dim p_AudioDecoder As IBaseFilter = Nothing
        Dim p_LAVAudio As IBaseFilter = Nothing
        Dim clid_LAVSplitter As New System.Guid("{E436EBB5-524F-11CE-9F53-0020AF0BA770}")
        Dim clid_lav As New System.Guid("{171252A0-8820-4AFE-9DF8-5C92B2D66B04}")
        Dim cl_lavsplitter_source As New System.Guid("{B98D13E7-55DB-4385-A33D-09FD1BA26338}")
        Dim clid_LDVD As New System.Guid("{EE30215D-164F-4A92-A4EB-9D4C13390F9F}")
        Dim clid_MPC_Dec As New System.Guid("{04FE9017-F873-410E-871E-AB91661A4EF7}")
        Dim clid_directsound As New System.Guid("{79376820-07D0-11CF-A24D-0020AFD79767}")
        Dim cl_ffdshow_audio As New System.Guid("{E8E73B6B-4CB3-44A4-BE99-4F7BCB96E491}")
        Try

            ' p_Splitter is always Nothing at this point, so this branch depends only on whether
            ' the cl_lavsplitter_source class is installed. Its filter loads the file directly.
            If IsThisComObjectInstalled(cl_lavsplitter_source) And p_Splitter Is Nothing Then
                ReleaseObjet(p_Source)
                p_Source = AddFilterFromClsid(p_GraphBuilder, cl_lavsplitter_source, "LAV Splitter Source")
                Dim pSourceFilter As IFileSourceFilter = CType(p_Source, IFileSourceFilter)
                Dim c As Boolean
                hr = pSourceFilter.Load(Source, Nothing)

                DsError.ThrowExceptionForHR(hr)
            End If

            ' Runs only when the branch above added nothing. A source from clid_LAVSplitter loads
            ' the file, and a matching filter is found by name from its first output pin; that
            ' filter is then connected from output 0 to input 0.
            If IsThisComObjectInstalled(clid_LAVSplitter) And p_Source Is Nothing Then
                p_Source = AddFilterFromClsid(p_GraphBuilder, clid_LAVSplitter, "FileSource")
                Dim pSourceFilter As IFileSourceFilter = CType(p_Source, IFileSourceFilter)
                Dim c As Boolean
                hr = pSourceFilter.Load(Source, Nothing)
                DsError.ThrowExceptionForHR(hr)

                Dim PinSplit As New List(Of IPin)
                Dim sPin0 As IPin
                PinSplit = FilterGraphTools.ListPin_list(p_Source, PinDirection.Output)
                p_Splitter = AddFilterByName(p_GraphBuilder, FilterCategory.LegacyAmFilterCategory, FindFilter_media(p_Source, GetPinName(PinSplit(0))))
                p_GraphBuilder.Connect(DsFindPin.ByDirection(p_Source, PinDirection.Output, 0), DsFindPin.ByDirection(p_Splitter, PinDirection.Input, 0))

            End If

            Dim pStreamInfo As IAMStreamSelect
            ' Streams are read from the splitter when one was added, otherwise from the source,
            ' and the same choice decides the pins connected later.
            pStreamInfo = CType(IIf(p_Splitter Is Nothing, p_Source, p_Splitter), IAMStreamSelect)
            Dim nStream As Integer
            hr = pStreamInfo.Count(nStream)
            Dim m_mt As New AMMediaType
            ' Only stream 0 is inspected, and its format decides ar. Example: a VideoInfo header
            ' of 1920x1080 gives ar = 1.778.
            hr = pStreamInfo.Info(0, m_mt, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Dim ar, fr As Double
            Select Case m_mt.formatType
                Case FormatType.VideoInfo, FormatType.MpegVideo
                    Dim VihMediaType As VideoInfoHeader
                    VihMediaType = CType(Marshal.PtrToStructure(m_mt.formatPtr, GetType(VideoInfoHeader)), VideoInfoHeader)
                    ar = VihMediaType.BmiHeader.Width
                    fr = VihMediaType.BmiHeader.Height
                    ar = ar / fr

                Case FormatType.Mpeg2Video
                    Dim Mpeg2MediaType As framegrabber.MPEG2VideoInfo
                    Mpeg2MediaType = CType(Marshal.PtrToStructure(m_mt.formatPtr, GetType(framegrabber.MPEG2VideoInfo)), framegrabber.MPEG2VideoInfo)
                    ar = Mpeg2MediaType.hdr.PictAspectRatioX
                    fr = Mpeg2MediaType.hdr.PictAspectRatioY
                    ar = ar / fr

                    Dim iFrame As Double = Mpeg2MediaType.hdr.AvgTimePerFrame
                ' Any other format type throws, and the Catch then releases the graph and returns
                ' Nothing.
                Case Else
                    Throw New ArgumentNullException("media non pris en charge")
            End Select

            If IsThisComObjectInstalled(clid_LDVD) Then
                p_VideoDecoder = AddFilterFromClsid(p_GraphBuilder, clid_LDVD, "LAV Video Decoder")
            End If

            ' Output pin 0 of the splitter or source goes to the video decoder's first input.
            p_GraphBuilder.Connect(DsFindPin.ByDirection(IIf(p_Splitter Is Nothing, p_Source, p_Splitter), PinDirection.Output, 0), DsFindPin.ByDirection(p_VideoDecoder, PinDirection.Input, 0))

            Dim rc_pbox As New routine.api.RECT()
            rc_pbox = New routine.api.RECT(pbox.ClientRectangle)

            ' rc_height is the total letterbox height and rc_center its top half. Example: a
            ' 400x300 box at ar 1.778 gives rc_height 75 and rc_center CUInt(37.5) = 38.
            Dim rc_height As Integer = CUInt(rc_pbox.Bottom - rc_pbox.Top - ((rc_pbox.Right - rc_pbox.Left) / ar))
            Dim rc_center As Integer = CUInt(rc_height / 2)
            Dim lpMode As VMR9Mode
            If IsVMR9Present() Then

                Dim p_V9 As New VideoMixingRenderer9()
                Dim p_Renderer9 As IVideoWindow = p_V9
                p_Renderer = CType(p_V9, IBaseFilter)
                Dim p_vmr9_filt_config As IVMRFilterConfig9
                Dim p_ownermode9 As IVMRWindowlessControl9
                Dim p_vmr9_mixerSet As IVMRMixerControl9

                hr = p_GraphBuilder.AddFilter(p_Renderer, "Video Mixing Renderer 9")
                p_vmr9_filt_config = CType(p_V9, IVMRFilterConfig9)
                ' Windowless mode and the stream count are set before any pin of the VMR connects,
                ' since VMR accepts these settings only before connection.
                p_vmr9_filt_config.SetRenderingMode(VMR9Mode.Windowless)
                p_vmr9_filt_config.SetNumberOfStreams(1)

                p_ownermode9 = CType(p_Renderer, IVMRWindowlessControl9)

                If Not pbox Is Nothing Then
                    ' Example: for a 400x300 box the rectangle spans top 38 to bottom 300 - 37 =
                    ' 263, a height of 225.
                    Dim rc_box As DsRect = New DsRect(rc_pbox.Left, rc_pbox.Top + rc_center, rc_pbox.Right, rc_pbox.Bottom - (rc_height - rc_center))
                    hr = p_ownermode9.SetVideoPosition(Nothing, rc_box)
                    ' In windowless mode the video is drawn straight into pbox's window; no
                    ' separate video window exists.
                    hr = p_ownermode9.SetVideoClippingWindow(CType(pbox.Handle.ToInt32, IntPtr))
                    p_vmr9_mixerSet = CType(p_Renderer, IVMRMixerControl9)
                End If
                'ends renderer
                p_GraphBuilder.Connect(DsFindPin.ByDirection(p_VideoDecoder, PinDirection.Output, 0), DsFindPin.ByDirection(p_Renderer, PinDirection.Input, 0))
            ElseIf IsVMR7Present() Then 'VMR7
                Dim p_V7 As New VideoMixingRenderer()
                Dim p_Renderer7 As IVideoWindow = p_V7
                p_Renderer = CType(p_V7, IBaseFilter)
                Dim p_vmr7_filt_config As IVMRFilterConfig
                Dim p_ownermode7 As IVMRWindowlessControl
                Dim p_vmr7_mixerSet As IVMRMixerControl

                hr = p_GraphBuilder.AddFilter(p_Renderer, "Video Mixing Renderer")

                p_vmr7_filt_config = CType(p_V7, IVMRFilterConfig)
                p_vmr7_filt_config.SetRenderingMode(VMRMode.Windowless)
                p_vmr7_filt_config.SetNumberOfStreams(1)

                p_ownermode7 = CType(p_Renderer, IVMRWindowlessControl)
                'place on screen
                If Not pbox Is Nothing Then
                    p_ownermode7.SetVideoClippingWindow(pbox.Handle)
                    Dim rc_box7 As DsRect = New DsRect(rc_pbox.Left, rc_pbox.Top + rc_center, rc_pbox.Right, rc_pbox.Bottom - (rc_height - rc_center))
                    hr = p_ownermode7.SetVideoPosition(Nothing, rc_box7)
                    hr = p_ownermode7.SetVideoClippingWindow(CType(pbox.Handle.ToInt32, IntPtr))
                    p_vmr7_mixerSet = CType(p_Renderer, IVMRMixerControl)
                End If

                p_GraphBuilder.Connect(DsFindPin.ByDirection(p_VideoDecoder, PinDirection.Output, 0), DsFindPin.ByDirection(p_Renderer, PinDirection.Input, 0))
            Else 'XP ou moins
                ' Without either VMR, the plain renderer keeps its own video window, which is made
                ' a child of pbox and shifted down by rc_center.
                Dim p_VideoR As New DirectShowLib.VideoRenderer
                Dim p_Renderer_force As IVideoWindow = p_VideoR
                p_Renderer = CType(p_VideoR, IBaseFilter)
                hr = p_GraphBuilder.AddFilter(p_Renderer, "Video Renderer")
                p_GraphBuilder.Connect(DsFindPin.ByDirection(p_VideoDecoder, PinDirection.Output, 0), DsFindPin.ByDirection(p_Renderer, PinDirection.Input, 0))
                If Not pbox Is Nothing Then
                    Dim h, w As Integer
                    hr = p_Renderer_force.get_Height(h)
                    hr = p_Renderer_force.get_Width(w)

                    hr = p_Renderer_force.put_Owner(pbox.Handle)
                    hr = p_Renderer_force.get_MessageDrain(pbox.Handle)
                    hr = p_Renderer_force.put_WindowStyle(CInt(WindowStyle.Child Or WindowStyle.ClipSiblings Or WindowStyle.ClipChildren))

                    hr = p_Renderer_force.SetWindowPosition(rc_pbox.Left, rc_pbox.Top, rc_pbox.Width, (rc_pbox.Height - rc_height))
                    hr = p_Renderer_force.put_Left(0)
                    hr = p_Renderer_force.put_Top(CInt(rc_center))
                End If
            End If

            ' The filter from clid_directsound is the final audio renderer, and the
            ' cl_ffdshow_audio filter is placed in front of it.
            If IsThisComObjectInstalled(clid_directsound) Then
                p_AudioDecoder = AddFilterFromClsid(p_GraphBuilder, clid_directsound, "Default DirectSound Device")
            End If

            If IsThisComObjectInstalled(cl_ffdshow_audio) Then
                p_LAVAudio = AddFilterFromClsid(p_GraphBuilder, cl_ffdshow_audio, "LAV Audio Decoder")
            End If
            ' Output pin 1 of the splitter or source is connected as the audio stream.
            p_GraphBuilder.Connect(DsFindPin.ByDirection(IIf(p_Splitter Is Nothing, p_Source, p_Splitter), PinDirection.Output, 1), DsFindPin.ByDirection(p_LAVAudio, PinDirection.Input, 0))
            p_GraphBuilder.Connect(DsFindPin.ByDirection(p_LAVAudio, PinDirection.Output, 0), DsFindPin.ByDirection(p_AudioDecoder, PinDirection.Input, 0))
            ' The fields are recast after the build, and p_MediaSeeking and p_BasicVideo are only
            ' set here, so the seek calls below depend on this step.
            p_MediaCtrl = p_GraphBuilder
            p_MediaEvent = p_GraphBuilder
            p_MediaPosition = p_GraphBuilder
            p_MediaSeeking = p_GraphBuilder
            p_VideoWindow = p_GraphBuilder
            p_BasicVideo = p_GraphBuilder
            FilterGraphTools.listfilter(p_GraphBuilder)

            ' Window ownership is applied through the graph's IVideoWindow only in the
            ' plain-renderer case, because the VMR paths draw windowless into pbox.
            If Not IsVMR9Present() AndAlso Not IsVMR7Present() Then
                hr = p_VideoWindow.put_Owner(pbox.Handle)
                DsError.ThrowExceptionForHR(hr)
                hr = p_VideoWindow.put_MessageDrain(pbox.Handle)
                DsError.ThrowExceptionForHR(hr)
                hr = p_VideoWindow.put_WindowStyle(CInt(WindowStyle.Child Or WindowStyle.ClipSiblings Or WindowStyle.ClipChildren))
                DsError.ThrowExceptionForHR(hr)
            End If
            p_VideoWindow.put_Visible(True)
            Dim dDurée As Double
            p_MediaPosition.get_Duration(dDurée)
            ' Seeks to the start and pauses, which cues the first frame.
            p_MediaSeeking.SetPositions(0, AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
            p_MediaCtrl.Pause()
            FilterGraphTools.SaveGraphFile(p_GraphBuilder, Source)
            p_MediaEvent.WaitForCompletion(-1, evCode)
        Catch ex As Exception
            wtrace(String.Format("Exception viewfile_manuel() = {0}", ex.Message))
            ' After any exception the module fields are freed and Nothing is returned to the
            ' caller.
            Release_Viewer()
            p_GraphBuilder = Nothing
        Finally
            ' These release only this method's references to the filters. The graph keeps its own
            ' references to the filters it holds, so a successful graph stays usable.
            ReleaseObjet(p_Source)
            ReleaseObjet(p_Splitter)
            ReleaseObjet(p_Renderer)
            ReleaseObjet(p_VideoDecoder)
            ReleaseObjet(p_AudioDecoder)
            ReleaseObjet(p_LAVAudio)
        End Try
        Return p_GraphBuilder
    End Function
#End Region
#Region "viewfile_manuel_old(Source,pbox,tbr)"
    ''' <summary>
    ''' Builds a fixed MPEG-2 chain by filter names and connects pins by name, then runs it and
    ''' blocks until playback completes. All references are local and released at the end, so no
    ''' module field is changed.
    ''' </summary>
    Public Sub viewfile_manuel_old(ByVal Source As String, ByVal pbox As PictureBox)
        Dim evCode As EventCode = 0


        Dim hr As Integer
        Dim p_GraphBuilder As IFilterGraph2 = New FilterGraph
        ' These locals shadow the module fields, so this method never affects the shared playback
        ' state.
        Dim p_MediaCtrl As IMediaControl = p_GraphBuilder
        Dim p_MediaEvent As IMediaEvent = p_GraphBuilder
        Dim p_VideoWindow As IVideoWindow = p_GraphBuilder
        Dim p_SourceFilter As IBaseFilter
        Dim p_Demux As IBaseFilter = Nothing
        Dim p_Decoder As IBaseFilter = Nothing
        Dim p_Mixer As IBaseFilter = Nothing
        Dim p_Renderer As IBaseFilter = Nothing

        p_Demux = FilterGraphTools.AddFilterByName(p_GraphBuilder, _
        FilterCategory.LegacyAmFilterCategory, "h")

        hr = p_GraphBuilder.AddSourceFilter(Source, "Source Filter", p_SourceFilter)
        DsError.ThrowExceptionForHR(hr)

        ' The named chain is added and connected only when the MPEG2Demultiplexer class is
        ' installed; otherwise only the source filter is in the graph when Run is called.
        If IsThisComObjectInstalled(GetType(MPEG2Demultiplexer).GUID) Then
            ReleaseObjet(p_Demux)
            p_Demux = FilterGraphTools.AddFilterByName(p_GraphBuilder, _
            FilterCategory.LegacyAmFilterCategory, "MPEG-2 Demultiplexer")

            p_Decoder = FilterGraphTools.AddFilterByName(p_GraphBuilder, _
            FilterCategory.LegacyAmFilterCategory, "CyberLink Video/SP Decoder")

            p_Mixer = FilterGraphTools.AddFilterByName(p_GraphBuilder, _
            FilterCategory.LegacyAmFilterCategory, "Overlay Mixer")

            p_Renderer = FilterGraphTools.AddFilterByName(p_GraphBuilder, _
            FilterCategory.LegacyAmFilterCategory, "Video Renderer")

            FilterGraphTools.ConnectFilters(CType(p_GraphBuilder, IGraphBuilder), _
            p_SourceFilter, "Output", p_Demux, "MPEG-2 Stream", True)

            FilterGraphTools.ConnectFilters(CType(p_GraphBuilder, IGraphBuilder), _
            p_Demux, "Video", p_Decoder, "Video In", True)

            FilterGraphTools.ConnectFilters(CType(p_GraphBuilder, IGraphBuilder), _
            p_Decoder, "Video Out", p_Mixer, "Input0", True)

            FilterGraphTools.ConnectFilters(CType(p_GraphBuilder, IGraphBuilder), _
            p_Mixer, "Output", p_Renderer, "Input", True)
        End If

        ' Run is checked, and WaitForCompletion with -1 waits with no time limit.
        hr = p_MediaCtrl.Run()
        DsError.ThrowExceptionForHR(hr)

        hr = p_MediaEvent.WaitForCompletion(-1, evCode)

        ' Each filter and graph interface is released once playback has finished.
        ReleaseObjet(p_SourceFilter)
        ReleaseObjet(p_Demux)
        ReleaseObjet(p_Decoder)
        ReleaseObjet(p_Mixer)
        ReleaseObjet(p_Renderer)
        ReleaseObjet(p_VideoWindow)
        ReleaseObjet(p_MediaEvent)
        ReleaseObjet(p_MediaCtrl)
        ReleaseObjet(p_GraphBuilder)
        p_GraphBuilder = Nothing
    End Sub
#End Region
#Region "ReleaseObjet(o)"
    ''' <summary>
    ''' Frees the runtime wrapper of a COM object; objects that are not COM objects and Nothing are
    ''' skipped. o is passed ByVal, so clearing it here does not clear the caller's variable, which
    ''' is why callers reset their own fields afterwards.
    ''' </summary>
    Public Sub ReleaseObjet(ByVal o As Object)
        Try
            If Not o Is Nothing Then
                If Marshal.IsComObject(o) Then Marshal.ReleaseComObject(o)
                o = Nothing
            End If
        Catch ex As Exception
            ' Release errors are shown in a message box and not thrown again, so release sequences
            ' always run to the end.
            MessageBox.Show(ex.Message, "ReleaseObj")
        End Try
    End Sub
#End Region
End Module

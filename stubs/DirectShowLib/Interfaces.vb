' Stand-in pour DirectShow (DirectShowLib / quartz.dll) : les interfaces COM de DirectShow,
' réduites aux membres que les programmes appellent. Chaque méthode rend un HRESULT (0 = réussite).
' FilterGraph (graphe) et Filtre (filtres) les mettent en œuvre.
Namespace DirectShowLib

    Public Interface IPin
        Function QueryPinInfo(ByRef pInfo As PinInfo) As Integer
        Function EnumMediaTypes(ByRef ppEnum As IEnumMediaTypes) As Integer
    End Interface

    Public Interface IEnumMediaTypes
        Function [Next](ByVal cMediaTypes As Integer, ByVal ppMediaTypes As AMMediaType(), ByVal pcFetched As IntPtr) As Integer
    End Interface

    Public Interface IBaseFilter
        Function QueryFilterInfo(ByRef pInfo As FilterInfo) As Integer
    End Interface

    Public Interface IEnumFilters
        Function [Next](ByVal cFilters As Integer, ByVal ppFilter As IBaseFilter(), ByVal pcFetched As IntPtr) As Integer
    End Interface

    Public Interface IFilterGraph
        Function AddFilter(ByVal pFilter As IBaseFilter, ByVal pName As String) As Integer
        Function EnumFilters(ByRef ppEnum As IEnumFilters) As Integer
    End Interface

    Public Interface IGraphBuilder
        Inherits IFilterGraph
        Function Connect(ByVal ppinOut As IPin, ByVal ppinIn As IPin) As Integer
        Function RenderFile(ByVal lpcwstrFile As String, ByVal lpcwstrPlayList As String) As Integer
        Function AddSourceFilter(ByVal lpcwstrFileName As String, ByVal lpcwstrFilterName As String, ByRef ppFilter As IBaseFilter) As Integer
    End Interface

    ''' <summary>
    ''' IFilterGraph2 adds no members in this stub, while in DirectShow it extends IGraphBuilder
    ''' with AddSourceFilterForMoniker, ReconnectEx and RenderEx.
    ''' </summary>
    Public Interface IFilterGraph2
        Inherits IGraphBuilder
    End Interface

    Public Interface ICaptureGraphBuilder2
        Function SetFiltergraph(ByVal pfg As IGraphBuilder) As Integer
        Function SetOutputFileName(ByVal pType As Guid, ByVal lpstrFile As String, ByRef ppf As IBaseFilter, ByRef ppSink As IFileSinkFilter) As Integer
        Function RenderStream(ByVal PinCategory As Guid, ByVal MediaType As Guid, ByVal pSource As Object, ByVal pfCompressor As IBaseFilter, ByVal pfRenderer As IBaseFilter) As Integer
    End Interface

    ''' <summary>
    ''' IFileSinkFilter is empty in this stub, and so are IVMRMixerControl9, IVMRMixerControl and
    ''' IAMDirectSound below. The DirectShow interfaces of these names declare methods
    ''' (IFileSinkFilter has SetFileName and GetCurFile), so here a value of these types can only be
    ''' held, passed on or cast.
    ''' </summary>
    Public Interface IFileSinkFilter
    End Interface

    Public Interface ISpecifyPropertyPages
        Function GetPages(ByRef pPages As DsCAUUID) As Integer
    End Interface

    Public Interface IMediaControl
        Function Run() As Integer
        Function Pause() As Integer
        Function [Stop]() As Integer
        Function StopWhenReady() As Integer
        Function GetState(ByVal msTimeout As Integer, ByRef pfs As FilterState) As Integer
    End Interface

    Public Interface IMediaEvent
        Function WaitForCompletion(ByVal msTimeout As Integer, ByRef pEvCode As EventCode) As Integer
        Function GetEvent(ByRef lEventCode As EventCode, ByRef lParam1 As IntPtr, ByRef lParam2 As IntPtr, ByVal msTimeout As Integer) As Integer
        Function FreeEventParams(ByVal lEvCode As EventCode, ByVal lParam1 As IntPtr, ByVal lParam2 As IntPtr) As Integer
    End Interface

    Public Interface IMediaEventEx
        Inherits IMediaEvent
        Function SetNotifyWindow(ByVal hwnd As IntPtr, ByVal lMsg As Integer, ByVal lInstanceData As IntPtr) As Integer
    End Interface

    ''' <summary>Positions en secondes.</summary>
    Public Interface IMediaPosition
        Function get_Duration(ByRef plength As Double) As Integer
        Function get_CurrentPosition(ByRef pllTime As Double) As Integer
        Function put_CurrentPosition(ByVal llTime As Double) As Integer
        Function put_StopTime(ByVal llTime As Double) As Integer
    End Interface

    ''' <summary>Positions en unités de 100 ns.</summary>
    Public Interface IMediaSeeking
        Function GetDuration(ByRef pDuration As Long) As Integer
        Function GetCurrentPosition(ByRef pCurrent As Long) As Integer
        Function SetPositions(ByVal pCurrent As DsLong, ByVal dwCurrentFlags As AMSeekingSeekingFlags, ByVal pStop As DsLong, ByVal dwStopFlags As AMSeekingSeekingFlags) As Integer
    End Interface

    Public Interface IVideoWindow
        Function put_Visible(ByVal Visible As OABool) As Integer
        Function put_Owner(ByVal Owner As IntPtr) As Integer
        Function put_MessageDrain(ByVal Drain As IntPtr) As Integer
        Function get_MessageDrain(ByRef Drain As IntPtr) As Integer
        Function put_WindowStyle(ByVal WindowStyle As WindowStyle) As Integer
        Function get_Width(ByRef pWidth As Integer) As Integer
        Function get_Height(ByRef pHeight As Integer) As Integer
        Function put_Left(ByVal Left As Integer) As Integer
        Function put_Top(ByVal Top As Integer) As Integer
        Function SetWindowPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
        Function GetWindowPosition(ByRef pLeft As Integer, ByRef pTop As Integer, ByRef pWidth As Integer, ByRef pHeight As Integer) As Integer
    End Interface

    Public Interface IBasicAudio
        Function put_Volume(ByVal lVolume As Integer) As Integer
        Function get_Volume(ByRef plVolume As Integer) As Integer
    End Interface

    Public Interface IBasicVideo2
        Function GetPreferredAspectRatio(ByRef plAspectX As Integer, ByRef plAspectY As Integer) As Integer
    End Interface

    Public Interface IFileSourceFilter
        Function Load(ByVal pszFileName As String, ByVal pmt As AMMediaType) As Integer
    End Interface

    Public Interface IAMStreamSelect
        Function Count(ByRef pcStreams As Integer) As Integer
        Function Info(ByVal lIndex As Integer, ByRef ppmt As AMMediaType, ByRef pdwFlags As Integer, ByRef plcid As Integer, ByRef pdwGroup As Integer, ByRef ppszName As String, ByRef ppObject As Object, ByRef ppUnk As Object) As Integer
    End Interface

    Public Interface ISampleGrabber
        Function SetOneShot(ByVal OneShot As Boolean) As Integer
        Function SetMediaType(ByVal pmt As AMMediaType) As Integer
        Function GetConnectedMediaType(ByVal pmt As AMMediaType) As Integer
        Function SetBufferSamples(ByVal BufferThem As Boolean) As Integer
        Function GetCurrentBuffer(ByRef pBufferSize As Integer, ByVal pBuffer As IntPtr) As Integer
    End Interface

    Public Interface IVMRFilterConfig9
        Function SetNumberOfStreams(ByVal dwMaxStreams As Integer) As Integer
        Function SetRenderingMode(ByVal Mode As VMR9Mode) As Integer
    End Interface

    Public Interface IVMRFilterConfig
        Function SetNumberOfStreams(ByVal dwMaxStreams As Integer) As Integer
        Function SetRenderingMode(ByVal Mode As VMRMode) As Integer
    End Interface

    Public Interface IVMRWindowlessControl9
        Function SetVideoPosition(ByVal lpSRCRect As DsRect, ByVal lpDSTRect As DsRect) As Integer
        Function SetVideoClippingWindow(ByVal hwnd As IntPtr) As Integer
        ''' <summary>Rend une DIB (BitmapInfoHeader puis pixels) à libérer par FreeCoTaskMem.</summary>
        Function GetCurrentImage(ByRef lpDib As IntPtr) As Integer
    End Interface

    Public Interface IVMRWindowlessControl
        Function SetVideoPosition(ByVal lpSRCRect As DsRect, ByVal lpDSTRect As DsRect) As Integer
        Function SetVideoClippingWindow(ByVal hwnd As IntPtr) As Integer
    End Interface

    Public Interface IVMRMixerControl9
    End Interface

    Public Interface IVMRMixerControl
    End Interface

    Public Interface IAMDirectSound
    End Interface

End Namespace

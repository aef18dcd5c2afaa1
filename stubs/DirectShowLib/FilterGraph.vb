' Stand-in pour DirectShow (DirectShowLib / quartz.dll) : le graphe (FilterGraph) et les filtres
' créables. Le graphe garde son état, sa position (qui avance avec l'horloge en lecture) et la durée
' du fichier rendu (ffprobe) ; aucune fenêtre vidéo (ses membres gardent les valeurs), aucun
' échantillon ne circule (ISampleGrabber échoue), aucun fichier n'est écrit. Seul IVMRWindowlessControl9
' rend une image : celle de la position courante, décodée par ffmpeg.
Imports System.Runtime.InteropServices

Namespace DirectShowLib

    <Guid("e436ebb3-524f-11ce-9f53-0020af0ba770")>
    Public Class FilterGraph
        Implements IFilterGraph2, IMediaControl, IMediaEventEx, IMediaPosition, IMediaSeeking, IVideoWindow, IBasicAudio, IBasicVideo2

        Friend Const E_NOINTERFACE As Integer = &H80004002, E_ABORT As Integer = &H80004004, E_FAIL As Integer = &H80004005
        Friend M As Media, Filtres As New List(Of IBaseFilter)
        Protected Etat As FilterState, Depart As Double, Horloge As DateTime, Fini As Boolean
        Protected X, Y, W, H, Volume As Integer, Drain As IntPtr

        Protected Friend Function Duree() As Double
            Return If(M Is Nothing, 0, M.Duree)
        End Function

        Protected Friend Function Position() As Double
            If Etat <> FilterState.Running Then Return Depart
            Return Math.Min(Duree(), Depart + (DateTime.Now - Horloge).TotalSeconds)
        End Function

        ''' <summary>Durée d'une image de la vidéo en secondes (0 sans vidéo).</summary>
        Protected Function DureeImage() As Double
            Dim v As Flux = If(M Is Nothing, Nothing, M.Video())
            Return If(v Is Nothing OrElse v.Fps = 0, 0, 1 / v.Fps)
        End Function

        Friend Function Charger(ByVal f As String) As Integer
            M = Media.Sonde(f)
            Dim v As Flux = M.Video()
            If v IsNot Nothing Then W = v.W : H = v.H
            Return If(M.Flux.Count > 0, 0, &H80040216) ' VFW_E_NOT_FOUND
        End Function

        Private Function Fenetre() As Integer
            Return If(W = 0, E_NOINTERFACE, 0)
        End Function

        Private Function Passer(ByVal e As FilterState) As Integer
            Depart = Position() : Horloge = DateTime.Now : Etat = e
            Return 0
        End Function

        Public Function AddFilter(ByVal pFilter As IBaseFilter, ByVal pName As String) As Integer Implements IFilterGraph.AddFilter
            Dim f As Filtre = TryCast(pFilter, Filtre)
            ' Filters from outside this stub are refused with E_POINTER, where DirectShow accepts
            ' any filter and reports E_POINTER only for a null one.
            If f Is Nothing Then Return &H80004003 ' E_POINTER
            f.Graphe = Me : f.Nom = pName : Filtres.Add(f)
            Return 0
        End Function

        Public Function EnumFilters(ByRef ppEnum As IEnumFilters) As Integer Implements IFilterGraph.EnumFilters
            ppEnum = New Enumerateur With {.L = New List(Of IBaseFilter)(Filtres)}
            Return 0
        End Function

        Public Function Connect(ByVal ppinOut As IPin, ByVal ppinIn As IPin) As Integer Implements IGraphBuilder.Connect
            ' Only checks for null pins and links nothing, where DirectShow negotiates a media
            ' type and connects the pins.
            Return If(ppinOut Is Nothing Or ppinIn Is Nothing, &H80004003, 0)
        End Function

        Public Function RenderFile(ByVal lpcwstrFile As String, ByVal lpcwstrPlayList As String) As Integer Implements IGraphBuilder.RenderFile
            ' Only probes the file with ffprobe and adds no filters, so EnumFilters lists none,
            ' where DirectShow builds a whole playback graph.
            Return Charger(lpcwstrFile)
        End Function

        Public Function AddSourceFilter(ByVal lpcwstrFileName As String, ByVal lpcwstrFilterName As String, ByRef ppFilter As IBaseFilter) As Integer Implements IGraphBuilder.AddSourceFilter
            ppFilter = New Source
            AddFilter(ppFilter, lpcwstrFilterName)
            Charger(lpcwstrFileName)
            Return If(IO.File.Exists(M.Fichier), 0, &H80040216) ' VFW_E_NOT_FOUND
        End Function

        Public Function Run() As Integer Implements IMediaControl.Run
            Return Passer(FilterState.Running)
        End Function

        Public Function Pause() As Integer Implements IMediaControl.Pause
            Return Passer(FilterState.Paused)
        End Function

        Public Function [Stop]() As Integer Implements IMediaControl.Stop, IMediaControl.StopWhenReady
            Return Passer(FilterState.Stopped)
        End Function

        Public Function GetState(ByVal msTimeout As Integer, ByRef pfs As FilterState) As Integer Implements IMediaControl.GetState
            pfs = Etat
            Return 0
        End Function

        ''' <summary>En lecture, rend Complete une fois, la fin atteinte ; sinon rend sans attendre.</summary>
        Public Function WaitForCompletion(ByVal msTimeout As Integer, ByRef pEvCode As EventCode) As Integer Implements IMediaEvent.WaitForCompletion
            If Etat <> FilterState.Running Then pEvCode = 0 : Return &H80040227 ' VFW_E_WRONG_STATE
            ' Never blocks for msTimeout: before the end it returns E_ABORT at once, where
            ' DirectShow waits until completion or the timeout.
            Return GetEvent(pEvCode, IntPtr.Zero, IntPtr.Zero, msTimeout)
        End Function

        Public Function GetEvent(ByRef lEventCode As EventCode, ByRef lParam1 As IntPtr, ByRef lParam2 As IntPtr, ByVal msTimeout As Integer) As Integer Implements IMediaEvent.GetEvent
            lEventCode = 0 : lParam1 = IntPtr.Zero : lParam2 = IntPtr.Zero
            ' Completion is the only event ever produced, and no call waits for msTimeout.
            If Fini Or Etat <> FilterState.Running Or Position() < Duree() Then Return E_ABORT
            Fini = True : lEventCode = EventCode.Complete
            Return 0
        End Function

        Public Function FreeEventParams(ByVal lEvCode As EventCode, ByVal lParam1 As IntPtr, ByVal lParam2 As IntPtr) As Integer Implements IMediaEvent.FreeEventParams
            Return 0
        End Function

        Public Function SetNotifyWindow(ByVal hwnd As IntPtr, ByVal lMsg As Integer, ByVal lInstanceData As IntPtr) As Integer Implements IMediaEventEx.SetNotifyWindow
            ' The window and message are ignored; no notification is ever posted.
            Return 0
        End Function

        Public Function get_Duration(ByRef plength As Double) As Integer Implements IMediaPosition.get_Duration
            plength = Duree()
            Return 0
        End Function

        Public Function get_CurrentPosition(ByRef pllTime As Double) As Integer Implements IMediaPosition.get_CurrentPosition
            pllTime = Position()
            Return 0
        End Function

        Public Function put_CurrentPosition(ByVal llTime As Double) As Integer Implements IMediaPosition.put_CurrentPosition
            Depart = Math.Max(0, If(Duree() > 0, Math.Min(llTime, Duree()), llTime))
            Horloge = DateTime.Now : Fini = False
            Return 0
        End Function

        Public Function put_StopTime(ByVal llTime As Double) As Integer Implements IMediaPosition.put_StopTime
            ' The stop time is ignored: playback always runs to the end of the file.
            Return 0
        End Function

        Public Function GetDuration(ByRef pDuration As Long) As Integer Implements IMediaSeeking.GetDuration
            pDuration = CLng(Duree() * 10000000.0)
            Return 0
        End Function

        Public Function GetCurrentPosition(ByRef pCurrent As Long) As Integer Implements IMediaSeeking.GetCurrentPosition
            pCurrent = CLng(Position() * 10000000.0)
            Return 0
        End Function

        Public Function SetPositions(ByVal pCurrent As DsLong, ByVal dwCurrentFlags As AMSeekingSeekingFlags, ByVal pStop As DsLong, ByVal dwStopFlags As AMSeekingSeekingFlags) As Integer Implements IMediaSeeking.SetPositions
            ' Only a current position with exactly AbsolutePositioning is applied; relative
            ' positioning, combined flags and the stop position are ignored, while DirectShow
            ' honours them.
            If pCurrent IsNot Nothing And dwCurrentFlags = AMSeekingSeekingFlags.AbsolutePositioning Then put_CurrentPosition(pCurrent.ToInt64() / 10000000.0)
            Return 0
        End Function

        Public Function put_Visible(ByVal Visible As OABool) As Integer Implements IVideoWindow.put_Visible
            ' Succeeds when the file has video, but no window ever appears.
            Return Fenetre()
        End Function

        Public Function put_Owner(ByVal Owner As IntPtr) As Integer Implements IVideoWindow.put_Owner
            Return Fenetre()
        End Function

        Public Function put_MessageDrain(ByVal Drain As IntPtr) As Integer Implements IVideoWindow.put_MessageDrain
            Me.Drain = Drain
            Return Fenetre()
        End Function

        Public Function get_MessageDrain(ByRef Drain As IntPtr) As Integer Implements IVideoWindow.get_MessageDrain
            Drain = Me.Drain
            Return Fenetre()
        End Function

        Public Function put_WindowStyle(ByVal WindowStyle As WindowStyle) As Integer Implements IVideoWindow.put_WindowStyle
            Return Fenetre()
        End Function

        Public Function get_Width(ByRef pWidth As Integer) As Integer Implements IVideoWindow.get_Width
            pWidth = W
            Return Fenetre()
        End Function

        Public Function get_Height(ByRef pHeight As Integer) As Integer Implements IVideoWindow.get_Height
            pHeight = H
            Return Fenetre()
        End Function

        Public Function put_Left(ByVal Left As Integer) As Integer Implements IVideoWindow.put_Left
            X = Left
            Return Fenetre()
        End Function

        Public Function put_Top(ByVal Top As Integer) As Integer Implements IVideoWindow.put_Top
            Y = Top
            Return Fenetre()
        End Function

        Public Function SetWindowPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer Implements IVideoWindow.SetWindowPosition
            If W = 0 Then Return E_NOINTERFACE
            X = Left : Y = Top : W = Width : H = Height
            Return 0
        End Function

        Public Function GetWindowPosition(ByRef pLeft As Integer, ByRef pTop As Integer, ByRef pWidth As Integer, ByRef pHeight As Integer) As Integer Implements IVideoWindow.GetWindowPosition
            pLeft = X : pTop = Y : pWidth = W : pHeight = H
            Return Fenetre()
        End Function

        Public Function put_Volume(ByVal lVolume As Integer) As Integer Implements IBasicAudio.put_Volume
            ' The value is only kept for get_Volume; nothing is played, so it changes no output.
            Volume = lVolume
            Return Son()
        End Function

        Public Function get_Volume(ByRef plVolume As Integer) As Integer Implements IBasicAudio.get_Volume
            plVolume = Volume
            Return Son()
        End Function

        Private Function Son() As Integer
            Return If(M IsNot Nothing AndAlso M.Flux.Exists(Function(f) f.Type = "audio"), 0, &H80004001) ' E_NOTIMPL
        End Function

        Public Function GetPreferredAspectRatio(ByRef plAspectX As Integer, ByRef plAspectY As Integer) As Integer Implements IBasicVideo2.GetPreferredAspectRatio
            Dim v As Flux = If(M Is Nothing, Nothing, M.Video())
            If v Is Nothing Then Return E_NOINTERFACE
            Dim r As String() = v.Dar.Split(":"c)
            If r.Length = 2 AndAlso Val(r(0)) > 0 AndAlso Val(r(1)) > 0 Then plAspectX = CInt(Val(r(0))) : plAspectY = CInt(Val(r(1))) Else plAspectX = v.W : plAspectY = v.H
            Return 0
        End Function

        Private Class Enumerateur
            Implements IEnumFilters
            Public L As List(Of IBaseFilter)
            Public Function [Next](ByVal cFilters As Integer, ByVal ppFilter As IBaseFilter(), ByVal pcFetched As IntPtr) As Integer Implements IEnumFilters.Next
                If L.Count = 0 Then Return 1 ' S_FALSE
                ' One filter per call whatever cFilters asks, always with S_OK, where DirectShow
                ' fills up to cFilters and returns S_FALSE when fewer remain.
                ppFilter(0) = L(0) : L.RemoveAt(0)
                If pcFetched <> IntPtr.Zero Then Marshal.WriteInt32(pcFetched, 1)
                Return 0
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Filtre du stand-in (base des filtres créables) : une broche d'entrée et une de sortie ; ce que
    ''' le fichier du graphe contient sert à Load, aux flux (IAMStreamSelect) et à GetCurrentImage.
    ''' </summary>
    Public MustInherit Class Filtre
        Implements IBaseFilter, IFileSourceFilter, IAMStreamSelect, ISampleGrabber, IVMRFilterConfig9, IVMRFilterConfig, IVMRWindowlessControl9, IVMRWindowlessControl, IVMRMixerControl9, IVMRMixerControl, IAMDirectSound

        Friend Graphe As FilterGraph, Nom As String = "", Broches As New List(Of IPin)

        Protected Sub New()
            Broches.Add(New Broche With {.F = Me, .Sens = PinDirection.Input, .Nom = "Input"})
            Broches.Add(New Broche With {.F = Me, .Sens = PinDirection.Output, .Nom = "Output"})
        End Sub

        Private Function M() As Media
            Return If(Graphe Is Nothing, Nothing, Graphe.M)
        End Function

        Public Function QueryFilterInfo(ByRef pInfo As FilterInfo) As Integer Implements IBaseFilter.QueryFilterInfo
            pInfo.achName = Nom
            Return 0
        End Function

        Public Function Load(ByVal pszFileName As String, ByVal pmt As AMMediaType) As Integer Implements IFileSourceFilter.Load
            Return If(Graphe Is Nothing, &H8000FFFF, Graphe.Charger(pszFileName)) ' E_UNEXPECTED hors d'un graphe
        End Function

        Public Function Count(ByRef pcStreams As Integer) As Integer Implements IAMStreamSelect.Count
            pcStreams = If(M() Is Nothing, 0, M().Flux.Count)
            Return 0
        End Function

        Public Function Info(ByVal lIndex As Integer, ByRef ppmt As AMMediaType, ByRef pdwFlags As Integer, ByRef plcid As Integer, ByRef pdwGroup As Integer, ByRef ppszName As String, ByRef ppObject As Object, ByRef ppUnk As Object) As Integer Implements IAMStreamSelect.Info
            ' Only the media type is filled; flags, name and the other outputs keep what the
            ' caller passed.
            ppmt = New AMMediaType
            Return If(M() Is Nothing, &H80070057, M().TypeMedia(lIndex, ppmt))
        End Function

        Public Function SetOneShot(ByVal OneShot As Boolean) As Integer Implements ISampleGrabber.SetOneShot, ISampleGrabber.SetBufferSamples
            Return 0
        End Function

        Public Function SetMediaType(ByVal pmt As AMMediaType) As Integer Implements ISampleGrabber.SetMediaType
            Return 0
        End Function

        Public Function GetConnectedMediaType(ByVal pmt As AMMediaType) As Integer Implements ISampleGrabber.GetConnectedMediaType
            Return &H80040209 ' VFW_E_NOT_CONNECTED : aucun échantillon ne circule
        End Function

        Public Function GetCurrentBuffer(ByRef pBufferSize As Integer, ByVal pBuffer As IntPtr) As Integer Implements ISampleGrabber.GetCurrentBuffer
            ' Always fails since no sample reaches the stub, where DirectShow returns the last
            ' buffered sample once buffering is on and data has flowed.
            Return &H80040227 ' VFW_E_WRONG_STATE
        End Function

        Public Function SetNumberOfStreams(ByVal dwMaxStreams As Integer) As Integer Implements IVMRFilterConfig9.SetNumberOfStreams, IVMRFilterConfig.SetNumberOfStreams
            Return 0
        End Function

        Public Function SetRenderingMode(ByVal Mode As VMR9Mode) As Integer Implements IVMRFilterConfig9.SetRenderingMode
            Return 0
        End Function

        Public Function SetRenderingMode(ByVal Mode As VMRMode) As Integer Implements IVMRFilterConfig.SetRenderingMode
            Return 0
        End Function

        Public Function SetVideoPosition(ByVal lpSRCRect As DsRect, ByVal lpDSTRect As DsRect) As Integer Implements IVMRWindowlessControl9.SetVideoPosition, IVMRWindowlessControl.SetVideoPosition
            Return 0
        End Function

        Public Function SetVideoClippingWindow(ByVal hwnd As IntPtr) As Integer Implements IVMRWindowlessControl9.SetVideoClippingWindow, IVMRWindowlessControl.SetVideoClippingWindow
            Return 0
        End Function

        ''' <summary>L'image à la position du graphe, en taille native, 32 bits, mémoire CoTaskMem.</summary>
        Public Function GetCurrentImage(ByRef lpDib As IntPtr) As Integer Implements IVMRWindowlessControl9.GetCurrentImage
            lpDib = IntPtr.Zero
            Dim v As Flux = If(M() Is Nothing, Nothing, M().Video())
            If v Is Nothing Then Return FilterGraph.E_FAIL
            lpDib = Marshal.AllocCoTaskMem(M().Dib(0, v.W, v.H, 32, IntPtr.Zero))
            If M().Dib(Graphe.Position(), v.W, v.H, 32, lpDib) > 0 Then Return 0
            Marshal.FreeCoTaskMem(lpDib) : lpDib = IntPtr.Zero
            Return FilterGraph.E_FAIL
        End Function
    End Class

    Friend Class Broche
        Implements IPin
        Public F As IBaseFilter, Sens As PinDirection, Nom As String
        Public Function QueryPinInfo(ByRef pInfo As PinInfo) As Integer Implements IPin.QueryPinInfo
            pInfo = New PinInfo With {.filter = F, .dir = Sens, .name = Nom}
            Return 0
        End Function
        Public Function EnumMediaTypes(ByRef ppEnum As IEnumMediaTypes) As Integer Implements IPin.EnumMediaTypes
            ppEnum = New TypesBroche
            Return 0
        End Function
    End Class

    ''' <summary>Types proposés par une broche : aucun, aucun échantillon ne circule.</summary>
    Friend Class TypesBroche
        Implements IEnumMediaTypes
        Public Function [Next](ByVal cMediaTypes As Integer, ByVal ppMediaTypes As AMMediaType(), ByVal pcFetched As IntPtr) As Integer Implements IEnumMediaTypes.Next
            If pcFetched <> IntPtr.Zero Then Marshal.WriteInt32(pcFetched, 0)
            Return 1 ' S_FALSE
        End Function
    End Class

    Friend Class Source
        Inherits Filtre
    End Class

    <Guid("51b4abf3-748f-4e3b-a276-c828330e926a")> Public Class VideoMixingRenderer9
        Inherits Filtre
    End Class

    <Guid("b87beb7b-8d29-423f-ae4d-6582c10175ac")> Public Class VideoMixingRenderer
        Inherits Filtre
    End Class

    <Guid("70e102b0-5556-11ce-97c0-00aa0055595a")> Public Class VideoRenderer
        Inherits Filtre
    End Class

    <Guid("e30629d1-27e5-11ce-875d-00608cb78066")> Public Class AudioRender
        Inherits Filtre
    End Class

    <Guid("c1f400a0-3f08-11d3-9f0b-006008039e37")> Public Class SampleGrabber
        Inherits Filtre
    End Class

    <Guid("afb6c280-2c41-11d3-8a60-0000f81e0e4a")> Public Class MPEG2Demultiplexer
        Inherits Filtre
    End Class

    Friend Class Compresseur
        Inherits Filtre
    End Class

    ''' <summary>Multiplexeur de sortie : il n'écrit rien.</summary>
    Friend Class Multiplexeur
        Inherits Filtre
        Implements IFileSinkFilter
    End Class

    ''' <summary>Construit les graphes d'écriture : filtres ajoutés et reliés, aucun fichier écrit.</summary>
    <Guid("bf87b6e1-8c27-11d0-b3f0-00aa003761c5")> Public Class CaptureGraphBuilder2
        Implements ICaptureGraphBuilder2
        Private Graphe As IGraphBuilder

        Public Function SetFiltergraph(ByVal pfg As IGraphBuilder) As Integer Implements ICaptureGraphBuilder2.SetFiltergraph
            Graphe = pfg
            Return 0
        End Function

        Public Function SetOutputFileName(ByVal pType As Guid, ByVal lpstrFile As String, ByRef ppf As IBaseFilter, ByRef ppSink As IFileSinkFilter) As Integer Implements ICaptureGraphBuilder2.SetOutputFileName
            If Graphe Is Nothing Then Return &H8000FFFF ' E_UNEXPECTED
            ' The file name and subtype are ignored and nothing is written, where DirectShow
            ' creates a multiplexer and a file writer for lpstrFile.
            Dim mux As New Multiplexeur
            ppf = mux : ppSink = mux
            Return Graphe.AddFilter(mux, "Mux")
        End Function

        Public Function RenderStream(ByVal PinCategory As Guid, ByVal MediaType As Guid, ByVal pSource As Object, ByVal pfCompressor As IBaseFilter, ByVal pfRenderer As IBaseFilter) As Integer Implements ICaptureGraphBuilder2.RenderStream
            ' Only checks for null arguments and connects nothing; a null renderer is refused with
            ' E_POINTER here, where DirectShow then picks a default renderer.
            Return If(pSource Is Nothing Or pfRenderer Is Nothing, &H80004003, 0) ' E_POINTER
        End Function
    End Class

End Namespace

' Stand-in pour DirectShow (DirectShowLib / quartz.dll) : énumérations, structures, GUID et
' classes d'aide (DsError, DsUtils, DsFindPin, DsDevice, DsLong) que les programmes appellent.
' DsDevice ne nomme que les compresseurs du stand-in ; les GUID sont ceux de Windows.
Imports System.Runtime.InteropServices

Namespace DirectShowLib

    Public Enum OABool
        [False] = 0
        [True] = -1
    End Enum

    Public Enum FilterState
        Stopped
        Paused
        Running
    End Enum

    Public Enum EventCode
        Complete = 1
        UserAbort = 2
        ErrorAbort = 3
        Paused = &HE
    End Enum

    Public Enum PinDirection
        Input
        Output
    End Enum

    <Flags()> Public Enum AMSeekingSeekingFlags
        NoPositioning = 0
        AbsolutePositioning = 1
    End Enum

    <Flags()> Public Enum WindowStyle
        ClipChildren = &H2000000
        ClipSiblings = &H4000000
        Child = &H40000000
    End Enum

    Public Enum VMR9Mode
        Windowed = 1
        Windowless = 2
    End Enum

    Public Enum VMRMode
        Windowed = 1
        Windowless = 2
    End Enum

    Public Structure DsRect
        Public left, top, right, bottom As Integer
        Public Sub New(ByVal l As Integer, ByVal t As Integer, ByVal r As Integer, ByVal b As Integer)
            left = l : top = t : right = r : bottom = b
        End Sub
    End Structure

    Public Structure BitmapInfoHeader
        Public Size, Width, Height As Integer
        Public Planes, BitCount As Short
        Public Compression, ImageSize, XPelsPerMeter, YPelsPerMeter, ClrUsed, ClrImportant As Integer
    End Structure

    Public Structure VideoInfoHeader
        Public SrcRect, TargetRect As DsRect
        Public BitRate, BitErrorRate As Integer
        Public AvgTimePerFrame As Long
        Public BmiHeader As BitmapInfoHeader
    End Structure

    Public Structure VideoInfoHeader2
        Public SrcRect, TargetRect As DsRect
        Public BitRate, BitErrorRate As Integer
        Public AvgTimePerFrame As Long
        Public InterlaceFlags, CopyProtectFlags, PictAspectRatioX, PictAspectRatioY, ControlFlags, Reserved2 As Integer
        Public BmiHeader As BitmapInfoHeader
    End Structure

    Public Structure WaveFormatEx
        Public wFormatTag, nChannels As Short
        Public nSamplesPerSec, nAvgBytesPerSec As Integer
        Public nBlockAlign, wBitsPerSample, cbSize As Short
    End Structure

    Public Structure PinInfo
        Public filter As IBaseFilter
        Public dir As PinDirection
        Public name As String
    End Structure

    Public Structure FilterInfo
        Public achName As String
    End Structure

    Public Class AMMediaType
        Public majorType, subType, formatType As Guid
        Public formatPtr As IntPtr
    End Class

    ''' <summary>Position ou durée en unités de 100 ns ; 0 (Integer) s'y convertit.</summary>
    Public Class DsLong
        Private v As Long
        Public Sub New(ByVal v As Long)
            Me.v = v
        End Sub
        Public Shared Function FromInt64(ByVal v As Long) As DsLong
            Return New DsLong(v)
        End Function
        Public Function ToInt64() As Long
            Return v
        End Function
        Public Shared Widening Operator CType(ByVal v As Long) As DsLong
            Return New DsLong(v)
        End Operator
    End Class

    Public NotInheritable Class MediaType
        Public Shared ReadOnly Video As New Guid("73646976-0000-0010-8000-00AA00389B71")
        Public Shared ReadOnly Audio As New Guid("73647561-0000-0010-8000-00AA00389B71")
    End Class

    Public NotInheritable Class MediaSubType
        Public Shared ReadOnly RGB24 As New Guid("e436eb7d-524f-11ce-9f53-0020af0ba770")
        Public Shared ReadOnly Avi As New Guid("e436eb88-524f-11ce-9f53-0020af0ba770")
    End Class

    Public NotInheritable Class FormatType
        Public Shared ReadOnly VideoInfo As New Guid("05589f80-c356-11ce-bf01-00aa0055595a")
        Public Shared ReadOnly MpegVideo As New Guid("05589f82-c356-11ce-bf01-00aa0055595a")
        Public Shared ReadOnly MpegStreams As New Guid("05589f83-c356-11ce-bf01-00aa0055595a")
        Public Shared ReadOnly VideoInfo2 As New Guid("f72a76a0-eb0a-11d0-ace4-0000c0cc16ba")
        Public Shared ReadOnly Mpeg2Video As New Guid("e06d80e3-db46-11cf-b4d1-00805f6cbbea")
    End Class

    Public NotInheritable Class FilterCategory
        Public Shared ReadOnly VideoCompressorCategory As New Guid("33d9a760-90c8-11d0-bd43-00a0c911ce86")
        Public Shared ReadOnly AudioCompressorCategory As New Guid("33d9a761-90c8-11d0-bd43-00a0c911ce86")
        Public Shared ReadOnly LegacyAmFilterCategory As New Guid("083863f1-70de-11d0-bd40-00a0c911ce86")
    End Class

    Public NotInheritable Class DsError
        Public Shared Sub ThrowExceptionForHR(ByVal hr As Integer)
            If hr < 0 Then Throw New COMException(GetErrorText(hr), hr)
        End Sub
        Public Shared Function GetErrorText(ByVal hr As Integer) As String
            ' Only formats the code in hexadecimal, where DirectShowLib asks quartz.dll
            ' (AMGetErrorText) for the system's description of the error.
            Return "Erreur DirectShow 0x" & hr.ToString("X8")
        End Function
    End Class

    Public NotInheritable Class DsUtils
        Public Shared Sub FreeAMMediaType(ByVal mt As AMMediaType)
            If mt.formatPtr <> IntPtr.Zero Then Marshal.FreeCoTaskMem(mt.formatPtr)
            mt.formatPtr = IntPtr.Zero
        End Sub
    End Class

    Public NotInheritable Class DsFindPin
        ''' <summary>La broche n° iIndex de ce sens, Nothing s'il n'y en a pas.</summary>
        Public Shared Function ByDirection(ByVal vSource As IBaseFilter, ByVal vDir As PinDirection, ByVal iIndex As Integer) As IPin
            Dim f As Filtre = TryCast(vSource, Filtre)
            ' Filters not created by this stub give Nothing here, where DirectShowLib enumerates
            ' the pins of any filter.
            If f Is Nothing Then Return Nothing
            Dim l As List(Of IPin) = f.Broches.FindAll(Function(p) CType(p, Broche).Sens = vDir)
            Return If(iIndex < l.Count, l(iIndex), Nothing)
        End Function
    End Class

    ''' <summary>Périphériques d'une catégorie : seuls les compresseurs du stand-in sont nommés.</summary>
    Public Class DsDevice
        Public ReadOnly Property Name As String
        Public ReadOnly Property Mon As Moniker
        Private Sub New(ByVal n As String)
            Name = n : Mon = New Moniker With {.Nom = n}
        End Sub
        Public Shared Function GetDevicesOfCat(ByVal cat As Guid) As DsDevice()
            ' Fixed names for the video and audio compressor categories and none for any other,
            ' where DirectShowLib lists the devices actually registered on the system.
            Dim noms As String() = {}
            If cat = FilterCategory.VideoCompressorCategory Then noms = {"MJPEG Compressor", "DV Video Encoder"}
            If cat = FilterCategory.AudioCompressorCategory Then noms = {"PCM", "MPEG Layer-3", "GSM 6.10"}
            Return Array.ConvertAll(noms, Function(n) New DsDevice(n))
        End Function
    End Class

    ''' <summary>Moniker d'un périphérique : BindToObject rend son filtre (sans page de propriétés).</summary>
    Public Class Moniker
        Friend Nom As String
        Public Sub BindToObject(ByVal pbc As Object, ByVal pmkToLeft As Object, ByRef riidResult As Guid, ByRef ppvResult As Object)
            ' Always yields a new stub compressor carrying the device name and ignores the bind
            ' context and riidResult, unlike a system moniker, which binds to the registered
            ' filter.
            ppvResult = New Compresseur With {.Nom = Nom}
        End Sub
    End Class

    Public Structure DsCAUUID
        Public cElems As Integer
        Public pElems As IntPtr
    End Structure

End Namespace

Namespace DirectShowLib.Dvd
    Friend Class Aucun
    End Class
End Namespace

Namespace DirectShowLib.Utils
    Friend Class Aucun
    End Class
End Namespace

' Stand-in pour DirectShow Editing Services (DirectShowLib.DES / qedit.dll) : MediaDet, le détecteur
' de média. Flux, cadence et durée viennent de ffprobe ; GetBitmapBits décode l'image demandée avec
' ffmpeg (DIB 24 bits de bas en haut : BitmapInfoHeader puis lignes alignées sur 4 octets).
Imports System.Runtime.InteropServices

Namespace DirectShowLib.DES

    Public Interface IMediaDet
        Function put_Filename(ByVal newVal As String) As Integer
        Function get_OutputStreams(ByRef pVal As Integer) As Integer
        Function put_CurrentStream(ByVal newVal As Integer) As Integer
        Function get_StreamType(ByRef pVal As Guid) As Integer
        Function get_StreamMediaType(ByVal pVal As AMMediaType) As Integer
        Function get_FrameRate(ByRef pVal As Double) As Integer
        Function get_StreamLength(ByRef pVal As Double) As Integer
        Function GetBitmapBits(ByVal StreamTime As Double, ByRef pBufferSize As Integer, ByVal pBuffer As IntPtr, ByVal Width As Integer, ByVal Height As Integer) As Integer
    End Interface

    <Guid("65bd0711-24d2-4ff7-9324-ed2e5d3abafa")>
    Public Class MediaDet
        Implements IMediaDet

        Private M As New Media, Courant As Integer

        Public Function put_Filename(ByVal newVal As String) As Integer Implements IMediaDet.put_Filename
            M = Media.Sonde(newVal) : Courant = 0
            Return If(M.Flux.Count > 0, 0, &H80040216) ' VFW_E_NOT_FOUND
        End Function

        Public Function get_OutputStreams(ByRef pVal As Integer) As Integer Implements IMediaDet.get_OutputStreams
            pVal = M.Flux.Count
            Return 0
        End Function

        Public Function put_CurrentStream(ByVal newVal As Integer) As Integer Implements IMediaDet.put_CurrentStream
            If newVal < 0 Or newVal >= M.Flux.Count Then Return &H80070057 ' E_INVALIDARG
            Courant = newVal
            Return 0
        End Function

        Public Function get_StreamType(ByRef pVal As Guid) As Integer Implements IMediaDet.get_StreamType
            Dim mt As New AMMediaType
            Dim hr As Integer = M.TypeMedia(Courant, mt)
            pVal = mt.majorType
            DsUtils.FreeAMMediaType(mt)
            Return hr
        End Function

        Public Function get_StreamMediaType(ByVal pVal As AMMediaType) As Integer Implements IMediaDet.get_StreamMediaType
            Return M.TypeMedia(Courant, pVal)
        End Function

        Public Function get_FrameRate(ByRef pVal As Double) As Integer Implements IMediaDet.get_FrameRate
            pVal = If(Courant < M.Flux.Count, M.Flux(Courant).Fps, 0)
            Return 0
        End Function

        Public Function get_StreamLength(ByRef pVal As Double) As Integer Implements IMediaDet.get_StreamLength
            ' Gives the whole file's duration whatever stream is current, where the DirectShow
            ' media detector gives the length of the stream chosen with put_CurrentStream.
            pVal = M.Duree
            Return 0
        End Function

        ''' <summary>pBuffer nul : pBufferSize reçoit la taille de la DIB ; sinon la DIB y est écrite.</summary>
        Public Function GetBitmapBits(ByVal StreamTime As Double, ByRef pBufferSize As Integer, ByVal pBuffer As IntPtr, ByVal Width As Integer, ByVal Height As Integer) As Integer Implements IMediaDet.GetBitmapBits
            If M.Video() Is Nothing Then Return FilterGraph.E_FAIL
            Dim n As Integer = M.Dib(StreamTime, Width, Height, 24, pBuffer)
            If n = 0 Then Return FilterGraph.E_FAIL
            pBufferSize = n
            Return 0
        End Function
    End Class

End Namespace

' Opens the video stream of an AVI file through the Video for Windows avifil32 API, decodes single
' frames at a clamped Position and paints them into a WinForms control. Open must run first: it
' initialises the library and fills the file, stream and frame-decoder handles, plus the cached
' StreamInfo, frame count and FourCC that the properties read. Draw and GetBitmap then fetch the
' frame at Position as a packed DIB and turn it into a managed Bitmap through GDI+ and reflection.
' Draw either scales that frame to fit or draws it with crop margins. Close releases the handles
' in reverse order, and failures in Open or Draw are rethrown by HandleException with diagnostic
' context.
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Public Class AVIFile
    ''' <summary>
    ''' Crop margins are given in source-frame pixels; when all four are zero Draw uses
    ''' aspect-preserving fit mode instead of crop mode.
    ''' </summary>
    Public CropLeft As Integer
    Public CropTop As Integer
    Public CropRight As Integer
    Public CropBottom As Integer

    ''' <summary>
    ''' Native handles filled by Open and released and zeroed by Close, which tests each against
    ''' IntPtr.Zero so a second Close skips them.
    ''' </summary>
    Private AviFileHandle As IntPtr
    Private FrameObject As IntPtr
    Private AviStreamHandle As IntPtr

    Private StreamInfo As AVISTREAMINFO
    ''' <summary>
    ''' Only set by the two-argument Open; while it is Nothing, both Draw overloads paint nothing.
    ''' </summary>
    Private Control As Control

    Private Sourcefile As String
    Private FrameCountValue As Integer
    Private FourCCValue As String
    Private PositionValue As Integer

    Public ReadOnly Property FrameCount() As Integer
        Get
            Return FrameCountValue
        End Get
    End Property

    Public ReadOnly Property FrameRate() As Single
        Get
            ' Rate divided by scale gives frames per second, e.g. 30000 / 1001 is about 29.97;
            ' both are converted to Single first so the division is not integral.
            Return CSng(StreamInfo.dwRate) / CSng(StreamInfo.dwScale)
        End Get
    End Property

    Public ReadOnly Property FourCC() As String
        Get
            Return FourCCValue
        End Get
    End Property

    Public ReadOnly Property FrameSize() As Size
        Get
            ' Uses the frame rectangle's right and bottom as width and height, which equal the
            ' size only while left and top are zero.
            Return New Size(StreamInfo.rcFrame.right, StreamInfo.rcFrame.bottom)
        End Get
    End Property

    Public Property Position() As Integer
        Get
            Return PositionValue
        End Get
        Set(ByVal value As Integer)
            wtrace(String.Format("AvivFile.Position = {0}", value))
            ' Negative values clamp to 0 before the upper bound is checked, so with FrameCount 0
            ' any non-negative value ends up as -1.
            If value < 0 Then
                PositionValue = 0
            ElseIf value > FrameCount - 1 Then
                PositionValue = FrameCount - 1
            Else
                PositionValue = value
            End If
        End Set
    End Property

    Private Function GetFourCC(ByVal value As Integer) As String
        ' BitConverter emits the integer's bytes in machine order, so on a little-endian machine
        ' the least significant byte becomes the first character.
        Return System.Text.Encoding.ASCII.GetString(BitConverter.GetBytes(value))
    End Function

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure RECT
        Dim left As Integer
        Dim top As Integer
        Dim right As Integer
        Dim bottom As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure AVISTREAMINFO
        Dim fccType As UInt32
        Dim fccHandler As UInt32
        Dim dwFlags As UInt32
        Dim dwCaps As UInt32
        Dim wPriority As UInt16
        Dim wLanguage As UInt16
        Dim dwScale As UInt32
        Dim dwRate As UInt32
        Dim dwStart As UInt32
        Dim dwLength As UInt32
        Dim dwInitialFrames As UInt32
        Dim dwSuggestedBufferSize As UInt32
        Dim dwQuality As UInt32
        Dim dwSampleSize As UInt32
        Dim rcFrame As RECT
        Dim dwEditCount As UInt32
        Dim dwFormatChangeCount As UInt32
        ''' <summary>
        ''' A fixed 64-character inline buffer; with CharSet.Auto its byte width follows the
        ''' character set chosen for the AVIStreamInfo entry point.
        ''' </summary>
        <MarshalAsAttribute(UnmanagedType.ByValTStr, SizeConst:=64)> Dim szName As String
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure BITMAPINFOHEADER
        Public biSize As UInt32
        Public biWidth As Int32
        Public biHeight As Int32
        Public biPlanes As Int16
        Public biBitCount As Int16
        Public biCompression As UInt32
        Public biSizeImage As UInt32
        Public biXPelsPerMeter As Int32
        Public biYPelsPerMeter As Int32
        Public biClrUsed As UInt32
        Public biClrImportant As UInt32
    End Structure

    <DllImportAttribute("gdiplus.dll")> _
    Public Shared Function GdipCreateBitmapFromGdiDib(ByVal bminfo As IntPtr, _
                                                      ByVal pixdat As IntPtr, _
                                                      ByRef image As IntPtr) As Integer
    End Function

    <DllImportAttribute("gdiplus.dll")> _
    Public Shared Function GdipCreateHBITMAPFromBitmap(ByVal image As IntPtr, _
                                                       ByRef hbitmap As IntPtr, _
                                                       ByVal bkg As Integer) As Integer
    End Function

    <DllImport("avifil32.dll")> _
    Public Shared Sub AVIFileInit()
    End Sub

    <DllImport("avifil32.dll")> _
    Public Shared Function AVIFileOpen(ByRef ppfile As IntPtr, _
                                       ByVal szFile As String, _
                                       ByVal uMode As Integer, _
                                       ByVal pclsidHandler As IntPtr) As Integer
    End Function

    <DllImport("avifil32.dll")> _
    Public Shared Function AVIFileGetStream(ByVal pfile As IntPtr, _
                                            <Out()> ByRef ppavi As IntPtr, _
                                            ByVal fccType As Integer, _
                                            ByVal lParam As Integer) As Integer
    End Function

    <DllImport("avifil32.dll")> _
    Public Shared Function AVIStreamStart(ByVal pavi As Integer) As Integer
    End Function

    <DllImport("avifil32.dll")> _
    Public Shared Function AVIStreamLength(ByVal pavi As Integer) As Integer
    End Function

    <CLSCompliant(False), DllImportAttribute("avifil32.dll", EntryPoint:="AVIStreamInfo", CharSet:=CharSet.Auto)> _
    Public Shared Function AVIStreamInfo_(ByVal pAVIStream As Integer, _
                                             ByRef psi As AVISTREAMINFO, _
                                             ByVal lSize As Integer) As Integer
    End Function

    <DllImport("avifil32.dll")> _
    Public Shared Function AVIStreamGetFrameOpen(ByVal pAVIStream As IntPtr, _
                                                 ByVal lpbiWanted As Integer) As IntPtr
    End Function

    <DllImport("avifil32.dll")> _
    Public Shared Function AVIStreamGetFrame(ByVal pGetFrameObj As IntPtr, _
                                             ByVal lPos As Integer) As Integer
    End Function

    <DllImport("avifil32.dll")> _
    Public Shared Function AVIStreamGetFrameClose(ByVal pGetFrameObj As IntPtr) As Integer
    End Function

    <DllImport("avifil32.dll")> _
    Public Shared Function AVIStreamRelease(ByVal aviStream As IntPtr) As Integer
    End Function

    <DllImport("avifil32.dll")> _
    Public Shared Function AVIFileRelease(ByVal pfile As IntPtr) As Integer
    End Function

    <DllImport("avifil32.dll")> _
    Public Shared Sub AVIFileExit()
    End Sub

    Public Sub Open(ByVal fileName As String, ByVal c As Control)
        ' Control is assigned only after Open returns, so if Open throws the previous Control
        ' stays in place.
        Open(fileName)
        Control = c
    End Sub

    Public Sub Open(ByVal path As String)
        Try
            Sourcefile = path
            ' Starts the library session that the AVIFileExit call in Close ends.
            AVIFileInit()
            ' OF_SHARE_DENY_WRITE
            Dim mode As Integer = 32
            If AVIFileOpen(AviFileHandle, path, mode, IntPtr.Zero) <> 0 Then
                Throw New Exception("AVIFileOpen failed")
            End If

            ' stream type "vids"
            If AVIFileGetStream(AviFileHandle, AviStreamHandle, 1935960438, 0) <> 0 Then
                Throw New Exception("AVIFileGetStream failed")
            End If

            ' The length is read from the stream handle, so FrameCount and the Position clamp
            ' reflect only this video stream.
            FrameCountValue = AVIStreamLength(AviStreamHandle.ToInt32)

            StreamInfo = New AVISTREAMINFO()
            If AVIStreamInfo_(AviStreamHandle.ToInt32, StreamInfo, _
             Marshal.SizeOf(StreamInfo)) <> 0 Then
                Throw New Exception("AVIStreamInfo failed")
            End If

            FourCCValue = GetFourCC(Convert.ToInt32(StreamInfo.fccHandler))

            ' YV12 streams open the decoder with a different requested-format argument than all
            ' other codecs; both branches fail with an exception when no decoder object comes
            ' back.
            If FourCC = "YV12" Then
                FrameObject = AVIStreamGetFrameOpen(AviStreamHandle, 1)
                If FrameObject = IntPtr.Zero Then
                    Throw New Exception("Failed to decode YV12.")
                End If
            Else
                FrameObject = AVIStreamGetFrameOpen(AviStreamHandle, 0)
                If FrameObject = IntPtr.Zero Then
                    Throw New Exception("AVIStreamGetFrameOpen failed")
                End If
            End If
        Catch ex As Exception
            ' Every failure above is funnelled through HandleException, which always throws, so
            ' Open never returns with a partly opened file silently.
            HandleException(ex)
        End Try
    End Sub

    Public Sub HandleException(ByVal ex As Exception)
        Dim msg As New StringBuilder
        msg.AppendLine("message: " & ex.Message)
        msg.AppendLine("FourCC: " & FourCCValue)
        msg.AppendLine("colordepth: " & Screen.PrimaryScreen.BitsPerPixel.ToString)
        msg.AppendLine("path: " & Sourcefile)
        ' Builds a new exception whose message is the original message plus context, so callers
        ' see the FourCC and path but not the inner exception object.
        Throw New Exception(msg.ToString)
    End Sub

    Public Sub Close()
        ' Release order is decoder, then stream, then file, the reverse of the order in which Open
        ' acquired them.
        If FrameObject <> IntPtr.Zero Then
            AVIStreamGetFrameClose(FrameObject)
            FrameObject = IntPtr.Zero
        End If
        If AviStreamHandle <> IntPtr.Zero Then
            AVIStreamRelease(AviStreamHandle)
            AviStreamHandle = IntPtr.Zero
        End If
        If AviFileHandle <> IntPtr.Zero Then
            AVIFileRelease(AviFileHandle)
            AviFileHandle = IntPtr.Zero
        End If
        AVIFileExit()
    End Sub

    Public Sub Draw()
        If Not Control Is Nothing AndAlso Control.Visible Then
            ' The Graphics is created per call and disposed in Finally, so an exception from the
            ' inner Draw still frees it before HandleException's exception propagates.
            Dim g As Graphics = Control.CreateGraphics
            Try
                Draw(g)
            Finally
                g.Dispose()
            End Try
        End If
    End Sub

    Public Sub Draw(ByVal g As Graphics)
        Try
            wtrace(String.Format("AviFile.Draw = {0}", Position))

            If Not Control Is Nothing AndAlso Control.Visible Then
                If FrameObject <> IntPtr.Zero Then
                    ' AVIStreamGetFrame returns a pointer to a packed DIB (header followed by
                    ' pixels) owned by the decoder; the Bitmap built from it is disposed at the
                    ' end of this branch.
                    Dim img As Image = GetBMPFromDib(New IntPtr(AVIStreamGetFrame(FrameObject, Position)))
                    If CropLeft = 0 AndAlso CropTop = 0 AndAlso CropRight = 0 AndAlso CropBottom = 0 Then
                        Dim r As New RectangleF
                        ' Landscape or square frames fill the client width and portrait frames
                        ' fill the client height, e.g. a 640x480 frame in an 800-wide client gives
                        ' 800 by 800 / 1.333 = 600.
                        If (img.Width / img.Height) >= 1 Then
                            r.Width = Control.ClientRectangle.Width
                            r.Height = CSng(Control.ClientRectangle.Width / (img.Width / img.Height))
                        Else
                            r.Height = Control.ClientRectangle.Height
                            r.Width = CSng(Control.ClientRectangle.Height * (img.Width / img.Height))
                        End If
                        ' Centring uses the control's outer size rather than its client size, so
                        ' with a 500-high control the 600-high example above gets Y = (500 - 600)
                        ' / 2 = -50.
                        r.Y = (Control.Height - r.Height) / 2
                        r.X = (Control.Width - r.Width) / 2

                        g.DrawImage(img, r)
                    Else
                        ' Crop mode stretches the uncropped source region over the whole control
                        ' minus scaled margins, e.g. a 640x480 frame in a 320x240 control gives
                        ' scale 0.5, so CropLeft 20 becomes a 10-pixel left margin.
                        Dim scalex As Single = CSng(Control.Width) / CSng(img.Width)
                        Dim scaley As Single = CSng(Control.Height) / CSng(img.Height)
                        Dim cropx1 As Single = CropLeft * scalex
                        Dim cropx2 As Single = CropRight * scalex
                        Dim cropy1 As Single = CropTop * scaley
                        Dim cropy2 As Single = CropBottom * scaley
                        Dim d As New RectangleF

                        d.X = cropx1
                        d.Y = cropy1
                        d.Width = Control.Width - cropx1 - cropx2
                        d.Height = Control.Height - cropy1 - cropy2

                        ' The source rectangle is in frame pixels: with CropLeft 20 and CropRight
                        ' 0 on a 640-wide frame it starts at X 20 and is 620 wide.
                        Dim rs As New Rectangle
                        rs.X = CropLeft
                        rs.Y = CropTop
                        rs.Width = img.Width - CropLeft - CropRight
                        rs.Height = img.Height - CropTop - CropBottom

                        g.DrawImage(img, d, rs, GraphicsUnit.Pixel)
                        ' White bars are painted over the four margins after the image so the area
                        ' outside the cropped picture is cleared on each draw.
                        Dim b As New SolidBrush(Color.White)
                        g.FillRectangle(b, 0, 0, cropx1, Control.Height)
                        g.FillRectangle(b, 0, 0, Control.Width, cropy1)
                        g.FillRectangle(b, Control.Width - cropx2, 0, cropx2, Control.Height)
                        g.FillRectangle(b, 0, Control.Height - cropy2, Control.Width, cropy2)
                        b.Dispose()
                    End If
                    img.Dispose()
                End If
            End If
        Catch ex As Exception
            HandleException(ex)
        End Try
    End Sub

    Public Function GetBitmap() As Bitmap
        ' Returns a new Bitmap on each call that the caller must dispose; it reads FrameObject
        ' without checking it, so Open must have succeeded first.
        Return GetBMPFromDib(New IntPtr(AVIStreamGetFrame(FrameObject, Position)))
    End Function

    Public Function GetBMPFromDib(ByVal pDIB As IntPtr) As Bitmap
        ' Pixels are taken to start directly after the 40-byte header, with no colour table in
        ' between.
        Dim pPixels As New IntPtr(pDIB.ToInt32 + Marshal.SizeOf(GetType(BITMAPINFOHEADER)))
        ' Looks up the non-public static FromGDIplus of System.Drawing's Bitmap to wrap the native
        ' GDI+ image handle; if that member is absent, method is Nothing and the Invoke below
        ' throws.
        Dim method As MethodInfo = GetType(Bitmap).GetMethod("FromGDIplus", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim pImage As IntPtr = IntPtr.Zero
        Dim status As Integer = GdipCreateBitmapFromGdiDib(pDIB, pPixels, pImage)
        ' A GDI+ status of 0 means success; a zero image handle is rejected as well, so Invoke
        ' never receives an empty handle.
        If status <> 0 OrElse pImage = IntPtr.Zero Then
            Throw New Exception("GdipCreateBitmapFromGdiDib failed")
        End If
        Return CType(method.Invoke(Nothing, New Object() {pImage}), Bitmap)
    End Function

End Class

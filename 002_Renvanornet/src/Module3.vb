' Grabs a still frame from a video file with DirectShow and returns it letterboxed on a 720x576
' black canvas. makepicDS builds a filter graph with a windowless VMR9 renderer, seeks to position
' p while paused, and calls GetCurrentFrame, which copies the renderer's current image into the
' shared bmp field. The interface fields are module state shared by both methods, so
' GetCurrentFrame needs iMC and iWC set by makepicDS first.
Imports System.Runtime.InteropServices
Imports DirectShowLib

Module Module3

#Region "variables accés DS"

    ''' <summary>
    ''' Set by makepicDS and cleared in its Finally block.
    ''' </summary>
    Private FGM As IGraphBuilder
    Private iMC As IMediaControl
    Private iMP As IMediaPosition
    Private iWC As IVMRWindowlessControl9
    Private iBV As IBasicVideo2
    Private iMV As IMediaEvent

#End Region

    ''' <summary>
    ''' Written by GetCurrentFrame, then resized and disposed by makepicDS.
    ''' </summary>
    Dim bmp As Bitmap

    Public Sub GetCurrentFrame()
        bmp = Nothing
        Dim pData As IntPtr
        Dim bih As BitmapInfoHeader

        Try
            iMC.Pause()
            ' GetCurrentImage returns a CoTaskMem block holding a BITMAPINFOHEADER followed by the
            ' pixel data.
            iWC.GetCurrentImage(pData)
            bih =  _
             CType(Marshal.PtrToStructure(pData, GetType(BitmapInfoHeader)),  _
             BitmapInfoHeader)
            ' Pixels start right after the header, whose Size field gives its length.
            Dim ptr As IntPtr = New IntPtr(pData.ToInt64() + bih.Size)
            Dim pxf As System.Drawing.Imaging.PixelFormat
            Select Case bih.BitCount
                Case 24
                    pxf = Drawing.Imaging.PixelFormat.Format24bppRgb
                Case 32
                    pxf = Drawing.Imaging.PixelFormat.Format32bppRgb
                Case 48
                    pxf = Drawing.Imaging.PixelFormat.Format48bppRgb
            End Select

            ' Stride is width times bytes per pixel, e.g. 720 pixels at 24 bits gives 2160 bytes
            ' per row.
            bmp = New Bitmap(bih.Width, bih.Height, bih.Width * (bih.BitCount >> 3), pxf, ptr)
            ' DIB rows are stored bottom-up, so the image is flipped vertically.
            bmp.RotateFlip(RotateFlipType.RotateNoneFlipY)
            bmp = bmp.Clone(New Rectangle(0, 0, bmp.Width, bmp.Height), pxf) ' copie : le tampon de GetCurrentImage est libéré ci-dessous

        Catch ex As Exception
            If Debugger.IsAttached Then
            End If
        Finally
            Marshal.FreeCoTaskMem(pData)
        End Try

    End Sub

    Public Function makepicDS(ByVal source As String, ByVal pbox As PictureBox, Optional ByVal p As Double = 0, Optional ByVal w As Int32 = 32, Optional ByVal h As Int32 = 32) As Bitmap
        Dim res As Bitmap = Nothing
        ' Releases a graph left by an earlier call before building a new one.
        If (Not (FGM) Is Nothing) Then
            iMC.Stop()
            If Marshal.IsComObject(FGM) Then Marshal.ReleaseComObject(FGM)
            FGM = Nothing
            iMP = Nothing
            iMC = Nothing
            iWC = Nothing
            iMV = Nothing
        End If
        Try
            FGM = CType(New FilterGraph, IGraphBuilder)
            Dim hr As Int32
            Dim bFF As IBaseFilter = CType(New VideoMixingRenderer9, IBaseFilter)
            FGM.AddFilter(bFF, "Video Mixing Renderer 9")
            Dim config As IVMRFilterConfig9 = CType(bFF, IVMRFilterConfig9)
            ' Windowless mode must be chosen before the renderer is connected by RenderFile.
            config.SetRenderingMode(VMR9Mode.Windowless)
            iWC = CType(bFF, IVMRWindowlessControl9)
            If (pbox IsNot Nothing) Then
                iWC.SetVideoClippingWindow(pbox.Handle)
            End If
            FGM.RenderFile(source, CStr(0))
            iMP = CType(FGM, IMediaPosition)
            iMC = CType(FGM, IMediaControl)
            iMV = CType(FGM, IMediaEvent)
            iBV = CType(FGM, IBasicVideo2)

            ' Run then Pause cues the graph so a frame is presented at the seek position.
            iMC.Run()
            iMC.Pause()
            iMP.put_CurrentPosition(p)
            GetCurrentFrame()
            GetCurrentFrame()
            Dim outAspectX As Int32
            Dim outAspectY As Int32
            iBV.GetPreferredAspectRatio(outAspectX, outAspectY)
            Dim APR As Double
            ' A ratio of 16 and 9 gives APR of about 1.778.
            If (outAspectX <> 0) And (outAspectY <> 0) Then
                APR = outAspectX / outAspectY
            Else
                APR = Val(getinfofile(source, "AspectRatio", StreamKind.Visual))
                If APR = 0 Then
                    ' Val reads the leading number, so a value like "16:9" gives 16 and selects
                    ' 16/9; anything else falls back to 4/3.
                    If (Val(getinfo_ffmpeg(source, "aspectratio")) = 16) Then
                        APR = 16 / 9
                    Else
                        APR = 4 / 3
                    End If
                End If
            End If
            hr = h
            ' With h = 32 and APR = 16/9, 56.9 rounds to 57, then the next line makes it even: 56.
            Dim wr As Int32 = h * APR
            wr -= (wr Mod 2)


            If (Not (bmp) Is Nothing) Then
                ' Passing -1 for either size keeps the frame's native dimensions.
                If (w <> -1) And (h <> -1) Then
                    bmp = bmp.GetThumbnailImage(w, h, Nothing, System.IntPtr.Zero)
                End If
                Dim BMPTEMP As New Bitmap(720, 576)
                Dim grtemp As Graphics = Graphics.FromImage(BMPTEMP)

                grtemp.Clear(System.Drawing.Color.Black)
                ' Drawn full width at height 720/APR, centred vertically: for 16/9 the height is
                ' 405 and the top offset CInt(85.5) = 86; for 4/3 it is 540 and 18.
                grtemp.DrawImage(bmp, 0, CInt((BMPTEMP.Height - CInt(BMPTEMP.Width / APR)) / 2), BMPTEMP.Width, CInt(BMPTEMP.Width / APR))
                grtemp.Dispose() ' sous Mono (libgdiplus), le dessin n'est reporté dans l'image qu'à la libération du Graphics
                bmp.Dispose()
                res = BMPTEMP
            End If

        Catch ex As Exception
            If Debugger.IsAttached Then
            End If
        Finally
            ' Runs on success or failure, so no graph outlives the call.
            If Marshal.IsComObject(FGM) Then Marshal.ReleaseComObject(FGM)
            FGM = Nothing
            iMP = Nothing
            iMC = Nothing
            iWC = Nothing
            iMV = Nothing

        End Try
        Return res
    End Function

End Module

' Shows a still frame from the video selected in Form1's list and exports one frame or a series of
' evenly spaced frames as image files. openDS builds a DirectShow graph that renders the source
' into a windowless VMR9 clipped to a picture box and leaves it paused. GetCurrentFrame copies the
' renderer's current image into the shared bmp field. getimage and savepic seek through iMP, call
' GetCurrentFrame, then shrink and letterbox the frame into PictureBox1. openDS must run before
' any seek or grab, and get_ar needs the iBV it sets.
Imports DirectShowLib
Imports System.Drawing.Imaging
Imports System.Drawing
Public Class Form6
#Region "Declarations"
    'For display
    Private FGM As DirectShowLib.IGraphBuilder
    Private iMC As DirectShowLib.IMediaControl
    Private iMP As DirectShowLib.IMediaPosition
    Private iWC As DirectShowLib.IVMRWindowlessControl9 '(to control video display window)
    Private iBV As DirectShowLib.IBasicVideo2 '(to get video dimensions)
    Private iMV As DirectShowLib.IMediaEvent
    'Pour générer les images
    Private bmp As Bitmap
    ''' <summary>
    ''' Set in Form6_Load only after the first preview, so they are still 0 during that first
    ''' getimage call, which then works out its own ratio and size.
    ''' </summary>
    Private ar As Double
    Private preview_w, preview_h As Integer
#End Region
    ''' <summary>
    ''' Tries the renderer's preferred ratio first, then the getinfofile "AspectRatio" value, then
    ''' the getinfo_ffmpeg value; iBV must already come from openDS.
    ''' </summary>
    Public Function get_ar(ByVal source As String)
        Dim ar As Double
        Dim ar_x, ar_y As Integer
        iBV.GetPreferredAspectRatio(ar_x, ar_y) ' Récupère la résolution exacte de la vidéo SOURCE

        If ar_x <> 0 And ar_y <> 0 Then
            ' For example, a preferred ratio of 16:9 gives 1.777.
            ar = ar_x / ar_y 'ratio courant
        Else
            'capacité mediadecode :
            ar = Val(getinfofile((source), "AspectRatio", StreamKind.Visual))
            If ar = 0 Then
                ' si pas de ratio inscrit en AR (données cassées) on verifie si le format est different de 4/3, si différent on force en 16/9
                Dim aspectratio As String
                aspectratio = getinfo_ffmpeg(source, "aspectratio")
                ' Val reads only the leading number, so a value starting with 16 selects 16/9 and
                ' every other value falls back to 4/3.
                If Val(aspectratio) = 16 Then
                    ar = (16) / (9)
                Else
                    ar = (4) / (3) 'PAR 16/15
                End If
            End If
        End If
        Return ar
    End Function
    Private Sub Form6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.SelectedIndex = 0
        If Form1.ListView1.SelectedItems.Count > 0 Then
            ' Tag keeps the source used later by the buttons and the track bar: either a generated
            ' Avisynth script or the file path itself.
            If My.Settings.PREVIEW_AVS = True And GetAvisynth() = True Then
                Tag = make_avs(Form1.ListView1.SelectedItems(0).SubItems(1).Text, "VGA", PictureBox1.Width, PictureBox1.Height, False, "RGB32", True, Nothing, GetTempDir_Windows & "snapshot.avs")
            Else
                Tag = Form1.ListView1.SelectedItems(0).SubItems(1).Text
            End If
            ' FGM is Nothing here, so this call opens the graph on the plain file path and sizes
            ' the preview from its own aspect ratio.
            getimage(Form1.ListView1.SelectedItems(0).SubItems(1).Text, PictureBox1, preview_w, preview_h, TrackBar1.Value, ar)
            ar = get_ar(Form1.ListView1.SelectedItems(0).SubItems(1).Text)
            preview_h = PictureBox1.Height
            ' Example: a height of 240 at 16/9 gives 426.67, rounded to 427 on assignment, then
            ' trimmed to the even width 426.
            preview_w = PictureBox1.Height * ar
            preview_w = preview_w - (preview_w Mod 2) 'Retrait des pixels impairs invalides
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Releases any previous graph before building a new one, so calling it again switches the
    ''' whole form to a new source.
    ''' </summary>
    Sub openDS(ByVal source As String, ByVal pbox As PictureBox)
        If FGM IsNot Nothing Then
            If iMC IsNot Nothing Then iMC.Stop()
            If iWC IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(iWC) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(iWC)
            If System.Runtime.InteropServices.Marshal.IsComObject(FGM) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(FGM)
        End If
        FGM = New FilterGraph
        ' The VMR9 is added and set to windowless mode before RenderFile, so RenderFile connects
        ' the video stream to this renderer and draws it inside pbox.
        Dim VMR9 As IBaseFilter = New VideoMixingRenderer9
        FGM.AddFilter(VMR9, "Video Mixing Renderer 9")
        Dim vc As IVMRFilterConfig9 = VMR9
        vc.SetRenderingMode(VMR9Mode.Windowless)
        iWC = DirectCast(VMR9, DirectShowLib.IVMRWindowlessControl9)
        iWC.SetVideoClippingWindow(pbox.Handle)
        FGM.RenderFile(source, 0)
        iMP = DirectCast(FGM, DirectShowLib.IMediaPosition)
        iMC = DirectCast(FGM, IMediaControl)
        iBV = DirectCast(FGM, IBasicVideo2)
        ' Run then Pause leaves the graph paused on a frame, which GetCurrentImage needs.
        iMC.Run()
        iMC.Pause()
    End Sub
    ''' <summary>
    ''' GetCurrentImage returns one COM-allocated block holding a BitmapInfoHeader followed by
    ''' bottom-up pixel rows; the copy is flipped vertically to stand upright, and the block is
    ''' freed in Finally whether or not the grab worked.
    ''' </summary>
    Sub GetCurrentFrame()
        Dim bmpPtr As IntPtr
        Dim bmiHdr As BitmapInfoHeader
        Dim dataPtr As IntPtr
        Dim pixFmt As PixelFormat
        bmp = Nothing
        Try
            iMC.Pause()
            iWC.GetCurrentImage(bmpPtr) 'Grabs image data into the variable ptr
            bmiHdr = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(bmpPtr, GetType(BitmapInfoHeader)), BitmapInfoHeader) 'This structure will be populated by a call to GetCurrentImage
            ' Pixels start right after the header, Size bytes into the block.
            dataPtr = New IntPtr(bmpPtr.ToInt64() + bmiHdr.Size) 'we need the BitmapInfoHeader to get the correct offset to it. 
            ' Only 24, 32 and 48 bits per pixel are mapped. The stride pads each row to 4 bytes:
            ' width 721 at 24 bits gives (17304+31)\32*4 = 2164 bytes.
            Select Case bmiHdr.BitCount
                Case 24
                    pixFmt = PixelFormat.Format24bppRgb
                Case 32
                    pixFmt = PixelFormat.Format32bppRgb
                Case 48
                    pixFmt = PixelFormat.Format48bppRgb
            End Select
            'Load directshow image into Bitmap
            Using raw As New Bitmap(bmiHdr.Width, bmiHdr.Height, ((bmiHdr.Width * bmiHdr.BitCount + 31) \ 32) * 4, pixFmt, dataPtr)
                bmp = raw.Clone(New Rectangle(0, 0, raw.Width, raw.Height), pixFmt) ' copie : le tampon de GetCurrentImage est libéré ci-dessous
            End Using
            'Flip it
            bmp.RotateFlip(RotateFlipType.Rotate180FlipX)
        Catch ex As Exception
            If Debugger.IsAttached Then
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(bmpPtr)
        End Try
    End Sub
    ''' <summary>
    ''' du is in milliseconds, or 0 to use the graph duration in seconds; nbrimg is the number of
    ''' frames to take across that span, saved in a new subfolder named after the source.
    ''' </summary>
    Sub savepic(ByVal source As String, ByVal path As String, ByVal du As Double, Optional ByVal nbrimg As Double = 0.04)
        Dim current_pos As Double
        Dim name As String = sans_extension(New IO.FileInfo(source).Name)
        Dim fichier As New IO.DirectoryInfo(path & IO.Path.DirectorySeparatorChar & name)
        fichier.Create()
        iMP.put_CurrentPosition(0)
        If du = 0 Then
            iMP.get_Duration(du)
        Else
            du = du / 1000
        End If
        Dim i As Integer
        ' For example, 60000 ms gives 60 s, and 10 images are then 6 s apart, starting at 0.
        Dim du_img As Double = du / nbrimg
        While i < (nbrimg)
            GetCurrentFrame()
            ' i goes up before a failed grab is skipped, so files are numbered from 000001 and a
            ' failed grab leaves a gap in the numbering.
            i = i + 1
            iMP.get_CurrentPosition(current_pos)
            iMP.put_CurrentPosition(current_pos + du_img)
            If bmp Is Nothing Then Continue While
            Dim filename As String
            ' The combo box picks the format: 0 JPEG, 1 BMP, 2 PNG, 3 TIFF; any other index saves
            ' nothing but still updates the preview.
            Select Case ComboBox1.SelectedIndex
                Case 0
                    filename = fichier.FullName & IO.Path.DirectorySeparatorChar & Format(i, "000000") & ".jpg"
                    bmp.Save(filename, System.Drawing.Imaging.ImageFormat.Jpeg)
                Case 1
                    filename = fichier.FullName & IO.Path.DirectorySeparatorChar & Format(i, "000000") & ".bmp"
                    bmp.Save(filename, System.Drawing.Imaging.ImageFormat.Bmp)
                Case 2
                    filename = fichier.FullName & IO.Path.DirectorySeparatorChar & Format(i, "000000") & ".png"
                    bmp.Save(filename, System.Drawing.Imaging.ImageFormat.Png)
                Case 3
                    filename = fichier.FullName & IO.Path.DirectorySeparatorChar & Format(i, "000000") & ".tif"
                    bmp.Save(filename, System.Drawing.Imaging.ImageFormat.Tiff)
            End Select

            ' After saving at full size, the frame is shrunk and letterboxed into PictureBox1, and
            ' Refresh repaints it so progress shows while the loop keeps the UI thread busy.
            Dim thumb = bmp.GetThumbnailImage(preview_w, preview_h, Nothing, Nothing)
            bmp.Dispose()
            bmp = thumb
            Dim temp_pic As New Bitmap(PictureBox1.Width, PictureBox1.Height)
            Dim g As Graphics = System.Drawing.Graphics.FromImage(temp_pic)
            g.Clear(Color.Black)
            g.DrawImage(bmp, 0, CSng((temp_pic.Height - (temp_pic.Width / ar)) / 2), temp_pic.Width, CSng(temp_pic.Width / ar))
            g.Dispose()
            bmp.Dispose()
            Dim old_pic As Image = PictureBox1.Image
            PictureBox1.Image = temp_pic
            If old_pic IsNot Nothing Then old_pic.Dispose()
            Me.Refresh()
        End While
    End Sub
    ''' <summary>
    ''' frame is a percentage of the duration. The graph opens only on the first call; later calls
    ''' reuse it whatever source is passed. A local_ar of 0 makes the method compute the ratio and
    ''' preview size itself.
    ''' </summary>
    Function getimage(ByVal source As String, ByVal pbox As PictureBox, ByVal w As Integer, ByVal h As Integer, ByVal frame As Double, ByVal local_ar As Double) As Bitmap
        Try
            If FGM Is Nothing Then
                openDS(source, pbox)
            End If
            If local_ar = 0 Then
                local_ar = get_ar(source)
                h = pbox.Height
                w = pbox.Height * local_ar
                w = w - (w Mod 2) 'Retrait des pixels impairs invalides
            End If
            Dim temp_pic As Bitmap
            Dim du As Double
            iMP.get_Duration(du)
            ' When the graph reports no duration, the getinfofile value for the item selected in
            ' Form1 is used, converted from milliseconds to seconds.
            If du = 0 Then
                'Pour les ASF
                du = Val(getinfofile(Form1.ListView1.SelectedItems(0).SubItems(1).Text, "Duration", StreamKind.Visual)) / 1000
            End If
            ' Example: 120 s at a track bar value of 25 seeks to 30 s.
            frame = du * frame / 100 '(frame(milliseconds)/duration(secondes)*100 pour obtenir pourcentage
            iMP.put_CurrentPosition(frame)
            GetCurrentFrame()
            ' Seeking again and reading the position back lets the stream settle on a frame; only
            ' the second grab is kept.
            iMP.put_CurrentPosition(frame)      'Le stream se met ã la position du tn 
            iMP.get_CurrentPosition(frame) 'on regarde ã quelle position il est vraiment

            'We probably won't get it exact, but we can get it close
            GetCurrentFrame()

            Dim thumb = bmp.GetThumbnailImage(w, h, Nothing, Nothing)
            bmp.Dispose()
            bmp = thumb
            temp_pic = New Bitmap(pbox.Width, pbox.Height)
            Dim g As Graphics = System.Drawing.Graphics.FromImage(temp_pic)
            g.Clear(Color.Black)
            ' Drawn at full width with height width/ratio, centred vertically: 320x240 at 16/9
            ' gives height 180 and a 30-pixel band above and below.
            g.DrawImage(bmp, 0, CSng((temp_pic.Height - (temp_pic.Width / local_ar)) / 2), temp_pic.Width, CSng(temp_pic.Width / local_ar))
            g.Dispose()
            bmp.Dispose()
            bmp = temp_pic
            ' The returned bitmap is also PictureBox1's image, so the next call disposes it;
            ' callers must use it right away.
            Dim old_pic As Image = PictureBox1.Image
            PictureBox1.Image = temp_pic
            If old_pic IsNot Nothing Then old_pic.Dispose()
        Catch exa As Exception
            If Debugger.IsAttached Then
                MsgBox(exa.Message)
            End If
        Finally
            Me.Refresh()
        End Try
        ' On an exception this returns whatever bmp holds, which may be Nothing.
        Return bmp
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Cursor = Cursors.WaitCursor
        Dim FolderBrowserDialog1 = New FolderBrowserDialog
        FolderBrowserDialog1.Description = ("Choisir un dossier destination")
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Rebuilds the graph on Tag, so an Avisynth script is used for export when one was
            ' made; later previews keep using this graph.
            openDS(Me.Tag, PictureBox1)
            ' The track bar value is reused here as the number of images, and the duration goes in
            ' as milliseconds.
            savepic(Form1.ListView1.SelectedItems(0).SubItems(1).Text, FolderBrowserDialog1.SelectedPath, Val(getinfofile(Form1.ListView1.SelectedItems(0).SubItems(1).Text, "Duration", StreamKind.Visual)), TrackBar1.Value)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Seeks only when the mouse is released, not on every scroll step.
    ''' </summary>
    Private Sub TrackBar1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseUp
        'Lancer une nouvelle recherche
        getimage(Me.Tag, PictureBox1, preview_w, preview_h, TrackBar1.Value, ar)
        Me.Refresh()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim pic As New SaveFileDialog
        pic.Filter = "JPEG|*.jpg|PNG|*.png|BMP|*.bmp|TIFF|*.tif|Tous|*.*"
        pic.RestoreDirectory = True
        If pic.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' The file gets the letterboxed preview at picture-box size, not the full-size
                ' frame; an extension outside this list saves nothing.
                Select Case getextension(pic.FileName).ToLower
                    Case ".jpg", ".jpeg"
                        getimage(Me.Tag, PictureBox1, preview_w, preview_h, TrackBar1.Value, ar).Save(pic.FileName, Imaging.ImageFormat.Jpeg)
                    Case ".bmp"
                        getimage(Me.Tag, PictureBox1, preview_w, preview_h, TrackBar1.Value, ar).Save(pic.FileName, Imaging.ImageFormat.Bmp)
                    Case ".png"
                        getimage(Me.Tag, PictureBox1, preview_w, preview_h, TrackBar1.Value, ar).Save(pic.FileName, Imaging.ImageFormat.Png)
                    Case ".tif", ".tiff"
                        getimage(Me.Tag, PictureBox1, preview_w, preview_h, TrackBar1.Value, ar).Save(pic.FileName, Imaging.ImageFormat.Tiff)
                End Select
            Catch exa As Exception
                If Debugger.IsAttached Then
                    MsgBox(exa.Message)
                End If
            End Try
        End If
    End Sub
End Class

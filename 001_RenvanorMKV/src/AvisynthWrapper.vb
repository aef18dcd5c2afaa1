' Wraps a native AviSynth library through P/Invoke so scripts can be opened, checked and rendered.
' AviSynthClip owns the native handle: its constructor calls the init entry point, its accessors
' read the info structure filled at that moment, and ReadFrame and ReadAudio copy data into caller
' memory. AviSynthScriptEnvironment only builds clips and holds no native state of its own.
' AvsFile pairs a clip with an optional WinForms control and paints frames through a lazily
' created AvsVideoReader, which copies each frame into a 24-bit bitmap. The module helpers work
' out frame-rate fractions and check scripts by opening short-lived clips inside Using blocks.
Imports System.Runtime.Serialization

Partial Module AvisynthWrapper

#Region " AviSynth Exceptions "

    ''' <summary>
    ''' Raised with the native wrapper's error text whenever an init, frame, audio or variable call
    ''' reports failure; the four constructors only forward to ApplicationException, including the
    ''' serialization one.
    ''' </summary>
    <Serializable()> _
    Public Class AviSynthException
        Inherits ApplicationException

        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class
#End Region

#Region " AviSynth Script Enviroment "

    ''' <summary>
    ''' Factory for clips; it keeps no native handle, so disposing it does not free any clip it
    ''' created, and each clip must be disposed on its own.
    ''' </summary>
    Public Class AviSynthScriptEnvironment
        Implements IDisposable

        ''' <summary>
        ''' Always returns Nothing; the readable error text comes from AviSynthClip.getLastError,
        ''' which asks the native side through the clip's handle.
        ''' </summary>
        Public Shared Function GetLastError() As String
            Return Nothing
        End Function


        ''' <summary>
        ''' Returns a new zero pointer on every call rather than a stored handle.
        ''' </summary>
        Public Function Handle() As IntPtr
            Dim intPtr As New IntPtr()
            Return intPtr
        End Function

        ''' <summary>
        ''' "Import" makes the native side load the file at filepath; forceColorspace is passed as
        ''' its enum name, for example "YV12", which sets the colour space the frames are delivered
        ''' in.
        ''' </summary>
        Public Function OpenScriptFile(ByVal filepath As String, ByVal forceColorspace As AviSynthColorSpace) As AviSynthClip
            Return New AviSynthClip("Import", filepath, forceColorspace, Me)
        End Function

        ''' <summary>
        ''' "Eval" makes the native side evaluate the text itself as a script; the result is typed
        ''' Object, so callers cast it back to AviSynthClip, as AvsFile's constructors do.
        ''' </summary>
        Public Function ParseScript(ByVal script As String, ByVal forcecolorspace As AviSynthColorSpace) As Object
            Return New AviSynthClip("Eval", script, forcecolorspace, Me)
        End Function

        ''' <summary>
        ''' Defaults to RGB24, the layout that AvsVideoReader's 24bpp bitmaps expect.
        ''' </summary>
        Public Function OpenScriptFile(ByVal filepath As String) As Object
            Return Me.OpenScriptFile(filepath, AviSynthColorSpace.RGB24)
        End Function

        Public Function ParseScript(ByVal script As String) As Object
            Return Me.ParseScript(script, AviSynthColorSpace.RGB24)
        End Function

        Private disposedValue As Boolean = False        ' Pour détecter les appels redondants
        ''' <summary>
        ''' Only marks the instance as disposed; the branch holds no work because no native resource
        ''' belongs to the environment.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then


            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

#End Region

#Region " AviSynth Clip "

    Partial Public Class AviSynthClip
        Implements IDisposable

        ''' <summary>
        ''' Sequential layout keeps the fields in declaration order so the native init call can fill
        ''' this structure through a ByRef pointer; reordering, adding or retyping a field would
        ''' shift every value after it.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
        Public Structure AVSDLLVideoInfo
            Public width As Integer
            Public height As Integer

            Public raten As Integer
            Public rated As Integer

            ' pixel aspect ratio
            Public aspectn As Integer
            Public aspectd As Integer
            Public interlaced_frame As Integer
            Public top_field_first As Integer
            Public num_frames As Integer

            ''' <summary>
            ''' Holds the colour space the clip is delivered in, which can differ from the script's
            ''' own colour space returned through the separate originalColorspace argument.
            ''' </summary>
            Public pixel_type As AviSynthColorSpace

            ' audio
            Public audio_samples_per_second As Integer
            Public sample_type As AudioSampleType
            Public nchannels As Integer
            Public num_audio_frames As Integer
            ''' <summary>
            ''' Long, unlike the other counts, because a sample total can exceed the Integer range.
            ''' </summary>
            Public num_audio_samples As Long
        End Structure

#Region "DllImports"
        ''' <summary>
        ''' Declare without Ansi, Unicode or Auto passes the String arguments as ANSI text; avs
        ''' receives the new native handle, and a nonzero return means failure.
        ''' </summary>
        Private Declare Function dimzon_avs_init Lib "AvisynthWrapper.dll" (ByRef avs As IntPtr, ByVal func As String, ByVal arg As String, ByRef vi As AVSDLLVideoInfo, ByRef originalColorspace As AviSynthColorSpace, ByRef originalSampleType As AudioSampleType, ByVal cs As String) As Integer
        Private Declare Function dimzon_avs_init_2 Lib "AvisynthWrapper.dll" (ByRef avs As IntPtr, ByVal func As String, ByVal arg As String, ByRef vi As AVSDLLVideoInfo, ByRef originalColorspace As AviSynthColorSpace, ByRef originalSampleType As AudioSampleType, ByVal cs As String) As Integer
        ''' <summary>
        ''' Takes the handle ByRef, so the native side receives the field's address; CleanUp still
        ''' sets the field to zero afterwards.
        ''' </summary>
        Private Declare Function dimzon_avs_destroy Lib "AvisynthWrapper.dll" (ByRef avs As IntPtr) As Integer
        ''' <summary>
        ''' Writes at most len characters of the last error into sb and returns how many it wrote.
        ''' </summary>
        Private Declare Function dimzon_avs_getlasterror Lib "AvisynthWrapper.dll" (ByVal avs As IntPtr, <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal sb As Text.StringBuilder, ByVal len As Integer) As Integer
        Private Declare Function dimzon_avs_getaframe Lib "AvisynthWrapper.dll" (ByVal avs As IntPtr, ByVal buf As IntPtr, ByVal sampleNo As Long, ByVal samplecount As Long) As Integer
        ''' <summary>
        ''' Copies frame frm into buf, advancing stride bytes per row; buf must cover stride times
        ''' the clip height.
        ''' </summary>
        Private Declare Function dimzon_avs_getvframe Lib "AvisynthWrapper.dll" (ByVal avs As IntPtr, ByVal buf As IntPtr, ByVal stride As Integer, ByVal frm As Integer) As Integer
        Private Declare Function dimzon_avs_getintvariable Lib "AvisynthWrapper.dll" (ByVal avs As IntPtr, ByVal name As String, ByRef val As Integer) As Integer
#End Region
        ''' <summary>
        ''' Native clip handle; zero before init and after CleanUp, and every native call in the
        ''' class passes it.
        ''' </summary>
        Private _avs As IntPtr
        Private _vi As AVSDLLVideoInfo
        Private _colorspace As AviSynthColorSpace
        Private _sampleType As AudioSampleType
        ''' <summary>
        ''' Opens the clip through the native wrapper: func is "Import" (a file) or "Eval" (script text).
        ''' A failure frees the native handle and raises the wrapper's message.
        ''' </summary>
        Public Sub New(ByVal func As String, ByVal arg As String, ByVal forceColorspace As AviSynthColorSpace, ByVal env As AviSynthScriptEnvironment)
            ' The error text must be read before CleanUp, because getLastError queries the native
            ' side through _avs and CleanUp zeroes it; afterwards the handle is freed, so a failed
            ' constructor leaks nothing.
            If dimzon_avs_init_2(_avs, func, arg, _vi, _colorspace, _sampleType, forceColorspace.ToString()) <> 0 Then
                Dim err As String = getLastError()
                CleanUp(False)
                Throw New AviSynthException(err)
            End If
        End Sub

        ''' <summary>
        ''' Zeroing the field after destroy makes a second call skip the native destroy, which lets
        ''' the constructor's failure path and Dispose both call it.
        ''' </summary>
        Private Sub CleanUp(ByVal disposing As Boolean)
            If _avs <> IntPtr.Zero Then dimzon_avs_destroy(_avs)
            _avs = IntPtr.Zero
        End Sub
        ''' <summary>
        ''' Example: if the native call writes 37 characters, Length becomes 37, which drops the
        ''' unused part of the 1024-character buffer.
        ''' </summary>
        Private Function getLastError() As String
            Dim sb As New System.Text.StringBuilder(1024)
            sb.Length = dimzon_avs_getlasterror(_avs, sb, 1024)
            Return sb.ToString()
        End Function

#Region " Video Properties "


        ''' <summary>
        ''' And evaluates both sides, so a clip counts as video only when both dimensions are
        ''' positive; an audio-only clip reports 0 for both.
        ''' </summary>
        Public Function hasVideo() As Boolean
            Return VideoWidth() > 0 And VideoHeight() > 0
        End Function

        Public Function VideoWidth() As Integer
            Return Me._vi.width
        End Function

        Public Function VideoHeight() As Integer
            Return Me._vi.height
        End Function

        ''' <summary>
        ''' Frame rate as a numerator over Rated; GetFPSFromAVSFile divides the two, for example
        ''' 24000 / 1001.
        ''' </summary>
        Public Function Raten() As Integer
            Return Me._vi.raten
        End Function

        Public Function Rated() As Integer
            Return Me._vi.rated
        End Function

        Public Function aspectn() As Integer
            Return Me._vi.aspectn
        End Function

        Public Function aspectd() As Integer
            Return Me._vi.aspectd
        End Function


        ''' <summary>
        ''' Raw integer flags from the native structure, returned without turning them into Boolean.
        ''' </summary>
        Public Function interlaced_frame() As Integer
            Return Me._vi.interlaced_frame
        End Function

        Public Function top_field_first() As Integer
            Return Me._vi.top_field_first
        End Function

        Public Function num_frames() As Integer
            Return Me._vi.num_frames
        End Function
#End Region

#Region " Audio Properties "

        ''' <summary>
        ''' Uses the sample count rather than the channel count, so a clip whose audio holds zero
        ''' samples counts as silent.
        ''' </summary>
        Public Function HasAudio() As Boolean
            Return Not Me._vi.num_audio_samples = 0L
        End Function

        Public Function AudioSampleRate() As Integer
            Return Me._vi.audio_samples_per_second
        End Function

        Public Function SamplesCount() As Long
            Return Me._vi.num_audio_samples
        End Function

        Public Function SampleType() As AudioSampleType
            Return Me._vi.sample_type
        End Function

        ''' <summary>
        ''' Narrowed with CShort, which throws OverflowException above 32767.
        ''' </summary>
        Public Function ChannelsCount() As Short
            Return CShort(Me._vi.nchannels)
        End Function

#End Region


        Public Function PixelType() As AviSynthColorSpace
            Return Me._vi.pixel_type
        End Function


        ''' <summary>
        ''' Colour space of the script before the forced conversion; checkAVS tests this value,
        ''' while PixelType reports what frames actually arrive in.
        ''' </summary>
        Public Function originalColorSpace() As AviSynthColorSpace
            Return _colorspace
        End Function


        Public Function originalSampleType() As AudioSampleType
            Return _sampleType
        End Function


        ''' <summary>
        ''' Three outcomes from the native result: negative raises an AviSynthException with the
        ''' native text, zero returns the value read into r, and any positive result returns
        ''' defaultValue. IIf evaluates both branches, which is harmless here because both are plain
        ''' integers.
        ''' </summary>
        Public Function getIntVariable(ByVal variableName As String, ByVal defaultValue As Integer) As Integer
            Dim r As Integer = 0
            Dim ret As Integer = 0
            ret = dimzon_avs_getintvariable(_avs, variableName, r)
            If ret < 0 Then Throw New AviSynthException(getLastError())
            Return CInt(IIf(ret = 0, r, defaultValue))
        End Function

        ''' <summary>
        ''' offset is the first sample and count the number of samples to fetch; addr must already
        ''' cover count times ChannelsCount times BytesPerSample bytes.
        ''' </summary>
        Public Sub ReadAudio(ByVal addr As IntPtr, ByVal offset As Long, ByVal count As Integer)
            If dimzon_avs_getaframe(_avs, addr, offset, count) <> 0 Then
                Throw New AviSynthException(getLastError())
            End If
        End Sub

        ''' <summary>
        ''' Pins the array so the garbage collector cannot move it while native code writes into it;
        ''' Finally frees the pin even when the read throws.
        ''' </summary>
        Public Sub ReadAudio(ByVal buffer() As Byte, ByVal offset As Long, ByVal count As Integer)
            Dim gc As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(buffer, Runtime.InteropServices.GCHandleType.Pinned)
            Try
                Me.ReadAudio(gc.AddrOfPinnedObject, offset, count)
            Finally
                gc.Free()
            End Try
        End Sub


        ''' <summary>
        ''' The stride lets the native side write into a bitmap whose rows carry padding, as
        ''' ReadFrameBitmap does with BitmapData.Stride.
        ''' </summary>
        Public Sub ReadFrame(ByVal addr As IntPtr, ByVal stride As Integer, ByVal frame As Integer)
            If dimzon_avs_getvframe(_avs, addr, stride, frame) <> 0 Then
                Throw New AviSynthException(getLastError())
            End If
        End Sub

#Region " IDisposable Support "

        Private disposedValue As Boolean        ' Pour détecter les appels redondants
        ''' <summary>
        ''' CleanUp runs only on the first call; no finalizer is declared, so a clip that is never
        ''' disposed keeps its native handle.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                CleanUp(True)
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        ''' <summary>
        ''' Example: INT24 gives 3 bytes, so this returns 24.
        ''' </summary>
        Public Function BitsPerSample() As Short
            Return CShort(BytesPerSample() * 8)
        End Function

        ''' <summary>
        ''' The enum values are bit flags and not byte widths, hence the mapping: INT24 is 4 yet
        ''' takes 3 bytes. Unknown or a combined value raises ArgumentException carrying the type's
        ''' name.
        ''' </summary>
        Public Function BytesPerSample() As Short
            Select Case SampleType()
                Case AudioSampleType.INT8
                    Return 1
                Case AudioSampleType.INT16
                    Return 2
                Case AudioSampleType.INT24
                    Return 3
                Case AudioSampleType.INT32, AudioSampleType.FLOAT
                    Return 4
                Case Else
                    Throw New ArgumentException(SampleType().ToString)
            End Select
        End Function

        ''' <summary>
        ''' Integer arithmetic: 48000 Hz times 2 channels times 2 bytes gives 192000.
        ''' </summary>
        Public Function AvgBytesPerSec() As Integer
            Return AudioSampleRate() * ChannelsCount() * BytesPerSample()
        End Function

        Public Function AudioSizeBytes() As Long
            ' The product is computed as Long, so a size above 2,147,483,647 fits the Long.
            Return SamplesCount() * ChannelsCount() * BytesPerSample()
        End Function
    End Class

#End Region

    ''' <summary>
    ''' Fills fpsnum/fpsden from fps, or, when fps is zero or less, from the input file: an .avs
    ''' script is opened through AviSynth, anything else is measured by MediaInfo. Returns False
    ''' when the file is missing or no positive rate is found, leaving the outputs unusable.
    ''' </summary>
    Private Function getFPSFraction(ByVal fps As Double, ByVal strInput As String, ByRef fpsnum As Integer, ByRef fpsden As Integer) As Boolean
        fpsnum = CInt(fpsden = 0)
        If fps <= 0.0 Then
            If Not System.IO.File.Exists(strInput) Then Return False
            If strInput.ToLower(System.Globalization.CultureInfo.InvariantCulture).EndsWith(".ffindex") Then _
              strInput = strInput.Substring(0, strInput.Length - 8)
            If IO.Path.GetExtension(strInput).ToLower(System.Globalization.CultureInfo.InvariantCulture).Equals(".avs") Then
                'get fps from avisynth
                fps = GetFPSFromAVSFile(strInput)
                If fps <= 0.0 Then Return False
            Else
                'get fps from mediainfo
                fps = Val(mediainfotools.getmediainfofile(strInput, "FrameRate", StreamKind.Visual))
                If fps <= 0 Then Return False
            End If
        End If
        ' Rounding to three decimals lets rates such as 23.9760239 match the NTSC cases, which map
        ' to exact multiples of 1000/1001.
        Dim round3 As Double = Math.Round(fps, 3)
        If round3 = 23.976 Then
            fpsnum = 24000
            fpsden = 1001
        ElseIf round3 = 29.97 Then
            fpsnum = 30000
            fpsden = 1001
        ElseIf round3 = 59.94 Then
            fpsnum = 60000
            fpsden = 1001
        ElseIf round3 = 119.88 Then
            fpsnum = 120000
            fpsden = 1001
        Else 'just an estimate
            ' Scaled to thousandths, then reduced by the largest of 1000, 100 or 10 that divides
            ' it evenly: 25 gives 25000, so 25/1; 23.5 gives 23500, so 235/10; 23.567 gives
            ' 23567/1000.
            round3 *= 1000.0
            If round3 Mod 1000 = 0 Then
                'f.ex. 25 fps
                fpsnum = CInt(Math.Floor(round3 / 1000.0))
                fpsden = 1
            ElseIf round3 Mod 100 = 0 Then
                'f.ex. 23.5 fps
                fpsnum = CInt(Math.Floor(round3 / 100.0))
                fpsden = 10
            ElseIf round3 Mod 10 = 0 Then
                'f.ex. 23.56 fps
                fpsnum = CInt(Math.Floor(round3 / 10.0))
                fpsden = 100
            Else
                'f.ex. 23.567 or something else
                fpsnum = CInt(round3)
                fpsden = 1000
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds an AssumeFPS call ready to append to a script line; if the rate cannot be found it
    ''' returns an empty string so nothing is appended.
    ''' </summary>
    Public Function getAssumeFPS(ByVal fps As Double, ByVal strInput As String) As String
        Dim fpsnum As Integer = 0
        Dim fpsden As Integer = 0
        If Not getFPSFraction(fps, strInput, fpsnum, fpsden) Then Return String.Empty
        'f.ex. ".AssumeFPS(24000,1001)"
        Return String.Format(".AssumeFPS({0},{1})", fpsnum, fpsden)
    End Function

#Region " GetFpsFromAvisynthScriptFile "

    ''' <summary>
    ''' Opening the script runs it in full just to read its rate. With no video the function ends
    ''' without a Return and yields 0.0, which getFPSFraction treats as failure; open errors escape
    ''' as AviSynthException.
    ''' </summary>
    Public Function GetFPSFromAVSFile(ByVal strAVSScript As String) As Double
        Using env As New AvisynthWrapper.AviSynthScriptEnvironment()
            Using clip As AvisynthWrapper.AviSynthClip = env.OpenScriptFile(strAVSScript, AviSynthColorSpace.YV12)
                If clip.hasVideo Then
                    Return clip.Raten / clip.Rated
                End If
            End Using
        End Using
    End Function
#End Region

    ''' <summary>
    ''' Returns a French warning for the first problem found, either a colour space other than YV12
    ''' or I420 or a size not divisible by 16, and "" when both pass. Any exception, including a
    ''' script that fails to open, is swallowed, so that case also returns "".
    ''' </summary>
    Public Function checkAVS(ByVal avsFile As String) As String
        Try
            'open the script file in AVISYNTH
            Using env As New AvisynthWrapper.AviSynthScriptEnvironment()
                Using clip As AvisynthWrapper.AviSynthClip = env.OpenScriptFile(avsFile, AviSynthColorSpace.YV12)
                    ' I420 and IYUV share one enum value, so this test accepts both names.
                    If Not clip.originalColorSpace = AviSynthColorSpace.YV12 And Not clip.originalColorSpace = AviSynthColorSpace.I420 Then
                        Return String.Format("Le clip AVISYNTH est au format {0}. Espace Colorimétrique a modifier en YV12", clip.originalColorSpace.ToString())
                    End If

                    ' Example: 1920x1080 fails because 1080 Mod 16 is 8, even though the width
                    ' passes.
                    If Not clip.VideoWidth() Mod 16 = 0 Or Not clip.VideoHeight() Mod 16 = 0 Then
                        Return String.Format("Les dimensions {0}x{1} du clip AVISYNTH ne sont pas une valeur modulo de 16. Cela peut poser des problèmes de compression.", clip.VideoWidth(), clip.VideoHeight())
                    End If
                End Using
            End Using

        Catch ex As Exception

        End Try
        Return ""
    End Function

#Region " AvsFile "

    Public Class AvsFileFactory

        Public Function open(ByVal file As String) As AvsFile
            Return AvsFile.OpenScriptFile(file)
        End Function

        Public Function open(ByVal file As String, ByVal c As System.Windows.Forms.Control) As AvsFile
            Return AvsFile.OpenScriptFile(file, c)
        End Function

        Public Function parse(ByVal file As String) As AvsFile
            Return AvsFile.ParseScript(file)
        End Function

        Public Function parse(ByVal file As String, ByVal c As System.Windows.Forms.Control) As AvsFile
            Return AvsFile.ParseScript(file, c)
        End Function

        ''' <summary>
        ''' Claims .avs files with level 10 and declines everything else with -1; the test ignores
        ''' case.
        ''' </summary>
        Public Function HandleLevel(ByVal file As String) As Integer
            If file.ToLower(System.Globalization.CultureInfo.InvariantCulture).EndsWith(".avs") Then
                Return 10
            End If
            Return -1
        End Function

        Public Function id() As String
            Return "AviSynth"
        End Function
    End Class

    ''' <summary>
    ''' Holds one clip and its environment for previewing: the constructors open or parse a script,
    ''' Draw and GetDraw render the frame at position through GetVideoReader, and Dispose releases
    ''' the clip before the environment. If opening fails the constructor catches the error and
    ''' leaves clip() as Nothing, so callers must check it.
    ''' </summary>
    Public NotInheritable Class AvsFile
        Implements IDisposable
        Private _clip As AviSynthClip = Nothing
        Private enviroment As AviSynthScriptEnvironment = Nothing
        Private videoReader As AvsVideoReader
        Private _position As Integer
        Private _Control As System.Windows.Forms.Control
        ''' <summary>
        ''' Crop margins in source-frame pixels; when all four are zero, Draw keeps the aspect
        ''' ratio, otherwise it stretches the frame to the control and masks the margins.
        ''' </summary>
        Public CropLeft As Integer
        Public CropTop As Integer
        Public CropRight As Integer
        Public CropBottom As Integer

        ''' <summary>
        ''' Never returns normally: it always throws a new plain Exception carrying the original
        ''' message and the clip's source colour space. It reads clip(), so it needs a clip to be
        ''' present.
        ''' </summary>
        Public Sub HandleException(ByVal ex As Exception)
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("message: " & ex.Message)
            sb.AppendLine("colordepth: " & clip().originalColorSpace().ToString())
            Throw New Exception(sb.ToString())
        End Sub

        Public Property position() As Object
            Get
                Return _position
            End Get
            Set(ByVal value As Object)
                ' Val accepts numbers or numeric text; the result is capped at the last frame
                ' index, so with 100 frames a value of 250 becomes 99. framecount() needs a clip,
                ' which is why the constructors set position only after opening.
                _position = CInt(Math.Min(Val(value), framecount() - 1))
            End Set
        End Property

        ''' <summary>
        ''' Paints onto the control's own surface. A PictureBox with no image first receives a blank
        ''' client-sized bitmap; the Graphics is created for this one call and disposed afterwards.
        ''' </summary>
        Public Sub Draw()
            If _Control IsNot Nothing AndAlso _Control.Visible Then
                If TypeOf _Control Is PictureBox AndAlso TryCast(_Control, PictureBox).Image Is Nothing Then
                    TryCast(_Control, PictureBox).Image = New Bitmap(TryCast(_Control, PictureBox).ClientSize.Width, TryCast(_Control, PictureBox).ClientSize.Height)
                End If
                Dim gfx As Graphics = _Control.CreateGraphics()
                Try
                    Draw(gfx)
                Finally
                    gfx.Dispose()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Any failure, including a frame read error, is passed to HandleException and comes back
        ''' out as a plain Exception.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics)
            Try
                routine.wtrace(String.Format("avsfile.Draw = {0}", position))
                If control() IsNot Nothing AndAlso control().Visible AndAlso clip() IsNot Nothing Then
                    Dim frame As Bitmap = GetVideoReader().ReadFrameBitmap(CInt(position))
                    If CropLeft = 0 AndAlso CropTop = 0 AndAlso CropRight = 0 AndAlso CropBottom = 0 Then
                        Dim dest As New RectangleF()
                        ' Fits the frame into the client area. Example: 1920x1080 has ratio 1.78,
                        ' so with a client width of 640 the height becomes 360; a portrait frame
                        ' is instead fitted to the client height.
                        If frame.Width / frame.Height >= 1 Then
                            dest.Width = control().ClientRectangle.Width
                            dest.Height = CSng(control().ClientRectangle.Width / (frame.Width / frame.Height))
                        Else
                            dest.Height = control().ClientRectangle.Height
                            dest.Width = CSng(control().ClientRectangle.Height * (frame.Width / frame.Height))
                        End If
                        ' Centres the fitted image, leaving equal bars above and below, or left
                        ' and right.
                        dest.Y = (control().Height - dest.Height) / 2.0F
                        dest.X = (control().Width - dest.Width) / 2.0F
                        g.DrawImage(frame, dest)
                    Else
                        ' Stretches the whole frame to the control, so crop margins are converted
                        ' with the same factors. Example: a 1920-wide frame in a 960-wide control
                        ' gives scaleX 0.5, and CropLeft 16 becomes an 8-pixel band.
                        Dim scaleX As Single = CSng(control().Width) / CSng(frame.Width)
                        Dim scaleY As Single = CSng(control().Height) / CSng(frame.Height)
                        Dim cropL As Single = CropLeft * scaleX
                        Dim cropR As Single = CropRight * scaleX
                        Dim cropT As Single = CropTop * scaleY
                        Dim cropB As Single = CropBottom * scaleY
                        Dim destRect As New RectangleF()
                        destRect.X = cropL
                        destRect.Y = cropT
                        destRect.Width = control().Width - cropL - cropR
                        destRect.Height = control().Height - cropT - cropB
                        Dim srcRect As New Rectangle()
                        srcRect.X = CropLeft
                        srcRect.Y = CropTop
                        srcRect.Width = frame.Width - CropLeft - CropRight
                        srcRect.Height = frame.Height - CropTop - CropBottom
                        g.DrawImage(frame, destRect, srcRect, GraphicsUnit.Pixel)
                        Dim brush As New SolidBrush(Color.White)
                        ' White bands cover the cropped margins on the left, top, right and
                        ' bottom, in that order.
                        g.FillRectangle(brush, 0.0F, 0.0F, cropL, CSng(control().Height))
                        g.FillRectangle(brush, 0.0F, 0.0F, CSng(control().Width), cropT)
                        g.FillRectangle(brush, control().Width - cropR, 0.0F, cropR, CSng(control().Height))
                        g.FillRectangle(brush, 0.0F, control().Height - cropB, CSng(control().Width), cropB)
                        brush.Dispose()
                    End If
                    ' Each ReadFrameBitmap call returns a new bitmap, so it is disposed here after
                    ' each draw.
                    frame.Dispose()
                End If
            Catch ex As Exception
                HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Off-screen version of the uncropped Draw path: returns a control-sized bitmap holding
        ''' the fitted, centred frame, or a blank one when the control is hidden or no clip is open.
        ''' The crop settings are not applied here.
        ''' </summary>
        Public Function GetDraw() As Bitmap
            Try
                Dim frame As Bitmap = Nothing
                ' The bitmap is sized from control() before the null test below, so this method
                ' needs a control to be attached.
                Dim result As New Bitmap(control().Width, control().Height)
                Dim gfx As Graphics = Graphics.FromImage(result)
                routine.wtrace(String.Format("avsfile.getDraw = {0}", position))
                If control() IsNot Nothing AndAlso control().Visible AndAlso clip() IsNot Nothing Then
                    frame = GetVideoReader().ReadFrameBitmap(CInt(position))
                    Dim dest As New RectangleF()
                    If frame.Width / frame.Height >= 1 Then
                        dest.Width = control().ClientRectangle.Width
                        dest.Height = CSng(control().ClientRectangle.Width / (frame.Width / frame.Height))
                    Else
                        dest.Height = control().ClientRectangle.Height
                        dest.Width = CSng(control().ClientRectangle.Height * (frame.Width / frame.Height))
                    End If
                    dest.Y = (control().Height - dest.Height) / 2.0F
                    dest.X = (control().Width - dest.Width) / 2.0F
                    gfx.DrawImage(frame, dest)
                    frame.Dispose()
                End If
                gfx.Dispose()
                Return result
            Catch ex As Exception
                HandleException(ex)
                Return Nothing
            End Try
        End Function

        Public Function control() As System.Windows.Forms.Control
            Return _Control
        End Function

        Public Function clip() As AviSynthClip
            Return _clip
        End Function

        ''' <summary>
        ''' The shared methods are the only way to build an AvsFile; the overloads without a control
        ''' leave control() Nothing, so Draw and Draw(Graphics) then paint nothing.
        ''' </summary>
        Public Shared Function OpenScriptFile(ByVal filename As String) As AvsFile
            Return New AvsFile(filename, False)
        End Function

        Public Shared Function OpenScriptFile(ByVal filename As String, ByVal c As System.Windows.Forms.Control) As AvsFile
            Return New AvsFile(filename, False, c)
        End Function

        Public Shared Function ParseScript(ByVal scriptbody As String) As AvsFile
            Return New AvsFile(scriptbody, True)
        End Function

        Public Shared Function ParseScript(ByVal scriptbody As String, ByVal c As System.Windows.Forms.Control) As AvsFile
            Return New AvsFile(scriptbody, True, c)
        End Function

        ''' <summary>
        ''' Forces RGB24 so that frames match the Format24bppRgb bitmaps AvsVideoReader creates.
        ''' </summary>
        Private Sub New(ByVal script As String, ByVal parse As Boolean, ByVal c As System.Windows.Forms.Control)
            Try
                enviroment = New AviSynthScriptEnvironment()
                If parse Then
                    _clip = CType(enviroment.ParseScript(script, AviSynthColorSpace.RGB24), AviSynthClip)
                Else
                    _clip = enviroment.OpenScriptFile(script, AviSynthColorSpace.RGB24)
                End If
                If clip().hasVideo() Then
                    Dim height As ULong
                    Dim width As ULong = CULng(clip().VideoWidth())
                    height = CULng(clip().VideoHeight())
                End If
                _Control = c
                position = 0
            Catch ex As Exception
                ' Any failure releases whatever was opened; the exception is not rethrown, so the
                ' object still comes back with a Nothing clip.
                cleanup()
            End Try
        End Sub

        ''' <summary>
        ''' Same sequence as the overload above but with no control; position is set last because
        ''' its setter reads framecount().
        ''' </summary>
        Private Sub New(ByVal script As String, ByVal parse As Boolean)
            Try
                enviroment = New AviSynthScriptEnvironment()
                _clip = If(parse, CType(enviroment.ParseScript(script, AviSynthColorSpace.RGB24), AviSynthClip), enviroment.OpenScriptFile(script, AviSynthColorSpace.RGB24))
                If clip().hasVideo() Then
                    Dim height As ULong
                    Dim width As ULong = CULng(clip().VideoWidth())
                    height = CULng(clip().VideoHeight())
                End If
                position = 0
            Catch ex As Exception
                cleanup()
            End Try
        End Sub

        ''' <summary>
        ''' Needs a clip; on an AvsFile whose open failed, clip() is Nothing and this call throws.
        ''' </summary>
        Public Function framecount() As Integer
            Return clip().num_frames()
        End Function

        ''' <summary>
        ''' Pauses 100 ms, then disposes the clip before the environment that created it and clears
        ''' both fields; a later call finds them Nothing and only repeats the pause.
        ''' </summary>
        Private Sub cleanup()
            System.Threading.Thread.Sleep(100)
            If _clip IsNot Nothing Then
                _clip.Dispose()
                _clip = Nothing
            End If
            If enviroment IsNot Nothing Then
                enviroment.Dispose()
                enviroment = Nothing
            End If
            GC.SuppressFinalize(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            cleanup()
        End Sub

        ''' <summary>
        ''' Created once and cached, using the clip's size at that moment; returns Nothing while
        ''' there is no clip. And evaluates both tests even when the reader already exists.
        ''' </summary>
        Public Function GetVideoReader() As AvsVideoReader
            If videoReader Is Nothing And Not clip() Is Nothing Then
                videoReader = New AvsVideoReader(clip(), clip().VideoWidth(), clip().VideoHeight())
            End If
            Return videoReader
        End Function

        ''' <summary>
        ''' Turns single frames of a clip into bitmaps of the fixed width and height given at
        ''' construction.
        ''' </summary>
        Public NotInheritable Class AvsVideoReader
            Private _clip As AviSynthClip = Nothing
            Private width As Integer
            Private height As Integer

            Public Sub New(ByVal clip As AviSynthClip, ByVal width As Integer, ByVal height As Integer)
                _clip = clip
                Me.width = width
                Me.height = height
            End Sub

            Public Function FrameCount() As Integer
                Return _clip.num_frames()
            End Function

            Public Function ReadFrameBitmap(ByVal position As Integer) As Bitmap
                ' The bitmap format must match the RGB24 layout that AvsFile forces when it opens
                ' the clip, since the native side writes bytes straight into the locked bits.
                Dim bmp As New Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                Try
                    Dim data As System.Drawing.Imaging.BitmapData
                    Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
                    data = bmp.LockBits(rect, System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Try
                        Dim ptr As IntPtr = data.Scan0
                        _clip.ReadFrame(ptr, data.Stride, position)
                    Finally
                        ' Unlocking in Finally returns the pixel buffer to GDI+ even when the
                        ' native read throws.
                        bmp.UnlockBits(data)
                    End Try
                    ' Rotate180FlipX is equivalent to a vertical flip, so the row the native call
                    ' wrote last ends up at the top of the bitmap.
                    bmp.RotateFlip(RotateFlipType.Rotate180FlipX)
                    Return bmp
                Catch ex As Exception
                    ' On failure the partly built bitmap is released and the original exception
                    ' rethrown unchanged.
                    bmp.Dispose()
                    Throw
                End Try
            End Function
        End Class
    End Class

#End Region

#Region " Enums "

    ''' <summary>
    ''' Power-of-two values for the native sample formats; BytesPerSample turns them into byte
    ''' widths.
    ''' </summary>
    Public Enum AudioSampleType As Integer
        Unknown = 0
        INT8 = 1
        INT16 = 2
        INT24 = 4
        INT32 = 8
        FLOAT = 16
    End Enum

    ''' <summary>
    ''' Values passed across the native boundary in AVSDLLVideoInfo and by the init call; I420 and
    ''' IYUV are equal and compare as the same member.
    ''' </summary>
    Public Enum AviSynthColorSpace As Integer
        Unknown = 0
        YV12 = -1610612728
        RGB24 = 1342177281
        RGB32 = 1342177282
        YUY2 = -1610612740
        I420 = 1610612720
        IYUV = 1610612720
    End Enum

#End Region

#Region " Interfaces "

    ''' <summary>
    ''' Contract for media sources: separate video and audio readers, with audio chosen by track
    ''' index.
    ''' </summary>
    Public Interface IMediaFile
        Inherits IDisposable
        Function CanReadVideo() As Boolean
        Function CanReadAudio() As Boolean
        Function GetVideoReader() As iVideoReader
        Function GetAudioReader(ByVal track As Integer) As iAudioReader
    End Interface

    ''' <summary>
    ''' HandleLevel follows the same pattern as AvsFileFactory.HandleLevel, a level for each file
    ''' name that ranks how well a factory handles it.
    ''' </summary>
    Public Interface IMediaFileFactory
        Function Open(ByVal file As String) As IMediaFile
        Function HandleLevel(ByVal file As String) As Integer
    End Interface

    ''' <summary>
    ''' Samples can be read either into a caller-supplied buffer or into a newly allocated byte
    ''' array.
    ''' </summary>
    Public Interface iAudioReader
        Function samplecount() As Long
        Function SupportsFastReading() As Boolean
        Function ReadAudioSamples(ByVal nStart As Long, ByVal nAmount As Integer, ByVal buf As IntPtr) As Object
        Function ReadAudioSamples(ByVal nStart As Long, ByVal nAmount As Integer) As Byte()
    End Interface

    Public Interface iVideoReader
        Function framecount() As Integer
        Function readFrameBitmap(ByVal framenumber As Integer) As Bitmap
    End Interface

#End Region

End Module

' Stand-in pour DirectShow (DirectShowLib / quartz.dll) : ce que le graphe sait d'un fichier.
' Les flux et la durée viennent de `ffprobe`, les images de `ffmpeg` (programmes Debian du PATH),
' rendues en DIB de bas en haut comme DirectShow (BitmapInfoHeader puis lignes alignées sur 4 octets).
Imports System.Globalization
Imports System.Runtime.InteropServices

Namespace DirectShowLib

    Friend Class Flux
        Public Type As String = "", Dar As String = ""
        Public W, H As Integer
        Public Fps As Double
    End Class

    Friend Class Media
        Public Fichier As String, Duree As Double
        Public Flux As New List(Of Flux)

        Public Shared Function Lancer(ByVal prog As String, ByVal args As String) As Byte()
            Try
                Using p As Process = Process.Start(New ProcessStartInfo(prog, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}), ms As New IO.MemoryStream
                    p.StandardOutput.BaseStream.CopyTo(ms)
                    p.WaitForExit()
                    Return ms.ToArray()
                End Using
            Catch ex As Exception
                Return New Byte() {}
            End Try
        End Function

        ''' <summary>Interroge ffprobe ; sans flux, le fichier est illisible.</summary>
        Public Shared Function Sonde(ByVal f As String) As Media
            Dim m As New Media With {.Fichier = f.Replace("\"c, "/"c)}
            Dim s As String = Text.Encoding.UTF8.GetString(Lancer("ffprobe", "-v error -show_entries format=duration:stream=codec_type,width,height,avg_frame_rate,r_frame_rate,display_aspect_ratio -of flat """ & m.Fichier & """"))
            For Each l As String In s.Split(ChrW(10))
                Dim kv As String() = l.Split("="c)
                If kv.Length <> 2 Then Continue For
                Dim k As String() = kv(0).Split("."c), v As String = kv(1).Trim().Trim(""""c)
                If kv(0) = "format.duration" Then m.Duree = Val(v)
                If k.Length <> 4 OrElse k(0) <> "streams" Then Continue For
                Dim i As Integer = CInt(k(2))
                While m.Flux.Count <= i : m.Flux.Add(New Flux) : End While
                With m.Flux(i)
                    Select Case k(3)
                        Case "codec_type" : .Type = v
                        Case "width" : .W = Val(v)
                        Case "height" : .H = Val(v)
                        Case "display_aspect_ratio" : .Dar = v
                        Case "avg_frame_rate", "r_frame_rate"
                            Dim r As String() = v.Split("/"c)
                            If r.Length = 2 AndAlso Val(r(1)) > 0 AndAlso Val(r(0)) > 0 AndAlso (k(3)(0) = "a"c Or .Fps = 0) Then .Fps = Val(r(0)) / Val(r(1))
                    End Select
                End With
            Next
            Return m
        End Function

        Public Function Video() As Flux
            Return Flux.Find(Function(x) x.Type = "video")
        End Function

        ''' <summary>Remplit mt pour le flux i ; la vidéo reçoit un VideoInfoHeader (FreeAMMediaType le libère).</summary>
        Public Function TypeMedia(ByVal i As Integer, ByVal mt As AMMediaType) As Integer
            If i < 0 Or i >= Flux.Count Then Return &H80070057 ' E_INVALIDARG
            With Flux(i)
                If .Type = "audio" Then mt.majorType = MediaType.Audio
                If .Type <> "video" Then Return 0
                mt.majorType = MediaType.Video
                mt.subType = MediaSubType.RGB24
                mt.formatType = FormatType.VideoInfo
                Dim vih As New VideoInfoHeader
                If .Fps > 0 Then vih.AvgTimePerFrame = CLng(10000000 / .Fps)
                vih.BmiHeader.Size = 40 : vih.BmiHeader.Width = .W : vih.BmiHeader.Height = .H : vih.BmiHeader.Planes = 1 : vih.BmiHeader.BitCount = 24
                mt.formatPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(vih))
                Marshal.StructureToPtr(vih, mt.formatPtr, False)
            End With
            Return 0
        End Function

        ''' <summary>
        ''' Écrit en dest la DIB de l'image à t secondes, en w x h et bits (24 ou 32) par pixel, et
        ''' rend sa taille ; dest nul : rend seulement la taille ; 0 quand ffmpeg ne donne pas d'image.
        ''' </summary>
        Public Function Dib(ByVal t As Double, ByVal w As Integer, ByVal h As Integer, ByVal bits As Integer, ByVal dest As IntPtr) As Integer
            Dim o As Integer = w * bits \ 8, ligne As Integer = (o + 3) And Not 3
            If dest = IntPtr.Zero Then Return 40 + ligne * h
            Dim px As Byte() = Lancer("ffmpeg", String.Format(CultureInfo.InvariantCulture, "-nostdin -v error -ss {0} -i ""{1}"" -frames:v 1 -vf scale={2}:{3},vflip -f rawvideo -pix_fmt {4} -", Math.Max(0, t), Fichier, w, h, If(bits = 32, "bgra", "bgr24")))
            If px.Length < o * h Then Return 0
            Marshal.StructureToPtr(New BitmapInfoHeader With {.Size = 40, .Width = w, .Height = h, .Planes = 1, .BitCount = bits, .ImageSize = ligne * h}, dest, False)
            For y As Integer = 0 To h - 1
                Marshal.Copy(px, y * o, dest + 40 + y * ligne, o)
            Next
            Return 40 + ligne * h
        End Function
    End Class

End Namespace

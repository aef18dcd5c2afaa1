''' <summary>
''' Short test videos made once by ffmpeg in a temporary folder.
''' </summary>
Public Module Videos
    Private ReadOnly dossier As String = Path.Combine(Path.GetTempPath(), "renvanor-tests")

    ''' <summary>
    ''' 320x240, 25 fps, 4 s, with two audio tracks (440 Hz and 880 Hz).
    ''' </summary>
    Public Function DeuxPistes() As String
        Return fabrique("deuxpistes.mov", "-f lavfi -i testsrc=size=320x240:rate=25 -f lavfi -i sine=f=440 -f lavfi -i sine=f=880 -t 4 -map 0 -map 1 -map 2 -c:v libx264 -pix_fmt yuv420p -c:a aac")
    End Function

    ''' <summary>
    ''' 320x180 picture letterboxed to 320x240 (30-pixel black bars), 25 fps, 4 s, one audio track.
    ''' </summary>
    Public Function Boite() As String
        Return fabrique("boite.mp4", "-f lavfi -i testsrc=size=320x180:rate=25 -f lavfi -i sine=f=440 -t 4 -vf pad=320:240:0:30:black -c:v libx264 -pix_fmt yuv420p -c:a aac")
    End Function

    Public Function fabrique(ByVal nom As String, ByVal args As String) As String
        Directory.CreateDirectory(dossier)
        Dim f As String = Path.Combine(dossier, nom)
        If Not File.Exists(f) Then Outil("ffmpeg", "-y -v error " & args & " """ & f & """")
        Return f
    End Function

    ''' <summary>
    ''' Runs a Debian tool and returns what it printed on stdout. The program's paths keep their
    ''' Windows "\" (MONO_IOMAP): a Debian tool needs "/".
    ''' </summary>
    Public Function Outil(ByVal nom As String, ByVal args As String) As String
        Dim psi As New ProcessStartInfo(nom, args.Replace("\", "/")) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            Dim s As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s
        End Using
    End Function
End Module

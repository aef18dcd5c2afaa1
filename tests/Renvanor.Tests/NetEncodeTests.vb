Imports Renvanor.net
Imports Renvanor.net.Module1

''' <summary>
''' Renvanor.net : montage (N8), x264 (N9), QuEnc (N10), DirectShow (N12) et multiplexeur (N15), par la
''' fenêtre du programme et ses propres routines ; les fichiers faits sont lus par ffprobe.
''' </summary>
Public Class NetEncodeTests
    Private Shared ReadOnly sortie As String = Path.Combine(Path.GetTempPath(), "renvanor-tests", "encode")

    ''' <summary>La fenêtre avec deux clips cochés : 16/9 25 i/s de 2 s, puis 4/3 30 i/s de 1 s.</summary>
    Private Shared Function Fenetre() As Form1
        Dim f As Form1 = NetJobsTests.Fenetre()
        f.add_picture(Videos.fabrique("enc169.mp4", "-f lavfi -i testsrc=size=640x360:rate=25 -f lavfi -i sine=f=440 -t 2 -c:v libx264 -pix_fmt yuv420p -c:a aac"))
        f.add_picture(Videos.fabrique("enc43.mp4", "-f lavfi -i smptebars=size=320x240:rate=30 -f lavfi -i sine=f=880 -t 1 -c:v libx264 -pix_fmt yuv420p -c:a aac"))
        Directory.CreateDirectory(sortie)
        For Each l As ListViewItem In f.ListView1.Items
            l.Checked = True
            l.SubItems(2).Text = Path.Combine(sortie, Path.GetFileNameWithoutExtension(l.SubItems(1).Text) & ".avi")
        Next
        Return f
    End Function
    ''' <summary>Flux (type:codec[:largeur x hauteur]) et durée du fichier, lus par ffprobe.</summary>
    Private Shared Function Flux(ByVal f As String) As String
        Dim l = Videos.Outil("ffprobe", "-v error -show_entries stream=codec_type,codec_name,width,height -of csv=p=0 """ & f & """").Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Return String.Join("|", l.Select(Function(x) x.Trim.TrimEnd(","c)).Where(Function(x) x <> "").Distinct())
    End Function

    <Fact>
    Public Sub N8_JoindreAvecFfmpegFaitUnFichierDesDeuxClips()
        Dim f As Form1 = Fenetre()
        ' Ce que fait btn_joindre (encodeur 1) une fois le fichier choisi dans sa boîte.
        Dim dest As String = Path.Combine(sortie, "joint.avi")
        If File.Exists(dest) Then File.Delete(dest)
        Dim avs As String = joindre.joindre_cmd(f.ListView1, 320, 240, 25, 44100, 2, "YV12", "")
        shell_ffmpeg(make_ffmpeg(avs, dest, avs).TrimStart(" "c), dest)
        Assert.Matches("^\w+,video,320,240\|\w+,audio$", Flux(dest))
        ' DirectShowSource(fps=25) renomme la cadence (AviSynth) : les 30 images du clip à 30 i/s durent
        ' 1,2 s, soit 3,2 s en tout, et le son dure autant.
        Dim d = Videos.Outil("ffprobe", "-v error -show_entries stream=duration -of csv=p=0 """ & dest & """").Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) Val(x)).ToArray()
        Assert.InRange(d(0), 3.15, 3.25)
        Assert.InRange(d(1), d(0) - 0.05, d(0) + 0.05)
        ' Sans licence, le filigrane est dans le script.
        Assert.Contains("film = Subtitle(film, """ & Application.ProductName, File.ReadAllText(avs))
    End Sub

    <Fact>
    Public Sub N8_ScriptDuMontage_ModuloFormatBordsEtOrdre()
        Dim f As Form1 = Fenetre()
        Dim m As Integer = CInt(Global.Renvanor.net.My.MySettings.Default.Multiple_MOD)
        Dim s As String = File.ReadAllText(joindre.joindre_cmd(f.ListView1, 650 + m - 1, 490, 25, 44100, 2, "YV12", ""))
        ' Largeur et hauteur arrondies vers le bas au multiple ; le 16/9 reçoit des bords, le 4/3 est rogné.
        Assert.Contains("global g_Width = " & (650 + m - 1) - (650 + m - 1) Mod m, s)
        Assert.Contains("global g_Height = " & 490 - 490 Mod m, s)
        Assert.Contains("film = video_0 ++ video_1", s)
        Assert.Contains("=addborders(video_0", s)
        ' DVD 16/9 à 25 i/s : PAR 64/45, le 16/9 remplit 720x576 et le 4/3 (hauteur 768) est rogné de 96 en haut et en bas.
        s = File.ReadAllText(joindre.joindre_cmd(f.ListView1, 720, 576, 25, 44100, 2, "YV12", "DVD 16/9"))
        Assert.Contains("# DIMENSION :: 720 -- 576", s)
        Assert.Contains("video_1 = crop(video_1, 0,96,0,-96)", s)
        ' À 30 i/s, PAR 32/27 : le 4/3 fait 640 de haut, rogné de 32 et 32 pour 576.
        s = File.ReadAllText(joindre.joindre_cmd(f.ListView1, 720, 576, 30, 44100, 2, "YV12", "DVD 16/9"))
        Assert.Contains("video_1 = crop(video_1, 0,32,0,-32)", s)
        ' Un seul clip coché : pas de « ++ ».
        f.ListView1.Items(0).Checked = False
        s = File.ReadAllText(joindre.joindre_cmd(f.ListView1, 320, 240))
        Assert.Contains("film = video_1" & vbCrLf, s)
    End Sub

    <Fact>
    Public Sub N9_ConvertirX264FaitUnMp4ParClipCoche()
        Dim f As Form1 = Fenetre()
        f.x264_dimension.Text = "VGA"
        f.x264_preset.Text = "medium"
        f.x264_Profile.SelectedIndex = 0
        f.x264_mode.SelectedIndex = 0
        f.x264_VideoBitrate.Text = "400"
        Appel(f, "bt_Convert_x264_Click")
        For Each l As ListViewItem In f.ListView1.Items
            Dim mp4 As String = Path.ChangeExtension(l.SubItems(2).Text, ".mp4")
            Assert.Equal("h264,video,640,480|aac,audio", Flux(mp4))
            ' Le profil baseline choisi (index 0) est bien demandé à x264.
            Assert.Contains("Baseline", Videos.Outil("ffprobe", "-v error -show_entries stream=profile -of csv=p=0 """ & mp4 & """"))
            ' MP4Box sans -fps garde la cadence écrite par x264 : 25 puis 30 i/s.
            Assert.StartsWith(If(l.Index = 0, "25/1", "30/1"), Videos.Outil("ffprobe", "-v error -select_streams v -show_entries stream=r_frame_rate -of csv=p=0 """ & mp4 & """"))
        Next
    End Sub

    <Fact>
    Public Sub N10_QuEncFaitUnMpgParClipCoche()
        Dim f As Form1 = Fenetre()
        f.PathDest.Text = sortie
        f.QuEnc_Dimension.Text = "VCD"
        Appel(f, "GoQuenc_Click")
        Dim mpg As String = make_filename(f.ListView1.Items(0).SubItems(1).Text, "", f.PathDest.Text, f.mask_file.Text, "mpg")
        Assert.Equal("mpeg1video,video,352,288|mp2,audio", Flux(mpg))
        Assert.Equal("mpeg1video,video,352,240|mp2,audio", Flux(make_filename(f.ListView1.Items(1).SubItems(1).Text, "", f.PathDest.Text, f.mask_file.Text, "mpg")))
    End Sub

    <Fact>
    Public Sub N12_ConvertirDirectShowMeneChaqueGrapheAuBout()
        Dim f As Form1 = Fenetre()
        Assert.True(f.DS_Video_Codec.Items.Count > 0)
        ' Ce que AVS2AVI note à la fin de chaque graphe.
        Dim journal As New StringWriter
        Dim ecoute As New TextWriterTraceListener(journal)
        Trace.Listeners.Add(ecoute)
        Try
            Appel(f, "Button17_Click")
        Finally
            Trace.Listeners.Remove(ecoute)
        End Try
        For Each l As ListViewItem In f.ListView1.Items
            Assert.Contains(l.SubItems(1).Text & " -> " & l.SubItems(2).Text & " (Complete)", journal.ToString)
        Next
        Assert.True(f.Enabled)
    End Sub

    <Theory>
    <InlineData(0, "mux.264", "-c:v libx264 -f h264", "mux.ac3", "m.mp4", "h264,video,320,240|ac3,audio")>
    <InlineData(1, "mux.m2v", "-c:v mpeg2video -b:v 2M -maxrate 2M -minrate 2M -bufsize 1835k -f mpeg2video", "mux.ac3", "t.ts", "mpeg2video,video,320,240|ac3,audio")>
    <InlineData(2, "mux.m2v", "-c:v mpeg2video -b:v 2M -maxrate 2M -minrate 2M -bufsize 1835k -f mpeg2video", "mux.mp2", "p.mpg", "mpeg2video,video,320,240|mp2,audio")>
    Public Sub N15_MultiplexeurMp4TsPs(ByVal mode As Integer, ByVal v As String, ByVal cv As String, ByVal a As String, ByVal nom As String, ByVal attendu As String)
        Dim video As String = Videos.fabrique(v, "-f lavfi -i testsrc=size=320x240:rate=25 -t 2 -pix_fmt yuv420p " & cv)
        Dim audio As String = Videos.fabrique(a, "-f lavfi -i sine=f=440:sample_rate=48000 -t 2")
        Dim dest As String = Path.Combine(sortie, nom)
        Directory.CreateDirectory(sortie)
        If File.Exists(dest) Then File.Delete(dest)
        Using f As New Form7
            f.Show()
            f.ComboBox1.SelectedIndex = mode
            f.TextBox1.Text = video
            f.TextBox2.Text = audio
            f.TextBox3.Text = dest
            Appel(f, "Button3_Click")
        End Using
        Assert.Equal(attendu, Flux(dest))
    End Sub
End Class

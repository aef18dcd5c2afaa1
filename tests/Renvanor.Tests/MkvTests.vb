Imports Renvanor.MKV

''' <summary>
''' Renvanor MKV: start (M1) and conversion (M13) through the program's own form.
''' </summary>
Public Class MkvTests
    ''' <summary>
    ''' The main form as the program starts it, shown once (Form1_Load).
    ''' </summary>
    Public Shared Function Principal() As Form1
        ' The default instance from My.Forms: every test in both classes gets this same form, so
        ' its lists and the shared export carry over between tests.
        Dim f As Form1 = Global.Renvanor.MKV.My.MyProject.Forms.Form1
        ' Both statements belong to the single-line If: shown, which runs Form1_Load, and messages
        ' pumped, only the first time.
        If Not f.Visible Then f.Show() : Application.DoEvents()
        Return f
    End Function
    ''' <summary>
    ''' Button2's handler (a click does nothing while the form keeps the button from taking focus).
    ''' </summary>
    Public Shared Sub Convertir(ByVal f As Form1)
        ' Passes Button2 as the sender, where MkvJobsTests.Convertit passes none.
        Appel(f, "Button2_Click", f.Button2)
    End Sub

    <Fact>
    Public Sub M1_LaFenetreSouvreAvecSesOngletsEtSonJournal()
        Dim f As Form1 = Principal()
        Assert.True(f.TabControl1.TabPages.Count > 5)
        Assert.True(f.LV_Presets.Items.Count > 1)
        Assert.True(File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "renvanor.MKV.log")))
        Assert.EndsWith("Plugin", get_plugin_dir())
    End Sub

    <Fact>
    Public Sub M13_ConvertitEnMkvPuisEnMp4()
        Dim f As Form1 = Principal()
        Deposer(f, Videos.DeuxPistes())
        ' Three entries for a two-track source; index 2 in the second audio list adds the other
        ' track, so the MKV carries two audio streams.
        Assert.Equal(3, f.pisteaudio.Items.Count)
        f.PisteAudio2.SelectedIndex = 2
        f.RadioButton1.Checked = True
        Convertir(f)
        Dim mkv As String = export.destination
        Assert.True(File.Exists(mkv), mkv)
        Dim flux As String = Outil("ffprobe", "-v error -show_entries stream=codec_type,width -of csv=p=0 """ & mkv & """")
        Assert.Contains("video", flux)
        ' Splitting on "audio" yields one piece more than its occurrences: "video,320 / audio, /
        ' audio," gives 3 pieces, 2 tracks.
        Assert.Equal(2, flux.Split({"audio"}, StringSplitOptions.None).Length - 1)
        f.RadioButton2.Checked = True
        Convertir(f)
        Assert.EndsWith(".mp4", export.destination)
        Assert.True(File.Exists(export.destination))
    End Sub

    <Fact>
    Public Sub M13_DeuxPlagesJointesParConcatEtUnePlageDecaleeDeSonDelay()
        Dim f As Form1 = Principal()
        ' 6 s at 25 i/s with -g 25 puts a keyframe at each whole second, where the ranges below
        ' start and end.
        Deposer(f, fabrique("plages.mp4", "-f lavfi -i testsrc=size=320x240:rate=25 -f lavfi -i sine=f=440 -t 6 -g 25 -c:v libx264 -pix_fmt yuv420p -c:a aac"))
        f.RadioButton1.Checked = True
        f.ListView1.Items.Clear()
        ' Two 2 s ranges, 1–3 s and 4–6 s, so the joined file lasts about 4 s.
        f.ListView1.Items.Add("a").Tag = New SyncPoint(1, 3, 0)
        f.ListView1.Items.Add("b").Tag = New SyncPoint(4, 6, 0)
        ' At 4.5 s the chapter falls 0.5 s into the second range, after 2 s of the first, so it
        ' should start at 2.5 s; ffprobe's start is compared with get_chapter_pos to one decimal.
        Dim c As New Chapitre("c", 4.5, 4.5)
        f.ListView2.Items.Clear()
        f.ListView2.Items.Add("c").Tag = c
        Convertir(f)
        ' Quoted once and reused after the second conversion.
        Dim sortie As String = """" & export.destination & """"
        Assert.InRange(Val(Outil("ffprobe", "-v error -show_entries format=duration -of csv=p=0 " & sortie)), 3.5, 4.6)
        Assert.Equal(f.get_chapter_pos(c), Val(Outil("ffprobe", "-v error -show_entries chapter=start_time -of csv=p=0 " & sortie)), 1)
        ' Une plage seule : coupée à 2 s, le son décalé de son delay (0,5 s de silence au début).
        f.ListView2.Items.Clear()
        f.ListView1.Items.Clear()
        f.ListView1.Items.Add("a").Tag = New SyncPoint(1, 3, 0.5)
        Convertir(f)
        Assert.InRange(Val(Outil("ffprobe", "-v error -show_entries format=duration -of csv=p=0 " & sortie)), 1.9, 2.2)
        ' Decodes the first 0.4 s of the first audio track as mono 16-bit raw samples; every
        ' character must be NUL, silence, since the sound starts 0.5 s late.
        Assert.True(Outil("ffmpeg", "-v error -i " & sortie & " -map 0:a:0 -t 0.4 -ac 1 -f s16le -").All(Function(o) o = ChrW(0)))
    End Sub

    <Theory>
    <InlineData("jointes.mkv")>
    <InlineData("jointes.ts")>
    Public Sub M13_DeuxPlagesDUnMkvOuDUnTsSontJointes(ByVal nom As String)
        Dim f As Form1 = Principal()
        ' force-cfr : MediaInfo ne lit la cadence d'un TS que dans le flux H.264.
        Dim source As String = fabrique(nom, "-f lavfi -i testsrc=size=320x240:rate=25 -f lavfi -i sine=f=440 -t 10 -g 25 -c:v libx264 -x264-params force-cfr=1 -pix_fmt yuv420p -c:a aac")
        ' A .mp4 left beside the source by an earlier run is removed before the .mp4 conversion.
        File.Delete(Path.ChangeExtension(source, ".mp4"))
        Deposer(f, source)
        f.RadioButton2.Checked = True
        f.ListView2.Items.Clear()
        f.ListView1.Items.Clear()
        f.ListView1.Items.Add("a").Tag = New SyncPoint(1, 3, 0)
        ' 1–3 s and 6–8 s: two 2 s ranges, 50 frames each at 25 i/s.
        f.ListView1.Items.Add("b").Tag = New SyncPoint(6, 8, 0)
        Convertir(f)
        ' 2 × 50 images, plus la seconde avant chaque plage qu'une coupe d'un MKV sans réencodage garde.
        Assert.InRange(Val(Outil("ffprobe", "-v error -select_streams v:0 -count_packets -show_entries stream=nb_read_packets -of csv=p=0 """ & export.destination & """")), 95, 160)
    End Sub

    <Fact>
    Public Sub M8_UnTsSansChapitreDevientUnMkvDontLesChapitresSontLus()
        Dim f As Form1 = Principal()
        Dim source As String = fabrique("chapitres.ts", "-f lavfi -i testsrc=size=320x240:rate=25 -f lavfi -i sine=f=440 -t 4 -c:v libx264 -x264-params force-cfr=1 -pix_fmt yuv420p -c:a aac")
        ' Likewise a leftover .mkv is removed before the MKV conversion.
        File.Delete(Path.ChangeExtension(source, ".mkv"))
        export = f.import_file(source)
        Assert.Equal(0, f.ListView2.Items.Count)
        f.RadioButton1.Checked = True
        Convertir(f)
        Assert.True(File.Exists(export.destination), export.destination)
        Dim txt As String = Path.ChangeExtension(source, ".txt")
        File.WriteAllText(txt, "CHAPTER01=00:00:01.000" & vbLf & "CHAPTER01NAME=Intro" & vbLf & "CHAPTER02=00:00:03.000" & vbLf & "CHAPTER02NAME=Fin" & vbLf)
        ' Named source & ".mkv" ("chapitres.ts.mkv"), a different file from the converted output.
        Dim mkv As String = source & ".mkv"
        ' mkvmerge adds chapters at 1 s and 3 s from the CHAPTERxx text file.
        Outil("mkvmerge", "-q -o """ & mkv & """ --chapter-language eng --chapters """ & txt & """ """ & export.destination & """")
        export = f.import_file(mkv)
        ' Each row reads as name and start in seconds: Intro at 1, Fin at 3.
        Assert.Equal({"Intro 1", "Fin 3"}, f.ListView2.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & DirectCast(i.Tag, Chapitre).debut))
    End Sub

    <Fact>
    Public Sub M13_EchapInterromptLaConversion()
        Dim f As Form1 = Principal()
        ' 60 s of 640x360 video, long enough to still be converting when Escape arrives.
        Deposer(f, fabrique("longue.mov", "-f lavfi -i testsrc=size=640x360:rate=25 -f lavfi -i sine -t 60 -c:v libx264 -preset ultrafast -pix_fmt yuv420p -c:a aac"))
        f.RadioButton1.Checked = True
        ' A Windows Forms timer ticks on the UI thread, so the Escape is delivered only while the
        ' conversion handler pumps messages.
        Dim t As New Timer With {.Interval = 700}
        AddHandler t.Tick, Sub()
                               ' Stopped first so Escape is sent only once.
                               t.Stop()
                               Appel(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.Escape))
                           End Sub
        t.Start()
        ' Un ffmpeg d'un autre programme tourne pendant ce temps : l'arrêt ne le touche pas.
        Using autre As Process = Process.Start(New ProcessStartInfo("ffmpeg", "-v quiet -re -f lavfi -i nullsrc -t 60 -f null -") With {.UseShellExecute = False})
            Convertir(f)
            Assert.False(autre.HasExited)
            autre.Kill()
        End Using
        ' The interrupted conversion leaves no output file and marks its batch row "Erreur".
        Assert.False(File.Exists(export.destination))
        Assert.Equal("Erreur", f.Batch_LV.Items(f.Batch_LV.Items.Count - 1).SubItems(1).Text)
    End Sub
End Class

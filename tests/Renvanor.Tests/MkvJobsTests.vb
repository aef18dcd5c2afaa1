Imports System.Drawing
Imports Renvanor.MKV

''' <summary>
''' Renvanor MKV: import, preview, crop, size, segments, chapters, audio/video/subtitle settings and pre-mux
''' (M2–M12) on the program's own form, with one letterboxed video imported once.
''' </summary>
Public Class MkvJobsTests
    ''' <summary>
    ''' Holds the form once the letterboxed video has been dropped on it; it stays Nothing until the
    ''' first Charge.
    ''' </summary>
    Private Shared importe As Form1

    ''' <summary>
    ''' The main form with the letterboxed video dropped on it (done once).
    ''' </summary>
    Private Shared Function Charge() As Form1
        Dim f As Form1 = MkvTests.Principal()
        ' A new drop is needed on the first call, or when the shared export is gone or names
        ' another file, as after tests that drop a different video on this same form.
        If importe Is Nothing OrElse export Is Nothing OrElse export.sourcefile <> Videos.Boite() Then
            Deposer(f, Videos.Boite())
            importe = f
        End If
        Return f
    End Function

    ''' <summary>
    ''' Brings a tab forward, as a click on it does: its lists get their window, hence a selection.
    ''' </summary>
    Private Shared Sub Onglet(ByVal f As Form1, ByVal t As TabPage)
        f.TabControl1.SelectedTab = t
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Converts with Button2 and returns the streams of the result as ffprobe lists them.
    ''' </summary>
    Private Shared Function Convertit(ByVal f As Form1, ByVal champs As String) As String
        ' RadioButton1 is the output choice M13 converts to first; the result is then read from
        ' export.destination.
        f.RadioButton1.Checked = True
        Appel(f, "Button2_Click")
        Assert.True(File.Exists(export.destination), export.destination)
        ' Backslashes become forward slashes inside the quoted path; csv=p=0 prints one line per
        ' stream, fields in the order given by champs and no section name, so callers search for
        ' text such as "ac3,32000,1,96000".
        Return Videos.Outil("ffprobe", "-v error -show_entries stream=" & champs & " -of csv=p=0 """ & export.destination.Replace("\", "/") & """")
    End Function

    <Fact>
    Public Sub M2_UnDepotListeLesPistesLInfoEtLaVignette()
        Dim f As Form1 = Charge()
        ' One video entry and two audio entries, where the two-track file of M13 yields three.
        Assert.Equal(1, f.PisteVideo.Items.Count)
        Assert.Equal(2, f.pisteaudio.Items.Count)
        Assert.True(f.TreeView1.Nodes.Count > 0)
        ' The last batch row is the one the latest drop added; its ImageKey must name a thumbnail
        ' in LargeImageList.
        Dim l As ListViewItem = f.Batch_LV.Items(f.Batch_LV.Items.Count - 1)
        Assert.True(f.Batch_LV.LargeImageList.Images.ContainsKey(l.ImageKey))
    End Sub

    ''' <summary>
    ''' Drags the preview slider to the middle: MouseDown, values, then MouseUp, which seeks.
    ''' </summary>
    Private Shared Sub AuMilieu(ByVal f As Form1)
        ' Pausing first keeps playback from moving the position between the slider change and the
        ' checks that read it.
        Appel(f, "PauseBtn_Click")
        Dim souris As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
        Appel(f, "TrackBar1_MouseDown", f.TrackBar1, souris)
        ' The slider counts ten-thousandths of a second (see M8's double-click test), so a 10 s
        ' source with Maximum 100000 lands on 50000, half the duration.
        f.TrackBar1.Value = f.TrackBar1.Maximum \ 2
        Appel(f, "TrackBar1_Scroll1", f.TrackBar1)
        Appel(f, "TrackBar1_MouseUp", f.TrackBar1, souris)
    End Sub

    <Fact>
    Public Sub M3_LeCurseurDeplaceLaPositionEtStopRevientAuDebut()
        Dim f As Form1 = Charge()
        AuMilieu(f)
        ' Precision 1 rounds both values to one decimal before comparing.
        Assert.Equal(export.duration_s / 2, f.get_currentpos(), 1)
        ' The frame number is the position in seconds times the frame rate, rounded down: 5.0 s at
        ' 25 i/s gives 125.
        Assert.Equal(Math.Floor(f.get_currentpos() * export.v_FrameRate), f.get_framepos())
        Appel(f, "StopBtn_Click")
        Assert.Equal(0.0, f.get_currentpos(), 2)
    End Sub

    <Fact>
    Public Sub M4_F12LanceFfplaySurLaSourceALaPositionVue()
        Dim f As Form1 = Charge()
        AuMilieu(f)
        ' Ids of the processes running before F12, so only processes started afterwards are
        ' examined.
        Dim avant As New HashSet(Of Integer)(Process.GetProcesses().Select(Function(p) p.Id))
        Appel(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.F12))
        Dim lance As Process = Nothing
        ' Polls up to 100 times, 100 ms apart, giving the player about ten seconds to appear.
        For i As Integer = 1 To 100
            For Each p As Process In Process.GetProcesses()
                If avant.Contains(p.Id) Then Continue For
                Dim ligne As String = ""
                Try
                    ' Linux /proc gives the command line with NUL between arguments; they become
                    ' spaces so "-ss <time> " can be matched. A process that exits or can't be
                    ' read leaves the line empty and fails the checks.
                    ligne = File.ReadAllText("/proc/" & p.Id & "/cmdline").Replace(ChrW(0), " ")
                Catch
                End Try
                ' The match needs ffplay, the seek time written by sec2timestr from the current
                ' position followed by a space, and the file name of export.muxfile.
                If ligne.Contains("ffplay") AndAlso ligne.Contains("-ss " & sec2timestr(f.get_currentpos()) & " ") AndAlso ligne.Contains(Path.GetFileName(export.muxfile)) Then lance = p
            Next
            If lance IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotNull(lance)
        ' Fermer le lecteur lancé (et ce qu'il a lancé) par leur numéro.
        For Each p As Process In Process.GetProcesses()
            ' The test's own process is left out; unreadable processes are passed over.
            If Not avant.Contains(p.Id) AndAlso p.Id <> Process.GetCurrentProcess().Id Then
                Try
                    If File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("ffplay") Then p.Kill()
                Catch
                End Try
            End If
        Next
    End Sub

    <Fact>
    Public Sub M5_Button3TrouveLesBandesNoires()
        Dim f As Form1 = Charge()
        Appel(f, "Button3_Click")
        ' The ranges leave slack: bars of 35 rows above and below a 240-row frame give Y 35 and
        ' Height 170.
        Assert.InRange(export.croprectangle.Y, 30, 40)
        Assert.InRange(export.croprectangle.Height, 160, 180)
        Assert.NotNull(f.PictureBox1.Image)
    End Sub

    <Fact>
    Public Sub M6_TaillePersonnaliseeAuModuloEtHauteursPredefinies()
        Dim f As Form1 = Charge()
        Onglet(f, f.TabPage1)
        ' Automatic cropping is off so the size comes from the full frame; index 2 shows the
        ' custom width and height controls.
        f.AutoCrop_CB.Checked = False
        f.Dimension.SelectedIndex = 2
        Assert.True(f.Width_TB.Visible And f.Height_Tx.Visible)
        ' 300 / (4/3) = 225, porté au multiple de 16 suivant.
        f.Width_TB.Value = 304
        Assert.Equal("304", f.Width_Tx.Text)
        Assert.Equal("240", f.Height_Tx.Text)
        ' Hauteur 480 : la largeur voulue (640) est bornée au maximum du curseur (la source).
        Appel(f, "PToolStripMenuItem2_Click")
        Assert.Equal(f.Width_TB.Maximum, f.Width_TB.Value)
        Assert.Equal("480", f.Height_Tx.Text)
        ' Called before each read of export so that w_dest and h_dest follow the form's choice.
        f.maj_export()
        Assert.Equal(New Size(320, 480), New Size(export.w_dest, export.h_dest))
        ' Index 0 hides the sliders and returns to the source size, whatever height was picked
        ' before.
        f.Dimension.SelectedIndex = 0
        Assert.False(f.Width_TB.Visible)
        f.maj_export()
        Assert.Equal(New Size(320, 240), New Size(export.w_dest, export.h_dest))
    End Sub

    <Fact>
    Public Sub M7_SegmentsAjoutesEtRetires()
        Dim f As Form1 = Charge()
        Onglet(f, f.TabPage5)
        ' Counts are taken relative to n, so segments left by earlier tests don't matter.
        Dim n As Integer = f.ListView1.Items.Count
        Appel(f, "Button4_Click")
        Assert.Equal(n + 1, f.ListView1.Items.Count)
        Appel(f, "Button5_Click")
        Assert.Equal(n, f.ListView1.Items.Count)
        ' I et O marquent l'image vue, comme MarkIn et MarkOut.
        AuMilieu(f)
        f.ActiveControl = f.ListView1
        Appel(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.I))
        Assert.Equal(f.get_framepos().ToString, f.FrameIn.Text)
        Appel(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.O))
        Assert.Equal(f.get_framepos().ToString, f.FrameOut.Text)
        ' Sans fichier chargé, PageUp dans une case d'image ne fait rien.
        Dim courant As routine.fileexport = export
        ' Finally puts the shared export back, so later tests keep the loaded file even if the key
        ' handler throws.
        export = Nothing
        f.FrameIn.Focus()
        f.FrameIn.Text = "5"
        Try
            Appel(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.PageUp))
        Finally
            export = courant
        End Try
        Assert.Equal("5", f.FrameIn.Text)
    End Sub

    <Fact>
    Public Sub M8_ChapitreAjoutePuisSupprimeParLeMenu()
        Dim f As Form1 = Charge()
        Onglet(f, f.TabPage10)
        ' Cleared so the counts start from zero whatever earlier tests left.
        f.ListView2.Items.Clear()
        Appel(f, "Button17_Click")
        Assert.Equal(1, f.ListView2.Items.Count)
        f.SupprimerToolStripMenuItem1.PerformClick()
        Assert.Equal(0, f.ListView2.Items.Count)
    End Sub

    <Fact>
    Public Sub M8_LeFichierDeChapitresMkvOmetLesChapitresHorsSelection()
        Dim f As Form1 = Charge()
        Onglet(f, f.TabPage10)
        f.ListView2.Items.Clear()
        f.ChapterTextBox1.Text = "2"
        f.GénérerToolStripMenuItem.PerformClick()
        ' Générer une seconde fois n'ajoute aucun chapitre là où il y en a déjà.
        Dim generes As Integer = f.ListView2.Items.Count
        f.GénérerToolStripMenuItem.PerformClick()
        Assert.Equal(generes, f.ListView2.Items.Count)
        ' A chapter starting and ending 60 s past the end of the source, outside every kept range.
        f.ListView2.Items.Add("hors").Tag = New Chapitre("hors", export.duration_s + 60.0, export.duration_s + 60.0)
        f.maj_export()
        ' Set after maj_export, just before xml_chapter reads export.
        export.type_fichier = outmode.matroska
        ' get_chapter_pos gives -1 for a chapter outside the kept ranges (see
        ' PlaceDesChapitresDansLesPlages), so this counts the chapters that belong in the output.
        Dim dedans As Integer = f.ListView2.Items.Cast(Of ListViewItem).Count(Function(i) f.get_chapter_pos(i.Tag) <> -1)
        Dim xml As String = File.ReadAllText(f.xml_chapter(export))
        Dim n As Integer = f.ListView2.Items.Count
        ' Emptied before the asserts so a failure leaves no out-of-range chapter for other tests.
        f.ListView2.Items.Clear()
        Assert.Equal(n - 1, dedans)
        ' Occurrences counted by length difference: three atoms remove 3 × 13 characters, and 39 \
        ' 13 = 3.
        Assert.Equal(dedans, (xml.Length - xml.Replace("<ChapterAtom>", "").Length) \ "<ChapterAtom>".Length)
    End Sub

    <Fact>
    Public Sub M8_DoubleClicSurUnChapitreAvecUneCadenceNonEntiere()
        ' Principal rather than Charge, since another file is dropped; the next Charge then sees a
        ' different source and imports the letterboxed video again.
        Dim f As Form1 = MkvTests.Principal()
        Deposer(f, fabrique("ntsc.mp4", "-f lavfi -i testsrc=size=320x240:rate=30000/1001 -f lavfi -i sine=f=440 -t 2 -c:v libx264 -pix_fmt yuv420p -c:a aac"))
        Onglet(f, f.TabPage10)
        f.ListView2.Items.Clear()
        ' Long start and end, where other tests pass Double seconds; read here as frame 10.
        f.ListView2.Items.Add("c").Tag = New Chapitre("c", 10L, 10L)
        f.ListView2.Items(0).Selected = True
        Appel(f, "ListView2_MouseDoubleClick", f.ListView2, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
        ' 10 × 1001 / 30000 = 0.33367 s, 3336.7 on the slider; the list is cleared before the
        ' check.
        f.ListView2.Items.Clear()
        ' 10 images à 29,97 i/s : 0,3337 s, en dix-millièmes de seconde.
        Assert.InRange(f.TrackBar1.Value, 3330, 3340)
    End Sub

    <Fact>
    Public Sub M9_ReglagesAudioDansLeFichierConverti()
        Dim f As Form1 = Charge()
        f.Dimension.SelectedIndex = 0
        f.pisteaudio.SelectedIndex = 1
        f.CodecAudio.SelectedIndex = 1      ' AC3
        f.Frequence.SelectedIndex = 3       ' 32000 (AC3 ne prend pas 22050)
        f.ChanelAudio.SelectedIndex = 1     ' mono
        f.DebitAudio.SelectedIndex = 2      ' 96
        f.Label6.Tag = 0                    ' débit de la liste
        Dim a As String = Convertit(f, "codec_name,sample_rate,channels,bit_rate")
        ' Selections go back to index 0 before the asserts, so a failing check leaves no AC3
        ' settings on the shared form.
        f.CodecAudio.SelectedIndex = 0 : f.Frequence.SelectedIndex = 0 : f.ChanelAudio.SelectedIndex = 0 : f.DebitAudio.SelectedIndex = 0
        ' Fields follow champs: codec, sample rate, channels, then bit rate in bits per second, so
        ' 96 kbit/s reads 96000.
        Assert.Contains("ac3,32000,1,96000", a)
        ' Qualité (curseur 5 sur 10) : l'échelle d'AAC, pas 5 kbit/s.
        f.Label6.Tag = 1
        f.Taux_Bitrate_Audio.Value = 5
        Dim q As String = Convertit(f, "codec_name:stream_tags=BPS")
        f.Label6.Tag = 0
        ' Val reads the digits after "aac," and stops at the first non-digit; a 5 kbit/s result
        ' would give 5000, below the range.
        Assert.InRange(Val(q.Substring(q.IndexOf("aac,") + 4)), 24000, 200000)
    End Sub

    <Fact>
    Public Sub M10_ReglagesVideoDansLeFichierConverti()
        Dim f As Form1 = Charge()
        f.Dimension.SelectedIndex = 0
        f.DebitMode.SelectedIndex = 0
        f.DebitBitrate.Text = "150"
        ' The index is found by name, case-insensitively, so the order of t_profile doesn't
        ' matter.
        f.Profile.SelectedIndex = Array.IndexOf(t_profile, t_profile.First(Function(p) p.ToLower = "baseline"))
        Dim v As String = Convertit(f, "codec_name,profile,width,height")
        f.Profile.SelectedIndex = 0
        ' ffprobe reports x264's baseline output as Constrained Baseline.
        Assert.Contains("h264,Constrained Baseline,320,240", v)
        Dim debit As Double = Val(Videos.Outil("ffprobe", "-v error -show_entries format=bit_rate -of csv=p=0 """ & export.destination.Replace("\", "/") & """"))
        ' The format bit rate covers audio and container overhead too, hence a wide range around
        ' the 150 asked.
        Assert.InRange(debit, 50000, 400000)
    End Sub

    <Fact>
    Public Sub M11_SousTitresCochesMarquesEtExtraits()
        Dim srt As String = Path.Combine(Path.GetTempPath(), "renvanor-tests", "st.srt")
        File.WriteAllText(srt, "1" & vbCrLf & "00:00:01,000 --> 00:00:02,000" & vbCrLf & "Bonjour" & vbCrLf & vbCrLf)
        ' -map 0 -map 1 keeps every stream of both inputs; streams are copied and the subtitle
        ' stored as SRT with language fre.
        Dim mkv As String = Videos.fabrique("soustitres-fr.mkv", "-i """ & Videos.Boite() & """ -i """ & srt & """ -map 0 -map 1 -c copy -c:s srt -metadata:s:s:0 language=fre")
        Dim f As Form1 = MkvTests.Principal()
        Deposer(f, mkv)
        Onglet(f, f.TabPage9)
        Assert.Equal(1, f.PisteSubtitle_CLB.Items.Count)
        f.PisteSubtitle_CLB.SelectedIndex = 0
        f.PisteSubtitle_CLB.SetItemChecked(0, True)
        f.DéfautToolStripMenuItem.PerformClick()
        f.ForcéToolStripMenuItem.PerformClick()
        ' The checked state and flags are read back from the shared export.
        Dim s As MediaInfoSubtitleTrack = export.subtitletrack(0)
        Assert.Equal(CheckState.Checked, s.state)
        Assert.True(s.defaut And s.forcer And Not s.genlock)
        ' La piste cochée passe dans le MKV converti (à côté de la source) avec ses marques.
        f.ComboBox2.SelectedIndex = 0
        f.Destination_TB.Text = Path.Combine(Path.GetDirectoryName(mkv), "soustitres-sortie.mkv")
        ' One csv line per stream: type, default and forced dispositions, then the language tag.
        Dim st As String = Convertit(f, "codec_type:stream_disposition=default,forced:stream_tags=language")
        f.DéfautToolStripMenuItem.PerformClick()
        f.ForcéToolStripMenuItem.PerformClick()
        ' Avec sa langue, « (fr) » dans la liste.
        Assert.Contains("subtitle,1,1,fre", st)
    End Sub

    <Fact>
    Public Sub M12_PremultiplexageFaitRemuxDansLeDossierDeTravail()
        Dim f As Form1 = Charge()
        ' Pre-mux is switched on with the first Premux_cb choice, and maj_export runs before
        ' Button16; the box is switched off again before the asserts.
        f.CheckBox5.Checked = True
        f.Premux_cb.SelectedIndex = 0
        f.maj_export()
        Appel(f, "Button16_Click")
        f.CheckBox5.Checked = False
        Assert.EndsWith("remux.mp4", export.source_premux)
        Assert.True(New FileInfo(export.source_premux).Length > 0)
    End Sub

    ''' <summary>
    ''' A chapter's place in the cut output, and Button5 on an empty list.
    ''' </summary>
    <Fact>
    Public Sub PlaceDesChapitresDansLesPlages()
        Dim f As Form1 = Charge()
        Onglet(f, f.TabPage5)
        f.ListView1.Items.Clear()
        ' Ranges 0–1 s and 2–3 s; the third argument, the delay, is 0.
        f.ListView1.Items.Add("a").Tag = New SyncPoint(0, 1, 0)
        f.ListView1.Items.Add("b").Tag = New SyncPoint(2, 3, 0)
        ' 2.5 s is 0.5 s into the second range, after the 1 s of the first, so 1.5 s in the
        ' output; 1.5 s lies in the gap and gives -1.
        Assert.Equal(1.5, f.get_chapter_pos(New Chapitre("y", 2.5, 2.5)), 6)
        Assert.Equal(-1.0, f.get_chapter_pos(New Chapitre("z", 1.5, 1.5)))
        Appel(f, "Button5_Click")   ' rien de choisi : la liste reste
        f.ListView1.Items.Clear()
        Appel(f, "Button5_Click")   ' liste vide : la plage entière revient
        Assert.Equal(1, f.ListView1.Items.Count)
        Assert.Equal(0.0, CType(f.ListView1.Items(0).Tag, SyncPoint).debut)
    End Sub

    ''' <summary>
    ''' make_optsx264: x264's defaults write nothing; other values are written.
    ''' </summary>
    <Fact>
    Public Sub OptionsX264SeulementHorsDefauts()
        Dim f As Form1 = MkvTests.Principal()
        ' defaut() yields x264's own defaults, so the command line gains nothing.
        Dim o As x264opts = New x264opts().defaut()
        Assert.Equal("", f.make_optsx264(o))
        o.ref = 5
        ' Flipping cabac makes it differ from the default whatever that is.
        o.cabac = Not o.cabac
        Dim s As String = f.make_optsx264(o)
        ' The leading space lets the result be appended straight to a command line.
        Assert.StartsWith(" -x264opts ", s)
        Assert.Contains("ref=", s)
        Assert.Contains("cabac", s)
    End Sub

    ''' <summary>
    ''' detectcrop at the middle frame: a full picture left whole.
    ''' </summary>
    <Fact>
    Public Sub RecadrageDetecteOuPas()
        ' DeuxPistes has no black bars, so the detected rectangle keeps the full 320x240.
        Assert.Equal(New Size(320, 240), detectcrop(Videos.DeuxPistes()).Size)
    End Sub
End Class

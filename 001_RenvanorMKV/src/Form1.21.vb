Imports System.IO
Imports System.Globalization

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "mise à jour de l'export"
    ''' <summary>
    ''' Recopie les choix de la fenêtre dans export : l'inverse de import_export et de import_opts.
    ''' Plages et chapitres sont repris des Tag de ListView1 et ListView2 dans l'ordre affiché.
    ''' </summary>
    Public Sub maj_export()
        If export Is Nothing Then Exit Sub
        With export
            .type_fichier = IIf(RadioButton2.Checked, outmode.mp4, outmode.matroska)
            ' Le setter de destination déplace le dossier de travail : il n'est appelé que sur un
            ' nom réellement changé.
            If Destination_TB.Text.Trim <> "" AndAlso Destination_TB.Text <> .destination Then .destination = Destination_TB.Text
            Destination_TB.Text = .destination
            .crop = AutoCrop_CB.Checked
            ' Taille libre (index 2) : les deux cases. Sinon la largeur source et la hauteur tirée de
            ' l'aspect, arrondie au modulo comme dans fileexport.init.
            If Dimension.SelectedIndex = 2 AndAlso Val(Width_Tx.Text) > 0 AndAlso Val(Height_Tx.Text) > 0 Then
                .w_dest = Val(Width_Tx.Text)
                .h_dest = Val(Height_Tx.Text)
            Else
                .w_dest = .v_Width
                .h_dest = Math.Ceiling(.v_Width / get_arcible(export, True))
                If .h_dest Mod My.Settings.Modulo <> 0 Then .h_dest = GetNextMod(.h_dest, My.Settings.Modulo)
            End If
            .resync = New List(Of SyncPoint)
            For Each x As ListViewItem In ListView1.Items
                .resync.Add(x.Tag)
            Next
            .chapitres = New List(Of Chapitre)
            For Each x As ListViewItem In ListView2.Items
                .chapitres.Add(x.Tag)
            Next
            ' L'état coché de la liste fait foi (ItemCheck refuse déjà les pistes non texte).
            For i As Integer = 0 To Math.Min(PisteSubtitle_CLB.Items.Count, .subtitletrack.Count) - 1
                .subtitletrack(i).state = PisteSubtitle_CLB.GetItemCheckState(i)
            Next
            If PisteVideo.SelectedIndex >= 0 AndAlso PisteVideo.SelectedIndex < .videotrack.Count Then .vstream = Val(.videotrack(PisteVideo.SelectedIndex).id)
            If pisteaudio.SelectedIndex >= 0 Then .astream = If(pisteaudio.SelectedIndex > 0, Val(.audiotrack(pisteaudio.SelectedIndex - 1).id), -1)
            If PisteAudio2.SelectedIndex >= 0 Then .astream2 = If(PisteAudio2.SelectedIndex > 0, Val(.audiotrack(PisteAudio2.SelectedIndex - 1).id), -1)
            If ComboBox1.SelectedIndex >= 0 Then .avsmode = ComboBox1.SelectedIndex
            If Audio_CB.SelectedIndex >= 0 Then .c_audio_mode = audio_CB_Tag(Audio_CB.SelectedIndex)
            If Video_CB.SelectedIndex >= 0 Then .c_video_mode = video_CB_Tag(Video_CB.SelectedIndex)

            .debitmode_Video = DebitMode.SelectedIndex
            .debit_video = Val(DebitBitrate.Text)
            .taux_video = TauxBitrate.Value
            .profile_video = Profile.Text
            .tune_video = Tune.Text
            .preset_video = Preset_Tb.Value

            .ispremux = CheckBox5.Checked
            .premux_mode = Premux_cb.SelectedIndex
            .premux_ffmpeg_CB = premux_ffmpeg_CB.Text
            .premux_ffmpeg_acodec = premux_ffmpeg_acodec.Text
            .premux_ffmpeg_audiodelay = premux_ffmpeg_audiodelay.Value

            .Codec_Audio = CodecAudio.SelectedIndex
            .Debit_Audio = DebitAudio.SelectedIndex
            .Frequence_Audio = Frequence.SelectedIndex
            .Chanel_Audio = ChanelAudio.SelectedIndex
            .langage_Audio = Language_1.SelectedIndex
            .debitmode_Audio = Label6.Tag
            .debit_audio_constant = Taux_Bitrate_Audio.Value
            .Codec_Audio2 = CodecAudio2.SelectedIndex
            .Debit_Audio2 = DebitAudio2.SelectedIndex
            .Frequence_Audio2 = Frequence2.SelectedIndex
            .Chanel_Audio2 = ChanelAudio2.SelectedIndex
            .langage_Audio2 = Language_2.SelectedIndex
            .debitmode_Audio2 = Label26.Tag
            .debit_audio_constant2 = Taux_Bitrate_Audio2.Value
        End With
        With export.opts
            .profile = Profile.Text
            .tune = Tune.Text
            .preset = Preset_Tb.Value
            .isExpert = CheckBox6.Checked
            .level = cb_h264_level.SelectedIndex
            .ref = cb_ref.SelectedIndex
            .bframes = cb_bframes.SelectedIndex
            .cabac = cb_Cabac.Checked
            ._8x8dct = cb_8x8dct.Checked
            .weightp = cb_weightp.SelectedIndex
            .b_pyramid = cb_b_pyramid.SelectedIndex
            .open_gop = cb_open_gop.SelectedIndex
            .no_mixed_refs = cb_no_mixed_refs.Checked
            .no_fast_pskip = cb_no_fast_pskip.Checked
            .no_weightb = cb_no_weightb.Checked
            .no_mbtree = cb_no_mbtree.Checked
            .b_adapt = cb_b_adapt.SelectedIndex
            .direct = cb_direct.SelectedIndex
            ._me = cb_me.SelectedIndex
            .subme = cb_subme.SelectedIndex
            .merange = cb_merange.Value
            .analyse = cb_analyse.SelectedIndex
            .trellis = cb_trellis.SelectedIndex
            ' Les curseurs portent la valeur x10 (x100 pour psy-rd trellis), comme dans import_opts.
            .aq_strength = cb_aq_strength.Value / 10
            .psy_rd = cb_psy_rd.Value / 10
            .psy_rd_trellis = cb_psy_rd_trellis.Value / 100
            .no_dct_decimate = cb_no_dct_decimate.Checked
            .deblock_1 = cb_deblock_1.SelectedIndex
            .deblock_2 = cb_deblock_2.SelectedIndex
            .rc_lookahead = cb_rc_lookahead.Value
            .extra_options = cb_extra_options.Text
            .pix_fmts = cb_pix_fmts.SelectedIndex
            .fps = cb_fps.SelectedIndex
            .options = cb_options.Text
        End With
    End Sub
#End Region

#Region "encodage"
    ''' <summary>
    ''' Conversion "Directe" : deux plages ou plus sont coupées et jointes par routine.concat ; une
    ''' seule est coupée comme concat coupe une pièce (-ss, -t), son delay décalant l'audio. Un
    ''' passage ffmpeg (recadrage, taille, sous-titres incrustés, x264 et pistes audio) écrit un
    ''' fichier du dossier de travail, puis mkvmerge (MKV) ou MP4Box (MP4) y joint chapitres et
    ''' sous-titres. En mode multi le nom porte les modes vidéo et audio. Échap arrête.
    ''' </summary>
    Public Sub encode(ByVal fe As routine.fileexport, ByVal multi As Boolean)
        Dim travail As String = IIf(fe.pathwork.EndsWith("\"), fe.pathwork, fe.pathwork & "\")
        Dim mp4 As Boolean = fe.type_fichier = outmode.mp4
        Dim ext As String = IIf(mp4, ".mp4", ".mkv")
        Dim dest As String = fe.destination
        If multi Then dest = Path.ChangeExtension(dest, String.Format(".v.{0}-a.{1}{2}", fe.c_video_mode, fe.c_audio_mode, ext))
        Dim video As String = travail & "video" & ext
        Dim temp As New List(Of String)({video, travail & "x264-0.log", travail & "x264-0.log.mbtree"})
        Try
            Dim img As Double = 1 / Math.Max(Val(CStr(fe.v_FrameRate).Replace(",", ".")), 1)
            Dim plages As New List(Of SyncPoint)
            If fe.resync IsNot Nothing Then plages.AddRange(fe.resync)
            If plages.Count = 0 Then plages.Add(New SyncPoint(0, fe.duration_s, fe.Delay, 1 / img))
            Dim source As String = fe.muxfile
            Dim coupe As String = ""
            Dim duree As Double = fe.duration_s
            If plages.Count > 1 Then
                source = concat(fe)
                If source <> fe.muxfile Then temp.Add(source)
                If keythreadexit Then Exit Sub
            ElseIf Not fe.isNoCut() Then
                coupe = String.Format("-ss {0} -t {1} ", sec2timestr(plages(0).debut), sec2timestr(plages(0).fin - plages(0).debut))
                duree = plages(0).fin - plages(0).debut
            End If

            ' Sous-titres cochés : incrustés au temps source, sinon ajoutés au multiplexage.
            Dim incruste As String = "", soustitres As String = ""
            Dim k As Integer = 0
            For Each s As MediaInfoSubtitleTrack In fe.subtitletrack
                If s.state <> CheckState.Checked Then Continue For
                Dim st As String = s.sourcefile
                If s.sourcetype <> MediaInfoSubtitleType.externe Then
                    st = String.Format("{0}st{1}.srt", travail, k)
                    temp.Add(st)
                    If Not lancer(get_ffmpeg(), String.Format("-y -i {0} -map 0:s:{1} -c:s srt {2}", quote(fe.muxfile), s.stream, quote(st)), ShellCommande.typeofexec.ffmpeg, "Extraction SOUS-TITRE de " & fe.source_base) Then Exit Sub
                End If
                ' La langue de la piste, comme le menu des langues la fait correspondre.
                Dim lg As Langages = langues.Find(Function(l) l.iso639_1.ToLower = s.LanguageTwoLetter)
                Dim langue As String = If(lg Is Nothing, s.Language_iso639_3, lg.iso639_3)
                If s.genlock Then
                    incruste &= String.Format("setpts=PTS+{0}/TB,subtitles='{1}',setpts=PTS-STARTPTS,", nb(IIf(coupe = "", 0, plages(0).debut)), st.Replace("\", "/").Replace(":", "\:"))
                ElseIf File.Exists(st) Then
                    If mp4 Then
                        soustitres &= " -add " & quote(String.Format("{0}:lang={1}", st, langue))
                    Else
                        soustitres &= String.Format(" --language 0:{0} --default-track 0:{1} --forced-track 0:{2} {3}", langue, IIf(s.defaut, "yes", "no"), IIf(s.forcer, "yes", "no"), quote(st))
                    End If
                End If
                k += 1
            Next

            ' Pistes audio : une plage seule décale la piste 1 de son delay et la piste 2 de Delay2,
            ' comme DelayAudio(Trim()) du script Avisynth.
            Dim graphe_a As String = "", args_a As String = ""
            Dim sa As Integer = 0
            For p As Integer = 1 To 2
                Dim id As Long = IIf(p = 1, fe.astream, fe.astream2)
                Dim ai As Integer = fe.audiotrack.FindIndex(Function(t) Val(t.id) = id)
                If id = -1 Or ai < 0 Then Continue For
                Dim codec As String = codec_audio(IIf(p = 1, CodecAudio, CodecAudio2), IIf(p = 1, fe.Codec_Audio, fe.Codec_Audio2))
                Dim d As Double = IIf(plages.Count > 1, 0, IIf(p = 1, plages(0).delay, fe.Delay2))
                Dim decale As String = ""
                If d > 0 Then decale = String.Format("adelay={0}:all=1,atrim=end={1}", Math.Round(d * 1000), nb(duree))
                If d < 0 Then decale = String.Format("atrim=start={0},asetpts=PTS-STARTPTS", nb(-d))
                If decale = "" Then
                    args_a &= String.Format(" -map 0:a:{0}", ai)
                Else
                    graphe_a &= String.Format(";[0:a:{0}]{1}[a{2}]", ai, decale, p)
                    args_a &= String.Format(" -map [a{0}]", p)
                    ' Une copie ne passe pas les filtres : la piste est alors réencodée en AAC.
                    If codec = "copy" Then codec = "aac"
                End If
                args_a &= String.Format(" -c:a:{0} {1}{2}", sa, codec, If(codec = "copy", "", reglages_audio(fe, p, sa, codec)))
                Dim lg As Integer = IIf(p = 1, fe.langage_Audio, fe.langage_Audio2)
                If lg >= 0 AndAlso lg < liste_langues.Length Then args_a &= String.Format(" -metadata:s:a:{0} language={1}", sa, liste_langues(lg).iso639_2.Split("/"c)(0))
                sa += 1
            Next

            ' Vidéo : recadrage, taille (pixels carrés) et texte de démonstration.
            Dim vi As Integer = Math.Max(0, fe.videotrack.FindIndex(Function(t) Val(t.id) = fe.vstream))
            Dim graphe_v As String = String.Format("[0:v:{0}]{1}{2}scale={3}:{4},setsar=1{5}[vf]", vi, incruste, IIf(fe.crop, String.Format("crop={0}:{1}:{2}:{3},", fe.croprectangle.Width, fe.croprectangle.Height, fe.croprectangle.X, fe.croprectangle.Y), ""), fe.w_dest, fe.h_dest, insert_demo(fe))

            Dim args_v As String = String.Format(" -map [vf] -c:v libx264 -threads {0}", get_processor_thread())
            If fe.preset_video > 0 AndAlso fe.preset_video < preset_table.Length Then args_v &= " -preset " & preset_table(fe.preset_video)
            If Array.FindIndex(t_tune, Function(t) String.Compare(t, fe.tune_video, True) = 0) > 0 Then args_v &= " -tune " & fe.tune_video.ToLower
            If Array.FindIndex(t_profile, Function(t) String.Compare(t, fe.profile_video, True) = 0) > 0 Then args_v &= " -profile:v " & fe.profile_video.ToLower
            ' Débit : index 0 débit moyen, 1 deux passes, au-delà qualité constante (CRF).
            args_v &= IIf(fe.debitmode_Video < 2, String.Format(" -b:v {0}k", fe.debit_video), String.Format(" -crf {0}", fe.taux_video))
            ' Les options expertes ne s'appliquent qu'au logiciel activé (onglet retiré sinon).
            Dim expert As Boolean = fe.opts.isExpert AndAlso get_licence()
            args_v &= " -pix_fmt " & If(expert AndAlso fe.opts.pix_fmts > 0, t_pix_fmts(fe.opts.pix_fmts), "yuv420p")
            If expert Then args_v &= make_optsx264(fe.opts) & If(fe.opts.fps > 0, " -r " & t_fps(fe.opts.fps), "") & " " & fe.opts.options

            Dim entree As String = "-y " & coupe & "-i " & quote(source) & " -filter_complex "
            If fe.debitmode_Video = 1 Then
                If Not lancer(get_ffmpeg(), entree & quote(graphe_v) & args_v & " -pass 1 -passlogfile " & quote(travail & "x264") & " -an -f null -", ShellCommande.typeofexec.ffmpeg, "Compression VIDEO (passe 1) de " & fe.source_base) Then Exit Sub
                args_v &= " -pass 2 -passlogfile " & quote(travail & "x264")
            End If
            If Not lancer(get_ffmpeg(), entree & quote(graphe_v & graphe_a) & args_v & args_a & " -map_chapters -1 " & quote(video), ShellCommande.typeofexec.ffmpeg, "Compression de " & fe.source_base) Then Exit Sub
            If Not File.Exists(video) Then
                wtrace(String.Format("Encodage de {0} en échec", fe.source_base))
                Exit Sub
            End If

            Dim chapitres As String = ""
            If fe.chapitres IsNot Nothing AndAlso fe.chapitres.Count > 0 Then chapitres = xml_chapter(fe)
            If chapitres <> "" Then temp.Add(chapitres)
            If mp4 Then
                If chapitres <> "" Then soustitres &= IIf(chapitres.EndsWith(".txt"), " -chap " & quote(chapitres), " -add " & quote(chapitres & ":chap"))
                lancer(get_mp4box(), String.Format("-add {0}{1} -new {2}", quote(video), soustitres, quote(dest)), ShellCommande.typeofexec.mp4box, "Multiplexage MP4 de " & fe.source_base)
            Else
                lancer(get_mkvmerge(), String.Format("-o {0}{1} {2}{3}", quote(dest), IIf(chapitres <> "", " --chapters " & quote(chapitres), ""), quote(video), soustitres), ShellCommande.typeofexec.mkvmerge, "Multiplexage MKV de " & fe.source_base)
            End If
        Catch ex As Exception
            wtrace(ex)
        Finally
            ' Les fichiers intermédiaires ne sont effacés que si le dossier de travail doit l'être.
            If CheckBox4.Checked Then
                For Each f As String In temp
                    Try
                        If File.Exists(f) Then File.Delete(f)
                    Catch ex As Exception
                        wtrace(ex.Message)
                    End Try
                Next
            End If
            ToolStripStatusLabel1.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Lance un outil du dossier Plugin avec suivi de progression. Renvoie False si l'utilisateur a
    ''' demandé l'arrêt (Échap ou "Stopper").
    ''' </summary>
    Private Function lancer(ByVal outil As String, ByVal args As String, ByVal tof As ShellCommande.typeofexec, ByVal message As String) As Boolean
        Dim sc As New ShellCommande
        sc.filename = outil
        sc.arguments = args
        sc.tofexec = tof
        ' mkvmerge écrit sa progression sur la sortie standard, ffmpeg et MP4Box sur l'erreur.
        sc.outmode = IIf(tof = ShellCommande.typeofexec.mkvmerge, ShellCommande.typeofout.standard, ShellCommande.typeofout.err)
        If Debugger.IsAttached Then sc.trace_form = Me.cmd
        sc.out_form = Me.ProgressBar1
        sc.messagestr = message
        ToolStripStatusLabel1.Text = message
        viewnotify(message)
        wtrace(quote(outil) & " " & args)
        sc.run()
        sc = Nothing
        If keythreadexit Then wtrace("Encodage interrompu par l'utilisateur")
        Return Not keythreadexit
    End Function

    ''' <summary>
    ''' Codec ffmpeg d'après le libellé choisi (AAC, AC3, MP3, Vorbis, FLAC, Copie), sinon d'après sa
    ''' position.
    ''' </summary>
    Private Function codec_audio(ByVal cb As ComboBox, ByVal i As Integer) As String
        Dim t As String = If(i >= 0 AndAlso i < cb.Items.Count, cb.Items(i).ToString.ToLower, "")
        Select Case True
            Case t.Contains("ac3"), t.Contains("ac-3") : Return "ac3"
            Case t.Contains("mp3") : Return "libmp3lame"
            Case t.Contains("vorbis"), t.Contains("ogg") : Return "libvorbis"
            Case t.Contains("flac") : Return "flac"
            Case t.Contains("aac") : Return "aac"
            Case t.Contains("cop"), t.Contains("source") : Return "copy"
        End Select
        Return {"aac", "ac3", "libmp3lame", "libvorbis", "copy"}(Math.Max(0, Math.Min(i, 4)))
    End Function

    ''' <summary>
    ''' Débit (ou qualité), fréquence et canaux de la piste p (1 ou 2), encodée par codec, pour le
    ''' flux audio de sortie sa. Une entrée sans nombre (source, auto) ne donne aucune option.
    ''' </summary>
    Private Function reglages_audio(ByVal fe As routine.fileexport, ByVal p As Integer, ByVal sa As Integer, ByVal codec As String) As String
        Dim cb() As ComboBox = IIf(p = 1, {DebitAudio, Frequence, ChanelAudio}, {DebitAudio2, Frequence2, ChanelAudio2})
        Dim ix() As Integer = IIf(p = 1, {fe.Debit_Audio, fe.Frequence_Audio, fe.Chanel_Audio}, {fe.Debit_Audio2, fe.Frequence_Audio2, fe.Chanel_Audio2})
        Dim txt = Function(c As Integer) If(ix(c) >= 0 AndAlso ix(c) < cb(c).Items.Count, cb(c).Items(ix(c)).ToString.ToLower, "")
        Dim r As String = ""
        ' Mode 1 : qualité du curseur (-1 à 10, négative = auto) dans l'échelle du codec (Vorbis 0 à
        ' 10, LAME V9 à V0, AAC 0,1 à 2 ; AC3 et FLAC n'en ont pas), sinon débit de la liste.
        Dim q As Integer = IIf(p = 1, fe.debit_audio_constant, fe.debit_audio_constant2)
        If IIf(p = 1, fe.debitmode_Audio, fe.debitmode_Audio2) <> 1 Then
            If Val(txt(0)) > 0 Then r &= String.Format(" -b:a:{0} {1}k", sa, Val(txt(0)))
        ElseIf q >= 0 Then
            Select Case codec
                Case "libvorbis" : r &= String.Format(" -q:a:{0} {1}", sa, q)
                Case "libmp3lame" : r &= String.Format(" -q:a:{0} {1}", sa, nb((10 - q) * 0.9))
                Case "aac" : r &= String.Format(" -q:a:{0} {1}", sa, nb(Math.Max(0.1, q / 5)))
            End Select
        End If
        Dim hz As Double = Val(txt(1).Replace(",", "."))
        If hz > 0 And hz < 1000 Then hz *= 1000
        If hz > 0 Then r &= String.Format(" -ar:a:{0} {1}", sa, hz)
        Dim t As String = txt(2)
        Dim canaux As Double = If(t.Contains("mono"), 1, If(t.Contains("st"), 2, If(t.Contains("7.1"), 8, If(t.Contains("5.1"), 6, Val(t)))))
        If canaux > 0 Then r &= String.Format(" -ac:a:{0} {1}", sa, canaux)
        Return r
    End Function

    ''' <summary>
    ''' Nombre avec un point décimal pour les filtres ffmpeg.
    ''' </summary>
    Private Function nb(ByVal d As Double) As String
        Return d.ToString("0.######", CultureInfo.InvariantCulture)
    End Function
#End Region

End Class

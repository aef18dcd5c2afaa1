' Stand-in des outils Windows du dossier Plugin (ffmpeg, ffplay, ffprobe, x264, mkvmerge, mplex, MP4Box,
' QuEnc, tsMuxeR). Le build copie ce programme sous chaque nom d'outil ; il agit selon son propre nom :
' - ffmpeg, ffplay, ffprobe, x264, mkvmerge, mplex : les arguments vont au programme Debian de ce nom
'   (chemins Windows "\" convertis), entrées/sorties et code retour inchangés (exec) ;
' - MP4Box, tsMuxeR, QuEnc : fait avec ffmpeg le fichier que l'outil aurait fait, d'après ses arguments
'   (et le fichier .meta de tsMuxeR, le fichier de chapitres de MP4Box) ;
' - une entrée .avs (script AviSynth) est lue ici et rendue par ffmpeg (sources, filtres, raccords) dans
'   un tube nommé que l'outil lit à la place du script.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text

Module Plugin
    <DllImport("libc", SetLastError:=True)>
    Function execvp(ByVal f As String, ByVal a As String()) As Integer
    End Function

    ReadOnly CI As CultureInfo = CultureInfo.InvariantCulture
    Dim dossier_tmp As String = Nothing

    Sub Main()
        Dim nom As String = Path.GetFileNameWithoutExtension(Reflection.Assembly.GetEntryAssembly().Location).ToLower()
        Dim a As New List(Of String)
        For Each s As String In Environment.GetCommandLineArgs().Skip(1)
            a.Add(Chemin(s))
        Next
        Try
            Select Case nom
                Case "mp4box" : Lancer(MP4Box(a))
                Case "tsmuxer" : Lancer(TsMuxer(a))
                Case "quenc" : Lancer(QuEnc(a))
                Case Else
                    ' « -b 0 » (tampon vidéo automatique des programmes) fait boucler sans fin le mplex de Debian : on le retire.
                    Dim ib As Integer = a.IndexOf("-b")
                    If nom = "mplex" AndAlso ib >= 0 AndAlso ib + 1 < a.Count AndAlso a(ib + 1) = "0" Then a.RemoveRange(ib, 2)
                    a.Insert(0, nom)
                    Lancer(New List(Of List(Of String)) From {a})
            End Select
        Catch ex As Exception
            Console.Error.WriteLine(nom & " : " & ex.Message)
            If dossier_tmp IsNot Nothing Then Directory.Delete(dossier_tmp, True)
            Environment.Exit(1)
        End Try
    End Sub

#Region "Outils"
    ' Un argument avec "\" qui désigne un fichier ou un dossier existant (ou dans un dossier existant)
    ' passe en "/" (chacun des fichiers d'une entrée "concat:a|b") ; les chaînes de filtres et les
    ' chemins à lettre de lecteur restent tels quels.
    Function Chemin(ByVal s As String) As String
        If s.StartsWith("concat:") Then Return "concat:" & String.Join("|", s.Substring(7).Split("|"c).Select(AddressOf Chemin))
        If Not s.Contains("\") OrElse (s.Length > 1 AndAlso s(1) = ":"c) Then Return s
        Dim b As String = s.Replace("\", "/")
        Try
            If File.Exists(b) OrElse Directory.Exists(b) Then Return b
            Dim d As String = Path.GetDirectoryName(b)
            If d <> "" AndAlso d <> "/" AndAlso Directory.Exists(d) Then Return b
        Catch
        End Try
        Return s
    End Function

    ' Argument entre apostrophes pour sh (et pour l'analyse des arguments de Process sous Mono).
    Function Q(ByVal s As String) As String
        Return "'" & s.Replace("'", "'\''") & "'"
    End Function

    Function Nb(ByVal x As Double) As String
        Return x.ToString("0.######", CI)
    End Function

    Function Dossier() As String
        If dossier_tmp Is Nothing Then
            dossier_tmp = Path.Combine(Path.GetTempPath(), "plugin" & Process.GetCurrentProcess().Id & "_" & Environment.TickCount)
            Directory.CreateDirectory(dossier_tmp)
        End If
        Return dossier_tmp
    End Function

    ' Texte écrit par PrintLine : UTF-8, sinon Windows-1252.
    Function LireTexte(ByVal f As String) As String
        Try
            Return File.ReadAllText(f, New UTF8Encoding(False, True))
        Catch ex As DecoderFallbackException
            Return File.ReadAllText(f, Encoding.GetEncoding(1252))
        End Try
    End Function

    ' Flux et durée d'un fichier (ffprobe) : un dictionnaire par flux, puis celui du format.
    Function Sonde(ByVal f As String) As List(Of Dictionary(Of String, String))
        Dim psi As New ProcessStartInfo("ffprobe", String.Join(" ", {"-v", "error", "-show_entries", "stream=codec_type,codec_name,width,height,r_frame_rate,sample_rate,channels:format=duration", "-of", "compact=p=0", f}.Select(AddressOf Q)))
        psi.UseShellExecute = False : psi.RedirectStandardOutput = True
        Dim p As Process = Process.Start(psi)
        Dim l As New List(Of Dictionary(Of String, String))
        For Each ligne As String In p.StandardOutput.ReadToEnd().Split(ChrW(10))
            Dim d As New Dictionary(Of String, String)
            For Each kv As String In ligne.Trim().Split("|"c)
                If kv.Contains("=") Then d(kv.Substring(0, kv.IndexOf("="))) = kv.Substring(kv.IndexOf("=") + 1)
            Next
            If d.Count > 0 Then l.Add(d)
        Next
        p.WaitForExit()
        Return l
    End Function

    Function Duree(ByVal f As String) As Double
        Dim r As Double = 0
        For Each d In Sonde(f)
            Dim v As Double
            If d.ContainsKey("duration") AndAlso Double.TryParse(d("duration"), NumberStyles.Float, CI, v) Then r = Math.Max(r, v)
        Next
        Return r
    End Function

    Function Ratio(ByVal s As String) As Double
        Dim t As String() = s.Split("/"c, ":"c)
        Dim n As Double = Val(t(0))
        If t.Length > 1 AndAlso Val(t(1)) <> 0 Then n /= Val(t(1))
        Return n
    End Function

    ' Flux vidéo élémentaire (sans horodatage).
    Function Brut(ByVal f As String) As Boolean
        Return {".h264", ".264", ".avc", ".26l", ".jsv", ".m2v", ".m1v", ".mpv", ".hevc", ".h265", ".265"}.Contains(Path.GetExtension(f).ToLower())
    End Function

    ' Flux vidéo élémentaire : mkvmerge lui donne ses horodatages (à la cadence fps) avant ffmpeg.
    Function Envelopper(ByVal f As String, ByVal fps As String, ByVal cmds As List(Of List(Of String))) As String
        If Not Brut(f) Then Return f
        Dim r As String = Dossier() & "/r" & cmds.Count & ".mkv"
        ' Sans fps : la cadence du flux (VUI, en-tête de séquence), 25 s'il n'en dit rien, comme MP4Box.
        cmds.Add(New List(Of String)(If(fps = "", {"mkvmerge", "-q", "-o", r, f}, {"mkvmerge", "-q", "-o", r, "--default-duration", "0:" & fps & "fps", f})))
        Return r
    End Function

    ' Lance les commandes l'une après l'autre (arrêt à la première erreur). Une entrée .avs devient un
    ' tube nommé rempli par un ffmpeg lancé à côté. Une commande seule sans script remplace ce processus.
    Sub Lancer(ByVal cmds As List(Of List(Of String)))
        Dim sh As New StringBuilder
        Dim k As Integer = 0
        For Each c As List(Of String) In cmds
            Dim tuer As String = ""
            Dim outil As String = c(0).ToLower()
            Dim i As Integer = 1
            While i < c.Count
                If c(i).ToLower().EndsWith(".avs") AndAlso File.Exists(c(i)) Then
                    ' Un -ss placé devant ce script (entre le -i précédent et lui) passe au ffmpeg du script.
                    Dim ss As String = Nothing
                    For j As Integer = i - 1 To 1 Step -1
                        If c(j) = "-i" AndAlso j <> i - 1 Then Exit For
                        If c(j) = "-ss" AndAlso j + 1 < i Then
                            ss = c(j + 1) : c.RemoveRange(j, 2) : i -= 2 : Exit For
                        End If
                    Next
                    k += 1
                    Dim tube As String = Dossier() & "/e" & k & If(outil = "x264", ".y4m", ".nut")
                    Dim d As Double
                    Dim ff As List(Of String) = Avs(c(i), tube, outil = "x264", ss, d)
                    sh.Append("mkfifo " & Q(tube) & vbLf & String.Join(" ", ff.Select(AddressOf Q)) & " 2>" & Q(tube & ".log") & " & p" & k & "=$!" & vbLf)
                    If outil = "ffmpeg" Then sh.Append("echo " & Q(String.Format("  Duration: {0:hh\:mm\:ss\.ff}, start: 0.000000, bitrate: N/A", TimeSpan.FromSeconds(d))) & " >&2" & vbLf)
                    tuer &= " $p" & k
                    c(i) = tube
                End If
                i += 1
            End While
            sh.Append(String.Join(" ", c.Select(AddressOf Q)) & vbLf & "rc=$?" & vbLf)
            If tuer <> "" Then sh.Append("kill" & tuer & " 2>/dev/null" & vbLf & "[ $rc = 0 ] || cat " & Q(Dossier()) & "/*.log >&2" & vbLf)
            sh.Append(If(outil = "mkvmerge", "[ $rc -le 1 ]", "[ $rc = 0 ]") & " || exit $rc" & vbLf)
        Next
        Console.Out.Flush()
        If dossier_tmp Is Nothing AndAlso cmds.Count = 1 Then
            execvp(cmds(0)(0), cmds(0).Concat({Nothing}).ToArray())
        Else
            If dossier_tmp IsNot Nothing Then sh.Insert(0, "trap " & Q("rm -rf " & Q(dossier_tmp)) & " EXIT" & vbLf)
            execvp("sh", {"sh", "-c", sh.ToString(), Nothing})
        End If
        Throw New Exception("exec impossible (" & Marshal.GetLastWin32Error() & ")")
    End Sub
#End Region

#Region "MP4Box, tsMuxeR, QuEnc"
    ' MP4Box -add fichier[#video|#audio|#N][:lang=..][:name=..][:fps=..][:delay=..][:par=..] ... -fps r
    ' -par piste=h:v -chap fichier -itags k=v:.. -new sortie (ou sortie existante complétée).
    Function MP4Box(ByVal a As List(Of String)) As List(Of List(Of String))
        Dim ajouts As New List(Of String), pars As New List(Of String)
        Dim sortie As String = "", neuf As Boolean = False, chap As String = "", fps As String = "", itags As String = ""
        Dim i As Integer = 0
        While i < a.Count
            Dim v As String = If(i + 1 < a.Count, a(i + 1), "")
            Select Case a(i).ToLower()
                Case "-add", "-cat"
                    ' "fichier:chap" : fichier de chapitres, comme -chap.
                    If v.ToLower().EndsWith(":chap") Then chap = v.Substring(0, v.Length - 5) Else ajouts.Add(v)
                    i += 1
                Case "-new" : sortie = v : neuf = True : i += 1
                Case "-out" : sortie = v : i += 1
                Case "-chap" : chap = v : i += 1
                Case "-fps" : fps = v : i += 1
                Case "-par" : pars.Add(v) : i += 1
                Case "-itags" : itags = v : i += 1
                ' These MP4Box options only skip their value and have no effect here. MP4Box
                ' itself acts on them: -split cuts the output into pieces and -brand sets the
                ' major brand, for example.
                Case "-tmp", "-lang", "-name", "-delay", "-brand", "-ab", "-rb", "-split", "-ipod" : i += 1
                Case Else
                    If Not a(i).StartsWith("-") AndAlso Not neuf Then sortie = a(i)
            End Select
            i += 1
        End While
        Dim ins As New List(Of String), maps As New List(Of String), opts As New List(Of String)
        Dim flux As New List(Of String) ' fichier de chaque flux sorti, dans l'ordre des pistes
        Dim cmds As New List(Of List(Of String))
        Dim fin As String = sortie
        Dim dmax As Double = 0
        If Not neuf AndAlso File.Exists(sortie) Then
            ajouts.Insert(0, sortie)
            fin = Dossier() & "/sortie.mp4"
        End If
        For k As Integer = 0 To ajouts.Count - 1
            Dim fi As String = ajouts(k)
            Dim m As Integer = fi.IndexOfAny({"#"c, ":"c}, fi.LastIndexOf("/"c) + 1)
            Dim parts As String() = If(m < 0, {""}, fi.Substring(m).Split(":"c))
            If m >= 0 Then fi = fi.Substring(0, m)
            fi = Chemin(fi)
            Dim sel As String = If(parts(0).StartsWith("#"), parts(0).Substring(1).ToLower(), "")
            Dim io As New List(Of String), fk As String = fps
            Dim o As Integer = flux.Count
            Select Case sel
                Case "video" : maps.AddRange({"-map", k & ":v:0"}) : flux.Add(fi)
                Case "audio" : maps.AddRange({"-map", k & ":a:0"}) : flux.Add(fi)
                Case ""
                    For Each d In Sonde(fi)
                        If d.ContainsKey("codec_type") AndAlso {"video", "audio", "subtitle"}.Contains(d("codec_type")) Then flux.Add(fi)
                    Next
                    maps.AddRange({"-map", k & ":v?", "-map", k & ":a?", "-map", k & ":s?"})
                Case Else : maps.AddRange({"-map", k & ":#" & sel.Replace("trackid=", "")}) : flux.Add(fi)
            End Select
            For Each opt As String In parts.Skip(1)
                Dim kv As String() = opt.Split({"="c}, 2)
                Dim v As String = If(kv.Length > 1, kv(1), "")
                Select Case kv(0).ToLower()
                    Case "lang", "name"
                        For s As Integer = o To flux.Count - 1
                            opts.AddRange({"-metadata:s:" & s, If(kv(0).ToLower() = "lang", "language=", "handler_name=") & v})
                        Next
                    Case "fps" : fk = v
                    Case "delay" : io.AddRange({"-itsoffset", Nb(Val(v) / 1000)})
                    Case "par" : pars.Add((o + 1) & "=" & v)
                End Select
            Next
            dmax = Math.Max(dmax, Duree(fi))
            ins.AddRange(io) : ins.AddRange({"-i", Envelopper(fi, fk, cmds)})
        Next
        For Each pa As String In pars
            ' Rapport de pixel h:v de la piste N (1 = premier flux) -> rapport d'affichage du conteneur.
            Dim t As String() = pa.Split("="c)
            Dim s As Integer = CInt(Val(t(0))) - 1
            If s < 0 OrElse s >= flux.Count Then Continue For
            For Each d In Sonde(flux(s))
                If d.ContainsKey("width") AndAlso Val(d("height")) > 0 Then
                    Dim r As String() = t(1).Split(":"c)
                    opts.AddRange({"-aspect:" & s, Nb(Val(d("width")) * Val(r(0))) & ":" & Nb(Val(d("height")) * Val(r(1)))})
                    Exit For
                End If
            Next
        Next
        If chap <> "" AndAlso File.Exists(Chemin(chap)) Then
            opts.AddRange({"-map_chapters", ajouts.Count.ToString()})
            ins.AddRange({"-i", Chapitres(Chemin(chap), dmax)})
        End If
        For Each tg As String In itags.Split(":"c)
            If tg.Contains("=") Then opts.AddRange({"-metadata", If(tg.ToLower().StartsWith("name="), "title=" & tg.Substring(5), tg)})
        Next
        Dim c As New List(Of String) From {"ffmpeg", "-y", "-hide_banner", "-v", "error", "-stats"}
        c.AddRange(ins) : c.AddRange(maps) : c.AddRange({"-c", "copy", "-c:s", "mov_text"}) : c.AddRange(opts) : c.AddRange({"-f", "mp4", fin})
        cmds.Add(c)
        If fin <> sortie Then cmds.Add(New List(Of String) From {"mv", "-f", fin, sortie})
        Return cmds
    End Function

    ' Chapitres OGM (CHAPTER01=hh:mm:ss.fff / CHAPTER01NAME=..) ou GPAC TTXT (TextSample sampleTime=..)
    ' -> fichier FFMETADATA.
    Function Chapitres(ByVal f As String, ByVal dmax As Double) As String
        Dim t As String = LireTexte(f)
        Dim deb As New List(Of Double), noms As New List(Of String)
        Dim temps = Function(s As String) s.Split(":"c).Aggregate(0.0, Function(acc, x) acc * 60 + Double.Parse(x.Trim(), CI))
        If t.Contains("<TextSample") Then
            For Each m As RegularExpressions.Match In RegularExpressions.Regex.Matches(t, "<TextSample\s[^>]*?sampleTime=""([^""]+)""[^>]*?(?:/>|>(.*?)</TextSample>)", RegularExpressions.RegexOptions.Singleline)
                deb.Add(temps(m.Groups(1).Value)) : noms.Add(Net.WebUtility.HtmlDecode(m.Groups(2).Value))
            Next
        Else
            For Each l As String In t.Split(ChrW(10))
                Dim m = RegularExpressions.Regex.Match(l.Trim(), "^CHAPTER\d+(NAME)?=(.*)$", RegularExpressions.RegexOptions.IgnoreCase)
                If Not m.Success Then Continue For
                If m.Groups(1).Success Then
                    noms(noms.Count - 1) = m.Groups(2).Value
                Else
                    deb.Add(temps(m.Groups(2).Value)) : noms.Add("")
                End If
            Next
        End If
        Dim sb As New StringBuilder(";FFMETADATA1" & vbLf)
        For i As Integer = 0 To deb.Count - 1
            Dim fin As Double = If(i + 1 < deb.Count, deb(i + 1), Math.Max(dmax, deb(i) + 0.001))
            sb.Append(String.Format("[CHAPTER]{0}TIMEBASE=1/1000{0}START={1}{0}END={2}{0}title={3}{0}", vbLf, Math.Round(deb(i) * 1000), Math.Round(fin * 1000), RegularExpressions.Regex.Replace(noms(i), "([=;#\\\n])", "\$1")))
        Next
        Dim r As String = Dossier() & "/chapitres.txt"
        File.WriteAllText(r, sb.ToString())
        Return r
    End Function

    ' tsMuxeR fichier.meta sortie.ts : lignes "MUXOPT ..." puis "V_MPEG4/ISO/AVC, "f", fps=.., ar=16:9",
    ' "A_AC3, "f", timeshift=-120ms"...
    Function TsMuxer(ByVal a As List(Of String)) As List(Of List(Of String))
        Dim c As New List(Of String) From {"ffmpeg", "-y", "-hide_banner", "-v", "error", "-stats"}
        Dim maps As New List(Of String), asp As New List(Of String), cmds As New List(Of List(Of String))
        Dim k As Integer = 0, m2ts As Boolean = a(a.Count - 1).ToLower().EndsWith(".m2ts")
        For Each l As String In LireTexte(a(0)).Split(ChrW(10))
            Dim parts As New List(Of String), cur As String = "", cite As Boolean = False
            For Each ch As Char In l.Trim()
                If ch = """"c Then cite = Not cite
                If ch = ","c AndAlso Not cite Then parts.Add(cur.Trim()) : cur = "" Else cur &= ch
            Next
            parts.Add(cur.Trim())
            ' MUXOPT lines are skipped whole, so none of the muxing options tsMuxeR reads from
            ' them (such as the Blu-ray or VBR settings) reach ffmpeg.
            If parts.Count < 2 OrElse Not parts(0).Contains("_") OrElse parts(0).ToUpper().StartsWith("MUXOPT") Then Continue For
            Dim fi As String = Chemin(parts(1).Trim(""""c))
            Dim video As Boolean = parts(0).ToUpper().StartsWith("V_"), fps As String = ""
            For Each o As String In parts.Skip(2)
                Dim kv As String() = o.Split({"="c}, 2)
                If kv.Length < 2 Then Continue For
                Select Case kv(0).Trim().ToLower()
                    Case "fps" : fps = kv(1)
                    Case "timeshift" : c.AddRange({"-itsoffset", Nb(Val(kv(1)) / 1000)})
                    Case "ar"
                        ' Rapport d'affichage écrit dans le flux (le TS n'en porte pas).
                        Dim r As String() = kv(1).Split(":"c)
                        For Each d In Sonde(fi).Where(Function(x) x.ContainsKey("width"))
                            If d("codec_name") = "h264" Then asp.AddRange({"-bsf:" & k, "h264_metadata=sample_aspect_ratio=" & Nb(Val(r(0)) * Val(d("height"))) & "/" & Nb(Val(r(1)) * Val(d("width")))})
                            If d("codec_name") = "mpeg2video" Then asp.AddRange({"-bsf:" & k, "mpeg2_metadata=display_aspect_ratio=" & r(0) & "/" & r(1)})
                        Next
                End Select
            Next
            c.AddRange({"-i", Envelopper(fi, fps, cmds)})
            maps.AddRange({"-map", k & If(video, ":v:0", ":a:0")})
            ' LPCM : celui du Blu-ray en .m2ts, sinon AC-3 (le TS ne porte pas le PCM brut).
            If parts(0).ToUpper() = "A_LPCM" Then asp.AddRange({"-c:" & k, If(m2ts, "pcm_bluray", "ac3")})
            k += 1
        Next
        c.AddRange(maps)
        c.AddRange({"-c", "copy"}) : c.AddRange(asp) : c.AddRange({"-mpegts_m2ts_mode", If(m2ts, "1", "0"), "-f", "mpegts", a(a.Count - 1)})
        cmds.Add(c)
        Return cmds
    End Function

    ' QuEnc -i x.avs -o y.mpg [-vbr -maxbitrate M | -novbr] [-2|-1] -b K -dc N [-interlaced]
    ' -audiocodec mp2|ac3 -audiobitrate K -mpeg1mux|-mpeg2mux [dvd|svcd|vcd] [-aspectratio 16:9] ...
    Function QuEnc(ByVal a As List(Of String)) As List(Of List(Of String))
        Dim e As String = "", s As String = "", b As String = "6000", maxb As String = "", dc As String = "", prof As String = "", asp As String = "", ac As String = "mp2", ab As String = "224"
        Dim vbr As Boolean = False, deux As Boolean = False, inter As Boolean = False, mpeg2 As Boolean = True
        For i As Integer = 0 To a.Count - 1
            Dim v As String = If(i + 1 < a.Count, a(i + 1), "")
            Select Case a(i).ToLower()
                Case "-i" : e = v
                Case "-o" : s = v
                Case "-b" : b = v
                Case "-maxbitrate" : maxb = v
                Case "-vbr" : vbr = True
                Case "-2" : deux = True
                Case "-dc" : dc = v
                Case "-interlaced" : inter = True
                Case "-audiocodec" : ac = v.ToLower()
                Case "-audiobitrate" : ab = v
                Case "-aspectratio" : asp = v
                Case "-mpeg1mux", "-mpeg2mux"
                    mpeg2 = a(i).ToLower() = "-mpeg2mux"
                    If Not v.StartsWith("-") Then prof = v.ToLower()
            End Select
        Next
        Dim fmt As String = If(mpeg2, If(prof = "dvd" OrElse prof = "svcd", prof, "vob"), If(prof = "vcd", "vcd", "mpeg"))
        Dim c As New List(Of String) From {"ffmpeg", "-y", "-i", e, "-c:v", If(mpeg2, "mpeg2video", "mpeg1video"), "-b:v", b & "k",
            "-maxrate", If(vbr AndAlso maxb <> "", maxb, b) & "k", "-bufsize", "1835k", "-mbd", "rd"}
        If Not vbr Then c.AddRange({"-minrate", b & "k"})
        If mpeg2 AndAlso dc <> "" Then c.AddRange({"-dc", dc})
        If mpeg2 AndAlso inter Then c.AddRange({"-flags", "+ilme+ildct"})
        If asp <> "" Then c.AddRange({"-aspect", asp})
        Dim au As New List(Of String) From {"-c:a", If(ac = "ac3", "ac3", "mp2"), "-b:a", ab & "k", "-ar", If(prof = "vcd" OrElse prof = "svcd", "44100", "48000"), "-f", fmt}
        Dim r As New List(Of List(Of String))
        If deux Then
            Dim log As String = Dossier() & "/passe"
            r.Add(c.Concat({"-pass", "1", "-passlogfile", log, "-an", "-f", fmt, "/dev/null"}).ToList())
            c.AddRange({"-pass", "2", "-passlogfile", log})
        End If
        c.AddRange(au) : c.Add(s)
        r.Add(c)
        Return r
    End Function
#End Region

#Region "AviSynth"
    ' Un clip : un noeud du graphe ffmpeg (source, filtre, doublage, raccord, générateur) et ses propriétés.
    Class Clip
        Public Kind As String = "f", VF As String, AF As String, SV As String, SA As String
        Public Ins As New List(Of Clip)
        Public W, H, Rate, Ch As Integer, Fps, Frames As Double, Fmt As String = "YV12", HasV, HasA As Boolean
        Function Suite(ByVal vf As String, ByVal af As String) As Clip
            Dim n As Clip = DirectCast(MemberwiseClone(), Clip)
            n.Kind = "f" : n.VF = If(HasV, vf, Nothing) : n.AF = If(HasA, af, Nothing) : n.Ins = New List(Of Clip) From {Me}
            Return n
        End Function
    End Class

    Dim T As List(Of String), p As Integer
    Dim glob, loc As Dictionary(Of String, Object)
    Dim fonctions As Dictionary(Of String, KeyValuePair(Of List(Of String), Integer))
    Dim entrees As New List(Of String)
    Dim saut, fini As Boolean, retour As Object
    Dim aA As List(Of Object), aN As Dictionary(Of String, Object)
    ' Graphe : filtres écrits, étiquettes déjà rendues, comptes d'usage (1re passe) et partages (2e passe).
    Dim graphe As New List(Of String), memo As New Dictionary(Of Tuple(Of Clip, Integer), String)
    Dim cnt As New Dictionary(Of String, Integer), pris As New Dictionary(Of String, Integer)
    Dim passe, nf, ntexte As Integer, rep_script As String

    ' Lit le script et rend la commande ffmpeg qui écrit son image (et son son) dans sortie.
    Function Avs(ByVal f As String, ByVal sortie As String, ByVal y4m As Boolean, ByVal ss As String, ByRef d As Double) As List(Of String)
        entrees.Clear() : cnt.Clear()
        glob = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        loc = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        fonctions = New Dictionary(Of String, KeyValuePair(Of List(Of String), Integer))(StringComparer.OrdinalIgnoreCase)
        saut = False : fini = False
        rep_script = Path.GetDirectoryName(Path.GetFullPath(f))
        Charger(f) : p = 0 : Executer()
        Dim c As Clip = TryCast(If(fini, retour, Var("last")), Clip)
        If c Is Nothing Then Throw New Exception(f & " : le script ne rend pas de clip")
        d = If(c.Fps > 0, c.Frames / c.Fps, 0)
        ' Un -ss au-delà de la fin du script (position dans la source, script coupé) : la recherche
        ' échoue et la lecture part du début, comme l'entrée AviSynth de ffmpeg/ffplay (« could not seek »).
        If ss IsNot Nothing AndAlso d > 0 AndAlso ss.Split(":"c).Aggregate(0.0, Function(a, x) a * 60 + Val(x)) >= d Then ss = Nothing
        Dim vo As String = Nothing, ao As String = Nothing
        For passe = 1 To 2
            graphe.Clear() : memo.Clear() : pris.Clear() : nf = 0
            vo = Emit(c, 0) : ao = If(y4m, Nothing, Emit(c, 1))
            ' The picture always leaves as yuv420p, even after ConvertToRGB32 or ConvertToYUY2 in
            ' the script. AviSynth hands frames over in the clip's own color format.
            If vo IsNot Nothing Then vo = Filtre(U(vo), "format=yuv420p", False)
            If ao IsNot Nothing Then ao = Filtre(U(ao), "anull", True)
        Next
        Dim r As New List(Of String) From {"ffmpeg", "-nostdin", "-hide_banner", "-v", "error", "-y"}
        r.AddRange(entrees) : r.AddRange({"-filter_complex", String.Join(";", graphe)})
        If ss IsNot Nothing Then r.AddRange({"-ss", ss})
        If vo IsNot Nothing Then r.AddRange({"-map", "[" & vo & "]"})
        If ao IsNot Nothing Then r.AddRange({"-map", "[" & ao & "]", "-c:a", "pcm_s16le"})
        r.AddRange(If(y4m, {"-f", "yuv4mpegpipe", sortie}, {"-c:v", "rawvideo", "-f", "nut", sortie}))
        Return r
    End Function

    Function Filtre(ByVal e As String, ByVal f As String, ByVal audio As Boolean) As String
        nf += 1
        graphe.Add(e & f & "[" & If(audio, "a", "v") & nf & "]")
        Return If(audio, "a", "v") & nf
    End Function

    ' Usage d'une étiquette ; utilisée plusieurs fois, elle passe par split/asplit.
    Function U(ByVal l As String) As String
        If passe = 1 Then
            cnt(l) = If(cnt.ContainsKey(l), cnt(l), 0) + 1
            Return "[" & l & "]"
        End If
        If cnt(l) < 2 Then Return "[" & l & "]"
        Dim audio As Boolean = l.StartsWith("a") OrElse l.Contains(":a")
        Dim b As String = If(audio, "a", "v") & l.Replace(":", "_") & "_"
        If Not pris.ContainsKey(l) Then
            pris(l) = 0
            graphe.Add("[" & l & "]" & If(audio, "asplit=", "split=") & cnt(l) & String.Concat(Enumerable.Range(0, cnt(l)).Select(Function(i) "[" & b & i & "]")))
        End If
        pris(l) += 1
        Return "[" & b & (pris(l) - 1) & "]"
    End Function

    ' Étiquette du flux image (s = 0) ou son (s = 1) du clip, Nothing s'il n'en a pas ; seul ce qui sert est écrit.
    Function Emit(ByVal c As Clip, ByVal s As Integer) As String
        Dim cle As Tuple(Of Clip, Integer) = Tuple.Create(c, s)
        If memo.ContainsKey(cle) Then Return memo(cle)
        Dim r As String = Nothing, audio As Boolean = s = 1
        If If(audio, c.HasA, c.HasV) Then
            Select Case c.Kind
                Case "src" : r = If(audio, c.SA, c.SV)
                Case "gen" : r = Filtre("", If(audio, c.AF, c.VF), audio)
                Case "dub" : r = Emit(c.Ins(s), s)
                Case "mix" : r = If(audio, Filtre(String.Concat(c.Ins.Select(Function(x) U(Emit(x, 1)))), c.AF, True), Emit(c.Ins(0), 0))
                Case "cat"
                    Dim e As String = ""
                    For Each x As Clip In c.Ins
                        ' Son de chaque morceau à la durée de son image (raccord aligné), silence s'il n'en a pas.
                        Dim d As String = ",atrim=end=" & Nb(x.Frames / x.Fps), xs As String = Emit(x, s)
                        If Not audio OrElse Not c.HasV Then
                            e &= U(xs)
                        Else
                            e &= "[" & If(xs Is Nothing, Filtre("", "anullsrc=r=" & c.Rate & ":cl=" & Canaux(c.Ch) & d, True), Filtre(U(xs), "apad" & d, True)) & "]"
                        End If
                    Next
                    r = Filtre(e, "concat=n=" & c.Ins.Count & ":v=" & (1 - s) & ":a=" & s, audio)
                Case Else
                    Dim e As String = Emit(c.Ins(0), s), f As String = If(audio, c.AF, c.VF)
                    r = If(e Is Nothing OrElse f Is Nothing, e, Filtre(U(e), f, audio))
            End Select
        End If
        memo(cle) = r
        Return r
    End Function

    Function Canaux(ByVal n As Integer) As String
        Return If(n = 1, "mono", If(n = 6, "5.1", "stereo"))
    End Function

    ' --- Lecture du script ---
    Sub Charger(ByVal f As String)
        T = New List(Of String)
        Dim s As String = LireTexte(f)
        Dim i As Integer = 0, prof As Integer = 0
        While i < s.Length
            Dim ch As Char = s(i), j As Integer = i + 1
            If ch = "#"c Then
                While i < s.Length AndAlso s(i) <> vbLf : i += 1 : End While
                Continue While
            ElseIf ch = vbLf Then
                If prof = 0 Then T.Add(vbLf)
            ElseIf ch = """"c Then
                If String.CompareOrdinal(s, i, """""""", 0, 3) = 0 Then j = s.IndexOf("""""""", i + 3) + 3 Else j = s.IndexOf(""""c, i + 1) + 1
                If j <= i Then Throw New Exception(f & " : chaîne non fermée")
                Dim n As Integer = If(s(i + 1) = """"c AndAlso j - i >= 6, 3, 1)
                T.Add("""" & s.Substring(i + n, j - i - 2 * n))
            ElseIf Char.IsDigit(ch) OrElse (ch = "."c AndAlso i + 1 < s.Length AndAlso Char.IsDigit(s(i + 1))) Then
                While j < s.Length AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c) : j += 1 : End While
                T.Add(s.Substring(i, j - i))
            ElseIf Char.IsLetter(ch) OrElse ch = "_"c OrElse ch = "$"c Then
                While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c) : j += 1 : End While
                T.Add(s.Substring(i, j - i))
            ElseIf Not Char.IsWhiteSpace(ch) AndAlso ch <> "\"c Then
                If i + 1 < s.Length AndAlso {"++", "==", "!=", "<=", ">=", "&&", "||"}.Contains(s.Substring(i, 2)) Then j = i + 2
                If ch = "("c Then prof += 1
                If ch = ")"c Then prof -= 1
                T.Add(s.Substring(i, j - i))
            End If
            i = j
        End While
        T.Add(vbLf)
        For k As Integer = 0 To T.Count - 2
            If T(k).ToLower() = "function" AndAlso (k = 0 OrElse T(k - 1) = vbLf) Then fonctions(T(k + 1)) = New KeyValuePair(Of List(Of String), Integer)(T, k)
        Next
    End Sub

    ' Index du "}" qui ferme le premier "{" trouvé à partir de i.
    Function Fin(ByVal i As Integer) As Integer
        Dim n As Integer = 0
        i = T.IndexOf("{", i)
        Do
            If T(i) = "{" Then n += 1
            If T(i) = "}" Then n -= 1
            If n = 0 Then Return i
            i += 1
        Loop
    End Function

    Function Var(ByVal n As String) As Object
        If loc.ContainsKey(n) Then Return loc(n)
        If glob.ContainsKey(n) Then Return glob(n)
        Return Nothing
    End Function

    Sub Executer()
        While p < T.Count AndAlso Not fini
            Dim t0 As String = T(p).ToLower()
            If t0 = vbLf Then p += 1 : Continue While
            If t0 = "}" Then Exit Sub
            Select Case t0
                Case "function" : p = Fin(p) + 1
                Case "try"
                    Dim f As Integer = Fin(p), l = loc, s = saut, tt = T
                    Try
                        p = T.IndexOf("{", p) + 1 : Executer()
                        p = Fin(f + 1) + 1
                    Catch ex As Exception
                        Console.Error.WriteLine("avs : " & ex.Message)
                        loc = l : saut = s : T = tt
                        p = T.IndexOf("{", f + 1) + 1 : Executer() : p += 1
                    End Try
                Case "global" : p += 3 : glob(T(p - 2)) = Expr()
                Case "return" : p += 1 : retour = Expr() : fini = True
                Case Else
                    If T(p + 1) = "=" Then
                        p += 2 : loc(T(p - 2)) = Expr()
                    Else
                        Dim v As Object = Expr()
                        If TypeOf v Is Clip Then loc("last") = v
                    End If
            End Select
        End While
    End Sub

    Sub Attendre(ByVal s As String)
        If T(p) <> s Then Throw New Exception("""" & s & """ attendu avant """ & T(p) & """")
        p += 1
    End Sub

    Function Expr() As Object
        Dim c As Object = Bin(0)
        If T(p) <> "?" Then Return c
        p += 1
        Dim s As Boolean = saut, v As Boolean = Not saut AndAlso CBool(c)
        saut = s OrElse Not v : Dim a As Object = Expr()
        Attendre(":")
        saut = s OrElse v : Dim b As Object = Expr()
        saut = s
        Return If(v, a, b)
    End Function

    ' Opérateurs binaires par niveau de priorité.
    ReadOnly niveaux As String()() = {New String() {"||"}, New String() {"&&"}, New String() {"==", "!=", "<", ">", "<=", ">="}, New String() {"+", "-", "++"}, New String() {"*", "/", "%"}}

    Function Bin(ByVal n As Integer) As Object
        If n = niveaux.Length Then Return Unaire()
        Dim a As Object = Bin(n + 1)
        While niveaux(n).Contains(T(p))
            Dim o As String = T(p)
            p += 1
            Dim b As Object = Bin(n + 1)
            If saut Then Continue While
            Select Case o
                Case "||" : a = CBool(a) OrElse CBool(b)
                Case "&&" : a = CBool(a) AndAlso CBool(b)
                Case "==", "!="
                    Dim eg As Boolean = If(TypeOf a Is String AndAlso TypeOf b Is String, String.Equals(a, b, StringComparison.OrdinalIgnoreCase), Object.Equals(a, b))
                    a = (eg = (o = "=="))
                Case "<" : a = CDbl(a) < CDbl(b)
                Case ">" : a = CDbl(a) > CDbl(b)
                Case "<=" : a = CDbl(a) <= CDbl(b)
                Case ">=" : a = CDbl(a) >= CDbl(b)
                ' For clips, + and ++ both build the same aligned splice through Raccord. In
                ' AviSynth, + is UnalignedSplice and only ++ is AlignedSplice.
                Case "+", "++"
                    If TypeOf a Is Clip Then
                        a = Raccord(a, b)
                    ElseIf TypeOf a Is String Then
                        a = CStr(a) & CStr(b)
                    Else
                        a = CDbl(a) + CDbl(b)
                    End If
                Case "-" : a = CDbl(a) - CDbl(b)
                Case "*" : a = CDbl(a) * CDbl(b)
                ' Every number is a Double here, so / and % never truncate. For example 7/2 gives
                ' 3.5, where AviSynth divides two integers to 3 and takes % on integers.
                Case "/" : a = CDbl(a) / CDbl(b)
                Case "%" : a = CDbl(a) Mod CDbl(b)
            End Select
        End While
        Return a
    End Function

    Function Unaire() As Object
        If T(p) = "-" OrElse T(p) = "!" Then
            Dim o As String = T(p)
            p += 1
            Dim v As Object = Unaire()
            If saut Then Return Nothing
            Return If(o = "-", CObj(-CDbl(v)), CObj(Not CBool(v)))
        End If
        Dim r As Object = Primaire()
        While T(p) = "."
            Dim n As String = T(p + 1)
            p += 2
            Dim args As New List(Of Object) From {r}, nm As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            If T(p) = "(" Then Arguments(args, nm)
            r = Appel(n, args, nm)
        End While
        Return r
    End Function

    Function Primaire() As Object
        Dim t0 As String = T(p)
        p += 1
        If t0 = "(" Then
            Dim v As Object = Expr()
            Attendre(")")
            Return v
        End If
        If t0.StartsWith("""") Then Return t0.Substring(1)
        If t0.StartsWith("$") Then Return CDbl(Convert.ToInt64(t0.Substring(1), 16))
        If Char.IsDigit(t0(0)) OrElse t0(0) = "."c Then Return Double.Parse(t0, CI)
        Select Case t0.ToLower()
            Case "true", "yes" : Return True
            Case "false", "no" : Return False
        End Select
        If Not (Char.IsLetter(t0(0)) OrElse t0(0) = "_"c) Then Throw New Exception("jeton inattendu """ & t0 & """")
        Dim args As New List(Of Object), nm As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        If T(p) = "(" Then
            Arguments(args, nm)
        ElseIf loc.ContainsKey(t0) OrElse glob.ContainsKey(t0) Then
            Return Var(t0)
        End If
        Return Appel(t0, args, nm)
    End Function

    Sub Arguments(ByVal args As List(Of Object), ByVal nm As Dictionary(Of String, Object))
        Attendre("(")
        While T(p) <> ")"
            If T(p + 1) = "=" Then
                p += 2 : nm(T(p - 2)) = Expr()
            Else
                args.Add(Expr())
            End If
            If T(p) = "," Then p += 1
        End While
        p += 1
    End Sub

    Function Arg(ByVal i As Integer, ByVal n As String, Optional ByVal def As Object = Nothing) As Object
        If aN.ContainsKey(n) Then Return aN(n)
        If i >= 0 AndAlso i < aA.Count Then Return aA(i)
        Return def
    End Function

    Function Raccord(ByVal a As Clip, ByVal b As Clip) As Clip
        Dim n As Clip = a.Suite(Nothing, Nothing)
        n.Kind = "cat" : n.Ins = If(a.Kind = "cat", a.Ins.ToList(), New List(Of Clip) From {a}) : n.Ins.Add(b)
        n.Frames = a.Frames + b.Frames : n.HasA = a.HasA OrElse b.HasA
        If n.Rate = 0 Then n.Rate = b.Rate : n.Ch = b.Ch
        Return n
    End Function

    ' Un chemin relatif du script part du dossier du script.
    Function CheminAvs(ByVal f As String) As String
        Return Chemin(If(Path.IsPathRooted(f), f, Path.Combine(rep_script, f)))
    End Function

    ' Ouvre un fichier source comme entrée ffmpeg ; piste = rang absolu du flux son (FFAudioSource).
    Function Source(ByVal f As String, ByVal video As Boolean, ByVal audio As Boolean, Optional ByVal fps As Object = Nothing, Optional ByVal piste As Object = Nothing, Optional ByVal io As String() = Nothing, Optional ByVal etiq As Boolean = False) As Clip
        f = CheminAvs(f)
        Dim k As Integer = entrees.LongCount(Function(x) x = "-i")
        entrees.AddRange(If(io, {})) : entrees.AddRange({"-i", f})
        Dim c As New Clip With {.Kind = "src", .Fps = 25}
        Dim na As Integer = 0, du As Double = 0
        Dim l = Sonde(f)
        For n As Integer = 0 To l.Count - 1
            Dim d = l(n)
            If d.ContainsKey("duration") AndAlso Not d.ContainsKey("codec_type") Then du = Val(d("duration"))
            If Not d.ContainsKey("codec_type") Then Continue For
            If video AndAlso d("codec_type") = "video" AndAlso c.SV Is Nothing Then
                c.SV = k & ":v:0" : c.W = CInt(Val(d("width"))) : c.H = CInt(Val(d("height"))) : c.Fps = Ratio(d("r_frame_rate"))
            End If
            If audio AndAlso d("codec_type") = "audio" Then
                If c.SA Is Nothing AndAlso (piste Is Nothing OrElse CInt(piste) = n) Then c.SA = k & ":a:" & na : c.Rate = CInt(Val(d("sample_rate"))) : c.Ch = CInt(Val(d("channels")))
                na += 1
            End If
        Next
        If c.SV Is Nothing AndAlso c.SA Is Nothing Then Throw New Exception(f & " : aucun flux lisible")
        c.HasV = c.SV IsNot Nothing : c.HasA = c.SA IsNot Nothing
        ' etiq (DirectShowSource sans convertfps=true) : fps= ne fait que renommer la cadence, mêmes images, même son.
        c.Frames = du * c.Fps
        If fps IsNot Nothing Then c.Fps = CDbl(fps) : If Not etiq Then c.Frames = du * c.Fps
        Return c.Suite("setsar=1" & If(fps IsNot Nothing, If(etiq, ",setpts=N/(" & Nb(CDbl(fps)) & "*TB)", "") & ",fps=" & Nb(CDbl(fps)), ""), Nothing)
    End Function

    ' Fonction du script (function Nom(clip c, ...) { ... }).
    Function Utilisateur(ByVal n As String, ByVal args As List(Of Object), ByVal nm As Dictionary(Of String, Object)) As Object
        Dim def = fonctions(n)
        Dim sT = T, sp = p, sl = loc, sr = retour
        T = def.Key : p = def.Value + 3
        loc = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim k As Integer = 0
        While T(p) <> ")"
            If T(p) <> "," Then
                Dim nom As String = If(T(p + 1) = "," OrElse T(p + 1) = ")", T(p), T(p + 1)).Trim(""""c)
                If T(p + 1) <> "," AndAlso T(p + 1) <> ")" Then p += 1
                loc(nom) = If(nm.ContainsKey(nom), nm(nom), If(k < args.Count, args(k), Nothing))
                k += 1
            End If
            p += 1
        End While
        p = T.IndexOf("{", p) + 1 : fini = False : retour = Nothing
        Executer()
        Dim r As Object = If(fini, retour, Var("last"))
        T = sT : p = sp : loc = sl : retour = sr : fini = False
        Return r
    End Function

    ' Les fonctions internes que les scripts des programmes emploient ; un clip en tête (ou last) est le
    ' clip traité.
    Function Appel(ByVal n As String, ByVal args As List(Of Object), ByVal nm As Dictionary(Of String, Object)) As Object
        If saut Then Return Nothing
        If fonctions.ContainsKey(n) Then Return Utilisateur(n, args, nm)
        Dim c As Clip = TryCast(If(args.Count > 0, args(0), Nothing), Clip), donne As Boolean = c IsNot Nothing
        If donne Then args.RemoveAt(0) Else c = TryCast(Var("last"), Clip)
        aA = args : aN = nm
        n = n.ToLower()
        Select Case n
            ' These calls do nothing and return Nothing. A plugin named in LoadPlugin is never
            ' loaded, so only the functions handled in Appel exist.
            Case "loadplugin", "loadcplugin", "load_stdcall_plugin", "ffindex", "setmemorymax" : Return Nothing
            Case "import"
                Dim sT = T, sp = p
                Charger(CheminAvs(CStr(Arg(0, "path")))) : p = 0 : Executer()
                T = sT : p = sp
                Return Var("last")
            Case "directshowsource", "avisource", "avifilesource", "opendmlsource", "ffmpegsource2"
                Return Source(CStr(Arg(0, "file")), CBool(Arg(-1, "video", True)), CBool(Arg(-1, "audio", True)), Arg(-1, "fps"), , , Not CBool(Arg(-1, "convertfps", False)))
            Case "ffvideosource", "mpeg2source", "avcsource", "dgsource"
                Dim f As String = CheminAvs(CStr(Arg(0, "source")))
                If f.ToLower().EndsWith(".d2v") OrElse f.ToLower().EndsWith(".dga") Then
                    ' Projet DGIndex : 1re ligne l'en-tête, 2e le nombre de fichiers, puis les fichiers.
                    Dim l As String() = LireTexte(f).Split(ChrW(10))
                    ' Only the first file listed in the DGIndex project is opened. A project
                    ' indexing several files plays all of them in sequence with the real source
                    ' filters.
                    f = Path.Combine(Path.GetDirectoryName(f), Chemin(l(2).Trim()))
                End If
                ' Only fpsnum is read, and it is taken as the rate itself. With fpsnum=30000,
                ' fpsden=1001 the clip gets 30000 fps, whereas FFVideoSource divides fpsnum by
                ' fpsden.
                Return Source(f, True, False, Arg(-1, "fpsnum"))
            Case "ffaudiosource", "unicaudiosource", "nicac3source", "nicmpasource", "nicmpg123source", "nicdtssource", "niclpcmsource", "wavsource"
                Return Source(CStr(Arg(0, "source")), False, True, Nothing, Arg(1, "track"))
            Case "imagesource", "imagereader"
                Dim f As String = CStr(Arg(0, "file")), d As Integer = CInt(Arg(1, "start", 0.0)), e As Integer = CInt(Arg(2, "end", 1000.0)), r As Double = CDbl(Arg(3, "fps", 24.0))
                Dim s As Clip = Source(f, True, False, Nothing, Nothing, If(f.Contains("%"), {"-framerate", Nb(r), "-start_number", d.ToString()}, {"-loop", "1", "-framerate", Nb(r)}))
                s = s.Suite("trim=end_frame=" & (e - d + 1), Nothing) : s.Fps = r : s.Frames = e - d + 1
                Return s
            Case "blankclip"
                Dim b As Clip = If(donne, c, New Clip)
                ' The length defaults to 240 frames even when a template clip is given. AviSynth's
                ' BlankClip takes the length from the template as well as its size, rate and audio
                ' format.
                b = New Clip With {.Kind = "gen", .HasV = True, .HasA = True, .Frames = CDbl(Arg(0, "length", 240.0)), .W = CInt(Arg(1, "width", If(b.W > 0, b.W, 640))),
                    .H = CInt(Arg(2, "height", If(b.H > 0, b.H, 480))), .Fps = CDbl(Arg(4, "fps", If(b.Fps > 0, b.Fps, 24.0))), .Rate = CInt(Arg(-1, "audio_rate", If(b.Rate > 0, b.Rate, 44100))),
                    .Ch = CInt(Arg(-1, "channels", If(b.Ch > 0, b.Ch, 1)))}
                Dim d As String = Nb(b.Frames / b.Fps)
                b.VF = "color=c=0x" & (CLng(Arg(-1, "color", 0.0)) And &HFFFFFF).ToString("X6") & ":s=" & b.W & "x" & b.H & ":r=" & Nb(b.Fps) & ":d=" & d & ",setsar=1"
                b.AF = "anullsrc=r=" & b.Rate & ":cl=" & Canaux(b.Ch) & ",atrim=end=" & d
                Return b
            Case "audiodub"
                Dim a As Clip = DirectCast(args(0), Clip), r As Clip = c.Suite(Nothing, Nothing)
                r.Kind = "dub" : r.Ins.Add(a) : r.HasA = a.HasA : r.Rate = a.Rate : r.Ch = a.Ch
                Return r
            ' UnalignedSplice is handled exactly like AlignedSplice: in Emit, each piece's audio
            ' is padded or cut to its video length. AviSynth joins the audio of UnalignedSplice
            ' without that alignment.
            Case "alignedsplice", "unalignedsplice"
                For Each x As Clip In args : c = Raccord(c, x) : Next
                Return c
            Case "trim"
                Dim a As Integer = CInt(Arg(0, "first_frame")), b As Integer = CInt(Arg(1, "last_frame", 0.0))
                If b < 0 Then b = a - b - 1
                Dim r As Clip = c.Suite("trim=start_frame=" & a & If(b > 0, ":end_frame=" & (b + 1), "") & ",setpts=PTS-STARTPTS",
                    If(b > 0, "apad,", "") & "atrim=start=" & Nb(a / c.Fps) & If(b > 0, ":end=" & Nb((b + 1) / c.Fps), "") & ",asetpts=PTS-STARTPTS")
                r.Frames = If(b > 0, b - a + 1, c.Frames - a)
                Return r
            Case "crop"
                Dim l As Integer = CInt(Arg(0, "left")), t As Integer = CInt(Arg(1, "top")), w As Integer = CInt(Arg(2, "width")), h As Integer = CInt(Arg(3, "height"))
                If w <= 0 Then w += c.W - l
                If h <= 0 Then h += c.H - t
                Dim r As Clip = c.Suite(String.Format("crop={0}:{1}:{2}:{3}", w, h, l, t), Nothing)
                r.W = w : r.H = h
                Return r
            Case "addborders"
                Dim l As Integer = CInt(Arg(0, "left")), t As Integer = CInt(Arg(1, "top")), d As Integer = CInt(Arg(2, "right")), b As Integer = CInt(Arg(3, "bottom"))
                Dim r As Clip = c.Suite(String.Format("pad={0}:{1}:{2}:{3}:color=0x{4}", c.W + l + d, c.H + t + b, l, t, (CLng(Arg(4, "color", 0.0)) And &HFFFFFF).ToString("X6")), Nothing)
                r.W = c.W + l + d : r.H = c.H + t + b
                Return r
            Case "bilinearresize", "bicubicresize", "lanczosresize", "lanczos4resize", "spline16resize", "spline36resize", "spline64resize", "pointresize", "gaussresize", "blackmanresize"
                Dim algo As String = If(n.StartsWith("lanczos"), "lanczos", If(n.StartsWith("spline"), "spline", If(n.StartsWith("point"), "neighbor", n.Replace("resize", ""))))
                ' The optional source-window arguments of the AviSynth resizers (src_left,
                ' src_top, src_width, src_height) are not read, and BlackmanResize uses ffmpeg's
                ' lanczos scaler instead of a Blackman kernel.
                Dim r As Clip = c.Suite("scale=" & CInt(Arg(0, "target_width")) & ":" & CInt(Arg(1, "target_height")) & ":flags=" & If(algo = "blackman", "lanczos", algo) & ",setsar=1", Nothing)
                r.W = CInt(Arg(0, "target_width")) : r.H = CInt(Arg(1, "target_height"))
                Return r
            ' ConvertFPS and ChangeFPS both become ffmpeg's fps filter, which drops or repeats
            ' whole frames. AviSynth's ConvertFPS blends neighbouring frames instead. AssumeFPS
            ' only restamps the frames, so its frame count stays unchanged.
            Case "convertfps", "changefps", "assumefps"
                Dim fps As Double = CDbl(Arg(0, "numerator")) / CDbl(Arg(1, "denominator", 1.0))
                Dim r As Clip = c.Suite(If(n = "assumefps", "setpts=N/(" & Nb(fps) & "*TB),", "") & "fps=" & Nb(fps), Nothing)
                r.Fps = fps : If n <> "assumefps" Then r.Frames = c.Frames * fps / c.Fps
                Return r
            Case "resampleaudio", "ssrc"
                Dim r As Clip = c.Suite(Nothing, "aresample=" & CInt(Arg(0, "new_rate")))
                r.Rate = CInt(Arg(0, "new_rate"))
                Return r
            ' Each of these AviSynth deinterlacers, which are distinct filters with their own
            ' parameters, becomes ffmpeg's yadif with default settings. All their arguments are
            ' ignored.
            Case "fielddeinterlace", "yadif", "tdeint", "leakkerneldeint", "kerneldeint" : Return c.Suite("yadif", Nothing)
            ' The FluxSmooth filters are replaced by ffmpeg's hqdn3d at its defaults, a different
            ' denoiser, and their threshold arguments are not read.
            Case "fluxsmootht", "fluxsmoothst", "fluxsmooth" : Return c.Suite("hqdn3d", Nothing)
            Case "delayaudio"
                Dim s As Double = CDbl(Arg(0, "seconds"))
                Return c.Suite(Nothing, If(s >= 0, "adelay=delays=" & Math.Round(s * 1000) & ":all=1", "atrim=start=" & Nb(-s) & ",asetpts=PTS-STARTPTS"))
            Case "subtitle", "showframenumber"
                ' Texte incrusté (drawtext) ; align comme le pavé numérique : 7 8 9 en haut, 1 2 3 en bas.
                Dim sub_ As Boolean = n = "subtitle"
                ' The first_frame and last_frame arguments of Subtitle (positions 3 and 4) and
                ' halo_color are not read. The text stays on every frame with a fixed black
                ' 2-pixel border, whereas AviSynth limits it to that frame range.
                Dim al As Integer = CInt(Arg(If(sub_, 9, -1), "align", 7.0)), sz As Double = CDbl(Arg(If(sub_, 6, 5), "size", If(sub_, 18.0, 24.0)))
                Dim x As Object = Arg(If(sub_, 1, 2), "x"), y As Object = Arg(If(sub_, 2, 3), "y")
                Dim px As String = If(x IsNot Nothing, Nb(CDbl(x)), If(al Mod 3 = 1, "8", If(al Mod 3 = 2, "(w-text_w)/2", "w-text_w-8")))
                Dim py As String = If(y IsNot Nothing, Nb(CDbl(y)), If(al >= 7, "4", If(al >= 4, "(h-text_h)/2", "h-text_h-4")))
                ntexte += 1
                Dim tf As String = Dossier() & "/texte" & ntexte & ".txt"
                File.WriteAllText(tf, If(sub_, CStr(Arg(0, "text")), "%{frame_num}"))
                Return c.Suite(String.Format("drawtext=font={0}:textfile={1}:expansion={2}:fontsize={3}:fontcolor=0x{4}:borderw=2:bordercolor=black:x={5}:y={6}",
                    Path.GetFileName(CStr(Arg(If(sub_, 5, 4), "font", "Arial")).Replace("\", "/")).Replace(":", ""), tf, If(sub_, "none", "normal"), Nb(sz), (CLng(Arg(If(sub_, 7, 6), "text_color", CDbl(&HFFFF00))) And &HFFFFFF).ToString("X6"), px, py), Nothing)
            Case "showsmpte"
                ' Only size is read. The timecode always starts at 00:00:00:00 in yellow at the
                ' bottom centre, whatever offset, position, font or color arguments the script
                ' gives ShowSMPTE.
                Return c.Suite("drawtext=font=Arial:timecode='00\:00\:00\:00':rate=" & Nb(c.Fps) & ":fontsize=" & Nb(CDbl(Arg(-1, "size", 24.0))) & ":fontcolor=0xFFFF00:borderw=2:bordercolor=black:x=(w-text_w)/2:y=h-text_h-8", Nothing)
            Case "killaudio"
                Dim r As Clip = c.Suite(Nothing, Nothing)
                r.HasA = False
                Return r
            Case "getchannel", "getleftchannel", "getrightchannel"
                ' Only the first channel number given to GetChannel is used and the result is
                ' always mono. AviSynth's GetChannel accepts several channel numbers and keeps
                ' them all.
                Dim r As Clip = c.Suite(Nothing, "pan=mono|c0=c" & If(n = "getchannel", CInt(Arg(0, "ch")) - 1, If(n = "getleftchannel", 0, 1)))
                r.Ch = 1
                Return r
            Case "mixaudio", "mergechannels"
                Dim r As Clip = c.Suite(Nothing, Nothing)
                r.Kind = "mix" : r.Ins.Add(DirectCast(args(0), Clip))
                If n = "mergechannels" Then
                    For Each x In args.Skip(1).OfType(Of Clip)() : r.Ins.Add(x) : Next
                    r.Ch = r.Ins.Sum(Function(x) x.Ch)
                    r.AF = "amerge=inputs=" & r.Ins.Count
                Else
                    Dim w1 As String = Nb(CDbl(Arg(1, "clip1_factor", 0.5))), w2 As String = Nb(CDbl(Arg(2, "clip2_factor", 1 - CDbl(Arg(1, "clip1_factor", 0.5)))))
                    r.AF = "amerge=inputs=2,pan=" & Canaux(c.Ch) & String.Concat(Enumerable.Range(0, c.Ch).Select(Function(i) "|c" & i & "=" & w1 & "*c" & i & "+" & w2 & "*c" & (i + c.Ch)))
                End If
                Return r
            Case "width" : Return CDbl(c.W)
            Case "height" : Return CDbl(c.H)
            Case "framerate" : Return c.Fps
            Case "framecount" : Return Math.Round(c.Frames)
            Case "audiorate" : Return CDbl(c.Rate)
            Case "audiochannels" : Return CDbl(If(c.HasA, c.Ch, 0))
            Case "hasaudio" : Return c.HasA
            Case "hasvideo" : Return c.HasV
            ' Sources never set Fmt, so every clip answers as YV12 until a ConvertTo call relabels
            ' it. AviSynth reports the format the source actually delivers.
            Case "isrgb", "isrgb24", "isrgb32", "isyuy2", "isyv12", "isyv16", "isyv24", "isy8"
                Return If(n = "isrgb", c.Fmt.StartsWith("RGB"), c.Fmt = n.Substring(2).ToUpper())
        End Select
        If n.StartsWith("convertto") OrElse n.StartsWith("convertaudio") Then
            ' Espace de couleur / format du son : ffmpeg convertit de lui-même.
            Dim r As Clip = c.Suite(Nothing, Nothing)
            If n.StartsWith("convertto") Then r.Fmt = n.Substring(9).ToUpper()
            Return r
        End If
        ' An unknown function is reported on stderr and the input clip (or last) comes back
        ' unchanged. AviSynth stops the script with an error for a function it does not know.
        Console.Error.WriteLine("avs : " & n & " ignoré")
        Return c
    End Function
#End Region
End Module

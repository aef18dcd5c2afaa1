Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports DirectShowLib

''' <summary>
''' Routines communes de Renvanor.net : fiche des clips, infos média, noms de sortie, outils du
''' dossier Plugin, profils, lancement des outils et commandes des encodeurs et multiplexeurs.
''' Ce que le module routine de Renvanor MKV fait déjà (find_recursive_file, get_plugin_dir,
''' get_ffmpeg, get_mp4box, sans_extension, getextension, GetAvisynth, Make_password…) y est appelé.
''' </summary>
Public Module Module1

    ''' <summary>
    ''' Fiche d'un clip importé, gardée dans le Tag de sa ligne : durée et bornes en images, débit
    ''' d'images, taille, rapports d'affichage (dar) et de pixel (par), rognage pour remplir le cadre.
    ''' </summary>
    Public Class fichier
        Public source As String = ""
        Public duree As Long
        Public fps As Double
        Public duree_en_ms As Double
        Public debut As Long
        Public fin As Long
        Public rognage As Boolean
        Public width As Integer
        Public height As Integer
        Public dar As Double
        Public par As Double
    End Class

    ''' <summary>Fiche que Form4 modifie ; Form1 la remet ensuite dans le Tag de la ligne.</summary>
    Public fichier_temp As fichier

    ''' <summary>Paire nom/valeur des réglages XviD (classe XVID).</summary>
    Public Structure t_pass
        Public libelle As String
        Public value As Object
    End Structure

    ''' <summary>Entrée de la liste Résolution : nom, taille (0 = celle de la source) et index du format d'image.</summary>
    Public Class t_format
        Public nom As String
        Public width, height, par_index As Integer
    End Class

    ''' <summary>Remplie par init_var, dans l'ordre des lignes de la liste Résolution.</summary>
    Public video_format As New List(Of t_format)

    ''' <summary>Profil d'un modèle : catégorie, nom, extension (majuscules) et arguments ffmpeg.</summary>
    Public Class profil
        Public categorie, nom, extension, parametres As String
    End Class

    ' catégorie|modèle|extension|arguments ffmpeg
    Private ReadOnly profils As String() = { _
        "video|AVI XviD|AVI|-c:v mpeg4 -vtag xvid -b:v 1200k -c:a libmp3lame -b:a 128k", _
        "video|MP4 H.264|MP4|-c:v libx264 -crf 22 -c:a aac -b:a 128k", _
        "video|MKV H.264|MKV|-c:v libx264 -crf 20 -c:a aac -b:a 160k", _
        "video|Flash|FLV|-c:v flv -b:v 800k -c:a libmp3lame -ar 44100 -b:a 96k", _
        "video|Windows Media|WMV|-c:v wmv2 -b:v 1500k -c:a wmav2 -b:a 128k", _
        "pal|DVD PAL 4/3|MPG|-target pal-dvd -aspect 4:3", _
        "pal|DVD PAL 16/9|MPG|-target pal-dvd -aspect 16:9", _
        "pal|SVCD PAL|MPG|-target pal-svcd", _
        "pal|VCD PAL|MPG|-target pal-vcd", _
        "pal|DV PAL|AVI|-target pal-dv", _
        "ntsc|DVD NTSC 4/3|MPG|-target ntsc-dvd -aspect 4:3", _
        "ntsc|DVD NTSC 16/9|MPG|-target ntsc-dvd -aspect 16:9", _
        "ntsc|SVCD NTSC|MPG|-target ntsc-svcd", _
        "ntsc|VCD NTSC|MPG|-target ntsc-vcd", _
        "ntsc|DV NTSC|AVI|-target ntsc-dv", _
        "mobile|iPod|MP4|-c:v libx264 -profile:v baseline -s 320x240 -b:v 600k -c:a aac -b:a 128k", _
        "mobile|PSP|MP4|-c:v libx264 -profile:v main -s 480x272 -b:v 768k -c:a aac -b:a 128k", _
        "mobile|Téléphone 3GP|3GP|-c:v h263 -s 176x144 -b:v 200k -c:a aac -ac 1 -ar 22050 -b:a 32k", _
        "audio|MP3|MP3|-vn -c:a libmp3lame -b:a 192k", _
        "audio|WAV|WAV|-vn -c:a pcm_s16le", _
        "audio|AC3|AC3|-vn -c:a ac3 -b:a 192k", _
        "audio|AAC|M4A|-vn -c:a aac -b:a 160k", _
        "audio|OGG Vorbis|OGG|-vn -c:a libvorbis -q:a 5", _
        "quicktime|MOV H.264|MOV|-c:v libx264 -crf 22 -c:a aac -b:a 160k", _
        "quicktime|MOV DNxHD|MOV|-c:v dnxhd -b:v 120M -s 1920x1080 -r 25 -pix_fmt yuv422p -c:a pcm_s16le", _
        "quicktime|MOV MJPEG|MOV|-c:v mjpeg -q:v 3 -c:a pcm_s16le"}

    Private Const codecs_video As String = "flash=flv;x264=libx264;mpeg1=mpeg1video;mpeg2=mpeg2video;dvd=mpeg2video;dv=dvvideo;xvid=mpeg4 -vtag xvid;dvix=mpeg4 -vtag divx;mpeg4=mpeg4;mjpeg=mjpeg;windows media=wmv2;dnxhd=dnxhd"
    Private Const codecs_audio As String = "mp3=libmp3lame;mp2=mp2;ac3=ac3;aac=aac;pcm=pcm_s16le;wav=pcm_s16le;wma=wmav2;vorbis=libvorbis;ogg=libvorbis"

    Private Declare Unicode Function OleCreatePropertyFrame Lib "oleaut32.dll" (ByVal hwndOwner As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal lpszCaption As String, ByVal cObjects As Integer, <MarshalAs(UnmanagedType.IUnknown)> ByRef ppUnk As Object, ByVal cPages As Integer, ByVal pPageClsID As IntPtr, ByVal lcid As Integer, ByVal dwReserved As Integer, ByVal pvReserved As IntPtr) As Integer

#Region "Initialisation, trace, licence"

    ''' <summary>Remplit la liste des formats (Résolution) ; index de format d'image : 0 auto, 1 = 4/3, 2 = 16/9.</summary>
    Public Sub init_var()
        video_format.Clear()
        For Each l As String In New String() {"Automatique|0|0|0", "VGA 640x480|640|480|1", "QVGA 320x240|320|240|1", "SVGA 800x600|800|600|1", "PAL 720x576|720|576|1", "PAL 16/9 720x576|720|576|2", "NTSC 720x480|720|480|1", "NTSC 16/9 720x480|720|480|2", "HD 1280x720|1280|720|2", "Full HD 1920x1080|1920|1080|2"}
            Dim c() As String = l.Split("|"c)
            video_format.Add(New t_format With {.nom = c(0), .width = c(1), .height = c(2), .par_index = c(3)})
        Next
        fichier_temp = New fichier
    End Sub

    ''' <summary>Journal : heure, lieu et message vers les écouteurs Trace.</summary>
    Public Sub traceinfo(ByVal message As String, ByVal lieu As String)
        Trace.WriteLine(Now.ToString("HH:mm:ss") & " [" & lieu & "] " & message)
    End Sub

    ''' <summary>
    ''' Vraie quand le numéro enregistré (Serial) est l'une des deux dérivations du nom (User) ;
    ''' sans nom ou sans numéro, refusée. La source (fichier traité) n'y entre pas.
    ''' </summary>
    Public Function get_licence(ByVal source As String) As Boolean
        If My.Settings.User = "" Or My.Settings.Serial = "" Then Return False
        Return My.Settings.Serial.ToLower = Make_password(My.Settings.User).ToLower Or My.Settings.Serial.ToLower = Make_password_Renvanor(My.Settings.User).ToLower
    End Function

#End Region

#Region "Fichiers et dossiers"

    Private Function avec_sep(ByVal d As String) As String
        If d <> "" AndAlso Not (d.EndsWith("\") Or d.EndsWith("/")) Then d &= "\"
        Return d
    End Function

    ''' <summary>Dossier temporaire, terminé par un séparateur : TempDir des préférences s'il existe, sinon celui du système.</summary>
    Public Function GetTempDir_Windows() As String
        If My.Settings.TempDir <> "" AndAlso Directory.Exists(My.Settings.TempDir) Then Return avec_sep(My.Settings.TempDir)
        Return avec_sep(Path.GetTempPath())
    End Function

    ''' <summary>Dossier Plugin près de l'exécutable, terminé par "\".</summary>
    Public Function GetPlugin() As String
        Return get_plugin_dir(True)
    End Function

    Public Function fileExists(ByVal f As String) As Boolean
        Return File.Exists(f)
    End Function

    ''' <summary>Nom du fichier sans son chemin, avec ou sans son extension.</summary>
    Public Function extraire_filename(ByVal f As String, ByVal avec_extension As Boolean) As String
        Dim n As String = Mid(f, InStrRev(f.Replace("/", "\"), "\") + 1)
        Return IIf(avec_extension, n, sans_extension(n))
    End Function

    ''' <summary>
    ''' Applique un masque : %Y année, %M mois, %J jour, %H heure, %N minute (date de création du
    ''' fichier, ou de modification si Date_Source = 1), %S nom de la source sans extension,
    ''' %E son extension, %D le nom de son dossier.
    ''' </summary>
    Public Function mask_colonne(ByVal masque As String, ByVal f As String) As String
        Dim fi As New FileInfo(f)
        Dim d As Date = IIf(My.Settings.Date_Source = 1, fi.LastWriteTime, fi.CreationTime)
        Return masque.Replace("%Y", d.ToString("yyyy")).Replace("%M", d.ToString("MM")).Replace("%J", d.ToString("dd")).Replace("%H", d.ToString("HH")).Replace("%N", d.ToString("mm")) _
            .Replace("%S", Path.GetFileNameWithoutExtension(f)).Replace("%E", fi.Extension.TrimStart("."c)).Replace("%D", fi.Directory.Name)
    End Function

    ''' <summary>
    ''' Nom de sortie : dossier donné (celui de la source si la case « comme la source » est cochée
    ''' ou s'il est vide), sous-dossier du masque de dossier, nom du masque de fichier (%S par
    ''' défaut) suivi de suffixe, extension ext (celle de la liste Extension si vide).
    ''' </summary>
    Public Function make_filename(ByVal source As String, ByVal suffixe As String, ByVal dossier As String, ByVal masque As String, ByVal ext As String) As String
        If ext = "" Then ext = Form1.Extension.Text
        ext = ext.TrimStart("."c).ToLower
        If Form1.CheckBox1.Checked Or dossier = "" Then dossier = Path.GetDirectoryName(source)
        dossier = avec_sep(dossier) & avec_sep(mask_colonne(Form1.Mask_dir.Text, source))
        Return dossier & mask_colonne(IIf(masque = "", "%S", masque), source) & suffixe & IIf(ext = "", "", "." & ext)
    End Function

#End Region

#Region "Infos média"

    ''' <summary>Un champ du premier flux du type donné, lu par MediaInfo ; "" s'il manque.</summary>
    Public Function getinfofile(ByVal f As String, ByVal param As String, ByVal kind As StreamKind) As String
        Return getmediainfofile(f, param, kind)
    End Function

    ''' <summary>
    ''' Lit les lignes « Stream # » de ffprobe : "aspectratio" rend le DAR (ex. "16:9"), tout autre
    ''' nom la valeur qui le suit ; "" si rien.
    ''' </summary>
    Public Function getinfo_ffmpeg(ByVal f As String, ByVal param As String) As String
        Try
            Dim motif As String = IIf(param.ToLower = "aspectratio", "DAR ", Regex.Escape(param) & "[ :=]+") & "([0-9A-Za-z.:/]+)"
            For Each l As String In get_finfo(f)
                Dim m As Match = Regex.Match(l, motif, RegexOptions.IgnoreCase)
                If m.Success Then Return m.Groups(1).Value
            Next
        Catch ex As Exception
            traceinfo(ex.Message, "getinfo_ffmpeg(" & f & ")")
        End Try
        Return ""
    End Function

    ''' <summary>Nombre d'images que voit AviSynth (DirectShowSource), compté par ffprobe sur un script temporaire ; 0 si inconnu.</summary>
    Public Function get_AVSduration(ByVal f As String) As Long
        Dim avs As String = GetTempDir_Windows() & "duree.avs"
        Try
            File.WriteAllText(avs, "DirectShowSource(""" & f & """)" & vbCrLf)
            Dim p As New Process
            p.StartInfo = New ProcessStartInfo(get_ffprobe(), "-v error -count_frames -select_streams v:0 -show_entries stream=nb_read_frames -of csv=p=0 """ & avs & """") With {.UseShellExecute = False, .CreateNoWindow = True, .RedirectStandardOutput = True}
            p.Start()
            Dim s As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Val(s)
        Catch ex As Exception
            traceinfo(ex.Message, "get_AVSduration(" & f & ")")
        End Try
        Return 0
    End Function

    ''' <summary>Calcule une expression saisie (+ - * / : et parenthèses, ex. "720*576/2", "16:9") ; rend le texte inchangé s'il n'est pas valide.</summary>
    Public Function Evaluate(ByVal expression As String) As String
        Dim s As String = expression.Replace(" ", "").Replace(",", ".").Replace(":", "/"), p As Integer
        Try
            Dim r As Double = eval_somme(s, p)
            If p = s.Length Then Return CStr(r)
        Catch ex As Exception
        End Try
        Return expression
    End Function

    Private Function eval_somme(ByVal s As String, ByRef p As Integer) As Double
        Dim r As Double = eval_produit(s, p)
        While p < s.Length AndAlso (s(p) = "+"c Or s(p) = "-"c)
            p += 1
            If s(p - 1) = "+"c Then r += eval_produit(s, p) Else r -= eval_produit(s, p)
        End While
        Return r
    End Function

    Private Function eval_produit(ByVal s As String, ByRef p As Integer) As Double
        Dim r As Double = eval_terme(s, p)
        While p < s.Length AndAlso (s(p) = "*"c Or s(p) = "/"c)
            p += 1
            If s(p - 1) = "*"c Then r *= eval_terme(s, p) Else r /= eval_terme(s, p)
        End While
        Return r
    End Function

    Private Function eval_terme(ByVal s As String, ByRef p As Integer) As Double
        If s(p) = "-"c Then p += 1 : Return -eval_terme(s, p)
        If s(p) = "("c Then
            p += 1
            Dim r As Double = eval_somme(s, p)
            If s(p) <> ")"c Then Throw New FormatException
            p += 1
            Return r
        End If
        Dim d As Integer = p
        While p < s.Length AndAlso (Char.IsDigit(s(p)) Or s(p) = "."c)
            p += 1
        End While
        Return Double.Parse(s.Substring(d, p - d), Globalization.CultureInfo.InvariantCulture)
    End Function

#End Region

#Region "Outils du dossier Plugin"

    Public Function get_x264() As String
        Return find_recursive_file(GetPlugin(), "x264.exe")
    End Function

    Public Function get_mplex() As String
        Return find_recursive_file(GetPlugin(), "mplex.exe")
    End Function

    Public Function get_tsMuxer() As String
        Return find_recursive_file(GetPlugin(), "tsMuxeR.exe")
    End Function

    Public Function get_VirtualDubMod() As String
        Return find_recursive_file(GetPlugin(), "VirtualDubMod.exe")
    End Function

    ''' <summary>Premier HCenc*.exe du dossier Plugin, "" sans lui.</summary>
    Public Function get_HCEncoder() As String
        Try
            For Each f As String In Directory.GetFiles(GetPlugin(), "*.exe", SearchOption.AllDirectories)
                If Path.GetFileName(f).ToLower Like "hcenc*.exe" Then Return f
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function

#End Region

#Region "Profils"

    ''' <summary>Remplit la liste Modele avec les modèles de la catégorie ("" : mode manuel, liste vide).</summary>
    Public Sub open_profile(ByVal categorie As String)
        Form1.Modele.Items.Clear()
        For Each l As String In profils
            If categorie <> "" AndAlso l.StartsWith(categorie & "|") Then Form1.Modele.Items.Add(l.Split("|"c)(1))
        Next
        If Form1.Modele.Items.Count > 0 Then Form1.Modele.SelectedIndex = 0
    End Sub

    ''' <summary>Profil du modèle nommé ; un nom inconnu garde l'extension choisie et n'a pas d'arguments.</summary>
    Public Function find_profile(ByVal nom As String) As profil
        For Each l As String In profils
            Dim c() As String = l.Split("|"c)
            If c(1) = nom Then Return New profil With {.categorie = c(0), .nom = c(1), .extension = c(2), .parametres = c(3)}
        Next
        Return New profil With {.categorie = "", .nom = nom, .extension = Form1.Extension.Text, .parametres = ""}
    End Function

    Private Function cherche(ByVal table As String, ByVal cle As String) As String
        For Each c As String In table.Split(";"c)
            If c.StartsWith(cle.ToLower & "=") Then Return c.Substring(cle.Length + 1)
        Next
        Return ""
    End Function

#End Region

#Region "Lancement des outils"

    ''' <summary>
    ''' Lance une ligne de commande à la Windows (« "C:\x\outil.exe" arguments », guillemets
    ''' facultatifs autour de l'outil) et attend sa fin ; rend le code de sortie, -1 en cas d'échec.
    ''' </summary>
    Private Function lancer(ByVal cmd As String, ByVal visible As Boolean) As Integer
        Dim exe As String, i As Integer
        cmd = cmd.Trim
        traceinfo(cmd, "lancer")
        If cmd.StartsWith("""") Then
            i = cmd.IndexOf("""", 1) + 1
            exe = cmd.Substring(1, i - 2)
        Else
            i = cmd.ToLower.IndexOf(".exe") + 4
            If i < 4 Then i = IIf(cmd.Contains(" "), cmd.IndexOf(" "), cmd.Length)
            exe = cmd.Substring(0, i)
        End If
        Try
            Dim p As New Process
            p.StartInfo = New ProcessStartInfo(exe, cmd.Substring(i).Trim) With {.UseShellExecute = False, .CreateNoWindow = Not visible}
            p.Start()
            While Not p.WaitForExit(100)
                Application.DoEvents()
            End While
            Return p.ExitCode
        Catch ex As Exception
            traceinfo(ex.Message, "lancer(" & cmd & ")")
        End Try
        Return -1
    End Function

    ''' <summary>Lance la commande sans fenêtre et attend sa fin.</summary>
    Public Sub cli(ByVal cmd As String)
        lancer(cmd, False)
    End Sub

    ''' <summary>Lance la commande dans sa fenêtre (progression de l'encodeur) et attend sa fin.</summary>
    Public Sub getcli(ByVal cmd As String)
        lancer(cmd, True)
    End Sub

    ''' <summary>Lance la commande et attend sa fin ; fenêtre visible sous le débogueur seulement.</summary>
    Public Sub shell_debug(ByVal cmd As String)
        lancer(cmd, Debugger.IsAttached)
    End Sub

    ''' <summary>
    ''' Lance ffmpeg avec les arguments de make_ffmpeg. Les options écrites avant -i (ex. « -pass 1
    ''' -passlogfile x ») visent la sortie : elles sont replacées devant elle.
    ''' </summary>
    Public Sub shell_ffmpeg(ByVal args As String, ByVal destination As String)
        Dim i As Integer = args.IndexOf("-i """), j As Integer = args.LastIndexOf(" """)
        If i > 0 And j > i Then args = args.Substring(i, j - i) & " " & args.Substring(0, i).Trim & args.Substring(j)
        traceinfo("Encodage de " & destination, "shell_ffmpeg")
        lancer(quote(get_ffmpeg()) & " -y " & args, Not My.Settings.NOPROGRESS)
    End Sub

#End Region

#Region "Encodeurs et multiplexeurs"

    ''' <summary>
    ''' Arguments ffmpeg de l'onglet général : -i (le script si FFMPEG_USEAVS, sinon la source), le
    ''' profil du modèle choisi ou, en manuel, les listes (codecs, résolution, débits, images/s,
    ''' format, fréquence), threads, autres paramètres, puis la destination.
    ''' </summary>
    Public Function make_ffmpeg(ByVal source As String, ByVal destination As String, ByVal avs As String) As String
        Dim c As String = " -i """ & IIf(CBool(My.Settings.FFMPEG_USEAVS) And avs <> "", avs, source) & """"
        Dim p As profil = find_profile(Form1.Modele.Text)
        If Form1.Categorie.SelectedIndex > 0 And p.parametres <> "" Then
            c &= " " & p.parametres
        Else
            With Form1
                If cherche(codecs_video, .Codec_Video.Text) <> "" Then c &= " -c:v " & cherche(codecs_video, .Codec_Video.Text)
                If .Resolution.SelectedIndex > 0 AndAlso video_format(.Resolution.SelectedIndex).width > 0 Then c &= " -s " & video_format(.Resolution.SelectedIndex).width & "x" & video_format(.Resolution.SelectedIndex).height
                If Val(.Bitrate_video.Text) > 0 Then c &= " -b:v " & Val(.Bitrate_video.Text) & "k"
                If Val(.Framerate.Text) > 0 Then c &= " -r " & Str(Val(.Framerate.Text)).Trim
                If .Aspect_Ratio.SelectedIndex > 0 Then c &= " -aspect " & .Aspect_Ratio.Text.Trim.Replace("/", ":")
                If cherche(codecs_audio, .Codec_Audio.Text) <> "" Then c &= " -c:a " & cherche(codecs_audio, .Codec_Audio.Text)
                If Val(.Bitrate_Audio.Text) > 0 Then c &= " -b:a " & Val(.Bitrate_Audio.Text) & "k"
                Dim ar As Double = Val(.Sample_Rate.Text)
                If ar > 0 Then c &= " -ar " & IIf(ar < 1000, ar * 1000, ar)
            End With
        End If
        If My.Settings.NbrThreads > 0 Then c &= " -threads " & My.Settings.NbrThreads
        If Form1.otherparam.Text.Trim <> "" Then c &= " " & Form1.otherparam.Text.Trim
        Return c & " """ & destination & """"
    End Function

    ''' <summary>
    ''' x264 encode la vidéo du script (réglages de l'onglet x264, 2 passes en mode 3), ffmpeg son
    ''' audio en AAC, MP4Box réunit les deux dans destination avec le débit d'images fps et le
    ''' drapeau de pixel par (« -par 1=x:y ») ; les dates de la source passent sur la sortie.
    ''' </summary>
    Public Sub AVStox264(ByVal avs As String, ByVal source As String, ByVal destination As String, ByVal fps As String, ByVal par As String)
        Dim t As String = GetTempDir_Windows() & "x264", o As String = ""
        With Form1
            If .x264_preset.Text <> "" Then o &= " --preset " & .x264_preset.Text.ToLower
            If .x264_tune.SelectedIndex > 0 Then o &= " --tune " & .x264_tune.Text.ToLower
            If .x264_Profile.SelectedIndex >= 0 Then o &= " --profile " & .x264_Profile.Text.ToLower
            Select Case .x264_mode.SelectedIndex
                Case 1 : o &= " --qp " & .x264_modeQP.Value
                Case 2 : o &= " --crf " & .x264_modeQP.Value
                Case Else : o &= " --bitrate " & Val(.x264_VideoBitrate.Text)
            End Select
            If fps <> "" Then o &= " --fps " & fps
            o = quote(get_x264()) & o & " --threads " & IIf(My.Settings.NbrThreads > 0, My.Settings.NbrThreads, "auto") & " " & .x264_OtherOptions.Text.Trim & " --stats """ & t & ".stats"""
            Dim sortie As String = " --output """ & t & ".264"" """ & avs & """"
            If .x264_mode.SelectedIndex = 3 Then
                cli(o & " --pass 1" & sortie)
                cli(o & " --pass 2" & sortie)
            Else
                cli(o & sortie)
            End If
            cli(quote(get_ffmpeg()) & " -y -i """ & avs & """ -vn -c:a aac -b:a " & IIf(Val(.x264_AudioBitrate.Text) > 0, Val(.x264_AudioBitrate.Text), 128) & "k """ & t & ".m4a""")
        End With
        If fileExists(destination) Then Kill(destination)
        cli(quote(get_MP4Box()) & IIf(fps <> "", " -fps " & fps, "") & " -add """ & t & ".264""" & par & IIf(fileExists(t & ".m4a"), " -add """ & t & ".m4a""", "") & " -new """ & destination & """")
        For Each e As String In New String() {".264", ".m4a", ".stats"}
            If fileExists(t & e) Then Kill(t & e)
        Next
        If My.Settings.Migrate_Date And fileExists(source) And fileExists(destination) And source <> destination Then
            File.SetCreationTime(destination, File.GetCreationTime(source))
            File.SetLastWriteTime(destination, File.GetLastWriteTime(source))
        End If
    End Sub

    ''' <summary>
    ''' Encode le script en AVI par un graphe DirectShow : source, compresseurs vidéo et audio de
    ''' l'onglet DirectShow, multiplexeur AVI écrivant destination ; attend la fin du graphe.
    ''' </summary>
    Public Sub AVS2AVI(ByVal avs As String, ByVal source As String, ByVal destination As String)
        Dim fg As IGraphBuilder = CType(New FilterGraph, IGraphBuilder)
        Dim cg As ICaptureGraphBuilder2 = CType(New CaptureGraphBuilder2, ICaptureGraphBuilder2)
        Dim src As IBaseFilter = Nothing, mux As IBaseFilter = Nothing, sink As IFileSinkFilter = Nothing
        DsError.ThrowExceptionForHR(cg.SetFiltergraph(fg))
        DsError.ThrowExceptionForHR(cg.SetOutputFileName(MediaSubType.Avi, destination, mux, sink))
        DsError.ThrowExceptionForHR(fg.AddSourceFilter(avs, "Source", src))
        Dim vc As IBaseFilter = FilterGraphTools.filtre(FilterCategory.VideoCompressorCategory, Form1.DS_Video_Codec.Text)
        Dim ac As IBaseFilter = FilterGraphTools.filtre(FilterCategory.AudioCompressorCategory, Form1.DS_Audio_Codec.Text)
        If vc IsNot Nothing Then fg.AddFilter(vc, Form1.DS_Video_Codec.Text)
        If ac IsNot Nothing Then fg.AddFilter(ac, Form1.DS_Audio_Codec.Text)
        DsError.ThrowExceptionForHR(cg.RenderStream(Nothing, MediaType.Video, src, vc, mux))
        ' Un script sans son n'a pas de flux audio : l'AVI n'aura que la vidéo.
        cg.RenderStream(Nothing, MediaType.Audio, src, ac, mux)
        Dim ev As EventCode
        DsError.ThrowExceptionForHR(CType(fg, IMediaControl).Run())
        CType(fg, IMediaEvent).WaitForCompletion(-1, ev)
        CType(fg, IMediaControl).Stop()
        traceinfo(source & " -> " & destination & " (" & ev.ToString & ")", "AVS2AVI")
    End Sub

    ''' <summary>Ouvre les pages de propriétés du compresseur vidéo DirectShow nommé.</summary>
    Public Sub config_VideoCompressor(ByVal nom As String)
        config_filter_guid(nom, Form1.Handle, FilterCategory.VideoCompressorCategory)
    End Sub

    ''' <summary>Ouvre les pages de propriétés du filtre nommé de la catégorie, ou dit qu'il n'en a pas.</summary>
    Public Sub config_filter_guid(ByVal nom As String, ByVal hwnd As IntPtr, ByVal categorie As Guid)
        Try
            Dim pp As ISpecifyPropertyPages = TryCast(FilterGraphTools.filtre(categorie, nom), ISpecifyPropertyPages)
            If pp Is Nothing Then
                MsgBox("Le filtre " & nom & " n'a pas de page de configuration.", MsgBoxStyle.Information)
                Exit Sub
            End If
            Dim c As DsCAUUID
            DsError.ThrowExceptionForHR(pp.GetPages(c))
            Dim o As Object = pp
            OleCreatePropertyFrame(hwnd, 0, 0, nom, 1, o, c.cElems, c.pElems, 0, 0, IntPtr.Zero)
            Marshal.FreeCoTaskMem(c.pElems)
        Catch ex As Exception
            MsgBox("Configuration de " & nom & " impossible : " & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' VirtualDubMod en mode script : ouvre le script, garde son audio, compresse la vidéo avec le
    ''' codec VFW choisi (XviD : débit et 2 passes écrits dans ses réglages), écrit destination.
    ''' </summary>
    Public Sub VFWtoAVI(ByVal avs As String, ByVal source As String, ByVal destination As String)
        Dim fcc As Integer, i As Integer, jobs As String = GetTempDir_Windows() & "vfw.vcf"
        For i = 0 To VFW.countcodec
            If VFW.iICINFO(i).szDescription = Form1.VFW_CodecVideo.Text Then fcc = VFW.iICINFO(i).fccHandler : Exit For
        Next
        Dim xvid As Boolean = VFW.FourCCToString(fcc) = "XVID"
        Dim passes As Integer = IIf(xvid And Form1.VFW_2pass.Checked, 2, 1)
        For i = 1 To passes
            If xvid Then
                Dim x As New XVID
                x.setparam("bitrate", CInt(Val(Form1.VFW_VBitrate.Text)))
                x.setparam("mode", IIf(passes = 1, 0, i))
                x.registryall()
            End If
            File.WriteAllText(jobs, "VirtualDub.Open(""" & avs.Replace("\", "\\") & """,0,0);" & vbCrLf & "VirtualDub.audio.SetSource(1);" & vbCrLf & "VirtualDub.audio.SetMode(0);" & vbCrLf & _
                "VirtualDub.video.SetMode(3);" & vbCrLf & "VirtualDub.video.SetCompression(0x" & Hex(fcc) & ",0,10000,0);" & vbCrLf & _
                "VirtualDub.SaveAVI(""" & destination.Replace("\", "\\") & """);" & vbCrLf & "VirtualDub.Close();" & vbCrLf)
            cli(quote(get_VirtualDubMod()) & " /s""" & jobs & """ /x")
        Next
        traceinfo(source & " -> " & destination, "VFWtoAVI")
    End Sub

    ''' <summary>
    ''' DGIndex : index destination.d2v et flux démultiplexés destination*.m2v, .ac3, .mp2…
    ''' (-OM : 0 aucun audio, 1 une piste, 2 toutes) ; cacher masque sa fenêtre.
    ''' </summary>
    Public Sub demux_DGIndex(ByVal source As String, ByVal destination As String, ByVal methode As Integer, ByVal cacher As Boolean)
        Dim dg As String = find_recursive_file(GetPlugin(), "DGIndex.exe")
        If dg = "" Then
            traceinfo("DGIndex absent du dossier Plugin", "demux_DGIndex")
            Exit Sub
        End If
        cli(quote(dg) & " -IF=[" & source & "] -OFD=[" & destination & "] -OM=" & methode & " -exit" & IIf(cacher, " -hide", ""))
    End Sub

    ''' <summary>Décalage en ms écrit dans le nom d'un flux démultiplexé (« DELAY -120ms »), 0 sans lui.</summary>
    Private Function delai(ByVal audio As String) As Integer
        If InStr(audio, "delay", CompareMethod.Text) = 0 Then Return 0
        Return Val(Mid(audio, InStr(audio, "delay", CompareMethod.Text) + 5))
    End Function

    ''' <summary>mplex : format (-f) et tampon vidéo (-b) de l'onglet copie, décalage audio (-O) si DelayCheck.</summary>
    Public Sub Remux_mplex(ByVal source As String, ByVal video As String, ByVal audio As String, ByVal destination As String)
        Dim c As String = quote(get_mplex()) & " -f " & Choose(Form1.Mplex_Format.SelectedIndex + 1, 0, 3, 8, 9) & " -b " & Form1.Video_Buffer.Value
        If Form1.DelayCheck.Checked And delai(audio) <> 0 Then c &= " -O " & delai(audio) & "ms"
        cli(c & " -o """ & destination & """ """ & video & """ """ & audio & """")
    End Sub

    ''' <summary>
    ''' tsMuxeR : fichier .meta (options, piste MPEG-2 au débit d'images de la source, piste audio
    ''' avec son décalage si DelayCheck), sortie .ts (.m2ts pour le 2e conteneur) renommée en destination.
    ''' </summary>
    Public Sub Remux_tsMuxeR(ByVal source As String, ByVal video As String, ByVal audio As String, ByVal destination As String)
        Dim meta As String = GetTempDir_Windows() & "remux.meta"
        Dim a As String = "A_LPCM"
        Select Case getinfofile(audio, "Format", StreamKind.Audio).ToUpper
            Case "AC-3" : a = "A_AC3"
            Case "MPEG AUDIO" : a = "A_MP3"
            Case "AAC" : a = "A_AAC"
        End Select
        File.WriteAllText(meta, "MUXOPT --no-pcr-on-video-pid --new-audio-pes" & vbCrLf & "V_MPEG-2, """ & video & """, fps=" & getinfofile(source, "FrameRate", StreamKind.Visual) & vbCrLf & _
            a & ", """ & audio & """" & IIf(Form1.DelayCheck.Checked And delai(audio) <> 0, ", timeshift=" & delai(audio) & "ms", "") & vbCrLf)
        Dim ts As String = sans_extension(destination) & IIf(Form1.tsMuxer_Container.SelectedIndex = 1, ".m2ts", ".ts")
        If fileExists(ts) Then Kill(ts)
        cli(quote(get_tsMuxer()) & " """ & meta & """ """ & ts & """")
        If ts <> destination And fileExists(ts) Then
            If fileExists(destination) Then Kill(destination)
            Rename(ts, destination)
        End If
        If fileExists(meta) Then Kill(meta)
    End Sub

    ''' <summary>Format d'image des en-têtes de séquence MPEG selon copy_patchAR (1 : 4/3, 2 : 16/9…).</summary>
    Public Sub patchAR(ByVal f As String)
        If Form1.copy_patchAR.SelectedIndex > 0 Then patch_mpeg(f, Form1.copy_patchAR.SelectedIndex + 1, -1)
    End Sub

    ''' <summary>Taille d'affichage des extensions sequence_display : largeur donnée, ou (0) celle de l'image codée.</summary>
    Public Sub patch_extended(ByVal f As String, ByVal largeur As Integer)
        patch_mpeg(f, 0, largeur)
    End Sub

    ''' <summary>
    ''' Parcourt le flux MPEG : ar > 0 réécrit aspect_ratio_information (00 00 01 B3, 4 bits forts
    ''' du 8e octet : 2 = 4/3, 3 = 16/9) ; largeur >= 0 réécrit display_horizontal/vertical_size
    ''' des extensions 00 00 01 B5 d'identifiant 2 (hauteur : celle de l'image codée).
    ''' </summary>
    Private Sub patch_mpeg(ByVal f As String, ByVal ar As Integer, ByVal largeur As Integer)
        Dim b(1048575) As Byte, pos As Long, n, i, hs, vs, o As Integer
        Using fs As New FileStream(f, FileMode.Open, FileAccess.ReadWrite)
            Do
                fs.Position = pos
                n = fs.Read(b, 0, b.Length)
                If n < 12 Then Exit Do
                For i = 0 To n - 12
                    If b(i) <> 0 OrElse b(i + 1) <> 0 OrElse b(i + 2) <> 1 Then Continue For
                    If b(i + 3) = &HB3 Then
                        hs = (CInt(b(i + 4)) << 4) Or (b(i + 5) >> 4)
                        vs = (CInt(b(i + 5) And &HF) << 8) Or b(i + 6)
                        If ar > 0 Then
                            fs.Position = pos + i + 7
                            fs.WriteByte(CByte((b(i + 7) And &HF) Or (ar << 4)))
                        End If
                    ElseIf b(i + 3) = &HB5 AndAlso (b(i + 4) >> 4) = 2 AndAlso largeur >= 0 AndAlso hs > 0 Then
                        o = i + 5 + IIf((b(i + 4) And 1) = 1, 3, 0)
                        Dim v As UInteger = (CUInt(IIf(largeur > 0, largeur, hs)) << 18) Or (1UI << 17) Or (CUInt(vs) << 3) Or (b(o + 3) And 7UI)
                        fs.Position = pos + o
                        fs.Write(BitConverter.GetBytes(v).Reverse().ToArray(), 0, 4)
                    End If
                Next
                pos += n - 11
            Loop
        End Using
    End Sub

#End Region

#Region "Aperçu"

    ''' <summary>
    ''' Montre dans pb l'image de début du clip (debut de sa fiche si lvi est donné) : par le graphe
    ''' DirectShow de makepicDS, sinon par une image extraite avec ffmpeg.
    ''' </summary>
    Public Sub viewfile(ByVal source As String, ByVal pb As PictureBox, ByVal lvi As ListViewItem)
        Dim pos As Double = 0
        Dim fiche As fichier = If(lvi Is Nothing, Nothing, TryCast(lvi.Tag, fichier))
        If fiche IsNot Nothing AndAlso fiche.fps > 0 Then pos = fiche.debut / fiche.fps
        Dim img As Bitmap = makepicDS(source, pb, pos, -1, -1)
        If img Is Nothing Then
            Dim jpg As String = GetTempDir_Windows() & "apercu.jpg"
            If fileExists(jpg) Then Kill(jpg)
            cli(quote(get_ffmpeg()) & " -y -ss " & Str(pos).Trim & " -i """ & source & """ -vframes 1 -f mjpeg """ & jpg & """")
            If fileExists(jpg) Then img = Form1.loadpicture("", jpg)
        End If
        If img IsNot Nothing Then pb.Image = img
        ' Le lecteur sous l'image : le curseur, en images du clip, déplace la position de ce graphe.
        If fiche IsNot Nothing Then
            Form1.fg = New QuartzTypeLib.FilgraphManager
            Form1.fg.RenderFile(source)
            Form1.mp = Form1.fg : Form1.bs = Form1.fg
            Form1.TrackBar1.Maximum = Math.Max(fiche.duree, 1)
        End If
    End Sub

    ''' <summary>Aperçu d'un script (montage) : sa première image dans pb.</summary>
    Public Sub viewfile_Auto(ByVal source As String, ByVal pb As PictureBox)
        viewfile(source, pb, Nothing)
    End Sub

#End Region

End Module

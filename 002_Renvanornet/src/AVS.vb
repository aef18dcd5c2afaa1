Module AVS
    ''' <summary>
    ''' Écrit le script AviSynth d'un clip et rend son chemin (sortie, ou video.avs du dossier
    ''' temporaire si vide) : source, trim entre debut et fin de la fiche (lvi), redimensionnement à
    ''' l'intérieur de w x h selon le rapport d'affichage et la dimension (DVD 4/3, DVD 16/9 :
    ''' pixels anamorphiques), bordures ou rognage (fiche.rognage) jusqu'à w x h, espace couleur,
    ''' désentrelacement, débruitage, sous-titre, timecode, logo sans licence ; apercu : sans son.
    ''' </summary>
    Public Function make_avs(ByVal source As String, ByVal dimension As String, ByVal w As Integer, ByVal h As Integer, ByVal desentrelacer As Boolean, ByVal spacecolor As String, ByVal apercu As Boolean, ByVal lvi As ListViewItem, ByVal sortie As String) As String
        Dim handle As Integer ' Handle de fichier avs
        Dim x_pos, y_pos As Integer
        Dim velocity As Double = 1
        Dim fiche As Module1.fichier = If(lvi Is Nothing, Nothing, TryCast(lvi.Tag, Module1.fichier))
        Dim pal As Boolean = Val(getinfofile(source, "FrameRate", StreamKind.Visual)) = 25
        Dim modulo As Integer = Math.Max(Val(My.Settings.Multiple_MOD), 1)

        If sortie = "" Then sortie = Module1.GetTempDir_Windows() & "video.avs"
        w = w - w Mod modulo
        h = h - h Mod modulo

        ' Pixels anamorphiques des formats DVD, comme dans joindre_cmd.
        Select Case dimension
            Case "DVD 4/3" : velocity = IIf(pal, 1.0666666666666667, 0.8888888888888888)
            Case "DVD 16/9" : velocity = IIf(pal, 1.4222222222222223, 1.1851851851851853)
        End Select

        ' Rapport d'affichage : PAR x largeur / hauteur de la fiche, sinon son DAR, sinon celui du fichier, sinon w/h.
        Dim dar As Double = 0
        If fiche IsNot Nothing Then
            If fiche.par > 0 And fiche.width > 0 And fiche.height > 0 Then dar = fiche.par * fiche.width / fiche.height Else dar = fiche.dar
        End If
        If dar = 0 Then dar = Val(getinfofile(source, "DisplayAspectRatio", StreamKind.Visual))
        If dar = 0 Then dar = w / h

        handle = FreeFile()
        FileOpen(handle, sortie, OpenMode.Output)

        PrintLine(handle, "# Charger modules externes")
        If Dir$(Module1.GetPlugin & "FluxSmooth.dll") <> "" Then PrintLine(handle, "LoadPlugin(""" & Module1.GetPlugin & "FluxSmooth.dll"")")
        If Dir$(Module1.GetPlugin & "Decomb.dll") <> "" Then PrintLine(handle, "LoadPlugin(""" & Module1.GetPlugin & "Decomb.dll"")")
        PrintLine(handle, "")

        ' On charge le fichier (methodAVS 0 : AVISource, sinon DirectShowSource)
        If My.Settings.methodAVS = 0 Then
            PrintLine(handle, "video = AVISource(""" & source & """)")
        Else
            PrintLine(handle, "video = DirectShowSource(""" & source & """" & If(fiche IsNot Nothing AndAlso fiche.fps > 0, ", fps=" & Str(fiche.fps).Trim, "") & ")")
        End If
        If fiche IsNot Nothing AndAlso fiche.fin > 0 Then PrintLine(handle, "video = trim(video, " & fiche.debut & "," & fiche.fin & ")")
        If desentrelacer And Dir$(Module1.GetPlugin & "Decomb.dll") <> "" Then PrintLine(handle, "video = FieldDeinterlace(video)")

        ' On converti l'espace de la video source
        Select Case spacecolor
            Case "RGB" : PrintLine(handle, "video = ConvertToRGB(video)")
            Case "RGB24" : PrintLine(handle, "video = ConvertToRGB24(video)")
            Case "RGB32" : PrintLine(handle, "video = ConvertToRGB32(video)")
            Case "YUY2" : PrintLine(handle, "video = ConvertToYUY2(video)")
            Case "YV16" : PrintLine(handle, "video = ConvertToYV16(video)")
            Case "YV24" : PrintLine(handle, "video = ConvertToYV24(video)")
            Case Else : PrintLine(handle, "video = ConvertToYV12(video)")
        End Select

        ' Taille dans le cadre : pleine largeur, ou pleine hauteur quand l'image dépasse (bordures) ;
        ' avec rognage, l'inverse : le cadre est rempli et le surplus rogné.
        x_pos = w
        y_pos = (x_pos * velocity) / dar
        If (y_pos > h) <> (fiche IsNot Nothing AndAlso fiche.rognage) Then
            y_pos = h
            x_pos = (y_pos * dar) / velocity
        End If
        x_pos = x_pos - (x_pos Mod modulo)
        y_pos = y_pos - (y_pos Mod modulo)
        PrintLine(handle, "# DIMENSION :: " & x_pos & " -- " & y_pos)
        Select Case My.Settings.AVS_ResizeMethod
            Case 0 : PrintLine(handle, "video = BilinearResize(video, " & x_pos & "," & y_pos & ")")
            Case 2 : PrintLine(handle, "video = LanczosResize(video, " & x_pos & "," & y_pos & ")")
            Case 3 : PrintLine(handle, "video = Lanczos4Resize(video, " & x_pos & "," & y_pos & ")")
            Case Else : PrintLine(handle, "video = BicubicResize(video, " & x_pos & "," & y_pos & ",0,0.5)")
        End Select
        ' On ajuste le crop puis les bordures, la moitié (arrondie vers le bas) à gauche / en haut.
        If x_pos > w Or y_pos > h Then PrintLine(handle, "video = crop(video, " & Math.Max(x_pos - w, 0) \ 2 & "," & Math.Max(y_pos - h, 0) \ 2 & "," & Math.Min(x_pos, w) & "," & Math.Min(y_pos, h) & ")")
        If x_pos < w Or y_pos < h Then
            Dim bx As Integer = Math.Max(w - x_pos, 0), by As Integer = Math.Max(h - y_pos, 0)
            PrintLine(handle, "video = addborders(video, " & bx \ 2 & "," & by \ 2 & "," & bx - bx \ 2 & "," & by - by \ 2 & ")")
        End If

        If Not apercu And Dir$(Module1.GetPlugin & "FluxSmooth.dll") <> "" And (spacecolor = "YV12" Or spacecolor = "YUY2") Then
            Select Case My.Settings.AVS_NoiseMethod
                Case 1 : PrintLine(handle, "video = FluxSmoothST(video, 2)")
                Case 2 : PrintLine(handle, "video = FluxSmoothST(video, 4)")
                Case 3 : PrintLine(handle, "video = FluxSmoothST(video, 8)")
            End Select
        End If

        ' Sous-titre du masque ({filename} : nom du fichier sans extension, {date} : sa date)
        If My.Settings.AVS_Use_Subtitle Then
            Dim texte As String = My.Settings.AVS_Mask_Subtitle.Replace("{filename}", Module1.extraire_filename(source, False)).Replace("{date}", New IO.FileInfo(source).CreationTime.ToShortDateString)
            PrintLine(handle, "video = Subtitle(video, """ & texte & """, font=""" & sans_extension(My.Settings.AVS_Font_Subtitle) & """, size=" & Val(My.Settings.AVS_Size_Subtitle) & ", align=" & Val(My.Settings.AVS_position_Subtitle) & ")")
        End If
        If My.Settings.smpte Then PrintLine(handle, "video = ShowSMPTE(video)")

        'mettre une licence
        If Module1.get_licence(source) = False Then
            PrintLine(handle, "video = Subtitle(video, """ & Application.ProductName & " " & Application.ProductVersion & """, font=""arial"", size=48, text_color=$ff00ff, align= " & Math.Floor(7 * Rnd() + 1) & ")")
        End If
        If apercu Then PrintLine(handle, "video = KillAudio(video)")
        PrintLine(handle, "return video")

        FileClose(handle)
        Return sortie
    End Function
End Module

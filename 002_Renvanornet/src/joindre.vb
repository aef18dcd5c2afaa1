Module joindre
    ''' <summary>
    ''' Writes an AviSynth script that joins the chosen clips of the list and returns its path.
    ''' Width and height are cut down to the configured multiple before any use.
    ''' </summary>
    Public Function joindre_cmd(ByVal l As ListView, Optional ByVal w As Integer = 640, Optional ByVal h As Integer = 480, Optional ByVal framerate As Integer = 25, Optional ByVal audiorate As Integer = 44100, Optional ByVal audiochannels As Integer = 2, Optional ByVal spacecolor As String = "YV12", Optional ByVal output_format As String = "") As String
        Dim decal As Integer ' Decalage du crop
        Dim duree As Long ' Duree du film
        Dim fichier As String '  Nom de fichier avs
        Dim handle As Integer ' Handle de fichier avs
        Dim x_pos As Integer
        Dim y_pos As Integer
        Dim l2 As ListViewItem
        Dim velocity As Double = 1
        Dim licence As Boolean
        licence = False

        ' On ajuste les valeur qui ne supportent pas tout
        w = w - w Mod My.Settings.Multiple_MOD
        ' Rounds down, never up. With a multiple of 16, a width of 650 becomes 640.
        h = h - h Mod My.Settings.Multiple_MOD

        ' On podifi les variables au besoin (framerate)
        Select Case output_format
            ' Only these two format names change the ratio. Framerate 25 picks one value and any
            ' other rate picks the second. Every other format keeps 1.
            Case "DVD 4/3"
                If framerate = 25 Then
                    velocity = 1.0666666666666667
                Else
                    velocity = 0.8888888888888888
                End If
            Case "DVD 16/9"
                If framerate = 25 Then
                    velocity = 1.4222222222222223
                Else
                    velocity = 1.1851851851851853
                End If
            Case Else
                velocity = 1
        End Select

        ' On ouvre un fichier avs
        fichier = Module1.GetTempDir_Windows() & "info.avs"
        handle = FreeFile()
        ' The file has a fixed name in the temp folder. Output mode empties it, so each call
        ' replaces the previous script.
        FileOpen(handle, fichier, OpenMode.Output)

        ' Les libs
        ' On charge les fonction externes 
        PrintLine(handle, "# Charger modules externes")
        ' Each plugin is loaded only if its dll exists. The same test guards its later use, so the
        ' script never calls a filter that was not loaded.
        If Dir$(Module1.GetPlugin & "FluxSmooth.dll") <> "" Then _
            PrintLine(handle, "LoadPlugin(""" & Module1.GetPlugin & "FluxSmooth.dll"")")
        If Dir$(Module1.GetPlugin & "Decomb.dll") <> "" Then _
            PrintLine(handle, "LoadPlugin(""" & Module1.GetPlugin & "Decomb.dll"")")

        ' Les variables globales
        ' On defini les variables
        PrintLine(handle, "# Définir des variables globales")
        PrintLine(handle, "global g_Width = " & w)
        PrintLine(handle, "global g_Height = " & h)
        PrintLine(handle, "global g_Framerate = " & framerate)
        PrintLine(handle, "global g_AudioRate = " & audiorate)
        PrintLine(handle, "global g_AudioChannels = " & audiochannels)
        PrintLine(handle, "global g_AudioType = ""32bit""")
        PrintLine(handle, "")


        ' Fonction pour ajuster toutes les vidéos a la meme taille
        PrintLine(handle, "# Adapter les vidéos")
        ' Une fonction demarre toujours par un clip donc video avec un AudioType
        PrintLine(handle, "function Adapter(clip c)")
        PrintLine(handle, "{")
        ' On converti l'espace de la video source
        'ConvertToYV12 (Default)
        'ConvertToYV16
        'ConvertToYV24
        'ConvertToYUY2
        'ConvertToRGB
        'ConvertToRGB24
        'ConvertToRGB32
        Select Case spacecolor
            Case "RGB" : PrintLine(handle, "c = (c.IsRGB == false) ? c.ConvertToRGB() : c")
            Case "RGB24" : PrintLine(handle, "c = (c.IsRGB24 == false) ? c.ConvertToRGB24() : c")
            Case "RGB32" : PrintLine(handle, "c = (c.IsRGB32 == false) ? c.ConvertToRGB32() : c")
            Case "YUY2" : PrintLine(handle, "c = (c.IsYUY2 == false) ? c.ConvertToYUY2() : c")
            Case "YV12" : PrintLine(handle, "c = (c.IsYV12 == false) ? c.ConvertToYV12() : c")
            Case "YV16" : PrintLine(handle, "c = (c.IsYV16 == false) ? c.ConvertToYV16() : c")
            Case "YV24" : PrintLine(handle, "c = (c.IsYV24 == false) ? c.ConvertToYV24() : c")

            Case Else : PrintLine(handle, "c = (c.IsYV12 == false) ? c.ConvertToYV12() : c")
        End Select
        PrintLine(handle, "c = (c.Framerate != g_Framerate) ? c.ConvertFPS(g_Framerate) : c")
        ' Either dimension differing resizes to both targets. The height test then sees a clip
        ' already at full size.
        PrintLine(handle, "c = (c.Width != g_Width) ? c.BilinearResize(g_Width, g_Height) : c")
        PrintLine(handle, "c = (c.Height != g_Height) ? c.BilinearResize(g_Width, g_Height) : c")
        PrintLine(handle, "c = (c.AudioRate != g_AudioRate) ? c.ResampleAudio(g_AudioRate) : c")
        PrintLine(handle, "Return c")
        PrintLine(handle, "}")
        PrintLine(handle, "")


        ' ### Pour chaque fichier source ############################
        ' on definde la durée du film.
        ' mais aussi le film.
        ' ########################################
        ' On calcule la duree du film avec les fichiers coché (ou pas)
        duree = 0
        ' Only checked items count toward the length. The loop below also takes selected items. An
        ' error stops the sum at what it has reached so far.
        Try
            For Each l2 In l.Items
                If l2.Checked = True Then
                    duree = duree + l2.Tag.duree
                End If
            Next
        Catch
        End Try

        ' On crée une video blanche avec la duree du film.
        PrintLine(handle, "trame = BlankClip(length=" & duree & ", width=g_Width, height=g_Height, fps=g_Framerate, color=$000000, audio_rate=g_AudioRate, channels=g_AudioChannels, sample_type=g_AudioType)")
        'Puis on l'adapte.
        PrintLine(handle, "trame = Adapter(trame)")
        PrintLine(handle, "")

        ' Puis on crée le film ou l'on rajoute tout.
        Dim commande As String = "film = "
        ' Marks the first clip, so the joined line does not start with "++".
        Dim test As Boolean = True

        ' On itere dans les fichiers
        Try
            ' An error ends the loop and shows a message. The script is still written with the
            ' clips added before it.
            For Each l2 In l.Items
                ' Si le fichier est coche ou selectionne
                If (l2.Checked = True Or l2.Selected = True) Then
                    'On met les durrées
                    PrintLine(handle, "# DUREE :: " & l2.Tag.duree & " -> in = " & l2.Tag.debut & " - out = " & l2.Tag.fin)
                    ' On charge le fichier
                    PrintLine(handle, "video_" & l2.Index & " = DirectShowSource(""" & l2.SubItems(1).Text & """, fps=25)")
                    ' on test si le fichier est licencié car si il ne l'est pas on met le logo, si il l'est, on le mets pas.
                    If Module1.get_licence(l2.SubItems(1).Text) = False Then licence = True

                    ' On ajuste la taille de l'image ;-)
                    If w >= h Then
                        x_pos = w
                        ' Keeps the full width and derives the height from the aspect ratio. With
                        ' width 640, ratio 1 and dar 1.333, the height is 480. The result is then
                        ' cut to the multiple.
                        y_pos = (x_pos * velocity) / l2.Tag.dar
                        ' on verifie au cas ou c'est pas un multiple du MOD
                        y_pos = y_pos - (y_pos Mod My.Settings.Multiple_MOD)
                    Else
                        y_pos = h
                        ' Portrait targets keep the full height and derive the width instead.
                        x_pos = (y_pos * l2.Tag.dar) / velocity
                        ' on verifie au cas ou c'est pas un multiple du MOD
                        x_pos = x_pos - (x_pos Mod My.Settings.Multiple_MOD)
                    End If
                    PrintLine(handle, "# DIMENSION :: " & x_pos & " -- " & y_pos)

                    ' On test si ya réelement besoin d'un resize
                    If x_pos <> l2.Tag.width Or y_pos <> l2.Tag.height Then
                        'ajout d'un resize
                        Select Case My.Settings.AVS_ResizeMethod
                            Case 0 : PrintLine(handle, "video_" & l2.Index & " = BilinearResize(video_" & l2.Index & ", " & x_pos & "," & y_pos & ")")
                            Case 1 : PrintLine(handle, "video_" & l2.Index & " = BicubicResize(video_" & l2.Index & ", " & x_pos & "," & y_pos & ",0,0.5)")
                            Case 2 : PrintLine(handle, "video_" & l2.Index & " = LanczosResize(video_" & l2.Index & ", " & x_pos & "," & y_pos & ")")
                            Case 3 : PrintLine(handle, "video_" & l2.Index & " = Lanczos4Resize(video_" & l2.Index & ", " & x_pos & "," & y_pos & ")")

                            Case Else : PrintLine(handle, "video_" & l2.Index & " = BicubicResize(video_" & l2.Index & ", " & x_pos & "," & y_pos & ",0,0.5)")
                        End Select
                    End If

                    ' On ajuste le crop
                    PrintLine(handle, "# CROP :: " & decal)
                    If y_pos > h Then
                        ' Crops the overflow, with the top taking the half rounded down. For 500
                        ' against 480, 10 lines are cut at the top and 10 at the bottom.
                        decal = Int((y_pos - h) / 2)
                        If decal <> 0 Then PrintLine(handle, "video_" & l2.Index & " = crop(video_" & l2.Index & ", 0," & decal & ",0,-" & y_pos - h - decal & ")")
                    Else
                        ' Pads the shortfall with borders in the same way. For 360 against 480, 60
                        ' lines are added above and 60 below.
                        decal = Int((h - y_pos) / 2)
                        If decal <> 0 Then PrintLine(handle, "video_" & l2.Index & "=addborders(video_" & l2.Index & ", 0," & decal & ",0," & h - y_pos - decal & ")")
                    End If

                    ' On retaille le film avec le namespace de la video / film
                    PrintLine(handle, "video_" & l2.Index & " = Adapter(video_" & l2.Index & ").trim(" & l2.Tag.debut & "," & l2.Tag.fin & ")")
                    PrintLine(handle, "")

                    ' Puis on l'ajoute au tout
                    If test = True Then
                        test = False
                        commande = commande & "video_" & l2.Index
                    Else
                        ' "++" is AviSynth's aligned splice, which keeps audio in step with video
                        ' across joins.
                        commande = commande & " ++ video_" & l2.Index
                    End If

                End If
            Next
        Catch excpt As Exception
            MsgBox(excpt.Message)
        End Try
        PrintLine(handle, commande)
        ' on defini Deinterlace soit a true soit a false
        If Dir$(Module1.GetPlugin & "Decomb.dll") <> "" And (spacecolor = "YV12" Or spacecolor = "YUY2") Then
            PrintLine(handle, "film = " & "FieldDeinterlace(film)")
        End If

        Dim test_1 As String
        If Dir$(Module1.GetPlugin & "FluxSmooth.dll") <> "" And (spacecolor = "YV12" Or spacecolor = "YUY2") Then
            test_1 = My.Settings.AVS_NoiseMethod
            ' Settings other than 1 to 3 add no denoising.
            Select Case test_1
                Case 1 : PrintLine(handle, "film = " & "FluxSmoothST(film, 2)")
                Case 2 : PrintLine(handle, "film = " & "FluxSmoothST(film, 4)")
                Case 3 : PrintLine(handle, "film = " & "FluxSmoothST(film, 8)")
            End Select
        End If

        'mettre une licence 
        If licence = True Then
            ' Rnd returns a value from 0 up to but not including 1, so align is a whole number
            ' from 1 to 7.
            PrintLine(handle, "film = Subtitle(film, """ & Application.ProductName & " " & Application.ProductVersion & """, font=""arial"", size=48, text_color=$ff00ff, align= " & Math.Floor(7 * Rnd() + 1) & ")")
        End If
        ' output 
        PrintLine(handle, "return film")

        ' close
        FileClose(handle)
        ' On renvoi le script avs 
        Return fichier

    End Function

End Module

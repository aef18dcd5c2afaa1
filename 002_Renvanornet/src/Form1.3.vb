' Imports each media file into the conversion list and keeps the encoding-profile choices and
' destination names in step with it. add_picture adds a ListView1 row, builds a thumbnail (through
' makepicDS, or an ffmpeg frame passed through loadpicture), and stores probed media properties in
' a Module1.fichier kept in the row's Tag. Thumbnails go into ImageList1 (90x72) and ImageList2
' (180x144) under the same filename key, and the row takes the key added last, so the two image
' lists and the list grow together. The profile handlers adjust Categorie, the codec combos and
' Extension. Whenever the extension, destination folder or mask changes, column 2 of every row is
' rebuilt with make_filename.
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call appends exactly one row and gives it a Tag, even when thumbnail or media probing
    ''' throws, because each stage has its own Try.
    ''' </summary>
    Public Sub add_picture(ByVal filename As String)
        'Import de l'image dans la liste des fichier a renommer
        Dim myfile As New Module1.fichier

        Dim finfo As System.IO.FileInfo
        traceinfo("Importation du fichier '" & filename & "'", "Form1.add_picture()")
        finfo = New System.IO.FileInfo(filename)


        With Me.ListView1.Items
            ' Columns are the display text from mask_colonne, the full source path (read back as
            ' SubItems(1) by the refresh handlers) and the destination name; image index 0 applies
            ' until an ImageKey is set.
            .Add(New ListViewItem(New String() {mask_colonne(My.Settings.Mask_Colonne, filename), filename, make_filename(filename, "", Me.PathDest.Text, Me.mask_file.Text, "")}, 0))
        End With
        ' Coche le dernier enregistment
        Me.ListView1.Items(Me.ListView1.Items.Count - 1).Checked = True
        ' A MakeVignette value of 0 or 1 builds a real thumbnail; 2 or more falls through to the
        ' blank resource image.
        If My.Settings.MakeVignette < 2 Then 'Pas de vignette 
            Try
                Dim ar As Double 'ratio image largeur/hauteur
                Dim Shigh, Swidth As Integer
                ' Val returns 0 for an empty or non-numeric probe result, so the ffmpeg fallback
                ' is used; a reading of 16 gives 16/9, anything else 4/3, and a probe value such
                ' as "1.778" is used as is.
                ar = Val(getinfofile(filename, "AspectRatio", StreamKind.Visual))
                If ar = 0 Then
                    If Val(getinfo_ffmpeg(filename, "aspectratio")) = 16 Then
                        ar = 16 / 9
                    Else
                        ar = 4 / 3
                    End If
                End If
                Shigh = 64
                Swidth = Shigh * ar
                Swidth = Swidth - (Swidth Mod 2)
                'Chercher la vignette
                Shigh = 576
                ' The frame is requested at 720x576, the same size as the canvas loadpicture draws
                ' on.
                Swidth = 720
                ' Either the Vignette_DS setting or MakeVignette = 1 selects makepicDS; otherwise
                ' ffmpeg extracts one frame, and makepicDS is still used if that frame can't be
                ' found.
                If My.Settings.Vignette_DS = True Or My.Settings.MakeVignette = 1 Then
                    Try
                        Dim imagevignette As Bitmap
                        imagevignette = makepicDS(filename, Me.PictureBox1, 0.2, Swidth, Shigh)
                        ' A null result is replaced by the blank resource so the row still gets a
                        ' thumbnail and an ImageKey.
                        If imagevignette Is Nothing Then
                            imagevignette = My.Resources.Image_Vide
                        End If
                        ' Both sizes are added under the same filename key so the two lists stay
                        ' index-aligned with each other.
                        Me.ImageList1.Images.Add(filename, imagevignette.GetThumbnailImage(90, 72, Nothing, IntPtr.Zero))
                        Me.ImageList2.Images.Add(filename, imagevignette.GetThumbnailImage(180, 144, Nothing, IntPtr.Zero))
                        ' GetThumbnailImage returned separate images, so the full-size bitmap can
                        ' be freed here.
                        imagevignette.Dispose()
                        Me.ListView1.Items(Me.ListView1.Items.Count - 1).ImageKey = Me.ImageList1.Images.Keys.Item(Me.ImageList1.Images.Keys.Count - 1)
                    Catch ex As Exception
                        traceinfo(ex.Message, "add_picture( """ & filename & """)")
                    End Try
                Else
                    ' -y overwrites, -vframes 1 keeps a single frame and -f mjpeg writes it as
                    ' JPEG to a fixed temp name that every import reuses.
                    cli(get_ffmpeg() & " -y -i """ & filename & """ -s " & Swidth & "x" & Shigh & " -vframes 1 -f mjpeg """ & GetTempDir_Windows() & "image.jpg""")
                    Dim F2 As New FileInfo(GetTempDir_Windows() & "image.jpg")
                    ' The result of cli isn't checked; a present, non-empty image.jpg is the only
                    ' sign that extraction worked.
                    If F2.Exists = True AndAlso F2.Length <> 0 Then
                        Try
                            Dim imagevignette As Bitmap
                            ' loadpicture disposes the bitmap read from the temp file, which
                            ' releases the file so Kill below can delete it.
                            imagevignette = loadpicture(filename, GetTempDir_Windows() & "image.jpg")
                            Me.ImageList1.Images.Add(filename, imagevignette.GetThumbnailImage(90, 72, Nothing, IntPtr.Zero))
                            Me.ImageList2.Images.Add(filename, imagevignette.GetThumbnailImage(180, 144, Nothing, IntPtr.Zero))
                            imagevignette.Dispose()
                            Kill(GetTempDir_Windows() & "image.jpg")
                            Me.ListView1.Items(Me.ListView1.Items.Count - 1).ImageKey = Me.ImageList1.Images.Keys.Item(Me.ImageList1.Images.Keys.Count - 1)
                        Catch ex As Exception
                            traceinfo(ex.Message, "add_picture( """ & filename & """)")
                        End Try

                    Else
                        'Si cela foire on tente la méthode classique
                        Dim imagevignette As Bitmap
                        ' Same path as the makepicDS branch above, but outside any inner Try, so a
                        ' failure here is caught only by the outer handler.
                        imagevignette = makepicDS(filename, Me.PictureBox1, 0.2, Swidth, Shigh)
                        If imagevignette Is Nothing Then
                            imagevignette = My.Resources.Image_Vide
                        End If
                        Me.ImageList1.Images.Add(filename, imagevignette.GetThumbnailImage(90, 72, Nothing, IntPtr.Zero))
                        Me.ImageList2.Images.Add(filename, imagevignette.GetThumbnailImage(180, 144, Nothing, IntPtr.Zero))
                        imagevignette.Dispose()
                        Me.ListView1.Items(Me.ListView1.Items.Count - 1).ImageKey = Me.ImageList1.Images.Keys.Item(Me.ImageList1.Images.Keys.Count - 1)
                    End If
                End If


            Catch ex As Exception
                ' A failure anywhere in the thumbnail stage is only traced; the row keeps image
                ' index 0 and no ImageKey.
                traceinfo(ex.Message, "add_picture( """ & filename & """)")
            End Try
        Else
            'Si aucune vignette
            Dim imagevignette As Bitmap
            imagevignette = My.Resources.Image_Vide
            Me.ImageList1.Images.Add(filename, imagevignette.GetThumbnailImage(90, 72, Nothing, IntPtr.Zero))
            Me.ImageList2.Images.Add(filename, imagevignette.GetThumbnailImage(180, 144, Nothing, IntPtr.Zero))
            imagevignette.Dispose()
            Me.ListView1.Items(Me.ListView1.Items.Count - 1).ImageKey = Me.ImageList1.Images.Keys.Item(Me.ImageList1.Images.Keys.Count - 1)
        End If

        Try
            With myfile
                .source = filename
                ' With getAVSDuration on, the frame count comes from get_AVSduration and falls
                ' back to the probed FrameCount when that gives 0.
                If My.Settings.getAVSDuration = True Then
                    .duree = get_AVSduration(filename)
                    If .duree = 0 Then .duree = Val(getinfofile(filename, "FrameCount", StreamKind.Visual))
                Else
                    .duree = Val(getinfofile(filename, "FrameCount", StreamKind.Visual))
                End If
                .fps = Val(getinfofile(filename, "FrameRate", StreamKind.Visual))
                .duree_en_ms = Val(getinfofile(filename, "Duration", StreamKind.General))
                ' debut and fin select the whole file as an inclusive frame range: 250 frames give
                ' 0 to 249, and 0 frames give 0 to -1.
                .debut = 0
                .fin = .duree - 1
                .rognage = False
                ' If any of these four probes throws, dar is derived from what was already read:
                ' 720x576 gives 1.25, while a height still at 0 gives 1; par is then forced to 1.
                Try
                    .width = Val(getinfofile(filename, "Width", StreamKind.Visual))
                    .height = Val(getinfofile(filename, "Height", StreamKind.Visual))
                    .dar = Val(getinfofile(filename, "DisplayAspectRatio", StreamKind.Visual))
                    .par = Val(getinfofile(filename, "PixelAspectRatio", StreamKind.Visual))
                Catch ex2 As Exception
                    If Not (.height = 0) Then
                        .dar = .width / .height
                    Else
                        .dar = 1
                    End If
                    .par = 1
                End Try

                ' Reached only when the whole block succeeds; the check below covers the failure
                ' case.
                Me.ListView1.Items(Me.ListView1.Items.Count - 1).Tag = myfile
            End With
        Catch ex As Exception
            traceinfo(ex.Message, "add_picture( """ & filename & """)")
        End Try

        ' After an exception the row still receives myfile, holding whatever fields were filled
        ' before the error.
        If Me.ListView1.Items(Me.ListView1.Items.Count - 1).Tag Is Nothing Then
            Me.ListView1.Items(Me.ListView1.Items.Count - 1).Tag = myfile
        End If

    End Sub

    ''' <summary>
    ''' Letterboxes source onto a black 720x576 canvas at full width with height 720/ar, centred
    ''' vertically: 16/9 gives height 405 at top 86 (CInt of 85.5), 4/3 gives 540 at top 18, and a
    ''' ratio below 1.25 overflows and is cropped top and bottom.
    ''' </summary>
    Public Function loadpicture(ByVal filename As String, ByVal source As String) As Drawing.Bitmap
        Dim imageout As New Drawing.Bitmap(720, 576)
        Dim imagesource As Bitmap = Bitmap.FromFile(source)
        Dim ar As Double
        ' With no media file to probe, the ratio comes from the source image's own pixel size.
        If filename <> "" Then
            ar = Val(getinfofile(filename, "AspectRatio", StreamKind.Visual))
        Else
            ar = imagesource.Width / imagesource.Height
        End If
        If ar = 0 Then
            If Val(getinfo_ffmpeg(filename, "aspectratio")) = 16 Then
                ar = 16 / 9
            Else
                ar = imagesource.Width / imagesource.Height
            End If
        End If

        Dim g As Graphics
        g = Graphics.FromImage(imageout)
        g.Clear(Color.Black)
        g.DrawImage(imagesource, 0, CInt((imageout.Height - CInt(imageout.Width / ar)) / 2), imageout.Width, CInt(imageout.Width / ar))
        g.Dispose() ' sous Mono (libgdiplus), le dessin n'est reporté dans l'image qu'à la libération du Graphics
        imagesource.Dispose()
        Return imageout
    End Function

    ''' <summary>
    ''' Setting the codec combos to index 0 below also runs their handlers, which leave Categorie
    ''' alone at index 0, so there is no loop back into this handler.
    ''' </summary>
    Private Sub Categorie_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Categorie.SelectedIndexChanged
        'Categorie selectionnee
        If UCase(sender.Text) = "MANUEL" Then
            'Ok, tant pis
        Else
            'Remise du profile a 0
            Codec_Video.SelectedIndex = 0
            Codec_Audio.SelectedIndex = 0
            Resolution.SelectedIndex = 0
            Bitrate_video.SelectedIndex = 0
            Bitrate_Audio.SelectedIndex = 0
            Sample_Rate.SelectedIndex = 0
            Framerate.SelectedIndex = 0
            Aspect_Ratio.SelectedIndex = 0
            ' This reads Modele before open_profile reloads it; the Select below sets Extension
            ' again from the new profile.
            Extension.Text = find_profile(Me.Modele.Text.ToString).extension
        End If
        ' Each index from 1 to 6 loads one profile group by name; index 0 loads an empty group and
        ' hides Modele.
        Select Case sender.selectedindex
            Case 0
                open_profile("")
                'MANUEL
                Me.Modele.Visible = False
            Case 1
                open_profile("video")
                Extension.Text = find_profile(Me.Modele.Text.ToString).extension
                Me.Modele.Visible = True
            Case 2
                open_profile("pal")
                Extension.Text = find_profile(Me.Modele.Text.ToString).extension
                Me.Modele.Visible = True
            Case 3
                open_profile("ntsc")
                Extension.Text = find_profile(Me.Modele.Text.ToString).extension
                Me.Modele.Visible = True
            Case 4 ' Mobile
                open_profile("mobile")
                Extension.Text = find_profile(Me.Modele.Text.ToString).extension
                Me.Modele.Visible = True
            Case 5 ' Audio
                open_profile("audio")
                ' The upper-cased profile extension is added to Extension's items when the current
                ' text differs, so it can then be shown.
                If Extension.Text <> UCase(find_profile(Me.Modele.Text.ToString).extension) Then
                    Extension.Items.Add(UCase(find_profile(Me.Modele.Text.ToString).extension))
                End If
                Extension.Text = find_profile(Me.Modele.Text.ToString).extension
                Me.Modele.Visible = True
            Case 6 'Quicktime
                open_profile("quicktime")
                Extension.Text = find_profile(Me.Modele.Text.ToString).extension
                Me.Modele.Visible = True
        End Select



    End Sub


    ''' <summary>
    ''' Choosing any codec after the first entry switches Categorie to index 0, which loads the
    ''' empty profile and hides Modele.
    ''' </summary>
    Private Sub Codec_Video_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Codec_Video.SelectedIndexChanged
        'Le CODEC VIDEO
        If sender.selectedindex <> 0 Then Me.Categorie.SelectedIndex = 0
        'Spécial Adobe Flash
        If sender.text = "Flash" Then
            ' The extension follows the codec name; names not listed leave Extension unchanged.
            Extension.Text = "FLV"
        ElseIf sender.text = "x264" Then
            Extension.Text = "MP4"
        ElseIf sender.text = "MPEG1" Or sender.text = "MPEG2" Or sender.text = "DVD" Then
            Me.Extension.Text = "MPG"
        ElseIf sender.text = "DV" Or sender.text = "XVID" Or sender.text = "DVIX" Or sender.text = "MPEG4" Or sender.text = "mjpeg" Then
            Me.Extension.Text = "AVI"
        ElseIf sender.text = "Windows Media" Then
            Me.Extension.Text = "WMV"
        ElseIf sender.text = "DNxHD" Then
            Me.Extension.Text = "MOV"
        End If
    End Sub

    ''' <summary>
    ''' Like the video codec, a non-first audio codec moves Categorie to index 0.
    ''' </summary>
    Private Sub Codec_Audio_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Codec_Audio.SelectedIndexChanged
        'Le CODEC audio
        If sender.selectedindex <> 0 Then Me.Categorie.SelectedIndex = 0
    End Sub

    Private Sub Modele_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Modele.SelectedIndexChanged
        ' Same add-then-set step as the audio case of Categorie, so the profile's extension is
        ' always one of the items.
        If Extension.Text <> UCase(find_profile(Me.Modele.Text.ToString).extension) Then
            Extension.Items.Add(UCase(find_profile(Me.Modele.Text.ToString).extension))
        End If
        Extension.Text = find_profile(Me.Modele.Text.ToString).extension
    End Sub

    Private Sub Extension_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Extension.SelectedIndexChanged
        Dim element As ListViewItem
        For Each element In Me.ListView1.Items
            ' Column 1 holds the source path, so this rebuilds every destination name with the
            ' current folder and mask.
            element.SubItems(2).Text = make_filename(element.SubItems(1).Text, "", Me.PathDest.Text, Me.mask_file.Text, "")
        Next
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        'Le bouton permettant de choisir le nouveau dossier
        Dim myfolderbrowser As New FolderBrowserDialog
        myfolderbrowser.Description = "Choisir un dossier pour copier les fichiers à convertir"
        myfolderbrowser.ShowNewFolderButton = True
        ' Assigning PathDest.Text runs PathDest_TextChanged at once, so the refresh loop below
        ' already sees the path with its trailing backslash.
        myfolderbrowser.SelectedPath = Me.PathDest.Text
        If myfolderbrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.PathDest.Text = myfolderbrowser.SelectedPath
            Dim element As ListViewItem
            For Each element In Me.ListView1.Items
                element.SubItems(2).Text = make_filename(element.SubItems(1).Text, "", Me.PathDest.Text, Me.mask_file.Text, "")
            Next
        End If
    End Sub

    Private Sub PathDest_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PathDest.TextChanged
        ' Each assignment to sender.text re-enters this handler; the second pass finds the
        ' backslash (or an empty string) and stops.
        If sender.text.ToString = "" Then
            Exit Sub
        End If
        Dim ModepathDest As DirectoryInfo
        ModepathDest = New DirectoryInfo(sender.text.ToString)
        ' Any text that isn't an existing directory is cleared.
        If ModepathDest.Exists = True Then
            'Corriger la fin du chemin
            If Strings.Right(sender.text.ToString, 1) <> "\" Then sender.text = sender.text + "\"
        Else
            'mauvais chemin, effacer
            sender.text = ""
        End If
    End Sub

    ''' <summary>
    ''' Lets the user refresh destination names by hand, for example after editing mask_file.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim element As ListViewItem
        For Each element In Me.ListView1.Items
            element.SubItems(2).Text = make_filename(element.SubItems(1).Text, "", Me.PathDest.Text, Me.mask_file.Text, "")
        Next
    End Sub

    ''' <summary>
    ''' One flag enables or disables all of these controls together; False locks them and True
    ''' restores them.
    ''' </summary>
    Public Sub FormActivate(ByVal etat As Boolean)
        'Disactive la form pendant le xvid
        Me.TabControl1.Enabled = etat
        Me.GroupBox3.Enabled = etat
        Me.GroupBox2.Enabled = etat
        Me.GroupBox1.Enabled = etat
        Me.Button7.Enabled = etat
        Me.Button8.Enabled = etat
        Me.Button9.Enabled = etat
        Me.TrackBar1.Enabled = etat
        Me.PictureBox1.Enabled = etat

    End Sub

    ''' <summary>
    ''' Returns 0 only when the sum is 0: category 0 with every combo at 0 gives 0, category 2 with
    ''' every combo at 0 gives -1, and category 0 with one combo at index 3 gives 3.
    ''' </summary>
    Public Function isautomatique() As Integer
        '0 = Automatique
        'Différente de 0 non automatique
        Dim retour As Integer
        Dim ctrl As Control
        Dim stype As Type
        If Me.Categorie.SelectedIndex > 0 Then
            retour = -1
        End If
        ' Only direct children of GroupBox4 whose runtime type name is exactly ComboBox are
        ' counted, and each adds its SelectedIndex.
        For Each ctrl In Me.GroupBox4.Controls
            stype = ctrl.GetType
            If stype.Name = "ComboBox" Then
                Dim combo As ComboBox
                combo = CType(ctrl, ComboBox)
                retour = retour + combo.SelectedIndex
            End If
        Next
        Return retour
    End Function

End Class

''' <summary>
''' Writes an HTML index page of the checked videos in Form1.ListView1, taking each video's path
''' from the item's second column. makehtml writes the page header, empties and recreates a
''' thumbnail folder, then adds one table row per checked item. Each row holds media details read
''' through getinfofile, plus the thumbnails from html_add_picture. html_add_picture gets the open
''' file number from makehtml and writes its IMG tags straight into the same output. Progress is
''' shown on Form1 while the loop runs.
''' </summary>
Module html
    Sub makehtml(ByVal filename As String)
        Dim f As Integer
        Dim item As ListViewItem
        Dim fichiercreation As IO.FileInfo
        f = FreeFile()
        FileOpen(f, filename, OpenMode.Output)

        PrintLine(f, "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN"">")
        PrintLine(f, "<HTML>")
        PrintLine(f, "<head>")
        PrintLine(f, "<title>Index des séquences</title>")
        PrintLine(f, "</head>")
        PrintLine(f, "<body>")
        PrintLine(f, "<br><table border><CAPTION>Détails des séquences vidéos</CAPTION>")
        PrintLine(f, "<TR><TH>Informations</TH><TH>Images</TH></TR>")
        Try
            ' The thumbnail folder is deleted with all its contents and then recreated, so images
            ' from an earlier run never remain. If either step fails, the message is shown and the
            ' page is still written.
            If My.Computer.FileSystem.DirectoryExists(sans_extension(filename)) = True Then
                My.Computer.FileSystem.DeleteDirectory(sans_extension(filename), FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If

            My.Computer.FileSystem.CreateDirectory(sans_extension(filename))
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        For Each item In Form1.ListView1.Items
            If item.Checked Then
                Form1.LabelProgress.Visible = True
                ' The counter shows ProgressBar1.Value + 1 against the number of checked items, so
                ' the bar's value on entry decides where numbering starts. DoEvents lets the label
                ' repaint during the long per-file work.
                Form1.LabelProgress.Text = "Création d'index pour " & getinfofile(item.SubItems(1).Text, "FileName", StreamKind.General) & " (" & Form1.ProgressBar1.Value + 1 & "/" & Form1.ListView1.CheckedItems.Count & ")"
                Application.DoEvents()
                PrintLine(f, "<TR><TD>")
                PrintLine(f, "Nom source   : <A href=" & Chr(34) & item.SubItems(1).Text & Chr(34) & " >" & extraire_filename(item.SubItems(1).Text, True) & "</A>")
                fichiercreation = New System.IO.FileInfo(item.SubItems(1).Text)
                PrintLine(f, "<BR>Date création : " & fichiercreation.CreationTime)
                PrintLine(f, "<BR>Durée : " & getinfofile(item.SubItems(1).Text, "Duration/String1", StreamKind.General) & " (" & getinfofile(item.SubItems(1).Text, "FrameCount", StreamKind.Visual) & ")")
                PrintLine(f, "<BR>Codec video : " & getinfofile(item.SubItems(1).Text, "Format", StreamKind.Visual))
                PrintLine(f, "<BR>Dimension : " & getinfofile(item.SubItems(1).Text, "Width", StreamKind.Visual) & "x" & getinfofile(item.SubItems(1).Text, "Height", StreamKind.Visual))
                PrintLine(f, "<BR>DAR (PAR) : " & getinfofile(item.SubItems(1).Text, "DisplayAspectRatio/String", StreamKind.Visual) & " (" & getinfofile(item.SubItems(1).Text, "PixelAspectRatio", StreamKind.Visual) & ")")
                PrintLine(f, "<BR>Images/sec. : " & getinfofile(item.SubItems(1).Text, "FrameRate", StreamKind.Visual))
                PrintLine(f, "<BR>Codec audio : " & getinfofile(item.SubItems(1).Text, "Format", StreamKind.Audio))
                PrintLine(f, "</TD><TD>")
                ' Thumbnails are prefixed with the output file's name plus the item's list index,
                ' so two videos never share image names.
                html_add_picture(item.SubItems(1).Text, sans_extension(filename) & "\" & extraire_filename(filename, True) & "_" & item.Index, My.Settings.Vignette_nbr, f, sans_extension(filename))
                PrintLine(f, "</TD></TR>")
                Form1.LabelProgress.Visible = False
                Form1.ProgressBar1.Value += 1
                Application.DoEvents()
            End If

        Next
        PrintLine(f, "</body>")
        PrintLine(f, "</HTML>")
        FileClose(f)
    End Sub
    ''' <summary>
    ''' Extracts nbrvignette evenly spaced frames with ffmpeg and writes one IMG tag each into the
    ''' already open file fileid.
    ''' </summary>
    Sub html_add_picture(ByVal filename As String, ByVal output As String, ByVal nbrvignette As Integer, ByVal fileid As Integer, ByVal dossier As String)
        Dim ar As Double, hauteur As Integer, largeur As Integer, pas As Integer, num_image As Integer
        Dim time As String
        'On détermine l'aspect ratio de la vidéo
        ar = Val(getinfofile(filename, "AspectRatio", StreamKind.Visual))
        ' Val gives 0 when getinfofile returns no number. In that case the ffmpeg aspect value
        ' picks 16:9 if it is 16, and 4:3 otherwise.
        If ar = 0 Then
            If Val(getinfo_ffmpeg(filename, "aspectratio")) = 16 Then
                ar = 1.7777777777777777
            Else
                ar = 1.3333333333333333
            End If
        End If
        hauteur = My.Settings.Vignette_hauteur
        largeur = CInt(hauteur * ar)
        ' Width is rounded to an even number. For example, a height of 120 at 16:9 gives
        ' CInt(213.33) = 213, which becomes 212.
        largeur = largeur - (largeur Mod 2)
        num_image = 1
        ' For example, 1000 frames and 5 thumbnails give a step of Int(999/4) = 249. The frames
        ' taken are 1, 250, 499, 748 and 997.
        For pas = 1 To CInt(Val(getinfofile(filename, "FrameCount", StreamKind.Visual))) Step Math.Max(1, Int((CDbl(getinfofile(filename, "FrameCount", StreamKind.Visual)) - 1) / (nbrvignette - 1)))
            ' Pas arrondi vers le bas : jamais moins de nbrvignette images, et pas une de plus
            If num_image > nbrvignette Then Exit For
            ' Start of the frame, in whole seconds (never past the last frame), e.g. frame 126 at
            ' 25 fps gives 00:00:05.
            time = Format(TimeSerial(0, 0, Int((pas - 1) / Val(getinfofile(filename, "FrameRate", StreamKind.Visual)))), "HH:mm:ss")
            ' -y overwrites earlier images, and -vframes 1 keeps a single frame. Because -ss comes
            ' after -i, ffmpeg decodes up to that time before taking the frame.
            cli(get_ffmpeg() & " -y -i """ & filename & """ -s " & largeur & "x" & hauteur & " -vframes 1 -ss " & time & " -f mjpeg """ & output & "_" & num_image & ".jpg""")
            ' The image path is rebuilt from dossier and the image's file name, which matches
            ' where the output prefix from makehtml places the file.
            PrintLine(fileid, "<IMG SRC=""" & dossier & IO.Path.DirectorySeparatorChar & extraire_filename(output & "_" & num_image & ".jpg", True) & """>")
            num_image = num_image + 1
        Next pas

    End Sub
End Module

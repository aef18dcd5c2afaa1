Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Renvanor.MKV
Imports Renvanor.net.Module1
Imports Form1 = Renvanor.net.Form1
Imports Reglages = Renvanor.net.My.MySettings

''' <summary>
''' Renvanor.net : démarrage, import, destination, profils, aperçu, liste, storyboard, onglet
''' verrouillé, extraction d'images, mise à jour et menus (N1-N7, N13, N14, N16, N17), par la
''' fenêtre du programme et ses propres routines.
''' </summary>
Public Class NetJobsTests
    ''' <summary>Réglages par défaut (non licencié) pour toute la classe.</summary>
    Shared Sub New()
        ' Runs once before the class is first used. Every setting is reset to its declared default
        ' by converting the invariant default string to the property's type, so tests start
        ' unlicensed whatever an earlier run saved.
        For Each p As System.Configuration.SettingsProperty In Reglages.Default.Properties
            Reglages.Default(p.Name) = ComponentModel.TypeDescriptor.GetConverter(p.PropertyType).ConvertFromInvariantString(CStr(p.DefaultValue))
        Next
    End Sub

    ''' <summary>
    ''' Shorthand for the shared settings instance. Assignments through it change the live values
    ''' that the form reads.
    ''' </summary>
    Private Shared ReadOnly Property R As Reglages
        Get
            Return Reglages.Default
        End Get
    End Property

    ''' <summary>La fenêtre principale telle que le programme la démarre (Form1_Load), liste vide.</summary>
    Public Shared Function Fenetre() As Form1
        ' The My.Forms default instance is rebuilt when the previous one has been disposed, which
        ' is how N1 gets a fresh window after quitting.
        Dim f As Form1 = Global.Renvanor.net.My.MyProject.Forms.Form1
        ' Show raises the form's Load event, and DoEvents lets pending window messages run before
        ' controls are inspected.
        If Not f.Visible Then f.Show() : Application.DoEvents()
        ' Clearing the list lets every test count rows from zero, whatever earlier tests imported.
        f.ListView1.Items.Clear()
        Return f
    End Function

    ''' <summary>Clip 16/9 de 6 s à 25 images/s, avec son.</summary>
    Private Shared Function Clip169() As String
        ' fabrique only runs ffmpeg when the file is missing, so the clip is built once. Six
        ' seconds at 25 images/s gives 150 frames, which N6 adds to the 100 of the two-track clip.
        Return Videos.fabrique("net169.mp4", "-f lavfi -i testsrc=size=640x360:rate=25 -f lavfi -i sine=f=440 -t 6 -c:v libx264 -pix_fmt yuv420p -c:a aac")
    End Function

    ''' <summary>Clip importé et choisi (seule ligne sélectionnée), comme après un clic.</summary>
    Private Shared Function Importe(ByVal f As Form1, ByVal clip As String) As ListViewItem
        ' add_picture appends the clip, and the new row is taken to be the last one.
        f.add_picture(clip)
        ' Clearing every other selection makes the new row the only target of menu actions that
        ' work on selected rows.
        For Each i As ListViewItem In f.ListView1.Items
            i.Selected = False
        Next
        Dim l As ListViewItem = f.ListView1.Items(f.ListView1.Items.Count - 1)
        l.Selected = True
        Return l
    End Function

    Private Shared Function Fiche(ByVal l As ListViewItem) As fichier
        ' The row's Tag holds the clip's record, and the cast throws if the row carries any other
        ' type.
        Return CType(l.Tag, fichier)
    End Function

    ''' <summary>Nombre de couleurs relevées sur une grille : une vraie image en a plusieurs.</summary>
    Private Shared Function Couleurs(ByVal b As Image) As Integer
        Dim c As New HashSet(Of Integer), bm As New Bitmap(b)
        ' The step is a sixteenth of each side, at least 1. For 640x360, x steps by 40 (16
        ' columns) and y by 22 (17 rows). A one-colour frame gives 1, so tests ask for more than
        ' 4.
        For x As Integer = 0 To bm.Width - 1 Step Math.Max(1, bm.Width \ 16)
            For y As Integer = 0 To bm.Height - 1 Step Math.Max(1, bm.Height \ 16)
                c.Add(bm.GetPixel(x, y).ToArgb)
            Next
        Next
        Return c.Count
    End Function

    Private Shared Function Appel(ByVal t As Type, ByVal nom As String, ByVal ParamArray args() As Object) As Object
        ' Invoke gets no target, so the named method must be shared. The name must also match a
        ' single overload, or GetMethod returns Nothing or throws.
        Return t.GetMethod(nom, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance).Invoke(Nothing, args)
    End Function

    Private Shared Function Dossier(ByVal nom As String) As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "renvanor-tests", nom)
        ' The folder is wiped and recreated so files from a previous run can't satisfy the test's
        ' assertions.
        If Directory.Exists(d) Then Directory.Delete(d, True)
        Directory.CreateDirectory(d)
        Return d
    End Function

    <Fact>
    Public Sub N1_LaFenetreSouvreEtRetrouveSesValeursAuRedemarrage()
        Dim f As Form1 = Fenetre()
        ' Tabs 6 and 8 must still be in the control after startup, while tabs 7 and 10 are
        ' expected to be disposed.
        Assert.Contains(f.TabPage6, f.TabControl1.TabPages.Cast(Of TabPage))
        Assert.Contains(f.TabPage8, f.TabControl1.TabPages.Cast(Of TabPage))
        Assert.True(f.TabPage7.IsDisposed And f.TabPage10.IsDisposed)
        Assert.Equal(video_format.Count, f.Resolution.Items.Count)
        Assert.Equal("Destination", f.ListView1.Columns(2).Text)
        Assert.True(f.typefichier.Items.Count > 0 And f.DS_Video_Codec.Items.Count > 0)
        Assert.NotNull(f.Button9.Image)
        ' The current values are kept so they can be put back once the test has shown that they
        ' survive a restart.
        Dim ext As Integer = f.Extension.SelectedIndex, masque As String = f.mask_file.Text
        f.Extension.SelectedIndex = 2
        f.mask_file.Text = "%S_n1"
        ' Quitting through the menu must save the changed values and dispose the window. Fenetre
        ' then builds a new window whose load reads them back.
        f.QuitterToolStripMenuItem.PerformClick()
        Assert.True(f.IsDisposed)
        f = Fenetre()
        Assert.Equal(2, f.Extension.SelectedIndex)
        Assert.Equal("%S_n1", f.mask_file.Text)
        f.Extension.SelectedIndex = ext
        f.mask_file.Text = masque
        f.Close()
    End Sub

    <Fact>
    Public Sub N2_UnFichierDeposeDonneUneLigneCocheeAvecVignetteEtFiche()
        Dim f As Form1 = Fenetre(), clip As String = Videos.DeuxPistes()
        Deposer(f.ListView1, clip)
        Dim l As ListViewItem = f.ListView1.Items(0)
        ' A dropped file arrives checked, and its caption comes from the column mask. Sub-item 1
        ' is the source path and sub-item 2 the destination, ending in the source name and the
        ' chosen extension in lower case.
        Assert.True(l.Checked)
        Assert.Equal(mask_colonne(R.Mask_Colonne, clip), l.Text)
        Assert.Equal(clip, l.SubItems(1).Text)
        Assert.EndsWith("deuxpistes." & f.Extension.Text.ToLower, l.SubItems(2).Text)
        ' The thumbnail is stored in ImageList2 under the source path, so the same key finds it.
        Assert.Equal(clip, l.ImageKey)
        Assert.True(Couleurs(f.ImageList2.Images(clip)) > 4)
        With Fiche(l)
            ' Four seconds at 25 images/s gives 100 frames numbered 0 to 99. The display aspect
            ' 1.333 is 320/240, and the millisecond duration may differ from 4000 by up to 100.
            Assert.Equal(100, .duree)
            Assert.Equal(99, .fin)
            Assert.Equal(25.0, .fps)
            Assert.Equal(320, .width)
            Assert.InRange(.duree_en_ms, 3900, 4100)
            Assert.Equal(1.333, .dar, 3)
        End With
        ' Vignette par le stand-in DirectShow (makepicDS)
        R.Vignette_DS = "True"
        Try
            ' Emptying the image list first means any thumbnail found afterwards can only come
            ' from this import.
            f.ImageList2.Images.Clear()
            Importe(f, Clip169())
            Assert.True(Couleurs(f.ImageList2.Images(Clip169())) > 4)
        Finally
            R.Vignette_DS = "false"
        End Try
    End Sub

    <Fact>
    Public Sub N3_DossierCaseEtMasquesRefontLaColonneDestination()
        Dim f As Form1 = Fenetre(), clip As String = Videos.DeuxPistes(), d As String = Dossier("n3")
        Dim ancien As String = f.mask_file.Text
        Importe(f, clip)
        ' Ticking the box writes output next to the source and disables the destination folder
        ' field.
        f.CheckBox1.Checked = True
        Assert.False(f.PathDest.Enabled)
        ' Mask "%S_%E" gives the source name, an underscore and the source extension, here
        ' deuxpistes_mov. Button5 applies the mask to the listed rows.
        f.mask_file.Text = "%S_%E"
        f.Button5.PerformClick()
        ' Separators are turned into "/" before comparing, since the program's paths can keep "\".
        Assert.Equal(Path.Combine(Path.GetDirectoryName(clip), "deuxpistes_mov." & f.Extension.Text.ToLower), f.ListView1.Items(0).SubItems(2).Text.Replace("\", "/"))
        f.CheckBox1.Checked = False
        ' Once the box is cleared, the typed folder is used. Picking MPG alone rewrites the
        ' column, without Button5.
        f.PathDest.Text = d
        f.Extension.SelectedIndex = f.Extension.FindStringExact("MPG")
        Assert.Equal(d & "/deuxpistes_mov.mpg", f.ListView1.Items(0).SubItems(2).Text.Replace("\", "/"))
        ' The mask and folder are put back, and the box is left cleared.
        f.mask_file.Text = ancien
        f.PathDest.Text = ""
    End Sub

    <Fact>
    Public Sub N4_CategorieModeleEtCodecChoisissentLExtensionEtLesReglagesAutomatiquesSontGardes()
        Dim f As Form1 = Fenetre()
        ' Category 2 brings model DVD PAL 4/3 and the MPG extension. Each later choice of model or
        ' category brings its own extension.
        f.Categorie.SelectedIndex = 2
        Assert.Equal("DVD PAL 4/3", f.Modele.Text)
        Assert.Equal("MPG", f.Extension.Text)
        f.Modele.SelectedIndex = f.Modele.FindStringExact("DV PAL")
        Assert.Equal("AVI", f.Extension.Text)
        f.Categorie.SelectedIndex = 5
        Assert.Equal("MP3", f.Extension.Text)
        ' Choosing a video codec by hand drops the category back to index 0, and x264 gives MP4.
        f.Codec_Video.SelectedIndex = f.Codec_Video.FindStringExact("x264")
        Assert.Equal(0, f.Categorie.SelectedIndex)
        Assert.Equal("MP4", f.Extension.Text)
        f.Bitrate_video.SelectedIndex = 2
        ' The menu item stores the current values as the automatic settings. Reload rereads them
        ' from storage, so the asserts check what was saved, not what is in memory.
        f.VideoToolStripMenuItem.PerformClick()
        R.Reload()
        Assert.Equal("x264", R.Auto_Codec_Video)
        Assert.Equal(f.Bitrate_video.Text, R.Auto_Bitrate_Video)
        ' Resetting everything to automatic puts the codec back on index 0, and isautomatique then
        ' returns 0.
        f.DéfinirSurToutSurAutomatiqueToolStripMenuItem.PerformClick()
        Assert.Equal(0, f.Codec_Video.SelectedIndex)
        Assert.Equal(0, f.isautomatique())
    End Sub

    <Fact>
    Public Sub N5_VisualiserMontreLesInfosEtUneImage()
        Dim f As Form1 = Fenetre()
        Importe(f, Videos.DeuxPistes())
        ' The preview reads the selected clip: 320x240, 25 images/s and AAC audio, and it shows a
        ' frame.
        f.VisualiserToolStripMenuItem.PerformClick()
        Assert.Equal("320x240", f.InfoLbl5.Text)
        Assert.StartsWith("25", f.InfoLbl9.Text)
        Assert.Equal("AAC", f.InfoLbl11.Text)
        Assert.True(Couleurs(f.PictureBox1.Image) > 4)
        ' Le curseur du lecteur place le graphe du clip à l'image 50, soit 2 s à 25 i/s.
        f.TrackBar1.Value = 50
        Gestionnaires.Appel(f, "TrackBar1_Scroll", f.TrackBar1)
        Assert.Equal(2.0, f.mp.CurrentPosition, 2)
    End Sub

    <Fact>
    Public Sub N6_TriCochesTotauxFormatsFicheEtEffacement()
        Dim f As Form1 = Fenetre()
        Dim a As ListViewItem = Importe(f, Videos.DeuxPistes()), b As ListViewItem = Importe(f, Clip169())
        ' The protected ListView handler is invoked directly to act as a click on the source-path
        ' header. A second click must reverse the order, so the first row changes.
        Dim clic As MethodInfo = GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        clic.Invoke(f.ListView1, New Object() {New ColumnClickEventArgs(1)})
        Dim premier As String = f.ListView1.Items(0).SubItems(1).Text
        clic.Invoke(f.ListView1, New Object() {New ColumnClickEventArgs(1)})
        Assert.NotEqual(premier, f.ListView1.Items(0).SubItems(1).Text)
        ' Only the selected row b loses its check, while a keeps its check. The other select-all
        ' item then checks rows again.
        f.DésactiverToutToolStripMenuItem.PerformClick()
        Assert.False(b.Checked)
        Assert.True(a.Checked)
        f.SélectionnerToutToolStripMenuItem1.PerformClick()
        Assert.True(b.Checked)
        ' Ce que « Informations » additionne : images et secondes de chaque fiche
        Assert.Equal(250, Fiche(a).duree + Fiche(b).duree)
        Assert.Equal(10, Fiche(a).duree / Fiche(a).fps + Fiche(b).duree / Fiche(b).fps)
        ' Formats du menu sur le clip choisi (640x360, 25 images/s)
        f.DAR43ToolStripMenuItem.PerformClick()
        Assert.Equal(0.75, Fiche(b).par, 3)
        f.ToolStripMenuItem6.PerformClick()
        Assert.Equal(64 / 45, Fiche(b).par, 6)
        ' The menu's text field commits its value when it loses focus, which is invoked directly
        ' here. Typing 2.35 gives a pixel aspect of 2.35/1.778 ≈ 1.322.
        f.ToolStripMenuItem7.Text = "2.35"
        GetType(ToolStripControlHost).GetMethod("OnLostFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ToolStripMenuItem7, New Object() {EventArgs.Empty})
        Assert.Equal(2.35, Fiche(b).dar, 3)
        Assert.Equal(2.35 / (640 / 360), Fiche(b).par, 3)
        ' Form4 modifie la fiche de la ligne choisie
        fichier_temp = Fiche(b)
        Dim f4 As Renvanor.net.Form4 = Global.Renvanor.net.My.MyProject.Forms.Form4
        f4.Show()
        ' Start and end are typed in reverse order, and the record ends up with start 10 and end
        ' 40.
        f4.Debut_NUD.Value = 40
        f4.Fin_NUD.Value = 10
        f4.Dar_TB.Text = "16:9"
        f4.Rognage_CB.Checked = True
        f4.OK_Button.PerformClick()
        f4.Close()
        Assert.Equal(10, Fiche(b).debut)
        Assert.Equal(40, Fiche(b).fin)
        Assert.True(Fiche(b).rognage)
        ' Erasing removes only the selected row b, and the row left is the same object as a.
        f.EffacerToolStripMenuItem1.PerformClick()
        Assert.Equal(1, f.ListView1.Items.Count)
        Assert.Same(a, f.ListView1.Items(0))
    End Sub

    <Fact>
    Public Sub N7_LeStoryboardEcritLaPageEtNVignettesRepartiesParClipCoche()
        ' 100 images : pas de 24 pour 5 vignettes (1, 25, 49, 73, 97), de 33 pour 4, de 99 pour 2
        Dim f As Form1 = Fenetre(), d As String = Dossier("n7")
        Importe(f, Videos.DeuxPistes())
        ' The second clip is unchecked, so the page must not list it.
        Importe(f, Clip169()).Checked = False
        Try
            For Each n As Integer In New Integer() {5, 4, 2}
                Dim page As String = Path.Combine(d, "index" & n & ".htm")
                R.Vignette_nbr = n
                Global.Renvanor.net.html.makehtml(page)
                Dim texte As String = File.ReadAllText(page, System.Text.Encoding.Default)
                Assert.Contains("deuxpistes.mov", texte)
                Assert.DoesNotContain("net169", texte)
                Dim images As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(texte, "<IMG SRC=""([^""]+)"">")
                Assert.Equal(n, images.Count)
                For Each m As System.Text.RegularExpressions.Match In images
                    ' Le navigateur lit le chemin tel quel : séparateur du système.
                    Dim i As String = m.Groups(1).Value
                    ' The thumbnails sit in a folder named after the page without its extension,
                    ' next to the page.
                    Assert.StartsWith(Path.Combine(d, "index" & n) & "/", i)
                    Using im As Image = Image.FromFile(i)
                        Assert.True(Couleurs(im) > 4, i)
                    End Using
                Next
            Next
        Finally
            ' Restored even when an assertion fails.
            R.Vignette_nbr = "5"
        End Try
    End Sub

    <Fact>
    Public Sub N13_LOngletCopieEstVerrouilleSansLicence()
        Dim f As Form1 = Fenetre()
        ' An empty key grants no licence. The count check keeps the loop from passing on an empty
        ' tab.
        Assert.False(get_licence(""))
        Assert.True(f.TabPage4.Controls.Count > 0)
        For Each c As Control In f.TabPage4.Controls
            Assert.False(c.Enabled, c.Name)
        Next
    End Sub

    <Fact>
    Public Sub N14_Form6EnregistreLImageCouranteEtNImagesDuClip()
        Dim f As Form1 = Fenetre(), d As String = Dossier("n14")
        Importe(f, Clip169())
        Dim f6 As Renvanor.net.Form6 = Global.Renvanor.net.My.MyProject.Forms.Form6
        f6.Show()
        ' DoEvents lets the form load and draw its preview of the selected clip before the preview
        ' is checked.
        Application.DoEvents()
        Assert.True(Couleurs(f6.PictureBox1.Image) > 4)
        ' Form6's private fields are read by reflection, so getimage gets the same preview size
        ' and aspect as the form.
        Dim champ As Func(Of String, Object) = Function(n) GetType(Renvanor.net.Form6).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f6)
        ' Button2, sous la boîte d'enregistrement : l'image à la position du curseur
        f6.TrackBar1.Value = 50
        For Each fmt As Imaging.ImageFormat In New Imaging.ImageFormat() {Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Png, Imaging.ImageFormat.Tiff}
            Dim img As String = Path.Combine(d, "courante." & fmt.ToString)
            ' The frame at slider position 50 is saved in each format. Reading it back and
            ' comparing RawFormat shows the file was really encoded in that format.
            f6.getimage(f6.Tag, f6.PictureBox1, champ("preview_w"), champ("preview_h"), f6.TrackBar1.Value, champ("ar")).Save(img, fmt)
            Using im As Image = Image.FromFile(img)
                Assert.Equal(fmt.Guid, im.RawFormat.Guid)
                Assert.True(Couleurs(im) > 4)
            End Using
        Next
        ' Button1, sous la boîte du dossier : N images réparties, numérotées, au format choisi
        f6.ComboBox1.SelectedIndex = 2
        f6.TrackBar1.Value = 3
        f6.openDS(f6.Tag, f6.PictureBox1)
        ' Val reads the leading number of the duration text and gives 0 if there is none.
        f6.savepic(Clip169(), d, Val(getinfofile(Clip169(), "Duration", StreamKind.Visual)), f6.TrackBar1.Value)
        f6.Close()
        ' The images go to a subfolder named after the clip and are numbered from 000001. Sorting
        ' makes the order independent of the file system.
        Dim images() As String = Directory.GetFiles(Path.Combine(d, "net169"), "*.png")
        Array.Sort(images)
        Assert.Equal(New String() {"000001.png", "000002.png", "000003.png"}, images.Select(Function(i) Path.GetFileName(i)).ToArray)
        Dim tailles As New HashSet(Of Long)
        For Each i As String In images
            Using im As Image = Image.FromFile(i)
                ' Each image keeps the source width of 640. Three distinct file sizes show that
                ' the three images are different frames.
                Assert.Equal(640, im.Width)
                Assert.True(Couleurs(im) > 4)
            End Using
            tailles.Add(New FileInfo(i).Length)
        Next
        Assert.Equal(3, tailles.Count)
    End Sub

    <Fact>
    Public Sub N16_LaMiseAJourLitVersionsIniALAdresseDuReglage()
        ' Port 0 lets the system choose a free port. The listener is stopped so the Python server
        ' can bind to that port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "update-net"))
        ' python3's http.server serves the stub folder, found five levels above the output folder,
        ' on loopback only.
        Dim serveur As Process = Process.Start(New ProcessStartInfo("python3", "-m http.server " & port & " --bind 127.0.0.1 --directory """ & stubs & """") With {.UseShellExecute = False, .RedirectStandardError = True})
        ' The update type is looked up by name, and its methods are called through Appel, so they
        ' must be shared.
        Dim ancienne As String = R.Update_Uri, t As Type = GetType(Renvanor.net.Form1).Assembly.GetType("Renvanor.net.miseajournet")
        ' The concatenation expects the temp folder path to end with a separator. The version text
        ' is built from this assembly's version.
        Dim ini As String = GetTempDir_Windows() & "versions.ini", version As String = String.Format("Version {0}", t.Assembly.GetName().Version)
        Try
            Dim base As String = "http://127.0.0.1:" & port & "/"
            ' Polls up to 50 times, 100 ms apart (about 5 s), until the server answers.
            For essai As Integer = 1 To 50
                Try
                    Using c As New WebClient
                        c.DownloadString(base)
                    End Using
                    Exit For
                Catch ex As WebException
                    Threading.Thread.Sleep(100)
                End Try
            Next
            ' The default update address must be unchanged before the test overrides it.
            Assert.Equal("http://updates.example/versions.ini", R.Properties("Update_Uri").DefaultValue)
            R.Update_Uri = base & "versions.ini"
            Appel(t, "download_file", R.Update_Uri, ini)
            ' INI_Charger returns the key's value from the section, or an empty string when the
            ' key is absent.
            Assert.Equal("2.0.0.0", Appel(t, "INI_Charger", ini, "RENVANOR.NET", "Version"))
            Assert.Equal("", Appel(t, "INI_Charger", ini, "RENVANOR.NET", "Absente"))
            Assert.True(Appel(t, "Compare_Version", version, "2.0.0.0"))
            Dim lien As String = Appel(t, "INI_Charger", ini, "RENVANOR.NET", "URL")
            Assert.EndsWith("/Renvanor.net.exe", lien)
            ' The file name for the download comes from the INI's URL, and the downloaded file is
            ' read back as text.
            Appel(t, "download_file", base & "Renvanor.net.exe", GetTempDir_Windows() & "Renvanor.net.exe")
            Assert.StartsWith("Stand-in", File.ReadAllText(GetTempDir_Windows() & "Renvanor.net.exe"))
            R.Update_Uri = base & "ancienne.versions.ini"
            Appel(t, "download_file", R.Update_Uri, ini)
            Assert.False(Appel(t, "Compare_Version", version, Appel(t, "INI_Charger", ini, "RENVANOR.NET", "Version")))
        Finally
            R.Update_Uri = ancienne
            ' Kill then WaitForExit, so the process and its port are gone before the next test.
            serveur.Kill()
            serveur.WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub N17_SelectionnerToutPuisEffacerVidentLaListe()
        Dim f As Form1 = Fenetre()
        Importe(f, Videos.DeuxPistes())
        Importe(f, Clip169())
        ' This select-all item selects rows rather than checking them, and this erase item deletes
        ' every selected row.
        f.SélectionnerToutToolStripMenuItem.PerformClick()
        Assert.Equal(2, f.ListView1.SelectedItems.Count)
        f.EffacerToolStripMenuItem.PerformClick()
        Assert.Equal(0, f.ListView1.Items.Count)
    End Sub

    <Fact>
    Public Sub MasqueEtNomDeSortie()
        Dim f As Form1 = Fenetre(), clip As String = Path.Combine(Dossier("masque"), "deuxpistes.mkv")
        ' Copying as .mkv makes %E give "mkv", and the Dossier folder makes %D give "masque".
        File.Copy(Videos.DeuxPistes(), clip)
        File.SetLastWriteTime(clip, New Date(2001, 2, 3, 4, 5, 0))
        ' With Date_Source 0, dates come from the creation time. %Y-%M-%J %H:%N is year-month-day
        ' hour:minute.
        Assert.Equal(File.GetCreationTime(clip).ToString("yyyy-MM-dd HH:mm") & " deuxpistes.mkv masque", mask_colonne("%Y-%M-%J %H:%N %S.%E %D", clip))
        R.Date_Source = 1
        Try
            ' Date_Source 1 switches to the last write time, which was fixed above.
            Assert.Equal("2001-02-03 04:05", mask_colonne("%Y-%M-%J %H:%N", clip))
        Finally
            R.Date_Source = 0
        End Try
        Dim dir As String = Path.GetDirectoryName(clip), ancien As String = f.Mask_dir.Text
        f.CheckBox1.Checked = False
        ' Mask_dir "%E" adds a subfolder named after the source extension.
        f.Mask_dir.Text = "%E"
        ' With an empty folder argument, output goes beside the source in mkv/, with suffix "_x"
        ' and extension "avi". With "/d", mask "%S" and no extension, the Extension box's
        ' lower-case text is used.
        Assert.Equal(dir & "/mkv/deuxpistes_x.avi", make_filename(clip, "_x", "", "", "avi").Replace("\", "/"))
        Assert.Equal("/d/mkv/deuxpistes." & f.Extension.Text.ToLower, make_filename(clip, "", "/d", "%S", "").Replace("\", "/"))
        f.CheckBox1.Checked = True
        ' With the box ticked, "/d" is ignored, and ".MP4" becomes ".mp4" with no doubled dot.
        Assert.Equal(dir & "/mkv/deuxpistes.mp4", make_filename(clip, "", "/d", "", ".MP4").Replace("\", "/"))
        f.CheckBox1.Checked = False
        f.Mask_dir.Text = ancien
    End Sub

    <Fact>
    Public Sub FormatsSaisisParExpressionEtParForm4()
        ' Evaluate computes arithmetic and treats ":" as division. Text it can't compute, such as
        ' "abc" or "4:", comes back unchanged.
        Assert.Equal("1.25", Evaluate("720 / 576"))
        Assert.Equal(16 / 9, CDbl(Evaluate("16:9")), 9)
        Assert.Equal("9", Evaluate("(1+2)*3"))
        Assert.Equal("abc", Evaluate("abc"))
        Assert.Equal("4:", Evaluate("4:"))
        ' Form4 : le DAR saisi recalcule le PAR par la taille de l'image, et l'inverse
        fichier_temp = New fichier With {.width = 720, .height = 576, .duree = 10}
        Dim f4 As Renvanor.net.Form4 = Global.Renvanor.net.My.MyProject.Forms.Form4
        f4.Show()
        ' OnValidated is invoked directly, as when focus leaves a field.
        Dim valide As MethodInfo = GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance)
        f4.Dar_TB.Text = "16/9"
        valide.Invoke(f4.Dar_TB, New Object() {EventArgs.Empty})
        ' PAR = (16/9)/1.25 ≈ 1.4222, shown as "1.422". The other way, DAR = (16/15)×1.25 ≈
        ' 1.3333.
        Assert.Equal("1.422", f4.Par_TB.Text)
        f4.Par_TB.Text = "16:15"
        valide.Invoke(f4.Par_TB, New Object() {EventArgs.Empty})
        Assert.Equal("1.333", f4.Dar_TB.Text)
        f4.Close()
    End Sub
End Class

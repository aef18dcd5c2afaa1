Imports System.Reflection
Imports System.Net
Imports System.Net.Sockets
Imports Renvanor.MKV

''' <summary>
''' Renvanor MKV : destination, liste de conversion, calculatrice, mise à jour, licence, zone de
''' notification et dossiers (M14 à M24) par les contrôles du programme.
''' </summary>
Public Class MkvBatchTests
    ''' <summary>
    ''' Five folders up from the test binaries' base directory; the stubs folder used by the update
    ''' and file-manager tests (update-mkv, explorer) is looked up under this root, so the depth of
    ''' the output folder matters.
    ''' </summary>
    Private Shared ReadOnly racine As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))

    ''' <summary>
    ''' Lance un événement protégé d'un contrôle (OnValidating, OnMouseDoubleClick…), comme le fait Windows.
    ''' </summary>
    Private Shared Sub Evenement(ByVal c As Control, ByVal nom As String, ByVal e As EventArgs)
        ' Looks up the protected On… method by name on the control's runtime type, among
        ' non-public instance methods, and invokes it with e alone, so e must be the EventArgs
        ' subclass that method takes; an unknown name gives Nothing and Invoke then throws.
        c.GetType.GetMethod(nom, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
    End Sub

    ''' <summary>
    ''' Exécute une étape qui ouvre des fenêtres modales et ferme chacune dès qu'elle s'affiche (avec
    ''' la réponse donnée) ; renvoie le type et le texte de chacune.
    ''' </summary>
    Private Shared Function Modales(ByVal etape As Action, Optional ByVal reponse As DialogResult = DialogResult.Cancel) As List(Of String)
        Dim vues As New List(Of String)
        ' Snapshot of the forms already open, so the timer only closes windows that appear during
        ' the step and never the main form being tested.
        Dim avant As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList
        ' Tick only exists on the Windows Forms timer, which runs on the UI thread, so it still
        ' fires inside the message loop of a dialog that blocks etape, every 300 ms.
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               ' Copied to an array first because closing a form removes it from
                               ' OpenForms while the loop is running.
                               For Each fm As Form In Application.OpenForms.Cast(Of Form).ToArray
                                   ' Each new visible form is recorded as TypeName:Text;
                                   ' DialogResult is set before Close so the blocked ShowDialog
                                   ' returns reponse (Cancel by default, OK in the preferences
                                   ' reset).
                                   If Not avant.Contains(fm) AndAlso fm.Visible Then vues.Add(fm.GetType.Name & ":" & fm.Text) : fm.DialogResult = reponse : fm.Close()
                               Next
                           End Sub
        t.Start()
        Try
            etape()
        Finally
            t.Stop()
        End Try
        ' Empty when the step showed no window, otherwise one entry per dialog in the order the
        ' ticks found them.
        Return vues
    End Function

    <Fact>
    Public Sub M14_DestinationTapeeDossierChoisiEtConteneur()
        Dim f As Form1 = MkvTests.Principal()
        ' Dropping the clip on the form loads it as the current job held in export; any window the
        ' load shows is dismissed.
        Modales(Sub() Deposer(f, Videos.DeuxPistes()))
        Dim source As String = Path.GetDirectoryName(export.sourcefile)
        Dim tb As TextBox = f.Destination_TB
        ' Un nom seul va dans le dossier de la source, avec l'extension du conteneur.
        f.RadioButton1.Checked = True
        ' Un dossier du même nom à côté reste intact.
        Dim homonyme As String = Directory.CreateDirectory(Path.Combine(source, "film")).FullName
        File.WriteAllText(Path.Combine(homonyme, "garde.txt"), "")
        tb.Text = "film"
        Evenement(tb, "OnValidating", New ComponentModel.CancelEventArgs)
        ' With RadioButton1 the container is mkv, so the bare name film becomes <source
        ' folder>/film.mkv, and validation writes that full path back into the box.
        Assert.Equal(Path.Combine(source, "film.mkv"), Path.GetFullPath(export.destination))
        Assert.True(File.Exists(Path.Combine(homonyme, "garde.txt")))
        Assert.Equal(export.destination, tb.Text)
        ' Switching to RadioButton2 rewrites only the extension of the stored destination,
        ' film.mkv becoming film.mp4.
        f.RadioButton2.Checked = True
        Assert.EndsWith("film.mp4", export.destination)
        ' Un dossier absent ou un nom vide rend la destination précédente.
        Dim avant As String = export.destination
        tb.Text = "/nulle/part/film"
        Evenement(tb, "OnValidating", New ComponentModel.CancelEventArgs)
        ' The folder /nulle/part does not exist, so the box is reset to the destination held
        ' before.
        Assert.Equal(avant, tb.Text)
        tb.Text = ""
        Evenement(tb, "OnValidating", New ComponentModel.CancelEventArgs)
        Assert.Equal(avant, export.destination)
        ' Mes documents, puis le dossier choisi (ComboBox2.Tag), l'emportent sur le dossier tapé.
        f.ComboBox2.SelectedIndex = 1
        ' Index 1 puts the destination under the user's Documents folder.
        Assert.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.Personal), export.destination)
        Dim choisi As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "renvanor-dest")).FullName
        ' Index 2 with a folder in Tag stands for a folder the user chose; no_combobox2 is held
        ' True across the index change and the Tag assignment and cleared after.
        f.no_combobox2 = True
        f.ComboBox2.SelectedIndex = 2
        f.ComboBox2.Tag = choisi
        f.no_combobox2 = False
        ' Un fichier y tient la place du dossier de travail : celui-ci est créé dans le dossier temporaire.
        Dim bouche As String = Path.Combine(choisi, export.m_id.ToString)
        ' The blocking file is named after the job id, for example choisi/<m_id>, which is where
        ' the work folder would otherwise be created.
        File.WriteAllText(bouche, "")
        tb.Text = Path.Combine(source, "autre")
        Evenement(tb, "OnValidating", New ComponentModel.CancelEventArgs)
        File.Delete(bouche)
        ' Although the typed folder is the source's, the name autre lands in the chosen folder,
        ' and as mp4 because RadioButton2 is still checked.
        Assert.Equal(Path.Combine(choisi, "autre.mp4"), Path.GetFullPath(export.destination))
        Assert.True(Directory.Exists(export.pathwork), export.pathwork)
        Assert.StartsWith(Path.GetTempPath(), Path.GetFullPath(export.pathwork))
        ' Restores index 0 and mkv so these settings do not carry over to other tests using the
        ' form.
        f.ComboBox2.SelectedIndex = 0
        f.RadioButton1.Checked = True
    End Sub

    <Fact>
    Public Sub M15_ListeDupliqueeSupprimeeConvertieRechargeeEtVidee()
        Dim f As Form1 = MkvTests.Principal()
        ' Comme un clic sur l'onglet Liste : la liste a sa fenêtre, donc une sélection.
        f.TabControl1.SelectedTab = f.TabPage7
        ' DoEvents pumps the pending messages so the tab switch completes before the buttons and
        ' selections below.
        Application.DoEvents()
        ' Button12 empties the list, so the counts start at zero whatever earlier tests left in
        ' it.
        f.Button12.PerformClick()
        Assert.Equal(0, f.Batch_LV.Items.Count)
        ' Déposé sur la liste : une ligne en attente ; Ajouter met à jour ce même travail.
        Modales(Sub() Evenement(f.Batch_LV, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, {Videos.DeuxPistes()}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)))
        Assert.Equal(1, f.Batch_LV.Items.Count)
        ' Column 2 of a row shows the job's destination file name without its extension.
        Assert.Equal(Path.GetFileNameWithoutExtension(export.destination), f.Batch_LV.Items(0).SubItems(2).Text)
        f.Button8.PerformClick()
        Assert.Equal(1, f.Batch_LV.Items.Count)
        f.Batch_LV.Items(0).Selected = True
        f.DupliquerToolStripMenuItem.PerformClick()
        Assert.Equal(2, f.Batch_LV.Items.Count)
        ' Column 1 is the status, so a duplicate starts with the same status as the original.
        Assert.Equal(f.Batch_LV.Items(0).SubItems(1).Text, f.Batch_LV.Items(1).SubItems(1).Text)
        ' Clearing the selection first makes the copy the only selected row, so only it is
        ' deleted.
        f.Batch_LV.SelectedItems.Clear()
        f.Batch_LV.Items(1).Selected = True
        f.SupprimerToolStripMenuItem.PerformClick()
        Assert.Equal(1, f.Batch_LV.Items.Count)
        ' Double-clic : le travail de la ligne devient le travail en cours.
        export = Nothing
        f.Batch_LV.Items(0).Selected = True
        Evenement(f.Batch_LV, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
        Assert.True(export.Equals(f.Batch_LV.Items(0).Tag))
        ' Convertir la liste : la ligne reçoit son temps et le fichier existe.
        Modales(Sub() f.Button10.PerformClick())
        Dim etat As String = f.Batch_LV.Items(0).SubItems(1).Text
        ' After Button10 runs the list, the status column must hold something other than the
        ' pending text or Erreur, and the output file must exist.
        Assert.True(etat <> "en attente" AndAlso etat <> "Erreur", etat)
        Assert.True(File.Exists(export.destination))
        ' Une liste .clmkv déposée sur la fenêtre revient telle quelle.
        Dim liste As String = Path.Combine(Path.GetTempPath(), "renvanor-tests", "liste.clmkv")
        Using fs As Stream = File.Create(liste)
            ' A .clmkv file is a BinaryFormatter-serialized List(Of routine.fileexport); this one
            ' holds the current job, so dropping it appends one row to the one already there.
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(fs, New List(Of routine.fileexport) From {export})
        End Using
        Modales(Sub() Deposer(f, liste))
        Assert.Equal(2, f.Batch_LV.Items.Count)
        ' Clears the list so the rows do not reach later tests.
        f.Button12.PerformClick()
        Assert.Equal(0, f.Batch_LV.Items.Count)
    End Sub
    <Fact>
    Public Sub M16_ProjetEnregistreEtRouvert()
        Dim f As Form1 = MkvTests.Principal()
        Modales(Sub() Deposer(f, Videos.DeuxPistes()))
        f.RadioButton2.Checked = True
        f.DebitBitrate.Text = "2345"
        ' Ce que Button7 écrit sous sa boîte de dialogue.
        f.maj_export()
        Dim projet As String = Path.Combine(Path.GetTempPath(), "renvanor-tests", "projet.cmkv")
        Using fs As Stream = File.Create(projet)
            ' A .cmkv project holds a single serialized fileexport rather than a list.
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(fs, export)
        End Using
        ' The controls are moved away from the saved values, so the checks after the drop show the
        ' values came back from the file.
        f.RadioButton1.Checked = True
        f.DebitBitrate.Text = "1500"
        Modales(Sub() Deposer(f, projet))
        Assert.True(f.RadioButton2.Checked)
        Assert.Equal("2345", f.DebitBitrate.Text)
        f.RadioButton1.Checked = True
    End Sub

    <Fact>
    Public Sub M17_PrereglagesMemorisesAppliquesEtRelus()
        Dim f As Form1 = MkvTests.Principal()
        Modales(Sub() Deposer(f, Videos.DeuxPistes()))
        f.TabControl1.SelectedTab = f.TabPage1
        Application.DoEvents()
        Dim lv As ListView = f.LV_Presets
        ' n counts the presets before the test; the copies made below go at indices n and n+1.
        Dim n As Integer = lv.Items.Count
        ' Appliquer un préréglage interne en fait une copie, que Mémoriser ajoute à la liste.
        lv.Items(1).Selected = True
        Appel(f, "Button21_Click")
        Assert.Equal("Copie de " & lv.Items(1).Text, export.opts.titre)
        ' Button19 stores the applied copy as a new item at index n.
        Appel(f, "Button19_Click")
        Assert.Equal(n + 1, lv.Items.Count)
        Dim copie As ListViewItem = lv.Items(n)
        Assert.Equal(export.opts.titre, copie.Text)
        ' Renommer, décrire, dupliquer.
        Evenement(lv, "OnAfterLabelEdit", New LabelEditEventArgs(n, "mien"))
        Assert.Equal("mien", CType(copie.Tag, x264opts).titre)
        lv.SelectedItems.Clear()
        copie.Selected = True
        ' Setting the menu's description text writes it straight into the selected preset's Tag.
        f.Lv_preset_menu_description.Text = "à moi"
        Assert.Equal("à moi", CType(copie.Tag, x264opts).description)
        f.DupliquerToolStripMenuItem1.PerformClick()
        ' Duplicating a preset titled mien gives Copie de mien at index n+1.
        Assert.Equal("Copie de mien", lv.Items(n + 1).Text)
        ' Enregistrés dans un .cpr, supprimés (les internes restent), relus.
        Dim cpr As String = Path.Combine(Path.GetTempPath(), "renvanor-tests", "presets.cpr")
        f.save_allpreset(cpr)
        lv.SelectedItems.Clear()
        lv.Items(0).Selected = True
        copie.Selected = True
        lv.Items(n + 1).Selected = True
        ' Three items are selected, an internal one at index 0, the copy and its duplicate, yet
        ' Button20 removes only the two user presets, leaving n.
        Appel(f, "Button20_Click")
        Assert.Equal(n, lv.Items.Count)
        f.load_allpreset(cpr)
        ' Reading the .cpr adds both saved user presets back (n+2), and column 1 of the first one
        ' shows its description.
        Assert.Equal(n + 2, lv.Items.Count)
        Assert.Equal("à moi", lv.Items(n).SubItems(1).Text)
        ' Supprimer tout also spares the internal presets, so the count falls back to n.
        f.SupprimerToutToolStripMenuItem2.PerformClick()
        Assert.Equal(n, lv.Items.Count)
    End Sub

    <Fact>
    Public Sub M18_TailleEtDebitSeRepondent()
        Dim f As Form1 = MkvTests.Principal()
        Modales(Sub() Deposer(f, Videos.Boite()))
        ' Débit audio « Auto » : la calculatrice reçoit celui de la piste source.
        f.DebitMode.SelectedIndex = 0
        f.DebitAudio.SelectedIndex = 0
        ' The link shows the calculator as the My.Forms default instance, which is then read back;
        ' Auto hands it the source track's bitrate divided by 1000, so 128000 becomes 128.
        Modales(Sub() Appel(f, "LinkLabel1_LinkClicked", f.LinkLabel1, New LinkLabelLinkClickedEventArgs(Nothing)))
        Assert.Equal(CLng(Val(export.audiotrack(0).bitrate) / 1000), Global.Renvanor.MKV.My.MyProject.Forms.calc_debit.debit_audio)
        ' A fresh calculator with the job, 128 kbit/s of audio and the mkv mode; writing Taille
        ' recomputes Debit.
        Using c As New calc_debit
            c.lvi = export
            c.debit_audio = 128
            c.mode_calc = calc_debit.mode_calc_enum.mkv
            c.Taille.Text = "2"
            Dim debit As Integer = CInt(c.Debit.Text)
            ' 4 s : (2048 Ko - surcoût) × 8 × 1,024 / 4 s - 128 kbit/s d'audio.
            Assert.InRange(debit, 3900, 4200)
            ' Both boxes are emptied first so that writing the rate back recomputes the size from
            ' nothing, and the round trip must give 2 again.
            c.Taille.Text = ""
            c.Debit.Text = ""
            c.Debit.Text = debit.ToString
            Assert.Equal("2", c.Taille.Text)
            ' Une taille qui ne contient même pas l'audio donne une vidéo à 0.
            Assert.Equal("0", c.getDebit(0))
        End Using
    End Sub

    <Fact>
    Public Sub M19_ImageCaptureeEstLaVraieImage()
        Dim f As Form1 = MkvTests.Principal()
        Modales(Sub() Deposer(f, Videos.DeuxPistes()))
        ' Ce que "Capturer l'image" enregistre sous sa boîte de dialogue : l'image au temps donné.
        Using b As Drawing.Bitmap = framegrabber.grab(export.sourcefile, export.v_Width, export.v_Height, 1.0)
            Assert.Equal(320, b.Width)
            Dim couleurs As New HashSet(Of Integer)
            ' Samples row 60 every 40 pixels from x = 5, 8 points across 320, and asks for more
            ' than 4 distinct colours, which a blank or uniform frame would not give.
            For x As Integer = 5 To b.Width - 1 Step 40
                couleurs.Add(b.GetPixel(x, 60).ToArgb)
            Next
            Assert.True(couleurs.Count > 4)
        End Using
    End Sub

    <Fact>
    Public Sub M20_MiseAJourSelonLaVersionPubliee()
        ' Binding port 0 lets the system pick a free loopback port; the listener is stopped at
        ' once so python3's http.server can bind that port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        ' Serves stubs/update-mkv on that port; http.server writes its request log to standard
        ' error, which is redirected here.
        Dim psi As New ProcessStartInfo("python3", String.Format("-m http.server {0} --bind 127.0.0.1 --directory ""{1}""", port, Path.Combine(racine, "stubs", "update-mkv"))) With {.UseShellExecute = False, .RedirectStandardError = True}
        Using serveur As Process = Process.Start(psi)
            Try
                Dim adresse As String = String.Format("http://127.0.0.1:{0}/", port)
                ' Polls up to 50 times, 100 ms apart (about 5 s), until the server answers; a
                ' WebException means it is not listening yet.
                For i As Integer = 1 To 50
                    Try
                        Call New WebClient().DownloadString(adresse)
                        Exit For
                    Catch ex As WebException
                        Threading.Thread.Sleep(100)
                    End Try
                Next
                MkvTests.Principal()
                ' The two update addresses are kept so they can be put back after the checks.
                Dim anciennes() As String = {Global.Renvanor.MKV.My.MySettingsProperty.Settings.Update_Uri, Global.Renvanor.MKV.My.MySettingsProperty.Settings.Update_Downuri}
                Global.Renvanor.MKV.My.MySettingsProperty.Settings.Update_Downuri = adresse & "videotool.exe"
                Global.Renvanor.MKV.My.MySettingsProperty.Settings.Update_Uri = adresse & "ancienne.version.html"
                ' With ancienne.version.html exactly one window must appear and it must not be
                ' Dialog2.
                Dim vues As List(Of String) = Modales(AddressOf Web_update.Main)
                Assert.Single(vues)
                Assert.DoesNotContain("Dialog2", vues(0))
                Global.Renvanor.MKV.My.MySettingsProperty.Settings.Update_Uri = adresse & "videotool.version.html"
                vues = Modales(AddressOf Web_update.Main)
                ' With videotool.version.html the single window is Dialog2, and Web_update.Downuri
                ' takes the download address from the settings.
                Assert.StartsWith("Dialog2", Assert.Single(vues))
                Assert.Equal(Global.Renvanor.MKV.My.MySettingsProperty.Settings.Update_Downuri, Web_update.Downuri)
                Global.Renvanor.MKV.My.MySettingsProperty.Settings.Update_Uri = anciennes(0)
                Global.Renvanor.MKV.My.MySettingsProperty.Settings.Update_Downuri = anciennes(1)
            Finally
                ' Kill in Finally stops the server even when an assertion fails.
                serveur.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub M21_CleRefuseeEtVersionDeDemonstration()
        Dim f As Form1 = MkvTests.Principal()
        Using d As New Dialog1
            d.TextBox1.Text = "essai"
            d.TextBox2.Text = "0000-0000"
            ' A refused key shows exactly one message window, leaves Serial empty and the
            ' description marks the demo version.
            Assert.Single(Modales(Sub() Appel(d, "OK_Button_Click", d.OK_Button)))
        End Using
        Assert.Equal("", Global.Renvanor.MKV.My.MySettingsProperty.Settings.Serial)
        Assert.Contains("démonstration", f.TextBoxDescription.Text)
        Modales(Sub() Deposer(f, Videos.DeuxPistes()))
        ' In demo mode insert_demo's result contains drawtext, ffmpeg's text-overlay filter.
        Assert.Contains("drawtext", f.insert_demo(export))
        Assert.DoesNotContain(f.TabPage11, f.TabControl1.TabPages.Cast(Of TabPage))
    End Sub

    <Fact>
    Public Sub M22_CtrlMajDoubleClicSurLeLogoReinitialiseLesPreferences()
        Dim f As Form1 = MkvTests.Principal()
        Dim reglages = Global.Renvanor.MKV.My.MySettings.Default
        ' Non-default values, so that the reset can be seen afterwards.
        reglages.Modulo = 4
        reglages.DebitBitrate = 1234
        ' Sets the X keyboard state that Mono reads, so ModifierKeys reports Ctrl+Shift during the
        ' double-click; Finally releases both keys so later tests do not see them held.
        Modificateurs(Keys.Control Or Keys.Shift)
        Try
            ' The reset asks first in a message box titled Préférences; answering OK lets it go
            ' ahead, and Single fails if any other window appears.
            Assert.Equal("MessageBoxForm:Préférences", Modales(Sub() Appel(f, "LogoPictureBox_DoubleClick", f.LogoPictureBox), DialogResult.OK).Single)
        Finally
            Modificateurs(Keys.None)
        End Try
        ' After the reset Modulo is 16, DebitBitrate is no longer 1234, and the form's box shows
        ' the new value.
        Assert.Equal(16, reglages.Modulo)
        Assert.NotEqual(1234, reglages.DebitBitrate)
        Assert.Equal(reglages.DebitBitrate.ToString, f.DebitBitrate.Text)
    End Sub

    <Fact>
    Public Sub M23_StopperDepuisLaZoneDeNotification()
        Dim f As Form1 = MkvTests.Principal()
        f.NotifyIcon1.Visible = True
        ' Stopper raises keythreadexit and hides the tray icon; the flag is lowered afterwards so
        ' it does not stop anything in later tests.
        f.StopperToolStripMenuItem.PerformClick()
        Assert.True(keythreadexit)
        Assert.False(f.NotifyIcon1.Visible)
        keythreadexit = False
    End Sub

    <Fact>
    Public Sub M17_LaFenetreSeFermeMalgreUneDimensionVide()
        Dim f As Form1 = MkvTests.Principal()
        ' Mono valide tous les contrôles à la fermeture : la largeur vide le refuse.
        f.Width_Tx.Text = ""
        ' Cancel starts True, as it does when a control fails validation while the form closes;
        ' the handler must set it back to False.
        Dim e As New FormClosingEventArgs(CloseReason.UserClosing, True)
        Evenement(f, "OnFormClosing", e)
        Assert.False(e.Cancel)
    End Sub

    <Fact>
    Public Sub M24_DossiersOuvertsParLeGestionnaireDeFichiers()
        Dim f As Form1 = MkvTests.Principal()
        f.TabControl1.SelectedTab = f.TabPage7
        Application.DoEvents()
        f.Button12.PerformClick()
        ' Empties the list and drops one job, so row 0 is the job whose folder is opened.
        Modales(Sub() Evenement(f.Batch_LV, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, {Videos.DeuxPistes()}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)))
        ' L'explorer.exe de stubs/ sur le PATH, comme à la commande de démarrage, noté dans un fichier.
        Dim ouverts As String = Path.Combine(Path.GetTempPath(), "renvanor-tests", "ouverts.txt")
        ' The old log is deleted so its lines come only from this run.
        File.Delete(ouverts)
        Environment.SetEnvironmentVariable("EXPLORER_LOG", ouverts)
        Dim chemin As String = Environment.GetEnvironmentVariable("PATH")
        ' The explorer stub is put first on PATH so that launching explorer finds it; it writes
        ' each opened folder to the file named by EXPLORER_LOG.
        Environment.SetEnvironmentVariable("PATH", Path.Combine(racine, "stubs", "explorer") & Path.PathSeparator & chemin)
        Try
            ' Two launches are expected: Button14 for the plugin folder, the menu item for the
            ' destination folder of row 0.
            Appel(f, "Button14_Click")
            f.Batch_LV.Items(0).Selected = True
            f.OuvrirDestinationToolStripMenuItem.PerformClick()
            ' Waits up to about 5 s for both lines, since each launch is a separate process.
            For i As Integer = 1 To 50
                If File.Exists(ouverts) AndAlso File.ReadAllLines(ouverts).Length = 2 Then Exit For
                Threading.Thread.Sleep(100)
            Next
        Finally
            ' PATH and EXPLORER_LOG are restored in Finally, even when a launch throws.
            Environment.SetEnvironmentVariable("PATH", chemin)
            Environment.SetEnvironmentVariable("EXPLORER_LOG", Nothing)
        End Try
        ' Strips the explorer: prefix and turns backslashes into slashes so both kinds of path
        ' compare equal.
        Dim vus() As String = File.ReadAllLines(ouverts).Select(Function(l) l.Replace("explorer: ", "").Replace("\", "/")).ToArray
        Assert.Contains(get_plugin_dir(False).Replace("\", "/"), vus)
        Assert.Contains(Path.GetDirectoryName(DirectCast(f.Batch_LV.Items(0).Tag, routine.fileexport).destination.Replace("\", "/")), vus)
        f.Button12.PerformClick()
    End Sub
End Class

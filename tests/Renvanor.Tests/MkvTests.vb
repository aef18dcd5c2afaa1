Imports Renvanor.MKV

''' <summary>
''' Renvanor MKV: start (M1) and conversion (M13) through the program's own form.
''' </summary>
Public Class MkvTests
    ''' <summary>
    ''' The main form as the program starts it, shown once (Form1_Load).
    ''' </summary>
    Public Shared Function Principal() As Form1
        Dim f As Form1 = Global.Renvanor.MKV.My.MyProject.Forms.Form1
        If Not f.Visible Then f.Show() : Application.DoEvents()
        Return f
    End Function
    ''' <summary>
    ''' Button2's handler (a click does nothing while the form keeps the button from taking focus).
    ''' </summary>
    Public Shared Sub Convertir(ByVal f As Form1)
        Appel(f, "Button2_Click", f.Button2)
    End Sub

    <Fact>
    Public Sub M1_LaFenetreSouvreAvecSesOngletsEtSonJournal()
        Dim f As Form1 = Principal()
        Assert.True(f.TabControl1.TabPages.Count > 5)
        Assert.True(f.LV_Presets.Items.Count > 1)
        Assert.True(File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "renvanor.MKV.log")))
        Assert.EndsWith("Plugin", get_plugin_dir())
    End Sub

    <Fact>
    Public Sub M13_ConvertitEnMkvPuisEnMp4()
        Dim f As Form1 = Principal()
        Deposer(f, Videos.DeuxPistes())
        Assert.Equal(3, f.pisteaudio.Items.Count)
        f.PisteAudio2.SelectedIndex = 2
        f.RadioButton1.Checked = True
        Convertir(f)
        Dim mkv As String = export.destination
        Assert.True(File.Exists(mkv), mkv)
        Dim flux As String = Outil("ffprobe", "-v error -show_entries stream=codec_type,width -of csv=p=0 """ & mkv & """")
        Assert.Contains("video", flux)
        Assert.Equal(2, flux.Split({"audio"}, StringSplitOptions.None).Length - 1)
        f.RadioButton2.Checked = True
        Convertir(f)
        Assert.EndsWith(".mp4", export.destination)
        Assert.True(File.Exists(export.destination))
    End Sub

    <Fact>
    Public Sub M13_EchapInterromptLaConversion()
        Dim f As Form1 = Principal()
        Deposer(f, fabrique("longue.mov", "-f lavfi -i testsrc=size=640x360:rate=25 -f lavfi -i sine -t 60 -c:v libx264 -preset ultrafast -pix_fmt yuv420p -c:a aac"))
        f.RadioButton1.Checked = True
        Dim t As New Timer With {.Interval = 700}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Appel(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.Escape))
                           End Sub
        t.Start()
        Convertir(f)
        Assert.False(File.Exists(export.destination))
        Assert.Equal("Erreur", f.Batch_LV.Items(f.Batch_LV.Items.Count - 1).SubItems(1).Text)
    End Sub
End Class

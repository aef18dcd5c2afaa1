' Combines one raw video stream and one audio stream into an MP4, transport stream or program
' stream file, using only the tools whose paths resolve to something non-empty. Form7_Load builds
' the mode list from those tools and restores saved options, and Form7_FormClosed writes them
' back. The two pick buttons accept a file only if getinfofile reports a supported format, and
' Button5 chooses the output and fixes its extension. Button3 checks the inputs, disables the form
' and sends the work to mux_MP4, mux_tsMuxer or mux_mplex. Each of these builds a command line and
' runs it through shell_debug.
Imports System.IO


Public Class Form7


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim ofd As New OpenFileDialog

        ' The mode strings must match the texts added in Form7_Load exactly. If none matches, the
        ' dialog keeps its default filter.
        Select Case ComboBox1.Items(ComboBox1.SelectedIndex)
            Case "MP4"
                ofd.Filter = "AVC/H.264|*.avc;*.264;*.h264|Tous|*.*"
            Case "Transport Stream"
                ofd.Filter = "AVC/H.264|*.avc;*.264;*.h264|MPEG|*.mpv;*.m2v;*.m1v|Tous|*.*"
            Case "Program Stream"
                ofd.Filter = "MPEG|*.mpv;*.m2v;*.m1v|Tous|*.*"
        End Select

        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        ofd.Multiselect = False

        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Debugger.IsAttached Then
                MsgBox(getinfofile(ofd.FileName, "Format", StreamKind.General) & vbCrLf & _
                    getinfofile(ofd.FileName, "Format", StreamKind.Visual))
            End If
            ' The file is accepted only when both the General format and the Visual format read
            ' AVC or MPEG Video. Any other file leaves TextBox1 unchanged, with no message.
            Select Case RTrim(UCase(getinfofile(ofd.FileName, "Format", StreamKind.General)))
                Case "AVC", "MPEG VIDEO"
                    Select Case RTrim(UCase(getinfofile(ofd.FileName, "Format", StreamKind.Visual))).ToUpper
                        Case "AVC", "MPEG VIDEO"
                            TextBox1.Text = ofd.FileName
                    End Select
            End Select
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Me.Close()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' Both sources must exist before anything is disabled or muxed. An empty output name is
        ' refused as well.
        If Not fileExists(TextBox1.Text) Or Not fileExists(TextBox2.Text) Then
            MsgBox("fichiers source absent")
            Exit Sub
        End If

        If TextBox3.Text = "" Then
            MsgBox("fichier destination non défini")
            Exit Sub
        End If


        ' Every control stays disabled until the form closes. Form7_Load turns them all back on
        ' the next time the form loads.
        Dim ctl As Control
        For Each ctl In Me.Controls
            ctl.Enabled = False
        Next
        Select Case ComboBox1.Items(ComboBox1.SelectedIndex)
            Case "MP4"
                mux_MP4()
            Case "Transport Stream"
                mux_tsMuxer()
            Case "Program Stream"
                mux_mplex()
        End Select

        ' Closing raises Form7_FormClosed, which saves the options used for this run.
        Me.Close()

    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim ofd As New OpenFileDialog

        Select Case ComboBox1.Items(ComboBox1.SelectedIndex)
            Case "MP4"
                ofd.Filter = "Audio|*.ac3;*.aac;*.mp3|AC3|*.ac3|Advanced Audio Coding|*.aac|MPEG Audio|*.mp3|Tous|*.*"
            Case "Transport Stream"
                ofd.Filter = "Audio|*.ac3;*.aac;*.mpa;*.mp3;*.mp2|AC3|*.ac3|Advanced Audio Coding|*.aac|MPEG Audio|*.mpa;*.mp3;*.mp2|Tous|*.*"
            Case "Program Stream"
                ofd.Filter = "Audio|*.ac3;*.mpa;*.mp2|AC3|*.ac3|MPEG Audio|*.mpa;*.mp2|Tous|*.*"
        End Select
        ofd.Filter = "Audio|*.ac3;*.aac;*.mpa;*.mp3;*.mp2|AC3|*.ac3|Advanced Audio Coding|*.aac|MPEG Audio|*.mpa;*.mp3;*.mp2|Tous|*.*"


        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        ofd.Multiselect = False

        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If Debugger.IsAttached Then
                MsgBox(getinfofile(ofd.FileName, "Format", StreamKind.General) & vbCrLf & _
                    getinfofile(ofd.FileName, "Format", StreamKind.Audio))
            End If

            ' The three accepted audio formats are exactly the ones mux_tsMuxer maps to a track
            ' type.
            Select Case RTrim(UCase(getinfofile(ofd.FileName, "Format", StreamKind.Audio))).ToUpper
                Case "AAC", "AC-3", "MPEG AUDIO"
                    TextBox2.Text = ofd.FileName
                    ' InStr finds "delay" without regard to case, and Mid starts just after it.
                    ' Val then reads the leading number, skipping blanks and stopping at the first
                    ' non-digit. For "film delay -120ms.ac3", Val(" -120ms.ac3") gives -120, which
                    ' later becomes the transport stream timeshift.
                    If InStr(ofd.FileName, "delay", CompareMethod.Text) Then
                        NumericUpDown1.Value = Val(Mid(ofd.FileName, InStr(ofd.FileName, "delay", CompareMethod.Text) + 5))
                    End If
            End Select
        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        If Not fileExists(TextBox1.Text) Or Not fileExists(TextBox2.Text) Then
            MsgBox("fichiers source absent")
            Exit Sub
        End If

        Dim sfd As New SaveFileDialog

        Select Case ComboBox1.Items(ComboBox1.SelectedIndex)
            Case "MP4"
                sfd.Filter = "MP4|*.mp4|Tous|*.*"
            Case "Transport Stream"
                sfd.Filter = "Transport Stream|*.ts|MPEG|*.mpg|Tous|*.*"
            Case "Program Stream"
                sfd.Filter = "Program Stream|*.mpg|Tous|*.*"
        End Select
        sfd.FilterIndex = 1
        sfd.RestoreDirectory = True

        If sfd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            TextBox3.Text = sfd.FileName

            ' InStr matches any substring of the selected mode's extensions, so a part such as ".mp"
            ' also passes. InStr of an empty extension returns 1, which is why the empty case is
            ' tested separately.
            If InStr(IIf(ComboBox1.Items(ComboBox1.SelectedIndex) = "MP4", ".mp4", _
                IIf(ComboBox1.Items(ComboBox1.SelectedIndex) = "Transport Stream", ".ts.mpg", ".mpg")), _
                (New FileInfo(TextBox3.Text)).Extension) = 0 Or _
            (New FileInfo(TextBox3.Text)).Extension = "" Then
                ' The mode's default extension is added to the result of sans_extension. In MP4
                ' mode, "out.avi" fails the test and becomes sans_extension("out.avi") plus
                ' ".mp4".
                Select Case ComboBox1.Items(ComboBox1.SelectedIndex)
                    Case "MP4"
                        TextBox3.Text = sans_extension(TextBox3.Text) + ".mp4"
                    Case "Transport Stream"
                        TextBox3.Text = sans_extension(TextBox3.Text) + ".ts"
                    Case "Program Stream"
                        TextBox3.Text = sans_extension(TextBox3.Text) + ".mpg"
                End Select

            End If

        End If

    End Sub


    Sub mux_MP4()

        ' The user's extra options are trimmed and get a leading space only when not empty, so
        ' blank options add nothing to the command.
        Dim param As String = (IIf(LTrim(RTrim(TextBox4.Text)) = "", "", " ") & LTrim(RTrim(TextBox4.Text)))
        ' The frame rate read from the video stream is passed with -fps. The video is added with a
        ' track name, the audio is tagged lang=fre, and -new names the output.
        Dim commande As String = get_MP4Box() & param & " -fps " & _
            getinfofile(TextBox1.Text, "FrameRate", StreamKind.Visual) & _
            " -add """ & TextBox1.Text & "#video:name=Video"" " & _
            "-add """ & TextBox2.Text & ":lang=fre"" " & _
            "-new """ & TextBox3.Text & """"

        shell_debug(commande)


    End Sub

    Sub mux_mplex()

        ' Program stream output takes only MPEG video. AVC input returns here with no message and
        ' no output.
        If getinfofile(TextBox1.Text, "Format", StreamKind.Visual).ToUpper <> "MPEG VIDEO" Then Exit Sub

        Dim commande As String = get_mplex()
        ' Choose is 1-based, so list index 0 to 3 maps to -f 0, 3, 8 or 9. For example, index 2
        ' gives Choose(3, ...) = 8.
        commande = commande & " -f " & Choose(Mplex_Format.SelectedIndex + 1, 0, 3, 8, 9)
        commande = commande & IIf(Video_Buffer.Value = 0, " -b 0", " -b " & Video_Buffer.Value)

        ' Output, video and audio follow in that order, each quoted so that paths with spaces
        ' survive.
        commande = commande & " -o """ & TextBox3.Text & """"
        commande = commande & " """ & TextBox1.Text & """"
        commande = commande & " """ & TextBox2.Text & """"

        shell_debug(commande)

    End Sub


    Sub mux_tsMuxer()

        ' The meta file has a fixed name in the temporary folder, so each run overwrites the
        ' previous one.
        Dim meta As String = GetTempDir_Windows() & "info.meta"
        ' FreeFile hands out an unused legacy file number. Every exit path must call FileClose on
        ' it, including the unsupported-video branch below.
        Dim numfic As Integer = FreeFile()
        FileOpen(numfic, meta, OpenMode.Output)

        Dim fichmeta_video As String = ""
        Dim fichmeta_audio As String = ""
        Dim mux_option As String = ""
        Dim commande As String

        ' The video format chooses both the MUXOPT line and the video track line of the meta file.
        Select Case RTrim(UCase(getinfofile(TextBox1.Text, "Format", StreamKind.Visual))).ToUpper
            Case "AVC"
                mux_option = "MUXOPT --no-pcr-on-video-pid --new-audio-pes --vbr  --vbv-len=500"
                fichmeta_video = "V_MPEG4/ISO/AVC, """ & TextBox1.Text & """, fps=" & _
                    getinfofile(TextBox1.Text, "FrameRate", StreamKind.Visual) & _
                    ", insertSEI, contSPS"
                ' AVC always forces a .ts name. "out.mpg" becomes "out.ts", so the later rename to
                ' .mpg never happens for AVC.
                TextBox3.Text = sans_extension(TextBox3.Text) & ".ts"

            Case "MPEG VIDEO"
                mux_option = "MUXOPT --no-pcr-on-video-pid"
                fichmeta_video = "V_MPEG-2, """ & TextBox1.Text & """, fps=" & _
                                   getinfofile(TextBox1.Text, "FrameRate", StreamKind.Visual)

            Case Else
                If Debugger.IsAttached Then
                    MsgBox(getinfofile(TextBox1.Text, "Format", StreamKind.Visual).ToLower)
                Else
                    MsgBox("Flux vidéo source non muxable", MsgBoxStyle.Critical)
                End If
                FileClose(numfic)
                If fileExists(meta) = True Then Kill(meta)
                Exit Sub
        End Select
        ' Index 0 adds no aspect ratio, 1 adds 4:3 and 2 adds 16:9.
        Select Case copy_patchAR.SelectedIndex
            Case 1
                fichmeta_video = fichmeta_video & ", ar=4:3"
            Case 2
                fichmeta_video = fichmeta_video & ", ar=16:9"
        End Select


        ' The reported audio format is mapped to the matching audio track type, with the path
        ' quoted.
        Select Case getinfofile(TextBox2.Text, "Format", StreamKind.Audio).ToUpper
            Case "AC-3"
                fichmeta_audio = "A_AC3, """ & TextBox2.Text & """"
            Case "AAC"
                fichmeta_audio = "A_AAC, """ & TextBox2.Text & """"
            Case "MPEG AUDIO"
                fichmeta_audio = "A_MP3, """ & TextBox2.Text & """"
            Case Else
                If Debugger.IsAttached Then
                    MsgBox(getinfofile(TextBox2.Text, "Format", StreamKind.Audio).ToLower)
                End If
        End Select

        ' The delay is written in milliseconds, so -120 becomes ", timeshift=-120ms". Zero adds
        ' nothing.
        If NumericUpDown1.Value <> 0 Then
            fichmeta_audio = fichmeta_audio & ", timeshift=" & NumericUpDown1.Value & "ms"
        End If

        ' The meta file holds three lines in this order: options, video track, audio track.
        PrintLine(numfic, mux_option)
        PrintLine(numfic, fichmeta_video)
        PrintLine(numfic, fichmeta_audio)

        ' The file must be closed before the external muxer reads it.
        FileClose(numfic)


        Try

            ' The same extension rule as in Button5 is applied here: any name whose extension is
            ' not part of ".ts.mpg" gets ".ts".
            If InStr(".ts.mpg", (New FileInfo(TextBox3.Text)).Extension) = 0 Or _
           (New FileInfo(TextBox3.Text)).Extension = "" Then
                TextBox3.Text = sans_extension(TextBox3.Text) + ".ts"
            End If

            ' Both possible outputs are deleted first, so the muxer writes a fresh file and the
            ' later Rename does not hit an existing .mpg.
            If fileExists(sans_extension(TextBox3.Text) & ".ts") = True Then Kill(sans_extension(TextBox3.Text) & ".ts")
            If fileExists(sans_extension(TextBox3.Text) & ".mpg") = True Then Kill(sans_extension(TextBox3.Text) & ".mpg")
            ' The muxer is always given a .ts target. A .mpg result is produced by renaming
            ' afterwards.
            commande = get_tsMuxer() & " """ & meta & """" & " """ & sans_extension(TextBox3.Text) & ".ts" & """"
            shell_debug(commande)

            Dim fic As New FileInfo(TextBox3.Text)
            If fic.Extension.ToLower = ".mpg" Then
                Rename(sans_extension(TextBox3.Text) & ".ts", sans_extension(TextBox3.Text) & ".mpg")
            End If

            If fileExists(meta) = True Then Kill(meta)

        Catch ex As Exception
            ' Any failure in this block is shown as a message, and Button3 then closes the form as
            ' usual.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the current choices so that Form7_Load can restore them the next time the form opens.
    ''' </summary>
    Private Sub Form7_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        My.Settings.Multiplexeur_Mode = ComboBox1.SelectedIndex
        My.Settings.Multiplexeur_PS_Mode = Mplex_Format.SelectedIndex
        My.Settings.Multiplexeur_PS_Buffer = Video_Buffer.Value

        My.Settings.Multiplexeur_TS_AspectRatio = copy_patchAR.SelectedIndex
        My.Settings.Multiplexeur_TS_delay = NumericUpDown1.Value

        My.Settings.Multiplexeur_MP4_Options = TextBox4.Text
        My.Settings.Save()

    End Sub

    Private Sub Form7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ctl As Control
        For Each ctl In Me.Controls
            ctl.Enabled = True
        Next

        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""

        ' Modes are added only for tools found, so an index can mean different modes. With only
        ' tsMuxer and mplex available, a saved index 1 selects Program Stream.
        ComboBox1.Items.Clear()

        If get_MP4Box() <> "" Then
            ComboBox1.Items.Add("MP4")
        End If
        If get_tsMuxer() <> "" Then
            ComboBox1.Items.Add("Transport Stream")
        End If
        If get_mplex() <> "" Then
            ComboBox1.Items.Add("Program Stream")
        End If

        ' A stored index beyond the modes added above is brought back to the last mode added.
        ComboBox1.SelectedIndex = Math.Min(My.Settings.Multiplexeur_Mode, ComboBox1.Items.Count - 1)

        ' The saved indices and values are applied directly to their controls.
        Mplex_Format.SelectedIndex = My.Settings.Multiplexeur_PS_Mode
        Video_Buffer.Value = My.Settings.Multiplexeur_PS_Buffer

        copy_patchAR.SelectedIndex = My.Settings.Multiplexeur_TS_AspectRatio
        NumericUpDown1.Value = My.Settings.Multiplexeur_TS_delay

        TextBox4.Text = My.Settings.Multiplexeur_MP4_Options

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The late-bound sender.text gives the selected mode's text. Setting SelectedIndex in
        ' Form7_Load raises this handler, so the option groups are laid out at startup.
        Select Case sender.text
            Case "MP4"
                ' If an output name is already set, its extension is fixed to match the new mode.
                If TextBox3.Text <> "" Then
                    If InStr(".mp4", (New FileInfo(TextBox3.Text)).Extension) = 0 Or _
                    (New FileInfo(TextBox3.Text)).Extension = "" Then
                        TextBox3.Text = sans_extension(TextBox3.Text) + ".mp4"
                    End If
                End If
                GroupBox3.Visible = False
                GroupBox4.Visible = False
                GroupBox5.Visible = True
                ' GroupBox5, and GroupBox4 below, are moved to GroupBox3's position so that the
                ' three option groups share one slot.
                GroupBox5.Top = GroupBox3.Top
                GroupBox5.Left = GroupBox3.Left

            Case "Transport Stream"
                If TextBox3.Text <> "" Then
                    If InStr(".ts.mpg", (New FileInfo(TextBox3.Text)).Extension) = 0 Or _
                     (New FileInfo(TextBox3.Text)).Extension = "" Then
                        TextBox3.Text = sans_extension(TextBox3.Text) + ".ts"
                    End If
                End If
                GroupBox3.Visible = False
                GroupBox4.Visible = True
                GroupBox4.Top = GroupBox3.Top
                GroupBox4.Left = GroupBox3.Left
                GroupBox5.Visible = False

            Case "Program Stream"
                If TextBox3.Text <> "" Then
                    If InStr(".mpg", (New FileInfo(TextBox3.Text)).Extension) = 0 Or _
                     (New FileInfo(TextBox3.Text)).Extension = "" Then
                        TextBox3.Text = sans_extension(TextBox3.Text) + ".mpg"
                    End If
                End If

                GroupBox3.Visible = True
                GroupBox4.Visible = False
                GroupBox5.Visible = False
        End Select
    End Sub
End Class

' Shared helpers and data types for a video conversion front end that drives external tools
' (ffmpeg, ffprobe, DGIndex, DGAVCIndex, ffmsindex, ProjectX under Java) and writes Avisynth
' scripts. A fileexport is built per source file. Its constructor fixes a GUID-named working
' folder, reads stream facts through getmediainfofile, sizes the output, detects black borders and
' writes a preview script. Its muxfile property then hands later steps either the source or a
' premuxed copy. make_avs, concat and demux_audio_ffmpeg read that object to emit scripts, cut and
' join ranges and extract audio, and each one locates its tool afresh through find_recursive_file
' under the plugin folder. Long jobs set enc_busy and borrow Form1's progress bar and status
' label, restoring them afterwards, while Chapitre frame conversions read the module-level export
' for the current frame rate.
Imports System.Runtime.InteropServices
Imports System
Imports System.IO
Imports mediainfotools
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic
Imports System.Diagnostics


''' <summary>
''' Module members are reachable without qualification anywhere in the project, so enc_busy, export
''' and the option tables at the end act as process-wide state shared by every form and job.
''' </summary>
Public Module routine
    ''' <summary>
    ''' Set to True by concat, premux_ffmpeg and premux_projectx while their external command runs,
    ''' and set back to False when they reach their end.
    ''' </summary>
    Public enc_busy As Boolean = False
    Public keythreadexit As Boolean = False
    Public audio_CB_Tag As List(Of audio_mode)
    Public video_CB_Tag As List(Of video_mode)

    ''' <summary>
    ''' Mirrors the Win32 drive type codes returned for a root path such as "C:\". UNKNOWN (0) is
    ''' also what GetDriveType yields for blank input or for a first character that is not a letter.
    ''' </summary>
    Private Enum DRIVE_TYPE As Integer
        UNKNOWN = 0
        DRIVE_NO_ROOT_DIR = 1
        REMOVABLE = 2
        FIXED = 3
        REMOTE = 4
        CDROM = 5
        RAMDISK = 6
    End Enum
    ''' <summary>
    ''' ANSI kernel32 entry point, queried with a drive root path; GetDriveType is its only caller
    ''' here.
    ''' </summary>
    Private Declare Ansi Function GetDriveTypeA Lib "kernel32" ( _
    ByVal nDrive As String) As Long

    ''' <summary>
    ''' Wraps the kernel32 short-path call. Auto lets the marshaller pick the Unicode or ANSI
    ''' export, the StringBuilder receives the converted path, and the return value is a character
    ''' count that is 0 on failure.
    ''' </summary>
    Public Class Interop
        Public Declare Auto Function GetShortPathName Lib "kernel32.dll" (ByVal longPath As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal ShortPath As System.Text.StringBuilder, <MarshalAs(UnmanagedType.U4)> ByVal bufferSize As Int32) As Int32
    End Class
    ''' <summary>
    ''' Returns the 8.3 form of an existing path. The buffer holds 1024 characters. When the API
    ''' returns 0 this throws, so a file that cannot be resolved makes the fileexport constructor
    ''' fail. Unix has no 8.3 form: the path is its own short path.
    ''' </summary>
    Public Function ShortPathName(ByVal Path As String) As String
        If Environment.OSVersion.Platform = PlatformID.Unix Then Return Path
        Dim sb As New System.Text.StringBuilder(1024)
        Dim i As Integer = Interop.GetShortPathName(Path, sb, 1024)
        If i <> 0 Then
            Return sb.ToString
        Else
            Throw New Exception("Failed to return a short path")
        End If
    End Function
    ''' <summary>
    ''' Looks up the type of the drive named by the first non-blank character of DriveLetter.
    ''' Example: " d:\films" trims to "d:\films", keeps "d", uppercases it to "D" and queries "D:\".
    ''' The function result starts at 0, so any branch that never assigns it returns UNKNOWN.
    ''' </summary>
    Private Function GetDriveType(ByVal DriveLetter As String) As DRIVE_TYPE
        Dim DrivePath As String
        ' Trimming first makes leading spaces irrelevant and turns an all-space argument into the
        ' empty string tested next.
        DriveLetter = Trim(DriveLetter)
        If DriveLetter = vbNullString Then
            GetDriveType = DRIVE_TYPE.UNKNOWN
        Else
            DriveLetter = StrConv(Left$(DriveLetter, 1), _
            vbUpperCase)
            ' After uppercasing, Like "[A-Z]" accepts only a single ASCII letter; a digit or
            ' punctuation mark skips the query and leaves UNKNOWN.
            If DriveLetter Like "[A-Z]" Then
                DrivePath = DriveLetter & ":\"
                GetDriveType = GetDriveTypeA(DrivePath)

            End If
        End If
    End Function
    ''' <summary>
    ''' Deletes every character that is invalid in a file name or in a path by building one regex
    ''' character class from both framework lists. Regex.Escape keeps the backslash and other
    ''' metacharacters literal inside the brackets. Example: "a:b?c.mkv" becomes "abc.mkv", and a
    ''' string with nothing to strip comes back unchanged.
    ''' </summary>
    Public Function invalidname(ByVal s As String)
        Dim C As String = New String(Path.GetInvalidFileNameChars()) + New String(Path.GetInvalidPathChars())
        Dim Reg As Regex = New Regex(String.Format("[{0}]", Regex.Escape(C)))
        Return Reg.Replace(s, "")
    End Function
    ''' <summary>
    ''' Derives a serial string from a user name. Only the first 20 characters count, and the result
    ''' starts with the name length plus 32 in hex. Each lowercased character code, shifted by b +
    ''' 127, is then appended in hex. b is the length rounded down to even, so a 7-character name
    ''' uses b = 6.
    ''' </summary>
    Public Function Make_password(ByVal source As String) As String
        Dim a, b As Integer, str_pass As String
        ' Mid with a start of 1 cuts longer names to 20 characters and returns shorter ones whole,
        ' so Length below never exceeds 20.
        source = Mid(source, 1, 20)
        b = source.Length - (source.Length Mod 2)
        str_pass = Hex(source.Length + 32)
        For a = 1 To source.Length
            str_pass = str_pass & Hex(Asc(Mid(source.ToString().ToLower, a, 1)) + b + 128 - 1)
        Next
        Return str_pass
    End Function
    ''' <summary>
    ''' Same derivation as Make_password except that each character code is shifted by b + 128, one
    ''' more per character; get_licence accepts a serial that matches either form.
    ''' </summary>
    Public Function Make_password_Renvanor(ByVal source As String) As String
        Dim a, b As Integer, str_pass As String
        source = Mid(source, 1, 20)
        b = source.Length - (source.Length Mod 2)
        str_pass = Hex(source.Length + 32)
        For a = 1 To source.Length
            str_pass = str_pass & Hex(Asc(Mid(source.ToString().ToLower, a, 1)) + b + 128)
        Next
        Return str_pass
    End Function
    ''' <summary>
    ''' Reports whether the stored Serial setting matches either derivation of the stored User name,
    ''' ignoring letter case.
    ''' </summary>
    Public Function get_licence(Optional ByVal source As String = "") As Boolean
        Dim Licence As Boolean = False
        ' With an empty user name both derivations produce only the length prefix, Hex(0 + 32) =
        ' "20", so that pair is rejected here and never reaches the comparison below.
        If My.Settings.User = "" And My.Settings.Serial = "20" Then
            Return False
        End If
        Dim pass As String = Make_password(My.Settings.User)
        ' Or evaluates both sides, so both derivations are always computed; ToLower on every
        ' operand makes hex digits such as "A1" and "a1" compare equal.
        If pass.ToLower = My.Settings.Serial.ToLower Or Make_password_Renvanor(My.Settings.User).ToLower = My.Settings.Serial.ToLower Then
            Licence = True
        End If
        Return Licence
    End Function
    ''' <summary>
    ''' Adds the built-in presets after "Défaut": x264's defaults under each speed preset of
    ''' Form1.preset_table, flagged internal so they are neither saved nor edited.
    ''' </summary>
    Public Sub make_default_preset(ByVal lv As ListView)
        ' Starts at index 1 of Form1.preset_table. Each added item takes the speed preset name at
        ' that index, and the same number goes into o.preset so the entry points back to its table
        ' slot.
        For i As Integer = 1 To Form1.preset_table.Length - 1
            ' defaut() fills a fresh option object in place and returns it, so every list item
            ' gets its own instance with its own m_id.
            Dim o As x264opts = New x264opts().defaut()
            o.preset = i
            o.titre = Form1.preset_table(i)
            o.description = "x264 --preset " & o.titre
            ' Items.Add returns the new item, whose Tag carries the option object. The description
            ' subitem is then attached to the last item, which is the one just added.
            lv.Items.Add(o.titre).Tag = o
            lv.Items(lv.Items.Count - 1).SubItems.Add(o.description)
        Next
    End Sub
    ''' <summary>
    ''' Returns the thread count passed to ffmpeg. It is every logical processor when the setting is
    ''' 0, otherwise the setting clamped between 1 and the processor count. Example: on 8 logical
    ''' processors a setting of 12 gives 8 and -3 gives 1.
    ''' </summary>
    Public Function get_processor_thread()
        Dim threads As Integer = Environment.ProcessorCount
        If My.Settings.processor_thread <> 0 Then
            threads = Math.Max(Math.Min(My.Settings.processor_thread, Environment.ProcessorCount), 1)
        End If
        Return threads
    End Function
    ''' <summary>
    ''' Depth-first search for a file named nom under chemin. Names are compared without regard to
    ''' case, and a folder's own files are checked before its subfolders. The result parameter
    ''' carries a hit back up the recursion; once it is set, every remaining call returns it at
    ''' once, so the first match wins. A folder that cannot be listed, or a blank chemin after a
    ''' cancelled plugin dialog, raises inside the Try and yields whatever was found so far, usually
    ''' "".
    ''' </summary>
    Public Function find_recursive_file(ByVal chemin As String, ByVal nom As String, Optional ByVal result As String = "") As String
        ' Short-circuit for the sibling folders that are visited after a match was already found
        ' deeper in the tree.
        If result <> "" Then Return result

        Try
            Dim f, g As String
            For Each f In Directory.GetFiles(chemin)
                If nom.ToUpper = Path.GetFileName(f).ToUpper Then
                    Return f
                Else
                    ' Pumps the message loop between non-matching files so the window keeps
                    ' repainting during long scans of a large plugin tree.
                    Application.DoEvents()
                End If
            Next
            For Each g In Directory.GetDirectories(chemin)
                ' The returned value is fed back in as result, which is how a hit in one subfolder
                ' stops the scan of the remaining siblings.
                result = find_recursive_file(g, nom, result)
            Next

        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Wraps s in double quotes for a command line and adds only the quotes that are missing:
    ''' film.mkv becomes "film.mkv", and an argument that is already quoted comes back unchanged.
    ''' </summary>
    Public Function quote(ByVal s As String) As String
        If Not s.StartsWith("""") Then s = """" & s
        If Not s.EndsWith("""") Then s = s & """"
        Return s
    End Function
    ''' <summary>
    ''' Resolves the plugin folder. It is StartupPath\Plugin when that exists, otherwise the folder
    ''' the user picks in a browser dialog, or "" on cancel. The pick is not stored, so every tool
    ''' lookup made while the Plugin folder is missing opens the dialog again. slash = True appends
    ''' a trailing backslash to either path.
    ''' </summary>
    Public Function get_plugin_dir(Optional ByVal slash As Boolean = False) As String
        If Directory.Exists(Application.StartupPath + "\Plugin") Then
            Return Application.StartupPath + "\Plugin" & IIf(slash, "\", "")
        End If

        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
        fbd.Description = "Choisir un dossier contenant les plugins"
        fbd.ShowNewFolderButton = False
        fbd.SelectedPath = Application.StartupPath

        If fbd.ShowDialog() = DialogResult.OK Then
            Return fbd.SelectedPath & IIf(slash, "\", "")
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' FileInfo.Extension keeps the dot and only the last suffix: "a.b.mkv" gives ".mkv", and a
    ''' name without a dot gives "".
    ''' </summary>
    Public Function getextension(ByVal path As String) As String
        Dim fi As FileInfo = New FileInfo(path)
        Return fi.Extension
    End Function
    ''' <summary>
    ''' Strips the extension only for a file that exists and returns its folder plus base name; any
    ''' other string, a folder path included, comes back unchanged. Example: an existing C:\v\a.mkv
    ''' gives C:\v\a.
    ''' </summary>
    Public Function getfilewithoutex(ByVal sourcefile As String)
        If File.Exists(sourcefile) Then
            Return Path.GetDirectoryName(sourcefile) & "\" & Path.GetFileNameWithoutExtension(sourcefile)
        Else
            Return sourcefile
        End If

    End Function
    ''' <summary>
    ''' Cuts at the last dot in the whole string. InStrRev returns 0 when there is no dot, which If
    ''' treats as False, so the input is returned as it was. Example: "C:\v\film.part1.mkv" gives
    ''' "C:\v\film.part1".
    ''' </summary>
    Public Function sans_extension(ByVal fichier As String)
        If InStrRev(fichier, ".") Then
            Return Mid(fichier, 1, InStrRev(fichier, ".") - 1)
        End If
        Return fichier
    End Function
    ''' <summary>
    ''' Keeps what follows the last backslash. Only backslash separators are recognised, so
    ''' "C:\v\a.mkv" gives "a.mkv" and a string without one is returned whole.
    ''' </summary>
    Public Function sans_chemin(ByVal fichier As String) As String
        If InStrRev(fichier, "\") Then
            Return Mid(fichier, InStrRev(fichier, "\") + 1)
        End If
        Return fichier
    End Function
    ''' <summary>
    ''' Writes a diagnostic line to Form1.cmd while a debugger is attached and to the Trace
    ''' listeners otherwise. When the Visual Basic Err object still holds an exception, the message
    ''' is followed by that exception's report through the Exception overload, which also clears Err
    ''' so the exception is reported only once. Failures of the text box, such as a form not created
    ''' yet, are swallowed.
    ''' </summary>
    Public Sub wtrace(ByVal msg As String)
        If Err.GetException IsNot Nothing Then
            If System.Diagnostics.Debugger.IsAttached Then
                Try
                    If Form1.cmd IsNot Nothing Then Form1.cmd.AppendText(msg & vbCrLf)
                Catch ex As Exception
                End Try
            Else
                Trace.WriteLine(msg)
            End If
            ' Adds the message, stack trace and separator rows for the pending Err exception, then
            ' clears Err.
            wtrace(Err.GetException)
        Else
            If System.Diagnostics.Debugger.IsAttached Then
                Try
                    If Form1.cmd IsNot Nothing Then Form1.cmd.AppendText(msg & vbCrLf)
                Catch ex As Exception
                End Try
            Else
                Trace.WriteLine(msg)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Formats an exception as its message, a row of asterisks as long as the message, the stack
    ''' trace and a second row. Example: the message "Disk full" gets rows of 9 asterisks.
    ''' </summary>
    Public Sub wtrace(ByVal ex As Exception)
        Dim msg As String
        msg = ex.Message
        msg += vbCrLf
        msg += StrDup(ex.Message.Length, "*")
        msg += vbCrLf
        msg += ex.StackTrace
        msg += vbCrLf
        msg += StrDup(ex.Message.Length, "*")
        msg += vbCrLf
        If System.Diagnostics.Debugger.IsAttached Then
            Try
                If Form1.cmd IsNot Nothing Then Form1.cmd.AppendText(msg)
            Catch ex2 As Exception
            End Try
        Else
            Trace.WriteLine(msg)
        End If

        ' Clearing Err keeps a later wtrace(String) call from reporting the same exception again.
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Colour variant. The text is appended and then reselected so it can be recoloured; outside
    ''' the debugger only Trace receives it and the colour is dropped.
    ''' </summary>
    Public Sub wtrace(ByVal msg As String, ByVal c As Color)
        If System.Diagnostics.Debugger.IsAttached Then
            Try
                If Form1.cmd IsNot Nothing Then
                    Form1.cmd.AppendText(msg & vbCrLf)
                    ' The appended text ends with its line break, so the selection starts the
                    ' message length plus one character back from the end and spans the message.
                    ' Example: in a RichTextBox, which stores the break as one character, an empty
                    ' box that receives "OK" has length 3 and the selection is (0, 2). CRLF inside
                    ' msg is removed before measuring.
                    Form1.cmd.Select(Form1.cmd.TextLength - msg.Replace(vbCrLf, "").Length - 1, msg.Replace(vbCrLf, "").Length)
                    Form1.cmd.SelectionColor = c
                    ' Brings the newest line into view after the selection moved the caret.
                    Form1.cmd.ScrollToCaret()
                End If
            Catch ex As Exception
            End Try
        Else
            Trace.WriteLine(msg)
        End If
    End Sub
    ''' <summary>
    ''' Closes the preview window held in Form1.AVIview and drops the reference so the next preview
    ''' creates a new one. An error while closing is traced, and the reference is then kept.
    ''' </summary>
    Public Sub release_AVIView()
        Try
            If Form1.AVIview IsNot Nothing Then
                Form1.AVIview.Close()
                Form1.AVIview = Nothing
            End If
        Catch ex As Exception
            wtrace(String.Format("Erreur dans libération de AVIView = {0}", ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Chooses the temp folder. The configured TempDir is used only when it exists and TempDirMode
    ''' is 0; otherwise the system temp path is used, and it is also the answer after any settings
    ''' error.
    ''' </summary>
    Public Function GetTempDir_Windows() As String
        Try
            If Directory.Exists(My.Settings.TempDir) And My.Settings.TempDirMode = 0 Then
                Return My.Settings.TempDir
            Else
                Return Path.GetTempPath()
            End If
        Catch ex As Exception
            wtrace(ex.Message)
        End Try
        Return Path.GetTempPath()
    End Function
    ''' <summary>
    ''' Each tool getter walks the plugin folder tree again and returns the first file with that
    ''' name, or "" when none exists. The search may open the folder dialog, and callers such as the
    ''' DG demux functions test for "" before running the tool.
    ''' </summary>
    Public Function get_ffmpeg() As String
        Return find_recursive_file(get_plugin_dir(), "ffmpeg.exe", "")
    End Function

    Public Function get_ffplay() As String
        Return find_recursive_file(get_plugin_dir(), "ffplay.exe", "")
    End Function
    Public Function get_ffprobe() As String
        Return find_recursive_file(get_plugin_dir(), "ffprobe.exe", "")
    End Function
    Public Function get_eac3to() As String
        Return find_recursive_file(get_plugin_dir(), "eac3to.exe", "")
    End Function
    Public Function get_mkvmerge() As String
        Return find_recursive_file(get_plugin_dir(), "mkvmerge.exe", "")
    End Function
    Public Function get_mp4box() As String
        Return find_recursive_file(get_plugin_dir(), "mp4box.exe", "")
    End Function

    Public Function get_dgindex() As String
        Return find_recursive_file(get_plugin_dir(), "dgindex.exe", "")
    End Function
    Public Function get_dgAVCindex() As String
        Return find_recursive_file(get_plugin_dir(), "dgAVCindex.exe", "")
    End Function
    ''' <summary>
    ''' ProjectX is a jar, so premux_projectx starts it through get_java instead of running it
    ''' directly.
    ''' </summary>
    Public Function get_projectX() As String
        Return find_recursive_file(get_plugin_dir(), "projectx.jar", "")
    End Function
    ''' <summary>
    ''' Finds java.exe by trying the SysWOW64 folder, then the system folder, then a recursive
    ''' search of Program Files; "" means none was found. IIf evaluates both branches before
    ''' choosing, so the Program Files scan also runs when the system folder copy is returned.
    ''' </summary>
    Public Function get_java() As String
        Dim jre As String = Environment.ExpandEnvironmentVariables("%windir%\SysWOW64\Java.exe")
        If File.Exists(jre) Then
            Return jre
        Else
            Return IIf(File.Exists(Environment.SystemDirectory + "\java.exe"), Environment.SystemDirectory + "\java.exe", find_recursive_file(Environment.ExpandEnvironmentVariables("%programfiles%"), "java.exe", ""))
        End If
    End Function
    ''' <summary>
    ''' Cuts every range listed in fe.resync out of the mux file with ffmpeg and joins the pieces
    ''' with ffmpeg's concat protocol. It returns the joined file or, when the join produced
    ''' nothing, the unchanged mux file. With zero or one sync point the mux file is returned
    ''' untouched and no tool runs. Pieces and result live in fe.pathwork as temp0000, temp0001 and
    ''' so on, and temp, with extensions chosen by the codec branch; the pieces are deleted
    ''' afterwards.
    ''' </summary>
    Public Function concat(ByVal fe As routine.fileexport) As String
        If fe.resync.Count < 2 Then Return fe.muxfile
        enc_busy = True
        Dim concatlist, ext, ext_final As String
        Dim n As Integer
        Dim cmd As ShellCommande
        Dim outfile, codec As String
        ' The visibility of the progress bar and the track bar is saved here and restored after
        ' the join, because ffmpeg progress is shown in the progress bar in place of the track
        ' bar.
        Dim p_prgVisible As Boolean = Form1.ProgressBar1.Visible
        Dim args, argsCut, maps As String
        Dim p_prgtrackVisible As Boolean = Form1.TrackBar1.Visible
        Form1.ProgressBar1.Visible = True
        Form1.ProgressBar1.Value = 0
        Form1.TrackBar1.Visible = False
        n = 0
        argsCut = ""
        concatlist = "concat:"
        ext = Path.GetExtension(fe.muxfile)
        ext_final = ext
        codec = ""
        maps = ""
        Dim v As MediaInfoVideoTrack
        ' One -map per known track keeps exactly those video and audio streams in each piece,
        ' addressed by position within their kind. Example: two video and three audio tracks give
        ' -map 0:v:0 -map 0:v:1 -map 0:a:0 -map 0:a:1 -map 0:a:2, and streams of other kinds are
        ' left out.
        For Each v In fe.videotrack
            maps += String.Format(" -map 0:v:{0}", fe.videotrack.IndexOf(v))
        Next
        Dim a As MediaInfoAudioTrack
        For Each a In fe.audiotrack
            maps += String.Format(" -map 0:a:{0}", fe.audiotrack.IndexOf(a))
        Next
        ' Only the video format decides the piece codec. Any format other than AVC is re-encoded
        ' with MJPEG video at q 1 and 16-bit PCM audio into AVI pieces.
        Select Case fe.v_Format.ToUpper.Trim
            Case "AVC"
                Select Case fe.p_Format
                    Case "MPEG-4", "Matroska"
                        ' The concat protocol joins the pieces byte after byte, so AVC from an
                        ' MPEG-4 or Matroska container is rewritten as Annex B in MPEG-TS pieces.
                        codec += "-c copy -bsf:v h264_mp4toannexb -f mpegts"
                        ext = ".ts"
                    ' AVC in any other container, MPEG-TS for example, is cut with a plain stream
                    ' copy into pieces that carry the source extension.
                    Case Else
                        codec = "-c copy"
                End Select
            Case Else
                codec = "-c:a pcm_s16le -c:v mjpeg -async 1 -q:v 1 -qmin 1 -pix_fmt yuvj420p -vf " & quote("format=yuv420p")
                ' ext_final follows ext only in this branch, so the joined file keeps the source
                ' extension in both AVC cases and becomes .avi for everything else.
                ext = ".avi"
                ext_final = ext
        End Select
        ' The stream maps are appended after the codec options, so every piece gets the same
        ' stream selection.
        codec += maps
        Dim s As SyncPoint
        For Each s In fe.resync
            argsCut = ""
            ' -ss placed before -i seeks in the input, and -t limits the output to the range
            ' length, both as hh:mm:ss.mmm. Example: debut 60 and fin 90.5 give -ss 00:01:00.000
            ' -t 00:00:30.500, written to pathwork\temp0000.ts for the first range of an AVC
            ' Matroska source. A missing trailing backslash on pathwork is added.
            argsCut += String.Format(" -y  -ss {0} -t {1} -i {2} {3} {4}", sec2timestr(s.debut), sec2timestr(s.fin - s.debut), quote(fe.muxfile), codec, quote(String.Format("{0}temp{1:0000}{2}", IIf(fe.pathwork.EndsWith("\"), fe.pathwork, fe.pathwork & "\"), n, ext)))
            ' Every piece path is appended with a pipe separator, and the trailing pipe is removed
            ' after the loop, giving for example concat:C:\w\temp0000.ts|C:\w\temp0001.ts.
            concatlist = concatlist & String.Format("{0}temp{1:0000}{2}", IIf(fe.pathwork.EndsWith("\"), fe.pathwork, fe.pathwork & "\"), n, ext) & "|"
            n += 1
            cmd = New ShellCommande
            cmd.filename = get_ffmpeg()
            cmd.arguments = argsCut.TrimStart(" ")
            cmd.tofexec = ShellCommande.typeofexec.ffmpeg
            cmd.outmode = ShellCommande.typeofout.err
            If Debugger.IsAttached Then cmd.trace_form = Form1.cmd
            cmd.out_form = Form1.ProgressBar1
            ' The status label, the notification and the ShellCommande message share the same text
            ' for every piece.
            Form1.ToolStripStatusLabel1.Text = "Pre-muxage de " & fe.source_base
            cmd.messagestr = "Pre-muxage " & fe.source_base
            Form1.viewnotify("Pre-muxage " & fe.source_base)
            cmd.run()
            cmd = Nothing
        Next
        If concatlist.EndsWith("|") Then
            concatlist = concatlist.Substring(0, concatlist.Length - 1)
        End If
        ' Cleared so the options used for cutting the pieces do not reach the join.
        codec = ""
        ' Only AAC audio adds options to the final join: its ADTS frames from the pieces become the
        ' final container's AAC, unless that container is MPEG-TS, which keeps them. Every other
        ' format is joined with a plain stream copy.
        Select Case fe.a_Format.ToUpper.Trim
            Case "AAC"
                If fe.p_Format <> "MPEG-TS" Then codec += " -bsf:a aac_adtstoasc"
        End Select
        ' The joined output is pathwork\temp plus ext_final, for example temp.mkv built from the
        ' .ts pieces of a Matroska source.
        outfile = String.Format("{0}temp{1}", IIf(fe.pathwork.EndsWith("\"), fe.pathwork, fe.pathwork & "\"), ext_final)
        ' The whole concat: list is quoted as one input so paths with spaces survive; all streams
        ' are stream-copied.
        args = String.Format("-y -i {0} -c copy{1} {2}", quote(concatlist), codec, quote(outfile))
        cmd = New ShellCommande
        cmd.filename = get_ffmpeg()
        cmd.arguments = args.TrimStart(" ")
        cmd.tofexec = ShellCommande.typeofexec.ffmpeg
        cmd.outmode = ShellCommande.typeofout.err
        If Debugger.IsAttached Then cmd.trace_form = Form1.cmd
        cmd.out_form = Form1.ProgressBar1
        Form1.ToolStripStatusLabel1.Text = "Pre-muxage de " & fe.source_base
        cmd.messagestr = "Pre-muxage " & fe.source_base
        Form1.viewnotify("Pre-muxage " & fe.source_base)
        cmd.run()
        cmd = Nothing
        Dim y As Integer
        ' n is one past the last piece index, so the first test normally finds nothing; counting
        ' down to 0 removes every piece that exists.
        For y = n To 0 Step -1
            If File.Exists(String.Format("{0}temp{1:0000}{2}", IIf(fe.pathwork.EndsWith("\"), fe.pathwork, fe.pathwork & "\"), y, ext)) Then
                File.Delete(String.Format("{0}temp{1:0000}{2}", IIf(fe.pathwork.EndsWith("\"), fe.pathwork, fe.pathwork & "\"), y, ext))
            End If
        Next
        Form1.ProgressBar1.Visible = p_prgVisible
        Form1.TrackBar1.Visible = p_prgtrackVisible
        Form1.ToolStripStatusLabel1.Text = ""
        enc_busy = False
        ' File.Exists decides success: a failed join leaves no temp file, and the original mux
        ' file is returned instead.
        Return IIf(File.Exists(outfile), outfile, fe.muxfile)
    End Function
    ''' <summary>
    ''' Runs DGAVCIndex on Source and returns the index path, or "" when the tool is missing or no
    ''' index appeared. destination gets .DGA appended unless it already ends that way in any letter
    ''' case, so C:\w\film becomes C:\w\film.DGA. Method 0 writes the index with -o, and methods 1
    ''' and 2 use -od. Any method other than 0 adds -a, and method 2 appends another -a after the
    ''' output switch. -e is always passed, and -h only when bhide is True.
    ''' </summary>
    Public Function demux_DGAVCIndex(ByVal Source As String, ByVal destination As String, Optional ByVal method As Long = 2, Optional ByVal bhide As Boolean = False) As String
        If get_dgAVCindex() = "" Then Return ""
        If destination.ToUpper.EndsWith(".DGA") = False Then
            destination += ".DGA"
        End If
        Dim args As String = ""
        args = args & " -i " & quote(Source)
        If method <> 0 Then args += " -a"
        Dim cmd As ShellCommande
        Select Case method
            Case 0
                args = args & " -o " & quote(destination)
            Case 1
                args = args & " -od " & quote(destination)
            Case 2
                args = args & " -od " & quote(destination) & " -a"
        End Select
        args += " -e" & IIf(bhide, " -h", "")
        cmd = New ShellCommande
        cmd.filename = quote(get_dgAVCindex())
        cmd.arguments = args
        cmd.tofexec = ShellCommande.typeofexec.dgindex
        cmd.out_form = Form1.ProgressBar1
        cmd.outmode = ShellCommande.typeofout.standard
        cmd.messagestr = "Demuxage "
        cmd.run()
        cmd = Nothing
        If File.Exists(destination) Then
            Return destination
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Returns the ffprobe stream lines for a file, each trimmed, for example a line beginning
    ''' "Stream #0:1". ffprobe prints this information on standard error, so only that pipe is
    ''' redirected. It is read to the end before WaitForExit so a full pipe cannot stall the child.
    ''' The text is split on carriage returns and each piece is trimmed before the ^Stream # test.
    ''' </summary>
    Public Function get_finfo(ByVal source As String) As List(Of String)
        Dim result As List(Of String)
        Dim p As New Process()
        p.StartInfo.FileName = get_ffprobe()
        p.StartInfo.Arguments = String.Format("-i {0}", quote(source))
        p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardOutput = False
        p.StartInfo.RedirectStandardError = True
        p.Start()
        Dim output As String = p.StandardError.ReadToEnd()
        p.WaitForExit()
        p = Nothing
        result = New List(Of String)
        For Each output In output.Split(vbCr)
            If Regex.IsMatch(output.Trim, "^Stream #") Then
                result.Add(output.Trim)
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Runs DGIndex with its bracketed -IF/-OFD syntax, the output method from method and a fixed
    ''' block of switches. It returns destination &amp; ".d2v" if that file exists, otherwise "".
    ''' Unlike demux_DGAVCIndex, destination is a base name here: C:\w\film yields C:\w\film.d2v.
    ''' </summary>
    Public Function demux_DGIndex(ByVal Source As String, ByVal destination As String, Optional ByVal method As Long = 2, Optional ByVal bhide As Boolean = True) As String
        If get_dgindex() = "" Then Return ""
        Dim args As String = " -IF=[" & Source & "]"
        args = args & " -OM=" & method
        args += " -ia 2 -fo 0 -yr 1 -tn 1 -om 2 -drc 2 -dsd 0 -dsa 0"
        args = args & " -OFD=[" & destination & "]"
        ' -exit closes the tool when it is done; -hide is added only when bhide is True, which is
        ' the default here.
        args = args & " -exit" & IIf(bhide, " -hide", "")
        Dim cmd As ShellCommande = New ShellCommande
        cmd.filename = get_dgindex()
        cmd.arguments = args
        cmd.tofexec = ShellCommande.typeofexec.dgindex
        cmd.out_form = Form1.ProgressBar1
        cmd.outmode = ShellCommande.typeofout.standard
        cmd.messagestr = "Demuxage "
        cmd.run()
        cmd = Nothing
        If File.Exists(destination & ".d2v") Then
            Return destination & ".d2v"
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Checks for avisynth.dll in the system folder and accepts it only when its file version is
    ''' 2.x with a minor part of 6 or more, so 2.5 fails and so does any major version other than 2.
    ''' The result is written to UseAVS and saved at once, in both cases, so a later install or
    ''' removal is picked up on the next call. The CheckBox3 mirror is updated only while debugging.
    ''' </summary>
    Public Function GetAvisynth() As Boolean
        Dim isok As Boolean
        If New FileInfo(Environment.SystemDirectory & "\avisynth.dll").Exists Then
            Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(Environment.SystemDirectory & "\avisynth.dll")
            If fvi.FileMajorPart = 2 And fvi.FileMinorPart >= 6 Then
                isok = True
            Else
                isok = False
                wtrace("Version incorrecte d'Avisynth -> " & fvi.FileVersion.ToString)
            End If
        Else
            isok = False
            wtrace("Avisynth n'est pas installé")
        End If
        If Not isok Then
            My.Settings.UseAVS = False
            My.Settings.Save()
            wtrace("Désactive l'utilisation Avisynth dans FFMPEG & Preview")
        Else
            My.Settings.UseAVS = True
            My.Settings.Save()
            wtrace("Active l'utilisation Avisynth dans FFMPEG & Preview")
        End If
        If Debugger.IsAttached Then
            Form1.CheckBox3.Checked = isok
        End If
        Return isok
    End Function
    ''' <summary>
    ''' Parses a clock string with the date parser and returns whole seconds within the day.
    ''' Milliseconds are dropped, and anything IsDate rejects gives 0. Example: "01:02:03" returns
    ''' 3723.
    ''' </summary>
    Public Function timestring2second(ByVal s As String) As Long
        If Not IsDate(s) Then Return 0
        Dim ts As TimeSpan
        ' Joining the string to today's date and subtracting midnight turns the time of day into a
        ' TimeSpan.
        ts = CDate(Date.Today & " " & s).Subtract(Date.Today)
        Return (ts.Hours * 60 + ts.Minutes) * 60 + ts.Seconds
    End Function
    ''' <summary>
    ''' Formats seconds as [-]hh:mm:ss.mmm for ffmpeg -ss and -t and for the range labels. The sign
    ''' is taken first and the absolute value is formatted, so -75.5 gives -00:01:15.500. Only the
    ''' Hours component is printed and whole days are dropped: 90061 s gives 01:01:01.000.
    ''' </summary>
    Public Function sec2timestr(ByVal sec As Double) As String
        Dim ts As TimeSpan
        Dim sign As String = ""
        If sec < 0 Then
            sign = "-"
        End If
        sec = Math.Abs(sec)
        ts = TimeSpan.FromSeconds(sec)
        Return sign & ts.Hours.ToString.PadLeft(2, "0") & ":" & ts.Minutes.ToString.PadLeft(2, "0") & ":" & ts.Seconds.ToString.PadLeft(2, "0") & "." & ts.Milliseconds.ToString.PadLeft(3, "0")
    End Function
    ''' <summary>
    ''' Returns the smallest multiple of step1 strictly above val. 17 with 16 gives 32, and 16 with
    ''' 16 also gives 32 because val is incremented before the first test. A step1 of 0 makes Mod
    ''' throw DivideByZeroException.
    ''' </summary>
    Public Function GetNextMod(ByVal val As Integer, ByVal step1 As Integer) As Integer
        Do
            val += 1
        Loop While val Mod step1 <> 0
        Return val
    End Function
    ''' <summary>
    ''' Returns the largest multiple of step1 strictly below val: 34 with 2 gives 32, 33 with 2
    ''' gives 32, and 16 with 16 gives 0. Negative inputs keep going down, so -1 with 2 gives -2.
    ''' </summary>
    Public Function GetPreviousMod(ByVal val As Integer, ByVal step1 As Integer) As Integer
        Do
            val -= 1
        Loop While val Mod step1 <> 0
        Return val
    End Function
    ''' <summary>
    ''' Returns the display aspect ratio of the output picture as width over height. The source
    ''' ratio comes from the DisplayAspectRatio string and is scaled by the fixed factor when
    ''' PixelAspectRatio is not 1. It is then snapped to whole pixels through an integer Point and
    ''' finally stretched by the crop. Example: 1920x1080 at 1.778 snaps to 1920/1080 ≈ 1.7778, and
    ''' a crop to 1920x800 multiplies that by (1920/1920)/(800/1080), giving 2.4.
    ''' </summary>
    Public Function get_arcible(ByVal f As routine.fileexport, Optional ByVal with_crop As Boolean = True) As Double
        Dim h_crop, w_crop As Integer
        Dim ar As Double
        Dim h, modulo As Integer
        Dim pt As Point
        Dim w As Integer = f.v_Width
        h = f.v_Height
        modulo = My.Settings.Modulo
        w_crop = w
        h_crop = h
        If f.crop And with_crop Then
            w_crop = f.croprectangle.Width
            h_crop = f.croprectangle.Height
        End If
        ' Val reads the leading number of the string, so a decimal ratio such as "1.778" parses
        ' directly and empty text gives 0.
        ar = Val(f.v_DisplayAspectRatio)
        If Val(f.v_PixelAspectRatio) <> 1 Then
            ar *= 1.0255
        End If
        pt = New Point(1, 1)
        ' Point coordinates are integers, so ar * h is rounded to the nearest pixel: 1.778 * 1080
        ' = 1920.24 becomes 1920. With pt.Y = w, the next line reduces to pt.X / h.
        pt.X = ar * h
        pt.Y = w
        ar = pt.X * w / (pt.Y * h)
        ' w_crop/w over h_crop/h scales the ratio by the fractions of width and height that are
        ' kept; without a crop both fractions are 1.
        Return w_crop / w / (h_crop / h) * ar
    End Function
    ''' <summary>
    ''' Computes the output frame size for the chosen width. The height is w_dest divided by the
    ''' aspect ratio, rounded to the nearest multiple of the Modulo setting. Example: w_dest 1280,
    ''' ratio 2.4 and Modulo 16 give 533.33 / 16 = 33.33, CInt gives 33, and the height is 528. A
    ''' Modulo of 0 makes the quotient infinite, and CInt then throws.
    ''' </summary>
    Public Function get_size(ByVal f As routine.fileexport) As Point
        Dim ar As Double = get_arcible(f, True)
        Dim modulo As Integer = My.Settings.Modulo
        Dim sz As Point = New Point(f.w_dest, CInt(f.w_dest / ar / modulo) * modulo)
        Return sz
    End Function
    ''' <summary>
    ''' Estimates black borders by running ffmpeg's cropdetect over 50 frames and returns the first
    ''' crop=w:h:x:y it reports as Rectangle(x, y, w, h). The start frame defaults to half of
    ''' MediaInfo's frame count and becomes a seek time through the frame rate: frame 1500 at 25 fps
    ''' seeks to 00:01:00.000. cropdetect=24:16 uses a black limit of 24 and rounds sizes to
    ''' multiples of 16. When nothing parses, even after a traced exception, the zero result becomes
    ''' fe's full frame at 0,0 if fe was given and stays empty otherwise.
    ''' </summary>
    Public Function detectcrop(ByVal source As String, Optional ByVal frame As Long = -1, Optional ByVal fe As routine.fileexport = Nothing) As Rectangle
        Dim ch, cx, cy As Integer
        Dim cw As Integer = 0
        ch = 0
        cx = 0
        cy = 0
        Dim proc As Process
        Dim output As String
        Dim err_reader, out_reader As StreamReader
        Dim psi As ProcessStartInfo
        Dim fps As Double
        Dim values() As String
        Try
            psi = New ProcessStartInfo(If(Environment.OSVersion.Platform = PlatformID.Unix, get_ffmpeg(), quote(get_ffmpeg())))
            With psi
                fps = Val(getmediainfofile(source, "FrameRate", StreamKind.Visual))
                If frame = -1 Then
                    frame = Val(getmediainfofile(source, "FrameCount", StreamKind.Visual)) / 2
                End If
                ' -ss placed before -i seeks in the input, -an drops audio and -f null discards
                ' the frames, so only the cropdetect log on standard error matters. A frame rate
                ' of 0 makes the seek time non-finite, and the resulting exception is caught by
                ' the Try.
                .Arguments = "-ss " & sec2timestr(frame * (1 / fps)) & " -y -i " & quote(source) & " -vframes 50 -vf cropdetect=24:16 -an -f null out.null"
                .UseShellExecute = False
                .RedirectStandardOutput = True
                .RedirectStandardInput = False
                .RedirectStandardError = True
                .CreateNoWindow = True
            End With
            proc = New Process()
            proc.StartInfo = psi
            proc.Start()
            out_reader = proc.StandardOutput
            err_reader = proc.StandardError
            ' Standard error is drained completely before waiting so the child cannot block on a
            ' full pipe; the DoEvents loop then keeps the window responsive until the process
            ' exits.
            output = err_reader.ReadToEnd()
            While Not proc.HasExited
                Application.DoEvents()
            End While
            proc.WaitForExit()
            proc.Dispose()
            proc = Nothing
            ' Only the first match is used; cropdetect logs a line per frame, and the later lines
            ' are ignored.
            If Regex.IsMatch(output, "crop=[0-9]{1,8}:[0-9]{1,8}:[0-9]{1,8}:[0-9]{1,8}") Then
                values = Regex.Match(output, "crop=[0-9]{1,8}:[0-9]{1,8}:[0-9]{1,8}:[0-9]{1,8}").Value.Replace("crop=", "").Split(":")
                Integer.TryParse(values(0), cw)
                Integer.TryParse(values(1), ch)
                Integer.TryParse(values(2), cx)
                Integer.TryParse(values(3), cy)
            End If
        Catch ex As Exception
            wtrace(String.Format("DetectCrop :: Exception = {0}", ex.Message))
        End Try
        ' Zero in every field means nothing was parsed.
        If cx + cy + cw + ch = 0 AndAlso fe IsNot Nothing Then
            cw = fe.v_Width
            ch = fe.v_Height
        End If
        Dim r As Rectangle = New Rectangle(cx, cy, cw, ch)
        Return r
    End Function
    ''' <summary>
    ''' True for a 64-bit process, judged by pointer size; a 32-bit process on 64-bit Windows
    ''' returns False.
    ''' </summary>
    Public Function Is64bit() As Boolean
        Dim r As Boolean = Marshal.SizeOf(GetType(IntPtr)) = 8
        Return r
    End Function
    ''' <summary>
    ''' Builds an FFMS2 index for fe with ffmsindex.exe when the tool is found and the index file is
    ''' missing or writeforce is set. It then returns fe.ffmsindex_source if that file exists,
    ''' otherwise "". The input is the mux file when that is non-empty, else the source file. -f
    ''' overwrites, -t passes atrack, and the demuxer switch comes from the demux table.
    ''' </summary>
    Public Function make_ffmsindex(ByVal fe As routine.fileexport, Optional ByVal demuxer As routine.ffmsindex_option = ffmsindex_option.defaut, Optional ByVal vtrack As Integer = -1, Optional ByVal atrack As Integer = -1, Optional ByVal pb As Object = Nothing, Optional ByVal writeforce As Boolean = False) As String
        ' Indexed by ffmsindex_option, so the entry order must follow the enum: defaut (0) adds no
        ' -m switch, lavf (1) adds "-m lavf ", and so on up to haaliogg (4).
        Dim demux() As String = {"", "-m lavf ", "-m matroska ", "-m haalimpeg ", "-m haaliogg "}
        Dim cmd As ShellCommande
        If Not find_recursive_file(get_plugin_dir(), "ffmsindex.exe", "") = "" And (Not File.Exists(fe.ffmsindex_source) Or writeforce) Then
            cmd = New ShellCommande
            cmd.filename = find_recursive_file(get_plugin_dir(), "ffmsindex.exe", "")
            If fe.muxfile <> "" Then
                cmd.arguments = quote(fe.muxfile) & String.Format(" -f -t {0} ", atrack) & demux(demuxer) & quote(fe.ffmsindex_source)
            Else
                cmd.arguments = quote(fe.sourcefile) & String.Format(" -f -t {0} ", atrack) & demux(demuxer) & quote(fe.ffmsindex_source)
            End If
            cmd.tofexec = ShellCommande.typeofexec.ffmsindex
            ' Progress is routed to pb only when one is supplied.
            If pb IsNot Nothing Then cmd.out_form = pb
            cmd.outmode = ShellCommande.typeofout.standard
            cmd.messagestr = "Indexation de " & fe.source_base
            Form1.ToolStripStatusLabel1.Text = "Indexation de " & fe.source_base
            cmd.run()
            ' DoEvents lets the status label repaint before it is cleared.
            Application.DoEvents()
            Form1.ToolStripStatusLabel1.Text = ""
        End If
        If New FileInfo(fe.ffmsindex_source).Exists Then
            Return fe.ffmsindex_source
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Writes the video source part of an Avisynth script through FFMS2. It loads ffms2.dll,
    ''' rebuilds the index, and opens the source in a try block with FFVideoSource and AssumeFPS,
    ''' falling back to DirectShowSource in the catch block. Without ffms2.dll only the DirectShow
    ''' line is written. The index is rebuilt on every call because writeforce is passed as True.
    ''' </summary>
    Public Sub avs_v_ffms(ByVal filenumber As Integer, ByVal fe As routine.fileexport, Optional ByVal _atrack As Integer = -1)
        Dim index_file As String = ""
        If find_recursive_file(get_plugin_dir(), "ffms2.dll", "") <> "" Then
            PrintLine(filenumber, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "ffms2.dll", "")) & ")")
            index_file = make_ffmsindex(fe, ffmsindex_option.defaut, -1, _atrack, Form1.ProgressBar1, True)
            PrintLine(filenumber, "try {")
            If index_file <> "" Then
                ' With an index file, FFVideoSource reads it as its cache; without one, the script
                ' indexes the source itself through FFIndex when it is loaded.
                PrintLine(filenumber, "FFVideoSource(" & quote(fe.sourcefile) & ", cache=true, cachefile =" & quote(index_file) & ")")
            Else
                PrintLine(filenumber, "FFIndex(" & quote(fe.sourcefile) & ")")
                PrintLine(filenumber, "FFVideoSource(" & quote(fe.sourcefile) & ")")
            End If
            ' The frame rate text can carry the locale's decimal comma, for example "23,976" under
            ' French settings, while Avisynth needs "23.976".
            PrintLine(filenumber, String.Format("AssumeFPS({0})", fe.v_FrameRate.ToString.Replace(",", ".")))
            PrintLine(filenumber, "}")
            PrintLine(filenumber, "catch(errmsg) {")
            avs_v_directshow(filenumber, fe)
            PrintLine(filenumber, "}")
        Else
            avs_v_directshow(filenumber, fe)
        End If
    End Sub
    ''' <summary>
    ''' Writes the audio part through FFAudioSource inside try/catch, falling back to DirectShow
    ''' audio through avs_a_directshow, which first extracts a WAV with ffmpeg. The index is rebuilt
    ''' when it is missing or when a specific track is requested. With _atrack = -1 the track is the
    ''' stream order of astream, or of astream2 when select_audio is non-zero. audioonly writes the
    ''' audio clip alone; otherwise AudioDub attaches it to the video held in last.
    ''' </summary>
    Public Sub avs_a_ffms(ByVal filenumber As Integer, ByVal fe As routine.fileexport, Optional ByVal _atrack As Integer = -1, Optional ByVal audioonly As Boolean = False, Optional ByVal select_audio As Integer = 0)
        Dim audiofile As String
        If find_recursive_file(get_plugin_dir(), "ffms2.dll", "") <> "" Then
            PrintLine(filenumber, "try {")
            If Not New FileInfo(fe.ffmsindex_source).Exists Or _atrack <> -1 Then
                ' The rebuilt path is stored back into fe so later writers reuse it.
                fe.ffmsindex_source = make_ffmsindex(fe, ffmsindex_option.defaut, -1, _atrack, Form1.ProgressBar1, True)
            End If
            If _atrack = -1 Then
                If select_audio <> 0 Then
                    _atrack = fe.IDtoOrder(fe.astream2)
                Else
                    _atrack = fe.IDtoOrder(fe.astream)
                End If
            End If
            If New FileInfo(fe.ffmsindex_source).Exists Then
                If audioonly Then
                    PrintLine(filenumber, "FFAudioSource(" & quote(fe.sourcefile) & String.Format(" ,track={0}, cachefile={1}", _atrack, quote(fe.ffmsindex_source)) & ")")
                Else
                    PrintLine(filenumber, "AudioDub(last, FFAudioSource(" & quote(fe.sourcefile) & String.Format(" ,track={0}, cachefile={1}", _atrack, quote(fe.ffmsindex_source)) & "))")
                End If
            ElseIf audioonly Then
                PrintLine(filenumber, "FFAudioSource(" & quote(fe.sourcefile) & ")")
            Else
                PrintLine(filenumber, "AudioDub(last, FFAudioSource(" & quote(fe.sourcefile) & "))")
            End If
            PrintLine(filenumber, "}")
            PrintLine(filenumber, "catch(errmsg) {")
            ' The fallback always extracts the primary audio track, because select_audio is passed
            ' as 0.
            audiofile = avs_a_directshow(filenumber, fe, "", audioonly, 0)
            PrintLine(filenumber, "}")
        Else
            audiofile = avs_a_directshow(filenumber, fe, "", audioonly, 0)
        End If
    End Sub
    ''' <summary>
    ''' DirectShow source for video only; convertfps with the stored rate makes the frame rate
    ''' constant, with any decimal comma turned into a dot.
    ''' </summary>
    Public Sub avs_v_directshow(ByVal filenumber As Integer, ByVal fe As routine.fileexport)
        PrintLine(filenumber, "DirectShowSource(" & quote(fe.sourcefile) & ", audio=false, convertfps=true, fps=" & fe.v_FrameRate.ToString.Replace(",", ".") & " )")
    End Sub
    ''' <summary>
    ''' Last-resort audio: reads the source's own audio through DirectShow, either alone or dubbed
    ''' onto last.
    ''' </summary>
    Public Sub avs_a_directshow(ByVal filenumber As Integer, ByVal fe As routine.fileexport, Optional ByVal audioonly As Boolean = False)
        If audioonly Then
            PrintLine(filenumber, "DirectShowSource(" & quote(fe.sourcefile) & ", video = False)")
        Else
            PrintLine(filenumber, "AudioDub(last, DirectShowSource(" & quote(fe.sourcefile) & ", video = False))")
        End If
    End Sub
    ''' <summary>
    ''' Writes DirectShow audio from a separate file. When no file is given, the chosen track is
    ''' first extracted by demux_audio_ffmpeg with the codec from demux_ff_audio. A "DELAY" tag in
    ''' the file name, in any letter case, is read as milliseconds and applied with DelayAudio in
    ''' seconds: "a DELAY -120ms.ac3" yields -0.1200. Returns the audio file used so callers can
    ''' reuse it; "" means the source's own audio was used.
    ''' </summary>
    Public Function avs_a_directshow(ByVal filenumber As Integer, ByVal fe As routine.fileexport, ByVal AVC_Audio As String, Optional ByVal audioonly As Boolean = False, Optional ByVal select_audio As Integer = 0) As String
        If AVC_Audio = "" Then
            AVC_Audio = demux_audio_ffmpeg(fe, IIf(select_audio <> 0, fe.IDtoOrder(fe.astream2), fe.IDtoOrder(fe.astream)), My.Settings.demux_ff_audio, ".wav", IIf(select_audio <> 0, fe.astream2, fe.astream))
        End If
        If AVC_Audio <> "" Then
            Dim delay As Double
            If InStr(1, UCase(AVC_Audio), "DELAY", CompareMethod.Text) <> 0 Then
                ' Val skips the leading space and stops at the first non-numeric character, so "
                ' -120ms.ac3" gives -120.
                delay = Val(Mid(AVC_Audio, InStr(1, UCase(AVC_Audio), "DELAY") + 5, Len(AVC_Audio)))
                If audioonly Then
                    ' Formatting with four decimals and then turning the comma into a dot keeps
                    ' Avisynth's number syntax under any locale.
                    PrintLine(filenumber, "DelayAudio(DirectShowSource(" & quote(AVC_Audio) & ", video = False), " & Format(delay / 1000, "0.0000").Replace(",", ".") & " )")
                Else
                    PrintLine(filenumber, "AudioDub(last,DelayAudio(DirectShowSource(" & quote(AVC_Audio) & ", video = False), " & Format(delay / 1000, "0.0000").Replace(",", ".") & " ))")
                End If
            ElseIf audioonly Then
                PrintLine(filenumber, "DirectShowSource(" & quote(AVC_Audio) & ", video = False)")
            Else
                PrintLine(filenumber, "AudioDub(last, DirectShowSource(" & quote(AVC_Audio) & ", video = False))")
            End If
        Else
            avs_a_directshow(filenumber, fe, audioonly)
        End If
        Return AVC_Audio
    End Function
    ''' <summary>
    ''' Works like the DirectShow writer but opens the file with UnicAudioSource when uNicAudio.dll
    ''' is in the plugin tree. Without the plugin, or without a file, it hands the file to
    ''' avs_a_directshow and returns what that call returns.
    ''' </summary>
    Public Function avs_a_nicaudio(ByVal filenumber As Integer, ByVal fe As routine.fileexport, ByVal AVC_Audio As String, Optional ByVal audioonly As Boolean = False, Optional ByVal select_audio As Integer = 0) As String
        If AVC_Audio = "" Then
            AVC_Audio = demux_audio_ffmpeg(fe, IIf(select_audio <> 0, fe.IDtoOrder(fe.astream2), fe.IDtoOrder(fe.astream)), My.Settings.demux_ff_audio, ".wav", IIf(select_audio <> 0, fe.astream2, fe.astream))
        End If
        If AVC_Audio <> "" And find_recursive_file(get_plugin_dir(), "uNicAudio.dll", "") <> "" Then
            Dim delay As Double
            If InStr(1, UCase(AVC_Audio), "DELAY", CompareMethod.Text) <> 0 Then
                delay = Val(Mid(AVC_Audio, InStr(1, UCase(AVC_Audio), "DELAY") + 5, Len(AVC_Audio)))
                If audioonly Then
                    PrintLine(filenumber, "DelayAudio(UnicAudioSource(" & quote(AVC_Audio) & "), " & Format(delay / 1000, "0.0000").Replace(",", ".") & " )")
                Else
                    PrintLine(filenumber, "AudioDub(last,DelayAudio(UnicAudioSource(" & quote(AVC_Audio) & "), " & Format(delay / 1000, "0.0000").Replace(",", ".") & " ))")
                End If
            ElseIf audioonly Then
                PrintLine(filenumber, "UnicAudioSource(" & quote(AVC_Audio) & ")")
            Else
                PrintLine(filenumber, "AudioDub(last, UnicAudioSource(" & quote(AVC_Audio) & "))")
            End If
        Else
            AVC_Audio = avs_a_directshow(filenumber, fe, AVC_Audio, audioonly, 0)
        End If
        Return AVC_Audio
    End Function
    ''' <summary>
    ''' Writes the video source through the DGDecode plugins and returns any audio file their
    ''' indexers left next to the index, for the audio writers to reuse. AVC uses
    ''' pathwork\&lt;base&gt;.dga with AVCSource, and MPEG-2 uses the first &lt;base&gt;*.d2v in
    ''' pathwork with MPEG2Source. Both run their indexer when nothing is found, and both fall back
    ''' to DirectShowSource in a catch block or when no index exists. Other codecs get
    ''' DirectShowSource only.
    ''' </summary>
    Public Function avs_v_dgDec(ByVal filenumber As Integer, ByVal fe As routine.fileexport, Optional ByVal _atrack As Integer = -1) As String
        Dim audiofile As String = ""
        Dim dgafile, d2vfile As String
        Select Case fe.v_Codec
            Case "AVC"
                dgafile = ""
                If find_recursive_file(get_plugin_dir(), "DGAVCDecode.dll", "") <> "" Then
                    PrintLine(filenumber, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "DGAVCDecode.dll", "")) & ")")
                    If find_recursive_file(get_plugin_dir(), "uNicAudio.dll", "") <> "" Then
                        PrintLine(filenumber, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "uNicAudio.dll", "")) & ")")
                    End If
                    dgafile = fe.pathwork & fe.source_base & ".dga"
                    If _atrack <> -1 Then
                        ' Dir returns only the name of the first match, or "", for the dga path
                        ' followed by " PID " and the hex track id. Example: astream 4352 searches
                        ' "<pathwork><base>.dga PID 1100*"; the folder is prefixed once something
                        ' is found.
                        audiofile = Dir(dgafile & Replace(" PID " & Hex(_atrack), "0x", 0) & "*")
                    Else
                        audiofile = Dir(dgafile & Replace(" PID " & Hex(fe.astream), "0x", 0) & "*")
                    End If
                    ' Indexing runs only when neither the index nor a matching audio file exists;
                    ' method 2 passes -a so audio is extracted as well.
                    If Not File.Exists(dgafile) And audiofile = "" Then
                        Form1.ToolStripStatusLabel1.Text = "Indexage de " & fe.source_base
                        dgafile = demux_DGAVCIndex(fe.sourcefile, fe.pathwork & fe.source_base, 2, False)
                    End If
                    ' Searched again because indexing may have created the audio file.
                    If _atrack <> -1 Then
                        audiofile = Dir(dgafile & Replace(" PID " & Hex(_atrack), "0x", 0) & "*")
                    Else
                        audiofile = Dir(dgafile & Replace(" PID " & Hex(fe.astream), "0x", 0) & "*")
                    End If
                    If audiofile <> "" Then
                        audiofile = fe.pathwork & audiofile
                    End If
                End If
                If Not File.Exists(dgafile) Then
                    avs_v_directshow(filenumber, fe)
                Else
                    PrintLine(filenumber, "try {")
                    PrintLine(filenumber, "AVCSource(" & quote(dgafile) & ")")
                    PrintLine(filenumber, "}")
                    PrintLine(filenumber, "catch(errmsg) {")
                    avs_v_directshow(filenumber, fe)
                    PrintLine(filenumber, "}")
                End If
            Case "MPEG-2V"
                ' Dir yields the bare name of the first .d2v that starts with the base name, so
                ' the folder is prefixed below.
                d2vfile = Dir(fe.pathwork & fe.source_base & "*.d2v")
                If d2vfile <> "" Then
                    d2vfile = fe.pathwork & d2vfile
                    If _atrack <> -1 Then
                        ' Audio files are looked up as the index name without its extension plus "
                        ' Tc<n>": for index C:\w\film.d2v and track 1 the pattern is "C:\w\film
                        ' Tc1*.*".
                        audiofile = Dir(sans_extension(d2vfile) & String.Format(" Tc{0}*.*", _atrack))
                    Else
                        audiofile = Dir(sans_extension(d2vfile) & String.Format(" Tc{0}*.*", fe.IDtoStreamID(fe.astream)))
                        audiofile = Dir(sans_extension(d2vfile) & String.Format(" Tc{0}*.*", fe.IDtoOrder(fe.astream)))
                    End If
                End If
                If find_recursive_file(get_plugin_dir(), "DGDecode.dll", "") <> "" Then
                    PrintLine(filenumber, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "DGDecode.dll", "")) & ")")
                    ' A missing index is created by demux_DGIndex with output method 2 and its
                    ' window hidden.
                    If Not File.Exists(d2vfile) Then
                        Form1.ToolStripStatusLabel1.Text = "Indexage de " & fe.source_base
                        d2vfile = demux_DGIndex(fe.sourcefile, fe.pathwork & fe.source_base, 2, True)
                    End If
                    If _atrack <> -1 Then
                        audiofile = Dir(sans_extension(d2vfile) & String.Format(" Tc{0}*.*", _atrack))
                    Else
                        audiofile = Dir(sans_extension(d2vfile) & String.Format(" Tc{0}*.*", fe.IDtoStreamID(fe.astream)))
                        audiofile = Dir(sans_extension(d2vfile) & String.Format(" Tc{0}*.*", fe.IDtoOrder(fe.astream)))
                    End If
                    If audiofile <> "" Then
                        audiofile = fe.pathwork & audiofile
                    End If
                Else
                    ' Without DGDecode.dll no index is used, and DirectShow takes over below.
                    d2vfile = ""
                End If
                If d2vfile = "" Then
                    avs_v_directshow(filenumber, fe)
                Else
                    PrintLine(filenumber, "try {")
                    PrintLine(filenumber, "MPEG2Source(" & quote(d2vfile) & ")")
                    PrintLine(filenumber, "}")
                    PrintLine(filenumber, "catch(errmsg) {")
                    avs_v_directshow(filenumber, fe)
                    PrintLine(filenumber, "}")
                End If
            Case Else
                avs_v_directshow(filenumber, fe)
        End Select
        Return audiofile
    End Function
    ''' <summary>
    ''' Writes an Avisynth script named &lt;pathwork&gt;&lt;destname&gt;.avs (info.avs by default)
    ''' and returns its path. The script holds, in order: plugin loads, the video source chosen by
    ''' c_video_mode, the mod-8 crop, Form1.insert_demo and YV12 conversion, then audio by
    ''' c_audio_mode. After that come deinterlacing, smoothing, the user crop, resizing, subtitles,
    ''' the optional downmix, sync-point trims, frame-number overlays and the Down2 function.
    ''' createmode limits the sections to video, audio or both.
    ''' </summary>
    Public Function make_avs(ByVal fe As routine.fileexport, ByVal w_dest As Integer, ByVal h_dest As Integer, Optional ByVal createmode As routine.avs_createmode = avs_createmode.avs_video_audio, Optional ByVal destname As String = "info", Optional ByVal select_audio As Integer = 0) As String
        Dim audioonly As Boolean
        Dim audiofile As String
        Dim f As Integer
        Dim avsfile As String = fe.pathwork & String.Format("{0}.avs", destname)
        f = FreeFile()
        audioonly = createmode = avs_createmode.avs_audio_only
        Try
            ' FileOpen fails when the working folder is missing; the catch block creates the
            ' folder and retries once, so a second failure propagates.
            FileOpen(f, avsfile, OpenMode.Output)
        Catch ex As Exception
            If Directory.Exists(fe.pathwork) = False Then
                Directory.CreateDirectory(fe.pathwork)
            End If
            FileOpen(f, avsfile, OpenMode.Output)
        End Try
        Dim trims As String
        Dim n As Integer
        Dim pos As Double
        ' Each optional plugin is loaded only when found. Yadif is loaded with LoadCPlugin, the
        ' others with LoadPlugin.
        If find_recursive_file(get_plugin_dir(), "FluxSmooth.dll", "") <> "" Then PrintLine(f, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "FluxSmooth.dll", "")) & ")")
        If find_recursive_file(get_plugin_dir(), "Yadif.dll", "") <> "" Then PrintLine(f, "LoadCPlugin(" & quote(find_recursive_file(get_plugin_dir(), "Yadif.dll", "")) & ")")
        ' uNicAudio is loaded here only for the nicaudio audio mode; avs_v_dgDec loads it by
        ' itself for AVC.
        If Not find_recursive_file(get_plugin_dir(), "uNicAudio.dll", "") = "" And fe.c_audio_mode = audio_mode.nicaudio Then PrintLine(f, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "uNicAudio.dll", "")) & ")")
        If find_recursive_file(get_plugin_dir(), "DirectShowSource.dll", "") <> "" Then PrintLine(f, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "DirectShowSource.dll", "")) & ")")
        If find_recursive_file(get_plugin_dir(), "vsfilter.dll", "") <> "" Then PrintLine(f, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "vsfilter.dll", "")) & ")")
        audiofile = ""
        If createmode = avs_createmode.avs_video_audio Or createmode = avs_createmode.avs_video_only Then
            Select Case fe.c_video_mode
                ' The ffmpeg and directshow video modes both end up as DirectShowSource in the
                ' script.
                Case video_mode.ffmpeg, video_mode.directshow
                    avs_v_directshow(f, fe)
                Case video_mode.ffms
                    avs_v_ffms(f, fe, -1)
                Case video_mode.DGDec
                    ' DGDec may return an audio file produced by its indexer; passing it to the
                    ' audio writers below saves a separate ffmpeg extraction.
                    audiofile = avs_v_dgDec(f, fe, -1)
            End Select
            ' Negative Crop sizes trim the right and bottom edges so both dimensions become
            ' multiples of 8: a 720x486 frame loses 6 rows and becomes 720x480.
            PrintLine(f, "Crop(0,0, -Width % 8,-Height % 8)")
            Form1.insert_demo(fe, f)
            PrintLine(f, "ConvertToYV12()")
        End If
        If createmode = avs_createmode.avs_video_audio Or createmode = avs_createmode.avs_audio_only Then
            Select Case fe.c_audio_mode
                Case audio_mode.ffmpeg, audio_mode.directshow
                    ' An empty audiofile makes the writer extract the chosen track itself first.
                    audiofile = avs_a_directshow(f, fe, audiofile, audioonly, select_audio)
                Case audio_mode.ffms
                    avs_a_ffms(f, fe, -1, audioonly, select_audio)
                Case audio_mode.nicaudio
                    audiofile = avs_a_nicaudio(f, fe, audiofile, audioonly, select_audio)
            End Select
        End If
        If createmode = avs_createmode.avs_video_audio Or createmode = avs_createmode.avs_video_only Then
            ' Yadif deinterlacing and FluxSmoothT temporal smoothing are written for every script
            ' that contains video.
            PrintLine(f, "Yadif()")
            PrintLine(f, "FluxSmoothT(4)")
            If fe.crop Then
                ' The user crop uses Avisynth's (left, top, width, height) form, which matches the
                ' Rectangle fields.
                PrintLine(f, String.Format("Crop({0},{1},{2},{3})", fe.croprectangle.Left, fe.croprectangle.Top, fe.croprectangle.Width, fe.croprectangle.Height))
            End If
            PrintLine(f, String.Format("BicubicResize({0}, {1}, 0, 0.5)", w_dest, h_dest))
            If find_recursive_file(get_plugin_dir(), "vsfilter.dll", "") <> "" Then
                For Each s As MediaInfoSubtitleTrack In fe.subtitletrack
                    ' Only external subtitle files that are marked genlock and present on disk are
                    ' burned in by Textsub.
                    If s.sourcetype = MediaInfoSubtitleType.externe And s.genlock AndAlso New FileInfo(s.sourcefile).Exists Then
                        PrintLine(f, String.Format("Textsub({0})", quote(s.sourcefile)))
                    End If
                Next
            End If
        End If
        ' NicAudio mode keeps all channels. Every other audio mode routes clips with 6 or more
        ' channels through Down2, the function appended at the end when audio is part of the
        ' script.
        Select Case fe.c_audio_mode
            Case audio_mode.nicaudio
                wtrace("Audio sans downmixing 2CH")
            Case Else
                PrintLine(f, "Audiochannels() >= 6 ? Down2(last) : last")
        End Select
        ' Sync points become Trim ranges on frame numbers. One point that covers the whole clip
        ' (start 0, end at the frame count) only applies its delay. Several points become named
        ' segments A0, A1 and so on, spliced with ++. A single partial point becomes one Trim.
        If fe.resync.Count > 0 Then
            trims = ""
            If fe.resync(0).debut = 0 And fe.resync(0).FinToFrame = fe.v_FrameCount And fe.resync.Count = 1 Then
                If fe.resync(0).delay <> 0 Then
                    PrintLine(f, String.Format("DelayAudio(last,{0})", fe.resync(0).DelayAvisynth))
                End If
            ElseIf fe.resync.Count > 1 Then
                n = 0
                For Each sp As SyncPoint In fe.resync
                    If sp.delay <> 0 Then
                        ' Example: a point from 10 s to 20 s at 25 fps with a 0.2 s delay writes
                        ' A0 = DelayAudio(Trim(250,500),0.2).
                        PrintLine(f, String.Format("A{0} = DelayAudio(Trim({1},{2}),{3})", n, sp.DebutToFrame, sp.FinToFrame, sp.DelayAvisynth))
                    Else
                        PrintLine(f, String.Format("A{0} = Trim({1},{2})", n, sp.DebutToFrame, sp.FinToFrame))
                    End If
                    ' The segments are joined with the aligned splice ++, and the trailing ++ is
                    ' stripped below, giving A0++A1++A2 for three points.
                    trims += String.Format("A{0}++", n)
                    n += 1
                Next
                If trims.EndsWith("++") Then
                    trims = trims.Substring(0, trims.Length - 2)
                End If
                PrintLine(f, trims)
            Else
                Dim sp0 As SyncPoint = fe.resync(0)
                If sp0.delay <> 0 Then
                    PrintLine(f, String.Format("DelayAudio(Trim({0},{1}),{2})", sp0.DebutToFrame, sp0.FinToFrame, sp0.DelayAvisynth))
                Else
                    PrintLine(f, String.Format("Trim({0},{1})", sp0.DebutToFrame, sp0.FinToFrame))
                End If
            End If
        End If
        If createmode = avs_createmode.avs_video_audio Or createmode = avs_createmode.avs_video_only Then
            ' Sync preview: with CheckBox1 checked and a non-zero Syncframe, the script shows
            ' frame numbers and keeps only 51-frame samples spaced duree_frame / |Syncframe|
            ' apart, stopping 500 frames before the end. Example: 30000 frames and a Syncframe of
            ' 10 give samples at 0, 3000 and so on up to 27000.
            If Form1.CheckBox1.Checked And My.Settings.Syncframe <> 0 Then
                PrintLine(f, "ShowFrameNumber(scroll=false, x=50, y =50, text_color=$ff0000)")
                Dim trimsync As String = ""
                For pos = 0 To fe.duree_frame - 500 Step Math.Floor(fe.duree_frame / Math.Abs(My.Settings.Syncframe))
                    trimsync += String.Format("Trim({0},{1}) ++ ", pos, pos + 50)
                Next
                If trimsync.EndsWith(" ++ ") Then
                    trimsync = Mid(trimsync, 1, trimsync.Length - 4)
                End If
                PrintLine(f, trimsync)
            ElseIf Form1.CheckBox2.Checked Then
                PrintLine(f, "ShowFrameNumber(scroll=false, x=50, y =50, text_color=$ff0000)")
            End If
        End If
        ' Down2 folds six channels, named fl, fr, c, lfe, sl and sr in order, into stereo. Each
        ' side is mixed with its surround channel and with the centre-plus-LFE mix, using the
        ' fixed weights written below.
        If createmode = avs_createmode.avs_video_audio Or createmode = avs_createmode.avs_audio_only Then
            PrintLine(f, "function Down2(clip a)")
            PrintLine(f, "{")
            PrintLine(f, "a = ConvertAudioToFloat(a)")
            PrintLine(f, "fl = GetChannel(a, 1)")
            PrintLine(f, "fr = GetChannel(a, 2)")
            PrintLine(f, "c = GetChannel(a, 3)")
            PrintLine(f, "lfe = GetChannel(a, 4)")
            PrintLine(f, "sl = GetChannel(a, 5)")
            PrintLine(f, "sr = GetChannel(a, 6)")
            PrintLine(f, "l_sl = MixAudio(fl, sl, 0.2929, 0.2929)")
            PrintLine(f, "c_lfe = MixAudio(lfe, c, 0.2071, 0.2071)")
            PrintLine(f, "r_sr = MixAudio(fr, sr, 0.2929, 0.2929)")
            PrintLine(f, "l = MixAudio(l_sl, c_lfe, 1.0, 1.0)")
            PrintLine(f, "r = MixAudio(r_sr, c_lfe, 1.0, 1.0)")
            PrintLine(f, "Return MergeChannels(l, r)")
            PrintLine(f, "}")
        End If
        ' FileClose flushes the script to disk before its path is returned.
        FileClose(f)
        Return avsfile
    End Function
    ''' <summary>
    ''' Extracts one audio track from the mux file with ffmpeg into
    ''' &lt;pathwork&gt;&lt;active_stream&gt;&lt;extension&gt;, reusing that file when it already
    ''' exists with a non-zero length. _atrack is the absolute stream index used in -map 0:N and
    ''' defaults to the stream order of astream; active_stream only names the file and defaults to
    ''' astream. Example: astream 4352 with default arguments writes C:\w\&lt;guid&gt;\4352.wav as
    ''' pcm_s16le. The result is that path when a .wav of that name exists afterwards, otherwise "".
    ''' </summary>
    Public Function demux_audio_ffmpeg(ByVal fe As routine.fileexport, Optional ByVal _atrack As Integer = -1, Optional ByVal acodec As String = "pcm_s16le", Optional ByVal extension As String = ".wav", Optional ByVal active_stream As Integer = -1) As String
        Dim hexid As String = fe.IDtoHex(fe.astream)
        If active_stream = -1 Then
            active_stream = fe.astream
        End If
        If _atrack = -1 Then
            _atrack = fe.IDtoOrder(fe.astream)
        End If
        If New FileInfo(String.Format("{0}{1}{2}", fe.pathwork, active_stream.ToString, extension)).Exists AndAlso New FileInfo(String.Format("{0}{1}{2}", fe.pathwork, active_stream.ToString, extension)).Length > 0 Then
            Return String.Format("{0}{1}{2}", fe.pathwork, active_stream.ToString, extension)
        End If
        Dim cmd As ShellCommande
        Dim args As String
        Dim async As String = ""
        ' A non-zero Syncframe setting also turns on ffmpeg audio resync with -async |Syncframe|,
        ' so -5 gives -async 5.
        If My.Settings.Syncframe <> 0 Then
            async = String.Format(" -async {0}", Math.Abs(My.Settings.Syncframe))
        End If
        ' -vn drops video, and -threads takes its count from get_processor_thread().
        args = " -threads " & String.Format("{0}", get_processor_thread()) & " -y -i " & quote(fe.muxfile) & String.Format(" -vn -map 0:{0} -c:a {1}{2} ", _atrack.ToString, acodec, async) & quote(String.Format("{0}{1}{2}", fe.pathwork, active_stream.ToString, extension))
        cmd = New ShellCommande
        cmd.filename = get_ffmpeg()
        cmd.arguments = args.TrimStart(" ")
        cmd.tofexec = ShellCommande.typeofexec.ffmpeg
        If Debugger.IsAttached Then cmd.trace_form = Form1.cmd
        cmd.out_form = Form1.ProgressBar1
        Form1.ToolStripStatusLabel1.Text = "Compression AUDIO de " & fe.source_base
        cmd.messagestr = "Compression AUDIO de " & fe.source_base
        Form1.viewnotify("Compression AUDIO de " & fe.source_base)
        cmd.run()
        cmd = Nothing
        Return IIf(File.Exists(String.Format("{0}{1}{2}", fe.pathwork, active_stream.ToString, ".wav")), String.Format("{0}{1}{2}", fe.pathwork, active_stream.ToString, ".wav"), "")
    End Function
    ''' <summary>
    ''' Selects the video source that make_avs writes. ffmpeg and directshow both write
    ''' DirectShowSource, DGDec uses the DGDecode indexers and ffms uses FFMS2. Values come from the
    ''' Video_CB setting as numbers, so stored settings depend on this numbering.
    ''' </summary>
    Public Enum video_mode As UInteger
        ffmpeg = 0
        directshow = 1
        DGDec = 2
        ffms = 3
    End Enum
    ''' <summary>
    ''' Selects the audio source that make_avs writes; nicaudio also skips the Down2 stereo fold.
    ''' Stored as a number in the audio_CB setting.
    ''' </summary>
    Public Enum audio_mode As UInteger
        ffmpeg = 0
        directshow = 1
        nicaudio = 2
        ffms = 3
    End Enum
    ''' <summary>
    ''' Demuxer choice for make_ffmsindex. Each value indexes its demux table, so the order and
    ''' numbering must match that array.
    ''' </summary>
    Public Enum ffmsindex_option As UInteger
        defaut = 0
        lavf = 1
        matroska = 2
        haalimpeg = 3
        haaliogg = 4
    End Enum
    Public Enum format_chapter_mp4 As UInteger
        txt = 0
        xml = 1
    End Enum
    ''' <summary>
    ''' Chooses which sections make_avs writes; audio_only also makes the audio writers emit a bare
    ''' clip instead of AudioDub onto last.
    ''' </summary>
    Public Enum avs_createmode As Integer
        avs_video_audio = 0
        avs_video_only = 1
        avs_audio_only = 2
    End Enum
    ''' <summary>
    ''' Output container: fileexport picks .mkv for matroska and .mp4 otherwise when it names the
    ''' destination.
    ''' </summary>
    Public Enum outmode As UInteger
        matroska = 0
        mp4 = 1
    End Enum
    ''' <summary>
    ''' Source filter family for the preview script built by Get_AVS_Preview; the value comes from
    ''' the ModeAVS setting.
    ''' </summary>
    Public Enum avs_mode As UInteger
        directshow = 0
        ffms = 1
        dg = 2
    End Enum
    ''' <summary>
    ''' Current job. When it is set, Chapitre converts between frames and seconds with its frame
    ''' rate and clamps frame numbers to its frame count.
    ''' </summary>
    Public export As routine.fileexport
    ''' <summary>
    ''' Per-source conversion job. It holds paths, MediaInfo facts, track lists, cut ranges,
    ''' chapters and encoder choices, and writes its working files into a GUID-named folder. It is
    ''' marked Serializable, so everything its fields reference must be serializable as well for the
    ''' job to be written out.
    ''' </summary>
    <Serializable()> _
    Public Class fileexport
        Implements IDisposable
        ''' <summary>
        ''' Identity of the job: it names the working folder, keys the thumbnails in Form1's image
        ''' lists and decides Equals; a Clone shares it.
        ''' </summary>
        Public m_id As Guid
        Public sourcefile As String
        ''' <summary>
        ''' Source file name without folder or extension, used in status texts and in index file
        ''' names.
        ''' </summary>
        Public source_base As String
        ''' <summary>
        ''' Working folder plus the source base name. The .dga, .d2v and .ffindex paths are built
        ''' from it, and it is recomputed whenever the destination changes.
        ''' </summary>
        Public source_sansext As String
        Public shortname As String
        ''' <summary>
        ''' Backing field of pathwork; it ends with a backslash once the setter has run.
        ''' </summary>
        Public _pathwork As String
        Public video_source As String
        Public source_premux As String
        Public ffmsindex_source As String
        Public audio_source As String
        Public avs_video As String
        Public avs_audio As String
        Public avs_preview As String
        Public type_fichier As outmode
        ''' <summary>
        ''' Id of the selected video track, or -1 when the source has none.
        ''' </summary>
        Public vstream As Long
        Public videotrack As List(Of MediaInfoVideoTrack)
        ''' <summary>
        ''' Id of the selected audio track, or -1; astream2 is the optional second track and stays
        ''' -1 when unused.
        ''' </summary>
        Public astream As Long
        Public astream2 As Long
        Public audiotrack As List(Of MediaInfoAudioTrack)
        Public sstream As Long
        Public subtitletrack As List(Of MediaInfoSubtitleTrack)
        Public subtitlesrt As List(Of Subtitle)
        Public texttrack As List(Of MediaInfoTextTrack)
        Public _destination As String
        ''' <summary>
        ''' Whether the user crop in croprectangle is applied. init fills croprectangle by detection
        ''' but leaves crop False.
        ''' </summary>
        Public crop As Boolean
        Public croprectangle As Rectangle
        ''' <summary>
        ''' Output size. init sets w_dest to the source width and h_dest from the aspect ratio,
        ''' rounded up to the Modulo setting.
        ''' </summary>
        Public w_dest As Integer
        Public h_dest As Integer
        Public duration_ms, duration_s As Double
        Public Duration_Start, Duration_End As Double
        ''' <summary>
        ''' Delay of the first and second audio tracks in seconds; init divides the track's delay by
        ''' 1000.
        ''' </summary>
        Public Delay, Delay2 As Double
        ''' <summary>
        ''' Frame count from MediaInfo, read the same way as v_FrameCount; make_avs uses it to space
        ''' the sync preview samples.
        ''' </summary>
        Public duree_frame As Long
        Public Start_frame, End_Frame As Long
        Public rognage As Boolean
        Public infomedia As Hashtable
        Public ismHD, ismHD_compatible As Boolean
        Public opts As x264opts
        Public ispremux As Boolean
        Public premux_mode As Integer
        Public premux_ffmpeg_CB As String
        Public premux_ffmpeg_audiodelay As Integer
        Public premux_ffmpeg_acodec As String
        Public v_Codec As String
        Public v_Codec_string As String
        Public v_CodecID As String
        Public v_Format As String
        Public v_Format_Info As String
        Public v_Width As Integer
        Public v_Height As Integer
        Public v_PixelAspectRatio As String
        Public v_DisplayAspectRatio As String
        ''' <summary>
        ''' Frame rate kept as the text of a number in the current culture's format, which is why
        ''' the script writers turn commas into dots.
        ''' </summary>
        Public v_FrameRate As String
        Public v_Standard As String
        Public v_duration_ms As Double
        Public v_Delay As Double
        Public v_FrameCount As Long
        Public v_bitperpixel As Single
        Public p_Format As String
        Public a_Format As String
        ''' <summary>
        ''' Cut and resync ranges in seconds; more than one range makes concat join pieces and
        ''' make_avs write segmented Trims.
        ''' </summary>
        Public resync As List(Of SyncPoint)
        Public chapitres As List(Of Chapitre)
        Public thumbnail As Bitmap
        Public avsmode As avs_mode
        Public c_audio_mode As audio_mode
        Public c_video_mode As video_mode
        Public debitmode_Video As Integer
        Public debit_video As Integer
        Public taux_video As Integer
        Public tune_video As String
        Public profile_video As String
        Public preset_video As Integer
        Public Codec_Audio As Integer
        Public Debit_Audio As Integer
        Public debitmode_Audio As Integer
        Public debit_audio_constant As Integer
        Public Frequence_Audio As Integer
        Public Chanel_Audio As Integer
        Public langage_Audio As Integer
        Public Codec_Audio2 As Integer
        Public Debit_Audio2 As Integer
        Public debitmode_Audio2 As Integer
        Public debit_audio_constant2 As Integer
        Public Frequence_Audio2 As Integer
        Public Chanel_Audio2 As Integer
        Public langage_Audio2 As Integer

        ''' <summary>
        ''' Returns the path the preview should open. That is the source itself when Video for
        ''' Windows can open it through AVIFile, otherwise a freshly written pathwork\preview.avs,
        ''' and the getter also stores this path in avs_preview. The script loads optional plugins
        ''' and opens the source according to avsmode, with DirectShowSource as the fallback. It
        ''' then trims to mod 8, resizes to w_dest x h_dest, overlays frame numbers and burns in
        ''' external genlocked subtitles.
        ''' </summary>
        Public ReadOnly Property Get_AVS_Preview() As String
            Get
                Dim source As New AVIFile()
                Try
                    source.Open(sourcefile)
                    source.Close()
                    avs_preview = sourcefile
                Catch ex As Exception
                    wtrace(String.Format("AVIFile exception : {0}", ex.Message))
                    wtrace(String.Format("'{0}' non compatible VFW - Creation '{1}'", sourcefile, pathwork & "preview.avs"))
                    avs_preview = pathwork + "preview.avs"
                    Dim f As Integer = FreeFile()
                    Try
                        ' Denied write access is fatal and is reported in a message box. Any other
                        ' open failure is treated as a missing folder, which is created before one
                        ' retry.
                        FileOpen(f, avs_preview, OpenMode.Output)
                    Catch uax As UnauthorizedAccessException
                        Throw New RenvanorException("Impossible de créer le dossier temporaire " & vbCrLf & "Accès en écriture bloqué", True, True, uax)
                    Catch lex As Exception
                        If Directory.Exists(pathwork) = False Then
                            Directory.CreateDirectory(pathwork)
                        End If
                        FileOpen(f, avs_preview, OpenMode.Output)
                    End Try
                    If find_recursive_file(get_plugin_dir(), "FluxSmooth.dll", "") <> "" Then PrintLine(f, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "FluxSmooth.dll", "")) & ")")
                    If find_recursive_file(get_plugin_dir(), "Yadif.dll", "") <> "" Then PrintLine(f, "LoadCPlugin(" & quote(find_recursive_file(get_plugin_dir(), "Yadif.dll", "")) & ")")
                    If find_recursive_file(get_plugin_dir(), "vsfilter.dll", "") <> "" Then PrintLine(f, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "vsfilter.dll", "")) & ")")

                    Dim sourcedg As String = ""
                    Select Case avsmode
                        Case avs_mode.ffms
                            If find_recursive_file(get_plugin_dir(), "ffms2.dll", "") <> "" Then
                                PrintLine(f, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "ffms2.dll", "")) & ")")
                                ' While ffmsindex runs, the progress bar replaces the track bar;
                                ' its value and maximum are restored afterwards so the preview
                                ' position display is left as it was.
                                With Form1
                                    .TrackBar1.Visible = False
                                    .ProgressBar1.Visible = True
                                    Dim p_val, p_max As Integer
                                    p_val = .ProgressBar1.Value
                                    p_max = .ProgressBar1.Maximum
                                    ' writeforce is False here, so an existing index is reused,
                                    ' unlike avs_v_ffms, which rebuilds it each time.
                                    sourcedg = make_ffmsindex(Me, ffmsindex_option.defaut, -1, 0, .ProgressBar1, False)
                                    PrintLine(f, "try {")
                                    If sourcedg <> "" Then
                                        PrintLine(f, "FFVideoSource(" & quote(sourcefile) & ", cache=true, cachefile =" & quote(sourcedg) & ",threads=1,seekmode=1)")
                                    Else
                                        PrintLine(f, "FFIndex(" & quote(sourcefile) & ")")
                                        PrintLine(f, "FFVideoSource(" & quote(sourcefile) & ",threads=1,seekmode=1)")
                                    End If
                                    PrintLine(f, String.Format("AssumeFPS({0})", v_FrameRate.ToString.Replace(",", ".")))
                                    PrintLine(f, "}")
                                    PrintLine(f, "catch(errmsg) {")
                                    PrintLine(f, "DirectShowSource(" & quote(sourcefile) & ", audio=false, convertfps=true, fps=" & v_FrameRate.ToString.Replace(",", ".") & String.Format(" ).AssumeFPS({0},1)", v_FrameRate.ToString.Replace(",", ".")))
                                    PrintLine(f, "}")

                                    .ProgressBar1.Visible = False
                                    .ProgressBar1.Maximum = p_max
                                    .ProgressBar1.Value = p_val
                                    .TrackBar1.Visible = True
                                End With
                            End If
                            Exit Select
                        Case avs_mode.dg
                            Select Case v_Codec
                                Case "AVC"
                                    ' The AVC index is looked for at source_sansext.dga in the
                                    ' working folder and is created there by DGAVCIndex when
                                    ' missing.
                                    sourcedg = IIf(File.Exists(source_sansext + ".dga"), source_sansext + ".dga", "")
                                    If find_recursive_file(get_plugin_dir(), "DGAVCDecode.dll", "") <> "" Then
                                        PrintLine(f, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "DGAVCDecode.dll", "")) & ")")
                                        If File.Exists(sourcedg) = False Then
                                            Form1.ToolStripStatusLabel1.Text = "Indexage de " & source_base
                                            sourcedg = demux_DGAVCIndex(sourcefile, source_sansext, 2, False)
                                        End If
                                        PrintLine(f, "try {")
                                        PrintLine(f, "AVCSource(" & quote(sourcedg) & ")")
                                        PrintLine(f, "}")
                                        PrintLine(f, "catch(errmsg) {")
                                        PrintLine(f, "DirectShowSource(" & quote(sourcefile) & ", audio=false, convertfps=true, fps=" & v_FrameRate.ToString.Replace(",", ".") & String.Format(" ).AssumeFPS({0},1)", v_FrameRate.ToString.Replace(",", ".")))
                                        PrintLine(f, "}")


                                    End If
                                Case "MPEG-2V"

                                    ' Dir returns only the name of the first match, so the working
                                    ' folder is prefixed; source_sansext already lies in that
                                    ' folder.
                                    sourcedg = Dir(source_sansext + "*.d2v")
                                    If sourcedg <> "" Then
                                        sourcedg = pathwork + sourcedg
                                    End If

                                    If find_recursive_file(get_plugin_dir(), "DGDecode.dll", "") <> "" Then
                                        PrintLine(f, "LoadPlugin(" & quote(find_recursive_file(get_plugin_dir(), "DGDecode.dll", "")) & ")")
                                        If File.Exists(sourcedg) = False Then
                                            Form1.ToolStripStatusLabel1.Text = "Indexage de " & source_base
                                            sourcedg = demux_DGIndex(sourcefile, source_sansext, 2, True)
                                        End If

                                        PrintLine(f, "try {")
                                        PrintLine(f, "MPEG2Source(" & quote(sourcedg) & ")")
                                        PrintLine(f, "}")
                                        PrintLine(f, "catch(errmsg) {")
                                        PrintLine(f, "DirectShowSource(" & quote(sourcefile) & ", audio=false, convertfps=true, fps=" & v_FrameRate.ToString.Replace(",", ".") & String.Format(" ).AssumeFPS({0},1)", v_FrameRate.ToString.Replace(",", ".")))
                                        PrintLine(f, "}")

                                    End If
                                Case Else
                                    PrintLine(f, "DirectShowSource(" & quote(sourcefile) & ", audio=false, convertfps=true, fps=" & v_FrameRate.ToString.Replace(",", ".") & String.Format(" ).AssumeFPS({0},1)", v_FrameRate.ToString.Replace(",", ".")))
                            End Select
                            Exit Select
                        Case Else
                            PrintLine(f, "DirectShowSource(" & quote(sourcefile) & ", audio=false, convertfps=true, fps=" & v_FrameRate.ToString.Replace(",", ".") & String.Format(" ).AssumeFPS({0},1)", v_FrameRate.ToString.Replace(",", ".")))
                    End Select



                    ' Same mod-8 trim as make_avs, so the preview matches the size of the encode.
                    PrintLine(f, "Crop(0,0, -Width % 8,-Height % 8)")
                    If Debugger.IsAttached Then
                        Form1.insert_demo(Me, f)
                        ' While debugging, the avsmode name is printed in the picture with a font
                        ' size of 5% of w_dest, which is 64 for a width of 1280.
                        PrintLine(f, String.Format("Subtitle(last,{0},font={1}, size={2},text_color=$1010FF,align={3})", quote(avsmode.ToString), quote("Arial"), Math.Round(w_dest * 0.05), 5))
                    End If

                    PrintLine(f, String.Format("BicubicResize({0}, {1}, 0, 0.5)", w_dest, h_dest))
                    PrintLine(f, "ShowFrameNumber(last,scroll=false, x=50, y =50, text_color=$ff0000)")

                    If find_recursive_file(get_plugin_dir(), "vsfilter.dll", "") <> "" And subtitletrack IsNot Nothing Then
                        For Each s As MediaInfoSubtitleTrack In subtitletrack
                            ' A subtitle entry that cannot be checked is skipped without tracing.
                            Try
                                If s.sourcetype = MediaInfoSubtitleType.externe And s.genlock = True Then
                                    If New FileInfo(s.sourcefile).Exists Then
                                        PrintLine(f, String.Format("Textsub({0})", quote(s.sourcefile)))
                                    End If

                                End If
                            Catch ex3 As Exception
                            End Try
                        Next

                    End If
                    FileClose(f)

                End Try
                source = Nothing
                Return avs_preview
            End Get
        End Property
        
        ''' <summary>
        ''' Creates the job for an existing file, and the order of steps matters. pathwork first
        ''' gets a GUID folder beside the source, and source_sansext and the ffindex path follow it.
        ''' The destination setter then moves the working folder next to the destination and
        ''' recomputes both paths. Finally init reads media facts and writes files that use these
        ''' paths.
        ''' </summary>
        Public Sub New(ByVal path As String)
            m_id = Guid.NewGuid()
            sourcefile = path
            shortname = ShortPathName(sourcefile)
            pathwork = path
            source_sansext = _pathwork & IO.Path.GetFileNameWithoutExtension(path)
            ffmsindex_source = source_sansext & ".ffindex"
            ' The container choice has to be set before destination, because that setter takes the
            ' extension from it.
            type_fichier = My.Settings.opt_outmode
            destination = IO.Path.GetDirectoryName(path) & "\" & IO.Path.GetFileNameWithoutExtension(path) & IIf(type_fichier = routine.outmode.matroska, ".mkv", ".mp4")
            ismHD = False
            ismHD_compatible = My.Settings.mHD_compatible
            opts = New x264opts()
            Start_frame = 0
            End_Frame = duree_frame - 1
            rognage = False
            init(path)
        End Sub
        ''' <summary>
        ''' Fills the job from MediaInfo and from the form, with steps that depend on earlier ones.
        ''' The size needs width, height and ratio, and the preview needs the size and avsmode. The
        ''' track lists come after the premux settings because muxfile may run the premux and list
        ''' the tracks of its output.
        ''' </summary>
        Public Sub init(ByVal path As String)

            duration_ms = Val(getmediainfofile(sourcefile, "Duration", StreamKind.General))
            duration_s = duration_ms / 1000
            Duration_Start = Val(getmediainfofile(sourcefile, "Duration_Start", StreamKind.General))
            Duration_End = Val(getmediainfofile(sourcefile, "Duration_End", StreamKind.General))
            duree_frame = Val(getmediainfofile(sourcefile, "FrameCount", StreamKind.Visual))
            p_Format = getmediainfofile(sourcefile, "Format", StreamKind.General)
            a_Format = getmediainfofile(sourcefile, "Format", StreamKind.Audio)
            v_Format = getmediainfofile(sourcefile, "Format", StreamKind.Visual)
            v_Format_Info = getmediainfofile(sourcefile, "Format/Info", StreamKind.Visual)
            v_Codec_string = getmediainfofile(sourcefile, "Codec/String", StreamKind.Visual)
            v_Codec = getmediainfofile(sourcefile, "Codec", StreamKind.Visual)
            v_CodecID = getmediainfofile(sourcefile, "CodecID", StreamKind.Visual)
            v_DisplayAspectRatio = getmediainfofile(sourcefile, "DisplayAspectRatio", StreamKind.Visual)
            v_PixelAspectRatio = getmediainfofile(sourcefile, "PixelAspectRatio", StreamKind.Visual)
            v_Standard = getmediainfofile(sourcefile, "Standard", StreamKind.Visual)
            ' Val followed by implicit conversion stores the rate as text in the culture's format,
            ' for example "23,976" on a French system.
            v_FrameRate = Val(getmediainfofile(sourcefile, "FrameRate", StreamKind.Visual))
            v_duration_ms = Val(getmediainfofile(sourcefile, "Duration", StreamKind.Visual))
            v_Delay = Val(getmediainfofile(sourcefile, "Delay", StreamKind.Visual))
            v_FrameCount = Val(getmediainfofile(sourcefile, "FrameCount", StreamKind.Visual))
            v_bitperpixel = Val(getmediainfofile(sourcefile, "Bits-(Pixel*Frame)", StreamKind.Visual))
            v_Width = getmediainfofile(sourcefile, "Width", StreamKind.Visual)
            v_Height = getmediainfofile(sourcefile, "Height", StreamKind.Visual)
            w_dest = v_Width
            ' The height is ceil(width / ratio), raised to the next multiple of Modulo when it is
            ' not already one. With Modulo 16, a computed height of 1080 leaves a remainder of 8
            ' and becomes 1088, while 720 is kept.
            h_dest = IIf(Math.Ceiling(v_Width / get_arcible(Me, True)) Mod My.Settings.Modulo <> 0, GetNextMod(Math.Ceiling(v_Width / get_arcible(Me, True)), My.Settings.Modulo), Math.Ceiling(v_Width / get_arcible(Me, True)))

            crop = False

            ' Detection starts at the middle frame; passing Me gives the full frame when ffmpeg
            ' reports nothing.
            croprectangle = detectcrop(sourcefile, Math.Floor(v_FrameCount / 2), Me)

            infomedia = GetInfoMedia(sourcefile)
            resync = New List(Of SyncPoint)
            chapitres = New List(Of Chapitre)
            subtitlesrt = New List(Of Subtitle)
            avsmode = My.Settings.ModeAVS
            c_audio_mode = My.Settings.audio_CB
            c_video_mode = My.Settings.Video_CB

            avs_video = IO.Path.GetDirectoryName(path) + "\" & IO.Path.GetFileNameWithoutExtension(path) + "\video.avs"
            avs_audio = IO.Path.GetDirectoryName(path) + "\" & IO.Path.GetFileNameWithoutExtension(path) + "\audio.avs"
            ' The preview is built here, once w_dest, h_dest and avsmode are known.
            avs_preview = Get_AVS_Preview
            video_source = path
            audio_source = path
            source_base = IO.Path.GetFileNameWithoutExtension(path)
            source_premux = premux()
            ispremux = My.Settings.Premux
            premux_mode = My.Settings.premux_mode
            premux_ffmpeg_CB = My.Settings.premux_vsync
            premux_ffmpeg_acodec = My.Settings.premux_acodec
            premux_ffmpeg_audiodelay = My.Settings.premux_async
            ' Reading muxfile may start the premux when it is enabled and its output is missing,
            ' so the track lists describe the file that will actually be muxed.
            videotrack = GetVideoTracks(muxfile)
            If videotrack.Count > 0 Then
                vstream = videotrack(0).id
            Else
                vstream = -1
            End If
            audiotrack = GetAudioTracks(muxfile)
            If audiotrack.Count > 0 Then
                astream = audiotrack(0).id
                ' The first track's delay is divided by 1000 so Delay is kept in seconds.
                Delay = audiotrack(0).Delay / 1000
            Else
                Delay = 0
                astream = -1
            End If
            astream2 = -1
            Delay2 = 0

            subtitletrack = GetSubtitleTracks(muxfile)
            If subtitletrack.Count > 0 Then
                sstream = subtitletrack(0).id
            Else
                sstream = -1
            End If
            texttrack = GetTextTracks(muxfile)
            thumbnail = get_thumbnail()
            ' Encoder settings are copied from Form1's current controls. An exception stops the
            ' copy at the failing control and is traced, leaving the remaining fields at their
            ' defaults.
            Try
                With Form1
                    debitmode_Video = .DebitMode.SelectedIndex
                    debit_video = Val(.DebitBitrate.Text)
                    taux_video = .TauxBitrate.Value
                    profile_video = .Profile.Text
                    opts.profile = .Profile.Text
                    tune_video = .Tune.Text
                    opts.tune = .Tune.Text
                    preset_video = .Preset_Tb.Value
                    opts.preset = .Preset_Tb.Value

                    Codec_Audio = .CodecAudio.SelectedIndex
                    Debit_Audio = .DebitAudio.SelectedIndex
                    Frequence_Audio = .Frequence.SelectedIndex
                    Chanel_Audio = .ChanelAudio.SelectedIndex
                    langage_Audio = .Language_1.SelectedIndex
                    debitmode_Audio = .Label6.Tag
                    debit_audio_constant = .Taux_Bitrate_Audio.Value

                End With
            Catch ex As Exception
                wtrace(String.Format("FileExport.New() Exception : {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Raised by the pathwork setter with the new folder, trailing backslash included, whenever
        ''' it differs from the previous one.
        ''' </summary>
        Public Event PathWorkChange(ByVal p As String)
        ''' <summary>
        ''' Releases the thumbnail and clears the track lists, the sync list and the media table;
        ''' the Disposed flag makes further calls do nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Disposed Then
                thumbnail.Dispose()
                thumbnail = Nothing

                infomedia.Clear()
                infomedia = Nothing

                resync.Clear()
                resync = Nothing

                videotrack.Clear()
                videotrack = Nothing

                audiotrack.Clear()
                audiotrack = Nothing

                subtitletrack.Clear()
                subtitletrack = Nothing
            End If
            Disposed = True
        End Sub
       
        ''' <summary>
        ''' Entry point of the dispose pattern; SuppressFinalize is called because the cleanup has
        ''' already been done.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
        Private Disposed As Boolean = False
        ''' <summary>
        ''' Returns the file to mux from. That is "" when premuxing is off, an earlier premux output
        ''' when it still exists, and otherwise the result of a fresh premux chosen by the video
        ''' codec. The output name is the working folder plus "remux" and the source extension. For
        ''' pathwork C:\w\&lt;guid&gt;\ the directory part is C:\w\&lt;guid&gt; and the name part is
        ''' empty, giving C:\w\&lt;guid&gt;\remux.mkv for a .mkv source. force = True ignores an
        ''' existing output and deletes it.
        ''' </summary>
        Public Function premux(Optional ByVal force As Boolean = False) As String
            Dim sourceout As String = ""
            If ispremux = False Then Return ""
            sourceout = Path.GetDirectoryName(pathwork) + "\" + Path.GetFileNameWithoutExtension(pathwork) + "remux" + New FileInfo(sourcefile).Extension
            If source_premux <> "" Then
                If File.Exists(source_premux) And force = False Then
                    Return source_premux
                End If
            End If

            ' A zero-length leftover from an interrupted run is not reused.
            If File.Exists(sourceout) And force = False Then
                If New FileInfo(sourceout).Length > 0 Then
                    Return sourceout
                End If
            End If

            If File.Exists(sourceout) And force = True Then
                Try
                    File.Delete(sourceout)
                Catch ex2 As Exception
                    wtrace("Premux()->" + ex2.Message)
                End Try

            End If

            If Directory.Exists(pathwork) = False Then
                Directory.CreateDirectory(pathwork)
            End If
            ' AVC always premuxes with ffmpeg. MPEG-2 uses ProjectX only in premux_mode 1 and only
            ' when both java.exe and projectx.jar are found. Any other codec skips the premux and
            ' returns the source.
            Select Case getmediainfofile(sourcefile, "Codec", StreamKind.Visual)
                Case "AVC", "V_MPEG4/ISO/AVC"

                    Return premux_ffmpeg(sourceout)
                Case "MPEG-2V"
                    Select Case premux_mode
                        Case 1
                            ' get_java and get_projectX return "" when a tool is absent, and
                            ' File.Exists("") is False, so a missing tool falls back to ffmpeg.
                            If File.Exists(get_java) = False Or File.Exists(get_projectX) = False Then
                                Return premux_ffmpeg(sourceout)
                            Else
                                Return premux_projectx(sourceout)
                            End If
                        Case Else
                            Return premux_ffmpeg(sourceout)
                    End Select
                Case Else
                    Return sourcefile
            End Select


        End Function

        ''' <summary>
        ''' Remuxes the source with ffmpeg into sourceout, mapping every video, audio and subtitle
        ''' track and giving each output stream its source id through -streamid. Video and subtitles
        ''' are copied. Audio follows premux_ffmpeg_acodec: mp2, mp3 through libmp3lame, aac, or pcm
        ''' as 16-bit PCM, with any other value copied. Returns sourceout when it exists afterwards,
        ''' otherwise the source file.
        ''' </summary>
        Public Function premux_ffmpeg(ByVal sourceout As String)


            enc_busy = True
            Dim p_prgVisible, p_prgtrackVisible As Boolean
            p_prgVisible = Form1.ProgressBar1.Visible
            p_prgtrackVisible = Form1.TrackBar1.Visible
            Form1.ProgressBar1.Visible = True
            Form1.ProgressBar1.Value = 0
            Form1.TrackBar1.Visible = False
            Dim argsL As String
            Dim cmd As ShellCommande
            Dim vsync As String = ""
            ' premux_vsync doubles as a video codec. vfr, cfr and passthrough become -vsync with
            ' -c:v copy, and any other non-empty value is used as the -c:v codec name.
            If premux_ffmpeg_CB <> "" Then
                Select Case premux_ffmpeg_CB
                    Case "vfr", "cfr", "passthrough"
                        vsync = String.Format(" -vsync {0}", premux_ffmpeg_CB)
                    Case Else
                        vsync = ""
                End Select

            End If
            argsL = ""
            Dim vcodec, acodecstr, scodec As String


            Dim n_stream As Integer = 0
            Dim v As MediaInfoVideoTrack
            For Each v In GetVideoTracks(sourcefile)
                ' Example: the first video track, stream 0 with id 4113, gives -map 0:v:0
                ' -streamid 0:4113 -c:v:0 copy. n_stream counts output streams across all kinds,
                ' so the indices stay consecutive.
                argsL += String.Format(" -map 0:v:{0} -streamid {1}:{2}", v.stream, n_stream, v.id)
                vcodec = String.Format(" -c:v:{0} {1}", v.stream, "copy")
                argsL += vcodec
                n_stream += 1
            Next

            acodecstr = ""
            Dim a As MediaInfoAudioTrack
            For Each a In GetAudioTracks(sourcefile)
                argsL += String.Format(" -map 0:a:{0} -streamid {1}:{2}", a.stream, n_stream, a.id)
                acodecstr = ""
                ' Without an audio codec setting, no -c:a option is written for the audio tracks.
                If premux_ffmpeg_acodec <> "" Then
                    Select Case premux_ffmpeg_acodec
                        Case "mp2"
                            acodecstr = String.Format(" -c:a:{0} {1}", a.stream, premux_ffmpeg_acodec)
                        Case "mp3"
                            acodecstr = String.Format(" -c:a:{0} {1}", a.stream, "libmp3lame")
                        Case "aac"
                            acodecstr = String.Format(" -strict experimental -c:a:{0} {1}", a.stream, "aac")
                        Case "pcm"
                            acodecstr = String.Format(" -c:a:{0} {1}", a.stream, "pcm_s16le")
                        Case Else
                            acodecstr = String.Format(" -c:a:{0} {1}", a.stream, "copy")
                    End Select

                    argsL += acodecstr
                End If
                n_stream += 1
            Next


            scodec = ""
            Dim s As MediaInfoSubtitleTrack
            For Each s In GetSubtitleTracks(sourcefile)
                argsL += String.Format(" -map 0:s:{0} -streamid {1}:{2}", s.stream, n_stream, s.id)
                scodec = String.Format(" -c:s:{0} {1}", s.stream, "copy")
                argsL += scodec
                n_stream += 1
            Next


            ' AVC from MPEG-4 is converted to Annex B and written as MPEG-TS, and an MPEG-TS
            ' source is written as MPEG-TS again. Other containers leave the format to ffmpeg's
            ' choice from the output extension.
            Select Case v_Format.ToUpper.Trim
                Case "AVC", "V_MPEG4/ISO/AVC"
                    Select Case p_Format
                        Case "MPEG-4"
                            argsL += " -bsf:v h264_mp4toannexb -f mpegts"
                        Case "MPEG-TS"
                            argsL += " -f mpegts"
                        Case Else
                            argsL += ""
                    End Select
                Case Else
                    argsL += ""
            End Select

            Dim delayadudio As String = ""
            ' A positive audio delay setting adds aresample with async, which lets ffmpeg stretch,
            ' squeeze or pad audio to match its timestamps.
            If IsNumeric(premux_ffmpeg_audiodelay) = True And Val(premux_ffmpeg_audiodelay) > 0 Then
                delayadudio = String.Format(" -af aresample=async={0}", premux_ffmpeg_audiodelay)
            End If




            ' The final order is: input, -c:v, the optional -vsync, the audio codec option of the
            ' last audio track, the resample filter, then the per-stream maps and options, and the
            ' quoted output.
            argsL = String.Format("-y -i {0} -c:v {1}{2}{3}{4}{5} {6}", quote(sourcefile), If(vsync = "" And premux_ffmpeg_CB <> "", premux_ffmpeg_CB, "copy"), vsync, acodecstr, delayadudio, argsL, quote(sourceout))

            cmd = New ShellCommande
            cmd.filename = get_ffmpeg()
            cmd.arguments = argsL.TrimStart(" ")
            cmd.tofexec = ShellCommande.typeofexec.ffmpeg
            cmd.outmode = ShellCommande.typeofout.err
            If Debugger.IsAttached Then cmd.trace_form = Form1.cmd
            cmd.out_form = Form1.ProgressBar1
            Form1.ToolStripStatusLabel1.Text = "Pre-muxage de " & source_base
            cmd.messagestr = "Pre-muxage " & source_base
            Form1.viewnotify("Pre-muxage " & source_base)
            cmd.run()
            cmd = Nothing
            Form1.ProgressBar1.Visible = p_prgVisible
            Form1.TrackBar1.Visible = p_prgtrackVisible
            Form1.ToolStripStatusLabel1.Text = ""
            enc_busy = False
            If Not File.Exists(sourceout) Then
                Return sourcefile
            End If
            Return sourceout
        End Function

        ''' <summary>
        ''' Remuxes an MPEG-2 source with ProjectX (-tom2p) under Java into the working folder, then
        ''' renames ProjectX's suffixed output to sourceout. Returns sourceout whether or not the
        ''' file was produced.
        ''' </summary>
        Public Function premux_projectx(ByVal sourceout As String)
            enc_busy = True
            Dim p_prgVisible, p_prgtrackVisible As Boolean
            p_prgVisible = Form1.ProgressBar1.Visible
            p_prgtrackVisible = Form1.TrackBar1.Visible
            Form1.ProgressBar1.Visible = True
            Form1.ProgressBar1.Value = 0
            Form1.TrackBar1.Visible = False
            Dim args As String
            Dim cmd As ShellCommande
            Dim p As String = pathwork
            ' A trailing backslash before a closing quote is read as an escaped quote by the
            ' Windows command-line parser, so it is dropped from the -out folder.
            If p.EndsWith("\") Then
                p = p.Substring(0, p.Length - 1)
            End If
            args = "-jar " & quote(get_projectX()) & " " & quote(sourcefile) & " -tom2p -out " & quote(p) & " -name " & quote("remux" & New FileInfo(sourcefile).Extension)

            cmd = New ShellCommande
            cmd.filename = get_java()
            cmd.arguments = args.TrimStart(" ")
            cmd.tofexec = ShellCommande.typeofexec.projectx
            cmd.outmode = ShellCommande.typeofout.standard
            If Debugger.IsAttached Then cmd.trace_form = Form1.cmd
            cmd.out_form = Form1.ProgressBar1
            Form1.ToolStripStatusLabel1.Text = "Pre-muxage MPEG-2 de " & source_base
            cmd.messagestr = "Pre-muxage MPEG-2 " & source_base
            Form1.viewnotify("Pre-muxage MPEG-2 " & source_base)
            cmd.run()
            cmd = Nothing

            ' An .mpg source comes back as remux[mpeg-2][remux].mpg and a .ts source as
            ' remux[remux].mpg; either one is renamed to sourceout, for example ...\remux.ts.
            If File.Exists(sourceout.Replace("remux.mpg", "remux[mpeg-2][remux].mpg")) Then
                Rename(sourceout.Replace("remux.mpg", "remux[mpeg-2][remux].mpg"), sourceout)
            End If
            If File.Exists(sourceout.Replace("remux.ts", "remux[remux].mpg")) Then
                Rename(sourceout.Replace("remux.ts", "remux[remux].mpg"), sourceout)
            End If
            Form1.ProgressBar1.Visible = p_prgVisible
            Form1.TrackBar1.Visible = p_prgtrackVisible
            Form1.ToolStripStatusLabel1.Text = ""
            enc_busy = False

            Return sourceout
        End Function
        ''' <summary>
        ''' Draws a 160x160 black thumbnail with the grabbed frame letterboxed in the middle, and
        ''' registers 64- and 32-pixel copies under m_id in Form1's two image lists. position
        ''' selects the grab point and defaults to 1. Errors are traced, and the square is still
        ''' returned as far as it was drawn.
        ''' </summary>
        Public Function get_thumbnail(Optional ByVal position As Double = -1) As Bitmap
            Dim thumbs As New Bitmap(160, 160)
            Try

                Dim downmix As Image
                If position >= 0 Then
                    downmix = framegrabber.grab(sourcefile, v_Width, v_Height, position)
                Else
                    downmix = framegrabber.grab(sourcefile, v_Width, v_Height, 1)
                End If

                Dim g As Graphics = Graphics.FromImage(thumbs)
                g.Clear(Color.Black)
                ' The height is the even number strictly above 160 / ratio, and the top offset is
                ' the even number strictly below half the leftover space. Example: a ratio of
                ' 1.7778 gives 160 / 1.7778 ≈ 90, so the height is 92; (160 − 92) / 2 = 34, so the
                ' top is 32.
                g.DrawImage(downmix, 0, GetPreviousMod((160 - GetNextMod(160 / get_arcible(Me, True), 2)) / 2, 2), 160, GetNextMod(160 / get_arcible(Me, True), 2))
                ' The old thumbnails under the same key are disposed before the new ones are
                ' added.
                If Form1.ImageList1.Images.ContainsKey(m_id.ToString()) Then
                    Form1.ImageList1.Images(Form1.ImageList1.Images.IndexOfKey(m_id.ToString())).Dispose()
                    Form1.ImageList2.Images(Form1.ImageList1.Images.IndexOfKey(m_id.ToString())).Dispose()
                End If
                g.Dispose()
                g = Nothing

                Form1.ImageList1.Images.Add(m_id.ToString(), thumbs.GetThumbnailImage(64, 64, Nothing, IntPtr.Zero))
                Form1.ImageList2.Images.Add(m_id.ToString(), thumbs.GetThumbnailImage(32, 32, Nothing, IntPtr.Zero))
                downmix.Dispose()
                downmix = Nothing

            Catch ex As Exception
                wtrace(String.Format("{0}", ex.Message))
            End Try
            Return thumbs
        End Function

        ''' <summary>
        ''' Output file path. The setter keeps the base name of value and picks the folder from
        ''' Form1.ComboBox2: index 1 is the user's documents folder, 2 is the folder held in
        ''' ComboBox2.Tag when it exists, and anything else is value's own folder. The extension
        ''' follows type_fichier. Example: "D:\v\film.ts" with index 0 and matroska gives
        ''' "D:\v\film.mkv".
        ''' </summary>
        Public Property destination() As String
            Get
                Return _destination
            End Get
            Set(ByVal value As String)
                Select Case Form1.ComboBox2.SelectedIndex
                    Case 1
                        _destination = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & Path.GetFileNameWithoutExtension(value) & IIf(type_fichier = routine.outmode.matroska, ".mkv", ".mp4")
                    Case 2
                        If Directory.Exists(Form1.ComboBox2.Tag.ToString) Then
                            _destination = Form1.ComboBox2.Tag.ToString & "\" & Path.GetFileNameWithoutExtension(value) & IIf(type_fichier = routine.outmode.matroska, ".mkv", ".mp4")
                        Else
                            _destination = Path.GetDirectoryName(value) & "\" & Path.GetFileNameWithoutExtension(value) & IIf(type_fichier = routine.outmode.matroska, ".mkv", ".mp4")
                        End If
                    Case Else
                        _destination = Path.GetDirectoryName(value) & "\" & Path.GetFileNameWithoutExtension(value) & IIf(type_fichier = routine.outmode.matroska, ".mkv", ".mp4")
                End Select
                ' pathwork uses only the directory of its value, so the working folder becomes
                ' <destination folder>\<m_id>\, and the two index paths below follow it.
                pathwork = _destination
                source_sansext = _pathwork & Path.GetFileNameWithoutExtension(sourcefile)
                ffmsindex_source = source_sansext + ".ffindex"
            End Set
        End Property

        ''' <summary>
        ''' Working folder, always &lt;folder of value&gt;\&lt;m_id&gt;\ with a trailing backslash.
        ''' The setter moves the previous folder and its contents by renaming it, creates the new
        ''' one if needed and raises PathWorkChange when the path changed. If anything fails, it
        ''' falls back to &lt;system temp&gt;\&lt;m_id&gt;\.
        ''' </summary>
        Public Property pathwork() As String
            Get
                Return _pathwork
            End Get
            Set(ByVal value As String)

                Try
                    Dim old_pathwork As String = _pathwork

                    ' A folder named after the file is removed only when empty, since it may be the
                    ' user's own.
                    Dim homonyme As String = Path.GetDirectoryName(value) + "\" + Path.GetFileNameWithoutExtension(value)
                    If Directory.Exists(homonyme) AndAlso Directory.GetFileSystemEntries(homonyme).Length = 0 Then
                        Directory.Delete(homonyme, True)

                    End If
                    ' The GUID keeps jobs in the same folder apart even when their sources share a
                    ' name.
                    _pathwork = Path.GetDirectoryName(value) + "\" + m_id.ToString()
                    Try
                        ' InStr keeps a folder from being renamed onto itself. The old path
                        ' C:\v\<guid>\ contains the new C:\v\<guid>, so nothing moves when the
                        ' destination folder stays the same.
                        If Directory.Exists(old_pathwork) = True And InStr(old_pathwork, _pathwork) = 0 Then Rename(old_pathwork, _pathwork)

                    Catch ex As Exception
                        wtrace("pathwork() :: " & ex.Message)
                    End Try

                    If Directory.Exists(_pathwork) = False Then
                        Directory.CreateDirectory(_pathwork)
                    End If
                    ' A creation that failed without raising is turned into an exception so the
                    ' catch block selects the temp fallback.
                    If Directory.Exists(_pathwork) = False Then
                        Throw New ApplicationException(String.Format("Dossier temporaire '{0}'impossible à créer", _pathwork))
                    End If
                    If Not _pathwork.EndsWith("\") Then
                        _pathwork = _pathwork & "\"
                    End If
                    If _pathwork <> old_pathwork Then

                        RaiseEvent PathWorkChange(_pathwork)
                    End If


                Catch ex As Exception
                    _pathwork = Path.GetTempPath() + "\" + m_id.ToString() + "\"
                    Directory.CreateDirectory(_pathwork)
                    wtrace(ex.Message)
                End Try

            End Set
        End Property

        ''' <summary>
        ''' True when the only range starts at 0 and ends exactly one frame before the media
        ''' duration, meaning the whole clip is kept. Example: 120 s at 25 fps requires fin =
        ''' 119.96, and the test is an exact floating-point comparison.
        ''' </summary>
        Public Function isNoCut() As Boolean
            If resync Is Nothing Then Return False
            If resync.Count <> 1 Then Return False

            Dim s As SyncPoint = resync.Item(0)
            If s.debut = 0 And resync(0).fin = duration_s - 1 / v_FrameRate Then
                Return True
            End If
            Return False

        End Function
        ''' <summary>
        ''' Jobs are equal when their m_id matches, so a Clone equals its original.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is fileexport AndAlso m_id.Equals(obj.m_id)
        End Function
        Public Overrides Function ToString() As String
            Return m_id.ToString
        End Function
        ''' <summary>
        ''' Shallow copy: the lists, bitmap and option object are shared with the original, and m_id
        ''' is the same.
        ''' </summary>
        Public Function Clone() As fileexport
            Dim r As fileexport = MemberwiseClone()

            Return r
        End Function

        ''' <summary>
        ''' Looks up a track id across the video, audio and subtitle lists, in that order, and
        ''' returns that track's StreamListIndex; -1 when no track has that id.
        ''' </summary>
        Public ReadOnly Property IDtoListIndex(ByVal _ID As String) As Integer
            Get
                Dim v As MediaInfoVideoTrack
                For Each v In videotrack
                    If v.id = _ID Then
                        Return v.StreamListIndex
                    End If
                Next
                Dim a As MediaInfoAudioTrack
                For Each a In audiotrack
                    If a.id = _ID Then
                        Return a.StreamListIndex
                    End If
                Next
                Dim s As MediaInfoSubtitleTrack
                For Each s In subtitletrack
                    If s.id = _ID Then
                        Return s.StreamListIndex
                    End If
                Next
                Return -1
            End Get
        End Property
        ''' <summary>
        ''' Default property: fe(id) returns the track's StreamKindPos, searching video, audio and
        ''' then subtitles; -1 when the id is absent.
        ''' </summary>
        Default Public ReadOnly Property IDtoPos(ByVal _ID As String) As Integer
            Get
                Dim v As MediaInfoVideoTrack
                For Each v In videotrack
                    If v.id = _ID Then
                        Return v.StreamKindPos
                    End If
                Next
                Dim a As MediaInfoAudioTrack
                For Each a In audiotrack
                    If a.id = _ID Then
                        Return a.StreamKindPos
                    End If
                Next
                Dim s As MediaInfoSubtitleTrack
                For Each s In subtitletrack
                    If s.id = _ID Then
                        Return s.StreamKindPos
                    End If
                Next
                Return -1
            End Get
        End Property
        ''' <summary>
        ''' Gives a track id as "0x" plus hexadecimal, so 4352 becomes "0x1100".
        ''' </summary>
        Public ReadOnly Property IDtoHex(ByVal _ID As String) As String
            Get
                Dim v As MediaInfoVideoTrack
                For Each v In videotrack
                    If v.id = _ID Then
                        Return "0x" & Hex(v.id)
                    End If
                Next
                Dim a As MediaInfoAudioTrack
                For Each a In audiotrack
                    If a.id = _ID Then
                        Return "0x" & Hex(a.id)
                    End If
                Next
                Dim s As MediaInfoSubtitleTrack
                For Each s In subtitletrack
                    If s.id = _ID Then
                        Return "0x" & Hex(s.id)
                    End If
                Next
                Return -1
            End Get
        End Property
        ''' <summary>
        ''' Gives the track's position used for ffmpeg -map and FFMS2 track numbers, taken from the
        ''' last entry of its StreamOrder and read with Val. It is -1 when no track matches or the
        ''' lookup throws; the error is traced and, while debugging, also shown in a message box.
        ''' </summary>
        Public ReadOnly Property IDtoOrder(ByVal _ID As String) As Integer
            Get
                Try
                    Dim v As MediaInfoVideoTrack
                    For Each v In videotrack
                        If v.id = _ID Then
                            Return Val(v.StreamOrder(v.StreamOrder.Count - 1))
                        End If
                    Next
                    Dim a As MediaInfoAudioTrack
                    For Each a In audiotrack
                        If a.id = _ID Then
                            Return Val(a.StreamOrder(a.StreamOrder.Count - 1))
                        End If
                    Next
                    Dim s As MediaInfoSubtitleTrack
                    For Each s In subtitletrack
                        If s.id = _ID Then
                            Return Val(s.StreamOrder(s.StreamOrder.Count - 1))
                        End If
                    Next


                Catch ex As Exception
                    wtrace("IDtoOrder :: " & ex.Message)
                    If Debugger.IsAttached Then
                        MsgBox(String.Format("IDtoOrder {0} :: {1}", _ID, ex.Message))
                    End If
                Finally

                End Try
                Return -1
            End Get
        End Property
        ''' <summary>
        ''' Gives the track's StreamKindID, searched in the same order, or -1 when absent;
        ''' avs_v_dgDec builds Tc patterns with it.
        ''' </summary>
        Public ReadOnly Property IDtoStreamID(ByVal _ID As String) As Integer
            Get
                Dim v As MediaInfoVideoTrack
                For Each v In videotrack
                    If v.id = _ID Then
                        Return v.StreamKindID
                    End If
                Next
                Dim a As MediaInfoAudioTrack
                For Each a In audiotrack
                    If a.id = _ID Then
                        Return a.StreamKindID
                    End If
                Next
                Dim s As MediaInfoSubtitleTrack
                For Each s In subtitletrack
                    If s.id = _ID Then
                        Return s.StreamKindID
                    End If
                Next
                Return -1
            End Get
        End Property
        ''' <summary>
        ''' Gives the file that ffmpeg and the indexers should read; with premuxing off it is the
        ''' source. With premuxing on, premux(False) is called first, and it already runs the premux
        ''' when no usable output exists. The forced premux(True) follows only if that still left no
        ''' file. Each read therefore checks files on disk and may launch ffmpeg or ProjectX.
        ''' </summary>
        Public ReadOnly Property muxfile() As String
            Get
                Dim pathmux As String = sourcefile
                If ispremux = True And File.Exists(premux(False)) Then
                    pathmux = premux(False)
                ElseIf ispremux = True Then
                    pathmux = premux(True)
                Else
                    pathmux = sourcefile
                End If
                Return pathmux
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Language entry holding ISO 639-1, 639-2 and 639-3 codes plus French, native and English
    ''' names, stored as given. Some 639-2 fields hold two codes separated by a slash, such as
    ''' "fre/fra".
    ''' </summary>
    <Serializable()> _
    Public Class Langages


        Private _iso639_1, _iso639_2, _iso639_3 As String
        Private _Francais, _Locale, _English As String
        Public Sub New(ByVal iso639_1 As String, ByVal iso639_2 As String, ByVal iso639_3 As String, ByVal francais As String, ByVal locale As String, ByVal english As String)
            _iso639_1 = iso639_1
            _iso639_2 = iso639_2
            _iso639_3 = iso639_3
            _Francais = francais
            _Locale = locale
            _English = english
        End Sub
        ''' <summary>
        ''' Shallow copy; all fields are strings, so the copy and the original can be edited
        ''' independently.
        ''' </summary>
        Public Function Clone() As Langages
            Dim r As Langages = MemberwiseClone()

            Return r
        End Function
        Public Property iso639_1() As String
            Get
                Return _iso639_1
            End Get
            Set(ByVal value As String)
                _iso639_1 = value
            End Set
        End Property
        Public Property iso639_2() As String
            Get
                Return _iso639_2
            End Get
            Set(ByVal value As String)
                _iso639_2 = value
            End Set
        End Property
        Public Property iso639_3() As String
            Get
                Return _iso639_3
            End Get
            Set(ByVal value As String)
                _iso639_3 = value
            End Set
        End Property
        Public Property Francais() As String
            Get
                Return _Francais
            End Get
            Set(ByVal value As String)
                _Francais = value
            End Set
        End Property
        Public Property Locale() As String
            Get
                Return _Locale
            End Get
            Set(ByVal value As String)
                _Locale = value
            End Set
        End Property
        Public Property English() As String
            Get
                Return _English
            End Get
            Set(ByVal value As String)
                _English = value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' Subtitle cue: a text with start and end values, stored without checking that the start comes
    ''' before the end.
    ''' </summary>
    <Serializable()> _
    Public Class ItemSubtitle
        Private _libelle As String
        Private _debut As Double
        Private _fin As Double
        Public Function Clone() As ItemSubtitle
            Dim r As ItemSubtitle = MemberwiseClone()

            Return r
        End Function
        Public Sub New(ByVal libelle As String, ByVal debut As Double, ByVal fin As Double)
            _libelle = libelle
            _debut = debut
            _fin = fin
        End Sub
        Public Property debut() As Double
            Get
                Return _debut
            End Get
            Set(ByVal value As Double)
                _debut = value
            End Set
        End Property
        Public Property fin() As Double
            Get
                Return _fin
            End Get
            Set(ByVal value As Double)
                _fin = value
            End Set
        End Property
        Public Property libelle() As String
            Get
                Return _libelle
            End Get
            Set(ByVal value As String)
                _libelle = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Subtitle file with its source path, language and cue list; Clone is shallow and shares the
    ''' cue list and the language object.
    ''' </summary>
    <Serializable()> _
    Public Class Subtitle
        Private _source As String
        Private _lang As Langages
        Private _items As List(Of ItemSubtitle)
        Public Function Clone() As Subtitle
            Dim r As Subtitle = MemberwiseClone()

            Return r
        End Function
        Public Sub New(ByVal source As String)
            _source = source
            _items = New List(Of ItemSubtitle)
        End Sub

    End Class
    ''' <summary>
    ''' Chapter mark stored in seconds with its frame rate, language and country. The Double
    ''' constructor takes seconds and the Long one takes frame numbers. Both put start before end,
    ''' and the Double one also floors the start at 0.
    ''' </summary>
    <Serializable()> _
    Public Structure Chapitre
        Private _libelle As String
        Private _debut As Double
        Private _fin As Double
        Private _fps As Double
        Private _langage As String
        Private _country As String
        Public m_id As Guid
        ''' <summary>
        ''' Example: ("Intro", 10.0, 5.0) stores start 5 and end 10, and a start of -3 with an end
        ''' of 8 becomes 0 to 8.
        ''' </summary>
        Public Sub New(ByVal libelle As String, ByVal debut As Double, ByVal fin As Double, Optional fps As Double = 25, Optional ByVal langage As String = "und", Optional ByVal country As String = "")
            _debut = Math.Max(0, Math.Min(debut, fin))
            _fin = Math.Max(fin, debut)
            _libelle = libelle
            Me._fps = fps
            _langage = langage
            _country = country
            m_id = Guid.NewGuid()
        End Sub
        ''' <summary>
        ''' Frame-based constructor. When export is set, its frame rate replaces fps and a start
        ''' beyond its frame count is clamped to it. Example: frames 250 and 500 at 25 fps give 10 s
        ''' and 20 s. Integer arguments bind to this overload rather than the Double one.
        ''' </summary>
        Public Sub New(ByVal libelle As String, ByVal debut As Long, ByVal fin As Long, Optional fps As Double = 25, Optional ByVal langage As String = "und", Optional ByVal country As String = "")
            If export IsNot Nothing Then
                fps = export.v_FrameRate
                If debut > export.v_FrameCount Then
                    debut = export.v_FrameCount
                End If
            End If
            ' Dividing by fps turns frames into seconds, and the Min/Max pair keeps the start at
            ' or below the end and at or above 0.
            _debut = Math.Max(0, Math.Min(debut * 1 / fps, fin * 1 / fps))
            _fin = Math.Max(fin * 1 / fps, debut * 1 / fps)
            _libelle = libelle
            Me._fps = fps
            _langage = langage
            _country = country

        End Sub
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is fileexport AndAlso m_id.Equals(obj.m_id)
        End Function
        Public Overrides Function ToString() As String
            Return libelle.ToString
        End Function
        Public Property debut() As Double
            Get
                Return _debut
            End Get
            Set(ByVal value As Double)
                _debut = value
            End Set
        End Property
        Public Property fin() As Double
            Get
                Return _fin
            End Get
            Set(ByVal value As Double)
                _fin = value
            End Set
        End Property
        Public Property libelle() As String
            Get
                Return _libelle
            End Get
            Set(ByVal value As String)
                _libelle = value
            End Set
        End Property
        Public Property langage() As String
            Get
                Return _langage
            End Get
            Set(ByVal value As String)
                _langage = value
            End Set
        End Property
        Public Property Country() As String
            Get
                Return _country
            End Get
            Set(ByVal value As String)
                _country = value
            End Set
        End Property
        Public Property FrameRate() As Double
            Get
                Return _fps
            End Get
            Set(ByVal value As Double)
                _fps = value
            End Set
        End Property
        Public ReadOnly Property DebutToTime() As String
            Get
                Return sec2timestr(_debut)

            End Get
        End Property
        Public ReadOnly Property FinToTime() As String
            Get
                Return sec2timestr(_fin)

            End Get
        End Property
        Public ReadOnly Property PlageToTime() As String
            Get
                Return String.Format("{0} - {1}", sec2timestr(_debut), sec2timestr(_fin))
            End Get
        End Property
        Public ReadOnly Property PlageToFrame() As String
            Get
                Return String.Format("{0} - {1}", DebutToFrame(), FinToFrame())
            End Get
        End Property
        ''' <summary>
        ''' Converts seconds to a frame number rounded up, using export's frame rate when it is set:
        ''' 10.01 s at 25 fps gives ceil(250.25) = 251.
        ''' </summary>
        Public ReadOnly Property DebutToFrame() As Long
            Get
                Dim fps As Double = _fps
                If export IsNot Nothing Then
                    fps = export.v_FrameRate

                End If

                Return Math.Ceiling(_debut / (1 / fps))
            End Get
        End Property
        Public ReadOnly Property FinToFrame() As Long
            Get
                Dim fps As Double = _fps
                If export IsNot Nothing Then
                    fps = export.v_FrameRate

                End If

                Return Math.Ceiling(_fin / (1 / fps))
            End Get
        End Property
        ''' <summary>
        ''' Converts a frame to seconds, clamped to export's frame count when export is set;
        ''' otherwise the stored rate is used and no clamp applies. Frame 500 at 25 fps gives 20 s.
        ''' </summary>
        Public WriteOnly Property DebutFromFrame()
            Set(ByVal value)
                Dim fps As Double = _fps
                If export IsNot Nothing Then
                    fps = export.v_FrameRate
                    If value > export.v_FrameCount Then
                        value = export.v_FrameCount
                    End If
                End If

                _debut = value * 1 / fps
            End Set
        End Property
        Public WriteOnly Property FinFromFrame()
            Set(ByVal value)
                Dim fps As Double = _fps
                If export IsNot Nothing Then
                    fps = export.v_FrameRate
                    If value > export.v_FrameCount Then
                        value = export.v_FrameCount
                    End If
                End If

                _fin = value * 1 / fps
            End Set
        End Property
        Public Function Clone() As Chapitre
            Dim r As Chapitre = MemberwiseClone()

            Return r
        End Function
    End Structure
    ''' <summary>
    ''' Cut or resync range: start and end in seconds, an audio delay in seconds for DelayAudio, and
    ''' the frame rate and frame count used for frame conversions. Unlike Chapitre, it never reads
    ''' export.
    ''' </summary>
    <Serializable()> _
    Public Structure SyncPoint

        Private _debut As Double
        Private _fin As Double
        Private _delay As Double
        Private _fps As Double
        Private _framecount As Long

        ''' <summary>
        ''' Stores the values as given; fps defaults to 25 and framecount to 0.
        ''' </summary>
        Public Sub New(ByVal debut As Double, ByVal fin As Double, ByVal delay As Double, Optional ByVal fps As Double = 25, Optional ByVal framecount As Long = 0)
            _debut = debut
            _fin = fin
            _delay = delay
            _fps = fps
            _framecount = framecount

        End Sub

        Public ReadOnly Property DebutToTime() As String
            Get
                Return sec2timestr(_debut)

            End Get
        End Property
        Public ReadOnly Property FinToTime() As String
            Get
                Return sec2timestr(_fin)

            End Get
        End Property
        Public ReadOnly Property DebutToMS() As Double
            Get
                Return _debut * 1000

            End Get
        End Property
        Public ReadOnly Property FinToMS() As Double
            Get
                Return _fin * 1000

            End Get
        End Property
        Public Property FrameRate() As Double
            Get
                Return _fps
            End Get
            Set(ByVal value As Double)
                _fps = value
            End Set

        End Property
        Public Property FrameCount() As Long
            Get
                Return _framecount
            End Get
            Set(ByVal value As Long)
                _framecount = value
            End Set

        End Property
        ''' <summary>
        ''' Converts a frame to seconds after clamping it to FrameCount. With the default FrameCount
        ''' of 0, any positive frame clamps to 0, so FrameCount has to be set before these setters
        ''' are used.
        ''' </summary>
        Public WriteOnly Property DebutFromFrame()
           
            Set(ByVal value)
                If value > _framecount Then
                    value = _framecount
                End If

                _debut = value * 1 / _fps
            End Set
        End Property
        Public WriteOnly Property FinFromFrame()
           
            Set(ByVal value)
                If value > _framecount Then
                    value = _framecount
                End If

                _fin = value * 1 / _fps
            End Set
        End Property
        ''' <summary>
        ''' Rounded up, so 10.01 s at 25 fps is frame 251; make_avs writes these numbers into Trim.
        ''' </summary>
        Public ReadOnly Property DebutToFrame() As Long
            Get
                Return Math.Ceiling(_debut / (1 / _fps))

            End Get
        End Property
        Public ReadOnly Property FinToFrame() As Long
            Get
                Return Math.Ceiling(_fin / (1 / _fps))

            End Get
        End Property
        Public Property debut() As Double
            Get
                Return _debut
            End Get
            Set(ByVal value As Double)
                _debut = value
            End Set
        End Property
        Public Property fin() As Double
            Get
                Return _fin
            End Get
            Set(ByVal value As Double)
                _fin = value
            End Set
        End Property
        Public Property delay() As Double
            Get
                Return _delay
            End Get
            Set(ByVal value As Double)
                _delay = value
            End Set
        End Property
        ''' <summary>
        ''' Delay text for Avisynth: formatted in the current culture, then the decimal comma is
        ''' replaced, so 0,25 becomes 0.25.
        ''' </summary>
        Public ReadOnly Property DelayAvisynth() As String
            Get
                Return String.Format("{0}", _delay).Replace(",", ".")
            End Get
        End Property
        ''' <summary>
        ''' Readable range with the delay appended only when it is non-zero, for example
        ''' "00:00:10.000 - 00:00:20.000 (0,25 s)" on a French system.
        ''' </summary>
        Public ReadOnly Property PlageToTime() As String
            Get
                Return String.Format("{0} - {1}", sec2timestr(_debut), sec2timestr(_fin)) & IIf(_delay <> 0, String.Format(" ({0} s)", _delay), "")
            End Get
        End Property
        Public ReadOnly Property PlageToFrame() As String
            Get
                Return String.Format("{0} - {1}", DebutToFrame(), FinToFrame()) & IIf(_delay <> 0, String.Format(" ({0} s)", _delay), "")

            End Get
        End Property
        Public Function Clone() As SyncPoint
            Dim r As SyncPoint = MemberwiseClone()

            Return r
        End Function

    End Structure
    ''' <summary>
    ''' Win32 helpers: RECT follows the native left/top/right/bottom layout used by GetClientRect
    ''' and converts to and from System.Drawing.Rectangle.
    ''' </summary>
    Public Class api

        <StructLayout(LayoutKind.Sequential)> _
        Public Structure RECT
            Private _Left As Integer
            Private _Top As Integer
            Private _Right As Integer
            Private _Bottom As Integer

            ''' <summary>
            ''' Rectangle(10, 20, 100, 50) becomes RECT(10, 20, 110, 70), because width and height
            ''' are turned into right and bottom edges.
            ''' </summary>
            Public Sub New(ByVal Rectangle As Rectangle)
                Me.New(Rectangle.Left, Rectangle.Top, Rectangle.Right, Rectangle.Bottom)
            End Sub

            Public Sub New(ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer)
                _Left = Left
                _Top = Top
                _Right = Right
                _Bottom = Bottom
            End Sub

            Public Property X() As Integer
                Get
                    Return _Left
                End Get
                Set(ByVal value As Integer)
                    _Left = value
                End Set
            End Property
            Public Property Y() As Integer
                Get
                    Return _Top
                End Get
                Set(ByVal value As Integer)
                    _Top = value
                End Set
            End Property

            Public Property Left() As Integer
                Get
                    Return _Left
                End Get
                Set(ByVal value As Integer)
                    _Left = value
                End Set
            End Property

            Public Property Top() As Integer
                Get
                    Return _Top
                End Get
                Set(ByVal value As Integer)
                    _Top = value
                End Set
            End Property

            Public Property Right() As Integer
                Get
                    Return _Right
                End Get
                Set(ByVal value As Integer)
                    _Right = value
                End Set
            End Property

            Public Property Bottom() As Integer
                Get
                    Return _Bottom
                End Get
                Set(ByVal value As Integer)
                    _Bottom = value
                End Set
            End Property

            ''' <summary>
            ''' Height and Width are derived from the edges; setting them moves Bottom or Right and
            ''' keeps Top or Left.
            ''' </summary>
            Public Property Height() As Integer
                Get
                    Return _Bottom - _Top
                End Get
                Set(ByVal value As Integer)
                    _Bottom = value + _Top
                End Set
            End Property

            Public Property Width() As Integer
                Get
                    Return _Right - _Left
                End Get
                Set(ByVal value As Integer)
                    _Right = value + _Left
                End Set
            End Property

            Public Property Location() As Point
                Get
                    Return New Point(Left, Top)
                End Get
                Set(ByVal value As Point)
                    _Left = value.X
                    _Top = value.Y
                End Set
            End Property

            ''' <summary>
            ''' Setting Size keeps the top-left corner and moves the far edges.
            ''' </summary>
            Public Property Size() As Size
                Get
                    Return New Size(Width, Height)
                End Get
                Set(ByVal value As Size)
                    _Right = value.Width + _Left
                    _Bottom = value.Height + _Top
                End Set
            End Property

            Public Shared Widening Operator CType(ByVal Rectangle As RECT) As Rectangle
                Return New Rectangle(Rectangle.Left, Rectangle.Top, Rectangle.Width, Rectangle.Height)
            End Operator

            Public Shared Widening Operator CType(ByVal Rectangle As Rectangle) As RECT
                Return New RECT(Rectangle.Left, Rectangle.Top, Rectangle.Right, Rectangle.Bottom)
            End Operator

            ''' <summary>
            ''' Equality compares the four edges; Equals(Object) also accepts a Rectangle by
            ''' converting it first.
            ''' </summary>
            Public Shared Operator =(ByVal Rectangle1 As RECT, ByVal Rectangle2 As RECT) As Boolean
                Return Rectangle1.Equals(Rectangle2)
            End Operator

            Public Shared Operator <>(ByVal Rectangle1 As RECT, ByVal Rectangle2 As RECT) As Boolean
                Return Not Rectangle1.Equals(Rectangle2)
            End Operator

            Public Overrides Function ToString() As String
                Return "{Left: " & CStr(_Left) & "; " & _
                                   "Top: " & CStr(_Top) & "; " & _
                                   "Right: " & CStr(_Right) & "; " &
                                   "Bottom: " & CStr(_Bottom) & "}"
            End Function

            Public Overloads Function Equals(ByVal Rectangle As RECT) As Boolean
                Return Rectangle.Left = _Left AndAlso _
                       Rectangle.Top = _Top AndAlso _
                       Rectangle.Right = _Right AndAlso _
                       Rectangle.Bottom = _Bottom
            End Function

            Public Overrides Function Equals(ByVal [Object] As Object) As Boolean
                If TypeOf [Object] Is RECT Then
                    Return Equals(DirectCast([Object], RECT))
                ElseIf TypeOf [Object] Is Rectangle Then
                    Return Equals(New RECT(DirectCast([Object], Rectangle)))
                End If

                Return False
            End Function
        End Structure

        ''' <summary>
        ''' Fills lpRECT with the client area of hWnd. Left and Top come back as 0, so Width and
        ''' Height give the client size, and the function returns non-zero on success.
        ''' </summary>
        <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
        Public Shared Function GetClientRect(ByVal hWnd As IntPtr, ByRef lpRECT As RECT) As Integer
        End Function
    End Class
    ''' <summary>
    ''' Encoder option set for x264, used for presets and the preset list. For b_pyramid, b_adapt,
    ''' direct, _me and trellis, the value 1 set by defaut lands on the empty entry of the matching
    ''' t_ table, and preset 6 is t_preset(6) = "medium".
    ''' </summary>
    <Serializable()> _
    Public Class x264opts

        ''' <summary>
        ''' Identity used by Equals and ToString; Clone keeps it, so a copy equals its source until
        ''' it is given a new id.
        ''' </summary>
        Public m_id As Guid
        Public titre As String = "preset"
        Public description As String = ""
        Public aide As String = ""
        Public isinternal As Boolean
        Public preset As Integer
        Public tune As String
        Public profile As String
        Public level As Integer
        Public extra_options As String
        Public [isExpert] As Boolean = False
        Public [ref] As Integer
        Public [bframes] As Integer
        Public [_8x8dct] As Boolean
        Public [cabac] As Boolean
        Public [weightp] As Integer
        Public [b_pyramid] As Integer
        Public [open_gop] As Integer
        Public [b_adapt] As Integer
        Public [direct] As Integer
        Public [_me] As Integer
        Public [subme] As Integer
        ''' <summary>
        ''' defaut does not assign merange, so it keeps this initial 16.
        ''' </summary>
        Public [merange] As Integer = 16
        Public [analyse] As Integer
        Public [trellis] As Integer
        Public [no_mixed_refs] As Boolean
        Public [no_fast_pskip] As Boolean
        Public [no_weightb] As Boolean
        Public [aq_strength] As Double
        Public [psy_rd] As Double
        Public [psy_rd_trellis] As Double
        Public [no_dct_decimate] As Boolean
        Public [deblock_1] As Integer
        Public [deblock_2] As Integer
        Public [rc_lookahead] As Integer
        Public [no_mbtree] As Boolean
        Public [pix_fmts] As Integer
        Public fps As Integer
        Public fps_round As Integer
        Public options As String
        Public detelecine As Integer
        Public decomb As Integer
        Public deinterlace As Integer
        Public denoise As Integer
        Public deblock As Integer
        Public grayscale As Boolean
        Public Sub New()
            m_id = Guid.NewGuid()
        End Sub

        ''' <summary>
        ''' Shallow copy with the same m_id, so it Equals the original.
        ''' </summary>
        Public Function Clone() As x264opts
            Return MemberwiseClone()

        End Function

        ''' <summary>
        ''' The built-in "Défaut" preset: x264's own defaults, which make_optsx264 writes as no option.
        ''' </summary>
        Public Function defaut() As x264opts
            titre = "Défaut"
            description = "Réglages par défaut de x264"
            isinternal = True
            preset = 6
            tune = ""
            profile = ""
            extra_options = ""
            options = ""
            [ref] = 3
            [bframes] = 3
            [cabac] = True
            [_8x8dct] = True
            [weightp] = 2
            [b_pyramid] = 1
            [b_adapt] = 1
            [direct] = 1
            [_me] = 1
            [subme] = 7
            [trellis] = 1
            [aq_strength] = 1.0
            [psy_rd] = 1.0
            [deblock_1] = 6
            [deblock_2] = 6
            [rc_lookahead] = 40
            Return Me
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is x264opts AndAlso m_id.Equals(obj.m_id)
        End Function

        Public Overrides Function ToString() As String
            Return m_id.ToString
        End Function
    End Class
    ''' <summary>
    ''' Lets a project, job list or preset file rebuild only this program's own types and the
    ''' framework types that they hold (text, numbers, lists, a table, a rectangle, a picture).
    ''' Any other type stops the read.
    ''' </summary>
    Public Class TypesDuProjet
        Inherits Runtime.Serialization.SerializationBinder
        ''' <summary>
        ''' Resolves the requested name with Type.GetType without throwing. Unknown types and types
        ''' that permis rejects raise SerializationException, which ends the read.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName, False)
            If t Is Nothing OrElse Not permis(t) Then Throw New Runtime.Serialization.SerializationException(String.Format("type '{0}' refusé", typeName))
            Return t
        End Function
        ''' <summary>
        ''' Arrays are judged by their element type, and generic types pass only as List(Of T) with
        ''' every T allowed. Otherwise primitives, enums, this assembly's types and the listed
        ''' framework types pass. Example: List(Of SyncPoint) and Integer() pass, while
        ''' Dictionary(Of String, String) is refused.
        ''' </summary>
        Private Shared Function permis(ByVal t As Type) As Boolean
            If t.IsArray Then Return permis(t.GetElementType)
            If t.IsGenericType Then Return t.GetGenericTypeDefinition Is GetType(List(Of )) AndAlso t.GetGenericArguments.All(AddressOf permis)
            Return t.IsPrimitive OrElse t.IsEnum OrElse t.Assembly Is GetType(TypesDuProjet).Assembly OrElse {GetType(String), GetType(Guid), GetType(Hashtable), GetType(Rectangle), GetType(Bitmap)}.Contains(t)
        End Function
    End Class
    ''' <summary>
    ''' Application exception whose constructors can trace the message, with the inner stack trace
    ''' when one is given. They can also show a critical message box at construction time, before
    ''' any handler sees the exception.
    ''' </summary>
    Public Class RenvanorException
        Inherits ApplicationException
        Sub New()
            MyBase.New()
        End Sub
        Sub New(ByVal message As String)
            MyBase.new(message)
            routine.wtrace("Exception :: " & message)
        End Sub
        Sub New(ByVal message As String, ByVal view_msgbox As Boolean, ByVal trace As Boolean)
            MyBase.new(message)
            If trace = True Then wtrace("Exception :: " & message)
            If view_msgbox = True Then
                MsgBox(message, MsgBoxStyle.Critical, "Erreur")
            End If

        End Sub
        Sub New(ByVal message As String, ByVal innerEx As Exception)
            MyBase.new(message, innerEx)
            routine.wtrace("Exception :: " & message & vbCrLf & innerEx.StackTrace)
        End Sub
        Sub New(ByVal message As String, ByVal view_msgbox As Boolean, ByVal trace As Boolean, ByVal innerEx As Exception)
            MyBase.new(message, innerEx)
            If trace = True Then wtrace("Exception :: " & message & vbCrLf & innerEx.StackTrace)
            If view_msgbox = True Then
                MsgBox(message, MsgBoxStyle.Critical, "Erreur")
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Language choices: index 0 is the undefined entry, followed by seven common languages and
    ''' then the rest ordered by 639-1 code.
    ''' </summary>
    Public liste_langues() As Langages = {
        New Langages("un", "und", "und", "non défini", "undefined", "undefined"),
        New Langages("de", "ger/deu", "deu", "Allemand", "Deutsch", "German"),
        New Langages("en", "eng", "eng", "Anglais", "English", "English"),
        New Langages("es", "spa", "spa", "Espagnol", "Español; castellano", "Spanish"),
        New Langages("fr", "fre/fra", "fra", "Français", "Français ; langue française", "French"),
        New Langages("it", "ita", "ita", "Italien", "Italiano", "Italian"),
        New Langages("pt", "por", "por", "Portugais", "Português", "Portuguese"),
        New Langages("ru", "rus", "rus", "Russe", "русский язык", "Russian"),
        New Langages("aa", "aar", "aar", "Afar", "Afaraf", "Afar"),
        New Langages("ab", "abk", "abk", "Abkhaze", "Аҧсуа", "Abkhazian"),
        New Langages("ae", "ave", "ave", "Avestique", "Avesta", "Avestan"),
        New Langages("af", "afr", "afr", "Afrikaans", "Afrikaans", "Afrikaans"),
        New Langages("ak", "aka", "aka + 2", "Akan", "Akan", "Akan"),
        New Langages("am", "amh", "amh", "Amharique", "አማርኛ", "Amharic"),
        New Langages("an", "arg", "arg", "Aragonais", "Aragonés", "Aragonese"),
        New Langages("ar", "ara", "ara + 30", "Arabe", "‫العربية", "Arabic"),
        New Langages("as", "asm", "asm", "Assamais", "অসমীয়া", "Assamese"),
        New Langages("av", "ava", "ava", "Avar", "авар мацӀ ; магӀарул мацӀ", "Avaric"),
        New Langages("ay", "aym", "aym + 2", "Aymara", "Aymar aru", "Aymara"),
        New Langages("az", "aze", "aze + 2", "Azéri", "Azərbaycan dili", "Azerbaijani"),
        New Langages("ba", "bak", "bak", "Bachkir", "башҡорт теле", "Bashkir"),
        New Langages("be", "bel", "bel", "Biélorusse", "Беларуская", "Belarusian"),
        New Langages("bg", "bul", "bul", "Bulgare", "български език", "Bulgarian"),
        New Langages("bh", "bih", "--", "Bihari", "भोजपुरी", "Bihari"),
        New Langages("bi", "bis", "bis", "Bichelamar", "Bislama", "Bislama"),
        New Langages("bm", "bam", "bam", "Bambara", "Bamanankan", "Bambara"),
        New Langages("bn", "ben", "ben", "Bengalî", "বাংলা", "Bengali"),
        New Langages("bo", "tib/bod", "bod", "Tibétain", "བོད་ཡིག", "Tibetan"),
        New Langages("br", "bre", "bre", "Breton", "Brezhoneg", "Breton"),
        New Langages("bs", "bos", "bos", "Bosnien", "Bosanski jezik", "Bosnian"),
        New Langages("ca", "cat", "cat", "Catalan", "Català", "Catalan"),
        New Langages("ce", "che", "che", "Tchétchène", "нохчийн мотт", "Chechen"),
        New Langages("ch", "cha", "cha", "Chamorro", "Chamoru", "Chamorro"),
        New Langages("co", "cos", "cos", "Corse", "Corsu ; lingua corsa", "Corsican"),
        New Langages("cr", "cre", "cre + 6", "Cri", "ᓀᐦᐃᔭᐍᐏᐣ", "Cree"),
        New Langages("cs", "cze/ces", "ces", "Tchèque", "Česky ; čeština", "Czech"),
        New Langages("cu", "chu", "chu", "Vieux slave", "Словѣньскъ", "Old Church Slavonic"),
        New Langages("cv", "chv", "chv", "Tchouvache", "чӑваш чӗлхи", "Chuvash"),
        New Langages("cy", "wel/cym", "cym", "Gallois", "Cymraeg", "Welsh"),
        New Langages("da", "dan", "dan", "Danois", "Dansk", "Danish"),
        New Langages("dv", "div", "div", "Dhivehi", "‫ދިވެހި", "Divehi"),
        New Langages("dz", "dzo", "dzo", "Dzongkha", "རྫོང་ཁ", "Dzongkha"),
        New Langages("ee", "ewe", "ewe", "Ewe", "Ɛʋɛgbɛ", "Ewe"),
        New Langages("el", "gre/ell", "ell", "Grec moderne", "Ελληνικά", "Greek"),
        New Langages("eo", "epo", "epo", "Espéranto", "Esperanto", "Esperanto"),
        New Langages("et", "est", "est", "Estonien", "Eesti keel", "Estonian"),
        New Langages("eu", "baq/eus", "eus", "Basque", "Euskara", "Basque"),
        New Langages("fa", "per/fas", "fas + 2", "Persan", "‫فارسی", "Persian"),
        New Langages("ff", "ful", "ful + 9", "Peul", "Fulfulde", "Fulah"),
        New Langages("fi", "fin", "fin", "Finnois", "Suomen kieli", "Finnish"),
        New Langages("fj", "fij", "fij", "Fidjien", "Vosa Vakaviti", "Fijian"),
        New Langages("fo", "fao", "fao", "Féringien", "Føroyskt", "Faroese"),
        New Langages("fy", "fry", "fry + 3", "Frison", "Frysk", "Western Frisian"),
        New Langages("ga", "gle", "gle", "Irlandais", "Gaeilge", "Irish"),
        New Langages("gd", "gla", "gla", "Écossais", "Gàidhlig", "Scottish Gaelic"),
        New Langages("gl", "glg", "glg", "Galicien", "Galego", "Galician"),
        New Langages("gn", "grn", "grn + 5", "Guarani", "Avañe'ẽ", "Guarani"),
        New Langages("gu", "guj", "guj", "Gujarâtî", "ગુજરાતી", "Gujarati"),
        New Langages("gv", "glv", "glv", "Mannois", "Ghaelg", "Manx"),
        New Langages("ha", "hau", "hau", "Haoussa", "‫هَوُسَ", "Hausa"),
        New Langages("he", "heb", "heb", "Hébreu", "‫עברית", "Hebrew"),
        New Langages("hi", "hin", "hin", "Hindî", "हिन्दी ; हिंदी", "Hindi"),
        New Langages("ho", "hmo", "hmo", "Hiri motu", "Hiri Motu", "Hiri Motu"),
        New Langages("hr", "scr/hrv", "hrv", "Croate", "Hrvatski", "Croatian"),
        New Langages("ht", "hat", "hat", "Créole haïtien", "Kreyòl ayisyen", "Haitian"),
        New Langages("hu", "hun", "hun", "Hongrois", "magyar", "Hungarian"),
        New Langages("hy", "arm/hye", "hye", "Arménien", "Հայերեն", "Armenian"),
        New Langages("hz", "her", "her", "Herero", "Otjiherero", "Herero"),
        New Langages("ia", "ina", "ina", "Interlingua", "Interlingua", "Interlingua"),
        New Langages("id", "ind", "ind", "Indonésien", "Bahasa Indonesia", "Indonesian"),
        New Langages("ie", "ile", "ile", "Occidental", "Interlingue", "Interlingue"),
        New Langages("ig", "ibo", "ibo", "Igbo", "Igbo", "Igbo"),
        New Langages("ii", "iii", "iii", "Yi", "ꆇꉙ", "Sichuan Yi"),
        New Langages("ik", "ipk", "ipk + 2", "Inupiaq", "Iñupiaq ; Iñupiatun", "Inupiaq"),
        New Langages("io", "ido", "ido", "Ido", "Ido", "Ido"),
        New Langages("is", "ice/isl", "isl", "Islandais", "Íslenska", "Icelandic"),
        New Langages("iu", "iku", "iku + 2", "Inuktitut", "ᐃᓄᒃᑎᑐᑦ", "Inuktitut"),
        New Langages("ja", "jpn", "jpn", "Japonais", "日本語 (にほんご)", "Japanese"),
        New Langages("jv", "jav", "jav", "Javanais", "Basa Jawa", "Javanese"),
        New Langages("ka", "geo/kat", "kat", "Géorgien", "ქართული", "Georgian"),
        New Langages("kg", "kon", "kon + 3", "Kikongo", "KiKongo", "Kongo"),
        New Langages("ki", "kik", "kik", "Kikuyu", "Gĩkũyũ", "Kikuyu"),
        New Langages("kj", "kua", "kua", "Kuanyama", "Kuanyama", "Kwanyama"),
        New Langages("kk", "kaz", "kaz", "Kazakh", "Қазақ тілі", "Kazakh"),
        New Langages("kl", "kal", "kal", "Kalaallisut", "Kalaallisut ; kalaallit oqaasii", "Kalaallisut"),
        New Langages("km", "khm", "khm", "Khmer", "ភាសាខ្មែរ", "Khmer"),
        New Langages("kn", "kan", "kan", "Kannara", "ಕನ್ನಡ", "Kannada"),
        New Langages("ko", "kor", "kor", "Coréen", "한국어 (韓國語) ; 조선말 (朝鮮語)", "Korean"),
        New Langages("kr", "kau", "kau + 3", "Kanouri", "Kanuri", "Kanuri"),
        New Langages("ks", "kas", "kas", "Kashmiri", "कश्मीरी ; كشميري", "Kashmiri"),
        New Langages("ku", "kur", "kur + 3", "Kurde", "Kurdî ; كوردی", "Kurdish"),
        New Langages("kv", "kom", "kom + 2", "Komi", "коми кыв", "Komi"),
        New Langages("kw", "cor", "cor", "Cornique", "Kernewek", "Cornish"),
        New Langages("ky", "kir", "kir", "Kirghiz", "кыргыз тили", "Kirghiz"),
        New Langages("la", "lat", "lat", "Latin", "Latine ; lingua latina", "Latin"),
        New Langages("lb", "ltz", "ltz", "Luxembourgeois", "Lëtzebuergesch", "Luxembourgish"),
        New Langages("lg", "lug", "lug", "Ganda", "Luganda", "Ganda"),
        New Langages("li", "lim", "lim", "Limbourgeois", "Limburgs", "Limburgish"),
        New Langages("ln", "lin", "lin", "Lingala", "Lingála", "Lingala"),
        New Langages("lo", "lao", "lao", "Lao", "ພາສາລາວ", "Lao"),
        New Langages("lt", "lit", "lit", "Lituanien", "Lietuvių kalba", "Lithuanian"),
        New Langages("lu", "lub", "lub", "Luba-katanga", "kiluba", "Luba-Katanga"),
        New Langages("lv", "lav", "lav", "Letton", "Latviešu valoda", "Latvian"),
        New Langages("mg", "mlg", "mlg + 10", "Malgache", "Fiteny malagasy", "Malagasy"),
        New Langages("mh", "mah", "mah", "Marshallais", "Kajin M̧ajeļ", "Marshallese"),
        New Langages("mi", "mao/mri", "mri", "Māori de Nouvelle-Zélande", "Te reo Māori", "Māori"),
        New Langages("mk", "mac/mkd", "mkd", "Macédonien", "македонски јазик", "Macedonian"),
        New Langages("ml", "mal", "mal", "Malayalam", "മലയാളം", "Malayalam"),
        New Langages("mn", "mon", "mon + 2", "Mongol", "Монгол", "Mongolian"),
        New Langages("mo", "mol", "mol", "Moldave", "лимба молдовеняскэ", "Moldavian"),
        New Langages("mr", "mar", "mar", "Marâthî", "मराठी", "Marathi"),
        New Langages("ms", "may/msa", "msa + 13", "Malais", "Bahasa Melayu ; بهاس ملايو", "Malay"),
        New Langages("mt", "mlt", "mlt", "Maltais", "Malti", "Maltese"),
        New Langages("my", "bur/mya", "mya", "Birman", "ဗမာစာ", "Burmese"),
        New Langages("na", "nau", "nau", "Nauruan", "Ekakairũ Naoero", "Nauru"),
        New Langages("nb", "nob", "nob", "Norvégien Bokmål", "Norsk bokmål", "Norwegian Bokmål"),
        New Langages("nd", "nde", "nde", "Ndébélé du Nord", "isiNdebele", "North Ndebele"),
        New Langages("ne", "nep", "nep", "Népalais", "नेपाली", "Nepali"),
        New Langages("ng", "ndo", "ndo", "Ndonga", "Owambo", "Ndonga"),
        New Langages("nl", "dut/nld", "nld", "Néerlandais", "Nederlands", "Dutch"),
        New Langages("nn", "nno", "nno", "Norvégien Nynorsk", "Norsk nynorsk", "Norwegian Nynorsk"),
        New Langages("no", "nor", "nor + 2", "Norvégien", "Norsk", "Norwegian"),
        New Langages("nr", "nbl", "nbl", "Ndébélé du Sud", "Ndébélé", "South Ndebele"),
        New Langages("nv", "nav", "nav", "Navajo", "Diné bizaad ; Dinékʼehǰí", "Navajo"),
        New Langages("ny", "nya", "nya", "Chichewa", "ChiCheŵa ; chinyanja", "Chichewa"),
        New Langages("oc", "oci", "oci + 5", "Occitan", "Occitan", "Occitan"),
        New Langages("oj", "oji", "oji + 7", "Ojibwé", "ᐊᓂᔑᓈᐯᒧᐎᓐ", "Ojibwa"),
        New Langages("om", "orm", "orm + 4", "Oromo", "Afaan Oromoo", "Oromo"),
        New Langages("or", "ori", "ori", "Oriya", "ଓଡ଼ିଆ", "Oriya"),
        New Langages("os", "oss", "oss", "Ossète", "Ирон æвзаг", "Ossetian"),
        New Langages("pa", "pan", "pan", "Panjâbî", "ਪੰਜਾਬੀ ; پنجابی", "Panjabi"),
        New Langages("pi", "pli", "pli", "Pâli", "पािऴ", "Pāli"),
        New Langages("pl", "pol", "pol", "Polonais", "Polski", "Polish"),
        New Langages("ps", "pus", "pus + 3", "Pachto", "‫پښتو", "Pashto"),
        New Langages("qu", "que", "que + 44", "Quechua", "Runa Simi ; Kichwa", "Quechua"),
        New Langages("rm", "roh", "roh", "Romanche", "Rumantsch grischun", "Romansh"),
        New Langages("rn", "run", "run", "Kirundi", "kiRundi", "Kirundi"),
        New Langages("ro", "rum/ron", "ron", "Roumain", "Română", "Romanian"),
        New Langages("rw", "kin", "kin", "Kinyarwanda", "Kinyarwanda", "Kinyarwanda"),
        New Langages("sa", "san", "san", "Sanskrit", "संस्कृतम्", "Sanskrit"),
        New Langages("sc", "srd", "srd + 4", "Sarde", "sardu", "Sardinian"),
        New Langages("sd", "snd", "snd", "Sindhi", "सिन्धी ; ‫سنڌي، سندھی", "Sindhi"),
        New Langages("se", "sme", "sme", "Same du Nord", "Davvisámegiella", "Northern Sami"),
        New Langages("sg", "sag", "sag", "Sango", "Yângâ tî sängö", "Sango"),
        New Langages("si", "sin", "sin", "Cingalais", "සිංහල", "Sinhalese"),
        New Langages("sk", "slo/slk", "slk", "Slovaque", "Slovenčina", "Slovak"),
        New Langages("sl", "slv", "slv", "Slovène", "Slovenščina", "Slovene"),
        New Langages("sm", "smo", "smo", "Samoan", "Gagana fa'a Samoa", "Samoan"),
        New Langages("sn", "sna", "sna", "Shona", "chiShona", "Shona"),
        New Langages("so", "som", "som", "Somali", "Soomaaliga ; af Soomaali", "Somali"),
        New Langages("sq", "alb/sqi", "sqi + 4", "Albanais", "Shqip", "Albanian"),
        New Langages("sr", "scc/srp", "srp", "Serbe", "српски језик", "Serbian"),
        New Langages("ss", "ssw", "ssw", "Siswati", "SiSwati", "Swati"),
        New Langages("st", "sot", "sot", "Sotho du Sud", "seSotho", "Sotho"),
        New Langages("su", "sun", "sun", "Soundanais", "Basa Sunda", "Sundanese"),
        New Langages("sv", "swe", "swe", "Suédois", "Svenska", "Swedish"),
        New Langages("sw", "swa", "swa + 2", "Swahili", "Kiswahili", "Swahili"),
        New Langages("ta", "tam", "tam", "Tamoul", "தமிழ்", "Tamil"),
        New Langages("te", "tel", "tel", "Télougou", "తెలుగు", "Telugu"),
        New Langages("tg", "tgk", "tgk", "Tadjik", "тоҷикӣ ; toğikī ; ‫تاجیکی", "Tajik"),
        New Langages("th", "tha", "tha", "Thaï", "ไทย", "Thai"),
        New Langages("ti", "tir", "tir", "Tigrinya", "ትግርኛ", "Tigrinya"),
        New Langages("tk", "tuk", "tuk", "Turkmène", "Türkmen ; Түркмен", "Turkmen"),
        New Langages("tl", "tgl", "tgl", "Tagalog", "Tagalog", "Tagalog"),
        New Langages("tn", "tsn", "tsn", "Tswana", "seTswana", "Tswana"),
        New Langages("to", "ton", "ton", "Tongien", "faka Tonga", "Tonga"),
        New Langages("tr", "tur", "tur", "Turc", "Türkçe", "Turkish"),
        New Langages("ts", "tso", "tso", "Tsonga", "xiTsonga", "Tsonga"),
        New Langages("tt", "tat", "tat", "Tatar", "татарча ; tatarça ; ‫تاتارچا", "Tatar"),
        New Langages("tw", "twi", "twi", "Twi", "Twi", "Twi"),
        New Langages("ty", "tah", "tah", "Tahitien", "Reo Mā`ohi", "Tahitian"),
        New Langages("ug", "uig", "uig", "Ouïghour", "Uyƣurqə ; ‫ئۇيغۇرچ", "Uighur"),
        New Langages("uk", "ukr", "ukr", "Ukrainien", "українська мова", "Ukrainian"),
        New Langages("ur", "urd", "urd", "Ourdou", "‫اردو", "Urdu"),
        New Langages("uz", "uzb", "uzb + 2", "Ouzbek", "O'zbek ; Ўзбек ; أۇزبېك", "Uzbek"),
        New Langages("ve", "ven", "ven", "Venda", "tshiVenḓa", "Venda"),
        New Langages("vi", "vie", "vie", "Vietnamien", "Tiếng Việt", "Viêt Namese"),
        New Langages("vo", "vol", "vol", "Volapük", "Volapük", "Volapük"),
        New Langages("wa", "wln", "wln", "Wallon", "Walon", "Walloon"),
        New Langages("wo", "wol", "wol", "Wolof", "Wollof", "Wolof"),
        New Langages("xh", "xho", "xho", "Xhosa", "isiXhosa", "Xhosa"),
        New Langages("yi", "yid", "yid + 2", "Yiddish", "‫ייִדיש", "Yiddish"),
        New Langages("yo", "yor", "yor", "Yoruba", "Yorùbá", "Yoruba"),
        New Langages("za", "zha", "zha + 2", "Zhuang", "Saɯ cueŋƅ ; Saw cuengh", "Zhuang"),
        New Langages("zh", "chi/zho", "zho + 13", "Chinois", "中文, 汉语, 漢語", "Chinese"),
        New Langages("zu", "zul", "zul", "Zoulou", "isiZulu", "Zulu")
    }
    ''' <summary>
    ''' List built from the array and holding the same Langages objects, so edits made through
    ''' either are shared; adding or removing items affects only the list.
    ''' </summary>
    Public langues As List(Of Langages) = New List(Of Langages)(liste_langues)
    ''' <summary>
    ''' x264 speed presets by index: 0 is "auto", and 6, the defaut preset, is "medium".
    ''' </summary>
    Public t_preset() As String = {"auto", "ultrafast", "superfast", "veryfast", "faster", "fast", "medium", "slow", "slower", "veryslow", "placebo"}
    Public t_tune() As String = {"auto", "Film", "Animation", "Grain", "Stillimage", "Psnr", "Ssim", "Fastdecode", "Zerolatency"}
    Public t_profile() As String = {"auto", "baseline", "main", "high"}
    ''' <summary>
    ''' Level names by index after "auto"; "1b" sits between 1 and 1.1.
    ''' </summary>
    Public t_level() As String = {"auto", "1", "1b", "1.1", "1.2", "1.3", "2.0", "2.1", "2.2", "3.0", "3.1", "3.2", "4.0", "4.1", "4.2", "5.0", "5.1", "5.2"}
    ''' <summary>
    ''' The b_pyramid, b_adapt and trellis tables have their empty entry at index 1, as do direct
    ''' and me, while t_analyse has it at 0.
    ''' </summary>
    Public t_b_pyramid() As String = {"none", "", "strict"}
    Public t_b_adapt() As String = {"0", "", "2"}
    Public t_direct() As String = {"none", "", "temporal", "auto"}
    Public t_me() As String = {"dia", "", "umh", "esa", "tesa"}
    Public t_analyse() As String = {"", "none", "i4x4,i8x8", "all"}
    Public t_trellis() As String = {"0", "", "2"}
    Public t_pix_fmts() As String = {"auto", "yuv420p", "yuyv422", "rgb24", "bgr24", "yuv422p", "yuv444p", "yuv410p", "yuv411p", "gray"}
    ''' <summary>
    ''' Frame rates offered after "Source"; the list is not sorted, and 29.94 comes after 50.
    ''' </summary>
    Public t_fps() As String = {"Source", "5", "10", "12", "15", "23.976", "24", "25", "29.97", "30", "50", "29.94", "60"}

End Module

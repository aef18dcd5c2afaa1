#Region "Imports"
Imports System.Diagnostics
Imports System.Threading
Imports System.ComponentModel
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Reflection.Assembly
#End Region

Public Class ShellCommande

#Region "Variables"
    Private Shared sortOutput As StringBuilder = Nothing
    Private Shared numOutputLines As Integer = 0

    '*** Chaine de commande *****************************************************************************
    Public filename As String
    Public cmd As String
    Public arguments As String
    Public source As String

    '*** Form out ***************************************************************************************
    Public out_form As Object
    Public trace_form As Object
    Public s_duree As Double
    Public messagestr As String

    '*** Type de flux de sortie à capturer **************************************************************
    Public outmode As typeofout

    ' Declaration pour fermeture du processus *********************************************************** 
    Private accesslock As New Object
    ''' <summary>
    ''' run sets this under accesslock once routine.keythreadexit turns true. SortieProcessus reads
    ''' it under the same lock after each redirected line and kills the process. A stop request
    ''' therefore takes effect only when the child writes its next line.
    ''' </summary>
    Private endthread As Boolean = False

    ' essai type de thread x264 avec progression en éxécutant mcd + frames
    Public tofexec As typeofexec
    ''' <summary>
    ''' outputBlock and traceblock are Shared, so every ShellCommande instance writes to the same
    ''' two controls. run sets them from out_form and trace_form before the worker starts.
    ''' SortieProcessus and SetText then read them.
    ''' </summary>
    Private Shared outputBlock As Object
    Private Shared traceblock As Object
#End Region

#Region "bloc Thread securisé *****************"

    Private Delegate Sub SetTextHandler(ByVal s As String)
    ''' <summary>
    ''' Worker thread, created once per instance and started by run. A Thread object cannot be
    ''' started twice, so run can be called only once per instance.
    ''' </summary>
    Private t As New Thread(AddressOf mythread)
    ''' <summary>
    ''' Starts filename with arguments in a hidden window and redirects only the stream chosen by
    ''' outmode. Each line goes asynchronously to SortieProcessus, and the thread blocks until the
    ''' child exits. Exceptions such as a missing executable are passed to routine.wtrace, and the
    ''' Process is disposed either way.
    ''' </summary>
    Private Sub mythread()
        Dim myprocess As New Process

        myprocess.StartInfo.FileName = filename
        myprocess.StartInfo.Arguments = arguments
        myprocess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        myprocess.StartInfo.CreateNoWindow = True

        ' Redirecting standard output or error is only allowed when UseShellExecute is False.
        myprocess.StartInfo.UseShellExecute = False
        Try
            Select Case outmode
                Case typeofout.err
                    myprocess.StartInfo.RedirectStandardOutput = False
                    myprocess.StartInfo.RedirectStandardError = True
                    myprocess.Start()
                    ' PriorityClass can only be set on a started process, so it comes after Start.
                    myprocess.PriorityClass = ProcessPriorityClass.Normal
                    AddHandler myprocess.ErrorDataReceived, AddressOf SortieProcessus
                    ' The handler is attached before BeginErrorReadLine because no
                    ' ErrorDataReceived events are raised until reading begins, so the first line
                    ' is not lost.
                    myprocess.BeginErrorReadLine()
                    ' The parameterless WaitForExit also waits for the asynchronous reader to
                    ' reach end of stream. All lines are therefore delivered before the handler is
                    ' removed.
                    myprocess.WaitForExit()
                    RemoveHandler myprocess.ErrorDataReceived, AddressOf SortieProcessus
                Case typeofout.standard
                    myprocess.StartInfo.RedirectStandardOutput = True
                    myprocess.StartInfo.RedirectStandardError = False
                    myprocess.Start()
                    myprocess.PriorityClass = ProcessPriorityClass.Normal
                    AddHandler myprocess.OutputDataReceived, AddressOf SortieProcessus
                    myprocess.BeginOutputReadLine()
                    myprocess.WaitForExit()
                    RemoveHandler myprocess.OutputDataReceived, AddressOf SortieProcessus
            End Select
        Catch ex As Exception
            routine.wtrace(ex.Message)
        Finally
            myprocess.Dispose()
        End Try

        myprocess = Nothing

    End Sub
#End Region

#Region "Constructeur"
    Public Sub New()
        ' déclaration des variables objets
    End Sub
#End Region

#Region "destructeur"
    ''' <summary>
    ''' Aborts and joins the worker when the object is collected. Any exception from Abort or Join
    ''' goes to routine.wtrace so the finalizer itself does not throw.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Try
            t.Abort()
            t.Join()
        Catch ex As Exception
            routine.wtrace(ex.Message)
        End Try
        MyBase.Finalize()
    End Sub
#End Region

#Region "bloc ecriture"
    ''' <summary>
    ''' Runs on a thread raised by Process, not the UI thread, so each non-empty line is marshalled
    ''' to SetText through Invoke. A ToolStripItem is not a Control and has no Invoke, so its owning
    ''' ToolStrip is used instead. Invoke is synchronous: the reader waits until SetText has updated
    ''' the form. A null Data marks end of stream and is skipped. Every exception is swallowed,
    ''' including the late-bound call failing when outputBlock was never set.
    ''' </summary>
    Private Sub SortieProcessus(ByVal sendingProcess As Object, ByVal outLine As DataReceivedEventArgs)

        Try
            If Not (String.IsNullOrEmpty(outLine.Data)) Then
                If TypeOf outputBlock Is ToolStripItem Then
                    CType(outputBlock, ToolStripItem).Owner.Invoke(New SetTextHandler(AddressOf SetText), outLine.Data)
                Else
                    outputBlock.Invoke(New SetTextHandler(AddressOf SetText), outLine.Data)
                End If
            End If

            ' This runs for every event, including the final one with null Data, so a pending stop
            ' request still reaches Kill.
            SyncLock accesslock
                If endthread = True Then
                    CType(sendingProcess, Process).Kill()
                End If
            End SyncLock
        Catch
        End Try
    End Sub
#End Region

#Region "bloc text dans le form"

    ''' <summary>
    ''' Runs on the UI thread. It builds str from messagestr plus a progress fragment parsed
    ''' according to tofexec, and updates val_pbar as a fraction where 0.42 means 42%. Then it
    ''' writes to outputBlock according to the type of out_form and logs the raw line to the trace
    ''' box. The Static locals keep their values between lines, so a line that matches nothing
    ''' leaves the progress bar where it was and ffmpeg's duree carries over from its Duration line.
    ''' </summary>
    Private Sub SetText(ByVal s As String)
        Static val_pbar As Double
        Static duree As Double
        Static scdebut As Date
        Dim str As String = messagestr

        Dim regMatch As Boolean

        Application.DoEvents()

        Select Case tofexec
            Case typeofexec.ffmsindex
                If InStr(s.ToLower, "indexing") Then
                    str = str & " " & s.Replace("Indexing, please wait...", "")
                    ' For "Indexing, please wait... 42%", the Replace leaves " 42%". Val skips the
                    ' space and stops at "%", giving 42 and val_pbar = 0.42.
                    val_pbar = Val(s.Replace("Indexing, please wait...", "")) / 100
                End If
            Case typeofexec.x264
                If InStr(s.ToLower, "frames") <> 0 AndAlso InStr(s.ToLower, "fps") <> 0 AndAlso InStr(s.ToLower, "eta") <> 0 Then
                    ' Keeps the text between the first "[" and the first "]", so "[12.5%] 300
                    ' frames, 25 fps, eta 0:01:10" adds " [12.5%]". val_pbar is not changed for
                    ' this tool.
                    str = str & " " & "[" & Mid(s, InStr(s, "[") + 1, InStr(s, "]") - 1 - InStr(s, "[")) & "]"
                End If
            Case typeofexec.dgindex
                ' dgindex lines that are only a number count as progress: "37" gives " 37%" and
                ' 0.37.
                If IsNumeric(s.Trim) Then
                    str = str & " " & String.Format("{0}%", s.Trim)
                    val_pbar = Val(s.Trim) / 100
                End If
            Case typeofexec.eac3to
                ' The line is lowercased before matching, so "Process: 55%" becomes "55%" after
                ' the prefix is removed. Val then gives 55, so val_pbar = 0.55.
                If Regex.IsMatch(s.ToLower, "^process: ") Then
                    str = str & " " & s.ToLower.Replace("process: ", "")
                    Try
                        val_pbar = Val(s.ToLower.Replace("process: ", "")) / 100
                    Catch Exp As Exception
                        routine.wtrace(Exp.Message)
                    End Try
                End If
            Case typeofexec.projectx
                ' Any line starting with a non-zero number counts as progress: Val("12%") = 12
                ' gives " 12%" and 0.12. Lines whose value is 0 are ignored.
                If Val(s.Trim) <> 0 Then
                    str = str & " " & String.Format("{0}%", Val(s.Trim))
                    val_pbar = Val(s.Trim) / 100
                End If
            Case typeofexec.mkvmerge
                If Regex.IsMatch(s, "^Progress: ") Then
                    str = str & " " & s.Replace("Progress: ", "")
                    Try
                        val_pbar = Val(s.Replace("Progress: ", "")) / 100
                    Catch Exp As Exception
                        routine.wtrace(Exp.Message)
                    End Try
                End If
            Case typeofexec.mp4box
                ' Regex.Split keeps captured groups in its result, so tabmp4(1) is the first
                ' number of the first "n/m" pair. For "Importing: 45/100" the result is
                ' {"Importing: ", "45", "100", ""}, giving val_pbar = 0.45. str is left unchanged
                ' for this tool.
                regMatch = Regex.IsMatch(s, "([0-9]{1,3})/([0-9]{1,3})")
                If regMatch Then
                    Dim reg As New Regex("([0-9]{1,3})/([0-9]{1,3})")
                    Dim tabmp4 As String()
                    tabmp4 = reg.Split(s)
                    val_pbar = Val(tabmp4(1)) / 100
                End If
            Case typeofexec.ffmpeg
                If InStr(s.ToLower, "unknown error occurred") Then
                    MsgBox("Erreur d'encodage")
                    routine.wtrace("FFMPEG 'Unknown error occurred'")
                End If
                If InStr(s.ToLower, "video input from avisynth 2.5.8 is not supported") Then
                    MsgBox("Erreur d'encodage")
                    routine.wtrace("FFMPEG 'Video input from AviSynth 2.5.8 is not supported'")
                End If
                If InStr(s, "Duration:") Then
                    ' Skips "Duration: " and takes the next 10 characters. "Duration: 00:01:30.00,
                    ' start" yields "00:01:30.0", which converts to a Date and gives duree = 90
                    ' seconds.
                    scdebut = Mid(s, InStr(s, "Duration:") + 10, 10)
                    duree = CType(scdebut.Second + scdebut.Minute * 60 + scdebut.Hour * 60 * 60, Double) + scdebut.Millisecond / 1000
                End If
                ' Splitting on "word=" tokens turns "frame= 100 fps= 25 q=28.0 size= 512kB
                ' time=00:00:04.00 bitrate=..." into {"", " 100 ", " 25 ", "28.0 ", " 512kB ",
                ' "00:00:04.00 ", ...}. Action(5) is therefore the time, which gives 4 seconds.
                ' With duree = 90 this shows "[4.44%]", and the displayed text is capped at 100%.
                If Regex.IsMatch(s, "^frame=") Then
                    Dim Reg As New Regex("[a-zA-Z]{1,8}=")
                    Dim Action As String()
                    Action = Reg.Split(s)
                    Dim Rad As String()
                    Rad = Action(5).Split(":")
                    Dim s_faite As Double = 0
                    s_faite = Val(Rad(0)) * 60 * 60 + Val(Rad(1)) * 60 + Val(Rad(2))
                    Try
                        str = str & " " & "[" & (IIf(s_faite / duree > 1, Format(1, "0.00%"), Format(s_faite / duree, "0.00%"))).ToString & "]"
                        val_pbar = s_faite / duree
                    Catch ex As Exception

                    End Try
                End If
                ' Lines that start with "size=" carry the time in Action(2): "size= 1024kB
                ' time=00:00:10.00 bitrate=..." gives 10 seconds, compared against duree in the
                ' same way.
                If Regex.IsMatch(s, "^size=") Then
                    Dim Reg As New Regex("[a-zA-Z]{1,8}=")
                    Dim Action As String()
                    Action = Reg.Split(s)
                    Dim Rad As String()
                    Rad = Action(2).Split(":")
                    Dim s_faite As Double = 0
                    s_faite = Val(Rad(0)) * 60 * 60 + Val(Rad(1)) * 60 + Val(Rad(2))
                    Try
                        str = str & " " & "[" & (IIf(s_faite / duree > 1, Format(1, "0.00%"), Format(s_faite / duree, "0.00%"))).ToString & "]"
                        val_pbar = s_faite / duree
                    Catch ex As Exception
                    End Try
                End If
        End Select

        ' The control type of out_form decides the write. A ToolStripStatusLabel only ever gets
        ' "****". Progress bars get CInt(val_pbar * 100) against the Maximum of 100 set in run.
        If TypeOf (out_form) Is Label Then
            outputBlock.Text = str
        End If

        If TypeOf (out_form) Is ToolStripStatusLabel Then
            outputBlock.Text = "****"
        End If

        If TypeOf (out_form) Is ToolStripProgressBar Then
            outputBlock.value = CInt(val_pbar * 100)
        End If
        If TypeOf (out_form) Is ProgressBar Then
            outputBlock.value = CInt(val_pbar * 100)
        End If

        If TypeOf (out_form) Is RichTextBox Then
            CType(outputBlock, RichTextBox).AppendText(str & vbNewLine)
        End If

        ' traceblock is shared, so this also checks that this instance's own trace_form is a
        ' RichTextBox. For ffmpeg the later tests win: a line containing both "error" and
        ' "warning" is coloured yellow. Other tools log in black.
        If Not traceblock Is Nothing AndAlso TypeOf (trace_form) Is RichTextBox Then
            Dim couleur As Color = Color.Black
            Select Case tofexec
                Case typeofexec.ffmpeg
                    If InStr(s, "error") Then couleur = Color.Red
                    If InStr(s, "warning") Then couleur = Color.Yellow
                    If s.StartsWith("[libx264") Then couleur = Color.Blue
                Case typeofexec.ffmsindex
                Case typeofexec.dgindex
                Case typeofexec.mkvmerge
            End Select

            'ecriture des logs
            colortextrichbox(s & vbCrLf, couleur)

            ' colortextrichbox leaves the caret on the selection of the newest line, so the log
            ' scrolls to it.
            traceblock.scrolltocaret()
        End If
    End Sub
#End Region

#Region "sub ecriture texte couleur"
    ''' <summary>
    ''' Appends t, then selects the appended text without its line break and colours that selection.
    ''' RichTextBox stores a line break as a single character, so for t = "abc" &amp; vbCrLf the
    ''' length grows by 4. The start is TextLength - 3 - 1, which selects exactly "abc". This relies
    ''' on t ending in one vbCrLf.
    ''' </summary>
    Public Sub colortextrichbox(ByVal t As String, ByVal c As Color)
        If traceblock Is Nothing Then Exit Sub
        CType(traceblock, RichTextBox).AppendText(t)
        CType(traceblock, RichTextBox).Select(CType(traceblock, RichTextBox).TextLength - t.Replace(vbCrLf, "").Length - 1, t.Replace(vbCrLf, "").Length)
        CType(traceblock, RichTextBox).SelectionColor = c
    End Sub

#End Region

#Region "run"
    ''' <summary>
    ''' Binds the shared output and trace controls from out_form and trace_form, resetting labels
    ''' and progress bars. It then starts the worker and pumps UI messages until the worker stops.
    ''' run blocks its caller, but the loop's DoEvents is what lets the Invoke calls from
    ''' SortieProcessus reach SetText.
    ''' </summary>
    Public Sub run()

        If TypeOf (out_form) Is Label Then
            outputBlock = CType(out_form, Label)
            outputBlock.Text = ""
        End If
        If TypeOf (out_form) Is ToolStripStatusLabel Then
            outputBlock = CType(out_form, ToolStripStatusLabel)
            outputBlock.Text = ""
        End If
        If TypeOf (out_form) Is ToolStripProgressBar Then
            outputBlock = CType(out_form, ToolStripProgressBar)
            outputBlock.value = 0
            outputBlock.maximum = 100
        End If
        If TypeOf (out_form) Is ProgressBar Then
            outputBlock = CType(out_form, ProgressBar)
            outputBlock.value = 0
            outputBlock.maximum = 100
        End If
        If TypeOf (out_form) Is RichTextBox Then
            outputBlock = CType(out_form, RichTextBox)
        End If

        If Not trace_form Is Nothing AndAlso TypeOf (trace_form) Is RichTextBox Then
            traceblock = CType(trace_form, RichTextBox)
        End If
        ' The flag is cleared before starting, so a stop request left over from an earlier run
        ' does not kill the new process.
        routine.keythreadexit = False
        t.Start()
        Do
            If keythreadexit = True Then
                SyncLock accesslock
                    endthread = True
                End SyncLock
            End If
            Application.DoEvents()
        Loop Until t.ThreadState = System.Threading.ThreadState.Stopped
    End Sub
#End Region

#Region "Class Enum"
    Public Enum typeofout
        err
        standard
    End Enum
    Public Enum typeofexec
        x264
        ffmpeg
        ffmsindex
        dgindex
        mkvmerge
        projectx
        mp4box
        eac3to
    End Enum
#End Region

End Class

#Region "Class Tri"
''' <summary>
''' Pairs a ListViewItem with the column to sort on, so SortComparer can read that column's text.
''' </summary>
Public Class SortWrapper

    ' Class used to encapsulate a ListViewItem object to enable
    ' the use of our custom sorting class.  
    ' Contained in same file as class where it is used.
    '   Not Strictly required, but wanted to be able to access 
    '   the private variable sortColumn to retrieve the sort
    '	value from the appropriate column

    Public sortItem As ListViewItem
    Friend sortColumn As Integer

    Public Sub New(ByVal Item As ListViewItem, ByVal iColumn As Integer)

        sortItem = Item

        sortColumn = iColumn

    End Sub


    Public ReadOnly Property Text() As String

        Get

            Text = sortItem.SubItems(sortColumn).Text

        End Get

    End Property


    Public Class SortComparer

        Implements IComparer

        Private ascending As Boolean


        Public Sub New(ByVal asc As Boolean)

            ' determine if caller wants and ascending or 
            ' Descending sort returned.
            ascending = asc

        End Sub


        ''' <summary>
        ''' Both arguments must be SortWrapper, or the CType throws. Text is compared with
        ''' String.CompareTo, so numbers sort as text: "10" comes before "9". Multiplying by -1
        ''' reverses the order for a descending sort, so "b" against "a" gives 1 ascending and -1
        ''' descending.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements System.Collections.IComparer.Compare

            ' Perform the comparison of the two objects and 
            ' return the result of the comparison:
            ' > 0 if x > y
            ' = 0 if x = y
            ' < 0 if x < y 
            Dim strA As String

            Dim strB As String

            Dim compareResult As Integer

            Dim sw1 As SortWrapper = CType(x, SortWrapper)

            Dim sw2 As SortWrapper = CType(y, SortWrapper)


            ' get string of interest from both objects
            strA = sw1.sortItem.SubItems(sw1.sortColumn).Text
            strB = sw2.sortItem.SubItems(sw2.sortColumn).Text
            ' Compare the Column values for the ListView
			compareResult = strA.CompareTo(strB)
			'   Account for sorting in reverse order


			Return (compareResult * IIf(ascending, 1, -1))

		End Function

	End Class
End Class
#End Region

' Converts between a target video bitrate and a target output size for the item in lvi, keeping
' the Debit, Taille and BitsPerPixel boxes in step. Editing one box recomputes the others through
' getTaille, getDebit and CalcBitsPerPixelFrame, and the blockdebit and blocktaille flags stop the
' resulting TextChanged events from echoing back. Every size comes from one duration: the summed
' resync spans in frames (or duree_frame when there are none) divided by v_FrameRate, plus a
' per-frame container overhead chosen by mode_calc. Load reads debit_video and the formulas read
' lvi, debit_audio and debit_audio2, so these must be set before the form loads; on close
' debit_video holds the chosen rate, or -1 after Cancel.
Imports Renvanor.MKV.routine

Public Class calc_debit
    ''' <summary>
    ''' The formulas turn a rate into KiB by multiplying by seconds, then dividing by 8 and by
    ''' 1.024, so rates are kilobits per second and Taille is in MiB.
    ''' </summary>
    Public debit_video As Long
    Public debit_audio As Long
    Public debit_audio2 As Long
    Public taillekb As Long
    Public lvi As fileexport
    ''' <summary>
    ''' blockdebit is raised while a Debit change rewrites Taille, so Taille_TextChanged does not
    ''' write Debit back; blocktaille does the reverse, and BitsPerPixel_TextChanged ignores changes
    ''' while either flag is set.
    ''' </summary>
    Private blockdebit As Boolean
    Private blocktaille As Boolean
    Public mode_calc As mode_calc_enum
    Enum mode_calc_enum
        mp4
        avi
        divx
        mkv
    End Enum
    ''' <summary>
    ''' Last accepted bits-per-pixel value, written back into the box when a typed value fails to
    ''' parse.
    ''' </summary>
    Private prev_bpp As Single
    ''' <summary>
    ''' Up and Down are consumed and replaced by routine's GetPreviousMod and GetNextMod with a step
    ''' of 50; setting Text then fires Debit_TextChanged, which refreshes the size and the bits per
    ''' pixel.
    ''' </summary>
    Private Sub Debit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Debit.KeyDown
        If e.KeyData = Keys.Up Then
            e.Handled = True
            Dim newmod As Integer = routine.GetPreviousMod(Val(sender.Text), 50)
            sender.Text = newmod.ToString
        ElseIf e.KeyData = Keys.Down Then
            e.Handled = True
            Dim newmod As Integer = routine.GetNextMod(Val(sender.Text), 50)
            sender.Text = newmod.ToString
        End If

    End Sub

    Private Sub calc_debit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (Debugger.IsAttached Or My.Settings.User.ToLower = "devuser") Then
            Me.MicroHDToolStripMenuItem.Visible = True
        Else
            Me.MicroHDToolStripMenuItem.Visible = False
        End If

        Me.Debit.Text = debit_video.ToString
        ' blockdebit covers the initial fill, so assigning Taille.Text does not convert the
        ' rounded size back into a different Debit value.
        blockdebit = True
        If Integer.TryParse(Me.Debit.Text, 0) Then
            Me.Taille.Text = getTaille(Val(Debit.Text))
            Me.BitsPerPixel.Text = CalcBitsPerPixelFrame()
        End If
        blockdebit = False
        Me.BitsPerPixel.Visible = True
    End Sub

    Private Sub Taille_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Taille.KeyDown
        Dim mymod As Int32
        ' The arrow step grows with the running time in seconds: 3000 s gives 20, 700 s gives 5,
        ' and anything up to 600 s gives 1.
        Dim duree As Integer = lvi.duration_ms / 1000
        If duree > 4800 Then
            mymod = 50
        ElseIf duree > 2400 Then
            mymod = 20
        ElseIf duree > 1200 Then
            mymod = 10
        ElseIf duree > 600 Then
            mymod = 5
        Else
            mymod = 1
        End If


        If e.KeyData = Keys.Up Then
            e.Handled = True
            Dim newmod As Integer = routine.GetPreviousMod(Val(sender.Text), mymod)
            sender.Text = newmod.ToString
        ElseIf e.KeyData = Keys.Down Then
            e.Handled = True
            Dim newmod As Integer = routine.GetNextMod(Val(sender.Text), mymod)
            sender.Text = newmod.ToString
        End If
    End Sub

    Public Function getDebit(ByVal taille_en_mo As Object) As String
        Return Get_bitrate(taille_en_mo).ToString
    End Function
    ''' <summary>
    ''' Subtracts the overhead from the size in KiB, then turns the rest into kbit/s and removes the
    ''' audio rates. Example: 700 MiB in mkv, 150000 frames at 25 fps (6000 s): 716800 - 1950 =
    ''' 714850 KiB, times 8 and 1.024, over 6000 gives about 976, so with 128 audio the result is
    ''' 848.
    ''' </summary>
    Public Function Get_bitrate(ByVal taille_en_mo As Object)
        Dim duree_sync As Double
        Dim index_sync As routine.SyncPoint

        If lvi.resync.Count > 0 Then
            For Each index_sync In lvi.resync
                duree_sync += index_sync.FinToFrame - index_sync.DebutToFrame
            Next
        Else
            duree_sync = lvi.duree_frame
        End If

        Dim duree_sec As Double = duree_sync * 1.0# / lvi.v_FrameRate

        'Calcul du débit video
        Dim taille_avec_audio = (taille_en_mo * 1024) - GetOverHead()
        Dim debit_bin = ((taille_avec_audio * 8) * 1.024) / duree_sec

        ' When the size cannot even hold the audio, the total is raised to the audio sum, so the
        ' returned video rate is 0 rather than negative.
        If (debit_bin - (Me.debit_audio + Me.debit_audio2)) < 0 Then
            debit_bin = Me.debit_audio + Me.debit_audio2
        End If

        wtrace(String.Format("Calc_debit->get_bitrate() {0}", debit_bin - Me.debit_audio))

        Return CInt(debit_bin - (Me.debit_audio + Me.debit_audio2)).ToString
    End Function
    ''' <summary>
    ''' Overhead is a fixed KiB allowance per frame: 0.064 for avi and divx, 0.013 for mkv,
    ''' 0.01015625 for mp4. For 150000 frames that is 9600, 1950 and about 1523 KiB.
    ''' </summary>
    Public Function GetOverHead() As Double
        Dim duree_sync As Double
        Dim index_sync As routine.SyncPoint
        Dim tofrom As Double

        If lvi.resync.Count > 0 Then
            For Each index_sync In lvi.resync
                duree_sync += index_sync.FinToFrame - index_sync.DebutToFrame
            Next
        Else
            duree_sync = lvi.duree_frame
        End If

        Dim duree_sec As Double = duree_sync * 1.0# / lvi.v_FrameRate
        Select Case Me.mode_calc
            Case mode_calc_enum.avi, mode_calc_enum.divx
                tofrom += (duree_sync * 0.024)
                tofrom += (duree_sync * 0.04)
            Case mode_calc_enum.mkv
                tofrom += (duree_sync * 0.013)
            Case mode_calc_enum.mp4
                tofrom += ((0.01015625 * duree_sync))
        End Select
        Return tofrom
    End Function
    ''' <summary>
    ''' Inverse of the rate step in Get_bitrate: 848 kbit/s over 6000 s gives 848 * 6000 / 8 / 1.024
    ''' = 621093.75 KiB.
    ''' </summary>
    Public Function GetVideoKBytes(ByVal debit_bin As Object) As Double
        Dim duree_sync As Double
        Dim index_sync As routine.SyncPoint

        If lvi.resync.Count > 0 Then
            For Each index_sync In lvi.resync
                duree_sync += index_sync.FinToFrame - index_sync.DebutToFrame
            Next
        Else
            duree_sync = lvi.duree_frame
        End If

        Dim duree_sec As Double = duree_sync * 1.0# / lvi.v_FrameRate

        Return (((debit_bin * duree_sec) / 8) / 1.024)
    End Function
    Public Function GetAudioKBytes() As Double
        Dim duree_sync As Double
        Dim index_sync As routine.SyncPoint

        If lvi.resync.Count > 0 Then
            For Each index_sync In lvi.resync
                duree_sync += index_sync.FinToFrame - index_sync.DebutToFrame
            Next
        Else
            duree_sync = lvi.duree_frame
        End If

        Dim duree_sec As Double = duree_sync * 1.0# / lvi.v_FrameRate
        ' Both audio tracks are summed and converted the same way as video: 128 kbit/s over 6000 s
        ' gives 93750 KiB.
        Dim taille_audio = (((Me.debit_audio + Me.debit_audio2) * duree_sec) / 8) / 1.024

        Return taille_audio
    End Function
    ''' <summary>
    ''' Adds video, audio and overhead in KiB, divides by 1024 and rounds with CInt. With the sample
    ''' figures, 621093.75 + 93750 + 1950 = 716793.75 KiB, which gives 700 MiB, back where
    ''' Get_bitrate started.
    ''' </summary>
    Public Function getTaille(ByVal debit_bin As Object) As String
        Return CInt(((CType(GetVideoKBytes(debit_bin), Double) + GetAudioKBytes() + GetOverHead()) / 1024)).ToString
    End Function
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' -1 tells the caller that no rate was chosen.
        Me.debit_video = -1
        Me.Close()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Val reads only the leading number, so text that does not start with digits yields 0.
        Me.debit_video = Val(Me.Debit.Text)
        Me.Close()
    End Sub

    Private Sub Debit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Debit.TextChanged
        Try
            ' Only integer text triggers a recompute, and the Catch clears the flag so a failed
            ' calculation does not leave later Taille edits blocked.
            If Integer.TryParse(CType(sender.text, String), 0) Then
                blockdebit = True
                If Not blocktaille Then
                    Me.Taille.Text = getTaille(sender.text)
                    Me.BitsPerPixel.Text = CalcBitsPerPixelFrame()
                End If
                blockdebit = False
            End If
        Catch
            blockdebit = False
        End Try
    End Sub

    Private Sub Taille_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Taille.TextChanged
        Try
            ' Mirror of Debit_TextChanged: integer sizes recompute the bitrate and bits per pixel
            ' unless the change came from the Debit side.
            If Integer.TryParse(CType(sender.text, String), 0) Then
                blocktaille = True
                If Not blockdebit Then
                    Me.Debit.Text = getDebit(sender.text)
                    Me.BitsPerPixel.Text = CalcBitsPerPixelFrame()
                End If
                blocktaille = False
            End If
        Catch
            blocktaille = False
        End Try
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' Opens the preset size menu at the mouse position.
        Me.TailleMenu.Show(sender.mouseposition.x, sender.mouseposition.y)
    End Sub

    Private Sub TestToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestToolStripMenuItem.Click
        ' Each preset writes a size in MiB; the assignment fires Taille_TextChanged, which
        ' recomputes Debit.
        Me.Taille.Text = 700
    End Sub

    Private Sub MoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoToolStripMenuItem.Click
        Me.Taille.Text = 800
    End Sub

    Private Sub DVDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DVDToolStripMenuItem.Click
        Me.Taille.Text = 4480
    End Sub
    Private Sub DVDToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DVDToolStripMenuItem1.Click
        Me.Taille.Text = 1493
    End Sub

    Private Sub VToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VToolStripMenuItem.Click
        Me.Taille.Text = 500
    End Sub

    Private Sub WattvToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WattvToolStripMenuItem.Click
        Me.Taille.Text = 200
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The format menu opens only while a debugger is attached.
        If Debugger.IsAttached Then
            Me.FormatVideo.Show(sender.mouseposition.x, sender.mouseposition.y)
        End If

    End Sub

    Private Sub MP4ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MP4ToolStripMenuItem.Click, AVIToolStripMenuItem.Click, DIVXXVIDToolStripMenuItem.Click, MKVToolStripMenuItem.Click
        ' All four format items share this handler, and each item's Tag carries its enum value.
        ' The bitrate is kept and the size is recomputed, because the overhead depends on the
        ' format.
        mode_calc = CType(sender.tag, calc_debit.mode_calc_enum)
        If Integer.TryParse(Me.Debit.Text, 0) Then
            Me.Taille.Text = getTaille(Me.Debit.Text)
        End If

    End Sub

    Private Sub FormatVideo_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FormatVideo.Opening
        Dim item As Object
        For Each item In Me.FormatVideo.Items
            ' Checks only the item whose Tag matches the current mode.
            If Me.mode_calc = item.tag Then
                item.checked = True
            Else
                item.checked = False
            End If
        Next

    End Sub

    Private Sub TailleMenu_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles TailleMenu.Closing
        ' Forces the size-to-bitrate conversion when the menu closes, even when Taille.Text did
        ' not change and so raised no TextChanged.
        Taille_TextChanged(Taille, Nothing)
    End Sub

    ''' <summary>
    ''' Bits per pixel per frame is (kbit/s * 1000 / fps) / (w_dest * h_dest). For example, 848
    ''' kbit/s at 25 fps and 720x400 gives 33920 / 288000, which rounds to 0.118. Results are
    ''' rounded to three places with a floor of 0.001, and on an exception the function returns 0.
    ''' </summary>
    Public Function CalcBitsPerPixelFrame() As Single
        Dim taux_echant As Single
        Dim bitsperpixel As Single
        Try
            taux_echant = CSng(Me.Debit.Text) * 1000 / CSng(Me.lvi.v_FrameRate)
            bitsperpixel = taux_echant / (Val(Me.lvi.w_dest) * Val(Me.lvi.h_dest))
            Return CType(IIf(bitsperpixel > 0.001, Math.Round(bitsperpixel, 3), 0.001), Single)
        Catch ex As Exception
            routine.wtrace("Erreur dans le module CalcBitsPerPixelFrame", Color.Beige)
        End Try

    End Function

    Private Sub MicroHDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MicroHDToolStripMenuItem.Click
        Dim taillebpf_now As Single = 0.082
        Me.BitsPerPixel.Text = CType(IIf(taillebpf_now > 0.001, Math.Round(taillebpf_now, 3), 0.001), String)
        ' Fixed 0.082 bits per pixel turned into a bitrate: at 720x400 and 25 fps, 0.082 * 288000
        ' * 25 / 1000 = 590.4, so Debit becomes 590.
        Dim taux_ech_now As Single = CType(taillebpf_now * Val(Me.lvi.w_dest) * Val(Me.lvi.h_dest), Single)
        Dim debit_now As Single = taux_ech_now * CSng(Me.lvi.v_FrameRate) / 1000
        Me.Debit.Text = CType(IIf(debit_now > 0, Math.Round(debit_now, 0), 1), String)
        If Integer.TryParse(Me.Debit.Text, 0) Then
            Me.Taille.Text = getTaille(Me.Debit.Text)

        End If
    End Sub

    Private Sub BitsPerPixel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BitsPerPixel.TextChanged
        ' The Debit and Taille handlers write this box themselves while holding a flag, so those
        ' writes must not start a reverse conversion.
        If blockdebit Or blocktaille Then Exit Sub

        Dim taillebpf_now As Single
        Dim taux_ech_now As Single
        Dim debit_now As Single
        Try
            Dim myculture As System.Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
            Dim nbf As String = CType(sender.text, String)
            ' Either '.' or ',' is accepted by rewriting it as the culture's currency decimal
            ' separator before Single.Parse.
            Select Case myculture.NumberFormat.CurrencyDecimalSeparator
                Case ","
                    nbf = nbf.Replace(".", ",")
                Case "."
                    nbf = nbf.Replace(",", ".")
            End Select

            taillebpf_now = CType(Single.Parse(nbf, myculture), Single)
            taux_ech_now = CType(taillebpf_now * Val(Me.lvi.w_dest) * Val(Me.lvi.h_dest), Single)
            debit_now = taux_ech_now * CSng(Me.lvi.v_FrameRate) / 1000

            ' A bitrate that rounds to 0 or below is replaced by 1. Setting Debit.Text runs
            ' Debit_TextChanged, whose BitsPerPixel write is ignored here because blockdebit is
            ' set.
            Me.Debit.Text = CType(IIf(debit_now > 0, Math.Round(debit_now, 0), 1), String)

            If Integer.TryParse(Me.Debit.Text, 0) Then
                Me.Taille.Text = getTaille(Me.Debit.Text)
            End If
            Me.prev_bpp = CType(IIf(taillebpf_now > 0.001, Math.Round(taillebpf_now, 3), 0.001), Single)
        Catch ex As Exception
            ' Restoring the last good value raises TextChanged again, this time with parsable
            ' text.
            sender.text = Me.prev_bpp
        End Try
    End Sub

    Private Sub LinkLabel3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        ' Resets the box to the source's own bits per pixel, which then flows into Debit and
        ' Taille.
        Me.BitsPerPixel.Text = Me.lvi.v_bitperpixel
    End Sub
End Class

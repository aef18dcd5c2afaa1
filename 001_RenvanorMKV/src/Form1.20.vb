' Preset menu items set the output height to 1080, 720, 576 or 480 and derive the width slider
' value from that height, the factor get_arcible returns for the export settings, and
' My.Settings.Modulo. A separate button hands control to Web_update.Main.
#Region "Imports"

Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Public class scope global vars/arrays"
    Public Enum coding_mode
        normal
        intro
        synchro
        multi
    End Enum

#End Region

#Region "Form1"

    Private Sub PToolStripMenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PToolStripMenuItem5.Click
        Height_Tx.Text = 1080
        ' The width is the height text times get_arcible(export, True). If that product is not a
        ' multiple of My.Settings.Modulo, it goes through GetNextMod instead. The result is then
        ' capped at the slider maximum, so the assigned Value never exceeds it. IIf evaluates both
        ' branches, so GetNextMod is called even when the product is already a multiple.
        Width_TB.Value = Math.Min(IIf((Height_Tx.Text * get_arcible(export, True)) Mod My.Settings.Modulo = 0, Height_Tx.Text * get_arcible(export, True), GetNextMod(Height_Tx.Text * get_arcible(export, True), My.Settings.Modulo)), Width_TB.Maximum)
        Height_Tx.Text = 1080
    End Sub

    Private Sub PToolStripMenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PToolStripMenuItem4.Click
        Height_Tx.Text = 720
        ' Same width calculation as the 1080 preset, using a height of 720.
        Width_TB.Value = Math.Min(IIf((Height_Tx.Text * get_arcible(export, True)) Mod My.Settings.Modulo = 0, Height_Tx.Text * get_arcible(export, True), GetNextMod(Height_Tx.Text * get_arcible(export, True), My.Settings.Modulo)), Width_TB.Maximum)
        Height_Tx.Text = 720
    End Sub

    Private Sub PToolStripMenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PToolStripMenuItem3.Click
        Height_Tx.Text = 576
        Width_TB.Value = Math.Min(IIf((Height_Tx.Text * get_arcible(export, True)) Mod My.Settings.Modulo = 0, Height_Tx.Text * get_arcible(export, True), GetNextMod(Height_Tx.Text * get_arcible(export, True), My.Settings.Modulo)), Width_TB.Maximum)
        Height_Tx.Text = 576
    End Sub

    Private Sub PToolStripMenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PToolStripMenuItem2.Click
        Height_Tx.Text = 480
        Width_TB.Value = Math.Min(IIf((Height_Tx.Text * get_arcible(export, True)) Mod My.Settings.Modulo = 0, Height_Tx.Text * get_arcible(export, True), GetNextMod(Height_Tx.Text * get_arcible(export, True), My.Settings.Modulo)), Width_TB.Maximum)
        Height_Tx.Text = 480
    End Sub

    Private Sub Button23_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button23.Click
        ' Only calls Web_update.Main; no form values are passed to it here.
        Web_update.Main()
    End Sub

#End Region

End Class

Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "liste de conversion"
    ''' <summary>
    ''' Ajoute le travail en cours à la liste, ou le met à jour s'il y est déjà.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If export Is Nothing Then Exit Sub
        maj_export()
        For Each lvi As ListViewItem In Batch_LV.Items
            If export.Equals(lvi.Tag) Then
                lvi.Tag = export.Clone
                lvi.SubItems(2).Text = Path.GetFileNameWithoutExtension(export.destination)
                Exit Sub
            End If
        Next
        Dim new_item As ListViewItem = Batch_LV.Items.Add(export.source_base)
        new_item.Tag = export.Clone
        new_item.SubItems.Add("en attente")
        new_item.SubItems.Add(Path.GetFileNameWithoutExtension(export.destination))
        new_item.SubItems.Add(String.Format("{0} / {1} ({2}x{3}) / {4}", export.p_Format, export.v_Format, export.v_Width, export.v_Height, export.a_Format))
        new_item.ImageKey = export.ToString
    End Sub

    ''' <summary>
    ''' Supprime les travaux sélectionnés, comme la touche Suppr.
    ''' </summary>
    Private Sub SupprimerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprimerToolStripMenuItem.Click, Button9.Click
        For Each lvi As ListViewItem In Batch_LV.SelectedItems.Cast(Of ListViewItem).ToArray
            lvi.Remove()
            If CheckBox4.Checked AndAlso Directory.Exists(DirectCast(lvi.Tag, fileexport).pathwork) Then Directory.Delete(DirectCast(lvi.Tag, fileexport).pathwork, True)
        Next
    End Sub

    ''' <summary>
    ''' Convertit les travaux de la liste l'un après l'autre ; chaque ligne reçoit son temps ou "Erreur".
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        For Each lvi As ListViewItem In Batch_LV.Items
            export = DirectCast(lvi.Tag, fileexport).Clone
            import_export()
            start_coding(coding_mode.normal)
        Next
    End Sub

    ''' <summary>
    ''' Double-clic : le travail de la ligne devient le travail en cours.
    ''' </summary>
    Private Sub Batch_LV_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Batch_LV.MouseDoubleClick
        If Batch_LV.SelectedItems.Count = 0 Then Exit Sub
        export = DirectCast(Batch_LV.SelectedItems(0).Tag, fileexport).Clone
        import_export()
        FormActivate(True)
    End Sub
#End Region

#Region "destination"
    ''' <summary>
    ''' "..." : choisit le dossier de destination (ComboBox2 sur "dossier choisi").
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If ComboBox2.SelectedIndex = 2 Then ComboBox2_SelectedIndexChanged(ComboBox2, e) Else ComboBox2.SelectedIndex = 2
    End Sub

    ''' <summary>
    ''' Destination tapée : un nom seul va dans le dossier de la source, le dossier choisi dans
    ''' ComboBox2 et l'extension du conteneur s'appliquent ; un dossier absent ou un nom vide rend
    ''' la destination précédente.
    ''' </summary>
    Private Sub Destination_TB_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Destination_TB.Validating
        If export Is Nothing Then Exit Sub
        Dim d As String = Destination_TB.Text.Trim.Replace("\", Path.DirectorySeparatorChar)
        If d <> "" AndAlso Path.GetDirectoryName(d) = "" Then d = Path.Combine(Path.GetDirectoryName(export.sourcefile), d)
        If d <> "" AndAlso Path.GetFileNameWithoutExtension(d) <> "" AndAlso Directory.Exists(Path.GetDirectoryName(d)) Then export.destination = d
        Destination_TB.Text = export.destination
    End Sub
#End Region

#Region "fermeture"
    ''' <summary>
    ''' Mono valide tous les contrôles avant de fermer (Windows, le seul contrôle actif) : une
    ''' largeur ou une hauteur vide et cachée ne retient pas la fenêtre.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not (Width_Tx.Focused Or Height_Tx.Focused) Then e.Cancel = False
    End Sub
#End Region

End Class

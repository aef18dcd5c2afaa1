''' <summary>
''' Modifie fichier_temp (la fiche du clip choisi) : bornes debut/fin en images, DAR ou PAR (l'un
''' recalcule l'autre par la taille de l'image), rognage. Annuler laisse la fiche telle quelle.
''' </summary>
Public Class Form4

    Private Sub Form4_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' L'instance par défaut est réaffichée à chaque ShowDialog : la fiche est relue à chaque fois.
        If Not Visible Or fichier_temp Is Nothing Then Exit Sub
        With fichier_temp
            Source_Lbl.Text = .source
            ' Sans durée connue, les bornes restent libres.
            Dim max As Decimal = IIf(.duree > 0, .duree - 1, Decimal.MaxValue)
            Debut_NUD.Maximum = max : Fin_NUD.Maximum = max
            Debut_NUD.Value = Math.Min(Math.Max(.debut, 0), max)
            Fin_NUD.Value = Math.Min(Math.Max(.fin, 0), max)
            Dar_TB.Text = Format(.dar, "0.000")
            Par_TB.Text = Format(.par, "0.000")
            Rognage_CB.Checked = .rognage
        End With
    End Sub

    Private Sub Dar_TB_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dar_TB.Validated, Par_TB.Validated
        ' Comme le menu du format : PAR = DAR / (largeur / hauteur), et l'inverse.
        Dim v As Double
        sender.Text = Evaluate(sender.Text)
        If Not Double.TryParse(sender.Text, v) Or fichier_temp.width = 0 Or fichier_temp.height = 0 Then Exit Sub
        If sender Is Dar_TB Then
            Par_TB.Text = Format(v / (CDbl(fichier_temp.width) / CDbl(fichier_temp.height)), "0.000")
        Else
            Dar_TB.Text = Format(v * CDbl(fichier_temp.width) / CDbl(fichier_temp.height), "0.000")
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim v As Double
        With fichier_temp
            ' Une fin avant le début échange les deux bornes.
            .debut = Math.Min(Debut_NUD.Value, Fin_NUD.Value)
            .fin = Math.Max(Debut_NUD.Value, Fin_NUD.Value)
            If Double.TryParse(Dar_TB.Text, v) Then .dar = v
            If Double.TryParse(Par_TB.Text, v) Then .par = v
            .rognage = Rognage_CB.Checked
        End With
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form4
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Source_Lbl = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Debut_NUD = New System.Windows.Forms.NumericUpDown
        Me.Fin_NUD = New System.Windows.Forms.NumericUpDown
        Me.Dar_TB = New System.Windows.Forms.TextBox
        Me.Par_TB = New System.Windows.Forms.TextBox
        Me.Rognage_CB = New System.Windows.Forms.CheckBox
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        CType(Me.Debut_NUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Fin_NUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.Source_Lbl.AutoEllipsis = True
        Me.Source_Lbl.SetBounds(12, 9, 300, 20)
        Me.Label1.Text = "Début (image)"
        Me.Label1.SetBounds(12, 38, 120, 20)
        Me.Debut_NUD.SetBounds(140, 36, 100, 20)
        Me.Label2.Text = "Fin (image)"
        Me.Label2.SetBounds(12, 64, 120, 20)
        Me.Fin_NUD.SetBounds(140, 62, 100, 20)
        Me.Label3.Text = "DAR (affichage)"
        Me.Label3.SetBounds(12, 90, 120, 20)
        Me.Dar_TB.SetBounds(140, 88, 100, 20)
        Me.Label4.Text = "PAR (pixel)"
        Me.Label4.SetBounds(12, 116, 120, 20)
        Me.Par_TB.SetBounds(140, 114, 100, 20)
        Me.Rognage_CB.Text = "Rogner pour remplir le cadre"
        Me.Rognage_CB.SetBounds(12, 142, 260, 22)
        Me.OK_Button.Text = "OK"
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.SetBounds(156, 176, 75, 23)
        Me.Cancel_Button.Text = "Annuler"
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.SetBounds(237, 176, 75, 23)
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(324, 211)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Source_Lbl, Me.Label1, Me.Debut_NUD, Me.Label2, Me.Fin_NUD, Me.Label3, Me.Dar_TB, Me.Label4, Me.Par_TB, Me.Rognage_CB, Me.OK_Button, Me.Cancel_Button})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "Form4"
        Me.Text = "Modifier le clip"
        CType(Me.Debut_NUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Fin_NUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents Source_Lbl As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Debut_NUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Fin_NUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Dar_TB As System.Windows.Forms.TextBox
    Friend WithEvents Par_TB As System.Windows.Forms.TextBox
    Friend WithEvents Rognage_CB As System.Windows.Forms.CheckBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class

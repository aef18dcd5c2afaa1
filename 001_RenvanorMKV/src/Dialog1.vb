''' <summary>
''' Activation dialog that checks a user name and serial against routine.Make_password and
''' Make_password_Renvanor, saves them to My.Settings and refreshes the description text box on
''' Form1. Form1 shows the licensed user name, or the demo notice if routine.get_licence reports no
''' licence. Load pre-fills both boxes from the saved settings.
''' </summary>
Public Class Dialog1

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The expected serial is derived from the typed name, so changing the name changes the
        ' serial that must be entered.
        Dim test = routine.Make_password(TextBox1.Text)

        ' Both comparisons ignore case, and the second one checks the serial against the name
        ' already saved in settings rather than the typed one.
        If test.ToLower = TextBox2.Text.ToLower Or Make_password_Renvanor(My.Settings.User).ToLower = TextBox2.Text.ToLower Then
            DialogResult = Windows.Forms.DialogResult.OK


            ' The serial computed from the new name is stored, not the text the user typed.
            My.Settings.User = TextBox1.Text
            My.Settings.Serial = test.ToLower
            My.Settings.Save()
            MessageBox.Show("Le logiciel est activé", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ' get_licence is queried again after saving so the description reflects the stored
            ' settings.
            If routine.get_licence("") Then
                Form1.TextBoxDescription.Text = My.Application.Info.Description + vbNewLine + vbNewLine
                Form1.TextBoxDescription.Text &= String.Format("Activé pour{0}{1}", vbNewLine, My.Settings.User)
            End If
            Me.Close()
        Else
            MessageBox.Show("Numéro de série invalide", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The description is rebuilt from the application description on failure too, so it
            ' ends with either the saved licensee or the demo notice.
            Form1.TextBoxDescription.Text = My.Application.Info.Description + vbNewLine + vbNewLine
            If routine.get_licence("") Then
                Form1.TextBoxDescription.Text &= String.Format("Activé pour{0}{1}", vbNewLine, My.Settings.User)
            Else
                Form1.TextBoxDescription.Text &= "Version de démonstration"
            End If
        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
      Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      TextBox1.Text = My.Settings.User
      TextBox2.Text = My.Settings.Serial
      ' The button that fills in the computed serial only appears while a debugger is attached.
      If Debugger.IsAttached Then
         Button1.Visible = True
      End If
   End Sub

   Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
      TextBox2.Text = routine.Make_password(TextBox1.Text)
    End Sub
End Class

Imports System.Reflection

''' <summary>
''' What a user's gesture triggers, called on the program's own forms: a private handler, a drop.
''' </summary>
Public Module Gestionnaires
    ''' <summary>
    ''' A form's private handler, called as its control calls it (sender: the form unless given).
    ''' </summary>
    Public Sub Appel(ByVal o As Object, ByVal nom As String, Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
        o.GetType().GetMethod(nom, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, New Object() {If(sender, o), If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' Drops files on a window or a list, as Explorer would.
    ''' </summary>
    Public Sub Deposer(ByVal c As Control, ByVal ParamArray fichiers() As String)
        Dim args As New DragEventArgs(New DataObject(DataFormats.FileDrop, fichiers), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {args})
    End Sub

    ''' <summary>
    ''' Holds (or releases) Shift and Ctrl, as the X keyboard state that Control.ModifierKeys reads
    ''' under Mono.
    ''' </summary>
    Public Sub Modificateurs(ByVal k As Keys)
        Dim x As Object = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim etat() As Byte = x.GetType.GetField("key_state_table", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(x)
        etat(Keys.ShiftKey) = If((k And Keys.Shift) <> 0, &H80, 0)
        etat(Keys.ControlKey) = If((k And Keys.Control) <> 0, &H80, 0)
    End Sub
End Module

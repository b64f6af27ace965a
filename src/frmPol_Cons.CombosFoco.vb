' Four combo boxes share these handlers to restyle a matching label while they have focus and to
' move focus on Enter. Both focus handlers derive the label's name from the combo's name and pass
' it to pfcTx_Foco: "Az2" on entry, "Neg" on exit.
Partial Public Class frmPol_Cons
    Inherits System.Windows.Forms.Form

    Private Sub cb_GotFocus(sender As Object, e As System.EventArgs) Handles cbPoliza.GotFocus, cbFlujo.GotFocus, cbMostrarPeriodo.GotFocus, cbTipoPoliza.GotFocus
        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim lb As String = "lb" + Mid(cb.Name, 3)
        ' A trailing 1 or 2 is dropped, so "cbPoliza1" gives "lbPoliza".
        If Mid(lb, lb.Length) = "1" Or Mid(lb, lb.Length) = "2" Then lb = Mid(lb, 1, lb.Length - 1)
        ' The label is looked up by name among the combo's siblings in the same parent.
        Dim Label As Label = cb.Parent.Controls.Item(lb)
        pfcTx_Foco(Label, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub cb_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cbPoliza.KeyDown, cbFlujo.KeyDown, cbMostrarPeriodo.KeyDown, cbTipoPoliza.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Shift+Enter moves focus backward and plain Enter moves it forward.
            Dim MayusEnter As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso (e.Modifiers = Keys.Shift)
            Me.SelectNextControl(CType(Me.ActiveControl, ComboBox), Not MayusEnter, True, True, True)
            ' Marks the key as handled so the combo box does not process the Enter keystroke.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub cb_LostFocus(sender As Object, e As System.EventArgs) Handles cbPoliza.LostFocus, cbFlujo.LostFocus, cbMostrarPeriodo.LostFocus, cbTipoPoliza.LostFocus
        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim lb As String = "lb" + Mid(cb.Name, 3)
        If Mid(lb, lb.Length) = "1" Or Mid(lb, lb.Length) = "2" Then lb = Mid(lb, 1, lb.Length - 1)
        Dim Label As Label = cb.Parent.Controls.Item(lb)
        pfcTx_Foco(Label, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
End Class

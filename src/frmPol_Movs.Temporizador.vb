Partial Class frmPol_Movs

    ''' <summary>
    ''' Load hides the panels and the toolbar while the lines are loaded and starts Timer1; the
    ''' first tick shows them again.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        For Each oCtr As Panel In Me.Controls.OfType(Of Panel)
            oCtr.Visible = True
        Next
        ts1.Visible = True
    End Sub

End Class

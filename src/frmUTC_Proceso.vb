''' <summary>
''' Progress window whose closing is blocked unless the shared gsTexto holds one of two finishing
''' values; loading resets the bar and gsTexto, and Cancel writes a request there.
''' </summary>
Public Class frmUTC_Proceso
    Private fInicioProceso As Date

    Private Sub frmUTC_Proceso_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Any other value, including the "-" set on load, keeps the window open.
        If gsTexto <> "Progreso||Descargar" And gsTexto <> "Progreso||Cancelar" Then e.Cancel = True
    End Sub

    Private Sub frmUTC_Proceso_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Progreso1.Value = 0
        gsTexto = "-"
        fInicioProceso = Now
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        gsTexto = "Progreso-Cancelar"
        ' Disabled so the request is sent only once.
        cmdCancelar.Enabled = False
    End Sub

End Class

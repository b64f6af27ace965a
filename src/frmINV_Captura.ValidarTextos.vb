Option Strict Off
Option Explicit On
Imports System.ComponentModel

Partial Public Class frmINV_Captura

    ''' <summary>
    ''' Validating of the three numeric boxes (AddHandler in New): the purchase value in "MilesF2",
    ''' the annual depreciation rate and the immediate-deduction percent in "%2E" ("10" or "10 %"
    ''' both read 10 %), between 0 and 100 %. A refused value keeps the focus.
    ''' </summary>
    Private Sub tx_Validating(sender As Object, e As CancelEventArgs)
        If boEnProceso Then Exit Sub
        Dim tx As TextBox = CType(sender, TextBox)
        Dim boCancel As Boolean = False, boSalir As Boolean = False
        If tx Is txValorCompra Then
            pfcTB_Num_Validar(tx, 0, "MilesF2", False, 999999999.99, 0,
                              "El valor de compra máximo es 999,999,999.99", "El valor de compra no puede ser negativo",
                              Me.Text, boCancel, boSalir, boEnProceso, iEstado)
        Else
            pfcTB_Num_Validar(tx, 0, "%2E", True, 1.0, 0,
                              "El porcentaje máximo es 100%", "El porcentaje no puede ser negativo",
                              Me.Text, boCancel, boSalir, boEnProceso, iEstado)
        End If
        boEnProceso = False
        If boCancel Then e.Cancel = True
    End Sub

End Class

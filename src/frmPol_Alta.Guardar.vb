Partial Public Class frmPol_Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the captured póliza (header, lines, CFDIs and payments) through pfrPol_GuardarCaptura.
    ''' boNuevaPoliza True starts a new póliza afterwards (PDF first when cmdPDF is on); False keeps the grid,
    ''' because cmdGuardar2 turns it into the Ingreso/Egreso póliza. Returns True when not saved.
    ''' </summary>
    Private Function subGuardarPoliza(boNuevaPoliza As Boolean) As Boolean
        ' Commits the cell still being edited, so the loop below reads its typed value.
        grdPoliza.EndEdit()
        If cbTipoPoliza.SelectedIndex < 0 Then
            MsgBox("Debe de capturar el tipo de Póliza para poder continuar", MsgBoxStyle.Information, Me.Text)
            Return True
        End If
        Dim sTipo As String = cbTipoPoliza.SelectedValue
        Dim iPer As Integer = pfrPol_Periodo(dtFecha.Value)
        ' Val of the cleaned text gives 0 for an empty box, and any number of 0 or less is
        ' replaced with one from pfrPol_Numero for this type and period.
        Dim lNum As Long = CLng(Val(CS_SoloNumeros(txNumPoliza.Text)))
        If lNum <= 0 Then lNum = pfrPol_Numero(sTipo, iPer)

        ' aMov, aRefCFDI and aRefPago grow together, so index n in each refers to the same grid
        ' line.
        Dim aMov(-1) As modDef.Mov_Poliza, aRefCFDI(-1) As String, aRefPago(-1) As Integer
        For Each r As DataGridViewRow In grdPoliza.Rows
            If r.IsNewRow Then Continue For
            Dim dDebe As Double = pfrPol_Importe(r.Cells(colDebe.Name).Value)
            Dim dHaber As Double = pfrPol_Importe(r.Cells(colHaber.Name).Value)
            Dim lIdCta As Long = CLng(Val("" & r.Cells(colIdCta.Name).Value))
            ' A line with no account is dropped when both amounts are 0, but a line with an amount
            ' and no account stops the whole save.
            If lIdCta = 0 Then
                If dDebe = 0 And dHaber = 0 Then Continue For
                MsgBox("El movimiento # " & r.Index + 1 & " no tiene una cuenta válida", MsgBoxStyle.Critical, Me.Text)
                Return True
            End If
            Dim sConc As String = "" & r.Cells(colConcepto.Name).Value
            Dim sPago As String = "" & r.Cells(colIdMovCompl_Pago.Name).Value
            Dim n As Integer = aMov.Length
            ReDim Preserve aMov(n), aRefCFDI(n), aRefPago(n)
            ' An empty concept is stored as "-". Each movement is recorded in "MXP" with rate 1.
            aMov(n) = New modDef.Mov_Poliza(0, -1, lIdCta, If(sConc = "", "-", sConc), dDebe, dHaber, "MXP", 1, True, 0, 0, 0)
            aRefCFDI(n) = "" & r.Cells(colIdXML.Name).Value
            ' Both "" and "-1" mean the line has no payment position.
            aRefPago(n) = If(sPago = "" Or sPago = "-1", -1, CInt(Val(sPago)))
        Next
        ' Refused when every line was blank or was the new row.
        If aMov.Length = 0 Then
            MsgBox("La póliza no tiene movimientos", MsgBoxStyle.Critical, Me.Text)
            Return True
        End If

        Dim pol As New modDef.Poliza(ACE_NuevoRegistro, lNum, sTipo, "NOR", dtFecha.Value.Date, txConceptoPoliza.Text, iPer, AP_Ejercicio, dtFecha.Value.Month,
                                     Now, "-", IdUsuarioAct, 0, DateSerial(1900, 1, 1), "MXP", 1, False, "", 0)
        ' A True result leaves the grid and boCambios untouched, so the user can correct and
        ' retry.
        If pfrPol_GuardarCaptura(pol, aMov, aRefCFDI, aRefPago, iCFDI, aCFDIs, aPagos, iPagos, Me.Name) Then Return True

        If boNuevaPoliza Then
            If cmdPDF.Checked Then pfPDF_Poliza("", pol.IdPoliza, True, lbEstado)
            subCtrIni(False)
        End If
        ' Cleared after any successful save, so frmPol_Alta_Closing no longer asks.
        boCambios = False
        Return False
    End Function

    Private Sub subVerificarTotales(ByVal dDebe As Double, ByVal dHaber As Double)
        pfrPol_Totales(grdPoliza, colDebe.Name, colHaber.Name, txTot_Poliza1, txTot_Poliza2, txDiferencia1, txDiferencia2, lbDiferencia, dDebe, dHaber)
    End Sub

    Private Sub frmPol_Alta_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        pfrPol_Acomodar(Me, panPol_Datos, panPol_Opc, panPol_Grd, grdPoliza, panPol_Totales)
        ' Calls the width handler for colDebe after the panels are rearranged, so the grid's
        ' width-dependent layout is redone.
        grdPoliza_ColumnWidthChanged(grdPoliza, New DataGridViewColumnEventArgs(colDebe))
    End Sub

End Class

Imports System.Data.OleDb

Partial Class frmPol_Cierre

    ''' <summary>
    ''' Builds the year-end closing póliza into dsPolMov (the rows subCtrIni puts in the grid): one
    ''' line per result account (Ing, and Gas / Cos as chosen in frmPol_Cierre_Ini) that takes its
    ''' period-12 balance to zero, and the difference to the profit or the loss account. T=fail.
    ''' </summary>
    Private Function subCreaCierre() As Boolean
        Dim boIngresos, boGastos, boCostos, boRecalcular As Boolean
        frmPol_Cierre_Ini.subDatosPolizaCierre(IdCtaUtilidad, IdCtaPerdida, boIngresos, boGastos, boCostos, boPasarSaldos, boRecalcular)
        If IdCtaUtilidad <= 0 Or IdCtaPerdida <= 0 Then
            MsgBox("Es necesario capturar las cuentas de la utilidad y de la pérdida del ejercicio", MsgBoxStyle.Critical, Me.Text)
            Return True
        End If
        If boRecalcular Then
            If pfrPol_RecalcSaldos(-1) Then Return True
        End If
        pfrEF_GeneraMovPeriodo(12)

        Dim sTipos As String = "'Ing'"
        If boGastos Then sTipos &= ", 'Gas'"
        If boCostos Then sTipos &= ", 'Cos'"
        Dim dsSdo As New DataSet
        If pfrEF_DataSet(dsSdo, 12, "Catalogo_Cuentas.Afectable = -1 AND Catalogo_Cuentas.TipoCuenta In(" & sTipos & ")") Then Return True
        Dim dsCC As New DataSet
        If pfrCC_DataSet3(dsCC, "") Then Return True

        If pfrPolMovCC_DataSet2(adPolMov, dsPolMov, "Poliza_Movimiento.IdPoliza = -1") Then Return True
        Dim tMov As DataTable = dsPolMov.Tables("Poliza_Movimiento")
        Dim sConc As String = "Póliza de Cierre del Ejercicio"
        Dim dResultado As Double = 0
        For Each rSdo As DataRow In dsSdo.Tables("Catalogo_Saldo").Rows
            Dim dSdo As Double = Math.Round(CDbl(rSdo("SaldoFinal")), 2)
            If dSdo = 0 Then Continue For
            ' A debit balance (costs, expenses) is credited, a credit balance (income) debited.
            subCierre_Linea(tMov, rSdo("IdCta"), rSdo("NumCta"), rSdo("NomCta"), sConc, If(dSdo < 0, -dSdo, 0), If(dSdo > 0, dSdo, 0))
            dResultado -= dSdo
        Next
        dResultado = Math.Round(dResultado, 2)
        If tMov.Rows.Count = 0 Then
            MsgBox("No existen cuentas de resultados con saldo para crear la Póliza de Cierre del Ejercicio", MsgBoxStyle.Critical, Me.Text)
            Return True
        End If
        ' Profit (income above costs and expenses) goes to the credit of the profit account.
        Dim lIdCta As Long = If(dResultado >= 0, IdCtaUtilidad, IdCtaPerdida)
        Dim rCta As DataRow = dsCC.Tables("Catalogo_Cuentas").Rows.Find(lIdCta)
        If rCta Is Nothing Then
            MsgBox("No se puede localizar la cuenta del resultado del ejercicio", MsgBoxStyle.Critical, Me.Text)
            Return True
        End If
        If dResultado <> 0 Then subCierre_Linea(tMov, lIdCta, rCta("NumCta"), rCta("NomCta"), sConc, If(dResultado < 0, -dResultado, 0), If(dResultado > 0, dResultado, 0))
        Return False
    End Function

    Private Sub subCierre_Linea(tMov As DataTable, lIdCta As Long, sNumCta As String, sNomCta As String, sConc As String, dDebe As Double, dHaber As Double)
        Dim r As DataRow = tMov.NewRow
        ' Only a local key; the line is saved as a new movement.
        If IsDBNull(r("IdMovPoliza")) Then r("IdMovPoliza") = -(tMov.Rows.Count + 1)
        r("IdPoliza") = IdPoliza
        r("IdCta") = lIdCta
        r("Concepto") = sConc
        r("Debe") = dDebe
        r("Haber") = dHaber
        r("Moneda") = "MXP"
        r("TipCamb") = 1
        r("NumCta") = sNumCta
        r("NomCta") = sNomCta
        tMov.Rows.Add(r)
    End Sub

    ''' <summary>
    ''' Saves the closing póliza (NumPoliza 1, CIE, Periodo 13, 31 December) with the grid's
    ''' concepts and the accounts of dsPolMov (same order as the grid), writes the period-13
    ''' balances, marks the year closed and shows it read-only; then carries the balances to the next
    ''' year when chosen in frmPol_Cierre_Ini.
    ''' </summary>
    Private Sub subGuardarPoliza()
        grdPoliza.EndEdit()
        Dim tMov As DataTable = dsPolMov.Tables("Poliza_Movimiento")
        Dim aMov(tMov.Rows.Count - 1) As modDef.Mov_Poliza, aRefCFDI(tMov.Rows.Count - 1) As String, aRefPago(tMov.Rows.Count - 1) As Integer
        For i As Integer = 0 To tMov.Rows.Count - 1
            Dim r As DataRow = tMov.Rows(i)
            Dim sConc As String = If(i < grdPoliza.Rows.Count, "" & grdPoliza.Rows(i).Cells(colConcepto.Name).Value, "" & r("Concepto"))
            aMov(i) = New modDef.Mov_Poliza(If(iEstado = 1, CLng(r("IdMovPoliza")), 0), IdPoliza, r("IdCta"), If(sConc = "", "-", sConc),
                                            pfrPol_Importe(r("Debe")), pfrPol_Importe(r("Haber")), "MXP", 1, True, 0, 0, 0)
            aRefCFDI(i) = ""
            aRefPago(i) = -1
        Next
        Dim fRegistro As Date = Now
        If iEstado = 1 AndAlso dsPol.Tables("Poliza").Rows.Count > 0 Then fRegistro = dsPol.Tables("Poliza").Rows(0)("FechaRegistro")
        Dim pol As New modDef.Poliza(IdPoliza, 1, "CIE", "CIE", DateSerial(AP_Ejercicio, 12, 31), txConceptoPoliza.Text, 13, AP_Ejercicio, -1,
                                     fRegistro, "-", IdUsuarioAct, 0, DateSerial(1900, 1, 1), "MXP", 1, False, "", 0)
        Dim aCFDIs(14, 0) As String
        Dim aPagos(0) As modDef.Pol_Compl_Pagos
        If pfrPol_GuardarCaptura(pol, aMov, aRefCFDI, aRefPago, -1, aCFDIs, aPagos, -1, Me.Name) Then Exit Sub
        IdPoliza = pol.IdPoliza
        Dim boNuevo As Boolean = iEstado >= 2
        If boNuevo Then
            pfrPol_Ejecutar("UPDATE Poliza SET IdUsuarioAlta = ?, IdUsuarioUMod = 0, FechaUMod = #1/1/1900# WHERE (IdPoliza = ?)", IdUsuarioAct, IdPoliza)
            If pfrPol_SaldosCierre(IdPoliza) Then Exit Sub
            ' The year is closed (as cmdPol_Eliminar reopens it).
            Dim adEM As OleDbDataAdapter = Nothing, dsEM As DataSet = Nothing
            If pfrEM_DataSet(adEM, dsEM) Then Exit Sub
            Dim cbEM As New OleDbCommandBuilder(adEM)
            dsEM.Tables("Empresa").Rows(0)("Cierre_Ejercicio") = True
            adEM.Update(dsEM, "Empresa")
            dsEM.AcceptChanges()
            AP_Cierre_Ejercicio = True
        End If
        iEstado = 0
        boGuardado = True
        subCtrIni()
        boGuardado = False
        If boNuevo And boPasarSaldos Then subPasarSaldos()
    End Sub

    Private Sub subVerificarTotales(ByVal dDebe As Double, ByVal dHaber As Double)
        pfrPol_Totales(grdPoliza, colDebe.Name, colHaber.Name, txTot_Poliza1, txTot_Poliza2, txDiferencia1, txDiferencia2, lbDiferencia, dDebe, dHaber)
    End Sub

    Private Sub subCambiarTamanyo()
        pfrPol_Acomodar(Me, panPol_Datos, panPol_Opc, panPol_Grd, grdPoliza, panPol_Totales)
        grdPoliza_ColumnWidthChanged(grdPoliza, New DataGridViewColumnEventArgs(colDebe))
    End Sub

End Class

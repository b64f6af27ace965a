Partial Class frmPol_SdoIni

    ''' <summary>
    ''' Saves the opening-balance póliza (NumPoliza 1, TipoPoliza INI, Periodo -1, 1 January)
    ''' through pfrPol_GuardarCaptura and returns to view state (iEstado 0). A header left blank by
    ''' a deletion is reused. On failure iEstado stays above 0, which the callers check.
    ''' </summary>
    Private Sub subGuardarPoliza()
        grdPoliza.EndEdit()
        Dim aMov(-1) As modDef.Mov_Poliza, aRefCFDI(-1) As String, aRefPago(-1) As Integer
        For Each r As DataGridViewRow In grdPoliza.Rows
            If r.IsNewRow Then Continue For
            Dim dDebe As Double = pfrPol_Importe(r.Cells(colDebe.Name).Value)
            Dim dHaber As Double = pfrPol_Importe(r.Cells(colHaber.Name).Value)
            Dim lIdCta As Long = CLng(Val("" & r.Cells(colNumCuenta.Name).Value))
            If lIdCta = 0 Then
                If dDebe = 0 And dHaber = 0 Then Continue For
                MsgBox("El movimiento # " & r.Index + 1 & " no tiene una cuenta válida", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If
            Dim lIdMov As Long = CLng(Val("" & r.Cells(colIdMovPol.Name).Value))
            Dim sConc As String = "" & r.Cells(colConcepto.Name).Value
            Dim n As Integer = aMov.Length
            ReDim Preserve aMov(n), aRefCFDI(n), aRefPago(n)
            aMov(n) = New modDef.Mov_Poliza(If(lIdMov > 0, lIdMov, 0), IdPoliza, lIdCta, If(sConc = "", "-", sConc), dDebe, dHaber, "MXP", 1, True, 0, 0, 0)
            aRefCFDI(n) = ""
            aRefPago(n) = -1
        Next

        Dim fRegistro As Date = Now
        If iEstado = 1 AndAlso dsPol.Tables("Poliza").Rows.Count > 0 Then fRegistro = dsPol.Tables("Poliza").Rows(0)("FechaRegistro")
        Dim pol As New modDef.Poliza(If(IdPoliza > 0, IdPoliza, ACE_NuevoRegistro), 1, "INI", If(boPoliza_Cierre, "CIE", "INI"), DateSerial(AP_Ejercicio, 1, 1),
                                     txConceptoPoliza.Text, -1, AP_Ejercicio, -1, fRegistro, "-", IdUsuarioAct, 0, DateSerial(1900, 1, 1), "MXP", 1, False, "", 0)
        Dim aCFDIs(14, 0) As String
        Dim aPagos(0) As modDef.Pol_Compl_Pagos
        If pfrPol_GuardarCaptura(pol, aMov, aRefCFDI, aRefPago, -1, aCFDIs, aPagos, -1, Me.Name) Then Exit Sub
        ' A reused blank header keeps IdUsuarioAlta 0 after pfrPol_Guardar's edit path.
        If iEstado >= 2 And IdPoliza > 0 Then
            pfrPol_Ejecutar("UPDATE Poliza SET IdUsuarioAlta = ?, IdUsuarioUMod = 0, FechaUMod = #1/1/1900# WHERE (IdPoliza = ?)", IdUsuarioAct, IdPoliza)
        End If
        IdPoliza = pol.IdPoliza
        iEstado = 0
        ' With lines, reload them (ids, "Elaboró"); an emptied grid is the deletion in progress,
        ' which still uses the loaded header row.
        If aMov.Length > 0 Then
            subCtrIni()
        Else
            subVerificarEstado(True)
        End If
    End Sub

    Private Sub subVerificarTotales(ByVal dDebe As Double, ByVal dHaber As Double)
        pfrPol_Totales(grdPoliza, colDebe.Name, colHaber.Name, txTot_Poliza1, txTot_Poliza2, txDiferencia1, txDiferencia2, lbDiferencia, dDebe, dHaber)
    End Sub

    ''' <summary>
    ''' Joined to Resize in New (AddHandler), not with Handles.
    ''' </summary>
    Private Sub frmPol_SdoIni_Resize(sender As Object, e As EventArgs)
        pfrPol_Acomodar(Me, panPol_Datos, panPol_Opc, panPol_Grd, grdPoliza, panPol_Totales)
        grdPoliza_ColumnWidthChanged(grdPoliza, New DataGridViewColumnEventArgs(colDebe))
    End Sub

End Class

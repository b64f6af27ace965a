Partial Public Class frmPol_Cons
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the new (iEstado 2) or modified (iEstado 1) póliza through pfrPol_GuardarCaptura.
    ''' boConsulta returns the form to view state; boRecargar then reloads the list of pólizas and shows the
    ''' saved one. cmdGuardar2 passes False, False to keep the grid for the Ingreso/Egreso
    ''' conversion. Returns True when not saved.
    ''' </summary>
    Private Function subGuardarPoliza(boConsulta As Boolean, boRecargar As Boolean) As Boolean
        ' In view state there is nothing to save, so True (not saved) comes back without reading
        ' the grid.
        If iEstado = ACE_ESTADO.CONSULTA Then Return True
        ' EndEdit commits the cell still being edited, so the last typed amount or account is
        ' included in the loop below.
        grdPoliza.EndEdit()
        If cbTipoPoliza.SelectedIndex < 0 Then
            MsgBox("Debe de capturar el tipo de Póliza para poder continuar", MsgBoxStyle.Information, Me.Text)
            Return True
        End If
        Dim sTipo As String = cbTipoPoliza.SelectedValue
        Dim iPer As Integer = pfrPol_Periodo(dtFecha.Value)
        ' Text such as "1,234" is reduced to its digits, giving 1234. An empty or zero number is
        ' replaced by the next number for this type and period.
        Dim lNum As Long = CLng(Val(CS_SoloNumeros(txNumPoliza.Text)))
        If lNum <= 0 Then lNum = pfrPol_Numero(sTipo, iPer)

        Dim aMov(-1) As modDef.Mov_Poliza, aRefCFDI(-1) As String, aRefPago(-1) As Integer
        For Each r As DataGridViewRow In grdPoliza.Rows
            If r.IsNewRow Then Continue For
            Dim dDebe As Double = pfrPol_Importe(r.Cells(colDebe.Name).Value)
            Dim dHaber As Double = pfrPol_Importe(r.Cells(colHaber.Name).Value)
            Dim lIdCta As Long = CLng(Val("" & r.Cells(colNumCuenta.Name).Value))
            If lIdCta = 0 Then
                ' A row with no account is skipped only when both amounts are zero. Otherwise the
                ' save stops and names the row by its 1-based position.
                If dDebe = 0 And dHaber = 0 Then Continue For
                MsgBox("El movimiento # " & r.Index + 1 & " no tiene una cuenta válida", MsgBoxStyle.Critical, Me.Text)
                Return True
            End If
            Dim lIdMov As Long = CLng(Val("" & r.Cells(colIdMovPol.Name).Value))
            Dim sConc As String = "" & r.Cells(colConcepto.Name).Value
            ' Payment cell: an IdCompl already stored, or -(index + 1) for one captured now.
            Dim lPago As Long = CLng(Val("" & r.Cells(colIdMovCompl_Pago.Name).Value))
            Dim iPago As Integer = -1
            ' A cell value of -3 gives index 2 in aPagos.
            If lPago < 0 Then iPago = CInt(-lPago - 1)
            ' A stored IdCompl is searched for in aPagos. If it is not found, iPago stays -1.
            For k As Integer = 0 To iPagos
                If lPago > 0 AndAlso aPagos(k).IdCompl = lPago Then iPago = k
            Next
            Dim n As Integer = aMov.Length
            ' The three arrays grow together, so aRefCFDI(n) and aRefPago(n) always describe
            ' aMov(n).
            ReDim Preserve aMov(n), aRefCFDI(n), aRefPago(n)
            ' Movement ids are kept only when modifying; new pólizas send 0 for every movement. An
            ' empty concept is stored as "-".
            aMov(n) = New modDef.Mov_Poliza(If(iEstado = ACE_ESTADO.MODIFICAR And lIdMov > 0, lIdMov, 0), IdPolizaAct, lIdCta, If(sConc = "", "-", sConc),
                                            dDebe, dHaber, "MXP", 1, True, 0, 0, 0)
            aRefCFDI(n) = "" & r.Cells(colIdXML.Name).Value
            aRefPago(n) = iPago
        Next
        If aMov.Length = 0 Then
            MsgBox("La póliza no tiene movimientos", MsgBoxStyle.Critical, Me.Text)
            Return True
        End If

        Dim lId As Long = If(iEstado = ACE_ESTADO.MODIFICAR, IdPolizaAct, ACE_NuevoRegistro)
        Dim fRegistro As Date = Now
        ' An existing póliza keeps its original FechaRegistro from the loaded table. A new one, or
        ' one missing from the table, gets the current time.
        If lId > 0 Then
            Dim rPol As DataRow = dsPol.Tables("Poliza").Rows.Find(lId)
            If rPol IsNot Nothing Then fRegistro = rPol("FechaRegistro")
        End If
        Dim pol As New modDef.Poliza(lId, lNum, sTipo, "NOR", dtFecha.Value.Date, txConceptoPoliza.Text, iPer, AP_Ejercicio, dtFecha.Value.Month,
                                     fRegistro, "-", IdUsuarioAct, 0, DateSerial(1900, 1, 1), "MXP", 1, False, "", 0)
        ' True here means the save failed. It is passed straight back, and boGuardado is left as
        ' it was.
        If pfrPol_GuardarCaptura(pol, aMov, aRefCFDI, aRefPago, iCFDI, aCFDIs, aPagos, iPagos, Me.Name) Then Return True

        ' With boGuardado True, the closing prompt is skipped even while the form stays in edit
        ' mode, as it does for cmdGuardar2.
        boGuardado = True
        If boConsulta Then
            iEstado = ACE_ESTADO.CONSULTA
            IdPolizaAct = pol.IdPoliza
            If boRecargar Then
                subCtrIni(True)
            Else
                subCargarDatos(0)
            End If
            boGuardado = False
        End If
        Return False
    End Function

    Private Sub subVerificarTotales(ByVal dDebe As Double, ByVal dHaber As Double)
        pfrPol_Totales(grdPoliza, colDebe.Name, colHaber.Name, txTot_Poliza1, txTot_Poliza2, txDiferencia1, txDiferencia2, lbDiferencia, dDebe, dHaber)
    End Sub

    Private Sub frmPol_Cons_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        pfrPol_Acomodar(Me, panPol_Datos, panPol_Opc, panPol_Grd, grdPoliza, panPol_Totales)
        ' Calling the width handler for colDebe realigns the total boxes under their columns after
        ' the panels are rearranged.
        grdPoliza_ColumnWidthChanged(grdPoliza, New DataGridViewColumnEventArgs(colDebe))
    End Sub

End Class

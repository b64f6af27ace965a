Option Strict Off
Option Explicit On

Partial Class frmOpT_Exporta

    ''' <summary>
    ''' Loads the DIOT summary of the period: grdOpT shows the accounts reported one by one
    ''' (Individual) plus the pooled rows, grdOpTMenores the accounts under dImporteMax without fuel,
    ''' whose "Individual" mark the user may change. The monthly totals are brought up to date from
    ''' the pólizas first (pfrSAT_OpTerceros_Crea, pfrSAT_OpTercerosAcumMenores_Crea). Returns True
    ''' on failure.
    ''' </summary>
    Private Function subCargarDatos(boInicio As Boolean) As Boolean
        ' Any runtime error jumps to Err_Carga, which reports it and returns True.
        On Error GoTo Err_Carga
        boPendiente = False
        boEnProceso = True
        Dim iAño As Integer = modDef.AP_Ejercicio
        If boInicio Then
            dtPeriodo.MinDate = DateSerial(iAño, 1, 1)
            dtPeriodo.MaxDate = DateSerial(iAño, 12, 31)
            pfrEM_Periodo()
            iPeriodo = AP_Ejercicio_Periodo
            dtPeriodo.Value = DateSerial(iAño, AP_Ejercicio_Periodo, 1)
            pfaCB_Periodo(cbPeriodo, iAño, 5)
            iCB_Periodo = AP_Ejercicio_Periodo
            cbPeriodo.SelectedValue = iCB_Periodo
            ' Only "S" lets the cbPeriodo codes drive the months. Otherwise the dtPeriodo month
            ' (iPeriodo) is used.
            boCB_Periodo = pfrEM_Config("OpT_LPer") = "S"
        End If

        ' Months of the period: 1-12 month, 21-32 bimester, 41-52 quarter, 61-72 semester, else year.
        Dim iMesIni As Integer = iPeriodo, iMesFin As Integer = iPeriodo
        If boCB_Periodo Then
            ' For example, code 22 gives months 2 and 3, code 61 gives months 1 to 6, and an
            ' unlisted code gives the whole year.
            Select Case iCB_Periodo
                Case 1 To 12 : iMesIni = iCB_Periodo : iMesFin = iCB_Periodo
                Case 21 To 32 : iMesIni = iCB_Periodo - 20 : iMesFin = iMesIni + 1
                Case 41 To 52 : iMesIni = iCB_Periodo - 40 : iMesFin = iMesIni + 2
                Case 61 To 72 : iMesIni = iCB_Periodo - 60 : iMesFin = iMesIni + 5
                Case Else : iMesIni = 1 : iMesFin = 12
            End Select
        End If

        ' True means failure. On the first load the flag stays set while the form closes, and on a
        ' reload it is cleared.
        If pfrSAT_OpTerceros_Crea() Then boEnProceso = boInicio : Return True
        ' Starts at 0 and is passed to each monthly call. This method does not read it again.
        Dim dImporte As Double = 0
        For iMes As Integer = iMesIni To iMesFin
            If pfrSAT_OpTercerosAcumMenores_Crea(iMes, dImporte) Then boEnProceso = boInicio : Return True
        Next

        ' Both grids share this filter: months iMesIni to iMesFin, with only rows whose Verificado
        ' is -1.
        Dim sMeses As String = "SAT_Operaciones_Terceros_Acum.Mes >= " & iMesIni & " AND SAT_Operaciones_Terceros_Acum.Mes <= " & iMesFin &
                               " AND SAT_Operaciones_Terceros_Acum.Verificado = -1"
        Dim dsOpT As New DataSet, dsMenores As New DataSet
        ' The main grid takes rows marked Individual. The second set takes non-fuel accounts below
        ' dImporteMax whether marked or not, so a small marked account appears in both grids.
        If pfrSAT_OpTerceros_Exporta_DataSet(dsOpT, sMeses & " AND SAT_Operaciones_Terceros_Acum.Individual = -1") Then boEnProceso = boInicio : Return True
        If pfrSAT_OpTerceros_Exporta_DataSet(dsMenores, sMeses & " AND SAT_Operaciones_Terceros_Acum.IdCta > 0 AND SAT_Operaciones_Terceros_Acum.EsCombustible = 0 AND SAT_Operaciones_Terceros_Acum.ImporteSIVA < " & dImporteMax) Then boEnProceso = boInicio : Return True

        For Each grd As DataGridView In {grdOpT, grdOpTMenores}
            grd.DataSource = If(grd Is grdOpT, dsOpT, dsMenores).Tables("SAT_Operaciones_Terceros_Acum")
            grd.AllowUserToAddRows = False
            grd.AllowUserToDeleteRows = False
            ' grdOpT is fully read-only. In grdOpTMenores every column except Individual is
            ' locked, so that mark is the only edit.
            grd.ReadOnly = grd Is grdOpT
            grd.RowsDefaultCellStyle.BackColor = Color.LightCyan
            grd.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
            For Each oCol As DataGridViewColumn In grd.Columns
                If grd Is grdOpTMenores Then oCol.ReadOnly = oCol.Name <> "Individual"
                Select Case oCol.Name
                    Case "IdMovOpTA", "IdCta", "IdTipoProv", "IdTipoOp", "Pais_IVA", "Verificado" : oCol.Visible = False
                    ' The Individual column is shown only in the minor-accounts grid, where it can
                    ' be changed.
                    Case "Individual" : oCol.Visible = grd Is grdOpTMenores
                    Case "NumCta" : oCol.HeaderText = "Cuenta"
                    Case "NomCta" : oCol.HeaderText = "Nombre de la Cuenta" : oCol.Width = 220
                    Case "Nombre" : oCol.HeaderText = "Tipo de Tercero"
                    Case "Operacion" : oCol.HeaderText = "Tipo de Operación"
                    ' These text and key columns keep the default format. Every other column,
                    ' including any new one, is formatted as a right-aligned amount.
                    Case "Mes", "RFC", "IdFiscal", "Pais", "EsCombustible"
                    Case Else
                        oCol.DefaultCellStyle.Format = "#,##0.00"
                        oCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
            Next
        Next

        subVerificarEstado()
        boEnProceso = False
        Return False

Err_Carga:
        MsgBox("Error al cargar los datos del Resumen de Operaciones con Terceros" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        boEnProceso = False
        Return True
    End Function

End Class

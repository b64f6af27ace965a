Option Strict Off
Option Explicit On

Partial Class frmINV_Deduccion

    ''' <summary>
    ''' Loads the depreciation of the active investments for the chosen period (month from
    ''' dtPeriodo, or bimester/quarter/semester/year from cbPeriodo) into grdINV. Returns True on
    ''' failure (the form then closes). With boInicio it also sets up the period controls and the
    ''' saved options (INV_Dd_LP, INV_Dd_MU).
    ''' </summary>
    Private Function subCargarDatos(boInicio As Boolean) As Boolean
        ' Any runtime error jumps to Err_Carga, which shows the error number and returns True.
        On Error GoTo Err_Carga
        boPendiente = False
        ' The flag stays set while the controls are being filled, so handlers that test it ignore
        ' the changes made here.
        boEnProceso = True
        Dim iAño As Integer = AP_Ejercicio
        If boInicio Then
            dtPeriodo.MinDate = DateSerial(iAño, 1, 1)
            dtPeriodo.MaxDate = DateSerial(iAño, 12, 31)
            pfrEM_Periodo()
            ' iPeriodo starts at the company's current period and picks the month whenever
            ' boCB_Periodo is False.
            iPeriodo = AP_Ejercicio_Periodo
            dtPeriodo.Value = DateSerial(iAño, AP_Ejercicio_Periodo, 1)
            pfaCB_Periodo(cbPeriodo, iAño, 5)
            iCB_Periodo = AP_Ejercicio_Periodo
            cbPeriodo.SelectedValue = iCB_Periodo
            ' Only "S" makes cbPeriodo and its period codes drive the months; any other value
            ' leaves the dtPeriodo month in charge.
            boCB_Periodo = pfrEM_Config("INV_Dd_LP") = "S"
            ' Any value other than "N", including an empty setting, leaves the multi-póliza option
            ' checked.
            chkMultiPoliza.Checked = pfrEM_Config("INV_Dd_MU") <> "N"
        End If

        ' First and last month of the period: 1-12 month, 21-32 bimester, 41-52 quarter,
        ' 61-72 semester, otherwise the whole year.
        Dim iMesIni As Integer = iPeriodo, iMesFin As Integer = iPeriodo
        ' For example, code 42 gives months 2 to 4 and code 61 gives months 1 to 6.
        If boCB_Periodo Then
            Select Case iCB_Periodo
                Case 1 To 12 : iMesIni = iCB_Periodo : iMesFin = iCB_Periodo
                Case 21 To 32 : iMesIni = iCB_Periodo - 20 : iMesFin = iMesIni + 1
                Case 41 To 52 : iMesIni = iCB_Periodo - 40 : iMesFin = iMesIni + 2
                Case 61 To 72 : iMesIni = iCB_Periodo - 60 : iMesFin = iMesIni + 5
                Case Else : iMesIni = 1 : iMesFin = 12
            End Select
        End If
        ' iPerDatos is the last month of the range, capped at 12. Code 72 would give months 12 to
        ' 17, so the cap yields 12. This month is used to look up existing pólizas and to propose
        ' the next number.
        iPerDatos = Math.Min(iMesFin, 12)

        Dim dsINV As New DataSet
        ' On a failed first load the flag stays True while the form closes. On a reload it is
        ' cleared, so the controls keep responding.
        If pfrINV_DataSet(dsINV, "Inversiones.IdMovInv > 0", True) Then boEnProceso = boInicio : Return True

        Dim dt As New DataTable("Deduccion")
        dt.Columns.Add("IdINV", GetType(Long))
        dt.Columns.Add("Poliza", GetType(Boolean))
        dt.Columns.Add("Concepto", GetType(String))
        dt.Columns.Add("fCompra", GetType(Date))
        dt.Columns.Add("vCompra", GetType(Double))
        dt.Columns.Add("IdCtaActivo", GetType(Long))
        dt.Columns.Add("CtaActivo", GetType(String))
        dt.Columns.Add("IdCtaGasto", GetType(Long))
        dt.Columns.Add("CtaGasto", GetType(String))
        dt.Columns.Add("FactorAnual", GetType(Double))
        dt.Columns.Add("MesesUso", GetType(Integer))
        dt.Columns.Add("DepreciaAcumulada", GetType(Double))
        dt.Columns.Add("fEnajenacion", GetType(Date))
        dt.Columns.Add("Exportar", GetType(Boolean))

        For Each dr As DataRow In dsINV.Tables("Inversiones").Rows
            Dim fCompra As Date = dr("fCompra")
            ' An investment that was not sold, or has no disposal date, gets 1/1/1900, which
            ' fnMesesUso treats as "no disposal".
            Dim fEnajenada As Date = If(CBool(dr("Enajenada")) AndAlso Not IsDBNull(dr("fEnajenada")), CDate(dr("fEnajenada")), #1/1/1900#)
            Dim boInmediata As Boolean = Not IsDBNull(dr("DeduccionInmediata")) AndAlso CBool(dr("DeduccionInmediata"))
            ' dFactor is a fraction shown with the "0 %" format, so 0.10 appears as 10 %.
            Dim dFactor As Double = If(boInmediata, dr("porcDeduccionInmediata"), dr("DepreciacionAnual"))
            ' Example: vCompra 120,000 at 0.10 with 3 months of use gives 120000 × 0.10 / 12 × 3 =
            ' 3,000.00. An immediate deduction at 0.10 in its purchase month gives 12,000.00.
            Dim iMeses As Integer = fnMesesUso(fCompra, fEnajenada, dFactor, boInmediata, iAño, iMesIni, iMesFin)
            ' Immediate deduction takes the whole percentage in its month; otherwise 1/12 of the
            ' annual rate per month of use.
            Dim dImporte As Double = Math.Round(CDbl(dr("vCompra")) * dFactor / If(boInmediata, 1, 12) * iMeses, 2)
            Dim sCtaAct As String = If(IsDBNull(dr("NumCta_Act")), "", dr("NumCta_Act") & " " & dr("NomCta_Act"))
            Dim sCtaGas As String = If(IsDBNull(dr("NumCta_Gas")), "", dr("NumCta_Gas") & " " & dr("NomCta_Gas"))
            ' True when a DIA póliza of origin INV already exists for this investment in
            ' iPerDatos. The value goes into the hidden Exportar column.
            Dim boExiste As Boolean = pfrPol_Existe("DIA", "INV", iPerDatos, dr("IdMovInv"))
            ' Poliza starts checked only when no póliza exists yet, there is at least one month of
            ' use and both accounts are present. Missing account ids are stored as 0.
            dt.Rows.Add(dr("IdMovInv"), Not boExiste And iMeses > 0 And sCtaAct <> "" And sCtaGas <> "", dr("Concepto"), fCompra, dr("vCompra"),
                        If(IsDBNull(dr("IdCtaAct")), 0, dr("IdCtaAct")), sCtaAct, If(IsDBNull(dr("IdCtaGas")), 0, dr("IdCtaGas")), sCtaGas,
                        dFactor, iMeses, dImporte, fEnajenada, boExiste)
        Next

        grdINV.DataSource = dt
        grdINV.ReadOnly = False
        grdINV.AllowUserToAddRows = False
        grdINV.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdINV.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdINV.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
        For Each oCol As DataGridViewColumn In grdINV.Columns
            ' Every column except Poliza is read-only, so the user can only tick or untick
            ' movements.
            oCol.ReadOnly = oCol.Name <> "Poliza"
            Select Case oCol.Name
                Case "IdINV", "IdCtaActivo", "IdCtaGasto", "Exportar" : oCol.Visible = False
                Case "Poliza" : oCol.HeaderText = "Póliza" : oCol.Width = 50
                Case "Concepto" : oCol.Width = 250
                Case "fCompra" : oCol.HeaderText = "Fecha de Compra" : oCol.DefaultCellStyle.Format = "dd-MMM-yyyy"
                Case "vCompra" : oCol.HeaderText = "Valor de Compra" : oCol.DefaultCellStyle.Format = "#,##0.00" : oCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "CtaActivo" : oCol.HeaderText = "Cuenta del Activo" : oCol.Width = 200
                Case "CtaGasto" : oCol.HeaderText = "Cuenta del Gasto" : oCol.Width = 200
                Case "FactorAnual" : oCol.HeaderText = "Factor Anual" : oCol.DefaultCellStyle.Format = "0 %"
                Case "MesesUso" : oCol.HeaderText = "Meses de Uso"
                Case "DepreciaAcumulada" : oCol.HeaderText = "Deducción del Período" : oCol.DefaultCellStyle.Format = "#,##0.00" : oCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "fEnajenacion" : oCol.HeaderText = "Fecha de Enajenación" : oCol.DefaultCellStyle.Format = "dd-MMM-yyyy"
            End Select
        Next

        ' A reload always proposes a fresh DIA number for iPerDatos. The first load does so only
        ' when the box is still empty.
        If Not boInicio Or txNumPoliza.Text = "" Then txNumPoliza.Text = Format(pfrPol_Numero("DIA", iPerDatos), "#,##0")
        subVerificarEstado()
        boEnProceso = False
        Return False

Err_Carga:
        MsgBox("Error al cargar los datos de la Deducción de Inversiones" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        boEnProceso = False
        Return True
    End Function

    ''' <summary>
    ''' Full months of use of an asset inside months iMesIni..iMesFin of iAño. Use starts the month
    ''' after the purchase and ends the month before the disposal (fEnajenada after 1900); the
    ''' months since purchase stop once 12 / dFactor months (fully deducted) are reached. An
    ''' immediate deduction counts only its purchase month.
    ''' </summary>
    Friend Shared Function fnMesesUso(fCompra As Date, fEnajenada As Date, dFactor As Double, boInmediata As Boolean,
                                      iAño As Integer, iMesIni As Integer, iMesFin As Integer) As Integer
        Dim iMeses As Integer = 0
        For iMes As Integer = iMesIni To iMesFin
            Dim fInicio As Date = DateSerial(iAño, iMes, 1)
            If boInmediata Then
                ' An immediate deduction counts 1 only when its purchase month lies in the range.
                ' A range without that month yields 0.
                If fCompra.Year = iAño And fCompra.Month = iMes Then iMeses += 1
                Continue For
            End If
            ' Months elapsed since the purchase month. A purchase on 15 March counted in April
            ' gives 1, so the purchase month itself (0) is never counted.
            Dim iTranscurridos As Integer = (iAño - fCompra.Year) * 12 + iMes - fCompra.Month
            If iTranscurridos < 1 Then Continue For
            ' With dFactor 0.10 the limit is 12 / 0.10 = 120, so elapsed months 1 to 120 count.
            ' The tiny subtraction keeps a quotient such as 120.0000001 from rounding up to 121. A
            ' factor of 0 disables the limit.
            If dFactor > 0 AndAlso iTranscurridos > Math.Ceiling(12 / dFactor - 0.000001) Then Continue For
            ' A month counts only when the disposal falls on or after the 1st of the next month.
            ' With a sale on 10 June, May counts (1 June ≤ 10 June) but June does not (1 July > 10
            ' June).
            If fEnajenada > #1/1/1900# AndAlso fInicio.AddMonths(1) > fEnajenada Then Continue For
            iMeses += 1
        Next
        Return iMeses
    End Function

End Class

' Loads the CFDIs of one accounting period into the grdCFDIs grid and prepares the form for
' loading them into a póliza. On the first call (boInicio) it reads the request left in gsTexto,
' which fixes the póliza type, the period and the mode, and it sets the filter checkboxes to
' match. On later calls it rebuilds the filters from those checkboxes instead. It then fills the
' shared arrays aCFDI and aEstadoCFDI through pfrCFDIs_Datos_RFCs and pfrCFDIs_Datos, binds
' account catalogs from dsEMA_CC and dsCtaClienteProv, and writes each grid row with its load
' flag, state text and suggested associated account. Form-level flags such as boEnProceso,
' boDiarioVentas and boSoloGastos carry state from one call to the next.
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports PdfSharp.Pdf.AcroForms

Partial Public Class frmCFDI_CargarDatos_Poliza
    Inherits Form

    ''' <summary>
    ''' Returns True on every early exit: when gsTexto is not addressed to this form, or when a data
    ''' helper returns True. Each of those exits first calls subQuitarActualizar(True). A full run
    ''' reaches the final Exit Function without assigning the result, so it returns the default
    ''' False. boVerifCatalogo forces the account catalog to be rebuilt even when boInicio is False.
    ''' </summary>
    Private Function subCargarDatos(ByVal boInicio As Boolean, boVerifCatalogo As Boolean) As Boolean
        ' Any runtime error jumps to ErrorProc, which shows a message and then resumes at the
        ' statement after the one that failed, so the load keeps going past a bad row or lookup.
        On Error GoTo ErrorProc

        ' Set for the whole load and reset to False only at the normal end; every early exit
        ' leaves it True.
        boEnProceso = True

        Dim sRFC_Empresa As String = pfrEM_Campo("RFC")
        ' Dashes are removed so the company RFC can be compared with CFDI RFCs that have been
        ' stripped the same way, as in the emisor check inside the row loop.
        sRFC_Empresa = CS_QuitarGuiones(sRFC_Empresa)

        ' The exercise is used as the year when the month range is built, so it must be a valid
        ' year for New Date.
        Dim IdEjercicio As Long = AP_Ejercicio
        Dim dsTemporal As DataSet = New DataSet() '11-Dic-2018
        Dim TypeDecimal As Type = Nothing '31-Ene-2019
        ' These configuration values are read once per load and then steer the fallback account
        ' search in the row loop.
        Dim boEM_Imp_PGe As Boolean = pfrEM_Config("EM_Imp_PGe") = "Nom" '31-Ene-2019
        Dim boEM_PV_Cost As Boolean = pfrEM_Config("EM_PV_Cost") = "Cost" '31-Ene-2019
        boSoloIngresoEgreso = pfrEM_Config("EM_Imp_DIA") = "NDia"

        ' Holds client and supplier accounts that carry an RFC; it is filled only when the
        ' associated-account columns are in use and is searched first for each row.
        Dim dsCtaClienteProv As New DataSet '31-Ene-2019

        ' The label is shown and the grid hidden before the slow data load. DoEvents and Refresh
        ' let that change paint before the work starts.
        lbActualizando.Text = "Actualizando"
        lbActualizando.ForeColor = Color.Blue
        lbActualizando.Visible = True
        grdCFDIs.Visible = False

        tmr1.Enabled = True

        Application.DoEvents()
        Refresh()

        Dim aValores() As String '11-Dic-2018
        Dim iNumColumns As Integer
        Dim aCtasAsoc As ArrayList
        Dim boUsarNumCliente As Boolean
        Dim iFiltroTipoMov As Integer
        Dim boEmisorRFC As Boolean
        Dim iNumF As Double

        Dim aValor() As String
        Dim sTipoPolizaStr As String
        Dim sNewPeriodo As String
        Dim toltipDatos As ToolTip
        Dim sFiltro As String
        Dim lDatoLng As Long

        panConfig.Visible = False

        ' First call only: the form is configured from the request text and the company
        ' configuration, and the filter checkboxes are set from the resulting numeric filters.
        If boInicio Then
            boSoloGastos = True
            boDiarioVentas = False

            boMovFormaPago = pfrEM_Config("EM_Imp_MFP") = "Si"

            panTipoCDFI.Visible = False
            panTipoCDFI.Top = panPoliza.Top + cbTipoDocs.Top + cbTipoDocs.Height '25-Ene-2019
            panTipoCDFI.Left = 10 '25-Ene-2019
            If pfrEM_Config("EM_Imp_Sel") = "Si" Then '28-Ene-2019
                cmdSelecc_10.Visible = True
                cmdSelecc_5.Visible = True
                cmdSelecc_QuitarRestantes.Visible = True
            End If

            chkVerFechaCFDI.Checked = pfrEM_Config("CDFI_Fecha") = "Si" '05-Abr-2019

            ' gsTexto must begin with this form's Name. Otherwise the request belongs to something
            ' else, and the load ends returning True.
            If Mid(gsTexto, 1, Name.Length) <> Name Then
                subQuitarActualizar(True)
                subCargarDatos = True
                Exit Function
            End If

            ' Fields are separated by "||". Item 1 is the póliza type text, item 2 the period,
            ' item 3 the mode ("SoloCFDI", "CFDIsSelec" or other) and item 4, in selection mode, a
            ' "|"-separated UUID list. Missing items raise an error that ErrorProc reports.
            aValor = Split(gsTexto, "||")
            sTipoPolizaStr = aValor(1)
            sTipoPoliza = pfrEM_TipoPolizaStr2(sTipoPolizaStr)

            ' Cleared so that a later call does not take the same request again.
            gsTexto = ""

            txTipoPoliza.ReadOnly = True
            txTipoPoliza.BackColor = Color.AliceBlue
            txTipoPoliza.Text = sTipoPolizaStr

            chkTipoCdfiPagos3.Checked = sTipoPoliza = "DIA" '21-Mar-2019

            boSoloCFDI = aValor(3) = "SoloCFDI" '26-dic-2022
            '------------------------------------------------------------------------------
            '                      Seleccionar el Periodo
            '------------------------------------------------------------------------------

            sFiltroEspecial = ""
            ' The period text is converted implicitly and clamped to 1..12, so "0" becomes 1 and
            ' "15" becomes 12. Text that is not a number raises an error that goes to ErrorProc.
            iCB_Periodo = aValor(2)
            If iCB_Periodo > 12 Then '06-Oct-2019
                iCB_Periodo = 12
            ElseIf iCB_Periodo < 1 Then
                iCB_Periodo = 1
            End If

            ' In selection mode, the UUID list is put verbatim into an In() clause with each "|"
            ' turned into ", ", so its items must already be written as the query expects. The
            ' period becomes 189. That value later skips the month range and is the only case in
            ' which sFiltroEspecial reaches pfrCFDIs_Datos.
            If aValor(3) = "CFDIsSelec" Then '28-Ene-2019
                sFiltroEspecial = "CFDIs.UUID_CFDI In(" & Replace(aValor(4), "|", ", ", 1, -1, CompareMethod.Text) & ")"
                pfaCB_Periodo(cbPeriodo, IdEjercicio, 89)
                iCB_Periodo = 189
            Else
                pfaCB_Periodo(cbPeriodo, IdEjercicio, 4)
            End If
            ' Set only after pfaCB_Periodo has loaded the combo, so the value can match one of its
            ' items.
            cbPeriodo.SelectedValue = iCB_Periodo

            toltipDatos = New ToolTip
            toltipDatos.AutoPopDelay = 5000
            toltipDatos.InitialDelay = 1000
            toltipDatos.ReshowDelay = 500
            toltipDatos.ShowAlways = True
            toltipDatos.SetToolTip(chkMostarTodos, "Mostrar todos los CFDIs incluyendo los cancelados")

            sMostrarRFC = ""

            cmdXML.Enabled = True
            ' The two associated-account checkboxes appear only for types other than ING and EGR,
            ' or when boSoloIngresoEgreso is set, and never in SoloCFDI mode. The grid account
            ' columns use the same rule.
            chkCtaAsoc1.Text = If(sTipoPoliza = "ING" Or boDiarioVentas, "Mostrar solo Ingresos", "Mostrar solo Gastos") '16-Nov-2018
            chkCtaAsoc1.Visible = ((sTipoPoliza <> "ING" And sTipoPoliza <> "EGR") Or boSoloIngresoEgreso) And Not boSoloCFDI '16-Nov-2018
            chkCtaAsoc2.Visible = ((sTipoPoliza <> "ING" And sTipoPoliza <> "EGR") Or boSoloIngresoEgreso) And Not boSoloCFDI '16-Nov-2018
            '26-dic-2022
            cmdGuardar.Visible = boSoloCFDI
            cmdXML.Enabled = Not boSoloCFDI '06-Oct-2019
            cmdXML.Visible = Not boSoloCFDI '06-Oct-2019

            ' The bank/cash account selector is used only outside SoloCFDI mode and outside DIA;
            ' the catalog load below follows the same condition.
            cbBancoAsoc.Enabled = Not boSoloCFDI And sTipoPoliza <> "DIA" '26-dic-2022
            cbBancoAsoc.Visible = Not boSoloCFDI And sTipoPoliza <> "DIA" '26-dic-2022
            lbBancoAsoc.Visible = Not boSoloCFDI And sTipoPoliza <> "DIA" '26-dic-2022

            cbTipoDocs.Enabled = False '06-Oct-2019
            cbTipoDocs.Visible = False '06-Oct-2019
            txTipoDocs.Visible = True '06-Oct-2019
            cmdTipoDocs.Visible = True '06-Oct-2019

            chkCtaAsoc1.Enabled = True '24-Jul-2019
            chkCtaAsoc2.Enabled = True '24-Jul-2019

            chkActualizaCtaGastos.Visible = sTipoPoliza = "DIA" Or boSoloIngresoEgreso '03-may-2021

            ' ING works on emitted CFDIs (iTipoDoc 0) and shows the receptor. EGR, DIA and any
            ' other type work on received CFDIs (iTipoDoc 1) and show the emisor. ING and EGR
            ' include payment CFDIs as well as income CFDIs.
            If sTipoPoliza = "ING" Then
                chkVerEmisor.Checked = False
                chkVerReceptor.Checked = True

                iTipoDoc = 0
                iTipoCfdi = (TipoCFDI.Ingresos Or TipoCFDI.Pagos)
                iMetodoPago = 1
            ElseIf sTipoPoliza = "EGR" Then
                chkVerEmisor.Checked = True
                chkVerReceptor.Checked = False

                iTipoDoc = 1
                iTipoCfdi = (TipoCFDI.Ingresos Or TipoCFDI.Pagos)
                iMetodoPago = 1
            ElseIf sTipoPoliza = "DIA" Then
                chkVerEmisor.Checked = True
                chkVerReceptor.Checked = False

                iTipoDoc = 1
                iTipoCfdi = (TipoCFDI.Ingresos)
                iMetodoPago = 0      'Todos
            Else
                iTipoDoc = 1
                iTipoCfdi = (TipoCFDI.Ingresos)
                iMetodoPago = 0      'Todos

                cmdXML.Enabled = False
                cbTipoDocs.Enabled = False '06-Oct-2019
                cbTipoDocs.Visible = False '06-Oct-2019
                txTipoDocs.Visible = True '06-Oct-2019
            End If

            ' Overrides whatever the branch above chose, so every first load starts with all
            ' payment methods.
            iMetodoPago = 0

            ' The checkboxes mirror the numeric filters; each CFDI-type box is checked when its
            ' bit is present in iTipoCfdi.
            chkTipoCdfiEmitido.Checked = (iTipoDoc = 0)
            chkTipoCdfiRecibido.Checked = (iTipoDoc = 1)

            chkTipoCdfiTodos.Checked = (iTipoCfdi = TipoCFDI.Todos)

            chkTipoCdfiIngresos.Checked = (iTipoCfdi And TipoCFDI.Ingresos) <> 0
            chkTipoCdfiEgresos.Checked = (iTipoCfdi And TipoCFDI.Egresos) <> 0
            chkTipoCdfiPagos.Checked = (iTipoCfdi And TipoCFDI.Pagos) <> 0
            chkTipoCdfiPagos2.Checked = (iTipoCfdi And TipoCFDI.PagosCfdiOriginal) <> 0
            chkTipoCdfiNomina.Checked = (iTipoCfdi And TipoCFDI.Nómina) <> 0
            chkTipoCdfiTraslados.Checked = (iTipoCfdi And TipoCFDI.Traslados) <> 0

            chkMetodoPagoTodos.Checked = (iMetodoPago = 0)
            chkMetodoPagoPue.Checked = (iMetodoPago = 1)
            chkMetodoPagoPpd.Checked = (iMetodoPago = 2)

            ' Only afectable accounts marked BAN.A or CAJ.A are offered as the associated bank. A
            ' True result from pfrCC_DataSet4 aborts the load.
            sFiltro = "Catalogo_Cuentas.Afectable = True AND (Catalogo_Cuentas.CtaEspecial = 'BAN.A' OR Catalogo_Cuentas.CtaEspecial = 'CAJ.A')"
            If Not boSoloCFDI And sTipoPoliza <> "DIA" Then '26-dic-2022
                If pfrCC_DataSet4(dsEMA_CC, sFiltro, True, False) Then
                    subQuitarActualizar(True)
                    subCargarDatos = True
                    Exit Function
                End If
                cbBancoAsoc.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")
                cbBancoAsoc.DisplayMember = "NomCta"
                cbBancoAsoc.ValueMember = "IdCta"
                dsEMA_CC.Dispose()

                ' The company's default bank account is preselected only when it is a positive id.
                lDatoLng = pfrEM_Campo("IdCta_Banco")
                If lDatoLng > 0 Then cbBancoAsoc.SelectedValue = lDatoLng
            End If

            ' Both selection buttons are aligned 10 pixels from the right edge of panPoliza.
            cmdSelecc_Quitar.Left = panPoliza.Width - cmdSelecc_Quitar.Width - 10
            cmdSelecc_Todos.Left = cmdSelecc_Quitar.Left

            txTipoDocs.ReadOnly = True
            txTipoDocs.BackColor = Color.AliceBlue

            chkCtaAsoc1.Checked = True
            chkCtaAsoc2.Checked = False

            '06-Mar-2019

            sFiltro = "xx"
            ' sFiltro starts as "xx" so that it matches neither "AT" nor "SA" when the option is
            ' off. With the option on, a configured "AT" checks only the total box, "SA" checks
            ' neither, and any other value checks only the payment-method box.
            If boMovFormaPago Then
                sFiltro = pfrEM_Config("EM_ImpMFPo")
            End If

            chkAcumuladoMetodoPago.Visible = boMovFormaPago
            chkAcumuladoMetodoPago.Checked = boMovFormaPago And sFiltro <> "AT" And sFiltro <> "SA"
            chkAcumuladoTotal.Visible = boMovFormaPago
            chkAcumuladoTotal.Checked = boMovFormaPago And sFiltro = "AT"

        Else
            ' Later calls: the filters are rebuilt from the current checkboxes, so what the user
            ' toggled is what gets loaded.
            iTipoDoc = If(chkTipoCdfiEmitido.Checked, 0, 1)

            iTipoCfdi = TipoCFDI.Todos
            If Not chkTipoCdfiTodos.Checked Then
                If chkTipoCdfiIngresos.Checked Then iTipoCfdi = iTipoCfdi Or TipoCFDI.Ingresos
                If chkTipoCdfiEgresos.Checked Then iTipoCfdi = iTipoCfdi Or TipoCFDI.Egresos
                If chkTipoCdfiPagos.Checked Then iTipoCfdi = iTipoCfdi Or TipoCFDI.Pagos
                If chkTipoCdfiPagos2.Checked Then iTipoCfdi = iTipoCfdi Or TipoCFDI.PagosCfdiOriginal
                If chkTipoCdfiNomina.Checked Then iTipoCfdi = iTipoCfdi Or TipoCFDI.Nómina
                If chkTipoCdfiTraslados.Checked Then iTipoCfdi = iTipoCfdi Or TipoCFDI.Traslados
            End If

            ' If none of the three boxes is checked, iMetodoPago keeps its value from the previous
            ' load.
            If chkMetodoPagoTodos.Checked Then
                iMetodoPago = 0
            ElseIf chkMetodoPagoPue.Checked Then
                iMetodoPago = 1
            ElseIf chkMetodoPagoPpd.Checked Then
                iMetodoPago = 2
            End If

            ' The catalog is marked for reload when diary-sales mode is about to change. This line
            ' compares the old boDiarioVentas with the new condition (DIA, emitted, Ingresos bit
            ' set), so it must run before the next line overwrites the flag. For example,
            ' switching a DIA póliza from received to emitted Ingresos turns the flag from False
            ' to True and forces a reload.
            boVerifCatalogo = boVerifCatalogo Or Not (boDiarioVentas = (((sTipoPoliza = "DIA") And (iTipoDoc = 0)) And (iTipoCfdi And TipoCFDI.Ingresos)))
            boDiarioVentas = ((sTipoPoliza = "DIA") And (iTipoDoc = 0)) And (iTipoCfdi And TipoCFDI.Ingresos)

        End If
        Application.DoEvents()
        ' Builds the read-only summary of the filters. For example, emitted with Ingresos and
        ' Pagos checked and PUE selected gives the emitted text + " de Ingresos, Pagos con " + the
        ' PUE text. Substring removes the trailing ", ".
        Dim sTipoDocs As String = ""
        If iTipoDoc = 0 Then
            sTipoDocs = chkTipoCdfiEmitido.Text
        Else
            sTipoDocs = chkTipoCdfiRecibido.Text
        End If
        If iTipoCfdi <> 0 Then
            sTipoDocs &= " de "
            If chkTipoCdfiIngresos.Checked Then sTipoDocs &= "Ingresos, "
            If chkTipoCdfiEgresos.Checked Then sTipoDocs &= "Egresos, "
            If chkTipoCdfiPagos.Checked Then sTipoDocs &= "Pagos, "
            If chkTipoCdfiPagos2.Checked Then sTipoDocs &= "Pagos con CFDIs pagados, "
            If chkTipoCdfiNomina.Checked Then sTipoDocs &= "Nómina, "
            If chkTipoCdfiTraslados.Checked Then sTipoDocs &= "Traslados, "
            sTipoDocs = sTipoDocs.Substring(0, sTipoDocs.Length - 2)
        End If

        If iMetodoPago <> 0 Then
            If chkMetodoPagoPue.Checked Then sTipoDocs &= " con " & chkMetodoPagoPue.Text
            If chkMetodoPagoPpd.Checked Then sTipoDocs &= " con " & chkMetodoPagoPpd.Text
        End If
        txTipoDocs.Text = sTipoDocs
        ' The third payment option is offered only while the second one is checked.
        chkTipoCdfiPagos3.Visible = chkTipoCdfiPagos2.Checked '20-Mar-2019

        If boDiarioVentas And chkCtaAsoc1.Text <> "Cuenta de Ingresos asociada" Then
            chkCtaAsoc1.Text = "Cuenta de Ingresos asociada"
        End If

        ' Clearing the rows here means a failed load later on leaves the grid empty rather than
        ' showing stale rows.
        With grdCFDIs
            .DefaultCellStyle.NullValue = "-"

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True

            .ReadOnly = False

            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None

            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False

            .RowHeadersDefaultCellStyle.SelectionBackColor = System.Drawing.Color.Empty
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .RowsDefaultCellStyle.BackColor = Color.LightCyan
            .AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

            .Rows.Clear()
        End With
        colNumCtaAsoc.Visible = ((sTipoPoliza <> "ING" And sTipoPoliza <> "EGR") Or boSoloIngresoEgreso) And Not boSoloCFDI '16-Nov-2018
        colNomCtaAsoc.Visible = ((sTipoPoliza <> "ING" And sTipoPoliza <> "EGR") Or boSoloIngresoEgreso) And Not boSoloCFDI '16-Nov-2018

        Application.DoEvents()
        ' Only the two account columns and the load checkbox column stay editable; every other
        ' column is read-only.
        For iRenglon As Integer = 0 To grdCFDIs.Columns.Count - 1
            If grdCFDIs.Columns(iRenglon).Name <> colNumCtaAsoc.Name And grdCFDIs.Columns(iRenglon).Name <> colNomCtaAsoc.Name And grdCFDIs.Columns(iRenglon).Name <> colCargar.Name Then
                grdCFDIs.Columns(iRenglon).ReadOnly = True
            Else
                grdCFDIs.Columns(iRenglon).ReadOnly = False
            End If
        Next

        colEmisor.Visible = chkVerEmisor.Checked
        colEmisor_RFC.Visible = chkVerEmisor.Checked
        colReceptor.Visible = chkVerReceptor.Checked
        colReceptor_RFC.Visible = chkVerReceptor.Checked
        colFechaCFDI.Visible = chkVerFechaCFDI.Checked '05-Abr-2019

        colMonto.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        colFechaCFDI.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '15-May-2019

        ' aCFDI is reset to 16 fields by one row and grown by the data helper. As used below,
        ' field 0 is the CFDI type, 1 the UUID, 2/3 the emisor RFC and name, 4/5 the receptor RFC
        ' and name, 6 the amount, 7 the currency, 8 the exchange rate, 9 the date, 12/13 the parts
        ' of the invoice number and 14 the payment form code.
        ReDim aCFDI(0 To 15, 0)
        ReDim aEstadoCFDI(0)
        colNumFactura.Visible = boMovFormaPago '05-Mar-2019
        colMetodoPago.Visible = True

        ' The list always starts with the "all RFCs" entry. The selected RFC survives between
        ' loads unless it disappears from the new list, in which case it falls back to that first
        ' entry.
        Dim aRFCs() As String = {"--- Todos los RFC ---"}
        If sMostrarRFC = "" Then sMostrarRFC = aRFCs(0)
        ' Periods other than 102 and 189 span the whole month of the exercise year. Period 2 in a
        ' leap year, for example, runs from the 1st to the 29th through DaysInMonth. An
        ' out-of-range period reuses the previous start month.
        If iCB_Periodo <> 102 And iCB_Periodo <> 189 Then
            If iCB_Periodo < 1 Or iCB_Periodo > 12 Then iCB_Periodo = fInicio.Month
            fInicio = New Date(IdEjercicio, iCB_Periodo, 1)
            fTerminacion = New Date(IdEjercicio, iCB_Periodo, Date.DaysInMonth(IdEjercicio, iCB_Periodo))

            txFechaInicio.Text = pffFecha(fInicio, "FSL", True)
            txFechaTermino.Text = pffFecha(fTerminacion, "FSL", True)
        End If
        ' -1 means no filter by póliza, which is used when cancelled CFDIs are shown too.
        ' Otherwise DIA, EGR and ING map to 1, 2 and 3. The variable is reused later for layout
        ' positions.
        iFiltroTipoMov = -1
        If Not chkMostarTodos.Checked Then
            Select Case sTipoPoliza
                Case "DIA"
                    iFiltroTipoMov = 1
                Case "EGR"
                    iFiltroTipoMov = 2
                Case "ING"
                    iFiltroTipoMov = 3
            End Select
        End If

        aCtasAsoc = New ArrayList '16-Nov-2018
        ' Fills the RFC list for the combo and the RFCs that have associated accounts (aCtasAsoc);
        ' a True result aborts the load.
        If pfrCFDIs_Datos_RFCs(aRFCs, fInicio, fTerminacion, iFiltroTipoMov, iTipoDoc, iTipoCfdi, iMetodoPago, sRFC_Empresa, aCtasAsoc) Then '28-Ene-2019
            subQuitarActualizar(True)
            subCargarDatos = True
            Exit Function
        End If
        cbMostrarRFC.Items.Clear()
        cbMostrarRFC.Items.AddRange(aRFCs)
        If Not aRFCs.Contains(sMostrarRFC) Then sMostrarRFC = aRFCs(0)
        cbMostrarRFC.Text = sMostrarRFC
        cmdXML.Enabled = True
        ' Fills aCFDI, aEstadoCFDI and the row count for the range and filters. The UUID filter is
        ' passed only in selection mode (period 189).
        If pfrCFDIs_Datos(aCFDI, aEstadoCFDI, iCantCargaCFDI, fInicio, fTerminacion, iFiltroTipoMov, iTipoDoc, iTipoCfdi, iMetodoPago,
                          sRFC_Empresa, CS_QuitarGuiones(sMostrarRFC), If(iCB_Periodo = 189, sFiltroEspecial, ""), boMovFormaPago) Then '28-Ene-2019
            subQuitarActualizar(True)
            subCargarDatos = True
            Exit Function
        End If

        ' All rows are added at once, so grid row i always matches aCFDI column i and
        ' aEstadoCFDI(i).
        If iCantCargaCFDI > 0 Then grdCFDIs.Rows.Add(iCantCargaCFDI)

        Application.DoEvents()

        Dim sFiltroWhere As String
        Dim sFiltroCC As String
        Dim sFiltroAnadir As String
        Dim sRFCs As String
        ' Associated accounts are prepared only for the same póliza types that show the account
        ' columns. Because And binds tighter than Or, the test reads (not ING and not EGR) or
        ' boSoloIngresoEgreso.
        If (sTipoPoliza <> "ING" And sTipoPoliza <> "EGR" Or boSoloIngresoEgreso) And Not boSoloCFDI Then '26-dic-2022

            sFiltroWhere = ""
            ' The catalog is rebuilt only on the first call or when boVerifCatalogo asks for it;
            ' otherwise the columns keep their previous binding.
            If boInicio Or boVerifCatalogo Then '17-Nov-2018

                ' sFiltroWhere lists the account types to offer, and sFiltroAnadir selects
                ' accounts of any other type. Sales or ING offer 'Ing' (plus 'Cos' and 'Gas' under
                ' boSoloIngresoEgreso); purchases offer 'Cos' and 'Gas'.
                If Not boSoloGastos Then
                    sFiltroAnadir = ""

                    sFiltroWhere = "'Ing', 'Cos', 'Gas'"
                Else
                    If boDiarioVentas Or sTipoPoliza = "ING" Then
                        If Not boSoloIngresoEgreso Then
                            sFiltroWhere = "'Ing'"
                            sFiltroAnadir = "Catalogo_Cuentas.TipoCuenta <> 'Ing'"
                        Else
                            sFiltroWhere = "'Ing', 'Cos', 'Gas'"
                            sFiltroAnadir = "Catalogo_Cuentas.TipoCuenta <> 'Ing' AND Catalogo_Cuentas.TipoCuenta <> 'Cos' AND Catalogo_Cuentas.TipoCuenta <> 'Gas'"
                        End If
                    Else
                        sFiltroWhere = "'Cos', 'Gas'"
                        sFiltroAnadir = "Catalogo_Cuentas.TipoCuenta <> 'Cos' AND Catalogo_Cuentas.TipoCuenta <> 'Gas'"
                    End If
                End If
                ' Every branch above fills sFiltroWhere, so this line always leaves boSoloGastos
                ' True when it was False.
                If boSoloGastos = False Then boSoloGastos = sFiltroWhere <> ""

                ' Associated RFCs are quote-escaped (O'Neil becomes O''Neil) and joined into RFC
                ' In('A', 'B'). If any account with those RFCs has a type outside the expected
                ' list, boSoloGastos turns False, which widens the catalog below to all afectable
                ' accounts.
                If aCtasAsoc.Count > 0 And boSoloGastos = True Then
                    ReDim aValores(aCtasAsoc.Count - 1)
                    aCtasAsoc.CopyTo(aValores)
                    For iValor As Integer = 0 To aValores.Length - 1
                        aValores(iValor) = Replace(aValores(iValor), "'", "''")
                    Next
                    sRFCs = Join(aValores, "', '")
                    If sFiltroAnadir = "" Then sFiltroAnadir = "Catalogo_Cuentas.TipoCuenta In('Ing', 'Cos', 'Gas')"
                    sFiltroCC = "Catalogo_Cuentas.RFC In('" & sRFCs & "') AND " & sFiltroAnadir
                    boSoloGastos = (pfrCC_Cantidad(sFiltroCC) = 0)
                End If

                ' Picks the catalog filter. The restricted form keeps only the expected account
                ' types; the wide form also admits any afectable account.
                If boSoloIngresoEgreso Then
                    If boSoloGastos Then
                        sFiltroCC = "Catalogo_Cuentas.TipoCuenta In(" & sFiltroWhere & ")"
                    Else
                        sFiltroCC = "Catalogo_Cuentas.Afectable = True OR Catalogo_Cuentas.TipoCuenta In(" & sFiltroWhere & ")"
                    End If
                Else
                    If Not boSoloGastos Then
                        sFiltroCC = "Catalogo_Cuentas.Afectable = True"
                        ' On the first call, when the wide catalog is used, the selection moves
                        ' from the first account checkbox to the second.
                        If boInicio Then
                            If chkCtaAsoc1.Checked Then
                                chkCtaAsoc1.Checked = False
                                chkCtaAsoc2.Checked = True
                            End If
                        End If
                    Else
                        If boDiarioVentas Then
                            sFiltroCC = "Catalogo_Cuentas.Afectable = True AND Catalogo_Cuentas.TipoCuenta In(" & sFiltroWhere & ")"
                        Else
                            sFiltroCC = "Catalogo_Cuentas.TipoCuenta In(" & sFiltroWhere & ") AND Catalogo_Cuentas.Afectable = True"
                        End If
                    End If
                End If

                ' Both combo columns bind to the same table with IdCta as value; one shows NumCta
                ' and the other NomCta, so writing the same id into both cells keeps them in step.
                If pfrCC_DataSet4(dsEMA_CC, sFiltroCC, True, True) Then
                    subQuitarActualizar(True)
                    subCargarDatos = True
                    Exit Function
                End If
                colNumCtaAsoc.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")
                colNumCtaAsoc.DisplayMember = "NumCta"
                colNumCtaAsoc.ValueMember = "IdCta"
                colNomCtaAsoc.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")
                colNomCtaAsoc.DisplayMember = "NomCta"
                colNomCtaAsoc.ValueMember = "IdCta"
            End If
        End If

        Dim sTipoFiltro As String
        ' Client/supplier accounts are loaded by side: 'Act' for sales and ING, 'Pas' for
        ' purchases. boSoloIngresoEgreso widens the types. Only afectable accounts with a real RFC
        ' (not null and not "-") are kept.
        If (sTipoPoliza <> "ING" And sTipoPoliza <> "EGR" Or boSoloIngresoEgreso) And Not boSoloCFDI Then '26-dic-2022
            sTipoFiltro = ""
            If boDiarioVentas Or sTipoPoliza = "ING" Then
                If Not boSoloIngresoEgreso Then
                    sTipoFiltro = "Catalogo_Cuentas.TipoCuenta = 'Act'"
                Else
                    sTipoFiltro = "Catalogo_Cuentas.TipoCuenta In('Act', 'Ing')"
                End If
            Else
                If Not boSoloIngresoEgreso Then
                    sTipoFiltro = "Catalogo_Cuentas.TipoCuenta = 'Pas'"
                Else
                    sTipoFiltro = "Catalogo_Cuentas.TipoCuenta In('Pas', 'Cos', 'Gas')"
                End If
            End If
            sTipoFiltro &= " AND Catalogo_Cuentas.Afectable = -1 AND (Not IsNull(Catalogo_Cuentas.RFC)) AND  Catalogo_Cuentas.RFC <> '-'"
            pfrCC_DataSet6(dsCtaClienteProv, sTipoFiltro)
            '20-Nov-2018
        End If
        ' Latched True once any row's emisor RFC equals the company RFC, and it stays True for the
        ' remaining rows.
        boEmisorRFC = False

        For iRenglon As Integer = 0 To iCantCargaCFDI - 1 '11-Dic-2018
            Application.DoEvents()

            sRFCs = CS_QuitarGuiones(aCFDI(2, iRenglon))

            '18-Sep-2019
            If sRFC_Empresa = sRFCs And Not boEmisorRFC Then boEmisorRFC = True

            sFiltro = ""
            ' In DIA with all CFDI types, a mismatch between the latched emisor flag and
            ' diary-sales mode disables XML and warns. Because the button is then disabled, the
            ' warning appears at most once per load.
            If (boEmisorRFC <> boDiarioVentas) And (cmdXML.Enabled = True) Then
                If sTipoPoliza = "DIA" And (iTipoCfdi = TipoCFDI.Todos) Then
                    cmdXML.Enabled = False
                    MsgBox("Los CFDIs no tienen el mismo tipo", MsgBoxStyle.Critical, Text)
                End If
            End If
            ' With the second payment option checked, a row passes only when field 15 equals its
            ' CFDI type; otherwise every row passes.
            Dim boPagos2 As Boolean = If(chkTipoCdfiPagos2.Checked, aCFDI(15, iRenglon) = aCFDI(0, iRenglon), True) '05-Mar-2019
            Select Case sTipoPoliza
                Case "DIA"
                    ' The third option reverses the test: a row passes when field 15 differs from
                    ' the type or the type is not "Pago".
                    If chkTipoCdfiPagos3.Checked Then '21-Mar-2019
                        boPagos2 = If(chkTipoCdfiPagos2.Checked, aCFDI(15, iRenglon) <> aCFDI(0, iRenglon) Or aCFDI(0, iRenglon) <> "Pago", True) '05-Mar-2019
                    End If
                    ' A row is preselected unless its state shows it already in a diary póliza (1,
                    ' 12, 13, 15). EGR excludes 2, 12, 14, 15 and ING excludes 3, 13, 14, 15,
                    ' matching the state labels below.
                    grdCFDIs.Rows(iRenglon).Cells(colCargar.Name).Value = boPagos2 And (aEstadoCFDI(iRenglon) <> 1) And (aEstadoCFDI(iRenglon) <> 12) And (aEstadoCFDI(iRenglon) <> 13) And (aEstadoCFDI(iRenglon) <> 15) '28-Feb-2019
                Case "EGR"                                             '24-Jul-2019
                    ' And binds before Or: a row passes when field 15 is not "Pago", or when both
                    ' field 15 and the type are "Pago".
                    If chkTipoCdfiPagos2.Checked Then boPagos2 = boPagos2 And ((aCFDI(15, iRenglon) <> "Pago") Or (aCFDI(15, iRenglon) = "Pago") And (aCFDI(0, iRenglon) = "Pago"))
                    grdCFDIs.Rows(iRenglon).Cells(colCargar.Name).Value = boPagos2 And (aEstadoCFDI(iRenglon) <> 2) And (aEstadoCFDI(iRenglon) <> 12) And (aEstadoCFDI(iRenglon) <> 14) And (aEstadoCFDI(iRenglon) <> 15) '28-Feb-2019
                Case "ING"
                    If chkTipoCdfiPagos2.Checked Then boPagos2 = boPagos2 And ((aCFDI(15, iRenglon) <> "Pago") Or (aCFDI(15, iRenglon) = "Pago") And (aCFDI(0, iRenglon) = "Pago"))
                    grdCFDIs.Rows(iRenglon).Cells(colCargar.Name).Value = boPagos2 And (aEstadoCFDI(iRenglon) <> 3) And (aEstadoCFDI(iRenglon) <> 13) And (aEstadoCFDI(iRenglon) <> 14) And (aEstadoCFDI(iRenglon) <> 15) '28-Feb-2019
                Case Else
                    grdCFDIs.Rows(iRenglon).Cells(colCargar.Name).Value = False
            End Select

            grdCFDIs.Rows(iRenglon).Cells(colTipoCFDI.Name).Value = aCFDI(0, iRenglon)
            grdCFDIs.Rows(iRenglon).Cells(colUUID.Name).Value = aCFDI(1, iRenglon)
            grdCFDIs.Rows(iRenglon).Cells(colEmisor_RFC.Name).Value = CS_RFC(aCFDI(2, iRenglon))

            grdCFDIs.Rows(iRenglon).Cells(colEmisor.Name).Value = aCFDI(3, iRenglon)
            grdCFDIs.Rows(iRenglon).Cells(colReceptor_RFC.Name).Value = CS_RFC(aCFDI(4, iRenglon))
            grdCFDIs.Rows(iRenglon).Cells(colReceptor.Name).Value = aCFDI(5, iRenglon)
            ' Gives "A-123" for parts "A" and "123", and "123" alone when the first part is empty
            ' or "-".
            grdCFDIs.Rows(iRenglon).Cells(colNumFactura.Name).Value = If(aCFDI(12, iRenglon) <> "" And aCFDI(12, iRenglon) <> "-", aCFDI(12, iRenglon) & "-", "") & aCFDI(13, iRenglon)
            grdCFDIs.Rows(iRenglon).Cells(colMetodoPago.Name).Value = pfcSAT_FormaPago(aCFDI(14, iRenglon))
            grdCFDIs.Rows(iRenglon).Cells(colFechaCFDI.Name).Value = pffFecha(CVFechaT(aCFDI(9, iRenglon)), "FC", True)
            '24-Mar-2019

            iNumF = CVDoble(aCFDI(6, iRenglon))
            ' Formatted with two decimals and group separators in the current culture, for example
            ' 1234.5 as "1,234.50".
            grdCFDIs.Rows(iRenglon).Cells(colMonto.Name).Value = iNumF.ToString("N2")

            ' The row's currency and rate are normalised in aCFDI itself, so later users of the
            ' array see them. Without a currency the rate becomes "1"; a zero rate becomes 1. For
            ' example, "USD" with rate "0" shows "USD,     Tipo de Cambio:   1.00".
            If aCFDI(7, iRenglon) = "" Then aCFDI(7, iRenglon) = "-"
            sFiltro = aCFDI(7, iRenglon) '04-Sep-2018
            If sFiltro <> "" And sFiltro <> "-" Then
                iNumF = CVDoble(aCFDI(8, iRenglon))
                If iNumF = 0 Then
                    iNumF = 1
                    aCFDI(8, iRenglon) = "1"
                End If
                sFiltro &= ",     Tipo de Cambio:   " & iNumF.ToString("N2")
            Else
                aCFDI(8, iRenglon) = "1"
            End If
            grdCFDIs.Rows(iRenglon).Cells(colMoneda.Name).Value = sFiltro
            ' State codes combine 1 (diary), 2 (egresos) and 3 (ingresos) as 12, 13, 14 and 15.
            ' Adding 100 marks a cancelled CFDI, so 112 becomes "CFDI cancelado, Cargado en Póliza
            ' de Diario y Egresos". 100 alone gets only the cancelled text.
            Select Case aEstadoCFDI(iRenglon)
                Case 100
                    grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value = "CFDI cancelado"
                Case 1, 100 + 1
                    grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value = "Cargado en Póliza de Diario"
                Case 2, 100 + 2
                    grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value = "Cargado en Póliza de Egresos"
                Case 3, 100 + 3
                    grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value = "Cargado en Póliza de Ingresos"
                Case 12, 100 + 12
                    grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value = "Cargado en Póliza de Diario y Egresos"
                Case 13, 100 + 13
                    grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value = "Cargado en Póliza de Diario e Ingresos"
                Case 14, 100 + 14
                    grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value = "Cargado en Póliza de Egresos e Ingresos"
                Case 15, 100 + 15
                    grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value = "Cargado en Póliza de Diario, Egresos e Ingresos"
                Case Else
                    grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value = "-"
            End Select
            If aEstadoCFDI(iRenglon) > 100 Then
                grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value = "CFDI cancelado, " & grdCFDIs.Rows(iRenglon).Cells(colEstado.Name).Value
            End If

            ' This compares the raw RFCs, not the dash-stripped ones. A mismatch warns for the row
            ' and keeps XML enabled only when the company RFC is empty or equals AAA010101AAA.
            If sRFC_Empresa <> aCFDI(2, iRenglon) And sRFC_Empresa <> aCFDI(4, iRenglon) Then
                MsgBox("El RFC de la empresa no corresponde ni al Emisor ni al Receptor del CFDI, Renglón # " & iRenglon + 1,
    MsgBoxStyle.Critical, Text)
                cmdXML.Enabled = cmdXML.Enabled And (sRFC_Empresa = "" Or sRFC_Empresa = "AAA010101AAA")
            End If

            ' Reset for each row so the previous row's account never carries over.
            IdCtaGastos = 0
            If (sTipoPoliza <> "ING" And sTipoPoliza <> "EGR" Or boSoloIngresoEgreso) And Not boSoloCFDI Then '13-May-2019
                ' The counterparty is the receptor (field 4) for sales and ING, and the emisor
                ' (field 2) otherwise.
                sRFCs = CS_QuitarGuiones(aCFDI(If(boDiarioVentas Or sTipoPoliza = "ING", 4, 2), iRenglon))
                sFiltro = "RFC = '" & sRFCs & "'"
                ' Accounts for that RFC are searched first. The loop stops at the first 'Act' row
                ' for sales/ING or the first 'Pas' row for purchases; otherwise the last match's
                ' IdCtaAsoc remains.
                If dsCtaClienteProv.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                    Dim aRows1 = dsCtaClienteProv.Tables("Catalogo_Cuentas").Select(sFiltro)
                    For Each drCta1 In aRows1 '04-Sep-2018
                        If sTipoPoliza = "DIA" And boDiarioVentas Or sTipoPoliza = "ING" Then
                            IdCtaGastos = drCta1("IdCtaAsoc")
                            If drCta1("TipoCuenta") = "Act" Then Exit For
                        ElseIf sTipoPoliza = "DIA" And Not boDiarioVentas Or sTipoPoliza = "EGR" Then
                            IdCtaGastos = drCta1("IdCtaAsoc")
                            If drCta1("TipoCuenta") = "Pas" Then Exit For
                        End If
                    Next
                End If
                ' With no client/supplier match, the row falls back to the bound catalog. With the
                ' EM_Imp_PGe option on, the RFC XAXX010101000 is matched by the counterparty name
                ' (field 5 or 3, quote-escaped) instead of by type.
                If IdCtaGastos = 0 Then
                    If dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                        If boEM_Imp_PGe = True And sRFCs = "XAXX010101000" Then
                            sFiltro &= "  AND IdCtaAsoc > 0 AND NomCta = '" & Replace(aCFDI(If(boDiarioVentas Or sTipoPoliza = "ING", 5, 3), iRenglon), "'", "''") & "'"
                        Else
                            ' The type filter follows the póliza side. When boSoloIngresoEgreso or
                            ' cost mode is set, sales match 'Ing'/'Act' and purchases
                            ' 'Pas'/'Cos'/'Gas'. Otherwise a single type is used and an associated
                            ' account is required.
                            If (boSoloIngresoEgreso Or boEM_PV_Cost = True) AndAlso (sTipoPoliza = "ING" Or boDiarioVentas) Then '31-Ene-2019
                                sFiltro &= " AND TipoCuenta In('Ing', 'Act')"
                            ElseIf (boSoloIngresoEgreso Or boEM_PV_Cost = True) AndAlso (sTipoPoliza = "EGR" Or (Not boDiarioVentas)) Then '31-Ene-2019
                                sFiltro &= " AND TipoCuenta In('Pas', 'Cos', 'Gas')"
                            ElseIf sTipoPoliza = "ING" Then
                                sFiltro &= " AND TipoCuenta In('Act') AND IdCtaAsoc > 0"
                            ElseIf sTipoPoliza = "EGR" Then
                                sFiltro &= " AND TipoCuenta In('Pas') AND IdCtaAsoc > 0"
                            ElseIf boDiarioVentas Then
                                sFiltro &= " AND TipoCuenta In('Ing') AND IdCtaAsoc > 0"
                            ElseIf Not boDiarioVentas Then
                                sFiltro &= " AND TipoCuenta In('Cos', 'Gas') AND IdCtaAsoc > 0"
                            End If
                        End If
                        ' DIA without boSoloIngresoEgreso also requires an afectable account.
                        If sTipoPoliza = "DIA" And Not boSoloIngresoEgreso Then
                            sFiltro &= " AND Afectable = -1"
                        End If
                        Dim aRows1 = dsEMA_CC.Tables("Catalogo_Cuentas").Select(sFiltro)
                        '10-Dic-2018
                        '27-Ene-2019
                        For Each drCta1 In aRows1
                            ' Only the first match is used. ING/EGR under boSoloIngresoEgreso
                            ' takes the account itself (IdCta); every other case takes its
                            ' associated account (IdCtaAsoc).
                            If (sTipoPoliza = "ING" Or sTipoPoliza = "EGR") And boSoloIngresoEgreso Then
                                IdCtaGastos = drCta1("IdCta")
                            Else
                                IdCtaGastos = drCta1("IdCtaAsoc")
                            End If
                            Exit For
                        Next
                    End If
                End If

                ' On the first row that reaches this point, 0 is written and the type of the
                ' stored value is read back. Every row then converts IdCtaGastos to that type, so
                ' all account cells hold the same value type; 0 leaves the combos with no account.
                If TypeDecimal Is Nothing Then '31-Ene-2019
                    grdCFDIs.Rows(iRenglon).Cells(colNumCtaAsoc.Name).Value = 0
                    TypeDecimal = grdCFDIs.Rows(iRenglon).Cells(colNumCtaAsoc.Name).Value.GetType
                End If
                grdCFDIs.Rows(iRenglon).Cells(colNumCtaAsoc.Name).Value = Convert.ChangeType(IdCtaGastos, TypeDecimal)
                grdCFDIs.Rows(iRenglon).Cells(colNomCtaAsoc.Name).Value = Convert.ChangeType(IdCtaGastos, TypeDecimal)
            End If
            ' Stays True across the loop, including after an error skipped through ErrorProc.
            boEnProceso = True
        Next

        grdCFDIs.Visible = True

        '26-dic-2022
        If cmdXML.Enabled = True And Not boSoloCFDI Then cmdXML.Enabled = iCantCargaCFDI > 0

        ' The start and end date boxes are visible and editable only for period 102; otherwise
        ' they show the computed month read-only.
        txFechaInicio.Visible = (iCB_Periodo = 102)
        txFechaTermino.Visible = (iCB_Periodo = 102)

        lbFechaInicio.Visible = (iCB_Periodo = 102)
        lbFechaTermino.Visible = (iCB_Periodo = 102)

        txFechaInicio.ReadOnly = (iCB_Periodo <> 102)
        txFechaTermino.ReadOnly = (iCB_Periodo <> 102)

        txFechaInicio.BackColor = If(iCB_Periodo = 102, Color.White, Color.AliceBlue)
        txFechaTermino.BackColor = If(iCB_Periodo = 102, Color.White, Color.AliceBlue)

        ' Reused as an x coordinate. The RFC selector sits after the end-date box for period 102,
        ' or after the period combo otherwise, and is moved only when its position changes.
        iFiltroTipoMov = If(iCB_Periodo = 102, txFechaTermino.Left + txFechaTermino.Width + 10, cbPeriodo.Left + cbPeriodo.Width + 9)
        If lbMostrarRFC.Left <> iFiltroTipoMov Then
            lbMostrarRFC.Left = iFiltroTipoMov
            cbMostrarRFC.Left = lbMostrarRFC.Left + lbMostrarRFC.Width + 13
        End If

        ' Reused as a running y coordinate that stacks the panConfig checkboxes with 8-pixel gaps.
        ' The account checkboxes take space only when shown, and the final value plus a margin
        ' sets the panel height.
        iFiltroTipoMov = chkCtaAsoc1.Top
        If (sTipoPoliza <> "ING" And sTipoPoliza <> "EGR" Or boSoloIngresoEgreso) And Not boSoloCFDI Then
            iFiltroTipoMov += chkCtaAsoc1.Height + 6 + chkCtaAsoc2.Height + 6
        End If
        chkVerEmisor.Top = iFiltroTipoMov
        iFiltroTipoMov += chkVerEmisor.Height + 8
        chkVerReceptor.Top = iFiltroTipoMov
        iFiltroTipoMov += chkVerReceptor.Height + 8
        chkVerFechaCFDI.Top = iFiltroTipoMov '05-Abr-2019
        iFiltroTipoMov += chkVerFechaCFDI.Height + 8

        '06-Mar-2019
        If boMovFormaPago Then
            chkAcumuladoMetodoPago.Top = iFiltroTipoMov
            iFiltroTipoMov += chkAcumuladoMetodoPago.Height + 8
            chkAcumuladoTotal.Top = iFiltroTipoMov
            iFiltroTipoMov += chkAcumuladoTotal.Height + 8
        End If

        ' Labelled "ventas" for sales or ING and "gastos" otherwise.
        If sTipoPoliza = "DIA" Or boSoloIngresoEgreso Then '03-may-2021
            chkActualizaCtaGastos.Top = iFiltroTipoMov
            chkActualizaCtaGastos.Text = "Actualizar la cuenta de " & If(boDiarioVentas Or sTipoPoliza = "ING", "ventas", "gastos")
            iFiltroTipoMov += chkActualizaCtaGastos.Height + 8
        End If

        iFiltroTipoMov += 8

        panConfig.Height = iFiltroTipoMov

        ' False here marks a successful load; every early exit passes True.
        subQuitarActualizar(False)

        grdCFDIs.Select()
        ' Called after the grid and its load flags are filled, since it works from the finished
        ' rows.
        subVerificarEstado()

        boEnProceso = False
        Exit Function

' Reports the error number and description. Resume Next then continues with the statement after
' the failing one, so the load is not abandoned.
ErrorProc:
        MsgBox("Error al cargar los datos de los CFDIs a la Póliza" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Text)
        Resume Next
        subCargarDatos = True
    End Function

End Class

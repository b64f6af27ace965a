' Drives a form that lists CFDIs in grdCFDIs so checked ones can be loaded into a poliza: it
' filters the account catalog shown in the grid's account columns, keeps the navigation buttons
' and IdCtaGastos in step with the current row, finds a row's XML on disk, and returns the checked
' rows to the caller. The flags boSoloGastos, boDiarioVentas, boSoloIngresoEgreso, boSoloCFDI and
' sTipoPoliza are shared by these methods and decide which accounts are listed and when expense
' accounts are copied or shared between rows. The checkbox handlers keep their groups consistent
' and then call subCargarDatos(False, False). They share boEnProceso, so the Checked changes they
' make do not re-enter them. subDatosCFDI copies rows of aCFDI, matched by UUID in column 1, into
' the caller's ByRef arrays.
Partial Public Class frmCFDI_CargarDatos_Poliza
    Inherits System.Windows.Forms.Form

    Private Sub subCargarDatosCtasAsocs()
        Dim sTipoCta As String = ""
        Dim sWhereTipoCta As String

        ' sTipoCta is only used when boSoloGastos is set. Ventas with ingreso/egreso gives
        ' 'Ing','Cos','Gas'; ventas alone gives 'Ing'; non-ventas gives 'Gas', or 'Cos','Gas' with
        ' ingreso/egreso.
        If Not boSoloGastos Then
            sTipoCta = ""
        Else
            If boDiarioVentas Then
                If Not boSoloIngresoEgreso Then
                    sTipoCta = "'Ing'"
                Else
                    sTipoCta = "'Ing', 'Cos', 'Gas'"
                End If
            Else
                If Not boSoloIngresoEgreso Then
                    sTipoCta = "'Gas'"
                Else
                    sTipoCta = "'Cos', 'Gas'"
                End If
            End If
        End If

        If Not boSoloGastos Then
            sWhereTipoCta = "Catalogo_Cuentas.Afectable = True"
        Else
            ' Example: boSoloGastos True, boDiarioVentas False, boSoloIngresoEgreso False and
            ' sTipoPoliza "EGR" gives "Catalogo_Cuentas.TipoCuenta In('Gas')", with no Afectable
            ' test. With "DIA" the Afectable test is appended.
            If boDiarioVentas Or boSoloIngresoEgreso Then
                sWhereTipoCta = "Catalogo_Cuentas.Afectable = True AND Catalogo_Cuentas.TipoCuenta In(" & sTipoCta & ")"
            Else
                sWhereTipoCta = "Catalogo_Cuentas.TipoCuenta In(" & sTipoCta & ")"
                If sTipoPoliza = "DIA" Then
                    sWhereTipoCta &= " AND Catalogo_Cuentas.Afectable = True"
                End If
            End If
        End If

        Call pfrCC_DataSet4(dsEMA_CC, sWhereTipoCta, True, True)

        ' Both combo columns bind to the same table with IdCta as value, so number and name show
        ' the same account for a cell value.
        colNumCtaAsoc.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")
        colNumCtaAsoc.DisplayMember = "NumCta"
        colNumCtaAsoc.ValueMember = "IdCta"

        colNomCtaAsoc.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")
        colNomCtaAsoc.DisplayMember = "NomCta"
        colNomCtaAsoc.ValueMember = "IdCta"
    End Sub

    Private Sub subVerificarEstado()
        ' With no current row, the errors raised are skipped and the remaining statements still
        ' run, so iRow keeps its default of 0.
        On Error Resume Next
        Dim iRow As Integer = grdCFDIs.CurrentRow.Index
        Dim iTotal As Integer = grdCFDIs.Rows.Count

        cmdMov_Primero.Enabled = iRow > 0
        cmdMov_Anterior.Enabled = iRow > 0
        cmdMov_Siguiente.Enabled = iRow < iTotal - 1
        cmdMov_Ultimo.Enabled = iRow < iTotal - 1

        ' VB's And binds tighter than Or, so this reads ((not ING and not EGR) or
        ' boSoloIngresoEgreso) and not boSoloCFDI. Only then is the row's associated account
        ' copied into IdCtaGastos.
        If (sTipoPoliza <> "ING" And sTipoPoliza <> "EGR" Or boSoloIngresoEgreso) And Not boSoloCFDI Then
            IdCtaGastos = grdCFDIs.Rows(iRow).Cells(colNumCtaAsoc.Name).Value
        End If
    End Sub

    Private Function subExtraeXML() As String
        Dim iReng As Integer = grdCFDIs.CurrentCell.RowIndex
        Dim Uuid As String = grdCFDIs.Rows(iReng).Cells(colUUID.Name).Value
        Dim sArcSal As String

        ' An empty string means no XML path; callers get "" for a missing UUID, an unfound file,
        ' or a load that reports True.
        If Uuid = "" Then Return ""

        sArcSal = IO.Path.Combine(AP_Ubicacion, "Temp\")
        sArcSal = IO.Path.Combine(sArcSal, Uuid & ".xml")

        ' The Temp copy acts as a cache. Only when it is absent is the download tree
        ' SAT_Descarga\<RFC without dashes>\Enviados or Recibidos\yyyy\MM searched.
        If Not IO.File.Exists(sArcSal) Then
            Dim sXML As String = ""
            Dim sEmitidoRecibido As String = ""
            Dim dtFechaCFDI As DateTime
            Dim sCarpetaEnviados As String

            If pfrCFDI_Cargar_DatosXML(Uuid, "", sEmitidoRecibido, dtFechaCFDI, sXML) Then Return ""

            sCarpetaEnviados = CS_QuitarGuiones(pfrEM_Campo("RFC"))
            sArcSal = pfwPath_DirFuente(AP_Ubicacion)
            sArcSal = IO.Path.Combine(sArcSal, "SAT_Descarga")
            sArcSal = IO.Path.Combine(sArcSal, sCarpetaEnviados)
            ' The CFDI counts as sent when the company RFC, without dashes, equals the value
            ' returned in sEmitidoRecibido; otherwise it counts as received.
            If sCarpetaEnviados = sEmitidoRecibido Then
                sArcSal = IO.Path.Combine(sArcSal, "Enviados")
            Else
                sArcSal = IO.Path.Combine(sArcSal, "Recibidos")
            End If
            Dim sAnualMes As String = sArcSal

            sArcSal = IO.Path.Combine(sArcSal, dtFechaCFDI.ToString("yyyy"))
            sArcSal = IO.Path.Combine(sArcSal, dtFechaCFDI.ToString("MM"))
            sArcSal = IO.Path.Combine(sArcSal, Uuid & ".xml")

            ' The file may sit in a neighbouring month's folder. AddMonths(1) tries the following
            ' month, then AddMonths(-2) lands one month before the original date, so month MM is
            ' tried as MM, MM+1, then MM-1. DateTime carries the year over at December and
            ' January.
            If Not IO.File.Exists(sArcSal) Then
                dtFechaCFDI = dtFechaCFDI.AddMonths(1)
                sArcSal = IO.Path.Combine(sAnualMes, dtFechaCFDI.ToString("yyyy"))
                sArcSal = IO.Path.Combine(sArcSal, dtFechaCFDI.ToString("MM"))
                sArcSal = IO.Path.Combine(sArcSal, Uuid & ".xml")
            End If
            If Not IO.File.Exists(sArcSal) Then
                dtFechaCFDI = dtFechaCFDI.AddMonths(-2)
                sArcSal = IO.Path.Combine(sAnualMes, dtFechaCFDI.ToString("yyyy"))
                sArcSal = IO.Path.Combine(sArcSal, dtFechaCFDI.ToString("MM"))
                sArcSal = IO.Path.Combine(sArcSal, Uuid & ".xml")
            End If

            ' When no downloaded file exists but the database gave XML text, it is written to the
            ' Temp path, so the next call finds it at the first check.
            If Not IO.File.Exists(sArcSal) And sXML <> "" Then
                sArcSal = IO.Path.Combine(AP_Ubicacion, "Temp\")
                sArcSal = IO.Path.Combine(sArcSal, Uuid & ".xml")
                IO.File.WriteAllText(sArcSal, sXML)
            End If
        End If

        If Not IO.File.Exists(sArcSal) Then Return ""
        Return sArcSal
    End Function

    Private Sub subQuitarActualizar(boError As Boolean)
        ' On error the label stays visible in red and the grid stays as it was; otherwise the grid
        ' is shown and the label hidden. The timer stops in both cases.
        If boError Then
            lbActualizando.Text = "======= Error ======="
            lbActualizando.ForeColor = Color.Red
        Else
            grdCFDIs.Visible = True
            lbActualizando.Visible = False
        End If
        tmr1.Enabled = False
    End Sub

    Public Sub subDatosCFDI(ByRef aDatos_CFDI(,) As String, ByRef aIdCuentaGasto() As Long,
                            ByRef boDiario_Ventas As Boolean, ByRef iCantCargaCFDIs As Integer,
                            ByRef IdCtaBanco As Long, ByRef boAcumMetodoPago As Boolean,
                            ByRef boActualizaCtaGastos As Boolean, ByRef boAcumTotal As Boolean)
        Dim iReng As Integer
        Dim iCliProv As Integer

        iCantCargaCFDIs = 0
        ' Accumulating by payment method takes precedence: boAcumTotal is True only when the
        ' method option is off. The choice is saved as "AT", "XM" or "SA".
        boAcumMetodoPago = boMovFormaPago And chkAcumuladoMetodoPago.Checked
        boAcumTotal = boMovFormaPago And chkAcumuladoTotal.Checked And Not boAcumMetodoPago
        If boMovFormaPago Then Call pfrEM_Config_Guardar("EM_ImpMFPo", If(boAcumTotal, "AT", If(boAcumMetodoPago, "XM", "SA")))
        ' Expense accounts are only marked for update on DIA polizas or in ingreso/egreso-only
        ' mode.
        boActualizaCtaGastos = chkActualizaCtaGastos.Checked And (sTipoPoliza = "DIA" Or boSoloIngresoEgreso)

        If iCantCargaCFDI > 0 Then
            ' Arrays start with 11 slots (0..10) and grow by 10 whenever the count reaches a
            ' multiple of 10. For example, at count 10 they are resized to index 20 before row 11
            ' is stored.
            ReDim aDatos_CFDI(14, 10)
            ReDim aIdCuentaGasto(10)

            For iReng = 0 To grdCFDIs.Rows.Count - 1
                If grdCFDIs.Rows(iReng).Cells(colCargar.Name).Value Then
                    If iCantCargaCFDIs > 0 And iCantCargaCFDIs Mod 10 = 0 Then
                        ReDim Preserve aDatos_CFDI(14, iCantCargaCFDIs + 10)
                        ReDim Preserve aIdCuentaGasto(iCantCargaCFDIs + 10)
                    End If

                    aIdCuentaGasto(iCantCargaCFDIs) = grdCFDIs.Rows(iReng).Cells(colNumCtaAsoc.Name).Value

                    ' The grid row index is tried first as the aCFDI position. If its UUID
                    ' differs, for example after the grid is sorted, aCFDI column 1 is scanned for
                    ' the UUID; -1 means not found.
                    iCliProv = iReng

                    If grdCFDIs.Rows(iReng).Cells(colUUID.Name).Value <> aCFDI(1, iCliProv) Then
                        iCliProv = -1
                        For iCfdi As Integer = 0 To iCantCargaCFDI - 1
                            If aCFDI(1, iCfdi) = grdCFDIs.Rows(iReng).Cells(colUUID.Name).Value Then
                                iCliProv = iCfdi
                                Exit For
                            End If
                        Next
                    End If

                    If iCliProv >= 0 Then
                        For iCol As Integer = 0 To 14
                            aDatos_CFDI(iCol, iCantCargaCFDIs) = aCFDI(iCol, iCliProv)
                        Next

                        ' On DIA polizas, CFDIs sharing the same value in column 4 (ventas) or
                        ' column 2 (otherwise) share an expense account. A row with 0 takes an
                        ' earlier row's account, or an earlier row with 0 takes this row's
                        ' account.
                        If sTipoPoliza = "DIA" AndAlso Not boSoloIngresoEgreso AndAlso Not boSoloCFDI Then
                            If iCantCargaCFDIs > 0 Then
                                Dim sPagar_Pagado As String = aCFDI(If(boDiarioVentas, 4, 2), iCliProv)

                                For iReng2 As Integer = 0 To iCantCargaCFDIs - 1
                                    If aDatos_CFDI(If(boDiarioVentas, 4, 2), iReng2) = sPagar_Pagado Then
                                        If aIdCuentaGasto(iCantCargaCFDIs) = 0 Then
                                            aIdCuentaGasto(iCantCargaCFDIs) = aIdCuentaGasto(iReng2)
                                        ElseIf aIdCuentaGasto(iReng2) = 0 Then
                                            aIdCuentaGasto(iReng2) = aIdCuentaGasto(iCantCargaCFDIs)
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        iCantCargaCFDIs += 1
                    Else
                        ' An unmatched UUID is reported and skipped, so it does not advance
                        ' iCantCargaCFDIs.
                        MsgBox("No se puede localizar el CFDI " & grdCFDIs.Rows(iReng).Cells(colUUID.Name).Value, MsgBoxStyle.Critical, Me.Text)
                    End If
                End If
            Next

            If iCantCargaCFDIs > 0 Then
                ' Trims the spare slots so the upper bound is exactly iCantCargaCFDIs - 1.
                ReDim Preserve aDatos_CFDI(14, iCantCargaCFDIs - 1)
                ReDim Preserve aIdCuentaGasto(iCantCargaCFDIs - 1)
            End If
        End If

        ' When nothing was loaded, the arrays are still allocated, sized from iCantCargaCFDI, so
        ' callers never get Nothing.
        If iCantCargaCFDIs = 0 Then
            ReDim aDatos_CFDI(14, iCantCargaCFDI)
            ReDim aIdCuentaGasto(iCantCargaCFDI)
        End If

        boDiario_Ventas = boDiarioVentas

        ' With no bank selected, IdCtaBanco keeps whatever value the caller passed in.
        If cbBancoAsoc.SelectedValue IsNot Nothing Then IdCtaBanco = cbBancoAsoc.SelectedValue
    End Sub

    Private Sub chkMetodoPago_CheckedChanged(sender As Object, e As EventArgs) Handles _
                chkMetodoPagoPpd.CheckedChanged,
                chkMetodoPagoTodos.CheckedChanged,
                chkMetodoPagoPue.CheckedChanged
        ' Setting Checked below raises this handler again; boEnProceso stops that re-entry and the
        ' repeated reload.
        If boEnProceso Then Exit Sub

        boEnProceso = True

        Dim chkAct As CheckBox = CType(sender, CheckBox)

        chkMetodoPagoTodos.Checked = chkAct.Checked And chkAct.Name = chkMetodoPagoTodos.Name
        chkMetodoPagoPue.Checked = chkAct.Checked And chkAct.Name = chkMetodoPagoPue.Name
        chkMetodoPagoPpd.Checked = chkAct.Checked And chkAct.Name = chkMetodoPagoPpd.Name
        If Not chkAct.Checked Then
            If chkAct.Name = chkMetodoPagoTodos.Name Then
                chkMetodoPagoTodos.Checked = True
            Else
                chkMetodoPagoPue.Checked = True
            End If
        End If

        Call subCargarDatos(False, False)

        boEnProceso = False
    End Sub

    Private Sub chkTipoCdfiEmitido_CheckedChanged(sender As Object, e As EventArgs) Handles _
                chkTipoCdfiEmitido.CheckedChanged,
                chkTipoCdfiRecibido.CheckedChanged
        If boEnProceso Then Exit Sub

        boEnProceso = True

        Dim chkAct As CheckBox = CType(sender, CheckBox)

        ' The two boxes are exclusive, and unchecking either one ends with Recibido checked.
        chkTipoCdfiEmitido.Checked = chkAct.Checked And chkAct.Name = chkTipoCdfiEmitido.Name
        chkTipoCdfiRecibido.Checked = chkAct.Checked And chkAct.Name = chkTipoCdfiRecibido.Name
        If Not chkAct.Checked Then
            If chkAct.Name = chkTipoCdfiRecibido.Name Then
                chkTipoCdfiRecibido.Checked = True
            Else
                chkTipoCdfiRecibido.Checked = True
            End If
        End If
        ' On DIA polizas, received CFDIs show the issuer and emitted CFDIs show the receiver.
        If sTipoPoliza = "DIA" Then
            If chkTipoCdfiRecibido.Checked Then
                chkVerReceptor.Checked = False
                chkVerEmisor.Checked = True
            Else
                chkVerReceptor.Checked = True
                chkVerEmisor.Checked = False
            End If
        End If

        Call subCargarDatos(False, False)

        boEnProceso = False
    End Sub

    Private Sub chkTipoCdfiTodos_CheckedChanged(sender As Object, e As EventArgs) Handles _
                chkTipoCdfiNomina.CheckedChanged,
                chkTipoCdfiTraslados.CheckedChanged,
                chkTipoCdfiEgresos.CheckedChanged,
                chkTipoCdfiPagos.CheckedChanged,
                chkTipoCdfiTodos.CheckedChanged,
                chkTipoCdfiIngresos.CheckedChanged,
                chkTipoCdfiPagos2.CheckedChanged
        If boEnProceso Then Exit Sub

        boEnProceso = True

        Dim chkAct As CheckBox = CType(sender, CheckBox)
        Dim boNoTodos As Boolean = chkTipoCdfiIngresos.Checked Or chkTipoCdfiEgresos.Checked Or chkTipoCdfiPagos.Checked Or
                  chkTipoCdfiNomina.Checked Or chkTipoCdfiTraslados.Checked Or chkTipoCdfiPagos2.Checked

        If Not boNoTodos Then
            If Not chkTipoCdfiTodos.Checked Then
                If chkAct.Name = chkTipoCdfiTodos.Name Then
                    chkTipoCdfiIngresos.Checked = True
                Else
                    chkTipoCdfiTodos.Checked = True
                End If
            End If
        Else
            If chkAct.Name = chkTipoCdfiTodos.Name And chkTipoCdfiTodos.Checked Then
                chkTipoCdfiIngresos.Checked = False
                chkTipoCdfiEgresos.Checked = False
                chkTipoCdfiPagos.Checked = False
                chkTipoCdfiPagos2.Checked = False
                chkTipoCdfiNomina.Checked = False
                chkTipoCdfiTraslados.Checked = False
            Else
                If chkTipoCdfiTodos.Checked Then
                    chkTipoCdfiTodos.Checked = False
                ElseIf chkTipoCdfiPagos.Checked And chkTipoCdfiPagos2.Checked And chkAct.Name = chkTipoCdfiPagos.Name Then
                    chkTipoCdfiPagos2.Checked = False
                ElseIf chkTipoCdfiPagos.Checked And chkTipoCdfiPagos2.Checked And chkAct.Name = chkTipoCdfiPagos2.Name Then
                    chkTipoCdfiPagos.Checked = False
                End If
            End If
        End If

        Call subCargarDatos(False, False)

        boEnProceso = False
    End Sub

    Private Sub cmdTipoCfdiCerrar_Click(sender As Object, e As EventArgs) Handles cmdTipoCfdiCerrar.Click
        panTipoCDFI.Visible = False
    End Sub

    Private Function subVerifcarCfdiASeleccionar(i As Long) As Boolean
        ' Returns False only when Pagos2 is checked, Pagos3 is not, and aCFDI columns 15 and 0
        ' differ for row i; in every other case it returns True.
        If Not chkTipoCdfiPagos2.Checked Or chkTipoCdfiPagos3.Checked Or
                aCFDI(15, i) = aCFDI(0, i) Then
            Return True
        Else
            Return aCFDI(15, i) = aCFDI(0, i)
        End If
    End Function
End Class

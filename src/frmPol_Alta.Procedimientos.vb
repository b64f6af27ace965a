' Prepares and maintains the capture screen for a new accounting entry. subCtrIni loads empty
' entry and movement datasets and the catalog of postable accounts, then sets the date, type,
' number and option defaults from configuration and binds the grid's account columns. Two arrays
' hold the attached CFDIs and payment records, and each has a counter where -1 means empty;
' subVerificarEstado derives button states from those counters and the grid position. The
' boEnProceso flag stops subCambiarFecha from reacting while values are set by code. Other forms
' read or write the CFDI and payment data through subCFDIs and subDatosPagos, and subActualizar
' reloads the account catalog.
Imports System.ComponentModel

Partial Public Class frmPol_Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True on any failure (closed fiscal year, a loader reporting failure, no postable
    ''' accounts, or a runtime error) and False once the screen is ready; only when boInicio is True
    ''' is pfrCC_Afectables called before the catalog loads.
    ''' </summary>
    Private Function subCtrIni(boInicio As Boolean) As Boolean
        On Error GoTo MsgError

        Dim sMensError As String
        Dim sWhere As String

        sMensError = "Error al cargar los datos iniciales de la pantalla de " & Me.Text

        ' A closed fiscal year stops setup before any dataset is loaded.
        If AP_Cierre_Ejercicio Then
            MsgBox("El ejercicio actual se encuentra cerrado y no se pueden modificar ni elaborar nuevas pólizas",
                   MsgBoxStyle.Critical, Me.Text)
            Return True
        End If

        ' The header and movement tables are both loaded with the filter IdPoliza = -1, and each
        ' loader's True result aborts setup.
        sWhere = "IdPoliza = -1"
        If pfrPol_DataSet(adapterPol, dsPol, sWhere) Then Return True
        If pfrPolMov_DataSet(adapterPolMov, dsPolMov, sWhere) Then Return True

        sWhere = "Catalogo_Cuentas.Afectable = -1"

        If boInicio Then
            If pfrCC_Afectables(True, Me.Name) Then Return True
        End If

        If pfrCC_DataSet3(dsCC, sWhere) Then Return True

        If dsCC.Tables("Catalogo_Cuentas").Rows.Count < 1 Then
            MsgBox("No existen cuentas afectables en el Catálogo de Cuentas actual, favor de verificar...",
                   MsgBoxStyle.Critical, Me.Text)
            Return True
        End If

        ' Each CFDI takes 15 string fields in the first dimension, and the counter holds the last
        ' used index, so -1 means none are attached; the payment array follows the same rule.
        ReDim aCFDIs(14, 0)
        iCFDI = -1

        ReDim aPagos(0)
        iPagos = -1

        ' Both counters were just reset to -1, so the type combo is enabled and shown and the
        ' read-only type text box is hidden.
        cbTipoPoliza.Enabled = iCFDI < 0 And iPagos < 0
        cbTipoPoliza.Visible = iCFDI < 0 And iPagos < 0
        txTipoPoliza.Visible = iCFDI >= 0 Or iPagos >= 0

        boCambios = False
        ' With POL_TF equal to "TX" the date is shown in a text box placed exactly over the date
        ' picker; any other value shows the picker.
        Dim sConfig As String = pfrEM_Config("POL_TF")
        boTX_Fecha = sConfig = "TX"
        txFecha.Visible = boTX_Fecha
        dtFecha.Visible = Not boTX_Fecha

        txFecha.Left = dtFecha.Left
        txFecha.Width = dtFecha.Width
        txFecha.Top = dtFecha.Top

        lbEstado.Visible = True

        ' Stays set until the end of setup so subCambiarFecha ignores the date changes made below.
        boEnProceso = True

        sConfig = pfrEM_Config("POL_TP")
        If sConfig = "" Then sConfig = "ING"
        If pfrEM_TipoPolizas(cbTipoPoliza) Then Return True
        Dim sEstado As String = pfrEM_Config("EM_CP_Pol")
        Dim iValor As Long = -1
        ' Maps EM_CP_Pol to a combo position: DIA→2, EGR→1, ING→0; any other value keeps -1, which
        ' leaves the combo with no selection.
        Select Case sEstado
            Case "DIA"
                iValor = 2
            Case "EGR"
                iValor = 1
            Case "ING"
                iValor = 0

        End Select
        cbTipoPoliza.SelectedIndex = iValor
        txNumPoliza.Text = ""

        txTipoPoliza.Text = cbTipoPoliza.Text
        txTipoPoliza.Left = cbTipoPoliza.Left
        txTipoPoliza.Top = txNumPoliza.Top
        txTipoPoliza.ReadOnly = True
        txTipoPoliza.BackColor = Color.AliceBlue

        ' When the period type is 0, the period follows the month of the picker's date.
        If AP_Ejercicio_PerTipo = 0 Then
            AP_Ejercicio_Periodo = dtFecha.Value.Month
            pfrEM_Periodo()
        End If
        txPeriodo.Text = pfrPol_PeriodoTxt(True, dtFecha.MinDate, dtFecha.MaxDate)
        ' Default date: clamp today to the picker range; inside the range, January keeps today and
        ' any later month uses the last day of the previous month (a day in March gives the last
        ' day of February).
        If DateTime.Today > dtFecha.MaxDate Then
            dtFecha.Value = dtFecha.MaxDate
        Else
            If DateTime.Today < dtFecha.MinDate Then
                dtFecha.Value = dtFecha.MinDate
            Else
                Dim dtParaMes As DateTime = DateTime.Today
                If dtParaMes.Month = 1 Then
                    dtFecha.Value = DateTime.Today
                Else
                    dtParaMes = DateSerial(dtParaMes.Year, dtParaMes.Month, 1)
                    dtParaMes = dtParaMes.AddDays(-1)
                    dtFecha.Value = dtParaMes
                End If
            End If
        End If

        txFecha.Text = pffFecha(dtFecha.Value, "FSL", True)
        ' Recomputed because the default date above may have moved to another month.
        If AP_Ejercicio_PerTipo = 0 Then
            AP_Ejercicio_Periodo = dtFecha.Value.Month
            txPeriodo.Text = pfrPol_PeriodoTxt(False, #1/1/1900#, #1/1/1900#)
        End If

        ' A number of 0 or less becomes 1, and it is shown with thousands separators, so 1234
        ' shows as "1,234".
        If cbTipoPoliza.SelectedValue <> "" Then
            iValor = pfrPol_Numero(cbTipoPoliza.SelectedValue, -1)
            If iValor <= 0 Then iValor = 1
            txNumPoliza.Text = Format(iValor, "#,##0")
        Else
            txNumPoliza.Text = ""
        End If

        txConceptoPoliza.Text = ""
        txTipoPoliza.Text = cbTipoPoliza.Text
        grdPoliza.Rows.Clear()

        ' Both combo columns use the same table, with value equal to display, so each cell stores
        ' the account number or name text itself.
        colNumCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNumCuenta.DisplayMember = "NumCta"
        colNumCuenta.ValueMember = "NumCta"
        colNomCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNomCuenta.DisplayMember = "NomCta"
        colNomCuenta.ValueMember = "NomCta"

        grdPoliza.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdPoliza.MultiSelect = False
        grdPoliza.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdPoliza.AllowUserToResizeColumns = True
        grdPoliza.AllowUserToResizeRows = False
        grdPoliza.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdPoliza.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdPoliza.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        sConfig = pfrEM_Config("POL_PDF")
        ' Any value other than "NO", including an empty one, turns PDF output on.
        cmdPDF.Checked = sConfig <> "NO"
        If cmdPDF.Checked Then
            cmdPDF.Image = My.Resources.pdf_24
        Else
            cmdPDF.Image = My.Resources.PDF_24_Deshab
        End If

        sConfig = pfrEM_Config("CFDIsmov")
        ' The checkbox is shown only for "movs" or "smov", and it is checked for every value
        ' except "movs", even while hidden.
        chkQuitarCFDIsinMovs.Visible = (sConfig = "movs") Or (sConfig = "smov")
        chkQuitarCFDIsinMovs.Checked = sConfig <> "movs"

        lbEstado.Visible = False

        chkQuitarCFDIsinMovs.Left = txPeriodo.Left + txPeriodo.Width + 10
        chkQuitarCFDIsinMovs.Top = txPeriodo.Top + 3

        subVerificarEstado()

        subVerificarTotales(0, 0)

        boEnProceso = False
        Return False

MsgError:
        ' Adds the runtime error number and description to the message; like the other failures,
        ' this path returns True.
        If Err.Number <> 0 Then
            sMensError = sMensError & vbCrLf &
                         "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMensError, MsgBoxStyle.Critical, Me.Text)
        Return True

        Resume
    End Function

    ''' <summary>
    ''' With no current row both values stay 0, so every movement button is disabled; for 5 rows
    ''' with the last one current, the next, last, delete and new buttons are disabled. Errors in
    ''' any step are skipped.
    ''' </summary>
    Private Sub subVerificarEstado()
        On Error Resume Next

        Dim iRenglonInicial As Integer = 0
        Dim iCantRenglones As Integer = 0
        If grdPoliza.CurrentRow IsNot Nothing Then
            iRenglonInicial = grdPoliza.CurrentRow.Index
            iCantRenglones = grdPoliza.Rows.Count
        End If
        cmdMov_Primero.Enabled = iRenglonInicial > 0
        cmdMov_Anterior.Enabled = iRenglonInicial > 0
        cmdMov_Siguiente.Enabled = iRenglonInicial < iCantRenglones - 1
        cmdMov_Ultimo.Enabled = iRenglonInicial < iCantRenglones - 1
        cmdMov_Elim.Enabled = iRenglonInicial < iCantRenglones - 1
        cmdMov_Nuevo.Enabled = iRenglonInicial < iCantRenglones - 1

        cmdCFDI.Visible = iCFDI >= 0
        cbTipoPoliza.Enabled = iCFDI < 0 And iPagos < 0
        cbTipoPoliza.Visible = iCFDI < 0 And iPagos < 0
        txTipoPoliza.Enabled = iCFDI >= 0 Or iPagos >= 0
        ' The second save button is shown only when CFDIs are attached and the type text is
        ' "Diario".
        cmdGuardar2.Visible = iCFDI >= 0 And cbTipoPoliza.Text = "Diario"
        cmdGuardar2.Enabled = iCFDI >= 0

        ' The payment button is shown only for "Egreso" entries whose grid has more than one row.
        cmdSAT_Pago.Visible = cbTipoPoliza.Text = "Egreso" And iCantRenglones > 1
        cmdSAT_Pago.Enabled = cbTipoPoliza.Text = "Egreso"
    End Sub

    ''' <summary>
    ''' Ignores refresh requests that come from this same form. If the catalog reload fails or
    ''' yields no postable accounts, it sets the flags and closes the form; it returns True in those
    ''' cases and False after a successful refresh.
    ''' </summary>
    Public Function subActualizar(sForm As String)
        If sForm = Me.Name Then Return True
        pfrCC_Afectables(True, Me.Name)
        dsCC.Dispose()
        dsCC = Nothing
        If pfrCC_DataSet3(dsCC, "Catalogo_Cuentas.Afectable = -1") Then
            boEnProceso = True
            boGuardado = True
            Me.Close()
            Return True
        End If

        If dsCC.Tables("Catalogo_Cuentas").Rows.Count < 1 Then
            boEnProceso = True
            boGuardado = True
            Me.Close()
            Return True
        End If

        colNumCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNumCuenta.DisplayMember = "NumCta"
        colNumCuenta.ValueMember = "NumCta"
        colNomCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNomCuenta.DisplayMember = "NomCta"
        colNomCuenta.ValueMember = "NomCta"

        Dim i As Integer
        Dim iIdCta As Long
        ' Rows whose account id is missing from the reloaded catalog lose their id, number and
        ' name; Rows.Find needs the loaded table to have a primary key.
        For i = 0 To grdPoliza.Rows.Count - 1
            If grdPoliza.Rows(i).Cells(colIdCta.Name).Value IsNot Nothing Then
                iIdCta = CLng(grdPoliza.Rows(i).Cells(colIdCta.Name).Value)
                Dim rwCta As DataRow = dsCC.Tables("Catalogo_Cuentas").Rows.Find(iIdCta)
                If rwCta Is Nothing Then
                    grdPoliza.Rows(i).Cells(colIdCta.Name).Value = Nothing
                    grdPoliza.Rows(i).Cells(colNumCuenta.Name).Value = Nothing
                    grdPoliza.Rows(i).Cells(colNomCuenta.Name).Value = Nothing
                End If
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Passes out the CFDI array and its last-used index (-1 when empty, not a count), plus
    ''' ACE_NuevoRegistro as the entry id.
    ''' </summary>
    Public Sub subCFDIs(ByRef aCFDI(,) As String, ByRef iCantCFDIs As Integer,
                        ByRef IdPoliza As Long)
        aCFDI = aCFDIs
        iCantCFDIs = iCFDI
        IdPoliza = ACE_NuevoRegistro
    End Sub

    ''' <summary>
    ''' Acts only when the formatted picker date differs from the text box; it then updates the
    ''' period and entry number and flags unsaved changes.
    ''' </summary>
    Private Sub subCambiarFecha()
        If boEnProceso Then Exit Sub
        boEnProceso = True
        Dim dtFechaAnt As DateTime = dtFecha.Value
        Dim sFecha As String = pffFecha(dtFechaAnt, "FSL", True)
        If txFecha.Text <> sFecha Then
            txFecha.Text = sFecha
            AP_Ejercicio_Periodo = dtFechaAnt.Month
            pfrEM_Periodo()
            Dim iValor As Long = pfrPol_Numero(cbTipoPoliza.SelectedValue, -1)
            sFecha = Format(iValor, "#,##0")
            If txNumPoliza.Text <> sFecha Then txNumPoliza.Text = sFecha
            txPeriodo.Text = pfrPol_PeriodoTxt(False, #1/1/1900#, #1/1/1900#)
            boCambios = True
        End If
        boEnProceso = False
    End Sub

    Public Sub subDatosPagos(ByRef aDatosPago() As String, iDatosPago As Integer, iTipoMov As String, iRenglon As Integer)
        ' With iTipoMov 0, copies the payment at iDatosPago into a 17-slot array; any other value
        ' writes the array back in the same field order.
        If iTipoMov = 0 Then
            ReDim aDatosPago(16)
            aDatosPago(0) = aPagos(iDatosPago).IdCompl
            aDatosPago(1) = aPagos(iDatosPago).IdCtaBan
            aDatosPago(2) = aPagos(iDatosPago).TipoCompl
            aDatosPago(3) = aPagos(iDatosPago).TipoFormaPago
            aDatosPago(4) = aPagos(iDatosPago).NumDoc
            aDatosPago(5) = aPagos(iDatosPago).RFC
            aDatosPago(6) = aPagos(iDatosPago).Nombre
            aDatosPago(7) = aPagos(iDatosPago).Fecha
            aDatosPago(8) = aPagos(iDatosPago).Monto
            aDatosPago(9) = aPagos(iDatosPago).Moneda
            aDatosPago(10) = aPagos(iDatosPago).TipoCmbio
            aDatosPago(11) = aPagos(iDatosPago).BanEmisNal
            aDatosPago(12) = aPagos(iDatosPago).BanEmisExt
            aDatosPago(13) = aPagos(iDatosPago).CtaOri
            aDatosPago(14) = aPagos(iDatosPago).BancoDestNal
            aDatosPago(15) = aPagos(iDatosPago).BancoDestExt
            aDatosPago(16) = aPagos(iDatosPago).CtaDest
        Else
            ' An index of -1 appends a payment with default values and stores its new index in the
            ' grid row's payment cell, linking the row to it.
            If iDatosPago = -1 Then
                iPagos += 1
                ReDim Preserve aPagos(iPagos)
                iDatosPago = iPagos
                aPagos(iPagos) = New modDef.Pol_Compl_Pagos(-1, 0, "CH", "98", "", "", "", DateTime.Today, 0, "MXN", 1, "",
                                                       "", "", "", "", "")
                grdPoliza.Rows(iRenglon).Cells(colIdMovCompl_Pago.Name).Value = iPagos
            End If
            ' The two id fields go through CLng, so non-numeric text there raises an error; the
            ' other fields use implicit conversion.
            aPagos(iDatosPago).IdCompl = CLng(aDatosPago(0))
            aPagos(iDatosPago).IdCtaBan = CLng(aDatosPago(1))
            aPagos(iDatosPago).TipoCompl = aDatosPago(2)
            aPagos(iDatosPago).TipoFormaPago = aDatosPago(3)
            aPagos(iDatosPago).NumDoc = aDatosPago(4)
            aPagos(iDatosPago).RFC = aDatosPago(5)
            aPagos(iDatosPago).Nombre = aDatosPago(6)
            aPagos(iDatosPago).Fecha = aDatosPago(7)
            aPagos(iDatosPago).Monto = aDatosPago(8)
            aPagos(iDatosPago).Moneda = aDatosPago(9)
            aPagos(iDatosPago).TipoCmbio = aDatosPago(10)
            aPagos(iDatosPago).BanEmisNal = aDatosPago(11)
            aPagos(iDatosPago).BanEmisExt = aDatosPago(12)
            aPagos(iDatosPago).CtaOri = aDatosPago(13)
            aPagos(iDatosPago).BancoDestNal = aDatosPago(14)
            aPagos(iDatosPago).BancoDestExt = aDatosPago(15)
            aPagos(iDatosPago).CtaDest = aDatosPago(16)
            ' Refreshes button states, because an appended payment changes iPagos.
            subVerificarEstado()
        End If
    End Sub
End Class

' Loads one accounting voucher (Póliza) into the form and keeps the form's controls in step with
' its state. subCargarDatos picks the row by a relative move, by a stored position or by the
' stored id IdPolizaAct. It then reloads that voucher's movements, payment complements
' (aPagos/iPagos) and CFDIs (aCFDIs/iCFDI), fills the header and grdPoliza, and calls
' subVerificarTotales and subVerificarEstado in that order. subVerificarEstado derives every
' button's visibility and enablement from iEstado, AP_Cierre_Ejercicio, the loaded counts and the
' grid position. The public methods let outside code refresh, switch voucher, read the CFDI list,
' or read and write payment complement data in the shared aPagos array.
Imports ACECalCore
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmPol_Cons
    Inherits Form

#Region "Poliza"

#Region "Datos"

    ''' <summary>
    ''' Returns False on success and True whenever it stops early: a failed load, a closed form or a
    ''' runtime error. A nonzero iMov moves relative to iPolizaRegAct, clamped to the table. For
    ''' example, position 3 with iMov -5 gives -2, which becomes 0; with 10 rows, iMov +20 gives 9.
    ''' An iMov of 0 keeps the voucher named by IdPolizaAct.
    ''' </summary>
    Private Function subCargarDatos(ByVal iMov As Integer) As Boolean

        Dim drRowPol As DataRow
        Dim drRowMov As Object
        Dim iPosicion As Long
        Dim bln As Boolean
        Dim iReg As Long
        Dim sFiltro, sWh, sTexto As String

        ' Any runtime error jumps to L2, which shows the error number and text and returns True.
        On Error GoTo L2

        boErrorDatos = False

        'se carga el adaptador
        adapterPol.Fill(dsPol, "Poliza")

        ' Each load resets to consult mode and empties both lists. The counts iCFDI and iPagos use
        ' -1 for "none", and later code uses them as loop upper bounds and as the >= 0 tests in
        ' subVerificarEstado.
        iPosicion = 0
        iEstado = ACE_ESTADO.CONSULTA
        ReDim aCFDIs(0 To 14, 0 To 0)
        iCFDI = -1
        ReDim aPagos(0 To 0)
        iPagos = -1

        'se desplazan los registros
        If iMov <> 0 Then

            'se obtiene la posición
            iPosicion = iPolizaRegAct + iMov
            ' With an empty table the upper clamp gives -1, so the Rows(-1) access below raises
            ' and ends in L2.
            If iPosicion < 0 Then
                iPosicion = 0
            ElseIf iPosicion > dsPol.Tables("Poliza").Rows.Count - 1 Then
                iPosicion = dsPol.Tables("Poliza").Rows.Count - 1
            End If

            'se obtiene el registro
            drRowPol = dsPol.Tables("Poliza").Rows(iPosicion)

            'se fija el registro actual
            iPolizaRegAct = iPosicion
            IdPolizaAct = drRowPol("IdPoliza")

        ElseIf IdPolizaAct = 0 Or IdPolizaAct = -1 Then

            ' With no current id (0 or -1), the remembered row position is clamped into range and
            ' its IdPoliza becomes current.
            If iPolizaRegAct > dsPol.Tables("Poliza").Rows.Count - 1 Then
                iPolizaRegAct = dsPol.Tables("Poliza").Rows.Count - 1
            ElseIf iPolizaRegAct < 0 Then
                iPolizaRegAct = 0
            End If
            drRowPol = dsPol.Tables("Poliza").Rows(iPolizaRegAct)
            IdPolizaAct = drRowPol("IdPoliza")

        Else

            'se consulta el registro actual
            drRowPol = dsPol.Tables("Poliza").Rows.Find(IdPolizaAct)

            'se obtiene la posición del registro
            iPolizaRegAct = drRowPol.Table.Rows.IndexOf(drRowPol)

        End If

        ' boActPendiente is set by subActualizar when a refresh arrives during editing. In that
        ' case the voucher table is refetched: by period, or with the filter IdPoliza = -1 when
        ' AP_Ejercicio_PerTipo is 0. The current id is then found again, so iPolizaRegAct matches
        ' the new table.
        If boActPendiente = True Then

            boActPendiente = False

            'se filtran los movimientos
            sWh = "(Periodo = " & AP_Ejercicio_Periodo & ")"
            If AP_Ejercicio_PerTipo = 0 Then sWh = "IdPoliza = -1"
            If pfrPol_DataSet(adapterPol, dsPol, sWh) Then Return True

            ' An empty result shows a message naming the exercise or the period and closes the
            ' form with boGuardado False.
            If dsPol.Tables("Poliza").Rows.Count = 0 Then

                If AP_Ejercicio_PerTipo = 0 Then
                    sFiltro = "No se pueden localizar Pólizas en el ejercicio actual"
                Else
                    sFiltro = "No se pueden localizar Pólizas en el período actual"
                End If
                MsgBox("Error al cargar los datos de la Póliza" & vbNewLine & sFiltro, MsgBoxStyle.Critical, Me.Text)
                bln = False
                GoTo L1
L1:
                boGuardado = False
                Me.Close()
                Return True
            End If

            'se consulta el registro actual
            drRowPol = dsPol.Tables("Poliza").Rows.Find(IdPolizaAct)

            'se obtiene la posición del registro
            iPolizaRegAct = drRowPol.Table.Rows.IndexOf(drRowPol)

        End If

        'se posiciona la poliza en el combo
        cbPoliza.SelectedValue = IdPolizaAct

        'se determina el diario 20120335
        boDiarioVentas = False

        'se filtran los movimientos
        sWh = "IdPoliza = " & IdPolizaAct
        'se cargan los movimientos
        If pfrPolMovCC_DataSet3(adapterPolMov, dsPolMov, sWh) Then
            ' A True result from a loader means failure, and the load ends with True before any
            ' control is touched.
            Return True
        End If

        'se carga el complement pago 20201112
        If pfrPol_Compl_Pagos_Consulta(aPagos, iPagos, IdPolizaAct) Then
            ' Fills aPagos and iPagos for this voucher; the loop below then links each complement
            ' to its bank account.
            Return True
        End If

        'se obtienen los datos de la cabecera
        txID_Poliza.Text = IdPolizaAct

        'se obtiene el tipo de póliza
        sTexto = pfrEM_TipoPolizaStr(drRowPol("TipoPoliza"))
        ' FindStringExact returns -1 for an unknown type name, so the combo falls back to its
        ' first entry.
        iReg = cbTipoPoliza.FindStringExact(sTexto)
        If iReg < 0 Then iReg = 0

        'se fija el tipo de póliza en el control
        cbTipoPoliza.SelectedIndex = iReg
        txTipoPoliza.Text = sTexto
        ' Shown with thousands separators, e.g. 1234 becomes "1,234".
        iReg = drRowPol("NumPoliza")
        txNumPoliza.Text = Format(iReg, "#,##0")
        'se obtiene la fecha 20190427
        If drRowPol("FechaPoliza") > dtFecha.MaxDate Then
            ' The picker range is widened to include the voucher date first, because setting Value
            ' outside MinDate..MaxDate raises an exception.
            dtFecha.MaxDate = drRowPol("FechaPoliza")
        ElseIf drRowPol("FechaPoliza") < dtFecha.MinDate Then
            dtFecha.MinDate = drRowPol("FechaPoliza")
        End If
        dtFecha.Value = drRowPol("FechaPoliza")
        txFecha.Text = pffFecha(dtFecha.Value, "FSL", True)

        'se obtienen los datos de los movimientos
        txConceptoPoliza.Text = drRowPol("Concepto")

        'se quita la bandera de grdPoliza
        grdPoliza.AllowUserToAddRows = False

        'se eliminan las filas del grid
        grdPoliza.Rows.Clear()

        'se agregan los movimientos al grid
        For Each drRowMov In dsPolMov.Tables("Poliza_Movimiento").Rows

            'se verifica si las pólizas son del diario de ventas
            If IsDBNull(drRowMov("CtaEspecial")) = False Then
                ' A movement whose CtaEspecial is "CL.A" flags boDiarioVentas. subVerificarEstado
                ' uses that flag to label the create buttons Ingreso instead of Egreso.
                If drRowMov("CtaEspecial") IsNot Nothing Then
                    If drRowMov("CtaEspecial") = "CL.A" Then
                        boDiarioVentas = True
                    End If
                End If
            End If
            'se agrega una fila

            grdPoliza.Rows.Add()

            'se determina la posición
            iPosicion = grdPoliza.Rows.Count - 1

            'se obtiene el id
            grdPoliza.Rows(iPosicion).Cells(colIdMovPol.Name).Value = drRowMov("IdMovPoliza")
            ' When IdMovCFDI is -1 the cell value comes from pfrPolMov_MovCFDIs, looked up by
            ' voucher and movement id; otherwise the stored value is used.
            If drRowMov("IdMovCFDI") = -1 Then
                grdPoliza.Rows(iPosicion).Cells(colIdXML.Name).Value = pfrPolMov_MovCFDIs(IdPolizaAct, drRowMov("IdMovPoliza"))
            Else
                grdPoliza.Rows(iPosicion).Cells(colIdXML.Name).Value = drRowMov("IdMovCFDI")
            End If
            ' Holds the payment complement id that subVerificarEstado reads to enable cmdSAT_Pago.
            ' A value of -1 is blanked further down.
            grdPoliza.Rows(iPosicion).Cells(colIdMovCompl_Pago.Name).Value = drRowMov("IdMovComplPA")

            'se obtiene el número de cuenta
            grdPoliza.Rows(iPosicion).Cells(colNumCuenta.Name).Value = drRowMov("IdCta")

            'se obtienen los nombre de la cuenta
            grdPoliza.Rows(iPosicion).Cells(colNomCuenta.Name).Value = drRowMov("IdCta")

            'se obtienen los datos del movimiento
            grdPoliza.Rows(iPosicion).Cells(colConcepto.Name).Value = drRowMov("Concepto")
            ' Zero amounts are shown as blank cells, so each row normally shows a single side.
            If drRowMov("Debe") <> 0 Then
                grdPoliza.Rows(iPosicion).Cells(colDebe.Name).Value = drRowMov("Debe")
            Else
                grdPoliza.Rows(iPosicion).Cells(colDebe.Name).Value = ""
            End If
            If drRowMov("Haber") <> 0 Then
                grdPoliza.Rows(iPosicion).Cells(colHaber.Name).Value = drRowMov("Haber")
            Else
                grdPoliza.Rows(iPosicion).Cells(colHaber.Name).Value = ""
            End If

            'se verifica si la fila anterior tiene valores
            If drRowMov("Debe") = 0 And drRowMov("Haber") = 0 Then
                ' A row with both amounts zero still shows "0.00" on one side. The first row uses
                ' Debe. A later row uses Haber when the previous row's Haber is blank, otherwise
                ' Debe. For example, if the previous row has Debe 500 and a blank Haber, this row
                ' shows Haber 0.00.
                If iPosicion = 0 Then
                    grdPoliza.Rows(iPosicion).Cells(colDebe.Name).Value = "0.00"
                Else
                    If grdPoliza.Rows(iPosicion - 1).Cells(colHaber.Name).Value.ToString = "" Then
                        grdPoliza.Rows(iPosicion).Cells(colHaber.Name).Value = "0.00"
                    Else
                        grdPoliza.Rows(iPosicion).Cells(colDebe.Name).Value = "0.00"
                    End If
                End If
            End If

            'se carga el id del pago
            If drRowMov("IdMovComplPA") <> 0 And iPagos >= 0 Then
                ' Every complement whose IdCompl equals this movement's IdMovComplPA takes the
                ' movement's account as IdCtaBan, which subDatosPagos later hands back at index 1.
                For iReg = 0 To iPagos
                    If aPagos(iReg).IdCompl = drRowMov("IdMovComplPA") Then aPagos(iReg).IdCtaBan = drRowMov("IdCta")
                Next
            End If
            If drRowMov("IdMovComplPA") = -1 Then
                grdPoliza.Rows(iPosicion).Cells(colIdMovCompl_Pago.Name).Value = ""
            End If

        Next

        'se obtiene el período
        If AP_Ejercicio_PerTipo = 0 Then
            ' With a whole-exercise period type, the period becomes the voucher's month and
            ' pfrEM_Periodo runs before the period text is built.
            AP_Ejercicio_Periodo = dtFecha.Value.Month
            pfrEM_Periodo()
        End If
        txPeriodo.Text = pfrPol_PeriodoTxt(True, dtFecha.MinDate, dtFecha.MaxDate)

        '20201112
        pfrCFDI_Cargar(IdPolizaAct, iCFDI, aCFDIs)

        ' Totals are checked before the state refresh, and both run after the CFDI and payment
        ' counts are loaded because subVerificarEstado depends on them.
        Call subVerificarTotales(0, 0)

        Call subVerificarEstado(True)

        ' Builds the author line from IdUsuarioAlta and FechaRegistro, and adds a
        ' last-modification line only when IdUsuarioUMod is positive.
        Dim iSubNum As Long = drRowPol("IdUsuarioAlta")
        bln = False
        Dim bln2 As Boolean = False
        Dim sUser As String = ""
        sTexto = pfrUS_Nombre(iSubNum, bln, bln2, sUser)
        sTexto = "Elaboró: " & sTexto & ", " & pffFecha(drRowPol("FechaRegistro"), "FSL", True)
        If drRowPol("IdUsuarioUMod") > 0 Then
            iSubNum = drRowPol("IdUsuarioUMod")
            bln = False
            bln2 = False
            sUser = ""

            sTexto = sTexto & vbNewLine & "Última modificación: " & pfrUS_Nombre(iSubNum, bln2, bln, sUser) & ", " & pffFecha(drRowPol("FechaUMod"), "FSL", True)
        End If
        lbElab.Text = sTexto
        ' Anchors the label 5 px from the right edge and 1 px from the bottom of panPol_Totales,
        ' using its width after the new text.
        lbElab.Left = panPol_Totales.Width - lbElab.Width - 5
        lbElab.Top = panPol_Totales.Height - lbElab.Height - 1

        'se termina la ejecución de la consulta
        subCargarDatos = False
        Exit Function


' Resume L4 clears the error state before the function returns True.
L2:
        MsgBox("Error al cargar los datos de la Póliza" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        bln = False
        Resume L4
L4:
        subCargarDatos = True

    End Function

    ''' <summary>
    ''' With boVerifTotal False, only the voucher-type controls and the movement buttons are
    ''' refreshed. On Error Resume Next skips any failing line so the remaining controls still get
    ''' set. iNumEje first holds the voucher count and is later reused as the grid's current row
    ''' index.
    ''' </summary>
    Private Sub subVerificarEstado(ByVal boVerifTotal As Boolean)

        On Error Resume Next

        Dim iNumEje As Integer = dsPol.Tables("Poliza").Rows.Count

        If boVerifTotal = True Then
            'se habilitan los controles de acuerdo al estado
            '20201109
            cmdGuardar.Enabled = iEstado <> ACE_ESTADO.CONSULTA And AP_Cierre_Ejercicio = False
            cmdGuardar.Visible = iEstado <> ACE_ESTADO.CONSULTA
            'cmdGuardar2 y cmdCreaIE
            cmdGuardar2.Enabled = iEstado <> ACE_ESTADO.CONSULTA And cbTipoPoliza.Text = "Diario" And AP_Cierre_Ejercicio = False
            cmdGuardar2.Visible = iEstado <> ACE_ESTADO.CONSULTA And cbTipoPoliza.Text = "Diario"
            cmdGuardar2.Text = "Guardar y crear Póliza de " & If(boDiarioVentas, "Ingreso", "Egreso")
            cmdDeshacer.Enabled = iEstado <> ACE_ESTADO.CONSULTA
            cmdDeshacer.Visible = iEstado <> ACE_ESTADO.CONSULTA
            cmdModificar.Enabled = iEstado = ACE_ESTADO.CONSULTA And AP_Cierre_Ejercicio = False
            cmdModificar.Visible = iEstado = ACE_ESTADO.CONSULTA
            cmdCreaIE.Visible = iEstado = ACE_ESTADO.CONSULTA And cbTipoPoliza.Text = "Diario" And AP_Cierre_Ejercicio = False
            cmdCreaIE.Text = "Crear Póliza " & If(boDiarioVentas, "Ingreso", "Egreso")
            Me.cmdCreaIE_Movs.Text = "Crea Póliza con Movimiento de Banco por " & If(boDiarioVentas, "Ingreso", "Egreso")
            '20210113
            cmdXML.Visible = iEstado <> ACE_ESTADO.CONSULTA
            ' With 5 vouchers at position 4, Primera and Anterior are enabled while Siguiente and
            ' Ultima are disabled.
            cmdPol_Primera.Enabled = iPolizaRegAct >= 1
            cmdPol_Anterior.Enabled = iPolizaRegAct >= 1
            cmdPol_Siguiente.Enabled = iPolizaRegAct < iNumEje - 1
            cmdPol_Ultima.Enabled = iPolizaRegAct < iNumEje - 1
            'se desplazan los registros
            cmdPol_Primera.Visible = iEstado = ACE_ESTADO.CONSULTA
            cmdPol_Anterior.Visible = iEstado = ACE_ESTADO.CONSULTA
            cmdPol_Siguiente.Visible = iEstado = ACE_ESTADO.CONSULTA
            cmdPol_Ultima.Visible = iEstado = ACE_ESTADO.CONSULTA
            'se realizan acciones
            cmdPol_Eliminar.Visible = iEstado = ACE_ESTADO.CONSULTA And AP_Cierre_Ejercicio = False
            cmdPol_Nuevo.Visible = iEstado = ACE_ESTADO.CONSULTA And AP_Cierre_Ejercicio = False
            tsssss2.Visible = iEstado = ACE_ESTADO.CONSULTA

            'se verifica si se agregan filas
            grdPoliza.AllowUserToAddRows = iEstado <> ACE_ESTADO.CONSULTA

            'se verifica si se quita el combo
            cbPoliza.Enabled = iEstado = ACE_ESTADO.CONSULTA
            cbPoliza.Visible = iEstado = ACE_ESTADO.CONSULTA
            lbPoliza.Visible = iEstado = ACE_ESTADO.CONSULTA
            'se verifica si se quita el combo
            cbMostrarPeriodo.Enabled = iEstado = ACE_ESTADO.CONSULTA
            cbMostrarPeriodo.Visible = iEstado = ACE_ESTADO.CONSULTA
            lbMostrarPeriodo.Visible = iEstado = ACE_ESTADO.CONSULTA

            'se habilitan los datos de la póliza
            cbTipoPoliza.Enabled = iEstado > ACE_ESTADO.MODIFICAR And iCFDI < 0 And iPagos < 0
            cbTipoPoliza.Visible = iEstado > ACE_ESTADO.MODIFICAR And iCFDI < 0 And iPagos < 0
            lbTipoPoliza.Visible = iEstado > ACE_ESTADO.CONSULTA

            ' Textboxes default to read-only in consult mode. The id box is always hidden, the
            ' period and type boxes are always read-only, and the number box is hidden whenever
            ' read-only. Read-only boxes are painted AliceBlue.
            For Each ctr As TextBox In panPol_Datos.Controls.OfType(Of TextBox)()
                Dim boReadOnly As Boolean = iEstado = ACE_ESTADO.CONSULTA
                Select Case ctr.Name
                    Case txID_Poliza.Name
                        ctr.Visible = False
                        boReadOnly = True
                    Case txPeriodo.Name
                        boReadOnly = True
                    Case txNumPoliza.Name
                        ctr.Visible = Not boReadOnly
                        lbNumPoliza.Visible = Not boReadOnly
                    Case txTipoPoliza.Name
                        boReadOnly = True
                        ' And binds tighter than Or. The box shows in MODIFICAR, or when CFDIs or
                        ' payments exist and the state is above MODIFICAR.
                        ctr.Visible = iEstado = ACE_ESTADO.MODIFICAR Or (iCFDI >= 0 Or iPagos >= 0) And iEstado > ACE_ESTADO.MODIFICAR
                End Select
                ctr.ReadOnly = boReadOnly
                ctr.BackColor = IIf(boReadOnly, Color.AliceBlue, Color.White)
            Next

            'se habilita grdPoliza
            grdPoliza.ReadOnly = iEstado = ACE_ESTADO.CONSULTA

            'se habilita la columna Id
            colNumCuenta.ReadOnly = iEstado = ACE_ESTADO.CONSULTA
            colNomCuenta.ReadOnly = iEstado = ACE_ESTADO.CONSULTA
            colConcepto.ReadOnly = iEstado = ACE_ESTADO.CONSULTA
            colDebe.ReadOnly = iEstado = ACE_ESTADO.CONSULTA
            colHaber.ReadOnly = iEstado = ACE_ESTADO.CONSULTA
            'se verifica si se quitan los botones
            '20200103
            cmdMov_Elim.Visible = iEstado <> ACE_ESTADO.CONSULTA
            cmdMov_Nuevo.Enabled = iEstado <> ACE_ESTADO.CONSULTA

            '20201109
            lbElab.Visible = iEstado = ACE_ESTADO.CONSULTA


            '20210115
            cmdCFDI.Visible = iCFDI >= 0 Or iEstado = ACE_ESTADO.CONSULTA

            cmdPDF.Visible = iEstado = ACE_ESTADO.CONSULTA
            cmdImpPoliza.Visible = False ' se deshabilita 20180417
            cmdCFDI_Carga.Visible = iEstado <> ACE_ESTADO.CONSULTA

            cmdExportar.Visible = iEstado = ACE_ESTADO.CONSULTA

        Else
            'se habilitan los datos de la póliza
            cbTipoPoliza.Enabled = iEstado > ACE_ESTADO.MODIFICAR And iCFDI < 0 And iPagos < 0
            cbTipoPoliza.Visible = iEstado > ACE_ESTADO.MODIFICAR And iCFDI < 0 And iPagos < 0
            txTipoPoliza.Visible = iEstado = ACE_ESTADO.MODIFICAR Or (iCFDI >= 0 Or iPagos >= 0) And iEstado > ACE_ESTADO.MODIFICAR
        End If

        'se determinan los estados de los botones de movimientos
        iNumEje = 0
        Dim iPosicion As Integer = 0
        ' iPosicion is the grid row count. In editing states AllowUserToAddRows adds a placeholder
        ' row, which the iPosicion - 1 tests exclude. For example, 4 rows with index 3 current
        ' disables Siguiente, Ultimo, Elim and Nuevo.
        If grdPoliza.CurrentRow Is Nothing = False Then
            iNumEje = grdPoliza.CurrentRow.Index
            iPosicion = grdPoliza.Rows.Count
        End If
        cmdMov_Primero.Enabled = iNumEje > 0
        cmdMov_Anterior.Enabled = iNumEje > 0
        cmdMov_Siguiente.Enabled = iNumEje < iPosicion - 1
        cmdMov_Ultimo.Enabled = iNumEje < iPosicion - 1
        'se verifica si se habilita el botón de elimnar
        cmdMov_Elim.Enabled = iNumEje < iPosicion - 1 And iEstado <> ACE_ESTADO.CONSULTA
        cmdMov_Nuevo.Enabled = iNumEje < iPosicion - 1 And iEstado <> ACE_ESTADO.CONSULTA
        lbMovs.Text = "Movimientos :  " & iNumEje + 1 & " de " & iPosicion


        ' The SAT payment button appears only for Egreso vouchers. In consult mode it also needs a
        ' loaded complement; in states above consult it needs nothing more.
        cmdSAT_Pago.Visible = cbTipoPoliza.Text = "Egreso" AndAlso If(iEstado = ACE_ESTADO.CONSULTA, iPagos >= 0, iEstado > ACE_ESTADO.CONSULTA)

        If (cbTipoPoliza.Text = "Egreso") = False Then
            cmdSAT_Pago.Enabled = False
        Else
            ' While editing it is enabled on every row except the placeholder. In consult mode it
            ' is enabled only when the current row holds a nonzero complement id.
            If iEstado > ACE_ESTADO.CONSULTA Then
                If iNumEje + 1 < iPosicion Then
                    cmdSAT_Pago.Enabled = True
                Else
                    cmdSAT_Pago.Enabled = False
                End If
            Else
                Dim dbIdPago As Double = 0
                If grdPoliza.Rows.Item(iNumEje).Cells(colIdMovCompl_Pago.Name).Value Is Nothing = False AndAlso
                  grdPoliza.Rows.Item(iNumEje).Cells(colIdMovCompl_Pago.Name).Value.ToString <> "" Then
                    dbIdPago = grdPoliza.Rows.Item(iNumEje).Cells(colIdMovCompl_Pago.Name).Value
                End If
                cmdSAT_Pago.Enabled = dbIdPago <> 0
            End If
        End If
        If iEstado = ACE_ESTADO.CONSULTA Then chkQuitarCFDIsinMovs.Visible = False

    End Sub

    ''' <summary>
    ''' Returns True only when it closes the form. With boModPolizas False, the catalog is reloaded
    ''' with only Afectable = -1 accounts; a failed or empty load closes the form with boGuardado
    ''' True.
    ''' </summary>
    Public Function subActualizar(ByVal boModPolizas As Boolean,
                                  ByVal boSoloPoliza As Boolean)

        'se verifica si se modificó el catalogo de cuentas
        If boModPolizas = False Then

            'se destruye el recordset
            dsCC.Dispose()
            dsCC = Nothing

            'se carga el adaptador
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

            ' Both combo columns bind to the same table with IdCta as value, so one IdCta written
            ' by subCargarDatos shows as number and name.
            colNumCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
            colNumCuenta.DisplayMember = "NumCta"
            colNumCuenta.ValueMember = "IdCta"

            colNomCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
            colNomCuenta.DisplayMember = "NomCta"
            colNomCuenta.ValueMember = "IdCta"

            'se cargan los datos de registro
        ElseIf iEstado = ACE_ESTADO.CONSULTA Then
            ' In consult mode either the voucher is reloaded or subCtrIni(True) runs. While
            ' editing, only the CFDIs are reloaded, and boActPendiente defers the table refetch to
            ' the next subCargarDatos.
            If boSoloPoliza = True Then
                subCargarDatos(0)
            Else
                subCtrIni(True)
            End If

        Else
            If boSoloPoliza = True Then
                pfrCFDI_Cargar(IdPolizaAct, iCFDI, aCFDIs)
            End If
            boActPendiente = True

        End If
        Return False

    End Function

    ''' <summary>
    ''' Hands out the form's own CFDI array: array assignment shares the same array, so changes made
    ''' through aCFDI are seen here. It also returns the count (-1 when empty), the current id and
    ''' the displayed type text.
    ''' </summary>
    Public Sub subCFDIs(ByRef aCFDI(,) As String, ByRef iCantCFDIs As Integer, ByRef IdPoliza As Long, ByRef sTipoPoliza As String)

        aCFDI = aCFDIs
        iCantCFDIs = iCFDI
        IdPoliza = IdPolizaAct
        sTipoPoliza = txTipoPoliza.Text

    End Sub

    ''' <summary>
    ''' While editing, a different voucher is refused with a message and focus is left unchanged;
    ''' the same id passes through. In consult mode the new id is loaded before the form is focused.
    ''' </summary>
    Public Sub subSelecciona(ByVal IdPolizaNueva As Long)

        If iEstado <> ACE_ESTADO.CONSULTA Then
            If IdPolizaAct <> IdPolizaNueva Then
                MsgBox("La Póliza actual se encuentra en una modificación y no puede ser cancelada para seleccionar una póliza diferente", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If
        Else
            IdPolizaAct = IdPolizaNueva
            subCargarDatos(0)
        End If
        MyBase.Select()

    End Sub

    '20201112
    Public Sub subDatosPagos(ByRef aDatosPago() As String, ByVal iDatosPago As Integer, ByVal iTipoMov As String, ByVal iRenglon As Integer)

        ' An iTipoMov of 0 reads complement iDatosPago into a 17-element string array (indexes 0
        ' to 16) in fixed field order. Any other value writes the array back, and the write uses
        ' the same order.
        If iTipoMov = 0 Then
            'consulta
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

            Exit Sub

        End If

        'se determina si es nuevo
        If iDatosPago = -1 Then

            'se incrementa el número de complementos
            iPagos += 1

            'se redimensiona el arreglo
            ReDim Preserve aPagos(iPagos)
            ' An iDatosPago of -1 appends a complement with default values and stores -(iPagos)-1
            ' in the grid row as a temporary id. For example, the first added complement (iPagos
            ' 0) gets -1 and the second gets -2.
            iDatosPago = iPagos

            'se adicionan los datos
            aPagos(iPagos) = New modDef.Pol_Compl_Pagos(-1, 0, "CH", "98", "", "", "", Date.Today, 0, "MXN", 1, "", "", "", "", "", "")

            'se actualiza el talón del id del complemento
            grdPoliza.Rows(iRenglon).Cells(colIdMovCompl_Pago.Name).Value = (iPagos * -1) - 1

        End If

        ' Monto and TipoCmbio go through CDbl, so non-numeric text raises here; the other fields
        ' are assigned as given.
        aPagos(iDatosPago).IdCompl = aDatosPago(0)
        aPagos(iDatosPago).IdCtaBan = aDatosPago(1)
        aPagos(iDatosPago).TipoCompl = aDatosPago(2)
        aPagos(iDatosPago).TipoFormaPago = aDatosPago(3)
        aPagos(iDatosPago).NumDoc = aDatosPago(4)
        aPagos(iDatosPago).RFC = aDatosPago(5)
        aPagos(iDatosPago).Nombre = aDatosPago(6)
        aPagos(iDatosPago).Fecha = aDatosPago(7)
        aPagos(iDatosPago).Monto = CDbl(aDatosPago(8))
        aPagos(iDatosPago).Moneda = aDatosPago(9)
        aPagos(iDatosPago).TipoCmbio = CDbl(aDatosPago(10))
        aPagos(iDatosPago).BanEmisNal = aDatosPago(11)
        aPagos(iDatosPago).BanEmisExt = aDatosPago(12)
        aPagos(iDatosPago).CtaOri = aDatosPago(13)
        aPagos(iDatosPago).BancoDestNal = aDatosPago(14)
        aPagos(iDatosPago).BancoDestExt = aDatosPago(15)
        aPagos(iDatosPago).CtaDest = aDatosPago(16)

        ' The refresh follows the write because iPagos >= 0 now locks the type combo and changes
        ' the SAT payment button.
        subVerificarEstado(True)

    End Sub

#End Region

#End Region

End Class

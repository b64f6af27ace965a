Imports System.Data.OleDb

Partial Public Class frmPol_Cons
    Inherits System.Windows.Forms.Form

#Region " Variables Globales "

#End Region

#Region " Controles "
#End Region

#Region " Eliminar Póliza "
    ''' <summary>
    ''' Voids the current entry: clears its movements, removes its CFDIs and blanks the header row,
    ''' keeping both ids. Refused when the fiscal year is closed or the form is not in consult mode.
    ''' </summary>
    Private Sub cmdPol_Eliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPol_Eliminar.Click
        Dim MiCommandBuilder As OleDbCommandBuilder
        Dim boPolEsq As Boolean
        Dim dsPolMovDelete As DataSet
        Dim adapterPolMovDelete As OleDbDataAdapter
        Dim aRowsPolMov() As DataRow
        Dim sFltPolMov As String
        Dim i As Integer
        Dim rowPol As DataRow

        ' Any runtime error shows the message and leaves; nothing written before it is undone.
        On Error GoTo Err_cmdEliminar_Click

        If AP_Cierre_Ejercicio = True Then
            MsgBox("El ejercicio actual se encuentra cerrado y no se pueden modificar ni elaborar nuevas pólizas", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        If iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub       'Salir si está en proceso de modificación

        ' Fill refreshes dsPol so Rows.Find sees the latest rows; Find needs the table to have a
        ' primary key.
        adapterPol.Fill(dsPol, "Poliza")    'Actualizar DataSet de Póliza con el último registro  
        rowPol = dsPol.Tables("Poliza").Rows.Find(IdPolizaAct)

        If rowPol Is Nothing Then
            MsgBox("No se puede localizar la Póliza seleccionada", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        '-- Confirmar Eliminar Póliza
        If MsgBox("¿ Desea confirmar la eliminación de la Póliza de " & cbTipoPoliza.Text & " con número " & txNumPoliza.Text & " del Período: " & txPeriodo.Text & " ?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
            sFltPolMov = "IdPoliza = " & rowPol("IdPoliza")

            '-- Rutina de Borrado para CONSERVAR IdPoliza_Movimiento
            adapterPolMovDelete = New OleDbDataAdapter : dsPolMovDelete = New DataSet
            ' Loads every movement with no filter; the rows of this entry are picked by the Select
            ' below. A True result ends the handler with nothing changed.
            If pfrPolMov_DataSet(adapterPolMovDelete, dsPolMovDelete, "") Then Exit Sub

            aRowsPolMov = dsPolMovDelete.Tables("Poliza_Movimiento").Select(sFltPolMov)

            '-- Configurar Ejercicio Actual
            If AP_Ejercicio_PerTipo = 0 Then AP_Ejercicio_Periodo = dtFecha.Value.Month
            i = AP_Ejercicio_Periodo

            MiCommandBuilder = New OleDbCommandBuilder(adapterPolMovDelete)
            For Each rowAdaptPolMov As DataRow In aRowsPolMov
                'Movimiento Procesado
                MiCommandBuilder = New OleDbCommandBuilder(adapterPolMovDelete)
                ' Movements are blanked rather than deleted so their IdPoliza_Movimiento values
                ' stay in use; IdPoliza = 0 detaches them from the entry.
                rowAdaptPolMov.BeginEdit()
                rowAdaptPolMov("IdPoliza") = 0
                rowAdaptPolMov("IdCta") = 0
                rowAdaptPolMov("Concepto") = "-"
                rowAdaptPolMov("Debe") = 0
                rowAdaptPolMov("Haber") = 0
                rowAdaptPolMov("Moneda") = "MXP"
                rowAdaptPolMov("TipCamb") = 0
                rowAdaptPolMov("MovVerif") = 0
                rowAdaptPolMov("IdMovCFDI") = 0
                rowAdaptPolMov("IdMovComplFA") = 0
                rowAdaptPolMov("IdMovComplPA") = 0
                rowAdaptPolMov.EndEdit()

                ' Each row is written as soon as it is cleared; if a later step fails, the handler
                ' exits with earlier rows already blanked and the entry header unchanged.
                adapterPolMovDelete.Update(dsPolMovDelete, "Poliza_Movimiento") 'grabar la tabla Poliza_Movimiento
                dsPolMovDelete.AcceptChanges()
            Next

            aRowsPolMov = Nothing

            '-- Verificar Póliza de Esquema
            boPolEsq = False
            ' A single loaded row means this was the only entry, so after voiding there is nothing
            ' to show and the form closes.
            If dsPol.Tables("Poliza").Rows.Count = 1 Then boPolEsq = True

            '-- Eliminar CFDIs
            pfrEM_Config_Guardar("OpT_Calc", "-1")
            pfrCFDI_Eliminar(rowPol("IdPoliza"))

            '-- Borrado de la Póliza (se conserva el IdPoliza)
            MiCommandBuilder = New OleDbCommandBuilder(adapterPol)
            ' The header row is kept and blanked, with its dates set to 1 January 1900, so the
            ' IdPoliza stays taken.
            With rowPol
                .BeginEdit()
                .Item("Concepto") = "-"
                .Item("TipoSAT") = "-"
                .Item("FechaRegistro") = DateSerial(1900, 1, 1)
                .Item("IdUsuarioAlta") = 0
                .Item("IdUsuarioUMod") = 0
                .Item("FechaUMod") = DateSerial(1900, 1, 1)
                .EndEdit()
            End With

            ' Written only after the CFDI removal, so an error raised there leaves the header as
            ' it was.
            adapterPol.Update(dsPol, "Poliza") 'grabar la tabla Poliza
            dsPol.AcceptChanges()

            pfaActualiza("Poliza", Me.Name)

            '-- Ver si se regresa a Menú o se muestra la siguiente Póliza
            If boPolEsq = True Then
                Me.Close()      'Regresar al menú
            Else
                'Mostrar la siguiente Póliza
                subCtrIni(True)
            End If
        End If

        Exit Sub

Err_cmdEliminar_Click:

        MsgBox("Error al eliminar la Póliza" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)

        Dim boErrEliminar As Boolean = False
        Exit Sub
        Resume
    End Sub
#End Region

#Region " Comandos: Generales "
    ''' <summary>
    ''' Starts a new entry: loads an empty movement set, the affectable accounts and the entry
    ''' types, sets a default date and period, clears the grid and switches to state 2. Any loading
    ''' failure closes the form.
    ''' </summary>
    Private Sub cmdPol_Nuevo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPol_Nuevo.Click
        Dim sFiltroCC As String
        Dim sConfig As String
        Dim sTipoPol As String

        If AP_Cierre_Ejercicio Then
            MsgBox("El ejercicio actual se encuentra cerrado y no se pueden modificar ni elaborar nuevas pólizas", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        '== Verifica que esté en modo Despliegue
        If iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub

        boEnProceso = True
        ' -1 marks an entry not yet saved; the filter "IdPoliza = -1" below then loads an empty
        ' movement set.
        IdPolizaAct = ACE_NuevoRegistro

        '-- Configuración del Formulario
        '-- Asignación de DataAdapters y temporales
        If pfrPolMov_DataSet(adapterPolMov, dsPolMov, "IdPoliza = -1") Then
            Me.Close()
            Exit Sub
        End If

        '-- Filtros para las distintas tablas
        sFiltroCC = "Catalogo_Cuentas.Afectable = -1"

        '== Actualizar Catalogos de Cuentas Afectables
        If pfrCC_Afectables(True, Me.Name) Then
            Me.Close()
            Exit Sub
        End If

        '-- Actualizar archivo de TEMPORALES: DsCC = Catálogo de Cuentas
        If pfrCC_DataSet3(dsCC, sFiltroCC) Then
            Me.Close()
            Exit Sub
        End If

        ' With no affectable accounts the account columns would have nothing to choose from, so
        ' the form closes.
        If dsCC.Tables("Catalogo_Cuentas").Rows.Count < 1 Then
            MsgBox("No existen cuentas afectables en el Catálogo de Cuentas actual, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
            Me.Close()
            Exit Sub
        End If

        '-- Obtener el Status de Traspaso de Póliza
        sConfig = pfrEM_Config("POL_TF")
        ' Only the exact value "TX" switches date entry to the text box; anything else uses the
        ' picker.
        boTX_Fecha = (sConfig = "TX")

        Me.txFecha.Visible = boTX_Fecha
        Me.dtFecha.Visible = Not boTX_Fecha

        '-- Configuración Default del Formulario
        boEnProceso = True

        sConfig = pfrEM_Config("POL_TP")            '-- Obtener el Tipo de Póliza definido como Default
        ' An empty setting falls back to "ING".
        If sConfig = "" Then sConfig = "ING"

        If pfrEM_TipoPolizas(Me.cbTipoPoliza) Then
            Me.Close()
            Exit Sub
        End If

        sTipoPol = pfrEM_TipoPolizaStr(sConfig)

        Me.cbTipoPoliza.SelectedIndex = Constantes.cCmbSinNada
        Me.txTipoPoliza.Text = ""
        Me.txNumPoliza.Text = ""

        '-- Recuperar la fecha del sistema para evitar que marque el error de: El Valor es mayor a la Fecha Máxima de la escala
        If Date.Today > Me.dtFecha.MaxDate Then
            Me.dtFecha.Value = Me.dtFecha.MaxDate
        ElseIf Date.Today < Me.dtFecha.MinDate Then
            Me.dtFecha.Value = Me.dtFecha.MinDate
        Else
            ' Inside the range, January keeps today; any other month defaults to the last day of
            ' the previous month, so a day in March gives 28 or 29 February.
            With Date.Today
                If .Month = 1 Then
                    Me.dtFecha.Value = Date.Today
                Else
                    Me.dtFecha.Value = DateSerial(.Year, .Month, 1).AddDays(-1)
                End If

            End With
        End If

        If AP_Ejercicio_PerTipo = 0 Then
            AP_Ejercicio_Periodo = dtFecha.Value.Month
            pfrEM_Periodo()
        End If

        Me.txPeriodo.Text = pfrPol_PeriodoTxt(True, Me.dtFecha.MinDate, Me.dtFecha.MaxDate)

        Me.txFecha.Text = pffFecha(Me.dtFecha.Value, "FSL", True)
        Me.txConceptoPoliza.Text = ""

        '== CONFIGURACION DE LAS COLUMNAS DE ENTRADA AL GRID ==
        '-- Definir Encabezados por Columna del Grid
        '-- Columnas de Número y Nombre de Cuenta
        Me.colNumCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        Me.colNumCuenta.DisplayMember = "NumCta"
        Me.colNumCuenta.ValueMember = "IdCta"

        Me.colNomCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        Me.colNomCuenta.DisplayMember = "NomCta"
        Me.colNomCuenta.ValueMember = "IdCta"

        '-- Inicializar Detalle de la Póliza
        Me.grdPoliza.Rows.Clear()

        '-- Definir Diferentes Propiedades del Grid
        Me.grdPoliza.SelectionMode = DataGridViewSelectionMode.CellSelect
        Me.grdPoliza.MultiSelect = False
        Me.grdPoliza.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        Me.grdPoliza.AllowUserToResizeColumns = True
        Me.grdPoliza.AllowUserToResizeRows = False

        Me.grdPoliza.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        Me.grdPoliza.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.grdPoliza.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        '-- Verificar CFDIs (IdMovDoc, IdCFDI)
        ReDim aCFDIs(14, 0) : iCFDI = -1

        '-- Inicializa Información de los SAT Pago's de la Póliza
        iPagos = -1

        '-- Estado: Nuevo Registro
        iEstado = ACE_ESTADO.NUEVO
        subVerificarEstado(True)

        '-- Inicializar Totales
        subVerificarTotales(0, 0)

        ' boEnProceso is cleared only here, after grid, state and totals are set.
        boEnProceso = False
        boGuardado = False
    End Sub
#End Region

#Region " Comandos: Navegación "
    Private Sub cmdPol_Siguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPol_Siguiente.Click
        If iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub       'Salir si está en proceso de modificación
        subCargarDatos(1)
    End Sub

    Private Sub cmdPol_Ultima_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPol_Ultima.Click
        If iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub       'Salir si está en proceso de modificación
        subCargarDatos(dsPol.Tables("Poliza").Rows.Count)
    End Sub
#End Region

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

#Region " SAT: Pagos / CFDI de Egresos "
    ''' <summary>
    ''' For an expense entry, finds the payment index, bank account and amount for the selected row,
    ''' then a customer or supplier name and RFC, and opens the payment-complement dialog with them.
    ''' </summary>
    Private Sub cmdSAT_Pago_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSAT_Pago.Click
        '-- Verificar Tipo de Póliza
        If cbTipoPoliza.Text <> "Egreso" Then Exit Sub

        '-- Verifica que exista un documento en la Póliza
        If Me.grdPoliza.CurrentCell Is Nothing Then Exit Sub

        If grdPoliza.RowCount < 1 And iEstado > ACE_ESTADO.CONSULTA Then Exit Sub
        ' In consult mode the dialog only opens when payments are loaded.
        If iEstado = ACE_ESTADO.CONSULTA And iPagos < 0 Then Exit Sub

        '== Localizar el Primer Documento del registro de Compl Pago ==
        '-- Declaraciones de Variables del Detalle de la Póliza
        Dim iNumCtaB As Long = 0
        ' Placeholder in the same five-field layout as a catalog row: NumCta, NomCta, BancoClave,
        ' DatosAdd1, CtaEspecial.
        Dim sTxBanco As String = "-||-||-||-||BAN.A" 'Texto Delimitado: Banco
        Dim iIdSAT_Pago As Integer = -1
        Dim dImpHaber As Double = 0 'Variable para guardar el Importe de un documento de la póliza
        ' Two empty fields, matching NomCta||RFC.
        Dim sTxCuentas As String = "||" 'Texto Delimitado: Textos Adicionales de las Cuentas

        '== Recuperar TODAS las Cta de Bancos Afectables
        Dim dsCC As DataSet = New DataSet : Dim sFiltroCC As String
        sFiltroCC = "(Catalogo_Cuentas.CtaEspecial = 'BAN.A' OR Catalogo_Cuentas.CtaEspecial = 'BANE.A') AND Catalogo_Cuentas.Afectable = -1"
        If pfrCC_DataSet2(dsCC, sFiltroCC) Then Exit Sub

        Dim i As Integer
        Dim rowCC As DataRow

        '-- Inicializar el IdMovCompl de la Póliza
        For i = 0 To grdPoliza.Rows.Count - 1
            If grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value Is Nothing Then grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value = ""
        Next

        '== Recuperar el renglón con el documento seleccionado
        i = grdPoliza.CurrentCell.RowIndex

        If Not grdPoliza.Rows(i).Cells(Me.colHaber.Name).Value Is Nothing Then
            If Not grdPoliza.Rows(i).Cells(Me.colHaber.Name).Value.ToString = "" Then
                dImpHaber = grdPoliza.Rows(i).Cells(Me.colHaber.Name).Value
            End If
        End If

        ' The account columns use IdCta as ValueMember, so this holds the IdCta of the row, not
        ' the displayed NumCta.
        iNumCtaB = grdPoliza.Rows(i).Cells(Me.colNumCuenta.Name).Value

        '-- Verificar si está en Edición
        If iEstado = ACE_ESTADO.CONSULTA Then
            '-- VALIDACIÓN: Verificar que el renglón contenga un compl de pago (IdMovCompl_Pago.Value)
            If grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" Then
                grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value = 0
                Exit Sub
            End If

            If grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value = 0 Then Exit Sub

            Dim iIdCompl As Long = grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value
            ' Finds the position in aPagos whose IdCompl matches; iIdSAT_Pago stays -1 if none
            ' does.
            For iNumPag As Integer = 0 To iPagos
                If aPagos(iNumPag).IdCompl = iIdCompl Then iIdSAT_Pago = iNumPag : Exit For
            Next

            If iIdSAT_Pago = -1 Then Exit Sub               'Subrutina No Proceso
        ElseIf iEstado >= ACE_ESTADO.MODIFICAR And iPagos >= 0 Then
            '-- VALIDACIÓN: Verificar que el renglón contenga un compl de pago (IdMovCompl_Pago.Value)
            If grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" Then grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value = 0

            Dim iIdCompl As Long = grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value

            If iIdCompl > 0 Then
                For iNumPag As Integer = 0 To iPagos
                    If aPagos(iNumPag).IdCompl = iIdCompl Then iIdSAT_Pago = iNumPag : Exit For
                Next
            ElseIf iIdCompl < 0 Then
                'SAT Pago: Número de documento
                iIdSAT_Pago = (iIdCompl + 1) * -1
            End If
        End If

        '-- Condicionantes ( iNumCtaB = Cuenta del renglón seleccionado, iIdSAT_Pago = Documento de pago )
        If iNumCtaB <> 0 And iIdSAT_Pago = -1 Then
            '-- Verificar que exita el documento en el Catálogo de Cuentas
            rowCC = dsCC.Tables("Catalogo_Cuentas").Rows.Find(iNumCtaB)

            If dImpHaber = 0 Or rowCC Is Nothing Then
                iNumCtaB = 0
            Else
                sTxBanco = rowCC("NumCta") & "||" & rowCC("NomCta") & "||" & rowCC("BancoClave") & "||" & rowCC("DatosAdd1") & "||" & rowCC("CtaEspecial")

                If Not grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" Then
                    If Not grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "0" Then iIdSAT_Pago = grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value
                End If
            End If
        ElseIf iNumCtaB <> 0 And iIdSAT_Pago >= 0 Then
            rowCC = dsCC.Tables("Catalogo_Cuentas").Rows.Find(iNumCtaB)
            If rowCC IsNot Nothing Then sTxBanco = rowCC("NumCta") & "||" & rowCC("NomCta") & "||" & rowCC("BancoClave") & "||" & rowCC("DatosAdd1") & "||" & rowCC("CtaEspecial")
        End If

        '-- Recuperar la Cuenta de Banco del documento de pago del renglón seleccionado
        If iNumCtaB = 0 And iPagos >= 0 And iIdSAT_Pago = -1 And dImpHaber <> 0 Then
            If Not grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" Then
                If Not grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "0" Then
                    Dim iIdComplB As Long = grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value
                    For iNumPag As Integer = 0 To iPagos
                        If aPagos(iNumPag).IdCompl = iIdComplB Then iIdSAT_Pago = iNumPag : Exit For
                    Next
                    If iIdSAT_Pago >= 0 Then iNumCtaB = aPagos(iIdSAT_Pago).IdCtaBan     'Recuperar el Número (IdCta) de Cuenta
                End If
            End If
        End If

        '== Recuperar el primer renglón (Banco) de un documento de pago de arriba a abajo
        If iNumCtaB = 0 And iIdSAT_Pago = -1 Then
            ' Bank candidates are rows below with a Haber amount and no complement link; the first
            ' found in the bank catalog wins and i moves to it. The last grid row is not scanned.
            For iRen As Integer = i + 1 To grdPoliza.Rows.Count - 2
                If Not grdPoliza.Rows(iRen).Cells(Me.colHaber.Name).Value Is Nothing Then
                    If Not grdPoliza.Rows(iRen).Cells(Me.colHaber.Name).Value.ToString = "" Then
                        If grdPoliza.Rows(iRen).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" _
                        OrElse grdPoliza.Rows(iRen).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "0" Then
                            iNumCtaB = grdPoliza.Rows(iRen).Cells(Me.colNumCuenta.Name).Value
                        End If
                    End If
                End If

                If iNumCtaB <> 0 Then
                    '-- Verificar que exita el documento en el Catálogo de Cuentas
                    rowCC = dsCC.Tables("Catalogo_Cuentas").Rows.Find(iNumCtaB)
                    If rowCC Is Nothing Then
                        iNumCtaB = 0
                    Else
                        sTxBanco = rowCC("NumCta") & "||" & rowCC("NomCta") & "||" & rowCC("BancoClave") & "||" & rowCC("DatosAdd1") & "||" & rowCC("CtaEspecial")
                        i = iRen
                        Exit For
                    End If
                End If
            Next
        End If

        '== Recuperar el primer renglón (Banco) de un documento de pago en los renglones anteriores
        If iNumCtaB = 0 And iIdSAT_Pago = -1 Then
            ' Then the same search over the rows above.
            For iRen As Integer = 0 To i - 1
                If Not grdPoliza.Rows(iRen).Cells(Me.colHaber.Name).Value Is Nothing Then
                    If Not grdPoliza.Rows(iRen).Cells(Me.colHaber.Name).Value.ToString = "" Then
                        If grdPoliza.Rows(iRen).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" _
                        OrElse grdPoliza.Rows(iRen).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "0" Then
                            iNumCtaB = grdPoliza.Rows(iRen).Cells(Me.colNumCuenta.Name).Value
                        End If
                    End If
                End If

                If iNumCtaB <> 0 Then
                    '-- Verificar que exita el documento en el Catálogo de Cuentas
                    rowCC = dsCC.Tables("Catalogo_Cuentas").Rows.Find(iNumCtaB)
                    If rowCC Is Nothing Then
                        iNumCtaB = 0
                    Else
                        sTxBanco = rowCC("NumCta") & "||" & rowCC("NomCta") & "||" & rowCC("BancoClave") & "||" & rowCC("DatosAdd1") & "||" & rowCC("CtaEspecial")
                        i = iRen
                        Exit For
                    End If
                End If
            Next
        End If

        '== Verificar el renglón del Banco cuando es distinto al renglón seleccionado
        If iNumCtaB = 0 And iIdSAT_Pago = -1 Then
            ' With no catalog match, the selected row's account is used without checking the
            ' catalog.
            iNumCtaB = grdPoliza.Rows(i).Cells(Me.colNumCuenta.Name).Value
        ElseIf Not i = grdPoliza.CurrentCell.RowIndex Then
            If Not grdPoliza.Rows(i).Cells(Me.colHaber.Name).Value Is Nothing AndAlso Not grdPoliza.Rows(i).Cells(Me.colHaber.Name).Value.ToString = "" Then
                dImpHaber = grdPoliza.Rows(i).Cells(Me.colHaber.Name).Value
            End If

            If Not grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" AndAlso Not grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "0" Then
                Dim iIdCompl As Long = grdPoliza.Rows(i).Cells(Me.colIdMovCompl_Pago.Name).Value

                If iIdCompl > 0 Then
                    For iNumPag As Integer = 0 To iPagos
                        If aPagos(iNumPag).IdCompl = iIdCompl Then iIdSAT_Pago = iNumPag : Exit For
                    Next
                ElseIf iIdCompl < 0 Then
                    'SAT Pago: Número de documento
                    iIdSAT_Pago = (iIdCompl + 1) * -1
                End If
            End If
        End If

        dsCC.Dispose()
        dsCC = Nothing

        ' Without a Haber amount there is no payment, so no dialog.
        If dImpHaber = 0 Then Exit Sub

        If iIdSAT_Pago = -1 Then
            'Recuperar Número de Cuenta Cliente
            dsCC = New DataSet
            sFiltroCC = "Catalogo_Cuentas.CtaEspecial In('PV.A', 'CST.A', 'GST.A') AND Catalogo_Cuentas.Afectable = -1"
            If pfrCC_DataSet2(dsCC, sFiltroCC) Then Exit Sub

            Dim iNumCtaCli As Long = 0

            'Primero de abajo a arriba
            For u As Integer = i - 1 To 0 Step -1
                If grdPoliza.Rows(u).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" _
                OrElse grdPoliza.Rows(u).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "0" Then
                    If Not grdPoliza.Rows(u).Cells(Me.colDebe.Name).Value Is Nothing Then
                        If Not grdPoliza.Rows(u).Cells(Me.colDebe.Name).Value.ToString = "" Then
                            iNumCtaCli = grdPoliza.Rows(u).Cells(Me.colNumCuenta.Name).Value
                        End If
                    End If
                Else
                    Exit For
                End If

                If iNumCtaCli <> 0 Then
                    '-- Verificar que exita el documento en el Catálogo de Cuentas
                    rowCC = dsCC.Tables("Catalogo_Cuentas").Rows.Find(iNumCtaCli)
                    If rowCC Is Nothing Then
                        iNumCtaCli = 0
                    Else
                        sTxCuentas = rowCC("NomCta") & "||" & rowCC("RFC")
                        Exit For
                    End If
                End If
            Next

            'Segundo de arriba a abajo
            If iNumCtaCli = 0 Then
                ' Then downward with the same stop rule.
                For u As Integer = i + 1 To grdPoliza.Rows.Count - 2
                    If grdPoliza.Rows(u).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" _
                    OrElse grdPoliza.Rows(u).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "0" Then
                        If Not grdPoliza.Rows(u).Cells(Me.colDebe.Name).Value Is Nothing Then
                            If Not grdPoliza.Rows(u).Cells(Me.colDebe.Name).Value.ToString = "" Then
                                iNumCtaCli = grdPoliza.Rows(u).Cells(Me.colNumCuenta.Name).Value
                            End If
                        End If
                    Else
                        Exit For
                    End If

                    If iNumCtaCli <> 0 Then
                        '-- Verificar que exita el documento en el Catálogo de Cuentas
                        rowCC = dsCC.Tables("Catalogo_Cuentas").Rows.Find(iNumCtaCli)
                        If rowCC Is Nothing Then
                            iNumCtaCli = 0
                        Else
                            sTxCuentas = rowCC("NomCta") & "||" & rowCC("RFC")
                            Exit For
                        End If
                    End If
                Next
            End If

            dsCC.Dispose()
            dsCC = Nothing

            'Recuperar el Número de Cuenta del Proveedor
            If iNumCtaCli = 0 Then
                dsCC = New DataSet
                sFiltroCC = "Catalogo_Cuentas.Afectable = -1 AND Catalogo_Cuentas.TipoCuenta = 'Pas'"
                If pfrCC_DataSet2(dsCC, sFiltroCC) Then Exit Sub

                'Primero de abajo a arriba
                For u As Integer = i - 1 To 0 Step -1
                    If grdPoliza.Rows(u).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" _
                    OrElse grdPoliza.Rows(u).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "0" Then
                        If Not grdPoliza.Rows(u).Cells(Me.colDebe.Name).Value Is Nothing Then
                            If Not grdPoliza.Rows(u).Cells(Me.colDebe.Name).Value.ToString = "" Then
                                iNumCtaCli = grdPoliza.Rows(u).Cells(Me.colNumCuenta.Name).Value
                            End If
                        End If
                    Else
                        Exit For
                    End If

                    If iNumCtaCli <> 0 Then
                        '-- Verificar que exita el documento en el Catálogo de Cuentas
                        rowCC = dsCC.Tables("Catalogo_Cuentas").Rows.Find(iNumCtaCli)
                        If rowCC Is Nothing Then
                            iNumCtaCli = 0
                        Else
                            sTxCuentas = rowCC("NomCta") & "||" & rowCC("RFC")
                            Exit For
                        End If
                    End If
                Next

                'Segundo de arriba a abajo
                If iNumCtaCli = 0 Then
                    For u As Integer = i + 1 To grdPoliza.Rows.Count - 2
                        If grdPoliza.Rows(u).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "" _
                        OrElse grdPoliza.Rows(u).Cells(Me.colIdMovCompl_Pago.Name).Value.ToString = "0" Then
                            If Not grdPoliza.Rows(u).Cells(Me.colDebe.Name).Value Is Nothing Then
                                If Not grdPoliza.Rows(u).Cells(Me.colDebe.Name).Value.ToString = "" Then
                                    iNumCtaCli = grdPoliza.Rows(u).Cells(Me.colNumCuenta.Name).Value
                                End If
                            End If
                        Else
                            Exit For
                        End If

                        If iNumCtaCli <> 0 Then
                            '-- Verificar que exita el documento en el Catálogo de Cuentas
                            rowCC = dsCC.Tables("Catalogo_Cuentas").Rows.Find(iNumCtaCli)
                            If rowCC Is Nothing Then
                                iNumCtaCli = 0
                            Else
                                sTxCuentas = rowCC("NomCta") & "||" & rowCC("RFC")
                                Exit For
                            End If
                        End If
                    Next
                End If

                dsCC.Dispose()
                dsCC = Nothing
            End If
        End If

        '-- Abrir SAT PAGO
        gsTexto = "frmPol_SAT_Pago||" & Me.Name
        gsTexto = gsTexto & "||" & cbTipoPoliza.Text & "||" & iNumCtaB & "||" & sTxBanco & "||" & iIdSAT_Pago
        gsTexto = gsTexto & "||" & pffFecha(Me.dtFecha.Value, "FT", True) & "||" & dImpHaber & "||" & i & "||" & sTxCuentas & "||" & iEstado

        ' gsTexto is global and must be filled before this modal call; the menu form is the owner.
        frmPol_SAT_Pago.ShowDialog(frmAP_Menu)
    End Sub
#End Region

End Class

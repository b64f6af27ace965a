' Handles the combo boxes, toolbar buttons and movement-grid navigation of the póliza form. The
' handlers share form state: iEstado (CONSULTA versus editing), boEnProceso (a guard that each
' handler sets while it changes controls, so that change events fired by those changes exit
' early), IdPolizaAct, and the CFDI data in iCFDI and aCFDIs. In CONSULTA the user browses saved
' pólizas through cbPoliza and the period filter, and each change reloads through subCargarDatos.
' While editing, the handlers check the póliza type, load CFDIs into grdPoliza, and turn a Diario
' póliza into a new Ingreso or Egreso póliza. The pfr helper calls are treated as failed when they
' return True.
Imports System.ComponentModel

Imports ACE_Comun
Imports ACE_Contabilidad.modEMA
Imports ACE_Contabilidad.modPoliza
Imports CFDI2016

Imports System.Text

Imports CYVABEX_CFDI.modCFDI
Imports CYVABEX_CFDI.modCFDI_Dic

Partial Public Class frmPol_Cons
    Inherits Form

#Region "Definiciones"

#Region "Controles y formas -Combos-"
    '-------------------------------------------------------------------------------- Combos ---------------------
    '------------------------------------------------------------------------------------------------------------
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFlujo.SelectedIndexChanged, cbTipoPoliza.SelectedIndexChanged
        ' Runs only while a póliza is being edited and no other handler is changing controls; in
        ' CONSULTA, cbPoliza's handler below takes over.
        If boEnProceso Or iEstado = ACE_ESTADO.CONSULTA Then Exit Sub
        Dim cb As ComboBox = sender
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub

        Dim iCbItem As Integer = cb.SelectedIndex
        If iCbItem < 0 Then Exit Sub

        ' The guard stays set while the number box and the second save button are updated, so
        ' events those changes raise are ignored.
        boEnProceso = True

        If cb.Name = cbTipoPoliza.Name Then
            ' The shown number is worked out again from the selected type and formatted with
            ' thousands separators, so 1234 shows as "1,234". The text box is written only when
            ' the text differs.
            Dim numPolAct As Long = pfrPol_Numero(cbTipoPoliza.SelectedValue, -1)
            Dim txPolAct As String = Format(numPolAct, "#,##0")
            If txNumPoliza.Text <> txPolAct Then
                txNumPoliza.Text = txPolAct
            End If
            ' The save-and-create button appears only for a Diario póliza that has CFDIs loaded.
            ' Its caption names Ingreso when boDiarioVentas is set and Egreso otherwise.
            cmdGuardar2.Visible = iCFDI >= 0 And cbTipoPoliza.Text = "Diario"
            cmdGuardar2.Enabled = iCFDI >= 0
            cmdGuardar2.Text = "Guardar y crear Póliza de " & IIf(boDiarioVentas, "Ingreso", "Egreso")
        End If

        boEnProceso = False
    End Sub
    Private Sub cb2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPoliza.SelectedIndexChanged
        ' This is the opposite mode to the handler above: choosing a póliza from the list only
        ' reloads the form while browsing in CONSULTA.
        If boEnProceso Or iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub
        Dim cb As ComboBox = sender
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub

        Dim iCbItem As Integer = cb.SelectedIndex
        If iCbItem < 0 Then Exit Sub

        boEnProceso = True

        ' The form reloads only when the selection points to a different IdPoliza, so selecting
        ' the póliza already shown does not read it again.
        If IdPolizaAct <> cbPoliza.SelectedValue Then
            IdPolizaAct = cbPoliza.SelectedValue
            subCargarDatos(ACE_Posicion.CTR)
        End If

        boEnProceso = False
    End Sub
    Private Sub cb3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbMostrarPeriodo.SelectedIndexChanged
        If boEnProceso Or iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub
        If cbMostrarPeriodo.SelectedIndex < 0 Then Exit Sub
        ' Choosing the period that is already loaded does nothing.
        If cbMostrarPeriodo.SelectedValue = iPeriodoAct Then Exit Sub

        boEnProceso = True

        ' The base filter leaves out 'INI' pólizas and records dated on or before 1/1/1900. Index
        ' 0 of the period list keeps all periods. Any other choice adds a period clause; for
        ' example, value 3 gives "... AND Poliza.Periodo = 3".
        Dim sFiltro As String = "Poliza.TipoPoliza <> 'INI' AND Poliza.FechaRegistro > #1/1/1900#"
        If cbMostrarPeriodo.SelectedIndex > 0 Then
            sFiltro &= " AND Poliza.Periodo = " & cbMostrarPeriodo.SelectedValue
        End If

        'Reordena Variable Datos
        If pfrPol_DataSet(adapterPol, dsPol, sFiltro) Then
            ' If the grid data fails to load, only the guard is released, and iPeriodoAct and
            ' cbPoliza keep their previous values.
            boEnProceso = False
            Exit Sub
        End If

        Dim dsCB As New DataSet
        If pfrPol_cbPoliza_DataSet(dsCB, sFiltro) Then
            boEnProceso = False
            Exit Sub
        End If
        ' iPeriodoAct changes only after both loads succeed, so after a failure the same period
        ' can be chosen again and will be retried.
        iPeriodoAct = cbMostrarPeriodo.SelectedValue

        ' cbPoliza is rebound while the guard is still set, so the SelectedIndexChanged events
        ' fired by the binding do not reach cb2_SelectedIndexChanged.
        cbPoliza.DataSource = dsCB.Tables("Poliza")
        cbPoliza.DisplayMember = "Poliza"
        cbPoliza.ValueMember = "IdPoliza"

        cbPoliza.SelectedIndex = ACE_Posicion.CTR
        IdPolizaAct = cbPoliza.SelectedValue
        ' IdPolizaAct is taken from the newly bound list before the load, so the reload starts
        ' from the list's selected entry.
        subCargarDatos(ACE_Posicion.ANT)

        boEnProceso = False
    End Sub
    Private Sub cb_Validating(sender As Object, e As CancelEventArgs) Handles cbFlujo.Validating, cbTipoPoliza.Validating
        If boEnProceso Or iEstado = ACE_ESTADO.CONSULTA Then Exit Sub
        Dim cb As ComboBox = sender
        ' Only typed text is checked. A combo that already has a selected item at or past CTR
        ' passes without checks.
        If cb.SelectedIndex >= ACE_Posicion.CTR Then Exit Sub
        ' The cash-flow option is not saved, and Mono validates every child when the form closes.
        If cb.Name = cbFlujo.Name Then Exit Sub

        If cb.Items.Count < 0 Then Exit Sub
        Dim sItem As String = cb.Text

        ' An empty type keeps focus in the combo (e.Cancel) and opens its list so the user can
        ' pick a type.
        If sItem = "" Then
            MsgBox("Debe de capturar el tipo de Póliza para poder continuar", vbInformation + vbOKOnly, Me.Text)
            cb.DroppedDown = True
            e.Cancel = True
            Exit Sub
        End If

        ' FindStringExact ignores case but requires the whole text, so "diario" selects "Diario".
        ' Text with no match cancels leaving the control.
        Dim posItem As Integer = cb.FindStringExact(sItem)
        If posItem >= 0 Then
            cb.SelectedIndex = posItem
        Else
            MsgBox("No se puede localizar la cuenta: " & sItem, vbCritical + vbOKOnly, Me.Text)
            e.Cancel = True
        End If
    End Sub
    Private Sub cb2_Validating(sender As Object, e As CancelEventArgs) Handles cbPoliza.Validating
        ' This runs only in CONSULTA. Here a typed entry is turned into the list's own "Tipo,
        ' Póliza N" form instead of being rejected at once.
        If boEnProceso Or iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub
        Dim cb As ComboBox = sender
        If cb.SelectedIndex >= ACE_Posicion.CTR Then Exit Sub

        If cb.Items.Count < 0 Then Exit Sub
        Dim sItem As String = cb.Text

        If sItem = "" Then
            ' Clearing the text puts the current póliza back rather than blocking focus.
            cbPoliza.SelectedValue = IdPolizaAct
            Exit Sub
        End If

        Dim posItem As Integer = cb.FindStringExact(sItem)
        If posItem >= 0 Then
            cb.SelectedIndex = posItem
        Else
            ' If there is no exact match, the type is taken from the first keyword found, in the
            ' order diario, egreso, estadística, ingreso, orden, and Egreso is used when none is
            ' found. The text reduced by CS_SoloNumeros is then appended with the same two-space
            ' separator the list uses. For example, "ingreso 15" is looked up as "Ingreso,  Póliza
            ' 15".
            sItem = ""
            Dim txt As String = cb.Text.ToLower
            If InStr(txt, "diario", CompareMethod.Text) Then
                sItem = "Diario"
            ElseIf InStr(txt, "egreso", CompareMethod.Text) Then
                sItem = "Egreso"
            ElseIf InStr(txt, "estadística", CompareMethod.Text) Then
                sItem = "Estadística"
            ElseIf InStr(txt, "ingreso", CompareMethod.Text) Then
                sItem = "Ingreso"
            ElseIf InStr(txt, "orden", CompareMethod.Text) Then
                sItem = "Orden"
            Else
                sItem = "Egreso"
            End If

            txt = CS_SoloNumeros(cb.Text)

            sItem = sItem & ",  Póliza " & txt
            posItem = cb.FindStringExact(sItem)
            If posItem >= 0 Then
                cb.SelectedIndex = posItem
            Else
                MsgBox("No se puede localizar la Póliza: " & cb.Text, vbCritical + vbOKOnly, Me.Text)
                e.Cancel = True
            End If

        End If
    End Sub

#End Region

#Region "Controles y formas -Check, Opcion y Serie-"
    '------------------------------------------ checks -------------------------------------------------
    Private Sub chkTipoMoneda_CheckedChanged(sender As Object, e As EventArgs) Handles chkTipoMoneda.CheckedChanged

    End Sub

#End Region

#Region "Controles y formas -Botones-"
    '----------------------------------------- Botones -------------------------------------------------

    Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click
        ' Switches between typing the date in txFecha and picking it in dtFecha. Exactly one of
        ' them is visible, and focus moves to that one.
        boTX_Fecha = Not boTX_Fecha

        txFecha.Visible = boTX_Fecha
        dtFecha.Visible = Not boTX_Fecha

        If boTX_Fecha Then
            txFecha.Select()
        Else
            dtFecha.Select()
        End If
    End Sub
    Private Sub cmdCFDI_Click(sender As Object, e As EventArgs) Handles cmdCFDI.Click
        ' gsTexto passes data both ways. Before the dialog it holds the dialog's name, this form's
        ' name and a description, separated by "||". After the dialog closes, a value of
        ' "ActualizarPoliza" asks for a reload, which happens only in CONSULTA.
        gsTexto = "frmPol_CFDIs||" & Name
        gsTexto &= "||Póliza " & cbTipoPoliza.Text & " con Número " & txNumPoliza.Text & " de fecha " & dtFecha.Text

        Dim llamada As New frmPol_CFDIs
        ' The dialog is modal and owned by frmAP_Menu, and it is disposed as soon as it closes.
        llamada.ShowDialog(frmAP_Menu)
        llamada.Dispose()
        llamada = Nothing

        If gsTexto = "ActualizarPoliza" Then
            If iEstado = ACE_ESTADO.CONSULTA Then
                subCargarDatos(ACE_Posicion.CTR)
            End If
        End If
    End Sub
    Private Sub cmdCFDI_Carga_Click(sender As Object, e As EventArgs) Handles cmdCFDI_Carga.Click
        ' CFDIs can be loaded only while a póliza is new or being modified, and only after a type
        ' has been chosen.
        If iEstado = ACE_ESTADO.CONSULTA Then Exit Sub

        'Valida que el Tipo de Póliza se encuentre seleccionada
        If cbTipoPoliza.SelectedIndex = Constantes.cCmbSinNada Then
            MsgBox("Debe de capturar el tipo de Póliza para poder continuar", vbInformation + vbOKOnly, Me.Text)
            cbTipoPoliza.Select()
            cbTipoPoliza.DroppedDown = True
            Exit Sub
        End If

        boEnProceso = True

        Dim arrIdPagos() As String = {}
        Dim IdCFDI_Idx(3, 1) As String, idxCFDI As Integer = 0

        ' The loader is given the chosen type, the CFDI state, the grid and the bank account. A
        ' True result leaves the form as it was, apart from releasing the guard.
        If pfrCFDI_CargarDatos_Poliza(cbTipoPoliza.Text, iCFDI, aCFDIs, grdPoliza,
                                       boDiarioVentas, Name, AP_Ejercicio_Periodo, IdCtaBanco) Then
            boEnProceso = False
            Exit Sub
        End If

        'Carga tabla de cuentas contables
        If pfrCC_DataSet3(dsCC, "Catalogo_Cuentas.Afectable = -1") Then
            boEnProceso = False
            Exit Sub
        End If
        colNumCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNumCuenta.DisplayMember = "NumCta"
        colNumCuenta.ValueMember = "IdCta"

        colNomCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNomCuenta.DisplayMember = "NomCta"
        colNomCuenta.ValueMember = "IdCta"

        txTipoPoliza.Text = cbTipoPoliza.Text
        ' Once CFDIs or payments are loaded, the type is fixed: the combo is disabled and hidden,
        ' and the read-only text box shows the chosen type in its place.
        cmdCFDI.Visible = iCFDI >= ACE_Posicion.CTR Or iEstado = ACE_ESTADO.CONSULTA

        cbTipoPoliza.Enabled = iCFDI < ACE_Posicion.CTR And iPagos < ACE_Posicion.CTR
        cbTipoPoliza.Visible = iCFDI < ACE_Posicion.CTR And iPagos < ACE_Posicion.CTR
        txTipoPoliza.Visible = iCFDI >= ACE_Posicion.CTR Or iPagos >= ACE_Posicion.CTR

        cmdGuardar2.Visible = iCFDI >= ACE_Posicion.CTR And cbTipoPoliza.Text = "Diario"
        cmdGuardar2.Enabled = iCFDI >= ACE_Posicion.CTR
        cmdGuardar2.Text = "Guardar y crear Póliza de " & IIf(boDiarioVentas, "Ingreso", "Egreso")

        ' The form's control state and the totals are refreshed after the grid has been filled.
        subVerificarEstado(False)

        subVerificarTotales(0, 0)

        ' For an Egreso póliza, the SAT payment step follows at once, using the same sender and
        ' event arguments.
        If Me.cbTipoPoliza.Text = "Egreso" Then
            Call cmdSAT_Pago_Click(sender, e)
        End If

        boEnProceso = False
    End Sub
    Private Sub cmdCopiar_Click(sender As Object, e As EventArgs) Handles cmdCopiar.Click
        ' If the focused control has text, that text is copied. For the grid, whose Text is empty,
        ' the current cell's shown value is copied instead. Anything else produces a beep.
        If ActiveControl.Text Is Nothing OrElse ActiveControl.Text = "" Then
            If ActiveControl.Name = grdPoliza.Name Then
                Dim gr As DataGridView = ActiveControl
                If Not gr.CurrentCell.FormattedValue Is Nothing Then
                    If gr.CurrentCell.FormattedValue <> "" Then
                        Clipboard.Clear()
                        Clipboard.SetText(gr.CurrentCell.FormattedValue.ToString)
                        Exit Sub
                    End If

                End If
            End If
            Beep()

        Else
            Clipboard.Clear()
            Clipboard.SetText(ActiveControl.Text)
        End If
    End Sub
    Private Sub cmdCortar_Click(sender As Object, e As EventArgs) Handles cmdCortar.Click
        ' Works like copy, but also clears the text of an enabled control. A grid cell is only
        ' copied and never cleared.
        If ActiveControl.Text Is Nothing OrElse ActiveControl.Text = "" Then
            If ActiveControl.Name = grdPoliza.Name Then
                Dim gr As DataGridView = ActiveControl
                If Not gr.CurrentCell.FormattedValue Is Nothing Then
                    If gr.CurrentCell.FormattedValue <> "" Then
                        Clipboard.Clear()
                        Clipboard.SetText(gr.CurrentCell.FormattedValue.ToString)
                        Exit Sub
                    End If

                End If
            End If
            Beep()

        Else
            Clipboard.Clear()
            Clipboard.SetText(ActiveControl.Text)
            If ActiveControl.Enabled Then
                ActiveControl.Text = ""
            End If
        End If

    End Sub
    Private Sub cmdCreaIE_Click(sender As Object, e As EventArgs) Handles cmdCreaIE_1Mov.Click, cmdCreaIE_Movs.Click
        On Error GoTo ErrorHandler
        ' A new Ingreso or Egreso póliza can be built only from a saved Diario póliza that is
        ' being viewed in CONSULTA.
        If cbTipoPoliza.Text <> "Diario" Then Exit Sub
        If iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub

        ' The date and concept are saved before pfrPol_DiarioA changes the form, and they are
        ' written back onto the new póliza below.
        Dim dtFec As Date = dtFecha.Value
        Dim txConc As String = txConceptoPoliza.Text

        boEnProceso = True

        Dim txPol As String = ""
        ' The button that was pressed sets the build mode: 1 for the single-movement button and 2
        ' for the other one.
        Dim iTipoCreaIE As Short = If(sender.name = "cmdCreaIE", 0, If(sender.name = "cmdCreaIE_1Mov", 1, 2))

        ' If pfrPol_DiarioA fails, the form returns to CONSULTA and reloads the Diario póliza.
        If pfrPol_DiarioA(grdPoliza, aCFDIs, iCFDI, iEstado, txPol, False, iTipoCreaIE) Then
            iEstado = ACE_ESTADO.CONSULTA
            subCargarDatos(ACE_Posicion.CTR)
            Exit Sub
        End If

        ' If the helper leaves the state at CONSULTA, no new póliza was built, and the form stays
        ' as it is.
        If iEstado = ACE_ESTADO.CONSULTA Then Exit Sub

        Dim iIndice As Integer = cbTipoPoliza.FindStringExact(txPol)
        ' If the built type is not in the list, index 0 is used when boDiarioVentas is set and
        ' index 1 otherwise.
        If iIndice < 0 Then iIndice = IIf(boDiarioVentas, 0, 1)
        cbTipoPoliza.SelectedIndex = iIndice
        txTipoPoliza.Text = txPol

        cbTipoPoliza.Visible = False
        txTipoPoliza.Visible = True

        ' From here on the form edits a new, unsaved record.
        IdPolizaAct = ACE_NuevoRegistro
        boEnProceso = True

        iEstado = ACE_ESTADO.NUEVO

        ' The saved date is written back only if the form's date changed. With monthly periods the
        ' period follows the date's month; for example, a March date sets AP_Ejercicio_Periodo to
        ' 3 and refreshes the period text.
        Dim sFec As String = pffFecha(dtFec, "FSL", True)
        If dtFecha.Value <> dtFec OrElse txFecha.Text <> sFec Then
            dtFecha.Value = dtFec
            txFecha.Text = sFec

            If AP_Ejercicio_PerTipo = ACE_Periodos.Mes Then
                AP_Ejercicio_Periodo = dtFec.Month
                pfrEM_Periodo()
                txPeriodo.Text = pfrPol_PeriodoTxt(False, #1/1/1900#, #1/1/1900#)
            End If
        End If

        Dim iNumPol As Integer = pfrPol_Numero(cbTipoPoliza.SelectedValue, -1)
        ' The next number for the selected type is used, and a negative result becomes 1.
        If iNumPol < 0 Then iNumPol = 1
        txNumPoliza.Text = Format(iNumPol, "#,##0")

        ' boDiarioVentas is set again from the built type, so the caption of the second save
        ' button and the index fallback match the new póliza.
        boDiarioVentas = txPol = "Ingreso"

        txConceptoPoliza.Text = txConc

        boEnProceso = False
        cbTipoPoliza.Enabled = False

        cbTipoPoliza.Visible = False
        txTipoPoliza.Visible = True

        subVerificarEstado(True)
        ' Mono leaves the grid still adding a row typed earlier into its new row, so turning
        ' AllowUserToAddRows on again adds no new row and takes the bank line, built last, for it.
        ' Cancelling the edit on that row gives the bank line back as a row and adds the new row.
        grdPoliza.CurrentCell = grdPoliza.Rows(grdPoliza.NewRowIndex).Cells(colConcepto.Index)
        grdPoliza.CancelEdit()
        ' After the new-row fix above, the cursor goes to the account cell of the first movement.
        grdPoliza.CurrentCell = grdPoliza.Rows(0).Cells(colNumCuenta.Index)
        boEnProceso = False

        If Me.cbTipoPoliza.Text = "Egreso" Then
            Call cmdSAT_Pago_Click(sender, e)
        End If

        Exit Sub
ErrorHandler:
        ' Any error shows its number and description, marks the póliza as not saved, and falls
        ' through to Salida, which reloads the current póliza.
        MsgBox("Error al guardar los datos de Póliza y generar la Póliza de Egresos" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, vbCritical + vbOKOnly, Me.Text)
        boGuardado = False
        GoTo Salida
        Resume
Salida:
        subCargarDatos(ACE_Posicion.CTR)
    End Sub
    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        ' Edits are discarded by going back to CONSULTA with no current póliza. The whole form is
        ' set up again when boActPendiente is set; otherwise the current position is reloaded.
        iEstado = ACE_ESTADO.CONSULTA
        IdPolizaAct = 0
        boEnProceso = False
        boGuardado = False

        If boActPendiente Then
            subCtrIni(True)
        Else
            subCargarDatos(ACE_Posicion.CTR)
        End If
    End Sub
    Private Sub cmdExportar_excel_Click(sender As Object, e As EventArgs) Handles cmdExportar_excel.Click
        Dim Movs() As String = {}, conta As Long = 0
        If pfrPol_Exporta_Datos(IdPolizaAct, Movs, conta) Then Exit Sub
        If conta = 0 Then Exit Sub
    End Sub
    Private Sub cmdExportar_txt_Click(sender As Object, e As EventArgs) Handles cmdExportar_txt.Click
        ' Export runs only in CONSULTA. pfrPol_Exporta_Datos fills Movs with conta lines, one per
        ' line of the file, and when there are no lines no file is written.
        If iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub

        Dim Movs() As String = {}, conta As Long = 0
        If pfrPol_Exporta_Datos(IdPolizaAct, Movs, conta) Then Exit Sub
        If conta = 0 Then Exit Sub

        Dim sbTexto As New StringBuilder, txFile As String, fd As SaveFileDialog, carp As String
        For i As Long = 0 To conta - 1
            sbTexto.AppendLine(Movs(i))
        Next

        ' The file name is the RFC without hyphens, then "_Poliza", the year, the type code, a
        ' two-digit month, "_", a two-digit number and ".txt". For example, month 3 and number 7
        ' end in "03_07.txt". Separators are removed from the number, so "1,234" gives "1234".
        txFile = CS_QuitarGuiones(pfrEM_Campo("RFC"))
        txFile &= "_Poliza" & AP_Ejercicio & "_" & pfrEM_TipoPolizaStr2(cbTipoPoliza.SelectedValue) & Format(dtFecha.Value.Month, "00")
        txFile &= "_" & Format(CVDoble(txNumPoliza.Text), "00") & ".txt"

        fd = New SaveFileDialog With {
            .Title = "Exportar Póliza",
            .DefaultExt = "txt",
            .Filter = "Archivos de texto|*.txt",
            .FileName = txFile,
            .CheckFileExists = False,
            .CheckPathExists = False
            }
        carp = ""
        ' The dialog starts in the folder returned by the pfaUbic call with False. After the user
        ' picks a file, the chosen folder is passed to pfaUbic with True and checked with
        ' pfwPath_DirVerif.
        pfaUbic("Ubic_EX_Txt", carp, False)
        fd.InitialDirectory = carp
        If fd.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        txFile = fd.FileName

        ' The dialog does not check for existing files, so this check makes sure an existing file
        ' is never overwritten.
        If My.Computer.FileSystem.FileExists(txFile) Then
            MsgBox("El archivo ya existe, debe de eliminar el archivo existente antes de crear un nuevo archivo", vbCritical + vbOKOnly, "Exportar Póliza")
            Exit Sub
        End If

        carp = pfwPath_Dir(txFile)
        pfaUbic("Ubic_EX_Txt", carp, True)
        pfwPath_DirVerif(carp)

        My.Computer.FileSystem.WriteAllText(txFile, sbTexto.ToString, False)

        If MsgBox("El archivo fue exportado exitosamente, ¿ desea abrirlo en este momento ?",
                  vbInformation + vbYesNo, "Exportar Póliza") = vbYes Then
            pfw_Archivo_Abrir(txFile)
        End If

    End Sub
    'Botón para abrir el panel de Flujo 
    Private Sub cmdFlujo_Efectivo_Click(sender As Object, e As EventArgs) Handles cmdFlujo_Efectivo2.Click, cmdFlujo_Efectivo1.Click
        ' The button matching cmdFlujo_Efectivo1 shows the cash-flow panel, and the other button
        ' hides it.
        panFlujo_Efectivo.Visible = sender.Name = cmdFlujo_Efectivo1.Name
    End Sub
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        subGuardarPoliza(True, True)
    End Sub
    Private Sub cmdGuardar2_Click(sender As Object, e As EventArgs) Handles cmdGuardar2.Click
        On Error GoTo ErrorHandler

        Dim dtFec As Date = dtFecha.Value
        Dim txConc As String = txConceptoPoliza.Text
        ' The CFDI array and count are copied before saving and restored afterwards, so
        ' pfrPol_DiarioA sees the CFDIs the Diario póliza had.
        Dim aCFDIs_Temp(,) As String = aCFDIs, iCFDI_Temp As Integer = iCFDI

        ' A True result from the save stops the process, so nothing is built from an unsaved
        ' Diario póliza.
        If subGuardarPoliza(False, False) Then Exit Sub

        If cbTipoPoliza.Text <> "Diario" Then Exit Sub

        boEnProceso = True

        Dim txPol As String = ""
        aCFDIs = aCFDIs_Temp
        iCFDI = iCFDI_Temp

        If pfrPol_DiarioA(grdPoliza, aCFDIs, iCFDI, iEstado, txPol, False, 0) Then
            ' If building the new póliza fails after a successful save, the form controls are set
            ' up again from the start.
            subCtrIni(False)
            Exit Sub
        End If

        Dim iIndice As Integer = cbTipoPoliza.FindStringExact(txPol)
        If iIndice < 0 Then iIndice = IIf(boDiarioVentas, 0, 1)
        cbTipoPoliza.SelectedIndex = iIndice
        cbTipoPoliza.Enabled = False
        txTipoPoliza.Text = txPol

        cbTipoPoliza.Visible = False
        txTipoPoliza.Visible = True

        IdPolizaAct = ACE_NuevoRegistro
        boEnProceso = True
        iEstado = ACE_ESTADO.NUEVO

        ' Same as in cmdCreaIE_Click: the saved date and concept are applied to the new póliza,
        ' with the period following the month when periods are monthly.
        Dim sFec As String = pffFecha(dtFec, "FSL", True)
        If dtFecha.Value <> dtFec OrElse txFecha.Text <> sFec Then
            dtFecha.Value = dtFec
            txFecha.Text = sFec

            If AP_Ejercicio_PerTipo = ACE_Periodos.Mes Then
                AP_Ejercicio_Periodo = dtFec.Month
                pfrEM_Periodo()
                txPeriodo.Text = pfrPol_PeriodoTxt(False, #1/1/1900#, #1/1/1900#)
            End If
        End If

        Dim iNumPol As Integer = pfrPol_Numero(cbTipoPoliza.SelectedValue, -1)
        If iNumPol < 0 Then iNumPol = 1
        txNumPoliza.Text = Format(iNumPol, "#,##0")

        boDiarioVentas = txPol = "Ingreso"

        txConceptoPoliza.Text = txConc

        boEnProceso = False
        cbTipoPoliza.Enabled = False

        cbTipoPoliza.Visible = False
        txTipoPoliza.Visible = True

        If Me.cbTipoPoliza.Text = "Egreso" Then
            ' Here the SAT payment step runs through PerformClick on its button rather than by
            ' calling the handler directly.
            Me.cmdSAT_Pago.PerformClick()
        End If

        subVerificarEstado(True)
        boEnProceso = False
        aCFDIs_Temp = Nothing

        Exit Sub
ErrorHandler:
        ' Unlike cmdCreaIE_Click, this handler does not reload the póliza after an error; the form
        ' is left as it was when the error occurred.
        MsgBox("Error al guardar los datos de Póliza y generar la Póliza de Egresos" & vbCrLf &
                   "Error # " & Err.Number & "; " & Err.Description, vbCritical + vbOKOnly, Me.Text)
        boGuardado = False
        Exit Sub
        Resume
    End Sub
    Private Sub cmdModificar_Click(sender As Object, e As EventArgs) Handles cmdModificar.Click
        ' A closed fiscal year blocks all edits before the state changes.
        If AP_Cierre_Ejercicio Then
            MsgBox("El ejercicio actual se encuentra cerrado y no se pueden modificar ni elaborar nuevas pólizas", vbCritical + vbOKOnly, Me.Text)
            Exit Sub
        End If

        iEstado = ACE_ESTADO.MODIFICAR
        subVerificarEstado(True)
        Dim sCFDIsMov As String = pfrEM_Config("CFDIsmov")
        ' The option to remove CFDIs without movements appears only when the "CFDIsmov" setting is
        ' "movs" or "smov" and the form is in an editing state.
        chkQuitarCFDIsinMovs.Visible = (sCFDIsMov = "movs" Or sCFDIsMov = "smov") And iEstado > ACE_ESTADO.CONSULTA

    End Sub
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        ' Each of the four movement-navigation buttons keeps the current column, moves the row,
        ' does nothing at the grid's edge or when there is no current cell, and then refreshes the
        ' control state.
        If Me.grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If Me.grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFil As Integer = grdPoliza.CurrentCell.RowIndex

        If iFil = 0 Then Exit Sub
        iFil = iFil - 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iFil).Cells(iCol)
        subVerificarEstado(False)
    End Sub
    Private Sub cmdMov_Elim_Click(sender As Object, e As EventArgs) Handles cmdMov_Elim.Click
        If Me.grdPoliza.Rows.Count < 1 Then Exit Sub

        ' If no row is current, the first row is used.
        If IsNothing(grdPoliza.CurrentRow) Then
            grdPoliza.CurrentCell = grdPoliza.Rows(0).Cells(colNumCuenta.Index)
        End If

        Dim iFil As Integer = grdPoliza.CurrentRow.Index
        If iFil > grdPoliza.Rows.Count - 1 Then iFil = 0

        ' The user is asked to confirm only when the row has an account. Rows with an empty
        ' account are removed without asking.
        If Not grdPoliza.Item(colNumCuenta.Index, iFil).Value Is Nothing Then
            If grdPoliza.Item(colNumCuenta.Index, iFil).Value.ToString <> "" Then

                If MsgBox("¿ Deseas eliminar el movimiento # " & iFil + 1 & " correspondiente a la cuenta:   " & grdPoliza.Item(colNumCuenta.Index, iFil).FormattedValue _
               & " " & grdPoliza.Item(colNomCuenta.Index, iFil).FormattedValue & " ?", vbCritical + vbYesNo, Me.Text) <> vbYes Then
                    Exit Sub
                End If
            End If
        End If
        grdPoliza.Rows.Remove(grdPoliza.Rows(iFil))
        If grdPoliza.Rows.Count > 0 Then
            grdPoliza.Rows(0).Selected = True
        End If

        boEnProceso = False
    End Sub
    Private Sub cmdMov_Nuevo_Click(sender As Object, e As EventArgs) Handles cmdMov_Nuevo.Click
        ' A new row is added only when the grid is empty or the last row already has an account,
        ' so an unused last row is reused instead of adding another blank one.
        Dim iFil As Integer = grdPoliza.Rows.Count - 1

        If grdPoliza.Rows.Count = 0 Then
            grdPoliza.Rows.Add()
            iFil = 0
        ElseIf Not (grdPoliza.Item(colNumCuenta.Index, iFil).Value) Is Nothing AndAlso grdPoliza.Item(colNumCuenta.Index, iFil).Value.ToString <> "" Then
            grdPoliza.Rows.Add()
            iFil = grdPoliza.Rows.Count - 1
        End If

        grdPoliza.CurrentCell = grdPoliza.Rows(iFil).Cells(colNumCuenta.Index)
        boEnProceso = False
    End Sub
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If Me.grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If Me.grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFil As Integer = grdPoliza.CurrentCell.RowIndex

        If iFil = 0 Then Exit Sub
        iFil = 0
        grdPoliza.CurrentCell = grdPoliza.Rows(iFil).Cells(iCol)
        subVerificarEstado(False)
    End Sub
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If Me.grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If Me.grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFil As Integer = grdPoliza.CurrentCell.RowIndex

        If iFil = grdPoliza.Rows.Count - 1 Then Exit Sub

        iFil = iFil + 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iFil).Cells(iCol)
        subVerificarEstado(False)
    End Sub
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If Me.grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If Me.grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFil As Integer = grdPoliza.CurrentCell.RowIndex

        If iFil = grdPoliza.Rows.Count - 1 Then Exit Sub
        iFil = grdPoliza.Rows.Count - 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iFil).Cells(iCol)
        subVerificarEstado(False)
    End Sub
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        If iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub

        ' lbElab is cleared and shown while pfPDF_Poliza runs with it, and its original text is
        ' restored afterwards.
        Dim sTxt As String = lbElab.Text
        lbElab.Visible = True
        lbElab.Text = ""
        Call pfPDF_Poliza("", IdPolizaAct, True, lbElab)

        lbElab.Text = sTxt
    End Sub
    Private Sub cmdPegar_Click(sender As Object, e As EventArgs) Handles cmdPegar.Click
        ' Paste replaces the whole text of the focused control, not just the selection, and does
        ' nothing when the control is disabled.
        If ActiveControl.Enabled Then
            ActiveControl.Text = Clipboard.GetText()
        End If
    End Sub
    Private Sub cmdPol_Primera_Click(sender As Object, e As EventArgs) Handles cmdPol_Primera.Click
        If iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub

        ' Like the previous-póliza button, this works only in CONSULTA. It passes the negated
        ' iPolizaRegAct to subCargarDatos as the position.
        subCargarDatos(iPolizaRegAct * -1)
    End Sub
    Private Sub cmdPol_Anterior_Click(sender As Object, e As EventArgs) Handles cmdPol_Anterior.Click
        If iEstado <> ACE_ESTADO.CONSULTA Then Exit Sub
        subCargarDatos(ACE_Posicion.ANT)
    End Sub

#End Region

#End Region

End Class

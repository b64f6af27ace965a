''' <summary>
''' Determines value-added tax for a chosen period. It reads ledger movement datasets for
''' transferred, creditable and withheld tax, fills a detail grid for each of the first two, and
''' combines all three into a summary grid of signed amounts that ends in the tax payable.
''' subCargarDatos does all the loading. It runs on load, on combo and checkbox changes and from the
''' buttons, and also from the focus handlers once subActualiza has set boPendiente. While it runs,
''' boEnProceso stays set, so the change events raised by its own assignments do not start a nested
''' reload. An edit mode, held in boModificando and applied by subVerificarEstado, swaps the
''' read-only regime box for a combo whose choice subGuardarCambios stores as the company's fiscal
''' regime.
''' </summary>
Public Class frmIVA_Determina

    ' Pendiente  xactualizar  
    Dim boPendiente As Boolean
    ''' <summary>
    ''' True while subCargarDatos runs, and kept True by frm_Load after a failed first load. The
    ''' combo and checkbox change handlers return at once while it is set, because subCargarDatos
    ''' itself assigns SelectedValue and Checked, which raise those events.
    ''' </summary>
    Dim boEnProceso As Boolean
    ''' <summary>
    ''' Set by frm_Load when the first load fails; frm_VisibleChanged reads it to close the form
    ''' after Show has returned.
    ''' </summary>
    Dim boCerrarForm As Boolean

    ' Periodo Seleccionado
    Dim iCB_Periodo As Integer

    ' Modificando
    Dim boModificando As Boolean


    ' Control de ComboBox
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbPeriodo.GotFocus
        ' Valida si es necesario cargar la página
        If boPendiente Then subCargarDatos(False)

        ' The cast requires a ComboBox; only cbPeriodo is wired to this handler.
        Dim x As ComboBox = DirectCast(sender, ComboBox)

        ' Label asociado al Combo
        Dim sLabel As String = "lb" & Mid(x.Name, 3)
        ' The label name is the control name minus its two-letter prefix, so cbPeriodo gives
        ' lbPeriodo, and a trailing 1 or 2 is dropped as well. Only x.Parent.Controls is searched,
        ' so the label must sit in the same container as the combo.
        If Mid(sLabel, sLabel.Length) = "1" Or Mid(sLabel, sLabel.Length) = "2" Then sLabel = Mid(sLabel, 1, sLabel.Length - 1)
        Dim lbl As Label = DirectCast(x.Parent.Controls(sLabel), Label)
        ' Formato de labels
        pfcTx_Foco(lbl, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Enter moves focus like Tab and Shift+Enter moves backwards; any other key passes through
    ''' untouched.
    ''' </summary>
    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbPeriodo.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' shift is True only for exactly Shift+Enter; Ctrl+Enter or Alt+Enter still moves forward.
        Dim shift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift)
        ' Focus moves only when the active control is a ComboBox; otherwise the Enter is still
        ' swallowed below.
        If Me.ActiveControl.[GetType]() Is GetType(ComboBox) Then
            Dim x As Control = DirectCast(Me.ActiveControl, ComboBox)
            ' Arguments: forward unless Shift is held, tab-stop controls only, nested containers
            ' included, and wrapping from the last control back to the first.
            Me.SelectNextControl(x, Not shift, True, True, True)
        End If
        ' Marking the key handled and suppressing KeyPress keeps the Enter from reaching the combo
        ' as a keystroke.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    ''' <summary>
    ''' Returns the paired label to the "Neg" style, the counterpart of the "Az2" style set in
    ''' cb_GotFocus.
    ''' </summary>
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbPeriodo.LostFocus
        Dim x As ComboBox = DirectCast(sender, ComboBox)

        ' Label Asociado
        Dim sLabel As String = "lb" & Mid(x.Name, 3)
        If Mid(sLabel, sLabel.Length) = "1" Or Mid(sLabel, sLabel.Length) = "2" Then sLabel = Mid(sLabel, 1, sLabel.Length - 1)
        Dim lbl As Label = DirectCast(x.Parent.Controls(sLabel), Label)
        ' Formato de labels
        pfcTx_Foco(lbl, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Shared by both combos. Changes raised while boEnProceso is set come from subCargarDatos
    ''' filling or selecting values, and they are ignored.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPeriodo.SelectedIndexChanged, cbRegimen.SelectedIndexChanged
        If boEnProceso Then Return

        Dim x As ComboBox = DirectCast(sender, ComboBox)

        If x.Items.Count < 0 Then Return
        ' A cleared selection (index -1) does not trigger a reload.
        If x.SelectedIndex < 0 Then Return
        Dim iPos As Integer = x.SelectedIndex
        If iPos < 0 Then Exit Sub

        ' Nombre del Combo que cambia el valor
        If x.Name = cbPeriodo.Name Then
            ' Reloads only when the selected period differs from iCB_Periodo; choosing the same
            ' period again does nothing.
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                ' subCargarDatos removes and re-adds every tab page, so the current page is
                ' remembered here and reselected afterwards. A failure to reselect is ignored.
                Dim TabSelected As TabPage = tabIVA.SelectedTab
                ' Stored before the reload because the dataset queries in subCargarDatos read
                ' iCB_Periodo, not the combo.
                iCB_Periodo = CInt(cbPeriodo.SelectedValue)
                subCargarDatos(False)

                ' Tabulador Seleccionado
                Try
                    tabIVA.SelectTab(TabSelected)
                Catch ex As Exception
                End Try
            End If
        Else
            ' A regime change always reloads, because the regime chooses iPeriodoPago and the text
            ' shown in txRegimen.
            subCargarDatos(False)
        End If

    End Sub


    ''' <summary>
    ''' Leaves edit mode and reloads with boInicio True. That re-reads the stored fiscal regime,
    ''' which discards an unsaved choice in cbRegimen, and the closing subVerificarEstado hides the
    ''' save and undo buttons.
    ''' </summary>
    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        boModificando = False
        subCargarDatos(True)
    End Sub

    Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
        ' No export while the regime is being edited.
        If boModificando Then Exit Sub

        '---SUBTÍTULO DE LA HOJA
        Dim sSubTitulo As String = lbPeriodo.Text & " " & cbPeriodo.Text

        '---MANDAR HOJA ACTIVA PARA EXPORTAR
        Dim sTemp As String = If(tabIVA.SelectedTab Is Nothing, "", tabIVA.SelectedTab.Name)
        ' Exports the grid of the visible tab, titled with the form caption and a "label period"
        ' subtitle. When no tab page is selected it only beeps.
        If sTemp = tabDetermina.Name Then
            ' Determinación IVA
            pfcEX_Excel({Text, sSubTitulo}, grdDetermina, New String() {}, 0, "", False, True, False)

        ElseIf sTemp = tabTrasladado.Name Then
            ' Traslado de IVA
            pfcEX_Excel({Text, sSubTitulo}, grdTrasladado, New String() {}, 0, "", False, True, False)

        ElseIf sTemp = tabAcreditado.Name Then
            ' Acreditamiento de IVA
            pfcEX_Excel({Text, sSubTitulo}, grdAcreditado, New String() {}, 0, "", False, True, False)

        Else
            ' No Hay algo 
            Beep()
        End If

    End Sub

    ''' <summary>
    ''' subVerificarEstado sets cmdConfig.Visible to False, so this click only reapplies the button
    ''' layout.
    ''' </summary>
    Private Sub cmdConfig_Click(sender As Object, e As EventArgs) Handles cmdConfig.Click
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Saves the regime choice and reloads; see subGuardarCambios.
    ''' </summary>
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        subGuardarCambios()
    End Sub

    ''' <summary>
    ''' Enters edit mode; subVerificarEstado then shows cbRegimen in place of txRegimen, together
    ''' with the save and undo buttons.
    ''' </summary>
    Private Sub cmdModificar_Click(sender As Object, e As EventArgs) Handles cmdModificar.Click
        ' Comprueba parámetros
        boModificando = True
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Re-runs the load with the current period, regime and breakdown choices.
    ''' </summary>
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        ' Genera el Reporte
        subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Either breakdown checkbox reloads both detail grids. It then brings forward the tab whose
    ''' breakdown changed, because the reload leaves the summary tab first.
    ''' </summary>
    Private Sub chkIng_Desg_CheckedChanged(sender As Object, e As EventArgs) Handles chkAcred_Desg.CheckedChanged, chkTras_Desg.CheckedChanged
        If boEnProceso Then Exit Sub

        ' Regenerar información
        subCargarDatos(False)

        Try
            ' sender is typed Object, so .name is resolved late-bound; any failure here only
            ' beeps.
            Select Case sender.name
                Case "chkTras_Desg"
                    tabIVA.SelectTab(tabTrasladado)

                Case "chkAcred_Desg"
                    tabIVA.SelectTab(tabAcreditado)

            End Select
        Catch ex As Exception
            Beep()
        End Try
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unchecks the form's menu item and stores both breakdown checkboxes as "Des" or "-". The
    ''' first load compares against "Des", so any other stored value means unchecked.
    ''' </summary>
    Private Sub frm_Close(sender As Object, e As EventArgs) Handles Me.Closing

        '----Actualiza menú
        frmAP_Menu.tsmi_IVA_Determina.Checked = False

        '----Guarda configuración
        pfrEM_Config_Guardar("IVA_Tra_De", (If(chkTras_Desg.Checked, "Des", "-")))
        pfrEM_Config_Guardar("IVA_Acr_De", (If(chkAcred_Desg.Checked, "Des", "-")))
    End Sub

    ''' <summary>
    ''' Runs a reload left pending by subActualiza.
    ''' </summary>
    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        ' Genera Datos
        If boPendiente Then subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Runs the first full load with boInicio True. boEnProceso is set beforehand, and
    ''' subCargarDatos's Finally block clears it again.
    ''' </summary>
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        boEnProceso = True
        boCerrarForm = False

        Dim boError As Boolean = subCargarDatos(True)

        ' On failure the form is flagged to close once shown, and boEnProceso is left True so
        ' later combo and checkbox changes do nothing. On success the menu item is checked.
        If boError Then
            boCerrarForm = True
            boEnProceso = True
        Else

            ' Actualiza menú
            frmAP_Menu.tsmi_IVA_Determina.Checked = True

            boEnProceso = False
        End If
    End Sub
    ''' <summary>
    ''' The flag is cleared before queuing Close, so a later VisibleChanged event cannot queue it a
    ''' second time.
    ''' </summary>
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Closing inside its own Show leaves Mono's MDI manager without the form: the close waits
        ' until Show has returned.
        If boCerrarForm Then boCerrarForm = False : BeginInvoke(New MethodInvoker(AddressOf Close))
    End Sub

    ''' <summary>
    ''' Double-clicking a row in either detail grid opens the account query form on the account
    ''' number that starts the row's first cell.
    ''' </summary>
    Private Sub grdCosto_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdTrasladado.CellContentDoubleClick, grdAcreditado.CellContentDoubleClick
        Dim dv1 As DataGridView

        ' Comprueba que el Grid sea valido
        Try
            dv1 = DirectCast(sender, DataGridView)
        Catch ex As Exception
            Exit Sub
        End Try
        ' With no current cell or no rows there is nothing to look up.
        If dv1.CurrentCell Is Nothing Then Exit Sub
        If dv1.Rows.Count <= 0 Then Exit Sub

        ' The concept cell holds "number  name". Trimming removes the seven-space indent of
        ' breakdown rows, so those rows open their own account.
        Try
            ' Obtiene la cuenta del grid

            ' Toma el renglón Actual
            Dim sTemp As String = dv1.Rows(dv1.CurrentRow.Index).Cells(0).Value.ToString.Trim
            Dim iPos As Integer = sTemp.IndexOf(" ")

            ' The account number is the text before the first space and must be at least two
            ' characters. For "ABC  XYZ", iPos is 3 and the number is "ABC". The totals row trims
            ' to "Totales", which has no space (iPos -1), so it is skipped.
            If Not (iPos > 1) Then Exit Sub
            sTemp = Mid(sTemp, 1, iPos)
            If sTemp = "" Then Exit Sub

            ' Crea la Forma
            If Application.OpenForms().OfType(Of Form).Contains(frmCC_Consulta) Then
                ' An already open frmCC_Consulta default instance is brought forward; otherwise it
                ' is shown as an MDI child of frmAP_Menu. Either way it is then told which account
                ' to select.
                frmCC_Consulta.Select()
            Else
                frmCC_Consulta.MdiParent = (frmAP_Menu)
                frmCC_Consulta.Show()
            End If

            ' Comandos para la forma
            frmCC_Consulta.subSeleccionaCta(sTemp)
        Catch ex As Exception
            ' Any failure, such as an empty cell value, silently abandons the lookup.
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Any of the three grids taking focus runs a reload left pending by subActualiza.
    ''' </summary>
    Private Sub grdDetermina_GotFocus(sender As Object, e As EventArgs) Handles grdDetermina.GotFocus, grdTrasladado.GotFocus, grdAcreditado.GotFocus
        ' Genera Datos
        If boPendiente Then subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' The same deferred reload, for the tab control.
    ''' </summary>
    Private Sub tabISR_GotFocus(sender As Object, e As EventArgs) Handles tabIVA.GotFocus
        ' Genera Datos
        If boPendiente Then subCargarDatos(False)
    End Sub

    ' Control de Cajas
    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txPeridoDeterminacion.GotFocus, txRegimen.GotFocus, txRFC.GotFocus
        ' Text boxes map to labels the same way as combos (txRFC to lbRFC), but without trimming a
        ' trailing digit. Unlike the combo handler, this one also passes the box itself to
        ' pfcTx_Foco.
        Dim x As TextBox = DirectCast(sender, TextBox)

        ' Label asociado a la caja
        Dim sLabel As String = "lb" & Mid(x.Name, 3)
        Dim lbl As Label = DirectCast(x.Parent.Controls(sLabel), Label)
        pfcTx_Foco(lbl, "Az2", True, x, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' The same Enter and Shift+Enter navigation as cb_KeyDown, applied to whatever control is
    ''' active.
    ''' </summary>
    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txPeridoDeterminacion.KeyDown, txRegimen.KeyDown, txRFC.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim shift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift)
        Me.SelectNextControl(Me.ActiveControl, Not shift, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    ''' <summary>
    ''' Returns the label to the "Neg" style when the box loses focus.
    ''' </summary>
    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txPeridoDeterminacion.LostFocus, txRegimen.LostFocus, txRFC.LostFocus
        Dim x As TextBox = DirectCast(sender, TextBox)

        ' Label Asociado
        Dim sLabel As String = "lb" & Mid(x.Name, 3)
        Dim lbl As Label = DirectCast(x.Parent.Controls(sLabel), Label)
        pfcTx_Foco(lbl, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Loads everything and returns True on any failure, False on success. boInicio True also fills
    ''' the period and regime combos, the company boxes and the checkbox states; False only
    ''' refreshes the RFC and keeps the current selections. Order matters: the regime must be
    ''' selected before iPeriodoPago is derived, and aMeses is filled by the transferred, creditable
    ''' and withheld passes in turn before the summary grid reads it.
    ''' </summary>
    Private Function subCargarDatos(boInicio As Boolean) As Boolean
        ' Ya no está pendiente
        boPendiente = False

        ' No actualiza
        boEnProceso = True

        ' Detine si ha ocurrido o no un error
        Dim boError As Boolean = True
        ' sMsg is replaced before each stage, so the error box names the stage that threw.
        Dim sMsg As String = "Error al cargar los datos del Cálculo del IVA"

        Try
            ' sTemp is a scratch buffer reused throughout; each use starts with Clear.
            Dim sTemp As New System.Text.StringBuilder
            ' Inicializa los combos
            If boInicio Then
                ' Periodo
                pfaCB_Periodo(cbPeriodo, AP_Ejercicio, 3)
                ' The global current period is selected and remembered in iCB_Periodo, which lets
                ' cb_SelectedIndexChanged tell a real change from a repeat.
                iCB_Periodo = AP_Ejercicio_Periodo
                cbPeriodo.SelectedValue = iCB_Periodo

                ' ----RFC
                sTemp.Clear()
                sTemp.Append(pfrEM_Campo("RFC"))
                txRFC.Text = sTemp.ToString    ' Verifica que exista algo

                ' ----Regimen
                sTemp.Clear()
                sTemp.Append(CS_QuitarGuiones(txRFC.Text))
                ' An RFC that is 12 characters long after CS_QuitarGuiones sets boPM. That flag
                ' picks the regime list and the default regime below.
                Dim boPM As Boolean = sTemp.ToString.Length = 12
                pfrEM_RegimenesFiscales(cbRegimen, boPM)

                ' The three information boxes stay enabled but read-only, with a tinted
                ' background.
                txRegimen.Enabled = True
                txRegimen.ReadOnly = True
                txRegimen.BackColor = Color.AliceBlue

                txRFC.Enabled = True
                txRFC.ReadOnly = True
                txRFC.BackColor = Color.AliceBlue

                txPeridoDeterminacion.Enabled = True
                txPeridoDeterminacion.ReadOnly = True
                txPeridoDeterminacion.BackColor = Color.AliceBlue
                ' ---- Coloca el régimen Fiscal de la empresa
                sTemp.Clear()
                ' Only the first three characters of the stored regime are used, and only if they
                ' are numeric. If that leaves no selection, the default follows boPM:
                ' PM_Regimen_General when True, PF_ActEmpProf otherwise.
                sTemp.Append(Mid(pfrEM_Campo("RegimenFiscal"), 1, 3))
                If sTemp.Length > 0 Then
                    If IsNumeric(sTemp.ToString) Then
                        cbRegimen.SelectedValue = Integer.Parse(sTemp.ToString)
                    End If
                End If

                ' Por si no tiene Régimen
                If cbRegimen.SelectedIndex = -1 Then
                    ' Régimen por omisión según el tipo de persona
                    cbRegimen.SelectedValue = If(boPM, ISR_TipoRegimen.PM_Regimen_General, ISR_TipoRegimen.PF_ActEmpProf)
                End If

                ' These assignments raise CheckedChanged, but boEnProceso is True, so no nested
                ' reload starts.
                sTemp.Clear()
                sTemp.Append(pfrEM_Config("IVA_Tra_De"))
                chkTras_Desg.Checked = (sTemp.ToString = "Des")

                sTemp.Clear()
                sTemp.Append(pfrEM_Config("IVA_Acr_De"))
                chkAcred_Desg.Checked = (sTemp.ToString = "Des")

                ' Configura la imagen del boton de configuración
                cmdConfig.Image = New Bitmap(My.Resources.Resources.Configurar, 18, 18)
                cmdConfig.BackColor = ts1.BackColor
            Else
                ' Actualiza satos de la empresa
                sTemp.Clear()
                ' Later loads only refresh the RFC text; boPM and the regime list are not rebuilt.
                sTemp.Append(pfrEM_Campo("RFC"))
                txRFC.Text = sTemp.ToString    ' Verifica que exista algo

            End If

            ' PeriodoPago->Tipo Determinación
            Dim iPeriodoPago As Integer = 1
            ' Maps the selected regime to a period length passed to the dataset queries; any
            ' regime not listed uses 1.
            Select Case cbRegimen.SelectedValue
                Case ISR_TipoRegimen.PM_Regimen_General
                    iPeriodoPago = 12

                Case ISR_TipoRegimen.PF_Arrendamiento
                    iPeriodoPago = 1

                Case ISR_TipoRegimen.PF_ActEmpProf
                    iPeriodoPago = 12

                Case ISR_TipoRegimen.PF_IncFiscal
                    iPeriodoPago = 2

                Case ISR_TipoRegimen.PF_Regimen_Simplificado_Confianza
                    iPeriodoPago = 1

                Case ISR_TipoRegimen.PM_Regimen_Simplificado_Confianza
                    iPeriodoPago = 12

                Case Else
                    iPeriodoPago = 1
            End Select
            ' Only 1 and 2 survive this check. A regime mapped to 12, such as PM_Regimen_General,
            ' becomes 1, so it is queried and labelled "Mensual".
            If iPeriodoPago < 1 Or iPeriodoPago > 2 Then iPeriodoPago = 1

            ' Coloca Régimen y Título del Reporte
            txRegimen.Text = cbRegimen.Text

            ' Período de Determinación
            Select Case iPeriodoPago
                Case 1
                    txPeridoDeterminacion.Text = "Mensual"
                Case 2
                    txPeridoDeterminacion.Text = "Bimestral"
                Case 3
                    txPeridoDeterminacion.Text = "Trimestral"
                Case 6
                    txPeridoDeterminacion.Text = "Semestral"
                Case 12
                    txPeridoDeterminacion.Text = "Anualizada"
                Case Else
                    txPeridoDeterminacion.Text = "-"
            End Select


            ' Limpia información
            tabIVA.TabPages.Clear()
            ' The tab pages are re-added only after every stage succeeds. subInicializarGrds
            ' empties all three grids before they are refilled.
            subInicializarGrds()

            Dim sngAcumulado As Double, sngMes As Double, sngConcepto As Double

            ' ---- Tabs
            sMsg = "Error al cargar los datos del Cálculo del ISR. Datos de Ingresos"
            ' aMeses holds the ten summary values by index: 0 to 3 are transferred figures, 4 is
            ' withheld, 5 to 8 are creditable figures and 9 is the tax payable. grdDetermina reads
            ' it row by row.
            Dim aMeses(9) As Double
            Dim oDS As New DataSet, oDR As DataRow
            ' A True result from the helper means failure and makes the whole load return True at
            ' once; the Finally block still clears boEnProceso.
            If modEMA.pfrIva_Determina_PolMovimientos_DataSet(oDS, iCB_Periodo, iPeriodoPago, modDef.enmIVA_Tipo.Trasladado, False, "") Then Return True

            sngAcumulado = 0
            sngMes = 0
            sngConcepto = 0
            Dim iRenglon As Integer = 0
            For Each oDR In oDS.Tables("Poliza_Movimiento").Rows
                ' Cantidad parcial
                Dim decParcial As Double

                'Debe->Haber->Signo
                decParcial = CDbl(oDR.Item("THaber") - oDR.Item("TDebe"))

                ' For transferred tax the credit side is the increase. A row with THaber 500 and
                ' TDebe 30 shows 470, while sngMes gains 500 and sngConcepto gains 30.
                sngMes += oDR("THaber")
                sngConcepto += oDR("TDebe")

                ' Inserta un renglón de datos
                grdTrasladado.Rows.Add()

                ' Guarda el Concepto y el Importe en el grid
                grdTrasladado.Rows(iRenglon).Cells(colTras_Concepto.Index).Value = oDR.Item("NumCta") & "  " & oDR.Item("NomCta")
                ' Account rows show "-" in the accumulated column; Actual and Total both get the
                ' row's net amount.
                grdTrasladado.Rows(iRenglon).Cells(colTras_Acumulado.Index).Value = "-"
                grdTrasladado.Rows(iRenglon).Cells(colTras_Act.Index).Value = decParcial
                grdTrasladado.Rows(iRenglon).Cells(colTras_Total.Index).Value = decParcial

                ' Rows.Add adds an empty row that is then filled by index, so iRenglon must always
                ' point at the row just added.
                iRenglon += 1

                ' Muestra el desglose de cuentas y movimientos
                If chkTras_Desg.Checked Then

                    ' Dataset de subcuentas
                    Dim oDS1 As New DataSet, oDR1 As DataRow
                    ' The breakdown query keeps the period and length but filters on this account
                    ' id and policy type, and passes True for the flag the summary query passes
                    ' False for.
                    Dim sFiltro As String

                    ' Genera el filtro para buscar informamción
                    sFiltro = String.Format("CC.IdCta =  {0} AND Poliza.TipoPoliza = '{1}'",
                                            oDR("IdCta"),
                                            oDR("TipoPoliza"))

                    If modEMA.pfrIva_Determina_PolMovimientos_DataSet(oDS1, iCB_Periodo, iPeriodoPago,
                                                                  modDef.enmIVA_Tipo.Trasladado, True, sFiltro) Then Return True

                    ' Breakdown rows are indented by seven spaces, greyed out, and fill only the
                    ' Actual column.
                    For Each oDR1 In oDS1.Tables("Poliza_Movimiento").Rows
                        'Debe->Haber->Signo
                        decParcial = CDbl(oDR1.Item("THaber") - oDR1.Item("TDebe"))

                        ' Inserta un renglón de datos
                        grdTrasladado.Rows.Add()

                        ' Guarda el Concepto y el importen n el grid
                        grdTrasladado.Rows(iRenglon).Cells(colTras_Concepto.Index).Value = "       " & oDR1.Item("NumCta") & "  " & oDR1.Item("NomCta")
                        grdTrasladado.Rows(iRenglon).Cells(colTras_Act.Index).Value = decParcial

                        grdTrasladado.Rows(iRenglon).Cells(colTras_Concepto.Index).Style.ForeColor = Color.Gray
                        grdTrasladado.Rows(iRenglon).Cells(colTras_Total.Index).Style.ForeColor = Color.Gray
                        grdTrasladado.Rows(iRenglon).Cells(colTras_Act.Index).Style.ForeColor = Color.Gray
                        grdTrasladado.Rows(iRenglon).Cells(colTras_Acumulado.Index).Style.ForeColor = Color.Gray

                        iRenglon += 1
                    Next

                    ' Libera la memoria
                    oDS1.Dispose()

                End If

            Next

            ' Despliega el lote
            If iRenglon > 0 Then

                ' Justificación a la derecha
                Dim oCellStyle As DataGridViewCellStyle

                ' Agrega un renglón en blanco
                grdTrasladado.Rows.Add()

                ' Guarda el Concepto y el importen n el grid
                grdTrasladado.Rows(iRenglon).Cells(colTras_Concepto.Index).Value = "Totales   "

                ' Acumulado
                If sngAcumulado = 0 Then
                    grdTrasladado.Rows(iRenglon).Cells(colTras_Acumulado.Index).Value = "-"
                Else
                    grdTrasladado.Rows(iRenglon).Cells(colTras_Acumulado.Index).Value = sngAcumulado
                End If

                'Actual
                grdTrasladado.Rows(iRenglon).Cells(colTras_Act.Index).Value = sngMes - sngConcepto

                ' Total
                grdTrasladado.Rows(iRenglon).Cells(colTras_Total.Index).Value = sngAcumulado + sngMes - sngConcepto

                ' The totals style is the Acumulado cell's own style object, made bold,
                ' right-aligned, "#,##0.00" and light blue, then assigned to all four cells of the
                ' row, which share it.
                oCellStyle = grdTrasladado.Rows(iRenglon).Cells(colTras_Acumulado.Index).Style
                oCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                oCellStyle.Format = "#,##0.00"
                oCellStyle.Font = New Font(grdTrasladado.DefaultCellStyle.Font, FontStyle.Bold)
                oCellStyle.BackColor = Color.LightBlue

                ' Color y Estilo de la celda
                grdTrasladado.Rows(iRenglon).Cells(colTras_Concepto.Index).Style = oCellStyle
                grdTrasladado.Rows(iRenglon).Cells(colTras_Acumulado.Index).Style = oCellStyle
                grdTrasladado.Rows(iRenglon).Cells(colTras_Act.Index).Style = oCellStyle
                grdTrasladado.Rows(iRenglon).Cells(colTras_Total.Index).Style = oCellStyle


            End If

            ' sngAcumulado was reset to 0 before the loop, so aMeses(2) here equals the period
            ' amount.
            aMeses(0) = sngAcumulado    'IVA Trasladado
            aMeses(1) = sngMes          'IVA Traslado Periodo
            aMeses(2) = sngMes + sngAcumulado

            ' The debit sum is subtracted from the payable as tax not collected.
            aMeses(3) = sngConcepto     ' IVA no cobrado

            ' Disposed because the same variable is filled again by the next stage's query.
            oDS.Dispose()

            '------ ACREDITADO
            sMsg = "Error al cargar los datos del Cálculo del IVA. Datos Acreditado"
            ' The creditable stage mirrors the transferred one with the sign reversed.
            If modEMA.pfrIva_Determina_PolMovimientos_DataSet(oDS, iCB_Periodo, iPeriodoPago, modDef.enmIVA_Tipo.Acreditado, False, "") Then Return True

            sngAcumulado = 0
            sngMes = 0
            sngConcepto = 0
            iRenglon = 0
            For Each oDR In oDS.Tables("Poliza_Movimiento").Rows
                ' Cantidad parcial
                Dim decParcial As Double

                'Debe->Haber->Signo
                decParcial = CDbl(oDR.Item("TDebe") - oDR.Item("THaber"))

                ' Here the debit side is the increase. TDebe 300 with THaber 20 shows 280; sngMes
                ' sums debits and sngConcepto sums credits.
                sngMes += oDR("TDebe")
                sngConcepto += oDR("THaber")

                ' Inserta un renglón de datos
                grdAcreditado.Rows.Add()

                ' Guarda el Concepto y el importen n el grid
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Concepto.Index).Value = oDR.Item("NumCta") & "  " & oDR.Item("NomCta")
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Acumulado.Index).Value = "-"
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Actual.Index).Value = decParcial
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Total.Index).Value = decParcial
                iRenglon += 1

                ' Muestra el desglose de cuentas y movimientos
                If chkAcred_Desg.Checked Then

                    ' Dataset de subcuentas
                    Dim oDS1 As New DataSet, oDR1 As DataRow
                    Dim sFiltro As String

                    ' Genera el filtro para buscar informamción
                    sFiltro = String.Format("CC.IdCta =  {0} AND Poliza.TipoPoliza = '{1}'",
                                            oDR("IdCta"),
                                            oDR("TipoPoliza"))

                    ' The same filtered breakdown query, for creditable accounts.
                    If modEMA.pfrIva_Determina_PolMovimientos_DataSet(oDS1, iCB_Periodo, iPeriodoPago,
                                                                  modDef.enmIVA_Tipo.Acreditado, True, sFiltro) Then Return True

                    For Each oDR1 In oDS1.Tables("Poliza_Movimiento").Rows
                        'Debe->Haber->Signo
                        decParcial = CDbl(oDR1.Item("TDebe") - oDR1.Item("THaber"))

                        ' Inserta un renglón de datos
                        grdAcreditado.Rows.Add()

                        ' Guarda el Concepto y el Importe en el grid
                        grdAcreditado.Rows(iRenglon).Cells(colAcred_Concepto.Index).Value = "       " & oDR1.Item("NumCta") & "  " & oDR1.Item("NomCta")
                        grdAcreditado.Rows(iRenglon).Cells(colAcred_Actual.Index).Value = decParcial


                        grdAcreditado.Rows(iRenglon).Cells(colAcred_Concepto.Index).Style.ForeColor = Color.Gray
                        grdAcreditado.Rows(iRenglon).Cells(colAcred_Acumulado.Index).Style.ForeColor = Color.Gray
                        grdAcreditado.Rows(iRenglon).Cells(colAcred_Actual.Index).Style.ForeColor = Color.Gray
                        grdAcreditado.Rows(iRenglon).Cells(colAcred_Total.Index).Style.ForeColor = Color.Gray

                        iRenglon += 1
                    Next

                    ' Libera la memoria
                    oDS1.Dispose()

                End If

            Next

            ' Despliega el lote
            If iRenglon > 0 Then

                ' Justificación a la derecha
                Dim oCellStyle As DataGridViewCellStyle

                ' Agrega un renglón en blanco
                grdAcreditado.Rows.Add()

                ' Guarda el Concepto y el importen n el grid
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Concepto.Index).Value = "Totales"

                ' Acumulado
                If sngAcumulado = 0 Then
                    grdAcreditado.Rows(iRenglon).Cells(colAcred_Acumulado.Index).Value = "-"
                Else
                    grdAcreditado.Rows(iRenglon).Cells(colAcred_Acumulado.Index).Value = sngAcumulado
                End If

                'Actual
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Actual.Index).Value = sngMes - sngConcepto

                ' Total
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Total.Index).Value = sngAcumulado + sngMes - sngConcepto

                ' The same shared totals style, applied to the creditable grid.
                oCellStyle = grdAcreditado.Rows(iRenglon).Cells(colAcred_Acumulado.Index).Style
                oCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                oCellStyle.Format = "#,##0.00"
                oCellStyle.Font = New Font(grdAcreditado.DefaultCellStyle.Font, FontStyle.Bold)
                oCellStyle.BackColor = Color.LightBlue

                ' Color y Estilo de la celda
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Concepto.Index).Style = oCellStyle
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Acumulado.Index).Style = oCellStyle
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Actual.Index).Style = oCellStyle
                grdAcreditado.Rows(iRenglon).Cells(colAcred_Total.Index).Style = oCellStyle

            End If

            ' Index 7, the creditable total to date, is subtracted from the payable.
            aMeses(5) = sngAcumulado    ' IVA Acreditado
            aMeses(6) = sngMes          ' IVA Acreditado del período
            aMeses(7) = sngAcumulado + sngMes  ' IVA Acreditado a la fecha

            ' The credit sum of creditable accounts is added back to the payable.
            aMeses(8) = sngConcepto     'IVA por devoluciones

            oDS.Dispose()

            ' --------RETENIDO
            sMsg = "Error al cargar los datos del Cálculo del IVA. Datos Retenido"
            ' Withheld tax is only summed; it is not listed in any grid.
            If modEMA.pfrIva_Determina_PolMovimientos_DataSet(oDS, iCB_Periodo, iPeriodoPago, modDef.enmIVA_Tipo.RetenidoEfect, False, "") Then Return True

            sngAcumulado = 0
            sngMes = 0
            sngConcepto = 0
            iRenglon = 0

            For Each oDR In oDS.Tables("Poliza_Movimiento").Rows
                ' Cantidad parcial
                Dim decParcial As Double
                'Debe->Haber->Signo
                decParcial = CDbl(oDR.Item("TDebe") - oDR.Item("THaber"))

                sngMes += oDR("TDebe")
                sngConcepto += oDR("THaber")
            Next

            ' Net withheld tax is debits minus credits; 80 and 0 give 80.
            aMeses(4) = sngMes - sngConcepto

            sMsg = "Error al cargar los datos del Cálculo del IVA. Datos del IVA a cargo"
            ' Payable = transferred to date - not collected - withheld - creditable to date +
            ' returns. With aMeses(2) 1000, (3) 100, (4) 80, (7) 600 and (8) 20, the result is
            ' 240. A negative result is shown as 0.
            aMeses(9) = aMeses(2) - aMeses(3) - aMeses(4) - aMeses(7) + aMeses(8)
            If aMeses(9) < 0 Then aMeses(9) = 0

            '-----Determinación de IVA
            sMsg = "Error al cargar los datos del Cálculo del IVA. Datos de Determinación IVA"

            ' Indexes 0, 2, 5 and 7 are skipped. iOcultos counts the skips so far, so iTem -
            ' iOcultos is the row just added: iTem 3 follows two skips and lands in row 1, and
            ' iTem 9 lands in row 5, giving six rows.
            Dim iOcultos As Integer = 0
            For iTem As Integer = 0 To 9

                Dim boProcede As Boolean = True

                ' Verificar si la Fila debe ocultarse
                Select Case iTem
                    Case 0
                        boProcede = False
                    Case 5
                        boProcede = False
                    Case 7
                        boProcede = False
                    Case 2
                        boProcede = False
                End Select

                If Not boProcede Then
                    iOcultos += 1
                    Continue For
                End If

                ' Datos del Grid
                grdDetermina.Rows.Add()

                ' Guarda el Concepto de acuerdo al renglon
                Select Case iTem
                    Case 0
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Index).Value = "Suma de IVA trasladado de periodos anteriores"
                    Case 1
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Index).Value = "IVA trasladado del periodo"
                    Case 2
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Index).Value = "Total de IVA trasladado a la fecha"
                    Case 3
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Index).Value = "IVA no cobrado por devoluciones descuentos y bonificaciones de ventas"
                    Case 4
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Index).Value = "IVA Retenido"
                    Case 5
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Index).Value = "Suma de IVA acreditado de periodos anteriores"
                    Case 6
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Index).Value = "IVA acreditado del periodo"
                    Case 7
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Index).Value = "Total de IVA acreditado a la fecha"
                    Case 8
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Index).Value = "IVA por devoluciones descuentos y bonificaciones de gastos"
                    Case 9
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Index).Value = "Impuesto a cargo"
                End Select

                ' The sign column reads as a running calculation: "+" for the period's transferred
                ' tax and for returns on expenses, "-" for tax not collected, withheld and
                ' creditable tax, and "=" for the payable.
                Select Case iTem
                    Case 1
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo1.Index).Value = "+"
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Importe.Index).Value = aMeses(iTem)
                    Case 6
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo1.Index).Value = "-"
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Importe.Index).Value = aMeses(iTem)
                    Case 8
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo1.Index).Value = "+"
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Importe.Index).Value = aMeses(iTem)

                    Case 0, 5
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo1.Index).Value = "-"
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Importe.Index).Value = aMeses(iTem)
                    Case 3, 4
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo1.Index).Value = "-"
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Importe.Index).Value = aMeses(iTem)

                    Case 2, 7, 9
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo1.Index).Value = "="
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Importe.Index).Value = aMeses(iTem)
                End Select

                ' Totales
                If iTem = 2 Or iTem = 7 Or iTem = 9 Then
                    ' Among the rows shown, only index 9 reaches this block; it gets bold cells on
                    ' light blue, with fonts built from grdDetermina.Font.
                    grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Name).Style.Font = New Font(grdDetermina.Font, FontStyle.Bold)
                    grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo1.Name).Style.Font = New Font(grdDetermina.Font, FontStyle.Bold)
                    grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Parcial.Name).Style.Font = New Font(grdDetermina.Font, FontStyle.Bold)
                    grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo2.Name).Style.Font = New Font(grdDetermina.Font, FontStyle.Bold)
                    grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Importe.Name).Style.Font = New Font(grdDetermina.Font, FontStyle.Bold)
                    If iTem = 2 Or iTem = 7 Then
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Name).Style.BackColor = Color.LightCyan
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Parcial.Name).Style.BackColor = Color.LightCyan
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo1.Name).Style.BackColor = Color.LightCyan
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Importe.Name).Style.BackColor = Color.LightCyan
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo2.Name).Style.BackColor = Color.LightCyan
                    Else
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Concepto.Name).Style.BackColor = Color.LightBlue
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo1.Name).Style.BackColor = Color.LightBlue
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Parcial.Name).Style.BackColor = Color.LightBlue
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Signo2.Name).Style.BackColor = Color.LightBlue
                        grdDetermina.Rows(iTem - iOcultos).Cells(colDet_Importe.Name).Style.BackColor = Color.LightBlue
                    End If
                End If

            Next

            ' ------ Actualización de Tabs
            sMsg = "Error al cargar los datos del Cálculo del ISR. Cargando Tabs"
            ' Pages are re-added in a fixed order, summary first; callers that want another page
            ' select it afterwards.
            tabIVA.TabPages.Add(tabDetermina)
            tabIVA.TabPages.Add(tabTrasladado)
            tabIVA.TabPages.Add(tabAcreditado)


            ' Applies the edit-mode layout after each successful load.
            subVerificarEstado()
        Catch ex As Exception
            ' An error shows the stage message plus the exception text, reapplies the layout and
            ' returns True. Finally runs on every exit path, including each early Return True.
            sMsg = sMsg & vbCrLf & ex.Message
            MsgBox(sMsg, MsgBoxStyle.Critical, Text)
            subVerificarEstado()
            Return True
        Finally
            boEnProceso = False
        End Try

        boEnProceso = False

        Return False
    End Function
    ''' <summary>
    ''' Resets the three grids before each load: read-only, single-cell selection, no rows added or
    ''' deleted by the user, no row headers, and no rows.
    ''' </summary>
    Private Sub subInicializarGrds()
        ' ---- Estilo
        ' Inicialización del grid
        Dim StyleTitles As New DataGridViewCellStyle

        StyleTitles.Alignment = DataGridViewContentAlignment.MiddleCenter
        StyleTitles.BackColor = SystemColors.Control
        ' A single header style instance is shared by all three grids.
        StyleTitles.Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        StyleTitles.ForeColor = SystemColors.WindowText
        StyleTitles.SelectionBackColor = SystemColors.Highlight
        StyleTitles.SelectionForeColor = SystemColors.HighlightText
        StyleTitles.WrapMode = DataGridViewTriState.[True]
        grdDetermina.ColumnHeadersDefaultCellStyle = StyleTitles

        ' Cuando no hay nada
        grdDetermina.DefaultCellStyle.NullValue = ""

        '----------- Configuración
        grdDetermina.AllowUserToAddRows = False
        grdDetermina.AllowUserToDeleteRows = False
        grdDetermina.ReadOnly = True
        grdDetermina.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdDetermina.MultiSelect = False
        grdDetermina.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdDetermina.AllowUserToResizeColumns = True
        grdDetermina.AllowUserToResizeRows = False
        grdDetermina.AllowUserToOrderColumns = False

        ' Apariencia predefinida del Grid--------------------------------------
        grdDetermina.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdDetermina.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdDetermina.RowHeadersDefaultCellStyle.Font = New Font(grdDetermina.Font, FontStyle.Bold)
        grdDetermina.RowsDefaultCellStyle.BackColor = Color.White
        grdDetermina.AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.None
        grdDetermina.RowHeadersVisible = False

        ' Limpia los renglones del grid
        grdDetermina.Rows.Clear()

        ' Summary columns cannot be sorted, so the rows stay in calculation order. The detail
        ' grids instead let users reorder columns.
        colDet_Concepto.SortMode = DataGridViewColumnSortMode.NotSortable
        colDet_Signo1.SortMode = DataGridViewColumnSortMode.NotSortable
        colDet_Parcial.SortMode = DataGridViewColumnSortMode.NotSortable
        colDet_Signo2.SortMode = DataGridViewColumnSortMode.NotSortable
        colDet_Importe.SortMode = DataGridViewColumnSortMode.NotSortable


        ' TRASLADADO-----------------

        grdTrasladado.ColumnHeadersDefaultCellStyle = StyleTitles

        ' Cuando no hay nada
        grdTrasladado.DefaultCellStyle.NullValue = ""

        ' Configuración
        grdTrasladado.AllowUserToAddRows = False
        grdTrasladado.AllowUserToDeleteRows = False
        grdTrasladado.AllowUserToOrderColumns = True
        grdTrasladado.ReadOnly = True
        grdTrasladado.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdTrasladado.MultiSelect = False
        grdTrasladado.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdTrasladado.AllowUserToResizeColumns = True
        grdTrasladado.AllowUserToResizeRows = False

        ' Apariencia predefinida del Grid--------------------------------------
        grdTrasladado.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdTrasladado.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdTrasladado.RowHeadersDefaultCellStyle.Font = New Font(grdTrasladado.Font, FontStyle.Bold)
        ' Detail grids alternate light cyan and white rows.
        grdTrasladado.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdTrasladado.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        grdTrasladado.AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.None
        grdTrasladado.RowHeadersVisible = False

        ' Limpia los renglones del grid
        grdTrasladado.Rows.Clear()

        ' ACREDITADO ----------------------

        grdAcreditado.ColumnHeadersDefaultCellStyle = StyleTitles

        ' Cuando no hay nada
        grdAcreditado.DefaultCellStyle.NullValue = ""

        ' Configuración
        grdAcreditado.AllowUserToAddRows = False
        grdAcreditado.AllowUserToDeleteRows = False
        grdAcreditado.AllowUserToOrderColumns = True
        grdAcreditado.ReadOnly = True
        grdAcreditado.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdAcreditado.MultiSelect = False
        grdAcreditado.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdAcreditado.AllowUserToResizeColumns = True
        grdAcreditado.AllowUserToResizeRows = False

        ' Apariencia predefinida del Grid--------------------------------------
        grdAcreditado.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdAcreditado.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdAcreditado.RowHeadersDefaultCellStyle.Font = New Font(grdAcreditado.Font, FontStyle.Bold)
        grdAcreditado.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdAcreditado.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        grdAcreditado.AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.None
        grdAcreditado.RowHeadersVisible = False

        ' Limpia los renglones del grid
        grdAcreditado.Rows.Clear()

        ' Justificación a la izquierda
        Dim StyleCellIzq As DataGridViewCellStyle = colTras_Concepto.DefaultCellStyle
        ' StyleCellIzq is colTras_Concepto's own style object, changed here and then shared with
        ' colAcred_Concepto.
        StyleCellIzq.Alignment = DataGridViewContentAlignment.MiddleLeft
        colTras_Concepto.DefaultCellStyle = StyleCellIzq
        colAcred_Concepto.DefaultCellStyle = StyleCellIzq

        ' Justificación a la derecha
        Dim StyleCellDer As DataGridViewCellStyle = colTras_Acumulado.DefaultCellStyle
        ' Numeric columns in all three grids share one right-aligned style. "#,##0.00" shows
        ' 1234.5 as 1,234.50, while the "-" strings stay as text.
        StyleCellDer.Alignment = DataGridViewContentAlignment.MiddleRight
        StyleCellDer.Format = "#,##0.00"
        StyleCellDer.Font = New Font(grdTrasladado.DefaultCellStyle.Font, FontStyle.Regular)
        colDet_Parcial.DefaultCellStyle = StyleCellDer
        colDet_Importe.DefaultCellStyle = StyleCellDer
        colTras_Acumulado.DefaultCellStyle = StyleCellDer
        colTras_Act.DefaultCellStyle = StyleCellDer
        colTras_Total.DefaultCellStyle = StyleCellDer

        colAcred_Actual.DefaultCellStyle = StyleCellDer
        colAcred_Acumulado.DefaultCellStyle = StyleCellDer
        colAcred_Total.DefaultCellStyle = StyleCellDer

        ' Both sign columns share one centred style.
        Dim StyleCellCenter As DataGridViewCellStyle = colDet_Signo1.DefaultCellStyle
        StyleCellCenter.Alignment = DataGridViewContentAlignment.MiddleCenter
        colDet_Signo1.DefaultCellStyle = StyleCellCenter
        colDet_Signo2.DefaultCellStyle = StyleCellCenter

    End Sub
    ''' <summary>
    ''' Writes the regime only when the chosen value differs from the stored one, then reloads
    ''' keeping the current selections. It always returns False.
    ''' </summary>
    Private Function subGuardarCambios() As Boolean
        ' Guarda los cambios
        boModificando = False

        '------RÉGIMEN FISCAL DE LA EMPRESA
        Dim sTemp As New System.Text.StringBuilder
        sTemp.Append(Mid(pfrEM_Campo("RegimenFiscal"), 1, 3))
        ' An empty or non-numeric stored code gets "-" appended, so it cannot equal a numeric
        ' combo value and the choice is saved. A stored "601..." gives "601", which matches a
        ' selected 601, so nothing is written.
        If sTemp.Length <= 0 OrElse Not IsNumeric(sTemp.ToString) Then sTemp.Append("-")

        ' Actualiza el Régimen la Fiscal de la Empresa
        If cbRegimen.SelectedValue.ToString <> sTemp.ToString Then
            pfrEM_Campo_Guardar("RegimenFiscal", CStr(cbRegimen.SelectedValue))
        End If

        ' boInicio False keeps cbRegimen's selection, so the new regime drives this reload.
        subCargarDatos(False)
        Return False
    End Function
    ''' <summary>
    ''' Applies boModificando to the buttons and regime controls, then aligns the tab control under
    ''' cbPeriodo. It returns True only if that throws.
    ''' </summary>
    Private Function subVerificarEstado() As Boolean
        ' Verifica el estado del editar
        Try

            ' Habilita los Botones
            cmdGuardar.Visible = boModificando
            cmdDeshacer.Visible = boModificando
            cmdModificar.Visible = Not boModificando
            cmdConfig.Visible = False
            ' cbRegimen and txRegimen are never visible at the same time.
            cbRegimen.Visible = boModificando
            txRegimen.Visible = Not boModificando
            cbRegimen.Enabled = boModificando

            ' Posición del Tab
            Dim dTop As Double = cbPeriodo.Top + cbPeriodo.Height + 7
            ' Places tabIVA 7 pixels below cbPeriodo and changes its height so the bottom edge
            ' stays put. With cbPeriodo at Top 10 and Height 21, dTop is 38; a tab at Top 50 with
            ' Height 400 becomes Top 38 with Height 412, still ending at 450.
            If tabIVA.Top <> dTop Then
                Dim dHeight As Double = tabIVA.Height + tabIVA.Top - dTop
                tabIVA.Top = CInt(dTop)
                tabIVA.Height = CInt(dHeight)
            End If

        Catch ex As Exception
            MsgBox("Error al verificar el estado de la pantalla" & vbCrLf & ex.Message, MsgBoxStyle.Critical, Text)
            Return True
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Only sets the flag; the reload runs when the form, a grid, the tab control or cbPeriodo next
    ''' gets focus, and keeps the current selection.
    ''' </summary>
    Public Sub subActualiza()
        ' La forma está pendiente de actualizar
        boPendiente = True
    End Sub

End Class

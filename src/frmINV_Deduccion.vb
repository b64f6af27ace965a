''' <summary>
''' Shows a grid of investment rows for a period picked either by month (dtPeriodo) or from a period
''' combo (cbPeriodo), lets the user move between rows, export the grid to Excel, and turn checked
''' rows into journal entries (Poliza) that post each row's DepreciaAcumulada to its asset and
''' expense accounts. Entries go either one per row or as one combined entry, depending on
''' chkMultiPoliza. boEnProceso mutes the change handlers while loading or while code rewrites
''' control values. boPendiente, set from outside through subActualiza, makes the next focus or
''' selection event call subCargarDatos(False). iPeriodo and iCB_Periodo hold the last loaded month
''' and combo period, so a reload runs only on a real change. frm_Load must run first: it calls
''' subCargarDatos(True) with boEnProceso set and clears the flag only when that call returns False.
''' </summary>
Public Class frmINV_Deduccion

    ''' <summary>
    ''' Set when the first subCargarDatos(True) returns True; frm_VisibleChanged then closes the
    ''' form instead of sizing it.
    ''' </summary>
    Dim boCerrarForm As Boolean
    ''' <summary>
    ''' Starts True so that change events raised while controls are filled during load are ignored
    ''' until frm_Load clears it.
    ''' </summary>
    Dim boEnProceso As Boolean = True
    ''' <summary>
    ''' Last month read from dtPeriodo; dtSelect_ValueChanged reloads only when the new month
    ''' differs from it.
    ''' </summary>
    Dim iPeriodo As Integer = 0
    ''' <summary>
    ''' Raised by subActualiza; the focus and selection handlers check it and reload before doing
    ''' anything else.
    ''' </summary>
    Dim boPendiente As Boolean = False
    Dim iLineaPasivo As Integer = 0

    Dim boCB_Periodo As Boolean = False         'Controla la visualización del combo de período 
    ''' <summary>
    ''' Last SelectedValue of cbPeriodo; cmdPoliza_Click labels the entry " (Anual)" when it is 12
    ''' and uses the combo text when it is above 12.
    ''' </summary>
    Dim iCB_Periodo As Integer = 0

    ''' <summary>
    ''' Also gives the month for the entry date, the existence checks and the automatic entry
    ''' number.
    ''' </summary>
    Dim iPerDatos As Integer = 0               'Control del mes actual de los datos que se presentan

#Region "Eventos de los controles"

    ''' <summary>
    ''' Finds the caption by swapping the "cb" prefix for "lb" and dropping a trailing 1 or 2, so
    ''' cbPeriodo and cbPeriodo2 both map to lbPeriodo; the label must exist in the same parent.
    ''' </summary>
    Private Sub cb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPeriodo.GotFocus
        Dim cbName As ComboBox = sender
        Dim sLB As String = "lb" & Mid(cbName.Name, 3)
        If Mid(sLB, sLB.Length) = "1" Or Mid(sLB, sLB.Length) = "2" Then sLB = Mid(sLB, 1, sLB.Length - 1)
        Dim lbName As Label = cbName.Parent.Controls(sLB)
        pfcTx_Foco(lbName, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Enter moves focus forward and Shift+Enter moves it back; suppressing the key keeps the combo
    ''' from acting on Enter itself.
    ''' </summary>
    Private Sub cb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbPeriodo.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim isShiftDown As Boolean
        ' KeyCode is already Enter at this point, so this is true only when Shift is the sole
        ' modifier.
        isShiftDown = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
        Dim oCB As ComboBox = ActiveControl
        SelectNextControl(oCB, Not isShiftDown, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Same label lookup as cb_GotFocus, restoring the caption with the "Neg" style.
    ''' </summary>
    Private Sub cb_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPeriodo.LostFocus
        Dim cbName As ComboBox = sender
        Dim sLB As String = "lb" & Mid(cbName.Name, 3)
        If Mid(sLB, sLB.Length) = "1" Or Mid(sLB, sLB.Length) = "2" Then sLB = Mid(sLB, 1, sLB.Length - 1)
        Dim lbName As Label = cbName.Parent.Controls(sLB)
        pfcTx_Foco(lbName, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Reloads only when the combo's SelectedValue differs from iCB_Periodo; boEnProceso is held
    ''' during the reload so change events it raises are ignored.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPeriodo.SelectedIndexChanged
        If boEnProceso Then Exit Sub

        Dim oCB As ComboBox = sender
        If oCB.Items.Count < 0 Then Exit Sub
        If oCB.SelectedIndex < 0 Then Exit Sub
        Dim iItem As Integer = oCB.SelectedIndex
        If iItem < 0 Then Exit Sub
        boEnProceso = True
        If oCB.Name = cbPeriodo.Name Then
            'Verifica si ha habido cambio
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = cbPeriodo.SelectedValue
                subCargarDatos(False)
            End If
        End If
        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Toggles between the month picker and the period combo; reloads when the two selections
    ''' differ, e.g. iPeriodo 3 and iCB_Periodo 12, then subVerificarEstado swaps which control is
    ''' visible.
    ''' </summary>
    Private Sub cmdCambioFecha_Click(sender As Object, e As System.EventArgs) Handles cmdCambioFecha.Click
        boCB_Periodo = Not boCB_Periodo
        If iPeriodo <> iCB_Periodo Then subCargarDatos(False)
        subVerificarEstado()
    End Sub

    Private Sub cmdExpExcel_Click(sender As Object, e As System.EventArgs) Handles cmdExpExcel.Click
        ' The subtitle takes its value from whichever period control is currently active, matching
        ' the visibility rule in subVerificarEstado.
        Dim sSubTitulo As String = lbPeriodo.Text & " " & If(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text)
        pfcEX_Excel({Me.Text, sSubTitulo}, grdINV, New String() {}, 0L, "", False, True, False)
    End Sub

    ''' <summary>
    ''' Moves up one row in the same column; row 0 is a no-op, and the navigation buttons are
    ''' refreshed afterwards.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Anterior.Click
        'Verifica si existen datos
        If grdINV.Rows.Count < 1 Then Exit Sub

        'Obtiene el renglón actual
        Dim iColumna As Integer = grdINV.CurrentCell.ColumnIndex
        Dim iRenglon As Integer = grdINV.CurrentCell.RowIndex
        If iRenglon = 0 Then Exit Sub
        iRenglon = iRenglon - 1

        'Se mueve a la fila anterior
        grdINV.CurrentCell = grdINV(iColumna, iRenglon)

        'Verifica el estado de los botones de movimiento
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Jumps to row 0 keeping the current column; does nothing when already there.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Primero.Click
        'Verifica si existen datos
        If grdINV.Rows.Count < 1 Then Exit Sub

        'Obtiene el renglón actual
        Dim iColumna As Integer = grdINV.CurrentCell.ColumnIndex
        Dim iRenglon As Integer = grdINV.CurrentCell.RowIndex
        If iRenglon = 0 Then Exit Sub

        'Se mueve a la primera fila
        grdINV.CurrentCell = grdINV(iColumna, 0)

        'Verifica el estado de los botones de movimiento
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Moves down one row in the same column; the last row (Rows.Count - 1) is a no-op.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Siguiente.Click
        'Verifica si existen datos
        If grdINV.Rows.Count < 1 Then Exit Sub

        'Obtiene el renglón actual
        Dim iColumna As Integer = grdINV.CurrentCell.ColumnIndex
        Dim iRenglon As Integer = grdINV.CurrentCell.RowIndex
        If iRenglon = grdINV.Rows.Count - 1 Then Exit Sub
        iRenglon = iRenglon + 1

        'Se mueve a la siguiente fila
        grdINV.CurrentCell = grdINV(iColumna, iRenglon)

        'Verifica el estado de los botones de movimiento
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Jumps to the last row keeping the current column; with 5 rows it targets index 4.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Ultimo.Click
        'Verifica si existen datos
        If grdINV.Rows.Count < 1 Then Exit Sub

        'Obtiene el renglón actual
        Dim iColumna As Integer = grdINV.CurrentCell.ColumnIndex
        Dim iRenglon As Integer = grdINV.CurrentCell.RowIndex
        If iRenglon = grdINV.Rows.Count - 1 Then Exit Sub

        'Se mueve a la última fila
        iRenglon = grdINV.Rows.Count - 1
        grdINV.CurrentCell = grdINV(iColumna, iRenglon)

        'Verifica el estado de los botones de movimiento
        subVerificarEstado()
    End Sub

    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        ' Runs the same subCargarDatos(False) reload used by the period and pending-update
        ' handlers.
        subCargarDatos(False)
    End Sub

    Private Sub cmdPoliza_Click(sender As Object, e As EventArgs) Handles cmdPoliza.Click
        Dim oPol As New Poliza
        Dim oMovPol(1) As Mov_Poliza
        ' Starting entry number from the text box; in multi-entry mode it grows by one per entry
        ' built.
        Dim iNumPol As Double = CVDoble(txNumPoliza.Text)
        ' Last day of month iPerDatos in AP_Ejercicio, e.g. month 2 of a leap year gives day 29;
        ' iPerDatos outside 1–12 makes the Date constructor throw.
        Dim dFechaPago As Date = New Date(AP_Ejercicio, iPerDatos, Date.DaysInMonth(AP_Ejercicio, iPerDatos))
        Dim iMov As Integer = 0
        Dim iPolizasCreadas As Integer = 0
        Dim sLPer As String = ""

        'Leyenda del período
        If boCB_Periodo = True Then
            If iCB_Periodo > 11 Then
                If iCB_Periodo = 12 Then
                    sLPer = " (Anual)"
                Else
                    sLPer = " (" & cbPeriodo.Text & ")"
                End If
            End If
        End If

        'Guarda la configuración
        pfrEM_Config_Guardar("INV_Dd_MU", If(chkMultiPoliza.Checked, "S", "N"))

        'Evalua si se crean multiples pólizas
        Me.Enabled = False
        For i = 0 To grdINV.RowCount - 1
            ' Only rows whose Poliza cell is checked produce movements.
            If grdINV.Rows(i).Cells("Poliza").Value Then
                Dim sConcepto As String = "-"
                ' Multi mode builds a fresh Poliza per row carrying the row's IdINV and resets the
                ' array to two slots; single mode grows one shared array by two slots per row.
                If chkMultiPoliza.Checked Then
                    oPol = New Poliza(ACE_NuevoRegistro, iNumPol, "DIA", "INV", dFechaPago, "Deducción de la Inversión: " & grdINV.Rows(i).Cells("Concepto").Value & sLPer, iPerDatos, AP_Ejercicio, iPerDatos, Today, "-", IdUsuarioAct, 0, #1/1/1990#, "MXP", 1, False, 0, grdINV.Rows(i).Cells("IdINV").Value)
                    iMov = 0
                    iNumPol += 1
                    ReDim oMovPol(1)
                Else
                    sConcepto = "Deducción de la Inversión: " & grdINV.Rows(i).Cells("Concepto").Value & sLPer
                    ' The upper bound becomes iMov + 1, so with iMov 0 there are two slots and
                    ' with iMov 2 there are four, leaving room for this row's pair.
                    ReDim Preserve oMovPol(iMov + 1)
                End If
                'Crea los movimientos entre el activo y el gasto de depreciación
                oMovPol(iMov) = New Mov_Poliza(-1, -1, grdINV.Rows(i).Cells("IdCtaActivo").Value, sConcepto, 0, grdINV.Rows(i).Cells("DepreciaAcumulada").Value, "MXP", 1, False, 0, 0, 0)
                oMovPol(iMov + 1) = New Mov_Poliza(-1, -1, grdINV.Rows(i).Cells("IdCtaGasto").Value, sConcepto, grdINV.Rows(i).Cells("DepreciaAcumulada").Value, 0, "MXP", 1, False, 0, 0, 0)
                If chkMultiPoliza.Checked = False Then
                    iMov += 2
                Else
                    'Verifica si ya existe la póliza
                    If pfrPol_Existe("DIA", "INV", iPerDatos, grdINV.Rows(i).Cells("IdINV").Value) Then
                        If MsgBox("La Póliza de la Deducción de la Inversión: " & grdINV.Rows(i).Cells("Concepto").Value & " ya existe" & vbCrLf & "¿ Desea continuar con la siguiente inversión ?", vbYesNo + MsgBoxStyle.Critical, Text) <> vbYes Then
                            Enabled = True
                            Exit Sub
                        End If
                    Else
                        'Guarda la póliza
                        If pfrPol_Guardar(oPol, oMovPol) Then
                            Enabled = True
                            MsgBox("Se " & If(iPolizasCreadas <> 1, " crearon " & iPolizasCreadas & " pólizas", " creó 1 póliza") & " exitosamente", vbInformation + vbOKOnly, Text)
                            If iPolizasCreadas > 0 Then pfaActualiza("Poliza", Name)
                            Enabled = True
                            Exit Sub
                        Else
                            iPolizasCreadas += 1
                        End If
                    End If
                End If
            End If
        Next

        ' Single mode with at least one pair: the period-level check uses IdINV -1, and the one
        ' entry takes the form title as its concept.
        If chkMultiPoliza.Checked = False And iMov > 0 Then
            'Verifica si existe la póliza
            If pfrPol_Existe("DIA", "INV", iPerDatos, -1) Then
                MsgBox("La Póliza de la Deducción del período ya existe", vbCritical + vbOKOnly, Text)
                Enabled = True
                Exit Sub
            End If

            'Crea la póliza
            oPol = New Poliza(ACE_NuevoRegistro, iNumPol, "DIA", "INV", dFechaPago, Me.Text, iPerDatos, AP_Ejercicio, iPerDatos, Today, "-", IdUsuarioAct, 0, #1/1/1990#, "MXP", 1, False, 0, -1)

            ' A True result ends the routine here, without the message or the pfaActualiza call
            ' below.
            If pfrPol_Guardar(oPol, oMovPol) Then
                Enabled = True
                Exit Sub
            Else
                MsgBox("La póliza ha sido creada exitosamente", vbOKOnly + vbInformation, Text)
            End If
        Else
            'Si no existían movimientos que hacer manda el mensaje
            MsgBox("Se " & If(iPolizasCreadas <> 1, " crearon " & iPolizasCreadas & " pólizas", " creó 1 póliza") & " exitosamente", vbInformation + vbOKOnly, Text)
        End If

        Enabled = True
        ' Signals the "Poliza" area that entries changed, passing this form's name.
        pfaActualiza("Poliza", Name)
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Close()
    End Sub

    ''' <summary>
    ''' Handles a pending reload first, then highlights the caption found by swapping "dt" for "lb"
    ''' (dtPeriodo → lbPeriodo).
    ''' </summary>
    Private Sub dtPeriodo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.GotFocus
        If boPendiente Then subCargarDatos(False)
        Dim dtName As DateTimePicker = sender
        Dim sLB As String = "lb" & Mid(dtName.Name, 3)
        Dim lbName As Label = dtName.Parent.Controls(sLB)
        pfcTx_Foco(lbName, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Same Enter and Shift+Enter navigation as cb_KeyDown, applied to the date picker.
    ''' </summary>
    Private Sub dtPeriodo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtPeriodo.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim isShiftDown As Boolean
        isShiftDown = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
        Dim oDT As DateTimePicker = ActiveControl
        SelectNextControl(oDT, Not isShiftDown, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Restores the caption with the "Neg" style, using the same "dt" → "lb" name mapping.
    ''' </summary>
    Private Sub dtPeriodo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.LostFocus
        Dim dtName As DateTimePicker = sender
        Dim sLB As String = "lb" & Mid(dtName.Name, 3)
        Dim lbName As Label = dtName.Parent.Controls(sLB)
        pfcTx_Foco(lbName, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged
        If boEnProceso Then Exit Sub

        ' Only a change of month reloads; picking another day in the same month does nothing.
        If dtPeriodo.Value.Month <> iPeriodo Then
            iPeriodo = dtPeriodo.Value.Month
            subCargarDatos(False)
        End If
    End Sub

    ''' <summary>
    ''' Unchecks the menu entry and saves the period-mode choice as "S" or "N" under "INV_Dd_LP".
    ''' </summary>
    Private Sub frm_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_INV_Deduccion.Checked = False
        pfrEM_Config_Guardar("INV_Dd_LP", If(boCB_Periodo, "S", "N"))
    End Sub

    Private Sub frm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If boPendiente Then subCargarDatos(False)
    End Sub

    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        boEnProceso = True
        'Evalua si se puede ejecutar la rutina
        boCerrarForm = False
        ' A True result marks the form for closing; a False result opens it normally and
        ' re-enables the change handlers.
        If subCargarDatos(True) Then
            boCerrarForm = True
        Else
            'Abre el formulario
            frmAP_Menu.tsmi_INV_Deduccion.Checked = True
            boEnProceso = False
        End If
    End Sub

    ''' <summary>
    ''' The grid's Left offset serves as both side margins and the bottom margin, e.g. Panel2 800
    ''' wide with Left 10 gives a grid 780 wide.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        grdINV.Width = Panel2.Width - (grdINV.Left * 2)
        grdINV.Height = Panel2.Height - grdINV.Top - grdINV.Left
    End Sub

    ''' <summary>
    ''' Closes a form whose load returned True; otherwise applies the grid sizing from frm_Resize.
    ''' </summary>
    Private Sub frm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then
            Close()
        Else
            frm_Resize(sender, e)
        End If
    End Sub

    Private Sub grdINV_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdINV.CellDoubleClick
        If grdINV.CurrentCell Is Nothing Then Exit Sub
    End Sub

    ''' <summary>
    ''' Dates at or before 1/1/1900 in fEnajenacion are hidden by drawing the text in the background
    ''' color, selected cells included; any error in a cell only beeps.
    ''' </summary>
    Private Sub grdINV_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grdINV.CellFormatting
        If grdINV.DataSource Is Nothing Then Exit Sub
        Try
            If e.ColumnIndex = grdINV.Columns("fEnajenacion").Index _
            AndAlso grdINV.Rows(e.RowIndex).Cells("fEnajenacion").Value <= #1/1/1900# Then
                e.CellStyle.ForeColor = grdINV.DefaultCellStyle.BackColor
                e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
            ElseIf e.ColumnIndex = grdINV.Columns("FactorAnual").Index Then
                Dim iFactor As Double = grdINV.Rows(e.RowIndex).Cells("FactorAnual").Value
                ' Switches to a two-decimal percent only when the factor has more than two
                ' decimals, e.g. 0.125 gives Fix(12.5)/100 = 0.12, which differs and so shows
                ' 12.50 %, while 0.25 keeps the column's format.
                If iFactor <> Fix(iFactor * 100) / 100 Then
                    e.CellStyle.Format = "0.00 %"
                End If
            End If
        Catch ex As Exception
            Beep()
        End Try
    End Sub

    Private Sub grdINV_GotFocus(sender As Object, e As EventArgs) Handles grdINV.GotFocus
        If boPendiente Then subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Ignored while boEnProceso is set; otherwise runs any pending reload and refreshes the
    ''' navigation buttons.
    ''' </summary>
    Private Sub grdINV_SelectionChanged(sender As Object, e As EventArgs) Handles grdINV.SelectionChanged
        If boEnProceso Then Exit Sub
        If boPendiente Then subCargarDatos(False)
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Checking Poliza on a row not already marked Exportar requires CtaActivo, then CtaGasto, then
    ''' nonzero MesesUso; the first missing item is reported and the edit is cancelled, while
    ''' unchecking always passes.
    ''' </summary>
    Private Sub grdINV_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles grdINV.CellValidating
        If grdINV.DataSource Is Nothing Then Exit Sub

        If e.ColumnIndex = grdINV.Columns("Poliza").Index Then
            If grdINV.Rows(e.RowIndex).Cells("Exportar").Value Then Exit Sub

            'Boolean que debería de generar la póliza
            If Not e.FormattedValue Then Exit Sub

            'Verifica si falta la configuración de las cuentas contables
            Dim sLCuenta As String = "No es posible crear la póliza de la depreciación"
            If grdINV.Rows(e.RowIndex).Cells("CtaActivo").Value = "" Then
                sLCuenta = sLCuenta & " debido a que no existe la Cuenta de Activo a la cual se generaría el cargo del movimiento"
            ElseIf grdINV.Rows(e.RowIndex).Cells("CtaGasto").Value = "" Then
                sLCuenta = sLCuenta & " debido a que no existe la Cuenta de Gastos a la cual se generaría el abono del movimiento"
            ElseIf grdINV.Rows(e.RowIndex).Cells("MesesUso").Value = 0 Then
                sLCuenta = sLCuenta & " debido a que no existen meses completos de uso"
            Else
                Exit Sub
            End If

            MsgBox(sLCuenta, vbCritical + vbOKOnly, Text)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Same "tx" → "lb" caption mapping; this call also passes the text box itself to pfcTx_Foco.
    ''' </summary>
    Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txNumPoliza.GotFocus
        Dim txName As TextBox = sender
        Dim sLB As String = "lb" & Mid(txName.Name, 3)
        Dim lbName As Label = txName.Parent.Controls(sLB)
        pfcTx_Foco(lbName, "Az2", True, txName, False, Nothing, 0, 0)
    End Sub

    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txNumPoliza.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim isShiftDown As Boolean
        isShiftDown = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
        ' Enter in txNumPoliza jumps straight to the grid, while Shift+Enter moves focus back.
        If Not isShiftDown And sender.Name = txNumPoliza.Name Then
            grdINV.Select()
        Else
            SelectNextControl(ActiveControl, Not isShiftDown, True, True, True)
        End If
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub tx_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txNumPoliza.KeyPress
        'Obtiene el nombre del objeto
        Dim txName As TextBox = sender

        'Asigna los caracteres que son válidos
        Dim Numeros As String = "0123456789"
        ' The number box accepts digits and commas; any other text box sharing this handler would
        ' accept "-" and "." instead.
        If txName.Name = txNumPoliza.Name Then
            Numeros = Numeros & ","
        Else
            Numeros = Numeros & "-."
        End If

        ' Backspace, Enter, Ctrl+C, Ctrl+V and Ctrl+X always pass; other characters outside the
        ' allowed set are rejected with a message.
        If e.KeyChar <> Chr(8) And e.KeyChar <> Chr(13) _
        And e.KeyChar <> Chr(3) And e.KeyChar <> Chr(22) And e.KeyChar <> Chr(24) Then
            If Numeros.IndexOf(e.KeyChar) = -1 Then
                Beep()
                MsgBox("El caracter: " & Chr(34) & e.KeyChar & Chr(34) & " no es válido para el campo actual", vbInformation + vbOKOnly, Text)
                e.Handled = True
            ElseIf txName.Name = txNumPoliza.Name Then
                ' With 18 digits already typed, any further digit is refused; commas do not count
                ' toward the limit.
                If CS_SoloNumeros(txName.Text).Length >= 18 Then
                    Beep()
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    Private Sub tx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txNumPoliza.LostFocus
        Dim txName As TextBox = sender
        Dim sLB As String = "lb" & Mid(txName.Name, 3)
        Dim lbName As Label = txName.Parent.Controls(sLB)
        pfcTx_Foco(lbName, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Digits are stripped and limited to 18; an empty box takes the next number from pfrPol_Numero
    ''' for "DIA" in iPerDatos, and the value is rewritten with thousands separators, e.g. 1234567
    ''' becomes 1,234,567.
    ''' </summary>
    Private Sub txNumPoliza_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txNumPoliza.Validating
        'Evalúa que no se esté ejecutando la rutina
        If boEnProceso Then Exit Sub
        'Verifica la cantidad de caracteres
        Dim sNumPoliza As String = CS_SoloNumeros(txNumPoliza.Text)
        If sNumPoliza.Length > 18 Then
            MsgBox("La cantidad máxima de caracteres en el número de póliza es de 18, favor de verificar...", vbCritical + vbOKOnly, Text)
            e.Cancel = True
            Exit Sub
        End If
        Dim iNumPoliza As Long
        'Número de la póliza
        If sNumPoliza = "" Then
            iNumPoliza = pfrPol_Numero("DIA", iPerDatos)
        Else
            'Verifica que el número de la póliza sea numérico
            If Not IsNumeric(sNumPoliza) Then
                MsgBox("El dato: " & txNumPoliza.Text & " no es correcto para el campo número de póliza", vbOKOnly + vbCritical, Text)
                e.Cancel = True
                Exit Sub
            Else
                iNumPoliza = txNumPoliza.Text
            End If
        End If
        'Formatea el número
        sNumPoliza = Format(iNumPoliza, "#,##0")
        If txNumPoliza.Text <> sNumPoliza Then
            ' boEnProceso is held during the rewrite so handlers that check it ignore this change.
            boEnProceso = True
            txNumPoliza.Text = sNumPoliza
            boEnProceso = False
        End If
    End Sub

#End Region

#Region "Rutinas"

    ''' <summary>
    ''' If there is no current row, the failed read is skipped and iFila stays 0; with 5 rows and
    ''' row 4 current, only Primero and Anterior are enabled.
    ''' </summary>
    Private Sub subVerificarEstado()
        On Error Resume Next
        Dim iFila As Integer = grdINV.CurrentRow.Index
        Dim iFilas As Integer = grdINV.Rows.Count

        cmdMov_Primero.Enabled = (iFila > 0)
        cmdMov_Anterior.Enabled = (iFila > 0)
        cmdMov_Siguiente.Enabled = (iFila < iFilas - 1)
        cmdMov_Ultimo.Enabled = (iFila < iFilas - 1)

        ' Exactly one of the two period controls is shown, chosen by boCB_Periodo.
        cbPeriodo.Visible = boCB_Periodo
        dtPeriodo.Visible = Not boCB_Periodo
    End Sub

#End Region

    ''' <summary>
    ''' Only marks a pending reload, which runs on the next focus of the form, grid or date picker,
    ''' or on a grid selection change.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub
End Class

' Loads a trial balance ("Balanza de Comprobación") for a period of fiscal year AP_Ejercicio into
' grid grdBal. The user picks the period with either the date picker or the period combo, picks
' the detail level with cbMostrar, moves through rows with the navigation buttons, and can export
' the grid to Excel. All loading goes through subCargarDatos. frm_Load calls it with True to build
' the option lists and restore saved settings. Later changes call it with False. boEnProceso makes
' the change handlers ignore the control updates that subCargarDatos makes itself. boPendiente,
' set by subActualiza, defers a reload until a control gains focus. On close, the chosen display
' code and the period-mode flag are saved.
Imports PdfSharp
Public Class frmBal_Balanza

    ''' <summary>
    ''' Set when the first load fails, so that frm_VisibleChanged closes the form as soon as it
    ''' becomes visible.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Number of accounts returned by the balance query. It bounds the navigation buttons in
    ''' subVerificarEstado and is shown in txTotCtas.
    ''' </summary>
    Private iCantCtas As Integer
    ''' <summary>
    ''' True while subCargarDatos is changing controls. SelectedIndexChanged and dtPeriodo
    ''' ValueChanged then return at once instead of starting a nested reload. It stays True if
    ''' frm_Load fails.
    ''' </summary>
    Private boEnProceso As Boolean

    '
    Private IdBalanza As Long = 0
    ''' <summary>
    ''' Period passed to pfrBal_Generar and pfrEF_Balanza: a month 1–12, or 13 when the period combo
    ''' code is 199.
    ''' </summary>
    Private iPeriodo As Integer = 0
    ''' <summary>
    ''' Index into both cbMostrar and aDatosMostrar. Indexes 0–4 are the fixed options and higher
    ''' indexes are the account-level filters. The startup value is replaced during initialisation.
    ''' </summary>
    Private iMostrar As Integer = 3
    '
    Private boPendiente As Boolean = False
    ''' <summary>
    ''' Bold copy of the grid font, created on the first formatted cell and reused for every later
    ''' cell.
    ''' </summary>
    Private fntNegrita As Font
    '
    Private aDatosMostrar() As String
    '
    Private boCB_Periodo As Boolean = False
    ''' <summary>
    ''' Code selected in cbPeriodo. subCargarDatos decodes it into a month, and for some codes into
    ''' a run of several months.
    ''' </summary>
    Private iCB_Periodo As Integer = 0
    '
    Private Sub cb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMostrar.GotFocus, cbPeriodo.GotFocus
        '
        If boPendiente Then
            ' This path passes False, so a deferred reload here keeps the current option lists and
            ' selections.
            Call subCargarDatos(False)
        End If
        '
        Dim new_cb As ComboBox = CType(sender, ComboBox)
        ' Builds the caption label's name from the combo's name by replacing the first two
        ' characters. For example, cbPeriodo gives lbPeriodo.
        Dim new_lb As String = "lb" & Mid(new_cb.Name, 3)
        '
        If Mid(new_lb, new_lb.Length) = "1" Or Mid(new_lb, new_lb.Length) = "2" Then
            ' A trailing 1 or 2 is dropped so that numbered combos such as cbX1 and cbX2 share the
            ' label lbX.
            new_lb = Mid(new_lb, 1, new_lb.Length - 1)
        End If
        '
        Dim new_label As Label = CType(new_cb.Parent.Controls(new_lb), Label)
        '
        Call modACE_Comun.pfcTx_Foco(new_label, "Az2", False, Nothing, False, Nothing, 0, 0)
        '
    End Sub
    ''' <summary>
    ''' Enter moves focus like Tab, and Shift+Enter moves it backwards.
    ''' </summary>
    Private Sub cb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbMostrar.KeyDown, cbPeriodo.KeyDown
        '
        If e.KeyCode = Keys.Enter Then
            Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            If Me.ActiveControl.GetType Is GetType(ComboBox) Then
                Dim El_combo As Control = CType(Me.ActiveControl, ComboBox)
                Me.SelectNextControl(El_combo, Not boShift, True, True, True)
            End If
            ' Marking the key handled and suppressed keeps Enter from being processed any further
            ' by the combo.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
        '
    End Sub
    ''' <summary>
    ''' Returns the caption label to the "Neg" style that cb_GotFocus replaced with "Az2".
    ''' </summary>
    Private Sub cb_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMostrar.LostFocus, cbPeriodo.LostFocus
        '
        Dim new_cb As ComboBox = CType(sender, ComboBox)
        Dim new_lb As String = "lb" & Mid(new_cb.Name, 3)
        '
        If Mid(new_lb, new_lb.Length) = "1" Or Mid(new_lb, new_lb.Length) = "2" Then
            new_lb = Mid(new_lb, 1, new_lb.Length - 1)
        End If
        '
        Dim new_label As Label = CType(new_cb.Parent.Controls(new_lb), Label)
        '
        Call modACE_Comun.pfcTx_Foco(new_label, "Neg", False, Nothing, False, Nothing, 0, 0)
        '
    End Sub
    ''' <summary>
    ''' Reloads only when the chosen entry really differs from the stored one. Selections made by
    ''' subCargarDatos itself are skipped through boEnProceso.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMostrar.SelectedIndexChanged, cbPeriodo.SelectedIndexChanged
        '
        If boEnProceso Then Exit Sub
        '
        Dim new_cb As ComboBox = CType(sender, ComboBox)
        '
        If new_cb.Items.Count < 0 Then Exit Sub
        ' A combo with no selection (index -1) causes no reload.
        If new_cb.SelectedIndex < 0 Then Exit Sub
        '
        Dim n_val As Integer = new_cb.SelectedIndex
        '
        If n_val < 0 Then Exit Sub
        '
        If new_cb.Name = cbMostrar.Name Then
            ' For cbMostrar the index is the stored value, and it selects the code in
            ' aDatosMostrar.
            If Not iMostrar = n_val Then
                iMostrar = n_val
                '
                Call subCargarDatos(False)
            End If
        ElseIf new_cb.Name = cbPeriodo.Name Then
            ' For cbPeriodo the stored value is the item's SelectedValue code, not its index.
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = CInt(cbPeriodo.SelectedValue)
                '
                Call subCargarDatos(False)
            End If
        End If
        '
    End Sub
    '
    Private Sub chkOrdSubCta_CheckedChanged(sender As Object, e As EventArgs) Handles chkOrdSubCta.CheckedChanged
        '
        Call subCargarDatos(False)
        '
    End Sub
    ''' <summary>
    ''' Toggles between choosing the period in the combo and in the date picker. A reload happens
    ''' only when the combo's code differs from the loaded iPeriodo. subVerificarEstado then shows
    ''' whichever control matches the new mode.
    ''' </summary>
    Private Sub cmdCambioFecha_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCambioFecha.Click
        '
        boCB_Periodo = Not boCB_Periodo
        '
        If Not iPeriodo = iCB_Periodo Then
            Call subCargarDatos(False)
        End If
        '
        Call subVerificarEstado()
        '
    End Sub
    '
    Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
        ' The export title describes the period with whichever control is active in the current
        ' mode.
        Dim NomPeriodo As String = lbPeriodo.Text & " " & If(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text)
        Call modExcel.pfcEX_Excel({Me.Text, NomPeriodo}, grdBal, New String() {}, 0, "", False, True, True)
        '
    End Sub
    ''' <summary>
    ''' Moves the selection one row up and keeps the current column. Nothing happens on an empty
    ''' grid or when the first row is already selected.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        '
        Dim iFilas As Integer
        '
        If grdBal.Rows.Count < 1 Then Exit Sub
        If grdBal.Rows(0).Selected Then
            '
            Exit Sub
        End If
        '
        Dim iCol As Integer = grdBal.CurrentCell.ColumnIndex
        '
        For iFilas = 1 To grdBal.Rows.Count - 1
            ' The grid allows a single selected row, so the first selected row found is the
            ' current one.
            If grdBal.Rows(iFilas).Selected Then
                '
                grdBal.Rows(iFilas - 1).Selected = True
                grdBal.CurrentCell = grdBal(iCol, iFilas - 1)
                Exit For
                '
            End If
        Next
        '
        Call subVerificarEstado()
        '
    End Sub
    ''' <summary>
    ''' Jumps to the first row and keeps the current column.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        '
        If grdBal.Rows.Count < 1 Then Exit Sub
        If grdBal.Rows(0).Selected Then
            '
            Exit Sub
        End If
        '
        Dim iCol As Integer = grdBal.CurrentCell.ColumnIndex
        '
        grdBal.Rows(0).Selected = True
        grdBal.CurrentCell = grdBal(iCol, 0)
        '
        Call subVerificarEstado()
        '
    End Sub
    ''' <summary>
    ''' Moves one row down. The loop stops at Count - 2, so iFilas + 1 is always a valid row.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        '
        Dim iFilas As Integer
        '
        If grdBal.Rows.Count < 1 Then Exit Sub
        '
        iFilas = grdBal.Rows.Count - 1
        '
        Dim iCol As Integer = grdBal.CurrentCell.ColumnIndex
        '
        If grdBal.Rows(iFilas).Selected Then
            '
            Exit Sub
        End If
        '
        For iFilas = 0 To grdBal.Rows.Count - 2
            If grdBal.Rows(iFilas).Selected Then
                '
                grdBal.Rows(iFilas + 1).Selected = True
                grdBal.CurrentCell = grdBal(iCol, iFilas + 1)
                Exit For
                '
            End If
        Next
        '
        Call subVerificarEstado()
        '
    End Sub
    ''' <summary>
    ''' Jumps to the last row and keeps the current column.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        '
        Dim iFilas As Integer
        '
        If grdBal.Rows.Count < 1 Then Exit Sub
        '
        iFilas = grdBal.Rows.Count - 1
        '
        Dim iCol As Integer = grdBal.CurrentCell.ColumnIndex
        '
        grdBal.Rows(iFilas).Selected = True
        grdBal.CurrentCell = grdBal(iCol, iFilas)
        '
        Call subVerificarEstado()
        '
    End Sub
    '
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        '
        ' Future Use
        '
        Call subCargarDatos(False)
        '
    End Sub
    '
    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
    '
    Private Sub cmdXML_Click(sender As Object, e As EventArgs) Handles cmdXML.Click
        '
        If Application.OpenForms.OfType(Of Form)().Contains(frmBal_XML) Then
            ' The form is the default instance. If it is already open it is brought forward;
            ' otherwise it is attached to the main MDI window and shown.
            frmBal_XML.Select()
        Else
            frmBal_XML.MdiParent = frmAP_Menu
            frmBal_XML.Show()
        End If
        '
    End Sub

    ''' <summary>
    ''' Does the same work as cb_GotFocus for the date picker. dtPeriodo maps to lbPeriodo, so it
    ''' shares its caption label with cbPeriodo.
    ''' </summary>
    Private Sub dtPeriodo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.GotFocus
        '
        If boPendiente Then
            Call subCargarDatos(False)
        End If
        '
        Dim new_dt As DateTimePicker = CType(sender, DateTimePicker)
        Dim new_lb As String = "lb" & Mid(new_dt.Name, 3)
        Dim new_label As Label = CType(new_dt.Parent.Controls(new_lb), Label)
        '
        Call modACE_Comun.pfcTx_Foco(new_label, "Az2", False, Nothing, False, Nothing, 0, 0)
        '
    End Sub
    Private Sub dtPeriodo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtPeriodo.KeyDown
        '
        '
        If e.KeyCode = Keys.Enter Then
            Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            ' Enter moves focus on from the date picker, and Shift+Enter moves it back.
            Me.SelectNextControl(CType(Me.ActiveControl, DateTimePicker), Not boShift, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub
    ''' <summary>
    ''' Restores the caption label to the "Neg" style when the date picker loses focus.
    ''' </summary>
    Private Sub dtPeriodo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.LostFocus
        '
        Dim new_dt As DateTimePicker = CType(sender, DateTimePicker)
        Dim new_lb As String = "lb" & Mid(new_dt.Name, 3)
        Dim new_label As Label = CType(new_dt.Parent.Controls(new_lb), Label)
        '
        Call modACE_Comun.pfcTx_Foco(new_label, "Neg", False, Nothing, False, Nothing, 0, 0)
        '
    End Sub
    ''' <summary>
    ''' IdBalanza stays 0 until a balance has been located, so date changes made before that do not
    ''' load anything.
    ''' </summary>
    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged
        '
        '' Evitar cargar Balanza cuando el propio Programa está modificando el valor de la fecha de consulta
        If boEnProceso Or (IdBalanza = 0) Then Exit Sub
        '
        Call subCargarDatos(False)
        '
    End Sub

    '
    Private Sub frm_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closing
        '
        frmAP_Menu.tsmi_Bal_Cons.Checked = False
        '
        If Not aDatosMostrar Is Nothing Then
            ' The option's code is saved rather than its index, so the setting still matches when
            ' a different level range changes the list.
            If aDatosMostrar.GetUpperBound(0) > 0 Then
                Call modEMA.pfrEM_Config_Guardar("Bal_Cfg1", aDatosMostrar(iMostrar))
            End If
        End If
        '
        Call modEMA.pfrEM_Config_Guardar("Bal_Bal", If(boCB_Periodo, "S", "N"))
        '
    End Sub
    ''' <summary>
    ''' Runs a reload that subActualiza deferred, once the form regains focus.
    ''' </summary>
    Private Sub frm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        '
        If boPendiente Then
            Call subCargarDatos(False)
        End If
        '
    End Sub
    ''' <summary>
    ''' boEnProceso is raised before the first load so that filling the combos and picker fires no
    ''' handlers. If the load fails (returns True), the form is marked to close and the flag is left
    ''' raised.
    ''' </summary>
    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '
        boCerrarForm = False
        boEnProceso = True
        '
        If subCargarDatos(True) Then
            boCerrarForm = True
        Else
            '
            frmAP_Menu.tsmi_Bal_Cons.Checked = True
            '
            Dim n_Alto As Long = frmAP_Menu.Height
            Dim n_Ancho As Long = frmAP_Menu.Width
            '
            Me.Height = n_Alto * 0.8
            Me.Width = n_Ancho * 0.8
            Me.Top = 0
            Me.Left = 0
            '
            boEnProceso = False
            '
        End If

        '
    End Sub
    ''' <summary>
    ''' The grid fills Panel2 with a margin equal to its Left offset on both sides and at the
    ''' bottom.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        '
        grdBal.Width = Panel2.Width - (grdBal.Left * 2)
        grdBal.Height = Panel2.Height - grdBal.Top - grdBal.Left
        '
    End Sub
    Private Sub frm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        '
        If boCerrarForm Then
            Me.Close()
        Else
            ' The grid is resized again each time the form becomes visible.
            Call frm_Resize(sender, e)
        End If
        '
    End Sub
    '
    Private Sub grdBal_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles grdBal.CellFormatting
        '
        If grdBal.DataSource Is Nothing Then Exit Sub
        ' Rows with TipoCta "-1" get bold cyan amount and name cells, and the name is aligned
        ' bottom-right.
        If fntNegrita Is Nothing Then fntNegrita = New Font(grdBal.Font, FontStyle.Bold)
        '
        If grdBal.Rows(e.RowIndex).Cells("TipoCta").Value = "-1" Then
            If e.ColumnIndex = grdBal.Columns("NomCta").Index Or e.ColumnIndex = grdBal.Columns("SdoIni_Deudor").Index Or e.ColumnIndex = grdBal.Columns("SdoIni_Acreed").Index Or e.ColumnIndex = grdBal.Columns("Debe").Index Or e.ColumnIndex = grdBal.Columns("Haber").Index Or e.ColumnIndex = grdBal.Columns("SdoFin_Deudor").Index Or e.ColumnIndex = grdBal.Columns("SdoFin_Acreed").Index Then
                e.CellStyle.Font = fntNegrita
                e.CellStyle.BackColor = Color.Cyan
                If e.ColumnIndex = grdBal.Columns("NomCta").Index Then e.CellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                '
            End If
        ElseIf grdBal.Rows(e.RowIndex).Cells("TipoCta").Value = "0" Then
            ' Rows with TipoCta "0" are bold in every column.
            e.CellStyle.Font = fntNegrita
            '
        Else
            If e.ColumnIndex = grdBal.Columns("NomCta").Index Then
                ' Type 0 is already handled by the branch above, so here only the name of type 1
                ' rows is made bold.
                If grdBal.Rows(e.RowIndex).Cells("TipoCta").Value = 0 Or grdBal.Rows(e.RowIndex).Cells("TipoCta").Value = 1 Then
                    e.CellStyle.Font = fntNegrita
                    '
                End If
            End If
        End If
        '
        If e.ColumnIndex = grdBal.Columns("SdoIni_Deudor").Index Or e.ColumnIndex = grdBal.Columns("SdoIni_Acreed").Index Or e.ColumnIndex = grdBal.Columns("Debe").Index Or e.ColumnIndex = grdBal.Columns("Haber").Index Or e.ColumnIndex = grdBal.Columns("SdoFin_Deudor").Index Or e.ColumnIndex = grdBal.Columns("SdoFin_Acreed").Index Then
            ' Amounts that are not numeric and start with "(" are treated as negative text and
            ' painted red.
            If Not IsNumeric(e.Value) Then
                If Mid(CStr(e.Value), 1, 1) = "(" Then
                    e.CellStyle.ForeColor = Color.Red
                End If
                '
            Else
                ' Amounts smaller than a cent in magnitude are shown as "-". For example, 0.004
                ' shows as "-" and -15.5 is painted red.
                If Math.Abs(CDbl(e.Value)) < 0.01 Then
                    e.Value = "-"
                ElseIf CDbl(e.Value) < 0 Then
                    e.CellStyle.ForeColor = Color.Red
                End If
                '
            End If
        End If
        '
    End Sub
    ''' <summary>
    ''' Runs a deferred reload when the grid gains focus.
    ''' </summary>
    Private Sub grdBal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBal.GotFocus
        '
        If boPendiente Then
            Call subCargarDatos(False)
        End If
        '
    End Sub
    Private Sub grdBal_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBal.SelectionChanged
        '
        If boPendiente Then
            Call subCargarDatos(False)
        End If
        ' The button states are refreshed after every change of selection.
        Call subVerificarEstado()
        '
    End Sub
    '
    Private Function subCargarDatos(boInicio As Boolean) As Boolean
        '
        Dim indicevariab As Object
        '
        On Error GoTo ErrorHandler
        '
        If Not AP_Cierre_Ejercicio AndAlso (AP_MesRecalculo >= 1 OrElse pfrPol_VerifSaldos(False)) Then
            ' A True result from the recalculation aborts the load.
            If pfrPol_RecalcSaldos(AP_MesRecalculo) Then
                MsgBox("Error en el recalculo de los saldos de las cuentas", vbCritical,
                       Me.Text)
                Return True
            Else
                ' Balances that still fail verification after the recalculation abort the load
                ' after calling pfrCC_Afectables.
                If pfrPol_VerifSaldos(True) Then
                    Call modEMA.pfrCC_Afectables(True, Me.Name)
                    MsgBox("Error en el recalculo de los saldos de las cuentas", vbCritical,
                           Me.Text)
                    Return True
                End If
                '
            End If
        End If
        '
        boPendiente = False
        ' boPendiente is cleared first so that focus events raised during the load do not start it
        ' again. The grid stays hidden while it is rebuilt.
        boEnProceso = True
        '
        grdBal.Visible = False
        ' Number of consecutive months to generate, starting at iPeriodo. It is 1 unless a
        ' multi-month period code is chosen.
        Dim iPer As Integer = 1
        '
        If boInicio Then
            '
            '' Init Balanza
            Dim iAño As Integer = AP_Ejercicio
            '
            dtPeriodo.MinDate = DateSerial(iAño, 1, 1)
            ' The date picker is limited to the fiscal year.
            dtPeriodo.MaxDate = DateSerial(iAño, 12, 31)
            ' The starting date is month AP_Ejercicio_Periodo, clamped to January 1 when it falls
            ' earlier.
            Dim dt_Fecha As Date = DateSerial(iAño, AP_Ejercicio_Periodo, 1)
            '
            If dt_Fecha < dtPeriodo.MinDate Then dt_Fecha = dtPeriodo.MinDate
            '
            IdBalanza = pfrBal_PeriodoAct(dt_Fecha, iPeriodo)
            '
            If IdBalanza > 0 Then
                ' A balance was found for that date, so the picker shows it.
                dtPeriodo.Value = dt_Fecha
            Else
                ' With no balance found, the fallback date depends on today. Within the fiscal
                ' year after January it is the previous month (for example, May gives April 1).
                ' Before the fiscal year it is the configured month. Otherwise it is January.
                If Now.Year = iAño And Not Now.Month = 1 Then
                    dtPeriodo.Value = DateSerial(iAño, Now.Month - 1, 1)
                Else
                    If Now.Year < iAño Then
                        dtPeriodo.Value = DateSerial(iAño, AP_Ejercicio_Periodo, 1)
                    Else
                        dtPeriodo.Value = DateSerial(iAño, 1, 1)
                    End If
                End If
            End If
            If Not IdBalanza > 0 Then
                ' The balance is then looked up for whichever date the picker ended on.
                IdBalanza = pfrBal_Verif(dtPeriodo.Value, iPeriodo)
            End If
            '
            '' Init Cta's Niveles
            Dim iNivelMin As Integer = 1
            ' Start at 1 and 3 and are passed to pfrCC_Niveles, whose True result aborts the load.
            ' Below they serve as the lowest and highest account level.
            Dim iNivel As Integer = 3
            '
            If pfrCC_Niveles(iNivelMin, iNivel) Then
                Return True
            Else
                '
                Dim iCta As Integer = 4 '' Todos los Mov'tos / Mayor - Título / Solo Mayor / Solo Título / Afectables
                '
                If iNivel > 1 Then
                    ' iCta is the upper bound shared by aVal and aDatosMostrar and must match the
                    ' fill code below. For example, iNivelMin=1 and iNivel=3 gives 4+2+2=8, which
                    ' covers slots 5–6 for "Niveles" and 7–8 for "Nivel". iNivelMin=0 and iNivel=3
                    ' gives 11.
                    iCta += iNivel - iNivelMin
                    iCta += IIf(iNivel > 2, 2, iNivel) - iNivelMin + 1
                    If iNivelMin = 0 Then iCta += 1
                Else
                    ' With a single level, the range 0–1 adds three entries (slots 5–7) and any
                    ' other single level adds one (slot 5).
                    If iNivel = 1 And iNivelMin = 0 Then
                        iCta += 3
                    Else
                        iCta += 1
                    End If
                End If
                '
                Dim aVal() As String
                ' ReDim to iCta gives iCta + 1 slots. aVal holds the display text and
                ' aDatosMostrar the matching code at the same index.
                ReDim aVal(iCta)
                ReDim aDatosMostrar(iCta)
                '
                Dim iOpt As Integer = 3
                '
                aVal(0) = "Todos los Movimientos"
                aDatosMostrar(0) = "To"
                aVal(1) = "Mayor y Título"
                aDatosMostrar(1) = "MT"
                aVal(2) = "Solo Mayor"
                aDatosMostrar(2) = "SM"
                aVal(3) = "Solo Título"
                aDatosMostrar(3) = "ST"
                aVal(4) = "Solo Afectables"
                aDatosMostrar(4) = "AF"
                '
                If iNivel > 1 Then
                    ' iCta_Pos is the last slot filled. When the lowest level is 0, slot 5 becomes
                    ' "XN2" and is also the default choice.
                    Dim iCta_Pos As Integer = 4
                    '
                    If iNivelMin = 0 Then
                        iCta_Pos += 1
                        aVal(iCta_Pos) = "Niveles 1 y 2"
                        aDatosMostrar(iCta_Pos) = "XN2"
                        '
                        iOpt = iCta_Pos
                        '
                    End If
                    '
                    For i = iNivelMin + 1 To iNivel
                        ' Each "N<i>" option shows all levels up to i. For levels 1–3, slot 5 is
                        ' "Niveles 1 y 2" (N2, the default) and slot 6 is "Niveles 1 a 3" (N3).
                        iCta_Pos += 1
                        '
                        aVal(iCta_Pos) = "Niveles " & iNivelMin & IIf(i = iNivelMin + 1, " y ", " a ") & i
                        aDatosMostrar(iCta_Pos) = "N" & Format(i, "0")
                        '
                        If iNivelMin = 1 And i = 2 Then iOpt = iCta_Pos
                        '
                    Next
                    '
                    For indicevariab = iNivelMin To IIf(iNivel > 2, 2, iNivel)
                        ' "SN<n>" options show a single level, at most level 2. For levels 1–3,
                        ' these are slots 7 "Nivel 1" and 8 "Nivel 2".
                        iCta_Pos += 1
                        '
                        aVal(iCta_Pos) = "Nivel " & indicevariab
                        aDatosMostrar(iCta_Pos) = "SN" & Format(indicevariab, "0")
                        '
                    Next
                    '
                Else
                    If iNivel = 1 And iNivelMin = 0 Then
                        aVal(5) = "Nivel 0"
                        aDatosMostrar(5) = "SN0"
                        aVal(6) = "Nivel 1"
                        aDatosMostrar(6) = "SN1"
                        aVal(7) = "Niveles 0 y 1"
                        aDatosMostrar(7) = "N1"
                    Else
                        aVal(5) = "Nivel " & iNivelMin
                        aDatosMostrar(5) = "SN" & Format(iNivelMin, "0")
                    End If
                End If
                '
                cbMostrar.Items.Clear()
                ' The combo items are in the same order as aDatosMostrar, so a combo index is also
                ' a code index.
                cbMostrar.Items.AddRange(aVal)
                '
                Dim sBuscarDatos As String = pfrEM_Config("Bal_Cfg1")
                '
                If sBuscarDatos = "" Then
                    ' With nothing saved, the default is iOpt: 3, or the level option chosen
                    ' above.
                    iMostrar = iOpt
                Else
                    ' A saved code that is no longer in the list falls back to the default.
                    iMostrar = Array.IndexOf(aDatosMostrar, sBuscarDatos)
                    If iMostrar = -1 Then
                        iMostrar = iOpt
                    End If
                    '
                End If
                '
                cbMostrar.SelectedIndex = iMostrar
                '
            End If
            '
            Call modACE_Comun.pfaCB_Periodo(cbPeriodo, iAño, If(AP_Cierre_Ejercicio, CB_PeriodoDatos.tiNice_E_AcumCtas, CB_PeriodoDatos.tiNice))
            iCB_Periodo = iPeriodo
            ' Assigning here while boEnProceso is True does not trigger the change handler.
            cbPeriodo.SelectedValue = iCB_Periodo
            '
            boCB_Periodo = Not pfrEM_Config("Bal_Bal") = "N"
            '
        Else
            ' Later reloads look up the balance again for the picker's current date.
            IdBalanza = pfrBal_Verif(dtPeriodo.Value, iPeriodo)
        End If
        '
        ' Actualizar cDatos
        '
        If boCB_Periodo Then
            ' The combo code is decoded as follows. 199 is period 13, dated December 31. Codes
            ' 20–99 give iPer = code \ 20 + 1 (60–69 forced to 6) and month = code Mod 20. For
            ' example, 43 gives 3 months starting in March. 100 gives 12 months from January.
            If iCB_Periodo = 199 Then
                iPeriodo = 13
                dtPeriodo.Value = New Date(AP_Ejercicio, 12, 31)
            Else
                If iCB_Periodo >= 20 And iCB_Periodo < 100 Then
                    iPer = Math.Truncate(iCB_Periodo / 20) + 1
                    If iCB_Periodo >= 60 And iCB_Periodo < 70 Then iPer = 6
                    iPeriodo = iCB_Periodo Mod 20
                    If iPeriodo <= 0 Or iPeriodo > 12 Then iPeriodo = 12
                    dtPeriodo.Value = New Date(AP_Ejercicio, iPeriodo, 1)
                Else
                    If iCB_Periodo = 100 Then
                        iPer = 12
                        iPeriodo = 1
                        dtPeriodo.Value = New Date(AP_Ejercicio, 1, 1)
                    Else
                        If iPeriodo <= 0 Or iPeriodo > 12 Then iPeriodo = 12
                        ' Any other code is used directly as the month.
                        iPeriodo = iCB_Periodo
                        dtPeriodo.Value = New Date(AP_Ejercicio, iPeriodo, 1)
                    End If
                End If
            End If
            '
            IdBalanza = pfrBal_Verif(dtPeriodo.Value, iPeriodo)
            '
        Else
            ' In date-picker mode the combo is only kept in step with the loaded period.
            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo
            '
        End If
        '
        If IdBalanza = 0 Then
            ' Without a balance id nothing is loaded. The message names the period and the grid is
            ' shown again with its previous contents.
            MsgBox("No se puede localizar la Balanza para el período: " &
                       modACE_Comun.pffFecha(dtPeriodo.Value, "FMA", True), vbInformation, Me.Text)
            '
            grdBal.Visible = True
            boEnProceso = False
            Return True
        End If
        '
        ' Cargar Balanza de Comprobación
        '
        If pfrBal_Generar(iPeriodo, IdBalanza) Then grdBal.Visible = True : boEnProceso = False : Return True
        '
        Call pfrEF_GeneraMovPeriodo(iPeriodo)

        '
        'Actualizar Balanzas
        If iPer > 1 Then
            ' The months that follow the first are generated too. For example, code 43 also
            ' generates months 4 and 5.
            Dim iPerSig As Integer
            For iPerSig = 1 To iPer - 1
                IdBalanza = pfrBal_Verif(New Date(AP_Ejercicio, iPeriodo + iPerSig, 1), iPeriodo + iPerSig)
                If pfrBal_Generar(iPeriodo + iPerSig, IdBalanza) Then grdBal.Visible = True : boEnProceso = False : Return True
                Call pfrEF_GeneraMovPeriodo(iPeriodo + iPerSig)
            Next
        End If
        '
        Dim aBal() As Bal_Movimientos
        ' One-slot array that pfrEF_Balanza or pfrEF_Balanza_OrdSubCta fills with the rows to
        ' show.
        ReDim aBal(0)
        '
        Dim iNiv As Integer = iMostrar
        ' SQL condition on Catalogo_Cuentas.Nivel, empty for the fixed options.
        Dim sCriterio As String = ""
        Dim bo_Opcion As Boolean
        '
        bo_Opcion = True
        ' Level options become conditions. "SN2" gives "= 2" with bo_Opcion False, "N3" gives "<=
        ' 3", and "XN2" gives ">= 1 AND ... <= 2". iNiv becomes 0.
        If iMostrar > 4 Then
            iNiv = 0
            Dim s_Mostrar As String = aDatosMostrar(iMostrar)
            If Mid(s_Mostrar, 1, 2) = "SN" Then
                sCriterio = "Catalogo_Cuentas.Nivel = " & Mid(s_Mostrar, 3)
                bo_Opcion = False
            ElseIf Mid(s_Mostrar, 1, 1) = "N" Then
                sCriterio = "Catalogo_Cuentas.Nivel <= " & Mid(s_Mostrar, 2)
            ElseIf Mid(s_Mostrar, 1, 2) = "XN" Then
                sCriterio = "Catalogo_Cuentas.Nivel >= 1 AND Catalogo_Cuentas.Nivel <= " & Mid(s_Mostrar, 3)
            End If
        End If
        '
        If iMostrar = 0 And chkOrdSubCta.Checked Then
            If pfrEF_Balanza_OrdSubCta(aBal, iPeriodo, sCriterio, iCantCtas, iPer) Then grdBal.Visible = True : boEnProceso = False : Return True
        Else
            If pfrEF_Balanza(aBal, iPeriodo, iNiv, sCriterio, iCantCtas, bo_Opcion, iPer) Then grdBal.Visible = True : boEnProceso = False : Return True
        End If
        ' Columns are generated from the Bal_Movimientos members, and the column names below
        ' depend on them.
        grdBal.DataSource = aBal
        grdBal.DefaultCellStyle.NullValue = "-"
        grdBal.AllowUserToAddRows = False
        grdBal.AllowUserToDeleteRows = False
        grdBal.AllowUserToOrderColumns = True
        ' The grid allows editing, but the loop below makes every column read-only.
        grdBal.ReadOnly = False
        grdBal.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdBal.MultiSelect = False
        grdBal.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdBal.AllowUserToResizeColumns = True
        grdBal.AllowUserToResizeRows = False
        '
        grdBal.RowHeadersDefaultCellStyle.SelectionBackColor = System.Drawing.Color.Empty
        grdBal.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        '
        grdBal.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        '
        grdBal.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdBal.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
        '
        '
        For iCols = 0 To grdBal.ColumnCount - 1
            '
            '
            Select Case grdBal.Columns(iCols).Name
                ' Identifier and type columns are hidden. CellFormatting still reads TipoCta.
                Case "IdMovBalanza", "IdCta", "IdBalanza", "TipoCta"
                    grdBal.Columns(iCols).Width = grdBal.Columns(iCols).MinimumWidth
                    grdBal.Columns(iCols).Visible = False
                Case "NumCta"
                    grdBal.Columns(iCols).Width = 120
                    grdBal.Columns(iCols).HeaderText = "Número de Cuenta"
                    grdBal.Columns(iCols).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "NomCta"
                    grdBal.Columns(iCols).Width = 300
                    grdBal.Columns(iCols).HeaderText = "Nombre de la Cuenta"
                Case "SaldoIni"
                    grdBal.Columns(iCols).Width = 90
                    grdBal.Columns(iCols).HeaderText = "Saldo Inicial"
                    '
                    grdBal.Columns(iCols).DefaultCellStyle.Format = "#,##0.00"
                    grdBal.Columns(iCols).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "SdoIni_Deudor"
                    grdBal.Columns(iCols).Width = 90
                    grdBal.Columns(iCols).HeaderText = "Saldo Inicial Deudor"
                    '
                    grdBal.Columns(iCols).DefaultCellStyle.Format = "#,##0.00"
                    grdBal.Columns(iCols).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "SdoIni_Acreed"
                    grdBal.Columns(iCols).Width = 90
                    grdBal.Columns(iCols).HeaderText = "Saldo Inicial Acreedor"
                    '
                    grdBal.Columns(iCols).DefaultCellStyle.Format = "#,##0.00"
                    grdBal.Columns(iCols).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "Debe", "Haber"
                    grdBal.Columns(iCols).Width = 90
                    grdBal.Columns(iCols).DefaultCellStyle.Format = "#,##0.00"
                    grdBal.Columns(iCols).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "SaldoFin"
                    grdBal.Columns(iCols).Width = 90
                    grdBal.Columns(iCols).HeaderText = "Saldo Final"
                    '
                    grdBal.Columns(iCols).DefaultCellStyle.Format = "#,##0.00"
                    grdBal.Columns(iCols).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' The final debit and credit columns get no number format here, unlike the other
                ' amount columns.
                Case "SdoFin_Deudor"
                    grdBal.Columns(iCols).Width = 90
                    grdBal.Columns(iCols).HeaderText = "Saldo Final Deudor"
                    grdBal.Columns(iCols).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "SdoFin_Acreed"
                    grdBal.Columns(iCols).Width = 90
                    grdBal.Columns(iCols).HeaderText = "Saldo Final Acreedor"
                    grdBal.Columns(iCols).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End Select
            '
            grdBal.Columns(iCols).ReadOnly = True
            '
        Next
        '
        grdBal.Select()
        ' The account count comes from the balance call, not from the grid's rows.
        txTotCtas.Text = CStr(iCantCtas)
        '
        Call subVerificarEstado()
        '
        grdBal.Visible = True
        ' Lowering the flag last keeps the handlers quiet until the grid is fully configured.
        boEnProceso = False
        '
        Exit Function
        '
ErrorHandler:
        '
        MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description,
                   vbCritical,
                   Me.Text)
        ' Any runtime error restores the grid and the flag and reports failure with True.
        grdBal.Visible = True
        boEnProceso = False
        Return True
        Exit Function
        '
        Resume
        '
    End Function
    ''' <summary>
    ''' Enables the navigation buttons by the current row's position. For example, with 10 accounts
    ''' and row 9 current, Siguiente and Ultimo are disabled.
    ''' </summary>
    Private Sub subVerificarEstado()
        '
        On Error Resume Next
        '
        Dim iFilas As Integer = grdBal.CurrentRow.Index
        cmdMov_Primero.Enabled = iFilas > 0
        cmdMov_Anterior.Enabled = iFilas > 0
        cmdMov_Siguiente.Enabled = iFilas < iCantCtas - 1
        cmdMov_Ultimo.Enabled = iFilas < iCantCtas - 1
        '
        Dim boOpt As Boolean = 0 And iMostrar = 0
        chkOrdSubCta.Visible = boOpt
        '
        cbPeriodo.Visible = boCB_Periodo
        ' Only one period control is visible at a time, chosen by boCB_Periodo.
        dtPeriodo.Visible = Not boCB_Periodo
        '
    End Sub
    '
    Public Sub subActualiza()
        ' Called from outside the form to flag data as stale. The reload waits until the form, the
        ' grid, a combo or the date picker gains focus, or the grid selection changes.
        boPendiente = True
    End Sub

End Class

' Shows, for each account, an initial balance, debits, credits and a final balance over a month
' range, and exports the grid to Excel. The range comes from one of two modes: a single month
' picked in dtPeriodo, or a period code chosen in cbPeriodo. subCargarDatos does all loading: it
' may recalculate balances first, turns the mode and code into a start and end month, generates
' movements for each month, binds the "Catalogo_Saldo" table and formats the grid. The picker, the
' combo, the mode button and the PDF button reload at once. subActualiza only marks the data
' stale, and the next focus or selection change reloads it. boEnProceso mutes the change handlers
' during the first load, and subVerificarEstado syncs the navigation buttons and which period
' control is shown.
Imports System.ComponentModel
Imports System.Data.OleDb
Public Class frmEF_AnalisisCtas
    ''' <summary>
    ''' Set when the first load fails, so frm_VisibleChanged closes the form instead of showing it.
    ''' </summary>
    Dim boCerrarForm As Boolean

    ''' <summary>
    ''' Row count of the last bound table; it fills txTotCtas and decides when Next and Last are
    ''' enabled.
    ''' </summary>
    Dim iCantCtas As Integer
    ''' <summary>
    ''' True from the start of frm_Load until subCargarDatos finishes, so the picker and combo
    ''' values set during the first load do not fire nested reloads.
    ''' </summary>
    Dim boEnProceso As Boolean = False
    ''' <summary>
    ''' Start month of the range last loaded, 1 to 12; in picker mode it is also the only month.
    ''' </summary>
    Dim iPeriodo As Integer = 0
    ''' <summary>
    ''' Set by subActualiza and cleared by subCargarDatos only after the recalculation check passes,
    ''' so an aborted reload is retried on the next focus.
    ''' </summary>
    Dim boPendiente As Boolean = False

    ''' <summary>
    ''' True selects combo mode (cbPeriodo visible), False selects picker mode; saved on close and
    ''' restored on first load.
    ''' </summary>
    Dim boCB_Periodo As Boolean = False
    ''' <summary>
    ''' Combo code last loaded; subCargarDatos decodes it into a month range.
    ''' </summary>
    Dim iCB_Periodo As Integer = 0

    Dim fInicio, fTerminacion As Date

    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbPeriodo.GotFocus
        ' Like the other handlers, this reload passes False, so the date limits, the selected
        ' period and the mode are kept.
        If boPendiente Then subCargarDatos(False)

        ' The label name comes from the combo name: "cbPeriodo" gives "lbPeriodo". A trailing 1 or
        ' 2 is then dropped, so numbered pairs of combos share one label.
        Dim cbControl = DirectCast(sender, ComboBox)
        Dim lbControl As String = "lb" & Mid(cbControl.Name, 3)

        If Strings.Mid(lbControl, lbControl.Length) = "1" Or Strings.Mid(lbControl, lbControl.Length) = "2" Then
            lbControl = Strings.Mid(lbControl, 1, lbControl.Length - 1)
        End If
        Dim oLb As Label = DirectCast(cbControl.Parent.Controls(lbControl), Label)

        pfcTx_Foco(oLb, "Az2")
    End Sub

    ''' <summary>
    ''' Enter moves focus forward, Shift+Enter moves it back, and any other key passes through
    ''' untouched.
    ''' </summary>
    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbPeriodo.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub

        ' Only Shift alone counts as a modifier here, so Ctrl+Shift+Enter moves forward.
        Dim shiftPressed As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift

        If Me.ActiveControl.GetType Is GetType(ComboBox) Then
            Dim ctrl As Control
            ctrl = CType(Me.ActiveControl, ComboBox)
            Me.SelectNextControl(ctrl, Not shiftPressed, True, True, True)
        End If

        ' Marking the key handled keeps Enter from also acting on the combo itself.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbPeriodo.LostFocus
        Dim cbControl = DirectCast(sender, ComboBox)
        Dim lbControl As String = "lb" & Mid(cbControl.Name, 3)

        If Strings.Mid(lbControl, lbControl.Length) = "1" Or Strings.Mid(lbControl, lbControl.Length) = "2" Then
            lbControl = Strings.Mid(lbControl, 1, lbControl.Length - 1)
        End If
        Dim oLb As Label = DirectCast(cbControl.Parent.Controls(lbControl), Label)

        pfcTx_Foco(oLb, "Neg")
    End Sub

    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPeriodo.SelectedIndexChanged
        If boEnProceso Then Exit Sub

        Dim cbControl = DirectCast(sender, ComboBox)
        If cbControl.Items.Count < 0 Then Exit Sub
        If cbControl.SelectedIndex < 0 Then Exit Sub

        Dim SelIndex As Integer = cbControl.SelectedIndex
        If SelIndex < 0 Then Exit Sub

        If cbControl.Name = cbPeriodo.Name Then
            ' Comparing with the stored code skips a reload when subCargarDatos re-selects the
            ' same value in picker mode.
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = cbPeriodo.SelectedValue
                subCargarDatos(False)
            End If
        End If
    End Sub

    Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click
        ' Switching modes reloads only when the two modes would show different starting months.
        ' For example, combo code 45 starts at month 5; switching to the picker then reloads month
        ' 5 alone.
        boCB_Periodo = Not boCB_Periodo

        If iPeriodo <> iCB_Periodo Then subCargarDatos(False)
        subVerificarEstado()
    End Sub

    Private Sub cmdExcel_Click(sender As Object, e As EventArgs) Handles cmdExcel.Click
        Dim sPeriodo As String
        ' The export title is the label text plus the visible control's text; codes 102 and 103
        ' use a date span from fInicio to fTerminacion instead.
        sPeriodo = lbPeriodo.Text & " " & If(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text)
        If boCB_Periodo And (iCB_Periodo = 102 Or iCB_Periodo = 103) Then
            sPeriodo = lbPeriodo.Text & " " & pffPeriodo(fInicio, fTerminacion, "FSL", 5, " al ")
        End If

        pfcEX_Excel({Me.Text, sPeriodo}, grdEF, New String() {}, 0, "", False, True, True)
    End Sub

    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        If grdEF.Rows.Count < 1 Then Exit Sub
        ' With single full-row selection, a selected row 0 means there is no previous row.
        If grdEF.Rows(0).Selected = True Then Exit Sub

        Dim c As Integer = grdEF.CurrentCell.ColumnIndex

        ' Finds the one selected row and moves up one, keeping the current column.
        For i As Integer = 1 To grdEF.Rows.Count - 1
            If grdEF.Rows(i).Selected = True Then
                grdEF.Rows(i - 1).Selected = True
                grdEF.CurrentCell = grdEF(c, i - 1)
                Exit For
            End If
        Next
        subVerificarEstado()
    End Sub

    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If grdEF.Rows.Count < 1 Then Exit Sub
        If grdEF.Rows(0).Selected = True Then Exit Sub

        Dim c As Integer = grdEF.CurrentCell.ColumnIndex

        grdEF.Rows(0).Selected = True
        grdEF.CurrentCell = grdEF(c, 0)
        subVerificarEstado()
    End Sub

    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If grdEF.Rows.Count < 1 Then Exit Sub

        Dim iUltimoReg As Integer = grdEF.Rows.Count - 1
        Dim c As Integer = grdEF.CurrentCell.ColumnIndex
        If grdEF.Rows(iUltimoReg).Selected = True Then Exit Sub

        ' Stops one row before the end, since the last row has no successor; that case already
        ' exits above.
        For i As Integer = 0 To grdEF.Rows.Count - 2
            If grdEF.Rows(i).Selected = True Then
                grdEF.Rows(i + 1).Selected = True
                grdEF.CurrentCell = grdEF(c, i + 1)
                Exit For
            End If
        Next
        subVerificarEstado()
    End Sub

    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If grdEF.Rows.Count < 1 Then Exit Sub

        Dim iUltimoReg As Integer = grdEF.Rows.Count - 1
        Dim c As Integer = grdEF.CurrentCell.ColumnIndex

        grdEF.Rows(iUltimoReg).Selected = True
        grdEF.CurrentCell = grdEF(c, iUltimoReg)
        subVerificarEstado()
    End Sub

    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        ' Re-runs the load for the current mode and period.
        subCargarDatos(False)
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub dtPeriodo_GotFocus(sender As Object, e As EventArgs) Handles dtPeriodo.GotFocus
        If boPendiente Then subCargarDatos(False)
        Dim dtControl = DirectCast(sender, DateTimePicker)
        ' The label name comes from the picker name with no trailing-digit handling.
        Dim lbControl As String = "lb" & Strings.Mid(dtControl.Name, 3)
        Dim oLb As Label = DirectCast(dtControl.Parent.Controls(lbControl), Label)

        pfcTx_Foco(oLb, "Az2")
    End Sub

    Private Sub dtPeriodo_KeyDown(sender As Object, e As KeyEventArgs) Handles dtPeriodo.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim shiftPressed As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift

        Me.SelectNextControl(DirectCast(Me.ActiveControl, DateTimePicker), Not shiftPressed, True, True, True)

        e.Handled = True : e.SuppressKeyPress = True
    End Sub

    Private Sub dtPeriodo_LostFocus(sender As Object, e As EventArgs) Handles dtPeriodo.LostFocus
        Dim dtControl = DirectCast(sender, DateTimePicker)
        Dim lbControl As String = "lb" & Strings.Mid(dtControl.Name, 3)
        Dim oLb As Label = DirectCast(dtControl.Parent.Controls(lbControl), Label)

        pfcTx_Foco(oLb, "Neg")
    End Sub

    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged
        If boEnProceso Then Exit Sub

        ' Only a change of month reloads; moving from the 3rd to the 17th of one month does
        ' nothing. When subCargarDatos sets the picker, iPeriodo already matches, so no reload
        ' follows.
        If dtPeriodo.Value.Month <> iPeriodo Then
            iPeriodo = dtPeriodo.Value.Month
            subCargarDatos(False)
        End If
    End Sub

    Private Sub frm_Close(sender As Object, e As EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_EF_AnalisisCtas.Checked = False
        ' Saves the mode as "S" or "N"; the first load treats any value other than "N" as combo
        ' mode.
        pfrEM_Config_Guardar("EF_AnlCta", If(boCB_Periodo, "S", "N"))
    End Sub

    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        If boPendiente Then subCargarDatos(False)
    End Sub

    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Blocks the change handlers while subCargarDatos(True) sets the picker and the combo.
        boEnProceso = True
        boCerrarForm = False

        ' True means the load failed or was aborted, so the form is flagged to close as soon as it
        ' becomes visible.
        If subCargarDatos(True) Then
            boCerrarForm = True
        Else
            frmAP_Menu.tsmi_EF_AnalisisCtas.Checked = True

            Dim h As Long = frmAP_Menu.Height
            Dim w As Long = frmAP_Menu.Width

            ' Sizes the form to 80% of the menu form and places it at the top-left.
            Me.Height = h * 0.8
            Me.Width = w * 0.8
            Me.Top = 0
            Me.Left = 0

            boEnProceso = False
        End If
    End Sub

    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps the grid inside panDatos with its left offset as the margin on both sides and at
        ' the bottom; a panel 800 wide with Left 10 gives a grid 780 wide.
        grdEF.Width = panDatos.Width - (grdEF.Left * 2)
        grdEF.Height = panDatos.Height - grdEF.Top - grdEF.Left
    End Sub

    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then
            Me.Close()
        Else
            frm_Resize(sender, e)
        End If
    End Sub

    Private Sub grdEF_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grdEF.CellFormatting
        ' Only the four amount columns are restyled.
        If e.ColumnIndex <> grdEF.Columns("Saldo_Inicial").Index And
            e.ColumnIndex <> grdEF.Columns("Debe").Index And
            e.ColumnIndex <> grdEF.Columns("Haber").Index And
            e.ColumnIndex <> grdEF.Columns("Saldo_Final").Index Then Exit Sub
        If Not IsNumeric(e.Value) Then Exit Sub

        ' Zero is shown as "-", the same as a null cell (NullValue), and negatives are shown in
        ' red.
        If CDbl(e.Value) = 0 Then
            e.Value = "-"
        ElseIf CDbl(e.Value) < 0 Then
            e.CellStyle.ForeColor = Color.Red
        Else
        End If
    End Sub

    Private Sub grdEF_GotFocus(sender As Object, e As EventArgs) Handles grdEF.GotFocus
        If boPendiente Then subCargarDatos(False)
    End Sub

    Private Sub grdEMS_SelectionChanged(sender As Object, e As EventArgs) Handles grdEF.SelectionChanged
        ' Selection changes also run any pending reload, then refresh the buttons.
        If boPendiente Then subCargarDatos(False)
        subVerificarEstado()
    End Sub

    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txTotCtas.GotFocus
        Dim txControl = DirectCast(sender, TextBox)
        Dim lbControl As String = "lb" & Strings.Mid(txControl.Name, 3)
        Dim oLb As Label = DirectCast(txControl.Parent.Controls(lbControl), Label)

        ' Unlike the combo and picker, the text box is passed along with the True flag.
        pfcTx_Foco(oLb, "Az2", True, txControl)
    End Sub

    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txTotCtas.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim shiftPressed As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift

        Me.SelectNextControl(Me.ActiveControl, Not shiftPressed, True, True, True)

        e.Handled = True : e.SuppressKeyPress = True
    End Sub

    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txTotCtas.LostFocus
        Dim txControl = DirectCast(sender, TextBox)
        Dim lbControl As String = "lb" & Strings.Mid(txControl.Name, 3)
        Dim oLb As Label = DirectCast(txControl.Parent.Controls(lbControl), Label)

        pfcTx_Foco(oLb, "Neg")
    End Sub

    ''' <summary>
    ''' Returns False on success and True on abort or error; frm_Load uses True to close the form.
    ''' Any runtime error jumps to L20.
    ''' </summary>
    Private Function subCargarDatos(boInicio As Boolean) As Boolean
        On Error GoTo L20

        Dim iEjercicio As Long = AP_Ejercicio
        Dim iFechaI As Date

        ' While the fiscal year is open and either a recalculation month is set or
        ' pfrPol_VerifSaldos reports true, balances are recalculated first. If that recalculation
        ' returns True, or the second check still reports true after it, the load stops.
        If Not AP_Cierre_Ejercicio AndAlso (AP_MesRecalculo >= 1 OrElse pfrPol_VerifSaldos()) Then
            If pfrPol_RecalcSaldos(AP_MesRecalculo) Then Return True

            If pfrPol_VerifSaldos(True) Then
                pfrCC_Afectables(True, Me.Name)
                Return True
            End If
        End If

        boPendiente = False

        If boInicio Then
            ' On the first load, the picker is limited to the year in AP_Ejercicio and starts at
            ' the first day of the month pfrEM_Periodo sets in AP_Ejercicio_Periodo.
            dtPeriodo.MinDate = DateSerial(iEjercicio, 1, 1)
            dtPeriodo.MaxDate = DateSerial(iEjercicio, 12, 31)

            pfrEM_Periodo()
            iPeriodo = AP_Ejercicio_Periodo

            iFechaI = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)
            If iFechaI < dtPeriodo.MinDate Then iFechaI = dtPeriodo.MinDate
            dtPeriodo.Value = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)

            pfaCB_Periodo(cbPeriodo, iEjercicio, 3)
            ' Code and month start equal, so the combo opens on the entry for the current single
            ' month.
            iCB_Periodo = iPeriodo

            cbPeriodo.SelectedValue = iCB_Periodo

            boCB_Periodo = If(pfrEM_Config("EF_AnlCta") <> "N", True, False)
        End If

        Dim iPeriodoF As Short = 0
        If boCB_Periodo Then
            ' Decodes the combo code into a month range. Codes below 13 are one month. 20s, 40s
            ' and 60s add 1, 2 and 5 months: 25 is 5 to 6, 45 is 5 to 7, 65 is 5 to 10. Codes 13
            ' to 19 keep the previous start, and 80 and above give 1 to 12.
            Select Case iCB_Periodo
                Case Is < 13
                    iPeriodo = iCB_Periodo
                Case Is < 20
                    iPeriodoF = 0
                Case Is < 40
                    iPeriodo = iCB_Periodo - 20
                    iPeriodoF = iPeriodo + 1
                Case Is < 60
                    iPeriodo = iCB_Periodo - 40
                    iPeriodoF = iPeriodo + 2
                Case Is < 80
                    iPeriodo = iCB_Periodo - 60
                    iPeriodoF = iPeriodo + 5
                Case Else
                    iPeriodo = 1
                    iPeriodoF = 12
            End Select
            ' iPeriodo is already updated, so dtSelect_ValueChanged sees no change and does not
            ' reload.
            dtPeriodo.Value = New Date(AP_Ejercicio, iPeriodo, 1)

            If iPeriodo < 0 Then
                iPeriodo = 1
            ElseIf iPeriodo > 12 Then
                iPeriodo = 12
            End If

            ' The end month falls back to the start when unset, is capped at 12 and is never
            ' before the start; code 72 gives 12 to 17, capped to 12 to 12.
            If iPeriodoF <= 0 Then
                iPeriodoF = CShort(iPeriodo)
            ElseIf iPeriodoF > 12 Then
                iPeriodoF = 12
            End If
            If iPeriodo > iPeriodoF Or iPeriodoF = 0 Then iPeriodoF = CShort(iPeriodo)
        Else
            ' Picker mode always loads one month, and the combo is set to match. Because
            ' iCB_Periodo already equals that value, cb_SelectedIndexChanged does not reload.
            iCB_Periodo = iPeriodo
            iPeriodoF = CShort(iPeriodo)

            cbPeriodo.SelectedValue = iCB_Periodo
        End If

        ' Generates movements for every month in the range, both ends included.
        For i As Integer = iPeriodo To iPeriodoF
            pfrEF_GeneraMovPeriodo(i)
        Next

        Dim dsDatos As New DataSet
        ' pfrEF_DataSet2 fills the dataset for the range; True from it aborts the load.
        If pfrEF_DataSet2(dsDatos, iPeriodo, iPeriodoF, "") Then Return True
        iCantCtas = dsDatos.Tables("Catalogo_Saldo").Rows.Count
        grdEF.DataSource = dsDatos.Tables("Catalogo_Saldo")

        grdEF.DefaultCellStyle.NullValue = "-"
        ' The grid is read-only with single full-row selection; the navigation handlers rely on
        ' exactly one selected row.
        grdEF.AllowUserToAddRows = False
        grdEF.AllowUserToDeleteRows = False
        grdEF.AllowUserToOrderColumns = True
        grdEF.ReadOnly = True
        grdEF.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdEF.MultiSelect = False
        grdEF.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdEF.AllowUserToResizeColumns = True
        grdEF.AllowUserToResizeRows = False
        grdEF.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdEF.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEF.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEF.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdEF.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

        For c As Integer = 0 To grdEF.ColumnCount - 1
            Select Case grdEF.Columns(c).Name
                ' Key and bookkeeping columns stay bound but hidden.
                Case "IdMov", "IdCta", "IdSubCtaDe", "SubCtaDe",
                    "Afectable", "TipoCuenta",
                    "Periodo", "UltimaAct"
                    grdEF.Columns(c).Width = grdEF.Columns(c).MinimumWidth
                    grdEF.Columns(c).Visible = False
                Case "NumCta"
                    grdEF.Columns(c).Width = 120
                    grdEF.Columns(c).HeaderText = "Número de Cuenta"
                    grdEF.Columns(c).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "NomCta"
                    grdEF.Columns(c).Width = 200
                    grdEF.Columns(c).HeaderText = "Nombre de Cuenta"
                Case "Saldo_Inicial"
                    grdEF.Columns(c).Width = 90
                    grdEF.Columns(c).HeaderText = "Saldo Inicial"
                    grdEF.Columns(c).DefaultCellStyle.Format = "#,##0.00"
                    grdEF.Columns(c).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "Debe", "Haber"
                    grdEF.Columns(c).Width = 90
                    grdEF.Columns(c).DefaultCellStyle.Format = "#,##0.00"
                    grdEF.Columns(c).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "Saldo_Final"
                    grdEF.Columns(c).Width = 90
                    grdEF.Columns(c).HeaderText = "Saldo Final"
                    grdEF.Columns(c).DefaultCellStyle.Format = "#,##0.00"
                    grdEF.Columns(c).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End Select

        Next

        grdEF.Select()

        txTotCtas.Text = iCantCtas

        subVerificarEstado()

        ' Ends the guard set in frm_Load, so later picker and combo changes reload.
        boEnProceso = False

        Return False

' Any runtime error reports its number and description, then returns True.
L20:
        MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbNewLine &
           "Error # " & Err.Number & "; " & Err.Description, vbCritical, Me.Text)
        Return True
    End Function

    Private Sub subVerificarEstado()
        ' With no current row, reading CurrentRow fails. Execution resumes with iRow at 0, so
        ' First and Previous are disabled and the control visibility is still updated.
        On Error Resume Next

        Dim iRow As Integer = grdEF.CurrentRow.Index

        cmdMov_Primero.Enabled = iRow > 0
        cmdMov_Anterior.Enabled = iRow > 0
        ' Uses the count from the last load; with 10 rows, row 9 disables Next and Last.
        cmdMov_Siguiente.Enabled = iRow < iCantCtas - 1
        cmdMov_Ultimo.Enabled = iRow < iCantCtas - 1

        cbPeriodo.Visible = boCB_Periodo
        dtPeriodo.Visible = Not boCB_Periodo
    End Sub

    ''' <summary>
    ''' Only marks the data stale; the reload runs on the next focus of the form, grid, combo or
    ''' picker, or on a grid selection change.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub

End Class

''' <summary>
''' Shows a ledger grid for one accounting period. subCargarDatos queries the period's movements and
''' builds a text table that interleaves group and account opening-balance rows, movements with
''' running balances, totals and blank spacer rows. Each row is tagged with a hidden TipoMov code,
''' and grdEF_CellFormatting styles rows by that code. The period comes from a month picker or from
''' a period combo, chosen by boCB_Periodo and saved on close. boEnProceso mutes change events while
''' a load runs, and subActualiza only sets boPendiente, so the reload happens on the next focus or
''' selection event.
''' </summary>
Public Class frmEF_LibroMayor

    ''' <summary>
    ''' Set when the first load fails so frm_VisibleChanged closes the form once it is shown, since
    ''' frm_Load itself only exits.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Number of movement rows returned for the period, displayed in txTotCtas after each load.
    ''' </summary>
    Private iCantCtas As Integer
    ''' <summary>
    ''' Starts True so change events raised while the form initializes and loads do not start a
    ''' reload; subCargarDatos sets it True while it runs and clears it on success and at its exit
    ''' label.
    ''' </summary>
    Private boEnProceso As Boolean = True
    ''' <summary>
    ''' Period being shown: a month 1 to 12 from the picker, or 13 when the combo holds 199.
    ''' </summary>
    Private iPeriodo As Integer = 0
    ''' <summary>
    ''' Set by subActualiza; focus and selection handlers reload while it is True, and
    ''' subCargarDatos clears it only after the balance checks pass, so an aborted load is retried
    ''' on the next event.
    ''' </summary>
    Private boPendiente As Boolean = False
    ''' <summary>
    ''' Name of the description column, where total and opening-balance rows put their labels and
    ''' which CellFormatting aligns for those rows.
    ''' </summary>
    Private sCampoDesc As String = "Referencia"
    ''' <summary>
    ''' True shows cbPeriodo and takes the period from it; False shows dtPeriodo. Read from the
    ''' "Lib_May" setting on first load and written back on close.
    ''' </summary>
    Private boCB_Periodo As Boolean = False
    ''' <summary>
    ''' Value selected in cbPeriodo; in picker mode it is kept equal to iPeriodo, so switching modes
    ''' can tell whether a reload is needed.
    ''' </summary>
    Private iCB_Periodo As Integer = 0
    ''' <summary>
    ''' Filled by pfrCC_DataSet2 during the first load; a True result there makes the form close.
    ''' </summary>
    Private dsEMA_CC As DataSet
    ''' <summary>
    ''' Bold font built once from the grid font on first formatting and reused for every styled
    ''' cell.
    ''' </summary>
    Private fntNegrita As Font

    ''' <summary>
    ''' A pending reload here passes False, so the picker range, the period list and the saved
    ''' list/picker choice are kept.
    ''' </summary>
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbPeriodo.GotFocus

        If boPendiente Then subCargarDatos(False)

        Dim ocb As ComboBox
        ocb = sender
        Dim Nombre As String
        ' Label name is "lb" plus the control name from its third character, e.g. cbPeriodo
        ' becomes lbPeriodo; a trailing 1 or 2 is removed so numbered twin controls share one
        ' label.
        Nombre = "lb" & Mid(ocb.Name, 3)
        If Mid(Nombre, Nombre.Length) = "1" Or Mid(Nombre, Nombre.Length) = "2" Then
            Nombre = Mid(Nombre, 1, Nombre.Length - 1)
        End If
        Dim oLB As Label
        oLB = ocb.Parent.Controls.Item(Nombre)
        ' Marks the label with style "Az2" while the combo has focus; cb_LostFocus sets "Neg"
        ' back.
        pfcTx_Foco(oLB, "Az2", False, Nothing, False, Nothing, 0, 0)

    End Sub

    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbPeriodo.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Verificar la tecla SHIFT
            Dim BackWard As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso e.Modifiers = Keys.Shift

            If Me.ActiveControl.GetType() Is GetType(ComboBox) Then
                Dim ocb As Control = CType(Me.ActiveControl, ComboBox)

                ' Moves to the next or previous tab stop, descending into containers and wrapping
                ' at the end.
                Me.SelectNextControl(ocb, Not BackWard, True, True, True)
            End If

            ' Suppressing the key stops the Enter from being passed on as a key press after focus
            ' has moved.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbPeriodo.LostFocus

        Dim ocb As ComboBox
        ocb = sender
        Dim Nombre As String
        Nombre = "lb" & Mid(ocb.Name, 3)
        ' Same label-name rule as cb_GotFocus, so both handlers style the same label.
        If Mid(Nombre, Nombre.Length) = "1" Or Mid(Nombre, Nombre.Length) = "2" Then
            Nombre = Mid(Nombre, 1, Nombre.Length - 1)
        End If
        Dim oLB As Label
        oLB = ocb.Parent.Controls.Item(Nombre)
        pfcTx_Foco(oLB, "Neg", False, Nothing, False, Nothing, 0, 0)

    End Sub

    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPeriodo.SelectedIndexChanged

        ' Ignores selection changes made by subCargarDatos itself, which sets SelectedValue while
        ' boEnProceso is True.
        If boEnProceso Then Exit Sub

        Dim ocb As ComboBox
        ocb = sender
        If ocb.Items.Count < 0 Then Exit Sub

        If ocb.SelectedIndex < 0 Then Exit Sub

        Dim I As Integer = ocb.SelectedIndex
        If I < 0 Then Exit Sub


        ' Reloads only when the selected period differs from the last one taken from the combo;
        ' re-selecting the same entry does nothing.
        If ocb.Name = cbPeriodo.Name Then
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = cbPeriodo.SelectedValue
                subCargarDatos(False)
            End If
        End If

    End Sub

    Private Sub chkOrdenarFecha_CheckedChanged(sender As Object, e As EventArgs)
        If boEnProceso Then Exit Sub

        subCargarDatos(False)
    End Sub

    Private Sub chkSaldos_CheckedChanged(sender As Object, e As EventArgs)
        If boEnProceso Then Exit Sub

        subCargarDatos(False)

    End Sub

    Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click

        ' Switches modes. subCargarDatos reconciles both values toward the new mode, so a reload
        ' is needed only when they differ. E.g. combo at 199 loads period 13; switching to the
        ' picker then finds 13 <> 199 and reloads, setting the combo to 13. In picker mode both
        ' values are always equal, so switching to the combo never reloads.
        boCB_Periodo = Not boCB_Periodo

        If iPeriodo <> iCB_Periodo Then subCargarDatos(False)

        ' Swaps which period control is visible, whether or not a reload happened.
        subVerificarEstado()

    End Sub

    Private Sub cmdExcel_Click(sender As Object, e As EventArgs) Handles cmdExcel.Click

        Dim Arreglo(3) As String
        ' The date text matches the period in either mode, because combo mode sets the picker to
        ' the first of the month, or to December 31 for 199.
        Dim Titulo As String = lbPeriodo.Text & " " & dtPeriodo.Text
        Arreglo(0) = Me.Text
        Arreglo(1) = Titulo
        Arreglo(2) = ""
        Arreglo(3) = ""

        ' Passes the grid itself, spacer and total rows included, to the export routine with the
        ' caption and period as title lines.
        pfcEX_Excel(Arreglo, grdEF, New String() {}, 0, "", False, True, True)

    End Sub

    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click

        If grdEF.Rows.Count < 1 Then Exit Sub
        ' Nothing to do when already on the first row.
        If grdEF.Rows(0).Selected = True Then Exit Sub

        Dim i As Integer
        Dim iCol As Integer

        ' Keeps the current column so only the row changes.
        iCol = grdEF.CurrentCell.ColumnIndex

        ' Starts at 1 because row 0 was excluded above; with full-row single selection, setting
        ' CurrentCell also moves the selection.
        For i = 1 To grdEF.Rows.Count - 1
            If grdEF.Rows(i).Selected Then
                grdEF.Rows(i - 1).Selected = True
                grdEF.CurrentCell = grdEF(iCol, i - 1)
                Exit For
            End If
        Next

        ' Refreshes which navigation buttons are enabled for the new row.
        subVerificarEstado()
    End Sub

    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If grdEF.Rows.Count < 1 Then Exit Sub
        If grdEF.Rows(0).Selected = True Then Exit Sub

        Dim iCol As Integer
        iCol = grdEF.CurrentCell.ColumnIndex

        grdEF.Rows(0).Selected = True
        grdEF.CurrentCell = grdEF(iCol, 0)

        subVerificarEstado()

    End Sub

    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If grdEF.Rows.Count < 1 Then Exit Sub

        Dim I As Integer

        I = grdEF.Rows.Count - 1
        Dim iCol As Integer
        iCol = grdEF.CurrentCell.ColumnIndex

        ' Already on the last row.
        If grdEF.Rows(I).Selected Then Exit Sub

        ' Stops at the second-to-last row so I + 1 stays in range.
        For I = 0 To grdEF.Rows.Count - 2
            If grdEF.Rows(I).Selected Then
                grdEF.Rows(I + 1).Selected = True
                grdEF.CurrentCell = grdEF(iCol, I + 1)
                Exit For
            End If
        Next

        subVerificarEstado()

    End Sub

    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If grdEF.Rows.Count < 1 Then Exit Sub

        Dim I As Integer
        Dim iCol As Integer

        I = grdEF.Rows.Count - 1
        iCol = grdEF.CurrentCell.ColumnIndex

        ' Whenever movements exist, the last row is the closing SUMA row of the last group.
        grdEF.Rows(I).Selected = True
        grdEF.CurrentCell = grdEF(iCol, I)

        subVerificarEstado()
    End Sub

    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click

        ' Rebuilds the grid for the current period and mode.
        subCargarDatos(False)

    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub dtPeriodo_GotFocus(sender As Object, e As EventArgs) Handles dtPeriodo.GotFocus

        ' Flushes a pending refresh first; no trailing-digit stripping is needed for dtPeriodo.
        If boPendiente Then subCargarDatos(False)

        Dim odt As DateTimePicker
        odt = sender
        Dim Nombre As String
        ' dtPeriodo maps to lbPeriodo, the same label cbPeriodo uses, so both period controls
        ' highlight one label.
        Nombre = "lb" & Mid(odt.Name, 3)

        Dim oLB As Label
        oLB = odt.Parent.Controls.Item(Nombre)
        pfcTx_Foco(oLB, "Az2", False, Nothing, False, Nothing, 0, 0)

    End Sub

    Private Sub dtPeriodo_KeyDown(sender As Object, e As KeyEventArgs) Handles dtPeriodo.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Verificar la tecla SHIFT
            Dim BackWard As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso e.Modifiers = Keys.Shift
            ' Same Enter and Shift+Enter navigation as the combo.
            Me.SelectNextControl(CType(Me.ActiveControl, DateTimePicker), Not BackWard, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub dtPeriodo_LostFocus(sender As Object, e As EventArgs) Handles dtPeriodo.LostFocus

        Dim odt As DateTimePicker
        odt = sender
        Dim Nombre As String
        Nombre = "lb" & Mid(odt.Name, 3)

        Dim oLB As Label
        oLB = odt.Parent.Controls.Item(Nombre)
        pfcTx_Foco(oLB, "Neg", False, Nothing, False, Nothing, 0, 0)

    End Sub

    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged

        If boEnProceso Then Exit Sub
        ' Reloads only when the month changes; moving to another day of the same month keeps the
        ' loaded period. The picker never yields 13, which only the combo's 199 produces.
        If dtPeriodo.Value.Month <> iPeriodo Then
            iPeriodo = dtPeriodo.Value.Month
            subCargarDatos(False)
        End If

    End Sub

    Private Sub frm_Close(sender As Object, e As EventArgs) Handles MyBase.Closing

        ' Unticks the menu entry that frm_Load ticked.
        frmAP_Menu.tsmi_EF_LibroMayor.Checked = False

        ' Saves the mode as "S" or "N"; at load, any value other than "N", a missing one included,
        ' selects combo mode.
        pfrEM_Config_Guardar("Lib_May", If(boCB_Periodo, "S", "N"))

    End Sub

    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles MyBase.GotFocus
        ' Lets the form pick up a pending refresh as soon as it gets focus.
        If boPendiente Then subCargarDatos(False)
    End Sub

    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        boEnProceso = True

        boCerrarForm = False
        ' subCargarDatos returns True on any failure or abort; closing is left to
        ' frm_VisibleChanged through boCerrarForm.
        If subCargarDatos(True) Then
            boCerrarForm = True
            Exit Sub
        End If

        frmAP_Menu.tsmi_EF_LibroMayor.Checked = True

        Dim MDIHeight As Long
        Dim MDIWidth As Long

        MDIHeight = frmAP_Menu.Height
        MDIWidth = frmAP_Menu.Width

        ' Sizes the form to 80% of the main menu window, e.g. 1000 by 700 gives 800 by 560, placed
        ' at the top-left corner.
        Me.Height = MDIHeight * 0.8
        Me.Width = MDIWidth * 0.8
        Me.Top = 0
        Me.Left = 0

        ' Only from here on do picker and combo changes trigger reloads.
        boEnProceso = False


    End Sub

    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize

        ' Grid fills Panel2 with its left margin repeated on the right and at the bottom, e.g. a
        ' panel 1000 wide with grid Left 10 gives width 980.
        grdEF.Width = Panel2.Width - grdEF.Left * 2
        grdEF.Height = Panel2.Height - grdEF.Top - grdEF.Left


        ' Right-aligns the totals: the second box sits 10 pixels from the panel's right edge, and
        ' the first box and its label follow leftward with 2-pixel gaps.
        txTot_Poliza2.Left = panPol_Totales.Width - 10 - txTot_Poliza2.Width
        txTot_Poliza1.Left = txTot_Poliza2.Left - 2 - txTot_Poliza1.Width
        lbTot_Poliza.Left = txTot_Poliza1.Left - 2 - lbTot_Poliza.Width

    End Sub

    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' Completes the close requested by a failed load; otherwise lays out the grid once the
        ' form is visible at its final size.
        If boCerrarForm Then
            Me.Close()
        Else
            frm_Resize(sender, e)
        End If
    End Sub

    Private Sub grdEF_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grdEF.CellFormatting

        If grdEF.DataSource Is Nothing Then Exit Sub

        If fntNegrita Is Nothing Then fntNegrita = New Font(grdEF.Font, FontStyle.Bold)

        ' Row styling applies only to columns at or after FechaPoliza in table order, which leaves
        ' the leading TipoMov column alone; ColumnIndex does not change when the user reorders
        ' columns.
        If e.ColumnIndex >= grdEF.Columns.Item("FechaPoliza").Index Then

            ' Account totals (2) and group totals (4) are bold except in the two columns that hold
            ' account number and name, and their label in the description column goes to the
            ' bottom-right.
            If grdEF.Rows(e.RowIndex).Cells("TipoMov").Value = 2 And
                (e.ColumnIndex <> grdEF.Columns.Item("FechaPoliza").Index And
                e.ColumnIndex <> grdEF.Columns.Item("Poliza").Index) Then
                e.CellStyle.Font = fntNegrita

                If e.ColumnIndex = grdEF.Columns.Item(sCampoDesc).Index Then
                    e.CellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                End If
            ElseIf grdEF.Rows(e.RowIndex).Cells("TipoMov").Value = 4 And
                (e.ColumnIndex <> grdEF.Columns.Item("FechaPoliza").Index And
                e.ColumnIndex <> grdEF.Columns.Item("Poliza").Index) Then
                e.CellStyle.Font = fntNegrita

                If e.ColumnIndex = grdEF.Columns.Item(sCampoDesc).Index Then
                    e.CellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                End If
            ElseIf grdEF.Rows(e.RowIndex).Cells("TipoMov").Value = 1 Then
                e.CellStyle.Font = fntNegrita

                If e.ColumnIndex = grdEF.Columns.Item(sCampoDesc).Index Then
                    e.CellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                ElseIf e.ColumnIndex = grdEF.Columns.Item("FechaPoliza").Index Then
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End If

            ElseIf grdEF.Rows(e.RowIndex).Cells("TipoMov").Value = 3 Then
                e.CellStyle.Font = fntNegrita

                If e.ColumnIndex = grdEF.Columns.Item(sCampoDesc).Index Then
                    e.CellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                ElseIf e.ColumnIndex = grdEF.Columns.Item("FechaPoliza").Index Then
                    e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End If

            ElseIf grdEF.Rows(e.RowIndex).Cells("TipoMov").Value = -2 And (e.ColumnIndex = grdEF.Columns.Item("FechaPoliza").Index) Then

            ElseIf grdEF.Rows(e.RowIndex).Cells("TipoMov").Value = -3 And (e.ColumnIndex = grdEF.Columns.Item("FechaPoliza").Index) Then

            End If

        End If

        ' Only the debit, credit and balance columns get the number styling below.
        If e.ColumnIndex <> grdEF.Columns.Item("TDebe").Index And
            e.ColumnIndex <> grdEF.Columns.Item("THaber").Index AndAlso
            e.ColumnIndex <> grdEF.Columns.Item("Saldo").Index Then Exit Sub

        ' Values are preformatted strings; text starting with "(" is shown in red.
        If Not IsNumeric(e.Value) Then
            If Mid(e.Value, 1, 1) = "(" Then
                e.CellStyle.ForeColor = Color.Red
            End If
        Else
            ' Numeric zero is shown as "-", e.g. "0.00" becomes "-", and negatives are shown in
            ' red.
            If CDbl(e.Value) = 0 Then
                e.Value = "-"
            ElseIf CDbl(e.Value) < 0 Then
                e.CellStyle.ForeColor = Color.Red
            Else

            End If
        End If
    End Sub

    Private Sub grdEF_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles grdEF.CellPainting


    End Sub

    Private Sub grdEF_GotFocus(sender As Object, e As EventArgs) Handles grdEF.GotFocus

        ' subCargarDatos clears boPendiente before it focuses the grid, so this does not loop.
        If boPendiente Then subCargarDatos(False)

    End Sub

    Private Sub grdEMS_SelectionChanged(sender As Object, e As EventArgs) Handles grdEF.SelectionChanged
        ' Rebinding the grid raises SelectionChanged during a load, but boPendiente is already
        ' False then, so no nested load starts.
        If boPendiente Then subCargarDatos(False)


        subVerificarEstado()
    End Sub

    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txTot_Poliza1.GotFocus, txTot_Poliza2.GotFocus

        Dim otx As TextBox
        otx = sender
        Dim Nombre As String
        ' Label name is "lb" plus the box name from its third character, with the trailing digit
        ' kept.
        Nombre = "lb" & Mid(otx.Name, 3)

        Dim oLB As Label
        oLB = otx.Parent.Controls.Item(Nombre)
        ' Unlike the other focus handlers, this passes the text box itself and True to pfcTx_Foco.
        pfcTx_Foco(oLB, "Az2", True, otx, False, Nothing, 0, 0)

    End Sub

    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txTot_Poliza1.KeyDown, txTot_Poliza2.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Verificar la tecla SHIFT
            Dim BackWard As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso e.Modifiers = Keys.Shift
            ' Moves on from whichever box is active, with the same Enter and Shift+Enter rule as
            ' the combo.
            Me.SelectNextControl(Me.ActiveControl, Not BackWard, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txTot_Poliza1.LostFocus, txTot_Poliza2.LostFocus

        Dim otx As TextBox
        otx = sender
        Dim Nombre As String
        Nombre = "lb" & Mid(otx.Name, 3)

        Dim oLB As Label
        oLB = otx.Parent.Controls.Item(Nombre)
        pfcTx_Foco(oLB, "Neg", False, Nothing, False, Nothing, 0, 0)

    End Sub

    ''' <summary>
    ''' Loads the selected period into grdEF and returns False on success; True means the load was
    ''' aborted or failed, which frm_Load treats as a reason to close. With boInicio True it also
    ''' sets up the picker range, the period list and the saved mode.
    ''' </summary>
    Private Function subCargarDatos(boInicio As Boolean) As Boolean
        ' Any runtime error jumps to the handler, which reports it and leaves through the common
        ' exit, returning True.
        On Error GoTo L_subCargarDatos_Err

        boEnProceso = True

        ' Outside a closed fiscal year, balances are checked first. A True from the recalculation,
        ' or from the second verification after it, ends the load before anything is read.
        If Not AP_Cierre_Ejercicio Then

            If AP_MesRecalculo >= 1 OrElse pfrPol_VerifSaldos(False) Then
                If pfrPol_RecalcSaldos(AP_MesRecalculo) Then
                    GoTo L_subCargarDatos_Exit

                Else
                    If pfrPol_VerifSaldos(True) Then
                        Call pfrCC_Afectables(True, Me.Name)
                        GoTo L_subCargarDatos_Exit
                    End If
                End If
            End If
        End If

        ' Cleared only after the checks pass, so an aborted load leaves the refresh pending.
        boPendiente = False

        Dim dsBase As DataSet
        Dim dsResult As DataSet

        Dim dtMovC As DataTable
        Dim acAnalítica As ArrayList
        Dim acCC As ArrayList
        Dim Capital As Double
        Dim I As Integer
        Dim IdAsientoDe As Long
        Dim IdSubCtaDe As Long
        Dim drMov As DataRow
        Dim drMovC As DataRow
        Dim NatMan As Integer
        Dim drCta As DataRow
        Dim CC_NumCta As String
        Dim NomCta As String
        Dim SubTDebe As Double
        Dim SubTHaber As Double
        Dim SubSaldo As Double
        Dim SubCC_NumCta As String
        Dim SubNomCta As String

        Dim dCol As DataColumn
        Dim oColumna As Object

        Dim dsCata_Saldo As DataSet
        Dim iAnoEmpresa As Integer

        If boInicio Then

            iAnoEmpresa = AP_Ejercicio

            ' Restricts the picker to the fiscal year AP_Ejercicio.
            dtPeriodo.MinDate = DateSerial(iAnoEmpresa, 1, 1)
            dtPeriodo.MaxDate = DateSerial(iAnoEmpresa, 12, 31)

            Call pfrEM_Periodo()

            iPeriodo = AP_Ejercicio_Periodo


            ' DateSerial rolls over out-of-range months: month 13 gives January 1 of the next
            ' year, which the checks below pull back to December 31, and month 0 lands in the
            ' prior year and becomes January 1.
            Dim dt As Date = DateSerial(iAnoEmpresa, AP_Ejercicio_Periodo, 1)
            If dt < dtPeriodo.MinDate Then
                dt = dtPeriodo.MinDate
            End If
            If dt > dtPeriodo.MaxDate Then
                dt = dtPeriodo.MaxDate
            End If

            dtPeriodo.Value = dt

            ' Returns directly, skipping the exit label, so boEnProceso stays True; in this case
            ' the form closes.
            If pfrCC_DataSet2(dsEMA_CC, "") Then Return True

            pfaCB_Periodo(cbPeriodo, iAnoEmpresa, If(AP_Cierre_Ejercicio, 99, 3))
            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo

            boCB_Periodo = If(pfrEM_Config("Lib_May") = "N", False, True)

        End If

        ' Combo mode drives iPeriodo and the picker; picker mode copies iPeriodo into the combo.
        If boCB_Periodo Then

            ' The combo value 199 maps to period 13, shown in the picker as December 31.
            If iCB_Periodo = 199 Then
                iPeriodo = 13
                dtPeriodo.Value = New Date(AP_Ejercicio, 12, 31)
            Else
                iPeriodo = iCB_Periodo
                ' Setting the picker raises ValueChanged, which boEnProceso turns into a no-op.
                dtPeriodo.Value = New Date(AP_Ejercicio, iPeriodo, 1)
            End If
        Else
            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo

        End If

        Call pfrEF_GeneraMovPeriodo(iPeriodo)


        dsBase = New DataSet
        dsResult = New DataSet

        dtMovC = New DataTable("CCA")

        acAnalítica = New ArrayList
        acCC = New ArrayList

        ' Reads the period's movements into table "Poliza" of dsBase; a True result aborts the
        ' load.
        If pfrPolMovCC_AnalisisInd_DataSet(dsBase, 0, "Poliza.Periodo = " & iPeriodo, True, True, True, False, acAnalítica, acCC, 0, iPeriodo, True) Then GoTo L_subCargarDatos_Exit

        iCantCtas = dsBase.Tables("Poliza").Rows.Count

        ' Hidden during the rebuild and shown again once the columns are configured.
        grdEF.Visible = False

        ' Clears the old table and the grid's columns so the new binding generates fresh columns,
        ' which the column loop further down then configures.
        If Not grdEF.DataSource Is Nothing Then
            grdEF.DataSource.Clear()
            grdEF.Columns.Clear()
        End If

        Dim TDebe As Double = 0
        Dim THaber As Double = 0
        Dim Tot_Debe As Double = 0
        Dim Tot_Haber As Double = 0

        ' TipoMov is the only typed column and tags each row: 0 movement, 1 account opening, 2
        ' account total, 3 group opening, 4 group total, and -1, -2, -3 blank spacer rows.
        dCol = New DataColumn("TipoMov")
        dCol.DataType = System.Type.GetType("System.Int32")
        dtMovC.Columns.Add(dCol)

        ' Every source column becomes a String, so amounts and dates are stored already formatted
        ' and the grid's numeric and date formats leave them as they are.
        For Each oColumna In dsBase.Tables("Poliza").Columns
            dCol = New DataColumn(oColumna.ColumnName)
            dCol.DataType = System.Type.GetType("System.String")
            dtMovC.Columns.Add(dCol)
        Next

        dCol = New DataColumn("Saldo")
        dCol.DataType = System.Type.GetType("System.String")
        dtMovC.Columns.Add(dCol)

        Dim dtaSaldoIni As OleDb.OleDbDataAdapter
        dtaSaldoIni = New OleDb.OleDbDataAdapter
        dsCata_Saldo = New DataSet

        ' Loads the catalogue balances for the period; accounts and groups are both looked up here
        ' by IdCta.
        Call pfrCC_Saldo_NomCta_DataSet(dtaSaldoIni, dsCata_Saldo, "Catalogo_Saldo.Periodo = " & iPeriodo)

        Capital = 0

        ' -1 means no account or group has been seen yet, so the first row writes no closing
        ' totals.
        IdAsientoDe = -1
        IdSubCtaDe = -1
        NatMan = 1

        ' Breaks are found only by comparing each row with the one before, so rows must come
        ' contiguous by IdSubCtaDe and, within it, by IdCta; an account repeated later gets a
        ' second header and its balance restarts.
        For I = 0 To iCantCtas - 1

            drMov = dsBase.Tables("Poliza").Rows(I)

            ' On a new account the previous account is closed first, then a new group is opened if
            ' IdSubCtaDe also changed, then the new account's opening row is written.
            If IdAsientoDe <> drMov("IdCta") Then

                drMovC = dtMovC.NewRow

                ' Account total holds debits, credits and the final running balance, followed by a
                ' -1 spacer.
                If IdAsientoDe <> -1 Then

                    For Each dCol In dtMovC.Columns()

                        Select Case dCol.ColumnName
                            Case "TipoMov"
                                drMovC(dCol.ColumnName) = 2
                            Case "TDebe"
                                drMovC(dCol.ColumnName) = pffNum(TDebe, "MilesF2", 0)
                            Case "THaber"
                                drMovC(dCol.ColumnName) = pffNum(THaber, "MilesF2", 0)
                            Case "Saldo"
                                drMovC(dCol.ColumnName) = pffNum(Capital, "MilesF2", 0)
                            Case sCampoDesc
                                drMovC(dCol.ColumnName) = "Suma  "
                            Case Else
                                drMovC(dCol.ColumnName) = ""
                        End Select

                    Next

                    dtMovC.Rows.Add(drMovC)

                    Capital = 0

                    drMovC = dtMovC.NewRow

                    For Each dCol In dsBase.Tables("Poliza").Columns
                        drMovC(dCol.ColumnName) = ""
                    Next

                    drMovC("TipoMov") = -1
                    drMovC("Saldo") = ""
                    dtMovC.Rows.Add(drMovC)

                End If


                ' On a new group the previous group's totals and a -3 spacer are written, so
                ' between groups the order is account total, -1, group total, -3, group header,
                ' -2.
                If IdSubCtaDe <> drMov("IdSubCtaDe") Then

                    If Not IdSubCtaDe = -1 Then

                        drMovC = dtMovC.NewRow

                        For Each dCol In dtMovC.Columns()

                            Select Case dCol.ColumnName
                                Case "TipoMov"
                                    drMovC(dCol.ColumnName) = 4
                                Case "TDebe"
                                    drMovC(dCol.ColumnName) = pffNum(SubTDebe, "MilesF2", 0)
                                Case "THaber"
                                    drMovC(dCol.ColumnName) = pffNum(SubTHaber, "MilesF2", 0)
                                Case "Saldo"
                                    drMovC(dCol.ColumnName) = pffNum(SubSaldo, "MilesF2", 0)
                                Case sCampoDesc
                                    drMovC(dCol.ColumnName) = "SUMA  "
                                Case Else
                                    drMovC(dCol.ColumnName) = ""
                            End Select

                        Next

                        dtMovC.Rows.Add(drMovC)

                        drMovC = dtMovC.NewRow

                        For Each dCol In dsBase.Tables("Poliza").Columns
                            drMovC(dCol.ColumnName) = ""
                        Next

                        drMovC("TipoMov") = -3
                        drMovC("Saldo") = ""
                        dtMovC.Rows.Add(drMovC)

                    End If

                    SubSaldo = 0
                    SubTDebe = 0
                    SubTHaber = 0

                    IdSubCtaDe = drMov("IdSubCtaDe")

                    SubCC_NumCta = "-"
                    SubNomCta = "-"

                    drMovC = dtMovC.NewRow

                    ' The group is looked up as an account by its IdSubCtaDe; with no match its
                    ' number and name show as "-" and SubSaldo starts at 0.
                    drCta = dsCata_Saldo.Tables("Catalogo_Saldo").Select("IdCta = " & drMov("IdSubCtaDe")).FirstOrDefault()
                    If Not drCta Is Nothing Then
                        SubSaldo = drCta("Saldo_Inicial")
                        SubCC_NumCta = drCta("CC_NumCta")
                        SubNomCta = drCta("NomCta")
                    End If

                    ' Group header puts the number in the FechaPoliza column and the name in
                    ' Poliza, with the label in upper case.
                    For Each dCol In dtMovC.Columns()

                        Select Case dCol.ColumnName
                            Case "FechaPoliza"
                                drMovC(dCol.ColumnName) = SubCC_NumCta
                            Case "Poliza"
                                drMovC(dCol.ColumnName) = SubNomCta
                            Case "TipoMov"
                                drMovC(dCol.ColumnName) = 3
                            Case "Saldo"
                                drMovC(dCol.ColumnName) = pffNum(SubSaldo, "MilesF2", 0)

                            Case sCampoDesc
                                drMovC(dCol.ColumnName) = UCase("Saldo Inicial")
                            Case Else
                                drMovC(dCol.ColumnName) = ""
                        End Select
                    Next

                    dtMovC.Rows.Add(drMovC)

                    drMovC = dtMovC.NewRow

                    For Each dCol In dsBase.Tables("Poliza").Columns
                        drMovC(dCol.ColumnName) = ""
                    Next

                    drMovC("TipoMov") = -2
                    drMovC("Saldo") = ""
                    dtMovC.Rows.Add(drMovC)

                End If

                IdAsientoDe = drMov("IdCta")


                drMovC = dtMovC.NewRow

                drCta = dsCata_Saldo.Tables("Catalogo_Saldo").Select("IdCta = " & drMov("IdCta")).FirstOrDefault()
                ' With no catalogue row, the account opens at zero and uses debit-minus-credit
                ' arithmetic.
                If drCta Is Nothing Then
                    Capital = 0
                    NatMan = 1

                    CC_NumCta = "-"
                    NomCta = "-"

                Else
                    Capital = drCta("Saldo_Inicial")
                    NatMan = drCta("Naturaleza_Manejo")

                    CC_NumCta = drCta("CC_NumCta")
                    NomCta = drCta("NomCta")

                End If

                For Each dCol In dtMovC.Columns()

                    Select Case dCol.ColumnName
                        Case "FechaPoliza"
                            ' Three leading spaces indent the account under its group header.
                            drMovC(dCol.ColumnName) = "   " & CC_NumCta
                        Case "Poliza"
                            drMovC(dCol.ColumnName) = "   " & NomCta
                        Case "TipoMov"
                            drMovC(dCol.ColumnName) = 1
                        Case "Saldo"
                            drMovC(dCol.ColumnName) = pffNum(Capital, "MilesF2", 0)
                        Case sCampoDesc
                            drMovC(dCol.ColumnName) = "Saldo Inicial"
                        Case Else
                            drMovC(dCol.ColumnName) = ""
                    End Select
                Next

                dtMovC.Rows.Add(drMovC)

                ' Account sums restart per account, while group sums keep running.
                TDebe = 0
                THaber = 0

                drMovC = dtMovC.NewRow

            End If

            drMovC = dtMovC.NewRow

            ' Copies the movement's fields as text: amounts through pffNum, the date through
            ' pffFecha, the rest as they are.
            For Each dCol In dsBase.Tables("Poliza").Columns
                Select Case dCol.ColumnName
                    Case "TDebe", "THaber"
                        drMovC(dCol.ColumnName) = pffNum(drMov(dCol.ColumnName), "MilesF2", 0)
                    Case "FechaPoliza"
                        drMovC(dCol.ColumnName) = pffFecha(drMov(dCol.ColumnName), "FC", True)
                    Case Else
                        drMovC(dCol.ColumnName) = drMov(dCol.ColumnName)
                End Select
            Next

            ' NatMan 1 adds debits minus credits, and any other value adds credits minus debits.
            ' E.g. an opening of 100 with Debe 50 and Haber 20 gives 130 under 1 and 70 otherwise.
            ' The group balance uses each account's own NatMan.
            If NatMan = 1 Then
                Capital += (drMov("TDebe") - drMov("THaber"))
                SubSaldo += (drMov("TDebe") - drMov("THaber"))
            Else
                Capital += (drMov("THaber") - drMov("TDebe"))
                SubSaldo += (drMov("THaber") - drMov("TDebe"))
            End If

            drMovC("TipoMov") = 0
            ' Saldo holds the running balance after this movement, so an account's last movement
            ' matches its total row.
            drMovC("Saldo") = pffNum(Capital, "MilesF2", 0)

            dtMovC.Rows.Add(drMovC)

            TDebe += drMov("TDebe")
            THaber += drMov("THaber")

            Tot_Debe += drMov("TDebe")
            Tot_Haber += drMov("THaber")

            SubTDebe += drMov("TDebe")
            SubTHaber += drMov("THaber")

            drMovC = dtMovC.NewRow

        Next

        ' After the last row the final account and group are closed, with a -2 spacer between
        ' them, so the list ends account total, -2, group total. With no movements nothing is
        ' added and an empty table is bound.
        If Not IdAsientoDe = -1 Then

            drMovC = dtMovC.NewRow


            For Each dCol In dtMovC.Columns()
                Select Case dCol.ColumnName
                    Case "TipoMov"
                        drMovC(dCol.ColumnName) = 2
                    Case "TDebe"
                        drMovC(dCol.ColumnName) = pffNum(TDebe, "MilesF2", 0)
                    Case "THaber"
                        drMovC(dCol.ColumnName) = pffNum(THaber, "MilesF2", 0)
                    Case "Saldo"
                        drMovC(dCol.ColumnName) = pffNum(Capital, "MilesF2", 0)
                    Case sCampoDesc
                        drMovC(dCol.ColumnName) = "Suma  "
                    Case Else
                        drMovC(dCol.ColumnName) = ""
                End Select

            Next

            dtMovC.Rows.Add(drMovC)

            If Not IdSubCtaDe = -1 Then

                drMovC = dtMovC.NewRow

                For Each dCol In dsBase.Tables("Poliza").Columns
                    drMovC(dCol.ColumnName) = ""
                Next

                drMovC("TipoMov") = -2
                drMovC("Saldo") = ""
                dtMovC.Rows.Add(drMovC)


                drMovC = dtMovC.NewRow

                For Each dCol In dtMovC.Columns()


                    Select Case dCol.ColumnName
                        Case "TipoMov"
                            drMovC(dCol.ColumnName) = 4
                        Case "TDebe"
                            drMovC(dCol.ColumnName) = pffNum(SubTDebe, "MilesF2", 0)
                        Case "THaber"
                            drMovC(dCol.ColumnName) = pffNum(SubTHaber, "MilesF2", 0)
                        Case "Saldo"
                            drMovC(dCol.ColumnName) = pffNum(SubSaldo, "MilesF2", 0)
                        Case sCampoDesc
                            drMovC(dCol.ColumnName) = "SUMA  "
                        Case Else
                            drMovC(dCol.ColumnName) = ""
                    End Select


                Next

                dtMovC.Rows.Add(drMovC)

            End If

        End If


        dsResult.Tables.Add(dtMovC)

        grdEF.DataSource = dsResult.Tables("CCA")

        ' Hides the totals panel for this report.
        panPol_Totales.Visible = False


        grdEF.DefaultCellStyle.NullValue = "-"

        grdEF.AllowUserToAddRows = False
        grdEF.AllowUserToDeleteRows = False

        ' Users may reorder and resize columns; CellFormatting works by column index, which
        ' reordering leaves unchanged.
        grdEF.AllowUserToOrderColumns = True

        grdEF.ReadOnly = True
        grdEF.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdEF.MultiSelect = False
        grdEF.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None

        grdEF.AllowUserToResizeColumns = True
        grdEF.AllowUserToResizeRows = False

        grdEF.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty ''La siguiente linea evita que al seleccionar la fila se ponga azul el angosto del indicador de renglon

        grdEF.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEF.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEF.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdEF.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

        ' Configures each generated column by name; the IDs and TipoMov are hidden, but
        ' CellFormatting can still read their values.
        For I = 0 To grdEF.ColumnCount - 1
            Select Case grdEF.Columns.Item(I).Name
                Case "IdCta", "IdPoliza", "IdMovPoliza", "TipoMov", "IdSubCtaDe"

                    grdEF.Columns.Item(I).Width = grdEF.Columns.Item(I).MinimumWidth
                    ' Errors from hiding a column are ignored, then the function's error handler
                    ' is restored.
                    On Error Resume Next
                    grdEF.Columns.Item(I).Visible = False
                    On Error GoTo L_subCargarDatos_Err

                Case "FechaPoliza"

                    grdEF.Columns.Item(I).Width = 120
                    grdEF.Columns.Item(I).HeaderText = "Fecha Póliza"
                    grdEF.Columns.Item(I).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    grdEF.Columns.Item(I).DefaultCellStyle.Format = "dd-MMM-yyyy"

                Case "Poliza"

                    grdEF.Columns.Item(I).Width = 280
                    grdEF.Columns.Item(I).HeaderText = "Póliza"
                    grdEF.Columns.Item(I).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                Case "Referencia"

                    grdEF.Columns.Item(I).Width = 200
                    grdEF.Columns.Item(I).HeaderText = "Referencia del Movimiento"
                    grdEF.Columns.Item(I).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                    grdEF.Columns.Item(I).DefaultCellStyle.Format = "dd-MMM-yyyy"

                Case "Debe", "Haber", "Saldo"

                    grdEF.Columns.Item(I).Width = 90
                    grdEF.Columns.Item(I).DefaultCellStyle.Format = "#,##0.00"
                    grdEF.Columns.Item(I).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                Case "TDebe"

                    grdEF.Columns.Item(I).Width = 90
                    grdEF.Columns.Item(I).HeaderText = "Cargos"
                    grdEF.Columns.Item(I).DefaultCellStyle.Format = "#,##0.00"
                    grdEF.Columns.Item(I).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                Case "THaber"

                    grdEF.Columns.Item(I).Width = 90
                    grdEF.Columns.Item(I).HeaderText = "Abonos"
                    grdEF.Columns.Item(I).DefaultCellStyle.Format = "#,##0.00"
                    grdEF.Columns.Item(I).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                Case Else
                    Beep()

            End Select

        Next

        grdEF.Visible = True

        'Mover el foco al 1er. renglon.
        grdEF.Select()

        ' Shows the number of movement rows read, not the number of grid rows.
        txTotCtas.Text = iCantCtas

        ' Updates the navigation buttons and which period control is visible.
        subVerificarEstado()

        boEnProceso = False

        Return False


' Reports the error number and description, then leaves through the exit so the caller receives
' True.
L_subCargarDatos_Err:
        MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbCrLf & _
               "Error # " & Err().Number & "; " & Err().Description, _
               MsgBoxStyle.Critical, Me.Text)

        Resume L_subCargarDatos_Exit

L_subCargarDatos_Exit:
        ' Lets the change handlers work again after an abort or error.
        boEnProceso = False

        Return True

    End Function

    ''' <summary>
    ''' Enables the navigation buttons from the current row and shows the period control of the
    ''' active mode.
    ''' </summary>
    Private Sub subVerificarEstado()

        ' Errors are skipped: with no current row iRen stays 0, so with an empty grid all four
        ' buttons end up disabled.
        On Error Resume Next

        Dim iRen As Integer

        iRen = grdEF.CurrentRow.Index

        ' E.g. row 0 of 10 disables first and previous and enables next and last.
        cmdMov_Primero.Enabled = (iRen > 0)
        cmdMov_Anterior.Enabled = (iRen > 0)
        cmdMov_Siguiente.Enabled = (iRen < grdEF.Rows.Count - 1)
        cmdMov_Ultimo.Enabled = (iRen < grdEF.Rows.Count - 1)

        cbPeriodo.Visible = boCB_Periodo
        dtPeriodo.Visible = (boCB_Periodo = False)


    End Sub

    ''' <summary>
    ''' Only flags a refresh; the reload runs at the next focus on the form, grid, picker or combo,
    ''' or at a grid selection change.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub

End Class

' Shows the ledger movements of one account over a month or a range of months in a grid,
' optionally with opening balances, running balances and per-account sums. Almost every handler
' ends in subCargarDatos, which checks and recalculates balances, works out the month range,
' queries the movements, builds the table shown in grdEF and formats its columns. The boEnProceso
' flag blocks reloads while a load or a programmatic control change is running. boPendiente, set
' through subActualiza, defers a reload until the next focus or selection event. Load does the
' first load; if that load fails, boCerrarForm makes VisibleChanged close the form, and Closing
' saves the user's choices.
Imports System.Data.OleDb
Imports System.Text

Public Class frmEF_AnalisisIndCtas
   ''' <summary>
   ''' Set by Load when the first subCargarDatos call returns True (failure); VisibleChanged then
   ''' closes the form instead of laying it out.
   ''' </summary>
   Private boCerrarForm As Boolean
   ''' <summary>
   ''' Row count of the "Poliza" query table from the last load; it bounds the row-building loops
   ''' and is shown in txTotCtas.
   ''' </summary>
   Private iCantCtas As Integer
   ''' <summary>
   ''' Starts True so that events raised while the form is set up and during the first load are
   ''' ignored; subCargarDatos sets it True on entry and False on every exit.
   ''' </summary>
   Private boEnProceso As Boolean = True
   ''' <summary>
   ''' Account catalog filled by pfrCC_DataSet2; its "Catalogo_Cuentas" table is the data source of
   ''' both account combos, so a combo index is read as a row index of that table.
   ''' </summary>
   Private dsEMA_CC As DataSet
   ''' <summary>
   ''' First month of the range shown; it is also the month compared against dtPeriodo in date mode.
   ''' </summary>
   Private iPeriodo As Integer = 0
   ''' <summary>
   ''' Id of the account being analysed, taken from column 0 of a catalog row; 0 means none has been
   ''' chosen.
   ''' </summary>
   Private IdCtaAct As Long = 0
   ''' <summary>
   ''' Last grouping mode taken from cbMostrar, kept so a reselect of the same entry does not
   ''' reload.
   ''' </summary>
   Private iMostrar As Integer = 0
   ''' <summary>
   ''' Passed to pfrCC_SubCuentas for non-postable accounts and then used to name the subaccount
   ''' column in the filter; on close, when above zero, it names the config key that is reset.
   ''' </summary>
   Private IdSubCtaNum As Long = 0
   ''' <summary>
   ''' Reload request raised by subActualiza; cleared by subCargarDatos only after the balance
   ''' checks pass.
   ''' </summary>
   Private boPendiente As Boolean = False
   ''' <summary>
   ''' Name of the grid column that carries the "Saldo Inicial de" and "SUMA" labels; subCargarDatos
   ''' picks it per grouping mode and CellFormatting uses it to style those rows.
   ''' </summary>
   Private sCampoDesc As String = "NomCta"
   ''' <summary>
   ''' True shows the cbPeriodo code list, False shows the dtPeriodo month picker; saved under
   ''' "Anal_Ind".
   ''' </summary>
   Private boCB_Periodo As Boolean = False
   ''' <summary>
   ''' Coded period value selected in cbPeriodo; subCargarDatos turns it into a month range.
   ''' </summary>
   Private iCB_Periodo As Integer = 0
   ''' <summary>
   ''' Bold version of the grid font, created on the first CellFormatting call and reused for every
   ''' cell after that.
   ''' </summary>
   Private fntNegrita As Font

   ''' <summary>
   ''' Does not reload at once; it only marks a reload as pending. The reload then runs on the next
   ''' focus of the form, grid, combos or date picker, or on a grid selection change.
   ''' </summary>
   Public Sub subActualiza()
      boPendiente = True
   End Sub

   ''' <summary>
   ''' Runs a pending reload, then finds the label that belongs to the combo and passes it to
   ''' pfcTx_Foco with "Az2". LostFocus finds the label the same way and passes "Neg".
   ''' </summary>
   Private Sub cb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCC_Nom.GotFocus, cbCC_Num.GotFocus, cbMostrar.GotFocus, cbPeriodo.GotFocus
      If boPendiente Then
         subCargarDatos(False)
      End If
      Dim cb As ComboBox = sender
      ' Label name is "lb" plus the combo name from its third character, e.g. "cbPeriodo" gives
      ' "lbPeriodo".
      Dim cbLabel As String = "lb" & Mid(cb.Name, 3)
      ' The name combo has no label of its own and shares the number combo's label.
      If cb.Name = cbCC_Nom.Name Then
         cbLabel = lbCC_Num.Name
      End If
      ' A trailing "1" or "2" is dropped so that numbered sibling controls resolve to one shared
      ' label.
      If Mid(cbLabel, cbLabel.Length) = "1" Or Mid(cbLabel, cbLabel.Length) = "2" Then
         cbLabel = Mid(cbLabel, 1, cbLabel.Length - 1)
      End If
      ' The lookup is by key in the combo's own parent container, so the label must sit in the
      ' same container.
      Dim lb As Label = cb.Parent.Controls(cbLabel)
      pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
   End Sub

   ''' <summary>
   ''' Enter moves focus to the next control and Shift+Enter to the previous one. The key is then
   ''' marked handled and suppressed so the combo does not act on it.
   ''' </summary>
   Private Sub cb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbCC_Nom.KeyDown, cbCC_Num.KeyDown, cbMostrar.KeyDown, cbPeriodo.KeyDown
      If e.KeyCode = Keys.Enter Then
         ' KeyCode is already known to be Enter here, so this is True only when Shift is the
         ' modifier.
         Dim boShift As Boolean = e.KeyCode = Keys.Enter And e.Modifiers = Keys.Shift
         If ActiveControl.GetType() Is GetType(ComboBox) Then
            Dim cb As Control = CType(ActiveControl, ComboBox)
            SelectNextControl(cb, Not boShift, True, True, True)
         End If
         e.Handled = True
         e.SuppressKeyPress = True
      End If
   End Sub

   ''' <summary>
   ''' Mirror of cb_GotFocus without the reload: it resolves the same label and passes it to
   ''' pfcTx_Foco with "Neg".
   ''' </summary>
   Private Sub cb_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCC_Nom.LostFocus, cbCC_Num.LostFocus, cbMostrar.LostFocus, cbPeriodo.LostFocus
      Dim cb As ComboBox = sender
      Dim cbLabel As String = "lb" & Mid(cb.Name, 3)
      If cb.Name = cbCC_Nom.Name Then
         cbLabel = lbCC_Num.Name
      End If
      If Mid(cbLabel, cbLabel.Length) = "1" Or Mid(cbLabel, cbLabel.Length) = "2" Then
         cbLabel = Mid(cbLabel, 1, cbLabel.Length - 1)
      End If
      Dim lb As Label = cb.Parent.Controls(cbLabel)
      pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
   End Sub

   ''' <summary>
   ''' Ignored while a load is running, because subCargarDatos sets DataSource, SelectedIndex and
   ''' SelectedValue itself. Each branch reloads only when its stored value really changes.
   ''' </summary>
   Private Sub cb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCC_Num.SelectedIndexChanged, cbCC_Nom.SelectedIndexChanged, cbMostrar.SelectedIndexChanged, cbPeriodo.SelectedIndexChanged
      If boEnProceso Then Exit Sub
      Dim cb As ComboBox = sender
      If cb.Items.Count < 0 Then Exit Sub
      If cb.SelectedIndex < 0 Then Exit Sub
      Dim iValor As Integer = cb.SelectedIndex
      If iValor < 0 Then Exit Sub
      ' The grouping mode index is later passed to the query helpers through
      ' cbMostrar.SelectedIndex.
      If cb.Name = cbMostrar.Name Then
         If iMostrar = iValor Then Exit Sub
         iMostrar = iValor
         Call subCargarDatos(False)
      ElseIf cb.Name = cbPeriodo.Name Then
         ' The period combo is compared by SelectedValue, the period code, not by its list
         ' position.
         If iCB_Periodo <> cbPeriodo.SelectedValue Then
            iCB_Periodo = cbPeriodo.SelectedValue
            Call subCargarDatos(False)
         End If
      Else
         ' Both account combos list the rows of Catalogo_Cuentas, so the selected index picks the
         ' catalog row, and column 0 of that row is the account id.
         If IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(iValor).Item(0) Then Exit Sub
         IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(iValor).Item(0)
         Call subCargarDatos(False)
      End If
   End Sub

   ''' <summary>
   ''' Acts only when the typed text matches no list item, i.e. SelectedIndex is below 0.
   ''' </summary>
   Private Sub cb_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cbCC_Num.Validating, cbCC_Nom.Validating
      If boEnProceso Then Exit Sub
      Dim cb As ComboBox = sender
      If cb.SelectedIndex >= 0 Then Exit Sub
      If cb.Items.Count < 0 Then Exit Sub
      Dim sNombre As String = cb.Text
      Dim posc As Integer = 0
      ' When no account has been chosen yet, the text is accepted and only a console line is
      ' written.
      If IdCtaAct = 0 Then
         Console.WriteLine(String.Format("{0} IdCuenta = 0", Text))
         Exit Sub
      End If
      ' Empty text: the current account's number is reselected in cbCC_Num (prefix match, first
      ' item if not found).
      If sNombre = "" Then
         Dim drFila As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(IdCtaAct)
         posc = cbCC_Num.FindString(drFila.Item("NumCta"))
         If posc < 0 Then
            posc = 0
         End If
         cbCC_Num.SelectedIndex = posc

      End If
      ' Empty text also cancels validation, so focus stays on the combo.
      If sNombre = "" Then
         e.Cancel = True
      Else
         ' An exact text match selects that item, and the grid reloads when it names a different
         ' account.
         posc = cb.FindStringExact(sNombre)
         If posc >= 0 Then
            cb.SelectedIndex = posc
            If IdCtaAct <> dsEMA_CC.Tables("Catalogo_Cuentas").Rows(posc).Item(0) Then
               IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(posc).Item(0)
               Call subCargarDatos(False)
            End If
         Else

            ' In the name combo, unmatched text is left as it is and validation passes.
            If cb.Name <> cbCC_Num.Name Then
               Exit Sub
            End If
            ' The typed number is converted by pfrEMA_CCF and searched exactly. The flag is raised
            ' around setting Text and SelectedIndex so SelectedIndexChanged does not start a
            ' second load next to the explicit one.
            Dim sNum As String = pfrEMA_CCF(sNombre, False, False, False, False)
            posc = cb.FindStringExact(sNum)
            If posc >= 0 Then
               boEnProceso = True
               cb.Text = sNum
               cb.SelectedIndex = posc
               If IdCtaAct <> dsEMA_CC.Tables("Catalogo_Cuentas").Rows(posc).Item(0) Then
                  IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(posc).Item(0)
                  Call subCargarDatos(False)
               End If
               boEnProceso = False
            Else
               ' No account with that number: a message is shown and validation is cancelled so
               ' focus stays.
               MsgBox("No se puede localizar la cuenta: " & sNum, MsgBoxStyle.Critical, Text)
               e.Cancel = True
            End If
         End If

      End If
   End Sub

   ''' <summary>
   ''' Toggling date ordering reloads the grid unless a load is running.
   ''' </summary>
   Private Sub chkOrdenarFecha_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOrdenarFecha.CheckedChanged
      If boEnProceso Then Exit Sub
      Call subCargarDatos(False)
   End Sub


   ''' <summary>
   ''' Toggling balance mode reloads the grid; the presentation table, the totals panel and the
   ''' formatting all depend on chkSaldos.
   ''' </summary>
   Private Sub chkSaldos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSaldos.CheckedChanged
      If boEnProceso Then Exit Sub
      Call subCargarDatos(False)
   End Sub

   ''' <summary>
   ''' Switches between the period-code combo and the month picker. It reloads only when their
   ''' periods disagree, then subVerificarEstado swaps which control is visible.
   ''' </summary>
   Private Sub cmdCambioFecha_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCambioFecha.Click
      boCB_Periodo = Not boCB_Periodo
      If iPeriodo <> iCB_Periodo Then
         Call subCargarDatos(False)
      End If
      subVerificarEstado()
   End Sub

   ''' <summary>
   ''' Passes the grid to pfcEX_Excel with four title lines: the form text, the account label with
   ''' number and name, the period label with the text of whichever period control is active, and an
   ''' empty fourth line.
   ''' </summary>
   Private Sub cmdExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExcel.Click
      Dim sCuenta As String = lbCC_Num.Text & " " & cbCC_Num.Text & "  " & cbCC_Nom.Text
      Dim sPeriodoFecha As String = lbPeriodo.Text & " " & If(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text)
      Dim sTitulo4 As String = ""
      Call pfcEX_Excel({Text, sCuenta, sPeriodoFecha, sTitulo4}, grdEF, New String() {}, 0L, "", False, True, True)
   End Sub

   ''' <summary>
   ''' Handles Click rather than CheckedChanged, so the Checked value that subCargarDatos forces in
   ''' code does not start a reload from here.
   ''' </summary>
   Private Sub chkMostarNomCtas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMostarNomCtas.Click
      If boEnProceso Then Exit Sub
      Call subCargarDatos(False)
   End Sub

   ''' <summary>
   ''' The grid is single-select by full row. The loop finds the selected row and selects the one
   ''' above it, keeping the current column.
   ''' </summary>
   Private Sub cmdMov_Anterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMov_Anterior.Click
      If grdEF.Rows.Count < 1 Then Exit Sub
      ' Already on the first row: nothing to move to.
      If grdEF.Rows(0).Selected Then
         Exit Sub
      End If
      Dim numcol As Integer = grdEF.CurrentCell.ColumnIndex
      For i As Integer = 1 To grdEF.Rows.Count - 1 Step 1
         If grdEF.Rows(i).Selected Then
            grdEF.Rows(i - 1).Selected = True
            grdEF.CurrentCell = grdEF(numcol, i - 1)
            Exit For
         End If
      Next
      Call subVerificarEstado()
   End Sub

   ''' <summary>
   ''' Selects row 0 in the current column unless it is already selected, then refreshes the
   ''' navigation buttons.
   ''' </summary>
   Private Sub cmdMov_Primero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMov_Primero.Click
      If grdEF.Rows.Count < 1 Then Exit Sub
      If grdEF.Rows(0).Selected Then
         Exit Sub
      End If
      Dim numcol As Integer = grdEF.CurrentCell.ColumnIndex
      grdEF.Rows(0).Selected = True
      grdEF.CurrentCell = grdEF(numcol, 0)
      Call subVerificarEstado()
   End Sub

   ''' <summary>
   ''' Moves the selection one row down, keeping the current column; it stops when the last row is
   ''' already selected.
   ''' </summary>
   Private Sub cmdMov_Siguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMov_Siguiente.Click
      If grdEF.Rows.Count < 1 Then Exit Sub
      Dim ult As Integer = grdEF.Rows.Count - 1
      Dim numcol As Integer = grdEF.CurrentCell.ColumnIndex
      If grdEF.Rows(ult).Selected = True Then
         Exit Sub
      End If
      ' The scan stops at Count - 2 so that i + 1 is always a valid row.
      For i As Integer = 0 To grdEF.Rows.Count - 2 Step 1
         If grdEF.Rows(i).Selected Then
            grdEF.Rows(i + 1).Selected = True
            grdEF.CurrentCell = grdEF(numcol, i + 1)
            Exit For
         End If
      Next
      Call subVerificarEstado()
   End Sub

   ''' <summary>
   ''' Selects the last row in the current column and refreshes the navigation buttons.
   ''' </summary>
   Private Sub cmdMov_Ultimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMov_Ultimo.Click
      If grdEF.Rows.Count < 1 Then Exit Sub
      Dim ult As Integer = grdEF.Rows.Count - 1
      Dim numcol As Integer = grdEF.CurrentCell.ColumnIndex
      grdEF.Rows(ult).Selected = True
      grdEF.CurrentCell = grdEF(numcol, ult)
      Call subVerificarEstado()
   End Sub

   ''' <summary>
   ''' Reloads the grid with the current account, period and options.
   ''' </summary>
   Private Sub cmdPDF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPDF.Click
      Call subCargarDatos(False)
   End Sub

   Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
      Me.Close()
   End Sub

   ''' <summary>
   ''' Same as the combo version: runs a pending reload, then styles the label "lb" plus the picker
   ''' name from its third character.
   ''' </summary>
   Private Sub dtPeriodo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.GotFocus
      If boPendiente Then
         Call subCargarDatos(False)
      End If
      Dim dt As DateTimePicker = sender
      Dim dtLabel As String = "lb" & Mid(dt.Name, 3)
      Dim lb As Label = dt.Parent.Controls(dtLabel)
      pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
   End Sub

   ''' <summary>
   ''' Enter and Shift+Enter move focus forward and back from the picker, and the key is suppressed.
   ''' </summary>
   Private Sub dtPeriodo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtPeriodo.KeyDown
      If e.KeyCode = Keys.Enter Then
         Dim boShift As Boolean = e.KeyCode = Keys.Enter And e.Modifiers = Keys.Shift
         SelectNextControl(CType(ActiveControl, DateTimePicker), Not boShift, True, True, True)
         e.Handled = True
         e.SuppressKeyPress = True
      End If
   End Sub

   ''' <summary>
   ''' Resolves the same label as on GotFocus and passes it to pfcTx_Foco with "Neg".
   ''' </summary>
   Private Sub dtPeriodo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.LostFocus
      Dim dt As DateTimePicker = sender
      Dim dtLabel As String = "lb" & Mid(dt.Name, 3)
      Dim lb As Label = dt.Parent.Controls(dtLabel)
      pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
   End Sub

   ''' <summary>
   ''' Only the month matters. Moving from 5 March to 20 March keeps iPeriodo at 3 and does not
   ''' reload; moving to 1 April sets it to 4 and reloads.
   ''' </summary>
   Private Sub dtSelect_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.ValueChanged
      If boEnProceso Then Exit Sub
      If dtPeriodo.Value.Month = iPeriodo Then
         Exit Sub
      End If
      iPeriodo = dtPeriodo.Value.Month
      Call subCargarDatos(False)
   End Sub

   ''' <summary>
   ''' Saves the user's choices when the form closes: balance mode as "SAL" or "NO" and period mode
   ''' as "S" or "N". It also clears the menu check mark. When a subaccount number was used, e.g. 3,
   ''' the key "CC_SubCta3" is set to "0".
   ''' </summary>
   Private Sub frm_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closing
      If IdSubCtaNum > 0 Then
         pfrEM_Config_Guardar("CC_SubCta" & Format(IdSubCtaNum, "0"), "0")
      End If
      pfrEM_Config_Guardar("AnIndCta", If(chkSaldos.Checked, "SAL", "NO"))
      frmAP_Menu.tsmi_EF_AnalisisIndCtas.Checked = False
      pfrEM_Config_Guardar("Anal_Ind", If(boCB_Periodo, "S", "N"))
   End Sub

   Private Sub frm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
      If boPendiente Then
         Call subCargarDatos(False)
      End If
   End Sub

   ''' <summary>
   ''' The flag stays raised while the saved balance option is applied, so chkSaldos_CheckedChanged
   ''' does not reload before the first full load.
   ''' </summary>
   Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      boEnProceso = True
      If pfrEM_Config("AnIndCta") = "SAL" Then
         chkSaldos.Checked = True
      End If
      boCerrarForm = False
      ' A failed first load only sets boCerrarForm; the close itself happens in VisibleChanged.
      If subCargarDatos(True) Then
         boCerrarForm = True
      Else
         frmAP_Menu.tsmi_EF_AnalisisIndCtas.Checked = True
         Dim alto As Long = frmAP_Menu.Height
         Dim ancho As Long = frmAP_Menu.Width
         ' The form is sized to 80% of the menu form and placed at its top-left corner, e.g. a
         ' menu 1000 high gives a height of 800.
         Me.Height = alto * 0.8
         Me.Width = ancho * 0.8
         Me.Top = 0
         Me.Left = 0
         ' Events are enabled only after a successful first load.
         boEnProceso = False
      End If
   End Sub

   ''' <summary>
   ''' The grid fills Panel2, keeping its Left offset as the side and bottom margin. The two total
   ''' boxes are right-aligned in panPol_Totales with a 10 px margin and 2 px gaps, and the label
   ''' sits to their left; e.g. a panel 600 wide and a box 100 wide give Left 490.
   ''' </summary>
   Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
      grdEF.Width = Panel2.Width - grdEF.Left * 2
      grdEF.Height = Panel2.Height - grdEF.Top - grdEF.Left
      txTot_Poliza2.Left = panPol_Totales.Width - 10 - txTot_Poliza2.Width
      txTot_Poliza1.Left = txTot_Poliza2.Left - 2 - txTot_Poliza1.Width
      lbTot_Poliza.Left = txTot_Poliza1.Left - 2 - lbTot_Poliza.Width
   End Sub

   ''' <summary>
   ''' Closes the form when the first load failed; otherwise it runs the layout once the form is
   ''' shown.
   ''' </summary>
   Private Sub frm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
      If boCerrarForm Then
         Close()
      Else
         frm_Resize(sender, e)
      End If
   End Sub

   ''' <summary>
   ''' Styling applies only to bound grids. TipoMov is set by subCargarDatos to 1 for
   ''' opening-balance rows, 0 for movements, 2 for sum rows and -1 for blank separators.
   ''' </summary>
   Private Sub grdEF_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles grdEF.CellFormatting
      If grdEF.DataSource Is Nothing Then Exit Sub
      If fntNegrita Is Nothing Then fntNegrita = New Font(grdEF.Font, FontStyle.Bold)
      If chkSaldos.Checked Then
         If e.ColumnIndex = grdEF.Columns.Item(sCampoDesc).Index Or e.ColumnIndex = grdEF.Columns("TDebe").Index Or e.ColumnIndex = grdEF.Columns("THaber").Index Or e.ColumnIndex = grdEF.Columns("Saldo").Index Then
            ' Sum rows get bold cyan cells in the label and amount columns, with the "SUMA" label
            ' aligned right.
            If grdEF.Rows(e.RowIndex).Cells("TipoMov").Value = 2 Then
               e.CellStyle.Font = fntNegrita
               e.CellStyle.BackColor = System.Drawing.Color.Cyan
               If e.ColumnIndex = grdEF.Columns.Item(sCampoDesc).Index Then
                  e.CellStyle.Alignment = DataGridViewContentAlignment.BottomRight
               End If
            ElseIf grdEF.Rows(e.RowIndex).Cells("TipoMov").Value = 1 And (e.ColumnIndex = grdEF.Columns.Item(sCampoDesc).Index Or e.ColumnIndex = grdEF.Columns("Saldo").Index) Then
               e.CellStyle.Font = fntNegrita
               e.CellStyle.BackColor = System.Drawing.Color.Cyan
            End If
         End If
      End If
      ' Amount columns: text that is not numeric and starts with "(" is painted red. A numeric
      ' zero is displayed as "-" and a negative value in red; only the displayed value is changed,
      ' not the cell's data.
      If e.ColumnIndex = grdEF.Columns("TDebe").Index Or e.ColumnIndex = grdEF.Columns("THaber").Index OrElse (chkSaldos.Checked AndAlso e.ColumnIndex = grdEF.Columns("Saldo").Index) Then
         If IsNumeric(e.Value) = False Then
            If chkSaldos.CheckAlign <> False Then
               If Mid(e.Value, 1, 1) = "(" Then
                  e.CellStyle.ForeColor = Color.Red
               End If
            End If
         Else
            If e.Value = 0 Then
               e.Value = "-"
            ElseIf e.Value < 0 Then
               e.CellStyle.ForeColor = System.Drawing.Color.Red
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Runs the pending reload when the grid gets focus.
   ''' </summary>
   Private Sub grdEF_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdEF.GotFocus
      If boPendiente Then
         subCargarDatos(False)
      End If
   End Sub

   ''' <summary>
   ''' Any selection change first runs a pending reload, then updates the navigation buttons for the
   ''' new current row.
   ''' </summary>
   Private Sub grdEMS_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdEF.SelectionChanged
      If boPendiente Then
         subCargarDatos(False)
      End If
      subVerificarEstado()
   End Sub

   ''' <summary>
   ''' Unlike the other focus handlers, this one also passes the text box itself, with True, to
   ''' pfcTx_Foco.
   ''' </summary>
   Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txTot_Poliza1.GotFocus, txTot_Poliza2.GotFocus
      Dim tx As TextBox = sender
      Dim lbLabel As String = "lb" & Mid(tx.Name, 3)
      Dim lb As Label = tx.Parent.Controls(lbLabel)
      pfcTx_Foco(lb, "Az2", True, tx, False, Nothing, 0, 0)
   End Sub

   ''' <summary>
   ''' Enter and Shift+Enter move focus between the total boxes and their neighbours.
   ''' </summary>
   Private Sub tx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txTot_Poliza2.KeyDown, txTot_Poliza1.KeyDown
      If e.KeyCode = Keys.Enter Then
         Dim boShift As Boolean = e.KeyCode = Keys.Enter And e.Modifiers = Keys.Shift
         SelectNextControl(ActiveControl, Not boShift, True, True, True)
         e.Handled = True
         e.SuppressKeyPress = True
      End If
   End Sub

   ''' <summary>
   ''' Resolves the label as on GotFocus and passes it to pfcTx_Foco with "Neg".
   ''' </summary>
   Private Sub tx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txTot_Poliza2.LostFocus, txTot_Poliza1.LostFocus
      Dim tx As TextBox = sender
      Dim lbLabel As String = "lb" & Mid(tx.Name, 3)
      Dim lb As Label = tx.Parent.Controls(lbLabel)
      pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
   End Sub

   ''' <summary>
   ''' Rebuilds the whole view and returns True when the load was aborted or failed, False on
   ''' success; Load closes the form on True. boInicio True also sets up the date limits, the
   ''' account combos and the period list.
   ''' </summary>
   Private Function subCargarDatos(ByVal boInicio As Boolean) As Boolean
      ' Any runtime error jumps to FAlta, which shows the error, clears boEnProceso and returns
      ' True.
      On Error GoTo FAlta
      boEnProceso = True
      ' Outside year-end closing, balances are recalculated when a recalculation month is pending
      ' or the first check reports a problem. If the recalculation or a second check still reports
      ' a problem, the load aborts with True.
      If Not AP_Cierre_Ejercicio Then
         If AP_MesRecalculo >= 1 OrElse pfrPol_VerifSaldos(False) Then
            If pfrPol_RecalcSaldos(AP_MesRecalculo) Then
               boEnProceso = False
               Return True
            End If
            If pfrPol_VerifSaldos(True) Then
               MsgBox("Error al verificar los saldos de la cuentas, es posible que una póliza no esté cuadrara", MsgBoxStyle.Critical, Me.Text)
               Call pfrCC_Afectables(True, Me.Name)
               boEnProceso = False
               Return True
            End If
         End If
      End If
      ' Cleared only after the checks pass, so an aborted load leaves the reload pending.
      boPendiente = False
      Dim drCta_Actual() As DataRow
      Dim iEjercicio As Integer
      If boInicio Then
         iEjercicio = AP_Ejercicio
         ' The picker is limited to the fiscal year AP_Ejercicio.
         dtPeriodo.MinDate = DateSerial(iEjercicio, 1, 1)
         dtPeriodo.MaxDate = DateSerial(iEjercicio, 12, 31)
         Call pfrEM_Periodo()
         iPeriodo = AP_Ejercicio_Periodo
         Dim dtfechaInicial As Date = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)
         If dtfechaInicial < dtPeriodo.MinDate Then
            dtfechaInicial = dtPeriodo.MinDate
         End If
         ' Sets the picker to the first day of the current period month; ValueChanged ignores it
         ' because the flag is raised.
         dtPeriodo.Value = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)
         'Cargar todas las cuentas
         If pfrCC_DataSet2(dsEMA_CC, "") Then
            boEnProceso = False
            Return True
         End If
         ' Both combos use the same table as data source, so they share one binding position:
         ' choosing a number also shows its name and the reverse.
         cbCC_Num.DisplayMember = "NumCta"
         cbCC_Num.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")
         cbCC_Nom.DisplayMember = "NomCta"
         cbCC_Nom.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")
         'En esta primer carga se muestra solo las cuentas afectablas, en carga posterior ya se busca todas
         drCta_Actual = dsEMA_CC.Tables("Catalogo_Cuentas").Select("Afectable = True")
         Dim posc As Integer = 0

         If IdCtaAct <> 0 Then
            ReDim drCta_Actual(0)
            drCta_Actual(0) = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(IdCtaAct)
            ' Buscarlo en el combo
            posc = cbCC_Num.FindString(drCta_Actual(0).Item("NumCta"))
            If posc < 0 Then
               posc = 0
            End If
            cbCC_Num.SelectedIndex = posc
            posc = -1
         Else
            ' No postable accounts: the first catalog row is selected.
            If drCta_Actual Is Nothing Then
               posc = 0
               cbCC_Num.SelectedIndex = 0
            ElseIf drCta_Actual.Length <= 0 Then
               posc = 0
               cbCC_Num.SelectedIndex = 0
            Else
               posc = cbCC_Num.FindString(drCta_Actual(0).Item("NumCta"))
               If posc < 0 Then
                  posc = 0
               End If
               cbCC_Num.SelectedIndex = posc
            End If
         End If
         ' The combo index is used as the catalog row index to read the account id.
         If posc >= 0 Then
            IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(posc).Item(0)
         End If
         cbMostrar.SelectedIndex = iMostrar
         'Configurar los Combo Box de períodos (Mensuales y bimestrales)
         Call pfaCB_Periodo(cbPeriodo, iEjercicio, If(AP_Cierre_Ejercicio, CB_PeriodoDatos.tiNice_E_AcumCtas, CB_PeriodoDatos.tiNice))
         iCB_Periodo = iPeriodo
         cbPeriodo.SelectedValue = iCB_Periodo
         ' Any stored value other than "N" starts in period-code mode.
         boCB_Periodo = pfrEM_Config("Anal_Ind") <> "N"
      End If

      ' Decodes the period code into iPeriodo..iPeriodoHasta. Examples: 7 gives 7..7, 25 gives
      ' 5..6, 43 gives 3..5, 71 gives 11..16 clamped to 12, 199 gives 13..13 with the picker on 31
      ' December, and 90 falls to Case Else and gives 1..12.
      Dim iPeriodoHasta As Int16 = 0
      If boCB_Periodo Then
         Select Case iCB_Periodo
            Case Is < 14 ' 00 al 12
               iPeriodo = iCB_Periodo
            ' Codes 13 to 19 keep the previous iPeriodo, and the end becomes the same month.
            Case Is < 20 ' 13 al 19
               iPeriodoHasta = 0
            Case Is < 40 ' 20 al 39
               iPeriodo = iCB_Periodo - 20
               iPeriodoHasta = iPeriodo + 1
            Case Is < 60 ' 40 al 59 Bim
               iPeriodo = iCB_Periodo - 40
               iPeriodoHasta = iPeriodo + 2
            Case Is < 80 ' 60 al 79 Sem
               iPeriodo = iCB_Periodo - 60
               iPeriodoHasta = iPeriodo + 5
            Case 199
               iPeriodo = 13
               dtPeriodo.Value = New Date(AP_Ejercicio, 12, 31)
            Case Else
               iPeriodo = 1
               iPeriodoHasta = 12
         End Select
         ' The end is capped at 12. An end of 0, or an end below the start, becomes the start
         ' month, giving a one-month range.
         If iPeriodoHasta > 0 Then
            If iPeriodoHasta > 12 Then
               iPeriodoHasta = 12
            End If
         Else : iPeriodoHasta = iPeriodo
         End If
         If iPeriodo > iPeriodoHasta Or iPeriodoHasta = 0 Then
            iPeriodoHasta = iPeriodo
         End If
      Else
         ' Date mode: the combo code follows the picker month and the range is that single month.
         iCB_Periodo = iPeriodo
         cbPeriodo.SelectedValue = iCB_Periodo
         iPeriodoHasta = iPeriodo

      End If
      ' Code 199 keeps the 31 December date set above; any other code moves the picker to the
      ' first day of the start month.
      If iCB_Periodo <> 199 Then
         dtPeriodo.Value = New Date(AP_Ejercicio, iPeriodo, 1)
      End If

      'Generar en la tabla extra los movimientos desde el periodo 1 hasta el periodo mostrar (al generar la extra se cargan las pólizas temporalmente)
      For i As Integer = iPeriodo To iPeriodoHasta Step 1
         Call pfrEF_GeneraMovPeriodo(i)
      Next
      ReDim drCta_Actual(0)
      Dim dsPoliza As New DataSet
      Dim dsPresentar As New DataSet
      Dim dtPresentar As New DataTable("CCA")
      Dim boAfectable As Boolean = True
      ' The postable flag of the current account decides the query path; if its catalog row is not
      ' found, the account is treated as postable.
      drCta_Actual(0) = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(IdCtaAct)
      If Not drCta_Actual(0) Is Nothing Then
         boAfectable = drCta_Actual(0).Item("Afectable")
      End If
      'LEER
      Dim sCadenota As New StringBuilder
      ' Filter example: range 3..5 gives "(Poliza.Periodo >= 3 AND Poliza.Periodo <= 5)", a single
      ' month 4 gives "Poliza.Periodo = 4".
      If iPeriodo = iPeriodoHasta Then
         sCadenota.AppendFormat("Poliza.Periodo = {0}", iPeriodo)
      Else
         sCadenota.AppendFormat("(Poliza.Periodo >= {0} AND Poliza.Periodo <= {1})", iPeriodo, iPeriodoHasta)
      End If
      ' The account-name toggle is offered only for postable accounts outside mode 1; where it is
      ' hidden, it is forced checked.
      Dim boMostrarCta As Boolean = boAfectable And cbMostrar.SelectedIndex <> 1
      If chkMostarNomCtas.Checked = False And boMostrarCta = False Then chkMostarNomCtas.Checked = True
      ' Both lists are filled by the query helper. Later an index found in sCtas, matched against
      ' IdMovPoliza, picks the payment text at the same index in sValores.
      Dim sCtas As New ArrayList
      Dim sValores As New ArrayList
      If boAfectable Then
         ' Postable accounts filter movements by the account id. Other accounts use the subaccount
         ' column named by IdSubCtaNum, e.g. 2 and account 150 give " AND
         ' Catalogo_SubCuentas.IdSubCuenta2 = 150".
         sCadenota.AppendFormat(" AND Poliza_Movimiento.IdCta = {0}", IdCtaAct)
         If pfrPolMovCC_AnalisisInd_DataSet(dsPoliza, cbMostrar.SelectedIndex, sCadenota.ToString, chkSaldos.Checked, chkOrdenarFecha.Checked, False, False, sCtas, sValores, IdCtaAct, iPeriodo, chkMostarNomCtas.Checked) Then
            boEnProceso = False
            Return True
         End If
      Else
         Call pfrCC_SubCuentas(IdCtaAct, IdSubCtaNum)
         sCadenota.AppendFormat(" AND Catalogo_SubCuentas.IdSubCuenta{0} = {1}", IdSubCtaNum.ToString("0"), IdCtaAct)
         If pfrPolMovCC_AnalisisInd_Mayor_DataSet(dsPoliza, cbMostrar.SelectedIndex, sCadenota.ToString, chkSaldos.Checked, sCtas, sValores) Then
            boEnProceso = False
            Return True
         End If
      End If
      ' Date ordering is offered only for postable accounts.
      chkOrdenarFecha.Visible = boAfectable
      iCantCtas = dsPoliza.Tables("Poliza").Rows.Count
      ' The grid stays hidden while its source and columns are replaced, and is shown again at the
      ' end.
      grdEF.Visible = False
      If Not grdEF.DataSource Is Nothing Then
         grdEF.DataSource.Clear() 'Esto evita que se mezclen los encabezados, las columnas, al colocar nuevamente el grid.datasource
         grdEF.Columns.Clear()
      End If
      Dim dTotalDebe As Double = 0
      Dim dTotalHaber As Double = 0
      ' Balance mode builds a new table: TipoMov (integer) first, then every query column as text,
      ' then Saldo and, when payment data exists, DatosPago. Text columns let formatted amounts
      ' and labels share a column.
      If chkSaldos.Checked Then
         Dim dgcColumna As DataColumn = New DataColumn("TipoMov")
         dgcColumna.DataType = System.Type.GetType("System.Int32")
         dtPresentar.Columns.Add(dgcColumna)
         For Each dcc As Object In dsPoliza.Tables("Poliza").Columns
            dgcColumna = New DataColumn(dcc.ColumnName)
            dgcColumna.DataType = System.Type.GetType("System.String")
            dtPresentar.Columns.Add(dgcColumna)
         Next
         dgcColumna = New DataColumn("Saldo")
         dgcColumna.DataType = System.Type.GetType("System.String")
         dtPresentar.Columns.Add(dgcColumna)
         If sCtas.Count > 0 Then
            dgcColumna = New DataColumn("DatosPago")
            dgcColumna.DataType = System.Type.GetType("System.String")
            dtPresentar.Columns.Add(dgcColumna)
         End If
         Dim drPresentar As DataRow
         'Cargar los saldos iniciales
         Dim da As New OleDbDataAdapter
         Dim ds_CC_Saldo As New DataSet
         ' Opening balances are read for the start month of the range only.
         Call pfrCC_Saldo_DataSet(da, ds_CC_Saldo, "Catalogo_Saldo.Periodo = " & iPeriodo)
         Dim dbSaldo As Double = 0
         Dim dTDebe As Double
         Dim dTHaber As Double

         ' IdCtaRow -1 means no account group is open yet. boPrimera True gives each account its
         ' own opening and sum rows. naturaleza_manejo 1 means the balance grows by Debe - Haber;
         ' any other value means Haber - Debe.
         Dim IdCtaRow As Long = -1
         Dim boPrimera As Boolean = True
         Dim naturaleza_manejo As Integer = 1
         ' Picks the column that receives the labels for each grouping mode. Modes 3, 5 and 6 keep
         ' one group for the whole table.
         Select Case cbMostrar.SelectedIndex
            Case 1 ' Acumulado por SubCuenta
               sCampoDesc = "NomCta"
            Case 2 ' Acumulado por SubCuenta y Tipo de Póliza
               If chkMostarNomCtas.Checked And boAfectable Then
                  sCampoDesc = "NomCta"
               Else : sCampoDesc = "Tipo"
               End If
            Case 3 ' Acumulado por Fecha
               sCampoDesc = "FechaPoliza"
               boPrimera = False

            Case 4 ' Acumulado por Fecha y SubCuenta
               If chkMostarNomCtas.Checked And boAfectable Then
                  sCampoDesc = "NomCta"
               Else : sCampoDesc = "FechaPoliza"
               End If
            Case 5 ' Acumulado por Concepto de la Póliza
               sCampoDesc = "Concepto"
               boPrimera = False

            Case 6 ' Acumulado por Referencia del Movimiento
               sCampoDesc = "Referencia"
               boPrimera = False

            Case Else
               If chkMostarNomCtas.Checked And boAfectable Then
                  sCampoDesc = "NomCta"
               Else
                  ' Without account names, the third-from-last query column serves as the label
                  ' column.
                  Dim dcNumPoliza As DataColumn = dsPoliza.Tables("Poliza").Columns(dsPoliza.Tables("Poliza").Columns.Count - 3)
                  sCampoDesc = dcNumPoliza.ColumnName
               End If
         End Select
         ' Single-group modes get one opening row for the current account before the loop.
         If boPrimera = False Then
            IdCtaRow = IdCtaAct
            drPresentar = dtPresentar.NewRow
            drCta_Actual = ds_CC_Saldo.Tables("Catalogo_Saldo").Select("IdCta = " & IdCtaAct)
            ' An account with no saldo row opens at 0 with nature 1.
            If drCta_Actual Is Nothing Then
               dbSaldo = 0
               naturaleza_manejo = 1
            ElseIf drCta_Actual.Length <= 0 Then
               dbSaldo = 0
               naturaleza_manejo = 1
            Else
               dbSaldo = drCta_Actual(0).Item("Saldo_Inicial")
               naturaleza_manejo = drCta_Actual(0).Item("Naturaleza_Manejo")
            End If
            For Each dc As DataColumn In dtPresentar.Columns
               Select Case dc.ColumnName
                  Case "TipoMov"
                     drPresentar(dc.ColumnName) = 1
                  Case "Saldo"
                     drPresentar(dc.ColumnName) = pffNum(dbSaldo, "MilesF2", 0)
                  Case sCampoDesc
                     drPresentar(dc.ColumnName) = "Saldo Inicial de " & cbCC_Nom.Text
                  Case Else
                     drPresentar(dc.ColumnName) = ""
               End Select
            Next
            dtPresentar.Rows.Add(drPresentar)
            dTDebe = 0
            dTHaber = 0
         End If
         Dim drCta_Arriba As DataRow
         ' Builds the table. Example for rows of accounts A, A, B: opening A, movement, movement,
         ' SUMA A, blank, opening B, movement, then SUMA B added after the loop.
         For i As Int32 = 0 To iCantCtas - 1
            drPresentar = dtPresentar.NewRow
            drCta_Arriba = dsPoliza.Tables("Poliza").Rows(i)
            If boPrimera Then
               ' Si (Es primer vuelta) o (Cambia de Cuenta)
               If IdCtaRow <> drCta_Arriba.Item("IdCta") Then
                  If IdCtaRow <> -1 Then
                     For Each dc As DataColumn In dtPresentar.Columns
                        Select Case dc.ColumnName
                           Case "TipoMov"
                              drPresentar(dc.ColumnName) = 2
                           Case "TDebe"
                              drPresentar(dc.ColumnName) = pffNum(dTDebe, "MilesF2", 0)
                           Case "THaber"
                              drPresentar(dc.ColumnName) = pffNum(dTHaber, "MilesF2", 0)
                           Case "Saldo"
                              drPresentar(dc.ColumnName) = pffNum(dbSaldo, "MilesF2", 0)
                           Case sCampoDesc
                              drPresentar(dc.ColumnName) = "SUMA  "
                           Case Else
                              drPresentar(dc.ColumnName) = ""
                        End Select
                     Next
                     dtPresentar.Rows.Add(drPresentar)
                     dbSaldo = 0
                     drPresentar = dtPresentar.NewRow
                     For Each dc As DataColumn In dsPoliza.Tables("Poliza").Columns
                        drPresentar(dc.ColumnName) = ""
                     Next
                     ' The separator has all query columns empty and TipoMov -1, so CellFormatting
                     ' does not style it.
                     drPresentar("TipoMov") = -1
                     drPresentar("Saldo") = ""
                     dtPresentar.Rows.Add(drPresentar)
                  End If
                  IdCtaRow = drCta_Arriba.Item("IdCta")
                  drPresentar = dtPresentar.NewRow
                  drCta_Actual = ds_CC_Saldo.Tables("Catalogo_Saldo").Select("IdCta = " & drCta_Arriba("IdCta"))

                  If drCta_Actual Is Nothing Then
                     dbSaldo = 0
                     naturaleza_manejo = 1
                  ElseIf drCta_Actual.Length <= 0 Then
                     dbSaldo = 0
                     naturaleza_manejo = 1
                  Else
                     dbSaldo = drCta_Actual(0).Item("Saldo_Inicial")
                     naturaleza_manejo = drCta_Actual(0).Item("Naturaleza_Manejo")
                  End If
                  For Each dc As DataColumn In dtPresentar.Columns
                     Select Case dc.ColumnName
                        Case "TipoMov"
                           drPresentar(dc.ColumnName) = 1
                        Case "Saldo"
                           drPresentar(dc.ColumnName) = pffNum(dbSaldo, "MilesF2", 0)
                        Case sCampoDesc
                           ' With names shown, the opening label uses the movement row's account
                           ' name; otherwise it uses the selected account name.
                           If chkMostarNomCtas.Checked Then
                              drPresentar(dc.ColumnName) = "Saldo Inicial de " & drCta_Arriba.Item("NomCta")
                           Else
                              drPresentar(dc.ColumnName) = "Saldo Inicial de " & cbCC_Nom.Text
                           End If
                        Case Else
                           drPresentar(dc.ColumnName) = ""
                     End Select
                  Next
                  dtPresentar.Rows.Add(drPresentar)
                  dTDebe = 0
                  dTHaber = 0
                  drPresentar = dtPresentar.NewRow
               End If
            End If
            ' Pasar los valores anteriores de la columnas
            For Each dc As DataColumn In dsPoliza.Tables("Poliza").Columns
               Select Case dc.ColumnName
                  Case "TDebe", "THaber"
                     drPresentar(dc.ColumnName) = pffNum(drCta_Arriba.Item(dc.ColumnName), "MilesF2", 0)
                  Case "FechaPoliza"
                     If sCampoDesc = "FechaPoliza" Then
                        drPresentar(dc.ColumnName) = pffFecha(drCta_Arriba.Item(dc.ColumnName), "FSL", True)
                     Else
                        drPresentar(dc.ColumnName) = pffFecha(drCta_Arriba.Item(dc.ColumnName), "FC", True)
                     End If
                  Case Else
                     drPresentar(dc.ColumnName) = drCta_Arriba.Item(dc.ColumnName)
               End Select
            Next
            ' Running balance example: balance 100, Debe 50, Haber 20 gives 130 with nature 1 and
            ' 70 otherwise.
            If naturaleza_manejo = 1 Then
               dbSaldo += (drCta_Arriba.Item("TDebe") - drCta_Arriba.Item("THaber"))
            Else
               dbSaldo += (drCta_Arriba.Item("THaber") - drCta_Arriba.Item("TDebe"))
            End If
            drPresentar("TipoMov") = 0
            drPresentar("Saldo") = pffNum(dbSaldo, "MilesF2", 0)
            dtPresentar.Rows.Add(drPresentar)
            ' Group sums feed the SUMA rows; the grand totals accumulate across all groups.
            dTDebe += drCta_Arriba.Item("TDebe")
            dTHaber += drCta_Arriba.Item("THaber")
            dTotalDebe += drCta_Arriba.Item("TDebe")
            dTotalHaber += drCta_Arriba.Item("THaber")
            drPresentar = dtPresentar.NewRow
         Next
         ' Closes the last group. It is skipped only when grouping by account and the query
         ' returned no rows.
         If IdCtaRow <> -1 Then
            drPresentar = dtPresentar.NewRow
            For Each dc As DataColumn In dtPresentar.Columns
               Select Case dc.ColumnName
                  Case "TipoMov"
                     drPresentar(dc.ColumnName) = 2
                  Case "TDebe"
                     drPresentar(dc.ColumnName) = pffNum(dTDebe, "MilesF2", 0)
                  Case "THaber"
                     drPresentar(dc.ColumnName) = pffNum(dTHaber, "MilesF2", 0)
                  Case "Saldo"
                     drPresentar(dc.ColumnName) = pffNum(dbSaldo, "MilesF2", 0)
                  Case sCampoDesc
                     drPresentar(dc.ColumnName) = "SUMA  "
                  Case Else
                     drPresentar(dc.ColumnName) = ""
               End Select
            Next
            dtPresentar.Rows.Add(drPresentar)

         End If
         dsPresentar.Tables.Add(dtPresentar)
         ' Payment details are matched by IdMovPoliza. Opening, sum and separator rows have an
         ' empty id and get "".
         If sCtas.Count > 0 Then
            For Each drSaldos As DataRow In dsPresentar.Tables("CCA").Rows
               If drSaldos.Item("IdMovPoliza") <> "" Then
                  If IsNumeric(drSaldos.Item("IdMovPoliza")) Then
                     'Consulta movimientos
                     If sCtas.Contains(drSaldos.Item("IdMovPoliza").ToString(CType("0", Integer))) Then
                        Dim numero As Integer = sCtas.IndexOf(drSaldos.Item("IdMovPoliza").ToString(CType("0", Integer)))
                        drSaldos.Item("DatosPago") = sValores.Item(numero)
                     Else
                        drSaldos.Item("DatosPago") = ""
                     End If

                  Else
                     drSaldos.Item("DatosPago") = ""
                  End If
               Else
                  drSaldos.Item("DatosPago") = ""
               End If
            Next
         End If
         grdEF.DataSource = dsPresentar.Tables("CCA")
         ' The totals panel is hidden in balance mode; the SUMA rows take its place.
         panPol_Totales.Visible = False
      Else
         ' Without balances, a text copy with DatosPago is built only when payment data exists;
         ' otherwise the query table is bound directly.
         If sCtas.Count > 0 Then
            For Each dcColumna As Object In dsPoliza.Tables("Poliza").Columns
               Dim dgcColumna As DataColumn = New DataColumn(dcColumna.ColumnName)
               dgcColumna.DataType = System.Type.GetType("System.String")
               dtPresentar.Columns.Add(dgcColumna)
            Next
            Dim dgcDatoPago As DataColumn = New DataColumn("DatosPago")
            dgcDatoPago.DataType = System.Type.GetType("System.String")
            dtPresentar.Columns.Add(dgcDatoPago)
            dsPresentar.Tables.Add(dtPresentar)
            For i As Int32 = 0 To iCantCtas - 1
               Dim drFila As DataRow = dtPresentar.NewRow
               Dim drCtaPol As DataRow = dsPoliza.Tables("Poliza").Rows(i)
               For Each dcColumna As DataColumn In dsPoliza.Tables("Poliza").Columns
                  Select Case dcColumna.ColumnName
                     Case "TDebe", "THaber"
                        drFila(dcColumna.ColumnName) = pffNum(drCtaPol.Item(dcColumna.ColumnName), "MilesF2", 0)
                     Case "FechaPoliza"
                        If sCampoDesc = "FechaPoliza" Then
                           drFila(dcColumna.ColumnName) = pffFecha(drCtaPol.Item(dcColumna.ColumnName), "FSL", True)
                        Else
                           drFila(dcColumna.ColumnName) = pffFecha(drCtaPol.Item(dcColumna.ColumnName), "FC", True)
                        End If
                     Case Else
                        drFila(dcColumna.ColumnName) = drCtaPol.Item(dcColumna.ColumnName)
                  End Select
               Next
               If drFila.Item("IdMovPoliza") <> "" Then
                  If IsNumeric(drFila.Item("IdMovPoliza")) Then
                     'Consulta movimientos
                     If sCtas.Contains(drFila.Item("IdMovPoliza").ToString(CType("0", Integer))) Then
                        Dim numero As Integer = sCtas.IndexOf(drFila.Item("IdMovPoliza").ToString(CType("0", Integer)))
                        drFila.Item("DatosPago") = sValores.Item(numero)
                     Else
                        drFila.Item("DatosPago") = ""
                     End If

                  Else
                     drFila.Item("DatosPago") = ""
                  End If
               Else
                  drFila.Item("DatosPago") = ""
               End If
               dtPresentar.Rows.Add(drFila)
               drFila = dtPresentar.NewRow
            Next
            grdEF.DataSource = dsPresentar.Tables("CCA")
         Else
            grdEF.DataSource = dsPoliza.Tables("Poliza")
         End If
         panPol_Totales.Visible = True
      End If
      chkMostarNomCtas.Visible = boMostrarCta
      'Al cargar el grd con los datos las columnas se ponen (obligatoriamente a la derecha, solo se permite cambiar el tamaño (verificar si se puede ocultar, no), para que deje centrarlos
      With grdEF
         ' Null cells display as "-".
         .DefaultCellStyle.NullValue = "-"
         .AllowUserToAddRows = False
         .AllowUserToDeleteRows = False
         .AllowUserToOrderColumns = True
         .ReadOnly = True
         .SelectionMode = DataGridViewSelectionMode.FullRowSelect
         .MultiSelect = False
         .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
         .AllowUserToResizeColumns = True
         .AllowUserToResizeRows = False

         .RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
         .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
         .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
         .RowsDefaultCellStyle.BackColor = Color.LightCyan
         .AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.WhiteSmoke
         ' Sets width, header, alignment and format by column name. Any error while hiding the id
         ' and TipoMov columns is ignored, and error handling then returns to FAlta.
         For i As Integer = 0 To .ColumnCount - 1
            Select Case .Columns.Item(i).Name
               'Columnas NO VISIBLEs
               Case "IdCta", "IdPoliza", "IdMovPoliza", "TipoMov"
                  .Columns.Item(i).Width = .Columns.Item(i).MinimumWidth
                  On Error Resume Next
                  .Columns.Item(i).Visible = False
                  On Error GoTo FAlta
               Case "NumPoliza"
                  .Columns(i).Width = 80
                  .Columns.Item(i).HeaderText = "Número de Póliza"
                  .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
               Case "Tipo"
                  .Columns(i).Width = 90
                  .Columns(i).HeaderText = "Tipo de Póliza"
                  .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
               Case "FechaPoliza"
                  If chkSaldos.Checked And sCampoDesc = "FechaPoliza" Then
                     .Columns(i).Width = 200
                  Else
                     .Columns(i).Width = 90
                  End If
                  .Columns.Item(i).HeaderText = "Fecha Póliza"
                  .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                  .Columns(i).DefaultCellStyle.Format = "dd-MMM-yyyy"
               Case "Concepto" '  Acumulado por Concepto de la Póliza
                  .Columns(i).Width = 200
                  .Columns.Item(i).HeaderText = "Concepto de la Póliza"
                  .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
               Case "NumCta"
                  .Columns(i).Width = 120
                  .Columns.Item(i).HeaderText = "Número de Cuenta"
                  .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
               Case "NomCta"
                  .Columns(i).Width = 200
                  .Columns.Item(i).HeaderText = "Nombre de Cuenta"
               Case "Referencia" ' Acumulado por Referencia del Movimiento
                  .Columns(i).Width = 200
                  .Columns.Item(i).HeaderText = "Referencia del Movimiento"
                  .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                  .Columns(i).DefaultCellStyle.Format = "dd-MMM-yyyy"

               Case "Debe", "Haber", "Saldo"
                  .Columns(i).Width = 90

                  .Columns(i).DefaultCellStyle.Format = "#,##0.00"
                  .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
               Case "TDebe"
                  .Columns(i).Width = 90
                  .Columns.Item(i).HeaderText = "Debe"
                  .Columns(i).DefaultCellStyle.Format = "#,##0.00"
                  .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
               Case "THaber"
                  .Columns(i).Width = 90
                  .Columns.Item(i).HeaderText = "Haber"
                  .Columns(i).DefaultCellStyle.Format = "#,##0.00"
                  .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
               Case "DatosPago"
                  .Columns(i).Width = 200
                  .Columns.Item(i).HeaderText = "Datos del pago"
                  .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
               ' Column names not listed here are written to debug output with a beep.
               Case Else
                  Debug.Print("Columna     " & .Columns.Item(i).Name)
                  Beep()


            End Select
         Next
      End With
      ' Without balances, the footer totals are recomputed from the grid cells. Cells whose text
      ' is "-" or empty are skipped.
      If Not chkSaldos.Checked Then
         dTotalDebe = 0
         dTotalHaber = 0
         For rows As Integer = 0 To grdEF.Rows.Count - 1 Step 1
            Dim dTDebe_str As String = grdEF.Rows(rows).Cells("TDebe").Value.ToString, dTHaber_str As String = grdEF.Rows(rows).Cells("THaber").Value.ToString
            If dTDebe_str = "-" Then
            ElseIf dTDebe_str = "" Then
            Else
               dTotalDebe += grdEF.Rows(rows).Cells("TDebe").Value
            End If
            If dTHaber_str = "-" Then
            ElseIf dTHaber_str = "" Then
            Else
               dTotalHaber += grdEF.Rows(rows).Cells("THaber").Value

            End If
         Next
         txTot_Poliza1.Text = pffNum(dTotalDebe, "MilesF2", 0)
         txTot_Poliza2.Text = pffNum(dTotalHaber, "MilesF2", 0)


      End If

      ' Success path: the grid is shown and focused, the row count displayed, the buttons updated
      ' and the flag cleared.
      grdEF.Visible = True
      grdEF.Select()
      txTotCtas.Text = iCantCtas
      Call subVerificarEstado()
      boEnProceso = False
      Return False
' Error exit: it shows the error number and description, then resumes to FinCarga, which returns
' True.
FAlta:
      MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbCrLf & _
      "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Text)
      Resume FinCarga
FinCarga:
      boEnProceso = False
      Return True
   End Function

   ''' <summary>
   ''' While the grid has no current row, On Error Resume Next leaves cmov at 0. The next and last
   ''' limits use the grid row count.
   ''' </summary>
   Private Sub subVerificarEstado()
      On Error Resume Next
      Dim cmov As Integer = grdEF.CurrentRow.Index
      ' Example with 5 rows: on row 0, First and Previous are off; on row 4, Next and Last are
      ' off.
      cmdMov_Primero.Enabled = cmov > 0
      cmdMov_Anterior.Enabled = cmov > 0
      cmdMov_Siguiente.Enabled = cmov < grdEF.Rows.Count - 1
      cmdMov_Ultimo.Enabled = cmov < grdEF.Rows.Count - 1
      ' Exactly one of the two period controls is visible, depending on the mode.
      cbPeriodo.Visible = boCB_Periodo
      dtPeriodo.Visible = Not boCB_Periodo
   End Sub


End Class

' Handles editing in the form's account grid and its header text boxes. Typed accounts are matched
' against the Catalogo_Cuentas table, and Debe and Haber amounts are checked, reformatted and kept
' one per row, with the total boxes lined up under those columns. Cell validation flows into
' grdPoliza_Validating, which the grid's own Validating event also reaches. The three Validating
' handlers test and set the shared boEnProceso flag so that their own writes back into controls do
' not re-run validation. Editing controls get key, focus and validation handlers when shown, Enter
' becomes custom navigation, and timers run one-shot deferred work such as closing, resizing,
' clearing boKeyPress and reselecting a cell.
Imports System.ComponentModel

Partial Public Class frmPol_Alta
    Inherits System.Windows.Forms.Form

    Private Sub grdPoliza_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles grdPoliza.CellValidating
        If TypeOf sender Is ComboBox Then
            Dim i As Integer
            Dim obComb As ComboBox

            If grdPoliza.CurrentCell IsNot Nothing Then
                i = grdPoliza.CurrentCell.RowIndex

                If grdPoliza.Rows(i).Cells(colIdMovCompl_Pago.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(i).Cells(colIdMovCompl_Pago.Name).Value.ToString <> "-1" Then
                    obComb = DirectCast(sender, ComboBox)
                End If
            End If
        Else
            ' Mono stores a typed account only after this event, and keeps a row being typed in as
            ' the grid's new row until the edit ends: text that is no account of the list is
            ' refused, an account is written to its row once the grid is done.
            If (e.ColumnIndex = colNumCuenta.Index OrElse e.ColumnIndex = colNomCuenta.Index) AndAlso "" & e.FormattedValue <> "" Then
                ' pfrPol_CuentaTecleada gets the catalog table and the display member of whichever
                ' account column is being edited, and yields a DataRow or Nothing. On Nothing the
                ' handler leaves here, so grdPoliza_Validating is not called for that value.
                Dim drCta As DataRow = pfrPol_CuentaTecleada(grdPoliza, e, dsCC.Tables("Catalogo_Cuentas"), If(e.ColumnIndex = colNumCuenta.Index, colNumCuenta, colNomCuenta).DisplayMember)
                If drCta Is Nothing Then Exit Sub
                ' The row index is copied into a local so the deferred lambda writes to the row
                ' validated now, not whichever row is current when it runs.
                Dim iFila As Integer = e.RowIndex
                BeginInvoke(New Action(Sub()
                                           ' All three account cells come from the same DataRow,
                                           ' so the number, name and IdCta stay consistent.
                                           grdPoliza.Rows(iFila).Cells(colNumCuenta.Name).Value = drCta.Item("NumCta")
                                           grdPoliza.Rows(iFila).Cells(colNomCuenta.Name).Value = drCta.Item("NomCta")
                                           grdPoliza.Rows(iFila).Cells(colIdCta.Name).Value = drCta.Item("IdCta")
                                           ' A row without IdMovPol gets a negative provisional id
                                           ' from its index: row 0 gets -1, row 4 gets -5.
                                           If grdPoliza.Rows(iFila).Cells(colIdMovPol.Index).Value Is Nothing Then grdPoliza.Rows(iFila).Cells(colIdMovPol.Index).Value = (iFila + 1) * -1
                                       End Sub))
            End If
            ' This runs for every non-ComboBox sender, whatever the column. Because the event args
            ' are Nothing, the numeric checks in grdPoliza_Validating can show their message but
            ' cannot cancel the edit.
            grdPoliza_Validating(sender, Nothing)
        End If
    End Sub

    Private Sub grdPoliza_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grdPoliza.DataError
        Dim dgView As DataGridView

        dgView = DirectCast(sender, DataGridView)
        dgView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos"

        ' For the two account columns, all three account cells are cleared so that no IdCta
        ' remains paired with a rejected number or name.
        If e.ColumnIndex = colNumCuenta.Index Or e.ColumnIndex = colNomCuenta.Index Then
            dgView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos, la cuenta no existe o ya no es válida"

            grdPoliza.Rows(e.RowIndex).Cells(colIdCta.Name).Value = Nothing
            grdPoliza.Rows(e.RowIndex).Cells(colNumCuenta.Name).Value = Nothing
            grdPoliza.Rows(e.RowIndex).Cells(colNomCuenta.Name).Value = Nothing
        End If

        ' Marks the data error as handled so the grid does not raise the exception after the error
        ' text is set.
        e.ThrowException = False
    End Sub

    Private Sub grdPoliza_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdPoliza.EditingControlShowing
        Dim obComb As ComboBox
        Dim obTx As DataGridViewTextBoxEditingControl

        If e.Control Is Nothing Then Exit Sub

        If TypeOf e.Control Is ComboBox Then
            obComb = TryCast(e.Control, ComboBox)
            ' DropDown style lets the user type an account into the combo instead of only picking
            ' from the list.
            obComb.DropDownStyle = ComboBoxStyle.DropDown
            subPol_CuentaEditor(obComb, grdPoliza.CurrentCell, boEnProceso, False)

            If obComb IsNot Nothing Then
                ' The grid reuses its editing controls from cell to cell, so each handler is
                ' removed before it is added. Otherwise every edit would stack another
                ' subscription and fire the handler several times.
                RemoveHandler obComb.SelectedIndexChanged, AddressOf grd_cb_SelectedIndexChanged
                AddHandler obComb.SelectedIndexChanged, AddressOf grd_cb_SelectedIndexChanged
                RemoveHandler obComb.KeyDown, AddressOf grd_KeyDown
                AddHandler obComb.KeyDown, AddressOf grd_KeyDown
                RemoveHandler obComb.DropDown, AddressOf grd_cb_DropDown
                AddHandler obComb.DropDown, AddressOf grd_cb_DropDown
                obComb.BackColor = Color.Cyan
            End If
        ElseIf TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            obTx = TryCast(e.Control, DataGridViewTextBoxEditingControl)

            If obTx IsNot Nothing Then
                RemoveHandler obTx.KeyDown, AddressOf grd_KeyDown
                AddHandler obTx.KeyDown, AddressOf grd_KeyDown
                RemoveHandler obTx.PreviewKeyDown, AddressOf grd_PreviewKeyDown
                AddHandler obTx.PreviewKeyDown, AddressOf grd_PreviewKeyDown
                RemoveHandler obTx.Validating, AddressOf grd_tx_CellValidating
                AddHandler obTx.Validating, AddressOf grd_tx_CellValidating
                RemoveHandler obTx.GotFocus, AddressOf grd_tx_Enter
                AddHandler obTx.GotFocus, AddressOf grd_tx_Enter
                RemoveHandler obTx.LostFocus, AddressOf grd_tx_Leave
                AddHandler obTx.LostFocus, AddressOf grd_tx_Leave
                ' tx_KeyPress is shared with the header boxes; its empty-name check lets this grid
                ' editor skip filtering in the concept column.
                RemoveHandler obTx.KeyPress, AddressOf tx_KeyPress
                AddHandler obTx.KeyPress, AddressOf tx_KeyPress
                obTx.BackColor = Color.Cyan
            End If
        End If
    End Sub

    Private Sub grdPoliza_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles grdPoliza.ColumnWidthChanged
        ' Only width changes of Debe or Haber matter, because the total and difference boxes must
        ' sit exactly under those two columns.
        If e.Column.Name = colDebe.Name Or e.Column.Name = colHaber.Name Then
            txTot_Poliza2.Width = colHaber.Width
            ' Layout runs right to left from the panel edge with a 10-pixel margin and 1-pixel
            ' gaps. With a panel width of 800, Haber 100 and Debe 120, the Haber box starts at
            ' 690, the Debe box at 569, and the label ends at 568.
            txTot_Poliza2.Left = panPol_Totales.Width - 10 - txTot_Poliza2.Width
            txTot_Poliza1.Width = colDebe.Width
            txTot_Poliza1.Left = txTot_Poliza2.Left - 1 - txTot_Poliza1.Width
            lbTot_Poliza.Left = txTot_Poliza1.Left - 1 - lbTot_Poliza.Width
            lbDiferencia.Left = lbTot_Poliza.Left
            txDiferencia1.Width = txTot_Poliza1.Width
            txDiferencia1.Left = txTot_Poliza1.Left
            txDiferencia2.Width = txTot_Poliza2.Width
            txDiferencia2.Left = txTot_Poliza2.Left
        End If
    End Sub

    Private Sub grdPoliza_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grdPoliza.CellEnter
        Dim iCol, iFil As Integer

        subVerificarEstado()
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub

        ' The cyan highlight set here is undone in grdPoliza_CellLeave.
        grdPoliza.CurrentCell.Style.BackColor = Color.Cyan
    End Sub

    Private Sub grdPoliza_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles grdPoliza.CellLeave
        Dim iCol, iFil As Integer

        If grdPoliza.CurrentCell Is Nothing Then Exit Sub

        ' During CellLeave, CurrentCell is still the cell being left.
        iCol = grdPoliza.CurrentCell.ColumnIndex
        iFil = grdPoliza.CurrentCell.RowIndex

        ' The colour is copied from another cell of the same row: the last column, or the one
        ' before it when leaving the last column. With 8 columns, leaving column 3 copies from 7,
        ' and leaving column 7 copies from 6.
        If iCol + 1 < grdPoliza.ColumnCount Then
            iCol = grdPoliza.ColumnCount - 1
        Else
            iCol -= 1
        End If

        grdPoliza.CurrentCell.Style.BackColor = grdPoliza.Rows(iFil).Cells(iCol).Style.BackColor
    End Sub

    Private Sub grdPoliza_KeyDown(sender As Object, e As KeyEventArgs) Handles grdPoliza.KeyDown
        Dim boShift As Boolean
        Dim iFil, iCol As Integer

        If e.KeyCode = Keys.Enter Then
            ' When boKeyPress is set, one Enter is swallowed and the flag is reset. Timer3 also
            ' clears the flag, so the swallow only lasts until that timer fires.
            If boKeyPress Then
                e.Handled = True
                e.SuppressKeyPress = True
                boKeyPress = False
            Else
                ' Only Shift exactly counts as the backward move; Enter with any other modifier
                ' moves forward.
                boShift = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
                iFil = grdPoliza.CurrentCell.RowIndex
                iCol = grdPoliza.CurrentCell.ColumnIndex

                If boShift Then
                    iCol -= 1

                    ' Backward moves stop at column 1 and do not wrap to an earlier row.
                    If iCol < 1 Then iCol = 1
                Else
                    If iCol = colDebe.Index Then
                        If IsNothing(grdPoliza.CurrentCell.Value) = False AndAlso grdPoliza.CurrentCell.Value.ToString <> "" Then
                            ' Enter on a Debe cell that holds a value jumps two columns, skipping
                            ' the column that follows Debe. An empty Debe moves one column as
                            ' usual.
                            iCol += 2
                        Else
                            iCol += 1
                        End If
                    Else
                        iCol += 1
                    End If

                    ' Passing the last column wraps to the account number column of the next row.
                    ' Moving past the last row wraps to row 0: with 5 rows, Enter at the end of
                    ' row 4 gives row 5, which becomes 0.
                    If iCol >= grdPoliza.ColumnCount Then
                        iCol = colNumCuenta.Index
                        If grdPoliza.RowCount > iFil Then iFil += 1
                    End If
                End If

                If iFil > grdPoliza.RowCount - 1 Then iFil = 0
                grdPoliza.CurrentCell = grdPoliza.Rows(iFil).Cells(iCol)
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End If
    End Sub

    Private Sub grdPoliza_Validating(sender As Object, e As CancelEventArgs) Handles grdPoliza.Validating
        Dim i, iCol As Integer
        Dim dt As DataTable
        Dim sCol As String
        Dim boCta As Boolean
        Dim sDato As String
        Dim rows() As DataRow
        Dim oNum As Decimal
        Dim dcDiferencia As Decimal

        ' Re-entry guard: writes made below, and by other handlers that set boEnProceso, must not
        ' trigger this validation again.
        If boEnProceso Then Exit Sub
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.CurrentCell.Value Is Nothing Then Exit Sub

        boEnProceso = True
        i = grdPoliza.CurrentCell.RowIndex
        iCol = grdPoliza.CurrentCell.ColumnIndex
        boCta = (iCol = colNumCuenta.Index OrElse iCol = colNomCuenta.Index)

        If boCta Then
            If grdPoliza.CurrentCell.ColumnIndex = colNumCuenta.Index Then
                sCol = colNumCuenta.DisplayMember
            Else
                sCol = colNomCuenta.DisplayMember
            End If

            ' Single quotes are doubled so that an account name containing an apostrophe still
            ' forms a valid DataTable filter literal.
            rows = dsCC.Tables("Catalogo_Cuentas").Select(sCol & " = '" & Replace(grdPoliza.CurrentCell.Value.ToString, "'", "''") & "'")

            If rows IsNot Nothing AndAlso rows.Length > 0 Then
                ' The name and number cells are written only when they differ, so an
                ' already-matching cell is left untouched. IdCta is always refreshed from the
                ' first match.
                If grdPoliza.Rows(i).Cells(colNomCuenta.Index).Value Is Nothing OrElse grdPoliza.Rows(i).Cells(colNomCuenta.Index).Value <> rows(0).Item("NomCta") Then
                    grdPoliza.Rows(i).Cells(colNomCuenta.Index).Value = rows(0).Item("NomCta")
                End If

                If grdPoliza.Rows(i).Cells(colNumCuenta.Index).Value Is Nothing OrElse grdPoliza.Rows(i).Cells(colNumCuenta.Index).Value <> rows(0).Item("NumCta") Then
                    grdPoliza.Rows(i).Cells(colNumCuenta.Index).Value = rows(0).Item("NumCta")
                End If

                grdPoliza.Rows(i).Cells(colIdCta.Name).Value = rows(0).Item("IdCta")
            End If
        ElseIf iCol = colDebe.Index Then
            If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" Then
                ' Thousands separators are stripped before the numeric test, so "1,500.50" is
                ' tested as "1500.50".
                sDato = Replace(grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value, ",", "", Compare:=CompareMethod.Text)

                If Not IsNumeric(sDato) Then
                    MsgBox("Los datos a capturar para el campo ""Debe"" deben ser numerícos, favor de verificar..", MsgBoxStyle.Critical, Text)
                    ' e is Nothing when this is called from grdPoliza_CellValidating. In that case
                    ' only the message is shown, and the flag is reset before leaving so later
                    ' validations still run.
                    If e IsNot Nothing Then e.Cancel = True
                    boEnProceso = False
                    Exit Sub
                End If

                ' The value goes through Double and back to a string, then pffNum formats it with
                ' the "MilesE2" pattern. The cell is rewritten only if the formatted text differs.
                sDato = CDbl(sDato)
                sDato = pffNum(sDato, "MilesE2", 0)

                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value <> sDato Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = sDato
                End If

                ' A row keeps at most one amount: entering Debe clears any Haber, and the Haber
                ' branch below does the reverse.
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value Is Nothing Then grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = ""
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = ""
                End If
            End If

            ' Totals are recalculated after any Debe edit, including one that left the cell empty.
            subVerificarTotales(0, 0)
        ElseIf iCol = colHaber.Index Then
            If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then
                Dim sHaber As String

                sHaber = Replace(grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value, ",", "", Compare:=CompareMethod.Text)

                If Not IsNumeric(sHaber) Then
                    MsgBox("Los datos a capturar para el campo ""Haber"" deben ser numerícos, favor de verificar..", MsgBoxStyle.Critical, Text)
                    If e IsNot Nothing Then e.Cancel = True
                    boEnProceso = False
                    Exit Sub
                End If

                sHaber = CDbl(sHaber)
                sHaber = pffNum(sHaber, "MilesE2", 0)

                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value <> sHaber Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = sHaber
                End If

                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value Is Nothing Then grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = ""
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = ""
                End If
            End If

            subVerificarTotales(0, 0)
        End If

        ' Rows that were never given a movement id receive the same negative index-based id used
        ' in grdPoliza_CellValidating.
        If grdPoliza.Rows(i).Cells(colIdMovPol.Index).Value Is Nothing Then
            grdPoliza.Rows(i).Cells(colIdMovPol.Index).Value = (i + 1) * -1
        End If

        boEnProceso = False
        subVerificarEstado()

        ' boCambios records unsaved changes; it is not set when a numeric check fails and exits
        ' early.
        boCambios = True
    End Sub

    Private Sub lbPeriodo_DoubleClick(sender As Object, e As EventArgs) Handles lbPeriodo.DoubleClick
        ' A double-click on the period label is the only way, within these handlers, to reveal the
        ' chkQuitarCFDIsinMovs checkbox.
        Me.chkQuitarCFDIsinMovs.Visible = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Setting boEnProceso before Close makes the Validating handlers here exit at once while
        ' the form closes.
        boEnProceso = True
        boGuardado = True
        Me.Close()
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        ' One-shot deferral: the resize runs on the first tick and the timer turns itself off.
        frmPol_Alta_Resize(sender, e)
        Timer2.Enabled = False
    End Sub

    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        boKeyPress = False
        Timer3.Enabled = False
    End Sub

    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        ' Reselects the cell at iFilaSelect and sCampoTab on a later tick, then disables itself so
        ' the selection happens only once.
        grdPoliza.Rows(iFilaSelect).Cells(sCampoTab).Selected = True
        Timer4.Enabled = False
    End Sub

    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txNumPoliza.GotFocus, txFecha.GotFocus, txConceptoPoliza.GotFocus, txTot_Poliza1.GotFocus, txDiferencia1.GotFocus, txTot_Poliza2.GotFocus, txDiferencia2.GotFocus, txPeriodo.GotFocus, txTipoPoliza.GotFocus, txID_Poliza.GotFocus
        Dim oTx As TextBox
        Dim oLb As Label
        Dim sLabel As String

        oTx = DirectCast(sender, TextBox)

        ' The partner label's name comes from replacing the first two characters of the box name
        ' with "lb": txFecha pairs with lbFecha, txNumPoliza with lbNumPoliza.
        sLabel = "lb" & Mid(oTx.Name, 3)

        oLb = DirectCast(oTx.Parent.Controls(sLabel), Label)

        pfcTx_Foco(oLb, "Az2", True, oTx, False, Nothing, 0, 0)
    End Sub

    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txNumPoliza.KeyDown, txFecha.KeyDown, txConceptoPoliza.KeyDown, txTot_Poliza1.KeyDown, txDiferencia1.KeyDown, txTot_Poliza2.KeyDown, txDiferencia2.KeyDown, txPeriodo.KeyDown, txTipoPoliza.KeyDown, txID_Poliza.KeyDown
        Dim boShift As Boolean

        If e.KeyCode = Keys.Enter Then
            boShift = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)

            ' From txNumPoliza forward, or from txConceptoPoliza backward, focus goes to the date
            ' field. boTX_Fecha decides whether that is the text box or the dtFecha picker; other
            ' boxes use normal tab order.
            If Not boShift And sender.Name = txNumPoliza.Name Then
                If Not boTX_Fecha Then
                    dtFecha.Select()
                Else
                    txFecha.Select()
                End If
            ElseIf boShift And sender.Name = txConceptoPoliza.Name Then
                If Not boTX_Fecha Then
                    dtFecha.Select()
                Else
                    txFecha.Select()
                End If
            Else
                ' SelectNextControl moves through tab stops only, includes nested controls and
                ' wraps around at the ends.
                Me.SelectNextControl(Me.ActiveControl, Not boShift, True, True, True)
            End If

            ' SuppressKeyPress stops the Enter from also reaching the control as a typed
            ' character.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub tx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txNumPoliza.KeyPress, txFecha.KeyPress
        Dim oTx As TextBox
        Dim sValCar As String

        oTx = DirectCast(sender, TextBox)

        ' Grid editing controls have an empty Name, so this branch applies only to grid cells,
        ' which are left unfiltered in the concept column.
        If oTx.Name = "" Then
            If grdPoliza.CurrentCell.ColumnIndex = colConcepto.Index Then Exit Sub
        End If

        ' Allowed characters: digits everywhere; comma, slash, dash, space and letters for
        ' txFecha; comma for txNumPoliza; dash and period for grid cells.
        sValCar = "0123456789"

        If oTx.Name = txFecha.Name Then
            sValCar &= ","
            sValCar &= "/- "
            sValCar &= "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            sValCar &= LCase("ABCDEFGHIJKLMNOPQRSTUVWXYZ")
        ElseIf oTx.Name = txNumPoliza.Name Then
            sValCar &= ","
        Else
            sValCar &= "-."
        End If

        ' Backspace, Enter and the control codes for Ctrl+C, Ctrl+V and Ctrl+X always pass, so
        ' editing and the clipboard keep working.
        If e.KeyChar <> ChrW(Keys.Back) And e.KeyChar <> Convert.ToChar(13) And e.KeyChar <> Convert.ToChar(3) And e.KeyChar <> Convert.ToChar(22) And e.KeyChar <> Convert.ToChar(24) Then
            If sValCar.IndexOf(e.KeyChar) = -1 Then
                Beep()
                MsgBox("El caracter: """ & e.KeyChar & """ no es válido para el campo actual", MsgBoxStyle.Information, Text)
                e.Handled = True
            ElseIf oTx.Name = txNumPoliza.Name AndAlso Char.IsDigit(e.KeyChar) AndAlso CS_SoloNumeros(oTx.Text).Length - CS_SoloNumeros(oTx.SelectedText).Length >= 18 Then
                Beep()
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txNumPoliza.LostFocus, txFecha.LostFocus, txConceptoPoliza.LostFocus, txTot_Poliza1.LostFocus, txDiferencia1.LostFocus, txTot_Poliza2.LostFocus, txDiferencia2.LostFocus, txPeriodo.LostFocus, txTipoPoliza.LostFocus, txID_Poliza.LostFocus
        Dim oTx As TextBox
        Dim oLb As Label
        Dim sLabel As String

        oTx = DirectCast(sender, TextBox)
        sLabel = "lb" & Mid(oTx.Name, 3)
        oLb = DirectCast(oTx.Parent.Controls(sLabel), Label)
        ' Undoes the label highlighting applied in tx_GotFocus, using the same name pairing.
        pfcTx_Foco(oLb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub txFecha_Validating(sender As Object, e As CancelEventArgs) Handles txFecha.Validating
        Dim boAhora, boMayor As Boolean
        Dim dtAhora As Date

        If boEnProceso Then Exit Sub

        boAhora = False
        boMayor = False
        dtAhora = dtFecha.Value

        ' pfcTB_Fecha_Validar checks the text against the exercise's start and end limits, with
        ' their messages. It reports through boMayor and boAhora and returns the parsed date.
        Dim fe As DateTime = pfcTB_Fecha_Validar(txFecha, dtAhora, "FSL", AP_Ejercicio_PerFin, AP_Ejercicio_PerInicio, "La fecha máxima de la póliza es del " & pffFecha(AP_Ejercicio_PerFin, "FSL", True), "La fecha mínima de la póliza es del " & pffFecha(AP_Ejercicio_PerInicio, "FSL", True), Text, boMayor, boAhora, dtAhora, boEnProceso, False)

        If boAhora Or boMayor Then
            ' Only boMayor keeps focus in the box; with boAhora alone, the edit is left without
            ' cancelling.
            e.Cancel = boMayor
            boEnProceso = False
        Else
            Dim sNumPol As String
            Dim iNumPol As Long

            ' The flag stays set while the picker, number and period boxes are rewritten, so their
            ' own validation handlers ignore these programmatic changes.
            boEnProceso = True
            dtFecha.Value = fe

            If AP_Ejercicio_PerTipo = 0 Then
                ' When AP_Ejercicio_PerTipo is 0, the period follows the date's month, and the
                ' policy number is recomputed for the selected policy type in that period.
                AP_Ejercicio_Periodo = fe.Month
                pfrEM_Periodo()
                iNumPol = pfrPol_Numero(cbTipoPoliza.SelectedValue, -1)
                sNumPol = Format(iNumPol, "#,##0")

                If txNumPoliza.Text <> sNumPol Then txNumPoliza.Text = sNumPol

                txPeriodo.Text = pfrPol_PeriodoTxt(False, #1/1/1900#, #1/1/1900#)
            End If

            boEnProceso = False
            boCambios = True
        End If
    End Sub

    Private Sub txNumPoliza_Validating(sender As Object, e As CancelEventArgs) Handles txNumPoliza.Validating
        Dim iNumPol As Long
        Dim sNumPol As String

        If boEnProceso Then Exit Sub

        sNumPol = CS_SoloNumeros(txNumPoliza.Text)

        ' A Long holds at most 19 digits, so the 18-digit cap keeps CLng below from overflowing.
        If sNumPol.Length > 18 Then
            MsgBox("La cantidad máxima de caracteres en el número de póliza es de 18, favor de verificar...", MsgBoxStyle.Critical, Text)
            e.Cancel = True
            Exit Sub
        End If

        If sNumPol.Length > 10 Then
            ' Past 10 digits the box widens once to 165 pixels. Each following header control is
            ' then placed from the right edge of the one before it, and the form layout is redone.
            If txNumPoliza.Width < 165 Then
                txNumPoliza.Width = 165
                lbFecha.Left = txNumPoliza.Left + txNumPoliza.Width + 20
                txFecha.Left = lbFecha.Left + lbFecha.Width
                dtFecha.Left = txFecha.Left
                cmdCambioFecha.Left = dtFecha.Left + dtFecha.Width + 1
                lbPeriodo.Left = cmdCambioFecha.Left + cmdCambioFecha.Width + lbTipoPoliza.Left
                txPeriodo.Left = lbPeriodo.Left + lbPeriodo.Width
                chkQuitarCFDIsinMovs.Left = txPeriodo.Left + txPeriodo.Width + 10
                chkQuitarCFDIsinMovs.Top = txPeriodo.Top + 3
                frmPol_Alta_Resize(sender, Nothing)
            End If
        End If

        If sNumPol = "" Then
            ' An empty number asks pfrPol_Numero for the next number of the selected policy type
            ' instead of rejecting the field.
            iNumPol = pfrPol_Numero(cbTipoPoliza.SelectedValue, -1)
        Else
            If Not IsNumeric(sNumPol) Then
                MsgBox("El dato: " & txNumPoliza.Text & " no es correcto para el campo número de póliza", MsgBoxStyle.Critical, Text)
                e.Cancel = True
                Exit Sub
            End If

            iNumPol = CLng(sNumPol)
        End If

        ' The digits are shown with thousands separators: 1234567 becomes "1,234,567".
        sNumPol = Format(iNumPol, "#,##0")

        If txNumPoliza.Text <> sNumPol Then
            ' The text is rewritten under boEnProceso so this handler ignores its own change.
            boEnProceso = True
            txNumPoliza.Text = sNumPol
            boEnProceso = False
        End If

        boCambios = True
    End Sub
End Class

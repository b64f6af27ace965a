' Handlers and setup for a form that edits accounting entries: a grid of account lines plus header
' text boxes for number, date, concept and period. The flag boEnProceso is shared by all the
' handlers. Code sets it while it rewrites controls, and each Validating handler returns at once
' while it is set. An iEstado of CONSULTA also turns all validation off. subCtrIni prepares the
' form in this order: it loads the data sets, binds the combo boxes and grid columns, picks the
' date control and leaves the form in CONSULTA. The grid and text-box handlers then keep account
' columns, amounts, dates and entry numbers consistent as the user edits.
Imports System.Data.OleDb

Partial Public Class frmPol_Cons
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the current grid cell when focus leaves the grid. The two account columns are
    ''' combo columns bound to the same table, with IdCta as their value, so copying a value from
    ''' one column to the other selects the same account in both.
    ''' </summary>
    Private Sub grdPoliza_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles grdPoliza.Validating
        ' Returns while another handler is rewriting controls, or when the form is only showing
        ' data.
        If boEnProceso Or iEstado = ACE_ESTADO.CONSULTA Then Return
        If grdPoliza.CurrentCell Is Nothing Then Return
        If grdPoliza.CurrentCell.Value Is Nothing Then Return

        ' Set before any cell is rewritten so that handlers checking the flag stay out until the
        ' reset at the end.
        boEnProceso = True

        Select Case grdPoliza.CurrentCell.ColumnIndex
            Case colNumCuenta.Index
                ' The name cell has never been set, so it takes the account id from the number
                ' cell, provided that cell is not empty.
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value Is Nothing Then
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value.ToString <> "" Then
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value
                    End If

                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value.ToString <> "" Then
                    ' Both cells hold ids. When they differ, the column just edited wins. For
                    ' example, number 15 and name 9 leave both cells at 15.
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value <>
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value Then
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value
                    End If

                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = "" Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value

                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = "" Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value
                End If

            ' Mirror of the case above, with the name column as the source of the account id.
            Case colNomCuenta.Index
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value Is Nothing Then
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value.ToString <> "" Then
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value
                    End If
                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value.ToString <> "" Then
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value <>
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value Then
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value
                    End If
                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = "" Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value
                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = "" Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value
                End If

            ' Debit amount: it is checked, normalized and made exclusive with the credit amount on
            ' the same row.
            Case colDebe.Index
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" Then
                    ' Removes every comma (start 1, count -1) so that thousands separators do not
                    ' defeat IsNumeric. For example, "1,234.5" becomes "1234.5".
                    Dim sDato As String = Replace(CStr(grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value), ",", "", 1, -1, CompareMethod.Text)
                    If IsNumeric(sDato) = False Then
                        MsgBox("Los datos a capturar para el campo ""Debe"" deben ser numerícos, favor de verificar..", vbCritical, Me.Text)
                        ' The flag must be cleared before leaving; otherwise every later
                        ' validation would return at the guard. e.Cancel keeps focus in the grid.
                        boEnProceso = False
                        e.Cancel = True
                        Exit Sub
                    Else
                        Dim sNumero As String
                        Dim dbNumero As Double
                        ' Round-trips the text through Double, so "1234.5" becomes 1234.5 and then
                        ' "1234.5" again before pffNum formats it with "MilesE2".
                        dbNumero = CDbl(sDato)
                        sNumero = CStr(dbNumero)
                        sDato = pffNum(sNumero, "MilesE2", 0)
                        ' Writes back only when the formatted text differs from what the cell
                        ' already holds.
                        If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value <> sDato Then
                            grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = sDato
                        End If
                        ' Turns a Nothing credit cell into "" so that the ToString call below
                        ' cannot fail on a null value.
                        If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value Is Nothing Then
                            grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = ""
                        End If

                        ' A row carries an amount on only one side. Typing 200 in Debe on a row
                        ' whose Haber is "500.00" clears Haber.
                        If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then
                            grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = ""
                        End If

                    End If
                End If
                ' Totals are recomputed after every amount edit, including when the cell was
                ' emptied, while boEnProceso is still set.
                subVerificarTotales(0, 0)

            ' Credit amount: the same steps as the debit case, but here a non-empty credit clears
            ' the debit.
            Case colHaber.Index
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then
                    Dim sDato As String = Replace(CStr(grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value), ",", "", 1, -1, CompareMethod.Text)
                    If IsNumeric(sDato) = False Then
                        MsgBox("Los datos a capturar para el campo ""Haber"" deben ser numerícos, favor de verificar..", vbCritical, Me.Text)
                        boEnProceso = False
                        e.Cancel = True
                        Exit Sub
                    Else

                        Dim sNumero As String
                        Dim dbNumero As Double
                        dbNumero = CDbl(sDato)
                        sNumero = CStr(dbNumero)
                        sDato = pffNum(sNumero, "MilesE2", 0)
                        If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value <> sDato Then
                            grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = sDato
                        End If

                        If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value Is Nothing Then
                            grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = ""
                        End If

                        If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then
                            grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = ""
                        End If

                    End If
                End If
                subVerificarTotales(0, 0)

        End Select

        ' The flag is cleared before subVerificarEstado runs, so anything it triggers is validated
        ' normally again.
        boEnProceso = False
        subVerificarEstado(False)
    End Sub

    Private Sub lbPeriodo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbPeriodo.DoubleClick
        ' Shows the checkbox only when iEstado ranks above CONSULTA in the enumeration order.
        chkQuitarCFDIsinMovs.Visible = (iEstado > ACE_ESTADO.CONSULTA)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Setting boEnProceso first makes the Validating handlers here return at once while the
        ' form closes.
        boEnProceso = True
        boGuardado = True
        Me.Close()
    End Sub

    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' A one-shot deferred resize: the timer disables itself after the first tick.
        frmPol_Cons_Resize(sender, e)
        Timer2.Enabled = False
    End Sub

    Private Sub Timer3_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        ' A one-shot reset of boKeyPress after the timer interval.
        boKeyPress = False
        Timer3.Enabled = False
    End Sub

    Private Sub Timer4_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        ' Reselects the grid cell given by iFilaSelect and sCampoTab after a delay, then stops the
        ' timer.
        grdPoliza.Rows(iFilaSelect).Cells(sCampoTab).Selected = True
        Timer4.Enabled = False
    End Sub

    Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            txTot_Poliza1.GotFocus,
            txTot_Poliza2.GotFocus,
            txPeriodo.GotFocus,
            txFecha.GotFocus,
            txNumPoliza.GotFocus,
            txID_Poliza.GotFocus,
            txConceptoPoliza.GotFocus,
            txDiferencia1.GotFocus,
            txDiferencia2.GotFocus

        Dim txBase As TextBox
        txBase = CType(sender, TextBox)

        ' The label's name is derived from the text box's: Mid from character 3 drops "tx", so
        ' txFecha maps to lbFecha. The label must sit in the same parent container under that
        ' name.
        Dim sDato As String = "lb" & Mid(txBase.Name, 3)
        Dim lbLabel As Label = CType(txBase.Parent.Controls.Item(sDato), Label)

        ' Highlights the label for the focused box. tx_LostFocus undoes this with "Neg", False and
        ' no text box.
        pfcTx_Foco(lbLabel, "Az2", True, txBase, False, Nothing, 0, 0)
    End Sub

    Private Sub tx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
            txNumPoliza.KeyDown,
            txConceptoPoliza.KeyDown,
            txID_Poliza.KeyDown,
            txFecha.KeyDown,
            txTot_Poliza1.KeyDown,
            txTot_Poliza2.KeyDown,
            txPeriodo.KeyDown,
            txDiferencia1.KeyDown,
            txDiferencia2.KeyDown

        ' Only Enter is handled. Shift+Enter moves backwards through the tab order.
        If Not e.KeyCode = Keys.Enter Then Return
        Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift

        ' The date lies between the entry number and the concept in both directions. Enter from
        ' the number and Shift+Enter from the concept both go to whichever date control subCtrIni
        ' made visible.
        If Not boShift And sender.Name = txNumPoliza.Name Then
            If Not boTX_Fecha Then
                dtFecha.Select()
            Else
                txFecha.Select()
            End If
            ' Handled and SuppressKeyPress keep the Enter key from reaching the text box itself.
            e.Handled = True
            e.SuppressKeyPress = True
            Return
        ElseIf boShift And sender.Name = txConceptoPoliza.Name Then
            If Not boTX_Fecha Then
                dtFecha.Select()
            Else
                txFecha.Select()
            End If
            e.Handled = True
            e.SuppressKeyPress = True
            Return
        End If

        ' Moves forward or backward, counting only tab stops, searching nested controls and
        ' wrapping past the last control.
        Me.SelectNextControl(Me.ActiveControl, Not boShift, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub tx_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
            txNumPoliza.KeyPress,
            txFecha.KeyPress

        Dim txBase As TextBox = CType(sender, TextBox)

        ' Typing is not filtered while the form is only showing data.
        If iEstado = ACE_ESTADO.CONSULTA Then Return
        ' An unnamed text box editing the grid's concept column is left unfiltered.
        If txBase.Name = "" Then
            If grdPoliza.CurrentCell.ColumnIndex = colConcepto.Index Then
                Return
            End If
        End If

        ' Allowed characters: digits everywhere; the date also takes comma, slash, hyphen, space
        ' and letters of both cases; the number takes comma; any other box takes hyphen and
        ' period.
        Const sNumeros As String = "0123456789"
        Dim sParaTX As String = sNumeros
        If txBase.Name = txFecha.Name Then
            sParaTX = sParaTX & ","
            sParaTX = sParaTX & "/- "
            sParaTX = sParaTX & "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            sParaTX = sParaTX & LCase("ABCDEFGHIJKLMNOPQRSTUVWXYZ")
        ElseIf txBase.Name = txNumPoliza.Name Then
            sParaTX = sParaTX & ","
        Else
            sParaTX = sParaTX & "-."
        End If

        ' Backspace, Enter, Keys.Cancel and the character codes 22 and 24 always pass through
        ' unfiltered.
        If Not e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Back) _
        And Not e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) _
        And Not e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Cancel) _
        And Not e.KeyChar = Microsoft.VisualBasic.ChrW(22) _
        And Not e.KeyChar = Microsoft.VisualBasic.ChrW(24) Then
            If sParaTX.IndexOf(e.KeyChar) = -1 Then
                Beep()
                MsgBox("El caracter: """ & e.KeyChar & """ no es válido para el campo actual", MsgBoxStyle.Information, Me.Text)
                e.Handled = True
            ElseIf txBase.Name = txNumPoliza.Name Then
                ' Caps the number at 18 digits, the same limit enforced in txNumPoliza_Validating.
                ' With 18 digits present, a new digit is refused. With three of them selected, 18
                ' - 3 = 15 and the digit is accepted, since it replaces the selection.
                If Char.IsDigit(e.KeyChar) AndAlso CS_SoloNumeros(txBase.Text).Length - CS_SoloNumeros(txBase.SelectedText).Length >= 18 Then
                    Beep()
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    Private Sub tx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            txConceptoPoliza.LostFocus,
            txNumPoliza.LostFocus,
            txID_Poliza.LostFocus,
            txFecha.LostFocus,
            txTot_Poliza1.LostFocus,
            txTot_Poliza2.LostFocus,
            txPeriodo.LostFocus,
            txDiferencia1.LostFocus,
            txDiferencia2.LostFocus

        Dim txBase As TextBox
        txBase = CType(sender, TextBox)

        Dim sDato As String = "lb" & Mid(txBase.Name, 3)
        Dim lbLabel As Label = CType(txBase.Parent.Controls.Item(sDato), Label)

        ' Restores the label that tx_GotFocus highlighted.
        pfcTx_Foco(lbLabel, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub txFecha_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txFecha.Validating
        If boEnProceso Or iEstado = ACE_ESTADO.CONSULTA Then Return

        Dim boFecha_Err, boRes As Boolean
        boFecha_Err = False
        boRes = False

        Dim fcAct As Date
        fcAct = dtFecha.Value

        ' Checks the typed date against the fiscal period bounds, starting from the picker's
        ' current value. The code then reads boFecha_Err and boRes to decide what to do.
        Dim fcFec As Date = pfcTB_Fecha_Validar(txFecha, fcAct, "FSL",
                                              AP_Ejercicio_PerFin, AP_Ejercicio_PerInicio,
                                              "La fecha máxima de la póliza es del " & pffFecha(AP_Ejercicio_PerFin, "FSL", True),
                                              "La fecha mínima de la póliza es del " & pffFecha(AP_Ejercicio_PerInicio, "FSL", True),
                                               Me.Text, boFecha_Err, boRes, fcAct, boEnProceso, False)


        ' An error cancels, keeping focus in the box. boRes alone lets focus leave without
        ' applying the date.
        If boRes Or boFecha_Err Then
            e.Cancel = boFecha_Err
            boEnProceso = False
        Else
            ' Held set while the picker, period and number are rewritten, so the other guarded
            ' handlers stay out.
            boEnProceso = True
            dtFecha.Value = fcFec

            ' When AP_Ejercicio_PerTipo is 0, the period follows the month of the date, and a new
            ' entry number is fetched for the selected type.
            If AP_Ejercicio_PerTipo = 0 Then
                AP_Ejercicio_Periodo = fcFec.Month
                pfrEM_Periodo()

                Dim dbNumPoliza As Long
                Dim TipoPoliza As String = CType(cbTipoPoliza.SelectedValue, String)
                dbNumPoliza = pfrPol_Numero(TipoPoliza, -1)

                Dim sNum2 As String
                ' Formats the number with group separators. For example, 1234 becomes "1,234",
                ' which is rewritten only if the box text differs.
                sNum2 = Format(dbNumPoliza, "#,##0")
                If sNum2 <> txNumPoliza.Text Then
                    txNumPoliza.Text = sNum2
                End If

                txPeriodo.Text = pfrPol_PeriodoTxt(False, #1/1/1900#, #1/1/1900#)
            End If
            boEnProceso = False
        End If
    End Sub

    Private Sub txNumPoliza_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txNumPoliza.Validating
        If boEnProceso Or iEstado = ACE_ESTADO.CONSULTA Then Return

        Dim sDato As String
        Dim sNumero As String

        ' sDato keeps only what CS_SoloNumeros returns, so separators typed in the box do not
        ' count toward the limits below.
        sDato = CS_SoloNumeros(txNumPoliza.Text)

        If sDato.Length > 18 Then
            MsgBox("La cantidad máxima de caracteres en el número de póliza es de 18, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
            e.Cancel = True
            Return
        End If

        ' Past 10 characters, the box widens once to 165. Every control to its right is then
        ' placed in a chain, each after the previous one, so nothing overlaps.
        If sDato.Length > 10 Then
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
                frmPol_Cons_Resize(sender, Nothing)
            End If
        End If

        Dim dbNumPoliza As Long

        ' An empty box gets the next number for the selected entry type.
        If sDato = "" Then
            Dim TipoPoliza As String = CType(cbTipoPoliza.SelectedValue, String)
            dbNumPoliza = pfrPol_Numero(TipoPoliza, -1)
        Else
            If IsNumeric(sDato) = False Then
                MsgBox("El dato: " & txNumPoliza.Text & " no es correcto para el campo número de póliza", MsgBoxStyle.Critical, Me.Text)
                e.Cancel = True
                Exit Sub
            Else
                ' At most 18 digits reach this point, and the largest 18-digit value fits in a
                ' Long. For example, "1,234" gives 1234 and is shown again as "1,234".
                dbNumPoliza = CLng(sDato)
            End If
        End If

        sNumero = Format(dbNumPoliza, "#,##0")
        If sNumero <> txNumPoliza.Text Then
            ' The flag is set around the text write so that other guarded handlers skip it.
            boEnProceso = True
            txNumPoliza.Text = sNumero
            boEnProceso = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True on failure and False on success. Each helper called with "If ... Then Return
    ''' True" reports failure the same way.
    ''' </summary>
    Private Function subCtrIni(ByVal boCargarDatos As Boolean) As Boolean
        ' Any runtime error jumps to ErrProc, which appends the error number and description to
        ' the message.
        On Error GoTo ErrProc
        Dim sMsj As String = "Error al cargar los datos iniciales de la pantalla de " & Me.Text

        boEnProceso = True

        pfrPol_Periodos(cbMostrarPeriodo, True)
        ' If iPeriodoAct is not in the list, the first item is used and the period becomes 0. A
        ' period of 0 adds no period filter, so the whole year is loaded.
        cbMostrarPeriodo.SelectedValue = iPeriodoAct
        If cbMostrarPeriodo.SelectedIndex < 0 Then
            cbMostrarPeriodo.SelectedIndex = 0
            iPeriodoAct = 0
        End If

        ' The picker is limited to the calendar year AP_Ejercicio.
        dtFecha.MinDate = DateSerial(AP_Ejercicio, 1, 1)
        dtFecha.MaxDate = DateSerial(AP_Ejercicio, 12, 31)

        Dim sSQL As String
        ' The same filter feeds both the grid data set and the combo's data set. For period 3 it
        ' ends with " AND Poliza.Periodo = 3".
        sSQL = "Poliza.TipoPoliza <> 'INI' AND Poliza.FechaRegistro > #1/1/1900#"
        If iPeriodoAct <> 0 Then
            sSQL = sSQL & " AND Poliza.Periodo = " & iPeriodoAct
        End If
        If pfrPol_DataSet(adapterPol, dsPol, sSQL) Then Return True

        Dim dsDatos As New DataSet
        If pfrPol_cbPoliza_DataSet(dsDatos, sSQL) Then Return True

        ' With no rows there is no Return, so execution falls through to ErrProc. There Err.Number
        ' is 0, so only this message is shown and True is returned.
        If dsPol.Tables("Poliza").Rows.Count = 0 Then
            If iPeriodoAct = 0 Then
                sMsj = sMsj & vbNewLine & "No se pueden localizar Pólizas en el ejercicio actual"
            Else
                sMsj = sMsj & vbNewLine & "No se pueden localizar Pólizas en el período actual"
            End If
        Else

            ' The current entry is kept if it is still in the data. Otherwise, or when none is
            ' set, the first row is used. Rows.Find requires the table to have a primary key.
            If IdPolizaAct = 0 Then
                IdPolizaAct = dsPol.Tables("Poliza").Rows(0).Item("IdPoliza")
            Else
                Dim row As DataRow = dsPol.Tables("Poliza").Rows.Find(IdPolizaAct)
                If row Is Nothing Then
                    IdPolizaAct = dsPol.Tables("Poliza").Rows(0).Item("IdPoliza")
                Else
                    IdPolizaAct = row.Item("IdPoliza")
                End If
            End If

            ' Only posting accounts (Afectable = -1, which is True in this database) are loaded.
            ' At least one is required.
            sSQL = "Catalogo_Cuentas.Afectable = -1"
            If pfrCC_Afectables(True, Me.Name) Then Return True
            If pfrCC_DataSet3(dsCC, sSQL) Then Return True
            If dsCC.Tables("Catalogo_Cuentas").Rows.Count < 1 Then
                MsgBox("No existen cuentas afectables en el Catálogo de Cuentas actual, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
                Return (True)
            End If

            boEnProceso = True

            ' The entry label and combo are placed exactly over the entry-type label and combo,
            ' sharing their position.
            lbPoliza.Left = lbTipoPoliza.Left
            lbPoliza.Top = lbTipoPoliza.Top

            cbPoliza.Left = cbTipoPoliza.Left
            cbPoliza.Top = cbTipoPoliza.Top

            txTipoPoliza.Left = cbTipoPoliza.Left
            txTipoPoliza.Top = txNumPoliza.Top

            cbPoliza.DataSource = dsDatos.Tables("Poliza")
            cbPoliza.DisplayMember = "Poliza"
            cbPoliza.ValueMember = "IdPoliza"

            cbMostrarPeriodo.Left = txNumPoliza.Left
            lbMostrarPeriodo.Left = cbMostrarPeriodo.Left - lbMostrarPeriodo.Width

            cbMostrarPeriodo.Top = cbPoliza.Top
            lbMostrarPeriodo.Top = lbTipoPoliza.Top

            ' The "POL_TF" setting picks between a text box and the picker for date entry. Both
            ' get the same position and width. tx_KeyDown uses the same flag.
            sSQL = pfrEM_Config("POL_TF")
            boTX_Fecha = sSQL = "TX"
            txFecha.Visible = boTX_Fecha
            dtFecha.Visible = Not (boTX_Fecha)

            txFecha.Left = dtFecha.Left
            txFecha.Width = dtFecha.Width
            txFecha.Top = dtFecha.Top

            boEnProceso = True
            ' The form starts in CONSULTA, so the Validating handlers do nothing until the state
            ' changes.
            iEstado = ACE_ESTADO.CONSULTA

            If pfrEM_TipoPolizas(cbTipoPoliza) Then Return True
            ' The period follows the picker's month, as in txFecha_Validating.
            If AP_Ejercicio_PerTipo = 0 Then
                AP_Ejercicio_Periodo = dtFecha.Value.Month
                pfrEM_Periodo()
            End If
            txPeriodo.Text = pfrPol_PeriodoTxt(True, dtFecha.MinDate, dtFecha.MaxDate)

            ' Both account columns use the same table and IdCta as their value. This is what lets
            ' grdPoliza_Validating copy ids between them.
            colNumCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
            colNumCuenta.DisplayMember = "NumCta"
            colNumCuenta.ValueMember = "IdCta"

            colNomCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
            colNomCuenta.DisplayMember = "NomCta"
            colNomCuenta.ValueMember = "IdCta"

            grdPoliza.SelectionMode = DataGridViewSelectionMode.CellSelect
            grdPoliza.MultiSelect = False
            grdPoliza.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            grdPoliza.AllowUserToResizeColumns = True
            grdPoliza.AllowUserToResizeRows = False
            grdPoliza.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
            grdPoliza.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grdPoliza.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


            Dim sConf As String
            ' The checkbox is checked unless the "CFDIsmov" setting is exactly "movs".
            sConf = pfrEM_Config("CFDIsmov")
            chkQuitarCFDIsinMovs.Checked = sConf <> "movs"
            chkQuitarCFDIsinMovs.Left = txPeriodo.Left + txPeriodo.Width + 10
            chkQuitarCFDIsinMovs.Top = txPeriodo.Top + 3

            boActPendiente = False

            ' A failed data load jumps to ErrProc and shows the generic load-error message.
            If boCargarDatos Then
                If subCargarDatos(0) Then GoTo ErrProc
            End If

            boEnProceso = False
            Return (False)
        End If


' Reached by a runtime error, by a failed subCargarDatos call, or by falling through when no
' entries were found.
ErrProc:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, MsgBoxStyle.Critical, Me.Text)
        Return (True)
        Resume
    End Function

End Class

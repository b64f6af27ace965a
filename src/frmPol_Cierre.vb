' Shows, builds and removes the year-end closing journal entry, and can carry the closing balances
' into the opening entry of the next exercise. The closing entry is a Poliza header with NumPoliza
' 1, TipoPoliza 'CIE' and Periodo 13, plus its Poliza_Movimiento lines. frm_Load calls subCtrIni,
' which loads or creates the header, fills grdPoliza from dsPolMov and sets the mode in iEstado.
' subVerificarEstado then enables or disables the buttons, text boxes and grid columns from that
' mode. The grid key, validating and focus handlers share boEnProceso and boKeyPress, so that
' re-entrant events and the Enter seen by both PreviewKeyDown and KeyDown are handled once.
' cmdPol_Eliminar_Click blanks the entry and clears the company's closing flag, while
' subPasarSaldos switches to the following exercise and writes the INI opening entry there.
Imports System.Data.OleDb
Imports System.ComponentModel
Public Class frmPol_Cierre

    ''' <summary>
    ''' Re-entrancy guard: validating and loading set it while they change values, so events raised
    ''' by those changes return at once; Timer1_Tick sets it before closing so no validation runs
    ''' during the close.
    ''' </summary>
    Private boEnProceso As Boolean = False
    ''' <summary>
    ''' When True, frm_Closing does not ask about unsaved changes; frm_Load and Timer1_Tick set it
    ''' so a close during loading or after a failed load is silent.
    ''' </summary>
    Private boGuardado As Boolean = False
    Private boMostrarOpc As Boolean = False
    ''' <summary>
    ''' Set by grd_PreviewKeyDown once it has already moved the current cell for an Enter; the
    ''' KeyDown raised afterwards for the same key sees it, swallows the key and clears it, and
    ''' Timer3 clears it in case no KeyDown arrives.
    ''' </summary>
    Private boKeyPress As Boolean = False
    Private iFilaSelect As Integer = 0
    Private sCampoTab As String = ""

    ''' <summary>
    ''' Key of the closing header, used in the movement filter "IdPoliza = n", in the delete and in
    ''' the PDF; it stays -1 when the view mode finds no header.
    ''' </summary>
    Private IdPoliza As Long
    Private fPoliza As Date
    ''' <summary>
    ''' Screen mode: 0 read-only view, 1 editing after cmdModificar, 3 when subCtrIni finds
    ''' AP_Cierre_Ejercicio False; frm_Closing prompts for any value above 0, and cmdDeshacer closes
    ''' outright for 2 or more.
    ''' </summary>
    Private iEstado As Integer

    ''' <summary>
    ''' Set by subPasarSaldos just before the exercise is switched; from then on subCtrIni, GotFocus
    ''' and VisibleChanged hide and close the form instead of showing it again.
    ''' </summary>
    Private boCerrarForm As Boolean = False
    ''' <summary>
    ''' Header adapter and data set with table "Poliza"; subCtrIni, the delete and subPasarSaldos
    ''' replace or dispose them, so a method must not rely on them after another of those has run.
    ''' </summary>
    Private adPol As OleDbDataAdapter
    Private dsPol As DataSet
    ''' <summary>
    ''' Movement adapter and data set, table "Poliza_Movimiento"; the delete also reuses these two
    ''' variables for the "Empresa" table.
    ''' </summary>
    Private adPolMov As OleDbDataAdapter
    Private dsPolMov As DataSet

    Private IdCtaUtilidad As Long = 0
    Private IdCtaPerdida As Long = 0
    Private boPasarSaldos As Boolean = False
    ''' <summary>
    ''' True only when the view mode (iEstado 0) finds no closing header, so nothing is created.
    ''' </summary>
    Private boSinDatos As Boolean = False

#Region "   Validar Combos "
    ''' <summary>
    ''' Highlights the caption label of the combo. The label name is built from the combo name:
    ''' "cbFlujo" gives "lbFlujo", and a trailing 1 or 2 is dropped, so "cbFlujo2" also gives
    ''' "lbFlujo".
    ''' </summary>
    Private Sub cb_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFlujo.GotFocus
        Dim cbTx As ComboBox = CType(sender, ComboBox)
        Dim sNomLb As String = "lb" & Mid$(cbTx.Name, 3)
        If Mid$(sNomLb, sNomLb.Length) = "1" Or Mid$(sNomLb, sNomLb.Length) = "2" Then
            sNomLb = Mid$(sNomLb, 1, (sNomLb.Length - 1))
        End If
        Dim lbTit As Label = CType(cbTx.Parent.Controls(sNomLb), Label)
        pfcTx_Foco(lbTit, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Makes Enter act like Tab inside the combo, and Shift+Enter like Shift+Tab.
    ''' </summary>
    Private Sub cb_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbFlujo.KeyDown
        Dim boShiftTab As Boolean
        If e.KeyCode = Keys.Enter Then
            boShiftTab = ((e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso _
                e.Modifiers = Keys.Shift)
            ' Moves forward unless Shift is held; only tab-stop controls are chosen, nested
            ' containers are searched, and the search wraps around at the end.
            SelectNextControl(ActiveControl, (Not boShiftTab), True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    ''' <summary>
    ''' Same label lookup as cb_GotFocus, but it puts back the normal caption style when the combo
    ''' loses focus.
    ''' </summary>
    Private Sub cb_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFlujo.LostFocus
        Dim cbTx As ComboBox = CType(sender, ComboBox)
        Dim sNomLb As String = "lb" & Mid$(cbTx.Name, 3)
        If Mid$(sNomLb, sNomLb.Length) = "1" Or Mid$(sNomLb, sNomLb.Length) = "2" Then
            sNomLb = Mid$(sNomLb, 1, (sNomLb.Length - 1))
        End If
        Dim lbTit As Label = CType(cbTx.Parent.Controls(sNomLb), Label)
        pfcTx_Foco(lbTit, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    Private Sub cb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFlujo.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub
        boEnProceso = False
    End Sub
    Private Sub cb_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cbFlujo.Validating
        If boEnProceso Then Exit Sub
        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.SelectedIndex < 0 Then
            If cb.Items.Count < 0 Then
            End If
        End If
    End Sub

#End Region

    Private Sub chkTipoMoneda_CheckedChanged(sender As Object, e As EventArgs) Handles chkTipoMoneda.CheckedChanged

    End Sub

    ''' <summary>
    ''' Copies the active control's text. When that text is empty and the grid has focus, it copies
    ''' the current cell's formatted value instead; when there is nothing to copy, it beeps.
    ''' </summary>
    Private Sub cmdCopiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopiar.Click
        If ActiveControl.Text Is Nothing OrElse ActiveControl.Text = "" Then
            If ActiveControl.Name = grdPoliza.Name Then
                Dim goGrid As DataGridView = CType(ActiveControl, DataGridView)
                ' A grid with no current cell would fail here before the beep; CurrentCell is
                ' assumed set whenever the grid is active.
                If Not goGrid.CurrentCell.FormattedValue Is Nothing Then
                    If goGrid.CurrentCell.FormattedValue <> "" Then
                        Clipboard.Clear()
                        Clipboard.SetText(goGrid.CurrentCell.FormattedValue.ToString())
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
    ''' <summary>
    ''' Works like cmdCopiar_Click, but it also empties the text of an enabled control; a grid cell
    ''' is copied and left unchanged.
    ''' </summary>
    Private Sub cmdCortar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCortar.Click
        If ActiveControl.Text Is Nothing OrElse ActiveControl.Text = "" Then
            If ActiveControl.Name = grdPoliza.Name Then
                Dim goGrid As DataGridView = CType(ActiveControl, DataGridView)
                If Not goGrid.CurrentCell.FormattedValue Is Nothing Then
                    If goGrid.CurrentCell.FormattedValue <> "" Then
                        Clipboard.Clear()
                        Clipboard.SetText(goGrid.CurrentCell.FormattedValue.ToString())
                        Exit Sub
                    End If
                End If
            End If
            Beep()
        Else
            Clipboard.Clear()
            Clipboard.SetText(ActiveControl.Text)
            ' Disabled controls keep their text, so Cut behaves like Copy on them.
            If ActiveControl.Enabled Then ActiveControl.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' In a mode of 2 or more, the entry was created by subCtrIni and not yet saved, so the form
    ''' simply closes; otherwise subCtrIni reloads the stored entry and resets the mode from
    ''' AP_Cierre_Ejercicio.
    ''' </summary>
    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        If iEstado >= 2 Then
            ' Set to 0 before Close so frm_Closing does not ask about unsaved changes.
            iEstado = 0
            Close()
        Else
            subCtrIni()
        End If
    End Sub

    ''' <summary>
    ''' The first button shows the cash-flow panel and any other button wired here hides it.
    ''' </summary>
    Private Sub cmdFlujo_Efectivo_Click(sender As Object, e As EventArgs) Handles cmdFlujo_Efectivo1.Click, cmdFlujo_Efectivo2.Click
        panFlujo_Efectivo.Visible = (sender.Name = cmdFlujo_Efectivo1.Name)
    End Sub

    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        subGuardarPoliza()
    End Sub
    Private Sub cmdModificar_Click(sender As Object, e As EventArgs) Handles cmdModificar.Click
        ' Only the view mode moves to editing; a mode of 3 stays as it is, and the buttons are
        ' refreshed either way.
        If iEstado = 0 Then iEstado = 1
        subVerificarEstado(True)
    End Sub
    ''' <summary>
    ''' Each navigation button keeps the current column and only changes the row, then refreshes the
    ''' enabled state of the four buttons.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Primero.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdPoliza.CurrentCell.RowIndex
        ' Already on the first row, so there is nothing to move and the buttons stay as they are.
        If iRow = 0 Then Exit Sub
        iRow = 0
        grdPoliza.CurrentCell = grdPoliza.Rows(iRow).Cells(iCol)

        subVerificarEstado(False)
    End Sub
    Private Sub cmdMov_Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Anterior.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdPoliza.CurrentCell.RowIndex
        If iRow = 0 Then Exit Sub
        iRow -= 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iRow).Cells(iCol)

        subVerificarEstado(False)
    End Sub
    Private Sub cmdMov_Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Siguiente.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdPoliza.CurrentCell.RowIndex
        ' On the last row Next and Last do nothing; with 4 rows, row index 3 is the last.
        If iRow = grdPoliza.Rows.Count - 1 Then Exit Sub
        iRow += 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iRow).Cells(iCol)

        subVerificarEstado(False)
    End Sub
    Private Sub cmdMov_Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Ultimo.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdPoliza.CurrentCell.RowIndex
        If iRow = grdPoliza.Rows.Count - 1 Then Exit Sub
        iRow = grdPoliza.Rows.Count - 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iRow).Cells(iCol)

        subVerificarEstado(False)
    End Sub

    ''' <summary>
    ''' Replaces the whole text of the enabled active control with the clipboard text, rather than
    ''' inserting at the caret.
    ''' </summary>
    Private Sub cmdPegar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPegar.Click
        If ActiveControl.Enabled Then ActiveControl.Text = Clipboard.GetText
    End Sub

    ''' <summary>
    ''' Available only in view mode. The caption of lbElab is saved and the label is shown empty
    ''' while pfPDF_Poliza receives it; afterwards the caption is put back.
    ''' </summary>
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        If iEstado <> 0 Then Exit Sub
        Dim sTit As String = lbElab.Text
        lbElab.Visible = True
        lbElab.Text = ""
        Dim sMsg As String = ""
        pfPDF_Poliza(sMsg, IdPoliza, True, lbElab)
        lbElab.Text = sTit
    End Sub
    ''' <summary>
    ''' Deletes the closing entry without removing any rows: the lines and the header are blanked,
    ''' the period 13 balances are zeroed and the company's closing flag is cleared. Any runtime
    ''' error jumps to L0, which reports it and closes the form.
    ''' </summary>
    Private Sub cmdPol_Eliminar_Click(sender As Object, e As EventArgs) Handles cmdPol_Eliminar.Click
        On Error GoTo L0

        If iEstado <> 0 Then Exit Sub
        ' The header table is refilled first so the row looked up by IdPoliza reflects the stored
        ' data.
        adPol.Fill(dsPol, "Poliza")
        Dim drPol As DataRow = dsPol.Tables("Poliza").Rows.Find(IdPoliza)
        If drPol Is Nothing Then
            MsgBox("No se puede localizar la Póliza seleccionada", MsgBoxStyle.Critical, Text)
            Exit Sub
        Else
            ' Only a header of type 'CIE' may be removed by this form.
            If drPol.Item("TipoPoliza") <> "CIE" Then
                MsgBox("No se puede localizar la Póliza seleccionada. Período incorrecto.", MsgBoxStyle.Critical, Text)
                Exit Sub
            End If
        End If
        If MsgBox("¿ Desea confirmar la eliminación de la Póliza de Cierre del Ejercicio ?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Text) <> MsgBoxResult.Yes Then Exit Sub

        ' The movement filter uses the IdPoliza stored in the header row, not the form field.
        Dim sCad As String = "IdPoliza = " & drPol.Item("IdPoliza")
        Dim iPer As Integer = 13
        ' A True result from the loader closes the form without deleting anything.
        If pfrPolMov_DataSet(adPolMov, dsPolMov, sCad) Then Close() : Exit Sub
        Dim cm1CBPM As New OleDbCommandBuilder(adPolMov)

        ' Each line is detached from the entry by setting IdPoliza and IdCta to 0 and zeroing its
        ' amounts, and it is written back at once.
        For Each drPolMov As DataRow In dsPolMov.Tables("Poliza_Movimiento").Rows
            cm1CBPM = New OleDbCommandBuilder(adPolMov)
            drPolMov.BeginEdit()
            drPolMov.Item("IdPoliza") = 0
            drPolMov.Item("IdCta") = 0
            drPolMov.Item("Concepto") = "-"
            drPolMov.Item("Debe") = 0
            drPolMov.Item("Haber") = 0
            drPolMov.Item("Moneda") = "MXP"
            drPolMov.Item("TipCamb") = 0
            drPolMov.Item("MovVerif") = 0
            drPolMov.Item("IdMovCFDI") = 0
            drPolMov.Item("IdMovComplFA") = 0
            drPolMov.Item("IdMovComplPA") = 0
            drPolMov.EndEdit()

            adPolMov.Update(dsPolMov, "Poliza_Movimiento")
            dsPolMov.AcceptChanges()
        Next

        'Catalogo_Saldo
        sCad = "UPDATE Catalogo_Saldo SET Catalogo_Saldo.Saldo_Inicial = 0, Catalogo_Saldo.SaldoInicial = 0, " & _
            "Catalogo_Saldo.Saldo_Final = 0, Catalogo_Saldo.SaldoFinal = 0, Catalogo_Saldo.Debe = 0, Catalogo_Saldo.Haber = 0 WHERE " & _
            "(Catalogo_Saldo.Periodo = 13)"
        ' The WHERE filters only by Periodo, so every account's period 13 balance is zeroed, not
        ' just the accounts of this entry.
        Dim cm As New OleDbCommand(sCad.ToString, cnnEMA)
        cm.ExecuteNonQuery()

        ' The CFDI links of the entry are removed before the header itself is blanked.
        pfrCFDI_Eliminar(drPol.Item("IdPoliza"))

        Dim cm1CBP As New OleDbCommandBuilder(adPol)

        ' The header row keeps NumPoliza, TipoPoliza and Periodo, so subCtrIni finds and reuses it
        ' later. The 1900-01-01 FechaRegistro makes subCtrIni skip the "Elaboró" label.
        drPol.BeginEdit()
        drPol.Item("Concepto") = "-"
        drPol.Item("TipoSAT") = "-"
        drPol.Item("FechaRegistro") = DateSerial(1900, 1, 1)
        drPol.Item("IdUsuarioAlta") = 0
        drPol.Item("IdUsuarioUMod") = 0
        drPol.Item("FechaUMod") = DateSerial(1900, 1, 1)
        drPol.EndEdit()

        adPol.Update(dsPol, "Poliza")
        dsPol.AcceptChanges()

        ' Both adapters are released because the variables are reused for the company table just
        ' below.
        adPolMov.Dispose()
        adPolMov = Nothing
        dsPolMov.Dispose()
        dsPolMov = Nothing

        adPol.Dispose()
        adPol = Nothing
        dsPol.Dispose()
        dsPol = Nothing

        ' The global flag is cleared before the Empresa row is changed, so later code sees the
        ' exercise as not closed.
        AP_Cierre_Ejercicio = False
        If pfrEM_DataSet(adPolMov, dsPolMov) Then Close() : Exit Sub
        cm1CBP = New OleDbCommandBuilder(adPolMov)
        ' Row 0 of "Empresa" is the company record whose Cierre_Ejercicio field is reset.
        drPol = dsPolMov.Tables("Empresa").Rows(0)

        drPol.BeginEdit()
        drPol.Item("Cierre_Ejercicio") = 0
        drPol.EndEdit()

        adPolMov.Update(dsPolMov, "Empresa")
        dsPolMov.AcceptChanges()

        adPolMov.Dispose()
        adPolMov = Nothing
        dsPolMov.Dispose()
        dsPolMov = Nothing
        ' Tells other open screens that "Poliza" changed before this form closes.
        pfaActualiza("Poliza", Me.Name)
        Close()
        Exit Sub
' Error handler for the whole delete: it shows the number and description, then closes the form;
' steps already written stay written.
L0:
        MsgBox("Error al eliminar la Póliza" & vbCrLf & _
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Text)
        Dim boRes As Boolean = False
        Close()
    End Sub
    Private Sub cmdPol_Exporta_Click(sender As Object, e As EventArgs) Handles cmdPol_Exporta.Click
        If iEstado <> 0 Then Exit Sub
        subPasarSaldos()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Close()
    End Sub
    ''' <summary>
    ''' Before closing, it asks about unsaved work and can cancel the close; afterwards it removes
    ''' the start form and gives the menu item back.
    ''' </summary>
    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Any non-view mode, including 3 for a new closing, counts as having changes unless
        ' boGuardado is set.
        If iEstado > 0 And Not boGuardado Then
            If MsgBox("No se han guardado las modificaciones realizadas a la pantalla de " & Me.Text & vbCrLf & _
                      "¿ Desea salir sin guardar las modificaciones realizadas ?", MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' The companion start form is closed with this one, and the menu is given back. It is still
        ' disabled by this form's modal display, and Mono does not close a disabled form, so it is
        ' disposed, as closing it would.
        If Application.OpenForms.OfType(Of Form)().Contains(frmPol_Cierre_Ini) Then : frmPol_Cierre_Ini.Dispose() : End If

        ' Unchecks the menu entry and enables the main menu again; frm_Load checks the entry when
        ' the form is shown.
        frmAP_Menu.tsmi_Pol_Cierre.Checked = False
        frmAP_Menu.Enabled = True
    End Sub

    ''' <summary>
    ''' Loads the entry through subCtrIni. A True result means loading stopped: all panels and the
    ''' toolbar are hidden, and Timer1 closes the form on its first tick.
    ''' </summary>
    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        ' Kept True while subCtrIni runs, so a close triggered during loading does not prompt.
        boGuardado = True
        If subCtrIni() Then
            For Each pan As Panel In Me.Controls.OfType(Of Panel)()
                pan.Visible = False
            Next
            ts1.Visible = False
            Timer1.Enabled = True
            Exit Sub
        End If
        ' Loading succeeded, so from here on closing with a non-zero mode asks for confirmation.
        boGuardado = False
        subCambiarTamanyo()

        frmAP_Menu.tsmi_Pol_Cierre.Checked = True

        Exit Sub
L0:
        ' Runtime error 94 is skipped: execution resumes at the next statement of the load.
        If Err.Number = 94 Then : Resume Next : End If
        MsgBox("Error al cargar los datos de la pantalla " & Me.Text & vbCrLf & _
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Dim boRes As Boolean = False
    End Sub

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        subCambiarTamanyo()
    End Sub
    ''' <summary>
    ''' GotFocus and VisibleChanged both honour boCerrarForm, so a form that must close after
    ''' subPasarSaldos cannot be shown again.
    ''' </summary>
    Private Sub frmPol_Cierre_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        If boCerrarForm Then
            Me.Hide()
            Close()
        Else
        End If
    End Sub
    Private Sub frmPol_Cierre_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible And boCerrarForm Then
            Me.Hide()
            Close()
        Else
        End If
    End Sub


    ''' <summary>
    ''' Enter handler for the grid's text editing control. It moves to the next cell itself, unless
    ''' grd_PreviewKeyDown already moved it for this same key (boKeyPress).
    ''' </summary>
    Private Sub grd_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            If boKeyPress Then
                e.Handled = True
                e.SuppressKeyPress = True
                boKeyPress = False
            Else
                ' True only for Shift+Enter, which moves one column to the left but never to a
                ' column below 1.
                Dim boShiftTab As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso _
                    e.Modifiers = Keys.Shift)
                Dim iRow As Integer = grdPoliza.CurrentCell.RowIndex
                Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
                If boShiftTab Then
                    iCol -= 1
                    If iCol < 1 Then iCol = 1
                Else
                    ' From the Debe column a filled amount moves two columns right; an empty or
                    ' null one moves one column. Example: in colDebe with "1,500.00", iCol goes
                    ' from colDebe.Index to colDebe.Index + 2.
                    If iCol = colDebe.Index Then
                        If Not IsNothing(grdPoliza.CurrentCell.Value) Then
                            If grdPoliza.CurrentCell.Value.ToString <> "" Then
                                iCol += 2
                            Else
                                iCol += 1
                            End If
                        Else
                            iCol += 1
                        End If
                    Else
                        iCol += 1
                    End If
                    ' Past the last column it returns to the account-number column of the next
                    ' row.
                    If iCol >= grdPoliza.ColumnCount Then
                        iCol = colNumCuenta.Index
                        If grdPoliza.RowCount > iRow Then
                            iRow += 1
                        End If
                    End If
                End If
                ' The code assumes the target row exists; unlike grdPoliza_KeyDown, this handler
                ' does not wrap back to row 0.
                grdPoliza.CurrentCell = grdPoliza.Rows(iRow).Cells(iCol)
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs before KeyDown for the editing control. It moves the cell with the same rules as the
    ''' KeyDown handlers, then marks the key as taken so the following KeyDown does not move a
    ''' second time.
    ''' </summary>
    Private Sub grd_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        If e.KeyData = Keys.Enter Then
            Dim boShiftTab As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso _
                e.Modifiers = Keys.Shift)
            Dim iRow As Integer = grdPoliza.CurrentCell.RowIndex
            Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
            If boShiftTab Then
                iCol -= 1
                If iCol < 1 Then iCol = 1
            Else
                If iCol = colDebe.Index Then
                    If Not IsNothing(grdPoliza.CurrentCell.Value) Then
                        If grdPoliza.CurrentCell.Value.ToString <> "" Then
                            iCol += 2
                        Else
                            iCol += 1
                        End If
                    Else
                        iCol += 1
                    End If
                Else
                    iCol += 1
                End If
                If iCol >= grdPoliza.ColumnCount Then
                    iCol = colNumCuenta.Index
                    If grdPoliza.RowCount > iRow Then
                        iRow += 1
                    End If
                End If
            End If
            ' IsInputKey keeps Enter from being treated as a dialog key. boKeyPress and Timer3 are
            ' set before the move, so the KeyDown that follows swallows the key and the flag is
            ' cleared shortly after.
            e.IsInputKey = True
            boKeyPress = True
            Timer3.Enabled = True
            grdPoliza.CurrentCell = grdPoliza.Rows(iRow).Cells(iCol)
        End If
    End Sub

    ''' <summary>
    ''' Forwards validation of the editing text box to grdPoliza_Validating with the same
    ''' CancelEventArgs, so an invalid amount can keep focus in the editor.
    ''' </summary>
    Private Sub grd_tx_CellValidating(sender As Object, e As CancelEventArgs)
        grdPoliza_Validating(sender, e)
    End Sub
    ''' <summary>
    ''' Focus entering or leaving the editing text box is treated as entering or leaving the current
    ''' grid cell, with no cell event arguments.
    ''' </summary>
    Private Sub grd_tx_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        grdPoliza_CellEnter(sender, Nothing)
    End Sub
    Private Sub grd_tx_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        grdPoliza_CellLeave(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Passes Nothing as the CancelEventArgs, so grdPoliza_Validating reformats the cell but cannot
    ''' cancel this cell event.
    ''' </summary>
    Private Sub grdPoliza_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles grdPoliza.CellValidating
        If TypeOf sender Is ComboBox Then Exit Sub
        grdPoliza_Validating(sender, Nothing)
    End Sub
    ''' <summary>
    ''' Wires the grid's text editing control to this form's key, validating and focus handlers. The
    ''' grid reuses that control for many cells, so each handler is removed before it is added,
    ''' leaving exactly one subscription.
    ''' </summary>
    Private Sub grdPoliza_EditingControlShowing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdPoliza.EditingControlShowing
        If e.Control Is Nothing Then Exit Sub
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim tx As DataGridViewTextBoxEditingControl = TryCast(e.Control, DataGridViewTextBoxEditingControl)

            If Not tx Is Nothing Then
                'quitamos el evento y agregamos el evento otra vez para evitar 
                'que se ejecute dos veces nuestro evento
                RemoveHandler tx.KeyDown, AddressOf grd_KeyDown
                AddHandler tx.KeyDown, AddressOf grd_KeyDown
                RemoveHandler tx.PreviewKeyDown, AddressOf grd_PreviewKeyDown
                AddHandler tx.PreviewKeyDown, AddressOf grd_PreviewKeyDown
                RemoveHandler tx.Validating, AddressOf grd_tx_CellValidating
                AddHandler tx.Validating, AddressOf grd_tx_CellValidating
                RemoveHandler tx.GotFocus, AddressOf grd_tx_Enter
                AddHandler tx.GotFocus, AddressOf grd_tx_Enter
                RemoveHandler tx.LostFocus, AddressOf grd_tx_Leave
                AddHandler tx.LostFocus, AddressOf grd_tx_Leave
                ' Cyan matches the highlight grdPoliza_CellEnter puts on the current cell.
                tx.BackColor = Color.Cyan
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps the total and difference boxes lined up under the Debe and Haber columns. Example:
    ''' with a panel 800 wide and both columns 100 wide, txTot_Poliza2.Left = 800 - 10 - 100 = 690
    ''' and txTot_Poliza1.Left = 690 - 1 - 100 = 589.
    ''' </summary>
    Private Sub grdPoliza_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles grdPoliza.ColumnWidthChanged
        If e.Column.Name = colDebe.Name Or e.Column.Name = colHaber.Name Then
            txTot_Poliza2.Width = colHaber.Width
            txTot_Poliza2.Left = panPol_Totales.Width - 10 - txTot_Poliza2.Width
            txTot_Poliza1.Width = colDebe.Width
            txTot_Poliza1.Left = txTot_Poliza2.Left - 1 - txTot_Poliza1.Width
            ' The caption sits 1 pixel left of the Debe total, and the difference row reuses the
            ' totals' lefts and widths.
            lbTot_Poliza.Left = txTot_Poliza1.Left - 1 - lbTot_Poliza.Width
            lbDiferencia.Left = lbTot_Poliza.Left
            txDiferencia1.Width = txTot_Poliza1.Width
            txDiferencia1.Left = txTot_Poliza1.Left
            txDiferencia2.Width = txTot_Poliza2.Width
            txDiferencia2.Left = txTot_Poliza2.Left
        End If
    End Sub
    ''' <summary>
    ''' Refreshes the navigation buttons and highlights the newly current cell in cyan;
    ''' grdPoliza_CellLeave undoes the colour.
    ''' </summary>
    Private Sub grdPoliza_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grdPoliza.CellEnter
        subVerificarEstado(False)
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        grdPoliza.CurrentCell.Style.BackColor = Color.Cyan
    End Sub
    ''' <summary>
    ''' Undoes the cyan set in grdPoliza_CellEnter by copying the back color of another cell in the
    ''' same row. The last column is used, or
    ''' the one before it when the current cell is in the last column.
    ''' </summary>
    Private Sub grdPoliza_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles grdPoliza.CellLeave
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFila As Integer = grdPoliza.CurrentCell.RowIndex
        ' Example: with 6 columns, leaving column 5 copies the colour of column 4, and leaving
        ' column 2 copies that of column 5.
        If iCol + 1 >= grdPoliza.ColumnCount Then
            iCol -= 1
        Else
            iCol = grdPoliza.ColumnCount - 1
        End If

        grdPoliza.CurrentCell.Style.BackColor = grdPoliza.Rows(iFila).Cells(iCol).Style.BackColor
    End Sub

    ''' <summary>
    ''' Replaces the grid's exception dialog with an error text on the cell. ThrowException is
    ''' False, so no exception is raised.
    ''' </summary>
    Private Sub grdPoliza_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grdPoliza.DataError
        Dim dgv As DataGridView = CType(sender, DataGridView)
        dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos"
        ' A bad value in either account column empties both account cells, so number and name
        ' cannot disagree.
        If e.ColumnIndex = Me.colNumCuenta.Index Or e.ColumnIndex = Me.colNomCuenta.Index Then
            dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos, la cuenta no existe o ya no es válida"
            grdPoliza.Rows(e.RowIndex).Cells(colNumCuenta.Name).Value = Nothing
            grdPoliza.Rows(e.RowIndex).Cells(colNomCuenta.Name).Value = Nothing
        End If
        e.ThrowException = False
    End Sub
    ''' <summary>
    ''' Enter handler for the grid itself when no cell is being edited, with the same movement rules
    ''' as grd_KeyDown.
    ''' </summary>
    Private Sub grdPoliza_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdPoliza.KeyDown
        If e.KeyCode = Keys.Enter Then
            If boKeyPress Then
                e.Handled = True
                e.SuppressKeyPress = True
                boKeyPress = False
            Else
                Dim boShiftTab As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso _
                    e.Modifiers = Keys.Shift)
                Dim iRow As Integer = grdPoliza.CurrentCell.RowIndex
                Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
                If boShiftTab Then
                    iCol -= 1
                    If iCol < 1 Then iCol = 1
                Else
                    If iCol = colDebe.Index Then
                        If Not IsNothing(grdPoliza.CurrentCell.Value) Then
                            If grdPoliza.CurrentCell.Value.ToString <> "" Then
                                iCol += 2
                            Else
                                iCol += 1
                            End If
                        Else
                            iCol += 1
                        End If
                    Else
                        iCol += 1
                    End If
                    If iCol >= grdPoliza.ColumnCount Then
                        iCol = colNumCuenta.Index
                        If grdPoliza.RowCount > iRow Then
                            iRow += 1
                        End If
                    End If
                End If
                ' Moving past the last row wraps to the first. Example: with 3 rows, Enter in the
                ' last column of row 2 gives iRow 3, which is above RowCount - 1 = 2, so the cell
                ' goes to row 0.
                If iRow > grdPoliza.RowCount - 1 Then iRow = 0
                grdPoliza.CurrentCell = grdPoliza.Rows(iRow).Cells(iCol)
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Normalises an amount typed in Debe or Haber: commas are removed, the value must be numeric,
    ''' it is rewritten with pffNum, and the opposite column of the same row is emptied so each line
    ''' carries only one side.
    ''' </summary>
    Private Sub grdPoliza_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdPoliza.Validating
        ' boEnProceso stops the re-entry that the cell writes below would otherwise cause.
        If boEnProceso Then Exit Sub
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.CurrentCell.Value Is Nothing Then Exit Sub
        boEnProceso = True
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        If iCol = colDebe.Index Then
            If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" Then
                ' Example: "1,500" becomes "1500", which passes IsNumeric and is converted by CDbl
                ' before pffNum formats it.
                Dim sVal As String = Replace(grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value, ",", "")
                If Not IsNumeric(sVal) Then
                    MsgBox("Los datos a capturar para el campo ""Debe"" deben ser numerícos, favor de verificar..", MsgBoxStyle.Critical, Me.Text)
                    ' e is Nothing when the call comes from grdPoliza_CellValidating or a focus
                    ' handler, so cancelling is only possible when real arguments were passed.
                    If Not e Is Nothing Then : e.Cancel = True : End If
                    boEnProceso = False
                    Exit Sub
                End If
                Dim sVaN As String = CDbl(sVal)
                sVal = pffNum(sVaN, "MilesE2")
                ' The cell is written only when the formatted text differs, which avoids another
                ' change event for an already-formatted amount.
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value <> sVal Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = sVal
                End If
                ' A null opposite cell is turned into "" so the ToString checks that follow work.
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value Is Nothing Then grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = ""
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" Then
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = ""
                    End If
                End If
            End If
            ' Totals are recomputed after every Debe or Haber validation, even when the cell was
            ' left empty.
            subVerificarTotales(0, 0)
        ElseIf iCol = colHaber.Index Then
            If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then
                Dim sVal As String = Replace(grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value, ",", "")
                If Not IsNumeric(sVal) Then
                    MsgBox("Los datos a capturar para el campo ""Haber"" deben ser numerícos, favor de verificar..", MsgBoxStyle.Critical, Me.Text)
                    e.Cancel = True
                    Exit Sub
                End If
                Dim sVaN As String = CDbl(sVal)
                sVal = pffNum(sVaN, "MilesE2")
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value <> sVal Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = sVal
                End If
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value Is Nothing Then grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = ""
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" Then
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = ""
                    End If
                End If
            End If
            subVerificarTotales(0, 0)
        End If
        boEnProceso = False
        subVerificarEstado(False)
    End Sub

    ''' <summary>
    ''' Closes the form after a failed load. boEnProceso stops validations and boGuardado stops the
    ''' unsaved-changes prompt during the close.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        boEnProceso = True
        boGuardado = True
        Close()
    End Sub
    ''' <summary>
    ''' Clears the Enter flag if no KeyDown consumed it, so a later Enter is not swallowed.
    ''' </summary>
    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        boKeyPress = False
        Timer3.Enabled = False
    End Sub
    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        grdPoliza.Rows(iFilaSelect).Cells(sCampoTab).Selected = True
        Timer4.Enabled = False
    End Sub

    ''' <summary>
    ''' Highlights the caption label of a text box; the label name replaces the "tx" prefix with
    ''' "lb", so "txFecha" gives "lbFecha".
    ''' </summary>
    Private Sub tx_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txConceptoPoliza.GotFocus, txID_Poliza.GotFocus, txDiferencia1.GotFocus, txDiferencia2.GotFocus, txFecha.GotFocus, txTot_Poliza1.GotFocus, txTot_Poliza2.GotFocus
        Dim tx As TextBox = CType(sender, TextBox)
        Dim sNomLb As String = "lb" & Mid$(tx.Name, 3)

        Dim lb As Label = CType(tx.Parent.Controls(sNomLb), Label)
        pfcTx_Foco(lb, "Az2", True, tx, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Enter acts as Tab in these text boxes, and Shift+Enter as Shift+Tab.
    ''' </summary>
    Private Sub tx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txConceptoPoliza.KeyDown, txID_Poliza.KeyDown, txDiferencia1.KeyDown, txDiferencia2.KeyDown, txFecha.KeyDown, txTot_Poliza1.KeyDown, txTot_Poliza2.KeyDown
        Dim boShiftTab As Boolean

        If e.KeyCode = Keys.Enter Then
            boShiftTab = ((e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso _
                e.Modifiers = Keys.Shift)
            SelectNextControl(ActiveControl, (Not boShiftTab), True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    ''' <summary>
    ''' Puts the label back to the normal style with "Neg" when the text box loses focus.
    ''' </summary>
    Private Sub tx_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txConceptoPoliza.LostFocus, txID_Poliza.LostFocus, txDiferencia1.LostFocus, txDiferencia2.LostFocus, txFecha.LostFocus, txTot_Poliza1.LostFocus, txTot_Poliza2.LostFocus
        Dim tx As TextBox = CType(sender, TextBox)
        Dim sNomLb As String = "lb" & Mid$(tx.Name, 3)
        Dim lbTit As Label = CType(tx.Parent.Controls(sNomLb), Label)
        pfcTx_Foco(lbTit, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Checks the typed date through pfcTB_Fecha_Validar. Both the lower and the upper bound are
    ''' December 31 of AP_Ejercicio, so the only date accepted is that day.
    ''' </summary>
    Private Sub txFecha_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txFecha.Validating
        If boEnProceso Then Exit Sub
        Dim boVacio As Boolean = False
        Dim boNoExisteError As Boolean = False
        Dim fFecha As Date = pfcTB_Fecha_Validar(txFecha, fPoliza, "FSL", New Date(AP_Ejercicio, 12, 31), New Date(AP_Ejercicio, 12, 31), _
                                      "La fecha máxima de la captura del Cierre del Ejercicio es del " & pffFecha(AP_Ejercicio_PerFin, "FSL", True), _
                                      "La fecha mínima de la captura del Cierre del Ejercicio es del " & pffFecha(AP_Ejercicio_PerInicio, "FSL", True), _
                                      Me.Text, boVacio, boNoExisteError, fPoliza, boEnProceso, False)
        ' An empty date cancels the focus change; any other validation error only ends the check
        ' and leaves fPoliza as it was.
        If boNoExisteError Or boVacio Then
            e.Cancel = boVacio
            boEnProceso = False
            Exit Sub
        Else
            fPoliza = fFecha
        End If

        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Loads the closing entry into the form and returns True when the form must close instead. It
    ''' sets the mode, creates the header when needed, gets the lines ready, builds the closing
    ''' through subCreaCierre for an exercise not yet closed, and fills the grid.
    ''' </summary>
    Private Function subCtrIni() As Boolean
        On Error GoTo L0
        Dim sTit As String = "Error al cargar los datos iniciales de la pantalla de " & Me.Text

        Dim sCad As String = "NumPoliza = 1 AND TipoPoliza = 'CIE' AND Periodo = 13"

        ' After subPasarSaldos has switched the exercise, the form is closed rather than reloaded.
        If boCerrarForm Then
            Me.Hide()
            Close()
            Return True
        End If
        adPol = Nothing
        dsPol = Nothing
        ' The loader's True result stops the load and is passed on to the caller.
        If pfrPol_DataSet(adPol, dsPol, sCad) Then Return True
        ' AP_Cierre_Ejercicio True gives the read-only mode 0, otherwise mode 3.
        iEstado = If(AP_Cierre_Ejercicio, 0, 3)

        cmdPol_Exporta.Text = "Crea Póliza Inicial " & (AP_Ejercicio + 1)

        boSinDatos = False
        Dim iFila As Integer = 0
        Dim drPol As DataRow
        Dim boUs1 As Boolean
        Dim boUs2 As Boolean
        Dim sUs As String
        ' -1 stays when the view mode finds no header, and the movement filter then asks for
        ' IdPoliza = -1.
        IdPoliza = -1
        If dsPol.Tables("Poliza").Rows.Count > 0 Then
            drPol = dsPol.Tables("Poliza").Rows(0)
            IdPoliza = drPol.Item("IdPoliza")

            fPoliza = CDate(drPol.Item("FechaPoliza"))

            txConceptoPoliza.Text = drPol.Item("Concepto")

            ' A FechaRegistro later than 1900-01-01 marks a header that has been saved, so the
            ' "Elaboró" caption with the creator and the last modifier is built only then.
            If drPol.Item("FechaRegistro") > DateSerial(1900, 1, 1) Then
                boUs1 = False
                boUs2 = False
                sUs = ""
                sCad = pfrUS_Nombre(CLng(drPol.Item("IdUsuarioAlta")), boUs1, boUs2, sUs)
                sCad = "Elaboró: " & sCad & ", " & _
                       pffFecha(CDate(drPol.Item("FechaRegistro")), "FSL", True)
                ' The "Última modificación" line is added only when IdUsuarioUMod is positive.
                If drPol.Item("IdUsuarioUMod") > 0 Then
                    boUs2 = False
                    boUs1 = False
                    sUs = ""
                    sCad &= vbCrLf & "Última modificación: " & pfrUS_Nombre(CLng(drPol.Item("IdUsuarioUMod")), boUs2, boUs1, sUs)
                    sCad &= ", " & pffFecha(CDate(drPol.Item("FechaUMod")), "FSL", True)
                End If

                lbElab.Text = sCad
            End If
        Else
            ' Without a header, only a mode above 0 creates one, dated December 31 of the
            ' exercise; the view mode just flags boSinDatos.
            If iEstado > 0 Then
                fPoliza = New Date(AP_Ejercicio, 12, 31)

                ' The command builder attaches to adPol so that Update can generate the INSERT for
                ' the new row.
                Dim cm1CBP As New OleDbCommandBuilder(adPol)
                drPol = dsPol.Tables("Poliza").NewRow

                drPol.BeginEdit()
                drPol.Item("NumPoliza") = 1
                drPol.Item("TipoPoliza") = "CIE"
                drPol.Item("Periodo") = 13
                drPol.Item("ClasePoliza") = "NOR"
                drPol.Item("FechaPoliza") = fPoliza
                drPol.Item("Concepto") = "Póliza de Cierre del Ejercicio"
                drPol.Item("Mes") = -1
                drPol.Item("Ejercicio") = AP_Ejercicio
                ' The 1900-01-01 FechaRegistro and FechaUMod mark the header as not yet saved by a
                ' user.
                drPol.Item("FechaRegistro") = DateSerial(1900, 1, 1)
                drPol.Item("TipoSAT") = "-"
                drPol.Item("IdUsuarioAlta") = 0
                drPol.Item("IdUsuarioUMod") = 0
                drPol.Item("FechaUMod") = DateSerial(1900, 1, 1)
                drPol.Item("Moneda") = "MXP"
                drPol.Item("TipoCambio") = 1
                drPol.Item("NumUnIdenPol") = "-"
                drPol.Item("IdPol_RefIE") = 0
                drPol.EndEdit()

                dsPol.Tables("Poliza").Rows.Add(drPol)

                ' The new header is written at once so its IdPoliza can be used to key the lines.
                adPol.Update(dsPol, "Poliza")
                dsPol.AcceptChanges()

                drPol = dsPol.Tables("Poliza").Rows(0)
                ' When the key did not come back after the insert, the header is read again with
                ' the same filter to get the stored IdPoliza.
                If drPol.Item("IdPoliza") = 0 Then
                    adPol.Dispose()
                    dsPol.Dispose()
                    adPol = Nothing
                    dsPol = Nothing
                    drPol = Nothing
                    sCad = "NumPoliza = 1 AND TipoPoliza = 'CIE' AND Periodo = 13"
                    If pfrPol_DataSet(adPol, dsPol, sCad) Then Return True
                    If dsPol Is Nothing OrElse dsPol.Tables("Poliza").Rows.Count = 0 Then
                        MsgBox("No ha sido posible seleccionar la captura del Cierre del Ejercicio, intente nuevamente", MsgBoxStyle.Critical, Me.Text)
                        Return True
                    End If
                    drPol = dsPol.Tables("Poliza").Rows(0)
                End If
                ' The lines and the save belong to the header just created.
                IdPoliza = drPol.Item("IdPoliza")
            Else
                boSinDatos = True
            End If
        End If

        ' Filter for the lines of this header, for example "IdPoliza = 57".
        sCad = "IdPoliza = " & CStr(IdPoliza)

        If txConceptoPoliza.Text = "" Or txConceptoPoliza.Text = "-" Then
            txConceptoPoliza.Text = "Póliza de Cierre del Ejercicio"
        End If

        ' Modes 2 and above rebuild the closing: the old lines are detached by zeroing IdPoliza,
        ' IdCta and the amounts, and the date is set to December 31 of the exercise.
        If iEstado >= 2 Then
            If pfrPolMov_DataSet(adPolMov, dsPolMov, sCad) Then Return True
            If dsPolMov.Tables("Poliza_Movimiento").Rows.Count > 0 Then
                Dim cm1CBPM As OleDbCommandBuilder
                Dim drPolMov As DataRow

                cm1CBPM = New OleDbCommandBuilder(adPolMov)

                For Each drPolMov In dsPolMov.Tables("Poliza_Movimiento").Rows
                    drPolMov.BeginEdit()
                    drPolMov.Item("IdPoliza") = 0
                    drPolMov.Item("IdCta") = 0
                    drPolMov.Item("Concepto") = "Póliza de Cierre del Ejercicio"
                    drPolMov.Item("Debe") = 0
                    drPolMov.Item("Haber") = 0
                    drPolMov.Item("Moneda") = "MXP"
                    drPolMov.Item("TipCamb") = 0
                    drPolMov.Item("IdMovCFDI") = 0
                    drPolMov.Item("IdMovComplFA") = 0
                    drPolMov.Item("IdMovComplPA") = 0
                    drPolMov.EndEdit()

                    ' Each detached line is written as soon as it is changed; AcceptChanges runs
                    ' once, after the loop.
                    adPolMov.Update(dsPolMov, "Poliza_Movimiento")
                Next
                dsPolMov.AcceptChanges()
            End If

            fPoliza = DateSerial(AP_Ejercicio, 12, 31)
        Else
            ' The view and edit modes load the lines through pfrPolMovCC_DataSet2, whose rows
            ' supply the NumCta and NomCta read when the grid is filled.
            If pfrPolMovCC_DataSet2(adPolMov, dsPolMov, sCad) Then Return True
        End If

        sCad = "Catalogo_Cuentas.Afectable = -1"
        If pfrCC_Afectables(True, Me.Name) Then Return True

        ' Only an exercise whose closing flag is off runs subCreaCierre; its True result stops the
        ' load.
        If Not AP_Cierre_Ejercicio Then
            If subCreaCierre() Then
                Return True
            End If
            ' Disposed rather than closed: Mono does not close the start form while this form is shown
            ' modally over it.
            frmPol_Cierre_Ini.Dispose()
        End If

        grdPoliza.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdPoliza.MultiSelect = False
        grdPoliza.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdPoliza.AllowUserToResizeColumns = True
        grdPoliza.AllowUserToResizeRows = False
        grdPoliza.RowHeadersDefaultCellStyle.SelectionBackColor = System.Drawing.Color.Empty
        grdPoliza.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdPoliza.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        txFecha.Text = pffFecha(fPoliza, "FSL", True)
        ' This setting is overridden by subVerificarEstado(True) below, which always sets it back
        ' to False.
        grdPoliza.AllowUserToAddRows = iEstado >= 1

        txFecha.Select()
        ' The grid is cleared and then sized with a single Rows.Add(count), so the loop can write
        ' each line by index starting at 0.
        grdPoliza.Rows.Clear()

        iFila = dsPolMov.Tables("Poliza_Movimiento").Rows.Count
        If iFila > 0 Then
            grdPoliza.Rows.Add(iFila)
            iFila = 0
        End If

        For Each drPolMov In dsPolMov.Tables("Poliza_Movimiento").Rows
            grdPoliza.Rows(iFila).Cells(Me.colIdMovPol.Name).Value = drPolMov.Item("IdMovPoliza")
            grdPoliza.Rows(iFila).Cells(Me.colNumCuenta.Name).Value = drPolMov.Item("NumCta")
            grdPoliza.Rows(iFila).Cells(Me.colNomCuenta.Name).Value = drPolMov.Item("NomCta")
            grdPoliza.Rows(iFila).Cells(Me.colConcepto.Name).Value = drPolMov.Item("Concepto")
            ' Zero amounts are shown as empty strings, which the Enter navigation and
            ' grdPoliza_Validating treat as an empty cell.
            If drPolMov.Item("Debe") <> 0 Then
                grdPoliza.Rows(iFila).Cells(Me.colDebe.Name).Value = drPolMov.Item("Debe")
            Else
                grdPoliza.Rows(iFila).Cells(Me.colDebe.Name).Value = ""
            End If
            If drPolMov.Item("Haber") <> 0 Then
                grdPoliza.Rows(iFila).Cells(Me.colHaber.Name).Value = drPolMov.Item("Haber")
            Else
                grdPoliza.Rows(iFila).Cells(Me.colHaber.Name).Value = ""
            End If


            iFila += 1
        Next

        ' Buttons and read-only states are set only after the grid holds the lines, so the
        ' navigation buttons see the real row count.
        subVerificarEstado(True)

        subVerificarTotales(0, 0)

        ' Anchors lbElab to the lower right corner of the totals panel, 5 pixels from the right
        ' edge and 1 pixel from the bottom.
        lbElab.Left = panPol_Totales.Width - lbElab.Width - 5
        lbElab.Top = panPol_Totales.Height - lbElab.Height - 1

        boEnProceso = False
        Return False
' Any runtime error in the load lands here: the message gets the error number and description
' added, and the True result makes frm_Load close the form.
L0:
        If Err.Number Then : sTit &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description : End If
        MsgBox(sTit, MsgBoxStyle.Critical, Text)
        Dim boRes As Boolean = False
        Return True
    End Function

    ''' <summary>
    ''' Applies the mode in iEstado to the controls when boVerifTotal is True, then always refreshes
    ''' the four navigation buttons from the current row.
    ''' </summary>
    Private Sub subVerificarEstado(ByVal boVerifTotal As Boolean)
        ' Resume Next lets the method go on when dsPol or other objects have already been
        ' released, for example during subPasarSaldos.
        On Error Resume Next
        Dim iPol As Integer = dsPol.Tables("Poliza").Rows.Count
        Dim iPriv As Integer
        Dim iUlt As Integer
        If boVerifTotal Then
            ' Save and Undo appear only while editing; Delete, Modify, the new-exercise button and
            ' PDF appear only in view mode.
            cmdGuardar.Enabled = (iEstado <> 0)
            cmdGuardar.Visible = (iEstado <> 0)
            cmdDeshacer.Enabled = (iEstado <> 0)
            cmdDeshacer.Visible = (iEstado <> 0)
            cmdPol_Eliminar.Enabled = (iEstado = 0)
            cmdPol_Eliminar.Visible = (iEstado = 0)
            cmdModificar.Enabled = (iEstado = 0)
            cmdModificar.Visible = (iEstado = 0)

            cmdPol_Exporta.Enabled = (iEstado = 0)
            cmdPol_Exporta.Visible = (iEstado = 0)

            grdPoliza.AllowUserToAddRows = False

            For Each tx As TextBox In Me.panPol_Datos.Controls.OfType(Of TextBox)()
                Dim boRO As Boolean = (iEstado = 0)
                ' The id box is always hidden and read-only, and the date box is always read-only;
                ' read-only boxes are painted AliceBlue and editable ones White.
                If tx.Name = txID_Poliza.Name Then : tx.Visible = False : boRO = True : End If
                If tx.Name = txFecha.Name Then : boRO = True : End If
                tx.ReadOnly = boRO
                tx.BackColor = CType(IIf(boRO, Color.AliceBlue, Color.White), Drawing.Color)
            Next

            ' In edit mode only the concept column can be typed in: both account columns and both
            ' amount columns stay read-only.
            grdPoliza.ReadOnly = (iEstado = 0)

            colNumCuenta.ReadOnly = True
            colNomCuenta.ReadOnly = True
            colConcepto.ReadOnly = (iEstado = 0)
            colDebe.ReadOnly = True
            colHaber.ReadOnly = True

            ' The "Elaboró" caption shows only in view mode while the difference label is hidden.
            lbElab.Visible = (iEstado = 0 And Not lbDiferencia.Visible)
            cmdPDF.Visible = (iEstado = 0)
        End If

        ' With no current row, both values stay 0, and all four navigation buttons end up
        ' disabled.
        iPriv = 0 : iUlt = 0
        If Not grdPoliza.CurrentRow Is Nothing Then
            iPriv = grdPoliza.CurrentRow.Index
            iUlt = grdPoliza.Rows.Count
        End If

        ' Example: on row index 0 of 5, First and Previous are disabled and Next and Last are
        ' enabled (0 < 4); on row index 4, Next and Last are disabled.
        cmdMov_Primero.Enabled = (iPriv > 0)
        cmdMov_Anterior.Enabled = (iPriv > 0)
        cmdMov_Siguiente.Enabled = (iPriv < iUlt - 1)
        cmdMov_Ultimo.Enabled = (iPriv < iUlt - 1)
    End Sub

#Region "   Pasar Saldos al siguiente ejercicio "
    ''' <summary>
    ''' Opens the next exercise and loads its opening entry from this year's closing balances. Once
    ''' the user confirms, the form hides, switches the exercise, writes an 'INI' entry for period
    ''' -1, creates any missing accounts in the new catalog, and then shows frmPol_SdoIni.
    ''' </summary>
    Private Sub subPasarSaldos()
        ' The message sets 2026 as the last exercise the system can create, so the following year
        ' must not exceed it.
        If AP_Ejercicio + 1 > 2026 Then
            MsgBox("No es posible crear el ejercicio " & (AP_Ejercicio + 1) & vbCrLf & _
                   "El ejercicio máximo para el sistema es " & "2026", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        Dim sTit As String = "Pasar saldos del ejercicio " & AP_Ejercicio & " al " & " ejercicio " & (AP_Ejercicio + 1)
        frmAP_Menu.ts1.Text = sTit
        frmAP_Menu.ts2.Text = "Cargando Balanza del Cierre del Ejercicio"
        ' The balance is generated for period 13 first, so the account list read below includes
        ' the closing entry.
        If pfrBal_Generar(13, pfrBal_Verif(New Date(AP_Ejercicio, 12, 31), 13)) Then Exit Sub
        pfrEF_GeneraMovPeriodo(13)

        Dim aBal(0) As Bal_Movimientos
        Dim iBal As Integer = 0
        ' Only accounts whose final balance is not zero are collected into aBal, with iBal holding
        ' their count; no such account ends the process before anything changes.
        If pfrEF_Balanza(aBal, 13, 4, "Catalogo_Saldo.Saldo_Final <> 0", iBal, False, 1) Then Exit Sub

        If iBal = 0 Then
            MsgBox("No existen movimientos con saldo final diferente de cero " & _
                    "para poder crear los Saldos Iniciales del ejercicio " & (AP_Ejercicio + 1), MsgBoxStyle.Critical, Text)
            Exit Sub
        End If

        frmAP_Menu.ts2.Text = "Cargando Catálogo de Cuentas del ejercicio " & AP_Ejercicio
        ' dsCC keeps this year's catalog, which is needed after the switch to copy the data of
        ' accounts missing in the new year.
        Dim dsCC As New DataSet
        If pfrCC_DataSet2(dsCC, "") Then Exit Sub

        frmAP_Menu.ts2.Text = "-"

        Dim iEjer As Integer = AP_Ejercicio

        Dim sMsg As String = "Este procedimiento abrirá el ejercicio " & (AP_Ejercicio + 1) & " y creará los Saldos Iniciales con las cuentas afectables " & _
                                                    "que tengan saldo final después de la póliza de cierre del ejercicio"
        sMsg &= vbCrLf & "¿ Desea continuar con este procedimiento y abrir el ejercicio " & (AP_Ejercicio + 1) & " ?"

        If MsgBox(sMsg, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then Exit Sub
        ' From here on the menu stays disabled until subCerrarConError or the successful end
        ' enables it again.
        frmAP_Menu.Enabled = False
        Try
            ' The adapters are released before the switch; when disposing fails, the references
            ' are simply dropped.
            adPol.Dispose() : dsPol.Dispose() : adPol = Nothing : dsPol = Nothing
            adPolMov.Dispose() : dsPolMov.Dispose() : adPolMov = Nothing : dsPolMov = Nothing
        Catch ex As Exception
            adPol = Nothing : dsPol = Nothing : adPolMov = Nothing : dsPolMov = Nothing
        End Try
        frmAP_Menu.ts1.Text = sTit
        frmAP_Menu.ts2.Text = "Cambiando al ejercicio " & CStr(iEjer + 1)
        ' The value of AP_DBg_EMA is kept so the switch can be checked against it afterwards.
        Dim sEMA As String = AP_DBg_EMA
        If Application.OpenForms.OfType(Of Form)().Contains(frmPol_Cierre_Ini) Then : frmPol_Cierre_Ini.Close() : End If
        Me.Hide()
        ' boCerrarForm makes any later attempt to show this form close it instead.
        boCerrarForm = True
        frmAP_Menu.tsmi_Pol_Cierre.Checked = False

        ' A True result from the switch closes this form and then calls pfrEMA_Cerrar_Total.
        If pfrEM_CambiaEjercicio(iEjer + 1, True, Me.Name) Then
            subCerrarConError("No ha sido posible cambiar el ejercicio")
            pfrEMA_Cerrar_Total()
            Exit Sub
        End If
        If sEMA <> AP_DBg_EMA Then
            subCerrarConError("No ha sido posible cambiar el ejercicio")
            Exit Sub
        ElseIf iEjer = AP_Ejercicio Or iEjer + 1 <> AP_Ejercicio Then
            subCerrarConError("No ha sido posible cambiar el ejercicio")
            Exit Sub
        End If
        ' The exercise combo of the menu is moved to the new year; when that year is not in the
        ' list, it falls back to the first entry.
        If frmAP_Menu.cbEjercicio.Text = AP_Ejercicio Then
        Else
            Dim idx As Integer = frmAP_Menu.cbEjercicio.FindStringExact(AP_Ejercicio.ToString)
            If idx < 0 Then idx = 0
            frmAP_Menu.cbEjercicio.SelectedIndex = idx
        End If
        frmAP_Menu.ts2.Text = "Verificando datos de los Saldos Iniciales del ejercicio " & AP_Ejercicio
        ' The opening entry of the new year is NumPoliza 1, TipoPoliza 'INI' in period -1.
        Dim sCad As String = "NumPoliza = 1 AND TipoPoliza = 'INI' AND Periodo = -1"
        If pfrPol_DataSet(adPol, dsPol, sCad) Then
            subCerrarConError("")
            Exit Sub
        Else
            IdPoliza = 0
            Dim cm1CBP As New OleDbCommandBuilder(adPol)
            Dim drPol As DataRow

            If dsPol.Tables("Poliza").Rows.Count > 0 Then
                drPol = dsPol.Tables("Poliza").Rows(0)
                ' A FechaRegistro on or after January 1 of the new year means the opening balances
                ' were already loaded, so the existing screen is shown and nothing is written.
                If drPol.Item("FechaRegistro") >= DateSerial(AP_Ejercicio, 1, 1) Then
                    subCerrarConError("Los Saldos Iniciales ya existe")
                    frmPol_SdoIni.MdiParent = frmAP_Menu
                    frmPol_SdoIni.Show()
                    Exit Sub
                Else
                    ' A header that already exists is marked with ClasePoliza 'CIE' before it is
                    ' reused.
                    If drPol.Item("ClasePoliza") <> "CIE" Then
                        Try
                            drPol.BeginEdit()
                            drPol.Item("ClasePoliza") = "CIE"
                            drPol.EndEdit()

                            adPol.Update(dsPol, "Poliza")
                            dsPol.AcceptChanges()
                        Catch ex As Exception
                            subCerrarConError("Error al guardar los datos iniciales de la póliza de saldos iniciales" & vbCrLf & _
                                              ex.Message)
                            Exit Sub
                        End Try
                    End If
                    IdPoliza = drPol.Item("IdPoliza")

                    ' The old lines of the reused header are detached in one SQL update by zeroing
                    ' their IdPoliza, IdCta and amounts.
                    sCad = "UPDATE Poliza_Movimiento SET IdPoliza = 0, " & _
                        "IdCta = 0, Concepto = '-', Debe = 0, Haber = 0, Moneda = 'MXP', TipCamb = 0, " & _
                        "IdMovCFDI = 0, IdMovComplFA = 0, IdMovComplPA = 0 WHERE " & _
                        "(IdPoliza = " & CStr(IdPoliza) & ")"
                    Dim cm As New OleDbCommand(sCad.ToString, cnnEMA)
                    cm.ExecuteNonQuery()
                End If
            Else
                ' Without a header, one is created dated January 1 of the new year, with the
                ' 1900-01-01 FechaRegistro that marks it as unsaved.
                Try
                    drPol = dsPol.Tables("Poliza").NewRow

                    drPol.BeginEdit()
                    drPol.Item("NumPoliza") = 1
                    drPol.Item("TipoPoliza") = "INI"
                    drPol.Item("Periodo") = -1
                    drPol.Item("ClasePoliza") = "CIE"
                    drPol.Item("FechaPoliza") = New Date(AP_Ejercicio, 1, 1)
                    drPol.Item("Concepto") = "-"
                    drPol.Item("Mes") = -1
                    drPol.Item("Ejercicio") = AP_Ejercicio
                    drPol.Item("FechaRegistro") = DateSerial(1900, 1, 1)
                    drPol.Item("TipoSAT") = "-"
                    drPol.Item("IdUsuarioAlta") = 0
                    drPol.Item("IdUsuarioUMod") = 0
                    drPol.Item("FechaUMod") = DateSerial(1900, 1, 1)
                    drPol.Item("Moneda") = "MXP"
                    drPol.Item("TipoCambio") = 1
                    drPol.Item("NumUnIdenPol") = "-"
                    drPol.Item("IdPol_RefIE") = 0
                    drPol.EndEdit()

                    dsPol.Tables("Poliza").Rows.Add(drPol)

                    adPol.Update(dsPol, "Poliza")
                    dsPol.AcceptChanges()

                    drPol = dsPol.Tables("Poliza").Rows(0)
                    ' When the key did not come back, the header is read again; the FechaRegistro
                    ' of 1900-01-01 in the filter picks out the row just inserted.
                    If drPol.Item("IdPoliza") = 0 Then
                        adPol.Dispose()
                        dsPol.Dispose()
                        adPol = Nothing
                        dsPol = Nothing
                        drPol = Nothing
                        sCad = "NumPoliza = 1 AND TipoPoliza = 'INI' AND Periodo = -1 AND FechaRegistro = " & pffFecha_Busq(DateSerial(1900, 1, 1), False)
                        If pfrPol_DataSet(adPol, dsPol, sCad) Then
                            subCerrarConError("")
                            Exit Sub
                        End If
                        If dsPol Is Nothing OrElse dsPol.Tables("Poliza").Rows.Count = 0 Then
                            subCerrarConError("No ha sido posible seleccionar la captura del Saldo Inicial seleccionada, intente nuevamente")
                            Exit Sub
                        End If
                        drPol = dsPol.Tables("Poliza").Rows(0)
                    End If
                Catch ex As Exception
                    subCerrarConError("Error al guardar los datos iniciales de la póliza de saldos iniciales" & vbCrLf & _
                                      ex.Message)
                    Exit Sub
                End Try
            End If
            ' The movement table is loaded with the filter "IdPoliza = -1" and serves as the
            ' target for the new lines.
            sCad = "IdPoliza = -1"
            If pfrPolMov_DataSet(adPolMov, dsPolMov, sCad) Then
                subCerrarConError("")
                Exit Sub
            End If

            frmAP_Menu.ts1.Text = sTit
            frmAP_Menu.ts2.Text = "Verificando Catálogo de Cuentas"
            'Verificando el Catálogo de Cuentas
            Dim adCC As New OleDbDataAdapter
            Dim dsCC2 As New DataSet
            ' dsCC2 holds the catalog of the new, now current, exercise, and it must contain at
            ' least one row.
            If pfrCC_Afectables(True, Me.Name) Then subCerrarConError("") : Exit Sub
            If pfrCC_DataSet(adCC, dsCC2) Then subCerrarConError("") : Exit Sub
            If dsCC2.Tables("Catalogo_Cuentas").Rows.Count < 1 Then subCerrarConError("No existen cuentas afectables en el Catálogo de Cuentas actual, favor de verificar...") : Exit Sub

            Dim dr() As DataRow
            Dim boCargoInicial As Boolean = False
            ' One opening line per account with a non-zero final balance; the menu status text
            ' shows progress, and DoEvents keeps the screen painted during the loop.
            For i As Integer = 0 To iBal - 1
                frmAP_Menu.ts2.Text = "Cargando cuentas en los saldos iniciales (" & i & " / " & iBal & ")"
                Application.DoEvents()
                ' The account is matched between the two years by its NumCta, not by IdCta.
                dr = dsCC2.Tables("Catalogo_Cuentas").Select("NumCta = '" & aBal(i).NumCta & "'")
                If dr Is Nothing Or dr.Length = 0 Then
                    Try
                        frmAP_Menu.ts2.Text = "Cargando cuentas en los saldos iniciales (" & i & " / " & iBal & ") - Creando Cuenta """ & aBal(i).NumCta & """  " & aBal(i).NomCta
                        dr = dsCC2.Tables("Catalogo_Cuentas").Select("NumCta = '" & aBal(i).NumCta & "'")

                        ' A missing account is rebuilt from the old year's row found by IdCta: its
                        ' RFC, CodAgrup, CtaEspecial and associated account are copied.
                        Dim drCC2 As DataRow = dsCC.Tables("Catalogo_Cuentas").Rows.Find(aBal(i).IdCta)
                        If drCC2 Is Nothing Then
                            subCerrarConError("No se puede localizar la Cuenta Afectable " & aBal(i).NumCta & "  " & aBal(i).NomCta & " en el ejercicio " & AP_Ejercicio)
                            Exit Sub
                        End If
                        Dim idSubCtaDe As Long = drCC2.Item("IdSubCtaDe")
                        Dim sRFC As String = drCC2.Item("RFC")
                        Dim sCoAgr As String = drCC2.Item("CodAgrup")
                        Dim sCtaEsp As String = drCC2.Item("CtaEspecial")
                        Dim sIdCtaAsoc As String = drCC2.Item("IdCtaAsoc")
                        ' When IdCtaAsoc is not 0, the associated account's NumCta is looked up in
                        ' the new catalog and the new IdCta replaces the old id; the value becomes
                        ' 0 when either lookup fails.
                        If sIdCtaAsoc <> 0 Then
                            drCC2 = dsCC.Tables("Catalogo_Cuentas").Rows.Find(sIdCtaAsoc)
                            If Not drCC2 Is Nothing Then
                                dr = dsCC2.Tables("Catalogo_Cuentas").Select("NumCta = '" & drCC2.Item("NumCta") & "'")
                                If dr Is Nothing Or dr.Length = 0 Then
                                    sIdCtaAsoc = 0
                                Else
                                    sIdCtaAsoc = dr(0).Item("IdCta")
                                End If
                            Else
                                sIdCtaAsoc = 0
                            End If

                        End If

                        ' The parent account (IdSubCtaDe) of the old year must exist, and so must
                        ' its NumCta in the new catalog; the new account is created under that
                        ' parent, dr(0).
                        drCC2 = dsCC.Tables("Catalogo_Cuentas").Rows.Find(idSubCtaDe)
                        If drCC2 Is Nothing Then
                            subCerrarConError("No se puede localizar la Cuenta Afectable """ & aBal(i).NumCta & """  " & aBal(i).NomCta & " en el ejercicio " & AP_Ejercicio)
                            Exit Sub
                        End If

                        dr = dsCC2.Tables("Catalogo_Cuentas").Select("NumCta = '" & drCC2.Item("NumCta") & "'")
                        If dr Is Nothing Or dr.Length = 0 Then
                            subCerrarConError("No se puede localizar la Cuenta de Acumulable """ & drCC2.Item("NumCta") & """  " & drCC2.Item("NomCta") & " en el ejercicio " & AP_Ejercicio & vbCrLf & _
                                              "Esa cuenta es necesaria para crear la Cuenta Afectable " & Chr(34) & aBal(i).NumCta & Chr(34) & "  " & aBal(i).NomCta & " en el ejercicio " & AP_Ejercicio)
                            Exit Sub
                        End If

                        idSubCtaDe = 0
                        pfrCC_CreaCuenta(dr(0), adCC, dsCC2, aBal(i).NumCta, aBal(i).NomCta, sRFC, sCoAgr, sCtaEsp, idSubCtaDe, CLng(sIdCtaAsoc), False)

                        ' The catalog is queried again to confirm that the account now exists
                        ' before a line is written against it.
                        dr = dsCC2.Tables("Catalogo_Cuentas").Select("NumCta = '" & aBal(i).NumCta & "'")
                        If dr Is Nothing Or dr.Length = 0 Then
                            subCerrarConError("No ha sido posible crear la Cuenta Afectable " & Chr(34) & aBal(i).NumCta & Chr(34) & "  " & aBal(i).NomCta & " en el ejercicio " & AP_Ejercicio)
                            Exit Sub
                        End If

                    Catch ex As Exception
                        subCerrarConError("No ha sido posible crear la Cuenta Afectable " & Chr(34) & aBal(i).NumCta & Chr(34) & "  " & aBal(i).NomCta & " en el ejercicio " & AP_Ejercicio & vbCrLf & _
                                          ex.Message)
                        Exit Sub
                    End Try
                Else
                    ' An account that exists in the new year but is not Afectable stops the
                    ' process.
                    If Not dr(0).Item("Afectable") Then
                        subCerrarConError("La Cuenta " & aBal(i).NumCta & "  " & aBal(i).NomCta & " no es AFECTABLE en el ejercicio " & AP_Ejercicio)
                        Exit Sub
                    End If
                End If

                Try
                    Dim dSa As Double = 0 : Dim hSa As Double = 0
                    ' The debtor balance goes to Debe and the creditor balance to Haber; an empty
                    ' string leaves that side at 0.
                    If aBal(i).SdoFin_Acreed <> "" Then : hSa = CVDoble(aBal(i).SdoFin_Acreed) : End If
                    If aBal(i).SdoFin_Deudor <> "" Then : dSa = CVDoble(aBal(i).SdoFin_Deudor) : End If

                    Dim cmCBPM As New OleDbCommandBuilder(adPolMov)
                    Dim drPolMov As DataRow = dsPolMov.Tables("Poliza_Movimiento").NewRow
                    drPolMov.BeginEdit()
                    ' Each line takes the header's IdPoliza, Moneda and TipoCambio, and it is
                    ' marked verified.
                    drPolMov.Item("IdPoliza") = drPol.Item("IdPoliza")
                    drPolMov.Item("IdCta") = dr(0).Item("IdCta")
                    drPolMov.Item("Concepto") = "-"
                    drPolMov.Item("Debe") = dSa
                    drPolMov.Item("Haber") = hSa
                    drPolMov.Item("Moneda") = drPol.Item("Moneda")
                    drPolMov.Item("TipCamb") = drPol.Item("TipoCambio")
                    drPolMov.Item("MovVerif") = True
                    drPolMov.Item("IdMovCFDI") = 0
                    drPolMov.Item("IdMovComplFA") = 0
                    drPolMov.Item("IdMovComplPA") = 0
                    drPolMov.EndEdit()

                    dsPolMov.Tables("Poliza_Movimiento").Rows.Add(drPolMov)

                    ' Each line is written as soon as it is built, so lines written before a later
                    ' error stay in the table.
                    adPolMov.Update(dsPolMov, "Poliza_Movimiento")
                    dsPolMov.AcceptChanges()
                Catch ex As Exception
                    subCerrarConError("No ha sido posible crear el movimiento de la Cuenta " & Chr(34) & aBal(i).NumCta & Chr(34) & "  " & aBal(i).NomCta & " en el ejercicio " & AP_Ejercicio & vbCrLf & _
                                        ex.Message)
                    Exit Sub
                End Try
            Next
            aBal = Nothing

            Try
                Dim cmCBP As New OleDbCommandBuilder(adPol)
                drPol.BeginEdit()
                ' Setting FechaRegistro to now marks the opening entry as loaded, so a second run
                ' stops at the check against January 1.
                drPol.Item("Concepto") = "Saldos Iniciales cargados desde el Cierre del Ejercicio " & iEjer
                drPol.Item("FechaRegistro") = Date.Now
                drPol.EndEdit()

                adPol.Update(dsPol, "Poliza")
                dsPol.AcceptChanges()
            Catch ex As Exception
                subCerrarConError("Error al guardar los datos de los Saldos Iniciales" & vbCrLf & _
                                  ex.Message)
                Exit Sub
            End Try
            frmAP_Menu.ts2.Text = "Recalculando saldos del ejercicio"
            ' Balances of the new exercise are recalculated after the opening entry is complete.
            pfrPol_VerifSaldos(False)
        End If

        ' The opening-balance screen is shown inside the main window before this form closes and
        ' is disposed.
        frmPol_SdoIni.MdiParent = frmAP_Menu
        frmPol_SdoIni.Show()

        frmAP_Menu.Enabled = True
        frmAP_Menu.ts2.Text = "Saldos Iniciales cargados desde el Cierre del Ejercicio " & iEjer
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Common exit for subPasarSaldos after the form has been hidden: it shows the message when
    ''' there is one, closes and disposes the form, and enables the main menu again.
    ''' </summary>
    Private Sub subCerrarConError(ByVal sError As String)
        If sError <> "" Then
            MsgBox(sError, MsgBoxStyle.Critical, Text)
        End If
        Close()
        Me.Dispose()
        frmAP_Menu.Enabled = True
    End Sub
#End Region

End Class

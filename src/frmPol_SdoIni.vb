' Edits the opening-balance entry of the current fiscal year, a Poliza row with TipoPoliza 'INI',
' and its movements. subCtrIni loads the header into dsPol, its movements into dsPolMov and the
' postable accounts into dsCC, then copies the movements into grdPoliza. iEstado drives the
' screen: 0 shows the entry read-only, 1 edits it after cmdModificar, and 3 starts a new one when
' no header exists or its registration date falls before the year. subVerificarEstado applies that
' state to buttons, text boxes and columns. Grid edits pass through the editing-control handlers,
' grdPoliza_Validating and subVerificarTotales, and cmdGuardar hands them to subGuardarPoliza.
Imports System.ComponentModel
Imports System.Data.OleDb
Public Class frmPol_SdoIni
    ''' <summary>
    ''' Re-entrancy flag shared by most handlers: code that writes grid cells sets it, so the
    ''' Validating and SelectedIndexChanged events those writes raise return at once. Each path that
    ''' sets it must clear it again, or later edits are ignored.
    ''' </summary>
    Dim boEnProceso As Boolean = False
    ''' <summary>
    ''' When True, the Closing handler closes without asking about unsaved changes. Load sets it
    ''' while subCtrIni runs, and Timer1 and subActualizar set it before closing on their own.
    ''' </summary>
    Dim boGuardado As Boolean = False
    Dim boMostrarOpc As Boolean = False
    ''' <summary>
    ''' Set by grd_PreviewKeyDown after it has already moved the cell for an Enter, so the KeyDown
    ''' that follows for the same key swallows it instead of moving again; Timer3 clears it if no
    ''' KeyDown arrives.
    ''' </summary>
    Dim boKeyPress As Boolean = False
    ''' <summary>
    ''' Row index and column name that Timer4 selects on its next tick, after a combo selection has
    ''' finished.
    ''' </summary>
    Dim iFilaSelect As Integer = 0
    Dim sCampoTab As String = ""

    ''' <summary>
    ''' Key of the loaded header row, or 0 when none exists. cmdPol_Eliminar and the Ctrl+Alt+E
    ''' reset in tx_KeyDown use it, and cmdPDF uses it to build the PDF.
    ''' </summary>
    Private IdPoliza As Long
    Private fPoliza As Date
    ''' <summary>
    ''' 0 = view only, 1 = editing an existing entry, 3 = new entry (set by subCtrIni). The Closing
    ''' prompt fires for any value above 0, and cmdDeshacer closes the form instead of reloading
    ''' when it is 2 or more.
    ''' </summary>
    Private iEstado As Integer
    ''' <summary>
    ''' True when the loaded header's ClasePoliza is "CIE"; cmdModificar then asks for an extra
    ''' confirmation before editing.
    ''' </summary>
    Private boPoliza_Cierre As Boolean

    ''' <summary>
    ''' Filled by pfrPol_DataSet and pfrPolMov_DataSet; cmdPol_Eliminar writes the header back
    ''' through adPol and disposes all four.
    ''' </summary>
    Private adPol As OleDbDataAdapter
    Private dsPol As DataSet
    Private adPolMov As OleDbDataAdapter
    Private dsPolMov As DataSet
    ''' <summary>
    ''' Postable accounts (Afectable = -1), bound to both account combo columns and searched by
    ''' IdCta in subActualizar.
    ''' </summary>
    Private dsCC As DataSet

    ''' <summary>
    ''' The Resize handler is attached here; Load also calls it once directly after a successful
    ''' load.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler Me.Resize, AddressOf frmPol_SdoIni_Resize
    End Sub

    ''' <summary>
    ''' The caption label is found by name: "lb" plus the control name from its third character on,
    ''' with a trailing 1 or 2 dropped, so cbFlujo2 and cbFlujo both resolve to lbFlujo.
    ''' </summary>
    Private Sub cb_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFlujo.GotFocus
        Dim cb As ComboBox = DirectCast(sender, System.Windows.Forms.ComboBox)
        Dim sLb = "lb" & Mid(cb.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then sLb = Mid(sLb, 1, sLb.Length - 1)
        Dim lb As Label = DirectCast(cb.Parent.Controls(sLb), Label)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)

    End Sub
    ''' <summary>
    ''' Enter moves focus to the next control in tab order, and Shift+Enter moves to the previous
    ''' one. The key is suppressed so the combo does not act on it.
    ''' </summary>
    Private Sub cb_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cbFlujo.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim SelectBackwards As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
            Me.SelectNextControl(DirectCast(Me.ActiveControl, ComboBox), Not SelectBackwards, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub cb_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFlujo.LostFocus
        Dim cb As ComboBox = DirectCast(sender, System.Windows.Forms.ComboBox)
        Dim sLb = "lb" & Mid(cb.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then sLb = Mid(sLb, 1, sLb.Length - 1)
        Dim lb As Label = DirectCast(cb.Parent.Controls(sLb), Label)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    Private Sub cb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFlujo.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        Dim loContr As ComboBox = DirectCast(sender, ComboBox)
        If loContr.Items.Count < 0 Then Exit Sub
        If loContr.SelectedIndex < 0 Then Exit Sub

        boEnProceso = False
    End Sub
    Private Sub cb_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cbFlujo.Validating
        If boEnProceso Then
            Exit Sub
        End If
        Dim loContr As ComboBox = DirectCast(sender, ComboBox)

        If loContr.SelectedIndex < 0 Then
            If loContr.Items.Count < 0 Then
            End If
        End If
    End Sub
    Private Sub chkTipoMoneda_CheckedChanged(sender As Object, e As EventArgs) Handles chkTipoMoneda.CheckedChanged

    End Sub
    ''' <summary>
    ''' With text in the active control, that text is copied. With an empty control, only the grid's
    ''' current cell is copied, using its formatted value so an account id comes out as the shown
    ''' number or name; anything else beeps.
    ''' </summary>
    Private Sub cmdCopiar_Click(sender As Object, e As EventArgs) Handles cmdCopiar.Click
        If ActiveControl.Text Is Nothing OrElse ActiveControl.Text = "" Then
            If ActiveControl.Name = grdPoliza.Name Then
                Dim grd As DataGridView = DirectCast(ActiveControl, DataGridView)
                If Not grd.CurrentCell Is Nothing AndAlso Not grd.CurrentCell.FormattedValue Is Nothing Then
                    If grd.CurrentCell.FormattedValue <> "" Then
                        System.Windows.Forms.Clipboard.Clear()
                        System.Windows.Forms.Clipboard.SetText(grd.CurrentCell.FormattedValue.ToString)
                        Exit Sub
                    End If
                End If
            End If
            Beep()
        Else
            System.Windows.Forms.Clipboard.Clear()
            System.Windows.Forms.Clipboard.SetText(ActiveControl.Text)
        End If
    End Sub
    ''' <summary>
    ''' Works like cmdCopiar_Click, and then empties an enabled text control. A grid cell is copied
    ''' but never cleared.
    ''' </summary>
    Private Sub cmdCortar_Click(sender As Object, e As EventArgs) Handles cmdCortar.Click
        If ActiveControl.Text Is Nothing OrElse ActiveControl.Text = "" Then
            If ActiveControl.Name = grdPoliza.Name Then
                Dim grd As DataGridView = DirectCast(ActiveControl, DataGridView)
                If Not grd.CurrentCell Is Nothing AndAlso Not grd.CurrentCell.FormattedValue Is Nothing Then
                    If grd.CurrentCell.FormattedValue <> "" Then
                        System.Windows.Forms.Clipboard.Clear()
                        System.Windows.Forms.Clipboard.SetText(grd.CurrentCell.FormattedValue.ToString)
                        Exit Sub
                    End If
                End If
            End If
            Beep()
        Else
            System.Windows.Forms.Clipboard.Clear()
            System.Windows.Forms.Clipboard.SetText(ActiveControl.Text)
            If ActiveControl.Enabled Then ActiveControl.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' A new entry (iEstado 3) is dropped by setting iEstado to 0 before Close, so the Closing
    ''' handler does not ask. Otherwise subCtrIni reloads header and movements from the database,
    ''' discarding grid edits.
    ''' </summary>
    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        If iEstado >= 2 Then
            iEstado = 0
            Close()
        Else
            subCtrIni()
        End If
    End Sub
    ''' <summary>
    ''' Button 1 shows the panel and button 2 hides it, chosen by comparing the sender's name.
    ''' </summary>
    Private Sub cmdFlujo_Efectivo_Click(sender As Object, e As EventArgs) Handles cmdFlujo_Efectivo1.Click, cmdFlujo_Efectivo2.Click
        panFlujo_Efectivo.Visible = sender.Name = cmdFlujo_Efectivo1.Name
    End Sub
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        subGuardarPoliza()
    End Sub
    ''' <summary>
    ''' Refused when the fiscal year is closed. An entry produced by the year-end close
    ''' (boPoliza_Cierre) needs an explicit Yes, with No as the default button.
    ''' </summary>
    Private Sub cmdModificar_Click(sender As Object, e As EventArgs) Handles cmdModificar.Click
        If AP_Cierre_Ejercicio Then
            MsgBox("El ejercicio actual se encuentra cerrado y no se pueden modificar ni elaborar nuevas pólizas", vbCritical, Me.Text)
            Exit Sub
        End If
        If boPoliza_Cierre Then
            If MsgBox("Los Saldos Iniciales han sido generados por el cierre del ejercicio anterior y no debe ser modificada para mantener la integridad de la contablidad" & vbNewLine &
                      "¿ Desea modificar la póliza de todas maneras ?", vbCritical + vbYesNo + vbDefaultButton2, Me.Text) = vbNo Then
                Exit Sub
            End If
        End If

        ' Only view mode (0) becomes editing (1); a new entry keeps 3. subVerificarEstado(True)
        ' then unlocks columns, text boxes and buttons.
        If iEstado = 0 Then iEstado = 1
        subVerificarEstado(True)
    End Sub

    ''' <summary>
    ''' The column is kept while the row moves up one. Row 0 is left alone, and the navigation
    ''' buttons are refreshed afterwards.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFila As Integer = grdPoliza.CurrentCell.RowIndex

        If iFila = 0 Then Exit Sub
        iFila -= 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iFila).Cells(iCol)
        subVerificarEstado(False)

    End Sub
    ''' <summary>
    ''' Does nothing in view mode. When no row is current, the first row's account cell becomes
    ''' current so CurrentRow is set.
    ''' </summary>
    Private Sub cmdMov_Elim_Click(sender As Object, e As EventArgs) Handles cmdMov_Elim.Click
        If iEstado = 0 Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        If IsNothing(grdPoliza.CurrentRow) Then grdPoliza.CurrentCell = grdPoliza.Rows(0).Cells(colNumCuenta.Index)
        Dim iFila As Integer = grdPoliza.CurrentRow.Index
        If iFila > grdPoliza.Rows.Count - 1 Then iFila = 0
        ' Only a row that already has an account asks for confirmation, with its 1-based number
        ' and account shown; a row without an account is removed silently.
        If Not grdPoliza.Item(colNumCuenta.Index, iFila).Value Is Nothing Then
            If grdPoliza.Item(colNumCuenta.Index, iFila).Value.ToString <> "" Then
                If MsgBox("¿ Deseas eliminar el movimiento # " & iFila + 1 & " correspondiente a la cuenta:   " & grdPoliza.Item(colNumCuenta.Index, iFila).FormattedValue & " " & grdPoliza.Item(colNomCuenta.Index, iFila).FormattedValue & " ?", vbCritical + vbYesNo, Text) = vbNo Then Exit Sub
            End If
        End If
        grdPoliza.Rows.Remove(grdPoliza.Rows(iFila))

        ' After removal the first row is selected, and the totals are recomputed from the rows
        ' left.
        If grdPoliza.Rows.Count > 0 Then grdPoliza.Rows(0).Selected = True
        subVerificarTotales(0, 0)
        boEnProceso = False
    End Sub

    ''' <summary>
    ''' A new row is added only when the grid is empty or the last row already has an account.
    ''' Example: 3 rows with row 2's account blank, so no row is added and row 2's account cell
    ''' becomes current for reuse.
    ''' </summary>
    Private Sub cmdMov_Nuevo_Click(sender As Object, e As EventArgs) Handles cmdMov_Nuevo.Click
        If iEstado = 0 Then Exit Sub
        Dim iFila As Integer = grdPoliza.Rows.Count - 1

        If grdPoliza.Rows.Count = 0 Then
            grdPoliza.Rows.Add()
            iFila = 0
        Else

            If Not grdPoliza.Item(colNumCuenta.Index, iFila).Value Is Nothing Then
                If grdPoliza.Item(colNumCuenta.Index, iFila).Value.ToString <> "" Then
                    grdPoliza.Rows.Add()
                    iFila = grdPoliza.Rows.Count - 1
                End If
            End If
        End If
        boEnProceso = False
        grdPoliza.CurrentCell = grdPoliza.Rows(iFila).Cells(colNumCuenta.Index)
    End Sub
    ''' <summary>
    ''' Jumps to row 0 in the same column and refreshes the navigation buttons; nothing happens when
    ''' already there.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click 'Ir al primer concepto 
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFila As Integer = grdPoliza.CurrentCell.RowIndex

        If iFila = 0 Then Exit Sub
        iFila = 0
        grdPoliza.CurrentCell = grdPoliza.Rows(iFila).Cells(iCol)
        subVerificarEstado(False)
    End Sub
    ''' <summary>
    ''' Moves down one row in the same column; the last row is left alone.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFila As Integer = grdPoliza.CurrentCell.RowIndex

        If iFila = grdPoliza.Rows.Count - 1 Then Exit Sub
        iFila += 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iFila).Cells(iCol)
        subVerificarEstado(False)
    End Sub
    ''' <summary>
    ''' Jumps to the last row in the same column and refreshes the navigation buttons.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFila As Integer = grdPoliza.CurrentCell.RowIndex

        If iFila = grdPoliza.Rows.Count - 1 Then Exit Sub
        iFila = grdPoliza.Rows.Count - 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iFila).Cells(iCol)
        subVerificarEstado(False)
    End Sub
    ''' <summary>
    ''' Replaces, rather than inserts into, the active control's whole text with the clipboard text.
    ''' </summary>
    Private Sub cmdPegar_Click(sender As Object, e As EventArgs) Handles cmdPegar.Click
        If ActiveControl.Enabled Then ActiveControl.Text = System.Windows.Forms.Clipboard.GetText
    End Sub
    ''' <summary>
    ''' Only in view mode. lbElab is shown, emptied and handed to pfPDF_Poliza, and its elaboration
    ''' text is put back afterwards.
    ''' </summary>
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        If iEstado <> 0 Then Exit Sub

        Dim sEst As String = lbElab.Text
        lbElab.Visible = True
        lbElab.Text = ""

        Dim sPDF As String = ""
        pfPDF_Poliza(sPDF, IdPoliza, True, lbElab)

        lbElab.Text = sEst

    End Sub
    ''' <summary>
    ''' Errors from here on jump to L0, which reports them and closes the form.
    ''' </summary>
    Private Sub cmdPol_Eliminar_Click(sender As Object, e As EventArgs) Handles cmdPol_Eliminar.Click
        On Error GoTo L0
        If AP_Cierre_Ejercicio Then
            MsgBox("El ejercicio actual se encuentra cerrado y no se pueden modificar ni elaborar nuevas pólizas", vbCritical, Me.Text)
            Exit Sub
        End If
        If MsgBox("¿ Desea confirmar la eliminación de los Saldos Iniciales del Ejercicio ?", vbYesNo + vbCritical, Me.Text) = vbNo Then Exit Sub

        ' Rows.Find looks the header up by primary key in dsPol; anything but an 'INI' entry stops
        ' the deletion.
        Dim drPol As DataRow = dsPol.Tables("Poliza").Rows.Find(IdPoliza)
        If drPol Is Nothing Then
            MsgBox("No se puede localizar los Saldos Iniciales", vbCritical, Me.Text)
            Exit Sub

        Else
            If drPol("TipoPoliza") <> "INI" Then
                MsgBox("No se puede localizar los Saldos Iniciales. Período incorrecto.", vbCritical, Me.Text)
                Exit Sub
            End If
        End If
        ' When movements exist, they can only be removed in edit mode. The grid is emptied, totals
        ' are recomputed and the now empty entry is saved. If iEstado is still above 0 after the
        ' save, the rest is skipped.
        If grdPoliza.Rows.Count > 0 Then
            If iEstado > 0 Then
                If MsgBox("¿ Desea confirmar la eliminación de los Saldos Iniciales del Ejercicio ?", vbYesNo + vbCritical, Me.Text) = vbNo Then Exit Sub

                grdPoliza.Rows.Clear()
                subVerificarTotales(0, 0)

                subGuardarPoliza()
                If iEstado > 0 Then Exit Sub
            Else
                MsgBox("No se puede eliminar los Saldos Iniciales del Ejercicio", vbCritical, Me.Text)
                Exit Sub

            End If
        Else
            If MsgBox("¿ Desea confirmar la eliminación de los Saldos Iniciales del Ejercicio ?", vbYesNo + vbCritical, Me.Text) = vbNo Then Exit Sub

        End If

        ' Period 1 balances lose their opening amount, and SaldoFinal is recomputed as Debe plus
        ' Haber without it. This runs on the shared cnnEMA connection, outside dsPol.
        Dim sSQL As String = "UPDATE Catalogo_Saldo SET Catalogo_Saldo.Saldo_Inicial = 0, Catalogo_Saldo.SaldoFinal = [Catalogo_Saldo].[Debe]+[Catalogo_Saldo].[Haber] WHERE (Catalogo_Saldo.Periodo = 1)"
        Dim cmd As New OleDbCommand(sSQL.ToString, cnnEMA)
        Dim lngResult As Integer = cmd.ExecuteNonQuery
        pfrCFDI_Eliminar(drPol("IdPoliza"))

        ' The command builder gives adPol the UPDATE command that adPol.Update needs to write the
        ' edited header row.
        Dim Update As OleDbCommandBuilder = New OleDbCommandBuilder(adPol)

        drPol.BeginEdit()
        drPol("Concepto") = "-"
        drPol("TipoSAT") = "-"
        ' Registration and modification dates are set before the fiscal year starts, so the next
        ' subCtrIni finds FechaRegistro earlier than the year's first day and treats the entry as
        ' new (iEstado 3).
        drPol("FechaRegistro") = DateSerial(1900, 1, 1)
        drPol("IdUsuarioAlta") = 0
        drPol("IdUsuarioUMod") = 0
        drPol("FechaUMod") = DateSerial(1900, 1, 1)
        drPol.EndEdit()

        adPol.Update(dsPol, "Poliza")

        dsPol.AcceptChanges()

        ' The adapters and datasets are released before pfaActualiza tells the other open forms
        ' that Poliza data changed and this form closes.
        adPolMov.Dispose()
        adPolMov = Nothing
        dsPolMov.Dispose()
        dsPolMov = Nothing
        adPol.Dispose()
        adPol = Nothing
        dsPol.Dispose()
        dsPol = Nothing

        pfaActualiza("Poliza", Me.Name)
        Me.Close()
        Exit Sub
' Any runtime error above lands here; the message shows the error number and description, then the
' form closes.
L0:
        MsgBox("Error al eliminar los Saldos Iniciales" & vbNewLine &
                "Error # " & Err.Number & "; " & Err.Description, vbCritical, Me.Text)
        Resume L2
L2:     Me.Close()
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
    Private Sub dt_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dt As DateTimePicker = DirectCast(sender, System.Windows.Forms.DateTimePicker)
        Dim sLb = "lb" & Mid(dt.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then sLb = Mid(sLb, 1, sLb.Length - 1)
        Dim lb As Label = DirectCast(dt.Parent.Controls(sLb), Label)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Asks before leaving only while editing (iEstado above 0) without a save. No keeps the form
    ''' open; otherwise the menu item that opened it is unchecked.
    ''' </summary>
    Private Sub frmPol_Alta_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If iEstado > 0 And Not boGuardado Then
            If MsgBox("No se han guardado las modificaciones realizadas a la pantalla de " & Me.Text & vbNewLine &
                      "¿ Desea salir sin guardar las modificaciones realizadas ?", vbCritical + vbYesNo + vbQuestion, Me.Text) = vbNo Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        frmAP_Menu.tsmi_CC_SdoIni.Checked = False
    End Sub

    ''' <summary>
    ''' subCtrIni returns True on failure. In that case every top-level panel and the toolbar are
    ''' hidden, and Timer1 closes the form on its first tick, after Load has returned, instead of
    ''' closing from inside Load.
    ''' </summary>
    Private Sub frmPol_Alta_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        boGuardado = True
        If subCtrIni() Then
            For Each pm As Panel In Controls.OfType(Of Panel)()
                pm.Visible = False
            Next
            ts1.Visible = False
            Me.Timer1.Enabled = True
        Else
            boGuardado = False
            Call frmPol_SdoIni_Resize(sender, e)
            frmAP_Menu.tsmi_CC_SdoIni.Checked = True
        End If
        Exit Sub
' Error 94 resumes at the next statement. Any other error is reported and Load ends without the
' Resize call or the menu check.
L0:     If Err.Number = 94 Then Resume Next
        MsgBox("Error al cargar los datos de la pantalla " & Me.Text & vbNewLine &
                "Error # " & Err.Number & "; " & Err.Description, vbCritical, Me.Text)
        Resume L2
L2:
    End Sub
    ''' <summary>
    ''' Handles a selection in either account combo. Both account columns store IdCta (their
    ''' ValueMember), so the chosen id is written to both cells and the number and name stay paired.
    ''' </summary>
    Private Sub grd_cb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If boEnProceso Then Exit Sub
        Dim cb As ComboBox = DirectCast(sender, System.Windows.Forms.ComboBox)
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub
        Dim iCol As Integer = cb.SelectedIndex
        If iCol < 0 Then Exit Sub
        ' While the combo is still binding, SelectedValue can be the DataRowView itself rather
        ' than an id; that case is ignored.
        If cb.SelectedValue.ToString = "System.Data.DataRowView" Then Exit Sub
        ' From here iCol holds the current row index, not a column.
        iCol = grdPoliza.CurrentRow.Index
        Try
            boEnProceso = True
            ' The id goes in as text: Mono parses the text of the cell being edited with the
            ' converter of the value it holds (see grdPoliza_EditingControlShowing).
            If cb.SelectedValue <> grdPoliza.Rows(iCol).Cells(colNomCuenta.Name).Value Then grdPoliza.Rows(iCol).Cells(colNomCuenta.Name).Value = cb.SelectedValue.ToString
            If cb.SelectedValue <> grdPoliza.Rows(iCol).Cells(colNumCuenta.Name).Value Then grdPoliza.Rows(iCol).Cells(colNumCuenta.Name).Value = cb.SelectedValue.ToString
            boEnProceso = False
            ' Focus is moved to the Concepto cell of the same row by Timer4, once the combo's own
            ' event has finished.
            iFilaSelect = iCol
            sCampoTab = colConcepto.Name
            Me.Timer4.Enabled = True
        Catch ex As Exception
            MsgBox("Error al validar los datos de la selección de la cuenta" & ex.Message, vbCritical, Text)
            boEnProceso = False
        End Try

    End Sub
    Private Sub grd_cb_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If boEnProceso Then
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Enter inside an editing control moves the cell. Plain Enter goes one column right, and from
    ''' a non-empty Debe cell two columns right. Past the last column it goes to the account number
    ''' column of the next row, and past the last row it goes back to row 0. Shift+Enter goes one
    ''' column left but never below column 1.
    ''' </summary>
    Private Sub grd_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' An Enter already handled by grd_PreviewKeyDown is only swallowed here, so the cell
            ' moves once per key press.
            If boKeyPress Then
                e.Handled = True
                e.SuppressKeyPress = True
                boKeyPress = False
                Exit Sub
            End If
            Dim SelectBackwards As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
            Dim iFila As Integer = grdPoliza.CurrentCell.RowIndex
            Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
            If SelectBackwards Then
                iCol -= 1 : If iCol < 1 Then iCol = 1
            Else
                If iCol = colDebe.Index Then
                    If Not IsNothing(grdPoliza.CurrentCell.Value) AndAlso Not grdPoliza.CurrentCell.Value.ToString = "" Then
                        iCol = iCol + 2
                    Else
                        iCol += 1
                    End If
                Else
                    iCol += 1
                End If
                ' Example: on the last column of the last row (index n-1), iCol goes back to
                ' colNumCuenta and iFila becomes n, which the check below turns into 0.
                If Not iCol < grdPoliza.ColumnCount Then
                    iCol = colNumCuenta.Index
                    If grdPoliza.RowCount > iFila Then iFila += 1
                End If
            End If
            If iFila > grdPoliza.RowCount - 1 Then iFila = 0
            grdPoliza.CurrentCell = grdPoliza.Rows(iFila).Cells(iCol)

            e.Handled = True
            e.SuppressKeyPress = True

        End If
    End Sub


    ''' <summary>
    ''' KeyData must equal plain Enter, so a Shift+Enter never enters this branch. The movement
    ''' follows the rules of grd_KeyDown.
    ''' </summary>
    Private Sub grd_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
        If e.KeyData = Keys.Enter Then
            Dim SelectBackwards As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
            Dim iFila As Integer = grdPoliza.CurrentCell.RowIndex
            Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
            If SelectBackwards Then
                iCol -= 1 : If iCol < 1 Then iCol = 1
            Else
                If iCol = colDebe.Index Then
                    If Not IsNothing(grdPoliza.CurrentCell.Value) AndAlso Not grdPoliza.CurrentCell.Value.ToString = "" Then
                        iCol = iCol + 2
                    Else
                        iCol += 1
                    End If
                Else
                    iCol += 1
                End If
                If Not iCol < grdPoliza.ColumnCount Then
                    iCol = colNumCuenta.Index
                    If grdPoliza.RowCount > iFila Then iFila += 1
                End If
            End If
            ' IsInputKey keeps Enter for the control. boKeyPress and Timer3 then let the KeyDown
            ' that follows for the same key be swallowed.
            e.IsInputKey = True
            boKeyPress = True
            Timer3.Enabled = True
            If iFila > grdPoliza.RowCount - 1 Then iFila = 0
            grdPoliza.CurrentCell = grdPoliza.Rows(iFila).Cells(iCol)
        End If
    End Sub

    ''' <summary>
    ''' Validating of the editing text box runs the same checks as the grid's own Validating, with
    ''' the cancel argument passed through.
    ''' </summary>
    Private Sub grd_tx_CellValidating(sender As Object, e As CancelEventArgs)
        Call grdPoliza_Validating(sender, e)
    End Sub
    Private Sub grd_tx_Enter(sender As Object, e As EventArgs)
        Call grdPoliza_CellEnter(sender, Nothing)
    End Sub
    Private Sub grd_tx_Leave(sender As Object, e As EventArgs)
        Call grdPoliza_CellLeave(sender, Nothing)
    End Sub
    ''' <summary>
    ''' A typed account is resolved to its id before the shared column checks run; those checks get
    ''' Nothing, so they cannot cancel the edit themselves.
    ''' </summary>
    Private Sub grdPoliza_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles grdPoliza.CellValidating
        If TypeOf (sender) Is ComboBox Then
            Exit Sub
        End If
        ' A typed account becomes its id; text that is no account is refused.
        subPol_CuentaTecleadaId(grdPoliza, e, dsCC, colNumCuenta, colNomCuenta)
        If e.Cancel Then Exit Sub
        Call grdPoliza_Validating(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Mono's combo cell shows the value it holds, not the list's text for it: the account id is
    ''' shown as its account's number or name.
    ''' </summary>
    Private Sub grdPoliza_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grdPoliza.CellFormatting
        subPol_CuentaFormato(e, dsCC, colNumCuenta, colNomCuenta)
    End Sub

    ''' <summary>
    ''' The grid reuses its editing controls from cell to cell, so each handler is removed before it
    ''' is added and is never attached twice. A combo is set to DropDown style so text can be typed,
    ''' and is prepared by subPol_CuentaEditor.
    ''' </summary>
    Private Sub grdPoliza_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles grdPoliza.EditingControlShowing
        If e.Control Is Nothing Then Exit Sub

        If TypeOf e.Control Is ComboBox Then
            Dim cb As ComboBox = TryCast(e.Control, ComboBox)
            cb.DropDownStyle = ComboBoxStyle.DropDown
            subPol_CuentaEditor(cb, grdPoliza.CurrentCell, boEnProceso, True)
            If Not cb Is Nothing Then
                RemoveHandler cb.SelectedIndexChanged, AddressOf grd_cb_SelectedIndexChanged
                AddHandler cb.SelectedIndexChanged, AddressOf grd_cb_SelectedIndexChanged
                RemoveHandler cb.KeyDown, AddressOf grd_KeyDown
                AddHandler cb.KeyDown, AddressOf grd_KeyDown
                RemoveHandler cb.DropDown, AddressOf grd_cb_DropDown
                AddHandler cb.DropDown, AddressOf grd_cb_DropDown
                cb.BackColor = Drawing.Color.Cyan
            End If
            Exit Sub
        ElseIf TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim tx As DataGridViewTextBoxEditingControl = TryCast(e.Control, DataGridViewTextBoxEditingControl)
            If Not tx Is Nothing Then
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
                RemoveHandler tx.KeyPress, AddressOf tx_KeyPress
                AddHandler tx.KeyPress, AddressOf tx_KeyPress
                tx.BackColor = Drawing.Color.Cyan
            End If

        End If

    End Sub
    ''' <summary>
    ''' Keeps the totals and difference boxes under the Debe and Haber columns. Haber's box sits 10
    ''' pixels from the panel's right edge, Debe's box 1 pixel to its left, and the labels 1 pixel
    ''' further left.
    ''' </summary>
    Private Sub grdPoliza_ColumnWidthChanged(sender As Object, e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles grdPoliza.ColumnWidthChanged
        If e.Column.Name = colDebe.Name Or e.Column.Name = colHaber.Name Then
            txTot_Poliza2.Width = colHaber.Width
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
    ''' <summary>
    ''' Each cell entered refreshes the navigation buttons and is painted cyan as the focus mark.
    ''' </summary>
    Private Sub grdPoliza_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grdPoliza.CellEnter
        Call subVerificarEstado(False)
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        grdPoliza.CurrentCell.Style.BackColor = Drawing.Color.Cyan
    End Sub
    ''' <summary>
    ''' The cell's colour is restored from another cell in the same row: the last column, or, when
    ''' the current cell is in the last column, the one just before it.
    ''' </summary>
    Private Sub grdPoliza_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles grdPoliza.CellLeave
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFila As Integer = grdPoliza.CurrentCell.RowIndex
        If iCol + 1 < grdPoliza.ColumnCount Then iCol = grdPoliza.ColumnCount - 1 Else iCol -= 1
        grdPoliza.CurrentCell.Style.BackColor = grdPoliza.Rows(iFila).Cells(iCol).Style.BackColor
    End Sub

    ''' <summary>
    ''' Raised when a cell value cannot be shown, for example an account id missing from dsCC. Both
    ''' account cells of the row are emptied so the pair stays consistent.
    ''' </summary>
    Private Sub grdPoliza_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grdPoliza.DataError
        Dim dgView As DataGridView = CType(sender, DataGridView)

        dgView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos"
        If e.ColumnIndex = colNumCuenta.Index Or e.ColumnIndex = colNomCuenta.Index Then
            dgView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos, la cuenta no existe o ya no es válida"
            grdPoliza.Rows(e.RowIndex).Cells(colNumCuenta.Name).Value = Nothing
            grdPoliza.Rows(e.RowIndex).Cells(colNomCuenta.Name).Value = Nothing

        End If

        ' The error stays on the cell as ErrorText, and the grid does not throw or show its own
        ' dialog.
        e.ThrowException = False

    End Sub

    Private Sub grdPoliza_KeyDown(sender As Object, e As KeyEventArgs) Handles grdPoliza.KeyDown
        If e.KeyCode = Keys.Enter Then
            If boKeyPress Then
                e.Handled = True
                e.SuppressKeyPress = True
                boKeyPress = False
                Exit Sub
            End If
            Dim SelectBackwards As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
            Dim iFila As Integer = grdPoliza.CurrentCell.RowIndex
            Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex

            If SelectBackwards Then
                iCol -= 1 : If iCol < 1 Then iCol = 1
            Else
                If iCol = colDebe.Index Then
                    If Not IsNothing(grdPoliza.CurrentCell.Value) AndAlso Not grdPoliza.CurrentCell.Value.ToString = "" Then
                        iCol = iCol + 2
                    Else
                        iCol += 1
                    End If
                Else
                    iCol += 1
                End If
                If Not iCol < grdPoliza.ColumnCount Then
                    iCol = colNumCuenta.Index
                    If grdPoliza.RowCount > iFila Then iFila += 1
                End If
            End If
            If iFila > grdPoliza.RowCount - 1 Then iFila = 0
            grdPoliza.CurrentCell = grdPoliza.Rows(iFila).Cells(iCol)

            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    ''' <summary>
    ''' Runs on leaving a cell, and it is also called with e = Nothing from the cell-level handlers,
    ''' so it cancels only when e is given. It keeps the two account cells holding the same id, and
    ''' it normalises Debe and Haber so each row keeps only one of them.
    ''' </summary>
    Private Sub grdPoliza_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles grdPoliza.Validating
        If boEnProceso Then Exit Sub
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.CurrentCell.Value Is Nothing Then Exit Sub
        boEnProceso = True
        Select Case grdPoliza.CurrentCell.ColumnIndex
            Case colNumCuenta.Index
                ' Editing the account number column copies its id into the name column when the
                ' name is empty or holds a different id; the colNomCuenta case mirrors this in the
                ' other direction.
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value Is Nothing Then
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value.ToString <> "" Then
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value
                    End If

                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value.ToString <> "" Then

                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value <> grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value Then
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value
                    End If
                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = "" Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value
                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = "" Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value
                End If
            Case colNomCuenta.Index
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value Is Nothing Then
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value.ToString <> "" Then
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value
                    End If
                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value.ToString <> "" Then

                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value <> grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value Then
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value
                    End If
                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = "" Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value
                ElseIf grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value.ToString <> "" AndAlso grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = "" Then
                    grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNomCuenta.Name).Value = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value
                End If
            ' Example: "1,500" in Debe has its commas stripped to "1500", passes IsNumeric, is
            ' converted to 1500 and rewritten through pffNum. Any Haber value in the row is then
            ' cleared. Non-numeric text shows a message and keeps focus when e is given.
            Case colDebe.Index
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" Then
                    Dim sNum As String = Replace(CStr(grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value), ",", "", 1, -1, CompareMethod.Text)
                    If Not IsNumeric(sNum) Then
                        MsgBox("Los datos a capturar para el campo ""Debe"" deben ser numerícos, favor de verificar..", vbCritical, Text)
                        If e IsNot Nothing Then e.Cancel = True
                        boEnProceso = False
                        Exit Sub
                    End If
                    Dim sNum2 As String = CStr(CDbl(sNum))
                    sNum = pffNum(CDbl(sNum2), "MilesE2", 0)
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value <> sNum Then grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = sNum

                    ' An empty Haber becomes "" rather than Nothing, so the ToString checks below
                    ' and in subVerificarTotales have a string to work with.
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value Is Nothing Then grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = ""

                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" AndAlso
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = ""
                End If
                subVerificarTotales(0, 0)
            ' Same steps as Debe: a valid Haber amount empties the row's Debe.
            Case colHaber.Index
                If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then
                    Dim sNum As String = Replace(CStr(grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value), ",", "", 1, -1, CompareMethod.Text)
                    If Not IsNumeric(sNum) Then
                        MsgBox("Los datos a capturar para el campo ""Haber"" deben ser numerícos, favor de verificar..", vbCritical, Text)
                        If e IsNot Nothing Then e.Cancel = True
                        boEnProceso = False
                        Exit Sub
                    End If
                    Dim sNum2 As String = CStr(CDbl(sNum))
                    sNum = pffNum(CDbl(sNum2), "MilesE2", 0)
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value <> sNum Then grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value = sNum
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value Is Nothing Then grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = ""
                    If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value.ToString <> "" AndAlso
                        grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colHaber.Name).Value.ToString <> "" Then grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colDebe.Name).Value = ""

                End If
                subVerificarTotales(0, 0)
        End Select
        boEnProceso = False
        ' Totals have been recomputed, so only the navigation buttons are refreshed here.
        subVerificarEstado(False)
    End Sub

    ''' <summary>
    ''' While editing, a double click on the date caption shows the otherwise hidden button for
    ''' deleting the whole entry.
    ''' </summary>
    Private Sub lbFecha_DoubleClick(sender As Object, e As EventArgs) Handles lbFecha.DoubleClick
        If iEstado = 0 Then Exit Sub
        cmdPol_Eliminar.Visible = True
    End Sub

    ''' <summary>
    ''' Enabled only by a failed Load. The flags make the Closing handler skip its prompt.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        boEnProceso = True
        boGuardado = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears an Enter mark that no KeyDown consumed, so the next real Enter is not swallowed.
    ''' </summary>
    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        boKeyPress = False
        Timer3.Enabled = False
    End Sub
    ''' <summary>
    ''' Selects the cell stored by grd_cb_SelectedIndexChanged once that event is over, then
    ''' disables itself.
    ''' </summary>
    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        grdPoliza.Rows(iFilaSelect).Cells(sCampoTab).Selected = True
        Timer4.Enabled = False
    End Sub
    ''' <summary>
    ''' The caption is "lb" plus the name from its third character on, e.g. txFecha gives lbFecha.
    ''' Unlike the combo version, no trailing 1 or 2 is dropped.
    ''' </summary>
    Private Sub tx_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txConceptoPoliza.GotFocus, txTot_Poliza1.GotFocus, txID_Poliza.GotFocus,
        txTot_Poliza2.GotFocus, txDiferencia1.GotFocus, txDiferencia2.GotFocus, txFecha.GotFocus
        Dim tx As TextBox = DirectCast(sender, System.Windows.Forms.TextBox)
        Dim sLb = "lb" & Mid(tx.Name, 3)

        Dim lb As Label = DirectCast(tx.Parent.Controls(sLb), Label)
        pfcTx_Foco(lb, "Az2", True, tx, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Ctrl+Alt+E in the date box while editing an existing entry (iEstado 1) wipes the opening
    ''' balances straight in the database. Any other Enter moves focus like cb_KeyDown.
    ''' </summary>
    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles _
    txConceptoPoliza.KeyDown, txID_Poliza.KeyDown, txDiferencia1.KeyDown, txDiferencia2.KeyDown, txTot_Poliza1.KeyDown, txTot_Poliza2.KeyDown, txFecha.KeyDown
        ' In VB, = binds tighter than And, so this reads e.Control And e.Alt And (KeyCode = E).
        If sender.name = txFecha.Name AndAlso iEstado = 1 AndAlso e.Control And e.Alt And e.KeyCode = Keys.E Then
            If MsgBox("¿ Deseas eliminar todas los movimientos de Saldos Iniciales ?", vbCritical + vbYesNo, Text) = vbYes Then
                Try
                    Dim sSQL As String = "UPDATE Catalogo_Saldo SET Catalogo_Saldo.Saldo_Inicial = 0, Catalogo_Saldo.SaldoFinal = Catalogo_Saldo.Debe + Catalogo_Saldo.Haber WHERE (Catalogo_Saldo.Periodo = 1)"
                    Dim cmd As New OleDbCommand(sSQL.ToString, cnnEMA)
                    Dim lngResult As Integer = cmd.ExecuteNonQuery
                    modEMA.pfrCFDI_Eliminar(IdPoliza)

                    ' Movements are not deleted: they are detached by moving them to IdPoliza 0
                    ' with zeroed account and amounts.
                    sSQL = "UPDATE Poliza_Movimiento SET IdPoliza = 0, IdCta = 0, Concepto = '-', Debe = 0, Haber = 0, MovVerif = 0, IdMovCFDI = 0, IdMovComplFA = 0, IdMovComplPA = 0 WHERE (IdPoliza = " & IdPoliza & ")"
                    cmd = New OleDbCommand(sSQL.ToString, cnnEMA)
                    lngResult = cmd.ExecuteNonQuery

                    ' The header keeps its key but gets dates before the fiscal year starts, so
                    ' the next load treats it as new.
                    sSQL = "UPDATE Poliza SET Concepto = '-', TipoSAT = '-', FechaRegistro = #1/1/1990#, IdUsuarioAlta = 0, IdUsuarioUMod = 0, FechaUMod = #1/1/1990# WHERE (IdPoliza = " & IdPoliza & ")"
                    cmd = New OleDbCommand(sSQL.ToString, cnnEMA)
                    lngResult = cmd.ExecuteNonQuery

                Catch ex As Exception
                    MsgBox("Error al elminar los saldos iniciales" & vbNewLine & ex.Message, vbCritical, Text)
                End Try
                ' Runs even after a caught error. iEstado 0 lets the form close without the
                ' unsaved-changes prompt, after the other forms are told to refresh.
                iEstado = 0
                pfaActualiza("Poliza", Me.Name)
                Close()
            End If
            Exit Sub
        End If
        If e.KeyCode = Keys.Enter Then
            Dim SelectBackwards As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
            Me.SelectNextControl(Me.ActiveControl, Not SelectBackwards, True, True, True)

            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    ''' <summary>
    ''' Filters keystrokes for txFecha and for grid text cells. An unnamed sender in the Concepto
    ''' column is not filtered. The date box takes digits, comma, slash, dash, space and letters;
    ''' other boxes take digits, minus and point.
    ''' </summary>
    Private Sub tx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txFecha.KeyPress
        Dim tx As TextBox = DirectCast(sender, TextBox)
        If tx.Name = "" Then If grdPoliza.CurrentCell.ColumnIndex = colConcepto.Index Then Exit Sub


        Dim sPer_Ok As String = "0123456789"
        If tx.Name = txFecha.Name Then
            sPer_Ok = sPer_Ok & ","
            sPer_Ok = sPer_Ok & "/- "
            sPer_Ok = sPer_Ok & "ABCDEFGHIJKLMNOPQRSTUVWXYZ" & LCase("ABCDEFGHIJKLMNOPQRSTUVWXYZ")
        Else
            sPer_Ok = sPer_Ok & "-" & "."
        End If

        ' Backspace, Enter and the control codes 3, 22 and 24 (Ctrl+C, Ctrl+V, Ctrl+X) always
        ' pass. Example: typing "a" in a Debe cell beeps, shows a message and drops the key.
        If e.KeyChar <> ChrW(Keys.Back) And e.KeyChar <> Convert.ToChar(Keys.Return) And e.KeyChar <> Convert.ToChar(3) And e.KeyChar <> Convert.ToChar(22) And e.KeyChar <> Convert.ToChar(24) Then
            If Not sPer_Ok.IndexOf(e.KeyChar) <> -1 Then
                Beep()
                MsgBox("El caracter: " & Chr(34) & e.KeyChar & Chr(34) & " no es válido para el campo actual", vbInformation + vbOKOnly, Text)
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub tx_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txConceptoPoliza.LostFocus, txTot_Poliza1.LostFocus, txID_Poliza.LostFocus,
        txTot_Poliza2.LostFocus, txDiferencia1.LostFocus, txDiferencia2.LostFocus, txFecha.LostFocus
        Dim tx As TextBox = DirectCast(sender, System.Windows.Forms.TextBox)
        Dim sLb = "lb" & Mid(tx.Name, 3)
        Dim lb As Label = DirectCast(tx.Parent.Controls(sLb), Label)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' pfcTB_Fecha_Validar checks the text against the fiscal-year range AP_Ejercicio_PerInicio to
    ''' AP_Ejercicio_PerFin and reports through boOk and boError.
    ''' </summary>
    Private Sub txFecha_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txFecha.Validating
        If boEnProceso Then Exit Sub
        Dim boOk, boError As Boolean
        boOk = False : boError = False
        Dim MyDateTime As DateTime
        MyDateTime = pfcTB_Fecha_Validar(txFecha, fPoliza, "FSL", AP_Ejercicio_PerFin, AP_Ejercicio_PerInicio, "La fecha máxima de la captura del Saldo Inicial es del " & pffFecha(AP_Ejercicio_PerFin, "FSL", True),
                     "La fecha mínima de la captura del Saldo Inicial es del " & pffFecha(AP_Ejercicio_PerInicio, "FSL", True), Me.Text, boOk, boError, fPoliza, boEnProceso, False)

        ' boOk cancels validation and keeps focus. boError alone lets focus leave with fPoliza
        ' unchanged. Only when neither is set is the parsed date stored.
        If boError Or boOk Then
            e.Cancel = boOk
            boEnProceso = False
            Exit Sub
        Else
            fPoliza = MyDateTime
        End If
        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Returns False on success and True on any failure, after showing a message. Loading is
    ''' ordered: header, then movements by its IdPoliza, then accounts, then the grid.
    ''' subVerificarEstado and subVerificarTotales run last, once the rows exist.
    ''' </summary>
    Private Function subCtrIni() As Boolean
        On Error GoTo L0

        Dim sERR As String = "Error al cargar los datos iniciales de la pantalla de " & Me.Text

        ' The opening entry is searched for as NumPoliza 1 of type 'INI' with Periodo -1.
        Dim sSQL As String = "NumPoliza = 1 AND TipoPoliza = 'INI'" &
                             " AND Periodo = -1"
        If pfrPol_DataSet(adPol, dsPol, sSQL) Then Return True

        ' Assumes a new entry. It turns into view mode only when a header exists with
        ' FechaRegistro on or after the first day of AP_Ejercicio. An entry reset by a deletion
        ' has an earlier date, so it stays new while keeping its IdPoliza.
        iEstado = 3
        Dim iFila As Integer = 0
        boPoliza_Cierre = False
        IdPoliza = 0
        If dsPol.Tables("Poliza").Rows.Count > 0 Then
            Dim dr As DataRow = dsPol.Tables("Poliza").Rows(0)

            If dr("FechaRegistro") >= DateSerial(AP_Ejercicio, 1, 1) Then
                boPoliza_Cierre = (dr("ClasePoliza") = "CIE")
                iEstado = 0
            End If
            IdPoliza = dr("IdPoliza")
            fPoliza = dr("FechaPoliza")
            txConceptoPoliza.Text = dr("Concepto")

            Dim lId As Long = dr("IdUsuarioAlta")
            Dim boEsAdmin As Boolean = False
            Dim boEsConsult As Boolean = False
            Dim sNomUs As String = ""
            sSQL = pfrUS_Nombre(lId, boEsAdmin, boEsConsult, sNomUs)

            ' sSQL is reused to hold the label text: creator and registration date, plus a second
            ' line for the last modifier when IdUsuarioUMod is above 0.
            sSQL = "Elaboró: " & sSQL & ", " & pffFecha(dr("FechaRegistro"), "FSL", True)
            If dr("IdUsuarioUMod") > 0 Then
                lId = dr("IdUsuarioUMod")
                sSQL = sSQL & vbNewLine &
                    "Última modificación: " & pfrUS_Nombre(lId, boEsConsult, boEsAdmin, sNomUs)
                sSQL = sSQL & ", " & pffFecha(dr("FechaUMod"), "FSL", True)
            End If
            lbElab.Text = sSQL

            sSQL = "IdPoliza = " & IdPoliza
        Else
            sSQL = "IdPoliza = -1"
        End If

        ' With no header the filter IdPoliza = -1 loads an empty movement table.
        If pfrPolMov_DataSet(adPolMov, dsPolMov, sSQL) Then Return True

        If iEstado >= 2 Then
            fPoliza = DateSerial(AP_Ejercicio, 1, 1)
            txConceptoPoliza.Text = ""
        End If

        ' A new or editable entry cannot be created once the year is closed; the form then fails
        ' to load.
        If AP_Cierre_Ejercicio And iEstado <> 0 Then
            MsgBox("El ejercicio esta cerrado y no puede crear un nuevo movimiento", vbCritical, Me.Text)
            Return True
        End If

        ' pfrCC_Afectables runs before the postable accounts are read into dsCC. An empty
        ' catalogue stops the load, because no account could be chosen.
        sSQL = "Catalogo_Cuentas.Afectable = -1"
        If pfrCC_Afectables(True, Me.Name) Then Return True
        If pfrCC_DataSet3(dsCC, sSQL) Then Return True
        If dsCC.Tables("Catalogo_Cuentas").Rows.Count < 1 Then
            MsgBox("No existen cuentas afectables en el Catálogo de Cuentas actual, favor de verificar...", vbCritical, Me.Text)
            Return True
        End If

        ' Both account columns share one table and ValueMember IdCta, showing NumCta and NomCta,
        ' so each movement puts its IdCta into both cells.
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

        grdPoliza.RowHeadersDefaultCellStyle.SelectionBackColor = Drawing.Color.Empty
        grdPoliza.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdPoliza.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        txFecha.Text = pffFecha(fPoliza, "FSL", True)

        ' The new-row line appears only when editing; subVerificarEstado sets the same property
        ' again.
        grdPoliza.AllowUserToAddRows = (iEstado >= 1)

        txFecha.Select()

        grdPoliza.Rows.Clear()

        ' Each movement becomes one grid row keyed by IdMovPoliza; a zero Debe or Haber is shown
        ' as an empty cell.
        For Each dr In dsPolMov.Tables("Poliza_Movimiento").Rows
            grdPoliza.Rows.Add()
            iFila = grdPoliza.Rows.Count - 1
            grdPoliza.Rows(iFila).Cells(colIdMovPol.Name).Value = dr("IdMovPoliza")
            grdPoliza.Rows(iFila).Cells(colNumCuenta.Name).Value = dr("IdCta")
            grdPoliza.Rows(iFila).Cells(colNomCuenta.Name).Value = dr("IdCta")
            grdPoliza.Rows(iFila).Cells(colConcepto.Name).Value = dr("Concepto")
            If dr("Debe") <> 0 Then
                grdPoliza.Rows(iFila).Cells(colDebe.Name).Value = dr("Debe")
            Else
                grdPoliza.Rows(iFila).Cells(colDebe.Name).Value = ""
            End If
            If dr("Haber") <> 0 Then
                grdPoliza.Rows(iFila).Cells(colHaber.Name).Value = dr("Haber")
            Else
                grdPoliza.Rows(iFila).Cells(colHaber.Name).Value = ""
            End If
        Next

        subVerificarEstado(True)

        subVerificarTotales(0, 0)

        lbElab.Left = panPol_Totales.Width - lbElab.Width - 5
        lbElab.Top = panPol_Totales.Height - lbElab.Height - 1

        boEnProceso = False
        Return False
L0:     If Err.Number <> 0 Then sERR = sERR & vbNewLine &
                                        "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sERR, vbCritical, Me.Text)
        Resume L2
L2:     Return True
    End Function
    ''' <summary>
    ''' With boVerifTotal True, buttons, text boxes and columns are set from iEstado and
    ''' AP_Cierre_Ejercicio. The navigation buttons are always set from the current row.
    ''' </summary>
    Private Sub subVerificarEstado(boVerifTotal As Boolean)
        ' Any failing statement is skipped and the rest still run, e.g. when dsPol is Nothing.
        On Error Resume Next
        Dim iFilas As Integer = dsPol.Tables("Poliza").Rows.Count
        Dim boComp As Boolean
        If boVerifTotal Then
            cmdGuardar.Enabled = (iEstado <> 0) And Not AP_Cierre_Ejercicio
            cmdGuardar.Visible = (iEstado <> 0)
            cmdDeshacer.Enabled = (iEstado <> 0)
            cmdDeshacer.Visible = (iEstado <> 0)
            cmdModificar.Enabled = (iEstado = 0) And Not AP_Cierre_Ejercicio
            cmdModificar.Visible = (iEstado = 0)

            cmdPol_Eliminar.Visible = (iEstado = 0) And grdPoliza.Rows.Count = 0

            grdPoliza.AllowUserToAddRows = (iEstado <> 0)

            'Estado de Cuadros de Texto
            For Each tx As TextBox In panPol_Datos.Controls.OfType(Of TextBox)()
                ' In view mode every text box is read-only (AliceBlue). When editing they turn
                ' white and editable, except txID_Poliza, which is hidden, and txFecha.
                boComp = (iEstado = 0)
                If tx.Name = txID_Poliza.Name Then
                    tx.Visible = False
                    boComp = True
                End If
                If tx.Name = txFecha.Name Then boComp = True
                tx.ReadOnly = boComp
                tx.BackColor = IIf(boComp, Drawing.Color.AliceBlue, Drawing.Color.White)
            Next
            grdPoliza.ReadOnly = iEstado = 0
            colNumCuenta.ReadOnly = (iEstado = 0)
            colNomCuenta.ReadOnly = (iEstado = 0)
            colConcepto.ReadOnly = (iEstado = 0)
            colDebe.ReadOnly = (iEstado = 0)
            colHaber.ReadOnly = (iEstado = 0)

            cmdMov_Elim.Visible = iEstado <> 0
            cmdMov_Nuevo.Enabled = iEstado <> 0
            ' The elaboration label is shown in view mode only while the difference label is
            ' hidden.
            lbElab.Visible = (iEstado = 0) And Not lbDiferencia.Visible
            cmdPDF.Visible = iEstado = 0
        End If

        ' Example: 5 rows with row 0 current gives iFilas 0 and iFilasTot 5. First and Previous
        ' are disabled, Next and Last enabled, and, when editing, Elim and Nuevo enabled. With no
        ' current row both stay 0 and all four move buttons are disabled.
        iFilas = 0
        Dim iFilasTot As Integer = 0
        If grdPoliza.CurrentRow IsNot Nothing Then
            iFilas = grdPoliza.CurrentRow.Index
            iFilasTot = grdPoliza.Rows.Count
        End If
        cmdMov_Primero.Enabled = (iFilas > 0)
        cmdMov_Anterior.Enabled = (iFilas > 0)
        cmdMov_Siguiente.Enabled = (iFilas < iFilasTot - 1)
        cmdMov_Ultimo.Enabled = (iFilas < iFilasTot - 1)
        cmdMov_Elim.Enabled = (iFilas < iFilasTot - 1) And iEstado <> 0
        cmdMov_Nuevo.Enabled = (iFilas < iFilasTot - 1) And iEstado <> 0
    End Sub

    ''' <summary>
    ''' Refresh hook for changes signalled by other forms. It returns True when the call came from
    ''' this form itself or when the form had to close, and False after rebinding the accounts.
    ''' </summary>
    Public Function subActualizar(sForm As String)
        If sForm = Me.Name Then Return True
        Dim sSQL As String
        modEMA.pfrCC_Afectables(True, Me.Name)
        dsCC.Dispose()
        dsCC = Nothing

        sSQL = "Catalogo_Cuentas.Afectable = -1"
        ' If the accounts cannot be reloaded or none remain, the form closes without the
        ' unsaved-changes prompt.
        If pfrCC_DataSet3(dsCC, sSQL) Then
            boEnProceso = True
            boGuardado = True
            Close()
            Return True
        End If

        If dsCC.Tables("Catalogo_Cuentas").Rows.Count < 1 Then
            boEnProceso = True
            boGuardado = True
            Close()
            Return True
        End If

        colNumCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNumCuenta.DisplayMember = "NumCta"
        colNumCuenta.ValueMember = "IdCta"

        colNomCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNomCuenta.DisplayMember = "NomCta"
        colNomCuenta.ValueMember = "IdCta"

        ' Rows whose stored IdCta is no longer in the refreshed catalogue have both account cells
        ' emptied. Rows.Find searches dsCC by its primary key.
        For j = 0 To grdPoliza.Rows.Count - 1
            If Not grdPoliza.Rows(j).Cells(colNumCuenta.Name).Value Is Nothing Then
                Dim lId As Long = CLng(grdPoliza.Rows(j).Cells(colNumCuenta.Name).Value)
                Dim dr As DataRow = dsCC.Tables("Catalogo_Cuentas").Rows.Find(lId)

                If dr Is Nothing Then
                    grdPoliza.Rows(j).Cells(colNumCuenta.Name).Value = Nothing
                    grdPoliza.Rows(j).Cells(colNomCuenta.Name).Value = Nothing
                End If
            End If
        Next
        Return False
    End Function
End Class

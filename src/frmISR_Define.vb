' Lists chart-of-accounts rows filtered by level and lets the user give each account an ISR
' determination concept through a combo column, writing changed rows back over OleDb.
' subCargarDatos fills the grid and the concept list, subVerificarEstado switches buttons, columns
' and read-only state between view and edit mode, and subGuardarCambios saves only the rows whose
' chosen concept differs from the loaded one, then reloads. boEnProceso makes the selection
' handler ignore events while the grid is being filled. boPendiente, set by subActualiza, holds
' back a reload until the form, the grid or a date picker gets focus, or the selection changes.
Option Explicit On
Public Class frmISR_Define
    ''' <summary>
    ''' Set by frm_Load when the first load fails, so that frm_VisibleChanged closes the form once
    ''' it is shown.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' True between cmdModificar and the next reload or undo; while set, the filter checkbox and
    ''' the Excel export do nothing.
    ''' </summary>
    Private boModificando As Boolean
    ''' <summary>
    ''' Starts True so that SelectionChanged events raised while the grid is first filled are
    ''' ignored until a load completes.
    ''' </summary>
    Private boEnProceso As Boolean = True
    ''' <summary>
    ''' Raised by subActualiza; the next focus or selection handler clears it by reloading.
    ''' </summary>
    Private boPendiente As Boolean = False
    Private Sub chkCC_MostrarTodo_CheckedChanged(sender As Object, e As EventArgs) Handles chkCC_MostrarTodo.CheckedChanged
        ' In edit mode a filter change would discard the combo edits, so it is ignored;
        ' subVerificarEstado also disables the checkbox then.
        If boModificando Then Exit Sub
        subCargarDatos()
    End Sub
    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        ' Undo leaves edit mode and reloads from the database, dropping every unsaved combo
        ' choice; passing True also puts buttons and columns back in view mode.
        boModificando = False
        subCargarDatos(True)
    End Sub
    Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
        If boModificando Then Exit Sub
        pfcEX_Excel({Me.Text}, Me.grdCC, New String() {}, 0L, "", False, True, False)
    End Sub
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        subGuardarCambios()
    End Sub
    Private Sub cmdModificar_Click(sender As Object, e As EventArgs) Handles cmdModificar.Click
        ' True makes subVerificarEstado swap the visible buttons and columns and unlock only the
        ' combo column.
        boModificando = True
        subVerificarEstado(True)
    End Sub
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        If Me.grdCC.Rows.Count < 1 Then Exit Sub
        Dim intCol As Integer = Me.grdCC.CurrentCell.ColumnIndex
        Dim intRow As Integer = Me.grdCC.CurrentCell.RowIndex
        ' Already on the first row: nothing to move to.
        If intRow = 0 Then Exit Sub
        intRow -= 1
        ' Moving CurrentCell keeps the user's column; subVerificarEstado then updates which move
        ' buttons stay enabled.
        Me.grdCC.CurrentCell = Me.grdCC(intCol, intRow)
        subVerificarEstado()
    End Sub
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If Me.grdCC.Rows.Count < 1 Then Exit Sub
        Dim intCol As Integer = Me.grdCC.CurrentCell.ColumnIndex
        Dim intRow As Integer = Me.grdCC.CurrentCell.RowIndex
        If intRow = 0 Then Exit Sub
        Me.grdCC.CurrentCell = Me.grdCC(intCol, 0)
        subVerificarEstado()
    End Sub
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If Me.grdCC.Rows.Count < 1 Then Exit Sub
        Dim intCol As Integer = Me.grdCC.CurrentCell.ColumnIndex
        Dim intRow As Integer = Me.grdCC.CurrentCell.RowIndex
        ' Already on the last row (index Rows.Count - 1).
        If intRow = Me.grdCC.Rows.Count - 1 Then Exit Sub
        intRow += 1
        Me.grdCC.CurrentCell = Me.grdCC(intCol, intRow)
        subVerificarEstado()
    End Sub
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If Me.grdCC.Rows.Count < 1 Then Exit Sub
        Dim intCol As Integer = Me.grdCC.CurrentCell.ColumnIndex
        Dim intRow As Integer = Me.grdCC.CurrentCell.RowIndex
        If intRow = Me.grdCC.Rows.Count - 1 Then Exit Sub
        intRow = Me.grdCC.Rows.Count - 1
        Me.grdCC.CurrentCell = Me.grdCC(intCol, intRow)
        subVerificarEstado()
    End Sub
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        ' This button only reloads the grid.
        subCargarDatos()
    End Sub
    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
    Private Sub dtPeriodo_GotFocus(sender As Object, e As EventArgs)
        If boPendiente Then subCargarDatos()
        Dim dtPeriodo As DateTimePicker = DirectCast(sender, DateTimePicker)
        ' The matching label is found by name: Mid from position 3 drops the first two characters,
        ' so a picker named "dtInicio" pairs with the label "lbInicio" in the same container.
        Dim strNomLabel As String = "lb" + Mid(dtPeriodo.Name, 3)
        Dim lbPeriodo As Label = DirectCast(dtPeriodo.Parent.Controls.Item(strNomLabel), Label)
        pfcTx_Foco(lbPeriodo, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    Private Sub dtPeriodo_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' KeyCode is already Enter here, so boShift only tests whether Shift is the sole
            ' modifier; Shift+Enter moves focus backwards, Enter forwards.
            Dim boShift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
            ' ActiveControl must be a DateTimePicker, or DirectCast throws.
            SelectNextControl(DirectCast(ActiveControl, DateTimePicker), Not boShift, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub frm_Close(sender As Object, e As EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_ISR_Define.Checked = False
    End Sub
    Private Sub frm_GotFocus(Sender As Object, e As EventArgs) Handles Me.GotFocus
        ' Applies a reload requested through subActualiza while the form was in the background.
        If boPendiente Then subCargarDatos(True)
    End Sub
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        boEnProceso = True
        boCerrarForm = False
        ' Abre los datos
        If subCargarDatos(True) Then
            boCerrarForm = True
            boEnProceso = True
        Else
            ' The menu entry is ticked only when the form opened with data.
            frmAP_Menu.tsmi_ISR_Define.Checked = True
            boEnProceso = False
        End If
    End Sub
    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' agrandar la tabla al tamaño del Panel
        Me.grdCC.Width = Me.Panel2.Width - (Me.grdCC.Left * 2)
        Me.grdCC.Height = Me.Panel2.Height - Me.grdCC.Top - Me.grdCC.Left
    End Sub
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then
            Me.Close()
        Else
            frm_Resize(sender, e)
        End If
    End Sub
    Private Sub grdCC_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdCC.CellDoubleClick
        If grdCC.CurrentCell Is Nothing Then Exit Sub
        If grdCC.Rows.Count <= 0 Then Exit Sub
        ' Reads the account id of the double-clicked row; ids of zero or below open nothing.
        Dim lgCC As Long = CLng(grdCC.Rows(grdCC.CurrentRow.Index).Cells.Item("IdCta").Value)
        If lgCC <= 0 Then Exit Sub
        ' The default instance of frmCC_Consulta is reused if open, otherwise shown as an MDI
        ' child of frmAP_Menu; either way it is then positioned on the account.
        If Application.OpenForms.OfType(Of Form)().Contains(frmCC_Consulta) Then
            frmCC_Consulta.Select()
        Else
            frmCC_Consulta.MdiParent = frmAP_Menu
            frmCC_Consulta.Show()
        End If
        frmCC_Consulta.subSelecciona(lgCC)
    End Sub
    Private Sub grdCC_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles grdCC.EditingControlShowing
        ' Mono's combo editor opens on the list's current row, not on the cell's concept, which a
        ' leave or a save would then store: it is set to the cell's concept, as .NET opens it.
        Dim cb As ComboBox = DirectCast(e.Control, ComboBox)
        ' FindStringExact returns -1 when no item matches, which leaves the combo with no
        ' selection.
        cb.SelectedIndex = cb.FindStringExact(grdCC.CurrentCell.Value)
    End Sub
    Private Sub grdCC_GotFocus(Sender As Object, e As EventArgs) Handles grdCC.GotFocus
        If boPendiente Then subCargarDatos(True)
    End Sub
    Private Sub grdCC_SelectionChanged(sender As Object, e As EventArgs) Handles grdCC.SelectionChanged
        ' Skipped while the grid is being filled, since each added row moves the selection.
        If boEnProceso Then Exit Sub
        If boPendiente Then subCargarDatos(True)
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Returns False on success and True on failure. Clearing the flags first means any reload also
    ''' ends edit mode.
    ''' </summary>
    Private Function subCargarDatos(Optional boInicio As Boolean = False) As Boolean
        On Error GoTo L_subCargaTablas_Err
        '
        boPendiente = False
        boEnProceso = True
        boModificando = False
        ' Verificar niveles de cuentas actuales
        If pfrEM_Config("CC_Niveles") <> "NAct" Then pfrCC_NivelesSistema()
        ' Carga coneptos de las cuentas contables
        Dim strFiltroSQL As String
        ' "Show all" takes every account up to the ISR level; otherwise only accounts at that
        ' level or shallower postable ones (Afectable = -1), limited to income, cost and expense
        ' types or accounts that already have an ISR concept. subGuardarCambios repeats this
        ' filter and must stay in step with it.
        If chkCC_MostrarTodo.Checked Then
            strFiltroSQL = "Catalogo_Cuentas.NivelTipoCuenta <= " + CStr(AP_CC_NivelDetermanaISR)
        Else
            strFiltroSQL = "(Catalogo_Cuentas.NivelTipoCuenta = " + CStr(AP_CC_NivelDetermanaISR) + " OR (Catalogo_Cuentas.NivelTipoCuenta < " + CStr(AP_CC_NivelDetermanaISR) + " AND Catalogo_Cuentas.Afectable = -1))" +
                            " AND (Catalogo_Cuentas.TipoCuenta In('Ing', 'Cos', 'Gas') OR Catalogo_Cuentas.ISR_Integra > 0)"
        End If
        Dim dts As New DataSet
        ' A failed dataset load skips straight to the exit, leaving the grid as it was and
        ' returning True.
        If pfrCC_List_ISR_Define_DataSet(dts, strFiltroSQL) Then GoTo L_subCargaTablas_Fin
        'Inicializa la consulta
        grdCC.AutoGenerateColumns = False
        ' The columns are defined in the designer (AutoGenerateColumns is off), so only the rows
        ' are cleared and refilled by hand.
        grdCC.Rows.Clear()
        grdCC.DefaultCellStyle.NullValue = "-"
        grdCC.AllowUserToAddRows = False
        grdCC.AllowUserToDeleteRows = False
        grdCC.AllowUserToOrderColumns = True
        ' The grid stays read-only until subVerificarEstado enables edit mode.
        Me.grdCC.ReadOnly = True
        ' selección de fila
        grdCC.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdCC.MultiSelect = False
        grdCC.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdCC.AllowUserToResizeColumns = True
        grdCC.AllowUserToResizeRows = False
        grdCC.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdCC.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdCC.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' Color en líneas alternas
        grdCC.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdCC.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
        ' Llena combo de catalogos
        Dim dtsComb As New DataSet
        ' Its return value is not checked; an empty table just leaves the combo list empty.
        pfrCC_ISR_Define_DataSet(dtsComb)
        ' Llena combo
        Dim cboISR_1 As DataGridViewComboBoxColumn = DirectCast(grdCC.Columns.Item("ISR_Integra1"), DataGridViewComboBoxColumn)
        cboISR_1.DisplayMember = "Tipo_Determina"
        ' The cells hold the concept's name: Mono's combo cell shows its value as text and gives
        ' back the chosen item's text. subGuardarCambios turns the name into IdTipoDetermina.
        cboISR_1.ValueMember = "Tipo_Determina"
        ' The combo list is bound before any rows are added.
        cboISR_1.DataSource = dtsComb.Tables("ISR_Tipo_Determina")
        ' recorre rubros de cuentas
        Dim intRow As Integer = 0
        ' Each designer column is copied from the data column of the same name, so every grid
        ' column except ISR_Integra1 must exist in the query result, or drw(name) raises and the
        ' error handler runs.
        For Each drw In dts.Tables("Catalogo_Cuentas").Rows
            ' copia columnas
            grdCC.Rows.Add()
            For intCol As Integer = 0 To grdCC.ColumnCount - 1
                Dim strNomCol As String = grdCC.Columns.Item(intCol).Name
                If strNomCol <> "ISR_Integra1" Then
                    grdCC.Rows(intRow).Cells.Item(strNomCol).Value = drw(strNomCol)
                Else
                    ' ISR_Integra1 starts with the same name as Tipo_Determina.
                    ' subGuardarCambios saves a row only when the two differ.
                    grdCC.Rows(intRow).Cells.Item(strNomCol).Value = drw("Tipo_Determina")
                End If
            Next
            intRow += 1
        Next
        grdCC.Select()
        ' With boInicio True the edit-mode buttons and columns are reset as well.
        subVerificarEstado(boInicio) 'Verifica si estan activos lo botones de movimiento 
        ' Terminado
        boEnProceso = False
        Return False
        '
L_subCargaTablas_Err:
        MsgBox("Error al cargar los datos de la Balanza de comprobación" + vbNewLine +
               "Error # " + CStr(Err.Number) + "; " + Err.Description, MsgBoxStyle.Critical, Me.Text)
        ' Resume clears the error and exits through the common end, which reports failure.
        Resume L_subCargaTablas_Fin
L_subCargaTablas_Fin:
        boEnProceso = False
        Return True
    End Function
    Private Sub subVerificarEstado(Optional boVerifTodo As Boolean = False)
        '
        On Error Resume Next
        Dim intFilAct As Integer = Me.grdCC.CurrentRow.Index
        Dim intFilTotal As Integer = Me.grdCC.Rows.Count
        ' estados de los botones
        cmdMov_Primero.Enabled = intFilAct > 0
        cmdMov_Anterior.Enabled = intFilAct > 0
        ' With 5 rows and row 4 current, Siguiente and Ultimo are disabled.
        cmdMov_Siguiente.Enabled = intFilAct < intFilTotal - 1
        cmdMov_Ultimo.Enabled = intFilAct < intFilTotal - 1
        If boVerifTodo Then
            cmdDeshacer.Visible = boModificando
            cmdGuardar.Visible = boModificando
            cmdModificar.Visible = Not boModificando
            chkCC_MostrarTodo.Enabled = Not boModificando
            ' In edit mode the text column is hidden and the combo column shown in its place; both
            ' hold the same name until the user picks another concept.
            grdCC.Columns.Item("Tipo_Determina").Visible = Not boModificando
            grdCC.Columns.Item("ISR_Integra1").Visible = boModificando
            Me.grdCC.ReadOnly = Not boModificando
            If boModificando Then
                ' Only ISR_Integra1 is made editable; outside edit mode the grid-level ReadOnly
                ' locks every column again.
                For intCol As Integer = 0 To grdCC.Columns.Count - 1
                    grdCC.Columns.Item(intCol).ReadOnly =
                        Not (boModificando And grdCC.Columns.Item(intCol).Name = "ISR_Integra1")
                Next
            End If
        End If
    End Sub

    Private Sub subGuardarCambios()
        ' Guarda cambios en la tabla del Catalogo de Cuentas
        Me.Enabled = False
        Dim intConta As Int16 = 0
        ' Updated before each step so the Catch message names the account or stage that failed.
        Dim strMsgErr As String = "Error al abrir los datos del Catálogo de Cuenta"
        Try
            Dim strSQL As String = "SELECT * FROM Catalogo_Cuentas"
            If chkCC_MostrarTodo.Checked Then
                strSQL += " WHERE (Catalogo_Cuentas.NivelTipoCuenta <= " + CStr(AP_CC_NivelDetermanaISR) + ")"
            Else
                strSQL += " WHERE ((Catalogo_Cuentas.NivelTipoCuenta = " + CStr(AP_CC_NivelDetermanaISR) + " OR (Catalogo_Cuentas.NivelTipoCuenta < " +
                           CStr(AP_CC_NivelDetermanaISR) + " AND Catalogo_Cuentas.Afectable = -1))" +
                           " AND (Catalogo_Cuentas.TipoCuenta In('Ing', 'Cos', 'Gas') OR Catalogo_Cuentas.ISR_Integra > 0))"
            End If
            Dim adpCC As New OleDb.OleDbDataAdapter(strSQL, cnnEMA)
            ' AddWithKey loads the primary key, which Rows.Find by IdCta and the command builder's
            ' generated UPDATE both need.
            adpCC.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim dtsCC As New DataSet
            adpCC.Fill(dtsCC, "Catalogo_Cuentas")
            ' The concept chosen in the cell being edited is taken too.
            grdCC.EndEdit()
            ' recorre la bases de cuentas para localizar modificaciones
            For intRow As Integer = 0 To grdCC.Rows.Count - 1
                strMsgErr = "Error al verificar la cuenta: " & grdCC.Rows(intRow).Cells("NumCta").Value & "; " &
                            grdCC.Rows(intRow).Cells("NomCta").Value
                ' Rows whose combo still shows the loaded concept are not written.
                If grdCC.Rows(intRow).Cells("Tipo_Determina").Value <> grdCC.Rows(intRow).Cells("ISR_Integra1").Value Then
                    strMsgErr = "Error al modificar la cuenta: " & grdCC.Rows(intRow).Cells("NumCta").Value & "; " &
                                grdCC.Rows(intRow).Cells("NomCta").Value

                    ' Accounts no longer in the refetched set are skipped and not counted.
                    Dim dtrRowCC As DataRow = dtsCC.Tables.Item("Catalogo_Cuentas").Rows.Find(grdCC.Rows(intRow).Cells("IdCta").Value)
                    If Not dtrRowCC Is Nothing Then
                        dtrRowCC.BeginEdit()
                        ' The builder attaches to adpCC and supplies the UPDATE command used by
                        ' Update.
                        Dim cmdCB As New OleDb.OleDbCommandBuilder(adpCC)
                        dtrRowCC.BeginEdit()
                        ' The concept name is turned back into its IdTipoDetermina; single quotes
                        ' are doubled for the Select filter. If no concept matches, indexing (0)
                        ' throws and the Catch reports this account.
                        dtrRowCC.Item("ISR_Integra") = DirectCast(ISR_Integra1.DataSource, DataTable).Select("Tipo_Determina = '" & Replace(grdCC.Rows(intRow).Cells("ISR_Integra1").Value, "'", "''") & "'")(0)("IdTipoDetermina")
                        dtrRowCC.Item("F_Mod") = Now
                        dtrRowCC.EndEdit()
                        ' Each row is written at once, so if a later row fails, the earlier ones
                        ' stay saved and are still counted below.
                        adpCC.Update(dtsCC, "Catalogo_Cuentas")
                        dtsCC.AcceptChanges()
                        intConta += 1
                    End If
                End If
            Next
            strMsgErr = "Error al cerrar los datos del Catálogo de Cuenta"
            adpCC.Dispose()
            dtsCC.Dispose()
            adpCC = Nothing
            dtsCC = Nothing
        Catch ex As Exception
            MsgBox(strMsgErr + vbNewLine + "Error: " + ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
        Me.Enabled = True
        ' Only after at least one saved row: the count is shown, other forms are notified through
        ' pfaActualiza, levels are recalculated and the grid reloads, ending edit mode. If nothing
        ' changed, edit mode stays on.
        If intConta > 0 Then
            ' One saved row gives "Se modificaron: 1 cuenta"; more give " Cuentas".
            MsgBox("Se modificaron: " + intConta.ToString() + If(intConta > 1, " Cuentas", " cuenta"), MsgBoxStyle.Information, Me.Text)
            Me.grdCC.Rows.Clear()
            pfaActualiza("Cuenta", Me.Name)
            pfrCC_NivelesSistema()
            subCargarDatos(True)
        End If
    End Sub
    Public Sub subActualiza()
        ' Only marks the data stale; the reload happens in the next focus or selection handler.
        boPendiente = True
    End Sub
End Class

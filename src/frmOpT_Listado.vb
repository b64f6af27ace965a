''' <summary>
''' Shows the verified rows of SAT_Operaciones_Terceros for one month or a range of months in
''' grdOpT, lets the user edit their amounts and flags, and writes the changes back through an OleDb
''' adapter. subCargarDatos builds a filter from either the date picker month or the combo period
''' code, binds the result and resets all edit state. grdOpT_SelectionChanged copies the current row
''' into aDatosMov. The CellEndEdit handler checks each edit against that copy, rebalances the row's
''' amounts and records the row in aModficaciones, which subGuardar later writes before reloading.
''' boEnProceso is raised around loads and programmatic cell writes so the grid and selector
''' handlers ignore them, and subVerificarEstado is called after each state change to match the
''' buttons to it.
''' </summary>
Public Class frmOpT_Listado
    '--- Inicio Locales
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Starts True so selector and grid events raised while frm_Load sets up the controls are
    ''' ignored until the first load succeeds; it is also raised during every reload and
    ''' programmatic cell write.
    ''' </summary>
    Private boEnProceso As Boolean = True
    ''' <summary>
    ''' Month (1-12) taken from dtPeriodo; used as the filter when boCB_Periodo is False.
    ''' </summary>
    Private iPeriodo As Integer = 0
    ''' <summary>
    ''' Raised by subActualiza; the next focus on the form, grid or date picker, or the next
    ''' selection change, reloads the data and clears it.
    ''' </summary>
    Private boPendiente As Boolean = False
    '     Filtrado del Periodo
    Private boCB_Periodo As Boolean = False
    ''' <summary>
    ''' Period code from cbPeriodo: 1-12 one month, 21-32 two months, 41-52 three months, 61-72 six
    ''' months, anything else every month (see the Select Case in subCargarDatos).
    ''' </summary>
    Private iCB_Periodo As Integer = 0
    '     Estado de la Tabla
    Private byEstado As Byte = 0
    '      Variable para traer las modificaciones hechas
    Private aModficaciones() As Int32   'Lista de filas modificadas
    ''' <summary>
    ''' Eleven slots, 0-10: ImporteSIVA, IVA_16_Importe, IVA_8_Importe, IVA_0_Importe,
    ''' IVA_Exento_Importe, IVA_NoDeducible, IVA16_NoDeducible, IVA8_NoDeducible,
    ''' IVA_Porc_NoDeducible, IVA_Retenido, then the sum of Importacion, OpTerceros and
    ''' EsCombustible. A rejected edit is restored from the matching slot.
    ''' </summary>
    Private aDatosMov() As Double       'Contiene los datos previos a la modificación de la fila
    ''' <summary>
    ''' Grid index of the row whose values are in aDatosMov; -1 after each reload until the
    ''' selection handler runs.
    ''' </summary>
    Private iMov As Int32
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Highlights the label paired with the combo: the name after the two-letter prefix gets "lb"
    ''' in front, so cbPeriodo pairs with lbPeriodo. A trailing 1 or 2 is dropped, so a combo named
    ''' cbFecha1 would pair with lbFecha.
    ''' </summary>
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbPeriodo.GotFocus 'Todos los cb
        Dim cbActivo As ComboBox = sender
        Dim sNomLb As String = "lb" & Mid(cbActivo.Name, 3)
        If Mid(sNomLb, sNomLb.Length) = "1" Or Mid(sNomLb, sNomLb.Length) = "2" Then
            sNomLb = Mid(sNomLb, 1, sNomLb.Length - 1)
        End If
        ' The label is looked up among the combo's siblings in the same parent container, so both
        ' must share a parent.
        Dim lbFoco As Label = cbActivo.Parent.Controls.Item(sNomLb)
        ' pfcTx_Foco gets the paired label with "Az2" here and "Neg" in cb_LostFocus, so it is
        ' styled one way while the combo has focus and the other way when it leaves.
        pfcTx_Foco(lbFoco, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbPeriodo.KeyDown
        'Por cualquier tipo de ComboBox
        If e.KeyCode = Keys.Enter Then
            ' Enter alone moves forward through the tab order; Shift+Enter moves back.
            Dim shftPrsnd As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso e.Modifiers = Keys.Shift
            SelectNextControl(CType(ActiveControl, ComboBox), Not shftPrsnd, True, True, True)
            'Click devuelve/procesa el enter dentro del cb
            e.Handled = True
            ' Marking the key handled and suppressed keeps the combo from acting on the same Enter
            ' after focus has moved.
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Mirror of cb_GotFocus: finds the same paired label by the same name rule and passes it with
    ''' "Neg".
    ''' </summary>
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbPeriodo.LostFocus 'Todos los cb
        Dim cbActivo As ComboBox = sender
        Dim sNomLb As String = "lb" & Mid(cbActivo.Name, 3)
        If Mid(sNomLb, sNomLb.Length) = "1" Or Mid(sNomLb, sNomLb.Length) = "2" Then
            sNomLb = Mid(sNomLb, 1, sNomLb.Length - 1)
        End If
        Dim lbFoco As Label = cbActivo.Parent.Controls.Item(sNomLb)
        pfcTx_Foco(lbFoco, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPeriodo.SelectedIndexChanged 'Todos los cb
        ' Ignored while a load or programmatic change is in progress, including the SelectedValue
        ' assignment in subCargarDatos.
        If boEnProceso = True Then Exit Sub
        Dim cbActivo As ComboBox = sender
        If cbActivo.Items.Count < 0 Then Exit Sub
        If cbActivo.SelectedIndex < 0 Then Exit Sub
        Dim iPos = cbActivo.SelectedIndex
        If iPos < 0 Then Exit Sub
        boEnProceso = True
        If cbActivo.Name = cbPeriodo.Name Then
            ' Only a period code different from the one already loaded triggers a reload;
            ' reselecting the same entry does nothing.
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = cbPeriodo.SelectedValue
                ' The guard raised above also keeps selection events raised by the rebinding from
                ' reaching this handler again.
                subCargarDatos(False)
            End If
        End If
        boEnProceso = False
    End Sub

    Private Sub chkVerIVA_CheckedChanged(sender As Object, e As EventArgs) Handles chkVerIVA.CheckedChanged
        If boEnProceso = True Then Exit Sub
        ' The grid is unbound before the reload that passes the new checkbox state to the listing
        ' query.
        grdOpT.DataSource = Nothing
        subCargarDatos(False)
    End Sub

    Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click
        ' Switches the filter between the combo period code and the date picker month;
        ' subVerificarEstado then shows only the active control.
        boCB_Periodo = Not boCB_Periodo
        ' A reload is skipped when both selectors hold the same code, because month n in the date
        ' picker and code n in the combo build the same filter; code 23 against month 3, for
        ' example, reloads.
        If iPeriodo <> iCB_Periodo Then subCargarDatos(False)
        subVerificarEstado()
    End Sub

    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        ' Reloading discards pending edits, because subCargarDatos resets aModficaciones,
        ' aDatosMov and byEstado.
        subCargarDatos(False)
    End Sub

    Private Sub cmdEliminar_Click(sender As Object, e As EventArgs) Handles cmdEliminar.Click
        If grdOpT.Rows.Count < 1 Then Exit Sub
        ' iMov stays -1 after a reload until the selection handler has taken a row, so nothing can
        ' be removed before that.
        If iMov < 0 Then Exit Sub
        Dim sTexto As String
        ' In edit mode the row is not deleted: its OpTerceros flag is cleared and the row
        ' recorded, so the change reaches the table only when subGuardar runs.
        If byEstado <> 0 Then
            Dim iFila As Integer = grdOpT.CurrentCell.RowIndex
            If grdOpT.Rows(iFila).Cells("OpTerceros").Value <> 0 Then
                grdOpT.Rows(iFila).Cells("OpTerceros").Value = 0
                subVerificarModificaciones(iFila)
            End If
        Else
            Dim iFila As Long = grdOpT.CurrentCell.RowIndex
            ' The confirmation text comes from row iMov, the row last recorded by
            ' grdOpT_SelectionChanged, while the DELETE below uses the current cell's row.
            sTexto = "¿ Deseas eliminar el movimiento del día " & grdOpT.Rows(iMov).Cells("Fecha").Value & " de la cuenta " & grdOpT.Rows(iMov).Cells("NumCta").Value & " " & grdOpT.Rows(iMov).Cells("NomCta").Value & " ?"
            If MsgBox(sTexto, MsgBoxStyle.YesNo + MsgBoxStyle.Critical) = MsgBoxResult.Yes Then
                ' OleDb matches ? placeholders by position, so the parameter name given below is
                ' not used for matching.
                sTexto = "DELETE * FROM SAT_Operaciones_Terceros WHERE (IdMovOpT = ?)"
                Dim cmEliminar As New OleDb.OleDbCommand(sTexto, cnnEMA)
                cmEliminar.Parameters.AddWithValue("@IdMovOpT", grdOpT.Rows(iFila).Cells("IdMovOpT").Value)
                cmEliminar.ExecuteNonQuery()
                ' The grid is unbound and emptied before reloading so no row of the old table is
                ' shown once the deleted row is gone.
                grdOpT.DataSource = Nothing
                grdOpT.Rows.Clear()
                subCargarDatos(False)
            End If
        End If
    End Sub
    Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
        ' The export heading is the form caption plus the period label followed by the text of
        ' whichever selector is active.
        Dim sPeriodo As String = lbPeriodo.Text & " " & If(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text)
        pfcEX_Excel(New String() {Me.Text, sPeriodo}, grdOpT,
                    New String() {}, 0, "", False, True, False)
    End Sub

    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        ' Both selectors are disabled in edit mode, so the active one is re-enabled before it can
        ' take focus; moving focus off the grid ends any cell edit in progress, so its value is in
        ' the grid before subGuardar reads it.
        If boCB_Periodo Then
            cbPeriodo.Enabled = True
            cbPeriodo.Select()
        Else
            dtPeriodo.Enabled = True
            dtPeriodo.Select()
        End If
        ' subGuardar reloads on success, which puts byEstado back to 0, so subVerificarEstado
        ' below shows view-mode buttons again.
        subGuardar()
        subVerificarEstado()
    End Sub

    Private Sub cmdModificar_Click(sender As Object, e As EventArgs) Handles cmdModificar.Click
        ' Edit mode: the grid becomes editable, but only the amount columns and OpTerceros in the
        ' second list accept input.
        byEstado = 1
        grdOpT.ReadOnly = False
        Dim iRen As Int32
        For iRen = 0 To grdOpT.ColumnCount - 1
            Select Case grdOpT.Columns(iRen).Name
                ' Keys, account data, description columns and the date stay read-only, because
                ' subGuardar copies back only amounts and flags.
                Case "IdMovOpT", "IdPoliza", "IdMovPoliza", "IdCta", "ModManual", "Verificado", "Mes", "IdTipoProv", "IdTipoOp", "Pais_IVA", "NumCta", "NomCta", "Nombre", "Operacion",
                     "IdFiscal", "Pais", "Fecha"
                    grdOpT.Columns(iRen).ReadOnly = True
                Case "ImporteSIVA", "IVA_16_Importe", "IVA_8_Importe", "IVA_0_Importe", "IVA_Exento_Importe", "IVA_Porc_NoDeducible", "IVA_NoDeducible",
                    "IVA16_NoDeducible", "IVA8_NoDeducible", "IVA_Retenido", "Importacion", "OpTerceros"
                    grdOpT.Columns(iRen).ReadOnly = False
            End Select
        Next iRen
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Each navigation button keeps the current column and moves only the row; the selection
    ''' handler then takes a new snapshot of the row.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        'Checo que alla Filas
        If grdOpT.Rows.Count < 1 Then Exit Sub
        '     Columnas
        Dim iColActual As Integer = grdOpT.CurrentCell.ColumnIndex
        '     Filas
        Dim iFilaActual As Integer = grdOpT.CurrentCell.RowIndex
        'checo que no este en la prim fila
        If iFilaActual = 0 Then Exit Sub
        '
        iFilaActual -= 1
        ' Setting CurrentCell raises SelectionChanged, which refreshes aDatosMov and iMov for the
        ' new row.
        grdOpT.CurrentCell = grdOpT(iColActual, iFilaActual)
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Jumps to row 0 keeping the column; does nothing when already there.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        'Checo que alla Filas
        If grdOpT.Rows.Count < 1 Then Exit Sub
        '     Columnas
        Dim iColActual As Integer = grdOpT.CurrentCell.ColumnIndex
        '     Filas
        Dim iFilaActual As Integer = grdOpT.CurrentCell.RowIndex
        'checo que no este en la prim fila
        If iFilaActual = 0 Then Exit Sub
        '
        grdOpT.CurrentCell = grdOpT(iColActual, 0)
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Moves one row down keeping the column; the last row has index Rows.Count - 1, so it stops
    ''' there.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        'Checo que alla Filas
        If grdOpT.Rows.Count < 1 Then Exit Sub
        '     Columnas
        Dim iColActual As Integer = grdOpT.CurrentCell.ColumnIndex
        '     Filas
        Dim iFilaActual As Integer = grdOpT.CurrentCell.RowIndex
        'checo que no este en la ultima fila
        If iFilaActual = grdOpT.Rows.Count - 1 Then Exit Sub
        '
        iFilaActual += 1
        grdOpT.CurrentCell = grdOpT(iColActual, iFilaActual)
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Jumps to the last row keeping the column.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        'Checo que alla Filas
        If grdOpT.Rows.Count < 1 Then Exit Sub
        '     Columnas
        Dim iColActual As Integer = grdOpT.CurrentCell.ColumnIndex
        '     Filas
        Dim iFilaActual As Integer = grdOpT.CurrentCell.RowIndex
        'checo que no este en la ultima fila
        If iFilaActual = grdOpT.Rows.Count - 1 Then Exit Sub
        '
        iFilaActual = grdOpT.Rows.Count - 1
        grdOpT.CurrentCell = grdOpT(iColActual, iFilaActual)
        subVerificarEstado()
    End Sub

    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        ' Only reloads the listing for the current period.
        subCargarDatos(False)
    End Sub

    Private Sub cmdRecargar_Click(sender As Object, e As EventArgs) Handles cmdRecargar.Click
        If MsgBox("¿ Desea recargar los datos desde los CFDIs?",
                  MsgBoxStyle.YesNo + MsgBoxStyle.Critical, Text) <> MsgBoxResult.Yes Then Exit Sub
        ' Stores -1 under OpT_Calc before the reload, the same step lbOperaciones_DoubleClick
        ' takes; this button is shown only in edit mode.
        pfrEM_Config_Guardar("OpT_Calc", "-1")
        subCargarDatos(False)
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub dtPeriodo_GotFocus(sender As Object, e As EventArgs) Handles dtPeriodo.GotFocus
        ' A refresh asked for through subActualiza is applied before the picker is used.
        If boPendiente = True Then subCargarDatos(False)
        Dim dtActivo As DateTimePicker = sender
        ' Same label pairing as the combos: dtPeriodo pairs with lbPeriodo, with no trailing digit
        ' stripped.
        Dim sNomLb As String = "lb" & Mid(dtActivo.Name, 3)
        Dim lbFoco As Label = dtActivo.Parent.Controls.Item(sNomLb)
        pfcTx_Foco(lbFoco, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub dtPeriodo_KeyDown(sender As Object, e As KeyEventArgs) Handles dtPeriodo.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim shftPrsnd As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso e.Modifiers = Keys.Shift
            ' Enter moves focus forward and Shift+Enter backward, as in cb_KeyDown.
            SelectNextControl(CType(ActiveControl, DateTimePicker), Not shftPrsnd, True, True, True)
            'Click devuelve/procesa el enter dentro del cb
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub dtPeriodo_LostFocus(sender As Object, e As EventArgs) Handles dtPeriodo.LostFocus
        Dim dtActivo As DateTimePicker = sender
        Dim sNomLb As String = "lb" & Mid(dtActivo.Name, 3)
        Dim lbFoco As Label = dtActivo.Parent.Controls.Item(sNomLb)
        pfcTx_Foco(lbFoco, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged
        If boEnProceso = True Then Exit Sub
        ' Only a change of month reloads: moving from the 5th to the 20th of the same month keeps
        ' iPeriodo and the listing.
        If dtPeriodo.Value.Month <> iPeriodo Then
            iPeriodo = dtPeriodo.Value.Month
            subCargarDatos(False)
        End If
    End Sub

    Private Sub frm_Close(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'Pregunto si se guardan los cambios que se hicieron en los movimientos
        If aModficaciones IsNot Nothing AndAlso Not aModficaciones(0) = -1 Then
            If MsgBox("¿ Desea guardar la modificaciones realizadas a las Operaciones con Terceros ?",
                        MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                ' subGuardar returns True on failure or when the user stops the save, so the close
                ' is cancelled and the edits stay on screen; answering No closes without saving.
                If subGuardar() = True Then e.Cancel = True : Exit Sub
            End If
        End If
        ' The menu item's check mark follows the form's open state; frm_Load sets it again.
        frmAP_Menu.tsmi_OpT_Listado.Checked = False
        ' Saves the selector choice read back by the first subCargarDatos.
        pfrEM_Config_Guardar("OpTA_LPer", If(boCB_Periodo, "S", "N"))

    End Sub

    Private Sub frm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Applies a refresh asked for through subActualiza when the form regains focus.
        If boPendiente = True Then subCargarDatos(False)
    End Sub

    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Keeps selector events quiet while subCargarDatos(True) sets their initial values.
        boEnProceso = True
        boCerrarForm = False
        ' subCargarDatos returns True on failure; the form cannot be shown usefully, so closing is
        ' left to frm_VisibleChanged.
        If subCargarDatos(True) = True Then
            boCerrarForm = True
            boEnProceso = True
        Else
            frmAP_Menu.tsmi_OpT_Listado.Checked = True
            Dim iFm_Ancho As Long
            Dim iFm_Alto As Long
            ' iFm_Ancho holds the menu's height and iFm_Alto its width; the form takes 85% and 98%
            ' of them and sits at the menu's top-left corner.
            iFm_Ancho = frmAP_Menu.Height
            iFm_Alto = frmAP_Menu.Width
            Me.Height = iFm_Ancho * 0.85
            Me.Width = iFm_Alto * 0.98
            Me.Top = 0
            Me.Left = 0
            ' Only now do period, checkbox and grid events start to act.
            boEnProceso = False
        End If
    End Sub

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The grid fills Panel2 keeping its left offset as margin on each side and at the bottom:
        ' with a panel 1000 wide and Left 10, the grid gets 980.
        grdOpT.Width = Panel2.Width - (grdOpT.Left * 2)
        grdOpT.Height = Panel2.Height - (grdOpT.Top) - (grdOpT.Left)
    End Sub

    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Stores the checkbox state on every visibility change; subCargarDatos reads it back on
        ' the first load.
        pfrEM_Config_Guardar("IVA_OT_iva", If(chkVerIVA.Checked, "ver", "nv"))
        If boCerrarForm = True Then
            ' Closing happens here because the failed load in frm_Load only raised boCerrarForm.
            Me.Close()
        Else
            Call frm_Resize(sender, e)
        End If
    End Sub

    Private Sub grdOpT_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdOpT.CellDoubleClick
        If grdOpT.CurrentCell Is Nothing OrElse
                    grdOpT.CurrentCell.Value Is Nothing Then Exit Sub
        ' Only double-clicks on the account number or name columns open the account view.
        If Not e.ColumnIndex = grdOpT.Columns("NumCta").Index And
                Not e.ColumnIndex = grdOpT.Columns("NomCta").Index Then Exit Sub
        If grdOpT.Rows(grdOpT.CurrentRow.Index).Cells(grdOpT.Columns("NumCta").Index).Value Is Nothing Then Exit Sub
        ' IdCta is a hidden column kept for this lookup.
        Dim IdCta As Int32 = grdOpT.Rows(grdOpT.CurrentRow.Index).Cells("IdCta").Value
        ' The default instance of frmCC_Consulta is reused: brought forward if open, otherwise
        ' opened inside the main MDI window, and in both cases moved to the account.
        If Application.OpenForms.OfType(Of Form).Contains(frmCC_Consulta) Then
            frmCC_Consulta.Select()
        Else
            frmCC_Consulta.MdiParent = frmAP_Menu
            frmCC_Consulta.Show()
        End If
        'Seleccionar la cuenta en la consulta
        frmCC_Consulta.subSelecciona(IdCta)
    End Sub

    ''' <summary>
    ''' This handler keeps each row's parts consistent with ImporteSIVA after an edit. It runs only
    ''' in edit mode (byEstado &lt;&gt; 0), and boEnProceso stops the cell writes below from
    ''' triggering it again. It runs when the edit ends: Mono raises CellValidated before it stores
    ''' the typed value, CellEndEdit once the new value is in the cell.
    ''' </summary>
    Private Sub grdOpT_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles grdOpT.CellEndEdit
        'Establece datos para manipular la tabla y el cambio de los datos
        If boEnProceso = True Then Exit Sub
        ' Edits are only processed in edit mode; byEstado is 0 otherwise.
        If byEstado = 0 Then Exit Sub
        ' The cell is the event's own, not the current cell.
        If grdOpT.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then Exit Sub
        ' Raised for the whole handler so cell writes below do not re-enter it and selection
        ' events raised meanwhile are skipped; each exit path lowers it again.
        boEnProceso = True
        Dim iRen As Integer = e.RowIndex
        Dim iCol As Integer = e.ColumnIndex
        Dim sCol As String = grdOpT.Columns(e.ColumnIndex).Name
        ' iPos is the aDatosMov slot holding this column's last accepted value, used to restore it
        ' when the edit is rejected.
        Dim iPos As Integer = -1
        Select Case sCol
            Case "ImporteSIVA"
                iPos = 0
            Case "IVA_16_Importe"
                iPos = 1
            Case "IVA_8_Importe"
                iPos = 2
            Case "IVA_0_Importe"
                iPos = 3
            Case "IVA_Exento_Importe"
                iPos = 4
            Case "IVA_Porc_NoDeducible"
                iPos = 8
            Case "IVA_NoDeducible"
                iPos = 5
            Case "IVA16_NoDeducible"
                iPos = 6
            Case "IVA8_NoDeducible"
                iPos = 7
            Case "IVA_Retenido"
                iPos = 9
            ' Flag columns take no rebalancing: the row is recorded only when the sum of the three
            ' flags differs from the one in the snapshot.
            Case "Importacion", "OpTerceros", "EsCombustible"

                'Por si me regresa Nulls
                If grdOpT.Rows(iRen).Cells("Importacion").Value Is Nothing Then grdOpT.Rows(iRen).Cells("Importacion").Value = 0
                ' An empty OpTerceros becomes -1 and the other two flags become 0.
                If grdOpT.Rows(iRen).Cells("OpTerceros").Value Is Nothing Then grdOpT.Rows(iRen).Cells("OpTerceros").Value = -1
                If grdOpT.Rows(iRen).Cells("EsCombustible").Value Is Nothing Then grdOpT.Rows(iRen).Cells("EsCombustible").Value = 0
                ' Example: Importacion 0, OpTerceros -1, EsCombustible 0 sum to -1; clearing
                ' OpTerceros gives 0, which differs, so the new sum is stored and the row
                ' recorded.
                If aDatosMov(10) <> grdOpT.Rows(iRen).Cells("Importacion").Value + grdOpT.Rows(iRen).Cells("OpTerceros").Value + grdOpT.Rows(iRen).Cells("EsCombustible").Value Then
                    aDatosMov(10) = grdOpT.Rows(iRen).Cells("Importacion").Value + grdOpT.Rows(iRen).Cells("OpTerceros").Value + grdOpT.Rows(iRen).Cells("EsCombustible").Value
                    subVerificarModificaciones(iRen)
                End If
                boEnProceso = False
                Exit Sub
            ' Any other column, including IVA_Total, needs no rebalancing.
            Case Else
                boEnProceso = False
                Exit Sub
        End Select
        'Por si me regresa Nulls
        If grdOpT.Rows(iRen).Cells("ImporteSIVA").Value Is Nothing Then grdOpT.Rows(iRen).Cells("ImporteSIVA").Value = 0
        If grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value Is Nothing Then grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value = 0
        If grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value Is Nothing Then grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value = 0
        If grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value Is Nothing Then grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value = 0
        If grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value Is Nothing Then grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value = 0
        If grdOpT.Rows(iRen).Cells("IVA_Porc_NoDeducible").Value Is Nothing Then grdOpT.Rows(iRen).Cells("IVA_Porc_NoDeducible").Value = 0
        If grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value Is Nothing Then grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value = 0
        If grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value Is Nothing Then grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value = 0
        If grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value Is Nothing Then grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value = 0
        If grdOpT.Rows(iRen).Cells("IVA_Retenido").Value Is Nothing Then grdOpT.Rows(iRen).Cells("IVA_Retenido").Value = 0
        'Verifica el valor mínimo
        If grdOpT.Rows(iRen).Cells(sCol).Value < 0 Then
            Dim sMsg As String = "El valor de " & grdOpT.Columns(iCol).HeaderText & " debe ser mayor a cero, favor de verificar..."
            MsgBox(sMsg, MsgBoxStyle.Critical, Text)
            grdOpT.Rows(iRen).Cells(sCol).Value = aDatosMov(iPos)
            boEnProceso = False
            Exit Sub
        ElseIf grdOpT.Rows(iRen).Cells(sCol).Value > 999999999999 Then
            Dim sMsg As String = "El valor máximo de " & grdOpT.Columns(iCol).HeaderText & " debe ser menor a 999999999999, favor de verificar..."
            MsgBox(sMsg, MsgBoxStyle.Critical, Text)
            grdOpT.Rows(iRen).Cells(sCol).Value = aDatosMov(iPos)
            boEnProceso = False
            Exit Sub
        ElseIf grdOpT.Rows(iRen).Cells(sCol).Value > 100 And sCol = "IVA_Porc_NoDeducible" Then
            Dim sMsg As String = "El valor máximo de " & grdOpT.Columns(iCol).HeaderText & " debe ser menor o igual al 100%, favor de verificar..."
            MsgBox(sMsg, MsgBoxStyle.Critical, Text)
            grdOpT.Rows(iRen).Cells(sCol).Value = aDatosMov(iPos)
            boEnProceso = False
            Exit Sub
        ElseIf grdOpT.Rows(iRen).Cells(sCol).Value > grdOpT.Rows(iRen).Cells("ImporteSIVA").Value And (Not sCol = "IVA_Porc_NoDeducible" And Not sCol = "ImporteSIVA") Then
            Dim sMsg As String = "El valor máximo de " & grdOpT.Columns(iCol).HeaderText & " debe ser menor o igual al Importe Total de la Operación sin impuestos, favor de verificar..."
            MsgBox(sMsg, MsgBoxStyle.Critical, Text)
            grdOpT.Rows(iRen).Cells(sCol).Value = aDatosMov(iPos)
            boEnProceso = False
            Exit Sub
        End If
        Dim dIvaNoDeducible As Double
        ' Starts as the sum of the deductible parts plus the two non-deductible parts; the
        ' ImporteSIVA and other-column branches compare it with the total, and the percentage
        ' branch replaces it.
        dIvaNoDeducible = grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value + grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value + grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value + grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value + grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value + grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value
        Dim dIvaFactor As Double = 1
        boEnProceso = True
        'Si cambia el porcentaje de NoDeducible
        If sCol = "IVA_Porc_NoDeducible" Then
            'Verifico si cambio el porque del NoDeducible
            If grdOpT.Rows(iRen).Cells(sCol).Value > 1 Then grdOpT.Rows(iRen).Cells(sCol).Value = grdOpT.Rows(iRen).Cells(sCol).Value / 100
            ' Non-deductible amount at six decimals: ImporteSIVA 1000 at 0.25 gives 250.
            dIvaNoDeducible = Math.Round(grdOpT.Rows(iRen).Cells("ImporteSIVA").Value() * grdOpT.Rows(iRen).Cells(sCol).Value, 6)
            'Verifico si no hubo algún cambio el cambiar la cantidad de descuento
            If grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value + grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value = dIvaNoDeducible Then
                boEnProceso = False
                Exit Sub
            ElseIf grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value + grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value = 0 Then
                'Coloca la cantidad de NoDeducible en 0
                dIvaFactor = 1 - (dIvaNoDeducible / grdOpT.Rows(iRen).Cells("ImporteSIVA").Value)
                Dim dValor As Double
                dValor = grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value
                grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value = Math.Round(dValor * dIvaFactor, 6)
                grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value = dValor - grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value
                dValor = grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value
                grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value = Math.Round(dValor * dIvaFactor, 6)
                grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value = dValor - grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value
                grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value * dIvaFactor, 6)
                grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value * dIvaFactor, 6)
            Else
                ' Otherwise the four deductible parts share the remaining total and the two
                ' non-deductible parts share the new amount, each keeping its current proportion.
                ' Example: 16% 600 and 16% non-deductible 400, total 1000, new 25%: the deductible
                ' part gets 600/600 of 750 and the non-deductible 400/400 of 250.
                Dim dGrd_IVA As Double = grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value + grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value + grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value + grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value
                Dim dDiferencia As Double = grdOpT.Rows(iRen).Cells("ImporteSIVA").Value - dIvaNoDeducible
                Dim dNoDeducible As Double = grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value + grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value
                grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value / dGrd_IVA * dDiferencia, 6)
                grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value / dNoDeducible * dIvaNoDeducible, 6)
                grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value / dGrd_IVA * dDiferencia, 6)
                grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value / dNoDeducible * dIvaNoDeducible, 6)
                grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value / dGrd_IVA * dDiferencia, 6)
                grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value / dGrd_IVA * dDiferencia, 6)
            End If
            ' The summary non-deductible column takes the amount worked out from the percentage.
            grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value = dIvaNoDeducible
            '
        ElseIf sCol = "ImporteSIVA" Then
            ' These three steps reduce to factor = new ImporteSIVA / sum of parts: (S - d)/S, then
            ' 1/(1 - (S - d)/S) = S/d. With parts summing 100 and a new total of 120, every part
            ' is multiplied by 1.2.
            dIvaFactor = grdOpT.Rows(iRen).Cells("ImporteSIVA").Value - dIvaNoDeducible
            dIvaFactor = dIvaFactor / grdOpT.Rows(iRen).Cells("ImporteSIVA").Value
            dIvaFactor = 1 / (1 - dIvaFactor)
            ' No rescaling when the parts already add up to the new total.
            If (grdOpT.Rows(iRen).Cells("ImporteSIVA").Value = dIvaNoDeducible) OrElse dIvaFactor = 1 Then
                boEnProceso = False
                Exit Sub
            ElseIf dIvaFactor = 0 Then
                boEnProceso = False
                Exit Sub
            Else
                ' Every part, non-deductible ones included, is scaled by the same factor at six
                ' decimals, the precision of the #,##0.00#### column format.
                grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value * dIvaFactor, 6)
                grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value * dIvaFactor, 6)
                grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value * dIvaFactor, 6)
                grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value * dIvaFactor, 6)
                grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value * dIvaFactor, 6)
                grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value * dIvaFactor, 6)
                grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value * dIvaFactor, 6)
                ' The percentage is derived again from the scaled amounts as a fraction, matching
                ' what the percentage branch stores.
                grdOpT.Rows(iRen).Cells("IVA_Porc_NoDeducible").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value / grdOpT.Rows(iRen).Cells("ImporteSIVA").Value, 6)
            End If
        Else
            'Si alguna columna cambia
            If grdOpT.Rows(iRen).Cells("ImporteSIVA").Value = dIvaNoDeducible Then
                boEnProceso = False
                Exit Sub
            End If
            ' dDesconte is the sum of the other deductible parts plus IVA_NoDeducible, leaving out
            ' the edited column; dResto is what the total leaves after the edited value.
            Dim dDesconte As Double = grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value + grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value + grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value + grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value + grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value - grdOpT.Rows(iRen).Cells(sCol).Value
            Dim dResto As Double = grdOpT.Rows(iRen).Cells("ImporteSIVA").Value - grdOpT.Rows(iRen).Cells(sCol).Value
            ' Each part except the edited one is scaled by dResto / dDesconte. Example: total
            ' 1000, 16% edited 800 to 600, IVA_NoDeducible 200 and 16% non-deductible 200:
            ' dDesconte 200, dResto 400, both non-deductible columns become 400 and the percentage
            ' 0.4.
            If Not sCol = "IVA_16_Importe" Then grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value = Math.Round((grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value / dDesconte * dResto), 6)
            If Not sCol = "IVA_8_Importe" Then grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value = Math.Round((grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value / dDesconte * dResto), 6)
            If Not sCol = "IVA_0_Importe" Then grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value = Math.Round((grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value / dDesconte * dResto), 6)
            If Not sCol = "IVA_Exento_Importe" Then grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value = Math.Round((grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value / dDesconte * dResto), 6)
            If Not sCol = "IVA_NoDeducible" Then grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value = Math.Round((grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value / dDesconte * dResto), 6)
            If Not sCol = "IVA16_NoDeducible" Then grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value = Math.Round((grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value / dDesconte * dResto), 6)
            If Not sCol = "IVA8_NoDeducible" Then grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value = Math.Round((grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value / dDesconte * dResto), 6)
            grdOpT.Rows(iRen).Cells("IVA_Porc_NoDeducible").Value = Math.Round(grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value / grdOpT.Rows(iRen).Cells("ImporteSIVA").Value, 6)
        End If
        ' Clears the marker left by grdOpT_DataError once the cell holds an accepted value.
        If grdOpT.Rows(iRen).Cells(iCol).ErrorText <> "" Then grdOpT.Rows(iRen).Cells(iCol).ErrorText = ""
        ' The snapshot is updated to the accepted values so the next rejected edit on this row
        ' goes back to them, not to the values from when the row was selected.
        aDatosMov(0) = grdOpT.Rows(iRen).Cells("ImporteSIVA").Value
        aDatosMov(1) = grdOpT.Rows(iRen).Cells("IVA_16_Importe").Value
        aDatosMov(2) = grdOpT.Rows(iRen).Cells("IVA_8_Importe").Value
        aDatosMov(3) = grdOpT.Rows(iRen).Cells("IVA_0_Importe").Value
        aDatosMov(4) = grdOpT.Rows(iRen).Cells("IVA_Exento_Importe").Value
        aDatosMov(5) = grdOpT.Rows(iRen).Cells("IVA_NoDeducible").Value
        aDatosMov(6) = grdOpT.Rows(iRen).Cells("IVA16_NoDeducible").Value
        aDatosMov(7) = grdOpT.Rows(iRen).Cells("IVA8_NoDeducible").Value
        aDatosMov(8) = grdOpT.Rows(iRen).Cells("IVA_Porc_NoDeducible").Value
        aDatosMov(9) = grdOpT.Rows(iRen).Cells("IVA_Retenido").Value
        ' Only rows that passed the checks are recorded for saving.
        subVerificarModificaciones(iRen)
        boEnProceso = False
    End Sub

    Private Sub grdOpT_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grdOpT.CellValidating
    End Sub

    Private Sub grdOpT_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles grdOpT.DataError
        Dim grdPoliza As DataGridView = sender
        ' A value the grid cannot convert or format is marked on its cell instead of raising a
        ' dialog; the CellEndEdit handler clears the marker after the next accepted edit.
        grdPoliza.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos"
        e.ThrowException = False
    End Sub

    Private Sub grdOpT_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdOpT.GotFocus
        If boPendiente = True Then subCargarDatos(False)
    End Sub

    Private Sub grdOpT_SelectionChanged(sender As Object, e As EventArgs) Handles grdOpT.SelectionChanged
        ' Ignored during loads and programmatic writes; subCargarDatos calls this handler itself
        ' once loading ends.
        If boEnProceso = True Then Exit Sub
        If boPendiente = True Then subCargarDatos(False)
        If grdOpT.CurrentCell Is Nothing Then Exit Sub
        ' The snapshot is retaken only when the row changes, so moving between cells of one row
        ' keeps the values the edit checks restore from.
        If Not iMov = grdOpT.CurrentRow.Index Then
            iMov = grdOpT.CurrentRow.Index
            aDatosMov(0) = grdOpT.Rows(iMov).Cells("ImporteSIVA").Value
            aDatosMov(1) = grdOpT.Rows(iMov).Cells("IVA_16_Importe").Value
            aDatosMov(2) = grdOpT.Rows(iMov).Cells("IVA_8_Importe").Value
            aDatosMov(3) = grdOpT.Rows(iMov).Cells("IVA_0_Importe").Value
            aDatosMov(4) = grdOpT.Rows(iMov).Cells("IVA_Exento_Importe").Value
            aDatosMov(5) = grdOpT.Rows(iMov).Cells("IVA_NoDeducible").Value
            aDatosMov(6) = grdOpT.Rows(iMov).Cells("IVA16_NoDeducible").Value
            aDatosMov(7) = grdOpT.Rows(iMov).Cells("IVA8_NoDeducible").Value
            aDatosMov(8) = grdOpT.Rows(iMov).Cells("IVA_Porc_NoDeducible").Value
            aDatosMov(9) = grdOpT.Rows(iMov).Cells("IVA_Retenido").Value
            ' Slot 10 holds the sum of the three flags so that a change to any one of them can be
            ' detected by comparing a single number.
            aDatosMov(10) = grdOpT.Rows(iMov).Cells("Importacion").Value + grdOpT.Rows(iMov).Cells("OpTerceros").Value + grdOpT.Rows(iMov).Cells("EsCombustible").Value
        End If
        subVerificarEstado()
    End Sub

    Private Sub lbOperaciones_DoubleClick(sender As Object, e As EventArgs) Handles lbOperaciones.DoubleClick
        If MsgBox("¿ Desea recalcular los movimientos de las Operaciones con Terceros ?",
                  MsgBoxStyle.YesNo + MsgBoxStyle.Critical, Text) = MsgBoxResult.Yes Then
            ' Same step as cmdRecargar: stores -1 under OpT_Calc, then reloads.
            pfrEM_Config_Guardar("OpT_Calc", "-1")
            subCargarDatos(False)
        End If
    End Sub

    ''' <summary>
    ''' Does not reload at once; it marks the listing stale and the next focus or selection event
    ''' reloads it.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub

#End Region
#Region "Funciones, Procedimientos y Rulinas"

    ''' <summary>
    ''' Returns False on success and True on any failure, the convention frm_Load, frm_Close and
    ''' subGuardar rely on. boInicio also sets up the selectors and saved options.
    ''' </summary>
    Private Function subCargarDatos(ByVal boInicio As Boolean) As Boolean
        ' Any runtime error jumps to SalirError, which lowers boEnProceso and reports the error.
        On Error GoTo SalirError
        boPendiente = False
        boEnProceso = True
        ' Every reload leaves edit mode, so pending edits that were not saved are dropped.
        byEstado = 0
        ' pfrSAT_OpTerceros_Crea returns True on failure, which ends the load as a failure.
        If pfrSAT_OpTerceros_Crea() Then boEnProceso = False : Return True
        '    Limpia los datos para manipular la tabla
        ReDim aModficaciones(0)
        aModficaciones(0) = -1
        ReDim aDatosMov(10)
        ' No row has been selected in the new binding yet.
        iMov = -1
        Dim sFiltro As String
        ' Done only on the first load: the picker is limited to the fiscal year AP_Ejercicio and
        ' both selectors start at AP_Ejercicio_Periodo, after pfrEM_Periodo runs.
        If boInicio Then
            Dim iEjercicio As Integer = AP_Ejercicio
            dtPeriodo.MinDate = DateSerial(iEjercicio, 1, 1)
            dtPeriodo.MaxDate = DateSerial(iEjercicio, 12, 31)
            pfrEM_Periodo()
            iPeriodo = AP_Ejercicio_Periodo
            Dim dtF As Date = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)
            If dtF < dtPeriodo.MinDate Then dtF = dtPeriodo.MinDate
            '
            dtPeriodo.Value = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)
            ' Fills the combo with the period codes for the year; its selected value becomes
            ' iCB_Periodo, the code the filter below reads.
            pfaCB_Periodo(cbPeriodo, iEjercicio, 5)
            iCB_Periodo = AP_Ejercicio_Periodo
            cbPeriodo.SelectedValue = iCB_Periodo
            ' Restores the selector choice saved by frm_Close ("S" means the combo).
            Dim sLP As String = pfrEM_Config("OpTA_LPer")
            boCB_Periodo = If(sLP = "S", True, False)
            ' Restores the checkbox state saved by frm_VisibleChanged ("ver" means checked).
            sLP = pfrEM_Config("IVA_OT_iva")
            chkVerIVA.Checked = If(sLP = "ver", True, False)
        End If
        'Filtros
        sFiltro = ""
        ' The combo code picks a range of months, and every filter keeps only rows with Verificado
        ' = -1.
        If boCB_Periodo Then
            Select Case iCB_Periodo
                Case 1 To 12
                    sFiltro = "SAT_Operaciones_Terceros.Mes = " & iCB_Periodo & " AND " &
                             "SAT_Operaciones_Terceros.Verificado = -1"
                ' Two-month code: 23 gives months 3 and 4.
                Case 21 To 32
                    Dim i As Long = iCB_Periodo - 20
                    sFiltro = "(SAT_Operaciones_Terceros.Mes = " & i & " OR SAT_Operaciones_Terceros.Mes = " & i + 1 & ") AND " &
                             "SAT_Operaciones_Terceros.Verificado = -1"
                ' Three-month code: 44 gives months 4 to 6.
                Case 41 To 52
                    Dim i As Long = iCB_Periodo - 40
                    sFiltro = "(SAT_Operaciones_Terceros.Mes >= " & i & " AND SAT_Operaciones_Terceros.Mes <= " & i + 2 & ") AND " &
                             "SAT_Operaciones_Terceros.Verificado = -1"
                ' Six-month code: 67 gives months 7 to 12.
                Case 61 To 72
                    Dim i As Long = iCB_Periodo - 60
                    sFiltro = "(SAT_Operaciones_Terceros.Mes >= " & i & " AND SAT_Operaciones_Terceros.Mes <= " & i + 5 & ") AND " &
                             "SAT_Operaciones_Terceros.Verificado = -1"
                ' Any other code drops the month condition and lists every verified row.
                Case Else
                    sFiltro = "SAT_Operaciones_Terceros.Verificado = -1"
            End Select
        Else
            ' The date picker always filters a single month.
            sFiltro = "SAT_Operaciones_Terceros.Mes = " & iPeriodo & " AND " &
                     "SAT_Operaciones_Terceros.Verificado = -1"
        End If
        ' Rows whose account has IdTipoProv 'NA' are always left out.
        sFiltro = sFiltro & " AND Catalogo_Cuentas.IdTipoProv <> 'NA'"
        Dim dsOpT As DataSet = New DataSet
        ' The listing call returns True on failure; the checkbox state is passed along with the
        ' filter.
        If pfrSAT_OpTerceros_Listado_DataSet(dsOpT, chkVerIVA.Checked, sFiltro) Then boEnProceso = False : Return True
        grdOpT.DataSource = dsOpT.Tables("SAT_Operaciones_Terceros")
        ' Empty cells show "-" instead of a blank.
        grdOpT.DefaultCellStyle.NullValue = "-"
        grdOpT.AllowUserToAddRows() = False
        grdOpT.AllowUserToDeleteRows() = False
        grdOpT.AllowUserToOrderColumns() = True
        ' The grid opens read-only; cmdModificar makes chosen columns editable.
        grdOpT.ReadOnly() = True
        ' Whole-row selection with one row at a time keeps CurrentRow and iMov referring to a
        ' single movement.
        grdOpT.SelectionMode() = DataGridViewSelectionMode.FullRowSelect
        grdOpT.MultiSelect() = False
        grdOpT.AutoSizeRowsMode() = DataGridViewAutoSizeRowsMode.None
        grdOpT.AllowUserToResizeColumns() = True
        grdOpT.AllowUserToResizeRows() = False
        grdOpT.RowHeadersDefaultCellStyle().SelectionBackColor() = Drawing.Color.Empty
        grdOpT.RowHeadersDefaultCellStyle().Alignment = DataGridViewContentAlignment.MiddleCenter
        grdOpT.ColumnHeadersDefaultCellStyle().Alignment = DataGridViewContentAlignment.MiddleCenter
        grdOpT.RowsDefaultCellStyle().BackColor = Color.LightCyan
        grdOpT.AlternatingRowsDefaultCellStyle().BackColor = Color.WhiteSmoke
        Dim iRen As Int32
        Dim iPrimNom As Integer
        For iRen = 0 To grdOpT.ColumnCount - 1
            Select Case grdOpT.Columns(iRen).Name
                ' Key and code columns stay hidden; they are still read by the save, delete and
                ' account-lookup code.
                Case "IdMovOpT", "IdPoliza", "IdMovPoliza", "IdCta", "Verificado", "Mes", "IdTipoProv", "IdTipoOp", "Pais_IVA"
                    grdOpT.Columns(iRen).Visible = False
                Case "NumCta"
                    ' iPrimNom keeps the NumCta column index so the first row can be selected on
                    ' that cell.
                    iPrimNom = iRen
                    grdOpT.Columns(iRen).Width = 120
                    grdOpT.Columns(iRen).HeaderText = "Número de Cuenta"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "NomCta"
                    grdOpT.Columns(iRen).Width = 250
                    grdOpT.Columns(iRen).HeaderText = "Nombre de la Cuenta"
                Case "Nombre"
                    grdOpT.Columns(iRen).Width = 140
                    grdOpT.Columns(iRen).HeaderText = "Tipo de Proveedor"
                Case "Operacion"
                    grdOpT.Columns(iRen).Width = 180
                    grdOpT.Columns(iRen).HeaderText = "Tipo de Operación"
                Case "IdFiscal"
                    grdOpT.Columns(iRen).Width = 100
                    grdOpT.Columns(iRen).HeaderText = "Número de Id Fiscal"
                Case "Pais"
                    grdOpT.Columns(iRen).Width = 100
                    grdOpT.Columns(iRen).HeaderText = "Pais"
                Case "Fecha"
                    grdOpT.Columns(iRen).Width = 100
                    grdOpT.Columns(iRen).HeaderText = "Fecha del Movimiento"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' Dates show as day, abbreviated month and four-digit year.
                    grdOpT.Columns(iRen).DefaultCellStyle.Format = "dd-MMM-yyyy"
                Case "ImporteSIVA"
                    grdOpT.Columns(iRen).Width = 95
                    grdOpT.Columns(iRen).HeaderText = "Total sin Impuestos"
                    ' Amounts show at least two and up to six decimals, the precision the edit
                    ' code rounds to.
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "#,##0.00####"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "IVA_Total"
                    grdOpT.Columns(iRen).Width = 90
                    grdOpT.Columns(iRen).HeaderText = "Total de I.V.A."
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "#,##0.00####"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "IVA_16_Importe"
                    grdOpT.Columns(iRen).Width = 90
                    grdOpT.Columns(iRen).HeaderText = "Operaciones al 16%"
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "#,##0.00####"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "IVA_8_Importe"
                    grdOpT.Columns(iRen).Width = 90
                    grdOpT.Columns(iRen).HeaderText = "Operaciones al 8%"
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "#,##0.00####"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "IVA_0_Importe"
                    grdOpT.Columns(iRen).Width = 90
                    grdOpT.Columns(iRen).HeaderText = "Operaciones al 0%"
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "#,##0.00####"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                Case "IVA_Exento_Importe"
                    grdOpT.Columns(iRen).Width = 90
                    grdOpT.Columns(iRen).HeaderText = "Operaciones Exentas"
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "#,##0.00####"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "IVA_Porc_NoDeducible"
                    grdOpT.Columns(iRen).Width = 85
                    grdOpT.Columns(iRen).HeaderText = "Porcentaje No Deducible"
                    ' The percent format multiplies by 100, so a stored fraction of 0.25 shows as
                    ' 25.00 %.
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "0.00 %"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "IVA_NoDeducible"
                    grdOpT.Columns(iRen).Width = 90
                    grdOpT.Columns(iRen).HeaderText = "Operaciones No Deducibles"
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "#,##0.00####"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "IVA16_NoDeducible"
                    grdOpT.Columns(iRen).Width = 90
                    grdOpT.Columns(iRen).HeaderText = "Operaciones al 16% No Deducibles"
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "#,##0.00####"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "IVA8_NoDeducible"
                    grdOpT.Columns(iRen).Width = 90
                    grdOpT.Columns(iRen).HeaderText = "Operaciones al 8% No Deducibles"
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "#,##0.00####"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                Case "IVA_Retenido"
                    grdOpT.Columns(iRen).Width = 90
                    grdOpT.Columns(iRen).HeaderText = "IVA Retenido"
                    grdOpT.Columns(iRen).DefaultCellStyle.Format() = "#,##0.00####"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "Importacion"
                    grdOpT.Columns(iRen).Width = 85
                    grdOpT.Columns(iRen).HeaderText = "Importación"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "EsCombustible"
                    grdOpT.Columns(iRen).Width = 85
                    grdOpT.Columns(iRen).HeaderText = "Gasto de Combustible"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "OpTerceros"
                    grdOpT.Columns(iRen).Width = 85
                    grdOpT.Columns(iRen).HeaderText = "Exportar DIOT"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "ModManual"
                    grdOpT.Columns(iRen).Width = 85
                    grdOpT.Columns(iRen).HeaderText = "Modificación Manual"
                    grdOpT.Columns(iRen).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                ' A column not listed here beeps once per column while the grid is set up.
                Case Else
                    Beep()
            End Select
        Next iRen
        grdOpT.Select()
        ' When there is at least one row, the first row's NumCta cell is made current, and once
        ' loading ends the selection handler sets iMov and takes the row snapshot. On an empty
        ' grid iMov stays -1, and Eliminar does nothing.
        If grdOpT.RowCount > 0 Then
            grdOpT.CurrentCell() = grdOpT.Item(iPrimNom, 0)
        End If
        subVerificarEstado()
        boEnProceso = False
        ' Called directly because selection events raised while boEnProceso was True were ignored;
        ' this sets iMov and the snapshot for the first row.
        If grdOpT.RowCount > 0 Then grdOpT_SelectionChanged(grdOpT, EventArgs.Empty)
        Return False
' Reached only through On Error; returning True tells the caller the load failed.
SalirError:
        boEnProceso = False
        MsgBox("Error al cargar los datos de la Balanza de comprobación" &
                vbCrLf & "Error # " & Err.Number & "; " & Err.Description,
                MsgBoxStyle.Critical, Me.Text)
        Return True

    End Function

    Private Sub subVerificarEstado()
        ' When the grid has no current row, reading its index fails and execution continues with
        ' ifil at 0; with 0 rows every navigation button ends up disabled.
        On Error Resume Next
        '**Información sobre el estado del grid
        Dim ifil As Integer = grdOpT.CurrentRow.Index
        Dim iFilas As Integer = grdOpT.Rows.Count
        '     General botonera de navegación
        cmdMov_Primero.Enabled = If(ifil > 0, True, False)
        cmdMov_Anterior.Enabled = If(ifil > 0, True, False)
        cmdMov_Siguiente.Enabled = If(ifil < iFilas - 1, True, False)
        cmdMov_Ultimo.Enabled = If(ifil < iFilas - 1, True, False)
        '     Filtro de Cuentas
        cbPeriodo.Visible = boCB_Periodo
        dtPeriodo.Visible = Not boCB_Periodo
        '     Funciones de la tabla
        cmdModificar.Visible = If(byEstado = 0, True, False)
        cmdModificar.Enabled = If(byEstado = 0, True, False)
        cmdGuardar.Visible = If(byEstado > 0, True, False)
        cmdGuardar.Enabled = If(byEstado > 0, True, False)
        cmdDeshacer.Visible = If(byEstado > 0, True, False)
        cmdDeshacer.Enabled = If(byEstado > 0, True, False)
        cmdEliminar.Visible = True
        ' Eliminar stays visible and is enabled whenever the grid has rows, in either mode.
        cmdEliminar.Enabled = If(grdOpT.Rows.Count > 0, True, False)
        cmdRecargar.Visible = If(byEstado > 0, True, False)

        '     Para la entrada de datos
        cmdNuevo.Visible = False
        cmdNuevo.Enabled = If(byEstado = 0, True, False)
        ' Both period selectors are locked in edit mode so the listing cannot be reloaded under
        ' pending edits; cmdGuardar re-enables one before saving.
        cbPeriodo.Enabled = If(byEstado = 0, True, False)
        dtPeriodo.Enabled = If(byEstado = 0, True, False)
    End Sub
    ''' <summary>
    ''' This keeps a list of distinct modified row indices of the bound table, so sorting the grid
    ''' does not change them. A single -1 entry means the list is
    ''' empty and is replaced by the first row added. Repeated rows are ignored. Example: rows 3, 5,
    ''' 3 give {3, 5}.
    ''' </summary>
    Private Sub subVerificarModificaciones(ByVal iIndexRow As Int32)
        'Inserta el número de Q se modificó
        iIndexRow = CType(grdOpT.DataSource, DataTable).Rows.IndexOf(CType(grdOpT.Rows(iIndexRow).DataBoundItem, DataRowView).Row)
        Dim iLen As Integer = aModficaciones.Length
        ' With one entry, it is either the -1 marker, which is overwritten, or a real row,
        ' compared directly.
        If iLen = 1 Then    'Si solo hay un arreglo
            If aModficaciones(0) = -1 Then
                aModficaciones(0) = iIndexRow
            Else
                If Not aModficaciones(0) = iIndexRow Then  'Verifica si ya existe ese # de fila
                    'Agrega la nueva fila modificada al final del arreglo
                    ReDim Preserve aModficaciones(iLen)
                    aModficaciones(iLen) = iIndexRow
                End If
            End If
        Else        'Si ya hay más de un arreglo
            ' With two or more entries, Array.IndexOf searches the whole list and returns -1 when
            ' the row is not yet recorded.
            Dim iE As Integer = Array.IndexOf(aModficaciones, iIndexRow)
            If iE = -1 Then 'Verifica si ya existe ese # de fila
                'Agrega la nueva fila modificada al final del arreglo
                ReDim Preserve aModficaciones(iLen)
                aModficaciones(iLen) = iIndexRow
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True on failure or when the user stops the save, otherwise the result of the closing
    ''' reload; with nothing recorded it only reloads.
    ''' </summary>
    Private Function subGuardar() As Boolean
        On Error GoTo SalirError
        If aModficaciones(0) = -1 Then Return subCargarDatos(False)
        Dim sFiltro As String = ""
        ' The filter is built the same way as in subCargarDatos, so the adapter loads the same
        ' period's rows.
        If boCB_Periodo Then
            Select Case iCB_Periodo
                Case 1 To 12
                    sFiltro = "SAT_Operaciones_Terceros.Mes = " & iCB_Periodo & " AND " &
                             "SAT_Operaciones_Terceros.Verificado = -1"
                Case 21 To 32
                    Dim i As Long = iCB_Periodo - 20
                    sFiltro = "(SAT_Operaciones_Terceros.Mes = " & i & " OR SAT_Operaciones_Terceros.Mes = " & i + 1 & ") AND " &
                             "SAT_Operaciones_Terceros.Verificado = -1"
                Case 41 To 52
                    Dim i As Long = iCB_Periodo - 40
                    sFiltro = "(SAT_Operaciones_Terceros.Mes >= " & i & " AND SAT_Operaciones_Terceros.Mes <= " & i + 2 & ") AND " &
                             "SAT_Operaciones_Terceros.Verificado = -1"
                Case 61 To 72
                    Dim i As Long = iCB_Periodo - 60
                    sFiltro = "(SAT_Operaciones_Terceros.Mes >= " & i & " AND SAT_Operaciones_Terceros.Mes <= " & i + 5 & ") AND " &
                             "SAT_Operaciones_Terceros.Verificado = -1"
                Case Else
                    sFiltro = "SAT_Operaciones_Terceros.Verificado = -1"
            End Select
        Else
            sFiltro = "SAT_Operaciones_Terceros.Mes = " & iPeriodo & " AND " &
                     "SAT_Operaciones_Terceros.Verificado = -1"
        End If
        Dim daOpT As New OleDb.OleDbDataAdapter
        Dim dsOpT As New DataSet
        ' pfrSAT_OpTerceros_DataSet returns True on failure; the edits stay in the grid in that
        ' case.
        If pfrSAT_OpTerceros_DataSet(daOpT, dsOpT, sFiltro) Then Return True
        ' The grid goes back to the table's order, so the stored row numbers match the grid rows.
        CType(grdOpT.DataSource, DataTable).DefaultView.Sort = ""
        'Guarda las modificaciones
        For i As Int32 = 0 To aModficaciones.Length - 1
            ' IdMovOpT -1 marks a grid row with no table row yet; any other value is looked up by
            ' key.
            Dim Id As Long = grdOpT.Rows(aModficaciones(i)).Cells("IdMovOpT").Value
            ' The command builder attached to daOpT supplies the INSERT and UPDATE commands that
            ' Update runs.
            Dim cbr As New OleDb.OleDbCommandBuilder(daOpT)
            'Cambio los datos nulos por 0
            If IsDBNull(grdOpT.Rows(aModficaciones(i)).Cells("ImporteSIVA").Value) OrElse Double.IsNaN(grdOpT.Rows(aModficaciones(i)).Cells("ImporteSIVA").Value) Then grdOpT.Rows(aModficaciones(i)).Cells("ImporteSIVA").Value = 0
            If IsDBNull(grdOpT.Rows(aModficaciones(i)).Cells("IVA_16_Importe").Value) OrElse Double.IsNaN(grdOpT.Rows(aModficaciones(i)).Cells("IVA_16_Importe").Value) Then grdOpT.Rows(aModficaciones(i)).Cells("IVA_16_Importe").Value = 0
            If IsDBNull(grdOpT.Rows(aModficaciones(i)).Cells("IVA_8_Importe").Value) OrElse Double.IsNaN(grdOpT.Rows(aModficaciones(i)).Cells("IVA_8_Importe").Value) Then grdOpT.Rows(aModficaciones(i)).Cells("IVA_8_Importe").Value = 0
            If IsDBNull(grdOpT.Rows(aModficaciones(i)).Cells("IVA_0_Importe").Value) OrElse Double.IsNaN(grdOpT.Rows(aModficaciones(i)).Cells("IVA_0_Importe").Value) Then grdOpT.Rows(aModficaciones(i)).Cells("IVA_0_Importe").Value = 0
            If IsDBNull(grdOpT.Rows(aModficaciones(i)).Cells("IVA_Exento_Importe").Value) OrElse Double.IsNaN(grdOpT.Rows(aModficaciones(i)).Cells("IVA_Exento_Importe").Value) Then grdOpT.Rows(aModficaciones(i)).Cells("IVA_Exento_Importe").Value = 0
            If IsDBNull(grdOpT.Rows(aModficaciones(i)).Cells("IVA_NoDeducible").Value) OrElse Double.IsNaN(grdOpT.Rows(aModficaciones(i)).Cells("IVA_NoDeducible").Value) Then grdOpT.Rows(aModficaciones(i)).Cells("IVA_NoDeducible").Value = 0
            If IsDBNull(grdOpT.Rows(aModficaciones(i)).Cells("IVA16_NoDeducible").Value) OrElse Double.IsNaN(grdOpT.Rows(aModficaciones(i)).Cells("IVA16_NoDeducible").Value) Then grdOpT.Rows(aModficaciones(i)).Cells("IVA16_NoDeducible").Value = 0
            If IsDBNull(grdOpT.Rows(aModficaciones(i)).Cells("IVA8_NoDeducible").Value) OrElse Double.IsNaN(grdOpT.Rows(aModficaciones(i)).Cells("IVA8_NoDeducible").Value) Then grdOpT.Rows(aModficaciones(i)).Cells("IVA8_NoDeducible").Value = 0
            If IsDBNull(grdOpT.Rows(aModficaciones(i)).Cells("IVA_Porc_NoDeducible").Value) OrElse Double.IsNaN(grdOpT.Rows(aModficaciones(i)).Cells("IVA_Porc_NoDeducible").Value) Then grdOpT.Rows(aModficaciones(i)).Cells("IVA_Porc_NoDeducible").Value = 0
            If IsDBNull(grdOpT.Rows(aModficaciones(i)).Cells("IVA_Retenido").Value) OrElse Double.IsNaN(grdOpT.Rows(aModficaciones(i)).Cells("IVA_Retenido").Value) Then grdOpT.Rows(aModficaciones(i)).Cells("IVA_Retenido").Value = 0
            ' New row: filled first so the table has its schema, then added, sent with Update and
            ' filled again.
            If Id = -1 Then
                daOpT.Fill(dsOpT, "SAT_Operaciones_Terceros")
                Dim drRenglon As DataRow = dsOpT.Tables("SAT_Operaciones_Terceros").NewRow
                drRenglon.BeginEdit()
                drRenglon.Item("IdPoliza") = 0
                drRenglon.Item("IdMovPoliza") = 0
                drRenglon.Item("IdCta") = grdOpT.Rows(aModficaciones(i)).Cells("IdCta").Value
                drRenglon.Item("Fecha") = grdOpT.Rows(aModficaciones(i)).Cells("Fecha").Value
                ' Mes is taken from the row's date, so the new row falls in the month its date
                ' belongs to.
                drRenglon.Item("Mes") = Month(grdOpT.Rows(aModficaciones(i)).Cells("Fecha").Value)
                drRenglon.Item("ImporteSIVA") = grdOpT.Rows(aModficaciones(i)).Cells("ImporteSIVA").Value
                drRenglon.Item("IVA_16_Importe") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_16_Importe").Value
                drRenglon.Item("IVA_8_Importe") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_8_Importe").Value
                drRenglon.Item("IVA_0_Importe") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_0_Importe").Value
                drRenglon.Item("IVA_Exento_Importe") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_Exento_Importe").Value
                drRenglon.Item("IVA_NoDeducible") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_NoDeducible").Value
                drRenglon.Item("IVA16_NoDeducible") = grdOpT.Rows(aModficaciones(i)).Cells("IVA16_NoDeducible").Value
                drRenglon.Item("IVA8_NoDeducible") = grdOpT.Rows(aModficaciones(i)).Cells("IVA8_NoDeducible").Value
                drRenglon.Item("IVA_Porc_NoDeducible") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_Porc_NoDeducible").Value
                drRenglon.Item("IVA_Retenido") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_Retenido").Value
                drRenglon.Item("Importacion") = grdOpT.Rows(aModficaciones(i)).Cells("Importacion").Value
                drRenglon.Item("EsCombustible") = grdOpT.Rows(aModficaciones(i)).Cells("EsCombustible").Value
                drRenglon.Item("OpTerceros") = grdOpT.Rows(aModficaciones(i)).Cells("OpTerceros").Value
                ' Rows inserted here are marked as manual and verified (-1), so they pass the
                ' Verificado filter on reload.
                drRenglon.Item("ModManual") = -1
                drRenglon.Item("Verificado") = -1
                drRenglon.EndEdit()
                dsOpT.Tables("SAT_Operaciones_Terceros").Rows.Add(drRenglon)
                daOpT.Update(dsOpT, "SAT_Operaciones_Terceros")
                daOpT.Fill(dsOpT, "SAT_Operaciones_Terceros")
            Else
                ' Rows.Find searches by the table's primary key, so the filled table must have
                ' one.
                Dim drRenglon As DataRow = dsOpT.Tables("SAT_Operaciones_Terceros").Rows.Find(Id)
                If Not drRenglon Is Nothing Then
                    ' Any change to an amount, Importacion or EsCombustible copies every amount
                    ' and flag and sets ModManual to -1.
                    drRenglon.BeginEdit()
                    'Cambia cualquier dato en las columnas de importes
                    If (drRenglon.Item("ImporteSIVA") <> grdOpT.Rows(aModficaciones(i)).Cells("ImporteSIVA").Value OrElse
                        drRenglon.Item("IVA_16_Importe") <> grdOpT.Rows(aModficaciones(i)).Cells("IVA_16_Importe").Value OrElse
                        drRenglon.Item("IVA_8_Importe") <> grdOpT.Rows(aModficaciones(i)).Cells("IVA_8_Importe").Value OrElse
                        drRenglon.Item("IVA_0_Importe") <> grdOpT.Rows(aModficaciones(i)).Cells("IVA_0_Importe").Value OrElse
                        drRenglon.Item("IVA_Exento_Importe") <> grdOpT.Rows(aModficaciones(i)).Cells("IVA_Exento_Importe").Value OrElse
                        drRenglon.Item("IVA_NoDeducible") <> grdOpT.Rows(aModficaciones(i)).Cells("IVA_NoDeducible").Value OrElse
                        drRenglon.Item("IVA16_NoDeducible") <> grdOpT.Rows(aModficaciones(i)).Cells("IVA16_NoDeducible").Value OrElse
                        drRenglon.Item("IVA8_NoDeducible") <> grdOpT.Rows(aModficaciones(i)).Cells("IVA8_NoDeducible").Value OrElse
                        drRenglon.Item("IVA_Porc_NoDeducible") <> grdOpT.Rows(aModficaciones(i)).Cells("IVA_Porc_NoDeducible").Value OrElse
                        drRenglon.Item("IVA_Retenido") <> grdOpT.Rows(aModficaciones(i)).Cells("IVA_Retenido").Value OrElse
                        drRenglon.Item("Importacion") <> grdOpT.Rows(aModficaciones(i)).Cells("Importacion").Value) OrElse
                        drRenglon.Item("EsCombustible") <> grdOpT.Rows(aModficaciones(i)).Cells("EsCombustible").Value Then
                        drRenglon.Item("ImporteSIVA") = grdOpT.Rows(aModficaciones(i)).Cells("ImporteSIVA").Value
                        drRenglon.Item("IVA_16_Importe") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_16_Importe").Value
                        drRenglon.Item("IVA_8_Importe") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_8_Importe").Value
                        drRenglon.Item("IVA_0_Importe") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_0_Importe").Value
                        drRenglon.Item("IVA_Exento_Importe") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_Exento_Importe").Value
                        drRenglon.Item("IVA_NoDeducible") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_NoDeducible").Value
                        drRenglon.Item("IVA16_NoDeducible") = grdOpT.Rows(aModficaciones(i)).Cells("IVA16_NoDeducible").Value
                        drRenglon.Item("IVA8_NoDeducible") = grdOpT.Rows(aModficaciones(i)).Cells("IVA8_NoDeducible").Value
                        drRenglon.Item("IVA_Porc_NoDeducible") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_Porc_NoDeducible").Value
                        drRenglon.Item("IVA_Retenido") = grdOpT.Rows(aModficaciones(i)).Cells("IVA_Retenido").Value
                        drRenglon.Item("Importacion") = grdOpT.Rows(aModficaciones(i)).Cells("Importacion").Value
                        drRenglon.Item("EsCombustible") = grdOpT.Rows(aModficaciones(i)).Cells("EsCombustible").Value
                        drRenglon.Item("OpTerceros") = grdOpT.Rows(aModficaciones(i)).Cells("OpTerceros").Value
                        drRenglon.Item("ModManual") = -1
                    Else 'Solo actualiza el dato de Op_Terceros
                        ' When only OpTerceros changed, just that flag is written and ModManual is
                        ' left untouched.
                        drRenglon.Item("OpTerceros") = grdOpT.Rows(aModficaciones(i)).Cells("OpTerceros").Value
                    End If
                    drRenglon.EndEdit()
                    ' Each row is sent to the database as soon as it is edited, and AcceptChanges
                    ' clears its pending state before the next row.
                    daOpT.Update(dsOpT, "SAT_Operaciones_Terceros")
                    dsOpT.AcceptChanges()
                Else
                    ' The row number in the message is 1-based (stored index + 1).
                    If MsgBox("No fue posible localizar los datos del renglón: " & aModficaciones(i) + 1 &
                              vbCrLf & "¿ Desea continuar con el guardado de los datos omitiendo esto renglón ?",
                              MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then
                        dsOpT.Dispose()
                        dsOpT = Nothing
                        daOpT.Dispose()
                        daOpT = Nothing
                        ' Stopping here returns True after freeing the adapter and dataset; rows
                        ' already sent stay saved, and the edits stay on screen because no reload
                        ' runs.
                        Return True
                    End If
                End If
                cbr = Nothing
            End If
        Next
        dsOpT.Dispose()
        dsOpT = Nothing
        daOpT.Dispose()
        daOpT = Nothing
        ' Stores -1 under OpTA_Calc and calls pfaActualiza with this form's name once every
        ' recorded row has been written.
        pfrEM_Config_Guardar("OpTA_Calc", "-1")
        pfaActualiza("Operaciones_Terceros", Me.Name)
        ' A successful save reloads, which ends edit mode and clears the list of recorded rows.
        Return subCargarDatos(False)
' Reached only through On Error; returning True makes frm_Close cancel the close.
SalirError:
        MsgBox("Error al guardar los datos de las Operaciones de Terceros " &
               vbCrLf & "Error # " & Err.Number & "; " & Err.Description,
               MsgBoxStyle.Critical, Me.Text)
        Return True
    End Function

#End Region

End Class

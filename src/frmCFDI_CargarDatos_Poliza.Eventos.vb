' Event handlers for a form that lists CFDIs in grdCFDIs, filters them and lets the user mark rows
' to load. The user filters by period, RFC, date range and associated-account type, and each
' change that alters a filter calls subCargarDatos to reload the grid. The shared flag boEnProceso
' is set while code changes controls or reloads data, so handlers fired by those changes return
' early. Load calls subCargarDatos(True, True); when that returns True the form is flagged and
' closed once it becomes visible. The accept buttons set gsTexto and return DialogResult.OK, and
' the navigation and selection handlers call subVerificarEstado to refresh state for the current
' row.
Imports System.ComponentModel
Imports ACEcalCore
Imports ZenroRel.modACE_Comun
Imports ZenroRel.modDef
Imports ZenroRel.modEMA

Partial Public Class frmCFDI_CargarDatos_Poliza
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the combo's caption label by replacing its two-letter prefix with "lb", so cbPeriodo
    ''' becomes lbPeriodo. A trailing 1 or 2 is removed so numbered combos share one label. The
    ''' label is looked up among the combo's parent controls, so it must sit in the same container.
    ''' </summary>
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbPeriodo.LostFocus, cbMostrarRFC.LostFocus, cbTipoDocs.LostFocus, cbBancoAsoc.LostFocus
        Dim cbo As ComboBox = CType(sender, ComboBox)
        Dim sNomLab = "lb" & Mid(cbo.Name, 3)
        If Mid(sNomLab, sNomLab.Length) = "1" Or Mid(sNomLab, sNomLab.Length) = "2" Then sNomLab = Mid(sNomLab, 1, sNomLab.Length - 1)
        Dim lb As Label = CType(cbo.Parent.Controls.Item(sNomLab), Label)
        Call pfcTx_Foco(lb, "Neg")
    End Sub

    ''' <summary>
    ''' Reloads only when the chosen period or RFC differs from the stored value. cbTipoDocs and
    ''' cbBancoAsoc are wired here but match no Case, so for them the handler only sets and clears
    ''' the flag.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTipoDocs.SelectedIndexChanged, cbPeriodo.SelectedIndexChanged, cbMostrarRFC.SelectedIndexChanged, cbBancoAsoc.SelectedIndexChanged
        'apertura
        If boEnProceso Then Exit Sub
        Dim cbo As ComboBox = CType(sender, ComboBox)
        If cbo.Items.Count < 0 Then Exit Sub
        If cbo.SelectedIndex < 0 Then Exit Sub
        Dim Idx As Integer = cbo.SelectedIndex
        If Idx < 0 Then Exit Sub
        'continuar
        boEnProceso = True
        Select Case cbo.Name
            Case cbPeriodo.Name
                ' iCB_Periodo caches the last applied period, so selecting the same period again
                ' does not reload.
                If iCB_Periodo <> cbPeriodo.SelectedValue Then
                    iCB_Periodo = cbPeriodo.SelectedValue
                    Call subCargarDatos(False, False)
                End If
            Case cbMostrarRFC.Name
                If sMostrarRFC <> cbMostrarRFC.Text Then
                    ' Text that is not an item in the list is reported and sMostrarRFC keeps its
                    ' previous value.
                    If Not cbMostrarRFC.Items.Contains(cbMostrarRFC.Text) Then
                        MsgBox("No se puede localizar el RFC " & cbMostrarRFC.Text)
                    Else
                        sMostrarRFC = cbMostrarRFC.Text
                        Call subCargarDatos(False, False)
                    End If
                End If
        End Select
        ' Cleared only after the reload, so selection events raised while subCargarDatos refills
        ' combos are ignored.
        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Handles RFC text typed without picking an item. It first tries an exact match, then tries
    ''' the form returned by CS_RFC. If neither is in the list it shows a message and cancels, which
    ''' keeps focus in the combo until the text is valid or empty.
    ''' </summary>
    Private Sub cbMostrarRFC_Validating(sender As Object, e As CancelEventArgs) Handles cbMostrarRFC.Validating
        If boEnProceso Then Exit Sub
        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.SelectedIndex >= 0 Then Exit Sub
        If cb.Items.Count < 0 Then Exit Sub
        Dim sRFC As String = cb.Text
        If sRFC = "" Then Exit Sub
        Dim Idx As Integer = cb.FindStringExact(sRFC)
        If Idx >= 0 Then
            cb.SelectedIndex = Idx
            Exit Sub
        End If
        Dim sRfcFix As String = CS_RFC(sRFC)
        If sRfcFix <> sRFC Then
            sRFC = sRfcFix
            Idx = cb.FindStringExact(sRFC)
            If Idx >= 0 Then
                ' The flag makes cb_SelectedIndexChanged return early for these programmatic Text
                ' and SelectedIndex changes, so no reload happens inside validation.
                boEnProceso = True
                cb.Text = sRFC
                cb.SelectedIndex = Idx
                boEnProceso = False
                Exit Sub
            End If
        End If
        MsgBox("No se puede localizar el RFC: " & cb.Text, MsgBoxStyle.Critical, Me.Text)
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' Both accumulation checkboxes share this handler and are kept mutually exclusive, with the
    ''' one just checked winning. Checking Total while MetodoPago is checked clears MetodoPago, and
    ''' checking MetodoPago clears Total. Nothing changes while MetodoPago is unchecked.
    ''' </summary>
    Private Sub chkAcumuladoMetodoPago_CheckedChanged(sender As Object, e As EventArgs) Handles chkAcumuladoMetodoPago.CheckedChanged, chkAcumuladoTotal.CheckedChanged
        If boEnProceso Then Exit Sub
        boEnProceso = True
        If chkAcumuladoMetodoPago.Checked Then
            If sender.Name = chkAcumuladoMetodoPago.Name Then chkAcumuladoTotal.Checked = False Else If chkAcumuladoTotal.Checked Then chkAcumuladoMetodoPago.Checked = False
        End If
        boEnProceso = False
    End Sub
    ''' <summary>
    ''' chkCtaAsoc1 and chkCtaAsoc2 act as a radio pair: checking one clears the other, and
    ''' unchecking one checks the other, so exactly one stays checked. The flag stops the partner's
    ''' handler from reacting to that programmatic change. boSoloGastos is True when chkCtaAsoc1 is
    ''' checked, and the reload passes True as its second argument.
    ''' </summary>
    Private Sub chkCtaAsoc1_CheckedChanged(sender As Object, e As EventArgs) Handles chkCtaAsoc1.CheckedChanged
        If boEnProceso Then Exit Sub
        boEnProceso = True
        If chkCtaAsoc1.Checked Then
            If chkCtaAsoc2.Checked Then chkCtaAsoc2.Checked = False
        Else
            If Not chkCtaAsoc2.Checked Then chkCtaAsoc2.Checked = True
        End If
        boSoloGastos = chkCtaAsoc1.Checked
        Call subCargarDatos(False, True)
        boEnProceso = False
    End Sub

    Private Sub chkCtaAsoc2_CheckedChanged(sender As Object, e As EventArgs) Handles chkCtaAsoc2.CheckedChanged
        If boEnProceso Then Exit Sub
        boEnProceso = True
        If chkCtaAsoc2.Checked Then
            If chkCtaAsoc1.Checked Then chkCtaAsoc1.Checked = False
        Else
            If Not chkCtaAsoc1.Checked Then chkCtaAsoc1.Checked = True
        End If
        ' Because the pair is kept exclusive, this gives the same value as
        ' chkCtaAsoc1_CheckedChanged does for the same state.
        boSoloGastos = Not chkCtaAsoc2.Checked
        Call subCargarDatos(False, True)
        boEnProceso = False
    End Sub

    Private Sub chkMostarTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkMostarTodos.CheckedChanged
        Call subCargarDatos(False, False)
    End Sub


    ''' <summary>
    ''' Reloads only while chkTipoCdfiPagos2 is checked and the poliza type is "DIA".
    ''' </summary>
    Private Sub chkTipoCdfiPagos3_CheckedChanged(sender As Object, e As EventArgs) Handles chkTipoCdfiPagos3.CheckedChanged
        If boEnProceso Or Not chkTipoCdfiPagos2.Checked Then Exit Sub
        If sTipoPoliza = "DIA" Then Call subCargarDatos(False, False)
    End Sub

    Private Sub chkVerEmisor_CheckedChanged(sender As Object, e As EventArgs) Handles chkVerEmisor.CheckedChanged
        colEmisor.Visible = chkVerEmisor.Checked
        colEmisor_RFC.Visible = chkVerEmisor.Checked
    End Sub

    Private Sub chkVerFechaCFDI_CheckedChanged(sender As Object, e As EventArgs) Handles chkVerFechaCFDI.CheckedChanged
        colFechaCFDI.Visible = chkVerFechaCFDI.Checked
    End Sub

    Private Sub chkVerReceptor_CheckedChanged(sender As Object, e As EventArgs) Handles chkVerReceptor.CheckedChanged
        colReceptor.Visible = chkVerReceptor.Checked
        colReceptor_RFC.Visible = chkVerReceptor.Checked
    End Sub

    ''' <summary>
    ''' Toggles the configuration panel. When shown, its right edge lines up with cmdConfig's right
    ''' edge, just below the button and the ts1 height. For example, with panPoliza.Left 10,
    ''' cmdConfig.Left 500, width 30 and panel width 200, Left becomes 340.
    ''' </summary>
    Private Sub cmdConfig_Click(sender As Object, e As EventArgs) Handles cmdConfig.Click
        If panConfig.Visible Then
            panConfig.Visible = False
        Else
            If panConfig.Left <> panPoliza.Left + cmdConfig.Left + cmdConfig.Width - panConfig.Width Then
                panConfig.Left = panPoliza.Left + cmdConfig.Left + cmdConfig.Width - panConfig.Width
                panConfig.Top = panPoliza.Top + cmdConfig.Top + cmdConfig.Height + ts1.Height
            End If
            panConfig.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the Excel header from the form title, the period text and two empty lines. For period
    ''' values 102 and 103 the combo text is replaced by the range fInicio to fTerminacion,
    ''' formatted and joined with " al ".
    ''' </summary>
    Private Sub cmdExcel_Click(sender As Object, e As EventArgs) Handles cmdExcel.Click
        Dim sPeriodo As String = lbPeriodo.Text & " " & cbPeriodo.Text
        If iCB_Periodo = 102 Or iCB_Periodo = 103 Then sPeriodo = lbPeriodo.Text & " " & pffPeriodo(fInicio, fTerminacion, "FSL", 5, " al ")
        Dim sSubTitulo As String = ""
        Dim vHea() As String = {Me.Text, sPeriodo, sSubTitulo, ""}

        Call pfcEX_Excel(vHea, grdCFDIs, New String() {}, 0, "", False, True, True)

    End Sub

    ''' <summary>
    ''' Moving the current cell to row 0's UUID column ends any cell edit in progress before the
    ''' form returns.
    ''' </summary>
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click

        If grdCFDIs.RowCount > 0 Then
            grdCFDIs.CurrentCell = grdCFDIs.Rows(0).Cells(colUUID.Index)
        End If

        ' The caller gets "<form name>||CargarCFDI" in gsTexto.
        gsTexto = Me.Name & "||CargarCFDI"
        ' Setting the result ends the modal display: the form is closed but not disposed, so it
        ' and its grid stay alive for the caller after gsTexto has been set.
        Me.DialogResult = DialogResult.OK

    End Sub
    ''' <summary>
    ''' Each navigation button keeps the current column, moves the row and returns early at the
    ''' boundary, then calls subVerificarEstado for the new row.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        If grdCFDIs.Rows.Count < 1 Then Exit Sub

        Dim iCol As Integer = grdCFDIs.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdCFDIs.CurrentCell.RowIndex
        If iRow = 0 Then Exit Sub

        iRow = iRow - 1
        grdCFDIs.CurrentCell = grdCFDIs(iCol, iRow)
        Call subVerificarEstado()
    End Sub

    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If grdCFDIs.Rows.Count < 1 Then Exit Sub

        Dim iCol As Integer = grdCFDIs.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdCFDIs.CurrentCell.RowIndex
        If iRow = 0 Then Exit Sub

        grdCFDIs.CurrentCell = grdCFDIs.Item(iCol, 0)
        Call subVerificarEstado()
    End Sub

    ''' <summary>
    ''' The last row index is Rows.Count - 1, so with 5 rows the handler stops at row 4.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If grdCFDIs.Rows.Count < 1 Then Exit Sub

        Dim iCol As Integer = grdCFDIs.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdCFDIs.CurrentCell.RowIndex
        If iRow = grdCFDIs.Rows.Count - 1 Then Exit Sub

        iRow = iRow + 1
        grdCFDIs.CurrentCell = grdCFDIs(iCol, iRow)
        Call subVerificarEstado()
    End Sub

    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If grdCFDIs.Rows.Count < 1 Then Exit Sub

        Dim iCol As Integer = grdCFDIs.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdCFDIs.CurrentCell.RowIndex
        If iRow = grdCFDIs.Rows.Count - 1 Then Exit Sub

        iRow = grdCFDIs.Rows.Count - 1
        grdCFDIs.CurrentCell = grdCFDIs(iCol, iRow)
        Call subVerificarEstado()
    End Sub
    Private Sub cmdTipoDocs_Click(sender As Object, e As EventArgs) Handles cmdTipoDocs.Click
        panTipoCDFI.Visible = Not panTipoCDFI.Visible
    End Sub

    ''' <summary>
    ''' cmdDeshacer closes the form just like cmdSalir, so closing a modal form this way leaves
    ''' DialogResult as Cancel instead of OK.
    ''' </summary>
    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click, cmdDeshacer.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Clears the colCargar mark from iSelRow to the end. cmdSelecc_Quitar clears every row, while
    ''' QuitarRestantes starts after the current row. For example, with the current row at 3, rows 4
    ''' onward are cleared and rows 0 to 3 keep their marks.
    ''' </summary>
    Private Sub cmdSelecc_Quitar_Click(sender As Object, e As EventArgs) Handles cmdSelecc_QuitarRestantes.Click, cmdSelecc_Quitar.Click
        Dim iSelRow As Short = 0
        If sender.name = cmdSelecc_QuitarRestantes.Name And grdCFDIs.CurrentCell IsNot Nothing Then
            iSelRow = grdCFDIs.CurrentCell.RowIndex + 1
        End If
        For i As Integer = iSelRow To grdCFDIs.Rows.Count - 1
            grdCFDIs.Rows(i).Cells(colCargar.Name).Value = 0
        Next
    End Sub

    ''' <summary>
    ''' Marks every row, or only the first 10 (rows 0 to 9) or first 5. With 7 rows and
    ''' cmdSelecc_10, iSelRow stays 6 and all seven are marked. With no rows iSelRow is -1 and the
    ''' loop does not run.
    ''' </summary>
    Private Sub cmdSelecc_Todos_Click(sender As Object, e As EventArgs) Handles cmdSelecc_Todos.Click, cmdSelecc_10.Click, cmdSelecc_5.Click
        Dim iSelRow As Short = grdCFDIs.Rows.Count - 1
        If sender.name = cmdSelecc_10.Name And iSelRow > 9 Then
            iSelRow = 9
        End If
        If sender.name = cmdSelecc_5.Name And iSelRow > 4 Then
            iSelRow = 4
        End If

        For i = 0 To iSelRow
            ' In payment mode the mark for each row comes from subVerifcarCfdiASeleccionar instead
            ' of being True.
            grdCFDIs.Rows(i).Cells(colCargar.Name).Value = If(chkTipoCdfiPagos2.Checked, subVerifcarCfdiASeleccionar(i), True)
        Next

        cmdExcel.Visible = True

    End Sub
    ''' <summary>
    ''' Returns to the caller exactly as cmdGuardar does, with the same gsTexto and DialogResult.
    ''' </summary>
    Private Sub cmdXML_Click(sender As Object, e As EventArgs) Handles cmdXML.Click
        If grdCFDIs.RowCount > 0 Then
            grdCFDIs.CurrentCell = grdCFDIs.Rows(0).Cells(colUUID.Index)
        End If

        gsTexto = Me.Name & "||CargarCFDI"
        Me.DialogResult = DialogResult.OK

    End Sub

    ''' <summary>
    ''' Only the CFDI date column visibility is saved, under "CDFI_Fecha" as "Si" or "No".
    ''' </summary>
    Private Sub frm_Close(sender As Object, e As EventArgs) Handles Me.Closing
        'GUARDAR la configuraciones del usuario
        Call pfrEM_Config_Guardar("CDFI_Fecha", If(chkVerFechaCFDI.Checked, "Si", "No"))
    End Sub

    ''' <summary>
    ''' boEnProceso stays True through the load, so handlers fired while subCargarDatos fills
    ''' controls do nothing. When subCargarDatos returns True, the form is flagged and closed later
    ''' from frm_VisibleChanged.
    ''' </summary>
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        boEnProceso = True
        boCerrarForm = False
        boSoloIngresoEgreso = False

        'CARGAR los datos
        If subCargarDatos(True, True) Then boCerrarForm = True : Exit Sub

        Dim iHeightAnt As Long = frmAP_Menu.Height
        Dim iWidthAnt As Long = frmAP_Menu.Width

        ' The form is sized to 95% of frmAP_Menu and placed at the top-left corner; a menu height
        ' of 800 gives 760.
        Me.Height = iHeightAnt * 0.95
        Me.Width = iWidthAnt * 0.95
        Me.Top = 0
        Me.Left = 0

        boEnProceso = False

    End Sub

    ''' <summary>
    ''' When the load flagged the form to close, it closes as soon as it becomes visible; otherwise
    ''' the grid layout is recomputed.
    ''' </summary>
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then Me.Close() : Exit Sub
        Call frm_Resize(sender, e)
    End Sub

    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps the grid's left margin on both sides and at the bottom of Panel2, below panPoliza.
        grdCFDIs.Width = Math.Max(100, Panel2.ClientSize.Width - grdCFDIs.Left * 2)
        grdCFDIs.Height = Math.Max(100, Panel2.ClientSize.Height - grdCFDIs.Top - grdCFDIs.Left)
    End Sub

    ''' <summary>
    ''' Attached to the grid's combo editor by grdCFDIs_EditingControlShowing. It writes the
    ''' selected value into both colNomCtaAsoc and colNumCtaAsoc of the current row, so picking by
    ''' number or by name keeps both cells in step. It returns while SelectedValue is a DataRowView
    ''' instead of a plain value.
    ''' </summary>
    Private Sub grd_cb_SelectedIndexChanged(sender As Object, e As EventArgs)

        If boEnProceso Then Exit Sub
        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub
        Dim Idx As Integer = cb.SelectedIndex
        If Idx < 0 Then Exit Sub
        If cb.SelectedValue.ToString = "System.Data.DataRowView" Then Exit Sub

        ' se cambio el valor en el combo, cambia el old
        Dim iRow As Integer = grdCFDIs.CurrentRow.Index

        Try
            boEnProceso = True
            ' Each cell is written only when its value differs, which avoids raising cell changes
            ' when nothing changed.
            If cb.SelectedValue <> grdCFDIs.Rows(iRow).Cells(colNomCtaAsoc.Name).Value Then grdCFDIs.Rows(iRow).Cells(colNomCtaAsoc.Name).Value = cb.SelectedValue
            If cb.SelectedValue <> grdCFDIs.Rows(iRow).Cells(colNumCtaAsoc.Name).Value Then grdCFDIs.Rows(iRow).Cells(colNumCtaAsoc.Name).Value = cb.SelectedValue
            boEnProceso = False
        Catch ex As Exception
            ' The flag is also cleared on error, so later events are not blocked.
            MsgBox("Error al validar los datos de la selección de la cuenta" & ex.Message, MsgBoxStyle.Critical, Me.Text)
            boEnProceso = False
        End Try


    End Sub

    ''' <summary>
    ''' Validating handler for the grid's combo editor. An exact text match is selected directly.
    ''' Otherwise, only in the colNumCtaAsoc column, the typed number is reformatted by pfrEMA_CCF
    ''' and searched again. If it is still missing, cancelling keeps the editor open.
    ''' </summary>
    Private Sub cb_Validating(sender As Object, e As CancelEventArgs)
        If boEnProceso Then Exit Sub
        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.SelectedIndex >= 0 Then Exit Sub
        If cb.Items.Count < 0 Then Exit Sub
        Dim sNum As String = cb.Text
        If sNum = "" Then Exit Sub
        Dim Idx As Integer = cb.FindStringExact(sNum)
        If Idx >= 0 Then
            cb.SelectedIndex = Idx
            Exit Sub
        End If

        'no esta el codigo..
        If grdCFDIs.CurrentCell Is Nothing OrElse grdCFDIs.CurrentCell.ColumnIndex <> colNumCtaAsoc.Index Then Exit Sub


        Dim sNumNew As String = pfrEMA_CCF(sNum, False, False, False)
        Idx = cb.FindStringExact(sNumNew)
        If Idx >= 0 Then
            boEnProceso = True
            cb.Text = sNumNew
            cb.SelectedIndex = Idx
            boEnProceso = False
            Exit Sub
        Else
            MsgBox("No se puede localizar la cuenta: " & sNumNew, MsgBoxStyle.Critical, Me.Text)
            e.Cancel = True
        End If

    End Sub

    Private Sub grdCFDIs_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles grdCFDIs.CellBeginEdit

    End Sub

    ''' <summary>
    ''' In payment mode, a row whose aCFDI entry at index 15 is "Pago" loses its mark when
    ''' subVerifcarCfdiASeleccionar rejects it. aCFDI columns are indexed by grid row.
    ''' </summary>
    Private Sub grdCFDIs_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdCFDIs.CellEndEdit
        If boEnProceso Then Exit Sub
        If chkTipoCdfiPagos2.Checked = False Then
            Exit Sub
        End If
        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub
        Dim iRow As Integer = grdCFDIs.CurrentCell.RowIndex
        If aCFDI(15, iRow) <> "Pago" Then Exit Sub
        If Not subVerifcarCfdiASeleccionar(iRow) Then
            'validar para qie no se pueda seleccionar.
            grdCFDIs.Rows(iRow).Cells(colCargar.Name).Value = 0
        End If

    End Sub

    ''' <summary>
    ''' Takes the receptor RFC when iTipoDoc is 0 and the emisor RFC otherwise, from the current
    ''' row. When that differs from sMostrarRFC, it reloads for that RFC and marks every row, using
    ''' -1 (True in VB) or the verification result in payment mode. It then moves to the first row.
    ''' The single Case always matches, because sMostrarRFC was just set to sVal.
    ''' </summary>
    Private Sub grdCFDIs_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdCFDIs.CellDoubleClick
        'soloCargar si el emisor o receptor son diferenetes del RFC seleccionado
        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub
        If grdCFDIs.Rows.Count <= 0 Then Exit Sub
        If boEnProceso Then Exit Sub

        Dim sVal As String = grdCFDIs.Rows(grdCFDIs.CurrentRow.Index).Cells(If(iTipoDoc = 0, colReceptor_RFC.Name, colEmisor_RFC.Name)).Value
        If sVal <> sMostrarRFC Then
            sMostrarRFC = sVal
            Call subCargarDatos(False, False)
            boEnProceso = True
            Select Case sMostrarRFC
                Case sVal
                    For i As Integer = 0 To grdCFDIs.RowCount - 1
                        grdCFDIs.Rows(i).Cells(colCargar.Name).Value = If(chkTipoCdfiPagos2.Checked, subVerifcarCfdiASeleccionar(i), -1)
                    Next
            End Select
            grdCFDIs.CurrentCell = grdCFDIs.Rows(0).Cells(colUUID.Index)
            boEnProceso = False
        End If

    End Sub

    ''' <summary>
    ''' Account columns skip all formatting. RFC columns get a tooltip describing the double-click
    ''' behaviour. When aEstadoCFDI for the row is 100 or more, the UUID cell gets a salmon
    ''' background and the Estado cell gets red text.
    ''' </summary>
    Private Sub grdCFDIs_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grdCFDIs.CellFormatting
        'colorear las columnas
        If e.ColumnIndex = colNumCtaAsoc.Index Or e.ColumnIndex = colNomCtaAsoc.Index Then Exit Sub
        If e.ColumnIndex = colEmisor_RFC.Index Or e.ColumnIndex = colReceptor_RFC.Index Then
            If e.Value IsNot Nothing Then
                grdCFDIs.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = "Doble click sobre el renglón acumula RFC iguales"
            End If
        End If

        If e.RowIndex >= 0 AndAlso e.RowIndex <= aEstadoCFDI.Length Then
            If e.ColumnIndex = grdCFDIs.Columns.Item(colUUID.Name).Index AndAlso aEstadoCFDI(e.RowIndex) >= 100 Then
                e.CellStyle.BackColor = Color.LightSalmon
            ElseIf e.ColumnIndex = grdCFDIs.Columns.Item(colEstado.Name).Index AndAlso aEstadoCFDI(e.RowIndex) >= 100 Then
                e.CellStyle.ForeColor = Color.Red
            End If
        End If

    End Sub
    ''' <summary>
    ''' Highlights the newly entered cell in cyan; grdCFDIs_CellLeave restores its colour.
    ''' </summary>
    Private Sub grdCFDIs_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grdCFDIs.CellEnter
        Call subVerificarEstado()
        'marcar la nueva celda..
        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub

        grdCFDIs.CurrentCell.Style.BackColor = Color.Cyan
    End Sub

    ''' <summary>
    ''' Restores the colour of the cell being left by copying it from another cell in the same row.
    ''' That is the last column, or the one before it when the last column is the one being left.
    ''' With 8 columns, leaving column 2 copies column 7, and leaving column 7 copies column 6.
    ''' </summary>
    Private Sub grdCFDIs_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles grdCFDIs.CellLeave
        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub
        Dim iCol As Integer = grdCFDIs.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdCFDIs.CurrentCell.RowIndex
        If iCol + 1 < grdCFDIs.ColumnCount Then
            iCol = grdCFDIs.ColumnCount - 1
        Else
            iCol = iCol - 1
        End If

        grdCFDIs.CurrentCell.Style.BackColor = grdCFDIs.Rows(iRow).Cells(iCol).Style.BackColor
    End Sub

    ''' <summary>
    ''' Puts error text on the cell and stops the grid's default exception dialog. For the account
    ''' columns, both account cells of the row are also emptied so the invalid account is not kept.
    ''' </summary>
    Private Sub grdCFDIs_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grdCFDIs.DataError
        'mensaje de validacion
        Dim dg As DataGridView = CType(sender, DataGridView)
        dg.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos"
        If e.ColumnIndex = colNumCtaAsoc.Index Or e.ColumnIndex = colNomCtaAsoc.Index Then
            dg.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos, la cuenta no existe o ya no es válida"
            grdCFDIs.Rows(e.RowIndex).Cells(colNumCtaAsoc.Name).Value = Nothing
            grdCFDIs.Rows(e.RowIndex).Cells(colNomCtaAsoc.Name).Value = Nothing
        End If
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' The DropDown style lets the user type an account number, which cb_Validating then checks.
    ''' Because the grid reuses its editing control, each handler is removed before it is added so
    ''' it is never attached twice.
    ''' </summary>
    Private Sub grdCFDIs_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles grdCFDIs.EditingControlShowing
        If e.Control Is Nothing Then Exit Sub
        If TypeOf e.Control Is ComboBox Then
            Dim cbo As ComboBox = TryCast(e.Control, ComboBox)
            cbo.DropDownStyle = ComboBoxStyle.DropDown
            If cbo IsNot Nothing Then
                ' clear any existing event handler 
                RemoveHandler cbo.SelectedIndexChanged, AddressOf grd_cb_SelectedIndexChanged
                AddHandler cbo.SelectedIndexChanged, AddressOf grd_cb_SelectedIndexChanged
                ' clear any existing event handler 
                RemoveHandler cbo.Validating, AddressOf cb_Validating
                AddHandler cbo.Validating, AddressOf cb_Validating
                cbo.BackColor = Color.Cyan
            End If
        End If
    End Sub


    ''' <summary>
    ''' A right-click on a cell makes it current and attaches menuVerCFDI, so the menu acts on that
    ''' row. Clicks outside cells are ignored.
    ''' </summary>
    Private Sub grdCFDIs_MouseDown(sender As Object, e As MouseEventArgs) Handles grdCFDIs.MouseDown
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
        Dim dgh As DataGridView.HitTestInfo = grdCFDIs.HitTest(e.X, e.Y)
        If dgh.Type <> DataGridViewHitTestType.Cell Then Exit Sub

        grdCFDIs.CurrentCell = grdCFDIs(dgh.ColumnIndex, dgh.RowIndex)
        grdCFDIs.ContextMenuStrip = menuVerCFDI
    End Sub

    Private Sub grdCFDIs_GotFocus(sender As Object, e As EventArgs) Handles grdCFDIs.GotFocus

    End Sub

    Private Sub grdCFDIs_SelectionChanged(sender As Object, e As EventArgs) Handles grdCFDIs.SelectionChanged
        If boEnProceso Then Exit Sub
        Call subVerificarEstado()

    End Sub

    Private Sub grdCFDIs_Validating(sender As Object, e As CancelEventArgs) Handles grdCFDIs.Validating

    End Sub
    ''' <summary>
    ''' The context-menu items forward to the existing buttons through PerformClick, so both paths
    ''' run the same click handler.
    ''' </summary>
    Private Sub menud_VerCFDI_Click(sender As Object, e As EventArgs) Handles menud_VerCFDI.Click
        btnVerCFDI.PerformClick()
    End Sub
    Private Sub menud_VerXML_Click(sender As Object, e As EventArgs) Handles menud_VerXML.Click
        btnXML.PerformClick()
    End Sub
    ''' <summary>
    ''' Double-clicking the configuration panel reveals the extra buttons for selecting 10 or 5 rows
    ''' and for clearing the remaining rows.
    ''' </summary>
    Private Sub panConfig_DoubleClick(sender As Object, e As EventArgs) Handles panConfig.DoubleClick
        cmdSelecc_10.Visible = True
        cmdSelecc_5.Visible = True
        cmdSelecc_QuitarRestantes.Visible = True

    End Sub

    ''' <summary>
    ''' Each tick adds one "=" on each side of the label, up to five, then starts over; any other
    ''' text restarts at "Actualizando". DoEvents lets queued messages, including the label's
    ''' repaint, be processed.
    ''' </summary>
    Private Sub tmr1_Tick(sender As Object, e As EventArgs) Handles tmr1.Tick

        Select Case lbActualizando.Text
            Case "Actualizando"
                lbActualizando.Text = "= Actualizando ="
            Case "= Actualizando ="
                lbActualizando.Text = "== Actualizando =="
            Case "== Actualizando =="
                lbActualizando.Text = "=== Actualizando ==="
            Case "=== Actualizando ==="
                lbActualizando.Text = "==== Actualizando ===="
            Case "==== Actualizando ===="
                lbActualizando.Text = "===== Actualizando ====="
            Case Else
                lbActualizando.Text = "Actualizando"
        End Select
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Uses the same "lb" plus name-suffix lookup as cb_LostFocus, without stripping a digit, and
    ''' applies the "Az2" focus style with the textbox passed in.
    ''' </summary>
    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txFechaInicio.GotFocus, txFechaTermino.GotFocus, txTipoPoliza.GotFocus, txTipoDocs.GotFocus
        Dim tb As TextBox = CType(sender, TextBox)
        Dim sNomLab = "lb" & Mid(tb.Name, 3)
        Dim lb As Label = CType(tb.Parent.Controls.Item(sNomLab), Label)
        Call pfcTx_Foco(lb, "Az2", True, tb)
    End Sub

    ''' <summary>
    ''' Enter moves to the next control in tab order and Shift+Enter moves back. SuppressKeyPress
    ''' keeps the Enter key from reaching the textbox.
    ''' </summary>
    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txFechaInicio.KeyDown, txFechaTermino.KeyDown, txTipoPoliza.KeyDown, txTipoDocs.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim bShift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Return AndAlso e.Modifiers = Keys.Shift)

        Me.SelectNextControl(Me.ActiveControl, Not bShift, True, True, True)

        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Date fields accept digits, comma, slash, hyphen, space and letters in either case.
    ''' Backspace, Enter and the Ctrl+C, Ctrl+V and Ctrl+X control characters (3, 22, 24) always
    ''' pass. Any other key is blocked with a message.
    ''' </summary>
    Private Sub tx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txFechaInicio.KeyPress, txFechaTermino.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim sRefer As String = "0123456789"
        If tb.Name = txFechaInicio.Name Or tb.Name = txFechaTermino.Name Then
            sRefer = sRefer & ","
            sRefer = sRefer & "/- "   '  diagonal , guion, o espacio
            sRefer = sRefer & "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            sRefer = sRefer & ("ABCDEFGHIJKLMNOPQRSTUVWXYZ").ToLower
        End If
        If AscW(e.KeyChar) <> 8 And e.KeyChar <> Convert.ToChar(13) And e.KeyChar <> Convert.ToChar(3) And e.KeyChar <> Convert.ToChar(22) And e.KeyChar <> Convert.ToChar(24) Then
            If sRefer.IndexOf(e.KeyChar) = -1 Then
                Beep()
                MsgBox("El caracter: """ & e.KeyChar & """ no es válido para el campo actual", MsgBoxStyle.Information, Me.Text)
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the caption label to the "Neg" style, matching the other LostFocus handler.
    ''' </summary>
    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txFechaInicio.LostFocus, txFechaTermino.LostFocus, txTipoPoliza.LostFocus, txTipoDocs.LostFocus
        Dim tb As TextBox = CType(sender, TextBox)
        Dim sNomLab = "lb" & Mid(tb.Name, 3)
        Dim lb As Label = CType(tb.Parent.Controls.Item(sNomLab), Label)
        Call pfcTx_Foco(lb, "Neg")
    End Sub

    ''' <summary>
    ''' Accepts dates from one year before AP_Ejercicio_PerInicio to one year after
    ''' AP_Ejercicio_PerFin. For an exercise running January to December, that is January of the
    ''' previous year through December of the following year. The textbox's current stored date is
    ''' passed as the fallback.
    ''' </summary>
    Private Sub txFecha_Validating(sender As Object, e As CancelEventArgs) Handles txFechaInicio.Validating, txFechaTermino.Validating
        If boEnProceso Then Exit Sub

        Dim tb As TextBox = CType(sender, TextBox)
        Dim bCancel As Boolean = False
        Dim bBlanquear As Boolean = False

        'Validar la fecha del texbox
        Dim fIni As Date = If(tb.Name = txFechaInicio.Name, fInicio, fTerminacion)
        Dim feMax As Date = AP_Ejercicio_PerFin.AddYears(1)
        Dim feMin As Date = AP_Ejercicio_PerInicio.AddYears(-1)
        Dim sMensaMax As String = "La fecha máxima del período es del " & pffFecha(AP_Ejercicio_PerFin, "FSL")

        Dim sMensaMin As String = "La fecha mínima del período es del " & pffFecha(AP_Ejercicio_PerInicio, "FSL")
        Dim fValidada As Date = pfcTB_Fecha_Validar(tb, fIni, "FSL", feMax, feMin, sMensaMax, sMensaMin, Me.Text, bCancel, bBlanquear, fIni, boEnProceso)

        ' When pfcTB_Fecha_Validar blanks or cancels, nothing is reloaded, and focus is held only
        ' in the cancel case.
        If bBlanquear Or bCancel Then
            e.Cancel = bCancel
            boEnProceso = False
        Else
            ' The range is never left inverted. Moving the start past the end pulls the end up to
            ' it, and moving the end before the start pulls the start down, and the other textbox
            ' is rewritten. The data reloads only when the date actually changed.
            boEnProceso = True
            If tb.Name = txFechaInicio.Name Then
                If fInicio <> fValidada Then
                    fInicio = fValidada
                    If fInicio > fTerminacion Then
                        fTerminacion = fInicio
                        txFechaTermino.Text = pffFecha(fTerminacion, "FSL")
                    End If
                    Call subCargarDatos(False, False)
                End If
            Else
                If fTerminacion <> fValidada Then
                    fTerminacion = fValidada
                    If fInicio > fTerminacion Then
                        fInicio = fTerminacion
                        txFechaInicio.Text = pffFecha(fInicio, "FSL")
                    End If
                    Call subCargarDatos(False, False)
                End If
            End If

            boEnProceso = False
        End If
    End Sub

End Class

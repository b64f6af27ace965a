' Lists the accounting entries (pólizas) for one period in a grid and lets the user open any of
' them in the entry viewer. The period comes either from a month date picker or from a period
' combo whose codes cover one month or a run of two, three or six months; cmdCambioFecha switches
' between them. subCargarDatos builds the filter, reloads the grid and returns True on failure.
' boEnProceso mutes the change handlers while a load is running. subActualiza only flags a pending
' reload, which the next focus or selection event carries out.
Imports System.ComponentModel

Public Class frmIVA_Resumen

#Region " Declaraciones "
	''' <summary>
	''' Set when the first load fails, so that VisibleChanged closes the form once it is shown.
	''' </summary>
	Private boCerrarForm As Boolean
	''' <summary>
	''' Starts True so that change events raised while the controls are filled during Load are
	''' ignored until the first load succeeds.
	''' </summary>
	Private boEnProceso As Boolean = True
	''' <summary>
	''' Month (1 to 12) taken from dtPeriodo; it drives the filter when the combo mode is off.
	''' </summary>
	Private iPeriodo As Integer = 0
	''' <summary>
	''' Raised by subActualiza; cleared at the start of subCargarDatos, so a request made during a
	''' load still waits for the next trigger.
	''' </summary>
	Private boPendiente As Boolean = False
	Private iLineaPasivo As Integer = 0

	''' <summary>
	''' True when the period combo, not the date picker, selects the period. Saved as "S"/"N" under
	''' IVA_ResP.
	''' </summary>
	Private boCB_Periodo As Boolean = False
	''' <summary>
	''' Period code chosen in cbPeriodo; the ranges it can take are decoded in subCargarDatos.
	''' </summary>
	Private iCB_Periodo As Integer = 0

	Private iCB_Formato As Integer = 0

#End Region

#Region " Procedimientos Generales "
	''' <summary>
	''' Finds the caption label by swapping the "cb" prefix for "lb" and dropping a trailing 1 or 2,
	''' so cbPeriodo maps to lbPeriodo and a cbX1 would also map to lbX. GotFocus passes "Az2" and
	''' LostFocus passes "Neg".
	''' </summary>
	Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbPeriodo.GotFocus, _
	                                                                  cbFormato.GotFocus
		Dim cb As ComboBox = CType(sender, ComboBox)
		Dim stName As String = "lb" & Mid(cb.Name, 3)
		If Mid(stName, stName.Length) = "1" Or Mid(stName, stName.Length) = "2" Then stName = Mid(stName, 1, stName.Length - 1)
		Dim lb As Label = CType(cb.Parent.Controls(stName), Label)
		pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
	End Sub
	Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbPeriodo.KeyDown, _
	                                                                    cbFormato.KeyDown
		' Enter moves to the next control and Shift+Enter to the previous one. Suppressing the key
		' press keeps the Enter from also reaching the combo.
		If e.KeyCode = Keys.Enter Then
			Dim boShiftDown As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
			Me.SelectNextControl(CType(Me.ActiveControl, ComboBox), Not boShiftDown, True, True, True)
			e.Handled = True
			e.SuppressKeyPress = True
		End If
	End Sub
	Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbPeriodo.LostFocus, _
	                                                                   cbFormato.LostFocus
		Dim cb As ComboBox = CType(sender, ComboBox)
		Dim stName As String = "lb" & Mid(cb.Name, 3)
		If Mid(stName, stName.Length) = "1" Or Mid(stName, stName.Length) = "2" Then stName = Mid(stName, 1, stName.Length - 1)
		Dim lb As Label = CType(cb.Parent.Controls(stName), Label)
		pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
	End Sub
	Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPeriodo.SelectedIndexChanged, _
	                                                                              cbFormato.SelectedIndexChanged
		' Skips changes made by code during a load, such as setting SelectedValue in
		' subCargarDatos.
		If boEnProceso Then Exit Sub
		Dim cb As ComboBox = CType(sender, ComboBox)
		If cb.Items.Count < 0 Then Exit Sub
		If cb.SelectedIndex < 0 Then Exit Sub
		Dim iSelect As Integer = cb.SelectedIndex
		If iSelect >= 0 Then
			boEnProceso = True
			If cb.Name = cbPeriodo.Name Then
				' Reloads only when the value really differs from the stored one, so re-selecting
				' the same item does no query.
				If iCB_Periodo <> cbPeriodo.SelectedValue Then
					iCB_Periodo = CInt(cbPeriodo.SelectedValue)
					subCargarDatos(False)
				End If
			ElseIf cb.Name = cbFormato.Name Then
				If iCB_Formato <> cbFormato.SelectedValue Then
					iCB_Formato = CInt(cbFormato.SelectedValue)
					subCargarDatos(False)
				End If
			End If
			boEnProceso = False
		End If
	End Sub
	Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click
		' The check below compares the two selectors: with month 3 in the picker and combo code 3
		' the filter is the same, so the grid is not reloaded. With code 43 it is reloaded.
		' subVerificarEstado then swaps which selector is visible.
		boCB_Periodo = Not (boCB_Periodo)
		If iPeriodo <> iCB_Periodo Then subCargarDatos(False)
		subVerificarEstado()
	End Sub
	Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
		' The Excel title uses the text of whichever selector is active.
		Dim stTxt As String = lbPeriodo.Text & " " & If(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text)
		pfcEX_Excel({Me.Text, stTxt}, grdIVA, New String() {}, 0L, "", False, True, False)
	End Sub
	Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
		' Each move button keeps the current column, does nothing on an empty grid or at the edge,
		' and then refreshes the button states.
		If grdIVA.Rows.Count < 1 Then Exit Sub
		Dim iCol As Integer = grdIVA.CurrentCell.ColumnIndex
		Dim iRow As Integer = grdIVA.CurrentCell.RowIndex
		If iRow = 0 Then Exit Sub		''Si ya está en el primero, ya no avanzamos
		iRow -= 1
		grdIVA.CurrentCell = grdIVA(iCol, iRow)
		subVerificarEstado()
	End Sub
	Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
		If grdIVA.Rows.Count < 1 Then Exit Sub
		Dim iCol As Integer = grdIVA.CurrentCell.ColumnIndex
		Dim iRow As Integer = grdIVA.CurrentCell.RowIndex
		If iRow = 0 Then Exit Sub		''Si ya está en el primero, ya no avanzamos
		Dim iNewRow As Integer = 0
		grdIVA.CurrentCell = grdIVA(iCol, iNewRow)
		subVerificarEstado()
	End Sub
	Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
		If grdIVA.Rows.Count < 1 Then Exit Sub
		Dim iCol As Integer = grdIVA.CurrentCell.ColumnIndex
		Dim iRow As Integer = grdIVA.CurrentCell.RowIndex
		If iRow = grdIVA.Rows.Count - 1 Then Exit Sub		''Si ya está en el último, ya no avanzamos
		iRow += 1
		grdIVA.CurrentCell = grdIVA(iCol, iRow)
		subVerificarEstado()
	End Sub
	Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
		If grdIVA.Rows.Count < 1 Then Exit Sub
		Dim iCol As Integer = grdIVA.CurrentCell.ColumnIndex
		Dim iRow As Integer = grdIVA.CurrentCell.RowIndex
		If iRow = grdIVA.Rows.Count - 1 Then Exit Sub		''Si ya está en el último, ya no avanzamos
		iRow = grdIVA.Rows.Count - 1
		grdIVA.CurrentCell = grdIVA(iCol, iRow)
		subVerificarEstado()
	End Sub
	Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
		' Re-runs the load with the current filter.
		subCargarDatos(False)
	End Sub
	Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
		Me.Close()
	End Sub
	Private Sub dtPeriodo_GotFocus(sender As Object, e As EventArgs) Handles dtPeriodo.GotFocus
		If boPendiente Then subCargarDatos(False)
		Dim dt As DateTimePicker = CType(sender, DateTimePicker)
		Dim stName As String = "lb" & Mid(dt.Name, 3)
		Dim lb As Label = CType(dt.Parent.Controls(stName), Label)
		pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
	End Sub
	Private Sub dtPeriodo_KeyDown(sender As Object, e As KeyEventArgs) Handles dtPeriodo.KeyDown
		If e.KeyCode = Keys.Enter Then
			Dim boShiftDown As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
			Me.SelectNextControl(CType(Me.ActiveControl, DateTimePicker), Not boShiftDown, True, True, True)
			e.Handled = True
			e.SuppressKeyPress = True
		End If
	End Sub
	Private Sub dtPeriodo_LostFocus(sender As Object, e As EventArgs) Handles dtPeriodo.LostFocus
		Dim dt As DateTimePicker = CType(sender, DateTimePicker)
		Dim stName As String = "lb" & Mid(dt.Name, 3)
		Dim lb As Label = CType(dt.Parent.Controls(stName), Label)
		pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
	End Sub
	Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged
		If boEnProceso Then Exit Sub
		' Only a change of month reloads: moving from the 10th to the 25th of the same month does
		' nothing.
		If dtPeriodo.Value.Month <> iPeriodo Then
			iPeriodo = dtPeriodo.Value.Month
			subCargarDatos(False)
		End If
	End Sub
	Private Sub frm_Close(sender As Object, e As System.EventArgs) Handles Me.Closing
		' Saves the mode and format so that subCargarDatos(True) restores them the next time the
		' form opens.
		frmAP_Menu.tsmi_Pol_List.Checked = False
		pfrEM_Config_Guardar("IVA_ResP", If(boCB_Periodo, "S", "N"))
		pfrEM_Config_Guardar("IVA_ResF", CStr(iCB_Formato))
	End Sub
	Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
		If boPendiente Then subCargarDatos(False)
	End Sub
	Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
		boEnProceso = True
		boCerrarForm = False
		' subCargarDatos returns True on failure. The form is not closed here but in
		' VisibleChanged; on failure boEnProceso stays True, so no handler reacts.
		If subCargarDatos(True) Then
			boCerrarForm = True
		Else
			frmAP_Menu.tsmi_Pol_List.Checked = True
			boEnProceso = False
		End If
	End Sub
	Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
		' Stretches the grid across Panel2, keeping its left offset as the right margin and also
		' as the bottom margin.
		grdIVA.Width = Panel2.Width - (grdIVA.Left * 2)
		grdIVA.Height = Panel2.Height - grdIVA.Top - grdIVA.Left
	End Sub
	Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
		If boCerrarForm Then
			Me.Close()
		Else
			frm_Resize(sender, e)
		End If
	End Sub
	Private Sub grdPol_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdIVA.CellDoubleClick
		''Asegurarnos que haya poliza seleccionada
		If grdIVA.CurrentCell Is Nothing Then Exit Sub
		If grdIVA.Rows.Count <= 0 Then Exit Sub

		' IdPoliza is a hidden column, so the key is read from the row even though it is not
		' displayed.
		Dim lId As Long = CType(grdIVA.Rows(grdIVA.CurrentRow.Index).Cells("IdPoliza").Value, Long)
		If lId <= 0 Then Exit Sub

		''Si la ventana de consulta de pólizas no está abierta, la creamos
		If Not Application.OpenForms.OfType(Of Form).Contains(frmPol_Cons) Then
			frmPol_Cons.MdiParent = frmAP_Menu
			frmPol_Cons.Show()
		Else
			frmPol_Cons.Select()
		End If

		''Llamamos a la ventana de consulta de pólizas, seleccionando la póliza que queremos que se despliegue
		frmPol_Cons.subSelecciona(lId)
	End Sub
	Private Sub grdPol_GotFocus(sender As Object, e As EventArgs) Handles grdIVA.GotFocus
		If boPendiente Then subCargarDatos(False)
	End Sub
	Private Sub grdPol_SelectionChanged(sender As Object, e As EventArgs) Handles grdIVA.SelectionChanged
		If boEnProceso Then Exit Sub
		' A refresh requested by subActualiza is applied here, before the navigation buttons are
		' updated.
		If boPendiente Then subCargarDatos(False)
		subVerificarEstado()
	End Sub

	Private Function subCargarDatos(boInicio As Boolean) As Boolean
		On Error GoTo Err_Carga
		' Raises boEnProceso so that the grid and combo events fired during the rebuild are
		' ignored.
		boPendiente = False
		boEnProceso = True

		Dim stFiltro As String
		If boInicio Then
			' The date picker is confined to the fiscal year. pfrEM_Periodo runs before
			' AP_Ejercicio_Periodo is read, and the start date is clamped into that range.
			Dim iAño As Integer = CInt(AP_Ejercicio)
			dtPeriodo.MinDate = DateSerial(iAño, 1, 1)
			dtPeriodo.MaxDate = DateSerial(iAño, 12, 31)

			pfrEM_Periodo()
			iPeriodo = AP_Ejercicio_Periodo

			Dim dtFecha As DateTime = DateSerial(iAño, AP_Ejercicio_Periodo, 1)
			If dtFecha < dtPeriodo.MinDate Then dtFecha = dtPeriodo.MinDate
			If dtFecha > dtPeriodo.MaxDate Then dtFecha = dtPeriodo.MaxDate
			dtPeriodo.Value = dtFecha

			pfaCB_Periodo(cbPeriodo, iAño, CB_PeriodoDatos.tiNice)
			iCB_Periodo = AP_Ejercicio_Periodo
			cbPeriodo.SelectedValue = iCB_Periodo

			' Any stored value other than "S" starts in date-picker mode.
			boCB_Periodo = pfrEM_Config("IVA_ResP") = "S"

			Dim cbList = New List(Of ComboList)
			cbList.Add(New ComboList(0, "Comparativo de I.V.A."))
			cbList.Add(New ComboList(1, "Resumen mensual de I.V.A."))
			cbList.Add(New ComboList(2, "Comparativo mensual de I.V.A."))
			cbFormato.DataSource = cbList
			cbFormato.DisplayMember = "name"
			cbFormato.ValueMember = "id"
			Dim stIVA_ResF As String = pfrEM_Config("IVA_ResF")
			iCB_Formato = 0
			' A missing or non-numeric stored format falls back to 0.
			If stIVA_ResF <> "" Then
				If IsNumeric(stIVA_ResF) Then
					iCB_Formato = Convert.ToInt32(stIVA_ResF)
				End If
			End If
			cbFormato.SelectedValue = iCB_Formato

		End If
		If boCB_Periodo Then
			Dim iAño As Long
			' Codes 1 to 12 give a single month. Each other range gives a run of months: code
			' minus 20 starts two months, minus 40 three, and minus 60 six. For example, 43 gives
			' periods 3 to 5 and 61 gives 1 to 6. iAño holds that starting period. Any other code
			' has no period condition.
			Select Case iCB_Periodo
				Case 1 To 12
					' -- FechaRegistro > #1/1/1900# se usa como parejo que siempre sea VERDADERO... 
					' --    ya que las columnas traen el periodo anual
					stFiltro = "Poliza.Periodo = " & iCB_Periodo & " AND Poliza.FechaRegistro > #1/1/1900#"
				Case 21 To 32
					iAño = iCB_Periodo - 20
					stFiltro = "(Poliza.Periodo = " & iAño & " OR Poliza.Periodo = " & iAño + 1 & ") AND Poliza.FechaRegistro > #1/1/1900#"
				Case 41 To 52
					iAño = iCB_Periodo - 40
					stFiltro = "(Poliza.Periodo >= " & iAño & " AND Poliza.Periodo <= " & iAño + 2 & ") AND Poliza.FechaRegistro > #1/1/1900#"
				Case 61 To 72
					iAño = iCB_Periodo - 60
					stFiltro = "(Poliza.Periodo >= " & iAño & " AND Poliza.Periodo <= " & iAño + 5 & ") AND Poliza.FechaRegistro > #1/1/1900#"
				Case Else
					stFiltro = "Poliza.FechaRegistro > #1/1/1900#"
			End Select
		Else
			stFiltro = "Poliza.Periodo = " & iPeriodo & " AND Poliza.FechaRegistro > #1/1/1900#"
		End If

		Dim dsPol As New DataSet
		' On a failed query, boEnProceso stays True during the first load (so the form stays muted
		' until it closes) and is cleared on later reloads. True is returned to signal failure.
		If pfrPol_List_DataSet(dsPol, stFiltro) Then boEnProceso = boInicio : Return True

		grdIVA.DataSource = dsPol.Tables("Poliza")

		grdIVA.DefaultCellStyle.NullValue = "-"
		grdIVA.AllowUserToAddRows = False
		grdIVA.AllowUserToDeleteRows = False
		grdIVA.AllowUserToOrderColumns = True
		grdIVA.ReadOnly = True
		grdIVA.SelectionMode = DataGridViewSelectionMode.FullRowSelect
		grdIVA.MultiSelect = False
		grdIVA.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
		grdIVA.AllowUserToResizeColumns = True
		grdIVA.AllowUserToResizeRows = False

		grdIVA.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
		grdIVA.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		grdIVA.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		grdIVA.RowsDefaultCellStyle.BackColor = Color.LightCyan
		grdIVA.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

		' Only the named columns are restyled; any others keep their defaults. Debe and Haber show
		' two decimals with thousands separators.
		For ColNum As Integer = 0 To grdIVA.ColumnCount - 1

			Select Case grdIVA.Columns(ColNum).Name
				Case "IdPoliza" : grdIVA.Columns(ColNum).Visible = False
				Case "Tipo" : grdIVA.Columns(ColNum).Width = 120 : grdIVA.Columns(ColNum).HeaderText = "Tipo de Póliza" : grdIVA.Columns(ColNum).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				Case "NumPoliza" : grdIVA.Columns(ColNum).Width = 110 : grdIVA.Columns(ColNum).HeaderText = "Número de Póliza" : grdIVA.Columns(ColNum).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				Case "FechaPoliza" : grdIVA.Columns(ColNum).Width = 100 : grdIVA.Columns(ColNum).HeaderText = "Fecha" : grdIVA.Columns(ColNum).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter : grdIVA.Columns(ColNum).DefaultCellStyle.Format = "dd-MMM-yyyy"
				Case "Concepto" : grdIVA.Columns(ColNum).Width = 290 : grdIVA.Columns(ColNum).HeaderText = "Concepto" : grdIVA.Columns(ColNum).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
				Case "Movimientos" : grdIVA.Columns(ColNum).Width = 75 : grdIVA.Columns(ColNum).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				Case "Debe", "Haber" : grdIVA.Columns(ColNum).Width = 95 : grdIVA.Columns(ColNum).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight : grdIVA.Columns(ColNum).DefaultCellStyle.Format = "#,##0.00"
			End Select
		Next

		grdIVA.Select()
		subVerificarEstado()
		boEnProceso = False
		' False means the load succeeded.
		Return False

Err_Carga:
		MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbNewLine &
		       "Error # " & Err.Number & "; " & Err.Description, vbCritical, Me.Text)
		' Same exit as a failed query: report the error, keep or clear boEnProceso by boInicio,
		' and return True.
		boEnProceso = boInicio
		Return True
		Resume

	End Function
	Private Sub subVerificarEstado()
		' With an empty grid CurrentRow fails, iRow stays 0 and the code goes on, so every move
		' button ends up disabled. With 5 rows and row 4 current, only Primero and Anterior stay
		' enabled.
		On Error Resume Next
		Dim iRow As Integer = grdIVA.CurrentRow.Index
		Dim iTotRow As Integer = grdIVA.Rows.Count
		cmdMov_Primero.Enabled = (iRow > 0)
		cmdMov_Anterior.Enabled = (iRow > 0)
		cmdMov_Siguiente.Enabled = (iRow < iTotRow - 1)
		cmdMov_Ultimo.Enabled = (iRow < iTotRow - 1)
		cbPeriodo.Visible = boCB_Periodo
		dtPeriodo.Visible = Not (boCB_Periodo)
	End Sub
	''Este proc. es para ser llamado desde el MDI Parent
	Public Sub subActualiza()
		' Only marks the data as stale; the reload happens on the next focus of the form, grid or
		' date picker, or on a grid selection change.
		boPendiente = True
	End Sub

#End Region

End Class

' Lists accounting movements for one period, grouped by póliza, in a read-only grid.
' subCargarDatos takes the "Poliza" table from pfrPolMovCC_AnalisisInd_DataSet and rebuilds it
' into a display table with a header row per póliza, its movement rows, a SUMA row and a blank
' separator, and a closing SUMA TOTAL row. The period comes either from the month of dtPeriodo or
' from cbPeriodo; boCB_Periodo picks which control is shown and is saved under "Lib_Dia" on close.
' boEnProceso keeps the change handlers from reloading while a load sets control values.
' boPendiente, set through subActualiza, defers a reload until the form, grid or a period control
' gets focus.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Public Class frmEF_LibroDiario

    ''' <summary>
    ''' Set by frm_Load when the first subCargarDatos returns True; frm_VisibleChanged then closes
    ''' the form as soon as it is shown.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Actually filled with the row count of the "Poliza" table, which is shown in txTotCtas.
    ''' </summary>
    Private iCantCtas As Integer                    ' Cantidad de cuentas contables que se procesarán
    ''' <summary>
    ''' Starts True so that change events raised while the controls are set up and first loaded do
    ''' nothing; frm_Load clears it only after a successful first load.
    ''' </summary>
    Private boEnProceso As Boolean = True
    ''' <summary>
    ''' Period passed to pfrEF_GeneraMovPeriodo and to the "Poliza.Periodo" filter: a month 1 to 12,
    ''' or 13 when the combo holds 199.
    ''' </summary>
    Private iPeriodo As Integer = 0
    ''' <summary>
    ''' Raised by subActualiza; the next focus or selection event calls subCargarDatos and clears
    ''' it.
    ''' </summary>
    Private boPendiente As Boolean = False
    Private sCampoDesc As String = "NomCta"         ' Campo que contendrá la descripción en esta Consulta
    ''' <summary>
    ''' True shows cbPeriodo and hides dtPeriodo, False the reverse; saved as "S" or "N" in
    ''' frm_Close.
    ''' </summary>
    Private boCB_Periodo As Boolean = False
    ''' <summary>
    ''' Last value taken from cbPeriodo; compared with the new SelectedValue so re-selecting the
    ''' same period does not reload.
    ''' </summary>
    Private iCB_Periodo As Integer = 0
    ''' <summary>
    ''' Built lazily on the first CellFormatting from the grid font and reused for every header and
    ''' sum row afterwards.
    ''' </summary>
    Private fntNegrita As Font

#Region "--- Funciones de los controles del formulario"

    ''' <summary>
    ''' The label name comes from the control name: cbPeriodo gives lbPeriodo. A trailing 1 or 2 is
    ''' dropped so paired combos share one label. A pending reload here runs with boInicio False,
    ''' so the chosen period is kept.
    ''' </summary>
    Private Sub cb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPeriodo.GotFocus

        If boPendiente Then Call subCargarDatos(False)

        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim sNombre As String = "lb" & VB.Mid(cb.Name, 3)
        If VB.Mid(sNombre, sNombre.Length) = "1" Or VB.Mid(sNombre, sNombre.Length) = "2" Then
            sNombre = VB.Mid(sNombre, 1, sNombre.Length - 1)
        End If
        Dim Etq As Label = CType(cb.Parent.Controls(sNombre), Label)
        Call pfcTx_Foco(Etq, "Az2", False, Nothing, False, Nothing, 0, 0)

    End Sub

    ''' <summary>
    ''' Enter moves focus to the next control in tab order and Shift+Enter to the previous one; the
    ''' key is then swallowed so the combo does not also act on it.
    ''' </summary>
    Private Sub cb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbPeriodo.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' KeyCode is already known to be Enter here, so the flag depends only on Shift being
            ' the sole modifier.
            Dim shiftKeyPressed As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            ' If the active control is not a ComboBox, Enter is still swallowed but focus stays
            ' put.
            If Me.ActiveControl.GetType() Is GetType(ComboBox) Then
                Dim box As Control = DirectCast(Me.ActiveControl, ComboBox)
                SelectNextControl(box, Not shiftKeyPressed, True, True, True)
            End If
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    ''' <summary>
    ''' Undoes the label highlight from cb_GotFocus by passing "Neg" to pfcTx_Foco instead of "Az2".
    ''' </summary>
    Private Sub cb_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPeriodo.LostFocus

        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim sNombre As String = "lb" & VB.Mid(cb.Name, 3)
        If VB.Mid(sNombre, sNombre.Length) = "1" Or VB.Mid(sNombre, sNombre.Length) = "2" Then
            sNombre = VB.Mid(sNombre, 1, sNombre.Length - 1)
        End If
        Dim Etq As Label = CType(cb.Parent.Controls(sNombre), Label)
        Call pfcTx_Foco(Etq, "Neg", False, Nothing, False, Nothing, 0, 0)

    End Sub

    ''' <summary>
    ''' Reloads only on a real change of period chosen by the user; values set during subCargarDatos
    ''' arrive while boEnProceso is True and are ignored.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPeriodo.SelectedIndexChanged

        If boEnProceso Then Exit Sub

        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub
        Dim i As Integer = cb.SelectedIndex
        If i < 0 Then Exit Sub

        If cb.Name = cbPeriodo.Name Then
            ' Runs under Option Strict Off, so SelectedValue is compared with the Integer through
            ' late binding.
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = CInt(cbPeriodo.SelectedValue)
                Call subCargarDatos(False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The name "dtPeriodo" maps to "lbPeriodo", the same label the combo highlights; no trailing
    ''' digit is stripped here.
    ''' </summary>
    Private Sub dtPeriodo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.GotFocus

        If boPendiente Then Call subCargarDatos(False)

        Dim dt As DateTimePicker = CType(sender, DateTimePicker)
        Dim sNombre As String = "lb" & VB.Mid(dt.Name, 3)
        Dim Etq As Label = CType(dt.Parent.Controls(sNombre), Label)
        Call pfcTx_Foco(Etq, "Az2", False, Nothing, False, Nothing, 0, 0)

    End Sub

    ''' <summary>
    ''' Same Enter and Shift+Enter navigation as cb_KeyDown, but the active control is cast straight
    ''' to DateTimePicker.
    ''' </summary>
    Private Sub dtPeriodo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtPeriodo.KeyDown

        If e.KeyCode = Keys.Enter Then
            Dim shiftKeyPressed As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            SelectNextControl(DirectCast(Me.ActiveControl, DateTimePicker), Not shiftKeyPressed, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub dtPeriodo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.LostFocus

        Dim dt As DateTimePicker = CType(sender, DateTimePicker)
        Dim sNombre As String = "lb" & VB.Mid(dt.Name, 3)
        Dim Etq As Label = CType(dt.Parent.Controls(sNombre), Label)
        Call pfcTx_Foco(Etq, "Neg", False, Nothing, False, Nothing, 0, 0)

    End Sub

    ''' <summary>
    ''' Only the month matters: moving from 3 March to 20 March keeps iPeriodo at 3 and does
    ''' nothing, while moving to 1 April sets iPeriodo to 4 and reloads.
    ''' </summary>
    Private Sub dtSelect_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.ValueChanged

        If boEnProceso Then Exit Sub
        If dtPeriodo.Value.Month <> iPeriodo Then
            iPeriodo = dtPeriodo.Value.Month
            Call subCargarDatos(False)
        End If

    End Sub

    ''' <summary>
    ''' Unlike the combo and picker handlers, passes True and the TextBox itself to pfcTx_Foco along
    ''' with the label.
    ''' </summary>
    Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tx As TextBox = CType(sender, TextBox)
        Dim sNombre As String = "lb" & VB.Mid(tx.Name, 3)
        Dim Etq As Label = CType(tx.Parent.Controls(sNombre), Label)
        Call pfcTx_Foco(Etq, "Az2", True, tx, False, Nothing, 0, 0)

    End Sub

    Private Sub tx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Enter Then
            Dim shiftKeyPressed As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            SelectNextControl(Me.ActiveControl, Not shiftKeyPressed, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub tx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tx As TextBox = CType(sender, TextBox)
        Dim sNombre As String = "lb" & VB.Mid(tx.Name, 3)
        Dim Etq As Label = CType(tx.Parent.Controls(sNombre), Label)
        Call pfcTx_Foco(Etq, "Neg", False, Nothing, False, Nothing, 0, 0)

    End Sub

#End Region

    ''' <summary>
    ''' Any toggle triggers a full reload unless a load is already running.
    ''' </summary>
    Private Sub chkOrdenarFecha_CheckedChanged(sender As Object, e As EventArgs) Handles chkOrdenarFecha.CheckedChanged
        If boEnProceso Then Exit Sub
        Call subCargarDatos(False)
    End Sub

    Private Sub chkSaldos_CheckedChanged(sender As Object, e As EventArgs)
        If boEnProceso Then Exit Sub
        Call subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Switches between picker mode and combo mode. The two periods differ, for example, when the
    ''' combo holds 199 and iPeriodo is 13; the reload then lets the newly chosen mode realign them.
    ''' subVerificarEstado swaps which control is visible.
    ''' </summary>
    Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click
        boCB_Periodo = Not boCB_Periodo
        If iPeriodo <> iCB_Periodo Then Call subCargarDatos(False)
        Call subVerificarEstado()
    End Sub

    Private Sub cmdExcel_Click(sender As Object, e As EventArgs) Handles cmdExcel.Click

        ' The picker text is also correct in combo mode, because subCargarDatos moves dtPeriodo to
        ' the combo's period.
        Dim sPeriodo As String = lbPeriodo.Text & " " & dtPeriodo.Text
        Call pfcEX_Excel({Me.Text, sPeriodo, "", ""}, grdEF, New String() {}, 0L, "", False, True, True)

    End Sub

    ''' <summary>
    ''' MultiSelect is False, so the scan finds the single selected row and moves the selection up
    ''' one, keeping the current column.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click

        If grdEF.Rows.Count < 1 Then Exit Sub
        If grdEF.Rows(0).Selected Then Exit Sub

        Dim iCol As Integer = grdEF.CurrentCell.ColumnIndex
        ' The scan starts at 1 because a selected row 0 has already returned above.
        For i = 1 To grdEF.Rows.Count - 1
            If grdEF.Rows(i).Selected Then
                grdEF.Rows(i - 1).Selected = True
                grdEF.CurrentCell = grdEF(iCol, i - 1)
                Exit For
            End If
        Next

        Call subVerificarEstado()

    End Sub

    ''' <summary>
    ''' Jumps to row 0 on the current column; does nothing when the grid is empty or already at the
    ''' top.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click

        If grdEF.Rows.Count < 1 Then Exit Sub
        If grdEF.Rows(0).Selected Then Exit Sub

        Dim iCol As Integer = grdEF.CurrentCell.ColumnIndex

        grdEF.Rows(0).Selected = True
        grdEF.CurrentCell = grdEF(iCol, 0)

        Call subVerificarEstado()

    End Sub

    ''' <summary>
    ''' Moves the selection down one row; returns early when the last row is already selected.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click

        If grdEF.Rows.Count < 1 Then Exit Sub

        Dim j As Integer = grdEF.Rows.Count - 1
        Dim iCol As Integer = grdEF.CurrentCell.ColumnIndex

        If grdEF.Rows(j).Selected Then Exit Sub

        ' Stops at Count - 2 so that j + 1 stays a valid row index.
        For j = 0 To grdEF.Rows.Count - 2
            If grdEF.Rows(j).Selected Then
                grdEF.Rows(j + 1).Selected = True
                grdEF.CurrentCell = grdEF(iCol, j + 1)
                Exit For
            End If
        Next

        Call subVerificarEstado()

    End Sub

    ''' <summary>
    ''' Selects the last row on the current column, even when it is already selected.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click

        If grdEF.Rows.Count < 1 Then Exit Sub

        Dim iRow As Integer = grdEF.Rows.Count - 1
        Dim iCol As Integer = grdEF.CurrentCell.ColumnIndex

        grdEF.Rows(iRow).Selected = True
        grdEF.CurrentCell = grdEF(iCol, iRow)

        Call subVerificarEstado()

    End Sub

    ''' <summary>
    ''' Only reloads the grid through subCargarDatos.
    ''' </summary>
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click

        Call subCargarDatos(False)

    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Call Me.Close()
    End Sub

    Private Sub frm_Close(sender As Object, e As EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_EF_LibroDiario.Checked = False
        Call pfrEM_Config_Guardar("Lib_Dia", If(boCB_Periodo, "S", "N"))
    End Sub

    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        If boPendiente Then Call subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' subCargarDatos returns True when the load is abandoned, so True here schedules the close
    ''' through boCerrarForm.
    ''' </summary>
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        boEnProceso = True
        boCerrarForm = False

        If subCargarDatos(True) Then
            boCerrarForm = True
        Else

            frmAP_Menu.tsmi_EF_LibroDiario.Checked = True

            Dim h As Long = frmAP_Menu.Height
            Dim W As Long = frmAP_Menu.Width
            ' The form is sized to 80% of the menu form and placed at its top-left; with Option
            ' Strict Off the Double result is converted to Integer, so a height of 1001 gives 801.
            Me.Height = h * 0.8
            Me.Width = W * 0.8
            Me.Top = 0
            Me.Left = 0

            ' Change handlers become active only from this point on.
            boEnProceso = False

        End If

    End Sub

    ''' <summary>
    ''' Keeps a margin equal to grdEF.Left on both sides and at the bottom: with Panel2 800 wide and
    ''' Left 6 the grid is 788 wide.
    ''' </summary>
    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        grdEF.Width = Panel2.Width - (grdEF.Left * 2)
        grdEF.Height = Panel2.Height - grdEF.Top - grdEF.Left
    End Sub

    ''' <summary>
    ''' Closing is delayed until the form is visible, because frm_Load only sets boCerrarForm.
    ''' </summary>
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If boCerrarForm Then
            Call Me.Close()
            Exit Sub
        End If
        Call frm_Resize(sender, e)
    End Sub

    ''' <summary>
    ''' Styles rows by their TipoMov code: 1 is a póliza header, 0 a movement, 2 a SUMA or SUMA
    ''' TOTAL row and -1 a blank separator. Header rows are bold on cyan in every column; sum rows
    ''' only in the description and amount columns.
    ''' </summary>
    Private Sub grdEF_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grdEF.CellFormatting

        If grdEF.DataSource Is Nothing Then Exit Sub
        If e Is Nothing Then Exit Sub
        If e.ColumnIndex = -1 Then Exit Sub
        If fntNegrita Is Nothing Then fntNegrita = New Font(grdEF.Font, FontStyle.Bold)

        ' sCampoDesc is "Referencia" once a load has run, so the SUMA label column is the one that
        ' is right-aligned.
        If grdEF.Rows(e.RowIndex).Cells("TipoMov").Value = 2 AndAlso
           (
            e.ColumnIndex = grdEF.Columns(sCampoDesc).Index Or
            e.ColumnIndex = grdEF.Columns("TDebe").Index Or
            e.ColumnIndex = grdEF.Columns("THaber").Index
            ) Then
            With e.CellStyle
                .Font = fntNegrita
                .BackColor = System.Drawing.Color.Cyan
                If e.ColumnIndex = grdEF.Columns(sCampoDesc).Index Then .Alignment = DataGridViewContentAlignment.BottomRight
            End With
        ElseIf grdEF.Rows(e.RowIndex).Cells("TipoMov").Value = 1 Then
            With e.CellStyle
                .Font = fntNegrita
                .BackColor = System.Drawing.Color.Cyan
                ' In header rows NumCta holds "Tipo, Póliza n" and NomCta the concept, both
                ' left-aligned; the date in the description column is centered.
                If e.ColumnIndex = grdEF.Columns("NumCta").Index Or e.ColumnIndex = grdEF.Columns("NomCta").Index Then
                    .Alignment = DataGridViewContentAlignment.MiddleLeft
                ElseIf e.ColumnIndex = grdEF.Columns(sCampoDesc).Index Then
                    .Alignment = DataGridViewContentAlignment.MiddleCenter
                End If
            End With
        End If

        ' The remaining rules apply only to the two amount columns.
        If e.ColumnIndex <> grdEF.Columns("TDebe").Index And
           e.ColumnIndex <> grdEF.Columns("THaber").Index Then Exit Sub

        'Se obtiene el valor de la celda y
        'se valida si es un valor numérico.
        If IsNumeric(e.Value) Then
            'Si el valor es igual a 0, es asignado el guión.
            If CDbl(e.Value) = 0 Then
                ' A zero amount is shown as "-" instead of the number.
                e.Value = "-"
            ElseIf CDbl(e.Value) < 0 Then
                e.CellStyle.ForeColor = Color.Red
            End If
        Else
            ' Text that is not read as a number but starts with "(" is also shown in red.
            If Mid(e.Value, 1, 1) = "(" Then
                e.CellStyle.ForeColor = Color.Red
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies a reload requested through subActualiza once the grid gets focus.
    ''' </summary>
    Private Sub grdEF_GotFocus(sender As Object, e As EventArgs) Handles grdEF.GotFocus
        If boPendiente Then Call subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Refreshes the navigation buttons on every selection change, including the ones the buttons
    ''' make themselves.
    ''' </summary>
    Private Sub grdEMS_SelectionChanged(sender As Object, e As EventArgs) Handles grdEF.SelectionChanged
        If boPendiente Then Call subCargarDatos(False)
        Call subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Returns False when the grid has been rebuilt and True when the load was abandoned, either by
    ''' the balance checks, by a failing data call or through the error handler. frm_Load relies on
    ''' this inverted result, and the other callers ignore it.
    ''' </summary>
    Private Function subCargarDatos(boInicio As Boolean) As Boolean

        On Error GoTo ErrorHandler

        ' Keeps the change handlers from reloading while the picker and combo values are set
        ' below. On an early Return True during the first load it stays set, so those handlers stay inert.
        boEnProceso = True

        ' Verificar si saldos acumulados están OK, y en caso de no estarlo, actualizarlos.
        If Not AP_Cierre_Ejercicio Then
            ' A True from pfrPol_RecalcSaldos or from the later pfrPol_VerifSaldos(True) check
            ' ends the load with True and leaves the grid as it was.
            If AP_MesRecalculo >= 1 OrElse pfrPol_VerifSaldos(False) Then
                If pfrPol_RecalcSaldos(AP_MesRecalculo) Then
                    boPendiente = False
                    ' On the first load boEnProceso stays True, since the form is about to close;
                    ' on a reload it is cleared so the handlers work again.
                    boEnProceso = boInicio
                    Return True
                End If
                If pfrPol_VerifSaldos(True) Then
                    Call pfrCC_Afectables(True, Me.Name)
                    boPendiente = False
                    boEnProceso = boInicio
                    Return True
                End If
            End If
        End If

        boPendiente = False    ' Control interno que indica que los datos en las tablas se encuentra listos 

        ' Se obtiene el número y nombre de cada cuenta contable
        ' y se agrupan en un DataSet para pasarlo posteriormente a cada archivo de la base de datos
        Dim DataSetBD As DataSet                    ' Definición del DataSet
        Dim DataSetAux As DataSet                   ' Definición del DataSet
        Dim dtTemp As DataTable                     ' Definición del DataTable
        Dim oCCs, Saldos As ArrayList
        Dim colPol As DataColumn
        Dim dtRow As DataRow
        Dim dtRowTipo3 As DataRow
        Dim iContador As Integer
        Dim iAño As Integer
        Dim sPer As Date

        ' The first load limits the picker to the fiscal year AP_Ejercicio, sets it to the first
        ' day of the current period, fills the combo and reads the saved mode.
        If boInicio Then
            iAño = AP_Ejercicio
            dtPeriodo.MinDate = DateSerial(iAño, 1, 1)
            dtPeriodo.MaxDate = DateSerial(iAño, 12, 31)
            Call pfrEM_Periodo()
            iPeriodo = AP_Ejercicio_Periodo
            sPer = DateSerial(iAño, AP_Ejercicio_Periodo, 1)
            If sPer < dtPeriodo.MinDate Then sPer = dtPeriodo.MinDate
            dtPeriodo.Value = DateSerial(iAño, AP_Ejercicio_Periodo, 1)
            Call pfaCB_Periodo(cbPeriodo, iAño, If(AP_Cierre_Ejercicio, 99, 3))
            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo
            boCB_Periodo = (pfrEM_Config("Lib_Dia") <> "N")
        End If

        ' In combo mode the combo drives the period: 199 becomes period 13 with the picker on 31
        ' December, and any other value must be a month 1 to 12, or New Date throws and the error
        ' handler reports the failure.
        If boCB_Periodo Then
            If iCB_Periodo = 199 Then
                iPeriodo = 13
                dtPeriodo.Value = New Date(AP_Ejercicio, 12, 31)
            Else
                iPeriodo = iCB_Periodo
                dtPeriodo.Value = New Date(AP_Ejercicio, iPeriodo, 1)
            End If
        Else
            ' In picker mode the combo is set to the picker's month so both controls agree.
            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo
        End If

        ' Runs before the query so the movements of iPeriodo are in place when the data set is
        ' read.
        Call pfrEF_GeneraMovPeriodo(iPeriodo)

        ' Instancia del DataSet
        DataSetBD = New DataSet()
        DataSetAux = New DataSet()

        ' Definición del nuevo DataTable para asignarle los nuevos datos
        dtTemp = New DataTable("CCA")
        oCCs = New ArrayList()
        Saldos = New ArrayList()

        ' A True from the data call abandons the load like the balance checks above.
        If pfrPolMovCC_AnalisisInd_DataSet(DataSetBD, 0, "Poliza.Periodo = " & iPeriodo, False, True, False, True, oCCs, Saldos, 0L, iPeriodo, True) Then boEnProceso = boInicio : Return True

        iCantCtas = DataSetBD.Tables("Poliza").Rows.Count

        ' The grid stays hidden while it is rebuilt; clearing the old source and its columns lets
        ' the new table generate its own columns.
        grdEF.Visible = False
        If grdEF.DataSource IsNot Nothing Then
            grdEF.DataSource.Clear()             ' Limpiar la información en el grid
            grdEF.Columns.Clear()
        End If

        ' TipoMov goes first as Int32; every other column becomes String so formatted amounts,
        ' dates and labels can share a column.
        colPol = New System.Data.DataColumn("TipoMov")
        colPol.DataType = System.Type.GetType("System.Int32")
        dtTemp.Columns.Add(colPol)

        ' NumPoliza, Tipo, Concepto and FechaPoliza get no column of their own; their values
        ' appear only in the póliza header rows.
        For Each colPol In DataSetBD.Tables("Poliza").Columns
            If colPol.ColumnName <> "NumPoliza" And
               colPol.ColumnName <> "Tipo" And
               colPol.ColumnName <> "Concepto" And
               colPol.ColumnName <> "FechaPoliza" Then
                colPol = New System.Data.DataColumn(colPol.ColumnName)
                colPol.DataType = System.Type.GetType("System.String")
                dtTemp.Columns.Add(colPol)
            End If
        Next

        ' The first pair sums the current póliza and is reset at each new header; the second pair
        ' sums every movement for SUMA TOTAL.
        Dim dbSumaDebe As Double = 0
        Dim dbSumaHaber As Double = 0
        Dim dbSumaAcumD As Double = 0
        Dim dbSumaAcumH As Double = 0

        ' -1 means no póliza seen yet. A póliza forms one group only while its movements are
        ' contiguous in IdPoliza; if they are not, it gets a separate group each time it
        ' reappears.
        Dim idPoliza As Long = -1
        ' The SUMA labels go into the Referencia column, and CellFormatting reads the same field
        ' to style them.
        sCampoDesc = "Referencia"

        ' Rows with IdPoliza 7, 7, 9 give: header 7, two movements, SUMA 7, blank, header 9, one
        ' movement, then from the block after the loop SUMA 9, blank and SUMA TOTAL.
        For iContador = 0 To iCantCtas - 1

            dtRow = dtTemp.NewRow()
            dtRowTipo3 = DataSetBD.Tables("Poliza").Rows(iContador)

            ' A change of IdPoliza first closes the previous group with its SUMA and blank rows,
            ' unless this is the first póliza, then adds the new header row.
            If idPoliza <> dtRowTipo3("IdPoliza") Then

                If idPoliza <> -1 Then
                    For Each colPol In dtTemp.Columns
                        Select Case colPol.ColumnName
                            Case "TipoMov"
                                dtRow(colPol.ColumnName) = 2
                            Case "TDebe"
                                dtRow(colPol.ColumnName) = pffNum(dbSumaDebe, "MilesF2", 0)
                            Case "THaber"
                                dtRow(colPol.ColumnName) = pffNum(dbSumaHaber, "MilesF2", 0)
                            Case sCampoDesc
                                dtRow(colPol.ColumnName) = "SUMA  "
                            Case Else
                                dtRow(colPol.ColumnName) = ""
                        End Select
                    Next
                    dtTemp.Rows.Add(dtRow)

                    dtRow = dtTemp.NewRow()
                    For Each colPol In dtTemp.Columns
                        If colPol.ColumnName = "TipoMov" Then
                            dtRow("TipoMov") = -1
                        Else
                            dtRow(colPol.ColumnName) = ""
                        End If
                    Next
                    dtTemp.Rows.Add(dtRow)

                    dtRow = dtTemp.NewRow()
                End If

                idPoliza = dtRowTipo3("IdPoliza")

                dtRow = dtTemp.NewRow()
                For Each colPol In dtTemp.Columns
                    Select Case colPol.ColumnName
                        Case "TipoMov"
                            dtRow(colPol.ColumnName) = 1
                        Case "NumCta"
                            ' The NumCta column carries the póliza type and number in header rows,
                            ' so the column serves both meanings shown in its header text.
                            dtRow(colPol.ColumnName) = dtRowTipo3("Tipo") & ", Póliza " & dtRowTipo3("NumPoliza")
                        Case "NomCta"
                            dtRow(colPol.ColumnName) = dtRowTipo3("Concepto")
                        Case "Referencia"
                            dtRow(colPol.ColumnName) = pffFecha(CDate(dtRowTipo3("FechaPoliza")), "FSL", True)
                        Case Else
                            dtRow(colPol.ColumnName) = ""
                    End Select
                Next
                dtTemp.Rows.Add(dtRow)

                ' Sums restart at zero for each new póliza.
                dbSumaDebe = 0
                dbSumaHaber = 0
                dtRow = dtTemp.NewRow()

            End If

            ' Movement rows copy every other field as is and format only the amounts through
            ' pffNum.
            For Each colPol In dtTemp.Columns
                Select Case colPol.ColumnName
                    Case "TipoMov"
                        dtRow(colPol.ColumnName) = 0
                    Case "TDebe", "THaber"
                        dtRow(colPol.ColumnName) = pffNum(CDbl(dtRowTipo3(colPol.ColumnName)), "MilesF2", 0)
                    Case Else
                        dtRow(colPol.ColumnName) = dtRowTipo3(colPol.ColumnName)
                End Select
            Next
            dtTemp.Rows.Add(dtRow)

            ' Sums add the raw numbers, not the formatted text: debits of 100 and 50.5 give a SUMA
            ' built from 150.5.
            dbSumaDebe += dtRowTipo3("TDebe")
            dbSumaHaber += dtRowTipo3("THaber")
            dbSumaAcumD += dtRowTipo3("TDebe")
            dbSumaAcumH += dtRowTipo3("THaber")

        Next

        ' With no rows returned no SUMA rows are added and the grid shows only column headers.
        If idPoliza <> -1 Then
            dtRow = dtTemp.NewRow()
            For Each colPol In dtTemp.Columns
                Select Case colPol.ColumnName
                    Case "TipoMov"
                        dtRow(colPol.ColumnName) = 2
                    Case "TDebe"
                        dtRow(colPol.ColumnName) = pffNum(dbSumaDebe, "MilesF2", 0)
                    Case "THaber"
                        dtRow(colPol.ColumnName) = pffNum(dbSumaHaber, "MilesF2", 0)
                    Case sCampoDesc
                        dtRow(colPol.ColumnName) = "SUMA  "
                    Case Else
                        dtRow(colPol.ColumnName) = ""
                End Select
            Next
            dtTemp.Rows.Add(dtRow)

            dtRow = dtTemp.NewRow()
            For Each colPol In dtTemp.Columns
                If colPol.ColumnName = "TipoMov" Then
                    dtRow("TipoMov") = -1
                Else
                    dtRow(colPol.ColumnName) = ""
                End If
            Next
            dtRow("TipoMov") = -1
            dtTemp.Rows.Add(dtRow)

            dtRow = dtTemp.NewRow()
            For Each colPol In dtTemp.Columns
                Select Case colPol.ColumnName
                    Case "TipoMov"
                        dtRow(colPol.ColumnName) = 2
                    Case "TDebe"
                        dtRow(colPol.ColumnName) = pffNum(dbSumaAcumD, "MilesF2", 0)
                    Case "THaber"
                        dtRow(colPol.ColumnName) = pffNum(dbSumaAcumH, "MilesF2", 0)
                    Case sCampoDesc
                        dtRow(colPol.ColumnName) = "SUMA TOTAL  "
                    Case Else
                        dtRow(colPol.ColumnName) = ""
                End Select
            Next
            dtTemp.Rows.Add(dtRow)

        End If

        ' ... asignada al DataSet agregando la tabla Temporal creada
        DataSetAux.Tables.Add(dtTemp)
        ' Se asigna el contenido del DataSet al DataGrid
        grdEF.DataSource = DataSetAux.Tables("CCA")

        ' Null cells show "-", the same mark CellFormatting uses for zero amounts.
        grdEF.DefaultCellStyle.NullValue = "-"

        ' Constantes del control DataGrid que serán modificadas
        grdEF.AllowUserToAddRows = False
        grdEF.AllowUserToDeleteRows = False
        grdEF.AllowUserToOrderColumns = True
        grdEF.ReadOnly = True
        ' Full-row, single selection is what the navigation buttons expect when they look for the
        ' one selected row.
        grdEF.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdEF.MultiSelect = False
        grdEF.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdEF.AllowUserToResizeColumns = True
        grdEF.AllowUserToResizeRows = False
        grdEF.RowHeadersDefaultCellStyle.SelectionBackColor = System.Drawing.Color.Empty
        grdEF.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEF.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEF.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdEF.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

        ' Se modifican los titulos, ancho y prop del grid de detalle de movimientos
        For iContador = 0 To grdEF.ColumnCount - 1

            ' Columns not listed keep their default layout and make a beep once per load.
            Select Case grdEF.Columns(iContador).Name

                ' Keys and the row-type code stay in the table for CellFormatting but are hidden
                ' from view.
                Case "IdCta", "IdPoliza", "IdMovPoliza", "TipoMov"
                    grdEF.Columns(iContador).Width = grdEF.Columns(iContador).MinimumWidth
                    grdEF.Columns(iContador).Visible = False

                Case "FechaPoliza"
                    grdEF.Columns(iContador).Width = 90
                    grdEF.Columns(iContador).HeaderText = "Fecha de la Póliza /"
                    grdEF.Columns(iContador).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    grdEF.Columns(iContador).DefaultCellStyle.Format = "dd-MMM-yyyy"

                Case "NumCta"
                    grdEF.Columns(iContador).Width = 120
                    grdEF.Columns(iContador).HeaderText = "Póliza /" & vbCrLf & "Número de Cuenta"
                    grdEF.Columns(iContador).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "NomCta"
                    grdEF.Columns(iContador).Width = 300
                    grdEF.Columns(iContador).HeaderText = "Concepto de la Póliza /" & vbCrLf & "Nombre de Cuenta"

                ' Header rows place the póliza date here and movement rows their reference, which
                ' is what the two-line header describes.
                Case "Referencia"
                    grdEF.Columns(iContador).Width = 300
                    grdEF.Columns(iContador).HeaderText = "Fecha de la Póliza /" & vbCrLf & "Referencia del Movimiento"
                    grdEF.Columns(iContador).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    grdEF.Columns(iContador).DefaultCellStyle.Format = "dd-MMM-yyyy"

                Case "Debe", "Haber"
                    grdEF.Columns(iContador).Width = 90
                    grdEF.Columns(iContador).DefaultCellStyle.Format = "#,##0.00"
                    grdEF.Columns(iContador).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                Case "TDebe"
                    grdEF.Columns(iContador).Width = 90
                    grdEF.Columns(iContador).HeaderText = "Debe"
                    grdEF.Columns(iContador).DefaultCellStyle.Format = "#,##0.00"
                    grdEF.Columns(iContador).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                Case "THaber"
                    grdEF.Columns(iContador).Width = 90
                    grdEF.Columns(iContador).HeaderText = "Haber"
                    grdEF.Columns(iContador).DefaultCellStyle.Format = "#,##0.00"
                    grdEF.Columns(iContador).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                Case Else
                    Beep()

            End Select

        Next

        grdEF.Visible = True
        grdEF.Select()

        ' Counts the movements read, not the header, sum and blank rows added to the grid.
        txTotCtas.Text = iCantCtas

        Call subVerificarEstado()

        boEnProceso = False     ' Se informa al formulario que el proceso ha terminado

        ' False tells frm_Load the load succeeded.
        Return False

ErrorHandler:

        ' After the message the load is abandoned and reported as failed.
        MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description,
               MsgBoxStyle.Critical, Me.Text)
        Err.Clear()

        ' Unlike the early returns, the handler clears boEnProceso even on the first load;
        ' frm_Load still closes the form because of the True result.
        boEnProceso = False     ' Se informa al formulario que el proceso ha terminado

        Return True

    End Function

    ''' <summary>
    ''' Enables the four navigation buttons from the current row and shows the period control for
    ''' the current mode.
    ''' </summary>
    Private Sub subVerificarEstado()

        ' With no current row the failing read leaves i at 0, so on an empty grid all four buttons
        ' end up disabled and the visibility lines still run.
        On Error Resume Next

        Dim i As Integer = grdEF.CurrentRow.Index
        cmdMov_Primero.Enabled = (i > 0)
        cmdMov_Anterior.Enabled = (i > 0)
        ' With 5 rows and i = 4, Next and Last are disabled while First and Previous stay enabled.
        cmdMov_Siguiente.Enabled = (i < grdEF.Rows.Count - 1)
        cmdMov_Ultimo.Enabled = (i < grdEF.Rows.Count - 1)

        cbPeriodo.Visible = boCB_Periodo
        dtPeriodo.Visible = Not boCB_Periodo

    End Sub

    ''' <summary>
    ''' Public hook for other forms to mark the data stale; the reload happens on the next focus or
    ''' selection event rather than at once.
    ''' </summary>
    Public Sub subActualiza()

        boPendiente = True

    End Sub


End Class

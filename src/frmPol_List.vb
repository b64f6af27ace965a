Public Class frmPol_List
    Dim boCerrarForm As Boolean
    ''' <summary>
    ''' Starts True so that handlers fired while the form is still loading (picker value, combo
    ''' selection, grid selection) return without reloading.
    ''' </summary>
    Dim boEnProceso As Boolean = True
    ''' <summary>
    ''' Month (1-12) used by the single-month filter from dtPeriodo.
    ''' </summary>
    Dim iPeriodo As Integer = 0
    ''' <summary>
    ''' Set by subActualiza; the reload waits until the form, grid or picker gets focus.
    ''' </summary>
    Dim boPendiente As Boolean = False
    Dim iLineaPasivo As Integer = 0
    ''' <summary>
    ''' False filters one month from dtPeriodo; True filters by the cbPeriodo code. Saved as "S"/"N"
    ''' under "Pol_LPer" when closing.
    ''' </summary>
    Dim boCB_Periodo As Boolean = False
    ''' <summary>
    ''' Value of the cbPeriodo item; subCargarDatos reads its range to pick the months.
    ''' </summary>
    Dim iCB_Periodo As Integer = 0

    ' ************************************************************************************************
    '   
    '   Eventos del Formulario 
    '     
    ' ************************************************************************************************
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Blocks the change handlers while subCargarDatos sets the picker and combo values.
        boEnProceso = True

        boCerrarForm = False
        ' Cargar los datos de la base de datos
        If subCargarDatos(True) = True Then
            ' A form cannot close cleanly from Load, so the close waits for frm_VisibleChanged.
            boCerrarForm = True
            Exit Sub
        Else
            ' Actualizar el MDI
            frmAP_Menu.tsmi_Pol_List.Checked = True
        End If

        boEnProceso = False
    End Sub


    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Keeps the grid's left and right margins equal to its Left. With Left 7 and a panel 984
        ' wide, the grid is 970 wide.
        grdPol.Width = Panel2.Width - ((grdPol.Left * 2))
        ' Bottom margin also equals grdPol.Left.
        grdPol.Height = Panel2.Height - grdPol.Top - grdPol.Left
    End Sub

    Private Sub frm_Close(sender As Object, e As System.EventArgs) Handles Me.Closing

        ' Actualizar el MDI
        frmAP_Menu.tsmi_Pol_List.Checked = False

        ' Actualizar Archivo de Configuración
        pfrEM_Config_Guardar("Pol_LPer", If(boCB_Periodo, "S", "N"))

    End Sub


    Private Sub frm_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        ' Determinar si se cancelo la carga de datos
        If boCerrarForm = True Then
            ' Load failed, so close as soon as the form becomes visible.
            Me.Close()
            Exit Sub
        Else
            ' The first resize at Load can happen before the panel has its docked size, so sizes
            ' are recomputed once the form is shown.
            frm_Resize(sender, e)
        End If
    End Sub

    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus

        ' Resync del objeto ADO , si existe lo requiere
        If boPendiente = True Then
            ' Cargar los datos de la base de datos
            subCargarDatos(False)
        End If

    End Sub

    ' ************************************************************************************************************************
    '
    ' Eventos de Botones
    '
    ' ************************************************************************************************************************
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        Dim iCol As Integer, iRow As Integer

        ' Si no hay renglones entonces no hay nada
        If grdPol.Rows.Count < 1 Then Exit Sub

        ' Posicionar el foco en la primer pago
        iCol = grdPol.CurrentCell.ColumnIndex
        iRow = grdPol.CurrentCell.RowIndex
        ' Already on the first row; the navigation state stays as it is.
        If iRow = 0 Then Exit Sub
        grdPol.CurrentCell = grdPol(iCol, 0)

        ' Actualizar estado del navigator
        subVerificarEstado()

    End Sub
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        Dim iCol As Integer, iRow As Integer

        ' Si no hay renglones entonces no hay nada
        If grdPol.Rows.Count < 1 Then Exit Sub

        ' Posicionar el foco en el pago anterior
        iCol = grdPol.CurrentCell.ColumnIndex
        iRow = grdPol.CurrentCell.RowIndex
        If iRow = 0 Then Exit Sub
        iRow = iRow - 1
        grdPol.CurrentCell = grdPol(iCol, iRow)

        ' Actualizar estado del navigator
        subVerificarEstado()

    End Sub
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        Dim iCol As Integer, iRow As Integer

        ' Si no hay renglones entonces no hay nada
        If grdPol.Rows.Count < 1 Then Exit Sub

        ' Posicionar el foco en el pago siguiente
        iCol = grdPol.CurrentCell.ColumnIndex
        iRow = grdPol.CurrentCell.RowIndex
        ' Already on the last row.
        If iRow = grdPol.Rows.Count - 1 Then Exit Sub
        iRow = iRow + 1
        grdPol.CurrentCell = grdPol(iCol, iRow)

        ' Actualizar estado del navigator
        subVerificarEstado()

    End Sub
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        Dim iCol As Integer, iRow As Integer

        ' Si no hay renglones entonces no hay nada
        If grdPol.Rows.Count < 1 Then Exit Sub

        ' Posicionar el foco en el último
        iCol = grdPol.CurrentCell.ColumnIndex
        iRow = grdPol.CurrentCell.RowIndex
        If iRow = grdPol.Rows.Count - 1 Then Exit Sub
        iRow = grdPol.Rows.Count - 1
        grdPol.CurrentCell = grdPol(iCol, iRow)

        ' Actualizar estado del navigator
        subVerificarEstado()
    End Sub


    ''' <summary>
    ''' The button is hidden in the designer; a click only reloads the list.
    ''' </summary>
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        ' Recargar la información
        subCargarDatos(False)
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
        Dim strEncabezado2 As String

        ' The header takes the text of whichever selector is visible, so the export matches what
        ' is on screen.
        strEncabezado2 = lbPeriodo.Text & " " & If(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text)
        pfcEX_Excel({Me.Text, strEncabezado2}, grdPol, New String() {}, 0L, "", False, True, False)
    End Sub

    Private Sub grdPol_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdPol.CellDoubleClick
        Dim lgIdPol As Long

        ' Verificar que haya un registro activo
        If grdPol.CurrentCell Is Nothing Then Exit Sub

        ' Verificar que haya registros 
        If grdPol.Rows.Count <= 0 Then Exit Sub

        ' Obtener el Id de la Cuenta
        lgIdPol = CLng(grdPol.Rows(grdPol.CurrentRow.Index).Cells("IdPoliza").Value)

        ' Only a positive id opens the detail form.
        If lgIdPol > 0 Then
            ' If the detail form is already open, it is brought to the front instead of being
            ' shown again. subSelecciona runs in both cases.
            If System.Windows.Forms.Application.OpenForms.OfType(Of Form).Contains(frmPol_Cons) Then
                frmPol_Cons.Select()
            Else
                frmPol_Cons.MdiParent = frmAP_Menu
                frmPol_Cons.Show()
            End If

            ' Abrir el formulario para la cuenta seleccionada
            frmPol_Cons.subSelecciona(lgIdPol)

        End If

    End Sub

    Private Sub grdPol_SelectionChanged(sender As Object, e As EventArgs) Handles grdPol.SelectionChanged
        ' Rebinding in subCargarDatos raises SelectionChanged; the flag stops that from reloading
        ' again.
        If boEnProceso Then Exit Sub

        ' Resync del objeto ADO , si existe lo requiere
        If boPendiente = True Then
            ' Cargar los datos de la base de datos
            subCargarDatos(False)
        End If

        'Verificar el estado de los botones de desplazamiento
        subVerificarEstado()

    End Sub
    Private Sub grdPol_GotFocus(sender As Object, e As EventArgs) Handles grdPol.GotFocus

        ' Resync del objeto ADO , si existe lo requiere
        If boPendiente = True Then
            ' Cargar los datos de la base de datos
            subCargarDatos(False)
        End If

    End Sub

    ' ************************************************************
    ' Combo-Box 
    ' ************************************************************
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbPeriodo.GotFocus
        Dim CB As ComboBox = CType(sender, ComboBox)
        ' The label name comes from the combo name: "cbPeriodo" gives "lbPeriodo".
        Dim strLb As String = "lb" & Mid(CB.Name, 3)
        ' A trailing 1 or 2 is dropped so that a pair such as cbX1/cbX2 shares the label lbX.
        If Mid(strLb, strLb.Length) = "1" Or Mid(strLb, strLb.Length) = "2" Then strLb = Mid(strLb, 1, strLb.Length - 1)
        Dim lb As Label = CType(CB.Parent.Controls(strLb), Label)

        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    Private Sub cb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbPeriodo.KeyDown
        ' Checar si la tecla presionada es la de ENTER
        If e.KeyCode = Keys.Enter Then
            ' Checar si la tecla presionada es SHIFT + ENTER
            Dim TeclaShift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
            ' Enter moves focus forward and Shift+Enter moves it back. KeyCode is already known to
            ' be Enter here, so only the modifier decides the direction.
            Me.SelectNextControl(DirectCast(Me.ActiveControl, ComboBox), Not TeclaShift, True, True, True)

            e.Handled = True
            ' Stops the Enter key from reaching the control after the focus has moved.
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbPeriodo.LostFocus
        Dim CB As ComboBox = CType(sender, ComboBox)
        Dim strLb As String = "lb" & Mid(CB.Name, 3)
        If Mid(strLb, strLb.Length) = "1" Or Mid(strLb, strLb.Length) = "2" Then strLb = Mid(strLb, 1, strLb.Length - 1)
        Dim lb As Label = CType(CB.Parent.Controls(strLb), Label)

        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPeriodo.SelectedIndexChanged

        ' Verificar si no esta en inicialización o operación activa
        If boEnProceso = True Then Exit Sub

        ' Evitar datos nulos
        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.Items.Count < 0 Then Exit Sub

        ' Verificar que tenga 
        If cb.SelectedIndex < 0 Then Exit Sub

        ' Verificando Valores 
        Dim iIndex = cb.SelectedIndex

        If iIndex < 0 Then Exit Sub
        ' Blocks re-entry while the list reloads.
        boEnProceso = True

        ' Revisar si es el Periodo del día
        If cb.Name = cbPeriodo.Name Then
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                ' SelectedValue is an Object, so it is converted before being stored. The reload
                ' happens only when the code really changed.
                iCB_Periodo = CInt(cbPeriodo.SelectedValue)
                ' Cargar los datos de la base de datos
                subCargarDatos(False)
            End If
        End If

        ' Terminar 
        boEnProceso = False
    End Sub

    ' ************************************************************
    ' Date-Time-Picker 
    ' ************************************************************
    Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click
        ' Rotar el valor neuvo
        boCB_Periodo = Not boCB_Periodo

        ' Determinar si hay que actualizar
        If iPeriodo = iCB_Periodo Then
            ' No se requiere cambiar el lista 
        Else
            ' Cargar los datos de la base de datos
            subCargarDatos(False)
        End If

        ' Actualizar estado de herramientas relacionadas
        subVerificarEstado()

    End Sub
    Private Sub dtPeriodo_GotFocus(sender As Object, e As EventArgs) Handles dtPeriodo.GotFocus

        If boPendiente = True Then
            ' Cargar los datos de la base de datos
            subCargarDatos(False)
        End If

        ' Actualizar mensaje 
        Dim dt As DateTimePicker = CType(sender, DateTimePicker)
        ' "dtPeriodo" maps to "lbPeriodo", the same label the combo uses.
        Dim lb As Label = CType(dt.Parent.Controls("lb" & Mid(dt.Name, 3)), Label)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)

    End Sub
    Private Sub dtPeriodo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtPeriodo.KeyDown

        ' Checar si la tecla presionada es la de ENTER
        If e.KeyCode = Keys.Enter Then
            ' Checar si la tecla presionada es SHIFT + ENTER
            Dim TeclaShift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
            Me.SelectNextControl(DirectCast(Me.ActiveControl, DateTimePicker), Not TeclaShift, True, True, True)

            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub
    Private Sub dtPeriodo_LostFocus(sender As Object, e As EventArgs) Handles dtPeriodo.LostFocus

        ' Actualizar mensaje 
        Dim dt As DateTimePicker = CType(sender, DateTimePicker)
        Dim lb As Label = CType(dt.Parent.Controls("lb" & Mid(dt.Name, 3)), Label)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged

        ' Verificar si es una edición valida o apenas en inicialización del formulario
        If boEnProceso = True Then Exit Sub


        ' Actualizar solo si fue un cambio de fecha
        If dtPeriodo.Value.Month <> iPeriodo Then
            ' Only the month is compared. The picker is held to one fiscal year, so the month
            ' alone identifies the period.
            iPeriodo = dtPeriodo.Value.Month

            ' Cargar los datos de la base de datos
            subCargarDatos(False)
        End If

    End Sub

    ' ****************************************************************************************************************
    '
    ' Funciones y Rutinas 
    '
    ' ****************************************************************************************************************
    Private Function subCargarDatos(ByVal boInicio As Boolean) As Boolean
        ' This function returns True on failure and False on success. Callers test for True to
        ' abort.
        On Error GoTo L_subCargarDatos_Err

        ' Cleared first so that focus events raised during the reload do not start another reload.
        boPendiente = False
        boEnProceso = True

        'Cargar con todos los saldos del periodo seleccionado
        Dim strFiltroPol As String
        Dim datPol As DataSet
        Dim iEjercicio As Integer
        Dim dtFechaPeriodo As DateTime
        Dim lgNumPeriodo As Long


        If boInicio = True Then
            ' Only the first load sets the picker range, the defaults and the saved mode. Later
            ' calls reuse the state already in the fields.
            iEjercicio = AP_Ejercicio

            ' The picker cannot leave the fiscal year, which keeps the month-only comparison in
            ' dtSelect_ValueChanged valid.
            dtPeriodo.MinDate = DateSerial(iEjercicio, 1, 1)
            dtPeriodo.MaxDate = DateSerial(iEjercicio, 12, 31)


            ' Determinar Fecha inicial del ejercicio:::: mes actual
            pfrEM_Periodo()
            iPeriodo = AP_Ejercicio_Periodo
            dtFechaPeriodo = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)
            If dtFechaPeriodo < dtPeriodo.MinDate Then dtFechaPeriodo = dtPeriodo.MinDate

            ' The picker's ValueChanged is ignored here because boEnProceso is True.
            dtPeriodo.Value = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)

            ' ************************************************************************
            ' Configuración del control de Calendario
            ' ************************************************************************
            pfaCB_Periodo(cbPeriodo, iEjercicio, 5)
            ' Setting SelectedValue raises SelectedIndexChanged, which returns early because
            ' boEnProceso is True.
            iCB_Periodo = AP_Ejercicio_Periodo
            cbPeriodo.SelectedValue = iCB_Periodo

            ' Leer la Configuración del Usuario   
            boCB_Periodo = (pfrEM_Config("Pol_LPer") = "S")
        End If

        ' Determinar las fechas del filtro
        If boCB_Periodo Then
            ' The combo code encodes how many months to include. 1-12 is one month. 21-32 is two
            ' months from code-20, so 23 gives months 3 and 4. 41-52 is three months from code-40,
            ' so 45 gives months 5 to 7. 61-72 is six months from code-60, so 61 gives months 1 to
            ' 6. Any other code has no period condition.
            Select Case iCB_Periodo
                Case 1 To 12
                    strFiltroPol = "Poliza.Periodo = " & iCB_Periodo & " AND Poliza.FechaRegistro > #1/1/1900#"
                Case 21 To 32
                    lgNumPeriodo = iCB_Periodo - 20
                    strFiltroPol = "(Poliza.Periodo = " & lgNumPeriodo & " OR Poliza.Periodo = " & lgNumPeriodo + 1 & ") AND Poliza.FechaRegistro > #1/1/1900#"
                Case 41 To 52
                    lgNumPeriodo = iCB_Periodo - 40
                    strFiltroPol = "(Poliza.Periodo >= " & lgNumPeriodo & " AND Poliza.Periodo <= " & lgNumPeriodo + 2 & ") AND Poliza.FechaRegistro > #1/1/1900#"
                Case 61 To 72
                    lgNumPeriodo = iCB_Periodo - 60
                    strFiltroPol = "(Poliza.Periodo >= " & lgNumPeriodo & " AND Poliza.Periodo <= " & lgNumPeriodo + 5 & ") AND Poliza.FechaRegistro > #1/1/1900#"
                Case Else
                    strFiltroPol = "Poliza.FechaRegistro > #1/1/1900#"
            End Select
        Else
            ' In single-month mode every filter also carries the FechaRegistro condition.
            strFiltroPol = "Poliza.Periodo = " & iPeriodo & " AND Poliza.FechaRegistro > #1/1/1900#"
        End If

        ' Recuperar la información solicitada
        datPol = New DataSet

        ' pfrPol_List_DataSet returns True on failure. The grid keeps its previous data.
        If pfrPol_List_DataSet(datPol, strFiltroPol) = True Then
            boEnProceso = False
            Return True
        End If

        ' Direccionar la fuente de datos hacia el DataGridView
        grdPol.DataSource = datPol.Tables("Poliza")
        ' Null cells show "-".
        grdPol.DefaultCellStyle.NullValue = "-"
        grdPol.AllowUserToAddRows = False
        grdPol.AllowUserToDeleteRows = False
        grdPol.AllowUserToOrderColumns = True
        grdPol.ReadOnly = True
        grdPol.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdPol.MultiSelect = False

        ' Desactivar auto ajuste 
        grdPol.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdPol.AllowUserToResizeColumns = True
        grdPol.AllowUserToResizeRows = False

        ' Cabecera
        grdPol.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdPol.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' Título
        grdPol.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' colores de los renglones
        grdPol.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdPol.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

        Dim i As Integer
        ' Columns are matched by name; a column not listed keeps the default settings.
        For i = 0 To grdPol.ColumnCount - 1
            Select Case grdPol.Columns(i).Name
                ' Hidden but still read by grdPol_CellDoubleClick.
                Case "IdPoliza" : grdPol.Columns(i).Visible = False
                Case "Tipo"
                    grdPol.Columns(i).Width = 120
                    grdPol.Columns(i).HeaderText = "Tipo de Póliza"
                    grdPol.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "NumPoliza"
                    grdPol.Columns(i).Width = 110
                    grdPol.Columns(i).HeaderText = "Número de Póliza"
                    grdPol.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "FechaPoliza"
                    grdPol.Columns(i).Width = 100
                    grdPol.Columns(i).HeaderText = "Fecha"
                    grdPol.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    grdPol.Columns(i).DefaultCellStyle.Format = "dd-MMM-yyyy"
                Case "Concepto"
                    grdPol.Columns(i).Width = 290
                    grdPol.Columns(i).HeaderText = "Concepto"
                    grdPol.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case "Movimientos"
                    grdPol.Columns(i).Width = 75
                    grdPol.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "Debe", "Haber"
                    grdPol.Columns(i).Width = 95
                    grdPol.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    grdPol.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            End Select

        Next

        ' Seleccionar el renglón
        grdPol.Select()

        ' Actualizar estado del navegador 
        subVerificarEstado()

        ' Terminar exitosamente - la rutina
        boEnProceso = False
        ' False means the load succeeded.
        Return False

L_subCargarDatos_Err:
        MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbNewLine &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)

        'Salir con error
        boEnProceso = False
        Return True
    End Function

    Private Sub subVerificarEstado()
        Dim iPos As Integer, iNumRows As Integer

        ' With an empty grid CurrentRow is Nothing and iPos stays 0. With 0 rows, 0 > 0 and 0 < -1
        ' are both false, so all four navigation buttons are disabled.
        On Error Resume Next
        iPos = grdPol.CurrentRow.Index
        iNumRows = grdPol.Rows.Count

        ' Determinar si es primer registro
        cmdMov_Primero.Enabled = iPos > 0
        cmdMov_Anterior.Enabled = iPos > 0

        ' Determinar si es el último
        cmdMov_Siguiente.Enabled = iPos < iNumRows - 1
        cmdMov_Ultimo.Enabled = iPos < iNumRows - 1

        ' Actualizar los selectores de fecha
        cbPeriodo.Visible = boCB_Periodo
        ' Only the selector for the current mode is shown. Toggling with cmdCambioFecha reloads
        ' only when iPeriodo differs from iCB_Periodo, because a combo code of 1-12 equal to the
        ' month gives the same rows.
        dtPeriodo.Visible = Not boCB_Periodo

    End Sub

    ' ************************************
    ' Procedimientos públicos del formulario
    ' ************************************

    Public Sub subActualiza()
        ' Actualiza el control ADO para ofrecer una nueva información cuando alguien
        ' posiciona el foco en el formulario
        boPendiente = True
    End Sub

End Class

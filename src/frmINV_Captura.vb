' Keeps a list of fixed-asset investments in a form that switches between browsing and editing. At
' start, subCtrIni loads the investments DataSet and two account catalogs (asset and expense
' accounts) and binds them to combo boxes. subCargarDatos then copies the row whose key is
' IdMovINV into the controls, and subVerificarEstado shows or hides controls for the current
' iEstado. Navigation buttons and the concept combo change IdMovINV and reload. Nuevo, Modificar,
' Guardar, Deshacer and Eliminar move iEstado between 0, 1 and 2 and write through the OleDb
' adapter, while the shared flag boEnProceso marks changes the code makes itself so the event
' handlers ignore them. The routines that return Boolean return True on failure or cancellation
' and False on success.
Option Explicit On
Option Compare Binary
Imports System.ComponentModel
Imports System.Data.OleDb
Partial Public Class frmINV_Captura
    ''' <summary>
    ''' Primary key of the investment on screen. A value of 0 or less means a row not yet saved, so
    ''' subGuardarDatos inserts a new row instead of updating one.
    ''' </summary>
    Dim IdMovINV As Long = 0            ' Id de la inversión
    ''' <summary>
    ''' Zero-based row position, used only by the navigation buttons and by subVerificarEstado to
    ''' enable First, Previous, Next and Last. Loading a row by its Id does not change it.
    ''' </summary>
    Dim iReg As Integer                 ' Registro actual del DataSet
    Dim iEstado As Short                ' Estado de la pantalla: -1 No cargada / 0 Inicial / 1 Modificación / 2 Nuevo
    ''' <summary>
    ''' Set while code fills controls, so the Click, ValueChanged, SelectedIndexChanged, Validating
    ''' and Resize handlers skip the changes this causes. Most routines set it at the start and
    ''' clear it on each exit path they handle.
    ''' </summary>
    Dim boEnProceso As Boolean          ' Indica si la rutina está en Proceso
    ''' <summary>
    ''' Read by the focus handlers, which reload the current row when it is set in browse mode; no
    ''' routine shown here sets it.
    ''' </summary>
    Dim boPendiente As Boolean          ' Indica si el DataSet tiene Cambios aún no aplicados
    Dim adINV As OleDbDataAdapter      'DataAdapter de las Inversiones
    Dim dsINV As DataSet                ' DataSet de las Inversiones
    ''' <summary>
    ''' Sold flag as read from the loaded row. In browse mode a click on chkEnajenada puts the box
    ''' back to this value.
    ''' </summary>
    Dim boEnajenada As Boolean          ' Indica si la Inversión ha sido enajenada, MOD: 27/Mayo/2012
    ''' <summary>
    ''' Used the same way as boEnajenada, for the immediate-deduction checkbox.
    ''' </summary>
    Dim boDeduccionInmediata As Boolean ' Indica si se aplica la Deducción Inmediata de la Inversiones
    ''' <summary>
    ''' Each catalog DataSet backs two combos, one showing the account number and one the account
    ''' name. Because both combos list the same table, the same SelectedIndex in each points to the
    ''' same catalog row.
    ''' </summary>
    Dim dsCC1 As DataSet = New DataSet  ' DataSet del Catalogo de Cuentas PARA ACTIVOS
    Dim dsCC2 As DataSet = New DataSet  ' DataSet del Catalogo de Cuentas PARA GASTOS Y PRODUCTOS FINANCIEROS
    '======================================================================================================================
    Public Sub New()
        InitializeComponent()
        ' The three numeric boxes share tx_Validating, which is attached here at run time instead
        ' of through a Handles clause.
        AddHandler txDepreciacionAnual.Validating, AddressOf tx_Validating
        AddHandler txValorCompra.Validating, AddressOf tx_Validating
        AddHandler txDeduccionInmediata.Validating, AddressOf tx_Validating
    End Sub
    ''' <summary>
    ''' Highlights the field's caption and, outside browse mode, copies the selection to the paired
    ''' account combo. The caption name comes from the control name: "cbCtaAct1" becomes
    ''' "lbCtaAct1", then the trailing digit is dropped to give "lbCtaAct", so both combos of a pair
    ''' share one label.
    ''' </summary>
    Private Sub cb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbConcepto.GotFocus, cbCtaAct1.GotFocus, cbCtaAct2.GotFocus, cbCtaGas1.GotFocus, cbCtaGas2.GotFocus
        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim Lb As Label
        Dim strNomLb As String

        '-------------------------------------------------------------------------------------- Activa la Etiqueta del Control
        strNomLb = "lb" & Mid$(cb.Name, 3)
        If Mid(strNomLb, strNomLb.Length) = "1" Or Mid(strNomLb, strNomLb.Length) = "2" Then strNomLb = Mid(strNomLb, 1, strNomLb.Length - 1)
        Lb = CType(cb.Parent.Controls.Item(strNomLb), Label)
        pfcTx_Foco(Lb, "Az2", False, Nothing, False, Nothing, 0, 0)
        '-------------------------------------------------------------------------------------- Sincroniza los dos Combobox
        If iEstado = 0 Then Exit Sub
        ' Raising the flag keeps the SelectedIndex assignments below from being treated as user
        ' changes by the other handlers.
        boEnProceso = True
        If cb.Name = "cbCtaAct1" Or cb.Name = "cbCtaAct2" Then
            If cb.Name = "cbCtaAct1" Then
                If cbCtaAct2.SelectedIndex <> cb.SelectedIndex Then cbCtaAct2.SelectedIndex = cb.SelectedIndex
            End If
            If cb.Name = "cbCtaAct2" Then
                If cbCtaAct1.SelectedIndex <> cb.SelectedIndex Then cbCtaAct1.SelectedIndex = cb.SelectedIndex
            End If
        End If
        If cb.Name = "cbCtaGas1" Or cb.Name = "cbCtaGas2" Then
            If cb.Name = "cbCtaGas1" Then
                If cbCtaGas2.SelectedIndex <> cb.SelectedIndex Then cbCtaGas2.SelectedIndex = cb.SelectedIndex
            End If
            If cb.Name = "cbCtaGas2" Then
                If cbCtaGas1.SelectedIndex <> cb.SelectedIndex Then cbCtaGas1.SelectedIndex = cb.SelectedIndex
            End If
        End If
        boEnProceso = False
    End Sub
    ''' <summary>
    ''' Enter moves focus to the next control in tab order and Shift+Enter to the previous one. The
    ''' key is marked handled and suppressed so it goes no further.
    ''' </summary>
    Private Sub cb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbConcepto.KeyDown, cbCtaAct1.KeyDown, cbCtaAct2.KeyDown, cbCtaGas1.KeyDown, cbCtaGas2.KeyDown
        Dim Backwards As Boolean
        If e.KeyCode <> Keys.Enter Then Exit Sub
        '----------------------------------------------------------------------------------------- Pasa el foco a la siguiente casilla
        Backwards = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
        Me.SelectNextControl(CType(Me.ActiveControl, ComboBox), Not Backwards, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    ''' <summary>
    ''' Mirrors cb_GotFocus: it restores the caption style and syncs the paired combo again. A
    ''' selection changed while typing therefore reaches its partner before focus moves on.
    ''' </summary>
    Private Sub cb_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbConcepto.LostFocus, cbCtaAct1.LostFocus, cbCtaAct2.LostFocus, cbCtaGas1.LostFocus, cbCtaGas2.LostFocus
        Dim cb As ComboBox
        Dim Lb As Label
        Dim strNomLb As String

        cb = CType(sender, ComboBox)
        '----------------------------------------------------------------------------------------  Quita el Foco del Campo
        strNomLb = "lb" & Mid$(cb.Name, 3)
        If Mid(strNomLb, strNomLb.Length) = "1" Or Mid(strNomLb, strNomLb.Length) = "2" Then strNomLb = Mid(strNomLb, 1, strNomLb.Length - 1)
        Lb = CType(cb.Parent.Controls.Item(strNomLb), Label)
        pfcTx_Foco(Lb, "Neg", False, Nothing, False, Nothing, 0, 0)
        '-------------------------------------------------------------------------------------- Sincroniza los dos Combobox
        If iEstado = 0 Then Exit Sub
        boEnProceso = True
        If cb.Name = "cbCtaAct1" Or cb.Name = "cbCtaAct2" Then
            If cb.Name = "cbCtaAct1" Then
                If cbCtaAct2.SelectedIndex <> cb.SelectedIndex Then cbCtaAct2.SelectedIndex = cb.SelectedIndex
            End If
            If cb.Name = "cbCtaAct2" Then
                If cbCtaAct1.SelectedIndex <> cb.SelectedIndex Then cbCtaAct1.SelectedIndex = cb.SelectedIndex
            End If
        End If
        If cb.Name = "cbCtaGas1" Or cb.Name = "cbCtaGas2" Then
            If cb.Name = "cbCtaGas1" Then
                If cbCtaGas2.SelectedIndex <> cb.SelectedIndex Then cbCtaGas2.SelectedIndex = cb.SelectedIndex
            End If
            If cb.Name = "cbCtaGas2" Then
                If cbCtaGas1.SelectedIndex <> cb.SelectedIndex Then cbCtaGas1.SelectedIndex = cb.SelectedIndex
            End If
        End If
        boEnProceso = False
    End Sub
    ''' <summary>
    ''' Works only in browse mode: picking a concept in the list loads that investment. The combo is
    ''' bound to the Inversiones table, so its index is also the row index used to read IdMovInv.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbConcepto.SelectedIndexChanged
        If boEnProceso Or iEstado <> 0 Then Exit Sub
        Dim cb As ComboBox = CType(sender, ComboBox)

        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub
        boEnProceso = True
        Dim i As Integer = cb.SelectedIndex

        If i < 0 Then Exit Sub
        If i = iReg Then Exit Sub
        IdMovINV = dsINV.Tables("Inversiones").Rows(i).Item("IdMovInv")
        subCargarDatos()
        boEnProceso = False
    End Sub
    Private Sub cbSelected_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCtaAct1.Validated, cbCtaGas1.Validated
        If boEnProceso Or iEstado = 0 Then Exit Sub

    End Sub
    ''' <summary>
    ''' Runs when the user typed into an account-number combo without picking an item. An exact text
    ''' match is selected first. Otherwise the text goes through pfrEMA_CCF and the result is looked
    ''' up again. Only when both fail is a message shown and e.Cancel set, which keeps focus in the
    ''' combo.
    ''' </summary>
    Private Sub cbSelected_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cbCtaAct1.Validating, cbCtaGas1.Validating
        If boEnProceso Or iEstado = 0 Then Exit Sub
        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim i As Integer
        Dim strTexto As String
        Dim strNumCta As String

        If cb.SelectedIndex >= 0 Then Exit Sub
        If cb.Items.Count < 0 Then Exit Sub
        strTexto = cb.Text
        If strTexto = "" Then Exit Sub
        '-------------------------------------------------------------------------------------- Busca el texto exacto
        i = cb.FindStringExact(strTexto)
        If i >= 0 Then
            cb.SelectedIndex = i
            Exit Sub
        End If
        '-------------------------------------------------------------------------------------- Verifica si la Cuenta es Acumulada
        strNumCta = pfrEMA_CCF(strTexto, False, False, False, False)
        i = cb.FindStringExact(strNumCta)
        If i >= 0 Then
            ' The flag keeps the Text and SelectedIndex assignments from re-entering the handlers.
            boEnProceso = True
            cb.Text = strNumCta
            cb.SelectedIndex = i
            boEnProceso = False
            Exit Sub
        End If
        '-------------------------------------------------------------------------------------- No se localiza
        MsgBox("No se puede localizar la cuenta: " & strNumCta, MsgBoxStyle.Critical, Me.Text)
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' In browse mode the click is undone by restoring the value stored from the row, so the
    ''' checkbox acts as display only. In edit modes the layout is refreshed through
    ''' subVerificarEstado.
    ''' </summary>
    Private Sub chkDeduccionInmediata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDeduccionInmediata.Click
        If boEnProceso Then Exit Sub
        If iEstado = 0 Then
            boEnProceso = True
            chkDeduccionInmediata.Checked = boDeduccionInmediata
        Else
            subVerificarEstado()
        End If
        boEnProceso = False
    End Sub
    Private Sub chkEnajenada_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnajenada.Click
        If boEnProceso Then Exit Sub
        If iEstado = 0 Then
            boEnProceso = True
            chkEnajenada.Checked = boEnajenada
        Else
            ' In edit modes subVerificarEstado shows or hides the sale-date picker and its label
            ' according to the new check state.
            subVerificarEstado()
        End If
        boEnProceso = False
    End Sub
    Private Sub cmdGuardar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGuardar.Click
        subGuardarDatos()
    End Sub
    ''' <summary>
    ''' Discards edits by reloading from the DataSet. When cancelling a new record, the last row is
    ''' shown instead. With no rows at all the form closes, and iEstado is cleared first so
    ''' frm_Close does not ask about unsaved changes.
    ''' </summary>
    Private Sub cmdDeshacer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDeshacer.Click
        If iEstado = 2 Then
            If dsINV.Tables("Inversiones").Rows.Count < 1 Then
                iEstado = 0
                Me.Close()
                Exit Sub
            End If
            IdMovINV = dsINV.Tables("Inversiones").Rows(dsINV.Tables("Inversiones").Rows.Count - 1).Item("IdMovInv")
        End If
        iEstado = 0
        subCargarDatos()
        boEnProceso = False
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        If iEstado > 0 Then Exit Sub
        subEliminarRegistro()
    End Sub
    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        ' A positive Id is needed, so an unsaved new record cannot enter modify mode this way.
        If IdMovINV <= 0 Then Exit Sub
        iEstado = 1
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Navigation works only in browse mode. Each button moves iReg, reads the Id at that row and
    ''' reloads the form.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMov_Anterior.Click
        If iReg <= 0 Or iEstado <> 0 Then Exit Sub
        iReg -= 1

        IdMovINV = dsINV.Tables("Inversiones").Rows(iReg).Item("IdMovInv")
        subCargarDatos()
    End Sub
    Private Sub cmdMov_Primero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMov_Primero.Click
        If iReg <= 0 Or iEstado <> 0 Then Exit Sub
        iReg = 0
        IdMovINV = dsINV.Tables("Inversiones").Rows(iReg).Item("IdMovInv")
        subCargarDatos()
    End Sub
    Private Sub cmdMov_Siguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMov_Siguiente.Click
        If iReg >= dsINV.Tables("Inversiones").Rows.Count Or iEstado <> 0 Then Exit Sub
        iReg += 1
        IdMovINV = dsINV.Tables("Inversiones").Rows(iReg).Item("IdMovInv")
        subCargarDatos()
    End Sub
    Private Sub cmdMov_Ultimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMov_Ultimo.Click
        If iReg >= dsINV.Tables("Inversiones").Rows.Count Or iEstado <> 0 Then Exit Sub
        ' cbConcepto is bound to the same table, so its item count equals the row count and this
        ' gives the last row's index.
        iReg = cbConcepto.Items.Count - 1
        IdMovINV = dsINV.Tables("Inversiones").Rows(iReg).Item("IdMovInv")
        subCargarDatos()
    End Sub
    '--------------------------------------------------------------------------------------------------
    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        If iEstado <> 0 Then Exit Sub
        subNuevoRegistro(False)
    End Sub
    '--------------------------------------------------------------------------------------------------
    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        If iEstado <> 0 Then Exit Sub
        Me.Close()
    End Sub
    '--------------------------------------------------------------------------------------------------
    Private Sub dtPeriodo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtFechaCompra.GotFocus, dtFechaEnajenada.GotFocus
        If boPendiente And iEstado = 0 Then subCargarDatos()
        Dim dt As DateTimePicker = CType(sender, DateTimePicker)
        Dim Lb As Label
        Dim strNomLb As String

        strNomLb = "lb" & Mid$(dt.Name, 3)
        Lb = CType(dt.Parent.Controls.Item(strNomLb), Label)
        pfcTx_Foco(Lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    Private Sub dtPeriodo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtFechaCompra.KeyDown, dtFechaEnajenada.KeyDown
        Dim Backwards As Boolean

        If e.KeyCode <> Keys.Enter Then Exit Sub
        '----------------------------------------------------------------------------------------- Si se presiona Shift + Enter retrocede el Foco
        Backwards = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
        Me.SelectNextControl(CType(Me.ActiveControl, DateTimePicker), Not Backwards, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    Private Sub dtPeriodo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtFechaCompra.LostFocus, dtFechaEnajenada.LostFocus
        Dim dt As DateTimePicker
        Dim Lb As Label
        Dim strNomLb As String

        dt = CType(sender, DateTimePicker)
        strNomLb = "lb" & Mid$(dt.Name, 3)
        Lb = CType(dt.Parent.Controls.Item(strNomLb), Label)
        pfcTx_Foco(Lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Keeps the sale date from coming before the purchase date. If the purchase moves to a day
    ''' later than the sale date shown, the sale date is raised to match. The new purchase date also
    ''' becomes the sale picker's minimum.
    ''' </summary>
    Private Sub dtSelect_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtFechaCompra.ValueChanged
        If boEnProceso Then Exit Sub
        Dim myDateTimePicker As DateTimePicker
        myDateTimePicker = CType(sender, DateTimePicker)

        '-------------------------------------------------------------------------------------- Fecha de Enajenación
        boEnProceso = True
        ' The value is raised before MinDate changes, so the picker's value is already inside the
        ' new minimum.
        If myDateTimePicker.Value > dtFechaEnajenada.Value Then dtFechaEnajenada.Value = myDateTimePicker.Value
        dtFechaEnajenada.MinDate = myDateTimePicker.Value
        boEnProceso = False
    End Sub
    ''' <summary>
    ''' Asks for confirmation only while editing or creating (iEstado above 0), and any answer but
    ''' Yes cancels closing. When closing goes ahead, the menu item is unchecked to undo the check
    ''' set in frm_Load.
    ''' </summary>
    Private Sub frm_Close(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        If iEstado > 0 Then
            If MsgBox("No se han guardado las modificaciones realizadas a la pantalla de " & Me.Text & vbNewLine _
                      & "¿ Desea salir sin guardar las modificaciones realizadas ?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) <> MsgBoxResult.Yes Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        '============================================================================================ Deselecciona el Menu
        frmAP_Menu.tsmi_INV_Captura.Checked = False
    End Sub

    Private Sub frm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Reloads the current row on activation when a reload is pending in browse mode.
        If boPendiente And iEstado = 0 Then subCargarDatos()
    End Sub
    '--------------------------------------------------------------------------------------------------
    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        iEstado = 0
        '============================================================================================ Rutina de Inicio
        If subCtrIni() Then
            iEstado = -1
            Exit Sub
        End If
        '-------------------------------------------------------------------------------------- refleja en el menu que se cargó el Formulario
        frmAP_Menu.tsmi_INV_Captura.Checked = True
        '--------------------------------------------------------------------------------------------------
        frm_Resize(sender, e)
    End Sub
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        subResize()
    End Sub
    Private Sub frm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Acts only after a failed start, as marked by frm_Load.
        If iEstado <> -1 Then Exit Sub
        Me.Close()
    End Sub

    ''' <summary>
    ''' Uses the same caption logic as cb_GotFocus, but also passes the text box itself to
    ''' pfcTx_Foco.
    ''' </summary>
    Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txConcepto.GotFocus, txValorCompra.GotFocus, txDepreciacionAnual.GotFocus, txFechaCompra.GotFocus,
        txCtaAct1.GotFocus, txCtaAct1.GotFocus, txCtaAct2.GotFocus, txCtaAct2.GotFocus, txCtaGas1.GotFocus, txCtaGas2.GotFocus, txINV_ID.GotFocus
        If boPendiente And iEstado = 0 Then subCargarDatos()
        Dim tx As TextBox = CType(sender, TextBox)
        Dim Lb As Label
        Dim strNomLb As String

        strNomLb = "lb" & Mid$(tx.Name, 3)
        If Mid(strNomLb, strNomLb.Length) = "1" Or Mid(strNomLb, strNomLb.Length) = "2" Then strNomLb = Mid(strNomLb, 1, strNomLb.Length - 1)
        Lb = CType(tx.Parent.Controls.Item(strNomLb), Label)
        pfcTx_Foco(Lb, "Az2", True, tx, False, Nothing, 0, 0)
    End Sub
    Private Sub tx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txConcepto.KeyDown, txValorCompra.KeyDown, txFechaCompra.KeyDown, txDepreciacionAnual.KeyDown,
        txCtaAct1.KeyDown, txCtaAct2.KeyDown, txCtaGas1.KeyDown, txCtaGas2.KeyDown, txINV_ID.KeyDown
        Dim Backwards As Boolean

        If e.KeyCode <> Keys.Enter Then Exit Sub
        '----------------------------------------------------------------------------------------- Pasa el foco a la siguiente casilla
        Backwards = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
        Me.SelectNextControl(CType(Me.ActiveControl, TextBox), Not Backwards, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    ''' <summary>
    ''' Restricts the numeric fields to digits and the characters . , + - %, so formatted values
    ''' such as "1,200.50" or "10 %" can be typed. Any other character beeps, shows a message and is
    ''' thrown away by setting e.Handled.
    ''' </summary>
    Private Sub tx_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txValorCompra.KeyPress, txDeduccionInmediata.KeyPress, txDepreciacionAnual.KeyPress
        Dim tx As TextBox = CType(sender, TextBox)
        Dim sValCar As String

        '----------------------------------------------------------------------------------------- Preparar Caracteres
        sValCar = "0123456789"
        sValCar = sValCar & ".,+-%"
        ' The listed control characters pass before the whitelist test, so they are never
        ' rejected.
        If AscW(e.KeyChar) = 8 Or e.KeyChar = Convert.ToChar(13) Or e.KeyChar = Convert.ToChar(3) Or e.KeyChar = Convert.ToChar(22) Or e.KeyChar = Convert.ToChar(24) Then Exit Sub
        If sValCar.IndexOf(e.KeyChar) = -1 Then
            Beep()
            MsgBox("El caracter: " & e.KeyChar & " no es válido para el campo actual", MsgBoxStyle.Information, Me.Text)
            e.Handled = True
        End If
    End Sub
    Private Sub tx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txConcepto.LostFocus, txValorCompra.LostFocus, txDepreciacionAnual.LostFocus, txFechaCompra.LostFocus,
        txCtaAct1.LostFocus, txCtaAct1.LostFocus, txCtaAct2.LostFocus, txCtaAct2.LostFocus, txCtaGas1.LostFocus, txCtaGas2.LostFocus, txINV_ID.LostFocus
        Dim tx As TextBox
        Dim Lb As Label
        Dim strNomLb As String

        tx = CType(sender, TextBox)
        strNomLb = "lb" & Mid$(tx.Name, 3)
        If Mid(strNomLb, strNomLb.Length) = "1" Or Mid(strNomLb, strNomLb.Length) = "2" Then strNomLb = Mid(strNomLb, 1, strNomLb.Length - 1)
        Lb = CType(tx.Parent.Controls.Item(strNomLb), Label)
        pfcTx_Foco(Lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Prepares the form once. It limits both date pickers to a fixed range and clamps today's date
    ''' into it, loads and binds the investment and catalog DataSets, lines up the display text
    ''' boxes with the edit controls, and then loads a row or starts a new record. Runtime errors
    ''' jump to hError, which appends the error number and description before returning True.
    ''' </summary>
    Private Function subCtrIni() As Boolean
        On Error GoTo hError
        Dim strError As String
        Dim dtfFechaMax As Date
        Dim dtfFechaMin As Date
        Dim dtFecha As Date
        Dim dr As DataRow

        boEnProceso = True
        strError = "Error al cargar los datos iniciales de la pantalla de Catalogo de Cuentas"
        dtfFechaMax = New Date(2026, 12, 31)
        dtfFechaMin = New Date(1900, 1, 1)
        dtFecha = Today
        ' Clamping first keeps the Value assignments within the MinDate and MaxDate set just
        ' below.
        If dtFecha > dtfFechaMax Then
            dtFecha = dtfFechaMax
        ElseIf dtFecha < dtfFechaMin Then
            dtFecha = dtfFechaMin
        End If
        dtFechaCompra.Value = dtFecha
        dtFechaEnajenada.Value = dtFecha
        dtFechaCompra.MinDate = dtfFechaMin
        dtFechaEnajenada.MinDate = dtfFechaMin
        dtFechaCompra.MaxDate = dtfFechaMax
        dtFechaEnajenada.MaxDate = dtfFechaMax
        '-------------------------------------------------------------------------------------- Carga DataSet
        If modEMA.pfrINV_DataSet(adINV, dsINV) Then Return True
        If dsINV Is Nothing Then
            strError = "No ha sido posible cargar los datos de las Inversiones"
            MsgBox(strError, MsgBoxStyle.Critical, Me.Text)
            Me.Close()
            Return True
        End If
        cbConcepto.DisplayMember = "Concepto"
        cbConcepto.ValueMember = "IdMovInv"
        cbConcepto.DataSource = dsINV.Tables("Inversiones")
        cbCtaAct1.DataSource = Nothing
        cbCtaAct2.DataSource = Nothing
        cbCtaGas1.DataSource = Nothing
        cbCtaGas2.DataSource = Nothing
        dsCC1 = New DataSet
        dsCC2 = New DataSet
        ' Each catalog receives only the accounts matching its filter: asset accounts in dsCC1 and
        ' expense accounts in dsCC2.
        If modEMA.pfrCC_DataSet2(dsCC1, "Afectable = -1 AND TipoCuenta = 'Act'") Then Return True
        If modEMA.pfrCC_DataSet2(dsCC2, "Afectable = -1 AND TipoCuenta = 'Gas'") Then Return True
        '-------------------------------------------------------------------------------------- Prepara los combos de Cuentas
        cbCtaAct1.DisplayMember = "NumCta"
        cbCtaAct1.ValueMember = "IdMovInv"
        cbCtaAct1.DataSource = dsCC1.Tables("Catalogo_Cuentas")

        cbCtaAct2.DisplayMember = "NomCta"
        cbCtaAct2.ValueMember = "IdMovInv"
        cbCtaAct2.DataSource = dsCC1.Tables("Catalogo_Cuentas")

        cbCtaGas1.DisplayMember = "NumCta"
        cbCtaGas1.ValueMember = "IdMovInv"
        cbCtaGas1.DataSource = dsCC2.Tables("Catalogo_Cuentas")

        cbCtaGas2.DisplayMember = "NomCta"
        cbCtaGas2.ValueMember = "IdMovInv"
        cbCtaGas2.DataSource = dsCC2.Tables("Catalogo_Cuentas")
        '-------------------------------------------------------------------------------------- Obtiene la posición de los controles
        If cbConcepto.Left <> txConcepto.Left Then
            cbConcepto.Left = txConcepto.Left
            cbConcepto.Width = txConcepto.Width

            txFechaCompra.Left = dtFechaCompra.Left
            txFechaCompra.Width = dtFechaCompra.Width

            '-------------------------------------------------------------------------------------- Cuentas
            cbCtaAct1.Left = txCtaAct1.Left
            cbCtaAct1.Width = txCtaAct1.Width

            cbCtaAct2.Left = txCtaAct2.Left
            cbCtaAct2.Width = txCtaAct2.Width

            cbCtaGas1.Left = txCtaGas1.Left
            cbCtaGas1.Width = txCtaGas1.Width

            cbCtaGas2.Left = txCtaGas2.Left
            cbCtaGas2.Width = txCtaGas2.Width

            txINV_ID.Visible = False
            lbINV_ID.Visible = False

        End If
        '-------------------------------------------------------------------------------------- Si no hay Inversiones pasa a Nuevo
        If dsINV.Tables("Inversiones").Rows.Count = 0 Then Return subNuevoRegistro(True)
        '-------------------------------------------------------------------------------------- Ubica el Registro
        If IdMovINV <> 0 Then
            dr = dsINV.Tables("Inversiones").Rows.Find(IdMovINV)
            If dr Is Nothing Then IdMovINV = 0
        End If
        If IdMovINV = 0 Then IdMovINV = dsINV.Tables("Inversiones").Rows(dsINV.Tables("Inversiones").Rows.Count - 1).Item("IdMovInv")
        subCargarDatos()
        boEnProceso = False
        Return False
hError:
        If Err.Number <> 0 Then strError = strError & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(strError, MsgBoxStyle.Critical, Me.Text)
        Return True
        Resume
    End Function
    ''' <summary>
    ''' Sets each control's visibility, read-only state and colour from iEstado. In browse mode (0),
    ''' read-only AliceBlue text boxes show the values, and cbConcepto is the only combo in use. In
    ''' modes 1 and 2 the editable text boxes turn white, and the account combos and date pickers
    ''' take the place of their display text boxes. The sale-date controls also need chkEnajenada to
    ''' be checked.
    ''' </summary>
    Private Function subVerificarEstado() As Boolean
        On Error GoTo hError

        Dim txValor As TextBox
        Dim cbValor As ComboBox
        Dim dtpValor As DateTimePicker
        Dim i As Integer

        For Each txValor In pan1.Controls.OfType(Of TextBox)()
            ' Only the concept, purchase value, annual depreciation and immediate-deduction boxes
            ' can be edited; every other text box is display only.
            If txValor.Name = txConcepto.Name Or txValor.Name = txValorCompra.Name Or txValor.Name = txDepreciacionAnual.Name _
            Or txValor.Name = txDeduccionInmediata.Name Then
                txValor.ReadOnly = (iEstado = 0)
                txValor.BackColor = CType(IIf(iEstado > 0, Color.White, Color.AliceBlue), Color)
                If txValor.Name = txConcepto.Name Then
                    ' txConcepto appears only while editing; in browse mode cbConcepto sits in its
                    ' place.
                    txValor.Visible = (iEstado > 0)
                ElseIf txValor.Name = txDeduccionInmediata.Name Then
                    txValor.Visible = False
                End If
            Else
                txValor.ReadOnly = True
                txValor.BackColor = Color.AliceBlue
                If txValor.Name = txINV_ID.Name Then
                    txValor.Visible = False
                ElseIf txValor.Name = txFechaEnajenada.Name Then
                    txValor.Visible = (iEstado = 0 And chkEnajenada.Checked)
                Else
                    txValor.Visible = (iEstado = 0)
                End If
            End If
        Next
        '---------------------------------------------------------------------------------- Etiquetas
        lbFechaEnajenada.Visible = chkEnajenada.Checked
        lbDeduccionInmediata.Visible = False
        '---------------------------------------------------------------------------------- ComboBox
        For Each cbValor In pan1.Controls.OfType(Of ComboBox)()
            cbValor.BackColor = Color.White
            If cbValor.Name = cbConcepto.Name Then
                cbValor.Visible = (iEstado = 0)
                cbValor.Enabled = (iEstado = 0)
            Else
                cbValor.Visible = (iEstado > 0)
                cbValor.Enabled = (iEstado > 0)
            End If
        Next
        '---------------------------------------------------------------------------------- DateTimePicker
        For Each dtpValor In pan1.Controls.OfType(Of DateTimePicker)()
            dtpValor.BackColor = Color.White
            If dtpValor.Name = dtFechaEnajenada.Name Then
                dtpValor.Visible = (iEstado <> 0 And chkEnajenada.Checked)
                dtpValor.Enabled = (iEstado <> 0 And chkEnajenada.Checked)
            Else
                dtpValor.Visible = (iEstado <> 0)
                dtpValor.Enabled = (iEstado <> 0)

            End If
        Next
        '-------------------------------------------------------------------------------------- Botones Inicio
        cmdGuardar.Visible = (iEstado > 0)
        cmdDeshacer.Visible = (iEstado > 0)
        cmdModificar.Visible = (iEstado = 0)

        cmdSalir.Enabled = (iEstado = 0)
        '-------------------------------------------------------------------------------------- Botones Mover Registros
        i = dsINV.Tables("Inversiones").Rows.Count - 1
        cmdMov_Primero.Enabled = (iReg > 0 And iEstado = 0)
        cmdMov_Anterior.Enabled = (iReg > 0 And iEstado = 0)
        cmdMov_Siguiente.Enabled = (iReg < i And iEstado = 0)
        cmdMov_Ultimo.Enabled = (iReg < i And iEstado = 0)

        cmdEliminar.Enabled = (iEstado = 0)
        cmdNuevo.Enabled = (iEstado = 0)
        Return False
hError:
        MsgBox("Error al verificar el estado de los controles del Catalogo de Cuentas" & vbNewLine _
                    & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Return True
    End Function
    ''' <summary>
    ''' Stretches the account-name fields toward the right edge. If the form is wider than pan1, the
    ''' width is the panel width minus 20; otherwise it is the form width minus 25. With pan1.Width
    ''' 800 and txCtaAct2.Left 300, a wider form gives 480, and the other three name controls copy
    ''' that width.
    ''' </summary>
    Private Sub subResize()
        On Error GoTo hError

        ' Skips resizes that happen while another routine is filling the form.
        If boEnProceso Then Exit Sub
        boEnProceso = True
        '----------------------------------------------------------------------------------------- Da formato a los Objetos del Formulario
        If Me.Width > pan1.Width Then
            txCtaAct2.Width = pan1.Width - txCtaAct2.Left - 20
        Else
            txCtaAct2.Width = Me.Width - txCtaAct2.Left - 25
        End If

        txCtaGas2.Width = txCtaAct2.Width
        cbCtaAct2.Width = txCtaAct2.Width
        cbCtaGas2.Width = txCtaAct2.Width
        boEnProceso = False
        Exit Sub
hError:
        MsgBox("Error al dar formato a la pantalla." & vbNewLine _
               & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        boEnProceso = False
        Exit Sub
        Resume
    End Sub
    ''' <summary>
    ''' Checks the concept, writes the controls into a new or existing row and sends it through
    ''' adINV. For a new row the DataSet is reloaded and rebound, and the saved Id is recovered.
    ''' subCargarDatos then shows the row in browse mode. Returns True when checking, lookup or
    ''' saving fails, which leaves the screen in its edit mode.
    ''' </summary>
    Private Function subGuardarDatos() As Boolean
        Dim strError As String
        Dim boNuevoReg As Boolean = False
        Dim dr As DataRow
        Dim drCta As DataRow
        Dim dcb As OleDb.OleDbCommandBuilder
        Dim strFiltroGua As String
        '-------------------------------------------------------------------------------------- Validar Datos Generales
        strError = "Error al seleccionar la inversión"
        boEnProceso = True
        Try
            If txConcepto.Text = "" Then
                MsgBox("Es necesario que capture el campo del concepto de la inversión", MsgBoxStyle.Critical, Me.Text)
                boEnProceso = False
                txConcepto.Select()
                Return True
            End If
            '-------------------------------------------------------------------------------------- Crea/Ubica el Registro
            If IdMovINV <= 0 Then
                dr = dsINV.Tables("Inversiones").NewRow
                boNuevoReg = True
            Else
                dr = dsINV.Tables("Inversiones").Rows.Find(IdMovINV)
                If dr Is Nothing Then
                    MsgBox("No se puede localizar la Inversión seleccionada", MsgBoxStyle.Critical, Me.Text)
                    boEnProceso = False
                    Return True
                End If
            End If
            '-------------------------------------------------------------------------------------- Crea Filtro para Guardar Registro
            strFiltroGua = "Concepto = '" & txConcepto.Text.Replace("'", "''") & "' AND vCompra = " & CVDoble(txValorCompra.Text)
            '-------------------------------------------------------------------------------------- Guarda los Valores en el DataSet
            dcb = New OleDb.OleDbCommandBuilder(adINV)
            ' strError moves forward at each stage, so the message in Catch shows which group of
            ' fields was being written.
            strError = "Error al guardar los datos de la inversión, código 201"
            dr.BeginEdit()
            dr.Item("Concepto") = txConcepto.Text
            dr.Item("fCompra") = dtFechaCompra.Value
            dr.Item("vCompra") = CVDoble(txValorCompra.Text)
            dr.Item("DepreciacionAnual") = CVDoble(txDepreciacionAnual.Text)
            strError = "Error al guardar los datos de la inversión, código 202"
            '---------------------------------------------------------------------------------- Enajenada
            dr.Item("Enajenada") = chkEnajenada.Checked
            ' A sale date is kept only when the box is checked and the date is later than the
            ' purchase date. Otherwise the fixed date below is written, whatever the picker shows.
            If chkEnajenada.Checked AndAlso dtFechaEnajenada.Value > dtFechaCompra.Value Then
                dr.Item("fEnajenada") = dtFechaEnajenada.Value
            Else
                dr.Item("fEnajenada") = New Date(1900, 1, 1)
            End If
            '---------------------------------------------------------------------------------- Deducción Inmediata
            dr.Item("DeduccionInmediata") = chkDeduccionInmediata.Checked
            If chkDeduccionInmediata.Checked Then
                dr.Item("porcDeduccionInmediata") = CVDoble(txDeduccionInmediata.Text)
            Else
                ' Without immediate deduction, the percentage column gets 1.
                dr.Item("porcDeduccionInmediata") = 1
            End If
            strError = "Error al guardar los datos de la inversión, código 203"
            '-------------------------------------------------------------------------------------- Cuenta del Activo
            If cbCtaAct1.SelectedIndex >= 0 AndAlso dsCC1.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                drCta = dsCC1.Tables("Catalogo_Cuentas").Rows(cbCtaAct1.SelectedIndex)
                If drCta Is Nothing Then
                    dr.Item("IdCtaAct") = 0
                Else
                    dr.Item("IdCtaAct") = drCta.Item("IdCta")
                End If
            Else
                dr.Item("IdCtaAct") = 0
            End If
            strError = "Error al guardar los datos de la inversión, código 204"
            '-------------------------------------------------------------------------------------- Cuenta del Gasto
            If cbCtaGas1.SelectedIndex >= 0 AndAlso dsCC2.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                drCta = dsCC2.Tables("Catalogo_Cuentas").Rows(cbCtaGas1.SelectedIndex)
                If drCta Is Nothing Then
                    dr.Item("IdCtaGas") = 0
                Else
                    dr.Item("IdCtaGas") = drCta.Item("IdCta")
                End If
            Else
                dr.Item("IdCtaGas") = 0
            End If
            ' An Activo value of -1 marks a live row; subEliminarRegistro writes 0 instead of
            ' deleting the row.
            dr.Item("Activo") = -1
            dr.EndEdit()
            strError = "Error al guardar los datos de la inversión, código 220"
            ' NewRow only creates a detached row, so a new record must be added to the table
            ' before Update can insert it.
            If boNuevoReg Then dsINV.Tables("Inversiones").Rows.Add(dr)
            '---------------------------------------------------------------------------------- Guarda Registro
            adINV.Update(dsINV, "Inversiones")
            ' After the adapter has written the changes, AcceptChanges marks the rows unchanged.
            dsINV.AcceptChanges()
            '---------------------------------------------------------------------------------- Localiza el Id de la Inversión Guardada
            If boNuevoReg Then
                ' After the insert, the new row may carry its generated Id; only a positive number
                ' is taken.
                If dr.Item("IdMovInv") IsNot Nothing AndAlso IsNumeric(dr.Item("IdMovInv")) AndAlso dr.Item("IdMovInv") > 0 Then IdMovINV = dr.Item("IdMovInv")
            End If
            strError = "Error al guardar los datos de la inversión, código 221"
            iEstado = 0
            If boNuevoReg = True Then
                If modEMA.pfrINV_DataSet(adINV, dsINV) Then
                    Me.Close()
                    Return True
                End If
                If dsINV Is Nothing Then
                    strError = "No ha sido posible cargar los datos de las Inversiones"
                    MsgBox(strError, MsgBoxStyle.Critical, Me.Text)
                    Me.Close()
                    Return True
                Else
                    cbConcepto.DisplayMember = "Concepto"
                    cbConcepto.ValueMember = "IdMovInv"
                    cbConcepto.DataSource = dsINV.Tables("Inversiones")
                End If
                ' Fallbacks when no Id came back: first the row matching the concept and value,
                ' and failing that the table's first row.
                If IdMovINV = 0 Then
                    Dim rr As DataRow()
                    rr = dsINV.Tables("Inversiones").Select(strFiltroGua)
                    If rr IsNot Nothing AndAlso rr.Length > 0 Then
                        IdMovINV = rr(0).Item("IdMovInv")
                    Else
                        IdMovINV = dsINV.Tables("Inversiones").Rows(0).Item("IdMovInv")
                    End If
                End If
            End If
        Catch ex As Exception
            strError = strError & vbNewLine & ex.Message
            MsgBox(strError, MsgBoxStyle.Critical, Me.Text)
            boEnProceso = False
            Return True
        End Try
        iEstado = 0
        Return subCargarDatos()
    End Function
    ''' <summary>
    ''' Copies the row with key IdMovINV into the controls, formatting dates and numbers for
    ''' display, and always returns to browse mode (iEstado 0). Returns True if the row is missing
    ''' or a field fails to load. strError is advanced by code number, so the message shows which
    ''' section failed.
    ''' </summary>
    Private Function subCargarDatos() As Boolean
        boEnProceso = True
        iEstado = 0
        '-------------------------------------------------------------------------------------- Carga los datos
        Dim strError As String = "Error al seleccionar la inversión"
        Dim dr As DataRow
        Try
            dr = dsINV.Tables("Inversiones").Rows.Find(IdMovINV)
            If dr Is Nothing Then
                MsgBox("No se puede localizar la Inversión seleccionada", MsgBoxStyle.Critical, Me.Text)
                boEnProceso = False
                Return True
            End If
            '-------------------------------------------------------------------------------------- Carga Datos Generales
            strError = "Error al cargar los datos de la inversión, Código 101"
            txINV_ID.Text = dr.Item("IdMovInv")
            txConcepto.Text = dr.Item("Concepto")
            cbConcepto.SelectedValue = IdMovINV
            dtFechaCompra.Value = dr.Item("fCompra")
            txFechaCompra.Text = pffFecha(dr.Item("fCompra"), "FSL", True)
            txValorCompra.Text = pffNum(dr.Item("vCompra"), "MilesF2", 0)
            txDepreciacionAnual.Text = pffNum(dr.Item("DepreciacionAnual"), "%2E", 0)

            '-------------------------------------------------------------------------------------- Inversión enajenada
            strError = "Error al cargar los datos de la inversión, Código 102"
            chkEnajenada.Checked = dr.Item("Enajenada")
            boEnajenada = dr.Item("Enajenada")
            '-------------------------------------------------------------------------------------- Mod 27/Mayo/2012
            dtFechaEnajenada.MinDate = dr.Item("fCompra")
            If boEnajenada Then
                dtFechaEnajenada.Value = dr.Item("fEnajenada")
            Else
                dtFechaEnajenada.Value = dr.Item("fCompra")
            End If
            '-------------------------------------------------------------------------------------- Deducción Inmediata
            txFechaEnajenada.Text = pffFecha(dtFechaEnajenada.Value, "FSL", True)
            chkDeduccionInmediata.Checked = dr.Item("DeduccionInmediata")
            boDeduccionInmediata = dr.Item("DeduccionInmediata")
            txDeduccionInmediata.Text = pffNum(dr.Item("porcDeduccionInmediata"), "%2E", 0)

            '-------------------------------------------------------------------------------------- Cuenta del Activo
            strError = "Error al cargar los datos de la inversión, Código 103"
            Dim drC1 As DataRow
            Dim i As Integer
            drC1 = dsCC1.Tables("Catalogo_Cuentas").NewRow
            i = -1
            ' An account Id of 0 means no account. The Id is looked up in the catalog by key, and
            ' then its number text is searched for in cbCtaAct1. Any miss leaves i at -1, which
            ' clears both combos and both display boxes.
            If dr.Item("IdCtaAct") <> 0 AndAlso dsCC1.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                drC1 = dsCC1.Tables("Catalogo_Cuentas").Rows.Find(dr.Item("IdCtaAct"))
                If drC1 IsNot Nothing Then i = cbCtaAct1.FindStringExact(drC1.Item("NumCta"))
            End If
            If i = -1 Then
                ' Comparing first avoids assigning an index the combo already has.
                If cbCtaAct1.SelectedIndex <> Constantes.cCmbSinNada Then cbCtaAct1.SelectedIndex = Constantes.cCmbSinNada
                If cbCtaAct2.SelectedIndex <> Constantes.cCmbSinNada Then cbCtaAct2.SelectedIndex = Constantes.cCmbSinNada
                txCtaAct1.Text = ""
                txCtaAct2.Text = ""
            Else
                ' Both combos of the pair get the same index because they list the same catalog
                ' rows.
                cbCtaAct1.SelectedIndex = i
                cbCtaAct2.SelectedIndex = i
                txCtaAct1.Text = drC1.Item("NumCta")
                txCtaAct2.Text = drC1.Item("NomCta")
            End If
            '-------------------------------------------------------------------------------------- Cuenta del Gasto
            i = -1
            strError = "Error al cargar los datos de la inversión, Código 104"
            ' Same lookup for the expense account, against dsCC2.
            If dr.Item("IdCtaGas") <> 0 AndAlso dsCC2.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                drC1 = dsCC2.Tables("Catalogo_Cuentas").Rows.Find(dr.Item("IdCtaGas"))
                If drC1 IsNot Nothing Then i = cbCtaGas1.FindStringExact(drC1.Item("NumCta"))
            End If
            If i = -1 Then
                If cbCtaGas1.SelectedIndex <> Constantes.cCmbSinNada Then cbCtaGas1.SelectedIndex = Constantes.cCmbSinNada
                If cbCtaGas2.SelectedIndex <> Constantes.cCmbSinNada Then cbCtaGas2.SelectedIndex = Constantes.cCmbSinNada
                txCtaGas1.Text = ""
                txCtaGas2.Text = ""
            Else
                cbCtaGas1.SelectedIndex = i
                cbCtaGas2.SelectedIndex = i
                txCtaGas1.Text = drC1.Item("NumCta")
                txCtaGas2.Text = drC1.Item("NomCta")
            End If
            strError = "Error al cargar los datos de la inversión, Código 105"
        Catch ex As Exception
            strError = strError & vbNewLine & ex.Message
            MsgBox(strError, MsgBoxStyle.Critical, Me.Text)
            boEnProceso = False
            Return True
        End Try
        ' This call comes after the Try block, so it runs only when every field loaded.
        subVerificarEstado()
        boEnProceso = False
        Return False
    End Function
    ''' <summary>
    ''' After confirmation, marks the current investment inactive, saves through adINV and reloads
    ''' the DataSet. The last remaining row is then shown, or the form switches to new-record mode
    ''' when the table is empty. Works only in browse mode, and returns True when cancelled or
    ''' failing.
    ''' </summary>
    Private Function subEliminarRegistro() As Boolean
        If iEstado <> 0 Then Return True
        Dim strError As String = "Error al seleccionar la inversión"
        boEnProceso = True
        Try
            Dim dr As DataRow
            dr = dsINV.Tables("Inversiones").Rows.Find(IdMovINV)
            If dr Is Nothing Then
                MsgBox("No se puede localizar la Inversión seleccionada", MsgBoxStyle.Critical, Me.Text)
                boEnProceso = False
                Return True
            End If
            If MsgBox("¿ Deseas eliminar la inversión """ & dr.Item("Concepto") & """ ?" & vbNewLine _
                      & "No podrá deshacer este movimiento", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then
                boEnProceso = False
                Return True
            End If
            Dim dcb As OleDb.OleDbCommandBuilder
            dcb = New OleDb.OleDbCommandBuilder(adINV)
            strError = "Error al eliminar los datos de la inversión, datos 1"
            dr.BeginEdit()
            ' The row stays in the table with Activo set to 0, so the change reaches the adapter
            ' as an update, not a delete.
            dr.Item("Activo") = 0
            dr.EndEdit()
            strError = "Error al eliminar los datos de la inversión, datos 2"
            adINV.Update(dsINV, "Inversiones")
            dsINV.AcceptChanges()
            ' A True result from the reload is treated as failure, and the form closes.
            If modEMA.pfrINV_DataSet(adINV, dsINV) Then
                Me.Close()
                Return True
            End If
            cbConcepto.DisplayMember = "Concepto"
            cbConcepto.ValueMember = "IdMovInv"
            cbConcepto.DataSource = dsINV.Tables("Inversiones")
            If dsINV Is Nothing Then
                strError = "No ha sido posible cargar los datos de las Inversiones"
                MsgBox(strError, MsgBoxStyle.Critical, Me.Text)
                Me.Close()
                Return True
            End If
            If dsINV.Tables("Inversiones").Rows.Count > 0 Then
                IdMovINV = dsINV.Tables("Inversiones").Rows(dsINV.Tables("Inversiones").Rows.Count - 1).Item("IdMovInv")
            Else
                Return subNuevoRegistro(False)
            End If
        Catch ex As Exception
            strError = strError & vbNewLine & ex.Message
            MsgBox(strError, MsgBoxStyle.Critical, Me.Text)
            boEnProceso = False
            Return True
        End Try
        iEstado = 0
        Return subCargarDatos()
    End Function
    ''' <summary>
    ''' Clears the controls for a new investment and enters mode 2; setting IdMovINV to 0 makes
    ''' subGuardarDatos insert. Today's date is clamped into the period from modDef, so a date after
    ''' AP_Ejercicio_PerFin shows that end date instead. The defaults are a value of 0.00, 10 %
    ''' depreciation and 100 % immediate deduction.
    ''' </summary>
    Private Function subNuevoRegistro(ByVal boInicio As Boolean) As Boolean
        boEnProceso = True
        iEstado = 2
        IdMovINV = 0
        boEnajenada = False
        boDeduccionInmediata = False
        Dim dtFecha As Date = Date.Today
        '-------------------------------------------------------------------------------------- Define fecha a mostrar
        If dtFecha > modDef.AP_Ejercicio_PerFin Then
            dtFecha = modDef.AP_Ejercicio_PerFin
        ElseIf dtFecha < modDef.AP_Ejercicio_PerInicio Then
            dtFecha = modDef.AP_Ejercicio_PerInicio
        End If
        '-------------------------------------------------------------------------------------- nueva inversión
        txINV_ID.Text = 0
        txConcepto.Text = ""
        dtFechaCompra.Value = dtFecha
        txValorCompra.Text = "0.00"
        txDepreciacionAnual.Text = "10 %"
        chkEnajenada.Checked = False
        dtFechaEnajenada.Value = dtFecha
        chkDeduccionInmediata.Checked = False
        txDeduccionInmediata.Text = "100 %"
        '-------------------------------------------------------------------------------------- Cuentas
        cbCtaAct1.SelectedIndex = Constantes.cCmbSinNada
        cbCtaAct2.SelectedIndex = Constantes.cCmbSinNada
        cbCtaGas1.SelectedIndex = Constantes.cCmbSinNada
        cbCtaGas2.SelectedIndex = Constantes.cCmbSinNada
        cbCtaAct1.Text = ""
        cbCtaAct2.Text = ""
        cbCtaGas1.Text = ""
        cbCtaGas2.Text = ""
        '-------------------------------------------------------------------------------------- Fecha de Enajenación
        dtFechaEnajenada.MinDate = dtFecha
        '-------------------------------------------------------------------------------------- Prepara la Captura
        txConcepto.Select()
        subVerificarEstado()
        boEnProceso = False
        Return False
    End Function
End Class

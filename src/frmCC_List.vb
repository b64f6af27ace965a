' Shows the chart of accounts in a read-only grid filtered by the cbSelect option, with
' record-navigation buttons, Excel and pipe-delimited text export, double-click to open an account
' in frmCC_Consulta, deletion of the whole catalog, and two buttons that add or renumber the
' northern border-zone sales subaccounts. subCargarDatos is the single reload path. It builds a
' filter from cbSelect (and dtSelect), fetches the data set, rebinds and formats grdCC, stores the
' row count in iCantCtas and refreshes the navigation buttons through subVerificarEstado. Load,
' filter changes, the zone buttons, deletion and deferred external updates all end in it. It
' returns True on failure, which during load makes the form close itself once it becomes visible.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Strings

''' <summary>
''' Account list screen. boEnProceso blocks event-driven reloads while the form loads, and
''' boPendiente defers a reload requested by another form until this one is activated or focused
''' (under Mono only its controls get the focus when an MDI child is activated again).
''' </summary>
Public Class frmCC_List

    ''' <summary>
    ''' Set only when the first load fails; frm_VisibleChanged reads it and closes the form, since
    ''' Load itself just returns.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Row count of the last successful load; subVerificarEstado uses it as the upper bound for
    ''' enabling Siguiente and Ultimo.
    ''' </summary>
    Private iCantCtas As Integer
    Private boEnProceso, boPendiente As Boolean
    ''' <summary>
    ''' Parent account ids filled by pfrCC_CuentasZonaFront2; a value above 0 means that parent
    ''' exists and may receive the border-zone subaccounts.
    ''' </summary>
    Private IdCta401, IdCta402 As Long

    ''' <summary>
    ''' The label is found by name in the same parent: "lb" plus the control name from its third
    ''' character on, so "cbSelect" pairs with "lbSelect". A label with that name must exist, or the
    ''' DirectCast fails. frm_GotFocus also handles cbSelect.GotFocus, so both handlers run on each
    ''' focus.
    ''' </summary>
    Private Sub cbSelect_GotFocus(sender As Object, e As EventArgs) Handles cbSelect.GotFocus
        Dim ctl As Control = DirectCast(sender, Control)
        Dim _ctlName As String = ctl.Name
        Dim _lbName As String
        _lbName = "lb" + Mid(_ctlName, 3)

        Dim _ctlLabel As Label = DirectCast(ctl.Parent.Controls(_lbName), Label)

        If TypeOf ctl Is TextBox Then
            pfcTx_Foco(_ctlLabel, "Az2", True, DirectCast(ctl, TextBox))
        Else
            pfcTx_Foco(_ctlLabel, "Az2")
        End If

    End Sub

    ''' <summary>
    ''' Makes Enter act like Tab: it moves to the next tab-stop control, wrapping at the end.
    ''' Shift+Enter moves to the previous one.
    ''' </summary>
    Private Sub cbSelect_KeyDown(sender As Object, e As KeyEventArgs) Handles cbSelect.KeyDown
        If e.KeyCode <> Keys.Enter Then Return

        ' Since KeyCode is already Enter here, this is True only when Shift is the sole modifier
        ' held.
        Dim shiftKeyDown As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso
                                      (e.Modifiers = Keys.Shift)

        If TypeOf sender Is ComboBox Then
            SelectNextControl(TryCast(ActiveControl, ComboBox), Not shiftKeyDown, True, True, True)
        ElseIf TypeOf sender Is DateTimePicker Then
            SelectNextControl(TryCast(ActiveControl, DateTimePicker), Not shiftKeyDown, True, True, True)
        ElseIf TypeOf sender Is TextBox Then
            SelectNextControl(TryCast(ActiveControl, TextBox), Not shiftKeyDown, True, True, True)
        End If

        ' suppress the default sound (which is annoying)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Mirror of cbSelect_GotFocus: it finds the same "lb" label but passes "Neg" instead of "Az2".
    ''' </summary>
    Private Sub cbSelect_LostFocus(sender As Object, e As EventArgs) Handles cbSelect.LostFocus
        Dim ctl As Control = DirectCast(sender, Control)
        Dim _ctlName As String = ctl.Name
        Dim _lbName As String
        _lbName = "lb" + Mid(_ctlName, 3)

        Dim _ctlLabel As Label = DirectCast(ctl.Parent.Controls(_lbName), Label)

        If TypeOf ctl Is TextBox Then
            pfcTx_Foco(_ctlLabel, "Neg", True, DirectCast(ctl, TextBox))
        Else
            pfcTx_Foco(_ctlLabel, "Neg")
        End If

    End Sub

    ''' <summary>
    ''' During frm_Load boEnProceso is True, so setting the initial item does not trigger a reload
    ''' before the form is ready.
    ''' </summary>
    Private Sub cbSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSelect.SelectedIndexChanged
        If boEnProceso Then
            Exit Sub
        End If

        subCargarDatos()
    End Sub

    ''' <summary>
    ''' Handles text typed into the combo that does not match a selected item. Empty text keeps the
    ''' focus in the combo. An exact match is selected, which raises SelectedIndexChanged and so
    ''' reloads. Any other text shows an error and keeps the focus.
    ''' </summary>
    Private Sub cbSelect_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cbSelect.Validating
        If boEnProceso Then
            Exit Sub
        End If

        With cbSelect
            If .SelectedIndex < 0 Then
                Dim sr_Buscar As String
                Dim iIdx As Integer

                sr_Buscar = .Text
                If sr_Buscar = "" Then
                    e.Cancel = True
                    Exit Sub
                End If

                iIdx = .FindStringExact(sr_Buscar)

                If iIdx >= 0 Then
                    .SelectedIndex = iIdx
                Else
                    MsgBox("No se puede localizar la selección de la cuenta: " + sr_Buscar, MsgBoxStyle.Critical, Text)
                    e.Cancel = True
                End If
            End If
        End With

    End Sub

    Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
        Call pfcEX_Excel(New String() {Text}, grdCC, New String() {}, 0, "", False, True, True)
    End Sub

    ''' <summary>
    ''' Output file name is "&lt;RFC&gt;_CatalogoCuentas_&lt;AP_Ejercicio&gt;.txt", with the company
    ''' RFC first passed through CS_QuitarGuiones; columns are separated by "|".
    ''' </summary>
    Private Sub cmdExpTexto_Click(sender As Object, e As EventArgs) Handles cmdExpTexto.Click
        Dim sRFC As String = pfrEM_Campo("RFC")
        sRFC = CS_QuitarGuiones(sRFC)
        Call pfcEX_Texto(grdCC, "|", sRFC + "_CatalogoCuentas_" + CStr(AP_Ejercicio) + ".txt", Text)
    End Sub

    Private Sub cmdImprimir_Click(sender As Object, e As EventArgs) Handles cmdImprimir.Click
    End Sub

    Private Sub cmdImpPrever_Click(sender As Object, e As EventArgs) Handles cmdImpPrever.Click
    End Sub

    ''' <summary>
    ''' Finds the selected row and selects the one above it. Setting CurrentCell to column index 1
    ''' of that row moves the grid cursor too, so a selected row 3 becomes row 2. It stops at the
    ''' first selected row, which is enough because MultiSelect is off.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        If grdCC.Rows.Count < 1 Then
            Return
        End If

        If grdCC.Rows(0).Selected = True Then
            Return
        End If

        For idx As Integer = 1 To grdCC.Rows.Count - 1
            If grdCC.Rows(idx).Selected = True Then
                grdCC.Rows(idx - 1).Selected = True
                grdCC.CurrentCell = grdCC(1, idx - 1)
                Exit For
            End If
        Next

        subVerificarEstado()
    End Sub

    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If grdCC.Rows.Count < 1 Then
            Return
        End If

        If grdCC.Rows(0).Selected = True Then
            Return
        End If

        grdCC.Rows(0).Selected = True
        grdCC.CurrentCell = grdCC(1, 0)

        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' The loop ends at Count - 2 because the last row was already excluded above, so idx + 1 is
    ''' always a valid row.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If grdCC.Rows.Count < 1 Then
            Return
        End If

        If grdCC.Rows(grdCC.Rows.Count() - 1).Selected = True Then
            Return
        End If

        For idx As Integer = 0 To grdCC.Rows.Count - 2
            If grdCC.Rows(idx).Selected = True Then
                grdCC.Rows(idx + 1).Selected = True
                grdCC.CurrentCell = grdCC(1, idx + 1)
                Exit For
            End If
        Next

        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Unlike the other movement buttons, this does not check whether the last row is already
    ''' selected; it just reselects it.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If grdCC.Rows.Count < 1 Then
            Return
        End If

        Dim idx As Integer = grdCC.Rows.Count - 1

        grdCC.Rows(idx).Selected = True
        grdCC.CurrentCell = grdCC(1, idx)

        subVerificarEstado()
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Close()
    End Sub

    ''' <summary>
    ''' Button 2 first runs pfrCC_MoverCtasZonaFront2 and reloads, aborting on False. Both buttons
    ''' then create subaccounts 401.39–401.41 under IdCta401 and 402.05 under IdCta402 for each
    ''' parent id above 0. Last, the flags are requeried so that button visibility reflects the new
    ''' catalog.
    ''' </summary>
    Private Sub cmdZonaFront1_Click(sender As Object, e As EventArgs) Handles cmdZonaFront2.Click, cmdZonaFront1.Click

        If cmdZonaFront2.Name = sender.Name Then
            If pfrCC_MoverCtasZonaFront2() = False Then Exit Sub
            subCargarDatos()
        End If

        If IdCta401 = 0 And IdCta402 = 0 Then Exit Sub

        If IdCta401 > 0 Then

            Call pfrCC_CreaSubCuenta("Ventas y/o servicios gravados realizados en zona fronteriza norte",
                              IdCta401, "401.39", True, False)
            Call pfrCC_CreaSubCuenta("Ventas y/o servicios gravados realizados en zona fronteriza de contado",
                              IdCta401, "401.40", True, False)
            Call pfrCC_CreaSubCuenta("Ventas y/o servicios gravados realizados en zona fronteriza norte a crédito",
                              IdCta401, "401.41", True, False)
        End If

        If IdCta402 > 0 Then
            ' ChrW(160) puts a non-breaking space before "norte" in this account name, unlike the
            ' plain spaces in the 401 names.
            Call pfrCC_CreaSubCuenta("Devoluciones, descuentos o bonificaciones sobre ventas y/o servicios en zona fronteriza" & ChrW(160) & "norte",
                          IdCta402, "402.05", True, False)
        End If

        subCargarDatos()

        Dim boCambio, BoCodAgrup40 As Boolean
        Call pfrCC_CambiarCodAgrupCtasZonaFront(boCambio)
        Call pfrCC_CuentasZonaFront2(BoCodAgrup40, IdCta401, IdCta402)
        ' After adding, button 1 follows BoCodAgrup40 alone. At load, button 1 also needs a
        ' parent id. Button 2 follows the renumber flag in both places.
        cmdZonaFront1.Visible = BoCodAgrup40
        cmdZonaFront2.Visible = boCambio

    End Sub

    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtSelect.ValueChanged
        If boEnProceso Then
            Exit Sub
        End If

        subCargarDatos()
    End Sub

    ''' <summary>
    ''' Runs a reload requested through subActualiza while the form was in the background.
    ''' </summary>
    Private Sub frmCC_List_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        If boPendiente Then
            subCargarDatos()
        End If
    End Sub

    Private Sub frm_Close(sender As Object, e As EventArgs) Handles MyBase.Closing
        frmAP_Menu.tsmi_CC_List.Checked = False
    End Sub

    ''' <summary>
    ''' Also attached to the grid and both selector controls, because under Mono an MDI child that
    ''' is activated again gets focus only on its controls. subCargarDatos clears boPendiente first,
    ''' so one request causes one reload.
    ''' </summary>
    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles MyBase.GotFocus, grdCC.GotFocus, cbSelect.GotFocus, dtSelect.GotFocus
        If boPendiente Then
            subCargarDatos()
        End If
    End Sub

    ''' <summary>
    ''' The order matters here. boEnProceso is raised before the selectors are set so that their
    ''' change events skip reloading. The zone-button flags are read before the data is loaded.
    ''' </summary>
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim BoCodAgrup40, boRenumerar As Boolean
        boCerrarForm = False

        boEnProceso = True

        ' Defaults to the first day of the previous month; DateSerial rolls month 0 back, so in
        ' January this gives December 1 of the prior year.
        dtSelect.Value = DateSerial(Now.Year, Now.Month - 1, 1)
        ' Requires at least one item in cbSelect; item 0 maps to the unfiltered list in
        ' subCargarDatos.
        cbSelect.SelectedItem = cbSelect.Items(0)

        Call pfrCC_CambiarCodAgrupCtasZonaFront(boRenumerar)
        Call pfrCC_CuentasZonaFront2(BoCodAgrup40, IdCta401, IdCta402)

        cmdZonaFront1.Visible = BoCodAgrup40 And (IdCta401 > 0 Or IdCta402 > 0)
        cmdZonaFront2.Visible = boRenumerar

        ' True means the load failed; closing is left to frm_VisibleChanged, which checks
        ' boCerrarForm.
        If subCargarDatos() = True Then
            boCerrarForm = True
            Return
        End If

        frmAP_Menu.tsmi_CC_List.Checked = True

        Dim iAlto As Long = frmAP_Menu.Height
        Dim iAncho As Long = frmAP_Menu.Width

        ' Sizes the child to 80% of the menu window, docked top-left; a 1000-pixel-high menu gives
        ' an 800-pixel form.
        Height = iAlto * 0.8
        Width = iAncho * 0.8
        Top = 0
        Left = 0

        boEnProceso = False

    End Sub

    ''' <summary>
    ''' Fills Panel2 with the grid, using grdCC.Left as the margin on both sides and at the bottom.
    ''' With Panel2 1000 wide and Left 10, the grid is 980 wide.
    ''' </summary>
    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        grdCC.Width = Panel2.Width - (grdCC.Left * 2)
        grdCC.Height = Panel2.Height - grdCC.Top - grdCC.Left
    End Sub

    ''' <summary>
    ''' Close is done here rather than in Load when the first load failed; otherwise the grid is
    ''' fitted once on showing.
    ''' </summary>
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then
            Close()
            Exit Sub
        End If
        Call frm_Resize(sender, e)
    End Sub

    ''' <summary>
    ''' Opens frmCC_Consulta through its default instance as an MDI child of frmAP_Menu, or brings
    ''' it forward if already open. It then positions it on the account in the IdCta column. Ids of
    ''' 0 or less are ignored.
    ''' </summary>
    Private Sub grdCC_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdCC.CellDoubleClick
        If grdCC.CurrentCell Is Nothing Then
            Return
        End If

        If grdCC.Rows.Count <= 0 Then
            Return
        End If

        Dim _Id As Long = CLng(grdCC.Rows.Item(grdCC.CurrentRow.Index).Cells("IdCta").Value)

        If _Id <= 0 Then
            Return
        End If

        If Application.OpenForms().OfType(Of Form).Contains(frmCC_Consulta) Then
            frmCC_Consulta.Select()
        Else
            frmCC_Consulta.MdiParent = frmAP_Menu
            frmCC_Consulta.Show()
        End If

        frmCC_Consulta.subSelecciona(_Id)
    End Sub

    Private Sub grdCC_SelectionChanged(sender As Object, e As EventArgs) Handles grdCC.SelectionChanged
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Returns True on failure and False on success. The filter text depends on cbSelect's index: 0
    ''' is no filter, odd indexes 1–5 add "not exported", 2–5 limit the level, 6 filters by creation
    ''' date from dtSelect, 7–10 by special account code and 11 by income type.
    ''' </summary>
    Private Function subCargarDatos() As Boolean
        On Error GoTo ErrCargarDatos

        Dim dsCC As New DataSet()
        Dim _cSQL As String
        Dim CmdMsg As String

        boPendiente = False

        If cbSelect.SelectedIndex = 0 Then
            _cSQL = ""
        ElseIf cbSelect.SelectedIndex = 1 Then
            _cSQL = "Catalogo_Cuentas.Exportado = 0"
        ElseIf cbSelect.SelectedIndex = 2 Then
            _cSQL = "Catalogo_Cuentas.Nivel = 1"
        ElseIf cbSelect.SelectedIndex = 3 Then
            _cSQL = "Catalogo_Cuentas.Nivel = 1 AND Catalogo_Cuentas.Exportado = 0"
        ElseIf cbSelect.SelectedIndex = 4 Then
            _cSQL = "(Catalogo_Cuentas.Nivel = 1 OR Catalogo_Cuentas.Nivel = 2)"
        ElseIf cbSelect.SelectedIndex = 5 Then
            _cSQL = "(Catalogo_Cuentas.Nivel = 1 OR Catalogo_Cuentas.Nivel = 2) AND Catalogo_Cuentas.Exportado = 0"
        ElseIf cbSelect.SelectedIndex = 6 Then
            _cSQL = "Catalogo_Cuentas.F_Alta >= " + pffFecha_Busq(dtSelect.Value, False)
        ElseIf cbSelect.SelectedIndex = 7 Then
            _cSQL = "Catalogo_Cuentas.CtaEspecial = 'CL.A'"
        ElseIf cbSelect.SelectedIndex = 8 Then
            _cSQL = "Catalogo_Cuentas.CtaEspecial = 'PV.A'"
        ElseIf cbSelect.SelectedIndex = 9 Then
            _cSQL = "Catalogo_Cuentas.CtaEspecial = 'BAN.A'"
        ElseIf cbSelect.SelectedIndex = 10 Then
            _cSQL = "Catalogo_Cuentas.CtaEspecial = 'CAJ.A'"
        ElseIf cbSelect.SelectedIndex = 11 Then
            _cSQL = "Catalogo_Cuentas.TipoCuenta = 'Ing'"
        Else
            ' Any other index resets the selector to item 0 and loads unfiltered.
            If cbSelect.Items.Count > 0 Then
                cbSelect.SelectedItem = cbSelect.Items(0)
            End If

            _cSQL = ""
        End If

        ' The date picker is shown only for option 6, the only filter that reads its value.
        dtSelect.Visible = (cbSelect.SelectedIndex = 6)

        CmdMsg = ""
        ' pfrCC_List_DataSet also signals failure with True; the grid is then left as it was.
        If pfrCC_List_DataSet(dsCC, _cSQL) Then
            Return True
        End If

        ' Stored before binding so that subVerificarEstado sees the new count when it runs below.
        iCantCtas = dsCC.Tables("Catalogo_Cuentas").Rows.Count

        grdCC.DataSource = dsCC.Tables("Catalogo_Cuentas")
        grdCC.DefaultCellStyle.NullValue = "-"
        grdCC.AllowUserToAddRows = False
        grdCC.AllowUserToDeleteRows = False
        grdCC.AllowUserToOrderColumns = True
        grdCC.ReadOnly = True
        grdCC.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdCC.MultiSelect = False
        grdCC.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdCC.AllowUserToResizeColumns = True
        grdCC.AllowUserToResizeRows = False

        grdCC.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdCC.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdCC.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        grdCC.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdCC.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

        ' Columns are configured by name, so the order the query returns does not matter; columns
        ' not listed here keep their defaults.
        For iCol As Integer = 0 To grdCC.ColumnCount - 1

            Select Case grdCC.Columns(iCol).Name

                Case "IdCta"
                    grdCC.Columns(iCol).Visible = False

                Case "NumCta"
                    grdCC.Columns(iCol).Width = 120
                    grdCC.Columns(iCol).HeaderText = "Número de Cuenta"
                    grdCC.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "NomCta"
                    grdCC.Columns(iCol).Width = 250
                    grdCC.Columns(iCol).HeaderText = "Nombre de Cuenta"

                Case "TipoCuenta"
                    grdCC.Columns(iCol).Width = 120
                    grdCC.Columns(iCol).HeaderText = "Tipo de Cuenta"

                Case "Nivel"
                    grdCC.Columns(iCol).Width = 70
                    grdCC.Columns(iCol).HeaderText = "Nivel"
                    grdCC.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "Acredora"
                    grdCC.Columns(iCol).Width = 70
                    grdCC.Columns(iCol).HeaderText = "Acreedora"

                Case "SubCtaDe"
                    grdCC.Columns(iCol).Width = 120
                    grdCC.Columns(iCol).HeaderText = "Subcuenta de"
                    grdCC.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "CodAgrup"
                    grdCC.Columns(iCol).Width = 110
                    grdCC.Columns(iCol).HeaderText = "Código agrupador SAT"
                    grdCC.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "NombreCuenta"
                    grdCC.Columns(iCol).Width = 180
                    grdCC.Columns(iCol).HeaderText = "Nombre de la Cuenta (SAT)"

                Case "F_Alta"
                    grdCC.Columns(iCol).Width = 90
                    grdCC.Columns(iCol).HeaderText = "Fecha Alta"
                    grdCC.Columns(iCol).DefaultCellStyle.Format = "dd-MMM-yyyy"
                    grdCC.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            End Select
        Next

        grdCC.Select()

        subVerificarEstado()

        Return False

' Reached from any runtime error in the load; returning True makes frm_Load mark the form for
' closing.
ErrCargarDatos:
        MsgBox("Error al cargar los datos del Catálogo de cuentas" +
               vbNewLine + "Error # " + Err.Number.ToString() + "; " + Err.Description,
               MsgBoxStyle.Critical, MyBase.Text)
        Return True

    End Function

    ''' <summary>
    ''' On Error Resume Next covers an empty grid: CurrentRow is Nothing, _Indice stays 0 and
    ''' iCantCtas - 1 is -1, so all four buttons are disabled. With 5 rows and row 4 current, only
    ''' Primero and Anterior are enabled.
    ''' </summary>
    Private Sub subVerificarEstado()
        On Error Resume Next

        Dim _Indice As Integer

        _Indice = grdCC.CurrentRow.Index
        cmdMov_Primero.Enabled = (_Indice > 0)
        cmdMov_Anterior.Enabled = (_Indice > 0)
        cmdMov_Siguiente.Enabled = (_Indice < iCantCtas - 1)
        cmdMov_Ultimo.Enabled = (_Indice < iCantCtas - 1)

    End Sub

    ''' <summary>
    ''' ReleaseComObject throws for an object that is not a COM wrapper; the Catch absorbs that.
    ''' </summary>
    Private Sub releaseobject(ByVal obj As Object)
        Try
            Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Asks twice, with No as the default each time. Deletion is refused while
    ''' pfrPolMovCC_VerifExist reports policy movements, and _Mensaje supplies its details. After
    ''' deleting, pfaActualiza is called with "Cuenta" and this form's name, and the list reloads.
    ''' </summary>
    Private Sub cmdCC_Elim_Click(sender As Object, e As EventArgs) Handles cmdCC_Elim.Click
        Dim msg As String
        msg = "¿ Deseas eliminar el Catálogo de Cuentas ?" + vbNewLine +
              "Todas las cuentas será borradas"
        If MsgBox(msg, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2,
                  Text) <> MsgBoxResult.Yes Then Return

        '=== Verifica si hay pólizas capturadas.
        Dim _Mensaje As String
        _Mensaje = ""

        If pfrPolMovCC_VerifExist(-1, _Mensaje) Then
            MsgBox("No es posible eliminar el Catálogo de Cuentas debido a que existen movimientos de Pólizas" + vbNewLine +
                    _Mensaje,
                    MsgBoxStyle.Critical, Text)
            Exit Sub
        End If

        '=== Verifica confirmación así realmente quiere borrar todo el catálogo de cuentas.
        msg = "¿ Estas seguro de borrar todos los datos del Catálogo de Cuentas ?" + vbNewLine +
              "Si no se tiene un respaldo no será posible recuperar la información actual"
        If MsgBox(msg, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2,
                  Text) <> MsgBoxResult.Yes Then Return

        Call pfrCC_Cuentas_Eliminar()

        pfaActualiza("Cuenta", Me.Name)
        subCargarDatos()

    End Sub

    ''' <summary>
    ''' Called from outside to request a refresh; it only sets the flag, and the reload runs on the
    ''' next Activated or GotFocus.
    ''' </summary>
    Sub subActualiza()
        boPendiente = True
    End Sub

End Class

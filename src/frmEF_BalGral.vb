' Builds and shows a balance sheet for one month of the year in AP_Ejercicio in grid grdEF. Assets
' go in the left column pair, and liabilities and capital go in the right pair on the same rows.
' subCargarDatos does all the loading: it checks or recalculates balances, syncs the month between
' the date picker and the combo, reads the account datasets and walks each account type, writing
' rows through subCreaRenglon. subCreaRenglon appends left-side rows and places right-side rows at
' the iLineaPasivo cursor. Change handlers ignore events while boEnProceso is True, and
' subActualiza only flags boPendiente, so the reload waits until the form, grid or a selector next
' gets focus.
Option Explicit On

Public Class frmEF_BalGral
    ''' <summary>
    ''' Set when the initial load fails; frm_VisibleChanged then closes the form instead of sizing
    ''' the grid.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Starts True so selector change events raised before frm_Load finishes are ignored.
    ''' subCargarDatos sets it True while it rewrites the selectors and grid, and False when it
    ''' finishes or fails.
    ''' </summary>
    Private boEnProceso As Boolean = True
    ''' <summary>
    ''' Month number shown by the date picker and the month actually loaded; it is compared with the
    ''' picker's month so that only a real month change triggers a reload.
    ''' </summary>
    Private iPeriodo As Integer = 0
    ''' <summary>
    ''' Set by subActualiza and cleared at the start of a reload; the focus and selection handlers
    ''' reload while it is True.
    ''' </summary>
    Private boPendiente As Boolean = False
    ''' <summary>
    ''' Row index where subCreaRenglon writes the next liabilities or capital row. It only moves
    ''' forward, so the right-hand column fills independently of the asset rows appended on the
    ''' left.
    ''' </summary>
    Private iLineaPasivo As Integer = 0

    ''' <summary>
    ''' True when the combo box is the active period selector, False when the date picker is; it is
    ''' read from and saved to the "EF_BalGral" setting.
    ''' </summary>
    Private boCB_Periodo As Boolean = False
    ''' <summary>
    ''' Period value currently chosen in cbPeriodo, kept in step with iPeriodo by subCargarDatos.
    ''' </summary>
    Private iCB_Periodo As Integer = 0

    Private Sub cb_GotFocus(sender As Object, e As System.EventArgs) Handles cbPeriodo.GotFocus
        ' Passes False, so the pending reload keeps the current period and the selector in use.
        If boPendiente Then Call subCargarDatos(False)
        Dim cb As System.Windows.Forms.ComboBox = sender
        ' The caption label's name comes from the combo's name: "cbPeriodo" gives "lbPeriodo". A
        ' trailing 1 or 2 is dropped, so "cbPeriodo2" also maps to "lbPeriodo".
        Dim sNomLabel As String = "lb" & Mid(cb.Name, 3)
        If Mid(sNomLabel, sNomLabel.Length) = "1" Or Mid(sNomLabel, sNomLabel.Length) = "2" Then
            sNomLabel = Mid(sNomLabel, 1, sNomLabel.Length - 1)
        End If
        ' The label is looked up by name in the combo's own parent, so it must sit in the same
        ' container.
        Dim lb As System.Windows.Forms.Label = cb.Parent.Controls(sNomLabel)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Makes Enter act like Tab: Enter moves to the next control in tab order and Shift+Enter to
    ''' the previous one. Marking the key handled and suppressed stops the combo from also
    ''' processing it.
    ''' </summary>
    Private Sub cb_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cbPeriodo.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim backward As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso ((e.Modifiers = Keys.Shift))
            ' Focus only moves when the active control is a combo box, because the assignment
            ' below needs that type.
            If Me.ActiveControl.GetType Is GetType(System.Windows.Forms.ComboBox) Then
                Dim ctCntrl As System.Windows.Forms.ComboBox = Me.ActiveControl
                Me.SelectNextControl(ctCntrl, (Not backward), True, True, True)
            End If
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cb_GotFocus with the same label-name rule but passes "Neg", so the label returns to
    ''' its unfocused look.
    ''' </summary>
    Private Sub cb_LostFocus(sender As Object, e As System.EventArgs) Handles cbPeriodo.LostFocus
        Dim cb As System.Windows.Forms.ComboBox = sender
        Dim sNomLabel As String = "lb" & Mid(cb.Name, 3)
        If Mid(sNomLabel, sNomLabel.Length) = "1" Or Mid(sNomLabel, sNomLabel.Length) = "2" Then
            sNomLabel = Mid(sNomLabel, 1, sNomLabel.Length - 1)
        End If
        Dim lb As System.Windows.Forms.Label = cb.Parent.Controls(sNomLabel)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Reloads when the user picks a different period in the combo; events raised while
    ''' subCargarDatos fills or sets the combo are ignored through boEnProceso.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbPeriodo.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        Dim combo As System.Windows.Forms.ComboBox = sender
        If combo.Items.Count < 0 Then Exit Sub
        If combo.SelectedIndex < 0 Then Exit Sub
        Dim iSelec As Integer = combo.SelectedIndex
        If iSelec < 0 Then Exit Sub
        If combo.Name = cbPeriodo.Name Then
            ' Comparing with the stored value skips the reload when the same period is selected
            ' again, e.g. choosing 4 while iCB_Periodo is already 4.
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = cbPeriodo.SelectedValue
                Call subCargarDatos(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches between combo and date picker. A reload is needed only when the two disagree,
    ''' because subCargarDatos takes the month from the newly active selector. With the picker on 5
    ''' and the combo on 3, switching to the combo reloads month 3 and moves the picker to its first
    ''' day.
    ''' </summary>
    Private Sub cmdCambioFecha_Click(sender As Object, e As System.EventArgs) Handles cmdCambioFecha.Click
        boCB_Periodo = Not boCB_Periodo
        If iPeriodo <> iCB_Periodo Then Call subCargarDatos(False)
        ' Applies the new visibility of the two selectors and refreshes the navigation buttons.
        Call subVerificarEstado()
    End Sub

    Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
        ' The export subtitle is the period label plus the text of whichever selector is currently
        ' active.
        Dim sFecha As String = lbPeriodo.Text & " " & (If(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text))
        Call pfcEX_Excel({Me.Text, sFecha}, grdEF, New String() {}, 0, "", False, True, False)
    End Sub

    ''' <summary>
    ''' Each of the four navigation buttons moves the current cell within the same column. Each one
    ''' exits on an empty grid or when already at the boundary, then refreshes which buttons are
    ''' enabled.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As System.EventArgs) Handles cmdMov_Anterior.Click
        If grdEF.Rows.Count < 1 Then Exit Sub
        Dim iColCta As Integer = grdEF.CurrentCell.ColumnIndex
        Dim iLin As Integer = grdEF.CurrentCell.RowIndex
        If iLin = 0 Then Exit Sub
        iLin = iLin - 1
        grdEF.CurrentCell = grdEF(iColCta, iLin)
        Call subVerificarEstado()
    End Sub

    Private Sub cmdMov_Primero_Click(sender As Object, e As System.EventArgs) Handles cmdMov_Primero.Click
        If grdEF.Rows.Count < 1 Then Exit Sub
        Dim iColCta As Integer = grdEF.CurrentCell.ColumnIndex
        Dim iLin As Integer = grdEF.CurrentCell.RowIndex
        If iLin = 0 Then Exit Sub
        grdEF.CurrentCell = grdEF(iColCta, 0)
        Call subVerificarEstado()
    End Sub

    Private Sub cmdMov_Siguiente_Click(sender As Object, e As System.EventArgs) Handles cmdMov_Siguiente.Click
        If grdEF.Rows.Count < 1 Then Exit Sub
        Dim iColCta As Integer = grdEF.CurrentCell.ColumnIndex
        Dim iLin As Integer = grdEF.CurrentCell.RowIndex
        If iLin = grdEF.Rows.Count - 1 Then Exit Sub
        iLin = iLin + 1
        grdEF.CurrentCell = grdEF(iColCta, iLin)
        Call subVerificarEstado()
    End Sub

    Private Sub cmdMov_Ultimo_Click(sender As Object, e As System.EventArgs) Handles cmdMov_Ultimo.Click
        If grdEF.Rows.Count < 1 Then Exit Sub
        Dim iColCta As Integer = grdEF.CurrentCell.ColumnIndex
        Dim iLin As Integer = grdEF.CurrentCell.RowIndex
        If iLin = grdEF.Rows.Count - 1 Then Exit Sub
        iLin = grdEF.Rows.Count - 1
        grdEF.CurrentCell = grdEF(iColCta, iLin)
        Call subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Rebuilds the statement for the period of the currently active selector.
    ''' </summary>
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        Call subCargarDatos(False)
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same as cb_GotFocus for the date picker, except the label name ("dtPeriodo" gives
    ''' "lbPeriodo") is used without removing a trailing digit.
    ''' </summary>
    Private Sub dtPeriodo_GotFocus(sender As Object, e As System.EventArgs) Handles dtPeriodo.GotFocus
        If boPendiente Then Call subCargarDatos(False)
        Dim dt As System.Windows.Forms.DateTimePicker = sender
        Dim sNomLabel As String = "lb" & Mid(dt.Name, 3)
        Dim lb As System.Windows.Forms.Label = dt.Parent.Controls(sNomLabel)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Enter and Shift+Enter move focus forward or backward, as in cb_KeyDown; the cast assumes the
    ''' picker itself is the active control.
    ''' </summary>
    Private Sub dtPeriodo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dtPeriodo.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim backward As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso ((e.Modifiers = Keys.Shift))
            Me.SelectNextControl(CType(Me.ActiveControl, System.Windows.Forms.DateTimePicker), (Not backward), True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub dtPeriodo_LostFocus(sender As Object, e As System.EventArgs) Handles dtPeriodo.LostFocus
        Dim dt As System.Windows.Forms.DateTimePicker = sender
        Dim sNomLabel As String = "lb" & Mid(dt.Name, 3)
        Dim lb As System.Windows.Forms.Label = dt.Parent.Controls(sNomLabel)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Reloads only when the month changes. Moving from 3 May to 20 May keeps iPeriodo at 5 and
    ''' does nothing, while moving to 1 June sets it to 6 and reloads. The handler is skipped during
    ''' subCargarDatos, which sets the picker's value itself.
    ''' </summary>
    Private Sub dtSelect_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.ValueChanged
        If boEnProceso Then Exit Sub
        If dtPeriodo.Value.Month = iPeriodo Then Exit Sub
        iPeriodo = dtPeriodo.Value.Month
        Call subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Unchecks this statement's menu entry and saves the selector mode as "S" (combo) or "N" (date
    ''' picker), which subCargarDatos reads back on the next first load.
    ''' </summary>
    Private Sub frm_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_EF_BalGral.Checked = False
        Call pfrEM_Config_Guardar("EF_BalGral", (If(boCB_Periodo, "S", "N")))
    End Sub

    ''' <summary>
    ''' The form, grid and selector focus handlers all apply a pending refresh requested through
    ''' subActualiza.
    ''' </summary>
    Private Sub frm_GotFocus(sender As Object, e As System.EventArgs) Handles Me.GotFocus
        If boPendiente Then Call subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Loads the data before anything else. A True result means failure, so the form is marked to
    ''' close and left unsized, with boEnProceso still True.
    ''' </summary>
    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '----------------------------------
        boEnProceso = True
        boCerrarForm = False
        If subCargarDatos(True) Then
            boCerrarForm = True
            Exit Sub
        End If
        '----------------------------------
        frmAP_Menu.tsmi_EF_BalGral.Checked = True
        ' The form is sized to 80% of the menu window and placed at the top-left corner.
        Dim iAlto As Long = frmAP_Menu.Height
        Dim iAncho As Long = frmAP_Menu.Width

        Me.Height = iAlto * 0.8
        Me.Width = iAncho * 0.8
        Me.Top = 0
        Me.Left = 0

        '----------------------------------
        boEnProceso = False
        '----------------------------------
    End Sub

    ''' <summary>
    ''' Stretches the grid to Panel2, using the grid's Left offset as the margin on both sides and
    ''' at the bottom.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        '----------------------------------
        grdEF.Width = Panel2.Width - grdEF.Left * 2
        '----------------------------------
        grdEF.Height = Panel2.Height - grdEF.Top - grdEF.Left
        '----------------------------------
    End Sub

    ''' <summary>
    ''' The close requested by a failed frm_Load happens here, once the form becomes visible;
    ''' otherwise the grid is sized to the panel.
    ''' </summary>
    Private Sub frm_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then
            Me.Close()
        Else
            Call frm_Resize(sender, e)
        End If
    End Sub

    Private Sub grdEF_GotFocus(sender As Object, e As System.EventArgs) Handles grdEF.GotFocus
        If boPendiente Then Call subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' A pending refresh is applied before the buttons are updated, so the buttons reflect the
    ''' rebuilt grid.
    ''' </summary>
    Private Sub grdEF_SelectionChanged(sender As Object, e As System.EventArgs) Handles grdEF.SelectionChanged
        '-----------------------------------
        If boPendiente Then Call subCargarDatos(False)
        '-----------------------------------
        Call subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole statement for iPeriodo and returns True on any failure, False on success.
    ''' With boInicio True it first sets up both selectors for the year and reads the saved selector
    ''' mode. Every call then syncs the selectors, generates the period movements, and writes asset,
    ''' liability and capital rows, the profit line and the grand totals.
    ''' </summary>
    Private Function subCargarDatos(ByVal boInicio As Boolean) As Boolean
        ' Any runtime error jumps to Err_Form, which shows the error number and description and
        ' returns True.
        On Error GoTo Err_Form
        '--------------------------------------------------
        If AP_Cierre_Ejercicio = False Then
            If AP_MesRecalculo >= 1 OrElse pfrPol_VerifSaldos(False) Then
                '----------------------------------------------------------------------
                If pfrPol_RecalcSaldos(CInt(AP_MesRecalculo)) Then Return True
                '----------------------------------------------------------------------
                If pfrPol_VerifSaldos(True) Then
                    Call pfrCC_Afectables(True, Me.Name)
                    Return True
                End If
            End If
        End If
        '----------------------------------------------------------------------
        boPendiente = False
        boEnProceso = True
        Dim dsMovs As System.Data.DataSet
        Dim dsCta As System.Data.DataSet
        Dim dsTipoCta As System.Data.DataSet
        Dim iEjercicio As Integer
        Dim dAcumulado1 As Double
        Dim dAcumulado2 As Double
        Dim dAcumulado3 As Double
        Dim fecha As Date
        ' First-load setup: the date picker is limited to 1 January through 31 December of
        ' AP_Ejercicio.
        If boInicio Then
            iEjercicio = AP_Ejercicio
            '-----------------------------------
            dtPeriodo.MinDate = DateSerial(iEjercicio, 1, 1)
            dtPeriodo.MaxDate = DateSerial(iEjercicio, 12, 31)
            '-----------------------------------
            Call pfrEM_Periodo()
            '-----------------------------------
            iPeriodo = AP_Ejercicio_Periodo
            '-----------------------------------
            fecha = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)
            ' DateSerial rolls a month of 0 back to December of the previous year, so a period of
            ' 0 would fall before MinDate and is clamped to 1 January.
            If fecha < dtPeriodo.MinDate Then fecha = dtPeriodo.MinDate
            '-----------------------------------
            dtPeriodo.Value = fecha
            '-----------------------------------
            Call pfaCB_Periodo(cbPeriodo, iEjercicio, 3)
            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo
            '-----------------------------------
            boCB_Periodo = (pfrEM_Config("EF_BalGral") <> "N")
        End If
        '-----------------------------------
        If boCB_Periodo Then
            iPeriodo = iCB_Periodo
            dtPeriodo.Value = New System.DateTime(AP_Ejercicio, iPeriodo, 1)
        Else
            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo
        End If
        '-----------------------------------
        Call pfrEF_GeneraMovPeriodo(iPeriodo)
        '-----------------------------------
        dsMovs = New DataSet
        dsCta = New DataSet
        dsTipoCta = New DataSet
        '-----------------------------------
        If pfrCC_DataSet3(dsCta, "") Then boEnProceso = False : Return True
        If pfrCC_TipoCtaDiff_DataSet(dsTipoCta, "") Then boEnProceso = False : Return True
        '-----------------------------------
        grdEF.DefaultCellStyle.NullValue = ""
        grdEF.AllowUserToAddRows = False
        grdEF.AllowUserToDeleteRows = False
        grdEF.AllowUserToOrderColumns = True
        grdEF.ReadOnly = True
        grdEF.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdEF.MultiSelect = False
        grdEF.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdEF.AllowUserToResizeColumns = True
        grdEF.AllowUserToResizeRows = False
        grdEF.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdEF.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEF.RowHeadersDefaultCellStyle.Font = New Font(grdEF.Font, FontStyle.Bold)
        grdEF.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEF.RowsDefaultCellStyle.BackColor = Color.White
        grdEF.AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.None
        '--------------------------------------------------
        grdEF.Columns(colAcum1.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        grdEF.Columns(colAcum2.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        grdEF.RowHeadersVisible = False
        ' All rows are cleared, so both columns are rebuilt from the first row.
        Call grdEF.Rows.Clear()
        '--------------------------------------------------
        dAcumulado1 = 0
        dAcumulado2 = 0
        dAcumulado3 = 0
        iLineaPasivo = 0
        '--------------------------------------------------
        For iTipoCuenta As Integer = 1 To 3
            Dim sTipoCuenta As String = Choose(iTipoCuenta, "Act", "Pas", "Cap")
            Dim sNomRenglon As String = Choose(iTipoCuenta, "ACTIVO", "PASIVO", "CAPITAL")
            ' Capital gets no heading yet: two rows are skipped as a gap, and the heading is
            ' written only once top-level capital accounts are found.
            If iTipoCuenta = 3 Then
                iLineaPasivo += 2
            Else
                Call subCreaRenglon(sNomRenglon, 0, 4, iTipoCuenta = 1)
            End If
            '--------------------------------------------------
            If pfrEF_DataSet(dsMovs, iPeriodo, "TipoCuenta = '" & sTipoCuenta & "'") Then boEnProceso = False : Return True
            '---------------------------------------------------------------------------------
            Dim sFiltro As String = "TipoCuenta = '" & sTipoCuenta & "'"
            '----------------------------------------------------
            Dim drOtras() As DataRow = dsTipoCta.Tables("Catalogo_Saldo").Select(sFiltro)
            sFiltro = "IdSubCtaDe = 0"
            Dim drMayor() As DataRow = dsMovs.Tables("Catalogo_Saldo").Select(sFiltro)
            '---------------------------------------------------------------------------------
            Dim sNomCta As String = sNomRenglon
            Dim dAcumulado As Double = 0
            Dim boConMovs As Boolean = True
            Dim dAcumulado4 As Double = 0
            ' With no top-level accounts in the movements, the catalog's top-level account of this
            ' type supplies the heading name. Assets and liabilities show it as a heading (code 1)
            ' when "Otras" rows follow, or as a heading with a zero amount (code -1) otherwise.
            ' Capital shows nothing and gives back its two-row gap.
            If drMayor Is Nothing OrElse drMayor.Length < 1 Then
                sFiltro = sFiltro & " AND TipoCuenta = '" & sTipoCuenta & "'"
                drMayor = dsCta.Tables("Catalogo_Cuentas").Select(sFiltro)
                If drMayor Is Nothing OrElse drMayor.Length < 1 Then
                    sNomCta = sNomCta
                Else
                    sNomCta = drMayor(0).Item("NomCta")
                End If
                sNomRenglon = sNomCta
                If iTipoCuenta < 3 Then
                    boConMovs = Not (drOtras Is Nothing OrElse drOtras.Length < 1)
                    Call subCreaRenglon(sNomCta, 0, IIf(boConMovs, 1, -1), iTipoCuenta = 1)
                Else
                    boConMovs = False
                    iLineaPasivo -= 2
                End If
            Else
                If iTipoCuenta = 3 Then
                    Call subCreaRenglon(sNomRenglon, 0, 4, iTipoCuenta = 1)
                End If
                ' Walks three levels: each top-level account, its subaccounts, and their
                ' subaccounts. Each subaccount gets a heading row, its detail rows, and a "Total
                ' de" subtotal (code 2) that sums the detail balances.
                For i As Integer = 0 To drMayor.Length - 1
                    dAcumulado = 0
                    sNomCta = drMayor(i).Item("NomCta")
                    sFiltro = "IdSubCtaDe = " & drMayor(i).Item("IdCta")
                    Dim drSubCtas() As DataRow = dsMovs.Tables("Catalogo_Saldo").Select(sFiltro)
                    Dim dSaldoFinal As Double = 0
                    For ii As Integer = 0 To drSubCtas.Length - 1
                        sNomCta = drSubCtas(ii).Item("NomCta")
                        sFiltro = "IdSubCtaDe = " & drSubCtas(ii).Item("IdCta")
                        Dim drSubSubCtas() As DataRow = dsMovs.Tables("Catalogo_Saldo").Select(sFiltro)
                        '-------------------------------------------------------------------------------------
                        Call subCreaRenglon(sNomCta, 0, 1, iTipoCuenta = 1)
                        '-------------------------------------------------------------------------------------
                        If drSubSubCtas Is Nothing OrElse drSubSubCtas.Length < 1 Then
                            dSaldoFinal = drSubCtas(ii).Item("Saldo_Final")
                            Call subCreaRenglon(sNomCta, dSaldoFinal, 5, iTipoCuenta = 1)
                            dAcumulado = dAcumulado + dSaldoFinal
                        End If
                        For iii As Integer = 0 To drSubSubCtas.Length - 1
                            sNomCta = drSubSubCtas(iii).Item("NomCta")
                            dSaldoFinal = drSubSubCtas(iii).Item("Saldo_Final")
                            ' Only the last child of a subaccount uses code 5, which pads and
                            ' underlines the amount above the subtotal; the rest are plain (code
                            ' 0).
                            Call subCreaRenglon(sNomCta, dSaldoFinal, IIf(iii < drSubSubCtas.Length - 1, 0, 5), iTipoCuenta = 1)
                            dAcumulado = dAcumulado + dSaldoFinal
                        Next
                        sNomCta = "Total de " & drSubCtas(ii).Item("NomCta")
                        Call subCreaRenglon(sNomCta, dAcumulado, 2, iTipoCuenta = 1)
                        ' A blank row follows each subtotal: it is appended on the asset side, and
                        ' skipped by advancing the cursor on the right side.
                        If iTipoCuenta = 1 Then
                            Call grdEF.Rows.Add()
                        Else
                            iLineaPasivo += 1
                        End If
                        ' dAcumulado4 totals every subtotal and "Otras" amount for this type;
                        ' dAcumulado is reset for the next subaccount.
                        dAcumulado4 = dAcumulado4 + dAcumulado
                        dAcumulado = 0
                    Next
                Next
            End If
            ' Each "Otras" account is shown only if it has a row in dsMovs for this period.
            ' Liability and capital balances are negated before being shown and added to the
            ' total.
            If Not IsNothing(drOtras) AndAlso drOtras.Length >= 1 Then
                '-----------------------------------------------------------------------------
                Call subCreaRenglon("Otras", 0, 1, iTipoCuenta = 1)
                For i As Integer = 0 To drOtras.Length - 1
                    sFiltro = "IdCta = " & drOtras(i).Item("IdCta")
                    '--------------------------------------------------------------------
                    Dim drSaldoOtra() As DataRow = dsMovs.Tables("Catalogo_Saldo").Select(sFiltro)
                    '--------------------------------------------------------------------
                    If Not IsNothing(drSaldoOtra) AndAlso drSaldoOtra.Length >= 1 Then
                        '--------------------------------------------------------------------------------------
                        sNomCta = drSaldoOtra(0).Item("NomCta")
                        dAcumulado = drSaldoOtra(0).Item("Saldo_Final")
                        If iTipoCuenta = 2 Or iTipoCuenta = 3 Then dAcumulado = dAcumulado * -1
                        Call subCreaRenglon(sNomCta, dAcumulado, 0, iTipoCuenta = 1)
                        dAcumulado4 = dAcumulado4 + dAcumulado
                        '--------------------------------------------------------------------------------------
                    End If
                Next
            End If
            '------------------------------------------------------------------
            dAcumulado1 = dAcumulado1 + dAcumulado4
            If iTipoCuenta = 1 Then
                dAcumulado2 = dAcumulado2 + dAcumulado4
            Else
                dAcumulado3 = dAcumulado3 + dAcumulado4
            End If
            '------------------------------------------------------------------
            If iTipoCuenta <> 3 Or boConMovs Then Call subCreaRenglon("Total de " & sNomRenglon, dAcumulado1, 3, iTipoCuenta = 1)
            '------------------------------------------------------------------
            If iTipoCuenta = 3 Then
                ' One blank row separates the profit line from the capital rows above it.
                iLineaPasivo += 1
                dAcumulado = 0
                sNomCta = "Utilidad (Perdida) del Ejercicio"
                dAcumulado = dAcumulado2 - dAcumulado3
                Call subCreaRenglon(sNomCta, dAcumulado, -2, iTipoCuenta = 1)
                dAcumulado1 = dAcumulado1 + dAcumulado
                dAcumulado3 = dAcumulado3 + dAcumulado
                sNomCta = "SUMA EL " & sNomRenglon
                Call subCreaRenglon(sNomCta, dAcumulado1, 3, iTipoCuenta = 1)
            End If
            ' Reset so the next type's section total starts from zero.
            dAcumulado1 = 0
            '------------------------------------------------------------------
        Next
        ' Both grand totals go on the final grid row. The right-hand cursor moves two rows down;
        ' if the grid is shorter, it grows to reach the cursor, and if the asset side is longer,
        ' the cursor moves to the last row. Example: 30 rows with the cursor at 24 puts both
        ' totals on row 29, while 20 rows with the cursor at 24 grows the grid to 25 rows and uses
        ' row 24.
        iLineaPasivo += 2
        If grdEF.Rows.Count < iLineaPasivo Then
            For i As Integer = grdEF.Rows.Count To iLineaPasivo
                Call grdEF.Rows.Add()
            Next
        ElseIf grdEF.Rows.Count - 1 <> iLineaPasivo Then
            iLineaPasivo = grdEF.Rows.Count - 1
        End If
        ' Code 6 with boActivo True writes into the last row instead of appending one, so it must
        ' come after the row adjustment above.
        Call subCreaRenglon("SUMA ACTIVO", dAcumulado2, 6, True)
        Call subCreaRenglon("SUMA PASIVO Y CAPITAL", dAcumulado3, 6, False)
        Call subVerificarEstado()
        boEnProceso = False
        Return False
' Error exit: reports the failure and returns True so that frm_Load marks the form for closing.
Err_Form:
        Call MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, vbCritical, Me.Text)
        boEnProceso = False
        subCargarDatos = False
        Return True
Resume
    End Function

    ''' <summary>
    ''' Writes one statement row. boActivo picks the left columns and appends a new row, except for
    ''' code 6, which writes into the current last row. Otherwise the right columns are written at
    ''' iLineaPasivo, adding rows as needed, and the cursor advances by one. iTitulo selects the
    ''' style: 4 section title, 1 or -1 underlined heading, -2 profit line, 2 subtotal, 3 section
    ''' total, 5 last detail amount, 6 grand total, 0 plain detail.
    ''' </summary>
    Private Sub subCreaRenglon(ByVal sNomCta As String, ByVal dAcumulado As Double, ByVal iTitulo As Integer, ByVal boActivo As Boolean)
        '-----------------------------------------
        Dim iRen As Long = 0
        Dim sColCta As String
        Dim sColAcum As String
        '-----------------------------------------
        sColCta = colCta1.Name
        sColAcum = colAcum1.Name
        '-----------------------------------------
        If boActivo Then
            If iTitulo <> 6 Then Call grdEF.Rows.Add()
            iRen = grdEF.Rows.Count - 1
        Else
            sColCta = colCta2.Name
            sColAcum = colAcum2.Name
            '-----------------------------------------
            If iLineaPasivo > grdEF.Rows.Count - 1 Then
                For iRen = grdEF.Rows.Count To iLineaPasivo
                    Call grdEF.Rows.Add()
                Next
            End If
            iRen = iLineaPasivo
        End If
        '-----------------------------------------
        grdEF.Rows.Item(iRen).Cells(sColCta).Value = sNomCta
        '-----------------------------------------
        dAcumulado = Math.Round(dAcumulado, 4)
        If iTitulo = 1 Or iTitulo = -1 Or iTitulo = -2 Then
            grdEF.Rows.Item(iRen).Cells(sColCta).Style.Font = New Font(grdEF.Font, FontStyle.Bold Or FontStyle.Underline)
            If iTitulo = 1 Then
                grdEF.Rows.Item(iRen).Cells(sColAcum).Value = ""
            ElseIf iTitulo = -1 Then
                grdEF.Rows.Item(iRen).Cells(sColAcum).Value = pffNum(dAcumulado, "Miles2", 0)
            ElseIf iTitulo = -2 Then
                Dim sTemp = pffNum(dAcumulado, "Miles2", 0)
                ' The formatted amount is left-padded with spaces to 20 characters: a 9-character
                ' result gets 11 leading spaces.
                If sTemp.Length < 20 Then sTemp = StrDup(20 - sTemp.Length, " ") & sTemp
                grdEF.Rows.Item(iRen).Cells(sColAcum).Value = sTemp
                grdEF.Rows.Item(iRen).Cells(sColAcum).Style.Font = New Font(grdEF.Font, FontStyle.Underline)
            End If
        ElseIf iTitulo = 2 Then
            grdEF.Rows.Item(iRen).Cells(sColAcum).Value = pffNum(dAcumulado, "Miles2", 0) 'Renglon Total
            grdEF.Rows.Item(iRen).Cells(sColAcum).Style.Font = New Font(grdEF.Font, FontStyle.Bold)
            grdEF.Rows.Item(iRen).Cells(sColCta).Style.Font = New Font(grdEF.Font, FontStyle.Bold)
            grdEF.Rows.Item(iRen).Cells(sColAcum).Style.Alignment = DataGridViewContentAlignment.TopRight
            grdEF.Rows.Item(iRen).Cells(sColCta).Style.Alignment = DataGridViewContentAlignment.TopRight
        ElseIf iTitulo = 3 Then
            grdEF.Rows.Item(iRen).Cells(sColAcum).Value = pffNum(dAcumulado, "Miles2", 0) 'Renglon Total
            grdEF.Rows.Item(iRen).Cells(sColAcum).Style.Font = New Font(grdEF.Font.FontFamily, 9, FontStyle.Bold)
            grdEF.Rows.Item(iRen).Cells(sColCta).Style.Font = New Font(grdEF.Font.FontFamily, 9, FontStyle.Bold)
            grdEF.Rows.Item(iRen).Cells(sColAcum).Style.Alignment = DataGridViewContentAlignment.MiddleRight
            grdEF.Rows.Item(iRen).Cells(sColCta).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf iTitulo = 4 Then
            grdEF.Rows.Item(iRen).Cells(sColCta).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            grdEF.Rows.Item(iRen).Cells(sColCta).Style.Font = New System.Drawing.Font(grdEF.Font.FontFamily, 10, FontStyle.Bold)
        ElseIf iTitulo = 5 Then
            Dim sTemp = pffNum(dAcumulado, "Miles2", 0)
            If sTemp.Length < 20 Then sTemp = StrDup(20 - sTemp.Length, " ") & sTemp
            grdEF.Rows.Item(iRen).Cells(sColAcum).Value = sTemp
            grdEF.Rows.Item(iRen).Cells(sColAcum).Style.Font = New Font(grdEF.Font, FontStyle.Underline)
        ElseIf iTitulo = 6 Then
            grdEF.Rows.Item(iRen).Cells(sColAcum).Value = pffNum(dAcumulado, "Miles2", 0) 'Renglon Total
            grdEF.Rows.Item(iRen).Cells(sColAcum).Style.Font = New Font(grdEF.Font.FontFamily, 10, FontStyle.Bold)
            grdEF.Rows.Item(iRen).Cells(sColCta).Style.Font = New Font(grdEF.Font.FontFamily, 10, FontStyle.Bold)
            grdEF.Rows.Item(iRen).Cells(sColAcum).Style.Alignment = DataGridViewContentAlignment.MiddleRight
            grdEF.Rows.Item(iRen).Cells(sColCta).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Else
            grdEF.Rows.Item(iRen).Cells(sColAcum).Value = pffNum(dAcumulado, "Miles2", 0)
            If iTitulo > 1 Then
                grdEF.Rows.Item(iRen).Cells(sColAcum).Style.Font = New Font(grdEF.Font, FontStyle.Bold)
                grdEF.Rows.Item(iRen).Cells(sColCta).Style.Font = New Font(grdEF.Font, FontStyle.Bold)
                grdEF.Rows.Item(iRen).Cells(sColAcum).Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ElseIf iTitulo > 2 Then
                grdEF.Rows.Item(iRen).Cells(sColCta).Style.Alignment = DataGridViewContentAlignment.MiddleRight
            Else
            End If
        End If
        ' Only right-hand rows advance the cursor; left-hand rows move forward by appending.
        If Not boActivo Then iLineaPasivo += 1
        '---------------------------------------
    End Sub

    ''' <summary>
    ''' Enables the navigation buttons from the current row's position and shows only the active
    ''' period selector.
    ''' </summary>
    Private Sub subVerificarEstado()
        ' On an empty grid CurrentRow is Nothing, so reading its index fails and that line is
        ' skipped. iRen then stays 0 with 0 rows, which disables all four buttons, and the
        ' visibility lines still run.
        On Error Resume Next
        '---------------------------------------
        Dim iRen As Integer = grdEF.CurrentRow.Index
        Dim iTRen As Integer = grdEF.Rows.Count
        '---------------------------------------
        cmdMov_Primero.Enabled = iRen > 0
        cmdMov_Anterior.Enabled = iRen > 0
        cmdMov_Siguiente.Enabled = iRen < iTRen - 1
        cmdMov_Ultimo.Enabled = iRen < iTRen - 1
        '---------------------------------------
        cbPeriodo.Visible = boCB_Periodo
        dtPeriodo.Visible = Not boCB_Periodo
        '---------------------------------------
    End Sub

    ''' <summary>
    ''' Requests a refresh without rebuilding now; the reload happens when the form, the grid or a
    ''' selector next gets focus, or when the grid selection changes.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub

    Private Sub grdEF_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdEF.CellContentClick

    End Sub
End Class

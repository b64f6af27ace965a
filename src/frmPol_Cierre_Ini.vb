''' <summary>
''' Collects the settings for a year-end closing entry: a fiscal-profit account, a fiscal-loss
''' account, which groups (income, expenses, costs) to close, and whether balances are carried
''' forward and recalculated. On load it locates the December trial balance of AP_Ejercicio,
''' regenerates it and its period movements, restores the check boxes from saved configuration, and
''' fills each account through a pair of combo boxes, one showing the number and one the name, bound
''' to the same table. The chosen ids are kept in IdCtaUtilidad and IdCtaPerdida, and the shared
''' boEnProceso flag keeps handlers quiet while code itself changes selections or layout. Guardar
''' requires both ids, then hides this form and brings up frmPol_Cierre, which reads the choices
''' through subDatosPolizaCierre; that call also saves the check boxes back to configuration.
''' </summary>
Public Class frmPol_Cierre_Ini
    ''' <summary>
    ''' Id of the fiscal-profit account; 0 means none chosen, and cmdGuardar_Click refuses any value
    ''' of 0 or less.
    ''' </summary>
    Dim IdCtaUtilidad As Int64 = 0
    Dim IdCtaPerdida As Int64 = 0
    ''' <summary>
    ''' Set to -1 by frm_Load when setup fails, so frm_VisibleChanged closes the form as soon as it
    ''' becomes visible.
    ''' </summary>
    Dim iEstado As Int16
    ''' <summary>
    ''' While True, selection and reload handlers do nothing, so selections made by code are not
    ''' taken as user choices and do not recurse.
    ''' </summary>
    Dim boEnProceso As Boolean

    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbCC_Num_Util.GotFocus, cbCC_Num_Perd.GotFocus
        Dim cbx As ComboBox = CType(sender, ComboBox)
        ' The label is found by name: "cb" is replaced by "lb" and a trailing 1 or 2 is dropped,
        ' so cbCC_Num_Util maps to lbCC_Num_Util.
        Dim lbx As String = "lb" & Mid(cbx.Name, 3)
        If Mid(lbx, lbx.Length) = "1" Or Mid(lbx, lbx.Length) = "2" Then
            lbx = Mid(lbx, 1, lbx.Length - 1)
        End If
        Dim lb As Label = CType(cbx.Parent.Controls(lbx), Label)
        ' The label is drawn with the "Az2" style while its combo has focus; the LostFocus handler
        ' sets it back to "Neg".
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)

        ' Puts both combos of the focused pair back on the stored id, so the number and name boxes
        ' always show the same account. The flag stops cb_SelectedIndexChanged from reacting to
        ' these assignments.
        boEnProceso = True
        If cbx.Name = cbCC_Num_Util.Name Or cbx.Name = cbCC_Nom_Util.Name Then
            If cbCC_Num_Util.SelectedValue <> IdCtaUtilidad Then
                cbCC_Num_Util.SelectedValue = IdCtaUtilidad
            End If
            If cbCC_Nom_Util.SelectedValue <> IdCtaUtilidad Then
                cbCC_Nom_Util.SelectedValue = IdCtaUtilidad
            End If
        ElseIf cbx.Name = cbCC_Num_Perd.Name Or cbx.Name = cbCC_Nom_Perd.Name Then
            If cbCC_Num_Perd.SelectedValue <> IdCtaPerdida Then
                cbCC_Num_Perd.SelectedValue = IdCtaPerdida
            End If
            If cbCC_Nom_Perd.SelectedValue <> IdCtaPerdida Then
                cbCC_Nom_Perd.SelectedValue = IdCtaPerdida
            End If
        End If
        boEnProceso = False
    End Sub

    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbCC_Num_Util.KeyDown, cbCC_Num_Perd.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Shift+Enter moves backwards through the tab order and plain Enter moves forwards;
            ' the key is then swallowed so the combo does not process it.
            Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            SelectNextControl(CType(ActiveControl, ComboBox), Not boShift, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbCC_Num_Util.LostFocus, cbCC_Num_Perd.LostFocus
        Dim cbx As ComboBox = CType(sender, ComboBox)
        Dim lbx As String = "lb" & Mid(cbx.Name, 3)
        If Mid(lbx, lbx.Length) = "1" Or Mid(lbx, lbx.Length) = "2" Then
            lbx = Mid(lbx, 1, lbx.Length - 1)
        End If
        Dim lb As Label = CType(cbx.Parent.Controls(lbx), Label)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)

        ' On leaving, the pair is reset to the stored id, so typed text that did not produce a
        ' selection is replaced by the last selected account.
        boEnProceso = True
        If cbx.Name = cbCC_Num_Util.Name Or cbx.Name = cbCC_Nom_Util.Name Then
            If cbCC_Num_Util.SelectedValue <> IdCtaUtilidad Then
                cbCC_Num_Util.SelectedValue = IdCtaUtilidad
            End If
            If cbCC_Nom_Util.SelectedValue <> IdCtaUtilidad Then
                cbCC_Nom_Util.SelectedValue = IdCtaUtilidad
            End If
        ElseIf cbx.Name = cbCC_Num_Perd.Name Or cbx.Name = cbCC_Nom_Perd.Name Then
            If cbCC_Num_Perd.SelectedValue <> IdCtaPerdida Then
                cbCC_Num_Perd.SelectedValue = IdCtaPerdida
            End If
            If cbCC_Nom_Perd.SelectedValue <> IdCtaPerdida Then
                cbCC_Nom_Perd.SelectedValue = IdCtaPerdida
            End If
        End If
        boEnProceso = False
    End Sub
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbCC_Num_Util.SelectedIndexChanged, cbCC_Nom_Util.SelectedIndexChanged, cbCC_Num_Perd.SelectedIndexChanged, cbCC_Nom_Perd.SelectedIndexChanged
        ' Skips changes made by code, including the partner assignments below, which would
        ' otherwise re-enter this handler.
        If boEnProceso Then Exit Sub
        Dim cbx As ComboBox = CType(sender, ComboBox)
        If cbx.Items.Count < 0 Then Exit Sub
        ' No selection (for example right after the data source is rebound or cleared) leaves the
        ' stored id unchanged.
        If cbx.SelectedIndex < 0 Then Exit Sub
        boEnProceso = True
        If cbx.Name = cbCC_Num_Util.Name Or cbx.Name = cbCC_Nom_Util.Name Then
            ' The changed combo sets the stored id, and its partner is moved to the same account.
            ' For example, picking a number in cbCC_Num_Util updates IdCtaUtilidad, and
            ' cbCC_Nom_Util then shows that account's name.
            IdCtaUtilidad = cbx.SelectedValue
            If cbCC_Num_Util.SelectedValue <> IdCtaUtilidad Then
                cbCC_Num_Util.SelectedValue = IdCtaUtilidad
            End If
            If cbCC_Nom_Util.SelectedValue <> IdCtaUtilidad Then
                cbCC_Nom_Util.SelectedValue = IdCtaUtilidad
            End If
        ElseIf cbx.Name = cbCC_Num_Perd.Name Or cbx.Name = cbCC_Nom_Perd.Name Then
            IdCtaPerdida = cbx.SelectedValue
            If cbCC_Num_Perd.SelectedValue <> IdCtaPerdida Then
                cbCC_Num_Perd.SelectedValue = IdCtaPerdida
            End If
            If cbCC_Nom_Perd.SelectedValue <> IdCtaPerdida Then
                cbCC_Nom_Perd.SelectedValue = IdCtaPerdida
            End If
        End If
        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Costs and expenses cannot both be unchecked: clearing one checks the other.
    ''' </summary>
    Private Sub chkCostos_CheckedChanged(sender As Object, e As EventArgs) Handles chkCostos.CheckedChanged
        If Not chkCostos.Checked Then
            chkGastos.Checked = True
        End If
    End Sub
    Private Sub chkGastos_CheckedChanged(sender As Object, e As EventArgs) Handles chkGastos.CheckedChanged
        If Not chkGastos.Checked Then
            chkCostos.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Income is always closed; any attempt to uncheck it is reversed at once.
    ''' </summary>
    Private Sub chkIngresos_CheckedChanged(sender As Object, e As EventArgs) Handles chkIngresos.CheckedChanged
        If Not chkIngresos.Checked Then
            chkIngresos.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Rebinds the account combos with the new filter, except while setup sets the box from
    ''' configuration.
    ''' </summary>
    Private Sub chkMostarTodasCtas_CheckedChanged(sender As Object, e As EventArgs) Handles chkMostarTodasCtas.CheckedChanged
        If Not boEnProceso Then
            subCargarCatalogoCuentas()
        End If
    End Sub
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        ' Both accounts must be chosen before the closing form opens; focus goes to the name combo
        ' of the missing account.
        If IdCtaUtilidad <= 0 Then
            MsgBox("Es necesario que capture la cuenta de la utilidad fiscal del ejercicio", MsgBoxStyle.Critical, Me.Text)
            cbCC_Nom_Util.Focus()
            Exit Sub
        End If
        If IdCtaPerdida <= 0 Then
            MsgBox("Es necesario que capture la cuenta de la perdida fiscal del ejercicio", MsgBoxStyle.Critical, Me.Text)
            cbCC_Nom_Perd.Focus()
            Exit Sub
        End If

        ' This form is only hidden, not closed, so frmPol_Cierre can still read its values through
        ' subDatosPolizaCierre.
        Me.Hide()
        ' An already open closing form is brought forward; otherwise it is shown modally, owned by
        ' the menu form.
        If Application.OpenForms.OfType(Of Form).Contains(frmPol_Cierre) Then
            frmPol_Cierre.Select()
        Else
            frmPol_Cierre.ShowDialog(frmAP_Menu)
        End If
    End Sub
    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub


    Private Sub frm_Close(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Unchecks the menu item that frm_Load checked, so the menu reflects that the form is
        ' closed.
        frmAP_Menu.tsmi_Pol_Cierre.Checked = False
    End Sub

    Dim boPendiente As Boolean
    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        ' Reloads the account lists on focus only when boPendiente is True.
        If boPendiente Then
            subCargarCatalogoCuentas()
        End If
    End Sub
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        iEstado = 0
        ' subCtrIni returns True on any failure. Closing here is deferred to frm_VisibleChanged,
        ' which runs once the form is shown.
        If subCtrIni() Then
            iEstado = -1
        Else
            frmAP_Menu.tsmi_Pol_Cierre.Checked = True
            subResize()
        End If
    End Sub
    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        subResize()
    End Sub
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If iEstado = -1 Then Me.Close()
    End Sub

    Private Sub tx_GotFocus(sender As Object, e As System.EventArgs) Handles txCC_Num_Util.GotFocus, txCC_Nom_Util.GotFocus, txCC_Num_Perd.GotFocus, txCC_Nom_Perd.GotFocus
        Dim tx As System.Windows.Forms.TextBox = CType(sender, TextBox)
        Dim lbx As String = "lb" & Mid(tx.Name, 3)
        If Mid(lbx, lbx.Length) = "1" Or Mid(lbx, lbx.Length) = "2" Then
            lbx = Mid(lbx, 1, lbx.Length - 1)
        End If
        Dim lb As Label = CType(tx.Parent.Controls(lbx), Label)
        ' Text boxes pass themselves to pfcTx_Foco on focus, unlike the combo boxes, which pass
        ' Nothing.
        pfcTx_Foco(lb, "Az2", True, tx, False, Nothing, 0, 0)
    End Sub
    Private Sub tx_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txCC_Num_Util.KeyDown, txCC_Nom_Util.KeyDown, txCC_Num_Perd.KeyDown, txCC_Nom_Perd.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            SelectNextControl(CType(ActiveControl, TextBox), Not boShift, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub tx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txCC_Num_Util.KeyPress, txCC_Nom_Util.KeyPress
        Dim tx As TextBox = CType(sender, TextBox)
        Dim CarV As String = "0123456789"
        If tx.Name = "txCC_Num" Then
            CarV &= "- "
            If AP_CCF_Numerico = False Then
                CarV &= "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                CarV &= LCase("ABCDEFGHIJKLMNOPQRSTUVWXYZ")
            End If
        End If
        ' Backspace, Enter and a few control characters always pass; any other character not in
        ' CarV beeps, shows a message and is discarded through e.Handled.
        If e.KeyChar <> ChrW(Keys.Back) And e.KeyChar <> ChrW(Keys.Enter) And e.KeyChar <> ChrW(Keys.Cancel) And e.KeyChar <> Convert.ToChar(22) And e.KeyChar <> Convert.ToChar(24) Then
            If CarV.IndexOf(e.KeyChar) = -1 Then
                Beep()
                MsgBox("El caracter: " & e.KeyChar & " no es válido para el campo actual", MsgBoxStyle.Information, Me.Text)
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub tx_LostFocus(sender As Object, e As System.EventArgs) Handles txCC_Num_Util.LostFocus, txCC_Nom_Util.LostFocus, txCC_Num_Perd.LostFocus, txCC_Nom_Perd.LostFocus
        Dim tx As System.Windows.Forms.TextBox = CType(sender, TextBox)
        Dim lbx As String = "lb" & Mid(tx.Name, 3)
        If Mid(lbx, lbx.Length) = "1" Or Mid(lbx, lbx.Length) = "2" Then
            lbx = Mid(lbx, 1, lbx.Length - 1)
        End If
        Dim lb As Label = CType(tx.Parent.Controls(lbx), Label)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Prepares the form and returns True on any failure, including those caught by the error
    ''' handler, so that frm_Load can close the form.
    ''' </summary>
    Private Function subCtrIni() As Boolean
        On Error GoTo L0
        Dim Msj As String = "Error al cargar los datos iniciales de la pantalla de Catalogo de Cuentas"

        ' Held True during setup so that setting the check boxes below, chkMostarTodasCtas in
        ' particular, does not trigger a catalog reload before the explicit one at the end.
        boEnProceso = True

        If pfrCC_Afectables(True, Me.Name) Then Return True

        ' Closing always works on month 12: the balance checked is the one for December 1 of the
        ' current fiscal year.
        Dim Mes As Int16 = 12
        Dim Fecha As New Date(AP_Ejercicio, Mes, 1)
        Dim IdBalM As Int64 = pfrBal_Verif(Fecha, Mes)

        ' An id of 0 means no balance was found for that period, and setup stops with a message.
        If IdBalM = 0 Then
            MsgBox("No se puede localizar la Balanza para el período: " & pffFecha(Fecha, "FMA", True), MsgBoxStyle.Information, Me.Text)
            Return True
        End If

        If pfrBal_Generar(Mes, IdBalM) Then Return True
        pfrEF_GeneraMovPeriodo(Mes)

        chkIngresos.Checked = True
        ' Any saved value other than "NInc" leaves these boxes checked. "Show all accounts" is the
        ' reverse: it is checked only when the saved value is exactly "Inc".
        chkGastos.Checked = pfrEM_Config("CIE_Gas") <> "NInc"
        chkCostos.Checked = pfrEM_Config("CIE_Cos") <> "NInc"
        chkMostarTodasCtas.Checked = pfrEM_Config("CIE_TCtas") = "Inc"

        chkPasarSaldos.Checked = pfrEM_Config("CIE_PSaldo") <> "NInc"
        chkRecalcularSaldos.Checked = pfrEM_Config("CIE_ReSdo") <> "NInc"


        ' The text boxes stay hidden; the combos are used for input, and subResize uses the text
        ' boxes only as a template for widths and positions.
        txCC_Num_Util.Visible = False
        txCC_Nom_Util.Visible = False
        txCC_Num_Perd.Visible = False
        txCC_Nom_Perd.Visible = False

        If subCargarCatalogoCuentas() Then Return True

        boEnProceso = False
        Return False
L0:
        ' Error details are added only when an error was actually raised.
        If Err.Number <> 0 Then
            Msj &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(Msj, MsgBoxStyle.Critical, Me.Text)
        Err.Clear()
        Return True
    End Function

    ''' <summary>
    ''' Binds the profit combos, then the loss combos, to the affectable accounts, and returns True
    ''' only when loading either list fails. Unless "show all accounts" is checked, each list is
    ''' limited to its SAT grouping code: 305.01 for profit, 305.02 for loss.
    ''' </summary>
    Private Function subCargarCatalogoCuentas() As Boolean
        boEnProceso = True
        Dim Msj As String = ""
        Dim dr As DataRow
        Dim ds As New DataSet
        Dim strSQL As String
        txMensje.Text = ""

        strSQL = "Afectable = -1"
        If chkMostarTodasCtas.Checked = False Then
            strSQL = "CodAgrup = '305.01' AND " & strSQL
        End If
        If pfrCC_DataSet2(ds, strSQL) Then boEnProceso = False : Return True

        ' The old source is cleared and the selection emptied before rebinding, so no stale
        ' account stays shown when the new list is set.
        cbCC_Num_Util.DataSource = Nothing
        cbCC_Nom_Util.DataSource = Nothing
        cbCC_Num_Util.SelectedIndex = Constantes.cCmbSinNada
        cbCC_Nom_Util.SelectedIndex = Constantes.cCmbSinNada
        cbCC_Num_Util.ResetText()
        cbCC_Nom_Util.ResetText()

        cbCC_Num_Util.DisplayMember = "NumCta"
        cbCC_Num_Util.ValueMember = "IdCta"
        cbCC_Num_Util.DataSource = ds.Tables("Catalogo_Cuentas")

        cbCC_Nom_Util.DisplayMember = "NomCta"
        cbCC_Nom_Util.ValueMember = "IdCta"
        cbCC_Nom_Util.DataSource = ds.Tables("Catalogo_Cuentas")
        cmdGuardar.Enabled = True

        ' The stored id is looked up through the table's primary key to see whether the previous
        ' choice is still in the new list.
        dr = ds.Tables("Catalogo_Cuentas").Rows.Find(IdCtaUtilidad)
        ' An empty list disables Guardar and clears the id. A kept id is selected again. With no
        ' id and exactly one candidate, that account is chosen automatically: if the 305.01 filter
        ' returns a single account, it appears preselected. In every other case the user must
        ' choose.
        If ds.Tables("Catalogo_Cuentas").Rows.Count = 0 Then
            cmdGuardar.Enabled = False
            IdCtaUtilidad = 0
            If Not chkMostarTodasCtas.Checked Then
                Msj = "No existe la cuenta de la Utilidad Fiscal asociada al código agrupador del SAT 305.01"
            Else
                Msj = "No existen cuentas afectables en el catálogo"
            End If
        ElseIf dr IsNot Nothing Then
            cbCC_Num_Util.SelectedValue = IdCtaUtilidad
            cbCC_Nom_Util.SelectedValue = IdCtaUtilidad
        ElseIf IdCtaUtilidad = 0 And ds.Tables("Catalogo_Cuentas").Rows.Count = 1 Then
            dr = ds.Tables("Catalogo_Cuentas").Rows.Item(0)
            IdCtaUtilidad = dr.Item("IdCta")
            cbCC_Num_Util.SelectedValue = IdCtaUtilidad
            cbCC_Nom_Util.SelectedValue = IdCtaUtilidad
        Else
            IdCtaUtilidad = 0
        End If
        ds.Dispose()

        cbCC_Num_Perd.SelectedIndex = Constantes.cCmbSinNada
        cbCC_Nom_Perd.SelectedIndex = Constantes.cCmbSinNada
        cbCC_Num_Perd.ResetText()
        cbCC_Nom_Perd.ResetText()

        strSQL = "Afectable = -1"
        If chkMostarTodasCtas.Checked = False Then
            strSQL = "CodAgrup = '305.02' AND " & strSQL
        End If
        If pfrCC_DataSet2(ds, strSQL) Then boEnProceso = False : Return True

        cbCC_Num_Perd.DisplayMember = "NumCta"
        cbCC_Num_Perd.ValueMember = "IdCta"
        cbCC_Num_Perd.DataSource = ds.Tables("Catalogo_Cuentas")

        cbCC_Nom_Perd.DisplayMember = "NomCta"
        cbCC_Nom_Perd.ValueMember = "IdCta"
        cbCC_Nom_Perd.DataSource = ds.Tables("Catalogo_Cuentas")

        dr = ds.Tables("Catalogo_Cuentas").Rows.Find(IdCtaPerdida)
        If ds.Tables("Catalogo_Cuentas").Rows.Count = 0 Then
            cmdGuardar.Enabled = False
            IdCtaPerdida = 0
            If Not chkMostarTodasCtas.Checked Then
                ' Messages are joined with line breaks. The "no affectable accounts" text is not
                ' added twice: when all accounts are shown, both queries use the same filter, so
                ' an empty first list already produced that message.
                Msj &= IIf(Msj <> "", vbCrLf, "") & "No existe la cuenta de la Perdida Fiscal asociada al código agrupador del SAT 305.02"
            ElseIf Msj <> "No existen cuentas afectables en el catálogo" Then
                Msj &= IIf(Msj <> "", vbCrLf, "") & "No existen cuentas afectables en el catálogo"
            End If
        ElseIf dr IsNot Nothing Then
            cbCC_Num_Perd.SelectedValue = IdCtaPerdida
            cbCC_Nom_Perd.SelectedValue = IdCtaPerdida
        ElseIf IdCtaPerdida = 0 And ds.Tables("Catalogo_Cuentas").Rows.Count = 1 Then
            dr = ds.Tables("Catalogo_Cuentas").Rows.Item(0)
            IdCtaPerdida = dr.Item("IdCta")
            cbCC_Num_Perd.SelectedValue = IdCtaPerdida
            cbCC_Nom_Perd.SelectedValue = IdCtaPerdida
        Else
            IdCtaPerdida = 0
        End If

        ' Cleared only on the success path; both failure returns above also clear it before
        ' leaving.
        boEnProceso = False

        txMensje.Text = Msj

        Return False

    End Function

    ''' <summary>
    ''' Splits the panel width between the number and name fields, and between the three group
    ''' boxes, then clears any text the combos show as selected.
    ''' </summary>
    Private Sub subResize()
        On Error GoTo L0
        ' Skipped while a load or another resize is in progress, which keeps the layout from
        ' changing during data binding.
        If boEnProceso Then Exit Sub
        Dim boEnPro As Boolean = boEnProceso
        boEnProceso = True

        'Utilidad
        Dim Tot As Double = panCC.Width - 13 - txCC_Num_Util.Left - 6
        Dim Prop As Double = 0.2962962962962963
        Dim Prop1 As Double = Tot * Prop
        Dim Prop2 As Double = Tot - Prop1
        txCC_Num_Util.Width = Prop1
        txCC_Num_Perd.Width = Prop1
        txCC_Nom_Util.Width = Prop2
        txCC_Nom_Perd.Width = Prop2
        txCC_Nom_Util.Left = txCC_Num_Util.Left + txCC_Num_Util.Width + 6
        txCC_Nom_Perd.Left = txCC_Nom_Util.Left

        ' The combos are resized only when their widths differ from the text boxes, which act as
        ' the layout template.
        If cbCC_Nom_Perd.Width <> txCC_Nom_Perd.Width Then
            cbCC_Nom_Perd.Width = txCC_Nom_Perd.Width
            cbCC_Num_Perd.Width = txCC_Num_Perd.Width
            cbCC_Nom_Util.Width = txCC_Nom_Util.Width
            cbCC_Num_Util.Width = txCC_Num_Util.Width
            cbCC_Nom_Perd.Left = txCC_Nom_Util.Left
            cbCC_Nom_Util.Left = txCC_Nom_Util.Left
        End If

        'Catalogo de Cuentas
        Tot = (panCC.Width - (2 * 13) - (2 * 6))
        Prop1 = 0.30666666666666664 * Tot
        Prop2 = 0.32 * Tot
        gb1.Width = Prop1
        gb2.Width = Prop2
        Prop = (Tot - Prop1 - Prop2)
        gb3.Width = Prop
        gb2.Left = gb1.Left + gb1.Width + 6
        gb3.Left = gb2.Left + gb2.Width + 6

        cbCC_Num_Util.SelectionLength = 0
        cbCC_Nom_Util.SelectionLength = 0
        cbCC_Num_Perd.SelectionLength = 0
        cbCC_Nom_Perd.SelectionLength = 0

        boEnProceso = boEnPro
        Exit Sub
L0:
        ' A layout error is reported and the form closes, since it cannot be displayed properly.
        MsgBox("Error al dar formato a la pantalla." & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Err.Clear()
        boEnProceso = boEnPro
        Close()
    End Sub

    ''' <summary>
    ''' Returns the chosen ids and options through the ByRef arguments and saves every option back
    ''' to configuration as "Inc" or "NInc". These are the same keys that subCtrIni reads, so the
    ''' next opening restores these choices.
    ''' </summary>
    Public Sub subDatosPolizaCierre(ByRef IdCtaUtil As Int64, ByRef IdCtaPerd As Int64, ByRef boIngresos As Boolean, ByRef boGastos As Boolean, ByRef boCostos As Boolean, ByRef boPasarSaldos As Boolean,
                                    ByRef boRecalcular As Boolean)
        IdCtaUtil = IdCtaUtilidad
        IdCtaPerd = IdCtaPerdida
        boIngresos = chkIngresos.Checked
        boGastos = chkGastos.Checked
        boCostos = chkCostos.Checked
        boPasarSaldos = chkPasarSaldos.Checked
        boRecalcular = chkRecalcularSaldos.Checked

        pfrEM_Config_Guardar("CIE_Ing", IIf(boIngresos, "Inc", "NInc"))
        pfrEM_Config_Guardar("CIE_Gas", IIf(boGastos, "Inc", "NInc"))
        pfrEM_Config_Guardar("CIE_Cos", IIf(boCostos, "Inc", "NInc"))
        pfrEM_Config_Guardar("CIE_TCtas", IIf(chkMostarTodasCtas.Checked, "Inc", "NInc"))
        pfrEM_Config_Guardar("CIE_PSaldo", IIf(boPasarSaldos, "Inc", "NInc"))
        pfrEM_Config_Guardar("CIE_ReSdo", IIf(boRecalcular, "Inc", "NInc"))
    End Sub

End Class

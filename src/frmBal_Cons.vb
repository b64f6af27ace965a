''' <summary>
''' Lets the user browse, add, edit and delete one account's monthly balance entries: opening
''' balance, debits, credits and final balance. subCtrIni loads the account catalog into dsEMA_CC
''' and the stored entries into dsEMA_Bal, binds the combo boxes, and then shows either a row or a
''' blank new entry. iEstado holds the mode, and subVerificarEstado sets which controls are visible,
''' editable or enabled for it. Navigation and the period box set IdMovBal and call subCargarDatos,
''' which fills each text box from the column named in its Tag. Saving and deleting go through their
''' own adapter on Balanza_Movimientos, then reload through subCtrIni, while boEnProceso keeps the
''' event handlers quiet during programmatic changes.
''' </summary>
Public Class frmBal_Cons
    ''' <summary>
    ''' subCtrIni hands this adapter to pfrBal_Datos_DataSet, and subGuardarDatos reuses it to
    ''' refill dsEMA_Bal after an insert, so it has to keep the query it was given at load.
    ''' </summary>
    Private adapterEMA_Bal As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' dsEMA_Bal holds Balanza_Datos, the list behind cbPeriodo and the navigation buttons.
    ''' dsEMA_CC holds Catalogo_Cuentas, bound to both account boxes.
    ''' </summary>
    Private dsEMA_Bal As New DataSet, dsEMA_CC As New DataSet
    ''' <summary>
    ''' Key of the shown entry. Zero or less means none is chosen yet, and a new entry sets it to
    ''' -1.
    ''' </summary>
    Private IdMovBal As Long = 0
    ''' <summary>
    ''' iReg is the shown entry's row index in Balanza_Datos. iEstado is compared by order, so any
    ''' mode above Listar counts as editing. boEnProceso stops handlers from reacting while code
    ''' changes controls.
    ''' </summary>
    Private iReg As Integer, iEstado As Short, boEnProceso As Boolean
    ''' <summary>
    ''' Default date for a new entry. It ends up as the first day of the last shown entry's month,
    ''' or the date passed in through gsTexto in add-account mode.
    ''' </summary>
    Private fPeriodo As Date
    ''' <summary>
    ''' Set when the form is opened to add a single account entry. The form then starts in new mode
    ''' and closes after saving or undoing.
    ''' </summary>
    Private boAltaCta As Boolean
    ''' <summary>
    ''' Set by subActualiza to ask for a reload. frm_GotFocus carries out the reload.
    ''' </summary>
    Private boPendiente As Boolean = False
    ''' <summary>
    ''' Enabled state of the menu's exercise box, captured at load and restored on close, since the
    ''' form disables that box while open.
    ''' </summary>
    Private boEjercicioHabilitado As Boolean
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbCC_Num.GotFocus, cbCC_Nom.GotFocus, cbPeriodo.GotFocus
        Dim cb As ComboBox, ctr As Label, sNom As String
        cb = sender

        ' The caption label's name comes from the control's name: the first two characters are
        ' dropped and "lb" is put in front, so "cbCC_Num" gives "lbCC_Num". A trailing 1 or 2 is
        ' also dropped, so "txCC_CASAT1" and "txCC_CASAT2" share "lbCC_CASAT".
        sNom = "lb" & Mid(cb.Name, 3)
        If Mid(sNom, sNom.Length) = "1" Or Mid(sNom, sNom.Length) = "2" Then sNom = Mid(sNom, 1, sNom.Length - 1)
        ctr = cb.Parent.Controls(sNom)
        pfcTx_Foco(ctr, "Az2")
    End Sub
    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbCC_Num.KeyDown, cbCC_Nom.KeyDown, cbPeriodo.KeyDown
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        Dim boShift As Boolean
        ' KeyCode is already known to be Enter, so boShift depends only on Shift being the
        ' modifier. Enter moves forward in tab order and Shift+Enter moves back.
        boShift = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
        SelectNextControl(CType(ActiveControl, ComboBox), Not boShift, True, True, True)
        ' Marking the key handled and suppressed keeps the Enter keystroke from also reaching the
        ' combo box.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbCC_Num.LostFocus, cbCC_Nom.LostFocus, cbPeriodo.LostFocus
        Dim cb As ComboBox, ctr As Label, sNom As String
        cb = sender

        sNom = "lb" & Mid(cb.Name, 3)
        If Mid(sNom, sNom.Length) = "1" Or Mid(sNom, sNom.Length) = "2" Then sNom = Mid(sNom, 1, sNom.Length - 1)
        ctr = cb.Parent.Controls(sNom)
        pfcTx_Foco(ctr, "Neg")
    End Sub
    ''' <summary>
    ''' Fills the account's group code, account code and nature, then recomputes the final balance.
    ''' It is skipped while loading and in any mode below Modificar.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbCC_Num.SelectedIndexChanged, cbCC_Nom.SelectedIndexChanged
        If boEnProceso Or iEstado < eTabla.Modificar Then Exit Sub

        Dim cb As ComboBox, iReg As Integer
        cb = sender
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub

        ' cbCC_Num's index is read even when cbCC_Nom raised the event. Both boxes are bound to
        ' the same DataTable, so they share one position in the form's binding context and their
        ' indexes match.
        iReg = cbCC_Num.SelectedIndex
        txCC_CASAT1.Text = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(iReg).Item("CodAgrup")
        txCC_CASAT2.Text = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(iReg).Item("Cta")
        ' The account's nature, and the final balance that follows it, as tx_Validating works it out.
        txAcredora.Text = IIf(dsEMA_CC.Tables("Catalogo_Cuentas").Rows(iReg).Item(txAcredora.Tag), "Acreedora", "Deudora")
        Call tx_Validating(txSdoIni, New System.ComponentModel.CancelEventArgs)
    End Sub
    Private Sub cb2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPeriodo.SelectedIndexChanged
        ' Reacts only while listing. cbPeriodo is bound directly to Balanza_Datos, so its index is
        ' the row index in that table.
        If boEnProceso Or iEstado <> eTabla.Listar Then Exit Sub

        Dim cb As ComboBox, iReg As Integer
        cb = sender
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub

        iReg = cbPeriodo.SelectedIndex
        If iReg < 0 Then Exit Sub

        IdMovBal = dsEMA_Bal.Tables("Balanza_Datos").Rows(iReg).Item("IdMovBalanza")
        Call subCargarDatos()
    End Sub
    Private Sub cb_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cbCC_Num.Validating, cbCC_Nom.Validating
        ' Runs only while listing and only when the text typed matches no selected item. Empty
        ' text keeps focus in the box.
        If boEnProceso Or iEstado <> eTabla.Listar Then Exit Sub

        Dim cb As ComboBox, iReg As Integer, sTexto As String
        cb = sender
        If cb.SelectedIndex >= 0 Then Exit Sub
        If cb.Items.Count < 0 Then Exit Sub

        sTexto = cb.Text
        If sTexto = "" Then
            e.Cancel = True
            Exit Sub
        End If

        ' Looks for an item whose display text is exactly the typed text. Selecting the match lets
        ' the SelectedIndexChanged handlers take over.
        iReg = cb.FindStringExact(sTexto)
        If iReg >= 0 Then
            cb.SelectedIndex = iReg
        Else
            MsgBox("No se puede localizar la cuenta: " & sTexto, MsgBoxStyle.Critical, Me.Text)
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    Private Sub cb2_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cbPeriodo.Validating
        ' Same lookup as cb_Validating, applied to the period box. The displayed items come from
        ' the CtaBal column.
        If boEnProceso Or iEstado <> eTabla.Listar Then Exit Sub

        Dim cb As ComboBox, iReg As Integer, sTexto As String
        cb = sender
        If cb.SelectedIndex >= 0 Then Exit Sub
        If cb.Items.Count < 0 Then Exit Sub

        sTexto = cb.Text
        If sTexto = "" Then
            e.Cancel = True
            Exit Sub
        End If

        iReg = cb.FindStringExact(sTexto)
        If iReg >= 0 Then
            cb.SelectedIndex = iReg
        Else
            MsgBox("No se puede localizar la cuenta: " & sTexto, MsgBoxStyle.Critical, Me.Text)
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        Call subGuardarDatos()
    End Sub
    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        ' In add-account mode, undo simply closes the form. frm_Close still asks for confirmation,
        ' because the mode is still above Listar.
        If boAltaCta Then
            Me.Close()
            Exit Sub
        End If

        ' Cancelling a new entry shows the last stored row. With no stored rows the form closes,
        ' since there is nothing to list; boEnProceso keeps the empty period box's check from
        ' stopping that close.
        If iEstado = eTabla.Nuevo Then
            If dsEMA_Bal.Tables("Balanza_Datos").Rows.Count < 1 Then
                iEstado = eTabla.Listar : boEnProceso = True
                Me.Close()
                Exit Sub
            Else
                IdMovBal = dsEMA_Bal.Tables("Balanza_Datos").Rows(dsEMA_Bal.Tables("Balanza_Datos").Rows.Count - 1).Item("IdMovBalanza")
            End If
        End If
        ' Going back to Listar and reloading IdMovBal drops unsaved edits. After Modificar this
        ' shows the same entry again, after Nuevo it shows the last row.
        iEstado = eTabla.Listar
        Call subCargarDatos()
        boEnProceso = False
    End Sub
    Private Sub cmdEliminar_Click(sender As Object, e As EventArgs) Handles cmdEliminar.Click
        ' Deleting is allowed only when not editing.
        If iEstado > eTabla.Listar Then Exit Sub

        Call subEliminarRegistro()
    End Sub
    Private Sub cmdModificar_Click(sender As Object, e As EventArgs) Handles cmdModificar.Click
        ' Editing needs a loaded entry. A new or empty form has IdMovBal at or below zero.
        If IdMovBal <= 0 Then Exit Sub

        iEstado = eTabla.Modificar
        Call subVerificarEstado()
    End Sub
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        ' Buttons move by row index in Balanza_Datos, and each click reloads the entry through its
        ' key. subVerificarEstado also disables them at either end of the list.
        If iReg <= 0 Or Not iEstado = eTabla.Listar Then Exit Sub

        iReg -= 1
        IdMovBal = dsEMA_Bal.Tables("Balanza_Datos").Rows(iReg).Item("IdMovBalanza")
        Call subCargarDatos()
    End Sub
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If iReg <= 0 Or Not iEstado = eTabla.Listar Then Exit Sub

        iReg = 0
        IdMovBal = dsEMA_Bal.Tables("Balanza_Datos").Rows(iReg).Item("IdMovBalanza")
        Call subCargarDatos()
    End Sub
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If iReg >= dsEMA_Bal.Tables("Balanza_Datos").Rows.Count Or Not iEstado = eTabla.Listar Then Exit Sub

        iReg += 1
        IdMovBal = dsEMA_Bal.Tables("Balanza_Datos").Rows(iReg).Item("IdMovBalanza")
        Call subCargarDatos()
    End Sub
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If iReg >= dsEMA_Bal.Tables("Balanza_Datos").Rows.Count Or Not iEstado = eTabla.Listar Then Exit Sub

        ' The last index is taken from cbPeriodo's items. That box is bound to Balanza_Datos, so
        ' the count matches the table's rows.
        iReg = cbPeriodo.Items.Count - 1
        IdMovBal = dsEMA_Bal.Tables("Balanza_Datos").Rows(iReg).Item("IdMovBalanza")
        Call subCargarDatos()
    End Sub
    Private Sub cmdNuevo_Click(sender As Object, e As EventArgs) Handles cmdNuevo.Click
        If Not iEstado = eTabla.Listar Then Exit Sub

        Call subNuevoRegistro()
    End Sub
    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub dt_GotFocus(sender As Object, e As EventArgs) Handles dtPeriodo.GotFocus
        Dim dt As DateTimePicker, lb As Label, sNom As String
        dt = sender
        ' Same label naming as the combo boxes, so "dtPeriodo" gives "lbPeriodo".
        sNom = "lb" & Mid(dt.Name, 3)
        If Mid(sNom, sNom.Length) = "1" Or Mid(sNom, sNom.Length) = "2" Then sNom = Mid(sNom, 1, sNom.Length - 1)
        lb = dt.Parent.Controls(sNom)
        pfcTx_Foco(lb, "Az2")
    End Sub
    Private Sub dt_KeyDown(sender As Object, e As KeyEventArgs) Handles dtPeriodo.KeyDown
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        Dim boShift As Boolean
        boShift = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
        SelectNextControl(CType(ActiveControl, DateTimePicker), Not boShift, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    Private Sub dt_LostFocus(sender As Object, e As EventArgs) Handles dtPeriodo.LostFocus
        Dim dt As DateTimePicker, lb As Label, sNom As String
        dt = sender
        sNom = "lb" & Mid(dt.Name, 3)
        If Mid(sNom, sNom.Length) = "1" Or Mid(sNom, sNom.Length) = "2" Then sNom = Mid(sNom, 1, sNom.Length - 1)
        lb = dt.Parent.Controls(sNom)
        pfcTx_Foco(lb, "Neg")
    End Sub
    Private Sub frm_Close(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Any editing mode asks before closing. Answering anything but Yes cancels the close and
        ' keeps the edits.
        If iEstado > eTabla.Listar Then
            If Not MsgBox("No se han guardado las modificaciones realizadas a la pantalla de " & Me.Text & vbNewLine & "¿ Desea salir sin guardar las modificaciones realizadas ?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        ' Undoes what frm_Load did to the main menu: the menu item is unchecked and the exercise
        ' box gets back its earlier enabled state.
        frmAP_Menu.tsmi_Bal_Cons.Checked = False
        frmAP_Menu.cbEjercicio.Enabled = boEjercicioHabilitado
    End Sub
    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        ' A pending reload waits while an entry is being edited, so it cannot wipe unsaved input.
        If boPendiente And iEstado = eTabla.Listar Then Call subCtrIni()
    End Sub
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        iEstado = eTabla.Listar
        boEjercicioHabilitado = frmAP_Menu.cbEjercicio.Enabled
        ' Add-account mode is chosen when gsTexto starts with "Alta_Cuenta_Balanza", which is 19
        ' characters. subCtrIni then reads a date from character 22 onward, so characters 20 and
        ' 21 are skipped.
        boAltaCta = Mid(gsTexto, 1, Len("Alta_Cuenta_Balanza")) = "Alta_Cuenta_Balanza"
        ' subCtrIni returns True on failure. The mode SalirSinGrabar then makes frm_VisibleChanged
        ' close the form once it becomes visible.
        If subCtrIni() Then
            iEstado = eTabla.SalirSinGrabar
        Else
            frmAP_Menu.tsmi_Bal_Cons.Checked = True
            frmAP_Menu.cbEjercicio.Enabled = False
            Call frm_Resize(sender, e)
        End If
    End Sub
    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error GoTo L0

        ' Fixed margins keep the panel inside the form's border.
        panel1.Width = Me.Width - 35
        panel1.Height = Me.Height - panel1.Top - 50

        ' The layout is recomputed only when the panel's width changes, so a change of height
        ' alone leaves the columns as they are.
        If Not txCC_Nom.Width = panel1.Width - txCC_Nom.Left - 10 Then
            Dim DbCentro As Double
            txCC_Nom.Width = panel1.Width - txCC_Nom.Left - 10
            ' DbCentro splits the panel into two columns. With txCC_Nom.Left at 100 and a panel
            ' 600 wide, the name box becomes 490 wide and DbCentro is (100 + 490 + 10) / 2 = 300,
            ' which puts the ID label at 300 and its box at 350.
            DbCentro = (txCC_Nom.Left + txCC_Nom.Width + 10) / 2

            cbCC_Nom.Width = txCC_Nom.Width

            lbBal_ID.Left = DbCentro
            txBal_ID.Left = lbBal_ID.Left + 50

            txCC_Num.Width = DbCentro - 5 - 5 - txCC_Num.Left
            cbCC_Num.Width = txCC_Num.Width

            txCC_CASAT2.Width = txCC_Nom.Left + txCC_Nom.Width - txCC_CASAT2.Left

            dtPeriodo.Width = DbCentro - 5 - 5 - dtPeriodo.Left
            txPeriodo.Width = dtPeriodo.Width
            cbPeriodo.Width = dtPeriodo.Width

            lbNuevo.Left = panel1.Width - lbNuevo.Width
        End If
        Exit Sub
L0:
        ' After the message, End stops the whole application, not only this form.
        MsgBox("Error al dar formato a la pantalla." & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
        Resume L2
L2:
        End
    End Sub
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If iEstado = eTabla.SalirSinGrabar Then Me.Close()
    End Sub
    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txAcredora.GotFocus, txBal_ID.GotFocus, txCC_CASAT1.GotFocus, txCC_CASAT2.GotFocus, txCC_Nom.GotFocus, txCC_Num.GotFocus, txDebe.GotFocus, txHaber.GotFocus, txPeriodo.GotFocus, txSdoFinal.GotFocus, txSdoIni.GotFocus
        Dim tx As TextBox, lb As Label, sNom As String
        tx = sender
        sNom = "lb" & Mid(tx.Name, 3)
        If Mid(sNom, sNom.Length) = "1" Or Mid(sNom, sNom.Length) = "2" Then sNom = Mid(sNom, 1, sNom.Length - 1)
        lb = tx.Parent.Controls(sNom)
        pfcTx_Foco(lb, "Az2", True, tx)
        ' The money boxes lose their "$" while focused, so "$ 1,250.00" becomes "1,250.00" for
        ' editing. tx_Validating formats the value again when focus leaves.
        If tx.Name = txSdoIni.Name Or tx.Name = txDebe.Name Or tx.Name = txHaber.Name Then
            tx.Text = Trim(tx.Text.Replace("$", ""))
        End If
    End Sub
    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txAcredora.KeyDown, txBal_ID.KeyDown, txCC_CASAT1.KeyDown, txCC_CASAT2.KeyDown, txCC_Nom.KeyDown, txCC_Num.KeyDown, txDebe.KeyDown, txHaber.KeyDown, txPeriodo.KeyDown, txSdoFinal.KeyDown, txSdoIni.KeyDown
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        Dim boShift As Boolean
        boShift = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
        SelectNextControl(CType(ActiveControl, TextBox), Not boShift, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    Private Sub tx_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txDebe.KeyPress, txHaber.KeyPress, txSdoIni.KeyPress
        Dim tx As TextBox
        Dim sValido As String
        tx = sender
        sValido = "0123456789"
        ' The handler is attached only to the three money boxes, so digits, arithmetic signs,
        ' parentheses, separators and "$" are always accepted here.
        If tx.Name = "txSdoIni" Or tx.Name = "txDebe" Or tx.Name = "txHaber" Then sValido = sValido & "-+().,$*/"
        ' Backspace and the listed control characters pass through. Any other character not in
        ' sValido is refused with a beep and a message.
        If Not e.KeyChar = vbBack And Not e.KeyChar = System.Convert.ToChar(13) And Not e.KeyChar = System.Convert.ToChar(3) And Not e.KeyChar = System.Convert.ToChar(22) And Not e.KeyChar = System.Convert.ToChar(24) Then
            If sValido.IndexOf(e.KeyChar) = -1 Then
                Beep()
                MsgBox("El caracter: " & e.KeyChar & " no es válido para el campo actual", MsgBoxStyle.Information, Me.Text)
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txAcredora.LostFocus, txBal_ID.LostFocus, txCC_CASAT1.LostFocus, txCC_CASAT2.LostFocus, txCC_Nom.LostFocus, txCC_Num.LostFocus, txDebe.LostFocus, txHaber.LostFocus, txPeriodo.LostFocus, txSdoFinal.LostFocus, txSdoIni.LostFocus
        Dim tx As TextBox, lb As Label, sNom As String
        tx = sender
        sNom = "lb" & Mid(tx.Name, 3)
        If Mid(sNom, sNom.Length) = "1" Or Mid(sNom, sNom.Length) = "2" Then sNom = Mid(sNom, 1, sNom.Length - 1)
        lb = tx.Parent.Controls(sNom)
        pfcTx_Foco(lb, "Neg")
    End Sub
    Private Sub tx_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txDebe.Validating, txHaber.Validating, txSdoIni.Validating
        ' Skipped while listing and while another handler is running. Setting boEnProceso also
        ' stops the text rewrite below from triggering this handler again.
        If boEnProceso Or iEstado = eTabla.Listar Then Exit Sub
        boEnProceso = True

        ' In VB.NET each of these four names is a Double. dbSdoFin also serves as the scratch
        ' value inside the loop.
        Dim tx As TextBox, sAux As String, dbSdoIni, dbDebe, dbHaber, dbSdoFin As Double, iItem As Integer
        tx = sender
        ' Choose picks the opening balance, debits and credits in turn. The box being validated
        ' has "$" and thousands separators removed before EvalCM turns it into a number, and is
        ' then reformatted. The other two boxes are read with CS_Numero.
        For iItem = 1 To 3
            sAux = Choose(iItem, txSdoIni.Text, txDebe.Text, txHaber.Text)
            If tx.Name = Choose(iItem, txSdoIni.Name, txDebe.Name, txHaber.Name) Then
                sAux = sAux.Replace("$", "")
                sAux = sAux.Replace(",", "")
                dbSdoFin = EvalCM(sAux, 0)
                tx.Text = pffNum(dbSdoFin, "M")
            Else
                dbSdoFin = CS_Numero(sAux)
            End If

            Select Case iItem
                Case 1
                    dbSdoIni = dbSdoFin
                Case 2
                    dbDebe = dbSdoFin
                Case 3
                    dbHaber = dbSdoFin
            End Select
        Next
        ' For a credit-nature account the final balance is opening minus debits plus credits, and
        ' for a debit-nature account it is opening plus debits minus credits. With 1000, 300 and
        ' 200 that gives 900 and 1100.
        If txAcredora.Text = "Acreedora" Then
            dbSdoFin = dbSdoIni - dbDebe + dbHaber
        Else
            dbSdoFin = dbSdoIni + dbDebe - dbHaber
        End If
        txSdoFinal.Text = pffNum(dbSdoFin, "M")

        boEnProceso = False
    End Sub

    Private Function subCtrIni() As Boolean
        On Error GoTo L0

        ' boEnProceso stays set during the load so that binding the combo boxes does not run the
        ' selection and validation handlers.
        boEnProceso = True : boPendiente = False
        Dim sMsg As String = "Error al cargar los datos iniciales de la pantalla de " & Me.Text, lErrNo As Long
        ' The loaders return True on failure, and that result is passed up unchanged.
        If pfrCC_CodSAT_DataSet(dsEMA_CC) Then Return True

        If dsEMA_CC Is Nothing Then
            sMsg = "No ha sido posible cargar los datos del Catálogo de cuentas"
            GoTo L0
        End If
        ' Both account boxes take the same DataTable as their source, which keeps their selected
        ' positions in step.
        cbCC_Num.DisplayMember = "NumCta"
        cbCC_Num.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")
        cbCC_Nom.DisplayMember = "NomCta"
        cbCC_Nom.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")

        lErrNo = AP_Ejercicio
        ' lErrNo is reused here as the year. An exercise before 2014 is raised to 2014.
        If lErrNo < 2014 Then lErrNo = 2014

        If pfrBal_Datos_DataSet(adapterEMA_Bal, dsEMA_Bal, lErrNo) Then Return True
        If dsEMA_Bal Is Nothing Then
            sMsg = "No ha sido posible cargar los datos del Balanza de comprobación"
            GoTo L0
        End If
        cbPeriodo.DisplayMember = "CtaBal"
        cbPeriodo.DataSource = dsEMA_Bal.Tables("Balanza_Datos")
        ' For 2014 the picker starts on the first of July, and for any other year on the first of
        ' January. It always ends on the last day of December of that year.
        Dim iMes As Integer = IIf(lErrNo = 2014, 7, 1)
        dtPeriodo.MinDate = DateSerial(lErrNo, iMes, 1)
        dtPeriodo.MaxDate = DateSerial(lErrNo, 12, 31)
        fPeriodo = dtPeriodo.MinDate

        If boAltaCta Then
            Dim sTx$
            ' The date text starts after the prefix and two more characters. CVFechaTxt turns it
            ' into fPeriodo, the default date for the new entry.
            sTx = Mid(gsTexto, Len("Alta_Cuenta_Balanza") + 3)
            fPeriodo = CVFechaTxt(sTx)
        End If
        ' gsTexto is cleared once read, so a later call finds no date to pick up.
        gsTexto = ""
        ' Goes straight to a new entry when nothing is stored yet or in add-account mode.
        ' cmdNuevo_Click acts only while iEstado is Listar.
        If dsEMA_Bal.Tables("Balanza_Datos").Rows.Count < 1 Or boAltaCta Then
            Call cmdNuevo_Click(cmdNuevo, New System.EventArgs)
        Else
            Call subCargarDatos()
            Call subVerificarEstado()
        End If

        boEnProceso = False
        Return False
L0:
        ' A jump from the Nothing checks arrives with no error number, so only the custom message
        ' is shown.
        If Err().Number Then sMsg = sMsg & vbNewLine & "Error # " & Err().Number & "; " & Err().Description
        MsgBox(sMsg, vbCritical + vbOKOnly, Me.Text)
        Return True
    End Function
    Private Function subCargarDatos() As Boolean
        On Error GoTo L0
        Dim sMsg As String = "Error al cargar los datos de la Balanza de comprobación"
        Dim cDatosComp() As DataRow, iItem As Integer
        boEnProceso = True
        ' Setting Listar before loading means a load that succeeds always leaves the form
        ' browsing.
        iEstado = eTabla.Listar : boPendiente = False

        If dsEMA_Bal.Tables("Balanza_Datos").Rows.Count < 1 Then
            Return subNuevoRegistro()
        End If

        ' With no key chosen, the first stored row is shown.
        If IdMovBal <= 0 Then
            IdMovBal = dsEMA_Bal.Tables("Balanza_Datos").Rows(0).Item("IdMovBalanza")
        End If

        ' The key is numeric, so it goes into the filter without quotes. An empty result means the
        ' row has left the table, and the form closes.
        cDatosComp = dsEMA_Bal.Tables("Balanza_Datos").Select("IdMovBalanza = " & IdMovBal)
        If cDatosComp.Length <= 0 Then
            MsgBox("No se puede localizar los datos seleccionados", MsgBoxStyle.Critical, Me.Text)
            Me.Close()
            Return True
        Else
            iReg = dsEMA_Bal.Tables("Balanza_Datos").Rows.IndexOf(cDatosComp(0))
            ' boEnProceso is set, so moving cbPeriodo here does not fire cb2_SelectedIndexChanged
            ' back into this method.
            If Not cbPeriodo.SelectedIndex = iReg Then cbPeriodo.SelectedIndex = iReg

            Dim ctr As Control
            ' Every TextBox in panel1 must have a Tag naming a Balanza_Datos column, or the lookup
            ' fails and goes to L0. Null fields show empty, money columns are formatted, and
            ' Acredora turns its Boolean into "Acreedora" or "Deudora".
            For Each ctr In panel1.Controls
                Select Case ctr.GetType()
                    Case GetType(TextBox)
                        With CType(ctr, TextBox)
                            If IsDBNull(cDatosComp(0).Item(.Tag)) Then
                                .Text = ""
                            Else
                                If .Tag = "SaldoIni" Or .Tag = "Debe" Or .Tag = "Haber" Or .Tag = "SaldoFin" Then
                                    CType(ctr, TextBox).Text = pffNum(cDatosComp(0).Item(.Tag), "M")
                                Else
                                    If .Tag = "Acredora" Then
                                        CType(ctr, TextBox).Text = IIf(cDatosComp(0).Item(.Tag), "Acreedora", "Deudora")
                                    Else
                                        CType(ctr, TextBox).Text = cDatosComp(0).Item(.Tag)
                                    End If
                                End If
                            End If
                        End With
                End Select
            Next
            ' Finds the account first by the column in cbCC_Num's Tag, then by cbCC_Nom's. Because
            ' the two boxes share one position, setting either moves both. With no match the first
            ' account is selected.
            iItem = cbCC_Num.FindStringExact(cDatosComp(0).Item(cbCC_Num.Tag))
            If iItem < 0 Then
                iItem = cbCC_Nom.FindStringExact(cDatosComp(0).Item(cbCC_Nom.Tag))
                If iItem < 0 Then
                    cbCC_Num.SelectedIndex = 0
                Else
                    cbCC_Nom.SelectedIndex = iItem
                End If
            Else
                cbCC_Num.SelectedIndex = iItem
            End If
            dtPeriodo.Value = cDatosComp(0).Item(dtPeriodo.Tag)
            fPeriodo = dtPeriodo.Value
            fPeriodo = DateSerial(fPeriodo.Year, fPeriodo.Month + 1, 1)
            fPeriodo = fPeriodo.AddDays(-1)
            lbSdoFinal.Text = "Saldo Finial :"
            ' fPeriodo ends as the first day of the shown entry's month, so a mid-March entry
            ' gives the first of March. A later new entry then defaults to that month.
            fPeriodo = dtPeriodo.Value
            fPeriodo = DateSerial(fPeriodo.Year, fPeriodo.Month, 1)
            lbSdoIni.Text = "Saldo Inicial :"

            Call subVerificarEstado()
        End If

        boEnProceso = False
        Return False
L0:
        If Err().Number Then sMsg = sMsg & vbNewLine & "Error # " & Err().Number & "; " & Err().Description
        MsgBox(sMsg, vbCritical + vbOKOnly, Me.Text)
        Resume L2
L2:
        ' Any load error leaves the form in SalirSinGrabar and returns True to the caller.
        iEstado = eTabla.SalirSinGrabar
        Return True
    End Function
    Private Function subGuardarDatos() As Boolean
        On Error GoTo L2
        Dim sCriterio As String = "", iItem As Integer, sAux As String
        Dim sMsg As String = "Error al guardar los datos del Balanza de comprobación"

        ' Drops uncommitted changes in the display DataSet. The save itself goes through a
        ' separate adapter further down.
        dsEMA_Bal.RejectChanges()
        ' Typing in an account box leaves it with no selected item, and Guardar on the toolbar
        ' leaves the focus there. The typed account is picked here, so its nature and final
        ' balance follow it before they are read.
        If iEstado = eTabla.Nuevo Then
            For Each cb As ComboBox In {cbCC_Num, cbCC_Nom}
                If cb.SelectedIndex < 0 Then cb.SelectedIndex = cb.FindStringExact(cb.Text)
            Next
        End If
        Dim dbSdoIni, dbDebe, dbHaber, dbSdoFin As Double
        ' All four money boxes are read as shown. The final balance is stored as it appears in
        ' txSdoFinal and is not recomputed here.
        For iItem = 1 To 4
            sAux = Choose(iItem, txSdoIni.Text, txDebe.Text, txHaber.Text, txSdoFinal.Text)
            dbSdoFin = CS_Numero(sAux)
            Select Case iItem
                Case 1
                    dbSdoIni = dbSdoFin
                Case 2
                    dbDebe = dbSdoFin
                Case 3
                    dbHaber = dbSdoFin
                Case 4
                    dbSdoFin = dbSdoFin
            End Select
        Next
        Dim cDatosComp() As DataRow
        Dim iBal As Long, iBalCta As Long
        If iEstado = eTabla.Nuevo Then
            ' For a new entry, pfrBal_Verif turns the picked date into the IdBalanza value, and
            ' the account's IdCta is found by its number.
            iBal = pfrBal_Verif(dtPeriodo.Value, 0)
            ' Quotes are doubled for the filter expression, so a typed O'Neil is searched as
            ' 'O''Neil'.
            cDatosComp = dsEMA_CC.Tables("Catalogo_Cuentas").Select("NumCta = '" & cbCC_Num.Text.Replace("'", "''") & "'")
            If cDatosComp.Length = 0 Then
                MsgBox("No se puede localizar la cuenta seleccionada", MsgBoxStyle.Critical, Me.Text)
                cbCC_Num.Select()
                Return True
            Else
                iBalCta = cDatosComp(0).Item("IdCta")
            End If
            cDatosComp = Nothing
            IdMovBal = 0
        End If
        Dim adapterEMA_BalMov As New OleDb.OleDbDataAdapter, dsEMA_BalMov As New DataSet
        If Not iEstado = eTabla.Nuevo Then
            ' An edit loads the one row by its key. A new entry loads any row with the same
            ' balance and account, and a non-empty result means that account is already in that
            ' period.
            sCriterio = "SELECT * FROM Balanza_Movimientos WHERE (IdMovBalanza = " & IdMovBal & ")"
        Else
            sCriterio = "SELECT * FROM Balanza_Movimientos WHERE (IdBalanza = " & iBal & " AND IdCta = " & iBalCta & ")"
        End If
        If pfrBal_Mov_DataSet(adapterEMA_BalMov, dsEMA_BalMov, sCriterio) Then Return True

        ' The command builder produces the insert, update and delete commands for the adapter's
        ' single-table SELECT, which Update needs.
        Dim cmbldr As New OleDb.OleDbCommandBuilder(adapterEMA_BalMov)
        Dim dtRowEMA As DataRow

        If Not iEstado = eTabla.Nuevo Then
            ' Rows.Find needs a primary key on the loaded table and returns Nothing when no row
            ' matches.
            dtRowEMA = dsEMA_BalMov.Tables("Balanza_Movimientos").Rows.Find(IdMovBal)
        Else
            If dsEMA_BalMov.Tables("Balanza_Movimientos").Rows.Count > 0 Then
                sMsg = "La cuenta: " & cbCC_Nom.Text & " ya ha sido asignada al período: " & pffFecha(fPeriodo, "FMA", True)
                GoTo L2
            Else
                dtRowEMA = dsEMA_BalMov.Tables("Balanza_Movimientos").NewRow
            End If
        End If

        dtRowEMA.BeginEdit()
        If iEstado = eTabla.Nuevo Then
            dtRowEMA.Item("IdBalanza") = iBal
            dtRowEMA.Item("IdCta") = iBalCta
        End If
        dtRowEMA.Item("SaldoIni") = dbSdoIni
        dtRowEMA.Item("Debe") = dbDebe
        dtRowEMA.Item("Haber") = dbHaber
        dtRowEMA.Item("SaldoFin") = dbSdoFin

        dtRowEMA.EndEdit()
        ' Only a new row needs adding. Update then sends the insert or update, and AcceptChanges
        ' marks the local copy as saved.
        If iEstado = eTabla.Nuevo Then dsEMA_BalMov.Tables("Balanza_Movimientos").Rows.Add(dtRowEMA)
        adapterEMA_BalMov.Update(dsEMA_BalMov, "Balanza_Movimientos")
        dsEMA_BalMov.AcceptChanges()
        If iEstado = eTabla.Nuevo Then
            ' The new key is read from the column named in txBal_ID's Tag.
            IdMovBal = dtRowEMA.Item(txBal_ID.Tag)

            ' If the key did not come back, the same balance-and-account query is run again and
            ' its first row gives the key. From here on, errors are ignored.
            If IdMovBal < 1 Then
                On Error Resume Next
                dsEMA_BalMov.Dispose() : dsEMA_BalMov = New DataSet
                adapterEMA_BalMov.Fill(dsEMA_BalMov, "Balanza_Movimientos")
                IdMovBal = dsEMA_BalMov.Tables("Balanza_Movimientos").Rows(0).Item("IdMovBalanza")
            End If
            ' dsEMA_Bal is refilled so the new entry shows up in the list and the navigation.
            dsEMA_Bal.Dispose() : dsEMA_Bal = New DataSet
            adapterEMA_Bal.Fill(dsEMA_Bal, "Balanza_Datos")
        End If

        If boAltaCta Then
            ' Going back to Listar first keeps frm_Close from asking about unsaved changes when
            ' the form closes right after.
            iEstado = eTabla.Listar
            boAltaCta = False

            Call subCtrIni()
            Me.Close()
            Return False
        Else
            ' pfaActualiza is told the change, then subCtrIni reloads everything and shows
            ' IdMovBal. Its failure flag becomes this method's result.
            Call pfaActualiza("Balanza_Cuenta", Me.Name)

            Return subCtrIni()
        End If
L2:
        ' Errors carry their number into the message.
        If Err().Number Then sMsg = sMsg & vbNewLine & "Error # " & Err().Number & "; " & Err().Description
        MsgBox(sMsg, vbCritical + vbOKOnly, Me.Text)
        ' The duplicate-account message comes here by GoTo, with no error to resume from.
        If Err().Number Then Resume L4
L4:
        Return True
    End Function
    Private Function subVerificarEstado() As Boolean
        On Error GoTo L0

        Dim ctr As Control
        For Each ctr In panel1.Controls
            With ctr
                Select Case .GetType()
                    Case GetType(TextBox)
                        With CType(ctr, TextBox)
                            ' The four money boxes can be edited in any mode other than Listar,
                            ' and their white or AliceBlue background shows which.
                            If CS_In(.Name, txSdoIni.Name, txDebe.Name, txHaber.Name, txSdoFinal.Name) Then
                                .ReadOnly = iEstado = eTabla.Listar
                                CType(ctr, TextBox).BackColor = IIf(iEstado > eTabla.Listar, Color.White, Color.AliceBlue)
                            Else
                                If .Name = txPeriodo.Name Then
                                    .ReadOnly = True
                                    .BackColor = Color.AliceBlue
                                    ' The read-only period text appears only in Modificar. A new
                                    ' entry uses dtPeriodo, and listing uses cbPeriodo.
                                    .Visible = iEstado = eTabla.Modificar
                                Else
                                    If .Name = txBal_ID.Name Then
                                        .ReadOnly = True
                                        .BackColor = Color.AliceBlue
                                        .Visible = False
                                        lbBal_ID.Visible = False
                                    Else
                                        .ReadOnly = True
                                        .BackColor = Color.AliceBlue
                                        If .Name = txCC_CASAT1.Name Or .Name = txCC_CASAT2.Name Or .Name = txAcredora.Name Then
                                            .Visible = True
                                        Else
                                            ' Group code, account code and nature always show. The
                                            ' other read-only boxes, such as the account number
                                            ' and name, hide in Nuevo, where the account combo
                                            ' boxes replace them.
                                            .Visible = Not iEstado = eTabla.Nuevo
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    Case GetType(ComboBox)
                        With CType(ctr, ComboBox)
                            .BackColor = Color.White
                            If .Name = cbCC_Num.Name Or .Name = cbCC_Nom.Name Then
                                .Visible = iEstado = eTabla.Nuevo
                                .Enabled = iEstado = eTabla.Nuevo
                            Else
                                .Visible = iEstado = eTabla.Listar
                                .Enabled = iEstado = eTabla.Listar
                            End If
                        End With
                End Select
            End With
        Next

        ' In add-account mode the date comes from gsTexto, so the picker shows but cannot be
        ' changed.
        dtPeriodo.Enabled = iEstado = eTabla.Nuevo And Not boAltaCta
        dtPeriodo.Visible = iEstado = eTabla.Nuevo
        dtPeriodo.CalendarTitleBackColor = IIf(iEstado > eTabla.Listar, Color.White, Color.AliceBlue)

        cmdGuardar.Visible = iEstado > eTabla.Listar
        cmdDeshacer.Visible = iEstado > eTabla.Listar
        cmdModificar.Visible = iEstado = eTabla.Listar
        ' Salir is disabled while editing, so leaving goes through Guardar or Deshacer.
        cmdSalir.Enabled = iEstado = eTabla.Listar

        ' iRegs is the last row index. With 5 rows and iReg at 4, Siguiente and Ultimo are
        ' disabled while Primero and Anterior stay enabled.
        Dim iRegs As Integer = dsEMA_Bal.Tables("Balanza_Datos").Rows.Count - 1
        cmdMov_Primero.Enabled = iReg > 0 And iEstado = eTabla.Listar
        cmdMov_Anterior.Enabled = iReg > 0 And iEstado = eTabla.Listar
        cmdMov_Siguiente.Enabled = iReg < iRegs And iEstado = eTabla.Listar
        cmdMov_Ultimo.Enabled = iReg < iRegs And iEstado = eTabla.Listar
        cmdEliminar.Enabled = iEstado = eTabla.Listar
        cmdNuevo.Enabled = iEstado = eTabla.Listar

        lbNuevo.Visible = iEstado = eTabla.Nuevo

        Return False
L0:
        MsgBox("Error al verificar el estado de los controles del Balanza de comprobación" & vbNewLine & "Error # " & Err().Number & "; " & Err().Description, MsgBoxStyle.Critical, Me.Text)
        Return True
    End Function
    Private Function subNuevoRegistro() As Boolean
        Dim Ctr As Control
        On Error GoTo L0

        ' Every TextBox in panel1 is cleared, and the key becomes -1 so subGuardarDatos treats the
        ' save as an insert.
        iEstado = eTabla.Nuevo
        For Each Ctr In panel1.Controls
            With Ctr
                If .GetType() Is GetType(TextBox) Then
                    CType(Ctr, TextBox).Text = ""
                End If
            End With
        Next
        IdMovBal = -1
        txBal_ID.Text = -1

        ' Needs at least one catalog account, since the first row's codes and nature are copied
        ' into the form.
        cbCC_Num.SelectedIndex = 0
        txCC_CASAT1.Text = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(0).Item("CodAgrup")
        txCC_CASAT2.Text = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(0).Item("Cta")

        txAcredora.Text = IIf(dsEMA_CC.Tables("Catalogo_Cuentas").Rows(0).Item(txAcredora.Tag), "Acreedora", "Deudora")
        txSdoIni.Text = "$ 0.00" : txDebe.Text = "$ 0.00"
        txHaber.Text = "$ 0.00" : txSdoFinal.Text = "$ 0.00"
        lbSdoIni.Text = "Saldo Inicial:"
        lbSdoFinal.Text = "Saldo Final:"
        ' fPeriodo has to lie within the picker's MinDate and MaxDate, or setting Value throws and
        ' the error message is shown.
        dtPeriodo.Value = fPeriodo

        Call subVerificarEstado()

        txCC_Num.Select()
        Return False
L0:
        MsgBox("Error al crear nuevo registro" & vbNewLine & "Error # " & Err().Number & "; " & Err().Description, MsgBoxStyle.Critical, Me.Text)
        Return True
    End Function
    Private Function subEliminarRegistro() As Boolean
        Dim adapterEMA_BalMov As New OleDb.OleDbDataAdapter, dsEMA_BalMov As New DataSet
        Dim sCriterio As String, iTo As Long
        On Error GoTo L0
        ' Deleting runs only while listing. Every early return gives True, including a user who
        ' declines.
        If Not iEstado = eTabla.Listar Then Return True

        sCriterio = "SELECT * FROM Balanza_Movimientos WHERE (IdMovBalanza = " & IdMovBal & ")"
        If pfrBal_Mov_DataSet(adapterEMA_BalMov, dsEMA_BalMov, sCriterio) Then Return True
        Dim cmbldr As New OleDb.OleDbCommandBuilder(adapterEMA_BalMov)

        ' The row is loaded again by key, so a row already gone from the database stops the delete
        ' silently.
        If dsEMA_BalMov.Tables("Balanza_Movimientos").Rows.Count < 1 Then Return True

        ' Counts the list before deleting, because dsEMA_Bal still holds the deleted row.
        iTo = dsEMA_Bal.Tables("Balanza_Datos").Rows.Count

        Dim dtRowEMA As DataRow
        dtRowEMA = dsEMA_BalMov.Tables("Balanza_Movimientos").Rows.Find(IdMovBal)
        If Not MsgBox("¿ Desea eliminar la cuenta: " & txCC_Num.Text & "  " & txCC_Nom.Text & " de la Balanza de comprobación del mes: " & txPeriodo.Text & " ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
            Return True
        End If

        dtRowEMA.Delete()
        adapterEMA_BalMov.Update(dsEMA_BalMov, "Balanza_Movimientos")
        dsEMA_BalMov.AcceptChanges()
        ' When the only entry was deleted, nothing is left to show and the form closes.
        If iTo < 2 Then
            Me.Close()
            Return True
        End If

        ' Shows what was the second-to-last row before the delete; with 5 rows that is index 3.
        ' When that row is the one deleted, the last row is shown instead.
        If dsEMA_Bal.Tables("Balanza_Datos").Rows(iTo - 2).Item("IdMovBalanza") = IdMovBal Then iTo += 1
        IdMovBal = dsEMA_Bal.Tables("Balanza_Datos").Rows(iTo - 2).Item("IdMovBalanza")
        ' The change is passed to pfaActualiza, then the form reloads and shows the chosen
        ' neighbour.
        Call pfaActualiza("Balanza_Cuenta", Me.Name)
        Call subCtrIni()

        Return False
L0:
        MsgBox("Error al eliminar el registro" & vbNewLine & "Error # " & Err().Number & "; " & Err().Description, MsgBoxStyle.Critical, Me.Text)
        ' After an error the form reloads, so the display again matches what is stored.
        Call subCtrIni()

        Return True
    End Function
    Public Sub subActualiza()
        ' Sets boPendiente only. The reload runs in frm_GotFocus once the form is listing.
        boPendiente = True
    End Sub
End Class

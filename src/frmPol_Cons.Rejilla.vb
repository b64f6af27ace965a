' Handles the journal-entry grid and its date field on this form: it imports XML invoices into the
' grid, binds both account columns to one table of postable accounts and keeps a row's account
' number and name cells on the same account id. It also moves the current cell when Enter is
' pressed. The Enter move is coded in three handlers that share one column rule.
' grd_PreviewKeyDown sets boKeyPress so that the KeyDown that follows swallows that Enter once
' instead of moving a second time. boEnProceso is raised while code writes to controls, so the
' combo selection handler ignores those changes. Closing asks before unsaved changes are lost
' outside query mode.
Partial Public Class frmPol_Cons
    Inherits System.Windows.Forms.Form

#Region "Declaraciones Generales"

#End Region

    Private Sub cmdXML_Click(sender As System.Object, e As System.EventArgs) Handles cmdXML.Click
        ' Does nothing in query mode, and needs a policy type before importing.
        If iEstado = ACE_ESTADO.CONSULTA Then Exit Sub

        ' With no type chosen, the list is opened and focused so the user can pick one right away.
        If cbTipoPoliza.SelectedIndex = Constantes.cCmbSinNada Then
            MsgBox("Debe de capturar el tipo de Póliza para poder continuar", MsgBoxStyle.Information, Me.Text)
            cbTipoPoliza.DroppedDown = True
            cbTipoPoliza.Select()
            Exit Sub
        End If

        ' Kept raised for the whole import so events fired by rebinding the grid skip their work;
        ' each exit below lowers it again.
        boEnProceso = True

        Dim aParam() As String = {}
        Dim aMov(3, 1) As String
        Dim iCFDI_Err As Integer = 0

        ' A True return from the import, or from the account load below, ends the click with
        ' nothing else changed on screen.
        If modEMA.pfrCFDI_ImportarXML(cbTipoPoliza.Text, AP_Ejercicio_Periodo, iCFDI, aCFDIs, grdPoliza, boDiarioVentas, Me.Name, IdCtaBanco, False) Then
            boEnProceso = False
            Exit Sub
        End If

        'Obtener todas las cuentas afectables
        If modEMA.pfrCC_DataSet3(dsCC, "Catalogo_Cuentas.Afectable = -1") Then
            boEnProceso = False
            Exit Sub
        End If

        ' Both account columns bind to the same table with IdCta as value member, so a row's
        ' number cell and name cell hold the same id and differ only in the text shown.
        Me.colNumCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        Me.colNumCuenta.DisplayMember = "NumCta"
        Me.colNumCuenta.ValueMember = "IdCta"

        Me.colNomCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        Me.colNomCuenta.DisplayMember = "NomCta"
        Me.colNomCuenta.ValueMember = "IdCta"

        txTipoPoliza.Text = cbTipoPoliza.Text
        ' The CFDI button shows once an invoice index is set (iCFDI >= 0) or in query mode. The
        ' type list is locked while an invoice or payment index is set, so the type cannot change
        ' under imported lines.
        cmdCFDI.Visible = iCFDI >= 0 Or iEstado = ACE_ESTADO.CONSULTA
        cbTipoPoliza.Enabled = iCFDI < 0 And iPagos < 0
        ' The second save button appears only for a Diario policy with an imported invoice; its
        ' caption says Ingreso when boDiarioVentas is set, otherwise Egreso.
        cmdGuardar2.Visible = iCFDI >= 0 And cbTipoPoliza.Text = "Diario"
        cmdGuardar2.Enabled = iCFDI >= 0
        cmdGuardar2.Text = "Guardar y crear Póliza de " & IIf(boDiarioVentas, "Ingreso", "Egreso")


        subVerificarEstado(False)

        'Realizar totales

        subVerificarTotales(0, 0)

        ' For Egreso the SAT payment handler runs with the same sender and args, still inside the
        ' boEnProceso window.
        If cbTipoPoliza.Text = "Egreso" Then
            cmdSAT_Pago_Click(sender, e)
        End If


        boEnProceso = False

    End Sub

#Region "Fecha"
    ''' <summary>
    ''' The label name comes from the picker's name: "lb" plus everything from the third character,
    ''' so dtFecha gives lbFecha. A trailing 1 or 2 is dropped, so dtFecha1 and dtFecha2 share
    ''' lbFecha.
    ''' </summary>
    Private Sub dt_GotFocus(sender As Object, e As System.EventArgs) Handles dtFecha.GotFocus
        Dim dtX As DateTimePicker = CType(sender, DateTimePicker)  'Siempre se toma como DateTimePicker
        Dim sName As String = "lb" & Mid(dtX.Name, 3)

        If Mid(sName, sName.Length) = "1" Or Mid(sName, sName.Length) = "2" Then
            sName = Mid(sName, 1, sName.Length - 1)
        End If


        Dim lbDesc As Label = CType(dtX.Parent.Controls(sName), Label)
        ' The label gets the "Az2" style while the picker has focus; dt_LostFocus puts back "Neg".
        pfcTx_Foco(lbDesc, "Az2", False, Nothing, False, Nothing, 0, 0)

    End Sub

    Private Sub dt_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dtFecha.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub

        ' KeyCode carries no modifiers, so Shift+Enter passes the check above and moves focus to
        ' the previous control instead of the next.
        Dim bBackTab As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
        Me.SelectNextControl(CType(Me.ActiveControl, DateTimePicker), Not bBackTab, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub dt_LostFocus(sender As Object, e As System.EventArgs) Handles dtFecha.LostFocus
        Dim dtX As DateTimePicker = CType(sender, DateTimePicker)  'Siempre se toma como DateTimePicker
        Dim sName As String = "lb" & Mid(dtX.Name, 3)

        If Mid(sName, sName.Length) = "1" Or Mid(sName, sName.Length) = "2" Then
            sName = Mid(sName, 1, sName.Length - 1)
        End If

        Dim lbDesc As Label = CType(dtX.Parent.Controls(sName), Label)
        pfcTx_Foco(lbDesc, "Neg", False, Nothing, False, Nothing, 0, 0)
        ' Validation runs again on leaving; dtFecha_Validating never reads its event args, so
        ' passing Nothing is harmless.
        Dim ev As System.ComponentModel.CancelEventArgs = Nothing
        dtFecha_Validating(sender, ev)

    End Sub


    ''' <summary>
    ''' Rebuilds the date text. Only when that text changes, and the fiscal year is not of a fixed
    ''' period (AP_Ejercicio_PerTipo = 0), is the period set to the picked month and the next policy
    ''' number and period text fetched again.
    ''' </summary>
    Private Sub dtFecha_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles dtFecha.Validating
        If iEstado = ACE_ESTADO.CONSULTA Then Exit Sub
        boEnProceso = True

        Dim dtFecha As DateTime = Me.dtFecha.Value()
        Dim sFecha As String = pffFecha(dtFecha, "FSL", True)
        If txFecha.Text <> sFecha Then
            txFecha.Text = sFecha
            'Puesto agregado, por que hay que recordar cambiar el Num de Poliza
            If AP_Ejercicio_PerTipo = 0 Then  'Si el Ejercicio no es específico revisar el periodo, y cambiarlo
                AP_Ejercicio_Periodo = dtFecha.Month
                pfrEM_Periodo()

                'Ahora obtener el número de la Póliza siguiente y mostrarlo
                Dim lNumPoliza As Long = pfrPol_Numero(CType(cbTipoPoliza.SelectedValue, String), -1)
                ' The number is shown with thousands separators, e.g. 1234 becomes "1,234".
                sFecha = Format(lNumPoliza, "#,##0")
                If txNumPoliza.Text <> sFecha Then txNumPoliza.Text = sFecha

                txPeriodo.Text = pfrPol_PeriodoTxt(False, #1/1/1900#, #1/1/1900#)
            End If

        End If

        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Repeats the steps of dtFecha_Validating. Whichever handler runs first updates txFecha, so
    ''' the other sees equal text and skips the renumbering.
    ''' </summary>
    Private Sub dtFecha_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtFecha.ValueChanged
        If iEstado = ACE_ESTADO.CONSULTA Then Exit Sub
        boEnProceso = True
        Dim dtFecha As DateTime = Me.dtFecha.Value()
        Dim sFecha As String = pffFecha(dtFecha, "FSL", True)
        If txFecha.Text <> sFecha Then
            txFecha.Text = sFecha
            'Puesto agregado, por que hay que recordar cambiar el Num de Poliza
            If AP_Ejercicio_PerTipo = 0 Then  'Si el Ejercicio no es específico revisar el periodo, y cambiarlo
                AP_Ejercicio_Periodo = dtFecha.Month
                pfrEM_Periodo()

                'Ahora obtener el número de la Póliza siguiente y mostrarlo
                Dim lNumPoliza As Long = pfrPol_Numero(CType(cbTipoPoliza.SelectedValue, String), -1)
                sFecha = Format(lNumPoliza, "#,##0")
                If txNumPoliza.Text <> sFecha Then txNumPoliza.Text = sFecha

                txPeriodo.Text = pfrPol_PeriodoTxt(False, #1/1/1900#, #1/1/1900#)
            End If
        End If

        boEnProceso = False
    End Sub

#End Region
#Region "Otras - Procs Privados"


#End Region

    ''' <summary>
    ''' Outside query mode with boGuardado False, any answer but Yes cancels the close and leaves
    ''' the menu item checked.
    ''' </summary>
    Private Sub frmPol_Cons_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'se debe de pedir permiso si se realizaron cambios
        If iEstado <> ACE_ESTADO.CONSULTA And boGuardado = False Then
            If MsgBox("No se han guardado las modificaciones realizadas a la pantalla de " & Me.Text & vbCrLf & "¿ Desea salir sin guardar las modificaciones realizadas ?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, Me.Text) <> vbYes Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        frmAP_Menu.tsmi_Pol_Cons.Checked = False

    End Sub

    ''' <summary>
    ''' boGuardado starts True. When subCtrIni(True) returns True, every panel and the toolbar are
    ''' hidden and Timer1 is started. Otherwise the form is sized and the menu item is checked.
    ''' </summary>
    Private Sub frmPol_Cons_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        On Error GoTo ErrorHandler

        boGuardado = True

        If subCtrIni(True) = True Then
            'Ocultar todos los paneles de contenido
            For Each pan As Panel In Me.Controls.OfType(Of Panel)()
                pan.Visible = False
            Next

            ts1.Visible = False

            Timer1.Enabled = True
        Else
            boGuardado = False

            ' The form is narrowed to the header controls' widths plus 35 only when the menu form
            ' is wider. For example, 300+100+12+80+200+35 gives 727.
            If frmAP_Menu.Width > cmdCambioFecha.Left + cmdCambioFecha.Width + lbTipoPoliza.Left + lbPeriodo.Width + Me.txPeriodo.Width + 35 Then
                Me.Width = cmdCambioFecha.Left + cmdCambioFecha.Width + lbTipoPoliza.Left + lbPeriodo.Width + Me.txPeriodo.Width + 35
                Timer2.Enabled = True
            End If
            Me.frmPol_Cons_Resize(sender, e)

            frmAP_Menu.tsmi_Pol_Cons.Checked = True
        End If


        Exit Sub
' Error 94 (invalid use of Null) resumes at the next statement; any other error shows its number
' and text, then subCtrIni(False) runs.
ErrorHandler:
        If Err.Number = 94 Then  'err Cuando se usa la funci?n inv?lida Null
            Resume Next
        End If

        MsgBox("Error al cargar los datos de la pantalla " & Me.Text & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Me.Text) 'muestra el error


        Call subCtrIni(False)


    End Sub

#Region "Subs para Actualizar la variable de Estado"
    ''' <summary>
    ''' Skipped while code is writing cells or in query mode, so only user picks copy the account.
    ''' </summary>
    Private Sub grd_cb_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        If boEnProceso Or iEstado = ACE_ESTADO.CONSULTA Then Exit Sub
        Dim cbX As ComboBox = CType(sender, ComboBox)
        If cbX.Items.Count < 0 Then Exit Sub
        If cbX.SelectedIndex < 0 Then Exit Sub

        Dim iFila As Integer = cbX.SelectedIndex
        If iFila < 0 Then Exit Sub

        ' While the list is still binding, SelectedValue can be the whole DataRowView instead of
        ' an IdCta; that case is ignored.
        If cbX.SelectedValue.ToString = "System.Data.DataRowView" Then
            Exit Sub  'No hacer nada
        End If

        ' The row written is the grid's current row; the combo's index only served the guards
        ' above.
        iFila = grdPoliza.CurrentRow.Index
        Try
            boEnProceso = True

            ' Both account cells get the same IdCta, so choosing by number or by name keeps the
            ' other column matched.
            ' The id goes in as text: Mono parses the text of the cell being edited with the
            ' converter of the value it holds (see grdPoliza_EditingControlShowing).
            If cbX.SelectedValue <> grdPoliza.Rows(iFila).Cells(colNomCuenta.Name).Value Then grdPoliza.Rows(iFila).Cells(colNomCuenta.Name).Value = cbX.SelectedValue.ToString
            If cbX.SelectedValue <> grdPoliza.Rows(iFila).Cells(colNumCuenta.Name).Value Then grdPoliza.Rows(iFila).Cells(colNumCuenta.Name).Value = cbX.SelectedValue.ToString

            boEnProceso = False

            ' Hands the row and target column to Timer4 to act on after this event has returned.
            iFilaSelect = iFila
            sCampoTab = colConcepto.Name  'Ordenar seleccionar hasta el final
            Timer4.Enabled = True

        Catch Ex As Exception
            MsgBox("Error al validar los datos de la selección de la cuenta" & Ex.Message, MsgBoxStyle.Critical, Me.Text)
            boEnProceso = False
        End Try

    End Sub

    Private Sub grd_cb_DropDown(sender As Object, e As System.EventArgs)
        If boEnProceso = True Then Exit Sub

    End Sub

#End Region

    ''' <summary>
    ''' Every data error marks the cell. For an account column, both account cells of the row are
    ''' cleared so they stay paired, and the message is shown only once while boErrorDatos is False.
    ''' </summary>
    Private Sub grdPoliza_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles grdPoliza.DataError
        Dim dgv As DataGridView = CType(sender, DataGridView)

        dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos"
        If e.ColumnIndex = Me.colNumCuenta.Index Or e.ColumnIndex = Me.colNomCuenta.Index Then
            dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos, la cuenta no existe o ya no es válida"

            grdPoliza.Rows(e.RowIndex).Cells(colNumCuenta.Name).Value = Nothing
            grdPoliza.Rows(e.RowIndex).Cells(colNomCuenta.Name).Value = Nothing

            If boErrorDatos = False Then
                MsgBox("No se puede localizar la cuenta afectable relacionada con el movimiento", MsgBoxStyle.Critical, Me.Text)
                boErrorDatos = True
            End If
        End If

        ' Keeps the grid from raising the error after it has been handled here.
        e.ThrowException = False
        Exit Sub
    End Sub


    ''' <summary>
    ''' Enter handler for the editing controls. A forward move goes one column right, but from
    ''' colDebe with a value it skips one more column. Past the last column it goes to colNumCuenta
    ''' on the next row, and past the last row it wraps to row 0.
    ''' </summary>
    Private Sub grd_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Dim iCol As Integer
        If e.KeyCode = Keys.Enter Then

            ' When grd_PreviewKeyDown has already moved the cell for this Enter, the key is eaten
            ' and the flag is cleared.
            If boKeyPress = True Then
                e.Handled = True
                e.SuppressKeyPress = True
                boKeyPress = False
                Exit Sub
            End If

            Dim bBackTab As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift


            Dim i As Integer = grdPoliza.CurrentCell.RowIndex
            Dim j As Integer = grdPoliza.CurrentCell.ColumnIndex

            ' A backward move goes one column left and stops at column 1.
            If bBackTab = True Then
                j = j - 1
                If j < 1 Then j = 1
            Else
                If j = colDebe.Index Then
                    If Not IsNothing(grdPoliza.CurrentCell.Value) AndAlso grdPoliza.CurrentCell.Value.ToString <> "" Then
                        j = j + 2
                    Else
                        j = j + 1
                    End If
                Else
                    j = j + 1
                End If

                ' Example with 5 columns and colDebe at 3 holding a value: j becomes 5, so it goes
                ' to colNumCuenta on row i+1. From the last row, i then equals RowCount and wraps
                ' to 0 below.
                If j >= grdPoliza.ColumnCount Then
                    j = colNumCuenta.Index
                    If grdPoliza.RowCount > i Then
                        i = i + 1
                    End If
                End If
            End If

            If i > grdPoliza.RowCount - 1 Then
                i = 0
            End If

            grdPoliza.CurrentCell = grdPoliza.Rows(i).Cells(j)

            e.Handled = True
            e.SuppressKeyPress = True

        End If

    End Sub

    Private Sub grdPoliza_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdPoliza.KeyUp


    End Sub

    ''' <summary>
    ''' Only a plain Enter gets past the next check (KeyData includes modifiers), so bBackTab is
    ''' False here and the move is always forward.
    ''' </summary>
    Private Sub grd_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs)

        If e.KeyData <> Keys.Enter Then Exit Sub

        Dim bBackTab As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift


        Dim i As Integer = grdPoliza.CurrentCell.RowIndex
        Dim j As Integer = grdPoliza.CurrentCell.ColumnIndex

        If bBackTab = True Then
            j = j - 1
            If j < 1 Then j = 1
        Else
            If j = colDebe.Index Then
                'Esto, quiere decir que lo ultimo que recuerdo que venia era algun numero o letra a imprimir, por eso corto la letra o
                'el numero por eso sumo 2, si quede probando por esta raz?n se puede medificar
                If Not IsNothing(grdPoliza.CurrentCell.Value) AndAlso grdPoliza.CurrentCell.Value.ToString <> "" Then
                    j = j + 2
                Else
                    j = j + 1
                End If
            Else
                j = j + 1
            End If

            If j >= grdPoliza.ColumnCount Then
                j = colNumCuenta.Index
                If grdPoliza.RowCount > i Then
                    i = i + 1
                End If
            End If
        End If

        ' Marks Enter as an input key for the editing control. boKeyPress makes the KeyDown that
        ' follows swallow it, and Timer3 is started alongside.
        e.IsInputKey = True
        boKeyPress = True
        Timer3.Enabled = True

        If i > grdPoliza.RowCount - 1 Then
            i = 0
        End If

        grdPoliza.CurrentCell = grdPoliza.Rows(i).Cells(j)


    End Sub

    ''' <summary>
    ''' Validating of the text editor runs the whole-grid validation with the same args.
    ''' </summary>
    Private Sub grd_tx_CellValidating(sender As System.Object, e As System.ComponentModel.CancelEventArgs)
        grdPoliza_Validating(sender, e)
    End Sub



    ''' <summary>
    ''' The editor's focus events reuse the cell handlers; both read only CurrentCell, never their
    ''' args, so Nothing is passed.
    ''' </summary>
    Private Sub grd_tx_Enter(sender As System.Object, e As System.EventArgs)
        grdPoliza_CellEnter(sender, Nothing)
    End Sub

    Private Sub grd_tx_Leave(sender As System.Object, e As System.EventArgs)
        grdPoliza_CellLeave(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Acts only on a filled account cell. The id in colNumCuenta (IdCta) is passed to the
    ''' account-catalog form, which is brought forward if open or else shown as a child of
    ''' frmAP_Menu.
    ''' </summary>
    Private Sub grdPoliza_CellDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdPoliza.CellDoubleClick
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.CurrentCell.Value Is Nothing Then Exit Sub
        If e.ColumnIndex <> colNumCuenta.Index And e.ColumnIndex <> colNomCuenta.Index Then Exit Sub
        If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value Is Nothing Then Exit Sub

        Dim iCta As Integer = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value
        If Application.OpenForms.OfType(Of Form).Contains(frmCC_Consulta) Then
            frmCC_Consulta.Select()
        Else
            frmCC_Consulta.MdiParent = frmAP_Menu
            frmCC_Consulta.Show()
        End If
        frmCC_Consulta.subSelecciona(iCta)

    End Sub


    ''' <summary>
    ''' Skipped when raised by a combo; otherwise the typed account check runs first, and the grid
    ''' validation runs only if that check did not cancel.
    ''' </summary>
    Private Sub grdPoliza_CellValidating(sender As System.Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grdPoliza.CellValidating
        If TypeOf sender Is ComboBox Then Exit Sub
        ' A typed account becomes its id; text that is no account is refused.
        subPol_CuentaTecleadaId(grdPoliza, e, dsCC, colNumCuenta, colNomCuenta)
        If e.Cancel Then Exit Sub
        grdPoliza_Validating(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Mono's combo cell shows the value it holds, not the list's text for it: the account id is
    ''' shown as its account's number or name.
    ''' </summary>
    Private Sub grdPoliza_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grdPoliza.CellFormatting
        subPol_CuentaFormato(e, dsCC, colNumCuenta, colNomCuenta)
    End Sub

    ''' <summary>
    ''' The grid reuses its editing controls, so each handler is removed before it is added; this
    ''' keeps one subscription per handler however often editing starts.
    ''' </summary>
    Private Sub grdPoliza_EditingControlShowing(sender As System.Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdPoliza.EditingControlShowing

        If e.Control Is Nothing Then Exit Sub

        If TypeOf e.Control Is ComboBox Then
            Dim cbX As ComboBox = TryCast(e.Control, ComboBox)

            ' DropDown style lets the user type an account, which grdPoliza_CellValidating then
            ' turns into an id.
            cbX.DropDownStyle = ComboBoxStyle.DropDown
            subPol_CuentaEditor(cbX, grdPoliza.CurrentCell, boEnProceso, True)
            If cbX IsNot Nothing Then
                RemoveHandler cbX.SelectedIndexChanged, New EventHandler(AddressOf grd_cb_SelectedIndexChanged)
                AddHandler cbX.SelectedIndexChanged, New EventHandler(AddressOf grd_cb_SelectedIndexChanged)

                RemoveHandler cbX.KeyDown, New KeyEventHandler(AddressOf grd_KeyDown)
                AddHandler cbX.KeyDown, New KeyEventHandler(AddressOf grd_KeyDown)

                RemoveHandler cbX.DropDown, New EventHandler(AddressOf grd_cb_DropDown)
                AddHandler cbX.DropDown, New EventHandler(AddressOf grd_cb_DropDown)

                ' Cyan matches the color grdPoliza_CellEnter gives the current cell.
                cbX.BackColor = Color.Cyan

            End If


        ElseIf TypeOf e.Control Is DataGridViewTextBoxEditingControl Then

            Dim tx = TryCast(e.Control, DataGridViewTextBoxEditingControl)  'Control del grid que se presenta o el grid

            If tx IsNot Nothing Then
                'textbox
                RemoveHandler tx.KeyDown, New KeyEventHandler(AddressOf grd_KeyDown)
                AddHandler tx.KeyDown, New KeyEventHandler(AddressOf grd_KeyDown)

                RemoveHandler tx.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf grd_PreviewKeyDown)
                AddHandler tx.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf grd_PreviewKeyDown)


                RemoveHandler tx.Validating, New System.ComponentModel.CancelEventHandler(AddressOf grd_tx_CellValidating)
                AddHandler tx.Validating, New System.ComponentModel.CancelEventHandler(AddressOf grd_tx_CellValidating)

                RemoveHandler tx.GotFocus, New EventHandler(AddressOf grd_tx_Enter)
                AddHandler tx.GotFocus, New EventHandler(AddressOf grd_tx_Enter)

                RemoveHandler tx.LostFocus, New EventHandler(AddressOf grd_tx_Leave)
                AddHandler tx.LostFocus, New EventHandler(AddressOf grd_tx_Leave)

                RemoveHandler tx.KeyPress, New KeyPressEventHandler(AddressOf tx_KeyPress)
                AddHandler tx.KeyPress, New KeyPressEventHandler(AddressOf tx_KeyPress)

                tx.BackColor = Color.Cyan

            End If

        End If

    End Sub

    ''' <summary>
    ''' Keeps the totals under their columns. txTot_Poliza2 takes colHaber's width, right-aligned 10
    ''' px inside the panel; txTot_Poliza1 sits 1 px to its left with colDebe's width. For example,
    ''' a panel of 800 and colHaber of 100 give Left 690; colDebe of 110 then gives Left 579.
    ''' </summary>
    Private Sub grdPoliza_ColumnWidthChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles grdPoliza.ColumnWidthChanged

        If e.Column.Name = colDebe.Name Or e.Column.Name = colHaber.Name Then

            txTot_Poliza2.Width = colHaber.Width
            txTot_Poliza2.Left = panPol_Totales.Width - 10 - txTot_Poliza2.Width

            txTot_Poliza1.Width = colDebe.Width
            txTot_Poliza1.Left = txTot_Poliza2.Left - 1 - txTot_Poliza1.Width

            lbTot_Poliza.Left = txTot_Poliza1.Left - 1 - lbTot_Poliza.Width
            lbDiferencia.Left = lbTot_Poliza.Left

            txDiferencia1.Width = txTot_Poliza1.Width
            txDiferencia1.Left = txTot_Poliza1.Left

            txDiferencia2.Width = txTot_Poliza2.Width
            txDiferencia2.Left = txTot_Poliza2.Left
        End If

    End Sub

    ''' <summary>
    ''' subVerificarEstado runs before the null check, so it runs even with no current cell.
    ''' </summary>
    Private Sub grdPoliza_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdPoliza.CellEnter
        subVerificarEstado(False)

        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        'Cambiar el color de la Celda actual
        grdPoliza.CurrentCell.Style.BackColor = Color.Cyan


    End Sub

    ''' <summary>
    ''' Restores the cell color by copying another cell in the same row: the last column, or the one
    ''' left of it when leaving the last column. With 6 columns, leaving column 2 copies column 5,
    ''' and leaving column 5 copies column 4.
    ''' </summary>
    Private Sub grdPoliza_CellLeave(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdPoliza.CellLeave
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub

        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iRen As Integer = grdPoliza.CurrentCell.RowIndex

        If iCol + 1 >= grdPoliza.ColumnCount Then
            iCol = iCol - 1
        Else
            iCol = grdPoliza.ColumnCount - 1
        End If

        grdPoliza.CurrentCell.Style.BackColor = grdPoliza.Rows(iRen).Cells(iCol).Style.BackColor

    End Sub


    ''' <summary>
    ''' Same Enter move as grd_KeyDown, for when the grid itself has focus rather than an editing
    ''' control.
    ''' </summary>
    Private Sub grdPoliza_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdPoliza.KeyDown
        Dim iCol As Integer
        If e.KeyCode = Keys.Enter Then

            If boKeyPress = True Then
                e.Handled = True
                e.SuppressKeyPress = True
                boKeyPress = False
                Exit Sub
            End If

            Dim bBackTab As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift


            Dim i As Integer = grdPoliza.CurrentCell.RowIndex
            Dim j As Integer = grdPoliza.CurrentCell.ColumnIndex

            If bBackTab = True Then
                j = j - 1
                If j < 1 Then j = 1
            Else
                If j = colDebe.Index Then
                    If Not IsNothing(grdPoliza.CurrentCell.Value) AndAlso grdPoliza.CurrentCell.Value.ToString <> "" Then
                        j = j + 2
                    Else
                        j = j + 1
                    End If
                Else
                    j = j + 1
                End If

                If j >= grdPoliza.ColumnCount Then
                    j = colNumCuenta.Index
                    If grdPoliza.RowCount > i Then
                        i = i + 1
                    End If
                End If
            End If


            If i > grdPoliza.RowCount - 1 Then
                i = 0
            End If


            grdPoliza.CurrentCell = grdPoliza.Rows(i).Cells(j)

            e.Handled = True
            e.SuppressKeyPress = True

        End If


    End Sub

End Class

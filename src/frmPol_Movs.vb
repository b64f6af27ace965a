' Shows the movements of one policy in a grid so the user can tick which ones to return to the
' caller. The caller's request and this form's answer both travel through the shared string
' modACE_Comun.gsTexto. On load it reads "FormName||IdPoliza||policy text||UUID||filter flag" from
' it. It then fills dsPolMov through pfrPolMovCC_DataSet5 and copies the rows into grdPoliza. On
' closing it writes "-" for cancel, or "Guardar" followed by "||id" for each ticked row. subCtrIni
' returns True on failure, and both the load handler and the "show all" checkbox reuse it to
' rebuild the grid.
Imports ACE_X
Public Class frmPol_Movs
    Dim boEnProceso As Boolean = False
    Dim IdPoliza As Long
    Dim sFiltroMovs As String
    ''' <summary>
    ''' True restricts the query to movements without a linked CFDI; the opening string sets it
    ''' first, and chkMostrarTodos later overrides it.
    ''' </summary>
    Dim boSinCFDI As Boolean = True

    Private Sub chkMostrarTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkMostrarTodos.CheckedChanged
        ' Ticking "show all" drops the CFDI filter; passing False reloads with the IdPoliza and
        ' sUUID already kept, without reparsing gsTexto.
        boSinCFDI = Not chkMostrarTodos.Checked
        subCtrIni(False)
    End Sub

    Private Sub cmdCopiar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCopiar.Click
        ' A control with text is copied whole; only the grid, which has no text of its own, falls
        ' back to its current cell's formatted value, and anything else beeps.
        If Me.ActiveControl.Text Is Nothing OrElse Me.ActiveControl.Text = "" Then
            If Me.ActiveControl.Name = grdPoliza.Name Then
                With CType(Me.ActiveControl, DataGridView)
                    If .CurrentCell IsNot Nothing AndAlso .CurrentCell.FormattedValue IsNot Nothing AndAlso _
                     .CurrentCell.FormattedValue.ToString <> "" Then
                        Clipboard.Clear()
                        Clipboard.SetText(.CurrentCell.FormattedValue.ToString)
                    Else
                        Beep()
                    End If
                End With
            Else
                Beep()
            End If
        Else
            Clipboard.Clear()
            Clipboard.SetText(Me.ActiveControl.Text)
        End If
    End Sub
    ''' <summary>
    ''' dsPolMov is refilled by each subCtrIni call and also read by subVerificarEstado; sUUID keeps
    ''' the UUID from the opening string for later reloads.
    ''' </summary>
    Dim dsPolMov As New DataSet : Dim sUUID As String
    Private Sub cmdCortar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCortar.Click
        If Me.ActiveControl.Text Is Nothing OrElse Me.ActiveControl.Text = "" Then
            If Me.ActiveControl.Name = grdPoliza.Name Then
                With CType(Me.ActiveControl, DataGridView)
                    If .CurrentCell IsNot Nothing AndAlso .CurrentCell.FormattedValue IsNot Nothing AndAlso _
                     .CurrentCell.FormattedValue.ToString <> "" Then
                        Clipboard.Clear()
                        Clipboard.SetText(.CurrentCell.FormattedValue.ToString)
                    Else
                        Beep()
                    End If
                End With
            Else
                Beep()
            End If
        Else
            Clipboard.Clear()
            Clipboard.SetText(Me.ActiveControl.Text)
            ' Same rules as copy, except that a control with text is also emptied when it is
            ' enabled; a grid cell is only copied, never cleared.
            If Me.ActiveControl.Enabled Then
                Me.ActiveControl.Text = ""
            End If
        End If
    End Sub

    Private Sub cmdDeshacer_Click(sender As System.Object, e As System.EventArgs) Handles cmdDeshacer.Click
        ' "-" tells the caller that nothing was chosen.
        modACE_Comun.gsTexto = "-"
        Me.Close()
    End Sub

    Private Sub cmdGuardar_Click(sender As System.Object, e As System.EventArgs) Handles cmdGuardar.Click
        modACE_Comun.gsTexto = "Guardar"
        ' Moving the current cell off a checkbox ends any edit in progress, so its value is
        ' committed before the loop below reads the Seleccionar cells.
        If grdPoliza.RowCount > 0 Then grdPoliza.CurrentCell = grdPoliza.Rows.Item(0).Cells(colConcepto.Index)
        modEMA.pfrEM_Config_Guardar("CFDI_ConcM", If(chkModReferencia.Checked, "Si", "No"))
        For i = 0 To grdPoliza.Rows.Count - 1
            ' CBool accepts every value this form stores: True from loading, -1 from select-all
            ' and 0 from clear. For example, ticked rows with ids 15 and 22 give
            ' "Guardar||15||22".
            If CBool(grdPoliza.Rows.Item(i).Cells(colSeleccionar.Name).Value) Then
                modACE_Comun.gsTexto = modACE_Comun.gsTexto & "||" & grdPoliza.Rows.Item(i).Cells(colIdMovPol.Name).Value
            End If
        Next
        Me.Close()
    End Sub

    Private Sub cmdMov_Anterior_Click(sender As System.Object, e As System.EventArgs)
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFil As Integer = grdPoliza.CurrentCell.RowIndex
        If iFil = 0 Then Exit Sub Else iFil -= 1
        grdPoliza.Rows(iFil).Cells(iCol).Selected = True
        subVerificarEstado(False)
    End Sub

    Private Sub cmdMov_Primero_Click(sender As System.Object, e As System.EventArgs)
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFil As Integer = grdPoliza.CurrentCell.RowIndex
        If iFil = 0 Then Exit Sub Else iFil = 0
        grdPoliza.Rows(iFil).Cells(iCol).Selected = True
        subVerificarEstado(False)
    End Sub

    Private Sub cmdMov_Siguiente_Click(sender As System.Object, e As System.EventArgs)
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFil As Integer = grdPoliza.CurrentCell.RowIndex
        If iFil = grdPoliza.Rows.Count - 1 Then Exit Sub Else iFil += 1
        grdPoliza.Rows(iFil).Cells(iCol).Selected = True
        subVerificarEstado(False)
    End Sub

    Private Sub cmdMov_Ultimo_Click(sender As System.Object, e As System.EventArgs)
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdPoliza.CurrentCell.ColumnIndex
        Dim iFil As Integer = grdPoliza.CurrentCell.RowIndex
        If iFil = grdPoliza.Rows.Count - 1 Then Exit Sub Else iFil = grdPoliza.Rows.Count - 1
        grdPoliza.Rows(iFil).Cells(iCol).Selected = True
        subVerificarEstado(False)
    End Sub

    Private Sub cmdPegar_Click(sender As System.Object, e As System.EventArgs) Handles cmdPegar.Click
        If Me.ActiveControl.Enabled Then
            Me.ActiveControl.Text = Clipboard.GetText
        End If
    End Sub

    Private Sub cmdSalir_Click(sender As System.Object, e As System.EventArgs) Handles cmdSalir.Click
        modACE_Comun.gsTexto = "-"
        Me.Close()
    End Sub

    Private Sub cmdSelecc_Quitar_Click(sender As System.Object, e As System.EventArgs) Handles cmdSelecc_Quitar.Click
        Dim iNum As Int16 = 0
        For i = iNum To grdPoliza.Rows.Count - 1
            ' 0 and -1 are what CBool in cmdGuardar_Click reads as unticked and ticked.
            grdPoliza.Rows.Item(i).Cells(colSeleccionar.Name).Value = 0
        Next i
    End Sub

    Private Sub cmdSelecc_Todos_Click(sender As System.Object, e As System.EventArgs) Handles cmdSelecc_Todos.Click
        Dim iNum As Int16 = grdPoliza.Rows.Count - 1
        For i = 0 To iNum
            grdPoliza.Rows.Item(i).Cells(colSeleccionar.Name).Value = -1
        Next i
    End Sub

    Private Sub frmPol_Alta_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        ' subCtrIni returns True when loading failed, so the form is left as it is; on success the
        ' panels and toolbar are hidden and Timer1 is started.
        If subCtrIni(True) Then Exit Sub
        For Each oCtr As Panel In Me.Controls.OfType(Of Panel)
            oCtr.Visible = False
        Next
        ts1.Visible = False
        Timer1.Enabled = True
        Exit Sub
' Error 94 resumes at the next statement; any other error is shown and the load stops.
L0:     If Err.Number = 94 Then Resume Next
        MsgBox("Error al cargar los datos de la pantalla " & Me.Text & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Exit Sub
        Resume
    End Sub

    Private Sub grdPoliza_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdPoliza.CellEnter
        subVerificarEstado(False)
    End Sub

    Private Sub grdPoliza_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdPoliza.DataError
        Dim dgvLocal As DataGridView = CType(sender, DataGridView)
        dgvLocal.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos"
        If e.ColumnIndex = colNumCuenta.Index Or e.ColumnIndex = colNomCuenta.Index Then
            dgvLocal.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos, la cuenta no existe o ya no es válida"
            ' A cell with an unusable account value clears both the account number and name of
            ' that row, so the two columns stay consistent.
            grdPoliza.Rows(e.RowIndex).Cells(colNumCuenta.Name).Value = Nothing
            grdPoliza.Rows(e.RowIndex).Cells(colNomCuenta.Name).Value = Nothing
        End If
        ' Marks the error as handled, so the grid shows only the cell's error text and raises no
        ' exception.
        e.ThrowException = False
    End Sub

    Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txPoliza.GotFocus, txUUID.GotFocus
        Dim oTextBox As TextBox = CType(sender, TextBox)
        ' The matching label name comes from the text box name minus its two-letter prefix, so
        ' "txPoliza" gives "lbPoliza"; each such label must sit in the same parent as its text
        ' box.
        Dim sNomLb As String = "lb" & Mid(oTextBox.Name, 3)
        Dim oLabel As Label = CType(oTextBox.Parent.Controls.Item(sNomLb), Label)
        pfcTx_Foco(oLabel, "Az2", True, oTextBox, False, Nothing, 0, 0)
    End Sub
    Private Sub tx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txPoliza.KeyDown, txUUID.KeyDown
        ' Enter moves to the next control and Shift+Enter to the previous one; suppressing the key
        ' keeps it from reaching the text box.
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim boEsShift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) _
          AndAlso (e.Modifiers = Keys.Shift)
        Me.SelectNextControl(Me.ActiveControl, Not boEsShift, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    Private Sub tx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txPoliza.LostFocus, txUUID.LostFocus
        Dim oTextBox As TextBox = CType(sender, TextBox)
        Dim sNomLb As String = "lb" & Mid(oTextBox.Name, 3)
        Dim oLabel As Label = CType(oTextBox.Parent.Controls.Item(sNomLb), Label)
        pfcTx_Foco(oLabel, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Function subCtrIni(ByVal boInicio As Boolean) As Boolean
        On Error GoTo L0
        Dim sMsgError As String = "Error al cargar los datos iniciales de la pantalla de " & Me.Text
        If boInicio Then
            ' Only the first call parses gsTexto, and only when its first part matches this form's
            ' name; fewer than five parts makes an indexing error that goes to L0.
            Dim arPartes() As String = Split(modACE_Comun.gsTexto, "||", -1, CompareMethod.Text)
            If arPartes(0) = Me.Name Then
                IdPoliza = arPartes(1)
                txPoliza.Text = arPartes(2)
                txUUID.Text = arPartes(3) : sUUID = arPartes(3)
                boSinCFDI = (arPartes(4) = "SinCFDI")
            End If
        End If

        ' With the filter on and IdPoliza 57, the condition is "Poliza_Movimiento.IdPoliza = 57
        ' AND (...IdMovCFDI = 0 OR (... = -1 AND no UUID))" and sUUID is passed as well; with it
        ' off, only the policy id is used. A True result is passed up as a failure.
        If pfrPolMovCC_DataSet5(dsPolMov, "Poliza_Movimiento.IdPoliza = " & CStr(IdPoliza) &
            If(boSinCFDI, " AND (Poliza_Movimiento.IdMovCFDI = 0 OR (Poliza_Movimiento.IdMovCFDI = -1 AND IsNull(Poliza_CFDI.UUID_CFDI)))", ""), If(boSinCFDI, sUUID, "")) Then Return True

        grdPoliza.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdPoliza.MultiSelect = False
        grdPoliza.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdPoliza.AllowUserToResizeColumns = True
        grdPoliza.AllowUserToResizeRows = False
        grdPoliza.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdPoliza.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdPoliza.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdPoliza.AllowUserToAddRows = False
        txPoliza.Select()

        ' Cleared before refilling so that reloads from the checkbox do not duplicate rows; all
        ' columns except the checkbox are read-only.
        grdPoliza.Rows.Clear()
        colIdMovPol.ReadOnly = True
        colSeleccionar.ReadOnly = False
        colNumCuenta.ReadOnly = True
        colNomCuenta.ReadOnly = True
        colConcepto.ReadOnly = True
        colDebe.ReadOnly = True
        colHaber.ReadOnly = True
        Dim iNumFil As Integer
        For Each oRow As Object In dsPolMov.Tables("Poliza_Movimiento").Rows
            grdPoliza.Rows.Add()
            iNumFil = grdPoliza.Rows.Count - 1
            grdPoliza.Rows(iNumFil).Cells(colIdMovPol.Name).Value = oRow("IdMovPoliza")
            ' Every loaded row starts ticked, so saving without changes returns all of them.
            grdPoliza.Rows(iNumFil).Cells(colSeleccionar.Name).Value = True
            grdPoliza.Rows(iNumFil).Cells(colNumCuenta.Name).Value = oRow("NumCta")
            grdPoliza.Rows(iNumFil).Cells(colNomCuenta.Name).Value = oRow("NomCta")
            grdPoliza.Rows(iNumFil).Cells(colConcepto.Name).Value = oRow("Concepto")
            ' A zero amount is shown blank, so a row with Debe 0 and Haber 150 shows only 150
            ' under Haber.
            If oRow("Debe") <> 0 Then
                grdPoliza.Rows(iNumFil).Cells(colDebe.Name).Value = oRow("Debe")
            Else
                grdPoliza.Rows(iNumFil).Cells(colDebe.Name).Value = ""
            End If
            If oRow("Haber") <> 0 Then
                grdPoliza.Rows(iNumFil).Cells(colHaber.Name).Value = oRow("Haber")
            Else
                grdPoliza.Rows(iNumFil).Cells(colHaber.Name).Value = ""
            End If
        Next
        subVerificarEstado(True)
        boEnProceso = False
        Return False
' Any runtime error in the load adds its number and text to the message, and the function reports
' failure by returning True.
L0:     If Err.Number Then
            sMsgError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsgError, MsgBoxStyle.Critical, Me.Text)
        Return True
        Resume
    End Function

    Private Sub subVerificarEstado(ByVal boVerifTotal As Boolean)
        ' Errors here are ignored, so a missing table does not interrupt grid navigation.
        On Error Resume Next
        Dim iNumMov As Integer = dsPolMov.Tables("Poliza_Movimiento").Rows.Count
        ' Only the full check made after loading enables and shows Save and Undo; calls from cell
        ' entry pass False and change nothing here.
        If boVerifTotal Then
            cmdGuardar.Enabled = True : cmdGuardar.Visible = True
            cmdDeshacer.Enabled = True : cmdDeshacer.Visible = True
        End If
    End Sub

End Class

''' <summary>
''' Shows the lines of an imported trial balance in a grid, matches each account code against the
''' chart of accounts, and writes the chosen lines as movements of one period. On load,
''' subCargarDatos(True) parses the imported lines into aIMP_BalanzaMov, resolves each account id
''' and picks the period. It then loads the period's existing movements to decide which rows are
''' already held and which are ticked for import. Later reloads, after a period change or a new
''' account, pass False and redo only that second part and the grid binding. The grid is bound
''' straight to aIMP_BalanzaMov, so ticks in the importar column land in the array that
''' cmdImportar_Click walks when saving, and boEnProceso is raised around programmatic changes so
''' the grid and date-picker handlers ignore them.
''' </summary>
Public Class frmIMP_Bal_Datos
    ''' <summary>
    ''' Set by the Load handler when subCargarDatos fails; the VisibleChanged handler then closes
    ''' the form once it is shown.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' iCantMovBalanza is the row count used to enable the next/last buttons; iCtasImp counts rows
    ''' flagged for import and is shown in txCtasImp.
    ''' </summary>
    Private iCantMovBalanza, iCtasImp As Integer
    ''' <summary>
    ''' Re-entrancy guard: true while code sets grid cells or the date picker, so CellValueChanged
    ''' and ValueChanged skip those changes.
    ''' </summary>
    Private boEnProceso As Boolean
    ''' <summary>
    ''' One entry per imported line, in input order; as the grid's data source, a row index in
    ''' grdIMP is also an index here.
    ''' </summary>
    Private aIMP_BalanzaMov() As IMP_Balanza_Mov
    ''' <summary>
    ''' Chart-of-accounts codes with dashes removed, filled only on the initial load; used to tell
    ''' whether a ticked account exists.
    ''' </summary>
    Private aCuentas As List(Of String)
    ''' <summary>
    ''' Period being imported; the date picker writes it back and every reload queries existing
    ''' movements for it.
    ''' </summary>
    Private fPeriodo As Date
    ''' <summary>
    ''' True when the period from the imported data was before the cutoff and replaced by a computed
    ''' default; the user may then change the picker without confirming.
    ''' </summary>
    Private boModPeriodo As Boolean

    ''' <summary>
    ''' Writes every row whose importar flag is set into Balanza_Movimientos for the period. Each
    ''' row goes out with its own Update call, so rows written before a failure stay saved, which is
    ''' why the error handler reports iReg.
    ''' </summary>
    Private Sub cmdImportar_Click(sender As Object, e As EventArgs) Handles cmdImportar.Click
        On Error GoTo vbError

        Dim iReg As Long = 0
        Dim sError As String = "Error al cargar los datos iniciales de la importación de Balanza de Comprobación"
        Dim daEMP As New OleDb.OleDbDataAdapter, dsEMP As New DataSet

        ' Period id for fPeriodo; when pfrBal_PeriodoAct gives 0 the id from pfrBal_Verif is used
        ' instead, and that id filters both the loaded rows and the rows written.
        Dim iID_Per As Long = pfrBal_PeriodoAct(fPeriodo, 0)
        If iID_Per = 0 Then iID_Per = pfrBal_Verif(fPeriodo, 0)
        Dim sSQL As String = "SELECT * FROM Balanza_Movimientos WHERE " &
                             "(IdBalanza = " & iID_Per & ")"
        ' A True result from the dataset helper ends the handler at once, with no message from
        ' here.
        If pfrBal_Mov_DataSet(daEMP, dsEMP, sSQL) Then Exit Sub
        ' This branch has no Exit Sub, so with a Nothing dataset control falls into vbError, where
        ' Err.Number is 0 and only sError is shown.
        If dsEMP Is Nothing Then
            sError = "No ha sido posible cargar los datos de la Balanza de Comprobación"
        Else
            sError = "Error al validar los datos a guardar"
            For iCont As Integer = 0 To aIMP_BalanzaMov.Length - 1
                If aIMP_BalanzaMov(iCont).importar Then
                    Dim boNuevoReg As Boolean = False
                    Dim drEMP As DataRow
                    Dim cbEMP As OleDb.OleDbCommandBuilder

                    ' Id above 0 means the period already held a movement for this account at the
                    ' last load; that row is updated instead of a new row being added.
                    If aIMP_BalanzaMov(iCont).Id > 0 Then
                        Dim drSelect() As DataRow =
                            dsEMP.Tables("Balanza_Movimientos").Select("IdCta = " & aIMP_BalanzaMov(iCont).IdCta)
                        ' Another row with the same IdCta in this period prompts the user;
                        ' answering No closes the form, leaving rows saved so far in place.
                        If drSelect.Length > 0 Then
                            Dim vbResp As MsgBoxResult = MsgBox(
                                "La cuenta " & aIMP_BalanzaMov(iCont).NumCta & "  " & aIMP_BalanzaMov(iCont).NomCta & " ya existe" & vbCrLf &
                                "¿ Deseas continuar con la carga de las siguientes cuentas ?",
                                MsgBoxStyle.YesNo + MsgBoxStyle.Information, Me.Text)
                            If vbResp = MsgBoxResult.No Then
                                Me.Close()
                                Exit Sub
                            End If
                        End If
                        ' The row to update is looked up by Id; if it is not in the loaded table,
                        ' the form closes after the message.
                        drSelect = dsEMP.Tables("Balanza_Movimientos").Select("Id = " & aIMP_BalanzaMov(iCont).Id)
                        If drSelect Is Nothing Or drSelect.Length = 0 Then
                            MsgBox(
                                "No se puede localizar el movimiento " & aIMP_BalanzaMov(iCont).Id & " de la cuenta: " &
                                aIMP_BalanzaMov(iCont).NumCta & "  " & aIMP_BalanzaMov(iCont).NomCta,
                                MsgBoxStyle.Critical, Me.Text)
                            Me.Close()
                            Exit Sub
                        End If
                        drEMP = drSelect(0)
                    Else
                        drEMP = dsEMP.Tables("Balanza_Movimientos").NewRow
                        boNuevoReg = True
                    End If

                    ' The command builder derives the INSERT and UPDATE commands from the
                    ' adapter's SELECT, which Update needs.
                    cbEMP = New OleDb.OleDbCommandBuilder(daEMP)
                    drEMP.BeginEdit()

                    drEMP("IdBalanza") = iID_Per
                    drEMP("IdCta") = aIMP_BalanzaMov(iCont).IdCta
                    drEMP("SaldoIni") = aIMP_BalanzaMov(iCont).SdoIni
                    drEMP("Debe") = aIMP_BalanzaMov(iCont).Debe
                    drEMP("Haber") = aIMP_BalanzaMov(iCont).Haber
                    drEMP("SaldoFin") = aIMP_BalanzaMov(iCont).SdoFin

                    drEMP.EndEdit()

                    ' A new row joins the table only after its fields are filled; Update then
                    ' inserts added rows and updates modified ones.
                    If boNuevoReg Then dsEMP.Tables("Balanza_Movimientos").Rows.Add(drEMP)
                    ' Update runs inside the loop, so each row reaches the database before the
                    ' next one is processed.
                    daEMP.Update(dsEMP, "Balanza_Movimientos")

                    iReg += 1
                    drEMP = Nothing
                End If
            Next
            ' sSQL is reused here as the summary text; e.g. three written rows give "Se agregaron
            ' 3 cuentas ...".
            If iReg > 0 Then
                sSQL = "Se agregaron " & iReg & " cuentas a la Balanza de Comprobación"
            Else
                sSQL = "No se realizaron modificaciones a la Balanza de Comprobación"
            End If
            daEMP.Dispose()
            dsEMP.Dispose()
            MsgBox(sSQL, MsgBoxStyle.Exclamation, Me.Text)
            pfaActualiza("Balanza_Cuenta", Me.Name)
            Me.Close()
            Exit Sub
        End If
' Reached by any runtime error through On Error and by the Nothing-dataset branch; the count of
' rows already written is added so a partial import is visible.
vbError:
        If iReg > 0 Then
            sError &= vbCrLf & "Se agregaron " & iReg & " cuentas a la Balanza de Comprobación"
        End If
        ' A nonzero Err.Number converts to True, so the code and description are appended only
        ' when a real error occurred.
        If Err.Number Then sError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sError, MsgBoxStyle.Critical, Me.Text)
    End Sub

    ''' <summary>
    ''' Moves the current cell one row up in the same column; the loop finds the current row index,
    ''' and a selected row 0 stops it early.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        If grdIMP.Rows.Count < 1 Then Exit Sub
        If grdIMP.Rows(0).Selected Then Exit Sub
        Dim iCol As Integer = grdIMP.CurrentCell.ColumnIndex
        For iCont As Integer = 1 To grdIMP.Rows.Count - 1
            If grdIMP.CurrentCell.RowIndex = iCont Then
                grdIMP.Rows(iCont - 1).Selected = True
                grdIMP.CurrentCell = grdIMP.Item(iCol, iCont - 1)
                Exit For
            End If
        Next
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Jumps to the first row, placing the current cell at column index 1 whatever column the user
    ''' was in.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If grdIMP.Rows.Count < 1 Then Exit Sub
        If grdIMP.Rows(0).Selected Then Exit Sub
        grdIMP.Rows(0).Selected = True
        grdIMP.CurrentCell = grdIMP.Item(1, 0)
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Moves one row down, keeping the column; does nothing when the current row is already the
    ''' last.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If grdIMP.Rows.Count < 1 Then Exit Sub
        Dim iNumReg As Integer = grdIMP.Rows.Count - 1
        Dim iCol As Integer = grdIMP.CurrentCell.ColumnIndex
        If grdIMP.CurrentCell.RowIndex = iNumReg Then Exit Sub
        For iCont As Integer = 0 To grdIMP.Rows.Count - 2
            If grdIMP.CurrentCell.RowIndex = iCont Then
                grdIMP.Rows(iCont + 1).Selected = True
                grdIMP.CurrentCell = grdIMP.Item(iCol, iCont + 1)
                Exit For
            End If
        Next
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Jumps to the last row at column index 1.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If grdIMP.Rows.Count < 1 Then Exit Sub
        Dim iNumReg As Integer = grdIMP.Rows.Count - 1
        grdIMP.Rows(iNumReg).Selected = True
        grdIMP.CurrentCell = grdIMP.Item(1, iNumReg)
        subVerificarEstado()
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The companion label is found by name: the first two characters of the control name are
    ''' replaced with "lb", so dtPeriodo maps to lbPeriodo; pfcTx_Foco gets it with "Az2" on focus
    ''' and with "Neg" on focus loss below.
    ''' </summary>
    Private Sub dtPeriodo_GotFocus(sender As Object, e As EventArgs) Handles dtPeriodo.GotFocus
        Dim dtPeriodo As DateTimePicker = CType(sender, DateTimePicker)
        Dim sLabel As String = "lb" & Mid(dtPeriodo.Name, 3)
        Dim lbForm As Label = CType(dtPeriodo.Parent.Controls(sLabel), Label)
        pfcTx_Foco(lbForm, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Enter moves focus like Tab, and Shift+Enter moves backward; the key is then marked handled
    ''' and suppressed so the picker does not process it itself.
    ''' </summary>
    Private Sub dtPeriodo_KeyDown(sender As Object, e As KeyEventArgs) Handles dtPeriodo.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' Shift + Enter is pressed, go to previous   
        Dim boAtras As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
        ' Arguments: forward unless Shift is held, tab stops only, nested containers included,
        ' wrapping at either end.
        Me.SelectNextControl(CType(Me.ActiveControl, DateTimePicker), Not boAtras, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub dtPeriodo_LostFocus(sender As Object, e As EventArgs) Handles dtPeriodo.LostFocus
        Dim dtPeriodo As DateTimePicker = CType(sender, DateTimePicker)
        Dim sLabel As String = "lb" & Mid(dtPeriodo.Name, 3)
        Dim lbForm As Label = CType(dtPeriodo.Parent.Controls(sLabel), Label)
        pfcTx_Foco(lbForm, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Skips programmatic changes and changes made before the form is shown. When the period came
    ''' from the imported data (boModPeriodo False), the user must confirm; No puts fPeriodo back
    ''' into the picker.
    ''' </summary>
    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged
        If boEnProceso Or Not Me.Visible Then Exit Sub
        If Not boModPeriodo Then
            If MsgBox(
                "¿ Esta seguro de modificar la fecha del período ? este valor se cargo desde los datos importados.",
                MsgBoxStyle.YesNo + MsgBoxStyle.Critical, Me.Text) = MsgBoxResult.No Then
                dtPeriodo.Value = fPeriodo
                Exit Sub
            End If
        End If

        ' Only a value inside the picker's range updates fPeriodo; the reload with False keeps the
        ' parsed lines but recomputes which accounts the new period holds, which also resets the
        ' import ticks.
        If dtPeriodo.Value >= dtPeriodo.MinDate And dtPeriodo.Value <= dtPeriodo.MaxDate Then
            fPeriodo = dtPeriodo.Value
            subCargarDatos(False)
        End If
    End Sub

    ''' <summary>
    ''' Clears the menu check that the Load handler sets while this form is open.
    ''' </summary>
    Private Sub frmIMP_CatCtas_Close(sender As Object, e As EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_CC_SAT.Checked = False
    End Sub

    ''' <summary>
    ''' A failed load sets boCerrarForm instead of closing here; the close is done in VisibleChanged
    ''' once the form is shown.
    ''' </summary>
    Private Sub frmIMP_CatCtas_Load(sender As Object, e As EventArgs) Handles Me.Load
        boCerrarForm = False
        If subCargarDatos(True) Then
            boCerrarForm = True
        Else
            frmAP_Menu.tsmi_CC_SAT.Checked = True
            frmIMP_CatCtas_Resize(sender, e)
            Dim lForm_Ht As Long = Me.Height
            Dim lForm_Wdth As Long = Me.Width
            ' A maximized form becomes a normal window at 95% of its maximized size, inset 2.5% of
            ' the height from the top and 2.5% of the width from the left; e.g. 1000 x 800 becomes
            ' 950 x 760 at left 25, top 20.
            If Me.WindowState = FormWindowState.Maximized Then
                Me.Height = lForm_Ht * 0.95
                Me.Width = lForm_Wdth * 0.95
                Me.WindowState = FormWindowState.Normal
                Me.Top = lForm_Ht * 0.025
                Me.Left = lForm_Wdth * 0.025
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stretches the grid over Panel2, reusing its Left offset as the right and bottom margin; e.g.
    ''' a panel 800 wide with grid Left 10 gives a grid 780 wide.
    ''' </summary>
    Private Sub frmIMP_CatCtas_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        grdIMP.Width = Panel2.Width - grdIMP.Left * 2
        grdIMP.Height = Panel2.Height - grdIMP.Top - grdIMP.Left
    End Sub

    Private Sub frmIMP_CatCtas_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then Me.Close()
    End Sub

    Private Sub grdIMP_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles grdIMP.CellValidating
    End Sub

    ''' <summary>
    ''' Reacts only to column index 1, the column whose ticks it counts below; boEnProceso is set
    ''' before the handler writes cells back, because each write raises this event again.
    ''' </summary>
    Private Sub grdIMP_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdIMP.CellValueChanged
        If boEnProceso Then Exit Sub

        Dim iCol As Integer = grdIMP.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdIMP.CurrentCell.RowIndex
        If iCol = 1 Then
        Else
            Exit Sub
        End If

        boEnProceso = True

        ' Ticking a row with no held movement (Id 0) checks the dash-stripped code against
        ' aCuentas; an unknown account is offered for creation, and the tick is withdrawn if the
        ' user refuses, the dialog is already open, or no IdCta was set when it closes.
        If grdIMP.Rows(iRow).Cells(iCol).Value = True Then
            If aIMP_BalanzaMov(iRow).Id = 0 Then
                If Not aCuentas.Contains(aIMP_BalanzaMov(iRow).NumCta.Replace("-", "")) Then
                    Dim vbResp As MsgBoxResult = MsgBox(
                        "No es posible importar el movimiento seleccionado debido a que la cuenta: " & aIMP_BalanzaMov(iRow).NumCta & "  " &
                        aIMP_BalanzaMov(iRow).NomCta & " NO EXISTE EN EL CATÁLOGO DE CUENTAS" & vbCrLf &
                        "¿ Desea darla de alta en este moento ?",
                        MsgBoxStyle.YesNo + MsgBoxStyle.Critical, Me.Text)
                    If vbResp = MsgBoxResult.No Then
                        grdIMP.Rows(iRow).Cells(iCol).Value = False
                    Else
                        If Application.OpenForms.OfType(Of Form).Contains(frmCC_Consulta) Then
                            MsgBox(
                                "No es posible crear una nueva cuenta si la pantalla de " & frmCC_Consulta.Text & " se encuentra abierta.",
                                MsgBoxStyle.Critical, Me.Text)
                            grdIMP.Rows(iRow).Cells(iCol).Value = False
                        Else
                            ' gsTexto holds "Balanza_Cuenta" only while the modal dialog is open
                            ' and is cleared right after.
                            gsTexto = "Balanza_Cuenta"
                            frmCC_Consulta.ShowDialog(Me)
                            ' subAlta_Datos, when called with boCargar True, writes the new IdCta
                            ' into the current row; still 0 here means no account was created.
                            If aIMP_BalanzaMov(iRow).IdCta = 0 Then grdIMP.Rows(iRow).Cells(iCol).Value = False
                            gsTexto = ""
                        End If
                    End If
                End If
            Else
                ' A row the period already holds cannot be ticked; the tick is undone.
                If aIMP_BalanzaMov(iRow).Existente Then
                    grdIMP.Rows(iRow).Cells(iCol).Value = False
                End If
            End If
        End If
        ' The count is rebuilt from the grid cells rather than adjusted, so it stays right
        ' whichever path above changed the tick.
        iCtasImp = 0
        For iCont As Integer = 0 To grdIMP.Rows.Count - 1
            If CBool(grdIMP.Rows(iCont).Cells(iCol).Value) = True Then iCtasImp += 1
        Next
        txCtasImp.Text = iCtasImp
        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Keeps the navigation buttons and the current row's styling in step with the selection.
    ''' </summary>
    Private Sub grdEMS_SelectionChanged(sender As Object, e As EventArgs) Handles grdIMP.SelectionChanged
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Returns True on failure and False on success. With boInicio True it first parses the
    ''' imported lines and resolves account ids; every call then reloads the period's movements,
    ''' recomputes the import flags and rebinds the grid, replacing ticks the user made.
    ''' </summary>
    Private Function subCargarDatos(boInicio As Boolean) As Boolean
        On Error GoTo vbError
        boEnProceso = True
        Dim dsEMP As New DataSet

        ' Cargar datos Catálogo de Cuentas
        If pfrCC_DataSet2(dsEMP, "") Then Return True
        ' iCtasImp is rebuilt from zero below by counting rows flagged for import.
        iCtasImp = 0

        If boInicio Then
            boEnProceso = True
            Dim aImp_BalMov() As String = {}
            aCuentas = New List(Of String)
            ' Cargar datos de la balanza de comprobacion
            For Each drCta As Object In dsEMP.Tables("Catalogo_Cuentas").Rows
                ' Codes are stored without dashes so imported codes can be compared whether or not
                ' they carry separators.
                Dim sNumCta As String = drCta("NumCta").Replace("-", "")
                aCuentas.Add(sNumCta)
            Next

            ' The lines read back from aImp_BalMov after this call are "||"-delimited: code, name,
            ' then four amounts.
            frmIMP_Balanza.subCuentas(aImp_BalMov, fPeriodo)

            Dim iEjercicio As Long = AP_Ejercicio
            Dim iMes As Integer

            ' A period before the cutoff is treated as not supplied and replaced by a default
            ' inside the ejercicio: month 1 for a future ejercicio, month 12 for a past one, and
            ' for the current one the month before now, with month 1 staying 1. E.g. the current
            ' ejercicio in month 5 gives month 4, day 1.
            boModPeriodo = (fPeriodo < DateSerial(2014, 1, 1))
            If boModPeriodo Then
                If iEjercicio > Now.Year Then
                    iMes = 1
                ElseIf iEjercicio < Now.Year Then
                    iMes = 12
                Else
                    iMes = Now.Month
                    If iMes > 1 Then iMes -= 1
                End If

                fPeriodo = DateSerial(iEjercicio, iMes, 1)
            End If
            ' boEnProceso is still True here, so this assignment skips the confirmation in
            ' ValueChanged. The range is the ejercicio, starting in July for the one year the code
            ' singles out and in January otherwise.
            dtPeriodo.Value = fPeriodo
            dtPeriodo.MinDate = DateSerial(iEjercicio, IIf(iEjercicio = 2014, 7, 1), 1)
            dtPeriodo.MaxDate = DateSerial(iEjercicio, 12, 31)

            ' No lines means nothing to import; True makes the Load handler close the form.
            If aImp_BalMov.Length < 1 Then
                MsgBox("No ha sido posible cargar los datos de la balanza", MsgBoxStyle.Critical, Me.Text)
                Return True
            End If

            aIMP_BalanzaMov = Nothing
            ReDim aIMP_BalanzaMov(aImp_BalMov.Length - 1)
            For iCont As Integer = 0 To aImp_BalMov.Length - 1
                ' ReDim Preserve pads the split to six fields, so a line with fewer separators
                ' still has indexes 0 to 5.
                Dim aDatos() As String = Split(aImp_BalMov(iCont), "||", -1, CompareMethod.Text)
                ReDim Preserve aDatos(5)
                Dim sNumCta As String = aDatos(0)
                Dim drSelect() As DataRow =
                    dsEMP.Tables("Catalogo_Cuentas").Select("NumCta='" & aDatos(0) & "'")
                Dim iCta As Integer = 0
                ' Account lookup, first match wins: the code as given; then without dashes; then,
                ' for a code longer than six characters whose leading part is all zeros, its last
                ' six characters. E.g. "000102001" has leading part "000", so "102001" is tried.
                If drSelect.Count > 0 Then
                    iCta = drSelect(0)("IdCta")
                Else
                    If InStr(aDatos(0), "-", CompareMethod.Text) > 0 Then
                        aDatos(0) = aDatos(0).Replace("-", "")
                        drSelect = dsEMP.Tables("Catalogo_Cuentas").Select("NumCta='" & aDatos(0) & "'")
                        If drSelect.Count > 0 Then iCta = drSelect(0)("IdCta")
                    End If
                    If iCta = 0 And aDatos(0).Length > 6 Then
                        Dim sCta As String = Mid(aDatos(0), 1, aDatos(0).Length - 6)
                        sCta = sCta.Replace("0", "")
                        If sCta = "" Then
                            sCta = Mid(aDatos(0), aDatos(0).Length - 5)
                            drSelect = dsEMP.Tables("Catalogo_Cuentas").Select("NumCta='" & sCta & "'")
                            If drSelect.Count > 0 Then iCta = drSelect(0)("IdCta")
                        End If
                    End If
                End If
                ' Codes of six or more characters are reformatted through CLng with the mask
                ' "000-000", e.g. "102001" becomes "102-001"; this is the code shown in the grid,
                ' and it is tried in the catalog when nothing matched and it differs from the
                ' original.
                If aDatos(0).Length >= 6 Then aDatos(0) = Format(CLng(aDatos(0)), "000-000")
                If iCta = 0 And sNumCta <> aDatos(0) Then
                    drSelect = Nothing
                    drSelect = dsEMP.Tables("Catalogo_Cuentas").Select("NumCta='" & aDatos(0) & "'")
                    If drSelect.Count > 0 Then iCta = drSelect(0)("IdCta")
                End If
                ' The text importers drop the separators ("10201000" for "102-01-000"), so the
                ' catalog is also matched on the code without them.
                If iCta = 0 Then
                    For Each drCta As DataRow In dsEMP.Tables("Catalogo_Cuentas").Rows
                        If CStr(drCta("NumCta")).Replace("-", "") = sNumCta.Replace("-", "") Then iCta = drCta("IdCta") : aDatos(0) = sNumCta.Replace("-", "") : Exit For
                    Next
                End If
                ' Fields 2 to 5 are initial balance, debit, credit and final balance; each passes
                ' through CS_Numero and falls back to "0" when empty or not numeric, so the CDbl
                ' calls below get a number.
                For iPos As Integer = 2 To 5
                    aDatos(iPos) = CS_Numero(aDatos(iPos))
                    If aDatos(iPos) = "" Or Not IsNumeric(aDatos(iPos)) Then aDatos(iPos) = "0"
                Next

                aIMP_BalanzaMov(iCont) = New IMP_Balanza_Mov()
                aIMP_BalanzaMov(iCont).IdCta = iCta
                ' A row starts ticked only if its account was found; Existente is settled after
                ' the period's movements are loaded.
                aIMP_BalanzaMov(iCont).importar = (iCta <> 0)
                aIMP_BalanzaMov(iCont).Existente = False
                aIMP_BalanzaMov(iCont).NumCta = aDatos(0)
                aIMP_BalanzaMov(iCont).NomCta = aDatos(1)
                aIMP_BalanzaMov(iCont).SdoIni = CDbl(aDatos(2))
                aIMP_BalanzaMov(iCont).Debe = CDbl(aDatos(3))
                aIMP_BalanzaMov(iCont).Haber = CDbl(aDatos(4))
                aIMP_BalanzaMov(iCont).SdoFin = CDbl(aDatos(5))
            Next
        End If

        Dim dsEMS As New DataSet

        If pfrBal_Mov_DataSet2(dsEMS, fPeriodo) Then Return True

        ' An account not found in the catalog (IdCta 0) is not imported; the others are unless the
        ' period already holds them. A held one keeps its movement's id, which locks its tick.
        For iCont As Integer = 0 To aIMP_BalanzaMov.Length - 1
            If aIMP_BalanzaMov(iCont).IdCta = 0 Then
                aIMP_BalanzaMov(iCont).Existente = False
                aIMP_BalanzaMov(iCont).importar = False
            Else
                Dim drSelect() As DataRow =
                    dsEMS.Tables("Balanza_Movimientos").Select("IdCta = " & aIMP_BalanzaMov(iCont).IdCta)
                aIMP_BalanzaMov(iCont).Existente = (drSelect.Length > 0)
                aIMP_BalanzaMov(iCont).importar = (drSelect.Length = 0)
                ' Id returns to 0 for accounts the period does not hold, so a period change drops
                ' ids left from the previous period.
                aIMP_BalanzaMov(iCont).Id = If(drSelect.Length > 0, drSelect(0)("IdMovBalanza"), 0)
                If aIMP_BalanzaMov(iCont).importar Then iCtasImp += 1
            End If
        Next

        dsEMS.Dispose()
        dsEMP.Dispose()

        ' iCantMovBalanza feeds the enabled state of the next and last buttons.
        iCantMovBalanza = aIMP_BalanzaMov.Length
        txTotCtas.Text = iCantMovBalanza
        txCtasImp.Text = iCtasImp

        ' Clearing DataSource first makes binding the same array again refresh the rows and
        ' columns.
        grdIMP.DataSource = Nothing
        grdIMP.DataSource = aIMP_BalanzaMov
        grdIMP.DefaultCellStyle.NullValue = "-"
        grdIMP.AllowUserToAddRows = False
        grdIMP.AllowUserToDeleteRows = False
        grdIMP.AllowUserToOrderColumns = True
        grdIMP.ReadOnly = False
        grdIMP.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdIMP.MultiSelect = False
        grdIMP.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdIMP.AllowUserToResizeColumns = True
        grdIMP.AllowUserToResizeRows = False
        grdIMP.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdIMP.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdIMP.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdIMP.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdIMP.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
        ' Columns are configured by name, names not listed are hidden, and only "importar" stays
        ' editable.
        For iCont As Integer = 0 To grdIMP.ColumnCount - 1
            Select Case grdIMP.Columns.Item(iCont).Name
                Case "id", "IdCta"
                    grdIMP.Columns.Item(iCont).Width = grdIMP.Columns.Item(iCont).MinimumWidth
                    grdIMP.Columns.Item(iCont).Visible = False
                Case "importar"
                    grdIMP.Columns.Item(iCont).Width = 60
                    grdIMP.Columns.Item(iCont).HeaderText = "Importar"
                    grdIMP.Columns.Item(iCont).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "existente"
                    grdIMP.Columns.Item(iCont).Width = 60
                    grdIMP.Columns.Item(iCont).HeaderText = "Movimiento Existente"
                    grdIMP.Columns.Item(iCont).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "NumCta"
                    grdIMP.Columns.Item(iCont).Width = 120
                    grdIMP.Columns.Item(iCont).HeaderText = "Número de Cuenta"
                Case "NomCta"
                    grdIMP.Columns.Item(iCont).Width = 250
                    grdIMP.Columns.Item(iCont).HeaderText = "Nombre de la Cuenta"
                Case "SdoIni"
                    grdIMP.Columns.Item(iCont).Width = 100
                    grdIMP.Columns.Item(iCont).HeaderText = "Saldo Inicial"
                    grdIMP.Columns.Item(iCont).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    grdIMP.Columns.Item(iCont).DefaultCellStyle.Format = "#,##0.00"
                Case "Debe", "Haber"
                    grdIMP.Columns.Item(iCont).Width = 100
                    grdIMP.Columns.Item(iCont).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    grdIMP.Columns.Item(iCont).DefaultCellStyle.Format = "#,##0.00"
                Case "SdoFin"
                    grdIMP.Columns.Item(iCont).Width = 100
                    grdIMP.Columns.Item(iCont).HeaderText = "Saldo Final"
                    grdIMP.Columns.Item(iCont).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    grdIMP.Columns.Item(iCont).DefaultCellStyle.Format = "#,##0.00"
                Case Else
                    grdIMP.Columns.Item(iCont).Width = grdIMP.Columns.Item(iCont).MinimumWidth
                    grdIMP.Columns.Item(iCont).Visible = False
            End Select
            grdIMP.Columns.Item(iCont).ReadOnly = (grdIMP.Columns.Item(iCont).Name <> "importar")
        Next
        grdIMP.Select()
        ' Held rows get a read-only tick cell and rows with no held movement (Id 0) show code and
        ' name in red; subVerificarEstado reapplies the same styling to the current row.
        For iCont As Integer = 0 To aIMP_BalanzaMov.Length - 1
            If aIMP_BalanzaMov(iCont).Id > 0 Then
                If aIMP_BalanzaMov(iCont).Existente Then
                    grdIMP.Rows(iCont).Cells("importar").ReadOnly = True
                End If
            Else
                grdIMP.Rows(iCont).Cells("NumCta").Style.ForeColor = Color.Red
                grdIMP.Rows(iCont).Cells("NomCta").Style.ForeColor = Color.Red
            End If
        Next
        subVerificarEstado()
        boEnProceso = False
        Return False
' Any runtime error lands here and is reported to the caller as a failure.
vbError:
        MsgBox("Error al cargar los datos de las empresas" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Dim boError As Boolean = False
        Return True
    End Function

    ''' <summary>
    ''' On Error Resume Next skips each failing statement, so with no current row iRowActivo stays 0
    ''' and the rest runs with that index. First/previous are enabled past row 0 and next/last
    ''' before the final row; e.g. with 5 rows, row 4 disables next and last.
    ''' </summary>
    Private Sub subVerificarEstado()
        On Error Resume Next
        Dim iRowActivo As Integer = grdIMP.CurrentRow.Index
        cmdMov_Primero.Enabled = (iRowActivo > 0)
        cmdMov_Anterior.Enabled = (iRowActivo > 0)
        cmdMov_Siguiente.Enabled = (iRowActivo < (iCantMovBalanza - 1))
        cmdMov_Ultimo.Enabled = (iRowActivo < (iCantMovBalanza - 1))
        If aIMP_BalanzaMov(iRowActivo).Id > 0 Then
            If aIMP_BalanzaMov(iRowActivo).Existente Then
                grdIMP.Rows(iRowActivo).Cells("importar").ReadOnly = True
            End If
        Else
            grdIMP.Rows(iRowActivo).Cells("NumCta").Style.ForeColor = Color.Red
            grdIMP.Rows(iRowActivo).Cells("NomCta").Style.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' With boCargar True, fills the current grid row with the given account and reloads, which
    ''' recomputes importar from the period's held movements; with False it hands back the current
    ''' row's code and name through the ByRef parameters. Both act on the row of grdIMP's current
    ''' cell.
    ''' </summary>
    Public Sub subAlta_Datos(ByRef IdCtaAct As Long, ByRef sCC_Num As String, ByRef sCC_Nom As String, boCargar As Boolean)
        Dim iRow As Integer = grdIMP.CurrentCell.RowIndex
        If boCargar Then
            aIMP_BalanzaMov(iRow).IdCta = IdCtaAct
            aIMP_BalanzaMov(iRow).importar = True
            aIMP_BalanzaMov(iRow).NumCta = sCC_Num
            aIMP_BalanzaMov(iRow).NomCta = sCC_Nom
            subCargarDatos(False)
        Else
            sCC_Num = aIMP_BalanzaMov(iRow).NumCta
            sCC_Nom = aIMP_BalanzaMov(iRow).NomCta
        End If
    End Sub

End Class

' Handles the policy entry form's toolbar and row buttons. These cover clipboard copy, cut and
' paste against the active control or the current cell of grdPoliza, moving among grid rows,
' adding and deleting movement rows, and saving. Deleting a row can also reset a slot of the
' shared aCFDIs array. The second save button snapshots aCFDIs and iCFDI before saving, restores
' them and chains a follow-up policy through pfrPol_DiarioA. The navigation, delete and successful
' second-save paths end with subVerificarEstado, and several handlers clear the form-level
' boEnProceso flag.
Partial Public Class frmPol_Alta
    Inherits System.Windows.Forms.Form

#Region "Botones de la barra: Copiar, Cortar, Pegar, Anterior"
    ''' <summary>
    ''' An empty Text on the active control routes to the grid branch, which copies the current
    ''' cell's formatted value instead; any other empty control, or an empty cell, only beeps.
    ''' </summary>
    Private Sub cmdCopiar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCopiar.Click
        If (Me.ActiveControl.Text Is Nothing) OrElse (Me.ActiveControl.Text = "") Then
            If Me.ActiveControl.Name = grdPoliza.Name Then
                Dim Grid As DataGridView
                Grid = Me.ActiveControl
                ' A cell that formats to an empty string falls through to the beep, so the
                ' clipboard is not cleared.
                If Grid.CurrentCell.FormattedValue IsNot Nothing AndAlso Grid.CurrentCell.FormattedValue <> "" Then
                    Clipboard.Clear()
                    Clipboard.SetText(Grid.CurrentCell.FormattedValue.ToString)
                    Exit Sub
                End If
            End If
            Beep()

        Else
            Clipboard.Clear()
            Clipboard.SetText(Me.ActiveControl.Text)
        End If
    End Sub
    ''' <summary>
    ''' Follows the same selection rules as copy, but a grid cell is only copied, never blanked; a
    ''' control's Text is cleared only when it is enabled, so a disabled field is still copied but
    ''' keeps its text.
    ''' </summary>
    Private Sub cmdCortar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCortar.Click
        If (Me.ActiveControl.Text Is Nothing) OrElse (Me.ActiveControl.Text = "") Then
            If Me.ActiveControl.Name = grdPoliza.Name Then
                Dim Grid As DataGridView
                Grid = Me.ActiveControl
                If Grid.CurrentCell.FormattedValue IsNot Nothing AndAlso Grid.CurrentCell.FormattedValue <> "" Then
                    Clipboard.Clear()
                    Clipboard.SetText(Grid.CurrentCell.FormattedValue.ToString)
                    Exit Sub
                End If
            End If
            Beep()

        Else
            Clipboard.Clear()
            Clipboard.SetText(Me.ActiveControl.Text)
            If Me.ActiveControl.Enabled Then
                Me.ActiveControl.Text = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Nothing happens when the clipboard text is empty or the active control is disabled. In
    ''' grdPoliza only the concept, debit and credit columns take the text as the cell Value; other
    ''' columns set the grid's own Text, as any non-grid control does.
    ''' </summary>
    Private Sub cmdPegar_Click(sender As System.Object, e As System.EventArgs) Handles cmdPegar.Click
        If Clipboard.GetText <> "" Then
            If Me.ActiveControl.Enabled Then
                If Me.ActiveControl.Name = grdPoliza.Name Then
                    Dim grd As DataGridView
                    grd = Me.ActiveControl
                    If (grd.CurrentCell.ColumnIndex = colConcepto.Index) Or (grd.CurrentCell.ColumnIndex = colDebe.Index) Or (grd.CurrentCell.ColumnIndex = colHaber.Index) Then
                        grd.CurrentCell.Value = Clipboard.GetText
                    Else
                        Me.ActiveControl.Text = Clipboard.GetText
                    End If
                Else
                    Me.ActiveControl.Text = Clipboard.GetText
                End If
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Both flow buttons share this handler: the panel is shown only when the sender is
    ''' cmdFlujo_Efectivo1, so cmdFlujo_Efectivo2 hides it.
    ''' </summary>
    Private Sub cmdFlujo_Efectivo_Click(sender As Object, e As EventArgs) Handles cmdFlujo_Efectivo1.Click, cmdFlujo_Efectivo2.Click
        panFlujo_Efectivo.Visible = sender.Name = cmdFlujo_Efectivo1.Name
    End Sub
    Private Sub cmdGuardar_Click(sender As System.Object, e As System.EventArgs) Handles cmdGuardar.Click
        ' Passes True, whereas cmdGuardar2 passes False and then continues with a chained policy.
        subGuardarPoliza(True)
    End Sub
    ''' <summary>
    ''' Saves the policy and, only for a Diario policy, builds a second one from the same grid and
    ''' CFDI list, then relabels the form for it. Date, concept, aCFDIs and iCFDI are captured
    ''' first, so the values in place before the save are the ones reused afterward.
    ''' </summary>
    Private Sub cmdGuardar2_Click(sender As System.Object, e As System.EventArgs) Handles cmdGuardar2.Click
        On Error GoTo ErrorHandler
        Dim dtFec As Date
        Dim stConceptoPolIngreso As String
        Dim aCFDI_ant As String(,)
        Dim iCFDI_ant As Integer

        dtFec = dtFecha.Value
        stConceptoPolIngreso = txConceptoPoliza.Text

        aCFDI_ant = aCFDIs
        iCFDI_ant = iCFDI

        ' A True result from the save ends the handler, as does any type other than Diario.
        If subGuardarPoliza(False) Then Exit Sub
        If cbTipoPoliza.Text <> "Diario" Then Exit Sub
        boEnProceso = True
        Dim stNomPol As String
        stNomPol = ""
        aCFDIs = aCFDI_ant
        iCFDI = iCFDI_ant

        '---------------------------Poliza Egresos
        Dim iProceso As Integer
        iProceso = 0
        ' Results come back through iProceso, which starts at 0, and stNomPol, which starts empty;
        ' if iProceso is still 0, subCtrIni(False) runs and nothing else changes.
        pfrPol_DiarioA(grdPoliza, aCFDIs, iCFDI, iProceso, stNomPol, True, 0)
        If iProceso = 0 Then
            subCtrIni(False)
            Exit Sub
        End If

        '------------------------------
        Dim iIndice As Integer
        ' The returned name selects the matching combo entry; with no exact match, index 0 is used
        ' when boDiarioVentas is set and index 1 otherwise. The combo is then locked and hidden
        ' behind a text box showing the name.
        iIndice = cbTipoPoliza.FindStringExact(stNomPol)
        If iIndice < 0 Then
            If boDiarioVentas Then
                iIndice = 0
            Else
                iIndice = 1
            End If
        End If
        cbTipoPoliza.SelectedIndex = iIndice
        cbTipoPoliza.Enabled = False
        txTipoPoliza.Text = stNomPol
        cbTipoPoliza.Visible = False
        txTipoPoliza.Visible = True

        '------------------------
        boEnProceso = True
        iProceso = 2
        Dim stFec2 As String

        ' The saved date is written back only when the picker or text box differs from it. When
        ' AP_Ejercicio_PerTipo is 0 the period follows the month, so a March date sets
        ' AP_Ejercicio_Periodo to 3 before the period text is rebuilt.
        stFec2 = pffFecha(dtFec, "FSL", True)
        If dtFecha.Value <> dtFec Or txFecha.Text <> stFec2 Then
            dtFecha.Value = dtFec
            txFecha.Text = stFec2
            If AP_Ejercicio_PerTipo = 0 Then
                AP_Ejercicio_Periodo = dtFec.Month
                pfrEM_Periodo()
                txPeriodo.Text = pfrPol_PeriodoTxt(False, #1/1/1900#, #1/1/1900#)
            End If
        End If
        ' A negative number from pfrPol_Numero becomes 1; the #,##0 format adds grouping, so 1234
        ' shows as 1,234 under a comma-grouping culture.
        iIndice = pfrPol_Numero(cbTipoPoliza.SelectedValue, -1)
        If iIndice < 0 Then iIndice = 1
        txNumPoliza.Text = Format(iIndice, "#,##0")
        ' True only when the new policy is named Ingreso; this decides the fallback combo index on
        ' a later run.
        boDiarioVentas = stNomPol = "Ingreso"
        txConceptoPoliza.Text = stConceptoPolIngreso
        boEnProceso = False

        cbTipoPoliza.Enabled = False
        cbTipoPoliza.Visible = False
        txTipoPoliza.Visible = True
        ' PerformClick runs the SAT payment button's Click handler synchronously, before the state
        ' check below.
        If cbTipoPoliza.Text = "Egreso" Then
            cmdSAT_Pago.PerformClick()
        End If

        subVerificarEstado()
        boEnProceso = False

        Exit Sub
' Runtime errors raised after On Error land here, and the message shows their number and
' description.
ErrorHandler:
        aCFDI_ant = Nothing
        MsgBox("Error al guardar los datos de Póliza y generar la Póliza de Egresos" + vbNewLine + "Error # " + Err.Number.ToString + "; " + Err.Description,
               vbCritical, Text)
        boEnProceso = False
        ' The procedure ends after the message, so the remaining steps do not run.
        Exit Sub
    End Sub
#Region "Movimientos de una póliza"
    ''' <summary>
    ''' Moves up one row in the same column; nothing happens with no current cell, an empty grid or
    ''' on row 0.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As System.Object, e As System.EventArgs) Handles cmdMov_Anterior.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer
        Dim iRen As Integer
        iCol = grdPoliza.CurrentCell.ColumnIndex
        iRen = grdPoliza.CurrentCell.RowIndex
        If iRen = 0 Then Exit Sub
        iRen = iRen - 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iRen).Cells(iCol)
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Deletes the current movement row after confirmation, then resets its aCFDIs slot unless a
    ''' remaining row still uses it.
    ''' </summary>
    Private Sub cmdMov_Elim_Click(sender As System.Object, e As System.EventArgs) Handles cmdMov_Elim.Click
        Dim iRen As Integer
        Dim lXML_IdMov As Long
        Dim iCol As Integer

        If grdPoliza.Rows.Count < 1 Then Exit Sub
        ' Without a current row, row 0's account cell becomes current, so row 0 is the one
        ' deleted.
        If IsNothing(grdPoliza.CurrentRow) Then
            grdPoliza.CurrentCell = grdPoliza.Rows(0).Cells(colNumCuenta.Index)
        End If
        iRen = grdPoliza.CurrentRow.Index
        If iRen > grdPoliza.Rows.Count - 1 Then iRen = 0
        ' A row with an empty account number is removed without a prompt; otherwise declining the
        ' Yes/No prompt cancels.
        If Not ((grdPoliza.Item(colNumCuenta.Index, iRen).Value Is Nothing) OrElse
                (grdPoliza.Item(colNumCuenta.Index, iRen).Value.ToString = "")) Then
            If MsgBox("¿ Deseas eliminar el movimiento # " + (iRen + 1).ToString +
                      " correspondiente a la cuenta:   " +
                      grdPoliza.Item(colNumCuenta.Index, iRen).Value.ToString + " " +
                      grdPoliza.Item(colNomCuenta.Index, iRen).Value.ToString + " ?", vbYesNo Or vbCritical, Text) <> vbYes Then Exit Sub
        End If
        lXML_IdMov = 0
        ' Only a colIdXML value without | is read as an id; a value containing | leaves lXML_IdMov
        ' at 0, so no aCFDIs slot is touched.
        If Not (InStr(1, grdPoliza.Rows(iRen).Cells(colIdXML.Index).Value, "|", CompareMethod.Text) > 0) Then
            lXML_IdMov = grdPoliza.Rows(iRen).Cells(colIdXML.Index).Value
        End If
        grdPoliza.Rows.Remove(grdPoliza.Rows(iRen))
        If grdPoliza.Rows.Count > 0 Then
            grdPoliza.Rows(0).Selected = True
            ' Only negative ids refer to aCFDIs. The scan cancels the reset when another row holds
            ' the same id, and also at the first row whose value contains |.
            If lXML_IdMov < 0 Then
                For iRen = 0 To grdPoliza.Rows.Count - 1
                    If Not (InStr(1, grdPoliza.Rows(iRen).Cells(colIdXML.Index).Value, "|", CompareMethod.Text) > 0) Then
                        If grdPoliza.Rows(iRen).Cells(colIdXML.Index).Value = lXML_IdMov Then
                            lXML_IdMov = 0
                            Exit For
                        End If
                    Else
                        lXML_IdMov = 0
                        Exit For
                    End If
                Next
            End If
            If lXML_IdMov < 0 Then
                ' The id maps to the second index as -id - 1, so -3 becomes 2. At that position,
                ' slots 6 and 8 get "0", slot 9 gets a pffFecha timestamp, and all others get "-".
                ' The entry is marked rather than removed.
                iRen = lXML_IdMov * (-1) - 1
                For iCol = 0 To aCFDIs.GetUpperBound(0)
                    If iCol = 6 Or iCol = 8 Then
                        aCFDIs(iCol, iRen) = "0"
                    ElseIf iCol = 9 Then
                        aCFDIs(iCol, iRen) = pffFecha(Now, "FT", True)
                    Else
                        aCFDIs(iCol, iRen) = "-"
                    End If
                Next
            End If
        Else
            ' With no rows left, aCFDIs is reallocated with bounds 14 and 0, and iCFDI goes back
            ' to -1.
            ReDim aCFDIs(14, 0)
            iCFDI = -1
        End If
        ' Totals are recomputed after every deletion, including one that empties the grid.
        subVerificarTotales(0, 0)
        subVerificarEstado()
        boEnProceso = False
    End Sub
    ''' <summary>
    ''' Jumps to row 0 in the current column under the same guards as the previous-row button.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(sender As System.Object, e As System.EventArgs) Handles cmdMov_Primero.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer
        Dim iRen As Integer
        iCol = grdPoliza.CurrentCell.ColumnIndex
        iRen = grdPoliza.CurrentCell.RowIndex
        If iRen = 0 Then Exit Sub
        iRen = 0
        grdPoliza.CurrentCell = grdPoliza.Rows(iRen).Cells(iCol)
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' The last-row check keeps the new index within Rows.Count - 1.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As System.Object, e As System.EventArgs) Handles cmdMov_Siguiente.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer
        Dim iRen As Integer
        iCol = grdPoliza.CurrentCell.ColumnIndex
        iRen = grdPoliza.CurrentCell.RowIndex
        If iRen = grdPoliza.Rows.Count - 1 Then Exit Sub
        iRen = iRen + 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iRen).Cells(iCol)
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Adds a row only when the grid is empty or the last row's colIdMovPol has a value, so an
    ''' unused last row is reused instead of stacking blanks. Either way, that row's account cell
    ''' becomes current.
    ''' </summary>
    Private Sub cmdMov_Nuevo_Click(sender As System.Object, e As System.EventArgs) Handles cmdMov_Nuevo.Click
        Dim iRen As Integer
        iRen = grdPoliza.Rows.Count - 1
        If grdPoliza.Rows.Count = 0 Then
            grdPoliza.Rows.Add()
            iRen = 0
        Else
            If Not (grdPoliza.Item(colIdMovPol.Index, iRen).Value Is Nothing OrElse
                    grdPoliza.Item(colIdMovPol.Index, iRen).Value.ToString = "") Then
                grdPoliza.Rows.Add()
                iRen = grdPoliza.Rows.Count - 1
            End If
        End If
        grdPoliza.CurrentCell = grdPoliza.Rows(iRen).Cells(colNumCuenta.Index)
        boEnProceso = False
    End Sub
    ''' <summary>
    ''' Jumps to the last row in the current column; nothing happens if already there.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(sender As System.Object, e As System.EventArgs) Handles cmdMov_Ultimo.Click
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer
        Dim iRen As Integer
        iCol = grdPoliza.CurrentCell.ColumnIndex
        iRen = grdPoliza.CurrentCell.RowIndex
        If iRen = grdPoliza.Rows.Count - 1 Then Exit Sub
        iRen = grdPoliza.Rows.Count - 1
        grdPoliza.CurrentCell = grdPoliza.Rows(iRen).Cells(iCol)
        subVerificarEstado()
    End Sub

#End Region
    Private Sub cmdNuevaCuenta_Click(sender As Object, e As EventArgs) Handles cmdNuevaCuenta.Click
        ' An open frmCC_Consulta is brought forward; otherwise it opens as an MDI child of
        ' frmAP_Menu.
        If Application.OpenForms.OfType(Of Form).Contains(frmCC_Consulta) Then
            frmCC_Consulta.Select()
        Else
            frmCC_Consulta.MdiParent = frmAP_Menu
            frmCC_Consulta.Show()
        End If
    End Sub
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        ' The icon follows Checked: the enabled PDF image when checked, the disabled one
        ' otherwise.
        If cmdPDF.Checked Then
            cmdPDF.Image = My.Resources.pdf_24
        Else
            cmdPDF.Image = My.Resources.PDF_24_Deshab
        End If
    End Sub

    Private Sub cmdSalir_Click(sender As System.Object, e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
End Class

''' <summary>
''' Shows the accounting-entry movements handed over by frmIMP_Polizas in an editable grid so the
''' user can choose which ones to import. On load, subCargarDatos splits each "||"-delimited record
''' into an modDef.IMP_Poliza and binds the array to grdIMP; it returns True on failure, and the
''' form then closes itself. Column 0 of each row holds a status code and column 1 the import check
''' box, so CellValueChanged refuses to check rows with a blocking code and recounts the checked
''' rows. The navigation buttons move the current cell while keeping its column, and
''' subVerificarEstado then enables them from the current row and iCantMovs. boEnProceso is True
''' while the grid is being filled so that the grid's event handlers stay idle.
''' </summary>
Public Class frmIMP_PolizasDatos

    Private boCerrarForm As Boolean
    Private iCantMovs As Integer
    Private boEnProceso As Boolean
    Private lMovsImp As Long
    Private aIMP_Movs() As modDef.IMP_Poliza

    Private Sub chk1_CheckedChanged(sender As Object, e As EventArgs) Handles chkMod.CheckedChanged

        ' When chkMod is ticked, columns 3 through the next-to-last are made editable, and
        ' unticking makes them read-only again; columns 0–2 and the last column are never touched
        ' here, so the result depends on the bound column order.
        For n = 3 To grdIMP.ColumnCount - 2
            grdIMP.Columns(n).ReadOnly = (chkMod.Checked = False)
        Next n

    End Sub

    Private Sub cmdSelecc_Todos_Click(sender As Object, e As EventArgs) Handles cmdSelecc_Todos.Click
        For n = 0 To grdIMP.Rows.Count - 1
            ' The value -1 is Visual Basic's numeric True; each assignment raises
            ' CellValueChanged, which unchecks rows whose code blocks import when the check box is
            ' column 1, showing one message per blocked row.
            grdIMP.Rows(n).Cells("importar").Value = -1
        Next n
    End Sub

    Private Sub cmdSelecc_Quitar_Click(sender As Object, e As EventArgs) Handles cmdSelecc_Quitar.Click
        For n = 0 To grdIMP.Rows.Count - 1
            grdIMP.Rows(n).Cells("importar").Value = 0
        Next n
    End Sub

    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        Dim iCol As Integer

        If grdIMP.Rows.Count < 1 Then
            Exit Sub
        End If

        ' Leaving when row 0 is selected avoids searching for a row before the first.
        If grdIMP.Rows(0).Selected = True Then
            Exit Sub
        End If

        iCol = grdIMP.CurrentCell.ColumnIndex
        ' Finds the current row by scanning, then moves one row up in the same column; on row 0
        ' the loop finds no match and nothing moves.
        For n = 1 To grdIMP.Rows.Count - 1
            If grdIMP.CurrentCell.RowIndex = n Then
                grdIMP.Rows(n - 1).Selected = True
                grdIMP.CurrentCell = grdIMP.Item(iCol, n - 1)
                Exit For
            End If
        Next n

        subVerificarEstado()

    End Sub

    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click

        If grdIMP.Rows.Count < 1 Then
            Exit Sub
        End If

        If grdIMP.Rows(0).Selected = True Then
            Exit Sub
        End If

        grdIMP.Rows(0).Selected = True
        ' Jumps to column 1 rather than keeping the current column, unlike the Previous and Next
        ' buttons.
        grdIMP.CurrentCell = grdIMP.Item(1, 0)

        subVerificarEstado()

    End Sub

    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        Dim iMov As Integer
        Dim iCol As Integer

        If grdIMP.Rows.Count < 1 Then
            Exit Sub
        End If

        iMov = grdIMP.Rows.Count - 1
        iCol = grdIMP.CurrentCell.ColumnIndex

        ' Already on the last row, so there is no next row to move to.
        If grdIMP.CurrentCell.RowIndex = iMov Then
            Exit Sub
        End If

        ' The loop stops at Count - 2 because the row below n must exist.
        For n = 0 To grdIMP.Rows.Count - 2
            If grdIMP.CurrentCell.RowIndex = n Then
                grdIMP.Rows(n + 1).Selected = True
                grdIMP.CurrentCell = grdIMP.Item(iCol, n + 1)
                Exit For
            End If
        Next n

        subVerificarEstado()

    End Sub

    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        Dim iMov As Integer

        If grdIMP.Rows.Count < 1 Then
            Exit Sub
        End If

        iMov = grdIMP.Rows.Count - 1
        grdIMP.Rows(iMov).Selected = True
        grdIMP.CurrentCell = grdIMP.Item(1, iMov)

        subVerificarEstado()

    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Unchecks the main-menu item that Load checks, so the menu shows the window as closed.
    ''' </summary>
    Private Sub frmIMP_CatCtas_Close(sender As Object, e As EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_IMP_CatCuentas.Checked = False

    End Sub

    Private Sub frmIMP_CatCtas_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        boCerrarForm = False
        ' subCargarDatos returns True on failure; the form cannot close cleanly while it is still
        ' loading, so the flag is set and VisibleChanged closes it once it is shown.
        If subCargarDatos() = True Then
            boCerrarForm = True
        Else
            frmAP_Menu.tsmi_IMP_CatCuentas.Checked = True
            Call frmIMP_CatCtas_Resize(sender, e)
            Dim lAltura As Long
            Dim lAnchura As Long
            lAltura = Me.Height
            lAnchura = Me.Width
            ' A maximized form is restored to 95% of its size with a 2.5% margin; for example, a
            ' height of 1000 becomes 950 with Top at 25.
            If Me.WindowState = FormWindowState.Maximized Then
                Me.Height = lAltura * 0.95
                Me.Width = lAnchura * 0.95
                Me.WindowState = FormWindowState.Normal
                Me.Top = lAltura * 0.025
                Me.Left = lAnchura * 0.025
            End If
        End If

    End Sub

    Private Sub frmIMP_CatCtas_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Uses grdIMP.Left as a margin on both sides and below; for example, Panel2 width 800 with
        ' Left 10 gives a grid width of 780, and chkMod is right-aligned to the grid's right edge.
        grdIMP.Width = Panel2.Width - (grdIMP.Left * 2)
        chkMod.Left = grdIMP.Left + grdIMP.Width - chkMod.Width
        grdIMP.Height = Panel2.Height - grdIMP.Top - grdIMP.Left

    End Sub

    Private Sub frmIMP_CatCtas_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If boCerrarForm = True Then
            Me.Close()
        End If
    End Sub

    Private Sub grdIMP_DoubleClick(sender As Object, e As EventArgs) Handles grdIMP.DoubleClick

        If boEnProceso = True Then
            Exit Sub
        End If

    End Sub

    Private Sub grdIMP_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grdIMP.CellFormatting

        Dim iCampo As Integer

        ' The named columns exist only after binding, so formatting before that would fail on the
        ' Columns(...) lookups.
        If grdIMP.DataSource Is Nothing Then
            Exit Sub
        End If

        iCampo = e.ColumnIndex

        ' Shows the three-letter type codes as words; any other code is displayed unchanged.
        If iCampo = grdIMP.Columns("TipoPoliza").Index Then
            Select Case e.Value
                Case "DIA"
                    e.Value = "Diaro"
                Case "ING"
                    e.Value = "Ingresos"
                Case "EGR"
                    e.Value = "Egresos"
            End Select
            Exit Sub

        End If

        If iCampo = grdIMP.Columns("Debe").Index Then
            ' A zero amount is shown blank, so each row shows a figure only in its debit or its
            ' credit column.
            If e.Value = "0" Then
                e.Value = ""
            End If
            Exit Sub
        End If

        If iCampo = grdIMP.Columns("Haber").Index Then
            If e.Value = "0" Then
                e.Value = ""
            End If
            Exit Sub
        End If

    End Sub

    Private Sub grdIMP_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles grdIMP.CellValidating

        If boEnProceso = True Then
            Exit Sub
        End If

    End Sub

    Private Sub grdIMP_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdIMP.CellValueChanged

        Dim iCol As Integer
        Dim iRow As Integer
        Dim i As Integer

        If boEnProceso = True Then
            Exit Sub
        End If

        iCol = e.ColumnIndex
        iRow = e.RowIndex

        ' Only the check-box column (index 1) is checked; edits to other columns skip the status
        ' check and the recount.
        If iCol <> 1 Then
            Return
        End If

        ' Column 0 holds a per-row code: positive values and -1 mean the entry is already stored,
        ' -2 means a different fiscal year, -3 an unaccepted entry type, and -10 to -12 account
        ' problems; each blocks checking with a message, and other codes allow it.
        Select Case grdIMP.Rows(iRow).Cells(0).Value
            Case Is > 0, -1
                If grdIMP.Rows(iRow).Cells(1).Value Then
                    MsgBox("Los datos para esta Póliza ya se encuentran en la base de datos", MsgBoxStyle.Information, Me.Text)
                    ' Setting the value back to False raises this handler again; that nested call
                    ' finds the box unchecked, skips the message and only recounts.
                    grdIMP.Rows(iRow).Cells(1).Value = False
                End If
            Case -2
                If grdIMP.Rows(iRow).Cells(1).Value Then
                    MsgBox("Los datos de importación de la Póliza no pertencen al ejercicio actual (" & AP_Ejercicio & ")", MsgBoxStyle.Information, Me.Text)
                    grdIMP.Rows(iRow).Cells(1).Value = False
                End If
            Case -3
                If grdIMP.Rows(iRow).Cells(1).Value Then
                    MsgBox("Los datos de importación del Tipo de Póliza no es aceptado", MsgBoxStyle.Information, Me.Text)
                    grdIMP.Rows(iRow).Cells(1).Value = False
                End If
            Case -10
                If grdIMP.Rows(iRow).Cells(1).Value Then
                    MsgBox("La cuenta " & grdIMP.Rows(e.RowIndex).Cells("NumCta").Value & " no existe en el catálogo de cuentas", MsgBoxStyle.Information, Me.Text)
                    grdIMP.Rows(iRow).Cells(1).Value = False
                End If
            Case -11
                If grdIMP.Rows(iRow).Cells(1).Value Then
                    MsgBox("La cuenta " & grdIMP.Rows(e.RowIndex).Cells("NumCta").Value & " no tiene una cuenta acumuladora, es posible que hayan sido modificados los datos de la cuenta", MsgBoxStyle.Information, Me.Text)
                    grdIMP.Rows(iRow).Cells(1).Value = False
                End If
            Case -12
                If grdIMP.Rows(iRow).Cells(1).Value Then
                    MsgBox("La cuenta " & grdIMP.Rows(e.RowIndex).Cells("NumCta").Value & " no se puede localizar en la base de datos como una cuenta afectable, es posible que hayan sido modificados los datos de la cuenta", MsgBoxStyle.Information, Me.Text)
                    grdIMP.Rows(iRow).Cells(1).Value = False
                End If
        End Select

        ' Recounts from scratch instead of adding or subtracting one, so the total stays correct
        ' however many rows the user changed.
        lMovsImp = 0
        For i = 0 To grdIMP.Rows.Count - 1
            If grdIMP.Rows(i).Cells(1).Value <> 0 Then
                lMovsImp += 1
            End If
        Next i

        txMovsImp.Text = lMovsImp

    End Sub

    Private Sub grdEMS_SelectionChanged(sender As Object, e As EventArgs) Handles grdIMP.SelectionChanged

        subVerificarEstado()

    End Sub

    ''' <summary>
    ''' Returns True on any failure (catalog load, no movements, or a parse error) and False on
    ''' success, which is the reverse of what the calling Load expects for a success flag.
    ''' </summary>
    Private Function subCargarDatos() As Boolean

        ' Any bad field in any line jumps to ErrorHandler, so a single malformed line aborts the whole load
        ' and the form closes.
        On Error GoTo ErrorHandler

        Dim rs As New DataSet
        Dim aPolizas() As String = {}
        Dim aCampos() As String
        Dim dtFechaPol As DateTime

        ' Set first so that grid events raised during binding and setup are ignored; the early
        ' failure returns leave it True, but the form then closes.
        boEnProceso = True

        ' ********************************************************************
        ' *** Extraer los datos de los catálogos de cuentas
        ' ********************************************************************
        If pfrCC_DataSet2(rs, "") = True Then
            Return True
        End If

        ' ********************************************************************
        ' *** Cargar los datos de los movimientos en la memoria temporal
        ' ********************************************************************
        frmIMP_Polizas.subMovimientos(aPolizas)
        If aPolizas.Length < 1 Then
            MsgBox("No ha sido posible cargar los datos de las cuentas", MsgBoxStyle.Critical, Me.Text)
            Return True
        End If

        ReDim aIMP_Movs(aPolizas.Length - 1)

        lMovsImp = 0

        ' ********************************************************************
        ' *** Realizar la verificación de los datos a importar
        ' ********************************************************************
        For n = 0 To aPolizas.Length - 1
            ' Fields are split on "||" and read by position: field 2 is an OLE Automation date
            ' number, field 6 chooses the debit or credit side, field 7 is the amount, and field
            ' 13 equal to 1 starts the row checked.
            aCampos = Split(aPolizas(n), "||", -1, CompareMethod.Text)
            dtFechaPol = DateTime.FromOADate(aCampos(2))
            ' When field 6 is "1", field 7 goes into the first amount argument and 0 into the
            ' second, otherwise the reverse; for example, "1" with "150" gives 150 and 0.
            aIMP_Movs(n) = New modDef.IMP_Poliza(CInt(aCampos(10)), (aCampos(13) = 1), aCampos(0), CType(aCampos(1), Int64), dtFechaPol,
                                                    CInt(aCampos(11)), aCampos(3), CType(aCampos(12), Int64), aCampos(4), aCampos(5),
                                                    If(aCampos(6) = "1", aCampos(7), 0), If(aCampos(6) <> "1", aCampos(7), 0), aCampos(8))

            iCantMovs += 1
            ' Counts rows that start checked, so txMovsImp matches the initial check boxes before
            ' any edits.
            If aCampos(13) = 1 Then
                lMovsImp += 1
            End If

        Next n

        ' The array length is what the totals box and the Next/Last button limits in
        ' subVerificarEstado rely on.
        iCantMovs = aIMP_Movs.Length

        txTotMovs.Text = iCantMovs
        txMovsImp.Text = lMovsImp

        ' ********************************************************************
        ' *** Mostrar los datos en pantalla
        ' ********************************************************************
        grdIMP.DataSource = aIMP_Movs
        ' Empty cells show "-" instead of a blank.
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

        ' Only the listed columns are shown with set widths and headers; id, Periodo, IdCta and
        ' any column not listed are hidden.
        For n = 0 To grdIMP.ColumnCount - 1
            Select Case grdIMP.Columns(n).Name
                Case "id"
                    grdIMP.Columns(n).Width = grdIMP.Columns(n).MinimumWidth
                    grdIMP.Columns(n).Visible = False
                Case "importar"
                    grdIMP.Columns(n).Width = 60
                    grdIMP.Columns(n).HeaderText = "Importar"
                    grdIMP.Columns(n).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "TipoPoliza"
                    grdIMP.Columns(n).Width = 80
                    grdIMP.Columns(n).HeaderText = "Tipo de Póliza"
                Case "NumPoliza"
                    grdIMP.Columns(n).Width = 80
                    grdIMP.Columns(n).HeaderText = "Número de Póliza"
                Case "fPoliza"
                    grdIMP.Columns(n).Width = 90
                    grdIMP.Columns(n).HeaderText = "Fecha de Póliza"
                    grdIMP.Columns(n).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    grdIMP.Columns(n).DefaultCellStyle.Format = "dd-MMM-yyyy"
                Case "Periodo"
                    grdIMP.Columns(n).Width = grdIMP.Columns(n).MinimumWidth
                    grdIMP.Columns(n).Visible = False
                Case "Concepto"
                    grdIMP.Columns(n).Width = 200
                    grdIMP.Columns(n).HeaderText = "Concepto"
                Case "IdCta"
                    grdIMP.Columns(n).Width = grdIMP.Columns(n).MinimumWidth
                    grdIMP.Columns(n).Visible = False
                Case "NumCta"
                    grdIMP.Columns(n).Width = 120
                    grdIMP.Columns(n).HeaderText = "Número de Cuenta"
                Case "NomCta"
                    grdIMP.Columns(n).Width = 250
                    grdIMP.Columns(n).HeaderText = "Nombre de la Cuenta"
                Case "Debe"
                    grdIMP.Columns(n).Width = 80
                    grdIMP.Columns(n).HeaderText = "Debe"
                    grdIMP.Columns(n).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    grdIMP.Columns(n).DefaultCellStyle.Format = "#,##0.00"
                Case "Haber"
                    grdIMP.Columns(n).Width = 80
                    grdIMP.Columns(n).HeaderText = "Haber"
                    grdIMP.Columns(n).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    grdIMP.Columns(n).DefaultCellStyle.Format = "#,##0.00"
                Case "Referencia"
                    grdIMP.Columns(n).Width = 200
                    grdIMP.Columns(n).HeaderText = "Referencia"
                Case Else
                    grdIMP.Columns(n).Width = grdIMP.Columns(n).MinimumWidth
                    grdIMP.Columns(n).Visible = False
            End Select
            ' This works out to: only "importar" is editable and every other column is read-only;
            ' for "importar" the final And is False, and for any other name the first Or is True
            ' and the And is True. chkMod can later unlock columns through its own handler.
            grdIMP.Columns(n).ReadOnly = ((grdIMP.Columns(n).Name <> "importar") Or (chkMod.Checked = False) Or (grdIMP.Columns(n).Name = "TipoCta") Or
                                            (grdIMP.Columns(n).Name = "NumCta")) And (grdIMP.Columns(n).Name <> "importar")
        Next n

        ' Gives the grid focus so a current row exists when subVerificarEstado reads it.
        grdIMP.Select()

        subVerificarEstado()
        ' Cleared only after the grid is fully set up, so the first real user edit is the first
        ' one validated.
        boEnProceso = False

        Return False

ErrorHandler:
        ' Every parse or conversion error in the loop ends here, so one bad record stops the whole
        ' import list from loading.
        MsgBox("Error al cargar los datos de las empresas" & vbNewLine & "Error # " & Err.Number &
               "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Return True

        Resume

    End Function

    Private Sub subVerificarEstado()

        ' ********************************************************************
        ' *** Esta subrutina se encarga de revisar los controles y habilitar, o no
        ' *** los correspondientes de acuerdo a la situación actual
        ' ********************************************************************

        Dim iMov As Integer

        ' CurrentRow is Nothing when the grid has no current row; the failed read is then skipped
        ' and iMov stays 0, so First and Previous are disabled.
        On Error Resume Next

        iMov = grdIMP.CurrentRow.Index

        cmdMov_Primero.Enabled = (iMov > 0)
        cmdMov_Anterior.Enabled = (iMov > 0)
        ' Compares against iCantMovs rather than the grid's row count; for example, with 5
        ' movements, row 4 disables Next and Last.
        cmdMov_Siguiente.Enabled = (iMov < iCantMovs - 1)
        cmdMov_Ultimo.Enabled = (iMov < iCantMovs - 1)

    End Sub

End Class

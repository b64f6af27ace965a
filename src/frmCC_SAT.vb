''' <summary>
''' Shows the "Catalogo_SAT" table in a read-only grid, with first, previous, next and last buttons
''' to move through its rows and a button to export the grid to Excel. Load calls subCargarDatos,
''' which returns True on failure. In that case boCerrarForm is set, and the form closes itself once
''' it becomes visible. Otherwise the menu item tsmi_CC_SAT is checked, and it is cleared again when
''' the form closes. Each move and each selection change ends in subVerificarEstado, which enables
''' the buttons by comparing the current row index with iCantCtas.
''' </summary>
Public Class frmCC_SAT
    ''' <summary>
    ''' Set by Load when loading fails; VisibleChanged reads it to close the form after Load has
    ''' finished.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Row count of the loaded table, taken at load time; it is the upper bound for the next and
    ''' last buttons.
    ''' </summary>
    Private iCantCtas As Integer

    Private Sub cmdExpExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExpExcel.Click
        pfcEX_Excel({Me.Text}, Me.grdCSAT, New String() {}, 0L, "", False, True, True)
    End Sub

    Private Sub cmdMov_Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Anterior.Click
        Dim iCont As Integer

        ' Nothing to move on an empty grid or when the first row is already selected.
        If grdCSAT.Rows.Count < 1 Then Exit Sub
        If grdCSAT.Rows(0).Selected Then Exit Sub

        ' Scanning starts at the second row, so iCont - 1 is never negative; MultiSelect is off,
        ' so only one row can match.
        For iCont = 1 To (grdCSAT.Rows.Count - 1)
            If grdCSAT.Rows(iCont).Selected Then
                grdCSAT.Rows(iCont - 1).Selected = True
                ' Setting CurrentCell moves the current row, which subVerificarEstado reads, along
                ' with the selection.
                grdCSAT.CurrentCell = grdCSAT.Item(1, iCont - 1)
                Exit For
            End If
        Next
        Call subVerificarEstado()
    End Sub

    Private Sub cmdMov_Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Primero.Click
        If grdCSAT.Rows.Count < 1 Then Exit Sub
        If grdCSAT.Rows(0).Selected Then Exit Sub

        grdCSAT.Rows(0).Selected = True
        grdCSAT.CurrentCell = grdCSAT.Item(1, 0)
        Call subVerificarEstado()
    End Sub

    Private Sub cmdMov_Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Siguiente.Click
        Dim iCont As Integer

        If grdCSAT.Rows.Count < 1 Then Exit Sub
        If grdCSAT.Rows(grdCSAT.Rows.Count - 1).Selected Then Exit Sub

        ' The loop stops at the second-to-last row so iCont + 1 stays in range: with 5 rows it
        ' checks 0 to 3 and can select row 4 at most.
        For iCont = 0 To (grdCSAT.Rows.Count - 2)
            If grdCSAT.Rows(iCont).Selected Then
                grdCSAT.Rows(iCont + 1).Selected = True
                grdCSAT.CurrentCell = grdCSAT.Item(1, iCont + 1)
                Exit For
            End If
        Next
        Call subVerificarEstado()
    End Sub

    Private Sub cmdMov_Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Ultimo.Click
        If grdCSAT.Rows.Count < 1 Then Exit Sub

        grdCSAT.Rows(grdCSAT.Rows.Count - 1).Selected = True
        grdCSAT.CurrentCell = grdCSAT.Item(1, (grdCSAT.Rows.Count - 1))
        Call subVerificarEstado()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub frmCC_SAT_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closing
        ' Undoes the check that Load put on the menu item.
        frmAP_Menu.tsmi_CC_SAT.Checked = False
    End Sub

    Private Sub frmCC_SAT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        boCerrarForm = False

        If subCargarDatos() Then
            boCerrarForm = True
        Else
            frmAP_Menu.tsmi_CC_SAT.Checked = True
            ' Sizes the grid to the panel before the first display, not only on later resizes.
            Call frmCC_SAT_Resize(sender, e)
        End If
    End Sub

    Private Sub frmCC_SAT_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Leaves a margin equal to the grid's Left on both sides: with Panel2 800 wide and Left
        ' 10, the width is 780.
        grdCSAT.Width = (Me.Panel2.Width - (grdCSAT.Left * 2))
        grdCSAT.Height = Me.Panel2.Height - grdCSAT.Top - grdCSAT.Left
    End Sub

    Private Sub frmCC_SAT_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then Me.Close()
    End Sub

    Private Sub grdEMS_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCSAT.SelectionChanged
        Call subVerificarEstado()
    End Sub

    Private Function subCargarDatos() As Boolean
        On Error GoTo ErrCargarDatos
        Dim objCargarCSAT As New DataSet

        ' A True result from the loader counts as failure, so the grid is left unbound.
        If pfrCSAT_Grd_DataSet(objCargarCSAT) Then Return True

        ' Stored before binding so subVerificarEstado has the bound for the next and last buttons.
        iCantCtas = objCargarCSAT.Tables("Catalogo_SAT").Rows.Count
        grdCSAT.DataSource = objCargarCSAT.Tables("Catalogo_SAT")
        grdCSAT.DefaultCellStyle.NullValue = "-"

        grdCSAT.AllowUserToAddRows = False
        grdCSAT.AllowUserToDeleteRows = False
        grdCSAT.AllowUserToOrderColumns = True
        grdCSAT.ReadOnly = True
        grdCSAT.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdCSAT.MultiSelect = False
        grdCSAT.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdCSAT.AllowUserToResizeColumns = True
        grdCSAT.AllowUserToResizeRows = False

        grdCSAT.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdCSAT.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdCSAT.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdCSAT.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdCSAT.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

        ' Columns are set up by name, so their order does not matter; unmatched names keep the
        ' defaults.
        For iCont As Integer = 0 To (grdCSAT.ColumnCount - 1)
            Dim strNombreColumna As String

            strNombreColumna = grdCSAT.Columns(iCont).Name
            Select Case strNombreColumna
                Case "IdCtaSAT", "CodAgrupAnt"
                    grdCSAT.Columns(iCont).Visible = False
                Case "Nivel", "Version"
                    grdCSAT.Columns(iCont).Width = 45

                Case "CodAgrup"
                    grdCSAT.Columns(iCont).Width = 90
                    grdCSAT.Columns(iCont).HeaderText = "Código agrupador"

                Case "TipoCuenta"
                    grdCSAT.Columns(iCont).Width = 200
                    grdCSAT.Columns(iCont).HeaderText = "Tipo de Cuenta"

                Case "TipoCuenta2"
                    grdCSAT.Columns(iCont).Width = 180
                    grdCSAT.Columns(iCont).HeaderText = "Tipo de Cuenta"

                Case "NombreCuenta"
                    grdCSAT.Columns(iCont).Width = 400
                    grdCSAT.Columns(iCont).HeaderText = "Nombre de la Cuenta"

                Case Else

            End Select
        Next iCont
        grdCSAT.Select()
        Call subVerificarEstado()
        Exit Function

' Any runtime error in setup lands here, and returning True makes Load close the form.
ErrCargarDatos:
        MsgBox("Error al cargar los datos de las empresas" & vbNewLine &
               "Error # " & Err.Number & "; " & Err.Description,
               vbCritical + vbOKOnly, Me.Text)
        Return True
    End Function

    Private Sub subVerificarEstado()
        ' On an empty grid CurrentRow is Nothing, so reading its Index fails and is skipped,
        ' leaving iFila at 0; with iCantCtas 0 every button ends up disabled.
        On Error Resume Next
        Dim iFila As Integer

        iFila = grdCSAT.CurrentRow.Index
        Me.cmdMov_Primero.Enabled = (iFila > 0)
        Me.cmdMov_Anterior.Enabled = (iFila > 0)
        ' With 10 rows, row 9 gives 9 < 9, which is False, so next and last are disabled on the
        ' final row.
        Me.cmdMov_Siguiente.Enabled = (iFila < (iCantCtas - 1))
        Me.cmdMov_Ultimo.Enabled = (iFila < (iCantCtas - 1))
    End Sub
End Class

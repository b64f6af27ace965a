''' <summary>
''' Loads an account list through frmIMP_CatCuentas.subCuentas, matches each line against the
''' accounts already stored in Catalogo_Cuentas, shows the result in grdIMP for the user to pick
''' from, and writes the picked accounts back through an OleDb adapter. Load runs subCargarDatos to
''' build aIMP_Cuentas and bind the grid. If that fails, boCerrarForm is set and the form closes
''' once it becomes visible. The grid handlers and the select and clear buttons keep the import
''' count in txCtasImp current, and boEnProceso mutes per-cell handling during bulk changes.
''' cmdImportar_Click inserts or updates rows one at a time, reports the counts and closes the form.
''' </summary>
Public Class frmIMP_CatCtas
    ''' <summary>
    ''' Set by Load when subCargarDatos fails. The VisibleChanged handler reads it to close the
    ''' form, so closing is deferred until the form is shown.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Total number of grid rows. subVerificarEstado uses it as the upper bound when enabling the
    ''' Next and Last buttons.
    ''' </summary>
    Private iCantCtas As Integer

    ''' <summary>
    ''' True while code writes many cells at once. CellValueChanged and DoubleClick return early
    ''' while it is set, so bulk changes raise no per-row confirmation prompts and no repeated
    ''' recounts.
    ''' </summary>
    Private boEnProceso As Boolean
    ''' <summary>
    ''' Number of rows whose import cell is set, shown in txCtasImp. subCargarDatos first counts
    ''' only the accounts that have no match in the database.
    ''' </summary>
    Private lCtasImp As Long
    ''' <summary>
    ''' Rows built by subCargarDatos and bound directly as the grid's DataSource, so grid edits land
    ''' in these objects.
    ''' </summary>
    Private aIMP_Cuentas() As modDef.IMP_CatCtas
    ''' <summary>
    ''' Becomes True once any loaded line carries a non-empty seventh field. It then shows the
    ''' CodAgrup column and lets the import write that column's value.
    ''' </summary>
    Dim boCodAgrup As Boolean = False

    ''' <summary>
    ''' Turns editing of the data columns on and off. Column 0 (id), column 1 (import flag) and
    ''' column 2 (account number) are outside the loop, so their read-only state set in
    ''' subCargarDatos is kept.
    ''' </summary>
    Private Sub chk1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMod.CheckedChanged
        For tFor = 3 To grdIMP.ColumnCount - 2 ' - 2 para no tomar en cuenta ni la última columna que se agregó para el ambiente de las cuentas
            grdIMP.Columns(tFor).ReadOnly = Not chkMod.Checked
        Next
    End Sub
    ''' <summary>
    ''' Marks every row for import. The flag is set around the loop so that CellValueChanged does
    ''' not ask about existing accounts once per row; the count is then rebuilt a single time.
    ''' </summary>
    Private Sub cmdSelecc_Todos_Click(sender As Object, e As EventArgs) Handles cmdSelecc_Todos.Click
        boEnProceso = True
        For nRen = 0 To grdIMP.Rows.Count - 1
            ' -1 is the numeric form of True in VB.
            grdIMP.Rows(nRen).Cells("importar").Value = -1
        Next
        boEnProceso = False
        subContarCtasImp()
    End Sub
    ''' <summary>
    ''' Recounts the marked rows from column 1 of each row and shows the total. Any non-zero value
    ''' counts, so both True and -1 are counted.
    ''' </summary>
    Private Sub subContarCtasImp()
        lCtasImp = 0
        For nRen = 0 To grdIMP.Rows.Count - 1
            If grdIMP.Rows(nRen).Cells(1).Value <> 0 Then lCtasImp += 1
        Next
        txCtasImp.Text = lCtasImp
    End Sub
    ''' <summary>
    ''' Clears every import mark, muting the grid handlers in the same way as the select-all button,
    ''' then recounts, which gives 0.
    ''' </summary>
    Private Sub cmdSelecc_Quitar_Click(sender As Object, e As EventArgs) Handles cmdSelecc_Quitar.Click
        boEnProceso = True
        For nRen = 0 To grdIMP.Rows.Count - 1
            grdIMP.Rows(nRen).Cells("importar").Value = 0
        Next
        boEnProceso = False
        subContarCtasImp()
    End Sub
    ''' <summary>
    ''' Saves every marked row into Catalogo_Cuentas. A row with a positive id in column 0 updates
    ''' the stored account; any other row becomes a new record filled with defaults. Each row is
    ''' sent to the database as soon as it is built. Because of this, a failure partway through
    ''' leaves the earlier rows saved, and the error message reports how many were saved.
    ''' </summary>
    Private Sub cmdImportar_Click(sender As Object, e As EventArgs) Handles cmdImportar.Click
        On Error GoTo Error_Manejador

        Dim lNumEmpresa As Long = 0 ' Para saber la cantidad de cuentas modificadas
        Dim lNumNuevas As Long = 0 ' Para saber la cantidad de cuentas nuevas
        ' sError always holds a description of the current step. The error handler shows it, so
        ' the message says where the failure happened, for example the row number.
        Dim sError As String = "Error al cargar los datos iniciales de la pantalla de Catalogo de Cuentas"

        Dim adoDAdapter As New OleDb.OleDbDataAdapter
        Dim adoDSet As New DataSet

        ' pfrCC_DataSet returns True on failure, and in that case the method returns without any
        ' message of its own.
        If modEMA.pfrCC_DataSet(adoDAdapter, adoDSet) Then Exit Sub
        Dim adoDRow As DataRow, lcodigo As Long
        Dim sTipoCta As String
        If adoDSet Is Nothing Then
            sError = "No ha sido posible cargar los datos del Catalogo de Cuentas"
            GoTo Termina
        End If

        sError = "Error al validar los datos a guardar"
        sTipoCta = ""
        For nRen = 0 To grdIMP.Rows.Count - 1
            ' Rows are numbered from 1 in the message: grid row 0 is reported as row 1.
            sError = "Error al validar los datos a guardar, renglón # " & (nRen + 1)
            If (grdIMP.Rows(nRen).Cells(1).Value) Then
                sTipoCta = ""
                ' Turns the type shown in column 7 into the three-letter stored code, accepting
                ' either the code or the full name. For example "Pasivo" becomes "Pas", and any
                ' text not listed is stored as an empty string.
                Select Case grdIMP.Rows(nRen).Cells(7).Value
                    Case "Act", "Activo" : sTipoCta = "Act"
                    Case "Pas", "Pasivo" : sTipoCta = "Pas"
                    Case "Cap", "Capital" : sTipoCta = "Cap"
                    Case "Ing", "Ingresos" : sTipoCta = "Ing"
                    Case "Cos", "Costos" : sTipoCta = "Cos"
                    Case "Gas", "Gastos" : sTipoCta = "Gas"
                    Case "Ord", "Cuentas de Orden" : sTipoCta = "Ord"
                    Case Else : sTipoCta = ""
                End Select

                lcodigo = CLng(grdIMP.Rows(nRen).Cells(0).Value)
                ' The command builder produces the insert and update commands that
                ' adoDAdapter.Update uses below.
                With New System.Data.OleDb.OleDbCommandBuilder(adoDAdapter)
                    If lcodigo > 0 Then
                        With adoDSet.Tables("Catalogo_Cuentas")
                            ' Rows.Find looks the row up by the table's primary key, so the
                            ' dataset must define one for the id value taken from column 0.
                            adoDRow = .Rows.Find(lcodigo)
                        End With
                        adoDRow.BeginEdit()

                        ' The parent account of an existing record is replaced only when the grid
                        ' supplies one. An empty cell keeps the stored SubCtaDe.
                        If Not (grdIMP.Rows(nRen).Cells(4).Value Is Nothing) _
                            AndAlso grdIMP.Rows(nRen).Cells(4).Value <> "" _
                            AndAlso grdIMP.Rows(nRen).Cells(4).Value <> "" Then
                            ' IdSubCtaDe is reset whenever SubCtaDe changes, so the stored parent
                            ' id is not left pointing at the old parent.
                            adoDRow("IdSubCtaDe") = 0 ' SE AGREGÓ PARA QUE TOMÉ EL ID CORRECTO
                            adoDRow("SubCtaDe") = grdIMP.Rows(nRen).Cells(4).Value
                        End If
                    Else
                        ' A negative id also takes this branch and is forced to 0. The counting
                        ' and Rows.Add steps below then treat the row as new.
                        lcodigo = 0
                        ' A new record gets a fixed set of defaults here. The fields shared with
                        ' updates are filled after the If block.
                        adoDRow = adoDSet.Tables("Catalogo_Cuentas").NewRow
                        adoDRow.BeginEdit()

                        adoDRow("NumCta") = grdIMP.Rows(nRen).Cells(2).Value

                        adoDRow("CodAgrup") = "0"
                        adoDRow("VerCodAgrup") = iVerCodAgrup
                        adoDRow("Detalle") = False

                        adoDRow("F_Alta") = Now()
                        adoDRow("Exportado") = 0
                        adoDRow("Detalle") = False
                        adoDRow("CC_ManejoReportes") = "NM"
                        adoDRow("Exportar") = -1
                        adoDRow("MayorDe") = False
                        adoDRow("CtaEspecial") = ""
                        adoDRow("F_Baja") = Date.MinValue
                        adoDRow("F_Elim") = Date.MinValue
                        adoDRow("MovEj") = 0
                        adoDRow("Exportado") = 0
                        adoDRow("Exportado") = 0
                        adoDRow("Afectable") = False
                        adoDRow("CtaEspecial") = "-"
                        adoDRow("Naturaleza_Manejo") = 0
                        adoDRow("RFC") = "-"
                        adoDRow("IdCtaAsoc") = 0
                        adoDRow("BancoClave") = "-"
                        adoDRow("DatosAdd1") = "-"
                        adoDRow("IVA_Porc") = 0.16
                        adoDRow("IVA_NoDeducible") = 0
                        adoDRow("IVA_Retencion") = 0
                        adoDRow("IdSubCtaDe") = 0 ' SE AGREGÓ PARA QUE TOMÉ EL ID CORRECTO
                        ' Or evaluates both sides; an empty or missing parent is stored as "-".
                        If grdIMP.Rows(nRen).Cells(4).Value Is Nothing Or grdIMP.Rows(nRen).Cells(4).Value = "" Then
                            adoDRow("SubCtaDe") = "-"
                        Else
                            adoDRow("SubCtaDe") = grdIMP.Rows(nRen).Cells(4).Value
                        End If
                    End If

                    ' The fields from here on are written for both new and updated records, taking
                    ' type, name, creditor flag and level from columns 7, 3, 5 and 6.
                    adoDRow("TipoCuenta") = sTipoCta
                    adoDRow("NomCta") = grdIMP.Rows(nRen).Cells(3).Value

                    adoDRow("Acredora") = grdIMP.Rows(nRen).Cells(5).Value
                    adoDRow("Nivel") = grdIMP.Rows(nRen).Cells(6).Value
                    ' CodAgrup is taken from column 8 only when the loaded file had that field; an
                    ' empty cell stores "0". Without the field, new records keep the "0" set above
                    ' and existing ones keep their stored code.
                    If boCodAgrup Then
                        If grdIMP.Rows(nRen).Cells(8).Value = "" Then
                            adoDRow("CodAgrup") = "0"
                        Else
                            adoDRow("CodAgrup") = grdIMP.Rows(nRen).Cells(8).Value
                        End If
                    End If

                    adoDRow("VerCodAgrup") = iVerCodAgrup

                    adoDRow("NivelTipoCuenta") = -1
                    adoDRow("NivelSistema") = -1
                    adoDRow("ISR_Integra") = -1

                    adoDRow("IdTemp1") = 0
                    adoDRow("IdTemp2") = 0
                    adoDRow("IdTemp3") = 0

                    adoDRow("CoPropiedad") = 0
                    adoDRow("FactorAplicacion") = 1
                    adoDRow("F_Mod") = Now()
                    adoDRow.EndEdit()

                    ' Only new rows need adding to the table; rows found with Rows.Find are
                    ' already in it and are edited in place.
                    If Not (lcodigo > 0) Then
                        adoDSet.Tables("Catalogo_Cuentas").Rows.Add(adoDRow)
                    End If

                    ' Update runs inside the loop, so each account is written before the next row
                    ' is read.
                    adoDAdapter.Update(adoDSet, "Catalogo_Cuentas")

                    'LLEVAR EN CUANTO SOLO AGRGAN CON EL ID > 0 Y CUANTO SE VAN AGREGAR 
                    If lcodigo > 0 Then
                        lNumEmpresa += 1
                    Else
                        lNumNuevas += 1
                    End If
                End With
            End If
            ' Cleared so that a row from one pass cannot be reused by the next.
            adoDRow = Nothing
        Next

        sError = ""
        ' Picks the summary message. For example, 3 new and 2 updated gives "Se agregaron 3 y
        ' modificaron 2 cuentas al catálogo"; none of either gives the no-changes message.
        If lNumNuevas > 0 And lNumEmpresa > 0 Then
            sError = "Se agregaron " & lNumNuevas & " y modificaron " & lNumEmpresa & " cuentas al catálogo"
        Else
            If lNumNuevas > 0 Then
                sError = "Se agregaron " & lNumNuevas & " cuentas al catálogo"
            Else
                If lNumEmpresa > 0 Then
                    sError = "Se modificaron " & lNumEmpresa & " cuentas al catálogo"
                Else
                    sError = "No se realizaron modificaciones al catálogo de cuentas"
                End If
            End If
        End If

        adoDAdapter.Dispose()
        adoDSet.Dispose()
        ' After a successful import, the configuration value CC_Niveles is saved as "Act", and the
        ' menus and the linked account lists are then refreshed.
        modEMA.pfrEM_Config_Guardar("CC_Niveles", "Act")

        MsgBox(sError, MsgBoxStyle.Exclamation, Me.Text)

        '-- Actualiza las cuentas en el menu de Cuentas
        modContadorExpress100.pfaActualiza("Cuenta", Me.Name)
        ' Manda a llamar al catalógo de SAT
        Call pfrSAT_CatalogoCuentas_120()
        Call pfrCC_Afectables(False, Me.Name)

        Close()

        Exit Sub
' Reached on any runtime error. sError still names the failing step; the handler adds the partial
' counts and the error number and description to it.
Error_Manejador:
        If lNumNuevas > 0 Or lNumEmpresa > 0 Then
            If lNumNuevas > 0 And lNumEmpresa > 0 Then
                sError = sError & vbCrLf & "Se agregaron " & lNumNuevas & " y modificaron " & lNumEmpresa & " cuentas al catálogo"
            Else
                If lNumNuevas > 0 Then
                    sError = sError & vbCrLf & "Se agregaron " & lNumNuevas & " cuentas al catálogo"
                Else
                    If lNumEmpresa > 0 Then
                        sError = sError & vbCrLf & "Se modificaron " & lNumEmpresa & " cuentas al catálogo"
                    End If
                End If
            End If
        End If
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
' Also reached directly when the dataset could not be loaded, in which case only sError is shown.
Termina:
        MsgBox(sError, MsgBoxStyle.Critical, Me.Text)
    End Sub
    ''' <summary>
    ''' Moves the current cell one row up in the same column. The loop finds the current row index:
    ''' at row 3 it selects row 2.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        If grdIMP.Rows.Count < 1 Then Exit Sub
        If grdIMP.Rows(0).Selected Then Exit Sub

        Dim iColActiva As Integer = grdIMP.CurrentCell.ColumnIndex

        For nreg = 1 To grdIMP.Rows.Count - 1
            If grdIMP.CurrentCell.RowIndex = nreg Then
                grdIMP.Rows(nreg - 1).Selected = True
                ' Setting CurrentCell also raises SelectionChanged, which refreshes the button
                ' state before the explicit call below.
                grdIMP.CurrentCell = grdIMP(iColActiva, nreg - 1)
                Exit For
            End If
        Next
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Goes to row 0, placing the cursor in column 1, the import flag.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If grdIMP.Rows.Count < 1 Then Exit Sub
        If grdIMP.Rows(0).Selected Then Exit Sub

        grdIMP.Rows(0).Selected = True
        grdIMP.CurrentCell = grdIMP(1, 0)
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Moves one row down in the same column, and does nothing when the last row is current. The
    ''' loop stops at the second-to-last index so that nRen + 1 stays in range.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If grdIMP.Rows.Count < 1 Then Exit Sub

        Dim nRen As Integer
        Dim iColActiva As Integer = grdIMP.CurrentCell.ColumnIndex

        nRen = grdIMP.Rows.Count - 1
        If grdIMP.CurrentCell.RowIndex = nRen Then Exit Sub

        For nRen = 0 To grdIMP.Rows.Count - 2
            If grdIMP.CurrentCell.RowIndex = nRen Then
                grdIMP.Rows(nRen + 1).Selected = True
                grdIMP.CurrentCell = grdIMP(iColActiva, nRen + 1)
                Exit For
            End If
        Next
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Goes to the last row, placing the cursor in column 1.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If grdIMP.Rows.Count < 1 Then Exit Sub

        Dim nRen As Integer
        nRen = grdIMP.Rows.Count - 1

        grdIMP.Rows(nRen).Selected = True
        grdIMP.CurrentCell = grdIMP(1, nRen)
        subVerificarEstado()
    End Sub
    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unchecks the menu item that Load checks, so the item reflects whether this form is open.
    ''' </summary>
    Private Sub frmIMP_CatCtas_Close(sender As Object, e As EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_CC_SAT.Checked = False
    End Sub
    ''' <summary>
    ''' Loads and binds the data first. On failure the form is flagged to close and the menu item
    ''' stays unchecked.
    ''' </summary>
    Private Sub frmIMP_CatCtas_Load(sender As Object, e As EventArgs) Handles Me.Load

        boCerrarForm = False

        If subCargarDatos() Then
            boCerrarForm = True
            Exit Sub
        End If

        frmAP_Menu.tsmi_CC_SAT.Checked = True

        ' Se llamó para que se de formato una sola vez al grid antes de llenarlo con datos
        Call frmIMP_CatCtas_Resize(sender, e)

        Dim lAltoPant As Long = Me.Height
        Dim lAnchoPant As Long = Me.Width

        ' A form that opens maximized is made normal at 95% of its size and offset by 2.5% of each
        ' side. For example, 1000 by 800 becomes 950 by 760, placed at left 25 and top 20.
        If Me.WindowState = FormWindowState.Maximized Then
            Me.Height = lAltoPant * 0.95
            Me.Width = lAnchoPant * 0.95
            Me.WindowState = FormWindowState.Normal
            Me.Top = lAltoPant * 0.025
            Me.Left = lAnchoPant * 0.025
        End If
    End Sub
    ''' <summary>
    ''' Stretches the grid to fill Panel2, using its Left value as the margin at the sides and
    ''' bottom, and right-aligns chkMod with the grid. For example, a panel width of 800 with Left
    ''' 10 gives a grid width of 780.
    ''' </summary>
    Private Sub frmIMP_CatCtas_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        grdIMP.Width = Panel2.Width - grdIMP.Left * 2
        grdIMP.Height = Panel2.Height - grdIMP.Top - grdIMP.Left
        chkMod.Left = grdIMP.Left + grdIMP.Width - chkMod.Width
    End Sub
    Private Sub frmIMP_CatCtas_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then Me.Close()
    End Sub

    ''' <summary>
    ''' Double-clicking the import column sets every row to the opposite of the clicked cell's value
    ''' after a confirmation. For example, double-clicking an unchecked cell checks all rows.
    ''' </summary>
    Private Sub grdIMP_DoubleClick(sender As Object, e As EventArgs) Handles grdIMP.DoubleClick
        If boEnProceso Then Exit Sub

        Dim iColActiva As Integer = grdIMP.CurrentCell.ColumnIndex
        Dim iRenActivo As Integer = grdIMP.CurrentCell.RowIndex
        If grdIMP.Columns(iColActiva).Name = "importar" Then
            Dim boSeleccionado As Boolean = grdIMP.Rows(iRenActivo).Cells(iColActiva).Value
            If Not boSeleccionado Then
                If MsgBox("¿ Desea seleccionar todos las cuentas a importar ?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, Me.Text) <> MsgBoxResult.Yes Then Exit Sub
            Else
                If MsgBox("¿ Desea quitar la selección todos las cuentas a importar ?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, Me.Text) <> MsgBoxResult.Yes Then Exit Sub
            End If
            boEnProceso = True
            For nRen = 0 To grdIMP.Rows.Count - 1
                grdIMP.Rows(nRen).Cells(iColActiva).Value = Not boSeleccionado
            Next
            boEnProceso = False
            subContarCtasImp()
        End If
    End Sub
    Private Sub grdIMP_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles grdIMP.CellValidating
        If boEnProceso Then Exit Sub
    End Sub
    ''' <summary>
    ''' Reacts only to user edits in column 1. For an account that already exists (non-zero id) that
    ''' has just been checked, the user must confirm the overwrite. Answering No unchecks the cell,
    ''' which raises this event again with the cell now False, so no second prompt appears. The
    ''' count is then rebuilt as in subContarCtasImp.
    ''' </summary>
    Private Sub grdIMP_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdIMP.CellValueChanged
        If boEnProceso Then Exit Sub

        Dim iColActiva As Integer = grdIMP.CurrentCell.ColumnIndex
        Dim iRenActivo As Integer = grdIMP.CurrentCell.RowIndex

        If iColActiva <> 1 Then Exit Sub

        ' CurrentCell is used rather than e's indices, so the current cell is expected to be the
        ' one that changed.
        If grdIMP.Rows(iRenActivo).Cells(0).Value <> 0 Then
            If grdIMP.Rows(iRenActivo).Cells(1).Value Then
                If MsgBox("Los datos para esta cuenta ya se encuentran en la base de datos" & vbCrLf & _
                        "¿ Desea importar los nuevos datos de la cuenta actual ?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, Me.Text) <> MsgBoxResult.Yes Then
                    grdIMP.Rows(iRenActivo).Cells(1).Value = False
                End If
            End If
        End If

        lCtasImp = 0
        For nRen = 0 To grdIMP.Rows.Count - 1
            If grdIMP.Rows(nRen).Cells(1).Value <> 0 Then lCtasImp += 1
        Next
        txCtasImp.Text = lCtasImp

    End Sub
    Private Sub grdEMS_SelectionChanged(sender As Object, e As EventArgs) Handles grdIMP.SelectionChanged
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Returns True on any failure, which makes Load close the form, and returns False once the
    ''' grid is bound. boEnProceso stays set throughout the load so that the grid events raised by
    ''' binding do nothing.
    ''' </summary>
    Private Function subCargarDatos() As Boolean
        On Error GoTo Error_Manejador

        boEnProceso = True
        Dim adoDSet As New DataSet()

        ' pfrCC_DataSet2 returns True on failure. The dataset filled here is used only to find
        ' existing accounts by NumCta.
        If modEMA.pfrCC_DataSet2(adoDSet, "") Then
            Return True
        End If

        ' Each entry is one account line whose fields are separated by "||". From the code below:
        ' 0 number, 1 name, 2 parent, 3 creditor marker, 4 group, 5 type, 6 grouping code.
        Dim aCuentas(-1) As String
        Dim aCampos() As String
        frmIMP_CatCuentas.subCuentas(aCuentas)

        ' aCuentas starts empty; if it is still empty after subCuentas, loading ends.
        If aCuentas.Length < 1 Then
            MsgBox("No ha sido posible cargar los datos de las cuentas", MsgBoxStyle.Critical, Me.Text)
            Return True
        End If

        ' One grid object per loaded line, so the row index matches the line index.
        ReDim aIMP_Cuentas(aCuentas.Length - 1)
        lCtasImp = 0

        Dim adoRows() As DataRow
        Dim sNumCta As String
        Dim iIdCta As Integer
        Dim boAfectable As Boolean
        Dim iGrupoSAT As Integer ' Por si se agrega alguna clasificacion del SAT que se ponga cuando se importe el archivo
        Dim iNivel As Integer

        For nreg = 0 To aCuentas.Length - 1
            aCampos = Split(aCuentas(nreg), "||")
            ' Lines with fewer than 7 fields are padded with Nothing, so aCampos(6) never goes out
            ' of range. VB string comparison treats Nothing as "". Example: "1100||Caja" leaves
            ' fields 2 to 6 empty.
            Array.Resize(aCampos, 7)
            ' Checked before field 6 is normalized below, so only a non-empty value in the loaded
            ' text turns the column on.
            If Not boCodAgrup And aCampos(6) <> "" Then boCodAgrup = True
            sNumCta = aCampos(0)
            adoRows = adoDSet.Tables("Catalogo_Cuentas").Select("NumCta='" & aCampos(0) & "'")
            iIdCta = 0
            ' A line whose number matches a stored account takes that account's IdCta; an
            ' unmatched line keeps 0 and is treated as new.
            If adoRows.Count > 0 Then iIdCta = adoRows(0)("IdCta")

            ' Any value in field 3 other than "D" or "Deudura" counts as creditor. For example "A"
            ' gives True and "D" gives False.
            boAfectable = (aCampos(3) <> "D" And aCampos(3) <> "Deudura")
            iGrupoSAT = 0
            ' A numeric group is clamped to the range 0 to 100. For example "150" becomes 100 and
            ' "-3" becomes 0; text that is not numeric gives 0.
            If aCampos(4) <> "" And IsNumeric(aCampos(4)) Then
                iGrupoSAT = CLng(aCampos(4))
                If iGrupoSAT < 0 Then iGrupoSAT = 0
                If iGrupoSAT > 100 Then iGrupoSAT = 100
            End If

            ' The grouping code is kept only when it is numeric; anything else becomes "0". For
            ' example "A12" becomes "0".
            If Not IsNothing(aCampos(6)) AndAlso aCampos(6) <> "" Then
                If Not IsNumeric(aCampos(6)) Then aCampos(6) = "0"
            Else
                aCampos(6) = "0"
            End If

            ' The second argument is True only for unmatched accounts, and the new-account count
            ' lCtasImp grows in the same case.
            aIMP_Cuentas(nreg) = New modDef.IMP_CatCtas(iIdCta, _
                                                   iIdCta = 0, _
                                                   aCampos(0), _
                                                   aCampos(1), _
                                                   aCampos(2), _
                                                   boAfectable, _
                                                   iGrupoSAT, _
                                                   aCampos(5), _
                                                   aCampos(6))
            iCantCtas += 1
            If iIdCta = 0 Then lCtasImp += 1
        Next

        ' The final total is the array length, one for each loaded line.
        iCantCtas = aIMP_Cuentas.Length
        txTotCtas.Text = iCantCtas

        txCtasImp.Text = lCtasImp

        grdIMP.DataSource = aIMP_Cuentas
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

        ' Sets the width and title of each known column. The id column, any unnamed column and,
        ' without grouping codes, CodAgrup are hidden.
        For nCol = 0 To grdIMP.ColumnCount - 1
            Select Case grdIMP.Columns(nCol).Name
                Case "id" : grdIMP.Columns(nCol).Width = grdIMP.Columns(nCol).MinimumWidth : grdIMP.Columns(nCol).Visible = False
                Case "importar"
                    grdIMP.Columns(nCol).Width = 60
                    grdIMP.Columns(nCol).HeaderText = "Importar"
                    grdIMP.Columns(nCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "NumCta" : grdIMP.Columns(nCol).Width = 120 : grdIMP.Columns(nCol).HeaderText = "Número de Cuenta"
                Case "NomCta" : grdIMP.Columns(nCol).Width = 250 : grdIMP.Columns(nCol).HeaderText = "Nombre de la Cuenta"
                Case "SubCtaDe" : grdIMP.Columns(nCol).Width = 120 : grdIMP.Columns(nCol).HeaderText = "Subcuenta De"
                Case "Acredora"
                    grdIMP.Columns(nCol).Width = 80
                    grdIMP.Columns(nCol).HeaderText = "Acreedora"
                    grdIMP.Columns(nCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "Nivel"
                    grdIMP.Columns(nCol).Width = 40
                    grdIMP.Columns(nCol).HeaderText = "Nivel"
                    grdIMP.Columns(nCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "TipoCta" : grdIMP.Columns(nCol).Width = 120 : grdIMP.Columns(nCol).HeaderText = "Tipo de Cuenta"
                Case "CodAgrup"
                    If boCodAgrup Then
                        grdIMP.Columns(nCol).Width = 120 : grdIMP.Columns(nCol).HeaderText = "Códgo Agrupador del SAT"
                    Else
                        grdIMP.Columns(nCol).Width = grdIMP.Columns(nCol).MinimumWidth : grdIMP.Columns(nCol).Visible = False
                    End If
                Case Else : grdIMP.Columns(nCol).Width = grdIMP.Columns(nCol).MinimumWidth : grdIMP.Columns(nCol).Visible = False
            End Select
            ' For "importar", the final condition makes ReadOnly False. Every other column gets
            ' True. So on load only the import flag can be edited, whatever the state of chkMod.
            grdIMP.Columns(nCol).ReadOnly = ((grdIMP.Columns(nCol).Name <> "importar" Or Not chkMod.Checked) Or grdIMP.Columns(nCol).Name = "TipoCta" Or grdIMP.Columns(nCol).Name = "NumCta") And grdIMP.Columns(nCol).Name <> "importar"
        Next

        grdIMP.Select()
        subVerificarEstado()
        boEnProceso = False

        Return False

Error_Manejador:
        MsgBox("Error al cargar los datos de las empresas" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Return True
End Function
    ''' <summary>
    ''' Enables the navigation buttons from the current row. With iCantCtas = 5, row 0 disables
    ''' First and Previous, and row 4 disables Next and Last. Errors, such as there being no current
    ''' row yet, are skipped rather than raised.
    ''' </summary>
    Private Sub subVerificarEstado()
        On Error Resume Next


        Dim iReg As Integer = grdIMP.CurrentRow.Index

        cmdMov_Primero.Enabled = iReg > 0
        cmdMov_Anterior.Enabled = iReg > 0
        cmdMov_Siguiente.Enabled = iReg < (iCantCtas - 1)
        cmdMov_Ultimo.Enabled = iReg < (iCantCtas - 1)
    End Sub

End Class

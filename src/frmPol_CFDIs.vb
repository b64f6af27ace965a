' Lists the CFDIs linked to an accounting poliza and lets the user browse them, open or export
' their XML, add or remove CFDIs, and expand a row into a nested grid of the poliza movements tied
' to that CFDI. Data arrives through the shared gsTexto string, split on "||", whose first field
' must be this form's name. The second field names the originating form, which supplies the rows.
' Expanded rows are drawn as panels named "pan" plus the two-digit row index, laid over the
' enlarged divider space of their grid row. The parallel arrays aMov and aVisMovs record which
' UUIDs have a panel and whether it is shown, and tmr1 re-expands panels below a row whose height
' changed.
Imports System.IO

Public Class frmPol_CFDIs
  ''' <summary>
  ''' Set when load finds that gsTexto is not addressed to this form; VisibleChanged then closes the
  ''' form.
  ''' </summary>
  Dim boCerrarForm As Boolean
  Dim boEnProceso As Boolean = True
  ''' <summary>
  ''' Set by subActualiza; the next GotFocus or grid selection change reloads the rows without
  ''' resetting panels, and subCargarDatos clears it.
  ''' </summary>
  Dim boPendiente As Boolean = False
  ''' <summary>
  ''' Height of one collapsed grid row, captured from the first row loaded; it is used to size
  ''' panels and to restore collapsed rows.
  ''' </summary>
  Dim iAltoFila As Int16 = 20
  Dim IdPolizaAct As Long = -1
  Dim sTipoPoliza As String
  ''' <summary>
  ''' aMov holds the UUIDs whose movement panels have been built, and aVisMovs(i) is True while the
  ''' panel for aMov(i) is expanded. Both grow together with ReDim Preserve, and a "-" or Nothing in
  ''' slot 0 means no panel exists yet.
  ''' </summary>
  Dim aMov() As String = New String() {"-"}
  Dim aVisMovs() As Boolean = New Boolean(0) {}
  ''' <summary>
  ''' Second field of gsTexto; it chooses where rows are read from, which columns show, and which
  ''' form is refreshed after changes.
  ''' </summary>
  Dim sFormOrg As String
  ''' <summary>
  ''' First row below a just-resized row whose expanded panel was collapsed; tmr1 re-expands from
  ''' here. A value of -1 is treated as 0 by subRecargarMovs.
  ''' </summary>
  Dim iRowVerif As Integer = -1
  ''' <summary>
  ''' Set once a CFDI or movement is added or removed; on closing it makes gsTexto
  ''' "ActualizarPoliza" for the caller to read.
  ''' </summary>
  Dim boActualizarFormOrg As Boolean = False

  ''' <summary>
  ''' Writes or locates the selected row's XML on disk, then hands the path to frmCFDI_Lector
  ''' through gsTexto as "LeerXML||path".
  ''' </summary>
  Private Sub btnVerCFDI_Click(sender As Object, e As EventArgs) Handles btnVerCFDI.Click
    Dim sArchivo As String
    If grdCFDIs.CurrentCell Is Nothing Then Exit Sub

    sArchivo = subExtraeXML()
    ' An empty result means the row has no UUID or no file could be found or written; the Exists
    ' check guards against a returned path that has since vanished.
    If sArchivo = "" Then
      MsgBox("No ha sido posible extraer el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
      Exit Sub
    End If
    If Not System.IO.File.Exists(sArchivo) Then
      MsgBox("No ha sido posible localizar el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
      Exit Sub
    End If

    gsTexto = "LeerXML||" & sArchivo
    Dim objForm2 As New frmCFDI_Lector
    objForm2.ShowDialog(Me)

  End Sub

  ''' <summary>
  ''' Same extraction as btnVerCFDI_Click, but the file is opened with pfw_Archivo_Abrir instead of
  ''' the reader form.
  ''' </summary>
  Private Sub btnXML_Click(sender As Object, e As EventArgs) Handles btnXML.Click
    Dim sArchivo As String
    If grdCFDIs.CurrentCell Is Nothing Then Exit Sub

    sArchivo = subExtraeXML()
    If sArchivo = "" Then
      MsgBox("No ha sido posible extraer el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
      Exit Sub
    End If
    If Not System.IO.File.Exists(sArchivo) Then
      MsgBox("No ha sido posible localizar el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
      Exit Sub
    End If

    pfw_Archivo_Abrir(sArchivo)

  End Sub

  ''' <summary>
  ''' Opens the loader dialog with "name||tipo||AP_Ejercicio_Periodo||SoloCFDI". The dialog signals
  ''' acceptance by leaving gsTexto as its own name plus "||CargarCFDI", and only then does
  ''' subDatosCFDI fill the arrays; any other reply counts as nothing loaded.
  ''' </summary>
  Private Sub cmdCFDI_Agregar_Click(sender As Object, e As EventArgs) Handles cmdCFDI_Agregar.Click
    On Error GoTo L2
    Dim lIdsCFDI(0) As Long
    Dim sDatosCFDI(13, 0) As String
    Dim lNumCFDIs, intIndex, lTipoCFDI As Integer
    Dim objFrm As New frmCFDI_CargarDatos_Poliza
    Dim lNumRenglon As Integer

    gsTexto = objFrm.Name & "||" & sTipoPoliza & "||" & AP_Ejercicio_Periodo & "||SoloCFDI"
    objFrm.ShowDialog(Me)
    If gsTexto = objFrm.Name & "||CargarCFDI" Then
      objFrm.subDatosCFDI(sDatosCFDI, lIdsCFDI, False, lNumCFDIs, lNumRenglon, False, False, False)
    Else
      lNumCFDIs = 0
    End If
    objFrm.Dispose()
    objFrm = Nothing

    If lNumCFDIs < 1 Then Exit Sub
    ' The value passed on is one less than the number reported, so 3 becomes 2.
    lNumCFDIs -= 1

    ' The refresh runs only when pfrCFDI_Guardar returns False. gsTexto is rebuilt in the form
    ' this screen expects so that subCargarDatos(True) accepts it and reloads every row.
    If pfrCFDI_Guardar(IdPolizaAct, lNumCFDIs, sDatosCFDI, sTipoPoliza, True) Then

    Else
      Select Case sFormOrg
        Case "frmPol_Alta"
        Case "frmPol_Cons"
          frmPol_Cons.subActualizar(True, True)
      End Select
      gsTexto = Me.Name & "||" & sFormOrg & "||" & sTipoPoliza
      subCargarDatos(True)
    End If


    Exit Sub
' Reports the error, then Resume Next continues with the statement after the one that failed.
L2:
    MsgBox("Error al importar el CFDI" & vbCrLf &
                   "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Importar archivos CFDIs a las Pólizas")
    Resume Next
  End Sub

  Private Sub cmdCopiar_Click(sender As Object, e As EventArgs) Handles cmdCopiar.Click
    ' The clipboard is cleared first, so an empty active control leaves it empty instead of
    ' keeping older text.
    Clipboard.Clear()
    If Me.ActiveControl.Text = "" Then Exit Sub
    Clipboard.SetText(Me.ActiveControl.Text)
  End Sub

  Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
    pfcEX_Excel(New String() {Me.Text, lbPoliza.Text & " " & txPoliza.Text}, _
                  grdCFDIs, New String() {}, 0, "", False, True, False)
  End Sub

  ''' <summary>
  ''' Attached at run time to each "cmdNuevoMov" button inside a panel. The row is parsed from the
  ''' name suffix, so "cmdNuevoMov03" gives row 3. Any parse or index failure leaves the UUID as "-"
  ''' and stops here.
  ''' </summary>
  Private Sub cmdNuevoMov_Click(sender As Object, e As EventArgs)
    Dim sTmp As String
    Dim sUUID As String = "-"
    Dim sNombre As String = sender.name
    Dim iRow As Integer = -1
    Dim objFormMov As frmPol_Movs

    If InStr(sNombre, "cmdNuevoMov", CompareMethod.Text) > 0 Then
      Try
        sNombre = Replace(sNombre, "cmdNuevoMov", "", , , Microsoft.VisualBasic.CompareMethod.Text)
        iRow = Convert.ToInt32(sNombre)
        sUUID = grdCFDIs.Rows(iRow).Cells(colUUID.Name).Value
      Catch ex As Exception
        sUUID = "-"
      End Try
    End If
    If sUUID = "-" Then
      MsgBox("No se puede localizar el Folio Fiscal / UUID del movimiento seleccionado", MsgBoxStyle.Critical, Me.Text)
      Exit Sub
    End If

    objFormMov = New frmPol_Movs
    ' The movements dialog receives the poliza id, the poliza text and the UUID, in that order
    ' after its own name.
    gsTexto = objFormMov.Name & "||" & IdPolizaAct & "||" & txPoliza.Text & "||" & sUUID & "||SinCFDI"
    objFormMov.ShowDialog(Me)
    objFormMov.Dispose()
    objFormMov = Nothing

    sTmp = "Guardar"
    ' The dialog must reply with "Guardar" followed by data. A bare "Guardar", or a reply without
    ' that prefix, is treated as a cancel.
    If Mid(gsTexto, 1, sTmp.Length) <> sTmp Or gsTexto = sTmp Then Exit Sub

    boActualizarFormOrg = True
    ' Mid from position 10 drops "Guardar||", and the remaining fields are joined with ", ", so
    ' "Guardar||12||15" becomes "12, 15".
    gsTexto = Mid(gsTexto, sTmp.Length + 3)
    sTmp = Replace(gsTexto, "||", ", ", , , Microsoft.VisualBasic.CompareMethod.Text)
    pfrCFDI_AgregarMov(IdPolizaAct, sTmp, sUUID)
    ' Rebuilds this row's panel from the database so the new movement appears.
    subRecargarRenglon(iRow)

  End Sub

  ''' <summary>
  ''' The four navigation buttons move the current cell while keeping the column. They do nothing on
  ''' an empty grid or at the matching end, and subVerificarEstado then updates which buttons are
  ''' enabled.
  ''' </summary>
  Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
    Dim iRow, iCol As Integer
    If grdCFDIs.Rows.Count < 1 Then Exit Sub

    iCol = grdCFDIs.CurrentCell.ColumnIndex
    iRow = grdCFDIs.CurrentCell.RowIndex
    If iRow = 0 Then Exit Sub

    iRow -= 1
    grdCFDIs.CurrentCell = grdCFDIs(iCol, iRow)
    subVerificarEstado()

  End Sub

  Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
    Dim iRow, iCol As Integer
    If grdCFDIs.Rows.Count < 1 Then Exit Sub

    iCol = grdCFDIs.CurrentCell.ColumnIndex
    iRow = grdCFDIs.CurrentCell.RowIndex
    If iRow = 0 Then Exit Sub

    grdCFDIs.CurrentCell = grdCFDIs(iCol, 0)
    subVerificarEstado()

  End Sub

  Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
    Dim iRow, iCol As Integer
    If grdCFDIs.Rows.Count < 1 Then Exit Sub

    iCol = grdCFDIs.CurrentCell.ColumnIndex
    iRow = grdCFDIs.CurrentCell.RowIndex
    If iRow = grdCFDIs.Rows.Count - 1 Then Exit Sub

    iRow += 1
    grdCFDIs.CurrentCell = grdCFDIs(iCol, iRow)
    subVerificarEstado()

  End Sub

  Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
    Dim iRow, iCol As Integer
    If grdCFDIs.Rows.Count < 1 Then Exit Sub

    iCol = grdCFDIs.CurrentCell.ColumnIndex
    iRow = grdCFDIs.CurrentCell.RowIndex
    If iRow = grdCFDIs.Rows.Count - 1 Then Exit Sub

    iRow = grdCFDIs.Rows.Count - 1
    grdCFDIs.CurrentCell = grdCFDIs(iCol, iRow)
    subVerificarEstado()

  End Sub

  ''' <summary>
  ''' Reloads the rows with boInicio False, which keeps the existing panels and the aMov state.
  ''' </summary>
  Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
    subCargarDatos(False)
  End Sub

  Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Removes from panGrd the panel of every grid row whose UUID appears in aMov. The loop is
  ''' skipped while slot 0 of aMov still holds "-".
  ''' </summary>
  Private Sub frm_Close(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closing
    Dim iPos As Int16
    Dim sPanel, sUUID As String
    Dim objPan As Panel
    Dim X As Integer

    If aMov(0) <> "-" Then
      For X = 0 To grdCFDIs.Rows.Count - 1
        sUUID = grdCFDIs.Rows(X).Cells(colUUID.Name).Value
        iPos = Array.IndexOf(aMov, sUUID)
        If iPos >= 0 Then
          sPanel = "pan" & X.ToString("00")
          objPan = panGrd.Controls(sPanel)
          panGrd.Controls.Remove(objPan)
        End If
      Next
    End If

    If boActualizarFormOrg Then gsTexto = "ActualizarPoliza"

  End Sub

  Private Sub frm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
    ' Applies a reload requested through subActualiza.
    If boPendiente Then subCargarDatos(False)
  End Sub

  ''' <summary>
  ''' subCargarDatos returns True when gsTexto was meant for another form, and the close is then
  ''' deferred to VisibleChanged. Otherwise the form takes 80% of the menu form's size and is
  ''' centred on it, so a 1000x800 menu gives 800x640 at left 100, top 80.
  ''' </summary>
  Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Dim lW As Long
    Dim lH As Long

    boEnProceso = True
    boCerrarForm = False

    If subCargarDatos(True) Then
      boCerrarForm = True
    Else
      lH = frmAP_Menu.Height
      lW = frmAP_Menu.Width

      Me.Height = lH * 0.8
      Me.Width = lW * 0.8
      Me.Left = (lW - Me.Width) / 2
      Me.Top = (lH - Me.Height) / 2

      boEnProceso = False
    End If

  End Sub

  Private Sub frm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
    ' Keeps the grid's left margin on both sides, and reuses that margin below the grid.
    grdCFDIs.Width = panGrd.Width - grdCFDIs.Left * 2
    grdCFDIs.Height = panGrd.Height - grdCFDIs.Top - grdCFDIs.Left
  End Sub

  Private Sub frm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
    ' Closing is done here, once the form becomes visible, when load flagged it.
    If boCerrarForm Then
      Me.Close()
    Else
      frm_Resize(sender, e)
    End If
  End Sub

  Private Sub grdEF_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCFDIs.SelectionChanged
    ' A pending reload is applied before the navigation buttons are updated.
    If boPendiente Then subCargarDatos(False)
    subVerificarEstado()
  End Sub

  ''' <summary>
  ''' Clicking the movements column expands or collapses that row's panel. Clicking the delete
  ''' column removes the CFDI after confirmation, then refreshes the caller and reloads this grid in
  ''' the same way the add button does.
  ''' </summary>
  Private Sub grdCFDIs_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdCFDIs.CellContentClick
    Dim iRow As Integer
    Dim sUUID As String

    If grdCFDIs.CurrentCell Is Nothing Then Exit Sub
    If e.RowIndex < 0 Then Exit Sub

    iRow = grdCFDIs.CurrentRow.Index
    sUUID = grdCFDIs.Rows(iRow).Cells(colUUID.Name).Value

    If e.ColumnIndex = colMovs.Index Then
      subVerifMovsPoliza(iRow, False)

    Else
      If e.ColumnIndex = colEliminar.Index Then
        If MsgBox("¿ Desea eliminar el CFDI " & sUUID & " de Póliza actual ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
          pfrCFDI_Quitar(IdPolizaAct, sUUID)
          boActualizarFormOrg = True
          Select Case sFormOrg
            Case "frmPol_Alta"
            Case "frmPol_Cons"
              frmPol_Cons.subActualizar(True, True)
          End Select
          gsTexto = Me.Name & "||" & sFormOrg & "||" & sTipoPoliza
          subCargarDatos(True)
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Shared handler for every nested movements grid. Only clicks on its last column, named
  ''' "colEliminar", act. The CFDI row is parsed from the grid name, "grdMovs" plus two digits, and
  ''' the movement id comes from the hidden colIdMovPol column.
  ''' </summary>
  Private Sub grdMovsCFDI_CellContentClick(sender As Object, e As DataGridViewCellEventArgs)
    Dim grdLocal As DataGridView = CType(sender, DataGridView)
    Dim sUUID, sNombre As String
    Dim iRow, iIdMovPol As Integer
    If grdLocal.CurrentCell Is Nothing Then Exit Sub

    If e.RowIndex < 0 Then Exit Sub
    If e.ColumnIndex <> grdLocal.ColumnCount - 1 Then Exit Sub
    If grdLocal.Columns(e.ColumnIndex).Name <> "colEliminar" Then Exit Sub

    sUUID = "-"
    sNombre = grdLocal.Name
    iRow = -1
    If InStr(sNombre, "grdMovs", CompareMethod.Text) > 0 Then
      Try
        sNombre = Replace(sNombre, "grdMovs", "", , , Microsoft.VisualBasic.CompareMethod.Text)
        iRow = Convert.ToInt32(sNombre)
        sUUID = grdCFDIs.Rows(iRow).Cells(colUUID.Name).Value
      Catch ex As Exception
        sUUID = "-"
      End Try
    End If
    If sUUID = "-" Then
      MsgBox("No se puede localizar el Folio Fiscal / UUID del movimiento seleccionado", MsgBoxStyle.Critical, Me.Text)
      Exit Sub
    End If

    iIdMovPol = grdLocal.Rows(e.RowIndex).Cells("colIdMovPol").Value

    pfrCFDI_QuitarMov(IdPolizaAct, iIdMovPol, sUUID)
    boActualizarFormOrg = True
    subRecargarRenglon(iRow)

  End Sub

  Private Sub tmr1_Tick(sender As Object, e As EventArgs) Handles tmr1.Tick
    ' Disabled first so each tick runs once; it is re-enabled only by subVerifMovsPoliza.
    tmr1.Enabled = False
    subRecargarMovs()
  End Sub

  ''' <summary>
  ''' Returns True when gsTexto is not addressed to this form, and False once the rows are loaded.
  ''' An empty gsTexto becomes "x" so that Split yields a first field that cannot match. With
  ''' boInicio, field 2 becomes the poliza type, all panels are removed and disposed, and aMov and
  ''' aVisMovs are reset to a single Nothing slot.
  ''' </summary>
  Private Function subCargarDatos(boInicio As Boolean) As Boolean
    On Error GoTo L3
    Dim sArgum() As String
    Dim sCFDI(14, 0) As String
    Dim lNumRenglones, iCant As Int32
    Dim iRow As Integer
    Dim sFolio As String
    Dim s As ArrayList
    Dim iGrd As Integer
    Dim boAgrega As Boolean


    If gsTexto = "" Then gsTexto = "x"
    sArgum = Split(gsTexto, "||")
    If sArgum(0) <> Me.Name Then Return True

    boPendiente = False
    If boInicio Then
      sTipoPoliza = sArgum(2)
      txPoliza.Text = sArgum(2)
      For iRow = 0 To grdCFDIs.Rows.Count - 1
        Dim panOld As Panel = panGrd.Controls("pan" & iRow.ToString("00"))
        If panOld IsNot Nothing Then
          panGrd.Controls.Remove(panOld)
          subDesecharPanel(panOld)
        End If
      Next
      ReDim aMov(0)
      ReDim aVisMovs(0)
    End If

    ReDim sCFDI(14, 0)
    lNumRenglones = 0

    sFormOrg = sArgum(1)
    ' The originating form fills sCFDI and the row count. Only "frmPol_Cons" keeps the add button;
    ' "frmPol_Alta" is asked with -1.
    Select Case sFormOrg
      Case "frmPol_Alta"
        frmPol_Alta.subCFDIs(sCFDI, lNumRenglones, -1)
        cmdCFDI_Agregar.Enabled = False
        cmdCFDI_Agregar.Visible = False
      Case "frmPol_Cons"
        frmPol_Cons.subCFDIs(sCFDI, lNumRenglones, IdPolizaAct, sTipoPoliza)
      Case Else
        cmdCFDI_Agregar.Enabled = False
        cmdCFDI_Agregar.Visible = False
    End Select

    grdCFDIs.DefaultCellStyle.NullValue = ""

    grdCFDIs.AllowUserToAddRows = False
    grdCFDIs.AllowUserToDeleteRows = False
    grdCFDIs.AllowUserToOrderColumns = True
    grdCFDIs.ReadOnly = True
    grdCFDIs.SelectionMode = DataGridViewSelectionMode.CellSelect
    grdCFDIs.MultiSelect = False
    grdCFDIs.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
    grdCFDIs.AllowUserToResizeColumns = False
    grdCFDIs.AllowUserToResizeRows = False
    grdCFDIs.EnableHeadersVisualStyles = False
    grdCFDIs.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(233, 235, 235)
    grdCFDIs.RowHeadersDefaultCellStyle = New DataGridViewCellStyle
    grdCFDIs.RowHeadersDefaultCellStyle.BackColor = Color.FromArgb(233, 235, 235)
    grdCFDIs.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
    grdCFDIs.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    grdCFDIs.RowHeadersDefaultCellStyle.Font = New Font(grdCFDIs.Font, FontStyle.Bold)
    grdCFDIs.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    grdCFDIs.RowsDefaultCellStyle.BackColor = Color.White
    grdCFDIs.AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.None

    ' The amount, movements and delete columns are only meaningful when opened from "frmPol_Cons",
    ' so they are hidden otherwise.
    grdCFDIs.Columns(colMonto.Name).Visible = (sFormOrg = "frmPol_Cons")
    grdCFDIs.Columns(colMonto.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    grdCFDIs.Columns(colMovs.Name).DefaultCellStyle.SelectionBackColor = Color.Transparent
    grdCFDIs.RowsDefaultCellStyle.BackColor = Color.White
    grdCFDIs.AlternatingRowsDefaultCellStyle.BackColor = Color.Snow

    If sFormOrg <> "frmPol_Cons" Then
      grdCFDIs.Columns(colMovs.Name).Width = 5
      grdCFDIs.Columns(colMovs.Name).Visible = False
      grdCFDIs.Columns(colEliminar.Name).Width = 5
      grdCFDIs.Columns(colEliminar.Name).Visible = False
    End If

    s = New ArrayList
    grdCFDIs.Rows.Clear()
    iGrd = 0

    ' Clamps the count to the last column index of sCFDI, so the loop cannot read past the array.
    If lNumRenglones > sCFDI.GetLength(1) - 1 Then lNumRenglones = sCFDI.GetLength(1) - 1
    ' Rows repeating an earlier UUID (field 1) are skipped. iGrd counts grid rows separately from
    ' the source index for that reason.
    For iRow = 0 To lNumRenglones
      boAgrega = True
      If s.Count > 0 Then If s.Contains(sCFDI(1, iRow)) Then boAgrega = False
      If boAgrega Then
        s.Add(sCFDI(1, iRow))
        grdCFDIs.Rows.Add()
        If iGrd = 0 Then iAltoFila = grdCFDIs.Rows(iGrd).Height

        grdCFDIs.Rows(iGrd).Cells(colTipoCFDI.Name).Value = sCFDI(0, iRow)
        grdCFDIs.Rows(iGrd).Cells(colUUID.Name).Value = sCFDI(1, iRow)
        grdCFDIs.Rows(iGrd).Cells(colEmisor_RFC.Name).Value = sCFDI(2, iRow)
        grdCFDIs.Rows(iGrd).Cells(colEmisor.Name).Value = sCFDI(3, iRow)
        grdCFDIs.Rows(iGrd).Cells(colReceptor_RFC.Name).Value = sCFDI(4, iRow)
        grdCFDIs.Rows(iGrd).Cells(colReceptor.Name).Value = sCFDI(5, iRow)
        grdCFDIs.Rows(iGrd).Cells(colMonto.Name).Value = pffNum(CVDoble(sCFDI(6, iRow)), "Miles2", 0)

        grdCFDIs.Rows(iGrd).Cells(colMoneda.Name).Value = sCFDI(7, iRow)
        ' Field 8 is the exchange rate, and an empty value is treated as "1". A rate of 0 or 1, or
        ' a non-numeric rate, shows the currency alone; any other number is appended, for example
        ' "USD  Tipo de Cambio: 17.5".
        If sCFDI(8, iRow) = "" Then sCFDI(8, iRow) = "1"
        If sCFDI(8, iRow) <> "0" And sCFDI(8, iRow) <> "1" Then
          If IsNumeric(sCFDI(8, iRow)) Then
            grdCFDIs.Rows(iGrd).Cells(colMoneda.Name).Value = sCFDI(7, iRow) & "  Tipo de Cambio: " & sCFDI(8, iRow)
          Else
            grdCFDIs.Rows(iGrd).Cells(colMoneda.Name).Value = sCFDI(7, iRow)
          End If
        Else
          grdCFDIs.Rows(iGrd).Cells(colMoneda.Name).Value = sCFDI(7, iRow)
        End If

        iGrd += 1
      End If
    Next

    subVerificarEstado()
    boEnProceso = False
    Return False

L3:
    ' Reports the error, and Resume Next carries on with the statement after the one that failed,
    ' so loading continues.
    MsgBox("Error al cargar los datos de los CFDIs en Póliza" & vbCrLf &
                   "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
    Resume Next
    Return True

  End Function

  Private Sub subVerificarEstado()
    Dim lRow, lNumRows As Integer

    ' With no current row, the index read fails and is skipped, leaving lRow at 0, so First and
    ' Previous are disabled.
    On Error Resume Next

    lRow = grdCFDIs.CurrentRow.Index
    lNumRows = grdCFDIs.Rows.Count

    cmdMov_Primero.Enabled = lRow > 0
    cmdMov_Anterior.Enabled = lRow > 0
    cmdMov_Siguiente.Enabled = lRow < lNumRows - 1
    cmdMov_Ultimo.Enabled = lRow < lNumRows - 1

  End Sub

  ''' <summary>
  ''' Collapses the row and detaches its panel, then calls subVerifMovsPoliza with boRecargar True
  ''' so the panel is rebuilt from the database and shown. The row must already have a panel in
  ''' panGrd.
  ''' </summary>
  Private Sub subRecargarRenglon(iRow As Integer)

    grdCFDIs.Rows(iRow).Cells(colMovs.Name).Value = New System.Drawing.Bitmap(My.Resources.GMas, 20, 20)
    grdCFDIs.Rows(iRow).Height = iAltoFila
    grdCFDIs.Rows(iRow).DividerHeight = 0

    Dim sPanel As String = "pan" & iRow.ToString("00")
    Dim pan As Panel = panGrd.Controls(sPanel)
    pan.Visible = False
    panGrd.Controls.Remove(pan)
    ' The panel may hold the control whose event is still running, so it is released afterwards.
    Me.BeginInvoke(New Action(Of Panel)(AddressOf subDesecharPanel), pan)

    subVerifMovsPoliza(iRow, True)

  End Sub

  ''' <summary>
  ''' Disposes the scaled bitmaps set as background images on the panel's children, then the panel,
  ''' which also disposes those children.
  ''' </summary>
  Private Sub subDesecharPanel(pan As Panel)
    For Each ctl As Control In pan.Controls
      If ctl.BackgroundImage IsNot Nothing Then ctl.BackgroundImage.Dispose()
    Next
    pan.Dispose()
  End Sub

  ''' <summary>
  ''' Builds, rebuilds or toggles the movements panel of a row. A UUID not yet in aMov is appended
  ''' and built. A known UUID is rebuilt and shown when boRecargar is set; otherwise its visibility
  ''' flips. The row then grows by the panel height, and its DividerHeight equals that height,
  ''' leaving blank space under the cells where the panel sits.
  ''' </summary>
  Private Sub subVerifMovsPoliza(iRow As Integer, boRecargar As Boolean)
    Dim pan As Panel
    Dim iPos As Int32 = 0
    Dim sUUID As String
    Dim sPanel As String
    Dim boAgregarUUID As Boolean = False
    Dim rctColTipoCFDI As Rectangle
    Dim dbAltoPanel As Double
    Dim imgN As System.Drawing.Bitmap

    sUUID = grdCFDIs.Rows(iRow).Cells(colUUID.Name).Value
    sPanel = "pan" & iRow.ToString("00")

    ' A Nothing or "-" in slot 0 means no UUID is stored yet, so slot 0 is reused instead of
    ' appending.
    If aMov(0) Is Nothing OrElse aMov(0) = "-" Then
      iPos = 0
      boAgregarUUID = True
    Else
      iPos = Array.IndexOf(aMov, sUUID)
      If iPos < 0 Then
        boAgregarUUID = True
        iPos = aMov.Length
        ReDim Preserve aMov(iPos)
        ReDim Preserve aVisMovs(iPos)
      Else
        If boRecargar Then
          aVisMovs(iPos) = True
        Else
          aVisMovs(iPos) = Not aVisMovs(iPos)
        End If
      End If
    End If

    ' The cell's on-screen rectangle supplies the row's Y for placing the panel and the X for
    ' indenting the nested grid.
    rctColTipoCFDI = grdCFDIs.GetCellDisplayRectangle(colTipoCFDI.Index, iRow, False)

    dbAltoPanel = 20
    If boAgregarUUID Or boRecargar Then
      If boAgregarUUID Then
        aMov(iPos) = sUUID
        aVisMovs(iPos) = True
      End If


      Dim ds As DataSet = New DataSet
      ' Movements are fetched for the current poliza and this UUID; the table may be absent, and
      ' then the count stays 0.
      pfrPolMovCC_DataSet4(ds, "Poliza_Movimiento.IdPoliza = " & IdPolizaAct, sUUID)

      pan = New Panel
      panGrd.Controls.Add(pan)
      pan.Name = sPanel
      pan.BackColor = grdCFDIs.BackgroundColor

      'CREAR DATA GRID
      Dim iNumMovs As Int16
      Dim grd As DataGridView
      Dim iFila As Integer

      iNumMovs = 0

      If Not ds.Tables("Poliza_Movimiento") Is Nothing Then
        iNumMovs = ds.Tables("Poliza_Movimiento").Rows.Count
      End If

      'Ajustar Tamaño del Panel
      dbAltoPanel += iNumMovs * iAltoFila + iAltoFila
      If iNumMovs = 0 Then dbAltoPanel += iAltoFila
      pan.Height = dbAltoPanel
      pan.Width = grdCFDIs.Width - 20

      grd = New DataGridView
      pan.Controls.Add(grd)
      grd.Location = New Point(5 + rctColTipoCFDI.X, 5)
      grd.Size = New Size(pan.Width - grd.Left - 10, dbAltoPanel - 10)
      grd.Name = "grdMovs" & iRow.ToString("00")

      ' Choose picks by 1-based index. colIdMovPol is hidden but keeps the movement id that the
      ' delete handler reads.
      For iCol As Integer = 1 To 6
        Dim col As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        col.Name = Choose(iCol, "colIdMovPol", "colNumCuenta", "colNomCuenta", "colConcepto", "colDebe", "colHaber")
        col.HeaderText = Choose(iCol, "IdMovPol", "Número de Cuenta", "Nombre de Cuenta", "Concepto / Referencia", "Debe", "Haber")
        col.ReadOnly = True
        col.Visible = (iCol > 1)
        col.Width = Choose(iCol, 5, 110, 170, 200, 90, 90)
        If col.Name = "colDebe" Or col.Name = "colHaber" Then
          col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
          col.DefaultCellStyle.Format = "N2"
        End If
        grd.Columns.Add(col)
      Next

      'Agrega columna para el botón eliminar
      Dim colImgEliminar As New DataGridViewImageColumn
      colImgEliminar.Name = "colEliminar"
      colImgEliminar.HeaderText = "Eliminar"
      colImgEliminar.ReadOnly = True
      colImgEliminar.Visible = True
      colImgEliminar.Width = 60
      colImgEliminar.Image = My.Resources.Borrar_16
      colImgEliminar.ImageLayout = DataGridViewImageCellLayout.Normal
      colImgEliminar.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
      colImgEliminar.DefaultCellStyle.SelectionBackColor = Color.Transparent
      grd.Columns.Add(colImgEliminar)

      grd.SelectionMode = DataGridViewSelectionMode.CellSelect
      grd.MultiSelect = False
      grd.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
      grd.AllowUserToResizeColumns = False
      grd.AllowUserToResizeRows = False
      grd.EnableHeadersVisualStyles = False
      grd.ColumnHeadersDefaultCellStyle.BackColor = Color.LightGray
      grd.RowHeadersDefaultCellStyle.BackColor = Color.LightGray
      grd.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
      grd.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
      grd.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
      grd.RowsDefaultCellStyle.BackColor = Color.White
      grd.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(245, 244, 245)
      grd.AllowUserToDeleteRows = False
      grd.AllowUserToAddRows = False
      grd.RowHeadersWidth = 25
      grd.ReadOnly = True
      grd.BorderStyle = BorderStyle.None
      AddHandler grd.CellContentClick, AddressOf grdMovsCFDI_CellContentClick


      iFila = 0
      For Each drPolMov As DataRow In ds.Tables("Poliza_Movimiento").Rows
        grd.Rows.Add()
        grd.Rows(iFila).Cells("colIdMovPol").Value = drPolMov("IdMovPoliza")
        grd.Rows(iFila).Cells("colNumCuenta").Value = drPolMov("NumCta")
        grd.Rows(iFila).Cells("colNomCuenta").Value = drPolMov("NomCta")
        grd.Rows(iFila).Cells("colConcepto").Value = drPolMov("Concepto")

        ' Each movement shows in Debe when its Haber is 0, and in Haber otherwise.
        If drPolMov("Haber") = 0 Then
          grd.Rows(iFila).Cells("colDebe").Value = drPolMov("Debe")
        Else
          grd.Rows(iFila).Cells("colHaber").Value = drPolMov("Haber")
        End If

        iFila += 1
      Next


      'Crear boton agregar Mov
      Dim cmdNuevo As Button = New Button
      Dim imgNuevo As New Bitmap(My.Resources.Nuevo_24, 20, 20)
      pan.Controls.Add(cmdNuevo)
      cmdNuevo.Name = "cmdNuevoMov" & iRow.ToString("00")
      cmdNuevo.Text = ""
      cmdNuevo.BackgroundImageLayout = ImageLayout.Center
      cmdNuevo.BackgroundImage = imgNuevo
      cmdNuevo.ImageAlign = ContentAlignment.MiddleCenter
      cmdNuevo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
      cmdNuevo.Width = 38
      cmdNuevo.Height = 38
      ' The add button sits 10 pixels to the left of the nested grid, inside the indent.
      cmdNuevo.Left = grd.Left - 10 - cmdNuevo.Width
      cmdNuevo.Top = grd.Top
      cmdNuevo.BackColor = SystemColors.Control

      AddHandler cmdNuevo.Click, AddressOf cmdNuevoMov_Click


      'Desplegar Panel
      pan.Left = grdCFDIs.Left
      ' Placed just below the row's cells: grid top plus the row's Y plus the row height, which is
      ' still the collapsed height at this point.
      pan.Top = grdCFDIs.Top + rctColTipoCFDI.Y + grdCFDIs.Rows(iRow).Height
      pan.BringToFront()
      pan.Visible = True

      'Desplegar Imagen Menos (-)
      imgN = New Bitmap(My.Resources.Gmenos, 20, 20)
      grdCFDIs.Rows(iRow).Cells(colMovs.Name).Value = imgN
      ' The row grows to panel height plus one normal row, with the panel height as its divider.
      grdCFDIs.Rows(iRow).Height = dbAltoPanel + iAltoFila
      grdCFDIs.Rows(iRow).DividerHeight = dbAltoPanel

    Else
      ' The panel already exists. When it is visible it is repositioned and its height reused;
      ' otherwise the row collapses to the normal height.
      pan = panGrd.Controls(sPanel)
      If aVisMovs(iPos) AndAlso pan IsNot Nothing Then
        imgN = New Bitmap(My.Resources.Gmenos, 20, 20)
        pan.Top = grdCFDIs.Top + rctColTipoCFDI.Y + grdCFDIs.Rows(iRow).Height
        dbAltoPanel = pan.Height
      Else
        imgN = New Bitmap(My.Resources.GMas, 20, 20)
        dbAltoPanel = 0
      End If
      grdCFDIs.Rows(iRow).Cells(colMovs.Name).Value = imgN
      grdCFDIs.Rows(iRow).Height = iAltoFila + dbAltoPanel
      grdCFDIs.Rows(iRow).DividerHeight = dbAltoPanel
      If pan IsNot Nothing Then pan.Visible = aVisMovs(iPos)

    End If

    ' Changing this row's height shifts every row below it, so each expanded panel below is
    ' collapsed and hidden while its aVisMovs flag stays True. iRowVerif keeps the first such row,
    ' and the timer later re-expands those rows at their new positions.
    iRowVerif = grdCFDIs.Rows.Count
    For X As Integer = iRow + 1 To grdCFDIs.Rows.Count - 1
      sUUID = grdCFDIs.Rows(X).Cells(colUUID.Name).Value
      iPos = Array.IndexOf(aMov, sUUID)
      If iPos >= 0 Then
        If aVisMovs(iPos) Then
          If X < iRowVerif Then iRowVerif = X
          grdCFDIs.Rows(X).Cells(colMovs.Name).Value = New System.Drawing.Bitmap(My.Resources.GMas, 20, 20)
          grdCFDIs.Rows(X).Height = iAltoFila
          grdCFDIs.Rows(X).DividerHeight = 0

          sPanel = "pan" & X.ToString("00")
          pan = panGrd.Controls(sPanel)
          If pan IsNot Nothing Then pan.Visible = False
        End If
      End If
    Next

    If iRowVerif < grdCFDIs.Rows.Count Then tmr1.Enabled = True

  End Sub

  ''' <summary>
  ''' Runs from iRowVerif to the last row. For each row still flagged as expanded, the panel is
  ''' moved under the row and the height is restored.
  ''' </summary>
  Private Sub subRecargarMovs()
    Dim sUUID, sPanel As String
    Dim iPos As Int16
    Dim rctColTipoCFDI As Rectangle
    Dim dbAltoPanel As Double

    If iRowVerif = -1 Then iRowVerif = 0
    For iRow As Integer = iRowVerif To grdCFDIs.Rows.Count - 1
      sUUID = grdCFDIs.Rows(iRow).Cells(colUUID.Name).Value
      iPos = Array.IndexOf(aMov, sUUID)
      If iPos >= 0 Then
        If aVisMovs(iPos) Then
          sPanel = "pan" & iRow.ToString("00")
          Dim pan As Panel = panGrd.Controls(sPanel)

          rctColTipoCFDI = grdCFDIs.GetCellDisplayRectangle(colTipoCFDI.Index, iRow, False)
          dbAltoPanel = 0
          ' An empty display rectangle (Y of 0) means the row is not on screen, so its panel is
          ' collapsed and its flag cleared instead of being placed.
          If rctColTipoCFDI.Y = 0 Then
            aVisMovs(iPos) = False
            pan.Visible = False
            grdCFDIs.Rows(iRow).Cells(colMovs.Name).Value = New System.Drawing.Bitmap(My.Resources.GMas, 20, 20)

          Else
            If pan IsNot Nothing Then
              pan.Top = grdCFDIs.Top + rctColTipoCFDI.Y + grdCFDIs.Rows(iRow).Height
              dbAltoPanel = pan.Height
              grdCFDIs.Rows(iRow).Cells(colMovs.Name).Value = New System.Drawing.Bitmap(My.Resources.Gmenos, 20, 20)
            Else
              grdCFDIs.Rows(iRow).Cells(colMovs.Name).Value = New System.Drawing.Bitmap(My.Resources.GMas, 20, 20)
            End If
          End If

          grdCFDIs.Rows(iRow).Height = iAltoFila + dbAltoPanel
          grdCFDIs.Rows(iRow).DividerHeight = dbAltoPanel
          If pan IsNot Nothing Then pan.Visible = aVisMovs(iPos)
        End If
      End If
    Next


  End Sub

  ''' <summary>
  ''' Returns the path of the selected CFDI's XML, or "" when it cannot be produced. A copy in
  ''' AP_Ubicacion\Temp is used first. Otherwise, when pfrCFDI_Cargar_DatosXML returns False, the
  ''' RFCs, date and stored text are used to search the download folders.
  ''' </summary>
  Private Function subExtraeXML() As String
    Dim sUUID As String
    Dim sArchivo As String
    Dim iRow As Int32
    Dim sRFC_EM As String = ""
    Dim sRFC_RE As String = ""
    Dim dtFecha As Date
    Dim sTexto As String = ""
    Dim sCarpeta As String

    iRow = grdCFDIs.CurrentCell.RowIndex
    sUUID = grdCFDIs.Rows(iRow).Cells(colUUID.Name).Value
    If sUUID = "" Then Return ""

    sArchivo = Path.Combine(AP_Ubicacion, "Temp\")
    sArchivo = Path.Combine(sArchivo, sUUID & ".xml")
    If Not System.IO.File.Exists(sArchivo) Then

      If pfrCFDI_Cargar_DatosXML(sUUID, sRFC_RE, sRFC_EM, dtFecha, sTexto) Then Return ""

      ' The folder is the company RFC without dashes under SAT_Descarga. "Enviados" is used when
      ' that RFC matches the issuer, and "Recibidos" otherwise.
      sCarpeta = CS_QuitarGuiones(pfrEM_Campo("RFC"))
      sArchivo = pfwPath_DirFuente(AP_Ubicacion)
      sArchivo = Path.Combine(sArchivo, "SAT_Descarga")
      sArchivo = Path.Combine(sArchivo, sCarpeta)
      If sCarpeta = sRFC_EM Then
        sArchivo = Path.Combine(sArchivo, "Enviados")
      Else
        sArchivo = Path.Combine(sArchivo, "Recibidos")
      End If
      sCarpeta = sArchivo

      ' The XML is looked for in the year and month folder of the date, then the next month, then
      ' the previous one (AddMonths(1) and then AddMonths(-2)). Month 03 is tried as 03, then 04,
      ' then 02, and month 12 moves into the next year's 01 folder.
      sArchivo = Path.Combine(sArchivo, dtFecha.ToString("yyyy"))
      sArchivo = Path.Combine(sArchivo, dtFecha.ToString("MM"))
      sArchivo = Path.Combine(sArchivo, sUUID & ".xml")
      If Not System.IO.File.Exists(sArchivo) Then
        dtFecha = dtFecha.AddMonths(1)
        sArchivo = Path.Combine(sCarpeta, dtFecha.ToString("yyyy"))
        sArchivo = Path.Combine(sArchivo, dtFecha.ToString("MM"))
        sArchivo = Path.Combine(sArchivo, sUUID & ".xml")
      End If

      If Not System.IO.File.Exists(sArchivo) Then
        dtFecha = dtFecha.AddMonths(-2)
        sArchivo = Path.Combine(sCarpeta, dtFecha.ToString("yyyy"))
        sArchivo = Path.Combine(sArchivo, dtFecha.ToString("MM"))
        sArchivo = Path.Combine(sArchivo, sUUID & ".xml")
      End If

      ' When no download copy exists, the stored XML text, if any, is written to the Temp path so
      ' that later calls find it at the first check.
      If Not System.IO.File.Exists(sArchivo) And sTexto <> "" Then
        sArchivo = Path.Combine(AP_Ubicacion, "Temp\")
        sArchivo = Path.Combine(sArchivo, sUUID & ".xml")
        System.IO.File.WriteAllText(sArchivo, sTexto)
      End If
    End If

    If Not System.IO.File.Exists(sArchivo) Then Return ""
    Return sArchivo
  End Function

  ''' <summary>
  ''' Only marks a reload as pending; it runs on the next focus or grid selection change.
  ''' </summary>
  Public Sub subActualiza()
    boPendiente = True
  End Sub
End Class

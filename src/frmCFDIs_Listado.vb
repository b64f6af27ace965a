''' <summary>
''' Lists the CFDI records of the current fiscal year in grdCFDIs, filtered by period, document
''' type, counterpart RFC and UUID, and lets the user view or open the XML, query a record's status
''' through the web service, import XML files and move between rows. subCargarDatos is the single
''' loader that every filter control, button and deferred refresh funnels into, and it returns True
''' on failure. Each grid row can expand a panel named "pan" plus a two-digit row index that holds a
''' nested grid of the linked pólizas. aMov and aVisMovs track those panels by UUID,
''' subVerifMovsPoliza builds and toggles them, and tmr1 later lets subRecargarMovs place them
''' again. boEnProceso mutes the change handlers while values are set in code, and boPendiente,
''' raised by subActualiza, defers a reload to the next focus or selection event.
''' </summary>
Public Class frmCFDIs_Listado

    ''' <summary>
    ''' Set by frm_Load when the first load fails; frm_VisibleChanged reads it and closes the form
    ''' as soon as it becomes visible, instead of closing inside Load.
    ''' </summary>
    Dim boCerrarForm As Boolean
    ''' <summary>
    ''' boEnProceso starts True so combo, date and validation events raised while frm_Load fills the
    ''' controls are ignored until the first load finishes. boPendiente is raised by subActualiza
    ''' and cleared by the next reload.
    ''' </summary>
    Dim boEnProceso As Boolean = True, boPendiente As Boolean = False
    ''' <summary>
    ''' Base height of a collapsed grid row. subCargarDatos replaces it with the real height of the
    ''' first row added, and all expand and collapse arithmetic adds panel heights to it.
    ''' </summary>
    Dim iAltoFila As Int16 = 20
    ''' <summary>
    ''' aMov holds the UUID of each row that has a movement panel, and "-" in slot 0 means no panel
    ''' exists. aVisMovs is the parallel visibility flag at the same index. iRowVerif is the lowest
    ''' row that subRecargarMovs must lay out again; -1 is read as 0.
    ''' </summary>
    Dim aMov As String() = New String() {"-"}, aVisMovs As Boolean() = New Boolean(0) {}, iRowVerif As Integer = -1
    ''' <summary>
    ''' Raised once a póliza reference is removed from a CFDI; on closing, the form then leaves
    ''' "ActualizarPoliza" in gsTexto for the form that opened it.
    ''' </summary>
    Dim boActualizarFormOrg As Boolean = False

    ''' <summary>
    ''' boCB_Periodo picks the period combo (True) or the date picker (False) as the period source.
    ''' iCB_Periodo is the combo's selected value, iPeriodo the starting month, and iCantCargaCFDI
    ''' the number of records the data query filled.
    ''' </summary>
    Dim boCB_Periodo As Boolean = False, iCB_Periodo As Integer = 0, iPeriodo As Integer = 0, iCantCargaCFDI As Integer
    ''' <summary>
    ''' aCFDI is indexed (field, record); subCargarDatos re-dimensions it and reads fields 0 to 8 of
    ''' each record into the grid. aEstadoCFDI holds one numeric status code per record at the same
    ''' index.
    ''' </summary>
    Dim aCFDI(14, 0) As String, aEstadoCFDI() As Long
    ''' <summary>
    ''' Value of the document-type combo, 0 to 13. Values 0, 2, 3, 6, 8, 10 and 12 are the emitted
    ''' lists and the rest the received ones; that split decides the RFC column and the
    ''' emitted/received flag in several places.
    ''' </summary>
    Dim iCB_TipoDocs As Integer
    ''' <summary>
    ''' sMostrarRFC is the RFC filter currently applied, with an empty value replaced by the
    ''' all-RFCs entry on load. sUUID is the last text accepted from txUUID; empty means no UUID
    ''' filter.
    ''' </summary>
    Dim sMostrarRFC As String, sUUID As String = ""

    ''' <summary>
    ''' Queries the status of the current row's CFDI using its emitter RFC, receiver RFC, amount and
    ''' UUID. A True result from the query ends the handler without a message, so the acuse is read
    ''' only after a False result.
    ''' </summary>
    Private Sub btnCFDI_Estado_Click(sender As Object, e As EventArgs) Handles btnCFDI_Estado.Click

        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub

        Dim iRow As Integer = grdCFDIs.CurrentCell.RowIndex
        Dim sEmiRFC As String = grdCFDIs.Rows(iRow).Cells(colEmisor_RFC.Name).Value
        Dim sRecRFC As String = grdCFDIs.Rows(iRow).Cells(colReceptor_RFC.Name).Value
        ' This is the grid text formatted by pffNum with "Miles2", not the raw amount held in
        ' aCFDI.
        Dim sMonto As String = grdCFDIs.Rows(iRow).Cells(colMonto.Name).Value
        Dim sFolio As String = grdCFDIs.Rows(iRow).Cells(colUUID.Name).Value

        Dim oAcuse As New wsSAT_ConsultaCFDI.Acuse
        If pfwsSAT_ConsultaCFDI("CFDI_Estado", sEmiRFC, sRecRFC, sMonto, sFolio, oAcuse) Then Exit Sub

        Dim sRespuesta As String = "La respuesta del SAT sobre el CFDI: " & sFolio & vbNewLine & "Estado: " & oAcuse.Estado
        ' Cancellation details are shown only for a status other than "Cancelado" and "No
        ' Encontrado"; a not-found result adds the status code instead, and a cancelled one shows
        ' only the status.
        If oAcuse.Estado <> "Cancelado" And oAcuse.Estado <> "No Encontrado" Then
            sRespuesta = sRespuesta & vbNewLine & "Es Cancelable: " & oAcuse.EsCancelable
            sRespuesta = sRespuesta & vbNewLine & "Estado Cancelación: " & oAcuse.EstatusCancelacion
        ElseIf oAcuse.Estado = "No Encontrado" Then
            sRespuesta = sRespuesta & vbNewLine & "Código de Estado: " & oAcuse.CodigoEstatus
        End If

        MsgBox(sRespuesta, MsgBoxStyle.Information, "Verificación de CFDI")

    End Sub

    ''' <summary>
    ''' Resolves a local XML path for the current row through subExtraeXML, checks that the file
    ''' exists and opens it in the CFDI reader form as a modal dialog.
    ''' </summary>
    Private Sub btnVerCFDI_Click(sender As Object, e As EventArgs) Handles btnVerCFDI.Click

        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub

        ' An empty path means no file was found on disk and no XML text could be written from the
        ' stored record.
        Dim sArchivo As String = subExtraeXML()

        If sArchivo = "" Then
            MsgBox("No ha sido posible extraer el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        If Not IO.File.Exists(sArchivo) Then
            MsgBox("No ha sido posible localizar el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' gsTexto carries the command and the path, joined by "||", to frmCFDI_Lector, so it must
        ' be set before the dialog is shown.
        gsTexto = "LeerXML||" & sArchivo
        Dim ofrm As New frmCFDI_Lector
        ofrm.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Resolves the XML path the same way as btnVerCFDI_Click, but hands the file to
    ''' pfw_Archivo_PDF_Abrir instead of the reader form.
    ''' </summary>
    Private Sub btnXML_Click(sender As Object, e As EventArgs) Handles btnXML.Click

        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub

        Dim sArchivo As String = subExtraeXML()

        If sArchivo = "" Then
            MsgBox("No ha sido posible extraer el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        If Not IO.File.Exists(sArchivo) Then
            MsgBox("No ha sido posible localizar el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        pfw_Archivo_PDF_Abrir(sArchivo)

    End Sub

    ''' <summary>
    ''' Runs any deferred reload first, then highlights the combo's caption label. The label name is
    ''' "lb" plus the combo name without its first two characters, so cbPeriodo maps to lbPeriodo,
    ''' and a trailing 1 or 2 is dropped so that cbX1 and cbX2 share lbX.
    ''' </summary>
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbTipoDocs.GotFocus, cbPeriodo.GotFocus, cbMostrarRFC.GotFocus
        If boPendiente Then subCargarDatos(False)

        Dim oCB As ComboBox = CType(sender, ComboBox)
        Dim sLb As String = "lb" & Mid(oCB.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then
            sLb = Mid(sLb, 1, sLb.Length - 1)
        End If
        ' The label is looked up among the combo's siblings in the same parent container, so the
        ' naming rule above must hold for every combo wired here.
        Dim oLB As Label = CType(oCB.Parent.Controls(sLb), System.Windows.Forms.Label)

        pfcTx_Foco(oLB, "Az2", False)
    End Sub
    ''' <summary>
    ''' Enter moves focus to the next control and Shift+Enter to the previous one. The key is then
    ''' suppressed so the combo itself does not act on it.
    ''' </summary>
    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbTipoDocs.KeyDown, cbPeriodo.KeyDown, cbMostrarRFC.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' Masking with Keys.KeyCode strips the modifier bits before the comparison; Keys.Return
        ' and Keys.Enter are the same key value.
        Dim bShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Return AndAlso e.Modifiers = Keys.Shift

        If Me.ActiveControl.GetType Is GetType(ComboBox) Then
            Dim oCB As Control = CType(Me.ActiveControl, System.Windows.Forms.ComboBox)
            Me.SelectNextControl(oCB, Not bShift, True, True, True)
        End If

        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    ''' <summary>
    ''' Restores the caption label found through the same name rule as cb_GotFocus to its normal
    ''' "Neg" style.
    ''' </summary>
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbTipoDocs.LostFocus, cbPeriodo.LostFocus, cbMostrarRFC.LostFocus
        Dim oCB As ComboBox = CType(sender, ComboBox)
        Dim sLb As String = "lb" & Mid(oCB.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then
            sLb = Mid(sLb, 1, sLb.Length - 1)
        End If
        Dim oLB As Label = CType(oCB.Parent.Controls(sLb), System.Windows.Forms.Label)

        pfcTx_Foco(oLB, "Neg", False)
    End Sub
    ''' <summary>
    ''' Ignored while boEnProceso is set, which covers every value written in code during frm_Load
    ''' and subCargarDatos. Each combo reloads only when its value differs from the stored copy, so
    ''' picking the same item again does nothing.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTipoDocs.SelectedIndexChanged, cbPeriodo.SelectedIndexChanged, cbMostrarRFC.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        Dim oCB As ComboBox = CType(sender, ComboBox)

        If oCB.Items.Count < 0 Then Exit Sub
        If oCB.SelectedIndex < 0 Then Exit Sub

        Dim iIndex As Integer = oCB.SelectedIndex
        If iIndex < 0 Then Exit Sub

        Select Case oCB.Name
            Case cbPeriodo.Name
                ' The stored copy is updated before the reload because subCargarDatos reads
                ' iCB_Periodo, not the combo.
                If iCB_Periodo <> cbPeriodo.SelectedValue Then
                    iCB_Periodo = cbPeriodo.SelectedValue
                    subCargarDatos(False)
                End If
            Case cbTipoDocs.Name
                If iCB_TipoDocs <> cbTipoDocs.SelectedValue Then
                    iCB_TipoDocs = cbTipoDocs.SelectedValue
                    subCargarDatos(False)
                End If
            Case cbMostrarRFC.Name
                If sMostrarRFC <> cbMostrarRFC.Text Then
                    ' Typed text that matches no list entry shows a message and leaves the
                    ' previous filter and grid as they are.
                    If Not cbMostrarRFC.Items.Contains(cbMostrarRFC.Text) Then
                        MsgBox("No se puede localizar el RFC " & cbMostrarRFC.Text)
                        Exit Sub
                    End If
                    sMostrarRFC = cbMostrarRFC.Text
                    subCargarDatos(False)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Switches between the period combo and the date picker. The grid reloads only when the month
    ''' held by iPeriodo differs from the combo's value; subVerificarEstado then swaps which of the
    ''' two controls is visible.
    ''' </summary>
    Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click
        boCB_Periodo = Not boCB_Periodo

        If iPeriodo <> iCB_Periodo Then subCargarDatos(False)

        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Lets the user pick one or more XML files, remembers their folder under "Ubic_CFDIs", reads
    ''' each file into the next slot of a local record array, saves it, and reloads the grid once at
    ''' the end. Any runtime error jumps to Errores.
    ''' </summary>
    Private Sub cmdCFDI_Agregar_Click(sender As Object, e As EventArgs) Handles cmdCFDI_Agregar.Click

        On Error GoTo Errores
        Dim ofdXML As New OpenFileDialog

        ofdXML.Title = "Importar archivos CFDIs"
        ofdXML.DefaultExt = "xml"
        ofdXML.Filter = "Archivos de CDFIs|*.xml"
        ofdXML.FileName = ""
        ofdXML.Multiselect = True
        ofdXML.CheckFileExists = True
        ofdXML.CheckPathExists = True

        Dim sCFDI_Ubic As String = ""
        pfaUbic("Ubic_CFDIs", sCFDI_Ubic)
        ofdXML.InitialDirectory = sCFDI_Ubic

        If ofdXML.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        If ofdXML.FileNames.Count < 1 Then Exit Sub

        Dim iCont As Integer
        ' The local aCFDI hides the form field of the same name, so importing leaves the loaded
        ' grid data untouched until the reload.
        Dim aCFDI(14, 0) As String
        Dim iCantCFDI As Integer = 0

        ' The folder of the first selected file is stored back (third argument True) and becomes
        ' the starting folder next time.
        sCFDI_Ubic = pfwPath_Dir(ofdXML.FileNames(0))
        pfaUbic("Ubic_CFDIs", sCFDI_Ubic, True)

        Dim asArchivos As String() = ofdXML.FileNames

        frmAP_Menu.ts1.Text = "Verificando CFDIs seleccionados"
        For iCont = 0 To ofdXML.FileNames.Count - 1
            If Not IO.File.Exists(asArchivos(iCont)) Then Continue For

            frmAP_Menu.ts2.Text = "CFDI : " & asArchivos(iCont)

            ' Grows the last dimension by one so that column iCantCFDI exists before the file is
            ' read into it; ReDim Preserve can only resize the last dimension.
            ReDim Preserve aCFDI(14, iCantCFDI)
            pfrCFDI_DatosXML2(asArchivos(iCont), aCFDI, iCantCFDI)
            pfrCFDI_GuardarXML(aCFDI, iCantCFDI, "", True, New String() {})

            ' Writes the quoted UUID (field 1) into index iCantCFDI, which never exceeds iCont, so
            ' only entries already processed are replaced.
            asArchivos(iCantCFDI) = "'" & aCFDI(1, iCantCFDI) & "'"
            iCantCFDI += 1
        Next

        ' Reached only when every selected file vanished before it was read; no reload happens.
        If iCantCFDI = 0 Then
            MsgBox("No fue posible obtener datos de los archivos seleccionados", MsgBoxStyle.Critical, "CFDIs")
            Exit Sub
        End If


        subCargarDatos(False)
        Exit Sub
Errores:
        MsgBox("Error al importar el CFDI" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Importar archivos CFDIs a las Pólizas")
        ' boFalla is False, so Resume is skipped and the handler ends after the message.
        Dim boFalla = False
        If boFalla Then Resume
    End Sub
    ''' <summary>
    ''' Copies the text of whichever control has focus. The clipboard is cleared first, so an empty
    ''' text leaves it empty rather than keeping the old contents.
    ''' </summary>
    Private Sub cmdCopiar_Click(sender As Object, e As EventArgs) Handles cmdCopiar.Click
        Clipboard.Clear()

        If Me.ActiveControl.Text <> "" Then
            Clipboard.SetText(Me.ActiveControl.Text)
        End If
    End Sub
    ''' <summary>
    ''' The export header carries the form title and the period, taken from the combo text or the
    ''' picker text depending on which one is active.
    ''' </summary>
    Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
        Dim sPeriodo As String = lbPeriodo.Text & " " & If(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text)
        pfcEX_Excel({Me.Text, sPeriodo}, grdCFDIs, New String() {}, 0)
    End Sub

    ''' <summary>
    ''' Moves to the previous row while keeping the current column, then refreshes the navigation
    ''' buttons; at row 0 nothing changes. CurrentCell is read without a check, so a current cell
    ''' must exist whenever rows exist.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        If grdCFDIs.Rows.Count < 1 Then Exit Sub

        Dim iCol As Integer = grdCFDIs.CurrentCell.ColumnIndex, iFila As Integer = grdCFDIs.CurrentCell.RowIndex

        If iFila = 0 Then Exit Sub
        iFila -= 1
        grdCFDIs.CurrentCell = grdCFDIs.Item(iCol, iFila)

        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Jumps to row 0 in the same column; it does nothing when already there.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If grdCFDIs.Rows.Count < 1 Then Exit Sub

        Dim iCol As Integer = grdCFDIs.CurrentCell.ColumnIndex, iFila As Integer = grdCFDIs.CurrentCell.RowIndex

        If iFila = 0 Then Exit Sub
        grdCFDIs.CurrentCell = grdCFDIs.Item(iCol, 0)

        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Jumps to the last row in the same column; it does nothing when already there.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If grdCFDIs.Rows.Count < 1 Then Exit Sub

        Dim iCol As Integer = grdCFDIs.CurrentCell.ColumnIndex, iFila As Integer = grdCFDIs.CurrentCell.RowIndex

        If iFila = grdCFDIs.Rows.Count - 1 Then Exit Sub
        iFila = grdCFDIs.Rows.Count - 1
        grdCFDIs.CurrentCell = grdCFDIs.Item(iCol, iFila)

        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Moves one row down in the same column; it does nothing on the last row.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If grdCFDIs.Rows.Count < 1 Then Exit Sub

        Dim iCol As Integer = grdCFDIs.CurrentCell.ColumnIndex, iFila As Integer = grdCFDIs.CurrentCell.RowIndex

        If iFila = grdCFDIs.Rows.Count - 1 Then Exit Sub
        iFila += 1
        grdCFDIs.CurrentCell = grdCFDIs.Item(iCol, iFila)

        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Only reloads the grid with the current filters.
    ''' </summary>
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        subCargarDatos(False)
    End Sub
    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the XML import against the grid for the current month. A True result clears boEnProceso
    ''' and skips the reload; otherwise the grid is reloaded.
    ''' </summary>
    Private Sub cmdXML_Click(sender As Object, e As EventArgs) Handles cmdXML.Click
        Dim asCFDI(13, 0) As String

        If pfrCFDI_ImportarXML("", iPeriodo, 0, asCFDI, grdCFDIs, False, Me.Name, 0, True) Then
            boEnProceso = False : Exit Sub
        End If

        subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Only the month matters because frm_Load limits the picker to the fiscal year; picking
    ''' another day in the same month does not reload.
    ''' </summary>
    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged
        If boEnProceso Then Exit Sub

        If dtPeriodo.Value.Month <> iPeriodo Then
            iPeriodo = dtPeriodo.Value.Month
            subCargarDatos(False)
        End If
    End Sub

    ''' <summary>
    ''' On closing, unchecks the menu entry, removes the movement panels of rows whose UUID is
    ''' tracked in aMov, saves the combo/picker mode as "S" or "N" under "CFDI_Lis" and raises the
    ''' refresh flag for the calling form.
    ''' </summary>
    Private Sub frm_Close(sender As Object, e As EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_CFDI_Listado.Checked = False
        If aMov(0) <> "-" Then
            Dim sPanel As String, sUUID As String
            Dim iRowPanel As Int16

            For iRow As Integer = 0 To grdCFDIs.Rows.Count - 1
                sUUID = grdCFDIs.Rows(iRow).Cells(colUUID.Name).Value

                iRowPanel = Array.IndexOf(aMov, sUUID)

                If iRowPanel >= 0 Then
                    ' The panel name is built from the aMov slot index with two digits, so slot 3
                    ' gives "pan03".
                    sPanel = "pan" & iRowPanel.ToString("00")
                    Dim oPanel As Panel = CType(panGrd.Controls(sPanel), Global.System.Windows.Forms.Panel)
                    panGrd.Controls.Remove(oPanel)
                End If
            Next
        End If
        ' subCargarDatos(True) reads this value back, and anything other than "N" selects combo
        ' mode.
        pfrEM_Config_Guardar("CFDI_Lis", If(boCB_Periodo, "S", "N"))

        If boActualizarFormOrg Then gsTexto = "ActualizarPoliza"
    End Sub
    ''' <summary>
    ''' Performs a reload deferred by subActualiza as soon as the form regains focus.
    ''' </summary>
    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        If boPendiente Then subCargarDatos(False)
    End Sub
    ''' <summary>
    ''' Keeps boEnProceso raised through the first load so handlers fired while controls are filled
    ''' stay silent. A True (failed) load marks the form for closing and skips sizing. Otherwise the
    ''' form takes 80% of the main window's height and width, for example 800 by 640 for a 1000 by
    ''' 800 window, and sits at the top-left corner.
    ''' </summary>
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        boEnProceso = True
        boCerrarForm = False

        If subCargarDatos(True) Then
            boCerrarForm = True : Exit Sub
        End If

        frmAP_Menu.tsmi_CFDI_Listado.Checked = True

        Dim lAP_Alto As Long = frmAP_Menu.Height
        Dim lAP_Ancho As Long = frmAP_Menu.Width

        Me.Height = lAP_Alto * 0.8
        Me.Width = lAP_Ancho * 0.8

        Me.Left = 0
        Me.Top = 0

        boEnProceso = False
    End Sub
    ''' <summary>
    ''' The grid fills panGrd with equal left and right margins, and its bottom margin equals its
    ''' Left, for example width 980 in a 1000-wide panel when Left is 10. The "Actualizando" overlay
    ''' is sized to cover the grid exactly.
    ''' </summary>
    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        grdCFDIs.Width = (panGrd.Width - grdCFDIs.Left * 2)
        grdCFDIs.Height = (panGrd.Height - grdCFDIs.Top - grdCFDIs.Left)

        lbActualizando.Width = grdCFDIs.Width
        lbActualizando.Height = grdCFDIs.Height
    End Sub
    ''' <summary>
    ''' Closing is deferred to this point when the first load failed; otherwise the layout is
    ''' recalculated for the new size.
    ''' </summary>
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then
            Me.Close() : Exit Sub
        End If

        frm_Resize(sender, e)
    End Sub

    ''' <summary>
    ''' Selection changes also trigger any deferred reload, then refresh the navigation buttons.
    ''' </summary>
    Private Sub grdEF_SelectionChanged(sender As Object, e As EventArgs) Handles grdCFDIs.SelectionChanged
        If boPendiente Then subCargarDatos(False)

        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Only clicks on the colMovs image column matter; they toggle the movement panel of the
    ''' current row.
    ''' </summary>
    Private Sub grdCFDIs_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdCFDIs.CellContentClick
        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub

        If e.RowIndex < 0 Then Exit Sub

        Dim iFila As Integer = grdCFDIs.CurrentRow.Index
        If e.ColumnIndex = colMovs.Index Then subVerifMovsPoliza(iFila, False) : Exit Sub
    End Sub
    ''' <summary>
    ''' Double-clicking a row filters the list by its counterpart: the receiver RFC for emitted
    ''' types and the emitter RFC for received ones, normalized by CS_RFC. When that RFC differs
    ''' from the current filter, the grid reloads and the first row's UUID cell is selected with
    ''' boEnProceso raised so the selection event stays muted.
    ''' </summary>
    Private Sub grdCFDIs_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdCFDIs.CellDoubleClick
        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub
        If grdCFDIs.Rows.Count <= 0 Then Exit Sub
        If boEnProceso Then Exit Sub

        Dim sRFC As String = grdCFDIs.Rows(grdCFDIs.CurrentRow.Index).Cells(If(iCB_TipoDocs = 0 Or iCB_TipoDocs = 2 Or iCB_TipoDocs = 3 Or iCB_TipoDocs = 6 Or iCB_TipoDocs = 8 Or iCB_TipoDocs = 10 Or iCB_TipoDocs = 12, colReceptor_RFC.Name, colEmisor_RFC.Name)).Value

        sRFC = CS_RFC(sRFC)

        'Tengo un RFC distinto se debe actualizar la grilla y recargar los datos
        If sRFC <> sMostrarRFC Then
            sMostrarRFC = sRFC
            subCargarDatos(False)
            boEnProceso = True
            grdCFDIs.CurrentCell = grdCFDIs.Rows(0).Cells(colUUID.Index)
            boEnProceso = False
        End If
    End Sub
    ''' <summary>
    ''' Attached with AddHandler to every nested movement grid. Only a click on the last column,
    ''' which must be named colEliminar, removes the póliza reference from the CFDI after
    ''' confirmation, then rebuilds that row's panel.
    ''' </summary>
    Private Sub grdMovsCFDI_CellContentClick(sender As Object, e As DataGridViewCellEventArgs)
        Dim grd As DataGridView = CType(sender, Global.System.Windows.Forms.DataGridView)

        If grd.CurrentCell Is Nothing Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub

        If e.ColumnIndex <> grd.ColumnCount - 1 Then Exit Sub
        If grd.Columns(e.ColumnIndex).Name <> "colEliminar" Then Exit Sub

        Dim sUUID As String = "-", sGrd As String = grd.Name, iPos As Integer = -1, iIdPol As Integer
        ' The parent row index is parsed back from the nested grid's name, so "grdMovs04" gives 4
        ' and the UUID of grdCFDIs row 4. A name that does not convert, or a row that does not
        ' exist, leaves "-" and shows the error message.
        If InStr(sGrd, "grdMovs", CompareMethod.Text) > 0 Then
            Try
                sGrd = Replace(sGrd, "grdMovs", "", 1, -1, CompareMethod.Text)
                iPos = Convert.ToInt32(sGrd)
                sUUID = grdCFDIs.Rows(iPos).Cells(colUUID.Name).Value
            Catch ex As Exception
                sUUID = "-"
            End Try
        End If

        If sUUID = "-" Then
            MsgBox("No se puede localizar el Folio Fiscal / UUID del movimiento seleccionado", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        If MsgBox("¿ Desea eliminar la referencia al CFDI """ & sUUID & """ de la Póliza de " & grd.Rows(e.RowIndex).Cells("colPoliza").Value & " ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then Exit Sub

        ' colIdPol is a hidden column of the nested grid and holds the póliza id loaded from the
        ' data set.
        iIdPol = CInt(grd.Rows(e.RowIndex).Cells("colIdPol").Value)

        pfrCFDI_Quitar(iIdPol, sUUID)
        boActualizarFormOrg = True
        ' The panel for row iPos is disposed and rebuilt with boRecargar True, so the removed
        ' reference disappears and the panel stays open.
        subRecargarRenglon(iPos)
    End Sub
    ''' <summary>
    ''' Double-clicking a movement opens the póliza query form as a child of the main window, or
    ''' activates it if it is already open, and selects the póliza by id. Ids of zero or less are
    ''' ignored.
    ''' </summary>
    Private Sub grdMovsCFDI_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)
        Dim grd As DataGridView = CType(sender, Global.System.Windows.Forms.DataGridView)

        If grd.CurrentCell Is Nothing Then Exit Sub
        If grd.Rows.Count <= 0 Then Exit Sub
        If boEnProceso Then Exit Sub

        If e.RowIndex < 0 Then Exit Sub
        Dim iIdPol As Integer = CInt(grd.Rows(e.RowIndex).Cells("colIdPol").Value)

        If iIdPol <= 0 Then Exit Sub

        If Application.OpenForms.OfType(Of Form).Contains(frmPol_Cons) Then
            frmPol_Cons.Select()
        Else
            frmPol_Cons.MdiParent = frmAP_Menu
            frmPol_Cons.Show()
        End If

        frmPol_Cons.subSelecciona(iIdPol)
    End Sub
    ''' <summary>
    ''' Once any panel exists, a scroll calls subVerifMovsPoliza for row 0, whose follow-up loop
    ''' rechecks every later row and hides panels that scrolled away.
    ''' </summary>
    Private Sub grdCFDIs_Scroll(sender As Object, e As EventArgs) Handles grdCFDIs.Scroll
        If aMov(0) <> "-" Then subVerifMovsPoliza(0, False)
    End Sub

    ''' <summary>
    ''' One-shot timer: it disables itself before placing the panels again, and subVerifMovsPoliza
    ''' turns it back on only when some row needs it.
    ''' </summary>
    Private Sub tmr1_Tick(sender As Object, e As EventArgs) Handles tmr1.Tick
        tmr1.Enabled = False
        subRecargarMovs()
    End Sub

    ''' <summary>
    ''' Animates the loading overlay by adding one "=" on each side per tick up to five, then
    ''' starting over. DoEvents lets the label repaint while subCargarDatos is busy filling the
    ''' grid; subQuitarActualizar stops the timer.
    ''' </summary>
    Private Sub tmr2_Tick(sender As Object, e As EventArgs) Handles tmr2.Tick
        Select Case lbActualizando.Text
            Case "Actualizando"
                lbActualizando.Text = "= Actualizando ="
            Case "= Actualizando ="
                lbActualizando.Text = "== Actualizando =="
            Case "== Actualizando =="
                lbActualizando.Text = "=== Actualizando ==="
            Case "=== Actualizando ==="
                lbActualizando.Text = "==== Actualizando ===="
            Case "==== Actualizando ===="
                lbActualizando.Text = "===== Actualizando ====="
            Case Else
                lbActualizando.Text = "Actualizando"
        End Select
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Highlights the caption label of the text box, found as "lb" plus its name without the first
    ''' two characters (txUUID maps to lbUUID), and passes the box itself to pfcTx_Foco.
    ''' </summary>
    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txUUID.GotFocus
        Dim oTX As TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim sLb As String = "lb" & Mid(oTX.Name, 3)
        Dim oLB As Label = CType(oTX.Parent.Controls(sLb), System.Windows.Forms.Label)

        pfcTx_Foco(oLB, "Az2", True, oTX)
    End Sub
    ''' <summary>
    ''' Enter moves focus forward and Shift+Enter backward, and the key is suppressed.
    ''' </summary>
    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txUUID.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim bShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Return AndAlso e.Modifiers = Keys.Shift

        Me.SelectNextControl(Me.ActiveControl, Not bShift, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    Private Sub tx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txUUID.KeyPress
    End Sub
    ''' <summary>
    ''' Restores the text box caption label to the normal "Neg" style.
    ''' </summary>
    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txUUID.LostFocus
        Dim oTX As TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim sLb As String = "lb" & Mid(oTX.Name, 3)
        Dim oLB As Label = CType(oTX.Parent.Controls(sLb), System.Windows.Forms.Label)

        pfcTx_Foco(oLB, "Neg", False)
    End Sub
    ''' <summary>
    ''' Reloads only when the UUID text changed since the last load, so leaving the box untouched
    ''' does not query again. Clearing the text removes the UUID filter.
    ''' </summary>
    Private Sub txUUID_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txUUID.Validating
        If boEnProceso Then Exit Sub

        If sUUID <> txUUID.Text Then

            sUUID = txUUID.Text
            subCargarDatos(False)
        End If

        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Reloads the grid and returns True on any failure. It shows the animated overlay, sets up the
    ''' controls on the first call, drops every movement panel, turns the period into a date range,
    ''' fetches the RFC list and then the records, and fills the grid. Every exit path lowers
    ''' boEnProceso again.
    ''' </summary>
    Private Function subCargarDatos(boInicio As Boolean) As Boolean
        On Error GoTo Errores

        ' The company RFC without dashes is passed to both queries below.
        Dim sRFC As String = CS_QuitarGuiones(pfrEM_Campo("RFC"))

        lbActualizando.Text = "Actualizando"
        lbActualizando.ForeColor = Color.Blue
        lbActualizando.Visible = True
        grdCFDIs.Visible = False

        tmr2.Enabled = True

        ' boPendiente is cleared before the DoEvents calls below, so a focus event raised during
        ' the load cannot start a second reload.
        boPendiente = False
        boEnProceso = True

        Dim iEjer As Integer = AP_Ejercicio

        If boInicio Then
            ' Limits the picker to the fiscal year, which is why later handlers compare only the
            ' month.
            dtPeriodo.MinDate = DateSerial(iEjer, 1, 1)
            dtPeriodo.MaxDate = DateSerial(iEjer, 12, 31)

            pfrEM_Periodo()
            iPeriodo = AP_Ejercicio_Periodo

            Dim dtIniPeriodo As Date = DateSerial(iEjer, AP_Ejercicio_Periodo, 1)
            If dtIniPeriodo < dtPeriodo.MinDate Then
                dtIniPeriodo = dtPeriodo.MinDate
            End If

            dtPeriodo.Value = DateSerial(iEjer, AP_Ejercicio_Periodo, 1)

            ' Fills the period combo for the year, using the closing póliza type when
            ' AP_Cierre_Ejercicio is set.
            pfaCB_Periodo(cbPeriodo, iEjer, If(AP_Cierre_Ejercicio, tpPoliza.Cierre, tpPoliza.Diario))

            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo
            boCB_Periodo = pfrEM_Config("CFDI_Lis") <> "N"

            sMostrarRFC = ""

            ' Type 13 becomes the default before the list is bound; boEnProceso is still raised,
            ' so setting SelectedValue does not trigger a second load.
            iCB_TipoDocs = 13
            Dim olItems As New List(Of ComboList)
            olItems.Add(New ComboList(0, "CFDIs Emitidos"))
            olItems.Add(New ComboList(1, "CFDIs Recibidos"))
            olItems.Add(New ComboList(2, "CFDIs Emitidos - Ingresos"))
            olItems.Add(New ComboList(3, "CFDIs Emitidos - Egresos"))
            olItems.Add(New ComboList(4, "CFDIs Recibidos - Ingresos"))
            olItems.Add(New ComboList(5, "CFDIs Recibidos - Egresos"))
            olItems.Add(New ComboList(6, "CFDIs Emitidos - Pagos"))
            olItems.Add(New ComboList(7, "CFDIs Recibidos - Pagos"))
            olItems.Add(New ComboList(8, "CFDIs Emitidos - Nóminas"))
            olItems.Add(New ComboList(9, "CFDIs Recibidos - Nóminas"))
            olItems.Add(New ComboList(10, "CFDIs Emitidos - Traslados"))
            olItems.Add(New ComboList(11, "CFDIs Recibidos - Traslados"))
            olItems.Add(New ComboList(12, "CFDIs Emitidos (todos)"))
            olItems.Add(New ComboList(13, "CFDIs Recibidos (todos)"))
            cbTipoDocs.DataSource = olItems
            cbTipoDocs.DisplayMember = "name"
            cbTipoDocs.ValueMember = "id"
            cbTipoDocs.Visible = True
            cbTipoDocs.SelectedValue = iCB_TipoDocs

        End If

        ' Panel cleanup tolerates errors so that a missing or already disposed panel cannot abort
        ' the load.
        On Error Resume Next

        ' Together with the two sweeps that follow, this leaves panGrd with no panels: first those
        ' tracked in aMov, then every Panel, then any other control whose name starts with "pan".
        If aMov(0) <> "-" Then
            Dim iRowPanel As Integer, iMovPanel As Integer
            Dim sUUID As String, sPanel As String

            For iRowPanel = 0 To grdCFDIs.Rows.Count - 1
                sUUID = grdCFDIs.Rows(iRowPanel).Cells(colUUID.Name).Value

                iMovPanel = Array.IndexOf(aMov, sUUID)

                If iMovPanel >= 0 Then
                    sPanel = "pan" & iMovPanel.ToString("00")
                    Dim oPanel As Panel = CType(panGrd.Controls(sPanel), Global.System.Windows.Forms.Panel)
                    panGrd.Controls.Remove(oPanel)
                    If oPanel IsNot Nothing Then oPanel.Dispose()
                End If
            Next
        End If

        'Recorro paneles / movimientos 
        For Each oPanel In panGrd.Controls.OfType(Of Panel).ToList()
            oPanel.Visible = False
            panGrd.Controls.Remove(oPanel)
            oPanel.Dispose()
        Next

        For Each octrl As Control In panGrd.Controls.OfType(Of Control).ToList()
            If Mid(octrl.Name, 1, 3) = "pan" Then
                octrl.Visible = False
                panGrd.Controls.Remove(octrl)
                octrl.Dispose()
            End If
        Next

        grdCFDIs.BringToFront()

        On Error GoTo Errores

        ' Resets both trackers to the empty state that subVerifMovsPoliza recognizes through "-"
        ' in slot 0.
        ReDim aMov(0) : ReDim aVisMovs(0)
        aMov(0) = "-"

        Dim iMesUlt As Int16 = 0
        ' Turns the combo value into a month range. Below 14 it is a single month; 14 to 19 keep
        ' the previous iPeriodo; 20 to 39, 40 to 59 and 60 to 79 start at the value minus 20, 40
        ' or 60 and span 2, 3 or 6 months; 199 gives period 13 and moves the picker to 31
        ' December; any other value covers months 1 to 12. For example, 45 yields months 5 to 7,
        ' and 32 yields 12 to 13, which is capped to 12.
        If boCB_Periodo Then
            Select Case iCB_Periodo
                Case Is < 14
                    iPeriodo = iCB_Periodo
                Case Is < 20
                    iMesUlt = 0
                Case Is < 40
                    iPeriodo = iCB_Periodo - 20
                    iMesUlt = iPeriodo + 1
                Case Is < 60
                    iPeriodo = iCB_Periodo - 40
                    iMesUlt = iPeriodo + 2
                Case Is < 80
                    iPeriodo = iCB_Periodo - 60
                    iMesUlt = iPeriodo + 5
                Case 199
                    iPeriodo = 13
                    dtPeriodo.Value = New Date(AP_Ejercicio, 12, 31)
                Case Else
                    iPeriodo = 1
                    iMesUlt = 12
            End Select

            If iMesUlt > 0 Then
                If iMesUlt > 12 Then iMesUlt = 12
            Else
                iMesUlt = iPeriodo
            End If

            ' Guarantees the end month is never before the start month and never zero, collapsing
            ' the range to a single month.
            If iPeriodo > iMesUlt Or iMesUlt = 0 Then iMesUlt = iPeriodo
        Else
            ' In picker mode the range is the picker's month, and iCB_Periodo is synchronized so
            ' that toggling back compares against the same month.
            iCB_Periodo = iPeriodo
            iMesUlt = iPeriodo
        End If

        ' For 199 the picker already points at 31 December; any other value moves it to the first
        ' day of the start month, capped at 12.
        If iCB_Periodo <> 199 Then
            dtPeriodo.Value = New Date(AP_Ejercicio, Math.Min(iPeriodo, 12), 1)
        End If

        ' Start is the first day of iPeriodo and end is the last day of iMesUlt, both capped at
        ' month 12; for months 5 to 7 that is 1 May to 31 July of the fiscal year.
        Dim dtFecIni As New Date(iEjer, Math.Min(iPeriodo, 12), 1)
        Dim dtFecFin As New Date(iEjer, Math.Min(iMesUlt, 12), Date.DaysInMonth(iEjer, Math.Min(iMesUlt, 12)))

        ReDim aCFDI(15, 0) : ReDim aEstadoCFDI(0)

        ' The first entry is the all-RFCs choice and is the default when no RFC filter is set.
        Dim asRFCs() As String = {"--- Todos los RFC ---"}
        If sMostrarRFC = "" Then sMostrarRFC = asRFCs(0)

        boEnProceso = True

        ' iCFDI_Dh is 0 for the emitted types and 1 for the received ones.
        Dim aRFCs_CFDI As New ArrayList, iCFDI_Dh As Integer = If(iCB_TipoDocs = 0 Or iCB_TipoDocs = 2 Or iCB_TipoDocs = 3 Or iCB_TipoDocs = 6 Or iCB_TipoDocs = 8 Or iCB_TipoDocs = 10 Or iCB_TipoDocs = 12, 0, 1)

        Dim oTipo As TipoCFDI = TipoCFDI.Todos
        If iCB_TipoDocs = 0 Or iCB_TipoDocs = 1 Then oTipo = oTipo Or TipoCFDI.Ingresos Or TipoCFDI.Egresos
        If iCB_TipoDocs = 2 Or iCB_TipoDocs = 4 Then oTipo = oTipo Or TipoCFDI.Ingresos
        If iCB_TipoDocs = 3 Or iCB_TipoDocs = 5 Then oTipo = oTipo Or TipoCFDI.Egresos
        If iCB_TipoDocs = 6 Or iCB_TipoDocs = 7 Then oTipo = oTipo Or TipoCFDI.Pagos
        If iCB_TipoDocs = 8 Or iCB_TipoDocs = 9 Then oTipo = oTipo Or TipoCFDI.Nómina
        If iCB_TipoDocs = 10 Or iCB_TipoDocs = 11 Then oTipo = oTipo Or TipoCFDI.Traslados

        ' True means the RFC list could not be read: the overlay switches to the error text and
        ' the load reports failure.
        If pfrCFDIs_Datos_RFCs(asRFCs, dtFecIni, dtFecFin, -1, iCFDI_Dh, oTipo, 0, sRFC, aRFCs_CFDI) Then
            subQuitarActualizar(True)
            boEnProceso = False
            Return True
        End If

        ' The combo is rebuilt from the fetched list. A previous RFC filter that is no longer in
        ' the list falls back to the all-RFCs entry.
        cbMostrarRFC.Items.Clear()
        cbMostrarRFC.Items.AddRange(asRFCs)
        If Not asRFCs.Contains(sMostrarRFC) Then sMostrarRFC = asRFCs(0)
        cbMostrarRFC.Text = sMostrarRFC

        Dim sbFiltro As New Text.StringBuilder

        ' With a UUID filter the certification date is also bounded to [start, end + 1 day), which
        ' includes the whole last day. A 36-character UUID is matched exactly and anything shorter
        ' as a substring, with single quotes doubled for the SQL text.
        If sUUID <> "" Then
            Dim sUUIDBusq As String = Replace(sUUID, "'", "''")
            sbFiltro.AppendFormat("CFDIs.FechaCertificacion >= {0} AND CFDIs.FechaCertificacion < {1}", pffFecha_Busq(dtFecIni), pffFecha_Busq(dtFecFin.AddDays(1)))
            If sUUID.Length = 36 Then
                sbFiltro.AppendFormat(" AND CFDIs.UUID_CFDI = '{0}'", sUUIDBusq)
            Else
                sbFiltro.AppendFormat(" AND CFDIs.UUID_CFDI Like '%{0}%'", sUUIDBusq)
            End If
        Else
            sbFiltro.Append("")
        End If

        ' Loads the records and their status codes into aCFDI and aEstadoCFDI and sets
        ' iCantCargaCFDI; a True result is handled like the RFC failure above.
        If pfrCFDIs_Datos(aCFDI, aEstadoCFDI, iCantCargaCFDI, dtFecIni, dtFecFin, -1, iCFDI_Dh, oTipo, 0, sRFC, CS_QuitarGuiones(sMostrarRFC), sbFiltro.ToString, False) Then
            subQuitarActualizar(True)
            boEnProceso = False
            Return True
        End If

        ' Emitted lists show the receiver name and RFC, and received lists show the emitter's,
        ' matching the RFC that the double-click handler reads.
        colReceptor.Visible = iCB_TipoDocs = 0 Or iCB_TipoDocs = 2 Or iCB_TipoDocs = 3 Or iCB_TipoDocs = 6 Or iCB_TipoDocs = 8 Or iCB_TipoDocs = 10 Or iCB_TipoDocs = 12
        colReceptor_RFC.Visible = iCB_TipoDocs = 0 Or iCB_TipoDocs = 2 Or iCB_TipoDocs = 3 Or iCB_TipoDocs = 6 Or iCB_TipoDocs = 8 Or iCB_TipoDocs = 10 Or iCB_TipoDocs = 12
        colEmisor.Visible = iCB_TipoDocs = 1 Or iCB_TipoDocs = 4 Or iCB_TipoDocs = 5 Or iCB_TipoDocs = 7 Or iCB_TipoDocs = 9 Or iCB_TipoDocs = 11 Or iCB_TipoDocs = 13
        colEmisor_RFC.Visible = iCB_TipoDocs = 1 Or iCB_TipoDocs = 4 Or iCB_TipoDocs = 5 Or iCB_TipoDocs = 7 Or iCB_TipoDocs = 9 Or iCB_TipoDocs = 11 Or iCB_TipoDocs = 13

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
        grdCFDIs.RowHeadersDefaultCellStyle.BackColor = Color.FromArgb(233, 235, 235)
        grdCFDIs.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdCFDIs.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdCFDIs.RowHeadersDefaultCellStyle.Font = New Font(grdCFDIs.Font, FontStyle.Bold)

        grdCFDIs.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        grdCFDIs.RowsDefaultCellStyle.BackColor = Color.White
        grdCFDIs.AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.None

        grdCFDIs.Columns(colMonto.Name).Visible = True
        grdCFDIs.Columns(colMonto.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        grdCFDIs.Columns(colMovs.Name).DefaultCellStyle.SelectionBackColor = Color.Transparent

        grdCFDIs.RowsDefaultCellStyle.BackColor = Color.White
        grdCFDIs.AlternatingRowsDefaultCellStyle.BackColor = Color.Snow

        ' Rows are rebuilt from scratch. DoEvents on each row keeps the overlay animation and the
        ' window responsive, and the first row's height becomes the base height for the panels.
        grdCFDIs.Rows.Clear()
        Dim iCont As Integer

        For iCont = 0 To iCantCargaCFDI - 1
            Application.DoEvents()
            grdCFDIs.Rows.Add()
            If iCont = 0 Then iAltoFila = grdCFDIs.Rows(iCont).Height

            grdCFDIs.Rows(iCont).Cells(colTipoCFDI.Name).Value = aCFDI(0, iCont)
            grdCFDIs.Rows(iCont).Cells(colUUID.Name).Value = aCFDI(1, iCont)
            grdCFDIs.Rows(iCont).Cells(colEmisor_RFC.Name).Value = aCFDI(2, iCont)
            grdCFDIs.Rows(iCont).Cells(colEmisor.Name).Value = aCFDI(3, iCont)
            grdCFDIs.Rows(iCont).Cells(colReceptor_RFC.Name).Value = aCFDI(4, iCont)
            grdCFDIs.Rows(iCont).Cells(colReceptor.Name).Value = aCFDI(5, iCont)
            ' The amount text is converted to a number and shown with thousands separators and two
            ' decimals ("Miles2").
            grdCFDIs.Rows(iCont).Cells(colMonto.Name).Value = pffNum(CVDoble(aCFDI(6, iCont)), "Miles2")
            grdCFDIs.Rows(iCont).Cells(colMoneda.Name).Value = aCFDI(7, iCont)
            ' An empty exchange rate is treated as "1". The rate is appended to the currency only
            ' when it is numeric and neither "0" nor "1", for example "USD" with "17.5" becomes
            ' "USD  Tipo de Cambio:   17.5".
            If aCFDI(8, iCont) = "" Then
                aCFDI(8, iCont) = "1"
            End If

            If aCFDI(8, iCont) <> "0" And aCFDI(8, iCont) <> "1" Then
                If IsNumeric(aCFDI(8, iCont)) Then
                    grdCFDIs.Rows(iCont).Cells(colMoneda.Name).Value = aCFDI(7, iCont) & "  Tipo de Cambio:   " & aCFDI(8, iCont)
                Else
                    grdCFDIs.Rows(iCont).Cells(colMoneda.Name).Value = aCFDI(7, iCont)
                End If
            End If

            ' Maps the status code to text: 100 is cancelled; 1, 2 and 3 are one póliza type each;
            ' 12 to 15 are combinations; codes above 100 reuse the text of the code minus 100;
            ' anything else shows "-".
            Select Case aEstadoCFDI(iCont)
                Case 100
                    grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value = "CFDI cancelado"

                Case 1, 101
                    grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value = "Cargado en Póliza de Diario"

                Case 2, 102
                    grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value = "Cargado en Póliza de Egresos"

                Case 3, 103
                    grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value = "Cargado en Póliza de Ingresos"

                Case 12, 112
                    grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value = "Cargado en Póliza de Diario y Egresos"

                Case 13, 113
                    grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value = "Cargado en Póliza de Diario e Ingresos"

                Case 14, 114
                    grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value = "Cargado en Póliza de Egresos e Ingresos"

                Case 15, 115
                    grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value = "Cargado en Póliza de Diario, Egresos e Ingresos"
                Case Else
                    grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value = "-"

            End Select

            ' Codes above 100 get the cancelled note in front of the póliza text, so 102 reads as
            ' cancelled plus "Cargado en Póliza de Egresos"; exactly 100 keeps only "CFDI
            ' cancelado".
            If aEstadoCFDI(iCont) > 100 Then grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value = "CFDI candelado, " & grdCFDIs.Rows(iCont).Cells(colEstado.Name).Value
        Next

        ' Hides the overlay and shows the grid, then focuses it and refreshes the buttons before
        ' lowering boEnProceso.
        subQuitarActualizar(False)

        grdCFDIs.Select()
        subVerificarEstado()

        boEnProceso = False

        Exit Function
' boAyuda is False, so Resume is skipped; the overlay shows the error text, boEnProceso is lowered
' and True is returned like the other failure paths.
Errores:
        MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Dim boAyuda As Boolean = False
        If boAyuda Then Resume

        subQuitarActualizar(True)
        boEnProceso = False
        Return True
    End Function
    ''' <summary>
    ''' Enables the navigation buttons from the current position: with 5 rows, row 0 disables first
    ''' and previous and row 4 disables next and last. It also shows the combo or the picker
    ''' according to the mode. Errors are ignored, and nothing happens when no row is current.
    ''' </summary>
    Private Sub subVerificarEstado()
        On Error Resume Next
        If grdCFDIs.CurrentRow Is Nothing Then Exit Sub

        Dim iRow As Integer = grdCFDIs.CurrentRow.Index
        Dim iRows As Integer = grdCFDIs.Rows.Count

        cmdMov_Primero.Enabled = (iRow > 0)
        cmdMov_Anterior.Enabled = iRow > 0
        cmdMov_Siguiente.Enabled = iRow < iRows - 1
        cmdMov_Ultimo.Enabled = iRow < iRows - 1

        cbPeriodo.Visible = boCB_Periodo
        dtPeriodo.Visible = Not boCB_Periodo
    End Sub

    ''' <summary>
    ''' Collapses row iRow to its base height with the expand icon, disposes its panel and rebuilds
    ''' it with fresh data through subVerifMovsPoliza. A panel named for that row must exist when
    ''' this is called.
    ''' </summary>
    Private Sub subRecargarRenglon(ByVal iRow As Integer)
        grdCFDIs.Rows(iRow).Cells(colMovs.Name).Value = New Bitmap(My.Resources.GMas, 20, 20)
        grdCFDIs.Rows(iRow).Height = iAltoFila
        grdCFDIs.Rows(iRow).DividerHeight = 0

        Dim sPanel As String = "pan" & iRow.ToString("00")

        Dim oPanel As Panel = CType(panGrd.Controls(sPanel), System.Windows.Forms.Panel)
        oPanel.Visible = False
        panGrd.Controls.Remove(oPanel)
        oPanel.Dispose()

        subVerifMovsPoliza(iRow, True)
    End Sub
    ''' <summary>
    ''' Creates, shows or hides the movement panel of row iRow, then walks the rows below it and
    ''' collapses any open panel there. Panels still marked visible are re-laid out later by
    ''' subRecargarMovs through tmr1. With boRecargar True the row's panel is forced visible;
    ''' otherwise a click toggles it.
    ''' </summary>
    Private Sub subVerifMovsPoliza(iRow As Integer, boRecargar As Boolean)

        Dim iMov As Integer = 0
        Dim oPanel As Panel

        Dim sUUID As String = grdCFDIs.Rows(iRow).Cells(colUUID.Name).Value
        Dim sPanel As String = "pan" & iRow.ToString("00"), boNuevoPanel As Boolean = False

        ' With no panel tracked, slot 0 is reused for this row.
        If IsNothing(aMov(0)) OrElse aMov(0) = "-" Then
            iMov = 0
            boNuevoPanel = True
        Else
            iMov = Array.IndexOf(aMov, sUUID)

            ' An untracked UUID gets a new slot at the end; both arrays grow together so their
            ' indexes stay paired.
            If iMov < 0 Then
                boNuevoPanel = True

                iMov = aMov.Length
                ReDim Preserve aMov(iMov), aVisMovs(iMov)
            Else
                If boRecargar Then
                    aVisMovs(iMov) = True
                Else
                    aVisMovs(iMov) = Not aVisMovs(iMov)
                End If
            End If
        End If

        ' A row that is not on screen returns an empty rectangle, so Y = 0 is used as the
        ' off-screen test below.
        Dim rctCelda As Rectangle = grdCFDIs.GetCellDisplayRectangle(colTipoCFDI.Index, iRow, False)
        Dim dAlto As Double = 20

        Dim boYaNoEs As Boolean = False, boAbajo As Boolean = False
        ' Opening a row that is off screen is cancelled. boAbajo is raised when the row lies below
        ' the first displayed row and boYaNoEs when it lies above, and both drive how the loop
        ' below hides the other panels.
        If aVisMovs(iMov) And rctCelda.Y = 0 Then
            aVisMovs(iMov) = False
            If iRow > grdCFDIs.FirstDisplayedScrollingRowIndex Then
                boAbajo = True
            Else
                boYaNoEs = True
            End If
        End If

        If boNuevoPanel Or boRecargar Then

            If boNuevoPanel Then
                aMov(iMov) = sUUID
                aVisMovs(iMov) = True
            End If

            Dim dsPolCFDI As New DataSet
            ' Reads the pólizas linked to this UUID, with single quotes doubled for the filter
            ' text.
            pfrPol_CFDI_DataSet(dsPolCFDI, "Poliza_CFDI.UUID_CFDI = '" & Replace(sUUID, "'", "''") & "'")

            oPanel = New Panel
            panGrd.Controls.Add(oPanel)
            oPanel.Name = sPanel
            oPanel.BackColor = grdCFDIs.BackgroundColor

            Dim iRegsPol As Short = 0
            If Not (dsPolCFDI.Tables("Poliza") Is Nothing) Then iRegsPol = dsPolCFDI.Tables("Poliza").Rows.Count

            ' Panel height is 20 plus one row per póliza plus one header row, and one extra row
            ' when there are none. With a base height of 22, two pólizas give 20 + 66 = 86 and
            ' zero give 64.
            dAlto += iRegsPol * iAltoFila + iAltoFila
            If iRegsPol = 0 Then dAlto += iAltoFila

            oPanel.Height = dAlto
            oPanel.Width = grdCFDIs.Width - 20

            Dim grd As New DataGridView
            oPanel.Controls.Add(grd)
            ' The nested grid starts 5 pixels right of the first column's left edge, so it lines
            ' up under the row's data.
            grd.Location = New Point(5 + rctCelda.X, 5)
            grd.Size = New Size(oPanel.Width - grd.Left - 10, dAlto - 10)
            ' The row index is encoded in the name as two digits; grdMovsCFDI_CellContentClick
            ' parses it back to find the parent UUID.
            grd.Name = "grdMovs" & iRow.ToString("00")


            ' Choose picks by the 1-based loop index. The first two columns, IdPol and IdMovPol,
            ' are hidden and are read only by the click handlers.
            For iCont As Integer = 1 To 6
                Dim dtCol As New DataGridViewTextBoxColumn
                dtCol.Name = Choose(iCont, "colIdPol", "colIdMovPol", "colPoliza", "colFecha", "colConcepto", "colUUID")
                dtCol.HeaderText = Choose(iCont, "IdPol", "IdMovPol", "Póliza", "Fecha", "Concepto / Referencia", "Folio Fiscal / UUID")
                dtCol.ReadOnly = True
                dtCol.Visible = (iCont > 2)

                dtCol.Width = Choose(iCont, 5, 5, 180, 90, 200, 240)

                If dtCol.Name <> "colConcepto" And dtCol.Name <> "colUUID" Then dtCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                grd.Columns.Add(dtCol)
            Next
            ' The delete image column is added last because grdMovsCFDI_CellContentClick accepts
            ' only clicks on the last column with this name.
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
            AddHandler grd.CellDoubleClick, AddressOf grdMovsCFDI_CellDoubleClick

            ' iMov is reused here as the nested grid's row counter; the slot index it held is no
            ' longer needed in this branch.
            iMov = 0
            For Each dRow As DataRow In dsPolCFDI.Tables("Poliza").Rows
                grd.Rows.Add()

                grd.Rows(iMov).Cells("colIdPol").Value = dRow.Item("IdPoliza")
                grd.Rows(iMov).Cells("colIdMovPol").Value = 0
                grd.Rows(iMov).Cells("colPoliza").Value = dRow.Item("Tipo") & ", Póliza # " & dRow.Item("NumPoliza") & ", " & pffFecha(dRow.Item("FechaPoliza"), "MES")
                grd.Rows(iMov).Cells("colFecha").Value = pffFecha(dRow.Item("FechaPoliza"), "FC")
                grd.Rows(iMov).Cells("colConcepto").Value = dRow.Item("Concepto")
                If IsDBNull(dRow.Item("UUID_CFDI")) Then
                    grd.Rows(iMov).Cells("colUUID").Value = "-"
                Else
                    grd.Rows(iMov).Cells("colUUID").Value = dRow.Item("UUID_CFDI")
                End If
                iMov += 1
            Next

            ' The panel is placed just under the row's cell line. The row then grows by the panel
            ' height and its divider takes that same height, leaving a blank band inside the grid
            ' that the panel covers.
            oPanel.Left = grdCFDIs.Left
            oPanel.Top = grdCFDIs.Top + rctCelda.Y + grdCFDIs.Rows(iRow).Height

            oPanel.BringToFront()
            oPanel.Visible = True
            oPanel.BringToFront()

            Dim bMas As New Bitmap(My.Resources.Gmenos, 20, 20)
            grdCFDIs.Rows(iRow).Cells(colMovs.Name).Value = bMas
            grdCFDIs.Rows(iRow).Height = dAlto + iAltoFila
            grdCFDIs.Rows(iRow).DividerHeight = dAlto
        Else
            ' An open panel whose row is above the first displayed row or hidden is closed
            ' instead. The row height and divider then follow the flag: the panel's height when
            ' open, zero when closed.
            oPanel = panGrd.Controls(sPanel)
            If aVisMovs(iMov) Then
                If Not (grdCFDIs.FirstDisplayedScrollingRowIndex <= iRow And grdCFDIs.Rows(iRow).Visible) Then
                    aVisMovs(iMov) = False
                End If
            End If
            If aVisMovs(iMov) Then
                Dim bMas As New Bitmap(My.Resources.Gmenos, 20, 20)
                oPanel.Top = grdCFDIs.Top + rctCelda.Y + grdCFDIs.Rows(iRow).Height
                dAlto = oPanel.Height
                grdCFDIs.Rows(iRow).Cells(colMovs.Name).Value = bMas
            Else
                Dim bMas As New Bitmap(My.Resources.GMas, 20, 20)
                dAlto = 0
                grdCFDIs.Rows(iRow).Cells(colMovs.Name).Value = bMas
            End If
            grdCFDIs.Rows(iRow).Height = iAltoFila + dAlto
            grdCFDIs.Rows(iRow).DividerHeight = dAlto

            oPanel.Visible = aVisMovs(iMov)
        End If

        ' Starts at the row count, meaning nothing needs to be laid out again; the loop lowers it
        ' to the first row whose panel it had to hide.
        iRowVerif = grdCFDIs.Rows.Count

        Dim iDesdeRow As Integer = iRow
        ' When the target row was above the screen the scan starts at row 0, otherwise just below
        ' the target row.
        If boYaNoEs Then iDesdeRow = -1

        ' For each following row with a tracked panel, the flag is cleared when the row lies on
        ' the wrong side of an off-screen target, above the first displayed row, or off screen
        ' just before a hidden row.
        For iRowPanel As Integer = iDesdeRow + 1 To grdCFDIs.Rows.Count - 1
            sUUID = grdCFDIs.Rows(iRowPanel).Cells(colUUID.Name).Value
            sPanel = "pan" & iRowPanel.ToString("00")

            iMov = Array.IndexOf(aMov, sUUID)

            If iMov >= 0 Then
                If aVisMovs(iMov) And boYaNoEs And iRow > iRowPanel Then aVisMovs(iMov) = False
                If aVisMovs(iMov) And boAbajo And iRow < iRowPanel Then aVisMovs(iMov) = False
                If aVisMovs(iMov) And grdCFDIs.FirstDisplayedScrollingRowIndex > iRowPanel Then aVisMovs(iMov) = False

                If aVisMovs(iMov) AndAlso iRowPanel + 1 < grdCFDIs.Rows.Count - 1 Then
                    If Not grdCFDIs.Rows(iRowPanel + 1).Visible Then
                        rctCelda = grdCFDIs.GetCellDisplayRectangle(colTipoCFDI.Index, iRowPanel, False)

                        If rctCelda.Y = 0 Then
                            aVisMovs(iMov) = False
                            boAbajo = True
                        End If
                    End If
                End If

                oPanel = CType(panGrd.Controls(sPanel), Global.System.Windows.Forms.Panel)

                ' A panel still marked visible is collapsed and hidden for now, and its row
                ' recorded, so that tmr1 can place it again once the row positions have settled.
                If aVisMovs(iMov) Then
                    If iRowPanel < iRowVerif Then iRowVerif = iRowPanel

                    grdCFDIs.Rows(iRowPanel).Cells(colMovs.Name).Value = New Bitmap(My.Resources.GMas, 20, 20)
                    grdCFDIs.Rows(iRowPanel).Height = iAltoFila
                    grdCFDIs.Rows(iRowPanel).DividerHeight = 0
                    oPanel.Visible = False
                ElseIf Not oPanel Is Nothing Then
                    If oPanel.Visible Then
                        If iRowPanel < iRowVerif Then iRowVerif = iRowPanel

                        grdCFDIs.Rows(iRowPanel).Cells(colMovs.Name).Value = New Bitmap(My.Resources.GMas, 20, 20)
                        grdCFDIs.Rows(iRowPanel).Height = iAltoFila
                        grdCFDIs.Rows(iRowPanel).DividerHeight = 0
                        oPanel.Visible = False
                    End If
                End If
            ElseIf panGrd.Controls.Find(sPanel, True).Length > 0 Then
                oPanel = panGrd.Controls(sPanel)

                If oPanel.Visible Then
                    grdCFDIs.Rows(iRowPanel).Cells(colMovs.Name).Value = New Bitmap(My.Resources.GMas, 20, 20)
                    grdCFDIs.Rows(iRowPanel).Height = iAltoFila
                    grdCFDIs.Rows(iRowPanel).DividerHeight = 0
                    oPanel.Visible = False
                End If
            End If
        Next

        ' The layout pass runs on the next tmr1 tick only when at least one row needs it.
        If iRowVerif < grdCFDIs.Rows.Count Then tmr1.Enabled = True
    End Sub
    ''' <summary>
    ''' Reopens, from iRowVerif down, every panel still marked visible. Rows now off screen (Y = 0)
    ''' have their flag cleared and their panel hidden. Otherwise the panel is moved just under the
    ''' collapsed row, and the row and its divider grow by the panel height.
    ''' </summary>
    Private Sub subRecargarMovs()
        If iRowVerif = -1 Then iRowVerif = 0

        Dim iMov As Integer
        Dim sUUID As String, sPanel As String
        Dim oPanel As Panel

        For iRowPanel As Integer = iRowVerif To grdCFDIs.Rows.Count - 1
            sUUID = grdCFDIs.Rows(iRowPanel).Cells(colUUID.Name).Value

            iMov = Array.IndexOf(aMov, sUUID)

            If iMov >= 0 Then
                If aVisMovs(iMov) Then
                    sPanel = "pan" & iRowPanel.ToString("00")
                    oPanel = CType(panGrd.Controls(sPanel), Global.System.Windows.Forms.Panel)

                    Dim rctCelda As Rectangle = grdCFDIs.GetCellDisplayRectangle(colTipoCFDI.Index, iRowPanel, False)
                    Dim dAlto As Double = 0

                    If rctCelda.Y = 0 Then
                        aVisMovs(iMov) = False

                        oPanel.Visible = False
                        grdCFDIs.Rows(iRowPanel).Cells(colMovs.Name).Value = New Bitmap(My.Resources.GMas, 20, 20)
                    ElseIf Not oPanel Is Nothing Then
                        oPanel.Top = grdCFDIs.Top + rctCelda.Y + grdCFDIs.Rows(iRowPanel).Height
                        dAlto = oPanel.Height

                        grdCFDIs.Rows(iRowPanel).Cells(colMovs.Name).Value = New Bitmap(My.Resources.Gmenos, 20, 20)
                    Else
                        grdCFDIs.Rows(iRowPanel).Cells(colMovs.Name).Value = New Bitmap(My.Resources.GMas, 20, 20)
                    End If

                    grdCFDIs.Rows(iRowPanel).Height = iAltoFila + dAlto
                    grdCFDIs.Rows(iRowPanel).DividerHeight = dAlto

                    If Not oPanel Is Nothing Then
                        oPanel.Visible = True
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' On error the overlay stays visible in red with the error text and the grid stays hidden; on
    ''' success the grid is shown and the overlay hidden. The animation timer stops in both cases.
    ''' </summary>
    Private Sub subQuitarActualizar(boError As Boolean)
        If boError Then
            lbActualizando.Text = "======= Error ======="
            lbActualizando.ForeColor = Color.Red
        Else
            grdCFDIs.Visible = True
            lbActualizando.Visible = False
        End If

        tmr2.Enabled = False
    End Sub
    ''' <summary>
    ''' Returns a local path to the current row's XML, or "" when none can be produced. It tries, in
    ''' order, the Temp copy, the download folder under the company RFC for the CFDI's month, the
    ''' following month and the preceding month. When none exists and the record carries XML text,
    ''' that text is written to Temp.
    ''' </summary>
    Private Function subExtraeXML() As String

        Dim iRow As Integer = grdCFDIs.CurrentCell.RowIndex
        Dim sUUID As String = grdCFDIs.Rows(iRow).Cells(colUUID.Name).Value

        ' An empty cell also stops here, since VB string comparison treats Nothing as equal to "".
        If sUUID = "" Then Return ""

        Dim sArchivo As String = IO.Path.Combine(AP_Ubicacion, "Temp\")
        sArchivo = IO.Path.Combine(sArchivo, sUUID & ".xml")

        If IO.File.Exists(sArchivo) Then
            Return sArchivo
        End If

        Dim sXML As String = ""

        'Tengo que leer el CFDI
        Dim sEmiRFC As String = "", dtCFDIFec As Date
        ' A True result means the record could not be read, so there is no path to return.
        If pfrCFDI_Cargar_DatosXML(sUUID, "", sEmiRFC, dtCFDIFec, sXML) Then Return ""

        Dim sRFC As String = CS_QuitarGuiones(pfrEM_Campo("RFC"))

        sArchivo = pfwPath_DirFuente(AP_Ubicacion)
        sArchivo = IO.Path.Combine(sArchivo, "SAT_Descarga")
        sArchivo = IO.Path.Combine(sArchivo, sRFC)

        Dim sArchivoInicio As String
        ' The branch folder depends on whether the company RFC is the emitter.
        If sRFC = sEmiRFC Then
            sArchivo = IO.Path.Combine(sArchivo, "Enviados")
        Else
            sArchivo = IO.Path.Combine(sArchivo, "Recibidos")
        End If

        sArchivoInicio = sArchivo

        sArchivo = IO.Path.Combine(sArchivo, dtCFDIFec.ToString("yyyy"))
        sArchivo = IO.Path.Combine(sArchivo, dtCFDIFec.ToString("MM"))
        sArchivo = IO.Path.Combine(sArchivo, sUUID & ".xml")

        ' A CFDI dated in March is looked for in folder 03, then 04 and then 02, because the
        ' second step goes back two months from the first retry; near December or January the year
        ' folder changes too.
        If Not IO.File.Exists(sArchivo) Then
            dtCFDIFec = dtCFDIFec.AddMonths(1)
            sArchivo = IO.Path.Combine(sArchivoInicio, dtCFDIFec.ToString("yyyy"))
            sArchivo = IO.Path.Combine(sArchivo, dtCFDIFec.ToString("MM"))
            sArchivo = IO.Path.Combine(sArchivo, sUUID & ".xml")
        End If

        If Not IO.File.Exists(sArchivo) Then
            dtCFDIFec = dtCFDIFec.AddMonths(-2)

            sArchivo = IO.Path.Combine(sArchivoInicio, dtCFDIFec.ToString("yyyy"))
            sArchivo = IO.Path.Combine(sArchivo, dtCFDIFec.ToString("MM"))
            sArchivo = IO.Path.Combine(sArchivo, sUUID & ".xml")
        End If

        If Not IO.File.Exists(sArchivo) And sXML <> "" Then
            sArchivo = IO.Path.Combine(AP_Ubicacion, "Temp\")
            sArchivo = IO.Path.Combine(sArchivo, sUUID & ".xml")
            IO.File.WriteAllText(sArchivo, sXML)
        End If

        If Not IO.File.Exists(sArchivo) Then Return ""

        Return sArchivo
    End Function

    ''' <summary>
    ''' Called from outside the form to mark the list stale. The reload is not immediate: it runs on
    ''' the next focus of the form or a combo, or the next selection change in the grid.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub
End Class

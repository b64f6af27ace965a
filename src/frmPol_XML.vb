' Lists the pólizas of one month of the fiscal year in grdXML, lets the user tick which ones to
' export, and writes them to an XML file through pfrXML_Polizas. frm_Load calls
' subCargarDatos(True), which sets the defaults and fills the grid. After that, selection changes
' flow through subVerificarEstado, then subCargarMovimientos, then subCargarComplemento, which
' fill the movement grid and the complement grid for the current row. boEnProceso keeps event
' handlers idle while a load runs. boPendiente, set from outside by subActualiza, delays a reload
' until the next focus or selection event. cmdXML_Click validates the inputs, flattens the ticked
' pólizas into "||"-joined lines that end with "FIN", and hands them to pfrXML_Polizas.
Imports System.Data.OleDb
Imports ZenroRel.modACE_Comun
Imports ZenroRel.modDef
Imports ZenroRel.modEMA

Public Class frmPol_XML
    ''' <summary>
    ''' Set when subCargarDatos fails during frm_Load. frm_VisibleChanged then closes the form as
    ''' soon as it becomes visible.
    ''' </summary>
    Dim boCerrarForm As Boolean
    ''' <summary>
    ''' Starts True, so SelectionChanged and ValueChanged events raised while the controls are being
    ''' set up are ignored. frm_Load clears it only after a successful load.
    ''' </summary>
    Dim boEnProceso As Boolean = True

    ''' <summary>
    ''' Month number of dtPeriodo. It feeds the Periodo filter in subCargarDatos and is compared in
    ''' dtSelect_ValueChanged to skip reloads within the same month.
    ''' </summary>
    Private iPeriodo As Integer = 0
    ''' <summary>
    ''' Set only by subActualiza. Every focus and selection handler checks it and calls
    ''' subCargarDatos(False), which clears it again before loading.
    ''' </summary>
    Private boPendiente As Boolean = False
    ''' <summary>
    ''' Last index chosen in cbMostrar. It is kept only to skip a reload when the same index is
    ''' picked again.
    ''' </summary>
    Dim iMostrar As Integer = 0
    ''' <summary>
    ''' IdPoliza of the current grdXML row, or 0 when there is none. It is refreshed in
    ''' subVerificarEstado and used as the filter for movements and complements.
    ''' </summary>
    Dim IdPolizaAct As Long = 0
    ''' <summary>
    ''' IdPoliza whose movements grdPoliza shows now. subVerificarEstado compares it with
    ''' IdPolizaAct to decide whether the movements must be reloaded.
    ''' </summary>
    Dim IdPolGrdAct As Long = 0
    ''' <summary>
    ''' IdMovPoliza of the current grdPoliza row, whose complements grdCompl shows. A value of 0
    ''' means there is no movement.
    ''' </summary>
    Dim IdPolMovAct As Long = 0
    ''' <summary>
    ''' Read by frm_Resize to decide whether grdXML shares the form's height with panPol_Grd.
    ''' </summary>
    Dim boMostrarMovimientos As Boolean = False
    ''' <summary>
    ''' When both this flag and boMostrarMovimientos are True, frm_Resize places grdPoliza and
    ''' panCompl side by side.
    ''' </summary>
    Dim boMostrarCompl As Boolean = False

    ''' <summary>
    ''' Recomputed on every subCargarDatos. cmdXML_Click refuses to export while it is False.
    ''' </summary>
    Dim boDatosCFDIsOK As Boolean = False    'Bandera para indicar que todos los CFDIs registrados están asignados a una transacción

    ''' <summary>
    ''' Highlights the label that belongs to the combo while the combo has focus.
    ''' </summary>
    Private Sub cb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMostrar.GotFocus, cbTipoSol.GotFocus
        ' This focus reload passes False, so it refreshes the grid and keeps the period, the combo
        ' choices and the RFC.
        If boPendiente Then subCargarDatos(False)

        Dim cb As ComboBox = sender
        ' The label name is built from the combo name: for "cbTipoSol", Mid from position 3 gives
        ' "TipoSol", so the label is "lbTipoSol".
        Dim sLb = "lb" & Mid(cb.Name, 3)
        ' A trailing "1" or "2" is dropped, so controls such as "cbX1" and "cbX2" both resolve to
        ' the single label "lbX".
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then sLb = Mid(sLb, 1, sLb.Length - 1)
        Dim lb As Label = cb.Parent.Controls(sLb)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Turns Enter into tab navigation: Enter moves to the next control in tab order, Shift+Enter
    ''' to the previous one.
    ''' </summary>
    Private Sub cb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbMostrar.KeyDown, cbTipoSol.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Modifiers must be exactly Shift. Ctrl+Shift+Enter therefore counts as not shifted
            ' and moves forward.
            Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso (e.Modifiers = Keys.Shift)
            If ActiveControl.GetType Is GetType(ComboBox) Then
                Dim ctrl As Control = DirectCast(ActiveControl, ComboBox)
                Me.SelectNextControl(ctrl, Not boShift, True, True, True)
            End If
            ' Marking the key handled and suppressed keeps the Enter from reaching the combo, so
            ' it raises no KeyPress.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    ''' <summary>
    ''' Undoes the label highlight set in cb_GotFocus, finding the label by the same name rule.
    ''' </summary>
    Private Sub cb_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMostrar.LostFocus, cbTipoSol.LostFocus
        Dim cb As ComboBox = sender
        Dim sLb = "lb" & Mid(cb.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then sLb = Mid(sLb, 1, sLb.Length - 1)
        Dim lb As Label = cb.Parent.Controls(sLb)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Changing cbMostrar reloads the grid. Changing cbTipoSol only switches which of the order and
    ''' trámite fields is visible, through subVerificarEstado.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbMostrar.SelectedIndexChanged, cbTipoSol.SelectedIndexChanged
        If boEnProceso Then Exit Sub

        Dim cb As ComboBox = sender
        If cb.Items.Count < 0 Then Exit Sub
        ' SelectedIndex is -1 when nothing is chosen, so no reload or check is attempted.
        If cb.SelectedIndex < 0 Then Exit Sub
        Dim Idx As Integer = cb.SelectedIndex
        If Idx < 0 Then Exit Sub

        If cb.Name = cbMostrar.Name Then
            ' Picking the same entry again does not reload the grid.
            If iMostrar = Idx Then Exit Sub
            iMostrar = Idx
            subCargarDatos(False)
        ElseIf cb.Name = cbTipoSol.Name Then
            subVerificarEstado()
        End If
    End Sub
    ''' <summary>
    ''' The box can stay checked only when AP_TimbradoContabilidad is on. Otherwise it is unchecked
    ''' at once, which raises this event again with Checked False, and that second call does
    ''' nothing.
    ''' </summary>
    Private Sub chkTimbradoCont_CheckedChanged(sender As Object, e As EventArgs) Handles chkTimbradoCont.CheckedChanged
        If Not modDef.AP_TimbradoContabilidad And chkTimbradoCont.Checked Then chkTimbradoCont.Checked = False
    End Sub
    ''' <summary>
    ''' Toggles the complements panel. Showing the complements also forces the movements panel open,
    ''' because the side-by-side layout in frm_Resize needs both flags to be True.
    ''' </summary>
    Private Sub cmdCompl_Click(sender As Object, e As EventArgs) Handles cmdCompl.Click
        If boEnProceso Then Exit Sub

        If Not boMostrarCompl Then
            'Mostrar el grid con los complementos
            panCompl.Visible = True
            ' The grids stay hidden while no póliza is current (IdPolizaAct = 0). Only the panels
            ' and their labels show.
            grdCompl.Visible = IdPolizaAct <> 0
            cmdCompl.Text = "Ocultar Complementos"

            panPol_Grd.Visible = True
            grdPoliza.Visible = IdPolizaAct <> 0
            cmdMovPoliza.Text = "Ocultar Movimientos"

            boMostrarCompl = True
            boMostrarMovimientos = True
        Else
            'Ocultar el grid con los complementos
            panCompl.Visible = False
            grdCompl.Visible = False
            cmdCompl.Text = "Ver Complementos"

            ' Hiding the complements leaves the movements panel and its flag as they are.
            boMostrarCompl = False
        End If
        ' Recomputes the grid sizes for the new panel combination.
        frm_Resize(sender, e)
    End Sub
    ''' <summary>
    ''' Moves the current cell one row up and keeps the same column. Nothing happens on the first
    ''' row.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        If grdXML.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdXML.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdXML.CurrentCell.RowIndex
        If iRow = 0 Then Exit Sub
        iRow -= 1
        grdXML.CurrentCell = grdXML(iCol, iRow)
        ' Setting CurrentCell already raises SelectionChanged. This direct call then finds
        ' IdPolGrdAct equal to IdPolizaAct after a successful load, so the movements are not
        ' loaded twice.
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Jumps to row 0 in the same column. Nothing happens when the current row is already the
    ''' first.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If grdXML.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdXML.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdXML.CurrentCell.RowIndex
        If iRow = 0 Then Exit Sub
        grdXML.CurrentCell = grdXML(iCol, 0)
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Moves one row down. Nothing happens on the last row (Rows.Count - 1).
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        If grdXML.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdXML.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdXML.CurrentCell.RowIndex
        If iRow = grdXML.Rows.Count - 1 Then Exit Sub
        iRow += 1
        grdXML.CurrentCell = grdXML(iCol, iRow)
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Jumps to the last row in the same column, unless the current row is already the last.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        If grdXML.Rows.Count < 1 Then Exit Sub
        Dim iCol As Integer = grdXML.CurrentCell.ColumnIndex
        Dim iRow As Integer = grdXML.CurrentCell.RowIndex
        If iRow = grdXML.Rows.Count - 1 Then Exit Sub
        iRow = grdXML.Rows.Count - 1
        grdXML.CurrentCell = grdXML(iCol, iRow)
        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Toggles the movements panel. Hiding it does not reset boMostrarCompl, so showing the
    ''' movements again restores the side-by-side layout if the complements were open.
    ''' </summary>
    Private Sub cmdMovPoliza_Click(sender As Object, e As EventArgs) Handles cmdMovPoliza.Click
        If boEnProceso Then Exit Sub

        If Not boMostrarMovimientos Then
            'Mostrar el grid con los movimientos de la póliza
            panPol_Grd.Visible = True
            grdPoliza.Visible = IdPolizaAct <> 0
            cmdMovPoliza.Text = "Ocultar Movimientos"
            boMostrarMovimientos = True
        Else
            'Ocultar el grid con los movimientos de la póliza
            panPol_Grd.Visible = False
            grdPoliza.Visible = False
            cmdMovPoliza.Text = "Ver Movimientos"
            boMostrarMovimientos = False
        End If
        frm_Resize(sender, e)
    End Sub
    ''' <summary>
    ''' Closing raises frm_Close, which unchecks this form's menu item.
    ''' </summary>
    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Validates the inputs, builds the list of lines for every ticked póliza, asks for the target
    ''' file and calls pfrXML_Polizas. The helper functions called here signal failure by returning
    ''' True.
    ''' </summary>
    Private Sub cmdXML_Click(sender As Object, e As EventArgs) Handles cmdXML.Click
        ' Export stops while any CFDI of the period is unassigned. The check is run again with
        ' sTablas, whose text is placed into the message after "en la".
        If Not boDatosCFDIsOK Then
            Dim sTablas As String = ""
            pfrPol_VerifCFDIs_Asig(iPeriodo, sTablas)
            MsgBox("Existen CFDIs sin asignar a una transacción en la " & sTablas & vbCrLf &
                   "Es necesario que se asignen todos los movimientos de los complementos para la generación del XML de las Pólizas para la Contablilidad Electrónica", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        Try
            If Me.txEM_RFC.Text = "" Then
                MsgBox("Para poder generar el archivo XML da las Pólizas en el Período es necesario que se capture el RFC de la empresa", MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If
            ' Dashes are removed before the length check. For example, a 14-character RFC with two
            ' dashes becomes 12 characters and passes.
            Dim sCadRFC As String = Me.txEM_RFC.Text.Replace("-", "")
            If sCadRFC.Length <> 12 And sCadRFC.Length <> 13 Then
                MsgBox("El RFC de la empresa es incorrecto, debe de tener 14 o 15 caracteres", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If

            'Timbrado de la Contablidad electrónica
            Dim sCSDCer As String = ""
            Dim sCSDKey As String = ""
            Dim sPass As String = ""
            Dim sPath As String = ""
            ' Stamping data is fetched only when both the checkbox and the global setting are on.
            ' Otherwise the four strings stay empty when they reach pfrXML_Polizas and
            ' pfCSD_BorrarTemp.
            If chkTimbradoCont.Checked And modDef.AP_TimbradoContabilidad Then
                If pfrEM_CSD_DatosTimbrado(sCSDCer, sCSDKey, sPass, sPath) Then Exit Sub
            End If

            'Variables para envio de datos de la póliza
            Dim dtPeriodo As DateTime = Me.dtPeriodo.Value
            Dim sTipoSol As String = Me.cbTipoSol.SelectedValue
            ' Only the four codes loaded into cbTipoSol are accepted. The empty Case just lets
            ' them through.
            Select Case sTipoSol
                Case "AF", "FC", "DE", "CO"     'Acto de Fiscalización, Fiscalización Compulsa, Devolución o Compensación

                Case Else
                    MsgBox("No se puede localizar el Tipo de Solicitud: " & Me.cbTipoSol.Text, MsgBoxStyle.Critical, Me.Text)
                    Exit Sub
            End Select
            Dim sNumOrden As String = Me.txNumOrden.Text
            Dim sCaracteres As String = ""
            Dim sNumTramite As String = Me.txNumTramite.Text
            ' For AF and FC the order number is required. An empty value stops the export, a
            ' length other than 13 lets the user choose to continue, and exactly 13 characters
            ' triggers the per-position check.
            If sTipoSol = "AF" Or sTipoSol = "FC" Then
                If sNumOrden.Length = 0 Then
                    MsgBox("No se ha capturado el valor para el Número de Orden asignado al acto de fiscalización al que hace referencia la solicitud de la póliza, el cual es obligatorio para los tipos de solicitud Acto de Fiscalización y Fiscalización Compulsa" & vbCrLf &
                           "Formato del Número de Orden: [A-Z]{3}[0-6][0-9][0-9]{5}(/)[0-9]{2}" & vbCrLf &
                           "Total de caracteres del Número de Orden: 13", MsgBoxStyle.Critical, Me.Text)
                    Exit Sub
                ElseIf sNumOrden.Length <> 13 Then
                    If MsgBox("No se ha capturado el valor completo para el Número de Orden asignado al acto de fiscalización al que hace referencia la solicitud de la póliza, el cual es obligatorio para los tipos de solicitud Acto de Fiscalización y Fiscalización Compulsa" & vbCrLf &
                              "Formato del Número de Orden: [A-Z]{3}[0-6][0-9][0-9]{5}(/)[0-9]{2}" & vbCrLf &
                              "Total de caracteres del Número de Orden: 13" & vbCrLf &
                              "¿ Desea continuar con la generación del archivo XML ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, Me.Text) = MsgBoxResult.No Then Exit Sub
                Else
                    ' Checks each position: 1 to 3 must be letters, 4 a digit from 0 to 6, 11 a
                    ' "/", and the rest digits. For example, "ABC1234567/89" passes. Only the
                    ' first bad position is reported, and confirming to continue ends the check
                    ' there.
                    For i As Integer = 1 To 13
                        Select Case i
                            Case < 4 : sCaracteres = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                            Case 4 : sCaracteres = "0123456"
                            Case 11 : sCaracteres = "/"
                            Case Else : sCaracteres = "0123456789"
                        End Select
                        If sCaracteres.IndexOf(Mid(sNumOrden, i, 1)) = -1 Then
                            If MsgBox("El formato del Número de Orden no parece ser correcto (" & i & ")" & vbCrLf &
                                      "Formato del Número de Orden: [A-Z]{3}[0-6][0-9][0-9]{5}(/)[0-9]{2}" & vbCrLf &
                                      "Total de caracteres del Número de Orden: 13" & vbCrLf &
                                      "¿ Desea continuar con la generación del archivo XML ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, Me.Text) = MsgBoxResult.No Then Exit Sub
                            Exit For
                        End If
                    Next
                End If
            Else
                ' For DE and CO the order number is sent as empty, even if the hidden text box
                ' still holds text.
                sNumOrden = ""
            End If
            ' For DE and CO the trámite number is required and should have 10 characters. Only its
            ' length is checked here, because tx_KeyPress already limits typing to digits.
            If sTipoSol = "DE" Or sTipoSol = "CO" Then
                If sNumTramite.Length = 0 Then
                    MsgBox("No se ha capturado el valor para el Número de trámite asignado a la devolución o compensación al que hace referencia la solicitud de la póliza, el cual es obligatorio para los tipos de solicitud Acto de Fiscalización y Fiscalización Compulsa" & vbCrLf &
                           "Formato del Número de trámite: [0-9]{10}" & vbCrLf &
                           "Total de caracteres del Número de Orden: 10", MsgBoxStyle.Critical, Me.Text)
                    Exit Sub
                ElseIf sNumTramite.Length <> 10 Then
                    If MsgBox("No se ha capturado el valor completo para el NNúmero de trámite asignado a la devolución o compensación al que hace referencia la solicitud de la póliza, el cual es obligatorio para los tipos de solicitud Acto de Fiscalización y Fiscalización Compulsa" & vbCrLf &
                              "Formato del Número de trámite: [0-9]{10}" & vbCrLf &
                              "Total de caracteres del Número de Orden: 10" & vbCrLf &
                              "¿ Desea continuar con la generación del archivo XML", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, Me.Text) = MsgBoxResult.No Then Exit Sub

                End If
            Else
                ' For AF and FC the trámite number is sent as empty.
                sNumTramite = ""
            End If
            ' The starting capacity is Rows.Count * 30 + 1 slots; for example, 2 rows give indices
            ' 0 to 60. The array grows with ReDim Preserve whenever the next write would reach the
            ' upper bound.
            Dim sPoliza() As String = New String(grdXML.Rows.Count * 30) {}          'La cantidad de registros será a lo más 30 con los 10 movimientos posibles y el número de Complementos de la Póliza
            Dim lTotPol As Long = 0
            ' Only rows whose Exportar box is ticked are written. Each produces one PO line, then
            ' one MP line per movement, each MP line followed by its complement lines.
            For i As Integer = 0 To grdXML.Rows.Count - 1
                If grdXML.Rows(i).Cells("Exportar").Value = True Then
                    If sPoliza.GetUpperBound(0) <= lTotPol Then ReDim Preserve sPoliza(lTotPol + 50)
                    sPoliza(lTotPol) = "PO"
                    sPoliza(lTotPol) &= "||" & grdXML.Rows(i).Cells("NumUnIdenPol").Value
                    ' The date goes out in the xs:date form produced by pffFecha. The concept text
                    ' passes through CS_QuitarChrEsp first.
                    sPoliza(lTotPol) &= "||" & pffFecha(CDate(grdXML.Rows(i).Cells("FechaPoliza").Value), "xs:date", True)
                    sCaracteres = CS_QuitarChrEsp(grdXML.Rows(i).Cells("Concepto").Value, True)
                    sPoliza(lTotPol) &= "||" & sCaracteres
                    lTotPol += 1

                    Dim odaPol_Movs As New OleDb.OleDbDataAdapter
                    Dim dsPol_Movs As New DataSet
                    ' The movements are read with the same routine that fills grdPoliza, filtered
                    ' by this row's IdPoliza.
                    pfrPolMovCC_DataSet2(odaPol_Movs, dsPol_Movs, "IdPoliza = " & grdXML.Rows(i).Cells("IdPoliza").Value)

                    ' Reserves room for all of this póliza's movement lines before the loop writes
                    ' them.
                    If sPoliza.GetUpperBound(0) <= lTotPol + dsPol_Movs.Tables("Poliza_Movimiento").Rows.Count Then ReDim Preserve sPoliza(lTotPol + 50 + dsPol_Movs.Tables("Poliza_Movimiento").Rows.Count)
                    For Each rwMov As DataRow In dsPol_Movs.Tables("Poliza_Movimiento").Rows
                        sPoliza(lTotPol) = "MP"
                        sPoliza(lTotPol) &= "||" & rwMov("NumCta")
                        sCaracteres = CS_QuitarChrEsp(rwMov("NomCta"), True)
                        sPoliza(lTotPol) &= "||" & sCaracteres
                        sCaracteres = CS_QuitarChrEsp(rwMov("Concepto"), True)
                        sPoliza(lTotPol) &= "||" & sCaracteres
                        ' Debe and Haber are rounded to two decimals, so 1234.567 is written as
                        ' 1234.57.
                        sPoliza(lTotPol) &= "||" & Math.Round(rwMov("Debe"), 2)
                        sPoliza(lTotPol) &= "||" & Math.Round(rwMov("Haber"), 2)
                        lTotPol += 1    'Registro de la Póliza

                        'Agregar los complementos
                        If grdXML.Rows(i).Cells("TipoPoliza").Value <> "ING" Then
                            Dim lCompl(0) As Pol_XML_Compl
                            Dim iTotCompl As Long = 0
                            ' A True result from pfrPol_XML_Compl aborts the whole export, and no
                            ' message is shown here.
                            If pfrPol_XML_Compl(lCompl, grdXML.Rows(i).Cells("IdPoliza").Value, rwMov("IdMovPoliza"), iTotCompl) Then
                                Exit Sub
                            Else
                                ' Grows the array so the complements of this movement, plus the
                                ' remaining movements, fit.
                                If sPoliza.GetUpperBound(0) <= lTotPol + iTotCompl + dsPol_Movs.Tables("Poliza_Movimiento").Rows.Count Then ReDim Preserve sPoliza(lTotPol + 50 + iTotCompl + dsPol_Movs.Tables("Poliza_Movimiento").Rows.Count)
                                For iC As Long = 0 To iTotCompl - 1
                                    ' Each complement type writes its own field order. The
                                    ' exchange rate is rounded to five decimals and the amount to
                                    ' two. A type other than the six listed writes no line and
                                    ' does not advance lTotPol.
                                    Select Case lCompl(iC).TipoCompl
                                        Case "CN"
                                            sPoliza(lTotPol) = lCompl(iC).TipoCompl
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).NumDoc
                                            ' Dashes are removed from the RFC for CN, CO, CH, TR
                                            ' and OM. CE writes its RFC unchanged.
                                            sCaracteres = CS_QuitarGuiones(lCompl(iC).RFC)
                                            sPoliza(lTotPol) &= "||" & sCaracteres
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).Monto, 2)
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).Moneda
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).TipoCmbio, 5)
                                            lTotPol += 1
                                        Case "CO"
                                            sPoliza(lTotPol) = lCompl(iC).TipoCompl
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).ColSerie
                                            sCaracteres = CS_QuitarGuiones(lCompl(iC).NumDoc)
                                            sPoliza(lTotPol) &= "||" & sCaracteres
                                            sCaracteres = CS_QuitarGuiones(lCompl(iC).RFC)
                                            sPoliza(lTotPol) &= "||" & sCaracteres
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).Monto, 2)
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).Moneda
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).TipoCmbio, 5)
                                            lTotPol += 1
                                        Case "CE"   'Pago a Extranjeros
                                            sPoliza(lTotPol) = lCompl(iC).TipoCompl
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).NumDoc
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).RFC
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).Monto, 2)
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).Moneda
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).TipoCmbio, 5)
                                            lTotPol += 1
                                        Case "CH"
                                            sPoliza(lTotPol) = lCompl(iC).TipoCompl
                                            ' For CH the document number loses both its dashes and
                                            ' its spaces.
                                            sCaracteres = CS_QuitarGuiones(lCompl(iC).NumDoc)
                                            sCaracteres = sCaracteres.Replace(" ", "")
                                            sPoliza(lTotPol) &= "||" & sCaracteres
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).BanEmisNal
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).BanEmisExt
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).CtaOri
                                            sCaracteres = pffFecha(lCompl(iC).Fecha, "xs:date", True)
                                            sPoliza(lTotPol) &= "||" & sCaracteres
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).Nombre
                                            sCaracteres = CS_QuitarGuiones(lCompl(iC).RFC)
                                            sPoliza(lTotPol) &= "||" & sCaracteres
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).Monto, 2)
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).Moneda
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).TipoCmbio, 5)
                                            lTotPol += 1
                                        Case "TR"   'Transferencia
                                            sPoliza(lTotPol) = lCompl(iC).TipoCompl
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).CtaOri
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).BanEmisNal
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).BanEmisExt
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).CtaDest
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).BancoDestNal
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).BancoDestExt
                                            sCaracteres = pffFecha(lCompl(iC).Fecha, "xs:date", True)
                                            sPoliza(lTotPol) &= "||" & sCaracteres
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).Nombre
                                            sCaracteres = CS_QuitarGuiones(lCompl(iC).RFC)
                                            sPoliza(lTotPol) &= "||" & sCaracteres
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).Monto, 2)
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).Moneda
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).TipoCmbio, 5)
                                            lTotPol += 1
                                        ' The OM line writes ColSerie, date, name, RFC without
                                        ' dashes, amount, currency and exchange rate.
                                        Case "OM"   'Otros Métodos de Pago
                                            sPoliza(lTotPol) = lCompl(iC).TipoCompl
                                            sCaracteres = CS_QuitarGuiones(lCompl(iC).NumDoc)
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).ColSerie
                                            sCaracteres = pffFecha(lCompl(iC).Fecha, "xs:date", True)
                                            sPoliza(lTotPol) &= "||" & sCaracteres
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).Nombre
                                            sCaracteres = CS_QuitarGuiones(lCompl(iC).RFC)
                                            sPoliza(lTotPol) &= "||" & sCaracteres
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).Monto, 2)
                                            sPoliza(lTotPol) &= "||" & lCompl(iC).Moneda
                                            sPoliza(lTotPol) &= "||" & Math.Round(lCompl(iC).TipoCmbio, 5)
                                            lTotPol += 1
                                    End Select
                                Next iC
                            End If
                        End If
                    Next
                End If
            Next
            ' lTotPol counts every line written. It stays 0 only when no row is ticked.
            If lTotPol < 1 Then
                MsgBox("No se ha seleccionado ningún registro para poder generar el archivo XML", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If
            ' Trims the array to lTotPol + 1 slots and places the "FIN" marker in the last one.
            ' For example, one póliza with two movements and one complement each gives lTotPol =
            ' 5, so sPoliza(5) holds "FIN".
            ReDim Preserve sPoliza(lTotPol)
            sPoliza(lTotPol) = "FIN"
            ' The default file name is the cleaned RFC, then the period as yyyyMM, then "PL". A
            ' March period contributes "yyyy03".
            Dim sNomArch As String = sCadRFC & Format(dtPeriodo, "yyyyMM") & "PL" 'Preparar el nombre base del archivo
            Dim dlgArch As New Windows.Forms.SaveFileDialog
            dlgArch.Title = Me.Text
            dlgArch.DefaultExt = "xml"
            dlgArch.Filter = "Archivos XML para exportar las Pólizas al SAT|*.xml"
            dlgArch.FileName = sNomArch
            dlgArch.CheckFileExists = False
            dlgArch.CheckPathExists = False

            Dim sPathPol As String = ""
            ' The Ubic_XMLPolizas location is passed with False before the dialog to set the
            ' starting folder. After a successful choice it is passed with True and the chosen
            ' folder.
            pfaUbic("Ubic_XMLPolizas", sPathPol, False)
            dlgArch.InitialDirectory = sPathPol
            If dlgArch.ShowDialog <> DialogResult.OK Then Exit Sub
            sNomArch = dlgArch.FileName

            ' An existing file is deleted first. If it still exists afterwards, the user is asked.
            ' Answering No stops the export; answering Yes continues.
            If My.Computer.FileSystem.FileExists(sNomArch) Then 'Verificar la existencia del archivo
                pfw_Archivo_Eliminar(sNomArch)                'Eliminar el archivo anterior
                If My.Computer.FileSystem.FileExists(sNomArch) Then
                    If MsgBox("El archivo ya existe, debe de eliminar el archivo existente antes de crear un nuevo XML" & vbCrLf &
                                  "¿ Desea eliminar el archivo actual ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, Me.Text) = MsgBoxResult.No Then Exit Sub
                End If
            End If

            sPathPol = pfwPath_Dir(sNomArch)
            pfaUbic("Ubic_XMLPolizas", sPathPol, True)
            ' The target folder is passed to pfwPath_DirVerif before the XML is written.
            sCaracteres = pfwPath_Dir(sNomArch)
            pfwPath_DirVerif(sCaracteres)

            ' True from pfrXML_Polizas means failure, and the form then stays open.
            ' pfCSD_BorrarTemp(sPath) runs on both outcomes. On success the user may open the
            ' file, and the form then closes.
            If pfrXML_Polizas(sCadRFC, sNomArch, dtPeriodo, sTipoSol, sNumOrden, sNumTramite, sPoliza, sCSDCer, sCSDKey, sPass, sPath) Then
                pfCSD_BorrarTemp(sPath)
                Exit Sub
            Else
                pfCSD_BorrarTemp(sPath)
                If MsgBox("El archivo XML para la exportación da las Pólizas en el Período ha sido creado correctamente. ¿ Desea abrir el archivo para verificarlo ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, Me.Text) = MsgBoxResult.Yes Then
                    'Abrir el archivo XML
                    pfw_Archivo_Abrir(sNomArch)
                End If
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Error al generar el archvo XML da las Pólizas en el Período" & vbCrLf & ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub
    ''' <summary>
    ''' Same label highlighting as the combos. The label is found as "lb" plus the name after "dt",
    ''' so "dtPeriodo" maps to "lbPeriodo", and no digit suffix is removed.
    ''' </summary>
    Private Sub dtPeriodo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.GotFocus
        If boPendiente Then subCargarDatos(False)

        Dim dt As DateTimePicker = sender
        Dim sLb = "lb" & Mid(dt.Name, 3)
        Dim lb As Label = dt.Parent.Controls(sLb)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Enter and Shift+Enter move focus forward or back, as in the other KeyDown handlers.
    ''' </summary>
    Private Sub dtPeriodo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtPeriodo.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso (e.Modifiers = Keys.Shift)
            Me.SelectNextControl(DirectCast(ActiveControl, DateTimePicker), Not boShift, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub dtPeriodo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.LostFocus
        Dim dt As DateTimePicker = sender
        Dim sLb = "lb" & Mid(dt.Name, 3)
        Dim lb As Label = dt.Parent.Controls(sLb)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' The picker is limited to one fiscal year, so the month alone identifies the period. Choosing
    ''' another day in the same month does not reload.
    ''' </summary>
    Private Sub dtSelect_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPeriodo.ValueChanged
        If boEnProceso Then Exit Sub

        If dtPeriodo.Value.Month = iPeriodo Then Exit Sub
        iPeriodo = dtPeriodo.Value.Month
        subCargarDatos(False)
    End Sub
    ''' <summary>
    ''' Keeps the menu's check mark in step with whether this form is open.
    ''' </summary>
    Private Sub frm_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closing
        'Desactivar la opción del menú individual como activo
        frmAP_Menu.tsmi_Pol_XML.Checked = False
    End Sub
    ''' <summary>
    ''' A reload requested through subActualiza runs when the form regains focus.
    ''' </summary>
    Private Sub frm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If boPendiente Then subCargarDatos(False)
    End Sub
    ''' <summary>
    ''' A failed initial load leaves boEnProceso True, so the handlers stay inactive, and sets
    ''' boCerrarForm so frm_VisibleChanged closes the form.
    ''' </summary>
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        boEnProceso = True
        boCerrarForm = False
        If subCargarDatos(True) Then
            boCerrarForm = True
            Exit Sub
        End If

        'Activar la opción del menú individual como activo
        frmAP_Menu.tsmi_Pol_XML.Checked = True

        'Presentación del formulario
        Dim l As Long = frmAP_Menu.Height
        Dim w As Long = frmAP_Menu.Width
        ' The form takes 85% of the menu form's height and 95% of its width. For example, a 1000
        ' by 1600 menu gives an 850 by 1520 form placed at the top-left corner.
        Me.Height = l * 0.85
        Me.Width = w * 0.95
        Me.Top = 0
        Me.Left = 0

        boEnProceso = False
    End Sub
    ''' <summary>
    ''' Sizes the grids to their panels, using each grid's Left as the margin on every side. For
    ''' example, with panXML 800 wide and grdXML.Left = 5, grdXML gets a width of 790.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If boMostrarMovimientos Then
            grdXML.Width = panXML.Width - grdXML.Left * 2
            ' When the movements are shown, grdXML also gives up the height of panPol_Grd.
            grdXML.Height = panXML.Height - grdXML.Top - grdXML.Left - panPol_Grd.Height
        Else
            grdXML.Width = panXML.Width - grdXML.Left * 2
            grdXML.Height = panXML.Height - grdXML.Top - grdXML.Left
        End If

        If boMostrarMovimientos And boMostrarCompl Then
            ' Splits panPol_Grd in two. With a width of 1000 and a margin of 10, w = (1000 - 30) /
            ' 2 = 485. panCompl then starts just right of grdPoliza and is 505 wide.
            Dim w As Double = (panPol_Grd.Width - grdPoliza.Left * 3) / 2
            grdPoliza.Width = w
            grdPoliza.Height = panPol_Grd.Height - grdPoliza.Top - grdPoliza.Left
            panCompl.Left = grdPoliza.Left + grdPoliza.Width + 1
            panCompl.Height = panPol_Grd.Height
            panCompl.Width = w + grdPoliza.Left * 2
            grdCompl.Width = panCompl.Width - grdCompl.Left * 2
            grdCompl.Height = panCompl.Height - grdCompl.Top - grdCompl.Left
        Else
            grdPoliza.Width = panPol_Grd.Width - grdPoliza.Left * 2
            grdPoliza.Height = panPol_Grd.Height - grdPoliza.Top - grdPoliza.Left
            grdCompl.Width = panCompl.Width - grdCompl.Left * 2
            grdCompl.Height = panCompl.Height - grdCompl.Top - grdCompl.Left
        End If
    End Sub
    ''' <summary>
    ''' Closes the form when the initial load failed. Otherwise it lays out the grids for the size
    ''' set in frm_Load.
    ''' </summary>
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If boCerrarForm Then
            Me.Close()
        Else
            frm_Resize(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' When the user moves to another movement, the complements of that movement are loaded.
    ''' Staying on the same IdMovPoliza does nothing.
    ''' </summary>
    Private Sub grdPoliza_SelectionChanged(sender As Object, e As EventArgs) Handles grdPoliza.SelectionChanged
        If boEnProceso Then Exit Sub
        If boPendiente Then subCargarDatos(False)
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub

        Dim iRow As Integer = grdPoliza.CurrentCell.RowIndex
        Dim IdPol As Long = grdPoliza.Rows(iRow).Cells(colIdMovPol.Name).Value
        If IdPol = IdPolMovAct Then Exit Sub
        IdPolMovAct = IdPol

        subCargarComplemento()
    End Sub
    ''' <summary>
    ''' Opens frmPol_Cons as an MDI child of frmAP_Menu, or activates it if it is already open, and
    ''' then selects the double-clicked póliza there. Rows with IdPoliza 0 or lower are ignored.
    ''' </summary>
    Private Sub grdXML_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdXML.CellDoubleClick
        If grdXML.CurrentCell Is Nothing Then Exit Sub
        If grdXML.Rows.Count <= 0 Then Exit Sub
        Dim idPoliza As Long = grdXML.Rows(grdXML.CurrentRow.Index).Cells("IdPoliza").Value
        If idPoliza <= 0 Then Exit Sub

        If System.Windows.Forms.Application.OpenForms().OfType(Of Form).Contains(frmPol_Cons) Then
            frmPol_Cons.Select()
        Else
            frmPol_Cons.MdiParent = frmAP_Menu
            frmPol_Cons.Show()
        End If
        frmPol_Cons.subSelecciona(idPoliza)
    End Sub
    ''' <summary>
    ''' A pending reload also runs when the grid itself gets focus.
    ''' </summary>
    Private Sub grdXML_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdXML.GotFocus
        If boPendiente Then subCargarDatos(False)
    End Sub
    ''' <summary>
    ''' Every change of the current row refreshes the navigation buttons and, when the póliza
    ''' changed, its movements.
    ''' </summary>
    Private Sub grdXML_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdXML.SelectionChanged
        If boEnProceso Then Exit Sub
        If boPendiente Then subCargarDatos(False)

        subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Finds the label by the same name rule as the combos. pfcTx_Foco also receives the text box
    ''' itself here.
    ''' </summary>
    Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txNumOrden.GotFocus, txNumTramite.GotFocus, txTotCtas.GotFocus, txEM_RFC.GotFocus
        If boPendiente Then subCargarDatos(False)

        Dim tx As TextBox = sender
        Dim sLb = "lb" & Mid(tx.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then
            sLb = Mid(sLb, 1, sLb.Length - 1)
        End If
        Dim lb As Label = tx.Parent.Controls(sLb)
        pfcTx_Foco(lb, "Az2", True, tx, False, Nothing, 0, 0)
    End Sub
    Private Sub tx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txNumOrden.KeyDown, txNumTramite.KeyDown, txTotCtas.KeyDown, txEM_RFC.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso (e.Modifiers = Keys.Shift)
            If ActiveControl.GetType Is GetType(TextBox) Then
                Dim ctrl As Control = DirectCast(ActiveControl, TextBox)
                Me.SelectNextControl(ctrl, Not boShift, True, True, True)
            End If
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    ''' <summary>
    ''' Filters typed characters. txNumTramite accepts only digits, and txNumOrden accepts digits,
    ''' "/" and uppercase letters, so lowercase letters are refused.
    ''' </summary>
    Private Sub tx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txNumOrden.KeyPress, txNumTramite.KeyPress
        Dim tx As TextBox = sender
        Dim sCaracteres As String = "0123456789"
        If tx.Name = txNumOrden.Name Then
            sCaracteres &= "/"
            sCaracteres &= "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        End If
        ' Backspace (8), Enter (13), Ctrl+C (3), Ctrl+V (22) and Ctrl+X (24) are always let
        ' through. Pasted text is not filtered here; cmdXML_Click checks the order number again
        ' position by position.
        If e.KeyChar <> Chr(8) And e.KeyChar <> Convert.ToChar(13) And
                e.KeyChar <> Convert.ToChar(3) And
                e.KeyChar <> Convert.ToChar(22) And
                e.KeyChar <> Convert.ToChar(24) Then
            If sCaracteres.IndexOf(e.KeyChar) = -1 Then
                Beep()
                Dim sMsg As String = ""
                If tx.Name = txNumOrden.Name Then
                    sMsg = vbCrLf & "Formato del Número de Orden: [A-Z]{3}[0-6][0-9][0-9]{5}(/)[0-9]{2}"
                ElseIf tx.Name = txNumTramite.Name Then
                    sMsg = vbCrLf & "Formato del Número de trámite: [0-9]{10}"
                End If
                MsgBox("El caracter: """ & e.KeyChar & """ no es válido para el campo actual" & sMsg, MsgBoxStyle.Information, Me.Text)
                ' Handled = True drops the rejected character after the beep and the message.
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub tx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txNumOrden.LostFocus, txNumTramite.LostFocus, txTotCtas.LostFocus, txEM_RFC.LostFocus
        Dim tx As TextBox = sender
        Dim sLb = "lb" & Mid(tx.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then
            sLb = Mid(sLb, 1, sLb.Length - 1)
        End If
        Dim lb As Label = tx.Parent.Controls(sLb)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Loads the pólizas of iPeriodo into grdXML and returns True on failure. With boInicio True it
    ''' first sets the period limits, request type, display options, RFC and panel state. A False
    ''' call only reloads the grid.
    ''' </summary>
    Private Function subCargarDatos(ByVal boInicio As Boolean) As Boolean
        On Error GoTo Err_Carga

        ' Clearing the pending flag first means a reload requested through subActualiza runs only
        ' once.
        boPendiente = False
        boEnProceso = True

        If boInicio Then
            pfrPol_VerifNumUnIdenPol()

            'Determinar si esta activo el timbrado de las Pólizas para la exportación a XML al SAT
            chkTimbradoCont.Checked = modDef.AP_TimbradoContabilidad
            chkTimbradoCont.Visible = modDef.AP_TimbradoContabilidad

            Dim Ejercicio As Integer = modDef.AP_Ejercicio
            ' The picker is limited to 1 January through 31 December of AP_Ejercicio. The starting
            ' month comes from AP_Ejercicio_Periodo after pfrEM_Periodo, and the start date is
            ' clamped into that range.
            dtPeriodo.MinDate = DateSerial(Ejercicio, 1, 1)
            dtPeriodo.MaxDate = DateSerial(Ejercicio, 12, 31)
            pfrEM_Periodo()
            iPeriodo = modDef.AP_Ejercicio_Periodo
            Dim valor As DateTime = DateSerial(Ejercicio, modDef.AP_Ejercicio_Periodo, 1)
            If valor < dtPeriodo.MinDate Then valor = dtPeriodo.MinDate
            If valor > dtPeriodo.MaxDate Then valor = dtPeriodo.MaxDate
            dtPeriodo.Value = valor

            ' Only one of the order and trámite fields is visible at a time (see
            ' subVerificarEstado), so both are placed in the same spot.
            lbNumTramite.Top = lbNumOrden.Top
            txNumTramite.Top = txNumOrden.Top

            Dim Lista(3) As ComboListStr
            Lista(0) = New ComboListStr("AF", "Acto de Fiscalización")
            Lista(1) = New ComboListStr("FC", "Fiscalización Compulsa")
            Lista(2) = New ComboListStr("DE", "Devolución")
            Lista(3) = New ComboListStr("CO", "Compensación ")
            cbTipoSol.DataSource = Lista
            cbTipoSol.DisplayMember = "name"
            cbTipoSol.ValueMember = "id"
            ' The saved request type is read from the Pol_XML_TS setting, with AF used when it is
            ' empty. A lookup result of -1 falls back to entry 0.
            Dim Val As String = pfrEM_Config("Pol_XML_TS")
            If Val = "" Then Val = "AF" 'Por omisión es Acto de Fiscalización
            Dim Idx As String = Array.IndexOf(Lista, Val)
            If Idx = -1 Then Idx = 0
            cbTipoSol.SelectedIndex = Idx

            iMostrar = 0
            ' boEnProceso is True here, so setting the index does not start another reload through
            ' cb_SelectedIndexChanged.
            cbMostrar.SelectedIndex = iMostrar

            boMostrarMovimientos = False
            panPol_Grd.Visible = False
            cmdMovPoliza.Text = "Ver Movimientos"

            boMostrarCompl = False
            panCompl.Visible = False
            cmdCompl.Text = "Ver Complementos"

            ' The export RFC starts as the company's RFC field, and the user can still edit it.
            Val = pfrEM_Campo("RFC")
            txEM_RFC.Text = Val
        End If

        boEnProceso = True
        Dim ds As New Data.DataSet
        ' The filter takes the pólizas of the month whose FechaRegistro is later than 1 January
        ' 1900, written as a # date literal.
        Dim filtro As String = "Poliza.Periodo = " & iPeriodo & " AND Poliza.FechaRegistro > #1/1/1900#"
        ' A failed query returns True at once, leaving the grid as it was.
        If pfrPol_XML_DataSet(ds, filtro) Then Return True

        'Determinación del tipo de dato para las columnas
        Me.grdXML.DataSource = ds.Tables("Poliza")
        Me.grdXML.DefaultCellStyle.NullValue = "-"
        Me.grdXML.AllowUserToAddRows = False
        Me.grdXML.AllowUserToDeleteRows = False
        Me.grdXML.AllowUserToOrderColumns = True
        Me.grdXML.ReadOnly = False
        Me.grdXML.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.grdXML.MultiSelect = False
        Me.grdXML.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        Me.grdXML.AllowUserToResizeColumns = True
        Me.grdXML.AllowUserToResizeRows = False

        Me.grdXML.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        Me.grdXML.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.grdXML.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Me.grdXML.RowsDefaultCellStyle.BackColor = Color.LightCyan
        Me.grdXML.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

        ' Configures each known column by name. Columns not listed keep their defaults. IdPoliza
        ' and TipoPoliza stay in the data but are hidden.
        For i As Integer = 0 To Me.grdXML.ColumnCount - 1
            Select Case Me.grdXML.Columns(i).Name
                Case "IdPoliza", "TipoPoliza"
                    Me.grdXML.Columns(i).Visible = False

                Case "Exportar"
                    Me.grdXML.Columns(i).Width = 70
                    Me.grdXML.Columns(i).HeaderText = "Exportar"

                Case "Tipo"
                    Me.grdXML.Columns(i).Width = 100
                    Me.grdXML.Columns(i).HeaderText = "Tipo de Póliza"
                    Me.grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "NumPoliza"
                    Me.grdXML.Columns(i).Width = 85
                    Me.grdXML.Columns(i).HeaderText = "Número de Póliza"
                    Me.grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "NumUnIdenPol"
                    Me.grdXML.Columns(i).Width = 110
                    Me.grdXML.Columns(i).HeaderText = "Número único de Identificación la Póliza"
                    Me.grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "FechaPoliza"
                    Me.grdXML.Columns(i).Width = 100
                    Me.grdXML.Columns(i).HeaderText = "Fecha"
                    Me.grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Me.grdXML.Columns(i).DefaultCellStyle.Format = "dd-MMM-yyyy"

                Case "Concepto"
                    Me.grdXML.Columns(i).Width = 290
                    Me.grdXML.Columns(i).HeaderText = "Concepto"
                    Me.grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                Case "Movimientos"
                    Me.grdXML.Columns(i).Width = 75
                    Me.grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                Case "Debe", "Haber"
                    Me.grdXML.Columns(i).Width = 95
                    Me.grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Me.grdXML.Columns(i).DefaultCellStyle.Format = "#,##0.00"

            End Select
            ' Only the Exportar column can be edited, so ticking rows is the only change the user
            ' can make in grdXML.
            Me.grdXML.Columns(i).ReadOnly = Me.grdXML.Columns(i).Name <> "Exportar"
        Next

        ' Resetting the ids makes subVerificarEstado see a changed póliza, so the movements of the
        ' first row are reloaded.
        IdPolizaAct = 0
        IdPolGrdAct = 0
        IdPolMovAct = 0
        Me.grdXML.Select()

        Me.grdPoliza.Rows.Clear()
        Me.grdCompl.Rows.Clear()
        ' The CFDI check is repeated on every load, so cmdXML_Click always sees the state of the
        ' period currently shown.
        boDatosCFDIsOK = pfrPol_VerifCFDIs_Asig(iPeriodo, "")
        subVerificarEstado()

        boEnProceso = False
        Return False

' The error handler reports the error and returns True, which frm_Load treats as a reason to close
' the form.
Err_Carga:
        MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        boEnProceso = False : subCargarDatos = True
        Exit Function
        Resume
    End Function
    ''' <summary>
    ''' Syncs the current póliza, the visibility of the request-type fields and the navigation
    ''' buttons, and loads the movements when the póliza changed. Runtime errors, such as when
    ''' grdXML has no current row, are skipped line by line.
    ''' </summary>
    Private Sub subVerificarEstado()
        On Error Resume Next

        Dim iRow As Integer = grdXML.CurrentRow.Index
        Dim iMax As Integer = grdXML.Rows.Count
        If iRow >= 0 Then
            IdPolizaAct = grdXML.Rows(iRow).Cells("IdPoliza").Value
        Else
            IdPolizaAct = 0
        End If

        ' An unset request type (index -1) is forced to the first entry, AF.
        If cbTipoSol.SelectedIndex <= 0 Then cbTipoSol.SelectedIndex = 0
        Dim sTipoSol As Object = Me.cbTipoSol.SelectedValue
        ' AF and FC show the order number, while DE and CO show the trámite number.
        lbNumOrden.Visible = sTipoSol = "AF" Or sTipoSol = "FC"
        txNumOrden.Visible = sTipoSol = "AF" Or sTipoSol = "FC"
        lbNumTramite.Visible = sTipoSol = "DE" Or sTipoSol = "CO"
        txNumTramite.Visible = sTipoSol = "DE" Or sTipoSol = "CO"

        'Verificar si se mueve de Póliza
        If IdPolGrdAct <> IdPolizaAct Then
            cmdMov_Primero.Enabled = iRow > 0
            cmdMov_Anterior.Enabled = iRow > 0
            cmdMov_Siguiente.Enabled = iRow < iMax - 1
            cmdMov_Ultimo.Enabled = iRow < iMax - 1

            Dim sPol As Object = grdXML.Rows(iRow).Cells("NumUnIdenPol").Value
            ' A zero IdPoliza loads no movements.
            If IdPolizaAct > 0 Then subCargarMovimientos(sPol)
        End If
    End Sub
    ''' <summary>
    ''' Copies the movements of IdPolizaAct into grdPoliza row by row, then loads the complements of
    ''' the current movement. Returns True on failure.
    ''' </summary>
    Private Function subCargarMovimientos(ByVal sPoliza As String) As Boolean
        Dim sCondic As String = "IdPoliza = " & IdPolizaAct

        Dim oDa As New OleDb.OleDbDataAdapter
        Dim oDs As New DataSet
        If pfrPolMovCC_DataSet2(oDa, oDs, sCondic) Then Return True

        grdPoliza.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdPoliza.MultiSelect = False
        grdPoliza.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdPoliza.AllowUserToResizeColumns = True
        grdPoliza.AllowUserToResizeRows = False
        grdPoliza.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdPoliza.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdPoliza.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdPoliza.ReadOnly = True

        Dim lRow As Integer = 0
        grdPoliza.AllowUserToAddRows = False
        grdPoliza.Rows.Clear()
        For Each dr As Object In oDs.Tables("Poliza_Movimiento").Rows
            grdPoliza.Rows.Add()
            lRow = grdPoliza.Rows.Count - 1

            grdPoliza.Rows(lRow).Cells(colIdMovPol.Name).Value = dr("IdMovPoliza")
            grdPoliza.Rows(lRow).Cells(colNumCuenta.Name).Value = dr("NumCta")
            grdPoliza.Rows(lRow).Cells(colNomCuenta.Name).Value = dr("NomCta")
            grdPoliza.Rows(lRow).Cells(colConcepto.Name).Value = dr("Concepto")
            ' A zero Debe or Haber is shown blank, so each row displays only the side it affects.
            If dr("Debe") <> 0 Then
                grdPoliza.Rows(lRow).Cells(colDebe.Name).Value = dr("Debe")
            Else
                grdPoliza.Rows(lRow).Cells(colDebe.Name).Value = ""
            End If
            If dr("Haber") <> 0 Then
                grdPoliza.Rows(lRow).Cells(colHaber.Name).Value = dr("Haber")
            Else
                grdPoliza.Rows(lRow).Cells(colHaber.Name).Value = ""
            End If
        Next
        lbMovimientos.Text = "Movimientos de la Póliza " & sPoliza
        oDs.Dispose() : oDs = Nothing

        ' IdPolGrdAct is set only after a successful load, so a failed load is retried on the next
        ' row change.
        IdPolGrdAct = IdPolizaAct
        ' With no movements there is no current cell, so the complements grid is cleared and only
        ' its caption is updated.
        If grdPoliza.CurrentCell Is Nothing Then
            IdPolMovAct = 0
            grdCompl.Rows.Clear()
            lbCompl.Text = "Complementos de la Póliza " & sPoliza
            Return False
        End If
        lRow = grdPoliza.CurrentCell.RowIndex
        IdPolMovAct = grdPoliza.Rows(lRow).Cells(colIdMovPol.Name).Value

        Return subCargarComplemento()
    End Function
    ''' <summary>
    ''' Fills grdCompl with the complements of IdPolMovAct, using the type and number of the current
    ''' grdXML row. ING pólizas show an empty grid. Returns True when pfrPol_XML_Compl fails.
    ''' </summary>
    Private Function subCargarComplemento() As Boolean
        Dim lRow As Integer = grdXML.CurrentRow.Index
        Dim sTipoPoliza As String = grdXML.Rows(lRow).Cells("TipoPoliza").Value
        Dim sNumPoliza As String = grdXML.Rows(lRow).Cells("NumUnIdenPol").Value

        grdCompl.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdCompl.MultiSelect = False
        grdCompl.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdCompl.AllowUserToResizeColumns = True
        grdCompl.AllowUserToResizeRows = False
        grdCompl.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdCompl.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdCompl.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdCompl.ReadOnly = True
        grdCompl.Columns(colComplFecha.Index).DefaultCellStyle.Format = "dd/MMM/yyyy"

        grdCompl.AllowUserToAddRows = False
        grdCompl.Rows.Clear()
        If sTipoPoliza <> "ING" Then
            Dim Compl(0) As Pol_XML_Compl
            Dim iTotCompl As Long = 0
            If pfrPol_XML_Compl(Compl, IdPolizaAct, IdPolMovAct, iTotCompl) Then
                Return True
            Else
                ' Compl holds iTotCompl entries. A total of 0 leaves the grid empty.
                For lRow = 0 To iTotCompl - 1
                    grdCompl.Rows.Add()
                    grdCompl.Rows(lRow).Cells(colIdCompl.Name).Value = Compl(lRow).IdCompl
                    grdCompl.Rows(lRow).Cells(colTipoCompl.Name).Value = Compl(lRow).TipoCompl
                    grdCompl.Rows(lRow).Cells(colComplSerie.Name).Value = Compl(lRow).ColSerie
                    grdCompl.Rows(lRow).Cells(colNomTipoCompl.Name).Value = Compl(lRow).TipoComplTxt

                    grdCompl.Rows(lRow).Cells(colComplNumDoc.Name).Value = Compl(lRow).NumDoc
                    grdCompl.Rows(lRow).Cells(colComplRFC.Name).Value = Compl(lRow).RFC
                    grdCompl.Rows(lRow).Cells(colComplBenif.Name).Value = Compl(lRow).Nombre
                    grdCompl.Rows(lRow).Cells(colComplFecha.Name).Value = Compl(lRow).Fecha
                    grdCompl.Rows(lRow).Cells(colComplMonto.Name).Value = Compl(lRow).Monto
                    grdCompl.Rows(lRow).Cells(colComplMoneda.Name).Value = Compl(lRow).Moneda
                    grdCompl.Rows(lRow).Cells(colComplTipCamb.Name).Value = Compl(lRow).TipoCmbio
                    grdCompl.Rows(lRow).Cells(colBanEmisNal.Name).Value = Compl(lRow).BanEmisNal
                    grdCompl.Rows(lRow).Cells(colBanEmisExt.Name).Value = Compl(lRow).BanEmisExt
                    grdCompl.Rows(lRow).Cells(colCtaOri.Name).Value = Compl(lRow).CtaOri
                    grdCompl.Rows(lRow).Cells(colBancoDestNal.Name).Value = Compl(lRow).BancoDestNal
                    grdCompl.Rows(lRow).Cells(colBancoDestExt.Name).Value = Compl(lRow).BancoDestExt
                    grdCompl.Rows(lRow).Cells(colCtaDest.Name).Value = Compl(lRow).CtaDest
                Next
            End If
        End If
        lbCompl.Text = "Complementos de la Póliza " & sNumPoliza

        Return False
    End Function
    ''' <summary>
    ''' Called from outside this form to request a refresh. It only sets boPendiente, and the reload
    ''' runs on this form's next focus or selection event.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub
End Class

' Handles the events of the chart-of-accounts form: moving between account records, creating,
' editing and deleting them, and validating their fields. subCtrIni loads the lookup tables and
' binds the combo boxes, then shows the current account (IdCtaAct, found by the row index iReg)
' through subCargarDatos. The handlers share the mode in iEstado, which decides whether a change
' is kept or reverted. They also share boEnProceso, which is raised around changes the code makes
' itself so the events those changes fire return at once. Focus events reload data when boRecargar
' or boPendiente is set, and closing with unsaved edits asks the user first.
Imports System.Drawing.Printing
Imports Newtonsoft.Json
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports PdfSharp.Pdf
Imports PdfSharp
Imports ACEcalCore.Funciones

Imports Newtonsoft.Json.Linq
Imports ACEcalCore

Partial Public Class frmCC_Consulta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps focus on the report-handling combo when subVerificarCC_ManejoReportes returns an empty
    ''' string, so the user cannot leave it until it yields a value.
    ''' </summary>
    Private Sub cbCC_ManejoReportes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cbCC_ManejoReportes.Validating
        Dim wsReporte As String = subVerificarCC_ManejoReportes()

        If wsReporte = "" Then e.Cancel = True
    End Sub

    Private Sub cbCC_SubCta1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCC_SubCta1.SelectedIndexChanged, cbCC_SubCta2.SelectedIndexChanged
        ' Returns while another handler is changing controls, and also in any mode below
        ' Modificar, so loading a record does not trigger level checks.
        If boEnProceso Or iEstado < Estado.Modificar Then Exit Sub

        boEnProceso = True

        ' Index 0 is where subCtrIni inserts the "--- Cuenta de mayor ---" row (IdCta 0), so
        ' choosing it skips the level check. Both sub-account combos share this handler because
        ' they are bound to the same table.
        If sender.selectedindex <> 0 Then subVerificaNivel()
        If boCC_ManejoCodAgrup Then subPonerCodAgrup_SubCta("", True)

        boEnProceso = False
    End Sub

    Private Sub cbISR_Determina_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbISR_Determina.SelectedIndexChanged
        ' Acts only while modifying. Setting SelectedValue below fires this event again, and the
        ' boEnProceso guard stops that nested call.
        If boEnProceso Or iEstado <> Estado.Modificar Then Exit Sub

        Dim cbo As ComboBox = DirectCast(sender, ComboBox)
        If cbo.Items.Count < 0 Then Exit Sub

        ' Index 0 is skipped, so only a real selection is checked against the account type.
        If cbo.SelectedIndex > 0 Then
            boEnProceso = True

            Dim wiValor As Integer = CInt(cbo.SelectedValue)
            ' Each account type accepts one band of codes: Ingresos 10–12, Gastos 20–22, Costos
            ' 30–32. Any other type always marks the choice as not matching (-1).
            Select Case cbCC_TipoCta.Text
                Case "Ingresos"
                    If wiValor <> 10 And wiValor <> 11 And wiValor <> 12 Then wiValor = -1
                Case "Gastos"
                    If wiValor <> 20 And wiValor <> 21 And wiValor <> 22 Then wiValor = -1
                Case "Costos"
                    If wiValor <> 30 And wiValor <> 31 And wiValor <> 32 Then wiValor = -1
                Case Else
                    wiValor = -1
            End Select

            If wiValor = -1 Then
                Dim wsMensaje As String = "El concepto de la determinación para el cálculo del ISR seleccionada no corresponde con un tipo de cuenta de """ & cbCC_TipoCta.Text & """" & vbNewLine & "¿ Desea mantener este tipo de concepto de Determinación del ISR ?"
                ' The default button is No, so pressing Enter replaces the choice. Only an
                ' explicit Yes keeps a code that does not match the account type.
                If MsgBox(wsMensaje, vbYesNo Or vbCritical Or vbDefaultButton2, Me.Text) <> vbYes Then
                    Dim wsCASAT As String = cbCC_CASAT1.SelectedValue
                    ' The replacement comes from the first three characters of the SAT grouping
                    ' code. For example, a Gastos account with code "503.10" gets 21, "601.83"
                    ' gets 22, and any other code gets 20.
                    Dim wsDest As String = Mid(wsCASAT, 1, 3)
                    Select Case cbCC_TipoCta.Text
                        Case "Ingresos"
                            If wsDest = "402" Then
                                cbo.SelectedValue = 11
                            Else
                                cbo.SelectedValue = 10
                            End If
                        Case "Gastos"
                            If wsDest = "503" Then
                                cbo.SelectedValue = 21
                            ElseIf wsCASAT = "601.83" Or wsCASAT = "602.83" Or wsCASAT = "603.81" Or wsCASAT = "604.81" Then
                                cbo.SelectedValue = 22
                            Else
                                cbo.SelectedValue = 20
                            End If
                        Case "Costos"
                            If wsDest = "503" Then
                                cbo.SelectedValue = 31
                            ElseIf wsCASAT = "601.83" Or wsCASAT = "602.83" Or wsCASAT = "603.81" Or wsCASAT = "604.81" Then
                                cbo.SelectedValue = 32
                            Else
                                cbo.SelectedValue = 30
                            End If
                        Case Else
                            cbo.SelectedIndex = 0
                    End Select
                End If
            End If
            ' Lowered only inside the branch that raised it; the index-0 path never sets it.
            boEnProceso = False
        Else
        End If
    End Sub

    Private Sub chkCC_Coprop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCC_Coprop.CheckedChanged
        ' Applies only to customer accounts, and only when co-ownership is enabled.
        If boEnProceso Or Not boCoPropiedad Or Not boCL Then Exit Sub

        ' In query mode the check box cannot really change: it is put back to match the
        ' percentage, where "100 %" means unchecked and any other value means checked.
        If iEstado = Estado.Consulta Then
            boEnProceso = True
            If txPorcCoprop.Text = "100 %" Then
                chkCC_Coprop.Checked = False
            Else
                chkCC_Coprop.Checked = True
            End If
            boEnProceso = False
        Else
            ' In edit mode, unchecking resets the share to "100 %", and checking moves focus to
            ' the percentage so it can be typed.
            If Not chkCC_Coprop.Checked Then txPorcCoprop.Text = "100 %"
            subVerificarEstado()
            If chkCC_Coprop.Checked Then txPorcCoprop.Focus()
        End If
    End Sub

    Private Sub chkCC_CtaEspecial_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCC_CtaEspecial.CheckedChanged, chkCC_CtaEspecial_Prov.CheckedChanged
        If boEnProceso Then Exit Sub

        ' While editing, the supplier flag boPV follows the supplier check box. subVerificarEstado
        ' and subResize then run after the flag is updated.
        If iEstado > Estado.Consulta And sender.NAME = "chkCC_CtaEspecial_Prov" Then boPV = chkCC_CtaEspecial_Prov.Checked

        subVerificarEstado()
        subResize()
    End Sub

    Private Sub chkCC_EsCombustible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCC_EsCombustible.CheckedChanged
        If boEnProceso Or Not boPV Then Exit Sub

        ' In query mode the box is forced back to the stored boEsCombustible value, so it cannot
        ' be changed outside edit mode.
        If iEstado = Estado.Consulta Then
            boEnProceso = True
            chkCC_EsCombustible.Checked = boEsCombustible
            boEnProceso = False
        End If
    End Sub

    Private Sub cmdGuardar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGuardar.Click
        subGuardarDatos()
    End Sub

    Private Sub cmdDeshacer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDeshacer.Click
        ' Undoing a new record closes the form in two cases: the catalog has no accounts, or the
        ' form was opened only to add one account (boAltaCuenta). Otherwise it falls back to the
        ' last row's IdCta before reloading.
        If iEstado = Estado.Nuevo Then
            If cbCC_Num.Items.Count < 1 Or boAltaCuenta Then
                iEstado = Estado.Consulta
                Me.Close()
                Exit Sub
            Else
                IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Count - 1)("IdCta")
            End If
        End If
        iEstado = Estado.Consulta

        ' Reloading in query mode drops whatever was typed on screen.
        subCargarDatos()
        boEnProceso = False
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        ' Deletion is allowed only in query mode, never while editing.
        If iEstado > Estado.Consulta Then Exit Sub

        subEliminarRegistro()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        ' An IdCtaAct of 0 or less means no real account is loaded; 0 is the id of the placeholder
        ' row.
        If IdCtaAct <= 0 Then Exit Sub

        iEstado = Estado.Modificar
        subVerificarEstado()
    End Sub

    Private Sub cmdMov_Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Anterior.Click
        ' iReg is a row index into Catalogo_Cuentas. The move buttons work only in query mode so
        ' an unsaved edit is not overwritten.
        If iReg <= 0 Or iEstado <> Estado.Consulta Then Exit Sub

        iReg -= 1

        IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Item(iReg)("IdCta")
        subCargarDatos()
    End Sub

    Private Sub cmdMov_Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Primero.Click
        If iReg <= 0 Or iEstado <> Estado.Consulta Then Exit Sub

        iReg = 0

        IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Item(iReg)("IdCta")
        subCargarDatos()
    End Sub

    Private Sub cmdMov_Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Siguiente.Click
        ' Stops at the last row (Count - 1) so the next lookup stays inside the table.
        If iReg >= dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Count - 1 Or iEstado <> Estado.Consulta Then Exit Sub

        iReg += 1

        IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Item(iReg)("IdCta")
        subCargarDatos()
    End Sub

    Private Sub cmdMov_Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Ultimo.Click
        If iReg >= dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Count Or iEstado <> Estado.Consulta Then Exit Sub

        ' Uses the item count of cbCC_Num as the index of the last row.
        iReg = cbCC_Num.Items.Count - 1

        IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Item(iReg)("IdCta")
        subCargarDatos()
    End Sub

    Private Sub cmdNiveles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNiveles.Click
        If boEnProceso Then Exit Sub

        ' Toggles the level tree. Setting Height below raises Resize, which already calls
        ' subResize, so subResize is called directly only when the height does not change.
        boNiveles = Not boNiveles
        panNiveles.Visible = boNiveles
        tvNiveles.Visible = boNiveles

        If boNiveles Then
            If Me.Height < 600 Then
                Me.Height = 600
            Else
                subResize()
            End If
            ' Tree nodes are searched by number, two spaces, then name; tvNiveles_DoubleClick
            ' relies on the same format.
            Dim wsBuscar As String = (txCC_Num.Text & "  " & txCC_Nom.Text)
            subBuscarNivel(wsBuscar)
        Else
            ' Hiding the tree shrinks the form back to the account panel plus a 35-pixel margin.
            Me.Width = panCC.Width + 35
        End If
    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        If iEstado <> Estado.Consulta Then Exit Sub

        subNuevoRegistro(False)
    End Sub

    Private Sub cmdNuevo2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo2.Click
        ' Same as cmdNuevo except that it passes True to subNuevoRegistro.
        If iEstado <> Estado.Consulta Then Exit Sub

        subNuevoRegistro(True)
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub frmCC_Consulta_Close(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Any mode above Consulta counts as unsaved. Answering anything but Yes cancels the close
        ' and keeps the form open.
        If iEstado > Estado.Consulta Then
            If MsgBox("No se han guardado las modificaciones realizadas a la pantalla de Catálogo de Cuentas" & vbNewLine & "¿ Desea salir sin guardar las modificaciones realizadas ?", vbYesNo Or vbQuestion, Me.Text) <> vbYes Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Unchecks the menu entry that frmAP_Menu shows while this form is open.
        frmAP_Menu.tsmi_CC_Cons.Checked = False
    End Sub

    Private Sub frm_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' A pending reload runs only in query mode, so an edit in progress is never lost.
        ' boRecargar rebuilds everything through subCtrIni; boPendiente reloads only the current
        ' record.
        If boRecargar And iEstado = Estado.Consulta Then
            subCtrIni()
        ElseIf boPendiente And iEstado = Estado.Consulta Then
            subCargarDatos()
        End If
    End Sub

    Private Sub frmCC_Consulta_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        iEstado = Estado.Consulta
        boNiveles = False

        ' subCtrIni returns True on failure. iEstado -1 marks the form so the VisibleChanged
        ' handler closes it.
        If subCtrIni() Then
            iEstado = -1
            Exit Sub
        Else
            frmAP_Menu.tsmi_CC_Cons.Checked = True
        End If

        ' Calls the resize handler once so the panels are laid out before the first paint.
        frmCC_Consulta_Resize(sender, e)
    End Sub

    Private Sub frmCC_Consulta_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        subResize()
    End Sub

    Private Sub frmCC_Consulta_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If iEstado = -1 Then Me.Close()
    End Sub

    Private Sub lbCC_Num_DoubleClick(sender As Object, e As EventArgs) Handles lbCC_Num.DoubleClick
        ' Double-clicking the number label shows the hidden internal-id field. It is placed 30
        ' pixels right of the format label, with its text box 5 pixels after its own label.
        lbCC_Num.Tag = "ID-Visible"

        lbCC_ID.Left = lbCC_Formato.Left + lbCC_Formato.Width + 30
        txCC_ID.Left = lbCC_ID.Left + lbCC_ID.Width + 5
        lbCC_ID.Visible = True
        txCC_ID.Visible = True
    End Sub

    Private Sub tvNiveles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvNiveles.DoubleClick
        If iEstado <> Estado.Consulta Then Exit Sub
        If tvNiveles.SelectedNode Is Nothing Then Exit Sub

        Dim wsNum As String = tvNiveles.SelectedNode.Text
        If wsNum = "" Then Exit Sub

        ' A node's text is the account number, a space, then the name, so the number ends at the
        ' first space. For example, "1101-01  Caja" gives "1101-01". Text with no space is
        ' ignored.
        Dim wl As Long = InStr(wsNum, " ", CompareMethod.Text)
        If wl = 0 Then Exit Sub

        wsNum = Mid(wsNum, 1, wl - 1)
        ' Single quotes are doubled so the number cannot break the DataTable.Select filter.
        Dim wrDatos() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("NumCta = '" & wsNum.Replace("'", "''") & "'")

        If Not wrDatos Is Nothing AndAlso wrDatos.Length > 0 Then
            wl = wrDatos(0)("IdCta")
        Else
            wl = 0
        End If

        ' A number with no matching row leaves wl at 0, and the current account is not changed.
        If wl = 0 Then Exit Sub

        IdCtaAct = wl
        wrDatos = Nothing

        subCargarDatos()
    End Sub

    Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txCC_SubCta1.GotFocus, txCC_SubCta2.GotFocus, txCC_CASAT1.GotFocus, txCC_Alta.GotFocus, txCC_AD.GotFocus, txCC_ID.GotFocus, txCC_Nivel.GotFocus, txCC_Nom.GotFocus, txCC_Num.GotFocus, txCC_TipoCta.GotFocus, txCC_CASAT2.GotFocus, txCC_ManejoReportes.GotFocus, txRFC.GotFocus, txBAN_Datos1.GotFocus, txBAN_Datos2.GotFocus, txBAN_Datos3.GotFocus, txBAN_NumCta.GotFocus, txCtaAsoc1.GotFocus, txCtaAsoc2.GotFocus, txPorcCoprop.GotFocus
        ' Same reload rule as frm_GotFocus, since focus may land straight on a text box.
        If boRecargar And iEstado = Estado.Consulta Then
            subCtrIni()
        ElseIf boPendiente And iEstado = Estado.Consulta Then
            subCargarDatos()
        End If

        Dim tx As TextBox = DirectCast(sender, TextBox)
        ' The caption label's name comes from the text box name by swapping the "tx" prefix for
        ' "lb" and dropping a trailing 1 or 2. For example, txCC_SubCta1 becomes lbCC_SubCta and
        ' txBAN_Datos3 becomes lbBAN_Datos3. Paired boxes therefore share one label.
        Dim wsLabel As String = "lb" + Mid(tx.Name, 3)
        If Mid(wsLabel, wsLabel.Length) = "1" Or Mid(wsLabel, wsLabel.Length) = "2" Then wsLabel = Mid(wsLabel, 1, wsLabel.Length - 1)

        Dim lb As Label = DirectCast(tx.Parent.Controls(wsLabel), Label)
        pfcTx_Foco(lb, "Az2", True, tx, False, Nothing, 0, 0)

        ' In query mode the number and name combos are pulled back to the loaded account, under
        ' boEnProceso, so their change handlers do not start a reload.
        If iEstado = Estado.Consulta Then
            If cbCC_Nom.SelectedValue <> IdCtaAct Or cbCC_Num.SelectedValue <> IdCtaAct Then
                boEnProceso = True

                cbCC_Nom.SelectedValue = IdCtaAct
                cbCC_Num.SelectedValue = IdCtaAct

                boEnProceso = False
            End If
        End If
    End Sub

    Private Sub tx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txCC_SubCta1.KeyDown, txCC_SubCta2.KeyDown, txCC_CASAT1.KeyDown, txCC_Alta.KeyDown, txCC_AD.KeyDown, txCC_ID.KeyDown, txCC_Nivel.KeyDown, txCC_Nom.KeyDown, txCC_Num.KeyDown, txCC_TipoCta.KeyDown, txCC_CASAT2.KeyDown, txCC_ManejoReportes.KeyDown, txRFC.KeyDown, txBAN_Datos1.KeyDown, txBAN_Datos2.KeyDown, txBAN_Datos3.KeyDown, txBAN_NumCta.KeyDown, txCtaAsoc1.KeyDown, txCtaAsoc2.KeyDown, txPorcCoprop.KeyDown
        ' Enter moves to the next tab stop and Shift+Enter to the previous one, wrapping around
        ' and entering nested containers.
        If e.KeyCode <> Keys.Enter Then Exit Sub

        Dim wbShift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
        Me.SelectNextControl(DirectCast(Me.ActiveControl, TextBox), Not wbShift, True, True, True)

        ' Marking the key handled and suppressing it keeps the Enter from reaching the text box
        ' after focus has moved.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub tx_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txCC_Nivel.KeyPress, txCC_Num.KeyPress
        Dim tx As TextBox = DirectCast(sender, TextBox)
        ' The level field accepts only digits. The account number also takes '-' and space, plus
        ' letters in both cases when the number format is not numeric-only (AP_CCF_Numerico).
        Dim wsKey As String = "0123456789"

        If tx.Name = "txCC_Num" Then
            wsKey += "- "
            If Not AP_CCF_Numerico Then
                wsKey += "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                wsKey += LCase("ABCDEFGHIJKLMNOPQRSTUVWXYZ")
            End If
        End If

        ' Backspace, Enter and the control characters for Ctrl+C (3), Ctrl+V (22) and Ctrl+X (24)
        ' always pass, so editing and clipboard keys keep working.
        If e.KeyChar <> Microsoft.VisualBasic.ChrW(Keys.Back) And
           e.KeyChar <> Microsoft.VisualBasic.ChrW(Keys.Return) And
           e.KeyChar <> Convert.ToChar(3) And
           e.KeyChar <> Convert.ToChar(22) And
           e.KeyChar <> Convert.ToChar(24) Then
            If wsKey.IndexOf(e.KeyChar) = -1 Then
                Beep()
                MsgBox("El caracter: " & e.KeyChar & " no es válido para el campo actual", vbInformation, Me.Text)
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub tx_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txCC_SubCta1.LostFocus, txCC_SubCta2.LostFocus, txCC_CASAT1.LostFocus, txCC_Alta.LostFocus, txCC_AD.LostFocus, txCC_ID.LostFocus, txCC_Nivel.LostFocus, txCC_Nom.LostFocus, txCC_Num.LostFocus, txCC_TipoCta.LostFocus, txCC_CASAT2.LostFocus, txCC_ManejoReportes.LostFocus, txRFC.LostFocus, txBAN_Datos1.LostFocus, txBAN_Datos2.LostFocus, txBAN_Datos3.LostFocus, txBAN_NumCta.LostFocus, txCtaAsoc1.LostFocus, txCtaAsoc2.LostFocus, txPorcCoprop.LostFocus
        Dim tx As TextBox = DirectCast(sender, TextBox)
        Dim wsLabel As String = "lb" + Mid(tx.Name, 3)
        If Mid(wsLabel, wsLabel.Length) = "1" Or Mid(wsLabel, wsLabel.Length) = "2" Then wsLabel = Mid(wsLabel, 1, wsLabel.Length - 1)

        Dim lb As Label = DirectCast(tx.Parent.Controls(wsLabel), Label)
        ' Restores the caption label that tx_GotFocus highlighted, using the same name rule.
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub txCC_Nivel_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txCC_Nivel.Validating
        If boEnProceso Or iEstado = Estado.Consulta Or Not txCC_Nivel.Enabled Then Exit Sub

        boEnProceso = True

        ' An empty level is taken as 1 before the check.
        If txCC_Nivel.Text = "" Then txCC_Nivel.Text = "1"

        Dim wlNivel As Long

        ' Non-numeric text is turned into -1 so it fails the range test. Values from 0 through 100
        ' pass; for example, "150" or "abc" cancels the validation and keeps focus on the field.
        If Not IsNumeric(txCC_Nivel.Text) Then
            wlNivel = -1
        Else
            wlNivel = txCC_Nivel.Text.ToString
        End If

        If wlNivel < 0 Or wlNivel > 100 Then
            MsgBox("El campo del Nivel de la cuenta debe ser un valor numérico mayor a 0 y menor a 100", vbCritical, Me.Text)
            e.Cancel = True
        End If

        boEnProceso = False
    End Sub

    Private Sub txRFC_Validating(ByVal sender As Object, ByVal e As ComponentModel.CancelEventArgs) Handles txRFC.Validating
        If boEnProceso Or iEstado = Estado.Consulta Or Not txRFC.Enabled Then Exit Sub
        ' The RFC is checked only for customer or supplier accounts.
        If Not boCL And Not boPV Then Exit Sub

        boEnProceso = True

        If txRFC.Text <> "" Then
            ' The input is tried first with CS_RFC and then with CS_RFC_Empl; an empty result from
            ' both counts as invalid. If either returns a value, that value replaces the typed
            ' text.
            Dim wsRFC As String = CS_RFC(txRFC.Text)

            If wsRFC = "" Then
                wsRFC = CS_RFC_Empl(txRFC.Text)

                If wsRFC = "" Then
                    Dim wsMensaje As String = ("El R.F.C. está mal capturado, ¿ Desea validar este dato ?")

                    ' Answering Yes keeps the text as typed; any other answer keeps focus on the
                    ' field.
                    If MsgBox(wsMensaje, vbYesNo Or vbCritical, Me.Text) <> vbYes Then e.Cancel = True
                End If
            End If
            If wsRFC <> "" Then txRFC.Text = wsRFC
        End If

        boEnProceso = False
    End Sub

    Private Sub txCC_Num_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txCC_Num.Validating
        If boEnProceso Or iEstado = Estado.Consulta Then Exit Sub
        ' No checking is done when no account-number format is set ("0" or empty) or the field is
        ' empty.
        If AP_CC_Formato = "0" Or AP_CC_Formato = "" Or txCC_Num.Text = "" Then Exit Sub

        Dim wbUltNivel As Boolean
        Dim wbGuion As Boolean = True
        Dim wbError As Boolean = False
        Dim wsCC_Num As String

        ' pfrEMA_CCF returns the number in the configured format, or "" when it cannot. An empty
        ' result keeps focus on the field.
        wsCC_Num = pfrEMA_CCF(txCC_Num.Text, wbGuion, wbUltNivel, wbError, False)
        If wsCC_Num = "" Then
            e.Cancel = True
        Else
            boEnProceso = True
            ' The reformatted text is written back under boEnProceso, so the change does not
            ' re-enter these handlers before subVerificaNivel recomputes the level.
            If wsCC_Num <> txCC_Num.Text Then txCC_Num.Text = wsCC_Num
            subVerificaNivel()

            boEnProceso = False
        End If
    End Sub

    Private Sub txPorcCoprop_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txPorcCoprop.Validating
        If boEnProceso Or iEstado = Estado.Consulta Or Not boCoPropiedad Or Not boCL Then Exit Sub

        Dim tx As TextBox = DirectCast(sender, TextBox)

        Dim wbError As Boolean = False
        Dim wbPendiente As Boolean = False
        ' The bounds 0.0 and 1.0 and the two messages are passed to pfcTB_Num_Validar, which
        ' reports failure through wbError. boEnProceso and iEstado are passed to it as well.
        Dim vlTodo As Double = pfcTB_Num_Validar(tx,
            0.0,
            "%2E",
            True,
            1.0,
            0.00001,
            "El porcentaje Máximo de Copropiedad es 100%",
            "El porcentaje de Copropiedad debe ser mayor a cero",
            Me.Text,
            wbError,
            wbPendiente,
            boEnProceso,
            iEstado)

        boEnProceso = False
        ' Only a reported error keeps focus on the percentage field.
        If wbError Then e.Cancel = True
        If wbError Or wbPendiente Then
        End If
    End Sub

    Private Function subCtrIni() As Boolean
        ' Any runtime error jumps to ErrorSub.
        On Error GoTo ErrorSub

        ' Returns True on failure and False on success; frmCC_Consulta_Load closes the form when
        ' it gets True.
        Dim wsMsgBox As String = "Error al cargar los datos iniciales de la pantalla de Catalogo de Cuentas"

        ' boEnProceso stays raised for the whole load, so the events fired by binding data sources
        ' and setting values return at once.
        boEnProceso = True
        boRecargar = False
        boPendiente = False
        boCoPropiedad = False
        If lbActualizando.Text <> "Actualizando" Then lbActualizando.Text = "Actualizando"
        lbActualizando.Visible = True

        pfrCC_Verif_ClieProv()

        ' Each pfr…DataSet call returns True when loading fails. The function then clears the busy
        ' state and returns True without showing a message of its own.
        If pfrCC_DataSet(adapterEMA_CC, dsEMA_CC) Then subCtrIni = True : boEnProceso = False : lbActualizando.Visible = False : Exit Function

        ' Cargar los datos del catalogo de Cuentas
        If dsEMA_CC Is Nothing Then
            wsMsgBox = "No ha sido posible cargar los datos del Catalogo de Cuentas"
            GoTo ErrorSub
        End If

        lbCC_Formato.Text = "Formato : " & AP_CCF_Txt

        ' Inserts a placeholder row with IdCta 0 at index 0, so the sub-account combos offer a
        ' top-level choice. Other handlers treat index 0 and an id of 0 as no real account.
        Dim wr As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").NewRow
        wr("NumCta") = "--- Cuenta de mayor ---"
        wr("NomCta") = "--- Cuenta de mayor ---"
        wr("IdCta") = 0
        dsEMA_CC.Tables("Catalogo_Cuentas").Rows.InsertAt(wr, 0)

        cbCC_SubCta1.DisplayMember = "NumCta"
        cbCC_SubCta1.ValueMember = "IdCta"
        ' Both sub-account combos use the same table, so WinForms gives them one shared position:
        ' choosing a number also selects the matching name. The SAT, country and bank combo pairs
        ' below work the same way.
        cbCC_SubCta1.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")

        cbCC_SubCta2.DisplayMember = "NomCta"
        cbCC_SubCta2.ValueMember = "IdCta"
        cbCC_SubCta2.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")

        ' Cargar datos del Catalogo de Cuentas del SAT
        Dim dsDatosTemp1 As New DataSet
        If pfrCSAT_DataSet(dsDatosTemp1) Then subCtrIni = True : boEnProceso = False : lbActualizando.Visible = False : Exit Function

        cbCC_CASAT1.DisplayMember = "CodAgrup"
        cbCC_CASAT1.ValueMember = "CodAgrup"
        cbCC_CASAT1.DataSource = dsDatosTemp1.Tables("Cuentas_SAT")

        cbCC_CASAT2.DisplayMember = "Cuenta"
        cbCC_CASAT2.ValueMember = "CodAgrup"
        cbCC_CASAT2.DataSource = dsDatosTemp1.Tables("Cuentas_SAT")

        ' Cargar El catalogo de Cuentas especiales
        Dim dsDatosTemp2 As New DataSet
        If pfrCCEsp_DataSet(dsDatosTemp2, True) Then subCtrIni = True : boEnProceso = False : lbActualizando.Visible = False : Exit Function

        cbCC_CtaEspecial1.DisplayMember = "NomCtaEspecial"
        cbCC_CtaEspecial1.ValueMember = "IdCtaEspecial"
        cbCC_CtaEspecial1.DataSource = dsDatosTemp2.Tables("Catalogo_CtaEspeciales")

        ' The account table is requested again before the number and name combos are bound to it.
        If pfrCC_DataSet(adapterEMA_CC, dsEMA_CC) Then subCtrIni = True : boEnProceso = False : lbActualizando.Visible = False : Exit Function

        cbCC_Num.DisplayMember = "NumCta"
        cbCC_Num.ValueMember = "IdCta"
        cbCC_Num.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")

        cbCC_Nom.DisplayMember = "NomCta"
        cbCC_Nom.ValueMember = "IdCta"
        cbCC_Nom.DataSource = dsEMA_CC.Tables("Catalogo_Cuentas")

        pfrEM_ISR_Determina(cbISR_Determina)

        Dim dsPV_Tipo As New DataSet
        If pfrSAT_IVA_PV_Tipos_DataSet(dsPV_Tipo, True, True) Then subCtrIni = True : boEnProceso = False : lbActualizando.Visible = False : Exit Function
        cbPV_TipoTercero.DisplayMember = "PV_Tipo"
        cbPV_TipoTercero.ValueMember = "IdTipoProv"
        cbPV_TipoTercero.DataSource = dsPV_Tipo.Tables("SAT_IVA_PV_Tipos")
        ' The supplier operation types are first set up with "PN".
        subPV_TipoOp("PN")

        Dim dsTemp As New DataSet

        If pfrSAT_IVA_Paises_DataSet(dsTemp) Then subCtrIni = True : boEnProceso = False : lbActualizando.Visible = False : Exit Function

        cbPV_Pais1.DisplayMember = "Clave"
        cbPV_Pais1.ValueMember = "Clave"
        cbPV_Pais1.DataSource = dsTemp.Tables("SAT_IVA_Paises")

        cbPV_Pais2.DisplayMember = "Descripcion"
        cbPV_Pais2.ValueMember = "Clave"
        cbPV_Pais2.DataSource = dsTemp.Tables("SAT_IVA_Paises")

        ' The level panel is placed to the right of the account panel with the same top and
        ' height. The customer/supplier and bank panels go directly below it.
        panNiveles.Visible = boNiveles
        panNiveles.Top = panCC.Top
        panNiveles.Left = panCC.Left + panCC.Width
        panNiveles.Height = panCC.Height

        tvNiveles.Width = panNiveles.Width - tvNiveles.Left

        panCL_PV.Left = 0
        panCL_PV.Top = panCC.Top + panCC.Height

        panBAN.Left = 0
        panBAN.Top = panCC.Top + panCC.Height
        Dim dsTempBancos As New DataSet
        If pfrSAT_Bancos_DataSet(dsTempBancos, True) Then subCtrIni = True : boEnProceso = False : lbActualizando.Visible = False : Exit Function

        cbBAN_Datos1.DisplayMember = "Clave"
        cbBAN_Datos1.ValueMember = "Clave"
        cbBAN_Datos1.DataSource = dsTempBancos.Tables("SAT_Bancos")

        cbBAN_Datos2.DisplayMember = "NomCorto"
        cbBAN_Datos2.ValueMember = "Clave"
        cbBAN_Datos2.DataSource = dsTempBancos.Tables("SAT_Bancos")

        cbBAN_Datos3.DisplayMember = "Nombre"
        cbBAN_Datos3.ValueMember = "Clave"
        cbBAN_Datos3.DataSource = dsTempBancos.Tables("SAT_Bancos")

        ' boPV_Cost is True when EM_Imp_DIA is "NDia"; if not, it is True when EM_PV_Cost is
        ' "Cost".
        boPV_Cost = pfrEM_Config("EM_Imp_DIA") = "NDia"
        If Not boPV_Cost Then boPV_Cost = pfrEM_Config("EM_PV_Cost") = "Cost"

        ' Grouping codes are handled unless CC_CodAgr is "NCA"; this flag decides whether the
        ' sub-account handler calls subPonerCodAgrup_SubCta.
        boCC_ManejoCodAgrup = pfrEM_Config("CC_CodAgr") <> "NCA"

        ' Cargar los datos en la pantalla
        If gsTexto = "Balanza_Cuenta" Then
            ' When gsTexto is "Balanza_Cuenta", the form opens straight into a new record, and
            ' undoing that record closes the form. gsTexto is then cleared so the next load shows
            ' existing data.
            boAltaCuenta = True
            subNuevoRegistro(False)
        Else
            boAltaCuenta = False
            subCargarDatos()
        End If
        gsTexto = ""

        ' Cargar los Niveles de las cuentas
        subNiveles()

        If boNiveles Then
            Dim wsBuscar As String = (txCC_Num.Text & "  " & txCC_Nom.Text)
            subBuscarNivel(wsBuscar)

            subResize()
        End If

        ' Runs after the record and the tree are loaded, so subVerificarEstado sees the final
        ' data.
        subVerificarEstado()

        boEnProceso = False
        lbActualizando.Visible = False
        Exit Function

ErrorSub:
        ' A jump made with GoTo has no pending error (Err.Number is 0), so only the prepared
        ' message is shown. A runtime error adds its number and description.
        If Err.Number <> 0 Then wsMsgBox = (wsMsgBox & vbNewLine & "Error # " & Err.Number & "; " & Err.Description)

        MsgBox(wsMsgBox, vbCritical, Me.Text)

        subCtrIni = False

        ' Resume clears the pending runtime error. Both paths then reach SalidaError and return
        ' True, so every failure still makes the form close.
        If Err.Number <> 0 Then Resume SalidaError
SalidaError:
        boEnProceso = False
        lbActualizando.Visible = False
        subCtrIni = True
    End Function

End Class

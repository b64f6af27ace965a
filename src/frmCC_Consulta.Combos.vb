Imports System.ComponentModel

Partial Public Class frmCC_Consulta
    Inherits System.Windows.Forms.Form

#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso de código
#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso de código

#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso de código
#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso de código
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbCC_Num.GotFocus, cbCC_Nom.GotFocus, cbCtaAsoc1.GotFocus, cbCtaAsoc2.GotFocus, cbCC_CASAT1.GotFocus, cbCC_CASAT2.GotFocus, cbCC_SubCta1.GotFocus, cbCC_SubCta2.GotFocus, cbCC_TipoCta.GotFocus, cbCC_AD.GotFocus, cbCC_CtaEspecial1.GotFocus, cbBAN_Datos1.GotFocus, cbBAN_Datos2.GotFocus, cbCC_ManejoReportes.GotFocus, cbBAN_Datos3.GotFocus, cbPV_TipoOp.GotFocus, cbPV_TipoTercero.GotFocus, cbPV_Pais2.GotFocus, cbPV_Pais1.GotFocus, cbISR_Determina.GotFocus

        ' Controls are reinitialised before pending data is loaded, and both steps happen only in
        ' Consulta.
        If boRecargar And iEstado = Estado.Consulta Then subCtrIni()
        If boPendiente And iEstado = Estado.Consulta Then subCargarDatos()

        Dim cb As ComboBox = CType(sender, ComboBox)
        ' The label name comes from the combo name with "cb" swapped for "lb" and a trailing 1 or
        ' 2 dropped, so paired selectors share one label. For example, cbPV_Pais1 and cbPV_Pais2
        ' both use lbPV_Pais. Each combo needs a label so named in the same parent.
        Dim sNomLB As String = "lb" & Mid(cb.Name, 3)
        If Mid(sNomLB, sNomLB.Length) = "1" Or Mid(sNomLB, sNomLB.Length) = "2" Then sNomLB = Mid(sNomLB, 1, sNomLB.Length - 1)
        Dim lb As Label = CType(cb.Parent.Controls.Item(sNomLB), Label)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)

        If iEstado = Estado.Consulta Then
            ' In Consulta the number and name selectors always snap back to the current account.
            ' boEnProceso makes cb_SelectedIndexChanged ignore these assignments, so they cannot
            ' trigger another load. Errors from setting SelectedValue are swallowed.
            If cbCC_Nom.SelectedValue <> IdCtaAct Or cbCC_Num.SelectedValue <> IdCtaAct Then
                boEnProceso = True
                Try
                    cbCC_Nom.SelectedValue = IdCtaAct
                    cbCC_Num.SelectedValue = IdCtaAct
                Catch ex As Exception

                End Try
                boEnProceso = False
            End If
        End If
    End Sub
    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbCC_Num.KeyDown, cbCC_Nom.KeyDown, cbCtaAsoc1.KeyDown, cbCtaAsoc2.KeyDown, cbCC_CASAT1.KeyDown, cbCC_CASAT2.KeyDown, cbCC_SubCta1.KeyDown, cbCC_SubCta2.KeyDown, cbCC_TipoCta.KeyDown, cbCC_AD.KeyDown, cbCC_CtaEspecial1.KeyDown, cbBAN_Datos1.KeyDown, cbBAN_Datos2.KeyDown, cbCC_ManejoReportes.KeyDown, cbBAN_Datos3.KeyDown, cbPV_TipoOp.KeyDown, cbPV_TipoTercero.KeyDown, cbPV_Pais2.KeyDown, cbPV_Pais1.KeyDown, cbISR_Determina.KeyDown

        If e.KeyCode = Keys.Enter Then
            Dim ctrl As Control = Me.ActiveControl
            ' Shift+Enter moves back a field, plain Enter moves forward. Only tab stops are
            ' visited, nested controls are included, and the order wraps.
            Dim Shift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            Me.SelectNextControl(CType(ctrl, ComboBox), Not Shift, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True '<< elimina el sonidito
        End If
    End Sub
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbCC_Num.LostFocus, cbCC_Nom.LostFocus, cbCtaAsoc1.LostFocus, cbCtaAsoc2.LostFocus, cbCC_CASAT1.LostFocus, cbCC_CASAT2.LostFocus, cbCC_SubCta1.LostFocus, cbCC_SubCta2.LostFocus, cbCC_TipoCta.LostFocus, cbCC_AD.LostFocus, cbCC_CtaEspecial1.LostFocus, cbBAN_Datos1.LostFocus, cbBAN_Datos2.LostFocus, cbCC_ManejoReportes.LostFocus, cbBAN_Datos3.LostFocus, cbPV_TipoOp.LostFocus, cbPV_TipoTercero.LostFocus, cbPV_Pais2.LostFocus, cbPV_Pais1.LostFocus, cbISR_Determina.LostFocus

        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim sNomLB As String = "lb" & Mid(cb.Name, 3)
        If Mid(sNomLB, sNomLB.Length) = "1" Or Mid(sNomLB, sNomLB.Length) = "2" Then sNomLB = Mid(sNomLB, 1, sNomLB.Length - 1)
        Dim lb As Label = CType(cb.Parent.Controls.Item(sNomLB), Label)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
        If iEstado = Estado.Consulta Then
            If cbCC_Nom.SelectedValue <> IdCtaAct Or cbCC_Num.SelectedValue <> IdCtaAct Then
                boEnProceso = True
                Try
                    cbCC_Nom.SelectedValue = IdCtaAct
                    cbCC_Num.SelectedValue = IdCtaAct
                Catch ex As Exception

                End Try
                boEnProceso = False
            End If
        End If
    End Sub
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbCC_Num.SelectedIndexChanged, cbCC_Nom.SelectedIndexChanged

        ' Only user selections in Consulta load another account. Selections set by code are
        ' ignored.
        If boEnProceso = True Or iEstado <> Estado.Consulta Then Exit Sub

        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.Items.Count < 0 Then Exit Sub  'hay vacias?
        If cb.SelectedIndex < 0 Then Exit Sub 'inicializando?

        Dim wxIdx As Integer = cb.SelectedIndex

        If wxIdx < 0 Then Exit Sub

        If cb.Name = cbCC_Nom.Name And cbCC_Nom.Text = txCC_Nom.Text Then Exit Sub

        If cb.Name = cbCC_Num.Name Or cb.Name = cbCC_Nom.Name Then
            ' Picking the row already shown does not reload it.
            If wxIdx = iReg Then Exit Sub
            ' Set only here: Mono moves the twin combo (and runs its handler, which loads the account)
            ' before this one's, whose early exits above must not leave boEnProceso set.
            boEnProceso = True
            ' The selected index is used directly as a row index of Catalogo_Cuentas, so the combo
            ' items must stay in the same order as the table rows. Column 0 holds the account id.
            IdCtaAct = CLng(dsEMA_CC.Tables("Catalogo_Cuentas").Rows(wxIdx).Item(0))
            subCargarDatos()
        End If

        boEnProceso = False

    End Sub
    Private Sub cb2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbCC_CASAT1.SelectedIndexChanged, cbCC_CASAT2.SelectedIndexChanged, cbCtaAsoc1.SelectedIndexChanged, cbCtaAsoc2.SelectedIndexChanged

        ' Linked selectors are kept in step only while editing. In Consulta they just display
        ' data.
        If boEnProceso = True Or iEstado = Estado.Consulta Then Exit Sub

        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.Items.Count < 0 Then Exit Sub  'hay vacias?
        If cb.SelectedIndex < 0 Then Exit Sub 'inicializando?

        boEnProceso = True

        Dim wxIdx As Integer = cb.SelectedIndex

        ' The paired selectors mirror each other. boEnProceso is still set here, so the mirrored
        ' change does not bounce back.
        If cb.Name = cbCtaAsoc1.Name Then
            'botar el evento en el otro lado
            cbCtaAsoc2.SelectedValue = cbCtaAsoc1.SelectedValue
        ElseIf cb.Name = cbCtaAsoc2.Name Then
            'botar el evento en el otro lado
            cbCtaAsoc1.SelectedValue = cbCtaAsoc2.SelectedValue
        ElseIf cb.Name = cbCC_CASAT1.Name Then
            'botar el evento en el otro lado
            cbCC_CASAT2.SelectedValue = cbCC_CASAT1.SelectedValue
        ElseIf cb.Name = cbCC_CASAT2.Name Then
            'botar el evento en el otro lado
            cbCC_CASAT1.SelectedValue = cbCC_CASAT2.SelectedValue
        End If

        boEnProceso = False

    End Sub
    Private Sub cbCC_TipoCta_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbCC_TipoCta.SelectedIndexChanged

        If boEnProceso = True Or iEstado = Estado.Consulta Then Exit Sub

        subVerificarEstado()

    End Sub
    Private Sub cbPV_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPV_TipoTercero.SelectedIndexChanged

        If boEnProceso = True Or iEstado = Estado.Consulta Then Exit Sub

        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.Items.Count < 0 Then Exit Sub  'hay vacias?
        If cb.SelectedIndex < 0 Then Exit Sub 'inicializando?

        boEnProceso = True

        Dim sTipoTercero As String = CStr(cb.SelectedValue)
        ' An empty third-party type is treated as "PN".
        If sTipoTercero = "" Then sTipoTercero = "PN"

        ' The operation list is rebuilt only when the type differs from the one recorded in
        ' cbPV_TipoOp.Tag, so reselecting the same type keeps the chosen operation.
        If sTipoTercero <> cbPV_TipoOp.Tag Then
            subPV_TipoOp(sTipoTercero)
            subVerificarEstado()
            If sTipoTercero <> "NA" Then
                ' Every type except "NA" starts with operation "85" selected.
                cbPV_TipoOp.SelectedValue = "85"
            End If
        End If

        boEnProceso = False

    End Sub
    Private Sub cb_Validating(sender As Object, e As CancelEventArgs) Handles cbCC_Num.Validating, cbCC_Nom.Validating

        If boEnProceso = True Or iEstado <> Estado.Consulta Then Exit Sub

        Dim cb As ComboBox = CType(sender, ComboBox)

        ' A text that already matches an item is accepted as is.
        If cb.SelectedIndex >= 0 Then Exit Sub 'ok

        If cb.Items.Count < 0 Then Exit Sub 'no hay items

        Dim wxstr As String = cb.Text
        ' An emptied selector gets back the value of the matching text box. If that is empty too,
        ' focus stays here.
        If wxstr = "" Then
            If cb.Name = cbCC_Num.Name Then
                wxstr = txCC_Num.Text
            Else
                wxstr = txCC_Nom.Text
            End If
            cb.Text = wxstr
        End If
        If wxstr = "" Then
            e.Cancel = True
            Exit Sub
        End If
        Dim wxIdx As Integer = cb.FindStringExact(wxstr)

        If wxIdx >= 0 Then
            cb.SelectedIndex = wxIdx
            ' The account is reloaded only when the id actually changes.
            If IdCtaAct <> dsEMA_CC.Tables("Catalogo_Cuentas").Rows(wxIdx).Item(0) Then
                IdCtaAct = CLng(dsEMA_CC.Tables("Catalogo_Cuentas").Rows(wxIdx).Item(0))
                subCargarDatos()
            End If
            Exit Sub 'encontró una cuenta
        End If
        ' A name with no exact match is let through unchanged. Only a number gets the partial
        ' lookup below.
        If cb.Name <> cbCC_Num.Name Then
            Exit Sub
        End If
        'llega hasta acá sólo si lo validado es Num
        'probar buscando en los primeros dígitos

        Dim sBuscado As String = pfrEMA_CCF(wxstr, False, False, False, False)
        ' The partial number is converted by pfrEMA_CCF and then must match an item exactly.
        wxIdx = cb.FindStringExact(sBuscado)

        If wxIdx >= 0 Then
            boEnProceso = True
            'se busco sólo num (ej: 1101) y se localizó un itm con los primeros dígitos
            'hay que formatearlo
            cb.Text = sBuscado
            cb.SelectedIndex = wxIdx
            If IdCtaAct <> dsEMA_CC.Tables("Catalogo_Cuentas").Rows(wxIdx).Item(0) Then
                IdCtaAct = CLng(dsEMA_CC.Tables("Catalogo_Cuentas").Rows(wxIdx).Item(0))
                subCargarDatos()
            End If
            boEnProceso = False
        Else
            ' Focus stays on the selector until a number that can be found is entered.
            MsgBox("No se puede localizar la cuenta: " + sBuscado, vbCritical, Text)
            e.Cancel = True
            Exit Sub
        End If

    End Sub
    Private Sub cb2_Validating(sender As Object, e As CancelEventArgs) Handles cbISR_Determina.Validating, cbCC_CtaEspecial1.Validating, cbCC_CtaEspecial2.Validating, cbBAN_Datos1.Validating, cbBAN_Datos2.Validating, cbCC_CASAT1.Validating, cbCC_CASAT2.Validating, cbCC_SubCta1.Validating, cbCC_SubCta2.Validating, cbBAN_Datos3.Validating

        If boEnProceso = True Or iEstado = Estado.Consulta Then Exit Sub

        Dim cb As ComboBox = CType(sender, ComboBox)

        If cb.SelectedIndex >= 0 Then Exit Sub 'ok

        If cb.Items.Count = 0 Then Exit Sub 'no hay items

        Dim wxstr As String = cb.Text
        If wxstr = "" Then
            ' Clearing the text selects the first item rather than leaving the field blank.
            cb.SelectedIndex = 0
            Exit Sub
        End If
        Dim wxIdx As Integer = cb.FindStringExact(wxstr)

        If wxIdx >= 0 Then
            cb.SelectedIndex = wxIdx
            Exit Sub
        End If

        'NO se localizó
        'debe probar en los primeros dígitos y si localiza sólo uno seleccionarlo
        Dim sBuscado As String = cb.Text
        ' Only cbCC_SubCta1 tries the partial-number lookup. The other selectors search the text
        ' as typed.
        If cb.Name = cbCC_SubCta1.Name Then
            sBuscado = pfrEMA_CCF(cb.Text, False, False, False, False)
            If sBuscado = "" Then
                sBuscado = cb.Text
            End If
        End If

        ' When the converted text equals the typed text, it already failed the exact search, so it
        ' is not searched again.
        If sBuscado <> cb.Text Then
            wxIdx = cb.FindStringExact(sBuscado)

            If wxIdx >= 0 Then
                'se busco sólo num (ej: 1101) y se localizó un itm con los primeros dígitos
                'hay que formatearlo
                cb.SelectedIndex = wxIdx
                Exit Sub
            End If
        End If

        If cb.Name = cbCC_SubCta1.Name Or cb.Name = cbCC_SubCta2.Name Then
            MsgBox("No se puede localizar la cuenta: " + sBuscado, vbCritical, Text)
        Else
            MsgBox("No se puede localizar el elemento: " + sBuscado, vbCritical, Text)
        End If

        ' Focus stays until the text names an existing item or is cleared.
        e.Cancel = True

    End Sub
    Private Sub cbCC_Nom_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbCC_Nom.SelectedValueChanged

    End Sub
#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso de código
#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso de código
End Class

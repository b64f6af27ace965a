' Handles the combo box and check box events of a consultation form, using two shared flags:
' boModificar, which says whether the form is in edit mode, and boEnProceso, a re-entry guard that
' is raised while a handler changes controls itself. Paired combos (number and name, or two
' account lists) stay on the same record through shared Id fields, and typed text is resolved in
' Validating. The format combo fills the block-count and block-length fields and the per-block
' text boxes. In view mode most check boxes are forced back to their stored flag values, so they
' behave as read-only.
Option Strict Off
Option Explicit On

Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Setting SelectedValue or SelectedIndex on another handled combo raises this same event
    ''' again, so boEnProceso makes those nested calls exit at once. Together with the Case Else
    ''' test below, no combo changes anything while boModificar is False.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCC_Formato.SelectedIndexChanged, cbCC_ManejoBloq.SelectedIndexChanged, cbCta_Costos1.SelectedIndexChanged, cbCta_Costos2.SelectedIndexChanged, cbCta_Ingresos1.SelectedIndexChanged, cbCta_Ingresos2.SelectedIndexChanged, cbCP_Num_IVA_AC.SelectedIndexChanged, cbCP_Nom_IVA_AC.SelectedIndexChanged, cbCP_Num_IVA_AP.SelectedIndexChanged, cbCP_Nom_IVA_AP.SelectedIndexChanged, cbCP_Num_IVA_TP.SelectedIndexChanged, cbCP_Nom_IVA_TP.SelectedIndexChanged, cbCP_Num_IVA_TR.SelectedIndexChanged, cbCP_Nom_IVA_TR.SelectedIndexChanged, cbCP_BancoAsoc.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        Dim c As ComboBox = CType(sender, ComboBox)
        ' Outside edit mode only the account and IVA combos get past this filter, and Case Else
        ' then sends them out as well, clearing the guard first.
        If boModificar = False Then
            If c.Name <> "cbCP_Num_IVA_AC" And
                c.Name <> "cbCP_Nom_IVA_AC" And
                c.Name <> "cbCP_Num_IVA_AP" And
                c.Name <> "cbCP_Nom_IVA_AP" And
                c.Name <> "cbCP_Num_IVA_TP" And
                c.Name <> "cbCP_Nom_IVA_TP" And
                c.Name <> "cbCP_Num_IVA_TR" And
                c.Name <> "cbCP_Nom_IVA_TR" And
                c.Name <> "cbCta_Ingresos1" And
                c.Name <> "cbCta_Ingresos2" And
                c.Name <> "cbCta_Costos1" And
                c.Name <> "cbCta_Costos2" Then Exit Sub
        End If

        If c.Items.Count < 0 Then Exit Sub
        If c.SelectedIndex < 0 Then Exit Sub
        Dim I As Integer
        I = c.SelectedIndex
        If I < 0 Then Exit Sub

        boEnProceso = True
        ' Picks the action from the control name, so each combo listed in Handles needs a matching
        ' branch or it falls into Case Else.
        Select Case c.Name
            Case cbCC_Formato.Name
                I = 0
                ' Fills the block fields from the chosen mask. For example, "XXX-XX-XXX" gives 3
                ' blocks of 3, 2 and 3 characters, for 8 in total. "Formato Libre" clears the
                ' blocks, allows 200 characters and selects the last block-handling option.
                ' Because the guard is already up, that selection does not reach the
                ' cbCC_ManejoBloq branch, so the check list is updated right here instead.
                Select Case c.Text
                    Case "XXX-XXXX"
                        I = 1
                        txCC_Bloq.Text = "2"
                        txCC_CarBloq.Text = "3, 4"
                        txCC_CarTot.Text = "7"
                    Case "XXX-XX-XXX"
                        I = 2
                        txCC_Bloq.Text = "3"
                        txCC_CarBloq.Text = "3, 2, 3"
                        txCC_CarTot.Text = "8"
                    Case "XXX-XXX-XXX"
                        I = 3
                        txCC_Bloq.Text = "3"
                        txCC_CarBloq.Text = "3, 3, 3"
                        txCC_CarTot.Text = "9"
                    Case "XXX-XXX-XXXX"
                        I = 4
                        txCC_Bloq.Text = "3"
                        txCC_CarBloq.Text = "3, 3, 4"
                        txCC_CarTot.Text = "10"
                    Case "XXX-XXX-XXXXX"
                        I = 5
                        txCC_Bloq.Text = "3"
                        txCC_CarBloq.Text = "3, 3, 5"
                        txCC_CarTot.Text = "11"
                    Case "Formato Libre"
                        I = 0
                        txCC_Bloq.Text = ""
                        txCC_CarBloq.Text = ""
                        txCC_CarTot.Text = "200"
                        cbCC_ManejoBloq.SelectedIndex = cbCC_ManejoBloq.Items.Count - 1
                        Dim K As Integer
                        For K = 0 To chlCC_ManejoBloq.Items.Count - 1
                            chlCC_ManejoBloq.SetItemChecked(K, (K = cbCC_ManejoBloq.SelectedIndex))
                        Next K
                End Select
                If I > 0 Then
                    Dim Elementos() As String
                    Dim J As Integer
                    Dim Nombre As String
                    Dim Campo As TextBox
                    ' Splits on the same ", " separator written into txCC_CarBloq above. The loop
                    ' then fills txCC_CarBloq1 to txCC_CarBloq20 inside panCC_CarBloq; for "3, 3,
                    ' 4", boxes 1 to 3 get 3, 3 and 4, and boxes 4 to 20 are blanked. All twenty
                    ' boxes must exist in that panel, or the Text assignment fails.
                    Elementos = Split(txCC_CarBloq.Text, ", ", -1, CompareMethod.Text)
                    For J = 1 To 20
                        Nombre = "txCC_CarBloq" & Format(J, "0")
                        Campo = CType(panCC_CarBloq.Controls.Item(Nombre), TextBox)
                        If J > Elementos.Length Then
                            Campo.Text = ""
                        Else
                            Campo.Text = Elementos(J - 1)
                        End If
                    Next J
                End If
                ' These run for every format choice, including unmatched text.
                Call subVerificarEstado()
                Call subVerificarCarBloqDetalle()

            ' Mirrors the combo's index onto the check list, checking only the item at the same
            ' position. The guard stops the list's ItemCheck handler from reacting to these calls.
            Case cbCC_ManejoBloq.Name
                I = 0
                While I <= chlCC_ManejoBloq.Items.Count - 1
                    chlCC_ManejoBloq.SetItemChecked(I, (I = c.SelectedIndex))
                    I = I + 1
                End While

            Case Else
                If boModificar = False Then
                    boEnProceso = False
                    Exit Sub
                End If

                boEnProceso = True

                ' The number and name combos of each pair list the same records keyed by
                ' SelectedValue. The value chosen in one is stored in the shared Id and pushed to
                ' both. The inequality tests skip assignments that would not change anything.
                If c.Name = "cbCP_Num_IVA_AC" Or c.Name = "cbCP_Nom_IVA_AC" Then
                    IdCP_Num_IVA_AC = CLng(c.SelectedValue)
                    If cbCP_Num_IVA_AC.SelectedValue <> IdCP_Num_IVA_AC Then cbCP_Num_IVA_AC.SelectedValue = IdCP_Num_IVA_AC
                    If cbCP_Nom_IVA_AC.SelectedValue <> IdCP_Num_IVA_AC Then cbCP_Nom_IVA_AC.SelectedValue = IdCP_Num_IVA_AC
                ElseIf c.Name = "cbCP_Num_IVA_AP" Or c.Name = "cbCP_Nom_IVA_AP" Then
                    IdCP_Num_IVA_AP = CLng(c.SelectedValue)
                    If cbCP_Num_IVA_AP.SelectedValue <> IdCP_Num_IVA_AP Then cbCP_Num_IVA_AP.SelectedValue = IdCP_Num_IVA_AP
                    If cbCP_Nom_IVA_AP.SelectedValue <> IdCP_Num_IVA_AP Then cbCP_Nom_IVA_AP.SelectedValue = IdCP_Num_IVA_AP
                ElseIf c.Name = "cbCP_Num_IVA_TP" Or c.Name = "cbCP_Nom_IVA_TP" Then
                    IdCP_Num_IVA_TP = CLng(c.SelectedValue)
                    If cbCP_Num_IVA_TP.SelectedValue <> IdCP_Num_IVA_TP Then cbCP_Num_IVA_TP.SelectedValue = IdCP_Num_IVA_TP
                    If cbCP_Nom_IVA_TP.SelectedValue <> IdCP_Num_IVA_TP Then cbCP_Nom_IVA_TP.SelectedValue = IdCP_Num_IVA_TP
                ElseIf c.Name = "cbCP_Num_IVA_TR" Or c.Name = "cbCP_Nom_IVA_TR" Then
                    IdCP_Num_IVA_TR = CLng(c.SelectedValue)
                    If cbCP_Num_IVA_TR.SelectedValue <> IdCP_Num_IVA_TR Then cbCP_Num_IVA_TR.SelectedValue = IdCP_Num_IVA_TR
                    If cbCP_Nom_IVA_TR.SelectedValue <> IdCP_Num_IVA_TR Then cbCP_Nom_IVA_TR.SelectedValue = IdCP_Num_IVA_TR
                ElseIf c.Name = "cbCta_Ingresos1" Or c.Name = "cbCta_Ingresos2" Then
                    IdCtaIng = CLng(c.SelectedValue)
                    If cbCta_Ingresos1.SelectedValue <> IdCtaIng Then cbCta_Ingresos1.SelectedValue = IdCtaIng
                    If cbCta_Ingresos2.SelectedValue <> IdCtaIng Then cbCta_Ingresos2.SelectedValue = IdCtaIng
                ElseIf c.Name = "cbCta_Costos1" Or c.Name = "cbCta_Costos2" Then
                    IdCtaPV_Cost = CLng(c.SelectedValue)
                    If cbCta_Costos1.SelectedValue <> IdCtaPV_Cost Then cbCta_Costos1.SelectedValue = IdCtaPV_Cost
                    If cbCta_Costos2.SelectedValue <> IdCtaPV_Cost Then cbCta_Costos2.SelectedValue = IdCtaPV_Cost
                ElseIf c.Name = "cbCP_BancoAsoc" Then
                    ' The bank combo has no partner, so only IdBanco is updated.
                    If cbCP_BancoAsoc.SelectedValue <> IdBanco Then IdBanco = CLng(cbCP_BancoAsoc.SelectedValue)
                End If

        End Select

        ' Every path that set the guard clears it here or at the Case Else early exit.
        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Resolves free text typed into a combo when it loses focus. The handler returns at once
    ''' during programmatic changes, in view mode, or when the text already matches a selected item.
    ''' </summary>
    Private Sub cb_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cbCC_Formato.Validating, cbCC_ManejoBloq.Validating, cbCta_Costos1.Validating, cbCta_Costos2.Validating, cbCta_Ingresos1.Validating, cbCta_Ingresos2.Validating, cbCP_Num_IVA_AC.Validating, cbCP_Nom_IVA_AC.Validating, cbCP_Num_IVA_AP.Validating, cbCP_Nom_IVA_AP.Validating, cbCP_Num_IVA_TP.Validating, cbCP_Nom_IVA_TP.Validating, cbCP_Num_IVA_TR.Validating, cbCP_Nom_IVA_TR.Validating, cbCP_BancoAsoc.Validating
        If boEnProceso Or boModificar = False Then Exit Sub
        Dim c As ComboBox = CType(sender, ComboBox)
        If c.SelectedIndex >= 0 Then Exit Sub

        If c.Items.Count < 0 Then Exit Sub

        Dim I As Integer
        Dim Codigo As String
        Codigo = c.Text
        ' Emptied text clears the partner combo of the pair and sets the shared Id to -1L, so no
        ' record is selected. The bank combo only resets IdBanco.
        If Codigo = "" Then
            boEnProceso = True
            Select Case c.Name
                Case cbCP_Num_IVA_TR.Name
                    cbCP_Nom_IVA_TR.SelectedIndex = -1
                    cbCP_Nom_IVA_TR.Text = ""
                    IdCP_Num_IVA_TR = -1L
                Case cbCP_Num_IVA_TP.Name
                    cbCP_Nom_IVA_TP.SelectedIndex = -1
                    cbCP_Nom_IVA_TP.Text = ""
                    IdCP_Num_IVA_TP = -1L
                Case cbCP_Nom_IVA_TP.Name
                    cbCP_Num_IVA_TP.SelectedIndex = -1
                    cbCP_Num_IVA_TP.Text = ""
                    IdCP_Num_IVA_TP = -1L
                Case cbCP_Nom_IVA_TR.Name
                    cbCP_Num_IVA_TR.SelectedIndex = -1
                    cbCP_Num_IVA_TR.Text = ""
                    IdCP_Num_IVA_TR = -1L
                Case cbCP_Num_IVA_AC.Name
                    cbCP_Nom_IVA_AC.SelectedIndex = -1
                    cbCP_Nom_IVA_AC.Text = ""
                    IdCP_Num_IVA_AC = -1L
                Case cbCP_Num_IVA_AP.Name
                    cbCP_Nom_IVA_AP.SelectedIndex = -1
                    cbCP_Nom_IVA_AP.Text = ""
                    IdCP_Num_IVA_AP = -1L
                Case cbCP_Nom_IVA_AC.Name
                    cbCP_Num_IVA_AC.SelectedIndex = -1
                    cbCP_Num_IVA_AC.Text = ""
                    IdCP_Num_IVA_AC = -1L
                Case cbCP_Nom_IVA_AP.Name
                    cbCP_Num_IVA_AP.SelectedIndex = -1
                    cbCP_Num_IVA_AP.Text = ""
                    IdCP_Num_IVA_AP = -1L
                Case cbCta_Ingresos1.Name
                    cbCta_Ingresos2.SelectedIndex = -1
                    cbCta_Ingresos2.Text = ""
                    IdCtaIng = -1L
                Case cbCta_Ingresos2.Name
                    cbCta_Ingresos1.SelectedIndex = -1
                    cbCta_Ingresos1.Text = ""
                    IdCtaIng = -1L
                Case cbCta_Costos1.Name
                    cbCta_Costos2.SelectedIndex = -1
                    cbCta_Costos2.Text = ""
                    IdCtaPV_Cost = -1L
                Case cbCta_Costos2.Name
                    cbCta_Costos1.SelectedIndex = -1
                    cbCta_Costos1.Text = ""
                    IdCtaPV_Cost = -1L
                Case cbCP_BancoAsoc.Name
                    IdBanco = -1L
            End Select
            boEnProceso = False
            Exit Sub
        End If

        ' An exact match is simply selected. This raises SelectedIndexChanged with the guard down,
        ' and that event stores the Id and syncs the partner combo.
        I = c.FindStringExact(Codigo)

        If I >= 0 Then
            c.SelectedIndex = I
            Exit Sub
        End If


        ' Only the code-side combo of each pair retries with the text as returned by pfrEMA_CCF.
        ' Name combos and the bank combo go straight to the error below.
        Select Case c.Name
            Case "cbCP_Num_IVA_TR",
                 "cbCP_Num_IVA_TP",
                 "cbCP_Num_IVA_AC",
                 "cbCP_Num_IVA_AP",
                 "cbCta_Ingresos1",
                 "cbCta_Costos1"
                Dim CodigoCCF As String
                CodigoCCF = pfrEMA_CCF(Codigo, False, False, False, False)
                I = c.FindStringExact(CodigoCCF)
                ' Offers each exact match of the reformatted code in turn. A Cancel answer keeps
                ' focus in the combo. Any other answer that does not select the item moves on to
                ' the next match. FindStringExact with a start index searches after that index and
                ' wraps to the top, so a result at or before the previous one means every match
                ' has been shown, and the loop ends.
                While I >= 0
                    Dim DatoNombre As String
                    DatoNombre = c.GetItemText(c.Items.Item(I))
                    Select Case MsgBox("¿ La cuenta que esta buscando es: " & DatoNombre & " ?", vbOKCancel Or vbInformation Or vbAbortRetryIgnore, Me.Text)
                        Case vbYes
                            c.SelectedIndex = I
                            Exit Sub
                        Case vbCancel
                            e.Cancel = True
                            Exit Sub
                        Case Else
                            Dim Anterior As Integer = I
                            I = c.FindStringExact(CodigoCCF, I)
                            If I <= Anterior Then I = -1
                    End Select
                End While
        End Select

        ' Reached when nothing matched or every candidate was passed over. Setting e.Cancel keeps
        ' focus in the combo until the text is fixed or cleared.
        MsgBox("No se puede localizar la cuenta: " & Codigo, vbCritical, Me.Text)
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' In view mode a click puts the box back to the stored boCC_Coprop value, so the user cannot
    ''' change it. The guard lets code set the box freely.
    ''' </summary>
    Private Sub chkCC_Coprop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCC_Coprop.Click
        If boModificar = False And boEnProceso = False Then chkCC_Coprop.Checked = boCC_Coprop
    End Sub

    ''' <summary>
    ''' Same read-only revert, using boCC_ManejoCodAgrup.
    ''' </summary>
    Private Sub chkCC_ManejoCodAgrup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCC_ManejoCodAgrup.Click
        If boModificar = False And boEnProceso = False Then chkCC_ManejoCodAgrup.Checked = boCC_ManejoCodAgrup
    End Sub

    ''' <summary>
    ''' Same read-only revert, using boCP_ImpCFDI_Pol_BxM.
    ''' </summary>
    Private Sub chkCP_ImpCFDI_Banco_x_Mov_Click(sender As Object, e As EventArgs) Handles chkCP_ImpCFDI_Banco_x_Mov.Click
        If boModificar = False And boEnProceso = False Then chkCP_ImpCFDI_Banco_x_Mov.Checked = boCP_ImpCFDI_Pol_BxM
    End Sub

    ''' <summary>
    ''' Maps the three day-handling boxes to a code in sCP_ImpCFDI_ManejoDIA. Checking box 1 gives
    ''' "DIA" and unchecking it gives "DSIV"; box 2 does the reverse. Both only fall back when the
    ''' PV box is off, and checking either one turns PV off. Box 3 switches between "NDia" and
    ''' "DIA". In view mode nothing is changed or reverted.
    ''' </summary>
    Private Sub chkCP_ImpCFDI_ManejoDIA_CheckedChanged(sender As Object, e As EventArgs) Handles chkCP_ImpCFDI_ManejoDIA1.CheckedChanged, chkCP_ImpCFDI_ManejoDIA2.CheckedChanged, chkCP_ImpCFDI_ManejoDIA3.CheckedChanged
        Dim Key As Object
        If boEnProceso Then Exit Sub
        boEnProceso = True

        If boModificar Then
            ' With Option Strict Off, Name and Checked are read through late binding on the Object
            ' sender.
            Key = sender.Name
            If Key = "chkCP_ImpCFDI_ManejoDIA1" Then
                If sender.Checked Then
                    sCP_ImpCFDI_ManejoDIA = "DIA"
                    chkCP_ImpCFDI_ManejoPV.Checked = False
                Else
                    If chkCP_ImpCFDI_ManejoPV.Checked = False Then
                        sCP_ImpCFDI_ManejoDIA = "DSIV"
                    End If
                End If
            ElseIf Key = "chkCP_ImpCFDI_ManejoDIA2" Then
                If (sender.Checked) Then
                    sCP_ImpCFDI_ManejoDIA = "DSIV"
                    chkCP_ImpCFDI_ManejoPV.Checked = False
                Else
                    If chkCP_ImpCFDI_ManejoPV.Checked = False Then
                        sCP_ImpCFDI_ManejoDIA = "DIA"
                    End If
                End If
            ElseIf Key = "chkCP_ImpCFDI_ManejoDIA3" Then
                If (sender.Checked) Then
                    sCP_ImpCFDI_ManejoDIA = "NDia"
                Else
                    sCP_ImpCFDI_ManejoDIA = "DIA"
                End If
            End If

            ' Runs after the code and the PV box are updated, while the guard is still up. That
            ' guard is why unchecking PV above does not re-enter the PV handler.
            subVerif_ImpCFDI()
        End If

        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Changes made by code pass through without action. In view mode the box is reset to
    ''' boCP_ImpCFDI_ManejoPV; that reset raises this event once more, but the value then already
    ''' matches, so the cycle stops.
    ''' </summary>
    Private Sub chkCP_ImpCFDI_ManejoPV_CheckedChanged(sender As Object, e As EventArgs) Handles chkCP_ImpCFDI_ManejoPV.CheckedChanged
        If boEnProceso Then Exit Sub
        If boModificar = False And boEnProceso = False Then
            chkCP_ImpCFDI_ManejoPV.Checked = boCP_ImpCFDI_ManejoPV
            Exit Sub
        End If

        subVerif_ImpCFDI()

    End Sub

    ''' <summary>
    ''' This handler has no mode or guard test, so the check runs on every change, including changes
    ''' made by code.
    ''' </summary>
    Private Sub chkCP_ImpCFDI_MovFormaPago_CheckedChanged(sender As Object, e As EventArgs) Handles chkCP_ImpCFDI_MovFormaPago.CheckedChanged
        subVerif_ImpCFDI()

    End Sub

    Private Sub chkCP_ImpCFDI_PublicoGeneralPorNombre_CheckedChanged(sender As Object, e As EventArgs) Handles chkCP_ImpCFDI_PublicoGeneralPorNombre.CheckedChanged
        ' Read-only revert in view mode, using boCP_ImpCFDI_PublicoGeneralPorNombre. The reset's
        ' own CheckedChanged finds the value already equal and stops.
        If boModificar = False And boEnProceso = False Then chkCP_ImpCFDI_PublicoGeneralPorNombre.Checked = boCP_ImpCFDI_PublicoGeneralPorNombre
    End Sub

    Private Sub chkManejoOpenSSL_CheckedChanged(sender As Object, e As EventArgs) Handles chkManejoOpenSSL.CheckedChanged
        ' Read-only revert in view mode, using AP_OpenSSL.
        If boModificar = False And boEnProceso = False Then chkManejoOpenSSL.Checked = AP_OpenSSL
    End Sub

    Private Sub chkTimbradoCont_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTimbradoCont.CheckedChanged
        ' Read-only revert in view mode, using AP_TimbradoContabilidad.
        If boModificar = False And boEnProceso = False Then chkTimbradoCont.Checked = AP_TimbradoContabilidad
    End Sub

    Private Sub chkTimbradoClieCerSaltoLinea_CheckedChanged(sender As Object, e As EventArgs) Handles chkTimbradoClieCerSaltoLinea.CheckedChanged
        ' Read-only revert in view mode, using AP_TimbradoClieCerSaltoLinea.
        If boModificar = False And boEnProceso = False Then chkTimbradoClieCerSaltoLinea.Checked = AP_TimbradoClieCerSaltoLinea
    End Sub

    ''' <summary>
    ''' Finds the caption label from the list name. Mid from position 3 keeps "lCC_ManejoBloq" from
    ''' "chlCC_ManejoBloq", giving "lblCC_ManejoBloq". A trailing 1 or 2 is removed so numbered
    ''' lists share one label. The label must sit in the same parent container as the list.
    ''' </summary>
    Private Sub chlCC_ManejoBloq_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chlCC_ManejoBloq.GotFocus, chlCC_TipoCar.GotFocus
        Dim Dato As CheckedListBox
        Dim DatoNombre As String
        Dim Codigo As Label

        Dato = CType(sender, CheckedListBox)
        DatoNombre = "lb" & Mid(Dato.Name, 3)
        If Mid(DatoNombre, DatoNombre.Length) = "1" Or
            Mid(DatoNombre, DatoNombre.Length) = "2" Then
            DatoNombre = Mid(DatoNombre, 1, DatoNombre.Length - 1)
        End If
        Codigo = CType(Dato.Parent.Controls.Item(DatoNombre), Label)
        ' Styles the label with "Az2" while the list has focus; LostFocus restores it with "Neg".
        pfcTx_Foco(Codigo, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Keeps at most one item checked. When an item becomes checked, every other item is cleared
    ''' and, for the block-handling list, the combo moves to the same index. Unchecking an item is
    ''' allowed and leaves the others alone. The guard stops the SetItemChecked calls from
    ''' re-entering this handler, and stops the combo from pushing its index back.
    ''' </summary>
    Private Sub chlCC_ManejoBloq_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chlCC_ManejoBloq.ItemCheck, chlCC_TipoCar.ItemCheck
        Dim Dato As CheckedListBox
        Dim I As Integer

        If boEnProceso Then Exit Sub
        boEnProceso = True
        If e.NewValue = CheckState.Checked Then
            Dato = CType(sender, CheckedListBox)
            While I < Dato.Items.Count
                If I = e.Index Then
                    If Dato.Name = chlCC_ManejoBloq.Name Then
                        cbCC_ManejoBloq.SelectedIndex = I
                    End If
                Else
                    Dato.SetItemChecked(I, False)
                End If
                I = I + 1
            End While

        End If
        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Reverses the GotFocus highlight on the same derived label, using the "Neg" style.
    ''' </summary>
    Private Sub chlCC_ManejoBloq_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chlCC_ManejoBloq.LostFocus, chlCC_TipoCar.LostFocus
        Dim Dato As CheckedListBox
        Dim DatoNombre As String
        Dim Codigo As Label

        Dato = CType(sender, CheckedListBox)
        DatoNombre = "lb" & Mid(Dato.Name, 3)
        If Mid(DatoNombre, DatoNombre.Length) = "1" Or
            Mid(DatoNombre, DatoNombre.Length) = "2" Then
            DatoNombre = Mid(DatoNombre, 1, DatoNombre.Length - 1)
        End If
        Codigo = CType(Dato.Parent.Controls.Item(DatoNombre), Label)
        pfcTx_Foco(Codigo, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub chlCC_ManejoBloq_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chlCC_ManejoBloq.SelectedIndexChanged

    End Sub

End Class

' Gives the form's account, tax and bank combo boxes their focus styling, Enter-key navigation
' and, in modify mode, selection resync. On focus gain or loss, the combo's caption label is found
' by name and restyled through pfcTx_Foco: "Az2" on entry and "Neg" on exit. While boModificar is
' True, both handlers push the stored Id fields back into paired combos with boEnProceso raised
' around the writes. Enter moves to the next control; Shift+Enter moves back.
Option Explicit On

Imports ACE_ACEcalCore
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Security.Cryptography.X509Certificates


Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    Private Sub cb_GotFocus(sender As Object, e As System.EventArgs) Handles cbCP_Nom_IVA_AC.GotFocus, cbCP_Nom_IVA_AP.GotFocus, cbCP_Nom_IVA_TR.GotFocus, cbCP_Nom_IVA_TP.GotFocus, cbCta_Ingresos2.GotFocus, cbCta_Ingresos1.GotFocus, cbCta_Costos2.GotFocus, cbCta_Costos1.GotFocus, cbCP_Num_IVA_AC.GotFocus, cbCP_Num_IVA_AP.GotFocus, cbCP_Num_IVA_TR.GotFocus, cbCP_Num_IVA_TP.GotFocus, cbCP_BancoAsoc.GotFocus, cbCC_ManejoBloq.GotFocus, cbCC_Formato.GotFocus

        Dim cb As ComboBox = sender
        ' The label name is built from the combo name by dropping its "cb" prefix. For example,
        ' cbCta_Ingresos1 gives "lbCta_Ingresos1", and the last branch below trims it to
        ' "lbCta_Ingresos".
        Dim lb As String = "lb" & Mid(cb.Name, 3)

        ' A number combo and a name combo in the same IVA group share one label, lbCP_Num_IVA_xx,
        ' so both map to that name before the generic suffix rule.
        If cb.Name = "cbCP_Num_IVA_AC" Or cb.Name = "cbCP_Nom_IVA_AC" Then
            lb = "lbCP_Num_IVA_AC"
        ElseIf cb.Name = "cbCP_Num_IVA_AP" Or cb.Name = "cbCP_Nom_IVA_AP" Then
            lb = "lbCP_Num_IVA_AP"
        ElseIf cb.Name = "cbCP_Num_IVA_TR" Or cb.Name = "cbCP_Nom_IVA_TR" Then
            lb = "lbCP_Num_IVA_TR"
        ElseIf cb.Name = "cbCP_Num_IVA_TP" Or cb.Name = "cbCP_Nom_IVA_TP" Then
            lb = "lbCP_Num_IVA_TP"
        ElseIf Mid(lb, lb.Length) = "1" Or Mid(lb, lb.Length) = "2" Then
            lb = Mid(lb, 1, lb.Length - 1)
        End If

        ' The lookup searches only the combo's parent container. If no control there has that
        ' name, the indexer returns Nothing.
        Dim labels As Label = cb.Parent.Controls.Item(lb)
        pfcTx_Foco(labels, "Az2", False, Nothing, False, Nothing, 0, 0)

        If boModificar Then

            ' boEnProceso stays True only while the selections are rewritten below, and it is
            ' cleared right after. The TR, TP and CC combos have no resync branch.
            boEnProceso = True
            If cb.Name = "cbCP_Num_IVA_AC" Or cb.Name = "cbCP_Nom_IVA_AC" Then
                ' Each combo in a pair is set to the same stored Id, so both show the same record.
                ' SelectedValue is assigned only when it differs, which avoids needless
                ' reassignment. The AC name combo also takes IdCP_Num_IVA_AC.
                If cbCP_Num_IVA_AC.SelectedValue <> IdCP_Num_IVA_AC Then cbCP_Num_IVA_AC.SelectedValue = IdCP_Num_IVA_AC
                If cbCP_Nom_IVA_AC.SelectedValue <> IdCP_Num_IVA_AC Then cbCP_Nom_IVA_AC.SelectedValue = IdCP_Num_IVA_AC
            ElseIf cb.Name = "cbCP_Num_IVA_AP" Or cb.Name = "cbCP_Nom_IVA_AP" Then
                If cbCP_Num_IVA_AP.SelectedValue <> IdCP_Num_IVA_AP Then cbCP_Num_IVA_AP.SelectedValue = IdCP_Num_IVA_AP
                If cbCP_Nom_IVA_AP.SelectedValue <> IdCP_Num_IVA_AP Then cbCP_Nom_IVA_AP.SelectedValue = IdCP_Num_IVA_AP
            ElseIf cb.Name = "cbCta_Ingresos1" Or cb.Name = "cbCta_Ingresos2" Then
                If cbCta_Ingresos1.SelectedValue <> IdCtaIng Then cbCta_Ingresos1.SelectedValue = IdCtaIng
                If cbCta_Ingresos2.SelectedValue <> IdCtaIng Then cbCta_Ingresos2.SelectedValue = IdCtaIng
            ElseIf cb.Name = "cbCta_Costos1" Or cb.Name = "cbCta_Costos2" Then
                If cbCta_Costos1.SelectedValue <> IdCtaPV_Cost Then cbCta_Costos1.SelectedValue = IdCtaPV_Cost
                If cbCta_Costos2.SelectedValue <> IdCtaPV_Cost Then cbCta_Costos2.SelectedValue = IdCtaPV_Cost
            ElseIf cb.Name = "cbCP_BancoAsoc" Then
                If cbCP_BancoAsoc.SelectedValue <> IdBanco Then cbCP_BancoAsoc.SelectedValue = IdBanco
            End If
            boEnProceso = False

        End If


    End Sub


    Private Sub cb_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cbCP_Nom_IVA_AC.KeyDown, cbCP_Nom_IVA_AP.KeyDown, cbCP_Nom_IVA_TR.KeyDown, cbCP_Nom_IVA_TP.KeyDown, cbCta_Ingresos2.KeyDown, cbCta_Ingresos1.KeyDown, cbCta_Costos2.KeyDown, cbCta_Costos1.KeyDown, cbCP_Num_IVA_AC.KeyDown, cbCP_Num_IVA_AP.KeyDown, cbCP_Num_IVA_TR.KeyDown, cbCP_Num_IVA_TP.KeyDown, cbCP_BancoAsoc.KeyDown, cbCC_ManejoBloq.KeyDown, cbCC_Formato.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' e.KeyCode carries no modifier bits, so Shift+Enter also reaches this block.
            ' Modifiers must equal Shift exactly, so a combination such as Ctrl+Shift+Enter still
            ' counts as forward.
            Dim shiftPressed As Boolean = (((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift))
            'solo se selecciona el control que se va a accesar
            Me.SelectNextControl(CType(Me.ActiveControl, ComboBox), Not shiftPressed, True, True, True)
            ' Marking the key handled and suppressing the key press keeps Enter from reaching the
            ' combo itself.
            e.Handled = True
            e.SuppressKeyPress = True 'quita el ding
        End If

    End Sub

    Private Sub cb_LostFocus(sender As Object, e As System.EventArgs) Handles cbCP_Nom_IVA_AC.LostFocus, cbCP_Nom_IVA_AP.LostFocus, cbCP_Nom_IVA_TR.LostFocus, cbCP_Nom_IVA_TP.LostFocus, cbCta_Ingresos2.LostFocus, cbCta_Ingresos1.LostFocus, cbCta_Costos2.LostFocus, cbCta_Costos1.LostFocus, cbCP_Num_IVA_AC.LostFocus, cbCP_Num_IVA_AP.LostFocus, cbCP_Num_IVA_TR.LostFocus, cbCP_Num_IVA_TP.LostFocus, cbCP_BancoAsoc.LostFocus, cbCC_ManejoBloq.LostFocus, cbCC_Formato.LostFocus

        Dim cb As ComboBox = sender
        ' The same label-name derivation as on focus gain, so the label styled on entry is the one
        ' reset here.
        Dim lb As String = "lb" & Mid(cb.Name, 3)

        If cb.Name = "cbCP_Num_IVA_AC" Or cb.Name = "cbCP_Nom_IVA_AC" Then
            lb = "lbCP_Num_IVA_AC"
        ElseIf cb.Name = "cbCP_Num_IVA_AP" Or cb.Name = "cbCP_Nom_IVA_AP" Then
            lb = "lbCP_Num_IVA_AP"
        ElseIf cb.Name = "cbCP_Num_IVA_TR" Or cb.Name = "cbCP_Nom_IVA_TR" Then
            lb = "lbCP_Num_IVA_TR"
        ElseIf cb.Name = "cbCP_Num_IVA_TP" Or cb.Name = "cbCP_Nom_IVA_TP" Then
            lb = "lbCP_Num_IVA_TP"
        ElseIf Mid(lb, lb.Length) = "1" Or Mid(lb, lb.Length) = "2" Then
            lb = Mid(lb, 1, lb.Length - 1)
        End If

        Dim labels As Label = cb.Parent.Controls.Item(lb)
        ' "Neg" replaces the "Az2" style that was applied when the combo gained focus.
        pfcTx_Foco(labels, "Neg", False, Nothing, False, Nothing, 0, 0)

        ' On leaving, both combos of a pair are put back to whatever the Id field holds at that
        ' moment. A selection left in the combo therefore stays only if that field was updated
        ' too.
        If boModificar Then

            boEnProceso = True
            If cb.Name = "cbCP_Num_IVA_AC" Or cb.Name = "cbCP_Nom_IVA_AC" Then
                If cbCP_Num_IVA_AC.SelectedValue <> IdCP_Num_IVA_AC Then cbCP_Num_IVA_AC.SelectedValue = IdCP_Num_IVA_AC
                If cbCP_Nom_IVA_AC.SelectedValue <> IdCP_Num_IVA_AC Then cbCP_Nom_IVA_AC.SelectedValue = IdCP_Num_IVA_AC
            ElseIf cb.Name = "cbCP_Num_IVA_AP" Or cb.Name = "cbCP_Nom_IVA_AP" Then
                If cbCP_Num_IVA_AP.SelectedValue <> IdCP_Num_IVA_AP Then cbCP_Num_IVA_AP.SelectedValue = IdCP_Num_IVA_AP
                If cbCP_Nom_IVA_AP.SelectedValue <> IdCP_Num_IVA_AP Then cbCP_Nom_IVA_AP.SelectedValue = IdCP_Num_IVA_AP
            ElseIf cb.Name = "cbCta_Ingresos1" Or cb.Name = "cbCta_Ingresos2" Then
                If cbCta_Ingresos1.SelectedValue <> IdCtaIng Then cbCta_Ingresos1.SelectedValue = IdCtaIng
                If cbCta_Ingresos2.SelectedValue <> IdCtaIng Then cbCta_Ingresos2.SelectedValue = IdCtaIng
            ElseIf cb.Name = "cbCta_Costos1" Or cb.Name = "cbCta_Costos2" Then
                If cbCta_Costos1.SelectedValue <> IdCtaPV_Cost Then cbCta_Costos1.SelectedValue = IdCtaPV_Cost
                If cbCta_Costos2.SelectedValue <> IdCtaPV_Cost Then cbCta_Costos2.SelectedValue = IdCtaPV_Cost
            ElseIf cb.Name = "cbCP_BancoAsoc" Then
                If cbCP_BancoAsoc.SelectedValue <> IdBanco Then cbCP_BancoAsoc.SelectedValue = IdBanco
            End If
            ' The flag is cleared whether or not any branch matched.
            boEnProceso = False

        End If

    End Sub

End Class

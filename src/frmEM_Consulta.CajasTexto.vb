' Handles the text-box and picture-box events of this form: label highlighting on focus,
' Enter/Shift+Enter navigation, keystroke filtering, and validation of the RFC, the postal code
' and the account-number block layout. Two shared flags control the validators. boModificar means
' the form is in edit mode. boEnProceso is a re-entrancy guard: each validator returns at once
' while it is set, and sets it itself while it changes other controls. The three account-layout
' validators keep the block count (txCC_Bloq), the detail boxes txCC_CarBloq1..20 in
' panCC_CarBloq, the comma summary (txCC_CarBloq) and the total (txCC_CarTot) in agreement.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form
    '============================================================================================
    'Declaración de las variables a nivel de este Formulario
    '============================================================================================
    '============================================================================================
    '============================================================================================
    Private Sub picCP_ImpCFDI_ManejoDIA1_Click(sender As Object, e As EventArgs) Handles _
               picCP_ImpCFDI_ManejoDIA1.Click, picCP_ImpCFDI_ManejoDIA2.Click, picCP_ImpCFDI_ManejoDIA3.Click
        ' Sender is resolved late-bound (Option Strict Off). Each picture puts its own image into
        ' the shared picCP_ImpCFDI_ManejoDIA0. In edit mode it also stores its code ("DIA", "DSIV"
        ' or "NDia") in sCP_ImpCFDI_ManejoDIA.
        Select Case sender.name
            Case "picCP_ImpCFDI_ManejoDIA1"
                picCP_ImpCFDI_ManejoDIA0.BackgroundImage = My.Resources.ImpCFDI_ManejoDIA1a
                If boModificar Then
                    sCP_ImpCFDI_ManejoDIA = "DIA"
                End If
            Case "picCP_ImpCFDI_ManejoDIA2"
                picCP_ImpCFDI_ManejoDIA0.BackgroundImage = My.Resources.ImpCFDI_ManejoDIA2a
                If boModificar Then
                    sCP_ImpCFDI_ManejoDIA = "DSIV"
                End If
            Case "picCP_ImpCFDI_ManejoDIA3"
                picCP_ImpCFDI_ManejoDIA0.BackgroundImage = My.Resources.ImpCFDI_ManejoDIA3
                If boModificar Then
                    sCP_ImpCFDI_ManejoDIA = "NDia"
                End If
        End Select
        ' The flag is held during subVerif_ImpCFDI, so any of this form's validators that fire
        ' while it runs return immediately.
        If boModificar Then
            boEnProceso = True
            subVerif_ImpCFDI()
            boEnProceso = False
        End If
        ' The picture fills the panel's width and its height minus the panel's Top; for example,
        ' height 300 and Top 40 give 260.
        picCP_ImpCFDI_ManejoDIA0.Width = panCP_CFDI.Width
        picCP_ImpCFDI_ManejoDIA0.Height = panCP_CFDI.Height - panCP_CFDI.Top
        picCP_ImpCFDI_ManejoDIA0.Visible = True
    End Sub
    '============================================================================================
    Private Sub panCC_DoubleClick(sender As Object, e As EventArgs) Handles panCC.DoubleClick
        chkCC_Coprop.Visible = True
    End Sub
    '============================================================================================
    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles _
            txEM_Nom.GotFocus, txEM_RFC.GotFocus, txEM_Ubic.GotFocus,
            txEM_Calle.GotFocus, txEM_NoExt.GotFocus, txEM_NoInt.GotFocus, txEM_Col.GotFocus,
            txEM_Mun.GotFocus, txEM_Cd.GotFocus, txEM_Edo.GotFocus, txEM_CP.GotFocus, txEM_Regimen.GotFocus,
            txEM_Tel.GotFocus, txEM_EMail.GotFocus,
            txCC_CarTot.GotFocus, txCC_CarBloq.GotFocus, txCC_Bloq.GotFocus, txCC_Formato.GotFocus, txCC_ManejoBloq.GotFocus,
            txCC_CarBloq1.GotFocus, txCC_CarBloq2.GotFocus, txCC_CarBloq3.GotFocus, txCC_CarBloq4.GotFocus, txCC_CarBloq5.GotFocus,
            txCC_CarBloq6.GotFocus, txCC_CarBloq7.GotFocus, txCC_CarBloq8.GotFocus, txCC_CarBloq9.GotFocus, txCC_CarBloq10.GotFocus,
            txCC_CarBloq11.GotFocus, txCC_CarBloq12.GotFocus, txCC_CarBloq13.GotFocus, txCC_CarBloq14.GotFocus, txCC_CarBloq15.GotFocus,
            txCC_CarBloq16.GotFocus, txCC_CarBloq17.GotFocus, txCC_CarBloq18.GotFocus, txCC_CarBloq19.GotFocus, txCC_CarBloq20.GotFocus,
            txCP_Num_IVA_AC.GotFocus, txCP_Nom_IVA_AC.GotFocus,
            txCP_Num_IVA_AP.GotFocus, txCP_Nom_IVA_AP.GotFocus, txCP_Num_IVA_TR.GotFocus, txCP_Nom_IVA_TR.GotFocus,
            txCP_Num_IVA_TP.GotFocus, txCP_Nom_IVA_TP.GotFocus,
            txCta_Ingresos1.GotFocus, txCta_Ingresos2.GotFocus, txCP_TipoPolPred.GotFocus, txCP_BancoAsoc.GotFocus
        ' Shares its label-lookup logic with tx_LostFocus; the two must stay in step or the
        ' highlight set here will not be cleared.
        Dim tx As TextBox = sender
        ' Derives the label name by dropping the two-character "tx" prefix, so txEM_Nom maps to
        ' lbEM_Nom.
        Dim lb As String = "lb" & Mid(tx.Name, 3)
        ' Each Num/Nom IVA pair has a single label, named after the Num box, so both boxes of a
        ' pair highlight the same label.
        If (tx.Name = "txCP_Num_IVA_AC") Or (tx.Name = "txCP_Nom_IVA_AC") Then
            lb = "lbCP_Num_IVA_AC"
        ElseIf (tx.Name = "txCP_Num_IVA_AP") Or (tx.Name = "txCP_Nom_IVA_AP") Then
            lb = "lbCP_Num_IVA_AP"
        ElseIf (tx.Name = "txCP_Num_IVA_TR") Or (tx.Name = "txCP_Nom_IVA_TR") Then
            lb = "lbCP_Num_IVA_TR"
        ElseIf (tx.Name = "txCP_Num_IVA_TP") Or (tx.Name = "txCP_Nom_IVA_TP") Then
            lb = "lbCP_Num_IVA_TP"
        End If

        ' The label is looked up by name only inside the text box's own parent container, so it
        ' must sit in the same panel.
        Dim la As Label = tx.Parent.Controls(lb)
        ' The focus style is "Az2" with the text box passed. tx_LostFocus makes the matching call
        ' with "Neg", False and no text box.
        pfcTx_Foco(la, "Az2", True, tx, False, Nothing, 0, 0)
        ' The substring test matches txCC_CarBloq and txCC_CarBloq1..20. Focusing any other txCC
        ' field (count, total, format, handling) collapses the open block-detail panel and swaps
        ' the two toggle buttons back.
        If (InStr(tx.Name, "txCC", CompareMethod.Text) > 0) AndAlso
            (InStr(tx.Name, "txCC_CarBloq", CompareMethod.Text) = 0) Then
            If panCC_CarBloq.Visible Then
                panCC_CarBloq.Visible = False
                cmdCC_CarBloq1.Visible = True
                cmdCC_CarBloq2.Visible = False
            End If
        End If
    End Sub
    '============================================================================================
    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles _
            txEM_Nom.KeyDown, txEM_RFC.KeyDown, txEM_Ubic.KeyDown,
            txEM_Calle.KeyDown, txEM_NoExt.KeyDown, txEM_NoInt.KeyDown, txEM_Col.KeyDown,
            txEM_Mun.KeyDown, txEM_Cd.KeyDown, txEM_Edo.KeyDown, txEM_CP.KeyDown, txEM_Regimen.KeyDown,
            txEM_Tel.KeyDown, txEM_EMail.KeyDown,
            txCC_CarTot.KeyDown, txCC_CarBloq.KeyDown, txCC_Bloq.KeyDown, txCC_Formato.KeyDown, txCC_ManejoBloq.KeyDown,
            txCC_CarBloq1.KeyDown, txCC_CarBloq2.KeyDown, txCC_CarBloq3.KeyDown, txCC_CarBloq4.KeyDown, txCC_CarBloq5.KeyDown,
            txCC_CarBloq6.KeyDown, txCC_CarBloq7.KeyDown, txCC_CarBloq8.KeyDown, txCC_CarBloq9.KeyDown, txCC_CarBloq10.KeyDown,
            txCC_CarBloq11.KeyDown, txCC_CarBloq12.KeyDown, txCC_CarBloq13.KeyDown, txCC_CarBloq14.KeyDown, txCC_CarBloq15.KeyDown,
            txCC_CarBloq16.KeyDown, txCC_CarBloq17.KeyDown, txCC_CarBloq18.KeyDown, txCC_CarBloq19.KeyDown, txCC_CarBloq20.KeyDown,
            txCP_Num_IVA_AC.KeyDown, txCP_Nom_IVA_AC.KeyDown,
            txCP_Num_IVA_AP.KeyDown, txCP_Nom_IVA_AP.KeyDown, txCP_Num_IVA_TR.KeyDown, txCP_Nom_IVA_TR.KeyDown,
            txCP_Num_IVA_TP.KeyDown, txCP_Nom_IVA_TP.KeyDown,
            txCta_Ingresos1.KeyDown, txCta_Ingresos2.KeyDown, txCP_TipoPolPred.KeyDown, txCP_BancoAsoc.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Modifiers must equal Shift exactly, so Ctrl+Shift+Enter counts as forward, not
            ' backward.
            Dim boShiftKeyDown As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            ' Arguments are: direction, tab-stop controls only, include nested containers, wrap at
            ' the ends.
            Me.SelectNextControl(CType(Me.ActiveControl, TextBox), Not boShiftKeyDown,
                 True, True, True)
            ' Both flags are set so the Enter never reaches tx_KeyPress and is not inserted into
            ' the box.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    '============================================================================================
    Private Sub tx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _
            txEM_Tel.KeyPress, txEM_CP.KeyPress,
            txCC_CarBloq.KeyPress, txCC_CarBloq1.KeyPress, txCC_CarBloq2.KeyPress, txCC_CarBloq3.KeyPress, txCC_CarBloq4.KeyPress, txCC_CarBloq5.KeyPress,
            txCC_CarBloq6.KeyPress, txCC_CarBloq7.KeyPress, txCC_CarBloq8.KeyPress, txCC_CarBloq9.KeyPress, txCC_CarBloq10.KeyPress,
            txCC_CarBloq11.KeyPress, txCC_CarBloq12.KeyPress, txCC_CarBloq13.KeyPress, txCC_CarBloq14.KeyPress, txCC_CarBloq15.KeyPress,
            txCC_CarBloq16.KeyPress, txCC_CarBloq17.KeyPress, txCC_CarBloq18.KeyPress, txCC_CarBloq19.KeyPress, txCC_CarBloq20.KeyPress

        Dim tx As TextBox = sender
        ' Digits are always allowed. The phone box also accepts space, parentheses and hyphen; the
        ' block summary accepts space, comma, semicolon and hyphen, which txCC_CarBloq_Validating
        ' turns into separators.
        Dim suBuff As String = "0123456789"
        If tx.Name = "txEM_Tel" Then
            suBuff += " " & Chr(40) & Chr(41) & "-"
        End If
        If tx.Name = "txCC_CarBloq" Then
            suBuff += " " & ",;" & "-"
        End If
        ' Backspace, Enter, Keys.Cancel (code 3), and codes 22 and 24 bypass the filter. Only
        ' typed characters are checked here; the Validating handlers re-parse the whole text.
        If (e.KeyChar <> ChrW(Keys.Back)) And (e.KeyChar <> Convert.ToChar(Keys.Enter)) And (e.KeyChar <> Convert.ToChar(Keys.Cancel)) And (e.KeyChar <> Convert.ToChar(22)) And (e.KeyChar <> Convert.ToChar(24)) Then
            If suBuff.IndexOf(e.KeyChar) = -1 Then
                Beep()
                MsgBox("El caracter: """ & e.KeyChar & """ no es válido para el campo actual", MsgBoxStyle.Information, Me.Text)
                ' Marking the event handled discards the rejected character after the beep and
                ' message.
                e.Handled = True
            End If
        End If
    End Sub
    '============================================================================================
    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles _
            txEM_Nom.LostFocus, txEM_RFC.LostFocus, txEM_Ubic.LostFocus,
            txEM_Calle.LostFocus, txEM_NoExt.LostFocus, txEM_NoInt.LostFocus, txEM_Col.LostFocus,
            txEM_Mun.LostFocus, txEM_Cd.LostFocus, txEM_Edo.LostFocus, txEM_CP.LostFocus, txEM_Regimen.LostFocus,
            txEM_Tel.LostFocus, txEM_EMail.LostFocus,
            txCC_CarTot.LostFocus, txCC_CarBloq.LostFocus, txCC_Bloq.LostFocus, txCC_Formato.LostFocus, txCC_ManejoBloq.LostFocus,
            txCC_CarBloq1.LostFocus, txCC_CarBloq2.LostFocus, txCC_CarBloq3.LostFocus, txCC_CarBloq4.LostFocus, txCC_CarBloq5.LostFocus,
            txCC_CarBloq6.LostFocus, txCC_CarBloq7.LostFocus, txCC_CarBloq8.LostFocus, txCC_CarBloq9.LostFocus, txCC_CarBloq10.LostFocus,
            txCC_CarBloq11.LostFocus, txCC_CarBloq12.LostFocus, txCC_CarBloq13.LostFocus, txCC_CarBloq14.LostFocus, txCC_CarBloq15.LostFocus,
            txCC_CarBloq16.LostFocus, txCC_CarBloq17.LostFocus, txCC_CarBloq18.LostFocus, txCC_CarBloq19.LostFocus, txCC_CarBloq20.LostFocus,
            txCP_Num_IVA_AC.LostFocus, txCP_Nom_IVA_AC.LostFocus,
            txCP_Num_IVA_AP.LostFocus, txCP_Nom_IVA_AP.LostFocus, txCP_Num_IVA_TR.LostFocus, txCP_Nom_IVA_TR.LostFocus,
            txCP_Num_IVA_TP.LostFocus, txCP_Nom_IVA_TP.LostFocus,
            txCta_Ingresos1.LostFocus, txCta_Ingresos2.LostFocus, txCP_TipoPolPred.LostFocus, txCP_BancoAsoc.LostFocus
        Dim tx As TextBox = sender
        ' Same label resolution as tx_GotFocus; the call below clears that handler's highlight.
        Dim lb As String = "lb" & Mid(tx.Name, 3)
        If (tx.Name = "txCP_Num_IVA_AC") Or (tx.Name = "txCP_Nom_IVA_AC") Then
            lb = "lbCP_Num_IVA_AC"
        ElseIf (tx.Name = "txCP_Num_IVA_AP") Or (tx.Name = "txCP_Nom_IVA_AP") Then
            lb = "lbCP_Num_IVA_AP"
        ElseIf (tx.Name = "txCP_Num_IVA_TR") Or (tx.Name = "txCP_Nom_IVA_TR") Then
            lb = "lbCP_Num_IVA_TR"
        ElseIf (tx.Name = "txCP_Num_IVA_TP") Or (tx.Name = "txCP_Nom_IVA_TP") Then
            lb = "lbCP_Num_IVA_TP"
        End If
        Dim la As Label = tx.Parent.Controls(lb)
        pfcTx_Foco(la, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    '============================================================================================
    Private Sub txCC_Bloq_Validating(sender As Object, e As CancelEventArgs) Handles txCC_Bloq.Validating
        ' Any runtime error jumps to ErrorValidate, which clears the guard flag and keeps the
        ' focus.
        On Error GoTo ErrorValidate
        If boEnProceso Or Not boModificar Then Return
        ' Block layout is checked only when the last entry of cbCC_Formato is selected; with any
        ' other format the field is not validated.
        If cbCC_Formato.SelectedIndex <> cbCC_Formato.Items.Count - 1 Then
            Exit Sub
        End If
        ' The flag is held while the detail boxes and summary are rewritten below.
        boEnProceso = True
        'Verificar la cantidad de categorias
        If txCC_Bloq.Text <> "" Then
            If IsNumeric(txCC_Bloq.Text) Then
                Dim lnQuitar As Long = CLng(txCC_Bloq.Text)
                ' Zero or negative counts are cleared rather than rejected; an empty count skips
                ' every check on the next pass.
                If lnQuitar <= 0 Then
                    txCC_Bloq.Text = ""
                ElseIf lnQuitar > 20 Then
                    MsgBox("El valor máximo de la cantidad de bloques del número de cuenta es de 20, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
                    e.Cancel = True
                Else
                    ' CLng rounds and Format normalises, so "05" becomes "5" and "5.7" becomes
                    ' "6".
                    txCC_Bloq.Text = Format(lnQuitar, "0")
                    subVerificarCarBloqDetalle()
                    Dim suCadena As String = ""
                    Dim lnSuma As Integer = 0
                    ' Empty detail boxes among the first N get the default 3, and the summary and
                    ' total are rebuilt from them. For example, N=3 with boxes "4", "", "2" gives
                    ' "4, 3, 2" and a total of 9. Boxes beyond N are left untouched.
                    For lnCiclo As Long = 1 To lnQuitar
                        Dim nom As String = "txCC_CarBloq" & Format(lnCiclo, "0")
                        Dim tx As TextBox = panCC_CarBloq.Controls(nom)
                        If tx.Text = "" Then
                            tx.Text = "3"
                        End If
                        suCadena = suCadena & IIf(lnCiclo <> 1, ", ", "") & tx.Text
                        lnSuma = lnSuma + CInt(tx.Text)
                    Next
                    txCC_CarBloq.Text = suCadena
                    txCC_CarTot.Text = lnSuma
                End If
            Else
                MsgBox("El valor: """ & txCC_Bloq.Text & """ no es un dato válido para la cantidad de bloques del número de cuenta, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
                e.Cancel = True
            End If
        End If
        boEnProceso = False
        Exit Sub
' The error path reports the error, clears the flag and cancels, so focus stays on the field.
ErrorValidate:
        MsgBox("Error al verificar los datos de la cantidad de bloques del número de cuenta" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        boEnProceso = False
        e.Cancel = True
    End Sub
    '============================================================================================
    Private Sub txCC_CarBloq_Validating(sender As Object, e As CancelEventArgs) Handles txCC_CarBloq.Validating
        ' Re-parses the free-form summary into per-block sizes and writes each size back to its
        ' detail box.
        On Error GoTo ErrorValidate
        If boEnProceso Or Not boModificar Then Return
        If cbCC_Formato.SelectedIndex <> cbCC_Formato.Items.Count - 1 Then
            Exit Sub
        End If
        boEnProceso = True
        ' An empty or non-numeric block count makes CLng raise, which lands in ErrorValidate and
        ' cancels.
        Dim lnQ As Long = CLng(txCC_Bloq.Text)
        Dim lnSuma As Integer = 0
        ' If the text equals the control's Tag, it is replaced with the default layout "3, 2, 3"
        ' before parsing.
        If txCC_CarBloq.Text = txCC_CarBloq.Tag Then txCC_CarBloq.Text = "3, 2, 3"
        If (txCC_CarBloq.Text <> "") And (txCC_CarBloq.Text <> txCC_CarBloq.Tag) Then
            Dim suBus As String = txCC_CarBloq.Text.Trim
            ' Semicolons and hyphens become commas. The two double-space passes reduce runs of up
            ' to four spaces to one.
            suBus = Replace(suBus, ";", ",", , , CompareMethod.Text)
            suBus = Replace(suBus, "-", ",", , , CompareMethod.Text)
            suBus = Replace(suBus, "  ", " ", , , CompareMethod.Text)
            suBus = Replace(suBus, "  ", " ", , , CompareMethod.Text)
            While InStr(suBus, " ", CompareMethod.Text) > 0
                Dim lnI As Integer = InStr(suBus, " ", CompareMethod.Text)
                If IsNumeric(Mid(suBus, lnI + 1, 1)) Then
                    suBus = Mid(suBus, 1, lnI - 1) & "," & Mid(suBus, lnI + 1)
                Else
                    suBus = Mid(suBus, 1, lnI - 1) & Mid(suBus, lnI + 1)
                End If
                suBus = Trim(suBus)
            End While
            suBus = Replace(suBus, ",,", ",", , , CompareMethod.Text)
            ' If nothing usable is left, the summary is rebuilt from the detail boxes, as
            ' txCC_Bloq_Validating does.
            If (suBus = "") Or (suBus = ",") Then
                Dim suCadena As String = ""
                For lnCiclo As Long = 1 To lnQ
                    Dim nom As String = "txCC_CarBloq" & Format(lnCiclo, "0")
                    Dim tx As TextBox = panCC_CarBloq.Controls(nom)
                    If tx.Text = "" Then
                        tx.Text = "3"
                    End If
                    suCadena = suCadena & IIf(lnCiclo <> 1, ", ", "") & tx.Text
                    lnSuma = lnSuma + CInt(tx.Text)
                Next
                txCC_CarBloq.Text = suCadena
            Else
                Dim aCar As String() = Split(suBus, ",", , CompareMethod.Text)
                'Verificar si todos los bloques existen:
                If aCar.Length < lnQ Then
                    Dim lnZ = aCar.Length
                    ' Resizes to exactly lnQ elements. Slot lnCiclo, starting at the old length,
                    ' is filled from box lnCiclo+1.
                    ReDim Preserve aCar(lnQ - 1)
                    For lnCiclo As Long = lnZ To lnQ - 1
                        Dim nom As String = "txCC_CarBloq" & Format(lnCiclo + 1, "0")
                        Dim tx As TextBox = panCC_CarBloq.Controls(nom)
                        If tx.Text = "" Then
                            tx.Text = "3"
                        End If
                        aCar(lnCiclo) = tx.Text
                    Next
                End If
                Dim suCadena As String = ""
                For lnCiclo As Long = 1 To lnQ
                    Dim nom As String = "txCC_CarBloq" & Format(lnCiclo, "0")
                    Dim tx As TextBox = panCC_CarBloq.Controls(nom)
                    ' Empty or non-numeric entries are reported and replaced by 3, but the loop
                    ' continues and does not cancel.
                    If (aCar(lnCiclo - 1) = "") Or Not IsNumeric(aCar(lnCiclo - 1)) Then
                        MsgBox("El valor del campo # " & lnCiclo & " : """ & aCar(lnCiclo - 1) & """ no es un dato válido para la cantidad de caracteres en el bloque del número de cuenta, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
                        aCar(lnCiclo - 1) = "3"
                    End If
                    Dim lnCar As Long = CLng(aCar(lnCiclo - 1))
                    ' Out-of-range entries are clamped (below 1 becomes 3, above 10 becomes 10)
                    ' and accepted with a message. The per-box validator cancels instead. The
                    ' message shows the value after it was replaced.
                    If lnCar < 1 Then
                        aCar(lnCiclo - 1) = "3"
                        MsgBox("El valor del campo # " & lnCiclo & " : """ & aCar(lnCiclo - 1) & """ no es un dato válido para la cantidad de caracteres en el bloque del número de cuenta, el valor mínimo es de 1 caracter, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
                    ElseIf lnCar > 10 Then
                        aCar(lnCiclo - 1) = "10"
                        MsgBox("El valor del campo # " & lnCiclo & " : """ & aCar(lnCiclo - 1) & """ no es un dato válido para la cantidad de caracteres en el bloque del número de cuenta, el valor máxmimo es de 10 caracteres, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
                    End If
                    tx.Text = aCar(lnCiclo - 1)
                    suCadena = suCadena & IIf(lnCiclo <> 1, ", ", "") & tx.Text
                    lnSuma = lnSuma + CInt(tx.Text)
                Next
                ' The summary is rewritten only when the rebuilt text differs from it.
                If txCC_CarBloq.Text <> suCadena Then
                    txCC_CarBloq.Text = suCadena
                End If
            End If
        ElseIf txCC_Bloq.Text <> "" Then
            'Leer los valores del detalle y desplegarlos
            Dim suCadena As String = ""
            ' The summary is empty (or still the Tag text) and a count exists, so it is rebuilt
            ' from the boxes. A box holding the Tag text becomes 2 in position 2 and 3 elsewhere,
            ' giving the 3, 2, 3 pattern.
            For lnCiclo As Long = 1 To lnQ
                Dim nom As String = "txCC_CarBloq" & Format(lnCiclo, "0")
                Dim tx As TextBox = panCC_CarBloq.Controls(nom)
                If (tx.Text = "") Or (tx.Text = txCC_CarBloq.Tag) Then
                    If (tx.Text = txCC_CarBloq.Tag) And (lnCiclo = 2) Then
                        tx.Text = "2"
                    Else
                        tx.Text = "3"
                    End If
                End If
                suCadena = suCadena & IIf(lnCiclo <> 1, ", ", "") & tx.Text
                lnSuma = lnSuma + CInt(tx.Text)
            Next
            txCC_CarBloq.Text = suCadena
        End If
        ' The total is the sum of the first lnQ block sizes, whichever branch built them.
        txCC_CarTot.Text = lnSuma
        boEnProceso = False
        Exit Sub
ErrorValidate:
        MsgBox("Error al verificar los datos de la cantidad de caracteres por bloque del número de cuenta" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        ' Resume clears the error state before the shared exit clears the flag and cancels.
        Resume SalidaErrorValidate
SalidaErrorValidate:
        boEnProceso = False
        e.Cancel = True
    End Sub
    '============================================================================================
    Private Sub txCC_CarBloqDetalle_Validating(sender As Object, e As CancelEventArgs) Handles _
                txCC_CarBloq1.Validating, txCC_CarBloq2.Validating, txCC_CarBloq3.Validating, txCC_CarBloq4.Validating, txCC_CarBloq5.Validating,
                txCC_CarBloq6.Validating, txCC_CarBloq7.Validating, txCC_CarBloq8.Validating, txCC_CarBloq9.Validating, txCC_CarBloq10.Validating,
                txCC_CarBloq11.Validating, txCC_CarBloq12.Validating, txCC_CarBloq13.Validating, txCC_CarBloq14.Validating, txCC_CarBloq15.Validating,
                txCC_CarBloq16.Validating, txCC_CarBloq17.Validating, txCC_CarBloq18.Validating, txCC_CarBloq19.Validating, txCC_CarBloq20.Validating
        ' Validates a single detail box, then rebuilds the summary and total from all of the first
        ' lnQ boxes.
        On Error GoTo ErrorValidate
        If boEnProceso Or Not boModificar Then Return
        If cbCC_Formato.SelectedIndex <> cbCC_Formato.Items.Count - 1 Then
            Exit Sub
        End If
        boEnProceso = True
        Dim tx As TextBox = sender
        ' The block number is the name's suffix after "txCC_CarBloq"; for example, txCC_CarBloq12
        ' gives 12.
        Dim lcBloque As String = Mid(tx.Name, Len(txCC_CarBloq.Name) + 1)
        Dim lnBloq As Integer = CInt(lcBloque)
        Dim lnQ As Long = CLng(txCC_Bloq.Text)
        If tx.Text <> "" Then
            If IsNumeric(tx.Text) Then
                Dim lnNum As Integer = CInt(tx.Text)
                ' Unlike the summary parser, out-of-range sizes here are not clamped; focus stays
                ' until the value is between 1 and 10.
                If lnNum <= 0 Then
                    MsgBox("El valor mínimo de la cantidad de caracteres en el bloque " & lnBloq & " del número de cuenta es de 1, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
                    e.Cancel = True
                ElseIf lnNum > 10 Then
                    MsgBox("El valor máximo de la cantidad de caracteres en el bloque " & lnBloq & " del número de cuenta es de 10, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
                    e.Cancel = True
                Else
                    Dim suCadena As String = ""
                    Dim lnSuma As Integer = 0
                    ' Only boxes 1..lnQ enter the summary and total; an edited box beyond the
                    ' count changes neither.
                    For lnCiclo As Long = 1 To lnQ
                        Dim nom As String = "txCC_CarBloq" & Format(lnCiclo, "0")
                        Dim txC As TextBox = panCC_CarBloq.Controls(nom)
                        If txC.Text = "" Then
                            txC.Text = "3"
                        End If
                        suCadena = suCadena & IIf(lnCiclo <> 1, ", ", "") & txC.Text
                        lnSuma = lnSuma + CInt(txC.Text)
                    Next
                    txCC_CarBloq.Text = suCadena
                    txCC_CarTot.Text = lnSuma
                End If
            Else
                MsgBox("El valor: """ & tx.Text & """ no es un dato válido para la cantidad de caracteres en el bloque " & lnBloq & " del número de cuenta, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
                e.Cancel = True
            End If
        Else
            ' An emptied box gets its value back from the summary, split on ", " (the separator
            ' every builder writes). A block number beyond the summary's entries raises and
            ' cancels through ErrorValidate.
            Dim aCar As String() = Split(txCC_CarBloq.Text, ", ", , CompareMethod.Text)
            tx.Text = aCar(lnBloq - 1)
        End If
        boEnProceso = False
        Exit Sub
ErrorValidate:
        MsgBox("Error al verificar los datos de la cantidad de caracteres por bloque del número de cuenta" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Resume SalidaErrorValidate
SalidaErrorValidate:
        boEnProceso = False
        e.Cancel = True
    End Sub
    '============================================================================================
    Private Sub txEM_Ubic_DoubleClick(sender As Object, e As EventArgs) Handles txEM_Ubic.DoubleClick
        ' Opening the location works only outside edit mode, so a double-click while editing does
        ' not leave the form.
        If boModificar Then Exit Sub
        ' The text goes through modACE_Comun.pfwPath_Dir; an empty result means nothing is opened.
        Dim suPath As String = modACE_Comun.pfwPath_Dir(txEM_Ubic.Text)
        If suPath = "" Then Exit Sub
        pfw_Archivo_Abrir(suPath)
    End Sub
    '============================================================================================
    Private Sub txEM_RFC_Validating(sender As Object, e As CancelEventArgs) Handles txEM_RFC.Validating
        ' With Resume Next, a failure inside either RFC helper does not stop the handler, so the
        ' flag is always cleared at the end.
        On Error Resume Next
        If boEnProceso Or Not boModificar Then Return
        boEnProceso = True
        If txEM_RFC.Text <> "" Then
            ' CS_RFC is tried first and CS_RFC_Empl second. The RFC is rejected only when both
            ' return empty; otherwise the returned string replaces the typed text.
            Dim suRFC As String = CS_RFC(txEM_RFC.Text)
            If suRFC = "" Then
                suRFC = CS_RFC_Empl(txEM_RFC.Text)
                If suRFC = "" Then
                    MsgBox("El R.F.C. está mal capturado, Favor de Verificar...",
                         MsgBoxStyle.Critical, Me.Text)
                    e.Cancel = True
                End If
            End If
            If suRFC <> "" Then txEM_RFC.Text = suRFC
        End If
        boEnProceso = False
    End Sub
    '============================================================================================
    Private Sub txEM_CP_Validating(sender As Object, e As CancelEventArgs) Handles txEM_CP.Validating
        If boEnProceso Or Not boModificar Then Return
        boEnProceso = True
        If txEM_CP.Text <> "" Then
            Dim lnNum As Long
            Try
                ' Non-numeric text makes CLng throw. The catch must clear the flag itself because
                ' Return skips the normal exit.
                lnNum = CLng(txEM_CP.Text)
            Catch ex As Exception
                MsgBox("El valor: """ & txEM_CP.Text & """ no es un dato válido para el código postal, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
                e.Cancel = True
                boEnProceso = False
                Return
            End Try
            ' A zero value clears the field. Otherwise it is padded to five digits, so "6600"
            ' becomes "06600"; longer numbers are kept whole.
            If lnNum = 0 Then
                txEM_CP.Text = ""
            Else
                txEM_CP.Text = Format(lnNum, "00000")
            End If
        End If
        boEnProceso = False
    End Sub
    '============================================================================================
End Class

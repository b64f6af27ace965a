' Displays or edits one payment of a policy's payment complement: cheque, transfer or another
' payment method, with the issuing and destination banks, currency and exchange rate. Load unpacks
' a "||"-separated request from modACE_Comun.gsTexto. It then either seeds a new payment from that
' request or asks the calling form (frmPol_Alta or frmPol_Cons) for an existing one through
' subDatosPagos. subCtrIni binds the catalog combos and copies the payment into the controls;
' subVerifEstado sets each control's visibility and editability from iEstado, the payment form and
' the currency; subCambiarFormaPago resizes the panels and the form to match. Saving packs the
' controls into a 17-slot array and hands it back through the same subDatosPagos call, while
' boEnProceso lets the handlers ignore events raised during loading or validation.
Imports System.ComponentModel

Public Class frmPol_SAT_Pago
    ''' <summary>
    ''' Set during Load and while a validation routine runs; the change and validation handlers exit
    ''' early while it is True, so changes made by code are not taken as user edits.
    ''' </summary>
    Private boEnProceso As Boolean 'Para saber si se está ejecutando algun evento Si|No
    ''' <summary>
    ''' Besides 0 and 1, Load sets 2 when the payment is new (negative iSAT_Pago); the payment-form
    ''' combo is shown only in state 2, and subVerifEstado treats any value above 0 as editable.
    ''' </summary>
    Private iEstado As Integer 'Estado en el que se encuentra la pantlla 0=Consulta.  1=Modificación [datos]
    ''' <summary>
    ''' Read from the request; when it is 0, Modificar, Guardar and Deshacer stay disabled, so the
    ''' screen can only be viewed.
    ''' </summary>
    Private iEstadoForm As Integer 'Estado original con el que llega la pantalla
    ''' <summary>
    ''' Payment being shown: filled by Load, copied into the controls by subCtrIni and passed to the
    ''' amount and rate validators.
    ''' </summary>
    Private aPago As modDef.Pol_Compl_Pagos
    ''' <summary>
    ''' A negative value means a new payment; otherwise it is passed back to the origin form to
    ''' identify the entry.
    ''' </summary>
    Private iSAT_Pago As Integer ' Id del elemento de la lista que se va a cargar en pantalla
    ''' <summary>
    ''' Only "frmPol_Alta" routes the exchange to frmPol_Alta; any other value makes it go to
    ''' frmPol_Cons.
    ''' </summary>
    Private sFormOrigen As String ' Formulario de origen
    ''' <summary>
    ''' Compared against "BANE.A" to decide whether the foreign issuing-bank field is shown,
    ''' editable and kept.
    ''' </summary>
    Private sTipoBanco As String ' Tipo de banco. BAN.A|BANE.A
    ''' <summary>
    ''' Policy date: seeds a new payment's date and is passed to the date validator.
    ''' </summary>
    Private fPoliza As Date
    ''' <summary>
    ''' Handed back unchanged to the origin form when saving.
    ''' </summary>
    Private iRenglon As Integer
    ''' <summary>
    ''' Together with iEstado and iEstadoForm, decides in subVerifEstado whether Guardar is enabled;
    ''' Load sets it True, so saving is available as soon as editing starts.
    ''' </summary>
    Private boModifcaciones As Boolean

    ''' <summary>
    ''' Highlights the caption label of the focused combo, found by name: "cb" becomes "lb" and a
    ''' trailing 1 or 2 is dropped. So cbBAN_Datos1 and cbBAN_Datos2 both map to lbBAN_Datos,
    ''' cbBAN_Datos3 maps to lbBAN_Datos3, and cbFormaPago maps to lbFormaPago.
    ''' </summary>
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbFormaPago.GotFocus, cbBAN_Datos1.GotFocus, cbBAN_Datos2.GotFocus,
        cbBAN_Datos3.GotFocus, cbBAND_Datos1.GotFocus, cbBAND_Datos2.GotFocus, cbBAND_Datos3.GotFocus, cbCH_Moneda.GotFocus, cbMP_MetodoPago.GotFocus

        Dim cb As ComboBox = sender
        Dim sName As String = "lb" & Mid(cb.Name, 3)
        If Mid(sName, sName.Length) = "1" Or Mid(sName, sName.Length) = "2" Then sName = Mid(sName, 1, sName.Length - 1)
        Dim lb As Label = CType(cb.Parent.Controls(sName), Label)
        modACE_Comun.pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Makes Enter act like Tab among the combos and Shift+Enter like Shift+Tab; suppressing the
    ''' key press keeps Enter from reaching the combo itself.
    ''' </summary>
    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbFormaPago.KeyDown, cbBAN_Datos1.KeyDown, cbBAN_Datos2.KeyDown,
        cbBAN_Datos3.KeyDown, cbBAND_Datos1.KeyDown, cbBAND_Datos2.KeyDown, cbBAND_Datos3.KeyDown, cbCH_Moneda.KeyDown, cbMP_MetodoPago.KeyDown

        If e.KeyCode = Keys.Enter Then
            Dim Shift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            ' Arguments: forward unless Shift is held, tab stops only, nested containers included,
            ' wrap around at the ends.
            SelectNextControl(CType(ActiveControl, ComboBox), Not Shift, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    ''' <summary>
    ''' Returns the caption label, found with the same name mapping as cb_GotFocus, to the "Neg"
    ''' style.
    ''' </summary>
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbFormaPago.LostFocus, cbBAN_Datos1.LostFocus, cbBAN_Datos2.LostFocus,
        cbBAN_Datos3.LostFocus, cbBAND_Datos1.LostFocus, cbBAND_Datos2.LostFocus, cbBAND_Datos3.LostFocus, cbCH_Moneda.LostFocus, cbMP_MetodoPago.LostFocus

        Dim cb As ComboBox = sender
        Dim sName As String = "lb" & Mid(cb.Name, 3)
        If Mid(sName, sName.Length) = "1" Or Mid(sName, sName.Length) = "2" Then sName = Mid(sName, 1, sName.Length - 1)
        Dim lb As Label = CType(cb.Parent.Controls(sName), Label)
        modACE_Comun.pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Any selection change in the destination-bank or payment-method combos enables Guardar. This
    ''' handler does not check iEstado or boEnProceso; subVerifEstado recomputes the button state
    ''' after loading.
    ''' </summary>
    Private Sub cb_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbBAND_Datos1.SelectedValueChanged, cbBAND_Datos2.SelectedValueChanged,
        cbBAND_Datos3.SelectedValueChanged, cbMP_MetodoPago.SelectedValueChanged

        If Not cmdGuardar.Enabled Then
            cmdGuardar.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Counts only user changes made while editing. The currency decides whether the amount and
    ''' exchange rate fields are shown, so the control states are recomputed.
    ''' </summary>
    Private Sub cbCH_Moneda_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbCH_Moneda.SelectedValueChanged

        If iEstado = 0 Or boEnProceso Then Exit Sub

        boModifcaciones = True

        Call subVerifEstado()
    End Sub
    ''' <summary>
    ''' A change of payment form rebuilds the panel layout and then the control states; both read
    ''' cbFormaPago.SelectedValue.
    ''' </summary>
    Private Sub cbFormaPago_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbFormaPago.SelectedValueChanged
        If iEstado = 0 Or boEnProceso Then Exit Sub

        boModifcaciones = True

        Call subCambiarFormaPago()
        Call subVerifEstado()
    End Sub
    ''' <summary>
    ''' Copies the whole text of the focused control; empty or null text only beeps and leaves the
    ''' clipboard untouched.
    ''' </summary>
    Private Sub cmdCopiar_Click(sender As Object, e As EventArgs) Handles cmdCopiar.Click
        If ActiveControl.Text Is Nothing OrElse ActiveControl.Text = "" Then
            Beep()
            Exit Sub
        End If

        Call Clipboard.Clear()
        Call Clipboard.SetText(ActiveControl.Text)
    End Sub
    ''' <summary>
    ''' Works like copy, then clears the text only if the control is enabled, so disabled fields
    ''' keep their value.
    ''' </summary>
    Private Sub cmdCortar_Click(sender As Object, e As EventArgs) Handles cmdCortar.Click
        If ActiveControl.Text Is Nothing OrElse ActiveControl.Text = "" Then
            Beep()
            Exit Sub
        End If

        Call Clipboard.Clear()
        Call Clipboard.SetText(ActiveControl.Text)
        If ActiveControl.Enabled Then ActiveControl.Text = ""
    End Sub
    ''' <summary>
    ''' Closes without calling subDatosPagos, so nothing typed is sent back to the origin form.
    ''' </summary>
    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        Call Me.Close()
    End Sub
    ''' <summary>
    ''' Packs the screen into the 17-slot layout that Load reads back from subDatosPagos (0 IdCompl
    ''' through 16 destination account). It passes the array with iSAT_Pago, the current iEstado and
    ''' iRenglon to the origin form, then closes. Nothing happens in consult mode.
    ''' </summary>
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        If iEstado = 0 Then Exit Sub

        Const cFormatoISO As String = "FT"
        Dim aDatos(16) As String

        aDatos(0) = aPago.IdCompl
        aDatos(1) = aPago.IdCtaBan
        aDatos(2) = cbFormaPago.SelectedValue
        ' The payment-method code is fixed for cheque (01) and transfer (02); only "other methods"
        ' takes it from the method combo.
        If cbFormaPago.SelectedValue = "CH" Then
            aDatos(3) = "01"
        ElseIf cbFormaPago.SelectedValue = "TR" Then
            aDatos(3) = "02"
        Else
            aDatos(3) = cbMP_MetodoPago.SelectedValue
        End If
        aDatos(4) = txCH_Num.Text
        aDatos(5) = txCH_RFC.Text
        aDatos(6) = txCH_Benef.Text
        ' The typed date is parsed with CVFecha and reformatted with the "FT" format before it is
        ' stored.
        aDatos(7) = modACE_Comun.pffFecha(modACE_Comun.CVFecha(txCH_Fecha.Text), cFormatoISO, True)
        aDatos(9) = cbCH_Moneda.SelectedValue
        ' For foreign currency the typed amount and rate are stored. For MXN the amount is the
        ' policy amount from txImporte and the rate is forced to 1; e.g. importe 1,500.00 in MXN
        ' stores 1500 and "1".
        If cbCH_Moneda.SelectedValue <> "MXN" Then
            aDatos(8) = modACE_Comun.CVDoble(txCH_Monto.Text)
            aDatos(10) = modACE_Comun.CVDoble(txCH_TipoCambio.Text)
        Else
            aDatos(8) = modACE_Comun.CVDoble(txImporte.Text)
            aDatos(10) = "1"
        End If
        aDatos(11) = cbBAN_Datos1.SelectedValue
        aDatos(12) = txBANE_Datos.Text
        aDatos(13) = txBAN_NumCta.Text
        aDatos(14) = cbBAND_Datos1.SelectedValue
        aDatos(15) = txBANED_Datos.Text
        aDatos(16) = txBAND_NumCta.Text

        ' This is the same call Load uses with zeros to read a payment; here it carries the
        ' current state and the row number.
        If sFormOrigen = "frmPol_Alta" Then
            Call frmPol_Alta.subDatosPagos(aDatos, iSAT_Pago, iEstado, iRenglon)
        Else
            Call frmPol_Cons.subDatosPagos(aDatos, iSAT_Pago, iEstado, iRenglon)
        End If

        Call Me.Close()
    End Sub
    ''' <summary>
    ''' Switches from consult (0) to edit (1) only when the screen was opened with a non-zero
    ''' iEstadoForm; from state 1 or 2 it does nothing.
    ''' </summary>
    Private Sub cmdModificar_Click(sender As Object, e As EventArgs) Handles cmdModificar.Click
        If iEstado <> 0 Or iEstadoForm = 0 Then Exit Sub

        iEstado = 1
        Call subVerifEstado()
    End Sub
    ''' <summary>
    ''' Replaces the focused control's whole text with the clipboard text, but only if the control
    ''' is enabled.
    ''' </summary>
    Private Sub cmdPegar_Click(sender As Object, e As EventArgs) Handles cmdPegar.Click
        If ActiveControl.Enabled Then ActiveControl.Text = Clipboard.GetText()
    End Sub
    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Call Me.Close()
    End Sub
    Private Sub frmPol_SAT_Pago_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
    End Sub
    ''' <summary>
    ''' The request is a string of fields separated by "||", with the form's own name first. Indexes
    ''' 1 to 15 are read below, so a shorter request raises an error that is reported before
    ''' closing. On any failure, the Salir path clears gsTexto and starts Timer1, which closes the
    ''' form after Load has returned.
    ''' </summary>
    Private Sub frmPol_SAT_Pago_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo Err_Form_Load

        boEnProceso = True

        ' The request must be addressed to this form, e.g. a gsTexto beginning with
        ' "frmPol_SAT_Pago||"; anything else closes the screen without loading.
        If Mid(modACE_Comun.gsTexto, 1, Me.Name.Length) <> Me.Name Then
            GoTo Salir
        End If

        Dim sDatosAux() As String = Split(modACE_Comun.gsTexto, "||")
        sFormOrigen = sDatosAux(1)
        txTipoPoliza.Text = sDatosAux(2)
        sTipoBanco = sDatosAux(8)
        ' Numeric fields are converted implicitly; a non-numeric value jumps to Err_Form_Load.
        iSAT_Pago = sDatosAux(9)
        fPoliza = modACE_Comun.CVFechaT(sDatosAux(10))
        iRenglon = sDatosAux(12)
        iEstadoForm = sDatosAux(15)

        ' Starts from a default record that carries the policy date; the branch below overwrites
        ' it either from the request or from the origin form.
        aPago = New modDef.Pol_Compl_Pagos(-1, 0, "CH", "98", "", "", "", fPoliza, 0, "MXN", 1, "", "", "", "", "", "")
        If iSAT_Pago < 0 Then 'Cargar los datos de pantalla
            iEstado = 2

            aPago.IdCtaBan = sDatosAux(3)
            ' A "-" in field 4, which is also shown in txCta, selects "other methods"; any other
            ' value selects cheque.
            aPago.TipoCompl = IIf(sDatosAux(4) = "-", "OM", "CH")
            aPago.TipoFormaPago = "01"
            aPago.Monto = modACE_Comun.CVDoble(sDatosAux(11))
            aPago.BanEmisNal = sDatosAux(6)
            ' The foreign issuing bank is kept only when the bank type is not "BAN.A".
            aPago.BanEmisExt = IIf(sTipoBanco = "BAN.A", "", sDatosAux(5))
            aPago.CtaOri = sDatosAux(7)
            aPago.Nombre = sDatosAux(13)
            aPago.RFC = sDatosAux(14)
        Else
            iEstado = 0

            ' For an existing payment, the origin form is called with state 0 and row 0 to fill
            ' aDatos. The 17 reads below expect it back with indexes 0 to 16, in the order
            ' cmdGuardar writes them.
            Dim aDatos(-1) As String
            If sFormOrigen = "frmPol_Alta" Then
                Call frmPol_Alta.subDatosPagos(aDatos, iSAT_Pago, 0, 0)
            Else
                Call frmPol_Cons.subDatosPagos(aDatos, iSAT_Pago, 0, 0)
            End If

            aPago.IdCompl = aDatos(0)
            aPago.IdCtaBan = aDatos(1)
            aPago.TipoCompl = aDatos(2)
            aPago.TipoFormaPago = aDatos(3)
            aPago.NumDoc = aDatos(4)
            aPago.RFC = aDatos(5)
            aPago.Nombre = aDatos(6)
            aPago.Fecha = aDatos(7)
            aPago.Monto = aDatos(8)
            aPago.Moneda = aDatos(9)
            aPago.TipoCmbio = aDatos(10)
            aPago.BanEmisNal = aDatos(11)
            aPago.BanEmisExt = aDatos(12)
            aPago.CtaOri = aDatos(13)
            aPago.BancoDestNal = aDatos(14)
            aPago.BancoDestExt = aDatos(15)
            aPago.CtaDest = aDatos(16)
        End If

        ' The account and amount text always come from the request, even for an existing payment.
        txCta.Text = sDatosAux(4) & "  " & sDatosAux(5)
        txImporte.Text = modACE_Comun.pffNum(modACE_Comun.CVDoble(sDatosAux(11)), "MilesF2", 0)
        ' Guardar starts enabled with boModifcaciones True; subVerifEstado, called at the end of
        ' subCtrIni, sets the final state.
        cmdGuardar.Enabled = True
        boModifcaciones = True

        ' subCtrIni returns True on any failure, which routes to the closing path; boEnProceso is
        ' cleared only on success.
        If subCtrIni() Then
            GoTo Salir
        End If

        boEnProceso = False

        Exit Sub

Err_Form_Load:
        Call MsgBox("Error al verificar los datos del pago de la póliza" & vbCrLf &
                    "Error # " & Err.Number & "; " & Err.Description,
                    MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Text)
        Resume Salir

Salir:
        ' Reached only on failure, because the success path exits before this label.
        modACE_Comun.gsTexto = ""

        ' Closing is deferred 100 ms through Timer1 instead of calling Close inside Load.
        Timer1.Interval = 100
        Timer1.Enabled = True
    End Sub
    ''' <summary>
    ''' The timer is started only by Load's failure path, so this tick closes a screen that could
    ''' not be loaded.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Call Me.Close()
    End Sub
    ''' <summary>
    ''' Highlights the caption label named like the text box, with "tx" replaced by "lb" (txCH_Num
    ''' maps to lbCH_Num). Unlike the combo version, no trailing digit is removed, and the text box
    ''' itself is also passed to pfcTx_Foco.
    ''' </summary>
    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txTipoPoliza.GotFocus, txBAN_NumCta.GotFocus, txBAN_Datos1.GotFocus, txBAN_Datos2.GotFocus, txBAN_Datos3.GotFocus,
    txBANE_Datos.GotFocus, txFormaPago.GotFocus, txCta.GotFocus, txCH_Moneda.GotFocus, txCH_Num.GotFocus, txCH_Fecha.GotFocus, txCH_Benef.GotFocus, txCH_RFC.GotFocus,
    txCH_Monto.GotFocus, txCH_TipoCambio.GotFocus, txBANED_Datos.GotFocus, txBAND_Datos1.GotFocus, txBAND_Datos2.GotFocus, txBAND_Datos3.GotFocus,
    txImporte.GotFocus, txMP_MetodoPago.GotFocus

        Dim tx As TextBox = sender
        Dim sName As String = "lb" & Mid(tx.Name, 3)
        Dim lb As Label = CType(tx.Parent.Controls(sName), Label)
        modACE_Comun.pfcTx_Foco(lb, "Az2", True, tx, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Same Enter and Shift+Enter navigation as cb_KeyDown, starting from the active control.
    ''' </summary>
    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txTipoPoliza.KeyDown, txBAN_NumCta.KeyDown, txBAN_Datos1.KeyDown, txBAN_Datos2.KeyDown, txBAN_Datos3.KeyDown,
    txBANE_Datos.KeyDown, txFormaPago.KeyDown, txCta.KeyDown, txCH_Moneda.KeyDown, txCH_Num.KeyDown, txCH_Fecha.KeyDown, txCH_Benef.KeyDown, txCH_RFC.KeyDown,
    txCH_Monto.KeyDown, txCH_TipoCambio.KeyDown, txBANED_Datos.KeyDown, txBAND_Datos1.KeyDown, txBAND_Datos2.KeyDown, txBAND_Datos3.KeyDown,
    txImporte.KeyDown, txMP_MetodoPago.KeyDown

        If e.KeyCode = Keys.Enter Then
            Dim Shift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            SelectNextControl(ActiveControl, Not Shift, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    ''' <summary>
    ''' Filters typing in the date, amount and rate fields, but only while editing. All three accept
    ''' digits; the date also accepts comma, slash, hyphen, space and letters, and the numbers
    ''' accept only hyphen and period. Characters 8, 13, 3, 22 and 24 (backspace, Enter, Ctrl+C,
    ''' Ctrl+V, Ctrl+X) always pass. E.g. typing "a" or "," in txCH_Monto beeps, shows a message and
    ''' is dropped through e.Handled.
    ''' </summary>
    Private Sub tx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txCH_TipoCambio.KeyPress, txCH_Monto.KeyPress, txCH_Fecha.KeyPress

        Dim tx As TextBox = sender

        If iEstado = 0 Then
            Exit Sub
        End If

        Dim Caracteres As String = "0123456789"
        If tx.Name = txCH_Fecha.Name Then
            Caracteres &= ","
            Caracteres &= "/- "
            Caracteres &= "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            Caracteres &= LCase("ABCDEFGHIJKLMNOPQRSTUVWXYZ")
        Else
            Caracteres &= "-."
        End If

        If Not e.KeyChar = ChrW(8) And Not e.KeyChar = Convert.ToChar(13) And Not e.KeyChar = Convert.ToChar(3) _
            And Not e.KeyChar = Convert.ToChar(22) And Not e.KeyChar = Convert.ToChar(24) Then
            If Caracteres.IndexOf(e.KeyChar) = -1 Then
                Call Beep()
                Call MsgBox("El caracter: " & Chr(34) & e.KeyChar & Chr(34) & " no es válido para el campo actual", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Text)
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the caption label, found with the same name mapping as tx_GotFocus, to the "Neg"
    ''' style.
    ''' </summary>
    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txTipoPoliza.LostFocus, txBAN_NumCta.LostFocus, txBAN_Datos1.LostFocus, txBAN_Datos2.LostFocus, txBAN_Datos3.LostFocus,
    txBANE_Datos.LostFocus, txFormaPago.LostFocus, txCta.LostFocus, txCH_Moneda.LostFocus, txCH_Num.LostFocus, txCH_Fecha.LostFocus, txCH_Benef.LostFocus, txCH_RFC.LostFocus,
    txCH_Monto.LostFocus, txCH_TipoCambio.LostFocus, txBANED_Datos.LostFocus, txBAND_Datos1.LostFocus, txBAND_Datos2.LostFocus, txBAND_Datos3.LostFocus,
    txImporte.LostFocus, txMP_MetodoPago.LostFocus

        Dim tx As TextBox = sender
        Dim sName As String = "lb" & Mid(tx.Name, 3)
        Dim lb As Label = CType(tx.Parent.Controls(sName), Label)
        modACE_Comun.pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Non-empty text in the number, RFC or beneficiary field marks the payment modified. If
    ''' Guardar is still disabled, the control states are recomputed so it can become enabled.
    ''' txCH_RFC also has its own Validating handler below.
    ''' </summary>
    Private Sub tx_Validating(sender As Object, e As CancelEventArgs) Handles txCH_Num.Validating, txCH_RFC.Validating, txCH_Benef.Validating
        If sender.text <> "" Then
            If Not cmdGuardar.Enabled Then
                boModifcaciones = True
                Call subVerifEstado()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skipped during loading. The validator checks the date against fixed minimum and maximum date
    ''' literals, returns two flags and takes boEnProceso, which is cleared again afterwards. Focus
    ''' stays in the field only when iDiaFeriado is set; bCheckDiaFest alone lets it leave.
    ''' </summary>
    Private Sub txCH_Fecha_Validating(sender As Object, e As CancelEventArgs) Handles txCH_Fecha.Validating
        If boEnProceso Then Exit Sub
        Dim iDiaFeriado As Boolean = False
        Dim bCheckDiaFest As Boolean = False

        Dim dFecha As Date = modACE_Comun.pfcTB_Fecha_Validar(txCH_Fecha,
                                fPoliza,
                                "FSL", #12/31/2030#,
                                #1/1/1990#,
                                "La fecha máxima de la cheque es del " & modACE_Comun.pffFecha(modDef.AP_Ejercicio_PerFin, "FSL", True),
                                "La fecha mínima de la cheque es del " & modACE_Comun.pffFecha(modDef.AP_Ejercicio_PerInicio, "FSL", True),
                                Text,
                                iDiaFeriado,
                                bCheckDiaFest,
                                fPoliza,
                                boEnProceso,
                                False)
        boEnProceso = False
        If bCheckDiaFest Or iDiaFeriado Then
            e.Cancel = iDiaFeriado
        End If

    End Sub
    ''' <summary>
    ''' Skipped during loading. Accepts 0 to 99,999,999,999.99 with "Mil2" formatting; the field
    ''' keeps focus only when the validator sets bAcept, and bTieneDecimales alone does not cancel.
    ''' </summary>
    Private Sub txCH_Monto_Validating(sender As Object, e As CancelEventArgs) Handles txCH_Monto.Validating
        If boEnProceso Then Exit Sub
        Dim bAcept As Boolean = False
        Dim bTieneDecimales As Boolean = False
        Dim dMonto As Double = modACE_Comun.pfcTB_Num_Validar(txCH_Monto,
                                        aPago.Monto,
                                        "Mil2", False,
                                        99999999999.99,
                                        0,
                                        "El valor máximo para el campo del monto de la operación es de 99,999,999,999.99",
                                        "El valor mínimo de la operacion es de cero",
                                        Text,
                                        bAcept,
                                        bTieneDecimales,
                                        boEnProceso,
                                        1)
        boEnProceso = False
        If bTieneDecimales Or bAcept Then
            e.Cancel = bAcept
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Normalises the RFC: CS_RFC is tried first, then CS_RFC_Empl, and a non-empty result replaces
    ''' the text and marks the payment modified. When both return empty the user is asked; any
    ''' answer other than Yes keeps focus in the field, while Yes lets the unchanged text through.
    ''' boEnProceso blocks re-entry while the message box is open.
    ''' </summary>
    Private Sub txCH_RFC_Validating(sender As Object, e As CancelEventArgs) Handles txCH_RFC.Validating
        If boEnProceso Or iEstado = 0 Or Not txCH_RFC.Enabled Then Exit Sub

        boEnProceso = True

        If txCH_RFC.Text <> "" Then
            Dim sRFC As String = modACE_Comun.CS_RFC(txCH_RFC.Text)
            If sRFC = "" Then
                sRFC = modACE_Comun.CS_RFC_Empl(txCH_RFC.Text)
                If sRFC = "" Then
                    If Not MsgBox("El R.F.C. está mal capturado, ¿ Desea validar este dato ?",
                                MsgBoxStyle.YesNo + MsgBoxStyle.Critical, Me.Text) = MsgBoxResult.Yes Then
                        e.Cancel = True
                    End If
                End If
            End If

            If sRFC <> "" Then
                txCH_RFC.Text = sRFC

                boModifcaciones = True
                Call subVerifEstado()
            End If
        End If

        boEnProceso = False
    End Sub
    ''' <summary>
    ''' Follows the amount pattern, with a range of 0.0001 to 99,999,999,999.99999 and five-decimal
    ''' "Mil5" formatting; it cancels only on bAcept.
    ''' </summary>
    Private Sub txCH_TipoCambio_Validating(sender As Object, e As CancelEventArgs) Handles txCH_TipoCambio.Validating
        If boEnProceso Then Exit Sub
        Dim bAcept As Boolean = False
        Dim bTieneDecimales As Boolean = False
        Dim dTipoCambio As Double = modACE_Comun.pfcTB_Num_Validar(txCH_TipoCambio,
                                        aPago.TipoCmbio,
                                        "Mil5", False,
                                        99999999999.99999,
                                        0.0001,
                                        "El valor máximo para el campo del tipo de cambio de la operación es de 99,999,999,999.99",
                                        "El valor mínimo del tipo de cambio de la operacion es de 0.00001",
                                        Text,
                                        bAcept,
                                        bTieneDecimales,
                                        boEnProceso,
                                        1)
        boEnProceso = False
        If bTieneDecimales Or bAcept Then
            e.Cancel = bAcept
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Binds the catalog combos, then copies aPago into the combos and text boxes. True means
    ''' failure: a catalog loader returning True or any runtime error ends at Salir, while the
    ''' normal path leaves by Exit Function with the default False.
    ''' </summary>
    Private Function subCtrIni() As Boolean
        On Error GoTo Err_subCtrIni

        'Forma de pago
        Dim lstFormaPago As New List(Of modDef.ComboListStr)
        lstFormaPago.Add(New modDef.ComboListStr("CH", "Cheque"))
        lstFormaPago.Add(New modDef.ComboListStr("TR", "Transferencia"))
        lstFormaPago.Add(New modDef.ComboListStr("OM", "Otros métodos de pago"))

        ' Each item carries an id and a name; the id (CH, TR or OM) is the value the rest of the
        ' form compares against.
        cbFormaPago.DataSource = lstFormaPago
        cbFormaPago.DisplayMember = "name"
        cbFormaPago.ValueMember = "id"

        'Bancos
        Dim DT As DataSet = New DataSet

        If modEMA.pfrSAT_Bancos_DataSet(DT, True) Then
            Return True
        End If

        'Datos del cheque
        cbBAN_Datos1.DisplayMember = "Clave"
        cbBAN_Datos1.ValueMember = "Clave"
        ' The three issuing-bank combos share one DataTable, so on this form they share one
        ' binding position. Selecting a bank by key in cbBAN_Datos1 also moves cbBAN_Datos2 and
        ' cbBAN_Datos3 to that bank's short and full names.
        cbBAN_Datos1.DataSource = DT.Tables("SAT_Bancos")

        cbBAN_Datos2.DisplayMember = "NomCorto"
        cbBAN_Datos2.ValueMember = "Clave"
        cbBAN_Datos2.DataSource = DT.Tables("SAT_Bancos")

        cbBAN_Datos3.DisplayMember = "Nombre"
        cbBAN_Datos3.ValueMember = "Clave"
        cbBAN_Datos3.DataSource = DT.Tables("SAT_Bancos")

        'Moneda
        DT = New DataSet
        If modEMA.pfrSAT_Monedas_DataSet(DT) Then
            Return True
        End If

        cbCH_Moneda.DisplayMember = "Moneda"
        cbCH_Moneda.ValueMember = "Codigo"
        cbCH_Moneda.DataSource = DT.Tables("SAT_Moneda")

        'Método de pago
        DT = New DataSet
        If modEMA.pfrSAT_MetodosPago_DataSet(DT) Then
            Return True
        End If

        cbMP_MetodoPago.DisplayMember = "Concepto"
        cbMP_MetodoPago.ValueMember = "Clave"
        cbMP_MetodoPago.DataSource = DT.Tables("SAT_MetodoPago")

        'Datos del deposito
        '=============
        DT = New DataSet
        ' The destination banks get their own DataSet, so their position is independent of the
        ' issuing-bank combos.
        If modEMA.pfrSAT_Bancos_DataSet(DT, True) Then
            Return True
        End If

        cbBAND_Datos1.DisplayMember = "Clave"
        cbBAND_Datos1.ValueMember = "Clave"
        cbBAND_Datos1.DataSource = DT.Tables("SAT_Bancos")

        cbBAND_Datos2.DisplayMember = "NomCorto"
        cbBAND_Datos2.ValueMember = "Clave"
        cbBAND_Datos2.DataSource = DT.Tables("SAT_Bancos")

        cbBAND_Datos3.DisplayMember = "Nombre"
        cbBAND_Datos3.ValueMember = "Clave"
        cbBAND_Datos3.DataSource = DT.Tables("SAT_Bancos")


        DT = New DataSet
        If modEMA.pfrSAT_Bancos_DataSet(DT, True) Then
            Return True
        End If

        ' Selecting by value and then copying the combo's Text gives the read-only text box the
        ' display name used in consult mode.
        cbFormaPago.SelectedValue = aPago.TipoCompl
        txFormaPago.Text = cbFormaPago.Text

        'Información en el banco emisor
        'banco
        If aPago.BanEmisNal = "" Or aPago.BanEmisNal = "-" Then
            ' An empty or "-" bank clears all three linked combos, so the text boxes become empty;
            ' otherwise selecting the key in cbBAN_Datos1 fills all three through the shared
            ' position.
            cbBAN_Datos1.SelectedIndex = -1
            cbBAN_Datos2.SelectedIndex = -1
            cbBAN_Datos3.SelectedIndex = -1

            txBAN_Datos1.Text = cbBAN_Datos1.Text
            txBAN_Datos2.Text = cbBAN_Datos2.Text
            txBAN_Datos3.Text = cbBAN_Datos3.Text
        Else
            cbBAN_Datos1.SelectedValue = aPago.BanEmisNal
            txBAN_Datos1.Text = cbBAN_Datos1.Text
            txBAN_Datos2.Text = cbBAN_Datos2.Text
            txBAN_Datos3.Text = cbBAN_Datos3.Text
        End If
        txBAN_NumCta.Text = aPago.CtaOri
        'exterior
        txBANE_Datos.Text = aPago.BanEmisExt

        'carcateristicas del ceque
        txCH_Num.Text = aPago.NumDoc
        ' aPago.Fecha goes through CDate, so a value that is not a valid date raises an error
        ' handled at Err_subCtrIni.
        txCH_Fecha.Text = modACE_Comun.pffFecha(CDate(aPago.Fecha), "FSL", True)
        cbCH_Moneda.SelectedValue = aPago.Moneda
        txCH_Moneda.Text = cbCH_Moneda.Text
        txCH_Monto.Text = modACE_Comun.pffNum(aPago.Monto, "Mil2", 0)
        txCH_TipoCambio.Text = modACE_Comun.pffNum(aPago.TipoCmbio, "Mil5", 0)
        txCH_Benef.Text = aPago.Nombre
        txCH_RFC.Text = aPago.RFC

        cbMP_MetodoPago.SelectedValue = aPago.TipoFormaPago
        txMP_MetodoPago.Text = cbMP_MetodoPago.Text

        'Información en el banco deposito
        'Banco
        If aPago.BancoDestNal = "" Or aPago.BancoDestNal = "-" Then
            ' Same clearing and lookup for the destination bank, using its own linked trio.
            cbBAND_Datos1.SelectedIndex = -1
            cbBAND_Datos2.SelectedIndex = -1
            cbBAND_Datos3.SelectedIndex = -1

            txBAND_Datos1.Text = cbBAND_Datos1.Text
            txBAND_Datos2.Text = cbBAND_Datos2.Text
            txBAND_Datos3.Text = cbBAND_Datos3.Text
        Else
            cbBAND_Datos1.SelectedValue = aPago.BancoDestNal
            txBAND_Datos1.Text = cbBAND_Datos1.Text
            txBAND_Datos2.Text = cbBAND_Datos2.Text
            txBAND_Datos3.Text = cbBAND_Datos3.Text
        End If
        txBAND_NumCta.Text = aPago.CtaDest
        'exterior
        txBANED_Datos.Text = aPago.BancoDestExt

        ' The method field is placed in the cheque-number column; the two are never visible
        ' together (CH versus OM).
        lbMP_MetodoPago.Left = lbCH_Num.Left
        txMP_MetodoPago.Left = txCH_Num.Left
        cbMP_MetodoPago.Left = txCH_Num.Left


        lbBANE_Datos.Visible = sTipoBanco = "BANE.A"    'Solo si es bano exterior
        ' Runs last, so both routines see the payment form and currency already selected above.
        Call subVerifEstado()
        Call subCambiarFormaPago()

        Exit Function

Err_subCtrIni:
        Call MsgBox("Error al cargar los datos de la pantalla." & vbCrLf &
                    "Error # " & Err.Number & "; " & Err.Description,
                    MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
        Resume Salir

Salir:
        Return True
    End Function
    ''' <summary>
    ''' Recomputes Visible, ReadOnly or Enabled, and BackColor for each known control from iEstado,
    ''' the payment form, the currency and the bank type; White marks editable fields and AliceBlue
    ''' read-only ones. In consult mode, read-only text boxes mirror the combos; while editing, the
    ''' combos are shown instead. Example: iEstado 1, transfer, USD shows the bank and destination
    ''' combos, the destination fields, amount and rate as editable, and hides txCH_Num.
    ''' </summary>
    Private Sub subVerifEstado()
        'Datos de la polñiza
        Dim tx As TextBox
        For Each tx In panPoliza.Controls.OfType(Of TextBox)()
            Select Case tx.Name
                Case txTipoPoliza.Name
                    tx.Visible = True
                    tx.ReadOnly = True
                    tx.BackColor = Color.AliceBlue
                Case txFormaPago.Name
                    ' The payment-form text box is hidden only for a new payment, where the combo
                    ' replaces it, so in edit mode 1 the payment form cannot be changed.
                    tx.Visible = iEstado <> 2
                    tx.ReadOnly = True
                    tx.BackColor = Color.AliceBlue
                Case txCta.Name
                    tx.Visible = cbFormaPago.SelectedValue <> "OM"

                    tx.ReadOnly = True
                    tx.BackColor = Color.AliceBlue
                Case txImporte.Name
                    tx.Visible = True
                    tx.ReadOnly = True
                    tx.BackColor = Color.AliceBlue
                Case txBAN_Datos1.Name, txBAN_Datos2.Name, txBAN_Datos3.Name
                    tx.Visible = iEstado = 0 And cbFormaPago.SelectedValue <> "OM"

                    tx.ReadOnly = True
                    tx.BackColor = Color.AliceBlue
                Case txBAN_NumCta.Name
                    tx.Visible = cbFormaPago.SelectedValue <> "OM"

                    tx.ReadOnly = iEstado = 0 And cbFormaPago.SelectedValue <> "OM"
                    tx.BackColor = IIf(iEstado > 0, Color.White, Color.AliceBlue)
                Case txBANE_Datos.Name
                    tx.Visible = sTipoBanco = "BANE.A"

                    tx.ReadOnly = iEstado = 0 Or sTipoBanco <> "BANE.A"
                    tx.BackColor = IIf(iEstado > 0 And sTipoBanco = "BANE.A", Color.White, Color.AliceBlue)
            End Select
        Next

        Dim cb As ComboBox
        For Each cb In panPoliza.Controls.OfType(Of ComboBox)()
            Select Case cb.Name
                Case cbFormaPago.Name
                    cb.Visible = iEstado = 2
                    cb.Enabled = iEstado = 2
                    cb.BackColor = IIf(iEstado = 2, Color.White, Color.AliceBlue)
                Case cbBAN_Datos1.Name, cbBAN_Datos2.Name, cbBAN_Datos3.Name
                    cb.Visible = iEstado > 0 And cbFormaPago.SelectedValue <> "OM"

                    cb.Enabled = iEstado > 0 And cbFormaPago.SelectedValue <> "OM"
                    cb.BackColor = IIf(iEstado > 0, Color.White, Color.AliceBlue)
            End Select
        Next

        'Datos de la forma de pago
        '=========================
        'Cheque
        For Each tx In panCheque.Controls.OfType(Of TextBox)()
            Select Case tx.Name
                Case txCH_Num.Name
                    tx.Visible = cbFormaPago.SelectedValue = "CH"

                    tx.ReadOnly = iEstado = 0 Or cbFormaPago.SelectedValue <> "CH"
                    tx.BackColor = IIf(iEstado > 0 And cbFormaPago.SelectedValue = "CH", Color.White, Color.AliceBlue)
                Case txMP_MetodoPago.Name
                    tx.Visible = iEstado = 0 And cbFormaPago.SelectedValue = "OM"

                    tx.ReadOnly = True
                    tx.BackColor = Color.AliceBlue
                Case txCH_Fecha.Name, txCH_Benef.Name, txCH_RFC.Name
                    tx.Visible = True

                    tx.ReadOnly = iEstado = 0
                    tx.BackColor = IIf(iEstado > 0, Color.White, Color.AliceBlue)
                Case txCH_Moneda.Name
                    tx.Visible = iEstado = 0

                    tx.ReadOnly = True
                    tx.BackColor = Color.AliceBlue
                Case txCH_Monto.Name, txCH_TipoCambio.Name
                    ' Amount and rate appear only while editing a foreign-currency payment; for
                    ' MXN, cmdGuardar uses the policy amount and a rate of 1 instead.
                    tx.Visible = iEstado > 0 And cbCH_Moneda.SelectedValue <> "MXN"

                    tx.ReadOnly = iEstado = 0
                    tx.BackColor = IIf(iEstado > 0 And cbCH_Moneda.SelectedValue <> "MXN", Color.White, Color.AliceBlue)
                Case txBAND_Datos1.Name, txBAND_Datos2.Name, txBAND_Datos3.Name
                    tx.Visible = iEstado = 0 And cbFormaPago.SelectedValue = "TR"

                    tx.ReadOnly = True
                    tx.BackColor = Color.AliceBlue
                Case txBAND_NumCta.Name, txBANED_Datos.Name
                    tx.Visible = cbFormaPago.SelectedValue = "TR"

                    tx.ReadOnly = iEstado = 0 Or cbFormaPago.SelectedValue <> "TR"
                    tx.BackColor = IIf(iEstado > 0 And cbFormaPago.SelectedValue = "TR", Color.White, Color.AliceBlue)
            End Select
        Next
        lbCH_Monto.Visible = iEstado > 0 And cbCH_Moneda.SelectedValue <> "MXN"
        lbCH_TipoCambio.Visible = iEstado > 0 And cbCH_Moneda.SelectedValue <> "MXN"

        Dim cBo As ComboBox
        For Each cBo In panCheque.Controls.OfType(Of ComboBox)()
            Select Case cBo.Name
                Case cbCH_Moneda.Name
                    cBo.Visible = iEstado > 0
                    cBo.Enabled = iEstado > 0
                    cBo.BackColor = IIf(iEstado > 0, Color.White, Color.AliceBlue)
                Case cbMP_MetodoPago.Name
                    cBo.Visible = iEstado > 0 And cbFormaPago.SelectedValue = "OM"

                    cBo.Enabled = iEstado > 0 And cbFormaPago.SelectedValue = "OM"
                    cBo.BackColor = IIf(iEstado > 0 And cbFormaPago.SelectedValue = "OM", Color.White, Color.AliceBlue)
                Case cbBAND_Datos1.Name, cbBAND_Datos2.Name, cbBAND_Datos3.Name
                    cBo.Visible = iEstado > 0 And cbFormaPago.SelectedValue = "TR"

                    cBo.Enabled = iEstado > 0 And cbFormaPago.SelectedValue = "TR"
                    cBo.BackColor = IIf(iEstado > 0 And cbFormaPago.SelectedValue = "TR", Color.White, Color.AliceBlue)
            End Select
        Next

        ' Save and undo appear only while editing and Modificar only while consulting; enabling
        ' them also needs a non-zero iEstadoForm, and Guardar additionally needs boModifcaciones.
        cmdGuardar.Visible = iEstado > 0
        cmdGuardar.Enabled = iEstado > 0 And iEstadoForm > 0 And boModifcaciones

        cmdDeshacer.Visible = iEstado > 0
        cmdDeshacer.Enabled = iEstado > 0 And iEstadoForm > 0
        tsss2.Visible = iEstado > 0

        cmdModificar.Visible = iEstado = 0
        cmdModificar.Enabled = iEstado = 0 And iEstadoForm > 0

    End Sub
    ''' <summary>
    ''' Sizes each panel to end 12 pixels below its last row for the current payment form, sums the
    ''' height changes in iAjuste and applies them to the form. Example: panPoliza is 200 high and
    ''' its last row ends at 138, so iTmp is 150, iAjuste becomes 50 and the form shrinks by 50. A
    ''' later target of 180 on that 150-high panel gives -30, and the form grows by 30.
    ''' </summary>
    Private Sub subCambiarFormaPago()
        Dim iHeight As Double = Me.Height
        Dim iAjuste As Double = 0
        Dim iTmp As Double

        'Cta movimiento
        iTmp = txBANE_Datos.Top + txBANE_Datos.Height + 12
        ' The default bottom is the foreign-bank row. "Other methods" ends after the account row,
        ' with the amount moved into the account column; other payment forms with a non-foreign
        ' bank end after the account-number row.
        If cbFormaPago.SelectedValue = "OM" Then
            iTmp = txCta.Top + txCta.Height + 12
            lbImporte.Left = lbCta.Left
            txImporte.Left = txCta.Left
        Else
            lbImporte.Left = 554
            txImporte.Left = 614

            If sTipoBanco <> "BANE.A" Then
                iTmp = txBAN_NumCta.Top + txBAN_NumCta.Height + 12
            End If
        End If
        If panPoliza.Height <> iTmp Then
            iAjuste += panPoliza.Height - iTmp
            panPoliza.Height = iTmp
        End If
        lbCta.Visible = cbFormaPago.SelectedValue <> "OM"
        lbBAN_Datos.Visible = cbFormaPago.SelectedValue <> "OM"
        lbBAN_NumCta.Visible = cbFormaPago.SelectedValue <> "OM"

        Select Case cbFormaPago.SelectedValue
            Case "CH"
                lbCH_Datos.Text = "Datos del Cheque"
                iTmp = txCH_Benef.Top + txCH_Benef.Height + 12
            Case "TR"
                lbCH_Datos.Text = "Datos de la Transferencia"
                iTmp = txBANED_Datos.Top + txBANED_Datos.Height + 12
            Case "OM"
                lbCH_Datos.Text = "Datos del otro método de pago"
                iTmp = txCH_Benef.Top + txCH_Benef.Height + 12
        End Select
        ' For transfers the date takes the cheque-number column, which is hidden then; the other
        ' payment forms put it back at the fixed 500/550 positions.
        If cbFormaPago.SelectedValue = "TR" Then
            If lbCH_Fecha.Left <> lbCH_Num.Left Then
                lbCH_Fecha.Left = lbCH_Num.Left
                txCH_Fecha.Left = txCH_Num.Left
            End If
        Else
            If lbCH_Fecha.Left <> 500 Then
                lbCH_Fecha.Left = 500
                txCH_Fecha.Left = 550
            End If
        End If
        If panCheque.Height <> iTmp Then
            iAjuste += panCheque.Height - iTmp
            panCheque.Height = iTmp
        End If
        lbCH_Num.Visible = cbFormaPago.SelectedValue = "CH"
        lbMP_MetodoPago.Visible = cbFormaPago.SelectedValue = "OM"
        lbBAND_Datos.Visible = cbFormaPago.SelectedValue = "TR"
        lbBAND_NumCta.Visible = cbFormaPago.SelectedValue = "TR"
        lbBANED_Datos.Visible = cbFormaPago.SelectedValue = "TR"

        If iAjuste <> 0 Then
            Me.Height -= iAjuste
        End If
    End Sub
End Class

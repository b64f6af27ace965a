' Handles the póliza type and cash-flow combo boxes and the buttons that load or import CFDI data
' into the póliza grid. The form-level flag boEnProceso is raised while code changes controls, so
' the validation and selection handlers return at once instead of reacting to those changes. The
' load and import handlers call the CFDI routine, reload the catalog of postable accounts, and
' rebind the account columns to it. They then rebuild button and field visibility from iCFDI and
' iPagos, where any value of zero or more means CFDI or payment data is present.
Imports System.ComponentModel
Imports System.Math
Imports System.Xml.Serialization
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports Newtonsoft.Json


Partial Public Class frmPol_Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' If an item is already selected, the only step is to show cmdSAT_Pago for "Egreso". Otherwise
    ''' typed text is matched to an item. A failed match cancels validation, so focus stays in the
    ''' box.
    ''' </summary>
    Private Sub cb_Validating(sender As Object, e As CancelEventArgs) Handles cbTipoPoliza.Validating, cbFlujo.Validating

        If boEnProceso Then Exit Sub

        Dim cbCajaBanco As ComboBox = CType(sender, ComboBox)
        If cbCajaBanco.SelectedIndex >= 0 Then
            cmdSAT_Pago.Visible = cbTipoPoliza.Text = "Egreso"
            Exit Sub
        End If
        If cbCajaBanco.Items.Count = 0 Then Exit Sub
        ' The cash-flow option is not saved, and Mono validates every child when the form closes:
        ' its prompt text must not stop the close.
        If cbCajaBanco.Name = cbFlujo.Name Then Exit Sub

        Dim sCta = cbCajaBanco.Text
        ' Mono validates the box also when the form opens and closes: an empty type is refused when
        ' the póliza is saved (subGuardarPoliza), not here.
        If sCta = "" Then Exit Sub

        ' FindStringExact ignores case, so typing "egreso" selects the "Egreso" item and copies
        ' the item's own text into txTipoPoliza.
        Dim iI As Integer = cbCajaBanco.FindStringExact(sCta)
        If iI >= 0 Then
            cbCajaBanco.SelectedIndex = iI
            If cbCajaBanco.Name = cbTipoPoliza.Name Then txTipoPoliza.Text = cbTipoPoliza.Text
        Else
            MsgBox("No se puede localizar la cuenta: " & sCta, MsgBoxStyle.Critical, Me.Text)
            e.Cancel = True
        End If

    End Sub

    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbTipoPoliza.KeyDown, cbFlujo.KeyDown

        If e.KeyCode <> Keys.Enter Then Exit Sub

        ' KeyCode is already Enter here, so this is true only when Shift is the sole modifier.
        ' Shift+Enter moves focus back, while Enter or Ctrl+Shift+Enter moves it forward.
        Dim shiftPressed As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
        ' Moves only among tab stops, enters nested containers, and wraps past the last control to
        ' the first.
        SelectNextControl(CType(ActiveControl, ComboBox), Not shiftPressed, True, True, True)
        e.Handled = True
        ' Suppressing the key press keeps Enter from reaching the combo or the form after focus
        ' has moved.
        e.SuppressKeyPress = True

    End Sub

    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbTipoPoliza.GotFocus, cbFlujo.GotFocus

        Dim CB As ComboBox = CType(sender, ComboBox)
        ' The matching label name comes from the combo name minus its first two characters, with a
        ' trailing 1 or 2 removed. For example, cbTipoPoliza gives lbTipoPoliza and cbFlujo2 gives
        ' lbFlujo. That label must sit in the same parent container.
        Dim sLb = "lb" & Mid(CB.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then sLb = Mid(sLb, 1, sLb.Length - 1)
        Dim lbFoco As Label = CType(CB.Parent.Controls(sLb), Label)
        ' The "Az2" style is applied on focus, and cb_LostFocus restores "Neg".
        pfcTx_Foco(lbFoco, "Az2", False, Nothing, False, Nothing, 0, 0)

    End Sub

    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbTipoPoliza.LostFocus, cbFlujo.LostFocus

        Dim CB As ComboBox = CType(sender, ComboBox)
        Dim sLb = "lb" & Mid(CB.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then sLb = Mid(sLb, 1, sLb.Length - 1)
        Dim lbFoco As Label = CType(CB.Parent.Controls(sLb), Label)
        pfcTx_Foco(lbFoco, "Neg", False, Nothing, False, Nothing, 0, 0)

    End Sub

    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTipoPoliza.SelectedIndexChanged, cbFlujo.SelectedIndexChanged

        If boEnProceso Then Exit Sub

        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.Items.Count < 0 Then Exit Sub

        If cb.SelectedIndex < 0 Then Exit Sub

        Dim i As Integer = cb.SelectedIndex
        If i < 0 Then Exit Sub

        ' While this flag is up, cb_Validating and this handler return at once if triggered by the
        ' updates below.
        boEnProceso = True

        If cb.Name = cbTipoPoliza.Name Then
            ' The next number for the chosen type is formatted with grouping. For example, 1234
            ' becomes "1,234". It is written only when it differs, which avoids a needless
            ' TextChanged.
            Dim lNum = pfrPol_Numero(CStr(cbTipoPoliza.SelectedValue), -1)
            Dim sNum = Format(lNum, "#,##0")
            If txNumPoliza.Text <> sNum Then txNumPoliza.Text = sNum

            ' The combined save button appears only for a "Diario" póliza with CFDI data. Its
            ' caption names Ingreso when boDiarioVentas is set, and Egreso otherwise.
            cmdGuardar2.Visible = iCFDI >= 0 And cbTipoPoliza.Text = "Diario"
            cmdGuardar2.Enabled = iCFDI >= 0
            cmdGuardar2.Text = "Guardar y crear Póliza de " & IIf(boDiarioVentas, "Ingreso", "Egreso")
            txTipoPoliza.Text = cbTipoPoliza.Text
        End If

        subVerificarEstado()

        boEnProceso = False

    End Sub

    Private Sub chkTipoMoneda_CheckedChanged(sender As Object, e As EventArgs) Handles chkTipoMoneda.CheckedChanged

    End Sub

    Private Sub cmdCFDI_Click(sender As Object, e As EventArgs) Handles cmdCFDI.Click

        ' Context for the dialog travels in gsTexto as "||"-separated fields: the dialog name,
        ' this form's name and a caption. After the dialog closes, a value of "ActualizarPoliza"
        ' only produces a beep.
        gsTexto = "frmPol_CFDIs||" & Me.Name
        gsTexto &= "||Creando Póliza " & cbTipoPoliza.Text & " con Número " & txNumPoliza.Text & " de fecha " & dtFecha.Text
        Dim frmC As New frmPol_CFDIs
        frmC.ShowDialog(frmAP_Menu)
        frmC.Dispose()
        frmC = Nothing

        If gsTexto = "ActualizarPoliza" Then Beep()

    End Sub

    Private Sub cmdBorrarPoliza_Click(sender As Object, e As EventArgs) Handles cmdBorrarPoliza.Click

        If MsgBox("¿ Desea borrar los datos de la Póliza actual ?" & vbNewLine &
                  "No se podrá deshacer este movimiento.", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) = vbNo Then Exit Sub

        ' subCtrIni(False) resets the controls. Clearing boCambios afterwards marks the empty
        ' póliza as unchanged.
        subCtrIni(False)
        boCambios = False
        lbEstado.Visible = False

    End Sub

    Private Sub cmdCFDI_Carga_Click(sender As Object, e As EventArgs) Handles cmdCFDI_Carga.Click

        ' Loading needs a póliza type, so the list is opened for the user instead of going on.
        If cbTipoPoliza.SelectedIndex = Constantes.cCmbSinNada Then
            MsgBox("Debe de capturar el tipo de Póliza para poder continuar", MsgBoxStyle.Information, Me.Text)
            cbTipoPoliza.Select()
            cbTipoPoliza.DroppedDown = True
            Exit Sub
        End If

        If Not boTX_Fecha Then
            boEnProceso = False
            cbTipoPoliza.Select()
        End If

        boEnProceso = True
        Dim kCFDI(-1) As String
        Dim aDatosCFDI(3, 1) As String
        Dim iDatosCFDI As Integer = 0
        ' A True result stops the load, and the flag is lowered so the combo handlers work again.
        If pfrCFDI_CargarDatos_Poliza(cbTipoPoliza.Text, iCFDI, aCFDIs, grdPoliza, boDiarioVentas, Me.Name,
                                 AP_Ejercicio_Periodo, IdCtaBanco) Then

            boEnProceso = False
            Exit Sub
        End If
        ' Only accounts whose Afectable column is -1 (VB True) are offered in the grid. A True
        ' result aborts the load.
        If pfrCC_DataSet3(dsCC, "Catalogo_Cuentas.Afectable = -1") Then
            boEnProceso = False
            Exit Sub
        End If

        boCambios = True

        ' Both grid columns bind to the same table. One shows and stores the account number, and
        ' the other the account name.
        colNumCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNumCuenta.DisplayMember = "NumCta"
        colNumCuenta.ValueMember = "NumCta"

        colNomCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNomCuenta.DisplayMember = "NomCta"
        colNomCuenta.ValueMember = "NomCta"

        cmdCFDI.Visible = iCFDI >= 0
        ' Once CFDI or payment data is loaded, the type can no longer be changed. The read-only
        ' text box replaces the combo.
        cbTipoPoliza.Enabled = iCFDI < 0 And iPagos < 0
        cbTipoPoliza.Visible = iCFDI < 0 And iPagos < 0
        txTipoPoliza.Visible = iCFDI >= 0 Or iPagos >= 0
        cmdGuardar2.Visible = iCFDI >= 0 And cbTipoPoliza.Text = "Diario"
        cmdGuardar2.Enabled = iCFDI >= 0
        cmdGuardar2.Text = "Guardar y crear Póliza de " & IIf(boDiarioVentas, "Ingreso", "Egreso")

        subVerificarEstado()
        subVerificarTotales(0, 0)

        ' For an Egreso, the SAT payment step starts right after the load.
        If cbTipoPoliza.Text = "Egreso" Then cmdSAT_Pago_Click(sender, e)

        boEnProceso = False

    End Sub

    Private Sub cmdCFDI_Importar_Click(sender As Object, e As EventArgs) Handles cmdCFDI_Importar.Click
        If cbTipoPoliza.SelectedIndex = Constantes.cCmbSinNada Then
            MsgBox("Debe de capturar el tipo de Póliza para poder continuar", MsgBoxStyle.Information, Me.Text)
            cbTipoPoliza.Select()
            cbTipoPoliza.DroppedDown = True
            Exit Sub
        End If

        boEnProceso = True
        Dim kCFDI(-1) As String
        Dim aDatosCFDI(3, 1) As String
        Dim iDatosCFDI As Integer = 0
        ' Follows the same sequence as cmdCFDI_Carga_Click but reads XML through
        ' pfrCFDI_ImportarXML and skips the date-mode check.
        If pfrCFDI_ImportarXML(cbTipoPoliza.Text, AP_Ejercicio_Periodo, iCFDI, aCFDIs, grdPoliza, boDiarioVentas, Me.Name, IdCtaBanco, False) Then
            boEnProceso = False
            Exit Sub
        End If
        If pfrCC_DataSet3(dsCC, "Catalogo_Cuentas.Afectable = -1") Then
            boEnProceso = False
            Exit Sub
        End If

        boCambios = True

        colNumCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNumCuenta.DisplayMember = "NumCta"
        colNumCuenta.ValueMember = "NumCta"

        colNomCuenta.DataSource = dsCC.Tables("Catalogo_Cuentas")
        colNomCuenta.DisplayMember = "NomCta"
        colNomCuenta.ValueMember = "NomCta"

        cmdCFDI.Visible = iCFDI >= 0
        cbTipoPoliza.Enabled = iCFDI < 0 And iPagos < 0
        cbTipoPoliza.Visible = iCFDI < 0 And iPagos < 0
        txTipoPoliza.Visible = iCFDI >= 0 Or iPagos >= 0
        cmdGuardar2.Visible = iCFDI >= 0 And cbTipoPoliza.Text = "Diario"
        cmdGuardar2.Enabled = iCFDI >= 0
        cmdGuardar2.Text = "Guardar y crear Póliza de " & IIf(boDiarioVentas, "Ingreso", "Egreso")

        subVerificarEstado()
        subVerificarTotales(0, 0)

        If cbTipoPoliza.Text = "Egreso" Then cmdSAT_Pago_Click(sender, e)

        boEnProceso = False
    End Sub

    Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click

        ' Switches between typing the date in txFecha and picking it in dtFecha. Only one of the
        ' two is visible, and it takes the focus.
        boTX_Fecha = Not boTX_Fecha
        txFecha.Visible = boTX_Fecha
        dtFecha.Visible = Not boTX_Fecha
        If boTX_Fecha Then
            txFecha.Select()
        Else
            dtFecha.Select()
        End If

    End Sub

End Class

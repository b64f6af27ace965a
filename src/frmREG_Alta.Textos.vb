' Lays out the registration form, handles its input fields and can rewrite the installation
' settings in the registry. Resize places the client, purchase and code panels' controls relative
' to their containers. Shared GotFocus, LostFocus, KeyDown and KeyPress handlers give the listed
' text boxes label highlighting, Enter navigation and character filtering. Validating handlers
' normalize or reject RFC, postal code, phone, e-mail, date, amount and image-file input,
' cancelling the focus change on bad values. The form-level flag boEnProceso serves most handlers
' as a re-entrancy guard, so text set by code does not re-trigger validation or focus jumps.
Imports System.IO       'Libreria para accesar al sistema de archivos
Imports System.Data.SqlClient       'Libreria de comunicación a Sql
Imports System.ComponentModel     'Libreria para validaciones
Imports Microsoft.Win32     'Libreria para REGISTROS DEL SISTEMA

Partial Public Class frmREG_Alta
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Keeps the form at least 700 pixels wide, right-aligns the panel buttons 10 pixels from their
    ''' panel edges, then lays out the client, purchase and code fields. Any runtime error shows a
    ''' message and retries the failing statement.
    ''' </summary>
    Private Sub frmREG_Alta_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error GoTo hWeb_Resize_Err
        If Me.Width < 700 Then
            Me.Width = 700
        End If
        cmdDesp0.Left = panelInicial.Width - cmdDesp0.Width - 10
        cmdDesp1.Left = panelInicial.Width - cmdDesp1.Width - 10

        cmdDesp2.Left = panelCompra.Width - cmdDesp2.Width - 10
        cmdDesp3.Left = panelCompra.Width - cmdDesp3.Width - 10
        ' Places the search button just left of cmdDesp2, leaving a 1-pixel gap.
        cmdBuscarDeposito.Left = cmdDesp2.Left - cmdBuscarDeposito.Width - 1

        Dim ilargo As Double
        ' The full layout runs only when the RFC box is not already right-aligned 13 pixels from
        ' the panel edge, which skips it when the width has not changed. Example: panel width 900
        ' and RFC width 120 give Left 767, with the label at 707.
        If txSol_RFC.Left <> (panelCliente.Width - txSol_RFC.Width - 13) Then
            txSol_RFC.Left = (panelCliente.Width - txSol_RFC.Width - 13)
            lbSol_RFC.Left = txSol_RFC.Left - 60
            txSol_Nom.Width = (lbSol_RFC.Left - txSol_Nom.Left - 6)

            ' The street box gets the name box's width minus room for two NoExt-sized labels and
            ' spacing, so the number fields fit on the same row to its right.
            txSol_Calle.Width = txSol_Nom.Width - (lbSol_NoExt.Width * 2) - 29
            lbSol_NoExt.Left = txSol_Calle.Left + txSol_Calle.Width + 6
            txSol_NoExt.Left = lbSol_NoExt.Left + lbSol_NoExt.Width + 3
            lbSol_NoInt.Left = txSol_NoExt.Left + txSol_NoExt.Width + 9
            txSol_NoInt.Left = lbSol_NoInt.Left + lbSol_NoInt.Width + 7
            txSol_NoInt.Width = panelCliente.Width - txSol_NoInt.Left - 13
            txSol_Col.Width = txSol_Calle.Width
            lbSol_Mun.Left = lbSol_NoExt.Left
            txSol_Mun.Left = lbSol_Mun.Left + lbSol_Mun.Width + 10
            txSol_Mun.Width = panelCliente.Width - txSol_Mun.Left - 13
            txSol_Cd.Width = txSol_Calle.Width
            txSol_CP.Left = panelCliente.Width - txSol_CP.Width - 13
            lbSol_CP.Left = txSol_CP.Left - 37
            lbSol_Edo.Left = lbSol_NoExt.Left
            txSol_Edo.Left = txSol_NoExt.Left
            txSol_Edo.Width = lbSol_CP.Left - 6 - txSol_Edo.Left
            txSol_Tel.Width = txSol_Calle.Width

            lbSol_EMail.Left = lbSol_Mun.Left
            txSol_EMail.Left = txSol_Mun.Left
            txSol_EMail.Width = panelCliente.Width - txSol_EMail.Left - 13
            txSol_Giro.Width = panelCliente.Width - txSol_Giro.Left - 13
            txSol_Contacto.Width = panelCliente.Width - txSol_Contacto.Left - 13
            ' The text box for another distributor appears only when "OTRO:" is selected; the
            ' combo then shrinks to 80 pixels so the text box can fill the rest of the row.
            If cbFA_Dist.Text <> "OTRO:" Then
                txFA_Dist.Visible = False
                cbFA_Dist.Width = panelCompra.Width - cbFA_Dist.Left - 13
            Else
                txFA_Dist.Visible = True
                txFA_Dist.Width = panelCompra.Width - txFA_Dist.Left - 13
                cbFA_Dist.Width = 80
            End If
            cbFA_FormaDePago.Width = txSol_Calle.Left + txSol_Calle.Width - cbFA_FormaDePago.Left
            lbFA_FechaPago.Left = lbSol_Mun.Left
            txFA_FechaPago.Left = txSol_Mun.Left
            txFA_FechaPago.Width = panelCliente.Width - txFA_FechaPago.Left - 13
            txFA_NoFact.Width = cbFA_FormaDePago.Width
            lbFA_Importe.Left = lbFA_FechaPago.Left
            txFA_Importe.Left = txFA_FechaPago.Left
            txFA_Importe.Width = panelCliente.Width - txFA_Importe.Left - 13
            txArchivoDeposito.Width = cmdBuscarDeposito.Left - 5 - txArchivoDeposito.Left
            picDepo.Left = (panelImagen.Width - picDepo.Width) / 2
            ' Splits the code panel's width, minus fixed margins and separator space, evenly among
            ' the five code boxes. Example: width 619 gives (619 - 119) / 5 = 100 pixels each. The
            ' Double is converted to an integer width when assigned.
            ilargo = panelCodigo.Width - 20 - 15 - 84
            ilargo = ilargo / 5
            txCodAuto1.Width = ilargo
            txCodAuto2.Width = ilargo
            txCodAuto3.Width = ilargo
            txCodAuto4.Width = ilargo
            txCodAuto5.Width = ilargo
            ' Each separator label follows the box before it, and each next box follows that
            ' label, so the row is rebuilt from left to right.
            lbCodAuto1.Left = txCodAuto1.Left + txCodAuto1.Width
            txCodAuto2.Left = lbCodAuto1.Left + lbCodAuto1.Width
            lbCodAuto2.Left = txCodAuto2.Left + txCodAuto2.Width
            txCodAuto3.Left = lbCodAuto2.Left + lbCodAuto2.Width
            lbCodAuto3.Left = txCodAuto3.Left + txCodAuto3.Width
            txCodAuto4.Left = lbCodAuto3.Left + lbCodAuto3.Width
            lbCodAuto4.Left = txCodAuto4.Left + txCodAuto4.Width
            txCodAuto5.Left = lbCodAuto4.Left + lbCodAuto4.Width

            ' Clears any selection the combos may show after being resized.
            cbFA_Dist.SelectionLength = 0
            cbFA_FormaDePago.SelectionLength = 0

        End If
        Exit Sub
hWeb_Resize_Err:
        MsgBox("Error al dar formato a la pantalla." & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Text)
        Resume
        End
    End Sub


#Region "REGISTRO DE LA EMPRESA--------------------------------------------------------------------------------------------------------------------------"

#Region "    EVENTOS DE EL PANEL DEL TIPO DE INSTALACION"

    ''' <summary>
    ''' Double-clicking the label shows or hides the installation-type panel.
    ''' </summary>
    Private Sub lbTipoInst_Click(sender As Object, e As EventArgs) Handles lbTipoInst.DoubleClick
        panTipoInstalacion.Visible = Not panTipoInstalacion.Visible
    End Sub

#End Region


#Region "    EVENTOS DE EL PANEL DE IMAGEN DEL DEPOSITO DE LA COMPRA"

    ''' <summary>
    ''' Opens the accepted deposit image through pfw_Archivo_Abrir. Nothing happens until a file has
    ''' passed txArchivoDeposito_Validating.
    ''' </summary>
    Private Sub picDepo_DoubleClick(sender As Object, e As EventArgs) Handles picDepo.DoubleClick
        'Verifica el archivo
        If sArchivoDeposito = "" Then Exit Sub

        'Se crea el proceso para abrir la imagen
        Call modACE_Comun.pfw_Archivo_Abrir(sArchivoDeposito)

    End Sub

    ''' <summary>
    ''' Double-clicking the path box opens the typed file with pfw_Archivo_Abrir, whether or not it
    ''' was validated.
    ''' </summary>
    Private Sub txArchivoDeposito_DoubleClick(sender As Object, e As EventArgs) Handles txArchivoDeposito.DoubleClick

        If txArchivoDeposito.Text <> "" Then
            Dim sParam As String = txArchivoDeposito.Text
            sParam = "\EXPLORER.EXE /n,/e,""" & sParam.Replace("""", "") & """"
            sParam = Environment.GetEnvironmentVariable("WinDir") & sParam
            pfw_Archivo_Abrir(txArchivoDeposito.Text)
        End If

    End Sub

#End Region


#Region " REVISANDO SOLICITUD"

    ''' <summary>
    ''' On every tick, asks subVerificarSolicitud to re-check the pending request.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Call subVerificarSolicitud(True)
    End Sub

    ''' <summary>
    ''' Alternates the waiting label between black and blue on each tick, making it blink.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        If lbEnEspera.ForeColor <> Color.Black Then
            lbEnEspera.ForeColor = Color.Black
        Else
            lbEnEspera.ForeColor = Color.Blue
        End If

    End Sub

#End Region

#End Region

#Region "REVISANDO EVENTOS DE TEXTBOX`S"
    ''' <summary>
    ''' Loads the chosen file into picDepo only when the path is non-empty and differs from the last
    ''' accepted one in sArchivoDeposito. If loading fails or the file is missing, e.Cancel keeps
    ''' focus in the box and the previous image and path stay as they were.
    ''' </summary>
    Private Sub txArchivoDeposito_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txArchivoDeposito.Validating
        If boEnProceso Then Exit Sub
        boEnProceso = True

        If CBool(txArchivoDeposito.Text <> "") And
            CBool(sArchivoDeposito <> txArchivoDeposito.Text) Then
            'Verifica si el archivo existe
            If My.Computer.FileSystem.FileExists(txArchivoDeposito.Text) Then
                'Agrega la imagen a la imagen
                On Error Resume Next
                Dim sArchivo As String = txArchivoDeposito.Text
                Dim imgAnterior As Image = picDepo.Image
                ' If FromFile raises an error, the assignment does not happen and Err.Number is
                ' set. The old image is therefore disposed only after the new one loaded.
                picDepo.Image = Image.FromFile(sArchivo)
                If Err.Number Then
                    e.Cancel = True
                    MsgBox("Error al cargar la imagen seleccionada." & vbCrLf &
                           "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Text)
                Else
                    sArchivoDeposito = txArchivoDeposito.Text
                    If imgAnterior IsNot Nothing Then imgAnterior.Dispose()
                End If
                Err.Clear()
            Else
                e.Cancel = True
                MsgBox("Error al cargar la imagen seleccionada." & vbCrLf &
                       "El archivo seleccionado no existe", MsgBoxStyle.Critical, Text)
            End If
        End If
        ' Clearing the box also forgets the accepted path and removes the picture.
        If txArchivoDeposito.Text = "" Then
            sArchivoDeposito = ""
            picDepo.Image = Nothing
        End If

        boEnProceso = False
    End Sub

    Private Sub tx_GotFocus(sender As Object, e As EventArgs) _
        Handles txSol_Nom.GotFocus, txTipoInst.GotFocus, txAP_Ubic.GotFocus, txAP_UbicEM.GotFocus,
                txSol_RFC.GotFocus, txSol_Col.GotFocus, txSol_Calle.GotFocus, txSol_Edo.GotFocus, txSol_Cd.GotFocus,
                txSol_EMail.GotFocus, txSol_Tel.GotFocus, txSol_CP.GotFocus, txSol_Contacto.GotFocus,
                txFA_NoFact.GotFocus, txFA_Dist.GotFocus, txFA_FechaPago.GotFocus, txFA_Importe.GotFocus,
                txArchivoDeposito.GotFocus,
                txCodSol.GotFocus, txCodAuto1.GotFocus, txCodAuto2.GotFocus, txCodAuto3.GotFocus,
                txCodAuto4.GotFocus, txCodAuto5.GotFocus, txSol_NoInt.GotFocus, txSol_Mun.GotFocus,
                txSol_NoExt.GotFocus, txSol_Giro.GotFocus

        ' Builds the label name by replacing the "tx" prefix with "lb", for example txSol_Nom to
        ' lbSol_Nom. All five code boxes map to lbCodAuto0, because lbCodAuto1 to lbCodAuto4 are
        ' the separators between them.
        Dim oTx As TextBox = sender
        Dim oName As String = "lb" & Mid(oTx.Name, 3)
        If Mid(oName, 1, oName.Length - 1) = Mid(lbCodAuto0.Name, 1, lbCodAuto0.Name.Length - 1) Then
            oName = lbCodAuto0.Name
        End If
        ' The label is looked up by name in the box's own parent, so each label must share that
        ' container and follow the naming pattern.
        Dim oLB As Label = oTx.Parent.Controls(oName)

        modACE_Comun.pfcTx_Foco(oLB, "Az2", True, oTx, False, Nothing, 0, 0)

    End Sub

    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) _
        Handles txSol_Nom.KeyDown, txTipoInst.KeyDown, txAP_Ubic.KeyDown, txAP_UbicEM.KeyDown,
                txSol_RFC.KeyDown, txSol_Col.KeyDown, txSol_Calle.KeyDown, txSol_Edo.KeyDown, txSol_Cd.KeyDown,
                txSol_EMail.KeyDown, txSol_Tel.KeyDown, txSol_CP.KeyDown, txSol_Contacto.KeyDown,
                txFA_NoFact.KeyDown, txFA_Dist.KeyDown, txFA_FechaPago.KeyDown, txFA_Importe.KeyDown,
                txArchivoDeposito.KeyDown,
                txCodSol.KeyDown, txCodAuto1.KeyDown, txCodAuto2.KeyDown, txCodAuto3.KeyDown,
                txCodAuto4.KeyDown, txCodAuto5.KeyDown, txSol_NoInt.KeyDown, txSol_Mun.KeyDown,
                txSol_NoExt.KeyDown, txSol_Giro.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Shift+Enter moves backward in the tab order; plain Enter moves forward.
            Dim bShift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso (e.Modifiers = Keys.Shift)
            Me.SelectNextControl(CType(ActiveControl, TextBox), Not bShift, True, True, True)
            e.Handled = True
            ' Suppressing the key stops the Enter from reaching the text box.
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub tx_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txSol_Tel.KeyPress, txSol_CP.KeyPress,
                txCodAuto1.KeyPress, txCodAuto2.KeyPress, txCodAuto3.KeyPress,
                txCodAuto4.KeyPress, txCodAuto5.KeyPress
        Dim oTx As TextBox = sender
        ' Starts with digits as the allowed set. The phone box also accepts space, parentheses and
        ' dash, and the code boxes accept letters of either case.
        Dim sCar As String = "0123456789"
        If oTx.Name = "txSol_Tel" Then
            sCar = sCar & " ()-"
        End If
        If Mid(oTx.Name, 1, oTx.Name.Length - 1) = "txCodAuto" Then
            sCar = sCar & "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz"
        End If

        ' Backspace and the control codes 3, 22 and 24 (Ctrl+C, Ctrl+V, Ctrl+X) skip the character
        ' filter so editing and clipboard keys still work.
        If e.KeyChar <> ControlChars.Back And
            e.KeyChar <> System.Convert.ToChar(3) And
            e.KeyChar <> System.Convert.ToChar(22) And
            e.KeyChar <> System.Convert.ToChar(24) Then
            ' Any other character outside the allowed set triggers a beep and a message and is
            ' discarded.
            If sCar.IndexOf(e.KeyChar) = -1 Then
                Beep()
                MsgBox("El caracter: " & e.KeyChar & " no es válido para el campo actual",
                       MsgBoxStyle.Information, Me.Text)
                e.Handled = True
            End If
        Else
            ' Backspace in an empty code box, except the first one, moves focus back to the
            ' previous box so a code can be erased across boxes.
            If e.KeyChar = ControlChars.Back And
                Mid(oTx.Name, 1, oTx.Name.Length - 1) = "txCodAuto" And
                oTx.Name <> "txCodAuto1" Then
                If oTx.Text = "" Then
                    Me.SelectNextControl(CType(ActiveControl, TextBox), False, True, True, True)
                End If
            Else
                ' Pasting into any code box spreads the clipboard text over all five boxes when,
                ' after CS_QuitarGuiones, it is longer than 20 characters. Example: a 21-character
                ' text fills 4+4+4+4+5, and any characters after the 21st are dropped.
                If e.KeyChar = System.Convert.ToChar(22) And
                Mid(oTx.Name, 1, oTx.Name.Length - 1) = "txCodAuto" Then
                    Dim sText As String
                    sText = Clipboard.GetText
                    sText = modACE_Comun.CS_QuitarGuiones(sText)
                    If sText.Length > 20 Then
                        ' Raising the guard stops the TextChanged handlers from jumping focus or
                        ' validating while each box is filled. Validation then runs once, at the
                        ' end.
                        boEnProceso = True
                        txCodAuto1.Text = Mid(sText, 1, 4)
                        txCodAuto2.Text = Mid(sText, 5, 4)
                        txCodAuto3.Text = Mid(sText, 9, 4)
                        txCodAuto4.Text = Mid(sText, 13, 4)
                        txCodAuto5.Text = Mid(sText, 17, 5)
                        boEnProceso = False
                        Call subValidarAutoriza()
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub tx_LostFocus(sender As Object, e As EventArgs) _
        Handles txSol_Nom.LostFocus, txTipoInst.LostFocus, txAP_Ubic.LostFocus, txAP_UbicEM.LostFocus,
                txSol_RFC.LostFocus, txSol_Col.LostFocus, txSol_Calle.LostFocus, txSol_Edo.LostFocus, txSol_Cd.LostFocus,
                txSol_EMail.LostFocus, txSol_Tel.LostFocus, txSol_CP.LostFocus, txSol_Contacto.LostFocus,
                txFA_NoFact.LostFocus, txFA_Dist.LostFocus, txFA_FechaPago.LostFocus, txFA_Importe.LostFocus,
                txArchivoDeposito.LostFocus,
                txCodSol.LostFocus, txCodAuto1.LostFocus, txCodAuto2.LostFocus, txCodAuto3.LostFocus,
                txCodAuto4.LostFocus, txCodAuto5.LostFocus, txSol_NoInt.LostFocus, txSol_Mun.LostFocus,
                txSol_NoExt.LostFocus, txSol_Giro.LostFocus

        Dim oTx As TextBox = sender
        ' Uses the same label lookup as tx_GotFocus.
        Dim oName As String = "lb" & Mid(oTx.Name, 3)
        If Mid(oName, 1, oName.Length - 1) = Mid(lbCodAuto0.Name, 1, lbCodAuto0.Name.Length - 1) Then
            oName = lbCodAuto0.Name
        End If
        Dim oLB As Label = oTx.Parent.Controls(oName)

        ' The code label gets the "Az" style back on leaving; every other label returns to "Neg".
        If oName = "lbCodAuto0" Then
            modACE_Comun.pfcTx_Foco(oLB, "Az", False, Nothing, False, Nothing, 0, 0)
        Else
            modACE_Comun.pfcTx_Foco(oLB, "Neg", False, Nothing, False, Nothing, 0, 0)
        End If


    End Sub

    ''' <summary>
    ''' Once one of the first four code boxes holds 4 characters, it is uppercased and focus moves
    ''' to the next control. The guard stops the uppercase assignment from running this handler
    ''' again.
    ''' </summary>
    Private Sub txCodAuto1_TextChanged(sender As Object, e As EventArgs) Handles txCodAuto1.TextChanged, txCodAuto2.TextChanged, txCodAuto3.TextChanged, txCodAuto4.TextChanged
        Dim oTx As TextBox = sender
        If boEnProceso Then Exit Sub

        If oTx.TextLength = 4 Then
            boEnProceso = True
            If oTx.Text <> UCase(oTx.Text) Then
                oTx.Text = UCase(oTx.Text)
            End If
            Me.SelectNextControl(CType(ActiveControl, TextBox), True, True, True, True)
        End If


        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Once the fifth code box holds 5 characters, it is uppercased and subValidarAutoriza checks
    ''' the whole code.
    ''' </summary>
    Private Sub txCodAuto5_TextChanged(sender As Object, e As EventArgs) Handles txCodAuto5.TextChanged
        Dim oTx As TextBox = sender
        If boEnProceso Then Exit Sub

        If oTx.TextLength = 5 Then
            boEnProceso = True
            If oTx.Text <> UCase(oTx.Text) Then
                oTx.Text = UCase(oTx.Text)
            End If
            Call subValidarAutoriza()

        End If

        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Accepts the RFC if CS_RFC or, failing that, CS_RFC_Empl returns a non-empty value, and
    ''' replaces the text with that value. If both return empty, the user is warned and focus stays.
    ''' </summary>
    Private Sub txSol_RFC_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txSol_RFC.Validating
        On Error Resume Next
        If boEnProceso Then Exit Sub
        boEnProceso = True

        If txSol_RFC.Text <> "" Then
            Dim sRFC As String = modACE_Comun.CS_RFC(txSol_RFC.Text)
            If sRFC = "" Then
                sRFC = modACE_Comun.CS_RFC_Empl(txSol_RFC.Text)
                If sRFC = "" Then
                    MsgBox("El R.F.C. está mal capturado, Favor de Verificar...",
                           MsgBoxStyle.Critical, Me.Text)
                    e.Cancel = True
                End If
            End If
            If sRFC <> "" Then
                txSol_RFC.Text = sRFC
            End If


        End If

        boEnProceso = False
    End Sub

    Private Sub txSol_CP_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txSol_CP.Validating
        If boEnProceso Then Exit Sub
        boEnProceso = True

        If txSol_CP.Text <> "" Then
            ' Relies on the implicit string-to-Long conversion, which the digit-only KeyPress
            ' filter supports. Example: "123" becomes "00123", and "0" or "000" clears the box.
            Dim iNum As Long = txSol_CP.Text
            If iNum = 0 Then
                txSol_CP.Text = ""
            Else
                txSol_CP.Text = Format(iNum, "00000")
            End If
        End If

        boEnProceso = False
    End Sub

    Private Sub txSol_Tel_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txSol_Tel.Validating
        If boEnProceso Then Exit Sub
        boEnProceso = True


        If txSol_Tel.Text <> "" Then
            ' Needs at least 10 digits after CS_SoloNumeros, so area codes are included.
            Dim sNum As String = modACE_Comun.CS_SoloNumeros(txSol_Tel.Text)
            If sNum.Length < 10 Then
                MsgBox("Número telefónico no VALIDO debe tener al menos " & Format(10, "0") & " caracteres numéricos (incluye claves de larga distancia), Favor de Verificar...",
                       MsgBoxStyle.Information, Me.Text)
                e.Cancel = True
            Else
                ' Reformats only when the box held digits alone, so text the user already
                ' formatted is kept. For the listed cities the pattern is 2-4-rest ("3312345678"
                ' gives "33-1234-5678"); otherwise it is 3-3-rest ("4441234567" gives
                ' "444-123-4567").
                If sNum = txSol_Tel.Text Then
                    If UCase(txSol_Cd.Text) = "MONTERREY" Or
                        UCase(txSol_Cd.Text) = "GUADALAJARA" Or
                        UCase(txSol_Cd.Text) = "MEXICO" Or
                        UCase(txSol_Cd.Text) = "MÉXICO" Or
                        UCase(txSol_Cd.Text) = "D.F." Or
                        UCase(txSol_Cd.Text) = "ZAPOPAN" Or
                        UCase(txSol_Cd.Text) = "TONALA" Or
                        UCase(txSol_Cd.Text) = "TLAQUEPAQUE" Then
                        txSol_Tel.Text = Mid(sNum, 1, 2) & "-" & Mid(sNum, 3, 4) & "-" & Mid(sNum, 7)
                    Else
                        txSol_Tel.Text = Mid(sNum, 1, 3) & "-" & Mid(sNum, 4, 3) & "-" & Mid(sNum, 7)
                    End If
                End If
            End If
        End If

        boEnProceso = False
    End Sub


    Private Sub txFA_FechaPago_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txFA_FechaPago.Validating
        If boEnProceso Then Exit Sub
        Dim bCancel As Boolean = False
        Dim bCancelF As Boolean = False

        ' Passes the current date fFactura and the guard flag to pfcTB_Fecha_Validar. bCancel
        ' makes focus stay. bCancelF leaves without cancelling and without storing the date.
        Dim dFecha As DateTime = modACE_Comun.pfcTB_Fecha_Validar(txFA_FechaPago, fFactura, "FSL", Date.MinValue, Date.MinValue, "La fecha de la factura de compra del programa", "La fecha de la factura de compra del programa", Text, bCancel, bCancelF, fFactura, boEnProceso, False)
        If bCancel Then e.Cancel = True
        If bCancel Or bCancelF Then Exit Sub
        ' Stores the new date only when it differs from the current fFactura, converting it
        ' through CVFechaF.
        If dFecha <> fFactura Then
            fFactura = modACE_Comun.CVFechaF(dFecha)

        End If

    End Sub


    Private Sub txFA_Importe_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txFA_Importe.Validating
        Dim bCancel As Boolean = False
        Dim bCancelF As Boolean = False

        ' Validates the amount with pfcTB_Num_Validar, format "MilesF2" and a maximum of
        ' 999999.99, using the given messages for an amount that is too high or not above zero.
        ' bCancel keeps focus in the box.
        Dim dNum As Double = modACE_Comun.pfcTB_Num_Validar(txFA_Importe, 0, "MilesF2", False, 999999.99, 0,
                                                         "El valor máximo para el campo ha sido excedido",
                                                         "El valor debe ser mayor a cero",
                                                         Text, bCancel, bCancelF, boEnProceso, 1)
        If bCancel Then e.Cancel = True
        If bCancel Or bCancelF Then Exit Sub
    End Sub

    Private Sub txSol_EMail_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txSol_EMail.Validating
        Dim sEMail As String = txSol_EMail.Text.ToLower
        ' Writes the text back only when lowercasing changed it, using a binary comparison.
        If StrComp(sEMail, txSol_EMail.Text) <> 0 Then
            txSol_EMail.Text = sEMail
        End If
    End Sub

    Private Sub subVerifFormaDePago()
        ' Saves the caller's guard value and restores it at the end, so calling this from inside a
        ' guarded handler does not clear that handler's guard.
        Dim bCancel As Boolean = boEnProceso
        boEnProceso = True
        ' Defaults to the first payment method when none is selected; the combo therefore needs at
        ' least one item.
        If cbFA_FormaDePago.SelectedIndex < 0 Then cbFA_FormaDePago.SelectedItem = cbFA_FormaDePago.Items(0)
        ' Chooses captions for the selected method: 1 is a deposit with a movement number, 2 a
        ' deposit with a folio, 3 or 4 a transfer, and any other index an invoice.
        Select Case cbFA_FormaDePago.SelectedIndex
            Case 1
                lbFA_FechaPago.Text = "Fecha del depósito: "
                lbFA_NoFact.Text = "No. Movimiento:"
                lbArchivoDeposito.Text = "Archivo de la imagen del depósito:"
            Case 2
                lbFA_FechaPago.Text = "Fecha del depósito: "
                lbFA_NoFact.Text = "Folio:"
                lbArchivoDeposito.Text = "Archivo de la imagen del depósito:"
            Case 3, 4
                lbFA_FechaPago.Text = "Fecha transferencia: "
                lbFA_NoFact.Text = "Folio Internet"
                lbArchivoDeposito.Text = "Archivo imagen de la transferencia:"
            Case Else
                lbFA_FechaPago.Text = "Fecha de la factura: "
                lbFA_NoFact.Text = "No. Factura:"
                lbArchivoDeposito.Text = "Archivo de la imagen de la factura:"
        End Select
        ' The payment method can be changed only while the first distributor entry is selected.
        cbFA_FormaDePago.Enabled = cbFA_Dist.SelectedIndex = 0
        boEnProceso = bCancel
    End Sub
#End Region

#Region "PARA MODIFICAR LA INSTALACION DEL PROGRAMA"
    ''' <summary>
    ''' Validates the chosen installation type, location and verification code, writes them to the
    ''' registry, deletes a stored file, restarts the application and ends the process. vErr is
    ''' reset before each stage, so the message names the stage that failed.
    ''' </summary>
    Private Function subModificarinstalacion()
        On Error GoTo BTErr
        Dim vErr As String = "Error al modificar la instalación del programa"
        Dim sTipoAcceso As String = "-"
        Dim sUbicacionAplicacion, sVerificacion As String
        Dim oRegistry As RegistryKey = Nothing

        ' Maps the visible installation type to the access code stored in the registry. Any other
        ' text stops with a "not selected" message.
        Select Case cbTipoInstalacion.Text.ToUpper
            Case Is = "SERVIDOR"
                sTipoAcceso = "SERVIDOR"
            Case Is = "TERMINAL"
                sTipoAcceso = "RED"
            Case Is = "SERVIDOR PARA EDUCACIÓN"
                sTipoAcceso = "EDUCACION"
            Case Is = "TERMINAL PARA EDUCACIÓN"
                sTipoAcceso = "RED-EDUCACION"
            Case Is = "TERMINAL PARA MAESTROS"
                sTipoAcceso = "MAESTRO-EDUCACION"
            Case Is = "SERVIDOR PARA ALUMNOS"
                sTipoAcceso = "ALUMNO-EDUCACION"
            Case Else
                vErr = "No se ha seleccionado el tipo de instalación"
                GoTo BTErr
        End Select
        ' Refuses when both the access code and the location equal the current AP_TipoAuto and
        ' AP_Ubicacion.
        If sTipoAcceso = AP_TipoAuto And
            txUbicacionAplicacion.Text = AP_Ubicacion Then
            vErr = "No se ha modificado el tipo de instalación o la ubicación de la aplicación"
            GoTo BTErr
        End If

        vErr = "Error al modificar la instalación del programa (1)"

        ' An empty location falls back to the current one, and a trailing backslash is added so
        ' the executable name can be appended directly.
        If String.IsNullOrEmpty(txUbicacionAplicacion.Text) Then
            txUbicacionAplicacion.Text = AP_Ubicacion
        End If
        If Mid(txUbicacionAplicacion.Text, txUbicacionAplicacion.Text.Length, 1) <> "\" Then
            txUbicacionAplicacion.Text += "\"
        End If

        ' If the executable is not at the new location, the user must confirm with Yes to go on.
        If Not My.Computer.FileSystem.FileExists(txUbicacionAplicacion.Text & "ZenroRel2026.exe") Then
            If MsgBox("No ha sido posible validar la ubicación. Desea continuar con la ubicación seleccionada",
                      MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then
                vErr = "La ubicación no contiene la aplicación"
                GoTo BTErr
            End If
        End If

        vErr = "Error al modificar la instalación del programa (2)"
        ' The expected verification code is a fixed prefix plus the characters at positions 4, 5,
        ' 7, 8 and 6 of the text pffFecha returns for the current moment, so it depends on when
        ' the check runs.
        sVerificacion = pffFecha(Now, "FLA", True)
        sVerificacion = "asesor0" + Mid(sVerificacion, 4, 1) + Mid(sVerificacion, 5, 1) +
        Mid(sVerificacion, 7, 1) + Mid(sVerificacion, 8, 1) + Mid(sVerificacion, 6, 1)
        ' The entry must have at least 6 characters and match the expected code, ignoring case.
        If txVerificacionAcceso.Text.Length <= 5 Then
            vErr = "La verificación de acceso no es correcta, debe tener al menos 6 caracteres, favor de verificar..."
            GoTo BTErr
        End If
        If Not String.Equals(txVerificacionAcceso.Text, sVerificacion, StringComparison.OrdinalIgnoreCase) Then
            vErr = "La verificación de acceso no es correcta, favor de verificar..."
            GoTo BTErr
        End If

        vErr = "Error al modificar la instalación del programa (3)"

        ' Opens the existing machine-wide key for writing. Nothing is returned when the key is
        ' missing; a permission failure raises an error and lands in BTErr.
        oRegistry = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", True)

        If oRegistry Is Nothing Then
            vErr = "No ha sido posible crear el registro de la aplicación, es posible que no tenga permisos de administrador para crear el registro"
            GoTo BTErr
        End If

        vErr = "Error al modificar la instalación del programa (4)"
        oRegistry.SetValue("TipoSeguridad", sTipoAcceso)
        oRegistry.SetValue("Ubicacion", txUbicacionAplicacion.Text)
        oRegistry.SetValue("DB_Ubicacion", txUbicacionAplicacion.Text)
        ' Clears the stored request and authorization values, so the installation has to be
        ' authorized again.
        oRegistry.SetValue("Solicitud", "")
        oRegistry.SetValue("Autorizacion", "")
        oRegistry.Close()


        vErr = "Error al modificar la instalación del programa (5)"
        Dim sHDD As String = modACE_Comun.pfw_HDD_Local
        vErr = "Error al verificar la llave. Procedimiento # RAC"
        ' The folder is chosen from the current AP_TipoAuto value: network and teacher types use a
        ' fixed folder on the local drive from pfw_HDD_Local, and other types use AP_Ubicacion.
        If AP_TipoAuto = "RED" Or AP_TipoAuto = "RED-EDUCACION" Or AP_TipoAuto = "MAESTRO-EDUCACION" Then
            sUbicacionAplicacion = sHDD & "DalraVia\Contabilidad\"
        Else
            sUbicacionAplicacion = AP_Ubicacion
        End If
        sUbicacionAplicacion = modACE_Comun.pfwPath_DirFuente(sUbicacionAplicacion)
        sUbicacionAplicacion += "ZenroRel2026.AC_"
        vErr = "Error al modificar la instalación del programa (6)"
        ' Deletes the stored ".AC_" file only if it exists.
        If My.Computer.FileSystem.FileExists(sUbicacionAplicacion) Then
            Call modACE_Comun.pfw_Archivo_Eliminar(sUbicacionAplicacion)
        End If

        MsgBox("El sistema reiniciará para realizar los cambios necesarios", MsgBoxStyle.Information, Me.Text)
        If My.Computer.FileSystem.FileExists(txUbicacionAplicacion.Text & "ZenroRel2026.exe") Then
            ' Starts the executable found in AP_Ubicacion, converting backslashes to the platform
            ' separator, then closes the form. End terminates the process, so the code below runs
            ' only when reached by GoTo or after an error.
            Process.Start(AP_Ubicacion.Replace("\"c, Path.DirectorySeparatorChar) & "ZenroRel2026.exe")
        End If

        Call Me.Close()
        End
BTErr:
        ' Error details are appended only for runtime errors; validation failures reached by GoTo
        ' show only their message. The function then returns True.
        If Err.Number > 0 Then vErr += vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(vErr, MsgBoxStyle.Critical, Me.Text)
        Return True
    End Function

#End Region

End Class

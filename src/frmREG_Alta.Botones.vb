' Handles the button, combo box and check box events of the registration form: picking the
' distributor and payment form, loading a deposit image, collapsing and expanding panels, and
' sending the request as a PDF, an e-mail, a text file or a direct web service call. The
' distributor and payment-form handlers share the boEnProceso flag, so changes they make to the
' same combos do not run them again. The e-mail and text exports first save the form with
' subGuardarDatos and stop if subVerificarDatos returns True. A direct submission fills the
' authorization code boxes when the service returns a code, or otherwise starts Timer1 and Timer2
' to wait.
Imports System.ComponentModel
Imports System.IO

Partial Public Class frmREG_Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the caption label that pairs with the combo by swapping its two-letter prefix. Mid is
    ''' 1-based, so for "cbFA_Dist" it keeps "FA_Dist" and looks up "lbFA_Dist". It then passes that
    ''' label to pfcTx_Foco with "Az2". The LostFocus handler below undoes this with "Neg".
    ''' </summary>
    Private Sub cbFA_Dist_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFA_Dist.GotFocus, cbFA_FormaDePago.GotFocus
        Dim cmb As ComboBox
        Dim lb As Label
        Dim lbN As String

        cmb = sender
        lbN = "lb" & Mid(cmb.Name, 3)
        lb = cmb.Parent.Controls(lbN)

        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)

    End Sub

    ''' <summary>
    ''' Only Enter is handled. Enter moves to the next control and Shift+Enter to the previous one,
    ''' wrapping and including nested controls, so the combos behave like the form's other fields.
    ''' </summary>
    Private Sub cbFA_Dist_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbFA_Dist.KeyDown, cbFA_FormaDePago.KeyDown
        Dim cmb As ComboBox
        Dim boSHIFT As Boolean

        If e.KeyCode <> Keys.Enter Then
            Exit Sub
        End If

        cmb = Me.ActiveControl

        boSHIFT = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift

        Me.SelectNextControl(cmb, Not boSHIFT, True, True, True)

    End Sub

    ''' <summary>
    ''' Mirrors the GotFocus handler: it finds the same "lb" + name label and passes "Neg" to
    ''' pfcTx_Foco.
    ''' </summary>
    Private Sub cbFA_Dist_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFA_Dist.LostFocus, cbFA_FormaDePago.LostFocus
        Dim cmb As ComboBox
        Dim lb As Label
        Dim lbN As String

        cmb = sender
        lbN = "lb" & Mid(cmb.Name, 3)
        lb = cmb.Parent.Controls(lbN)

        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)

    End Sub
    ''' <summary>
    ''' Setting SelectedItem below raises this event again, and the boEnProceso guard makes that
    ''' nested call return at once.
    ''' </summary>
    Private Sub cbFA_Dist_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFA_Dist.SelectedIndexChanged
        If boEnProceso Then Exit Sub

        boEnProceso = True

        ' For the fixed distributor name, the free-text box is hidden. The combo is stretched to
        ' the text box's right edge. For example, with the combo at Left 10 and the text box at
        ' Left 100 and Width 200, it becomes 290 wide.
        If cbFA_Dist.Text = "ASESOR CONTABLE EXPRESS, S.A. DE C.V." Then
            txFA_Dist.Visible = False
            cbFA_Dist.Width = txFA_Dist.Left + txFA_Dist.Width - cbFA_Dist.Left
        Else
            ' Any other listed name is copied into txFA_Dist and the combo falls back to the entry
            ' at index 1. This leaves the name editable in the text box while the combo is shrunk
            ' to 80 pixels beside it.
            If cbFA_Dist.Text <> "OTRO:" Then
                txFA_Dist.Text = cbFA_Dist.Text
                cbFA_Dist.SelectedItem = cbFA_Dist.Items(1)
            End If
            txFA_Dist.Visible = True
            cbFA_Dist.Width = 80
        End If

        boEnProceso = False

    End Sub
    ''' <summary>
    ''' Repeats the SelectedIndexChanged logic once the combo is validated. In addition, for any
    ''' distributor other than the fixed one it resets the payment form to its first entry and runs
    ''' subVerifFormaDePago.
    ''' </summary>
    Private Sub cbFA_Dist_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFA_Dist.Validated
        If boEnProceso Then Exit Sub

        boEnProceso = True

        If cbFA_Dist.Text = "ASESOR CONTABLE EXPRESS, S.A. DE C.V." Then
            txFA_Dist.Visible = False
            cbFA_Dist.Width = txFA_Dist.Left + txFA_Dist.Width - cbFA_Dist.Left
        Else
            If cbFA_Dist.Text <> "OTRO:" Then
                txFA_Dist.Text = cbFA_Dist.Text
                cbFA_Dist.SelectedItem = cbFA_Dist.Items(1)
            End If
            If cbFA_FormaDePago.SelectedItem <> cbFA_FormaDePago.Items(0) Then
                cbFA_FormaDePago.SelectedItem = cbFA_FormaDePago.Items(0)
                subVerifFormaDePago()
            End If
            txFA_Dist.Visible = True
            cbFA_Dist.Width = 80
        End If

        boEnProceso = False

    End Sub
    ''' <summary>
    ''' Only the fixed distributor may keep a payment form other than the first entry. For every
    ''' other distributor the choice is forced back to Items(0) before subVerifFormaDePago runs.
    ''' </summary>
    Private Sub cbFA_FormaDePago_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFA_FormaDePago.SelectedIndexChanged
        If boEnProceso Then Exit Sub

        boEnProceso = True

        If cbFA_Dist.Text <> "ASESOR CONTABLE EXPRESS, S.A. DE C.V." And cbFA_FormaDePago.SelectedItem <> cbFA_FormaDePago.Items(0) Then
            cbFA_FormaDePago.SelectedItem = cbFA_FormaDePago.Items(0)
        End If
        subVerifFormaDePago()

        boEnProceso = False
    End Sub
    ''' <summary>
    ''' Also catches typed text that matches no list entry (SelectedIndex -1). It warns, resets to
    ''' the first entry and cancels validation so focus stays on the combo.
    ''' </summary>
    Private Sub cbFA_FormaDePago_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cbFA_FormaDePago.Validating
        If boEnProceso Then Exit Sub

        boEnProceso = True
        If cbFA_Dist.Text <> "ASESOR CONTABLE EXPRESS, S.A. DE C.V." And cbFA_FormaDePago.SelectedItem <> cbFA_FormaDePago.Items(0) Then
            cbFA_FormaDePago.SelectedItem = cbFA_FormaDePago.Items(0)
        ElseIf cbFA_FormaDePago.SelectedIndex < 0 Then
            MsgBox("Forma de pago no reconocida, favor de verificar...", MsgBoxStyle.Critical, Text)
            cbFA_FormaDePago.SelectedItem = cbFA_FormaDePago.Items(0)
            e.Cancel = True
        End If
        subVerifFormaDePago()
        boEnProceso = False
    End Sub
    Private Sub chkMostrarSolicitud_CheckedChanged(sender As Object, ByVal e As System.EventArgs) Handles chkMostrarSolicitud.CheckedChanged
        subVerificarCodigos()
    End Sub
    Private Sub cmdAcercaDe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAcercaDe.Click
        ' Registration may itself be open from About's default form (already visible): a form of its own is shown.
        Using frmAcercaDe As New frmAY_AcercaDe
            frmAcercaDe.ShowDialog(Me)
        End Using
    End Sub
    ''' <summary>
    ''' Lets the user pick the deposit image, shows it in picDepo and enables both panelCompra
    ''' toggle buttons.
    ''' </summary>
    Private Sub cmdBuscarDeposito_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBuscarDeposito.Click
        Dim ofdEmp As OpenFileDialog

        ofdEmp = New OpenFileDialog
        ofdEmp.Title = "ZenroRel"
        ofdEmp.DefaultExt = "jpg"
        ofdEmp.Filter = "Archivos de Imagen (JPEG , GIF, BMP)|*.jpg;*.gif;*.bmp|Todos los archivos|*.*"
        ofdEmp.FileName = ""
        ofdEmp.CheckFileExists = True
        ofdEmp.CheckPathExists = True
        ofdEmp.InitialDirectory = AP_Ubicacion

        If ofdEmp.ShowDialog <> DialogResult.OK Then
            Exit Sub
        End If

        Try
            ' The old image is disposed only after the new one is assigned. If loading fails,
            ' picDepo keeps showing the previous image and nothing else changes.
            Dim imgAnterior As Image = picDepo.Image
            picDepo.Image = Image.FromFile(ofdEmp.FileName)
            If imgAnterior IsNot Nothing Then imgAnterior.Dispose()
        Catch ex As Exception
            MsgBox("Erro al cargar la imagen." & vbNewLine & ex.Message, MsgBoxStyle.Critical, Text)
            Exit Sub
        End Try

        ' The path is written while boEnProceso is True, so handlers that check the flag return
        ' early instead of reacting to this change.
        boEnProceso = True

        txArchivoDeposito.Text = ofdEmp.FileName

        cmdDesp2.Enabled = True
        cmdDesp3.Enabled = True

        boEnProceso = False

    End Sub
    ''' <summary>
    ''' Builds an HTML e-mail with up to three attachments joined by "||". The order is the request
    ''' PDF, the file from subSolicitudINA, then the deposit image, for example
    ''' "sol.pdf||ina.pdf||dep.jpg".
    ''' </summary>
    Private Sub cmdCorreo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCorreo.Click
        On Error GoTo L_Err

        Dim boResp As Boolean
        Dim sArchS As String
        Dim sArchivos As String

        sArchS = ""
        sArchivos = ""

        ' If the path box was edited but not yet processed, its Validating handler is run first so
        ' sArchivoDeposito matches the text.
        If sArchivoDeposito <> txArchivoDeposito.Text Then
            txArchivoDeposito_Validating(sender, Nothing)
        End If

        boResp = False
        ' The data is saved before it is checked, so even a request that subVerificarDatos stops
        ' is still stored.
        subGuardarDatos("", boResp)

        If subVerificarDatos() Then
            Exit Sub
        End If

        ' The label text has its "Código Servidor: " prefix removed to pass the bare server code.
        ' cmdPDF makes the same call with True as the last argument.
        pfPDF_Solicitud(sArchS, sArchivoDeposito, Replace(lbCodServidor.Text, "Código Servidor: ", ""), False)

        If sArchS <> "" Then
            If sArchivos <> "" Then
                sArchivos = sArchivos & "||"
            End If
            sArchivos = sArchivos & CS_Trim(sArchS)
        End If

        ' Cleared so the PDF attached above is not attached again below.
        sArchS = ""
        subSolicitudINA(sArchS)

        If sArchS <> "" Then
            If sArchivos <> "" Then
                sArchivos = sArchivos & "||"
            End If
            sArchivos = sArchivos & CS_Trim(sArchS)
        End If

        sArchS = sArchivoDeposito
        If sArchS <> "" Then
            If sArchivos <> "" Then
                sArchivos = sArchivos & "||"
            End If
            sArchivos = sArchivos & CS_Trim(sArchivoDeposito)
        End If

        ' The same text that cmdTexto writes with line breaks is built here with <br> separators
        ' and wrapped in a minimal ISO-8859-1 HTML page for the mail body.
        sArchS = subDatosTexto("<br>")
        sArchS = "<html><head><meta content=""text/html; charset=ISO-8859-1"" http-equiv=""content-type""><title></title></head><body>" & sArchS & "</body></html>"

        pfw_CorreoACE(Text, sArchS, True, sArchivos)

        Exit Sub
' Any runtime error in the steps above lands here. It reports the error number and text and clears
' boEnProceso.
L_Err:
        MsgBox("Error al generar el correo electrónico" & vbNewLine &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Text)
        boEnProceso = False
        Exit Sub
        Resume
    End Sub
    ''' <summary>
    ''' Collapses the top panel to 40 pixels and hides panelUbica. cmdDesp1 is shown to expand it
    ''' again.
    ''' </summary>
    Private Sub cmdDesp0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDesp0.Click
        panelInicial.Height = 40
        panelInicial.BackColor = Color.White
        panelInicial.BorderStyle = BorderStyle.None
        panelUbica.Visible = False
        cmdDesp0.Visible = False
        cmdDesp1.Visible = True

        ' The form height follows its lowest visible block plus a 35-pixel margin: panelCodigo
        ' when the request is shown, otherwise panelEnviarSolicitud. For example, panelCodigo at
        ' Top 400 with Height 120 gives a height of 555.
        Height = (If(chkMostrarSolicitud.Checked, panelCodigo.Top + panelCodigo.Height, panelEnviarSolicitud.Top + panelEnviarSolicitud.Height)) + 35

    End Sub
    Private Sub cmdDesp1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDesp1.Click
        panelInicial.Height = 110
        panelInicial.BackColor = Color.Silver
        panelInicial.BorderStyle = BorderStyle.Fixed3D
        panelUbica.Visible = True
        cmdDesp0.Visible = True
        cmdDesp1.Visible = False

        Height = (If(chkMostrarSolicitud.Checked, panelCodigo.Top + panelCodigo.Height, panelEnviarSolicitud.Top + panelEnviarSolicitud.Height)) + 35

    End Sub
    ''' <summary>
    ''' Collapses the purchase panel. The path box moves 6 pixels below the invoice number and takes
    ''' its height, and the panel ends 3 pixels under cmdDesp2.
    ''' </summary>
    Private Sub cmdDesp2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDesp2.Click
        txArchivoDeposito.Top = txFA_NoFact.Top + txFA_NoFact.Height + 6
        txArchivoDeposito.Height = txFA_NoFact.Height
        panelCompra.Height = cmdDesp2.Top + cmdDesp2.Height + 3

        panelCompra.BackColor = Color.White
        panelCompra.BorderStyle = BorderStyle.None
        panelImagen.Visible = False
        cmdDesp2.Visible = False
        cmdDesp3.Visible = True

        Height = (If(chkMostrarSolicitud.Checked, panelCodigo.Top + panelCodigo.Height, panelEnviarSolicitud.Top + panelEnviarSolicitud.Height)) + 35
    End Sub
    ''' <summary>
    ''' Expands the purchase panel. The path box becomes 37 pixels tall at the button's top, and
    ''' panelImagen fits below it with 8 pixels of space. For example, Top 50 with a 200-pixel image
    ''' panel gives a panel height of 295.
    ''' </summary>
    Private Sub cmdDesp3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDesp3.Click
        txArchivoDeposito.Top = cmdDesp3.Top
        txArchivoDeposito.Height = 37

        panelCompra.Height = txArchivoDeposito.Top + txArchivoDeposito.Height + 8 + panelImagen.Height


        panelCompra.BackColor = Color.Silver
        panelCompra.BorderStyle = BorderStyle.Fixed3D
        panelImagen.Visible = True
        cmdDesp2.Visible = True
        cmdDesp3.Visible = False

        Height = (If(chkMostrarSolicitud.Checked, panelCodigo.Top + panelCodigo.Height, panelEnviarSolicitud.Top + panelEnviarSolicitud.Height)) + 35
    End Sub

    ''' <summary>
    ''' Sends the request straight to the web service. It builds the address, payment and billing
    ''' sections from the text boxes and attaches the deposit image bytes as Data1 only when the
    ''' path names an existing file.
    ''' </summary>
    Private Sub cmdEnviarSolicitud_Click(sender As Object, e As EventArgs) Handles cmdEnviarSolicitud.Click, cmdEnviarSolicitud2.Click
        If subVerificarDatos() Then Exit Sub

        subEnEsperaAutoriza(True)

        Dim ACEws As New modACE_WS
        Dim solic As DatosSolicitud = subCrearSolicitud()
        If solic Is Nothing Then Exit Sub

        Dim adjuntos As New DatosConAdjuntos() With {
            .Data1 = Nothing,
            .Data2 = Nothing,
            .Data3 = Nothing,
            .Data4 = Nothing
        }

        Dim solicInfo = New DatosSolicitaInfoAdd With {
                .Calle = txSol_Calle.Text,
                .NoExt = txSol_NoExt.Text,
                .NoInt = txSol_NoInt.Text,
                .Colonia = txSol_Col.Text,
                .Municipio = txSol_Mun.Text,
                .Ciudad = txSol_Cd.Text,
                .Estado = txSol_Edo.Text,
                .Cp = txSol_CP.Text,
                .Telefono = txSol_Tel.Text,
                .Correo = txSol_EMail.Text,
                .Giro = txSol_Giro.Text,
                .Responsable = txSol_Contacto.Text
            }
        solic.datosSolicitaInfoAdd = solicInfo

        Dim solicPago = New DatosSolicitaPago With {
                .Distribuidor = txFA_Dist.Text,
                .FormaPago = cbFA_FormaDePago.Text,
                .FechaFact = fechaT(fFactura),
                .NumeroFact = txFA_NoFact.Text,
                .ImpFact = CDbl(txFA_Importe.Text)
            }

        Dim rutaImagen As String = txArchivoDeposito.Text

        If Not String.IsNullOrEmpty(rutaImagen) AndAlso File.Exists(rutaImagen) Then
            ' Path.GetExtension keeps the dot, so TipoImagen holds values such as ".jpg".
            solicPago.TipoImagen = Path.GetExtension(rutaImagen)
            adjuntos.Data1 = File.ReadAllBytes(rutaImagen)
        End If
        solic.datosSolicitaPago = solicPago

        Dim solicFacturar = New DatosSolicitaFacturarA With {
                .RegistradoA = txSol_Nom.Text,
                .Rfc = txSol_RFC.Text,
                .RegimenFiscal = "",
                .Cp = txSol_CP.Text,
                .Correo = txSol_EMail.Text
            }
        solic.datosSolicitaFacturarA = solicFacturar

        lbEnEspera.Text = "Enviando solicitud a www.servidor-registro.example"

        Dim resultado As RespuestaDeviceValidar = ACEws.ACE_Solicitud(solic, adjuntos, True, False)

        ' Code 101 with a 21-character CompanyId is treated as an immediate authorization. It is
        ' split into four 4-character groups (characters 1-4, 5-8, 9-12, 13-16) and a final
        ' 5-character group (17-21), then validated.
        If resultado.Code = 101 Then
            Dim autorizacion As String = resultado.CompanyId

            If Not autorizacion Is Nothing AndAlso Not String.IsNullOrEmpty(autorizacion) AndAlso autorizacion.Length = 21 Then
                txCodAuto1.Text = Mid(autorizacion, 1, 4)
                txCodAuto2.Text = Mid(autorizacion, 5, 4)
                txCodAuto3.Text = Mid(autorizacion, 9, 4)
                txCodAuto4.Text = Mid(autorizacion, 13, 4)
                txCodAuto5.Text = Mid(autorizacion, 17)

                subValidarAutoriza()
                Exit Sub
            End If
        End If

        ' Any code other than 100 or 101 is an error, and the waiting state is cleared.
        If Not resultado.Code = 100 And Not resultado.Code = 101 Then
            MsgBox("Error al enviar la solicitud al servidor de DalraVia" & vbNewLine &
                    $"{resultado.Code} - {resultado.Response}",
                    MsgBoxStyle.Critical, "Envío de solicitud al servidor de DalraVia")

            enEsperaAutoriza = False
            subEnEsperaAutoriza(False)
        Else
            ' Codes 100 and 101 without a usable code show the service response and start both
            ' timers, Timer1 every 3000 ms and Timer2 every 1250 ms, to keep waiting for the
            ' authorization.
            lbEnEspera.Text = resultado.Response

            Timer1.Interval = 3000
            Timer2.Interval = 1250

            Timer1.Enabled = True
            Timer2.Enabled = True


        End If
    End Sub
    ''' <summary>
    ''' Saves the form and produces the request PDF through pfPDF_Solicitud. Unlike the e-mail and
    ''' text exports, it does not call subVerificarDatos.
    ''' </summary>
    Private Sub cmdPDF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPDF.Click
        Dim boResp As Boolean
        Dim sPDF As String

        If sArchivoDeposito <> txArchivoDeposito.Text Then
            txArchivoDeposito_Validating(sender, Nothing)
        End If

        boResp = False
        subGuardarDatos("", boResp)

        sPDF = ""
        pfPDF_Solicitud(sPDF, sArchivoDeposito, Replace(lbCodServidor.Text, "Código Servidor: ", ""), True)

    End Sub
    Private Sub cmdModificarTipoInstalacion_Click(sender As Object, e As EventArgs) Handles cmdModificarTipoInstalacion.Click
        subModificarinstalacion()
    End Sub
    ''' <summary>
    ''' Exports the request data to a text file. sError is updated before each stage, so the error
    ''' handler below reports which step failed.
    ''' </summary>
    Private Sub cmdTexto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTexto.Click
        On Error GoTo L_Err

        Dim sError As String
        Dim sFolder As String
        Dim ofd As SaveFileDialog
        Dim boResp As Boolean
        Dim sDatos As String

        sError = "Error al crear los datos a exportar"


        Dim sCa As String = ""
        boResp = False
        subGuardarDatos(sCa, boResp)


        If subVerificarDatos() Then
            Exit Sub
        End If

        sError = "Error al buscar la ubicación para guardar el archivo"
        ofd = New SaveFileDialog
        ofd.Title = "ZenroRel"
        ofd.DefaultExt = "txt"
        ofd.Filter = "Archivos de texto|*.txt"
        ofd.FileName = "Codigo_Solicitud_QuavoRa.txt"
        ofd.CheckFileExists = False
        ofd.CheckPathExists = False
        ofd.InitialDirectory = AP_Ubicacion

        If ofd.ShowDialog <> DialogResult.OK Then
            Exit Sub
        End If

        sError = "Error al verificar la carpeta donde se guardará el archivo"
        sFolder = My.Computer.FileSystem.GetParentPath(ofd.FileName)

        ' The folder chosen in the dialog is created if missing and checked again, so the write
        ' below never targets an absent folder.
        If Not My.Computer.FileSystem.DirectoryExists(sFolder) Then
            My.Computer.FileSystem.CreateDirectory(sFolder)
            If Not My.Computer.FileSystem.DirectoryExists(sFolder) Then
                MsgBox("No ha sido posible crear la carpeta seleccionada", MsgBoxStyle.Critical, Text)
                Exit Sub
            End If
        End If

        sError = "Error al crear los datos a exportar."
        sDatos = subDatosTexto(vbNewLine)

        sError = "Error al guardar los datos a exportar"
        ' An existing file is deleted and confirmed gone before the new one is written, and the
        ' user is told if it could not be removed.
        If My.Computer.FileSystem.FileExists(ofd.FileName) Then
            My.Computer.FileSystem.DeleteFile(ofd.FileName)
        End If
        If My.Computer.FileSystem.FileExists(ofd.FileName) Then
            MsgBox("El archivo seleccionado ya existe y no ha sido posible borrarlo, favor de verificar...", MsgBoxStyle.Critical, Text)
            Exit Sub
        End If

        File.WriteAllText(ofd.FileName, sDatos)

        MsgBox("El archivo ha sido creado correctamente", MsgBoxStyle.Information, Text)

        Exit Sub
L_Err:
        ' The error number and description are appended only when an error is actually set.
        If Err.Number <> 0 Then
            sError = sError & vbNewLine &
                     "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sError, MsgBoxStyle.Critical, Text)
    End Sub
    Private Sub cmdValidar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdValidar.Click
        subValidarAutoriza()
    End Sub
    ''' <summary>
    ''' The form is saved first because End stops the whole program at once and no further code of
    ''' this form runs.
    ''' </summary>
    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSalir.Click
        Dim sCa As String = ""

        Dim boRes As Boolean = False
        subGuardarDatos(sCa, boRes)

        End
    End Sub
End Class

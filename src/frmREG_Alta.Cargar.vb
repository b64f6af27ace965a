Imports Microsoft.Win32

Partial Public Class frmREG_Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the installation and the buyer's data of HKLM\SOFTWARE\DalraVia\ZenroRel_2026 into the
    ''' form. The terminal types first take the buyer's data of the server's shared file and lock it.
    ''' </summary>
    Private Sub frmREG_Alta_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim aTipos() As String = {"SERVIDOR", "RED", "EDUCACION", "ALUMNO-EDUCACION", "RED-EDUCACION", "MAESTRO-EDUCACION"}
        Dim iTipo As Integer = Array.IndexOf(aTipos, AP_TipoAuto)
        Dim boTerminal As Boolean = AP_TipoAuto = "RED" Or AP_TipoAuto = "RED-EDUCACION" Or AP_TipoAuto = "MAESTRO-EDUCACION"

        lbVer.Text = "Versión " & Format(My.Application.Info.Version.Major, "0") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Build, "00")
        lbSysOp.Text = pfw_VersionWin()
        txAP_Ubic.Text = AP_Ubicacion
        txAP_UbicEM.Text = AP_DB_Ubicacion
        txUbicacionAplicacion.Text = AP_Ubicacion
        ' aTipos follows the order of cbTipoInstalacion's items (subModificarinstalacion maps them back)
        If iTipo >= 0 Then cbTipoInstalacion.SelectedIndex = iTipo
        txTipoInst.Text = If(iTipo >= 0, cbTipoInstalacion.Text, AP_TipoAuto)

        ' The shared file of a network installation is in the server's data folder
        sHDD_Red = If(AP_DB_Ubicacion <> "", AP_DB_Ubicacion, AP_Ubicacion)
        sArchivoRed = sHDD_Red & "ZenroRel2026.ini"

        Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", True)
        If regKey Is Nothing Then
            MsgBox("No ha sido posible crear el registro de la aplicación, es posible que no tenga permisos de administrador para crear el registro", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        ' Buyer's data of the previous version, when this one has none yet
        If CStr(regKey.GetValue("RegistradoA", "")) = "" Then subActualizarDatos()
        If boTerminal Then pfaVerifDatosServidor(regKey)

        ' The request code is made once per installation (changing the type clears it)
        sSolicitud = CStr(regKey.GetValue("Solicitud", ""))
        If sSolicitud = "" Then
            sSolicitud = Guid.NewGuid().ToString("N").ToUpper().Substring(0, 20)
            regKey.SetValue("Solicitud", sSolicitud)
            regKey.SetValue("FechaSolicitud", pffFecha(Now(), "FSL", True))
        End If
        txCodSol.Text = Mid(sSolicitud, 1, 4) & "-" & Mid(sSolicitud, 5, 4) & "-" & Mid(sSolicitud, 9, 4) & "-" & Mid(sSolicitud, 13, 4) & "-" & Mid(sSolicitud, 17)
        lbCodServidor.Text = "Código Servidor: " & If(boTerminal, pfwIni_Leer(sArchivoRed, "Registro", "Solicitud", ""), sSolicitud)
        lbCodServidor.Visible = boTerminal

        boEnProceso = True
        txSol_Nom.Text = regKey.GetValue("RegistradoA", "")
        txSol_RFC.Text = regKey.GetValue("RFC", "")
        txSol_Calle.Text = regKey.GetValue("Calle", "")
        txSol_NoExt.Text = regKey.GetValue("NoExt", "")
        txSol_NoInt.Text = regKey.GetValue("NoInt", "")
        txSol_Col.Text = regKey.GetValue("Colonia", "")
        txSol_Mun.Text = regKey.GetValue("Municipio", "")
        txSol_Cd.Text = regKey.GetValue("Ciudad", "")
        txSol_Edo.Text = regKey.GetValue("Estado", "")
        txSol_CP.Text = regKey.GetValue("CP", "")
        txSol_Tel.Text = regKey.GetValue("Telefono", "")
        txSol_EMail.Text = regKey.GetValue("Correo", "")
        txSol_Giro.Text = regKey.GetValue("Giro", "")
        txSol_Contacto.Text = regKey.GetValue("Contacto", "")
        Dim sDist As String = regKey.GetValue("Distribuidor", "")
        ' An empty or listed distributor selects its entry, any other one "OTRO:" with its text
        cbFA_Dist.SelectedIndex = If(sDist = "" Or cbFA_Dist.Items.Contains(sDist), Math.Max(cbFA_Dist.Items.IndexOf(sDist), 0), 1)
        txFA_Dist.Text = If(cbFA_Dist.SelectedIndex = 1, sDist, cbFA_Dist.Text)
        cbFA_FormaDePago.Text = regKey.GetValue("FormaDePago", "")
        txFA_FechaPago.Text = regKey.GetValue("FechaFact", "")
        If txFA_FechaPago.Text <> "" Then fFactura = CVFechaF(CVFecha(txFA_FechaPago.Text))
        txFA_NoFact.Text = regKey.GetValue("NumeroFact", "")
        txFA_Importe.Text = regKey.GetValue("Deposito", "")
        txArchivoDeposito.Text = regKey.GetValue("ImagenDeposito", "")
        regKey.Close()
        boEnProceso = False
        If txArchivoDeposito.Text <> "" Then txArchivoDeposito_Validating(txArchivoDeposito, New System.ComponentModel.CancelEventArgs)

        subVerifFormaDePago()
        subBloquearTx()
        ' A terminal registers itself in the server's list of terminals
        If boTerminal Then pfaPasarSolicitudServidor()

        enEsperaAutoriza = False
        subEnEsperaAutoriza(False)
        subVerificarCodigos()
    End Sub

    ''' <summary>
    ''' Takes the authorisation code of txCodAuto1-5 only when the licence server confirms it is the
    ''' one it granted for this request (SolicitaVerifica of this DeviceId), and stores it. Any other
    ''' code is refused with a message.
    ''' </summary>
    Private Sub subValidarAutoriza()
        Dim sAutoriza As String = UCase(txCodAuto1.Text & txCodAuto2.Text & txCodAuto3.Text & txCodAuto4.Text & txCodAuto5.Text)
        If sAutoriza.Length <> 21 Then
            MsgBox("El código de autorización debe tener 21 caracteres, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        Dim sOtorgado As String = ""
        Dim sRespuesta As String = ""
        Try
            Dim solic As DatosSolicitud = subCrearSolicitud()
            If solic Is Nothing Then Exit Sub
            Dim resultado As RespuestaDeviceValidar = New modACE_WS().ACE_Solicitud(solic, New DatosConAdjuntos, True, True)
            sRespuesta = resultado.Code & " - " & resultado.Response
            If resultado.Code > 100 And resultado.Code < 300 Then sOtorgado = UCase(If(resultado.CompanyId, ""))
        Catch ex As Exception
            sRespuesta = ex.Message
        End Try
        If sOtorgado = "" OrElse sOtorgado <> sAutoriza Then
            MsgBox("El código de autorización no corresponde a esta solicitud, favor de verificar..." & vbCrLf & sRespuesta, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        If subGuardarDatos(sAutoriza) Then Exit Sub
        AP_Autoriza = sAutoriza
        enEsperaAutoriza = False
        subEnEsperaAutoriza(False)
        MsgBox("El código de autorización de uso ha sido registrado correctamente", MsgBoxStyle.Information, Me.Text)
    End Sub

End Class

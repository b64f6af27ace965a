Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' Registration (frmREG_Alta, from Acerca de › Registrar), mail to support and the uninstall hand-over. The licence
''' stand-in (stubs/Licencias/bin/Licencias.exe, always refuses) and an SMTP server that prints what it receives (python3 -m smtpd)
''' are started here on free ports, and the settings are pointed at them in memory. Message boxes are closed and their text kept.
''' </summary>
Public Class RegistroTests

    Private Shared ReadOnly Formas As ZenroRel.My.MyProject.MyForms = ZenroRel.My.MyProject.Forms
    Private Const NP As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Runs accion, answering every modal window with r; returns the text of the message boxes.</summary>
    Private Shared Function Mensajes(accion As Action, Optional r As DialogResult = DialogResult.OK) As String
        Dim texto As New StringBuilder
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                    texto.AppendLine(CStr(If(f.GetType().GetField("msgbox_text", NP)?.GetValue(f), f.Text)))
                                    f.DialogResult = r
                                Next
                            End Sub
        tm.Start()
        Try : accion() : Finally : tm.Dispose() : End Try
        Return texto.ToString()
    End Function

    ''' <summary>Starts a server on a free port of 127.0.0.1 ({0} in sArgs) and waits for it; what it prints goes to salida.</summary>
    Private Shared Function Servidor(sExe As String, sArgs As String, ByRef iPuerto As Integer, salida As StringBuilder) As Process
        Dim l As New TcpListener(Net.IPAddress.Loopback, 0)
        l.Start() : iPuerto = CType(l.LocalEndpoint, Net.IPEndPoint).Port : l.Stop()
        Dim p As Process = Process.Start(New ProcessStartInfo(sExe, String.Format(sArgs, iPuerto)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler p.OutputDataReceived, Sub(s, e) salida.AppendLine(e.Data)
        p.BeginOutputReadLine()
        For i As Integer = 1 To 50
            Try : Using c As New TcpClient("127.0.0.1", iPuerto) : End Using : Exit For : Catch ex As SocketException : Threading.Thread.Sleep(100) : End Try
        Next
        Return p
    End Function

    Private Shared Function Correo(salida As StringBuilder) As Process
        Dim iPuerto As Integer
        Correo = Servidor("python3", "-u -m smtpd -n -c DebuggingServer 127.0.0.1:{0}", iPuerto, salida)
        ZenroRel.My.MySettings.Default("Correo_Servidor") = "127.0.0.1"
        ZenroRel.My.MySettings.Default("Correo_Puerto") = iPuerto
        ZenroRel.My.MySettings.Default("Correo_SSL") = False
    End Function

    ''' <summary>The registration form of a server installation, open and filled in.</summary>
    Private Shared Function Registro() As frmREG_Alta
        Entorno.Preparar()
        AP_TipoAuto = "SERVIDOR"
        Dim frm As frmREG_Alta = Formas.frmREG_Alta
        frm.Show()
        frm.txSol_Nom.Text = "Comercial de Prueba SA" : frm.txSol_RFC.Text = "CPR010101AB1" : frm.txSol_CP.Text = "01000"
        frm.txSol_Tel.Text = "55-1234-5678" : frm.txSol_EMail.Text = "prueba@ejemplo.example"
        frm.txFA_FechaPago.Text = pffFecha(Date.Today, "FSL", True) : frm.txFA_NoFact.Text = "F-1" : frm.txFA_Importe.Text = "1,500.00"
        Return frm
    End Function

    <Fact>
    Public Sub AcercaDe_RegistrarAbreLaSolicitud()
        Entorno.Preparar()
        Formas.frmAY_AcercaDe.Show()
        Assert.Equal("Programa sin autorización de uso", Formas.frmAY_AcercaDe.lbAutoriza.Text)
        Mensajes(Sub() GetType(Control).GetMethod("OnDoubleClick", NP).Invoke(Formas.frmAY_AcercaDe.pic01, {EventArgs.Empty}), DialogResult.Yes)
        Assert.Matches("^[0-9A-F]{4}(-[0-9A-F]{4}){4}$", Formas.frmREG_Alta.txCodSol.Text)
        ' Registration's own About button, while About (which opened it) is still shown
        Formas.frmREG_Alta.Show()
        Assert.Contains("Acerca de ZenroRel", Mensajes(Sub() Formas.frmREG_Alta.cmdAcercaDe.PerformClick()))
        Formas.frmAY_AcercaDe.Close()
        Formas.frmREG_Alta.Dispose()
    End Sub

    <Fact>
    Public Sub SolicitudRechazadaYCodigoNoOtorgado()
        Dim log As New StringBuilder, d As String = AppDomain.CurrentDomain.BaseDirectory, iPuerto As Integer
        While Not Directory.Exists(Path.Combine(d, "stubs", "Licencias")) : d = Path.GetDirectoryName(d.TrimEnd("/"c)) : End While
        Dim p As Process = Servidor("mono", """" & Path.Combine(d, "stubs", "Licencias", "bin", "Licencias.exe") & """ {0}", iPuerto, log)
        ZenroRel.My.MySettings.Default("Licencias_Servidor") = "127.0.0.1:" & iPuerto & "/"
        Dim frm As frmREG_Alta = Registro()
        Try
            Assert.Contains("2 - Servidor de licencias de prueba: la solicitud no ha sido autorizada", Mensajes(Sub() frm.cmdEnviarSolicitud.PerformClick()))
            Assert.False(frm.lbEnEspera.Visible)
            ' A code typed by hand that the server did not grant for this request is refused and not stored
            Dim s As String = Mensajes(Sub()
                                           frm.txCodAuto1.Text = "ABCD" : frm.txCodAuto2.Text = "EFGH" : frm.txCodAuto3.Text = "IJKL"
                                           frm.txCodAuto4.Text = "MNOP" : frm.txCodAuto5.Text = "QRSTU"
                                       End Sub)
            Assert.Contains("no corresponde a esta solicitud", s)
            Assert.Contains("POST /AuthDevices/SolicitaVerifica", log.ToString())
            Assert.Equal("", AP_Autoriza)
            Assert.Equal("", CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026").GetValue("Autorizacion", "")))
        Finally
            frm.Dispose() : p.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub SolicitudTextoPDFYCorreo()
        Dim log As New StringBuilder, p As Process = Correo(log), frm As frmREG_Alta = Registro()
        Try
            Assert.Contains("R.F.C.: CPR010101AB1", CStr(GetType(frmREG_Alta).GetMethod("subDatosTexto", NP).Invoke(frm, {vbNewLine})))
            Dim sAbiertos As String = PDFTests.Abridor()
            frm.cmdPDF.PerformClick()
            Assert.EndsWith(".pdf", PDFTests.Abierto(sAbiertos))
            Assert.Equal("", Mensajes(Sub() frm.cmdCorreo.PerformClick()))
            Threading.Thread.Sleep(500)
            Assert.Contains("To: soporte@servicio.example", log.ToString())
            Assert.Contains("filename=""Solicitud de registro ZenroRel CPR010101AB1.pdf""", log.ToString())
        Finally
            frm.Dispose() : p.Kill()
        End Try
    End Sub

    ''' <summary>The registration mail with a deposit image: the mail carries the request PDF and the image once each.</summary>
    <Fact>
    Public Sub CorreoAdjuntaPDFYDepositoUnaVezCadaUno()
        Dim log As New StringBuilder, p As Process = Correo(log), frm As frmREG_Alta = Registro()
        Dim sDeposito As String = Path.Combine(Path.GetTempPath(), "deposito_prueba.bmp")
        Using bmp As New System.Drawing.Bitmap(4, 4) : bmp.Save(sDeposito, System.Drawing.Imaging.ImageFormat.Bmp) : End Using
        Try
            frm.txArchivoDeposito.Text = sDeposito
            Assert.Equal("", Mensajes(Sub() frm.cmdCorreo.PerformClick()))
            Threading.Thread.Sleep(500)
            Dim sLog As String = log.ToString()
            Assert.Equal(1, RegularExpressions.Regex.Matches(sLog, "filename=""?deposito_prueba\.bmp").Count)
            Assert.Equal(1, RegularExpressions.Regex.Matches(sLog, "filename=""Solicitud de registro ZenroRel CPR010101AB1.pdf""").Count)
        Finally
            frm.Dispose() : p.Kill()
        End Try
    End Sub

    ''' <summary>
    ''' A wrong support code is refused. With the day's code the job runs to its End, so that part runs in a child test
    ''' process (ZR_CODIGO_DEL_DIA=1) on the same registry; this process keeps its own copy of the key, so Mono's registry file is read.
    ''' </summary>
    <Fact>
    Public Sub TipoInstalacion_CodigoDelDia()
        Dim frm As frmREG_Alta = Registro(), sUbic As String = Path.GetTempPath().Replace("/", "\")
        frm.panTipoInstalacion.Visible = True
        frm.cbTipoInstalacion.Text = "TERMINAL"
        frm.txUbicacionAplicacion.Text = sUbic
        Dim f As String = pffFecha(Now, "FLA", True)
        frm.txVerificacionAcceso.Text = If(Environment.GetEnvironmentVariable("ZR_CODIGO_DEL_DIA") = "1", "asesor0" & Mid(f, 4, 1) & Mid(f, 5, 1) & Mid(f, 7, 1) & Mid(f, 8, 1) & Mid(f, 6, 1), "asesor0xxxxx")
        Assert.Contains("La verificación de acceso no es correcta", Mensajes(Sub() frm.cmdModificarTipoInstalacion.PerformClick(), DialogResult.Yes))
        frm.Dispose()
        Assert.Equal("MONOUSUARIO", CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026").GetValue("TipoSeguridad")))
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -method {2}.TipoInstalacion_CodigoDelDia -noshadow",
                                        Environment.GetCommandLineArgs()(0), GetType(RegistroTests).Assembly.Location, GetType(RegistroTests).FullName)) With {.UseShellExecute = False}
        psi.EnvironmentVariables("ZR_CODIGO_DEL_DIA") = "1"
        Assert.True(Process.Start(psi).WaitForExit(120000))
        Dim sValores As String = File.ReadAllText(Path.Combine(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), "LocalMachine", "software", "dalravia", "zenrorel_2026", "values.xml"))
        Assert.Contains("<value name=""TipoSeguridad""" & vbLf & "type=""string"">RED</value>", sValores)
        Assert.Contains("<value name=""DB_Ubicacion""" & vbLf & "type=""string"">" & sUbic & "</value>", sValores)
    End Sub

    <Fact>
    Public Sub Salir_GuardaElFormulario()
        Dim frm As frmREG_Alta = Registro()
        Assert.False(CBool(GetType(frmREG_Alta).GetMethod("subGuardarDatos", NP).Invoke(frm, {"", False})))
        frm.Dispose()
        For Each sClave As String In {"SOFTWARE\DalraVia\ZenroRel_2026", "SOFTWARE\Wow6432Node\DalraVia\ZenroRel_2026"}
            Assert.Equal("Comercial de Prueba SA", CStr(Registry.LocalMachine.OpenSubKey(sClave).GetValue("RegistradoA")))
        Next
        frm = Formas.frmREG_Alta
        frm.Show()
        Assert.Equal("CPR010101AB1", frm.txSol_RFC.Text)
        Assert.Equal("1,500.00", frm.txFA_Importe.Text)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub CorreoASoporteConAdjunto()
        Dim log As New StringBuilder, p As Process = Correo(log), sAdjunto As String = Path.Combine(Path.GetTempPath(), "adjunto_soporte.txt")
        Entorno.AbrirEmpresaNueva()
        Dim sEmpresa As String = AP_DBu_EMA
        ' As on a fresh installation, the company copy's default folder (Respaldos\Contabilidad\) does not exist
        Dim sResp As String = (AP_Ubicacion & "Respaldos\Contabilidad").Replace("\", "/")
        If Directory.Exists(sResp) Then Directory.Delete(sResp, True)
        File.WriteAllText(sAdjunto, "archivo de prueba")
        Try
            Formas.frmAP_Menu.tsmi_AY_CorreoACE.PerformClick()
            Dim frm As frmUT_CorreoACE = Formas.frmUT_CorreoACE
            frm.txAsunto.Text = "Consulta de prueba" : frm.txMensaje.Text = "Hola soporte" : frm.txAdjunto1.Text = sAdjunto
            ' Adjuntar la empresa actual: a copy of the company file goes along and the company is open again afterwards
            GetType(Control).GetMethod("OnClick", NP).Invoke(frm.chkEM_Adjuntar, {EventArgs.Empty})
            Assert.Equal("", Mensajes(Sub() frm.cmdCorreo.PerformClick()))
            Threading.Thread.Sleep(500)
            Assert.Contains("Subject: Consulta de prueba", log.ToString())
            Assert.Contains("filename=adjunto_soporte.txt", log.ToString().Replace("""", ""))
            Assert.Contains("filename=" & pfwPath_Archivo(sEmpresa, False) & "_", log.ToString().Replace("""", ""))
            Assert.Equal(sEmpresa, AP_DBu_EMA)
            frm.Close()
        Finally
            p.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Desinstalacion_EntregaAlDesinstaladorAusente()
        Entorno.Preparar()
        Assert.Contains("No se puede localizar el archivo de la desinstalación del programa", Mensajes(Sub() Formas.frmAP_Menu.tsmi_UT_Desintala.PerformClick()))
    End Sub

End Class

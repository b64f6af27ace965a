''' <summary>
''' The start of the program (frmAP_Menu's Load) and the main window's own jobs: Salir,
''' Manual, Acerca de, update banner.
''' </summary>
Public Class InicioTests

    ''' <summary>The program's default form instances (My.Forms).</summary>
    Private Shared ReadOnly Property Formas As ZenroRel.My.MyProject.MyForms
        Get
            Return ZenroRel.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>
    ''' Shows the main window through its own start. The login (frmUS_Act) runs in the "no users"
    ''' mode, which logs in without a dialog: a login that fails would End the test process.
    ''' </summary>
    Private Shared Function AbrirMenu() As frmAP_Menu
        ' The start under test begins with no main window (another test may have left one open)
        If AP_DBg_EMA <> "" Then pfrEMA_Cerrar(True)
        If Formas.frmAP_Menu.Visible Then Formas.frmAP_Menu.Close()
        Entorno.Preparar()
        Assert.False(pfrUS_ManejoUS_Guardar(False, True))
        Dim frm As frmAP_Menu = Formas.frmAP_Menu
        frm.Show()
        Return frm
    End Function

    Private Shared Sub CerrarMenu(frm As frmAP_Menu)
        frm.Close()
        pfrUS_ManejoUS_Guardar(False, False)
    End Sub

    <Fact>
    Public Sub Inicio_AbreMenuConEjerciciosSinEmpresa()
        Dim frm As frmAP_Menu = AbrirMenu()
        Try
            ' Installation values of the registry key
            Assert.False(pfaInstalacion())
            Assert.Equal("MONOUSUARIO", AP_TipoAuto)
            Assert.False(AP_EsEducacion)
            Assert.EndsWith("\", AP_Ubicacion)
            Assert.Equal("", AP_Autoriza)
            ' Year list from the current year down to 2014, not selectable without a company
            Assert.Equal(Date.Today.Year - 2014 + 1, frm.cbEjercicio.Items.Count)
            Assert.Equal(CStr(Date.Today.Year), frm.cbEjercicio.Text)
            Assert.False(frm.cbEjercicio.Enabled)
            Assert.False(frm.tsmi_EM_Cerrar.Enabled)
            Assert.False(frm.tsmi_UT_Resp.Enabled)
            Assert.True(frm.tsmi_EM_Selec.Enabled)
            Assert.StartsWith("v ", frm.ts4.Text)
            ' Logged in, the user shown in the status bar
            Assert.NotEqual(0L, IdUsuarioAct)
            If IdUsuarioAct > 0 Then Assert.Equal("Usuario: " & pfrUS_Nombre(IdUsuarioAct, False, False, ""), frm.ts3.Text)

            ' A company opening enables what acts on it
            pfaVerifMenus(True, -1)
            Assert.True(frm.cbEjercicio.Enabled)
            Assert.True(frm.tsmi_EM_Cerrar.Enabled)
            pfaVerifMenus(False, -1)
        Finally
            CerrarMenu(frm)
        End Try
    End Sub

    <Fact>
    Public Sub CerrarMenuSinEmpresa()
        Dim frm As frmAP_Menu = AbrirMenu()
        ' Salir closes the window (frmAP_Menu_Close), then ExitD ends the process, which a test can't.
        CerrarMenu(frm)
        Assert.True(frm.IsDisposed)
        Assert.Equal("", AP_DBg_EMA)
    End Sub

    ''' <summary>The first digit of a year typed in the year box neither changes the company's year nor warns.</summary>
    <Fact>
    Public Sub Ejercicio_PrimerDigitoTecleadoNoCambiaDeEjercicio()
        Entorno.AbrirEmpresaNueva("EJE010101AAA")
        Dim frm As frmAP_Menu = Formas.frmAP_Menu
        Assert.Equal("", ReportesTests.Responder(Sub() frm.cbEjercicio.Text = "2"))
        Assert.Equal(CLng(Today.Year), CLng(AP_Ejercicio))
        Assert.NotEqual("", AP_DBg_EMA)
    End Sub

    <Fact>
    Public Sub AcercaDeSinAutorizacion()
        Dim frm As frmAP_Menu = AbrirMenu()
        Try
            frm.tsmi_AY_AcercaDe.PerformClick()
            Assert.Equal("Programa sin autorización de uso", Formas.frmAY_AcercaDe.lbAutoriza.Text)
            Assert.Contains("MONOUSUARIO", Formas.frmAY_AcercaDe.lbTipoInst.Text)
            Formas.frmAY_AcercaDe.Close()

            AP_Autoriza = "ABCDEFGHIJKLMNOPQRSTU"
            frm.tsmi_AY_AcercaDe.PerformClick()
            Assert.Equal("ABCD-EFGH-IJKL-MNOP-QRSTU", Formas.frmAY_AcercaDe.lbAutoriza.Text)
            Formas.frmAY_AcercaDe.Close()
        Finally
            AP_Autoriza = ""
            CerrarMenu(frm)
        End Try
    End Sub

    <Fact>
    Public Sub AcercaDe_EnlacesAbrenSuPagina()
        Dim frm As frmAP_Menu = AbrirMenu()
        Try
            Dim sLog As String = PDFTests.Abridor()
            frm.tsmi_AY_AcercaDe.PerformClick()
            Dim frmAcerca As frmAY_AcercaDe = Formas.frmAY_AcercaDe
            Dim metodo As Reflection.MethodInfo = GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' Each link shows its site and hands that page to the opener
            metodo.Invoke(frmAcerca.ll01, {New LinkLabelLinkClickedEventArgs(frmAcerca.ll01.Links(0))})
            Assert.Equal("http://www.ejemplo-sur.example/", PDFTests.Abierto(sLog))
            File.Delete(sLog)
            metodo.Invoke(frmAcerca.ll02, {New LinkLabelLinkClickedEventArgs(frmAcerca.ll02.Links(0))})
            Assert.Equal("https://www.ejemplo-norte.example/", PDFTests.Abierto(sLog))
            frmAcerca.Close()
        Finally
            CerrarMenu(frm)
        End Try
    End Sub

    <Fact>
    Public Sub ManualEntregadoAlAbridorPorSuRutaReal()
        Dim frm As frmAP_Menu = AbrirMenu()
        Try
            Dim sLog As String = PDFTests.Abridor()
            frm.tsmi_AY_Manual.PerformClick()
            ' The program's folder is joined with "\" (AP_Ubicacion); the opener gets the file's real path
            Dim sAbierto As String = PDFTests.Abierto(sLog)
            Assert.Equal(AP_Ubicacion.Replace("\", "/") & "Manual de ZenroRel v202600.pdf", sAbierto)
            Assert.True(File.Exists(sAbierto))
        Finally
            CerrarMenu(frm)
        End Try
    End Sub

    <Fact>
    Public Sub AvisoDeActualizacionAbreLaPagina()
        Dim frm As frmAP_Menu = AbrirMenu()
        Try
            Dim sLog As String = PDFTests.Abridor()
            Assert.True(frm.panActualiza.Visible)
            ' A click on the banner's label (Control.OnClick raises its Click event)
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.lbActualiza, {EventArgs.Empty})
            Assert.Equal("http://www.producto.example/zenrorel.html", PDFTests.Abierto(sLog))
        Finally
            CerrarMenu(frm)
        End Try
    End Sub

    <Fact>
    Public Sub pfaUbic_GuardaYLeeUltimaCarpeta()
        Entorno.Preparar()
        Dim sUbic As String = "\tmp\Prueba\"
        pfaUbic("Ubic_Prueba", sUbic, True)
        sUbic = ""
        pfaUbic("Ubic_Prueba", sUbic)
        Assert.Equal("\tmp\Prueba\", sUbic)
        sUbic = ""
        pfaUbic("Ubic_NoGuardada", sUbic, False)
        Assert.Equal("", sUbic)
    End Sub

End Class

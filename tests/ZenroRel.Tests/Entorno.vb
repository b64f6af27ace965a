Imports Microsoft.Win32

''' <summary>
''' The tests' environment, made the way the install step and the program's start make it: a fresh
''' data folder, the installation key (and its Wow6432Node copy), the program's folder with its
''' templates as AP_Ubicacion, the main window shown with an administrator logged in, and companies created through the
''' program's own functions.
''' </summary>
Public Module Entorno
    Private Const sClave As String = "SOFTWARE\DalraVia\ZenroRel_2026"
    Public Const sClaveUsuario As String = "clave1"
    Private boFinal As Boolean

    ''' <summary>The windows left open are disposed while the run still can: their finalizers fail once GDI+ is gone.</summary>
    Private Sub Finalizar(sender As Object, e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            frm.Dispose()
        Next
    End Sub

    ''' <summary>Closes what a previous test left open and prepares a fresh data folder. Returns it.</summary>
    Public Function Preparar() As String
        If Not boFinal Then AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf Finalizar : boFinal = True
        If AP_DBg_EMA <> "" Then pfrEMA_Cerrar(True)
        Dim sPrograma As String = AppDomain.CurrentDomain.BaseDirectory.Replace("/", "\")
        If Not sPrograma.EndsWith("\") Then sPrograma &= "\"
        Dim sDatos As String = (Path.Combine(Path.GetTempPath(), "zenrorel-" & Guid.NewGuid().ToString("N").Substring(0, 10)) & "/").Replace("/", "\")
        Directory.CreateDirectory(sDatos.Replace("\", "/") & "Empresas")
        For Each sLlave As String In {sClave, "SOFTWARE\Wow6432Node\DalraVia\ZenroRel_2026"}
            Registry.LocalMachine.DeleteSubKeyTree(sLlave, False)
            Using rk As RegistryKey = Registry.LocalMachine.CreateSubKey(sLlave)
                rk.SetValue("Ubicacion", sPrograma)
                rk.SetValue("DB_Ubicacion", sDatos)
                rk.SetValue("TipoSeguridad", "MONOUSUARIO")
            End Using
        Next
        pfaInstalacion()
        AP_TT_Ubicacion = ""
        IdUsuarioAct = 0
        Assert.False(pfrUS_Alta("Administrador", sClaveUsuario, "", True, True, 0, ""))
        If Not Global.ZenroRel.My.MyProject.Forms.frmAP_Menu.Visible Then
            ' The main window starts as the program does; the user assigned to this computer logs in without the dialog.
            Assert.False(pfrUS_Modificar("Administrador", sClaveUsuario, "", True, True))
            Global.ZenroRel.My.MyProject.Forms.frmAP_Menu.Show()
        End If
        Assert.NotEqual(0L, IdUsuarioAct)
        Return sDatos
    End Function

    ''' <summary>Prepares the environment, then creates and opens a company (folder = RFC) for the current year. Returns its company file.</summary>
    Public Function AbrirEmpresaNueva(Optional sRFC As String = "AAA010101AAA") As String
        Preparar()
        Assert.False(pfrSEM_Crea("Empresa " & sRFC, sRFC, sRFC, Today.Year, "", "", IdUsuarioAct, 0, 0))
        Assert.NotEqual("", AP_DBg_EMA)
        ' The automatic SAT download that the opening schedules has jobs of its own
        Global.ZenroRel.My.MyProject.Forms.frmAP_Menu.timerDescargasSAT.Enabled = False
        Return AP_DBus_EMA
    End Function
End Module

Imports Microsoft.Win32

''' <summary>
''' Helpers of the main window that the menus and forms call: installation values, last folders,
''' refresh of the other open forms, menus for the open company, and the end of the program.
''' </summary>
Module modContadorExpress100

    ''' <summary>
    ''' Reads the installation values of HKLM\SOFTWARE\DalraVia\ZenroRel_2026 (installer, frmREG_Alta,
    ''' subActualizarDatos) into the globals. Returns True when the key exists but holds no program
    ''' location yet, so the caller can take the values of the previous version.
    ''' </summary>
    Public Function pfaInstalacion() As Boolean
        Dim rkApp As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", False)
        If rkApp Is Nothing Then Return False

        AP_Ubicacion = CStr(rkApp.GetValue("Ubicacion", ""))
        AP_DB_Ubicacion = CStr(rkApp.GetValue("DB_Ubicacion", ""))
        AP_TipoAuto = CStr(rkApp.GetValue("TipoSeguridad", ""))
        ' EDUCACION, RED-EDUCACION, MAESTRO-EDUCACION and ALUMNO-EDUCACION
        AP_EsEducacion = AP_TipoAuto.EndsWith("EDUCACION")
        ' Only the code granted by the licence server is stored here (frmREG_Alta.subGuardarDatos).
        AP_Autoriza = CStr(rkApp.GetValue("Autorizacion", ""))
        rkApp.Close()

        Return AP_Ubicacion = ""
    End Function

    ''' <summary>
    ''' Last folder used for a kind of file (sClave "Ubic_*" or "XML_Formato"). False reads it into
    ''' sUbic ("" when none, the callers then choose their own); True stores sUbic. It is used before
    ''' any company is open, so it is kept with the installation values.
    ''' </summary>
    Public Sub pfaUbic(sClave As String, ByRef sUbic As String, Optional boGuardar As Boolean = False)
        Dim rkApp As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", boGuardar)
        If Not rkApp Is Nothing Then
            If boGuardar Then
                rkApp.SetValue(sClave, sUbic)
            Else
                sUbic = CStr(rkApp.GetValue(sClave, ""))
            End If
            rkApp.Close()
        End If
        If boGuardar Or sUbic <> "" Then Exit Sub

        ' Backup folders are used without a dialog that stores them, so they always need a folder
        ' (the same default as pfrEMA_Respalda_Empresa).
        Select Case sClave
            Case "Ubic_Resp" : sUbic = AP_Ubicacion & "Respaldos\Contabilidad\"
            Case "Ubic_Resp_CFDI" : sUbic = AP_Ubicacion & "Respaldos\CFDI\"
        End Select
    End Sub

    ''' <summary>
    ''' Tells every other open form that sForm changed data of kind sTipo ("Cuenta", "Poliza",
    ''' "Balanza_Cuenta", "Operaciones_Terceros"). Each form reloads on its own terms.
    ''' </summary>
    Public Sub pfaActualiza(sTipo As String, sForm As String)
        ' frmBal_Cons also sends "Balanza_Cueta".
        Dim boCuenta As Boolean = sTipo Like "*Cue*ta"

        For Each frm As Form In Application.OpenForms.OfType(Of Form).ToList()
            If frm.Name = sForm Then Continue For
            If TypeOf frm Is frmPol_Cons Then
                If boCuenta Then
                    CType(frm, frmPol_Cons).subActualizar(False, False)
                ElseIf sTipo = "Poliza" Then
                    CType(frm, frmPol_Cons).subActualizar(True, False)
                End If
            ElseIf TypeOf frm Is frmPol_Alta Then
                If boCuenta Then CType(frm, frmPol_Alta).subActualizar(sForm)
            ElseIf TypeOf frm Is frmPol_SdoIni Then
                If boCuenta Then CType(frm, frmPol_SdoIni).subActualizar(sForm)
            ElseIf TypeOf frm Is frmCC_Consulta AndAlso boCuenta Then
                CType(frm, frmCC_Consulta).subReCargarTodo()
            Else
                Dim miActualiza As Reflection.MethodInfo = frm.GetType().GetMethod("subActualiza", Type.EmptyTypes)
                If Not miActualiza Is Nothing Then miActualiza.Invoke(frm, Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the main window for a company open or closed. The menu entries that lead to the company
    ''' selection stay enabled; the entries that act on the open company and do nothing without one
    ''' follow boEmpresaAbierta. lTipoUsuario is the user type, -1 when unchanged.
    ''' </summary>
    Public Sub pfaVerifMenus(boEmpresaAbierta As Boolean, lTipoUsuario As Long)
        With frmAP_Menu
            ' The year box is set by code while disabled (cbEjercicio_TextChanged).
            .cbEjercicio.Enabled = boEmpresaAbierta
            .tsmi_EM_Cerrar.Enabled = boEmpresaAbierta
            .tsmi_UT_Resp.Enabled = boEmpresaAbierta
            .tsmi_UT_Compactar.Enabled = boEmpresaAbierta
            .tsmi_UT_Recalc.Enabled = boEmpresaAbierta
            .tsmi_UT_Recalc2.Enabled = boEmpresaAbierta
            .tsmi_UT_VerifSubCtas.Enabled = boEmpresaAbierta
            .tsmi_UT_VerifInversiones.Enabled = boEmpresaAbierta

            ' Education data import: school administrator (type 10) of an education installation.
            .tsmi_UT_Edu_Importa.Visible = AP_EsEducacion
            If lTipoUsuario <> -1 Then .tsmi_UT_Edu_Importa.Enabled = (lTipoUsuario = 10)
        End With
    End Sub

    ''' <summary>
    ''' Last step of "Salir", after the main window is closed: ends the program.
    ''' </summary>
    Public Sub ExitD()
        End
    End Sub

End Module

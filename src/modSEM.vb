Module modSEM
    ''' <summary>
    ''' Shared connection to the open controller file. pfrSEM_Abrir and pfrSEM_SoloAbrir replace it
    ''' with a new object rather than reopening it, and pfrSEM_Cerrar and pfrEMS_Ejercicios_Eliminar
    ''' close it. Most queries in this module go through it, so it must be open before they run.
    ''' </summary>
    Public cnnSEM As New OleDb.OleDbConnection

    ''' <summary>
    ''' Opens controller file sArchivo, reconciles it with the Empresas list and opens year
    ''' lEjercicio. Returns True on any failure or when the user declines a duplicate; otherwise it
    ''' returns the result of pfrEMS_AbrirEjercicio. sNomEmpresa and sCarpeta are ByRef and come
    ''' back holding the name stored in the file and, for an already registered company, the folder
    ''' kept in the list. boNueva registers the file as a new list entry, and boImportar asks before
    ''' duplicating a GUID that is already registered.
    ''' </summary>
    Public Function pfrSEM_Abrir(sArchivo As String, ByRef sNomEmpresa As String, sRFC As String, lEjercicio As Long, ByRef sCarpeta As String,
                 boNueva As Boolean, boImportar As Boolean,
                 boEM_Importar As Boolean, sEM_Archivo As String, sManejoEsp As String,
                 sCarpetaOrg As String, actualizacionForzada As Boolean,
                 IdUsuario As Long, IdMateria As Long, IdMaestro As Long) As Boolean
        ' Every failure jumps to L1, which appends the Err details to ErrDesc, shows it, drops the
        ' shared connections and returns True. ErrDesc is reassigned before each stage so the
        ' message names the step that failed.
        On Error GoTo L1
        Dim sSql As String

        Dim ErrDesc As String = "Error al abrir la base de datos de la empresa seleccionada"

        ErrDesc = "Error al abrir los datos de la selección de empresas"
        Dim cnnEMS As OleDb.OleDbConnection = New OleDb.OleDbConnection
        ' pfrEMS_Abrir opens the company list into cnnEMS and signals failure with True, so a True
        ' here aborts the whole open before any file is touched.
        If pfrEMS_Abrir(cnnEMS) Then
            cnnSEM.Close()
            Return True
        End If

        ErrDesc = "Error al actualizar los datos de la selección de empresas"
        sSql = "SELECT * FROM Empresas"
        Dim adapter As New OleDb.OleDbDataAdapter(sSql, cnnEMS)
        ' AddWithKey loads the primary key into each table. Rows.Find and the UPDATE commands
        ' generated by the OleDbCommandBuilder objects below both depend on that key.
        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsEmpresas As New DataSet
        adapter.Fill(dsEmpresas, "Empresas")

        Dim EduUsuario As String = ""
        Dim EduMateria As String = ""

        ' Education-mode check, done only when creating: the user's type must be at least 100, and
        ' type 1000 also needs a subject (IdMateria).
        If AP_EsEducacion And boNueva Then
            ' For a Long, comparing with Nothing means comparing with 0, so a zero IdUsuario falls
            ' back to the current user.
            If IdUsuario = Nothing Then IdUsuario = IdUsuarioAct

            Dim tipoUsuario As Long
            Dim sUsuario As String = ""
            tipoUsuario = pfrUS_TipoUsuario(IdUsuario, sUsuario, EduUsuario)
            ' A type below 100 ends the whole application through End after the message, not just
            ' this call.
            If tipoUsuario < 100 Then
                MsgBox(String.Format("No tiene permisos para ingresar a esta pantalla. (tU-{0})", tipoUsuario), vbCritical, "Creación de empresas")
                End
            End If

            If IdMateria = Nothing And tipoUsuario = 1000 Then
                ErrDesc = "Debe de seleccionar una materia para la empresa del Alumno"
                GoTo L1
            End If

            If IdMaestro = Nothing And tipoUsuario < 100 Then
                ErrDesc = "Debe de seleccionar un maestro para la empresa"
                GoTo L1
            End If

            Dim MateriasMax As Long = Nothing
            Dim lRegs As Long = Nothing
            ' Fills EduMateria, which is later written into the list row (ValidarMateria) and into
            ' the controller's Empresa row.
            lRegs = pfrUS_MateriasPorAlumno(IdMateria, EduMateria, MateriasMax)

            If tipoUsuario > 100 And lRegs >= MateriasMax And False Then
                ErrDesc = "Ha llegado al número máximo de empresas que puede tener para esta materia"
                GoTo L1
            End If

        End If

        ' A non-empty name means a company is being created, so the status bar says so; otherwise
        ' it shows the path being opened.
        If sNomEmpresa <> "" Then
            frmAP_Menu.ts1.Text = "Creando la Empresa: " & sNomEmpresa
        Else
            frmAP_Menu.ts1.Text = "Abriendo la Empresa: " & sArchivo
        End If
        frmAP_Menu.ts2.Text = "Ubicación : " & sArchivo

        ' A missing file goes straight to L1 before any connection is replaced, so the previous
        ' cnnSEM object is still in place at that point.
        If My.Computer.FileSystem.FileExists(sArchivo) = False Then
            ErrDesc = "No se puede localizar el archivo de la empresa en la ubicación: " & sArchivo
            GoTo L1
        End If

        ' Clears the read-only attribute so Jet can open the file for writing and the updates
        ' further down can succeed.
        If (GetAttr(sArchivo) And FileAttribute.ReadOnly) Then SetAttr(sArchivo, FileAttribute.Normal)

        ' cnnSEM is replaced by a new object instead of being reopened, so anything still holding
        ' the old reference keeps a separate, unchanged object.
        cnnSEM = Nothing
        cnnSEM = New OleDb.OleDbConnection
        ' Jet 4.0 connection string with the System.MDW workgroup file and a database password.
        ' Every controller file in this module is opened with this same pattern, while year files
        ' use a different password constant.
        sSql = "Provider=Microsoft.Jet.OLEDB.4.0;"
        sSql += "Data Source=" & sArchivo & ";"
        sSql += "Persist Security Info=False;"
        sSql += "Jet OLEDB:System database=System.MDW;"
        sSql += "Jet OLEDB:Database Password=<SEM_DB_PASSWORD>"
        cnnSEM.ConnectionString = sSql
        cnnSEM.Open()


        ErrDesc = "Error al actualizar los datos de la selección de empresas"
        sSql = "SELECT * FROM Empresa"
        Dim adapterSEM_EM As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterSEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsSEM_EM As New DataSet
        adapterSEM_EM.Fill(dsSEM_EM, "Empresa")

        sSql = "SELECT * FROM DatosGenerales"
        Dim adapterGen As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterGen.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsGenerales As New DataSet
        adapterGen.Fill(dsGenerales, "DatosGenerales")

        ' Both tables must have at least one row. The code that follows expects primary key 1 in
        ' each, because every lookup uses Rows.Find(1).
        If dsSEM_EM.Tables("Empresa").Rows.Count < 1 Or dsGenerales.Tables("DatosGenerales").Rows.Count < 1 Then
            ErrDesc = "No se puede localizar los datos de empresa seleccionada"
            adapterGen.Dispose()
            adapterSEM_EM.Dispose()
            cnnSEM.Close()
            GoTo L1
        End If

        ' The row with key 1 holds GUID_EMS, Version, Actualiza and EnEvento. If it is absent,
        ' Find returns Nothing and the next line raises, which ends in L1.
        Dim RGenerales As DataRow = dsGenerales.Tables("DatosGenerales").Rows.Find(1)
        Dim sGUID_EMS As String = RGenerales("GUID_EMS").ToString
        ' Version must be exactly 1. Actualiza is the schema level: above 1.1 the file was written
        ' by a newer program and is refused, and below 1.1 it is upgraded further down.
        If RGenerales("Version") <> 1 Then
            ErrDesc = "La base de datos de la Empresa no pertenece a la versión actual de ZenroRel, Favor de Verificar..."
            adapterGen.Dispose()
            adapterSEM_EM.Dispose()
            cnnSEM.Close()
            GoTo L1
        End If

        If RGenerales("Actualiza") > 1.1 Then
            ErrDesc = "La base de datos de la Empresa tiene una actualización mayor que la existente en esta versión, deberá bajar una nueva actualización del programa ZenroRel para poder abrir este archivo"
            adapterGen.Dispose()
            adapterSEM_EM.Dispose()
            cnnSEM.Close()
            GoTo L1
        End If

        frmAP_Menu.ts2.Text = "Actualizando datos de la selección de empresas"
        ' Looks up the company list by GUID. A match means this controller file is already
        ' registered.
        Dim rEmpresas() As DataRow = dsEmpresas.Tables("Empresas").Select("GUID_EMS='" & sGUID_EMS & "'")
        ' Decision table. Registered with boImportar: ask, where Yes blanks the GUID so a new one
        ' is generated and No returns True. Registered without import but with boNueva: new GUID.
        ' Not registered and not boNueva: switch to boNueva and clear the name so the file's own
        ' data is used. Not registered, new, not imported and unnamed: placeholder name.
        If rEmpresas.Count > 0 Then
            If boImportar Then
                If MsgBox("La empresa: '" & rEmpresas(0)("NomEmpresa") & "' ya existe, ¿ desea duplicar la empresa ?", vbInformation Or vbYesNo, "Empresas") = vbYes Then
                    sGUID_EMS = ""
                Else
                    Return True
                End If
            Else
                If boNueva Then
                    sGUID_EMS = ""
                End If
            End If
        Else
            If Not boNueva Then
                boNueva = True
                ' Clearing the name sends the boNueva branch below to its Else part, which reads
                ' NombreEmp, EjercicioAct and RFC from the file instead of overwriting them.
                sNomEmpresa = ""
            Else
                If boNueva And boImportar = False And sNomEmpresa = "" Then
                    sNomEmpresa = "** Empresa Nueva **"
                End If
            End If
        End If

        Dim nRand As Integer = 0
        ' Builds a 40-character GUID: AP_Autoriza, "-", a date text and "-", padded with random
        ' digits and cut to 40. Example: a 25-character prefix gets 15 digits. A prefix of 40
        ' characters or more gets no digits, and Mid truncates it.
        If sGUID_EMS = "" Then
            sGUID_EMS = AP_Autoriza & "-" & pffFecha(Now, "FLA", True) & "-"
            Dim nX As Integer
            nX = 40 - sGUID_EMS.Length
            If nX > 0 Then
                For i As Integer = 1 To nX
                    ' CInt rounds Rnd()*10 to a value from 0 to 10, so the 10 is clamped to 9 to
                    ' keep each appended character a single digit.
                    nRand = CInt(Rnd() * 10)
                    If nRand > 9 Then nRand = 9
                    sGUID_EMS &= Format(nRand, "0")
                Next
            End If
            sGUID_EMS = Mid(sGUID_EMS, 1, 40)
            ' The builder attaches itself to adapterGen so that Update can generate the UPDATE
            ' command. It is never referenced again, but it must exist before Update runs; the
            ' same pattern recurs throughout this module.
            Dim CmdGuid_EMS As New OleDb.OleDbCommandBuilder(adapterGen)
            RGenerales("GUID_EMS") = sGUID_EMS

            ' Writing the new GUID into the file ties it to the list row added below.
            ' pfrSEM_CreaEjercicio later requires each year file to carry this same GUID.
            adapterGen.Update(dsGenerales, "DatosGenerales")
            dsGenerales.AcceptChanges()
        End If

        Dim RSEM_EM As DataRow = dsSEM_EM.Tables("Empresa").Rows.Find(1)

        ' Resets the four feature flags before branching so a previously open company's values
        ' cannot carry over. Each branch then reloads them from the Empresa row.
        AP_OpenSSL = False
        AP_TimbradoContabilidad = False
        AP_TimbradoClieCerSaltoLinea = False
        AP_CC_Config = False
        If boNueva Then
            If boImportar And rEmpresas.Count > 0 Then
                ' When a registered company is imported as a duplicate, the file's stored name
                ' gets a " *" suffix so the two list entries can be told apart.
                sNomEmpresa = RSEM_EM("NombreEmp").ToString & " *"
            End If
            If sNomEmpresa <> "" Then
                ' Clamps the year to 2014–2026; for example, 2030 becomes 2026 and 2010 becomes
                ' 2014. The same clamp is repeated in each branch below.
                If lEjercicio > 2026 Then
                    lEjercicio = 2026
                Else
                    If lEjercicio < 2014 Then lEjercicio = 2014
                End If
                Dim CmdSEM_EM As New OleDb.OleDbCommandBuilder(adapterSEM_EM)
                RSEM_EM("NombreEmp") = sNomEmpresa
                RSEM_EM("EjercicioAct") = lEjercicio
                ' The flags were just reset to False, so a new company is stored with these
                ' options off. They are read back from the row after saving.
                RSEM_EM("TimbradoContabilidad") = AP_TimbradoContabilidad
                RSEM_EM("ManejoOpenSSL") = AP_OpenSSL
                RSEM_EM("TimbradoClieCerSaltoLinea") = AP_TimbradoClieCerSaltoLinea
                RSEM_EM("RFC") = sRFC
                RSEM_EM("Actualizado") = Now
                ' Fills a null CC_Config with False so the Boolean assignment to AP_CC_Config
                ' after the update does not receive DBNull.
                If IsDBNull(RSEM_EM("CC_Config")) Then RSEM_EM("CC_Config") = False
                adapterSEM_EM.Update(dsSEM_EM, "Empresa")
                dsSEM_EM.AcceptChanges()
                AP_TimbradoContabilidad = RSEM_EM("TimbradoContabilidad")
                AP_OpenSSL = RSEM_EM("ManejoOpenSSL")
                AP_TimbradoClieCerSaltoLinea = RSEM_EM("TimbradoClieCerSaltoLinea")
                AP_CC_Config = RSEM_EM("CC_Config")
            Else
                ' An empty name here means an existing but unregistered file, so its stored name,
                ' year, RFC and flags are used as they are.
                sNomEmpresa = RSEM_EM("NombreEmp").ToString
                lEjercicio = RSEM_EM("EjercicioAct")
                sRFC = RSEM_EM("RFC")
                AP_TimbradoContabilidad = RSEM_EM("TimbradoContabilidad")
                AP_OpenSSL = RSEM_EM("ManejoOpenSSL")
                AP_TimbradoClieCerSaltoLinea = RSEM_EM("TimbradoClieCerSaltoLinea")
                AP_CC_Config = RSEM_EM("CC_Config")

                If lEjercicio > 2026 Then
                    lEjercicio = 2026
                Else
                    If lEjercicio < 2014 Then lEjercicio = 2014
                End If


            End If

            ' Adds the list entry. EnUso = -1 marks the company as open (pfrSEM_Cerrar sets it
            ' back to 0), and ArchEmp stores the file name that later opens compare against.
            Dim CmdEmpresas As New OleDb.OleDbCommandBuilder(adapter)
            Dim NR As DataRow = dsEmpresas.Tables("Empresas").NewRow
            With NR
                .BeginEdit()
                .Item("NomEmpresa") = RSEM_EM("NombreEmp")
                .Item("RFC") = RSEM_EM("RFC")
                .Item("ArchEmp") = pfwPath_Archivo(sArchivo, True)
                .Item("FechaAlta") = Now
                .Item("Ubicacion") = pfwPath_Dir(sArchivo)
                .Item("Carpeta") = sCarpeta
                .Item("GUID_EMS") = sGUID_EMS
                .Item("EmpSelect") = AP_Autoriza
                .Item("PeriodoAct") = RSEM_EM("EjercicioAct")
                .Item("EnUso") = -1
                .Item("CantCuentas") = RSEM_EM("CantCuentas")
                .Item("CantPolizas") = RSEM_EM("CantPolizas")
                .Item("Estado") = ""
                .Item("ManejoEsp") = sManejoEsp
                .Item("IdUsuario") = IdUsuario
                .Item("IdMateria") = IdMateria
                .Item("IdMaestro") = IdMaestro
                .Item("ValidarMateria") = EduMateria
                .Item("ValidarEducacion") = EduUsuario
                .EndEdit()
            End With
            dsEmpresas.Tables("Empresas").Rows.Add(NR)
            adapter.Update(dsEmpresas, "Empresas")

            ' Rewrites every EM_Ejercicios row to this folder, renames file references when
            ' sCarpetaOrg is given and stamps sGUID_EMS into each year file that exists.
            Call pfrSEM_Ejercicios_Actualiza(pfwPath_Dir(sArchivo), sCarpetaOrg, True, sGUID_EMS)

        Else
            ' For a registered company, the list's stored file name must equal this file's name,
            ' so a copied or renamed controller file is rejected.
            If rEmpresas(0)("ArchEmp").ToString <> pfwPath_Archivo(sArchivo, True) Then
                ErrDesc = "El nombre del archivo no coincide con los datos almacenados."
                GoTo L1
            End If

            ' When a year file is being imported, the requested year becomes the file's current
            ' year if it differs from the stored one.
            If boEM_Importar Then
                If lEjercicio <> RSEM_EM("EjercicioAct") Then
                    If lEjercicio > 2026 Then
                        lEjercicio = 2026
                    Else
                        If lEjercicio < 2014 Then lEjercicio = 2014
                    End If
                    Dim CmdSEM_EM As New OleDb.OleDbCommandBuilder(adapterSEM_EM)
                    RSEM_EM("EjercicioAct") = lEjercicio
                    adapterSEM_EM.Update(dsSEM_EM, "Empresa")
                    dsSEM_EM.AcceptChanges()
                End If
            End If

            sNomEmpresa = RSEM_EM("NombreEmp").ToString
            lEjercicio = RSEM_EM("EjercicioAct")
            ' sCarpeta is ByRef, so the caller receives the folder kept in the list entry.
            sCarpeta = rEmpresas(0)("Carpeta")
            AP_TimbradoContabilidad = RSEM_EM("TimbradoContabilidad")
            AP_OpenSSL = RSEM_EM("ManejoOpenSSL")
            AP_TimbradoClieCerSaltoLinea = RSEM_EM("TimbradoClieCerSaltoLinea")
            AP_CC_Config = RSEM_EM("CC_Config")

            If lEjercicio > 2026 Then
                lEjercicio = 2026
            Else
                If lEjercicio < 2014 Then lEjercicio = 2014
            End If

            ' Refreshes the existing list entry from the file and marks it in use with EnUso = -1.
            Dim CmdEmpresas As New OleDb.OleDbCommandBuilder(adapter)
            rEmpresas(0)("NomEmpresa") = RSEM_EM("NombreEmp")
            rEmpresas(0)("RFC") = RSEM_EM("RFC")
            rEmpresas(0)("EmpSelect") = AP_Autoriza
            rEmpresas(0)("PeriodoAct") = lEjercicio
            rEmpresas(0)("EnUso") = -1
            rEmpresas(0)("CantCuentas") = RSEM_EM("CantCuentas")
            rEmpresas(0)("CantPolizas") = RSEM_EM("CantPolizas")
            adapter.Update(dsEmpresas, "Empresas")
            dsEmpresas.AcceptChanges()

            frmAP_Menu.ts1.Text = "Abriendo la Empresa: " & sNomEmpresa
        End If

        ' The list connection is closed here, before the lock wait below, so it is not held during
        ' a wait that can last about a minute.
        adapter.Dispose()
        dsEmpresas.Dispose()
        rEmpresas = Nothing
        cnnEMS.Close()

        Dim nDesfasa As Integer = 0

        Dim dHoraInicial = Now
        frmAP_Menu.ts2.Text = "Esperando tomar el control de la base de datos de la empresa"
        ' EnEvento = "Act" means another session is upgrading this file. The loop re-reads
        ' DatosGenerales once a second, keeping the UI alive with DoEvents. After 61 polls or once
        ' a minute boundary has passed, it asks the user: Yes sets nDesfasa to 61 so the loop
        ' exits after one more reload, and No aborts.
        Do While RGenerales("EnEvento") = "Act"
            adapterGen.Dispose()
            dsGenerales.Dispose()
            RGenerales = Nothing
            frmAP_Menu.ts2.Text = "Esperando tomar el control de la base de datos de la empresa (" & nDesfasa & ")"
            Application.DoEvents()
            Threading.Thread.Sleep(1000)
            nDesfasa = nDesfasa + 1
            ' DateDiff with "n" counts minute boundaries crossed rather than elapsed seconds.
            ' Example: a wait that starts at 10:00:50 prompts at 10:01:00, after only ten seconds.
            If nDesfasa > 60 Or DateDiff("n", dHoraInicial, Now) >= 1 Then
                If MsgBox("¿ Desea tomar el control de la base de datos de la empresa para actualizarla ?", vbInformation Or vbYesNo, "Actualización de la empresa") = vbYes Then
                    nDesfasa = 61
                Else
                    ErrDesc = "No ha sido posible actualizar el archivo de la Empresa"
                    cnnSEM.Close()
                    GoTo L1
                End If
            End If

            sSql = "SELECT * FROM DatosGenerales"
            adapterGen = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            adapterGen.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsGenerales = New DataSet
            adapterGen.Fill(dsGenerales, "DatosGenerales")
            RGenerales = dsGenerales.Tables("DatosGenerales").Rows.Find(1)

            If nDesfasa > 60 Then Exit Do
        Loop

        ' Before upgrading, EnEvento is saved as "Act" so other sessions wait in the loop above;
        ' pfrSEM_Actualiza sets it back to "N". The adapter and row are released because the
        ' upgrade issues its own commands on cnnSEM.
        If RGenerales("Actualiza") < 1.1 Then
            Dim nVersion As Double = RGenerales("Actualiza")
            Dim Comd1 As New OleDb.OleDbCommandBuilder(adapterGen)
            RGenerales("EnEvento") = "Act"
            adapterGen.Update(dsGenerales, "DatosGenerales")
            dsGenerales.AcceptChanges()
            adapterGen.Dispose()
            dsGenerales.Dispose()
            RGenerales = Nothing
            ' pfrSEM_Actualiza returns True only from its error path. Otherwise DatosGenerales is
            ' read again to get the raised Actualiza value.
            If pfrSEM_Actualiza(nVersion) Then Return True

            sSql = "SELECT * FROM DatosGenerales"
            adapterGen = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            adapterGen.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsGenerales = New DataSet
            adapterGen.Fill(dsGenerales, "DatosGenerales")
            RGenerales = dsGenerales.Tables("DatosGenerales").Rows.Find(1)
        End If

        ' If the level is still below 1.1 after the upgrade, the file cannot be used.
        If RGenerales("Actualiza") < 1.1 Then
            ErrDesc = "NO HA SIDO POSIBLE ACTAULIZAR LA BASE DE DATOS DE LA EMPRESA"
            GoTo L1
        End If

        ' Empresa is read again because the upgrade may have just added ValidarMateria and
        ' ValidarEducacion, and the earlier DataSet would not contain those columns.
        If AP_EsEducacion Then
            ErrDesc = "Error al actualizar los datos de la selección de empresas"
            sSql = "SELECT * FROM Empresa"
            adapterSEM_EM = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            adapterSEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsSEM_EM = New DataSet
            adapterSEM_EM.Fill(dsSEM_EM, "Empresa")
            RSEM_EM = dsSEM_EM.Tables("Empresa").Rows.Find(1)
            ' The education keys are written for new companies and for rows where either key is
            ' still null.
            If boNueva Or IsDBNull(RSEM_EM("ValidarMateria")) Or IsDBNull(RSEM_EM("ValidarEducacion")) Then
                Dim CmdSEM_EM As New OleDb.OleDbCommandBuilder(adapterSEM_EM)
                RSEM_EM("ValidarMateria") = EduMateria
                RSEM_EM("ValidarEducacion") = EduUsuario
                adapterSEM_EM.Update(dsSEM_EM, "Empresa")
                dsSEM_EM.AcceptChanges()
            End If
        End If

        adapterGen.Dispose()
        dsGenerales.Dispose()
        RGenerales = Nothing

        Dim lCantCtas As Long = 0
        ' The account count is passed on so a newly registered year row records it.
        If Not IsDBNull(RSEM_EM("CantCuentas")) Then lCantCtas = RSEM_EM("CantCuentas")
        adapterSEM_EM.Dispose()
        dsSEM_EM.Dispose()
        RSEM_EM = Nothing

        AP_DBus_EMA = sArchivo
        ' boActSEM is passed as False, so EjercicioAct in the controller is not rewritten while
        ' the year opens.
        pfrSEM_Abrir = pfrEMS_AbrirEjercicio(sNomEmpresa, lEjercicio, sArchivo, sGUID_EMS, lCantCtas, boEM_Importar, sEM_Archivo, False, actualizacionForzada)
        Exit Function

' Shared error exit for the validation and update stages above.
L1:
        If Err.Number <> 0 Then ErrDesc &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(ErrDesc, vbInformation, "ZenroRel")
        GoTo L2
        Resume
L2:
        ' Dropping the shared references means later work must open the company again through
        ' pfrSEM_Abrir.
        cnnEMA = Nothing
        cnnEMS = Nothing
        cnnSEM = Nothing

        pfrSEM_Abrir = True
    End Function

    ''' <summary>
    ''' Points cnnSEM at sArchivo with no validation and no list update. Returns True, after a
    ''' message, when the open fails. pfrSEM_Recuepra uses it so later queries read a backup's own
    ''' tables.
    ''' </summary>
    Public Function pfrSEM_SoloAbrir(sArchivo As String) As Boolean
        Try
            cnnSEM = Nothing
            cnnSEM = New OleDb.OleDbConnection
            Dim sSql As String
            sSql = "Provider=Microsoft.Jet.OLEDB.4.0;"
            sSql += "Data Source=" & sArchivo & ";"
            sSql += "Persist Security Info=False;"
            sSql += "Jet OLEDB:System database=System.MDW;"
            sSql += "Jet OLEDB:Database Password=<SEM_DB_PASSWORD>"
            cnnSEM.ConnectionString = sSql
            cnnSEM.Open()
        Catch ex As Exception
            MsgBox("Error al abrir la base de datos de la empresa seleccionada" &
                   vbCrLf & "Archivo: " & sArchivo &
                   vbCrLf & "Error: " & ex.Message, vbInformation, "ZenroRel")
            Return True
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Closes the current company: closes other forms, stores account and voucher counts, stamps
    ''' FechaResplado, marks the list entry as not in use, closes cnnSEM, copies a dated backup and
    ''' prunes older ones. Returns True if a form stays open or an error occurs.
    ''' </summary>
    Public Function pfrSEM_Cerrar() As Boolean
        On Error GoTo L0
        Dim boOK As Boolean = True
        Dim sOpen As String = ""
        Dim nOpen As Integer = 0
        gsTexto = "Progreso||Descargar"

        ' Closes one form per pass and restarts, because closing changes OpenForms during
        ' enumeration. If a form whose name was just closed appears again, it refused to close and
        ' the method returns True. The main menu and frmUT_CorreoACE are kept open.
        Do While boOK
            boOK = False
            For Each forma As Form In Application.OpenForms
                If forma.Name = sOpen Then
                    Return True
                End If
                If (Not forma.Name = frmAP_Menu.Name) And (Not forma.Name = frmUT_CorreoACE.Name) Then
                    sOpen = forma.Name
                    forma.Close()
                    boOK = True
                    Exit For
                Else
                    nOpen += 1
                End If
            Next
        Loop

        gsTexto = ""
        ' If more forms remain than the kept ones counted above, the close is abandoned before
        ' anything is written.
        If Application.OpenForms.Count > nOpen Then
            Return True
        End If

        Dim sSql As String = "SELECT * FROM Empresa"
        Dim adapterSEM_EM As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterSEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsSEM_EM As New DataSet
        adapterSEM_EM.Fill(dsSEM_EM, "Empresa")
        Dim RSEM_EM As DataRow = dsSEM_EM.Tables("Empresa").Rows.Find(1)

        ' A Count query always returns one row, whose value is stored in CantCuentas. The same is
        ' done for Poliza below, and both are saved to the controller with the Update that
        ' follows.
        sSql = "SELECT Count(IdCta) AS CantMov FROM Catalogo_Cuentas"
        Dim adapter1 As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        Dim ds1 As New DataSet
        adapter1.Fill(ds1, "Catalogo_Cuentas")
        If ds1.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            RSEM_EM("CantCuentas") = ds1.Tables("Catalogo_Cuentas").Rows(0)(0)
        End If
        ds1.Dispose()
        adapter1.Dispose()

        sSql = "SELECT Count(IdPoliza) AS CantMov FROM Poliza"
        Dim adapter2 As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        ds1 = New DataSet
        adapter2.Fill(ds1, "Poliza")
        If ds1.Tables("Poliza").Rows.Count > 0 Then
            RSEM_EM("CantPolizas") = ds1.Tables("Poliza").Rows(0)(0)
        End If
        ds1.Dispose()
        adapter2.Dispose()

        sSql = "SELECT * FROM DatosGenerales"
        Dim adapterGen As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterGen.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds1 = New DataSet
        adapterGen.Fill(ds1, "DatosGenerales")
        If ds1.Tables("DatosGenerales").Rows.Count > 0 Then
            Dim RGen As DataRow = ds1.Tables("DatosGenerales").Rows.Find(1)
            Dim CmdGen As New OleDb.OleDbCommandBuilder(adapterGen)
            ' FechaResplado is stamped on every close; pfrSEM_Recuepra shows it as the date of a
            ' backup.
            RGen("FechaResplado") = Now
            adapterGen.Update(ds1, "DatosGenerales")
        End If
        adapterGen.Dispose()
        ds1.Dispose()


        Dim CmdSEM_EM As New OleDb.OleDbCommandBuilder(adapterSEM_EM)
        adapterSEM_EM.Update(dsSEM_EM, "Empresa")

        Dim cnnEMS As New OleDb.OleDbConnection
        If Not pfrEMS_Abrir(cnnEMS) Then
            sSql = "SELECT * FROM Empresas"
            Dim adapter As New OleDb.OleDbDataAdapter(sSql, cnnEMS)
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim dsEmpresas As New DataSet
            adapter.Fill(dsEmpresas, "Empresas")
            ' Finds the list entry by AP_DBg_EMA, the GUID that pfrEMS_AbrirEjercicio stored when
            ' the company was opened.
            Dim rEmpresas() As DataRow = dsEmpresas.Tables("Empresas").Select("GUID_EMS='" & AP_DBg_EMA & "'")
            Dim cmdEmpresas As New OleDb.OleDbCommandBuilder(adapter)
            If rEmpresas.Count > 0 Then
                rEmpresas(0)("NomEmpresa") = RSEM_EM("NombreEmp")
                rEmpresas(0)("RFC") = RSEM_EM("RFC")
                rEmpresas(0)("EmpSelect") = AP_Autoriza
                rEmpresas(0)("PeriodoAct") = RSEM_EM("EjercicioAct")
                ' EnUso = 0 marks the company as closed, undoing the -1 set by pfrSEM_Abrir.
                rEmpresas(0)("EnUso") = 0
                rEmpresas(0)("CantCuentas") = RSEM_EM("CantCuentas")
                rEmpresas(0)("CantPolizas") = RSEM_EM("CantPolizas")
                adapter.Update(dsEmpresas, "Empresas")
                dsEmpresas.AcceptChanges()
            End If
            adapter.Dispose()
            dsEmpresas.Dispose()
            rEmpresas = Nothing
            cnnEMS.Close()
        End If

        ds1.Dispose()
        dsSEM_EM.Dispose()
        RSEM_EM = Nothing
        adapterSEM_EM.Dispose()

        frmAP_Menu.txEmpresa.Text = ""
        AP_DBg_EMA = ""

        cnnSEM.Close()

        pfaVerifMenus(False, -1)

        ' The backup goes to "Respaldos\Sistema\" under the source directory of AP_Ubicacion,
        ' named after the controller file plus a date stamp. If a backup with the same stamp
        ' already exists, it is not overwritten.
        Dim sRutaResp As String = pfwPath_DirFuente(AP_Ubicacion)
        Dim sArchResp As String = pfwPath_Archivo(AP_DBus_EMA, False)

        pfwPath_DirVerif(sRutaResp)
        sRutaResp &= "Respaldos\Sistema\"
        pfwPath_DirVerif(sRutaResp)
        sRutaResp &= sArchResp & "_" & pffFecha(Now, "FSA", True) & ".md_"

        ' AP_DBus_EMA is cleared here, while sArchResp keeps the path needed for the copy.
        sArchResp = AP_DBus_EMA
        AP_DBus_EMA = ""

        If Not My.Computer.FileSystem.FileExists(sRutaResp) Then FileCopy(sArchResp, sRutaResp)

        ' sArchResp becomes "\name_", the marker used below to find where the date part starts in
        ' each backup path.
        sArchResp = "\" & pfwPath_Archivo(sArchResp, False) & "_"

        ' Keeps the two newest older backups, slot 0 newest and slot 1 next, and deletes the rest.
        ' Example with dates 1, 3, 2, 5: after 1, slot0=1; after 3, slot0=3 and slot1=1; after 2,
        ' 1 is deleted and slot1=2; after 5, 2 is deleted, slot1=3 and slot0=5.
        Dim sArchOld(1) As String
        Dim dateArc(1) As Date

        For Each strBackup As String In My.Computer.FileSystem.GetFiles(pfwPath_Dir(sRutaResp),
                                                                    FileIO.SearchOption.SearchTopLevelOnly,
                                                                    Mid(sArchResp, 2) & "*.md_")
            ' The backup just written is excluded from the ranking, so it is kept in addition to
            ' the two survivors. lPos > 1 requires the marker to appear inside the path.
            Dim lPos As Integer = InStr(strBackup, sArchResp, CompareMethod.Text)
            If Not strBackup = sRutaResp And lPos > 1 Then
                ' The text between the marker and the first "." is the date stamp, parsed by
                ' CVFechaTxt.
                sOpen = Mid(strBackup, lPos + sArchResp.Length)
                lPos = InStr(sOpen, ".", CompareMethod.Text)
                sOpen = Mid(sOpen, 1, lPos - 1)
                Dim dFecha = CVFechaTxt(sOpen, False)
                If sArchOld(0) = "" Then
                    sArchOld(0) = strBackup
                    dateArc(0) = dFecha
                Else
                    If sArchOld(1) = "" Then
                        If dateArc(0) > dFecha Then
                            sArchOld(1) = strBackup
                            dateArc(1) = dFecha
                        Else
                            sArchOld(1) = sArchOld(0)
                            dateArc(1) = dateArc(0)
                            sArchOld(0) = strBackup
                            dateArc(0) = dFecha
                        End If
                    Else
                        If dFecha > dateArc(0) Then
                            pfw_Archivo_Eliminar(sArchOld(1))
                            sArchOld(1) = sArchOld(0)
                            dateArc(1) = dateArc(0)
                            sArchOld(0) = strBackup
                            dateArc(0) = dFecha
                        Else
                            If dFecha > dateArc(1) Then
                                pfw_Archivo_Eliminar(sArchOld(1))
                                sArchOld(1) = strBackup
                                dateArc(1) = dFecha
                            Else
                                pfw_Archivo_Eliminar(strBackup)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return False
        Exit Function
' Error exit: shows the error and returns True, leaving the company's state as far as the code
' got.
L0:
        MsgBox("Error al cerrar la empresa actual" & vbCrLf &
                "Error # " & Err.Number & "; " & Err.Description, vbCritical, "Empresas")
        Return True
    End Function

    ''' <summary>
    ''' Resolves and opens year lEjercicio of the company in cnnSEM. It copies in an imported year
    ''' file, creates or validates the file through pfrSEM_CreaEjercicio, records it in
    ''' EM_Ejercicios, makes sure a CFDI file exists, seeds a new year's catalog from another year
    ''' and opens the result with pfrEMA_Abrir. Returns True on failure or when the user declines.
    ''' </summary>
    Public Function pfrEMS_AbrirEjercicio(sNomEmpresa As String, lEjercicio As Long, sArchivo As String,
                                          sGUID As String, iCantCuentas As Long,
                                          boEM_Importar As Boolean, sEM_Archivo As String,
                                          boActSEM As Boolean, actualizacionForzada As Boolean) As Boolean
        On Error GoTo L0
        Dim sMsg As String = "Error al verificar los datos del ejercicio " & lEjercicio & " de la empresa " & sNomEmpresa
        frmAP_Menu.txEmpresa.Text = sNomEmpresa
        Dim lPos As Long
        Dim sFileEMA As String
        ' Selects the year in the menu combo; when the year is not listed, the first entry is
        ' selected.
        lPos = frmAP_Menu.cbEjercicio.FindStringExact(lEjercicio.ToString)
        If lPos < 0 Then lPos = 0
        frmAP_Menu.cbEjercicio.SelectedIndex = lPos

        If boEM_Importar Then
            ' An imported year file from another folder is copied into the company folder. A file
            ' already there with the same name is first renamed to the first free "_NN" variant,
            ' starting at "_00".
            If pfwPath_Dir(sArchivo) <> pfwPath_Dir(sEM_Archivo) Then
                sFileEMA = pfwPath_Dir(sArchivo) & pfwPath_Archivo(sEM_Archivo, True)
                If My.Computer.FileSystem.FileExists(sFileEMA) Then
                    lPos = 0
                    Dim sFileEMA2 As String = pfw_Archivo_CambiaFin(sFileEMA, "_" & Format(lPos, "00"))
                    Do While My.Computer.FileSystem.FileExists(sFileEMA2)
                        lPos += 1
                        sFileEMA2 = pfw_Archivo_CambiaFin(sFileEMA, "_" & Format(lPos, "00"))
                        If lPos > 1000000000000 Then Exit Do
                    Loop
                    Rename(sFileEMA, sFileEMA2)
                End If
                FileCopy(sEM_Archivo, sFileEMA)
                sEM_Archivo = sFileEMA
            End If
        End If

        Dim sPath_DBC As String = pfwPath_Archivo(sArchivo, False)
        ' Drops the first four characters (the length of "CEse") from the controller's file name.
        ' Example: "CEseDemo" gives "Demo", so the CFDI file is "CEceDemo.md_" and a new 2024 year
        ' file is "CEeDemo_2024.md_".
        sPath_DBC = Mid(sPath_DBC, ("CEse").Length + 1)
        Dim sSql As String = "SELECT * FROM EM_Ejercicios ORDER BY IdEjercicio"
        Dim adapter As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds1 As New DataSet
        adapter.Fill(ds1, "EM_Ejercicios")
        ' IdEjercicio is the key, so Find returns this year's row or Nothing if the year is not
        ' registered yet.
        Dim RCFDI As DataRow = ds1.Tables("EM_Ejercicios").Rows.Find(lEjercicio)

        Dim sPathEmp As String = pfwPath_Dir(sArchivo)
        Dim sPathCFDI As String = sPathEmp & "CEce" & sPath_DBC & ".md_"
        ' An unregistered year gets either the imported file's name or the composed
        ' "CEe…_yyyy.md_" name. A registered year has its Ubicacion, Archivo and ArchCFDI
        ' refreshed instead.
        If RCFDI Is Nothing Then
            If boEM_Importar Then
                sPathEmp &= pfwPath_Archivo(sEM_Archivo, True)
            Else
                sPathEmp &= "CEe" & sPath_DBC & "_" & Format(lEjercicio, "0000") & ".md_"
            End If
        Else
            Dim Comd As New OleDb.OleDbCommandBuilder(adapter)
            If RCFDI("Ubicacion") <> sPathEmp Then
                RCFDI("Ubicacion") = sPathEmp
            End If
            If boEM_Importar And RCFDI("Archivo") <> pfwPath_Archivo(sEM_Archivo, True) Then
                RCFDI("Archivo") = pfwPath_Archivo(sEM_Archivo, True)
            End If
            ' An empty ArchCFDI is filled with the existing CEce file if there is one, or else
            ' with a copy of the CEcfdi.md_ template. If the template is also missing, sPathCFDI
            ' is emptied and the CFDI open at the end is skipped.
            If IsDBNull(RCFDI("ArchCFDI")) OrElse RCFDI("ArchCFDI") = "" Then
                sSql = AP_Ubicacion & "CEcfdi.md_"
                If My.Computer.FileSystem.FileExists(sPathCFDI) Then
                    RCFDI("ArchCFDI") = pfwPath_Archivo(sPathCFDI, True)
                Else
                    If Not My.Computer.FileSystem.FileExists(sSql) Then
                        MsgBox("No se puede localizar el archivo fuente de los datos de los CFDIs de la empresas" &
                               vbCrLf & "Se recomienda reinstalar el sistama. NO DESINSTALE EL SISTEMA.",
                               vbCritical, "ZenroRel")
                        sPathCFDI = ""
                    Else
                        FileCopy(sSql, sPathCFDI)
                        RCFDI("ArchCFDI") = pfwPath_Archivo(sPathCFDI, True)
                    End If
                End If
            Else
                sPathCFDI = sPathEmp & RCFDI("ArchCFDI")
            End If
            RCFDI("EjercicioSelect") = AP_Autoriza
            adapter.Update(ds1, "EM_Ejercicios")
            ds1.AcceptChanges()

            sPathEmp &= RCFDI("Archivo")
            ' For a missing year file, answering Yes continues so that pfrSEM_CreaEjercicio copies
            ' the blank template; answering No returns True.
            If Not My.Computer.FileSystem.FileExists(sPathEmp) Then
                MsgBox("No se puede localizar el archivo del ejercicio " & lEjercicio &
                                " de la empresa: '" & sNomEmpresa & "'" &
                               vbCrLf & sPathEmp, vbCritical, "ZenroRel")
                If MsgBox("¿ Desea crear una nueva base de datos para el ejercicio: " & lEjercicio & " ?" &
                   vbCrLf & "Este procedimiento no recupera un respaldo sino crea un ejercicio en BLANCO.", vbCritical Or vbYesNo) = vbYes Then

                Else
                    Return True
                End If
            End If
        End If

        Dim boNueva As Boolean = False
        ' boNueva comes back True only when pfrSEM_CreaEjercicio had to copy the template, which
        ' is what triggers the catalog seeding below.
        If pfrSEM_CreaEjercicio(sNomEmpresa, sPathEmp, sGUID, lEjercicio, boNueva, boEM_Importar) Then Return True

        ' Registers the new year with the company's account count and zero vouchers, then makes
        ' sure its CFDI file exists.
        If RCFDI Is Nothing Then
            Dim Comd As New OleDb.OleDbCommandBuilder(adapter)
            RCFDI = ds1.Tables("EM_Ejercicios").NewRow
            With RCFDI
                .BeginEdit()
                .Item("IdEjercicio") = lEjercicio
                .Item("Ubicacion") = pfwPath_Dir(sPathEmp)
                .Item("Archivo") = pfwPath_Archivo(sPathEmp, True)
                .Item("ArchCFDI") = pfwPath_Archivo(sPathCFDI, True)
                .Item("FechaAlta") = Now
                .Item("EjercicioSelect") = AP_Autoriza
                .Item("CantCuentas") = iCantCuentas
                .Item("CantPolizas") = 0
                .Item("Estado") = ""
                .Item("ManejoEsp") = ""
                .EndEdit()
            End With
            ds1.Tables("EM_Ejercicios").Rows.Add(RCFDI)
            adapter.Update(ds1, "EM_Ejercicios")

            sSql = AP_Ubicacion & "CEcfdi.md_"
            If Not My.Computer.FileSystem.FileExists(sPathCFDI) Then
                If Not My.Computer.FileSystem.FileExists(sSql) Then
                    MsgBox("No se puede localizar el archivo fuente de los datos de los CFDIs de la empresas" &
                               vbCrLf & "Se recomienda reinstalar el sistama. NO DESINSTALE EL SISTEMA.",
                               vbCritical, "ZenroRel")
                Else
                    FileCopy(sSql, sPathCFDI)
                End If
            End If

        Else
            ' For a registered year whose CFDI file is missing, a freshly created year gets the
            ' template silently, while an existing year asks the user first.
            If Not My.Computer.FileSystem.FileExists(sPathCFDI) Then
                sSql = AP_Ubicacion & "CEcfdi.md_"
                If Not My.Computer.FileSystem.FileExists(sSql) Then
                    MsgBox("No se puede localizar el archivo fuente de los datos de los CFDIs de la empresas" &
                               vbCrLf & "Se recomienda reinstalar el sistama. NO DESINSTALE EL SISTEMA.",
                               vbCritical, "ZenroRel")
                Else
                    If boNueva = False Then
                        MsgBox("No se puede localizar el archivo de los datos de los CFDIs de la empresas del ejercicio " & lEjercicio &
                                        " de la empresa: '" & sNomEmpresa & "'" &
                                       vbCrLf & sPathCFDI, vbCritical, "ZenroRel")
                        If MsgBox("¿ Desea crear una nueva base de datos de los datos de los CFDIs para el ejercicio: " & lEjercicio & " ?" &
                           vbCrLf & "Este procedimiento no recupera un respaldo sino crea un ejercicio en BLANCO.", vbCritical Or vbYesNo) = vbYes Then
                            FileCopy(sSql, sPathCFDI)
                        End If
                    Else
                        FileCopy(sSql, sPathCFDI)
                    End If
                End If
            End If
        End If
        RCFDI = Nothing

        ' Seeds a new year from another one. The loop walks from 2026 down to 2014 and takes the
        ' first other year present, which is the highest one. Example: with 2022 and 2023
        ' registered, creating either 2024 or 2021 copies from 2023. If no year in that range
        ' exists, the first row is used.
        If boNueva Then
            adapter.Dispose()
            ds1.Dispose()
            sSql = "SELECT * FROM EM_Ejercicios WHERE (IdEjercicio <> " & lEjercicio & ") ORDER BY (IdEjercicio - " & lEjercicio & ") DESC, IdEjercicio"
            adapter = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ds1 = New DataSet
            adapter.Fill(ds1, "EM_Ejercicios")
            Dim sAbrirEMA As String
            If ds1.Tables("EM_Ejercicios").Rows.Count > 0 Then
                RCFDI = Nothing
                For i As Long = 2026 To 2014 Step -1
                    If i = lEjercicio Then Continue For
                    RCFDI = ds1.Tables("EM_Ejercicios").Rows.Find(i)
                    If Not RCFDI Is Nothing Then
                        Exit For
                    End If
                Next

                If RCFDI Is Nothing Then
                    RCFDI = ds1.Tables("EM_Ejercicios").Rows(0)
                End If

                sAbrirEMA = pfwPath_Dir(sPathEmp) & RCFDI("Archivo")
                sMsg = "Error al abrir la base de datos de la empresa"
                sSql = "Provider=Microsoft.Jet.OLEDB.4.0;"
                ' cnnEMA is opened on the new year file (sPathEmp), while sAbrirEMA names the
                ' source year.
                sSql += "Data Source=" & sPathEmp & ";"
                sSql += "Persist Security Info=False;"
                sSql += "Jet OLEDB:System database=System.MDW;"
                sSql += "Jet OLEDB:Database Password=<EMA_DB_PASSWORD>"
                cnnEMA = Nothing
                cnnEMA = New OleDb.OleDbConnection
                cnnEMA.ConnectionString = sSql
                cnnEMA.Open()

                sMsg = "Error al cargar los datos de la empresa nueva"
                sSql = "SELECT * FROM Empresa"
                Dim adapterEMP As New OleDb.OleDbDataAdapter(sSql, cnnEMA)
                adapterEMP.MissingSchemaAction = MissingSchemaAction.AddWithKey
                Dim dsEMP As New DataSet
                adapterEMP.Fill(dsEMP, "Empresa")
                Dim REMP As DataRow = dsEMP.Tables("Empresa").Rows(0)

                sMsg = "Error al cargar los datos del catálogo de cuentas de la empresa nueva"
                sSql = "SELECT * FROM Catalogo_Cuentas ORDER BY IdCta"
                Dim adapterCta As New OleDb.OleDbDataAdapter(sSql, cnnEMA)
                adapterCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
                Dim dsCta As New DataSet
                adapterCta.Fill(dsCta, "Catalogo_Cuentas")

                ' The catalog is copied only when the new file's catalog is empty, so reopening a
                ' year never duplicates accounts.
                If dsCta.Tables("Catalogo_Cuentas").Rows.Count = 0 Then
                    sMsg = "Error al abrir la base de datos de la empresa fuente para copiar el catálogo de cuentas"
                    sSql = "Provider=Microsoft.Jet.OLEDB.4.0;"
                    sSql += "Data Source=" & sAbrirEMA & ";"
                    sSql += "Persist Security Info=False;"
                    sSql += "Jet OLEDB:System database=System.MDW;"
                    sSql += "Jet OLEDB:Database Password=<EMA_DB_PASSWORD>"
                    Dim cnnEmpAbrir As New OleDb.OleDbConnection
                    cnnEmpAbrir.ConnectionString = sSql
                    cnnEmpAbrir.Open()

                    sMsg = "Error al cargar los datos del catálogo de cuentas de la empresa fuente"
                    sSql = "SELECT * FROM Catalogo_Cuentas ORDER BY IdCta"
                    Dim adapterCta2 As New OleDb.OleDbDataAdapter(sSql, cnnEmpAbrir)
                    adapterCta2.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    Dim dsCta2 As New DataSet
                    adapterCta2.Fill(dsCta2, "Catalogo_Cuentas")

                    If dsCta2.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                        sMsg = "Error al guardar los datos desde el catálogo de cuentas de la empresa fuente"
                        Dim rCtaNew As DataRow
                        For i As Integer = 0 To dsCta2.Tables("Catalogo_Cuentas").Rows.Count - 1
                            Dim rCta As DataRow = dsCta2.Tables("Catalogo_Cuentas").Rows(i)
                            rCtaNew = dsCta.Tables("Catalogo_Cuentas").NewRow
                            Dim CmdCta As New OleDb.OleDbCommandBuilder(adapterCta)
                            ' Each source account becomes a new row. Its old IdCta, parent and
                            ' associated ids are kept in IdTemp1–3, with 0 standing for none. The
                            ' live links IdSubCtaDe and IdCtaAsoc start at 0 because the source
                            ' ids may not match the new ones; they are rebuilt in the second pass.
                            ' CIEC and the IdTemp columns are not copied.
                            With rCtaNew
                                .BeginEdit()
                                .Item("IdTemp1") = rCta("IdCta")
                                .Item("IdTemp2") = If(IsDBNull(rCta("IdSubCtaDe")), 0, rCta("IdSubCtaDe"))
                                If IsDBNull(rCta("IdCtaAsoc")) Then
                                    .Item("IdTemp3") = 0
                                Else
                                    .Item("IdTemp3") = rCta("IdCtaAsoc")
                                End If

                                For Each Col As DataColumn In rCta.Table.Columns
                                    If Col.ColumnName = "IdSubCtaDe" Or Col.ColumnName = "IdCtaAsoc" Then
                                        .Item(Col.ColumnName) = 0
                                    Else
                                        If Col.ColumnName = "CIEC" Or Col.ColumnName = "IdTemp1" Or Col.ColumnName = "IdTemp2" Or Col.ColumnName = "IdTemp3" Then

                                        Else
                                            .Item(Col.ColumnName) = rCta(Col.ColumnName)
                                        End If
                                    End If
                                Next
                                .EndEdit()
                            End With
                            dsCta.Tables("Catalogo_Cuentas").Rows.Add(rCtaNew)
                            ' Each row is saved immediately so that the refill below can see it
                            ' with the IdCta the new database holds.
                            adapterCta.Update(dsCta, "Catalogo_Cuentas")
                            dsCta.AcceptChanges()
                            rCtaNew = Nothing

                            Dim sFieldCta As String = ""
                            ' If the source account is one of the special accounts referenced in
                            ' the new year's Empresa row, the first matching field is remembered
                            ' so it can be pointed at the new account.
                            Select Case rCta("IdCta")
                                Case REMP("IdCta_CP_IVA_AP")
                                    sFieldCta = "IdCta_CP_IVA_AP"
                                Case REMP("IdCta_CP_IVA_AC")
                                    sFieldCta = "IdCta_CP_IVA_AC"
                                Case REMP("IdCta_CP_IVA_TR")
                                    sFieldCta = "IdCta_CP_IVA_TR"
                                Case REMP("IdCta_CP_IVA_TP")
                                    sFieldCta = "IdCta_CP_IVA_TP"
                                Case REMP("IdCta_CP_Ventas")
                                    sFieldCta = "IdCta_CP_Ventas"
                                Case REMP("IdCta_CP_Costos")
                                    sFieldCta = "IdCta_CP_Costos"
                                Case REMP("IdCta_Banco")
                                    sFieldCta = "IdCta_Banco"
                            End Select
                            If sFieldCta <> "" Then
                                If REMP(sFieldCta) > 0 Then
                                    ' Refilling dsCta shows the saved row. Its IdCta is found
                                    ' through IdTemp1, and the Empresa field is updated only when
                                    ' the value differs.
                                    dsCta = New DataSet
                                    adapterCta.Fill(dsCta, "Catalogo_Cuentas")
                                    Dim rCtaVar() As DataRow = dsCta.Tables("Catalogo_Cuentas").Select("IdTemp1 = " & rCta("IdCta"))
                                    If Not rCtaVar Is Nothing Then
                                        If rCtaVar.Length > 0 Then
                                            If rCtaVar(0)("IdCta") <> REMP(sFieldCta) Then
                                                Dim cmdEMP As New OleDb.OleDbCommandBuilder(adapterEMP)
                                                REMP.BeginEdit()
                                                REMP(sFieldCta) = rCtaVar(0)("IdCta")
                                                REMP.EndEdit()
                                                adapterEMP.Update(dsEMP, "Empresa")
                                                dsEMP.AcceptChanges()
                                            End If
                                        End If
                                    End If
                                    rCtaVar = Nothing
                                End If
                            End If


                            rCta = Nothing
                        Next

                        ' Second pass that restores hierarchy and associations through the saved
                        ' old ids. Example: source account 120 is under 100, and the copies got
                        ' IdCta 7 for 100 and 9 for 120. Row 9 has IdTemp2 = 100, the lookup by
                        ' IdTemp1 = 100 finds 7, and row 9's IdSubCtaDe becomes 7.
                        sSql = "SELECT * FROM Catalogo_Cuentas WHERE (IdTemp2 <> 0 OR IdTemp3 <> 0) ORDER BY IdCta"
                        Dim adapterCta3 As New OleDb.OleDbDataAdapter(sSql, cnnEMA)
                        adapterCta3.MissingSchemaAction = MissingSchemaAction.AddWithKey
                        Dim dsCta3 As New DataSet
                        adapterCta3.Fill(dsCta3, "Catalogo_Cuentas")

                        For Each rCta0 As DataRow In dsCta3.Tables("Catalogo_Cuentas").Rows

                            If rCta0("IdTemp2") <> 0 Then
                                sSql = String.Format("SELECT * FROM Catalogo_Cuentas WHERE (IdTemp1 = {0}) ORDER BY IdCta", rCta0("IdTemp2"))
                                Dim adapterCta4 As New OleDb.OleDbDataAdapter(sSql, cnnEMA)
                                adapterCta4.MissingSchemaAction = MissingSchemaAction.AddWithKey
                                Dim dsCta4 As New DataSet
                                adapterCta4.Fill(dsCta4, "Catalogo_Cuentas")

                                If dsCta4.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                                    Dim rCta4 As DataRow = dsCta4.Tables("Catalogo_Cuentas").Rows(0)
                                    Dim CmdCta4 As New OleDb.OleDbCommandBuilder(adapterCta3)
                                    rCta0.BeginEdit()
                                    rCta0("IdSubCtaDe") = rCta4("IdCta")
                                    rCta0.EndEdit()
                                    adapterCta3.Update(dsCta3, "Catalogo_Cuentas")
                                    dsCta3.AcceptChanges()
                                End If
                                dsCta4.Dispose()
                                adapterCta4.Dispose()
                            End If

                            If rCta0("IdTemp3") <> 0 Then
                                sSql = String.Format("SELECT * FROM Catalogo_Cuentas WHERE (IdTemp1 = {0}) ORDER BY IdCta", rCta0("IdTemp3"))
                                Dim adapterCta5 As New OleDb.OleDbDataAdapter(sSql, cnnEMA)
                                adapterCta5.MissingSchemaAction = MissingSchemaAction.AddWithKey
                                Dim dsCta5 As New DataSet
                                adapterCta5.Fill(dsCta5, "Catalogo_Cuentas")

                                If dsCta5.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                                    Dim rCta5 As DataRow = dsCta5.Tables("Catalogo_Cuentas").Rows(0)
                                    Dim CmdCta5 As New OleDb.OleDbCommandBuilder(adapterCta3)
                                    rCta0.BeginEdit()
                                    rCta0("IdCtaAsoc") = rCta5("IdCta")
                                    rCta0.EndEdit()
                                    adapterCta3.Update(dsCta3, "Catalogo_Cuentas")
                                    dsCta3.AcceptChanges()
                                End If
                                dsCta5.Dispose()
                                adapterCta5.Dispose()
                            End If
                        Next
                        rCtaNew = Nothing
                    End If

                    adapterCta.Dispose()
                    dsCta.Dispose()
                    dsCta2.Dispose()
                    adapterCta2.Dispose()

                    sMsg = "Error al cargar los datos de los datos de la configuración de la Empresa"
                    sSql = "SELECT * FROM EM_Config"
                    adapterCta = New OleDb.OleDbDataAdapter(sSql, cnnEMA)
                    adapterCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    dsCta = New DataSet
                    adapterCta.Fill(dsCta, "EM_Config")

                    sSql = "SELECT * FROM EM_Config"
                    adapterCta2 = New OleDb.OleDbDataAdapter(sSql, cnnEmpAbrir)
                    adapterCta2.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    dsCta2 = New DataSet
                    adapterCta2.Fill(dsCta2, "EM_Config")

                    ' Copies EM_Config key by key: an existing key has its value overwritten and a
                    ' missing key is added.
                    For Each rEMCF As DataRow In dsCta2.Tables("EM_Config").Rows
                        Dim rEMConf() As DataRow = dsCta.Tables("EM_Config").Select("EM_Config = '" & rEMCF("EM_Config") & "'")
                        Dim CmdCta As New OleDb.OleDbCommandBuilder(adapterCta)
                        Dim boNew As Boolean = False
                        If rEMConf Is Nothing OrElse rEMConf.Length <= 0 Then
                            ReDim rEMConf(0)
                            rEMConf(0) = dsCta.Tables("EM_Config").NewRow
                            boNew = True
                        End If

                        rEMConf(0).BeginEdit()
                        rEMConf(0)("EM_Config") = rEMCF("EM_Config")
                        rEMConf(0)("EM_CValor") = rEMCF("EM_CValor")
                        rEMConf(0).EndEdit()
                        If boNew Then dsCta.Tables("EM_Config").Rows.Add(rEMConf(0))

                        adapterCta.Update(dsCta, "EM_Config")
                        dsCta.AcceptChanges()
                    Next

                    dsCta2.Dispose()
                    cnnEmpAbrir.Dispose()
                    adapterCta2.Dispose()
                End If

                adapterCta.Dispose()
                dsCta.Dispose()
                ' Runs pfrCC_Afectables while cnnEMA is still open on the new year, before that
                ' connection is closed.
                Call pfrCC_Afectables(False, "Alta de Ejercicios")

                cnnEMA.Close()
            End If
        End If

        adapter.Dispose()
        ds1.Dispose()

        ' With boActSEM, this year becomes EjercicioAct in the controller's Empresa row.
        If boActSEM Then
            sMsg = "Error al actualizar los datos de la selección de empresas"
            sSql = "SELECT * FROM Empresa"
            Dim adapterSEM_EM As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            adapterSEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim dsSEM_EM As New DataSet
            adapterSEM_EM.Fill(dsSEM_EM, "Empresa")
            Dim RSEM_EM As DataRow = dsSEM_EM.Tables("Empresa").Rows.Find(1)

            Dim CmdSEM_EM As New OleDb.OleDbCommandBuilder(adapterSEM_EM)

            RSEM_EM.BeginEdit()
            RSEM_EM("EjercicioAct") = lEjercicio
            RSEM_EM.EndEdit()
            adapterSEM_EM.Update(dsSEM_EM, "Empresa")
            dsSEM_EM.AcceptChanges()

            adapterSEM_EM.Dispose()
            dsSEM_EM.Dispose()
            adapterSEM_EM = Nothing
            dsSEM_EM = Nothing
        End If

        ' The globals are set before pfrEMA_Abrir and cleared again if it fails, so they only
        ' describe a year that opened.
        AP_DBg_EMA = sGUID
        AP_DBus_EMA = sArchivo
        AP_Ejercicio = lEjercicio

        lPos = frmAP_Menu.cbEjercicio.FindStringExact(lEjercicio.ToString)
        If lPos < 0 Then lPos = 0
        If frmAP_Menu.cbEjercicio.SelectedIndex <> lPos Then frmAP_Menu.cbEjercicio.SelectedIndex = lPos

        If pfrEMA_Abrir(sPathEmp, sNomEmpresa, actualizacionForzada) Then
            AP_DBg_EMA = ""
            AP_DBus_EMA = ""
            Return True
        End If

        If sPathCFDI <> "" Then
            ' A True from pfrCFDI_Abrir leads to pfrCFDI_Cerrar, but the method still returns
            ' False because the year database itself is open.
            If pfrCFDI_Abrir(sPathCFDI, actualizacionForzada) Then
                pfrCFDI_Cerrar()
            End If
        End If

        frmAP_Menu.ts1.Text = ""
        frmAP_Menu.ts2.Text = ""
        Return False

        Exit Function
' Error exit: shows sMsg with the error, drops cnnEMA and returns True.
L0:
        MsgBox(sMsg & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description,
               vbCritical, "Selección del ejercicio de la empresa")
        GoTo L1
        Resume
L1:
        cnnEMA = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Returns a separate open connection to a registered year's file. The local cnnEMA shadows the
    ''' module-level one, so the shared connection is left untouched and the caller owns the
    ''' returned connection. Returns Nothing when the year row, its CFDI name or the file is
    ''' missing, and also after an error message.
    ''' </summary>
    Public Function pfrEMS_AbrirEjercicio_EMA2(sNomEmpresa As String, lEjercicio As Long, sArchivo As String, sGUID As String) As OleDb.OleDbConnection
        On Error GoTo L0
        Dim sMsg As String = "Error al verificar los datos del ejercicio " & lEjercicio & " de la empresa " & sNomEmpresa
        frmAP_Menu.txEmpresa.Text = sNomEmpresa
        Dim sPath_DBC As String = pfwPath_Archivo(sArchivo, False)
        sPath_DBC = Mid(sPath_DBC, ("CEse").Length + 1)
        Dim sSql As String = "SELECT * FROM EM_Ejercicios ORDER BY IdEjercicio"
        Dim adapter As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds1 As New DataSet
        adapter.Fill(ds1, "EM_Ejercicios")
        Dim RCFDI As DataRow = ds1.Tables("EM_Ejercicios").Rows.Find(lEjercicio)
        Dim sPathEmp As String = pfwPath_Dir(sArchivo)
        Dim sPathCFDI As String = sPathEmp & "CEce" & sPath_DBC & ".md_"

        If RCFDI Is Nothing Then
            Return Nothing
        End If
        Dim Comd As New OleDb.OleDbCommandBuilder(adapter)

        If IsDBNull(RCFDI("ArchCFDI")) OrElse RCFDI("ArchCFDI") = "" Then
            Return Nothing
        Else
            sPathCFDI = sPathEmp & RCFDI("ArchCFDI")
        End If
        sPathEmp &= RCFDI("Archivo")
        If Not My.Computer.FileSystem.FileExists(sPathEmp) Then
            Return Nothing
        End If

        Dim boNueva As Boolean = False

        sMsg = "Error al abrir la base de datos de la empresa"
        sSql = "Provider=Microsoft.Jet.OLEDB.4.0;"
        sSql += "Data Source=" & sPathEmp & ";"
        sSql += "Persist Security Info=False;"
        sSql += "Jet OLEDB:System database=System.MDW;"
        sSql += "Jet OLEDB:Database Password=<EMA_DB_PASSWORD>"

        Dim cnnEMA As New OleDb.OleDbConnection
        cnnEMA.ConnectionString = sSql
        cnnEMA.Open()

        frmAP_Menu.ts1.Text = ""
        frmAP_Menu.ts2.Text = ""
        Return cnnEMA
        Exit Function
L0:
        MsgBox(sMsg & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description,
               vbCritical, "Selección del ejercicio de la empresa")
        GoTo L1
        Resume
L1:
    End Function

    ''' <summary>
    ''' Makes sure the year file exists (copying the CEem.md_ template if not), checks Version 1,
    ''' Actualiza no higher than 1.82 and a GUID equal to sGUID, upgrades it through
    ''' pfrEMA_Actualiza, then synchronizes its Empresa row with the controller's. Returns True on
    ''' failure. boNuevaEmpresa reports whether the template was copied.
    ''' </summary>
    Public Function pfrSEM_CreaEjercicio(sNomEmpresa As String, sArchivoEjercicio As String, sGUID As String,
                                         lEjercicio As Long, ByRef boNuevaEmpresa As Boolean, boEM_Importar As Boolean)
        On Error GoTo L0

        Dim sSql As String
        frmAP_Menu.ts2.Text = "Creando el archivo para el ejercicio: " & lEjercicio
        Dim sMsg As String = "Error al crear el archivo del ejercicio " & lEjercicio & " de la empresa: " & sNomEmpresa
        Dim sPath As String

        sPath = AP_Ubicacion & "CEem.md_"

        ' Reset first, so the caller's flag is True only when this call created the file.
        boNuevaEmpresa = False
        If Not My.Computer.FileSystem.FileExists(sArchivoEjercicio) Then
            FileCopy(sPath, sArchivoEjercicio)
            boNuevaEmpresa = True
        End If

        sMsg = "Error al actualizar los datos de la selección de empresas"
        sSql = "SELECT * FROM Empresa"
        Dim adapterSEM_EM As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterSEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsSEM_EM As New DataSet
        adapterSEM_EM.Fill(dsSEM_EM, "Empresa")

        sMsg = "Error al abrir la base de datos de la empresa"
        sSql = "Provider=Microsoft.Jet.OLEDB.4.0;"
        sSql += "Data Source=" & sArchivoEjercicio & ";"
        sSql += "Persist Security Info=False;"
        sSql += "Jet OLEDB:System database=System.MDW;"
        sSql += "Jet OLEDB:Database Password=<EMA_DB_PASSWORD>"
        cnnEMA = Nothing
        cnnEMA = New OleDb.OleDbConnection
        cnnEMA.ConnectionString = sSql
        cnnEMA.Open()

        sMsg = "Error al actualizar los datos de la empresa"
        sSql = "SELECT * FROM Empresa"
        Dim adapterEMA_EM As New OleDb.OleDbDataAdapter(sSql, cnnEMA)
        adapterEMA_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsEMA_EM As New DataSet
        adapterEMA_EM.Fill(dsEMA_EM, "Empresa")

        sSql = "SELECT * FROM DatosGenerales"
        Dim adapterGen As New OleDb.OleDbDataAdapter(sSql, cnnEMA)
        adapterGen.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsGen As New DataSet
        adapterGen.Fill(dsGen, "DatosGenerales")

        If dsEMA_EM.Tables("Empresa").Rows.Count < 1 Or dsGen.Tables("DatosGenerales").Rows.Count < 1 Then
            sMsg = "No se puede localizar los datos de empresa seleccionada"
            adapterGen.Dispose()
            adapterEMA_EM.Dispose()
            cnnEMA.Close()
            GoTo L0
        End If

        Dim RGen As DataRow = dsGen.Tables("DatosGenerales").Rows.Find(1)

        If RGen("Version") <> 1D Then
            sMsg = "La base de datos de la Empresa no pertenece a la versión actual de ZenroRel, Favor de Verificar..."
            adapterGen.Dispose()
            adapterEMA_EM.Dispose()
            cnnEMA.Close()
            GoTo L0
        End If
        If RGen("Actualiza") > 1.82 Then
            sMsg = "La base de datos de la Empresa tiene una actualización mayor que la existente en esta versión, deberá bajar una nueva actualización del programa ZenroRel para poder abrir este archivo"
            adapterGen.Dispose()
            adapterEMA_EM.Dispose()
            cnnSEM.Close()
            GoTo L0
        End If

        ' A null GUID is filled before the string comparisons below, so those comparisons always
        ' see a string. An empty GUID, as in a blank template, is filled in the same way.
        If IsDBNull(RGen("GUID_EMS")) Then
            Dim Comd1 As New OleDb.OleDbCommandBuilder(adapterGen)
            RGen.BeginEdit()
            RGen("GUID_EMS") = sGUID
            RGen.EndEdit()
            adapterGen.Update(dsGen, "DatosGenerales")
            dsGen.AcceptChanges()
        End If

        If RGen("GUID_EMS") = "" Then
            Dim Comd2 As New OleDb.OleDbCommandBuilder(adapterGen)
            RGen.BeginEdit()
            RGen("GUID_EMS") = sGUID
            RGen.EndEdit()
            adapterGen.Update(dsGen, "DatosGenerales")
            dsGen.AcceptChanges()
        End If

        ' A year file stamped with a different GUID belongs to another company and is refused.
        If RGen("GUID_EMS") <> sGUID Then
            Debug.Print(RGen("GUID_EMS") + " => " + sGUID)
            sMsg = "El número de identificación de la empresa no coincide con la empresa seleccionada."
            adapterGen.Dispose()
            adapterEMA_EM.Dispose()
            cnnSEM.Close()
            GoTo L0
        End If


        ' Year files are upgraded to level 1.82, a different threshold from the controller's 1.1.
        ' EnEvento "Act" is saved first, and both DataSets are read again afterwards because the
        ' upgrade may change the schema.
        If RGen("Actualiza") < 1.82 Then
            Dim nVersion As Double = RGen("Actualiza")
            Dim Comd As New OleDb.OleDbCommandBuilder(adapterGen)
            RGen("EnEvento") = "Act"
            adapterGen.Update(dsGen, "DatosGenerales")
            dsGen.AcceptChanges()
            adapterGen.Dispose()
            dsGen.Dispose()
            RGen = Nothing
            adapterEMA_EM.Dispose()
            dsEMA_EM.Dispose()
            If pfrEMA_Actualiza(nVersion) Then
                Return True
            End If

            sMsg = "Error al actualizar los datos de la empresa"
            sSql = "SELECT * FROM Empresa"
            adapterEMA_EM = New OleDb.OleDbDataAdapter(sSql, cnnEMA)
            adapterEMA_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsEMA_EM = New DataSet
            adapterEMA_EM.Fill(dsEMA_EM, "Empresa")

            sSql = "SELECT * FROM DatosGenerales"
            adapterGen = New OleDb.OleDbDataAdapter(sSql, cnnEMA)
            adapterGen.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsGen = New DataSet
            adapterGen.Fill(dsGen, "DatosGenerales")
            RGen = dsGen.Tables("DatosGenerales").Rows.Find(1)
        End If

        Dim rEMS_EMP1 As DataRow = dsSEM_EM.Tables("Empresa").Rows.Find(1)
        Dim rEMA_EMP1 As DataRow = dsEMA_EM.Tables("Empresa").Rows.Find(1)

        ' Chooses the sync direction for an existing year. If the controller's Actualizado is
        ' newer, the controller is copied into the year. If the controller has no CC_TipoCar, the
        ' year row is copied wholesale into the controller. If CC_TipoCar or CC_Config differ, the
        ' controller is copied into the year.
        Dim boActTimbrado As Boolean = False
        If Not boNuevaEmpresa Then
            If rEMS_EMP1("Actualizado") > rEMA_EMP1("Actualizado") Then
                boActTimbrado = rEMS_EMP1("Actualizado") > rEMA_EMP1("Actualizado")
            Else
                If IsDBNull(rEMS_EMP1("CC_TipoCar")) Then
                    Dim cmd4 As New OleDb.OleDbCommandBuilder(adapterSEM_EM)
                    If rEMA_EMP1("CC_Config") <> rEMS_EMP1("CC_Config") Then
                        boActTimbrado = False
                    End If
                    rEMS_EMP1.BeginEdit()
                    For Each Col As DataColumn In rEMS_EMP1.Table.Columns
                        rEMS_EMP1(Col.ColumnName) = rEMA_EMP1(Col.ColumnName)
                    Next
                    rEMS_EMP1.EndEdit()
                    adapterSEM_EM.Update(dsSEM_EM, "Empresa")
                    dsSEM_EM.AcceptChanges()
                    boActTimbrado = False    'deshabilitar actualizar la configuración
                Else
                    If rEMA_EMP1("CC_TipoCar") <> rEMS_EMP1("CC_TipoCar") Or rEMS_EMP1("CC_Config") <> rEMA_EMP1("CC_Config") Then
                        boActTimbrado = True
                    End If
                End If
            End If
        End If

        ' For an imported year, the year file's Empresa row overwrites the controller's row column
        ' by column, so the year table must contain every controller column.
        If boEM_Importar Then
            Dim cmd As New OleDb.OleDbCommandBuilder(adapterSEM_EM)
            rEMS_EMP1.BeginEdit()
            For Each Col As DataColumn In rEMS_EMP1.Table.Columns
                rEMS_EMP1(Col.ColumnName) = rEMA_EMP1(Col.ColumnName)
            Next
            rEMS_EMP1.EndEdit()
            adapterSEM_EM.Update(dsSEM_EM, "Empresa")
            dsSEM_EM.AcceptChanges()

        Else

            ' For a new year or a flagged one, the controller's values are copied into the year
            ' except the period columns, which stay specific to each year. EjercicioAct is forced
            ' to this year.
            If boNuevaEmpresa Or boActTimbrado Then
                Dim cmd As New OleDb.OleDbCommandBuilder(adapterEMA_EM)
                rEMA_EMP1.BeginEdit()
                For Each Col As DataColumn In rEMA_EMP1.Table.Columns
                    If Col.ColumnName <> "Per_Inicio" And Col.ColumnName <> "Per_Fin" And Col.ColumnName <> "TipoPeriodo" _
                And Col.ColumnName <> "Periodo" And Col.ColumnName <> "Cierre_Ejercicio" Then
                        rEMA_EMP1(Col.ColumnName) = rEMS_EMP1(Col.ColumnName)
                    End If
                Next

                If rEMA_EMP1("EjercicioAct") <> lEjercicio Then rEMA_EMP1("EjercicioAct") = lEjercicio

                rEMA_EMP1.EndEdit()
                adapterEMA_EM.Update(dsEMA_EM, "Empresa")
                dsEMA_EM.AcceptChanges()

                If boNuevaEmpresa Then
                    Dim cmdGen As New OleDb.OleDbCommandBuilder(adapterGen)
                    RGen.BeginEdit()
                    RGen("GUID_EMS") = sGUID
                    RGen.EndEdit()
                    adapterGen.Update(dsGen, "DatosGenerales")
                    dsGen.AcceptChanges()
                End If
            End If
        End If

        adapterEMA_EM.Dispose()
        dsEMA_EM.Dispose()
        rEMA_EMP1 = Nothing
        adapterGen.Dispose()
        dsGen.Dispose()
        RGen = Nothing
        ' The year connection is closed here; pfrEMS_AbrirEjercicio opens the file again later
        ' through pfrEMA_Abrir.
        cnnEMA.Close()
        cnnEMA = Nothing
        Return False
        Exit Function
L0:
        If Err.Number <> 0 Then sMsg &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Critical, "Creación de empresa del ejercicio")
        GoTo L1
        Resume
L1:
        cnnEMA = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Upgrades the controller schema in numbered steps when dVersion is below 1.2. Each step reads
    ''' one table's columns, adds the column if missing and initializes it. dVer records the last
    ''' step completed. Both the normal end and the error path raise Actualiza to dVer and reset
    ''' EnEvento to "N", so partial progress is kept and waiting sessions are released.
    ''' </summary>
    Public Function pfrSEM_Actualiza(dVersion As Double) As Boolean
        On Error GoTo L0
        Dim sMsg As String = "Error al actualizar los datos de la empresa actual"
        Dim sSql As String = ""
        Dim sTabla As String = ""
        Dim sCampo As String = ""
        Dim sOK As String = ""
        Dim boOK As Boolean = False
        Dim Adaptador As New OleDb.OleDbDataAdapter
        Dim ds As New DataSet
        Dim Cmd As New OleDb.OleDbCommand

        Dim dVer As Double = 1.0
        If dVersion < 1.2 Then
            sMsg = "Error al verificar los arcvhivos de la empresa. Paso 1.01"
            sTabla = "EM_Ejercicios"
            ' Selecting with an id of 0 loads the table's column schema without loading its data
            ' rows.
            sSql = "SELECT * FROM " & sTabla & " WHERE (IdEjercicio = 0 )"
            Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Adaptador.Fill(ds, sTabla)
            sCampo = "ArchCFDI"
            ' Resume Next covers the lookup of a missing column. There, .ColumnName raises and sOK
            ' keeps its earlier value, which differs from sCampo. Example: if RFC is missing, sOK
            ' still holds "ArchCFDI", so the comparison below triggers the ALTER.
            On Error Resume Next
            sOK = ds.Tables(sTabla).Columns(sCampo).ColumnName
            On Error GoTo L0
            Adaptador.Dispose()
            ds.Dispose()
            If sCampo <> sOK Then
                ' Jet DDL adds the column, and the existing rows are set to '' so later string
                ' comparisons do not meet nulls.
                sSql = "ALTER TABLE " & sTabla & " ADD " & sCampo & " TEXT(100)"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET " & sCampo & " = ''"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
            End If

            ' dVer advances only after a step completes, so a failure mid-step records the
            ' previous level.
            dVer = 1.01
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la selección de empresas v " & Format(dVer, "0.00")
            Application.DoEvents()

            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.02"
            sTabla = "Catalogo_Cuentas"
            sSql = "SELECT * FROM " & sTabla & " WHERE (IdCta = 0)"
            Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Adaptador.Fill(ds, sTabla)
            sCampo = "RFC"
            On Error Resume Next
            sOK = ds.Tables(sTabla).Columns(sCampo).ColumnName
            On Error GoTo L0
            Adaptador.Dispose()
            ds.Dispose()
            If sCampo <> sOK Then
                sSql = "ALTER TABLE " & sTabla & " ADD " & sCampo & " TEXT(15)"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET " & sCampo & " = ''"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
            End If
            Err.Clear()

            dVer = 1.02
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la selección de empresas v " & Format(dVer, "0.00")
            Application.DoEvents()


            sMsg = "Error al verificar la Empresa. Paso 1.03"
            sTabla = "Empresa"
            sSql = "SELECT * FROM " & sTabla & " WHERE (IdEmpresa = 0)"
            Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Adaptador.Fill(ds, sTabla)
            sCampo = "CIEC"
            On Error Resume Next
            sOK = ds.Tables(sTabla).Columns(sCampo).ColumnName
            On Error GoTo L0
            Adaptador.Dispose()
            ds.Dispose()
            If sCampo <> sOK Then
                sSql = "ALTER TABLE " & sTabla & " ADD " & sCampo & " TEXT(50)"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET " & sCampo & " = ''"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
            End If
            Err.Clear()

            dVer = 1.03
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVer, "0.00")
            Application.DoEvents()


            sMsg = "Error al verificar la Empresa. Paso 1.04"
            sTabla = "Empresa"
            sSql = "SELECT * FROM " & sTabla & " WHERE (IdEmpresa = 0)"
            Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Adaptador.Fill(ds, sTabla)
            sCampo = "Cierre_Ejercicio"
            On Error Resume Next
            sOK = ds.Tables(sTabla).Columns(sCampo).ColumnName
            On Error GoTo L0
            Adaptador.Dispose()
            ds.Dispose()
            If sCampo <> sOK Then
                ' LOGICAL is a Jet Yes/No column, initialized to 0 (False).
                sSql = "ALTER TABLE " & sTabla & " ADD " & sCampo & " LOGICAL"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET " & sCampo & " = 0"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
            End If
            Err.Clear()

            dVer = 1.04
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVer, "0.00")
            Application.DoEvents()


            sMsg = "Error al verificar la Empresa. Paso 1.05"
            sTabla = "Empresa"
            sSql = "SELECT * FROM " & sTabla & " WHERE (IdEmpresa = 0)"
            Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Adaptador.Fill(ds, sTabla)
            sCampo = "IdCta_CP_IVA_AP"
            On Error Resume Next
            sOK = ds.Tables(sTabla).Columns(sCampo).ColumnName
            On Error GoTo L0
            Adaptador.Dispose()
            ds.Dispose()
            If sCampo <> sOK Then
                sSql = "ALTER TABLE " & sTabla & " ADD " & sCampo & " LONG"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET " & sCampo & " = 0"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()

                ' IdCta_CP_IVA_AC is added in the same step, based only on the IVA_AP check, so
                ' the two columns appear together.
                sSql = "ALTER TABLE " & sTabla & " ADD IdCta_CP_IVA_AC LONG"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET IdCta_CP_IVA_AC = 0"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
            End If
            Err.Clear()

            dVer = 1.05
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVer, "0.00")
            Application.DoEvents()

            sMsg = "Error al verificar la Empresa. Paso 1.06"
            sTabla = "Empresa"
            sSql = "SELECT * FROM " & sTabla & " WHERE (IdEmpresa = 0)"
            Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Adaptador.Fill(ds, sTabla)
            sCampo = "IdCta_CP_IVA_TR"
            On Error Resume Next
            sOK = ds.Tables(sTabla).Columns(sCampo).ColumnName
            On Error GoTo L0
            Adaptador.Dispose()
            ds.Dispose()
            If sCampo <> sOK Then
                sSql = "ALTER TABLE " & sTabla & " ADD " & sCampo & " LONG"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET " & sCampo & " = 0"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "ALTER TABLE " & sTabla & " ADD IdCta_CP_IVA_TP LONG"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET IdCta_CP_IVA_TP = 0"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
            End If
            Err.Clear()

            dVer = 1.06
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVer, "0.00")
            Application.DoEvents()

            sMsg = "Error al verificar la Empresa. Paso 1.07"
            sTabla = "Empresa"
            sSql = "SELECT * FROM " & sTabla & " WHERE (IdEmpresa = 0)"
            Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Adaptador.Fill(ds, sTabla)
            sCampo = "IdCta_CP_Ventas"
            On Error Resume Next
            sOK = ds.Tables(sTabla).Columns(sCampo).ColumnName
            On Error GoTo L0
            Adaptador.Dispose()
            ds.Dispose()
            If sCampo <> sOK Then
                sSql = "ALTER TABLE " & sTabla & " ADD " & sCampo & " LONG"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET " & sCampo & " = 0"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
            End If
            Err.Clear()

            dVer = 1.07
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVer, "0.00")
            Application.DoEvents()

            sMsg = "Error al verificar la Empresa. Paso 1.08"
            sTabla = "Empresa"
            sSql = "SELECT * FROM " & sTabla & " WHERE (IdEmpresa = 0)"
            Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Adaptador.Fill(ds, sTabla)
            sCampo = "IdCta_CP_Costos"
            On Error Resume Next
            sOK = ds.Tables(sTabla).Columns(sCampo).ColumnName
            On Error GoTo L0
            Adaptador.Dispose()
            ds.Dispose()
            If sCampo <> sOK Then
                sSql = "ALTER TABLE " & sTabla & " ADD " & sCampo & " LONG"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET " & sCampo & " = 0"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
            End If
            Err.Clear()

            dVer = 1.08
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVer, "0.00")
            Application.DoEvents()

            sMsg = "Error al verificar la Empresa. Paso 1.09"
            sTabla = "Empresa"
            sSql = "SELECT * FROM " & sTabla & " WHERE (IdEmpresa = 0)"
            Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Adaptador.Fill(ds, sTabla)
            sCampo = "IdCta_Banco"
            On Error Resume Next
            sOK = ds.Tables(sTabla).Columns(sCampo).ColumnName
            On Error GoTo L0
            Adaptador.Dispose()
            ds.Dispose()
            If sCampo <> sOK Then
                sSql = "ALTER TABLE " & sTabla & " ADD " & sCampo & " LONG"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET " & sCampo & " = 0"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
            End If
            Err.Clear()

            dVer = 1.09
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVer, "0.00")
            Application.DoEvents()


            sMsg = "Error al verificar la Empresa. Paso 1.10"
            sTabla = "Empresa"
            sSql = "SELECT * FROM " & sTabla & " WHERE (IdEmpresa = 0)"
            Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Adaptador.Fill(ds, sTabla)
            sCampo = "ValidarEducacion"
            On Error Resume Next
            sOK = ds.Tables(sTabla).Columns(sCampo).ColumnName
            On Error GoTo L0
            Adaptador.Dispose()
            ds.Dispose()
            If sCampo <> sOK Then
                ' Adds two columns in one ALTER, both judged by whether ValidarEducacion exists.
                sSql = "ALTER TABLE " & sTabla & " ADD " & sCampo & " TEXT(128), ValidarMateria TEXT(16)"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
                sSql = "UPDATE " & sTabla & " SET " & sCampo & " = '', ValidarMateria = ''"
                Cmd = New OleDb.OleDbCommand(sSql, cnnSEM)
                Cmd.ExecuteNonQuery()
            End If
            Err.Clear()

            ' 1.1 is the final step and matches the level pfrSEM_Abrir requires, so a successful
            ' run passes its post-upgrade check.
            dVer = 1.1
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVer, "0.00")
            Application.DoEvents()


        End If


        sSql = "SELECT * FROM DatosGenerales"
        Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds = New DataSet
        Adaptador.Fill(ds, "DatosGenerales")
        Dim CmdGen As New OleDb.OleDbCommandBuilder(Adaptador)
        Dim rVerGen As DataRow = ds.Tables("DatosGenerales").Rows.Find(1)
        ' Actualiza is only raised, never lowered. When dVersion is already 1.2 or higher, dVer
        ' stays 1.0 and only EnEvento is reset.
        If rVerGen("Actualiza") < dVer Then
            rVerGen("Actualiza") = dVer
            rVerGen("UltimaActualizacion") = Now
        End If
        rVerGen("EnEvento") = "N"
        Adaptador.Update(ds, "DatosGenerales")
        ds.AcceptChanges()

        Exit Function
L0:
        ' Error path: shows the step message, then runs the same finalization under Resume Next
        ' and returns True.
        If Err.Number <> 0 Then
            sMsg &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
            MsgBox(sMsg, MsgBoxStyle.Critical, "Actualización de base de datos de la empresa")
            GoTo L1
            Resume
L1:
        End If
        On Error Resume Next
        sSql = "SELECT * FROM DatosGenerales"
        Adaptador = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        Adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds = New DataSet
        Adaptador.Fill(ds, "DatosGenerales")
        CmdGen = New OleDb.OleDbCommandBuilder(Adaptador)
        rVerGen = ds.Tables("DatosGenerales").Rows.Find(1)
        If rVerGen("Actualiza") < dVer Then
            rVerGen("Actualiza") = dVer
            rVerGen("UltimaActualizacion") = Now
        End If
        rVerGen("EnEvento") = "N"
        Adaptador.Update(ds, "DatosGenerales")
        ds.AcceptChanges()

        Return True

    End Function

    ''' <summary>
    ''' Creates the folder Empresas\&lt;sCarpeta&gt; under AP_DB_Ubicacion with controller file
    ''' "CEse&lt;sCarpeta&gt;.md_", either from the blank template or by importing another company's
    ''' files. It then opens the result as a new company. Returns True on failure, or else
    ''' pfrSEM_Abrir's result.
    ''' </summary>
    Public Function pfrSEM_Crea(sNomEmpresa As String, sCarpeta As String, sRFC As String, lEjercicio As Long,
                                sArchivoImportar As String, sCarpetaOrg As String, IdUsuario As Long, IdMateria As Long, IdMaestro As Long) As Boolean
        On Error GoTo L0

        ' sSql holds the error message in this method, not a query.
        Dim sSql As String = "Error al crear el nuevo archivo de la empresa"
        Dim sFileBased As String = AP_Ubicacion & "CEsem.md_"
        Dim sPathEmp As String = AP_DB_Ubicacion & "Empresas\" & sCarpeta
        Dim sEMS As String = sPathEmp & "\CEse" & sCarpeta & ".md_"

        ' Refuses to overwrite an existing controller file and requires both template files before
        ' creating anything.
        If My.Computer.FileSystem.FileExists(sEMS) Then
            sSql = "El archivo de la empresa seleccionada ya existe" & vbCrLf & sEMS
            GoTo L0
        End If

        If My.Computer.FileSystem.FileExists(sFileBased) = False Then
            sSql = "No se puede localizar el archivo base para la creación de empresas"
            GoTo L0
        End If

        If My.Computer.FileSystem.FileExists(AP_Ubicacion & "CEem.md_") = False Then
            sSql = "No se puede localizar el archivo base # 2 para la creación de empresas"
            GoTo L0
        End If

        My.Computer.FileSystem.CreateDirectory(sPathEmp)

        If My.Computer.FileSystem.DirectoryExists(sPathEmp) = False Then
            sSql = "No ha sido posible crear la carpeta seleccionada." & vbCrLf & sPathEmp
            GoTo L0
        End If

        If sArchivoImportar = "" Then
            My.Computer.FileSystem.CopyFile(sFileBased, sEMS)
            sCarpetaOrg = ""
        Else
            ' When the source folder name matches the new one, no renaming is needed.
            If sCarpeta = sCarpetaOrg Then sCarpetaOrg = ""
            Dim sPath_Import As String = pfwPath_Dir(sArchivoImportar)
            Dim sFile_ImportOrg As String
            Dim sFile_ImportDest As String

            pfwPath_DirVerif(sPathEmp)

            For Each strBackup As String In My.Computer.FileSystem.GetFiles(sPath_Import,
                                                                    FileIO.SearchOption.SearchTopLevelOnly)
                sFile_ImportOrg = pfwPath_Archivo(strBackup, True)
                ' Renames files from the old folder name to the new one, ignoring case. Example:
                ' with sCarpetaOrg "Old" and sCarpeta "New", "CEeOld_2024.md_" is copied as
                ' "CEeNew_2024.md_".
                If sCarpeta <> sCarpetaOrg And sCarpetaOrg <> "" Then
                    sFile_ImportOrg = Replace(sFile_ImportOrg, sCarpetaOrg, sCarpeta, 1, -1, CompareMethod.Text)
                End If
                ' Only files whose resulting name contains the new folder name are copied; other
                ' files in the source folder are skipped.
                If InStr(sFile_ImportOrg, sCarpeta, CompareMethod.Text) > 0 Then
                    sFile_ImportDest = sPathEmp & sFile_ImportOrg
                    FileCopy(strBackup, sFile_ImportDest)
                End If
            Next
        End If

        ' Opens with boNueva True and passes sCarpetaOrg so pfrSEM_Ejercicios_Actualiza rewrites
        ' the year file names to match the renamed copies.
        pfrSEM_Crea = pfrSEM_Abrir(sEMS, sNomEmpresa, sRFC, lEjercicio, sCarpeta, True, False, False, "", "", sCarpetaOrg, False, IdUsuario, IdMateria, IdMaestro)

        Exit Function
L0:
        If Err.Number <> 0 Then sSql &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sSql, MsgBoxStyle.Critical, "Creación de empresa")
        GoTo L1
        Resume
L1:
        pfrSEM_Crea = True
    End Function

    ''' <summary>
    ''' Fills the caller's adapter and DataSet with the controller's Empresa table from cnnSEM.
    ''' Returns False on success and True after a message.
    ''' </summary>
    Public Function pfrSEM_DataSet(ByRef adapterSEM_EM As OleDb.OleDbDataAdapter, ByRef dsSEM_EM As DataSet) As Boolean
        On Error GoTo L0
        Dim sErrorDesc As String = "Error al verificar datos del controlador de la empresa"

        Dim sSql As String = "SELECT * FROM Empresa"
        adapterSEM_EM = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterSEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSEM_EM = New DataSet
        adapterSEM_EM.Fill(dsSEM_EM, "Empresa")

        pfrSEM_DataSet = False
        Exit Function
L0:
        If Err.Number <> 0 Then sErrorDesc &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sErrorDesc, MsgBoxStyle.Information, "Datos de la Empresa")
        pfrSEM_DataSet = True
    End Function

    ''' <summary>
    ''' Appends every year file name and each distinct CFDI file name from EM_Ejercicios to
    ''' aArchvios, starting at index 1 so the caller's index 0 is kept. sEM_Archivo receives the
    ''' file of year lEjercicio. With boCrearRespaldo, FechaResplado is also stamped.
    ''' </summary>
    Public Function pfrSEM_Archivos(ByRef aArchvios As String(), boCrearRespaldo As Boolean, lEjercicio As Long, ByRef sEM_Archivo As String) As Boolean
        On Error GoTo L0
        Dim sErrorDesc As String = "Error al verificar datos del controlador de la empresa"

        Dim sSql As String = "SELECT * FROM EM_Ejercicios ORDER BY IdEjercicio"
        Dim adapterEM_EMP As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterEM_EMP.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsEM_EMP As New DataSet
        adapterEM_EMP.Fill(dsEM_EMP, "EM_Ejercicios")

        sEM_Archivo = ""
        Dim lCounAchivos As Long = dsEM_EMP.Tables("EM_Ejercicios").Rows.Count
        ' Each year contributes at most two names, so rows*2 plus index 0 is always enough.
        ' Example: three years sharing one CFDI file give an array of 7 slots, names at 1–4 and a
        ' count ending at 5. The array is resized to 0–5, and the trimming loop then drops the
        ' empty slot 5.
        lCounAchivos = lCounAchivos * 2
        ReDim Preserve aArchvios(0 To lCounAchivos)
        lCounAchivos = 1
        For Each rCFDI As DataRow In dsEM_EMP.Tables("EM_Ejercicios").Rows
            aArchvios(lCounAchivos) = rCFDI("Archivo")
            lCounAchivos += 1
            ' IndexOf also compares against index 0 and the names already added, so a CFDI file
            ' shared by several years is listed once.
            Dim lPos As Integer = Array.IndexOf(aArchvios, rCFDI("ArchCFDI"))
            If lPos = -1 Then
                aArchvios(lCounAchivos) = rCFDI("ArchCFDI")
                lCounAchivos += 1
            End If
            If rCFDI("IdEjercicio") = lEjercicio Then sEM_Archivo = rCFDI("Archivo")
        Next
        If aArchvios.Length <> lCounAchivos Then ReDim Preserve aArchvios(0 To lCounAchivos)

        ' Trims trailing unfilled slots until the last element holds a name.
        Do While IsNothing(aArchvios(aArchvios.Length - 1))
            lCounAchivos = lCounAchivos - 1
            ReDim Preserve aArchvios(0 To lCounAchivos)
        Loop

        If sEM_Archivo = "" And lCounAchivos > 1 Then
            lCounAchivos = dsEM_EMP.Tables("EM_Ejercicios").Rows.Count - 1
            Dim rEMP_EM As DataRow = dsEM_EMP.Tables("EM_Ejercicios").Rows(lCounAchivos)
        End If


        If boCrearRespaldo Then
            adapterEM_EMP.Dispose()
            dsEM_EMP.Dispose()
            sSql = "SELECT * FROM DatosGenerales"
            adapterEM_EMP = New OleDb.OleDbDataAdapter(sSql, cnnSEM)
            adapterEM_EMP.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsEM_EMP = New DataSet
            adapterEM_EMP.Fill(dsEM_EMP, "DatosGenerales")
            Dim rEM_DG As DataRow = dsEM_EMP.Tables("DatosGenerales").Rows(0)
            Dim Comd2 As New OleDb.OleDbCommandBuilder(adapterEM_EMP)
            rEM_DG.BeginEdit()
            rEM_DG("FechaResplado") = Now
            rEM_DG.EndEdit()
            adapterEM_EMP.Update(dsEM_EMP, "DatosGenerales")
            dsEM_EMP.AcceptChanges()
        End If

        adapterEM_EMP.Dispose()
        dsEM_EMP.Dispose()
        adapterEM_EMP = Nothing
        dsEM_EMP = Nothing

        Exit Function
L0:
        If Err.Number <> 0 Then sErrorDesc &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sErrorDesc, MsgBoxStyle.Information, "Datos de la Empresa")
        Return True
    End Function

    ''' <summary>
    ''' Same listing as pfrSEM_Archivos but through the connection passed in, with no backup stamp.
    ''' sCarpetaOrg receives pfwPath_Dir of the first row's Ubicacion.
    ''' </summary>
    Public Function pfrSEM_Archivos2(ByRef aArchvios As String(), cnnSEM1 As OleDb.OleDbConnection, lEjercicio As Long, ByRef sEM_Archivo As String, ByRef sCarpetaOrg As String) As Boolean
        On Error GoTo L0
        Dim sErrorDesc As String = "Error al verificar datos del controlador de la empresa"

        Dim sSql As String = "SELECT * FROM EM_Ejercicios ORDER BY IdEjercicio"
        Dim adapterEM_EMP As New OleDb.OleDbDataAdapter(sSql, cnnSEM1)
        adapterEM_EMP.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsEM_EMP As New DataSet
        adapterEM_EMP.Fill(dsEM_EMP, "EM_Ejercicios")

        sEM_Archivo = ""
        sCarpetaOrg = ""
        Dim lCounAchivos As Long = dsEM_EMP.Tables("EM_Ejercicios").Rows.Count
        lCounAchivos = lCounAchivos * 2
        ReDim Preserve aArchvios(0 To lCounAchivos)
        lCounAchivos = 1
        For Each rCFDI As DataRow In dsEM_EMP.Tables("EM_Ejercicios").Rows
            aArchvios(lCounAchivos) = rCFDI("Archivo")
            lCounAchivos += 1
            Dim lPos As Integer = Array.IndexOf(aArchvios, rCFDI("ArchCFDI"))
            If lPos = -1 Then
                aArchvios(lCounAchivos) = rCFDI("ArchCFDI")
                lCounAchivos += 1
            End If
            If rCFDI("IdEjercicio") = lEjercicio Then sEM_Archivo = rCFDI("Archivo")
            If sCarpetaOrg = "" Then sCarpetaOrg = pfwPath_Dir(rCFDI("Ubicacion"))
        Next
        If aArchvios.Length <> lCounAchivos Then ReDim Preserve aArchvios(0 To lCounAchivos)

        Do While IsNothing(aArchvios(aArchvios.Length - 1))
            lCounAchivos = lCounAchivos - 1
            ReDim Preserve aArchvios(0 To lCounAchivos)
        Loop

        If sEM_Archivo = "" And lCounAchivos > 1 Then
            lCounAchivos = dsEM_EMP.Tables("EM_Ejercicios").Rows.Count - 1
            Dim rEMP_EM As DataRow = dsEM_EMP.Tables("EM_Ejercicios").Rows(lCounAchivos)
        End If

        adapterEM_EMP.Dispose()
        dsEM_EMP.Dispose()
        adapterEM_EMP = Nothing
        dsEM_EMP = Nothing

        Exit Function
L0:
        If Err.Number <> 0 Then sErrorDesc &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sErrorDesc, MsgBoxStyle.Information, "Datos de la Empresa")
        Return True
    End Function

    ''' <summary>
    ''' Restores a company from a chosen backup controller file. If the backup belongs to the open
    ''' company or a registered one, the current files are moved to a timestamped Resp folder and
    ''' replaced; an unregistered backup becomes a new company instead. Either way the company is
    ''' reopened through pfrSEM_Abrir. Returns True on failure or cancel.
    ''' </summary>
    Public Function pfrSEM_Recuepra(sVerificacion As String, tipoUsuario As Long) As Boolean
        On Error GoTo L1
        Dim sMsg As String = "Error al seleccionar el archivo a recuperar"
        Dim sArchResp As String = ""
        Dim sArchRespOrg As String = ""

        ' A company counts as open only when both AP_DBg_EMA and AP_DBu_EMA are set. It must then
        ' still exist on disk, and no form other than one may be open.
        If AP_DBg_EMA <> "" And AP_DBu_EMA <> "" Then
            sArchResp = AP_DBus_EMA
            sArchRespOrg = AP_DBus_EMA
            If Not My.Computer.FileSystem.FileExists(sArchResp) Then
                MsgBox("El archivo de la empresa no existe" & vbCrLf &
                        "Archivo: " & sArchResp, vbCritical, "Recupera respaldo de la empresa")
                Return True
            End If
            If Application.OpenForms.Count > 1 Then
                sMsg = "Para poder recuperar el respaldo de la empresa es necesario que todos las pantallas se encuentren cerradas"
                GoTo L1
            End If
        Else
            AP_DBg_EMA = ""
            AP_DBu_EMA = ""
        End If

        If AP_EsEducacion Then
            Dim sEduUsuario As String = ""
            Dim sUsuario As String = ""
            Dim lTipoUsuario As Long = pfrUS_TipoUsuario(IdUsuarioAct, sUsuario, sEduUsuario)
            ' In education mode, the caller's verification key and user type must match the
            ' current user's.
            If sVerificacion <> sEduUsuario Or Not tipoUsuario = lTipoUsuario Then
                sMsg = "Los datos del alumno no concuerdan"
                GoTo L1
            End If
        End If

        Dim diagOpen As New OpenFileDialog
        Dim sDir As String = ""
        With diagOpen
            .Title = "ZenroRel"
            .DefaultExt = "md*"
            .Filter = "Archivos de respaldos|CEse*.md*"
            .FileName = ""
            .CheckFileExists = True
            .CheckPathExists = True
            pfaUbic("Ubic_Resp", sDir, False)
            .InitialDirectory = sDir
            If Not .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Return True
            End If
        End With

        Dim sArchRecuepra As String = diagOpen.FileName

        If Not My.Computer.FileSystem.FileExists(sArchRecuepra) Then
            MsgBox("El archivo del respaldo no existe" & vbCrLf &
                   "Archivo: " & sArchRecuepra, vbCritical, "Recupera respaldo de la empresa")
            Return True
        End If

        sDir = pfwPath_Dir(sArchRecuepra)
        ' Remembers the chosen directory under "Ubic_Resp" for the next dialog.
        pfaUbic("Ubic_Resp", sDir, True)

        Dim cnnEmpRec As New OleDb.OleDbConnection
        Dim sSql As String = "Provider=Microsoft.Jet.OLEDB.4.0;"
        sSql = sSql & "Data Source=" & sArchRecuepra & ";"
        sSql = sSql & "Persist Security Info=False;"
        sSql = sSql & "Jet OLEDB:System database=System.MDW;"
        sSql = sSql & "Jet OLEDB:Database Password=<SEM_DB_PASSWORD>"
        cnnEmpRec.ConnectionString = sSql
        cnnEmpRec.Open()

        sMsg = "Error al verificar datos de la empresa"
        sSql = "SELECT * FROM Empresa"
        Dim adapterSEM_EM As New OleDb.OleDbDataAdapter(sSql, cnnEmpRec)
        adapterSEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsSEM_EM As New DataSet
        adapterSEM_EM.Fill(dsSEM_EM, "Empresa")

        sSql = "SELECT * FROM DatosGenerales"
        Dim adapterGenerales As New OleDb.OleDbDataAdapter(sSql, cnnEmpRec)
        adapterGenerales.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsGenerales As New DataSet
        adapterGenerales.Fill(dsGenerales, "DatosGenerales")

        If dsSEM_EM.Tables("Empresa").Rows.Count < 1 Or dsGenerales.Tables("DatosGenerales").Rows.Count < 1 Then
            sMsg = "No se puede localizar los datos de empresa seleccionada"
            adapterGenerales.Dispose()
            adapterSEM_EM.Dispose()
            cnnEmpRec.Close()
            GoTo L1
        End If

        Dim RGenerales As DataRow = dsGenerales.Tables("DatosGenerales").Rows.Find(1)
        Dim sGUID_EMS As String = RGenerales("GUID_EMS").ToString

        If RGenerales("Version") <> 1 Then
            sMsg = "La base de datos de la Empresa no pertenece a la versión actual de ZenroRel, Favor de Verificar..."
            adapterGenerales.Dispose()
            adapterSEM_EM.Dispose()
            cnnEmpRec.Close()
            GoTo L1
        End If
        If RGenerales("Actualiza") > 1.1 Then
            sMsg = "La base de datos de la Empresa tiene una actualización mayor que la existente en esta versión, deberá bajar una nueva actualización del programa ZenroRel para poder abrir este archivo"
            adapterGenerales.Dispose()
            adapterSEM_EM.Dispose()
            cnnEmpRec.Close()
            GoTo L1
        End If

        dsGenerales.Dispose()
        dsGenerales = Nothing

        Dim sPath As String = ""
        Dim sPathEmp As String = IO.Path.Combine(AP_DB_Ubicacion, "Empresas\")
        ' sOtrosArch starts with the backup's controller name. pfrSEM_Archivos2 appends the
        ' backup's year and CFDI names and returns the original folder in sPath; these are the
        ' files later copied from sDir.
        Dim sOtrosArch() As String = {pfwPath_Archivo(sArchRecuepra, True)}
        pfrSEM_Archivos2(sOtrosArch, cnnEmpRec, -1, "", sPath)

        Dim sArchivos() As String = {}

        Dim boImportarRespaldo As Boolean = False
        Dim rEMS_EMP1 As DataRow = dsSEM_EM.Tables("Empresa").Rows.Find(1)
        ' Students (type above 100) may only restore a company whose ValidarEducacion matches
        ' their own key.
        If AP_EsEducacion And tipoUsuario > 100 Then
            If sVerificacion <> rEMS_EMP1("ValidarEducacion") Then
                sMsg = "La empresa a importar no pertenece al alumno"
                GoTo L1
            End If
        End If

        Dim dFechaRespaldo As Date = RGenerales("FechaResplado")
        Dim sNombreEmp As String = rEMS_EMP1("NombreEmp")
        Dim sRFC As String = rEMS_EMP1("RFC")
        Dim lREjer As Long = rEMS_EMP1("EjercicioAct")
        Dim sArchRespEMA As String = ""

        ' With no company open, the backup's GUID is looked up in the list. cnnSEM is pointed at
        ' the backup file, so pfrSEM_Archivos below reads the backup's own EM_Ejercicios.
        If AP_DBg_EMA = "" Then
            Dim dsEMS As DataSet = pfrEMS_DataSet(True, tipoUsuario, 0, 0)
            If dsEMS Is Nothing Then
                Return True
            End If
            Dim rEmpresas() As DataRow = dsEMS.Tables("Empresas").Select("GUID_EMS = '" & RGenerales("GUID_EMS") & "'")
            pfrSEM_SoloAbrir(sArchRecuepra)
            If Not (rEmpresas Is Nothing) AndAlso rEmpresas.Length > 0 Then
                ' A registered company is restored into its registered folder and file name.
                sPathEmp = IO.Path.Combine(AP_DB_Ubicacion, "Empresas\", rEmpresas(0)("Carpeta"))
                AP_DBu_EMA = IO.Path.Combine(sPathEmp, rEmpresas(0)("ArchEmp"))
            Else
                If AP_EsEducacion And tipoUsuario > 100 Then

                    ' A student's unregistered backup is refused when the companies already tied
                    ' to that subject exceed the allowed maximum.
                    Dim iReg As Long = pfrUS_MateriaMaxPorAlumno(rEMS_EMP1("IdMateria"), rEMS_EMP1("ValidarMateria"))
                    rEmpresas = dsEMS.Tables("Empresas").Select("ValidarMateria = '" & rEMS_EMP1("ValidarMateria") & "'")
                    If Not (rEmpresas Is Nothing) Then
                        If rEmpresas.Length > iReg Then
                            sMsg = "Ha llegado al número máximo de empresas que puede tener para esta materia"
                            GoTo L1
                        End If
                    End If

                End If

                sSql = "SELECT * FROM EM_Ejercicios"
                adapterGenerales.Dispose()
                adapterGenerales = New OleDb.OleDbDataAdapter(sSql, cnnEmpRec)
                adapterGenerales.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dsGenerales = New DataSet
                adapterGenerales.Fill(dsGenerales, "EM_Ejercicios")

                Dim rEM_Ejer(0) As DataRow
                ' An unregistered backup is placed in a folder named after its first year's
                ' Ubicacion, and the restore switches to import mode.
                rEM_Ejer(0) = dsGenerales.Tables("EM_Ejercicios").Rows(0)
                Dim sCarpetaResp As String = pfwPath_Carpeta(rEM_Ejer(0)("Ubicacion"))
                sPathEmp = IO.Path.Combine(AP_DB_Ubicacion, "Empresas\", sCarpetaResp)
                AP_DBu_EMA = IO.Path.Combine(sPathEmp, pfwPath_Archivo(sArchRecuepra, True))
                boImportarRespaldo = True
            End If

            AP_DBus_EMA = AP_DBu_EMA
            sArchResp = AP_DBu_EMA
            sArchRespOrg = AP_DBus_EMA
            dsEMS.Dispose()
            dsEMS = Nothing
            ReDim sArchivos(0)
            sArchivos(0) = pfwPath_Archivo(sArchResp, True)
            pfrSEM_Archivos(sArchivos, Not boImportarRespaldo, lREjer, sArchRespEMA)
        Else
            ' With a company open, the backup must carry the same GUID. The current files then
            ' come from cnnSEM, which also receives a fresh FechaResplado stamp.
            If RGenerales("GUID_EMS") <> AP_DBg_EMA Then
                sMsg = "El respaldo no corresponde con la empresa actual, respaldo de la empresa: " & rEMS_EMP1("NombreEmp")
                adapterGenerales.Dispose()
                adapterSEM_EM.Dispose()
                cnnEmpRec.Close()
                GoTo L1
            End If
            sPathEmp = pfwPath_Dir(sArchResp)
            ReDim sArchivos(0)
            sArchivos(0) = pfwPath_Archivo(sArchRecuepra, True)
            pfrSEM_Archivos(sArchivos, True, lREjer, sArchRespEMA)
        End If

        Dim sMsg_Final As String
        If boImportarRespaldo Then
            sMsg_Final = "¿ Desea crear una nueva empresa desde el respaldo de la empresa: '" & sNombreEmp & "' este respaldo es de la fehca: " & pffFecha(dFechaRespaldo, "FSLHC", True) & "?"
        Else
            sMsg_Final = "¿ Desea recuperar el respaldo de la empresa: '" & sNombreEmp & "' este respaldo es de la fehca: " & pffFecha(dFechaRespaldo, "FSLHC", True) & "?"
        End If

        adapterGenerales.Dispose()
        adapterSEM_EM.Dispose()
        dsSEM_EM.Dispose()
        cnnEmpRec.Close()
        dsSEM_EM = Nothing
        adapterGenerales = Nothing
        adapterSEM_EM = Nothing
        cnnEmpRec = Nothing

        If MsgBox(sMsg_Final, vbInformation Or vbYesNo, "Recupera respaldo") = vbNo Then
            Return True
        End If

        ' Everything at year level is closed before files are replaced; a True result aborts the
        ' restore.
        If pfrEMA_Cerrar_Total() Then Return True

        sMsg = "Error al generar el respaldo de la empresa actual"
        ' Each restore gets its own folder, "Respaldos\Sistema\Resp\<folder>_<timestamp>", holding
        ' the files it displaces.
        Dim sPahResp As String = IO.Path.Combine(pfwPath_DirFuente(AP_Ubicacion), "Respaldos\Sistema\Resp\",
                                                  pfwPath_Carpeta(sArchResp) & "_" & pffFecha(Now, "FLA", True))
        pfwPath_DirVerif(sPahResp)
        pfwPath_DirVerif(sPathEmp)
        Dim lCounBack As Integer = 0
        Dim lCounRes As Integer = 0

        ' When replacing, the current files are first copied aside and then deleted, so nothing is
        ' lost if copying back fails. In import mode nothing is deleted.
        If boImportarRespaldo = False Then
            For i As Integer = sArchivos.Length - 1 To 0 Step -1
                Dim sPahFin As String = IO.Path.Combine(sPahResp, sArchivos(i))
                Dim sPahOrg As String = IO.Path.Combine(sPathEmp, sArchivos(i))
                If IO.File.Exists(sPahOrg) Then IO.File.Copy(sPahOrg, sPahFin)
                lCounBack += 1
            Next

            For i As Integer = sArchivos.Length - 1 To 0 Step -1
                Dim sPahFin As String = IO.Path.Combine(sPathEmp, sArchivos(i))
                If IO.File.Exists(sPahFin) Then IO.File.Delete(sPahFin)
            Next
        End If

        ' Each backup file is copied into the company folder; a same-named file already there is
        ' moved to the Resp folder first. Both counts are reported to the user.
        For i As Integer = 0 To sOtrosArch.Length - 1
            Dim sPahFin As String = IO.Path.Combine(sPathEmp, sOtrosArch(i))
            Dim sPahOrg As String = IO.Path.Combine(sDir, sOtrosArch(i))
            If IO.File.Exists(sPahFin) Then
                Dim sPahBck = IO.Path.Combine(sPahResp, sOtrosArch(i))
                IO.File.Move(sPahFin, sPahBck)
                lCounBack += 1
            End If

            IO.File.Copy(sPahOrg, sPahFin)
            lCounRes += 1
        Next

        sMsg_Final = "Respaldo " & If(boImportarRespaldo, "creado", "cargado") & " con éxito de la empresa """ & sNombreEmp & """"
        If lCounBack > 0 Then sMsg_Final &= vbCrLf & "Se respaldaron " & lCounBack & " archivos"
        If lCounRes > 0 Then sMsg_Final &= vbCrLf & "Se recuperaron " & lCounRes & " archivos"
        sMsg = sMsg_Final

        MsgBox(sMsg_Final, vbInformation, "Recupera respaldo")


        ' Reopens the restored file, using boImportarRespaldo for both boNueva and boImportar, so
        ' an unregistered backup gets registered. sPath is passed as sCarpetaOrg so the year file
        ' names are rewritten to the new folder.
        Call pfrSEM_Abrir(sArchResp, sNombreEmp, sRFC, lREjer, pfwPath_Carpeta(sArchResp), boImportarRespaldo, boImportarRespaldo, False, sArchRespEMA, "", sPath, False, 0, 0, 0)

        Return False

        Exit Function
L1:
        If Err.Number <> 0 Then sMsg &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information, "Recupera respaldo de la empresa")
        GoTo L3
        Resume
L3:
        Return True
    End Function

    ''' <summary>
    ''' Deletes year lEjercicio: removes its row, makes the highest remaining year current in both
    ''' the controller and the list, releases cnnSEM and cnnEMA, then copies the year file to
    ''' "Respaldos\Sistema2" before deleting it. Returns True on failure. Because cnnSEM is closed
    ''' and cleared, the caller must reopen the company afterwards.
    ''' </summary>
    Public Function pfrEMS_Ejercicios_Eliminar(lEjercicio As Long, sGUID As String, sArchivoEjercioElim As String) As Boolean
        Dim sSql As String = "SELECT * FROM EM_Ejercicios ORDER BY IdEjercicio DESC"
        Dim adapterEM_EM As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds1 As New DataSet
        adapterEM_EM.Fill(ds1, "EM_Ejercicios")

        If ds1.Tables("EM_Ejercicios").Rows.Count = 0 Then
            MsgBox("No existe ningún otro ejercicio para la empresa actual, por lo cual no es posible eliminar el ejercicio seleccionado", vbCritical, "Eliminación de Ejercicios")
            Return True
        End If

        Dim RCFDI As DataRow = ds1.Tables("EM_Ejercicios").Rows.Find(lEjercicio)

        If RCFDI Is Nothing Then
            MsgBox("No se puede localizar el ejercicio seleccionado", vbCritical, "Eliminación de Ejercicios")
            Return True
        End If

        Dim lNewEjer As Long
        Dim Comd As New OleDb.OleDbCommandBuilder(adapterEM_EM)
        Try
            RCFDI.Delete()
            adapterEM_EM.Update(ds1, "EM_Ejercicios")
            ds1.AcceptChanges()
        Catch ex As Exception
            MsgBox("Error al eliminar el ejercicio " & lEjercicio, vbCritical, "Eliminación de Ejercicios")
            Return True
        End Try
        ' After the delete is accepted, the refill merges rows by key in the query's descending
        ' order, so Rows(0) is the highest remaining year. Example: with 2022–2024 and 2024
        ' deleted, 2023 becomes current.
        adapterEM_EM.Fill(ds1, "EM_Ejercicios")
        RCFDI = ds1.Tables("EM_Ejercicios").Rows(0)
        lNewEjer = RCFDI("IdEjercicio")

        adapterEM_EM.Dispose()
        ds1.Dispose()
        adapterEM_EM = Nothing
        ds1 = Nothing

        Dim sArchivoDir As String
        Dim ArchivoOrg As String
        Dim sArchivoFin As String

        sArchivoDir = pfwPath_DirFuente(AP_Ubicacion)
        ArchivoOrg = pfwPath_Archivo(sArchivoEjercioElim, False)

        pfwPath_DirVerif(sArchivoDir)
        sArchivoDir &= "Respaldos\Sistema2\"
        pfwPath_DirVerif(sArchivoDir)
        sArchivoFin = sArchivoDir & ArchivoOrg & "_" & pffFecha(Now, "FSA", True) & ".md_"
        Dim nCount As Long = 0
        ' If a copy with this stamp exists, "_00", "_01" and so on are appended, up to 1000
        ' attempts.
        Do While My.Computer.FileSystem.FileExists(sArchivoFin)
            sArchivoFin = sArchivoDir & ArchivoOrg & "_" & pffFecha(Now, "FSA", True) & "_" & Format(nCount, "00") & ".md_"
            nCount += 1
            If nCount > 1000 Then Exit Do
        Loop

        adapterEM_EM = New OleDb.OleDbDataAdapter("SELECT * FROM Empresa", cnnSEM)
        adapterEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds1 = New DataSet
        adapterEM_EM.Fill(ds1, "Empresa")
        RCFDI = ds1.Tables("Empresa").Rows(0)
        Comd = New OleDb.OleDbCommandBuilder(adapterEM_EM)
        RCFDI.BeginEdit()
        RCFDI("EjercicioAct") = lNewEjer
        RCFDI.EndEdit()
        adapterEM_EM.Update(ds1, "Empresa")
        ds1.AcceptChanges()
        adapterEM_EM.Dispose()
        ds1.Dispose()
        adapterEM_EM = Nothing
        ds1 = Nothing


        Dim cnnEMS As New OleDb.OleDbConnection
        If Not pfrEMS_Abrir(cnnEMS) Then
            ' The list entry is found with a parameterized GUID query, and its counts are reset to
            ' 0 for the new current year.
            adapterEM_EM = New OleDb.OleDbDataAdapter("SELECT * FROM Empresas WHERE (GUID_EMS = ?)", cnnEMS)
            adapterEM_EM.SelectCommand.Parameters.AddWithValue("@GUID_EMS", sGUID)
            adapterEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim ds2 As New DataSet
            adapterEM_EM.Fill(ds2, "Empresas")
            RCFDI = ds2.Tables("Empresas").Rows(0)
            Dim comd2 As New OleDb.OleDbCommandBuilder(adapterEM_EM)
            If Not RCFDI Is Nothing Then
                RCFDI.BeginEdit()
                RCFDI("PeriodoAct") = lNewEjer
                RCFDI("CantCuentas") = 0
                RCFDI("CantPolizas") = 0
                RCFDI.EndEdit()
                adapterEM_EM.Update(ds2, "Empresas")
                ds2.AcceptChanges()
            End If
            adapterEM_EM.Dispose()
            ds2.Dispose()
            adapterEM_EM = Nothing
            ds2 = Nothing
            RCFDI = Nothing
            cnnEMS.Close()
            cnnEMS = Nothing
        End If

        ' Both connections are released before the file operations, with a pause in between, so
        ' the year file is not held open when it is copied and deleted.
        cnnSEM.Close()
        cnnSEM = Nothing

        Try
            cnnEMA.Close()
            cnnEMA.Dispose()
            cnnEMA = Nothing
        Catch ex As Exception
            cnnEMA = Nothing
        End Try
        Threading.Thread.Sleep(2000)

        Try
            My.Computer.FileSystem.CopyFile(sArchivoEjercioElim, sArchivoFin)
        Catch ex As Exception
            MsgBox("Error al respaldar el archivo del ejercicio " & lEjercicio &
                      vbCrLf & ex.Message, vbCritical, "Eliminación de Ejercicios")
            Return True
        End Try

        Try
            My.Computer.FileSystem.DeleteFile(sArchivoEjercioElim)
        Catch ex As Exception
            MsgBox("Error al eliminar el archivo del ejercicio " & lEjercicio &
                      vbCrLf & ex.Message, vbCritical, "Eliminación de Ejercicios")
            Return True
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Returns the number of registered years in the open controller.
    ''' </summary>
    Public Function pfrSEM_Ejercicios() As Integer
        Dim sSql As String = "SELECT * FROM EM_Ejercicios"
        Dim adapterEM_EM As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds1 As New DataSet
        adapterEM_EM.Fill(ds1, "EM_Ejercicios")
        Dim lEjer As Integer = ds1.Tables("EM_Ejercicios").Rows.Count
        adapterEM_EM.Dispose()
        ds1.Dispose()
        adapterEM_EM = Nothing
        ds1 = Nothing
        Return lEjer
    End Function

    ''' <summary>
    ''' Moves every EM_Ejercicios row to sUbicacion and, when sCarpetaOrg is given, replaces the old
    ''' folder name in Archivo and ArchCFDI, ignoring case. Example: "CEeOld_2024.md_" becomes
    ''' "CEe&lt;new folder&gt;_2024.md_". With boCambiarGUID and a non-empty sGUID, each existing
    ''' year file also gets the GUID in its first DatosGenerales row. Errors in that part are
    ''' ignored. Always returns False.
    ''' </summary>
    Public Function pfrSEM_Ejercicios_Actualiza(sUbicacion As String, sCarpetaOrg As String, boCambiarGUID As Boolean, sGUID As String) As Boolean
        Dim sSql As String = "SELECT * FROM EM_Ejercicios"
        Dim adapterEM_EM As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds1 As New DataSet
        adapterEM_EM.Fill(ds1, "EM_Ejercicios")

        Dim sCarpeta As String = pfwPath_Carpeta(sUbicacion)
        For Each rCFDI As DataRow In ds1.Tables("EM_Ejercicios").Rows
            Dim Comd As New OleDb.OleDbCommandBuilder(adapterEM_EM)
            rCFDI.BeginEdit()
            rCFDI("Ubicacion") = sUbicacion
            If sCarpetaOrg <> "" Then
                Dim sUbi As String = Replace(rCFDI("Archivo"), sCarpetaOrg, sCarpeta, 1, -1, CompareMethod.Text)
                rCFDI("Archivo") = sUbi
                sUbi = Replace(rCFDI("ArchCFDI"), sCarpetaOrg, sCarpeta, 1, -1, CompareMethod.Text)
                rCFDI("ArchCFDI") = sUbi
            End If
            rCFDI.EndEdit()
            adapterEM_EM.Update(ds1, "EM_Ejercicios")
            ds1.AcceptChanges()

            If boCambiarGUID Then
                If sGUID <> "" Then
                    ' Only year files that exist on disk are stamped; missing ones are skipped.
                    Dim sPath As String = IO.Path.Combine(rCFDI("Ubicacion"), rCFDI("Archivo"))
                    If IO.File.Exists(sPath) Then
                        Dim cnnEMS As New OleDb.OleDbConnection
                        Try
                            If (GetAttr(sPath) And FileAttribute.ReadOnly) Then SetAttr(sPath, FileAttribute.Normal)

                            cnnEMS = Nothing
                            cnnEMS = New OleDb.OleDbConnection
                            Dim sCon As New Text.StringBuilder
                            sCon.AppendFormat("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};", sPath)
                            sCon.AppendFormat("Persist Security Info=False;Jet OLEDB:System database=System.MDW;Jet OLEDB:Database Password={0}", "<EMA_DB_PASSWORD>")
                            cnnEMS.ConnectionString = sCon.ToString
                            cnnEMS.Open()
                            sCon.Clear()
                            sCon.Append("SELECT * FROM DatosGenerales")
                            Dim adapterGen As New OleDb.OleDbDataAdapter(sCon.ToString, cnnEMS)
                            adapterGen.MissingSchemaAction = MissingSchemaAction.AddWithKey
                            Dim ds2 As New DataSet
                            adapterGen.Fill(ds2, "DatosGenerales")
                            Dim rDG As DataRow = ds2.Tables("DatosGenerales").Rows(0)
                            If Not rDG Is Nothing Then
                                Dim comd2 As New OleDb.OleDbCommandBuilder(adapterGen)
                                rDG.BeginEdit()
                                rDG("GUID_EMS") = sGUID
                                rDG.EndEdit()
                                adapterGen.Update(ds2, "DatosGenerales")
                                ds2.AcceptChanges()
                            End If
                            adapterGen.Dispose()
                            ds2.Dispose()
                            adapterGen = Nothing
                            ds2 = Nothing
                            cnnEMS.Dispose()
                        Catch

                        End Try
                        cnnEMS = Nothing
                    End If
                End If
            End If


        Next

        adapterEM_EM.Dispose()
        ds1.Dispose()
        adapterEM_EM = Nothing
        ds1 = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Returns the full paths of one year's database and CFDI file through the ByRef arguments, or
    ''' "" for both when the year is not registered. Always returns False.
    ''' </summary>
    Public Function pfrSEM_Ejercicio_Archivos(lEjercicio As Long, ByRef sUbicBD As String, ByRef sUbicCFDI As String) As Boolean
        Dim sSql As String = "SELECT * FROM EM_Ejercicios WHERE (IdEjercicio = " & lEjercicio & ")"
        Dim adapterEM_EM As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds1 As New DataSet
        adapterEM_EM.Fill(ds1, "EM_Ejercicios")
        If ds1.Tables("EM_Ejercicios").Rows.Count > 0 Then
            Dim rCFDI As DataRow = ds1.Tables("EM_Ejercicios").Rows(0)
            sUbicBD = IO.Path.Combine(rCFDI("Ubicacion"), rCFDI("Archivo"))
            sUbicCFDI = IO.Path.Combine(rCFDI("Ubicacion"), rCFDI("ArchCFDI"))
        Else
            sUbicBD = ""
            sUbicCFDI = ""
        End If

        adapterEM_EM.Dispose()
        ds1.Dispose()
        adapterEM_EM = Nothing
        ds1 = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Fills three parallel arrays ordered by year with the year number and both full paths. With
    ''' no years, each array is redimensioned to a single default element. Always returns False.
    ''' </summary>
    Public Function pfrSEM_Ejercicios_Archivos(ByRef aEjercicios As Long(), ByRef aUbicBD As String(), ByRef aUbicCFDI As String()) As Boolean
        Dim sSql As String = "SELECT * FROM EM_Ejercicios ORDER BY IdEjercicio"
        Dim adapterEM_EM As New OleDb.OleDbDataAdapter(sSql, cnnSEM)
        adapterEM_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds1 As New DataSet
        adapterEM_EM.Fill(ds1, "EM_Ejercicios")
        If ds1.Tables("EM_Ejercicios").Rows.Count > 0 Then
            Dim lCont As Long = ds1.Tables("EM_Ejercicios").Rows.Count - 1
            ReDim aEjercicios(0 To lCont)
            ReDim aUbicBD(0 To lCont)
            ReDim aUbicCFDI(0 To lCont)
            lCont = 0
            For Each rCFDI As DataRow In ds1.Tables("EM_Ejercicios").Rows
                aEjercicios(lCont) = rCFDI("IdEjercicio")
                aUbicBD(lCont) = IO.Path.Combine(rCFDI("Ubicacion"), rCFDI("Archivo"))
                aUbicCFDI(lCont) = IO.Path.Combine(rCFDI("Ubicacion"), rCFDI("ArchCFDI"))
                lCont += 1
            Next
        Else
            ReDim aEjercicios(0 To 0)
            ReDim aUbicBD(0 To 0)
            ReDim aUbicCFDI(0 To 0)
        End If

        adapterEM_EM.Dispose()
        ds1.Dispose()
        adapterEM_EM = Nothing
        ds1 = Nothing
        Return False
    End Function


End Module

' Opens a company's Jet database, checks that the current user may use it and that its schema
' level fits this program, upgrades it if needed, and loads company settings into shared state in
' modDef and on frmAP_Menu. The function uses an inverted result: it returns False only when the
' company ended up open and ready. It returns True on every error or refusal, after showing a
' message built from sMsg at the Falla label. On success the module-level connection cnnEMA is
' left open for later calls; on the failure paths that reach Falla it is closed first.
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.Cryptography

Partial Module modEMA
    ''' <summary>
    ''' Shared connection to the open company database. It is replaced on every open and stays open
    ''' after a successful open so other routines can use it.
    ''' </summary>
    Public cnnEMA As New OleDb.OleDbConnection
    ''' <summary>
    ''' Catalog grouping-code level. It is 1 when the config value is missing or not numeric, and
    ''' raised to 3 or 4 from the Catalogo_SAT versions.
    ''' </summary>
    Public iVerCodAgrup As Integer

    ''' <summary>
    ''' Returns True on failure and False on success. sNomEmpresa receives the company name. When
    ''' actualizacionForzada is set, the upgrade runs even if the stored level is already current.
    ''' </summary>
    Function pfrEMA_Abrir(sArchivo As String, ByRef sNomEmpresa As String, actualizacionForzada As Boolean) As Boolean
        On Error GoTo Falla
        Dim sSQL As String, sMsg As String, oDR As DataRow, lCampo As Integer
        Dim oDTGenerales As DataSet, oADGenerales As OleDb.OleDbDataAdapter, oDRGenerales As DataRow
        Dim sGUID As String
        Dim lCBLong As Long, sCBEstado As String

        ' sMsg is reassigned before each phase, so the Falla handler reports the phase that was
        ' running when a check failed or a runtime error jumped there.
        sMsg = "Error al abrir la base de datos de la empresa seleccionada"

        frmAP_Menu.ts1.Text = "Abriendo la Empresa: " & pfwPath_Archivo(sArchivo, True)
        frmAP_Menu.ts2.Text = "Ubicación : " & sArchivo

        Dim sInfoUser As String = ""
        Dim vacio As String = ""

        Dim lProfile As Long = modDef.IdUsuarioAct
        Dim lVerProfile As Long = pfrUS_TipoUsuario(lProfile, vacio, sInfoUser)

        ' In education mode, profiles at level 10 or lower are refused before the file is touched.
        If modDef.AP_EsEducacion And lVerProfile <= 10 Then
            sMsg = "El usuario no tiene acceso a la empresa actual"
            GoTo Falla
        End If

        If Not My.Computer.FileSystem.FileExists(sArchivo) Then
            sMsg = "No se puede localizar el archivo de la empresa en la ubicación: " & sArchivo
            GoTo Falla
        End If

        ' Clearing the read-only attribute lets Jet open the file for writing, which the later
        ' upgrade and config saves need.
        If (GetAttr(sArchivo) And FileAttribute.ReadOnly) <> 0 Then
            SetAttr(sArchivo, FileAttribute.Normal)
        End If

        cnnEMA = Nothing
        cnnEMA = New OleDb.OleDbConnection
        Dim sConn As String

        ' Jet 4.0 provider with a workgroup file and a database password; the connection is opened
        ' read-write.
        sConn = "Provider=Microsoft.Jet.OLEDB.4.0;"
        sConn = sConn & "Data Source=" & sArchivo & ";"
        sConn = sConn & "Persist Security Info=False;"
        sConn = sConn & "Jet OLEDB:System database=System.MDW;"
        sConn = sConn & "Jet OLEDB:Database Password=<DATABASE_PASSWORD>"

        cnnEMA.ConnectionString = sConn
        cnnEMA.Open()

        sMsg = "Error al actualizar los datos de la selección de empresas"

        sSQL = "SELECT * FROM Empresa"
        Dim oADEmp As New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        ' AddWithKey loads the primary key, which the Rows.Find(1) lookups below require.
        oADEmp.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim oTBEmp As New DataSet
        oADEmp.Fill(oTBEmp, "Empresa")

        sSQL = "SELECT * FROM DatosGenerales"
        oADGenerales = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        oADGenerales.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDTGenerales = New DataSet
        oADGenerales.Fill(oDTGenerales, "DatosGenerales")

        If oTBEmp.Tables("Empresa").Rows.Count < 1 Or oDTGenerales.Tables("DatosGenerales").Rows.Count < 1 Then
            sMsg = "No se puede localizar los datos de empresa seleccionada"
            oADGenerales.Dispose()
            oADEmp.Dispose()
            cnnEMA.Dispose()
            cnnEMA.Close()
            GoTo Falla
        End If

        ' The settings row is the one whose key is 1. Its GUID_EMS identifies the company for the
        ' education access check and is stored in AP_DBg_EMA on success.
        oDRGenerales = oDTGenerales.Tables("DatosGenerales").Rows.Find(1)
        sGUID = oDRGenerales("GUID_EMS").ToString
        If modDef.AP_EsEducacion AndAlso Not pfrEMS_Acceso(sGUID, modDef.IdUsuarioAct, lVerProfile) Then
            sMsg = "El usuario no tiene acceso a la empresa actual"
            cnnEMA.Close()
            GoTo Falla
        End If

        ' Profiles above level 100 must also match the company's ValidarEducacion text exactly. A
        ' null or empty value always refuses access.
        If modDef.AP_EsEducacion And lVerProfile > 100 Then

            Dim sValidarEducacion As String
            Dim oDRValidar As DataRow

            sValidarEducacion = ""
            oDRValidar = oTBEmp.Tables("Empresa").Rows.Find(1)

            If Not IsDBNull(oDRValidar("ValidarEducacion")) Then sValidarEducacion = oDRValidar("ValidarEducacion")

            If sInfoUser <> sValidarEducacion Or String.IsNullOrEmpty(sValidarEducacion) Then
                sMsg = "El usuario no tiene acceso a la empresa actual"
                cnnEMA.Close()
                GoTo Falla
            End If

        End If

        ' Only schema version 1.0 is accepted. An Actualiza level above 1.82 means the file was
        ' upgraded by a newer program and is refused.
        If oDRGenerales("Version") <> 1.0 Then
            sMsg = "La base de datos de la Empresa no pertenece a la versión actual de ZenroRel, Favor de Verificar..."
            oADGenerales.Dispose()
            oADEmp.Dispose()
            cnnEMA.Close()
            GoTo Falla
        End If

        If oDRGenerales("Actualiza") > 1.82 Then
            sMsg = "La base de datos de la Empresa tiene una actualización mayor que la existente en esta versión, deberá bajar una nueva actualización del programa ZenroRel para poder abrir este archivo"
            oADGenerales.Dispose()
            oADEmp.Dispose()
            cnnEMA.Close()
            GoTo Falla
        End If

        sMsg = "Error al abrir los datos de la selección de empresas"
        Dim oCnSel As New OleDb.OleDbConnection

        ' A True result from pfrEMS_Abrir is treated as failure and ends the open without a
        ' message.
        If pfrEMS_Abrir(oCnSel) Then
            oADGenerales.Dispose()
            oADEmp.Dispose()
            cnnEMA.Close()
            Return True
        End If

        frmAP_Menu.ts1.Text = "Abriendo la Empresa: " & pfwPath_Archivo(sArchivo, True)
        frmAP_Menu.ts2.Text = "Actualizando datos de la selección de empresas"

        oDR = oTBEmp.Tables("Empresa").Rows.Find(1)
        lCampo = #12/12/2024#.Year
        sNomEmpresa = oDR("NombreEmp").ToString
        lCampo = oDR("EjercicioAct")
        modDef.AP_Cierre_Ejercicio = oDR("Cierre_Ejercicio")
        modDef.AP_TimbradoContabilidad = oDR("TimbradoContabilidad")
        modDef.AP_OpenSSL = oDR("ManejoOpenSSL")
        ' Direct certificate handling is on for any config value other than "No".
        modDef.AP_CertDirecto = pfrEM_Config("CertDirect") <> "No"
        modDef.AP_TimbradoClieCerSaltoLinea = oDR("TimbradoClieCerSaltoLinea")
        modDef.AP_CC_Config = oDR("CC_Config")
        ' Defaults apply first and are overridden only by non-null columns. For example, a
        ' CC_TipoCar of "AL" turns off numeric codes.
        modDef.AP_CCF_Numerico = True
        modDef.AP_CCF_ManejoBloques = "XX"
        modDef.AP_CCF_Txt = "0"
        If Not IsDBNull(oDR("CC_TipoCar")) Then modDef.AP_CCF_Numerico = oDR("CC_TipoCar") <> "AL"
        If Not IsDBNull(oDR("CC_ManejoBloq")) Then modDef.AP_CCF_ManejoBloques = oDR("CC_ManejoBloq")
        If Not IsDBNull(oDR("CC_Formato")) Then modDef.AP_CCF_Txt = oDR("CC_Formato")
        pfrEMA_CC_Formato()
        oCnSel.Close()

        lCBLong = 0
        Dim dFechaIni As Date = Now
        frmAP_Menu.ts2.Text = "Esperando tomar el control de la base de datos de la empresa"
        ' EnEvento = "Act" means another session is upgrading the file. The loop polls every
        ' second, re-reading DatosGenerales each time, until the flag clears.
        Do While oDRGenerales!EnEvento = "Act"
            oADGenerales.Dispose()
            oDTGenerales.Dispose()
            oDRGenerales = Nothing

            frmAP_Menu.ts2.Text = "Esperando tomar el control de la base de datos de la empresa (" & lCBLong & ")"

            Application.DoEvents()
            Threading.Thread.Sleep(1000)
            lCBLong = lCBLong + 1

            ' DateDiff with "s" counts elapsed seconds since the wait started, so the prompt
            ' appears after about one minute.
            If lCBLong > 60 Or DateDiff("s", dFechaIni, Now) >= 60 Then
                If MsgBox("¿ Desea tomar el control de la base de datos de la empresa para actualizarla ?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Actualización de la empresa") = MsgBoxResult.Yes Then
                    ' Setting 61 forces the exit test below to leave the loop after one more read,
                    ' so this session takes over despite the flag.
                    lCBLong = 61

                Else
                    sMsg = "No ha sido posible actualizar el archivo de la Empresa"
                    cnnEMA.Close()
                    GoTo Falla
                End If

            End If

            sSQL = "SELECT * FROM DatosGenerales"

            oADGenerales = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
            oADGenerales.MissingSchemaAction = MissingSchemaAction.AddWithKey
            oDTGenerales = New DataSet
            oADGenerales.Fill(oDTGenerales, "DatosGenerales")

            oDRGenerales = oDTGenerales.Tables("DatosGenerales").Rows.Find(1)

            If lCBLong > 60 Then Exit Do
        Loop

        ' A forced update passes 0 rather than the stored level to pfrEMA_Actualiza. The
        ' CommandBuilder supplies the UPDATE command that writes the "Act" flag, which makes other
        ' sessions wait in the loop above.
        If oDRGenerales("Actualiza") < 1.82 Or actualizacionForzada Then

            Dim dVer As Double = If(actualizacionForzada, 0, oDRGenerales("Actualiza"))
            Dim cmdBuildADGE As New OleDb.OleDbCommandBuilder(oADGenerales)
            oDRGenerales("EnEvento") = "Act" : oADGenerales.Update(oDTGenerales, "DatosGenerales") : oDTGenerales.AcceptChanges()

            oADGenerales.Dispose()
            oDTGenerales.Dispose()
            oDRGenerales = Nothing
            If pfrEMA_Actualiza(dVer) Then
                cnnEMA.Close()
                Return True
            End If

            ' DatosGenerales is re-read after the upgrade so the check below sees the level it
            ' left behind.
            sSQL = "SELECT * FROM DatosGenerales"
            oADGenerales = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
            oADGenerales.MissingSchemaAction = MissingSchemaAction.AddWithKey
            oDTGenerales = New DataSet
            oADGenerales.Fill(oDTGenerales, "DatosGenerales")

            oDRGenerales = oDTGenerales.Tables("DatosGenerales").Rows.Find(1)

        End If

        If oDRGenerales("Actualiza") < 1.82 Then
            sMsg = "NO HA SIDO POSIBLE ACTAULIZAR LA BASE DE DATOS DE LA EMPRESA"
            cnnEMA.Close()
            GoTo Falla
        End If

        If pfrEMA_Verifica() Then
            sMsg = "NO HA SIDO POSIBLE VERIFICAR LA BASE DE DATOS DE LA EMPRESA"
            cnnEMA.Close()
            GoTo Falla
        End If

        frmAP_Menu.txEmpresa.Text = sNomEmpresa
        ' Selects the current fiscal year in the combo. If EjercicioAct is 2023 and no item reads
        ' "2023", the first item is selected.
        lCBLong = frmAP_Menu.cbEjercicio.FindStringExact(lCampo.ToString)
        If lCBLong < 0 Then lCBLong = 0
        frmAP_Menu.cbEjercicio.SelectedIndex = lCBLong
        AP_Ejercicio_PerTipo = oDR!TipoPeriodo
        AP_Ejercicio_Periodo = oDR!Periodo
        ' AP_MesRecalculo is reset to 0, so the -1 test below reacts only to what pfrEM_Periodo or
        ' pfrPol_VerifSaldos set.
        AP_MesRecalculo = 0
        pfrEM_Periodo()
        pfrPol_VerifSaldos(False)
        oADGenerales.Dispose()
        oDTGenerales.Dispose()
        oADGenerales = Nothing
        oDTGenerales = Nothing
        oDRGenerales = Nothing
        oADEmp.Dispose()
        oTBEmp.Dispose()
        oADEmp = Nothing
        oTBEmp = Nothing
        oDR = Nothing

        If AP_MesRecalculo = -1 Then pfrCC_Afectables(True, "-")

        ' The company GUID and path are published only after every check and the upgrade have
        ' passed.
        modDef.AP_DBg_EMA = sGUID
        modDef.AP_DBu_EMA = sArchivo

        sCBEstado = pfrEM_Config("VerCodAgrp")
        If sCBEstado = "" OrElse Not IsNumeric(sCBEstado) Then
            iVerCodAgrup = 1
        Else
            iVerCodAgrup = CLng(sCBEstado)
        End If

        ' The query sorts by Version in ascending order, so row 0 holds the lowest catalog
        ' version. For example, a stored level of 2 with a lowest version of 1.25 becomes 3 and is
        ' saved. Once level 4 is saved, later opens skip this query.
        If iVerCodAgrup < 4 Then
            sSQL = "SELECT TOP 10 * FROM Catalogo_SAT ORDER BY Version, CodAgrup"
            oADEmp = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
            oADEmp.MissingSchemaAction = MissingSchemaAction.AddWithKey
            oTBEmp = New DataSet
            oADEmp.Fill(oTBEmp, "Catalogo_SAT")

            If oTBEmp.Tables("Catalogo_SAT").Rows.Count > 0 Then
                oDR = oTBEmp.Tables("Catalogo_SAT").Rows(0)

                If oDR("Version") >= 1.3 Then
                    pfrEM_Config_Guardar("VerCodAgrp", "4")
                    iVerCodAgrup = 4

                ElseIf oDR("Version") >= 1.2 Then
                    pfrEM_Config_Guardar("VerCodAgrp", "3")
                    iVerCodAgrup = 3

                End If
            End If

            oADEmp.Dispose()
            oTBEmp.Dispose()
            oADEmp = Nothing
            oTBEmp = Nothing
            oDR = Nothing
        End If

        sCBEstado = pfrEM_Config("EM_CP_IVAP")
        ' An old "SIVA" setting is rewritten as "DSIV" in both keys.
        If sCBEstado = "SIVA" Then
            pfrEM_Config_Guardar("EM_Imp_DIA", "DSIV")
            pfrEM_Config_Guardar("EM_CP_IVAP", "DSIV")
        End If

        ' ISR determination level defaults to 3 and is clamped to the range 2–4. For example, "7"
        ' becomes 4 and "1" becomes 2.
        sCBEstado = pfrEM_Config("CC_Niv_ISR")
        If sCBEstado = "" OrElse Not IsNumeric(sCBEstado) Then sCBEstado = "3"

        AP_CC_NivelDetermanaISR = Convert.ToInt16(sCBEstado)

        If AP_CC_NivelDetermanaISR < 2 Then
            AP_CC_NivelDetermanaISR = 2
        ElseIf AP_CC_NivelDetermanaISR > 4 Then
            AP_CC_NivelDetermanaISR = 4
        End If

        sCBEstado = pfrEM_Config("CFDI_Imp")
        ' An empty or "-" CFDI_Imp value means XML files from other fiscal years have not been
        ' imported yet, so they are imported here.
        If sCBEstado = "" Or sCBEstado = "-" Then
            frmAP_Menu.ts2.Text = "Cargando CFDI de otros ejercicios"
            pfrCFDI_GuardarXML_ImportarTodos()
        End If

        frmAP_Menu.ts1.Text = ""
        frmAP_Menu.ts2.Text = ""

        ' Starts the SAT download timer with a two-second interval only after the company is fully
        ' loaded.
        frmAP_Menu.timerDescargasSAT.Interval = 2000
        frmAP_Menu.timerDescargasSAT.Enabled = True

        pfaVerifMenus(True, lVerProfile)
        Return False

Falla:
        ' Err.Number is non-zero only when a runtime error, rather than a failed check, jumped to
        ' this label. In that case the error details are appended to the phase message.
        If Err.Number <> 0 Then sMsg = sMsg & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information, "ZenroRel")
        Return True
        Resume
    End Function
End Module

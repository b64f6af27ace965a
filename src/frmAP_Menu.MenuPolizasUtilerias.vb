' Menu handlers on the main MDI form for journal entries, official tax-portal links, user sessions
' and maintenance utilities. Most handlers read shared globals: AP_DBg_EMA (empty when no company
' is open), AP_CC_Config and AP_Cierre_Ejercicio. They either send the user back to company
' selection or open a single instance of a child form. The maintenance handlers follow a fixed
' order: close the open company, work on its files, then reopen it through pfrSEM_Abrir. The
' compaction path also locks the company's DatosGenerales row before it runs the update routines.
Imports System.IO
Imports ACE
Imports ACEcalCore
Imports System.Data.OleDb

Partial Public Class frmAP_Menu
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region " Eventos "
    Private Sub tsmi_Pol_Alta_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_Pol_Alta.Click, tsmi_Pol_Alta1.Click

        ' Each journal-entry handler applies the same guards in the same order. With no company
        ' open, it runs the company consultation handler instead. With the company setup
        ' unfinished, it opens that consultation on its second tab. The forms are default
        ' instances, so checking OpenForms keeps a second copy from opening and brings the
        ' existing one to the front.
        If (AP_DBg_EMA = "") Then tsmi_EM_Cons_Click(sender, e) : Exit Sub
        If AP_CC_Config = False Then                                                                                            '20080124
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e) : frmEM_Consulta.tc1.SelectTab(1) : Exit Sub
        End If
        ' Only the new-entry screen is blocked once the fiscal year is closed. The query, listing
        ' and XML screens below skip this check and stay usable for a closed year.
        If AP_Cierre_Ejercicio = True Then MsgBox("El ejercicio actual se encuentra cerrado y no se pueden elaborar nuevas pólizas", MsgBoxStyle.Critical, Me.Text) : Exit Sub
        If Application.OpenForms.OfType(Of Form)().Contains(frmPol_Alta) Then
            frmPol_Alta.Select()
            Exit Sub
        End If

        frmPol_Alta.MdiParent = Me : frmPol_Alta.Show()

    End Sub
    Private Sub tsmi_Pol_Cierre_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_Pol_Cierre.Click

        If (AP_DBg_EMA = "") Then tsmi_EM_Cons_Click(sender, e) : Exit Sub
        If AP_CC_Config = False Then                                                                                            '20080124
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e) : frmEM_Consulta.tc1.SelectTab(1) : Exit Sub
        End If
        ' A closed year opens the closing screen itself. An open year first refuses while the
        ' entry-capture or entry-query screen is open, and only then opens the screen that starts
        ' the closing.
        If AP_Cierre_Ejercicio = True Then
            If Application.OpenForms.OfType(Of Form)().Contains(frmPol_Cierre) Then
                frmPol_Cierre.Select()
                Exit Sub
            End If
            frmPol_Cierre.MdiParent = Me : frmPol_Cierre.Show()
        Else
            If Application.OpenForms.OfType(Of Form)().Contains(frmPol_Alta) Then
                MsgBox("No se puede crear el cierre de la empresa si la pantalla del Alta de Pólizas", MsgBoxStyle.Critical, Me.Text)
                frmPol_Alta.Select()
                Exit Sub
            End If
            If Application.OpenForms.OfType(Of Form)().Contains(frmPol_Cons) Then
                MsgBox("No se puede crear el cierre de la empresa si la pantalla de la Consulta de Pólizas", MsgBoxStyle.Critical, Me.Text)
                frmPol_Cons.Select()
                Exit Sub
            End If
            If Application.OpenForms.OfType(Of Form)().Contains(frmPol_Cierre_Ini) Then
                frmPol_Cierre_Ini.Select()
                Exit Sub
            End If
            frmPol_Cierre_Ini.MdiParent = Me : frmPol_Cierre_Ini.Show()
        End If
    End Sub
    Private Sub tsmi_Pol_Cons_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_Pol_Cons.Click, tsmi_Pol_Cons1.Click

        If (AP_DBg_EMA = "") Then tsmi_EM_Cons_Click(sender, e) : Exit Sub
        If AP_CC_Config = False Then                                                                                            '20080124
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e) : frmEM_Consulta.tc1.SelectTab(1) : Exit Sub
        End If
        If Application.OpenForms.OfType(Of Form)().Contains(frmPol_Cons) Then
            frmPol_Cons.Select()
            Exit Sub
        End If

        frmPol_Cons.MdiParent = Me : frmPol_Cons.Show()

    End Sub
    Private Sub tsmi_Pol_List_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_Pol_List.Click

        If (AP_DBg_EMA = "") Then tsmi_EM_Cons_Click(sender, e) : Exit Sub
        If AP_CC_Config = False Then                                                                                            '20080124
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e) : frmEM_Consulta.tc1.SelectTab(1) : Exit Sub
        End If

        If Application.OpenForms.OfType(Of Form)().Contains(frmPol_List) Then
            frmPol_List.Select()
            Exit Sub
        End If
        frmPol_List.MdiParent = Me : frmPol_List.Show()

    End Sub
    Private Sub tsmi_Pol_XML_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_Pol_XML.Click, tsmi_Pol_XML2.Click

        If (AP_DBg_EMA = "") Then tsmi_EM_Cons_Click(sender, e) : Exit Sub
        If AP_CC_Config = False Then                                                                                            '20080124
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e) : frmEM_Consulta.tc1.SelectTab(1) : Exit Sub
        End If
        If Application.OpenForms.OfType(Of Form)().Contains(frmPol_XML) Then
            frmPol_XML.Select()
            Exit Sub
        End If

        ' Both menu items bound to this handler share the one default instance of the XML form, so
        ' the two entry points reach the same window.
        frmPol_XML.MdiParent = Me : frmPol_XML.Show()

    End Sub
    ''' <summary>
    ''' pfw_Archivo_Abrir hands a URL to the system's opener, which shows it in the default browser.
    ''' </summary>
    Private Sub tsmi_SAT_ConsCFDI_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_SAT_ConsCFDI.Click, tsmi_SAT_ConsCFDI2.Click

        Dim wsURL As String = "https://portalcfdi.facturaelectronica.sat.gob.mx/"
        pfw_Archivo_Abrir(wsURL)

    End Sub
    ''' <summary>
    ''' Each tax-portal handler is bound to two menu items and passes a fixed address to
    ''' pfw_Archivo_Abrir. Nothing here depends on the open company.
    ''' </summary>
    Private Sub tsmi_SAT_DescargaCSD_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_SAT_DescargaCSD.Click, tsmi_SAT_DescargaCSD2.Click

        Dim wsURL As String = "https://portalsat.plataforma.sat.gob.mx/RecuperacionDeCertificados"
        pfw_Archivo_Abrir(wsURL)

    End Sub
    Private Sub tsmi_SAT_ValidaCFDI_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_SAT_ValidaCFDI.Click, tsmi_SAT_ValidaCFDI2.Click

        Dim wsURL As String = "https://www.consulta.sat.gob.mx/sicofi_web/moduloECFD_plus/ValidadorCFDI/Validador%20cfdi.html"
        pfw_Archivo_Abrir(wsURL)

    End Sub
    Private Sub tsmi_SAT_VerifCFDI_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_SAT_VerifCFDI.Click, tsmi_SAT_VerifCFDI2.Click

        Dim wsURL As String = "https://verificacfdi.facturaelectronica.sat.gob.mx/"
        pfw_Archivo_Abrir(wsURL)

    End Sub
    Private Sub tsmi_US_Act_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_US_Act.Click

        pfrUS_CerrarSesion()
        ' Clearing the current user id before the modal login means only a successful login in
        ' frmUS_Act can set it again. If it is still 0 when the dialog closes, the End statement
        ' terminates the whole application.
        IdUsuarioAct = 0
        frmUS_Act.ShowDialog(Me)
        If IdUsuarioAct = 0 Then End

    End Sub
    Private Sub tsmi_US_Mod_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_US_Mod.Click

        ' The shared gsTexto is set to "ModUS" before the dialog opens. Unlike the new-user path
        ' below, the session is not closed here and IdUsuarioAct is left unchanged.
        gsTexto = "ModUS"
        frmUS_Alta.ShowDialog(Me)

    End Sub
    Private Sub tsmi_US_Alta_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_US_Alta.Click

        pfrUS_CerrarSesion()
        IdUsuarioAct = 0
        frmUS_Alta.ShowDialog(Me)
        ' If creating a user did not leave a user id, the login dialog is offered as a fallback. A
        ' second zero ends the program.
        If IdUsuarioAct = 0 Then
            frmUS_Act.ShowDialog(Me)
            If IdUsuarioAct = 0 Then End
        End If

    End Sub
    Private Sub tsmi_UT_Compactar_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_UT_Compactar.Click

        On Error GoTo L1
        If AP_DBg_EMA = "" Then Exit Sub                                            ' 1 = Empresa abierta

        ' These values are copied into locals before the company is closed. The compaction and the
        ' reopen later use these copies, not the globals.
        Dim wsAP_DBu_EMA As String = AP_DBu_EMA                                     ' 2 = Archivo mdb de la empresa abierta
        Dim wsAP_DBus_EMA As String = AP_DBus_EMA                                   ' 3 = Archivo mdf SQL de la empresa abierta
        Dim wsText As String = "Compactar y reparar la base de datos de la empresa: " & txEmpresa.Text & " (" & AP_Ejercicio & ")"
        Dim wlAP_Ejercicio As Int64 = AP_Ejercicio                                  ' 4 = Fecha del ejercicio en el que se ingresó a la empresa

        'Cerrar la empresa actual
        If pfrEMA_Cerrar_Total() = True Then Exit Sub

        'Compactar el archivo de la empresa actual
        Me.Enabled = False
        ' A True result from the compaction ends the handler, and the form is re-enabled first so
        ' the menu stays usable.
        If pfdDB_Compactar(wsAP_DBu_EMA, "<DB_PASSWORD>", wsText) = True Then Me.Enabled = True : Exit Sub

        'Volver a abrir el archivo que se compactó
        Dim wsAP_DBus_EMAA As String = wsAP_DBus_EMA
        Dim wsConPass As String = ""
        Dim wsAP_Empresa As String = ""
        ' A True result from the reopen is handled by disposing and clearing both connections, so
        ' no half-open connection remains.
        If pfrSEM_Abrir(wsAP_DBus_EMAA, wsConPass, "", wlAP_Ejercicio, wsAP_Empresa, False, False, False, "", "", "", True, 0, 0, 0) = True Then
            If IsNothing(cnnSEM) = False Then cnnSEM.Dispose()
            If IsNothing(cnnEMA) = False Then cnnEMA.Dispose()
            cnnEMA = Nothing : cnnSEM = Nothing
            Me.Enabled = True : Exit Sub
        End If
        Me.Enabled = True

        'Actualizar la versión de la empresa
        If AP_DBg_EMA = "" Then Exit Sub

        'Tomar el control de la empresa si nadie más lo hace
        Dim wsSql As String, wlContador As Int64
        Dim wdtGrales As DateTime
        Dim wdsDatG As DataSet, wdaDatG As OleDbDataAdapter, wdrDatG As DataRow
        Dim wsMsg As String = "Error al actualizar los datos de la selección de empresas"

        wsSql = "SELECT * FROM DatosGenerales"
        wdaDatG = New OleDbDataAdapter(wsSql, cnnEMA)
        ' AddWithKey loads the table's primary key. Rows.Find(1) depends on it to locate the row
        ' whose key is 1, and the command builder later uses it to generate the UPDATE. If no such
        ' row exists, reading its fields raises an error that On Error sends to L1.
        wdaDatG.MissingSchemaAction = MissingSchemaAction.AddWithKey
        wdsDatG = New DataSet() : wdaDatG.Fill(wdsDatG, "DatosGenerales")
        wdrDatG = wdsDatG.Tables("DatosGenerales").Rows.Find(1)

        Dim wsGUIDEMA As String = wdrDatG("GUID_EMS").ToString                      ' 4 = GUID de la empresa (debe de ser único entre todos los usuarios)

        'Validar la versión de la empresa que estamos abriendo
        If wdrDatG("Version") <> 1.0 Then
            wsMsg = "La base de datos de la Empresa no pertenece a la versión actual de ZenroRel, Favor de Verificar..."
            wdaDatG.Dispose() : cnnEMA.Close()
        ElseIf (wdrDatG("Actualiza") > 1.82) Then
            wsMsg = "La base de datos de la Empresa tiene una actualización mayor que la existente en esta versión, deberá bajar una nueva actualización del programa ZenroRel para poder abrir este archivo"
            wdaDatG.Dispose() : cnnEMA.Close()
        Else
            wlContador = 0
            wdtGrales = Now
            ts2.Text = "Esperando tomar el control de la base de datos de la empresa"
            ' An EnEvento value of "Act" means another session holds the row, so this loop
            ' re-reads it about once a second while DoEvents keeps the UI responsive. The counter
            ' climbs 1, 2, 3 and so on. Once it passes 60, or DateDiff reports at least one
            ' minute, the user is asked whether to take control. Yes sets the counter to 61, so
            ' the loop exits after one more read. No jumps to L1.
            Do While (wdrDatG("EnEvento") = "Act")
                wdaDatG.Dispose() : wdsDatG.Dispose() : wdrDatG = Nothing
                ts2.Text = "Esperando tomar el control de la base de datos de la empresa (" & wlContador & ")"
                Application.DoEvents() : Threading.Thread.Sleep(1000)

                wlContador = wlContador + 1
                If ((wlContador > 60) Or (DateDiff("n", wdtGrales, Now) >= 1)) Then
                    If MsgBox("¿ Desea tomar el control de la base de datos de la empresa para actualizarla ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Actualización de la empresa") <> MsgBoxResult.Yes Then
                        wsMsg = "No ha sido posible actualizar el archivo de la Empresa"
                        cnnEMA.Close() : GoTo L1
                    End If
                    wlContador = 61
                End If

                wsSql = "SELECT * FROM DatosGenerales"
                wdaDatG = New OleDbDataAdapter(wsSql, cnnEMA)
                wdaDatG.MissingSchemaAction = MissingSchemaAction.AddWithKey
                wdsDatG = New DataSet() : wdaDatG.Fill(wdsDatG, "DatosGenerales")
                wdrDatG = wdsDatG.Tables("DatosGenerales").Rows.Find(1)

                ' This exit is checked after the re-read, so the row used below is always the
                ' freshest one. A row that another session released ends the loop through the
                ' While condition instead.
                If (wlContador > 60) Then Exit Do
            Loop

            'Tomar el control de la empresa
            Dim wdblActualiza As Double = CDbl(wdrDatG("Actualiza"))
            ' The command builder must exist before Update is called. The adapter has no
            ' UpdateCommand of its own, and writing the changed row needs one.
            Dim wcbEMA As OleDbCommandBuilder = New OleDbCommandBuilder(wdaDatG)
            ' Writing "Act" into EnEvento claims the company, so other sessions running this same
            ' loop will wait. AcceptChanges then marks the row as saved.
            wdrDatG("EnEvento") = "Act" : wdaDatG.Update(wdsDatG, "DatosGenerales") : wdsDatG.AcceptChanges()
            wdaDatG.Dispose() : wdsDatG.Dispose() : wdrDatG = Nothing

            ' A True result from the update routine ends the handler here, before the
            ' configuration and CFDI steps and before pfaVerifMenus refreshes the menus.
            If pfrEMA_Actualiza(0) = True Then Exit Sub

            wsSql = "SELECT * FROM DatosGenerales"
            wdaDatG = New OleDbDataAdapter(wsSql, cnnEMA)
            wdaDatG.MissingSchemaAction = MissingSchemaAction.AddWithKey
            wdsDatG = New DataSet() : wdaDatG.Fill(wdsDatG, "DatosGenerales")
            wdrDatG = wdsDatG.Tables("DatosGenerales").Rows.Find(1)

            'Guardar la configuración en el OpT_Calc del cálculo del isr
            pfrEM_Config_Guardar("OpT_Calc", "-1")

            'Verificar CFDIs asignados
            ts2.Text = "Verificando CFIDs asignados" : pfrCFDI_VerifDatosXML_DatosPoliza("")

            'Importar los XMLs de las pólizas de ejercicios anteriores
            ts2.Text = "Cargando CFDI de otros ejercicios" : pfrCFDI_GuardarXML_ImportarTodos()

            'Actualizar y desbloquear el archivo de la empresa
            ts1.Text = "" : ts2.Text = ""
            ' Reaching this point means every update step ran. The status bar is cleared and the
            ' menus are re-evaluated for the reopened company.
            pfaVerifMenus(True, -1)

            Exit Sub

        End If
' This label is reached in three ways: from a runtime error, from the version checks, or from the
' user declining to take control. The error number and description are added only in the first
' case.
L1:     If Err.Number <> 0 Then wsMsg = wsMsg & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        Me.Enabled = True
        MsgBox(wsMsg, MsgBoxStyle.Information, "ZenroRel")
        Exit Sub
        Resume
    End Sub
    Private Sub tsmi_UT_ConfigAdd_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_UT_ConfigAdd.Click

        frmUT_ConfigAdd.ShowDialog(Me)

    End Sub
    Private Sub tsmi_UT_Recalc_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_UT_Recalc.Click

        If AP_DBg_EMA = "" Then Exit Sub

        ' A True result from pfrCC_Afectables stops the recalculation before any balance is
        ' touched. A closed year also blocks it, because recalculating would change closed
        ' balances.
        If pfrCC_Afectables(True, "") = True Then Exit Sub
        If AP_Cierre_Ejercicio = True Then
            MsgBox("El cierre del ejercicio ya se realizó en esta empresa y no es posible recalcular los saldos", MsgBoxStyle.Critical, Me.Text)
        Else
            ' The existing balances are verified before the full recalculation is run.
            pfrPol_VerifSaldos(False)        '20080418
            pfrPol_RecalcSaldos(-1)
        End If

    End Sub
    Private Sub tsmi_UT_Recalc2_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_UT_Recalc2.Click

        If AP_DBg_EMA = "" Then Exit Sub

        If pfrCC_Afectables(True, "") = True Then Exit Sub
        If AP_Cierre_Ejercicio = True Then
            MsgBox("El cierre del ejercicio ya se realizó en esta empresa y no es posible recalcular los saldos", MsgBoxStyle.Critical, Me.Text)
        Else
            ' The CC_Sdo_Elm setting is stored as "ESdo" before the decimal-removal recalculation
            ' runs. The setting is written even if that recalculation later fails.
            pfrEM_Config_Guardar("CC_Sdo_Elm", "ESdo")
            pfrPol_RecalcSaldos_QuitaDecimales()        '20080418
        End If


    End Sub
    Private Sub tsmi_UT_Desintala_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_UT_Desintala.Click

        ' The uninstaller is looked up in the Windows system folder. If the file is missing, only
        ' a message is shown and nothing is closed.
        Dim Prog As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "DInstACE.exe")
        If My.Computer.FileSystem.FileExists(Prog) = False Then
            MsgBox("No se puede localizar el archivo de la desinstalación del programa", MsgBoxStyle.OkOnly)
        Else
            If AP_DBg_EMA <> "" Then
                pfrEMA_Cerrar(True, "-")
                If AP_DBg_EMA <> "" Then
                    MsgBox("No ha sido posible cerrar la empresa actual", MsgBoxStyle.Critical, Me.Text) : Exit Sub
                Else
                    MsgBox("La empresa actual ha sido cerrada con éxito", MsgBoxStyle.Information, Me.Text)
                End If
            End If

            'Si ya cerró la empresa entonces continuar
            If AP_DBg_EMA <> "" Then Exit Sub

            'Cerrar el directorio temporal
            pfrTT_Cerrar()

            'Ejecutar el archivo de la desinstalación del programa
            pfrUS_CerrarSesion()
            ' Shell starts the uninstaller without waiting for it (Wait is False). The End
            ' statement then terminates this application, so the uninstaller runs with this
            ' process gone.
            Shell(Prog, AppWinStyle.NormalFocus, False, -1)
            End
        End If

    End Sub
    Private Sub tsmi_UT_Edu_Importa_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_UT_Edu_Importa.Click

        Dim wstUsrMail As String = ""
        Dim wlIdTipoModulo As Int64 = pfrUS_TipoUsuario(IdUsuarioAct, "", wstUsrMail)

        ' The import is offered only when the user's module type is exactly 10 and AP_EsEducacion
        ' is set. Otherwise the click does nothing.
        If wlIdTipoModulo <> 10 Then Exit Sub
        If AP_EsEducacion = False Then Exit Sub
        If ((AP_TipoAuto = "EDUCACION") And (1 = 0)) Then     ' Se deshabilita el código para que no se exporten los archivos desde aquí, para eso existe un respaldo 
            frmUT_EDU_Exportar.ShowDialog(Me)
        Else
            frmUT_EDU_Importar.ShowDialog(Me)
        End If

    End Sub
    Private Sub tsmi_UT_Recupera_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_UT_Recupera.Click

        Dim wstUsrMail As String = ""
        ' The user's mail is filled in by the same lookup that returns the module type. Both
        ' values are forwarded to the recovery routine.
        Dim wlIdTipoModulo As Int64 = pfrUS_TipoUsuario(IdUsuarioAct, "", wstUsrMail)
        pfrSEM_Recuepra(wstUsrMail, wlIdTipoModulo)

    End Sub
    Private Sub tsmi_UT_Resp_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_UT_Resp.Click

        If AP_DBg_EMA = "" Then Exit Sub

        Dim wsAP_DBu_EMA As String = AP_DBu_EMA
        Dim wsAP_DBus_EMA As String = AP_DBus_EMA
        Dim wsAP_EMP As String = txEmpresa.Text

        Dim wsCarp As String = ""
        If wsCarp = "" Then
            ' The backup subfolder is derived from the company's SQL file path. For example, if
            ' pfwPath_Dir gives "A\B\C\", dropping its last character leaves "A\B\C". If
            ' pfwPath_DirFuente gives "A\B\" (length 4), Mid from position 5 then yields "C".
            Dim wsCarpDir As String = pfwPath_Dir(wsAP_DBus_EMA)
            wsCarpDir = Mid(wsCarpDir, 1, wsCarpDir.Length - 1)
            wsCarp = pfwPath_DirFuente(wsAP_DBus_EMA)
            wsCarp = Mid(wsCarpDir, wsCarp.Length + 1)
        Else
            wsCarp = CS_QuitarGuiones(wsCarp)
        End If

        Dim wlAP_Ejercicio As Int64 = AP_Ejercicio
        If My.Computer.FileSystem.FileExists(wsAP_DBu_EMA) = False Then
            MsgBox("No se puede localizar el archivo de la empresa", MsgBoxStyle.Critical, Me.Text) : Exit Sub
        Else

            Dim wsCarpSal As String = pfwPath_Dir(wsAP_DBu_EMA)
            Dim wsArchs(0) As String : wsArchs(0) = pfwPath_Archivo(wsAP_DBus_EMA, True)
            ' The file list starts with the SQL file name only. A True result from pfrSEM_Archivos
            ' cancels the backup before the company is closed.
            If pfrSEM_Archivos(wsArchs, True, wlAP_Ejercicio, "") = True Then Exit Sub

            'Cerrar la empresa actual
            pfrEMA_Cerrar(True, "-")
            ' Files cannot be backed up while the company is open, so a failed close aborts the
            ' backup.
            If AP_DBg_EMA <> "" Then Exit Sub

            Dim wsError As String = ""
            If pfrEMA_Respalda_Empresa(wsCarpSal, wsArchs, wsCarp, wsError) = False Then
                ' The reported count is the array's upper bound plus one, read after both calls
                ' have received the array.
                MsgBox("Se respaldaron " & (wsArchs.GetUpperBound(0) + 1) & " archivos de la empresa " & wsAP_EMP & " en la carpeta " & wsError, MsgBoxStyle.Information, Me.Text)
            End If

            ' The company is reopened with the saved paths and year whatever the backup result, so
            ' the user returns to the same company.
            pfrSEM_Abrir(wsAP_DBus_EMA, "", "", wlAP_Ejercicio, "", False, False, False, wsAP_DBu_EMA, "", "", False, 0, 0, 0)

        End If

    End Sub
    Private Sub tsmi_UT_VerifSubCtas_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_UT_VerifSubCtas.Click

        If AP_DBg_EMA = "" Then Exit Sub
        ' The form is disabled while the accounts are checked so no menu runs meanwhile. The
        ' account list is then refreshed and reopened before the form is re-enabled.
        Me.Enabled = False
        pfrCC_Afectables(False, "Verificación SubCuentas")
        pfrCC_VerifSubCtaSinMayor()
        pfaActualiza("Cuenta", Me.Name) : tsmi_CC_List.PerformClick() : Me.Enabled = True

    End Sub
    Private Sub tsmi_UT_VerifInversiones_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_UT_VerifInversiones.Click

        If AP_DBg_EMA = "" Then Exit Sub
        Me.Enabled = False
        ' After the investment check, the capture screen is opened through its menu item so it
        ' shows the verified data.
        pfrINV_Verif(True)
        tsmi_INV_Captura.PerformClick()
        Me.Enabled = True

    End Sub
    Private Sub tsmi_XML_Formato_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_XML_Formato.Click, tsmi_XML_Formato2.Click

        ' Both XML utilities call the same routine. This one passes True and False as its last two
        ' flags, and the section-removal handler below passes them swapped.
        pfXML_DarFormato("", True, True, False)

    End Sub
    Private Sub tsmi_XML_ElimSec_Click(sender As System.Object, e As System.EventArgs) Handles tsmi_XML_ElimSec.Click, tsmi_XML_ElimSec2.Click

        pfXML_DarFormato("", True, False, True)

    End Sub
    Private Sub ts3_DoubleClick(sender As System.Object, e As System.EventArgs) Handles ts3.DoubleClick

        tsmi_US_Act_Click(sender, e)

    End Sub
    Private Sub txEmpresa_DoubleClick(sender As System.Object, e As System.EventArgs) Handles txEmpresa.DoubleClick

        tsmi_EM_Selec_Click(sender, e)

    End Sub
    Private Sub ts2_Click(sender As System.Object, e As System.EventArgs) Handles ts2.Click

        ' The click acts only while the status label shows the disabled-downloads text. It then
        ' turns automatic requests and downloads back on in the company configuration.
        If ts2.Text = "Descargas automáticas desactivadas" Then
            pfrEM_Config_Guardar("SATSolAut", "Si")
            pfrEM_Config_Guardar("SATDesAut", "Si")
            pfrEM_Config_Guardar("CFDIdown", "pt")

            ' If the auto-download form is already open, it is brought forward and its downloads
            ' are restarted so the new settings take effect. Otherwise it opens as an MDI child.
            If Application.OpenForms.OfType(Of Form)().Contains(frmCFDI_DescargaSAT_Auto) Then
                frmCFDI_DescargaSAT_Auto.Select()
                frmCFDI_DescargaSAT_Auto.subInicializarDescargas()
            Else
                frmCFDI_DescargaSAT_Auto.MdiParent = Me
                frmCFDI_DescargaSAT_Auto.Show()
            End If

        End If

    End Sub
    Private Sub ts4_DoubleClick(sender As System.Object, e As System.EventArgs) Handles ts4.DoubleClick

        tsmi_AY_AcercaDe_Click(sender, e)

    End Sub
    Private Sub lbActualiza_Click(sender As System.Object, e As System.EventArgs) Handles lbActualiza.Click

        Dim wsURL As String = "http://www.producto.example/zenrorel.html"
        ' The wait cursor is set on both the form and the label so it shows wherever the mouse is
        ' while the page opens. Both are reset once the call returns.
        Me.Cursor = Cursors.WaitCursor : lbActualiza.Cursor = Cursors.WaitCursor
        pfw_Archivo_Abrir(wsURL)
        Me.Cursor = Cursors.Default : lbActualiza.Cursor = Cursors.Default

    End Sub
#End Region

End Class

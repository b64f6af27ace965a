' Main MDI menu form that gates each module window on the current company and year. Most menu
' handlers share one routine. With no company database open (AP_DBg_EMA empty), they divert to
' tsmi_EM_Cons_Click. If the company is not fully configured (AP_CC_Config False), they warn,
' divert there too and switch frmEM_Consulta to its second tab. Otherwise they focus the window if
' it is already open, or parent it to this form and show it. The year combo changes the year only
' when no other window is open, and closing the menu first closes the company, then calls
' pfrTT_Cerrar and pfrUS_CerrarSesion in that order.
Imports System.ComponentModel

Partial Public Class frmAP_Menu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every text change of the year box, including typing. Text that is not one of the
    ''' listed years leaves the year unchanged, so nothing happens until a full listed year is entered.
    ''' </summary>
    Private Sub cbEjercicio_TextChanged(sender As Object, e As EventArgs) Handles cbEjercicio.TextChanged
        Dim lAPEje As Long

        ' While the combo is disabled, every text change is ignored, so filling or resetting it
        ' with the control disabled never triggers a year switch.
        If cbEjercicio.Enabled = False Then
            Exit Sub
        End If
        ' Starting from the current year means any text that fails the checks below compares equal
        ' at the next step and does nothing.
        lAPEje = AP_Ejercicio
        With cbEjercicio
            ' All three tests must pass. With 2023 and 2024 listed, typing "202" fails
            ' FindStringExact and keeps the old year, while "2024" passes and sets lAPEje to 2024.
            If .Text <> "" And IsNumeric(.Text) And .FindStringExact(.Text) >= 0 Then
                lAPEje = .Text
            End If
        End With
        If lAPEje <> AP_Ejercicio Then
            ' The menu itself is always in OpenForms, so a count above one means at least one
            ' other window is open and the switch is refused.
            If Application.OpenForms.Count > 1 Then
                MsgBox("No es posible cambiar de ejercicio en caso de tener pantallas abiertas del ejercicio actual.", vbCritical, Text)
                Dim lIndex As Integer
                ' Puts the combo back on the current year, or on the first item when that year is
                ' not listed. This assignment raises TextChanged again; when the current year is
                ' shown, that nested pass finds no change and returns.
                lIndex = cbEjercicio.FindStringExact(AP_Ejercicio.ToString())
                If lIndex < 0 Then
                    lIndex = 0
                End If
                cbEjercicio.SelectedIndex = lIndex
                Exit Sub
            End If
            ' pfrEMA_Cerrar_Total is called only when pfrEM_CambiaEjercicio returns True; on False
            ' nothing else runs here.
            If pfrEM_CambiaEjercicio(lAPEje, True, "-") Then
                Call pfrEMA_Cerrar_Total()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before the menu closes; setting e.Cancel keeps the form, and with it the application,
    ''' open while a company remains open.
    ''' </summary>
    Private Sub frmAP_Menu_Close(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' An empty AP_DBg_EMA means no company is open. After pfrEMA_Cerrar the variable is read
        ' again, because only its being cleared shows that the close worked.
        If AP_DBg_EMA <> "" Then
            pfrEMA_Cerrar(True, "-")
            If AP_DBg_EMA <> "" Then
                MsgBox("No ha sido posible cerrar la empresa actual", vbCritical, Text)
                e.Cancel = True
                Exit Sub
            End If
            MsgBox("La empresa actual ha sido cerrada con éxito", vbInformation, Text)
        End If

        If AP_DBg_EMA <> "" Then
            e.Cancel = True
            Exit Sub
        End If
        ' Reached only with no company open, and pfrTT_Cerrar always runs before
        ' pfrUS_CerrarSesion.
        Call pfrTT_Cerrar()

        Call pfrUS_CerrarSesion()
    End Sub

    ''' <summary>
    ''' Each form name here is the default instance, so the Contains check finds a window the user
    ''' already opened and brings it forward instead of creating a duplicate. Otherwise the form
    ''' becomes an MDI child of this menu before Show; the same pattern repeats in the handlers
    ''' below.
    ''' </summary>
    Private Sub tsmi_AY_AcercaDe_Click(sender As Object, e As EventArgs) Handles tsmi_AY_AcercaDe.Click
        If Application.OpenForms.OfType(Of Form).Contains(frmAY_AcercaDe) Then
            frmAY_AcercaDe.Select()
        Else
            frmAY_AcercaDe.MdiParent = Me
            frmAY_AcercaDe.Show()
        End If
    End Sub

    Private Sub tsmi_AY_CorreoACE_Click(sender As Object, e As EventArgs) Handles tsmi_AY_CorreoACE.Click
        If Application.OpenForms.OfType(Of Form).Contains(frmUT_CorreoACE) Then
            frmUT_CorreoACE.Select()
        Else
            frmUT_CorreoACE.MdiParent = Me
            frmUT_CorreoACE.Show()
        End If
    End Sub

    Private Sub tsmi_AY_Manual_Click(sender As Object, e As EventArgs) Handles tsmi_AY_Manual.Click
        Dim sFile As String

        ' The version part is Fix(20260.0) * 10 = 202600, formatted with at least three digits.
        ' That gives "Manual de ZenroRel v202600.pdf". AP_Ubicacion must end with a path
        ' separator because it is joined directly.
        sFile = AP_Ubicacion & "Manual de ZenroRel v" & Format(Fix(20260.0) * 10, "000") & ".pdf"
        ' The path is checked first, so a missing manual is reported here and
        ' pfw_Archivo_PDF_Abrir is only given a file that exists.
        If Not My.Computer.FileSystem.FileExists(sFile) Then
            MsgBox("No se puede localizar el archivo del manual del programa, puede intentar reinstalar el programa para que se carge el archivo nuevamente", vbCritical, Me.Text)
            Exit Sub
        End If

        Call pfw_Archivo_PDF_Abrir(sFile)
    End Sub

    Private Sub tsmi_AY_TeamViewer_Click(sender As Object, e As EventArgs) Handles tsmi_AY_TeamViewer.Click
        ' With On Error Resume Next, any runtime error moves on to the next statement silently. If
        ' launching the cached executable fails, the following Exit Sub still runs, so the search
        ' below is skipped and no message is shown.
        On Error Resume Next

        Dim sTeam, sPathProg, sPathVers As String
        Dim iVer As Integer

        ' A folder saved by an earlier successful search is tried first. It must end with a
        ' backslash, because the executable name is appended directly.
        sTeam = pfwIni_Leer("ACExpress.ini", "TeamViewer", "Ubic", "")
        If sTeam <> "" Then
            ' Verificar que el archivo exista
            If My.Computer.FileSystem.FileExists(sTeam & "TeamViewer.exe") = True Then
                ' abrir el archivo
                Shell(sTeam & "TeamViewer.exe", AppWinStyle.NormalFocus)
                Exit Sub
            End If
        End If

        ' Both program-files roots are searched; for each version, the 64-bit folder is checked
        ' before the x86 one.
        sPathProg = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\TeamViewer\"
        sPathVers = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) & "\TeamViewer\"
        ' Counting down picks the newest folder: if Version14 and Version12 both exist, Version14
        ' is launched and Version12 is never checked. Format with "0" adds no padding, so the
        ' names run from Version15 down to Version1.
        For iVer = 15 To 1 Step -1
            sTeam = "Version" & Format(iVer, "0") & "\"

            ' The found folder is saved to the INI file before launching, so the next click takes
            ' the cached path above.
            If My.Computer.FileSystem.FileExists(sPathProg & sTeam & "TeamViewer.exe") = True Then
                ' abrir el archivo
                Call pfwIni_Guardar("ACExpress.ini", "TeamViewer", "Ubic", sPathProg & sTeam, False)
                Shell(sPathProg & sTeam & "TeamViewer.exe", AppWinStyle.NormalFocus)
                Exit Sub
            End If
            ' Same save-then-launch step for the x86 root, reached only when the 64-bit folder for
            ' this version has no executable.
            If My.Computer.FileSystem.FileExists(sPathVers & sTeam & "TeamViewer.exe") = True Then
                ' abrir el archivo
                Call pfwIni_Guardar("ACExpress.ini", "TeamViewer", "Ubic", sPathVers & sTeam, False)
                Shell(sPathVers & sTeam & "TeamViewer.exe", AppWinStyle.NormalFocus)
                Exit Sub
            End If
        Next

        ' Any answer other than Yes ends the handler without downloading.
        If MsgBox("No ha sido posible localizar el programa TeamViewer, ¿ desea descargar el programa desde internet ?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Me.Text) <> vbYes Then
            Exit Sub
        End If

        ' pfw_Web_ACE receives the folder from pfwPath_DirFuente together with sPathProg, and
        ' whatever sPathProg holds afterwards is used as the command to run.
        sTeam = pfwPath_DirFuente(AP_Ubicacion)
        Call pfw_Web_ACE(sTeam, sPathProg, False)

        ' The download address is appended in quotes, so the command line passes it as a single
        ' argument.
        sPathProg += " ""http://download.teamviewer.com/download/TeamViewer_Setup_es.exe"""
        Shell(sPathProg, AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Handles both the menu item and its duplicate entry with the shared guard routine.
    ''' </summary>
    Private Sub tsmi_Bal_Cons_Click(sender As Object, e As EventArgs) Handles tsmi_Bal_Cons.Click, tsmi_Bal_Cons2.Click
        If String.IsNullOrEmpty(AP_DBg_EMA) Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            ' Exit Sub after the redirect stops the balance window from opening for an
            ' unconfigured company.
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
                Exit Sub
            End If
            ' AP_Empresa_Contab chooses between two different windows for the same menu entry:
            ' frmBal_Balanza when True, frmBal_Cons otherwise.
            If AP_Empresa_Contab = True Then
                If Application.OpenForms.OfType(Of Form).Contains(frmBal_Balanza) Then
                    frmBal_Balanza.Select()
                Else
                    frmBal_Balanza.MdiParent = Me
                    frmBal_Balanza.Show()
                End If
            Else
                If Application.OpenForms.OfType(Of Form).Contains(frmBal_Cons) Then
                    frmBal_Cons.Select()
                Else
                    frmBal_Cons.MdiParent = Me
                    frmBal_Cons.Show()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same guard as the balance handler, followed by the single frmBal_XML window.
    ''' </summary>
    Private Sub tsmi_Bal_XML_Click(sender As Object, e As EventArgs) Handles tsmi_Bal_XML.Click, tsmi_Bal_XML2.Click
        If String.IsNullOrEmpty(AP_DBg_EMA) Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
                Exit Sub
            End If
            If Application.OpenForms.OfType(Of Form).Contains(frmBal_XML) Then
                frmBal_XML.Select()
            Else
                frmBal_XML.MdiParent = Me
                frmBal_XML.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also wired to the cmdCuentas button, so that button and the menu item behave identically.
    ''' </summary>
    Private Sub tsmi_CC_Cons_Click(sender As Object, e As EventArgs) Handles tsmi_CC_Cons.Click, cmdCuentas.Click
        If String.IsNullOrEmpty(AP_DBg_EMA) Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
                Exit Sub
            End If
            If Application.OpenForms.OfType(Of Form).Contains(frmCC_Consulta) Then
                frmCC_Consulta.Select()
            Else
                frmCC_Consulta.MdiParent = Me
                frmCC_Consulta.Show()
            End If
        End If
    End Sub

    Private Sub tsmi_CC_List_Click(sender As Object, e As EventArgs) Handles tsmi_CC_List.Click
        If String.IsNullOrEmpty(AP_DBg_EMA) Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
                Exit Sub
            End If
            If Application.OpenForms.OfType(Of Form).Contains(frmCC_List) Then
                frmCC_List.Select()
            Else
                frmCC_List.MdiParent = Me
                frmCC_List.Show()
            End If
        End If
    End Sub

    Private Sub tsmi_CC_SAT_Click(sender As Object, e As EventArgs) Handles tsmi_CC_SAT.Click
        If String.IsNullOrEmpty(AP_DBg_EMA) Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
                Exit Sub
            End If
            If Application.OpenForms.OfType(Of Form).Contains(frmCC_SAT) Then
                frmCC_SAT.Select()
            Else
                frmCC_SAT.MdiParent = Me
                frmCC_SAT.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both menu entries open the same frmPol_SdoIni window once the guard passes.
    ''' </summary>
    Private Sub tsmi_CC_SdoIni_Click(sender As Object, e As EventArgs) Handles tsmi_CC_SdoIni.Click, tsmi_CC_SdoIni1.Click
        If String.IsNullOrEmpty(AP_DBg_EMA) Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
                Exit Sub
            End If
            If Application.OpenForms.OfType(Of Form).Contains(frmPol_SdoIni) Then
                frmPol_SdoIni.Select()
            Else
                frmPol_SdoIni.MdiParent = Me
                frmPol_SdoIni.Show()
            End If
        End If
    End Sub

    Private Sub tsmi_CC_XML_Click(sender As Object, e As EventArgs) Handles tsmi_CC_XML.Click, tsmi_CC_XML2.Click
        If String.IsNullOrEmpty(AP_DBg_EMA) Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
                Exit Sub
            End If
            If Application.OpenForms.OfType(Of Form).Contains(frmCC_XML) Then
                frmCC_XML.Select()
            Else
                frmCC_XML.MdiParent = Me
                frmCC_XML.Show()
            End If
        End If
    End Sub

    Private Sub tsmi_CFDI_Lector_Click(sender As Object, e As EventArgs) Handles tsmi_CFDI_Lector.Click, tsmi_CFDI_Lector2.Click
        If Application.OpenForms.OfType(Of Form).Contains(frmCFDI_Lector) Then
            frmCFDI_Lector.Select()
        Else
            frmCFDI_Lector.MdiParent = Me
            frmCFDI_Lector.Show()
        End If
    End Sub

    ''' <summary>
    ''' The configuration branch uses If/Else rather than Exit Sub, with the same outcome as the
    ''' earlier handlers.
    ''' </summary>
    Private Sub tsmi_CFDI_Listado_Click(sender As Object, e As EventArgs) Handles tsmi_CFDI_Listado.Click, tsmi_CFDI_Listado2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
            Else
                If Application.OpenForms.OfType(Of Form).Contains(frmCFDIs_Listado) Then
                    ' The open window is fetched from OpenForms by its Name so it can be focused.
                    Dim fm As Form = Application.OpenForms("frmCFDIs_Listado")
                    fm.Select()
                    Exit Sub
                End If
                ' Here a new instance is created and parented to this menu, rather than the
                ' default instance being shown.
                Dim frmListado As New frmCFDIs_Listado
                frmListado.MdiParent = Me
                frmListado.Show()
            End If
        End If
    End Sub

    Private Sub tsmi_CFDI_XML_Click(sender As Object, e As EventArgs)
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
            Else
                If Application.OpenForms.OfType(Of Form).Contains(frmUT_DescargaCFDIs) Then
                    frmUT_DescargaCFDIs.Select()
                Else
                    frmUT_DescargaCFDIs.MdiParent = Me
                    frmUT_DescargaCFDIs.Show()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the module handlers around it, this one does not check for an open company or its
    ''' configuration before acting.
    ''' </summary>
    Private Sub tsmi_CFDI_XML_Auto_Click(sender As Object, e As EventArgs) Handles tsmi_CFDI_XML_Auto.Click
        ' The three settings are saved before the window is shown or focused, on every click.
        Call pfrEM_Config_Guardar("SATSolAut", "Si")
        Call pfrEM_Config_Guardar("SATDesAut", "Si")
        Call pfrEM_Config_Guardar("CFDIdown", "pt")

        If Application.OpenForms.OfType(Of Form).Contains(frmCFDI_DescargaSAT_Auto) Then
            frmCFDI_DescargaSAT_Auto.Select()
            ' A window that is already open gets subInicializarDescargas called after being
            ' focused, while a newly shown one gets no such call here.
            Call frmCFDI_DescargaSAT_Auto.subInicializarDescargas()
        Else
            frmCFDI_DescargaSAT_Auto.MdiParent = Me
            frmCFDI_DescargaSAT_Auto.Show()
        End If
    End Sub

    ''' <summary>
    ''' Four controls share this handler, including tsmi_CFDI_XML and cmdCFDI_descarga, and all of
    ''' them open frmCFDI_DescargaSAT once the same guard passes.
    ''' </summary>
    Private Sub tsmi_CDFI_DescargaMasiva_Click(sender As Object, e As EventArgs) Handles tsmi_CFDI_XML.Click, cmdCFDI_descarga.Click, tsmi_CFDI_XML2.Click, tsmi_CDFI_DescargaMasiva.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
            Else
                If Application.OpenForms.OfType(Of Form).Contains(frmCFDI_DescargaSAT) Then
                    frmCFDI_DescargaSAT.Select()
                Else
                    frmCFDI_DescargaSAT.MdiParent = Me
                    frmCFDI_DescargaSAT.Show()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same guard pattern for frmEF_AnalisisCtas, reached from two menu entries.
    ''' </summary>
    Private Sub tsmi_EF_AnalisisCtas_Click(sender As Object, e As EventArgs) Handles tsmi_EF_AnalisisCtas.Click, tsmi_EF_AnalisisCtas2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
            Else
                If Application.OpenForms.OfType(Of Form).Contains(frmEF_AnalisisCtas) Then
                    frmEF_AnalisisCtas.Select()
                Else
                    frmEF_AnalisisCtas.MdiParent = Me
                    frmEF_AnalisisCtas.Show()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same guard pattern for frmEF_AnalisisIndCtas, reached from two menu entries whose names
    ''' differ in spelling.
    ''' </summary>
    Private Sub tsmi_EF_AnalisisIndCtas_Click(sender As Object, e As EventArgs) Handles tsmi_EF_AnalisisIndCtas.Click, tsmi_EF_AnalisiIndCtas2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        Else
            If AP_CC_Config = False Then
                MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", vbCritical, Text)
                tsmi_EM_Cons_Click(sender, e)
                frmEM_Consulta.tc1.SelectTab(1)
            Else
                If Application.OpenForms.OfType(Of Form).Contains(frmEF_AnalisisIndCtas) Then
                    frmEF_AnalisisIndCtas.Select()
                Else
                    frmEF_AnalisisIndCtas.MdiParent = Me
                    frmEF_AnalisisIndCtas.Show()
                End If
            End If
        End If
    End Sub
End Class

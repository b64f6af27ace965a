' Routes the main MDI window's menu clicks for the accounting, inventory, tax and third-party
' screens, and opens, switches, closes and leaves the current company. The screen handlers all run
' the same gate in order. With no company open (AP_DBg_EMA empty) they fall back to
' tsmi_EM_Cons_Click, which leads to company selection. With the company's setup unfinished
' (AP_CC_Config False) they warn and show the company consult form on its second tab. Otherwise
' they focus the screen's default form instance if it is already shown, or parent it to this
' window and show it. The company handlers call pfrEMA_Cerrar and pfrEMA_Cerrar_Total and then
' read AP_DBg_EMA again, because a close attempt can leave a company open.
Partial Public Class frmAP_Menu
    Inherits System.Windows.Forms.Form

#Region "Contabilidad ~ Estados Financieros"
    ''' <summary>
    ''' Two menu items share this handler, so both entry points always pass through the same gate.
    ''' </summary>
    Private Sub tsmi_EF_BalGral_Click(sender As Object, e As EventArgs) Handles tsmi_EF_BalGral.Click, tsmi_EF_BalGral2.Click
        ' An empty AP_DBg_EMA means no company is open. Handing off to tsmi_EM_Cons_Click shows
        ' the company selection, or under EDUCACION a user list, instead of the statement.
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            ' A company is open here, so tsmi_EM_Cons_Click opens or focuses frmEM_Consulta. That
            ' makes its tc1 available for the next line to switch.
            tsmi_EM_Cons_Click(sender, e)
            ' SelectTab is zero-based, so index 1 brings up the consult form's second tab.
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf AP_Empresa_Contab = True Then
            ' OpenForms lists only forms that are currently shown. Checking the default instance
            ' there keeps a single copy: an open one is brought forward rather than shown again,
            ' and a closed one drops out of the list and is shown anew.
            If Application.OpenForms.OfType(Of Form).Contains(frmEF_BalGral) Then
                frmEF_BalGral.Select()
            Else
                ' MdiParent is set before Show so the form opens as a child inside this window
                ' rather than as a separate top-level window.
                frmEF_BalGral.MdiParent = Me
                frmEF_BalGral.Show()
            End If
        Else
            If Application.OpenForms.OfType(Of Form).Contains(frmEF_BalGral) Then
                frmEF_BalGral.Select()
            Else
                frmEF_BalGral.MdiParent = Me
                frmEF_BalGral.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same gate and open-or-focus steps as the balance-sheet handler, applied to frmEF_EdoPerGan
    ''' from two menu items.
    ''' </summary>
    Private Sub tsmi_EF_EdoPerGan_Click(sender As Object, e As EventArgs) Handles tsmi_EF_EdoPerGan.Click, tsmi_EF_EdoPerGan2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf AP_Empresa_Contab = True Then
            If Application.OpenForms.OfType(Of Form).Contains(frmEF_EdoPerGan) Then
                frmEF_EdoPerGan.Select()
            Else
                frmEF_EdoPerGan.MdiParent = Me
                frmEF_EdoPerGan.Show()
            End If
        Else
            If Application.OpenForms.OfType(Of Form).Contains(frmEF_EdoPerGan) Then
                frmEF_EdoPerGan.Select()
            Else
                frmEF_EdoPerGan.MdiParent = Me
                frmEF_EdoPerGan.Show()
            End If
        End If
    End Sub

#End Region
#Region "Contabilidad ~ Libro Diario y Libro Mayor"
    ''' <summary>
    ''' The journal and ledger handlers each serve one menu item and do not test AP_Empresa_Contab.
    ''' Past the setup check they go straight to open-or-focus.
    ''' </summary>
    Private Sub tsmi_EF_LibroDiario_Click(sender As Object, e As EventArgs) Handles tsmi_EF_LibroDiario.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        Else
            If Application.OpenForms.OfType(Of Form).Contains(frmEF_LibroDiario) Then
                frmEF_LibroDiario.Select()
            Else
                frmEF_LibroDiario.MdiParent = Me
                frmEF_LibroDiario.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as the journal handler, applied to frmEF_LibroMayor.
    ''' </summary>
    Private Sub tsmi_EF_LibroMayor_Click(sender As Object, e As EventArgs) Handles tsmi_EF_LibroMayor.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        Else
            If Application.OpenForms.OfType(Of Form).Contains(frmEF_LibroMayor) Then
                frmEF_LibroMayor.Select()
            Else
                frmEF_LibroMayor.MdiParent = Me
                frmEF_LibroMayor.Show()
            End If
        End If
    End Sub

#End Region
#Region "Menu ~ Empresas"
    ''' <summary>
    ''' The current company is closed before the new-company dialog opens, so the dialog never runs
    ''' with a company still loaded.
    ''' </summary>
    Private Sub tsmi_EM_Alta_Click(sender As Object, e As EventArgs) Handles tsmi_EM_Alta.Click
        If AP_DBg_EMA <> "" Then pfrEMA_Cerrar(True, "-")
        ' pfrEMA_Cerrar can leave AP_DBg_EMA set when the close does not go through, so the value
        ' is tested again. Only an empty value lets the dialog open.
        If AP_DBg_EMA <> "" Then
            MsgBox("No ha sido posible cerrar la empresa actual", MsgBoxStyle.Information, Me.Text) : Exit Sub
        End If
        ' ShowDialog is modal and owned by this window, so the menu stays blocked until the
        ' new-company dialog closes.
        frmEMS_Alta.ShowDialog(Me)
    End Sub

    Private Sub tsmi_EM_Cerrar_Click(sender As Object, e As EventArgs) Handles tsmi_EM_Cerrar.Click
        If AP_DBg_EMA <> "" Then
            pfrEMA_Cerrar(True, "-")
        ElseIf txEmpresa.Text <> "" Then
            pfrEMA_Cerrar_Total()
        End If
    End Sub

    ''' <summary>
    ''' Shared by the menu item and the cmdEmpresa button. It is also the fallback every screen
    ''' handler uses when no company is open. With a company open it never shows the selection; it
    ''' opens or focuses frmEM_Consulta instead.
    ''' </summary>
    Private Sub tsmi_EM_Cons_Click(sender As Object, e As EventArgs) Handles tsmi_EM_Cons.Click, cmdEmpresa.Click
        If AP_DBg_EMA = "" Then
            ' Under the "EDUCACION" authorization, user type 10 gets the masters list and a
            ' teacher (100) the list of his students; both leave. Students go on to company selection.
            If AP_TipoAuto = "EDUCACION" Then
                Dim pId As Long = IdUsuarioAct
                ' pfrUS_TipoUsuario runs once for the 10 test and again for the 100 test. User
                ' types other than 10 and 100, and authorization types other than EDUCACION, fall
                ' through to company selection.
                If pfrUS_TipoUsuario(pId, "", "") <> 10 Then
                    If pfrUS_TipoUsuario(pId, "", "") = 100 Then frmUS_ListadoAlumnos.ShowDialog(Me) : Exit Sub
                Else
                    frmUS_MaestrosListado.ShowDialog(Me) : Exit Sub
                End If
            End If
            ' Selection is modal, so control returns here only after the user picks a company or
            ' leaves the dialog.
            frmEMS_Seleccion.ShowDialog(Me)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmEM_Consulta) Then
            frmEM_Consulta.Select()
        Else
            frmEM_Consulta.MdiParent = Me
            frmEM_Consulta.Show()
        End If
    End Sub

    ''' <summary>
    ''' Checks only that a company is open, not AP_CC_Config. With none open it goes straight to
    ''' frmEMS_Seleccion, bypassing the EDUCACION routing in tsmi_EM_Cons_Click.
    ''' </summary>
    Private Sub tsmi_EM_CSD_Click(sender As Object, e As EventArgs) Handles tsmi_EM_CSD.Click
        If AP_DBg_EMA = "" Then
            frmEMS_Seleccion.ShowDialog(Me)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmEM_CSD) Then
            frmEM_CSD.Select()
        Else
            frmEM_CSD.MdiParent = Me
            frmEM_CSD.Show()
        End If
    End Sub
#End Region
#Region "Menu ~ Empresas ~ Seleccionar y Salir"
    ''' <summary>
    ''' Switching company follows four steps: close the current one, stop if it stays open, clear
    ''' any leftover txEmpresa state, then show the selection.
    ''' </summary>
    Private Sub tsmi_EM_Selec_Click(sender As Object, e As EventArgs) Handles tsmi_EM_Selec.Click
        If AP_DBg_EMA <> "" Then pfrEMA_Cerrar(True, "-")
        If AP_DBg_EMA <> "" Then
            MsgBox("No ha sido posible cerrar la empresa actual", MsgBoxStyle.Information, Me.Text) : Exit Sub
        End If
        ' After a successful close txEmpresa may still hold text, so the full close runs before
        ' the selection dialog opens.
        If txEmpresa.Text <> "" Then pfrEMA_Cerrar_Total()
        frmEMS_Seleccion.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Shared by the menu item and the cmdSalir button.
    ''' </summary>
    Private Sub tsmi_EM_Salir_Click(sender As Object, e As EventArgs) Handles tsmi_EM_Salir.Click, cmdSalir.Click
        ' From here on any runtime error just moves on to the next statement, so a failing close
        ' step does not stop the exit. Only the AP_DBg_EMA checks can halt it.
        On Error Resume Next
        If AP_DBg_EMA <> "" Then
            ' OpenForms includes this window itself, so a count above 1 means other windows are
            ' open. Only then is confirmation asked, and any answer but Yes cancels the exit.
            If Application.OpenForms.Count > 1 Then
                If MsgBox("¿ Desea" & If(AP_DBg_EMA <> "", " cerrar la empresa actual y", "") & " salir del sistema de ZenroRel ?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "ZenroRel") <> MsgBoxResult.Yes Then Exit Sub
            End If
            ' The company is always closed first. If it stays open, the user is told and the exit
            ' stops before tables or the session are touched.
            pfrEMA_Cerrar(True, "-")
            If AP_DBg_EMA <> "" Then
                MsgBox("No ha sido posible cerrar la empresa actual", MsgBoxStyle.Critical, Me.Text) : Exit Sub
            Else
                MsgBox("La empresa actual ha sido cerrada con éxito", MsgBoxStyle.Information, Me.Text)
            End If
        End If
        If AP_DBg_EMA <> "" Then Exit Sub

        'TABLAS
        pfrTT_Cerrar()

        'USUARIOS
        pfrUS_CerrarSesion()

        ' This window closes before ExitD runs.
        Me.Close()
        ExitD()
    End Sub
#End Region

#Region "Impresión ~ Catálogo de Cuentas"
    ''' <summary>
    ''' Standard gate and open-or-focus steps for frmIMP_Balanza, reached from two menu items.
    ''' </summary>
    Private Sub tsmi_IMP_Balanza_Click(sender As Object, e As EventArgs) Handles tsmi_IMP_Balanza.Click, tsmi_IMP_Balanza2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmIMP_Balanza) Then
            frmIMP_Balanza.Select()
        Else
            frmIMP_Balanza.MdiParent = Me
            frmIMP_Balanza.Show()
        End If
    End Sub

    ''' <summary>
    ''' Same sequence for frmIMP_CatCuentas, also from two menu items.
    ''' </summary>
    Private Sub tsmi_IMP_CatCuentas_Click(sender As Object, e As EventArgs) Handles tsmi_IMP_CatCuentas.Click, tsmi_IMP_CatCuentas2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmIMP_CatCuentas) Then
            frmIMP_CatCuentas.Select()
        Else
            frmIMP_CatCuentas.MdiParent = Me
            frmIMP_CatCuentas.Show()
        End If
    End Sub

    ''' <summary>
    ''' Adds one check to the standard gate, placed between the setup check and open-or-focus.
    ''' </summary>
    Private Sub tsmi_IMP_Polizas_Click(sender As Object, e As EventArgs) Handles tsmi_IMP_Polizas.Click, tsmi_IMP_Polizas2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf AP_Cierre_Ejercicio = True Then
            MsgBox("El ejercicio actual se encuentra cerrado y no se pueden modificar ni elaborar nuevas pólizas", MsgBoxStyle.Critical, Me.Text)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmIMP_Polizas) Then
            frmIMP_Polizas.Select()
        Else
            frmIMP_Polizas.MdiParent = Me
            frmIMP_Polizas.Show()
        End If
    End Sub

#End Region
#Region "Inventarios ~ Captura · Deducciones"

    ''' <summary>
    ''' frmINV_Captura uses the standard gate from a single menu item. Even an unfinished setup
    ''' redirects to the consult form's second tab rather than opening the capture screen.
    ''' </summary>
    Private Sub tsmi_INV_Captura_Click(sender As Object, e As EventArgs) Handles tsmi_INV_Captura.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmINV_Captura) Then
            frmINV_Captura.Select()
        Else
            frmINV_Captura.MdiParent = Me
            frmINV_Captura.Show()
        End If
    End Sub

    ''' <summary>
    ''' Same single-item sequence for frmINV_Deduccion.
    ''' </summary>
    Private Sub tsmi_INV_Deduccion_Click(sender As Object, e As EventArgs) Handles tsmi_INV_Deduccion.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmINV_Deduccion) Then
            frmINV_Deduccion.Select()
        Else
            frmINV_Deduccion.MdiParent = Me
            frmINV_Deduccion.Show()
        End If
    End Sub

#End Region
#Region "ISR ~ Definicion · Determina"

    ''' <summary>
    ''' frmISR_Define has one menu item. The determination handler below serves two.
    ''' </summary>
    Private Sub tsmi_ISR_Define_Click(sender As Object, e As EventArgs) Handles tsmi_ISR_Define.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmISR_Define) Then
            frmISR_Define.Select()
        Else
            frmISR_Define.MdiParent = Me
            frmISR_Define.Show()
        End If
    End Sub

    ''' <summary>
    ''' Standard gate and open-or-focus for frmISR_Determina. Both menu items reach the same single
    ''' instance.
    ''' </summary>
    Private Sub tsmi_ISR_Determina_Click(sender As Object, e As EventArgs) Handles tsmi_ISR_Determina.Click, tsmi_ISR_Determina2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmISR_Determina) Then
            frmISR_Determina.Select()
        Else
            frmISR_Determina.MdiParent = Me
            frmISR_Determina.Show()
        End If
    End Sub


#End Region
#Region "IVA >> Determinacion · Resumen"
    ''' <summary>
    ''' Standard gate for frmIVA_Determina from two menu items. A second click focuses the open form
    ''' rather than opening another copy.
    ''' </summary>
    Private Sub tsmi_IVA_Determina_Click(sender As Object, e As EventArgs) Handles tsmi_IVA_Determina.Click, tsmi_IVA_Determina2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmIVA_Determina) Then
            frmIVA_Determina.Select()
        Else
            frmIVA_Determina.MdiParent = Me
            frmIVA_Determina.Show()
        End If
    End Sub

    ''' <summary>
    ''' Same sequence for frmIVA_Resumen, reached from two menu items.
    ''' </summary>
    Private Sub tsmi_IVA_Resumen_Click(sender As Object, e As EventArgs) Handles tsmi_IVA_Resumen.Click, tsmi_IVA_Resumen2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmIVA_Resumen) Then
            frmIVA_Resumen.Select()
        Else
            frmIVA_Resumen.MdiParent = Me
            frmIVA_Resumen.Show()
        End If
    End Sub


#End Region
#Region "Operaciones por Terceros"

    ''' <summary>
    ''' Standard gate and open-or-focus for frmOpT_Listado from two menu items.
    ''' </summary>
    Private Sub tsmi_OpT_Listado_Click(sender As Object, e As EventArgs) Handles tsmi_OpT_Listado.Click, tsmi_OpT_Listado2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmOpT_Listado) Then
            frmOpT_Listado.Select()
        Else
            frmOpT_Listado.MdiParent = Me
            frmOpT_Listado.Show()
        End If
    End Sub

    ''' <summary>
    ''' Same sequence for frmOpT_Exporta. Like every screen here, it needs an open, fully set-up
    ''' company before it is shown.
    ''' </summary>
    Private Sub tsmi_OpT_Exporta_Click(sender As Object, e As EventArgs) Handles tsmi_OpT_Exporta.Click, tsmi_OpT_Exporta2.Click
        If AP_DBg_EMA = "" Then
            tsmi_EM_Cons_Click(sender, e)
        ElseIf AP_CC_Config = False Then
            MsgBox("No se ha terminado la configuración de la empresa actual, es necesario terminar de configurar la empresa antes de realizar modificaciones a la misma", MsgBoxStyle.Critical, Me.Text)
            tsmi_EM_Cons_Click(sender, e)
            frmEM_Consulta.tc1.SelectTab(1)
        ElseIf Application.OpenForms.OfType(Of Form).Contains(frmOpT_Exporta) Then
            frmOpT_Exporta.Select()
        Else
            frmOpT_Exporta.MdiParent = Me
            frmOpT_Exporta.Show()
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Runs an automatic download of CFDI from the SAT when the form loads. It checks the RFC, the
''' Internet connection and the eFirma, then verifies or downloads requests still pending in
''' subCargarDatos, then asks SAT for new month requests for emitted and received documents in
''' subDescargaAutomatica. Progress is recorded in the "CFDIdown" setting, and the form closes
''' itself through Timer1. The token and vigenciaToken fields carry the last SAT token from call to
''' call. descargando blocks closing while work runs, and cancelarDescarga lets the user stop the
''' pending-request loop.
''' </summary>
Public Class frmCFDI_DescargaSAT_Auto
    Dim boCerrarForm As Boolean
    ''' <summary>
    ''' Stays True until Load finishes, so the Checked values set in code during
    ''' subInicializarDescargas do not reach the change handlers and are not written back to the
    ''' settings.
    ''' </summary>
    Dim enProceso As Boolean = True
    Dim rfcSolicitante As String
    Dim descargando As Boolean = False
    ''' <summary>
    ''' Set only by cmdCancelar and read only in the subCargarDatos loop, after each request
    ''' finishes.
    ''' </summary>
    Dim cancelarDescarga As Boolean = False
    Dim solicitudesDescarga As List(Of DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta)
    Dim mesesPorDescargar As List(Of modCFDIs.PeriodosPendientesDescarga)
    ''' <summary>
    ''' Shared by every SAT call in this form: each call receives the current token and expiry, and
    ''' the returned values replace them.
    ''' </summary>
    Dim token As String
    Dim vigenciaToken As Date

    Private Sub chkAutoDescarga_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoDescarga.CheckedChanged
        If enProceso Then Exit Sub
        ' Stores "Si" or "Man". When the setting is read back, any value other than "Man" counts
        ' as enabled.
        pfrEM_Config_Guardar("SATDesAut", If(chkAutoDescarga.Checked, "Si", "Man"))
    End Sub

    Private Sub frmCFDI_DescargaSAT_Auto_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' descargando is True from the start of subInicializarDescargas until it ends or fails, so
        ' the timer-driven Close cannot interrupt a download.
        If descargando Then
            e.Cancel = True
            MsgBox("EL proceso de descarga está en curso, no es posible cerrar el formulario.")
        End If
    End Sub

    Private Sub chkDescargaAuto_CheckedChanged(sender As Object, e As EventArgs) Handles chkDescargaAuto.CheckedChanged
        If enProceso Then Exit Sub
        pfrEM_Config_Guardar("SATSolAut", If(chkDescargaAuto.Checked, "Si", "Man"))
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        ' Takes effect only when the current request in subCargarDatos finishes. Disabling the
        ' button stops the message from being added twice.
        cancelarDescarga = True
        log.Text &= $"{Environment.NewLine}Cancelando descarga"
        cmdCancelar.Enabled = False
    End Sub

    Private Sub frmCFDI_DescargaSAT_Auto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        frmAP_Menu.tsmi_CFDI_XML_Auto.Checked = True

        token = ""
        ' Starts with an empty token whose expiry is already in the past.
        vigenciaToken = Now.AddDays(-1)
        log.Text = ""
        Me.Visible = True

        Dim sAutomContaDes As String
        sAutomContaDes = pfrEM_Config("CFDIdown")
        ' If the last recorded state is still "Ini", an earlier run started but never wrote an end
        ' state. SATDesAut is then set to "dad", which makes this run skip automatic downloads and
        ' close.
        If sAutomContaDes = "Ini" Then pfrEM_Config_Guardar("SATDesAut", "dad")

        ' Runs synchronously inside Load. The form was made visible above, and the DoEvents calls
        ' let the log and status bar repaint while the work runs.
        subInicializarDescargas()

        ' The checkboxes are enabled only now, so that later user clicks are the only changes that
        ' get saved.
        enProceso = False
        chkAutoDescarga.Enabled = True
        chkDescargaAuto.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Every path that enables Timer1 first sets descargando to False, so the Closing handler
        ' lets this Close go ahead.
        Me.Close()
    End Sub

    Sub subInicializarDescargas()

        frmAP_Menu.ts1.Text = "Descargando CFDIs desde el SAT"
        frmAP_Menu.ts2.Text = "Inicializando"
        Application.DoEvents()

        ' Marks the run as in progress. Each way out overwrites it: Err1 for RFC, Err2 for
        ' connection, Err3 for eFirma, dad for disabled, ssd for no requests, pt for finished and
        ' Err0 for an exception.
        pfrEM_Config_Guardar("CFDIdown", "Ini")

        boCerrarForm = False
        descargando = True
        cancelarDescarga = False
        Try
            log.Text = "Inicializando solicitudes"
            frmAP_Menu.ts2.Text = log.Text
            rfcSolicitante = pfrEM_Campo("RFC").Replace("-", "")

            ' After hyphens are removed, the RFC must be 12 or 13 characters long.
            If Not String.IsNullOrEmpty(rfcSolicitante) AndAlso rfcSolicitante.Length >= 12 AndAlso rfcSolicitante.Length <= 13 Then
                'OK
            Else
                'Error de RFC
                frmAP_Menu.ts2.Text = "RFC incorrecto"
                Application.DoEvents()
                pfrEM_Config_Guardar("CFDIdown", "Err1")
                subSalir()
                Exit Sub
            End If

            If Not Internet.IsConnectedToInternet() Then
                'error de conexion a internet
                frmAP_Menu.ts2.Text = "Sin conexión a Internet"
                Application.DoEvents()
                pfrEM_Config_Guardar("CFDIdown", "Err2")
                subSalir()
                Exit Sub
            End If

            Dim cer As Certificados = pfrEM_eFirma_Actual()
            If cer Is Nothing Then
                'error de eFirma
                frmAP_Menu.ts2.Text = "FIEL incorrecta o inexistente"
                Application.DoEvents()
                pfrEM_Config_Guardar("CFDIdown", "Err3")
                subSalir()
                Exit Sub
            End If

            frmAP_Menu.ts2.Text = "Obtener solicitudes"

            solicitudesDescarga = pfrCFDI_SolicitudesDescargaPendientes(rfcSolicitante)
            frmAP_Menu.ts2.Text = "Obtener solicitudes automáticas"
            Application.DoEvents()

            Dim desAutomatica As String = pfrEM_Config("SATDesAut")
            chkAutoDescarga.Checked = (desAutomatica <> "Man")
            ' "dad" always stops here. "Man" stops only when nothing is pending, so pending
            ' requests are still checked in manual mode. The form closes after 100 ms.
            If desAutomatica = "dad" Or (desAutomatica = "Man" AndAlso (solicitudesDescarga Is Nothing OrElse solicitudesDescarga.Count < 1)) Then
                frmAP_Menu.ts2.Text = "Descargas automáticas desactivadas"
                log.Text &= "Descargas automáticas desactivadas"
                Application.DoEvents()
                boCerrarForm = True
                descargando = False
                Timer1.Enabled = True
                Timer1.Interval = 100
                pfrEM_Config_Guardar("CFDIdown", "dad")
                Exit Sub
            End If


            If solicitudesDescarga Is Nothing OrElse solicitudesDescarga.Count < 1 Then
                frmAP_Menu.ts2.Text = "Sin solicitudes de descarga pendientes"
                log.Text &= $"{Environment.NewLine}Sin solicitudes de descarga pendientes"
                Application.DoEvents()
                ' Nothing is pending, so the code checks whether any request exists at all. With
                ' none, it closes after 5 seconds; otherwise it goes on to create new requests.
                Dim bExisteSol As Long = pfrCFDI_SolicitudesDescarga(rfcSolicitante)
                If bExisteSol = 0 Then
                    frmAP_Menu.ts2.Text = "Sin solicitudes de descarga"
                    log.Text &= $"{Environment.NewLine}Sin solicitudes de descarga"
                    Application.DoEvents()
                    pfrEM_Config_Guardar("CFDIdown", "ssd")
                    boCerrarForm = True
                    descargando = False
                    Timer1.Enabled = True
                    Timer1.Interval = 5000
                    Exit Sub
                End If
            Else
                frmAP_Menu.ts2.Text = $"{solicitudesDescarga.Count} solicitudes de descarga pendientes cargadas"
                log.Text &= $"{Environment.NewLine}{solicitudesDescarga.Count} solicitudes de descarga pendientes cargadas"
                Application.DoEvents()
                ' Verifies or downloads each pending request before any new request is created.
                subCargarDatos()
            End If

            Dim solicitudesAutomaticas As String = pfrEM_Config("SATSolAut")
            ' Set from the stored value while enProceso is still True, so this does not trigger a
            ' save.
            chkDescargaAuto.Checked = (solicitudesAutomaticas <> "Man")
            Application.DoEvents()
            If solicitudesAutomaticas <> "Man" Then

                Dim sUbicacion As String = ""
                pfaUbic("Ubic_DescargaCFDI", sUbicacion, False)
                Dim iPos As Integer
                ' With no configured folder, a default per-RFC folder is used. A configured path
                ' that does not contain the RFC (case-insensitive) gets an RFC subfolder; for
                ' example "D:\XML" becomes "D:\XML\" followed by the RFC.
                If sUbicacion = "" Then
                    sUbicacion = "C:\DalraVia\SAT_Descarga\" & rfcSolicitante & "\"
                Else
                    iPos = InStr(sUbicacion, rfcSolicitante, CompareMethod.Text)
                    If iPos <= 0 Then
                        sUbicacion = IO.Path.Combine(sUbicacion, rfcSolicitante)
                    End If
                End If

                Dim upMonth As Integer = 12
                ' For a past fiscal year, all 12 months are requested. Otherwise only completed
                ' months are: on May 10 of the fiscal year, upMonth is 4, so January to April are
                ' requested.
                If Now.Year <= AP_Ejercicio Then upMonth = Now.Month - 1
                For i = 1 To upMonth
                    subDescargaAutomatica(i, rfcSolicitante, cer, sUbicacion, False)
                Next
                ' The current month gets a partial request only after day 4. On May 10, month 5 is
                ' requested with soloPrimerosDias. In January, upMonth is 0, the loop is skipped
                ' and only this call can run.
                If upMonth < 12 And Now.Day > 4 Then
                    subDescargaAutomatica(upMonth + 1, rfcSolicitante, cer, sUbicacion, True)
                End If


            End If

            log.Text &= $"{Environment.NewLine}{Environment.NewLine} Proceso terminado"
            descargando = False
            ' boCerrarForm is set by subCargarDatos when the eFirma is missing or the user
            ' cancels, and then the form closes after 3 seconds. Otherwise it stays open for 3
            ' minutes so the log can be read.
            If boCerrarForm Then
                Timer1.Enabled = True
                Timer1.Interval = 3000
            Else
                Timer1.Enabled = True
                Timer1.Interval = 180000
            End If
            pfrEM_Config_Guardar("CFDIdown", "pt")
        Catch ex As Exception
            ' Adds the inner exception's message, when there is one, so the message shown carries
            ' the underlying cause.
            Dim sError As String = "Error al descargar los XML desde la plataforma del SAT" & vbCrLf &
                                   "Error: " & ex.Message
            If ex.InnerException IsNot Nothing Then
                sError &= ex.InnerException.Message
            End If
            MsgBox(sError, vbCritical, Me.Text)
            descargando = False
            pfrEM_Config_Guardar("CFDIdown", "Err0")
            subSalir()

            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Ends a run early: it clears descargando so Closing allows the close, and Timer1 closes the
    ''' form after 100 ms.
    ''' </summary>
    Private Sub subSalir()
        boCerrarForm = True
        descargando = False
        Timer1.Enabled = True
        Timer1.Interval = 100
    End Sub

    ''' <summary>
    ''' Goes through solicitudesDescarga. Requests without a package id are verified and those with
    ''' one are downloaded; each result is saved, and downloaded but not unpacked files are unpacked
    ''' and loaded. Finally frmAP_Menu.timerDescargasSAT is set for the earliest re-verification
    ''' time.
    ''' </summary>
    Private Sub subCargarDatos()
        'Obtener del sat

        Dim cer As Certificados = pfrEM_eFirma_Actual()
        If cer Is Nothing Then
            boCerrarForm = True
            log.Text &= $"{Environment.NewLine}No se ha cargado la eFirma para la verificación de solicitudes de descarga"
            Exit Sub
        End If


        Dim sUbic As String = ""
        pfaUbic("Ubic_DescargaCFDI", sUbic, False)
        Dim iPos As Integer
        If sUbic = "" Then
            sUbic = "C:\DalraVia\SAT_Descarga\" & rfcSolicitante & "\"
        Else
            iPos = InStr(sUbic, rfcSolicitante, CompareMethod.Text)
            If iPos <= 0 Then
                sUbic = IO.Path.Combine(sUbic, rfcSolicitante)
            End If
        End If

        ' Pending requests are processed with their own stored date ranges, so no first-days
        ' window applies here.
        Dim soloPrimerosDias As Boolean = False
        Dim contrasenaSerie As String = pfrEM_Config("CSD64")
        Dim seriesCSD As Boolean = (pfrEM_Config("CSDse") = "Si")

        Application.DoEvents()
        ' Starts two days ahead and is lowered to the earliest future nuevaVerificacion among
        ' requests not yet downloaded.
        Dim Actualizacion As Date = Today.AddDays(2)
        For Each Sol As DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta In solicitudesDescarga
                If Not Sol.descargado Then
                    log.Text &= $"{Environment.NewLine}Solicitud existente: {Sol.idSolicitud}, procesando verificación"
                    Application.DoEvents()
                    Sol.log = New Text.StringBuilder
                    If String.IsNullOrEmpty(Sol.idPaquete) Then
                        ' Sol is replaced by the returned result, which carries the new state,
                        ' log, token and expiry used below.
                        Sol = DescargaCFDI.SAT_DescargaCFDI.VerificiónDescarga(Sol, cer.bCer, cer.bKey, cer.Contrasena, rfcSolicitante, Sol.solicitaEmitidos, Sol.fechaInicio, Sol.fechaFinal, token, vigenciaToken, sUbic, soloPrimerosDias, contrasenaSerie, seriesCSD)
                    Else
                        Sol = DescargaCFDI.SAT_DescargaCFDI.DescargaSolicitud(Sol, cer.bCer, cer.bKey, cer.Contrasena, rfcSolicitante, Sol.solicitaEmitidos, Sol.fechaInicio, Sol.fechaFinal, token, vigenciaToken, sUbic, soloPrimerosDias, contrasenaSerie, seriesCSD)
                    End If
                    If Not Sol.descargado And Sol.nuevaVerificacion > Now Then
                        If Actualizacion > Sol.nuevaVerificacion Then
                            Actualizacion = Sol.nuevaVerificacion
                        End If
                    End If
                    ' Passes the token on, so the next request in the loop reuses it.
                    token = Sol.token
                    vigenciaToken = Sol.vigenciaToken
                Else
                    Sol.log = New Text.StringBuilder
                    Sol.log.AppendLine("Datos ya descargados")
                End If
                Sol.log.AppendLine($"Fecha de la solicitud original: {pffFecha(Sol.fechaSolicitud, "FSL-HM", True)}")
                log.Text &= Sol.log.ToString
                Application.DoEvents()
                ' Saved before the status is reported, so the verification or download result is
                ' stored even if unpacking below throws.
                pfrCFDI_SolicitudDescarga_Guardar(Sol)
                If Sol.descargado And Sol.descompactado Then
                    log.Text &= $"{Environment.NewLine}Los archivos ya fueron descargados y descompactados"
                Else
                    If Not String.IsNullOrEmpty(Sol.idSolicitud) Then
                        If DescargaCFDI.SAT_DescargaCFDI.SolicitudRechazada(Sol.VSD_EstadoSolicitud) Then
                            log.Text &= $"{Environment.NewLine}Solicitud rechazada"
                        Else
                            If Not Sol.descargado Then
                                Sol.log.AppendLine(DescargaCFDI.SAT_DescargaCFDI.EstadoSolicitud(Sol.VSD_EstadoSolicitud, "EstadoSolicitud"))
                                If String.IsNullOrEmpty(Sol.idPaquete) Then
                                    ' States "1" and "2" get no in-process note; any other state
                                    ' of a request without a package is reported as still being
                                    ' processed.
                                    If Sol.VSD_EstadoSolicitud <> "1" And Sol.VSD_EstadoSolicitud <> "2" Then
                                        Sol.log.Append(", la solicitud está en proceso, será necesario verificarla más tarde para saber si ha sido aprobada")
                                    End If
                                Else
                                    Sol.log.AppendLine("Existe idPaquete pero no se ha descargado información")
                                End If
                            ElseIf Not Sol.descompactado Then
                                pfrCFDI_SolicitudesDescargaPendientes_DescompactarArchivosYCargar(Sol)
                            End If
                        End If
                    Else
                        Sol.log.AppendLine($"No ha sido posible realizar la solicitud al SAT")
                    End If
                End If
                Application.DoEvents()
                ' Returning here also skips scheduling the menu timer at the end of the method.
                If cancelarDescarga Then
                    boCerrarForm = True
                    log.Text &= $"{Environment.NewLine}Descarga cancelada por el usuario"
                    Exit Sub
                End If
            Next

        ' For example, with Actualizacion 90 minutes ahead, the value is 5400 seconds and the
        ' interval is 5,400,000 ms. Math.Max keeps the interval at least 1 second when the time
        ' has passed.
        Dim iSeg As Integer = Math.Max(1, CInt((Actualizacion - Now).TotalSeconds))
        frmAP_Menu.timerDescargasSAT.Interval = iSeg * 1000
        frmAP_Menu.timerDescargasSAT.Enabled = True
        frmAP_Menu.ts1.Text = ""
        frmAP_Menu.ts2.Text = ""
    End Sub

    ''' <summary>
    ''' Handles one month of AP_Ejercicio, emitted then received. A new SAT request is made only
    ''' when the month's state is NoDescargados or Rechazada, and the result is then saved, unpacked
    ''' or logged.
    ''' </summary>
    Private Sub subDescargaAutomatica(iMes As Integer, sRFC As String, ByVal cer As Certificados, ByVal sUbic As String, soloPrimerosDias As Boolean)

        Dim solicitudDescargaInicial As DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta = New DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta
        Dim fechaInicio As Date = New Date(AP_Ejercicio, iMes, 1)
        ' The partial window runs from three days before the 1st to the 3rd; for iMes 5, that is
        ' April 28 to May 3. For iMes 1, the window starts in the previous year.
        If soloPrimerosDias Then fechaInicio = (New Date(AP_Ejercicio, iMes, 1)).AddDays(-3)
        ' A full month ends on its last day, so February 2024 runs from the 1st to the 29th.
        Dim fechaFinal As Date = New Date(AP_Ejercicio, iMes, If(soloPrimerosDias, 3, Date.DaysInMonth(AP_Ejercicio, iMes)))
        Dim EstadoDesc As modCFDIs.EstadoMesDescarga
        Dim iRes As Integer = 0
        'revisar si existe solicitud de Desacarga
        'revisar si la solicitd fue rechazada
        'revisar si Esta solicitda o Recibidas
        Dim contrasenaSerie As String = pfrEM_Config("CSD64")
        Dim seriesCSD As Boolean = (pfrEM_Config("CSDse") = "Si")

        For d = 0 To 1 '0=Emitidos, 1= Recibidos
            Dim bEmitidos As Boolean = (d = 0)
            EstadoDesc = pfrCFDI_EstadoSolicitudDescarga(sRFC, bEmitidos, AP_Ejercicio, iMes.ToString("00"), fechaInicio, fechaFinal, iRes)
            ' Any other state (requested, downloaded and so on) skips this direction, so the same
            ' month is not requested twice.
            If EstadoDesc <> modCFDIs.EstadoMesDescarga.NoDescargados _
            And Not (EstadoDesc = modCFDIs.EstadoMesDescarga.Rechazada) Then
                Continue For
            End If

            '- Se solicita la descarga
            solicitudDescargaInicial = DescargaCFDI.SAT_DescargaCFDI.SolicitudDescarga(cer.bCer, cer.bKey, cer.Contrasena, sRFC, bEmitidos, fechaInicio, fechaFinal, sUbic, False, iRes, token, vigenciaToken, contrasenaSerie, seriesCSD)
            ' The new token and expiry are kept for the next direction and the next month.
            token = solicitudDescargaInicial.token
            vigenciaToken = solicitudDescargaInicial.vigenciaToken
            solicitudDescargaInicial.log.AppendLine($"Generando solicitud: {AP_Ejercicio} {iMes.ToString("00")} {If(bEmitidos, "Emitidos", "Recibidos")}")
            If solicitudDescargaInicial.descargado Then
                If Not solicitudDescargaInicial.descompactado Then
                    pfrCFDI_SolicitudesDescargaPendientes_DescompactarArchivosYCargar(solicitudDescargaInicial)
                End If
            Else
                ' Only a request that SAT gave an id is saved, so it can be picked up as pending
                ' on a later run.
                If Not String.IsNullOrEmpty(solicitudDescargaInicial.idSolicitud) Then
                    pfrCFDI_SolicitudDescarga_Guardar(solicitudDescargaInicial)
                    If DescargaCFDI.SAT_DescargaCFDI.SolicitudRechazada(solicitudDescargaInicial.VSD_EstadoSolicitud) Then
                        solicitudDescargaInicial.log.AppendLine("Solicitud rechazada")
                    Else
                        If Not solicitudDescargaInicial.descargado Then
                            solicitudDescargaInicial.log.AppendLine(DescargaCFDI.SAT_DescargaCFDI.EstadoSolicitud(solicitudDescargaInicial.VSD_EstadoSolicitud, "EstadoSolicitud"))
                            If String.IsNullOrEmpty(solicitudDescargaInicial.idPaquete) Then
                                If solicitudDescargaInicial.VSD_EstadoSolicitud <> "1" And solicitudDescargaInicial.VSD_EstadoSolicitud <> "2" Then
                                    solicitudDescargaInicial.log.Append(", la solicitud está en proceso, será necesario verificarla más tarde para saber si ha sido aprobada")
                                End If
                            Else
                                solicitudDescargaInicial.log.AppendLine("Existe idPaquete pero no se ha descargado información")
                            End If
                        ElseIf Not solicitudDescargaInicial.descompactado Then
                            pfrCFDI_SolicitudesDescargaPendientes_DescompactarArchivosYCargar(solicitudDescargaInicial)
                        End If
                    End If
                Else
                    solicitudDescargaInicial.log.AppendLine($"No ha sido posible realizar la solicitud al SAT")
                End If
            End If
            ' The request's full log, including the "Generando solicitud" line, is appended to the
            ' form's log for each direction that made a request.
            log.Text &= Environment.NewLine & solicitudDescargaInicial.log.ToString
        Next
    End Sub

End Class

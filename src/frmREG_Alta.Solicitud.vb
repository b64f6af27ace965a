' Polls a remote service for approval of a usage request, and copies installation settings between
' two registry keys. subVerificarSolicitud throttles server calls by the seconds since
' fVerificacion, clamped by iVerificacion. A reply holding a 21-character code fills the five code
' boxes and hands off to subValidarAutoriza; other replies only update lbEnEspera or end the
' waiting state. subActualizarDatos copies company values into the writable key, stamps the
' install date and adds a desktop shortcut when one is missing.
Imports System.IO
Imports Microsoft.Win32

Partial Public Class frmREG_Alta
    Inherits Form

#Region "Solicitud de autorización"
    Private Sub subVerificarSolicitud(soloVerificar As Boolean)
        boEnProceso = True

        Dim msgInicializarDatos As String = "Error al cargar los datos iniciales de la solicitud de uso. Paso # TR-CB"

        ' Validar si es posible el proceso
        If validando Then Exit Sub

        ' Si la validación se realizó hace más de un día, requerir nuevamente la revisión/autorización.
        Dim iSegundosDesdeValidacion As Integer
        ' A check date before 2024 or more than a day old is treated as 10000 seconds, which
        ' exceeds any clamped interval, so a request is sent.
        If fVerificacion < New Date(2024, 1, 1) Or
            DateDiff("d", fVerificacion, Date.Now) > 1 Then
            iSegundosDesdeValidacion = 10000
        Else
            iSegundosDesdeValidacion = DateDiff("s", fVerificacion, Date.Now)
        End If

        ' La verificación debe hacerse a intervalos de entre 3 y 120 segundos
        If iVerificacion < 3 Then iVerificacion = 3
        If iVerificacion > 120 Then iVerificacion = 120

        ' For example, with iVerificacion = 10 and 12 seconds elapsed, a request goes out; with 8
        ' seconds elapsed, nothing is sent.
        If iSegundosDesdeValidacion >= iVerificacion Then
            msgInicializarDatos = "Error al cargar los datos iniciales de la solicitud de uso. Paso # TR-Cd"
            Dim objAC As New modACE_WS
            Dim Datos As DatosSolicitud = subCrearSolicitud()
            Dim DatosAdjuntos As New DatosConAdjuntos With {.Data1 = Nothing, .Data2 = Nothing, .Data3 = Nothing, .Data4 = Nothing}
            Dim response As RespuestaDeviceValidar = objAC.ACE_Solicitud(Datos, DatosAdjuntos, True, True)
            '*** Evaluar la respuesta del servidor
            If response.Code < 100 Then
                MsgBox("Error al enviar la solicitud al servidor de DalraVia" & vbCrLf & String.Format("{0} - {1}", response.Code, response.Response), vbCritical, "Envío de solicitud al servidor de DalraVia")
                enEsperaAutoriza = False
                subEnEsperaAutoriza(False)
                Exit Sub
            ElseIf response.Code > 100 And response.Code < 300 Then
                lbEnEspera.Text = response.Response
                Dim strCodigoAutoriza As String = response.CompanyId
                If strCodigoAutoriza IsNot Nothing AndAlso Not String.IsNullOrEmpty(strCodigoAutoriza) Then
                    ' Split the 21 characters as 1-4, 5-8, 9-12, 13-16 and 17-21 across the five
                    ' boxes.
                    If strCodigoAutoriza.Length = 21 Then
                        txCodAuto1.Text = Mid(strCodigoAutoriza, 1, 4)
                        txCodAuto2.Text = Mid(strCodigoAutoriza, 5, 4)
                        txCodAuto3.Text = Mid(strCodigoAutoriza, 9, 4)
                        txCodAuto4.Text = Mid(strCodigoAutoriza, 13, 4)
                        txCodAuto5.Text = Mid(strCodigoAutoriza, 17)
                        ' Validar el codigo de autorizacion
                        subValidarAutoriza()
                        ' Return here, so fVerificacion keeps its old value.
                        Exit Sub
                    End If
                End If
            ElseIf Not response.Code < 300 Then
                ' The server's EN_Code can only lengthen the interval, and the next call clamps it
                ' back to at most 120.
                If response.EN_Code > iVerificacion Then iVerificacion = response.EN_Code
                If lbEnEspera.Text <> response.EN_Response Then lbEnEspera.Text = response.EN_Response
            Else
                If lbEnEspera.Text <> response.Response Then lbEnEspera.Text = response.Response
            End If
            ' Restart the interval from now, and zero the elapsed time so the cancel check below
            ' does not fire.
            fVerificacion = Date.Now
            iSegundosDesdeValidacion = 0
        End If

        ' Reached above 60 only when no request was sent. For example, with iVerificacion = 120
        ' and 90 seconds elapsed, the wait is cancelled.
        If iSegundosDesdeValidacion > 60 Then
            ' Cancelar estatus de solicitud procesada
            enEsperaAutoriza = False
            subEnEsperaAutoriza(False)
        End If

        boEnProceso = False
    End Sub

    ' Actualizar los datos de la configuración de la empresa en base
    Private Sub subActualizarDatos()
        ' The target key is opened for writing; the source key is read-only and required.
        Dim objKeyA As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", True)
        Dim objKeyB As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\" & "ZenroRel" & "_100", False)

        If objKeyB Is Nothing Then Exit Sub

        Dim vValor As Object = objKeyB.GetValue("Ubicacion")
        Dim boTienePath As Boolean = False
        If String.IsNullOrEmpty(vValor) Then
            vValor = Application.StartupPath
            ' Mantener 2 instalaciones
            If ((Not InStr(vValor.ToString, "DalraVia\Contabilidad\", CompareMethod.Text)) <> 0) Then Exit Sub
            boTienePath = True
        End If

        ' Agregar TipoSeguridad al registro del Sistema.
        Dim strValor As String
        ' Choose is 1-based, so indices 6 to 21 copy the 16 names from RegistradoA through
        ' Opc_Excel.
        For intIndice As Integer = 6 To 21
            strValor = Choose(intIndice, "DB_Ubicacion", "TipoSeguridad", "Solicitud", "Autorizacion", "FechaSolicitud", "RegistradoA", "RFC",
                              "Calle", "NoExt", "NoInt", "Colonia", "Municipio", "Ciudad", "Estado", "CP", "Telefono", "Correo",
                              "Giro", "Contacto", "Distribuidor", "Opc_Excel")
            vValor = If(boTienePath Or
                        strValor = "Autorizacion" Or
                        strValor = "Solicitud",
                            "", objKeyB.GetValue(strValor))
            ' Missing values are stored as empty strings, because RegistryKey.SetValue rejects
            ' Nothing.
            If vValor Is Nothing Then vValor = ""
            objKeyA.SetValue(strValor, vValor)
        Next

        objKeyA.SetValue("FechaInstalacion", pffFecha(Date.Today, "FSL", True))

        'Crear el acceso directo en el escritorio si no existe
        Dim strFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        ' 2026.0 formats as "2026", giving "ZenroRel 2026.lnk".
        Dim strArchivo As String = String.Format("{0}.lnk", String.Format("{0} {1}", "ZenroRel", 2026.0))
        Dim strFullPath As String = Path.Combine(strFolder, strArchivo)
        Dim strAppPath As String = Path.Combine(AP_Ubicacion, "ZenroRel2026.exe")

        ' The shortcut is created only when none exists and the executable is present under
        ' AP_Ubicacion.
        If (Not System.IO.File.Exists(strFullPath) AndAlso System.IO.File.Exists(strAppPath)) Then
            pfwAccesoDirecto(strFullPath, strAppPath)
        End If
    End Sub
#End Region

End Class

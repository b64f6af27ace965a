' Stand-in for the maker's SAT bulk-download client DescargaCFDI.SAT_DescargaCFDI (SAT "descarga
' masiva": authenticate, request, verify, download). The SAT's service can't be had: requests are
' answered from the folder of CFDI XML files that stands for the SAT's records (SAT_Registros.vb,
' setting SAT_Carpeta). A request for an RFC, issued or received, and a date range (by the CFDI's
' Fecha) is accepted ("1", 5000) when some CFDI matches and rejected ("5", 5004) when none does.
' A verification before nuevaVerificacion (10 s after the request) answers "2" (in process), later
' "3" (finished) with a package id and the count; the download writes a zip of the matching XML
' files under the caller's folder. The token (valid 5 minutes) is carried between calls; every
' call fills the log. Nothing is canned and no outside address is called.
Imports System.IO
Imports System.IO.Compression

Namespace DescargaCFDI

    Public Class SAT_DescargaCFDI

        Public Class SolicitudDescargaRespuesta
            Public idSolicitud As String = "", rfcSolicitante As String = "", ejercicio As String = "", mes As String = ""
            Public idPaquete As String = "", archivoDescarga As String = ""
            Public VSD_Mensaje As String = "", VSD_EstadoSolicitud As String = "", VSD_CodEstatus As String = ""
            Public VSD_CodigoEstadoSolicitud As String = "", VSD_NumeroCFDIs As String = ""
            Public solicitaEmitidos As Boolean, descargado As Boolean, descompactado As Boolean
            Public fechaSolicitud As Date = Now, fechaInicio As Date, fechaFinal As Date
            Public nuevaVerificacion As Date = Now, fechaVerificacion As Date = Now, vigenciaToken As Date = Now
            Public token As String = ""
            Public log As New System.Text.StringBuilder
        End Class

        Private Shared Function Coincidencias(rfc As String, emitidos As Boolean, fInicio As Date, fFin As Date) As List(Of SAT_Registro)
            Return SAT_Registro.Leer().Where(Function(c) String.Equals(If(emitidos, c.RfcEmisor, c.RfcReceptor), rfc, StringComparison.OrdinalIgnoreCase) _
                                                 AndAlso c.Fecha.Date >= fInicio.Date AndAlso c.Fecha.Date <= fFin.Date).ToList
        End Function

        Private Shared Sub Autenticar(sol As SolicitudDescargaRespuesta, token As String, vigenciaToken As Date)
            If String.IsNullOrEmpty(token) OrElse Now >= vigenciaToken Then
                sol.token = Guid.NewGuid.ToString("N") : sol.vigenciaToken = Now.AddMinutes(5)
                sol.log.AppendLine("Autenticación: token nuevo, vigente hasta " & sol.vigenciaToken.ToString("HH:mm:ss"))
            Else
                sol.token = token : sol.vigenciaToken = vigenciaToken
            End If
        End Sub

        Private Shared Sub Rechazar(sol As SolicitudDescargaRespuesta)
            sol.VSD_EstadoSolicitud = "5" : sol.VSD_CodEstatus = "5004" : sol.VSD_CodigoEstadoSolicitud = "5004"
            sol.VSD_Mensaje = "No se encontró la información" : sol.VSD_NumeroCFDIs = "0"
            sol.log.AppendLine("Solicitud " & sol.idSolicitud & ": 5004 No se encontró la información")
        End Sub

        Public Shared Function SolicitudDescarga(bCer As Byte(), bKey As Byte(), contrasena As String, rfc As String, emitidos As Boolean,
                                                 fInicio As Date, fFin As Date, ubicacion As String, bitacora As Boolean, iSolicitud As Integer,
                                                 token As String, vigenciaToken As Date, csd64 As String, csdSe As Boolean) As SolicitudDescargaRespuesta
            Dim sol As New SolicitudDescargaRespuesta With {.rfcSolicitante = rfc, .solicitaEmitidos = emitidos, .fechaInicio = fInicio, .fechaFinal = fFin,
                                                             .ejercicio = fInicio.ToString("yyyy"), .mes = fFin.ToString("MM")}
            Autenticar(sol, token, vigenciaToken)
            sol.idSolicitud = Guid.NewGuid.ToString
            sol.nuevaVerificacion = sol.fechaSolicitud.AddSeconds(10)
            sol.log.AppendLine(String.Format("Solicitud de descarga {0} {1} del {2:yyyy-MM-dd} al {3:yyyy-MM-dd}: {4}",
                                             rfc, If(emitidos, "emitidos", "recibidos"), fInicio, fFin, sol.idSolicitud))
            If Coincidencias(rfc, emitidos, fInicio, fFin).Count = 0 Then
                Rechazar(sol)
            Else
                sol.VSD_EstadoSolicitud = "1" : sol.VSD_CodEstatus = "5000" : sol.VSD_CodigoEstadoSolicitud = "5000"
                sol.VSD_Mensaje = "Solicitud Aceptada"
                sol.log.AppendLine("5000 Solicitud Aceptada")
            End If
            Return sol
        End Function

        Public Shared Function VerificiónDescarga(sol As SolicitudDescargaRespuesta, bCer As Byte(), bKey As Byte(), contrasena As String, rfc As String,
                                                  emitidos As Boolean, fInicio As Date, fFin As Date, token As String, vigenciaToken As Date,
                                                  ubicacion As String, bitacora As Boolean, csd64 As String, csdSe As Boolean) As SolicitudDescargaRespuesta
            If sol.log Is Nothing Then sol.log = New System.Text.StringBuilder
            Autenticar(sol, token, vigenciaToken)
            sol.fechaVerificacion = Now
            Dim n = Coincidencias(rfc, emitidos, fInicio, fFin).Count
            If n = 0 Then
                Rechazar(sol)
            ElseIf Now < sol.nuevaVerificacion Then
                sol.VSD_EstadoSolicitud = "2" : sol.VSD_CodigoEstadoSolicitud = "5000" : sol.VSD_Mensaje = "Solicitud en proceso"
                sol.log.AppendLine("Verificación " & sol.idSolicitud & ": en proceso, verificar después de " & sol.nuevaVerificacion.ToString("HH:mm:ss"))
            Else
                sol.VSD_EstadoSolicitud = "3" : sol.VSD_CodEstatus = "5000" : sol.VSD_CodigoEstadoSolicitud = "5000"
                sol.VSD_Mensaje = "Solicitud Aceptada" : sol.VSD_NumeroCFDIs = n.ToString
                sol.idPaquete = sol.idSolicitud & "_01" : sol.nuevaVerificacion = Now.AddSeconds(10)
                sol.log.AppendLine(String.Format("Verificación {0}: terminada, {1} CFDIs, paquete {2}", sol.idSolicitud, n, sol.idPaquete))
            End If
            Return sol
        End Function

        Public Shared Function DescargaSolicitud(sol As SolicitudDescargaRespuesta, bCer As Byte(), bKey As Byte(), contrasena As String, rfc As String,
                                                 emitidos As Boolean, fInicio As Date, fFin As Date, token As String, vigenciaToken As Date,
                                                 ubicacion As String, bitacora As Boolean, csd64 As String, csdSe As Boolean) As SolicitudDescargaRespuesta
            If sol.log Is Nothing Then sol.log = New System.Text.StringBuilder
            Autenticar(sol, token, vigenciaToken)
            Try
                Directory.CreateDirectory(ubicacion)
                Dim sZip = Path.Combine(ubicacion, sol.idPaquete & ".zip")
                If File.Exists(sZip) Then File.Delete(sZip)
                Using z = ZipFile.Open(sZip, ZipArchiveMode.Create)
                    For Each c In Coincidencias(rfc, emitidos, fInicio, fFin)
                        z.CreateEntryFromFile(c.Archivo, c.UUID.ToUpperInvariant & ".xml")
                    Next
                End Using
                sol.archivoDescarga = sZip : sol.descargado = True
                sol.log.AppendLine("Paquete descargado: " & sZip)
            Catch ex As Exception
                sol.log.AppendLine("Error al descargar el paquete " & sol.idPaquete & ": " & ex.Message)
            End Try
            Return sol
        End Function

        Public Shared Function SolicitudRechazada(estado As String) As Boolean
            Return estado = "4" Or estado = "5" Or estado = "6" Or estado = "5008"
        End Function

        Public Shared Function EstadoSolicitud(code As String, catalogo As String) As String
            Select Case code
                Case "1" : Return "Estado de la solicitud: Aceptada"
                Case "2" : Return "Estado de la solicitud: En proceso"
                Case "3" : Return "Estado de la solicitud: Terminada"
                Case "4" : Return "Estado de la solicitud: Error"
                Case "5" : Return "Estado de la solicitud: Rechazada"
                Case "6" : Return "Estado de la solicitud: Vencida"
                Case Else : Return "Estado de la solicitud: " & code
            End Select
        End Function
    End Class

End Namespace

' Stand-ins for two small outside helpers (WinInet-style on Windows).
' Internet.IsConnectedToInternet: the only "internet" the program uses is the SAT, whose stand-in
' is the records folder, so it answers whether that folder is reachable.
Public Class Internet
    Public Shared Function IsConnectedToInternet() As Boolean
        Return Directory.Exists(SAT_Registro.Carpeta())
    End Function
End Class

' CookieReader.GetCookie: cookies of the embedded browser (IE store); there is none on this
' runtime (WebBrowser has no engine), so no cookie.
Public Class CookieReader
    Public Shared Function GetCookie(url As String) As String
        Return ""
    End Function
End Class

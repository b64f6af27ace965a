Imports System.Net.Http
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json

Public Class modACE_WS
    ' Licence server from the settings (My.Settings.Licencias_Servidor), default servicio-licencias.example/
    Private ReadOnly url_ace As String = "https://" & My.Settings.Licencias_Servidor
    ''' <summary>
    ''' Both base URLs are built once per instance from the setting. ACE_Solicitud appends route
    ''' names to them directly, so the setting must end with "/".
    ''' </summary>
    Private ReadOnly url_ace_http As String = "http://" & My.Settings.Licencias_Servidor

    ''' <summary>
    ''' Posts a device authorization request and blocks until the reply arrives. It returns the
    ''' server's deserialized reply, or a locally built reply with Code 99 when the HTTP status is
    ''' not successful. The verifica flag chooses between the two routes.
    ''' </summary>
    Public Function ACE_Solicitud(solicitud As DatosSolicitud, adjuntos As DatosConAdjuntos, boHttps As Boolean, verifica As Boolean) As RespuestaDeviceValidar
        Dim ejecuta As String
        Dim lineas As DateTime
        ejecuta = ""
        lineas = DateTime.Now
        Dim apiurl As String = url_ace
        If boHttps Then apiurl = url_ace_http
        If verifica Then apiurl &= "AuthDevices/SolicitaVerifica" Else apiurl &= "AuthDevices/Solicita"
        Dim cliente = New HttpClient()
        cliente.BaseAddress = New Uri(apiurl)
        Dim cod = Encoding.UTF8
        ' The request is sent wrapped: solicitud is serialized to JSON, its UTF-8 bytes replace
        ' the caller's adjuntos.Data0, and adjuntos becomes the body. Newtonsoft writes byte
        ' arrays as base64 strings.
        Dim cadenaJson = JsonConvert.SerializeObject(solicitud)
        Dim bytesJson = cod.GetBytes(cadenaJson)
        adjuntos.Data0 = bytesJson
        cadenaJson = JsonConvert.SerializeObject(adjuntos)
        bytesJson = Encoding.[Default].GetBytes(cadenaJson)
        ' ejecuta collects the elapsed seconds since the start of each stage. It reaches the
        ' caller only on the failure path, through Response.
        ejecuta = String.Format("Cargar contenido: {0}", (DateTime.Now - lineas).TotalSeconds)
        Dim contenido = New StringContent(Encoding.UTF8.GetString(bytesJson), Encoding.UTF8, "application/json")
        ' Result blocks the calling thread. A failed request, such as a network error, throws here
        ' as an AggregateException, and this method does not catch it.
        Dim res = cliente.PostAsync(apiurl, contenido).Result
        Dim respuesta As New RespuestaDeviceValidar
        If (res.IsSuccessStatusCode) Then
            ejecuta &= String.Format(", Respuesta recibida: {0}", (DateTime.Now - lineas).TotalSeconds)
            Dim responseJson = res.Content.ReadAsStringAsync()
            responseJson.Wait()
            respuesta = JsonConvert.DeserializeObject(Of RespuestaDeviceValidar)(responseJson.Result)
            ejecuta &= String.Format(", Respuesta convertida: {0}", (DateTime.Now - lineas).TotalSeconds)
        Else
            Dim responseJson = res.Content.ReadAsStringAsync()
            responseJson.Wait()
            If responseJson IsNot Nothing Then
                ejecuta &= String.Format(", Respuesta convertida: {0}", (DateTime.Now - lineas).TotalSeconds)
                ejecuta = String.Format("Error: {0}, {1}", responseJson.Result, ejecuta)
            End If

            ' Code 99 with DeviceKey "-" marks a failure reply. Response then holds the server's
            ' error body followed by the timings.
            respuesta.Code = 99
            respuesta.Response = ejecuta
            respuesta.DeviceKey = "-"
        End If

        Return respuesta
    End Function

    ''' <summary>
    ''' Builds a key from a "CExp" prefix, then a timestamp and a marker ("s" or "-"), then random
    ''' characters up to a fixed length. For request-only keys, the prefix is followed by a year,
    ''' then the RFC without dashes (or sRegistradoA when the RFC is blank or "-"), then "s". Any
    ''' runtime error jumps to the handler, which returns "".
    ''' </summary>
    Public Function pfrACE_WS_DeviceKey(sRegistradoA As String, sRFC As String, sSolicitud As String, sAutoriza As String, soloSolicitud As Boolean) As String
        Dim pos, lin, rNVL As Long
        Dim sRegresa As String = "CExp"

        On Error GoTo pfrACE_WS_DeviceKey_Err
        Dim sCar As String
        Dim bSol As Boolean
        If soloSolicitud Then
            bSol = False
            sRegresa &= Format(2026, "0000") & "."
            Dim sRFCtmp As String = modACE_Comun.CS_QuitarGuiones(Trim(sRFC))
            If sRFCtmp = "" Or sRFCtmp = "-" Then
                sRFCtmp = sRegistradoA
            End If
            sRegresa &= sRFCtmp & "s"
        End If

        sRegresa &= Format(Now, "yyyymmddhhnnss") & If(soloSolicitud, "s", "-")
        lin = Len(sRegresa)
        pos = lin + 1

        ' nvl is the target total length. If the prefix is already that long, the loop runs zero
        ' times.
        Dim nvl As Long = If(soloSolicitud, 48, 23)

        ' Example without soloSolicitud and a 19-character prefix: positions 20 to 23 are filled.
        ' Even positions 20 and 22 take characters from sSolicitud, and odd positions 21 and 23
        ' take them from sAutoriza. With soloSolicitud, every added character comes from
        ' sSolicitud.
        For pos = pos To nvl
            bSol = pos Mod 2 = 0 Or soloSolicitud
            ' rNVL is a 1-based index in 1..19 for sSolicitud or 1..20 for sAutoriza. Mid returns
            ' "" when the source is shorter than the index, so short sources leave the key shorter
            ' than nvl.
            rNVL = NumeroAleatorio(If(bSol, 19, 20)) + 1
            If rNVL < 1 Then
                rNVL = 1
            ElseIf rNVL > If(bSol, 19, 20) Then
                rNVL = If(bSol, 19, 20)
            End If
            If bSol Then
                sRegresa &= Mid(sSolicitud, rNVL, 1)
            Else
                sRegresa &= Mid(sAutoriza, rNVL, 1)
            End If
        Next pos
        Return sRegresa

pfrACE_WS_DeviceKey_Err:
        Dim sErrDesc As String
        sErrDesc = "Error al cargar DeviceKey, " & pos & " - " & rNVL & " - " & bSol
        Return ""

    End Function

    ''' <summary>
    ''' Returns a uniformly distributed value in 0..maximo-1 from a cryptographic generator. maximo
    ''' must be positive, because a zero divisor throws.
    ''' </summary>
    Private Shared Function NumeroAleatorio(maximo As Integer) As Integer
        Dim buffer(3) As Byte
        ' limite is the largest multiple of maximo that fits, and draws at or above it are
        ' rejected. Example for maximo 20: 4294967295 Mod 20 is 15, so limite is 4294967280 and
        ' the top 16 values are redrawn, which makes every remainder equally likely.
        Dim limite As UInteger = UInteger.MaxValue - (UInteger.MaxValue Mod CUInt(maximo))
        Dim valor As UInteger
        Using rng As New RNGCryptoServiceProvider()
            Do
                rng.GetBytes(buffer)
                valor = BitConverter.ToUInt32(buffer, 0)
            Loop While valor >= limite
        End Using
        Return CInt(valor Mod CUInt(maximo))
    End Function


End Class

''' <summary>
''' Request payload serialized to JSON by ACE_Solicitud. Newtonsoft writes each public field under
''' its own name.
''' </summary>
Public Class DatosSolicitud
    Public RegistradoA As String
    Public Rfc As String
    Public RegimenFiscal As String
    Public Cp As String
    Public AppId As String
    Public Version As Double
    Public DeviceId As String
    Public DeviceIdS As String
    Public DeviceIdSAnt As String
    Public TipoSolicitud As String
    Public Solicitud As String
    Public DatoSolicitud As String
    Public Mensaje As String
    Public Equipo As String
    Public datosSolicitaInfoAdd As DatosSolicitaInfoAdd
    Public datosSolicitaPago As DatosSolicitaPago
    Public datosSolicitaFacturarA As DatosSolicitaFacturarA
End Class

Public Class DatosSolicitaPago
    Public Distribuidor As String
    Public FormaPago As String
    Public FechaFact As String
    Public NumeroFact As String
    Public ImpFact As Double
    Public TipoImagen As String
    Public TipoImagen2 As String
    Public TipoImagen3 As String
    Public TipoImagen4 As String
End Class

Public Class DatosSolicitaInfoAdd
    Public Calle As String
    Public NoExt As String
    Public NoInt As String
    Public Colonia As String
    Public Municipio As String
    Public Ciudad As String
    Public Estado As String
    Public Cp As String
    Public Telefono As String
    Public Correo As String
    Public Giro As String
    Public Responsable As String
End Class
Public Class DatosSolicitaFacturarA
    Public RegistradoA As String
    Public Rfc As String
    Public RegimenFiscal As String
    Public Cp As String
    Public Correo As String
End Class

''' <summary>
''' ACE_Solicitud overwrites Data0 with the serialized request, and Data1 to Data4 are sent as the
''' caller set them.
''' </summary>
Public Class DatosConAdjuntos
    Public Data0 As Byte()
    Public Data1 As Byte()
    Public Data2 As Byte()
    Public Data3 As Byte()
    Public Data4 As Byte()
End Class

''' <summary>
''' Filled from the server's JSON on success. On HTTP failure, only Code, Response and DeviceKey are
''' set, and the other fields keep their defaults.
''' </summary>
Public Class RespuestaDeviceValidar
    Public Code As Integer
    Public Response As String

    Public DeviceKey As String
    Public EM_Code As Integer
    Public EM_Response As String
    Public CompanyId As String
    Public EN_Code As Integer
    Public EN_Response As String
End Class

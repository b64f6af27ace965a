' Stand-in for the maker's licence server (modACE_WS: AuthDevices/Solicita, AuthDevices/SolicitaVerifica); it always refuses.
Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' HTTP server on 127.0.0.1 (port from the first argument, 8471 by default) that answers every
''' licence request with a refusal in the shape of RespuestaDeviceValidar: a Code below 100 and a
''' text, never a CompanyId. Point the program's setting Licencias_Servidor at "127.0.0.1:port/".
''' </summary>
Module Licencias

    Const RECHAZO As String = "Servidor de licencias de prueba: la solicitud no ha sido autorizada"

    Sub Main(args As String())
        Dim iPuerto As Integer = If(args.Length > 0, CInt(args(0)), 8471)
        Dim servidor As New HttpListener()
        servidor.Prefixes.Add("http://127.0.0.1:" & iPuerto & "/")
        servidor.Start()
        Console.WriteLine("Licencias: escuchando en http://127.0.0.1:" & iPuerto & "/")
        Do
            Dim ctx As HttpListenerContext = servidor.GetContext()
            Dim sRuta As String = ctx.Request.Url.AbsolutePath
            Using lector As New StreamReader(ctx.Request.InputStream)
                lector.ReadToEnd()
            End Using
            Dim sJson As String
            If ctx.Request.HttpMethod = "POST" AndAlso (sRuta.EndsWith("/AuthDevices/Solicita") Or sRuta.EndsWith("/AuthDevices/SolicitaVerifica")) Then
                sJson = "{""Code"":2,""Response"":""" & RECHAZO & """,""DeviceKey"":""-"",""EM_Code"":0,""EM_Response"":null,""CompanyId"":null,""EN_Code"":0,""EN_Response"":null}"
            Else
                ctx.Response.StatusCode = 404
                sJson = "{""Code"":98,""Response"":""Ruta desconocida""}"
            End If
            Console.WriteLine(ctx.Request.HttpMethod & " " & sRuta & " -> " & ctx.Response.StatusCode)
            Dim aDatos As Byte() = Encoding.UTF8.GetBytes(sJson)
            ctx.Response.ContentType = "application/json; charset=utf-8"
            ctx.Response.ContentLength64 = aDatos.Length
            ctx.Response.OutputStream.Write(aDatos, 0, aDatos.Length)
            ctx.Response.Close()
        Loop
    End Sub

End Module

Imports System.Net
Imports System.IO

Partial Module modACE_Comun

    Public Function CS_IMSS(ByVal sValor As String) As String
        'Proposito: Obtener el formato del NSS y del registro patronal
        'Llamado:   Script en tiempo de ejecución de ACE.
        'Recibe:    sValor = cadena con sólo números
        'Devuelve:  La cadena de carácteres numéricos formateada: nn-nn-nn-nnnn-nn-c ó nn-nn-nn-nn-c
        On Error Resume Next
        Dim sSalida As String
        Dim sNumero As String

        sNumero = CS_QuitarGuiones(sValor)
        sSalida = ""
        ' Digits are grouped as 2-2-2-4-rest, so "12345678901" gives "12-34-56-7890-1". Shorter
        ' input gets only the groups it fills: "123" gives "12-3", and empty input gives "".
        sSalida = Mid(sNumero, 1, 2)
        If Len(sNumero) > 2 Then
            sSalida = sSalida & "-" & Mid(sNumero, 3, 2)
            If Len(sNumero) > 4 Then
                sSalida = sSalida & "-" & Mid(sNumero, 5, 2)
                If Len(sNumero) > 6 Then
                    sSalida = sSalida & "-" & Mid(sNumero, 7, 4)
                    If Len(sNumero) > 10 Then
                        sSalida = sSalida & "-" & Mid(sNumero, 11)
                    End If
                End If
            End If
        End If
        CS_IMSS = sSalida
        Err.Clear()
    End Function

    Public Function CS_TipoChr(chrStr As String) As String
        'Obtiene el tipo de carácter de que se trata
        On Error Resume Next
        ' These tests compare whole strings, so callers pass a single character. A longer string
        ' is classed by its leading characters.
        If chrStr >= "0" And chrStr <= "9" Then CS_TipoChr = "Número" : Exit Function
        If chrStr >= "A" And chrStr <= "Z" Then CS_TipoChr = "LetraMayusc" : Exit Function
        If chrStr = "&" Then CS_TipoChr = "LetraMayusc" : Exit Function
        If chrStr >= "a" And chrStr <= "z" Then CS_TipoChr = "LetraMinusc" : Exit Function
        If chrStr = "-" Then CS_TipoChr = "Guión" : Exit Function
        If chrStr = " " Then CS_TipoChr = "Espacio" : Exit Function
        If chrStr = "." Then CS_TipoChr = "Punto" : Exit Function
        If chrStr = "," Then CS_TipoChr = "Coma" : Exit Function
        CS_TipoChr = "?????"
    End Function

    Public Function CS_Null(sDato As String) As Double
        'Proposito: Obtener un valor "neutro" en caso de que el definido sea vacío.
        'Llamado:   Script en tiempo de ejecución de ACE.
        'Recibe:    sDato = la cadena que se verificará.
        'Devuelve:  La cadena (sDato) en caso de tener algo válido, de no ser así devuelve "Cero".
        CS_Null = 0.0
        If sDato Is Nothing Then CS_Null = 0 : Exit Function
        If sDato = "" Then CS_Null = 0 : Exit Function
        ' IsNumeric and CDbl follow the current culture's number format. Text that is not numeric
        ' also gives 0, so a 0 result does not show whether sDato was valid.
        If IsNumeric(sDato) Then CS_Null = CDbl(sDato) : Exit Function

        CS_Null = 0
    End Function

    '***********************************************************************************************************************
    '*                         PROCEDIMIENTOS Y FUNCIONES PARA WINDOWS
    '*  pfw_Proceso:                     Ejecuta un programa externo
    '************************************************************************************************************************

    Public Sub pfw_Proceso(ByVal sExe As String, ByVal sParametros As String, ByRef sValorDevuelto As String, Optional sArchivoSalida As String = "", Optional ByVal boValorDevuelto As Boolean = True, Optional ByVal boCrea_ArchivoSalida As Boolean = True, Optional ByVal boVerifShell As Boolean = False, Optional ByVal boShell_ArchivoSalida As Boolean = False)
        'Propósito:  Ejecuta un programa externo
        'Invocación: pfw_Proceso(sExe, sParametros, sValorDevuelto [,sArchivoSalida, boValorDevuelto, boCrea_ArchivoSalida, boVerifShell]
        'Recibe:     sExe -> ruta y nombre del programa ejecutable
        '            sParametros -> parámetros para la ejecución del programa
        '            sArchivoSalida -> de existir, nombre y ruta donde se guardará la salida del proceso.
        '            boValorDevuelto = TRUE (valor por omisión) -> Devuelve la salida del programa en sValorDevuelto.
        '                              FALSE -> No intenta leer él archivo de salida (de existir) para devolver el valor.
        '            boCrea_ArchivoSalida = TRUE (valor por omisión) -> Agrega el valor devuelto al final de sArchivoSalida.
        '                                   FALSE -> Sobreescribe el valor devuelto a sArchivoSalida.
        '            boVerifShell = FALSE (valor por omisión) -> Sólo se obtiene el valor devuelto si existe sArchivoSalida.
        '                           TRUE -> Intenta obtener el valor devuelto por el proceso ejecutándolo por segunda ocasión.
        'Devuelve:   sValorDevuelto = Cadena vacía o contiene la salida del proceso.
        Dim oProc As Diagnostics.Process

        'Si la salida se guarda en sArchivoSalida (almacenada en disco duro), se verifica la existencia previa de éste y se borra si ya existe
        'con el fin de contener sólo el valor devuelto por el proceso de la última ejecución:
        If sArchivoSalida <> "" Then
            ' Deleting the old file first means that any file found after the run was written by
            ' this run.
            If My.Computer.FileSystem.FileExists(sArchivoSalida) Then My.Computer.FileSystem.DeleteFile(sArchivoSalida)
        End If

        'Ejecuta el proceso:
        sValorDevuelto = ""
        oProc = New Diagnostics.Process
        oProc.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
        oProc.StartInfo.CreateNoWindow = True 'Indica que no muestre la consola.
        oProc.StartInfo.FileName = sExe
        oProc.StartInfo.Arguments = sParametros
        ' Relative paths in sParametros resolve against the executable's folder, not the caller's
        ' current folder.
        oProc.StartInfo.WorkingDirectory = My.Computer.FileSystem.GetParentPath(sExe)
        ' UseShellExecute must stay False for RedirectStandardOutput to work. It also means sExe
        ' must be a program, not a document opened by association.
        oProc.StartInfo.UseShellExecute = False
        oProc.StartInfo.ErrorDialog = False

        oProc.StartInfo.RedirectStandardOutput = True
        oProc.Start()
        sValorDevuelto = oProc.StandardOutput.ReadToEnd
        oProc.WaitForExit()
        oProc.Dispose()

        ' The captured output is written only if the process did not create sArchivoSalida itself.
        ' A file the process wrote is left as is.
        If sValorDevuelto <> "" And sArchivoSalida <> "" And boCrea_ArchivoSalida Then
            'Existió salida y se utilizó archivo de salida, se verifica que exista y se salva
            If Not My.Computer.FileSystem.FileExists(sArchivoSalida) Then File.AppendAllText(sArchivoSalida, sValorDevuelto)
        Else
            'Puede que el proceso esté mal configurado, y la salida se genere en un archivo de salida:
            If boValorDevuelto Then
                ' When nothing came from standard output, the process may have written its result
                ' to sArchivoSalida, so that file is read instead. FileExists("") is False, so
                ' with no file name nothing is read.
                If sValorDevuelto = "" Then
                    If My.Computer.FileSystem.FileExists(sArchivoSalida) Then sValorDevuelto = File.ReadAllText(sArchivoSalida)
                End If
            End If
        End If
        If boVerifShell Then
            'Genera segunda salida:
            If sArchivoSalida <> "" And boCrea_ArchivoSalida Then
                'Se utiliza archivo de salida, se verifica que exista y se salva
                If Not My.Computer.FileSystem.FileExists(sArchivoSalida) Then
                    ' This runs the program a second time, so any side effects it has happen
                    ' twice. Shell waits at most 5000 ms; after that the program keeps running,
                    ' and the check below may not find the file yet.
                    Shell(sExe & " " & sParametros, AppWinStyle.MinimizedNoFocus, True, 5000)
                    'Existió salida, se verifica que no se haya guardado en un archivo de salida que inadvertidamente no configuró el programador:
                    If boValorDevuelto Then
                        If sValorDevuelto = "" Then
                            If My.Computer.FileSystem.FileExists(sArchivoSalida) Then sValorDevuelto = File.ReadAllText(sArchivoSalida)
                        End If
                    End If
                End If
            End If
        End If
        If boShell_ArchivoSalida Then 'Se indica que SI genere y guarde el archivo de salida a través de Shell.
            'Genera segunda salida:
            If sValorDevuelto = "" And sArchivoSalida <> "" Then
                'Se utiliza archivo de salida, se verifica que exista y se salva
                If Not My.Computer.FileSystem.FileExists(sArchivoSalida) Then
                    ' This is tried only when neither the first run nor the output file produced
                    ' anything.
                    Shell("cmd.exe /c " & sExe & " " & sParametros & " > " & sArchivoSalida, AppWinStyle.MinimizedNoFocus, True, 5000)
                    'Existió salida, se verifica que no se haya guardado en un archivo de salida que inadvertidamente no configuró el programador:
                    If boValorDevuelto Then
                        ' sValorDevuelto is known to be empty here, so the file contents replace
                        ' it without the check used above.
                        If My.Computer.FileSystem.FileExists(sArchivoSalida) Then sValorDevuelto = File.ReadAllText(sArchivoSalida)
                    End If
                End If
            End If
        End If
    End Sub

    Public Function pfw_Archivo_Exe(ByVal sNomYUbicArch As String) As String
        'Propósito: Obtener nombre y ubicación del archivo (programa) que abre de manera predeterminada un archivo de un tipo específico (extensión).
        'Llamado:   Script de ACE.
        'Recibe:    sNomYUbicArch = Ruta y nombre completo del archivo del que se desea conocer el programa que lo abre predeterminadamente.
        'Devuelve:  Ruta y nombre del programa que abre el archivo en mención.
        On Error Resume Next
        ' En Linux (Mono) no hay FindExecutable: archivos y direcciones los abre el programa del sistema.
        If Environment.OSVersion.Platform = PlatformID.Unix Then Return pfw_Abridor()
        Dim lResult As Long
        Dim sNombre As String
        Dim sUbicacion As String
        Dim sRutaExe As String

        sNombre = My.Computer.FileSystem.GetName(sNomYUbicArch)
        ' This is the folder part with its trailing separator: "C:\Docs\a.pdf" gives "a.pdf" and
        ' "C:\Docs\".
        sUbicacion = Mid(sNomYUbicArch, 1, sNomYUbicArch.Length - sNombre.Length)
        ' FindExecutable writes into this buffer, so it is pre-sized to 255 characters. The text
        ' from the first null character onward is dropped below.
        sRutaExe = Space(255)

        lResult = FindExecutable(sNombre, sUbicacion, sRutaExe)
        sRutaExe = Mid(sRutaExe, 1, InStr(sRutaExe, vbNullChar) - 1)
        ' Extensions are compared case-sensitively, so only lowercase ".xml" and ".dll" match. An
        ' XML file with no associated program opens in Notepad. Any other file with no program, or
        ' whose association resolves to a DLL, goes to Explorer.
        If sRutaExe = "" And Path.GetExtension(sNomYUbicArch) = ".xml" Then
            sRutaExe = Environment.GetEnvironmentVariable("WinDir") & "\notepad.exe"        'Ruta y nombre del NotePad (bloc de notas) de Windows.
        Else
            If sRutaExe = "" Or Path.GetExtension(sRutaExe) = ".dll" Then
                sRutaExe = Environment.GetEnvironmentVariable("WinDir") & "\EXPLORER.EXE"   'Ruta y nombre del explorer (Ventanas) de Windows.
            End If
        End If
        pfw_Archivo_Exe = sRutaExe
    End Function

    ''' <summary>Programa del sistema que abre archivos y direcciones en Linux: xdg-open, o el indicado en la variable ZENROREL_ABRIR.</summary>
    Public Function pfw_Abridor() As String
        Dim sAbridor As String = Environment.GetEnvironmentVariable("ZENROREL_ABRIR")
        If String.IsNullOrEmpty(sAbridor) Then sAbridor = "xdg-open"
        Return sAbridor
    End Function

    Public Function pfw_Archivo_Abrir(ByVal sArchivo As String) As Boolean
        'Propósito: Abre un archivo (PDF, xls, XML...) con el programa (predeterminado) correspondiente de acuerdo a su extensión.
        'Llamado:   Script de ACE.
        'Recibe:    sArchivo = ruta y nombre del archivo a abrir.
        'Devuelve:  TRUE o FALSE según si fue posible iniciar el visualizador de archivos.
        Dim sCmd As String

        ' The program joins its paths with "\"; the system's opener gets them with the system's separator.
        sArchivo = sArchivo.Replace("\"c, Path.DirectorySeparatorChar)
        Try
            sCmd = pfw_Archivo_Exe(sArchivo)
            ' An empty program path counts as success.
            If sCmd = "" Then Return True

            ' The file path is quoted so that names with spaces reach the viewer as one argument.
            ' Shell does not wait, so True means the viewer was started, not that it opened the
            ' file.
            sCmd = sCmd & " """ & sArchivo & """"
            Shell(sCmd, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MsgBox("Error al abrir el archivo: " & sArchivo & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.Critical, "Abrir archivos")
            Return False
        End Try
        Return True
    End Function

    Public Function pfw_Archivo_PDF_Abrir(ByVal sArchivo As String) As Boolean
        'Propósito: Abre un archivo (PDF, xls, XML...) con el programa (predeterminado) correspondiente de acuerdo a su extensión.
        'Llamado:   Script de ACE.
        'Recibe:    sArchivo = ruta y nombre del archivo a abrir.
        'Devuelve:  TRUE o FALSE según si fue posible iniciar el visualizador de archivos.
        Dim sCmd As String
        Dim sExe As String

        sArchivo = sArchivo.Replace("\"c, Path.DirectorySeparatorChar)
        sExe = pfrEMS_Config("pdfAbrir")
        Dim key As Microsoft.Win32.RegistryKey
        Dim slugar As String = "ChromeHTML\shell\open\command"
        ' "html" reads the htmlfile key, and "exe" hands over to the default association. Any
        ' other value tries the first browser key. A missing key falls back to the next one in
        ' that order.
        Select Case sExe
            Case "html"
                slugar = "htmlfile\shell\open\command"
            Case "exe"
                Return pfw_Archivo_Abrir(sArchivo)
        End Select
        key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(slugar, False)
        If key Is Nothing Then
            slugar = "ChromeHTML\shell\open\command"
            key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(slugar, False)
        End If
        If key Is Nothing Then
            slugar = "htmlfile\shell\open\command"
            key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(slugar, False)
        End If
        If key Is Nothing Then Return pfw_Archivo_Abrir(sArchivo)
        ' The key's default value is a command line that starts with a quoted program path. The
        ' text between the first pair of double quotes is that path.
        sCmd = DirectCast(key.GetValue(Nothing, Nothing), String).Split(New Char() {""""c})(1)
        If sCmd = "" Then
            Return pfw_Archivo_Abrir(sArchivo)
        Else
            Try
                Process.Start(sCmd, """" & sArchivo & """")
            Catch ex As Exception
                MsgBox("Error al abrir el archivo: " & sArchivo & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.Critical, "Abrir archivos")
                ' After the message, the file is still tried with the default association, so the
                ' user may see the error and then see the file open.
                Return pfw_Archivo_Abrir(sArchivo)
            End Try
        End If
        Return True
    End Function
    Public Function pfw_Archivo_CambiaFin(ByVal sArchivo As String, sTxt As String) As String
        'Proposito: Coloca antes de la extensión en un archivo (ruta y nombre) un texto.
        'Llamado:   Script interno de ACE.
        'Recibe:    sArchivo = Ruta y nombre del archivo que se cambiará.
        '           sTxt = Texto que se agregará al nombre existente del archivo (principio = se antepondrá / final = se pondrá antes de la extensión).
        'Devuelve:  La cadena de caracteres correspondiente al nombre del archivo con el texto para diferenciarlo (ruta y nombre con el agregado).
        On Error Resume Next
        Dim iPun As Integer
        Dim sSalida As String

        iPun = InStrRev(sArchivo, ".")           'Ubica el punto de la extensión.
        If iPun = 0 Then iPun = Len(sArchivo) + 1
        ' sTxt is inserted before the last dot in the whole path: "C:\a\rep.pdf" with "_v2" gives
        ' "C:\a\rep_v2.pdf".
        sSalida = Mid(sArchivo, 1, iPun - 1) & sTxt & Mid(sArchivo, iPun)
        Return sSalida
    End Function

    Public Function pfw_Archivo_ExtCambia(ByVal sArchivo As String, sExt As String) As String
        'Proposito: Cambia la extensión de un archivo.
        'Llamado:   Script interno de ACE.
        'Recibe:    sArchivo = Ruta y nombre del archivo que se cambiará la extensión.
        '           sExt = Extensión (sin punto) que se colocará en el nombre del archivo.
        'Devuelve:  La cadena de caracteres correspondiente al nombre del archivo con la nueva extensión.
        On Error Resume Next
        Dim iPun As Integer
        Dim sSalida As String

        iPun = InStrRev(sArchivo, ".")           'Ubica el punto de la extensión.
        If iPun = 0 Then iPun = Len(sArchivo) + 1
        ' "C:\a\rep.txt" with "pdf" gives "C:\a\rep.pdf". sExt is given without its dot, which is
        ' added here.
        sSalida = Mid(sArchivo, 1, iPun - 1) & "." & sExt
        Return sSalida
    End Function
    Public Function pfw_Archivo_Eliminar(ByVal sArchivo As String) As Boolean
        'Proposito: Elimina un archivo.
        'Llamado:   Script interno de ACE.
        'Recibe:    sArchivo = Ruta y nombre del archivo que se eliminará del HD.
        'Devuelve:  TRUE si el archivo NO pudo eliminarse (existe), FALSE si fue eliminado (NO existe).
        On Error Resume Next

        File.Delete(sArchivo)
        Err.Clear()
        ' The result is inverted: True means the file is still there. Delete errors are ignored,
        ' and a file that did not exist returns False.
        Return File.Exists(sArchivo)
    End Function
    Public Function pfw_FTP_ArchivoTamanyo(sArchivo_FTP As String, sArchivo_Local As String, sUsuario As String, sContrasenya As String) As Integer
        'Propósito: Obtener el tamaño (en bytes, truncado al último entero) de un archivo localizado en un servidor de FTP en internet.
        'Llamado:   Script dentro de ACE procesos de automatización.
        'Recibe:    sArchivo_FTP = Ruta y nombre del archivo en el servidor de FTP.
        '           sArchivo_Local = Ruta y nombre del archivo en local.
        '           sUsuario = Usuario válido para entrar al servidor de FTP.
        '           sContrasenya = Contraseña correspondiente al usuario (sUsuario).
        'Devuelve:  El tamaño del archivo en bytes (truncado) o -1 si no existe o hubo error al obtener el tamaño del archivo remoto (FTP).
        'Llamada a otros procedimientos:      (ninguno).
        'Fecha de elaboración de esta documentación: 3 de noviembre de 2021.
        Dim ftp_Conexion As FtpWebRequest
        Dim ftp_Respuesta As FtpWebResponse
        Dim iTam As Long

        ftp_Conexion = FtpWebRequest.Create(sArchivo_FTP)    'Creamos el objeto de tipo FtpWebRequest (cliente).
        ftp_Conexion.Credentials = New NetworkCredential(sUsuario, sContrasenya)
        ftp_Conexion.KeepAlive = False          'No mantenemos la conexión.
        ftp_Conexion.UseBinary = True           'Si, utilizamos modo Binario.
        Try
            ftp_Conexion.Method = WebRequestMethods.Ftp.GetFileSize    'Fijamos el método para obtener el tamaño del archivo en el servidor.
            ftp_Respuesta = ftp_Conexion.GetResponse()                 'Obtenemos la respuesta del servidor.
            iTam = ftp_Respuesta.ContentLength  'Obtenemos el tamaño en bytes del archivo en el servidor.
            ftp_Respuesta.Close()                                      'Cerramos la conexión con el servidor.
            ftp_Conexion.Abort()                                       'Abortamos la conexión con el servidor.
            ' A negative ContentLength means the size was not given and is reported as 0. So 0
            ' means either an empty file or an unknown size, and -1 comes only from an exception.
            If iTam < 0 Then iTam = 0
            ' Returning a Long from an Integer function converts it. A size above Integer.MaxValue
            ' (about 2 GB) throws here and is reported as -1 by the Catch.
            Return iTam                                                'Devolvemos valor número entero truncado (Integer)
        Catch ex As Exception
            Return -1     'No se pudo leer el tamaño del archivo en el servidor de FTP.
        End Try
    End Function
    Public Function pfw_FTP_Listado(sDirectorio_FTP As String, sUsuario As String, sContrasenya As String) As String
        'Propósito: Obtener (retorna) todo el listado de archivos (y sus propiedades) que están en el directorio (ruta) especificado en sDirectorio_FTP.
        'Llamado:   Script dentro de ACE procesos de automatización.
        'Recibe:    sDirectorio_FTP = Ruta a validar para obtener el listado de los archivos que contiene.
        '           sUsuario = Usuario válido para entrar al servidor de FTP.
        '           sContrasenya = Contraseña correspondiente al usuario (sUsuario).
        'Devuelve:  El listado de archivos del directorio de FTP indicado.
        'Llamada a otros procedimientos:      (ninguno).
        'Fecha de elaboración de esta documentación: 3 de noviembre de 2021.
        Dim ftp_Conexion As FtpWebRequest
        Dim lector As StreamReader = Nothing
        Dim cadena_respuesta As String

        Try
            ftp_Conexion = FtpWebRequest.Create(sDirectorio_FTP)
            Dim userCredential As NetworkCredential = New NetworkCredential(sUsuario, sContrasenya)
            ftp_Conexion.Credentials = userCredential
            ftp_Conexion.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            ftp_Conexion.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            lector = New StreamReader(ftp_Conexion.GetResponse().GetResponseStream())
            ' The listing is the server's raw text in the server's own format, and callers must
            ' parse it. An empty string is returned on any error, which cannot be told apart from
            ' an empty reply.
            cadena_respuesta = lector.ReadToEnd()
            Console.WriteLine(cadena_respuesta)
            lector.Close()    'Cerramos la lectura de la respuesta del servidor FTP.
            Return cadena_respuesta 'Devolvemos valor String.
        Catch
            If lector IsNot Nothing Then lector.Close()
            Return ""     'Por ser String, se devuelve una cadena vacía en caso de error.
        End Try
    End Function

    Public Sub pfw_Web_ACE(ByVal sPath As String, ByRef sExe As String, boAbrir As Boolean)
        'Propósito: Crear y abrir la página de internet de ACE (localmente).
        'Llamado:   Script interno de ACE.
        'Recibe:    sPath = Ruta a utilizar
        '           sExe = Ruta y nombre del programa utilizado para abrir la página WEB (en formato HTML).
        '           boAbrir = TRUE: Abre el archivo HTML con el programa predeterminado / FALSE: Lo crea sin abrirlo.
        On Error GoTo ErrVb

        Dim sArchWeb As String
        Dim sTxtWeb As String

        ' sPath must end with a path separator, because the file name is appended directly.
        sArchWeb = sPath & "dalravia.html"
        ' An existing page is kept as is; the page is only written when it is missing.
        If Not My.Computer.FileSystem.FileExists(sArchWeb) Then
            sTxtWeb = "<html><head><meta http-equiv=""Content-Language"" content=""es-mx"">"
            sTxtWeb = sTxtWeb & "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">"
            sTxtWeb = sTxtWeb & "<title>despacho-contable.example</title></head>"
            sTxtWeb = sTxtWeb & "<body><p><a href=""http://www.despacho-contable.example"">www.despacho-contable.example</a></p>"
            sTxtWeb = sTxtWeb & "<p><a href=""mailto:contacto@correo.example"">contacto@correo.example</a></p>"
            sTxtWeb = sTxtWeb & "<p><a href=""mailto:soporte@despacho-contable.example"">soporte@despacho-contable.example</a></p>"
            sTxtWeb = sTxtWeb & "<p>&nbsp;</p></body></html>"
            File.WriteAllText(sArchWeb, sTxtWeb)
        End If
        ' The sExe argument is replaced by the program found for the .html file. That program is
        ' then started with the site address, not with the local file.
        sExe = pfw_Archivo_Exe(sArchWeb)

        If boAbrir Then
            Shell(sExe & " ""http://www.despacho-contable.example""", AppWinStyle.NormalFocus)
        End If
        Exit Sub

ErrVb:
        MsgBox("Error al cargar la página de ineternet" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Asesor Contable Express")
    End Sub

    Public Function CS_Cantidad_Letra(ByVal CantNum As Double, Optional ByVal boDolares As Boolean = False) As String
        'Proposito: Convertir un número a su equivalente en letra.
        'Llamado:   Scripts de impresión en ACE
        'Recibe:    CantNum = Cantidad o monto en número.
        '           boDolares = TRUE: Indica que el texto de impresión es en dólares americanos / FALSE (default) en pesos m.n..
        'Devuelve:  El valor de la cantidad indicado en letra (Ej. Miles cincuenta y cinco pesos 00/100 M.N.).
        On Error Resume Next

        Dim CantEnt As Double
        Dim CantTxt As String
        Dim Subcant As String
        Dim Nombre As String
        Dim Parte As Byte
        Dim FormatoParte As String
        Dim Moneda As String
        Dim Centavos As String

        Moneda = IIf(boDolares, "Dolares", "Pesos")         'Indica el tipo de moneda del texto.
        Centavos = Format(CantNum, "0.00")                  'Conserva centavos
        ' The cents are the last two digits of the two-decimal text. For example, 1234.5 gives
        ' "50/100 M.N.", or "50/100 USD" for dollars.
        Centavos = Right(Centavos, 2) & "/100" & IIf(boDolares, " USD", " M.N.")
        CantEnt = Int(CDbl(Format(CantNum, "0.00")))
        ' Negative amounts and amounts of 10^12 or more give an empty string.
        If CantEnt >= 10 ^ 12 Or CantNum < 0 Then Return ""
        ' An amount under 1, such as 0.25, gives "Cero Pesos 25/100 M.N.".
        If CantEnt = 0 Then
            Return "Cero " & Moneda & " " & Centavos
        Else
            Parte = 1
            Do
                'copia parte entera
                FormatoParte = StrDup(Parte * 3, "0")
                ' Each pass takes the Parte-th three-digit group from the right. The amount is
                ' zero-padded to Parte*3 digits, cut to its rightmost Parte*3, and then cut to the
                ' first three of those. For 1234567, Parte 2 gives "234" and Parte 3 gives "001".
                Subcant = Format(CantEnt, FormatoParte)
                'extrae los tres dígitos de la derecha
                Subcant = Right(Subcant, Parte * 3)
                'extrae los tres digitos de la izquierda
                Subcant = Left(Subcant, 3)
                Nombre = Cant_1a999(CLng(Subcant))
                ' Parte 1  Unidades y miles (Planos 100000's y superiores)
                Select Case Parte
                    Case 1
                        CantTxt = Nombre
                    Case 2
                        If Nombre <> "" Then CantTxt = Nombre & " Mil " & CantTxt
                    Case 3
                        If Nombre <> "" Then CantTxt = Nombre & " Millones " & CantTxt
                    Case 4
                        If Nombre <> "" Then
                            ' "Mil Millones" is written only when the millions group was zero.
                            ' Otherwise the thousands-of-millions group joins the existing
                            ' "Millones": 2000000000 gives "dos Mil Millones", and 2005000000
                            ' gives "dos Mil cinco Millones".
                            If InStr(1, CantTxt, "Millones", CompareMethod.Text) = 0 Then CantTxt = Nombre & " Mil Millones " & CantTxt Else CantTxt = Nombre & " Mil " & CantTxt
                        End If
                End Select
                FormatoParte = StrDup(Parte * 3, "0")
                Subcant = Format(CantEnt, FormatoParte)
                'extrae los tres dígitos de la derecha
                Subcant = Right(Subcant, Parte * 3)
                ' Stops once the rightmost Parte*3 digits already equal the whole amount, meaning
                ' no higher group is left. For 1234567 the loop ends after Parte 3. At most four
                ' groups are read, which matches the 10^12 limit above.
                If Val(Subcant) = CantEnt Then Parte = 5 Else Parte = Parte + 1
                Nombre = ""
            Loop While Parte < 5
            CantTxt = Trim(CantTxt)
            ' Only a leading "un Millones" is made singular. 1234567 ends as "Un Millón doscientos
            ' treinta y cuatro Mil quinientos sesenta y siete Pesos 00/100 M.N.".
            If Left(CantTxt, Len("un Millones")) = "un Millones" Then CantTxt = Replace(CantTxt, "un Millones", "Un Millón")
            CantTxt = UCase(Left(CantTxt, 1)) & Mid(CantTxt, 2) & " " & Moneda & " " & Centavos
        End If
        Return CantTxt
    End Function

    Private Function Cant_1a999(ByVal Cantidad As Long) As String
        'Proposito: Convertir un número (entero) a su equivalente en letra para un rango de en miles.
        'Llamado:   CS_Cantidad_Letra
        'Recibe:    Cantidad = Cantidad entera en números (Integer).
        'Devuelve:  El número de la Cantidad recibida en letra.
        'Modificado: 24 de enero de 2022 : Cambia por completo.
        On Error Resume Next
        Dim CantTxt As String          'Cantidad convertida a letra
        Dim Dec As Long                 'Número de decenas
        Dim boY As Boolean

        CantTxt = ""
        ' Zero and values outside 1 to 999 give an empty string, which CS_Cantidad_Letra uses to
        ' skip groups that are all zeros.
        If Cantidad >= 1000 Or Cantidad <= 0 Then Return CantTxt

        Select Case Cantidad
            Case Is >= 900 : CantTxt = "novecientos " : Dec = Cantidad - 900
            Case Is >= 800 : CantTxt = "ochocientos " : Dec = Cantidad - 800
            Case Is >= 700 : CantTxt = "setecientos " : Dec = Cantidad - 700
            Case Is >= 600 : CantTxt = "seiscientos " : Dec = Cantidad - 600
            Case Is >= 500 : CantTxt = "quinientos " : Dec = Cantidad - 500
            Case Is >= 400 : CantTxt = "cuatrocientos " : Dec = Cantidad - 400
            Case Is >= 300 : CantTxt = "trescientos " : Dec = Cantidad - 300
            Case Is >= 200 : CantTxt = "doscientos " : Dec = Cantidad - 200
            ' "ciento" is used for 101 to 199, and "cien" only for exactly 100.
            Case Is > 100 : CantTxt = "ciento " : Dec = Cantidad - 100
            Case Is = 100 : CantTxt = "cien " : Dec = Cantidad - 100
            Case Else : CantTxt = "" : Dec = Cantidad
        End Select

        boY = True
        Select Case Dec
            Case Is >= 90 : CantTxt = CantTxt & "noventa " : Dec = Dec - 90
            Case Is >= 80 : CantTxt = CantTxt & "ochenta " : Dec = Dec - 80
            Case Is >= 70 : CantTxt = CantTxt & "setenta " : Dec = Dec - 70
            Case Is >= 60 : CantTxt = CantTxt & "sesenta " : Dec = Dec - 60
            Case Is >= 50 : CantTxt = CantTxt & "cincuenta " : Dec = Dec - 50
            Case Is >= 40 : CantTxt = CantTxt & "cuarenta " : Dec = Dec - 40
            Case Is >= 30 : CantTxt = CantTxt & "treinta " : Dec = Dec - 30
            ' "veinti" and "dieci" are joined to the unit with no space and no "y", because boY is
            ' turned off: 25 gives "veinticinco" and 17 gives "diecisiete". Only tens 30 to 90 put
            ' "y" before the unit, so 45 gives "cuarenta y cinco".
            Case Is > 20 : CantTxt = CantTxt & "veinti" : Dec = Dec - 20 : boY = False
            Case Is = 20 : CantTxt = CantTxt & "veinte " : Dec = Dec - 20
            Case Is > 15 : CantTxt = CantTxt & "dieci" : Dec = Dec - 10 : boY = False
            Case Is = 15 : CantTxt = CantTxt & "quince " : Dec = Dec - 15
            Case Is = 14 : CantTxt = CantTxt & "catorce " : Dec = Dec - 14
            Case Is = 13 : CantTxt = CantTxt & "trece " : Dec = Dec - 13
            Case Is = 12 : CantTxt = CantTxt & "doce " : Dec = Dec - 12
            Case Is = 11 : CantTxt = CantTxt & "once " : Dec = Dec - 11
            Case Is = 10 : CantTxt = CantTxt & "diez " : Dec = Dec - 10 : boY = False
            Case Else : boY = False
        End Select
        ' Units are matched as Dec - 1, so cases 0 to 8 stand for 1 to 9, and Dec = 0 adds no
        ' word. Case 0 writes "un", not "uno", so it reads correctly before "Mil", "Millones" and
        ' the currency name.
        Select Case Dec - 1
            Case 8 : CantTxt = CantTxt & IIf(boY, "y ", "") & "nueve "
            Case 7 : CantTxt = CantTxt & IIf(boY, "y ", "") & "ocho "
            Case 6 : CantTxt = CantTxt & IIf(boY, "y ", "") & "siete "
            Case 5 : CantTxt = CantTxt & IIf(boY, "y ", "") & "seis "
            Case 4 : CantTxt = CantTxt & IIf(boY, "y ", "") & "cinco "
            Case 3 : CantTxt = CantTxt & IIf(boY, "y ", "") & "cuatro "
            Case 2 : CantTxt = CantTxt & IIf(boY, "y ", "") & "tres "
            Case 1 : CantTxt = CantTxt & IIf(boY, "y ", "") & "dos "
            Case 0 : CantTxt = CantTxt & IIf(boY, "y ", "") & "un "
        End Select

        Return Trim(CantTxt)
    End Function

End Module

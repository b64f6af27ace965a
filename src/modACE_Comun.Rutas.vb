' Shared helpers for the application: filling a combo with a range of numbers, splitting and
' checking file paths, creating Windows shortcuts, mailing support with a progress window,
' detecting a second running copy, and rewriting XML files as UTF-8. The path helpers accept both
' "\" and "/" separators. pfXML_DarFormato picks the files and hands each one to pfXML_UTF8, which
' backs the file up, cleans its text and writes it back. pfc_CB_Numeros, pfwPath_DirVerif,
' pfXML_DarFormato and pfXML_UTF8 return True on failure and False on success.
Imports System.Data.OleDb

Imports System
Imports System.IO
Imports System.IO.Compression

Imports System.Diagnostics
Imports System.Threading

Imports System.Net
Imports System.Net.Mail

Imports System.Data.SqlClient

Imports System.Text
Imports System.Runtime.Serialization.Formatters.Binary

Partial Module modACE_Comun

#Region "Rutinas generales"

    ''' <summary>
    ''' Binds iInicio..iFinal inclusive to the combo, showing and storing each number through
    ''' ComboList's "name" and "id" members; for example, 1 to 3 gives the items 1, 2 and 3. If
    ''' iInicio is greater than iFinal, an empty list is bound.
    ''' </summary>
    Public Function pfc_CB_Numeros(cbNumeros As ComboBox, iInicio As Integer, iFinal As Integer) As Boolean

        Try

            Dim lista As New List(Of ComboList)

            For c1 = iInicio To iFinal
                lista.Add(New ComboList(c1, CStr(c1)))
            Next
            cbNumeros.DataSource = lista
            cbNumeros.DisplayMember = "name"
            cbNumeros.ValueMember = "id"

            ' The return value is inverted: False means the combo was filled.
            Return False                                                        'Falso, todo bien


        Catch ex As Exception
            MsgBox("Error al cargar los datos del combo" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "LLenado de datos")
            Return True         'Verdadero, hay error
        End Try

    End Function

#End Region

#Region "Maneo de rutas de archivos"

    ''' <summary>
    ''' Returns everything up to and including the last separator, e.g. "C:\a\b.txt" gives "C:\a\".
    ''' A path with no separator comes back unchanged.
    ''' </summary>
    Public Function pfwPath_Dir(ByVal sPath As String) As String

        'Función que devuelve la ruta en donde se encuentra un archivo
        Dim lPos As Long  'Posición del "\"

        ' A file dialog under Mono returns "/" paths, so either separator counts.
        lPos = Math.Max(InStrRev(sPath, "\", , vbTextCompare), InStrRev(sPath, "/", , vbTextCompare))
        If lPos > 0 Then
            pfwPath_Dir = Mid(sPath, 1, lPos)

        Else

            pfwPath_Dir = sPath

        End If

    End Function 'pfwPath_Dir(sPath)

    ''' <summary>
    ''' Returns the folder one level above the file's folder. For "C:\a\b.txt" the last separator is
    ''' at position 5 and the previous one at 3, so the result is "C:\". With fewer than two
    ''' separators, the input comes back unchanged.
    ''' </summary>
    Public Function pfwPath_DirFuente(ByVal sPath As String) As String

        Dim lPos, lPos1 As Long  'Posición del "\"

        lPos = Math.Max(InStrRev(sPath, "\", , vbTextCompare), InStrRev(sPath, "/", , vbTextCompare))

        If lPos > 0 Then

            ' Searches backwards from just before the last separator, so the same separator is not
            ' found again.
            lPos1 = Math.Max(InStrRev(sPath, "\", lPos - 1, vbTextCompare), InStrRev(sPath, "/", lPos - 1, vbTextCompare))
            If lPos1 > 0 Then

                pfwPath_DirFuente = Mid(sPath, 1, lPos1)

            Else

                pfwPath_DirFuente = sPath

            End If

        Else

            pfwPath_DirFuente = sPath

        End If

    End Function 'pfwPath_DirFuente(sPath)


    ''' <summary>
    ''' Returns only the name of the folder that holds the file.
    ''' </summary>
    Public Function pfwPath_Carpeta(ByVal sPath As String) As String

        Dim lPos, lPos1 As Long  'Posición del "\"

        'Función que devuelve la carpeta en la cual se encuentra un archivo
        lPos = Math.Max(InStrRev(sPath, "\", , vbTextCompare), InStrRev(sPath, "/", , vbTextCompare))

        If lPos > 0 Then

            lPos1 = Math.Max(InStrRev(sPath, "\", lPos - 1, vbTextCompare), InStrRev(sPath, "/", lPos - 1, vbTextCompare))
            If lPos1 > 0 Then

                ' Takes the text between the last two separators; for "C:\a\b.txt", Mid(s, 4,
                ' 5-3-1) gives "a".
                pfwPath_Carpeta = Mid(sPath, lPos1 + 1, lPos - lPos1 - 1)

            Else

                pfwPath_Carpeta = sPath

            End If

        Else

            pfwPath_Carpeta = sPath

        End If

    End Function 'pfwPath_Carpeta(sPath)

    ''' <summary>
    ''' sPath is ByRef, so the caller's variable comes back with a trailing "\". The function
    ''' returns True when the folder still does not exist after the attempt to create it; errors
    ''' from the creation are suppressed and only that final check counts.
    ''' </summary>
    Public Function pfwPath_DirVerif(ByRef sPath As String) As Boolean

        'Esta función verifica que la ruta final termine en "\"
        'si esta no existe, la crea
        On Error Resume Next

        If Mid(sPath, sPath.Length) <> "\" Then
            sPath = sPath & "\"
        End If

        ' Drops the trailing "\" before the existence check and the creation.
        Dim sRuta As String = Mid(sPath, 1, sPath.Length - 1)

        If Not My.Computer.FileSystem.DirectoryExists(sRuta) Then
            My.Computer.FileSystem.CreateDirectory(sRuta)
        End If
        Err.Clear()

        'En la variable la BD regresa verdadero si hay error
        Return Not My.Computer.FileSystem.DirectoryExists(sRuta)

    End Function 'pfwPath_DirVerif(sPath)


    ''' <summary>
    ''' By default the extension is kept; pass False to drop it. A path with no separator is
    ''' returned whole.
    ''' </summary>
    Public Function pfwPath_Archivo(ByVal sPath As String, Optional ByVal boIncExt As Boolean = (True)) As String

        'Función que devuelve el nombre de un archivo sin incluir la carpeta ni la extención
        Dim lPos, lPos1 As Long  'Posición del "\"

        lPos = Math.Max(InStrRev(sPath, "\", , vbTextCompare), InStrRev(sPath, "/", , vbTextCompare))

        If lPos > 0 Then

            ' LastIndexOf is zero-based while lPos is one-based, so their difference is the name
            ' length without the dot. For "C:\a\b.txt", 6 - 5 = 1 gives "b". A dot that lies
            ' before the last separator belongs to a folder name and is ignored.
            lPos1 = sPath.LastIndexOf("."c)

            If lPos1 < lPos Then
                lPos1 = sPath.Length
            End If

            If boIncExt Then
                lPos1 = sPath.Length
            End If

            ' With the extension kept, 10 - 5 = 5 characters starting at position 6 gives "b.txt".
            lPos1 = lPos1 - lPos

            pfwPath_Archivo = Mid(sPath, lPos + 1, lPos1)

        Else

            pfwPath_Archivo = sPath

        End If

    End Function 'pfwPath_Archivo(sPath, boIncExt)

    ''' <summary>
    ''' Indica si el PATH LOCAL indicado es válido
    ''' </summary>
    ''' <returns><c>true</c> si es válido; <c>false</c> de lo contrario.</returns>
    Public Function pfwPath_Valido(sPath As String) As Boolean
        ' The result of GetDirectoryName is discarded. The call is there so that any exception it
        ' raises for a malformed path lands in the Catch and gives False.
        Try
            ' Obtengo el nombre raíz del path 
            System.IO.Path.GetDirectoryName(sPath)

            ' Verifico el nombre del path
            If Not pfwPath_EsNombreValido(sPath) Then
                Return False
            End If

            ' Ignoro los path de red
            If sPath.StartsWith("\\") Then
                ' UNC paths skip the drive check because their root is not a logical drive.
                Return True
            End If

            ' Obtengo el nombre raíz y verifico que esté en la lista de las unidades existentes
            Dim rootPath As String = System.IO.Path.GetPathRoot(sPath)
            ' The root, such as "C:\", must match one of the machine's logical drives, ignoring
            ' case. An empty path returns False here or through the Catch.
            If sPath = "" _
             OrElse Not System.IO.Directory.GetLogicalDrives().Contains(rootPath, StringComparer.OrdinalIgnoreCase) Then
                Return False
            End If

            Return True
        Catch
            ' Si se produce alguna excepción, es un path inválido
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rejects Nothing and any path that holds a character from GetInvalidPathChars. An empty
    ''' string passes this check.
    ''' </summary>
    Private Function pfwPath_EsNombreValido(sPath As String) As Boolean
        If sPath Is Nothing Then
            Return False
        End If

        ' Verifico si contiene caracteres inválidos para un path
        For Each caracterInvalido As Char In System.IO.Path.GetInvalidPathChars()
            If InStr(sPath, caracterInvalido) > 0 Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Creates a Windows shortcut file at archivo that points to pathApp, using the late-bound
    ''' WScript.Shell COM object. Any exception is swallowed.
    ''' </summary>
    Public Function pfwAccesoDirecto(ByVal archivo As String, pathApp As String) As Boolean 'function for creating shortcuts..

        Dim shell As Object
        Dim shortcut As Object

        Try

            'Inicializo Objeto Shell
            shell = CreateObject("WScript.Shell")
            shortcut = shell.CreateShortcut(archivo)

            'Propiedades del ShortCut
            shortcut.TargetPath = pathApp
            shortcut.WindowStyle = 1 ' <--- ventana normal

            'Creo y Guardo el ShortCut
            shortcut.Save()

        Catch ex As Exception

        End Try


    End Function

#End Region

#Region "Rutinas de correo electrónico"

    '========================================================================================
    'Rutina: pfw_CorreoACE
    'Fecha: Lunes, 12 de enero de 2015
    'Versión: Soles o superiores
    'Descripción: 
    '   Envía un correo a soporte directamente 
    'Parámetros:
    '   Ver pfw_CorreoSMTP
    '========================================================================================
    Public Sub pfw_CorreoACE(sAsunto As String, sMensaje As String, boHTML As Boolean, sAdjuntos As String)

        ' The progress form is shown and refreshed with DoEvents at each stage. Its bar moves 0,
        ' 30, 40, then 100 after sending, so the UI stays responsive during the blocking Send.
        Try

            frmUTC_Proceso.Text = "Enviando correo electrónico a Grupo Demo"
            frmUTC_Proceso.lbEstado.Text = "Cargando datos del correo."
            frmUTC_Proceso.Progreso1.Value = 0
            frmUTC_Proceso.cmdCancelar.Enabled = False
            frmUTC_Proceso.Show()
            Application.DoEvents()

            Dim email As New Mail.MailMessage() 'Objeto  email 

            'Datos generales
            email.From = New Net.Mail.MailAddress("avisos@remitente.example")  'Origen del correo
            email.To.Add("soporte@servicio.example")                         'Destino del correo
            email.Subject = sAsunto                                         'Asunto
            email.IsBodyHtml = boHTML                                       'Envia html
            email.Body = sMensaje                                           'Mensaje

            'Adjuntos
            If sAdjuntos <> "" Then

                Dim vAdjunto() As String                                    'Arreglo
                ' sAdjuntos holds file paths joined by "||"; for example, "a.pdf||b.xml" gives two
                ' attachments.
                vAdjunto = Split(sAdjuntos, "||", , vbTextCompare)          'Llenado

                Dim cAdjunto As Attachment
                For c1 = 0 To vAdjunto.LongCount - 1

                    ' Empty pieces, such as those from a leading, trailing or doubled "||", are
                    ' skipped rather than attached.
                    If vAdjunto(c1) <> "" Then

                        cAdjunto = New Attachment(vAdjunto(c1))
                        email.Attachments.Add(cAdjunto)

                    End If

                Next 'c1

            End If

            'Envio del correo
            frmUTC_Proceso.Text = "Enviando correo electrónico a Grupo Demo"
            frmUTC_Proceso.lbEstado.Text = "Cargando datos del correo."
            frmUTC_Proceso.Progreso1.Value = 30
            Application.DoEvents()

            Dim smtp As New Net.Mail.SmtpClient
            smtp.UseDefaultCredentials = False
            ' Server, port, SSL and credentials all come from My.Settings, so changing them needs
            ' no code change.
            smtp.Credentials = _
                        New Net.NetworkCredential(My.Settings.Correo_Usuario, My.Settings.Correo_Contrasenya)

            smtp.Port = My.Settings.Correo_Puerto
            smtp.EnableSsl = My.Settings.Correo_SSL
            smtp.Host = My.Settings.Correo_Servidor

            frmUTC_Proceso.lbEstado.Text = "Enviando correo electrónico a: " & email.To(0).ToString
            frmUTC_Proceso.Progreso1.Value = 40
            Application.DoEvents()

            'Envio
            smtp.Send(email)

            'Progreso
            frmUTC_Proceso.lbEstado.Text = "Correo elctrónico enviado a : " & email.To(0).ToString
            frmUTC_Proceso.Progreso1.Value = 100
            Application.DoEvents()
            ' Keeps the finished state on screen for 1.5 seconds before the form closes.
            Thread.Sleep(1500)

            ' The shared gsTexto is set only after a successful send.
            gsTexto = "Progreso||Descargar"

            'Cierro formulario de progreso
            frmUTC_Proceso.Close()
            Exit Sub

        Catch ex As Exception
            Dim sError = "Error al enviar el correo electrónico" & vbCrLf & ex.Message.ToString
            MsgBox(sError, MsgBoxStyle.Critical, "Envío de correo electrónico")
        End Try

    End Sub

#End Region

#Region "Funciones - Rutinas de Windows"

    ''' <summary>
    ''' GetProcessesByName includes the current process, so an upper bound above 0 means at least
    ''' two processes share this name.
    ''' </summary>
    Public Function pfw_PrevInstance() As Boolean

        'Funcion que verifica que no exista previamente 
        'una instancia de la aplicación en ejecución
        'Si existe, entrega la bandera como TURE
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    'Función que crea la presentación modal de mensajes de proceso
    'Entra: frmProceso.- Nombre del formulario
    '       dPorc.- Porcentaje del proceso
    '       sTexto.- Texto del estado del proceso
    'Regresa: Verdadero=Termina proceso (Default); Falso=Seguir proceso
    Public Function pfw_Proceso(ByVal frmProceso As frmUTC_Proceso, ByVal dPorc As Double, _
                                ByVal sTexto As String) As Boolean
        Dim iPorc As Integer

        On Error Resume Next

        frmProceso.lbEstado.Text = sTexto
        ' Converting the Double to Integer rounds half to even, e.g. 62.5 becomes 62. A value
        ' outside the bar's range raises an error that On Error Resume Next skips, leaving the bar
        ' unchanged.
        iPorc = dPorc
        frmProceso.Progreso1.Value = iPorc

        Application.DoEvents()

        ' Always returns False, so callers that check it never stop their process because of it.
        Return False

    End Function 'pfw_proceso()

    'Función que limpia objetos creados en el stack para 
    'eliminarlos de la memoria del sistema
    'Entra: obj objeto a limpiar
    'Salida: objeto limpiado y memoria liberada del stack
    Public Sub pfcOBJ_Limpiar(ByVal obj As [Object])
        Try

            ' ReleaseComObject throws for objects that are not COM wrappers; that case falls into
            ' the Catch. The Finally forces a garbage collection in every case.
            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing

        Catch ex As System.Exception
            obj = Nothing

        Finally
            'Regreso memoria del stack
            GC.Collect()
        End Try

    End Sub


#End Region

#Region "Rutinas de formatos a XML"

    ''' <summary>
    ''' Returns False on success or when the dialog is cancelled, and True after an error message
    ''' has been shown. When sArchivo is given, only that file is processed.
    ''' </summary>
    Public Function pfXML_DarFormato(sArchivo As String, boAbrirArchivos As Boolean, _
                              boFormato As Boolean _
                              , boQuitarSecEsc As Boolean) As Boolean

        Dim sMensaje As String
        Dim vArchivos() As String = New String(0) {}

        On Error GoTo L1

        sMensaje = "Error al dar formato al archivo XML"

        vArchivos(0) = sArchivo

        ' With no file passed, the user may pick several XML files.
        If sArchivo = "" Then

            'Archivos y Variables
            Dim dlgOpen As New OpenFileDialog

            'Variables del diálogo
            dlgOpen.Title = "Seleccionar archivo XML a dar formato"
            dlgOpen.DefaultExt = "xml"
            dlgOpen.Filter = "Archivos XML|*.xml"
            dlgOpen.FileName = ""
            dlgOpen.CheckFileExists = True
            dlgOpen.CheckPathExists = True
            dlgOpen.Multiselect = True

            'Directorio Inicial
            Dim sUbic As String = ""
            ' pfaUbic is called with False to fill sUbic with the stored folder for "XML_Formato",
            ' and with True after a pick to pass it the chosen folder.
            pfaUbic("XML_Formato", sUbic, False)
            dlgOpen.InitialDirectory = sUbic

            If dlgOpen.ShowDialog() <> DialogResult.OK Then Return False

            vArchivos = dlgOpen.FileNames

            If Not My.Computer.FileSystem.FileExists(vArchivos(0)) Then
                MsgBox("El archivo XML no existe" & vbCrLf & "Archivo: " & vArchivos(0), MsgBoxStyle.Critical, "Formato archivo XML")
                Return True
            End If

            sUbic = pfwPath_Dir(vArchivos(0))
            pfaUbic("XML_Formato", sUbic, True)

        End If

        ' Files that no longer exist are skipped without a message.
        For c1 = 0 To vArchivos.Length - 1

            If My.Computer.FileSystem.FileExists(vArchivos(c1)) Then

                Dim sDocXML As String = System.IO.File.ReadAllText(vArchivos(c1))

                ' This test is true when the text holds the prefix "Pago en una sola exhibici"
                ' past position 1 but not the full phrase with its accented letter. In that case,
                ' if isUTF8 returns False, the text is passed through Utf8Iso and saved as UTF-8
                ' before the main rewrite.
                If InStr(sDocXML, "Pago en una sola exhibición", vbTextCompare) < 1 And _
                                InStr(sDocXML, "Pago en una sola exhibici", vbTextCompare) > 1 Then

                    If Not isUTF8(sDocXML) Then
                        sDocXML = Utf8Iso(sDocXML)
                        System.IO.File.WriteAllText(vArchivos(c1), sDocXML, System.Text.Encoding.UTF8)
                    End If

                End If

                sDocXML = ""
                ' On failure, pfXML_UTF8 has already set sMensaje through ByRef. The jump reaches
                ' L1 with Err.Number at 0, so only that message is shown.
                If pfXML_UTF8(vArchivos(c1), boFormato, boQuitarSecEsc, sMensaje) Then GoTo L1
                ' The user is asked only for the first file, and answering No stops files from
                ' being opened for the rest of the loop.
                If boAbrirArchivos And c1 = 0 Then
                    If MsgBox("El archivo ha sido verificado con éxito. ¿ Desea abrirlo en este momento ?", _
                                vbYesNo + vbInformation + vbDefaultButton2, "Formato archivo XML") <> MsgBoxResult.Yes Then
                        boAbrirArchivos = False
                    End If
                End If

                If boAbrirArchivos Then
                    pfw_Archivo_PDF_Abrir(vArchivos(c1))
                End If

            End If

        Next 'c1(vArchivos)

        Return False

L1:
        If Err.Number <> 0 Then
            sMensaje = sMensaje & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If

        MsgBox(sMensaje, MsgBoxStyle.Critical, "Formato archivo XML")
        Return True

    End Function

    ''' <summary>
    ''' Each stage sets sError before it runs, so the L0 handler reports the stage that failed.
    ''' </summary>
    Private Function pfXML_UTF8(sArchivo As String, boFormato As Boolean, boQuitarSecEsc As Boolean, ByRef sError As String) As Boolean

        On Error GoTo L0

        sError = "Error al verificar el archivo XML del documento"

        'Rutinas para manejar errores
        If sArchivo = "" Then
            sError = "No se puede localizar el archivo seleccionado"
            Return True
        End If

        If Not System.IO.File.Exists(sArchivo) Then
            sError = "No se puede localizar el archivo: " & sArchivo
            Return True
        End If

        sError = "Error al cambiar el archivo a formato UTF-8"
        '--------------------------------------------------------------------------------------------------------------------

        Dim sDoc As String
        sDoc = System.IO.File.ReadAllText(sArchivo)

        'Ubicando los complementos
        Dim lInicio As Long
        Dim lPos As Long

        lInicio = InStr(1, sDoc, "<cfdi:Complemento", vbTextCompare)
        lPos = 0
        If lInicio > 0 Then
            lPos = InStr(lInicio + 1, sDoc, "<cfdi:Complemento", vbTextCompare)
        End If

        ' Only a document with at least two "<cfdi:Complemento" opening tags goes to
        ' pfCFD_VerifComplemento. If that call returns True, processing stops.
        If (lInicio > 0 And lPos > 0) Then
            If pfCFD_VerifComplemento(sArchivo, sError) Then
                Return True
            End If
        End If

        'Creo el archivo de respaldo del documento
        Dim sUbic As String
        Dim sArchivoW As String

        sUbic = ""
        pfaUbic("Ubic_Resp_CFDI", sUbic, False)
        If Not My.Computer.FileSystem.DirectoryExists(sUbic) Then
            My.Computer.FileSystem.CreateDirectory(sUbic)
        End If

        sArchivoW = sUbic & My.Computer.FileSystem.GetName(sArchivo)

        ' Tries backup names with the suffixes _00 through _100 and stops at the first one that
        ' does not exist. If all are taken, the _100 file is deleted below and reused.
        For c1 = 0 To 100
            sArchivoW = pfw_Archivo_CambiaFin(sUbic & My.Computer.FileSystem.GetName(sArchivo), _
                                                     "_" & Format(c1, "00"))
            If Not System.IO.File.Exists(sArchivoW) Then Exit For
        Next

        If System.IO.File.Exists(sArchivoW) Then
            System.IO.File.Delete(sArchivoW)
        End If

        sError = "Error al crear el archivo de respaldo"

        sDoc = System.IO.File.ReadAllText(sArchivo)
        ' After this move the original path is empty until the file is written again. The L0
        ' handler writes sDoc back if the move happened and a later step fails.
        My.Computer.FileSystem.MoveFile(sArchivo, sArchivoW)


        'Rutina que oculta las secuencias de escape
        If boQuitarSecEsc Then

            ' When both tags are found, the encoded CR LF "&#xD;&#xA;" is removed only from the
            ' text between "<cfdi:Comprobante" and "<cfdi:Emisor"; otherwise it is removed from
            ' the whole document.
            lInicio = InStr(1, sDoc, "<cfdi:Comprobante", vbTextCompare)
            lPos = InStr(lInicio + 1, sDoc, "<cfdi:Emisor", vbTextCompare)

            Dim sText As String = "&#xD;&#xA;"
            Dim sCad As String = sDoc

            'Remplazo solo en la sección del comprobante
            If lInicio > 0 And lPos > 0 Then
                Dim sComprob As String = Mid(sDoc, lInicio, lPos - lInicio)
                Dim sComprobW As String = Replace(sComprob, sText, "", , , vbTextCompare)
                sCad = Replace(sDoc, sComprob, sComprobW, , , vbTextCompare)
            Else
                sCad = Replace(sDoc, sText, "", , , vbTextCompare)
            End If

            sDoc = sCad

            sText = vbCrLf
            sDoc = Replace(sDoc, sText, "", , , vbTextCompare)

            ' Collapses runs of 1 to 20 spaces between ">" and "<". Each length is matched
            ' exactly, so the order of the loop does not matter; longer runs stay as they are.
            For lInicio = 1 To 20
                sText = ">" & Space(lInicio) & "<"
                sDoc = Replace(sDoc, sText, "><", , , vbTextCompare)
            Next

        End If

        'Quitando caracteres de control
        For lInicio = 17 To 17
            ' The loop runs once and strips only Chr(17).
            If InStr(sDoc, Chr(lInicio), vbTextCompare) > 0 Then
                sDoc = Replace(sDoc, Chr(lInicio), "", , , vbTextCompare)
            End If
        Next


        'Verifinado la codificación del documento
        sError = "Error al verificar la codificación del archivo XML"

        Dim sXML As String
        Dim lInicio2 As Integer
        Dim sCadWrite As String

        ' The text up to the first ">" is compared with this exact declaration. A different
        ' declaration is replaced, and a document that starts straight with an element gets the
        ' declaration added in front.
        sXML = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & "?>"
        lInicio2 = InStr(sDoc, ">", vbTextCompare)
        sCadWrite = Mid(sDoc, 1, lInicio2)

        If sCadWrite <> sXML Then

            If InStr(sCadWrite, "?xml", vbTextCompare) > 0 Then
                sDoc = sXML & Mid(sDoc, lInicio2 + 1)

            Else
                sDoc = sXML & sDoc

            End If


        End If

        ' Without formatting, the text is written with Encoding.UTF8. With formatting, XmlDocument
        ' parses and saves it, so malformed XML fails at LoadXml and goes to L0.
        If Not boFormato Then
            System.IO.File.WriteAllText(sArchivo, sDoc, System.Text.Encoding.UTF8)

        Else

            Dim oXML As New System.Xml.XmlDocument
            oXML.LoadXml(sDoc)
            oXML.Save(sArchivo)


        End If

        Return False

L0:

        ' Appends the runtime error number and description to the stage message that is returned
        ' through sError.
        sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description

        If Not My.Computer.FileSystem.FileExists(sArchivo) Then
            System.IO.File.WriteAllText(sArchivo, sDoc)

        End If

        Return True

    End Function


#End Region

End Module

' Checks a certificate file and its private key before use, and turns them into PEM files.
' Verification reads the certificate and takes a 20-character certificate number from its serial.
' It then checks the validity window against a document date, can list key usages, and compares
' the subject with an RFC. Finally it checks the key password and whether the key matches the
' certificate, either through PEM conversion helpers or a byte-array check. Conversions write into
' the CSD folder under AP_Ubicacion, and the file helpers judge success by whether the PEM file
' exists afterwards. The helpers return True on failure and explain it in sError or a critical
' message box.
Option Strict Off
Option Explicit On

Imports ZenroRel.modCatalogos
Imports ZenroRel.modACE_Comun
Imports ZenroRel.modACE_COM
Imports ZenroRel.modACE_DEF_VARS
Imports ZenroRel.modDef
Imports ZenroRel.modFuncionesGenerales
Imports ZenroRel.modVigencias
Imports ZenroRel.modXML
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

Module modCSD

    ''' <summary>
    ''' File-path overload: it converts the certificate and key to PEM files in AP_Ubicacion &amp;
    ''' "CSD\" and checks the key password and certificate/key correspondence through those files,
    ''' creating the folder first when it is missing.
    ''' </summary>
    Function pfCSD_Verif(sArchivoCer As String, sArchivoKey As String, sClave As String,
                         ByRef sNoCertificado As String, ByRef sCertificado As String,
                         ByRef sCSD_Tipo As String,
                         ByRef sCSD_Val_Ini As String, ByRef sCSD_Val_Fin As String,
                         ByRef sCSD_UsoLlave As String, ByRef sCSD_UsoExtLlave As String,
                         ByRef sCSD_CP_Llave As String, ByRef sCSD_CP_Corr As String,
                         ByRef sCSD_CP_RFC As String, sRFC As String,
                         boSoloVerifCSD As Boolean, fVerificacion As DateTime) As Boolean
201:    On Error GoTo L1
        ' sError is overwritten before each stage, so a runtime error trapped by On Error reports
        ' which stage was running.
        Dim sError As String = "Error al verificar el archivo CSD"

202:    sNoCertificado = ""
203:    sCertificado = ""
204:    sCSD_Tipo = "-"
205:    sCSD_UsoLlave = "-"
206:    sCSD_UsoExtLlave = "-"
207:    sCSD_CP_RFC = "-"  'No Existe Correspondencia entre el Certificado y el RFC"
208:    sCSD_CP_Llave = ""
209:    sCSD_CP_Corr = ""
210:    sCSD_Val_Ini = ""
211:    sCSD_Val_Fin = ""

212:    Dim sFileCer As String = FileIO.FileSystem.GetName(sArchivoCer)
213:    Dim sArchivo_Certificado_PEM As String = AP_Ubicacion & "CSD\" & sFileCer & ".pem"
214:    If Not FileIO.FileSystem.DirectoryExists(AP_Ubicacion & "CSD\") Then
215:        FileIO.FileSystem.CreateDirectory(AP_Ubicacion & "CSD\")
216:    End If
217:    If Not FileIO.FileSystem.FileExists(sArchivoCer) Then
218:        sError = "No se puede localizar el archivo del CSD"
219:        GoTo L1
220:    End If

221:    Dim sOpenSSL As String = ""
222:    If AP_OpenSSL Then
223:        Call pfCFD_OpenSSL(sOpenSSL)
224:        If sOpenSSL = "" Then
225:            sError = "No ha sido posible ubicar el servicio OpenSSL es posible que sea necesario instalar la librería faltante"
226:            GoTo L1
227:        End If
228:    End If

        'Obtener el número de certificado
229:    sError = "Error al verificar el archivo CSD, Número de Certificado"

230:    Dim RawData As Byte() = IO.File.ReadAllBytes(sArchivoCer)
231:    Dim Certificado As New X509Certificate2(RawData)

233:    sFileCer = Certificado.SerialNumber
234:    sNoCertificado = ""
235:    For Ii As Integer = 1 To Len(sFileCer)
236:        sNoCertificado = sNoCertificado & sFileCer.Chars(Ii)
237:        Ii += 1
238:    Next

239:    If Len(sNoCertificado) <> 20 Then
240:        sError = "No ha sido posible verificar el número del CSD"
241:        GoTo L1
242:    End If


243:    sError = "Error al verificar el archivo CSD, Inicio de la Vigencia del Certificado"
244:    sFileCer = Certificado.NotBefore
245:    Dim dFechaCertificado As DateTime = CVFecha_Certificado(sFileCer)
246:    If fVerificacion > #1/1/2012# Then
247:        If dFechaCertificado > fVerificacion Then
248:            sError = "La fecha del documento (" & pffFecha(fVerificacion, "FSL", True) & ") es anterior a la fecha de inicio de la vigencia del CSD actual (" & pffFecha(dFechaCertificado, "FSL", True) & ")"
249:            GoTo L1
250:        End If
251:    End If
252:    sCSD_Val_Ini = pffFecha(dFechaCertificado, "FT", True)

253:    sError = "Error al verificar el archivo CSD, Terminación de la Vigencia del Certificado"
254:    sFileCer = Certificado.NotAfter
255:    dFechaCertificado = CVFecha_Certificado(sFileCer)
256:    If fVerificacion > #1/1/2012# Then
257:        If fVerificacion > dFechaCertificado Then
258:            sError = "La fecha del documento (" & pffFecha(fVerificacion, "FSL", True) & ") es posterior a la fecha de terminación de la vigencia del CSD actual (" & pffFecha(dFechaCertificado, "FSL", True) & ")"
259:            GoTo L1
260:        End If
261:    End If
262:    sCSD_Val_Fin = pffFecha(dFechaCertificado, "FT", True)

263:    If pfCSD_ArchivoCer(sArchivoCer, sArchivo_Certificado_PEM, sOpenSSL, sCSD_UsoLlave, sError) Then
264:    Else

265:        Dim X509 As System.Security.Cryptography.X509Certificates.X509Certificate
266:        X509 = System.Security.Cryptography.X509Certificates.X509Certificate.CreateFromCertFile(sArchivoCer)
268:        If AP_TimbradoClieCerSaltoLinea Then 'saltos de línea
269:            sCertificado = Convert.ToBase64String(X509.Export(Security.Cryptography.X509Certificates.X509ContentType.Cert), Base64FormattingOptions.InsertLineBreaks)
270:        Else
271:            sCertificado = Convert.ToBase64String(X509.Export(Security.Cryptography.X509Certificates.X509ContentType.Cert))
272:        End If

273:        Dim sInfo As String = ""
274:        If boSoloVerifCSD Then
275:            Call pfCSD_UsoLLave(Certificado, sCSD_UsoLlave, sCSD_UsoExtLlave)
276:            If sCSD_UsoLlave = "" And sCSD_UsoExtLlave = "" Then
277:                FileIO.FileSystem.DeleteFile(sArchivo_Certificado_PEM)
282:                Return True
283:            Else
284:                If sCSD_UsoExtLlave <> "" Then sCSD_Tipo = "Fiel" Else sCSD_Tipo = "CSD"
285:            End If

        End If 'FIN SI SOLO VARIFICAR_CSD


286:        If InStr(X509.Subject.ToString, sRFC, CompareMethod.Text) > 0 And sRFC <> "" Then
287:            sCSD_CP_RFC = "Existe correspondencia entre el Certificado y el RFC"
288:        Else
289:            sCSD_CP_RFC = "NO existe correspondencia entre el Certificado y el RFC"
290:        End If
291:        sFileCer = FileIO.FileSystem.GetName(sArchivoKey)
292:        Dim sArchivoKey_PEM As String = AP_Ubicacion & "CSD\" & sFileCer & ".pem"

293:        If pfCSD_ArchivoKey(sArchivoKey, sClave, sArchivoKey_PEM, AP_Ubicacion & "CSD\", sFileCer, sOpenSSL, sError) Then
294:            sCSD_CP_Llave = "Contraseña Incorrecta" '"La contraseña para la llave privada es incorrecta"
295:        Else
296:            sCSD_CP_Llave = "Contraseña Correcta" '"La contraseña para la llave privada es correcta"

297:            sError = "Error al verificar la llave pública del certificado, paso # 1"
298:            If AP_OpenSSL Then
                Else
                    ' Used only when OpenSSL is off: the Chilkat-based helper compares the
                    ' certificate with the key PEM, and the function returns False only when the
                    ' helper returns False and reports the exact correspondence text.
                    If Not pfCFD_Verif_CSD_Chilkat(sArchivoCer, sArchivoKey_PEM, AP_Ubicacion & "CSD\", sCSD_CP_Corr, sError) _
                       And sCSD_CP_Corr = "Existe correspondencia entre el Certificado y la Clave Privada" Then Return False
299:            End If
        End If
        End If


' Shared exit for the GoTo jumps and trapped runtime errors: it adds the runtime error number and
' description when there is one, shows sError in a critical message box, and returns True.
L1:
300:    If Err.Number <> 0 Then sError &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
301:    MsgBox(sError, MsgBoxStyle.Critical, "Verificación de CSD")
302:    Return True
    End Function


    ''' <summary>
    ''' Reads both files fully and hands the bytes to the byte-array overload; there is no error
    ''' handler here, so a missing or unreadable file throws to the caller instead of showing a
    ''' message box.
    ''' </summary>
    Function pfCSD_Verif2(sArchivoCer As String, sArchivoKey As String, sClave As String,
                          ByRef sNoCertificado As String, ByRef sCertificado As String,
                          ByRef sCSD_Tipo As String,
                          ByRef sCSD_Val_Ini As String, ByRef sCSD_Val_Fin As String,
                          ByRef sCSD_UsoLlave As String, ByRef sCSD_UsoExtLlave As String,
                          ByRef sCSD_CP_Llave As String, ByRef sCSD_CP_Corr As String,
                          ByRef sCSD_CP_RFC As String, sRFC As String,
                          boSoloVerifCSD As Boolean, fVerificacion As DateTime) As Boolean

        Dim vCSDCer As Byte() = IO.File.ReadAllBytes(sArchivoCer)
        Dim vCSDKey As Byte() = IO.File.ReadAllBytes(sArchivoKey)
        Return pfCSD_Verif(vCSDCer, vCSDKey, sClave, sNoCertificado, sCertificado, sCSD_Tipo, sCSD_Val_Ini, sCSD_Val_Fin, sCSD_UsoLlave, sCSD_UsoExtLlave, sCSD_CP_Llave, sCSD_CP_Corr, sCSD_CP_RFC, sRFC, boSoloVerifCSD, fVerificacion)


    End Function


    ''' <summary>
    ''' Byte-array overload: the same checks as the file version, with no temporary files; the final
    ''' key check is left to Certificados.CSD_Verificar, whose result becomes this function's
    ''' result.
    ''' </summary>
    Function pfCSD_Verif(aCert As Byte(), aKey As Byte(), sClave As String,
                         ByRef sNoCertificado As String, ByRef sCertificado As String,
                         ByRef sCSD_Tipo As String,
                         ByRef sCSD_Val_Ini As String, ByRef sCSD_Val_Fin As String,
                         ByRef sCSD_UsoLlave As String, ByRef sCSD_UsoExtLlave As String,
                         ByRef sCSD_CP_Llave As String, ByRef sCSD_CP_Corr As String,
                         ByRef sCSD_CP_RFC As String, sRFC As String,
                         boSoloVerifCSD As Boolean, fVerificacion As DateTime) As Boolean
        On Error GoTo L0
        Dim sError As String = "Error al verificar el archivo CSD"

        ' All outputs are reset first, so a failure partway through leaves known values: "-" for
        ' type, usages and RFC match, and "" for the rest.
        sNoCertificado = ""
        sCertificado = ""
        sCSD_Tipo = "-"
        sCSD_UsoLlave = "-"
        sCSD_UsoExtLlave = "-"
        sCSD_CP_RFC = "-"  'No Existe Correspondencia entre el Certificado y el RFC"
        sCSD_CP_Llave = ""
        sCSD_CP_Corr = ""
        sCSD_Val_Ini = ""
        sCSD_Val_Fin = ""
161:    sError = "Error al verificar el archivo CSD, Número de Certificado"

        ' A certificate that cannot be parsed throws here, and On Error sends it to L0 with the
        ' certificate-number message.
        Dim Certificado As New X509Certificate2(aCert)

        ' The loop advances Ii twice per pass (Ii += 1 plus Next), so it copies the characters at
        ' zero-based positions 1, 3, 5 and so on. For a 40-character serial Ii runs 1, 3, …, 39
        ' and yields exactly 20 characters.
        Dim sFileCer As String = Certificado.SerialNumber
        sNoCertificado = ""
        For Ii As Integer = 1 To Len(sFileCer)
            sNoCertificado = sNoCertificado & sFileCer.Chars(Ii)
            Ii += 1
        Next

        ' Any serial that does not give exactly 20 characters is rejected before the dates are
        ' checked.
        If Len(sNoCertificado) <> 20 Then
            sError = "No ha sido posible verificar el número del CSD"
            GoTo L0
        End If

        sError = "Error al verificar el archivo CSD, Inicio de la Vigencia del Certificado"
        ' With Option Strict Off, the NotBefore date is turned into text implicitly and then
        ' passed to CVFecha_Certificado.
        sFileCer = Certificado.NotBefore

        Dim dFechaCertificado As DateTime = CVFecha_Certificado(sFileCer)
        ' The date checks run only when fVerificacion is after 1 Jan 2012. Passing an earlier
        ' date, such as DateTime.MinValue, skips both window checks but still fills sCSD_Val_Ini
        ' and sCSD_Val_Fin.
        If fVerificacion > #1/1/2012# Then
            ' A document date before the certificate's start date fails with both dates in the
            ' message.
            If fVerificacion < dFechaCertificado Then
                sError = "La fecha del documento (" & pffFecha(fVerificacion, "FSL", True) & ") es anterior a la fecha de inicio de la vigencia del CSD actual (" & pffFecha(dFechaCertificado, "FSL", True) & ")"
                GoTo L0
            End If
        End If
        sCSD_Val_Ini = pffFecha(dFechaCertificado, "FT", True)

        sError = "Error al verificar el archivo CSD, Terminación de la Vigencia del Certificado"
        sFileCer = Certificado.NotAfter
        dFechaCertificado = CVFecha_Certificado(sFileCer)
        If fVerificacion > #1/1/2012# Then
            ' Likewise, a document date after NotAfter fails.
            If fVerificacion > dFechaCertificado Then
                sError = "La fecha del documento (" & pffFecha(fVerificacion, "FSL", True) & ") es posterior a la fecha de terminación de la vigencia del CSD actual (" & pffFecha(dFechaCertificado, "FSL", True) & ")"
                GoTo L0
            End If
        End If
        sCSD_Val_Fin = pffFecha(dFechaCertificado, "FT", True)

        ' Key usages are read only in verify-only mode; otherwise sCSD_UsoLlave, sCSD_UsoExtLlave
        ' and sCSD_Tipo keep their "-" values.
        If boSoloVerifCSD Then
            Call pfCSD_UsoLLave(Certificado, sCSD_UsoLlave, sCSD_UsoExtLlave)
            ' A certificate with neither usage list returns True with no message box and skips the
            ' RFC and key checks.
            If sCSD_UsoLlave = "" And sCSD_UsoExtLlave = "" Then
                Return True
            Else
                ' Any extended key usage marks the certificate as "Fiel"; one with only basic key
                ' usage is "CSD".
                If sCSD_UsoExtLlave <> "" Then sCSD_Tipo = "Fiel" Else sCSD_Tipo = "CSD"
            End If

        End If
        ' InStr compares case-insensitively and returns 1 for an empty search string, so the sRFC
        ' <> "" test keeps a blank RFC from counting as a match.
        If InStr(Certificado.Subject.ToString, sRFC, CompareMethod.Text) > 0 And sRFC <> "" Then
            sCSD_CP_RFC = "Existe correspondencia entre el Certificado y el RFC"
        Else
            sCSD_CP_RFC = "NO existe correspondencia entre el Certificado y el RFC"
        End If


        'Verificación de correspondencia 
        'crea certificados/llaves
        Return Certificados.Certificados.CSD_Verificar(aCert, aKey, sClave, sCSD_CP_Llave, sCSD_CP_Corr)

' Same exit handling as L1: it appends runtime error details when present, shows the message and
' returns True.
L0:
        If Err.Number <> 0 Then sError &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sError, MsgBoxStyle.Critical, "Verificación de CSD")
        Return True


    End Function

    ''' <summary>
    ''' Builds the PEM paths from the certificate number, e.g. sUbic_CSD &amp; N &amp; "_Cer.PEM"
    ''' and sUbic_CSD &amp; N &amp; "_Key.PEM", then converts the certificate before the key. It
    ''' returns True with sError set at the first failure and False when both PEM files are
    ''' produced.
    ''' </summary>
    Function pfCSD_CreaPEM(sArchivo_Certificado As String, sArchivo_Key As String, sClave As String,
                           ByRef sNoCertificado As String,
                           sUbic_CSD As String,
                           ByRef sArchivo_Certificado_PEM As String,
                           ByRef sArchivoKey_PEM As String,
                           sOpenSSL As String, ByRef sError As String) As Boolean
        ' No On Error here, so a missing certificate file or bad certificate data throws to the
        ' caller rather than returning True.
        sError = "Error al cargar los datos del CSD"

        Dim RawData As Byte() = IO.File.ReadAllBytes(sArchivo_Certificado)
        Dim Certificado As New X509Certificate2(RawData)

        ' The same alternate-character extraction as in pfCSD_Verif: a 40-character serial gives
        ' the 20-character number used in the file names.
        Dim sFileCer As String = Certificado.SerialNumber
        sNoCertificado = ""
        For Ii As Integer = 1 To Len(sFileCer)
            sNoCertificado = sNoCertificado & sFileCer.Chars(Ii)
            Ii += 1
        Next

        If Len(sNoCertificado) <> 20 Then
            sError = "No ha sido posible verificar el número del CSD"
            Return True
        End If

        sArchivo_Certificado_PEM = sUbic_CSD & sNoCertificado & "_Cer.PEM"
        sArchivoKey_PEM = sUbic_CSD & sNoCertificado & "_Key.PEM"


        ' The literal "" is passed for the ByRef usage argument, so nothing assigned to it is
        ' kept. A failed conversion returns True with sError set by the call that failed.
        If pfCSD_ArchivoCer(sArchivo_Certificado, sArchivo_Certificado_PEM, sOpenSSL, "", sError) Then Return True


        ' The key is converted only after the certificate succeeded, and the certificate number is
        ' passed as the base file name.
        If pfCSD_ArchivoKey(sArchivo_Key, sClave, sArchivoKey_PEM, sUbic_CSD, sNoCertificado, sOpenSSL, sError) Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Returns True when the key file is missing or no key PEM exists after conversion, otherwise
    ''' False. With AP_OpenSSL set, nothing is converted here, so the result depends only on a PEM
    ''' already at sArchivoKey_PEM.
    ''' </summary>
    Function pfCSD_ArchivoKey(sArchivoKey As String, sClave As String,
                              sArchivoKey_PEM As String, sUbic_CSD As String, sNomArchivo As String,
                              sOpenSSL As String, ByRef sError As String) As Boolean

        ' The generic message stays in sError on success too; callers should rely on the return
        ' value, not on sError being empty.
        sError = "Error al verificar el archivo de la llave del CSD"
        If Not FileIO.FileSystem.FileExists(sArchivoKey) Then
            sError = "No se puede localizar el archivo de la llave del CSD. Error: No se puede localizar el archivo KEY en la ubicación: " & sArchivoKey
            Return True
        End If

        If AP_OpenSSL Then
        Else
            ' The Chilkat-based helper converts the key with the password, and its own failure
            ' (True) is passed straight up with its sError.
            If pfCFD_ArchivoKey_Chilkat(sArchivoKey, sClave, sArchivoKey_PEM, sUbic_CSD, sNomArchivo, "", sError) Then Return True
        End If


        ' A key PEM that is missing after conversion is reported as a wrong password.
        If Not FileIO.FileSystem.FileExists(sArchivoKey_PEM) Then
            sError = "No ha sido posible verificar el archivo de la llave del CSD. Error : Contraseña Incorrecta"  '"La contraseña para la llave privada es incorrecta"
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Converts the certificate to PEM through the Chilkat-based helper when OpenSSL is off. The
    ''' helper's return value is ignored, and success is judged only by whether sArchivoCer_PEM
    ''' exists afterwards.
    ''' </summary>
    Function pfCSD_ArchivoCer(sArchivoCer As String,
                              sArchivoCer_PEM As String, sOpenSSL As String,
                              ByRef sCSD_UsoLlave As String,
                              ByRef sError As String) As Boolean

        If AP_OpenSSL Then
        Else
            pfCFD_ArchivoCer_Chilkat(sArchivoCer, sArchivoCer_PEM)
        End If

        If Not FileIO.FileSystem.FileExists(sArchivoCer_PEM) Then
            sError = "No ha sido posible verificar el archivo del CSD, paso # 2"
            If FileIO.FileSystem.FileExists(sArchivoCer_PEM) Then FileIO.FileSystem.DeleteFile(sArchivoCer_PEM)
            Return True
        End If
        Return False


    End Function

    ''' <summary>
    ''' Deletes the temporary certificate, key and PEM files from AP_Ubicacion &amp; "CSD\" and
    ''' always returns False.
    ''' </summary>
    Function pfCSD_BorrarTemp(sNoCertificado As String) As Boolean


        ' File errors are ignored so one locked or missing file does not stop the rest of the
        ' cleanup.
        On Error Resume Next
        Dim sArchivo As String
        Dim sUbic_CSD As String = AP_Ubicacion & "CSD\"
        ' An empty number is replaced with "00000" before the patterns are built, so the .cer and
        ' .key patterns still carry a name.
        If sNoCertificado = "" Then sNoCertificado = "00000"
        ' The patterns match the numbered .cer and .key files and every .pem file in the folder,
        ' whichever certificate it came from.
        Dim sWild As String() = {sNoCertificado & ".cer", sNoCertificado & ".key", "*.pem"}

        ' Only the top level of the CSD folder is searched; subfolders are left alone.
        For Each sArchivo In My.Computer.FileSystem.GetFiles(sUbic_CSD, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, sWild)
            System.IO.File.Delete(sArchivo)
        Next
        ' Clears any error left by Resume Next so it does not reach the caller through Err.
        Err.Clear()


105:    Return False

    End Function

    Private Function pfCSD_UsoLLave(ClieCertDatos As X509Certificate2, ByRef sCSD_UsoLlave As String, ByRef sCSD_UsoExtLlave As String) As Boolean
        Dim Extension As X509Extension

        sCSD_UsoLlave = ""
        sCSD_UsoExtLlave = ""
        For Each Extension In ClieCertDatos.Extensions
            If Extension.Oid.Value = "2.5.29.15" Then
                Dim Key_Usage_Extension = DirectCast(Extension, X509KeyUsageExtension)
                ' Each flag is tested separately with a bit mask. For example, DigitalSignature
                ' plus NonRepudiation builds "Digital Signature, Non Repudiation, " before the
                ' trim.
                If (Key_Usage_Extension.KeyUsages And X509KeyUsageFlags.DigitalSignature) = X509KeyUsageFlags.DigitalSignature Then sCSD_UsoLlave &= "Digital Signature, "
                If (Key_Usage_Extension.KeyUsages And X509KeyUsageFlags.NonRepudiation) = X509KeyUsageFlags.NonRepudiation Then sCSD_UsoLlave &= "Non Repudiation, "
                If (Key_Usage_Extension.KeyUsages And X509KeyUsageFlags.KeyEncipherment) = X509KeyUsageFlags.KeyEncipherment Then sCSD_UsoLlave &= "Key Encipherment, "
                If (Key_Usage_Extension.KeyUsages And X509KeyUsageFlags.DataEncipherment) = X509KeyUsageFlags.DataEncipherment Then sCSD_UsoLlave &= "Data Encipherment, "
                If (Key_Usage_Extension.KeyUsages And X509KeyUsageFlags.KeyAgreement) = X509KeyUsageFlags.KeyAgreement Then sCSD_UsoLlave &= "Key Agreement, "
                If (Key_Usage_Extension.KeyUsages And X509KeyUsageFlags.KeyCertSign) = X509KeyUsageFlags.KeyCertSign Then sCSD_UsoLlave &= "Key Cert Sign, "
                If (Key_Usage_Extension.KeyUsages And X509KeyUsageFlags.CrlSign) = X509KeyUsageFlags.CrlSign Then sCSD_UsoLlave &= "Crl Sign, "
                If (Key_Usage_Extension.KeyUsages And X509KeyUsageFlags.EncipherOnly) = X509KeyUsageFlags.EncipherOnly Then sCSD_UsoLlave &= "Encipher Only, "
                ' Mid drops the last two characters, the trailing ", ", so the example becomes
                ' "Digital Signature, Non Repudiation".
                If sCSD_UsoLlave <> "" Then sCSD_UsoLlave = Mid(sCSD_UsoLlave, 1, sCSD_UsoLlave.Length - 2)

            ElseIf Extension.Oid.Value = "2.5.29.37" Then
                Dim ext = DirectCast(Extension, X509EnhancedKeyUsageExtension)

                Dim oids As System.Security.Cryptography.OidCollection = ext.EnhancedKeyUsages
                Dim oidUso As Oid
                For Each oidUso In oids
                    ' The friendly name is used when the platform has one; otherwise the dotted
                    ' OID value is listed, so the list never has blank entries.
                    sCSD_UsoExtLlave &= If(oidUso.FriendlyName <> "", oidUso.FriendlyName, oidUso.Value) & ", "

                Next
                ' The same trailing ", " trim as for key usage.
                If sCSD_UsoExtLlave <> "" Then sCSD_UsoExtLlave = Mid(sCSD_UsoExtLlave, 1, sCSD_UsoExtLlave.Length - 2)


            End If
        Next

        ' The return value carries no information; the results come back only through the ByRef
        ' strings.
        Return False

    End Function

    ''' <summary>
    ''' Returns a SHA-256 hash of the text and key, encoded in Base64.
    ''' </summary>
    Function pfCSD_Hash(texto As String, llave As String) As String
        '|Original_String|+|base64_string_cert_public|

        Dim oSha256 As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
        ' The input is framed as "|" & texto & "|+|" & llave & "|" in UTF-8. For example, texto
        ' "a" and llave "b" hash the text "|a|+|b|".
        Dim hashedBytes As Byte() = oSha256.ComputeHash(System.Text.Encoding.UTF8.GetBytes("|" & texto & "|+|" & llave & "|"))
        ' A SHA-256 hash is 32 bytes, so the Base64 result is always 44 characters long, with one
        ' "=" of padding.
        Return System.Convert.ToBase64String(hashedBytes)

    End Function


End Module

''' <summary>
''' Wraps the Chilkat library to handle a digital seal certificate (.cer) and its password-protected
''' private key (.key). It decrypts the key to PEM, exports the certificate to PEM, checks that
''' certificate and key share an RSA modulus, and produces base64 RSA-SHA1 signatures of text. The
''' two Functions report failure by returning True and filling sError, while the Subs throw
''' exceptions carrying Chilkat's LastErrorText. The check function loads a PEM key like the one
''' pfCFD_ArchivoKey_Chilkat writes. Paths are built by plain concatenation with sUbic_CSD, so that
''' folder string needs its trailing separator.
''' </summary>
Module modChilkat

    ''' <summary>
    ''' Compares the certificate's public-key modulus with the PEM private key's modulus by
    ''' exporting each to a temporary XML file and reading its Modulus element. It returns True only
    ''' when an exception occurs. A mismatch still returns False, but it sets sError and a status
    ''' text, so callers must check sError too.
    ''' </summary>
    Function pfCFD_Verif_CSD_Chilkat(ByVal sArchivoCer As String, ByVal sArchivoKey_PEM As String,
                                     ByVal sUbic_CSD As String, ByRef sCSD_CP_RFC As String, ByRef sError As String) As Boolean

        'Variables
        Dim ChCertificado As New Chilkat.Cert
        Dim ChKeyPriv As New Chilkat.PrivateKey
        Dim ChXml As New Chilkat.Xml
        Dim sCertRSA As String
        Dim sKeyRSA As String
        Dim sArchCSD As String
        Dim sArchPrivadaCSD As String

        ' This default status remains if an exception stops the work before the comparison.
        sCSD_CP_RFC = "Error al cargar el Certificado de Sello Digital / FIEL"

        Try

            'rutas para Archivos Temporales
            sArchCSD = sUbic_CSD & "cer.xml"
            sArchPrivadaCSD = sUbic_CSD & "key.xml"

            ' Old temporary files are removed first so a file left by an earlier run is never read
            ' back as current data.
            If System.IO.File.Exists(sArchCSD) = True Then
                System.IO.File.Delete(sArchCSD)
            End If
            If System.IO.File.Exists(sArchPrivadaCSD) = True Then
                System.IO.File.Delete(sArchPrivadaCSD)
            End If

            'cargar el certificado CER
            If ChCertificado.LoadFromFile(sArchivoCer) <> True Then
                Throw New Exception(ChCertificado.LastErrorText)
            End If

            'conversion al certificado a archivo XML y carga del xml en chilkat XML
            If ChCertificado.ExportPublicKey.SaveXmlFile(sArchCSD) <> True Then
                Throw New Exception(ChCertificado.LastErrorText)
            End If

            If ChXml.LoadXmlFile(sArchCSD) <> True Then
                Throw New Exception(ChXml.LastErrorText)
            End If

            'conversion del certificado a RSA Modulus
            sCertRSA = ChXml.GetRoot.GetChildContent("Modulus")
            System.IO.File.Delete(sArchCSD)

            'cargar la llave privada
            If ChKeyPriv.LoadPemFile(sArchivoKey_PEM) <> True Then
                Throw New Exception(ChKeyPriv.LastErrorText)
            End If

            'conversion de la llave privada PEM a objeto XML y carga del archivo xml en chilkat XML
            If ChKeyPriv.SaveXmlFile(sArchPrivadaCSD) <> True Then
                Throw New Exception(ChKeyPriv.LastErrorText)
            End If

            ' The same Xml object is reused; loading the key file replaces the certificate
            ' document already read.
            If ChXml.LoadXmlFile(sArchPrivadaCSD) <> True Then
                Throw New Exception(ChXml.LastErrorText)
            End If

            'conversion de la llave privada a RSA Modulus
            sKeyRSA = ChXml.GetRoot.GetChildContent("Modulus")
            System.IO.File.Delete(sArchPrivadaCSD)

            If sCertRSA = sKeyRSA Then
                sCSD_CP_RFC = "Existe correspondencia entre el Certificado y la Clave Privada"
            Else
                sCSD_CP_RFC = "NO existe correspondencia entre el Certificado y la Clave Privada"
                sError = "La llave publica no parece pertenecer al CSD actual" & vbCrLf & _
                         "NO existe correspondencia entre el Certificado y la Clave Privada"
            End If

        Catch ex As Exception
            ' The exception text is appended after a comma, so an empty sError ends up starting
            ' with ", ".
            sError += ", " + ex.ToString
            Return True
        Finally
            ' Finally runs on both paths, including after Return True, so the Chilkat objects are
            ' disposed either way.
            If ChCertificado IsNot Nothing Then
                ChCertificado.Dispose()
            End If
            If ChKeyPriv IsNot Nothing Then
                ChKeyPriv.Dispose()
            End If
            If ChXml IsNot Nothing Then
                ChXml.Dispose()
            End If
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Decrypts the PKCS#8 encrypted .key with sPassW and saves it unencrypted as PKCS#8 PEM at
    ''' sArchivoKey_PEM. It returns True on failure, with sError and sCSD_CP_Llave describing the
    ''' cause.
    ''' </summary>
    Function pfCFD_ArchivoKey_Chilkat(ByVal sArchivoKey As String, ByVal sPassW As String,
                                      ByVal sArchivoKey_PEM As String, ByVal sUbic_CSD As String,
                                      ByVal sNomArchivo As String, ByRef sCSD_CP_Llave As String, ByRef sError As String) As Boolean

        'Variables
        Dim ChKeyPriv As New Chilkat.PrivateKey
        Dim sArchivoXML As String
        Dim sLlave As String
        Dim ChXML As Chilkat.Xml

        sCSD_CP_Llave = "Error al verificar el archivo llave del certificado de sello digital"

        If ChKeyPriv.LoadPkcs8EncryptedFile(sArchivoKey, sPassW) <> True Then
            sError = "No ha sido posible verificar el archivo de la llave del CSD. Error : Contraseña Incorrecta"
            sCSD_CP_Llave = "Contraseña Incorrecta"

            ChXML = New Chilkat.Xml
            sArchivoXML = sUbic_CSD & sNomArchivo & ".xml"
            sArchivoXML = ChKeyPriv.LastErrorXml

            'Si existe el XML del error retornado por Chilkat
            If ChXML.LoadXml(sArchivoXML) = True Then
                sLlave = ChXML.GetRoot.GetChildContent("Error")
                If sLlave <> "" Then
                    sError = "No ha sido posible verificar el archivo de la llave del CSD. Error : " & sLlave
                End If
            End If

            Return True
        Else

            ' In VB, comparing a String to Nothing with = is also true for an empty string, so an
            ' empty key export counts as a failed decryption.
            If ChKeyPriv.GetXml() = Nothing Then
                sError = "No ha sido posible verificar el archivo de la llave del CSD. Error : Contraseña Incorrecta"
                sCSD_CP_Llave = "Contraseña Incorrecta"
                Return True
            Else
                If ChKeyPriv.SavePkcs8PemFile(sArchivoKey_PEM) <> True Then
                    sError = "No ha sido posible guardar el archivo de la llave del CSD. Error : " & ChKeyPriv.LastErrorText
                    Return True
                End If
            End If

            Return False
        End If

    End Function

    ''' <summary>
    ''' Exports the loaded certificate as a PEM file, and throws with Chilkat's error text if the
    ''' .cer cannot be loaded.
    ''' </summary>
    Sub pfCFD_ArchivoCer_Chilkat(ByVal sArchivoCer As String, ByVal sArchivoCer_PEM As String)

        'Variables
        Dim ChCertificado As New Chilkat.Cert

        If ChCertificado.LoadFromFile(sArchivoCer) <> True Then
            Throw New Exception(ChCertificado.LastErrorText)
        End If
        ChCertificado.ExportCertPemFile(sArchivoCer_PEM)

    End Sub

    ''' <summary>
    ''' Decrypts the key from the encrypted .key file on every call, then signs sCadena with RSA
    ''' over SHA-1 and returns the base64 signature in sSello.
    ''' </summary>
    Sub pfCFD_SelloSHA1_Chilkat(ByVal sArchivoKey As String, ByVal sPassW As String, ByVal sArchivoKey_PEM As String,
                                ByVal sCadena As String, ByRef sSello As String)

        'Variables
        Dim ChKeyPriv As New Chilkat.PrivateKey
        Dim sLlave As String
        Dim ChRSA As New Chilkat.Rsa

        If ChKeyPriv.LoadPkcs8EncryptedFile(sArchivoKey, sPassW) <> True Then
            Throw New Exception(ChKeyPriv.LastErrorText)
        End If
        sLlave = ChKeyPriv.GetXml

        ChRSA.ImportPrivateKey(sLlave)
        ' Big-endian output, UTF-8 bytes of the input and base64 encoding together fix the exact
        ' seal text produced.
        ChRSA.LittleEndian = False
        ChRSA.Charset = "UTF-8"
        ChRSA.EncodingMode = "base64"
        ChRSA.UnlockComponent("CHILKAT_UNLOCK_CODE_PLACEHOLDER")
        sSello = ChRSA.SignStringENC(sCadena, "sha1")

    End Sub

    ''' <summary>
    ''' Signs the way pfCFD_SelloSHA1_Chilkat does, but reads the text from a .cad file and also
    ''' writes the seal to a .sha1 file. For example, sUbic_CSD "C:\CSD\" with sNomArchivo "F001"
    ''' reads C:\CSD\F001.cad and writes C:\CSD\F001.sha1.
    ''' </summary>
    Sub pfCFD_SelloSHA1_Chilkat2(ByVal sArchivoKey As String, ByVal sPassW As String, ByVal sArchivoKey_PEM As String,
                                 ByVal sNomArchivo As String, ByVal sUbic_CSD As String, ByRef sSello As String)

        'Variables
        Dim ChKeyPriv As New Chilkat.PrivateKey
        Dim sLlave As String
        Dim ChRSA As New Chilkat.Rsa
        Dim sArchivoCad As String
        Dim sRutaArCad As String
        Dim sArchivoSello As String
        Dim sRutaSello As String

        If ChKeyPriv.LoadPkcs8EncryptedFile(sArchivoKey, sPassW) <> True Then
            Throw New Exception(ChKeyPriv.LastErrorText)
        End If
        sLlave = ChKeyPriv.GetXml

        ChRSA.ImportPrivateKey(sLlave)
        ChRSA.LittleEndian = False
        ChRSA.Charset = "UTF-8"
        ChRSA.EncodingMode = "base64"
        ChRSA.UnlockComponent("CHILKAT_UNLOCK_CODE_PLACEHOLDER")

        sArchivoCad = sNomArchivo & ".cad"
        sRutaArCad = sUbic_CSD & sArchivoCad
        ' ReadAllText decodes using a byte-order mark or UTF-8 by default, and the string is then
        ' re-encoded as UTF-8 for signing.
        sArchivoCad = System.IO.File.ReadAllText(sRutaArCad)

        sSello = ChRSA.SignStringENC(sArchivoCad, "sha1")

        sArchivoSello = sNomArchivo & ".sha1"
        sRutaSello = sUbic_CSD & sArchivoSello

        ' WriteAllText overwrites any existing .sha1 file and writes UTF-8 without a byte-order
        ' mark.
        System.IO.File.WriteAllText(sRutaSello, sSello)

    End Sub

End Module

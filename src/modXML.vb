' Writes the SAT electronic accounting XML files: the chart of accounts in schema 1.3 and 1.1, and
' the trial balance in schema 1.1. Each function takes rows of "||"-separated fields. When both a
' certificate file and a key file exist, it first builds a pipe-delimited original string from the
' header and the rows and has pfCFD_CreaSello sign it. It then streams the root element, its
' header attributes, the seal with the Base64 certificate, and one Ctas element per row through an
' XmlWriter. All three return False when the file is written and True on failure, showing a
' message box.
Partial Module modXML


    ''' <summary>
    ''' Writes the chart of accounts in schema 1.3. Each row of aDatos is split on "||". Field 0 is
    ''' ignored, and fields 1 to 6 become CodAgrup, NumCta, Desc, SubCtaDe, Nivel and Natur. Every
    ''' row therefore needs at least seven fields, or the index error is handled at L0.
    ''' </summary>
    Public Function pfrXML_CatCtas(ByVal sRFC As String, ByVal sArchivo As String, ByVal fPeriodo As Date, ByVal aDatos() As String,
                          ByVal sArchivo_Certificado As String, Optional ByVal sArchivo_Key As String = "", Optional ByVal sClave As String = "",
                          Optional ByVal sNoCertificado As String = "") As Boolean


        ' From here on, any runtime error jumps to L0, which shows the message and returns True.
        ' That includes an unreadable certificate, a bad target path or a short row.
        On Error GoTo L0

        ' Genera Archivo XML
        ' Catálogo de Cuentas para SAT 1.3
        ' Creo Documento XML en Disco

        Dim sMsg As String = "Error al crear el archivo XML para el Catálogo de Cuentas"
        Dim aCampos() As String, sCadena As String = ""


        ' A certificate or key path that does not point to an existing file is blanked. This later
        ' skips the signing block, so the function writes an unsigned file instead of raising an
        ' error.
        If sArchivo_Certificado <> "" Then
            If Not System.IO.File.Exists(sArchivo_Certificado) Then
                sArchivo_Certificado = ""
            End If
        End If
        ' Buscamos si existe el archivo Key
        If sArchivo_Key <> "" Then
            If Not System.IO.File.Exists(sArchivo_Key) Then
                sArchivo_Key = ""
            End If
        End If


        Dim oWrt As System.Xml.XmlWriter
        Dim sNS As String, sNS_esq As String, sCadena_Esquema As String


        ' Signing needs both files. If either is missing, sCadena stays empty and the Sello,
        ' noCertificado and Certificado attributes are not written.
        If sArchivo_Certificado <> "" And sArchivo_Key <> "" Then

            ' Preparar Sello Digital

            'Catalogo 1.3
            'crear cadena_original

            sCadena = "|"
            ' The original string opens with "||" and then the header values, in the same order as
            ' the root attributes. For month 3 the header reads "||1.3|<RFC>|03|<year>".
            sCadena += "|1.3"
            sCadena += "|" & sRFC
            sCadena += "|" & Format(fPeriodo.Month, "00")
            sCadena += "|" & fPeriodo.Year

            For u As Integer = 0 To aDatos.Count - 1
                ' Split on "||" leaves whatever precedes the first separator in index 0. So a row
                ' "x||A||B||..." gives aCampos(1) = "A".
                aCampos = Split(aDatos(u), "||", , CompareMethod.Text)
                For k As Integer = 1 To aCampos.Length - 1
                    ' Each field from index 1 on goes through CS_QuitarSaltos, then has runs of
                    ' spaces collapsed to one and is trimmed. For example, "  Caja   chica "
                    ' becomes "Caja chica" in the signed string.
                    aCampos(k) = CS_QuitarSaltos(aCampos(k))
                    While InStr(aCampos(k), "  ", CompareMethod.Text) > 0
                        aCampos(k) = Replace(aCampos(k), "  ", " ", , , CompareMethod.Text)
                    End While
                    aCampos(k) = Replace(aCampos(k), "  ", " ", , , CompareMethod.Text)
                    aCampos(k) = Trim(aCampos(k))
                Next
                sCadena += "|" & aCampos(1)
                sCadena += "|" & aCampos(2)
                sCadena += "|" & aCampos(3)
                ' An empty SubCtaDe is left out of the string entirely, not written as an empty
                ' segment. This matches the optional attribute written below, and the two must
                ' stay in step for the seal to match the document.
                If aCampos(4) <> "" Then
                    sCadena += "|" & aCampos(4)
                End If
                sCadena += "|" & aCampos(5)
                sCadena += "|" & aCampos(6)
            Next

            ' The closing "||" completes the string handed to the signer; every segment before it
            ' starts with a single "|".
            sCadena += "||"

            ' Fin Cadena Original

            'Generar Sello
            sCadena_Esquema = sCadena
            ' pfCFD_CreaSello returns the seal text, and an empty result is treated as failure. In
            ' that case the function returns before the writer is created, so no file is produced.
            sCadena = pfCFD_CreaSello(sArchivo_Certificado, sArchivo_Key, sClave, sNoCertificado, sCadena)

            If sCadena = "" Then

                MsgBox(sMsg, MsgBoxStyle.Critical, "Catálogo de Cuentas")
                Return True
            End If

        End If


        ' Grabar Documento XML
        oWrt = System.Xml.XmlWriter.Create(sArchivo)


        ' Define el Namespace ( catalogocuentas )
        sNS = "catalogocuentas"
        sNS_esq = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/CatalogoCuentas"
        ' The root element binds the prefix in sNS to the schema namespace. Every Ctas element is
        ' written with the same pair, so it shares that prefix.
        oWrt.WriteStartElement(sNS, "Catalogo", sNS_esq)
        sCadena_Esquema = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/CatalogoCuentas http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/CatalogoCuentas/CatalogoCuentas_1_3.xsd"
        ' schemaLocation holds the namespace followed by its XSD location, separated by one space.
        oWrt.WriteAttributeString("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance", sCadena_Esquema)
        oWrt.WriteAttributeString("Version", "1.3")
        oWrt.WriteAttributeString("RFC", sRFC)
        ' Mes is always two digits (month 3 gives "03"), exactly as in the signed string.
        sCadena_Esquema = Format(fPeriodo.Month, "00")
        oWrt.WriteAttributeString("Mes", sCadena_Esquema)
        sCadena_Esquema = fPeriodo.Year
        oWrt.WriteAttributeString("Anio", sCadena_Esquema)

        ' sCadena is non-empty here only when signing succeeded, so the seal attributes appear
        ' only in signed files.
        If sCadena <> "" Then
            ' Escribe el sello digital
            oWrt.WriteAttributeString("Sello", sCadena)
            oWrt.WriteAttributeString("noCertificado", sNoCertificado)


            Dim oCert As System.Security.Cryptography.X509Certificates.X509Certificate
            Dim bCert() As Byte, sCert As String

            ' The certificate is read from its file, exported in binary X.509 form and stored as
            ' Base64 text in the Certificado attribute.
            oCert = System.Security.Cryptography.X509Certificates.X509Certificate.CreateFromCertFile(sArchivo_Certificado)
            bCert = oCert.Export(System.Security.Cryptography.X509Certificates.X509ContentType.Cert)
            sCert = Convert.ToBase64String(bCert)
            oWrt.WriteAttributeString("Certificado", sCert)
        End If


        ' Ctas ( detalle )
        For u As Integer = 0 To aDatos.Count - 1
            ' Each row is split again from aDatos as passed in. The space and line-break
            ' normalisation above therefore shapes only the signed string, not these attribute
            ' values.
            aCampos = Split(aDatos(u), "||", , CompareMethod.Text)

            oWrt.WriteStartElement(sNS, "Ctas", sNS_esq)
            oWrt.WriteAttributeString("CodAgrup", aCampos(1))
            oWrt.WriteAttributeString("NumCta", aCampos(2))
            oWrt.WriteAttributeString("Desc", aCampos(3))
            ' SubCtaDe is written only when present, keeping each element aligned with the string
            ' that was signed.
            If aCampos(4) <> "" Then
                oWrt.WriteAttributeString("SubCtaDe", aCampos(4))
            End If
            oWrt.WriteAttributeString("Nivel", aCampos(5))
            oWrt.WriteAttributeString("Natur", aCampos(6))
            oWrt.WriteEndElement() ' Ctas
        Next

        oWrt.WriteEndElement() ' Catalogo
        ' Flush and Close push the buffered output to sArchivo; the file is only complete after
        ' them.
        oWrt.Flush()
        oWrt.Close()
        aCampos = Nothing
        Return False

L0:
        ' Err still holds the failing error here, so its number and description are appended to
        ' the fixed message.
        MsgBox(sMsg + vbCrLf + "Error # " & Err().Number & "; " & Err().Description, MsgBoxStyle.Critical, "Catálogo de Cuentas")
        ' Cerramos el creador de secuencias XML
        If oWrt IsNot Nothing Then
            oWrt.Close()
        End If
        Return True
    End Function


    ''' <summary>
    ''' Same flow and row layout as pfrXML_CatCtas, but for schema 1.1. The version in the original
    ''' string, the namespace, the schema location and the Version attribute all read 1.1 instead of
    ''' 1.3.
    ''' </summary>
    Public Function pfrXML_CatCtas_110(ByVal sRFC As String, ByVal sArchivo As String, ByVal fPeriodo As Date, ByVal aDatos() As String,
                          ByVal sArchivo_Certificado As String, Optional ByVal sArchivo_Key As String = "", Optional ByVal sClave As String = "",
                          Optional ByVal sNoCertificado As String = "") As Boolean


        On Error GoTo L0

        ' Genera Archivo XML
        ' Catálogo de Cuentas para SAT 1.1
        ' Creo Documento XML en Disco

        Dim sMsg As String = "Error al crear el archivo XML para el Catálogo de Cuentas"
        Dim aCampos() As String, sCadena As String = ""

        If sArchivo_Certificado <> "" Then
            If Not System.IO.File.Exists(sArchivo_Certificado) Then
                sArchivo_Certificado = ""
            End If
        End If
        ' Buscamos si existe el archivo Key
        If sArchivo_Key <> "" Then
            If Not System.IO.File.Exists(sArchivo_Key) Then
                sArchivo_Key = ""
            End If
        End If


        Dim oWrt As System.Xml.XmlWriter
        Dim sNS As String, sNS_esq As String, sCadena_Esquema As String


        If sArchivo_Certificado <> "" And sArchivo_Key <> "" Then

            ' Preparar Sello Digital

            'Catalogo 1.1
            'crear cadena_original

            sCadena = "|"
            ' Only the version segment differs from the 1.3 string. For month 3 the header reads
            ' "||1.1|<RFC>|03|<year>".
            sCadena += "|1.1"
            sCadena += "|" & sRFC
            sCadena += "|" & Format(fPeriodo.Month, "00")
            sCadena += "|" & fPeriodo.Year

            For u As Integer = 0 To aDatos.Count - 1
                aCampos = Split(aDatos(u), "||", , CompareMethod.Text)
                For k As Integer = 1 To aCampos.Length - 1
                    ' As in the 1.3 writer, fields from index 1 lose line breaks and repeated or
                    ' outer spaces, but only inside the signed string.
                    aCampos(k) = CS_QuitarSaltos(aCampos(k))
                    While InStr(aCampos(k), "  ", CompareMethod.Text) > 0
                        aCampos(k) = Replace(aCampos(k), "  ", " ", , , CompareMethod.Text)
                    End While
                    aCampos(k) = Replace(aCampos(k), "  ", " ", , , CompareMethod.Text)
                    aCampos(k) = Trim(aCampos(k))
                Next
                sCadena += "|" & aCampos(1)
                sCadena += "|" & aCampos(2)
                sCadena += "|" & aCampos(3)
                If aCampos(4) <> "" Then
                    sCadena += "|" & aCampos(4)
                End If
                sCadena += "|" & aCampos(5)
                sCadena += "|" & aCampos(6)
            Next

            sCadena += "||"

            ' Fin Cadena Original

            'Generar Sello
            sCadena_Esquema = sCadena
            ' An empty seal means the signer failed; returning here leaves no file behind.
            sCadena = pfCFD_CreaSello(sArchivo_Certificado, sArchivo_Key, sClave, sNoCertificado, sCadena)

            If sCadena = "" Then

                MsgBox(sMsg, MsgBoxStyle.Critical, "Catálogo de Cuentas")
                Return True
            End If

        End If


        ' Grabar Documento XML
        oWrt = System.Xml.XmlWriter.Create(sArchivo)


        ' Define el Namespace ( catalogocuentas )
        sNS = "catalogocuentas"
        ' The 1_1 namespace and the schema location below must name the same version as the
        ' Version attribute and the string signed above.
        sNS_esq = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_1/CatalogoCuentas"
        oWrt.WriteStartElement(sNS, "Catalogo", sNS_esq)

        sCadena_Esquema = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_1/CatalogoCuentas http://www.sat.gob.mx/esquemas/ContabilidadE/1_1/CatalogoCuentas/CatalogoCuentas_1_1.xsd"
        oWrt.WriteAttributeString("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance", sCadena_Esquema)
        oWrt.WriteAttributeString("Version", "1.1")
        oWrt.WriteAttributeString("RFC", sRFC)
        sCadena_Esquema = Format(fPeriodo.Month, "00")
        oWrt.WriteAttributeString("Mes", sCadena_Esquema)
        sCadena_Esquema = fPeriodo.Year
        oWrt.WriteAttributeString("Anio", sCadena_Esquema)


        If sCadena <> "" Then
            ' Escribe el sello digital
            oWrt.WriteAttributeString("Sello", sCadena)
            oWrt.WriteAttributeString("noCertificado", sNoCertificado)


            Dim oCert As System.Security.Cryptography.X509Certificates.X509Certificate
            Dim bCert() As Byte, sCert As String

            oCert = System.Security.Cryptography.X509Certificates.X509Certificate.CreateFromCertFile(sArchivo_Certificado)

            bCert = oCert.Export(System.Security.Cryptography.X509Certificates.X509ContentType.Cert)
            sCert = Convert.ToBase64String(bCert)
            oWrt.WriteAttributeString("Certificado", sCert)
        End If


        ' Ctas ( detalle )
        For u As Integer = 0 To aDatos.Count - 1
            ' The attributes come from a fresh split of the raw rows, with field 4 again omitted
            ' when empty.
            aCampos = Split(aDatos(u), "||", , CompareMethod.Text)

            oWrt.WriteStartElement(sNS, "Ctas", sNS_esq)
            oWrt.WriteAttributeString("CodAgrup", aCampos(1))
            oWrt.WriteAttributeString("NumCta", aCampos(2))
            oWrt.WriteAttributeString("Desc", aCampos(3))
            If aCampos(4) <> "" Then
                oWrt.WriteAttributeString("SubCtaDe", aCampos(4))
            End If
            oWrt.WriteAttributeString("Nivel", aCampos(5))
            oWrt.WriteAttributeString("Natur", aCampos(6))
            oWrt.WriteEndElement() ' Ctas
        Next

        oWrt.WriteEndElement() ' Catalogo
        oWrt.Flush()
        oWrt.Close()
        aCampos = Nothing
        Return False

L0:
        MsgBox(sMsg + vbCrLf + "Error # " & Err().Number & "; " & Err().Description, MsgBoxStyle.Critical, "Catálogo de Cuentas")
        ' Cerramos el creador de secuencias XML
        If oWrt IsNot Nothing Then
            oWrt.Close()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the trial balance, schema 1.1. Returns False on success and True on failure. Row
    ''' fields 3 to 7 are NumCta, SaldoIni, Debe, Haber and SaldoFin. Fields 0 to 2 (IdCta, an empty
    ''' field and CodAgrup, as frmBal_XML builds the rows) are not used.
    ''' </summary>
    Public Function pfrXML_Balanza_110(ByVal sRFC As String, ByVal sArchivo As String, ByVal fPeriodo As Date, ByVal aDatos() As String, ByVal fModBalanza As Date,
                          ByVal sArchivo_Certificado As String, Optional ByVal sArchivo_Key As String = "", Optional ByVal sClave As String = "",
                          Optional ByVal sNoCertificado As String = "", Optional ByVal boBalanza13 As Boolean = True) As Boolean


        ' Errors here, including amounts that CDbl cannot parse, are reported at L0 with the
        ' balance title and return True.
        On Error GoTo L0

        ' Genera Archivo XML
        ' Balanza de comprobación para SAT 1.1
        ' Creo Documento XML en Disco

        Dim sMsg As String = "Error al crear el archivo XML para la Balanza de comprobación"
        Dim aCampos() As String, sCadena As String = ""

        If sArchivo_Certificado <> "" Then
            If Not System.IO.File.Exists(sArchivo_Certificado) Then
                sArchivo_Certificado = ""
            End If
        End If
        ' Buscamos si existe el archivo Key
        If sArchivo_Key <> "" Then
            If Not System.IO.File.Exists(sArchivo_Key) Then
                sArchivo_Key = ""
            End If
        End If


        Dim oWrt As System.Xml.XmlWriter
        Dim sNS As String, sNS_esq As String, sCadena_Esquema As String


        ' As in the chart writers, signing happens only when both the certificate and the key file
        ' exist.
        If sArchivo_Certificado <> "" And sArchivo_Key <> "" Then

            ' Preparar Sello Digital

            'Balanza de comprobación 1.1
            'Crear cadena original

            sCadena = "|"
            sCadena += "|1.1"
            sCadena += "|" & sRFC
            ' December is sent as period "13" when boBalanza13 is True, which is the default;
            ' passing False keeps "12". The Mes attribute below uses the same test, and the two
            ' must agree.
            If fPeriodo.Month = 12 And boBalanza13 Then
                sCadena += "|13"
            Else
                sCadena += "|" & Format(fPeriodo.Month, "00")
            End If

            sCadena += "|" & fPeriodo.Year

            ' When fModBalanza is on or after fPeriodo, the send type is "C" followed by the
            ' modification date formatted by pffFecha with "XS:DATE". Otherwise it is "N" with no
            ' date segment.
            If fModBalanza >= fPeriodo Then
                sCadena += "|C"
                sCadena += "|" & pffFecha(fModBalanza, "XS:DATE", True)
            Else
                sCadena += "|N"
            End If


            For u As Integer = 0 To aDatos.Count - 1
                aCampos = Split(aDatos(u), "||", , CompareMethod.Text)
                ' Normalisation starts at index 2, so indexes 0 and 1 are left untouched; only
                ' index 3 and the four amounts reach the string.
                For k As Integer = 2 To aCampos.Length - 1
                    aCampos(k) = CS_QuitarSaltos(aCampos(k))
                    While InStr(aCampos(k), "  ", CompareMethod.Text) > 0
                        aCampos(k) = Replace(aCampos(k), "  ", " ", , , CompareMethod.Text)
                    End While
                    aCampos(k) = Replace(aCampos(k), "  ", " ", , , CompareMethod.Text)
                    aCampos(k) = Trim(aCampos(k))
                Next
                sCadena += "|" & aCampos(3)
                ' Each amount is parsed with CDbl, which follows the current culture, and
                ' re-formatted with two decimals, so "1500.5" becomes "1500.50". Text that does
                ' not parse raises an error that goes to L0.
                aCampos(4) = Format(CDbl(aCampos(4)), "0.00")
                aCampos(5) = Format(CDbl(aCampos(5)), "0.00")
                aCampos(6) = Format(CDbl(aCampos(6)), "0.00")
                aCampos(7) = Format(CDbl(aCampos(7)), "0.00")
                sCadena += "|" & aCampos(4)
                sCadena += "|" & aCampos(5)
                sCadena += "|" & aCampos(6)
                sCadena += "|" & aCampos(7)

            Next

            sCadena += "||"

            ' Fin Cadena Original

            'Generar Sello
            sCadena_Esquema = sCadena
            ' An empty result from the signer stops the function before any file is created.
            sCadena = pfCFD_CreaSello(sArchivo_Certificado, sArchivo_Key, sClave, sNoCertificado, sCadena)

            If sCadena = "" Then

                MsgBox(sMsg, MsgBoxStyle.Critical, "Balanza de comprobación")
                Return True
            End If

        End If


        ' Grabar Documento XML
        oWrt = System.Xml.XmlWriter.Create(sArchivo)

        ' Define el Namespace ( BCE )
        sNS = "BCE"
        ' The balance uses the BCE prefix with its own 1_1 namespace; the Ctas elements below are
        ' written into the same namespace.
        sNS_esq = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_1/BalanzaComprobacion"


        oWrt.WriteStartElement(sNS, "Balanza", sNS_esq)

        sCadena_Esquema = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_1/BalanzaComprobacion http://www.sat.gob.mx/esquemas/ContabilidadE/1_1/BalanzaComprobacion/BalanzaComprobacion_1_1.xsd"
        oWrt.WriteAttributeString("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance", sCadena_Esquema)


        oWrt.WriteAttributeString("Version", "1.1")
        oWrt.WriteAttributeString("RFC", sRFC)


        ' This mirrors the period rule in the original string, so the Mes attribute carries the
        ' same "13" or two-digit month.
        If fPeriodo.Month = 12 And boBalanza13 Then
            sCadena_Esquema = "13"
        Else
            sCadena_Esquema = Format(fPeriodo.Month, "00")
        End If


        oWrt.WriteAttributeString("Mes", sCadena_Esquema)
        sCadena_Esquema = fPeriodo.Year
        oWrt.WriteAttributeString("Anio", sCadena_Esquema)


        ' This mirrors the send-type choice in the original string. FechaModBal is written only
        ' for type "C", using the same pffFecha formatting.
        If fModBalanza >= fPeriodo Then
            sCadena_Esquema = "C"
            oWrt.WriteAttributeString("TipoEnvio", sCadena_Esquema)
            sCadena_Esquema = pffFecha(fModBalanza, "XS:DATE", True)
            oWrt.WriteAttributeString("FechaModBal", sCadena_Esquema)
        Else
            sCadena_Esquema = "N"
            oWrt.WriteAttributeString("TipoEnvio", sCadena_Esquema)
        End If


        ' The seal attributes follow the header, and only when signing succeeded.
        If sCadena <> "" Then
            ' Escribe el sello digital
            oWrt.WriteAttributeString("Sello", sCadena)
            oWrt.WriteAttributeString("noCertificado", sNoCertificado)


            Dim oCert As System.Security.Cryptography.X509Certificates.X509Certificate
            Dim bCert() As Byte, sCert As String

            oCert = System.Security.Cryptography.X509Certificates.X509Certificate.CreateFromCertFile(sArchivo_Certificado)

            bCert = oCert.Export(System.Security.Cryptography.X509Certificates.X509ContentType.Cert)
            sCert = Convert.ToBase64String(bCert)
            oWrt.WriteAttributeString("Certificado", sCert)
        End If


        ' Ctas ( detalle )
        For u As Integer = 0 To aDatos.Count - 1
            ' Each row is split again from the raw data. The amounts are re-formatted the same way
            ' as for the seal, but NumCta is not trimmed here.
            aCampos = Split(aDatos(u), "||", , CompareMethod.Text)

            oWrt.WriteStartElement(sNS, "Ctas", sNS_esq)
            oWrt.WriteAttributeString("NumCta", aCampos(3))
            ' The same "0.00" formatting as in the signed string keeps these attribute values
            ' identical to the signed amounts.
            aCampos(4) = Format(CDbl(aCampos(4)), "0.00")
            oWrt.WriteAttributeString("SaldoIni", aCampos(4))
            aCampos(5) = Format(CDbl(aCampos(5)), "0.00")
            oWrt.WriteAttributeString("Debe", aCampos(5))
            aCampos(6) = Format(CDbl(aCampos(6)), "0.00")
            oWrt.WriteAttributeString("Haber", aCampos(6))
            aCampos(7) = Format(CDbl(aCampos(7)), "0.00")
            oWrt.WriteAttributeString("SaldoFin", aCampos(7))
            oWrt.WriteEndElement() ' Ctas
        Next

        oWrt.WriteEndElement() ' Balanza

        ' Flush and Close complete the file on disk before success is reported by returning False.
        oWrt.Flush()
        oWrt.Close()
        aCampos = Nothing
        Return False

L0:
        ' The message shows the error number and description under the balance title.
        MsgBox(sMsg + vbCrLf + "Error # " & Err().Number & "; " & Err().Description, MsgBoxStyle.Critical, "Balanza de comprobación")
        ' Cerramos el creador de secuencias XML
        If oWrt IsNot Nothing Then
            oWrt.Close()
        End If
        Return True
    End Function


End Module

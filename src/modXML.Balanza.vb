Partial Module modXML

    ''' <summary>
    ''' Writes the trial balance, schema 1.3 (the version frmBal_XML asks for); pfrXML_Balanza_110 is the
    ''' same writer for schema 1.1. Returns False on success and True on failure.
    ''' </summary>
    Public Function pfrXML_Balanza(ByVal sRFC As String, ByVal sArchivo As String, ByVal fPeriodo As Date, ByVal aDatos() As String, ByVal fModBalanza As Date,
                          ByVal sArchivo_Certificado As String, Optional ByVal sArchivo_Key As String = "", Optional ByVal sClave As String = "",
                          Optional ByVal sNoCertificado As String = "", Optional ByVal boBalanza13 As Boolean = True) As Boolean


        On Error GoTo L0

        ' Genera Archivo XML
        ' Balanza de comprobación para SAT 1.3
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


        If sArchivo_Certificado <> "" And sArchivo_Key <> "" Then

            ' Preparar Sello Digital

            'Balanza de comprobación 1.3
            'Crear cadena original

            sCadena = "|"
            sCadena += "|1.3"
            sCadena += "|" & sRFC
            ' December is reported as month "13" whenever boBalanza13 is True, which is the
            ' default. Callers must pass False to get "12". The Mes attribute repeats this same
            ' test, so the two must change together.
            If fPeriodo.Month = 12 And boBalanza13 Then
                sCadena += "|13"
            Else
                sCadena += "|" & Format(fPeriodo.Month, "00")
            End If

            sCadena += "|" & fPeriodo.Year

            ' A modification date on or after the period makes TipoEnvio "C", followed by
            ' FechaModBal. Otherwise it is "N" with no date. The comparison includes the time of
            ' day. The XML attributes are written with the same test and in the same order.
            If fModBalanza >= fPeriodo Then
                sCadena += "|C"
                sCadena += "|" & pffFecha(fModBalanza, "XS:DATE", True)
            Else
                sCadena += "|N"
            End If


            For u As Integer = 0 To aDatos.Count - 1
                aCampos = Split(aDatos(u), "||", , CompareMethod.Text)
                ' Cleanup starts at field 2 because field 1 is not part of the balance.
                For k As Integer = 2 To aCampos.Length - 1
                    aCampos(k) = CS_QuitarSaltos(aCampos(k))
                    While InStr(aCampos(k), "  ", CompareMethod.Text) > 0
                        aCampos(k) = Replace(aCampos(k), "  ", " ", , , CompareMethod.Text)
                    End While
                    aCampos(k) = Replace(aCampos(k), "  ", " ", , , CompareMethod.Text)
                    aCampos(k) = Trim(aCampos(k))
                Next
                sCadena += "|" & aCampos(3)
                ' Amounts are normalised to two decimals, so 1234.5 becomes "1234.50", with no
                ' thousands separator. CDbl and Format follow the current culture's decimal
                ' separator. An empty or non-numeric amount raises an error and ends in L0.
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
        sNS_esq = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/BalanzaComprobacion"


        oWrt.WriteStartElement(sNS, "Balanza", sNS_esq)

        sCadena_Esquema = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/BalanzaComprobacion http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/BalanzaComprobacion/BalanzaComprobacion_1_3.xsd"
        oWrt.WriteAttributeString("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance", sCadena_Esquema)


        oWrt.WriteAttributeString("Version", "1.3")
        oWrt.WriteAttributeString("RFC", sRFC)


        ' Must agree with the month logic used in the original string.
        If fPeriodo.Month = 12 And boBalanza13 Then
            sCadena_Esquema = "13"
        Else
            sCadena_Esquema = Format(fPeriodo.Month, "00")
        End If


        oWrt.WriteAttributeString("Mes", sCadena_Esquema)
        sCadena_Esquema = fPeriodo.Year
        oWrt.WriteAttributeString("Anio", sCadena_Esquema)


        If fModBalanza >= fPeriodo Then
            sCadena_Esquema = "C"
            oWrt.WriteAttributeString("TipoEnvio", sCadena_Esquema)
            sCadena_Esquema = pffFecha(fModBalanza, "XS:DATE", True)
            oWrt.WriteAttributeString("FechaModBal", sCadena_Esquema)
        Else
            sCadena_Esquema = "N"
            oWrt.WriteAttributeString("TipoEnvio", sCadena_Esquema)
        End If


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
            aCampos = Split(aDatos(u), "||", , CompareMethod.Text)

            oWrt.WriteStartElement(sNS, "Ctas", sNS_esq)
            oWrt.WriteAttributeString("NumCta", aCampos(3))
            ' Amounts are formatted the same way here as in the original string, so the sealed
            ' values match the attributes.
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

        oWrt.Flush()
        oWrt.Close()
        aCampos = Nothing
        Return False

L0:
        MsgBox(sMsg + vbCrLf + "Error # " & Err().Number & "; " & Err().Description, MsgBoxStyle.Critical, "Balanza de comprobación")
        ' Cerramos el creador de secuencias XML
        If oWrt IsNot Nothing Then
            oWrt.Close()
        End If
        Return True
    End Function


End Module

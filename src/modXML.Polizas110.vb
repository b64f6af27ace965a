' Builds an electronic-accounting voucher XML file, a PLZ:Polizas document in the PolizasPeriodo
' 1.1 schema, from a flat array of tagged text records, and can seal it with a certificate and
' private key. The records are walked twice in the same order. The first pass runs only when both
' key files exist: it joins selected fields into a pipe-delimited string, which pfCFD_CreaSello
' turns into the seal. The second pass writes the Poliza and Transaccion elements and their
' payment and receipt children. A runtime error or an out-of-order record shows a message box,
' closes the writer and discards the partly written file.
Imports System.IO
Imports System.Xml

Partial Module modXML

    ''' <summary>
    ''' Writes the XML to sArchivo. It returns False once the whole document is written, and True
    ''' after the error path has reported a failure. aDatos holds one record per element, with
    ''' fields separated by "||" and the two-letter tag first, so split indexes from 1 onward hold
    ''' the values. A field of "-" marks an optional value that is left out. The list must end with
    ''' "FIN", because the code reads the record after each one it handles. sTipoSol decides whether
    ''' sNumOrden (AF, FC) or sNumTramite (DE, CO) is emitted; any other value emits neither.
    ''' </summary>
    Public Function pfrXML_Polizas_110(ByVal sRFC As String, ByVal sArchivo As String,
                                       ByVal fPeriodo As Date,
                                       ByVal sTipoSol As String, ByVal sNumOrden As String, ByVal sNumTramite As String,
                                       ByVal aDatos() As String,
                                       ByVal sArchivo_Certificado As String, ByVal sArchivo_Key As String,
                                       ByVal sClave As String, ByVal sNoCertificado As String) As Boolean

        ' Any runtime failure below jumps to ErrorHandler with Err set. Examples are a field index
        ' beyond the split, a non-numeric exchange rate given to CDbl, or an I/O error.
        On Error GoTo ErrorHandler

        ' Generic text shown on failure. A sequencing error replaces it with a more specific
        ' message before jumping to the handler.
        Dim xmlError As String = "Error al crear el archivo XML para las Pólizas"

        Dim aDato() As String
        ' Stays empty unless both key files exist. It first holds the pipe-delimited string and
        ' then the seal returned for it. An empty value later suppresses the Sello, noCertificado
        ' and Certificado attributes.
        Dim sSello As String = ""

        ' A path to a file that does not exist is cleared, so a missing certificate or key gives
        ' an unsealed document instead of an error.
        If sArchivo_Certificado <> "" Then
            If Not File.Exists(sArchivo_Certificado) Then
                sArchivo_Certificado = ""
            End If
        End If

        If sArchivo_Key <> "" Then
            If Not File.Exists(sArchivo_Key) Then
                sArchivo_Key = ""
            End If
        End If

        ' The output file is created before any record is checked, which is why the error path
        ' must close the writer and hand the path on for removal.
        Dim oWriter As XmlWriter = XmlWriter.Create(sArchivo)

        Dim sPrefijo As String
        Dim sNameSpace As String
        Dim sSchemaLocation As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' Sealing needs both files; with only one of them present, the first pass is skipped
        ' entirely.
        If sArchivo_Certificado <> "" And sArchivo_Key <> "" Then
            sSello = "|"

            ' The string opens with a double pipe: "|" plus "|1.1" gives "||1.1". After that, each
            ' emitted field adds "|" and its value.
            sSello = sSello & "|1.1"
            sSello = sSello & "|" & sRFC
            ' Zero-padded to two digits, so month 3 becomes "03", the same text written later as
            ' the Mes attribute.
            sSello = sSello & "|" & Format(fPeriodo.Month, "00")
            sSello = sSello & "|" & fPeriodo.Year
            sSello = sSello & "|" & sTipoSol
            ' The same AF/FC versus DE/CO choice is made for the root attributes, so the string
            ' carries the same request number as the XML.
            If sTipoSol = "AF" Or sTipoSol = "FC" Then
                sSello = sSello & "|" & sNumOrden
            ElseIf sTipoSol = "DE" Or sTipoSol = "CO" Then
                sSello = sSello & "|" & sNumTramite
            End If

            ' The nested loops move i to the last record they consume, so Next i lands on the
            ' record after the whole PO group.
            For i = 0 To aDatos.Count - 1
                If aDatos(i) = "FIN" Then
                    Exit For
                End If

                aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                ' Only a PO record may start a group; anything else here means the input is out of
                ' order. This pass reports the zero-based index i.
                If Mid(aDatos(i), 1, 2) <> "PO" Then
                    xmlError = "Error en la secuencia de movimientos, instrucción no esperada en el movimiento # " & CStr(i)
                    GoTo ErrorHandler
                End If

                sSello = sSello & "|" & aDato(1)
                sSello = sSello & "|" & aDato(2)
                sSello = sSello & "|" & aDato(3)

                ' Reads one record ahead. aDatos(i + 1) exists as long as FIN follows; a list
                ' without FIN ends in an index error that ErrorHandler reports.
                If Mid(aDatos(i + 1), 1, 2) = "MP" Then
                    For j = i + 1 To aDatos.Count - 1
                        If Mid(aDatos(j), 1, 2) <> "MP" Then
                            Exit For
                        End If
                        ' Keeps i on the current MP record, so the child lookaheads below start
                        ' right after it.
                        i = j

                        aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                        sSello = sSello & "|" & aDato(1)
                        sSello = sSello & "|" & aDato(3)
                        sSello = sSello & "|" & aDato(4)
                        sSello = sSello & "|" & aDato(5)

                        ' Each child run is consumed by moving i and j to its last record. The
                        ' next lookahead then checks the record after the run, and Next j resumes
                        ' past it. Runs must come in the order CN, CO, CE, CH, TR, OM: a run out
                        ' of that order is not matched, ends the MP loop, and then fails the PO
                        ' check of the outer loop.
                        If Mid(aDatos(i + 1), 1, 2) = "CN" Then
                            For k = i + 1 To aDatos.Count - 1
                                If Mid(aDatos(k), 1, 2) <> "CN" Then
                                    Exit For
                                End If
                                i = k
                                j = k

                                aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                                sSello = sSello & "|" & aDato(1)
                            Next
                        End If

                        If Mid(aDatos(i + 1), 1, 2) = "CO" Then
                            For k = i + 1 To aDatos.Count - 1
                                If Mid(aDatos(k), 1, 2) <> "CO" Then
                                    Exit For
                                End If
                                i = k
                                j = k

                                aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                                ' A "-" serie is left out of the string, just as the CFD_CBB_Serie
                                ' attribute is left out of the XML.
                                If aDato(1) <> "-" Then
                                    sSello = sSello & "|" & aDato(1)
                                End If
                                sSello = sSello & "|" & aDato(2)
                            Next
                        End If

                        If Mid(aDatos(i + 1), 1, 2) = "CE" Then
                            For k = i + 1 To aDatos.Count - 1
                                If Mid(aDatos(k), 1, 2) <> "CE" Then
                                    Exit For
                                End If
                                i = k
                                j = k

                                aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                                sSello = sSello & "|" & aDato(1)
                            Next
                        End If

                        If Mid(aDatos(i + 1), 1, 2) = "CH" Then
                            For k = i + 1 To aDatos.Count - 1
                                If Mid(aDatos(k), 1, 2) <> "CH" Then
                                    Exit For
                                End If
                                i = k
                                j = k

                                aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                                sSello = sSello & "|" & aDato(1)
                                sSello = sSello & "|" & aDato(2)
                                ' A "-" foreign bank is dropped, matching the optional BanEmisExt
                                ' attribute.
                                If aDato(3) <> "-" Then
                                    sSello = sSello & "|" & aDato(3)
                                End If
                                sSello = sSello & "|" & aDato(4)
                                sSello = sSello & "|" & aDato(5)
                                sSello = sSello & "|" & aDato(6)
                                sSello = sSello & "|" & aDato(7)
                                sSello = sSello & "|" & aDato(8)
                                ' Currency and rate are appended only for a currency other than
                                ' "-" or "MXP", the same test used for the Cheque attributes.
                                If aDato(9) <> "-" And aDato(9) <> "MXP" Then
                                    sSello = sSello & "|" & aDato(9)
                                    sSello = sSello & "|" & aDato(10)
                                End If
                            Next
                        End If

                        If Mid(aDatos(i + 1), 1, 2) = "TR" Then
                            For k = i + 1 To aDatos.Count - 1
                                If Mid(aDatos(k), 1, 2) <> "TR" Then
                                    Exit For
                                End If
                                i = k
                                j = k

                                aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                                sSello = sSello & "|" & aDato(1)
                                sSello = sSello & "|" & aDato(2)
                                If aDato(3) <> "-" Then
                                    sSello = sSello & "|" & aDato(3)
                                End If
                                sSello = sSello & "|" & aDato(4)
                                sSello = sSello & "|" & aDato(5)
                                If aDato(6) <> "-" Then
                                    sSello = sSello & "|" & aDato(6)
                                End If
                                sSello = sSello & "|" & aDato(7)
                                sSello = sSello & "|" & aDato(8)
                                sSello = sSello & "|" & aDato(9)
                                sSello = sSello & "|" & aDato(10)
                                ' The operators evaluate left to right, so CDbl on the rate runs
                                ' only after the three currency tests pass. A peso row with a "-"
                                ' rate therefore raises no conversion error. A rate of exactly 1
                                ' also leaves both values out.
                                If aDato(11) <> "-" And aDato(11) <> "MXP" And aDato(11) <> "MXN" AndAlso CDbl(aDato(12)) <> 1 Then
                                    sSello = sSello & "|" & aDato(11)
                                    sSello = sSello & "|" & aDato(12)
                                End If
                            Next
                        End If

                        If Mid(aDatos(i + 1), 1, 2) = "OM" Then
                            For k = i + 1 To aDatos.Count - 1
                                If Mid(aDatos(k), 1, 2) <> "OM" Then
                                    Exit For
                                End If
                                i = k
                                j = k

                                aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                                sSello = sSello & "|" & aDato(1)
                                sSello = sSello & "|" & aDato(2)
                                sSello = sSello & "|" & aDato(3)
                                sSello = sSello & "|" & aDato(4)
                                sSello = sSello & "|" & aDato(5)
                                ' Same currency and rate test as the TR run, applied to fields 6
                                ' and 7.
                                If aDato(6) <> "-" And aDato(6) <> "MXP" And aDato(6) <> "MXN" AndAlso CDbl(aDato(7)) <> 1 Then
                                    sSello = sSello & "|" & aDato(6)
                                    sSello = sSello & "|" & aDato(7)
                                End If
                            Next
                        End If
                    Next
                End If
            Next

            ' Closing double pipe. The finished string has the shape
            ' ||1.1|RFC|MM|YYYY|type|number|...||.
            sSello = sSello & "||"

            ' The joined string is replaced by the result of pfCFD_CreaSello, which also receives
            ' the key password and certificate number. Only that result is written out, as the
            ' Sello attribute.
            sSello = pfCFD_CreaSello(sArchivo_Certificado, sArchivo_Key, sClave, sNoCertificado, sSello)
        End If

        ' SECCION: Nodo raíz de Pólizas
        sPrefijo = "PLZ"
        sNameSpace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_1/PolizasPeriodo"

        ' Root element. Every element below reuses the PLZ prefix and this namespace, and the root
        ' stays open until the last WriteEndElement.
        oWriter.WriteStartElement(sPrefijo, "Polizas", sNameSpace)

        sSchemaLocation = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_1/PolizasPeriodo http://www.sat.gob.mx/esquemas/ContabilidadE/1_1/PolizasPeriodo/PolizasPeriodo_1_1.xsd"
        oWriter.WriteAttributeString("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance", sSchemaLocation)
        oWriter.WriteAttributeString("Version", "1.1")
        oWriter.WriteAttributeString("RFC", sRFC)
        ' Once the schema location has been written, sSchemaLocation is reused as scratch text for
        ' Mes and Anio.
        sSchemaLocation = Format(fPeriodo.Month, "00")
        oWriter.WriteAttributeString("Mes", sSchemaLocation)
        sSchemaLocation = CStr(fPeriodo.Year)
        oWriter.WriteAttributeString("Anio", sSchemaLocation)
        oWriter.WriteAttributeString("TipoSolicitud", sTipoSol)

        ' Same request-number choice as in the sealed string, so the attribute and the sealed
        ' value agree.
        If sTipoSol = "AF" Or sTipoSol = "FC" Then
            oWriter.WriteAttributeString("NumOrden", sNumOrden)
        ElseIf sTipoSol = "DE" Or sTipoSol = "CO" Then
            oWriter.WriteAttributeString("NumTramite", sNumTramite)
        End If

        If sSello <> "" Then
            oWriter.WriteAttributeString("Sello", sSello)         ' --> Sello
            oWriter.WriteAttributeString("noCertificado", sNoCertificado)

            ' The certificate file is loaded again, exported in DER form and Base64-encoded for
            ' the Certificado attribute.
            Dim cer = System.Security.Cryptography.X509Certificates.X509Certificate.CreateFromCertFile(sArchivo_Certificado)
            Dim cert_str = Convert.ToBase64String(cer.Export(System.Security.Cryptography.X509Certificates.X509ContentType.Cert))
            oWriter.WriteAttributeString("Certificado", cert_str)
        End If

        ' The second pass moves its indexes the same way as the first, so both passes see the same
        ' groups.
        For i = 0 To aDatos.Count - 1
            If aDatos(i) = "FIN" Then
                Exit For
            End If

            aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

            ' Same sequencing check as in the first pass, but this message reports i + 1, a
            ' one-based position.
            If Mid(aDatos(i), 1, 2) <> "PO" Then
                xmlError = "Error en la secuencia de movimientos, instrucción no esperada en el movimiento # " & CStr(i + 1)
                GoTo ErrorHandler
            End If

            ' The Poliza element stays open while its Transaccion elements are written inside it.
            oWriter.WriteStartElement(sPrefijo, "Poliza", sNameSpace)
            oWriter.WriteAttributeString("NumUnIdenPol", aDato(1))
            oWriter.WriteAttributeString("Fecha", aDato(2))
            oWriter.WriteAttributeString("Concepto", aDato(3))

            ' Example: records PO, MP, CN, CN, CH, MP, FIN. From i = 0, the MP loop sets i = 1.
            ' The CN run moves i and j to 3, and the CH run moves them to 4. Next j reaches the
            ' second MP at 5, then meets FIN at 6 and exits, and Next i stops on FIN.
            If Mid(aDatos(i + 1), 1, 2) = "MP" Then
                For j = i + 1 To aDatos.Count - 1
                    If Mid(aDatos(j), 1, 2) <> "MP" Then
                        Exit For
                    End If
                    i = j

                    aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                    ' Each Transaccion stays open while its child runs are written inside it. It
                    ' is closed at the end of its MP iteration.
                    oWriter.WriteStartElement(sPrefijo, "Transaccion", sNameSpace)
                    oWriter.WriteAttributeString("NumCta", aDato(1))
                    oWriter.WriteAttributeString("DesCta", aDato(2))
                    oWriter.WriteAttributeString("Concepto", aDato(3))
                    oWriter.WriteAttributeString("Debe", aDato(4))
                    oWriter.WriteAttributeString("Haber", aDato(5))

                    If Mid(aDatos(i + 1), 1, 2) = "CN" Then
                        For k = i + 1 To aDatos.Count - 1
                            If Mid(aDatos(k), 1, 2) <> "CN" Then
                                Exit For
                            End If
                            i = k
                            j = k

                            aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                            oWriter.WriteStartElement(sPrefijo, "CompNal", sNameSpace)
                            oWriter.WriteAttributeString("UUID_CFDI", aDato(1))
                            oWriter.WriteAttributeString("RFC", aDato(2))
                            oWriter.WriteAttributeString("MontoTotal", aDato(3))
                            ' Moneda and TipCamb are written only for a currency other than "-",
                            ' MXP or MXN that also has a rate other than 1. USD at 17.5 writes
                            ' both attributes; MXN, or USD at 1, writes neither. The nested If
                            ' keeps CDbl from running on the rate of peso rows.
                            If aDato(4) <> "-" And aDato(4) <> "MXP" And aDato(4) <> "MXN" Then
                                If CDbl(aDato(5)) <> 1 Then
                                    oWriter.WriteAttributeString("Moneda", aDato(4))
                                    oWriter.WriteAttributeString("TipCamb", aDato(5))
                                End If
                            End If
                            oWriter.WriteEndElement()
                        Next
                    End If

                    If Mid(aDatos(i + 1), 1, 2) = "CO" Then
                        For k = i + 1 To aDatos.Count - 1
                            If Mid(aDatos(k), 1, 2) <> "CO" Then
                                Exit For
                            End If
                            i = k
                            j = k

                            aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                            oWriter.WriteStartElement(sPrefijo, "CompNalOtr", sNameSpace)
                            ' A "-" serie leaves the CFD_CBB_Serie attribute out.
                            If aDato(1) <> "-" Then
                                oWriter.WriteAttributeString("CFD_CBB_Serie", aDato(1))
                            End If
                            oWriter.WriteAttributeString("CFD_CBB_NumFol", aDato(2))
                            oWriter.WriteAttributeString("RFC", aDato(3))
                            oWriter.WriteAttributeString("MontoTotal", aDato(4))
                            ' This test has no MXN check and no rate check, so any currency other
                            ' than "-" and "MXP" writes both attributes.
                            If aDato(5) <> "-" And aDato(5) <> "MXP" Then
                                oWriter.WriteAttributeString("Moneda", aDato(5))
                                oWriter.WriteAttributeString("TipCamb", aDato(6))
                            End If
                            oWriter.WriteEndElement()
                        Next
                    End If

                    If Mid(aDatos(i + 1), 1, 2) = "CE" Then
                        For k = i + 1 To aDatos.Count - 1
                            If Mid(aDatos(k), 1, 2) <> "CE" Then
                                Exit For
                            End If
                            i = k
                            j = k

                            aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                            oWriter.WriteStartElement(sPrefijo, "CompExt", sNameSpace)
                            oWriter.WriteAttributeString("NumFactExt", aDato(1))
                            oWriter.WriteAttributeString("TaxID", aDato(2))
                            oWriter.WriteAttributeString("MontoTotal", aDato(3))
                            ' Same currency and rate rule as CompNal, applied to fields 4 and 5.
                            If aDato(4) <> "-" And aDato(4) <> "MXP" And aDato(4) <> "MXN" Then
                                If CDbl(aDato(5)) <> 1 Then
                                    oWriter.WriteAttributeString("Moneda", aDato(4))
                                    oWriter.WriteAttributeString("TipCamb", aDato(5))
                                End If
                            End If
                            oWriter.WriteEndElement()
                        Next
                    End If

                    If Mid(aDatos(i + 1), 1, 2) = "CH" Then
                        For k = i + 1 To aDatos.Count - 1
                            If Mid(aDatos(k), 1, 2) <> "CH" Then
                                Exit For
                            End If
                            i = k
                            j = k

                            aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                            oWriter.WriteStartElement(sPrefijo, "Cheque", sNameSpace)
                            oWriter.WriteAttributeString("Num", aDato(1))
                            oWriter.WriteAttributeString("BanEmisNal", aDato(2))
                            ' A "-" value leaves the optional foreign-bank attribute out.
                            If aDato(3) <> "-" Then
                                oWriter.WriteAttributeString("BanEmisExt", aDato(3))
                            End If
                            oWriter.WriteAttributeString("CtaOri", aDato(4))
                            oWriter.WriteAttributeString("Fecha", aDato(5))
                            oWriter.WriteAttributeString("Benef", aDato(6))
                            oWriter.WriteAttributeString("RFC", aDato(7))
                            oWriter.WriteAttributeString("Monto", aDato(8))
                            ' Same currency rule as CompNalOtr: MXN or a rate of 1 still writes
                            ' both attributes.
                            If aDato(9) <> "-" And aDato(9) <> "MXP" Then
                                oWriter.WriteAttributeString("Moneda", aDato(9))
                                oWriter.WriteAttributeString("TipCamb", aDato(10))
                            End If
                            oWriter.WriteEndElement()
                        Next
                    End If

                    If Mid(aDatos(i + 1), 1, 2) = "TR" Then
                        For k = i + 1 To aDatos.Count - 1
                            If Mid(aDatos(k), 1, 2) <> "TR" Then
                                Exit For
                            End If
                            i = k
                            j = k

                            aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                            oWriter.WriteStartElement(sPrefijo, "Transferencia", sNameSpace)
                            oWriter.WriteAttributeString("CtaOri", aDato(1))
                            oWriter.WriteAttributeString("BancoOriNal", aDato(2))
                            If aDato(3) <> "-" Then
                                oWriter.WriteAttributeString("BancoOriExt", aDato(3))
                            End If
                            oWriter.WriteAttributeString("CtaDest", aDato(4))
                            oWriter.WriteAttributeString("BancoDestNal", aDato(5))
                            If aDato(6) <> "-" Then
                                oWriter.WriteAttributeString("BancoDestExt", aDato(6))
                            End If
                            oWriter.WriteAttributeString("Fecha", aDato(7))
                            oWriter.WriteAttributeString("Benef", aDato(8))
                            oWriter.WriteAttributeString("RFC", aDato(9))
                            oWriter.WriteAttributeString("Monto", aDato(10))
                            ' Same currency and rate rule as CompNal, applied to fields 11 and 12.
                            If aDato(11) <> "-" And aDato(11) <> "MXP" And aDato(11) <> "MXN" Then
                                If CDbl(aDato(12)) <> 1 Then
                                    oWriter.WriteAttributeString("Moneda", aDato(11))
                                    oWriter.WriteAttributeString("TipCamb", aDato(12))
                                End If
                            End If
                            oWriter.WriteEndElement()
                        Next
                    End If

                    If Mid(aDatos(i + 1), 1, 2) = "OM" Then
                        For k = i + 1 To aDatos.Count - 1
                            If Mid(aDatos(k), 1, 2) <> "OM" Then
                                Exit For
                            End If
                            i = k
                            j = k

                            aDato = Split(aDatos(i), "||", -1, CompareMethod.Text)

                            oWriter.WriteStartElement(sPrefijo, "OtrMetodoPago", sNameSpace)
                            oWriter.WriteAttributeString("MetPagoPol", aDato(1))
                            oWriter.WriteAttributeString("Fecha", aDato(2))
                            oWriter.WriteAttributeString("Benef", aDato(3))
                            oWriter.WriteAttributeString("RFC", aDato(4))
                            oWriter.WriteAttributeString("Monto", aDato(5))
                            ' Same currency and rate rule as CompNal, applied to fields 6 and 7.
                            If aDato(6) <> "-" And aDato(6) <> "MXP" And aDato(6) <> "MXN" Then
                                If CDbl(aDato(7)) <> 1 Then
                                    oWriter.WriteAttributeString("Moneda", aDato(6))
                                    oWriter.WriteAttributeString("TipCamb", aDato(7))
                                End If
                            End If
                            oWriter.WriteEndElement()
                        Next
                    End If

                    ' Closes the Transaccion opened for this MP record, after all of its child
                    ' runs.
                    oWriter.WriteEndElement()
                Next
            End If

            ' Closes the Poliza; this also happens for a PO that has no MP records.
            oWriter.WriteEndElement()
        Next

        ' Closes the root. With no PO records before FIN, the document holds only an empty Polizas
        ' element.
        oWriter.WriteEndElement()
        oWriter.Flush()

        oWriter.Close()

        aDato = Nothing

        ' The success path returns False; True is returned only from Salir.
        Return False

ErrorHandler:
        ' Err.Number is zero when the jump came from a sequencing GoTo, so only runtime errors get
        ' their number and description appended.
        If Err.Number Then
            xmlError = xmlError & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(xmlError, MsgBoxStyle.Critical, "Exportar Pólizas")
        ' The value set here is replaced by the Return True at Salir, which both handler paths
        ' reach.
        pfrXML_Polizas_110 = False
        ' Resume clears the pending error before continuing at Salir. With no error set, execution
        ' simply falls through to the label.
        If Err.Number Then Resume Salir
Salir:
        ' oWriter is Nothing only when XmlWriter.Create itself failed; then no file path is passed
        ' on.
        If Not oWriter Is Nothing Then
            ' The writer is closed first, so the partly written file is released before its path
            ' goes to modACE_Comun.pfw_Archivo_Eliminar.
            oWriter.Close()

            modACE_Comun.pfw_Archivo_Eliminar(sArchivo)
        End If

        Return True

    End Function

End Module

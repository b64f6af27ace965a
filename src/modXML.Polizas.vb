Imports System.IO
Imports System.Xml
Imports ACEcalCore
Partial Module modXML

    ''' <summary>
    ''' Crear el archivo XML de Pólizas en formato CSF.
    ''' <para>Revisión 8.0 : 2022-11-01</para>
    ''' </summary>
    ''' <param name="sRFC">RFC del cliente</param>
    ''' <param name="sArchivo">Ruta y nombre del archivo XML a generar</param>
    ''' <param name="fPeriodo">Periodo</param>
    ''' <param name="sTipoSol">Tipo de Solicitud : AF=Acto de Fiscalización; FC=Fiscalización Compulsa; DE=Devolución; CO=Compensación</param>
    ''' <param name="sNumOrden">Número de Orden de la Solicitud</param>
    ''' <param name="sNumTramite">Número de Trámite</param>
    ''' <param name="aDatos">Array con los datos para generar el XML, se deben pasar en el siguiente formato:
    ''' <para>PO||001||2023-01-25||Adquisición de activos fijos : reparación de plumas (martillos)</para>
    ''' <para>MP||102-02-01||Pendientes de pago||9800||0</para>
    ''' <para>MP||201-01-001||IVA trasladado al 8%||400||0</para>
    ''' <para>MP||102-02-01||Pendientes de pago||0||10200</para>
    ''' <para>CN||XAXX-0101-0000-0000-0101||XAXX010101000||10178||MXN||1,0</para>
    ''' <para>CN||XAXX-0103-0000-0000-0103||XAXX010101000||22||MXN||1,0</para>
    ''' <para>PO||002||2023-01-27||Adquisición de activos fijos : remplazo del neumático delantero (Stilo)</para>
    ''' <para>MP||102-05-01||Bancomer</para>
    ''' <para>MP||201-01-001||IVA trasladado al 8%||1000||0</para>
    ''' <para>MP||102-05-01||Bancomer||0||-</para>
    ''' <para>CO||FO||1104||XAXX010101000||9800||MXP</para>
    ''' <para></para>FIN</param>
    ''' <param name="sArchivo_Certificado">Ruta y nombre del Archivo del Certificado CSD</param>
    ''' <param name="sArchivo_Key">Ruta y nombre del Archivo de la Llave privada</param>
    ''' <param name="sClave">Clave privada del certificado (.KEY)</param>
    ''' <param name="sNoCertificado">No. de Certificado del XML (archivo .CER)</param>
    ''' <remarks>
    ''' Movimiento Mayor :
    ''' - PO||001||2023-01-25||Adquisición de activos fijos : reparación de plumas (martillos)
    ''' Movimiento Detalle :
    ''' - MP||102-02-01||Pendientes de pago||9800||0
    ''' - MP||201-01-001||IVA trasladado al 8%||400||0
    ''' - MP||102-02-01||Pendientes de pago||0||10200
    ''' En caso de que el archivo XML contenga CFDI's, se indicarán de la siguiente manera:
    ''' - CN||XAXX-0101-0000-0000-0101||XAXX010101000||10178||MXN||1,0
    ''' - CN||XAXX-0103-0000-0000-0103||XAXX010101000||22||MXN||1,0
    ''' Si se tratara de CBB debe indicarse de la siguiente manera, si no se cuenta con el número 
    ''' de Serie CBB_Serie se indica un guión medio, como se observa en el segundo registro a continuación :
    ''' - CO||FO||1104||XAXX010101000||9800||MXP
    ''' - CO||-||07627||XAXX010101000||10500||MXN
    ''' ... <paramref name="aDatos"/>
    ''' </remarks>
    Public Function pfrXML_Polizas(ByVal sRFC As String, ByVal sArchivo As String, ByVal fPeriodo As Date,
         ByVal sTipoSol As String, ByVal sNumOrden As String, ByVal sNumTramite As String, ByVal aDatos() As String,
         ByVal sArchivo_Certificado As String, ByVal sArchivo_Key As String, ByVal sClave As String,
         ByVal sNoCertificado As String) As Boolean
        ' Any runtime error, including a line with fewer "||" fields than its code reads, jumps to
        ' vbError, which shows a message and deletes the partly written file.
        On Error GoTo vbError

        '''''''''''''''
        Dim sError As String = "Error al crear el archivo XML para las Pólizas"
        Dim aLin() As String
        Dim sSello As String = ""
        Dim sParam As String       'cadena de valores que se usan para el sello
        '''''''''''''''

        ' Validar la ruta de los certificados
        If sArchivo_Certificado <> "" Then
            If IO.File.Exists(sArchivo_Certificado) = False Then
                sArchivo_Certificado = ""
            End If
        End If
        If sArchivo_Key <> "" Then
            If Not IO.File.Exists(sArchivo_Key) Then
                sArchivo_Key = ""
            End If
        End If

        '******************************Empezar a grabar la información


        ' Se crear el archivo XML con los elementos de la Póliza
        Dim oX As XmlWriter = XmlWriter.Create(sArchivo) 'crear el archivo en disco duro

        Dim sPref As String
        Dim sNameSpace As String 'Ruta del espacio de nombres
        Dim sAttributes As String 'Cadena de atributos
        Dim i, j, n As Integer
        ' MP
        Dim a1, a2 As Integer
        ' CN
        Dim b1, b2 As Integer
        ' CO
        Dim c1, c2 As Integer
        ' CE
        Dim e1, e2 As Integer
        ' CH
        Dim h1, h2 As Integer
        ' TR
        Dim r1, r2, t1, t2 As Integer
        ' OM
        Dim p1, p2 As Integer


        ''''''''''''Si se lleno el certificado y la llave privada, generar el sello''''''''''''
        If sArchivo_Certificado <> "" And sArchivo_Key <> "" Then
            'llenar la cadena de valores que se van a usar para el sello
            sParam = "|"
            ' With the "|" from the line above, the sealed string opens with "||1.3". The version
            ' here must match the Version attribute written on the root element, or the seal will
            ' not match the file.
            sParam &= "|1.3"
            sParam &= "|" & sRFC
            ' The month is padded to two digits (January gives "01"), the same text written to the
            ' Mes attribute. Every value in this string must equal the attribute written later.
            sParam &= "|" & Format(fPeriodo.Month, "00")
            sParam &= "|" & fPeriodo.Year
            sParam &= "|" & sTipoSol

            ' Only one of the two numbers is sealed, chosen by the same test that picks NumOrden
            ' or NumTramite for the root element. Any other request type adds neither.
            If sTipoSol = "AF" Or sTipoSol = "FC" Then
                sParam &= "|" & sNumOrden
            ElseIf sTipoSol = "DE" Or sTipoSol = "CO" Then
                sParam &= "|" & sNumTramite
            End If

            'PO||001||2023-01-25||Adquisición de activos fijos : reparación de plumas (martillos)
            'MP||102-02-01||Pendientes de pago||9800||0
            'MP||201-01-001||IVA trasladado al 8%||400||0
            'MP||102-02-01||Pendientes de pago||0||10200
            'CN||XAXX-0101-0000-0000-0101||XAXX010101000||10178||MXN||1,0
            'CN||XAXX-0103-0000-0000-0103||XAXX010101000||22||MXN||1,0

            'XSD-Efectivo de Caja
            'PO||46||07-06-2016||Consumo de alimentos
            'MP||1|5130|PROVEEDOR|Pago de alimentos|513000|0
            'MP||1|1110|CAJA Y CUENTAS DE CHEQUES|Caja para pago de alimentos|0|900
            'TR||Pago de alimentos|| ||TARJETA DE DEBITO |1110||-||07-06-2016||BENEFICIARIO|XAXX010101000||900

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''  Obtener el número de elementos en el array
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            For n = 0 To aDatos.Count - 1
                ' "FIN" ends the data. Lines after it are never read.
                If aDatos(n) = "FIN" Then Exit For
                aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                'PO||001||2023-01-25||Adquisición de activos fijos : reparación de plumas (martillos)
                If Mid(aDatos(n), 1, 2) <> "PO" Then
                    sError = "Error en la secuencia de movimientos, instrucción no esperada en el movimiento # " & n
                    GoTo vbError
                End If
                sParam &= "|" & aLin(1)
                sParam &= "|" & aLin(2)
                sParam &= "|" & aLin(3)

                'Revisar si la siguiente instrucción es un MP
                'MP||102-02-01||Pendientes de pago||9800||0
                'MP||201-01-001||IVA trasladado al 8%||400||0
                If Mid(aDatos(n + 1), 1, 2) = "MP" Then
                    ' Each MP group scans consecutive MP lines. Setting n to the last consumed
                    ' line makes the outer For continue after the group, not inside it.
                    a1 = n + 1
                    a2 = aDatos.Count - 1
                    For i = a1 To a2
                        If Mid(aDatos(i), 1, 2) <> "MP" Then Exit For
                        n = i
                        aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                        sParam &= "|" & aLin(1)
                        sParam &= "|" & aLin(2)
                        sParam &= "|" & aLin(3)
                        sParam &= "|" & aLin(4)
                        sParam &= "|" & aLin(5)

                        'Revisar si la siguiente instrucción es un CN
                        'CN||XAXX-0101-0000-0000-0101||XAXX010101000||10178||MXN||1,0
                        If Mid(aDatos(n + 1), 1, 2) = "CN" Then
                            b1 = n + 1
                            b2 = aDatos.Count - 1
                            For j = b1 To b2
                                If Mid(aDatos(j), 1, 2) <> "CN" Then Exit For
                                n = j
                                ' Moving i to the last child line keeps the MP loop from reading
                                ' the CN lines again. Its next step looks at the line after them.
                                i = j
                                aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                                ' Only the UUID (field 1) of each CN line goes into the sealed
                                ' string.
                                sParam &= "|" & aLin(1)
                            Next
                        End If

                        'Revisar si la siguiente instrucción es un CO
                        'CO||FO||1104||XAXX010101000||9800||MXP
                        If Mid(aDatos(n + 1), 1, 2) = "CO" Then
                            c1 = n + 1
                            c2 = aDatos.Count - 1
                            For j = c1 To c2
                                If Mid(aDatos(j), 1, 2) <> "CO" Then Exit For
                                n = j
                                i = j
                                aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                                ' "-" means there is no series. It is left out of both the sealed
                                ' string and the XML, with no empty field added.
                                If aLin(1) <> "-" Then sParam &= "|" & aLin(1)
                                sParam &= "|" & aLin(2)
                            Next
                        End If

                        'Revisar si la siguiente instrucción es un CE
                        'PO||46||07-06-2016||Consumo de alimentos
                        'MP||1|5130|PROVEEDOR|Pago de alimentos|513000|0
                        'MP||2|1110|CAJA Y CUENTAS DE CHEQUES|Entrada de alimentos|0|900
                        'CE||FC017||XEXX010101000||900||USD||17,0
                        If Mid(aDatos(n + 1), 1, 2) = "CE" Then
                            e1 = n + 1
                            e2 = aDatos.Count - 1
                            For j = e1 To e2
                                If Mid(aDatos(j), 1, 2) <> "CE" Then Exit For
                                n = j
                                i = j
                                aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                                sParam &= "|" & aLin(1)
                            Next
                        End If

                        'Revisar si la siguiente instrucción es un CH
                        If Mid(aDatos(n + 1), 1, 2) = "CH" Then
                            h1 = n + 1
                            h2 = aDatos.Count - 1
                            For j = h1 To h2
                                If Mid(aDatos(j), 1, 2) <> "CH" Then Exit For
                                n = j
                                i = j
                                aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                                'CH||4101||BBVA BANCOMER||-||101-02-01||2016-06-24||BENEFICIARIO||XAXX010101000||343000||MXP
                                sParam &= "|" & aLin(1)
                                sParam &= "|" & aLin(2)
                                ' A foreign bank of "-" is skipped here and as BanEmisExt below,
                                ' so the field counts stay matched.
                                If aLin(3) <> "-" Then sParam &= "|" & aLin(3)
                                sParam &= "|" & aLin(4)
                                sParam &= "|" & aLin(5)
                                sParam &= "|" & aLin(6)
                                sParam &= "|" & aLin(7)
                                sParam &= "|" & aLin(8)
                                'CH||4101||BBVA BANCOMER||-||101-02-01||2016-06-24||BENEFICIARIO||XAXX010101000||-||MXP
                                'CH||4101||BBVA BANCOMER||-||101-02-01||2016-06-24||BENEFICIARIO||XAXX010101000||343000||USD||12,00
                                If aLin(9) <> "-" And aLin(9) <> "MXP" Then
                                    sParam &= "|" & aLin(9)
                                    sParam &= "|" & aLin(10)
                                End If
                            Next
                        End If

                        'Revisar si la siguiente instrucción es un TR
                        'TR||Transferencia entre cuentas propias||-||101-02-19||BBVA BANCOMER||-||2016-06-24||BENEFICIARIO||XAXX010101000||343000||MXP
                        'TR||Transferencia entre cuentas propias||-||101-02-19||BBVA BANCOMER||-||2016-06-24||BENEFICIARIO||XAXX010101000||343000||USD||12,00
                        If Mid(aDatos(n + 1), 1, 2) = "TR" Then
                            r1 = n + 1
                            r2 = aDatos.Count - 1
                            For j = r1 To r2
                                If Mid(aDatos(j), 1, 2) <> "TR" Then Exit For
                                n = j
                                i = j
                                aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                                sParam &= "|" & aLin(1)
                                sParam &= "|" & aLin(2)
                                ' "-" in field 3 or field 6 (foreign origin or destination bank)
                                ' is left out of the sealed string.
                                If aLin(3) <> "-" Then sParam &= "|" & aLin(3)
                                sParam &= "|" & aLin(4)
                                sParam &= "|" & aLin(5)
                                If aLin(6) <> "-" Then sParam &= "|" & aLin(6)
                                sParam &= "|" & aLin(7)
                                sParam &= "|" & aLin(8)
                                sParam &= "|" & aLin(9)
                                sParam &= "|" & aLin(10)

                                If aLin(11) <> "-" And aLin(11) <> "MXP" And aLin(11) <> "MXN" AndAlso aLin(12) <> 1 Then
                                    sParam &= "|" & aLin(11)
                                    sParam &= "|" & aLin(12)
                                End If
                            Next
                        End If

                        'Revisar si la siguiente instrucción es un OM - Otros métodos de pago
                        If Mid(aDatos(n + 1), 1, 2) = "OM" Then
                            p1 = n + 1
                            p2 = aDatos.Count - 1
                            For j = p1 To p2
                                If Mid(aDatos(j), 1, 2) <> "OM" Then Exit For
                                n = j
                                i = j
                                aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                                sParam &= "|" & aLin(1)
                                sParam &= "|" & aLin(2)
                                sParam &= "|" & aLin(3)
                                sParam &= "|" & aLin(4)
                                sParam &= "|" & aLin(5)
                                'OM||Depósito||2013-04-17||Clientes||XAXX010101000||4000||MXN||1.00
                                If aLin(6) <> "-" And aLin(6) <> "MXP" And aLin(6) <> "MXN" AndAlso aLin(7) <> 1 Then
                                    sParam &= "|" & aLin(6)
                                    sParam &= "|" & aLin(7)
                                End If
                            Next
                        End If

                    Next
                End If
            Next

            ' The sealed string always ends in "||". Together with the opening
            ' "||1.3|RFC|01|2023|AF|..." this gives the pipe-delimited form that is signed.
            sParam &= "||" 'Siempre debe terminar la cadena con doble pipes

            ' The seal has to exist before the root element's attributes are written, because
            ' Sello is one of them. It therefore takes a full pass over aDatos before the XML
            ' pass.
            sSello = pfCFD_CreaSello(sArchivo_Certificado, sArchivo_Key, sClave, sNoCertificado, sParam)
        End If

        'Namespace
        sPref = "PLZ"
        sNameSpace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo"
        oX.WriteStartElement(sPref, "Polizas", sNameSpace)

        'Atributos
        sAttributes = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo/PolizasPeriodo_1_3.xsd"
        ' schemaLocation pairs the namespace with its XSD, separated by a space.
        oX.WriteAttributeString("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance", sAttributes)
        ' Must stay equal to the "1.3" placed in the sealed string.
        oX.WriteAttributeString("Version", "1.3")
        oX.WriteAttributeString("RFC", sRFC)
        sAttributes = Format(fPeriodo.Month, "00")
        oX.WriteAttributeString("Mes", sAttributes)
        ' Four-digit year, for example 2023, the same value that was sealed.
        sAttributes = fPeriodo.Year
        oX.WriteAttributeString("Anio", sAttributes)
        oX.WriteAttributeString("TipoSolicitud", sTipoSol)

        If sTipoSol = "AF" Or sTipoSol = "FC" Then
            oX.WriteAttributeString("NumOrden", sNumOrden)
        ElseIf sTipoSol = "DE" Or sTipoSol = "CO" Then
            oX.WriteAttributeString("NumTramite", sNumTramite)
        End If

        'Si se cuenta con el sello calculado, grabar los datos del certificado
        If sSello <> "" Then
            oX.WriteAttributeString("Sello", sSello)
            oX.WriteAttributeString("noCertificado", sNoCertificado)
            Dim objCert As System.Security.Cryptography.X509Certificates.X509Certificate
            objCert = System.Security.Cryptography.X509Certificates.X509Certificate.CreateFromCertFile(sArchivo_Certificado)
            ' The Certificado attribute holds the DER certificate encoded in Base64.
            Dim b64str = Convert.ToBase64String(objCert.Export(Security.Cryptography.X509Certificates.X509ContentType.Cert))
            oX.WriteAttributeString("Certificado", b64str)
        End If

        'CADA POLIZA
        'PO||001||2023-01-25||Adquisición de activos fijos : reparación de plumas (martillos)
        For n = 0 To aDatos.Count - 1
            ' This second pass must read the lines in the same order and with the same rules as
            ' the sealing pass, or the seal will not match the content.
            If aDatos(n) = "FIN" Then Exit For
            aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
            'PO||001||2023-01-25||Adquisición de activos fijos : reparación de plumas (martillos)
            If Mid(aDatos(n), 1, 2) <> "PO" Then
                sError = "Error en la secuencia de movimientos, instrucción no esperada en el movimiento # " & n + 1
                GoTo vbError
            End If
            oX.WriteStartElement(sPref, "Poliza", sNameSpace)
            oX.WriteAttributeString("NumUnIdenPol", aLin(1))
            oX.WriteAttributeString("Fecha", aLin(2))
            oX.WriteAttributeString("Concepto", aLin(3))

            'Revisar si la siguiente instrucción es un MP
            'MP||102-02-01||Pendientes de pago||9800||0
            'MP||201-01-001||IVA trasladado al 8%||400||0
            If Mid(aDatos(n + 1), 1, 2) = "MP" Then
                ' A PO with no MP lines after it produces an empty Poliza element.
                a1 = n + 1
                a2 = aDatos.Count - 1
                For i = a1 To a2
                    If Mid(aDatos(i), 1, 2) <> "MP" Then Exit For
                    n = i
                    aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                    oX.WriteStartElement(sPref, "Transaccion", sNameSpace)
                    oX.WriteAttributeString("NumCta", aLin(1))
                    oX.WriteAttributeString("DesCta", aLin(2))
                    oX.WriteAttributeString("Concepto", aLin(3))
                    oX.WriteAttributeString("Debe", aLin(4))
                    oX.WriteAttributeString("Haber", aLin(5))

                    'Revisar si la siguiente instrucción es un CN
                    'CN||XAXX-0101-0000-0000-0101||XAXX010101000||10178||MXN||1,0
                    If Mid(aDatos(n + 1), 1, 2) = "CN" Then
                        b1 = n + 1
                        b2 = aDatos.Count - 1
                        For j = b1 To b2
                            If Mid(aDatos(j), 1, 2) <> "CN" Then Exit For
                            n = j
                            i = j
                            aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                            oX.WriteStartElement(sPref, "CompNal", sNameSpace)
                            oX.WriteAttributeString("UUID_CFDI", aLin(1))
                            oX.WriteAttributeString("RFC", aLin(2))
                            oX.WriteAttributeString("MontoTotal", aLin(3))
                            ' Moneda and TipCamb are written only for a currency other than "-",
                            ' "MXP" or "MXN". Because of AndAlso, the rate is compared only after
                            ' the currency test passes, and a rate equal to 1 also leaves both
                            ' attributes out.
                            If aLin(4) <> "-" And aLin(4) <> "MXP" And aLin(4) <> "MXN" AndAlso aLin(5) <> 1 Then
                                oX.WriteAttributeString("Moneda", aLin(4))
                                oX.WriteAttributeString("TipCamb", aLin(5))
                            End If
                            oX.WriteEndElement()
                        Next
                    End If

                    'Revisar si la siguiente instrucción es un CO
                    'CO||FO||1104||XAXX010101000||9800||MXP
                    If Mid(aDatos(n + 1), 1, 2) = "CO" Then
                        c1 = n + 1
                        c2 = aDatos.Count - 1
                        For j = c1 To c2
                            If Mid(aDatos(j), 1, 2) <> "CO" Then Exit For
                            n = j
                            i = j
                            aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                            oX.WriteStartElement(sPref, "CompNalOtr", sNameSpace)
                            ' A series of "-" leaves out CFD_CBB_Serie. The folio is always
                            ' written.
                            If aLin(1) <> "-" Then
                                oX.WriteAttributeString("CFD_CBB_Serie", aLin(1))
                            End If
                            oX.WriteAttributeString("CFD_CBB_NumFol", aLin(2))
                            oX.WriteAttributeString("RFC", aLin(3))
                            oX.WriteAttributeString("MontoTotal", aLin(4))
                            ' Here only "-" and "MXP" suppress the currency. Unlike CN, neither
                            ' "MXN" nor a rate of 1 does.
                            If aLin(5) <> "-" And aLin(5) <> "MXP" Then
                                oX.WriteAttributeString("Moneda", aLin(5))
                                oX.WriteAttributeString("TipCamb", aLin(6))
                            End If
                            oX.WriteEndElement()
                        Next
                    End If

                    'Revisar si la siguiente instrucción es un CE
                    'PO||46||07-06-2016||Consumo de alimentos
                    'MP||1|5130|PROVEEDOR|Pago de alimentos|513000|0
                    'MP||2|1110|CAJA Y CUENTAS DE CHEQUES|Entrada de alimentos|0|900
                    'CE||FC017||XEXX010101000||900||USD||17,0
                    If Mid(aDatos(n + 1), 1, 2) = "CE" Then
                        e1 = n + 1
                        e2 = aDatos.Count - 1
                        For j = e1 To e2
                            If Mid(aDatos(j), 1, 2) <> "CE" Then Exit For
                            n = j
                            i = j
                            aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                            oX.WriteStartElement(sPref, "CompExt", sNameSpace)
                            oX.WriteAttributeString("NumFactExt", aLin(1))
                            oX.WriteAttributeString("TaxID", aLin(2))
                            oX.WriteAttributeString("MontoTotal", aLin(3))
                            If aLin(4) <> "-" And aLin(4) <> "MXP" And aLin(4) <> "MXN" AndAlso aLin(5) <> 1 Then
                                oX.WriteAttributeString("Moneda", aLin(4))
                                oX.WriteAttributeString("TipCamb", aLin(5))
                            End If
                            oX.WriteEndElement()
                        Next
                    End If

                    'Revisar si la siguiente instrucción es un CH
                    If Mid(aDatos(n + 1), 1, 2) = "CH" Then
                        h1 = n + 1
                        h2 = aDatos.Count - 1
                        For j = h1 To h2
                            If Mid(aDatos(j), 1, 2) <> "CH" Then Exit For
                            n = j
                            i = j
                            aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                            'CH||4101||BBVA BANCOMER||-||101-02-01||2016-06-24||BENEFICIARIO||XAXX010101000||343000||MXP
                            oX.WriteStartElement(sPref, "Cheque", sNameSpace)
                            oX.WriteAttributeString("Num", aLin(1))
                            oX.WriteAttributeString("BanEmisNal", aLin(2))
                            ' "-" leaves out BanEmisExt, as the sealing pass does.
                            If aLin(3) <> "-" Then
                                oX.WriteAttributeString("BanEmisExt", aLin(3))
                            End If
                            oX.WriteAttributeString("CtaOri", aLin(4))
                            oX.WriteAttributeString("Fecha", aLin(5))
                            oX.WriteAttributeString("Benef", aLin(6))
                            oX.WriteAttributeString("RFC", aLin(7))
                            oX.WriteAttributeString("Monto", aLin(8))
                            ' A cheque's currency is written unless it is "-" or "MXP".
                            If aLin(9) <> "-" And aLin(9) <> "MXP" Then
                                oX.WriteAttributeString("Moneda", aLin(9))
                                oX.WriteAttributeString("TipCamb", aLin(10))
                            End If
                            oX.WriteEndElement()
                        Next
                    End If

                    'Revisar si la siguiente instrucción es un TR
                    'TR||Transferencia entre cuentas propias||-||101-02-19||BBVA BANCOMER||-||2016-06-24||BENEFICIARIO||XAXX010101000||343000||MXP
                    If Mid(aDatos(n + 1), 1, 2) = "TR" Then
                        t1 = n + 1
                        t2 = aDatos.Count - 1
                        For j = t1 To t2
                            If Mid(aDatos(j), 1, 2) <> "TR" Then Exit For
                            n = j
                            i = j
                            aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)
                            oX.WriteStartElement(sPref, "Transferencia", sNameSpace)
                            oX.WriteAttributeString("CtaOri", aLin(1))
                            oX.WriteAttributeString("BancoOriNal", aLin(2))
                            ' A foreign origin or destination bank of "-" leaves out BancoOriExt
                            ' or BancoDestExt.
                            If aLin(3) <> "-" Then
                                oX.WriteAttributeString("BancoOriExt", aLin(3))
                            End If
                            oX.WriteAttributeString("CtaDest", aLin(4))
                            oX.WriteAttributeString("BancoDestNal", aLin(5))
                            If aLin(6) <> "-" Then
                                oX.WriteAttributeString("BancoDestExt", aLin(6))
                            End If
                            oX.WriteAttributeString("Fecha", aLin(7))
                            oX.WriteAttributeString("Benef", aLin(8))
                            oX.WriteAttributeString("RFC", aLin(9))
                            oX.WriteAttributeString("Monto", aLin(10))
                            ' As with CN, "MXN" or a rate of 1 also suppresses Moneda and TipCamb.
                            If aLin(11) <> "-" And aLin(11) <> "MXP" And aLin(11) <> "MXN" AndAlso aLin(12) <> 1 Then
                                oX.WriteAttributeString("Moneda", aLin(11))
                                oX.WriteAttributeString("TipCamb", aLin(12))
                            End If
                            oX.WriteEndElement()
                        Next
                    End If


                    'Revisar si la siguiente instrucción es un OM
                    '<xsd:element ref="OtrMetodoPago" minOccurs="0" maxOccurs="unbounded"/>
                    'Otros métodos de pago
                    'OM||Depósito||2013-04-17||Clientes||XAXX010101000||4000||MXN||
                    If Mid(aDatos(n + 1), 1, 2) = "OM" Then
                        p1 = n + 1
                        p2 = aDatos.Count - 1
                        For j = p1 To p2
                            If Mid(aDatos(j), 1, 2) <> "OM" Then Exit For
                            n = j
                            i = j
                            aLin = Split(aDatos(n), "||", -1, CompareMethod.Text)

                            oX.WriteStartElement(sPref, "OtrMetodoPago", sNameSpace)
                            oX.WriteAttributeString("MetPagoPol", aLin(1))
                            oX.WriteAttributeString("Fecha", aLin(2))
                            oX.WriteAttributeString("Benef", aLin(3))
                            oX.WriteAttributeString("RFC", aLin(4))
                            oX.WriteAttributeString("Monto", aLin(5))
                            ' Same currency rule as CN: "-", "MXP", "MXN" or a rate of 1 omit
                            ' Moneda and TipCamb.
                            If aLin(6) <> "-" And aLin(6) <> "MXP" And aLin(6) <> "MXN" AndAlso aLin(7) <> 1 Then
                                oX.WriteAttributeString("Moneda", aLin(6))
                                oX.WriteAttributeString("TipCamb", aLin(7))
                            End If
                            oX.WriteEndElement()
                        Next
                    End If
                    ' Closes the Transaccion only after all of its child lines have been written
                    ' inside it.
                    oX.WriteEndElement()
                Next
            End If
            ' Closes the Poliza opened for this PO line.
            oX.WriteEndElement()
        Next
        ' At this point the only open element left is the root.
        oX.WriteEndElement() 'Cierre del elemento Polizas

        'Cerrar el archivo
        oX.Flush()
        oX.Close()

        'OJO Cerrar el objeto
        aLin = Nothing
        Return False

vbError:
        ' Checks written with GoTo leave Err.Number at 0, so only the prepared message is shown. A
        ' runtime error adds its number and description.
        If Err.Number Then sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sError, vbCritical, "Exportar Pólizas")
        pfrXML_Polizas = False
        If Err.Number Then Resume vbFinally

vbFinally:
        ' On the error path the partial file is closed and then deleted, so no incomplete XML is
        ' left behind.
        If oX IsNot Nothing Then
            oX.Close()
            pfw_Archivo_Eliminar(sArchivo)
        End If
        Return True
    End Function


End Module

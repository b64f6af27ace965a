' Loads electronic invoice XML (CFDI, with a CFD fallback) into a 15-slot string array. The two
' public entry points take either a file path or raw XML text, write a UTF-8 copy into the Temp
' folder under AP_Ubicacion, preset slots 12 to 14, and then pass that copy to
' pfrCFDI_DatosXML_Datos. The parser finds the Comprobante node and reads its header, Emisor,
' Receptor, document-level taxes, timbre and local-tax data into fixed slots. Errors go through On
' Error GoTo ErrPro: sMsg is updated before each step, so the message box names the node that was
' being read when a missing node or attribute raised an error.
Imports System.Xml
Imports ZenroRel.modACE_Comun
Imports ZenroRel.modDef

Partial Module modCFDIs
    ''' <summary>
    ''' Returns False both after a normal parse and after an error has been shown. The Salir label
    ''' is never jumped to here, so True is never returned.
    ''' </summary>
    Public Function pfrCFDI_DatosXML(sArchivoXML As String, ByRef aDatos_CFDI() As String) As Boolean
        On Error GoTo ErrPro
        Dim sMsg As String = "Error al verificar el archivo XML del documento, Datos iniciales para leer la información del documento"
        ' Slot 12 takes the source path, slot 13 takes "0" (CInt(0) becomes a string in the String
        ' array) and slot 14 takes "". The parser is called with both flags False, so it leaves
        ' these three slots alone and the values reach the caller.
        Dim aDatos(14) As String : aDatos(12) = sArchivoXML : aDatos(13) = CInt(0) : aDatos(14) = ""
        Dim sArchivoXML0 As String, sDir As String = AP_Ubicacion & "Temp\"
        pfwPath_DirVerif(sDir)
        ' The copy keeps the source file's name but sits in the Temp folder.
        sArchivoXML0 = sDir & pfwPath_Archivo(sArchivoXML, True)
        Dim sArchivoXML_Orig As String = sArchivoXML0, Ind As Integer = 0
        ' A leftover file with the same name is deleted first. The path comparison stops the
        ' source itself from being deleted when it already lives in Temp.
        If My.Computer.FileSystem.FileExists(sArchivoXML0) And sArchivoXML0 <> sArchivoXML Then pfw_Archivo_Eliminar(sArchivoXML0)
        ' This handles a name that is still taken, such as a source file inside Temp. Candidates
        ' are built from the original name with the suffix "_0", "_1" and so on.
        Do While My.Computer.FileSystem.FileExists(sArchivoXML0)
            sArchivoXML0 = pfw_Archivo_ExtCambia(sArchivoXML_Orig, "_" & Format(Ind, "0"))
            ' Ind starts at 0, so the candidates "_0" through "_100" are tried. When Ind reaches
            ' 101 the loop stops, and whatever name was tried last is used even if it exists.
            Ind += 1 : If Ind > 100 Then Exit Do
        Loop
        ' The variable now holds the file's text instead of a path. The text is read as UTF-8 and
        ' written back as UTF-8 to the chosen name.
        sArchivoXML_Orig = System.IO.File.ReadAllText(sArchivoXML, System.Text.Encoding.UTF8)
        pfw_Archivo_Eliminar(sArchivoXML0)
        System.IO.File.WriteAllText(sArchivoXML0, sArchivoXML_Orig, System.Text.Encoding.UTF8)
        ' The Temp copy is parsed, not the source path. Both flags are False, so serie, folio and
        ' forma de pago are not read.
        pfrCFDI_DatosXML_Datos(sArchivoXML0, aDatos, False, False)
        ' The local reference is cleared after the filled array is handed to the caller.
        aDatos_CFDI = aDatos : aDatos = Nothing
        Return False
ErrPro:
        ' Err.Number is non-zero only when a runtime error brought control here, so the number and
        ' description are appended to the context message.
        If Err.Number Then sMsg = sMsg & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, vbCritical, "Cargar datos desde archivos CFDIs")
        Return False
        Resume
Salir:
        Return True
    End Function


    ''' <summary>
    ''' This works like pfrCFDI_DatosXML, but the XML arrives as text and the temp file is named
    ''' after sUUID. sURL and cookie are not read by this code.
    ''' </summary>
    Public Function pfrCFDI_DatosXML2(sXML As String, ByRef aCFDI() As String, sUUID As String, sURL As String, cookie As String) As Boolean
        On Error GoTo ErrPro
        Dim sMsg As String = "Error al verificar el archivo XML del documento, Datos iniciales para leer la información del documento"
        ' ReDim replaces whatever array the caller passed with 15 empty slots. Slots 12 to 14 are
        ' then preset to "", "0" and "", which the flag-less parse leaves untouched.
        ReDim aCFDI(14) : aCFDI(12) = "" : aCFDI(13) = CInt(0) : aCFDI(14) = ""
        Dim sArchivoXML As String, sDir As String = System.IO.Path.Combine(AP_Ubicacion, "Temp\")
        pfwPath_DirVerif(sDir)
        sArchivoXML = System.IO.Path.Combine(sDir, sUUID & ".xml")
        Dim sArchivoXML_Orig As String = sArchivoXML, Ind As Integer = 0
        ' No source file exists here, so any earlier file with this UUID name is deleted
        ' unconditionally.
        If My.Computer.FileSystem.FileExists(sArchivoXML) Then pfw_Archivo_Eliminar(sArchivoXML)
        Do While My.Computer.FileSystem.FileExists(sArchivoXML)
            sArchivoXML = pfw_Archivo_ExtCambia(sArchivoXML_Orig, "_" & Format(Ind, "0"))
            Ind += 1 : If Ind > 100 Then Exit Do
        Loop
        ' The XML text is written as-is in UTF-8 and then parsed from disk.
        sArchivoXML_Orig = sXML
        pfw_Archivo_Eliminar(sArchivoXML)
        System.IO.File.WriteAllText(sArchivoXML, sArchivoXML_Orig, System.Text.Encoding.UTF8)
        pfrCFDI_DatosXML_Datos(sArchivoXML, aCFDI, False, False)
        ' As in the file-based entry point, False comes back on success and on error, and the
        ' parser's own return value is ignored.
        Return False
ErrPro:
        If Err.Number Then sMsg = sMsg & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, vbCritical, "Cargar datos desde archivos CFDIs")
        Return False
        Resume
Salir:
        Return True
    End Function


    ''' <summary>
    ''' The slots filled are: 0 type, 1 UUID, 2 and 3 issuer RFC and name, 4 and 5 receiver RFC and
    ''' name, 6 total, 7 currency, 8 exchange rate, 9 stamp date, 10 transfers, 11 withholdings, and
    ''' 12 to 14 only when the flags ask for them. It returns True when the pre-check rejects the
    ''' file or when an error matches the HTML form case. It returns False otherwise.
    ''' </summary>
    Public Function pfrCFDI_DatosXML_Datos(sArchivoXML As String,
                                           ByRef aCFDI() As String,
                                           boNumFact As Boolean, boMetodoPago As Boolean) As Boolean
        On Error GoTo ErrPro
        Dim CFDiVersion As Double = 4
        ' When pfrCFDI_ArchivoXML_Verif returns True, nothing is loaded and the function returns
        ' True through Salir.
        If pfrCFDI_ArchivoXML_Verif(sArchivoXML, False) Then GoTo Salir
        Dim sMsg As String = "Error al verificar el archivo XML del documento, Abrir archivo XML"
        Dim dataDoc As XmlDocument = New XmlDocument()
        ' With no resolver, loading does not fetch external DTDs or entities named in the file.
        dataDoc.XmlResolver = Nothing
        dataDoc.Load(sArchivoXML)
        ' boCFDI starts True, so the CFDI namespaces are always tried before the CFD one.
        Dim boCFDI As Boolean = True
        sMsg = "Error al verificar el archivo XML del documento, verificando nodos " & If(boCFDI, "CFDI", "CFD")
        Dim manager As XmlNamespaceManager = New XmlNamespaceManager(dataDoc.NameTable), nomNode As XmlNodeList, node As XmlNode
        Dim NS As String = If(boCFDI, "cfdi:", "")
        Dim boNo As Boolean = False
        If boCFDI Then
            ' The fiscal year decides which CFDI namespace is tried first. For 2022 or later,
            ' cfd/4 comes first and cfd/3 is the fallback. Earlier years try them in the opposite
            ' order.
            If AP_Ejercicio >= 2022 Then
                manager.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
            Else
                manager.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
            End If
            manager.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
            manager.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
            ' The search first looks for Comprobante anywhere in the document and then as a child
            ' of the document node.
            node = dataDoc.SelectSingleNode("//cfdi:Comprobante", manager)
            If node Is Nothing Then node = dataDoc.SelectSingleNode("cfdi:Comprobante", manager)
            ' A fresh manager is needed because the cfdi prefix must point to the other namespace
            ' on the retry.
            If node Is Nothing Then
                manager = New XmlNamespaceManager(dataDoc.NameTable)
                If AP_Ejercicio >= 2022 Then
                    manager.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
                Else
                    manager.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
                End If
                manager.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
                manager.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
                node = dataDoc.SelectSingleNode("//cfdi:Comprobante", manager)
                If node Is Nothing Then node = dataDoc.SelectSingleNode("cfdi:Comprobante", manager)
            End If
            If node Is Nothing Then boNo = True
        Else
            manager.AddNamespace("cfd", "http://www.sat.gob.mx/cfd/2")
            manager.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
            node = dataDoc.SelectSingleNode("//cfd:Comprobante", manager)
            If node Is Nothing Then node = dataDoc.SelectSingleNode("cfd:Comprobante", manager)
            If node Is Nothing Then boNo = True
        End If
        ' If neither CFDI namespace matched, the code retries as CFD. boCFDI was True until now,
        ' so it becomes False here, NS becomes empty, and the cfd/2 branch below is the one that
        ' runs.
        If boNo Then
            boCFDI = Not boCFDI : NS = IIf(boCFDI, "cfdi:", "")
            manager = Nothing : nomNode = Nothing : node = Nothing
            sMsg = "Error al verificar el archivo XML del documento, verificando nodos " & IIf(boCFDI, "CFDI", "CFD")
            manager = New XmlNamespaceManager(dataDoc.NameTable)
            If boCFDI Then
                If AP_Ejercicio >= 2022 Then
                    manager.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
                Else
                    manager.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
                End If
                manager.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
                manager.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
                node = dataDoc.SelectSingleNode("//cfdi:Comprobante", manager)
                If node Is Nothing Then node = dataDoc.SelectSingleNode("cfdi:Comprobante", manager)
                If node Is Nothing Then
                    If AP_Ejercicio >= 2022 Then
                        manager.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
                    Else
                        manager.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
                    End If
                    manager.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
                    manager.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
                    node = dataDoc.SelectSingleNode("//cfdi:Comprobante", manager)
                    If node Is Nothing Then node = dataDoc.SelectSingleNode("cfdi:Comprobante", manager)
                End If
            Else
                manager.AddNamespace("cfd", "http://www.sat.gob.mx/cfd/2")
                manager.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
                node = dataDoc.SelectSingleNode("//cfd:Comprobante", manager)
                If node Is Nothing Then node = dataDoc.SelectSingleNode("cfd:Comprobante", manager)
            End If
        End If
        Dim sNodeName As String = "Comprobante", sAttrName As String
        sMsg = "Error al verificar el archivo XML del documento " & IIf(boCFDI, "CFDI", "CFD") & ", cargando datos del nodo " & sNodeName
        Dim sCFDi_Ruta As String = NS & sNodeName
        Dim sNode As String, sVersion As String = "3.2", sAttr As String
        ' GetElementsByTagName matches the qualified name exactly as written in the file, for
        ' example "cfdi:Comprobante". The XPath fallback goes through the namespace manager
        ' instead.
        nomNode = dataDoc.GetElementsByTagName(sCFDi_Ruta)
        ' The XmlNodeList indexer returns Nothing for an empty list, which is what triggers the
        ' XPath fallback.
        node = nomNode(0)
        If node Is Nothing Then node = dataDoc.SelectSingleNode("//" & sCFDi_Ruta, manager)
        ' Only an attribute named "Version" is read. If it is missing, the default "3.2" is kept,
        ' and the lowercase attribute names used below apply.
        If Not node.Attributes.GetNamedItem("Version") Is Nothing Then sVersion = node.Attributes.GetNamedItem("Version").Value
        ' For example, "4.0" parses to 4, which is at least 3.3, so PascalCase names such as
        ' TipoDeComprobante and Total are used from here on.
        CFDiVersion = Double.Parse(sVersion)
        If CFDiVersion >= 3.3 Then
            sAttrName = "TipoDeComprobante"
        Else
            sAttrName = "tipoDeComprobante"
        End If
        ' A missing type attribute makes .Value fail on Nothing. Control then goes to ErrPro, and
        ' the message names the Comprobante node.
        aCFDI(0) = node.Attributes.GetNamedItem(sAttrName).Value
        If CFDiVersion >= 3.3 Then
            ' In version 3.3 and later, the one-letter type codes become Spanish words. An
            ' unlisted code is kept unchanged.
            Select Case aCFDI(0)
                Case "E"
                    aCFDI(0) = "Egreso"
                Case "I"
                    aCFDI(0) = "Ingreso"
                Case "N"
                    aCFDI(0) = "Nómina"
                Case "P"
                    aCFDI(0) = "Pago"
                Case "T"
                    aCFDI(0) = "Traslado"
            End Select
        End If
        If CFDiVersion >= 3.3 Then
            sAttrName = "Total"
        Else
            sAttrName = "total"
        End If
        aCFDI(6) = node.Attributes.GetNamedItem(sAttrName).Value
        ' Moneda and TipoCambio use the same spelling for every version. When they are absent,
        ' slots 7 and 8 keep their prior contents.
        If Not node.Attributes.GetNamedItem("Moneda") Is Nothing Then aCFDI(7) = node.Attributes.GetNamedItem("Moneda").Value
        If Not node.Attributes.GetNamedItem("TipoCambio") Is Nothing Then aCFDI(8) = node.Attributes.GetNamedItem("TipoCambio").Value
        If boNumFact Then
            ' The defaults are an empty serie and a folio of "-". They are replaced only when the
            ' attribute exists.
            aCFDI(12) = "" : aCFDI(13) = "-"
            If CFDiVersion >= 3.3 Then
                sAttrName = "Serie"
            Else
                sAttrName = "serie"
            End If
            If Not node.Attributes.GetNamedItem(sAttrName) Is Nothing Then aCFDI(12) = node.Attributes.GetNamedItem(sAttrName).Value
            If CFDiVersion >= 3.3 Then
                sAttrName = "Folio"
            Else
                sAttrName = "folio"
            End If
            If Not node.Attributes.GetNamedItem(sAttrName) Is Nothing Then aCFDI(13) = node.Attributes.GetNamedItem(sAttrName).Value
        End If
        ' Version 3.3 and later reads FormaPago, while older versions read metodoDePago. In both
        ' cases "-" is kept when the attribute is absent.
        If boMetodoPago Then
            aCFDI(14) = "-"
            If CFDiVersion >= 3.3 Then
                sAttrName = "FormaPago"
            Else
                sAttrName = "metodoDePago"
            End If
            If Not node.Attributes.GetNamedItem(sAttrName) Is Nothing Then aCFDI(14) = node.Attributes.GetNamedItem(sAttrName).Value
        End If
        sNodeName = "Emisor"
        sMsg = "Error al verificar el archivo XML del documento " & IIf(boCFDI, "CFDI", "CFD") & ", cargando datos del nodo " & sNodeName
        ' The path grows to Comprobante/Emisor, with the prefix repeated on each step. It is used
        ' only if the tag-name lookup finds nothing.
        sCFDi_Ruta = sCFDi_Ruta & "/" & NS & sNodeName
        nomNode = dataDoc.GetElementsByTagName(NS & sNodeName)
        node = nomNode(0)
        If node Is Nothing Then node = dataDoc.SelectSingleNode("//" & sCFDi_Ruta, manager)
        If CFDiVersion >= 3.3 Then
            sAttrName = "Rfc"
        Else
            sAttrName = "rfc"
        End If
        ' The RFC is required. If it is missing, the error path is taken with the Emisor context,
        ' whereas a missing name just gives "-".
        aCFDI(2) = node.Attributes.GetNamedItem(sAttrName).Value
        If CFDiVersion >= 3.3 Then
            sAttrName = "Nombre"
        Else
            sAttrName = "nombre"
        End If
        If node.Attributes.GetNamedItem(sAttrName) Is Nothing Then
            aCFDI(3) = "-"
        Else
            aCFDI(3) = node.Attributes.GetNamedItem(sAttrName).Value
        End If
        sNodeName = "Receptor"
        sMsg = "Error al verificar el archivo XML del documento " & If(boCFDI, "CFDI", "CFD") & ", cargando datos del nodo " & sNodeName
        ' The path is rebuilt from Comprobante instead of being appended, so Receptor is not
        ' placed under Emisor.
        sCFDi_Ruta = NS & "Comprobante/" & NS & sNodeName : nomNode = dataDoc.GetElementsByTagName(NS & sNodeName)
        node = nomNode(0)
        If node Is Nothing Then node = dataDoc.SelectSingleNode("//" & sCFDi_Ruta, manager)
        If CFDiVersion >= 3.3 Then
            sAttrName = "Rfc"
        Else
            sAttrName = "rfc"
        End If
        aCFDI(4) = node.Attributes.GetNamedItem(sAttrName).Value
        If CFDiVersion >= 3.3 Then
            sAttrName = "Nombre"
        Else
            sAttrName = "nombre"
        End If
        If node.Attributes.GetNamedItem(sAttrName) Is Nothing Then
            aCFDI(5) = "-"
        Else
            aCFDI(5) = node.Attributes.GetNamedItem(sAttrName).Value
        End If
        sNodeName = "Impuestos"
        sMsg = "Error al verificar el archivo XML del documento " & IIf(boCFDI, "CFDI", "CFD") & ", cargando datos del nodo " & sNodeName
        sCFDi_Ruta = NS & "Comprobante/" & NS & sNodeName
        nomNode = dataDoc.GetElementsByTagName(NS & sNodeName)
        If nomNode Is Nothing Then nomNode = dataDoc.SelectNodes("//" & sCFDi_Ruta, manager)
        node = nomNode(0)
        sNodeName = "Retenciones"
        sMsg = "Error al verificar el archivo XML del documento " & IIf(boCFDI, "CFDI", "CFD") & ", cargando datos del nodo " & sNodeName
        ' The path is anchored at Comprobante/Impuestos. Only the document-level withholding
        ' totals are read, not the per-concept ones.
        sAttr = sCFDi_Ruta & "/" & NS & "Retenciones/" & NS & "Retencion"
        nomNode = dataDoc.SelectNodes("//" & sAttr, manager)
        If nomNode Is Nothing Then nomNode = dataDoc.GetElementsByTagName(NS & "Retencion")
        Dim Impuesto As String = ""
        If Not nomNode Is Nothing Then
            Dim k As Integer = 1
            For Each node In nomNode
                If Impuesto <> "" Then Impuesto = Impuesto & "||"
                ' Each withholding adds "Impuesto|Importe", and entries are joined by "||". For
                ' example, codes 001 and 002 with amounts 100.00 and 106.67 give
                ' "ISR|100.00||IVA|106.67".
                For Ind As Integer = 1 To 2
                    If CFDiVersion >= 3.3 Then
                        sAttrName = Choose(Ind, "Impuesto", "Importe")
                    Else
                        sAttrName = Choose(Ind, "impuesto", "importe")
                    End If
                    ' These attributes are read directly, so a withholding that lacks Impuesto or
                    ' Importe raises an error with the Retenciones context.
                    sAttr = node.Attributes.GetNamedItem(sAttrName).Value
                    If CFDiVersion >= 3.3 And Ind = 1 Then
                        Select Case sAttr
                            Case "001"
                                sAttr = "ISR"
                            Case "002"
                                sAttr = "IVA"
                            Case "003"
                                sAttr = "IEPS"
                        End Select
                    End If
                    Impuesto = Impuesto & sAttr
                    If Ind = 1 Then Impuesto = Impuesto & "|"
                Next Ind : k += 1
            Next
        End If
        aCFDI(11) = Impuesto
        sNodeName = "Traslados"
        sMsg = "Error al verificar el archivo XML del documento " & IIf(boCFDI, "CFDI", "CFD") & ", cargando datos del nodo " & sNodeName
        ' The same document-level anchoring applies to the transfer taxes.
        sAttr = sCFDi_Ruta & "/" & NS & "Traslados/" & NS & "Traslado"
        nomNode = dataDoc.SelectNodes("//" & sAttr, manager)
        If nomNode Is Nothing Then nomNode = dataDoc.GetElementsByTagName(NS & "Traslado")
        Impuesto = ""
        Dim J As Integer = 1
        ' Each transfer adds "Impuesto|Tasa|Importe" joined by "||". A missing attribute comes
        ' back as "" instead of raising an error.
        For Each node In nomNode
            If Impuesto <> "" Then Impuesto = Impuesto & "||"
            For Ind As Integer = 1 To 3
                If CFDiVersion >= 3.3 Then
                    sAttrName = Choose(Ind, "Impuesto", "TasaOCuota", "Importe")
                Else
                    sAttrName = Choose(Ind, "impuesto", "tasa", "importe")
                End If
                sAttr = xml_Atributo_Valor(node.Attributes, sAttrName)
                If CFDiVersion >= 3.3 And Ind = 1 Then
                    Select Case sAttr
                        Case "001"
                            sAttr = "ISR"
                        Case "002"
                            sAttr = "IVA"
                        Case "003"
                            sAttr = "IEPS"
                    End Select
                ElseIf CFDiVersion >= 3.3 And Ind = 2 Then
                    ' The rate becomes a percentage with four decimals, so TasaOCuota "0.160000"
                    ' becomes "16.0000". Rates in files older than 3.3 are kept as written.
                    sAttr = Format(CVDoble(sAttr) * 100, "0.0000")
                End If
                Impuesto = Impuesto & sAttr
                If Ind <> 3 Then Impuesto = Impuesto & "|"
            Next Ind : J += 1
        Next
        aCFDI(10) = Impuesto
        If boCFDI Then
            sMsg = "Error al verificar el archivo XML del documento CFDI, verificando nodo CFDI"
            ' The stamp node is searched with the tfd namespace anywhere, then by a path from the
            ' root, and finally by the literal tag name "tfd:TimbreFiscalDigital".
            node = dataDoc.SelectSingleNode("//tfd:TimbreFiscalDigital", manager)
            If node Is Nothing Then node = dataDoc.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/tfd:TimbreFiscalDigital", manager)
            If node Is Nothing Then
                nomNode = dataDoc.GetElementsByTagName("tfd:TimbreFiscalDigital")
                node = nomNode(0)
            End If
            sNode = "|"
            sNodeName = "CFDI"
            sMsg = "Error al verificar el archivo XML del documento CFDI, cargando datos del nodo " & sNodeName
            ' If no stamp was found, or if UUID or FechaTimbrado is missing, the error path
            ' reports the CFDI node.
            aCFDI(1) = node.Attributes("UUID").Value
            aCFDI(9) = node.Attributes("FechaTimbrado").Value
            sMsg = "Error al verificar el archivo XML del documento CFDI, verificando nodo ImpuestosLocales"
            sCFDi_Ruta = NS & "Comprobante/" & NS & "Complemento/implocal:ImpuestosLocales"
            nomNode = dataDoc.GetElementsByTagName("//" & sAttr)
            ' Local taxes are found only by the literal prefix "implocal:". When no such element
            ' exists, slots 10 and 11 keep the federal taxes alone.
            If nomNode Is Nothing OrElse nomNode.Count = 0 Then nomNode = dataDoc.GetElementsByTagName("implocal:ImpuestosLocales")
            sNodeName = "ImpuestosLocales"
            sMsg = "Error al verificar el archivo XML del documento CFDI, cargando datos del nodo " & sNodeName
            If Not nomNode Is Nothing AndAlso nomNode.Count > 0 Then
                sNodeName = "TrasladosLocales"
                sMsg = "Error al verificar el archivo XML del documento CFDI, cargando datos del nodo " & sNodeName
                sAttr = "implocal:ImpuestosLocales/implocal:TrasladosLocales"
                nomNode = dataDoc.GetElementsByTagName("//" & sAttr)
                If nomNode Is Nothing OrElse nomNode.Count = 0 Then nomNode = dataDoc.GetElementsByTagName("implocal:TrasladosLocales")
                If Not nomNode Is Nothing AndAlso nomNode.Count > 0 Then
                    ' Local transfers are appended to the federal string, one
                    ' "ImpLocTrasladado|TasadeTraslado|Importe" entry per element, with the rate
                    ' kept as written.
                    Impuesto = aCFDI(10)
                    For Each node In nomNode
                        If Impuesto <> "" Then Impuesto = Impuesto & "||"
                        For Ind As Integer = 1 To 3
                            sAttrName = Choose(Ind, "ImpLocTrasladado", "TasadeTraslado", "Importe")
                            sAttr = node.Attributes.GetNamedItem(sAttrName).Value
                            Impuesto = Impuesto & sAttr
                            If Ind <> 3 Then Impuesto = Impuesto & "|"
                        Next Ind
                    Next
                    aCFDI(10) = Impuesto
                End If
                sNodeName = "RetencionesLocales"
                sMsg = "Error al verificar el archivo XML del documento CFDI, cargando datos del nodo " & sNodeName
                sAttr = "implocal:ImpuestosLocales/implocal:RetencionesLocales"
                nomNode = dataDoc.GetElementsByTagName("//" & sAttr)
                If nomNode Is Nothing OrElse nomNode.Count = 0 Then nomNode = dataDoc.GetElementsByTagName("implocal:RetencionesLocales")
                If Not nomNode Is Nothing AndAlso nomNode.Count > 0 Then
                    ' Local withholdings are appended to slot 11 in the same "name|amount" form as
                    ' the federal ones.
                    Impuesto = aCFDI(11)
                    For Each node In nomNode
                        If Impuesto <> "" Then Impuesto = Impuesto & "||"
                        For Ind As Integer = 1 To 2
                            sAttrName = Choose(Ind, "ImpLocRetenido", "Importe")
                            sAttr = node.Attributes.GetNamedItem(sAttrName).Value
                            Impuesto = Impuesto & sAttr
                            If Ind = 1 Then Impuesto = Impuesto & "|"
                        Next Ind
                    Next
                    aCFDI(11) = Impuesto
                End If
            End If
        End If
        dataDoc = Nothing
        ' False here means the slots were filled without error.
        Return False
ErrPro:
        If Err.Number Then
            sMsg = sMsg & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
            ' This case applies when the error text mentions META and the file contains exactly
            ' the form tag built in sForm. The file is then taken to be an HTML page, and True is
            ' returned silently with no message box.
            If InStr(sMsg, "META", vbTextCompare) > 0 Then
                Dim sHtml As String = My.Computer.FileSystem.ReadAllText(sArchivoXML)
                Dim sForm As String = "<form method=" & Chr(34) & "POST" & Chr(34) & " enctype=" & Chr(34) & "application/x-www-form-urlencoded" & Chr(34) & " action=" & Chr(34) & "/nidp/wsfed/ep?id=SATUPCFDiCon&sid=0&option=credential&sid=0" & Chr(34) & ">"
                If InStr(sHtml, sForm, vbTextCompare) > 0 Then Return True
            End If
        End If
        ' Every other error shows the context message and returns False, which leaves the array
        ' partly filled up to the failing step.
        MsgBox(sMsg, vbCritical, "Cargar datos desde archivos CFDIs")
        Return False
        Resume
Salir:
        Return True
    End Function


    ''' <summary>
    ''' Returns the attribute's value by its exact name, then by the fully lowercased name, and
    ''' otherwise "". For example, "TasaOCuota" is tried again as "tasaocuota".
    ''' </summary>
    Private Function xml_Atributo_Valor(xmlAtributo As XmlAttributeCollection, sCampo As String) As String
        Dim xmlAttr As XmlAttribute = xmlAtributo.GetNamedItem(sCampo)
        If xmlAttr Is Nothing Then
            xmlAttr = xmlAtributo.GetNamedItem(sCampo.ToLower())
            If xmlAttr Is Nothing Then Return ""
        End If
        Return xmlAttr.Value
    End Function
End Module

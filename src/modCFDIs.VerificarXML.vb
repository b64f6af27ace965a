' Reads CFDI XML files and keeps the CFDIs and EM_Config tables, and the policy links in cnnEMA,
' consistent with them. The payment reader first screens the file with the HTML check. It then
' loads the XML and binds the cfdi prefix to one schema version, chosen by AP_Ejercicio, retrying
' with the other. It fills two string arrays whose defaults stay in place whenever it stops early.
' The database routines fill a DataSet with AddWithKey, edit rows, and write them back through an
' OleDbCommandBuilder created before Update, while a policy-type state code computed identically
' in two routines is stored in CFDIs.Estado. The Boolean functions signal trouble with True: a
' failure after a message, a file to skip, or a record not found.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Xml

Partial Module modCFDIs
    '8mar2023
    Public Function pfrCFDI_DatosXML_DatosPagos(sArchivoXML As String, ByRef aCFDI_Pago As String(), ByRef aCFDIsPagados As String()) As Boolean
        ' Reads the first payment of a payment-type CFDI into aCFDI_Pago as amount, currency and
        ' exchange rate, and every related document into aCFDIsPagados in groups of five slots.
        ' Returns False on success and on every early exit, leaving the defaults set below;
        ' returns True only after the error handler has shown a message.
        Dim nodeDatos As Xml.XmlNode, iCont As Integer, nodeDoc As Xml.XmlDocument
        Dim iCont2 As Integer, sCad As String, sNS As String, aDatosConcepto As String()
        Dim listNodoReceptor As XmlNodeList
        Dim sVersion As String, sCampo As String, xRootNamespace As XmlNamespaceManager
        Dim listNodoImpuestos As XmlNodeList, dResta As Double, sNodo As String
        Dim aDatosRetencion As String(), aDatosTraslado As String()
        ' Any runtime error jumps to NoMsg, where sCad, updated before each step, tells which step
        ' failed.
        On Error GoTo NoMsg
        ' Defaults are amount "0", currency "XXX" and exchange rate "1"; callers see them when the
        ' file is not a payment or has no Pago node.
        ReDim aCFDI_Pago(2)
        aCFDI_Pago(0) = "0"
        aCFDI_Pago(1) = "XXX"
        aCFDI_Pago(2) = "1"
        ' One group of five per related document: slot 0 stays "0", then IdDocumento (default
        ' "-"), amount paid (default "0"), MonedaDR (default "XXX") and TipoCambioP (default "1").
        ' The first group is prefilled here; later groups are added in the loop.
        ReDim aCFDIsPagados(4)
        aCFDIsPagados(0) = "0"
        aCFDIsPagados(1) = "-"
        aCFDIsPagados(2) = "0"
        aCFDIsPagados(3) = "XXX"
        aCFDIsPagados(4) = "1"
        ' Empty files and HTML pages are rejected without deleting them, and the function returns
        ' False with the defaults.
        If pfrCFDI_ArchivoXML_Verif(sArchivoXML, False) Then Exit Function
        iCont = 0
        sCad = "Error al verificar el archivo XML del documento, Abrir archivo XML"
        nodeDoc = New Xml.XmlDocument
        nodeDoc.Load(sArchivoXML)
        sCad = "Error al verificar el archivo XML del documento, verificando nodos CFDI"
        xRootNamespace = New XmlNamespaceManager(nodeDoc.NameTable)
        ' The cfdi prefix is bound to the version 4 namespace for exercises from 2022 on and to
        ' version 3 before that; the fallback below swaps them when no Comprobante node is found.
        If AP_Ejercicio >= 2022 Then
            xRootNamespace.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
        Else
            xRootNamespace.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
        End If
        xRootNamespace.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
        xRootNamespace.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
        xRootNamespace.AddNamespace("pago10", "http://www.sat.gob.mx/Pagos")
        xRootNamespace.AddNamespace("pago20", "http://www.sat.gob.mx/Pagos20")
        nodeDatos = nodeDoc.SelectSingleNode("//cfdi:Comprobante", xRootNamespace)
        ' First the descendant search, then a path relative to the document node; only when both
        ' fail is the cfdi prefix rebound to the other version and both searches repeated. Not
        ' found either way means a False return with defaults.
        If nodeDatos Is Nothing Then
            nodeDatos = nodeDoc.SelectSingleNode("cfdi:Comprobante", xRootNamespace)
            If nodeDatos Is Nothing Then
                If AP_Ejercicio >= 2022 Then
                    xRootNamespace.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
                Else
                    xRootNamespace.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
                End If
                xRootNamespace.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
                xRootNamespace.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
                xRootNamespace.AddNamespace("pago10", "http://www.sat.gob.mx/Pagos")
                nodeDatos = nodeDoc.SelectSingleNode("//cfdi:Comprobante", xRootNamespace)
                If nodeDatos Is Nothing Then
                    nodeDatos = nodeDoc.SelectSingleNode("cfdi:Comprobante", xRootNamespace)
                    If nodeDatos Is Nothing Then Exit Function
                End If
            End If
        End If
        sNodo = "Comprobante"
        sCad = "Error al verificar el archivo XML del documento CFDI, cargando datos del nodo " & sNodo
        sCampo = "cfdi:" & sNodo
        sVersion = "3.2"
        ' The Comprobante node is looked up again by its qualified tag name, which depends on the
        ' file using the cfdi prefix; an empty node list yields Nothing, so the XPath search is
        ' the fallback.
        listNodoReceptor = nodeDoc.GetElementsByTagName(sCampo)
        nodeDatos = listNodoReceptor(0)
        If nodeDatos Is Nothing Then nodeDatos = nodeDoc.SelectSingleNode("//" & sCampo, xRootNamespace)
        ' With no Version attribute the version stays 3.2, which selects the lowercase attribute
        ' name; 3.3 and later use the capitalized one.
        If nodeDatos.Attributes("Version") IsNot Nothing Then sVersion = nodeDatos.Attributes("Version").Value
        If CDbl(sVersion) >= 3.3 Then
            sCampo = "TipoDeComprobante"
        Else
            sCampo = "tipoDeComprobante"
        End If
        ' A missing type attribute makes Value fail on Nothing and sends control to the handler.
        ' Any type other than P returns False with the defaults.
        sCad = nodeDatos.Attributes(sCampo).Value()
        If sCad <> "P" Then Exit Function
        'Leer datos del Pago del documento CFDI
        sCad = "Error al verificar el archivo XML del documento CFDI, verificando nodo Pago CFDI"
        ' Pagos 1.0 is tried by three lookups before Pagos 2.0; SelectSingleNode returns the first
        ' match, so only the first Pago of a file with several fills aCFDI_Pago.
        nodeDatos = nodeDoc.SelectSingleNode("//pago10:Pago", xRootNamespace)
        If nodeDatos Is Nothing Then nodeDatos = nodeDoc.SelectSingleNode("cfdi:Comprobante/pago10:Pagos/cfdi:Complemento/pago10:Pago", xRootNamespace)
        If nodeDatos Is Nothing Then
            listNodoReceptor = nodeDoc.GetElementsByTagName("pago10:Pago")
            nodeDatos = listNodoReceptor(0)
        End If
        If nodeDatos Is Nothing Then nodeDatos = nodeDoc.SelectSingleNode("//pago20:Pago", xRootNamespace)
        If nodeDatos Is Nothing Then Exit Function
        ' Monto and MonedaP are required: if either is missing, Value on Nothing raises an error
        ' that reaches the handler.
        aCFDI_Pago(0) = nodeDatos.Attributes("Monto").Value
        aCFDI_Pago(1) = nodeDatos.Attributes("MonedaP").Value
        If nodeDatos.Attributes("TipoCambioP") Is Nothing Then
            aCFDI_Pago(2) = "1"
        Else
            aCFDI_Pago(2) = nodeDatos.Attributes("TipoCambioP").Value
        End If
        'Obtener los impuestos locales de retención y traslado
        sCad = "Error al verificar el archivo XML del documento CFDI, verificando nodo ImpuestosLocales"
        sCampo = "//cfdi:Comprobante/cfdi:Complemento/pago10:Pagos/pago10:Pago/pago10:DoctoRelacionado"
        listNodoImpuestos = nodeDoc.GetElementsByTagName("//" & sCampo)
        ' This matches the literal prefix "pago10". A file that binds the Pagos 1.0 namespace to
        ' another prefix yields no related documents and keeps the defaults. Pagos 2.0 documents
        ' are found by their namespace.
        If listNodoImpuestos Is Nothing OrElse listNodoImpuestos.Count = 0 Then listNodoImpuestos = nodeDoc.GetElementsByTagName("pago10:DoctoRelacionado")
        ' Pagos 2.0 related documents are read only when no Pagos 1.0 ones were found, so a file
        ' is never read under both versions. The search spans the whole document, so related
        ' documents of every Pago node are collected, not only the first one's.
        If listNodoImpuestos.Count = 0 Then listNodoImpuestos = nodeDoc.SelectNodes("//pago20:DoctoRelacionado", xRootNamespace)
        'Obtener datos del CFDI del documento XML
        'Pagos10:Pago:DoctoRelacionado
        '<pago10:DoctoRelacionado 
        '   IdDocumento="4C2E4B5C-517E-446F-B98D-B031B0F6852A" Serie="A" Folio="38" MonedaDR="MXN" 
        '   NumParcialidad="1" ImpSaldoAnt="9280.00" ImpPagado="9280.00" ImpSaldoInsoluto="0" />
        sCad = "Error al verificar el archivo XML del documento CFDI, cargando datos del nodo Pagos 1.0 documentos relacionados"
        ' iCont counts groups already filled; group n occupies indices n*5 to n*5+4.
        If listNodoImpuestos IsNot Nothing AndAlso listNodoImpuestos.Count > 0 Then
            For Each nodeConcepto As XmlNode In listNodoImpuestos
                nodeDatos = nodeConcepto
                ' ReDim Preserve grows the array by one group and writes the same defaults as at
                ' the top. Example: the third related document has iCont 2, so the array grows to
                ' 15 slots and it fills indices 10 to 14.
                If iCont > 0 Then
                    'Redimensionar el array de datos
                    ReDim Preserve aCFDIsPagados(0 To ((iCont + 1) * 5) - 1)
                    aCFDIsPagados(iCont * 5 + 0) = "0"
                    aCFDIsPagados(iCont * 5 + 1) = "-"
                    aCFDIsPagados(iCont * 5 + 2) = "0"
                    'MonedaDR="MXN" 
                    'NumParcialidad="1" 
                    'ImpSaldoAnt="9280.00" 
                    'ImpPagado="9280.00" 
                    'ImpSaldoInsoluto="0.00"
                    aCFDIsPagados(iCont * 5 + 3) = "XXX"
                    aCFDIsPagados(iCont * 5 + 4) = "1"
                End If
                ' Choose maps iCont2 to the attribute for slots 1 to 4 of the group; slot 0 is
                ' never written here, and a missing attribute keeps its default, except the amount
                ' paid.
                For iCont2 = 1 To 4
                    sCampo = Choose(iCont2, "IdDocumento", "ImpPagado", "MonedaDR", "TipoCambioP")
                    If nodeDatos.Attributes(sCampo) IsNot Nothing Then
                        aCFDIsPagados(iCont * 5 + iCont2) = nodeDatos.Attributes.GetNamedItem(sCampo).Value
                    Else
                        ' Without ImpPagado the amount paid is derived as ImpSaldoAnt minus
                        ' ImpSaldoInsoluto, each taken as 0 when absent: 9280.00 and 0.00 give
                        ' 9280, 1000 and 400 give 600, and without ImpSaldoAnt the result is 0
                        ' whatever ImpSaldoInsoluto holds. The strings convert to Double
                        ' implicitly and the result is stored back as a string.
                        If sCampo = "ImpPagado" Then
                            dResta = 0.0
                            'ImpSaldoAnt="9280.00"
                            sCampo = "ImpSaldoAnt"
                            If nodeDatos.Attributes(sCampo) IsNot Nothing Then
                                dResta = nodeDatos.Attributes.GetNamedItem(sCampo).Value
                                'ImpSaldoInsoluto="0.00"
                                sCampo = "ImpSaldoInsoluto"
                                If nodeDatos.Attributes(sCampo) IsNot Nothing Then
                                    dResta -= nodeDatos.Attributes.GetNamedItem(sCampo).Value
                                End If
                            End If
                            aCFDIsPagados(iCont * 5 + iCont2) = dResta
                        End If
                    End If
                Next
                iCont += 1
            Next
        End If
        '8mar2023
        '<pago10:Pago FechaPago="2022-04-07T12:00:00" FormaDePagoP="03" MonedaP="MXN" Monto="1016.00" NumOperacion="4915">
        sCad = "Error al verificar el archivo XML del documento CFDI, verificando nodo CFDI"
        ' The digital stamp node is searched like the others; when found, its UUID attribute must
        ' exist or the handler reports the error and the function returns True.
        nodeDatos = nodeDoc.SelectSingleNode("//tfd:TimbreFiscalDigital", xRootNamespace)
        If nodeDatos Is Nothing Then nodeDatos = nodeDoc.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/tfd:TimbreFiscalDigital", xRootNamespace)
        If nodeDatos Is Nothing Then
            listNodoReceptor = nodeDoc.GetElementsByTagName("tfd:TimbreFiscalDigital")
            nodeDatos = listNodoReceptor(0)
        End If
        sNodo = "CFDI"
        sCad = "Error al verificar el archivo XML del documento CFDI, cargando datos del nodo " & sNodo
        If nodeDatos IsNot Nothing Then
            sCampo = nodeDatos.Attributes("UUID").Value
        End If
        nodeDoc = Nothing
        Exit Function
' The handler adds the error number and description to the step message held in sCad.
NoMsg:
        If Err.Number Then
            sCad = sCad & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
            ' When the message mentions META and the file content holds a specific HTML form tag,
            ' the function returns False with no message, as it does for the HTML pages screened
            ' at the start.
            If InStr(sCad, "META", CompareMethod.Text) > 0 Then
                Dim sTexto As String, sCadC As String
                sTexto = My.Computer.FileSystem.ReadAllText(sArchivoXML)
                sCadC = "<form method=""POST"" enctype=""application/x-www-form-urlencoded"" action=""/nidp/wsfed/ep?id=SATUPCFDiCon&sid=0&option=credential&sid=0"">"
                If InStr(sTexto, sCadC, CompareMethod.Text) > 0 Then Exit Function
            End If
        End If
        ' Every other error shows the step message and returns True.
        MsgBox(sCad, MsgBoxStyle.Critical, "Cargar datos desde archivos CFDIs")
        pfrCFDI_DatosXML_DatosPagos = True
        Exit Function
        Resume
    End Function
    'Fecha: 23Jul2019
    Public Function pfrCFDI_ArchivoXML_Verif(sArchivo As String, boBorrarXML As Boolean) As Boolean
        ' Returns True when the file is empty or whitespace or looks like an HTML page rather than
        ' a CFDI, deleting it first when boBorrarXML is set; otherwise returns False.
        Dim sArchivoXML As String, iCont As Integer, sCad As String
        ' Errors are ignored, so a failed delete still lets the function return True.
        On Error Resume Next
        sArchivoXML = My.Computer.FileSystem.ReadAllText(sArchivo)
        If sArchivoXML.Trim = "" Then
            If boBorrarXML Then File.Delete(sArchivo)
            Return True
        End If
        ' Four HTML markers are searched case-insensitively in the whole text: three document
        ' openings and a META expiry tag.
        For iCont = 0 To 3
            sCad = Choose(iCont + 1, "<html xmlns=""http://www.w3.org/1999/xhtml"">",
                  "<html xmlns=""http://www.w3.org/1999/xhtml"" xml:lang=""en"">",
                  "<!DOCTYPE HTML Public ""-//W3C//Dtd HTML 4.0 transitional//en"">",
                  "<META HTTP-EQUIV=""expires"" CONTENT=""0"">")
            If InStr(sArchivoXML, sCad, CompareMethod.Text) > 0 Then
                ' The DOCTYPE marker alone is not enough; the text must also contain the phrase
                ' below, otherwise the loop moves on to the next marker.
                If iCont = 2 Then
                    sCad = "se esta cerrando"
                    If InStr(sArchivoXML, sCad, CompareMethod.Text) > 0 Then
                        If boBorrarXML Then File.Delete(sArchivo)
                        Return True
                    End If
                Else
                    If boBorrarXML Then File.Delete(sArchivo)
                    Return True
                End If
            End If
        Next
    End Function
    'Fecha: 24Oct2019
    Public Function pfrCFDI_DatosXML2(sArchivoXML As String, ByRef aDatos_CFDI As String(,), iCFDI As Integer) As Boolean
        ' Reads one CFDI through pfrCFDI_DatosXML into a 15-element buffer and copies it into
        ' column iCFDI of aDatos_CFDI, whose first dimension must hold indices 0 to 14. When
        ' pfrCFDI_DatosXML returns True the column is left untouched and True is passed on.
        Dim aCFDI As String()
        ReDim aCFDI(14)
        pfrCFDI_DatosXML2 = pfrCFDI_DatosXML(sArchivoXML, aCFDI)
        If pfrCFDI_DatosXML2 Then Exit Function
        For iCont As Integer = 0 To 14
            aDatos_CFDI(iCont, iCFDI) = aCFDI(iCont)
        Next
    End Function
    'Fecha: 24Oct2019
    Public Function pfrCFDI_VerifDatosXML() As Boolean
        ' Completes CFDIs rows with a Null in any of six columns: for each it derives the policy
        ' state code from cnnEMA and, when the row has a UUID and an Emisor, fills the columns
        ' from the row's XML. Returns False on success; on an exception it shows a message and
        ' returns True, keeping rows already written.
        Dim sCad As String, aDatos_CFDI As String()
        Dim oSQL As StringBuilder, oDataAdapter As OleDbDataAdapter, oDataTable As DataSet
        Dim oDataRow As DataRow, sUUID_CFDI As String, iEstado As Integer
        Dim oDataAdapter2 As OleDbDataAdapter, oDataTable2 As DataSet
        sCad = "Error al verificar los Movimientos de los CFDI asignados a la Póliza"
        Try
            oSQL = New StringBuilder
            oSQL.Append("SELECT * FROM CFDIs WHERE (Emisor Is Null Or Receptor Is Null Or Trasladados Is Null Or Retenciones Is Null Or Cancelado Is Null Or Estado Is Null)")
            oDataAdapter = New OleDbDataAdapter(oSQL.ToString, cnnCFDIs)
            ' AddWithKey loads the primary key, which the command builder needs to generate the
            ' UPDATE run at the end of each row.
            oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            oDataTable = New DataSet
            oDataAdapter.Fill(oDataTable, "CFDIs")
            oSQL.Clear()
            For Each oDataRow In oDataTable.Tables("CFDIs").Rows
                iEstado = 0
                ' Without the cnnEMA connection the state code stays 0.
                If cnnEMA IsNot Nothing Then
                    'Buscar en el catálogo de pólizas los tipos de pólizas asignadas
                    'Buscar los datos de las pólizas de los movimientos del CFDI
                    oSQL.Append("SELECT Poliza_CFDI.UUID_CFDI, Count(Poliza.IdPoliza) As CantIdPoliza, Poliza.TipoPoliza")
                    oSQL.Append(" FROM Poliza_CFDI INNER JOIN Poliza On Poliza_CFDI.IdPoliza = Poliza.IdPoliza")
                    ' The date filter leaves out policies not registered after the sentinel date;
                    ' GROUP BY yields one row per policy type, so each type is seen at most once
                    ' per UUID.
                    oSQL.Append(" WHERE (Poliza_CFDI.UUID_CFDI = ? AND Poliza.FechaRegistro > #1/1/1900#)")
                    oSQL.Append(" GROUP BY Poliza_CFDI.UUID_CFDI, Poliza.TipoPoliza")
                    oDataAdapter2 = New OleDbDataAdapter(oSQL.ToString, cnnEMA)
                    oDataAdapter2.SelectCommand.Parameters.AddWithValue("@UUID_CFDI", oDataRow.Item("UUID_CFDI").ToString())
                    oDataAdapter2.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    oDataTable2 = New DataSet
                    oDataAdapter2.Fill(oDataTable2, "Poliza_CFDI")
                    oSQL.Clear()
                    ' The code records which policy types reference the CFDI: 1, 2, 3 for only
                    ' DIA, EGR or ING; 12 DIA and EGR; 13 DIA and ING; 14 EGR and ING; 15 all
                    ' three. Each case moves to the code that adds its type, whatever the row
                    ' order: EGR then ING gives 0, 2, 14, and a later DIA gives 15. Other
                    ' TipoPoliza values change nothing.
                    For Each oDataRow2 As DataRow In oDataTable2.Tables("Poliza_CFDI").Rows
                        Select Case oDataRow2.Item("TipoPoliza")
                            Case "DIA"
                                If iEstado = 0 Then iEstado = 1 : Exit Select
                                If iEstado = 2 Or iEstado = 3 Then iEstado += 10 : Exit Select
                                If iEstado = 14 Then iEstado = 15
                            Case "EGR"
                                If iEstado = 0 Then iEstado = 2 : Exit Select
                                If iEstado = 1 Then iEstado = 12 : Exit Select
                                If iEstado = 3 Then iEstado = 14 : Exit Select
                                If iEstado = 13 Then iEstado = 15
                            Case "ING"
                                If iEstado = 0 Then iEstado = 3 : Exit Select
                                If iEstado = 1 Then iEstado = 13 : Exit Select
                                If iEstado = 2 Then iEstado = 14 : Exit Select
                                If iEstado = 12 Then iEstado = 15
                        End Select
                    Next
                    oDataTable2.Dispose()
                    oDataAdapter2.Dispose()
                    oDataTable2 = Nothing
                    oDataAdapter2 = Nothing
                End If
                ' aDatos_CFDI is reset per row; indices 3, 5, 10 and 11 supply Emisor, Receptor,
                ' Trasladados and Retenciones.
                ReDim aDatos_CFDI(14)
                ' Rows with a Null UUID or Null Emisor are skipped and keep their Nulls, Estado
                ' included.
                If Not IsDBNull(oDataRow.Item("UUID_CFDI")) Then
                    If Not IsDBNull(oDataRow.Item("Emisor")) Then
                        pfrCFDI_DatosXML2(CStr(oDataRow.Item("XML")), aDatos_CFDI, CStr(oDataRow.Item("UUID_CFDI")), "", "")
                        oDataRow.BeginEdit()
                        Dim oDataComm As New OleDbCommandBuilder(oDataAdapter)
                        oDataRow.BeginEdit()
                        oDataRow.Item("Emisor") = aDatos_CFDI(3)
                        oDataRow.Item("Receptor") = aDatos_CFDI(5)
                        oDataRow.Item("Trasladados") = aDatos_CFDI(10)
                        oDataRow.Item("Retenciones") = aDatos_CFDI(11)
                        ' Cancelado is always reset to 0 and Estado takes the code computed above.
                        oDataRow.Item("Cancelado") = 0
                        oDataRow.Item("Estado") = iEstado
                        oDataRow.EndEdit()
                        ' Each edited row is written at once and accepted, so the next Update
                        ' sends only that row's change.
                        oDataAdapter.Update(oDataTable, "CFDIs")
                        oDataTable.AcceptChanges()
                    End If
                End If
            Next
            oDataAdapter.Dispose()
            oDataTable.Dispose()
            Return False
        Catch ex As Exception
            sCad &= vbCrLf & ex.Message
            MsgBox(sCad, MsgBoxStyle.Critical, "CFDIs")
            pfrCFDI_VerifDatosXML = True
        End Try
    End Function
    'Fecha: 7Jul2020
    Public Function pfrCFDI_Cargar_DatosXML(sUUID As String, ByRef sTipo_CFDI As String, ByRef sRFC_Emisior As String, ByRef fCertificacion As Date, ByRef sXML As String) As Boolean
        ' Loads one CFDIs row by UUID into the ByRef outputs, which start as empty strings and the
        ' sentinel date so a miss leaves known values. Returns True when no row matched, when the
        ' row's Tipo_CFDI is empty, or after an exception message; False when a type was loaded.
        Dim sCad As String, oSQL As StringBuilder, oDataAdapter As OleDbDataAdapter
        Dim oDataTable As DataSet, oDataRow As DataRow
        sCad = "Error al verificar los Movimientos de los CFDI asignados a la Póliza"
        sTipo_CFDI = ""
        sXML = ""
        sRFC_Emisior = ""
        fCertificacion = #1/1/1900#
        Try
            oSQL = New StringBuilder
            oSQL.Append("SELECT * FROM CFDIs")
            ' Only rows certified after the sentinel date count; with several matches the first is
            ' used. A Nothing UUID is sent as an empty string.
            oSQL.Append(" WHERE (CFDIs.UUID_CFDI = ? AND CFDIs.FechaCertificacion > #1/1/1900#)")
            oDataAdapter = New OleDbDataAdapter(oSQL.ToString, cnnCFDIs)
            oDataAdapter.SelectCommand.Parameters.AddWithValue("@UUID_CFDI", If(sUUID, ""))
            oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            oDataTable = New DataSet
            oDataAdapter.Fill(oDataTable, "CFDIs")
            oSQL.Clear()
            If oDataTable.Tables("CFDIs").Rows.Count > 0 Then
                oDataRow = oDataTable.Tables("CFDIs").Rows(0)
                ' A Null in any of these four columns fails the conversion, and the handler
                ' returns True with the outputs assigned so far.
                sTipo_CFDI = oDataRow.Item("Tipo_CFDI")
                sXML = oDataRow.Item("XML")
                sRFC_Emisior = oDataRow.Item("RFC_Emisor")
                fCertificacion = oDataRow.Item("FechaCertificacion")
            End If
            oDataAdapter.Dispose()
            oDataTable.Dispose()
            Return (sTipo_CFDI = "")
        Catch ex As Exception
            sCad &= vbCrLf & ex.Message
            MsgBox(sCad, MsgBoxStyle.Critical, "CFDIs")
            pfrCFDI_Cargar_DatosXML = True
        End Try
    End Function
    'Fecha: 18Mar2021
    Public Function pfrCFDI_VerifDatosXML_DatosPoliza(sUUIDs As String) As Boolean
        ' Recomputes CFDIs.Estado for a comma-separated list of UUIDs or, with no list, runs
        ' housekeeping on Poliza_CFDI. Returns False on success and True after an exception
        ' message.
        Dim sCad As String, oSQL As StringBuilder, oDataAdapter As OleDbDataAdapter, oDataTable As DataSet
        Dim oDataAdapter2 As OleDbDataAdapter, oDataTable2 As DataSet, oDataRow As DataRow, iEstado As Integer
        sCad = "Error al verificar los Movimientos de los CFDI asignados a la Póliza"
        Try
            oSQL = New StringBuilder
            ' Housekeeping first deletes links already marked with IdPoliza 0, then marks 0 the
            ' links whose policy no longer exists, so a link orphaned now survives until the next
            ' call without UUIDs.
            If String.IsNullOrEmpty(sUUIDs) Then
                oSQL.Append("DELETE * FROM Poliza_CFDI WHERE (IdPoliza = 0)")
                Dim oComm = New OleDbCommand(oSQL.ToString, cnnEMA)
                oComm.ExecuteNonQuery()
                oSQL.Clear()
                oSQL.Append("UPDATE Poliza_CFDI LEFT JOIN Poliza ON Poliza_CFDI.IdPoliza = Poliza.IdPoliza SET Poliza_CFDI.IdPoliza = 0 WHERE (Poliza.IdPoliza Is Null)")
                oComm = New OleDbCommand(oSQL.ToString, cnnEMA)
                oComm.ExecuteNonQuery()
                Exit Function
            End If
            ' One positional placeholder is emitted per UUID and parameters are added in that same
            ' order, since OLE DB binds ? markers by position, not name. Three UUIDs give IN(?, ?,
            ' ?) and parameters 0 to 2.
            Dim aUUIDs As String() = pfrCFDI_ListaUUIDs(sUUIDs)
            Dim aMarcas(aUUIDs.Length - 1) As String
            For iMarca As Integer = 0 To aUUIDs.Length - 1
                aMarcas(iMarca) = "?"
            Next
            oSQL.AppendFormat("SELECT IdXML, UUID_CFDI, Estado FROM CFDIs WHERE (UUID_CFDI In({0}))", String.Join(", ", aMarcas))
            oDataAdapter = New OleDbDataAdapter(oSQL.ToString, cnnCFDIs)
            For iMarca As Integer = 0 To aUUIDs.Length - 1
                oDataAdapter.SelectCommand.Parameters.AddWithValue("@UUID_CFDI" & iMarca, aUUIDs(iMarca))
            Next
            oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            oDataTable = New DataSet
            oDataAdapter.Fill(oDataTable, "CFDIs")
            oSQL.Clear()
            For Each oDataRow In oDataTable.Tables("CFDIs").Rows
                ' The status text on the main menu form shows progress per UUID.
                frmAP_Menu.ts2.Text = "Verificando datos del UUID " & oDataRow.Item("UUID_CFDI")
                iEstado = 0
                ' The state code is derived exactly as in pfrCFDI_VerifDatosXML, and stays 0 when
                ' no policy is found or cnnEMA is missing.
                If cnnEMA IsNot Nothing Then
                    'Buscar en el catálogo de pólizas los tipos de pólizas asignadas
                    'Buscar los datos de las pólizas de los movimientos del CFDI
                    oSQL.Append("SELECT Poliza_CFDI.UUID_CFDI, Count(Poliza.IdPoliza) AS CantIdPoliza, Poliza.TipoPoliza")
                    oSQL.Append(" FROM Poliza_CFDI INNER JOIN Poliza ON Poliza_CFDI.IdPoliza = Poliza.IdPoliza")
                    oSQL.Append(" WHERE (Poliza_CFDI.UUID_CFDI = ? AND Poliza.FechaRegistro > #1/1/1900#)")
                    oSQL.Append(" GROUP BY Poliza_CFDI.UUID_CFDI, Poliza.TipoPoliza")
                    oDataAdapter2 = New OleDbDataAdapter(oSQL.ToString, cnnEMA)
                    oDataAdapter2.SelectCommand.Parameters.AddWithValue("@UUID_CFDI", oDataRow.Item("UUID_CFDI").ToString())
                    oDataAdapter2.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    oDataTable2 = New DataSet
                    oDataAdapter2.Fill(oDataTable2, "Poliza_CFDI")
                    oSQL.Clear()
                    For Each oDataRow2 As DataRow In oDataTable2.Tables("Poliza_CFDI").Rows
                        Select Case oDataRow2.Item("TipoPoliza")
                            Case "DIA"
                                If iEstado = 0 Then iEstado = 1 : Exit Select
                                If iEstado = 2 Or iEstado = 3 Then iEstado += 10 : Exit Select
                                If iEstado = 14 Then iEstado = 15
                            Case "EGR"
                                If iEstado = 0 Then iEstado = 2 : Exit Select
                                If iEstado = 1 Then iEstado = 12 : Exit Select
                                If iEstado = 3 Then iEstado = 14 : Exit Select
                                If iEstado = 13 Then iEstado = 15
                            Case "ING"
                                If iEstado = 0 Then iEstado = 3 : Exit Select
                                If iEstado = 1 Then iEstado = 13 : Exit Select
                                If iEstado = 2 Then iEstado = 14 : Exit Select
                                If iEstado = 12 Then iEstado = 15
                        End Select
                    Next
                    oDataTable2.Dispose()
                    oDataAdapter2.Dispose()
                    oDataTable2 = Nothing
                    oDataAdapter2 = Nothing
                End If
                ' The row is written only when Estado is Null or differs, so unchanged CFDIs cause
                ' no update; OrElse keeps the comparison from running on Null.
                If IsDBNull(oDataRow.Item("Estado")) OrElse oDataRow.Item("Estado") <> iEstado Then
                    oDataRow.BeginEdit()
                    Dim oDataComm As New OleDbCommandBuilder(oDataAdapter)
                    oDataRow.BeginEdit()
                    oDataRow.Item("Estado") = iEstado
                    oDataRow.EndEdit()
                    oDataAdapter.Update(oDataTable, "CFDIs")
                    oDataTable.AcceptChanges()
                End If
            Next
            oDataAdapter.Dispose()
            oDataTable.Dispose()
            Return False
        Catch ex As Exception
            sCad &= vbCrLf & ex.Message
            MsgBox(sCad, MsgBoxStyle.Critical, "CFDIs")
            pfrCFDI_VerifDatosXML_DatosPoliza = True
        End Try
    End Function
    ''' <summary>
    ''' Splits on every comma, trims each item and removes one pair of matching single or double
    ''' quotes, collapsing doubled inner quotes. 'A', "B" ,C gives A, B and C, and 'O''K' gives O'K.
    ''' Commas inside quotes still split, and items shorter than two characters stay as they are.
    ''' </summary>
    Private Function pfrCFDI_ListaUUIDs(sUUIDs As String) As String()
        Dim aUUIDs As String() = sUUIDs.Split(","c)
        For iCont As Integer = 0 To aUUIDs.Length - 1
            Dim sUUID As String = aUUIDs(iCont).Trim()
            If sUUID.Length >= 2 AndAlso sUUID.StartsWith("'") AndAlso sUUID.EndsWith("'") Then
                sUUID = sUUID.Substring(1, sUUID.Length - 2).Replace("''", "'")
            ElseIf sUUID.Length >= 2 AndAlso sUUID.StartsWith("""") AndAlso sUUID.EndsWith("""") Then
                sUUID = sUUID.Substring(1, sUUID.Length - 2).Replace("""""", """")
            End If
            aUUIDs(iCont) = sUUID
        Next
        Return aUUIDs
    End Function
    '21Abr2021
    Public Function pfrCFDI_EM_Config(sCampo As String) As String
        ' Returns EM_CValor of the first EM_Config row keyed by sCampo, or an empty string when
        ' none exists or on error, which also shows an information message. Nothing as sCampo is
        ' queried as an empty string.
        Dim sCad As String, oSQL As String, oDataAdapter As OleDbDataAdapter
        Dim oDataTable As DataSet, oDataRow As DataRow
        On Error GoTo CatchE
        sCad = "Error al verificar datos de la configuración de la empresa"
        oSQL = "SELECT * FROM EM_Config WHERE (EM_Config = ?)"
        oDataAdapter = New OleDbDataAdapter(oSQL, cnnCFDIs)
        oDataAdapter.SelectCommand.Parameters.AddWithValue("@EM_Config", If(sCampo, ""))
        oDataTable = New DataSet
        oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDataAdapter.Fill(oDataTable, "EM_Config")
        pfrCFDI_EM_Config = ""
        If oDataTable.Tables("EM_Config").Rows.Count > 0 Then
            oDataRow = oDataTable.Tables("EM_Config").Rows(0)
            ' A Null value fails the conversion to String, so the handler shows a message and
            ' returns an empty string.
            pfrCFDI_EM_Config = oDataRow.Item("EM_CValor")
            oDataRow = Nothing
        End If
        oDataAdapter.Dispose()
        oDataTable.Dispose()
        oDataAdapter = Nothing
        oDataTable = Nothing
        Exit Function
CatchE:
        sCad &= vbCrLf & Err.Description
        MsgBox(sCad, MsgBoxStyle.Information, "Datos de configuración de la empresa")
        pfrCFDI_EM_Config = ""
    End Function
    '21Abr2021
    Public Function pfrCFDI_EM_Config_Guardar(sCampo As String, sValor As String) As Boolean
        ' Saves one key-value pair: updates EM_CValor of the first row keyed by sCampo, or inserts
        ' a row when none exists. Returns False on success and True after showing the error.
        Dim sCad As String, oSQL As String, oDataAdapter As OleDbDataAdapter
        Dim oDataTable As DataSet, oDataRow As DataRow
        On Error GoTo CatchE
        sCad = "Error al verificar datos de la configuración de la empresa"
        oSQL = "SELECT * FROM EM_Config WHERE (EM_Config = ?)"
        oDataAdapter = New OleDbDataAdapter(oSQL, cnnCFDIs)
        oDataAdapter.SelectCommand.Parameters.AddWithValue("@EM_Config", If(sCampo, ""))
        oDataTable = New DataSet
        oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDataAdapter.Fill(oDataTable, "EM_Config")
        ' The command builder must exist before Update so it can generate the UPDATE and INSERT
        ' commands; AddWithKey supplies the key they rely on.
        Dim oComm As New OleDbCommandBuilder(oDataAdapter)
        If oDataTable.Tables("EM_Config").Rows.Count > 0 Then
            'Actualizar
            oDataRow = oDataTable.Tables("EM_Config").Rows(0)
            oDataRow.BeginEdit()
            oDataRow.Item("EM_CValor") = sValor
            oDataRow.EndEdit()
        Else
            'Insertar
            oDataRow = oDataTable.Tables("EM_Config").NewRow
            oDataRow.BeginEdit()
            oDataRow.Item("EM_Config") = sCampo
            oDataRow.Item("EM_CValor") = sValor
            oDataRow.EndEdit()
            ' NewRow only creates a detached row; adding it puts it in Added state, so Update
            ' inserts it.
            oDataTable.Tables("EM_Config").Rows.Add(oDataRow)
        End If
        oDataAdapter.Update(oDataTable, "EM_Config")
        oDataTable.AcceptChanges()
        oDataRow = Nothing
        oDataAdapter.Dispose()
        oDataTable.Dispose()
        oDataAdapter = Nothing
        oDataTable = Nothing
        Exit Function
CatchE:
        sCad &= vbCrLf & Err.Description
        MsgBox(sCad, MsgBoxStyle.Information, "Datos de configuración de la empresa")
        pfrCFDI_EM_Config_Guardar = True
        Exit Function
        Resume
    End Function

End Module

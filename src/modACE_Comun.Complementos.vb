' Rebuilds the complement section of a stamped CFDI XML file so it holds only the payroll,
' public-notary and local-tax complements plus the digital stamp. It also provides text helpers
' that detect or repair mis-decoded UTF-8 text and one that removes duplicate strings from an
' array. pfCFD_VerifComplemento copies the file into a backup folder and reads the wanted nodes
' from the original. It then replaces the Complemento element in the copy, moves the original
' aside and saves the edited copy under the original path. The string helpers share no state with
' each other or with the XML routine.
Option Strict Off
Option Explicit On

Imports ACEcalCore.Syntaxis
Imports ACEcalCore.Matematicas
Imports ACEcalCore.Conversiones
Imports System.IO
Imports System.Net.Http
Imports System.Text

Partial Module modACE_Comun

#Region "COMPLEMENTOS CFDI 4.0"

    ''' <summary>
    ''' Permite modificar el archivo XML para insertar un complemento a la factura electrónica
    ''' </summary>
    Private Function pfCFD_VerifComplemento(ByVal sArchivoXML As String, ByRef sError As String) As Boolean
        ' Returns False only after the file has been rewritten. Every other exit, including the
        ' ErrLoad handler, returns True and leaves a step-specific message in sError.
        Dim cDirectorio As String,
            cArchivo As String
        Dim oXMLRespaldo As New Xml.XmlDocument
        Dim oXMLOriginal As New Xml.XmlDocument
        Dim oNS_Original As Xml.XmlNamespaceManager
        ' dVersion records which cfdi namespace (cfd/4 or cfd/3) matched the document. It later
        ' selects the namespace of the rebuilt Complemento element.
        Dim dVersion As Double = 4.0

        'Declaracion de los nodos de complemento
        Dim oNomina As Xml.XmlNode,
            oPublicos As Xml.XmlNode,
            oLocales As Xml.XmlNode,
            oXMLCFD_TFD As Xml.XmlNode
        'Declaracion del comprobante
        Dim oNS_Respaldo As Xml.XmlNamespaceManager
        Dim oXMLComprobante As Xml.XmlNode
        Dim oCFD_Complemento As Xml.XmlElement
        Dim sNameSpace As String
        Dim oImportacion As Xml.XmlNode, iSec As Integer

        ' Any runtime error jumps to ErrLoad, which keeps whatever stage message sError held at
        ' that moment.
        On Error GoTo ErrLoad
        sError = "Error al verificar el archivo XML del documento"
        If System.IO.File.Exists(sArchivoXML) = False Then
            sError = "No se puede localizar el archivo: " & sArchivoXML
            ' A missing input file is reported as a failure, not raised as an exception.
            Return True
        End If
        'Localizacio del directorio de trabajo
        cDirectorio = ""
        ' The backup folder comes from pfaUbic through cDirectorio, and the folder is created when
        ' absent. The file name is appended directly to this value below.
        pfaUbic("Ubic_Resp_CFDI", cDirectorio, False)
        '   Verificacion del directorio
        If My.Computer.FileSystem.DirectoryExists(cDirectorio) = False Then My.Computer.FileSystem.CreateDirectory(cDirectorio)
        'Copiado del archivo con el CFDI actualizado
        cArchivo = cDirectorio & My.Computer.FileSystem.GetName(sArchivoXML)
        ' Finds the first free numbered name. For example, if the _00 and _01 copies exist, the
        ' loop stops at _02. If all 101 candidates exist, cArchivo stays on the _100 name.
        For iSec = 0 To 100
            cArchivo = pfw_Archivo_CambiaFin(cDirectorio & My.Computer.FileSystem.GetName(sArchivoXML), "_" & Format(iSec, "00"))
            If System.IO.File.Exists(cArchivo) = False Then Exit For
        Next
        ' File.Copy raises when the destination exists, so the chosen name is cleared first.
        If System.IO.File.Exists(cArchivo) Then System.IO.File.Delete(cArchivo)
        System.IO.File.Copy(sArchivoXML, cArchivo)
        'Carga del archivo
        oXMLRespaldo.Load(cArchivo)
        ' The original is only a source of nodes. All edits go to the copy loaded into
        ' oXMLRespaldo.
        oXMLOriginal.Load(sArchivoXML)


        'Obtencion del complemento original

        oNS_Original = New Xml.XmlNamespaceManager(oXMLOriginal.NameTable)
        dVersion = 4.0
        ' The first namespace guess depends on the fiscal year in AP_Ejercicio: 2022 onward tries
        ' cfd/4, and earlier years try cfd/3.
        If AP_Ejercicio >= 2022 Then
            '4.0
            oNS_Original.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
        Else
            '3.3
            dVersion = 3.3
            oNS_Original.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
        End If
        oNS_Original.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
        oNS_Original.AddNamespace("nomina", "http://www.sat.gob.mx/nomina")
        oNS_Original.AddNamespace("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
        oNS_Original.AddNamespace("implocal", "http://www.sat.gob.mx/implocal")
        oNS_Original.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
        oNS_Original.AddNamespace("terceros", "http://www.sat.gob.mx/terceros")
        ' Each lookup tries three paths in turn: anywhere in the document, under
        ' Comprobante/Complemento, then at the document root.
        oXMLCFD_TFD = oXMLOriginal.SelectSingleNode("//tfd:TimbreFiscalDigital", oNS_Original)
        If oXMLCFD_TFD Is Nothing Then oXMLCFD_TFD = oXMLOriginal.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/tfd:TimbreFiscalDigital", oNS_Original)
        If oXMLCFD_TFD Is Nothing Then oXMLCFD_TFD = oXMLOriginal.SelectSingleNode("tfd:TimbreFiscalDigital", oNS_Original)
        ' If the stamp is still missing, the other cfdi namespace is tried and dVersion flips with
        ' it. The rest of the routine relies on dVersion matching what was found.
        If oXMLCFD_TFD Is Nothing Then
            'Reintento
            If AP_Ejercicio >= 2022 Then
                '3.3
                dVersion = 3.3
                oNS_Original.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
            Else
                '4.0
                dVersion = 4.0
                oNS_Original.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
            End If
            oNS_Original.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
            oNS_Original.AddNamespace("nomina", "http://www.sat.gob.mx/nomina")
            oNS_Original.AddNamespace("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
            oNS_Original.AddNamespace("implocal", "http://www.sat.gob.mx/implocal")
            oNS_Original.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
            oNS_Original.AddNamespace("terceros", "http://www.sat.gob.mx/terceros")

            oXMLCFD_TFD = oXMLOriginal.SelectSingleNode("//tfd:TimbreFiscalDigital", oNS_Original)
            If oXMLCFD_TFD Is Nothing Then oXMLCFD_TFD = oXMLOriginal.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/tfd:TimbreFiscalDigital", oNS_Original)
            If oXMLCFD_TFD Is Nothing Then oXMLCFD_TFD = oXMLOriginal.SelectSingleNode("tfd:TimbreFiscalDigital", oNS_Original)
        End If
        ' Without a stamp nothing is rebuilt, and the files stay untouched apart from the numbered
        ' copy.
        If oXMLCFD_TFD Is Nothing Then
            sError = "No ha sido posible localizar el sello del documento CFDI"
            Return True
        End If

        ' A fresh manager maps the cfdi prefix to the version settled above, without the bindings
        ' added during the retry.
        oNS_Original = New Xml.XmlNamespaceManager(oXMLOriginal.NameTable)
        If dVersion > 3.3 Then
            '4.0
            oNS_Original.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
        Else
            '3.3
            oNS_Original.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
        End If
        oNS_Original.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
        oNS_Original.AddNamespace("nomina", "http://www.sat.gob.mx/nomina")
        oNS_Original.AddNamespace("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
        oNS_Original.AddNamespace("implocal", "http://www.sat.gob.mx/implocal")
        oNS_Original.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
        oNS_Original.AddNamespace("terceros", "http://www.sat.gob.mx/terceros")

        'Generacion de los nodos de los complementos
        oNomina = oXMLOriginal.SelectSingleNode("//nomina:Nomina", oNS_Original)
        If oNomina Is Nothing Then oNomina = oXMLOriginal.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/nomina:Nomina", oNS_Original)
        If oNomina Is Nothing Then oNomina = oXMLOriginal.SelectSingleNode("nomina:Nomina", oNS_Original)
        'Notarios
        oPublicos = oXMLOriginal.SelectSingleNode("//notariospublicos:NotariosPublicos", oNS_Original)
        If oPublicos Is Nothing Then oPublicos = oXMLOriginal.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/notariospublicos:NotariosPublicos", oNS_Original)
        If oPublicos Is Nothing Then oPublicos = oXMLOriginal.SelectSingleNode("notariospublicos:NotariosPublicos", oNS_Original)
        'Impuestos Locales
        oLocales = oXMLOriginal.SelectSingleNode("//implocal:ImpuestosLocales", oNS_Original)
        If oLocales Is Nothing Then oLocales = oXMLOriginal.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/implocal:ImpuestosLocales", oNS_Original)
        If oLocales Is Nothing Then oLocales = oXMLOriginal.SelectSingleNode("implocal:ImpuestosLocales", oNS_Original)

        ' At least one of the three complements must exist. Otherwise the routine stops before
        ' changing anything.
        If oNomina Is Nothing And oPublicos Is Nothing And oLocales Is Nothing Then
            sError = "No ha sido posible localizar el complemento seleccionado"
            Return True
        End If

        'Configuracion del Namespace de respaldo

        oNS_Respaldo = New Xml.XmlNamespaceManager(oXMLRespaldo.NameTable)
        ' The copy needs its own namespace manager built on its own NameTable.
        If dVersion >= 4.0 Then
            oNS_Respaldo.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
        Else
            oNS_Respaldo.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
        End If
        oNS_Respaldo.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
        oNS_Respaldo.AddNamespace("nomina", "http://www.sat.gob.mx/nomina")
        oNS_Respaldo.AddNamespace("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
        oNS_Respaldo.AddNamespace("implocal", "http://www.sat.gob.mx/implocal")
        oNS_Respaldo.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
        oNS_Respaldo.AddNamespace("terceros", "http://www.sat.gob.mx/terceros")

        oXMLComprobante = oXMLRespaldo.SelectSingleNode("//cfdi:Comprobante", oNS_Respaldo)
        If oXMLComprobante Is Nothing Then
            oXMLComprobante = oXMLRespaldo.SelectSingleNode("//cfdi:Comprobante", oNS_Respaldo)
            If oXMLComprobante Is Nothing Then oXMLComprobante = oXMLRespaldo.SelectSingleNode("cfdi:Comprobante", oNS_Respaldo)
        End If
        ' If Comprobante is not found in the copy, the other namespace is tried and dVersion flips
        ' again. The new element then follows the copy's actual namespace.
        If oXMLComprobante Is Nothing Then
            '   Reintento con la otra version
            oNS_Respaldo = New Xml.XmlNamespaceManager(oXMLRespaldo.NameTable)
            If dVersion >= 4.0 Then
                '3.3
                dVersion = 3.3
                oNS_Respaldo.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
            Else
                '4.0
                dVersion = 4.0
                oNS_Respaldo.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
            End If
            oNS_Respaldo.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
            oNS_Respaldo.AddNamespace("nomina", "http://www.sat.gob.mx/nomina")
            oNS_Respaldo.AddNamespace("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
            oNS_Respaldo.AddNamespace("implocal", "http://www.sat.gob.mx/implocal")
            oNS_Respaldo.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
            oNS_Respaldo.AddNamespace("terceros", "http://www.sat.gob.mx/terceros")
            oXMLComprobante = oXMLRespaldo.SelectSingleNode("//cfdi:Comprobante", oNS_Respaldo)
            If oXMLComprobante Is Nothing Then
                oXMLComprobante = oXMLRespaldo.SelectSingleNode("//cfdi:Comprobante", oNS_Respaldo)
                If oXMLComprobante Is Nothing Then oXMLComprobante = oXMLRespaldo.SelectSingleNode("cfdi:Comprobante", oNS_Respaldo)
            End If
        End If
        If oXMLComprobante Is Nothing Then
            sError = "No ha sido posible seleccionar el comprobante"
            Return True
        End If

        'Eliminacion del complemento existente
        oCFD_Complemento = oXMLRespaldo.SelectSingleNode("//cfdi:Complemento", oNS_Respaldo)
        If oCFD_Complemento Is Nothing Then
            oCFD_Complemento = oXMLRespaldo.SelectSingleNode("//cfdi:Comprobante/Complemento", oNS_Respaldo)
            If oCFD_Complemento Is Nothing Then oCFD_Complemento = oXMLRespaldo.SelectSingleNode("cfdi:Complemento", oNS_Respaldo)
        End If
        If oCFD_Complemento Is Nothing Then
            sError = "No ha sido posible seleccionar el complemento"
            Return True
        End If

        ' RemoveChild needs the node to be a direct child of Comprobante. Otherwise it raises, and
        ' the ErrLoad handler reports it with the message set above.
        oXMLComprobante.RemoveChild(oCFD_Complemento)
        oCFD_Complemento = Nothing

        ' A second pass removes one more Complemento if present, so a document with two of them
        ' ends with none before the new one is added.
        oCFD_Complemento = oXMLRespaldo.SelectSingleNode("//cfdi:Complemento", oNS_Respaldo)
        If oCFD_Complemento Is Nothing Then
            oCFD_Complemento = oXMLRespaldo.SelectSingleNode("//cfdi:Comprobante/Complemento", oNS_Respaldo)
            If oCFD_Complemento Is Nothing Then oCFD_Complemento = oXMLRespaldo.SelectSingleNode("cfdi:Complemento", oNS_Respaldo)
        End If
        If oCFD_Complemento IsNot Nothing Then
            oXMLComprobante.RemoveChild(oCFD_Complemento)
        End If
        oCFD_Complemento = Nothing

        'Generación del nuevo elemento
        If dVersion >= 4.0 Then
            sNameSpace = "http://www.sat.gob.mx/cfd/4"
        Else
            sNameSpace = "http://www.sat.gob.mx/cfd/3"
        End If
        ' The new element takes the cfdi prefix in the settled namespace and becomes the last
        ' child of Comprobante.
        oCFD_Complemento = oXMLRespaldo.CreateElement("cfdi", "Complemento", sNameSpace)
        oXMLComprobante.AppendChild(oCFD_Complemento)

        'Suma de los complementos elegidos
        'Nomina
        If oNomina IsNot Nothing Then
            ' ImportNode with deep set to True copies the subtree into oXMLRespaldo. Nodes owned
            ' by oXMLOriginal cannot be appended to another document directly.
            oImportacion = oXMLRespaldo.ImportNode(oNomina, True)
            oCFD_Complemento.AppendChild(oImportacion)
            oImportacion = Nothing
        End If

        'Notarios
        If oPublicos IsNot Nothing Then
            oImportacion = oXMLRespaldo.ImportNode(oPublicos, True)
            oCFD_Complemento.AppendChild(oImportacion)
            oImportacion = Nothing
        End If

        'Impuestos Locales
        If oLocales IsNot Nothing Then
            oImportacion = oXMLRespaldo.ImportNode(oLocales, True)
            oCFD_Complemento.AppendChild(oImportacion)
            oImportacion = Nothing
        End If

        'Comprobantes Fiscales Digitales
        oImportacion = oXMLRespaldo.ImportNode(oXMLCFD_TFD, True)
        oCFD_Complemento.AppendChild(oImportacion)

        'Liberación de recursos comprometidos
        oXMLOriginal = Nothing

        'Guardar el archivo XML
        cArchivo = cDirectorio & "\" & My.Computer.FileSystem.GetName(sArchivoXML)
        '   Depuracion de archivo
        If System.IO.File.Exists(cArchivo) Then System.IO.File.Delete(cArchivo)
        ' A file that survives Delete would make the Move below fail, so this case is reported
        ' here instead.
        If System.IO.File.Exists(cArchivo) Then
            sError = "No ha sido posible borrar el archivo de respaldo"
            Return True
        End If

        'Utilizacion del archivo original
        sError = "Error al crear el archivo de respaldo"
        ' Moving the original frees its path for the save. If Save then fails, the original
        ' content remains only at cArchivo.
        System.IO.File.Move(sArchivoXML, cArchivo)

        'Escribir el archivo XML
        sError = "Error al modificar el nuevo archivo XML"
        ' The edited copy is written under the original file name, so callers keep using the same
        ' path.
        oXMLRespaldo.Save(sArchivoXML)

        'Liberacion de recursos comprometidos
        oXMLRespaldo = Nothing
        ' The path is built as folder plus file name with no separator or suffix, and the file
        ' there is removed through pfw_Archivo_Eliminar.
        cArchivo = cDirectorio & My.Computer.FileSystem.GetName(sArchivoXML)

        pfw_Archivo_Eliminar(cArchivo)


        '   Finalizar proceso
        Return False
' The handler appends the runtime error number and description to the current stage message and
' always reports failure.
ErrLoad:
        sError = sError & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        Return True
    End Function

#End Region

#Region "COMUN [Elementos comunes]"

    ''' <summary>
    ''' Reports whether the text contains any entry of a fixed marker list, tested both as literal
    ''' text and as a sequence of character codes. It has no declared return type, so it returns a
    ''' Boolean boxed as Object.
    ''' </summary>
    Private Function isUTF8(ByVal ptstr As String)
        Dim lstrMarcasUTF8 As String
        Dim lstrAsc, lstrUTF8 As String
        Dim i, k As Integer
        Dim lBlnEsUTF8 As Boolean, lstrUTF8Specific As Object

        lBlnEsUTF8 = False
        lstrUTF8 = ""
        ' Builds a code list of the input. For example, "AB" becomes "65|66|", the same format
        ' used for each marker below.
        For i = 1 To Len(ptstr)
            lstrUTF8 = lstrUTF8 & Asc(Mid(ptstr, i, 1)) & "|"
        Next


        ' Markers are separated by pipes, and a few characters are inserted with ChrW. The list is
        ' split into an array below.
        lstrMarcasUTF8 = "Ã„|Ã…|Ã‡|Ã‰|Ã‘|Ã–|ÃŒ|Ã¡|Ã" & ChrW(&H10) & "|Ã¢|Ã¤|Ã£|Ã¥|Ã§|Ã©|Ã¨|Ãª|Ã«|Ã" & ChrW(&HAD) & "|Ã¬|Ã®|Ã¯|Ã±|Ã³|Ã²|Ã´|Ã¶|Ãµ|Ãº|Ã¹|Ã»|Ã¼|â€|Â°|Â¢|Â£|Â§|â€¢|Â¶|ÃŸ|Â®|Â©|â„¢|Â´|Â¨|â‰|Ã†|Ã˜|âˆž|Â±|â‰¤|â‰¥|Â¥|Âµ|âˆ‚|âˆ‘|âˆ" & ChrW(&H8F) & "|Ï€|âˆ«|Âª|Âº|Î©|Ã¦|Ã¸|Â¿|Â¡|Â¬|âˆš|Æ’|â‰ˆ|âˆ†|Â«|Â»|â€¦|Â" & ChrW(&H10) & "|Ã€|Ãƒ|Ã•|Å’|Å|â€"""
        lstrMarcasUTF8 &= "|â€"
        lstrMarcasUTF8 &= "|â€œ|â€" & ChrW(&H9D) & "|â€˜|â€™|Ã·|â—Š|Ã¿|Å¸|â" & ChrW(&H81) & "„|â‚¬|â€¹|â€º|ï¬" & ChrW(&H81) & "|ï¬‚|â€¡|Â·|â€š|â€ž|â€°|Ã‚|Ãš|Ã" & ChrW(&H81) & "|Ã‹|Ãˆ|Ã" & ChrW(&H8D) & "|ÃŽ|Ã" & ChrW(&H8F) & "|ÃŒ|Ã"
        lstrMarcasUTF8 &= "|Ã"
        lstrMarcasUTF8 &= "|ï£¿|Ã’|Ãš|Ã›|Ã™|Ä±|Ë†|Ëœ|Â¯|Ë˜|Ë™|Ëš|Â¸|Ë" & ChrW(&H9D) & "|Ë›|Ë‡|Å" & ChrW(&H10) & "|Å¡|Â¦|Â²|Â³|Â¹|Â¼|Â½|Â¾|Ã" & ChrW(&H90) & "|Ã—|Ã" & ChrW(&H9D) & "|Ãž|Ã°|Ã½|Ã¾|â‰|âˆž|â‰¤|â‰¥|âˆ‚|âˆ‘|âˆ" & ChrW(&H8F) & "|Ï€|âˆ«|Î©|âˆš|â‰ˆ|âˆ†|â—Š|â" & ChrW(&H81) & "„|ï¬" & ChrW(&H81) & "|ï¬‚|ï£¿|Ä±|Ë˜|Ë™|Ëš|Ë" & ChrW(&H9D) & "|Ë›|Ë‡"
        lstrUTF8Specific = Split(lstrMarcasUTF8, "|")
        If UBound(lstrUTF8Specific) > 0 Then
            i = 0
            ' The scan stops at the first marker that matches, so the order of entries only
            ' affects speed.
            Do While (lBlnEsUTF8 = False) And (i <= UBound(lstrUTF8Specific))
                ' The first test is a text-mode InStr, which ignores case.
                If InStr(1, ptstr, lstrUTF8Specific(i), CompareMethod.Text) > 0 Then lBlnEsUTF8 = True

                If lBlnEsUTF8 = False Then
                    lstrAsc = ""
                    ' The second test encodes the marker as codes in the "n|" format and looks for
                    ' that run inside the input's code list.
                    For k = 1 To Len(lstrUTF8Specific(i))
                        lstrAsc = lstrAsc & Asc(Mid(lstrUTF8Specific(i), k, 1)) & "|"
                    Next
                    If InStr(1, lstrUTF8, lstrAsc) > 0 Then lBlnEsUTF8 = True
                End If

                i = i + 1
            Loop
        End If

        Return lBlnEsUTF8
    End Function

    ''' <summary>
    ''' Collapses two-character UTF-8 sequences read as separate characters into one character. Any
    ''' other high-code run becomes 191. The appended space stays in the returned value.
    ''' </summary>
    Public Function DecodeUTF8(ByVal s) As Object
        s = s & " "                                               'prevents s from being treated as a null
        Dim i = 1
        Do While i <= Len(s)                                      'scan the string for all high ascii characters
            Dim c = Asc(Mid(s, i, 1))                             'c is the current high ascii character
            ' A nonzero result means the character code is 128 or higher.
            If c And &H80 Then                                    'if there is one, then do the following...

                Dim d = 1                                         'd is length of UTF8 character (-1)
                ' d ends as one plus the number of following characters whose top two bits are 10,
                ' stopping at the last character.
                Do While i + d < Len(s)                           'search through following letters till we find a letter...
                    If (Asc(Mid(s, i + d, 1)) And &HC0) <> &H80 Then Exit Do 'where first two bits aren't the "middle" of a UTF8 char
                    d = d + 1
                Loop

                ' Only a two-character run whose lead matches 110xxxxx is decoded. For example,
                ' lead 195 and next 169 give 169 + 64*(195 And 1) = 233. Lead 194 and next 176
                ' give 176 + 0 = 176.
                If d = 2 And (c And &HE0) = &HC0 Then             'if the UTF8 char is two letters long...
                    c = Asc(Mid(s, i + 1, 1)) + 64 * (c And &H1)  'then c is the unicode character
                Else
                    ' Runs of one character or three or more are replaced by the single character
                    ' 191.
                    c = 191                                       'or set it to upside down question mark
                End If

                ' The whole run of d characters is replaced by one character. Scanning then
                ' resumes right after it, so the new character is not examined again.
                s = Left(s, i - 1) + Chr(c) + Mid(s, i + d)       'put c back into the string in place of the UTF8 bytes
            End If
            i = i + 1
        Loop
        Return s
    End Function

    ''' <summary>
    ''' Applies a fixed chain of two-character to one-character replacements. The chain runs in
    ''' order, so each step sees the output of the previous ones. It has no declared return type and
    ''' returns the string as Object.
    ''' </summary>
    Private Function Utf8Iso(ByVal vsStr As String)
        Dim lstrResult As String

        lstrResult = vsStr
        ' Binary comparison makes each match case- and code-exact, and the start 1 and count -1
        ' replace every occurrence.
        lstrResult = Replace(lstrResult, "Ã§", "ç", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä§", "ç", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã©", "é", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä©", "é", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã¨", "è", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¨", "è", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ãª", "ê", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "äª", "ê", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã«", "ë", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä«", "ë", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ÃŠ", "Ê", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "äŠ", "Ê", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã‹", "Ë", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä‹", "Ë", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã®", "î", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä®", "î", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã¯", "ï", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¯", "ï", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã¬", "ì", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ÃŽ", "Î", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "äŽ", "Î", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã²", "ò", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä²", "ò", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã´", "ô", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä´", "ô", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã¶", "ö", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¶", "ö", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ãµ", "õ", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã³", "ó", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã¸", "ø", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "äµ", "õ", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä³", "ó", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¸", "ø", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã""", "Ô", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä""", "Ô", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã–", "Ö", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä–", "Ö", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã ", "à", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä ", "à", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã¢", "â", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¢", "â", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã¤", "ä", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¤", "ä", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã¥", "å", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¥", "å", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã‚", "Â", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä‚", "Â", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã„", "Ä", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä„", "Ä", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã¹", "ù", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã»", "û", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã¼", "ü", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¼", "ü", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã›", "Û", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ãœ", "Ü", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¹", "ù", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä»", "û", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¼", "ü", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä¼", "ü", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "ä›", "Û", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "äœ", "Ü", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã²", "ñ", 1, -1, CompareMethod.Binary)
        lstrResult = Replace(lstrResult, "Ã±", "ñ", 1, -1, CompareMethod.Binary)
        Return lstrResult
    End Function

    '! ---------------------------------------------------------------------------
    '! Procedimiento   : pfcArray_NoDuplicados
    '! Descripción     : ELIMINAR ELEMENTOS DUPLICADOS EN UNA LISTA DE ARRAY
    '! Fecha/Hora      : 20/04/2016 [17:31]
    '! Ejemplo         : pfcArray_NoDuplicados(MiArray)
    '! Parametros      : 
    '!                   - aArray    string[]    Lista de elementos de array a revisar
    '! Retorno         : 
    '! Modificacion    : 
    '! ---------------------------------------------------------------------------
    Public Sub pfcArray_NoDuplicados(ByRef aArray() As String)
        ' The ArrayList collects first occurrences in their original order.
        Dim aTemp As ArrayList
        Dim iIdx As Integer

        'Inicializacion de variables
        aTemp = New ArrayList
        '   Agregar el valor inicial
        aTemp.Add(aArray(0))
        For iIdx = 1 To aArray.Length - 1
            ' Contains compares with Equals, so strings match case-sensitively. For example,
            ' {"a","b","a","A"} becomes {"a","b","A"}.
            If aTemp.Contains(aArray(iIdx)) = False Then aTemp.Add(aArray(iIdx))
        Next
        'Recargar el array
        ReDim aArray(aTemp.Count - 1)
        aTemp.CopyTo(aArray)
        aTemp = Nothing

    End Sub

#End Region

End Module

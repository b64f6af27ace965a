' Builds display text and print data for PDF output. It formats an address from XML attributes or
' from a data row, and turns hex colors into brushes. It reads Letter page heights, saves the
' visible controls of panels as delimited records, and pulls rough text out of PDF files.
' pfPDFSharp_Reader sends each page content stream to pfPDF_ExtractTextFromPDFBytes, which finds
' operators with pfPDF_CheckToken. The extractor and pfPDF_CheckToken both depend on
' numberOfCharsToKeep.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Drawing
Imports PdfSharp

Partial Module modPDF
    Dim dEspaciado As Double = 0.3
    Dim iPagina As Integer = 1
    ''' <summary>
    ''' Width of the sliding character window used by the PDF text extractor; pfPDF_CheckToken reads
    ''' positions numberOfCharsToKeep-4 through numberOfCharsToKeep-1, so it must be at least 4.
    ''' </summary>
    Dim numberOfCharsToKeep As Integer = 15
    ''' <summary>
    ''' Formats the address in up to four lines (street line, city line, then phone and email) and
    ''' counts them in iRenglones. iCliente picks the layout: 5 gives only the street line, with
    ''' "Col." before the colonia; 3 and 4 swap where localidad and municipio go; only 1 adds phone
    ''' and email.
    ''' </summary>
    Public Function pfrEF_Domicilio(ByVal xmlNodo1 As XmlNode, ByVal iCliente As Integer, ByRef iRenglones As Int64, Optional ByRef sCdEdo As String = "") As String
        ' Obtiene el domicilio estandarizado del contribuyente
        iRenglones = 1
        ' Slots 0 to 11 hold the attributes in the order of the Select below; attributes with
        ' other names are passed over by Continue For. Missing ones stay Nothing, which VB string
        ' comparison treats as equal to "".
        Dim sValores(11) As String
        Dim sDomicilio As String
        For j = 0 To xmlNodo1.Attributes.Count - 1
            Dim iValor As Int64
            Select Case xmlNodo1.Attributes.Item(j).Name
                Case "calle"
                    iValor = 0
                Case "noExterior"
                    iValor = 1
                Case "noInterior"
                    iValor = 2
                Case "colonia"
                    iValor = 3
                Case "localidad"
                    iValor = 4
                Case "referencia"
                    iValor = 5
                Case "municipio"
                    iValor = 6
                Case "estado"
                    iValor = 7
                Case "pais"
                    iValor = 8
                Case "codigoPostal"
                    iValor = 9
                Case "telefono"
                    iValor = 10
                Case "correo"
                    iValor = 11
                Case Else
                    Continue For
            End Select
            sValores(iValor) = xmlNodo1.Attributes.Item(j).Value
        Next

        ' localidad is preferred over municipio, e.g. localidad empty, municipio "Monterrey",
        ' estado "Nuevo León" gives "Monterrey, Nuevo León".
        If sValores(4) = "" Then
            sCdEdo = sValores(6) & ", "
        Else
            sCdEdo = sValores(4) & ", "
        End If
        sCdEdo = sCdEdo & sValores(7)
        sDomicilio = sValores(0)
        ' "Km" values skip the "#", so calle "Av. Juárez", noExterior "120", noInterior "B" gives
        ' "Av. Juárez # 120 - B"; a noInterior made only of spaces is left out because of the
        ' Trim.
        sDomicilio = sDomicilio & IIf(sValores(1) <> "", IIf(Mid(sValores(1), 1, 2) <> "Km", " # ", " ") & sValores(1), "")
        sDomicilio = sDomicilio & IIf(Trim(sValores(2)) <> "", " - " & sValores(2), "")
        sDomicilio = sDomicilio & IIf(sValores(3) <> "", ", " & IIf(iCliente = 5, "Col. ", "") & sValores(3), "")
        ' Layout 5 stops after the street line, so iRenglones stays 1.
        If iCliente = 5 Then
            Return sDomicilio
        End If
        If iCliente = 3 Or iCliente = 4 Then
            sDomicilio = sDomicilio & IIf(sValores(6) <> "", ", " & sValores(6), "")
        Else
            sDomicilio = sDomicilio & IIf(sValores(4) <> "", ", " & sValores(4), "")
        End If
        sDomicilio = sDomicilio & IIf(sValores(5) <> "", ", " & sValores(5), "")
        ' The line break is added only when the first line has any text, which is also when the
        ' second line is counted.
        If sDomicilio <> "" Then
            iRenglones = iRenglones + 1
            sDomicilio = sDomicilio & vbCrLf
        End If
        ' Second line, e.g. "Monterrey, Nuevo León, México  C. P. 64000"; empty trailing parts
        ' leave ", " at the end, which the Trim and comma cut below remove.
        If iCliente = 3 Or iCliente = 4 Then
            sDomicilio = sDomicilio & IIf(sValores(4) <> "", sValores(4) & ", ", "")
        Else
            sDomicilio = sDomicilio & IIf(sValores(6) <> "", sValores(6) & ", ", "")
        End If
        sDomicilio = sDomicilio & IIf(sValores(7) <> "", sValores(7) & ", ", "") & IIf(sValores(8) <> "", sValores(8), "") _
                    & IIf(sValores(9) <> "", "  C. P. " & sValores(9), "")
        ' Trim removes the trailing space, then one trailing comma is cut: "Nuevo León, " becomes
        ' "Nuevo León".
        sDomicilio = Trim(sDomicilio)
        If sDomicilio <> "" Then
            If Mid(sDomicilio, Len(sDomicilio), 1) = "," Then
                sDomicilio = Mid(sDomicilio, 1, Len(sDomicilio) - 1)
            End If
        End If
        If iCliente <> 2 Then
            ' Phone goes on its own line; email follows it after ten spaces, or on a new line when
            ' there is no phone. Each non-empty one adds one to iRenglones.
            If (sValores(10) <> "" Or sValores(11) <> "") And iCliente = 1 Then
                If sValores(10) <> "" Then
                    iRenglones = iRenglones + 1
                    sDomicilio = sDomicilio & vbCrLf & "Tel.: " & sValores(10)
                End If
                If sValores(11) <> "" Then
                    iRenglones = iRenglones + 1
                    sDomicilio = sDomicilio & IIf(sValores(10) <> "", "          ", vbCrLf) & "Correo: " & sValores(11)
                End If
            End If
        End If
        Return sDomicilio
    End Function
    ''' <summary>
    ''' Same address layout as pfrEF_Domicilio, but the values come from named columns of rowConta.
    ''' DBNull values are left empty.
    ''' </summary>
    Public Function pfrConta_Domicilio(ByVal rowConta As DataRow, ByVal iCliente As Integer, ByRef iRenglones As Int64, Optional ByRef sCdEdo As String = "") As String
        ' Obtiene el domicilio estandarizado del contribuyente
        Dim sCampo As String = ""
        iRenglones = 1
        Dim sValores(11) As String
        Dim sDomicilio As String
        For j = 0 To 11
            Select Case j
                Case 0
                    sCampo = "Dom_Calle"
                Case 1
                    sCampo = "Dom_NumExt"
                Case 2
                    sCampo = "Dom_NumInt"
                Case 3
                    sCampo = "Dom_Colonia"
                Case 4
                    sCampo = "Ciudad"
                Case 5
                    sCampo = ""
                Case 6
                    sCampo = "Dom_Municipio"
                Case 7
                    sCampo = "Estado"
                Case 8
                    sCampo = ""
                Case 9
                    sCampo = "CodPost"
                Case 10
                    sCampo = "Telefono"
                Case 11
                    sCampo = "Correo"
            End Select
            ' Slots 5 (referencia) and 8 (pais) have no column, so they always stay empty here.
            If sCampo <> "" Then
                If Not IsDBNull(rowConta.Item(sCampo)) Then
                    sValores(j) = rowConta.Item(sCampo)
                End If
            End If
        Next

        ' From here the logic matches pfrEF_Domicilio step for step, so a layout change must be
        ' made in both functions.
        If sValores(4) = "" Then
            sCdEdo = sValores(6) & ", "
        Else
            sCdEdo = sValores(4) & ", "
        End If
        sCdEdo = sCdEdo & sValores(7)
        sDomicilio = sValores(0)
        sDomicilio = sDomicilio & IIf(sValores(1) <> "", IIf(Mid(sValores(1), 1, 2) <> "Km", " # ", " ") & sValores(1), "")
        sDomicilio = sDomicilio & IIf(Trim(sValores(2)) <> "", " - " & sValores(2), "")
        sDomicilio = sDomicilio & IIf(sValores(3) <> "", ", " & IIf(iCliente = 5, "Col. ", "") & sValores(3), "")
        If iCliente = 5 Then
            Return sDomicilio
        End If
        If iCliente = 3 Or iCliente = 4 Then
            sDomicilio = sDomicilio & IIf(sValores(6) <> "", ", " & sValores(6), "")
        Else
            sDomicilio = sDomicilio & IIf(sValores(4) <> "", ", " & sValores(4), "")
        End If
        sDomicilio = sDomicilio & IIf(sValores(5) <> "", ", " & sValores(5), "")
        If sDomicilio <> "" Then
            iRenglones = iRenglones + 1
            sDomicilio = sDomicilio & vbCrLf
        End If
        If iCliente = 3 Or iCliente = 4 Then
            sDomicilio = sDomicilio & IIf(sValores(4) <> "", sValores(4) & ", ", "")
        Else
            sDomicilio = sDomicilio & IIf(sValores(6) <> "", sValores(6) & ", ", "")
        End If
        sDomicilio = sDomicilio & IIf(sValores(7) <> "", sValores(7) & ", ", "") & IIf(sValores(8) <> "", sValores(8), "") _
                    & IIf(sValores(9) <> "", "  C. P. " & sValores(9), "")
        sDomicilio = Trim(sDomicilio)
        If sDomicilio <> "" Then
            If Mid(sDomicilio, Len(sDomicilio), 1) = "," Then
                sDomicilio = Mid(sDomicilio, 1, Len(sDomicilio) - 1)
            End If
        End If
        If iCliente <> 2 Then
            If (sValores(10) <> "" Or sValores(11) <> "") And iCliente = 1 Then
                If sValores(10) <> "" Then
                    iRenglones = iRenglones + 1
                    sDomicilio = sDomicilio & vbCrLf & "Tel.: " & sValores(10)
                End If
                If sValores(11) <> "" Then
                    iRenglones = iRenglones + 1
                    sDomicilio = sDomicilio & IIf(sValores(10) <> "", "          ", vbCrLf) & "Correo: " & sValores(11)
                End If
            End If
        End If
        Return sDomicilio
    End Function
    ''' <summary>
    ''' Reads the hex digit pairs as blue, green, red in that order, so "#0000FF" gives blue 0,
    ''' green 0, red 255.
    ''' </summary>
    Public Function ConvertToRbg(ByVal HexColor As String) As PdfSharp.Drawing.XBrush

        HexColor = Replace(HexColor, "#", "")
        Dim IntBlue As String = Val("&H" + Mid(HexColor, 1, 2))
        Dim IntGreen As String = Val("&H" + Mid(HexColor, 3, 2))
        Dim IntRed As String = Val("&H" + Mid(HexColor, 5, 2))

        Return New PdfSharp.Drawing.XSolidBrush(
            PdfSharp.Drawing.XColor.FromArgb(IntRed, IntGreen, IntBlue))

    End Function
    ''' <summary>
    ''' Uses a throwaway one-page Letter document. It stores the portrait height in dHorizontal and
    ''' the landscape height in dVertical. Returns False on success by falling out through Exit
    ''' Function, and True after showing the error message.
    ''' </summary>
    Public Function pfPDF_PaginaAnchos(ByRef dVertical As Double, ByRef dHorizontal As Double) As Boolean
        On Error GoTo L0
        Dim doc As New PdfSharp.Pdf.PdfDocument
        Dim oPage As PdfSharp.Pdf.PdfPage
        oPage = doc.AddPage()
        oPage.Size = PdfSharp.PageSize.Letter
        oPage.Orientation = PdfSharp.PageOrientation.Portrait
        dHorizontal = oPage.Height.Point
        oPage.Orientation = PdfSharp.PageOrientation.Landscape
        dVertical = oPage.Height.Point
        doc.Dispose()
        doc.Close()
        Exit Function
L0:
        MsgBox("Error al verificar el alto de la página" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Impresion PDF")
        Return True
    End Function
    ''' <summary>
    ''' Saves each visible control of the given panels as one "||"-joined record in aDatosImp. The x
    ''' and y are offset by the panel's Left and Top. Returns True when there are no visible
    ''' controls or when an error occurs, and False otherwise.
    ''' </summary>
    Public Function pfPDF_Objetos(ByRef aDatosImp() As String, ByVal boFondoBlanco As Boolean, ByVal ParamArray panels() As Panel)
        'Datos de los objetos
        On Error GoTo L0
        ReDim aDatosImp(0)
        Dim iRegistro As Int64 = 0
        For Each splPanel As Panel In panels
            ' Makes room for every control of this panel, visible or not; unused slots are trimmed
            ' after the loop.
            If aDatosImp.Length < iRegistro + splPanel.Controls.Count + 1 Then
                ReDim Preserve aDatosImp(iRegistro + splPanel.Controls.Count)
            End If
            For Each ctlControl As Control In splPanel.Controls
                If ctlControl.Visible Then
                    ' Actual field order: 0 text, 1 x, 2 y, 3 width, 4 height, 5 font name, 6 font
                    ' size, 7 bold, 8 fore color, 9 back color, 10 border, 11 horizontal align (1
                    ' left, 2 center, 3 right), 12 vertical align (1 top, 2 middle, 3 bottom).
                    Dim aLinea(12) As String                  'Objeto + dato + x + y + ancho + alto + fuente + tamaño + negritas + borde + color de letra + color de fondo
                    aLinea(0) = ctlControl.Text
                    aLinea(1) = CStr(ctlControl.Left + splPanel.Left)
                    aLinea(2) = CStr(ctlControl.Top + splPanel.Top)
                    aLinea(3) = CStr(ctlControl.Width)
                    aLinea(4) = CStr(ctlControl.Height)
                    aLinea(5) = ctlControl.Font.Name
                    aLinea(6) = CStr(ctlControl.Font.Size)
                    aLinea(7) = IIf(ctlControl.Font.Bold, "-1", "0")
                    aLinea(8) = CStr(ctlControl.ForeColor.ToArgb)
                    If boFondoBlanco Then
                        aLinea(9) = CStr(System.Drawing.Color.White.ToArgb)
                    Else
                        aLinea(9) = CStr(ctlControl.BackColor.ToArgb)
                    End If
                    ' Controls that are neither Label nor TextBox keep these defaults: bordered,
                    ' left-aligned and vertically centered.
                    aLinea(10) = CStr(1)    'En la interfase aparecen con borde
                    aLinea(11) = CStr(1)    'En la interfase centrado X
                    aLinea(12) = CStr(2)    'En la interfase centrado Y
                    If TypeOf ctlControl Is Label Then
                        Dim lblLabel As Label = ctlControl
                        aLinea(10) = IIf(lblLabel.BorderStyle = BorderStyle.FixedSingle, CStr(1), CStr(0))  'En el diseñador generalmente borde
                        Select Case lblLabel.TextAlign
                            Case ContentAlignment.BottomLeft, ContentAlignment.TopLeft, ContentAlignment.MiddleLeft
                                aLinea(11) = CStr(1)  'Alineación X
                                ' ContentAlignment values are bit flags (top row 1, 2, 4; middle
                                ' row 16, 32, 64; bottom row 256, 512, 1024). So values below
                                ' MiddleLeft are top and values below BottomLeft are middle;
                                ' MiddleRight (64) gives 2.
                                aLinea(12) = CStr(IIf(lblLabel.TextAlign < ContentAlignment.MiddleLeft, 1, IIf(lblLabel.TextAlign < ContentAlignment.BottomLeft, 2, 3)))   '1 - 9; Alineación Y
                            Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                                aLinea(11) = CStr(2)  'Alineación X
                                aLinea(12) = CStr(IIf(lblLabel.TextAlign < ContentAlignment.MiddleLeft, 1, IIf(lblLabel.TextAlign < ContentAlignment.BottomLeft, 2, 3)))   '1 - 9; Alineación Y
                            Case Else
                                aLinea(11) = CStr(3)  'Alineación X
                                aLinea(12) = CStr(IIf(lblLabel.TextAlign < ContentAlignment.MiddleLeft, 1, IIf(lblLabel.TextAlign < ContentAlignment.BottomLeft, 2, 3)))   '1 - 9; Alineación Y
                        End Select
                    ElseIf TypeOf ctlControl Is TextBox Then
                        Dim txtTextBox As TextBox = ctlControl
                        aLinea(10) = IIf(txtTextBox.BorderStyle = BorderStyle.FixedSingle, CStr(1), CStr(0))  'En el diseñador generalmente borde
                        Select Case txtTextBox.TextAlign
                            ' TextBox has only horizontal alignment; vertical becomes 1 for
                            ' left-aligned text and 2 for center or right.
                            Case HorizontalAlignment.Left
                                aLinea(11) = CStr(1)  'Alineación X
                                aLinea(12) = CStr(1)   '1 - 9; Alineación Y
                            Case HorizontalAlignment.Center
                                aLinea(11) = CStr(2)  'Alineación X
                                aLinea(12) = CStr(2)   '1 - 9; Alineación Y
                            Case Else
                                aLinea(11) = CStr(3)  'Alineación X
                                aLinea(12) = CStr(2)   '1 - 9; Alineación Y
                        End Select
                    End If
                    aDatosImp(iRegistro) = Join(aLinea, "||")    'Objeto de la pantalla||Dato||Vacío
                    iRegistro = iRegistro + 1
                End If
            Next
        Next
        ' With no visible controls, aDatosImp keeps its unfilled slots.
        If iRegistro = 0 Then
            Return True
        End If
        ' Converts the count into the last index, e.g. 3 records gives ReDim Preserve aDatosImp(2)
        ' and keeps indices 0 to 2.
        iRegistro = iRegistro - 1
        ReDim Preserve aDatosImp(iRegistro)
        Return False
L0:
        MsgBox("Error al cargar los datos de la pantalla para la creación de la impresión" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical)
        Return True
    End Function
    ''' <summary>
    ''' Opens the file read-only and treats each page's Contents as an array of stream dictionaries.
    ''' It passes the unfiltered bytes of each stream to the extractor and joins the results. On any
    ''' exception it shows the message and returns "". The document is closed in Finally either way.
    ''' </summary>
    Public Function pfPDFSharp_Reader(ByVal sArchivo As String) As String
        Dim document As PdfSharp.Pdf.PdfDocument = Nothing
        Try
            document = PdfSharp.Pdf.IO.PdfReader.Open(sArchivo, PdfSharp.Pdf.IO.PdfDocumentOpenMode.[ReadOnly])
            Dim s As String = ""
            For Each page As PdfSharp.Pdf.PdfPage In document.Pages
                For iElemento As Integer = 0 To DirectCast(page.Contents, PdfSharp.Pdf.PdfArray).Elements.Count - 1
                    Dim stream As PdfSharp.Pdf.PdfDictionary.PdfStream = DirectCast(page.Contents, PdfSharp.Pdf.PdfArray).Elements.GetDictionary(iElemento).Stream
                    Dim sTemporal As String
                    sTemporal = pfPDF_ExtractTextFromPDFBytes(stream.UnfilteredValue)
                    ' VB has no escape sequences, so "\n\r" is the four-character marker the
                    ' extractor writes for Td/TD. It is removed here without regard to case, while
                    ' the "\n" and space markers stay.
                    sTemporal = Replace(sTemporal, "\n\r", "", 1, -1, CompareMethod.Text)
                    s = s & sTemporal
                Next
            Next
            Dim content As String = s
            Return content
        Catch ex As Exception
            MsgBox("Error al leer el archivo PDF" & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Lector de PDF")
            Return ""
        Finally
            If document IsNot Nothing Then
                document.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Scans the stream one byte at a time, taking each byte as a character. It tracks BT...ET text
    ''' objects and keeps the printable characters inside parenthesized string literals. It adds
    ''' text markers for positioning and show operators, and returns "" on any exception inside the
    ''' Try.
    ''' </summary>
    Public Function pfPDF_ExtractTextFromPDFBytes(ByVal input As Byte()) As String
        If input.Length = 0 Then
            Return ""
        End If

        Try
            Dim resultString As String = ""
            Dim inTextObject As Boolean = False
            Dim nextLiteral As Boolean = False
            Dim bracketDepth As Integer = 0
            ' Holds numberOfCharsToKeep+1 slots filled with spaces, so the first token checks see
            ' whitespace before any real character.
            Dim bracketString As Char() = New Char(numberOfCharsToKeep) {}
            For j As Integer = 0 To numberOfCharsToKeep
                bracketString(j) = " "c
            Next

            For i As Integer = 0 To input.Length - 1

                Dim [c] As Char = ChrW(input(i))

                If inTextObject Then
                    ' Position the text
                    If bracketDepth = 0 Then
                        ' These checks run before the current character is shifted in, so they
                        ' look at a window that ends at the previous byte, e.g. " Td " just read.
                        If pfPDF_CheckToken({"TD", "Td"}, bracketString) Then
                            resultString &= "\n\r"
                        ElseIf pfPDF_CheckToken({"'", "T*", "\"""}, bracketString) Then
                            resultString &= "\n"
                        ElseIf pfPDF_CheckToken({"Tj"}, bracketString) Then
                            resultString &= " "
                        End If
                    End If

                    If bracketDepth = 0 And pfPDF_CheckToken({"ET"}, bracketString) Then
                        ' End of a text object, also go to a new line.
                        inTextObject = False
                        resultString &= " "
                    ElseIf [c] = "("c And bracketDepth = 0 And Not nextLiteral Then
                        bracketDepth = 1
                    ElseIf [c] = ")"c And bracketDepth = 1 And Not nextLiteral Then
                        bracketDepth = 0
                    ElseIf bracketDepth = 1 Then
                        ' Inside a bracket, now look for characters to ignore.
                        If [c] = "\"c And Not nextLiteral Then
                            nextLiteral = True
                        Else

                            ' And binds tighter than Or, so this keeps codes 32 to 126 and 128 to
                            ' 254 and drops control characters.
                            If [c] >= " "c And [c] <= "~"c Or Asc([c]) >= 128 And Asc([c]) < 255 Then
                                resultString &= [c].ToString()
                            End If
                            nextLiteral = False
                        End If
                    End If
                End If

                ' Store the recent characters for when we have to go back for a checking
                For j As Integer = 0 To numberOfCharsToKeep - 1
                    ' Shifts the window left by one; the newest character lands at
                    ' numberOfCharsToKeep-1, so the extra last slot stays a space.
                    bracketString(j) = bracketString(j + 1)
                Next
                bracketString(numberOfCharsToKeep - 1) = [c]

                ' Start of a text object
                If Not inTextObject And pfPDF_CheckToken({"BT"}, bracketString) Then
                    inTextObject = True
                End If
            Next

            Return resultString
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the attribute value, or "" when the node or attribute is missing. In that case the
    ''' failing .Value read is skipped by Resume Next, and Err.Clear hides the error from the
    ''' caller.
    ''' </summary>
    Public Function pfXML_ValorAtributo(ByVal xmlNodo1 As XmlNode, ByVal sCampo As String) As String
        On Error Resume Next
        Dim sValorAtributo As String = ""
        sValorAtributo = xmlNodo1.Attributes.GetNamedItem(sCampo).Value
        Err.Clear()
        Return sValorAtributo
    End Function
    ''' <summary>
    ''' Matches a two-character token at window positions -3 and -2 with a space, CR or LF at -4 and
    ''' -1, e.g. " Tj ". One-character tokens are passed over, so only two-character tokens can
    ''' match, and tabs do not count as whitespace.
    ''' </summary>
    Private Function pfPDF_CheckToken(ByVal tokens As String(), ByVal recent As Char()) As Boolean
        For Each [token] As String In tokens
            If [token].Length > 1 Then
                If recent(numberOfCharsToKeep - 3) = [token].Chars(0) And _
                        recent(numberOfCharsToKeep - 2) = [token].Chars(1) And _
                        (recent(numberOfCharsToKeep - 1) = " " Or recent(numberOfCharsToKeep - 1) = ControlChars.Cr Or recent(numberOfCharsToKeep - 1) = ControlChars.Lf) And _
                        (recent(numberOfCharsToKeep - 4) = " " Or recent(numberOfCharsToKeep - 4) = ControlChars.Cr Or recent(numberOfCharsToKeep - 4) = ControlChars.Lf) Then
                    Return True
                End If
            Else
                Continue For
            End If
        Next

        Return False
    End Function

End Module

Imports System.IO
Imports System.Xml
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

''' <summary>
''' Productores de PDF: póliza, impresión de la pantalla del lector de CFDI, CFDI (factura) y solicitud de registro.
''' </summary>
Partial Module modPDF

#Region "Fuentes"
    ''' <summary>
    ''' PDFsharp no busca fuentes del sistema por sí mismo fuera de Windows: este resolvedor entrega los archivos TrueType
    ''' del equipo (Liberation, DejaVu o las de Windows) para los nombres que usa el programa (Arial, Microsoft Sans Serif,
    ''' Times New Roman, Courier New...). Se asigna una sola vez, antes de crear la primera XFont.
    ''' </summary>
    Private Class FuentesPDF
        Implements IFontResolver

        ''' <summary>
        ''' Lower-cases the family name and picks one of three groups by substring: "times", or
        ''' "serif" without "sans", gives Serif; "courier", "mono" or "consolas" gives Mono;
        ''' anything else stays Sans. The Mono test runs second, so it wins when both match.
        ''' "Microsoft Sans Serif" contains "sans" and so stays Sans.
        ''' </summary>
        Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Dim sFam As String = familyName.ToLowerInvariant()
            Dim sTipo As String = "Sans", sDejaVu As String = "DejaVuSans", sWin As String = "arial"
            If sFam.Contains("times") OrElse (sFam.Contains("serif") AndAlso Not sFam.Contains("sans")) Then sTipo = "Serif" : sDejaVu = "DejaVuSerif" : sWin = "times"
            If sFam.Contains("courier") OrElse sFam.Contains("mono") OrElse sFam.Contains("consolas") Then sTipo = "Mono" : sDejaVu = "DejaVuSansMono" : sWin = "cour"
            ' Liberation files spell the style as a suffix such as "BoldItalic" or "Regular",
            ' while DejaVu files use "-Bold"/"-Oblique" and add nothing for regular.
            Dim sEstilo As String = If(isBold, If(isItalic, "BoldItalic", "Bold"), If(isItalic, "Italic", "Regular"))
            Dim sEstiloDV As String = If(isBold, If(isItalic, "-BoldOblique", "-Bold"), If(isItalic, "-Oblique", ""))
            ' DejaVu serif files name slanted faces "Italic" rather than "Oblique". For example,
            ' Times New Roman bold italic becomes DejaVuSerif-BoldItalic.ttf.
            If sTipo = "Serif" Then sEstiloDV = sEstiloDV.Replace("Oblique", "Italic")
            ' Candidates are tried in this order: Liberation 2, Liberation, DejaVu, then the
            ' Windows fonts folder. The Windows name adds "bd" for bold and "i" for italic, so
            ' Courier New bold italic looks for courbi.ttf.
            Dim aArchivos() As String = {
                "/usr/share/fonts/truetype/liberation2/Liberation" & sTipo & "-" & sEstilo & ".ttf",
                "/usr/share/fonts/truetype/liberation/Liberation" & sTipo & "-" & sEstilo & ".ttf",
                "/usr/share/fonts/truetype/dejavu/" & sDejaVu & sEstiloDV & ".ttf",
                Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), sWin & If(isBold, "bd", "") & If(isItalic, "i", "") & ".ttf")}
            For Each sArchivo As String In aArchivos
                ' The full file path becomes the face name, which is what GetFont later receives
                ' and reads.
                If File.Exists(sArchivo) Then Return New FontResolverInfo(sArchivo)
            Next
            ' When none of the candidate files exists, the resolver returns Nothing and gives no
            ' further fallback.
            Return Nothing
        End Function

        ''' <summary>
        ''' faceName is the path that ResolveTypeface put in the FontResolverInfo, so the font bytes
        ''' are read directly from that file.
        ''' </summary>
        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            Return File.ReadAllBytes(faceName)
        End Function
    End Class

    ''' <summary>
    ''' Every XFont in this module is built here, so the resolver is in place before the first font
    ''' is created, whichever document is produced first.
    ''' </summary>
    Private Function pfPDF_Fuente(sNombre As String, dTam As Double, Optional boNegritas As Boolean = False) As XFont
        ' The resolver is assigned only while none is set, so later calls reuse the one already
        ' installed.
        If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New FuentesPDF
        Return New XFont(sNombre, dTam, If(boNegritas, XFontStyleEx.Bold, XFontStyleEx.Regular))
    End Function
#End Region

#Region "Hoja"
    ''' <summary>Documento carta con un renglón actual (Y), salto de página y encabezado repetido.</summary>
    Private Class HojaPDF
        ''' <summary>
        ''' One PDF document per HojaPDF. Guardar saves and disposes it, so the object cannot be
        ''' reused after saving.
        ''' </summary>
        Public Doc As New PdfDocument
        ''' <summary>
        ''' Drawing surface of the current (last added) page. It is replaced and the previous one
        ''' disposed on each NuevaPagina.
        ''' </summary>
        Public Gfx As XGraphics
        ''' <summary>
        ''' Current vertical position in points from the top of the page. Drawing methods do not
        ''' advance it, so callers add each row's height themselves.
        ''' </summary>
        Public Y As Double
        ''' <summary>
        ''' Page size in points, set by NuevaPagina. Letter is 612×792 portrait or 792×612
        ''' landscape, so these are only meaningful once a page exists.
        ''' </summary>
        Public Ancho, Alto As Double
        ''' <summary>
        ''' Margin in points on all four sides (72 points per inch, so half an inch).
        ''' </summary>
        Public Const Margen As Double = 36
        ''' <summary>
        ''' Optional callback run at the top of every new page. It draws the header and must leave Y
        ''' below what it drew.
        ''' </summary>
        Public Encabezado As Action(Of HojaPDF)
        Private boVertical As Boolean
        Private iPagina As Integer

        Public Sub New(sTitulo As String, boVert As Boolean)
            Doc.Info.Title = sTitulo
            Doc.Info.Creator = "ZenroRel"
            boVertical = boVert
        End Sub
        Public ReadOnly Property AnchoUtil As Double
            Get
                ' Width between margins: 612 − 72 = 540 in portrait, 792 − 72 = 720 in landscape.
                Return Ancho - 2 * Margen
            End Get
        End Property
        Public Sub NuevaPagina()
            ' The previous page's graphics are disposed before moving on, so only the newest page
            ' can be drawn on through Gfx.
            If Gfx IsNot Nothing Then Gfx.Dispose()
            Dim oPagina As PdfPage = Doc.AddPage()
            oPagina.Size = PdfSharp.PageSize.Letter
            oPagina.Orientation = If(boVertical, PdfSharp.PageOrientation.Portrait, PdfSharp.PageOrientation.Landscape)
            Gfx = XGraphics.FromPdfPage(oPagina)
            ' Ancho and Alto are refreshed from the page just added, after size and orientation
            ' have been set.
            Ancho = oPagina.Width.Point : Alto = oPagina.Height.Point
            iPagina += 1
            ' The page number sits inside the bottom margin, right-aligned; in portrait its box
            ' starts at 792 − 36 + 8 = 764.
            Gfx.DrawString("Página " & iPagina, pfPDF_Fuente("Arial", 7), XBrushes.Gray, New XRect(Margen, Alto - Margen + 8, AnchoUtil, 10), XStringFormats.TopRight)
            ' Y resets to the top margin before the header callback runs, so the header always
            ' starts at the same place.
            Y = Margen
            If Encabezado IsNot Nothing Then Encabezado(Me)
        End Sub
        ''' <summary>Pasa a otra página si no caben dAlto puntos más.</summary>
        Public Sub Espacio(dAlto As Double)
            ' Also creates the first page when none exists yet. For example, with portrait height
            ' 792, Y = 750 and dAlto = 11, 761 > 756 and a new page starts.
            If Gfx Is Nothing OrElse Y + dAlto > Alto - Margen Then NuevaPagina()
        End Sub
        Public Sub Texto(sTexto As String, dX As Double, dAncho As Double, oFuente As XFont, oFormato As XStringFormat, Optional dAltoR As Double = 0)
            ' A zero height means one line of the given font.
            If dAltoR = 0 Then dAltoR = oFuente.GetHeight()
            ' The text is cut to one line with an ellipsis so it never spills into the next
            ' column. Y is not changed.
            Gfx.DrawString(pfPDF_Ajustar(Gfx, sTexto, oFuente, dAncho), oFuente, XBrushes.Black, New XRect(dX, Y, dAncho, dAltoR), oFormato)
        End Sub
        ''' <summary>Texto de varios renglones en el ancho indicado; devuelve el alto ocupado.</summary>
        Public Function Parrafo(sTexto As String, dX As Double, dAncho As Double, oFuente As XFont) As Double
            ' The height comes from pfPDF_Renglones' own word-wrapping count times the font's line
            ' height, so callers can lay out before or after drawing. Empty text gives 0 and draws
            ' nothing.
            Dim dAltoP As Double = pfPDF_Renglones(Gfx, sTexto, oFuente, dAncho) * oFuente.GetHeight()
            If dAltoP > 0 Then
                Dim tf As New XTextFormatter(Gfx)
                ' XTextFormatter does the actual wrapping inside the rectangle; the extra point
                ' gives slack so the last counted line fits in the box.
                tf.DrawString(sTexto, oFuente, XBrushes.Black, New XRect(dX, Y, dAncho, dAltoP + 1))
            End If
            Return dAltoP
        End Function
        Public Sub Linea(Optional dGrosor As Double = 0.5)
            ' Draws across the full width between margins at the current Y without moving Y.
            Gfx.DrawLine(New XPen(XColors.Black, dGrosor), Margen, Y, Ancho - Margen, Y)
        End Sub
        Public Sub Guardar(sArchivo As String)
            ' Ensures the saved document has at least one page.
            If Gfx Is Nothing Then NuevaPagina()
            ' The open graphics of the last page are disposed before saving, then the document
            ' itself is disposed.
            Gfx.Dispose()
            Doc.Save(sArchivo)
            Doc.Dispose()
        End Sub
    End Class

    ''' <summary>Recorta el texto con "…" para que quepa en un renglón del ancho indicado.</summary>
    Private Function pfPDF_Ajustar(gfx As XGraphics, sTexto As String, oFuente As XFont, dAncho As Double) As String
        ' Nothing gives an empty string so DrawString always receives text.
        If sTexto Is Nothing Then Return ""
        ' Line breaks are flattened first: CR is dropped and LF becomes a space, so multi-line
        ' text is measured as one line.
        sTexto = sTexto.Replace(vbCr, "").Replace(vbLf, " ")
        If gfx.MeasureString(sTexto, oFuente).Width <= dAncho Then Return sTexto
        ' Removes one character at a time from the end until the text plus the ellipsis fits. At
        ' least one character is always kept, even when that still overflows.
        Do While sTexto.Length > 1 AndAlso gfx.MeasureString(sTexto & "…", oFuente).Width > dAncho
            sTexto = sTexto.Substring(0, sTexto.Length - 1)
        Loop
        Return sTexto & "…"
    End Function

    ''' <summary>Cuántos renglones ocupa el texto al repartir sus palabras en el ancho indicado.</summary>
    Private Function pfPDF_Renglones(gfx As XGraphics, sTexto As String, oFuente As XFont, dAncho As Double) As Integer
        ' Empty or Nothing counts as zero lines, which is what makes Parrafo draw nothing and
        ' return 0.
        If String.IsNullOrEmpty(sTexto) Then Return 0
        Dim iRenglones As Integer = 0
        ' Each LF-separated paragraph starts a new line, so "a\n\nb" counts three lines, including
        ' the empty middle one.
        For Each sParrafo As String In sTexto.Replace(vbCr, "").Split(CChar(vbLf))
            Dim sRenglon As String = ""
            iRenglones += 1
            For Each sPalabra As String In sParrafo.Split(" "c)
                ' Greedy fill: a word joins the current line if the joined text fits; otherwise it
                ' opens a new line. The first word of a line is never moved.
                Dim sPrueba As String = If(sRenglon = "", sPalabra, sRenglon & " " & sPalabra)
                If sRenglon <> "" AndAlso gfx.MeasureString(sPrueba, oFuente).Width > dAncho Then
                    iRenglones += 1 : sRenglon = sPalabra
                Else
                    sRenglon = sPrueba
                End If
                ' Una palabra más ancha que el renglón (p. ej. un sello digital) se parte por caracteres
                Do While gfx.MeasureString(sRenglon, oFuente).Width > dAncho AndAlso sRenglon.Length > 1
                    ' Finds the longest prefix that fits, counts it as a finished line, and keeps
                    ' the rest as the current line. A word three widths long adds two lines, and
                    ' its last third stays open for the next words.
                    Dim iCar As Integer = sRenglon.Length
                    ' iCar never drops below 1, so each pass removes at least one character and
                    ' the loop ends.
                    Do While iCar > 1 AndAlso gfx.MeasureString(sRenglon.Substring(0, iCar), oFuente).Width > dAncho : iCar -= 1 : Loop
                    sRenglon = sRenglon.Substring(iCar) : iRenglones += 1
                Loop
            Next
        Next
        Return iRenglones
    End Function

    ''' <summary>Carpeta y nombre para un PDF sin ruta indicada: dCarpeta (o la temporal) + nombre sin caracteres inválidos.</summary>
    Private Function pfPDF_Ruta(sCarpeta As String, sNombre As String) As String
        ' An empty or nonexistent folder falls back to the system temporary folder.
        If sCarpeta = "" OrElse Not Directory.Exists(sCarpeta) Then sCarpeta = Path.GetTempPath()
        For Each c As Char In Path.GetInvalidFileNameChars()
            ' Each character that is invalid in a file name becomes "_", so a "/" in a title does
            ' not create a subfolder.
            sNombre = sNombre.Replace(c, "_"c)
        Next
        Return Path.Combine(sCarpeta, sNombre & ".pdf")
    End Function
#End Region

#Region "Póliza"
    ''' <summary>
    ''' Crea el PDF de la póliza lIdPoliza (encabezado de la empresa, movimientos, sumas, elaboró y firmas). Con sArchivo vacío
    ''' el archivo va a la carpeta PDF junto al archivo del ejercicio y sArchivo devuelve la ruta. lb muestra el avance.
    ''' Devuelve True si hubo error.
    ''' </summary>
    Public Function pfPDF_Poliza(ByRef sArchivo As String, lIdPoliza As Long, boAbrir As Boolean, lb As Label) As Boolean
        ' Generic message used by the catch below for any unexpected failure while building the
        ' file.
        Dim sMsj As String = "Error al crear el archivo PDF de la póliza"
        Try
            If lb IsNot Nothing Then lb.Text = "Creando el archivo PDF de la póliza..." : lb.Refresh()
            Dim dsPol As New DataSet
            ' The LEFT JOIN keeps the policy even when its type code has no row in Poliza_Tipos;
            ' Tipo is then null and the code is printed instead.
            Dim adp As New OleDb.OleDbDataAdapter("SELECT Poliza.*, Poliza_Tipos.Tipo FROM Poliza LEFT JOIN Poliza_Tipos ON Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza WHERE (Poliza.IdPoliza = ?)", cnnEMA)
            adp.SelectCommand.Parameters.AddWithValue("?", lIdPoliza)
            adp.Fill(dsPol, "Poliza")
            ' A missing policy counts as an error (True) after telling the user.
            If dsPol.Tables("Poliza").Rows.Count = 0 Then
                MsgBox("La póliza no existe", MsgBoxStyle.Information, "PDF de la póliza")
                Return True
            End If
            Dim drPol As DataRow = dsPol.Tables("Poliza").Rows(0)
            ' Movements are read in IdMovPoliza order, which is the order they are printed in.
            adp = New OleDb.OleDbDataAdapter("SELECT Poliza_Movimiento.*, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta FROM Poliza_Movimiento LEFT JOIN Catalogo_Cuentas ON Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta WHERE (Poliza_Movimiento.IdPoliza = ?) ORDER BY Poliza_Movimiento.IdMovPoliza", cnnEMA)
            adp.SelectCommand.Parameters.AddWithValue("?", lIdPoliza)
            adp.Fill(dsPol, "Movs")

            ' Datos de la empresa
            Dim sEmpresa As String = "", sRFC As String = "", sDomicilio As String = ""
            Dim adpEM As OleDb.OleDbDataAdapter = Nothing, dsEM As DataSet = Nothing
            ' The code treats a False result from pfrEM_DataSet as success. A failed or empty
            ' company read just leaves name, RFC and address blank.
            If Not pfrEM_DataSet(adpEM, dsEM) AndAlso dsEM.Tables("Empresa").Rows.Count > 0 Then
                Dim drEM As DataRow = dsEM.Tables("Empresa").Rows(0)
                sEmpresa = drEM("NombreEmp").ToString : sRFC = drEM("RFC").ToString
                ' Any failure building the address is ignored, and the header is printed without
                ' it.
                Try
                    sDomicilio = pfrConta_Domicilio(drEM, 2, 0)
                Catch
                End Try
            End If

            Dim sTipo As String = If(IsDBNull(drPol("Tipo")), drPol("TipoPoliza").ToString, drPol("Tipo").ToString)
            Dim fPoliza As Date = CDate(drPol("FechaPoliza"))
            Dim sTitulo As String = "Póliza de " & sTipo & " Núm. " & drPol("NumPoliza").ToString
            ' With no path given, the file goes to a "PDF" folder beside the database file.
            ' Backslashes are turned into the platform separator so the path also works outside
            ' Windows.
            If sArchivo = "" Then
                Dim sCarpeta As String = ""
                If AP_DBu_EMA <> "" Then
                    sCarpeta = Path.Combine(Path.GetDirectoryName(AP_DBu_EMA.Replace("\"c, Path.DirectorySeparatorChar)), "PDF")
                    Directory.CreateDirectory(sCarpeta)
                End If
                ' The name joins type, number and the policy's year and month, so the same policy
                ' overwrites its earlier PDF.
                sArchivo = pfPDF_Ruta(sCarpeta, "Poliza " & sTipo & " " & drPol("NumPoliza").ToString & " " & Format(fPoliza, "yyyy-MM"))
            End If

            Dim fTit As XFont = pfPDF_Fuente("Arial", 12, True), fNeg As XFont = pfPDF_Fuente("Arial", 8, True), fNor As XFont = pfPDF_Fuente("Arial", 8)
            ' Columnas: cuenta, nombre, concepto, debe, haber
            Dim aX() As Double = {0, 80, 230, 380, 456}, aAncho() As Double = {78, 148, 148, 74, 76}
            Dim hoja As New HojaPDF(sTitulo, True)
            ' The header runs on every page through NuevaPagina, so company data, title, concept
            ' and column titles repeat on each page. It captures the variables above.
            hoja.Encabezado = Sub(h As HojaPDF)
                                  h.Texto(sEmpresa, HojaPDF.Margen, h.AnchoUtil, fTit, XStringFormats.TopCenter) : h.Y += 15
                                  h.Texto("RFC: " & sRFC, HojaPDF.Margen, h.AnchoUtil, fNor, XStringFormats.TopCenter) : h.Y += 10
                                  ' The address is centred by narrowing its box by 100 points on
                                  ' each side.
                                  If sDomicilio <> "" Then h.Y += h.Parrafo(sDomicilio, HojaPDF.Margen + 100, h.AnchoUtil - 200, fNor)
                                  h.Y += 6
                                  h.Texto(sTitulo, HojaPDF.Margen, h.AnchoUtil, pfPDF_Fuente("Arial", 11, True), XStringFormats.TopLeft)
                                  ' Title and date share one line, left and right aligned, before
                                  ' Y moves down.
                                  h.Texto("Fecha: " & pffFecha(fPoliza, "FSL", True), HojaPDF.Margen, h.AnchoUtil, fNor, XStringFormats.TopRight) : h.Y += 14
                                  h.Y += h.Parrafo("Concepto: " & drPol("Concepto").ToString, HojaPDF.Margen, h.AnchoUtil, fNor) + 4
                                  h.Linea(1) : h.Y += 2
                                  Dim aTit() As String = {"Cuenta", "Nombre de la cuenta", "Concepto", "Debe", "Haber"}
                                  For i As Integer = 0 To 4
                                      ' Debe and Haber titles (indexes 3 and 4) are right-aligned
                                      ' to sit over the amounts.
                                      h.Texto(aTit(i), HojaPDF.Margen + aX(i), aAncho(i), fNeg, If(i > 2, XStringFormats.TopRight, XStringFormats.TopLeft))
                                  Next
                                  h.Y += 11 : h.Linea() : h.Y += 3
                              End Sub
            ' The first page is created only after the header is set, so page one gets the header
            ' too.
            hoja.NuevaPagina()

            Dim dDebe As Double = 0, dHaber As Double = 0, iMov As Integer = 0
            For Each drMov As DataRow In dsPol.Tables("Movs").Rows
                ' Los movimientos sin cuenta son renglones reciclados (en ceros)
                If IsDBNull(drMov("NumCta")) Then Continue For
                iMov += 1
                If lb IsNot Nothing Then lb.Text = "Creando el archivo PDF, movimiento " & iMov : lb.Refresh()
                ' A null Debe or Haber counts as zero; only non-zero amounts are printed.
                Dim dMovD As Double = If(IsDBNull(drMov("Debe")), 0, CDbl(drMov("Debe")))
                Dim dMovH As Double = If(IsDBNull(drMov("Haber")), 0, CDbl(drMov("Haber")))
                ' The totals include only printed movements, so they match the rows on the page
                ' and the count shown in the sums line.
                dDebe += dMovD : dHaber += dMovH
                ' Each row is 11 points high; when it does not fit, a new page starts and its
                ' header repeats.
                hoja.Espacio(11)
                hoja.Texto(drMov("NumCta").ToString, HojaPDF.Margen + aX(0), aAncho(0), fNor, XStringFormats.TopLeft)
                hoja.Texto(drMov("NomCta").ToString, HojaPDF.Margen + aX(1), aAncho(1), fNor, XStringFormats.TopLeft)
                hoja.Texto(drMov("Concepto").ToString, HojaPDF.Margen + aX(2), aAncho(2), fNor, XStringFormats.TopLeft)
                If dMovD <> 0 Then hoja.Texto(Format(dMovD, "#,##0.00"), HojaPDF.Margen + aX(3), aAncho(3), fNor, XStringFormats.TopRight)
                If dMovH <> 0 Then hoja.Texto(Format(dMovH, "#,##0.00"), HojaPDF.Margen + aX(4), aAncho(4), fNor, XStringFormats.TopRight)
                hoja.Y += 11
            Next
            ' Reserves room for the sums, "Elaboró" and the signature lines together: 3 + 16 + 50
            ' plus the text rows. These lines never pass Espacio again, so the block never splits
            ' across pages.
            hoja.Espacio(90)
            hoja.Linea() : hoja.Y += 3
            hoja.Texto("Sumas iguales (" & iMov & " movimientos)", HojaPDF.Margen + aX(1), 300, fNeg, XStringFormats.TopLeft)
            hoja.Texto(Format(dDebe, "#,##0.00"), HojaPDF.Margen + aX(3), aAncho(3), fNeg, XStringFormats.TopRight)
            hoja.Texto(Format(dHaber, "#,##0.00"), HojaPDF.Margen + aX(4), aAncho(4), fNeg, XStringFormats.TopRight)
            hoja.Y += 16

            ' Elaboró
            Dim sElaboro As String = ""
            Try
                Dim boUs1, boUs2 As Boolean, sUs As String = ""
                ' The name lookup's extra outputs are not used. Any failure leaves sElaboro empty,
                ' and the date below can still be appended.
                If Not IsDBNull(drPol("IdUsuarioAlta")) Then sElaboro = pfrUS_Nombre(CLng(drPol("IdUsuarioAlta")), boUs1, boUs2, sUs)
            Catch
            End Try
            ' Dates up to year 1900 are skipped, so placeholder dates do not appear.
            If Not IsDBNull(drPol("FechaRegistro")) AndAlso CDate(drPol("FechaRegistro")).Year > 1900 Then sElaboro &= ", " & pffFecha(CDate(drPol("FechaRegistro")), "FSL", True)
            hoja.Texto("Elaboró: " & sElaboro, HojaPDF.Margen, hoja.AnchoUtil, fNor, XStringFormats.TopLeft)
            hoja.Y += 50
            Dim aFirmas() As String = {"Elaboró", "Revisó", "Autorizó"}
            For i As Integer = 0 To 2
                ' Three equal thirds, each inset 15 points on both sides. With 540 points of
                ' width, the lines are 150 points long and start at 51, 231 and 411.
                Dim dX As Double = HojaPDF.Margen + i * hoja.AnchoUtil / 3 + 15
                hoja.Gfx.DrawLine(XPens.Black, dX, hoja.Y, dX + hoja.AnchoUtil / 3 - 30, hoja.Y)
                ' Y moves down 2 points for the label and back up, so all three signatures share
                ' the same line height.
                hoja.Y += 2
                hoja.Texto(aFirmas(i), dX, hoja.AnchoUtil / 3 - 30, fNor, XStringFormats.TopCenter)
                hoja.Y -= 2
            Next
            hoja.Guardar(sArchivo)
            dsPol.Dispose()

            ' On success the label shows the final path, which the caller also gets back through
            ' sArchivo.
            If lb IsNot Nothing Then lb.Text = "PDF: " & sArchivo : lb.Refresh()
            If boAbrir Then pfw_Archivo_PDF_Abrir(sArchivo)
            Return False
        Catch ex As Exception
            MsgBox(sMsj & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.Critical, "PDF de la póliza")
            Return True
        End Try
    End Function
#End Region

#Region "Impresión de pantalla"
    ''' <summary>
    ''' Imprime los objetos de pantalla que arma pfPDF_Objetos (texto||x||y||ancho||alto||fuente||tamaño||negritas||color letra||
    ''' color fondo||borde||alineación X||alineación Y) a escala en hojas carta (vertical u horizontal). La impresión se
    ''' entrega como PDF en la carpeta temporal y se abre con el visor, desde donde se manda a la impresora.
    ''' Devuelve True si hubo error.
    ''' </summary>
    Public Function pfPDF_Impresion(sTitulo As String, aObjetos() As String, boVertical As Boolean) As Boolean
        Try
            Dim hoja As New HojaPDF(sTitulo, boVertical)
            hoja.NuevaPagina()
            ' Starts at 1 so the division below never divides by zero when no object is valid.
            Dim dDerecha As Double = 1
            For Each sObjeto As String In aObjetos
                Dim a() As String = Split(sObjeto, "||")
                ' Only entries with at least 13 "||" fields count. The right edge is the largest x
                ' + width in pixels.
                If UBound(a) >= 12 Then dDerecha = Math.Max(dDerecha, Val(a(1)) + Val(a(3)))
            Next
            ' Pixeles a puntos (0.75) salvo que no quepa en el ancho de la hoja
            Dim dEscala As Double = Math.Min(0.75, hoja.AnchoUtil / dDerecha)
            ' Usable page height: 792 − 72 = 720 points in portrait, 612 − 72 = 540 in landscape.
            Dim dAltoHoja As Double = hoja.Alto - 2 * HojaPDF.Margen
            ' Graphics are kept by page index so an object can go to any page according to its
            ' vertical position.
            Dim aPaginas As New List(Of XGraphics) From {hoja.Gfx}
            For Each sObjeto As String In aObjetos
                Dim a() As String = Split(sObjeto, "||")
                If UBound(a) < 12 Then Continue For
                Dim dY As Double = Val(a(2)) * dEscala
                ' Example: y = 1500 pixels at scale 0.54 gives 810 points, which is page index 1
                ' (810/720). It is drawn at 36 + 810 − 720 = 126.
                Dim iPag As Integer = CInt(Math.Floor(dY / dAltoHoja))
                ' Pages are added until the target index exists, so an object far down creates any
                ' empty pages before it.
                Do While aPaginas.Count <= iPag
                    hoja.NuevaPagina() : aPaginas.Add(hoja.Gfx)
                Loop
                Dim gfx As XGraphics = aPaginas(iPag)
                Dim r As New XRect(HojaPDF.Margen + Val(a(1)) * dEscala, HojaPDF.Margen + dY - iPag * dAltoHoja, Val(a(3)) * dEscala, Val(a(4)) * dEscala)
                ' Colours are ARGB integers. Alpha 0 means no background is filled.
                Dim cFondo As XColor = XColor.FromArgb(CInt(Val(a(9))))
                If cFondo.A > 0 Then gfx.DrawRectangle(New XSolidBrush(cFondo), r)
                ' Border flag "1" draws a thin grey outline.
                If a(10) = "1" Then gfx.DrawRectangle(New XPen(XColors.Gray, 0.5), r)
                ' The size follows the same scale as the layout: at 0.75 it is unchanged, and a
                ' 10-point font at 0.54 becomes 7.2. It never goes below 4. Bold is the string
                ' "-1".
                Dim oFuente As XFont = pfPDF_Fuente(a(5), Math.Max(4, Val(a(6)) * dEscala / 0.75), a(7) = "-1")
                Dim oFormato As New XStringFormat With {.LineAlignment = XLineAlignment.Center}
                ' "1"/"256" align left, "2"/"512" centre, and every other value aligns right.
                Select Case a(11)
                    Case "1", "256" : oFormato.Alignment = XStringAlignment.Near
                    Case "2", "512" : oFormato.Alignment = XStringAlignment.Center
                    Case Else : oFormato.Alignment = XStringAlignment.Far
                End Select
                Dim brLetra As New XSolidBrush(XColor.FromArgb(CInt(Val(a(8)))))
                ' The text box is inset 1.5 points on each side and kept at least 1 point wide.
                Dim rTexto As New XRect(r.X + 1.5, r.Y, Math.Max(1, r.Width - 3), r.Height)
                ' Multi-line or overflowing text is wrapped by XTextFormatter, which ignores
                ' oFormato. Short single-line text is drawn vertically centred with the chosen
                ' alignment.
                If a(0).Contains(vbLf) OrElse gfx.MeasureString(a(0), oFuente).Width > rTexto.Width Then
                    Dim tf As New XTextFormatter(gfx)
                    tf.DrawString(a(0), oFuente, brLetra, rTexto)
                Else
                    gfx.DrawString(a(0), oFuente, brLetra, rTexto, oFormato)
                End If
            Next
            ' The timestamp in the name gives a new file for each print instead of overwriting an
            ' earlier one.
            Dim sArchivo As String = pfPDF_Ruta("", sTitulo & " " & Format(Now, "yyyyMMdd_HHmmss"))
            For Each gfx As XGraphics In aPaginas
                ' Only the current page's graphics stay open here, because Guardar disposes that
                ' one itself.
                If gfx IsNot hoja.Gfx Then gfx.Dispose()
            Next
            hoja.Guardar(sArchivo)
            pfw_Archivo_PDF_Abrir(sArchivo)
            Return False
        Catch ex As Exception
            MsgBox("Error al crear la impresión" & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.Critical, sTitulo)
            Return True
        End Try
    End Function
#End Region

#Region "CFDI"
    ''' <summary>Atributo de un nodo CFDI, con la forma 3.3/4.0 (Total) o la 3.2 (total).</summary>
    Private Function pfPDF_Atrib(xmlNodo As XmlNode, sCampo As String) As String
        ' A missing node gives "", so optional CFDI sections print empty fields instead of
        ' failing.
        If xmlNodo Is Nothing Then Return ""
        Dim sValor As String = pfXML_ValorAtributo(xmlNodo, sCampo)
        ' Retries with the first letter lower-cased, e.g. "Total" then "total", so both attribute
        ' spellings are read.
        If sValor = "" Then sValor = pfXML_ValorAtributo(xmlNodo, LCase(Left(sCampo, 1)) & Mid(sCampo, 2))
        Return sValor
    End Function

    ''' <summary>
    ''' Crea la representación impresa (PDF) del CFDI sArchivoXML en sArchivoPDF: emisor, receptor, datos del comprobante,
    ''' conceptos, impuestos, total con letra, sellos y código QR de verificación del SAT. Devuelve True si hubo error.
    ''' </summary>
    Public Function pfPDF_CreaFactura(sArchivoXML As String, sArchivoPDF As String, sTitulo As String) As Boolean
        Try
            Dim xml As New XmlDocument
            xml.Load(sArchivoXML)
            ' Searches by local name anywhere in the document, so namespace prefixes do not matter
            ' and the first match wins.
            Dim fnNodo = Function(sNombre As String) xml.SelectSingleNode("//*[local-name()='" & sNombre & "']")
            Dim nComp As XmlNode = xml.DocumentElement, nEmisor As XmlNode = fnNodo("Emisor"), nReceptor As XmlNode = fnNodo("Receptor")
            Dim nTimbre As XmlNode = fnNodo("TimbreFiscalDigital")
            ' Total is kept because it is used three times: in the totals, in the amount in words
            ' and in the QR data.
            Dim sTotal As String = pfPDF_Atrib(nComp, "Total")

            Dim fTit As XFont = pfPDF_Fuente("Arial", 11, True), fNeg As XFont = pfPDF_Fuente("Arial", 7.5, True)
            Dim fNor As XFont = pfPDF_Fuente("Arial", 7.5), fChica As XFont = pfPDF_Fuente("Arial", 5.5)
            Dim hoja As New HojaPDF(sTitulo, True)
            hoja.NuevaPagina()
            Dim dM As Double = HojaPDF.Margen, dMitad As Double = hoja.AnchoUtil / 2
            hoja.Texto(sTitulo, dM, hoja.AnchoUtil, fTit, XStringFormats.TopCenter) : hoja.Y += 18

            ' Emisor (izquierda) y datos del comprobante (derecha)
            Dim dY0 As Double = hoja.Y
            ' Emitter lines are joined with LF so Parrafo breaks them as separate lines.
            Dim sEmisor As String = pfPDF_Atrib(nEmisor, "Nombre") & vbLf & "RFC: " & pfPDF_Atrib(nEmisor, "Rfc")
            If pfPDF_Atrib(nEmisor, "RegimenFiscal") <> "" Then sEmisor &= vbLf & "Régimen fiscal: " & pfPDF_Atrib(nEmisor, "RegimenFiscal")
            Dim nDomE As XmlNode = fnNodo("DomicilioFiscal")
            ' The address is added only when the document has a DomicilioFiscal node.
            If nDomE IsNot Nothing Then sEmisor &= vbLf & pfrEF_Domicilio(nDomE, 2, 0)
            hoja.Texto("Emisor", dM, dMitad, fNeg, XStringFormats.TopLeft) : hoja.Y += 10
            ' Emitter and voucher data share a top (dY0). Each Parrafo returns its height and Y is
            ' reset between them.
            Dim dAltoE As Double = hoja.Parrafo(sEmisor, dM, dMitad - 10, fNor)
            hoja.Y = dY0
            Dim sDatos As String = "Serie y folio: " & pfPDF_Atrib(nComp, "Serie") & " " & pfPDF_Atrib(nComp, "Folio") & vbLf &
                "Fecha: " & pfPDF_Atrib(nComp, "Fecha") & vbLf &
                "Tipo de comprobante: " & pfPDF_Atrib(nComp, "TipoDeComprobante") & vbLf &
                "Lugar de expedición: " & pfPDF_Atrib(nComp, "LugarExpedicion") & vbLf &
                "Folio fiscal: " & pfPDF_Atrib(nTimbre, "UUID") & vbLf &
                "Certificado del emisor: " & pfPDF_Atrib(nComp, "NoCertificado") & vbLf &
                "Certificado del SAT: " & pfPDF_Atrib(nTimbre, "NoCertificadoSAT") & vbLf &
                "Fecha de certificación: " & pfPDF_Atrib(nTimbre, "FechaTimbrado")
            hoja.Texto("Comprobante", dM + dMitad, dMitad, fNeg, XStringFormats.TopLeft) : hoja.Y += 10
            Dim dAltoD As Double = hoja.Parrafo(sDatos, dM + dMitad, dMitad, fNor)
            ' Continues below the taller of the two columns: 10 points of titles plus the larger
            ' height plus 6.
            hoja.Y = dY0 + 10 + Math.Max(dAltoE, dAltoD) + 6

            ' Receptor
            Dim sReceptor As String = pfPDF_Atrib(nReceptor, "Nombre") & vbLf & "RFC: " & pfPDF_Atrib(nReceptor, "Rfc")
            ' These optional receptor fields go on the RFC line separated by spaces, only when
            ' present.
            If pfPDF_Atrib(nReceptor, "UsoCFDI") <> "" Then sReceptor &= "     Uso del CFDI: " & pfPDF_Atrib(nReceptor, "UsoCFDI")
            If pfPDF_Atrib(nReceptor, "DomicilioFiscalReceptor") <> "" Then sReceptor &= "     C.P.: " & pfPDF_Atrib(nReceptor, "DomicilioFiscalReceptor")
            If pfPDF_Atrib(nReceptor, "RegimenFiscalReceptor") <> "" Then sReceptor &= "     Régimen fiscal: " & pfPDF_Atrib(nReceptor, "RegimenFiscalReceptor")
            ' The first "Domicilio" element anywhere in the file is used as the receptor address.
            Dim nDomR As XmlNode = fnNodo("Domicilio")
            If nDomR IsNot Nothing Then sReceptor &= vbLf & pfrEF_Domicilio(nDomR, 2, 0)
            hoja.Linea() : hoja.Y += 2
            hoja.Texto("Receptor", dM, dMitad, fNeg, XStringFormats.TopLeft) : hoja.Y += 10
            hoja.Y += hoja.Parrafo(sReceptor, dM, hoja.AnchoUtil, fNor) + 6

            ' Conceptos: cantidad, clave, unidad, descripción, valor unitario, importe
            Dim aX() As Double = {0, 45, 110, 160, 390, 462}, aAncho() As Double = {43, 63, 48, 228, 70, 78}
            Dim aTit() As String = {"Cantidad", "Clave", "Unidad", "Descripción", "Valor unitario", "Importe"}
            hoja.Linea(1) : hoja.Y += 2
            For i As Integer = 0 To 5
                ' Quantity and the two money columns (indexes 0, 4 and 5) are right-aligned; the
                ' rest are left-aligned.
                hoja.Texto(aTit(i), dM + aX(i), aAncho(i), fNeg, If(i > 3 Or i = 0, XStringFormats.TopRight, XStringFormats.TopLeft))
            Next
            hoja.Y += 10 : hoja.Linea() : hoja.Y += 3
            For Each nConcepto As XmlNode In xml.SelectNodes("//*[local-name()='Concepto']")
                Dim sDesc As String = pfPDF_Atrib(nConcepto, "Descripcion")
                ' Row height is the description's wrapped height, never less than one line. Every
                ' cell is drawn at the row's top Y.
                Dim dAltoC As Double = Math.Max(fNor.GetHeight(), pfPDF_Renglones(hoja.Gfx, sDesc, fNor, aAncho(3)) * fNor.GetHeight())
                ' Space is checked for the whole row, so a concept is never split across pages. No
                ' header is set, so later pages carry no column titles.
                hoja.Espacio(dAltoC + 2)
                hoja.Texto(pfPDF_Atrib(nConcepto, "Cantidad"), dM + aX(0), aAncho(0), fNor, XStringFormats.TopRight)
                hoja.Texto(pfPDF_Atrib(nConcepto, "ClaveProdServ"), dM + aX(1), aAncho(1), fNor, XStringFormats.TopLeft)
                ' ClaveUnidad is preferred, with Unidad as the fallback.
                hoja.Texto(If(pfPDF_Atrib(nConcepto, "ClaveUnidad") <> "", pfPDF_Atrib(nConcepto, "ClaveUnidad"), pfPDF_Atrib(nConcepto, "Unidad")), dM + aX(2), aAncho(2), fNor, XStringFormats.TopLeft)
                hoja.Parrafo(sDesc, dM + aX(3), aAncho(3), fNor)
                ' Val reads the XML number with a dot decimal; a missing value prints 0.00.
                hoja.Texto(Format(Val(pfPDF_Atrib(nConcepto, "ValorUnitario")), "#,##0.00"), dM + aX(4), aAncho(4), fNor, XStringFormats.TopRight)
                hoja.Texto(Format(Val(pfPDF_Atrib(nConcepto, "Importe")), "#,##0.00"), dM + aX(5), aAncho(5), fNor, XStringFormats.TopRight)
                hoja.Y += dAltoC + 2
            Next
            hoja.Linea() : hoja.Y += 4

            ' Totales
            Dim nImpuestos As XmlNode = xml.SelectSingleNode("/*/*[local-name()='Impuestos']")
            ' Subtotal and Total always appear; discount and tax rows are added only when their
            ' attributes exist.
            Dim aTot As New List(Of String()) From {New String() {"Subtotal", pfPDF_Atrib(nComp, "SubTotal")}}
            If pfPDF_Atrib(nComp, "Descuento") <> "" Then aTot.Add(New String() {"Descuento", pfPDF_Atrib(nComp, "Descuento")})
            If pfPDF_Atrib(nImpuestos, "TotalImpuestosTrasladados") <> "" Then aTot.Add(New String() {"Impuestos trasladados", pfPDF_Atrib(nImpuestos, "TotalImpuestosTrasladados")})
            If pfPDF_Atrib(nImpuestos, "TotalImpuestosRetenidos") <> "" Then aTot.Add(New String() {"Impuestos retenidos", pfPDF_Atrib(nImpuestos, "TotalImpuestosRetenidos")})
            aTot.Add(New String() {"Total", sTotal})
            ' Reserves 10 points per totals row plus 150 for the QR and seals, so the closing
            ' block starts on one page.
            hoja.Espacio(aTot.Count * 10 + 150)
            Dim dYTot As Double = hoja.Y
            For Each aLinea As String() In aTot
                ' Labels start 60 points left of the unit-value column (offset 330); amounts use
                ' the Importe column.
                hoja.Texto(aLinea(0), dM + aX(4) - 60, 130, If(aLinea(0) = "Total", fNeg, fNor), XStringFormats.TopLeft)
                hoja.Texto(Format(Val(aLinea(1)), "#,##0.00"), dM + aX(5), aAncho(5), If(aLinea(0) = "Total", fNeg, fNor), XStringFormats.TopRight)
                hoja.Y += 10
            Next
            ' Y returns to the top of the totals so the amount in words is drawn beside them on
            ' the left.
            hoja.Y = dYTot
            ' The second argument of CS_Cantidad_Letra is True only when the currency is "USD".
            Dim sPago As String = "Importe con letra: " & CS_Cantidad_Letra(Val(sTotal), pfPDF_Atrib(nComp, "Moneda") = "USD") & vbLf &
                "Moneda: " & pfPDF_Atrib(nComp, "Moneda") & "     Forma de pago: " & pfPDF_Atrib(nComp, "FormaPago") & "     Método de pago: " & pfPDF_Atrib(nComp, "MetodoPago")
            ' The words box is aX(4) − 70 = 320 points wide, ending before the totals labels at
            ' 330. Y moves below whichever block is taller, plus 8.
            hoja.Y = Math.Max(dYTot + aTot.Count * 10, dYTot + hoja.Parrafo(sPago, dM, aX(4) - 70, fNor)) + 8

            ' Código QR de verificación y sellos
            Dim sSello As String = pfPDF_Atrib(nComp, "Sello")
            ' The verification query joins UUID, both RFCs, the total and the last eight
            ' characters of the emitter's seal.
            Dim sQR As String = "https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx?id=" & pfPDF_Atrib(nTimbre, "UUID") &
                "&re=" & pfPDF_Atrib(nEmisor, "Rfc") & "&rr=" & pfPDF_Atrib(nReceptor, "Rfc") & "&tt=" & sTotal & "&fe=" & Right(sSello, 8)
            ' A unique temporary name keeps runs that overlap from sharing the image file.
            Dim sArchivoQR As String = Path.Combine(Path.GetTempPath(), "ZenroRel_QR_" & Guid.NewGuid().ToString("N") & ".png")
            Dim dXSellos As Double = dM
            ' A False result is treated as success. Only then is the 95-point image drawn, the
            ' temporary file deleted and the seals moved 102 points right (95 plus a 7-point gap).
            If Not pfQPR_Crea(sQR, sArchivoQR) Then
                Using img As XImage = XImage.FromFile(sArchivoQR)
                    hoja.Gfx.DrawImage(img, dM, hoja.Y, 95, 95)
                End Using
                File.Delete(sArchivoQR)
                dXSellos = dM + 102
            End If
            Dim dYSellos As Double = hoja.Y
            ' Each seal has a bold title and its text in the small font, wrapped to the right
            ' margin.
            For Each aSello As String() In {New String() {"Sello digital del CFDI", sSello}, New String() {"Sello digital del SAT", pfPDF_Atrib(nTimbre, "SelloSAT")}}
                hoja.Texto(aSello(0), dXSellos, 200, fNeg, XStringFormats.TopLeft) : hoja.Y += 9
                hoja.Y += hoja.Parrafo(aSello(1), dXSellos, hoja.Ancho - dM - dXSellos, fChica) + 4
            Next
            ' The footer stays at least 100 points below the start of the seals, so it clears the
            ' 95-point QR even when the seals are short.
            hoja.Y = Math.Max(hoja.Y, dYSellos + 100)
            hoja.Texto("Este documento es una representación impresa de un CFDI", dM, hoja.AnchoUtil, fNor, XStringFormats.TopCenter)
            hoja.Guardar(sArchivoPDF)
            pfw_Archivo_PDF_Abrir(sArchivoPDF)
            Return False
        Catch ex As Exception
            MsgBox("Error al crear el archivo PDF del CFDI" & vbCrLf & "Archivo: " & sArchivoXML & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.Critical, sTitulo)
            Return True
        End Try
    End Function
#End Region

#Region "Solicitud de registro"
    ''' <summary>
    ''' Crea el PDF de la solicitud de registro con los datos guardados en el registro de la aplicación (frmREG_Alta),
    ''' el código del servidor y la imagen del depósito. Con sArchivo vacío va a la carpeta de datos (o la temporal) y
    ''' sArchivo devuelve la ruta. Devuelve True si hubo error.
    ''' </summary>
    Public Function pfPDF_Solicitud(ByRef sArchivo As String, sArchivoDeposito As String, sCodServidor As String, boAbrir As Boolean) As Boolean
        Try
            ' The key is opened read-only. A missing key is reported and returns True without
            ' creating a file.
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", False)
            If regKey Is Nothing Then
                MsgBox("No se encontraron los datos del registro de la aplicación", MsgBoxStyle.Critical, "Solicitud de registro")
                Return True
            End If
            ' A missing value becomes "", and other value types are turned into strings.
            Dim fnValor = Function(sNombre As String) CStr(If(regKey.GetValue(sNombre), ""))
            ' The data folder path has its backslashes converted; pfPDF_Ruta falls back to the
            ' temporary folder when it does not exist.
            If sArchivo = "" Then sArchivo = pfPDF_Ruta(AP_DB_Ubicacion.Replace("\"c, Path.DirectorySeparatorChar), "Solicitud de registro ZenroRel " & fnValor("RFC"))

            Dim fNeg As XFont = pfPDF_Fuente("Arial", 9, True), fNor As XFont = pfPDF_Fuente("Arial", 9)
            Dim hoja As New HojaPDF("Solicitud de registro", True)
            hoja.NuevaPagina()
            Dim dM As Double = HojaPDF.Margen
            hoja.Texto("Solicitud de registro de ZenroRel 2026", dM, hoja.AnchoUtil, pfPDF_Fuente("Arial", 13, True), XStringFormats.TopCenter) : hoja.Y += 18
            hoja.Texto("Fecha: " & pffFecha(Now, "FSL", True), dM, hoja.AnchoUtil, fNor, XStringFormats.TopCenter) : hoja.Y += 18
            hoja.Linea(1) : hoja.Y += 6
            Dim aDatos(,) As String = {{"Código del servidor", sCodServidor}, {"Solicitud", fnValor("Solicitud")}, {"Fecha de solicitud", fnValor("FechaSolicitud")},
                {"Tipo de instalación", fnValor("TipoSeguridad")}, {"Fecha de instalación", fnValor("FechaInstalacion")},
                {"Registrado a", fnValor("RegistradoA")}, {"RFC", fnValor("RFC")},
                {"Domicilio", Trim(fnValor("Calle") & " " & fnValor("NoExt") & " " & fnValor("NoInt"))}, {"Colonia", fnValor("Colonia")},
                {"Municipio", fnValor("Municipio")}, {"Ciudad", fnValor("Ciudad")}, {"Estado", fnValor("Estado")}, {"Código postal", fnValor("CP")},
                {"Teléfono", fnValor("Telefono")}, {"Correo electrónico", fnValor("Correo")}, {"Contacto", fnValor("Contacto")}, {"Giro", fnValor("Giro")},
                {"Distribuidor", fnValor("Distribuidor")}, {"Forma de pago", fnValor("FormaDePago")}, {"Fecha de pago", fnValor("FechaFact")},
                {"Número de factura", fnValor("NumeroFact")}, {"Importe del depósito", fnValor("Deposito")}}
            ' Each row has a bold label 140 points wide and its value wrapped from 145 points.
            For i As Integer = 0 To aDatos.GetUpperBound(0)
                hoja.Texto(aDatos(i, 0) & ":", dM, 140, fNeg, XStringFormats.TopLeft)
                ' Rows are at least 13 points high, so empty values (Parrafo returns 0) still keep
                ' the spacing. A three-line value advances 3 line heights plus 2.
                hoja.Y += Math.Max(13, hoja.Parrafo(aDatos(i, 1), dM + 145, hoja.AnchoUtil - 145, fNor) + 2)
            Next
            If sArchivoDeposito <> "" AndAlso File.Exists(sArchivoDeposito) Then
                hoja.Y += 8
                hoja.Texto("Comprobante del depósito: " & Path.GetFileName(sArchivoDeposito), dM, hoja.AnchoUtil, fNeg, XStringFormats.TopLeft) : hoja.Y += 14
                Try
                    Using img As XImage = XImage.FromFile(sArchivoDeposito)
                        ' The scale fits both the page width and the height left below Y. Example:
                        ' an image 1080 points wide on 540 points of width gives 0.5.
                        Dim dEsc As Double = Math.Min(hoja.AnchoUtil / img.PointWidth, (hoja.Alto - dM - hoja.Y) / img.PointHeight)
                        ' Capping the scale at 1 keeps small images at their size instead of
                        ' enlarging them.
                        hoja.Gfx.DrawImage(img, dM, hoja.Y, img.PointWidth * Math.Min(1, dEsc), img.PointHeight * Math.Min(1, dEsc))
                    End Using
                Catch ex As Exception
                    ' A failed image is replaced by a note with the error, and the PDF is still
                    ' saved.
                    hoja.Texto("(No fue posible incluir la imagen: " & ex.Message & ")", dM, hoja.AnchoUtil, fNor, XStringFormats.TopLeft)
                End Try
            End If
            hoja.Guardar(sArchivo)
            If boAbrir Then pfw_Archivo_PDF_Abrir(sArchivo)
            Return False
        Catch ex As Exception
            MsgBox("Error al crear el archivo PDF de la solicitud" & vbCrLf & "Error: " & ex.Message, MsgBoxStyle.Critical, "Solicitud de registro")
            ' On failure the path is cleared so the caller does not receive the name of a file
            ' that was not written.
            sArchivo = ""
            Return True
        End Try
    End Function
#End Region
End Module

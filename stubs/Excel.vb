' Stand-in for Microsoft Excel (COM automation) over NPOI: CreateObject("Excel.Application") finds ExcelApplication by its
' ProgId, and the late-bound members the program uses (modExcel and modXML's importers) do the real work on an NPOI workbook (.xls/.xlsx).
' A workbook that the caller only shows (Visible = True) is saved in the temp folder and handed to pfw_Archivo_Abrir.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

<ComVisible(True), ProgId("Excel.Application")>
Public Class ExcelApplication
    Private mVisible As Boolean
    Friend Activo As ExcelWorkbook
    Friend Portapapeles As ExcelRange
    ''' <summary>
    ''' Only stored: nothing in this stub reads DisplayAlerts and no prompt is ever shown, whereas
    ''' Excel uses it to decide whether to ask.
    ''' </summary>
    Public Property DisplayAlerts As Boolean = True
    Public Property Selection As ExcelRange
    Public ReadOnly Property Workbooks As ExcelWorkbooks
    Public ReadOnly Property ActiveWindow As ExcelWindow

    Public Sub New()
        Workbooks = New ExcelWorkbooks(Me)
        ActiveWindow = New ExcelWindow(Me)
    End Sub
    Public Property Visible As Boolean
        Get
            Return mVisible
        End Get
        Set(value As Boolean)
            mVisible = value
            ' Only the workbook active at this moment is shown; one added later is not, unlike
            ' Excel, where every open workbook appears.
            If value AndAlso Activo IsNot Nothing Then Activo.Mostrar()
        End Set
    End Property
    Public ReadOnly Property ActiveWorkbook As ExcelWorkbook
        Get
            Return Activo
        End Get
    End Property
    ''' <summary>Todas las celdas de la hoja activa; Cells(renglón, columna) es la celda.</summary>
    Public ReadOnly Property Cells As ExcelRange
        Get
            Return New ExcelRange(Activo, 1, 1, ExcelRange.MaxRen, ExcelRange.MaxCol)
        End Get
    End Property
    Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As ExcelRange
        ' Through CStr only address strings work; Excel also takes Range objects, as in
        ' Range(Cells(1, 1), Cells(2, 3)).
        Dim r As ExcelRange = ExcelRange.Parse(Activo, CStr(Cell1))
        If Cell2 Is Nothing Then Return r
        Dim r2 As ExcelRange = ExcelRange.Parse(Activo, CStr(Cell2))
        Return New ExcelRange(Activo, Math.Min(r.R1, r2.R1), Math.Min(r.C1, r2.C1), Math.Max(r.R2, r2.R2), Math.Max(r.C2, r2.C2))
    End Function
    Public Function Rows(Index As Object) As ExcelRange
        Return New ExcelRange(Activo, CInt(Index), 1, CInt(Index), ExcelRange.MaxCol)
    End Function
    Public Function Columns(Index As Object) As ExcelRange
        If IsNumeric(Index) Then Return New ExcelRange(Activo, 1, CInt(Index), ExcelRange.MaxRen, CInt(Index))
        Return ExcelRange.Parse(Activo, CStr(Index))
    End Function
    ''' <summary>Cierra Excel: los libros no guardados se descartan.</summary>
    Public Sub Quit()
        Workbooks.Lista.Clear()
        Activo = Nothing
    End Sub
End Class

Public Class ExcelWindow
    Private App As ExcelApplication
    Friend Sub New(oApp As ExcelApplication)
        App = oApp
    End Sub
    Public Property DisplayGridLines As Boolean
        Get
            Return App.Activo Is Nothing OrElse App.Activo.Hoja.DisplayGridlines
        End Get
        Set(value As Boolean)
            If App.Activo IsNot Nothing Then App.Activo.Hoja.DisplayGridlines = value
        End Set
    End Property
End Class

Public Class ExcelWorkbooks
    Private App As ExcelApplication
    Friend Lista As New List(Of ExcelWorkbook)
    Private iLibros As Integer
    Friend Sub New(oApp As ExcelApplication)
        App = oApp
    End Sub
    Default Public ReadOnly Property Item(Index As Integer) As ExcelWorkbook
        Get
            Return Lista(Index - 1)
        End Get
    End Property
    Public ReadOnly Property Count As Integer
        Get
            Return Lista.Count
        End Get
    End Property
    Public Function Add(Optional Template As Object = Nothing) As ExcelWorkbook
        ' Template is ignored and the workbook is always .xlsx with one sheet, while Excel bases
        ' it on the template.
        Dim oLibro As New XSSFWorkbook()
        oLibro.CreateSheet("Hoja1")
        iLibros += 1
        Return Agregar(New ExcelWorkbook(App, oLibro, "Libro" & iLibros, ""))
    End Function
    Public Function Open(FileName As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing, Optional Format As Object = Nothing,
                         Optional Password As Object = Nothing, Optional WriteResPassword As Object = Nothing, Optional IgnoreReadOnlyRecommended As Object = Nothing) As ExcelWorkbook
        Dim oLibro As IWorkbook
        Using fs As New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            oLibro = WorkbookFactory.Create(fs)
        End Using
        Return Agregar(New ExcelWorkbook(App, oLibro, Path.GetFileName(FileName), FileName))
    End Function
    Private Function Agregar(oLibro As ExcelWorkbook) As ExcelWorkbook
        Lista.Add(oLibro)
        App.Activo = oLibro
        Return oLibro
    End Function
    Public Sub Close()
        Lista.Clear()
        App.Activo = Nothing
    End Sub
End Class

Public Class ExcelWorkbook
    Friend App As ExcelApplication
    Friend Libro As IWorkbook
    Friend Archivo As String
    Private boMostrado As Boolean
    Public Property Name As String
    Friend ReadOnly Property Hoja As ISheet
        Get
            Return Libro.GetSheetAt(Libro.ActiveSheetIndex)
        End Get
    End Property

    Friend Sub New(oApp As ExcelApplication, oLibro As IWorkbook, sNombre As String, sArchivo As String)
        App = oApp : Libro = oLibro : Name = sNombre : Archivo = sArchivo
    End Sub
    Public Sub Activate()
        App.Activo = Me
    End Sub
    Public Sub SaveAs(Filename As String, Optional FileFormat As Object = Nothing)
        ' FileFormat is ignored: the file takes the workbook's own format (.xlsx or .xls) whatever
        ' its extension, while Excel writes the format named.
        Using fs As New FileStream(Filename, FileMode.Create, FileAccess.Write)
            Libro.Write(fs, True)
        End Using
        Archivo = Filename
        Name = Path.GetFileName(Filename)
    End Sub
    Public Sub Save()
        ' A never-saved workbook goes to the temp folder with a time stamp in its name, where
        ' Excel saves it under its name in the default folder.
        If Archivo = "" Then Archivo = Path.Combine(Path.GetTempPath(), Name & " " & Format(Now, "yyyyMMdd_HHmmss_fff") & If(TypeOf Libro Is XSSFWorkbook, ".xlsx", ".xls"))
        SaveAs(Archivo)
    End Sub
    Public Sub Close(Optional SaveChanges As Object = Nothing)
        If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Save()
        App.Workbooks.Lista.Remove(Me)
        If App.Activo Is Me Then App.Activo = If(App.Workbooks.Lista.Count > 0, App.Workbooks.Lista(App.Workbooks.Lista.Count - 1), Nothing)
    End Sub
    ''' <summary>Excel a la vista: el libro se guarda (carpeta temporal si no tiene archivo) y se abre con el programa del sistema.</summary>
    Friend Sub Mostrar()
        Save()
        If Not boMostrado Then pfw_Archivo_Abrir(Archivo)
        boMostrado = True
    End Sub

#Region "Estilos"
    Friend Class Formato
        Public HAlin, VAlin, ColorLetra As Integer
        Public Fondo As Integer = -1
        Public Tam As Double = 11
        Public Negritas, Ajustar, BArr, BAba, BIzq, BDer As Boolean
        Public NumFmt As String = ""
        Public Function Copia() As Formato
            Return DirectCast(MemberwiseClone(), Formato)
        End Function
        Public Function Clave() As String
            Return String.Join("|", HAlin, VAlin, ColorLetra, Fondo, Tam, Negritas, Ajustar, BArr, BAba, BIzq, BDer, NumFmt)
        End Function
    End Class
    Private Formatos As New Dictionary(Of Short, Formato)
    Private Estilos As New Dictionary(Of String, ICellStyle)
    Private Shared Paleta As NPOI.HSSF.UserModel.HSSFPalette = New NPOI.HSSF.UserModel.HSSFWorkbook().GetCustomPalette()

    ''' <summary>Color de la paleta de Excel (ColorIndex 1-56) como RGB en formato OLE (BGR).</summary>
    Friend Shared Function ColorPaleta(iIndice As Integer) As Integer
        Dim aRGB() As Byte = Paleta.GetColor(CShort(iIndice + 7)).RGB
        Return aRGB(0) Or (CInt(aRGB(1)) << 8) Or (CInt(aRGB(2)) << 16)
    End Function

    ''' <summary>El estilo que resulta de aplicar cambio al formato del estilo actual (los estilos iguales se comparten).</summary>
    Friend Function Estilo(actual As ICellStyle, cambio As Action(Of Formato)) As ICellStyle
        Dim f As Formato = If(actual IsNot Nothing AndAlso Formatos.ContainsKey(actual.Index), Formatos(actual.Index).Copia(), New Formato)
        cambio(f)
        Dim sClave As String = f.Clave()
        If Not Estilos.ContainsKey(sClave) Then
            Dim st As ICellStyle = Libro.CreateCellStyle()
            Select Case f.HAlin
                Case -4131 : st.Alignment = HorizontalAlignment.Left
                Case -4108 : st.Alignment = HorizontalAlignment.Center
                Case -4152 : st.Alignment = HorizontalAlignment.Right
                Case -4130 : st.Alignment = HorizontalAlignment.Justify
            End Select
            Select Case f.VAlin
                Case -4160 : st.VerticalAlignment = VerticalAlignment.Top
                Case -4108 : st.VerticalAlignment = VerticalAlignment.Center
                Case -4107 : st.VerticalAlignment = VerticalAlignment.Bottom
            End Select
            If f.BArr Then st.BorderTop = BorderStyle.Thin
            If f.BAba Then st.BorderBottom = BorderStyle.Thin
            If f.BIzq Then st.BorderLeft = BorderStyle.Thin
            If f.BDer Then st.BorderRight = BorderStyle.Thin
            Dim oFuente As IFont = Libro.CreateFont()
            oFuente.FontHeightInPoints = f.Tam
            oFuente.IsBold = f.Negritas
            If f.ColorLetra > 0 AndAlso f.ColorLetra <= 56 Then oFuente.Color = CShort(f.ColorLetra + 7)
            st.SetFont(oFuente)
            ' Only .xlsx workbooks get a fill, so Interior colors leave .xls cells unfilled,
            ' unlike Excel.
            If f.Fondo >= 0 AndAlso TypeOf st Is XSSFCellStyle Then
                DirectCast(st, XSSFCellStyle).SetFillForegroundColor(New XSSFColor(New Byte() {CByte(f.Fondo And &HFF), CByte((f.Fondo >> 8) And &HFF), CByte((f.Fondo >> 16) And &HFF)}))
                st.FillPattern = FillPattern.SolidForeground
            End If
            st.WrapText = f.Ajustar
            If f.NumFmt <> "" Then st.DataFormat = Libro.CreateDataFormat().GetFormat(f.NumFmt)
            Estilos(sClave) = st
            Formatos(st.Index) = f
        End If
        Return Estilos(sClave)
    End Function
#End Region
End Class

''' <summary>Rango de celdas (renglones y columnas desde 1). Cells(r, c) dentro del rango es su propiedad predeterminada.</summary>
Public Class ExcelRange
    Friend Const MaxRen As Integer = 1048576, MaxCol As Integer = 16384
    Friend Libro As ExcelWorkbook
    Friend R1, C1, R2, C2 As Integer

    Friend Sub New(oLibro As ExcelWorkbook, iR1 As Integer, iC1 As Integer, iR2 As Integer, iC2 As Integer)
        If oLibro Is Nothing Then Throw New InvalidOperationException("No hay un libro abierto")
        If iR1 < 1 Or iC1 < 1 Then Throw New ArgumentException("Referencia de celda no válida")
        Libro = oLibro : R1 = iR1 : C1 = iC1 : R2 = iR2 : C2 = iC2
    End Sub
    ''' <summary>"A1", "$A$7:$E20", "D:D" o "3:5".</summary>
    Friend Shared Function Parse(oLibro As ExcelWorkbook, sRef As String) As ExcelRange
        Dim a() As String = sRef.Replace("$", "").ToUpperInvariant().Split(":"c)
        Dim aR(1), aC(1) As Integer
        For i As Integer = 0 To 1
            Dim m As Match = Regex.Match(a(Math.Min(i, a.Length - 1)).Trim(), "^([A-Z]*)(\d*)$")
            If Not m.Success Then Throw New ArgumentException("Referencia no válida: " & sRef)
            aC(i) = If(m.Groups(1).Value = "", If(i = 0, 1, MaxCol), CellReference.ConvertColStringToIndex(m.Groups(1).Value) + 1)
            aR(i) = If(m.Groups(2).Value = "", If(i = 0, 1, MaxRen), CInt(m.Groups(2).Value))
        Next
        Return New ExcelRange(oLibro, aR(0), aC(0), aR(1), aC(1))
    End Function

    Private ReadOnly Property Hoja As ISheet
        Get
            Return Libro.Hoja
        End Get
    End Property
    Private ReadOnly Property Completo As Boolean
        Get
            Return R2 = MaxRen Or C2 = MaxCol
        End Get
    End Property
    Private Function Celda(iRen As Integer, iCol As Integer, boCrear As Boolean) As ICell
        Dim oRen As IRow = Hoja.GetRow(iRen - 1)
        If oRen Is Nothing Then
            If Not boCrear Then Return Nothing
            oRen = Hoja.CreateRow(iRen - 1)
        End If
        Dim oCelda As ICell = oRen.GetCell(iCol - 1)
        If oCelda Is Nothing AndAlso boCrear Then
            oCelda = oRen.CreateCell(iCol - 1)
            If oRen.RowStyle IsNot Nothing Then oCelda.CellStyle = oRen.RowStyle
        End If
        Return oCelda
    End Function
    ''' <summary>Las celdas del rango; en renglones o columnas completas sólo las que existen.</summary>
    Private Iterator Function Celdas() As IEnumerable(Of ICell)
        If Not Completo Then
            For r As Integer = R1 To R2
                For c As Integer = C1 To C2
                    Yield Celda(r, c, True)
                Next
            Next
        Else
            For r As Integer = R1 To Math.Min(R2, Hoja.LastRowNum + 1)
                Dim oRen As IRow = Hoja.GetRow(r - 1)
                If oRen Is Nothing Then Continue For
                For Each oCelda As ICell In oRen.Cells.ToList()
                    If oCelda.ColumnIndex + 1 >= C1 AndAlso oCelda.ColumnIndex + 1 <= C2 Then Yield oCelda
                Next
            Next
        End If
    End Function
    Private Sub Aplicar(cambio As Action(Of ExcelWorkbook.Formato))
        For Each oCelda As ICell In Celdas()
            oCelda.CellStyle = Libro.Estilo(If(oCelda.CellStyle.Index = 0, Nothing, oCelda.CellStyle), cambio)
        Next
        If C1 = 1 And C2 = MaxCol And R2 < MaxRen Then    ' renglones completos: también las celdas que se creen después
            For r As Integer = R1 To R2
                Dim oRen As IRow = If(Hoja.GetRow(r - 1), Hoja.CreateRow(r - 1))
                oRen.RowStyle = Libro.Estilo(oRen.RowStyle, cambio)
            Next
        End If
    End Sub
    Private Sub AplicarBordes(boArr As Boolean, boAba As Boolean, boIzq As Boolean, boDer As Boolean, boValor As Boolean, boSoloOrilla As Boolean)
        For Each oCelda As ICell In Celdas()
            Dim r As Integer = oCelda.RowIndex + 1, c As Integer = oCelda.ColumnIndex + 1
            oCelda.CellStyle = Libro.Estilo(If(oCelda.CellStyle.Index = 0, Nothing, oCelda.CellStyle),
                Sub(f)
                    If boArr And (Not boSoloOrilla Or r = R1) Then f.BArr = boValor
                    If boAba And (Not boSoloOrilla Or r = R2) Then f.BAba = boValor
                    If boIzq And (Not boSoloOrilla Or c = C1) Then f.BIzq = boValor
                    If boDer And (Not boSoloOrilla Or c = C2) Then f.BDer = boValor
                End Sub)
        Next
    End Sub

    Default Public Property Item(RowIndex As Integer, ColumnIndex As Integer) As Object
        Get
            Return New ExcelRange(Libro, R1 + RowIndex - 1, C1 + ColumnIndex - 1, R1 + RowIndex - 1, C1 + ColumnIndex - 1)
        End Get
        Set(value As Object)
            Dim oDestino As New ExcelRange(Libro, R1 + RowIndex - 1, C1 + ColumnIndex - 1, R1 + RowIndex - 1, C1 + ColumnIndex - 1)
            oDestino.Value = If(TypeOf value Is ExcelRange, DirectCast(value, ExcelRange).Value, value)
        End Set
    End Property

    ''' <summary>Como en Excel: texto, número (Double), fecha o Nothing si la celda está vacía.</summary>
    Public Property Value As Object
        Get
            ' Only the top-left cell is read, so a larger range gives one value instead of Excel's
            ' two-dimensional array, and error cells give Nothing.
            Dim oCelda As ICell = Celda(R1, C1, False)
            If oCelda Is Nothing Then Return Nothing
            Dim tipo As CellType = If(oCelda.CellType = CellType.Formula, oCelda.CachedFormulaResultType, oCelda.CellType)
            Select Case tipo
                Case CellType.String : Return If(oCelda.StringCellValue = "", Nothing, oCelda.StringCellValue)
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(oCelda) Then Return oCelda.DateCellValue
                    Return oCelda.NumericCellValue
                Case CellType.Boolean : Return oCelda.BooleanCellValue
                Case Else : Return Nothing
            End Select
        End Get
        Set(value As Object)
            For Each oCelda As ICell In Celdas()
                If value Is Nothing OrElse IsDBNull(value) Then
                    oCelda.SetBlank()
                ElseIf TypeOf value Is String Then
                    ' Text is stored as given, while Excel turns "123" into a number and "=A1"
                    ' into a formula.
                    oCelda.SetCellValue(CStr(value))
                ElseIf TypeOf value Is Boolean Then
                    oCelda.SetCellValue(CBool(value))
                ElseIf TypeOf value Is Date Then
                    oCelda.SetCellValue(CDate(value))
                    If Not DateUtil.IsCellDateFormatted(oCelda) Then oCelda.CellStyle = Libro.Estilo(oCelda.CellStyle, Sub(f) f.NumFmt = "dd/mm/yyyy")
                ElseIf IsNumeric(value) Then
                    oCelda.SetCellValue(CDbl(value))
                Else
                    ' An array is written as its ToString text in each cell, not spread over the
                    ' cells as Excel does.
                    oCelda.SetCellValue(value.ToString())
                End If
            Next
        End Set
    End Property

    Public Property ColumnWidth As Double
        Get
            Return Hoja.GetColumnWidth(C1 - 1) / 256
        End Get
        Set(value As Double)
            ' Columns past 255 get no width, while Excel sets every column of the range.
            For c As Integer = C1 To Math.Min(C2, 255)
                Hoja.SetColumnWidth(c - 1, CInt(Math.Min(255, Math.Max(0, value)) * 256))
            Next
        End Set
    End Property
    Public Property RowHeight As Double
        Get
            Dim oRen As IRow = Hoja.GetRow(R1 - 1)
            Return If(oRen Is Nothing, Hoja.DefaultRowHeightInPoints, oRen.HeightInPoints)
        End Get
        Set(value As Double)
            ' Rows past the first 1001 of the range get no height, unlike Excel.
            For r As Integer = R1 To Math.Min(R2, R1 + 1000)
                Dim oRen As IRow = If(Hoja.GetRow(r - 1), Hoja.CreateRow(r - 1))
                oRen.HeightInPoints = CSng(value)
            Next
        End Set
    End Property
    Public Sub [Select]()
        Libro.Activate()
        Libro.App.Selection = Me
    End Sub
    Public Sub Merge(Optional Across As Object = Nothing)
        If R1 = R2 And C1 = C2 Then Return
        ' Como en Excel, la nueva combinación absorbe las que se le empalman
        Dim oNueva As New CellRangeAddress(R1 - 1, R2 - 1, C1 - 1, C2 - 1)
        For i As Integer = Hoja.NumMergedRegions - 1 To 0 Step -1
            If Hoja.GetMergedRegion(i).Intersects(oNueva) Then Hoja.RemoveMergedRegion(i)
        Next
        Hoja.AddMergedRegionUnsafe(oNueva)
    End Sub
    Public WriteOnly Property HorizontalAlignment As Integer
        Set(value As Integer)
            Aplicar(Sub(f) f.HAlin = value)
        End Set
    End Property
    Public WriteOnly Property VerticalAlignment As Integer
        Set(value As Integer)
            Aplicar(Sub(f) f.VAlin = value)
        End Set
    End Property
    Public WriteOnly Property WrapText As Boolean
        Set(value As Boolean)
            Aplicar(Sub(f) f.Ajustar = value)
        End Set
    End Property
    Public WriteOnly Property NumberFormat As String
        Set(value As String)
            Aplicar(Sub(f) f.NumFmt = value)
        End Set
    End Property
    Public ReadOnly Property Font As ExcelFont
        Get
            Return New ExcelFont(Me)
        End Get
    End Property
    Public ReadOnly Property Interior As ExcelInterior
        Get
            Return New ExcelInterior(Me)
        End Get
    End Property
    Public ReadOnly Property Borders As ExcelBorders
        Get
            Return New ExcelBorders(Me)
        End Get
    End Property
    Friend Sub Formatear(cambio As Action(Of ExcelWorkbook.Formato))
        Aplicar(cambio)
    End Sub
    Friend Sub Bordes(boValor As Boolean)
        AplicarBordes(True, True, True, True, boValor, False)
    End Sub
    Public Sub BorderAround(Optional LineStyle As Object = Nothing, Optional Weight As Object = Nothing, Optional ColorIndex As Object = Nothing, Optional Color As Object = Nothing)
        ' Weight, ColorIndex and Color are ignored; the line is always thin.
        AplicarBordes(True, True, True, True, LineStyle Is Nothing OrElse CInt(LineStyle) <> 0, True)
    End Sub
    Public ReadOnly Property EntireColumn As ExcelRange
        Get
            Return New ExcelRange(Libro, 1, C1, MaxRen, C2)
        End Get
    End Property

    ''' <summary>Borra las columnas del rango y recorre a la izquierda las siguientes.</summary>
    Public Sub Delete(Optional Shift As Object = Nothing)
        ' Shift and the range's rows are ignored: whole columns go from every row, whereas Excel
        ' deletes just the range's cells unless it spans whole columns.
        Recorrer(C2 + 1, C1 - C2 - 1)
    End Sub
    ''' <summary>Inserta columnas en blanco en el lugar del rango y recorre a la derecha las existentes.</summary>
    Public Sub Insert(Optional Shift As Object = Nothing, Optional CopyOrigin As Object = Nothing)
        ' Whole columns are always inserted and CopyOrigin is ignored, so the new cells get no
        ' format, while Excel by default takes it from the left.
        Recorrer(C1, C2 - C1 + 1)
    End Sub
    Private Sub Recorrer(iDesde As Integer, iCuantas As Integer)
        ' Column widths and merged areas are not shifted with the cells, while Excel moves them
        ' too.
        For r As Integer = 0 To Hoja.LastRowNum
            Dim oRen As IRow = Hoja.GetRow(r)
            If oRen Is Nothing OrElse oRen.LastCellNum < 0 Then Continue For
            Dim iUltima As Integer = oRen.LastCellNum
            Dim aCols As IEnumerable(Of Integer) = Enumerable.Range(iDesde, Math.Max(0, iUltima - iDesde + 1))
            If iCuantas > 0 Then aCols = aCols.Reverse()
            For Each c As Integer In aCols
                Dim oOrigen As ICell = oRen.GetCell(c - 1)
                Dim iDestino As Integer = c + iCuantas
                If iDestino >= 1 Then
                    Dim oDestino As ICell = If(oRen.GetCell(iDestino - 1), oRen.CreateCell(iDestino - 1))
                    CopiarCelda(oOrigen, oDestino)
                End If
                If oOrigen IsNot Nothing Then oRen.RemoveCell(oOrigen)
            Next
            If iCuantas < 0 Then
                For c As Integer = iUltima + iCuantas + 1 To iUltima
                    If c >= 1 AndAlso oRen.GetCell(c - 1) IsNot Nothing Then oRen.RemoveCell(oRen.GetCell(c - 1))
                Next
            End If
        Next
    End Sub
    Private Shared Sub CopiarCelda(oOrigen As ICell, oDestino As ICell)
        If oOrigen Is Nothing Then oDestino.SetBlank() : Return
        If oOrigen.Sheet.Workbook Is oDestino.Sheet.Workbook Then oDestino.CellStyle = oOrigen.CellStyle
        ' Formula cells turn blank when moved or pasted; Excel carries formulas along.
        Select Case oOrigen.CellType
            Case CellType.Numeric : oDestino.SetCellValue(oOrigen.NumericCellValue)
            Case CellType.String : oDestino.SetCellValue(oOrigen.StringCellValue)
            Case CellType.Boolean : oDestino.SetCellValue(oOrigen.BooleanCellValue)
            Case Else : oDestino.SetBlank()
        End Select
    End Sub
    Public Sub Copy(Optional Destination As Object = Nothing)
        ' Destination is ignored and nothing is copied: the range is only remembered for
        ' PasteSpecial, where Excel copies straight to Destination.
        Libro.App.Portapapeles = Me
    End Sub
    ''' <summary>Pega lo copiado con Copy a partir de la esquina superior izquierda de este rango.</summary>
    Public Sub PasteSpecial(Optional Paste As Object = Nothing, Optional Operation As Object = Nothing, Optional SkipBlanks As Object = Nothing, Optional Transpose As Object = Nothing)
        Dim oOrigen As ExcelRange = Libro.App.Portapapeles
        If oOrigen Is Nothing Then Return
        ' Paste, Operation, SkipBlanks and Transpose are ignored: values, and within one workbook
        ' formats, are always pasted.
        For r As Integer = oOrigen.R1 To oOrigen.R2
            For c As Integer = oOrigen.C1 To oOrigen.C2
                CopiarCelda(oOrigen.Celda(r, c, False), Celda(R1 + r - oOrigen.R1, C1 + c - oOrigen.C1, True))
            Next
        Next
    End Sub
End Class

Public Class ExcelFont
    Private Rango As ExcelRange
    Friend Sub New(oRango As ExcelRange)
        Rango = oRango
    End Sub
    Public WriteOnly Property Size As Double
        Set(value As Double)
            Rango.Formatear(Sub(f) f.Tam = value)
        End Set
    End Property
    Public WriteOnly Property Bold As Boolean
        Set(value As Boolean)
            Rango.Formatear(Sub(f) f.Negritas = value)
        End Set
    End Property
    Public WriteOnly Property ColorIndex As Integer
        Set(value As Integer)
            Rango.Formatear(Sub(f) f.ColorLetra = value)
        End Set
    End Property
End Class

Public Class ExcelInterior
    Private Rango As ExcelRange
    Friend Sub New(oRango As ExcelRange)
        Rango = oRango
    End Sub
    ''' <summary>Color OLE (BGR), como el de ColorTranslator.ToOle.</summary>
    Public WriteOnly Property Color As Integer
        Set(value As Integer)
            Rango.Formatear(Sub(f) f.Fondo = value)
        End Set
    End Property
    ''' <summary>Color de la paleta de Excel (1-56); 0 o xlNone (-4142) quitan el relleno.</summary>
    Public WriteOnly Property ColorIndex As Integer
        Set(value As Integer)
            Rango.Formatear(Sub(f) f.Fondo = If(value >= 1 And value <= 56, ExcelWorkbook.ColorPaleta(value), -1))
        End Set
    End Property
End Class

Public Class ExcelBorders
    Private Rango As ExcelRange
    Friend Sub New(oRango As ExcelRange)
        Rango = oRango
    End Sub
    ''' <summary>1 (xlContinuous) pone línea a todas las orillas de cada celda; 0 o xlNone la quita.</summary>
    Public WriteOnly Property LineStyle As Integer
        Set(value As Integer)
            Rango.Bordes(value > 0)
        End Set
    End Property
End Class

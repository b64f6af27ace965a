' Exports a DataGridView either to a late-bound Excel workbook or to a delimited text file,
' showing progress in frmAP_Menu's status texts and disabling that form while it works.
' pfcEX_Excel builds the sheet from top to bottom: company and title rows, optional extra items
' from aDatos, a header row, the data rows, a separate totals block, borders, and optional extra
' items below. It can then save the workbook or append its data rows to an existing one. Cell
' references come from pfcEX_NombreCelda. pfcEX_FormateaRangoExcel styles a range by selecting it
' first, so the active Excel selection is shared state between calls. pfcEX_Texto joins the same
' visible cells with a separator and writes them to a file the user picks.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32

Module modExcel
    ''' <summary>
    ''' Converts grid column widths in pixels to Excel ColumnWidth units by multiplication; for
    ''' example, a 95-pixel column gives 95 × 0.157894… = 15.
    ''' </summary>
    Private Const PixelsTOExcel As Double = 0.15789473684210525
    ''' <summary>
    ''' Excel number format text: thousands separators and two decimals, with negative values shown
    ''' red and in parentheses.
    ''' </summary>
    Private Const F_Miles_Excel As String = "#,##0.00;[Red](#,##0.00)"
    ''' <summary>
    ''' These constants hold Excel enumeration values as plain numbers, because Excel is reached
    ''' late-bound through Object and no type library constants are available.
    ''' </summary>
    Private Const xlContinuous = 1
    Private Const xlDouble = -4119
    Private Const xlDash = -4115
    Private Const xlEdgeLeft = 7
    Private Const xlEdgeTop = 8
    Private Const xlEdgeBottom = 9
    Private Const xlEdgeRight = 10
    Private Const xlAlignRight = -4152
    Private Const xlAlignLeft = -4131
    Private Const xlAlignCenter = -4108
    Private Const xlAlignJust = -4130
    Private Const xlAlignTop = -4160
    Private Const xlAlignBottom = -4107
    Private Const xlNone = 0

    ''' <summary>
    ''' Every entry of aDatos is a "||"-separated record. Field 0 is the text, fields 1 and 2 are
    ''' the start column and row offset, and fields 3 and 4 are the end column and row offset.
    ''' Fields 5 to 14 are, in order, the arguments passed to pfcEX_FormateaRangoExcel. The record
    ''' is written only when it has at least three fields, but formatting reads all fields up to 14.
    ''' lCantDatos says how many entries to read. boDatosFinal puts the entries below the listing
    ''' instead of above it.
    ''' </summary>
    Public Sub pfcEX_Excel(ByVal aTitulos() As String, ByVal grd As DataGridView, ByVal aDatos() As String, ByVal lCantDatos As Long, Optional ByVal sArchivo As String = "", Optional ByVal boAñadirDatos As Boolean = False, Optional ByVal boDatosFinal As Boolean = True, Optional ByVal boBordeFinal As Boolean = True)
        ' Any failure jumps to SubErr, which shows a message and then falls into the SubLimpiar
        ' cleanup that restores the form and cursor.
        On Error GoTo SubErr
        ' The menu form stays disabled for the whole export and is re-enabled both on the normal
        ' exit and in SubLimpiar.
        frmAP_Menu.Enabled = False
        frmAP_Menu.ts1.Text = "Exportando a Excel: " & aTitulos(0)
        frmAP_Menu.ts2.Text = "Abriendo Microsoft Excel"
        Cursor.Current = Cursors.WaitCursor
        Dim sError As String = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 a 2015 para poder realizar la exportación. Favor de Verificar...."
        Dim sEmpresa As String = frmAP_Menu.txEmpresa.Text
        Dim boManejoErrores As Boolean = False
        ' If Excel cannot be created, the handler runs while boManejoErrores is still False, so
        ' cleanup does not touch oApp.
        Dim oApp As Object = CreateObject("Excel.Application")
        Dim obj_Excel As Object = Nothing
        ' Set only after the Excel instance exists, so SubLimpiar knows there is an object to show
        ' and release.
        boManejoErrores = True

        ' VERIFICA REGISTRO DE CONFIGURACION DE LA APLICACION
        frmAP_Menu.ts2.Text = "Verificando Registro de la aplicación"
        sError = "Error al cargar los datos de inicio del sistema, ubicación de la aplicación"
        ' The key is opened read-only under LocalMachine. If it is missing, the code jumps to
        ' SubErr with Err.Number still 0, so no message box appears, but cleanup still shows and
        ' releases Excel.
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", False)
        If key Is Nothing Then
            GoTo SubErr
        Else
            ' Only the first letter of Opc_Excel counts. "Si" or "S" makes Excel visible while it
            ' is filled. A missing or empty value becomes "No", which gives "N" and keeps Excel
            ' hidden.
            Dim sValor_Excel As String = UCase(key.GetValue("Opc_Excel"))
            If sValor_Excel = "" Then sValor_Excel = "No"
            sValor_Excel = Mid(sValor_Excel, 1, 1)
            oApp.Visible = (sValor_Excel = "S")
            key.Close()
        End If

        ' CREA LA HOJA DE EXCEL Y CALCULA LA POSICION DE LA COLUMNA INICIAL
        frmAP_Menu.ts2.Text = "Creando nuevo archivo"
        sError = "Error al crear el archivo de Microsoft Excel"
        ' All later oApp.Cells, Rows and Range calls act on the active sheet, which is this new
        ' workbook's first sheet until another workbook is activated.
        obj_Excel = oApp.Workbooks.Add()
        Dim sRngInicio As String = ""
        Dim iColumnaInicio As Integer = 0
        frmAP_Menu.ts2.Text = "Verificando columna inicial"
        For I As Integer = 0 To grd.ColumnCount - 1
            If grd.Columns(I).Width = 0 Or grd.Columns(I).Visible = False Then
                iColumnaInicio = I + 1
            Else
                iColumnaInicio = I
                Exit For
            End If
        Next

        ' ENTITULA EL REPORTE
        frmAP_Menu.ts2.Text = "Exportando títulos"
        ' Row 1 holds the company name at size 12 and bold. The label in the column just below the
        ' last exported one is right-aligned.
        oApp.Cells(1, 1).Value = sEmpresa
        sRngInicio = pfcEX_NombreCelda(1, 1)
        pfcEX_FormateaRangoExcel(oApp, sRngInicio, sRngInicio, 12, 0, 0, True, False, 1, False, 2, False)
        ' Format(2026.0, "0.00") gives "2026.00", so the label reads with two decimals.
        oApp.Cells(1, grd.ColumnCount - iColumnaInicio).Value = "ZenroRel " & Format(2026.0, "0.00")
        sRngInicio = pfcEX_NombreCelda(grd.ColumnCount - iColumnaInicio, 1)
        pfcEX_FormateaRangoExcel(oApp, sRngInicio, sRngInicio, 10, 0, 0, False, False, 3, False, 2, False)
        ' Row 2 holds the current date and time as formatted by pffFecha. Rows 2 and 3 use an
        ' 8-point font.
        oApp.Cells(2, 1).Value = pffFecha(Now, "FSL-HM", True)
        sRngInicio = pfcEX_NombreCelda(1, 2)
        pfcEX_FormateaRangoExcel(oApp, sRngInicio, sRngInicio, 8, 0, 0, False, False, 3, False, 2, False)
        oApp.Rows(2).Font.Size = 8
        oApp.Rows(3).Font.Size = 8
        ' The titles start at row 4. aTitulos(0) is written at size 12 and each later title at
        ' size 11, one row each, so aTitulos must have at least one element; the error message
        ' also reads aTitulos(0).
        Dim iRenglonIni As Integer = 4
        oApp.Cells(iRenglonIni, 1).Value = aTitulos(0)
        sRngInicio = pfcEX_NombreCelda(1, iRenglonIni)
        pfcEX_FormateaRangoExcel(oApp, sRngInicio, sRngInicio, 12, 0, 0, True, False, 1, False, 2, False)
        iRenglonIni += 1
        For I As Integer = 1 To aTitulos.Length - 1
            oApp.Cells(iRenglonIni, 1).Value = aTitulos(I)
            sRngInicio = pfcEX_NombreCelda(1, iRenglonIni)
            pfcEX_FormateaRangoExcel(oApp, sRngInicio, sRngInicio, 11, 0, 0, True, False, 1, False, 2, False)
            iRenglonIni += 1
        Next

        ' FORMATO DE LISTADO DATOS ADICIONALES
        iRenglonIni += 1
        ' Fixed base row for the row offsets in aDatos. iRenglonIni moves on to the lowest row any
        ' item reaches.
        Dim iRenglonInicio As Integer = iRenglonIni
        Dim sCelda As String = ""
        Dim sCeldaFin As String = ""
        ' This pass handles the extra items placed above the listing; the pass near the end
        ' handles those placed below.
        If lCantDatos > 0 And boDatosFinal = False Then
            For I As Long = 0 To lCantDatos - 1
                frmAP_Menu.ts2.Text = "Exportando datos adicionales (" & I & " / " & lCantDatos & ")"
                Dim a_DatosExcel() As String = Split(aDatos(I), "||", -1, CompareMethod.Text)
                If UBound(a_DatosExcel) > 1 Then
                    ' Field 2 is a row offset from iRenglonInicio, and field 1 is an absolute
                    ' Excel column. For example, with base row 7, a record "Folio||2||1||…" writes
                    ' "Folio" into B8.
                    oApp.Cells(iRenglonInicio + CLng(a_DatosExcel(2)), CLng(a_DatosExcel(1))) = a_DatosExcel(0)
                    ' Keeps iRenglonIni at the deepest start or end row used by any item, so the
                    ' header row always goes below all of them.
                    If iRenglonInicio + CLng(a_DatosExcel(2)) > iRenglonIni Then
                        iRenglonIni = iRenglonInicio + CLng(a_DatosExcel(2))
                    End If
                    If iRenglonInicio + CLng(a_DatosExcel(4)) > iRenglonIni Then
                        iRenglonIni = iRenglonInicio + CLng(a_DatosExcel(4))
                    End If

                    sCelda = pfcEX_NombreCelda(a_DatosExcel(1), iRenglonInicio + CLng(a_DatosExcel(2)))
                    sCeldaFin = pfcEX_NombreCelda(a_DatosExcel(3), iRenglonInicio + CLng(a_DatosExcel(4)))
                    ' The flag fields use "-1", the text form of True, to mean on. Numeric fields
                    ' reach the formatter through implicit conversion, which Option Strict Off
                    ' allows.
                    pfcEX_FormateaRangoExcel(oApp, sCelda, sCeldaFin, a_DatosExcel(5), CLng(a_DatosExcel(6)), a_DatosExcel(7), (a_DatosExcel(8) = "-1"), (a_DatosExcel(9) = "-1"), a_DatosExcel(10), (a_DatosExcel(11) = "-1"), a_DatosExcel(12), (a_DatosExcel(13) = "-1"), a_DatosExcel(14))
                End If
                a_DatosExcel = Nothing
            Next
            frmAP_Menu.ts2.Text = "Exportando datos adicionales (" & lCantDatos & " / " & lCantDatos & ")"

            ' Adds a half-height, bold, 8-point spacer row after the extra items and then moves to
            ' the header row.
            iRenglonIni += 1
            oApp.Rows(iRenglonIni).Font.Size = 8
            oApp.Rows(iRenglonIni).Font.Bold = True
            oApp.Rows(iRenglonIni).RowHeight = oApp.Rows(iRenglonIni).RowHeight / 2
            iRenglonIni += 1
        End If

        ' ENCABEZADOS DE DATOS
        frmAP_Menu.ts2.Text = "Exportando datos del listado"
        oApp.Rows(iRenglonIni).Font.Size = 8
        oApp.Rows(iRenglonIni).Font.Bold = True
        ' The header row is twice the default height, so wrapped header text of two lines fits.
        oApp.Rows(iRenglonIni).RowHeight = oApp.Rows(iRenglonIni).RowHeight * 2
        Dim sCampo As String = ""
        Dim iRenAux As Integer = 0
        Dim iColInicioAux As Integer = 0
        ' Writes one header cell for each visible, non-zero-width column, sets its Excel width
        ' from the grid width, and gives hidden or zero-width columns a width of 0.
        For I As Integer = iColumnaInicio To grd.ColumnCount - 1
            frmAP_Menu.ts2.Text = "Exportando encabezados de columna " & I
            Dim iColAux As Integer = 0
            If grd.Columns(I).Width > 0 And grd.Columns(I).Visible = True Then
                Dim iColumnas As Long = 2
                Dim dTamaño_Columna As Double = grd.Columns(I).Width * PixelsTOExcel
                sCampo = grd.Columns(I).HeaderText
                iColAux = I - iColumnaInicio + 1
                ' A header with empty text gets no value or formatting, but its column width is
                ' still set at the end of the block.
                If sCampo <> "" Then
                    sRngInicio = pfcEX_NombreCelda(iColAux, iRenglonIni)
                    iColInicioAux = I
                    ' Looks for neighbouring columns that repeat the same header text.
                    ' iColInicioAux ends at the last such column.
                    For J As Integer = iColAux + 1 To grd.ColumnCount - 1
                        If grd.Columns(J).HeaderText = sCampo Then
                            iColInicioAux = J
                        Else
                            Exit For
                        End If
                    Next
                    sCeldaFin = pfcEX_NombreCelda(iColAux, iRenglonIni)
                    ' Header style: size 8, font color index 0, fill color index 37, bold, boxed,
                    ' centred, merged, vertically centred. Text wraps only when iColAux equals
                    ' ColumnCount - 1.
                    pfcEX_FormateaRangoExcel(oApp, sRngInicio, sCeldaFin, 8, 0, 37, True, True, iColumnas, True, 2, (iColAux = grd.ColumnCount - 1))

                    ' SUSTITUYE LOS SALTOS DE LINEA
                    sCampo = Replace(sCampo, vbNewLine, vbLf, 1, -1, CompareMethod.Text)

                    ' Grid header text has its CRLF line breaks replaced by LF, the break Excel
                    ' shows inside a cell.
                    oApp.Cells(iRenglonIni, iColAux) = sCampo
                    oApp.Cells(iRenglonIni, iColAux).ColumnWidth = dTamaño_Columna
                    If iColInicioAux > I Then
                        For K As Integer = I + 1 To iColInicioAux
                            dTamaño_Columna = grd.Columns(K).Width * PixelsTOExcel
                            oApp.Cells(iRenglonIni, I).ColumnWidth = dTamaño_Columna
                        Next
                        I = iColInicioAux
                    End If
                End If

                oApp.Cells(iRenglonIni, iColAux).ColumnWidth = dTamaño_Columna
            Else
                ' Columns given width 0 here are hidden in the sheet. Those with grid Width 0 are
                ' later deleted in the final-touches step.
                oApp.Cells(iRenglonIni, I).ColumnWidth = 0
            End If
        Next
        iRenglonIni += 1

        ' DATOS DEL REPORTE
        frmAP_Menu.ts2.Text = "Exportando datos del listado"
        ' Half-height spacer row between the headers and the first data row.
        oApp.Rows(iRenglonIni).Font.Size = 8
        oApp.Rows(iRenglonIni).RowHeight = oApp.Rows(iRenglonIni).RowHeight / 2
        iRenglonIni += 1
        Dim sGrupo As String = ""
        Dim iAux As Integer = 0
        Dim iAux2 As Integer = 0
        ' iRenglonDatos marks the first data row. The border step and the append step use it as
        ' the top of the listing.
        Dim iRenglonDatos As Integer = iRenglonIni
        Dim iRenglonFin As Integer = iRenglonIni
        Dim boColorAlternado As Boolean = False
        ' Writes one Excel row per grid row until a totals row is found near the end.
        For J As Integer = 0 To grd.Rows.Count - 1
            frmAP_Menu.ts2.Text = "Exportando datos reglón " & J + 1 & " de " & grd.Rows.Count
            ' Only the last three grid rows are checked; with 10 rows, J + 2 >= 9 holds for J = 7,
            ' 8 and 9. A row counts as totals when a visible column up to grid index 3 contains
            ' "TOTAL" or "SUMA" in any case. That row and all later ones are left for the totals
            ' block.
            If J + 2 >= grd.Rows.Count - 1 Then
                sGrupo = ""
                For I As Integer = iColumnaInicio To IIf(grd.ColumnCount - 1 > 3, 3, grd.ColumnCount - 1)
                    If grd.Item(I, J).Value IsNot Nothing AndAlso (InStr(1, grd.Item(I, J).Value.ToString, "TOTAL", CompareMethod.Text) > 0 Or InStr(1, grd.Item(I, J).Value.ToString, "SUMA", CompareMethod.Text) > 0) Then
                        sGrupo = "TOTALES"
                        Exit For
                    End If
                Next
                If sGrupo = "TOTALES" Then
                    iAux = J
                    Exit For
                End If
            End If
            ' Maps grid alignment to the formatter's index: 1 left, 2 centre, 3 right. Any other
            ' alignment uses left.
            Dim iColAlinea As Long = 1
            Dim sTipoNumero As String = ""
            For I As Integer = iColumnaInicio To grd.ColumnCount - 1
                If grd.Columns(I).Width > 0 And grd.Columns(I).Visible = True Then
                    Select Case grd.Columns(I).DefaultCellStyle.Alignment
                        Case DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.BottomLeft
                            iColAlinea = 1
                        Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter
                            iColAlinea = 2
                        Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                            iColAlinea = 3
                        Case Else
                            iColAlinea = 1
                    End Select

                    If grd.Item(I, J).Value Is Nothing Then
                        sCampo = ""
                    Else
                        sCampo = grd.Item(I, J).Value.ToString
                    End If
                    ' A cell holding only "." is exported as blank, as pfcEX_Texto also does.
                    If sCampo = "." Then sCampo = ""
                    Dim iColAux2 As Long = I - iColumnaInicio + 1
                    sRngInicio = pfcEX_NombreCelda(iColAux2, iRenglonIni)
                    ' When the column wraps and the text has CRLF breaks, they become LF, the
                    ' break Excel shows inside a cell.
                    If grd.Columns(I).DefaultCellStyle.WrapMode And InStr(1, sCampo, vbNewLine, CompareMethod.Text) > 0 Then

                        ' SUSTITUYE LOS SALTOS DE LINEA
                        sCampo = Replace(sCampo, vbNewLine, vbLf, 1, -1, CompareMethod.Text)
                    End If
                    ' The value is written before formatting, so the formatter's wrap and number
                    ' format apply to the text already in the cell.
                    oApp.Cells(iRenglonIni, iColAux2) = sCampo

                    ' Uses the column's own font when one is set, otherwise the grid font, so the
                    ' Excel size and bold match what the grid shows.
                    Dim MyFont As Font
                    If IsNothing(grd.Columns(I).DefaultCellStyle.Font) Then
                        MyFont = grd.Font
                    Else
                        MyFont = grd.Columns(I).DefaultCellStyle.Font
                    End If
                    ' ColorTranslator.ToOle gives a BGR integer. A white background gives
                    ' 16777215, which is above 60, so the formatter sets Interior.Color instead of
                    ' a palette index. The row's colour alternates between the grid's normal and
                    ' alternating row styles.
                    pfcEX_FormateaRangoExcel(oApp, sRngInicio, sRngInicio, MyFont.Size, 0, ColorTranslator.ToOle(IIf(boColorAlternado, grd.AlternatingRowsDefaultCellStyle.BackColor, grd.RowsDefaultCellStyle.BackColor)), MyFont.Bold, False, iColAlinea, False, 2, (grd.Columns(I).DefaultCellStyle.WrapMode = DataGridViewTriState.True), sTipoNumero)
                End If
            Next
            ' Toggled once per row, not per cell, so every cell in a row shares one background.
            boColorAlternado = Not boColorAlternado
            iRenglonIni += 1
            ' sGrupo is cleared on every normal pass. After the loop it holds "TOTALES" only if
            ' the Exit For above ended the loop.
            sGrupo = ""
        Next
        ' Last Excel row written with listing data; the borders and the append step use it.
        iRenglonFin = iRenglonIni - 1

        ' DATOS DEL REPORTE (TOTALES)
        frmAP_Menu.ts2.Text = "Exportando datos del listado (totales)"
        ' Writes the totals rows, from grid row iAux to the end, below a half-height spacer. It
        ' uses merge-enabled formatting and keeps the background colour state of the last data
        ' row.
        If sGrupo = "TOTALES" Then
            oApp.Rows(iRenglonIni).Font.Size = 8
            oApp.Rows(iRenglonIni).RowHeight = oApp.Rows(iRenglonIni).RowHeight / 2
            iRenglonIni += 1
            Dim lColumnas As Long = 1
            Dim sTipoNumero As String = ""
            For I As Integer = iAux To grd.Rows.Count - 1
                For J As Integer = iColumnaInicio To grd.ColumnCount - 1
                    Dim iColAux2 As Long = J - iColumnaInicio + 1
                    ' Unlike the data loop, this loop checks only Width, so a column that is
                    ' hidden but has a width still gets a totals cell.
                    If grd.Columns(J).Width > 0 Then
                        Select Case grd.Columns(J).DefaultCellStyle.Alignment
                            Case DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.BottomLeft
                                lColumnas = 1
                            Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter
                                lColumnas = 2
                            Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                                lColumnas = 3
                            Case Else
                                lColumnas = 1
                        End Select

                        If grd.Item(J, I).Value IsNot Nothing Then
                            sCampo = grd.Item(J, I).Value.ToString
                        Else
                            sCampo = ""
                        End If
                        If sCampo = "." Then sCampo = ""
                        sRngInicio = pfcEX_NombreCelda(iColAux2, iRenglonIni)
                        If sCampo <> "" Then
                            Dim sCelda_Inicial As String = pfcEX_NombreCelda(iColAux2, iRenglonIni)
                            Dim iColFinal As Integer = 0
                            If grd.ColumnCount + iColAux2 >= grd.ColumnCount - 1 Then
                                iColFinal = 0
                            Else
                                ' When the next cell or the one after repeats the same TOTAL or
                                ' SUMA label, iColFinal is set to the last of those columns, and
                                ' the range start is rebuilt from the grid index J.
                                If grd.Item(J + 1, I).Value.ToString = grd.Item(J, I).Value.ToString And (InStr(1, grd.Item(J, I).Value.ToString, "TOTAL", CompareMethod.Text) > 0 Or InStr(1, grd.Item(J, I).Value.ToString, "SUMA", CompareMethod.Text) > 0) Then
                                    If grd.Item(J + 2, I).Value.ToString = grd.Item(J, I).Value.ToString Then
                                        iColFinal = iColAux2 + 2
                                    Else
                                        iColFinal = iColAux2 + 1
                                    End If
                                    sCelda_Inicial = pfcEX_NombreCelda(J, iRenglonIni)
                                Else
                                    If grd.Item(J, I + 1).Value = grd.Item(J, I).Value.ToString Then
                                        If I > grd.Rows.Count - 1 Then
                                            sCelda_Inicial = pfcEX_NombreCelda(iColAux2, iRenglonIni + 1)
                                        End If
                                    End If
                                End If
                            End If

                            Dim MyFont As Font
                            If IsNothing(grd.Columns(J).DefaultCellStyle.Font) Then
                                MyFont = grd.Font
                            Else
                                MyFont = grd.Columns(J).DefaultCellStyle.Font
                            End If
                            oApp.Cells(iRenglonIni, iColAux2) = sCampo
                            ' The range runs from sRngInicio to sCelda_Inicial with merging on.
                            ' When both are the same cell, only that cell is styled.
                            pfcEX_FormateaRangoExcel(oApp, sRngInicio, sCelda_Inicial, MyFont.Size, 0, ColorTranslator.ToOle(IIf(boColorAlternado, grd.AlternatingRowsDefaultCellStyle.BackColor, grd.RowsDefaultCellStyle.BackColor)), MyFont.Bold, False, lColumnas, True, 2, False, sTipoNumero)
                            If iColFinal <> 0 Then
                                iColAux2 = iColFinal
                            End If
                        Else
                        End If
                    End If
                Next
                iRenglonIni += 1
            Next

            ' iAux2 is the last totals row. A value of 0 tells the border step that there is no
            ' totals block to frame.
            iAux2 = iRenglonIni - 1
        Else
            iAux2 = 0
        End If

        ' FINALIZA EL FORMATO DEL LISTADO
        frmAP_Menu.ts2.Text = "Exportando datos del listado (formato final)"
        ' Columns whose header is "" or "." act as separators. Each separator closes one block,
        ' from iColFinal to the column before it, which gets a continuous outer border over the
        ' data rows.
        If boBordeFinal = True Then
            Dim iColFinal As Integer = 1
            ' REPORTE PRINCIPAL
            For I As Integer = iColumnaInicio + 1 To grd.ColumnCount - 1
                If grd.Columns(I).HeaderText = "" Or grd.Columns(I).HeaderText = "." Or grd.Columns(I).HeaderText = "" Then
                    sCeldaFin = pfcEX_NombreCelda(iColFinal, iRenglonDatos)
                    If I - 1 > 0 Then
                        sCelda = pfcEX_NombreCelda(I - 1, iRenglonFin)
                    Else
                        sCelda = pfcEX_NombreCelda(1, iRenglonFin)
                    End If
                    oApp.Range(sCeldaFin, sCelda).BorderAround(1)
                    iColFinal = I + 1
                End If
            Next
            ' Frames the block that follows the last separator, up to the last exported column.
            If iColFinal <= grd.ColumnCount - 1 Then
                sCeldaFin = pfcEX_NombreCelda(iColFinal, iRenglonDatos)
                sCelda = pfcEX_NombreCelda(grd.ColumnCount - iColumnaInicio, iRenglonFin)
                oApp.Range(sCeldaFin, sCelda).BorderAround(1)
            End If

            ' DATOS DEL ANALISIS TOTALES
            If iAux2 <> 0 Then
                ' Same blocks for the totals. iRenglonFin + 2 is the first totals row, because
                ' iRenglonFin + 1 is the spacer row.
                iColFinal = 1
                For I As Integer = iColumnaInicio + 1 To grd.ColumnCount - 1
                    If grd.Columns(I).HeaderText = "" Or grd.Columns(I).HeaderText = "." Or grd.Columns(I).HeaderText = "" Then
                        sCeldaFin = pfcEX_NombreCelda(iColFinal, iRenglonFin + 2)
                        If I - 1 > 0 Then
                            sCelda = pfcEX_NombreCelda(I - 1, iAux2)
                        Else
                            sCelda = pfcEX_NombreCelda(1, iAux2)
                        End If
                        oApp.Range(sCeldaFin, sCelda).BorderAround(1)
                        iColFinal = I + 1
                    End If
                Next
                If iColFinal <= grd.ColumnCount - 1 Then
                    sCeldaFin = pfcEX_NombreCelda(iColFinal, iRenglonFin + 2)
                    sCelda = pfcEX_NombreCelda(grd.ColumnCount - 1, iAux2)
                    oApp.Range(sCeldaFin, sCelda).BorderAround(1)
                End If
            End If
        End If

        ' DATOS ADICIONALES
        If lCantDatos > 0 And boDatosFinal = True Then
            ' Extra items below the listing take their row offsets from the row after the last
            ' written row. Unlike the upper pass, this pass does not move iRenglonIni.
            iRenglonFin = iRenglonIni
            For I As Long = 0 To lCantDatos - 1
                frmAP_Menu.ts2.Text = "Exportando datos adicionales (" & I + 1 & " / " & lCantDatos & ")"
                Dim a_DatosExcel() As String = Split(aDatos(I), "||", -1, CompareMethod.Text)
                If UBound(a_DatosExcel) > 1 Then
                    ' Records whose text is "ConfigMargenes" are skipped here and never written as
                    ' cells.
                    If a_DatosExcel(0) <> "ConfigMargenes" Then
                        oApp.Cells(iRenglonFin + CLng(a_DatosExcel(2)), CLng(a_DatosExcel(1))) = a_DatosExcel(0)
                        sCelda = pfcEX_NombreCelda(a_DatosExcel(1), iRenglonFin + CLng(a_DatosExcel(2)))
                        sCeldaFin = pfcEX_NombreCelda(a_DatosExcel(3), iRenglonFin + CLng(a_DatosExcel(4)))
                        pfcEX_FormateaRangoExcel(oApp, sCelda, sCeldaFin, a_DatosExcel(5), CLng(a_DatosExcel(6)), a_DatosExcel(7), (a_DatosExcel(8) = "-1"), (a_DatosExcel(9) = "-1"), a_DatosExcel(10), (a_DatosExcel(11) = "-1"), a_DatosExcel(12), (a_DatosExcel(13) = "-1"), a_DatosExcel(14))
                    End If
                End If
                a_DatosExcel = Nothing
            Next
        End If

        ' TOQUES FINALES
        frmAP_Menu.ts2.Text = "Toques finales"
        ' eliminación de columnas con 0 de ancho
        Dim Counter As Integer = 0
        ' Walks from right to left so that deleting a column does not shift the columns still to
        ' be checked. The loop starts at ColumnCount - 2, so the last grid column is never
        ' deleted, and Excel column A is always kept.
        For iColExcel As Integer = grd.ColumnCount - 2 To iColumnaInicio Step -1
            Dim iColActual As Long = iColExcel - iColumnaInicio + 1
            If grd.Columns(iColExcel).Width = 0 And iColActual > 1 Then
                sCelda = pfcEX_NombreCelda(iColActual, 1)
                sCeldaFin = pfcEX_NombreCelda(iColActual, iRenglonIni)
                If sCelda <> "" And sCeldaFin <> "" And iColActual > 0 Then
                    oApp.Range(sCelda, sCeldaFin).EntireColumn.Delete()
                End If
            End If
        Next

        ' OPCIONES DE TERMINADO LA IMPRESION
        oApp.Cells(1, 1).Select()
        ' The report goes out with Excel gridlines hidden; only the drawn borders are shown.
        oApp.ActiveWindow.DisplayGridLines = False

        frmAP_Menu.ts2.Text = "Exportacion terminada"
        Dim xRenglon As String = ""
        Dim xColumna As String = ""
        Dim sValor As String = ""
        Dim sValorHoja As String = ""
        ' iRenglonExc saves the row after the last written row. The column count and the alignment
        ' check in append mode both read this row.
        Dim iRenglonExc As Integer = iRenglonIni
        Dim iColumnasLibro As Integer = 0
        Dim iCountBlock As Integer = 0
        Dim iDiferente As Integer = 0

        ' Salva el libro en un archivo temporal
        If sArchivo <> "" Then
            frmAP_Menu.ts2.Text = "Guardando archivo"
            ' Without boAñadirDatos, an existing file is deleted and then replaced by SaveAs. With
            ' it, the new rows are merged into that file.
            If My.Computer.FileSystem.FileExists(sArchivo) And boAñadirDatos = False Then
                pfw_Archivo_Eliminar(sArchivo)
            End If
            If My.Computer.FileSystem.FileExists(sArchivo) = False Then
                obj_Excel.SaveAs(sArchivo)
            Else
                ' REVISA EL RANGO DE COLUMNAS
                iColumnasLibro = grd.ColumnCount - 1 - iColumnaInicio
                ' Counts the columns to compare: more than three blank cells in a row end the
                ' range. For example, with columns 1 and 2 filled and 3 to 6 blank, the count
                ' reaches 4 at column 6, giving 6 - 4 = 2.
                iCountBlock = 0
                iRenglonIni = iRenglonExc
                For iColActual As Integer = 1 To iColumnasLibro
                    sValor = oApp.Cells(iRenglonIni, iColActual).Value
                    If sValor = "" Then iCountBlock = iCountBlock + 1 Else iCountBlock = 0
                    If iCountBlock > 3 Then
                        iColumnasLibro = iColActual - iCountBlock
                        iCountBlock = 0
                        Exit For
                    End If
                Next
                ' Trailing blanks are trimmed; for example, 5 columns with the last 2 blank give
                ' 3.
                If iCountBlock > 0 Then iColumnasLibro = iColumnasLibro - iCountBlock

                ' VERIFICA QUE LOS DATOS SEAN IGUALES
                oApp.Visible = False
                ' From here on, Workbooks(1) is the new export and Workbooks(2) the opened file,
                ' in the order they were added to this Excel instance. The code switches between
                ' them with Activate, because oApp.Cells reads the active one.
                Dim objHojaOrig As Object = oApp.Workbooks.Open(sArchivo)
                iDiferente = 0
                iCountBlock = 0
                ' Aligns the two workbooks column by column. Each inserted column restarts the
                ' scan from column 1, through iCountBlock = 1. The loop ends after a pass with no
                ' insertion, or when a mismatch cannot be matched by a one-column shift, which
                ' sets iDiferente.
                Do
                    iRenglonIni = iRenglonExc
                    iCountBlock = 0
                    iDiferente = 0
                    For iColActual As Integer = 1 To iColumnasLibro
                        oApp.Workbooks(1).Activate()
                        sValor = oApp.Cells(iRenglonIni, iColActual).Value
                        oApp.Workbooks(2).Activate()
                        sValorHoja = CStr(oApp.Cells(iRenglonIni, iColActual).Value)
                        If sValor <> sValorHoja Then
                            ' revisar en y + 1
                            sValorHoja = oApp.Cells(iRenglonIni, iColActual + 1).Value
                            ' The existing file's next column does not match either, so the code
                            ' checks whether the new export's next column matches the existing
                            ' file's current one. If not, the layouts differ.
                            If sValor <> sValorHoja Then
                                oApp.Workbooks(1).Activate()
                                sValor = oApp.Cells(iRenglonIni, iColActual + 1).Value
                                oApp.Workbooks(2).Activate()
                                sValorHoja = oApp.Cells(iRenglonIni, iColActual).Value
                                If sValor <> sValorHoja Then
                                    iDiferente = 1
                                    Exit For
                                End If
                                ' With row 0, the reference is a whole column; for example, column
                                ' 3 gives "C:C".
                                xRenglon = pfcEX_NombreCelda(iColActual, 0, iColActual, 0)
                                oApp.Workbooks(2).Activate()
                                oApp.Columns(xRenglon).Select()
                                oApp.Selection.Insert(Shift:=-4161)
                                iCountBlock = 1
                                oApp.Cells(iRenglonIni, iColActual).Value = sValor
                                oApp.Workbooks(1).Activate()
                                If oApp.Cells(iRenglonIni - 1, iColActual).Value <> "" Then
                                    sValor = oApp.Cells(iRenglonIni - 1, iColActual).Value
                                    oApp.Workbooks(2).Activate()
                                    oApp.Cells(iRenglonIni - 1, iColActual).Value = sValor
                                End If
                                Exit For
                            End If
                            ' The existing file has an extra column at this position. Its value
                            ' and the cell above it are copied into a new blank column inserted in
                            ' the export, so both layouts line up.
                            sValor = CStr(oApp.Cells(iRenglonIni - 1, iColActual).Value)
                            sValorHoja = CStr(oApp.Cells(iRenglonIni, iColActual).Value)
                            xRenglon = pfcEX_NombreCelda(iColActual, 0, iColActual, 0)
                            oApp.Workbooks(1).Activate()
                            oApp.Cells(iRenglonIni, iColActual).Select()
                            oApp.Selection.EntireColumn.Insert()
                            oApp.Cells(iRenglonIni, iColActual).Value = sValorHoja
                            If sValor <> "" Then
                                oApp.Cells(iRenglonIni - 1, iColActual).Value = sValor
                            End If
                            oApp.Cells(iRenglonIni, iColActual).ColumnWidth = oApp.Cells(iRenglonIni, iColActual).ColumnWidth
                            iCountBlock = 1
                            ' The export gained a column, so the compare range grows by one.
                            iColumnasLibro = iColumnasLibro + 1
                            Exit For
                        End If
                    Next
                    If iDiferente > 0 Then Exit Do
                Loop While iCountBlock <> 0
                iRenglonIni = iRenglonFin

                ' SI LAS COLUMNAS COINCIDEN, AGREGA LOS DATOS AL FINAL
                If iDiferente = 0 Then
                    oApp.Workbooks(1).Activate()
                    ' Builds the source range from column A of the first data row to the last
                    ' compared column; for example, (1, 10, 5, 20) gives "A10:E20".
                    xColumna = pfcEX_NombreCelda(1, iRenglonDatos, iColumnasLibro, iRenglonIni)
                    oApp.Range(xColumna).Select()
                    oApp.Workbooks(2).Activate()
                    iRenglonIni = 1
                    ' Scans column A of the existing file until four empty cells in a row. If the
                    ' last filled row is 20, rows 21 to 24 bring the counter to 5, iRenglonIni
                    ' ends at 25, and subtracting 5 gives 20. The paste then starts at A21. If
                    ' column A is empty, the paste starts at A1.
                    Dim lRenglonesVacios As Long = 1
                    Do
                        If oApp.Cells(iRenglonIni, 1).Value <> "" Then
                            lRenglonesVacios = 1
                        Else
                            lRenglonesVacios = lRenglonesVacios + 1
                        End If
                        iRenglonIni = iRenglonIni + 1
                    Loop While lRenglonesVacios < 5
                    iRenglonIni -= 5

                    ' agrega los datos
                    sCeldaFin = pfcEX_NombreCelda(1, iRenglonIni + 1)
                    oApp.Workbooks(1).Activate()
                    oApp.Range(xColumna).Select()
                    ' Copying goes through the system clipboard, which is cleared after the paste.
                    oApp.Range(xColumna).Copy()
                    oApp.Workbooks(2).Activate()
                    oApp.Range(sCeldaFin).Select()
                    oApp.Range(sCeldaFin).PasteSpecial(-4104, -4142)
                    oApp.Range(sCeldaFin).Select()
                    Clipboard.Clear()

                    ' Salva el libro en un archivo
                    objHojaOrig.Save()
                    ' The existing file is saved with the appended rows, and the new export is
                    ' closed without saving.
                    obj_Excel.Close(False)
                Else
                    ' When the layouts differ, the existing file is closed unsaved, and the new
                    ' export stays open and is shown to the user.
                    oApp.Workbooks(1).Activate()
                    objHojaOrig.Close(False)
                End If
                pfcOBJ_Limpiar(objHojaOrig)
            End If
        End If

        ' DESPLIEGE LA HOJA DE EXCEL
        oApp.Visible = True

        frmAP_Menu.ts2.Text = "Limpiando objetos"
        ' Excel is made visible before the references are released, so the user keeps working with
        ' the open workbook.
        pfcOBJ_Limpiar(oApp)
        pfcOBJ_Limpiar(obj_Excel)

        frmAP_Menu.ts1.Text = ""
        frmAP_Menu.ts2.Text = ""
        frmAP_Menu.Enabled = True
        Cursor.Current = Cursors.Default
        Exit Sub

' A message appears only when a real error occurred. The jump taken when the registry key is
' missing carries Err.Number 0.
SubErr:
        If Err.Number <> 0 Then
            MsgBox("Error al Imprimir el Informe de " & aTitulos(0) & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, aTitulos(0))
        End If
        Resume SubLimpiar

SubLimpiar:
        ' When Excel was created, it is shown with whatever was filled so far before its
        ' references are passed to pfcOBJ_Limpiar.
        If boManejoErrores Then
            oApp.Visible = True
            pfcOBJ_Limpiar(oApp)
            pfcOBJ_Limpiar(obj_Excel)
        End If
        frmAP_Menu.Enabled = True
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns True when the user cancels the dialog or the file already exists. Returns False
    ''' after a successful write, and also after an error, because the error path reaches End
    ''' Function without setting a value.
    ''' </summary>
    Public Function pfcEX_Texto(ByVal grd As DataGridView, ByVal sSeparador As String, ByVal sArchivo As String, ByVal sTitulo As String) As Boolean
        On Error GoTo CatchErr
        frmAP_Menu.Enabled = False
        Cursor.Current = Cursors.WaitCursor

        ' CARGA LOS DATOS
        Dim sError As String = "Error al crear cargar los datos al exportar a texto"
        ' Skips the same leading hidden or zero-width columns as the Excel export.
        Dim iColumnaInicio As Integer = 0
        For I As Integer = 0 To grd.ColumnCount - 1
            If grd.Columns(I).Width = 0 Or grd.Columns(I).Visible = False Then
                iColumnaInicio = I + 1
            Else
                iColumnaInicio = I
                Exit For
            End If
        Next
        Dim sCodigo As String = ""
        ' An empty separator becomes "|".
        If sSeparador = "" Then sSeparador = "|"
        For J As Integer = 0 To grd.Rows.Count - 1
            Dim sGrupo As String = ""
            Dim sRenglon As String = ""
            ' Uses the same totals test as the Excel export: a TOTAL or SUMA row among the last
            ' three grid rows ends the text at the row before it.
            If J + 2 >= grd.Rows.Count - 1 Then
                For I As Integer = iColumnaInicio To IIf(grd.ColumnCount - 1 > 3, 3, grd.ColumnCount - 1)
                    If grd.Item(I, J).Value IsNot Nothing AndAlso (InStr(1, grd.Item(I, J).Value.ToString, "TOTAL", CompareMethod.Text) > 0 Or InStr(1, grd.Item(I, J).Value.ToString, "SUMA", CompareMethod.Text) > 0) Then
                        sGrupo = "TOTALES"
                        Exit For
                    End If
                Next
                If sGrupo = "TOTALES" Then
                    Exit For
                End If
            End If
            For I As Integer = iColumnaInicio To grd.ColumnCount - 1
                If grd.Columns(I).Width > 0 And grd.Columns(I).Visible = True Then
                    Dim sCodigoColumna As String = If(grd.Item(I, J).Value Is Nothing, "", grd.Item(I, J).Value.ToString)
                    If sCodigoColumna = "." Then sCodigoColumna = ""
                    ' A separator is added only after a non-empty line so far. "A", "", "C" gives
                    ' "A||C", while "", "B" gives just "B".
                    sRenglon = IIf(sRenglon <> "", sRenglon & sSeparador, "") & sCodigoColumna
                End If
            Next
            ' Rows are joined with CRLF, again adding a break only after non-empty text, so a line
            ' that is still empty adds no break.
            sCodigo = IIf(sCodigo <> "", sCodigo & vbNewLine, "") & sRenglon
        Next
        ' The form is re-enabled before the save dialog, so the dialog and later messages are not
        ' blocked by the disabled form.
        frmAP_Menu.Enabled = True
        Cursor.Current = Cursors.Default

        Dim objSave As New Windows.Forms.SaveFileDialog
        objSave.Title = "ZenroRel"
        objSave.DefaultExt = "txt"
        objSave.Filter = "Archivos de texto|*.txt"
        objSave.FileName = sArchivo
        objSave.CheckFileExists = False
        objSave.CheckPathExists = False
        Dim sUbicacion As String = ""
        ' The same key, Ubic_EX_Txt, is passed to pfaUbic before the dialog, which supplies the
        ' starting folder, and after it with the chosen folder.
        pfaUbic("Ubic_EX_Txt", sUbicacion, False)
        objSave.InitialDirectory = sUbicacion
        If objSave.ShowDialog <> DialogResult.OK Then Return True

        ' AGREGA EL NOMBRE DEL ARCHIVO
        sArchivo = objSave.FileName

        ' REVISA LOS DIRECTORIOS
        If My.Computer.FileSystem.FileExists(sArchivo) Then
            ' Existing files are never overwritten; the user must delete the file first.
            MsgBox("El archivo ya existe, debe de eliminar el archivo existente antes de crear un nuevo archivo", MsgBoxStyle.Critical, sTitulo)
            Return True
        End If

        ' VERIFICA EL DIRECTORIO
        sUbicacion = pfwPath_Dir(sArchivo)
        ' The chosen folder is passed to pfaUbic and pfwPath_DirVerif before writing.
        pfaUbic("Ubic_EX_Txt", sUbicacion, True)
        pfwPath_DirVerif(sUbicacion)

        ' ESCRIBE EL ARCHIVO
        My.Computer.FileSystem.WriteAllText(sArchivo, sCodigo, False)
        ' WriteAllText with append False creates the file with the joined text. The user may then
        ' open it through pfw_Archivo_Abrir.
        If MsgBox("El archivo fue exportado exitosamente, ¿ desea abrirlo en este momento ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, sTitulo) = MsgBoxResult.Yes Then
            pfw_Archivo_Abrir(sArchivo)
        End If
        Return False
' On error, the message is shown and control resumes at TheEnd, which re-enables the form.
CatchErr:
        If Err.Number <> 0 Then
            MsgBox("Error al exportar el archivo de texto" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, sTitulo)
        End If
        Resume TheEnd
TheEnd:
        frmAP_Menu.Enabled = True
        Cursor.Current = Cursors.Default
    End Function

    ''' <summary>
    ''' Builds an A1-style reference from 1-based columns and rows. Each of the four characters of
    ''' sPonerSig, when "1", puts a "$" before column 1, row 1, column 2 and row 2. With the default
    ''' "0000", (3, 5) gives "C5".
    ''' </summary>
    Private Function pfcEX_NombreCelda(ByVal lColumna As Long, ByVal iRenglon As Long, Optional ByVal lColumna2 As Long = 0, Optional ByVal iRenglon2 As Long = 0, Optional ByVal sPonerSig As String = "0000") As String
        On Error Resume Next
        ' Descripción: Esta Función elabora el Nombre de las Celdas del Libro de Excel
        Dim cNombreCelda As String = ""
        ' Columns 1 to 26 map straight to the letters A to Z through Chr(64 + n).
        If lColumna <= 26 And lColumna > 0 Then
            cNombreCelda = IIf(Mid(sPonerSig, 1, 1) = "1", "$", "") & Chr(64 + lColumna)
        Else
            Dim lNumero As Long
            Dim lResto As Long
            ' Column 0 adds no letters, so (0, 5) gives just "5".
            If lColumna > 0 Then
                cNombreCelda = IIf(Mid(sPonerSig, 1, 1) = "1", "$", "")
                ' SI ES MAYOR A 26, PRIMER DIGITO
                lNumero = lColumna
                ' Peels off the leading letter. For 28: 28 Mod 26 = 2, the quotient is 1, giving
                ' "A", and 2 is left, giving "B", so "AB". For 52: the remainder is 0, so the
                ' quotient 2 is lowered to 1, giving "A", and 26 is left, giving "Z", so "AZ" and
                ' not "B@".
                Do While lNumero > 26
                    If lNumero Mod 26 = 0 Then
                        lResto = lNumero \ 26
                        lResto = lResto - 1
                    Else
                        lResto = lNumero \ 26
                    End If
                    cNombreCelda = cNombreCelda & Chr(64 + lResto)
                    lNumero = lNumero - (lResto * 26)
                Loop
                ' VERIFICA EL RESTO
                If lNumero = 0 Then lNumero = 1
                cNombreCelda = cNombreCelda & Chr(64 + lNumero)
            End If
        End If
        ' A row of 0 or less is left out, which gives whole-column references such as "C:C" when
        ' both rows are 0.
        If iRenglon > 0 Then
            cNombreCelda = cNombreCelda & IIf(Mid(sPonerSig, 2, 1) = "1", "$", "") & Format(iRenglon, "0")
        End If
        ' The ":" and second part are added only when a second column or row is given. The column
        ' letters follow the same rules as the first part.
        If lColumna2 > 0 Or iRenglon2 > 0 Then
            cNombreCelda = cNombreCelda & ":"
            If lColumna2 <= 26 And lColumna2 > 0 Then
                cNombreCelda = cNombreCelda & IIf(Mid(sPonerSig, 3, 1) = "1", "$", "") & Chr(64 + lColumna2)
            Else
                Dim lNumero As Long
                Dim lResto As Long
                If lColumna2 > 0 Then
                    lNumero = lColumna2
                    cNombreCelda = cNombreCelda & IIf(Mid(sPonerSig, 3, 1) = "1", "$", "")
                    ' SI ES MAYOR A 26, PRIMER DIGITO
                    Do While lNumero > 26
                        If lNumero Mod 26 = 0 Then
                            lResto = lNumero \ 26
                            lResto = lResto - 1
                        Else
                            lResto = lNumero \ 26
                        End If
                        cNombreCelda = cNombreCelda & Chr(64 + lResto)
                        lNumero = lNumero - (lResto * 26)
                    Loop
                    ' VERIFICA EL RESTO
                    cNombreCelda = cNombreCelda & Chr(64 + lNumero)
                End If
            End If
            If iRenglon2 > 0 Then
                cNombreCelda = cNombreCelda & IIf(Mid(sPonerSig, 4, 1) = "1", "$", "") & Format(iRenglon2, "0")
            End If
        End If
        Return cNombreCelda
    End Function

    ''' <summary>
    ''' Styles the range parIR:parFR by selecting it in parObj, the Excel application, and setting
    ''' properties on Selection. Each call therefore moves the selection on the active sheet.
    ''' Returns False when it finishes and True when the user cancels after an error. The calls in
    ''' this module ignore that result.
    ''' </summary>
    Private Function pfcEX_FormateaRangoExcel(ByVal parObj As Object, _
                                  ByVal parIR As String, _
                                  ByVal parFR As String, _
                                  ByVal parSize As Single, _
                                  ByVal parColorLetra As Integer, _
                                  ByVal parColCeld As Integer, _
                                  ByVal parFontBold As Boolean, _
                                  ByVal parCuadro As Boolean, _
                                  ByVal parAlin As Long, _
                                  ByVal parMerge As Boolean, _
                                  ByVal parVAlin As Long, _
                                  ByVal parWrapText As Boolean, _
                                  Optional ByVal sFormato As String = "") As Boolean

        Err.Clear()
        Dim sError As String = "Error al Exportar a Excel. (Inicio)"
        On Error GoTo subError
        ' Si el rango no es una casilla
        If parIR <> parFR Then
            parObj.Range(parIR & ":" & parFR).Select()
        Else
            parObj.Range(parIR).Select()
        End If

        With parObj.Selection
            If parIR <> parFR Then
                sError = "Error al Exportar a Excel. (Combinar celdas)"
                ' Cells are merged only when the range covers more than one cell and parMerge is
                ' set; Merge(False) makes one merged cell, not one per row.
                If parMerge = True Then
                    .Merge(False)
                End If
            End If
            sError = "Error al Exportar a Excel. (Alineación)"
            ' Choose picks by 1-based index. parAlin gives 1 left, 2 centre, 3 right, 4 justify;
            ' parVAlin gives 1 top, 2 centre, 3 bottom. This matches the 1/2/3 mapping the callers
            ' derive from grid alignment.
            .HorizontalAlignment = Choose(parAlin, xlAlignLeft, xlAlignCenter, xlAlignRight, xlAlignJust)
            .VerticalAlignment = Choose(parVAlin, xlAlignTop, xlAlignCenter, xlAlignBottom)
            sError = "Error al Exportar a Excel. (Bordes)"
            ' parCuadro sets LineStyle 1 (continuous) on every border of the selection, or 0.
            .Borders.LineStyle = IIf(parCuadro = True, 1, 0)
            sError = "Error al Exportar a Excel. (Alto Fuente)"
            .Font.Size = parSize
            sError = "Error al Exportar a Excel. (Fuente Color)"
            .Font.ColorIndex = parColorLetra
            sError = "Error al Exportar a Excel. (Color interno)"
            ' Values above 60 are taken as a full colour, as ColorTranslator.ToOle returns, and
            ' smaller ones as a palette index; for example, 37 in the header row is an index and
            ' 16777215 is a colour.
            If parColCeld > 60 Then
                .Interior.Color = parColCeld
            Else
                .Interior.ColorIndex = parColCeld
            End If
            .Font.Bold = parFontBold
            sError = "Error al Exportar a Excel. (Ajustar texto)"
            .WrapText = parWrapText
            sError = "Error al Exportar a Excel. (Formato)"
            ' An empty format leaves the cell's existing number format unchanged.
            If sFormato <> "" Then
                .NumberFormat = sFormato
            End If
        End With
        sError = "Error al Exportar a Excel.  (Salir)"
        Exit Function
' After an error the user may retry, which runs the failed statement again through Resume, or
' cancel, which stops styling this range and returns True.
subError:
        If Err.Number <> 0 Then
            Select Case MsgBox("Error al Exportar a Excel." & vbCrLf _
                & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.RetryCancel, "Exportación a Excel")
                Case MsgBoxResult.Ignore
                    Resume Next
                Case MsgBoxResult.Cancel
                    Return True
                Case MsgBoxResult.Retry
                    Resume
            End Select
        End If
        Return True
    End Function
End Module

' Builds a sample trial balance in a new Excel workbook through late-bound COM automation, showing
' the layout used by the Excel trial balance import. The function writes a title row, an optional
' header row and five fixed account rows, then makes Excel visible. It reads the shared gsTexto
' flag to honour a cancelled progress run. On an error or a cancellation it shows a message
' captioned from the menu form and quits the Excel instance it started.
Imports System.Data
Imports System.Data.Odbc
Imports System.Web.Services
Imports Newtonsoft.Json

Partial Module modXML
#Region "importar balanza de comprobación - Excel"

    ''' <summary>
    ''' Returns False only when the workbook is built and shown. The result starts as True, so any
    ''' jump to ErrorCatch, including a cancellation, returns True. boBuscarCol adds the bold,
    ''' bordered column header row.
    ''' </summary>
    Public Function pfrIMP_Excel_Balanza_Ej(boBuscarCol As Boolean) As Boolean
        Dim boCerrar_Excel = False


        On Error GoTo ErrorCatch
        pfrIMP_Excel_Balanza_Ej = True
        Dim mensaje As String

        ' mensaje is reassigned before each stage so an error message names the stage that failed.
        ' This first text covers CreateObject failing when Excel cannot be started.
        mensaje = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 para poder realizar la exportación. Favor de Verificar...."
        Dim exApp_Excel = CreateObject("Excel.Application")
        Dim nRow As Long
        Dim boIMP As Boolean = True

        ' A cancelled progress run jumps to ErrorCatch without raising an error, so Err.Number
        ' stays 0 and the cancellation message is chosen there.
        If gsTexto = "Progreso-Cancelar" Then
            GoTo ErrorCatch
        End If


        mensaje = "Error al abrir el archivo de Excel"

        exApp_Excel.Workbooks.Add()

        mensaje = "Error al verificar el archivo de Excel"

        nRow = 1
        exApp_Excel.Cells(1, 1).Value = "Balanza de comprobación al"
        exApp_Excel.Cells(1, 2).Value = "31/Oct/2014"

        ' Row 1 holds the title, so the accounts start on row 3 with headers and on row 2 without
        ' them.
        nRow = nRow + 1
        If boBuscarCol = True Then
            exApp_Excel.Cells(nRow, 1).Value = "Número de Cuenta"
            exApp_Excel.Cells(nRow, 2).Value = "Nombre de la Cuenta"
            exApp_Excel.Cells(nRow, 3).Value = "Saldo Inicial"
            exApp_Excel.Cells(nRow, 4).Value = "Debe"
            exApp_Excel.Cells(nRow, 5).Value = "Haber"
            exApp_Excel.Cells(nRow, 6).Value = "Saldo Final"
            exApp_Excel.Range("A" + Format(nRow, "0") + ":" + "F" + Format(nRow, "0")).Select()
            exApp_Excel.Selection.Font.Bold = True
            ' -4108 is Excel's centre alignment constant and LineStyle 1 is a continuous border.
            exApp_Excel.Selection.HorizontalAlignment = -4108
            exApp_Excel.Selection.Borders.LineStyle = 1
            exApp_Excel.Selection.Interior.ColorIndex = 37
            nRow = nRow + 1
        End If

        ' ColumnWidth applies to the whole column, so the row used here only picks the column.
        exApp_Excel.Cells(nRow, 1).ColumnWidth = 30
        exApp_Excel.Cells(nRow, 2).ColumnWidth = 42
        exApp_Excel.Cells(nRow, 3).ColumnWidth = 30
        exApp_Excel.Cells(nRow, 4).ColumnWidth = 30
        exApp_Excel.Cells(nRow, 5).ColumnWidth = 30
        exApp_Excel.Cells(nRow, 6).ColumnWidth = 30

        ' Amounts are written as text with thousands separators and two decimals, not as numeric
        ' values.
        exApp_Excel.Cells(nRow, 1).Value = "000-100"
        exApp_Excel.Cells(nRow, 2).Value = "ACTIVO"
        exApp_Excel.Cells(nRow, 3).Value = "450,000.00"
        exApp_Excel.Cells(nRow, 4).Value = "135,500.00"
        exApp_Excel.Cells(nRow, 5).Value = "135,500.00"
        exApp_Excel.Cells(nRow, 6).Value = "450,500.00"
        nRow = nRow + 1

        exApp_Excel.Cells(nRow, 1).Value = "102-000"
        exApp_Excel.Cells(nRow, 2).Value = "Bancos"
        exApp_Excel.Cells(nRow, 3).Value = "150,000.00"
        exApp_Excel.Cells(nRow, 4).Value = "60,500.00"
        exApp_Excel.Cells(nRow, 5).Value = "60,500.00"
        exApp_Excel.Cells(nRow, 6).Value = "150,000.00"
        nRow = nRow + 1

        exApp_Excel.Cells(nRow, 1).Value = "103-000"
        exApp_Excel.Cells(nRow, 2).Value = "Clientes"
        exApp_Excel.Cells(nRow, 3).Value = "5,700.00"
        exApp_Excel.Cells(nRow, 4).Value = "60,500.00"
        exApp_Excel.Cells(nRow, 5).Value = "60,500.00"
        exApp_Excel.Cells(nRow, 6).Value = "5,700.00"
        nRow = nRow + 1

        exApp_Excel.Cells(nRow, 1).Value = "000-200"
        exApp_Excel.Cells(nRow, 2).Value = "PASIVO"
        exApp_Excel.Cells(nRow, 3).Value = "-105,600.00"
        exApp_Excel.Cells(nRow, 4).Value = "85,200.00"
        exApp_Excel.Cells(nRow, 5).Value = "75,200.00"
        exApp_Excel.Cells(nRow, 6).Value = "-115,600.00"
        nRow = nRow + 1

        exApp_Excel.Cells(nRow, 1).Value = "200-000"
        exApp_Excel.Cells(nRow, 2).Value = "Proveedores"
        exApp_Excel.Cells(nRow, 3).Value = "25,000.00"
        exApp_Excel.Cells(nRow, 4).Value = "15,000.00"
        exApp_Excel.Cells(nRow, 5).Value = "15,000.00"
        exApp_Excel.Cells(nRow, 6).Value = "25,000.00"
        nRow = nRow + 1

        If boBuscarCol = True And boCerrar_Excel = True Then
            nRow = nRow + 5
            exApp_Excel.Cells(nRow, 1).Value = "Nombres para los encabezados de las columnas"
            exApp_Excel.Range("A" + Format(nRow, "0") + ":" + "F" + Format(nRow, "0")).Select()
            exApp_Excel.Selection.Font.Bold = True
            exApp_Excel.Selection.HorizontalAlignment = -4108
            exApp_Excel.Selection.Borders.LineStyle = 1
            exApp_Excel.Selection.Interior.ColorIndex = 37
            exApp_Excel.Selection.Merge(False)
        End If

        ' Making Excel visible hands the workbook to the user. The function then exits before
        ' Salir, so this instance stays open.
        exApp_Excel.Visible = True

        boIMP = False

        pfrIMP_Excel_Balanza_Ej = False

        Exit Function

ErrorCatch:
        ' A nonzero Err.Number appends the error number and description to the stage message. With
        ' no error, only the cancellation case replaces the message.
        If Err.Number <> 0 Then
            mensaje = mensaje + vbNewLine + "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then
                mensaje = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If
        MsgBox(mensaje, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        ' Resume Salir clears the error state before cleanup. The cancellation path reaches Salir
        ' by falling through.
        If Err.Number <> 0 Then Resume Salir

Salir:
        ' boIMP is still True on every path that reaches here, so Excel is quit with alerts turned
        ' off to keep it from prompting to save the unsaved workbook.
        If boIMP Then
            exApp_Excel.DisplayAlerts = False
            exApp_Excel.Quit()
            exApp_Excel.DisplayAlerts = True
        End If
        Exit Function

    End Function
#End Region


End Module

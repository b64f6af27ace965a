' Builds a sample Excel workbook through late-bound COM automation, showing two example accounting
' pólizas, each with a header row, a data row, a detail header and four cargo/abono movements. Any
' runtime error jumps to SALIR, where the message in sError for the step in progress is shown.
' gsTexto is read as a cancel flag before the workbook is added. On the error or cancel path it is
' set to a fixed value at the end.
Imports ADODB
Imports ACEBase
Imports System.Data.SqlClient
Imports ACEcalCore
Imports Newtonsoft.Json
Imports ZenroRel.modBases
Imports ZenroRel.modReportesRecurrentes

Partial Module modXML


    ''' <summary>
    ''' Returns False only when the sheet was built and made visible. It returns True when the error
    ''' or cancel path at SALIR runs.
    ''' </summary>
    Public Function pfrIMP_Excel_Poliza_Ej() As Boolean
        On Error GoTo SALIR

        ' Starts as True so that every exit through SALIR reports failure without setting the
        ' result again.
        pfrIMP_Excel_Poliza_Ej = True

        Dim xlsApp As Object ' Excel.Application
        Dim xlsHoja As Object

        Dim lCont1 As Long
        Dim lCont2 As Long
        Dim lCont3 As Long
        Dim lCont4 As Long
        Dim bCancelar As Boolean

        Const cAutoWidth As Boolean = True

        Dim bError As Boolean
        Dim bHayExcel As Boolean
        Dim sError As String

        'VERIFICA QUE SE HALLA EJECUTADO LA LECTURA DEL 
        'ARCHIVO ANTERIOR, SI NO ES ASI SE TERMINA EL PROCESO

        sError = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 para poder realizar la exportación. Favor de Verificar...."

        'SI OCURRE ALGÚN ERROR EN ESTA PARTE SE TERMINA EL PROCESO
        xlsApp = CreateObject("Excel.Application")

        ' From here on, a created Excel instance exists. CERRAR quits it only when this flag is
        ' still True, so a failed CreateObject never reaches Quit.
        bError = True

        ' If cancel was requested, the code jumps to SALIR with no active error, so the
        ' cancellation message is shown and the new Excel instance is quit.
        If gsTexto = "Progreso-Cancelar" Then GoTo SALIR

        sError = "Error al abrir el archivo de Excel"
        xlsApp.Workbooks.Add()

        ' Every later failure in building the sheet reports this single message plus the error
        ' number and description.
        sError = "Error al verificar el archivo de Excel"

        lCont1 = 1

        xlsApp.Cells(lCont1, 1).Value = "Póliza"
        xlsApp.Cells(lCont1, 2).Value = "Número"
        xlsApp.Cells(lCont1, 3).Value = "Fecha"
        xlsApp.Cells(lCont1, 4).Value = "Concepto"

        ' Formatting acts on Selection, so each Select must come before the property changes.
        ' Format(lCont1, "0") turns the row number into digits, giving "A1:D1" here. The value
        ' -4108 is Excel's center alignment constant, 1 is a continuous border line and 37 is a
        ' palette index.
        xlsApp.Range("A" & Format(lCont1, "0") & ":D" & Format(lCont1, "0")).Select()
        xlsApp.Selection.Font.Bold = True
        xlsApp.Selection.HorizontalAlignment = -4108
        xlsApp.Selection.Borders.LineStyle = 1
        xlsApp.Selection.Interior.ColorIndex = 37

        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "Ingresos"
        xlsApp.Cells(lCont1, 2).Value = "25"
        xlsApp.Cells(lCont1, 3).Value = "25-Oct-2006"
        xlsApp.Cells(lCont1, 4).Value = "Cobranza Facturas 2174 y 526"

        ' Only the first three cells of the póliza row are centered, while the border covers A
        ' through D.
        xlsApp.Range("A" & Format(lCont1, "0") & ":C" & Format(lCont1, "0")).Select()
        xlsApp.Selection.HorizontalAlignment = -4108

        xlsApp.Range("A" & Format(lCont1, "0") & ":D" & Format(lCont1, "0")).Select()
        xlsApp.Selection.Borders.LineStyle = 1

        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "Número de Cuenta"
        xlsApp.Cells(lCont1, 2).Value = "Tipo de Movimiento"
        xlsApp.Cells(lCont1, 3).Value = "Importe"
        xlsApp.Cells(lCont1, 4).Value = "Referencia"
        xlsApp.Cells(lCont1, 5).Value = "Concepto"

        xlsApp.Range("A" & Format(lCont1, "0") & ":E" & Format(lCont1, "0")).Select()
        xlsApp.Selection.Font.Bold = True
        xlsApp.Selection.HorizontalAlignment = -4108
        xlsApp.Selection.Borders.LineStyle = 1
        xlsApp.Selection.Interior.ColorIndex = 37

        lCont1 += 1
        ' lCont4 marks the first movement row so the whole detail block can be bordered at once.
        ' In the first póliza the detail header is row 3, so movements fill rows 4 to 7.
        lCont4 = lCont1

        ' Each movement is paired with an opposite movement of the same amount, reference and
        ' concept, so cargos and abonos balance within each póliza.
        xlsApp.Cells(lCont1, 1).Value = "103-002"
        xlsApp.Cells(lCont1, 2).Value = "Abono"
        xlsApp.Cells(lCont1, 3).Value = " 7,780.04 "
        xlsApp.Cells(lCont1, 4).Value = "F-2174"
        xlsApp.Cells(lCont1, 5).Value = "Cheque Banorte # 547"

        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "102-001"
        xlsApp.Cells(lCont1, 2).Value = "Cargo"
        xlsApp.Cells(lCont1, 3).Value = " 7,780.04 "
        xlsApp.Cells(lCont1, 4).Value = "F-2174"
        xlsApp.Cells(lCont1, 5).Value = "Cheque Banorte # 547"

        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "103-002"
        xlsApp.Cells(lCont1, 2).Value = "Abono"
        xlsApp.Cells(lCont1, 3).Value = " 924.15"
        xlsApp.Cells(lCont1, 4).Value = "F-526"
        xlsApp.Cells(lCont1, 5).Value = "Cheque HSBC # 132"

        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "102-001"
        xlsApp.Cells(lCont1, 2).Value = "Cargo"
        xlsApp.Cells(lCont1, 3).Value = " 924.15"
        xlsApp.Cells(lCont1, 4).Value = "F-526"
        xlsApp.Cells(lCont1, 5).Value = "Cheque HSBC # 132"

        ' With lCont4 = 4 and lCont1 = 7 this builds "A4:B7" for centering and then "A4:E7" for
        ' borders.
        xlsApp.Range("A" & Format(lCont4, "0") & ":B" & Format(lCont1, "0")).Select()
        xlsApp.Selection.HorizontalAlignment = -4108
        xlsApp.Range("A" & Format(lCont4, "0") & ":E" & Format(lCont1, "0")).Select()
        xlsApp.Selection.Borders.LineStyle = 1

        ' The second póliza starts directly below, on row 8. Its movements land on rows 11 to 14,
        ' and the later ranges become "A11:B14" and "A11:E14".
        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "Póliza"
        xlsApp.Cells(lCont1, 2).Value = "Número"
        xlsApp.Cells(lCont1, 3).Value = "Fecha"
        xlsApp.Cells(lCont1, 4).Value = "Concepto"

        xlsApp.Range("A" & Format(lCont1, "0") & ":D" & Format(lCont1, "0")).Select()
        xlsApp.Selection.Font.Bold = True
        xlsApp.Selection.HorizontalAlignment = -4108
        xlsApp.Selection.Borders.LineStyle = 1
        xlsApp.Selection.Interior.ColorIndex = 37

        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "Egresos"
        xlsApp.Cells(lCont1, 2).Value = "33"
        xlsApp.Cells(lCont1, 3).Value = "18-Dic-2006"
        xlsApp.Cells(lCont1, 4).Value = "Pago a provedores"

        xlsApp.Range("A" & Format(lCont1, "0") & ":C" & Format(lCont1, "0")).Select()
        xlsApp.Selection.HorizontalAlignment = -4108

        xlsApp.Range("A" & Format(lCont1, "0") & ":D" & Format(lCont1, "0")).Select()
        xlsApp.Selection.Borders.LineStyle = 1

        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "Número de Cuenta"
        xlsApp.Cells(lCont1, 2).Value = "Tipo de Movimiento"
        xlsApp.Cells(lCont1, 3).Value = "Importe"
        xlsApp.Cells(lCont1, 4).Value = "Referencia"
        xlsApp.Cells(lCont1, 5).Value = "Concepto"

        xlsApp.Range("A" & Format(lCont1, "0") & ":E" & Format(lCont1, "0")).Select()
        xlsApp.Selection.Font.Bold = True
        xlsApp.Selection.HorizontalAlignment = -4108
        xlsApp.Selection.Borders.LineStyle = 1
        xlsApp.Selection.Interior.ColorIndex = 37

        lCont1 += 1
        lCont4 = lCont1

        xlsApp.Cells(lCont1, 1).Value = "201-105"
        xlsApp.Cells(lCont1, 2).Value = "Cargo"
        xlsApp.Cells(lCont1, 3).Value = " 2,478.21"
        xlsApp.Cells(lCont1, 4).Value = "CH-354"
        xlsApp.Cells(lCont1, 5).Value = "Fact. A-7841"

        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "102-001"
        xlsApp.Cells(lCont1, 2).Value = "Abono"
        xlsApp.Cells(lCont1, 3).Value = " 2,478.21"
        xlsApp.Cells(lCont1, 4).Value = "CH-354"
        xlsApp.Cells(lCont1, 5).Value = "Fact. A-7841"

        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "201-078"
        xlsApp.Cells(lCont1, 2).Value = "Cargo"
        xlsApp.Cells(lCont1, 3).Value = " 3,740.05"
        xlsApp.Cells(lCont1, 4).Value = "CH-355"
        xlsApp.Cells(lCont1, 5).Value = "Fact. 7458705"

        lCont1 += 1

        xlsApp.Cells(lCont1, 1).Value = "102-001"
        xlsApp.Cells(lCont1, 2).Value = "Abono"
        xlsApp.Cells(lCont1, 3).Value = " 3,740.05"
        xlsApp.Cells(lCont1, 4).Value = "CH-355"
        xlsApp.Cells(lCont1, 5).Value = "Fact. 7458705"

        xlsApp.Range("A" & Format(lCont4, "0") & ":B" & Format(lCont1, "0")).Select()
        xlsApp.Selection.HorizontalAlignment = -4108

        xlsApp.Range("A" & Format(lCont4, "0") & ":E" & Format(lCont1, "0")).Select()
        xlsApp.Selection.Borders.LineStyle = 1

        ' lCont4 is reused here as a column counter. This sets a fixed width of 22 for columns A
        ' through E.
        For lCont4 = 1 To 5
            xlsApp.Cells(1, lCont4).ColumnWidth = 22
        Next lCont4

        xlsApp.Range("A1").Select()

        ' Excel is left open and visible for the user. bError is cleared next so no cleanup step
        ' quits it.
        xlsApp.Visible = True

        bError = False

        ' Exit Function skips SALIR and CERRAR, so gsTexto is not reset on success.
        pfrIMP_Excel_Poliza_Ej = False
        Exit Function

SALIR:
        ' A nonzero Err.Number means a real failure. With no error, reaching this point means the
        ' cancel check at the start sent control here.
        If Err.Number Then
            sError = sError & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        ElseIf gsTexto = "Progreso-Cancelar" Then
            sError = "Cancelación por el Usuario del proceso de importacion"
        End If

        ' The dialog title is taken from the main menu form's ts1 text.
        MsgBox(sError, MsgBoxStyle.Critical, My.Forms.frmAP_Menu.ts1.Text)

        bHayExcel = False
        ' Resume clears the active error before cleanup. On the cancel path there is no error, so
        ' execution simply falls through into CERRAR.
        If Err.Number Then Resume CERRAR

CERRAR:
        If bError Then
            ' Alerts are turned off so Quit does not ask to save the unsaved workbook, then turned
            ' back on.
            xlsApp.DisplayAlerts = False
            xlsApp.Quit()
            xlsApp.DisplayAlerts = True
        End If

        ' Resets the shared cancel flag so a later run does not start as cancelled.
        gsTexto = "Progreso||Cancelar"
    End Function

End Module

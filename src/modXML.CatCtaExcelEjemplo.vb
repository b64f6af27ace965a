' Builds a sample chart-of-accounts worksheet in a new Excel workbook through late-bound COM
' automation, optionally with a formatted header row, and leaves Excel visible for the user. The
' single function moves a row cursor down the sheet, writing seven fixed account rows. A runtime
' error and a user cancel signalled through the shared gsTexto value both end in one handler that
' shows a message and, if Excel was started but not yet shown, quits it. Option Strict Off is what
' allows the untyped Excel object's members to be called at run time.
Option Strict Off
Option Explicit On
Imports Newtonsoft.Json
Imports System.Xml, System.IO
Partial Module modXML

    ''' <summary>
    ''' Returns False once the sheet is shown, and True when an error or a cancellation took the
    ''' handler path; boBuscarCol adds the header row.
    ''' </summary>
    Public Function pfrIMP_Excel_CatCta_Ej(ByVal boBuscarCol As Boolean) As Boolean
        Dim vlAgregarNota As Boolean = False
        On Error GoTo pfError
        ' Starts as True so that any jump to pfError keeps the failure result; only the end of the
        ' success path clears it.
        pfrIMP_Excel_CatCta_Ej = True
        '
        Dim vlExcel
        Dim vlMensajeError As String
        Dim vlHoja As Long
        Dim vlAbriExcel As Boolean
        ' vlMensajeError is reassigned before each stage so that the handler reports which stage
        ' failed, with the error number and description appended.
        vlMensajeError = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar " & _
                        "con la versión 97 - 2013 para poder realizar la exportación. Favor de Verificar...."
        vlExcel = CreateObject("Excel.Application")
        ' Marks that Excel is running but still hidden, so the cleanup at pfSalida must quit it.
        vlAbriExcel = True
        '
        If gsTexto = "Progreso-Cancelar" Then
            ' Reaches pfError with Err.Number still 0, which is how the handler tells a
            ' cancellation from a real error.
            GoTo pfError ' Función abortada por el usuario
        End If
        '
        vlMensajeError = "Error al abrir el archivo de Excel"
        vlExcel.Workbooks.Add() ' Add.
        '
        vlMensajeError = "Error al verificar el archivo de Excel"
        '
        If boBuscarCol = True Then
            vlExcel.Cells(1, 1).Value = "Número de Cuenta"
            vlExcel.Cells(1, 2).Value = "Nombre de la Cuenta"
            vlExcel.Cells(1, 3).Value = "Subcuenta De"
            vlExcel.Cells(1, 4).Value = "Acredora / Deudora"
            vlExcel.Cells(1, 5).Value = "Nivel"
            vlExcel.Cells(1, 6).Value = "Tipo de la Cuenta"
            vlExcel.Cells(1, 7).Value = "Código Agrupador del SAT"
            vlExcel.Range("A1:G1").Select()
            vlExcel.Selection.Font.Bold = True
            vlExcel.Selection.HorizontalAlignment = -4108
            vlExcel.Selection.Borders.LineStyle = 1
            vlExcel.Selection.Interior.ColorIndex = 37
            ' vlHoja is the next row to write, so data starts below the header at row 2, or at row
            ' 1 without the header.
            vlHoja = 2
        Else
            vlHoja = 1
        End If
        '
        vlExcel.Cells(vlHoja, 1).ColumnWidth = 30
        vlExcel.Cells(vlHoja, 2).ColumnWidth = 42
        vlExcel.Cells(vlHoja, 3).ColumnWidth = 30
        vlExcel.Cells(vlHoja, 4).ColumnWidth = 30
        vlExcel.Cells(vlHoja, 5).ColumnWidth = 30
        vlExcel.Cells(vlHoja, 6).ColumnWidth = 42
        vlExcel.Cells(vlHoja, 7).ColumnWidth = 42
        ' Inserta datos
        vlExcel.Cells(vlHoja, 1).Value = "102-000"
        vlExcel.Cells(vlHoja, 2).Value = "Bancos"
        vlExcel.Cells(vlHoja, 3).Value = "000-000"
        vlExcel.Cells(vlHoja, 4).Value = "Acreedora"
        vlExcel.Cells(vlHoja, 5).Value = "1"
        vlExcel.Cells(vlHoja, 6).Value = "Activo"
        vlExcel.Cells(vlHoja, 7).Value = "2"
        ' The cursor advances after every account, so with the header the seven rows land on rows
        ' 2 to 8 and vlHoja ends at 9.
        vlHoja = vlHoja + 1
        '
        vlExcel.Cells(vlHoja, 1).Value = "102-001"
        vlExcel.Cells(vlHoja, 2).Value = "Bancomer Cta. 12346"
        vlExcel.Cells(vlHoja, 3).Value = "102-000"
        vlExcel.Cells(vlHoja, 4).Value = "Acreedora"
        vlExcel.Cells(vlHoja, 5).Value = "2"
        vlExcel.Cells(vlHoja, 6).Value = "Activo"
        vlExcel.Cells(vlHoja, 7).Value = "2.1"
        '
        vlHoja = vlHoja + 1
        vlExcel.Cells(vlHoja, 1).Value = "103-000"
        vlExcel.Cells(vlHoja, 2).Value = "Clientes"
        vlExcel.Cells(vlHoja, 3).Value = "000-000"
        vlExcel.Cells(vlHoja, 4).Value = "Acreedora"
        vlExcel.Cells(vlHoja, 5).Value = "1"
        vlExcel.Cells(vlHoja, 6).Value = "Activo"
        vlExcel.Cells(vlHoja, 7).Value = "4"
        '
        vlHoja = vlHoja + 1
        vlExcel.Cells(vlHoja, 1).Value = "103-001"
        vlExcel.Cells(vlHoja, 2).Value = "Mario Luis Gómez"
        vlExcel.Cells(vlHoja, 3).Value = "103-000"
        vlExcel.Cells(vlHoja, 4).Value = "Acreedora"
        vlExcel.Cells(vlHoja, 5).Value = "2"
        vlExcel.Cells(vlHoja, 6).Value = "Activo"
        vlExcel.Cells(vlHoja, 7).Value = "4.1"
        '
        vlHoja = vlHoja + 1
        vlExcel.Cells(vlHoja, 1).Value = "200-000"
        vlExcel.Cells(vlHoja, 2).Value = "Proveedores"
        vlExcel.Cells(vlHoja, 3).Value = "000-000"
        vlExcel.Cells(vlHoja, 4).Value = "Deudora"
        vlExcel.Cells(vlHoja, 5).Value = "1"
        vlExcel.Cells(vlHoja, 6).Value = "Pasivo"
        vlExcel.Cells(vlHoja, 7).Value = "37"
        '
        vlHoja = vlHoja + 1
        vlExcel.Cells(vlHoja, 1).Value = "200-001"
        vlExcel.Cells(vlHoja, 2).Value = "Proveedora de Materiales, S.A."
        vlExcel.Cells(vlHoja, 3).Value = "200-000"
        vlExcel.Cells(vlHoja, 4).Value = "Deudora"
        vlExcel.Cells(vlHoja, 5).Value = "2"
        vlExcel.Cells(vlHoja, 6).Value = "Pasivo"
        vlExcel.Cells(vlHoja, 7).Value = "37.1"
        '
        vlHoja = vlHoja + 1
        vlExcel.Cells(vlHoja, 1).Value = "200-052"
        vlExcel.Cells(vlHoja, 2).Value = "Andrés Torres Ruiz"
        vlExcel.Cells(vlHoja, 3).Value = "200-000"
        vlExcel.Cells(vlHoja, 4).Value = "Deudora"
        vlExcel.Cells(vlHoja, 5).Value = "2"
        vlExcel.Cells(vlHoja, 6).Value = "Pasivo"
        vlExcel.Cells(vlHoja, 7).Value = "37.2"
        '
        vlHoja = vlHoja + 1
        If boBuscarCol = True And vlAgregarNota = True Then
            vlHoja = vlHoja + 5
            vlExcel.Cells(vlHoja, 1).Value = "Nombres para los encabezados de las columnas"
            vlExcel.Range("A" & Format(vlHoja, "0") & ":G" & Format(vlHoja, "0")).Select()
            vlExcel.Selection.Font.Bold = True
            vlExcel.Selection.HorizontalAlignment = -4108
            vlExcel.Selection.Borders.LineStyle = 1
            vlExcel.Selection.Interior.ColorIndex = 37
            vlExcel.Selection.Merge(False)
        End If
        '
        vlExcel.Visible = True ' Display the worksheet.
        ' Clearing the flag hands Excel to the user, because the cleanup quits Excel only while
        ' this flag is still set.
        vlAbriExcel = False
        '
        pfrIMP_Excel_CatCta_Ej = False
        Exit Function
pfError:
        ' A nonzero Err.Number means a COM or runtime error, while zero with the cancel text in
        ' gsTexto means the user cancelled.
        If Err.Number <> 0 Then
            vlMensajeError = vlMensajeError & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then
                vlMensajeError = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If
        '
        MsgBox(vlMensajeError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        Dim vlResultado As Boolean = False
        GoTo pfSalida
        Resume
pfSalida:
        ' Turning alerts off before Quit keeps Excel from asking whether to save the new, unsaved
        ' workbook.
        If vlAbriExcel = True Then
            vlExcel.DisplayAlerts = False
            vlExcel.Quit()
            vlExcel.DisplayAlerts = True
        End If
    End Function

End Module

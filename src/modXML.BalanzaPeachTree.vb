' Reads a trial balance from an Excel workbook through late-bound COM automation and returns each
' account as one text record in the ByRef array aCuentasBalanza. The single function opens the
' file read-only. It can scan the top rows for a period line and for header cells that locate the
' account, name, initial, debit, credit and final columns, then reads data rows until ten
' consecutive blank account numbers appear. Progress and cancellation go through the
' frmUTC_Proceso form, pfw_Proceso and the shared gsTexto string, which is left set to show how
' the run ended. The result is False after a successful load and True after any failure or
' cancellation.
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Security.Cryptography
Imports System.Math
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Xml.Schema
Partial Module modXML
    ''' <summary>
    ''' boBuscarCol chooses header search; when False, columns 1 to 6 are taken in fixed order and
    ''' reading starts on row 1. fPeriodo is written only when a period row yields a late enough
    ''' date, otherwise the caller's value stays.
    ''' </summary>
    Public Function pfrIMP_PeachTree_Balanza(ByVal sArchivo As String, ByRef aCuentasBalanza() As String, ByVal boBuscarCol As Boolean, ByRef fPeriodo As Date) As Boolean
        ' Any runtime error jumps to hError, which appends the error number and description to
        ' lsError. lsError is reassigned before each risky step so the message names the step that
        ' failed.
        On Error GoTo hError
        '12345678901234567890123456789012345678901234567890123456789012345678901234567890
        '         1         2         3         4         5         6         7         8

        Dim boExcel As Boolean
        Dim lsError As String
        Dim sTexto As String

        Dim objExcel As New Object
        Dim arEncabezados(6) As Long
        Dim i As Integer
        Dim sNomArchivo As String
        Dim Contador As Integer
        Dim oCelda As Object
        Dim vgDatos() As String
        Dim Periodo As Date
        Dim lRenglon As Long
        Dim iColumna As Integer
        Dim ccol As Integer


        pfrIMP_PeachTree_Balanza = True

        lsError = "Error al abrir el archivo seleccionado."

        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo

        gsTexto = "PROCESO"

        Dim frmProceso As New frmUTC_Proceso
        frmProceso.Show()
        frmProceso.Text = frmAP_Menu.ts1.Text
        frmProceso.lbEstado.Text = "Abriendo: " & sArchivo
        Call pfw_Proceso(frmProceso, 0, "Abriendo Archivo seleccionado")
        frmProceso.Visible = True

        ' gsTexto equal to "Progreso-Cancelar" means the user cancelled; every such check jumps to
        ' hError with no error number set, so the cancellation message is shown.
        If gsTexto = "Progreso-Cancelar" Then
            GoTo hError
        End If

        lsError = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 para poder realizar la exportación. Favor de Verificar...."
        ' objExcel is declared As Object, so every Excel call below is resolved at run time and
        ' fails through hError if Excel is not installed.
        objExcel = CreateObject("Excel.Application")
        ' The flag boExcel tells the code after final that Excel
        ' is running and must be quit.
        boExcel = True

        lsError = "Error al abrir el archivo de Excel"
        ' Opening read-only with IgnoreReadOnlyRecommended avoids prompts and leaves the source
        ' file unchanged.
        objExcel.Workbooks.Open(FileName:=sArchivo, ReadOnly:=True, IgnoreReadOnlyRecommended:=True)

        sNomArchivo = pfwPath_Archivo(sArchivo, True)
        ' The value pfwPath_Archivo derives from the path must equal the active workbook's name,
        ' otherwise the load counts as failed.
        If sNomArchivo <> objExcel.ActiveWorkbook.Name Then
            lsError = "No fue posible cargar el archivo : " & sArchivo
            GoTo hError
        End If

        lsError = "Error al verificar el archivo de Excel"
        frmProceso.lbEstado.Text = "Cargando: " & sArchivo
        Call pfw_Proceso(frmProceso, 0.035, "Verificando Catálogo")
        ' carga del documento a revisar
        Dim lFilaUltima As Long
        Dim lCuentas As Long
        Dim lProgreso As Long
        Dim iVacios As Integer
        lCuentas = 0
        lProgreso = 0

        ReDim aCuentasBalanza(100)
        lRenglon = 1

        iVacios = 0
        If boBuscarCol = True Then
            Contador = 0
            lFilaUltima = lRenglon
            ReDim arEncabezados(5)
            ' Scans at most 11 rows, with columns 1 to 100 in each. The loop stops early once the
            ' account, name, initial, debit and credit headers are all found, and the
            ' final-balance header stays optional.
            Do While arEncabezados(0) = 0 Or arEncabezados(1) = 0 Or arEncabezados(2) = 0 Or arEncabezados(3) = 0 Or arEncabezados(4) = 0
                oCelda = objExcel.Cells(lRenglon, 1)
                ' A column-1 cell starting with "AL " is a period line; the text after it is
                ' parsed as a date, and the row pointer moves on so the same pass scans the next
                ' row for headers.
                If Mid(oCelda.Value, 1, 3) = "AL " Then
                    oCelda = objExcel.Cells(lRenglon, 1)
                    sTexto = Mid(oCelda.Value, 4)
                    Periodo = CVFecha(sTexto)
                    ' Earlier or unparsed dates leave fPeriodo untouched.
                    If Periodo >= #1/1/2014# Then
                        fPeriodo = Periodo
                    End If
                    lRenglon = lRenglon + 1
                End If
                For iColumna = 1 To 100
                    oCelda = objExcel.Cells(lRenglon, iColumna)
                    sTexto = oCelda.Value
                    If sTexto <> "" Then
                        sTexto = CS_QuitarAcentos(sTexto)
                        If sTexto <> "" Then sTexto = sTexto.ToLower
                        ' Normalization lets varied captions match one Case: "Número de Cuenta"
                        ' loses its accent, is lowercased to "numero de cuenta", and the " de "
                        ' removal gives "numerocuenta". "Saldos Iniciales" becomes "iniciales".
                        sTexto = Replace(sTexto, ".", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, ",", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, "/", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " de la ", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " de ", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " la ", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, "saldo ", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, "saldos ", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " ", "", 1, -1, CompareMethod.Text)
                        Select Case sTexto
                            Case "numerocuenta", "numcuenta", "cuenta", "clavecuenta", "clave", "numcta", "cta"
                                ' Only the first match for each header is kept. lFilaUltima keeps the
                                ' lowest header row found, and data starts on the row after it.
                                If arEncabezados(0) = 0 Then
                                    arEncabezados(0) = iColumna
                                    If lRenglon > lFilaUltima Then
                                        lFilaUltima = lRenglon
                                    End If
                                End If
                            Case "nombrecuenta", "nomcuenta", "nomcta", "descripcioncuenta", "descta", "desccuenta", "desc", "nombre", "descripcion"
                                If arEncabezados(1) = 0 Then
                                    arEncabezados(1) = iColumna
                                    If lRenglon > lFilaUltima Then
                                        lFilaUltima = lRenglon
                                    End If
                                End If
                            Case "inicial", "iniciales" ' saldo inicial
                                If arEncabezados(2) = 0 Then
                                    arEncabezados(2) = iColumna
                                    If lRenglon > lFilaUltima Then
                                        lFilaUltima = lRenglon
                                    End If
                                End If
                            Case "debe", "cargo", "cargos"
                                If arEncabezados(3) = 0 Then
                                    arEncabezados(3) = iColumna
                                    If lRenglon > lFilaUltima Then
                                        lFilaUltima = lRenglon
                                    End If
                                End If
                            Case "haber", "abonos", "abono"
                                If arEncabezados(4) = 0 Then
                                    arEncabezados(4) = iColumna
                                    If lRenglon > lFilaUltima Then
                                        lFilaUltima = lRenglon
                                    End If
                                End If
                            Case "fin", "final", "actual", "actuales", "finales"
                                If arEncabezados(5) = 0 Then
                                    arEncabezados(5) = iColumna
                                    If lRenglon > lFilaUltima Then
                                        lFilaUltima = lRenglon
                                    End If
                                End If
                        End Select
                        ' Stops scanning the row only when all six headers, the final one
                        ' included, have been found.
                        If (arEncabezados(0) > 0 And arEncabezados(1) > 0 And arEncabezados(2) > 0 And arEncabezados(3) > 0 And arEncabezados(4) > 0 And arEncabezados(5) > 0) Then Exit For
                    End If
                Next
                Contador = Contador + 1
                lRenglon = lRenglon + 1
                If Contador > 10 Then Exit Do
            Loop

            ' encontró los encabezados
            Contador = 0
            ' The initial-balance column is also required here. Contador is reused to count listed
            ' items so commas go between them.
            If arEncabezados(0) = 0 Or arEncabezados(1) = 0 Or arEncabezados(2) = 0 Or arEncabezados(3) = 0 Or arEncabezados(4) = 0 Then
                lsError = "No fue posible encontrar los encabezados del"
                If arEncabezados(0) = 0 And arEncabezados(1) = 0 Then
                    lsError = lsError & " número y nombre de las cuentas"
                    Contador = 2
                ElseIf arEncabezados(0) = 0 Then
                    lsError = lsError & " número de las cuentas"
                    Contador = 1
                ElseIf arEncabezados(1) = 0 Then
                    lsError = lsError & " nombre de las cuentas"
                    Contador = 1
                End If

                If arEncabezados(3) = 0 Then
                    If Contador > 0 Then lsError = lsError & ","
                    lsError = lsError & " Debe"
                    Contador = Contador + 1
                End If

                If arEncabezados(4) = 0 Then
                    If Contador > 0 Then lsError = lsError & ","
                    lsError = lsError & " Haber"
                    Contador = Contador + 1
                End If

                lsError = lsError & ", en caso de tener dudas de como deben llamarse los encabezados utilice el ejemplo de como Importar desde Excel."
                GoTo hError
            Else
                iVacios = 0
                ' Data starts on the row after the furthest row where any header matched, e.g.
                ' headers on rows 3 and 4 put the first data row at 5.
                lRenglon = lFilaUltima + 1
            End If
        Else
            For ccol = 0 To 5
                arEncabezados(ccol) = ccol + 1
            Next
        End If

        ' Slots 6 and 7 hold fallback columns for the initial and final balances; 0 or a negative
        ' value means none.
        ReDim Preserve arEncabezados(7)

        ' Fallback for a blank initial balance is the neighbouring column not claimed by a header.
        ' Example: number 1, name 2, initial 4, debit 5 gives 4 - 1 = 3, which is not the name
        ' column and not taken, so column 3 is used.
        If arEncabezados(2) - 1 <> arEncabezados(1) Then
            arEncabezados(6) = arEncabezados(2) - 1
            For i = 0 To 5
                If arEncabezados(i) = arEncabezados(6) Then
                    arEncabezados(6) = 0
                    Exit For
                End If
            Next
        ElseIf arEncabezados(2) + 1 <> arEncabezados(3) Then
            arEncabezados(6) = arEncabezados(2) + 1
            For i = 0 To 5
                If arEncabezados(i) = arEncabezados(6) Then
                    arEncabezados(6) = 0
                    Exit For
                End If
            Next
        Else
            arEncabezados(6) = 0
        End If

        ' With fixed columns 1 to 6, final 6 minus 1 equals the credit column 5, so column 7
        ' becomes the fallback. With no final column found, the result is -1 and the > 0 checks
        ' below ignore it.
        If arEncabezados(5) - 1 <> arEncabezados(4) Then
            arEncabezados(7) = arEncabezados(5) - 1
            For i = 0 To 6
                If arEncabezados(i) = arEncabezados(7) Then
                    arEncabezados(7) = 0
                    Exit For
                End If
            Next
        Else
            arEncabezados(7) = arEncabezados(5) + 1
            For i = 0 To 6
                If arEncabezados(i) = arEncabezados(7) Then
                    arEncabezados(7) = 0
                    Exit For
                End If
            Next
        End If

        ' iVacios counts consecutive rows with a blank account number, and ten in a row end the
        ' read.
        Do While iVacios < 10
            ' lProgreso is capped at 100, so progress runs from 0.05 to 0.43. For example, lProgreso = 50 gives
            ' 0.05 + 0.19 = 0.24.
            If lProgreso > 100 Then lProgreso = 100
            Call pfw_Proceso(frmProceso, 0.05 + (0.38 * (lProgreso / 100)), "Cargando Cuentas")
            If gsTexto = "Progreso-Cancelar" Then GoTo hError

            ' Re-dimensioning each row clears every slot, so no value carries over from the
            ' previous row.
            ReDim vgDatos(5)
            oCelda = objExcel.Cells(lRenglon, arEncabezados(0))
            vgDatos(0) = oCelda.Value

            oCelda = objExcel.Cells(lRenglon, arEncabezados(1))
            vgDatos(1) = oCelda.Value

            If arEncabezados(2) > 0 Then
                oCelda = objExcel.Cells(lRenglon, arEncabezados(2))
                vgDatos(2) = oCelda.Value
            Else
                vgDatos(2) = "0"
            End If

            ' A blank cell reads as Nothing, and Trim on Nothing would raise an error, so it is
            ' turned into "" first.
            If vgDatos(2) Is Nothing Then vgDatos(2) = ""
            If vgDatos(2).Trim = "" And arEncabezados(6) > 0 Then
                oCelda = objExcel.Cells(lRenglon, arEncabezados(6))
                vgDatos(2) = oCelda.Value
                If vgDatos(2) Is Nothing Then vgDatos(2) = ""
            End If
            If vgDatos(2).Trim = "" Then vgDatos(2) = "0"

            oCelda = objExcel.Cells(lRenglon, arEncabezados(3))
            vgDatos(3) = oCelda.Value

            oCelda = objExcel.Cells(lRenglon, arEncabezados(4))
            vgDatos(4) = oCelda.Value

            If arEncabezados(5) > 0 Then
                oCelda = objExcel.Cells(lRenglon, arEncabezados(5))
                vgDatos(5) = oCelda.Value
            Else
                vgDatos(5) = "0"
            End If

            If vgDatos(5) Is Nothing Then vgDatos(5) = ""
            If vgDatos(5).Trim = "" And arEncabezados(7) > 0 Then
                oCelda = objExcel.Cells(lRenglon, arEncabezados(7))
                vgDatos(5) = oCelda.Value
                If vgDatos(5) Is Nothing Then vgDatos(5) = ""
            End If
            If vgDatos(5).Trim = "" Then vgDatos(5) = "0"


            ' Without a final column, the final balance is derived: initial 100, debit 30, credit
            ' 20 gives 110, stored as text.
            If arEncabezados(5) = 0 Then
                vgDatos(5) = CVDoble(vgDatos(2)) + CVDoble(vgDatos(3)) - CVDoble(vgDatos(4))
            End If

            ' Separators are stripped from the account number, e.g. "1100-001 A" becomes
            ' "1100001A".
            If Not vgDatos(0) = "" Then
                vgDatos(0) = vgDatos(0).Replace("-", "")
                vgDatos(0) = vgDatos(0).Replace("_", "")
                vgDatos(0) = vgDatos(0).Replace(" ", "")
            End If

            ' In Visual Basic a Nothing string compares equal to "", so an empty cell also counts
            ' as blank here.
            If vgDatos(0) = "" Then
                iVacios = iVacios + 1
                GoTo SiguienteCta
            Else
                ' Rows whose account value CS_Numero evaluates to 0 are dropped but still reset
                ' the blank counter, so they never end the read.
                If Not (CS_Numero(vgDatos(0)) = 0) Then
                    ' Each record is "number||name||initial||debit||credit||final", six fields in
                    ' that order.
                    sTexto = Join(vgDatos, "||")
                    ' Grows the array 10 slots at a time when full. It is trimmed to lCuentas entries
                    ' once reading ends.
                    If lCuentas < UBound(aCuentasBalanza) Then
                    Else
                        ReDim Preserve aCuentasBalanza(lCuentas + 10)
                    End If
                    aCuentasBalanza(lCuentas) = sTexto
                    lCuentas = lCuentas + 1
                    iVacios = 0
                    If lCuentas < 100 Then
                        lProgreso = lCuentas
                    Else
                        lProgreso = 100
                    End If
                Else
                    iVacios = 0
                End If
            End If

SiguienteCta:
            lRenglon = lRenglon + 1
            lProgreso = lProgreso + 1
            ' Forcing iVacios to 10 ends the loop at row 65536 even if blank rows never
            ' accumulate.
            If lRenglon >= 65536 Then iVacios = 10
        Loop

        Call pfw_Proceso(frmProceso, 0.4, "Cerrando Catálogo")

        ' Alerts are off so closing all workbooks and quitting do not prompt; the setting is then
        ' restored.
        objExcel.DisplayAlerts = False
        objExcel.Workbooks.Close()
        objExcel.Quit()
        objExcel.DisplayAlerts = True

        ' Clearing boExcel keeps the failure path below from quitting Excel a second time.
        boExcel = False
        If lCuentas = 0 Then
            lsError = "No fue posible cargar cuentas del archivo : " & sArchivo
            GoTo hError
        Else
            ' Trims the array to exactly the accounts loaded, e.g. 37 accounts leave indices 0 to
            ' 36.
            ReDim Preserve aCuentasBalanza(lCuentas - 1)
        End If

        ' The success path leaves this value in gsTexto, and the failure path leaves
        ' "Progreso||Cancelar".
        gsTexto = "Progreso||Descargar"

        frmProceso.Close()
        vgDatos = Nothing

        ' False here means accounts were loaded; the array and fPeriodo are already filled.
        pfrIMP_PeachTree_Balanza = False
        Exit Function


hError:
        ' Arrivals by GoTo have no error number, so lsError already holds the step message unless
        ' the user cancelled.
        If Err.Number <> 0 Then
            lsError = lsError & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        ElseIf gsTexto = "Progreso-Cancelar" Then
            lsError = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(lsError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        pfrIMP_PeachTree_Balanza = False
        ' Resume clears the error state before cleanup. Arrivals by GoTo simply fall through to
        ' final.
        If Err.Number <> 0 Then Resume final
final:
        ' Excel is quit only if it was started and not already closed by the success path.
        If boExcel = True Then
            objExcel.DisplayAlerts = False
            objExcel.Quit()
            objExcel.DisplayAlerts = True
        End If

        gsTexto = "Progreso||Cancelar"
        frmProceso.Close()
        ' Every path through hError ends here with True, after the message box and cleanup.
        pfrIMP_PeachTree_Balanza = True

    End Function
End Module

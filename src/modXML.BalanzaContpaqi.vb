' Reads a trial balance from an Excel workbook through late-bound Excel automation and returns its
' accounts as strings. pfrIMP_Contpaqi_Excel_Balanza opens the file read-only. It scans the first
' rows for six header columns whose normalized text names the account number, name, initial
' balance, debit, credit and final balance. It then reads each row below the headers into
' aCuentasBalanza as fields joined by "||", and returns the period date through fPeriodo when a
' title cell gives one. A progress form is driven throughout, and the shared gsTexto is polled for
' a cancel request and set on exit.
Partial Module modXML

#Region "Importación desde Archivos Externos de Excel"
    Public Function pfrIMP_Contpaqi_Excel_Balanza(ByVal sArchivo As String, ByRef aCuentasBalanza As String(), ByRef fPeriodo As Date) As Boolean
        On Error GoTo ErrorHandler

        ' The result is set True here and only the success path sets it False, so callers get
        ' False when accounts were loaded and True on any failure.
        pfrIMP_Contpaqi_Excel_Balanza = True

        Dim oExcel As New Object
        Dim sMsgError As String
        Dim sCadena As String
        Dim lColumnas(6) As Long

        Dim lRow As Long
        Dim lItem As Long

        Dim bCerrado As Boolean
        Dim bAbierto As Boolean

        ' sMsgError is updated before each risky step, so the handler reports the step that was
        ' running when it failed.
        sMsgError = "Error al abrir el archivo seleccionado."
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo

        ' gsTexto is reset so that the cancel checks below react only to a request made during
        ' this run.
        gsTexto = "PROCESO"

        Dim frmProceso As New frmUTC_Proceso
        frmProceso.Show()
        frmProceso.Text = frmAP_Menu.ts1.Text
        frmProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(frmProceso, 0, "Abriendo Archivo seleccionado")
        frmProceso.Visible = True

        ' A cancel at this point happens before Excel is created, so bAbierto is still False and
        ' there is nothing to quit.
        If gsTexto = "Progreso-Cancelar" Then GoTo ErrorHandler

        sMsgError = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 para poder realizar la exportación. Favor de Verificar...."
        oExcel = CreateObject("Excel.Application")

        ' bAbierto marks that an Excel instance exists and must be quit in Err_Excel; the normal
        ' path clears it once Excel has been quit.
        bAbierto = True
        sMsgError = "Error al abrir el archivo de Excel"

        With oExcel
            .Workbooks.Open(FileName:=sArchivo, ReadOnly:=True, IgnoreReadOnlyRecommended:=True)
        End With

        ' The opened workbook must be the active one and carry the name that pfwPath_Archivo gives
        ' for the path; otherwise the load is reported as failed.
        sCadena = pfwPath_Archivo(sArchivo, True)

        If sCadena <> oExcel.ActiveWorkbook.Name Then
            sMsgError = "No fue posible cargar el archivo : " & sArchivo
            GoTo ErrorHandler
        End If

        sMsgError = "Error al verificar el archivo de Excel"

        frmProceso.lbEstado.Text = "Cargando: " & sArchivo
        pfw_Proceso(frmProceso, 0.035, "Verificando Catálogo")

        lItem = 0
        Dim lCta As Long = 0
        ' Starts with 101 slots (0 to 100); it grows as rows are stored and is trimmed to the
        ' loaded count at the end.
        ReDim aCuentasBalanza(100)
        lRow = 1

        Dim iErrores As Integer
        Dim iMaxRow As Long
        Dim iItem As Integer
        Dim iColumna As Integer
        Dim aEncabezados As String()

        With oExcel

            ' An optional title row with exactly this text in column 1 and a date in column 2 sets
            ' the period and moves the header search down one row.
            If .Cells(lRow, 1).Value = "Balanza de comprobación al" Then
                If IsDate(.Cells(lRow, 2).Value) Then fPeriodo = .Cells(lRow, 2).Value
                lRow += 1
            End If

            iErrores = 0

            ' iMaxRow ends as the lowest row on which any header was matched.
            iMaxRow = lRow

            iItem = 0
            ' Clears the six header slots to zero: 0 account number, 1 account name, 2 initial
            ' balance, 3 debit, 4 credit, 5 final balance. Zero means not found, which keeps the
            ' loop below running.
            ReDim lColumnas(5)
            Do While lColumnas(0) = 0 Or lColumnas(1) = 0 Or lColumnas(2) = 0 Or lColumnas(3) = 0 Or lColumnas(4) = 0 Or lColumnas(5) = 0
                ' Only the first 50 columns of each row are examined.
                For iColumna = 1 To 50
                    sCadena = .Cells(lRow, iColumna).Value
                    If sCadena Is Nothing Then sCadena = ""
                    ' A cell starting with the title phrase is a title, not a header: the trimmed
                    ' text after "Balanza de comprobación al" goes through CVFecha into fPeriodo,
                    ' and the cell is blanked so it matches no header.
                    If Not sCadena = "" AndAlso Mid(sCadena, 1, "Balanza de comprobación".Length) = "Balanza de comprobación" Then
                        sCadena = Mid(sCadena, ("Balanza de comprobación al".Length + 1)).Trim
                        If Not sCadena = "" Then
                            fPeriodo = CVFecha(sCadena)
                        End If
                        sCadena = ""
                    End If
                    If sCadena <> "" Then
                        ' Normalizing lowercases the text, strips punctuation, joining words and
                        ' the saldo prefixes, then removes all spaces. For example, "Nombre de la
                        ' Cuenta" loses " de la " and becomes "nombrecuenta", and "Saldos
                        ' Iniciales" ends as "iniciales". " de la " must be removed before " de "
                        ' for the first case to work.
                        sCadena = CS_QuitarAcentos(sCadena)
                        If Not sCadena = "" Then sCadena = sCadena.ToLower
                        sCadena = Replace(sCadena, ".", "", 1, -1, CompareMethod.Text)
                        sCadena = Replace(sCadena, ",", "", 1, -1, CompareMethod.Text)
                        sCadena = Replace(sCadena, "/", "", 1, -1, CompareMethod.Text)
                        sCadena = Replace(sCadena, " de la ", "", 1, -1, CompareMethod.Text)
                        sCadena = Replace(sCadena, " de ", "", 1, -1, CompareMethod.Text)
                        sCadena = Replace(sCadena, " la ", "", 1, -1, CompareMethod.Text)
                        sCadena = Replace(sCadena, "saldo ", "", 1, -1, CompareMethod.Text)
                        sCadena = Replace(sCadena, "saldos ", "", 1, -1, CompareMethod.Text)
                        sCadena = Replace(sCadena, " ", "", 1, -1, CompareMethod.Text)
                        ' Each slot keeps the first column that matches, so a later duplicate
                        ' header is ignored; headers may sit on different scanned rows.
                        Select Case sCadena
                            Case "numerocuenta", "numcuenta", "cuenta", "clavecuenta", "clave", "numcta", "cta"
                                If lColumnas(0) = 0 Then
                                    lColumnas(0) = iColumna
                                    If lRow > iMaxRow Then iMaxRow = lRow
                                End If
                            Case "nombrecuenta", "nomcuenta", "nomcta", "descripcioncuenta", "descta", "desccuenta", "desc", "nombre", "descripcion"
                                If lColumnas(1) = 0 Then
                                    lColumnas(1) = iColumna
                                    If lRow > iMaxRow Then iMaxRow = lRow
                                End If
                            Case "inicial", "iniciales"
                                If lColumnas(2) = 0 Then
                                    lColumnas(2) = iColumna
                                    If lRow > iMaxRow Then iMaxRow = lRow
                                End If
                            Case "debe", "cargo", "cargos"
                                If lColumnas(3) = 0 Then
                                    lColumnas(3) = iColumna
                                    If lRow > iMaxRow Then iMaxRow = lRow
                                End If
                            Case "haber", "abonos", "abono"
                                If lColumnas(4) = 0 Then
                                    lColumnas(4) = iColumna
                                    If lRow > iMaxRow Then iMaxRow = lRow
                                End If
                            Case "fin", "final", "actual", "actuales", "finales"
                                If lColumnas(5) = 0 Then
                                    lColumnas(5) = iColumna
                                    If lRow > iMaxRow Then iMaxRow = lRow
                                End If
                        End Select
                        ' Stops scanning the row once all six are known; the Do While condition
                        ' then ends the row loop as well.
                        If lColumnas(0) > 0 And lColumnas(1) > 0 And lColumnas(2) > 0 And lColumnas(3) > 0 And lColumnas(4) > 0 And lColumnas(5) > 0 Then Exit For
                    End If
                Next iColumna
                lRow += 1
                iItem += 1
                ' At most eleven rows from the start row are scanned for headers.
                If iItem > 10 Then Exit Do
            Loop

            iItem = 0
            ' Builds one message naming every missing header; iItem counts the names already added
            ' so commas go between them. For example, only Debe and Haber missing gives " Debe,
            ' Haber" before the closing advice.
            If lColumnas(0) = 0 Or lColumnas(1) = 0 Or lColumnas(2) = 0 Or lColumnas(3) = 0 Or lColumnas(4) = 0 Or lColumnas(5) = 0 Then
                sMsgError = "No fue posible encontrar los encabezados del"
                If lColumnas(0) = 0 And lColumnas(1) = 0 Then
                    sMsgError &= " número y nombre de las cuentas"
                    iItem = 2
                ElseIf lColumnas(0) = 0 Then
                    sMsgError &= " número de las cuentas"
                    iItem = 1
                ElseIf lColumnas(1) = 0 Then
                    sMsgError &= " nombre de las cuentas"
                    iItem = 1
                End If
                If lColumnas(2) = 0 Then
                    If iItem > 0 Then sMsgError &= ","
                    sMsgError &= " Saldo Inicial"
                    iItem += 1
                End If
                If lColumnas(3) = 0 Then
                    If iItem > 0 Then sMsgError &= ","
                    sMsgError &= " Debe"
                    iItem += 1
                End If
                If lColumnas(4) = 0 Then
                    If iItem > 0 Then sMsgError &= ","
                    sMsgError &= " Haber"
                    iItem += 1
                End If
                If lColumnas(5) = 0 Then
                    If iItem > 0 Then sMsgError &= ","
                    sMsgError &= " Saldo Final"
                    iItem += 1
                End If

                sMsgError &= ", en caso de tener dudas de como deben llamarse los encabezados utilice el ejemplo de como Importar desde Excel."

                GoTo ErrorHandler
            End If

            iErrores = 0

            ' Data starts on the row after the lowest header row, so headers spread over two rows
            ' still give the right first data row.
            lRow = iMaxRow + 1
            ' Preserve keeps the six found columns and adds slot 6 (alternate initial balance) and
            ' slot 7 (alternate final balance), both zero.
            ReDim Preserve lColumnas(7)

            ' Slot 6 is the neighbouring column read when the initial-balance cell is blank. It is
            ' the column to the left unless that is the name column, and otherwise the column to
            ' the right unless that is the debit column. A candidate equal to any header column
            ' drops to zero. Example: name 2, initial 3, debit 5 gives slot 6 = 4.
            If lColumnas(2) - 1 <> lColumnas(1) Then
                lColumnas(6) = lColumnas(2) - 1
                iItem = 0
                Do
                    If lColumnas(iItem) = lColumnas(6) Then
                        lColumnas(6) = 0
                        Exit Do
                    End If
                    iItem += 1
                Loop Until iItem > 5
            Else
                If lColumnas(2) + 1 <> lColumnas(3) Then
                    lColumnas(6) = lColumnas(2) + 1
                    iItem = 0
                    Do
                        If lColumnas(iItem) = lColumnas(6) Then
                            lColumnas(6) = 0
                            Exit Do
                        End If
                        iItem += 1
                    Loop Until iItem > 5
                Else
                    lColumnas(6) = 0
                End If
            End If

            ' Slot 7 does the same for the final balance. It tries the column to the left unless
            ' that is the credit column, otherwise the column to the right, and checks the
            ' candidate against slots 0 to 6. Example: credit 6, final 7 gives 8 when no header is
            ' in column 8.
            If lColumnas(5) - 1 <> lColumnas(4) Then
                lColumnas(7) = lColumnas(5) - 1
                iItem = 0
                Do
                    If lColumnas(iItem) = lColumnas(7) Then
                        lColumnas(7) = 0
                        Exit Do
                    End If
                    iItem += 1
                Loop Until iItem > 6
            Else
                lColumnas(7) = lColumnas(5) + 1
                iItem = 0
                Do
                    If lColumnas(iItem) = lColumnas(7) Then
                        lColumnas(7) = 0
                        Exit Do
                    End If
                    iItem += 1
                Loop Until iItem > 6
            End If

            ' Rows are read until ten consecutive rows have a blank account number, or until the
            ' row limit below is reached.
            Do While iErrores < 10
                If lCta > 100 Then lCta = 100
                ' Progress runs from 0.05 to 0.43 as lCta climbs to its cap of 100, after which
                ' the bar stays put.
                pfw_Proceso(frmProceso, 0.05 + (0.38 * (lCta / 100)), "Cargando Cuentas")
                If gsTexto = "Progreso-Cancelar" Then GoTo ErrorHandler

                ' Fields 0 to 5 follow the slot order of lColumnas; field 6 is never filled.
                ReDim aEncabezados(6)
                aEncabezados(0) = .Cells(lRow, lColumnas(0)).Value
                aEncabezados(1) = .Cells(lRow, lColumnas(1)).Value
                aEncabezados(2) = .Cells(lRow, lColumnas(2)).Value
                If aEncabezados(2) Is Nothing Then aEncabezados(2) = ""
                If aEncabezados(2).Trim = "" And lColumnas(6) > 0 Then
                    aEncabezados(2) = .Cells(lRow, lColumnas(6)).Value
                    If aEncabezados(2) Is Nothing Then aEncabezados(2) = ""
                End If
                ' A blank initial or final balance becomes "0" after the alternate column has been
                ' tried; debit and credit are stored as read.
                If aEncabezados(2).Trim = "" Then aEncabezados(2) = "0"
                aEncabezados(3) = .Cells(lRow, lColumnas(3)).Value
                aEncabezados(4) = .Cells(lRow, lColumnas(4)).Value
                aEncabezados(5) = .Cells(lRow, lColumnas(5)).Value
                If aEncabezados(5) Is Nothing Then aEncabezados(5) = ""
                If aEncabezados(5).Trim = "" And lColumnas(7) > 0 Then
                    aEncabezados(5) = .Cells(lRow, lColumnas(7)).Value
                    If aEncabezados(5) Is Nothing Then aEncabezados(5) = ""
                End If
                If aEncabezados(5).Trim = "" Then aEncabezados(5) = "0"
                ' Separators are removed from the account number, so "110-01" is stored as
                ' "11001".
                If aEncabezados(0) <> "" Then
                    aEncabezados(0) = aEncabezados(0).Replace("-", "")
                    aEncabezados(0) = aEncabezados(0).Replace("_", "")
                    aEncabezados(0) = aEncabezados(0).Replace(" ", "")
                End If

                ' A blank account increments the blank counter; any non-blank row resets it,
                ' whether the row is kept or skipped.
                If aEncabezados(0) = "" Then
                    iErrores = iErrores + 1
                ElseIf Not CS_Numero(aEncabezados(0)) = 0 Then
                    sCadena = Join(aEncabezados, "||")
                    ' When lItem reaches the upper bound, the array grows to lItem + 10, so the
                    ' slot written next always exists. Example: lItem 100 with bound 100 grows the
                    ' array to 110.
                    If lItem < UBound(aCuentasBalanza) Then
                    Else
                        ReDim Preserve aCuentasBalanza(lItem + 10)
                    End If
                    aCuentasBalanza(lItem) = sCadena
                    lItem = lItem + 1
                    iErrores = 0
                    ' lCta restarts from the loaded count, capped at 100, and then gains one per
                    ' row read.
                    If lItem < 100 Then lCta = lItem Else lCta = 100
                Else
                    iErrores = 0
                End If

                lRow = lRow + 1
                lCta = lCta + 1
                ' Reaching row 65536 sets the counter to 10, which ends the loop.
                If lRow >= 65536 Then
                    iErrores = 10
                End If
            Loop

            pfw_Proceso(frmProceso, 0.4, "Cerrando Catálogo")

            ' Alerts are turned off so that closing and quitting do not stop on prompts.
            oExcel.DisplayAlerts = False
            oExcel.Workbooks.Close()
            oExcel.Quit()
            oExcel.DisplayAlerts = True

        End With

        bAbierto = False

        ' With no rows loaded, the message is set and control falls into ErrorHandler, so the
        ' result stays True.
        If lItem = 0 Then
            sMsgError = "No fue posible cargar cuentas del archivo : " & sArchivo
        Else
            ' Trims the array to exactly lItem entries, sets gsTexto to the success value and
            ' returns False without passing through the handler.
            ReDim Preserve aCuentasBalanza(lItem - 1)
            gsTexto = "Progreso||Descargar"
            frmProceso.Close()
            aEncabezados = Nothing
            pfrIMP_Contpaqi_Excel_Balanza = False
            Exit Function
        End If

ErrorHandler:

        ' If there is no runtime error and no cancel, the last value of sMsgError is shown as it
        ' stands.
        If Err.Number Then
            ' A runtime error keeps the step message and adds the error number and description.
            sMsgError &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        ElseIf gsTexto = "Progreso-Cancelar" Then
            sMsgError = "Cancelación por el Usuario del proceso de importacion"
        End If

        MsgBox(sMsgError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)

        bCerrado = False
        GoTo Err_Excel
        Resume

Err_Excel:
        ' Excel is quit here only when it was started and the normal path has not already quit it.
        If bAbierto Then
            oExcel.DisplayAlerts = False
            oExcel.Quit()
            oExcel.DisplayAlerts = True
        End If

        ' gsTexto is left at the failure value, and the result remains True as set at the start.
        gsTexto = "Progreso||Cancelar"
        frmProceso.Close()

    End Function


#End Region

#Region "Exportación de Modelos Excel"

#End Region

End Module

' Imports an account catalog from an Excel workbook through late-bound COM automation. Each usable
' row comes back in aCuentas as seven fields joined by "||", and sFormato returns the number
' format built up by subComparaFormato. The workbook is opened read-only. When boBuscarCol is
' True, the header row is found by matching normalized header text in the first rows across fifty
' columns; otherwise columns one to seven are read from row one. Rows are read until ten unusable
' rows in a row or row 65536, with progress and cancellation shared through gsTexto and the form
' driven by pfw_Proceso. The result is inverted: False means accounts were loaded, and True means
' failure or cancellation after a message box has been shown.
Partial Module modXML

    ''' <summary>
    ''' aCuentas is redimensioned rather than appended to once the file is open, and sFormato is
    ''' cleared first, so the caller receives only this file's accounts.
    ''' </summary>
    Function pfrIMP_Excel_CatCta(sArchivo As String, ByRef aCuentas As String(), boBuscarCol As Boolean, ByRef sFormato As String) As Boolean
        ' sMsg_Error is set before each step, so the message shown at ErrorHandler names the step that
        ' raised the error.
        On Error GoTo ErrorHandler
        '// Inicia el codigo para importar las cuentas
        Dim sMsg, sPth As String
        ' Column numbers for the seven fields, in the order number, name, parent account, nature,
        ' level, type and grouping code; zero means the column was not found and the field gets a
        ' default.
        Dim lCol(6) As Long
        Dim oExcel As Object = New Object
        Dim lCta, lReng As Long
        Dim iReng As Integer
        Dim datos() As String

        Dim sBase_Aux, sCTA As String

        ' True while an Excel instance is running that the cleanup at Salir must quit.
        Dim bDeshacer As Boolean
        ' Drives the progress bar while reading; it follows the account count and rows read, not
        ' errors.
        Dim lError As Long
        ' Highest-numbered row in which any header matched; account rows start on the row after
        ' it.
        Dim lIni_Reng_Cta As Long
        Dim sMsg_Error As String
        ' Character set handed to CS_AllowChars when deciding whether an account number is stored.
        Dim sChar As String = "-0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' Defaults to failure; only the success path near the end sets False.
        pfrIMP_Excel_CatCta = True
        sFormato = ""
        sMsg_Error = "Error al abrir el archivo seleccionado."

        '// Presentación del Archivo en ACE
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        ' gsTexto is shared state, set to a neutral value here so the check below stops only if it
        ' has become "Progreso-Cancelar" since this point.
        gsTexto = "PROCESO"
        Dim formProgreso As New ZENROREL.frmUTC_Proceso
        formProgreso.Show()
        formProgreso.Text = frmAP_Menu.ts1.Text
        formProgreso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(formProgreso, 0, "Abriendo Archivo seleccionado")
        formProgreso.Visible = True

        ' If cancelled here, Excel was never started, so control drops to ErrorHandler with
        ' bDeshacer False and the cancellation message.
        If gsTexto <> "Progreso-Cancelar" Then
            sMsg_Error = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 para poder realizar la exportación. Favor de Verificar...."
            ' Late binding: every call on oExcel is resolved at run time, so a machine without
            ' Excel fails here with the message set just above.
            oExcel = CreateObject("Excel.Application")

            '// Proceso general para realizar el registro
            bDeshacer = True

            '// Abrimos el archivo para verificar que sea válido.
            sMsg_Error = "Error al abrir el archivo de Excel"
            ' Opened read-only and never saved; the Cells calls below read the active sheet of
            ' this workbook.
            oExcel.Workbooks.Open(FileName:=sArchivo, [ReadOnly]:=True, IgnoreReadOnlyRecommended:=True)
            sPth = pfwPath_Archivo(sArchivo, True)
            ' A mismatch between the active workbook's name and the name pfwPath_Archivo gives for
            ' the path counts as not loaded; bDeshacer is already True, so Salir quits Excel.
            If sPth <> oExcel.ActiveWorkbook.Name Then
                sMsg_Error = "No fue posible cargar el archivo : " & sArchivo
                GoTo NoCargado
            End If

            '*
            ' Buscar las columnas validas
            '*
            sMsg_Error = "Error al verificar el archivo de Excel"
            formProgreso.lbEstado.Text = "Cargando: " & sArchivo
            pfw_Proceso(formProgreso, 0.035, "Verificando Catálogo")
            lCta = 0
            lError = 0
            ' Starts with room for 101 entries (0 to 100), grows in steps of ten while reading and
            ' is trimmed to the exact count at the end.
            ReDim aCuentas(100)
            ' iReng is the column index during the header search and the blank-row counter during
            ' reading, so it is reset before each use.
            iReng = 0
            If boBuscarCol Then

                '*
                ' Buscamos la columna de Cta-Nombre-NivelColumna-...
                '*
                Dim contador As Integer = 0
                lReng = 1
                lIni_Reng_Cta = 0
                ReDim lCol(6)
                ' Continues while number, name, parent, nature or level is missing; type and
                ' grouping code never keep it running, and contador caps the search at eleven
                ' rows.
                While (lCol(0) = 0 Or
                        lCol(1) = 0 Or
                        lCol(2) = 0 Or
                        lCol(3) = 0 Or
                        lCol(4) = 0)

                    iReng = 1
                    Do
                        sBase_Aux = oExcel.Cells(lReng, iReng).Value
                        If sBase_Aux <> "" Then
                            ' Normalization lets variants hit one key; replacing " de " before "
                            ' de" and before removing spaces matters, e.g. "Nivel de Cuenta"
                            ' lowercases to "nivel de cuenta" and ends as "nivelcuenta".
                            sCTA = CS_QuitarAcentos(sBase_Aux)
                            sCTA = sCTA.ToLower
                            sCTA = Replace(sCTA, ".", "", 1, -1, 1)
                            sCTA = Replace(sCTA, ",", "", 1, -1, 1)
                            sCTA = Replace(sCTA, "/", "", 1, -1, 1)
                            sCTA = Replace(sCTA, " de ", "", 1, -1, 1)
                            sCTA = Replace(sCTA, " de", "", 1, -1, 1)
                            sCTA = Replace(sCTA, " la ", "", 1, -1, 1)
                            sCTA = Replace(sCTA, " ", "", 1, -1, 1)
                            Select Case sCTA
                                Case "numerocuenta", "numcuenta", "cuenta", "clavecuenta", "clave", "numcta", "cta", "codigo"
                                    ' Only the first matching column per field is kept, and
                                    ' lIni_Reng_Cta moves down to any later row that supplies a
                                    ' header.
                                    If lCol(0) = 0 Then
                                        lCol(0) = iReng
                                        If lReng > lIni_Reng_Cta Then
                                            lIni_Reng_Cta = lReng
                                        End If
                                    End If
                                Case "nombrecuenta", "nomcuenta", "nomcta", "descripcioncuenta", "descta", "desccuenta", "desc", "nombre", "descripcion"
                                    If lCol(1) = 0 Then
                                        lCol(1) = iReng
                                        If lReng > lIni_Reng_Cta Then
                                            lIni_Reng_Cta = lReng
                                        End If
                                    End If
                                Case "subcuentade", "subcuenta", "cuentamayor", "ctamayor", "cuentamayorpertenece", "ctasup"
                                    If lCol(2) = 0 Then
                                        lCol(2) = iReng
                                        If lReng > lIni_Reng_Cta Then
                                            lIni_Reng_Cta = lReng
                                        End If
                                    End If
                                Case "naturaleza", "acredoradeudora", "acredora", "acreedora", "acreedoradeudora"
                                    If lCol(3) = 0 Then
                                        lCol(3) = iReng
                                        If lReng > lIni_Reng_Cta Then
                                            lIni_Reng_Cta = lReng
                                        End If
                                    End If
                                Case "nivel", "nivelcuenta", "nivelcta", "n"
                                    If lCol(4) = 0 Then
                                        lCol(4) = iReng
                                        If lReng > lIni_Reng_Cta Then
                                            lIni_Reng_Cta = lReng
                                        End If
                                    End If
                                Case "tipo", "tipocuenta", "tipocta", "rbr"
                                    If lCol(5) = 0 Then
                                        lCol(5) = iReng
                                        If lReng > lIni_Reng_Cta Then
                                            lIni_Reng_Cta = lReng
                                        End If
                                    End If
                                Case "codigoagrupadorsat", "codigoagrupador", "agrupadorsat", "sat", "codigosat", "csat"
                                    If lCol(6) = 0 Then
                                        lCol(6) = iReng
                                        If lReng > lIni_Reng_Cta Then
                                            lIni_Reng_Cta = lReng
                                        End If
                                    End If
                            End Select
                            ' With all seven columns found, the rest of this row is not scanned.
                            If lCol(0) > 0 And lCol(1) > 0 And lCol(2) > 0 And
                                   lCol(3) > 0 And lCol(4) > 0 And
                                   lCol(5) > 0 And lCol(6) > 0 Then
                                Exit Do '* While
                            End If
                        End If
                        iReng = iReng + 1
                    Loop While iReng <= 50

                    '******************
                    'Siguiente Renglon
                    '******************
                    lReng = lReng + 1
                    ' Ends once the required headers are known and the row after the header row
                    ' has also been scanned. For example, headers on row 3 set lIni_Reng_Cta to 3;
                    ' if the parent column is still missing, row 4 is scanned and the loop exits
                    ' when lReng reaches 5.
                    If lCol(0) > 0 And lCol(1) > 0 And lCol(3) > 0 And
                               lCol(4) > 0 And lReng > lIni_Reng_Cta + 1 Then
                        Exit While
                    End If
                    contador += 1
                    ' After eleven rows without the required headers the search stops, and the
                    ' check below reports what is missing.
                    If contador > 10 Then
                        Exit While
                    End If
                End While

                '// Verifica que permanezcan las columnas minimas forzosas
                contador = 0
                ' Only number, name and level are mandatory; the message still lists every column
                ' not found, and contador decides whether a comma precedes the next name.
                If lCol(0) = 0 Or lCol(1) = 0 Or
                    lCol(4) = 0 Then
                    sMsg_Error = "No fue posible encontrar los encabezados del"
                    If lCol(0) = 0 And lCol(1) = 0 Then
                        sMsg_Error &= " número y nombre de las cuentas"
                        contador = 2
                    ElseIf lCol(0) = 0 Then
                        sMsg_Error &= " número de las cuentas"
                        contador = 1
                    ElseIf lCol(1) = 0 Then
                        sMsg_Error &= " nombre de las cuentas"
                        contador = 1
                    End If
                    If lCol(2) = 0 Then
                        If contador > 0 Then
                            sMsg_Error &= ","
                        End If
                        sMsg_Error &= " Subcuenta De"
                        contador += 1
                    End If
                    If lCol(3) = 0 Then
                        If contador > 0 Then
                            sMsg_Error &= ","
                        End If
                        sMsg_Error &= " Acredora / Deudora"
                        contador += 1
                    End If
                    If lCol(4) = 0 Then
                        If contador > 0 Then
                            sMsg_Error &= ","
                        End If
                        sMsg_Error &= " Nivel"
                        contador += 1
                    End If
                    If lCol(5) = 0 Then
                        If contador > 0 Then
                            sMsg_Error &= ","
                        End If
                        sMsg_Error &= " Tipo de Cuenta"
                        contador += 1
                    End If
                    If lCol(6) = 0 Then
                        If contador > 0 Then
                            sMsg_Error &= ","
                        End If
                        sMsg_Error &= " Código Agrupador del SAT"
                        contador += 1
                    End If
                    sMsg_Error &= ", en caso de tener dudas de como deben llamarse los encabezados utilice el ejemplo de como Importar desde Excel."
                    ' Err.Number is zero here, so ErrorHandler only shows the message and falls
                    ' through to Salir, which quits Excel.
                    GoTo ErrorHandler
                End If

                '//-------------------------------------------------------------------------------------
                'Continua con la lectura de las cuentas
                '//-------------------------------------------------------------------------------------
                iReng = 0
                ' Accounts are read from the row following the last header row.
                lReng = lIni_Reng_Cta + 1

            Else
                ' Without the search the layout is fixed: columns 1 to 7 in datos order, with data
                ' starting on row 1 and no header row.
                For i As Integer = 0 To 6
                    lCol(i) = i + 1
                Next
                lReng = 1
            End If

            '*************************************************************
            'Lee los Renglones
            '*************************************************************
            While iReng < 10
                '        aCuentas()-> Arreglo con Todos los Datos de Cada Cuenta

                '// Actualiza el estado de carga
                If lError > 100 Then lError = 100
                ' Maps lError 0..100 to progress 0.05..0.43; e.g. 50 gives 0.05 + 0.38 × 0.5 =
                ' 0.24.
                pfw_Proceso(formProgreso, 0.05 + (0.38 * (lError / 100)), "Cargando Cuentas")

                ' Cancelling mid-read skips the normal close; Salir still quits Excel because
                ' bDeshacer is True.
                If gsTexto = "Progreso-Cancelar" Then GoTo ErrorHandler

                ' A fresh seven-slot array per row, so no field carries over from the previous
                ' account.
                ReDim datos(6)
                '*
                '* Antes Eran 8 campos,191202 se Cambio a siete.
                '*

                datos(0) = oExcel.Cells(lReng, lCol(0)).Value
                datos(1) = oExcel.Cells(lReng, lCol(1)).Value
                ' A missing parent column gives an empty parent account.
                If lCol(2) > 0 Then
                    datos(2) = oExcel.Cells(lReng, lCol(2)).Value
                Else
                    datos(2) = ""
                End If
                ' Without a nature column the nature defaults to "A", or "D" when the type cell
                ' contains DEUDORA in any letter case.
                If lCol(3) > 0 Then
                    datos(3) = oExcel.Cells(lReng, lCol(3)).Value
                Else
                    datos(3) = "A"
                    If lCol(5) > 0 Then
                        Dim sValue As String = oExcel.Cells(lReng, lCol(5)).Value
                        If sValue IsNot Nothing Then
                            If InStr(sValue.ToUpper(), "DEUDORA", CompareMethod.Text) > 0 Then
                                datos(3) = "D"
                            End If
                        End If
                    End If
                End If

                ' Level is read unconditionally because the search requires its column, and the
                ' fixed layout puts it in column 5.
                datos(4) = oExcel.Cells(lReng, lCol(4)).Value
                datos(5) = ""
                ' Codes matched on the upper-cased type text set both the type name and the
                ' nature, overriding the nature column; e.g. "PCP" gives nature "A" and type
                ' "Pasivo".
                If lCol(5) > 0 Then
                    Dim sValue As String = oExcel.Cells(lReng, lCol(5)).Value
                    If sValue Is Nothing Then
                        sValue = ""
                    Else
                        sValue = sValue.ToUpper
                    End If
                    Select Case sValue

                        '/* 17102016 Cambio derivado de que no puede ser deudora como el Activo o acreedora como el Activo etc. en ningun caso
                        Case "A ACTIVO DEUDORA", "ADI", "ACI", "AFI", "ISR"
                            datos(3) = "D"
                            datos(5) = "Activo"
                        Case "B ACTIVO ACREEDORA", "ADF"
                            datos(3) = "A"
                            datos(5) = "Activo"
                        Case "C PASIVO DEUDORA"
                            datos(3) = "D"
                            datos(5) = "Pasivo"
                        Case "D PASIVO ACREEDORA", "PCP", "PLP"
                            datos(3) = "A"
                            datos(5) = "Pasivo"
                        Case "E CAPITAL DEUDORA"
                            datos(3) = "D"
                            datos(5) = "Capital"
                        Case "F CAPITAL ACREEDORA", "CCO"
                            datos(3) = "A"
                            datos(5) = "Capital"
                        Case "G RESULTADOS DEUDORA", "I", "GFI"
                            datos(3) = "D"
                            datos(5) = "Gastos"
                        Case "H RESULTADOS ACREEDORA", "J"
                            datos(3) = "A"
                            datos(5) = "Gastos"
                        Case "K  RESULTADOS DEUDORA"
                            datos(3) = "D"
                            datos(5) = "Cuentas de Orden"
                        Case "L RESULTADOS ACREEDORA"
                            datos(3) = "A"
                            datos(5) = "Cuentas de Orden"
                        Case "CVE", "GGE"
                            datos(3) = "D"
                            datos(5) = "Costos"
                        Case "IVS"
                            datos(3) = "A"
                            datos(5) = "Ingresos"
                        Case "ORD"
                            datos(3) = "D"
                            datos(5) = "Cuentas de Orden"
                    End Select
                End If
                ' Fallback for plain type names or short forms such as "act" or "Gastos", matched
                ' in lower case; these set only the type and leave the nature as read, and
                ' unmatched text leaves the type empty.
                If lCol(5) > 0 And datos(5) = "" Then
                    Dim sValue As String = oExcel.Cells(lReng, lCol(5)).Value
                    If sValue Is Nothing Then
                        sValue = ""
                    End If
                    Select Case sValue.ToLower
                        Case "act", "activo"
                            datos(5) = "Activo"
                        Case "pas", "pasivo"
                            datos(5) = "Pasivo"
                        Case "cap", "capital"
                            datos(5) = "Capital"
                        Case "ing", "ingresos"
                            datos(5) = "Ingresos"
                        Case "cos", "costos"
                            datos(5) = "Costos"
                        Case "gas", "gastos"
                            datos(5) = "Gastos"
                        Case "ord", "cuentas de orden"
                            datos(5) = "Cuentas de Orden"
                    End Select
                End If

                ' The grouping code defaults to "0" and is replaced only by text that IsNumeric
                ' accepts, so non-numeric codes are dropped.
                datos(6) = "0"
                If lCol(6) > 0 Then
                    If oExcel.Cells(lReng, lCol(6)).Value IsNot Nothing Then
                        If IsNumeric(oExcel.Cells(lReng, lCol(6)).Value.ToString) Then
                            datos(6) = oExcel.Cells(lReng, lCol(6)).Value.ToString
                        End If
                    End If
                End If

                '//--------------------------------------------------
                '*
                '* Valida que el renglon sea una cuenta valida
                '* Debe de identificar un renglon de cuentas
                '*
                If datos(0) <> "" Then
                    ' A number with no hyphen that contains a space is taken as text rather than
                    ' an account, e.g. a title row "Total general"; a row without a name is
                    ' rejected as well.
                    If InStr(datos(0), "-", CompareMethod.Text) <= 0 Then
                        ' Busca Topa con la signacion
                        If InStr(datos(0), " ", CompareMethod.Text) > 0 Then
                            datos(0) = ""
                        End If
                    End If

                    If datos(1) = "" Then
                        datos(0) = ""
                    End If

                End If

                ' Blank and rejected rows count toward the ten in a row that end reading; any
                ' stored or character-rejected row resets the count.
                If datos(0) = "" Then
                    iReng = iReng + 1 ' cuenta renglones en blanco
                Else


                    ' Rows failing CS_AllowChars reset the blank counter without being stored, so
                    ' they keep reading going but produce no account.
                    If CS_AllowChars(datos(0), sChar) Then

                        '// Pasado de Formato
                        sFormato = subComparaFormato(datos(0), sFormato, False)
                        '////////////////////
                        sMsg = Join(datos, "||")
                        '*
                        '* DIM en acuentas
                        '*
                        If lCta >= UBound(aCuentas) Then
                            ' Grows ten past the current index when the next slot reaches the
                            ' upper bound; e.g. lCta 100 with UBound 100 gives an array of 0 to
                            ' 110.
                            ReDim Preserve aCuentas(lCta + 10)
                        End If
                        ' Each entry is number||name||parent||nature||level||type||code, e.g.
                        ' "1101||Caja||11||D||3||Activo||0".
                        aCuentas(lCta) = sMsg
                        lCta = lCta + 1


                        iReng = 0

                        '// actualiza el estado de carga
                        If lCta >= 100 Then
                            ' Progress saturates after 100 accounts; skipped rows push lError up
                            ' between accounts.
                            lError = 100
                        Else
                            lError = lCta
                        End If

                    Else


                        iReng = 0

                    End If

                End If
                '// Siguiente cuenta
                lReng = lReng + 1
                lError = lError + 1
                ' At row 65536 the blank-row counter is set to 10, so the loop ends at the last
                ' row of the older sheet format.
                If lReng >= 65536 Then
                    iReng = 10
                End If

            End While

            '// Cierra el archivo sin guardar
            pfw_Proceso(formProgreso, 0.4, "Cerrando Catálogo")
            ' Alerts are suppressed so closing the unsaved workbook raises no prompt;
            ' Workbooks.Close closes every workbook in this instance.
            oExcel.DisplayAlerts = False
            oExcel.Workbooks.Close()
            oExcel.Quit()
            oExcel.DisplayAlerts = True
            ' bDeshacer stays True from Excel's start until this point, so every failure path
            ' before here quits Excel at Salir.
            bDeshacer = False


            '// Se Pasaron las Cuentas al Arreglo
            If lCta = 0 Then
                ' An empty result goes through the error path, but bDeshacer is already False, so
                ' Excel is not quit a second time.
                sMsg_Error = "No fue posible cargar cuentas del archivo : " & sArchivo
                GoTo NoCargado
            End If

            ' Trims the unused slots so UBound(aCuentas) equals the account count minus one.
            ReDim Preserve aCuentas(lCta - 1)
            ' Success marker left in gsTexto; the failure path leaves "Progreso||Cancelar"
            ' instead.
            gsTexto = "Progreso||Descargar"

            formProgreso.Close()
            Erase datos

            pfrIMP_Excel_CatCta = False

            '* Concluye el proceso
            Exit Function

NoCargado:

        End If

' Reached by a runtime error, by GoTo with Err.Number zero, or by falling through from NoCargado
' or an early cancellation; the message is the step text plus error number and description, or the
' cancellation text.
ErrorHandler:
        If Err.Number <> 0 Then
            sMsg_Error = sMsg_Error & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        ElseIf gsTexto = "Progreso-Cancelar" Then
            sMsg_Error = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(sMsg_Error, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        If Err.Number <> 0 Then
            ' Resume clears the error state before cleanup continues at Salir.
            Resume Salir
        End If
Salir:

        '* Concluye el proceso
        If bDeshacer Then
            '* Si hubo altero Deshace todos los registros
            oExcel.DisplayAlerts = False
            ' Quits the Excel instance left running by any failure after it started; the workbook
            ' was read-only, so nothing is saved.
            oExcel.Quit()
            oExcel.DisplayAlerts = True
        End If
        gsTexto = "Progreso||Cancelar"

        '// TERMINA IMPORTAR EL CATALOGO PREVIO DEL EXCEL
        formProgreso.Close()

    End Function

End Module

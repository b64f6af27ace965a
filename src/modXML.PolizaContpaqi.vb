Partial Module modXML
    Public Function pfrIMP_Contpaqi_Excel_Poliza(ByVal sArchivo As String, ByRef aMovimientos() As String, ByVal sFormato As String) As Boolean
        'Rutina que forma los movimientos para la exportación a tipo 4 de contpaqi
        On Error GoTo pfError
        Dim xlBook As New Object

        Dim sExcel As String
        Dim sMsgError As String
        Dim lbAproximar As Boolean
        Dim iColumnas(12) As Long 'Arreglo de las columnas
        Dim lEncabezados As Long 'Renglón en el que encontró los encabezados

        Dim lFolio As Long 'Folio de las pólizas

        Dim sMovimiento() As String
        Dim sTipoDoc As String = ""
        Dim sConceptoOrigen As String = ""
        Dim dFecha As Date
        Dim sCargo As String


        ' sMsgError is reset before each stage, so a jump to pfError without a runtime error shows
        ' the text for the stage that failed.
        sMsgError = "Error al abrir el archivo seleccionado." '--> Mensaje predeterminado
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo 'Coloca leyenda en la barra de estado

        '±-------------------------------------------------------------------∩
        '|                            Leyendas                               |
        '∩-------------------------------------------------------------------±
        gsTexto = "PROCESO" 'Se coloca siempre para verificar si se cancela el proceso
        Dim frmProgreso As New frmUTC_Proceso 'Crea objeto forma para el despliegue de avance de proceso
        frmProgreso.Show() 'Llama formato de progreso
        frmProgreso.Text = frmAP_Menu.ts1.Text 'Coloca nombre del proceso
        frmProgreso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(frmProgreso, 0, "Abriendo Archivo seleccionado") 'Avanza proceso
        frmProgreso.Visible = True


        '±-------------------------------------------------------------------∩
        '|                      Apertura de Archivo                          |
        '∩-------------------------------------------------------------------±
        If gsTexto = "Progreso-Cancelar" Then GoTo pfError

        sMsgError = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 para poder realizar la exportación. Favor de Verificar...."
        'Crea instancia de hoja de Excel
        xlBook = CreateObject("Excel.Application") 'Crea un ambiente de excel


        ' While this flag is True, the error path quits Excel. It is cleared after the normal
        ' close so Excel is not quit twice.
        lbAproximar = True
        sMsgError = "Error al abrir el archivo de Excel"

        xlBook.Workbooks.Open(Filename:=sArchivo, ReadOnly:=True, IgnoreReadOnlyRecommended:=True) 'Abre el archivo

        sExcel = pfwPath_Archivo(sArchivo, True) 'Carga el nombre del archivo de excel
        If sExcel <> xlBook.ActiveWorkbook.Name Then
            sMsgError = "No fue posible cargar el archivo : " & sArchivo
            GoTo pfError
        End If


        sMsgError = "Error al verificar el archivo de Excel"

        'Localiza los encabezados
        frmProgreso.lbEstado.Text = "Cargando: " & sArchivo
        pfw_Proceso(frmProgreso, 0.035, "Verificando Pólizas")
        frmAP_Menu.ts2.Text = "Verificando columnas"
        Dim iIndice As Long = 0
        Dim lRegistrosLeidos As Long = 0
        Dim lRenglonOrigen As Long = 1
        Dim sCuentaOrigen As String
        Dim sNomCuentaOrigen As String
        Dim sNum_PolizaOrigen As String
        Dim sTipoOrigen As String
        Dim dDebeOrigen As String
        Dim dHaberOrigen As String
        ReDim aMovimientos(100)
        Dim iRenglonEncabezados As Integer = 0
        Dim sCadena As String

        ' These are the default positions when no header names them. Slots 0-5 are Fecha, Tipo,
        ' Número, Concepto, Clase and Diario, and slots 6-12 are No., Referencia, Cuenta, Nombre,
        ' Diario, Cargos and Abonos.
        iColumnas = {1, 2, 3, 4, 5, 6, 1, 2, 3, 4, 5, 7, 8}
        'Verifica 10 renglones mas abajo del posible encabezado
        'Caso en el que existe un descriptivo antes del encabezado
        For lEncabezados = lRenglonOrigen To lRenglonOrigen + 10
            ' Only column 1 decides whether a row is a header. The first 20 columns are then
            ' searched for each name.
            sCargo = subCargarCelda(xlBook.Cells(lEncabezados, 1).Value) 'Revisa tipo
            If sCargo = "Fecha" Or sCargo = "Tipo" Or sCargo = "Número" Or sCargo = "C o n c e p t o" _
               Or sCargo = "Concepto" Or sCargo = "Clase" Then
                'Carga la fila en la que se localiza cada una de las columnas
                For iCol = 1 To 20
                    sCargo = subCargarCelda(xlBook.Cells(lEncabezados, iCol).Value) 'Revisa otras columnas
                    Select Case sCargo
                        Case "Fecha" : iColumnas(0) = iCol
                        Case "Tipo" : iColumnas(1) = iCol
                        Case "Número", "Numero" : iColumnas(2) = iCol
                        Case "C o n c e p t o", "Concepto" : iColumnas(3) = iCol
                        Case "Clase" : iColumnas(4) = iCol
                        Case "Diario" : iColumnas(5) = iCol
                    End Select
                Next
                lRegistrosLeidos = lRegistrosLeidos + 1
                iRenglonEncabezados = lEncabezados

            Else
                'Encabezados de movimientos
                If sCargo = "No." Or sCargo = "Refer." Or sCargo = "Referencia" Or sCargo = "C u e n t a" _
                   Or sCargo = "Cuenta" Or sCargo = "N o m b r e" Or sCargo = "Nombre" _
                   Or sCargo = "C a r g o s" Or sCargo = "Cargos" Or sCargo = "A b o n o s" _
                   Or sCargo = "Abonos" Then
                    'Carga la fila en la que se localiza cada una de las columnas
                    For iCol = 1 To 20
                        sCargo = subCargarCelda(xlBook.Cells(lEncabezados, iCol).Value) 'Revisa otras columnas
                        Select Case sCargo
                            Case "No." : iColumnas(6) = iCol
                            Case "Refer.", "Referencia" : iColumnas(7) = iCol
                            Case "C u e n t a", "Cuenta", "Numero de Cuenta" _
                                 , "Num de Cuenta", "Numero Cuenta" _
                                 , "Num Cuenta", "Numero de Cta" _
                                 , "Num de Cta", "Cta" : iColumnas(8) = iCol
                            Case "N o m b r e", "Nombre" : iColumnas(9) = iCol
                            Case "Diario" : iColumnas(10) = iCol
                            Case "C a r g o s", "Cargos" : iColumnas(11) = iCol
                            Case "A b o n o s", "Abonos" : iColumnas(12) = iCol
                        End Select
                    Next
                    ' A movement header row adds 10 and an entry header row adds 1, so a total of
                    ' 11 means both kinds were found and the search stops early.
                    lRegistrosLeidos = lRegistrosLeidos + 10
                    iRenglonEncabezados = lEncabezados
                End If
            End If
            If lRegistrosLeidos = 11 Then
                lRenglonOrigen = lEncabezados + 1
                Exit For 'Termina el proceso
            End If
        Next lEncabezados
        '±---------------------------------------------------------------------------------------------------∩
        '|Si tiene columnas de movimientos es factible que encuentre el primer renglón de los movimientos   |
        '|En caso de que sólo tenga las columnas de la póliza la fila de los encabezados es la última       |
        '∩---------------------------------------------------------------------------------------------------±
        If lRegistrosLeidos > 0 Then lRenglonOrigen = iRenglonEncabezados + 1
        lRegistrosLeidos = 0
        iRenglonEncabezados = 0
        ' From here iRenglonEncabezados counts consecutive rows that are neither an entry header
        ' nor a movement, and 30 such rows in a row end the scan.
        Do While iRenglonEncabezados < 30
            If lRenglonOrigen Mod 10 <> 0 Then
                frmAP_Menu.ts2.Text = "Verificando renglon " & lRenglonOrigen  'Coloca leyenda en la barra de estado
            End If

            If lRegistrosLeidos > 200 Then lRegistrosLeidos = 200
            ' The bar moves from 0.05 to 0.43 as lRegistrosLeidos goes from 0 to 200. For example,
            ' 100 gives 0.05 + 0.38 × 0.5 = 0.24.
            pfw_Proceso(frmProgreso, 0.05 + (0.38 * (lRegistrosLeidos / 200)), "Cargando datos del renglon " & lRenglonOrigen)

            If gsTexto = "Progreso-Cancelar" Then
                GoTo pfError
            End If

            'Carga valores de cada renglón
            sTipoOrigen = 0
            sTipoOrigen = xlBook.Cells(lRenglonOrigen, iColumnas(0)).Value 'Fecha
            ' A row with a date starts a new entry. Its type, folio, date and concept carry over
            ' to every following movement row until the next dated row.
            If EsFecha(sTipoOrigen) Then
                frmAP_Menu.ts2.Text = "Cargando datos de la Póliza en el renglon " & lRenglonOrigen 'Coloca leyenda en la barra de estado
                dFecha = CVFecha(sTipoOrigen)

                'Busca Tipo de la Póliza
                sTipoOrigen = xlBook.Cells(lRenglonOrigen, iColumnas(1)).Value 'Tipo DE POLIZA
                ' An unrecognised type keeps the previous entry's letters, and an empty or
                ' non-numeric number keeps the previous folio.
                Select Case sTipoOrigen
                    Case "In", "Ingreso", "Ingresos"
                        sTipoDoc = "IN" 'Asigna letra de ingresos
                    Case "Eg", "Egreso", "Egresos"
                        sTipoDoc = "EG" 'Asigna letra de Egresos
                    Case "Di", "Dr", "Diario"
                        sTipoDoc = "DI" 'Asigna letra de Diarios
                End Select
                sNum_PolizaOrigen = subCargarCelda(xlBook.Cells(lRenglonOrigen, iColumnas(2)).Value) 'Número de la póliza
                If sNum_PolizaOrigen <> "" AndAlso IsNumeric(sNum_PolizaOrigen) Then lFolio = Convert.ToInt64(sNum_PolizaOrigen)
                sConceptoOrigen = xlBook.Cells(lRenglonOrigen, iColumnas(3)).Value 'DESCRIPCION DE LA PÓLIZA.

                iRenglonEncabezados = 0 'inicia contador de espacios en blanco en 0

            Else
                ' Only rows whose No. column holds a number count as movements.
                sCuentaOrigen = xlBook.Cells(lRenglonOrigen, iColumnas(6)).Value 'Número de movimiento
                If sCuentaOrigen <> "" AndAlso IsNumeric(sCuentaOrigen) Then
                    frmAP_Menu.ts2.Text = "Cargando datos de los Movimientos de la Póliza en el renglon " & lRenglonOrigen 'Coloca leyenda en la barra de estado
                    ' The fields are type, folio, date as an OLE Automation number, concept,
                    ' account, account name, "1" for debit or "2" for credit, amount, reference,
                    ' an empty slot and the record index.
                    sMovimiento = {sTipoDoc, lFolio,
                                   dFecha.ToOADate,
                                   sConceptoOrigen,
                                   xlBook.Cells(lRenglonOrigen, iColumnas(8)).Value,
                                   xlBook.Cells(lRenglonOrigen, iColumnas(9)).Value,
                                   "1", "0", Nothing, Nothing, Nothing}

                    dDebeOrigen = xlBook.Cells(lRenglonOrigen, iColumnas(11)).Value 'Valor DEBE origen
                    If dDebeOrigen <> "" AndAlso IsNumeric(dDebeOrigen) Then
                        sMovimiento(6) = "1"
                        sMovimiento(7) = Convert.ToDouble(dDebeOrigen)
                    End If
                    dHaberOrigen = xlBook.Cells(lRenglonOrigen, iColumnas(12)).Value 'Valor HABER origen
                    ' When both Cargos and Abonos are numeric and Abonos is not zero, the credit
                    ' overwrites the debit. When neither is, the record stays as a debit of 0.
                    If dHaberOrigen <> "" AndAlso IsNumeric(dHaberOrigen) AndAlso Convert.ToDouble(dHaberOrigen) <> 0 Then
                        sMovimiento(6) = "2"
                        sMovimiento(7) = Convert.ToDouble(dHaberOrigen)
                    End If
                    sMovimiento(8) = xlBook.Cells(lRenglonOrigen, iColumnas(7)).Value

                    'Determina si el concepto del movimiento se carga al encabezado
                    sNomCuentaOrigen = xlBook.Cells(lRenglonOrigen + 1, iColumnas(9)).Value
                    If sNomCuentaOrigen IsNot Nothing AndAlso sNomCuentaOrigen.Trim <> "" AndAlso Replace(sNomCuentaOrigen, ".", "", 1, -1, CompareMethod.Text).Trim <> "" Then
                        If sMovimiento(8) = "" Then
                            sMovimiento(8) = sNomCuentaOrigen
                        Else
                            sMovimiento(8) = sNomCuentaOrigen & " " & sMovimiento(8)
                        End If
                    End If
                    sMovimiento(9) = ""
                    sMovimiento(10) = iIndice
                    ' The first ReDim gives 101 slots (0-100). When iIndice reaches 100, the array
                    ' grows to 121 slots, and each later growth adds 20 past the current index.
                    If iIndice >= UBound(aMovimientos) Then
                        ReDim Preserve aMovimientos(iIndice + 20)
                    End If
                    ' Readers split on "||", so the field positions hold only while no cell value
                    ' contains that sequence.
                    sCadena = Join(sMovimiento, "||")
                    aMovimientos(iIndice) = sCadena
                    iIndice += 1
                    iRenglonEncabezados = 0 'inicia contador de espacios en blanco en 0
                Else
                    iRenglonEncabezados = iRenglonEncabezados + 1 'incrementa los renglones vacíos
                End If
            End If
            lRenglonOrigen = lRenglonOrigen + 1
            lRegistrosLeidos = lRegistrosLeidos + 1
            ' Row 65536 is the last sheet row in the older Excel format, so the scan stops there
            ' even without 30 empty rows.
            If lRenglonOrigen >= 65536 Then iRenglonEncabezados = 100 'Fuerza la salida del ciclo
        Loop


        pfw_Proceso(frmProgreso, 0.4, "Cerrando Catálogo")
        ' Alerts are turned off so closing the workbook and quitting Excel do not stop to ask the
        ' user.
        xlBook.DisplayAlerts = False
        xlBook.Workbooks.Close()
        xlBook.Quit() '--> Cerrar ventana Excel
        xlBook.DisplayAlerts = True

        lbAproximar = False

        If iIndice = 0 Then
            sMsgError = "No fue posible cargar cuentas del archivo : " & sArchivo
            GoTo pfError
        End If

        ' This trims the spare slots so the array holds exactly iIndice records.
        ReDim Preserve aMovimientos(iIndice - 1)

        ' The final gsTexto value tells the caller whether the import ended with data
        ' ("Descargar") or was abandoned ("Cancelar").
        gsTexto = "Progreso||Descargar"
        frmProgreso.Close()
        sMovimiento = Nothing
        iColumnas = Nothing
        ' Success returns False and every error or cancel path returns True, so callers must treat
        ' True as failure.
        pfrIMP_Contpaqi_Excel_Poliza = False
        Exit Function

pfError:
        ' A runtime error adds its number and description. With no error, the cancel flag selects
        ' the cancellation text.
        If Err.Number <> 0 Then
            sMsgError = sMsgError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        ElseIf gsTexto = "Progreso-Cancelar" Then
            sMsgError = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(sMsgError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        If Err.Number <> 0 Then Resume pfSalir
pfSalir:
        If lbAproximar = True Then
            xlBook.DisplayAlerts = False
            xlBook.Quit() '--> Cerrar ventana Excel
            xlBook.DisplayAlerts = True
        End If
        gsTexto = "Progreso||Cancelar"
        frmProgreso.Close()
        pfrIMP_Contpaqi_Excel_Poliza = True

    End Function


End Module

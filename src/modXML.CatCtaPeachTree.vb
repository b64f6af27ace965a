' Reads a chart of accounts from an Excel workbook through late-bound COM automation and returns
' each usable row in aCuentas as seven fields joined by "||". The header search finds which sheet
' columns hold each field. The data loop then reads downward until it sees ten blank account cells
' in a row. Progress and user cancellation go through the frmUTC_Proceso window and the shared
' gsTexto flag. Every exit path closes that window. It also quits Excel if Excel is still open.
Imports System.Data.OleDb

Partial Module modXML


    ''' <summary>
    ''' Returns False when at least one account was loaded and True on any failure or cancellation,
    ''' so callers must treat True as "nothing imported". aCuentas is resized to exactly the loaded
    ''' rows. sFormato starts empty and is rebuilt by subComparaFormato from each accepted account
    ''' number. With boBuscarCol False the sheet must have no header row and use columns 1 to 6 in
    ''' field order.
    ''' </summary>
    Public Function pfrIMP_PeachTree_CatCta(ByVal sArchivo As String, ByRef aCuentas() As String, ByVal boBuscarCol As Boolean, ByRef sFormato As String) As Boolean
        ' Every failure jumps to MyError, which shows whatever sErrorDesc held at that moment.
        ' That is why sErrorDesc is reassigned before each risky stage.
        On Error GoTo MyError
        Dim boExcel As Boolean
        Dim oExcel As New Object
        Dim sErrorDesc As String
        Dim sTexto As String
        ' Slot order is number, name, parent account, nature, level, account type, SAT grouping
        ' code. Each slot holds a 1-based sheet column, and 0 means "not found".
        Dim lCol(0 To 6) As Long
        Dim sCaracteres = "-0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim sCampos() As String

        Dim iRowCta As Long, iRowList As Long
        Dim iRowE As Long, iColE As Integer, iLimE As Integer
        Dim lFilaUltima As Long, i As Integer

        ' Starts at True so that every exit through MyError reports failure. Only the normal end
        ' returns False.
        pfrIMP_PeachTree_CatCta = True
        sFormato = ""
        sErrorDesc = "Error al abrir el archivo seleccionado."

        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        gsTexto = "PROCESO"
        Dim FormProceso As New frmUTC_Proceso
        FormProceso.Show()
        FormProceso.Text = frmAP_Menu.ts1.Text
        FormProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(FormProceso, 0, "Abriendo Archivo seleccionado")
        FormProceso.Visible = True

        ' gsTexto equal to "Progreso-Cancelar" is the cancel signal. It is checked here and once
        ' per data row.
        If gsTexto = "Progreso-Cancelar" Then GoTo MyError

        sErrorDesc = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 " _
             & "para poder realizar la exportación. Favor de Verificar...."

        'Inicializamos variables de Excel
        oExcel = CreateObject("Excel.Application")
        ' Marks Excel as running, so the error path knows it must quit the application.
        boExcel = True

        sErrorDesc = "Error al abrir el archivo de Excel"
        oExcel.Workbooks.Open(FileName:=sArchivo, ReadOnly:=True, IgnoreReadOnlyRecommended:=True)
        sTexto = pfwPath_Archivo(sArchivo, True)
        ' Confirms that the opened workbook is the active one. Cells() below reads the active
        ' sheet, so a mismatch would read the wrong data.
        If sTexto <> oExcel.ActiveWorkbook.Name Then
            sErrorDesc = "No fue posible cargar el archivo : " & sArchivo
            GoTo MyError
        End If

        sErrorDesc = "Error al verificar el archivo de Excel"

        FormProceso.lbEstado.Text = "Cargando: " & sArchivo
        pfw_Proceso(FormProceso, 0.035, "Verificando Catálogo")
        iRowCta = 0
        iRowList = 0
        ' Starts with 101 slots. It grows by 10 when full and is trimmed at the end.
        ReDim aCuentas(100)

        iColE = 0
        ' Header search: it scans up to 50 columns per row and at most 11 rows from row 1. Only
        ' the first column matching a slot is kept.
        If boBuscarCol = True Then
            iLimE = 0
            iRowE = 1
            lFilaUltima = 0
            ' Resets every slot to 0 before searching.
            ReDim lCol(6)
            'cargo el nombre la columna
            Do While lCol(0) = 0 Or lCol(1) = 0 Or lCol(2) = 0 Or lCol(3) = 0 Or lCol(4) = 0
                iColE = 1
                Do
                    sTexto = oExcel.Cells(iRowE, iColE).Value
                    If sTexto <> "" Then
                        'Era facil.... quitando acentos..... las minusculas...... y campos obvios de comparar
                        sTexto = CS_QuitarAcentos(sTexto)
                        ' Normalisation makes header variants comparable. For example, "numero de
                        ' cuenta" loses " de " and then all spaces, becoming "numerocuenta", which
                        ' matches slot 0.
                        sTexto = sTexto.ToLower
                        sTexto = Replace(sTexto, ".", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, ",", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, "/", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " de ", " ", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " del ", " ", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " de ", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " la ", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " el ", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, "  ", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " ", "", 1, -1, CompareMethod.Text)
                        sTexto = Replace(sTexto, " ", "", 1, -1, CompareMethod.Text)

                        ' Only the first matching column per slot is recorded. A later duplicate
                        ' header is ignored.
                        Select Case sTexto
                            Case "numerocuenta", "numcuenta", "cuenta", "clavecuenta", "clave", "numcta", "cta", "codigo"
                                If lCol(0) = 0 Then
                                    lCol(0) = iColE
                                    ' lFilaUltima keeps the deepest row where any header was found.
                                    ' Data starts on the row after it.
                                    If iRowE > lFilaUltima Then lFilaUltima = iRowE
                                End If
                            Case "nombrecuenta", "nomcuenta", "nomcta", "descripcioncuenta", "descta", "desccuenta", "desc", "nombre", "descripcion", "descrpcioncuenta"
                                If lCol(1) = 0 Then
                                    lCol(1) = iColE
                                    If iRowE > lFilaUltima Then lFilaUltima = iRowE
                                End If

                            Case "subcuentade", "subcuenta", "cuentamayor", "ctamayor", "cuentamayorpertenece", "ctasup"
                                If lCol(2) = 0 Then
                                    lCol(2) = iColE
                                    If iRowE > lFilaUltima Then lFilaUltima = iRowE
                                End If

                            Case "naturaleza", "acredoradeudora", "acreedoradeudora", "tipo"
                                If lCol(3) = 0 Then
                                    lCol(3) = iColE
                                    If iRowE > lFilaUltima Then lFilaUltima = iRowE
                                End If

                            Case "nivel", "nivelcuenta", "nivelcta"
                                If lCol(4) = 0 Then
                                    lCol(4) = iColE
                                    If iRowE > lFilaUltima Then lFilaUltima = iRowE
                                End If

                            Case "tipocuenta", "tipocta", "clasificacioncuenta"
                                If lCol(5) = 0 Then
                                    lCol(5) = iColE
                                    If iRowE > lFilaUltima Then lFilaUltima = iRowE
                                End If

                            Case "digitoagrupadorsat", "digitoagrupador", "digitosat", "agrupadorsat", "sat", "codgoagrupadorsat", "codgoagrupador", "codgosat"
                                If lCol(6) = 0 Then
                                    lCol(6) = iColE
                                    If iRowE > lFilaUltima Then lFilaUltima = iRowE
                                End If

                        End Select
                        If lCol(0) > 0 And lCol(1) > 0 And lCol(2) > 0 And lCol(3) > 0 And lCol(4) > 0 And lCol(5) > 0 And lCol(6) > 0 Then Exit Do
                    End If
                    iColE += 1
                Loop Until iColE > 50
                iRowE += 1
                ' Slots 0, 1, 3 and 4 are the required ones. Once they are found and the scan has
                ' moved past the row after the deepest header, the search stops. For headers on
                ' row 1, it stops after scanning row 2.
                If lCol(0) > 0 And lCol(1) > 0 And lCol(3) > 0 And lCol(4) > 0 And iRowE > (lFilaUltima + 1) Then Exit Do
                iLimE += 1
                ' iLimE reaches 11 after the eleventh row, ending the search even if headers are
                ' missing.
                If iLimE > 10 Then Exit Do
            Loop
            iLimE = 0
            ' The error lists every missing column, optional ones included, but it is raised only
            ' when a required one is missing. Here iLimE counts the items added, so that commas go
            ' between them.
            If lCol(0) = 0 Or lCol(1) = 0 Or lCol(3) = 0 Or lCol(4) = 0 Then
                sErrorDesc = "No fue posible encontrar los encabezados del"
                If lCol(0) = 0 And lCol(1) = 0 Then
                    sErrorDesc &= " número y nombre de las cuentas"
                    iLimE = 2
                ElseIf lCol(0) = 0 Then
                    sErrorDesc &= " número de las cuentas"
                    iLimE = 1
                ElseIf lCol(1) = 0 Then
                    sErrorDesc &= " nombre de las cuentas"
                    iLimE = 1
                End If
                If lCol(2) = 0 Then
                    If iLimE > 0 Then sErrorDesc &= ","
                    sErrorDesc &= " Subcuenta De"
                    iLimE = iLimE + 1
                End If
                If lCol(3) = 0 Then
                    If iLimE > 0 Then sErrorDesc &= ","
                    sErrorDesc &= " Acredora / Deudora"
                    iLimE = iLimE + 1
                End If
                If lCol(4) = 0 Then
                    If iLimE > 0 Then sErrorDesc &= ","
                    sErrorDesc &= " Nivel"
                    iLimE = iLimE + 1
                End If
                If lCol(5) = 0 Then
                    If iLimE > 0 Then sErrorDesc &= ","
                    sErrorDesc &= " Tipo de Cuenta"
                    iLimE = iLimE + 1
                End If
                If lCol(6) = 0 Then
                    If iLimE > 0 Then sErrorDesc &= ","
                    sErrorDesc &= " Código Agrupador del SAT"
                    iLimE = iLimE + 1
                End If
                sErrorDesc &= ", en caso de tener dudas de como deben llamarse los encabezados utilice el ejemplo de como Importar desde Excel."

                GoTo MyError
            End If
            iColE = 0
            ' Data begins on the row after the deepest header found. iColE is reused from here on
            ' as the count of consecutive blank account cells.
            iRowE = lFilaUltima + 1
        Else
            ' Fixed layout maps slots 0 to 5 to columns 1 to 6. Slot 6 stays 0, so every SAT code
            ' is "0".
            For i = 0 To 5
                lCol(i) = i + 1
            Next
            iRowE = 1
        End If

        Do While iColE < 10
            ' iRowList drives the progress bar from 0.05 to 0.43. For example, with 50 rows it
            ' shows 0.05 + 0.38 × 0.5 = 0.24. It is capped at 100 so the bar never passes 0.43.
            If iRowList > 100 Then iRowList = 100
            pfw_Proceso(FormProceso, 0.05 + (0.38 * (iRowList / 100)), "Cargando Cuentas")
            If gsTexto = "Progreso-Cancelar" Then GoTo MyError

            ' A fresh array per row prevents values from the previous row leaking into optional
            ' fields.
            ReDim sCampos(6)
            sCampos(0) = oExcel.Cells(iRowE, lCol(0)).Value
            sCampos(1) = oExcel.Cells(iRowE, lCol(1)).Value
            If lCol(2) > 0 Then
                sCampos(2) = oExcel.Cells(iRowE, lCol(2)).Value
            Else
                sCampos(2) = ""
            End If
            sCampos(3) = oExcel.Cells(iRowE, lCol(3)).Value
            sCampos(4) = oExcel.Cells(iRowE, lCol(4)).Value
            If lCol(5) > 0 Then
                ' Maps the type labels listed below to seven canonical names. Any other label
                ' leaves sCampos(5) unassigned for this row.
                Select Case CStr(oExcel.Cells(iRowE, lCol(5)).Value)
                    Case "Act", "Activo", "EFECTIVO", "CUENTAS POR COBRAR", "ACTIVO CIRCULANTE", "INVENTARIO", "ACTIVOS FIJOS", "CARGOS DIFERIDOS", "DEPRECIACION DE ACTIVOS FIJOS"
                        sCampos(5) = "Activo"
                    Case "Pas", "Pasivo", "PASIVOS EXIGIBLES", "CUENTAS POR PAGAR"
                        sCampos(5) = "Pasivo"
                    Case "Cap", "Capital", "CUENTAS DE CAPITAL"
                        sCampos(5) = "Capital"
                    Case "Ing", "Ingresos", "INGRESOS"
                        sCampos(5) = "Ingresos"
                    Case "Cos", "Costos", "COST DE LO VENDIDO"
                        sCampos(5) = "Costos"
                    Case "Gas", "Gastos", "GASTOS"
                        sCampos(5) = "Gastos"
                    Case "Ord", "Cuentas de Orden", "CUENTA DE RESULTADOS FISCALES"
                        sCampos(5) = "Cuentas de Orden"
                End Select
            End If
            ' Defaults the SAT code to "0" unless the cell holds a numeric value.
            sCampos(6) = "0"
            If lCol(6) > 0 Then
                If IsNumeric(CStr(oExcel.Cells(iRowE, lCol(6)).Value)) Then
                    sCampos(6) = oExcel.Cells(iRowE, lCol(6)).Value.ToString
                End If
            End If

            ' An empty cell, including one whose value is Nothing, counts toward the ten-blank
            ' stop condition.
            If sCampos(0) = "" Then
                iColE += 1
            ElseIf CS_AllowChars(sCampos(0), sCaracteres) = True Then
                sFormato = subComparaFormato(sCampos(0), sFormato, False)
                sTexto = Join(sCampos, "||")
                ' Grows aCuentas before the write when iRowCta reaches the upper bound. For
                ' example, at index 100 it becomes 0 to 110.
                If iRowCta >= UBound(aCuentas) Then
                    ReDim Preserve aCuentas(iRowCta + 10)
                End If
                aCuentas(iRowCta) = sTexto
                iRowCta += 1
                iColE = 0
                If iRowCta >= 100 Then
                    iRowList = 100
                Else
                    iRowList = iRowCta
                End If
            Else
                iColE = 0
            End If
            iRowE += 1
            iRowList += 1
            ' Also stops at row 65536 so that a sheet without ten trailing blanks cannot loop
            ' forever.
            If iRowE >= 65536 Then iColE = 10
        Loop

        pfw_Proceso(FormProceso, 0.4, "Cerrando Catálogo")

        ' Alerts are suppressed so that closing does not prompt about saving. They are restored
        ' afterwards.
        oExcel.DisplayAlerts = False
        oExcel.Workbooks.Close()
        oExcel.Quit()
        oExcel.DisplayAlerts = True
        ' Excel has already quit, so the error path must not quit it again.
        boExcel = False

        If iRowCta = 0 Then
            sErrorDesc = "No fue posible cargar cuentas del archivo : " & sArchivo
            GoTo MyError
        End If

        ' Trims the spare slots, so UBound(aCuentas) equals the number of accounts minus one.
        ReDim Preserve aCuentas(iRowCta - 1)
        ' Signals the progress window that loading completed, as opposed to "Progreso||Cancelar"
        ' on the error path.
        gsTexto = "Progreso||Descargar"
        FormProceso.Close()
        Erase sCampos
        Return False

MyError:
        ' A runtime error appends its number and text to the stage message. Cancellation with no
        ' runtime error replaces the message instead.
        If Err.Number <> 0 Then
            sErrorDesc = sErrorDesc & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        ElseIf gsTexto = "Progreso-Cancelar" Then
            sErrorDesc = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(sErrorDesc, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        ' Resume clears the pending runtime error before cleanup. Jumps made by GoTo fall straight
        ' through to MyEnd.
        If Err.Number <> 0 Then Resume MyEnd
MyEnd:
        If boExcel = True Then
            oExcel.DisplayAlerts = False
            oExcel.Quit()
            oExcel.DisplayAlerts = True
        End If
        gsTexto = "Progreso||Cancelar"

        FormProceso.Close()
        ' Every path through MyError returns True, meaning no accounts were imported.
        pfrIMP_PeachTree_CatCta = True

    End Function


End Module

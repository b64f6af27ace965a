' Imports a chart of accounts from an Excel workbook through late-bound Excel automation and hands
' each account row back as one delimited string. The function first searches the top rows for
' header captions to learn which column holds each field. It then reads data rows below the
' deepest header row until ten account numbers in a row are empty, mapping nature and type codes
' along the way. Progress is shown in a frmUTC_Proceso window and in the status texts of
' frmAP_Menu. The global gsTexto is polled for cancellation and set on exit, and every failure
' goes through one error label that shows a message and quits Excel if it is still open.
Partial Module modXML

    ''' <summary>
    ''' sArchivo is the workbook path. aCuentas receives one string per accepted account, and
    ''' sFormato is rebuilt by subComparaFormato from every accepted account number. The result is
    ''' False when accounts were loaded and True on error, cancellation or an empty result.
    ''' </summary>
    Public Function pfrIMP_Contpaqi_Excel_CatCta(ByVal sArchivo As String, ByRef aCuentas As String(), ByRef sFormato As String) As Boolean
        ' Any runtime error, including a failed COM call, jumps to MError. Each stage sets
        ' sMsgError before it runs, so the shown message names the step that failed.
        On Error GoTo MError
        Dim bAbierto As Boolean
        Dim oXL As Object = New Object
        Dim sMsgError As String
        Dim sTexto As String, sFile As String
        Dim aColumnas(6) As Long, i2 As Integer, lRenglon As Long, lEncabezados As Long
        Dim aCampos As String()
        Dim iR As Long, lCuentas As Long, iR0 As Integer, iF0 As Long
        ' Account numbers are checked against this set with CS_AllowChars, and rows it rejects are
        ' not stored.
        Dim sFormato_orig As String = "-0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' Starts as True so every exit through MError reports failure; only the success branch
        ' returns False.
        pfrIMP_Contpaqi_Excel_CatCta = True
        sFormato = ""

        sMsgError = "Error al abrir el archivo seleccionado."
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo

        ' Proceso
        gsTexto = "PROCESO"
        Dim frmProceso As New frmUTC_Proceso
        frmProceso.Show()
        frmProceso.Text = frmAP_Menu.ts1.Text
        frmProceso.lbEstado.Text = "Abriendo: " & sArchivo
        Call pfw_Proceso(frmProceso, 0, "Abriendo Archivo seleccionado")
        frmProceso.Visible = True
        '---------

        If gsTexto = "Progreso-Cancelar" Then
            ' Taken only if gsTexto changed from PROCESO to Progreso-Cancelar during the form and
            ' progress calls above; MError then shows the cancellation message.
            GoTo MError
        End If
        '-------

        ' Abre Aplicación de Excel
        sMsgError = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 " &
                   "para poder realizar la exportación. Favor de Verificar...."
        ' oXL is typed Object, so every Excel member is resolved at run time; the placeholder
        ' object from its declaration is replaced here.
        oXL = CreateObject("Excel.Application")

        ' bAbierto stays True from here until the normal close, telling MError that Excel must be
        ' quit.
        bAbierto = True

        ' Abre el archivo
        sMsgError = "Error al abrir el archivo de Excel"

        ' Read-only opening leaves the source file untouched; the later Cells calls read whichever
        ' sheet is active after opening.
        oXL.Workbooks.Open(FileName:=sArchivo, ReadOnly:=True, IgnoreReadOnlyRecommended:=True)

        sFile = pfwPath_Archivo(sArchivo, True)
        ' Compares the name from pfwPath_Archivo with the active workbook's name, so a workbook
        ' that did not become active under that name is reported instead of being read.
        If sFile <> oXL.ActiveWorkbook.Name Then
            sMsgError = "No fue posible cargar el archivo : " & sArchivo
            GoTo MError
        End If

        ' Realiza revisión si es movimientos con encabezados validos
        sMsgError = "Error al verificar el archivo de Excel"

        frmProceso.lbEstado.Text = "Cargando: " & sArchivo
        Call pfw_Proceso(frmProceso, 0.035, "Verificando Catálogo")
        frmAP_Menu.ts2.Text = "Verificando Catálogo"

        iR = 0
        lCuentas = 0
        iF0 = 0
        ' aCuentas starts with 101 slots (0 to 100), grows by ten as needed and is trimmed to the
        ' exact count at the end.
        ReDim aCuentas(100)

        ' @@@@@@@@@@@@@@@@@@@
        ' Revisión del catálogo
        i2 = 0
        ' Holds 1-based column positions for: 0 account number, 1 name, 2 parent account, 3
        ' nature, 4 level, 5 type, 6 SAT grouping code. 0 means not found, and -1 (set later)
        ' means the level is skipped.
        ReDim aColumnas(6)
        iR0 = 0
        ' Deepest row in which any header matched; data reading starts on the row after it.
        lEncabezados = 0
        lRenglon = 1

        ' Scans at most 11 rows of 50 columns. aCampos stops once all seven headers are found, or once
        ' number, name, nature and level are found and the row after the deepest header row has
        ' been passed.
        Do While aColumnas(0) = 0 Or aColumnas(1) = 0 Or aColumnas(2) = 0 Or aColumnas(3) = 0 Or aColumnas(4) = 0
            i2 = 1
            Do While i2 <= 50
                ' Empty cells give Nothing, which VB compares equal to an empty string, so they
                ' skip normalization.
                sTexto = oXL.Cells(lRenglon, i2).Value

                If sTexto <> "" Then
                    sTexto = CS_QuitarAcentos(sTexto)
                    sTexto = sTexto.ToLower

                    ' After CS_QuitarAcentos and lowercasing, punctuation, the words de and la,
                    ' and spaces are removed. For example "nivel de cuenta" loses " de " and
                    ' becomes "nivelcuenta"; "subcuenta de" loses its trailing " de" and becomes
                    ' "subcuenta". Removing spaces first would leave "de" inside the caption.
                    sTexto = Replace(sTexto, ".", "", Compare:=CompareMethod.Text)
                    sTexto = Replace(sTexto, ",", "", Compare:=CompareMethod.Text)
                    sTexto = Replace(sTexto, "/", "", Compare:=CompareMethod.Text)
                    sTexto = Replace(sTexto, " de ", "", Compare:=CompareMethod.Text)
                    sTexto = Replace(sTexto, " de", "", Compare:=CompareMethod.Text)
                    sTexto = Replace(sTexto, " la ", "", Compare:=CompareMethod.Text)
                    sTexto = Replace(sTexto, " ", "", Compare:=CompareMethod.Text)

                    Select Case sTexto
                        Case "numerocuenta", "numcuenta", "cuenta", "clavecuenta", "clave", "numcta", "cta", "codigo"
                            If aColumnas(0) = 0 Then
                                aColumnas(0) = i2
                                ' lEncabezados only grows, so headers spread over several rows
                                ' make data start below the lowest of them.
                                If lRenglon > lEncabezados Then lEncabezados = lRenglon
                            End If
                        Case "nombrecuenta", "nomcuenta", "nomcta", "descripcioncuenta", "descta", "desccuenta", "desc", "nombre", "descripcion"
                            ' If the name column equals the number column, aCampos is cleared so this
                            ' match can take aCampos. The same applies to the subaccount and type
                            ' checks below.
                            If aColumnas(0) = aColumnas(1) Then aColumnas(1) = 0
                            If aColumnas(1) = 0 Then
                                aColumnas(1) = i2
                                If lRenglon > lEncabezados Then lEncabezados = lRenglon
                            End If
                        Case "subcuentade", "subcuenta", "cuentamayor", "ctamayor", "cuentamayorpertenece", "ctasup"
                            If aColumnas(0) = aColumnas(2) Or aColumnas(1) = aColumnas(2) Then aColumnas(2) = 0
                            If aColumnas(2) = 0 Then
                                aColumnas(2) = i2
                                If lRenglon > lEncabezados Then lEncabezados = lRenglon
                            End If
                        Case "naturaleza", "acredoradeudora"
                            If aColumnas(3) = 0 Then
                                aColumnas(3) = i2
                                If lRenglon > lEncabezados Then lEncabezados = lRenglon
                            End If
                        Case "nivel", "nivelcuenta", "nivelcta"
                            If aColumnas(4) = 0 Then
                                aColumnas(4) = i2
                                If lRenglon > lEncabezados Then lEncabezados = lRenglon
                            End If
                        Case "tipo", "tipocuenta", "tipocta"
                            If aColumnas(0) = aColumnas(5) Or aColumnas(1) = aColumnas(5) Or aColumnas(2) = aColumnas(5) Or aColumnas(3) = aColumnas(5) Or aColumnas(4) = aColumnas(5) Then aColumnas(5) = 0
                            If aColumnas(5) = 0 Then
                                aColumnas(5) = i2
                                If lRenglon > lEncabezados Then lEncabezados = lRenglon
                            End If
                        Case "codigoagrupadorsat", "codigoagrupador", "agrupadorsat", "sat", "codigosat", "idagrupadorsat"
                            ' Para archivos con la penúltima version de los catálogos del SAT, por el cual se cambio el formato
                            If aColumnas(6) = 0 Then
                                aColumnas(6) = i2
                                If lRenglon > lEncabezados Then lEncabezados = lRenglon
                            End If
                    End Select
                End If

                ' With all seven found, only this column scan ends; the row loop then stops at its
                ' own condition because fields 0 to 4 are set.
                If (aColumnas(0) > 0 And aColumnas(1) > 0 And aColumnas(2) > 0 And aColumnas(3) > 0 And aColumnas(4) > 0 And aColumnas(5) > 0 And aColumnas(6) > 0) Then
                    Exit Do
                End If

                i2 += 1
            Loop

            lRenglon += 1

            ' This stop matters only while the parent column is still missing, because otherwise
            ' the loop condition ends the scan. With headers on row 1, lRenglon is 2 after that
            ' row, which is not above 2, so row 2 is also scanned; after it lRenglon is 3 and the
            ' scan ends.
            If aColumnas(0) > 0 And aColumnas(1) > 0 And aColumnas(3) > 0 And aColumnas(4) > 0 Then
                If lRenglon > (lEncabezados + 1) Then Exit Do
            End If

            iR0 += 1
            If iR0 > 10 Then
                Exit Do
            End If
        Loop

        ' Verifica si contiene las columnas validas
        iR0 = 0
        ' The nature falls back to the type column, whose letter codes below carry the nature as
        ' well.
        If (aColumnas(3) = 0 And aColumnas(5) > 0) Then aColumnas(3) = aColumnas(5)
        ' Only number, name, nature and level are required. Parent, type and SAT code are still
        ' named in the message when missing, and iR0 counts every missing item.
        If (aColumnas(0) = 0 Or aColumnas(1) = 0 Or aColumnas(3) = 0 Or aColumnas(4) = 0) Then
            ' No fue posible encontrar los encabezados en los datos
            sMsgError = "No fue posible encontrar los encabezados del"

            If aColumnas(0) = 0 And aColumnas(1) = 0 Then
                sMsgError &= " número y nombre de las cuentas" : iR0 = 2
            ElseIf aColumnas(0) = 0 Then
                sMsgError &= " número de las cuentas" : iR0 = 1
            ElseIf aColumnas(1) = 0 Then
                sMsgError &= " nombre de las cuentas" : iR0 = 1
            End If

            If aColumnas(2) = 0 Then
                If iR0 > 0 Then sMsgError &= ","
                sMsgError &= " Subcuenta De" : iR0 += 1
            End If

            If aColumnas(3) = 0 Then
                If iR0 > 0 Then sMsgError &= ","
                sMsgError &= " Acredora / Deudora" : iR0 += 1
            End If

            If aColumnas(4) = 0 Then
                If iR0 > 0 Then sMsgError &= ","
                sMsgError &= " Nivel" : iR0 += 1
            End If

            If aColumnas(5) = 0 Then
                If iR0 > 0 Then sMsgError &= ","
                sMsgError &= " Tipo de Cuenta" : iR0 += 1
            End If

            ' Para archivos con la penúltima version de los catálogos del SAT, por el cual se cambio el formato
            If aColumnas(6) = 0 Then
                If iR0 > 0 Then sMsgError &= ","
                sMsgError &= " Código Agrupador del SAT" : iR0 += 1
            End If

            sMsgError &= ", en caso de tener dudas de como deben llamarse los encabezados utilice el ejemplo de como Importar desde Excel."

            ' Continuing is offered only when the level is the sole missing item of all seven.
            ' With level and SAT code both missing, iR0 is 2 and the import stops without asking.
            If (iR0 = 1 And aColumnas(4) = 0) Then
                ' Si falta solo el column del nivel, pide autorización para continuar
                If MsgBox(sMsgError, MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, frmAP_Menu.ts1.Text) <> MsgBoxResult.Ok Then
                    ' Cleared so MError does not show the same message a second time.
                    sMsgError = ""
                    GoTo MError
                Else
                    ' -1 makes the loading loop leave the level field empty rather than read a
                    ' cell.
                    aColumnas(4) = -1 ' Marca para omitir
                End If
            Else
                GoTo MError
            End If
        End If

        ' @@@@@@@@@@@@@@@@@@@
        ' Carga los datos del catálogo
        i2 = 0
        ' i2 now counts consecutive rows with an empty account number.
        lRenglon = lEncabezados + 1

        ' Ends after 10 consecutive rows with an empty account number. Any non-empty number resets
        ' the count, even if aCampos is rejected.
        Do While i2 < 10

            If iR > 100 Then iR = 100

            ' iR is capped at 100, so this bar moves from 0.05 to 0.43. For example, with 50
            ' accounts loaded iR is 51 on the next row, giving 0.05 + 0.38 × 0.51 ≈ 0.24.
            Call pfw_Proceso(frmProceso, 0.05 + (0.38 * (iR / 100)), "Cargando Cuentas")
            frmAP_Menu.ts2.Text = "Cargando Cuentas - Datos del Renglon " & lRenglon
            If gsTexto = "Progreso-Cancelar" Then
                GoTo MError
            End If

            ' Each row starts with seven Nothing elements; fields that are not read stay Nothing,
            ' and Join writes them as empty text.
            ReDim aCampos(6)

            aCampos(0) = oXL.Cells(lRenglon, aColumnas(0)).Value
            aCampos(1) = oXL.Cells(lRenglon, aColumnas(1)).Value

            If aColumnas(2) > 0 Then
                aCampos(2) = oXL.Cells(lRenglon, aColumnas(2)).Value
            End If
            aCampos(3) = oXL.Cells(lRenglon, aColumnas(3)).Value
            If (aColumnas(4) = -1) Then
                aCampos(4) = ""
            Else
                aCampos(4) = oXL.Cells(lRenglon, aColumnas(4)).Value
            End If

            sTexto = aCampos(3)

            ' When the nature cell is empty, the type cell supplies a code, uppercased for the
            ' letter table below.
            If sTexto = "" And aColumnas(5) > 0 Then
                If Not (oXL.Cells(lRenglon, aColumnas(5)).Value Is Nothing) Then
                    If oXL.Cells(lRenglon, aColumnas(5)).Value <> "" Then
                        sTexto = oXL.Cells(lRenglon, aColumnas(5)).Value
                        sTexto = sTexto.ToUpper
                    End If
                End If
            End If

            If sTexto <> "" Then
                ' A text naming Deudora or Acreedora is replaced by the uppercased first letter of
                ' the type cell, so the table below decides from that letter.
                If (InStr(sTexto, "DEUDORA", CompareMethod.Text) > 0 Or InStr(sTexto, "ACREEDORA", CompareMethod.Text) > 0) Then
                    sTexto = Mid(oXL.Cells(lRenglon, aColumnas(5)).Value, 1, 1).ToUpper
                End If
            End If

            ' A letter code sets both the nature (D or A) and the type; for example C gives nature
            ' D and type Pasivo. Any other text leaves the nature as read and the type unset.
            Select Case sTexto
                Case "A" : aCampos(3) = "D" : aCampos(5) = "Activo"
                Case "B" : aCampos(3) = "A" : aCampos(5) = "Activo"
                Case "C" : aCampos(3) = "D" : aCampos(5) = "Pasivo"
                Case "D" : aCampos(3) = "A" : aCampos(5) = "Pasivo"
                Case "E" : aCampos(3) = "D" : aCampos(5) = "Capital"
                Case "F" : aCampos(3) = "A" : aCampos(5) = "Capital"
                Case "G" : aCampos(3) = "D" : aCampos(5) = "Gastos"
                Case "I" : aCampos(3) = "A" : aCampos(5) = "Gastos"
                Case "H" : aCampos(3) = "D" : aCampos(5) = "Ingresos"
                Case "J" : aCampos(3) = "A" : aCampos(5) = "Ingresos"
                Case "K" : aCampos(3) = "D" : aCampos(5) = "Cuentas de Orden"
                Case "L" : aCampos(3) = "A" : aCampos(5) = "Cuentas de Orden"
                Case "T" : aCampos(3) = "D" : aCampos(5) = "Costos"
                Case "U" : aCampos(3) = "A" : aCampos(5) = "Costos"
            End Select


            ' When the type is still unset, the type cell is matched case-insensitively as an
            ' abbreviation or a full word; unmatched text leaves it empty.
            If (aColumnas(5) > 0 And aCampos(5) = "") Then
                sTexto = oXL.Cells(lRenglon, aColumnas(5)).Value
                If sTexto Is Nothing Then sTexto = ""
                Select Case sTexto.ToLower
                    Case "act", "activo" : aCampos(5) = "Activo"
                    Case "pas", "pasivo" : aCampos(5) = "Pasivo"
                    Case "cap", "capital" : aCampos(5) = "Capital"
                    Case "ing", "ingresos" : aCampos(5) = "Ingresos"
                    Case "cos", "costos" : aCampos(5) = "Costos"
                    Case "gas", "gastos" : aCampos(5) = "Gastos"
                    Case "ord", "cuentas de orden" : aCampos(5) = "Cuentas de Orden"
                End Select
            End If

            ' Para archivos con la penúltima version de los catálogos del SAT, por el cual se cambio el formato
            aCampos(6) = "0"
            ' The SAT code defaults to 0 and is replaced only by a numeric cell value, kept as its
            ' text.
            If aColumnas(6) > 0 Then
                If Not (oXL.Cells(lRenglon, aColumnas(6)).Value Is Nothing) Then
                    If (IsNumeric(oXL.Cells(lRenglon, aColumnas(6)).Value.ToString)) Then
                        aCampos(6) = oXL.Cells(lRenglon, aColumnas(6)).Value.ToString
                    End If
                End If
            End If

            If aCampos(0) = "" Then
                i2 += 1
            Else
                ' Accepted rows pass their number and the running sFormato to subComparaFormato,
                ' then are stored joined with ||, for example 1101||Caja||11||D||2||Activo||0.
                If CS_AllowChars(aCampos(0), sFormato_orig) Then
                    sFormato = subComparaFormato(aCampos(0), sFormato, False)
                    sTexto = Join(aCampos, "||")

                    ' The array grows when the next index reaches its upper bound: with 101 slots,
                    ' storing index 100 first extends it to index 110.
                    If lCuentas >= UBound(aCuentas) Then
                        ReDim Preserve aCuentas(lCuentas + 10)
                    End If
                    aCuentas(lCuentas) = sTexto

                    lCuentas += 1
                    i2 = 0
                    iF0 += 1

                    If lCuentas < 100 Then
                        iR = lCuentas
                    Else
                        iR = 100
                    End If
                Else
                    i2 = 0
                End If
            End If

            lRenglon += 1
            iR += 1

            ' Forces the end at row 65536 even without ten empty rows.
            If lRenglon >= 65536 Then i2 = 10
        Loop

        ' @@@@@@@@@@@@@@@@@@@
        Call pfw_Proceso(frmProceso, 0.4, "Cerrando Catálogo")
        frmAP_Menu.ts2.Text = "Cerrando Catálogo"

        ' Alerts are turned off so closing and quitting raise no prompts.
        oXL.DisplayAlerts = False
        ' Cierra y repliega
        oXL.Workbooks.Close()

        oXL.Quit()
        oXL.DisplayAlerts = True

        ' Cleared so the zero-accounts branch, which goes to MError, does not quit Excel a second
        ' time.
        bAbierto = False
        If lCuentas = 0 Then
            sMsgError = "No fue posible cargar cuentas del archivo : " & sArchivo
            GoTo MError
        Else
            ' Trims the spare slots so UBound(aCuentas) is the last account index, and sets
            ' gsTexto to Progreso||Descargar, unlike the Progreso||Cancelar of the error path.
            ReDim Preserve aCuentas(lCuentas - 1)
            gsTexto = "Progreso||Descargar"
            frmProceso.Close()
            Erase aCampos
            ' Return leaves before MError, so False is the only success result.
            Return False
        End If

        Exit Function

MError:
        ' A runtime error takes priority over cancellation; a cancellation without an error
        ' replaces the stage message entirely.
        If Err.Number <> 0 Then
            sMsgError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        ElseIf gsTexto = "Progreso-Cancelar" Then
            sMsgError = "Cancelación por el Usuario del proceso de importación"
        End If

        If sMsgError <> "" Then
            MsgBox(sMsgError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        End If

        ' Resume clears the error state before cleanup. Excel is quit only if aCampos was started and
        ' not already closed.
        If Err.Number <> 0 Then Resume SalFun
SalFun:
        If bAbierto Then
            ' Libera los objetos
            oXL.DisplayAlerts = False
            oXL.Quit()
            oXL.DisplayAlerts = True
        End If

        ' Proceso
        gsTexto = "Progreso||Cancelar"
        ' Every error or cancellation path ends here with the progress window closed and the
        ' initial True left as the result.
        frmProceso.Close()
    End Function

End Module

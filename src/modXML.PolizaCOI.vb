' Reads accounting-policy movement files in three text layouts (fixed-width columns,
' comma-delimited with quotes, and tagged lines) into aMovimientos, one string per movement made
' of 11 fields joined by "||". Each importer shows a frmUTC_Proceso window, advances it through
' pfw_Proceso and checks the shared gsTexto flag after updates so a cancel request stops the read.
' The output array is presized from the file length, doubled when full and trimmed to the exact
' count at the end. Each function returns False on success and True on cancel, error or no
' movements, leaving gsTexto as "Progreso||Descargar" or "Progreso||Cancelar" respectively.
Partial Module modXML

#Region "Importar Movimientos de Pólizas formato ASCII (*.TXT)"
    ''' <summary>
    ''' Fixed-width importer: columns 1-2 hold the policy type (Dr, Eg or Ig; other lines are
    ''' skipped) and column 17 the record kind. Kind 1 is a header whose concept is remembered, kind
    ''' 3 becomes one output record, and any other kind is ignored.
    ''' </summary>
    Public Function pfrIMP_COI_ASCII_Poliza(sArchivo As String, ByRef aMovimientos() As String, sFormato As String) As Boolean
        Dim lArchivo As Long
        On Error GoTo ErrorHandler
        Dim sError As String, sLinea As String, sTipoPoliza As String, lRecords As Long
        Dim dtFecha As Date, lFolio As Long, sConcepto As String = ""
        Dim lSumas As Long
        Dim sMov() As String

        ' Stays True unless the success path clears it, so every exit through ErrorHandler,
        ' including cancel and an empty result, reports failure.
        pfrIMP_COI_ASCII_Poliza = True

        ' Default message for a FileOpen failure; the handler appends the runtime error number and
        ' description to it.
        sError = "Error al abrir el archivo seleccionado."
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo


        ' gsTexto is shared state: reset here, polled for "Progreso-Cancelar" after progress
        ' updates, and set to a final status on every exit.
        gsTexto = "PROCESO"
        Dim fProceso As New frmUTC_Proceso

        fProceso.Show()
        fProceso.Text = frmAP_Menu.ts1.Text

        fProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(fProceso, 0, "Abriendo Archivo seleccionado")
        fProceso.Visible = True

        ' Lets a cancel raised during the first progress update stop the import before the file is
        ' opened.
        If gsTexto = "Progreso-Cancelar" Then GoTo ErrorHandler


        lArchivo = FreeFile()
        FileOpen(lArchivo, sArchivo, OpenMode.Input)


        fProceso.lbEstado.Text = "Cargando: " & sArchivo
        pfw_Proceso(fProceso, 0.035, "Verificando Pólizas")

        lSumas = 0
        ' Capacity guess assuming about 108 bytes per line; the Double quotient is rounded to
        ' Long, so a 5,400-byte file starts with 50 slots and small files get the floor of 10.
        lRecords = LOF(lArchivo) / 108
        If lRecords < 10 Then lRecords = 10
        ReDim aMovimientos(lRecords - 1)

        pfw_Proceso(fProceso, 0.05, "Cargando Movimientos de Pólizas")

        Do While Not EOF(lArchivo)
            frmAP_Menu.ts2.Text = "Cargando movimientos."

            sLinea = LineInput(lArchivo)
            sTipoPoliza = Mid(sLinea, 1, 2)
            If sTipoPoliza = "Dr" Or sTipoPoliza = "Eg" Or sTipoPoliza = "Ig" Then
                ' The fraction climbs from 0.05 toward 0.45 as records fill the current capacity;
                ' after a doubling the ratio roughly halves, so the bar can step back.
                pfw_Proceso(fProceso, 0.05 + 0.4 * ((lSumas + 1) / lRecords), "Cargando Movimientos de Pólizas")
                If gsTexto = "Progreso-Cancelar" Then GoTo ErrorHandler

                If Mid(sLinea, 17, 1) = "1" Then
                    ' Header fields: folio in columns 3-7, date in 8-16, concept in 18-77.
                    ' Movement lines read their own folio and date, so only sConcepto carries over
                    ' to them.
                    lFolio = Mid(sLinea, 3, 5)
                    sConcepto = Trim(Mid(sLinea, 18, 60))
                    dtFecha = CVFecha(Mid(sLinea, 8, 9))
                ElseIf Mid(sLinea, 17, 1) = "3" Then
                    ' Eleven fields, indexes 0-10; Nothing entries join as empty strings, keeping
                    ' field positions fixed for code that splits the record on "||".
                    ReDim sMov(10)

                    Select Case sTipoPoliza
                        Case "Dr"
                            sMov(0) = "DI"
                        Case "Eg"
                            sMov(0) = "EG"
                        Case "Ig"
                            sMov(0) = "IN"
                        Case Else
                    End Select

                    ' CLng raises an error on a non-numeric folio, which aborts the whole import
                    ' through ErrorHandler.
                    sMov(1) = CLng(Trim(Mid(sLinea, 3, 5)))
                    dtFecha = CVFecha(Mid(sLinea, 8, 9))
                    ' The date is stored as its OLE Automation day number rendered as text.
                    sMov(2) = dtFecha.ToOADate
                    ' Concept of the most recent kind-1 line; a movement before any header gets
                    ' the initial empty string.
                    sMov(3) = sConcepto
                    sMov(4) = Trim(Mid(sLinea, 18, 20))
                    sMov(5) = Nothing
                    ' Column 69 selects the side: "D" gives "1", "H" gives "2", and anything else
                    ' defaults to "1".
                    Select Case Mid(sLinea, 69, 1)
                        Case "D"
                            sMov(6) = "1"
                        Case "H"
                            sMov(6) = "2"
                        Case Else
                            sMov(6) = "1"
                    End Select
                    sMov(7) = CDbl(Mid(sLinea, 70, 19))
                    sMov(8) = Trim(Mid(sLinea, 39, 30))
                    sMov(9) = Nothing
                    ' Field 10 holds the record's zero-based position in aMovimientos.
                    sMov(10) = lSumas

                    sLinea = Join(sMov, "||")

                    ' Grow by doubling: starting from the floor of 10, the 11th movement (lSumas =
                    ' 10) raises capacity to 20 before it is stored.
                    If lSumas >= lRecords Then
                        lRecords = lSumas * 2
                        ReDim Preserve aMovimientos(lRecords - 1)
                    End If
                    aMovimientos(lSumas) = sLinea
                    lSumas += 1
                End If
            End If
        Loop

        pfw_Proceso(fProceso, 0.48, "Cerrando Pólizas")
        FileClose(lArchivo)
        lArchivo = 0

        ' Reaching ErrorHandler with Err.Number still 0 and no cancel flag shows this message
        ' unchanged and returns True.
        If lSumas = 0 Then
            sError = "No fue posible cargar movimientos del archivo : " & sArchivo
            GoTo ErrorHandler
        End If

        ' Trims unused slots so UBound(aMovimientos) + 1 equals the number of movements.
        If lSumas <> lRecords Then
            lRecords = lSumas
            ReDim Preserve aMovimientos(lRecords - 1)
        End If


        gsTexto = "Progreso||Descargar"
        fProceso.Close()
        Erase sMov
        Return False


ErrorHandler:
        ' Runtime errors append number and description to the current step message; with no error,
        ' a cancel flag replaces the message with the cancel text.
        If Err.Number Then
            sError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then
                sError = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If
        MsgBox(sError, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), frmAP_Menu.ts1.Text)


        ' lArchivo is reset to 0 after the normal close, so the file is closed here only if it is
        ' still open.
        If lArchivo > 0 Then FileClose(lArchivo)
        gsTexto = "Progreso||Cancelar"
        fProceso.Close()

    End Function

    ''' <summary>
    ''' Same flow and output as the fixed-width importer, for comma-separated lines whose first
    ''' field is quoted, which is why the type is read from characters 2-3. Fields used: 1 folio, 2
    ''' date, 3 record kind, 4 concept or account, 5 description, 6 D/H side, 7 amount; folio and
    ''' amount are stored as text without numeric conversion.
    ''' </summary>
    Public Function pfrIMP_COI_ASCII_Delim_Poliza(sArchivo As String, ByRef aMovimientos() As String, sFormato As String) As Boolean
        Dim lArchivo As Long
        On Error GoTo ErrorHandler
        Dim sError As String, sLinea As String, sTipoPoliza As String, lRecords As Long
        Dim dtFecha As Date, lFolio As Long, sConcepto As String = ""
        Dim lSumas As Long
        Dim sMov() As String

        pfrIMP_COI_ASCII_Delim_Poliza = True

        sError = "Error al abrir el archivo seleccionado."
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo


        gsTexto = "PROCESO"
        Dim fProceso As New frmUTC_Proceso

        fProceso.Show()
        fProceso.Text = frmAP_Menu.ts1.Text

        fProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(fProceso, 0, "Abriendo Archivo seleccionado")
        fProceso.Visible = True

        If gsTexto = "Progreso-Cancelar" Then GoTo ErrorHandler


        lArchivo = FreeFile()
        FileOpen(lArchivo, sArchivo, OpenMode.Input)


        fProceso.lbEstado.Text = "Cargando: " & sArchivo
        pfw_Proceso(fProceso, 0.035, "Verificando Pólizas")

        lSumas = 0
        lRecords = LOF(lArchivo) / 108
        If lRecords < 10 Then lRecords = 10
        ReDim aMovimientos(lRecords - 1)

        Dim lTemp As Long, aTemp() As String

        pfw_Proceso(fProceso, 0.05, "Cargando Movimientos de Pólizas")

        Do While Not EOF(lArchivo)
            frmAP_Menu.ts2.Text = "Cargando movimientos."

            sLinea = LineInput(lArchivo)
            sTipoPoliza = Mid(sLinea, 2, 2)
            If sTipoPoliza = "Dr" Or sTipoPoliza = "Eg" Or sTipoPoliza = "Ig" Then
                pfw_Proceso(fProceso, 0.05 + 0.4 * ((lSumas + 1) / lRecords), "Cargando Movimientos de Pólizas")
                If gsTexto = "Progreso-Cancelar" Then GoTo ErrorHandler

                ' Fields are split on every comma outside quotes, then one leading and one trailing
                ' quote are stripped from each.
                aTemp = pfDividirDelim(sLinea)
                For lTemp = 0 To UBound(aTemp)
                    If Len(aTemp(lTemp)) > 0 Then
                        If Mid(aTemp(lTemp), 1, 1) = """" Then aTemp(lTemp) = Trim(Mid(aTemp(lTemp), 2))
                        If Mid(aTemp(lTemp), Len(aTemp(lTemp)), 1) = """" Then aTemp(lTemp) = Trim(Mid(aTemp(lTemp), 1, Len(aTemp(lTemp)) - 1))
                    End If
                    ' The final Trim also applies to fields that had no surrounding quotes.
                    aTemp(lTemp) = Trim(aTemp(lTemp))
                Next

                ' A line with fewer than four fields raises an index error here, which ends the
                ' import through ErrorHandler.
                If aTemp(3) = "1" Then
                    lFolio = aTemp(1)
                    sConcepto = aTemp(4)
                    dtFecha = CVFecha(aTemp(2))
                ElseIf aTemp(3) = "3" Then
                    ReDim sMov(10)

                    Select Case sTipoPoliza
                        Case "Dr"
                            sMov(0) = "DI"
                        Case "Eg"
                            sMov(0) = "EG"
                        Case "Ig"
                            sMov(0) = "IN"
                        Case Else
                    End Select

                    sMov(1) = aTemp(1)
                    dtFecha = CVFecha(aTemp(2))
                    sMov(2) = dtFecha.ToOADate
                    sMov(3) = sConcepto
                    ' Drops the last character of field 4 after its quotes have been stripped.
                    sMov(4) = Mid(aTemp(4), 1, Len(aTemp(4)) - 1)
                    sMov(5) = Nothing
                    ' Field 6 is the side: "D" gives "1", "H" gives "2", anything else "1".
                    Select Case aTemp(6)
                        Case "D"
                            sMov(6) = "1"
                        Case "H"
                            sMov(6) = "2"
                        Case Else
                            sMov(6) = "1"
                    End Select
                    sMov(7) = aTemp(7)
                    sMov(8) = aTemp(5)
                    sMov(9) = Nothing
                    sMov(10) = lSumas

                    sLinea = Join(sMov, "||")

                    If lSumas >= lRecords Then
                        lRecords = lSumas * 2
                        ReDim Preserve aMovimientos(lRecords - 1)
                    End If
                    aMovimientos(lSumas) = sLinea
                    lSumas += 1
                End If
            End If
        Loop

        pfw_Proceso(fProceso, 0.48, "Cerrando Pólizas")
        FileClose(lArchivo)
        lArchivo = 0

        If lSumas = 0 Then
            sError = "No fue posible cargar movimientos del archivo : " & sArchivo
            GoTo ErrorHandler
        End If

        If lSumas <> lRecords Then
            lRecords = lSumas
            ReDim Preserve aMovimientos(lRecords - 1)
        End If


        gsTexto = "Progreso||Descargar"
        fProceso.Close()
        Erase sMov
        ' Success: False, then Exit Function so the cleanup below runs only on failure or cancel.
        pfrIMP_COI_ASCII_Delim_Poliza = False
        Exit Function


ErrorHandler:
        If Err.Number Then
            sError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then
                sError = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If
        MsgBox(sError, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), frmAP_Menu.ts1.Text)


        ' Resume clears the pending error and continues at EndFunction; a cancel or empty-result
        ' jump arrives with no error and falls through to the same cleanup.
        If Err.Number Then Resume EndFunction

EndFunction:
        If lArchivo > 0 Then FileClose(lArchivo)


        gsTexto = "Progreso||Cancelar"
        fProceso.Close()

    End Function

    ''' <summary>
    ''' Tagged-line importer keyed by the trimmed first three characters. A Dr, Eg or Ig line is a
    ''' header whose mapped type, folio, date and concept are held in locals; each following MV line
    ''' becomes one record using them; a DS line amends the record stored just before it. Other
    ''' lines are skipped.
    ''' </summary>
    Public Function pfrIMP_COI_5_Poliza(sArchivo As String, ByRef aMovimientos() As String, sFormato As String) As Boolean
        Dim lArchivo As Long
        Dim dtFecha As Date, lFolio As Long
        On Error GoTo ErrorHandler
        Dim sError As String, sLinea As String, sTipoPoliza As String, lRecords As Long
        Dim sTipo As String = ""
        Dim sConcepto As String = ""
        Dim lSumas As Long
        Dim sMov() As String

        pfrIMP_COI_5_Poliza = True

        sError = "Error al abrir el archivo seleccionado."
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo


        gsTexto = "PROCESO"
        Dim fProceso As New frmUTC_Proceso

        fProceso.Show()
        fProceso.Text = frmAP_Menu.ts1.Text

        fProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(fProceso, 0, "Abriendo Archivo seleccionado")
        fProceso.Visible = True

        If gsTexto = "Progreso-Cancelar" Then GoTo ErrorHandler


        lArchivo = FreeFile()
        FileOpen(lArchivo, sArchivo, OpenMode.Input)


        fProceso.lbEstado.Text = "Cargando: " & sArchivo
        pfw_Proceso(fProceso, 0.035, "Verificando Pólizas")

        lSumas = 0
        ' Capacity guess assumes about 255 bytes per line, with the same floor of 10.
        lRecords = LOF(lArchivo) / 255
        If lRecords < 10 Then lRecords = 10
        ReDim aMovimientos(lRecords - 1)

        pfw_Proceso(fProceso, 0.05, "Cargando Movimientos de Pólizas")

        Do While Not EOF(lArchivo)
            frmAP_Menu.ts2.Text = "Cargando movimientos."

            sLinea = LineInput(lArchivo)
            ' Progress and the cancel check run for every line here, not only for policy lines.
            pfw_Proceso(fProceso, 0.05 + 0.4 * ((lSumas + 1) / lRecords), "Cargando Movimientos de Pólizas")
            If gsTexto = "Progreso-Cancelar" Then GoTo ErrorHandler

            sTipoPoliza = Trim(Mid(sLinea, 1, 3))
            If sTipoPoliza = "Dr" Or sTipoPoliza = "Eg" Or sTipoPoliza = "Ig" Then
                Select Case sTipoPoliza
                    Case "Dr"
                        sTipo = "DI"
                    Case "Eg"
                        sTipo = "EG"
                    Case "Ig"
                        sTipo = "IN"
                    Case Else
                End Select

                lFolio = CLng(Trim(Mid(sLinea, 4, 6)))
                ' Reuses sTipoPoliza for the date text in columns 10-24; it is reassigned at the
                ' top of the next iteration.
                sTipoPoliza = Trim(Mid(sLinea, 10, 15))
                dtFecha = CVFecha(sTipoPoliza)
                sConcepto = Trim(Mid(sLinea, 25, 40))

            ElseIf sTipoPoliza = "MV" Then
                ReDim sMov(10)

                ' Fields 0-3 come from the last header; an MV line before any header gets an empty
                ' type, folio 0 and the default Date.
                sMov(0) = sTipo
                sMov(1) = lFolio
                sMov(2) = dtFecha.ToOADate
                sMov(3) = sConcepto
                sMov(4) = Trim(Mid(sLinea, 5, 28))
                ' Dashes are removed from the account text in columns 5-32, so "1101-001" becomes
                ' "1101001".
                sMov(4) = Replace(sMov(4), "-", "", 1, -1, vbTextCompare)
                sMov(5) = Trim(Mid(sLinea, 33, 40))
                ' Columns 73-75 select the side: "0" gives "1", "1" gives "2", anything else "1".
                Select Case Trim(Mid(sLinea, 73, 3))
                    Case "0"
                        sMov(6) = "1"
                    Case "1"
                        sMov(6) = "2"
                    Case Else
                        sMov(6) = "1"
                End Select
                ' Amount from columns 75-96, converted through CVDoble.
                sMov(7) = CVDoble(Trim(Mid(sLinea, 75, 22)))
                sMov(8) = Nothing
                sMov(9) = Nothing
                sMov(10) = lSumas

                sLinea = Join(sMov, "||")

                If lSumas >= lRecords Then
                    lRecords = lSumas * 2
                    ReDim Preserve aMovimientos(lRecords - 1)
                End If
                aMovimientos(lSumas) = sLinea
                lSumas += 1

            ElseIf sTipoPoliza = "DS" And lSumas > 0 Then
                ' Only the most recently stored movement is amended, and a DS line is ignored
                ' until an MV line has been stored. The record is split back into its 11 fields,
                ' and fields 9 and 10 both receive columns 5-54, replacing the index in field 10.
                sMov = Split(aMovimientos(lSumas - 1), "||", -1, CompareMethod.Text)

                sMov(9) = Trim(Mid(sLinea, 5, 50))

                sMov(10) = sMov(9)
                aMovimientos(lSumas - 1) = Join(sMov, "||")
            End If

        Loop

        pfw_Proceso(fProceso, 0.48, "Cerrando Pólizas")
        FileClose(lArchivo)
        lArchivo = 0

        If lSumas = 0 Then
            sError = "No fue posible cargar movimientos del archivo : " & sArchivo
            GoTo ErrorHandler
        End If

        If lSumas <> lRecords Then
            lRecords = lSumas
            ReDim Preserve aMovimientos(lRecords - 1)
        End If


        gsTexto = "Progreso||Descargar"
        fProceso.Close()
        Erase sMov
        pfrIMP_COI_5_Poliza = False
        Exit Function


ErrorHandler:
        If Err.Number Then
            sError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then
                sError = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If
        MsgBox(sError, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle), frmAP_Menu.ts1.Text)


        If Err.Number Then Resume EndFunction

EndFunction:
        If lArchivo > 0 Then FileClose(lArchivo)


        gsTexto = "Progreso||Cancelar"
        fProceso.Close()

    End Function

    ''' <summary>
    ''' Splits on commas outside double quotes, toggling the in-quote state at every quote
    ''' character; the quotes stay in the fields. The last segment is always added, so a,"b,c",d
    ''' gives a, "b,c" and d, and an empty line gives one empty field.
    ''' </summary>
    Private Function pfDividirDelim(sLinea As String) As String()
        Dim lista As New System.Collections.Generic.List(Of String)
        Dim iIni As Integer = 0, bComillas As Boolean = False
        For i As Integer = 0 To sLinea.Length - 1
            If sLinea(i) = """"c Then
                bComillas = Not bComillas
            ElseIf sLinea(i) = ","c AndAlso Not bComillas Then
                lista.Add(sLinea.Substring(iIni, i - iIni))
                iIni = i + 1
            End If
        Next
        lista.Add(sLinea.Substring(iIni))
        Return lista.ToArray()
    End Function

#End Region

End Module

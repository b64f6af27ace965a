' Reads accounting-policy files into string arrays of movements, and writes a sample delimited
' file. Each import function reads the file line by line and tracks the current policy header
' (type, number, date, concept). Each movement line is turned into an 11-field record joined with
' "||" and stored in the caller's ByRef array, which is trimmed to the movement count at the end.
' The import functions report progress through a frmUTC_Proceso form and check the shared gsTexto
' for "Progreso-Cancelar" between steps. They return False on success and True on any failure or
' cancellation.
Imports ZenroRel, Microsoft.VisualBasic.FileIO, Microsoft.VisualBasic.Strings, Microsoft.VisualBasic.Interaction, Microsoft.VisualBasic.DateAndTime, System.IO, System.Security.Cryptography.X509Certificates, System.Security.Cryptography, System.Text, System.Xml
Imports ACEcalCore

Partial Module modXML
#Region "modXML_Importar"
    Public Function pfrIMP_TXT_Poliza(sArchivo As String, ByRef aMovimientos() As String, sSeparador As String, sFormato As String) As Boolean 'Al 0
        '   Importar Polizas de ContaEmpresa
        On Error GoTo _Exit
        ' The result starts as True, meaning failure, and becomes False only after at least one
        ' movement has been stored.
        pfrIMP_TXT_Poliza = True
        Dim sError As String = "Error al abrir el archivo seleccionado."
        Dim fnArchivoTA As Long = 0
        Dim sLinea As String
        Dim sTipoPoliza As String = ""
        Dim iPoliza As Long
        Dim dPoliza As Date
        Dim sConcepto As String = ""

        Dim aTemp() As String
        Dim aCampos() As String
        Dim lMovs As Long
        Dim lLeidos As Long

        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        gsTexto = "PROCESO"
        Dim frmProceso As New frmUTC_Proceso
        frmProceso.Show()
        frmProceso.Text = frmAP_Menu.ts1.Text
        frmProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(frmProceso, 0.0, "Abriendo Archivo seleccionado")
        frmProceso.Visible = True
        If gsTexto = "Progreso-Cancelar" Then GoTo _Exit

        ' fnArchivoTA stays 0 until a handle is assigned, so the cleanup at Salir closes the file
        ' only if it was actually opened.
        fnArchivoTA = FreeFile()
        FileOpen(fnArchivoTA, sArchivo, OpenMode.Input)
        frmProceso.lbEstado.Text = "Cargando: " & sArchivo
        pfw_Proceso(frmProceso, 0.035, "Verificando Pólizas")

        lMovs = 0
        lLeidos = 0
        ' The array starts with slots 0..100 and grows by 20 whenever the next index reaches its
        ' upper bound.
        ReDim aMovimientos(100)
        pfw_Proceso(frmProceso, 0.05, "Cargando Movimientos de Pólizas")

        '   Definir el formato
        '       Polizas();Tipo;Poliza;Fecha-yyyymmdd;Concepto
        '       Movimiento();cuenta;cargo-abono(C o A);importe,DBID,Concepto
        Do While Not EOF(fnArchivoTA)
            frmAP_Menu.ts2.Text = "Cargando movimientos."
            sLinea = LineInput(fnArchivoTA)
            ' Line lengths exclude line terminators, so the ratio stays below 1. For example,
            ' halfway through the file the bar shows 0.05 + 0.4 * 0.5 = 0.25.
            lLeidos = lLeidos + sLinea.Length
            pfw_Proceso(frmProceso, 0.05 + (0.4 * (lLeidos / LOF(fnArchivoTA))), "Cargando Movimientos de Pólizas")

            If gsTexto = "Progreso-Cancelar" Then GoTo _Exit

            aTemp = Split(sLinea, sSeparador, -1, CompareMethod.Text)
            ' Drops a three-character prefix that can appear at the start of the first field of
            ' the file's first line, so the "P"/"M" test still matches.
            If Mid(aTemp(0), 1, 3) = "ï»¿" Then aTemp(0) = Mid(aTemp(0), 4)
            If aTemp(0) = "P" Then
                ' A header of any other type is ignored, and later movements keep the previous
                ' header's values.
                If aTemp(1) = "DI" Or aTemp(1) = "EG" Or aTemp(1) = "IN" Or aTemp(1) = "OR" Or aTemp(1) = "ES" Then
                    sTipoPoliza = aTemp(1)
                    iPoliza = CLng(aTemp(2))
                    dPoliza = CVFecha(aTemp(3))
                    sConcepto = aTemp(4)
                End If
            ElseIf aTemp(0) = "M" Then
                ' Record layout: 0 type, 1 number, 2 date as OLE Automation double, 3 policy
                ' concept, 4 account, 5 empty, 6 "1" charge / "2" credit, 7 amount, 8 and 9 the
                ' remaining input fields, 10 running index. A line
                ' "M;103002;A;7780.04;F-2174;Cheque" under header IN 25 gives fields 4..10 as
                ' 103002, empty, 2, 7780.04, F-2174, Cheque, 0.
                ReDim aCampos(10)
                aCampos(0) = sTipoPoliza
                aCampos(1) = iPoliza
                aCampos(2) = dPoliza.ToOADate
                aCampos(3) = sConcepto
                aCampos(4) = aTemp(1)
                aCampos(5) = Nothing
                Select Case aTemp(2)
                    Case "C" : aCampos(6) = "1"
                    Case "A" : aCampos(6) = "2"
                    ' Any side code other than "A", including an empty one, is treated as a
                    ' charge.
                    Case Else : aCampos(6) = "1"
                End Select
                aCampos(7) = aTemp(3)
                aCampos(8) = aTemp(4)
                aCampos(9) = aTemp(5)
                aCampos(10) = lMovs

                If lMovs >= UBound(aMovimientos) Then
                    ReDim Preserve aMovimientos(lMovs + 20)
                End If
                ' sLinea is reused here to hold the joined record.
                sLinea = Join(aCampos, "||")
                aMovimientos(lMovs) = sLinea
                lMovs += 1
            End If
        Loop
        pfw_Proceso(frmProceso, 0.48, "Cerrando Pólizas")

        FileClose(CInt(fnArchivoTA))
        fnArchivoTA = 0

        If lMovs = 0 Then
            sError = "No fue posible cargar movimientos del archivo : " & sArchivo
            GoTo _Exit
        End If
        ' Trims the unused growth slots so UBound equals the number of movements minus one.
        ReDim Preserve aMovimientos(lMovs - 1)
        ' Tells the caller, through the shared gsTexto, that the loaded movements are ready.
        gsTexto = "Progreso||Descargar"
        frmProceso.Close()
        aCampos = Nothing
        pfrIMP_TXT_Poliza = False
        Exit Function
' Reached by runtime errors, by user cancellation and by an empty file. With Err.Number at 0 and
' no cancellation, the message set just before the jump is shown.
_Exit:
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then
                sError = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If
        MsgBox(sError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        ' When an error is active, Resume clears it and reaches the cleanup, which closes the file
        ' if it is still open.
        If Err.Number <> 0 Then Resume Salir
' Runs after every failure. It releases the file, marks the process as cancelled in gsTexto and
' closes the progress form.
Salir:
        If fnArchivoTA > 0 Then FileClose(CInt(fnArchivoTA))
        gsTexto = "Progreso||Cancelar"
        frmProceso.Close()
    End Function
    ''' <summary>
    ''' Parses a fixed-width layout in which a header line is followed by movement lines and a
    ''' separate CONCEPTO line. Because the concept arrives after the movements, the CONCEPTO line
    ''' writes it back into the records already stored for the current policy.
    ''' </summary>
    Public Function pfrIMP_OPr_ContaFacil_Poliza(sArchivo As String, ByRef aMovimientos() As String) As Boolean 'Al 0
        '   Importar Polizas de OPr-ContaFacil desde Disco
        On Error GoTo _Exit
        pfrIMP_OPr_ContaFacil_Poliza = True
        Dim sError As String = "Error al abrir el archivo seleccionado."
        Dim fnArchivoTA As Long = 0
        Dim sLinea As String
        Dim sTipoPoliza As String
        Dim iPoliza As Long
        Dim dPoliza As Date
        Dim sConcepto As String

        Dim aTemp() As String
        Dim lLeidos As Long
        Dim j As Long
        Dim k As Integer
        Dim l As Long

        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        gsTexto = "PROCESO"
        Dim frmProceso As New frmUTC_Proceso
        frmProceso.Show()
        frmProceso.Text = frmAP_Menu.ts1.Text
        frmProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(frmProceso, 0.0, "Abriendo Archivo seleccionado")
        frmProceso.Visible = True
        If gsTexto = "Progreso-Cancelar" Then GoTo _Exit

        fnArchivoTA = FreeFile()
        FileOpen(fnArchivoTA, sArchivo, OpenMode.Input)
        frmProceso.lbEstado.Text = "Cargando: " & sArchivo
        pfw_Proceso(frmProceso, 0.035, "Verificando Pólizas")

        sLinea = LineInput(fnArchivoTA)
        ' The first line must be a policy header: columns 1-13 trimmed to "P". Otherwise the
        ' format is rejected before any movement is read.
        If Trim(Mid(sLinea, 1, 13)) <> "P" Then
            sError = "No se reconoce el formato del archivo : " & sArchivo
            GoTo _Exit
        End If
        '   Cargar póliza inicial
        frmAP_Menu.ts2.Text = "Cargando póliza inicial."
        ' The date is assembled from columns 26-27, 22-24 and 29-32, joined with dashes in that
        ' order, and handed to CVFecha.
        dPoliza = CVFecha(Mid(sLinea, 26, 2) & "-" & Mid(sLinea, 22, 3) & "-" & Mid(sLinea, 29, 4))
        Select Case Mid(sLinea, 14, 1)
            Case "I" : sTipoPoliza = "IN"
            Case "E" : sTipoPoliza = "EG"
            Case "D" : sTipoPoliza = "DI"
            Case Else : sTipoPoliza = "-"
        End Select
        ' The policy number is read from columns 16-17 only, so it can hold at most two digits.
        iPoliza = CLng(Mid(sLinea, 16, 2))

        sConcepto = Nothing

        ' j marks the index of the first record belonging to the current policy. k carries the
        ' charge/credit indicator written into field 6.
        j = l
        k = 0
        l = 0

        lLeidos = 0
        ReDim aMovimientos(100)
        pfw_Proceso(frmProceso, 0.05, "Cargando Movimientos de Pólizas")
        Do While Not EOF(fnArchivoTA)
            sLinea = LineInput(fnArchivoTA)
            ' Here lLeidos only measures progress, and l counts stored records.
            lLeidos = lLeidos + sLinea.Length
            pfw_Proceso(frmProceso, 0.05 + (0.4 * (lLeidos / LOF(fnArchivoTA))), "Cargando Movimientos de Pólizas")

            frmAP_Menu.ts2.Text = "Cargando movimientos."
            If gsTexto = "Progreso-Cancelar" Then GoTo _Exit

            If Trim(Mid(sLinea, 1, 13)) = "P" Then
                frmAP_Menu.ts2.Text = "Cargando póliza."
                dPoliza = CVFecha(Mid(sLinea, 26, 2) & "-" & Mid(sLinea, 22, 3) & "-" & Mid(sLinea, 29, 4))
                Select Case Mid(sLinea, 14, 1)
                    Case "I" : sTipoPoliza = "IN"
                    Case "E" : sTipoPoliza = "EG"
                    Case "D" : sTipoPoliza = "DI"
                    Case Else : sTipoPoliza = "-"
                End Select
                iPoliza = CLng(Mid(sLinea, 16, 2))
                sConcepto = Nothing
                ' A new header starts a new policy. Records from j onward belong to it, and its
                ' concept is unknown until its CONCEPTO line arrives.
                j = l
                k = 0
            Else
                If Mid(sLinea, 1, 8) = "CONCEPTO" Then
                    sConcepto = Mid(sLinea, 13)
                    ' Splits each record stored since the header, replaces field 3 with the
                    ' concept and rejoins it. With j = 4 and l = 7, records 4, 5 and 6 are
                    ' updated.
                    For k = j To l - 1
                        aTemp = Split(aMovimientos(k), "||", -1, CompareMethod.Text)
                        aTemp(3) = sConcepto
                        sLinea = Join(aTemp, "||")
                        aMovimientos(k) = sLinea
                    Next
                    k = 0
                Else
                    ReDim aTemp(10)
                    aTemp(0) = sTipoPoliza
                    aTemp(1) = iPoliza
                    aTemp(2) = dPoliza.ToOADate
                    aTemp(3) = sConcepto

                    ' Columns 1-12 hold the account. A line is treated as a movement only when
                    ' CS_SoloNumeros returns a nonzero value for it.
                    aTemp(4) = Trim(Mid(sLinea, 1, 12))
                    If CS_SoloNumeros(aTemp(4)) <> 0 Then
                        aTemp(5) = Trim(Mid(sLinea, 13, 47))
                        aTemp(6) = k
                        ' A blank amount in columns 77-102 becomes "0". Otherwise the text is
                        ' converted with CDbl, and a non-numeric value raises an error that goes
                        ' to _Exit.
                        If Trim(Mid(sLinea, 77, 26)) = Nothing Then
                            aTemp(7) = "0"
                        Else
                            aTemp(7) = CDbl(Mid(sLinea, 77, 26))
                        End If
                        aTemp(8) = Trim(Mid(sLinea, 60, 17))
                        aTemp(9) = Nothing
                        aTemp(10) = l

                        ' Only nonzero amounts are stored. A zero-amount line instead sets k from
                        ' columns 103 or 126, and k is copied into field 6 of later movements
                        ' until the next header or CONCEPTO line resets it to 0.
                        If CDbl(aTemp(7)) <> 0 Then
                            If l >= UBound(aMovimientos) Then
                                ReDim Preserve aMovimientos(l + 20)
                            End If
                            sLinea = Join(aTemp, "||")
                            aMovimientos(l) = sLinea
                            l += 1

                        Else
                            If CVDoble(Mid(sLinea, 103, 23)) <> 0 Then
                                k = 1
                            ElseIf CVDoble(Mid(sLinea, 126, 23)) <> 0 Then
                                k = 2
                            End If
                        End If
                    End If
                End If
            End If
        Loop
        pfw_Proceso(frmProceso, 0.48, "Cerrando Pólizas")
        FileClose(CInt(fnArchivoTA))
        fnArchivoTA = 0

        ' l counts stored records, so a file with headers but no nonzero movements is reported as
        ' a failure.
        If l = 0 Then
            sError = "No fue posible cargar movimientos del archivo : " & sArchivo
            GoTo _Exit
        End If
        ReDim Preserve aMovimientos(l - 1)
        gsTexto = "Progreso||Descargar"
        frmProceso.Close()
        aTemp = Nothing
        pfrIMP_OPr_ContaFacil_Poliza = False
        Exit Function
_Exit:
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then
                sError = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If
        MsgBox(sError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        If Err.Number <> 0 Then Resume Salir
Salir:
        If fnArchivoTA > 0 Then FileClose(CInt(fnArchivoTA))
        gsTexto = "Progreso||Cancelar"
        frmProceso.Close()
    End Function
    ''' <summary>
    ''' Writes a sample delimited file using sSeparador, with two policy headers each followed by
    ''' four movements, in the layout pfrIMP_TXT_Poliza reads. It then opens the file with
    ''' pfw_Archivo_Abrir and returns False on success.
    ''' </summary>
    Public Function pfrIMP_TXT_Poliza_Ej(sArchivo As String, sSeparador As String) As Boolean 'Al 0
        On Error GoTo _Exit
        pfrIMP_TXT_Poliza_Ej = True
        Dim sError As String = "Error al crear el archivo seleccionado."
        Dim fnArchivoTA As Long = 0
        Dim sLinea As String

        frmAP_Menu.ts2.Text = "Guardando el archivo : " & sArchivo
        ' No progress form is created here, so this check only reacts to a gsTexto value left over
        ' from an earlier process.
        If gsTexto = "Progreso-Cancelar" Then GoTo _Exit

        fnArchivoTA = FreeFile()
        ' OpenMode.Output creates the file, or overwrites it if it already exists.
        FileOpen(fnArchivoTA, sArchivo, OpenMode.Output)

        sLinea = "P" & sSeparador & "IN" & sSeparador & "25" & sSeparador & "25102006" & sSeparador & "Cobranza Facturas 2174 y 526"
        PrintLine(CInt(fnArchivoTA), sLinea)
        sLinea = "M" & sSeparador & "103002" & sSeparador & "A" & sSeparador & "7780.04" & sSeparador & "F-2174" & sSeparador & "Cheque Banorte # 547"
        PrintLine(CInt(fnArchivoTA), sLinea)
        sLinea = "M" & sSeparador & "102001" & sSeparador & "C" & sSeparador & "7780.04" & sSeparador & "F-2174" & sSeparador & "Cheque Banorte # 547"
        PrintLine(CInt(fnArchivoTA), sLinea)
        sLinea = "M" & sSeparador & "103002" & sSeparador & "A" & sSeparador & "924.15" & sSeparador & "F-526" & sSeparador & "Cheque HSBC # 132"
        PrintLine(CInt(fnArchivoTA), sLinea)
        sLinea = "M" & sSeparador & "102001" & sSeparador & "C" & sSeparador & "924.15" & sSeparador & "F-525" & sSeparador & "Cheque HSBC # 132"
        PrintLine(CInt(fnArchivoTA), sLinea)
        sLinea = "P" & sSeparador & "EG" & sSeparador & "33" & sSeparador & "18122006" & sSeparador & "Pago a provedores"
        PrintLine(CInt(fnArchivoTA), sLinea)
        sLinea = "M" & sSeparador & "201105" & sSeparador & "C" & sSeparador & "2478.21" & sSeparador & "CH-354" & sSeparador & "Fact. A-7841"
        PrintLine(CInt(fnArchivoTA), sLinea)
        sLinea = "M" & sSeparador & "102001" & sSeparador & "A" & sSeparador & "2478.21" & sSeparador & "CH-354" & sSeparador & "Fact. A-7841"
        PrintLine(CInt(fnArchivoTA), sLinea)
        sLinea = "M" & sSeparador & "201078" & sSeparador & "C" & sSeparador & "3740.05" & sSeparador & "CH-355" & sSeparador & "Fact. 7458705"
        PrintLine(CInt(fnArchivoTA), sLinea)
        sLinea = "M" & sSeparador & "102001" & sSeparador & "A" & sSeparador & "3740.05" & sSeparador & "CH-355" & sSeparador & "Fact. 7458705"
        PrintLine(CInt(fnArchivoTA), sLinea)

        FileClose(CInt(fnArchivoTA))
        fnArchivoTA = 0
        ' The file is closed before it is opened for viewing, so the written content is complete.
        pfw_Archivo_Abrir(sArchivo)
        pfrIMP_TXT_Poliza_Ej = False
        Exit Function
_Exit:
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then
                sError = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If
        MsgBox(sError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        If Err.Number <> 0 Then Resume Salir
' Closes the file if the failure happened after it was opened, and marks the process as cancelled
' in gsTexto.
Salir:
        If fnArchivoTA > 0 Then FileClose(CInt(fnArchivoTA))
        gsTexto = "Progreso||Cancelar"
    End Function
#End Region

End Module

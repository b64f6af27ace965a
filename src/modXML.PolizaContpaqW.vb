' Reads two fixed-width text exports of accounting entries (pólizas) and turns each movement line
' into a "||"-joined record in aMovimientos, carrying the header fields of the most recent P line.
' Each public importer shows a progress form, opens the file, checks the first line, and parses it
' through its private header helper. It then loops to end of file, re-parsing headers on P lines
' and appending movement lines, and checks the shared gsTexto flag for cancellation after progress
' updates. The helpers return header values through ByRef parameters and return True on a
' conversion error. The importers likewise return True on failure and False only when at least one
' movement loaded.
Partial Module modXML

#Region "Gastos"



#Region "CONTPAQ i"




    ' Funciones de importacion de XML, Contpaq i y Aspel
#Region "Contpaqi"

#Region "Cuentas"



#End Region


#Region "Polizas"
    Public Function pfrIMP_ContpaqW_Poliza(ByVal sArchivo As String, ByRef aMovimientos() As String, sFormato As String) As Boolean
        Dim lArchivoCnp As Long
        Dim sLinea, sLinea2, sError, sTipoPoliza, sConceptoPoliza, sCuenta, sCFDI As String
        Dim fPoliza As Date
        Dim lNumPoliza, lAno As Long
        Dim boContpaqi As Boolean
        Dim aTemp() As String
        Dim lContador, lCantMov As Long
        Dim boUUID, boConcepto_Detallado As Boolean
        Dim sCadena As String
        On Error GoTo Error_Libro_Diario
        ' The result is inverted. It is preset to True and only set to False on the success path,
        ' so callers must treat True as failure.
        pfrIMP_ContpaqW_Poliza = True

        sError = "Error al abrir el archivo seleccionado."

        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        gsTexto = "PROCESO"
        Dim frmProceso As New frmUTC_Proceso
        With frmProceso

            .Show()
            .Text = frmAP_Menu.ts1.Text
            .lbEstado.Text = "Abriendo: " & sArchivo
            pfw_Proceso(frmProceso, 0, "Abriendo Archivo seleccionado")
            frmProceso.Visible = True
            ' Jumping to the handler with Err.Number still 0 makes it show the cancellation text
            ' instead of the generic message.
            If gsTexto = "Progreso-Cancelar" Then GoTo Error_Libro_Diario

            lArchivoCnp = FreeFile()
            FileOpen(lArchivoCnp, sArchivo, OpenMode.Input)

            ' Cargue la informacion al formulario
            .lbEstado.Text = "Cargando: " & sArchivo
            pfw_Proceso(frmProceso, 0.035, "Verificando Pólizas")

            ' The first line must be a header. Trim(Mid(…,1,2)) accepts "P" followed by a blank.
            sLinea = LineInput(lArchivoCnp)
            If Trim(Mid(sLinea, 1, 2)) <> "P" Then
                sError = "No se reconoce el formato del archivo : " & sArchivo
                GoTo Error_Libro_Diario
            End If

            ' Header lengths 134, 140, 148 and 185 are accepted as they are, and lengths over 200
            ' get a year check. Any other length under 200 is treated as a header split across two
            ' lines. For example, a 120-char line plus a second line of "D" and 14 characters
            ' joins to 134 and passes.
            If sLinea.Length <> 134 And sLinea.Length <> 140 And sLinea.Length <> 148 And sLinea.Length <> 185 And sLinea.Length < 200 Then

                ' Evalua el tipo de poliza
                sLinea2 = LineInput(lArchivoCnp)
                ' A continuation line starting with D loses that marker before it is appended, so
                ' only its data counts toward the length.
                If Mid(sLinea2, 1, 1) = "D" Then
                    sLinea = sLinea & Mid(sLinea2, 2)
                Else
                    sLinea = sLinea & sLinea2
                End If
                If sLinea.Length <> 134 And sLinea.Length <> 140 And sLinea.Length <> 185 Then
                    ' Verificar que es un archivo aceptado de interface Contapq-Aspel 
                    sError = "No se reconoce el formato del archivo : " & sArchivo
                    GoTo Error_Libro_Diario
                End If
            ElseIf sLinea.Length > 200 Then


                ' In the wide layout, the first three characters must trim to "P" and columns 4–7
                ' must read as a year from 2005 through next year. For example, when today is in
                ' 2024, a header dated 2026 is rejected.
                If Trim(Mid(sLinea, 1, 3)) = "P" Then
                    sLinea2 = Mid(sLinea, 4, 4)
                    lAno = CS_SoloNumeros(sLinea2)
                    If lAno < 2005 Or lAno > Year(Today) + 1 Then
                        ' Verificar que es un archivo aceptado de interface Contapq-Aspel 
                        sError = "No se reconoce el formato del archivo : " & sArchivo
                        GoTo Error_Libro_Diario
                    End If
                Else
                    sError = "No se reconoce el formato del archivo : " & sArchivo
                    GoTo Error_Libro_Diario
                End If

            End If
            frmAP_Menu.ts2.Text = "Cargando póliza inicial."

            ' Cargar Información de poliza
            If subCargarDatosPolizaContpaqW(sLinea, fPoliza, sTipoPoliza, lNumPoliza, sConceptoPoliza, boContpaqi, sCFDI, sError) Then GoTo Error_Libro_Diario
            lContador = 0
            ' The array is preallocated assuming about 105 bytes per line, so a 10,500-byte file
            ' gets 100 slots, with a minimum of 10. It is grown later if this estimate is short.
            lCantMov = LOF(lArchivoCnp) / 105
            If lCantMov < 10 Then lCantMov = 10
            ReDim aMovimientos(lCantMov - 1)

            pfw_Proceso(frmProceso, 0.05, "Cargando Movimientos de Pólizas")
            Do While Not EOF(lArchivoCnp)

                frmAP_Menu.ts2.Text = "Cargando movimientos."
                sLinea = LineInput(lArchivoCnp)

                ' Cargar informacion si es una nueva poliza
                If Trim(Mid(sLinea, 1, 2)) = "P" Then


                    ' Cargar Información de poliza
                    frmAP_Menu.ts2.Text = "Cargando póliza."
                    If subCargarDatosPolizaContpaqW(sLinea, fPoliza, sTipoPoliza, lNumPoliza, sConceptoPoliza, boContpaqi, sCFDI, sError) Then GoTo Error_Libro_Diario

                ElseIf Trim(Mid(sLinea, 1, 2)) = "M" Or Trim(Mid(sLinea, 1, 2)) = "M1" Then

                    ' Progress runs from 5% toward 43%. With lCantMov 100 and lContador 9 it
                    ' reports 0.05 + 0.38 × 0.1 = 0.088.
                    pfw_Proceso(frmProceso, 0.05 + (0.38 * ((lContador + 1) / (lCantMov))), "Cargando Movimientos de Pólizas")
                    If gsTexto = "Progreso-Cancelar" Then GoTo Error_Libro_Diario
                    ReDim aTemp(11)
                    boUUID = False
                    boConcepto_Detallado = False
                    ' Both M and M1 set boUUID, which shifts the later columns right by 11. M1
                    ' also shifts the type, amount and concept further, widens the concept, and
                    ' adds a UUID at column 217.
                    sCadena = Trim(Mid(sLinea, 1, 3))
                    If sCadena = "M" Or sCadena = "M1" Then boUUID = True
                    If sCadena = "M1" Then boConcepto_Detallado = True

                    aTemp(0) = sTipoPoliza
                    aTemp(1) = lNumPoliza
                    aTemp(2) = fPoliza.ToOADate()
                    aTemp(3) = sConceptoPoliza

                    ' For M the columns are account Mid(4,30), reference Mid(35,10), type digit at
                    ' 46, amount Mid(48,20) and concept Mid(86,30). For M1 the type is at 56, the
                    ' amount at Mid(58,20) and the concept at Mid(111,100).
                    sCuenta = Mid(sLinea, 3 + If(boUUID, 1, 0), 20 + If(boUUID, 10, 0))
                    aTemp(4) = sCuenta.Trim
                    aTemp(5) = ""

                    sCadena = Mid(sLinea, 35 + If(boUUID, 11, 0) + If(boConcepto_Detallado, 10, 0), 1)
                    ' The single digit is converted to Long and raised by 1 when boUUID is set, so
                    ' a "1" in the file is stored as 2. A non-digit raises an error that ends the
                    ' whole import through the handler.
                    aTemp(6) = CLng(sCadena) + If(boUUID, 1, 0)

                    sCadena = Mid(sLinea, 37 + If(boUUID, 11, 0) + If(boConcepto_Detallado, 10, 0), 16 + If(boUUID, 4, 0))
                    ' A blank or non-numeric amount raises a conversion error, which abandons the
                    ' import rather than skipping the line.
                    aTemp(7) = CDbl(sCadena.Trim)

                    sCadena = Mid(sLinea, 24 + If(boUUID, 11, 0), 10)
                    aTemp(8) = sCadena.Trim
                    sCadena = Mid(sLinea, 75 + If(boUUID, 11, 0) + If(boConcepto_Detallado, 25, 0), 30 + If(boConcepto_Detallado, 70, 0))
                    aTemp(9) = sCadena.Trim
                    ' Field 10 stores the zero-based position among all movements, so records keep
                    ' their file order.
                    aTemp(10) = lContador
                    aTemp(11) = ""
                    If boConcepto_Detallado Then
                        sCadena = Mid(sLinea, 217, 36)
                        aTemp(11) = sCadena.Trim
                        ' When the reference column is blank, the movement's UUID takes its place.
                        If aTemp(8) = "" Then aTemp(8) = aTemp(11)
                    End If

                    ' The record fields are: 0 entry type, 1 entry number, 2 date as OLE
                    ' Automation double, 3 entry concept, 4 account, 5 empty, 6 type digit, 7
                    ' amount, 8 reference, 9 movement concept, 10 sequence and 11 UUID.
                    sLinea = Join(aTemp, "||")

                    ' When the size estimate is exceeded, the array grows ten slots at a time and
                    ' keeps its contents.
                    If lContador >= lCantMov Then
                        lCantMov = lCantMov + 10
                        ReDim Preserve aMovimientos(lCantMov - 1)
                    End If

                    aMovimientos(lContador) = sLinea
                    lContador = lContador + 1
                End If

            Loop

            pfw_Proceso(frmProceso, 0.4, "Cerrando Pólizas")

            FileClose(lArchivoCnp)

            ' Zeroing the handle tells the cleanup code that the file is already closed.
            lArchivoCnp = 0

            ' With no movements, only the message is set. Execution then leaves the With block
            ' into the handler, which shows the message and returns True.
            If lContador = 0 Then
                sError = "No fue posible cargar movimientos del archivo : " & sArchivo
            Else
                ' The array is trimmed so that its upper bound equals the movement count minus
                ' one.
                If lContador <> lCantMov Then
                    lCantMov = lContador
                    ReDim Preserve aMovimientos(lCantMov - 1)
                End If

                gsTexto = "Progreso||Descargar"
                frmProceso.Close()
                aTemp = Nothing
                pfrIMP_ContpaqW_Poliza = False
                Exit Function
            End If

        End With

Error_Libro_Diario:
        ' Validation failures and cancellation arrive with Err.Number 0, so the prepared sError is
        ' shown. Cancellation replaces that text.
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then sError = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(sError, vbCritical + vbOKOnly, frmAP_Menu.ts1.Text)
        ' Resume clears the error state before execution moves on to the cleanup code.
        If Err.Number <> 0 Then Resume Cierre_Archivo
Cierre_Archivo:

        ' Cierre de archivo si es necesario
        If lArchivoCnp > 0 Then FileClose(lArchivoCnp)
        ' This value tells the caller that the import did not complete.
        gsTexto = "Progreso||Cancelar"
        frmProceso.Close()

    End Function
    ''' <summary>
    ''' Parses a header line into the ByRef outputs. It returns False by default, or True after a
    ''' conversion error, with the error number and description appended to sError.
    ''' </summary>
    Private Function subCargarDatosPolizaContpaqW(ByRef sLinea As String, ByRef fPoliza As Date, ByRef sTipoPoliza As String, ByRef lNumPoliza As Long, ByRef sConceptoPoliza As String, ByRef boContpaqi As Boolean, ByRef sPol_CFDI As String, ByRef sError As String) As Boolean
        ' Intenta resolver las variables para determinar tipo de formato
        Dim sCadena As String
        On Error GoTo Error_Info_Poliza

        boContpaqi = False
        sCadena = Trim(Mid(sLinea, 1, 3))
        ' boContpaqi is set only when the third character is blank. It moves the date one column
        ' right, the type four columns right and the number five columns right.
        If sCadena = "P" Then boContpaqi = True

        ' Fecha de la poliza
        sCadena = Mid(sLinea, 3 + If(boContpaqi, 1, 0), 8)
        ' The date is read as yyyymmdd, so "20240315" becomes 15 March 2024. Non-numeric parts
        ' raise an error into the handler.
        fPoliza = DateSerial(Mid(sCadena, 1, 4), Mid(sCadena, 5, 2), Mid(sCadena, 7, 2))

        'Tipo de poliza
        sCadena = Mid(sLinea, 12 + If(boContpaqi, 4, 0), 1)
        ' Digits 1 to 5 map to IN, EG, DI, OR and ES. Any other character yields "-".
        Select Case sCadena
            Case 1 : sTipoPoliza = "IN"
            Case 2 : sTipoPoliza = "EG"
            Case 3 : sTipoPoliza = "DI"
            Case 4 : sTipoPoliza = "OR"
            Case 5 : sTipoPoliza = "ES"
            Case Else : sTipoPoliza = "-"
        End Select

        ' Numero de Poliza
        sCadena = Mid(sLinea, 14 + IIf(boContpaqi, 5, 0), 8)
        ' The eight characters are converted implicitly to Long, so non-numeric text raises an
        ' error into the handler.
        lNumPoliza = sCadena

        ' Concepto de poliza
        If boContpaqi = True Then
            sConceptoPoliza = Trim(Mid(sLinea, 41, 100))
        Else
            If sLinea.Length <> 140 Then
                sConceptoPoliza = Trim(Mid(sLinea, 29, 100))
            Else
                sConceptoPoliza = Trim(Mid(sLinea, 35, 100))
            End If
        End If
        ' CFDI del comprobante
        sPol_CFDI = Trim(Mid(sLinea, 149, 36))
        ' The CFDI is kept only when exactly 36 characters remain after trimming. Short or missing
        ' values become empty.
        If sPol_CFDI.Length <> 36 Then sPol_CFDI = ""
        Exit Function
Error_Info_Poliza:
        sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        ' Resume clears the error and exits through the label, returning True.
        Resume Salir_Info_Poliza
Salir_Info_Poliza:
        Return True
    End Function


    ''' <summary>
    ''' Uses the same inverted result as pfrIMP_ContpaqW_Poliza, for a shorter layout with no UUID
    ''' where a movement's concept comes from a following D line.
    ''' </summary>
    Public Function pfrIMP_ContpaqDOS_Poliza(ByVal sArchivo As String, ByRef aMovimientos() As String, sFormato As String) As Boolean
        Dim lArchivoCnp As Long
        Dim sLinea, sError, sTipoPoliza, sConceptoPoliza As String
        Dim fPoliza As Date
        Dim lNumPoliza As Long
        Dim aTemp(10) As String
        Dim lContador, lCantMov As Long
        On Error GoTo Error_Libro_Diario
        pfrIMP_ContpaqDOS_Poliza = True

        sError = "Error al abrir el archivo seleccionado."

        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        gsTexto = "PROCESO"
        Dim frmProceso As New frmUTC_Proceso
        With frmProceso


            .Show()
            .Text = frmAP_Menu.ts1.Text
            .lbEstado.Text = "Abriendo: " & sArchivo
            pfw_Proceso(frmProceso, 0, "Abriendo Archivo seleccionado")
            frmProceso.Visible = True
            If gsTexto = "Progreso-Cancelar" Then GoTo Error_Libro_Diario

            lArchivoCnp = FreeFile()
            FileOpen(lArchivoCnp, sArchivo, OpenMode.Input)

            ' Cargue la informacion al formulario
            .lbEstado.Text = "Cargando: " & sArchivo
            pfw_Proceso(frmProceso, 0.035, "Verificando Pólizas")

            sLinea = LineInput(lArchivoCnp)
            ' The header must start with P and be 27 to 64 characters long.
            If sLinea.Length > 64 Or Mid(sLinea, 1, 1) <> "P" Or sLinea.Length < 27 Then
                ' Verificar que es un archivo aceptado de interface Contapq-Aspel 
                sError = "No se reconoce el formato del archivo : " & sArchivo
                GoTo Error_Libro_Diario
            End If
            frmAP_Menu.ts2.Text = "Cargando póliza inicial."

            ' Cargar Información de poliza
            If subCargarDatosPolizaContpaqDos(sLinea, fPoliza, sTipoPoliza, lNumPoliza, sConceptoPoliza, sError) Then GoTo Error_Libro_Diario
            lContador = 0
            ' The preallocation assumes about 49 bytes per line, with a minimum of 10 slots.
            lCantMov = LOF(lArchivoCnp) / 49

            If lCantMov < 10 Then lCantMov = 10
            ReDim aMovimientos(lCantMov - 1)

            pfw_Proceso(frmProceso, 0.05, "Cargando Movimientos de Pólizas")
            Do While Not EOF(lArchivoCnp)

                frmAP_Menu.ts2.Text = "Cargando movimientos."
                sLinea = LineInput(lArchivoCnp)

                ' Cargar informacion si es una nueva poliza
                If Trim(Mid(sLinea, 1, 2)) = "P" Then

                    ' Cargar Información de poliza
                    frmAP_Menu.ts2.Text = "Cargando póliza."
                    If subCargarDatosPolizaContpaqDos(sLinea, fPoliza, sTipoPoliza, lNumPoliza, sConceptoPoliza, sError) Then GoTo Error_Libro_Diario

                ElseIf Trim(Mid(sLinea, 1, 2)) = "M" Then

                    pfw_Proceso(frmProceso, 0.05 + (0.4 * ((lContador + 1) / (lCantMov))), "Cargando Movimientos de Pólizas")
                    If gsTexto = "Progreso-Cancelar" Then GoTo Error_Libro_Diario

                    ' Builds an 11-field record with no UUID slot. Field 9 stays empty unless a D
                    ' line follows.
                    ReDim aTemp(10)
                    aTemp(0) = sTipoPoliza
                    aTemp(1) = lNumPoliza
                    aTemp(2) = fPoliza.ToOADate()
                    aTemp(3) = sConceptoPoliza
                    aTemp(4) = Trim(Mid(sLinea, 3, 14))
                    aTemp(5) = Nothing
                    ' The fixed columns are account Mid(3,14), reference Mid(18,8), type digit at
                    ' 27 and amount Mid(29,16). Conversion errors end the import.
                    aTemp(6) = CLng(Mid(sLinea, 27, 1))
                    aTemp(7) = CDbl(Mid(sLinea, 29, 16))
                    aTemp(8) = Trim(Mid(sLinea, 18, 8))
                    aTemp(9) = Nothing
                    aTemp(10) = lContador
                    sLinea = Join(aTemp, "||")

                    If lContador >= lCantMov Then
                        lCantMov = lCantMov + 10
                        ReDim Preserve aMovimientos(lCantMov - 1)
                    End If

                    aMovimientos(lContador) = sLinea
                    lContador = lContador + 1

                ElseIf Mid(sLinea, 1, 1) = "D" And lContador > 0 Then

                    aTemp(9) = Trim(Mid(sLinea, 3, 29))
                    sLinea = Join(aTemp, "||")
                    aMovimientos(lContador - 1) = sLinea

                End If

            Loop

            ' Movement progress runs from 5% toward 45%, then jumps to 48% here.
            pfw_Proceso(frmProceso, 0.48, "Cerrando Pólizas")

            FileClose(lArchivoCnp)

            lArchivoCnp = 0

            If lContador = 0 Then
                sError = "No fue posible cargar movimientos del archivo : " & sArchivo
            Else
                If lContador <> lCantMov Then
                    lCantMov = lContador
                    ReDim Preserve aMovimientos(lCantMov - 1)
                End If

                gsTexto = "Progreso||Descargar"
                frmProceso.Close()
                aTemp = Nothing
                pfrIMP_ContpaqDOS_Poliza = False
                Exit Function
            End If

        End With

Error_Libro_Diario:
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then sError = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(sError, vbCritical + vbOKOnly, frmAP_Menu.ts1.Text)

        ' Cierre de archivo si es necesario
        If lArchivoCnp > 0 Then FileClose(lArchivoCnp)
        gsTexto = "Progreso||Cancelar"
        frmProceso.Close()

    End Function
    ''' <summary>
    ''' Parses a short-layout header into the ByRef outputs. It returns True after a conversion
    ''' error, with the details appended to sError.
    ''' </summary>
    Private Function subCargarDatosPolizaContpaqDos(ByRef sLinea As String, ByRef fPoliza As Date, ByRef sTipoPoliza As String, ByRef lNumPoliza As Long, ByRef sConceptoPoliza As String, ByRef sError As String) As Boolean
        ' Verifica si es una linea exportada
        Dim lContador As Long
        ' A blank at column 9 means a two-digit year. Otherwise the year has four digits, and the
        ' type (column 10), number (column 12) and concept (column 27, 30 chars) all shift right
        ' by 2. For example, in "P 15032024" the day is 15, the month 03 and the year 2024.
        On Error GoTo Error_Info_Poliza


        ' Intenta resolver las variables para determinar tipo de formato
        If Mid(sLinea, 9, 1) = " " Then lContador = 0 Else lContador = 2

        'Se obtiene la fecha de la poliza
        fPoliza = DateSerial(Mid(sLinea, 7, 2 + lContador), Mid(sLinea, 5, 2), Mid(sLinea, 3, 2))

        'Tipo de poliza
        Select Case Mid(sLinea, 10 + lContador, 1)
            ' Digits 1 to 5 map to the same entry codes as the wide layout, and anything else
            ' becomes "-".
            Case 1 : sTipoPoliza = "IN"
            Case 2 : sTipoPoliza = "EG"
            Case 3 : sTipoPoliza = "DI"
            Case 4 : sTipoPoliza = "OR"
            Case 5 : sTipoPoliza = "ES"
            Case Else : sTipoPoliza = "-"
        End Select

        ' Numero de Poliza
        lNumPoliza = Mid(sLinea, 12 + lContador, 8)

        ' Concepto de poliza
        sConceptoPoliza = Trim(Mid(sLinea, 27 + lContador, 30))
        Exit Function
Error_Info_Poliza:
        ' The error details are appended to the caller's message, and Resume clears the error
        ' before returning True.
        sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        Resume Salir_Info_Poliza
Salir_Info_Poliza:
        Return True
    End Function

#End Region

#End Region

#End Region

#End Region
    End Module

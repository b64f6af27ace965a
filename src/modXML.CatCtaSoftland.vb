' Reads account catalogs exported as plain text. Each accepted line becomes a seven-field record
' joined with "||", and aCuentas is returned trimmed to the exact count. Two layouts are handled:
' a fixed-width one, where section header lines set a running debit/credit flag for the accounts
' that follow, and a simpler one with the code in columns 1-12 and the description after it. Each
' kept code is passed to subComparaFormato together with the current sFormato, which starts as an
' empty string. Both functions show a frmUTC_Proceso window, signal the outcome through gsTexto,
' and return False on success and True on failure or cancellation.
Option Strict Off
Option Explicit On

Imports ACEcalCore.ACEcal

Imports System.Data.OleDb

Partial Module modXML

    ''' <summary>
    ''' Parses the fixed-width layout. Codes shorter than five characters become level "1" with a
    ''' description of up to 104 characters, and longer numeric codes become level "2" with up to
    ''' 70. Field 3 is "A" when bDepreciacion is set and "D" otherwise. Field 5 is a type chosen by
    ''' the code's first digit.
    ''' </summary>
    Public Function pfrIMP_Softland_TXT_CatCta(ByVal sArchivo As String,
                                               ByRef aCuentas() As String,
                                               ByRef sFormato As String) As Boolean
        On Error GoTo ErrProc

        Dim hFileCta As Long
        Dim sLinea As String
        Dim aCampos() As String
        Dim lCuentas As Long
        Dim lLenDatos As Long
        Dim lPosicion As Long
        Dim sMensaje As String
        Dim lPos As Long
        Dim objProceso As frmUTC_Proceso
        Dim bResultado As Boolean

        sMensaje = "Error al abrir el archivo seleccionado."
        ' The result starts as True, meaning failure, and is set to False only on the success
        ' path, so every exit through ErrProc reports failure.
        pfrIMP_Softland_TXT_CatCta = True

        sFormato = ""
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo

        gsTexto = "PROCESO"
        objProceso = New frmUTC_Proceso()
        objProceso.Show()
        objProceso.Text = frmAP_Menu.ts1.Text
        objProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(objProceso, 0, "Abriendo Archivo seleccionado")
        objProceso.Visible = True

        ' Cancellation is checked only here, before the file is opened. Err.Number is still zero
        ' at this point, so ErrProc shows the cancellation text.
        If gsTexto = "Progreso-Cancelar" Then GoTo ErrProc

        hFileCta = FreeFile()
        FileOpen(hFileCta, sArchivo, OpenMode.Input)
        objProceso.lbEstado.Text = "Cargando: " & sArchivo

        pfw_Proceso(objProceso, 0.035, "Verificando Catálogo")

        lCuentas = 0
        lPosicion = 0
        '- Definición del registro dentro del catalogo
        Dim bDepreciacion As Boolean
        Dim sCuenta As String
        Dim sValor As String
        Dim sCuenta2 As String
        Dim sTipoCual As String
        Dim lLenMax As Integer

        lLenMax = 0
        ReDim aCuentas(100)
        sTipoCual = ""
        pfw_Proceso(objProceso, 0.05, "Cargando Movimientos de Pólizas")
        Do While Not EOF(hFileCta)
            frmAP_Menu.ts2.Text = "Cargando cuentas."
            sLinea = LineInput(hFileCta)
            lPosicion = lPosicion + sLinea.Length

            ' lPosicion counts characters without line terminators, so the bar moves from 0.05
            ' toward 0.43. For example, 500 characters read from a 1000-byte file gives 0.05 +
            ' 0.38 * 0.5 = 0.24.
            pfw_Proceso(objProceso, 0.05 + 0.38 * (lPosicion / LOF(hFileCta)), "Cargando Cuentas")

            ' The code is the first token of the first 33 columns after trimming. For example,
            ' "1101 Caja" is cut at its first space to "1101".
            sCuenta = Mid(sLinea, 1, 33)
            sCuenta = CS_Trim(sCuenta)
            lPos = InStr(sCuenta, " ", CompareMethod.Text)
            If lPos > 1 Then
                sCuenta = Mid(sCuenta, 1, lPos - 1)
            End If

            ' A token that does not start with a digit (ASCII 48-57) is discarded, so the line
            ' falls to the header branch. Otherwise lPos becomes the column just after the code's
            ' first occurrence; "1101" found at column 1 gives 5, where the description is read
            ' from.
            If sCuenta <> "" AndAlso (Asc(Mid(sCuenta, 1, 1)) < 48 Or Asc(Mid(sCuenta, 1, 1)) > 57) Then
                'No se trata de una cuenta válida
                sCuenta = ""
            Else
                If sCuenta <> "" Then
                    lPos = InStr(sLinea, sCuenta, CompareMethod.Text)
                    lPos = lPos + sCuenta.Length
                End If
            End If


            If (sCuenta <> "" AndAlso IsNumeric(sCuenta) = True) And Len(sCuenta) < 5 Then
                ReDim aCampos(6)
                aCampos(0) = sCuenta

                sValor = Mid(sLinea, lPos, 104)
                sValor = CS_Trim(sValor)
                ' Inside the ACTIVO section, a top-level account whose unaccented description
                ' contains depreciacion or amortizacion turns bDepreciacion on, and any other
                ' top-level Activo account turns it off. The value then carries over to the
                ' following sub-accounts.
                If sTipoCual = "Activo" Then
                    sCuenta2 = CS_QuitarAcentos(sValor).ToLower
                    bDepreciacion = InStr(sCuenta2, "depreciacion", CompareMethod.Text) > 0 Or
                              InStr(sCuenta2, "amortizacion", CompareMethod.Text) > 0
                End If

                aCampos(1) = sValor

                sValor = Mid(sLinea, 121, 10)
                aCampos(2) = ""
                aCampos(3) = IIf(bDepreciacion, "A", "D")

                aCampos(4) = "1"
                Select Case Mid(aCampos(0), 1, 1)
                    Case "1" : aCampos(5) = "Activo"
                    Case "2" : aCampos(5) = "Pasivo"
                    Case "3" : aCampos(5) = "Capital"
                    Case "4" : aCampos(5) = "Ingresos"
                    Case "5" : aCampos(5) = "Costos"
                    Case "6" : aCampos(5) = "Gastos"
                    Case "7" : aCampos(5) = "Cuentas de Orden"
                    Case "8" : aCampos(5) = "Cuentas de Orden"
                    Case "9" : aCampos(5) = "Cuentas de Orden"
                End Select
                aCampos(6) = "0"

                sFormato = subComparaFormato(aCampos(0), sFormato, False)


                sLinea = Join(aCampos, "||")
                ' The array starts with indexes 0 to 100 and grows by ten when lCuentas reaches
                ' the upper bound; at 100 it becomes 0 to 110.
                If lCuentas >= UBound(aCuentas) Then
                    ReDim Preserve aCuentas(lCuentas + 10)
                End If
                aCuentas(lCuentas) = sLinea
                lCuentas = lCuentas + 1

            ElseIf sCuenta <> "" AndAlso IsNumeric(sCuenta) = True Then
                ReDim aCampos(6)
                aCampos(0) = sCuenta

                sValor = Mid(sLinea, lPos, 70)
                aCampos(1) = CS_Trim(sValor)
                aCampos(2) = ""
                aCampos(3) = IIf(bDepreciacion, "A", "D")
                aCampos(4) = "2"
                Select Case Mid(aCampos(0), 1, 1)
                    Case "1" : aCampos(5) = "Activo"
                    Case "2" : aCampos(5) = "Pasivo"
                    Case "3" : aCampos(5) = "Capital"
                    Case "4" : aCampos(5) = "Ingresos"
                    Case "5" : aCampos(5) = "Costos"
                    Case "6" : aCampos(5) = "Gastos"
                    Case "7" : aCampos(5) = "Cuentas de Orden"
                    Case "8" : aCampos(5) = "Cuentas de Orden"
                    Case "9" : aCampos(5) = "Cuentas de Orden"
                End Select
                aCampos(6) = "0"

                If aCampos(0).Length > lLenMax Then lLenMax = aCampos(0).Length

                If aCampos(0).Length > 0 Then

                    sFormato = subComparaFormato(aCampos(0), sFormato, False)

                    sLinea = Join(aCampos, "||")
                    If lCuentas >= UBound(aCuentas) Then
                        ReDim Preserve aCuentas(lCuentas + 10)
                    End If
                    aCuentas(lCuentas) = sLinea
                    lCuentas = lCuentas + 1
                End If
            Else
                ' Non-account lines of at least six characters are compared with the section
                ' headers. For example, PASIVO makes the following accounts "A" and ACTIVO makes
                ' them "D". Text that matches no header leaves sTipoCual and the flag unchanged.
                If Mid(sLinea, 6, 1) <> "" Then
                    sCuenta = CS_Trim(Mid(sLinea, 1, 50))
                    Select Case sCuenta
                        Case "ACTIVO" : sTipoCual = "Activo" : bDepreciacion = False
                        Case "PASIVO" : sTipoCual = "Pasivo" : bDepreciacion = True
                        Case "DEBE" : sTipoCual = "Debe" : bDepreciacion = False
                        Case "HABER" : sTipoCual = "Haber" : bDepreciacion = True
                        Case "CUENTAS DE ORDEN (DEBE)" : sTipoCual = "Cuentas de Orden" : bDepreciacion = False
                        Case "CUENTAS DE ORDEN (HABER)" : sTipoCual = "Cuentas de Orden" : bDepreciacion = True
                    End Select
                End If
            End If
        Loop

        pfw_Proceso(objProceso, 0.4, "Cerrando Catálogo")
        FileClose(hFileCta)
        hFileCta = 0

        ' An empty result goes through ErrProc with Err.Number at zero, so this message is shown.
        ' hFileCta is already 0 here, so the file is not closed a second time.
        If lCuentas = 0 Then
            sMensaje = "No fue posible cargar cuentas del archivo : " & sArchivo
            GoTo ErrProc
        End If

        ' Drops the spare slots so that UBound(aCuentas) equals the account count minus one.
        ReDim Preserve aCuentas(lCuentas - 1)

        ' Marks a finished load, which is distinct from the value set at salir on failure.
        gsTexto = "Progreso||Descargar"
        objProceso.Close()
        aCampos = Nothing
        pfrIMP_Softland_TXT_CatCta = False
        Exit Function

ErrProc:
        ' A runtime error appends its number and text to the current message. Without an error,
        ' the message stays as set, or becomes the cancellation text.
        If Err.Number Then
            sMensaje = sMensaje & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then
                sMensaje = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If

        MsgBox(sMensaje, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        bResultado = False
        ' Resume clears the pending error before cleanup. Without an error, control simply falls
        ' through to salir.
        If Err.Number Then Resume salir

salir:
        ' hFileCta is reset to 0 right after the normal close, so a nonzero handle here means that
        ' close was not reached.
        If hFileCta > 0 Then
            FileClose(hFileCta)
        End If
        gsTexto = "Progreso||Cancelar"
        objProceso.Close()
    End Function

    ''' <summary>
    ''' Parses the simpler layout: the code is columns 1-12 and the description is the rest of the
    ''' line, both trimmed. Each record gets fixed values "0", "??", "0" and "0" in fields 2, 3, 4
    ''' and 6, and field 5 is left unset. A line is kept only when CS_SoloNumeros of the code is not
    ''' 0. Progress, error handling, return value and gsTexto follow the same scheme as the
    ''' fixed-width reader.
    ''' </summary>
    Public Function pfrIMP_OPr_ContaFacil_CatCta(ByVal sArchivo As String,
                                                 ByRef aCuentas() As String,
                                                 ByRef sFormato As String) As Boolean
        On Error GoTo ErrProc

        Dim hFileCta As Long
        Dim sLinea As String
        Dim aCampos() As String
        Dim lCuentas As Long
        Dim lLenDatos As Long
        Dim lPosicion As Long
        Dim sMensaje As String

        Dim objProceso As frmUTC_Proceso
        Dim bResultado As Boolean

        sMensaje = "Error al abrir el archivo seleccionado."
        pfrIMP_OPr_ContaFacil_CatCta = True

        sFormato = ""
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo

        gsTexto = "PROCESO"
        objProceso = New frmUTC_Proceso()
        objProceso.Show()
        objProceso.Text = frmAP_Menu.ts1.Text
        objProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(objProceso, 0, "Abriendo Archivo seleccionado")
        objProceso.Visible = True

        ' As in the other reader, cancellation is checked only once, before the file is opened.
        If gsTexto = "Progreso-Cancelar" Then GoTo ErrProc

        hFileCta = FreeFile()
        FileOpen(hFileCta, sArchivo, OpenMode.Input)
        objProceso.lbEstado.Text = "Cargando: " & sArchivo

        pfw_Proceso(objProceso, 0.035, "Verificando Catálogo")

        lCuentas = 0
        lPosicion = 0
        '- Definición del registro dentro del catalogo
        ReDim aCuentas(100)

        pfw_Proceso(objProceso, 0.05, "Cargando Movimientos de Pólizas")
        Do While Not EOF(hFileCta)
            frmAP_Menu.ts2.Text = "Cargando cuentas."
            sLinea = LineInput(hFileCta)

            lPosicion = lPosicion + sLinea.Length

            pfw_Proceso(objProceso, 0.05 + 0.38 * (lPosicion / LOF(hFileCta)), "Cargando Cuentas")

            ' A fresh array is allocated for every line, so no field from the previous record
            ' carries over.
            ReDim aCampos(6)

            aCampos(0) = Trim(Mid(sLinea, 1, 12))
            aCampos(1) = Trim(Mid(sLinea, 13))
            aCampos(2) = "0"
            aCampos(3) = "??"
            aCampos(4) = "0"
            aCampos(6) = "0"

            If CS_SoloNumeros(aCampos(0)) <> 0 Then

                sFormato = subComparaFormato(aCampos(0), sFormato, False)

                sLinea = Join(aCampos, "||")

                ' Same growth rule: indexes 0 to 100 at first, then ten more slots whenever
                ' lCuentas reaches the upper bound.
                If lCuentas >= UBound(aCuentas) Then
                    ReDim Preserve aCuentas(lCuentas + 10)
                End If
                aCuentas(lCuentas) = sLinea
                lCuentas = lCuentas + 1
            End If
        Loop

        pfw_Proceso(objProceso, 0.4, "Cerrando Catálogo")
        FileClose(hFileCta)
        hFileCta = 0

        ' No kept line ends in ErrProc with this message and the default True result.
        If lCuentas = 0 Then
            sMensaje = "No fue posible cargar cuentas del archivo : " & sArchivo
            GoTo ErrProc
        End If

        ' Drops unused slots so the caller sees exactly lCuentas entries.
        ReDim Preserve aCuentas(lCuentas - 1)

        gsTexto = "Progreso||Descargar"
        objProceso.Close()
        aCampos = Nothing
        pfrIMP_OPr_ContaFacil_CatCta = False
        Exit Function

ErrProc:
        If Err.Number Then
            sMensaje = sMensaje & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then
                sMensaje = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If

        MsgBox(sMensaje, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        bResultado = False
        ' Clears a pending runtime error before the shared cleanup below.
        If Err.Number Then Resume salir

salir:
        ' A nonzero handle means the normal close was not reached, so the file is closed here.
        If hFileCta > 0 Then
            FileClose(hFileCta)
        End If

        gsTexto = "Progreso||Cancelar"
        objProceso.Close()
    End Function
End Module

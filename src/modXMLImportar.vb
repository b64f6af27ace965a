' Reads an account catalogue from one of three text export layouts into the caller's aCuentas
' array. Each entry holds seven fields joined by "||". Each function shows a frmUTC_Proceso
' window, reads the file line by line with LineInput, picks account lines by its own layout rule
' and skips codes made only of zeros. It passes each code, with the previous sFormato, to
' subComparaFormato and keeps the result as the new sFormato. The return value is inverted: False
' means at least one account was loaded, and True means cancellation, a runtime error or no
' accounts, after a message box. gsTexto is shared state, read for cancellation and left as
' "Progreso||Descargar" or "Progreso||Cancelar".
Imports System.Xml.XPath
Partial Module modXML

    ''' <summary>
    ''' Fixed-column layout: only lines starting with "C" are accounts, with the code in columns
    ''' 3–16, the name in 18–47, field 2 in 48–61, and a group letter in column 64 or, if that is
    ''' blank, column 63.
    ''' </summary>
    Public Function pfrIMP_ContpaqDOS_CatCta(ByVal sArchivo As String, ByRef aCuentas() As String, ByRef sFormato As String) As Boolean
        On Error GoTo ErrorHandler
        ' Starts as True so every exit except the success branch below returns True.
        pfrIMP_ContpaqDOS_CatCta = True
        sFormato = ""
        Dim strError As String

        Dim sNumero As String, sDigitos As String, sPadre As String, sNivel As String, sGrupo As String, sNombre As String, sCuenta As String
        Dim sAcumula As String, sMoneda As String, sEstatus As String
        Dim aCampos() As String

        Dim llave As String, nu_arc As Long

        strError = "Error al abrir el archivo seleccionado."

        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        gsTexto = "PROCESO"
        Dim obj As New frmUTC_Proceso()
        obj.Show()
        obj.Text = frmAP_Menu.ts1.Text
        obj.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(obj, 0, "Abriendo Archivo seleccionado")
        obj.Visible = True

        ' When gsTexto already holds "Progreso-Cancelar" after the window is shown, the file is
        ' never opened. Control falls into ErrorHandler with no error set, which shows the
        ' cancellation message.
        If gsTexto = "Progreso-Cancelar" Then
        Else
            nu_arc = FreeFile()
            FileOpen(nu_arc, sArchivo, OpenMode.Input)
            obj.lbEstado.Text = "Cargando: " & sArchivo

            pfw_Proceso(obj, 0.035, "Verificando Catálogo")

            Dim i As Long, j As Long, totlen As Long

            i = 0
            totlen = 0
            ' Starts with slots 0..100 and is trimmed to exactly i entries at the end.
            ReDim aCuentas(100)

            pfw_Proceso(obj, 0.05, "Cargando Movimientos de Pólizas")
            Do While Not EOF(nu_arc)
                frmAP_Menu.ts2.Text = "Cargando cuentas."
                Dim sCadena As String = LineInput(nu_arc)
                totlen = totlen + sCadena.Length
                ' totlen counts characters without line breaks while LOF gives the file length, so
                ' the bar moves from 0.05 toward 0.43. For example, halfway through the text gives
                ' 0.05 + 0.38 × 0.5 = 0.24.
                pfw_Proceso(obj, 0.05 + 0.38 * (totlen / LOF(nu_arc)), "Cargando Cuentas")

                If Mid(sCadena, 1, 1) = "C" Then
                    ReDim aCampos(6)
                    aCampos(0) = Trim(Mid(sCadena, 3, 14))
                    aCampos(1) = Trim(Mid(sCadena, 18, 30))
                    aCampos(2) = Trim(Mid(sCadena, 48, 14))

                    sGrupo = Trim(Mid(sCadena, 64, 1))
                    If sGrupo = "" Then
                        sGrupo = Trim(Mid(sCadena, 63, 1))
                    End If

                    aCampos(4) = "0"
                    aCampos(5) = ""
                    aCampos(6) = "0"

                    ' Each listed letter sets field 3 to D or A and field 5 to a type name. Any
                    ' other letter leaves field 3 unset, which Join writes as empty, and field 5
                    ' empty.
                    Select Case sGrupo
                        Case "A"
                            aCampos(3) = "D"
                            aCampos(5) = "Activo"
                        Case "B"
                            aCampos(3) = "A"
                            aCampos(5) = "Activo"
                        Case "C"
                            aCampos(3) = "D"
                            aCampos(5) = "Pasivo"
                        Case "D"
                            aCampos(3) = "A"
                            aCampos(5) = "Pasivo"
                        Case "E"
                            aCampos(3) = "D"
                            aCampos(5) = "Capital"
                        Case "F"
                            aCampos(3) = "A"
                            aCampos(5) = "Capital"
                        Case "G"
                            aCampos(3) = "D"
                            aCampos(5) = "Gastos"

                        Case "I"
                            aCampos(3) = "A"
                            aCampos(5) = "Gastos"
                        Case "H"
                            aCampos(3) = "D"
                            aCampos(5) = "Ingresos"
                        Case "J"
                            aCampos(3) = "A"
                            aCampos(5) = "Ingresos"
                        Case "K"
                            aCampos(3) = "D"
                            aCampos(5) = "Cuentas de Orden"
                        Case "L"
                            aCampos(3) = "A"
                            aCampos(5) = "Cuentas de Orden"

                        Case "T"
                            aCampos(3) = "D"
                            aCampos(5) = "Costos"
                        Case "U"
                            aCampos(3) = "A"
                            aCampos(5) = "Costos"
                    End Select

                    ' Removes every "0", so empty codes and codes such as "0000" give an empty key
                    ' and are not stored.
                    llave = Replace(aCampos(0), "0", "", 1, -1, CompareMethod.Text)
                    If llave <> "" Then
                        sFormato = subComparaFormato(aCampos(0), sFormato, False)
                        sCadena = Join(aCampos, "||")
                        ' Grows by ten slots once the next index reaches the upper bound; for
                        ' example, at i = 100 the array becomes 0..110.
                        If i >= UBound(aCuentas) Then
                            ReDim Preserve aCuentas(i + 10)
                        End If
                        aCuentas(i) = sCadena
                        i = i + 1
                    End If

                End If
            Loop

            pfw_Proceso(obj, 0.4, "Cerrando Catálogo")

            FileClose(nu_arc)
            nu_arc = 0

            If i = 0 Then
                strError = "No fue posible cargar cuentas del archivo : " & sArchivo
            Else
                ' Trims unused slots so UBound(aCuentas) equals the account count minus one.
                ReDim Preserve aCuentas(i - 1)

                gsTexto = "Progreso||Descargar"
                obj.Close()
                aCampos = Nothing
                ' False is the success result; the caller's array and sFormato are already filled.
                pfrIMP_ContpaqDOS_CatCta = False
                Exit Function
            End If
        End If
' Reached on a runtime error, on cancellation, or when no account was stored; the success branch
' exits before this label.
ErrorHandler:
        If Err.Number Then
            strError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description

        Else
            If gsTexto = "Progreso-Cancelar" Then strError = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(strError, vbOKOnly + vbCritical, frmAP_Menu.ts1.Text)

        ' Resume clears the error state before cleanup; without an error, execution falls straight
        ' through into Salir.
        If Err.Number Then Resume Salir
Salir:
        ' nu_arc is reset to 0 after the normal close, so the file is closed here only when an
        ' error interrupted reading.
        If nu_arc > 0 Then
            FileClose(nu_arc)
        End If
        gsTexto = "Progreso||Cancelar"
        obj.Close()
        Exit Function
    End Function

    ''' <summary>
    ''' Delimited layout: the first line containing "Clave cuenta", or else "cuenta", defines the
    ''' separator as the character right after that word. Later lines containing that separator are
    ''' split, with the first piece as code and the second as name.
    ''' </summary>
    Public Function pfrIMP_COI_v500_CatCta(ByVal sArchivo As String, ByRef aCuentas() As String, ByRef sFormato As String) As Boolean
        On Error GoTo ErrorHandler
        pfrIMP_COI_v500_CatCta = True
        sFormato = ""
        Dim strError As String

        Dim sCadena As String, sNumero As String, sDigitos As String, sPadre As String, sNivel As String, sGrupo As String, sNombre As String, sCuenta As String
        Dim sAcumula As String, sMoneda As String, sEstatus As String
        Dim aCampos() As String

        Dim llave As String, nu_arc As Long

        strError = "Error al abrir el archivo seleccionado."

        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        gsTexto = "PROCESO"
        Dim obj As New frmUTC_Proceso()

        obj.Show()
        obj.Text = frmAP_Menu.ts1.Text
        obj.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(obj, 0, "Abriendo Archivo seleccionado")
        obj.Visible = True

        If gsTexto = "Progreso-Cancelar" Then
        Else
            nu_arc = FreeFile()
            FileOpen(nu_arc, sArchivo, OpenMode.Input)
            obj.lbEstado.Text = "Cargando: " & sArchivo

            pfw_Proceso(obj, 0.035, "Verificando Catálogo")

            Dim i As Long, j As Long, totlen As Long, k As Long
            Dim sCar As String = Nothing

            i = 0
            totlen = 0
            ReDim aCuentas(100)

            pfw_Proceso(obj, 0.05, "Cargando Movimientos de Pólizas")

            Dim sColnom() As String, iPos As Long

            Do While Not EOF(nu_arc)
                frmAP_Menu.ts2.Text = "Cargando cuentas."
                sCadena = LineInput(nu_arc)
                totlen = totlen + sCadena.Length
                pfw_Proceso(obj, 0.05 + 0.38 * (totlen / LOF(nu_arc)), "Cargando Cuentas")

                ' In VB, comparing a String with Nothing treats Nothing as "", so detection keeps
                ' running while sCar is empty. A space after the word trims to "", so the next
                ' lines are searched again. The header line itself is never stored.
                If sCar = Nothing Then
                    k = InStr(1, sCadena, "Clave cuenta", CompareMethod.Text)
                    If k > 0 Then
                        sCar = Trim(Mid(sCadena, k + Len("Clave cuenta"), 1))
                    Else
                        k = InStr(1, sCadena, "cuenta", CompareMethod.Text)
                        If k > 0 Then
                            sCar = Trim(Mid(sCadena, k + Len("cuenta"), 1))
                        End If
                    End If
                Else
                    If InStr(1, sCadena, sCar, CompareMethod.Text) > 0 Then

                        ReDim aCampos(6)
                        ' A line that reaches here contains the separator at least once, so Split
                        ' returns at least two pieces and sColnom(1) exists.
                        sColnom = Split(sCadena, sCar, -1, CompareMethod.Text)
                        ReDim Preserve aCampos(6)
                        aCampos(0) = Trim(sColnom(0))
                        aCampos(1) = Trim(sColnom(1))
                        ' Fields 2, 4 and 6 get fixed defaults and field 3 the placeholder "??".
                        ' Field 5 is never assigned and joins as empty.
                        aCampos(2) = "0"
                        aCampos(3) = "??"
                        aCampos(4) = "0"
                        aCampos(6) = "0"

                        llave = Replace(aCampos(0), "0", "", 1, -1, CompareMethod.Text)
                        If llave <> "" Then
                            sFormato = subComparaFormato(aCampos(0), sFormato, False)
                            sCadena = Join(aCampos, "||")
                            ' Same growth rule as the fixed-column import: ten more slots whenever
                            ' i reaches the upper bound.
                            If i >= UBound(aCuentas) Then
                                ReDim Preserve aCuentas(i + 10)
                            End If
                            aCuentas(i) = sCadena
                            i = i + 1
                        End If

                    End If
                End If

            Loop

            pfw_Proceso(obj, 0.4, "Cerrando Catálogo")

            FileClose(nu_arc)
            nu_arc = 0

            ' With no stored line, strError is replaced and the flow falls into ErrorHandler, so
            ' the function returns True.
            If i = 0 Then
                strError = "No fue posible cargar cuentas del archivo : " & sArchivo
            Else
                ReDim Preserve aCuentas(i - 1)

                gsTexto = "Progreso||Descargar"
                obj.Close()
                aCampos = Nothing
                pfrIMP_COI_v500_CatCta = False
                Exit Function
            End If
        End If
ErrorHandler:
        If Err.Number Then
            strError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description

        Else
            If gsTexto = "Progreso-Cancelar" Then strError = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(strError, vbOKOnly + vbCritical, frmAP_Menu.ts1.Text)

        If Err.Number Then Resume Salir
Salir:
        If nu_arc > 0 Then
            FileClose(nu_arc)
        End If
        ' Left as "Progreso||Cancelar" on every failing path, in contrast with
        ' "Progreso||Descargar" on success.
        gsTexto = "Progreso||Cancelar"
        obj.Close()
        Exit Function
    End Function

    ''' <summary>
    ''' Fixed-column layout: a line is an account only when column 21 is 1, 2, 3 or 4 and column 22
    ''' is A or D. The code comes from columns 1–20 and the name from columns 23–62.
    ''' </summary>
    Public Function pfrIMP_COI_ASCII_CatCta(ByVal sArchivo As String, ByRef aCuentas() As String, ByRef sFormato As String) As Boolean
        On Error GoTo ErrorHandler
        pfrIMP_COI_ASCII_CatCta = True
        sFormato = ""
        Dim strError As String

        Dim sCadena As String, sNumero As String, sDigitos As String, sPadre As String, sNivel As String, sGrupo As String, sNombre As String, sCuenta As String
        Dim sAcumula As String, sMoneda As String, sEstatus As String
        Dim aCampos() As String

        Dim llave As String, nu_arc As Long

        strError = "Error al abrir el archivo seleccionado."

        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        gsTexto = "PROCESO"
        Dim obj As New frmUTC_Proceso()
        obj.Show()
        obj.Text = frmAP_Menu.ts1.Text
        obj.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(obj, 0, "Abriendo Archivo seleccionado")
        obj.Visible = True

        If gsTexto = "Progreso-Cancelar" Then
        Else
            nu_arc = FreeFile()
            FileOpen(nu_arc, sArchivo, OpenMode.Input)
            obj.lbEstado.Text = "Cargando: " & sArchivo

            pfw_Proceso(obj, 0.035, "Verificando Catálogo")

            Dim i As Long, j As Long, totlen As Long

            i = 0
            totlen = 0
            ReDim aCuentas(100)

            pfw_Proceso(obj, 0.05, "Cargando Movimientos de Pólizas")
            Do While Not EOF(nu_arc)
                frmAP_Menu.ts2.Text = "Cargando cuentas."
                sCadena = LineInput(nu_arc)
                totlen = totlen + sCadena.Length
                pfw_Proceso(obj, 0.05 + 0.38 * (totlen / LOF(nu_arc)), "Cargando Cuentas")

                ' And and Or do not short-circuit, so every Mid call runs. Mid returns "" beyond
                ' the end of a short line, so such lines fail the test instead of raising an
                ' error.
                If (Mid(sCadena, 21, 1) = "1" Or Mid(sCadena, 21, 1) = "2" Or Mid(sCadena, 21, 1) = "3" Or Mid(sCadena, 21, 1) = "4") And
                    (Mid(sCadena, 22, 1) = "A" Or Mid(sCadena, 22, 1) = "D") Then

                    ReDim aCampos(6)
                    aCampos(0) = Trim(Mid(sCadena, 1, 20))
                    aCampos(1) = Trim(Mid(sCadena, 23, 40))
                    ' Column 22 is tested but not stored. Fields 2, 4 and 6 take fixed defaults,
                    ' field 3 the placeholder "??", and field 5 joins as empty.
                    aCampos(2) = "0"
                    aCampos(3) = "??"
                    aCampos(4) = "0"
                    aCampos(6) = "0"

                    ' The same zero filter: a code such as "000" is dropped and does not affect
                    ' sFormato.
                    llave = Replace(aCampos(0), "0", "", 1, -1, CompareMethod.Text)
                    If llave <> "" Then
                        sFormato = subComparaFormato(aCampos(0), sFormato, False)
                        sCadena = Join(aCampos, "||")
                        If i >= UBound(aCuentas) Then
                            ReDim Preserve aCuentas(i + 10)
                        End If
                        aCuentas(i) = sCadena
                        i = i + 1
                    End If

                End If
            Loop

            pfw_Proceso(obj, 0.4, "Cerrando Catálogo")

            FileClose(nu_arc)
            nu_arc = 0

            If i = 0 Then
                strError = "No fue posible cargar cuentas del archivo : " & sArchivo
            Else
                ' Trims to the i stored accounts before reporting success with False.
                ReDim Preserve aCuentas(i - 1)

                gsTexto = "Progreso||Descargar"
                obj.Close()
                aCampos = Nothing
                pfrIMP_COI_ASCII_CatCta = False
                Exit Function
            End If
        End If
ErrorHandler:
        If Err.Number Then
            strError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description

        Else
            If gsTexto = "Progreso-Cancelar" Then strError = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(strError, vbOKOnly + vbCritical, frmAP_Menu.ts1.Text)

        If Err.Number Then Resume Salir
Salir:
        ' Closes the file only when an error left it open, since the normal path sets nu_arc to 0
        ' after closing.
        If nu_arc > 0 Then
            FileClose(nu_arc)
        End If
        gsTexto = "Progreso||Cancelar"
        obj.Close()
        Exit Function
    End Function

End Module

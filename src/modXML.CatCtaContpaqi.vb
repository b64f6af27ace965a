Partial Module modXML

    Public Function pfrIMP_Contpaqi_Excel_CatCta(ByVal sArchivo As String, ByRef aCuentas As String(), ByRef sFormato As String) As Boolean
        On Error GoTo MError
        Dim bAbierto As Boolean
        Dim oXL As Object = New Object
        Dim sOpc As String
        Dim sNomTab As String, sFile As String
        Dim aRngo(6) As Long, i2 As Integer, l2 As Long, iEncs As Long
        Dim iT As String()
        Dim iR As Long, iU As Long, iR0 As Integer, iF0 As Long
        Dim sFormato_orig As String = "-0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        ' Success returns False, and only after at least one account is loaded; every error or
        ' cancel path leaves this True.
        pfrIMP_Contpaqi_Excel_CatCta = True
        sFormato = ""

        sOpc = "Error al abrir el archivo seleccionado."
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo

        ' Proceso
        gsTexto = "PROCESO"
        Dim fP As New frmUTC_Proceso
        fP.Show()
        fP.Text = frmAP_Menu.ts1.Text
        fP.lbEstado.Text = "Abriendo: " & sArchivo
        Call pfw_Proceso(fP, 0, "Abriendo Archivo seleccionado")
        fP.Visible = True
        '---------

        If gsTexto = "Progreso-Cancelar" Then
            GoTo MError
        End If
        '-------

        ' Abre Aplicación de Excel
        sOpc = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 " &
                   "para poder realizar la exportación. Favor de Verificar...."
        oXL = CreateObject("Excel.Application")

        bAbierto = True

        ' Abre el archivo
        sOpc = "Error al abrir el archivo de Excel"

        oXL.Workbooks.Open(FileName:=sArchivo, ReadOnly:=True, IgnoreReadOnlyRecommended:=True)

        sFile = pfwPath_Archivo(sArchivo, True)
        ' If the active workbook is not the one just opened, the cells read below would belong to
        ' another file, so loading stops.
        If sFile <> oXL.ActiveWorkbook.Name Then
            sOpc = "No fue posible cargar el archivo : " & sArchivo
            GoTo MError
        End If

        ' Realiza revisión si es movimientos con encabezados validos
        sOpc = "Error al verificar el archivo de Excel"

        fP.lbEstado.Text = "Cargando: " & sArchivo
        Call pfw_Proceso(fP, 0.035, "Verificando Catálogo")
        frmAP_Menu.ts2.Text = "Verificando Catálogo"

        iR = 0
        iU = 0
        iF0 = 0
        ReDim aCuentas(100)

        ' @@@@@@@@@@@@@@@@@@@
        ' Revisión del catálogo
        i2 = 0
        ReDim aRngo(6)
        iR0 = 0
        iEncs = 0
        l2 = 1

        ' Scans at most 11 rows of 50 columns. It stops once all seven headers are found, or once
        ' number, name, nature and level are found and the row after the deepest header row has
        ' been passed.
        Do While aRngo(0) = 0 Or aRngo(1) = 0 Or aRngo(2) = 0 Or aRngo(3) = 0 Or aRngo(4) = 0
            i2 = 1
            Do While i2 <= 50
                sNomTab = oXL.Cells(l2, i2).Value

                If sNomTab <> "" Then
                    sNomTab = CS_QuitarAcentos(sNomTab)
                    sNomTab = sNomTab.ToLower

                    ' Example: "Cuenta de Mayor" becomes "cuentamayor" and "Num. Cta." becomes
                    ' "numcta" before matching.
                    sNomTab = Replace(sNomTab, ".", "", Compare:=CompareMethod.Text)
                    sNomTab = Replace(sNomTab, ",", "", Compare:=CompareMethod.Text)
                    sNomTab = Replace(sNomTab, "/", "", Compare:=CompareMethod.Text)
                    sNomTab = Replace(sNomTab, " de ", "", Compare:=CompareMethod.Text)
                    sNomTab = Replace(sNomTab, " de", "", Compare:=CompareMethod.Text)
                    sNomTab = Replace(sNomTab, " la ", "", Compare:=CompareMethod.Text)
                    sNomTab = Replace(sNomTab, " ", "", Compare:=CompareMethod.Text)

                    Select Case sNomTab
                        Case "numerocuenta", "numcuenta", "cuenta", "clavecuenta", "clave", "numcta", "cta", "codigo"
                            If aRngo(0) = 0 Then
                                aRngo(0) = i2
                                If l2 > iEncs Then iEncs = l2
                            End If
                        Case "nombrecuenta", "nomcuenta", "nomcta", "descripcioncuenta", "descta", "desccuenta", "desc", "nombre", "descripcion"
                            ' If the name column equals the number column, it is cleared so this
                            ' match can take it. The same applies to the subaccount and type
                            ' checks below.
                            If aRngo(0) = aRngo(1) Then aRngo(1) = 0
                            If aRngo(1) = 0 Then
                                aRngo(1) = i2
                                If l2 > iEncs Then iEncs = l2
                            End If
                        Case "subcuentade", "subcuenta", "cuentamayor", "ctamayor", "cuentamayorpertenece", "ctasup"
                            If aRngo(0) = aRngo(2) Or aRngo(1) = aRngo(2) Then aRngo(2) = 0
                            If aRngo(2) = 0 Then
                                aRngo(2) = i2
                                If l2 > iEncs Then iEncs = l2
                            End If
                        Case "naturaleza", "acredoradeudora"
                            If aRngo(3) = 0 Then
                                aRngo(3) = i2
                                If l2 > iEncs Then iEncs = l2
                            End If
                        Case "nivel", "nivelcuenta", "nivelcta"
                            If aRngo(4) = 0 Then
                                aRngo(4) = i2
                                If l2 > iEncs Then iEncs = l2
                            End If
                        Case "tipo", "tipocuenta", "tipocta"
                            If aRngo(0) = aRngo(5) Or aRngo(1) = aRngo(5) Or aRngo(2) = aRngo(5) Or aRngo(3) = aRngo(5) Or aRngo(4) = aRngo(5) Then aRngo(5) = 0
                            If aRngo(5) = 0 Then
                                aRngo(5) = i2
                                If l2 > iEncs Then iEncs = l2
                            End If
                        Case "codigoagrupadorsat", "codigoagrupador", "agrupadorsat", "sat", "codigosat", "idagrupadorsat"
                            ' Para archivos con la penúltima version de los catálogos del SAT, por el cual se cambio el formato
                            If aRngo(6) = 0 Then
                                aRngo(6) = i2
                                If l2 > iEncs Then iEncs = l2
                            End If
                    End Select
                End If

                If (aRngo(0) > 0 And aRngo(1) > 0 And aRngo(2) > 0 And aRngo(3) > 0 And aRngo(4) > 0 And aRngo(5) > 0 And aRngo(6) > 0) Then
                    Exit Do
                End If

                i2 += 1
            Loop

            l2 += 1

            If aRngo(0) > 0 And aRngo(1) > 0 And aRngo(3) > 0 And aRngo(4) > 0 Then
                If l2 > (iEncs + 1) Then Exit Do
            End If

            iR0 += 1
            If iR0 > 10 Then
                Exit Do
            End If
        Loop

        ' Verifica si contiene las columnas validas
        iR0 = 0
        ' With no nature column, the type column is read instead, because its letter codes carry
        ' the nature too.
        If (aRngo(3) = 0 And aRngo(5) > 0) Then aRngo(3) = aRngo(5)
        If (aRngo(0) = 0 Or aRngo(1) = 0 Or aRngo(3) = 0 Or aRngo(4) = 0) Then
            ' No fue posible encontrar los encabezados en los datos
            sOpc = "No fue posible encontrar los encabezados del"

            If aRngo(0) = 0 And aRngo(1) = 0 Then
                sOpc &= " número y nombre de las cuentas" : iR0 = 2
            ElseIf aRngo(0) = 0 Then
                sOpc &= " número de las cuentas" : iR0 = 1
            ElseIf aRngo(1) = 0 Then
                sOpc &= " nombre de las cuentas" : iR0 = 1
            End If

            If aRngo(2) = 0 Then
                If iR0 > 0 Then sOpc &= ","
                sOpc &= " Subcuenta De" : iR0 += 1
            End If

            If aRngo(3) = 0 Then
                If iR0 > 0 Then sOpc &= ","
                sOpc &= " Acredora / Deudora" : iR0 += 1
            End If

            If aRngo(4) = 0 Then
                If iR0 > 0 Then sOpc &= ","
                sOpc &= " Nivel" : iR0 += 1
            End If

            If aRngo(5) = 0 Then
                If iR0 > 0 Then sOpc &= ","
                sOpc &= " Tipo de Cuenta" : iR0 += 1
            End If

            ' Para archivos con la penúltima version de los catálogos del SAT, por el cual se cambio el formato
            If aRngo(6) = 0 Then
                If iR0 > 0 Then sOpc &= ","
                sOpc &= " Código Agrupador del SAT" : iR0 += 1
            End If

            sOpc &= ", en caso de tener dudas de como deben llamarse los encabezados utilice el ejemplo de como Importar desde Excel."

            ' The user may continue only when level is the only one of the seven headers missing.
            ' Any other gap aborts.
            If (iR0 = 1 And aRngo(4) = 0) Then
                ' Si falta solo el column del nivel, pide autorización para continuar
                If MsgBox(sOpc, MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, frmAP_Menu.ts1.Text) <> MsgBoxResult.Ok Then
                    ' Clearing the message avoids a second dialog after the user declines.
                    sOpc = ""
                    GoTo MError
                Else
                    ' -1 means the level is stored as empty for every row.
                    aRngo(4) = -1 ' Marca para omitir
                End If
            Else
                GoTo MError
            End If
        End If

        ' @@@@@@@@@@@@@@@@@@@
        ' Carga los datos del catálogo
        i2 = 0
        ' Data starts on the row after the lowest row where a header was found.
        l2 = iEncs + 1

        ' Ends after 10 consecutive rows with an empty account number. Any non-empty number resets
        ' the count, even if it is rejected.
        Do While i2 < 10

            ' iR is capped at 100, so this step moves the progress bar between 0.05 and 0.43.
            If iR > 100 Then iR = 100

            Call pfw_Proceso(fP, 0.05 + (0.38 * (iR / 100)), "Cargando Cuentas")
            frmAP_Menu.ts2.Text = "Cargando Cuentas - Datos del Renglon " & l2
            If gsTexto = "Progreso-Cancelar" Then
                GoTo MError
            End If

            ReDim iT(6)

            iT(0) = oXL.Cells(l2, aRngo(0)).Value
            iT(1) = oXL.Cells(l2, aRngo(1)).Value

            If aRngo(2) > 0 Then
                iT(2) = oXL.Cells(l2, aRngo(2)).Value
            End If
            iT(3) = oXL.Cells(l2, aRngo(3)).Value
            If (aRngo(4) = -1) Then
                iT(4) = ""
            Else
                iT(4) = oXL.Cells(l2, aRngo(4)).Value
            End If

            sNomTab = iT(3)

            If sNomTab = "" And aRngo(5) > 0 Then
                If Not (oXL.Cells(l2, aRngo(5)).Value Is Nothing) Then
                    If oXL.Cells(l2, aRngo(5)).Value <> "" Then
                        sNomTab = oXL.Cells(l2, aRngo(5)).Value
                        sNomTab = sNomTab.ToUpper
                    End If
                End If
            End If

            If sNomTab <> "" Then
                ' A spelled-out nature is replaced by the first letter of the type column, which
                ' is then decoded below.
                If (InStr(sNomTab, "DEUDORA", CompareMethod.Text) > 0 Or InStr(sNomTab, "ACREEDORA", CompareMethod.Text) > 0) Then
                    sNomTab = Mid(oXL.Cells(l2, aRngo(5)).Value, 1, 1).ToUpper
                End If
            End If

            ' Each letter sets nature D or A plus the type. For example, "C" gives D and Pasivo,
            ' and "I" gives A and Gastos. Unlisted values leave the nature as read and the type
            ' empty.
            Select Case sNomTab
                Case "A" : iT(3) = "D" : iT(5) = "Activo"
                Case "B" : iT(3) = "A" : iT(5) = "Activo"
                Case "C" : iT(3) = "D" : iT(5) = "Pasivo"
                Case "D" : iT(3) = "A" : iT(5) = "Pasivo"
                Case "E" : iT(3) = "D" : iT(5) = "Capital"
                Case "F" : iT(3) = "A" : iT(5) = "Capital"
                Case "G" : iT(3) = "D" : iT(5) = "Gastos"
                Case "I" : iT(3) = "A" : iT(5) = "Gastos"
                Case "H" : iT(3) = "D" : iT(5) = "Ingresos"
                Case "J" : iT(3) = "A" : iT(5) = "Ingresos"
                Case "K" : iT(3) = "D" : iT(5) = "Cuentas de Orden"
                Case "L" : iT(3) = "A" : iT(5) = "Cuentas de Orden"
                Case "T" : iT(3) = "D" : iT(5) = "Costos"
                Case "U" : iT(3) = "A" : iT(5) = "Costos"
            End Select


            ' When no letter code set the type, plain names or three-letter abbreviations in the
            ' type column are tried.
            If (aRngo(5) > 0 And iT(5) = "") Then
                sNomTab = oXL.Cells(l2, aRngo(5)).Value
                If sNomTab Is Nothing Then sNomTab = ""
                Select Case sNomTab.ToLower
                    Case "act", "activo" : iT(5) = "Activo"
                    Case "pas", "pasivo" : iT(5) = "Pasivo"
                    Case "cap", "capital" : iT(5) = "Capital"
                    Case "ing", "ingresos" : iT(5) = "Ingresos"
                    Case "cos", "costos" : iT(5) = "Costos"
                    Case "gas", "gastos" : iT(5) = "Gastos"
                    Case "ord", "cuentas de orden" : iT(5) = "Cuentas de Orden"
                End Select
            End If

            ' Para archivos con la penúltima version de los catálogos del SAT, por el cual se cambio el formato
            iT(6) = "0"
            If aRngo(6) > 0 Then
                If Not (oXL.Cells(l2, aRngo(6)).Value Is Nothing) Then
                    If (IsNumeric(oXL.Cells(l2, aRngo(6)).Value.ToString)) Then
                        iT(6) = oXL.Cells(l2, aRngo(6)).Value.ToString
                    End If
                End If
            End If

            If iT(0) = "" Then
                i2 += 1
            Else
                ' Numbers rejected by CS_AllowChars against sFormato_orig are skipped without
                ' being counted.
                If CS_AllowChars(iT(0), sFormato_orig) Then
                    sFormato = subComparaFormato(iT(0), sFormato, False)
                    ' Stored as number||name||parent||nature||level||type||SAT, for example
                    ' "1101||Caja||1100||D||2||Activo||0".
                    sNomTab = Join(iT, "||")

                    ' Grows by 10 when full. The unused tail is trimmed before returning.
                    If iU >= UBound(aCuentas) Then
                        ReDim Preserve aCuentas(iU + 10)
                    End If
                    aCuentas(iU) = sNomTab

                    iU += 1
                    i2 = 0
                    iF0 += 1

                    If iU < 100 Then
                        iR = iU
                    Else
                        iR = 100
                    End If
                Else
                    i2 = 0
                End If
            End If

            l2 += 1
            iR += 1

            If l2 >= 65536 Then i2 = 10
        Loop

        ' @@@@@@@@@@@@@@@@@@@
        Call pfw_Proceso(fP, 0.4, "Cerrando Catálogo")
        frmAP_Menu.ts2.Text = "Cerrando Catálogo"

        ' Alerts are off so that closing and quitting do not prompt the user.
        oXL.DisplayAlerts = False
        ' Cierra y repliega
        oXL.Workbooks.Close()

        oXL.Quit()
        oXL.DisplayAlerts = True

        bAbierto = False
        If iU = 0 Then
            sOpc = "No fue posible cargar cuentas del archivo : " & sArchivo
            GoTo MError
        Else
            ' Trims the array to exactly the accounts loaded.
            ReDim Preserve aCuentas(iU - 1)
            gsTexto = "Progreso||Descargar"
            fP.Close()
            Erase iT
            Return False
        End If

        Exit Function

MError:
        If Err.Number <> 0 Then
            sOpc &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        ElseIf gsTexto = "Progreso-Cancelar" Then
            sOpc = "Cancelación por el Usuario del proceso de importación"
        End If

        If sOpc <> "" Then
            MsgBox(sOpc, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        End If

        ' Resume clears the error state before cleanup. Excel is quit only if it was started and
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
        fP.Close()
    End Function

End Module

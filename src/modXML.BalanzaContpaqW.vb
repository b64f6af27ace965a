Imports System.Data.SqlClient
Imports ACE
Imports ACEcalCore

Partial Module modXML

    Public Function pfrIMP_ContpaqW_Balanza(ByVal sArchivo As String, ByRef aCuentasBalanza() As String, ByRef fPeriodo As Date) As Boolean
        On Error GoTo ErrorHandler
        ' The result is inverted: True means failure or cancellation, and it becomes False only
        ' after at least one account line is loaded.
        pfrIMP_ContpaqW_Balanza = True
        Dim sError As String = "Error al abrir el archivo seleccionado."

        '-- Para que el usuario se de cuenta del proceso de carga
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        gsTexto = "PROCESO"

        '-- Desplegar FORMA pProceso
        Dim pProceso As New frmUTC_Proceso
        Dim iCtaCar As Integer
        Dim iPos As Integer
        pProceso.Show()
        pProceso.Text = frmAP_Menu.ts1.Text
        pProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(pProceso, 0, "Abriendo archivo seleccionado")
        pProceso.Visible = True
        Dim iLinea As Integer
        Dim sLinea As String
        Dim aLinea() As String
        Dim nArchivoImportar As Long
        Dim lAcumulado As Long
        Dim iCtas As Long

        '-- Si se cancela detiene el ciclo
        If gsTexto = "Progreso-Cancelar" Then GoTo ErrorHandler

        '-- Abrir el archivo seleccionado, obtiene # libre para cargarlo
        nArchivoImportar = FreeFile()
        FileOpen(nArchivoImportar, sArchivo, OpenMode.Input)
        pProceso.lbEstado.Text = "Cargando: " & sArchivo
        pfw_Proceso(pProceso, 0.035, "Verificando Balanza de comprobación")

        '-- Inicio cargar lineas que no sean la de periodo : 
        iCtas = 0
        lAcumulado = 0
        ReDim aCuentasBalanza(100)
        ' Midnight of the default date means no period was found yet. It is also what the caller
        ' gets if no header line matches.
        fPeriodo = #12:00:00 AM#
        Dim sCta As String = ""

        pfw_Proceso(pProceso, 0.05, "Cargando Movimientos de Balanza de comprobación")
        '-- Recorrer las lineas del archivo, cada linea es una cuenta   
        Do While EOF(nArchivoImportar) = False
            frmAP_Menu.ts2.Text = "Cargando cuentas."

            '-- Leer la LINEA actual y bajarla al arreglo temporal :
            sLinea = LineInput(nArchivoImportar)
            lAcumulado = lAcumulado + sLinea.Length
            iLinea = iLinea + 1
            ' Progress runs from 0.05 to 0.43 by characters read against file length. Halfway
            ' through the file gives 0.24.
            pfw_Proceso(pProceso, 0.05 + 0.38 * (lAcumulado / LOF(nArchivoImportar)), "Cargando Cuentas")

            '-- Crear el movimiento null 
            ReDim aLinea(6)

            '-- Si sLinea empieza con Número de cuenta entonces lo carga
            sCta = Mid(sLinea, 1, 12)
            sCta = sCta.Replace(" ", "")
            sCta = sCta.Replace("-", "")
            If sCta <> "" AndAlso IsNumeric(sCta) Then

                '-- Quita de la LINEA el codigo de la cuenta social
                iCtaCar = InStr(sLinea, "  ", CompareMethod.Text)
                ' If the line has no double space, iCtaCar is 0, the code is empty, and the line
                ' is skipped.
                aLinea(0) = Mid$(sLinea, 1, iCtaCar).Trim
                aLinea(0) = aLinea(0).Replace("-", "")
                aLinea(0) = aLinea(0).Replace("_", "")
                aLinea(0) = aLinea(0).Replace(" ", "")
                aLinea(0) = aLinea(0).Trim
                '-- Validar que aLinea(0) sea númerica
                If aLinea(0) <> "" AndAlso IsNumeric(aLinea(0)) Then
                    sLinea = Mid$(sLinea, iCtaCar + 1).Trim

                    '-- Cargar datos de las cuentas de movimientos de auxiliares
                    If subCargarDatosBalanzaContpaqW(sLinea, aLinea, iLinea) = False Then

                        '-- Une la linea con los array del movimiento
                        sLinea = Join(aLinea, "||")

                        '-- Si ya se lleno el arreglo, lo aumenta
                        If iCtas < UBound(aCuentasBalanza) = False Then
                            ReDim Preserve aCuentasBalanza(iCtas + 10)
                        End If
                        '-- Asigna los datos del movimiento al array de cuentas
                        aCuentasBalanza(iCtas) = sLinea

                        '-- Aumenta el numero d cuentas
                        iCtas = iCtas + 1
                    End If
                End If
            Else

                '-- Buscar la fecha de la balanza, solo una vez
                If fPeriodo = #12:00:00 AM# Then

                    '-- Quita los acentos y espacios extras
                    sLinea = CS_QuitarAcentos(sLinea).Trim()

                    '-- Corregir el periodo
                    sCta = "Balanza de comprobacion al"
                    ' Both "al" and "a" are reduced to "a", so a single search covers both header
                    ' wordings.
                    sLinea = Replace(sLinea, sCta, "Balanza de comprobacion a", 1, -1, CompareMethod.Text)
                    sCta = "Balanza de comprobacion a"
                    iPos = InStr(sLinea, sCta, CompareMethod.Text)
                    If iPos > 0 Then
                        '-- Corta la linea despues del periodo
                        sCta = Mid$(sLinea, iPos + sCta.Length).Trim()

                        '-- Extrae la fecha de la balanza
                        iPos = InStr(sCta, "  ", CompareMethod.Text)
                        sCta = Mid$(sCta, 1, iPos)
                        fPeriodo = CVFecha(sCta)
                    End If

                End If

            End If
        Loop

        pfw_Proceso(pProceso, 0.4, "Cerrando Balanza de comprobación")
        '-- Cerrar el archivo
        FileClose(nArchivoImportar)
        ' Zero tells the cleanup at Salir that the file is already closed.
        nArchivoImportar = 0

        If iCtas = 0 Then
            sError = "No fue posible cargar cuentas del archivo : " & sArchivo
            GoTo ErrorHandler
        Else
            ' This trims the spare slots so the caller gets exactly iCtas entries.
            ReDim Preserve aCuentasBalanza(iCtas - 1)
            '-- Se cargaron todas las cuentas sin problemas
            gsTexto = "Progreso||Descargar"
        End If
        pProceso.Close()
        aLinea = Nothing

        pfrIMP_ContpaqW_Balanza = False
        Exit Function

ErrorHandler:
        '-- Si hubo error en alguna linea de balances
        If Err.Number <> 0 Then
            sError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        Else
            '-- Si entro por cancelacion por el usuario
            If gsTexto = "Progreso-Cancelar" Then
                sError = "Cancelación por el Usuario del proceso de importacion"
            End If
        End If
        MsgBox(sError, vbCritical, frmAP_Menu.ts1.Text)
        If Err.Number <> 0 Then Resume Salir

Salir:
        '-- Cerrar todos los archivos ABIERTOS de PROCESO del notas
        If nArchivoImportar > 0 Then FileClose(nArchivoImportar)

        '-- Cerrar el formulario de proceso
        gsTexto = "Progreso||Cancelar"
        pProceso.Close()

    End Function

    Private Function subCargarDatosBalanzaContpaqW(ByVal sLinea As String, ByRef aMovAct() As String, ByVal iLinea As Integer) As Boolean

        On Error GoTo ErrCargarDatos

        Dim aDatos() As String
        Dim i As Integer

        '-- Quita los espacios que esten de forma seguida
        For i = 100 To 2 Step -1
            sLinea = Replace(sLinea, Space(i), "|", 1, -1, CompareMethod.Text)
        Next

        aDatos = Split(sLinea, "|", -1, CompareMethod.Text)
        ' A line with fewer than 4 fields returns True, so it is not added as an account.
        If aDatos.Length < 4 Then
            Return True
        ElseIf aDatos.Length = 5 Then
            '-- Solo en este caso son un array de 5, tiene información que no requiere en las pólizas
            For i = 1 To 5
                aMovAct(i) = aDatos(i - 1)
            Next
            Return False
        End If

        '-- Acomoda los datos al amovact correcto, corrige errores 
        '-- si la cuenta no tiene consecutivo
        For i = 5 To 2 Step -1
            ' The last four fields always go to slots 2 to 5. With 7 fields, indexes 3 to 6 fill
            ' slots 2 to 5.
            aMovAct(i) = aDatos(aDatos.Length - (6 - i))
        Next
        aMovAct(1) = ""
        ' Every field before the last four is joined with spaces into slot 1. With exactly 4
        ' fields this loop does not run and slot 1 stays empty.
        For i = 0 To aDatos.Length - 5
            aMovAct(1) = aMovAct(1) & IIf(i <> 0, " ", "") & aDatos(i)
        Next
        Return False

ErrCargarDatos:

        '-- Desplegar el error al usuario
        MsgBox("Error al cargar los datos de la Balanza de ContpaqW. Linea # " & iLinea & vbCrLf & _
               "Error # " & Err.Number & "; " & Err.Description, vbCritical, frmAP_Menu.ts1.Text)
        Return True
    End Function

End Module

Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Schema
Imports System.Security.Cryptography

Partial Module modXML

    Private Function pfCFD_CreaSello(sArchivo_Certificado As String, sArchivo_Key As String, sClave As String, ByRef sNoCertificado As String, sCadena As String) As String

        On Error GoTo ErrorHandler

        '//////////////////////////////////////////////////////////////
        '
        '   Creación del Sello Digital
        '
        '//////////////////////////////////////////////////////////////

        Dim sMsgErr As String = "Error al crear los archivos del sello digital"
        Dim sCadenaOriginal As String = "" 'Cadena Original a Firmar

        Dim sNomArchivo As String = ""     'Nombre del Archivo

        Dim sArchivoSello As String = ""

        'Carpeta donde se van a guardar los archivos del CFDI
        Dim sRutaCSD As String = AP_Ubicacion & "CSD\"
        ' When AP_TipoAuto is "RED", the seal files go under the pfw_HDD_Local folder instead of
        ' AP_Ubicacion.
        If AP_TipoAuto = "RED" Then
            sRutaCSD = pfw_HDD_Local() & "ACExpress\" & "CFD\" & "CSD\"
        End If

        ' A True result from pfwPath_DirVerif is treated as failure.
        If pfwPath_DirVerif(sRutaCSD) Then
            sMsgErr = "No ha sido posible crear la carpeta para la creación del sello digital"
            GoTo ErrorHandler
        End If

        Dim sNumSerie As String = ""

        Dim sOpenSSL As String = ""

        '----------------------------------------------------------------------------
        'Tengo que generar y Leer el Certificado
        '----------------------------------------------------------------------------
        If AP_OpenSSL Then
            pfCFD_OpenSSL(sOpenSSL)
            If sOpenSSL = "" Then
                sMsgErr = "No ha sido posible ubicar el servicio OpenSSL es posible que sea necesario instalar la librería faltante"
                GoTo ErrorHandler
            End If
        End If

        ' A True result is treated as failure, with sMsgErr filled by the callee. Otherwise
        ' sNoCertificado names the generated files.
        If modCSD.pfCSD_CreaPEM(sArchivo_Certificado, sArchivo_Key, sClave, sNoCertificado, sRutaCSD, sNumSerie, sCadenaOriginal, sOpenSSL, sMsgErr) Then
            GoTo ErrorHandler
        Else
            sArchivoSello = sNoCertificado
            sMsgErr = "No fue posible crear el sello digital paso # 1b"
            If AP_OpenSSL Then
            Else
                ' sCadenaOriginal holds the key's PEM path written by pfCSD_CreaPEM; removed once used.
                Dim sSello As String = ""
                pfCFD_SelloSHA1_Chilkat(sArchivo_Key, sClave, sCadenaOriginal, sCadena, sSello)
                pfw_Archivo_Eliminar(sCadenaOriginal)
                If sSello <> "" Then Return sSello
            End If

            'En caso de que no haya sido posible crear el OpenSSL  o se seleccionó no usar OpenSSL
        End If 'pfCFD_CreaSello se habrá creado el certificado y listo para usar en OpenSSL

ErrorHandler:
        ' A plain GoTo leaves Err.Number at 0, so only sMsgErr is shown. The error number is
        ' appended only when the jump came from On Error.
        If Err.Number Then
            sMsgErr = sMsgErr & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If

        MsgBox(sMsgErr, vbCritical, "Creación de Sello Digital")

        ' The .cad and .sha1 files are removed only once the certificate number is known; Temp.txt
        ' is removed on every path.
        If sArchivoSello <> "" Then
            'Borra los archivos del certificado generado
            pfw_Archivo_Eliminar(sRutaCSD & sArchivoSello & ".cad")
            pfw_Archivo_Eliminar(sRutaCSD & sArchivoSello & ".sha1")
        End If

        'Borra los archivos provisionales que se generaron
        pfw_Archivo_Eliminar(sRutaCSD & "Temp.txt")

        ' Every path through the function arrives here, so the result is an empty string.
        pfCFD_CreaSello = ""    'En caso de no tener sello el Emisor
    End Function 'pfCFD_CreaSello

    'Obtiene la carpeta en donde se encuentren las librerias de OpenSSL
    Function pfCFD_OpenSSL(ByRef sOpenSSL As String) As Boolean

        ' Cleared first, so a value passed in is never used and the local drive search always
        ' runs.
        sOpenSSL = ""

        Dim sDirOpenSSL1 As String  'Carpetas o rutas que se van a revisar para determinar la existencia de librerias
        Dim sDirOpenSSL2 As String  'Carpetas o rutas que se van a revisar para determinar la existencia de librerias

        If sOpenSSL = "" Then
            Dim sDirTrabajo As String = pfw_HDD_Local()

            ' Search order is the pfw_HDD_Local folder, then the SystemDrive root, then
            ' ProgramFiles. Each is checked for OpenSSL\bin, then OpenSSL-Win32\bin, then any
            ' folder starting with O.
            sDirOpenSSL1 = sDirTrabajo & "OpenSSL\bin\"
            sDirOpenSSL2 = sDirTrabajo & "OpenSSL-Win32\bin\"

            'Revisa la carpeta en el folder raiz de C
            If My.Computer.FileSystem.FileExists(sDirOpenSSL1 & "openssl.exe") Then
                sOpenSSL = sDirOpenSSL1
            ElseIf My.Computer.FileSystem.FileExists(sDirOpenSSL2 & "openssl.exe") Then
                sOpenSSL = sDirOpenSSL2
            Else
                'En el caso de que exista alguna otra carpeta en la raiz 
                sDirOpenSSL2 = Dir(sDirTrabajo & "O*.*", FileAttribute.Directory)
                Do While sDirOpenSSL2 <> ""
                    sDirOpenSSL2 = sDirTrabajo & sDirOpenSSL2 & "\bin\"
                    If My.Computer.FileSystem.FileExists(sDirOpenSSL2 & "openssl.exe") Then
                        sOpenSSL = sDirOpenSSL2
                        sDirOpenSSL2 = ""
                        Exit Do
                    End If
                    ' Dir() with no arguments continues the last pattern passed to Dir, which is
                    ' shared state, so no other Dir call may run inside this loop or the
                    ' enumeration restarts on a different folder.
                    sDirOpenSSL2 = Dir()
                Loop
            End If
        End If

        'En caso de no encontrar las librerias, se van a revisar otras unidades
        If sOpenSSL = "" Then
            Dim sDriveSystem As String = Environment.GetEnvironmentVariable("SystemDrive") & "\"

            sDirOpenSSL1 = sDriveSystem & "OpenSSL\bin\"
            sDirOpenSSL2 = sDriveSystem & "OpenSSL-Win32\bin\"

            'Revisa la carpeta en el folder raiz de C
            If My.Computer.FileSystem.FileExists(sDirOpenSSL1 & "openssl.exe") Then
                sOpenSSL = sDirOpenSSL1
            ElseIf My.Computer.FileSystem.FileExists(sDirOpenSSL2 & "openssl.exe") Then
                sOpenSSL = sDirOpenSSL2
            Else
                'En el caso de que exista alguna otra carpeta en la raiz 
                sDirOpenSSL2 = Dir(sDriveSystem & "O*.*", FileAttribute.Directory)
                Do While sDirOpenSSL2 <> ""
                    sDirOpenSSL2 = sDriveSystem & sDirOpenSSL2 & "\bin\"
                    If My.Computer.FileSystem.FileExists(sDirOpenSSL2 & "openssl.exe") Then
                        sOpenSSL = sDirOpenSSL2
                        sDirOpenSSL2 = ""
                        Exit Do
                    End If
                    sDirOpenSSL2 = Dir()
                Loop
            End If
        End If

        If sOpenSSL = "" Then
            Dim sDriveSystem As String = Environment.GetEnvironmentVariable("ProgramFiles") & "\"

            sDirOpenSSL1 = sDriveSystem & "\OpenSSL\bin\"
            sDirOpenSSL2 = sDriveSystem & "\OpenSSL-Win32\bin\"

            'Revisa la carpeta de los programas
            If My.Computer.FileSystem.FileExists(sDirOpenSSL1 & "openssl.exe") Then
                sOpenSSL = sDirOpenSSL1
            ElseIf My.Computer.FileSystem.FileExists(sDirOpenSSL2 & "openssl.exe") Then
                sOpenSSL = sDirOpenSSL2
            Else
                'En el caso de que exista alguna otra carpeta en la raiz 
                sDirOpenSSL2 = Dir(sDriveSystem & "O*.*", FileAttribute.Directory)
                Do While sDirOpenSSL2 <> ""
                    sDirOpenSSL2 = sDriveSystem & sDirOpenSSL2 & "\bin\"
                    If My.Computer.FileSystem.FileExists(sDirOpenSSL2 & "openssl.exe") Then
                        sOpenSSL = sDirOpenSSL2
                        sDirOpenSSL2 = ""
                        Exit Do
                    End If
                    sDirOpenSSL2 = Dir()
                Loop
            End If
        End If

        ' True means OpenSSL was not found, following the module's True-on-failure convention.
        ' When found, the path ends in a backslash.
        pfCFD_OpenSSL = (sOpenSSL = "")
    End Function 'pfCFD_OpenSSL

    ''' <summary>
    ''' Catalogo de Cuentas, versión 1.0
    ''' </summary>
    ''' <param name="sRFC">RFC de la empresa</param>
    ''' <param name="sArchivo">Nombre completo del archivo</param>
    ''' <param name="fPeriodo">Periodo al que corresponde el catálogo</param>
    ''' <param name="aDatos">Conjunto de cuentas</param>
    Function pfrXML_CatCtas_100(sRFC As String, sArchivo As String, fPeriodo As Date, aDatos() As String) As Boolean

        On Error GoTo pfrXML_CatCtas_Err

        Dim sMsgErr As String = "Error al crear el archivo XML para el Catálogo de Cuentas"

        ' If Create throws, writer stays Nothing, which is why the handler checks it before
        ' closing.
        Dim writer As XmlWriter = XmlWriter.Create(sArchivo)
        Dim ns As String = ""
        Dim pf As String = ""

        '-------------------------------------------------------------------------------------------
        '   Estructura del Catálogo
        '
        '   <Catalogo Version="1.0" RFC="AAA010101AAA" TotalCtas="108" Mes="10" Ano="2014">
        '       <Ctas CodAgrup="?" NumCta="?" Desc="?" SubCtaDe="?" Nivel="?" Natur="?" />
        '       <Ctas CodAgrup="?" NumCta="?" Desc="?" SubCtaDe="?" Nivel="?" Natur="?" />
        '       <Ctas CodAgrup="?" NumCta="?" Desc="?" SubCtaDe="?" Nivel="?" Natur="?" />
        '       .
        '       .
        '       .
        '       <Ctas CodAgrup="?" NumCta="?" Desc="?" SubCtaDe="?" Nivel="?" Natur="?" />
        '       <Ctas CodAgrup="?" NumCta="?" Desc="?" SubCtaDe="?" Nivel="?" Natur="?" />
        '       <Ctas CodAgrup="?" NumCta="?" Desc="?" SubCtaDe="?" Nivel="?" Natur="?" />
        '   </Catalogo>
        '-------------------------------------------------------------------------------------------

        Dim aCta() As String

        ' Namespace and prefix are both empty, so elements are written unqualified.
        writer.WriteStartElement(ns, "Catalogo", pf)
        writer.WriteAttributeString("Version", "1.0")
        writer.WriteAttributeString("RFC", sRFC)
        ' TotalCtas is the array length, so every element must be a real account or the count
        ' won't match the Ctas written.
        writer.WriteAttributeString("TotalCtas", CStr(aDatos.Count()))
        ' Month is always two digits; March gives "03".
        writer.WriteAttributeString("Mes", Format(fPeriodo.Month, "00"))
        writer.WriteAttributeString("Ano", CStr(fPeriodo.Year))

        '----------------------------------------------------------
        'Cuentas del catalogo
        '----------------------------------------------------------
        For J As Integer = 0 To aDatos.Count() - 1
            ' Element 0 is whatever comes before the first "||", so the fields start at index 1.
            ' Each record needs at least seven parts or aCta(6) raises an error and goes to the
            ' handler.
            aCta = Split(aDatos(J), "||", -1, CompareMethod.Text)

            writer.WriteStartElement(ns, "Ctas", pf)
            writer.WriteAttributeString("CodAgrup", aCta(1)) '01 Código Agrupador 
            writer.WriteAttributeString("NumCta", aCta(2))   '02 Número de Cuenta
            writer.WriteAttributeString("Desc", aCta(3))     '03 Descripción
            writer.WriteAttributeString("SubCtaDe", aCta(4)) '04 SubCuenta de
            writer.WriteAttributeString("Nivel", aCta(5))    '05 Nivel Numérico de la Cuenta
            writer.WriteAttributeString("Natur", aCta(6))    '06 Naturaleza
            writer.WriteEndElement()
        Next 'J
        '----------------------------------------------------------

        writer.WriteEndElement()   '<Catalogo>

        writer.Flush()
        writer.Close()

        aCta = Nothing

        ' False means success here, matching the module's True-on-failure convention.
        pfrXML_CatCtas_100 = False  'Fin Exitoso

pfrXML_CatCtas_Exit:
        Exit Function

pfrXML_CatCtas_Err:
        MsgBox(sMsgErr & vbNewLine & _
               "Error # " & CStr(Err.Number) & "; " & Err.Description, vbCritical, "Catálogo de Cuentas")
        ' Closing releases the file handle; the partial file is left on disk.
        If writer IsNot Nothing Then writer.Close()
        pfrXML_CatCtas_100 = True
        GoTo pfrXML_CatCtas_Exit
    End Function 'pfrXML_CatCtas_100

    Function pfrXML_Balanza_100(sRFC As String, sArchivo As String, fPeriodo As Date, aDatos() As String) As Boolean

        On Error GoTo pfrXML_Balanza_Err

        Dim sMsgErr As String = "Error al crear el archivo XML para la Balanza de comprobación"

        Dim writer As XmlWriter = XmlWriter.Create(sArchivo)
        Dim ns As String = ""
        Dim pf As String = ""

        '-------------------------------------------------------------------------------------------
        '   Estructura de la Balanza
        '
        '   <Balanza Version="1.0" RFC="AAA010101AAA" TotalCtas="108" Mes="10" Ano="2014">
        '       <Ctas NumCta="?" SaldoIni="?" Debe="?" Haber="?" SaldoFin="?" />
        '       <Ctas NumCta="?" SaldoIni="?" Debe="?" Haber="?" SaldoFin="?" />
        '       <Ctas NumCta="?" SaldoIni="?" Debe="?" Haber="?" SaldoFin="?" />
        '       .
        '       .
        '       .
        '       <Ctas NumCta="?" SaldoIni="?" Debe="?" Haber="?" SaldoFin="?" />
        '       <Ctas NumCta="?" SaldoIni="?" Debe="?" Haber="?" SaldoFin="?" />
        '       <Ctas NumCta="?" SaldoIni="?" Debe="?" Haber="?" SaldoFin="?" />
        '   </Balanza>
        '-------------------------------------------------------------------------------------------

        Dim aCta() As String

        writer.WriteStartElement(ns, "Balanza", pf)
        writer.WriteAttributeString("Version", "1.0")
        writer.WriteAttributeString("RFC", sRFC)
        writer.WriteAttributeString("TotalCtas", CStr(aDatos.Count()))
        writer.WriteAttributeString("Mes", Format(fPeriodo.Month, "00"))
        writer.WriteAttributeString("Ano", CStr(fPeriodo.Year))

        '-----------------------------------------------
        'Cuentas de la Balanza
        '-----------------------------------------------
        For J As Integer = 0 To aDatos.Count() - 1
            ' Same layout as the catalog: index 0 is skipped, and fields 1 to 5 must exist in
            ' every record.
            aCta = Split(aDatos(J), "||", -1, CompareMethod.Text)

            writer.WriteStartElement(ns, "Ctas", pf)
            writer.WriteAttributeString("NumCta", aCta(1))    'Número de la cuenta
            writer.WriteAttributeString("SaldoIni", aCta(2))  'Saldo Inicial
            writer.WriteAttributeString("Debe", aCta(3))      'Suma de Cargos
            writer.WriteAttributeString("Haber", aCta(4))     'Suma de Abonos
            writer.WriteAttributeString("SaldoFin", aCta(5))  'Saldo Final
            writer.WriteEndElement()
        Next 'J
        '----------------------------------------------------------

        writer.WriteEndElement()   '<Balanza>

        writer.Flush()
        writer.Close()

        aCta = Nothing

        pfrXML_Balanza_100 = False  'Fin Exitoso

pfrXML_Balanza_Exit:
        Exit Function

pfrXML_Balanza_Err:
        MsgBox(sMsgErr & vbNewLine & _
               "Error # " & CStr(Err.Number) & "; " & Err.Description, vbCritical, "Balanza de comprobación")
        If writer IsNot Nothing Then writer.Close()
        pfrXML_Balanza_100 = True
        GoTo pfrXML_Balanza_Exit
    End Function 'pfrXML_Balanza_100

    Function pfrIMP_ContpaqW_CatCta(sArchivo As String, ByRef aCuentas() As String, ByRef sFormato As String) As Boolean

        On Error GoTo pfrIMP_ContpaqW_CatCta_Err

        ' Starts as failure; only the success branch sets False.
        pfrIMP_ContpaqW_CatCta = True   'En caso de existir errores

        sFormato = ""   'Reinicia el formato

        Dim sMsgErr As String = "Error al abrir el archivo seleccionado."

        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        ' gsTexto is shared with the progress window, which sets "Progreso-Cancelar" when the user
        ' cancels.
        gsTexto = "PROCESO"

        '-----------------------------------------------------
        'Elementos del piso electronico
        '-----------------------------------------------------
        Dim sDato As String         'Datos del archivo
        Dim sLinea As String        'Cuenta a Revisar

        Dim aCta() As String        'Dividir el elemento

        Dim nReg As Long
        Dim dLin As Long

        Dim frm As New frmUTC_Proceso
        '--------------------------------------------------------------------------
        'Muestra el formulario de progreso
        '--------------------------------------------------------------------------
        frm.Show()
        frm.Text = frmAP_Menu.ts1.Text      'Titulo del Programa
        frm.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(frm, 0, "Abriendo Archivo seleccionado")
        frm.Visible = True

        'Revisar si el proceso fue cancelado
        If gsTexto = "Progreso-Cancelar" Then GoTo pfrIMP_ContpaqW_CatCta_Err

        nReg = FreeFile()
        FileOpen(nReg, sArchivo, OpenMode.Input)

        pfw_Proceso(frm, 0.035, "Verificando Catálogo")

        '-------------------------------------------------------
        'Los registros de las cuentas
        '-------------------------------------------------------
        Dim nCtas As Long = 0   'Número de Cuentas
        dLin = 0

        ReDim aCuentas(100)

        pfw_Proceso(frm, 0.05, "Cargando Movimientos de Pólizas")

        Do While Not EOF(nReg)
            frmAP_Menu.ts2.Text = "Cargando cuentas."
            sDato = LineInput(nReg)                         'Leer una Línea 

            dLin = dLin + sDato.Length                      'Longitud de la linea  

            ' Reading moves the bar from 0.05 to 0.43 in proportion to characters read over file
            ' length. Line breaks are not counted, so it ends slightly short. For example, 5000 of
            ' 10000 gives 0.05 + 0.19 = 0.24.
            pfw_Proceso(frm, 0.05 + (0.38 * (dLin / LOF(nReg))), "Cargando Cuentas")

            ' Only lines starting with "C" are accounts; all other records are ignored.
            sLinea = Mid(sDato, 1, 1)
            If sLinea = "C" Then            'Determina si es una cuenta 
                'Desglozar los datos de Cuentas
                ReDim aCta(6)
                ' Fixed columns: Mid(sDato, 3, 20) takes characters 3 to 22.
                aCta(0) = Trim(Mid(sDato, 3, 20))           'Código
                aCta(1) = Trim(Mid(sDato, 24, 50))          'Descripción
                aCta(2) = Trim(Mid(sDato, 126, 20))         'SubCtaDe
                Dim sTipo As String = Trim(Mid(sDato, 147, 1)) 'Tipo de Cuenta
                ' If column 147 is blank, the line uses the other layout: SubCtaDe is 21
                ' characters from column 126 and the type letter is at column 168.
                If sTipo Is Nothing Or sTipo = "" Then
                    aCta(2) = Trim(Mid(sDato, 126, 21))         'SubCtaDe
                    sTipo = Trim(Mid(sDato, 168, 1))            'Tipo de Cuenta
                End If
                ' Level is always "0" on import.
                aCta(4) = "0"                               'Nivel
                aCta(5) = ""                                'Naturaleza
                aCta(6) = Trim(Mid(sDato, 208, 6))          'Grupo Cta
                ' The first letter of each pair gives "D" and the second "A". The pairs are not
                ' alphabetical by class: G/I are Gastos and H/J are Ingresos. An unlisted letter
                ' leaves aCta(3) unset and the class empty.
                Select Case sTipo
                    Case Is = "A"
                        aCta(3) = "D"
                        aCta(5) = "Activo"
                    Case Is = "B"
                        aCta(3) = "A"
                        aCta(5) = "Activo"
                    Case Is = "C"
                        aCta(3) = "D"
                        aCta(5) = "Pasivo"
                    Case Is = "D"
                        aCta(3) = "A"
                        aCta(5) = "Pasivo"
                    Case Is = "E"
                        aCta(3) = "D"
                        aCta(5) = "Capital"
                    Case Is = "F"
                        aCta(3) = "A"
                        aCta(5) = "Capital"
                    Case Is = "G"
                        aCta(3) = "D"
                        aCta(5) = "Gastos"
                    Case Is = "I"
                        aCta(3) = "A"
                        aCta(5) = "Gastos"
                    Case Is = "H"
                        aCta(3) = "D"
                        aCta(5) = "Ingresos"
                    Case Is = "J"
                        aCta(3) = "A"
                        aCta(5) = "Ingresos"
                    Case Is = "K"
                        aCta(3) = "D"
                        aCta(5) = "Cuentas de Orden"
                    Case Is = "L"
                        aCta(3) = "A"
                        aCta(5) = "Cuentas de Orden"
                    Case Is = "T"
                        aCta(3) = "D"
                        aCta(5) = "Costos"
                    Case Is = "U"
                        aCta(3) = "A"
                        aCta(5) = "Costos"
                End Select

                'Si la cuenta esta vacia
                Dim sCuenta As String = Replace(aCta(0), "0", "", 1, -1, CompareMethod.Text)
                If sCuenta <> "" Then
                    ' The format is built up across all accounts read, so it reflects the whole
                    ' file.
                    sFormato = subComparaFormato(aCta(0), sFormato, False)
                    'Cargar la cuenta
                    sDato = Join(aCta, "||")

                    If nCtas >= UBound(aCuentas, 1) Then
                        ' The array starts with 101 slots (0 to 100) and grows by ten when full.
                        ' For example, at nCtas = 100 the upper bound is 100, so it grows to
                        ' 0..110.
                        ReDim Preserve aCuentas(nCtas + 10)
                    End If
                    ' Stored layout is Código||Descripción||SubCtaDe||D/A||Nivel||class||Grupo,
                    ' with the code at index 0.
                    aCuentas(nCtas) = sDato
                    nCtas = nCtas + 1
                End If
            End If
        Loop

        pfw_Proceso(frm, 0.4, "Cerrando Catálogo")
        FileClose(nReg)
        ' Reset so the exit path does not close the file a second time.
        nReg = 0

        ' With no accounts, control falls into the handler with Err.Number 0, so the message is
        ' just this text.
        If nCtas = 0 Then
            sMsgErr = "No fue posible cargar cuentas del archivo : " & sArchivo
        Else
            ' Trims the spare slots so the array length equals the number of accounts. The XML
            ' writers take TotalCtas from this length.
            ReDim Preserve aCuentas(nCtas - 1)
            ' Success leaves "Progreso||Descargar"; every other exit leaves "Progreso||Cancelar".
            gsTexto = "Progreso||Descargar"
            frm.Close()     'Se acabó el proceso
            aCta = Nothing
            pfrIMP_ContpaqW_CatCta = False  'Fin exitoso
            Exit Function
        End If

pfrIMP_ContpaqW_CatCta_Err:
        If Err.Number Then
            sMsgErr = sMsgErr & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then sMsgErr = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(sMsgErr, vbCritical, frmAP_Menu.ts1.Text)
        If Err.Number Then Resume pfrIMP_ContpaqW_CatCta_Exit

pfrIMP_ContpaqW_CatCta_Exit:
        If nReg > 0 Then FileClose(nReg)
        gsTexto = "Progreso||Cancelar"
        frm.Close()
    End Function 'pfrIMP_ContpaqW_CatCta
End Module

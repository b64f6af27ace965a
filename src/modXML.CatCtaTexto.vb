' Imports an account catalog from a delimited text file into a string array of "||"-joined
' seven-field records, and writes a sample file in the layout the separator-based importer reads.
' Both importers follow the same path. They show a frmUTC_Proceso progress form, read the file
' line by line, filter and reshape each line, append it to a growing array, and then trim the
' array. They report success by returning False and setting the shared gsTexto to
' "Progreso||Descargar". Any runtime error or an empty result shows a message box, closes the file
' and form, sets gsTexto to "Progreso||Cancelar", and returns True.
Option Compare Text
Imports System.Xml
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Partial Module modXML


#Region "XML de importacion"

#Region "SAT IMP Catalogo Cuentas / Contaelectronica XMLSAT o IMPCS "

    ''' <summary>
    ''' Fills aCuentas with the accepted accounts and passes each one through subComparaFormato to
    ''' build sFormato. The Boolean result is inverted: True means failure or cancel, and False
    ''' means the catalog loaded.
    ''' </summary>
    Public Function pfrIMP_COI_ASCII_Delim_CatCta(ByVal sArchivo As String, ByRef aCuentas() As String, ByRef sFormato As String) As Boolean
        ''#####################################################################################################################
        ''Funcion para Importar Catalogos Contaelectronica XMLSAT o IMPCS en ASCII Delimitado
        ''#####################################################################################################################       
        On Error GoTo ErrorHandler
        pfrIMP_COI_ASCII_Delim_CatCta = True
        ' Cleared so subComparaFormato starts from nothing and only sees accounts from this file.
        sFormato = ""
        Dim nArch As Long
        Dim vDg() As String
        ''Abrimos el archivo seleccionado
        Dim sError As String = "Error al abrir el archivo seleccionado."
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        ' gsTexto is shared with the progress form; the test below skips all reading if it already
        ' holds "Progreso-Cancelar" after the form is shown.
        gsTexto = "PROCESO"
        ''#########################################################################################
        ''Abrimos para verificar que cuentas crear
        ''#########################################################################################
        Dim vCta As String
        Dim sL As String, vC() As String
        Dim nL As Long
        Dim FProceso = New frmUTC_Proceso
        FProceso.Show()
        FProceso.Text = frmAP_Menu.ts1.Text
        FProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(FProceso, 0, "Abriendo Archivo seleccionado")
        FProceso.Visible = True
        If gsTexto = "Progreso-Cancelar" Then
        Else
            nArch = FreeFile() : FileOpen(nArch, sArchivo, OpenMode.Input)
            ''Procesamos
            FProceso.lbEstado.Text = "Cargando: " & sArchivo
            pfw_Proceso(FProceso, 0.035, "Verificando Catálogo")
            Dim cr As Long
            nL = 0
            cr = 0
            ' Starts with 101 slots (0 to 100) and grows in steps of ten as needed, so small
            ' catalogs need no reallocation.
            ReDim aCuentas(100)
            pfw_Proceso(FProceso, 0.05, "Cargando Movimientos de Pólizas")
            While Not EOF(nArch)
                frmAP_Menu.ts2.Text = "Cargando cuentas."
                sL = LineInput(nArch)
                cr += sL.Length
                ' Progress runs from 0.05 to about 0.43 by characters read over file length. For
                ' example, 500 characters read from a 1000-byte file gives 0.05 + 0.38 × 0.5 =
                ' 0.24. Line breaks are not counted, so it usually stays slightly short of 0.43.
                pfw_Proceso(FProceso, 0.05 + (0.38 * (cr / LOF(nArch))), "Cargando Cuentas")
                ' Fields are split on commas outside quotes. Each field's first character is skipped
                ' by the Mid calls below.
                vC = pfDividirDelim(sL)
                ''condiciones: Debe ser A=Acumulativo o D=cuenta de Detalle  , debe ser nivel 1 al 4
                If ((Mid(vC(0), 22, 1) = "1" Or Mid(vC(0), 22, 1) = "2" Or Mid(vC(0), 22, 1) = "3" Or Mid(vC(0), 22, 1) = "4")) _
                                            And ((Mid(vC(1), 2, 1) = "A" Or Mid(vC(1), 2, 1) = "D")) Then
                    ' A line is kept only when character 22 of field 0 is a level digit from 1 to
                    ' 4 and character 2 of field 1 is A or D. A line with too few fields raises an
                    ' index error, and that aborts the whole import rather than skipping the line.
                    ReDim vDg(6)
                    'Registro
                    vDg(0) = Trim(Mid(vC(0), 2, 20))
                    ' The account is taken from characters 2 to 21 of field 0, just before the
                    ' level digit at 22, and the name from up to 40 characters of field 2. Level,
                    ' nature and the other columns get placeholder values instead of values from
                    ' the file.
                    vDg(1) = Trim(Mid(vC(2), 2, 40)) 'nombre de cta
                    vDg(2) = "0"  'nivel
                    vDg(3) = "??" 'tipo de naturaleza 
                    vDg(4) = "0"
                    ' vDg(5) is never assigned, so Join writes it as an empty field; a record
                    ' looks like "ACCT||Name||0||??||0||||0".
                    vDg(6) = "0"
                    ' Removing every "0" leaves an empty string for an all-zero or blank account,
                    ' so such accounts are dropped.
                    vCta = Replace(vDg(0), "0", "")
                    If vCta <> "" Then
                        sFormato = subComparaFormato(vDg(0), sFormato, False)
                        sL = Join(vDg, "||")
                        ' When nL reaches the upper bound, the array grows to nL + 10; for
                        ' example, at nL = 100 the bound becomes 110.
                        If nL >= UBound(aCuentas) Then ReDim Preserve aCuentas(nL + 10)
                        aCuentas(nL) = sL
                        nL += 1
                    End If
                End If
            End While
            pfw_Proceso(FProceso, 0.4, "Cerrando Catálogo")
            FileClose(nArch)
            nArch = 0
            ' Jumps to the handler with no active error, so the message is shown, Resume is
            ' skipped, and the function returns True.
            If nL = 0 Then _
                sError = "No fue posible cargar cuentas del archivo : " & sArchivo : GoTo ErrorHandler
            ' Trims the unused slots so that UBound(aCuentas) + 1 equals the number of accounts
            ' loaded.
            ReDim Preserve aCuentas(nL - 1)
            gsTexto = "Progreso||Descargar"
            FProceso.Close()
            vDg = Nothing
            pfrIMP_COI_ASCII_Delim_CatCta = False
            Exit Function
        End If
ErrorHandler:
        ' A nonzero Err.Number marks a runtime failure; otherwise the handler was reached by the
        ' empty-file jump or by a cancel.
        If Err.Number <> 0 Then
            sError &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then _
                sError = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(sError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        ' When an error is active, Resume clears it before cleanup. The caller then receives True.
        If Err.Number <> 0 Then Resume LimpiarTodo
LimpiarTodo:
        ' nArch is reset to 0 after a normal close, so this only closes a file left open by an
        ' error.
        If nArch > 0 Then FileClose(nArch)
        gsTexto = "Progreso||Cancelar"
        FProceso.Close()
    End Function
    ''' <summary>
    ''' Reads a catalog whose columns are split by sSeparador and keeps the first seven trimmed
    ''' columns of each accepted line. It uses the same True-on-failure convention and shared
    ''' gsTexto signalling as the function above.
    ''' </summary>
    Public Function pfrIMP_TXT_CatCta(ByVal sArchivo As String, ByRef aCuentas() As String, ByVal sSeparador As String, ByRef sFormato As String) As Boolean
        ''#####################################################################################################################
        ''Funcion para Importar Catalogos en TXT
        ''#####################################################################################################################       
        On Error GoTo ErrorHandler
        Dim asCta() As String
        pfrIMP_TXT_CatCta = True
        sFormato = ""
        Dim nArch As Long
        ''Abrimos el archivo seleccionado
        Dim sError As String = "Error al abrir el archivo seleccionado."
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
        gsTexto = "PROCESO"
        ''#########################################################################################
        ''Abrimos para verificar que cuentas crear
        ''#########################################################################################
        Dim sL As String, vC() As String
        Dim nL As Long
        Dim FProceso = New frmUTC_Proceso
        FProceso.Show()
        FProceso.Text = frmAP_Menu.ts1.Text
        FProceso.lbEstado.Text = "Abriendo: " & sArchivo
        pfw_Proceso(FProceso, 0, "Abriendo Archivo seleccionado")
        FProceso.Visible = True
        If gsTexto = "Progreso-Cancelar" Then
        Else
            nArch = FreeFile() : FileOpen(nArch, sArchivo, OpenMode.Input)
            ''Procesamos
            FProceso.lbEstado.Text = "Cargando: " & sArchivo
            pfw_Proceso(FProceso, 0.035, "Verificando Catálogo")
            Dim cr As Long
            nL = 0
            cr = 0
            ReDim aCuentas(100)
            pfw_Proceso(FProceso, 0.05, "Cargando Catálogo")
            While Not EOF(nArch)
                frmAP_Menu.ts2.Text = "Cargando cuentas."
                sL = LineInput(nArch)
                cr += sL.Length
                pfw_Proceso(FProceso, 0.05 + (0.38 * (cr / LOF(nArch))), "Cargando Cuentas")
                ' Lines without the separator, such as blank lines, are ignored instead of
                ' failing.
                If InStr(1, sL, sSeparador) > 0 Then
                    ReDim asCta(6)
                    ' Needs at least seven fields, because a shorter line raises an index error
                    ' that ends the import, and any columns past the seventh are ignored. For
                    ' example, with "|" as separator, "102-000|Bancos|000-000|A|1|Activo|2"
                    ' becomes "102-000||Bancos||000-000||A||1||Activo||2".
                    vC = Split(sL, sSeparador)
                    ReDim Preserve asCta(6)
                    asCta(0) = Trim(vC(0))
                    asCta(1) = Trim(vC(1))
                    asCta(2) = Trim(vC(2))
                    asCta(3) = Trim(vC(3))
                    asCta(4) = Trim(vC(4))
                    asCta(5) = Trim(vC(5))
                    asCta(6) = Trim(vC(6))
                    ' Only lines whose first column gives a nonzero result from CS_SoloNumeros are
                    ' kept.
                    If CS_SoloNumeros(asCta(0)) <> 0 Then
                        sFormato = subComparaFormato(asCta(0), sFormato, False)
                        sL = Join(asCta, "||")
                        If nL >= UBound(aCuentas) Then ReDim Preserve aCuentas(nL + 10)
                        aCuentas(nL) = sL
                        nL += 1
                    End If
                End If
            End While
            pfw_Proceso(FProceso, 0.4, "Cerrando Catálogo")
            FileClose(nArch)
            nArch = 0
            If nL = 0 Then _
                sError = "No fue posible cargar cuentas del archivo : " & sArchivo : GoTo ErrorHandler
            ' Trimmed the same way as above, so the array length matches the count loaded.
            ReDim Preserve aCuentas(nL - 1)
            gsTexto = "Progreso||Descargar"
            FProceso.Close()
            asCta = Nothing
            pfrIMP_TXT_CatCta = False
            Exit Function
        End If
ErrorHandler:
        If Err.Number <> 0 Then
            sError &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then _
                sError = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(sError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        If Err.Number <> 0 Then Resume LimpiarTodo
LimpiarTodo:
        If nArch > 0 Then FileClose(nArch)
        gsTexto = "Progreso||Cancelar"
        FProceso.Close()
    End Function

    ''' <summary>
    ''' Writes eight sample lines that use the caller's separator, so the file can be read back by
    ''' pfrIMP_TXT_CatCta with the same separator. Returns False on success and True on error.
    ''' </summary>
    Public Function pfrIMP_TXT_CatCta_Ej(ByVal sArchivo As String, ByVal sSeparador As String) As Boolean
        ''#############################################################################################
        ''Funcion para escribir un archivo de ejemplo para Importar Catalogos en TXT
        ''#####################################################################################################################       
        On Error GoTo ErrorHandler
        pfrIMP_TXT_CatCta_Ej = True
        Dim nArch As Long
        ''Abrimos el archivo seleccionado
        Dim sError As String = "Error al crear el archivo seleccionado."
        frmAP_Menu.ts2.Text = "Guardando el archivo : " & sArchivo
        Dim sL As String
        If gsTexto = "Progreso-Cancelar" Then
        Else
            ' OpenMode.Output replaces any existing file at that path.
            nArch = FreeFile() : FileOpen(nArch, sArchivo, OpenMode.Output)
            ' Column order: account, name, parent account ("000-000" for level 1), A or D, level,
            ' Activo/Pasivo, and a final code. Children such as "102-001" name their parent
            ' "102-000" in column three.
            sL = "102-000" & sSeparador & "Bancos" & sSeparador & "000-000" & sSeparador & "A" & sSeparador & "1" & sSeparador & "Activo" & sSeparador & "2"
            PrintLine(nArch, sL)
            sL = "102-001" & sSeparador & "Bancomer Cta. 12346" & sSeparador & "102-000" & sSeparador & "A" & sSeparador & "2" & sSeparador & "Activo" & sSeparador & "2.1"
            PrintLine(nArch, sL)
            sL = "103-000" & sSeparador & "Clientes" & sSeparador & "000-000" & sSeparador & "A" & sSeparador & "1" & sSeparador & "Activo" & sSeparador & "4"
            PrintLine(nArch, sL)
            sL = "103-001" & sSeparador & "Mario Ernesto Lopez" & sSeparador & "103-000" & sSeparador & "A" & sSeparador & "2" & sSeparador & "Activo" & sSeparador & "4.1"
            PrintLine(nArch, sL)
            sL = "103-002" & sSeparador & "Proveedora Contable, S. A." & sSeparador & "103-000" & sSeparador & "A" & sSeparador & "2" & sSeparador & "Activo" & sSeparador & "4.1"
            PrintLine(nArch, sL)
            sL = "201-000" & sSeparador & "Proveedores" & sSeparador & "000-000" & sSeparador & "D" & sSeparador & "1" & sSeparador & "Pasivo" & sSeparador & "37"
            PrintLine(nArch, sL)
            sL = "201-001" & sSeparador & "Proveedora de Materiales, S.A." & sSeparador & "201-000" & sSeparador & "D" & sSeparador & "2" & sSeparador & "Pasivo" & sSeparador & "37.1"
            PrintLine(nArch, sL)
            sL = "201-002" & sSeparador & "Rafael Ortiz Medina" & sSeparador & "201-000" & sSeparador & "D" & sSeparador & "2" & sSeparador & "Pasivo" & sSeparador & "37.1"
            PrintLine(nArch, sL)
            FileClose(nArch)
            nArch = 0
            ' Hands the finished file to pfw_Archivo_Abrir only after it has been closed.
            pfw_Archivo_Abrir(sArchivo)
            pfrIMP_TXT_CatCta_Ej = False
            Exit Function
        End If
ErrorHandler:
        If Err.Number <> 0 Then
            sError &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then _
                sError = "Cancelación por el Usuario del proceso de importacion"
        End If
        MsgBox(sError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
        ' No progress form exists here, so cleanup only closes the file and resets gsTexto.
        If Err.Number <> 0 Then Resume LimpiarTodo
LimpiarTodo:
        If nArch > 0 Then FileClose(nArch)
        gsTexto = "Progreso||Cancelar"
    End Function

#End Region
   
#End Region


End Module

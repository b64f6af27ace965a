Imports System.IO

Partial Module modEMA

    ''' <summary>
    ''' Returns True on failure. The SAT catalogue is rebuilt when fewer than 1070 rows have a
    ''' CodAgrup other than '-', and then checked once more.
    ''' </summary>
    Public Function pfrEMA_Verifica() As Boolean
        'Purpose:   Verifica el Catalogo de cuentas del SAT de la Empresa
        'Parameters:
        'Returns:   True = Error
        'Variables / Class / Sub / Functions Called:pfrSAT_CatalogoCuentas_130
        'Example:   If pfrEMA_Verifica() Then GoTo pfcSalir
        'Throws:
        'Dependencies: Tablas: Catalogo_SAT
        'References:
        'Modifications:
        Dim sMsg, sTabla, sSQL As String
        Dim bActualiza As Boolean
        Dim lCont As Long
        Dim dadVer As New OleDb.OleDbDataAdapter
        Dim dtsVer As New DataSet
        Dim odcmdBuilder As New OleDb.OleDbCommandBuilder
        Dim cmdVer As New OleDb.OleDbCommand

        On Error GoTo pfcError

        sMsg = "Verificando la base de datos. Error al verificar el Catalogo de cuentas del SAT. Paso 1.00"
        sTabla = "Catalogo_SAT"
        sSQL = "SELECT * FROM " & sTabla & " WHERE (CodAgrup <> '-')"
        dadVer = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        dadVer.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dadVer.Fill(dtsVer, sTabla)
        lCont = dtsVer.Tables(sTabla).Rows.Count
        ' Only rows whose CodAgrup is not '-' are counted. For example, 1069 such rows trigger the
        ' rebuild however many '-' rows exist.
        bActualiza = lCont < 1070
        dadVer.Dispose()
        dtsVer.Dispose()
        If bActualiza Then
            My.Forms.frmAP_Menu.ts2.Text = "Actualizando el Catalogo de cuentas del SAT"
            ' The table is dropped and created again, so every row in it is lost before
            ' pfrSAT_CatalogoCuentas_130 refills it. If that function returns True with no error
            ' pending, this function returns True with no message.
            sSQL = "DROP TABLE " & sTabla
            cmdVer = New OleDb.OleDbCommand(sSQL, cnnEMA)
            cmdVer.ExecuteNonQuery()
            sSQL = "CREATE TABLE " & sTabla & " (IdCtaSAT COUNTER CONSTRAINT indiceprim PRIMARY KEY, Version DOUBLE, Nivel INTEGER, CodAgrup TEXT(10), TipoCuenta TEXT(200), NombreCuenta TEXT(200), CodAgrupAnt TEXT(10))"
            cmdVer = New OleDb.OleDbCommand(sSQL, cnnEMA)
            cmdVer.ExecuteNonQuery()
            If pfrSAT_CatalogoCuentas_130() Then GoTo pfcError
        End If

        ' The rows are counted again after the rebuild, so a refill that still leaves fewer than
        ' 1070 rows is reported with the real count and returns True.
        sMsg = "Verificando la base de datos. Error al verificar el Catalogo de cuentas del SAT. Paso 1.00a"
        dtsVer = New DataSet
        sTabla = "Catalogo_SAT"
        sSQL = "SELECT * FROM " & sTabla & " WHERE (CodAgrup <> '-')"
        dadVer = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        dadVer.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dadVer.Fill(dtsVer, sTabla)
        lCont = dtsVer.Tables(sTabla).Rows.Count
        bActualiza = lCont < 1070
        dadVer.Dispose()
        dtsVer.Dispose()
        If bActualiza Then
            sMsg = "No ha sido posible realizar la actualización del Catalogo de cuentas del SAT (" & lCont & " cuentas)"
            MsgBox(sMsg, MsgBoxStyle.Critical, "Actualización de base de datos de la empresa")
            Return True
        End If

        Err.Clear()
        Application.DoEvents()
        Return False

pfcError:
        If Err.Number <> 0 Then
            sMsg = sMsg & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
            MsgBox(sMsg, MsgBoxStyle.Critical, "Actualización de base de datos de la empresa")
            Resume pfcSalir
        End If
pfcSalir:
        Return True

    End Function

    ''' <summary>
    ''' Tries CEe0000.md_, CEe0001.md_ and so on in AP_DB_Ubicacion &amp; "Empresas\", and returns
    ''' the first file name that does not exist, without the path. For example, if 0000 and 0001
    ''' exist, it returns "CEe0002.md_".
    ''' </summary>
    Public Function pfrEMA_NuevoArchivo() As String
        'Purpose:   Obtiene el siguiente nombre para el nuevo archivo de la Empresa
        'Parameters:
        'Returns:   Nombre siguiente del archivo
        'Variables / Class / Sub / Functions Called:Computer.FileSystem.FileExists
        'Example:
        'Throws:
        'Dependencies:
        'References:
        'Modifications:
        Dim sNombre, sArchivo As String
        Dim iCont As Integer

        On Error GoTo pfcError

        sNombre = "CEe0000.md_"

        iCont = 0
        sArchivo = AP_DB_Ubicacion & "Empresas\" & sNombre
        Do While My.Computer.FileSystem.FileExists(sArchivo)
            iCont = iCont + 1
            sNombre = "CEe" & Format(iCont, "0000") & ".md_"
            sArchivo = AP_DB_Ubicacion & "Empresas\" & sNombre
            ' After 10000 the loop stops and returns "CEe10001.md_" without checking it, because
            ' Format "0000" widens to five digits.
            If iCont > 10000 Then Exit Do
        Loop
        pfrEMA_NuevoArchivo = sNombre

        Exit Function

' On error, the last name built is returned whether or not it was checked.
pfcError:
        MsgBox("Error al generar el nombre del nuevo archivo de base de datos" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Empresas")
        pfrEMA_NuevoArchivo = sNombre

    End Function

    ''' <summary>
    ''' Tries Emp0000, Emp0001 and so on in AP_DB_Ubicacion &amp; "Empresas\", and returns the first
    ''' folder name that does not exist, using the same 10000 limit.
    ''' </summary>
    Public Function pfrEMA_NuevaCarpeta() As String
        'Purpose:   Obtiene el siguiente nombre para la nueva carpeta de la Empresa
        'Parameters:
        'Returns:   Nombre siguiente de la carpeta
        'Variables / Class / Sub / Functions Called:Computer.FileSystem.DirectoryExists
        'Example:
        'Throws:
        'Dependencies:
        'References:
        'Modifications:
        Dim sCarpeta, sDirectorio As String
        Dim iCont As Integer

        On Error GoTo pfcError

        sCarpeta = "Emp0000"

        iCont = 0
        sDirectorio = AP_DB_Ubicacion & "Empresas\" & sCarpeta
        Do While My.Computer.FileSystem.DirectoryExists(sDirectorio)
            iCont = iCont + 1
            sCarpeta = "Emp" & Format(iCont, "0000")
            sDirectorio = AP_DB_Ubicacion & "Empresas\" & sCarpeta
            If iCont > 10000 Then Exit Do
        Loop
        pfrEMA_NuevaCarpeta = sCarpeta

        Exit Function

pfcError:
        MsgBox("Error al generar el nombre del nuevo archivo de base de datos" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Empresas")
        pfrEMA_NuevaCarpeta = sCarpeta

    End Function

    ''' <summary>
    ''' Returns True on cancel or error. The folder dialog starts at the saved Ubic_Resp, or at
    ''' AP_Ubicacion\Respaldos\Contabilidad\ when none is saved.
    ''' </summary>
    Public Function pfrEMA_Respalda_Empresa(sCarpeta As String, aArchivos() As String, sRFC As String, ByRef sCarpetaResp As String) As Boolean
        'Purpose:   Realiza el respaldo de la Empresa seleccionada
        'Parameters: (R) T - Carpeta de la empresa, (R) A - Arreglo de archivos, (R) T - RFC, (R) T - Carpeta del respaldo
        'Returns:   True = Error
        'Variables / Class / Sub / Functions Called:FolderBrowserDialog, pfaUbic, pfwPath_DirVerif, Computer.FileSystem.DirectoryExists, Computer.FileSystem.CopyFile
        'Example:   If pfrEMA_Respalda_Empresa(sCarpeta, aArchivos, "XAXX010101000", sCarpetaResp) Then GoTo pfcSalir
        'Throws:
        'Dependencies:
        'References:
        'Modifications:
        Dim oSvFD As New FolderBrowserDialog
        Dim sCarpetaResp2, sArch1, sArch2 As String
        Dim iCont As Integer

        On Error GoTo pfcError

        oSvFD.Description = "Selecciona la carpeta para crear el respaldo"
        oSvFD.ShowNewFolderButton = True
        sCarpetaResp2 = ""
        pfaUbic("Ubic_Resp", sCarpetaResp2, False)
        If sCarpetaResp2 = "" Then
            sCarpetaResp2 = Path.Combine(AP_Ubicacion, "Respaldos\Contabilidad\")
        End If
        oSvFD.SelectedPath = sCarpetaResp2
        If oSvFD.ShowDialog <> DialogResult.OK Then Return True

        sCarpetaResp2 = oSvFD.SelectedPath
        If sCarpetaResp2 = "" Then Return True

        ' The chosen folder is saved as Ubic_Resp before any file is copied.
        pfaUbic("Ubic_Resp", sCarpetaResp2, True)
        pfwPath_DirVerif(sCarpetaResp2)

        sCarpetaResp2 = Path.Combine(sCarpetaResp2, sRFC & "_" & pffFecha(Now(), "FSA", True) & "\")
        ' The subfolder is RFC, "_" and a timestamp. An existing folder with that name stops the
        ' backup instead of mixing two backups in one folder.
        If My.Computer.FileSystem.DirectoryExists(sCarpetaResp2) Then
            MsgBox("Error al generar el respaldo, el directorio destino ya existe" & vbCrLf &
                   "Directorio: " & sCarpetaResp2, MsgBoxStyle.Critical, "Respaldo de Empresas")
            Return True
        End If

        My.Computer.FileSystem.CreateDirectory(sCarpetaResp2)

        'Procesa el respaldo
        sCarpetaResp = sCarpetaResp2
        ' sCarpetaResp is already set, so the caller receives the new folder even if a copy fails
        ' partway through. The target folder is new, so only a duplicate name in aArchivos makes
        ' CopyFile find an existing file and fail.
        For iCont = 0 To aArchivos.GetUpperBound(0)
            sArch1 = Path.Combine(sCarpeta, aArchivos(iCont))
            sArch2 = Path.Combine(sCarpetaResp2, aArchivos(iCont))
            My.Computer.FileSystem.CopyFile(sArch1, sArch2)
        Next

        Return False

pfcError:
        MsgBox("Error al generar el respaldo de la empresa" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Respaldo de Empresas")
        Resume pfcSalir
pfcSalir:
        Return True

    End Function

    ''' <summary>
    ''' The suggested name is the file name without its extension plus "_" and a timestamp. An
    ''' existing target is refused, never overwritten. Returns True on cancel or error.
    ''' </summary>
    Public Function pfrEMA_Respalda(sArchivo As String) As Boolean
        'Purpose:   Realiza el respaldo de la Empresa seleccionada
        'Parameters: (R) T - Archivo a respaldar
        'Returns:   True = Error
        'Variables / Class / Sub / Functions Called:pfwPath_Archivo, pfaUbic, pfwPath_DirVerif, My.Computer.FileSystem.FileExists
        'Example: If pfrEMA_Respalda("RFC_20060630213700.md_") = True Then GoTo pfcSalir
        'Throws: 
        'Dependencies:
        'References:
        'Modifications:
        Dim sUbicResp, sNombre As String
        Dim oSvFD As New SaveFileDialog

        On Error GoTo pfcError

        If Not My.Computer.FileSystem.FileExists(sArchivo) Then
            MsgBox("El archivo de la empresa no existe" & vbCrLf &
                   "Archivo: " & sArchivo, MsgBoxStyle.Critical, "Respaldo de la empresa")
            Return True
        End If

        'Define el nombre del archivo y la ubicación
        sNombre = pfwPath_Archivo(sArchivo, True)
        ' Mid is 1-based while LastIndexOf is 0-based, so this keeps everything before the last
        ' dot. For example, "CEe0003.md_" has its dot at index 7, and Mid(...,1,7) gives
        ' "CEe0003". A name with no dot gives -1, Mid raises an error, and the handler runs.
        sNombre = Mid(sNombre, 1, sNombre.LastIndexOf("."c))
        sNombre = sNombre & "_" & pffFecha(Now(), "FSA", True)

        With oSvFD
            .Title = "ZenroRel"
            .DefaultExt = "md_"
            .Filter = "Archivos de respaldos|CEe*.md*;CEr*.md*"
            .FileName = sNombre
            .CheckFileExists = False
            .CheckPathExists = False
            sUbicResp = ""
            pfaUbic("Ubic_Resp", sUbicResp, False)
            .InitialDirectory = sUbicResp
            If .ShowDialog() <> DialogResult.OK Then Return True
        End With

        sNombre = oSvFD.FileName

        'Verifica si el archivo existe
        If My.Computer.FileSystem.FileExists(sNombre) Then
            MsgBox("El archivo ya existe, debe de eliminar el archivo existente antes de crear un nuevo respaldo", MsgBoxStyle.Critical, "Respaldo de Empresas")
            Return True
        End If

        'Realiza el respaldo
        sUbicResp = pfwPath_Dir(sNombre)
        pfaUbic("Ubic_Resp", sUbicResp, True)
        pfwPath_DirVerif(sUbicResp)
        My.Computer.FileSystem.CopyFile(sArchivo, sNombre)

        Return False

pfcError:
        MsgBox("Error al generar el respaldo de la empresa" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Respaldo de Empresas")
        Return True

    End Function

    ''' <summary>
    ''' Returns True on cancel or error. An open company and no other open screen are required
    ''' before the backup file is picked.
    ''' </summary>
    Public Function pfrEMA_Recuepra() As Boolean
        'Purpose:   Recupera el respaldo de la Empresa actual
        'Parameters:  
        'Returns:   True = Error
        'Variables / Class / Sub / Functions Called:pfrEMA_Cerrar, pfrSEM_Abrir, My.Computer.FileSystem.FileExists
        'Example: If pfrEMA_Recuepra() = True Then GoTo pfcSalir
        'Throws: 
        'Dependencies: Tablas: Empresa, DatosGenerales
        'References:
        'Modifications:
        Dim sMsg, sArchivo, sArchivoUs, sArchivoResp As String
        Dim cnnRECEMA As OleDb.OleDbConnection
        Dim sSQL As String
        Dim dadRECEMA_D1 As OleDb.OleDbDataAdapter
        Dim dtsRECEMA_D1 As DataSet
        Dim dadRECEMA_D2 As OleDb.OleDbDataAdapter
        Dim dtsRECEMA_D2 As DataSet
        Dim drwRECEMA_D1, drwRECEMA_D2 As DataRow
        Dim sGUID As String
        Dim sPregunta As String

        On Error GoTo pfcError

        'Valida si la base de datos de la Empresa actual existe.
        If AP_DBg_EMA = "" Or AP_DBu_EMA = "" Then Return True

        'Realiza el respaldo de la Empresa
        sMsg = "Error al seleccionar el archivo a recuperar"
        sArchivo = AP_DBu_EMA
        sArchivoUs = AP_DBus_EMA
        If Not My.Computer.FileSystem.FileExists(sArchivo) Then
            MsgBox("El archivo de la empresa no existe" & vbCrLf &
                   "Archivo: " & sArchivo, MsgBoxStyle.Critical, "Recupera respaldo de la empresa")
            Return True
        End If

        'Si es llamado desde otra pantalla...
        If Application.OpenForms.Count > 1 Then
            sMsg = "Para poder recuperar el respaldo de la empresa es necesario que todos las pantallas se encuentren cerradas"
            GoTo pfcError
        End If

        'Solicita el archivo de respaldo a recuperar
        Dim oSvFD As New OpenFileDialog
        With oSvFD
            .Title = "ZenroRel"
            .DefaultExt = "md*"
            .Filter = "Archivos de respaldos|CEe*.md*;CEr*.md*"
            .FileName = ""
            .CheckFileExists = True
            .CheckPathExists = True
            sSQL = ""
            pfaUbic("Ubic_Resp", sSQL, False)
            .InitialDirectory = sSQL
            If .ShowDialog() <> DialogResult.OK Then Return True
        End With

        sArchivoResp = oSvFD.FileName
        'Valida si existe el archivo
        If Not My.Computer.FileSystem.FileExists(sArchivoResp) Then
            MsgBox("El archivo del respaldo no existe" & vbCrLf &
                   "Archivo: " & sArchivoResp, MsgBoxStyle.Critical, "Recupera respaldo de la empresa")
            Return True
        End If

        sSQL = pfwPath_Dir(sArchivoResp)
        pfaUbic("Ubic_Resp", sSQL, True)

        'Verifica el archivo de respaldo de la Empresa contra la Empresa actual.
        'Acceso a base de datos
        cnnRECEMA = New OleDb.OleDbConnection
        sSQL = "Provider=Microsoft.Jet.OLEDB.4.0;"
        sSQL += "Data Source=" & sArchivoResp & ";"
        sSQL += "Persist Security Info=False;"
        sSQL += "Jet OLEDB:System database=System.MDW;"
        sSQL += "Jet OLEDB:Database Password=<DATABASE_PASSWORD>"
        cnnRECEMA.ConnectionString = sSQL
        ' The backup is read through its own connection and closed before the current company is
        ' closed.
        cnnRECEMA.Open()

        sMsg = "Error al verificar datos de la empresa"
        'Consulta, registro de la Empresa a editar.
        sSQL = "SELECT * FROM Empresa"
        dadRECEMA_D1 = New OleDb.OleDbDataAdapter(sSQL, cnnRECEMA)
        dadRECEMA_D1.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dtsRECEMA_D1 = New DataSet
        dadRECEMA_D1.Fill(dtsRECEMA_D1, "Empresa")

        'Consulta, registro de la Empresa a editar.
        sSQL = "SELECT * FROM DatosGenerales"
        dadRECEMA_D2 = New OleDb.OleDbDataAdapter(sSQL, cnnRECEMA)
        dadRECEMA_D2.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dtsRECEMA_D2 = New DataSet
        dadRECEMA_D2.Fill(dtsRECEMA_D2, "DatosGenerales")

        If dtsRECEMA_D1.Tables("Empresa").Rows.Count < 1 Or
            dtsRECEMA_D2.Tables("DatosGenerales").Rows.Count < 1 Then
            sMsg = "No se puede localizar los datos de empresa seleccionada"
            dadRECEMA_D2.Dispose()
            dadRECEMA_D1.Dispose()
            cnnRECEMA.Close()
            GoTo pfcError

        Else
            ' Find(1) looks up primary key 1, which exists in the DataTable only because of
            ' AddWithKey. If there is no such row, the Item access raises an error that goes to
            ' pfcError. Version must equal 1 and Actualiza must not be above 1.82 before the
            ' backup is compared with the open company.
            drwRECEMA_D2 = dtsRECEMA_D2.Tables("DatosGenerales").Rows.Find(1)

            sGUID = drwRECEMA_D2.Item("GUID_EMS").ToString

            'Valida la version 
            If drwRECEMA_D2.Item("Version") <> 1 Then
                sMsg = "La base de datos de la Empresa no pertenece a la versión actual de ZenroRel, Favor de Verificar..."
                dadRECEMA_D2.Dispose()
                dadRECEMA_D1.Dispose()
                cnnRECEMA.Close()
                GoTo pfcError

            ElseIf drwRECEMA_D2.Item("Actualiza") > 1.82 Then
                sMsg = "La base de datos de la Empresa tiene una actualización mayor que la existente en esta versión, deberá bajar una nueva actualización del programa ZenroRel para poder abrir este archivo"
                dadRECEMA_D2.Dispose()
                dadRECEMA_D1.Dispose()
                cnnRECEMA.Close()
                GoTo pfcError

            Else
                'Valida el mismo archivo, compara con el archivo de la Empresa, si no es el mismo archivo cierra y termina.
                drwRECEMA_D1 = dtsRECEMA_D1.Tables("Empresa").Rows.Find(1)
                ' GUID_EMS must match the open company's AP_DBg_EMA, and then EjercicioAct must
                ' equal AP_Ejercicio. Only a backup of the same company and year gets past these
                ' checks.
                If drwRECEMA_D2.Item("GUID_EMS") <> AP_DBg_EMA Then
                    sMsg = "El respaldo no corresponde con la empresa actual, respaldo de la empresa: " &
                            drwRECEMA_D1.Item("NombreEmp")
                    dadRECEMA_D2.Dispose()
                    dadRECEMA_D1.Dispose()
                    cnnRECEMA.Close()
                    GoTo pfcError
                End If

                If drwRECEMA_D1.Item("EjercicioAct") <> AP_Ejercicio Then
                    sMsg = "El ejercicio no corresponde con el de la empresa actual, ejercicio de la empresa de resapaldo: " &
                            drwRECEMA_D1.Item("EjercicioAct")
                    dadRECEMA_D2.Dispose()
                    dadRECEMA_D1.Dispose()
                    cnnRECEMA.Close()
                    GoTo pfcError
                End If

                ' The year read from the backup is passed to pfrSEM_Abrir when the restored file
                ' is reopened.
                Dim lIEjer As Long = CLng(drwRECEMA_D1.Item("EjercicioAct"))
                Dim datFecha As Date = CDate(drwRECEMA_D2.Item("FechaResplado"))

                sPregunta = "¿ Desea recuperar el respaldo de la empresa: '" & drwRECEMA_D1.Item("NombreEmp") & "' este respaldo es de la fehca: " &
                    pffFecha(datFecha, "FSLHC", True) & "?"
                If MsgBox(sPregunta, MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Recupera respaldo") <> MsgBoxResult.Yes Then
                    dadRECEMA_D2.Dispose()
                    dadRECEMA_D1.Dispose()
                    cnnRECEMA.Close()
                    Return True
                End If

                'Cierra la conexion temporal
                dadRECEMA_D2.Dispose()
                dadRECEMA_D1.Dispose()
                cnnRECEMA.Close()
                cnnRECEMA = Nothing

                'Cierra la Empresa actual.
                If pfrEMA_Cerrar(False, "-") Then Return True

                'Organiza los archivos...
                sMsg = "Error al generar el respaldo de la empresa actual"
                'Crea el archivo de respaldo 
                Dim sResp, sExt As String

                ' The current file is moved, not copied, into Respaldos\Sistema\Resp\ under its
                ' base name plus "_", an FLA timestamp and ".md_". If that name is taken, the
                ' suffixes "_0", "_1" up to "_101" are tried. If the last one is also taken, the
                ' restore stops before the move.
                sResp = pfwPath_DirFuente(AP_Ubicacion)
                sResp = sResp & "Respaldos\Sistema\Resp\"
                pfwPath_DirVerif(sResp)

                sResp = sResp & pfwPath_Archivo(sArchivo, True)
                sResp = Mid(sResp, 1, sResp.LastIndexOf("."c))
                sExt = sResp & "_" & pffFecha(Now(), "FLA", True) & ".md_"

                'Verifica si existe el archivo en la carpeta de respaldos.
                If My.Computer.FileSystem.FileExists(sExt) Then
                    Dim iCont As Integer = 0
                    sExt = sResp & "_" & pffFecha(Now(), "FLA", True) & "_" &
                           Format(iCont, "0") & ".md_"
                    Do While My.Computer.FileSystem.FileExists(sExt)
                        iCont = iCont + 1
                        sExt = sResp & "_" & pffFecha(Now(), "FLA", True) & "_" &
                               Format(iCont, "0") & ".md_"
                        If iCont > 100 Then Exit Do
                    Loop
                End If

                'Verifica si el nombre existe...
                If My.Computer.FileSystem.FileExists(sExt) Then
                    ' The restore stops here before the current file is touched, but the company
                    ' has already been closed by pfrEMA_Cerrar.
                    sMsg = "No ha sido posible respaldar el archivo actual de la empresa"
                    GoTo pfcError
                End If

                'Mueve el archivo actual
                My.Computer.FileSystem.MoveFile(sArchivo, sExt)

                '# NOTA: Cuando se esta ejecutando ZenroRel y se carga el respaldo desde CEUtileriasEMA.exe
                'El programa de ZenroRel se cierra y derrepente tiene que tomar unos segundos en soltar
                'los archivos del respaldo.
                'Carga el archivo de respaldo en la Empresa

                'Inicia el proceso para recuperar el archivo de respaldo, realiza 2 intentos
                On Error Resume Next
                ' From here errors no longer jump to pfcError; each FileCopy is checked through
                ' Err.Number instead. The current file has already been moved away, so the copy
                ' writes to a free path. If the first attempt fails, a second attempt is made only
                ' when nothing exists at sArchivo, because the backup files may be released only a
                ' few seconds later, as the note above explains.
                sMsg = "Error al cargar el respaldo de la empresa actual"
                FileCopy(sArchivoResp, sArchivo)
                If Err.Number <> 0 Then
                    sMsg = sMsg & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
                    Err.Clear()

                    If Not My.Computer.FileSystem.FileExists(sArchivo) Then
                        'Error que ocured 
                        Threading.Thread.Sleep(3000)
                        FileCopy(sArchivoResp, sArchivo)
                        If Err.Number = 0 Then
                            MsgBox("Respaldo recuperado con éxito", MsgBoxStyle.Information, "Recupera respaldo de la empresa")
                            pfrSEM_Abrir(sArchivoUs, "", "", lIEjer, "", False, False, True, sArchivo, "", "", False, 0, 0, 0)
                            Return False
                        End If
                    End If

                    'Regresa el archivo actual de la empresa
                    Err.Clear()
                    My.Computer.FileSystem.MoveFile(sExt, sArchivo, True)

                Else
                    MsgBox("Respaldo recuperado con éxito", MsgBoxStyle.Information, "Recupera respaldo de la empresa")
                    pfrSEM_Abrir(sArchivoUs, "", "", lIEjer, "", False, False, True, sArchivo, "", "", False, 0, 0, 0)
                    Return False
                End If

            End If
        End If

' This handler is reached both by GoTo with sMsg already set and by runtime errors. Resume runs
' only when an error is pending, because Resume without an active error raises an error of its
' own.
pfcError:
        If Err.Number <> 0 Then sMsg = sMsg & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information, "Recupera respaldo de la empresa")
        If cnnRECEMA IsNot Nothing Then cnnRECEMA.Close()
        If Err.Number <> 0 Then Resume pfcSalir
pfcSalir:
        Return True

    End Function

    ''' <summary>
    ''' The row is removed from the Empresas registry first, and only then is the file optionally
    ''' moved aside. The function returns True when no row was removed or an error occurred. It
    ''' returns False once the row is deleted, including when the file is missing or the user keeps
    ''' it.
    ''' </summary>
    Public Function pfrEMA_Eliminar(sArchivo As String, sNomEmp As String, sCarpeta As String) As Boolean
        'Purpose:   Elimina el archivo de la Empresa
        'Parameters: (R) T - Archivo, (R) T - Nombre de la empresa, (R) T - Carpeta donde se encuentra el archivo de la empresa
        'Returns:   False = No proceso, True = Proceso
        'Variables / Class / Sub / Functions Called:pfrEMS_Abrir,Computer.FileSystem.FileExists,pfw_Archivo_Eliminar
        'Example: 
        'Throws:
        'Dependencies:Tablas:Empresas
        'References:
        'Modifications:
        Dim cnnSEM As OleDb.OleDbConnection
        Dim dadEmp As OleDb.OleDbDataAdapter
        Dim dtsEmp As DataSet
        Dim drwEmp() As DataRow
        Dim sSQL As String
        Dim odcmdBuilder As OleDb.OleDbCommandBuilder

        On Error GoTo pfcError

        cnnSEM = New OleDb.OleDbConnection()
        If pfrEMS_Abrir(cnnSEM) Then Return True

        sSQL = "SELECT * FROM Empresas"
        dadEmp = New OleDb.OleDbDataAdapter(sSQL, cnnSEM)
        dadEmp.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dtsEmp = New DataSet
        dadEmp.Fill(dtsEmp, "Empresas")
        ' An empty or "-" name matches rows whose NomEmpresa is Null. Quotes are doubled for the
        ' DataTable.Select expression. Only the first matching row is deleted.
        If Not String.IsNullOrEmpty(sNomEmp) And sNomEmp <> "-" Then
            sSQL = "NomEmpresa='" & Replace(sNomEmp, "'", "''") & "' AND ArchEmp='" & Replace(sArchivo, "'", "''") & "'"
        Else
            sSQL = "NomEmpresa is Null AND ArchEmp='" & Replace(sArchivo, "'", "''") & "'"
        End If
        drwEmp = dtsEmp.Tables("Empresas").Select(sSQL)
        ' The command builder creates the DELETE used by Update from the key that AddWithKey
        ' loaded.
        odcmdBuilder = New OleDb.OleDbCommandBuilder(dadEmp)
        If drwEmp.Count > 0 Then
            drwEmp(0).Delete()
            dadEmp.Update(dtsEmp, "Empresas")
            dtsEmp.AcceptChanges()
        Else
            MsgBox("No ha sido posible localizar el archivo seleccionado", MsgBoxStyle.Critical, "Eliminar Empresa")
            cnnSEM.Close()
            Return True
        End If

        dadEmp.Dispose()
        dtsEmp.Dispose()
        drwEmp = Nothing

        'Cierra la conexion de SEM
        cnnSEM.Close()

        'Verifica si existe el archivo
        'Define el nombre del archivo y la ubicación
        sArchivo = AP_DB_Ubicacion & "Empresas\" & sCarpeta & "\" & sArchivo
        If Not My.Computer.FileSystem.FileExists(sArchivo) Then
            MsgBox("La empresa ha sido eliminada de la selección de empresas." & vbCrLf &
                   "No ha sido posible localizar el archivo de la empresa", MsgBoxStyle.Information, "Eliminar Empresa")
            Return False
        End If

        If MsgBox("La empresa ha sido eliminada de la selección de empresas." & vbCrLf &
               "¿ Desea eliminar el archivo de la empresa ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Eliminar Empresa") <> MsgBoxResult.Yes Then
            Return False
        End If

        Dim sResp, sExt As String

        ' The backup name is built as in pfrEMA_Recuepra. When a free name is found, the file is
        ' moved there and kept. When all 101 suffixes are taken, the file is deleted through
        ' pfw_Archivo_Eliminar instead.
        sResp = pfwPath_DirFuente(AP_Ubicacion)
        sResp = sResp & "Respaldos\Sistema\Resp\"
        pfwPath_DirVerif(sResp)

        sResp = sResp & pfwPath_Archivo(sArchivo, True)
        sResp = Mid(sResp, 1, sResp.LastIndexOf("."c))
        sExt = sResp & "_" & pffFecha(Now(), "FLA", True) & ".md_"

        'Verifica si existe el archivo, en la carpeta de los respaldos.
        If My.Computer.FileSystem.FileExists(sExt) Then
            Dim iCont As Integer = 0
            sExt = sResp & "_" & pffFecha(Now(), "FLA", True) & "_" &
                   Format(iCont, "0") & ".md_"
            Do While My.Computer.FileSystem.FileExists(sExt)
                iCont = iCont + 1
                sExt = sResp & "_" & pffFecha(Now(), "FLA", True) & "_" &
                       Format(iCont, "0") & ".md_"
                If iCont > 100 Then Exit Do
            Loop
        End If

        'Elimina el archivo de la empresa
        If My.Computer.FileSystem.FileExists(sExt) Then
            pfw_Archivo_Eliminar(sArchivo)
        Else
            My.Computer.FileSystem.MoveFile(sArchivo, sExt)
        End If

        Return False

pfcError:
        If cnnSEM IsNot Nothing Then cnnSEM.Close()
        MsgBox("Error al eliminar la empresa" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Empresa")
        Return True

    End Function

    ''' <summary>
    ''' Every X in AP_CCF_Txt, in either case, becomes 0; for example "XXX-XX" becomes "000-00".
    ''' "Formato Libre" becomes "0". Always returns True.
    ''' </summary>
    Public Function pfrEMA_CC_Formato() As Boolean
        'Purpose:   Convierte la cuenta contable en expresión Númerica.
        'Parameters: 
        'Returns:   True
        'Variables / Class / Sub / Functions Called:
        'Example:   pfrEMA_CC_Formato()
        'Throws:
        'Dependencies:
        'References:
        'Modifications:
        Dim sFrmt As String

        sFrmt = AP_CCF_Txt
        If sFrmt = "Formato Libre" Then
            sFrmt = "0"
        Else
            sFrmt = Replace(sFrmt, "X", "0", 1, -1, CompareMethod.Text)
        End If
        AP_CC_Formato = sFrmt

        Return True

    End Function

End Module

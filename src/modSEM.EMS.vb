Partial Module modSEM
    ''' <summary>
    ''' Opens the company registry CEems.md_ (table Empresas, system settings EM_Config and the
    ''' default charts CC_F01/CC_F04) on cnn. It lives in the data folder AP_DB_Ubicacion, beside
    ''' Empresas\, so every terminal sharing the data sees the same list; a missing one is copied
    ''' from the template in AP_Ubicacion. Returns False when open and True on failure.
    ''' </summary>
    Public Function pfrEMS_Abrir(ByRef cnn As OleDb.OleDbConnection) As Boolean
        On Error GoTo L0
        Dim sMsg As String = "Error al abrir los datos de la selección de empresas"
        Dim sArchivo As String = AP_DB_Ubicacion & "CEems.md_"
        If Not My.Computer.FileSystem.FileExists(sArchivo) Then
            If Not My.Computer.FileSystem.FileExists(AP_Ubicacion & "CEems.md_") Then
                sMsg = "No se puede localizar el archivo base de la selección de empresas" & vbCrLf & AP_Ubicacion & "CEems.md_"
                GoTo L0
            End If
            pfwPath_DirVerif(AP_DB_Ubicacion)
            FileCopy(AP_Ubicacion & "CEems.md_", sArchivo)
        End If
        If (GetAttr(sArchivo) And FileAttribute.ReadOnly) Then SetAttr(sArchivo, FileAttribute.Normal)

        If cnn Is Nothing Then cnn = New OleDb.OleDbConnection
        If cnn.State <> ConnectionState.Closed Then cnn.Close()
        Dim sSql As String = "Provider=Microsoft.Jet.OLEDB.4.0;"
        sSql += "Data Source=" & sArchivo & ";"
        sSql += "Persist Security Info=False;"
        sSql += "Jet OLEDB:System database=System.MDW;"
        sSql += "Jet OLEDB:Database Password=<EMS_DB_PASSWORD>"
        cnn.ConnectionString = sSql
        cnn.Open()
        Return False
L0:
        If Err.Number <> 0 Then sMsg &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Critical, "Selección de empresas")
        Return True
    End Function

    ''' <summary>
    ''' The registry rows for the selection grid, table "Empresas", or Nothing on error. In education
    ''' mode a student (type above 100) sees his own companies and a teacher (100) those of his
    ''' subjects; lIdMateria and lIdAlumno narrow the list when not 0. boTodas lists every row.
    ''' </summary>
    Public Function pfrEMS_DataSet(boTodas As Boolean, lTipoUsuario As Long, lIdAlumno As Long, lIdMateria As Long) As DataSet
        On Error GoTo L0
        Dim cnnEMS As New OleDb.OleDbConnection
        If pfrEMS_Abrir(cnnEMS) Then Return Nothing
        Dim sFiltro As String = ""
        Dim aValores As New List(Of Long)
        If AP_EsEducacion And Not boTodas Then
            If lTipoUsuario > 100 Then
                sFiltro = " AND Empresas.IdUsuario = ?" : aValores.Add(IdUsuarioAct)
            ElseIf lTipoUsuario = 100 Then
                sFiltro = " AND (Empresas.IdMaestro = ? OR Empresas.IdUsuario = ?)" : aValores.AddRange({IdUsuarioAct, IdUsuarioAct})
            End If
            If lIdMateria > 0 Then sFiltro &= " AND Empresas.IdMateria = ?" : aValores.Add(lIdMateria)
            If lIdAlumno > 0 Then sFiltro &= " AND Empresas.IdUsuario = ?" : aValores.Add(lIdAlumno)
        End If
        Dim sSql As String = "SELECT * FROM Empresas WHERE (Empresas.IdEmp > 0" & sFiltro & ") ORDER BY Empresas.NomEmpresa"
        Dim adapter As New OleDb.OleDbDataAdapter(sSql, cnnEMS)
        For Each lValor As Long In aValores
            adapter.SelectCommand.Parameters.AddWithValue("?", lValor)
        Next
        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds As New DataSet
        adapter.Fill(ds, "Empresas")
        adapter.Dispose()
        If AP_EsEducacion Then
            ' The subject and student names shown in the education grid.
            ds.Tables("Empresas").Columns.Add("Materia", GetType(String))
            ds.Tables("Empresas").Columns.Add("Alumno", GetType(String))
            Dim dsNom As New DataSet
            adapter = New OleDb.OleDbDataAdapter("SELECT IdMateria, Nombre FROM Materias", cnnEMS)
            adapter.Fill(dsNom, "Materias")
            adapter.Dispose()
            adapter = New OleDb.OleDbDataAdapter("SELECT IdUsuario, NomUsuario FROM Usuarios", cnnEMS)
            adapter.Fill(dsNom, "Usuarios")
            adapter.Dispose()
            For Each r As DataRow In ds.Tables("Empresas").Rows
                Dim aM() As DataRow = dsNom.Tables("Materias").Select("IdMateria = " & CLng(If(IsDBNull(r("IdMateria")), 0, r("IdMateria"))))
                If aM.Length > 0 Then r("Materia") = aM(0)("Nombre")
                Dim aU() As DataRow = dsNom.Tables("Usuarios").Select("IdUsuario = " & CLng(If(IsDBNull(r("IdUsuario")), 0, r("IdUsuario"))))
                If aU.Length > 0 Then r("Alumno") = aU(0)("NomUsuario")
            Next
            ds.AcceptChanges()
            dsNom.Dispose()
        End If
        cnnEMS.Close()
        Return ds
L0:
        MsgBox("Error al cargar los datos de la selección de empresas" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Selección de empresas")
        Return Nothing
    End Function

    ''' <summary>
    ''' System-level twin of pfrEM_Config: the value stored under sCampo in the registry's
    ''' EM_Config table, or "" when absent.
    ''' </summary>
    Public Function pfrEMS_Config(sCampo As String) As String
        On Error GoTo L0
        Dim cnnEMS As New OleDb.OleDbConnection
        If pfrEMS_Abrir(cnnEMS) Then Return ""
        Dim adptr As New OleDb.OleDbDataAdapter("SELECT * FROM EM_Config WHERE (EM_Config = ?)", cnnEMS)
        adptr.SelectCommand.Parameters.AddWithValue("EM_Config", If(sCampo, ""))
        adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dst As New DataSet
        adptr.Fill(dst, "EM_Config")
        Dim sValor As String = ""
        If dst.Tables("EM_Config").Rows.Count > 0 AndAlso Not IsDBNull(dst.Tables("EM_Config").Rows(0)("EM_CValor")) Then
            sValor = dst.Tables("EM_Config").Rows(0)("EM_CValor")
        End If
        adptr.Dispose()
        dst.Dispose()
        cnnEMS.Close()
        Return sValor
L0:
        MsgBox("Error al verificar datos de la configuración del sistema" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Information, "Configuración del sistema")
        Return ""
    End Function

    ''' <summary>
    ''' Saves sValor under sCampo in the registry's EM_Config, adding the key when missing.
    ''' Returns False when saved and True on error.
    ''' </summary>
    Public Function pfrEMS_Config_Guardar(sCampo As String, sValor As String) As Boolean
        On Error GoTo L0
        Dim cnnEMS As New OleDb.OleDbConnection
        If pfrEMS_Abrir(cnnEMS) Then Return True
        Dim adptr As New OleDb.OleDbDataAdapter("SELECT * FROM EM_Config WHERE (EM_Config = ?)", cnnEMS)
        adptr.SelectCommand.Parameters.AddWithValue("EM_Config", If(sCampo, ""))
        adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dst As New DataSet
        adptr.Fill(dst, "EM_Config")
        Dim cb As New OleDb.OleDbCommandBuilder(adptr)
        Dim dr As DataRow
        If dst.Tables("EM_Config").Rows.Count > 0 Then
            dr = dst.Tables("EM_Config").Rows(0)
        Else
            dr = dst.Tables("EM_Config").NewRow
            dr("EM_Config") = sCampo
            dst.Tables("EM_Config").Rows.Add(dr)
        End If
        dr("EM_CValor") = sValor
        adptr.Update(dst, "EM_Config")
        dst.AcceptChanges()
        adptr.Dispose()
        dst.Dispose()
        cnnEMS.Close()
        Return False
L0:
        MsgBox("Error al guardar datos de la configuración del sistema" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Information, "Configuración del sistema")
        Return True
    End Function

    ''' <summary>
    ''' Loads default chart sTabla (CC_F01 predefined, CC_F04 SAT-based; Catalogo_Cuentas columns)
    ''' from the registry into ds.Tables(sTabla), in IdCta order. Returns False when loaded and True
    ''' on error.
    ''' </summary>
    Public Function pfrEMS_CC_DataSet(ByRef da As OleDb.OleDbDataAdapter, ByRef ds As DataSet, sTabla As String) As Boolean
        On Error GoTo L0
        Dim cnnEMS As New OleDb.OleDbConnection
        If pfrEMS_Abrir(cnnEMS) Then Return True
        da = New OleDb.OleDbDataAdapter("SELECT * FROM " & sTabla & " ORDER BY IdCta", cnnEMS)
        da.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds = New DataSet
        da.Fill(ds, sTabla)
        cnnEMS.Close()
        Return False
L0:
        MsgBox("Error al cargar el Catálogo de Cuentas predeterminado " & sTabla & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Catálogo de Cuentas")
        Return True
    End Function

    ''' <summary>
    ''' Education: True when user lIdUsuario may open the company registered with GUID sGUID, that
    ''' is, when it is his own (IdUsuario) or, for a teacher (type 100), one of his subjects
    ''' (IdMaestro). Unregistered companies and errors give False.
    ''' </summary>
    Public Function pfrEMS_Acceso(sGUID As String, lIdUsuario As Long, lTipoUsuario As Long) As Boolean
        On Error GoTo L0
        Dim cnnEMS As New OleDb.OleDbConnection
        If pfrEMS_Abrir(cnnEMS) Then Return False
        Dim adapter As New OleDb.OleDbDataAdapter("SELECT * FROM Empresas WHERE (GUID_EMS = ?)", cnnEMS)
        adapter.SelectCommand.Parameters.AddWithValue("@GUID_EMS", If(sGUID, ""))
        Dim ds As New DataSet
        adapter.Fill(ds, "Empresas")
        cnnEMS.Close()
        Dim boAcceso As Boolean = False
        For Each r As DataRow In ds.Tables("Empresas").Rows
            If Not IsDBNull(r("IdUsuario")) AndAlso r("IdUsuario") = lIdUsuario Then boAcceso = True
            If lTipoUsuario = 100 AndAlso Not IsDBNull(r("IdMaestro")) AndAlso r("IdMaestro") = lIdUsuario Then boAcceso = True
        Next
        adapter.Dispose()
        ds.Dispose()
        Return boAcceso
L0:
        Return False
    End Function
End Module

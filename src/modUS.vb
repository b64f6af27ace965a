Imports System.Data.OleDb

''' <summary>
''' Users and education data (tables Usuarios, Materias, MateriasRegistro) kept in the company
''' registry database opened by pfrEMS_Abrir. User types: 0 = normal user, 10 = school
''' administrator, 100 = teacher, 1000 = student. IdUsuarioAct -1 = program without users.
''' The "no users" / "no administrator" options live in the registry config (pfrEMS_Config).
''' </summary>
Module modUS

#Region "Acceso a datos"
    ''' <summary>Opens the registry DB and fills ds table "T" (with key); True = failure.</summary>
    Private Function fUS_Abrir(sSQL As String, ByRef cnn As OleDbConnection, ByRef da As OleDbDataAdapter, ByRef ds As DataSet, ParamArray aValores() As Object) As Boolean
        ' Opens a new connection through pfrEMS_Abrir and fills table "T" with the key schema, so
        ' that fUS_Guardar can later write changes back. On success the connection stays open and
        ' the caller owns it: it must either close it or pass it to fUS_Guardar. The values in
        ' aValores bind to the "?" placeholders by position, so their order must match the SQL.
        Try
            cnn = New OleDbConnection
            ' pfrEMS_Abrir shows its own message and returns True on failure, so this returns
            ' without a second message.
            If pfrEMS_Abrir(cnn) Then Return True
            da = New OleDbDataAdapter(sSQL, cnn)
            For Each v As Object In aValores
                ' OleDb binds parameters by position, not by name, so every parameter can share
                ' the name "?".
                da.SelectCommand.Parameters.AddWithValue("?", v)
            Next
            ' AddWithKey loads the primary key into the table. Without it, the command builder in
            ' fUS_Guardar cannot build UPDATE or DELETE commands.
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ds = New DataSet
            da.Fill(ds, "T")
            Return False
        Catch ex As Exception
            MsgBox("Error al consultar los datos de los usuarios" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Usuarios")
            ' The connection is closed here, so a caller that gets True has nothing to clean up.
            If cnn IsNot Nothing Then cnn.Close()
            Return True
        End Try
    End Function

    ''' <summary>Writes back the rows changed in ds table "T" and closes; True = failure.</summary>
    Private Function fUS_Guardar(cnn As OleDbConnection, da As OleDbDataAdapter, ds As DataSet) As Boolean
        Try
            ' The builder creates the INSERT, UPDATE and DELETE commands from the adapter's
            ' SELECT. It must exist before Update runs, even though the variable is never read.
            Dim cb As New OleDbCommandBuilder(da)
            da.Update(ds, "T")
            ' Marks the written rows as unchanged, so a later Update on the same table would not
            ' send them again.
            ds.AcceptChanges()
            Return False
        Catch ex As Exception
            MsgBox("Error al guardar los datos de los usuarios" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Usuarios")
            Return True
        Finally
            ' Runs on success and on failure alike. After this call the adapter and connection are
            ' finished, and any further change needs a new fUS_Abrir.
            da.Dispose()
            cnn.Close()
        End Try
    End Function

    ''' <summary>Read-only query; Nothing on failure.</summary>
    Private Function fUS_Leer(sSQL As String, ParamArray aValores() As Object) As DataTable
        Dim cnn As OleDbConnection = Nothing, da As OleDbDataAdapter = Nothing, ds As DataSet = Nothing
        ' aValores is handed on unchanged as fUS_Abrir's ParamArray.
        If fUS_Abrir(sSQL, cnn, da, ds, aValores) Then Return Nothing
        da.Dispose()
        cnn.Close()
        ' The DataSet is disconnected, so the table stays readable after the adapter and
        ' connection are released.
        Return ds.Tables("T")
    End Function

    Private Function fUS_Bool(r As DataRow, sCol As String) As Boolean
        ' A null value counts as False, so an unset flag column reads as not set.
        Return Not IsDBNull(r(sCol)) AndAlso CBool(r(sCol))
    End Function

    Private Function fUS_Txt(r As DataRow, sCol As String) As String
        ' A null value reads as "", so callers can compare text without checking for DBNull.
        Return If(IsDBNull(r(sCol)), "", CStr(r(sCol)))
    End Function

    ''' <summary>Stored form of a password ("" stays "" = no password set yet).</summary>
    Private Function fUS_Clave(sClave As String) As String
        ' Empty or Nothing stays "", which pfrUS_VerifPWD reads as "no password set yet". Any
        ' other text is stored as the Base64 of its SHA-256 over the UTF-8 bytes, always 44
        ' characters. The same password always gives the same stored value, so comparing stored
        ' strings checks a password.
        If String.IsNullOrEmpty(sClave) Then Return ""
        Using sha As New System.Security.Cryptography.SHA256Managed
            Return Convert.ToBase64String(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sClave)))
        End Using
    End Function

    ''' <summary>Shows the user on the main window's status bar when it is open.</summary>
    Friend Sub subUS_Etiqueta(sNombre As String)
        ' Updates every open frmAP_Menu; when none is open, nothing changes. An empty name shows
        ' as "-".
        For Each frm As frmAP_Menu In Application.OpenForms.OfType(Of frmAP_Menu)()
            frm.ts3.Text = "Usuario: " & If(sNombre = "", "-", sNombre)
        Next
    End Sub
#End Region

#Region "Usuarios"
    Public Function pfrUS_TipoUsuario(lId As Long, ByRef sNombre As String, ByRef sVerif As String, Optional ByRef sRutaBase As String = "") As Long
        ' Type of the user; sVerif = e-mail once the user was validated ("" before).
        sNombre = "" : sVerif = "" : sRutaBase = "U" & lId & "_"
        Dim dt As DataTable = fUS_Leer("SELECT * FROM Usuarios WHERE IdUsuario = ?", lId)
        ' A missing user and a failed read both return 0, the same code as a normal user.
        If dt Is Nothing OrElse dt.Rows.Count < 1 Then Return 0
        Dim r As DataRow = dt.Rows(0)
        sNombre = fUS_Txt(r, "NomUsuario")
        ' The e-mail is returned only once Verificado is set, so "" means the user has not been
        ' validated.
        If fUS_Bool(r, "Verificado") Then sVerif = fUS_Txt(r, "Correo")
        Return CLng(r("TipoUsuario"))
    End Function

    Public Function pfrUS_Nombre(lId As Long, ByRef boAdmin As Boolean, ByRef boUS_Equipo As Boolean, ByRef sVerif As String) As String
        boAdmin = False : boUS_Equipo = False : sVerif = ""
        Dim dt As DataTable = fUS_Leer("SELECT * FROM Usuarios WHERE IdUsuario = ?", lId)
        If dt Is Nothing OrElse dt.Rows.Count < 1 Then Return ""
        Dim r As DataRow = dt.Rows(0)
        boAdmin = fUS_Bool(r, "Admin")
        ' True when the Equipo column, which pfrUS_Modificar sets when asked to bind the user to a
        ' machine, equals this computer's name.
        boUS_Equipo = fUS_Txt(r, "Equipo") = Environment.MachineName
        ' Unlike pfrUS_TipoUsuario, sVerif here is the pending validation code, not the e-mail.
        sVerif = fUS_Txt(r, "CodVerif")
        Return fUS_Txt(r, "NomUsuario")
    End Function

    Public Sub pfrUS_CerrarSesion()
        subUS_Etiqueta("")
    End Sub

    ''' <summary>
    ''' New user. lVerif: 0 normal user, 10 school administrator, -100 teacher, -1000 student
    ''' (negative = added by another user, validated later). A student already registered with
    ''' the same e-mail is only added to the subject lIdMateria. True = failure.
    ''' </summary>
    Public Function pfrUS_Alta(sNombre As String, sClave As String, sX As String, boAdmin As Boolean, boPonerUsAct As Boolean,
                               lVerif As Long, sCorreo As String, Optional lIdMateria As Long = 0) As Boolean
        Dim cnn As OleDbConnection = Nothing, da As OleDbDataAdapter = Nothing, ds As DataSet = Nothing
        ' Loads the whole Usuarios table, so duplicates are checked in memory and the same table
        ' then takes the new row.
        If fUS_Abrir("SELECT * FROM Usuarios", cnn, da, ds) Then Return True
        ' The sign only says who is creating the user. For example, -1000 stores type 1000 but
        ' leaves the user unverified.
        Dim lTipo As Long = Math.Abs(lVerif)
        Dim r As DataRow = Nothing
        For Each rUs As DataRow In ds.Tables("T").Rows
            ' With an e-mail, users are matched by e-mail; without one, by name. When several rows
            ' match, the last one wins.
            If (sCorreo <> "" And fUS_Txt(rUs, "Correo") = sCorreo) Or (sCorreo = "" And fUS_Txt(rUs, "NomUsuario") = sNombre) Then r = rUs
        Next
        ' A duplicate is rejected, except for a student being added to a subject. In that case the
        ' existing row is reused and the student only gains a registration.
        If r IsNot Nothing And Not (lTipo = 1000 And lIdMateria > 0) Then
            cnn.Close()
            MsgBox("El usuario: " & If(sCorreo <> "", sCorreo, sNombre) & " ya existe, favor de verificar...", MsgBoxStyle.Critical, "Alta de usuarios")
            Return True
        End If
        Dim lIdNuevo As Long
        If r Is Nothing Then
            r = ds.Tables("T").NewRow
            ' The name is cut to 50 characters and the e-mail to 128, so longer input is stored
            ' shortened.
            r("NomUsuario") = Left(sNombre, 50)
            r("Clave") = fUS_Clave(sClave)
            r("TipoUsuario") = lTipo
            r("Admin") = boAdmin
            r("Equipo") = ""
            r("Correo") = Left(If(sCorreo, ""), 128)
            ' A non-negative lVerif (0 or 10) is verified at once. A negative one gets the first 8
            ' hex characters of a new GUID as its code, which pfrUS_Nombre later returns.
            r("Verificado") = lVerif >= 0
            r("CodVerif") = If(lVerif < 0, Guid.NewGuid.ToString("N").Substring(0, 8), "")
            ' IdAlta stores who created the user; it is -1 when the program runs without users.
            r("IdAlta") = IdUsuarioAct
            ds.Tables("T").Rows.Add(r)
            ' fUS_Guardar closes the connection, so the new id must be read with a separate query.
            If fUS_Guardar(cnn, da, ds) Then Return True
            ' The new user's id is taken as the highest IdUsuario after the insert.
            Dim dt As DataTable = fUS_Leer("SELECT MAX(IdUsuario) AS IdMax FROM Usuarios")
            If dt Is Nothing Then Return True
            lIdNuevo = CLng(dt.Rows(0)(0))
        Else
            cnn.Close()
            lIdNuevo = CLng(r("IdUsuario"))
        End If
        ' The same variables are reused for MateriasRegistro. A registration that already exists
        ' for this subject and student is reported as an error.
        If lTipo = 1000 And lIdMateria > 0 Then
            If fUS_Abrir("SELECT * FROM MateriasRegistro WHERE IdMateria = ? AND IdAlumno = ?", cnn, da, ds, lIdMateria, lIdNuevo) Then Return True
            If ds.Tables("T").Rows.Count > 0 Then
                cnn.Close()
                MsgBox("El alumno ya está registrado en la materia seleccionada", MsgBoxStyle.Critical, "Alta de usuarios")
                Return True
            End If
            Dim rReg As DataRow = ds.Tables("T").NewRow
            rReg("IdMateria") = lIdMateria
            rReg("IdAlumno") = lIdNuevo
            ds.Tables("T").Rows.Add(rReg)
            If fUS_Guardar(cnn, da, ds) Then Return True
        End If
        ' Only when boPonerUsAct is set does the new user become IdUsuarioAct, which later queries
        ' in this module filter by, such as the company count in pfrUS_MateriasPorAlumno.
        If boPonerUsAct Then
            IdUsuarioAct = lIdNuevo
            subUS_Etiqueta(sNombre)
        End If
        Return False
    End Function

    ''' <summary>Changes the current user's data. True = failure.</summary>
    Public Function pfrUS_Modificar(sNombre As String, sClave As String, sX As String, boAdmin As Boolean, boAsignarEquipo As Boolean) As Boolean
        Dim cnn As OleDbConnection = Nothing, da As OleDbDataAdapter = Nothing, ds As DataSet = Nothing
        ' Only the row of IdUsuarioAct is edited, so this never changes another user.
        If fUS_Abrir("SELECT * FROM Usuarios WHERE IdUsuario = ?", cnn, da, ds, IdUsuarioAct) Then Return True
        If ds.Tables("T").Rows.Count < 1 Then
            cnn.Close()
            MsgBox("No se localizó el usuario actual", MsgBoxStyle.Critical, "Modificación de usuarios")
            Return True
        End If
        Dim r As DataRow = ds.Tables("T").Rows(0)
        r("NomUsuario") = Left(sNombre, 50)
        ' The password is always replaced. An empty sClave stores "", which removes the password
        ' so that pfrUS_VerifPWD then returns 1.
        r("Clave") = fUS_Clave(sClave)
        r("Admin") = boAdmin
        ' Stores the machine name when boAsignarEquipo is set; otherwise "" clears the binding.
        r("Equipo") = Left(If(boAsignarEquipo, Environment.MachineName, ""), 64)
        If fUS_Guardar(cnn, da, ds) Then Return True
        subUS_Etiqueta(sNombre)
        Return False
    End Function

    ''' <summary>0 = password correct, 1 = correct because none was set yet, -1 = wrong, -2 = no such user.</summary>
    Public Function pfrUS_VerifPWD(lId As Long, sClave As String) As Long
        Dim dt As DataTable = fUS_Leer("SELECT * FROM Usuarios WHERE IdUsuario = ?", lId)
        If dt Is Nothing OrElse dt.Rows.Count < 1 Then Return -2
        Dim sGuardada As String = fUS_Txt(dt.Rows(0), "Clave")
        ' Compares stored forms. Stored "" with given "" matches and returns 1. Stored "" with
        ' given "abc" returns -1. Stored hash of "abc" with given "abc" returns 0.
        If sGuardada <> fUS_Clave(sClave) Then Return -1
        Return If(sGuardada = "", 1, 0)
    End Function

    ''' <summary>Options of frmUS_Alta: "no administrator" and "no users (no password)".</summary>
    Public Sub pfrUS_ManejoUS_Consulta(ByRef boNoAdmin As Boolean, ByRef boNoPWD As Boolean)
        ' Only an exact "1" counts, so a missing key (pfrEMS_Config returns "") reads as False.
        boNoAdmin = pfrEMS_Config("US_NoAdmin") = "1"
        boNoPWD = pfrEMS_Config("US_NoUs") = "1"
    End Sub

    Public Function pfrUS_ManejoUS_Guardar(boNoAdmin As Boolean, boNoUs As Boolean) As Boolean
        ' Stops at the first failure, so US_NoUs is not written when saving US_NoAdmin failed.
        If pfrEMS_Config_Guardar("US_NoAdmin", If(boNoAdmin, "1", "0")) Then Return True
        Return pfrEMS_Config_Guardar("US_NoUs", If(boNoUs, "1", "0"))
    End Function

    Public Function pfrUS_ExisteAdmin() As Long
        Dim dt As DataTable = fUS_Leer("SELECT * FROM Usuarios")
        If dt Is Nothing Then Return 0
        ' Counts the rows whose Admin flag is set. A failed read also gives 0, just as if there
        ' were no administrator.
        Return dt.Rows.Cast(Of DataRow).Count(Function(r) fUS_Bool(r, "Admin"))
    End Function

    Public Function pfrUS_ExistUS() As Long
        Dim dt As DataTable = fUS_Leer("SELECT * FROM Usuarios")
        ' A failed read gives 0, the same as an empty table.
        Return If(dt Is Nothing, 0, dt.Rows.Count)
    End Function

    ''' <summary>Users of type lTipo (all when lTipo &lt; 0) into the combo (ValueMember IdUsuario). True = failure.</summary>
    Public Function pfrUS_CBini(cb As ComboBox, l1 As Long, l2 As Long, l3 As Long, bo As Boolean, lTipo As Long) As Boolean
        ' A negative lTipo lists every user; any other value is bound as the type filter.
        Dim dt As DataTable = If(lTipo < 0, fUS_Leer("SELECT IdUsuario, NomUsuario FROM Usuarios ORDER BY NomUsuario"),
                                 fUS_Leer("SELECT IdUsuario, NomUsuario FROM Usuarios WHERE TipoUsuario = ? ORDER BY NomUsuario", lTipo))
        If dt Is Nothing Then Return True
        cb.DisplayMember = "NomUsuario"
        cb.ValueMember = "IdUsuario"
        ' Binding the data selects the first row. The loop then moves the selection to the current
        ' user when that user is listed; otherwise the first row stays selected.
        cb.DataSource = dt
        ' The current user starts selected when listed (a teacher adding his own subject).
        For i As Integer = 0 To dt.Rows.Count - 1
            If CLng(dt.Rows(i)("IdUsuario")) = IdUsuarioAct Then cb.SelectedIndex = i
        Next
        Return False
    End Function

    Public Sub pfrUS_TipoEdu(cb As ComboBox)
        Dim dt As New DataTable
        dt.Columns.Add("Id", GetType(Long))
        dt.Columns.Add("Tipo", GetType(String))
        ' 1 and 2 are only combo values, not the stored type codes 100 and 1000, so the caller
        ' must translate them.
        dt.Rows.Add(1L, "Maestro")
        dt.Rows.Add(2L, "Alumno")
        cb.DisplayMember = "Tipo"
        cb.ValueMember = "Id"
        cb.DataSource = dt
    End Sub
#End Region

#Region "Educación: maestros, materias y alumnos"
    Public Function pfrUS_MaestrosListado() As List(Of Edu_Maestros)
        Dim lista As New List(Of Edu_Maestros)
        ' Only type 100 (teacher) rows are listed; Id in each item is the IdUsuario.
        Dim dt As DataTable = fUS_Leer("SELECT * FROM Usuarios WHERE TipoUsuario = ? ORDER BY NomUsuario", 100L)
        If dt Is Nothing Then Return lista
        For Each r As DataRow In dt.Rows
            lista.Add(New Edu_Maestros With {.Id = CLng(r("IdUsuario")), .Maestro = fUS_Txt(r, "NomUsuario"), .Correo = fUS_Txt(r, "Correo"), .Verificado = fUS_Bool(r, "Verificado")})
        Next
        Return lista
    End Function

    ''' <summary>Deletes the teacher (his subjects and companies stay). True = done.</summary>
    Public Function pfrUS_MaestrosEliminar(lId As Long) As Boolean
        Dim cnn As OleDbConnection = Nothing, da As OleDbDataAdapter = Nothing, ds As DataSet = Nothing
        ' The type condition means an id that is not a teacher loads no rows, deletes nothing, and
        ' still returns True because the save succeeds. Subjects keep their IdMaestro, which
        ' pfrUS_MateriaMaestro keeps returning.
        If fUS_Abrir("SELECT * FROM Usuarios WHERE IdUsuario = ? AND TipoUsuario = ?", cnn, da, ds, lId, 100L) Then Return False
        For Each r As DataRow In ds.Tables("T").Rows
            r.Delete()
        Next
        Return Not fUS_Guardar(cnn, da, ds)
    End Function

    ''' <summary>Marks a user (teacher, or the student of a registration) as validated. True = done.</summary>
    Public Function pfrUS_MaestrosValidar(lId As Long) As Boolean
        Dim cnn As OleDbConnection = Nothing, da As OleDbDataAdapter = Nothing, ds As DataSet = Nothing
        If fUS_Abrir("SELECT * FROM Usuarios WHERE IdUsuario = ?", cnn, da, ds, lId) Then Return False
        ' When the user is missing, fUS_Guardar is never reached, so the connection is closed
        ' here.
        If ds.Tables("T").Rows.Count < 1 Then cnn.Close() : Return False
        ' Only Verificado is set; CodVerif is left as it is. The user type is not checked, which
        ' lets pfrUS_AlumnosMateiaValidar reuse this for students.
        ds.Tables("T").Rows(0)("Verificado") = True
        Return Not fUS_Guardar(cnn, da, ds)
    End Function

    ''' <summary>Table "Materias" (IdMateria, Nombre): the teacher's own (boMaestro), all (administrator) or the student's. boAgregarTodos adds the row 0 "(Todas)". True = failure.</summary>
    Public Function pfrUS_MateriaDataSet(lIdUsuario As Long, ByRef da As OleDbDataAdapter, ByRef ds As DataSet, boMaestro As Boolean, Optional boAgregarTodos As Boolean = False) As Boolean
        ' The type is used only to pick the administrator branch. boMaestro is checked first, so
        ' it takes priority over the stored type.
        Dim lTipo As Long = pfrUS_TipoUsuario(lIdUsuario, "", "")
        Dim dt As DataTable
        If boMaestro Then
            dt = fUS_Leer("SELECT IdMateria, Nombre FROM Materias WHERE IdMaestro = ? ORDER BY Nombre", lIdUsuario)
        ElseIf lTipo = 10 Then
            dt = fUS_Leer("SELECT IdMateria, Nombre FROM Materias ORDER BY Nombre")
        Else
            ' Any other user, such as a student, gets only the subjects he is registered in; a
            ' user with no registrations gets an empty table.
            dt = fUS_Leer("SELECT M.IdMateria, M.Nombre FROM Materias AS M INNER JOIN MateriasRegistro AS R ON M.IdMateria = R.IdMateria WHERE R.IdAlumno = ? ORDER BY M.Nombre", lIdUsuario)
        End If
        If dt Is Nothing Then Return True
        Return subUS_PasarTabla(dt, "Materias", "IdMateria", "Nombre", "(Todas las materias)", da, ds, boAgregarTodos)
    End Function

    ''' <summary>Table "MateriasRegistro" (IdAlumno, NomUsuario) beside "Materias". True = failure.</summary>
    Public Function pfrUS_AlumnosDataSet(lIdUsuario As Long, ByRef da As OleDbDataAdapter, ByRef ds As DataSet, boMaestro As Boolean, boAgregarTodos As Boolean) As Boolean
        ' DISTINCT makes a student registered in several subjects appear once. The join with
        ' Materias is what allows filtering by teacher.
        Dim sSQL As String = "SELECT DISTINCT R.IdAlumno, U.NomUsuario FROM (MateriasRegistro AS R INNER JOIN Usuarios AS U ON R.IdAlumno = U.IdUsuario) INNER JOIN Materias AS M ON R.IdMateria = M.IdMateria"
        Dim dt As DataTable
        If boMaestro Then
            dt = fUS_Leer(sSQL & " WHERE M.IdMaestro = ? ORDER BY U.NomUsuario", lIdUsuario)
        ElseIf pfrUS_TipoUsuario(lIdUsuario, "", "") = 10 Then
            dt = fUS_Leer(sSQL & " ORDER BY U.NomUsuario")
        Else
            ' A student sees only himself, so no ordering is needed.
            dt = fUS_Leer(sSQL & " WHERE R.IdAlumno = ?", lIdUsuario)
        End If
        If dt Is Nothing Then Return True
        Return subUS_PasarTabla(dt, "MateriasRegistro", "IdAlumno", "NomUsuario", "(Todos los alumnos)", da, ds, boAgregarTodos)
    End Function

    ''' <summary>
    ''' Builds sTabla as a new two-column table, so "Materias" and "MateriasRegistro" can sit in one
    ''' DataSet and a repeated call replaces only its own table. The optional first row has id 0,
    ''' the value that pfrEMS_DataSet treats as no narrowing. da is left untouched, and the result
    ''' is always False.
    ''' </summary>
    Private Function subUS_PasarTabla(dt As DataTable, sTabla As String, sId As String, sNom As String, sTodos As String, ByRef da As OleDbDataAdapter, ByRef ds As DataSet, boAgregarTodos As Boolean) As Boolean
        If ds Is Nothing Then ds = New DataSet
        If ds.Tables.Contains(sTabla) Then ds.Tables.Remove(sTabla)
        Dim dtN As New DataTable(sTabla)
        dtN.Columns.Add(sId, GetType(Long))
        dtN.Columns.Add(sNom, GetType(String))
        If boAgregarTodos Then dtN.Rows.Add(0L, sTodos)
        For Each r As DataRow In dt.Rows
            dtN.Rows.Add(CLng(r(sId)), fUS_Txt(r, sNom))
        Next
        ds.Tables.Add(dtN)
        Return False
    End Function

    ''' <summary>Owner teacher of the subject, 0 = none.</summary>
    Public Function pfrUS_MateriaMaestro(lIdMateria As Long) As Long
        Dim dt As DataTable = fUS_Leer("SELECT IdMaestro FROM Materias WHERE IdMateria = ?", lIdMateria)
        ' A missing subject, a failed read and a null IdMaestro all give 0.
        If dt Is Nothing OrElse dt.Rows.Count < 1 OrElse IsDBNull(dt.Rows(0)(0)) Then Return 0
        Return CLng(dt.Rows(0)(0))
    End Function

    ''' <summary>Companies the current user already has for the subject; out: subject code and maximum.</summary>
    Public Function pfrUS_MateriasPorAlumno(lIdMateria As Long, ByRef sValidarMateria As String, ByRef lMax As Long) As Long
        sValidarMateria = "" : lMax = 0
        Dim dt As DataTable = fUS_Leer("SELECT * FROM Materias WHERE IdMateria = ?", lIdMateria)
        If dt Is Nothing OrElse dt.Rows.Count < 1 Then Return 0
        sValidarMateria = fUS_Txt(dt.Rows(0), "ValidarMateria")
        ' A null MaxEmpresas reads as 0. For a missing subject the outputs stay "" and 0.
        lMax = If(IsDBNull(dt.Rows(0)("MaxEmpresas")), 0, CLng(dt.Rows(0)("MaxEmpresas")))
        ' Counts the registry's companies in this subject owned by IdUsuarioAct. For example, with
        ' MaxEmpresas 10 and three companies, this returns 3 with lMax 10; comparing the two is
        ' left to the caller.
        dt = fUS_Leer("SELECT COUNT(*) AS Cant FROM Empresas WHERE IdMateria = ? AND IdUsuario = ?", lIdMateria, IdUsuarioAct)
        If dt Is Nothing OrElse dt.Rows.Count < 1 Then Return 0
        Return CLng(dt.Rows(0)(0))
    End Function

    ''' <summary>Maximum companies per student for the subject (found by its code, else by id).</summary>
    Public Function pfrUS_MateriaMaxPorAlumno(lIdMateria As Long, sValidarMateria As String) As Long
        ' Looks the subject up by its code first. It falls back to the id only when that query ran
        ' and found nothing; a failed read returns 0.
        Dim dt As DataTable = fUS_Leer("SELECT MaxEmpresas FROM Materias WHERE ValidarMateria = ?", If(sValidarMateria, ""))
        If dt IsNot Nothing AndAlso dt.Rows.Count < 1 Then dt = fUS_Leer("SELECT MaxEmpresas FROM Materias WHERE IdMateria = ?", lIdMateria)
        If dt Is Nothing OrElse dt.Rows.Count < 1 OrElse IsDBNull(dt.Rows(0)(0)) Then Return 0
        Return CLng(dt.Rows(0)(0))
    End Function

    ''' <summary>New subject of the teacher. True = done.</summary>
    Public Function pfrUS_MateriaAgregar(lIdMaestro As Long, sNombre As String) As Boolean
        Dim cnn As OleDbConnection = Nothing, da As OleDbDataAdapter = Nothing, ds As DataSet = Nothing
        If fUS_Abrir("SELECT * FROM Materias WHERE IdMaestro = ?", cnn, da, ds, lIdMaestro) Then Return False
        ' Names are compared per teacher, ignoring case, so "Algebra" and "ALGEBRA" count as the
        ' same. Both a duplicate and a failure return False.
        If ds.Tables("T").Rows.Cast(Of DataRow).Any(Function(rM) String.Equals(fUS_Txt(rM, "Nombre"), sNombre, StringComparison.OrdinalIgnoreCase)) Then
            cnn.Close()
            MsgBox("La materia: " & sNombre & " ya existe para el maestro seleccionado", MsgBoxStyle.Critical, "Materias")
            Return False
        End If
        Dim r As DataRow = ds.Tables("T").NewRow
        r("Nombre") = Left(sNombre, 100)
        r("IdMaestro") = lIdMaestro
        ' The 16 hex characters of a new GUID become the subject's code, which pfrUS_EDU_Importar
        ' uses to match subjects. The limit starts at 10 companies per student.
        r("ValidarMateria") = Guid.NewGuid.ToString("N").Substring(0, 16)
        r("MaxEmpresas") = 10
        ds.Tables("T").Rows.Add(r)
        Return Not fUS_Guardar(cnn, da, ds)
    End Function

    ''' <summary>Registrations of students in the teacher's subjects (Id = registration id).</summary>
    Public Function pfrUS_AlumnosMateriaListado(lIdMaestro As Long) As List(Of Edu_Alumnos)
        Dim lista As New List(Of Edu_Alumnos)
        ' Each item's Id is the registration id, which pfrUS_AlumnosMateiaEliminar and
        ' pfrUS_AlumnosMateiaValidar expect. A student appears once for each subject.
        Dim dt As DataTable = fUS_Leer("SELECT R.IdRegistro, U.NomUsuario, U.Correo, U.Verificado, M.Nombre FROM (MateriasRegistro AS R INNER JOIN Usuarios AS U ON R.IdAlumno = U.IdUsuario) INNER JOIN Materias AS M ON R.IdMateria = M.IdMateria WHERE M.IdMaestro = ? ORDER BY M.Nombre, U.NomUsuario", lIdMaestro)
        If dt Is Nothing Then Return lista
        For Each r As DataRow In dt.Rows
            lista.Add(New Edu_Alumnos With {.Id = CLng(r("IdRegistro")), .Alumno = fUS_Txt(r, "NomUsuario"), .Materia = fUS_Txt(r, "Nombre"), .Correo = fUS_Txt(r, "Correo"), .Verificado = fUS_Bool(r, "Verificado")})
        Next
        Return lista
    End Function

    ''' <summary>Removes the student from the subject; the user goes when no subject remains. True = done.</summary>
    Public Function pfrUS_AlumnosMateiaEliminar(lId As Long) As Boolean
        Dim cnn As OleDbConnection = Nothing, da As OleDbDataAdapter = Nothing, ds As DataSet = Nothing
        If fUS_Abrir("SELECT * FROM MateriasRegistro WHERE IdRegistro = ?", cnn, da, ds, lId) Then Return False
        If ds.Tables("T").Rows.Count < 1 Then cnn.Close() : Return False
        ' The student id is read before Delete, because a deleted row's current values can no
        ' longer be read.
        Dim lIdAlumno As Long = CLng(ds.Tables("T").Rows(0)("IdAlumno"))
        ds.Tables("T").Rows(0).Delete()
        If fUS_Guardar(cnn, da, ds) Then Return False
        ' A new query is needed because the save closed the connection. If any registration
        ' remains, the user row is kept and the result is True.
        If fUS_Abrir("SELECT * FROM MateriasRegistro WHERE IdAlumno = ?", cnn, da, ds, lIdAlumno) Then Return False
        Dim boOtras As Boolean = ds.Tables("T").Rows.Count > 0
        cnn.Close()
        If boOtras Then Return True
        ' With no subject left, the user row is deleted. The Empresas table is not touched here.
        If fUS_Abrir("SELECT * FROM Usuarios WHERE IdUsuario = ?", cnn, da, ds, lIdAlumno) Then Return False
        For Each r As DataRow In ds.Tables("T").Rows
            r.Delete()
        Next
        Return Not fUS_Guardar(cnn, da, ds)
    End Function

    ''' <summary>Validates the student of the registration. True = done.</summary>
    Public Function pfrUS_AlumnosMateiaValidar(lId As Long) As Boolean
        ' Turns the registration id into the student's user id, then validates through
        ' pfrUS_MaestrosValidar.
        Dim dt As DataTable = fUS_Leer("SELECT IdAlumno FROM MateriasRegistro WHERE IdRegistro = ?", lId)
        If dt Is Nothing OrElse dt.Rows.Count < 1 Then Return False
        Return pfrUS_MaestrosValidar(CLng(dt.Rows(0)(0)))
    End Function
#End Region

#Region "Educación: exportar / importar"
    ' Records (joined with "~" by the caller), fields separated by "|":
    '   US|IdUsuario|NomUsuario|Clave|TipoUsuario|Admin|Correo|Verificado|CodVerif   (teachers and students)
    '   MA|IdMateria|Nombre|IdMaestro|ValidarMateria|MaxEmpresas
    '   MR|IdMateria|IdAlumno
    Private Function fUS_Campo(o As Object) As String
        ' Null becomes "" and a Boolean becomes "1" or "0". In any other text, "|" and "~" become
        ' spaces so a value cannot split a field or a record; for example, "A|B" becomes "A B".
        If IsDBNull(o) Then Return ""
        If TypeOf o Is Boolean Then Return If(CBool(o), "1", "0")
        Return CStr(o).Replace("|", " ").Replace("~", " ")
    End Function

    Public Function pfrUS_EDU_Exportar(ByRef sMsg As String) As String()
        Dim aReg As New List(Of String)
        sMsg = ""
        ' TipoUsuario >= 100 selects teachers and students, leaving out normal users (0) and
        ' school administrators (10).
        Dim dtUs As DataTable = fUS_Leer("SELECT * FROM Usuarios WHERE TipoUsuario >= ? ORDER BY IdUsuario", 100L)
        Dim dtMa As DataTable = fUS_Leer("SELECT * FROM Materias ORDER BY IdMateria")
        Dim dtMR As DataTable = fUS_Leer("SELECT * FROM MateriasRegistro ORDER BY IdRegistro")
        ' Or evaluates all three tests. If any read failed, the result is an empty array with a
        ' message.
        If dtUs Is Nothing Or dtMa Is Nothing Or dtMR Is Nothing Then
            sMsg = "Error al leer los datos de educación"
            Return aReg.ToArray
        End If
        For Each r As DataRow In dtUs.Rows
            ' Clave is exported in its stored hashed form, and pfrUS_EDU_Importar writes it back
            ' unchanged, so imported users keep their passwords. Numeric ids are written as they
            ' are, since they contain no separators.
            aReg.Add(String.Join("|", "US", r("IdUsuario"), fUS_Campo(r("NomUsuario")), fUS_Campo(r("Clave")), r("TipoUsuario"),
                                 If(fUS_Bool(r, "Admin"), "1", "0"), fUS_Campo(r("Correo")), If(fUS_Bool(r, "Verificado"), "1", "0"), fUS_Campo(r("CodVerif"))))
        Next
        For Each r As DataRow In dtMa.Rows
            aReg.Add(String.Join("|", "MA", r("IdMateria"), fUS_Campo(r("Nombre")), fUS_Campo(r("IdMaestro")), fUS_Campo(r("ValidarMateria")), fUS_Campo(r("MaxEmpresas"))))
        Next
        For Each r As DataRow In dtMR.Rows
            ' The groups are written in the order US, MA, MR. pfrUS_EDU_Importar relies on this
            ' order, because it resolves ids only from records it has already read.
            aReg.Add(String.Join("|", "MR", r("IdMateria"), r("IdAlumno")))
        Next
        sMsg = "Usuarios: " & dtUs.Rows.Count & ", Materias: " & dtMa.Rows.Count & ", Alumnos en materias: " & dtMR.Rows.Count
        Return aReg.ToArray
    End Function

    ''' <summary>Adds the exported users (matched by e-mail), subjects (matched by code) and registrations. True = done.</summary>
    Public Function pfrUS_EDU_Importar(aRegistros As String(), ByRef sMsg As String) As Boolean
        ' The maps translate the exported ids (kept as text) into this database's ids. They are
        ' filled as US and MA records are processed, so an MA or MR record can only refer to
        ' earlier records.
        Dim mapUs As New Dictionary(Of String, Long), mapMa As New Dictionary(Of String, Long)
        Dim nUs As Long = 0, nMa As Long = 0, nMR As Long = 0
        Dim cnn As OleDbConnection = Nothing, da As OleDbDataAdapter = Nothing, ds As DataSet = Nothing
        Try
            For Each sReg As String In aRegistros
                ' Fields are read by position, following the layout above. A record whose first
                ' field is none of US, MA or MR matches no Case and is skipped.
                Dim a() As String = sReg.Trim.Split("|"c)
                Select Case a(0)
                    Case "US"
                        ' A user already present with the same e-mail and type is reused, and his
                        ' data is not overwritten.
                        Dim dt As DataTable = fUS_Leer("SELECT IdUsuario FROM Usuarios WHERE Correo = ? AND TipoUsuario = ?", a(6), CLng(a(4)))
                        If dt Is Nothing Then Exit Select
                        If dt.Rows.Count = 0 Then
                            ' This SELECT only provides the columns and an adapter for the insert.
                            If fUS_Abrir("SELECT * FROM Usuarios WHERE IdUsuario = 0", cnn, da, ds) Then Exit Select
                            Dim r As DataRow = ds.Tables("T").NewRow
                            ' Clave is copied as is, because it already holds the stored form.
                            ' Admin and Verificado are True only for "1".
                            r("NomUsuario") = a(2) : r("Clave") = a(3) : r("TipoUsuario") = CLng(a(4)) : r("Admin") = a(5) = "1"
                            r("Equipo") = "" : r("Correo") = a(6) : r("Verificado") = a(7) = "1" : r("CodVerif") = a(8) : r("IdAlta") = IdUsuarioAct
                            ds.Tables("T").Rows.Add(r)
                            ' A failed save skips the record, leaving it out of mapUs, so that
                            ' user's registrations are skipped later.
                            If fUS_Guardar(cnn, da, ds) Then Exit Select
                            ' The row is read again by e-mail and type to learn the id it was
                            ' given.
                            dt = fUS_Leer("SELECT IdUsuario FROM Usuarios WHERE Correo = ? AND TipoUsuario = ?", a(6), CLng(a(4)))
                            nUs += 1
                        End If
                        mapUs(a(1)) = CLng(dt.Rows(0)(0))
                    Case "MA"
                        ' Subjects are matched by their ValidarMateria code, so a subject imported
                        ' earlier is reused, not duplicated.
                        Dim dt As DataTable = fUS_Leer("SELECT IdMateria FROM Materias WHERE ValidarMateria = ?", a(4))
                        If dt Is Nothing Then Exit Select
                        If dt.Rows.Count = 0 Then
                            If fUS_Abrir("SELECT * FROM Materias WHERE IdMateria = 0", cnn, da, ds) Then Exit Select
                            Dim r As DataRow = ds.Tables("T").NewRow
                            ' The teacher is found through mapUs. When the teacher was not
                            ' imported, 0 is stored, which pfrUS_MateriaMaestro reports as no
                            ' teacher.
                            r("Nombre") = a(2) : r("IdMaestro") = If(mapUs.ContainsKey(a(3)), mapUs(a(3)), 0)
                            ' An empty limit falls back to 10, the same default as
                            ' pfrUS_MateriaAgregar.
                            r("ValidarMateria") = a(4) : r("MaxEmpresas") = If(a(5) = "", 10, CLng(a(5)))
                            ds.Tables("T").Rows.Add(r)
                            If fUS_Guardar(cnn, da, ds) Then Exit Select
                            dt = fUS_Leer("SELECT IdMateria FROM Materias WHERE ValidarMateria = ?", a(4))
                            nMa += 1
                        End If
                        mapMa(a(1)) = CLng(dt.Rows(0)(0))
                    Case "MR"
                        ' A registration needs both its subject and its student mapped. An
                        ' existing pair is skipped without being counted, so importing the same
                        ' file again adds nothing.
                        If Not mapMa.ContainsKey(a(1)) Or Not mapUs.ContainsKey(a(2)) Then Exit Select
                        If fUS_Abrir("SELECT * FROM MateriasRegistro WHERE IdMateria = ? AND IdAlumno = ?", cnn, da, ds, mapMa(a(1)), mapUs(a(2))) Then Exit Select
                        If ds.Tables("T").Rows.Count > 0 Then cnn.Close() : Exit Select
                        Dim r As DataRow = ds.Tables("T").NewRow
                        r("IdMateria") = mapMa(a(1)) : r("IdAlumno") = mapUs(a(2))
                        ds.Tables("T").Rows.Add(r)
                        If Not fUS_Guardar(cnn, da, ds) Then nMR += 1
                End Select
            Next
        Catch ex As Exception
            ' Any exception, including one from a record with too few fields, stops the whole
            ' import and returns False. Rows saved before it stay, because each one is written
            ' separately.
            MsgBox("Error al importar los datos de educación" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Importación de datos educación")
            pfcLog_Error("EDU Importar: " & ex.Message)
            Return False
        End Try
        ' The counts include only newly added rows, not matched ones.
        sMsg = "Datos importados" & vbCrLf & "Usuarios nuevos: " & nUs & vbCrLf & "Materias nuevas: " & nMa & vbCrLf & "Alumnos registrados en materias: " & nMR
        Return True
    End Function
#End Region

End Module

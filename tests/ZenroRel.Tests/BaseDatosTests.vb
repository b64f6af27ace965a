''' <summary>
''' The database stand-in (stubs/OleDb: Jet SQL over SQLite) and the template databases, through the
''' program's own connections and functions. OleDb types are reached by name from the program's
''' assembly, because naming them here is ambiguous with System.Data.
''' </summary>
Public Class BaseDatosTests

    ''' <summary>
    ''' Returns Nothing when the assembly holds no type by that name, and Activator.CreateInstance
    ''' then fails on the Nothing type, so a misspelt name surfaces as an exception in the caller.
    ''' </summary>
    Private Shared Function Tipo(nombre As String) As Type
        Return GetType(modDef).Assembly.GetType("System.Data.OleDb." & nombre)
    End Function

    ''' <summary>
    ''' Late-bound through Object, so ExecuteNonQuery is resolved at run time. It runs on the shared
    ''' cnnEMA, which must already be open: the last test expects a throw once cnnEMA is closed.
    ''' </summary>
    Private Shared Function Ejecutar(sql As String) As Integer
        Dim cmd As Object = Activator.CreateInstance(Tipo("OleDbCommand"), sql, cnnEMA)
        Return cmd.ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' AddWithKey makes Fill copy Jet's schema (MaxLength, AutoIncrement, primary key). Fill sets
    ''' the key only while the table is still empty and keyless. Every fill lands in table "T", so
    ''' passing an existing ds merges rows by key, and Guardar can later write that same table back.
    ''' </summary>
    Private Shared Function Llenar(sql As String, Optional ds As DataSet = Nothing) As DataTable
        Dim da As Object = Activator.CreateInstance(Tipo("OleDbDataAdapter"), sql, cnnEMA)
        da.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds = If(ds, New DataSet)
        da.Fill(ds, "T")
        Return ds.Tables("T")
    End Function

    ''' <summary>
    ''' The command builder only mirrors how the program calls it; the adapter writes by key itself.
    ''' This adapter is new and has no schema from an earlier Fill, so Update first runs the SELECT
    ''' again to learn it. Only rows whose RowState is not Unchanged are written.
    ''' </summary>
    Private Shared Sub Guardar(sql As String, ds As DataSet)
        Dim da As Object = Activator.CreateInstance(Tipo("OleDbDataAdapter"), sql, cnnEMA)
        Activator.CreateInstance(Tipo("OleDbCommandBuilder"), da)
        da.Update(ds, "T")
    End Sub

    ''' <summary>Runs accion; a message box it opens is closed and its text returned.</summary>
    Private Shared Function Mensajes(accion As Action) As String
        ' A WinForms Timer ticks only while messages are pumped, and ShowDialog pumps them. So
        ' every 100 ms while a modal box is open, its controls' texts and caption are appended and
        ' the box is closed with OK. If accion never opens a modal form, the result stays "".
        Dim texto As String = ""
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    If f.Modal Then
                                        texto &= String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)) & f.Text & vbLf
                                        f.DialogResult = DialogResult.OK
                                    End If
                                Next
                            End Sub
        tm.Start()
        Try
            accion()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Return texto
    End Function

    Private Shared Sub Abrir()
        ' The static counter gives each call its own company code: the first call gives ChrW(65) =
        ' "A", so "BDA010101AAA", and the second gives "BDB010101AAA". Tests therefore never reuse
        ' another test's company.
        Static n As Integer
        n += 1
        Entorno.AbrirEmpresaNueva("BD" & ChrW(64 + n) & "010101AAA")
        ' Opens cnnEMA only when AbrirEmpresaNueva left it closed; a second Open would throw
        ' InvalidOperationException.
        If cnnEMA.State = ConnectionState.Closed Then cnnEMA.Open()
    End Sub

    ''' <summary>
    ''' Selects with IdCta = -1 to get the schema and no rows, then adds and saves one row. The
    ''' stored IdCta comes from the database's counter, so it is read back by NumCta; NumCta must
    ''' therefore be unique among test accounts. A missing sRFC is saved as DBNull.
    ''' </summary>
    Private Shared Function Cuenta(sNumCta As String, boAfectable As Boolean, fAlta As Date, Optional sRFC As Object = Nothing) As Integer
        Dim ds As New DataSet
        Dim t = Llenar("SELECT * FROM Catalogo_Cuentas WHERE IdCta = -1", ds)
        t.Rows.Add(t.NewRow())
        Dim r = t.Rows(0)
        r("TipoCuenta") = "Act" : r("NumCta") = sNumCta : r("NomCta") = "Cuenta " & sNumCta
        r("Afectable") = boAfectable : r("F_Alta") = fAlta : r("RFC") = If(sRFC, DBNull.Value)
        Guardar("SELECT * FROM Catalogo_Cuentas", ds)
        Return Llenar("SELECT IdCta FROM Catalogo_Cuentas WHERE NumCta = '" & sNumCta & "'").Rows(0)(0)
    End Function

    <Fact>
    Public Sub PlantillasEstanDondeElProgramaLasBusca()
        Entorno.Preparar()
        For Each s In {"CEem.md_", "CEsem.md_", "CEcfdi.md_", "Lib\CE_CC.md_"}
            ' Paths are built with Windows backslashes and turned into "/" for this runtime.
            Assert.True(File.Exists((AP_Ubicacion & s).Replace("\", "/")), s)
        Next
        ' TT26.md_ sits one folder above AP_Ubicacion: the trailing "/" is trimmed first so
        ' GetDirectoryName returns the parent.
        Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(AP_Ubicacion.Replace("\", "/").TrimEnd("/"c)), "TT26.md_")))
    End Sub

    <Fact>
    Public Sub ActualizacionesForzadasDesdeCeroPasanSobreLasPlantillas()
        Abrir()
        Dim boError As Boolean
        ' Runs the forced update from version 0 twice. The second run must also succeed over a
        ' database that is already updated.
        Dim sMsg = Mensajes(Sub() boError = pfrEMA_Actualiza(0))
        Assert.False(boError, sMsg)
        ' Rows.Find(1) needs the primary key that AddWithKey put on the filled table.
        Assert.Equal(1.82, CDbl(Llenar("SELECT * FROM DatosGenerales").Rows.Find(1)("Actualiza")))
        sMsg = Mensajes(Sub() boError = pfrEMA_Actualiza(0))
        Assert.False(boError, sMsg)
        Assert.Equal(6, Llenar("SELECT * FROM Poliza_Tipos").Rows.Count)
        Assert.True(Llenar("SELECT * FROM SAT_Bancos").Rows.Count > 0)    ' loaded from Lib\CE_CC.md_
    End Sub

    ' Copies of the company and CFDI templates; the CFDI connection is closed afterwards.
    <Fact>
    Public Sub ActualizacionesForzadasDeEmpresaYCFDIsSobreSusPlantillas()
        Entorno.Preparar()
        Dim sTmp = Path.Combine(Path.GetTempPath(), "bd" & Guid.NewGuid().ToString("N"))
        File.Copy((AP_Ubicacion & "CEcfdi.md_").Replace("\", "/"), sTmp & ".cfdi")
        File.Copy((AP_Ubicacion & "CEsem.md_").Replace("\", "/"), sTmp & ".sem")
        Dim boError As Boolean
        Dim sMsg = Mensajes(Sub() boError = pfrCFDI_Abrir(sTmp & ".cfdi", True))    ' runs pfrCFDI_Actualiza(0)
        ' Closed before the assertion so a failure does not leave the CFDI file open.
        pfrCFDI_Cerrar()
        Assert.False(boError, sMsg)
        ' The shared cnnSEM is pointed at the copy and put back in Finally, so other tests keep
        ' the original connection.
        Dim cnnAnterior = cnnSEM
        cnnSEM = Activator.CreateInstance(Tipo("OleDbConnection"), "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sTmp & ".sem")
        cnnSEM.Open()
        Try
            sMsg = Mensajes(Sub() boError = pfrSEM_Actualiza(0))
            Assert.True(sMsg = "", sMsg)    ' it returns True also when it ends well
        Finally
            cnnSEM.Close()
            cnnSEM = cnnAnterior
        End Try
    End Sub

    <Fact>
    Public Sub FillDevuelveElEsquemaJet()
        Abrir()
        ' No row has IdCta -1, so only the schema arrives.
        Dim t = Llenar("SELECT * FROM Catalogo_Cuentas WHERE IdCta = -1")
        Assert.Equal("IdCta", t.PrimaryKey.Single().ColumnName)
        Assert.True(t.Columns("IdCta").AutoIncrement)
        Assert.Equal(GetType(Integer), t.Columns("IdCta").DataType)
        Assert.Equal(GetType(Integer), t.Columns("IdSubCtaDe").DataType)   ' LONG
        Assert.Equal(GetType(Short), t.Columns("MovEj").DataType)          ' INTEGER
        Assert.Equal("Double", t.Columns("IVA_Porc").DataType.Name)
        Assert.Equal(GetType(Boolean), t.Columns("Afectable").DataType)
        Assert.Equal(GetType(Date), t.Columns("F_Alta").DataType)
        Assert.Equal(100, t.Columns("NumCta").MaxLength)
        Assert.Null(t.Columns("NoExiste"))
        ' An unknown table or column raises an error from SQLite rather than returning an empty
        ' table.
        Assert.ThrowsAny(Of Exception)(Sub() Llenar("SELECT * FROM NoExiste WHERE Id = 0"))
        Assert.ThrowsAny(Of Exception)(Sub() Llenar("SELECT NoExiste FROM Catalogo_Cuentas"))
    End Sub

    <Fact>
    Public Sub BooleanosFechasYTextoComoEnJet()
        Abrir()
        Dim f As New Date(2024, 6, 3, 15, 5, 0)
        ' The first account is dated 15:05 and the second at midnight of the same day. This lets
        ' the date queries tell time-of-day apart from the date alone.
        Dim id = Cuenta("ZZ0-01-000", True, f)
        Cuenta("ZZ0-02-000", False, f.Date)
        Assert.Equal(id, Llenar("SELECT * FROM Catalogo_Cuentas WHERE Afectable = -1 AND NumCta Like 'ZZ0%'").Rows(0)("IdCta"))
        Assert.Equal(1, Llenar("SELECT * FROM Catalogo_Cuentas WHERE Afectable = True AND NumCta Like 'ZZ0%'").Rows.Count)
        Assert.Equal(1, Llenar("SELECT * FROM Catalogo_Cuentas WHERE Afectable = False AND NumCta Like 'ZZ0%'").Rows.Count)
        Assert.Equal(1, Llenar("SELECT * FROM Catalogo_Cuentas WHERE F_Alta = " & pffFecha_Busq(f, True)).Rows.Count)
        Assert.Equal(1, Llenar("SELECT * FROM Catalogo_Cuentas WHERE F_Alta = " & pffFecha_Busq(f.Date)).Rows.Count)
        ' Jet #m/d/yyyy# literals bracket the whole day, so both accounts match.
        Assert.Equal(2, Llenar("SELECT * FROM Catalogo_Cuentas WHERE F_Alta >= #6/3/2024# AND F_Alta < #6/4/2024#").Rows.Count)
        Assert.Equal(f, Llenar("SELECT * FROM Catalogo_Cuentas WHERE IdCta = " & id).Rows(0)("F_Alta"))
        ' The text comparison ignores case, as Jet does: 'CUENTA' matches the stored 'Cuenta'.
        Assert.Equal(1, Llenar("SELECT * FROM Catalogo_Cuentas WHERE NomCta = 'CUENTA ZZ0-01-000'").Rows.Count)
        ' the builder's UPDATE and DELETE find the row by its key, also after a fill that joins
        Ejecutar("INSERT INTO Catalogo_SubCuentas (IdCta, IdSubCuenta1) VALUES (" & id & ", 0)")
        Dim sJoin = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas INNER JOIN Catalogo_SubCuentas ON Catalogo_Cuentas.IdCta = Catalogo_SubCuentas.IdCta"
        Dim ds As New DataSet
        ' Find works after a join because Fill keys the table on the SELECT's base table, which is
        ' the table of its first column. The same DataSet is passed to Guardar so the changed row
        ' is written.
        Llenar(sJoin, ds).Rows.Find(id)("NomCta") = "Cambiada" : Guardar(sJoin, ds)
        Assert.Equal("Cambiada", Llenar("SELECT NomCta FROM Catalogo_Cuentas WHERE IdCta = " & id).Rows(0)(0))
        ds.Tables("T").Rows.Find(id).Delete() : Guardar(sJoin, ds)
        Assert.Equal(0, Llenar("SELECT * FROM Catalogo_Cuentas WHERE IdCta = " & id).Rows.Count)
    End Sub

    <Fact>
    Public Sub ConsultasConSintaxisJet()
        Abrir()
        Cuenta("ZZ1-00-000", True, Date.Today, "XAXX010101000")
        Cuenta("ZZ2-00-000", True, Date.Today)
        ' & keeps Jet's rule Null & x = x; "double quotes" are text; IsNull()
        Dim t = Llenar("SELECT NumCta & "" - "" & RFC AS Cuenta FROM Catalogo_Cuentas WHERE NumCta Like 'ZZ%' ORDER BY NumCta")
        ' RFC is Null in the second account, yet the concatenation still yields "ZZ2-00-000 - "
        ' instead of Null.
        Assert.Equal({"ZZ1-00-000 - XAXX010101000", "ZZ2-00-000 - "}, t.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
        Assert.Equal(1, Llenar("SELECT * FROM Catalogo_Cuentas WHERE NumCta Like 'ZZ%' AND (IsNull(RFC) OR RFC = '')").Rows.Count)
        Assert.Equal("ZZ2-00-000", Llenar("SELECT TOP 1 NumCta FROM Catalogo_Cuentas ORDER BY NumCta DESC").Rows(0)(0))
        ' UNION SELECT TOP 1 adds the "none" row (pfrCC_DataSet4)
        Dim ds As New DataSet
        pfrCC_DataSet4(ds, "Catalogo_Cuentas.NumCta Like 'ZZ%'", True, False)
        Assert.Equal({"--Sin Cuenta Seleccionada--", "ZZ1-00-000", "ZZ2-00-000"}, ds.Tables("Catalogo_Cuentas").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("NumCta"))).ToArray())
        ' key/value with a positional parameter, written back through the builder
        Assert.False(pfrEM_Config_Guardar("PruebaBD", "v1.00"))
        Assert.Equal("v1.00", pfrEM_Config("pruebabd"))
    End Sub

    <Fact>
    Public Sub DefinicionesYCambiosDeTablas()
        Abrir()
        ' Jet DDL types COUNTER, Text(n) and YesNo, plus a named PRIMARY KEY constraint, must be
        ' accepted.
        Ejecutar("CREATE TABLE PruebaBD (IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, Nombre Text(10), Activo YesNo)")
        Ejecutar("ALTER TABLE PruebaBD ADD Fecha DATE, Importe DOUBLE, Veces INTEGER")
        Ejecutar("ALTER TABLE PruebaBD ADD COLUMN Nota MEMO")
        Ejecutar("INSERT INTO PruebaBD (Nombre, Activo, Fecha) VALUES ('uno', True, #01-15-2024 10:30:00#)")
        ' Widens the column after a row exists; the next Fill must report the new width of 40.
        Ejecutar("ALTER TABLE PruebaBD ALTER COLUMN Nombre TEXT(40)")
        Dim t = Llenar("SELECT * FROM PruebaBD")
        Assert.Equal(40, t.Columns("Nombre").MaxLength)
        Assert.Equal(GetType(Short), t.Columns("Veces").DataType)
        Assert.Equal(New Date(2024, 1, 15, 10, 30, 0), t.Rows(0)("Fecha"))
        Assert.True(CBool(t.Rows(0)("Activo")))
        Ejecutar("DROP TABLE Catalogo_SATv120")
        ' Recreates the dropped table from Catalogo_SAT with SELECT INTO; the equal counts show
        ' every row was copied.
        Ejecutar("SELECT * INTO Catalogo_SATv120 FROM Catalogo_SAT")
        Assert.Equal(Llenar("SELECT Count(*) FROM Catalogo_SAT").Rows(0)(0), Llenar("SELECT Count(*) FROM Catalogo_SATv120").Rows(0)(0))
        ' DELETE * and UPDATE ... LEFT JOIN (pfrCFDI_VerifDatosXML_DatosPoliza with no UUIDs)
        Ejecutar("INSERT INTO Poliza_CFDI (IdPoliza, UUID_CFDI) VALUES (0, 'A')")
        Ejecutar("INSERT INTO Poliza_CFDI (IdPoliza, UUID_CFDI) VALUES (999, 'B')")
        pfrCFDI_VerifDatosXML_DatosPoliza("")
        Dim pc = Llenar("SELECT * FROM Poliza_CFDI")
        ' The row with IdPoliza 0 is removed, and the row for the missing poliza 999 stays with
        ' its IdPoliza reset to 0.
        Assert.Equal("B", pc.Rows.Cast(Of DataRow).Single()("UUID_CFDI"))
        Assert.Equal(0, pc.Rows(0)("IdPoliza"))
        ' Jet's "DELETE table.*" form, with 'b' matching the stored 'B' regardless of case.
        Ejecutar("DELETE Poliza_CFDI.* FROM Poliza_CFDI WHERE UUID_CFDI = 'b'")
        Assert.Equal(0, Llenar("SELECT * FROM Poliza_CFDI").Rows.Count)
    End Sub

    <Fact>
    Public Sub IndicesDelINPCPorMes()
        Entorno.Preparar()
        Assert.Equal(134.065, pfrTT_INPC_Factor(#3/15/2024#), 3)
        ' A date beyond the table falls back to the latest month and shows a message naming INPC.
        Dim sMsg = Mensajes(Sub() Assert.Equal(137.949, pfrTT_INPC_Factor(#3/15/2090#), 3))   ' TOP 1 ... ORDER BY Mes DESC
        Assert.Contains("INPC", sMsg)
    End Sub

    <Fact>
    Public Sub ArchivoCerradoSePuedeCopiarYUnoAusenteNoSeAbre()
        Abrir()
        Dim sArchivo = AP_DBu_EMA.Replace("\", "/")
        cnnEMA.Close()
        ' Open sets journal_mode=DELETE, so after Close no -journal file is left and the database
        ' file alone can be copied.
        Assert.False(File.Exists(sArchivo & "-journal"))
        Dim cnn As Object = Activator.CreateInstance(Tipo("OleDbConnection"), "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sArchivo & ".no")
        ' Open checks that the file exists before SQLite sees the path; otherwise SQLite would
        ' create an empty database there, which the next assertion rules out.
        Assert.ThrowsAny(Of Exception)(Sub() cnn.Open())
        Assert.False(File.Exists(sArchivo & ".no"))
        Assert.ThrowsAny(Of Exception)(Sub() Ejecutar("DELETE * FROM Poliza_CFDI"))    ' needs an open connection
        ' Reopened so tests that run later still find cnnEMA open.
        cnnEMA.Open()
    End Sub

End Class

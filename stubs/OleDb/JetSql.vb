' Stands in for System.Data.OleDb (Jet 4.0) over SQLite: the Jet SQL translator and the
' statement runner behind OleDbCommand and OleDbDataAdapter.
' Storage: Jet types are kept as the declared SQLite types, so a Fill gives Jet's .NET types back:
'   COUNTER -> INTEGER PRIMARY KEY AUTOINCREMENT (Int32, AutoIncrement)   LONG -> LONG (Int32)
'   INTEGER -> SHORT (Int16)   DOUBLE -> DOUBLE   LOGICAL/YESNO -> LOGICAL (Boolean, True stored as -1, Null stored as 0)
'   DATE -> JETDATE (DateTime, stored as text yyyy-MM-dd HH:mm:ss)   TEXT(n) -> TEXT(n) COLLATE NOCASE
'   MEMO -> LONGTEXT COLLATE NOCASE
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql

        Private Const FormatoFecha As String = "yyyy-MM-dd HH:mm:ss"
        Private Const AnchoMemo As Integer = 536870910

        Friend Class Columna
            Public Nombre, TablaBase, ColumnaBase As String
            Public Tipo As Type
            Public Ancho As Integer = -1
            Public AutoIncremento, EsClave As Boolean

            Public Function Copia() As Columna
                Return DirectCast(MemberwiseClone(), Columna)
            End Function
        End Class

        Friend Class Resultado
            Public Columnas As New List(Of Columna)
            Public Filas As New List(Of Object())

            ' The table of the first column that comes from a table: the one Update writes.
            Public Function TablaPrincipal() As String
                Return If(Columnas.FirstOrDefault(Function(c) c.TablaBase <> "")?.TablaBase, "")
            End Function

            Public Function Clave() As Integer()
                Dim t = TablaPrincipal()
                Dim vistos As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                Return Enumerable.Range(0, Columnas.Count).Where(Function(i) Columnas(i).EsClave AndAlso
                    String.Equals(Columnas(i).TablaBase, t, StringComparison.OrdinalIgnoreCase) AndAlso vistos.Add(Columnas(i).ColumnaBase)).ToArray()
            End Function

            ' A join can repeat the main table's key: then the fill gets no primary key.
            Public Function ClaveUnica(clave As Integer()) As Boolean
                Dim vistos As New HashSet(Of String)
                For Each f In Filas
                    If clave.Any(Function(i) f(i) Is DBNull.Value) Then Return False
                    If Not vistos.Add(String.Join(ChrW(1), clave.Select(Function(i) f(i).ToString()))) Then Return False
                Next
                Return True
            End Function
        End Class

        ' ---------------------------------------------------------------- running statements

        Friend Shared Function Consultar(db As SqliteConnection, sql As String, valores As Object()) As Resultado
            Dim res As New Resultado
            Dim t = Traducir(sql)
            Using cmd = Comando(db, String.Concat(t), valores), r = cmd.ExecuteReader()
                Dim nombres As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                For Each e In Esquema(db, t, r)
                    Dim c = e.Copia()
                    Dim n = 1
                    While Not nombres.Add(c.Nombre)
                        c.Nombre = e.Nombre & n : n += 1
                    End While
                    res.Columnas.Add(c)
                Next
                While r.Read()
                    Dim fila(r.FieldCount - 1) As Object
                    For i = 0 To r.FieldCount - 1
                        Try
                            fila(i) = r.GetValue(i)
                        Catch ex As FormatException
                            fila(i) = DBNull.Value
                        End Try
                    Next
                    res.Filas.Add(fila)
                End While
            End Using
            For i = 0 To res.Columnas.Count - 1
                Dim c = res.Columnas(i), col = i
                If c.Tipo Is Nothing Then c.Tipo = TipoDeValores(res.Filas.Select(Function(f) f(col)))
                For Each f In res.Filas
                    f(i) = Convertir(f(i), c.Tipo)
                Next
            Next
            Return res
        End Function

        ' Column schemas by file, schema version and statement shape (literals left out), because
        ' Mono's GetSchemaTable is slow and the program fills the same shapes over and over.
        Private Shared ReadOnly Esquemas As New Dictionary(Of String, Columna())

        Private Shared Function Esquema(db As SqliteConnection, t As List(Of String), r As SqliteDataReader) As Columna()
            Dim version As Object
            Using cmd As New SqliteCommand("PRAGMA schema_version", db)
                version = cmd.ExecuteScalar()
            End Using
            Dim clave = db.ConnectionString & "|" & version & "|" & String.Concat(t.Select(Function(x) If(x.StartsWith("'"), "'", If(x <> "" AndAlso Char.IsDigit(x(0)), "0", x)))) &
                "|" & String.Join(",", Enumerable.Range(0, r.FieldCount).Select(Function(i) r.GetName(i)))
            Dim cols As Columna() = Nothing
            SyncLock Esquemas
                If Esquemas.TryGetValue(clave, cols) Then Return cols
            End SyncLock
            Dim union = Buscar(t, 0, "UNION") >= 0   ' a UNION's columns come from no single table: no key, no width
            Dim tabla = r.GetSchemaTable()
            cols = New Columna(r.FieldCount - 1) {}
            For i = 0 To r.FieldCount - 1
                Dim e = tabla.Rows(i)
                Dim c As New Columna With {.Nombre = r.GetName(i), .TablaBase = Texto(e("BaseTableName")), .ColumnaBase = Texto(e("BaseColumnName")),
                    .EsClave = e("IsKey") IsNot DBNull.Value AndAlso CBool(e("IsKey")), .AutoIncremento = e("IsAutoIncrement") IsNot DBNull.Value AndAlso CBool(e("IsAutoIncrement"))}
                Select Case Texto(e("DataTypeName")).ToUpperInvariant()
                    Case "INTEGER", "LONG" : c.Tipo = GetType(Integer)
                    Case "SHORT" : c.Tipo = GetType(Short)
                    Case "DOUBLE" : c.Tipo = GetType(Double)
                    Case "LOGICAL" : c.Tipo = GetType(Boolean)
                    Case "JETDATE" : c.Tipo = GetType(Date)
                    Case "TEXT" : c.Tipo = GetType(String) : c.Ancho = If(CInt(e("ColumnSize")) < Integer.MaxValue, CInt(e("ColumnSize")), 255)
                    Case "LONGTEXT" : c.Tipo = GetType(String) : c.Ancho = AnchoMemo
                End Select
                If union Then c.TablaBase = "" : c.EsClave = False : c.Ancho = If(c.Tipo Is GetType(String), AnchoMemo, -1)
                cols(i) = c
            Next
            SyncLock Esquemas
                Esquemas(clave) = cols
            End SyncLock
            Return cols
        End Function

        ' Expressions (Count, Sum, constants, a date literal in the SELECT list) get their type from their values.
        Private Shared Function TipoDeValores(valores As IEnumerable(Of Object)) As Type
            Dim v = valores.Where(Function(x) x IsNot DBNull.Value).ToList()
            ' With no non-null values an expression column becomes String, while Jet types it by
            ' the expression itself, so a Count column is Int32 even when no rows come back.
            If v.Count = 0 Then Return GetType(String)
            If v.All(Function(x) TypeOf x Is Long) Then Return If(v.All(Function(x) CLng(x) >= Integer.MinValue AndAlso CLng(x) <= Integer.MaxValue), GetType(Integer), GetType(Long))
            If v.All(Function(x) TypeOf x Is Long OrElse TypeOf x Is Double) Then Return GetType(Double)
            If v.All(Function(x) TypeOf x Is String AndAlso Regex.IsMatch(CStr(x), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d$")) Then Return GetType(Date)
            Return GetType(String)
        End Function

        Friend Shared Function Convertir(v As Object, tipo As Type) As Object
            If v Is Nothing OrElse v Is DBNull.Value Then Return DBNull.Value
            If v.GetType() Is tipo Then Return v
            Try
                If tipo Is GetType(Boolean) Then Return Convert.ToDouble(v, CultureInfo.InvariantCulture) <> 0
                If tipo Is GetType(Date) Then
                    If TypeOf v Is String Then
                        Dim f As Date
                        If Date.TryParseExact(CStr(v), FormatoFecha, CultureInfo.InvariantCulture, DateTimeStyles.None, f) Then Return f
                        Return Date.Parse(CStr(v), CultureInfo.InvariantCulture)
                    End If
                    Return DBNull.Value
                End If
                If tipo Is GetType(String) AndAlso TypeOf v Is Date Then Return CDate(v).ToString(FormatoFecha, CultureInfo.InvariantCulture)
                Return Convert.ChangeType(v, tipo, CultureInfo.InvariantCulture)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                Return DBNull.Value
            End Try
        End Function

        ' A value for a DataTable column: its type, text cut to the column's width.
        Friend Shared Function AlTipo(v As Object, dc As DataColumn) As Object
            v = Convertir(v, dc.DataType)
            If TypeOf v Is String AndAlso dc.MaxLength > 0 AndAlso CStr(v).Length > dc.MaxLength Then Return CStr(v).Substring(0, dc.MaxLength)
            Return v
        End Function

        ' What SQLite stores: True as -1 (Jet), dates as text in one format.
        Private Shared Function ValorDb(v As Object) As Object
            If v Is Nothing OrElse v Is DBNull.Value Then Return DBNull.Value
            If TypeOf v Is Boolean Then Return If(CBool(v), -1, 0)
            If TypeOf v Is Date Then Return CDate(v).ToString(FormatoFecha, CultureInfo.InvariantCulture)
            If TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return Convert.ToDouble(v)
            Return v
        End Function

        Private Shared Function Comando(db As SqliteConnection, sql As String, valores As IEnumerable(Of Object)) As SqliteCommand
            Dim cmd As New SqliteCommand(sql, db)
            If valores IsNot Nothing Then
                For Each v In valores
                    cmd.Parameters.Add(New SqliteParameter With {.Value = ValorDb(v)})
                Next
            End If
            Return cmd
        End Function

        Private Shared Function Directo(db As SqliteConnection, sql As String, Optional valores As IEnumerable(Of Object) = Nothing) As Integer
            Using cmd = Comando(db, sql, valores)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ' ExecuteNonQuery: DDL and the Jet-only statement forms are rewritten here; valores Nothing = SQLite text as is.
        Friend Shared Function Ejecutar(db As SqliteConnection, sql As String, valores As Object()) As Integer
            If valores Is Nothing Then Return Directo(db, sql)
            Dim t = Traducir(sql)
            Dim texto = String.Concat(t).Trim()
            Dim m = Regex.Match(texto, "^CREATE\s+TABLE\s+(\S+)\s*\((.*)\)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then Return Directo(db, "CREATE TABLE " & m.Groups(1).Value & " (" & String.Join(", ", Partir(m.Groups(2).Value).Select(AddressOf Definicion)) & ")")
            m = Regex.Match(texto, "^ALTER\s+TABLE\s+(\S+)\s+(ADD|ALTER)\s+(?:COLUMN\s+)?(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success AndAlso m.Groups(2).Value.ToUpperInvariant() = "ADD" Then
                For Each d In Partir(m.Groups(3).Value)
                    Directo(db, "ALTER TABLE " & m.Groups(1).Value & " ADD COLUMN " & Definicion(d))
                Next
                Return 0
            End If
            If m.Success Then Return CambiarColumna(db, m.Groups(1).Value, m.Groups(3).Value)
            m = Regex.Match(texto, "^SELECT\s+\*\s+INTO\s+(\S+)\s+FROM\s+(\S+)(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then Return SeleccionarEn(db, m.Groups(1).Value, m.Groups(2).Value, m.Groups(3).Value, valores)
            Dim iSet = Buscar(t, 0, "SET")
            If Palabra(t, Siguiente(t, -1), "UPDATE") AndAlso iSet > 0 Then
                Dim iJoin = Buscar(t, 0, "JOIN")
                If iJoin > 0 AndAlso iJoin < iSet Then
                    texto = ActualizarConJoin(t, iSet)
                Else
                    ' SET T.col = ... -> SET col = ... (SQLite takes no qualifier there)
                    Dim iWhere = Buscar(t, iSet, "WHERE"), nivel = 0
                    For j = iSet + 1 To If(iWhere < 0, t.Count, iWhere) - 3
                        If nivel = 0 AndAlso (Anterior(t, j) = iSet OrElse t(Anterior(t, j)) = ",") AndAlso t(j + 1) = "." Then t(j) = "" : t(j + 1) = ""
                        nivel += Delta(t(j))
                    Next
                    texto = String.Concat(t)
                End If
            End If
            Return Directo(db, texto, valores)
        End Function

        ' Adapter Update: one INSERT / UPDATE / DELETE per changed row of the base table, found by its primary key.
        Friend Shared Function Guardar(db As SqliteConnection, base As Resultado, t As DataTable, filas As DataRow()) As Integer
            Dim tabla = base.TablaPrincipal()
            If tabla = "" Then Throw New InvalidOperationException("Dynamic SQL generation is not supported against a SelectCommand that does not return any base table information.")
            Dim pk As New List(Of String), auto = ""
            Using cmd = Comando(db, "PRAGMA table_info(" & Ident(tabla) & ")", Nothing), r = cmd.ExecuteReader()
                While r.Read()
                    If CInt(r("pk")) > 0 Then pk.Add(CStr(r("name")))
                    If CInt(r("pk")) > 0 AndAlso CStr(r("type")).ToUpperInvariant() = "INTEGER" Then auto = CStr(r("name"))
                End While
            End Using
            ' DataTable column -> base column, for the base table's columns only
            Dim cols = base.Columnas.Where(Function(c) String.Equals(c.TablaBase, tabla, StringComparison.OrdinalIgnoreCase) AndAlso t.Columns.Contains(c.Nombre)).
                GroupBy(Function(c) c.ColumnaBase, StringComparer.OrdinalIgnoreCase).Select(Function(g) g.First()).ToList()
            Dim escribir = cols.Where(Function(c) Not String.Equals(c.ColumnaBase, auto, StringComparison.OrdinalIgnoreCase)).ToList()
            Dim claves = pk.Select(Function(p) cols.FirstOrDefault(Function(c) String.Equals(c.ColumnaBase, p, StringComparison.OrdinalIgnoreCase))).ToList()
            ' Rows are found by primary key alone and the count of rows affected is not checked,
            ' so no DBConcurrencyException is raised; the commands an OleDbCommandBuilder makes
            ' also compare the original values and raise one when nothing matches.
            Dim donde = " WHERE " & String.Join(" AND ", pk.Select(Function(p) Ident(p) & " = ?"))
            Dim n = 0
            Directo(db, "BEGIN")
            Try
                For Each fila In filas
                    Select Case fila.RowState
                        Case DataRowState.Added
                            Directo(db, "INSERT INTO " & Ident(tabla) & " (" & String.Join(", ", escribir.Select(Function(c) Ident(c.ColumnaBase))) & ") VALUES (" &
                                String.Join(", ", escribir.Select(Function(c) "?")) & ")", escribir.Select(Function(c) fila(c.Nombre)))
                        Case DataRowState.Modified, DataRowState.Deleted
                            If pk.Count = 0 OrElse claves.Contains(Nothing) Then Throw New InvalidOperationException("Dynamic SQL generation for the UpdateCommand is not supported against a SelectCommand that does not return any key column information.")
                            Dim clave = claves.Select(Function(c) fila(c.Nombre, DataRowVersion.Original))
                            If fila.RowState = DataRowState.Deleted Then
                                Directo(db, "DELETE FROM " & Ident(tabla) & donde, clave)
                            Else
                                Directo(db, "UPDATE " & Ident(tabla) & " SET " & String.Join(", ", escribir.Select(Function(c) Ident(c.ColumnaBase) & " = ?")) & donde,
                                    escribir.Select(Function(c) fila(c.Nombre)).Concat(clave))
                            End If
                    End Select
                    fila.AcceptChanges()
                    n += 1
                Next
            Finally
                Directo(db, "COMMIT")   ' rows written before an error stay written, as without a transaction in Jet
            End Try
            Return n
        End Function

        Private Shared Function Ident(nombre As String) As String
            Return "[" & nombre.Trim("["c, "]"c, """"c) & "]"
        End Function

        Private Shared Function Texto(v As Object) As String
            Return If(v Is DBNull.Value OrElse v Is Nothing, "", CStr(v))
        End Function

        ' ---------------------------------------------------------------- DDL

        ' Jet column definition -> SQLite ("Name TYPE[(n)] [CONSTRAINT x PRIMARY KEY]").
        Private Shared Function Definicion(d As String) As String
            Dim m = Regex.Match(d, "^\s*(\[[^\]]+\]|""[^""]+""|\w+)\s+(\w+)\s*(?:\(\s*(\d+)\s*\))?\s*(.*?)\s*$", RegexOptions.Singleline)
            If Not m.Success OrElse m.Groups(1).Value.ToUpperInvariant() = "CONSTRAINT" Then Return d
            Dim nombre = m.Groups(1).Value, resto = m.Groups(4).Value
            Dim tipo = m.Groups(2).Value.ToUpperInvariant()
            ' Types not listed here, CURRENCY among them, are kept as written, and Fill then types
            ' those columns from their values, whereas Jet gives Currency as Decimal.
            Select Case tipo
                Case "COUNTER" : Return nombre & " INTEGER PRIMARY KEY AUTOINCREMENT"
                Case "INTEGER" : tipo = "SHORT"
                Case "YESNO", "LOGICAL" : tipo = "LOGICAL NOT NULL ON CONFLICT REPLACE DEFAULT 0"   ' Jet: a Yes/No value is never Null
                Case "DATE" : tipo = "JETDATE"
                Case "MEMO" : tipo = "LONGTEXT COLLATE NOCASE"
                ' NOCASE folds only ASCII letters, so Ñ and ñ or Á and á compare as different
                ' here, while Jet ignores their case too.
                Case "TEXT" : tipo = "TEXT(" & If(m.Groups(3).Value = "", "255", m.Groups(3).Value) & ") COLLATE NOCASE"
            End Select
            Return nombre & " " & tipo & If(resto = "", "", " " & resto)
        End Function

        ' Splits at the commas outside parentheses and quotes.
        Private Shared Function Partir(s As String) As List(Of String)
            Dim partes As New List(Of String), nivel = 0, ini = 0, enTexto = False
            For i = 0 To s.Length - 1
                Select Case s(i)
                    Case "'"c : enTexto = Not enTexto
                    Case "("c : If Not enTexto Then nivel += 1
                    Case ")"c : If Not enTexto Then nivel -= 1
                    Case ","c
                        If Not enTexto AndAlso nivel = 0 Then partes.Add(s.Substring(ini, i - ini).Trim()) : ini = i + 1
                End Select
            Next
            partes.Add(s.Substring(ini).Trim())
            Return partes.Where(Function(p) p <> "").ToList()
        End Function

        Private Shared Function DefinicionTabla(db As SqliteConnection, tabla As String, ByRef nombre As String) As List(Of String)
            Using cmd = Comando(db, "SELECT name, sql FROM sqlite_master WHERE type = 'table' AND name = ? COLLATE NOCASE", {tabla.Trim("["c, "]"c)}), r = cmd.ExecuteReader()
                If Not r.Read() Then Return Nothing
                nombre = CStr(r("name"))
                Dim m = Regex.Match(CStr(r("sql")), "^[^(]*\((.*)\)\s*$", RegexOptions.Singleline)
                Return Partir(m.Groups(1).Value)
            End Using
        End Function

        ' ALTER COLUMN: SQLite has none, so the table is rebuilt with the new definition.
        Private Shared Function CambiarColumna(db As SqliteConnection, tabla As String, def As String) As Integer
            Dim nombre = ""
            Dim defs = DefinicionTabla(db, tabla, nombre)
            ' Errors here are InvalidOperationException carrying Jet's message text, while Jet
            ' raises OleDbException.
            If defs Is Nothing Then Throw New InvalidOperationException("The Microsoft Jet database engine cannot find the input table or query '" & tabla & "'.")
            Dim col = Regex.Match(def, "^\s*(\S+)").Groups(1).Value.Trim("["c, "]"c)
            Dim i = defs.FindIndex(Function(d) String.Equals(Regex.Match(d, "^\s*(\S+)").Groups(1).Value.Trim("["c, "]"c, """"c), col, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Throw New InvalidOperationException("Field '" & col & "' not found in table '" & tabla & "'.")
            Dim resto = Regex.Replace(Regex.Match(defs(i), "^\s*\S+\s+\w+\s*(?:\(\s*\d+\s*\))?(.*)$", RegexOptions.Singleline).Groups(1).Value, "COLLATE\s+NOCASE|NOT NULL ON CONFLICT REPLACE DEFAULT 0", "", RegexOptions.IgnoreCase)
            defs(i) = Definicion(def & " " & resto)
            Dim tmp = Ident(nombre & "__jet")
            ' The rebuilt table keeps none of the old table's indexes, as DROP TABLE removes them,
            ' whereas Jet's ALTER COLUMN leaves them in place.
            Directo(db, "BEGIN; CREATE TABLE " & tmp & " (" & String.Join(", ", defs) & "); INSERT INTO " & tmp & " SELECT * FROM " & Ident(nombre) &
                    "; DROP TABLE " & Ident(nombre) & "; ALTER TABLE " & tmp & " RENAME TO " & Ident(nombre) & "; COMMIT")
            Return 0
        End Function

        ' SELECT * INTO T FROM S: creates T with S's layout when missing, then copies the shared columns.
        Private Shared Function SeleccionarEn(db As SqliteConnection, destino As String, origen As String, resto As String, valores As Object()) As Integer
            Dim nd = "", no = ""
            Dim defsOrigen = DefinicionTabla(db, origen, no)
            If defsOrigen Is Nothing Then Throw New InvalidOperationException("The Microsoft Jet database engine cannot find the input table or query '" & origen & "'.")
            Dim defsDestino = DefinicionTabla(db, destino, nd)
            ' An existing destination gets the rows appended, and a new one copies the source's
            ' primary key and AUTOINCREMENT; Jet refuses SELECT INTO an existing table and makes a
            ' new one without keys.
            If defsDestino Is Nothing Then
                Directo(db, "CREATE TABLE " & Ident(destino) & " (" & String.Join(", ", defsOrigen) & ")")
                defsDestino = defsOrigen
            End If
            Dim nombres = Function(defs As List(Of String)) defs.Select(Function(d) Regex.Match(d, "^\s*(\S+)").Groups(1).Value.Trim("["c, "]"c, """"c).ToUpperInvariant())
            Dim comunes = String.Join(", ", nombres(defsDestino).Intersect(nombres(defsOrigen)).Where(Function(c) c <> "CONSTRAINT").Select(AddressOf Ident))
            Return Directo(db, "INSERT INTO " & Ident(destino) & " (" & comunes & ") SELECT " & comunes & " FROM " & Ident(origen) & resto, valores)
        End Function

        ' UPDATE A [AS x] JOIN B ON ... SET A.c = e [WHERE w]  ->  correlated subqueries over the same join.
        Private Shared Function ActualizarConJoin(t As List(Of String), iSet As Integer) As String
            Dim iWhere = Buscar(t, iSet, "WHERE")
            Dim desde = String.Concat(t.Skip(Siguiente(t, -1) + 1).Take(iSet - Siguiente(t, -1) - 1)).Trim()
            Dim asignaciones = String.Concat(t.Skip(iSet + 1).Take(If(iWhere < 0, t.Count, iWhere) - iSet - 1))
            Dim donde = If(iWhere < 0, "", String.Concat(t.Skip(iWhere + 1)).Trim())
            Dim m = Regex.Match(desde, "^[\s(]*(\[[^\]]+\]|\w+)(?:\s+(?:AS\s+)?(\[[^\]]+\]|\w+))?", RegexOptions.IgnoreCase)
            Dim tabla = m.Groups(1).Value, apodo = m.Groups(2).Value
            If apodo = "" OrElse Regex.IsMatch(apodo, "^(INNER|LEFT|RIGHT|JOIN|ON|CROSS|OUTER)$", RegexOptions.IgnoreCase) Then apodo = tabla
            Dim filtro = If(donde = "", "", " AND (" & donde & ")")
            Dim sets = Partir(asignaciones).Select(Function(a)
                                                       Dim p = Regex.Match(a, "^\s*([^=]+?)\s*=\s*(.*)$", RegexOptions.Singleline)
                                                       Dim col = p.Groups(1).Value.Substring(p.Groups(1).Value.LastIndexOf("."c) + 1)
                                                       Return col & " = (SELECT " & p.Groups(2).Value & " FROM " & desde & " WHERE " & apodo & ".rowid = jet_t.rowid" & filtro & ")"
                                                   End Function)
            Return "UPDATE " & tabla & " AS jet_t SET " & String.Join(", ", sets) &
                   " WHERE rowid IN (SELECT " & apodo & ".rowid FROM " & desde & If(donde = "", "", " WHERE " & donde) & ")"
        End Function

        ' ---------------------------------------------------------------- Jet SQL -> SQLite, token by token

        ' Tokens: 'text' (double-quoted strings and #dates# become 'text'), [names], words, numbers, one space, symbols.
        Friend Shared Function Traducir(sql As String) As List(Of String)
            ' LIKE patterns pass unchanged, so Jet's * and ? wildcards are literal characters in
            ' SQLite rather than matching any text or any one character.
            Dim t = Partes(sql)
            Dim i As Integer
            For j = 0 To t.Count - 1
                If (Palabra(t, j, "TRUE") OrElse Palabra(t, j, "FALSE")) AndAlso Not (j > 0 AndAlso t(j - 1) = ".") Then t(j) = If(Palabra(t, j, "TRUE"), "-1", "0")
            Next
            ' x = Not y -> x = -(NOT y): Jet's Not of a Yes/No value gives -1 or 0
            For j = 0 To t.Count - 1
                Dim n = Siguiente(t, j)
                If t(j) = "=" AndAlso Palabra(t, n, "NOT") Then
                    t.Insert(FinOperando(t, Siguiente(t, n)) + 1, ")")
                    t(n) = "-(NOT"
                End If
            Next
            ' IsNull(x) -> ((x) IS NULL)
            i = -1
            While i + 1 < t.Count
                i += 1
                Dim p = Siguiente(t, i)
                If Palabra(t, i, "ISNULL") AndAlso p > 0 AndAlso t(p) = "(" Then
                    t.Insert(Cierre(t, p) + 1, " IS NULL)")
                    t(i) = "("
                End If
            End While
            ' a & b -> IFNULL(a,'') || IFNULL(b,'') (Jet: Null & x = x)
            Dim k = t.IndexOf("&")
            While k >= 0
                Envolver(t, Siguiente(t, k), FinOperando(t, Siguiente(t, k)))
                Dim i1 = Anterior(t, k), i0 = InicioOperando(t, i1)
                Envolver(t, i0, i1)
                k -= i1 - i0
                t(k) = "||"
                k = t.IndexOf("&", k)
            End While
            ' DELETE * FROM / DELETE T.* FROM -> DELETE FROM
            Dim iDel = Siguiente(t, -1)
            If Palabra(t, iDel, "DELETE") Then
                Dim iFrom = Buscar(t, iDel, "FROM")
                For j = iDel + 1 To iFrom - 1 : t(j) = " " : Next
            End If
            ' ORDER BY before UNION (only the whole compound can be sorted in SQLite): dropped
            For i = 0 To t.Count - 1
                Dim u = If(Palabra(t, i, "ORDER"), Buscar(t, i, "UNION"), -1)
                For j = i To u - 1 : t(j) = " " : Next
            Next
            ' SELECT [DISTINCT] TOP n ... -> ... LIMIT n; a UNION branch becomes SELECT * FROM (... LIMIT n)
            i = -1
            While i + 1 < t.Count
                i += 1
                If Not Palabra(t, i, "SELECT") Then Continue While
                Dim iTop = Siguiente(t, i)
                If Palabra(t, iTop, "DISTINCT") Then iTop = Siguiente(t, iTop)
                If Not Palabra(t, iTop, "TOP") Then Continue While
                ' TOP n PERCENT is not handled, and LIMIT stops at exactly n rows, while Jet's TOP
                ' also returns every row tied with the last one in the sort order.
                Dim iNum = Siguiente(t, iTop), n = t(iNum)
                t(iTop) = "" : t(iNum) = ""
                Dim nivel = Profundidad(t, i), prevUnion = Palabra(t, Anterior(t, i), "UNION") OrElse Palabra(t, Anterior(t, i), "ALL")
                Dim fin = t.Count, sigUnion = False
                For j = i + 1 To t.Count - 1
                    Dim pj = Profundidad(t, j)
                    If t(j) = ")" AndAlso pj = nivel Then fin = j : Exit For
                    If pj <> nivel Then Continue For
                    If Palabra(t, j, "UNION") Then fin = j : sigUnion = True : Exit For
                    If prevUnion AndAlso Palabra(t, j, "ORDER") Then fin = j : Exit For
                Next
                If prevUnion OrElse sigUnion Then
                    t.Insert(fin, " LIMIT " & n & ") ")
                    t(i) = "SELECT * FROM (SELECT"
                Else
                    t.Insert(fin, " LIMIT " & n & " ")
                End If
            End While
            Return t
        End Function

        Private Shared Function Partes(sql As String) As List(Of String)
            Dim t As New List(Of String), i = 0
            While i < sql.Length
                Dim ch = sql(i), j = i + 1
                If ch = "'"c OrElse ch = """"c Then
                    Dim sb As New Text.StringBuilder
                    While j < sql.Length
                        If sql(j) = ch AndAlso j + 1 < sql.Length AndAlso sql(j + 1) = ch Then
                            sb.Append(ch) : j += 2
                        ElseIf sql(j) = ch Then
                            j += 1 : Exit While
                        Else
                            sb.Append(sql(j)) : j += 1
                        End If
                    End While
                    t.Add("'" & sb.ToString().Replace("'", "''") & "'")
                ElseIf ch = "#"c AndAlso sql.IndexOf("#"c, j) > 0 Then
                    j = sql.IndexOf("#"c, j) + 1
                    t.Add("'" & FechaJet(sql.Substring(i + 1, j - i - 2)).ToString(FormatoFecha, CultureInfo.InvariantCulture) & "'")
                ElseIf ch = "["c AndAlso sql.IndexOf("]"c, j) > 0 Then
                    j = sql.IndexOf("]"c, j) + 1
                    t.Add(sql.Substring(i, j - i))
                ElseIf Char.IsLetterOrDigit(ch) OrElse ch = "_"c Then
                    While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse (Char.IsDigit(ch) AndAlso sql(j) = "."c))
                        j += 1
                    End While
                    t.Add(sql.Substring(i, j - i))
                ElseIf Char.IsWhiteSpace(ch) Then
                    While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j))
                        j += 1
                    End While
                    t.Add(" ")
                ElseIf j < sql.Length AndAlso {"<>", "<=", ">="}.Contains(sql.Substring(i, 2)) Then
                    j += 1
                    t.Add(sql.Substring(i, 2))
                Else
                    t.Add(ch)
                End If
                i = j
            End While
            Return t
        End Function

        ' #M/d/yyyy#, #MM-d-yyyy#, #MM-d-yyyy HH:mm:ss# (month first, as Jet reads them); also #yyyy-MM-dd#.
        Private Shared Function FechaJet(s As String) As Date
            Dim m = Regex.Match(s.Trim(), "^(\d+)[/-](\d+)[/-](\d+)(?:\s+(.+))?$")
            If Not m.Success Then Return Date.Parse(s, CultureInfo.InvariantCulture)
            Dim a = CInt(m.Groups(1).Value), b = CInt(m.Groups(2).Value), c = CInt(m.Groups(3).Value)
            ' Month-first only: a first number over 12 raises an error here, while Jet reads such
            ' a literal day first, so #13/1/2020# is 13 January 2020.
            Dim f = If(m.Groups(1).Value.Length = 4, New Date(a, b, c), New Date(c, a, b))
            If m.Groups(4).Success Then f = f.Add(Date.Parse(m.Groups(4).Value, CultureInfo.InvariantCulture).TimeOfDay)
            Return f
        End Function

        Private Shared Function Palabra(t As List(Of String), i As Integer, p As String) As Boolean
            Return i >= 0 AndAlso i < t.Count AndAlso String.Equals(t(i), p, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function Siguiente(t As List(Of String), i As Integer) As Integer
            Do
                i += 1
            Loop While i < t.Count AndAlso t(i).Trim() = ""
            Return If(i < t.Count, i, -1)
        End Function

        Private Shared Function Anterior(t As List(Of String), i As Integer) As Integer
            Do
                i -= 1
            Loop While i >= 0 AndAlso t(i).Trim() = ""
            Return i
        End Function

        ' Parentheses a token opens (+) or closes (-); quoted text counts none.
        Private Shared Function Delta(tok As String) As Integer
            If tok.StartsWith("'") Then Return 0
            Return tok.Count(Function(c) c = "("c) - tok.Count(Function(c) c = ")"c)
        End Function

        Private Shared Function Profundidad(t As List(Of String), hasta As Integer) As Integer
            Return t.Take(hasta).Sum(AddressOf Delta)
        End Function

        ' Next token equal to the word p at the depth of desde, before that level closes.
        Private Shared Function Buscar(t As List(Of String), desde As Integer, p As String) As Integer
            Dim nivel = 0
            For i = Math.Max(desde, 0) To t.Count - 1
                If nivel = 0 AndAlso Palabra(t, i, p) Then Return i
                nivel += Delta(t(i))
                If nivel < 0 Then Return -1
            Next
            Return -1
        End Function

        Private Shared Function Cierre(t As List(Of String), abre As Integer) As Integer
            Dim nivel = 0
            For i = abre To t.Count - 1
                nivel += Delta(t(i))
                If nivel = 0 Then Return i
            Next
            Return t.Count - 1
        End Function

        ' Tokens a..b become the single token IFNULL(a..b,'').
        Private Shared Sub Envolver(t As List(Of String), a As Integer, b As Integer)
            Dim s = String.Concat(t.GetRange(a, b - a + 1))
            t.RemoveRange(a, b - a + 1)
            t.Insert(a, If(s.StartsWith("IFNULL("), s, "IFNULL(" & s & ",'')"))
        End Sub

        Private Shared Function FinOperando(t As List(Of String), i As Integer) As Integer
            If t(i) = "(" Then Return Cierre(t, i)
            If i + 1 < t.Count AndAlso t(i + 1) = "(" Then Return Cierre(t, i + 1)
            While i + 2 < t.Count AndAlso t(i + 1) = "."
                i += 2
            End While
            Return i
        End Function

        Private Shared Function InicioOperando(t As List(Of String), i As Integer) As Integer
            If t(i) = ")" Then
                Dim nivel = 0
                For j = i To 0 Step -1
                    If t(j) = ")" Then nivel += 1
                    If t(j) = "(" Then nivel -= 1
                    If nivel = 0 Then i = j : Exit For
                Next
                If i > 0 AndAlso Regex.IsMatch(t(i - 1), "^\w+$") Then i -= 1
                Return i
            End If
            While i >= 2 AndAlso t(i - 1) = "."
                i -= 2
            End While
            Return i
        End Function

    End Class

End Namespace

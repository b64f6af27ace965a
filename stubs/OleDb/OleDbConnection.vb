' Stands in for System.Data.OleDb (Jet 4.0) over SQLite (Mono.Data.Sqlite), because Mono has no
' OleDb. Each .md_ file is one SQLite file. Only the members the program uses are here; the Jet SQL
' the program writes is translated in JetSql.vb.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend Db As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ' Provider=...;Data Source=<path>;...: only Data Source counts (password and system database are ignored).
        Public Property ConnectionString As String = ""

        Public ReadOnly Property DataSource As String
            Get
                For Each parte In ConnectionString.Split(";"c)
                    Dim i = parte.IndexOf("="c)
                    If i > 0 AndAlso String.Equals(parte.Substring(0, i).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                        Return parte.Substring(i + 1).Trim().Replace("\"c, "/"c)
                    End If
                Next
                Return ""
            End Get
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Db Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Sub Open()
            If Db IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim ruta = DataSource
            If ruta = "" OrElse Not IO.File.Exists(ruta) Then Throw New IO.FileNotFoundException("Could not find file '" & ruta & "'.", ruta)
            Dim cn As New SqliteConnection("Data Source=" & ruta & ";Pooling=False")
            cn.Open()
            Db = cn
            ' Rollback journal (no file left after Close, files are copied right after), no fsync per statement.
            JetSql.Ejecutar(Db, "PRAGMA journal_mode=DELETE; PRAGMA synchronous=OFF; PRAGMA busy_timeout=10000", Nothing)
        End Sub

        Public Sub Close()
            If Db Is Nothing Then Return
            Dim cn = Db
            Db = Nothing
            cn.Close()
            cn.Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Friend Function Abierta() As SqliteConnection
            If Db Is Nothing Then Throw New InvalidOperationException("ExecuteNonQuery requires an open and available Connection. The connection's current state is closed.")
            Return Db
        End Function
    End Class

End Namespace

' Stands in for System.Data.OleDb (Jet 4.0) over SQLite: command, positional parameters and a
' reader that holds the whole result (no SQLite statement stays open after ExecuteReader).

Namespace Global.System.Data.OleDb

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    ' Parameters are positional ("?" in the SQL); their names are ignored, as in Jet.
    Public Class OleDbParameterCollection
        Inherits ObjectModel.Collection(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = parameterName, .Value = value}
            Add(p)
            Return p
        End Function

        Friend Function Valores() As Object()
            Return Me.Select(Function(p) p.Value).ToArray()
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String = ""
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            ' With no Connection set, this stub fails with a NullReferenceException, unlike OleDb,
            ' which throws InvalidOperationException.
            Return JetSql.Ejecutar(Connection.Abierta(), CommandText, Parameters.Valores())
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(JetSql.Consultar(Connection.Abierta(), CommandText, Parameters.Valores()))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly _res As JetSql.Resultado
        Private _fila As Integer = -1

        Friend Sub New(res As JetSql.Resultado)
            _res = res
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return _res.Filas.Count > 0
            End Get
        End Property

        Public Function Read() As Boolean
            _fila += 1
            Return _fila < _res.Filas.Count
        End Function

        Default Public ReadOnly Property Item(nombre As String) As Object
            Get
                Dim i = _res.Columnas.FindIndex(Function(c) String.Equals(c.Nombre, nombre, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New IndexOutOfRangeException(nombre)
                Return Item(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(i As Integer) As Object
            Get
                Return _res.Filas(_fila)(i)
            End Get
        End Property

        ''' <summary>
        ''' Close does nothing here, so Read and Item keep working after it, unlike OleDb, where a
        ''' closed reader throws InvalidOperationException.
        ''' </summary>
        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

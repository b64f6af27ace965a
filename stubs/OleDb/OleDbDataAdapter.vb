' Stands in for System.Data.OleDb (Jet 4.0) over SQLite: data adapter and command builder.
' Fill(DataSet, name) brings Jet's schema (primary key, Jet types, text widths, COUNTER as
' AutoIncrement) and merges into an existing table by key. Update(DataSet, name) writes the
' changed rows of the SELECT's base table (the table of its first column) by primary key.

Namespace Global.System.Data.OleDb

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private _base As JetSql.Resultado   ' schema of the last Fill, reused by Update

        Public Property SelectCommand As OleDbCommand
        Public Property MissingSchemaAction As MissingSchemaAction = MissingSchemaAction.Add

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Dim res = Consultar()
            _base = New JetSql.Resultado With {.Columnas = res.Columnas}
            Dim t = If(dataSet.Tables.Contains(srcTable), dataSet.Tables(srcTable), dataSet.Tables.Add(srcTable))
            Dim conClave = MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim indices(res.Columnas.Count - 1) As Integer
            For i = 0 To res.Columnas.Count - 1
                Dim c = res.Columnas(i)
                If Not t.Columns.Contains(c.Nombre) Then
                    Dim dc = t.Columns.Add(c.Nombre, c.Tipo)
                    If conClave Then
                        If c.Tipo Is GetType(String) Then dc.MaxLength = c.Ancho
                        dc.AutoIncrement = c.AutoIncremento
                    End If
                End If
                indices(i) = t.Columns.IndexOf(c.Nombre)
            Next
            Dim clave = res.Clave()
            If conClave AndAlso t.PrimaryKey.Length = 0 AndAlso t.Rows.Count = 0 AndAlso clave.Length > 0 AndAlso res.ClaveUnica(clave) Then
                t.PrimaryKey = clave.Select(Function(i) t.Columns(indices(i))).ToArray()
            End If
            t.BeginLoadData()
            For Each fila In res.Filas
                Dim valores(t.Columns.Count - 1) As Object
                For i = 0 To fila.Length - 1
                    valores(indices(i)) = JetSql.AlTipo(fila(i), t.Columns(indices(i)))
                Next
                t.LoadDataRow(valores, True)
            Next
            t.EndLoadData()
            Return res.Filas.Count
        End Function

        Public Function Update(dataSet As DataSet, srcTable As String) As Integer
            Dim t = dataSet.Tables(srcTable)
            Dim filas = t.Rows.Cast(Of DataRow)().Where(Function(r) r.RowState <> DataRowState.Unchanged).ToArray()
            If filas.Length = 0 Then Return 0
            If _base Is Nothing Then _base = New JetSql.Resultado With {.Columnas = Consultar().Columnas}
            Dim cnn = SelectCommand.Connection
            Dim abrir = cnn.State = ConnectionState.Closed
            If abrir Then cnn.Open()
            Try
                Return JetSql.Guardar(cnn.Db, _base, t, filas)
            Finally
                If abrir Then cnn.Close()
            End Try
        End Function

        ' Fill opens a closed connection and closes it again, as DbDataAdapter does.
        Private Function Consultar() As JetSql.Resultado
            Dim cnn = SelectCommand.Connection
            Dim abrir = cnn.State = ConnectionState.Closed
            If abrir Then cnn.Open()
            Try
                Return JetSql.Consultar(cnn.Db, SelectCommand.CommandText, SelectCommand.Parameters.Valores())
            Finally
                If abrir Then cnn.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' Update needs no generated commands here: the adapter writes by primary key itself.
    Public Class OleDbCommandBuilder
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(adapter As OleDbDataAdapter)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

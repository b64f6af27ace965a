' Stand-in for the maker's ACE1.dll COM compaction helper: copies the file to the backup path, then compacts the SQLite original with VACUUM.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace ACE1
    Public Class Funciones
        ''' <summary>
        ''' Copies sArchivoOrigen to sArchivoRespaldo, then compacts sArchivoOrigen in place.
        ''' The password is ignored (the files are SQLite). Returns False on success, True on failure.
        ''' </summary>
        Public Function pfdDB_Compactar(sArchivoOrigen As String, sArchivoRespaldo As String, sContraseña As String, sTitulo As String) As Boolean
            Try
                Dim sOrigen As String = sArchivoOrigen.Replace("\"c, Path.DirectorySeparatorChar)
                Dim sRespaldo As String = sArchivoRespaldo.Replace("\"c, Path.DirectorySeparatorChar)
                If Not File.Exists(sOrigen) Then Return True
                Dim sCarpeta As String = Path.GetDirectoryName(sRespaldo)
                If sCarpeta <> "" Then Directory.CreateDirectory(sCarpeta)
                File.Copy(sOrigen, sRespaldo, False)
                Using cnn As New SqliteConnection("Data Source=" & sOrigen & ";FailIfMissing=True")
                    cnn.Open()
                    Using cmd As New SqliteCommand("PRAGMA integrity_check", cnn)
                        If CStr(cmd.ExecuteScalar()) <> "ok" Then Return True
                    End Using
                    Using cmd As New SqliteCommand("VACUUM", cnn)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
                Return False
            Catch ex As Exception
                Console.Error.WriteLine(sTitulo & ": " & ex.Message)
                Return True
            End Try
        End Function
    End Class
End Namespace

' Builds the template databases (.md_) from the SQL text in this folder, through the OleDb
' stand-in (stubs/OleDb), so the templates take the same path as the program's own DDL.
'   Plantillas <folder with the .sql files> <program output folder>
' <Name>.sql, then each <Name>.*.sql in name order, makes <output>\<subfolder>\<Name>.md_;
' TT26 goes to the parent of the output folder, where modTT looks for it.
Imports System.Data.OleDb
Imports System.IO

Module Plantillas

    Function Main(args As String()) As Integer
        Dim origen = Path.GetFullPath(args(0)), destino = Path.GetFullPath(args(1))
        For Each fuente In Directory.GetFiles(origen, "*.sql", SearchOption.AllDirectories)
            Dim nombre = Path.GetFileNameWithoutExtension(fuente)
            If nombre.Contains(".") Then Continue For
            Dim carpeta = Path.GetDirectoryName(fuente)
            Dim salida = If(nombre = "TT26", Path.Combine(destino, ".."), Path.Combine(destino, carpeta.Substring(origen.Length).TrimStart(Path.DirectorySeparatorChar)))
            Dim archivo = Path.GetFullPath(Path.Combine(salida, nombre & ".md_"))
            Dim partes = {fuente}.Concat(Directory.GetFiles(carpeta, nombre & ".*.sql").OrderBy(Function(p) p, StringComparer.Ordinal))
            Directory.CreateDirectory(salida)
            File.WriteAllBytes(archivo, New Byte() {})   ' an empty file is an empty SQLite database
            Using cnn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & archivo)
                cnn.Open()
                For Each parte In partes
                    For Each sentencia In Sentencias(File.ReadAllText(parte))
                        Try
                            Call New OleDbCommand(sentencia, cnn).ExecuteNonQuery()
                        Catch ex As Exception
                            Console.Error.WriteLine(parte & ": error: " & ex.Message & vbLf & sentencia)
                            Return 1
                        End Try
                    Next
                Next
            End Using
            Console.WriteLine("Plantillas: " & Path.GetFileName(archivo))
        Next
        Return 0
    End Function

    ' Statements end with ";" at the end of a line; lines starting with "--" are comments.
    Private Function Sentencias(texto As String) As IEnumerable(Of String)
        Dim lineas = texto.Replace(vbCr, "").Split(ChrW(10)).Where(Function(l) Not l.TrimStart().StartsWith("--"))
        Return String.Join(vbLf, lineas).Split({";" & vbLf}, StringSplitOptions.None).
            Select(Function(s) s.Trim().TrimEnd(";"c)).Where(Function(s) s <> "")
    End Function

End Module

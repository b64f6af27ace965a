''' <summary>
''' The Excel stand-in (stubs/Excel.vb) through the program's export (modExcel.pfcEX_Excel) and an importer (pfrIMP_PeachTree_CatCta), and
''' the rules of the INI replacement through pfwIni_Leer / pfwIni_Guardar / pfwIni_GuardarGrupo.
''' </summary>
Public Class ExcelTests

    <Fact>
    Public Sub Exportacion_ElLibroTieneTitulosYValoresDelGrid()
        Entorno.Preparar()
        Dim sLog As String = PDFTests.Abridor()
        Dim frm As New Form
        Dim grd As New DataGridView With {.AllowUserToAddRows = False}
        frm.Controls.Add(grd) : frm.Show()
        grd.Columns.Add("NumCta", "Número de cuenta") : grd.Columns.Add("NomCta", "Nombre") : grd.Columns.Add("Saldo", "Saldo")
        grd.Rows.Add("102-001", "Bancos Ñandú", "1,000.50")
        grd.Rows.Add("102-002", "Caja", "20.00")
        pfcEX_Excel(New String() {"Listado de prueba", "Ejercicio 2026"}, grd, New String() {}, 0)
        frm.Close()

        ' Excel only shown: the workbook was saved and handed to the opener; read it back through the stand-in
        Dim sArchivo As String = PDFTests.Abierto(sLog)
        Assert.True(File.Exists(sArchivo))
        Dim xl As Object = New ExcelApplication
        xl.Workbooks.Open(sArchivo)
        Dim aTextos As New List(Of String)
        For r As Integer = 1 To 12
            For c As Integer = 1 To 3
                If xl.Cells(r, c).Value IsNot Nothing Then aTextos.Add(xl.Cells(r, c).Value.ToString)
            Next
        Next
        xl.Quit()
        For Each s As String In {"Listado de prueba", "Ejercicio 2026", "Número de cuenta", "Saldo", "102-001", "Bancos Ñandú", "1,000.50", "Caja"}
            Assert.Contains(s, aTextos)
        Next
    End Sub

    <Fact>
    Public Sub Importacion_ElImportadorLeeLasCeldasDelArchivo()
        Entorno.Preparar()
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), "zr_catalogo.xlsx")
        Dim xl As Object = New ExcelApplication
        xl.Workbooks.Add()
        Dim aFilas = {New Object() {"102-000", "Bancos", "", "Deudora", 1, "Activo"}, New Object() {"102-001", "Banco del Sur", "102-000", "Deudora", 2, "Activo"}}
        For r As Integer = 0 To 1
            For c As Integer = 0 To 5
                xl.Cells(r + 1, c + 1) = aFilas(r)(c)
            Next
        Next
        If File.Exists(sArchivo) Then File.Delete(sArchivo)
        xl.ActiveWorkbook.SaveAs(sArchivo)
        xl.Quit()

        Dim aCuentas() As String = Nothing, sFormato As String = ""
        Assert.False(pfrIMP_PeachTree_CatCta(sArchivo, aCuentas, False, sFormato))
        Assert.Equal(2, aCuentas.Length)
        Assert.StartsWith("102-000||Bancos||||Deudora||1||Activo", aCuentas(0))
        Assert.StartsWith("102-001||Banco del Sur||102-000||Deudora||2||Activo", aCuentas(1))
    End Sub

    <Fact>
    Public Sub Ini_MismasReglasQueWindows()
        Dim sIni As String = Path.Combine(Path.GetTempPath(), "zr_prueba.ini")
        If File.Exists(sIni) Then File.Delete(sIni)
        ' Missing file or key: the default
        Assert.Equal("def", pfwIni_Leer(sIni, "Registro", "RFC", "def"))
        pfwIni_Guardar(sIni, "Registro", "RFC", "AAA010101AAA")
        pfwIni_Guardar(sIni, "Terminales", "Term1", "EQUIPO1")
        pfwIni_Guardar(sIni, "Registro", "Calle", "Reforma 100")
        ' Group and key without regard to case; a rewrite replaces the value in place
        Assert.Equal("AAA010101AAA", pfwIni_Leer(sIni, "REGISTRO", "rfc"))
        Assert.True(pfwIni_Guardar(sIni, "registro", "RFC", "BBB010101BBB", True))
        Assert.Equal(New String() {"[Registro]", "RFC=BBB010101BBB", "Calle=Reforma 100", "[Terminales]", "Term1=EQUIPO1"}, File.ReadAllLines(sIni))
        ' Spaces around the value and enclosing quotes are dropped; Nothing deletes the key
        File.AppendAllText(sIni, "Nota =  ""  con espacios  ""  " & vbLf)
        Assert.Equal("  con espacios  ", pfwIni_Leer(sIni, "Terminales", "Nota"))
        pfwIni_Guardar(sIni, "Registro", "Calle", Nothing)
        Assert.Equal("", pfwIni_Leer(sIni, "Registro", "Calle"))
        ' Values longer than 1023 characters go in chunks (key, key_1, key_2...)
        Dim sLargo As String = New String("x"c, 1500) & New String("y"c, 1000)
        Assert.True(pfwIni_GuardarGrupo(sIni, "Registro", "Solicitud", sLargo, 1000))
        Assert.Equal(sLargo, pfwIni_LeerGrupo(sIni, "Registro", "Solicitud"))
        Assert.Equal(1000, pfwIni_Leer(sIni, "Registro", "Solicitud_1").Length)
        ' A name without folder ("ACExpress.ini") lives in the user's configuration folder (the Windows folder on Windows)
        Dim sRel As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "zr_relativo.ini")
        pfwIni_Guardar("zr_relativo.ini", "TeamViewer", "Ubic", "/opt/teamviewer/")
        Assert.True(File.Exists(sRel))
        Assert.Equal("/opt/teamviewer/", pfwIni_Leer("zr_relativo.ini", "TeamViewer", "Ubic"))
        File.Delete(sRel) : File.Delete(sIni)
    End Sub
End Class

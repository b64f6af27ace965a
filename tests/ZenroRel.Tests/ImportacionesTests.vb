''' <summary>
''' Importaciones (catalog, trial balance, pólizas in each text format) through the
''' parsers and the preview forms' own Importar buttons, with files written here; parser rules: a
''' malformed line refused with its message, an unknown account reported, another year refused.
''' </summary>
Public Class ImportacionesTests
    ''' <summary>
    ''' Each call returns the program's My.Forms collection, which hands out one default instance
    ''' per form. The tests fill a form's private fields and then show that same instance, so both
    ''' steps must go through this property.
    ''' </summary>
    Private Shared ReadOnly Property Formas As ZenroRel.My.MyProject.MyForms
        Get
            Return ZenroRel.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>
    ''' Writes the lines to a new temp file with a GUID in its name, so runs never share a file.
    ''' ASCII turns any non-ASCII character into "?", so the lines written here carry no accents.
    ''' The file is left in place afterwards.
    ''' </summary>
    Private Shared Function Archivo(ParamArray aLineas() As String) As String
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), "imp" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllLines(sArchivo, aLineas, Text.Encoding.ASCII)
        Return sArchivo
    End Function

    ''' <summary>
    ''' Sets a private instance field by reflection, so a preview form works on arrays parsed here.
    ''' A misspelt field name makes GetField return Nothing, and the call then throws
    ''' NullReferenceException.
    ''' </summary>
    Private Shared Sub Privado(oForm As Object, sCampo As String, oValor As Object)
        oForm.GetType().GetField(sCampo, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(oForm, oValor)
    End Sub

    <Fact>
    Public Sub CatalogoDeTexto_YSuEjemplo()
        ' The count check at the end compares the catalog with the parsed lines exactly, so it
        ' relies on this new company starting with no accounts of its own.
        Entorno.AbrirEmpresaNueva("IMC010101AAA")
        Dim sEjemplo As String = Path.Combine(Path.GetTempPath(), "cat" & Guid.NewGuid.ToString("N") & ".txt")
        ' The program writes its own example catalog with "|" as separator, and it is read back
        ' with the same separator. The parse also returns the account format it detected,
        ' "000-000" for this example.
        ReportesTests.Responder(Sub() pfrIMP_TXT_CatCta_Ej(sEjemplo, "|"))
        Dim aCtas() As String = {}, sFormato As String = ""
        Assert.False(pfrIMP_TXT_CatCta(sEjemplo, aCtas, "|", sFormato))
        Assert.Equal("000-000", sFormato)
        ' The parsed lines reach the import through the private aCuentas field of
        ' frmIMP_CatCuentas. The Importar click on frmIMP_CatCtas then runs with its message boxes
        ' answered by Responder.
        Privado(Formas.frmIMP_CatCuentas, "aCuentas", aCtas)
        ReportesTests.Responder(Sub()
                                    Formas.frmIMP_CatCtas.Show()
                                    Formas.frmIMP_CatCtas.cmdImportar.PerformClick()
                                End Sub)
        ' Every parsed line must have become one account: pfrCC_Cuentas counts the catalog as a
        ' Long.
        Assert.Equal(CLng(aCtas.Length), pfrCC_Cuentas())
        ' A trial balance line on it shows its number as "102-001": ticked again after unticking, it stays ticked
        Dim aBal() As String = {}, fPeriodo As Date
        ' A header line "Balanza de comprobacion,<date>" is followed by one account line. The
        ' period comes back through fPeriodo, here 1 January of the open year, and both values are
        ' set on frmIMP_Balanza below.
        Assert.False(pfrIMP_TXT_Balanza(Archivo("Balanza de comprobacion," & DateSerial(AP_Ejercicio, 1, 1).ToString("dd/MM/yyyy"), "102-001,Bancomer,0,500,0,500"), aBal, ",", fPeriodo))
        Privado(Formas.frmIMP_Balanza, "aCuentas", aBal)
        Privado(Formas.frmIMP_Balanza, "fPeriodo", fPeriodo)
        Dim f As frmIMP_Bal_Datos = Formas.frmIMP_Bal_Datos
        Dim sMensajes As String = ReportesTests.Responder(Sub()
                                                              f.Show()
                                                              ' Column 1 is the tick column and row 0 is the only
                                                              ' line. The untick and tick are made on the current
                                                              ' cell, and any question they raise is answered No.
                                                              f.grdIMP.CurrentCell = f.grdIMP(1, 0)
                                                              f.grdIMP(1, 0).Value = False
                                                              f.grdIMP(1, 0).Value = True
                                                          End Sub, DialogResult.No)
        ' The tick is read while the form is still open, before Close.
        Dim boMarcada As Boolean = f.grdIMP(1, 0).Value
        ReportesTests.Responder(Sub() f.Close())
        ' No message may report the account as missing, and the line must stay ticked; the
        ' collected messages serve as the failure text.
        Assert.DoesNotContain("NO EXISTE", sMensajes)
        Assert.True(boMarcada, sMensajes)
    End Sub

    ''' <summary>A text catalog without account lines is refused with its own message only, not a
    ''' second "Error # 20" box from the handler's Resume.</summary>
    <Fact>
    Public Sub CatalogoSinCuentas_UnSoloMensaje()
        Entorno.Preparar()
        Dim aCtas() As String = {}, sFormato As String = ""
        ' pfrIMP_TXT_CatCta returns True on failure, the reverse of the successful calls that are
        ' asserted False. An "Error #" in the collected messages would mean a second box was
        ' shown.
        Dim sMensajes As String = ReportesTests.Responder(Sub() Assert.True(pfrIMP_TXT_CatCta(Archivo("Catalogo de cuentas", "sin cuentas"), aCtas, "|", sFormato)))
        Assert.Contains("No fue posible cargar cuentas", sMensajes)
        Assert.DoesNotContain("Error #", sMensajes)
    End Sub

    ''' <summary>An imported account opens in the catalogue, whose combos select the account shown;
    ''' a pick from either combo loads that account, and a delete goes back to the parent.</summary>
    <Fact>
    Public Sub CuentasImportadasEnElCatalogo()
        ReportesTests.Datos(False)
        Dim f As frmCC_Consulta = ReportesTests.Menu("tsmi_CC_Cons", "frmCC_Consulta")
        ' sUltimos carries the messages from opening the form and is shown if the check fails.
        Assert.True(f IsNot Nothing AndAlso Not ReportesTests.sUltimos.Contains("Error"), ReportesTests.sUltimos)
        ' Both combos start on the first account, 100-00-000, which is compared by the id
        ' ReportesTests.Cta gives for it.
        Assert.Equal(ReportesTests.Cta("100-00-000"), CLng(f.cbCC_Num.SelectedValue))
        Assert.Equal(ReportesTests.Cta("100-00-000"), CLng(f.cbCC_Nom.SelectedValue))
        ' Selecting in the number combo loads that account into the text boxes, including its ISR
        ' field.
        f.cbCC_Num.SelectedIndex = f.cbCC_Num.FindStringExact("102-01-000")
        Assert.Equal("102-01-000", f.txCC_Num.Text)
        Assert.Equal("No aplica", f.txISR_Determina.Text)
        ' Selecting by name works the same way: "Capital fijo" loads 301-01-000.
        f.cbCC_Nom.SelectedIndex = f.cbCC_Nom.FindStringExact("Capital fijo")
        Assert.Equal("301-01-000", f.txCC_Num.Text)
        ' After 601-84-000 is deleted, the form shows its parent, 601-00-000. The query below then
        ' confirms the row is gone from the catalog.
        f.subSelecciona(ReportesTests.Cta("601-84-000"))
        Dim sMensajes As String = ReportesTests.Responder(Sub() f.cmdEliminar.PerformClick())
        Assert.DoesNotContain("Error", sMensajes)
        Assert.Equal("601-00-000", f.txCC_Num.Text)
        Dim ds As DataSet = Nothing
        Assert.False(pfrCC_DataSet2(ds, "NumCta = '601-84-000'"))
        Assert.Equal(0, ds.Tables(0).Rows.Count)
        ReportesTests.Responder(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub BalanzaDeTexto_YSuCaptura()
        ReportesTests.Datos(False)
        Dim sFecha As String = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1).ToString("dd/MM/yyyy")
        Dim aCtas() As String = {}, fPeriodo As Date
        ' There are three accounts, and 105-01-000 is not in the catalog, so its 300 has to go to
        ' another account. fPeriodo receives the first day of the open period.
        Assert.False(pfrIMP_TXT_Balanza(Archivo("Balanza de comprobacion," & sFecha, "102-01-000,Bancos,0,500,0,500", "301-01-000,Capital,0,0,500,-500", "105-01-000,Clientes,0,300,0,300"), aCtas, ",", fPeriodo))
        Privado(Formas.frmIMP_Balanza, "aCuentas", aCtas)
        Privado(Formas.frmIMP_Balanza, "fPeriodo", fPeriodo)
        ' The third account is missing from the catalogue; the account the catalogue form adds for it is passed back
        ReportesTests.Responder(Sub()
                                    Formas.frmIMP_Bal_Datos.Show()
                                    ' Row 2 is the Clientes line. subAlta_Datos gives it account
                                    ' 601-84-000, so that account ends up with a SaldoFin of 300
                                    ' below.
                                    Formas.frmIMP_Bal_Datos.grdIMP.CurrentCell = Formas.frmIMP_Bal_Datos.grdIMP(1, 2)
                                    Formas.frmIMP_Bal_Datos.subAlta_Datos(ReportesTests.Cta("601-84-000"), "601-84-000", "Otros gastos", True)
                                    Formas.frmIMP_Bal_Datos.cmdImportar.PerformClick()
                                End Sub)
        ' Straight after the import: a year with a trial balance and no póliza opens the capture
        ' form on the imported figures, and leaving it keeps them
        Dim f As frmBal_Cons = ReportesTests.Menu("tsmi_Bal_Cons", "frmBal_Cons")
        Assert.True(f IsNot Nothing, ReportesTests.sUltimos)
        Dim sCuenta As String = f.txCC_Num.Text, sSaldo As String = f.txSdoFinal.Text
        ReportesTests.Responder(Sub() f.cmdSalir.PerformClick())
        ' The capture form shows the first imported account and its final balance as "$  500.00".
        ' Both texts are read before Salir closes the form.
        Assert.Equal("102-01-000 $  500.00", sCuenta & " " & sSaldo)
        Dim ad As Object = Nothing, ds As DataSet = Nothing
        Assert.False(pfrBal_Mov_DataSet(ad, ds, "SELECT * FROM Balanza_Movimientos WHERE (IdCta = " & ReportesTests.Cta("102-01-000") & ")"))
        ' The last argument is xUnit's decimal precision: both values are rounded to 2 places
        ' before they are compared.
        Assert.Equal(500.0, CDbl(ds.Tables("Balanza_Movimientos").Rows(0)("SaldoFin")), 2)
        Assert.False(pfrBal_Mov_DataSet(ad, ds, "SELECT * FROM Balanza_Movimientos WHERE (IdCta = " & ReportesTests.Cta("601-84-000") & ")"))
        Assert.Equal(300.0, CDbl(ds.Tables("Balanza_Movimientos").Rows(0)("SaldoFin")), 2)
        ' Imported again, a line the period already holds cannot be ticked, so it is not added a second time
        ReportesTests.Responder(Sub()
                                    Formas.frmIMP_Bal_Datos.Show()
                                    Formas.frmIMP_Bal_Datos.grdIMP.CurrentCell = Formas.frmIMP_Bal_Datos.grdIMP(1, 0)
                                    ' Row 0 is 102-01-000, which the period already holds. The
                                    ' tick does not take, so Importar adds nothing and the count
                                    ' below stays at 1.
                                    Formas.frmIMP_Bal_Datos.grdIMP(1, 0).Value = True
                                    Formas.frmIMP_Bal_Datos.cmdImportar.PerformClick()
                                End Sub)
        Assert.False(pfrBal_Mov_DataSet(ad, ds, "SELECT * FROM Balanza_Movimientos WHERE (IdCta = " & ReportesTests.Cta("102-01-000") & ")"))
        Assert.Equal(1, ds.Tables("Balanza_Movimientos").Rows.Count)
    End Sub

    ''' <summary>The same two pólizas (number 7, a 100.00 charge to Bancos against Capital) in each format.</summary>
    Private Shared Function Polizas(sFormato As String, fFecha As Date, ByRef aMovs() As String) As Boolean
        ' The account numbers are copied into aCta before the parser replaces aMovs with its
        ' movements. Every file line is built before the parser runs.
        Dim sD As String = fFecha.ToString("dd/MM/yyyy"), aCta() As String = aMovs
        Select Case sFormato
            Case "TXT"
                ' The TXT format has a P line (type DI, number 7, date, concept) and M lines
                ' (account, C or A, amount, reference, concept), all comma separated.
                Return pfrIMP_TXT_Poliza(Archivo("P,DI,7," & sD & ",Importada", "M," & aCta(0) & ",C,100,R1,Uno", "M," & aCta(1) & ",A,100,R1,Dos"), aMovs, ",", sFormato)
            Case "ContpaqW"
                ' The format uses fixed columns. For 5 March 2026 the header reads "P 20260305 3
                ' ", then the 7 right-aligned in 8 characters, seven spaces and the concept, all
                ' padded to 134. Each movement carries the account in 20 characters, the
                ' reference, 1 or 2, and the amount right-aligned in 16.
                Dim sP As String = ("P " & fFecha.ToString("yyyyMMdd") & " 3 " & "7".PadLeft(8) & Space(7) & "Importada").PadRight(134)
                Return pfrIMP_ContpaqW_Poliza(Archivo(sP, "M " & aCta(0).PadRight(20) & " R1         1 " & "100.00".PadLeft(16), "M " & aCta(1).PadRight(20) & " R1         2 " & "100.00".PadLeft(16)), aMovs, sFormato)
            Case "ContpaqDOS"
                ' This is the same layout with the date written as ddMMyyyy, no padding on the
                ' header and the account in 14 characters.
                Dim sP As String = "P " & fFecha.ToString("ddMMyyyy") & " 3 " & "7".PadLeft(8) & Space(7) & "Importada"
                Return pfrIMP_ContpaqDOS_Poliza(Archivo(sP, "M " & aCta(0).PadRight(14) & " R1       1 " & "100.00".PadLeft(16), "M " & aCta(1).PadRight(14) & " R1       2 " & "100.00".PadLeft(16)), aMovs, sFormato)
            Case "COI"
                ' Every line repeats this prefix: "Dr", the number in 5 characters and the date in
                ' 9. For March 2026, day 5 gives "5/03/2026", exactly 9 characters. Kind 1 is the
                ' header; kind 3 is a movement with D or H before the amount.
                Dim sC As String = "Dr" & "7".PadLeft(5) & fFecha.ToString("d/MM/yyyy").PadLeft(9)
                Return pfrIMP_COI_ASCII_Poliza(Archivo(sC & "1Importada", sC & "3" & aCta(0).PadRight(21) & "R1".PadRight(30) & "D" & "100.00".PadLeft(19),
                                                       sC & "3" & aCta(1).PadRight(21) & "R1".PadRight(30) & "H" & "100.00".PadLeft(19)), aMovs, sFormato)
            Case Else
                ' Case Else takes "COIDelim": the same records, quoted and comma separated, with a
                ' 0 appended to each account number.
                Return pfrIMP_COI_ASCII_Delim_Poliza(Archivo("""Dr"",7," & sD & ",1,""Importada""", """Dr"",7," & sD & ",3,""" & aCta(0) & "0"",""R1"",D,100",
                                                             """Dr"",7," & sD & ",3,""" & aCta(1) & "0"",""R1"",H,100"), aMovs, sFormato)
        End Select
    End Function

    <Theory>
    <InlineData("TXT")>
    <InlineData("ContpaqW")>
    <InlineData("ContpaqDOS")>
    <InlineData("COI")>
    <InlineData("COIDelim")>
    Public Sub PolizasDeCadaFormato(sFormato As String)
        ReportesTests.Datos(False)
        ' Day 5 of the open period keeps every format's date inside the year.
        Dim fFecha As Date = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 5)
        Dim aMovs() As String = {"102-01-000", "301-01-000"}
        Assert.False(Polizas(sFormato, fFecha, aMovs))
        Assert.Equal(2, aMovs.Length)
        ' subVerificarMovimientos writes a status into field 10 of each "||" line. Before anything
        ' is imported, both lines get "0".
        Formas.frmIMP_Polizas.subVerificarMovimientos(aMovs)
        Assert.All(aMovs, Sub(s) Assert.Equal("0", Split(s, "||")(10)))
        ReportesTests.Responder(Sub()
                                    Formas.frmIMP_PolizasDatos.Show()
                                    Formas.frmIMP_PolizasDatos.cmdImportar.PerformClick()
                                End Sub)
        Dim ds As DataSet = Nothing
        ' Any póliza numbered 7 that was registered after 1900 counts.
        Assert.False(pfrPol_List_DataSet(ds, "Poliza.NumPoliza = 7 AND Poliza.FechaRegistro > #1/1/1900#"))
        Assert.True(ds.Tables(0).Rows.Count > 0)
        Formas.frmIMP_Polizas.subVerificarMovimientos(aMovs)
        ' After the import, the same check puts a positive number in field 10, so an already
        ' imported movement is told apart from a new one.
        Assert.True(CLng(Split(aMovs(0), "||")(10)) > 0)
    End Sub

    ''' <summary>Contpaqi Excel: a movement with its amount under Cargos and 0 under Abonos stays a
    ''' charge of that amount; the amount under Abonos of the next one makes it a credit.</summary>
    <Fact>
    Public Sub PolizaContpaqiExcel_CargoConAbonoEnCero()
        Entorno.Preparar()
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), "zr_pol" & Guid.NewGuid.ToString("N") & ".xlsx")
        Dim xl As Object = New ExcelApplication
        xl.Workbooks.Add()
        ' Default columns: Fecha, Tipo, Número, Concepto in 1-4; No., Referencia, Cuenta, Nombre in 1-4, Cargos 7, Abonos 8
        Dim aFilas = {New Object() {"05/03/2026", "Diario", 7, "Importada", "", "", "", ""},
                      New Object() {1, "R1", "102-01-000", "Bancos", "", "", 100, 0},
                      New Object() {2, "R1", "301-01-000", "Capital", "", "", 0, 100}}
        For r As Integer = 0 To 2
            For c As Integer = 0 To 7
                ' Empty strings are skipped, so those cells stay blank, while the 0 under Abonos
                ' is written because "0" is not "".
                If aFilas(r)(c).ToString <> "" Then xl.Cells(r + 1, c + 1) = aFilas(r)(c)
            Next
        Next
        xl.ActiveWorkbook.SaveAs(sArchivo)
        xl.Quit()

        Dim aMovs() As String = Nothing
        Assert.False(pfrIMP_Contpaqi_Excel_Poliza(sArchivo, aMovs, ""))
        Assert.Equal(2, aMovs.Length)
        ' Fields 6 and 7 hold "1" with 100 for the Bancos charge and "2" with 100 for the Capital
        ' credit. The 0 under Abonos did not turn the first movement into a credit.
        Assert.Equal({"1", "100"}, Split(aMovs(0), "||").Skip(6).Take(2).ToArray())
        Assert.Equal({"2", "100"}, Split(aMovs(1), "||").Skip(6).Take(2).ToArray())
        File.Delete(sArchivo)
    End Sub

    <Fact>
    Public Sub Reglas_LineaMalFormada_CuentaDesconocida_OtroEjercicio()
        ReportesTests.Datos(False)
        Dim aMovs() As String = {}
        ' "siete" in the number field makes the parse fail: it returns True and shows a message
        ' containing "Error".
        Dim sMensajes As String = ReportesTests.Responder(Sub() Assert.True(pfrIMP_TXT_Poliza(Archivo("P,DI,siete,01/01/2026,Mal", "M,102-01-000,C,100,R,X"), aMovs, ",", "")))
        Assert.Contains("Error", sMensajes)
        aMovs = {"999-99-999", "301-01-000"}
        Assert.False(Polizas("TXT", DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 5), aMovs))
        Formas.frmIMP_Polizas.subVerificarMovimientos(aMovs)
        ' An account missing from the catalog sets field 10 to -10.
        Assert.Equal("-10", Split(aMovs(0), "||")(10))
        aMovs = {"102-01-000", "301-01-000"}
        Assert.False(Polizas("TXT", DateSerial(AP_Ejercicio - 1, 3, 5), aMovs))
        Formas.frmIMP_Polizas.subVerificarMovimientos(aMovs)
        ' A date in the previous year sets field 10 to -2 and field 13 to "0".
        Assert.Equal("-2", Split(aMovs(0), "||")(10))
        Assert.Equal("0", Split(aMovs(0), "||")(13))
    End Sub
End Class

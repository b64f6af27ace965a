''' <summary>
''' Chart of accounts, financial statements, taxes and investments on a
''' company with the SAT chart and four pólizas of the current month, opened from the menu as a
''' user would. Rules: balances add up per level, the balance sheet balances, VAT by rate,
''' depreciation per month.
''' </summary>
Public Class ReportesTests
    Private Shared ReadOnly Property Formas As ZenroRel.My.MyProject.MyForms
        Get
            Return ZenroRel.My.MyProject.Forms
        End Get
    End Property
    Private Shared iEmpresas As Integer
    Friend Shared sUltimos As String

    ''' <summary>Runs accion answering every modal dialog with r (a file dialog gets sArchivo); returns the texts they showed.</summary>
    Friend Shared Function Responder(accion As Action, Optional r As DialogResult = DialogResult.Yes, Optional sArchivo As String = Nothing) As String
        Dim sb As New Text.StringBuilder
        Dim tm As New Timer With {.Interval = 100}
        Dim fnTodos As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control)().SelectMany(Function(h) {h}.Concat(fnTodos(h)))
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    If Not f.Modal Then Continue For
                                    sb.Append(f.Text).Append("|")
                                    For Each fi In f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String))
                                        sb.Append(fi.GetValue(f)).Append("|")
                                    Next
                                    Dim cbArchivo = fnTodos(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                    If sArchivo IsNot Nothing AndAlso cbArchivo IsNot Nothing Then
                                        cbArchivo.Text = sArchivo
                                        fnTodos(f).OfType(Of Button).First(Function(b) {"Save", "Guardar", "Open", "Abrir"}.Contains(b.Text)).PerformClick()
                                    Else
                                        f.DialogResult = r
                                    End If
                                Next
                            End Sub
        tm.Start()
        Try : accion() : Catch ex As Exception : sb.Append(ex.Message) : End Try
        tm.Stop()
        tm.Dispose()
        Return sb.ToString()
    End Function

    Friend Shared Function Cta(sNumCta As String) As Long
        Dim ds As DataSet = Nothing
        pfrCC_DataSet2(ds, "NumCta = '" & sNumCta & "'")
        Return ds.Tables(0).Rows(0)("IdCta")
    End Function

    ''' <summary>Saves a póliza through pfrPol_Guardar; aMov holds (account, debit, credit) triples.</summary>
    Friend Shared Sub Poliza(sTipo As String, iNum As Integer, iDia As Integer, ParamArray aMov() As Object)
        Dim fFecha As Date = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, iDia)
        Dim lMovs As New List(Of modDef.Mov_Poliza)
        For i As Integer = 0 To aMov.Length - 1 Step 3
            lMovs.Add(New modDef.Mov_Poliza(-1, -1, Cta(aMov(i)), "Prueba", CDbl(aMov(i + 1)), CDbl(aMov(i + 2)), "MXP", 1, False, 0, 0, 0))
        Next
        Assert.False(pfrPol_Guardar(New modDef.Poliza(-1, iNum, sTipo, "NOR", fFecha, "Prueba " & sTipo, fFecha.Month, AP_Ejercicio, fFecha.Month,
                                                      Today, "-", IdUsuarioAct, 0, #1/1/1990#, "MXP", 1, False, 0, -1), lMovs.ToArray))
    End Sub

    ''' <summary>Imports a chart of accounts through the catalog import (text file, frmIMP_CatCtas), codes "mmm[-ss]" on three levels.</summary>
    Friend Shared Sub Catalogo()
        Dim lLineas As New List(Of String)
        For Each sCta As String In {"100|Activo", "101|Caja", "101-01|Caja", "102|Bancos", "102-01|Bancos", "118|IVA", "118-01|IVA acreditable pagado",
                                    "119|IVA", "119-01|IVA pendiente", "200|Pasivo", "201|Proveedores", "201-01|Proveedores", "208|IVA", "208-01|IVA trasladado", "216|Retenciones", "216-10|IVA retenido",
                                    "300|Capital", "301|Capital social", "301-01|Capital fijo", "400|Ingresos", "401|Ingresos", "401-01|Ventas",
                                    "500|Costos", "501|Costo", "501-01|Costo", "600|Gastos", "601|Gastos", "601-84|Otros gastos"}
            Dim a() As String = sCta.Split("|"c, "-"c)
            Dim iNivel As Integer = If(a.Length = 3, 3, If(a(0).EndsWith("00"), 1, 2))
            Dim sMayor As String = If(iNivel = 1, "-", If(iNivel = 2, a(0)(0) & "00-00-000", a(0) & "-00-000"))
            Dim sTipo As String = {"Activo", "Pasivo", "Capital", "Ingresos", "Costos", "Gastos"}(Val(a(0)(0)) - 1)
            lLineas.Add(String.Join("|", a(0) & "-" & If(iNivel = 3, a(1), "00") & "-000", a.Last, sMayor, If("ACG".Contains(sTipo(0)), "D", "A"),
                                    iNivel, sTipo, a(0) & If(iNivel = 3, "." & a(1), "")))
        Next
        Dim aCtas() As String = {}, sFormato As String = ""
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), "cat" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllLines(sArchivo, lLineas)
        Assert.False(pfrIMP_TXT_CatCta(sArchivo, aCtas, "|", sFormato))
        Formas.frmIMP_CatCuentas.GetType().GetField("aCuentas", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Formas.frmIMP_CatCuentas, aCtas)
        Dim sMensajes As String = Responder(Sub()
                                                Formas.frmIMP_CatCtas.Show()
                                                Formas.frmIMP_CatCtas.cmdImportar.PerformClick()
                                            End Sub)
        Assert.True(pfrCC_Cuentas() = lLineas.Count, sMensajes)
        pfrEM_Campo_Guardar("CC_Config", "True")
        pfrEM_Campo_Guardar("CC_Formato", "XXX-XX-XXX")
        AP_CC_Config = True
        AP_CCF_Txt = "XXX-XX-XXX"
        pfrEMA_CC_Formato()
    End Sub

    ''' <summary>New company with that chart and the month's capital, sale, purchase and payment.</summary>
    Friend Shared Function Datos(Optional boPolizas As Boolean = True) As String
        iEmpresas += 1
        Dim sRFC As String = "R" & Chr(65 + iEmpresas Mod 26) & Chr(65 + iEmpresas \ 26) & "010101AAA"
        Entorno.AbrirEmpresaNueva(sRFC)
        ' The month pfrEM_Periodo gives up to the 15th: from the 16th it gives the current month, while the balance forms
        ' open on the previous one when the month has no balance yet, so the data lands where they open on any day.
        AP_Ejercicio_Periodo = Math.Max(1, Today.Month - 1)
        Catalogo()
        If Not boPolizas Then Return sRFC
        Poliza("DIA", 1, 1, "102-01-000", 10000, 0, "301-01-000", 0, 10000)
        Poliza("ING", 1, 2, "102-01-000", 1160, 0, "401-01-000", 0, 1000, "208-01-000", 0, 160)
        Poliza("DIA", 2, 3, "601-84-000", 500, 0, "119-01-000", 80, 0, "201-01-000", 0, 580)
        Poliza("EGR", 1, 4, "201-01-000", 580, 0, "102-01-000", 0, 580, "118-01-000", 80, 0, "119-01-000", 0, 80)
        pfrEM_Campo_Guardar("IdCta_CP_IVA_AP", Cta("118-01-000"))
        pfrEM_Campo_Guardar("IdCta_CP_IVA_TP", Cta("208-01-000"))
        Dim ad As Object = Nothing, ds As DataSet = Nothing
        pfrCC_DataSet(ad, ds)
        ds.Tables("Catalogo_Cuentas").Select("NumCta = '201-01-000'")(0)("IdTipoProv") = "PN"
        ad.Update(ds, "Catalogo_Cuentas")
        pfrPol_RecalcSaldos(1)
        Return sRFC
    End Function

    ''' <summary>Clicks a menu item of the main window and returns the form it opened.</summary>
    Friend Shared Function Menu(sItem As String, sForm As String) As Form
        Dim oItem As ToolStripItem = Formas.frmAP_Menu.GetType().GetProperty(sItem, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Formas.frmAP_Menu)
        sUltimos = Responder(Sub() oItem.PerformClick())
        Application.DoEvents()
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = sForm)
    End Function

    Private Shared Function Filas(f As Form) As Integer
        Dim fnGrids As Func(Of Control, IEnumerable(Of DataGridView)) = Function(c) c.Controls.Cast(Of Control)().SelectMany(Function(h) If(TypeOf h Is DataGridView, {DirectCast(h, DataGridView)}, fnGrids(h)))
        Return fnGrids(f).Sum(Function(g) g.Rows.Count)
    End Function

    <Theory>
    <InlineData("tsmi_CC_Cons", "frmCC_Consulta", 0), InlineData("tsmi_CC_List", "frmCC_List", 26), InlineData("tsmi_CC_SAT", "frmCC_SAT", 1)>
    <InlineData("tsmi_CC_XML", "frmCC_XML", 1), InlineData("tsmi_Bal_Cons", "frmBal_Balanza", 1), InlineData("tsmi_Bal_XML", "frmBal_XML", 1)>
    <InlineData("tsmi_EF_BalGral", "frmEF_BalGral", 1), InlineData("tsmi_EF_EdoPerGan", "frmEF_EdoPerGan", 1), InlineData("tsmi_EF_AnalisisCtas", "frmEF_AnalisisCtas", 1)>
    <InlineData("tsmi_EF_AnalisisIndCtas", "frmEF_AnalisisIndCtas", 0), InlineData("tsmi_EF_LibroMayor", "frmEF_LibroMayor", 1), InlineData("tsmi_EF_LibroDiario", "frmEF_LibroDiario", 1)>
    <InlineData("tsmi_ISR_Determina", "frmISR_Determina", 1), InlineData("tsmi_ISR_Define", "frmISR_Define", 1), InlineData("tsmi_IVA_Determina", "frmIVA_Determina", 1)>
    <InlineData("tsmi_OpT_Listado", "frmOpT_Listado", 1), InlineData("tsmi_OpT_Exporta", "frmOpT_Exporta", 1), InlineData("tsmi_IVA_Resumen", "frmIVA_Resumen", 1)>
    <InlineData("tsmi_INV_Captura", "frmINV_Captura", 0)>
    Public Sub ElMenuAbreElInformeConDatos(sItem As String, sForm As String, iFilas As Integer)
        Datos()
        Dim f As Form = Menu(sItem, sForm)
        Assert.True(f IsNot Nothing AndAlso f.Visible, sUltimos)
        Assert.True(Filas(f) >= iFilas, sForm & ": " & Filas(f) & " renglones")
        Responder(Sub() f.Close())
    End Sub

    ''' <summary>A reload that another form left pending, run when the view combo gets the focus, keeps the view the user chose.</summary>
    <Theory>
    <InlineData("tsmi_Bal_Cons", "frmBal_Balanza"), InlineData("tsmi_Bal_XML", "frmBal_XML")>
    Public Sub RecargaPendienteConservaLaVistaElegida(sItem As String, sForm As String)
        Datos()
        Dim f As Form = Menu(sItem, sForm)
        Assert.True(f IsNot Nothing AndAlso f.Visible, sUltimos)
        Dim cb As ComboBox = f.Controls.Find("cbMostrar", True)(0)
        Responder(Sub() cb.SelectedIndex = 0)
        Assert.Equal(0, cb.SelectedIndex)
        pfaActualiza("Poliza", "frmPol_Alta")
        Dim sMensajes As String = Responder(Sub() GetType(Control).GetMethod("OnGotFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cb, {EventArgs.Empty}))
        Assert.True(cb.SelectedIndex = 0, sMensajes & cb.Text)
        Responder(Sub() f.Close())
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub ConMovimientosNoSeEliminaLaCuentaNiElCatalogo(boPolizas As Boolean)
        Datos(boPolizas)
        Assert.Equal(boPolizas, pfrPolMovCC_VerifExist(Cta("102-01-000"), ""))
        Assert.False(pfrPolMovCC_VerifExist(Cta("101-01-000"), ""))
        Dim f As frmCC_List = Menu("tsmi_CC_List", "frmCC_List")
        Responder(Sub() f.cmdZonaFront1.PerformClick())
        Assert.True(pfrCC_Cuentas() > 26)
        Responder(Sub() f.cmdCC_Elim.PerformClick())
        Assert.Equal(boPolizas, pfrCC_Cuentas() > 0)
        Responder(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub Regla_SaldosSumanPorNivel_YElBalanceCuadra()
        Datos()
        Dim ds As DataSet = Nothing
        Assert.False(pfrEF_DataSet(ds, AP_Ejercicio_Periodo, ""))
        Dim t As DataTable = ds.Tables("Catalogo_Saldo")
        For Each r As DataRow In t.Rows
            Dim aHijas = t.Select("IdSubCtaDe = " & r("IdCta"))
            If aHijas.Length > 0 Then Assert.Equal(CDbl(r("SaldoFinal")), aHijas.Sum(Function(h) CDbl(h("SaldoFinal"))), 2)
        Next
        Dim fnSaldo = Function(s As String) t.Select("NumCta = '" & s & "'").Sum(Function(r) CDbl(r("SaldoFinal")))
        Assert.Equal(10660.0, fnSaldo("100-00-000"), 2)
        Assert.Equal(0.0, fnSaldo("100-00-000") + fnSaldo("200-00-000") + fnSaldo("300-00-000") + fnSaldo("400-00-000") + fnSaldo("500-00-000") + fnSaldo("600-00-000"), 2)
    End Sub

    ''' <summary>A trial balance over two months shows each account once; its SUMAN row adds one opening and one closing balance per account.</summary>
    <Fact>
    Public Sub Regla_BalanzaDeDosMeses_SumanUnSaldoPorCuenta()
        Datos()
        ' A sale of 100 in the other month of the pair, so both months hold balance rows
        Dim iPer As Integer = Math.Max(AP_Ejercicio_Periodo - 1, 1)
        Dim fFecha As Date = DateSerial(AP_Ejercicio, If(iPer = AP_Ejercicio_Periodo, iPer + 1, iPer), 5)
        Assert.False(pfrPol_Guardar(New modDef.Poliza(-1, 3, "DIA", "NOR", fFecha, "Otro mes", fFecha.Month, AP_Ejercicio, fFecha.Month, Today, "-", IdUsuarioAct, 0, #1/1/1990#, "MXP", 1, False, 0, -1),
                                    {New modDef.Mov_Poliza(-1, -1, Cta("102-01-000"), "Prueba", 100, 0, "MXP", 1, False, 0, 0, 0), New modDef.Mov_Poliza(-1, -1, Cta("401-01-000"), "Prueba", 0, 100, "MXP", 1, False, 0, 0, 0)}))
        pfrPol_RecalcSaldos(1)
        Dim aBal() As Bal_Movimientos = Nothing, n As Integer
        Assert.False(pfrEF_Balanza(aBal, iPer, 4, "", n, False, 2))
        Dim dLineas As Double = aBal.Take(n).Sum(Function(b) CVDoble(b.SdoFin_Deudor))
        Assert.Equal("SUMAN", aBal(n).NomCta)
        Assert.Equal(11260.0, dLineas, 2)
        Assert.Equal(dLineas, CVDoble(aBal(n).SdoFin_Deudor), 2)
        ' Ordered with subaccounts: each account once, its debits added over both months
        Assert.False(pfrEF_Balanza_OrdSubCta(aBal, iPer, "", n, 2))
        Assert.Equal(n, aBal.Take(n).Select(Function(b) b.IdCta).Distinct().Count())
        Assert.Equal(11260.0, CVDoble(aBal.Take(n).Single(Function(b) b.NumCta = "102-01-000").Debe), 2)
    End Sub

    <Fact>
    Public Sub Regla_IVAPorTasa()
        Datos()
        Assert.False(pfrSAT_OpTerceros_Crea())
        Dim ad As Object = Nothing, ds As DataSet = Nothing
        pfrSAT_OpTerceros_DataSet(ad, ds, "IdCta = " & Cta("201-01-000"))
        Dim r As DataRow = ds.Tables(0).Rows(0)
        Assert.Equal(500.0, CDbl(r("IVA_16_Importe")), 2)
        Assert.Equal(0.0, CDbl(r("IVA_0_Importe")), 2)
        Assert.Equal(80.0, CDbl(r("IVA_Total")), 2)
        Dim dsA As DataSet = Nothing
        pfrSAT_OpTerceros_Exporta_DataSet(dsA, "SAT_Operaciones_Terceros_Acum.IdCta > 0")
        Assert.Equal(500.0, CDbl(dsA.Tables(0).Rows(0)("ImporteSIVA")), 2)
    End Sub

    ''' <summary>The trial balance XML as the user runs it: frmBal_XML builds the lines and the writer turns them into the file; each account keeps its own number and amounts.</summary>
    <Fact>
    Public Sub XMLVersion13_NumCtaYSaldosDeCadaCuenta()
        Datos()
        Dim f As frmBal_XML = Menu("tsmi_Bal_XML", "frmBal_XML")
        f.dtPeriodo.Value = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1)
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), "bal" & Guid.NewGuid.ToString("N") & ".xml")
        Dim sMensajes As String = Responder(Sub() f.cmdXML.PerformClick(), DialogResult.No, sArchivo)
        Assert.True(File.Exists(sArchivo), sMensajes)
        Dim sXML As String = File.ReadAllText(sArchivo)
        Assert.Contains("Version=""1.3""", sXML)
        Assert.Contains("NumCta=""10200000"" SaldoIni=""0.00"" Debe=""11160.00"" Haber=""580.00"" SaldoFin=""10580.00""", sXML)
        Assert.Equal("000-00-000", subComparaFormato("102-01-000", "0-0", False))
    End Sub

    ''' <summary>The VAT determination on a new company: without VAT accounts the load's message shows and the form closes, the program goes on; once configured it opens and ticks its own menu item.</summary>
    <Fact>
    Public Sub DeterminacionIVA_SinCuentasSeCierraConSuMensaje_YMarcaSuMenu()
        Datos(False)
        Assert.Null(Menu("tsmi_IVA_Determina", "frmIVA_Determina"))
        Assert.Contains("No ha sido posible localizar las cuentas de IVA", sUltimos)
        Assert.DoesNotContain("Object reference", sUltimos)
        Assert.False(Formas.frmAP_Menu.tsmi_IVA_Determina.Checked)
        pfrEM_Campo_Guardar("IdCta_CP_IVA_AP", Cta("118-01-000"))
        pfrEM_Campo_Guardar("IdCta_CP_IVA_TP", Cta("208-01-000"))
        Dim f As Form = Menu("tsmi_IVA_Determina", "frmIVA_Determina")
        Assert.True(f IsNot Nothing AndAlso f.Visible, sUltimos)
        Assert.True(Formas.frmAP_Menu.tsmi_IVA_Determina.Checked)
        Assert.False(Formas.frmAP_Menu.tsmi_ISR_Determina.Checked)
        Responder(Sub() f.Close())
        Assert.False(Formas.frmAP_Menu.tsmi_IVA_Determina.Checked)
    End Sub

    ''' <summary>An amount typed in the list and left for the next cell is spread over the row and saved.</summary>
    <Fact>
    Public Sub EdicionManualSeGuarda()
        Datos()
        Dim f As frmOpT_Listado = Menu("tsmi_OpT_Listado", "frmOpT_Listado")
        Dim g As DataGridView = f.grdOpT
        Try
            f.cmdModificar.PerformClick()
            g.CurrentCell = g("ImporteSIVA", 0)
            g.BeginEdit(True)
            g.EditingControl.Text = "600"
            g.CurrentCell = g("IVA_16_Importe", 0)
            Responder(Sub() f.cmdGuardar.PerformClick())
        Finally
            Responder(Sub() f.Close())
        End Try
        Dim ad As Object = Nothing, ds As DataSet = Nothing
        pfrSAT_OpTerceros_DataSet(ad, ds, "IdCta = " & Cta("201-01-000"))
        Assert.Equal(600.0, CDbl(ds.Tables(0).Rows(0)("ImporteSIVA")), 2)
        Assert.Equal(600.0, CDbl(ds.Tables(0).Rows(0)("IVA_16_Importe")), 2)
    End Sub

    ''' <summary>A year with a trial balance row for the account and no póliza.</summary>
    Private Shared Sub RenglonDeBalanza(lIdCta As Long)
        Dim cmd As Object = PDFTests.Jet("OleDbCommand", "INSERT INTO Balanza_Movimientos (IdBalanza, IdCta, SaldoIni, Debe, Haber, SaldoFin) VALUES (?, ?, 0, 0, 0, 0)")
        cmd.Parameters.AddWithValue("IdBalanza", pfrBal_Verif(DateSerial(AP_Ejercicio, 1, 1), 0))
        cmd.Parameters.AddWithValue("IdCta", lIdCta)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>Trial balance rows that list nothing (their account is gone): the form opens on a new line, and Deshacer closes it alone (the company stays open) and gives the year box back.</summary>
    <Fact>
    Public Sub SinRenglonesQueListar_DeshacerCierra()
        Datos(False)
        RenglonDeBalanza(0)
        Dim f As frmBal_Cons = Menu("tsmi_Bal_Cons", "frmBal_Cons")
        Assert.True(f IsNot Nothing, sUltimos)
        Dim sMensajes As String = Responder(Sub() f.cmdDeshacer.PerformClick())
        Dim boAbierta As Boolean = Application.OpenForms.Cast(Of Form)().Contains(f)
        If boAbierta Then Responder(Sub() f.Close())
        Assert.False(boAbierta, sMensajes)
        Assert.True(Formas.frmAP_Menu.cbEjercicio.Enabled)
        Assert.NotEqual("", AP_DBg_EMA)
    End Sub

    ''' <summary>A new line takes the nature of the account chosen (also one typed and saved from the toolbar) and its final balance follows it; a second line for the same account and month is refused with its own message only; closing gives the year box back as it was.</summary>
    <Fact>
    Public Sub CapturaDeBalanza_NaturalezaDeLaCuentaElegida_YDuplicadoSoloConSuMensaje()
        Datos(False)
        RenglonDeBalanza(Cta("102-01-000"))
        Dim boEjercicio As Boolean = Formas.frmAP_Menu.cbEjercicio.Enabled
        Dim f As frmBal_Cons = Menu("tsmi_Bal_Cons", "frmBal_Cons")
        Dim sNaturaleza As String, sMensajes As String
        Try
            f.cmdNuevo.PerformClick()
            f.txHaber.Text = "$ 4,000.00"
            f.cbCC_Num.SelectedIndex = f.cbCC_Num.FindStringExact("201-01-000")
            sNaturaleza = f.txAcredora.Text
            Responder(Sub() f.cmdGuardar.PerformClick())
            ' A creditor account number typed over a debtor one, and Guardar clicked with the focus still in the box
            f.cmdNuevo.PerformClick()
            f.txHaber.Text = "$ 4,000.00"
            f.cbCC_Num.SelectedIndex = f.cbCC_Num.FindStringExact("101-01-000")
            Dim tbCta As TextBox = GetType(ComboBox).GetField("textbox_ctrl", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f.cbCC_Num)
            GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tbCta, {New KeyPressEventArgs("2"c)})
            tbCta.Text = "208-01-000"
            Responder(Sub() f.cmdGuardar.PerformClick())
            f.cmdNuevo.PerformClick()
            f.cbCC_Num.SelectedIndex = f.cbCC_Num.FindStringExact("201-01-000")
            sMensajes = Responder(Sub() f.cmdGuardar.PerformClick())
        Finally
            Responder(Sub() f.Close())
        End Try
        Assert.Equal("Acreedora", sNaturaleza)
        Dim ad As Object = Nothing, ds As DataSet = Nothing
        Assert.False(pfrBal_Mov_DataSet(ad, ds, "SELECT * FROM Balanza_Movimientos WHERE (IdCta = " & Cta("201-01-000") & ")"))
        Assert.Equal(1, ds.Tables("Balanza_Movimientos").Rows.Count)
        Assert.Equal(4000.0, CDbl(ds.Tables("Balanza_Movimientos").Rows(0)("SaldoFin")), 2)
        Assert.False(pfrBal_Mov_DataSet(ad, ds, "SELECT * FROM Balanza_Movimientos WHERE (IdCta = " & Cta("208-01-000") & ")"))
        Assert.Equal(4000.0, CDbl(ds.Tables("Balanza_Movimientos").Rows(0)("SaldoFin")), 2)
        Assert.Contains("ya ha sido asignada", sMensajes)
        Assert.DoesNotContain("Error #", sMensajes)
        Assert.True(boEjercicio)
        Assert.Equal(boEjercicio, Formas.frmAP_Menu.cbEjercicio.Enabled)
    End Sub

    ''' <summary>An amount typed as an operation is worked out from left to right, so an opening balance of "10-3-2" is 5 (not 10-(3-2) = 9), and the final balance follows it.</summary>
    <Fact>
    Public Sub ImporteComoOperacion_RestasDeIzquierdaADerecha()
        Datos(False)
        RenglonDeBalanza(Cta("102-01-000"))
        Dim f As frmBal_Cons = Menu("tsmi_Bal_Cons", "frmBal_Cons")
        Dim sSdoIni As String, sSdoFinal As String
        Try
            f.cmdNuevo.PerformClick()
            f.txSdoIni.Text = "10-3-2"
            f.cbCC_Num.SelectedIndex = f.cbCC_Num.FindStringExact("201-01-000")
            sSdoIni = f.txSdoIni.Text
            sSdoFinal = f.txSdoFinal.Text
        Finally
            Responder(Sub() f.Close())
        End Try
        Assert.Equal(pffNum(5, "M"), sSdoIni)
        Assert.Equal(pffNum(5, "M"), sSdoFinal)
    End Sub

    <Fact>
    Public Sub Regla_DepreciacionPorMes_YSuPoliza()
        Assert.Equal(11, frmINV_Deduccion.fnMesesUso(#1/15/2026#, #1/1/1900#, 0.1, False, 2026, 1, 12))
        Assert.Equal(4, frmINV_Deduccion.fnMesesUso(#1/15/2026#, #6/10/2026#, 0.1, False, 2026, 1, 12))
        Assert.Equal(0, frmINV_Deduccion.fnMesesUso(#1/15/2015#, #1/1/1900#, 0.1, False, 2026, 1, 12))
        Datos()
        Dim f As frmINV_Deduccion = DeduccionConEquipo()
        Dim g As DataGridView = f.grdINV
        Assert.Equal(100.0, CDbl(g.Rows(0).Cells("DepreciaAcumulada").Value), 2)
        Responder(Sub() f.cmdPoliza.PerformClick())
        Assert.True(pfrPol_Existe("DIA", "INV", AP_Ejercicio_Periodo, CLng(g.Rows(0).Cells("IdINV").Value)))
        Responder(Sub() f.Close())
    End Sub

    ''' <summary>Stores one asset bought last June (12,000 at 10%, both accounts set) and opens Deducción de Inversiones from the menu.</summary>
    Private Shared Function DeduccionConEquipo() As frmINV_Deduccion
        Dim ad As Object = Nothing, ds As DataSet = Nothing
        pfrINV_DataSet(ad, ds)
        Dim r As DataRow = ds.Tables("Inversiones").NewRow
        r("Concepto") = "Equipo" : r("fCompra") = DateSerial(AP_Ejercicio - 1, 6, 15) : r("vCompra") = 12000 : r("DepreciacionAnual") = 0.1
        r("Enajenada") = False : r("fEnajenada") = #1/1/1900# : r("DeduccionInmediata") = False : r("porcDeduccionInmediata") = 1
        r("IdCtaAct") = Cta("102-01-000") : r("IdCtaGas") = Cta("601-84-000") : r("Activo") = True
        ds.Tables("Inversiones").Rows.Add(r)
        ad.Update(ds, "Inversiones")
        Return Menu("tsmi_INV_Deduccion", "frmINV_Deduccion")
    End Function

    ''' <summary>The Póliza box of an asset with both accounts and months of use is left checked, with no message.</summary>
    <Fact>
    Public Sub RenglonValidoQuedaMarcadoSinMensaje()
        Datos(False)
        Dim f As frmINV_Deduccion = DeduccionConEquipo()
        Dim g As DataGridView = f.grdINV
        Dim sMensajes As String, sColumna As String, boMarcado As Boolean
        Try
            ' The user unticks the box, then ticks it again and moves to the next cell
            g("Poliza", 0).Value = False
            g.CurrentCell = g("Poliza", 0)
            g.BeginEdit(True)
            DirectCast(g.CurrentCell, IDataGridViewEditingCell).EditingCellFormattedValue = True
            sMensajes = Responder(Sub() g.CurrentCell = g("Concepto", 0))
            sColumna = g.CurrentCell.OwningColumn.Name
            boMarcado = CBool(g("Poliza", 0).Value)
        Finally
            Responder(Sub() f.Close())
        End Try
        Assert.DoesNotContain("No es posible crear la póliza", sMensajes)
        Assert.Equal("Concepto", sColumna)
        Assert.True(boMarcado)
    End Sub

    <Fact>
    Public Sub SubcuentasSinMayor()
        Datos(False)
        Responder(Sub() Assert.False(pfrCC_VerifSubCtaSinMayor()))
    End Sub
End Class

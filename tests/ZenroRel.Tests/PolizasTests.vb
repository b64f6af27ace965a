''' <summary>
''' The pólizas jobs through the program's own forms and functions, and the
''' rules: an unbalanced póliza is not saved, numbering goes per type and period, the closing póliza
''' zeroes the result accounts, recalculated balances equal the movements.
''' </summary>
Public Class PolizasTests

    ''' <summary>
    ''' Responder runs accion while a 100 ms WinForms timer answers dialogs. On each tick it first
    ''' runs alTick, then sets DialogResult r on every modal form except frmPol_Cierre. The timer
    ''' still ticks inside the modal loop a message box or ShowDialog runs, so questions raised by
    ''' accion get answered. frmPol_Cierre is skipped so that GuardarCierre's alTick can drive it.
    ''' </summary>
    Private Shared Function Responder(Of T)(r As DialogResult, accion As Func(Of T), Optional alTick As Action = Nothing) As T
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                If alTick IsNot Nothing Then alTick()
                                ' ToList takes a copy because setting DialogResult closes forms,
                                ' which changes OpenForms while it is being walked.
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    If f.Modal AndAlso Not TypeOf f Is frmPol_Cierre Then f.DialogResult = r
                                Next
                            End Sub
        tm.Start()
        Try
            Return accion()
        Finally
            ' The timer is stopped in Finally even when accion throws, so it cannot go on
            ' answering dialogs in later tests.
            tm.Stop() : tm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' My.Forms default instances: each property gives the same form until that form is disposed,
    ''' and the next read after that builds a new one.
    ''' </summary>
    Private Shared ReadOnly Property Formas As ZenroRel.My.MyProject.MyForms
        Get
            Return ZenroRel.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>New company with the predefined chart; the first afectable account of each type.</summary>
    Private Shared Function Empresa(sRFC As String) As Dictionary(Of String, Long)
        ' Each test opens its own new company, so pólizas, numbers and balances start from zero.
        Entorno.AbrirEmpresaNueva(sRFC)
        ' The predefined chart CC_F04, loaded by frmEM_Consulta's "Cargar Catálogo"
        Formas.frmEM_Consulta.Show()
        Formas.frmEM_Consulta.tc1.SelectedTab = Formas.frmEM_Consulta.tp2
        Responder(DialogResult.Yes, Function()
                                        Formas.frmEM_Consulta.cmdCargarCatalogo2.PerformClick()
                                        Return True
                                    End Function)
        ' Both forms are closed so that later steps start without them.
        Formas.frmCC_Consulta.Close() : Formas.frmEM_Consulta.Close()
        ' The settings are stored before any póliza is saved; DIA in EM_CP_Pol gives a predefined
        ' póliza type, which SinTipoPredefinido clears to test the case without one.
        pfrEM_Config_Guardar("POL_PDF", "NO")
        pfrEM_Config_Guardar("EM_CP_Pol", "DIA")
        Dim ds As New DataSet
        Assert.False(pfrCC_DataSet2(ds, "Afectable = -1"))
        Dim d As New Dictionary(Of String, Long)
        ' The rows are ordered by NumCta, so each TipoCuenta key maps to the lowest-numbered
        ' afectable account of that type. The next one goes under the key plus "2", and later ones
        ' are skipped: with three Act accounts, d("Act") is the first, d("Act2") the second, and
        ' the third is not kept.
        For Each r As DataRow In ds.Tables("Catalogo_Cuentas").Select("", "NumCta")
            Dim k As String = r("TipoCuenta")
            If d.ContainsKey(k) Then k &= "2"
            If Not d.ContainsKey(k) Then d(k) = r("IdCta")
            ' U is the afectable account with CodAgrup 305.01; if several match, the last in
            ' NumCta order wins.
            If r("CodAgrup") = "305.01" Then d("U") = r("IdCta")
        Next
        Return d
    End Function

    ''' <summary>
    ''' Pol saves a two-line póliza dated the first day of month iMes of the open year, numbered
    ''' with pfrPol_Numero. It debits lCargo and credits lAbono. With dAbono left at -1 the credit
    ''' equals dImp, so Pol("ING", 2, a, b, 1000) makes debit 1000 and credit 1000; any other dAbono
    ''' sets the credit amount.
    ''' </summary>
    Private Shared Function Pol(sTipo As String, iMes As Integer, lCargo As Long, lAbono As Long, dImp As Double, Optional dAbono As Double = -1) As modDef.Poliza
        Dim p As New modDef.Poliza(-1, pfrPol_Numero(sTipo, iMes), sTipo, "NOR", New Date(AP_Ejercicio, iMes, 1), "Prueba", iMes, AP_Ejercicio, iMes, Now, "-", IdUsuarioAct, 0, #1/1/1900#, "MXP", 1, False, "", 0)
        Dim m() As modDef.Mov_Poliza = {New modDef.Mov_Poliza(0, -1, lCargo, "c", dImp, 0, "MXP", 1, True, 0, 0, 0),
                                        New modDef.Mov_Poliza(0, -1, lAbono, "a", 0, If(dAbono < 0, dImp, dAbono), "MXP", 1, True, 0, 0, 0)}
        Dim aPagos(0) As modDef.Pol_Compl_Pagos
        ' OK answers any message the save raises. A True result returns Nothing; otherwise the
        ' tests read p.IdPoliza afterwards, so the saved id has to show in p.
        Dim bMal As Boolean = Responder(DialogResult.OK, Function() pfrPol_GuardarCaptura(p, m, {"", ""}, {-1, -1}, -1, New String(14, 0) {}, aPagos, -1, "Prueba"))
        Return If(bMal, Nothing, p)
    End Function

    ''' <summary>
    ''' Valor returns Nothing when the query gives no rows. A Sum over no rows gives a DBNull row,
    ''' which the callers' CDbl/CInt conversions would throw on.
    ''' </summary>
    Private Shared Function Valor(sSQL As String) As Object
        Dim ds As New DataSet
        Dim ad As Object = Activator.CreateInstance(cnnEMA.GetType().Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"), sSQL, cnnEMA)
        ad.Fill(ds, "T")
        Return If(ds.Tables("T").Rows.Count = 0, Nothing, ds.Tables("T").Rows(0)(0))
    End Function

    Private Shared Function Polizas() As Integer
        ' Only pólizas whose FechaRegistro is after 1/1/1900 are counted.
        Return CInt(Valor("SELECT Count(*) FROM Poliza WHERE (FechaRegistro > #1/1/1900#)"))
    End Function

    <Fact>
    Public Sub CuadradaSeGuardaDescuadradaNo_NumeroPorTipoYPeriodo()
        Dim c = Empresa("POL010101AAA")
        Formas.frmPol_Alta.Show()
        Formas.frmPol_Alta.cbTipoPoliza.SelectedValue = "DIA"
        ' The expected number is built from the form's own date, so the test holds in any month.
        Dim iMes As Integer = Formas.frmPol_Alta.dtFecha.Value.Month
        ' A 1,500.00 debit against a 1,400.00 credit leaves the póliza 100.00 unbalanced.
        For Each a In {New Object() {c("Act"), "1,500.00", ""}, New Object() {c("Ing"), "", "1,400.00"}}
            Dim i As Integer = Formas.frmPol_Alta.grdPoliza.Rows.Add()
            Formas.frmPol_Alta.grdPoliza.Rows(i).Cells("colIdCta").Value = a(0)
            Formas.frmPol_Alta.grdPoliza.Rows(i).Cells("colDebe").Value = a(1)
            Formas.frmPol_Alta.grdPoliza.Rows(i).Cells("colHaber").Value = a(2)
        Next
        ' Unbalanced: refused with a message
        Responder(DialogResult.OK, Function()
                                       Formas.frmPol_Alta.cmdGuardar.PerformClick()
                                       Return True
                                   End Function)
        ' Zero pólizas proves the refused save wrote nothing.
        Assert.Equal(0, Polizas())
        ' Balanced: saved, numbered DIA-MM-001, the form starts a new póliza
        Formas.frmPol_Alta.grdPoliza.Rows(1).Cells("colHaber").Value = "1,500.00"
        ' No Responder runs here: a balanced save must show no message, since an unanswered one
        ' would block the test.
        Formas.frmPol_Alta.cmdGuardar.PerformClick()
        Assert.Equal(1, Polizas())
        ' Format "00" pads the month, so March gives DIA-03-001.
        Assert.Equal("DIA-" & Format(iMes, "00") & "-001", Valor("SELECT NumUnIdenPol FROM Poliza WHERE (TipoPoliza = 'DIA')"))
        ' Only the grid's new row is left after the save.
        Assert.Equal(0, Formas.frmPol_Alta.grdPoliza.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
        Responder(DialogResult.Yes, Function()
                                        Formas.frmPol_Alta.Close()
                                        Return True
                                    End Function)
        ' Numbering per type and period
        Assert.Equal(2L, pfrPol_Numero("DIA", iMes))
        Assert.Equal(1L, pfrPol_Numero("ING", iMes))
        Assert.Equal(1L, pfrPol_Numero("DIA", If(iMes = 1, 2, 1)))
    End Sub

    <Fact>
    Public Sub LosBotonesDeMovimientoMuevenLaFilaActual()
        Dim c = Empresa("NAV010101AAA")
        Formas.frmPol_Alta.Show()
        Formas.frmPol_Alta.cbTipoPoliza.SelectedValue = "DIA"
        For Each a In {New Object() {c("Act"), "100.00", ""}, New Object() {c("Ing"), "", "60.00"}, New Object() {c("Ing"), "", "40.00"}}
            Dim i As Integer = Formas.frmPol_Alta.grdPoliza.Rows.Add()
            Formas.frmPol_Alta.grdPoliza.Rows(i).Cells("colIdCta").Value = a(0)
            Formas.frmPol_Alta.grdPoliza.Rows(i).Cells("colDebe").Value = a(1)
            Formas.frmPol_Alta.grdPoliza.Rows(i).Cells("colHaber").Value = a(2)
        Next
        Dim g As DataGridView = Formas.frmPol_Alta.grdPoliza
        ' Starting on row 0: Siguiente twice reaches row 2, Anterior goes back to 1 and Primero to
        ' 0, and the column stays colDebe throughout.
        g.CurrentCell = g.Rows(0).Cells("colDebe")
        ' Each click moves the current row, so a second Siguiente goes on to the third movement
        Formas.frmPol_Alta.cmdMov_Siguiente.PerformClick()
        Formas.frmPol_Alta.cmdMov_Siguiente.PerformClick()
        Assert.Equal(2, g.CurrentCell.RowIndex)
        Formas.frmPol_Alta.cmdMov_Anterior.PerformClick()
        Assert.Equal(1, g.CurrentCell.RowIndex)
        Formas.frmPol_Alta.cmdMov_Primero.PerformClick()
        Assert.Equal(0, g.CurrentCell.RowIndex)
        Assert.Equal("colDebe", g.Columns(g.CurrentCell.ColumnIndex).Name)
        Responder(DialogResult.Yes, Function()
                                        Formas.frmPol_Alta.Close()
                                        Return True
                                    End Function)
    End Sub

    <Fact>
    Public Sub SaldosIniciales()
        Dim c = Empresa("INI010101AAA")
        Formas.frmPol_SdoIni.Show()
        For Each a In {New Object() {c("Act"), "800.00", ""}, New Object() {c("Cap"), "", "800.00"}}
            Dim i As Integer = Formas.frmPol_SdoIni.grdPoliza.Rows.Add()
            ' The cell takes the account's id, as an Integer, not its number text;
            ' ColumnasDelIdMuestranLaCuentaYTomanLaTecleada checks that the column shows the
            ' number.
            Formas.frmPol_SdoIni.grdPoliza.Rows(i).Cells("colNumCuenta").Value = CInt(a(0))
            Formas.frmPol_SdoIni.grdPoliza.Rows(i).Cells("colDebe").Value = a(1)
            Formas.frmPol_SdoIni.grdPoliza.Rows(i).Cells("colHaber").Value = a(2)
        Next
        Formas.frmPol_SdoIni.cmdGuardar.PerformClick()
        ' After a successful save the form offers Modificar.
        Assert.True(Formas.frmPol_SdoIni.cmdModificar.Visible)
        Assert.Equal(800.0, CDbl(Valor("SELECT Sum(Debe) FROM Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza WHERE (Poliza.TipoPoliza = 'INI' AND Poliza.FechaRegistro > #1/1/1900#)")))
        Formas.frmPol_SdoIni.Close()
        ' The opening balances reach Catalogo_Saldo after the recalculation
        Assert.True(pfrPol_VerifSaldos(False))
        Assert.False(pfrPol_RecalcSaldos(AP_MesRecalculo))
        ' Period 1's opening balance of the Act account must hold the 800.00 debit.
        Assert.Equal(800.0, CDbl(Valor("SELECT SaldoInicial FROM Catalogo_Saldo WHERE (Periodo = 1 AND IdCta = " & c("Act") & ")")))
    End Sub

    <Fact>
    Public Sub RecalculoExportacionListadoPagosYCFDIs()
        Dim c = Empresa("REC010101AAA")
        Dim p1 = Pol("ING", 2, c("Act"), c("Ing"), 1000)
        ' 250.126 has three decimals on purpose, for the rounding step below.
        Dim p2 = Pol("EGR", 3, c("Gas"), c("Act"), 250.126)
        Assert.NotNull(p1) : Assert.NotNull(p2)
        ' No more than two decimals
        pfrPol_RecalcSaldos_QuitaDecimales()
        ' Rounded to two decimals, 250.126 becomes 250.13.
        Assert.Equal(250.13, CDbl(Valor("SELECT Debe FROM Poliza_Movimiento WHERE (IdPoliza = " & p2.IdPoliza & " AND Debe > 0)")), 2)
        ' Rule: recalculated balances equal the movements
        Assert.True(pfrPol_VerifSaldos(False))
        Assert.False(pfrPol_RecalcSaldos(-1))
        Assert.False(pfrPol_VerifSaldos(True))
        ' Worked: 1000 from p1 plus 250.13 from p2 gives the 1250.13 of debits over periods 1 to
        ' 12.
        Assert.Equal(1250.13, CDbl(Valor("SELECT Sum(Debe) FROM Catalogo_Saldo WHERE (Periodo >= 1 AND Periodo <= 12 AND Afectable = -1)")), 2)
        ' Export lines
        Dim aMov() As String = {}, n As Long = 0
        pfrPol_Exporta_Datos(p1.IdPoliza, aMov, n)
        ' n counts the lines made: 3 for this two-movement póliza, the first a P line with type IN
        ' and number 1.
        Assert.Equal(3L, n)
        Assert.StartsWith("P|IN|1|", aMov(0))
        ' The list
        Dim ds As DataSet = Nothing
        Assert.False(pfrPol_List_DataSet(ds, ""))
        Assert.Equal(2, ds.Tables("Poliza").Rows.Count)
        ' A payment and a CFDI linked to the bank line
        Dim p As New modDef.Poliza(-1, pfrPol_Numero("EGR", 4), "EGR", "NOR", New Date(AP_Ejercicio, 4, 1), "Pago", 4, AP_Ejercicio, 4, Now, "-", IdUsuarioAct, 0, #1/1/1900#, "MXP", 1, False, "", 0)
        Dim m() As modDef.Mov_Poliza = {New modDef.Mov_Poliza(0, -1, c("Gas"), "g", 116, 0, "MXP", 1, True, 0, 0, 0), New modDef.Mov_Poliza(0, -1, c("Act"), "b", 0, 116, "MXP", 1, True, 0, 0, 0)}
        ' The payment is on c("Act"), the account of the bank line that credits 116.
        Dim aPagos() As modDef.Pol_Compl_Pagos = {New modDef.Pol_Compl_Pagos(-1, c("Act"), "TR", "03", "", "AAA010101AAA", "Proveedor", Date.Today, 116, "MXN", 1, "", "", "", "", "", "")}
        Dim aCFDIs(14, 0) As String
        ' Every slot is set to "" first, so no CFDI field is left as Nothing before the ones this
        ' CFDI uses are filled.
        For i As Integer = 0 To 14 : aCFDIs(i, 0) = "" : Next
        aCFDIs(0, 0) = "I" : aCFDIs(1, 0) = "11111111-2222-3333-4444-555555555555" : aCFDIs(2, 0) = "AAA010101AAA" : aCFDIs(6, 0) = "116" : aCFDIs(7, 0) = "MXN" : aCFDIs(8, 0) = "1" : aCFDIs(9, 0) = pffFecha(Now, "FT", True)
        ' The per-movement arguments decide where things go; as the asserts below show, the
        ' payment ends on the credit (bank) line and the CFDI on the debit line.
        Assert.False(pfrPol_GuardarCaptura(p, m, {"-1", ""}, {-1, 0}, 0, aCFDIs, aPagos, 0, "Prueba"))
        Dim lIdPago As Long = Valor("SELECT IdMov FROM Poliza_Complemento_Pago WHERE (IdPoliza = " & p.IdPoliza & ")")
        Assert.Equal(lIdPago, CLng(Valor("SELECT IdMovComplPA FROM Poliza_Movimiento WHERE (IdPoliza = " & p.IdPoliza & " AND Haber > 0)")))
        Dim lIdMov As Long = Valor("SELECT IdMovPoliza FROM Poliza_Movimiento WHERE (IdPoliza = " & p.IdPoliza & " AND Debe > 0)")
        Assert.Equal(lIdMov, CLng(Valor("SELECT IdMovPoliza FROM Poliza_CFDI WHERE (IdPoliza = " & p.IdPoliza & ")")))
        ' frmPol_Movs as frmPol_CFDIs opens it: the lines show once Timer1 ticks
        gsTexto = "frmPol_Movs||" & p.IdPoliza & "||Pago||-||Todos"
        Using fm As New frmPol_Movs
            fm.Show()
            Dim t0 As Date = Now
            ' Pumps messages for up to 5 seconds so the form's timer can tick; ts1 turning visible
            ' means the lines are loaded.
            While Not fm.ts1.Visible AndAlso (Now - t0).TotalSeconds < 5
                Application.DoEvents()
            End While
            Assert.True(fm.ts1.Visible)
            Assert.Equal(2, fm.grdPoliza.Rows.Count)
        End Using
    End Sub

    ''' <summary>A payment replaced by another one when the póliza's payments are saved again leaves only the new one stored; with every payment removed none is left.</summary>
    <Fact>
    Public Sub PagoSustituidoNoQuedaGuardado()
        Dim c = Empresa("PAG010101AAA")
        Dim p = Pol("EGR", 4, c("Gas"), c("Act"), 116)
        Assert.NotNull(p)
        Dim fnPago = Function(sNumDoc As String) New modDef.Pol_Compl_Pagos(-1, c("Act"), "TR", "03", sNumDoc, "AAA010101AAA", "Proveedor", Date.Today, 116, "MXN", 1, "", "", "", "", "", "")
        Dim aPagos() As modDef.Pol_Compl_Pagos = {fnPago("1")}
        Assert.False(pfrPol_Compl_Pagos_Guardar(aPagos, 0, p.IdPoliza))
        aPagos = {fnPago("2")}
        ' Saving a second payment list for the same póliza must replace the first: one row left,
        ' with NumDoc 2.
        Assert.False(pfrPol_Compl_Pagos_Guardar(aPagos, 0, p.IdPoliza))
        Assert.Equal(1, CInt(Valor("SELECT Count(*) FROM Poliza_Complemento_Pago WHERE (IdPoliza = " & p.IdPoliza & ")")))
        Assert.Equal("2", Valor("SELECT NumDoc FROM Poliza_Complemento_Pago WHERE (IdPoliza = " & p.IdPoliza & ")"))
        ' Every payment removed: saving the póliza again leaves none stored
        Dim m() As modDef.Mov_Poliza = {New modDef.Mov_Poliza(0, 0, c("Gas"), "g", 116, 0, "MXP", 1, True, 0, 0, 0), New modDef.Mov_Poliza(0, 0, c("Act"), "b", 0, 116, "MXP", 1, True, 0, 0, 0)}
        ' A one-element array of default payments stands for "no payments"; the count of 0 shows
        ' the stored payment was removed.
        Assert.False(pfrPol_GuardarCaptura(p, m, {"", ""}, {-1, -1}, -1, New String(14, 0) {}, New modDef.Pol_Compl_Pagos(0) {}, -1, "Prueba"))
        Assert.Equal(0, CInt(Valor("SELECT Count(*) FROM Poliza_Complemento_Pago WHERE (IdPoliza = " & p.IdPoliza & ")")))
    End Sub

    <Fact>
    Public Sub ConsultaModificaYElimina()
        Dim c = Empresa("CON010101AAA")
        Dim p1 = Pol("DIA", 5, c("Act"), c("Ing"), 300)
        ' A second póliza is saved so that one is still left after p1 is deleted.
        Pol("DIA", 5, c("Act"), c("Ing"), 10)
        Formas.frmPol_Cons.Show()
        Formas.frmPol_Cons.subSelecciona(p1.IdPoliza)
        ' The selector shows the póliza on screen
        Assert.Equal(p1.IdPoliza, CLng(Formas.frmPol_Cons.cbPoliza.SelectedValue))
        Formas.frmPol_Cons.cmdModificar.PerformClick()
        Formas.frmPol_Cons.txConceptoPoliza.Text = "Modificada"
        Formas.frmPol_Cons.cmdGuardar.PerformClick()
        Assert.Equal("Modificada", Valor("SELECT Concepto FROM Poliza WHERE (IdPoliza = " & p1.IdPoliza & ")"))
        ' Editing the header keeps both movements.
        Assert.Equal(2, CInt(Valor("SELECT Count(*) FROM Poliza_Movimiento WHERE (IdPoliza = " & p1.IdPoliza & ")")))
        Responder(DialogResult.Yes, Function()
                                        Formas.frmPol_Cons.cmdPol_Eliminar.PerformClick()
                                        Return True
                                    End Function)
        ' Yes answers the delete question; one póliza remains and p1's movements are gone with it.
        Assert.Equal(1, Polizas())
        Assert.Equal(0, CInt(Valor("SELECT Count(*) FROM Poliza_Movimiento WHERE (IdPoliza = " & p1.IdPoliza & ")")))
        ' The form is closed only if it is still shown.
        If Formas.frmPol_Cons.Visible Then Formas.frmPol_Cons.Close()
        ' Lines added while editing take the freed slots and stay with their póliza
        Dim p2 As New modDef.Poliza(CLng(Valor("SELECT IdPoliza FROM Poliza WHERE (FechaRegistro > #1/1/1900#)")), 2, "DIA", "NOR", New Date(AP_Ejercicio, 5, 1), "Editada", 5, AP_Ejercicio, 5, Now, "-", IdUsuarioAct, 0, #1/1/1900#, "MXP", 1, False, "", 0)
        Dim m() As modDef.Mov_Poliza = {New modDef.Mov_Poliza(0, 0, c("Act"), "1", 10, 0, "MXP", 1, True, 0, 0, 0), New modDef.Mov_Poliza(0, 0, c("Ing"), "2", 0, 4, "MXP", 1, True, 0, 0, 0), New modDef.Mov_Poliza(0, 0, c("Ing"), "3", 0, 6, "MXP", 1, True, 0, 0, 0)}
        Dim aPagos(0) As modDef.Pol_Compl_Pagos
        Assert.False(pfrPol_GuardarCaptura(p2, m, {"", "", ""}, {-1, -1, -1}, -1, New String(14, 0) {}, aPagos, -1, "Prueba"))
        Assert.Equal(3, CInt(Valor("SELECT Count(*) FROM Poliza_Movimiento WHERE (IdPoliza = " & p2.IdPoliza & ")")))
    End Sub

    ''' <summary>The year's closing from frmPol_Cierre_Ini (result to the U/Cap accounts); frmPol_Cierre opens modally with the closing póliza built: it is saved, then alGuardada runs once on the saved screen.</summary>
    Private Shared Sub GuardarCierre(c As Dictionary(Of String, Long), alGuardada As Action)
        ' Setting CIE_PSaldo before the closing screen opens.
        pfrEM_Config_Guardar("CIE_PSaldo", "NInc")
        Formas.frmPol_Cierre_Ini.Show()
        Formas.frmPol_Cierre_Ini.chkMostarTodasCtas.Checked = True
        ' Profit goes to the U account and loss to Cap.
        Formas.frmPol_Cierre_Ini.cbCC_Num_Util.SelectedValue = CInt(c("U"))
        Formas.frmPol_Cierre_Ini.cbCC_Num_Perd.SelectedValue = CInt(c("Cap"))
        Dim bEn As Boolean = False
        Responder(DialogResult.Yes, Function()
                                        ' The click opens frmPol_Cierre modally, so PerformClick
                                        ' returns only after that screen closes; meanwhile the
                                        ' timer drives it.
                                        Formas.frmPol_Cierre_Ini.cmdGuardar.PerformClick()
                                        Return True
                                    End Function,
                  Sub()
                      ' Application.OpenForms is checked rather than Formas.frmPol_Cierre, because
                      ' reading the My.Forms property would create a form when none is open. bEn
                      ' stops a tick that comes during the Guardar click's own dialogs from
                      ' clicking again.
                      If bEn OrElse Not Application.OpenForms.OfType(Of frmPol_Cierre).Any(Function(f) f.Visible) Then Exit Sub
                      bEn = True
                      If Formas.frmPol_Cierre.cmdGuardar.Visible Then
                          Formas.frmPol_Cierre.cmdGuardar.PerformClick()
                          ' Reset after Guardar returns, so the next tick looks at the screen
                          ' again.
                          bEn = False
                      Else
                          ' Once Guardar is hidden the póliza is saved; bEn stays True, so
                          ' alGuardada runs only once.
                          alGuardada()
                      End If
                  End Sub)
    End Sub

    <Fact>
    Public Sub PolizaDeCierreSaldaLasCuentasDeResultadosYPasaSaldos()
        Dim c = Empresa("CIE010101AAA")
        ' The previous year, so that its balances can be carried to this one
        Assert.False(pfrEM_CambiaEjercicio(Today.Year - 1, True))
        Pol("ING", 6, c("Act"), c("Ing"), 5000)
        ' Worked: 5000 of income less 1200 of expenses is a 3800 profit.
        Pol("EGR", 7, c("Gas"), c("Act"), 1200)
        ' frmPol_Cierre opens modally with the closing póliza built: save it, then close it
        GuardarCierre(c, Sub() Formas.frmPol_Cierre.Close())
        Assert.True(AP_Cierre_Ejercicio)
        ' The closing must leave Ing and Gas at zero (Debe - Haber) and U credited 3800, so U's
        ' Debe - Haber is -3800.
        Dim sSuma As String = "SELECT Sum(Debe) - Sum(Haber) FROM Poliza_Movimiento WHERE (IdPoliza > 0 AND IdCta = "
        Assert.Equal(0.0, CDbl(Valor(sSuma & c("Ing") & ")")), 2)
        Assert.Equal(0.0, CDbl(Valor(sSuma & c("Gas") & ")")), 2)
        Assert.Equal(-3800.0, CDbl(Valor(sSuma & c("U") & ")")), 2)
        Assert.Equal("CIE-13-001", Valor("SELECT NumUnIdenPol FROM Poliza WHERE (TipoPoliza = 'CIE')"))
        ' The period-13 balance carries the profit to the result account
        Assert.Equal(-3800.0, CDbl(Valor("SELECT SaldoFinal FROM Catalogo_Saldo WHERE (Periodo = 13 AND IdCta = " & c("U") & ")")), 2)
        ' The balances carried to the next year as its opening balances
        Formas.frmAP_Menu.tsmi_Pol_Cierre.PerformClick()
        Responder(DialogResult.Yes, Function()
                                        Formas.frmPol_Cierre.cmdPol_Exporta.PerformClick()
                                        Return True
                                    End Function)
        Assert.Equal(Today.Year, AP_Ejercicio)
        ' The Act balance of 5000 - 1200 = 3800 reaches the current year as the opening balance,
        ' and the opening-balances screen is left showing.
        Assert.Equal(3800.0, CDbl(Valor("SELECT Sum(Debe) FROM Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza WHERE (Poliza.TipoPoliza = 'INI')")), 2)
        Assert.True(Formas.frmPol_SdoIni.Visible)
    End Sub

    <Fact>
    Public Sub DiarioAIngreso()
        Dim c = Empresa("DIA010101AAA")
        Dim ds As New DataSet
        Assert.False(pfrCC_DataSet2(ds, "CtaEspecial = 'CL.A'"))
        ' The first account flagged CL.A in the predefined chart.
        Dim lCL As Long = ds.Tables("Catalogo_Cuentas").Rows(0)("IdCta")
        ' Guardar + Ingresos saves the Diario and turns its grid into the Ingreso (customer paid into the bank)
        Formas.frmPol_Alta.Show()
        Formas.frmPol_Alta.cbTipoPoliza.SelectedValue = "DIA"
        For Each a In {New Object() {lCL, "1,160.00", ""}, New Object() {c("Ing"), "", "1,160.00"}}
            Dim i As Integer = Formas.frmPol_Alta.grdPoliza.Rows.Add()
            Formas.frmPol_Alta.grdPoliza.Rows(i).Cells("colIdCta").Value = a(0)
            Formas.frmPol_Alta.grdPoliza.Rows(i).Cells("colDebe").Value = a(1)
            Formas.frmPol_Alta.grdPoliza.Rows(i).Cells("colHaber").Value = a(2)
        Next
        ' "Guardar + Ingresos" saves the Diario and rebuilds the grid as an Ingreso, with the
        ' 1,160.00 now on the credit side of row 0.
        Formas.frmPol_Alta.cmdGuardar2.PerformClick()
        Assert.Equal("Ingreso", Formas.frmPol_Alta.txTipoPoliza.Text)
        Assert.Equal("1,160.00", Formas.frmPol_Alta.grdPoliza.Rows(0).Cells("colHaber").Value)
        Formas.frmPol_Alta.cmdGuardar.PerformClick()
        Assert.Equal(1, CInt(Valor("SELECT Count(*) FROM Poliza WHERE (TipoPoliza = 'ING')")))
        Responder(DialogResult.Yes, Function()
                                        Formas.frmPol_Alta.Close()
                                        Return True
                                    End Function)
        ' The saved Diario turned into an Ingreso from the consultation
        Formas.frmPol_Cons.Show()
        Formas.frmPol_Cons.subSelecciona(CLng(Valor("SELECT IdPoliza FROM Poliza WHERE (TipoPoliza = 'DIA')")))
        Responder(DialogResult.OK, Function()
                                       Formas.frmPol_Cons.cmdCreaIE_1Mov.PerformClick()
                                       Return True
                                   End Function)
        Assert.Equal("Ingreso", Formas.frmPol_Cons.txTipoPoliza.Text)
        Formas.frmPol_Cons.cmdGuardar.PerformClick()
        ' Two Ingresos, one from the capture and one from the consultation, each credit 1,160 to
        ' the CL.A account: 2 × 1160 = 2320.
        Assert.Equal(2320.0, CDbl(Valor("SELECT Sum(Haber) FROM Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza WHERE (Poliza.TipoPoliza = 'ING' AND IdCta = " & lCL & ")")), 2)
        Formas.frmPol_Cons.Close()
    End Sub

    <Fact>
    Public Sub XMLDePolizas_DevolucionConNumeroDeTramite()
        Dim sArch As String = XMLDePolizas("XML010101AAA", "DE", "txNumTramite", "0123456789")
        ' The February income póliza is the first ING of month 2, hence ING-02-001.
        Assert.Contains("NumUnIdenPol=""ING-02-001""", File.ReadAllText(sArch))
        File.Delete(sArch)
    End Sub

    <Fact>
    Public Sub NumeroDeOrdenConU_SeExportaSinAviso()
        Dim sArch As String = XMLDePolizas("XMU010101AAA", "AF", "txNumOrden", "AUD0112345/26")
        Assert.True(File.Exists(sArch))
        ' The order number must reach the file unchanged.
        Assert.Contains("NumOrden=""AUD0112345/26""", File.ReadAllText(sArch))
        File.Delete(sArch)
    End Sub

    ''' <summary>A transfer in pesos: its currency and rate stay out of the file, so they stay out of what the seal signs (versions 1.3 and 1.1).</summary>
    <Fact>
    Public Sub TransferenciaEnPesos_ElSelloCubreLoQueTieneElArchivo()
        Entorno.Preparar()
        ' The date f gives the month and year (01|2025) that open the signed string.
        Dim sXML = Path.Combine(Path.GetTempPath, "zr_" & Guid.NewGuid.ToString("N") & ".xml"), f As New Date(2025, 1, 1)
        ' The TR line carries MXN and a rate of 1, yet neither may reach the file or the signed
        ' string.
        Dim aPol() As String = {"PO||D-01-1||2025-01-15||Compra", "MP||10201000||Bancos||Pago||0.00||100.00",
                                "TR||10201000||002||-||20101000||012||-||2025-01-15||Proveedor||XAXX010101000||100.00||MXN||1", "FIN"}
        ' The transfer part of the signed string ends with "100.00||", with no currency or rate.
        Dim sTR = "|10201000|002|20101000|012|2025-01-15|Proveedor|XAXX010101000|100.00||"
        ' The certificate's public key checks the Sello attribute.
        Dim rsa = CType(New Security.Cryptography.X509Certificates.X509Certificate2(File.ReadAllBytes(CertificadosTests.Dato("csd.cer"))).PublicKey.Key, Security.Cryptography.RSACryptoServiceProvider)
        For Each v In {"1.3", "1.1"}
            Assert.False(CertificadosTests.Responder(Function() If(v = "1.3", pfrXML_Polizas("AAA010101AAA", sXML, f, "AF", "ABC1234567/12", "", aPol, CertificadosTests.Dato("csd.cer"), CertificadosTests.Dato("csd.key"), CertificadosTests.Clave, ""),
                                                                   pfrXML_Polizas_110("AAA010101AAA", sXML, f, "AF", "ABC1234567/12", "", aPol, CertificadosTests.Dato("csd.cer"), CertificadosTests.Dato("csd.key"), CertificadosTests.Clave, ""))))
            Dim x = Xml.Linq.XDocument.Load(sXML).Root
            Assert.DoesNotContain("Moneda", x.ToString)
            ' The two versions differ only in the account name: 1.3 adds "Bancos|" after the
            ' account number and 1.1 leaves it out.
            Dim sCadena = "||" & v & "|AAA010101AAA|01|2025|AF|ABC1234567/12|D-01-1|2025-01-15|Compra|10201000|" & If(v = "1.3", "Bancos|", "") & "Pago|0.00|100.00" & sTR
            ' VerifyData hashes exactly this string with SHA1 and checks it against the base64
            ' seal, so the test passes only if the seal covers just what the file holds.
            Assert.True(rsa.VerifyData(Text.Encoding.UTF8.GetBytes(sCadena), "SHA1", Convert.FromBase64String(x.Attribute("Sello").Value)), v)
            ' Deleted so the next version writes a fresh file.
            File.Delete(sXML)
        Next
    End Sub

    ''' <summary>The pólizas XML as the user runs it: a company with one February income póliza, the request type and its number (control sCampo) filled in, then Generar XML. Returns the file name given to the save dialog.</summary>
    Private Shared Function XMLDePolizas(sRFC As String, sTipoSol As String, sCampo As String, sDato As String) As String
        Dim c = Empresa(sRFC)
        Pol("ING", 2, c("Act"), c("Ing"), 1000)
        Dim sArch As String = Path.Combine(Path.GetTempPath(), "zr_pl_" & Guid.NewGuid.ToString("N") & ".xml")
        Formas.frmPol_XML.Show()
        Formas.frmPol_XML.dtPeriodo.Value = New Date(AP_Ejercicio, 2, 1)
        Formas.frmPol_XML.cbTipoSol.SelectedValue = sTipoSol
        ' Controls.Find searches child controls too; the first match gets the number.
        Formas.frmPol_XML.Controls.Find(sCampo, True)(0).Text = sDato
        ' The save dialog gets the file name; a format warning or the offer to open the file is answered No
        Responder(DialogResult.No, Function()
                                       Formas.frmPol_XML.cmdXML.PerformClick()
                                       Return True
                                   End Function,
                  Sub()
                      For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                          ' The save dialog is recognised as a modal form whose file-name box is a
                          ' DropDown-style ComboBox. Forms without one, such as message boxes, are
                          ' left to Responder's No.
                          Dim cbA = f.Controls.OfType(Of ComboBox).FirstOrDefault(Function(x) x.DropDownStyle = ComboBoxStyle.DropDown)
                          If cbA Is Nothing Then Continue For
                          cbA.Text = sArch
                          f.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" Or b.Text = "Guardar").PerformClick()
                      Next
                  End Sub)
        Return sArch
    End Function

#Region "Cuentas tecleadas, columnas de cuentas y tipo vacío bajo Mono"
    ''' <summary>Types sTexto in a grid cell and leaves it as the keyboard does: edit, text, commit; then lets the grid and its timers finish.</summary>
    Private Shared Function Teclear(g As DataGridView, iFila As Integer, sCol As String, sTexto As String) As Boolean
        ' Teclear: BeginEdit(True) selects the cell's text and EditingControl.Text replaces it.
        ' EndEdit returns False when the grid's validation rejects the value, and CancelEdit then
        ' puts back the old one.
        g.CurrentCell = g.Rows(iFila).Cells(sCol)
        g.BeginEdit(True)
        g.EditingControl.Text = sTexto
        Dim bTomado As Boolean = g.EndEdit()
        If Not bTomado Then g.CancelEdit()
        Dim t0 As Date = Now
        ' Pumps messages for 200 ms so that work the grid posts or times after the edit has run
        ' before the test reads the cells.
        While (Now - t0).TotalMilliseconds < 200
            Application.DoEvents()
        End While
        Return bTomado
    End Function

    Private Shared Function Cuenta(lIdCta As Long, Optional sCampo As String = "NumCta") As String
        ' sCampo is joined into the SQL, so it must be a column of Catalogo_Cuentas.
        Return Valor("SELECT " & sCampo & " FROM Catalogo_Cuentas WHERE (IdCta = " & lIdCta & ")")
    End Function

    ''' <summary>
    ''' CuentasDe lists a póliza's movement account ids in IdMovPoliza order, for example "12,40",
    ''' so an assert checks both which accounts were saved and the order of the lines.
    ''' </summary>
    Private Shared Function CuentasDe(lIdPoliza As Long) As String
        Dim ds As New DataSet
        Dim ad As Object = Activator.CreateInstance(cnnEMA.GetType().Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"), "SELECT IdCta FROM Poliza_Movimiento WHERE (IdPoliza = " & lIdPoliza & ") ORDER BY IdMovPoliza", cnnEMA)
        ad.Fill(ds, "T")
        Return String.Join(",", ds.Tables("T").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))
    End Function

    <Fact>
    Public Sub SinTipoPredefinido_AbreYCierraSinPedirlo_GuardarLoPide()
        Empresa("TIP010101AAA")
        ' Clearing EM_CP_Pol leaves the company with no predefined póliza type.
        pfrEM_Config_Guardar("EM_CP_Pol", "")
        ' Opened from the menu, as an MDI child
        Dim sMsg As String = ReportesTests.Responder(Sub() Formas.frmAP_Menu.tsmi_Pol_Alta.PerformClick())
        ' Opened from the menu, no type is selected and no message asks for one.
        Assert.Equal(-1, Formas.frmPol_Alta.cbTipoPoliza.SelectedIndex)
        Assert.DoesNotContain("tipo de Póliza", sMsg)
        Assert.Contains("tipo de Póliza", ReportesTests.Responder(Sub() Formas.frmPol_Alta.cmdGuardar.PerformClick()))
        sMsg = ReportesTests.Responder(Sub() Formas.frmPol_Alta.Close())
        Assert.DoesNotContain("tipo de Póliza", sMsg)
        ' The form is really gone, not just hidden.
        Assert.False(Application.OpenForms.OfType(Of frmPol_Alta).Any())
    End Sub

    <Fact>
    Public Sub CuentaTecleadaSeTomaAlDejarLaCelda_TextoQueNoEsCuentaNo()
        Dim c = Empresa("TEC010101AAA")
        Formas.frmPol_Alta.Show()
        Formas.frmPol_Alta.cbTipoPoliza.SelectedValue = "DIA"
        Dim g As DataGridView = Formas.frmPol_Alta.grdPoliza
        ' Text that is no account number is refused, and the cell is left as it was.
        Assert.False(Teclear(g, 0, "colNumCuenta", "999-99-999"))
        Assert.True(Teclear(g, 0, "colNumCuenta", Cuenta(c("Act"))))
        ' An account typed by name in colNomCuenta fills colNumCuenta with its number.
        Assert.True(Teclear(g, 1, "colNomCuenta", Cuenta(c("Ing"), "NomCta")))
        Assert.Equal(Cuenta(c("Ing")), g.Rows(1).Cells("colNumCuenta").Value)
        g.Rows(0).Cells("colDebe").Value = "700.00"
        g.Rows(1).Cells("colHaber").Value = "700.00"
        Formas.frmPol_Alta.cmdGuardar.PerformClick()
        Assert.Equal(c("Act") & "," & c("Ing"), CuentasDe(CLng(Valor("SELECT IdPoliza FROM Poliza WHERE (TipoPoliza = 'DIA')"))))
        ReportesTests.Responder(Sub() Formas.frmPol_Alta.Close())
    End Sub

    <Fact>
    Public Sub ColumnasDelIdMuestranLaCuentaYTomanLaTecleada()
        Dim c = Empresa("IDC010101AAA")
        ' Typed by number and by name on new lines, saved as the accounts' ids
        Formas.frmPol_SdoIni.Show()
        Dim g As DataGridView = Formas.frmPol_SdoIni.grdPoliza
        Assert.True(Teclear(g, 0, "colNumCuenta", Cuenta(c("Act"))))
        Assert.True(Teclear(g, 1, "colNomCuenta", Cuenta(c("Cap"), "NomCta")))
        ' An account's name typed in the number column is refused.
        Assert.False(Teclear(g, 2, "colNumCuenta", "Caja chica"))
        g.Rows(0).Cells("colDebe").Value = "900.00"
        g.Rows(1).Cells("colHaber").Value = "900.00"
        Formas.frmPol_SdoIni.cmdGuardar.PerformClick()
        Dim lIni As Long = Valor("SELECT IdPoliza FROM Poliza WHERE (TipoPoliza = 'INI' AND FechaRegistro > #1/1/1900#)")
        Assert.Equal(c("Act") & "," & c("Cap"), CuentasDe(lIni))
        ' Reloaded, the columns show number and name; an account typed over a saved line replaces it
        Assert.Equal(Cuenta(c("Cap")), g.Rows(1).Cells("colNumCuenta").FormattedValue)
        Assert.Equal(Cuenta(c("Cap"), "NomCta"), g.Rows(1).Cells("colNomCuenta").FormattedValue)
        Formas.frmPol_SdoIni.cmdModificar.PerformClick()
        ' After Modificar, the Pas number typed over the saved Cap line replaces it: the ids
        ' become Act,Pas.
        Assert.True(Teclear(g, 1, "colNumCuenta", Cuenta(c("Pas"))))
        Formas.frmPol_SdoIni.cmdGuardar.PerformClick()
        Assert.Equal(c("Act") & "," & c("Pas"), CuentasDe(lIni))
        Formas.frmPol_SdoIni.Close()
        ' The same in the consultation
        Dim p = Pol("DIA", 3, c("Act"), c("Ing"), 400)
        Formas.frmPol_Cons.Show()
        Formas.frmPol_Cons.subSelecciona(p.IdPoliza)
        g = Formas.frmPol_Cons.grdPoliza
        Assert.Equal(Cuenta(c("Ing")), g.Rows(1).Cells("colNumCuenta").FormattedValue)
        Assert.Equal(Cuenta(c("Ing"), "NomCta"), g.Rows(1).Cells("colNomCuenta").FormattedValue)
        Formas.frmPol_Cons.cmdModificar.PerformClick()
        ' The same in the consultation, typed by name: Ing is replaced by Gas.
        Assert.True(Teclear(g, 1, "colNomCuenta", Cuenta(c("Gas"), "NomCta")))
        Formas.frmPol_Cons.cmdGuardar.PerformClick()
        Assert.Equal(c("Act") & "," & c("Gas"), CuentasDe(p.IdPoliza))
        Formas.frmPol_Cons.Close()
    End Sub
#End Region

    ' Under Mono a modal dialog that only hides itself leaves its owner disabled, a form
    ' under another's modal display is not closed, and the grid stays "adding" a row typed earlier.

    <Fact>
    Public Sub ElaborarPolizaDesdeCFDIs_ElDialogoTerminaYDevuelveLaVentanaPrincipal()
        Empresa("CFD010101AAA")
        Dim f As Date = New Date(AP_Ejercicio, Today.Month, 1)
        ' The random UUID is also the file name, so each run loads a CFDI it has not stored
        ' before.
        Dim sUUID As String = Guid.NewGuid.ToString.ToUpper
        Dim sArch As String = Path.Combine(Path.GetTempPath(), sUUID & ".xml")
        ' FormattableString.Invariant keeps the dates in the XML free of the machine's culture.
        File.WriteAllText(sArch, FormattableString.Invariant($"<?xml version=""1.0"" encoding=""UTF-8""?>
<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""4.0"" Fecha=""{f:yyyy-MM-ddTHH:mm:ss}"" FormaPago=""03"" SubTotal=""500.00"" Moneda=""MXN"" Total=""580.00"" TipoDeComprobante=""I"" Exportacion=""01"" MetodoPago=""PUE"" LugarExpedicion=""01000"">
  <cfdi:Emisor Rfc=""PRO010101AAA"" Nombre=""PROVEEDOR"" RegimenFiscal=""601""/>
  <cfdi:Receptor Rfc=""CFD010101AAA"" Nombre=""EMPRESA"" DomicilioFiscalReceptor=""01000"" RegimenFiscalReceptor=""601"" UsoCFDI=""G03""/>
  <cfdi:Conceptos><cfdi:Concepto ClaveProdServ=""01010101"" Cantidad=""1"" ClaveUnidad=""ACT"" Descripcion=""Servicio"" ValorUnitario=""500.00"" Importe=""500.00"" ObjetoImp=""02""/></cfdi:Conceptos>
  <cfdi:Impuestos TotalImpuestosTrasladados=""80.00""><cfdi:Traslados><cfdi:Traslado Base=""500.00"" Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""80.00""/></cfdi:Traslados></cfdi:Impuestos>
  <cfdi:Complemento><tfd:TimbreFiscalDigital Version=""1.1"" UUID=""{sUUID}"" FechaTimbrado=""{f:yyyy-MM-ddTHH:mm:ss}"" RfcProvCertif=""SPR190613I52"" SelloCFD=""x"" NoCertificadoSAT=""30001000000500003456"" SelloSAT=""x""/></cfdi:Complemento>
</cfdi:Comprobante>"))
        Dim aCFDI(14, 0) As String
        pfrCFDI_DatosXML2(sArch, aCFDI, 0)
        ' The CFDI is stored first, so the dialog has it to list.
        pfrCFDI_GuardarXML(aCFDI, 0, "", True, New String() {})
        File.Delete(sArch)
        ' "Elaborar Póliza y Cargar Datos CFDIs" is clicked once the dialog has loaded its CFDIs (the grid is hidden while they load)
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                ' Clicks only once the dialog is shown and its grid is visible,
                                ' since the grid stays hidden while the CFDIs load.
                                For Each d In Application.OpenForms.OfType(Of frmCFDI_CargarDatos_Poliza)().Where(Function(x) x.Visible AndAlso x.grdCFDIs.Visible).ToList()
                                    d.cmdXML.PerformClick()
                                Next
                            End Sub
        Formas.frmPol_Alta.Show()
        Dim aCFDIs(13, 0) As String, iCFDI As Integer = -1, lBanco As Long = 0
        tm.Start()
        Try
            ' Returns when the dialog ends; the timer is stopped in Finally whatever happens.
            pfrCFDI_CargarDatos_Poliza("DIA", iCFDI, aCFDIs, Formas.frmPol_Alta.grdPoliza, False, "frmPol_Alta", f.Month, lBanco)
        Finally
            tm.Stop() : tm.Dispose()
        End Try
        ' The main window must be enabled again once the dialog has ended.
        Assert.True(Formas.frmAP_Menu.Enabled)
        ' The póliza grid gets a line whose concept holds the CFDI's UUID.
        Assert.True(Formas.frmPol_Alta.grdPoliza.Rows.Cast(Of DataGridViewRow).Any(Function(r) Not r.IsNewRow AndAlso ("" & r.Cells("colConcepto").Value).Contains(sUUID)))
        Responder(DialogResult.Yes, Function()
                                        Formas.frmPol_Alta.Close()
                                        Return True
                                    End Function)
    End Sub

    <Fact>
    Public Sub CrearIngreso_TrasEscribirEnLaFilaNuevaConservaLaLineaDelBanco()
        Dim c = Empresa("DIB010101AAA")
        Dim ds As New DataSet
        Assert.False(pfrCC_DataSet2(ds, "CtaEspecial = 'CL.A'"))
        Pol("DIA", 3, CLng(ds.Tables("Catalogo_Cuentas").Rows(0)("IdCta")), c("Ing"), 3000)
        Formas.frmPol_Cons.Show()
        Formas.frmPol_Cons.subSelecciona(CLng(Valor("SELECT IdPoliza FROM Poliza WHERE (TipoPoliza = 'DIA')")))
        ' A note typed into the new row and saved with the cell still there, as a user does
        Formas.frmPol_Cons.cmdModificar.PerformClick()
        Dim g As DataGridView = Formas.frmPol_Cons.grdPoliza
        ' "nota" is typed into the new row, and Guardar is clicked with the editor still open, as
        ' a user does.
        g.CurrentCell = g.Rows(g.NewRowIndex).Cells("colConcepto")
        g.BeginEdit(True)
        g.EditingControl.Text = "nota"
        Formas.frmPol_Cons.cmdGuardar.PerformClick()
        Responder(DialogResult.OK, Function()
                                       Formas.frmPol_Cons.cmdCreaIE_1Mov.PerformClick()
                                       Formas.frmPol_Cons.cmdGuardar.PerformClick()
                                       Return True
                                   End Function)
        ' The Ingreso made afterwards must keep the bank line: 3000 debited, the amount of the
        ' Diario.
        Assert.Equal(3000.0, CDbl(Valor("SELECT Sum(Debe) FROM Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza WHERE (Poliza.TipoPoliza = 'ING')")), 2)
        Formas.frmPol_Cons.Close()
    End Sub

    <Fact>
    Public Sub PasarSaldosDesdeLaPolizaDeCierreRecienGuardada()
        Dim c = Empresa("CIS010101AAA")
        Assert.False(pfrEM_CambiaEjercicio(Today.Year - 1, True))
        Pol("ING", 6, c("Act"), c("Ing"), 5000)
        ' The closing póliza is saved, then its balances passed from the same closing screen (from
        ' the message loop, so that the timer goes on answering the questions)
        GuardarCierre(c, Sub() Formas.frmPol_Cierre.BeginInvoke(New Action(Sub() Formas.frmPol_Cierre.cmdPol_Exporta.PerformClick())))
        Assert.Equal(Today.Year, AP_Ejercicio)
        ' The 5000 of income left in Act becomes the 5000 opening debit of the current year.
        Assert.Equal(5000.0, CDbl(Valor("SELECT Sum(Debe) FROM Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza WHERE (Poliza.TipoPoliza = 'INI')")), 2)
        If Formas.frmPol_SdoIni.Visible Then Formas.frmPol_SdoIni.Close()
    End Sub

    ''' <summary>The VAT determination on a company made from the predefined chart: the withheld VAT comes from the chart's own 216.10 account.</summary>
    <Fact>
    Public Sub DeterminacionIVA_ConElCatalogoPredefinido_TomaElIVARetenido()
        Dim c = Empresa("IVR010101AAA")
        ' Sets the accounts of CodAgrup 118.01 and 208.01 as the company's IdCta_CP_IVA_AP and
        ' IdCta_CP_IVA_TP before the determination is run.
        pfrEM_Campo_Guardar("IdCta_CP_IVA_AP", Valor("SELECT IdCta FROM Catalogo_Cuentas WHERE (CodAgrup = '118.01')"))
        pfrEM_Campo_Guardar("IdCta_CP_IVA_TP", Valor("SELECT IdCta FROM Catalogo_Cuentas WHERE (CodAgrup = '208.01')"))
        ' The póliza falls in the open period and credits 160 to the chart's 216.10 account.
        Pol("DIA", AP_Ejercicio_Periodo, c("Gas"), CLng(Valor("SELECT IdCta FROM Catalogo_Cuentas WHERE (CodAgrup = '216.10')")), 160)
        Dim f As frmIVA_Determina = ReportesTests.Menu("tsmi_IVA_Determina", "frmIVA_Determina")
        Assert.True(f IsNot Nothing AndAlso f.Visible, ReportesTests.sUltimos)
        Assert.Equal("IVA Retenido", f.grdDetermina.Rows(2).Cells("colDet_Concepto").Value)
        ' The withheld VAT is shown on row 2 as -160.
        Assert.Equal(-160.0, CDbl(f.grdDetermina.Rows(2).Cells("colDet_Importe").Value))
        ReportesTests.Responder(Sub() f.Close())
    End Sub

End Class

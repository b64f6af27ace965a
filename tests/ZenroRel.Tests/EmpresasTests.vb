''' <summary>
''' The company jobs through the program's own functions, and the rules
''' they rest on: a duplicate company is refused, a year file is created once, a backup brings back
''' what it saved. Message boxes are answered by Responder.
''' </summary>
Public Class EmpresasTests

    ''' <summary>Runs accion, answering every modal dialog it opens with r; a file dialog gets sArchivo.</summary>
    Private Shared Function Responder(Of T)(r As DialogResult, accion As Func(Of T), Optional sArchivo As String = Nothing) As T
        ' Unlike the Responder in CertificadosTests, this one takes the answer to give and can
        ' also fill a file-name box.
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    If Not f.Modal Then Continue For
                                    ' A depth-first walk that collects every control of the
                                    ' dialog, nested ones included, because the file box and the
                                    ' Open button may sit inside containers.
                                    Dim todos As New List(Of Control), pila As New Stack(Of Control)(f.Controls.Cast(Of Control))
                                    While pila.Count > 0
                                        todos.Add(pila.Pop())
                                        For Each h As Control In todos.Last.Controls : pila.Push(h) : Next
                                    End While
                                    ' The first editable (DropDown-style) combo is taken as the
                                    ' file-name box. A dialog without one gets r instead.
                                    Dim cbArchivo = todos.OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                    If sArchivo IsNot Nothing AndAlso cbArchivo IsNot Nothing Then
                                        cbArchivo.Text = sArchivo
                                        ' Clicks the button captioned Open or Abrir. First throws
                                        ' if there is no such button, which ends the tick with an
                                        ' error.
                                        todos.OfType(Of Button).First(Function(b) b.Text = "Open" Or b.Text = "Abrir").PerformClick()
                                    Else
                                        f.DialogResult = r
                                    End If
                                Next
                            End Sub
        tm.Start()
        Try
            Return accion()
        Finally
            ' Stop and then Dispose, so no tick runs after accion has returned or thrown.
            tm.Stop()
            tm.Dispose()
        End Try
    End Function

    ''' <summary>The program's default form instances (My.Forms).</summary>
    Private Shared ReadOnly Property Formas As ZenroRel.My.MyProject.MyForms
        Get
            Return ZenroRel.My.MyProject.Forms
        End Get
    End Property

    Private Shared Function Registro() As DataTable
        ' The Empresas table of the company registry, read fresh on each call, so every assertion
        ' sees the registry as it is now.
        Return pfrEMS_DataSet(False, 0, 0, 0).Tables("Empresas")
    End Function

    Private Shared Function Fila(sRFC As String) As DataRow
        ' The first registry row with that RFC, or Nothing when no row has it.
        Return Registro().Select("RFC = '" & sRFC & "'").FirstOrDefault()
    End Function

    <Fact>
    Public Sub CrearEmpresaLaRegistraYAbreElEjercicio()
        Dim sArchivo As String = Entorno.AbrirEmpresaNueva("CRE010101AAA")
        ' Opening creates the registry file, the company file in a folder named after the RFC, and
        ' the year file, and sets the year to the current one.
        Assert.NotEqual("", AP_DBg_EMA)
        Assert.True(File.Exists(AP_DB_Ubicacion & "CEems.md_"))
        Assert.True(File.Exists(AP_DB_Ubicacion & "Empresas\CRE010101AAA\CEseCRE010101AAA.md_"))
        Assert.True(File.Exists(AP_DBu_EMA))
        Assert.Equal(CLng(Date.Today.Year), AP_Ejercicio)
        Dim r As DataRow = Fila("CRE010101AAA")
        ' The registry row records the open company's GUID and marks it in use.
        Assert.Equal(AP_DBg_EMA, r("GUID_EMS"))
        Assert.True(CBool(r("EnUso")))
    End Sub

    <Fact>
    Public Sub EmpresaDuplicadaSeRechaza()
        Entorno.AbrirEmpresaNueva("DUP010101AAA")
        pfrEMA_Cerrar_Total()
        Dim n As Integer = Registro().Rows.Count
        ' A second company with an RFC already registered is refused (True). The row count stays
        ' the same and no company is left open.
        Assert.True(Responder(DialogResult.OK, Function() pfrSEM_Crea("Otra", "DUP010101AAA", "DUP010101AAA", Date.Today.Year, "", "", 0, 0, 0)))
        Assert.Equal(n, Registro().Rows.Count)
        Assert.Equal("", AP_DBg_EMA)
    End Sub

    <Fact>
    Public Sub SeleccionCierreYApertura()
        Entorno.AbrirEmpresaNueva("SEL010101AAA")
        Dim sGUID As String = AP_DBg_EMA
        Dim sArchivo As String = AP_DBus_EMA
        ' Closing frees the registry row
        Assert.False(pfrEMA_Cerrar(True, "-"))
        Assert.Equal("", AP_DBg_EMA)
        Assert.False(CBool(Fila("SEL010101AAA")("EnUso")))
        ' The selection lists it
        Formas.frmEMS_Seleccion.Show()
        Assert.True(Formas.frmEMS_Seleccion.grdEMS.Rows.Count > 0)
        Formas.frmEMS_Seleccion.Close()
        ' Open it again, same GUID, same year
        Assert.False(pfrSEM_Abrir(sArchivo, "", "", Date.Today.Year, "SEL010101AAA", False, False, False, "", "", "", False, 0, 0, 0))
        Assert.Equal(sGUID, AP_DBg_EMA)
        Assert.True(CBool(Fila("SEL010101AAA")("EnUso")))
    End Sub

    <Fact>
    Public Sub LaSeleccionActuaSobreLaFilaElegida()
        Entorno.AbrirEmpresaNueva("SEA010101AAA")
        ' A second company is created while the first is open. Closing everything then leaves both
        ' listed in the selection.
        Assert.False(pfrSEM_Crea("Empresa SEB010101AAA", "SEB010101AAA", "SEB010101AAA", Today.Year, "", "", IdUsuarioAct, 0, 0))
        pfrEMA_Cerrar_Total()
        Dim frm As frmEMS_Seleccion = Formas.frmEMS_Seleccion
        frm.Show()
        ' The first opening formats the columns
        Assert.False(frm.grdEMS.Columns("IdEmp").Visible)
        Assert.Equal("Empresa", frm.grdEMS.Columns("NomEmpresa").HeaderText)
        ' The start of a name typed in the combo selects that company, with no error, and the combo can be left
        For Each sTexto As String In {"empresa sea", "empresa seb"}
            ' The index is cleared before typing, so the text is not tied to an earlier item.
            ' ValidateChildren must complete the typed start to a full name, ignoring case,
            ' without refusing focus. The index is reset afterwards for the next round.
            frm.cbEMS.SelectedIndex = -1
            frm.cbEMS.Text = sTexto
            ' Responder answers any message box that validation raises, so the loop cannot hang.
            Dim boValida As Boolean = Responder(DialogResult.OK, Function() frm.ValidateChildren())
            Dim sElegida As String = frm.cbEMS.Text
            frm.cbEMS.SelectedIndex = 0
            Assert.True(boValida, sTexto)
            Assert.StartsWith(sTexto, sElegida, StringComparison.OrdinalIgnoreCase)
        Next
        ' A row picked in the grid stays the current row and the combo follows it; Siguiente moves it
        frm.grdEMS.CurrentCell = frm.grdEMS.Rows(1).Cells("NomEmpresa")
        Assert.Equal(1, frm.grdEMS.CurrentRow.Index)
        Assert.Equal(CStr(frm.grdEMS.Rows(1).Cells("NomEmpresa").Value), frm.cbEMS.Text)
        ' Primero and then Siguiente must land back on row 1.
        frm.cmdMov_Primero.PerformClick()
        frm.cmdMov_Siguiente.PerformClick()
        Assert.Equal(1, frm.grdEMS.CurrentRow.Index)
        ' Abrir opens that row and the dialog closes
        frm.cmdEMS_Abrir.PerformClick()
        ' Keeps the menu's SAT download timer from ticking after the company is opened.
        Formas.frmAP_Menu.timerDescargasSAT.Enabled = False
        Assert.True(frm.IsDisposed)
        ' Row 1 is expected to hold the second company, so it is SEB that is open.
        Assert.Equal("SEB010101AAA", pfrEM_Campo("RFC"))
    End Sub

    <Fact>
    Public Sub CargaCatalogosPredefinidos()
        Entorno.Preparar()
        Dim da As Object = Nothing, ds As DataSet = Nothing
        ' The F01 template has more than 20 accounts. F04 has at least one postable (afectable)
        ' account marked BAN.A.
        Assert.False(pfrEMS_CC_DataSet(da, ds, "CC_F01"))
        Assert.True(ds.Tables("CC_F01").Rows.Count > 20)
        Assert.False(pfrEMS_CC_DataSet(da, ds, "CC_F04"))
        Assert.True(ds.Tables("CC_F04").Select("CtaEspecial = 'BAN.A' AND Afectable = True").Length > 0)
        ' The job itself: load the SAT chart into the new company's empty catalog
        Entorno.AbrirEmpresaNueva("CAT010101AAA")
        ' Every account of both templates carries a code of the company's SAT list
        Dim dsSAT As DataSet = Nothing
        Assert.False(pfrCSAT_DataSet(dsSAT))
        For Each sTabla As String In {"CC_F01", "CC_F04"}
            pfrEMS_CC_DataSet(da, ds, sTabla)
            For Each r As DataRow In ds.Tables(sTabla).Rows
                ' Every account in both templates must have its CodAgrup in the SAT list. A
                ' failure names the table, the account and the code.
                Assert.True(dsSAT.Tables("Cuentas_SAT").Select("CodAgrup = '" & CStr(r("CodAgrup")) & "'").Length > 0, sTabla & " " & CStr(r("NumCta")) & " " & CStr(r("CodAgrup")))
            Next
        Next
        Formas.frmEM_Consulta.Show()
        ' The second tab is selected, and DoEvents lets it finish showing before its button is
        ' clicked.
        Formas.frmEM_Consulta.tc1.SelectedTab = Formas.frmEM_Consulta.tp2
        Application.DoEvents()
        ' Yes answers the confirmation. The number of accounts loaded must then equal the rows of
        ' CC_F04, and the catalog is marked as configured.
        Responder(DialogResult.Yes, Function()
                                         Formas.frmEM_Consulta.cmdCargarCatalogo2.PerformClick()
                                         Return True
                                     End Function)
        Assert.Equal(ds.Tables("CC_F04").Rows.Count, CInt(pfrCC_Cuentas()))
        Assert.True(AP_CC_Config)
        pfrEMA_Cerrar(False, "-")
    End Sub

    <Fact>
    Public Sub CambiarYEliminarEjercicio_ElArchivoSeCreaUnaVez()
        Entorno.AbrirEmpresaNueva("EJE010101AAA")
        Dim lAnio As Long = Date.Today.Year
        ' The previous year's file path: a path ending in Y.md_ becomes one ending in (Y-1).md_.
        Dim sAnterior As String = AP_DBu_EMA.Replace(lAnio & ".md_", (lAnio - 1) & ".md_")
        ' Accounts with no parent, one associated with the other, are copied into the new year with the association
        PDFTests.Jet("OleDbCommand", "INSERT INTO Catalogo_Cuentas (NumCta, NomCta, Afectable) VALUES ('901-001', 'Caja', -1)").ExecuteNonQuery()
        PDFTests.Jet("OleDbCommand", "INSERT INTO Catalogo_Cuentas (NumCta, NomCta, Afectable, IdCtaAsoc) SELECT '902-001', 'Asociada', -1, IdCta FROM Catalogo_Cuentas WHERE NumCta = '901-001'").ExecuteNonQuery()
        ' Moving to the previous year with True creates that year's file. Responder answers its
        ' prompts.
        Assert.False(Responder(DialogResult.OK, Function() pfrEM_CambiaEjercicio(lAnio - 1, True)))
        Assert.Equal(lAnio - 1, AP_Ejercicio)
        Dim dsCtas As New DataSet
        PDFTests.Jet("OleDbDataAdapter", "SELECT a.IdCta, b.IdCtaAsoc FROM Catalogo_Cuentas a, Catalogo_Cuentas b WHERE a.NumCta = '901-001' AND b.NumCta = '902-001'").Fill(dsCtas, "T")
        ' Read in the new year file, the associated account must point at the IdCta the copied
        ' 901-001 has there.
        Assert.Equal(dsCtas.Tables("T").Rows(0)(0), dsCtas.Tables("T").Rows(0)(1))
        Assert.True(File.Exists(sAnterior))
        Assert.Equal(2, pfrSEM_Ejercicios())
        ' A marker saved in the earlier year. If that year's file were made again on the way back,
        ' Marca would be lost, and the check below would fail.
        Assert.False(pfrEM_Config_Guardar("Marca", "1"))
        ' Back and forth: the earlier year's file is kept, not made again
        Assert.False(pfrEM_CambiaEjercicio(lAnio, True))
        Assert.False(pfrEM_CambiaEjercicio(lAnio - 1, True))
        Assert.Equal(2, pfrSEM_Ejercicios())
        Assert.Equal("1", pfrEM_Config("Marca"))
        ' Delete the current year (lAnio - 1)
        Dim sGUID As String = AP_DBg_EMA, sArchivo As String = AP_DBu_EMA
        Assert.False(pfrEMA_Cerrar(False, "-"))
        ' Deleting the year that was open removes its file and sets the registry's current period
        ' back to the current year.
        Assert.False(pfrEMS_Ejercicios_Eliminar(lAnio - 1, sGUID, sArchivo))
        Assert.False(File.Exists(sAnterior))
        Assert.Equal(lAnio, CLng(Fila("EJE010101AAA")("PeriodoAct")))
    End Sub

    <Fact>
    Public Sub DatosDeLaEmpresaYConfiguracionAdicional()
        Entorno.AbrirEmpresaNueva("DAT010101AAA")
        Assert.Equal("DAT010101AAA", pfrEM_Campo("RFC"))
        Formas.frmEM_Consulta.Show()
        Assert.True(Formas.frmEM_Consulta.Visible)
        Formas.frmEM_Consulta.Close()
        ' System setting for opening PDFs
        Assert.False(pfrEMS_Config_Guardar("pdfAbrir", "html"))
        ' The system setting pdfAbrir = html must show as the checked HTML box in the additional
        ' settings form.
        Assert.Equal("html", pfrEMS_Config("pdfAbrir"))
        Formas.frmUT_ConfigAdd.Show()
        Assert.True(Formas.frmUT_ConfigAdd.chkAbrirPDF_HTML.Checked)
        Formas.frmUT_ConfigAdd.Close()
        ' Puts the setting back to exe so html does not stay set after the test.
        pfrEMS_Config_Guardar("pdfAbrir", "exe")
    End Sub

    <Fact>
    Public Sub CompactarConservaLosDatos()
        Dim sArchivo As String = Entorno.AbrirEmpresaNueva("COM010101AAA")
        Dim sEjercicio As String = AP_DBu_EMA
        ' Utilerías › Compactar y reparar closes, compacts, reopens and re-runs the updates
        Responder(DialogResult.Yes, Function()
                                        Formas.frmAP_Menu.tsmi_UT_Compactar.PerformClick()
                                        Return True
                                    End Function)
        Formas.frmAP_Menu.timerDescargasSAT.Enabled = False
        Assert.NotEqual("", AP_DBg_EMA)
        Assert.Equal("COM010101AAA", pfrEM_Campo("RFC"))
        ' The selection's Reparar compacts the year file of a closed company
        pfrEMA_Cerrar_Total()
        ' Compacts the closed company's year file by path. Reopening it must still give the same
        ' data.
        Assert.False(pfdDB_Compactar(sEjercicio, "-", "Compactar"))
        Assert.False(pfrSEM_Abrir(sArchivo, "", "", Date.Today.Year, "COM010101AAA", False, False, False, "", "", "", False, 0, 0, 0))
        Assert.Equal("COM010101AAA", pfrEM_Campo("RFC"))
    End Sub

    <Fact>
    Public Sub RespaldoRecuperacionEImportacionDevuelvenLoGuardado()
        Dim sArchivo As String = Entorno.AbrirEmpresaNueva("RES010101AAA")
        Assert.False(pfrEM_Config_Guardar("Marca", "R"))
        ' The company's folder, taken before closing, is the source of the backup.
        Dim sCarpeta As String = pfwPath_Dir(sArchivo)
        pfrEMA_Cerrar_Total()
        ' The files of the company into a backup folder
        Dim sResp As String = Path.Combine(Path.GetTempPath(), "zr_resp_" & Guid.NewGuid.ToString("N"))
        ' With True, pfaUbic stores the given path as the backup location.
        pfaUbic("Ubic_Resp", sResp, True)
        Assert.False(pfrSEM_SoloAbrir(sArchivo))
        Dim aArch() As String = {"CEseRES010101AAA.md_"}
        ' Lists the company's year files in aArch with the registry opened alone, which is closed
        ' again afterwards.
        Assert.False(pfrSEM_Archivos(aArch, True, Date.Today.Year, ""))
        Responder(DialogResult.OK, Function() pfrSEM_Cerrar())
        Dim sCarpetaResp As String = ""
        ' The backup is written into a folder the call creates and returns in sCarpetaResp.
        Assert.False(Responder(DialogResult.OK, Function() pfrEMA_Respalda_Empresa(sCarpeta, aArch, "RES010101AAA", sCarpetaResp)))
        Dim sRespaldo As String = Path.Combine(sCarpetaResp, "CEseRES010101AAA.md_")
        Assert.True(File.Exists(sRespaldo))
        ' After a change, restoring the backup brings the saved data back
        Assert.False(pfrSEM_Abrir(sArchivo, "", "", Date.Today.Year, "RES010101AAA", False, False, False, "", "", "", False, 0, 0, 0))
        pfrEM_Config_Guardar("Marca", "X")
        pfrEMA_Cerrar_Total()
        pfaUbic("Ubic_Resp", sCarpetaResp, True)
        ' With Ubic_Resp pointing at the backup, the restore is confirmed with Yes and the file is
        ' picked by name. It must bring back Marca = R after the change to X.
        Assert.False(Responder(DialogResult.Yes, Function() pfrSEM_Recuepra("", 0), "CEseRES010101AAA.md_"))
        Assert.Equal("R", pfrEM_Config("Marca"))
        pfrEMA_Cerrar_Total()
        ' A company imported from the backup holds what was saved
        Assert.False(pfrSEM_Crea("Importada", "RES2", "RES010101AAA", Date.Today.Year, sRespaldo, "RES010101AAA", 0, 0, 0))
        Assert.Equal("R", pfrEM_Config("Marca"))
        Assert.Equal(2, Registro().Select("RFC = 'RES010101AAA'").Length)
    End Sub

    <Fact>
    Public Sub EliminarDelRegistroYAdjuntar()
        Entorno.AbrirEmpresaNueva("ADJ010101AAA")
        Dim sArchivo As String = AP_DBus_EMA
        pfrEMA_Cerrar_Total()
        Dim r As DataRow = Fila("ADJ010101AAA")
        ' The row goes, the file is kept (answer No)
        Assert.False(Responder(DialogResult.No, Function() pfrEMA_Eliminar(r("ArchEmp"), r("NomEmpresa"), r("Carpeta"))))
        Assert.Null(Fila("ADJ010101AAA"))
        Assert.True(File.Exists(sArchivo))
        ' Attach the file in place
        Assert.False(pfrSEM_Abrir(sArchivo, r("NomEmpresa"), "ADJ010101AAA", Date.Today.Year, "ADJ010101AAA", True, False, False, "", "AE|", "", False, 0, 0, 0))
        Assert.Equal("AE|", Fila("ADJ010101AAA")("ManejoEsp"))
        Assert.NotEqual("", AP_DBg_EMA)
    End Sub
    <Fact>
    Public Sub CombosDeLaEmpresa()
        Entorno.AbrirEmpresaNueva("CMB010101AAA")
        ' A ComboBox that is on no form needs a BindingContext before SelectedValue can work on
        ' bound items.
        Using cb As New ComboBox With {.BindingContext = New BindingContext()}
            Assert.False(pfrEM_TipoPolizas(cb))
            ' The types must come back in exactly this order.
            Assert.Equal({"ING", "EGR", "DIA", "ORD", "EST"}, cb.Items.Cast(Of DataRowView)().Select(Function(r) CStr(r("TipoPoliza"))).ToArray())
            ' A long name is turned into its code, and a code is kept as it is.
            Assert.Equal("EGR", pfrEM_TipoPolizaStr2("Egreso"))
            Assert.Equal("DIA", pfrEM_TipoPolizaStr2("DIA"))
            pfrEM_RegimenesFiscales(cb, True)
            cb.SelectedValue = 601
            Assert.StartsWith("601", cb.Text)
            pfrEM_ISR_Determina(cb)
            ' The ISR determination list must hold ten items.
            Assert.Equal(10, cb.Items.Count)
            pfrEM_ISR_Niveles_Determina(cb)
            cb.SelectedValue = 3
            Assert.Equal(3, CInt(cb.SelectedValue))
        End Using
    End Sub

    ' Backups, restores and the year box

    <Fact>
    Public Sub CerrarConservaLasDosCopiasPreviasMasRecientes()
        Entorno.AbrirEmpresaNueva("PRU010101AAA")
        ' The system backup folder is built from AP_Ubicacion's source folder and created if it is
        ' missing.
        Dim sCarpeta As String = pfwPath_DirFuente(AP_Ubicacion) & "Respaldos\Sistema\"
        pfwPath_DirVerif(sCarpeta)
        Dim sNombre As String = pfwPath_Archivo(AP_DBu_EMA, False) & "_"
        ' Removes copies left by earlier runs under the same name prefix, so only the copies
        ' seeded here are counted.
        For Each sCopia As String In Directory.GetFiles(sCarpeta, sNombre & "*.md_") : File.Delete(sCopia) : Next
        ' Three old copies are seeded out of order. Only the stamp in the name decides which ones
        ' are newest, and yyyyMMdd text sorts in date order.
        For Each sFecha As String In {"20200101", "20200103", "20200102"}
            File.Copy(AP_DBu_EMA, sCarpeta & sNombre & sFecha & ".md_")
        Next
        ' Closing adds today's copy and deletes the one with the earliest stamp. The two most
        ' recent old copies remain next to today's.
        Assert.False(pfrEMA_Cerrar(True, "-"))
        Assert.Equal({"20200102", "20200103", Date.Today.ToString("yyyyMMdd")},
                     Directory.GetFiles(sCarpeta, sNombre & "*.md_").Select(Function(f) Path.GetFileNameWithoutExtension(f).Substring(sNombre.Length)).OrderBy(Function(f) f).ToArray())
    End Sub

    ''' <summary>Creates a company with the setting Marca = "R", backs its files up and closes it; the backup folder becomes the last one used. Returns the company file.</summary>
    Private Shared Function EmpresaRespaldada(sRFC As String) As String
        Dim sArchivo As String = Entorno.AbrirEmpresaNueva(sRFC)
        Assert.False(pfrEM_Config_Guardar("Marca", "R"))
        pfrEMA_Cerrar_Total()
        Assert.False(pfrSEM_SoloAbrir(sArchivo))
        Dim aArch() As String = {"CEse" & sRFC & ".md_"}
        Assert.False(pfrSEM_Archivos(aArch, True, Date.Today.Year, ""))
        Responder(DialogResult.OK, Function() pfrSEM_Cerrar())
        Dim sCarpetaResp As String = ""
        ' Backs up into a fresh temporary location, then stores the folder the backup created as
        ' Ubic_Resp.
        pfaUbic("Ubic_Resp", Path.Combine(Path.GetTempPath(), "zr_resp_" & Guid.NewGuid.ToString("N")), True)
        Assert.False(Responder(DialogResult.OK, Function() pfrEMA_Respalda_Empresa(pfwPath_Dir(sArchivo), aArch, sRFC, sCarpetaResp)))
        pfaUbic("Ubic_Resp", sCarpetaResp, True)
        Return sArchivo
    End Function

    <Fact>
    Public Sub RecuperarConLaEmpresaAbiertaLaVuelveAAbrir()
        Dim sArchivo As String = EmpresaRespaldada("REC010101AAA")
        Assert.False(pfrSEM_Abrir(sArchivo, "", "", Date.Today.Year, "REC010101AAA", False, False, False, "", "", "", False, 0, 0, 0))
        Dim sGUID As String = AP_DBg_EMA
        ' A year added after the backup: the company lists more files than the backup holds
        Assert.False(pfrEM_CambiaEjercicio(Date.Today.Year - 1, True))
        pfrEM_Config_Guardar("Marca", "X")
        ' A backup the open would refuse as too new (Actualiza above 1.1) is refused before the company's files are replaced
        Dim sResp As String = "" : pfaUbic("Ubic_Resp", sResp)
        ' The connection and command are built by reflection from cnnSEM's type and assembly, with
        ' calls made late-bound through Object. They change the backup's Actualiza value directly.
        Dim cnnResp As Object = Activator.CreateInstance(cnnSEM.GetType(), "Data Source=" & Path.Combine(sResp, "CEseREC010101AAA.md_"))
        Dim cmdResp As Object = Activator.CreateInstance(cnnSEM.GetType().Assembly.GetType("System.Data.OleDb.OleDbCommand"), "UPDATE DatosGenerales SET Actualiza = 1.5", cnnResp)
        cnnResp.Open() : cmdResp.ExecuteNonQuery() : cnnResp.Close()
        ' With Actualiza at 1.5 the restore is refused (True). Marca still reads X, so the open
        ' company's files were not replaced.
        Assert.True(Responder(DialogResult.Yes, Function() pfrSEM_Recuepra("", 0), "CEseREC010101AAA.md_"))
        Assert.Equal("X", pfrEM_Config("Marca"))
        cmdResp.CommandText = "UPDATE DatosGenerales SET Actualiza = 1.1"
        cnnResp.Open() : cmdResp.ExecuteNonQuery() : cnnResp.Close()
        ' With Actualiza at 1.1 the restore succeeds. The company reopens in the current year with
        ' the same GUID and the saved marker R.
        Assert.False(Responder(DialogResult.Yes, Function() pfrSEM_Recuepra("", 0), "CEseREC010101AAA.md_"))
        Assert.Equal(CLng(Date.Today.Year), AP_Ejercicio)
        Assert.Equal(sGUID, AP_DBg_EMA)
        Assert.Equal("R", pfrEM_Config("Marca"))
    End Sub

    <Fact>
    Public Sub RespaldoDeEmpresaNoRegistradaQuedaEnSuCarpeta()
        EmpresaRespaldada("REN010101AAA")
        Dim r As DataRow = Fila("REN010101AAA")
        ' The registry row is removed with No, so the file stays. Restoring the backup must then
        ' register the company again, with its folder named after the RFC.
        Assert.False(Responder(DialogResult.No, Function() pfrEMA_Eliminar(r("ArchEmp"), r("NomEmpresa"), r("Carpeta"))))
        Assert.False(Responder(DialogResult.Yes, Function() pfrSEM_Recuepra("", 0), "CEseREN010101AAA.md_"))
        Assert.Equal("REN010101AAA", Fila("REN010101AAA")("Carpeta"))
    End Sub

    <Fact>
    Public Sub CambioRechazadoMuestraElEjercicioAbierto()
        Entorno.AbrirEmpresaNueva("REH010101AAA")
        Dim lAnio As Long = AP_Ejercicio
        Formas.frmEM_Consulta.Show()
        With Formas.frmAP_Menu.cbEjercicio
            Responder(DialogResult.OK, Function()
                                           ' Selecting the previous year in the menu's year box
                                           ' starts a change the test expects to be refused.
                                           ' Responder closes its message, and both the open year
                                           ' and the box's text must stay on the current year.
                                           .SelectedIndex = .FindStringExact((lAnio - 1).ToString())
                                           Return True
                                       End Function)
            Assert.Equal(lAnio, AP_Ejercicio)
            Assert.Equal(lAnio.ToString(), .Text)
        End With
        Formas.frmEM_Consulta.Close()
    End Sub
End Class

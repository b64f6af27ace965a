Imports ZenroRel.DescargaCFDI

''' <summary>
''' The CFDI jobs through the program's own code, on CFDI 4.0 files made here. The SAT
''' stand-ins read a folder of such files (setting SAT_Carpeta), pointed at a fresh folder per test.
''' </summary>
Public Class CFDITests
    ''' <summary>
    ''' RFC of the company each test opens. The generated sales name it as issuer and the purchases
    ''' name it as receiver, and Listar passes it as the company whose CFDIs are counted.
    ''' </summary>
    Private Const RFC As String = "AAA010101AAA"
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own empty folder and sees
    ''' only the XML files it writes itself.
    ''' </summary>
    Private ReadOnly sSAT As String = Path.Combine(Path.GetTempPath, "zr_sat_" & Guid.NewGuid.ToString("N"))

    ''' <summary>
    ''' Runs before every test. SAT_Carpeta is pointed at this test's folder first, and then a
    ''' brand-new company with RFC is opened, so no CFDI, request or setting carries over from
    ''' another test.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(sSAT)
        Global.ZenroRel.My.MySettings.Default("SAT_Carpeta") = sSAT
        Entorno.AbrirEmpresaNueva(RFC)
    End Sub

    ''' <summary>Writes a stamped CFDI 4.0 (16% VAT) into the SAT folder and returns its path.</summary>
    Private Function CFDI(sEmisor As String, sReceptor As String, dSubTotal As Double, fFecha As Date, Optional sUUID As String = "") As String
        ' An empty UUID gets a fresh upper-case GUID. Two calls only share a UUID when the caller
        ' passes one, as the reader test does so it can compare the folio afterwards.
        If sUUID = "" Then sUUID = Guid.NewGuid.ToString.ToUpper
        ' VAT is rounded to cents. A subtotal of 1000 gives 160.00 and a Total of 1160.00, the
        ' amount the later tests check and send to the SAT query.
        Dim dIVA As Double = Math.Round(dSubTotal * 0.16, 2)
        ' Invariant formatting keeps a dot as the decimal separator and the date pattern fixed
        ' whatever the machine's culture is. The doubled quotes come out as single quotes in the
        ' XML.
        Dim sXML As String = FormattableString.Invariant(
$"<?xml version=""1.0"" encoding=""UTF-8""?>
<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""4.0"" Serie=""A"" Folio=""7"" Fecha=""{fFecha:yyyy-MM-ddTHH:mm:ss}"" FormaPago=""03"" SubTotal=""{dSubTotal:0.00}"" Moneda=""MXN"" Total=""{dSubTotal + dIVA:0.00}"" TipoDeComprobante=""I"" Exportacion=""01"" MetodoPago=""PUE"" LugarExpedicion=""01000"">
  <cfdi:Emisor Rfc=""{sEmisor}"" Nombre=""EMISOR {sEmisor}"" RegimenFiscal=""601""/>
  <cfdi:Receptor Rfc=""{sReceptor}"" Nombre=""RECEPTOR {sReceptor}"" DomicilioFiscalReceptor=""01000"" RegimenFiscalReceptor=""601"" UsoCFDI=""G03""/>
  <cfdi:Conceptos><cfdi:Concepto ClaveProdServ=""01010101"" Cantidad=""1"" ClaveUnidad=""ACT"" Descripcion=""Servicio"" ValorUnitario=""{dSubTotal:0.00}"" Importe=""{dSubTotal:0.00}"" ObjetoImp=""02""/></cfdi:Conceptos>
  <cfdi:Impuestos TotalImpuestosTrasladados=""{dIVA:0.00}""><cfdi:Traslados><cfdi:Traslado Base=""{dSubTotal:0.00}"" Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""{dIVA:0.00}""/></cfdi:Traslados></cfdi:Impuestos>
  <cfdi:Complemento><tfd:TimbreFiscalDigital Version=""1.1"" UUID=""{sUUID}"" FechaTimbrado=""{fFecha:yyyy-MM-ddTHH:mm:ss}"" RfcProvCertif=""SPR190613I52"" SelloCFD=""x"" NoCertificadoSAT=""30001000000500003456"" SelloSAT=""x""/></cfdi:Complemento>
</cfdi:Comprobante>")
        ' The file is named after its UUID. Generating the same UUID twice therefore overwrites
        ' one file instead of adding a second one.
        Dim sArchivo = Path.Combine(sSAT, sUUID & ".xml")
        File.WriteAllText(sArchivo, sXML)
        Return sArchivo
    End Function

    ''' <summary>What cmdCFDI_Agregar does per file. Returns the CFDI's data (pfrCFDI_DatosXML2 layout).</summary>
    Private Shared Function Agregar(sArchivo As String) As String(,)
        ' Fifteen rows (0 to 14) and one column, which pfrCFDI_DatosXML2 fills at column 0. The
        ' tests read row 1 as the CFDI's UUID; the payment test sends it as IdDocumento and the
        ' entry test removes the link by it.
        Dim aCFDI(14, 0) As String
        pfrCFDI_DatosXML2(sArchivo, aCFDI, 0)
        ' Saves the parsed column 0. Calling this twice with the same file is how the first test
        ' checks that the UUID is not stored twice.
        pfrCFDI_GuardarXML(aCFDI, 0, "", True, New String() {})
        Return aCFDI
    End Function

    ''' <summary>
    ''' Returns how many CFDIs of the whole year are listed for RFC. As the first test shows, type 0
    ''' counts what the company issued and type 1 what it received.
    ''' </summary>
    Private Shared Function Listar(iTipoDoc As Integer) As Integer
        Dim aCFDIs(15, 0) As String, aEstado(0) As Long, n As Integer
        ' The pfr functions in these tests return False when they succeed, so this assertion also
        ' fails the test if the query reports an error.
        Assert.False(pfrCFDIs_Datos(aCFDIs, aEstado, n, New Date(2025, 1, 1), New Date(2025, 12, 31), 0, iTipoDoc, 0, 0, RFC, "", "", False))
        Return n
    End Function

    <Fact>
    Public Sub AgregarYListar_UUIDDuplicadoNoSeCargaDosVeces()
        Dim sVenta = CFDI(RFC, "XAXX010101000", 1000, New Date(2025, 3, 10))
        ' The purchase names RFC as receiver, so it must count only under type 1, and the sale
        ' only under type 0.
        Agregar(sVenta) : Agregar(CFDI("PRO010101AAA", RFC, 500, New Date(2025, 3, 11)))
        Assert.Equal(1, Listar(0))
        Assert.Equal(1, Listar(1))
        ' The same file, with the same UUID, is added again. The issued count staying at 1 shows
        ' the program skips a UUID it already holds.
        Agregar(sVenta)
        Assert.Equal(1, Listar(0))
    End Sub

    <Fact>
    Public Sub PolizaDesdeCFDI_CuadraYSeDesvincula()
        ' A received invoice with subtotal 1000, so its total is 1160.00.
        Dim aCFDI = Agregar(CFDI("PRO010101AAA", RFC, 1000, New Date(2025, 3, 11)))
        Dim grd As New DataGridView
        ' The grid gets exactly the column names pfrCFDI_CargarDatos writes to. A missing name
        ' would make the load fail.
        For Each s In {"colIdMovPol", "colIdCta", "colIdXML", "colNumCuenta", "colNomCuenta", "colConcepto", "colDebe", "colHaber"}
            grd.Columns.Add(s, s)
        Next
        ' iCFDI starts at -1. After the load it must be 0, the slot the CFDI took in aCFDIs, whose
        ' row 1 then holds the same UUID.
        Dim aCFDIs(14, 0) As String, iCFDI As Integer = -1
        Assert.False(pfrCFDI_CargarDatos("Diario", iCFDI, aCFDIs, grd, False, "", aCFDI, 1, {0L}, 0, False, False, False))
        Assert.Equal(0, iCFDI)
        Assert.Equal(aCFDI(1, 0), aCFDIs(1, 0))
        ' Sums one column over every row. Val of "" & Nothing is 0, so empty cells and the new-row
        ' placeholder add nothing.
        Dim f = Function(c As String) grd.Rows.Cast(Of DataGridViewRow).Sum(Function(r) Val("" & r.Cells(c).Value))
        ' Three entry lines are expected. The placeholder row is subtracted only when
        ' AllowUserToAddRows is on.
        Assert.Equal(3, grd.Rows.Count - If(grd.AllowUserToAddRows, 1, 0))
        ' The credit side must total 1000 + 160 = 1160, and the debit side must match it to two
        ' decimals.
        Assert.Equal(1160.0, f("colHaber"), 2)
        Assert.Equal(f("colDebe"), f("colHaber"), 2)
        Assert.Equal("-1", grd.Rows(0).Cells("colIdXML").Value.ToString)
        Dim n As Integer, a(,) As String = Nothing
        ' Links the CFDI to entry 7. pfrCFDI_Cargar then returns in n the last index of the linked
        ' CFDIs: 0 for one link, and -1 once it has been removed by UUID.
        Assert.False(pfrCFDI_Guardar(7, iCFDI, aCFDIs, "DIA", False))
        pfrCFDI_Cargar(7, n, a) : Assert.Equal(0, n)
        Assert.False(pfrCFDI_Quitar(7, aCFDI(1, 0)))
        pfrCFDI_Cargar(7, n, a) : Assert.Equal(-1, n)
    End Sub

    <Fact>
    Public Sub PagoConComplementoPagos20_LigaLaFacturaPagada()
        Dim aFactura = Agregar(CFDI("PRO010101AAA", RFC, 1000, New Date(2025, 3, 11)))
        Dim sUUID = Guid.NewGuid.ToString.ToUpper, sPago = Path.Combine(sSAT, sUUID & ".xml")
        ' A Pagos 2.0 payment whose DoctoRelacionado points at the invoice's UUID. It pays the
        ' whole 1160.00 and leaves a balance of 0.00.
        File.WriteAllText(sPago, $"<?xml version=""1.0"" encoding=""UTF-8""?>
<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" xmlns:pago20=""http://www.sat.gob.mx/Pagos20"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""4.0"" Fecha=""2025-03-20T12:00:00"" SubTotal=""0"" Moneda=""XXX"" Total=""0"" TipoDeComprobante=""P"" Exportacion=""01"" LugarExpedicion=""01000"">
  <cfdi:Emisor Rfc=""PRO010101AAA"" Nombre=""EMISOR PRO010101AAA"" RegimenFiscal=""601""/>
  <cfdi:Receptor Rfc=""{RFC}"" Nombre=""RECEPTOR {RFC}"" DomicilioFiscalReceptor=""01000"" RegimenFiscalReceptor=""601"" UsoCFDI=""CP01""/>
  <cfdi:Conceptos><cfdi:Concepto ClaveProdServ=""84111506"" Cantidad=""1"" ClaveUnidad=""ACT"" Descripcion=""Pago"" ValorUnitario=""0"" Importe=""0"" ObjetoImp=""01""/></cfdi:Conceptos>
  <cfdi:Complemento><pago20:Pagos Version=""2.0""><pago20:Totales MontoTotalPagos=""1160.00""/>
    <pago20:Pago FechaPago=""2025-03-20T12:00:00"" FormaDePagoP=""03"" MonedaP=""MXN"" TipoCambioP=""1"" Monto=""1160.00"">
      <pago20:DoctoRelacionado IdDocumento=""{aFactura(1, 0)}"" MonedaDR=""MXN"" EquivalenciaDR=""1"" NumParcialidad=""1"" ImpSaldoAnt=""1160.00"" ImpPagado=""1160.00"" ImpSaldoInsoluto=""0.00"" ObjetoImpDR=""01""/>
    </pago20:Pago></pago20:Pagos>
    <tfd:TimbreFiscalDigital Version=""1.1"" UUID=""{sUUID}"" FechaTimbrado=""2025-03-20T12:00:00"" RfcProvCertif=""SPR190613I52"" SelloCFD=""x"" NoCertificadoSAT=""30001000000500003456"" SelloSAT=""x""/></cfdi:Complemento>
</cfdi:Comprobante>")
        Agregar(sPago)
        Dim a(,) As String = Nothing
        ' The call returns the number of paid CFDIs found for the payment UUID and fills a in the
        ' same layout, so a(1, 0) is the invoice's UUID.
        Assert.Equal(1, pfrCFDI_Pago_CFDIsPagados(sUUID, a))
        Assert.Equal(aFactura(1, 0), a(1, 0))
    End Sub

    <Fact>
    Public Sub LectorMuestraElCFDI()
        ' The UUID is fixed in advance so it can be compared with the form's folio fiscal box.
        Dim sUUID = Guid.NewGuid.ToString.ToUpper
        ' gsTexto is set before the form is built. It holds "LeerXML||" followed by the file path,
        ' which the reader takes up when it opens.
        gsTexto = "LeerXML||" & CFDI(RFC, "XAXX010101000", 100, New Date(2025, 3, 10), sUUID)
        Using f As New frmCFDI_Lector
            ' DoEvents lets the form's opening handlers run before the text box is read.
            f.Show() : Application.DoEvents()
            Assert.Equal(sUUID, f.txFolioFiscal.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LectorNombraElComplementoDeNomina12()
        Dim sArchivo = CFDI(RFC, "XAXX010101000", 100, New Date(2025, 3, 10))
        ' Inserts a Nómina 1.2 node as the first child of Complemento and keeps the stamp node
        ' after it. The reader must then list the complement by its name.
        File.WriteAllText(sArchivo, File.ReadAllText(sArchivo).Replace("<cfdi:Complemento>", "<cfdi:Complemento><nomina12:Nomina xmlns:nomina12=""http://www.sat.gob.mx/nomina12"" Version=""1.2""/>"))
        gsTexto = "LeerXML||" & sArchivo
        Using f As New frmCFDI_Lector
            f.Show() : Application.DoEvents()
            Assert.Equal("Nómina", f.txComplementos.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EstadoEnElSAT_VigenteCanceladoNoEncontrado()
        ' An issued CFDI of 1000, so its total is 1160.00, the amount sent with each query.
        Dim aCFDI = Agregar(CFDI(RFC, "XAXX010101000", 1000, New Date(2025, 3, 10)))
        Dim a As New wsSAT_ConsultaCFDI.Acuse
        ' With no acuse file in the folder, the query for a matching UUID and total reports
        ' Vigente.
        Assert.False(pfwsSAT_ConsultaCFDI("CFDI_Estado", RFC, "XAXX010101000", "1160.00", aCFDI(1, 0), a))
        Assert.Equal("Vigente", a.Estado)
        ' An acuse that lists this UUID with the status code written here makes the next query for
        ' it report Cancelado.
        File.WriteAllText(Path.Combine(sSAT, "acuse.xml"), $"<Acuse Fecha=""2025-03-20T10:00:00"" RfcEmisor=""{RFC}""><Folios><UUID>{aCFDI(1, 0)}</UUID><EstatusUUID>201</EstatusUUID></Folios></Acuse>")
        Assert.False(pfwsSAT_ConsultaCFDI("CFDI_Estado", RFC, "XAXX010101000", "1160.00", aCFDI(1, 0), a))
        Assert.Equal("Cancelado", a.Estado)
        ' The same UUID with a total that does not match (999.00 against 1160.00) is reported as
        ' not found, with the code text asserted below.
        Assert.False(pfwsSAT_ConsultaCFDI("CFDI_Estado", RFC, "XAXX010101000", "999.00", aCFDI(1, 0), a))
        Assert.Equal("No Encontrado", a.Estado)
        Assert.Equal("N - 602: Comprobante no encontrado.", a.CodigoEstatus)
    End Sub

    <Fact>
    Public Sub DescargaMasiva_SolicitudVerificacionDescargaYCarga()
        ' Two sales fall inside the April window and one in May. The download must therefore
        ' deliver two.
        CFDI(RFC, "XAXX010101000", 100, New Date(2025, 4, 2)) : CFDI(RFC, "XAXX010101000", 200, New Date(2025, 4, 20))
        CFDI(RFC, "XAXX010101000", 300, New Date(2025, 5, 1))
        Dim fIni As New Date(2025, 4, 1), fFin As New Date(2025, 4, 30), sUbic = Path.Combine(sSAT, "descargas")
        ' A new request is expected to come back in state "1".
        Dim sol = SAT_DescargaCFDI.SolicitudDescarga(Nothing, Nothing, "", RFC, True, fIni, fFin, sUbic, False, 0, "", Now, "", False)
        Assert.Equal("1", sol.VSD_EstadoSolicitud)
        Dim sToken = sol.token
        ' The request is stored as a pending request. Its False return shows the save raised no
        ' error.
        Assert.False(pfrCFDI_SolicitudDescarga_Guardar(sol))
        ' The first verification gives state "2". The second one advances only after
        ' nuevaVerificacion has been moved into the past, and then reports "3" with two CFDIs.
        sol = SAT_DescargaCFDI.VerificiónDescarga(sol, Nothing, Nothing, "", RFC, True, fIni, fFin, sol.token, sol.vigenciaToken, sUbic, False, "", False)
        Assert.Equal("2", sol.VSD_EstadoSolicitud)
        sol.nuevaVerificacion = Now.AddSeconds(-1)
        sol = SAT_DescargaCFDI.VerificiónDescarga(sol, Nothing, Nothing, "", RFC, True, fIni, fFin, sol.token, sol.vigenciaToken, sUbic, False, "", False)
        Assert.Equal("3", sol.VSD_EstadoSolicitud)
        Assert.Equal("2", sol.VSD_NumeroCFDIs)
        sol = SAT_DescargaCFDI.DescargaSolicitud(sol, Nothing, Nothing, "", RFC, True, fIni, fFin, sol.token, sol.vigenciaToken, sUbic, False, "", False)
        ' The download must keep the token the request was given.
        Assert.Equal(sToken, sol.token)
        Assert.True(sol.descargado)
        ' Unlike the other pfr calls, this one is expected to return True after unpacking and
        ' loading the package. The count of issued CFDIs then goes up to 2; the May sale stays
        ' out.
        Assert.True(pfrCFDI_SolicitudesDescargaPendientes_DescompactarArchivosYCargar(sol))
        Assert.NotEqual("", sol.log.ToString)
        Assert.Equal(2, Listar(0))
    End Sub

    <Fact>
    Public Sub SolicitudSinCoincidenciasSeRegistraRechazada()
        ' June of the open year. No file in the folder falls in it, so the request comes back
        ' rejected.
        Dim fIni As New Date(AP_Ejercicio, 6, 1), fFin As New Date(AP_Ejercicio, 6, 30), n As Integer
        Dim sol = SAT_DescargaCFDI.SolicitudDescarga(Nothing, Nothing, "", RFC, False, fIni, fFin, sSAT, False, 0, "", Now, "", False)
        Assert.True(SAT_DescargaCFDI.SolicitudRechazada(sol.VSD_EstadoSolicitud))
        Assert.False(pfrCFDI_SolicitudDescarga_Guardar(sol))
        ' Once the rejected request has been saved, the month's state reads as Rechazada. n
        ' receives an output the test ignores.
        Assert.Equal(modCFDIs.EstadoMesDescarga.Rechazada, pfrCFDI_EstadoSolicitudDescarga(RFC, False, AP_Ejercicio.ToString, "06", fIni, fFin, n))
    End Sub

    <Fact>
    Public Sub DescargaAutomaticaAlAbrirLaEmpresa()
        Dim fIni As New Date(AP_Ejercicio, 1, 1), fFin As New Date(AP_Ejercicio, 1, 31), n As Integer
        ' One sale in January of the open year, so the automatic request has something to find.
        CFDI(RFC, "XAXX010101000", 100, New Date(AP_Ejercicio, 1, 2))
        Using f As New frmEM_CSD_Nuevo
            f.Show()
            ' Registers the test e.firma through the form: validate first, then save.
            f.txCSD_Cer.Text = CertificadosTests.Dato("fiel.cer") : f.txCSD_Key.Text = CertificadosTests.Dato("fiel.key") : f.txCSD_Clave.Text = CertificadosTests.Clave
            f.cmdValidar.PerformClick() : f.cmdGuardar.PerformClick()
        End Using
        ' A first (manual) request exists; the automatic one then asks for every past month.
        pfrCFDI_SolicitudDescarga_Guardar(SAT_DescargaCFDI.SolicitudDescarga(Nothing, Nothing, "", RFC, False, fIni, fFin, sSAT, False, 0, "", Now, "", False))
        ' Opening the automatic-download form runs its job. DoEvents lets that work proceed before
        ' the form is disposed.
        Using f As New frmCFDI_DescargaSAT_Auto
            f.Show() : Application.DoEvents()
        End Using
        Assert.Equal("pt", pfrEM_Config("CFDIdown"))
        ' After the automatic run, January's request for the issued side (True) is in progress.
        Assert.Equal(modCFDIs.EstadoMesDescarga.EnProceso, pfrCFDI_EstadoSolicitudDescarga(RFC, True, AP_Ejercicio.ToString, "01", fIni, fFin, n))
    End Sub

    <Fact>
    Public Sub CadaCasillaGuardaSuPropiaOpcion()
        ' Both options start as "Si", so any "Man" seen afterwards came from the checkbox.
        pfrEM_Config_Guardar("SATDesAut", "Si") : pfrEM_Config_Guardar("SATSolAut", "Si")
        Using f As New frmCFDI_DescargaSAT_Auto
            f.Show()
            ' Unchecking chkAutoDescarga writes "Man" to SATDesAut only, and SATSolAut keeps "Si".
            f.chkAutoDescarga.Checked = False
            Assert.Equal("Man", pfrEM_Config("SATDesAut"))
            Assert.Equal("Si", pfrEM_Config("SATSolAut"))
            ' The pairing crosses the names: chkAutoDescarga writes SATDesAut and chkDescargaAuto
            ' writes SATSolAut. Each toggle changes only its own key.
            f.chkAutoDescarga.Checked = True : f.chkDescargaAuto.Checked = False
            Assert.Equal("Si", pfrEM_Config("SATDesAut"))
            Assert.Equal("Man", pfrEM_Config("SATSolAut"))
        End Using
    End Sub
End Class

''' <summary>
''' The PDF producers of modPDF (póliza, CFDI reader print and save as PDF, registration request) through the
''' program's own code; the text is read back from each PDF with pdftotext, and the opener (ZENROREL_ABRIR) must get the file.
''' </summary>
Public Class PDFTests

    ''' <summary>Points the program's opener at a script that logs its argument; returns the log.</summary>
    Friend Shared Function Abridor() As String
        ' The script and its log live in one fixed temp folder, so every test that calls Abridor
        ' shares them. The script appends its first argument as one line of abiertos.log, so each
        ' file or page handed to the opener adds a line.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "zr_abridor")
        Directory.CreateDirectory(sDir)
        Dim sLog As String = Path.Combine(sDir, "abiertos.log")
        Dim sScript As String = Path.Combine(sDir, "abrir.sh")
        ' "$1" is quoted in the script so a path with spaces is logged whole; >> appends, which is
        ' why Abierto reads the last line rather than the whole file.
        File.WriteAllText(sScript, "#!/bin/sh" & vbLf & "echo ""$1"" >> " & sLog & vbLf)
        ' The chmod is waited for so that the script is executable before any code can run it;
        ' this needs a Unix-like system with chmod and /bin/sh.
        Process.Start("chmod", "+x " & sScript).WaitForExit()
        ' Removing the old log means Abierto only sees what is opened after this call.
        If File.Exists(sLog) Then File.Delete(sLog)
        ' The variable is set for the whole test process and is not restored afterwards.
        Environment.SetEnvironmentVariable("ZENROREL_ABRIR", sScript)
        Return sLog
    End Function

    ''' <summary>Last file handed to the opener (waits for the script).</summary>
    Friend Shared Function Abierto(sLog As String) As String
        ' Polls up to 50 times at 100 ms, about 5 seconds, because the script runs as a separate
        ' process and may write after the call that started it has returned.
        For i As Integer = 1 To 50
            ' A log that exists but holds only whitespace is not taken as an answer yet.
            If File.Exists(sLog) AndAlso File.ReadAllText(sLog).Trim() <> "" Then Return File.ReadAllLines(sLog).Last()
            Threading.Thread.Sleep(100)
        Next
        ' An empty result after the wait makes a caller's Assert.Equal fail instead of hanging.
        Return ""
    End Function

    Private Shared Function Texto(sPDF As String) As String
        ' "-" sends the text to standard output, so no text file is left behind; pdftotext must be
        ' on the PATH.
        Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & sPDF & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The output is read to the end before WaitForExit, which avoids a stall when the child
        ' fills its output pipe.
        Dim s As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return s
    End Function

    ''' <summary>The program's OleDb stand-in types (naming them here would be ambiguous with System.Data's).</summary>
    Friend Shared Function Jet(sTipo As String, sSQL As String) As Object
        ' The OleDb type is looked up by name in the assembly that defines cnnEMA's own type and
        ' built through its (SQL, connection) constructor. The result is Object, so the calls made
        ' on it in Ejecutar and Maximo are late-bound.
        Return Activator.CreateInstance(cnnEMA.GetType().Assembly.GetType("System.Data.OleDb." & sTipo), sSQL, cnnEMA)
    End Function

    Private Shared Sub Ejecutar(sSQL As String)
        Jet("OleDbCommand", sSQL).ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Reads the first cell of the first row. Callers run it only right after an insert, so the Max
    ''' has a row to return.
    ''' </summary>
    Private Shared Function Maximo(sSQL As String) As Long
        Dim ds As New DataSet
        Jet("OleDbDataAdapter", sSQL).Fill(ds, "T")
        Return CLng(ds.Tables("T").Rows(0)(0))
    End Function

    <Fact>
    Public Sub PolizaPDF_ConMovimientosYSumas()
        Entorno.AbrirEmpresaNueva("PDF010101AAA")
        Dim sLog As String = Abridor()
        ' Afectable gets -1, the value VB's True converts to.
        Ejecutar("INSERT INTO Catalogo_Cuentas (NumCta, NomCta, Afectable) VALUES ('901-001', 'Caja de prueba PDF', -1)")
        Dim lCta As Long = Maximo("SELECT Max(IdCta) FROM Catalogo_Cuentas")
        ' The #m/d/yyyy# literal puts the póliza on January 15 of the open year.
        Ejecutar("INSERT INTO Poliza (TipoPoliza, ClasePoliza, NumPoliza, Periodo, Mes, Ejercicio, FechaPoliza, Concepto) VALUES ('DIA', 'NOR', 77, 1, 1, " & AP_Ejercicio & ", #1/15/" & AP_Ejercicio & "#, 'Póliza para el PDF')")
        Dim lPol As Long = Maximo("SELECT Max(IdPoliza) FROM Poliza")
        ' One debit and one credit of 1234.5 on the same account balance each other, which the PDF
        ' reports as "Sumas iguales (2 movimientos)" and 1,234.50.
        Ejecutar("INSERT INTO Poliza_Movimiento (IdPoliza, IdCta, Concepto, Debe, Haber) VALUES (" & lPol & ", " & lCta & ", 'Cargo', 1234.5, 0)")
        Ejecutar("INSERT INTO Poliza_Movimiento (IdPoliza, IdCta, Concepto, Debe, Haber) VALUES (" & lPol & ", " & lCta & ", 'Abono', 0, 1234.5)")

        Dim sArchivo As String = ""
        ' The pfPDF functions return False when they succeed, as every assert here shows; sArchivo
        ' comes back holding the path of the PDF that was made.
        Assert.False(pfPDF_Poliza(sArchivo, lPol, True, New Label))
        Dim s As String = Texto(sArchivo)
        Assert.Contains("Póliza para el PDF", s)
        Assert.Contains("Núm. 77", s)
        Assert.Contains("Caja de prueba PDF", s)
        Assert.Contains("Sumas iguales (2 movimientos)", s)
        Assert.Contains("1,234.50", s)
        ' The same path must also reach the opener.
        Assert.Equal(sArchivo, Abierto(sLog))
    End Sub

    <Fact>
    Public Sub ImpresionDePantalla_YCFDIComoPDF()
        Entorno.Preparar()
        Dim sLog As String = Abridor()
        ' Print: the records pfPDF_Objetos builds from the panels go to a PDF that the viewer opens
        Dim pnl As New Panel With {.Width = 600, .Height = 300}
        pnl.Controls.Add(New Label With {.Text = "Emisor: Comercializadora Ñandú", .Left = 10, .Top = 10, .Width = 300, .BorderStyle = BorderStyle.FixedSingle})
        pnl.Controls.Add(New TextBox With {.Text = "Total 1,160.00", .Left = 400, .Top = 40, .Width = 150})
        ' The panel is put on a shown form before pfPDF_Objetos reads it, and the form is closed
        ' only after the text has been read back.
        Dim frm As New Form : frm.Controls.Add(pnl) : frm.Show()
        Dim aObjetos() As String = Nothing
        Assert.False(pfPDF_Objetos(aObjetos, True, pnl))
        Assert.False(pfPDF_Impresion("Lector de CFDIs", aObjetos, True))
        ' pfPDF_Impresion returns no path, so the PDF is found through the opener's log.
        Dim s As String = Texto(Abierto(sLog))
        frm.Close()
        Assert.Contains("Emisor: Comercializadora Ñandú", s)
        Assert.Contains("Total 1,160.00", s)

        ' Save as PDF: a CFDI 4.0
        Dim sXML As String = Path.Combine(Path.GetTempPath(), "zr_cfdi.xml"), sPDF As String = Path.Combine(Path.GetTempPath(), "zr_cfdi.pdf")
        ' One concept of 2 × 500.00 gives the subtotal 1000.00, plus 160.00 of tax for the total
        ' of 1160.00 that the PDF must show.
        File.WriteAllText(sXML, "<?xml version=""1.0"" encoding=""UTF-8""?><cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""4.0"" Serie=""A"" Folio=""526"" Fecha=""2026-03-15T10:00:00"" Sello=""QUJDREVGR0g="" SubTotal=""1000.00"" Moneda=""MXN"" Total=""1160.00"" TipoDeComprobante=""I"" LugarExpedicion=""72000"">" &
            "<cfdi:Emisor Rfc=""EEJ010101AB1"" Nombre=""EMPRESA EJEMPLO"" RegimenFiscal=""601""/><cfdi:Receptor Rfc=""XAXX010101000"" Nombre=""PÚBLICO EN GENERAL"" UsoCFDI=""S01""/>" &
            "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=""01010101"" Cantidad=""2"" ClaveUnidad=""H87"" Descripcion=""Mercancía de prueba"" ValorUnitario=""500.00"" Importe=""1000.00""/></cfdi:Conceptos>" &
            "<cfdi:Impuestos TotalImpuestosTrasladados=""160.00""/><cfdi:Complemento><tfd:TimbreFiscalDigital UUID=""6F1B2C3D-4E5F-6071-8293-A4B5C6D7E8F9"" SelloSAT=""WllaWg==""/></cfdi:Complemento></cfdi:Comprobante>")
        ' Deleting the PDF first keeps a file left by an earlier run from passing the asserts.
        If File.Exists(sPDF) Then File.Delete(sPDF)
        Assert.False(pfPDF_CreaFactura(sXML, sPDF, "CFDI: 6F1B2C3D"))
        s = Texto(sPDF)
        Assert.Contains("6F1B2C3D-4E5F-6071-8293-A4B5C6D7E8F9", s)
        Assert.Contains("PÚBLICO EN GENERAL", s)
        Assert.Contains("Mercancía de prueba", s)
        Assert.Contains("1,160.00", s)
    End Sub

    <Fact>
    Public Sub SolicitudDeRegistroPDF()
        Entorno.Preparar()
        Dim sArchivo As String = ""
        Assert.False(pfPDF_Solicitud(sArchivo, "", "SRV-PRUEBA-01", False))
        Dim s As String = Texto(sArchivo)
        Assert.Contains("Solicitud de registro de ZenroRel 2026", s)
        Assert.Contains("SRV-PRUEBA-01", s)
    End Sub
End Class

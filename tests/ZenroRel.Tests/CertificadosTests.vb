Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Certificates and the seal of the XML files through the program's own code, with the
''' test CSD / e.firma / expired CSD made with openssl in Datos/CFDI (key password 12345678a).
''' </summary>
Public Class CertificadosTests
    ''' <summary>
    ''' Also used by CFDITests to register the e.firma.
    ''' </summary>
    Friend Const Clave As String = "12345678a"

    ''' <summary>
    ''' CallerFilePath fills sFuente with the calling source file's path when the code is compiled.
    ''' Callers then pass only a file name, and it resolves under Datos/CFDI beside that source
    ''' file.
    ''' </summary>
    Friend Shared Function Dato(sArchivo As String, <CallerFilePath> Optional sFuente As String = "") As String
        Return Path.Combine(Path.GetDirectoryName(sFuente), "Datos", "CFDI", sArchivo)
    End Function

    ''' <summary>Runs accion answering every modal dialog (message boxes) with OK.</summary>
    Friend Shared Function Responder(Of T)(accion As Func(Of T)) As T
        ' A WinForms Timer ticks on the UI thread inside the message loop a modal dialog runs. It
        ' can therefore close a dialog that accion is blocked on; it polls every 100 ms.
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                ' ToList takes a snapshot, because closing a form while OpenForms
                                ' is being enumerated would change the collection.
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    ' Setting DialogResult on a modal form closes it and returns
                                    ' OK to the code that showed it.
                                    If f.Modal Then f.DialogResult = DialogResult.OK
                                Next
                            End Sub
        tm.Start()
        Try
            Return accion()
        Finally
            ' Disposing in Finally stops the ticks even when accion throws.
            tm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs pfCSD_Verif2 on the named test files for company AAA010101AAA as of now. True means the
    ''' certificate was rejected.
    ''' </summary>
    Private Shared Function Verif(sCer As String, sKey As String, sClave As String, ByRef sTipo As String, ByRef sPass As String, ByRef sCorr As String, ByRef sNoCert As String) As Boolean
        Dim s1 = "", s2 = "", s3 = "", s4 = "", sRFC = "", a() As String = {"", "", "", ""}
        ' A lambda cannot use ByRef parameters, so the outputs go to elements of a local array,
        ' which VB passes by reference. They are copied to the parameters afterwards.
        Dim bo = Responder(Function() pfCSD_Verif2(Dato(sCer), Dato(sKey), sClave, a(0), "", a(1), s1, s2, s3, s4, a(2), a(3), sRFC, "AAA010101AAA", True, Now))
        sNoCert = a(0) : sTipo = a(1) : sPass = a(2) : sCorr = a(3)
        Return bo
    End Function

    <Fact>
    Public Sub CSD_ValidoConNoCertificadoDelSerial()
        Dim sTipo = "", sPass = "", sCorr = "", sNoCert = ""
        Assert.False(Verif("csd.cer", "csd.key", Clave, sTipo, sPass, sCorr, sNoCert))
        Assert.Equal("CSD", sTipo)
        Assert.Equal("30001000000500003416", sNoCert)
        Assert.Equal("Contraseña Correcta", sPass)
        Assert.Equal("Existe correspondencia entre el Certificado y la Clave Privada", sCorr)
    End Sub

    <Fact>
    Public Sub EFirmaSeDistingueDelCSD()
        Dim sTipo = "", sPass = "", sCorr = "", sNoCert = ""
        Assert.False(Verif("fiel.cer", "fiel.key", Clave, sTipo, sPass, sCorr, sNoCert))
        Assert.Equal("Fiel", sTipo)
    End Sub

    <Fact>
    Public Sub ContraseñaIncorrectaYLlaveAjenaSeRechazan()
        Dim sTipo = "", sPass = "", sCorr = "", sNoCert = ""
        Assert.True(Verif("csd.cer", "csd.key", "otra", sTipo, sPass, sCorr, sNoCert))
        Assert.Equal("Contraseña Incorrecta", sPass)
        ' Nor are the PEM files for the seal made with it
        Dim sDir = Path.Combine(Path.GetTempPath, "zr_" & Guid.NewGuid.ToString("N")) & "/", sCerPEM = "", sKeyPEM = "", sError = ""
        Directory.CreateDirectory(sDir)
        ' With the wrong password, building the PEM files also fails. It returns True and puts the
        ' password message in sError.
        Assert.True(pfCSD_CreaPEM(Dato("csd.cer"), Dato("csd.key"), "otra", sNoCert, sDir, sCerPEM, sKeyPEM, "", sError))
        Assert.Contains("Contraseña Incorrecta", sError)
        ' The CSD certificate is paired with the e.firma's key. The password is accepted, but the
        ' pair is reported as not matching.
        Assert.True(Verif("csd.cer", "fiel.key", Clave, sTipo, sPass, sCorr, sNoCert))
        Assert.Equal("Contraseña Correcta", sPass)
        Assert.StartsWith("NO existe correspondencia", sCorr)
    End Sub

    <Fact>
    Public Sub CertificadoVencidoSeRechaza()
        Dim sTipo = "", sPass = "", sCorr = "", sNoCert = ""
        ' With an expired certificate the result is True and the password result stays empty, so
        ' the rejection comes before any password result is set.
        Assert.True(Verif("vencido.cer", "csd.key", Clave, sTipo, sPass, sCorr, sNoCert))
        Assert.Equal("", sPass)
    End Sub

    <Fact>
    Public Sub AltaListaValidaActivaYElimina()
        Entorno.AbrirEmpresaNueva("AAA010101AAA")
        ' Registers the CSD and then the e.firma. The save button must be enabled after
        ' validation.
        For Each s In {"csd", "fiel"}
            Using f As New frmEM_CSD_Nuevo
                f.Show()
                f.txCSD_Cer.Text = Dato(s & ".cer") : f.txCSD_Key.Text = Dato(s & ".key") : f.txCSD_Clave.Text = Clave
                f.cmdValidar.PerformClick()
                Assert.True(f.cmdGuardar.Enabled)
                f.cmdGuardar.PerformClick()
            End Using
        Next
        ' After both are registered, the current e.firma is the Fiel one and the CSD is active
        ' under its number.
        Assert.Equal("Fiel", pfrEM_eFirma_Actual().TipoCer)
        Assert.False(pfrEM_CSD_Activo2("30001000000500003416"))
        Dim sCer = "", sKey = "", sClaveKey = "", sNoCert = ""
        ' The certificate handed out for stamping must match csd.cer byte for byte.
        Assert.False(pfrEM_CSD_DatosTimbrado(sCer, sKey, sClaveKey, sNoCert))
        Assert.Equal(File.ReadAllBytes(Dato("csd.cer")), File.ReadAllBytes(sCer))
        Using f As New frmEM_CSD
            f.Show() : Application.DoEvents()
            ' One grid row per registered certificate. Eliminar removes the current row and leaves
            ' one.
            Assert.Equal(2, f.grdCSD.Rows.Count)
            f.cmdValidar.PerformClick()
            Assert.Equal("Contraseña Correcta", f.txCSD_Verif_Pass.Text)
            f.cmdEliminar.PerformClick()
            Assert.Equal(1, f.grdCSD.Rows.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Checks the file's noCertificado and its Sello. The seal must be an RSA SHA-1 signature over
    ''' the UTF-8 bytes of sCadena, verified with csd.cer's public key, so any difference in field
    ''' order or formatting fails.
    ''' </summary>
    Private Shared Sub SelloVerifica(sXML As String, sCadena As String)
        Dim x = XDocument.Load(sXML).Root
        Assert.Equal("30001000000500003416", x.Attribute("noCertificado").Value)
        Dim rsa = CType(New X509Certificate2(File.ReadAllBytes(Dato("csd.cer"))).PublicKey.Key, Security.Cryptography.RSACryptoServiceProvider)
        Assert.True(rsa.VerifyData(Text.Encoding.UTF8.GetBytes(sCadena), "SHA1", Convert.FromBase64String(x.Attribute("Sello").Value)))
    End Sub

    <Fact>
    Public Sub ElSelloVerificaConElCertificado()
        Entorno.Preparar()
        Dim sXML = Path.Combine(Path.GetTempPath, "zr_" & Guid.NewGuid.ToString("N") & ".xml"), f As New Date(2025, 1, 1)
        ' Each account is one string of "||"-separated fields. The expected cadena below shows
        ' which fields enter the seal and in what order.
        Dim aCtas() As String = {"1||101.01||10101000||Caja||||2||D", "2||102.01||10201000||Bancos||||2||D"}
        Assert.False(Responder(Function() pfrXML_CatCtas("AAA010101AAA", sXML, f, aCtas, Dato("csd.cer"), Dato("csd.key"), Clave, "")))
        SelloVerifica(sXML, "||1.3|AAA010101AAA|01|2025|101.01|10101000|Caja|2|D|102.01|10201000|Bancos|2|D||")
        Dim aPol() As String = {"PO||D-01-1||2025-01-15||Compra", "MP||10101000||Caja||Compra||100.00||0.00", "FIN"}
        Assert.False(Responder(Function() pfrXML_Polizas("AAA010101AAA", sXML, f, "AF", "ABC1234567/12", "", aPol, Dato("csd.cer"), Dato("csd.key"), Clave, "")))
        SelloVerifica(sXML, "||1.3|AAA010101AAA|01|2025|AF|ABC1234567/12|D-01-1|2025-01-15|Compra|10101000|Caja|Compra|100.00|0.00||")
        Assert.False(Responder(Function() pfrXML_Balanza("AAA010101AAA", sXML, f, {"1||||101.01||10101000||100||50||20||130"}, Date.MinValue, Dato("csd.cer"), Dato("csd.key"), Clave, "")))
        ' The trial balance amounts enter the cadena with two decimals: 100, 50, 20 and 130 become
        ' 100.00|50.00|20.00|130.00.
        SelloVerifica(sXML, "||1.3|AAA010101AAA|01|2025|N|10101000|100.00|50.00|20.00|130.00||")
    End Sub
End Class

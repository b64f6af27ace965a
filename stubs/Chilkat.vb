' Stand-in for the Chilkat library (outside code that can't be had): only the members that
' modChilkat.vb calls (Cert, PrivateKey, PublicKey, Rsa, Xml), done over BouncyCastle.
' Key XML has Chilkat's/.NET's <RSAKeyValue> shape (Modulus, Exponent, P, Q, DP, DQ, InverseQ, D
' in base64). Rsa.SignStringENC honours the hash name it is given ("sha1", "sha256", ...).
Imports System.IO
Imports System.Xml.Linq
Imports Org.BouncyCastle.Crypto.Parameters
Imports Org.BouncyCastle.Math

Namespace Chilkat

    Public Class Cert
        Private oCert As Org.BouncyCastle.X509.X509Certificate
        Public Property LastErrorText As String = ""

        Public Function LoadFromFile(sArchivo As String) As Boolean
            Try
                oCert = New Org.BouncyCastle.X509.X509CertificateParser().ReadCertificate(File.ReadAllBytes(sArchivo))
                Return oCert IsNot Nothing
            Catch ex As Exception
                LastErrorText = ex.Message
                Return False
            End Try
        End Function

        Public Function ExportPublicKey() As PublicKey
            Return New PublicKey(CType(oCert.GetPublicKey, RsaKeyParameters))
        End Function

        Public Function ExportCertPemFile(sArchivo As String) As Boolean
            Return Pem.Guardar(sArchivo, oCert, Me.LastErrorText)
        End Function

        ''' <summary>
        ''' Empty in this stub, while Chilkat's Dispose releases the object's native resources.
        ''' </summary>
        Public Sub Dispose()
        End Sub
    End Class

    Public Class PublicKey
        Private ReadOnly oLlave As RsaKeyParameters
        Public Sub New(oPub As RsaKeyParameters)
            oLlave = oPub
        End Sub
        ''' <summary>
        ''' Always returns True here; a failed write throws instead of returning False as Chilkat's
        ''' method does.
        ''' </summary>
        Public Function SaveXmlFile(sArchivo As String) As Boolean
            File.WriteAllText(sArchivo, New XElement("RSAKeyValue", Pem.Nodo("Modulus", oLlave.Modulus), Pem.Nodo("Exponent", oLlave.Exponent)).ToString)
            Return True
        End Function
    End Class

    Public Class PrivateKey
        Private oLlave As RsaPrivateCrtKeyParameters
        Public Property LastErrorText As String = ""

        Public ReadOnly Property LastErrorXml As String
            Get
                Return New XElement("PrivateKey", New XElement("Error", LastErrorText)).ToString
            End Get
        End Property

        Public Function LoadPkcs8EncryptedFile(sArchivo As String, sClave As String) As Boolean
            Try
                oLlave = CType(Org.BouncyCastle.Security.PrivateKeyFactory.DecryptKey(If(sClave, "").ToCharArray, File.ReadAllBytes(sArchivo)), RsaPrivateCrtKeyParameters)
                Return True
            Catch ex As Exception
                oLlave = Nothing
                LastErrorText = "Contraseña Incorrecta (" & ex.Message & ")"
                Return False
            End Try
        End Function

        Public Function LoadPemFile(sArchivo As String) As Boolean
            Try
                Using sr As New StreamReader(sArchivo)
                    Dim o = New Org.BouncyCastle.OpenSsl.PemReader(sr).ReadObject()
                    If TypeOf o Is Org.BouncyCastle.Crypto.AsymmetricCipherKeyPair Then o = CType(o, Org.BouncyCastle.Crypto.AsymmetricCipherKeyPair).Private
                    oLlave = CType(o, RsaPrivateCrtKeyParameters)
                End Using
                Return oLlave IsNot Nothing
            Catch ex As Exception
                LastErrorText = ex.Message
                Return False
            End Try
        End Function

        Public Function GetXml() As String
            If oLlave Is Nothing Then Return Nothing
            Return New XElement("RSAKeyValue", Pem.Nodo("Modulus", oLlave.Modulus), Pem.Nodo("Exponent", oLlave.PublicExponent),
                                Pem.Nodo("P", oLlave.P), Pem.Nodo("Q", oLlave.Q), Pem.Nodo("DP", oLlave.DP), Pem.Nodo("DQ", oLlave.DQ),
                                Pem.Nodo("InverseQ", oLlave.QInv), Pem.Nodo("D", oLlave.Exponent)).ToString
        End Function

        Public Function SaveXmlFile(sArchivo As String) As Boolean
            If oLlave Is Nothing Then LastErrorText = "Sin llave privada" : Return False
            File.WriteAllText(sArchivo, GetXml())
            Return True
        End Function

        Public Function SavePkcs8PemFile(sArchivo As String) As Boolean
            If oLlave Is Nothing Then LastErrorText = "Sin llave privada" : Return False
            Return Pem.Guardar(sArchivo, New Org.BouncyCastle.OpenSsl.Pkcs8Generator(oLlave), Me.LastErrorText)
        End Function

        Public Sub Dispose()
        End Sub
    End Class

    Public Class Rsa
        Private oLlave As RsaPrivateCrtKeyParameters
        ''' <summary>
        ''' Stored but never read here, so signatures always come out big-endian, whereas in Chilkat
        ''' this property sets the byte order of the result.
        ''' </summary>
        Public Property LittleEndian As Boolean
        Public Property Charset As String = "UTF-8"
        Public Property EncodingMode As String = "base64"
        Public Property LastErrorText As String = ""

        ''' <summary>
        ''' Ignores the code and always returns True, whereas Chilkat checks the unlock code it is
        ''' given.
        ''' </summary>
        Public Function UnlockComponent(sCodigo As String) As Boolean
            Return True
        End Function

        Public Function ImportPrivateKey(sXml As String) As Boolean
            Try
                Dim x = XElement.Parse(sXml)
                Dim f = Function(s As String) New BigInteger(1, Convert.FromBase64String(x.Element(s).Value))
                oLlave = New RsaPrivateCrtKeyParameters(f("Modulus"), f("Exponent"), f("D"), f("P"), f("Q"), f("DP"), f("DQ"), f("InverseQ"))
                Return True
            Catch ex As Exception
                LastErrorText = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>PKCS#1 v1.5 signature over the text in Charset, with the hash named by sHash, encoded as EncodingMode.</summary>
        Public Function SignStringENC(sTexto As String, sHash As String) As String
            If oLlave Is Nothing Then LastErrorText = "Sin llave privada" : Return Nothing
            Dim oFirma = Org.BouncyCastle.Security.SignerUtilities.GetSigner(sHash.ToUpperInvariant.Replace("-", "") & "withRSA")
            Dim aDatos = System.Text.Encoding.GetEncoding(Charset).GetBytes(sTexto)
            oFirma.Init(True, oLlave)
            oFirma.BlockUpdate(aDatos, 0, aDatos.Length)
            Dim aSello = oFirma.GenerateSignature()
            If LCase(EncodingMode) = "hex" Then Return BitConverter.ToString(aSello).Replace("-", "")
            Return Convert.ToBase64String(aSello)
        End Function
    End Class

    Public Class Xml
        Private oNodo As XElement
        Public Property LastErrorText As String = ""

        Public Function LoadXml(sXml As String) As Boolean
            Try
                oNodo = XElement.Parse(sXml)
                Return True
            Catch ex As Exception
                LastErrorText = ex.Message
                Return False
            End Try
        End Function

        Public Function LoadXmlFile(sArchivo As String) As Boolean
            Try
                Return LoadXml(File.ReadAllText(sArchivo))
            Catch ex As Exception
                LastErrorText = ex.Message
                Return False
            End Try
        End Function

        Public Function GetRoot() As Xml
            Return New Xml With {.oNodo = oNodo}
        End Function

        Public Function GetChildContent(sEtiqueta As String) As String
            Dim x = oNodo?.Elements.FirstOrDefault(Function(e) e.Name.LocalName = sEtiqueta)
            Return If(x Is Nothing, Nothing, x.Value)
        End Function

        Public Sub Dispose()
        End Sub
    End Class

    Friend Module Pem
        Friend Function Nodo(sNombre As String, n As BigInteger) As XElement
            Return New XElement(sNombre, Convert.ToBase64String(n.ToByteArrayUnsigned()))
        End Function

        Friend Function Guardar(sArchivo As String, o As Object, ByRef sError As String) As Boolean
            Try
                Using sw As New StreamWriter(sArchivo)
                    Dim oPem As New Org.BouncyCastle.OpenSsl.PemWriter(sw)
                    If TypeOf o Is Org.BouncyCastle.Utilities.IO.Pem.PemObjectGenerator Then oPem.WriteObject(CType(o, Org.BouncyCastle.Utilities.IO.Pem.PemObjectGenerator)) Else oPem.WriteObject(o)
                End Using
                Return True
            Catch ex As Exception
                sError = ex.Message
                Return False
            End Try
        End Function
    End Module

End Namespace

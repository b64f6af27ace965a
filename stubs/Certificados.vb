' Stand-in for the maker's certificate helper Certificados.Certificados.CSD_Verificar (an outside
' assembly that can't be had). It decrypts the SAT .key (PKCS#8 DER, encrypted) with the password
' through BouncyCastle and compares the key's RSA modulus with the certificate's. Returns True on
' failure, like the callers expect, and fills the texts that frmEM_CSD/frmEM_CSD_Nuevo test.
Imports Org.BouncyCastle.Crypto.Parameters

Partial Public Module modDef
    Partial Public Class Certificados
        Public Class Certificados
            Public Shared Function CSD_Verificar(aCert As Byte(), aKey As Byte(), sClave As String,
                                                 ByRef sCSD_CP_Llave As String, ByRef sCSD_CP_Corr As String) As Boolean
                Dim oLlave As RsaPrivateCrtKeyParameters
                sCSD_CP_Corr = "NO existe correspondencia entre el Certificado y la Clave Privada"
                Try
                    oLlave = CType(Org.BouncyCastle.Security.PrivateKeyFactory.DecryptKey(If(sClave, "").ToCharArray, aKey), RsaPrivateCrtKeyParameters)
                Catch ex As Exception
                    sCSD_CP_Llave = "Contraseña Incorrecta"
                    Return True
                End Try
                sCSD_CP_Llave = "Contraseña Correcta"
                Try
                    Dim oCert = New Org.BouncyCastle.X509.X509CertificateParser().ReadCertificate(aCert)
                    If CType(oCert.GetPublicKey, RsaKeyParameters).Modulus.Equals(oLlave.Modulus) Then
                        sCSD_CP_Corr = "Existe correspondencia entre el Certificado y la Clave Privada"
                        Return False
                    End If
                Catch ex As Exception
                End Try
                Return True
            End Function
        End Class
    End Class
End Module

Imports System.IO

Module modQPR
    ''' <summary>
    ''' Escribe en FileName la imagen PNG del código QR de texto (antes QRCodeLib.dll, que sólo existe en Windows; ahora
    ''' QRCoder). Colores RGBA: PDFsharp no acepta el PNG de 1 bit en grises.
    ''' </summary>
    Private Sub FastQRCode(ByVal texto As String, ByVal FileName As String)
        Using oGenerador As New QRCoder.QRCodeGenerator(), oDatos As QRCoder.QRCodeData = oGenerador.CreateQrCode(texto, QRCoder.QRCodeGenerator.ECCLevel.M)
            File.WriteAllBytes(FileName, New QRCoder.PngByteQRCode(oDatos).GetGraphic(4, New Byte() {0, 0, 0, 255}, New Byte() {255, 255, 255, 255}))
        End Using
    End Sub
    ''' <summary>Se crea el archivo para el código QR de una factura en la ruta indicada</summary>
    ''' <param name="sTexto">Texto a guardar en el código Qr</param>
    ''' <param name="sArchivo">Ruta y nombre del archivo a generar</param>
    Public Function pfQPR_Crea(ByVal sTexto As String, ByVal sArchivo As String) As Boolean
        ' True means failure: if an old file survives deletion, no new image is generated.
        If File.Exists(sArchivo) = True Then
            File.Delete(sArchivo)

            If File.Exists(sArchivo) = True Then
                Return True
            End If
        End If

        FastQRCode(sTexto, sArchivo)
        ' Fails when the library wrote no file at the path.
        Return File.Exists(sArchivo) = False
    End Function
End Module

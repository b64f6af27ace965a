Imports System.IO

Module modQPR
    Private Declare Sub FastQRCode Lib "QRCodeLib.dll" (ByVal texto As String, ByVal FileName As String)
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

' Stand-in helper for the SAT's records, used by the two SAT service stand-ins
' (SAT_ConsultaCFDI.vb, SAT_DescargaCFDI.vb): the SAT's servers can't be had, so a folder of CFDI
' XML files on this machine (setting My.Settings.SAT_Carpeta) stands for what the SAT holds.
' A CFDI counts as cancelled when the folder also holds a SAT cancellation acknowledgement
' (an XML whose root element is "Acuse") listing its UUID in a "UUID" element
' (<Acuse><Folios><UUID>…</UUID></Folios></Acuse>).
Imports System.IO
Imports System.Xml.Linq

Friend Class SAT_Registro
    Public Archivo As String, UUID As String, RfcEmisor As String, RfcReceptor As String
    Public Total As Double, Fecha As Date, Cancelado As Boolean

    ''' <summary>The folder; a relative setting is taken from the data folder (AP_DB_Ubicacion), else the program's.</summary>
    Friend Shared Function Carpeta() As String
        Dim sBase As String = If(AP_DB_Ubicacion <> "", AP_DB_Ubicacion, AppDomain.CurrentDomain.BaseDirectory)
        If Path.DirectorySeparatorChar = "/"c Then sBase = sBase.Replace("\"c, "/"c)
        Return Path.GetFullPath(Path.Combine(sBase, If(My.Settings.SAT_Carpeta, "")))
    End Function

    ''' <summary>The CFDIs in the folder (cancellation acknowledgements applied).</summary>
    Friend Shared Function Leer() As List(Of SAT_Registro)
        Dim lista As New List(Of SAT_Registro), cancelados As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If Not Directory.Exists(Carpeta()) Then Return lista
        For Each sArchivo In Directory.GetFiles(Carpeta(), "*.xml", SearchOption.AllDirectories)
            Try
                Dim x = XDocument.Load(sArchivo).Root
                If x.Name.LocalName = "Acuse" Then
                    For Each u In x.Descendants.Where(Function(e) e.Name.LocalName = "UUID") : cancelados.Add(u.Value.Trim) : Next
                ElseIf x.Name.LocalName = "Comprobante" Then
                    Dim f = Function(s As String) x.Descendants.First(Function(e) e.Name.LocalName = s)
                    lista.Add(New SAT_Registro With {.Archivo = sArchivo, .UUID = f("TimbreFiscalDigital").Attribute("UUID").Value,
                              .RfcEmisor = f("Emisor").Attribute("Rfc").Value, .RfcReceptor = f("Receptor").Attribute("Rfc").Value,
                              .Total = Val(x.Attribute("Total").Value), .Fecha = Date.Parse(x.Attribute("Fecha").Value, Globalization.CultureInfo.InvariantCulture)})
                End If
            Catch ex As Exception
                ' Not a CFDI: not on record.
            End Try
        Next
        For Each r In lista : r.Cancelado = cancelados.Contains(r.UUID) : Next
        Return lista
    End Function
End Class

' Stand-in for the SAT's CFDI status web service (web reference wsSAT_ConsultaCFDI,
' ConsultaCFDIService.Consulta). The SAT's server can't be had: the answer comes from the folder of
' CFDI XML files that stands for the SAT's records (SAT_Registros.vb, setting SAT_Carpeta), looked
' up by the expression's UUID, issuer and receiver RFC and total. Found: "Vigente", or "Cancelado"
' when a cancellation acknowledgement in the folder lists the UUID. Not found: the SAT's answer
' "No Encontrado" / "N - 602: Comprobante no encontrado.".
Namespace wsSAT_ConsultaCFDI

    Public Class Acuse
        Public Property CodigoEstatus As String = ""
        Public Property EsCancelable As String = ""
        Public Property Estado As String = ""
        Public Property EstatusCancelacion As String = ""
        Public Property ValidacionEFOS As String = ""
    End Class

    Public Class ConsultaCFDIService
        Implements IDisposable

        ''' <summary>expresionImpresa: "?re=RFC&amp;rr=RFC&amp;tt=total&amp;id=UUID".</summary>
        Public Function Consulta(expresionImpresa As String) As Acuse
            Dim p = System.Web.HttpUtility.ParseQueryString(If(expresionImpresa, "").TrimStart("?"c))
            Dim r = SAT_Registro.Leer().FirstOrDefault(Function(c) String.Equals(c.UUID, Trim(p("id")), StringComparison.OrdinalIgnoreCase) _
                        AndAlso String.Equals(c.RfcEmisor, Trim(p("re")), StringComparison.OrdinalIgnoreCase) _
                        AndAlso String.Equals(c.RfcReceptor, Trim(p("rr")), StringComparison.OrdinalIgnoreCase) _
                        AndAlso Math.Abs(c.Total - Val(Replace(p("tt"), ",", ""))) < 0.005)
            If r Is Nothing Then Return New Acuse With {.Estado = "No Encontrado", .CodigoEstatus = "N - 602: Comprobante no encontrado."}
            If r.Cancelado Then
                Return New Acuse With {.Estado = "Cancelado", .CodigoEstatus = "S - Comprobante obtenido satisfactoriamente.",
                                       .EsCancelable = "No cancelable", .EstatusCancelacion = "Cancelado sin aceptación"}
            End If
            Return New Acuse With {.Estado = "Vigente", .CodigoEstatus = "S - Comprobante obtenido satisfactoriamente.",
                                   .EsCancelable = "Cancelable sin aceptación"}
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

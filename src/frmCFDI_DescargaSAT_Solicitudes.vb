''' <summary>
''' Declares a public class with no members of its own here.
''' </summary>
Public Class frmCFDI_DescargaSAT_Solicitudes

End Class

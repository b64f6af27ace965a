''' <summary>
''' Declares the public class frmPol_Compl_Asignar, which holds no members or behavior here.
''' </summary>
Public Class frmPol_Compl_Asignar

End Class

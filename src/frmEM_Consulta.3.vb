Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

End Class

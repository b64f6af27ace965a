Partial Class frmAP_Menu
    Inherits System.Windows.Forms.Form

End Class

Partial Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkCP_ImpCFDI_ManejoDIA2 As System.Windows.Forms.CheckBox
    Friend WithEvents picCP_ImpCFDI_ManejoDIA3 As System.Windows.Forms.PictureBox
    Friend WithEvents picCP_ImpCFDI_ManejoDIA2 As System.Windows.Forms.PictureBox
    Friend WithEvents picCP_ImpCFDI_ManejoDIA1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkCP_ImpCFDI_ManejoPV As System.Windows.Forms.CheckBox
    Friend WithEvents chkCP_ImpCFDI_ManejoDIA1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbCta_Ingresos2 As System.Windows.Forms.ComboBox
    Friend WithEvents txCta_Ingresos2 As System.Windows.Forms.TextBox
    Friend WithEvents cbCta_Ingresos1 As System.Windows.Forms.ComboBox
    Friend WithEvents txCta_Ingresos1 As System.Windows.Forms.TextBox
    Friend WithEvents lbCta_Ingresos As System.Windows.Forms.Label
    Friend WithEvents chkCP_ImpCFDI_Banco_x_Mov As System.Windows.Forms.CheckBox
    Friend WithEvents cbCP_Nom_IVA_TP As System.Windows.Forms.ComboBox
    Friend WithEvents cbCP_Nom_IVA_TR As System.Windows.Forms.ComboBox
    Friend WithEvents txCP_Nom_IVA_TP As System.Windows.Forms.TextBox
    Friend WithEvents txCP_Nom_IVA_TR As System.Windows.Forms.TextBox
    Friend WithEvents cbCP_Num_IVA_TP As System.Windows.Forms.ComboBox
    Friend WithEvents cbCP_Num_IVA_TR As System.Windows.Forms.ComboBox
    Friend WithEvents txCP_Num_IVA_TP As System.Windows.Forms.TextBox
    Friend WithEvents lbCP_Num_IVA_TP As System.Windows.Forms.Label
    Friend WithEvents txCP_Num_IVA_TR As System.Windows.Forms.TextBox
    Friend WithEvents lbCP_Num_IVA_TR As System.Windows.Forms.Label
    Friend WithEvents cbCP_Nom_IVA_AP As System.Windows.Forms.ComboBox
    Friend WithEvents cbCP_Nom_IVA_AC As System.Windows.Forms.ComboBox
    Friend WithEvents txCP_Nom_IVA_AP As System.Windows.Forms.TextBox
    Friend WithEvents txCP_Nom_IVA_AC As System.Windows.Forms.TextBox
    Friend WithEvents cbCP_Num_IVA_AP As System.Windows.Forms.ComboBox
    Friend WithEvents cbCP_Num_IVA_AC As System.Windows.Forms.ComboBox
    Friend WithEvents txCP_Num_IVA_AP As System.Windows.Forms.TextBox
End Class

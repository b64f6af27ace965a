Partial Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    Friend WithEvents txCC_CarBloq11 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq11 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq10 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq10 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq9 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq9 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq8 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq8 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq7 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq7 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq6 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq6 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq20 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq20 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq19 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq19 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq18 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq18 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq17 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq17 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq16 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq16 As System.Windows.Forms.Label
    Friend WithEvents chkCC_FormatoMostarSubCta As System.Windows.Forms.CheckBox
    Friend WithEvents chkCC_FormatoRelleno As System.Windows.Forms.CheckBox
    Friend WithEvents txCC_CantCuentas As System.Windows.Forms.TextBox
    Friend WithEvents lbCantCuentas As System.Windows.Forms.Label
    Friend WithEvents cmdCargarCatalogo1 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cmdCargarCatalogo2 As System.Windows.Forms.Button
    Friend WithEvents txEM_Ubic As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_Ubic As System.Windows.Forms.Label
    Friend WithEvents tp4 As System.Windows.Forms.TabPage
    Friend WithEvents panCP As System.Windows.Forms.Panel
    Friend WithEvents cbCP_TipoPolPred As System.Windows.Forms.ComboBox
    Friend WithEvents txCP_TipoPolPred As System.Windows.Forms.TextBox
    Friend WithEvents lbCP_TipoPolPred As System.Windows.Forms.Label
    Friend WithEvents cmdEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tp5 As System.Windows.Forms.TabPage
    Friend WithEvents panCP_CFDI As System.Windows.Forms.Panel
    Friend WithEvents chkCP_ImpCFDI_ManejoDIA3 As System.Windows.Forms.CheckBox
End Class

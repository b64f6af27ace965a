Partial Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    Friend WithEvents lbCC_ManejoBloq As System.Windows.Forms.Label
    Friend WithEvents txCC_Bloq As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_Bloq As System.Windows.Forms.Label
    Friend WithEvents txCC_Formato As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_Formato As System.Windows.Forms.Label
    Friend WithEvents cmdCC_CarBloq1 As System.Windows.Forms.Button
    Friend WithEvents chlCC_ManejoBloq As System.Windows.Forms.CheckedListBox
    Friend WithEvents txCC_ManejoBloq As System.Windows.Forms.TextBox
    Friend WithEvents chlCC_TipoCar As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmdCC_ManejoBloq1 As System.Windows.Forms.Button
    Friend WithEvents cmdCC_Ayuda As System.Windows.Forms.Button
    Friend WithEvents chkCC_Config As System.Windows.Forms.CheckBox
    Friend WithEvents cbCC_ManejoBloq As System.Windows.Forms.ComboBox
    Friend WithEvents cbCC_Formato As System.Windows.Forms.ComboBox
    Friend WithEvents cmdCC_CarBloq2 As System.Windows.Forms.Button
    Friend WithEvents cmdCC_ManejoBloq2 As System.Windows.Forms.Button
    Friend WithEvents panCC_CarBloq As System.Windows.Forms.Panel
    Friend WithEvents txCC_CarBloq5 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq5 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq4 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq4 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq3 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq3 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq2 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq2 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq1 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq1 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq15 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq15 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq14 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq14 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq13 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq13 As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq12 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq12 As System.Windows.Forms.Label
End Class

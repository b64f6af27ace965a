Partial Class frmCC_Consulta
    Inherits System.Windows.Forms.Form

    Friend WithEvents cbCC_CASAT1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCC_SubCta2 As System.Windows.Forms.ComboBox
    Friend WithEvents txCC_Alta As System.Windows.Forms.TextBox
    Friend WithEvents cbCC_Nom As System.Windows.Forms.ComboBox
    Friend WithEvents cbCC_Num As System.Windows.Forms.ComboBox
    Friend WithEvents cbCC_ManejoReportes As System.Windows.Forms.ComboBox
    Friend WithEvents txCC_ManejoReportes As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_ManejoReportes As System.Windows.Forms.Label
    Friend WithEvents lbCC_Formato As Windows.Forms.Label
    Friend WithEvents cbCC_CtaEspecial1 As Windows.Forms.ComboBox
    Friend WithEvents txCC_CtaEspecial As Windows.Forms.TextBox
    Friend WithEvents lbCC_CtaEspecial As Windows.Forms.Label
    Friend WithEvents chkCC_CtaEspecial As Windows.Forms.CheckBox
    Friend WithEvents cbCC_CtaEspecial2 As Windows.Forms.ComboBox
    Friend WithEvents cmdNuevo2 As System.Windows.Forms.Button
    Friend WithEvents cmdNiveles As System.Windows.Forms.ToolStripButton
    Friend WithEvents tvNiveles As System.Windows.Forms.TreeView
    Friend WithEvents panNiveles As System.Windows.Forms.Panel
    Friend WithEvents lbNiveles As System.Windows.Forms.Label
    Friend WithEvents panCL_PV As System.Windows.Forms.Panel
    Friend WithEvents cbCtaAsoc2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCtaAsoc1 As System.Windows.Forms.ComboBox
    Friend WithEvents txCtaAsoc2 As System.Windows.Forms.TextBox
    Friend WithEvents txCtaAsoc1 As System.Windows.Forms.TextBox
    Friend WithEvents lbCtaAsoc As System.Windows.Forms.Label
    Friend WithEvents txRFC As System.Windows.Forms.TextBox
    Friend WithEvents lbRFC As System.Windows.Forms.Label
    Friend WithEvents lbCL_PV As System.Windows.Forms.Label
    Friend WithEvents panBAN As System.Windows.Forms.Panel
    Friend WithEvents cbBAN_Datos2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbBAN_Datos1 As System.Windows.Forms.ComboBox
    Friend WithEvents txBAN_Datos2 As System.Windows.Forms.TextBox
    Friend WithEvents txBAN_NumCta As System.Windows.Forms.TextBox
    Friend WithEvents lbBAN_NumCta As System.Windows.Forms.Label
    Friend WithEvents txBAN_Datos1 As System.Windows.Forms.TextBox
    Friend WithEvents lbBAN_Datos As System.Windows.Forms.Label
    Friend WithEvents lbBAN As System.Windows.Forms.Label

End Class

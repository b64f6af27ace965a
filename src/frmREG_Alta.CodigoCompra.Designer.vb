Partial Class frmREG_Alta
    Inherits System.Windows.Forms.Form

    Friend WithEvents txFA_FechaPago As System.Windows.Forms.TextBox
    Friend WithEvents lbFA_FormaDePago As System.Windows.Forms.Label
    Friend WithEvents panelCodigo As System.Windows.Forms.Panel
    Friend WithEvents lbCodSol As System.Windows.Forms.Label
    Friend WithEvents txCodSol As System.Windows.Forms.TextBox
    Friend WithEvents txCodAuto1 As System.Windows.Forms.TextBox
    Friend WithEvents lbCodAuto0 As System.Windows.Forms.Label
    Friend WithEvents lbCodAuto1 As System.Windows.Forms.Label
    Friend WithEvents lbCodAuto4 As System.Windows.Forms.Label
    Friend WithEvents txCodAuto4 As System.Windows.Forms.TextBox
    Friend WithEvents lbCodAuto3 As System.Windows.Forms.Label
    Friend WithEvents txCodAuto3 As System.Windows.Forms.TextBox
    Friend WithEvents lbCodAuto2 As System.Windows.Forms.Label
    Friend WithEvents txCodAuto2 As System.Windows.Forms.TextBox
    Friend WithEvents txCodAuto5 As System.Windows.Forms.TextBox
    Friend WithEvents txSol_NoInt As System.Windows.Forms.TextBox
    Friend WithEvents lbSol_NoInt As System.Windows.Forms.Label
    Friend WithEvents txSol_Mun As System.Windows.Forms.TextBox
    Friend WithEvents lbSol_Mun As System.Windows.Forms.Label
    Friend WithEvents txSol_NoExt As System.Windows.Forms.TextBox
    Friend WithEvents lbSol_NoExt As System.Windows.Forms.Label
    Friend WithEvents txSol_Giro As System.Windows.Forms.TextBox
    Friend WithEvents lbSol_Giro As System.Windows.Forms.Label
    Friend WithEvents cbFA_FormaDePago As System.Windows.Forms.ComboBox
    Friend WithEvents lbFA_FechaPago As System.Windows.Forms.Label
    Friend WithEvents lbFA_NoFact As System.Windows.Forms.Label
    Friend WithEvents txFA_NoFact As System.Windows.Forms.TextBox
    Friend WithEvents lbFA_Importe As System.Windows.Forms.Label
    Friend WithEvents txFA_Importe As System.Windows.Forms.TextBox
    Friend WithEvents cmdBuscarDeposito As System.Windows.Forms.Button
    Friend WithEvents lbArchivoDeposito As System.Windows.Forms.Label
    Friend WithEvents txArchivoDeposito As System.Windows.Forms.TextBox
    Friend WithEvents cmdDesp2 As System.Windows.Forms.Button
    Friend WithEvents cmdDesp3 As System.Windows.Forms.Button
    Friend WithEvents panelImagen As System.Windows.Forms.Panel
    Friend WithEvents picDepo As System.Windows.Forms.PictureBox
    Friend WithEvents lbVer As System.Windows.Forms.Label
    Friend WithEvents cmdAcercaDe As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbSysOp As Windows.Forms.Label
    Friend WithEvents lbCodServidor As Windows.Forms.Label
    Friend WithEvents panTipoInstalacion As Windows.Forms.Panel
    Friend WithEvents lbVerificacionAcceso As Windows.Forms.Label
    Friend WithEvents txVerificacionAcceso As Windows.Forms.TextBox
End Class

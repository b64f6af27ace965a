Partial Class frmCC_Consulta
    Inherits System.Windows.Forms.Form

    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdDeshacer As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdModificar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdNuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents panCC As System.Windows.Forms.Panel
    Friend WithEvents txCC_CASAT1 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CASAT As System.Windows.Forms.Label
    Friend WithEvents txCC_Nivel As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_Nivel As System.Windows.Forms.Label
    Friend WithEvents txCC_AD As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_AD As System.Windows.Forms.Label
    Friend WithEvents txCC_SubCta2 As System.Windows.Forms.TextBox
    Friend WithEvents txCC_SubCta1 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_SubCta As System.Windows.Forms.Label
    Friend WithEvents txCC_TipoCta As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_TipoCta As System.Windows.Forms.Label
    Friend WithEvents txCC_Nom As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_Nom As System.Windows.Forms.Label
    Friend WithEvents txCC_Num As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_Num As System.Windows.Forms.Label
    Friend WithEvents txCC_CASAT2 As System.Windows.Forms.TextBox
    Friend WithEvents txCC_ID As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_ID As System.Windows.Forms.Label
    Friend WithEvents lbCC_Alta As System.Windows.Forms.Label
    Friend WithEvents dtCC_Alta As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbNuevo As System.Windows.Forms.Label
    Friend WithEvents cbCC_AD As System.Windows.Forms.ComboBox
    Friend WithEvents cbCC_SubCta1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCC_TipoCta As System.Windows.Forms.ComboBox
    Friend WithEvents cbCC_CASAT2 As System.Windows.Forms.ComboBox
End Class

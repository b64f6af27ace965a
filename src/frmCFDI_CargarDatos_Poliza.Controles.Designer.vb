Partial Class frmCFDI_CargarDatos_Poliza
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdXML As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdDeshacer As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbTipoPoliza As System.Windows.Forms.Label
    Friend WithEvents txTipoPoliza As System.Windows.Forms.TextBox
    Friend WithEvents panPoliza As System.Windows.Forms.Panel
    Friend WithEvents grdCFDIs As Windows.Forms.DataGridView
    Friend WithEvents chkCtaAsoc2 As Windows.Forms.CheckBox
    Friend WithEvents chkCtaAsoc1 As Windows.Forms.CheckBox
    Friend WithEvents cbPeriodo As Windows.Forms.ComboBox
    Friend WithEvents lbPeriodo As Windows.Forms.Label
    Friend WithEvents chkVerReceptor As Windows.Forms.CheckBox
    Friend WithEvents chkVerEmisor As Windows.Forms.CheckBox
    Friend WithEvents chkMostarTodos As Windows.Forms.CheckBox
    Friend WithEvents cbTipoDocs As Windows.Forms.ComboBox
    Friend WithEvents lbTipoDocs As Windows.Forms.Label
    Friend WithEvents txFechaTermino As Windows.Forms.TextBox
    Friend WithEvents lbFechaTermino As Windows.Forms.Label
    Friend WithEvents txFechaInicio As Windows.Forms.TextBox
    Friend WithEvents lbFechaInicio As Windows.Forms.Label
    Friend WithEvents cbBancoAsoc As Windows.Forms.ComboBox
    Friend WithEvents lbBancoAsoc As Windows.Forms.Label
    Friend WithEvents cbMostrarRFC As Windows.Forms.ComboBox
    Friend WithEvents lbMostrarRFC As Windows.Forms.Label
    Friend WithEvents cmdSelecc_Quitar As Windows.Forms.Button
    Friend WithEvents cmdSelecc_Todos As Windows.Forms.Button
    Friend WithEvents txTipoDocs As Windows.Forms.TextBox
    Friend WithEvents btnVerCFDI As Windows.Forms.ToolStripButton
    Friend WithEvents btnXML As Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As Windows.Forms.ToolStripSeparator
    Friend WithEvents menuVerCFDI As Windows.Forms.ContextMenuStrip
    Friend WithEvents menud_VerCFDI As Windows.Forms.ToolStripMenuItem
    Friend WithEvents menud_VerXML As Windows.Forms.ToolStripMenuItem
End Class

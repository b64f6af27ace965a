Partial Class frmPol_Alta
    Inherits System.Windows.Forms.Form

    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdCopiar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPegar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdCortar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents panPol_Datos As System.Windows.Forms.Panel
    Friend WithEvents lbFecha As System.Windows.Forms.Label
    Friend WithEvents dtFecha As System.Windows.Forms.DateTimePicker
    Friend WithEvents panPol_Grd As System.Windows.Forms.Panel
    Friend WithEvents txNumPoliza As System.Windows.Forms.TextBox
    Friend WithEvents cbTipoPoliza As System.Windows.Forms.ComboBox
    Friend WithEvents lbTipoPoliza As System.Windows.Forms.Label
    Friend WithEvents txConceptoPoliza As System.Windows.Forms.TextBox
    Friend WithEvents lbConceptoPoliza As System.Windows.Forms.Label
    Friend WithEvents grdPoliza As System.Windows.Forms.DataGridView
    Friend WithEvents txID_Poliza As System.Windows.Forms.TextBox
    Friend WithEvents panPol_Totales As System.Windows.Forms.Panel
    Friend WithEvents txDiferencia2 As System.Windows.Forms.TextBox
    Friend WithEvents txDiferencia1 As System.Windows.Forms.TextBox
    Friend WithEvents lbDiferencia As System.Windows.Forms.Label
    Friend WithEvents txTot_Poliza2 As System.Windows.Forms.TextBox
    Friend WithEvents txTot_Poliza1 As System.Windows.Forms.TextBox
    Friend WithEvents lbTot_Poliza As System.Windows.Forms.Label
    Friend WithEvents chkTipoMoneda As System.Windows.Forms.CheckBox
    Friend WithEvents cmdFlujo_Efectivo2 As System.Windows.Forms.Button
    Friend WithEvents panFlujo_Efectivo As System.Windows.Forms.Panel
    Friend WithEvents cbFlujo As System.Windows.Forms.ComboBox
    Friend WithEvents cmdFlujo_Efectivo1 As System.Windows.Forms.Button
    Friend WithEvents panPol_Opc As System.Windows.Forms.Panel
    Friend WithEvents cmdGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ts2 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Elim As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Nuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lbID_Poliza As System.Windows.Forms.Label
    Friend WithEvents lbNumPoliza As System.Windows.Forms.Label
End Class

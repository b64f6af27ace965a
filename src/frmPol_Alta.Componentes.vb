Imports System.IO 'libreria para manejo de archivos
Imports System.Xml
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports ACEserver
Imports ACECliente

Partial Public Class frmPol_Alta
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPol_Alta))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdGuardar2 = New System.Windows.Forms.ToolStripButton()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.tsss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdCopiar = New System.Windows.Forms.ToolStripButton()
        Me.cmdPegar = New System.Windows.Forms.ToolStripButton()
        Me.cmdCortar = New System.Windows.Forms.ToolStripButton()
        Me.tsss2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSAT_Pago = New System.Windows.Forms.ToolStripButton()
        Me.cmdCFDI_Carga = New System.Windows.Forms.ToolStripButton()
        Me.cmdCFDI_Importar = New System.Windows.Forms.ToolStripButton()
        Me.cmdCFDI = New System.Windows.Forms.ToolStripButton()
        Me.cmdPDF = New System.Windows.Forms.ToolStripButton()
        Me.cmdBorrarPoliza = New System.Windows.Forms.ToolStripButton()
        Me.tsss4 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdNuevaCuenta = New System.Windows.Forms.ToolStripButton()
        Me.tsss5 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panPol_Datos = New System.Windows.Forms.Panel()
        Me.chkQuitarCFDIsinMovs = New System.Windows.Forms.CheckBox()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.txPeriodo = New System.Windows.Forms.TextBox()
        Me.txFecha = New System.Windows.Forms.TextBox()
        Me.cmdCambioFecha = New System.Windows.Forms.Button()
        Me.lbID_Poliza = New System.Windows.Forms.Label()
        Me.txID_Poliza = New System.Windows.Forms.TextBox()
        Me.txConceptoPoliza = New System.Windows.Forms.TextBox()
        Me.lbConceptoPoliza = New System.Windows.Forms.Label()
        Me.txNumPoliza = New System.Windows.Forms.TextBox()
        Me.cbTipoPoliza = New System.Windows.Forms.ComboBox()
        Me.lbNumPoliza = New System.Windows.Forms.Label()
        Me.lbTipoPoliza = New System.Windows.Forms.Label()
        Me.dtFecha = New System.Windows.Forms.DateTimePicker()
        Me.lbFecha = New System.Windows.Forms.Label()
        Me.txTipoPoliza = New System.Windows.Forms.TextBox()
        Me.panPol_Grd = New System.Windows.Forms.Panel()
        Me.grdPoliza = New System.Windows.Forms.DataGridView()
        Me.colIdMovPol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIdCta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIdXML = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIdMovCompl_Pago = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNumCuenta = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colNomCuenta = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colConcepto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDebe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHaber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.panPol_Totales = New System.Windows.Forms.Panel()
        Me.lbEstado = New System.Windows.Forms.Label()
        Me.ts2 = New System.Windows.Forms.ToolStrip()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Elim = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Nuevo = New System.Windows.Forms.ToolStripButton()
        Me.tsss3 = New System.Windows.Forms.ToolStripSeparator()
        Me.txDiferencia2 = New System.Windows.Forms.TextBox()
        Me.txDiferencia1 = New System.Windows.Forms.TextBox()
        Me.lbDiferencia = New System.Windows.Forms.Label()
        Me.txTot_Poliza2 = New System.Windows.Forms.TextBox()
        Me.txTot_Poliza1 = New System.Windows.Forms.TextBox()
        Me.lbTot_Poliza = New System.Windows.Forms.Label()
        Me.chkTipoMoneda = New System.Windows.Forms.CheckBox()
        Me.panFlujo_Efectivo = New System.Windows.Forms.Panel()
        Me.cbFlujo = New System.Windows.Forms.ComboBox()
        Me.panPol_Opc = New System.Windows.Forms.Panel()
        Me.cmdFlujo_Efectivo1 = New System.Windows.Forms.Button()
        Me.cmdFlujo_Efectivo2 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.ts1.SuspendLayout()
        Me.panPol_Datos.SuspendLayout()
        Me.panPol_Grd.SuspendLayout()
        CType(Me.grdPoliza, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panPol_Totales.SuspendLayout()
        Me.ts2.SuspendLayout()
        Me.panFlujo_Efectivo.SuspendLayout()
        Me.panPol_Opc.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar2, Me.cmdGuardar, Me.tsss1, Me.cmdCopiar, Me.cmdPegar, Me.cmdCortar, Me.tsss2, Me.cmdSAT_Pago, Me.cmdCFDI_Carga, Me.cmdCFDI_Importar, Me.cmdCFDI, Me.cmdPDF, Me.cmdBorrarPoliza, Me.tsss4, Me.cmdNuevaCuenta, Me.tsss5, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(784, 46)
        Me.ts1.TabIndex = 4
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdGuardar2
        '
        Me.cmdGuardar2.Image = CType(resources.GetObject("cmdGuardar2.Image"), System.Drawing.Image)
        Me.cmdGuardar2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGuardar2.Name = "cmdGuardar2"
        Me.cmdGuardar2.Size = New System.Drawing.Size(180, 43)
        Me.cmdGuardar2.Text = "Guardar y crea Póliza de Egresos"
        Me.cmdGuardar2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdGuardar
        '
        Me.cmdGuardar.Image = CType(resources.GetObject("cmdGuardar.Image"), System.Drawing.Image)
        Me.cmdGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGuardar.Name = "cmdGuardar"
        Me.cmdGuardar.Size = New System.Drawing.Size(53, 43)
        Me.cmdGuardar.Text = "Guardar"
        Me.cmdGuardar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsss1
        '
        Me.tsss1.Name = "tsss1"
        Me.tsss1.Size = New System.Drawing.Size(6, 46)
        '
        'cmdCopiar
        '
        Me.cmdCopiar.Image = CType(resources.GetObject("cmdCopiar.Image"), System.Drawing.Image)
        Me.cmdCopiar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCopiar.Name = "cmdCopiar"
        Me.cmdCopiar.Size = New System.Drawing.Size(46, 43)
        Me.cmdCopiar.Text = "Copiar"
        Me.cmdCopiar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdPegar
        '
        Me.cmdPegar.Image = CType(resources.GetObject("cmdPegar.Image"), System.Drawing.Image)
        Me.cmdPegar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPegar.Name = "cmdPegar"
        Me.cmdPegar.Size = New System.Drawing.Size(41, 43)
        Me.cmdPegar.Text = "Pegar"
        Me.cmdPegar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdCortar
        '
        Me.cmdCortar.Image = CType(resources.GetObject("cmdCortar.Image"), System.Drawing.Image)
        Me.cmdCortar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCortar.Name = "cmdCortar"
        Me.cmdCortar.Size = New System.Drawing.Size(44, 43)
        Me.cmdCortar.Text = "Cortar"
        Me.cmdCortar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsss2
        '
        Me.tsss2.Name = "tsss2"
        Me.tsss2.Size = New System.Drawing.Size(6, 46)
        '
        'cmdSAT_Pago
        '
        Me.cmdSAT_Pago.Image = My.Resources.Resources.Dinero_24
        Me.cmdSAT_Pago.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSAT_Pago.Name = "cmdSAT_Pago"
        Me.cmdSAT_Pago.Size = New System.Drawing.Size(82, 43)
        Me.cmdSAT_Pago.Text = "Detalles Pago"
        Me.cmdSAT_Pago.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdCFDI_Carga
        '
        Me.cmdCFDI_Carga.Image = My.Resources.Resources.cfdi_cons
        Me.cmdCFDI_Carga.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCFDI_Carga.Name = "cmdCFDI_Carga"
        Me.cmdCFDI_Carga.Size = New System.Drawing.Size(155, 43)
        Me.cmdCFDI_Carga.Text = "Elaborar Póliza desde CFDIs"
        Me.cmdCFDI_Carga.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdCFDI_Importar
        '
        Me.cmdCFDI_Importar.Image = My.Resources.Resources.xml
        Me.cmdCFDI_Importar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCFDI_Importar.Name = "cmdCFDI_Importar"
        Me.cmdCFDI_Importar.Size = New System.Drawing.Size(149, 43)
        Me.cmdCFDI_Importar.Text = "Elaborar Póliza desde XML"
        Me.cmdCFDI_Importar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdCFDI
        '
        Me.cmdCFDI.Image = CType(resources.GetObject("cmdCFDI.Image"), System.Drawing.Image)
        Me.cmdCFDI.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCFDI.Name = "cmdCFDI"
        Me.cmdCFDI.Size = New System.Drawing.Size(97, 43)
        Me.cmdCFDI.Text = "CFDIs asignados"
        Me.cmdCFDI.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdCFDI.Visible = False
        '
        'cmdPDF
        '
        Me.cmdPDF.Checked = True
        Me.cmdPDF.CheckOnClick = True
        Me.cmdPDF.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cmdPDF.Image = My.Resources.Resources.PDF_24_Deshab
        Me.cmdPDF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPDF.Name = "cmdPDF"
        Me.cmdPDF.Size = New System.Drawing.Size(76, 43)
        Me.cmdPDF.Text = "Generar PDF"
        Me.cmdPDF.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdBorrarPoliza
        '
        Me.cmdBorrarPoliza.Image = My.Resources.Resources.Borrar
        Me.cmdBorrarPoliza.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdBorrarPoliza.Name = "cmdBorrarPoliza"
        Me.cmdBorrarPoliza.Size = New System.Drawing.Size(77, 43)
        Me.cmdBorrarPoliza.Text = "Borrar Póliza"
        Me.cmdBorrarPoliza.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsss4
        '
        Me.tsss4.Name = "tsss4"
        Me.tsss4.Size = New System.Drawing.Size(6, 46)
        '
        'cmdNuevaCuenta
        '
        Me.cmdNuevaCuenta.Image = My.Resources.Resources.Nuevo_24
        Me.cmdNuevaCuenta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdNuevaCuenta.Name = "cmdNuevaCuenta"
        Me.cmdNuevaCuenta.Size = New System.Drawing.Size(86, 43)
        Me.cmdNuevaCuenta.Text = "Nueva Cuenta"
        Me.cmdNuevaCuenta.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsss5
        '
        Me.tsss5.Name = "tsss5"
        Me.tsss5.Size = New System.Drawing.Size(6, 46)
        '
        'cmdSalir
        '
        Me.cmdSalir.Image = CType(resources.GetObject("cmdSalir.Image"), System.Drawing.Image)
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(51, 43)
        Me.cmdSalir.Text = "   Salir   "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'panPol_Datos
        '
        Me.panPol_Datos.BackColor = System.Drawing.Color.White
        Me.panPol_Datos.Controls.Add(Me.chkQuitarCFDIsinMovs)
        Me.panPol_Datos.Controls.Add(Me.lbPeriodo)
        Me.panPol_Datos.Controls.Add(Me.txPeriodo)
        Me.panPol_Datos.Controls.Add(Me.txFecha)
        Me.panPol_Datos.Controls.Add(Me.cmdCambioFecha)
        Me.panPol_Datos.Controls.Add(Me.lbID_Poliza)
        Me.panPol_Datos.Controls.Add(Me.txID_Poliza)
        Me.panPol_Datos.Controls.Add(Me.txConceptoPoliza)
        Me.panPol_Datos.Controls.Add(Me.lbConceptoPoliza)
        Me.panPol_Datos.Controls.Add(Me.txNumPoliza)
        Me.panPol_Datos.Controls.Add(Me.cbTipoPoliza)
        Me.panPol_Datos.Controls.Add(Me.lbNumPoliza)
        Me.panPol_Datos.Controls.Add(Me.lbTipoPoliza)
        Me.panPol_Datos.Controls.Add(Me.dtFecha)
        Me.panPol_Datos.Controls.Add(Me.lbFecha)
        Me.panPol_Datos.Controls.Add(Me.txTipoPoliza)
        Me.panPol_Datos.Location = New System.Drawing.Point(0, 50)
        Me.panPol_Datos.Name = "panPol_Datos"
        Me.panPol_Datos.Size = New System.Drawing.Size(760, 96)
        Me.panPol_Datos.TabIndex = 0
        '
        'chkQuitarCFDIsinMovs
        '
        Me.chkQuitarCFDIsinMovs.AutoSize = True
        Me.chkQuitarCFDIsinMovs.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkQuitarCFDIsinMovs.Location = New System.Drawing.Point(227, 36)
        Me.chkQuitarCFDIsinMovs.Name = "chkQuitarCFDIsinMovs"
        Me.chkQuitarCFDIsinMovs.Size = New System.Drawing.Size(200, 18)
        Me.chkQuitarCFDIsinMovs.TabIndex = 13
        Me.chkQuitarCFDIsinMovs.TabStop = False
        Me.chkQuitarCFDIsinMovs.Text = "No relacionar CFDIs sin movimientos"
        Me.chkQuitarCFDIsinMovs.UseVisualStyleBackColor = True
        Me.chkQuitarCFDIsinMovs.Visible = False
        '
        'lbPeriodo
        '
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(40, 33)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(60, 15)
        Me.lbPeriodo.TabIndex = 8
        Me.lbPeriodo.Text = "Período"
        Me.lbPeriodo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txPeriodo
        '
        Me.txPeriodo.BackColor = System.Drawing.Color.AliceBlue
        Me.txPeriodo.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPeriodo.Location = New System.Drawing.Point(100, 31)
        Me.txPeriodo.MaxLength = 100
        Me.txPeriodo.Name = "txPeriodo"
        Me.txPeriodo.ReadOnly = True
        Me.txPeriodo.Size = New System.Drawing.Size(120, 23)
        Me.txPeriodo.TabIndex = 9
        '
        'txFecha
        '
        Me.txFecha.BackColor = System.Drawing.Color.White
        Me.txFecha.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFecha.Location = New System.Drawing.Point(433, 32)
        Me.txFecha.MaxLength = 20
        Me.txFecha.Name = "txFecha"
        Me.txFecha.Size = New System.Drawing.Size(149, 23)
        Me.txFecha.TabIndex = 6
        Me.txFecha.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdCambioFecha
        '
        Me.cmdCambioFecha.Image = My.Resources.Resources.Refresh_16
        Me.cmdCambioFecha.Location = New System.Drawing.Point(735, 2)
        Me.cmdCambioFecha.Name = "cmdCambioFecha"
        Me.cmdCambioFecha.Size = New System.Drawing.Size(21, 21)
        Me.cmdCambioFecha.TabIndex = 7
        Me.cmdCambioFecha.TabStop = False
        Me.cmdCambioFecha.UseVisualStyleBackColor = True
        '
        'lbID_Poliza
        '
        Me.lbID_Poliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbID_Poliza.Location = New System.Drawing.Point(588, 31)
        Me.lbID_Poliza.Name = "lbID_Poliza"
        Me.lbID_Poliza.Size = New System.Drawing.Size(31, 15)
        Me.lbID_Poliza.TabIndex = 10
        Me.lbID_Poliza.Text = "ID"
        Me.lbID_Poliza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbID_Poliza.Visible = False
        '
        'txID_Poliza
        '
        Me.txID_Poliza.BackColor = System.Drawing.Color.White
        Me.txID_Poliza.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txID_Poliza.Location = New System.Drawing.Point(625, 29)
        Me.txID_Poliza.MaxLength = 100
        Me.txID_Poliza.Name = "txID_Poliza"
        Me.txID_Poliza.ReadOnly = True
        Me.txID_Poliza.Size = New System.Drawing.Size(93, 23)
        Me.txID_Poliza.TabIndex = 11
        Me.txID_Poliza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txID_Poliza.Visible = False
        '
        'txConceptoPoliza
        '
        Me.txConceptoPoliza.BackColor = System.Drawing.Color.White
        Me.txConceptoPoliza.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txConceptoPoliza.Location = New System.Drawing.Point(100, 57)
        Me.txConceptoPoliza.MaxLength = 250
        Me.txConceptoPoliza.Multiline = True
        Me.txConceptoPoliza.Name = "txConceptoPoliza"
        Me.txConceptoPoliza.Size = New System.Drawing.Size(627, 37)
        Me.txConceptoPoliza.TabIndex = 13
        '
        'lbConceptoPoliza
        '
        Me.lbConceptoPoliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbConceptoPoliza.Location = New System.Drawing.Point(10, 57)
        Me.lbConceptoPoliza.Name = "lbConceptoPoliza"
        Me.lbConceptoPoliza.Size = New System.Drawing.Size(68, 15)
        Me.lbConceptoPoliza.TabIndex = 12
        Me.lbConceptoPoliza.Text = "Concepto"
        Me.lbConceptoPoliza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txNumPoliza
        '
        Me.txNumPoliza.BackColor = System.Drawing.Color.White
        Me.txNumPoliza.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNumPoliza.Location = New System.Drawing.Point(370, 3)
        Me.txNumPoliza.MaxLength = 24
        Me.txNumPoliza.Name = "txNumPoliza"
        Me.txNumPoliza.Size = New System.Drawing.Size(110, 23)
        Me.txNumPoliza.TabIndex = 3
        Me.txNumPoliza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbTipoPoliza
        '
        Me.cbTipoPoliza.FormattingEnabled = True
        Me.cbTipoPoliza.Items.AddRange(New Object() {"Ingreso", "Egreso", "Diario", "Orden", "Estadística"})
        Me.cbTipoPoliza.Location = New System.Drawing.Point(100, 4)
        Me.cbTipoPoliza.Name = "cbTipoPoliza"
        Me.cbTipoPoliza.Size = New System.Drawing.Size(130, 21)
        Me.cbTipoPoliza.TabIndex = 1
        '
        'lbNumPoliza
        '
        Me.lbNumPoliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbNumPoliza.Location = New System.Drawing.Point(250, 6)
        Me.lbNumPoliza.Name = "lbNumPoliza"
        Me.lbNumPoliza.Size = New System.Drawing.Size(120, 15)
        Me.lbNumPoliza.TabIndex = 2
        Me.lbNumPoliza.Text = "Número de la Póliza"
        Me.lbNumPoliza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbTipoPoliza
        '
        Me.lbTipoPoliza.BackColor = System.Drawing.Color.White
        Me.lbTipoPoliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbTipoPoliza.Location = New System.Drawing.Point(10, 6)
        Me.lbTipoPoliza.Name = "lbTipoPoliza"
        Me.lbTipoPoliza.Size = New System.Drawing.Size(90, 15)
        Me.lbTipoPoliza.TabIndex = 0
        Me.lbTipoPoliza.Text = "Tipo de Póliza"
        Me.lbTipoPoliza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtFecha
        '
        Me.dtFecha.CustomFormat = "dd 'de' MMMM' de 'yyyy"
        Me.dtFecha.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtFecha.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtFecha.Location = New System.Drawing.Point(550, 3)
        Me.dtFecha.Name = "dtFecha"
        Me.dtFecha.Size = New System.Drawing.Size(185, 21)
        Me.dtFecha.TabIndex = 5
        Me.dtFecha.Value = New Date(2021, 9, 28, 0, 0, 0, 0)
        '
        'lbFecha
        '
        Me.lbFecha.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFecha.Location = New System.Drawing.Point(500, 6)
        Me.lbFecha.Name = "lbFecha"
        Me.lbFecha.Size = New System.Drawing.Size(50, 15)
        Me.lbFecha.TabIndex = 4
        Me.lbFecha.Text = "Fecha"
        Me.lbFecha.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txTipoPoliza
        '
        Me.txTipoPoliza.BackColor = System.Drawing.Color.White
        Me.txTipoPoliza.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTipoPoliza.Location = New System.Drawing.Point(114, 4)
        Me.txTipoPoliza.MaxLength = 24
        Me.txTipoPoliza.Name = "txTipoPoliza"
        Me.txTipoPoliza.Size = New System.Drawing.Size(130, 23)
        Me.txTipoPoliza.TabIndex = 2
        Me.txTipoPoliza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'panPol_Grd
        '
        Me.panPol_Grd.Controls.Add(Me.grdPoliza)
        Me.panPol_Grd.Location = New System.Drawing.Point(0, 189)
        Me.panPol_Grd.Name = "panPol_Grd"
        Me.panPol_Grd.Size = New System.Drawing.Size(730, 293)
        Me.panPol_Grd.TabIndex = 1
        '
        'grdPoliza
        '
        Me.grdPoliza.AllowUserToOrderColumns = True
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.grdPoliza.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdPoliza.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdPoliza.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdPoliza.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIdMovPol, Me.colIdCta, Me.colIdXML, Me.colIdMovCompl_Pago, Me.colNumCuenta, Me.colNomCuenta, Me.colConcepto, Me.colDebe, Me.colHaber})
        Me.grdPoliza.Location = New System.Drawing.Point(10, 3)
        Me.grdPoliza.MultiSelect = False
        Me.grdPoliza.Name = "grdPoliza"
        Me.grdPoliza.Size = New System.Drawing.Size(708, 287)
        Me.grdPoliza.TabIndex = 0
        '
        'colIdMovPol
        '
        Me.colIdMovPol.HeaderText = "IdMovPol"
        Me.colIdMovPol.Name = "colIdMovPol"
        Me.colIdMovPol.ReadOnly = True
        Me.colIdMovPol.Visible = False
        Me.colIdMovPol.Width = 5
        '
        'colIdCta
        '
        Me.colIdCta.HeaderText = "IdCta"
        Me.colIdCta.Name = "colIdCta"
        Me.colIdCta.ReadOnly = True
        Me.colIdCta.Visible = False
        Me.colIdCta.Width = 5
        '
        'colIdXML
        '
        Me.colIdXML.HeaderText = "IdXML"
        Me.colIdXML.Name = "colIdXML"
        Me.colIdXML.ReadOnly = True
        Me.colIdXML.Visible = False
        Me.colIdXML.Width = 5
        '
        'colIdMovCompl_Pago
        '
        Me.colIdMovCompl_Pago.HeaderText = "IdMovCompl_Pago"
        Me.colIdMovCompl_Pago.Name = "colIdMovCompl_Pago"
        Me.colIdMovCompl_Pago.ReadOnly = True
        Me.colIdMovCompl_Pago.Visible = False
        '
        'colNumCuenta
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.colNumCuenta.DefaultCellStyle = DataGridViewCellStyle3
        Me.colNumCuenta.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colNumCuenta.HeaderText = "Número de Cuenta"
        Me.colNumCuenta.MaxDropDownItems = 10
        Me.colNumCuenta.MinimumWidth = 50
        Me.colNumCuenta.Name = "colNumCuenta"
        Me.colNumCuenta.Width = 110
        '
        'colNomCuenta
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.colNomCuenta.DefaultCellStyle = DataGridViewCellStyle4
        Me.colNomCuenta.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colNomCuenta.HeaderText = "Nombre de la Cuenta"
        Me.colNomCuenta.MaxDropDownItems = 10
        Me.colNomCuenta.MinimumWidth = 100
        Me.colNomCuenta.Name = "colNomCuenta"
        Me.colNomCuenta.Width = 170
        '
        'colConcepto
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.colConcepto.DefaultCellStyle = DataGridViewCellStyle5
        Me.colConcepto.HeaderText = "Concepto / Referencia"
        Me.colConcepto.MaxInputLength = 250
        Me.colConcepto.MinimumWidth = 50
        Me.colConcepto.Name = "colConcepto"
        Me.colConcepto.Width = 200
        '
        'colDebe
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.Format = "N2"
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        Me.colDebe.DefaultCellStyle = DataGridViewCellStyle6
        Me.colDebe.HeaderText = "Debe"
        Me.colDebe.MaxInputLength = 250
        Me.colDebe.MinimumWidth = 50
        Me.colDebe.Name = "colDebe"
        Me.colDebe.ToolTipText = "Registro de las Cuentas Deudoras"
        Me.colDebe.Width = 90
        '
        'colHaber
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.Format = "N2"
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        Me.colHaber.DefaultCellStyle = DataGridViewCellStyle7
        Me.colHaber.HeaderText = "Haber"
        Me.colHaber.MaxInputLength = 250
        Me.colHaber.MinimumWidth = 50
        Me.colHaber.Name = "colHaber"
        Me.colHaber.ToolTipText = "Registro de las cuentas acreedoras"
        Me.colHaber.Width = 90
        '
        'panPol_Totales
        '
        Me.panPol_Totales.BackColor = System.Drawing.SystemColors.Control
        Me.panPol_Totales.Controls.Add(Me.lbEstado)
        Me.panPol_Totales.Controls.Add(Me.ts2)
        Me.panPol_Totales.Controls.Add(Me.txDiferencia2)
        Me.panPol_Totales.Controls.Add(Me.txDiferencia1)
        Me.panPol_Totales.Controls.Add(Me.lbDiferencia)
        Me.panPol_Totales.Controls.Add(Me.txTot_Poliza2)
        Me.panPol_Totales.Controls.Add(Me.txTot_Poliza1)
        Me.panPol_Totales.Controls.Add(Me.lbTot_Poliza)
        Me.panPol_Totales.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panPol_Totales.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panPol_Totales.Location = New System.Drawing.Point(0, 486)
        Me.panPol_Totales.Name = "panPol_Totales"
        Me.panPol_Totales.Size = New System.Drawing.Size(784, 55)
        Me.panPol_Totales.TabIndex = 2
        '
        'lbEstado
        '
        Me.lbEstado.AutoSize = True
        Me.lbEstado.BackColor = System.Drawing.Color.White
        Me.lbEstado.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.lbEstado.ForeColor = System.Drawing.Color.Black
        Me.lbEstado.Location = New System.Drawing.Point(385, 28)
        Me.lbEstado.Name = "lbEstado"
        Me.lbEstado.Size = New System.Drawing.Size(46, 14)
        Me.lbEstado.TabIndex = 8
        Me.lbEstado.Text = "Elaboró:"
        Me.lbEstado.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'ts2
        '
        Me.ts2.BackColor = System.Drawing.SystemColors.Control
        Me.ts2.Dock = System.Windows.Forms.DockStyle.None
        Me.ts2.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.cmdMov_Elim, Me.cmdMov_Nuevo, Me.tsss3})
        Me.ts2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ts2.Location = New System.Drawing.Point(5, 5)
        Me.ts2.Name = "ts2"
        Me.ts2.Size = New System.Drawing.Size(358, 46)
        Me.ts2.TabIndex = 1
        Me.ts2.Text = "ToolStrip1"
        '
        'cmdMov_Primero
        '
        Me.cmdMov_Primero.Image = My.Resources.Resources.Primero
        Me.cmdMov_Primero.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Primero.Name = "cmdMov_Primero"
        Me.cmdMov_Primero.Size = New System.Drawing.Size(55, 43)
        Me.cmdMov_Primero.Text = " Primera"
        Me.cmdMov_Primero.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Primero.ToolTipText = "Ir primer concepto"
        '
        'cmdMov_Anterior
        '
        Me.cmdMov_Anterior.Image = My.Resources.Resources.Anterior
        Me.cmdMov_Anterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Anterior.Name = "cmdMov_Anterior"
        Me.cmdMov_Anterior.Size = New System.Drawing.Size(60, 43)
        Me.cmdMov_Anterior.Text = " Anterior "
        Me.cmdMov_Anterior.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Anterior.ToolTipText = "Ir concepto anterior"
        '
        'cmdMov_Siguiente
        '
        Me.cmdMov_Siguiente.Image = My.Resources.Resources.Siguiente
        Me.cmdMov_Siguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Siguiente.Name = "cmdMov_Siguiente"
        Me.cmdMov_Siguiente.Size = New System.Drawing.Size(60, 43)
        Me.cmdMov_Siguiente.Text = "Siguiente"
        Me.cmdMov_Siguiente.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Siguiente.ToolTipText = "Ir movimiento siguiente"
        '
        'cmdMov_Ultimo
        '
        Me.cmdMov_Ultimo.Image = My.Resources.Resources.Ultimo
        Me.cmdMov_Ultimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Ultimo.Name = "cmdMov_Ultimo"
        Me.cmdMov_Ultimo.Size = New System.Drawing.Size(58, 43)
        Me.cmdMov_Ultimo.Text = "  Ultima  "
        Me.cmdMov_Ultimo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Ultimo.ToolTipText = "Ir ultimo movimiento"
        '
        'cmdMov_Elim
        '
        Me.cmdMov_Elim.Image = CType(resources.GetObject("cmdMov_Elim.Image"), System.Drawing.Image)
        Me.cmdMov_Elim.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Elim.Name = "cmdMov_Elim"
        Me.cmdMov_Elim.Size = New System.Drawing.Size(54, 43)
        Me.cmdMov_Elim.Text = "Eliminar"
        Me.cmdMov_Elim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Elim.ToolTipText = "Elimina concepto seleccionado"
        '
        'cmdMov_Nuevo
        '
        Me.cmdMov_Nuevo.Image = CType(resources.GetObject("cmdMov_Nuevo.Image"), System.Drawing.Image)
        Me.cmdMov_Nuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Nuevo.Name = "cmdMov_Nuevo"
        Me.cmdMov_Nuevo.Size = New System.Drawing.Size(53, 43)
        Me.cmdMov_Nuevo.Text = "Agregar"
        Me.cmdMov_Nuevo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Nuevo.ToolTipText = "Agrega un nuevo concepto"
        '
        'tsss3
        '
        Me.tsss3.Name = "tsss3"
        Me.tsss3.Size = New System.Drawing.Size(6, 46)
        '
        'txDiferencia2
        '
        Me.txDiferencia2.BackColor = System.Drawing.Color.AntiqueWhite
        Me.txDiferencia2.Enabled = False
        Me.txDiferencia2.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDiferencia2.Location = New System.Drawing.Point(628, 27)
        Me.txDiferencia2.MaxLength = 100
        Me.txDiferencia2.Name = "txDiferencia2"
        Me.txDiferencia2.ReadOnly = True
        Me.txDiferencia2.Size = New System.Drawing.Size(90, 23)
        Me.txDiferencia2.TabIndex = 0
        Me.txDiferencia2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txDiferencia2.Visible = False
        '
        'txDiferencia1
        '
        Me.txDiferencia1.BackColor = System.Drawing.Color.AntiqueWhite
        Me.txDiferencia1.Enabled = False
        Me.txDiferencia1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDiferencia1.Location = New System.Drawing.Point(537, 27)
        Me.txDiferencia1.MaxLength = 100
        Me.txDiferencia1.Name = "txDiferencia1"
        Me.txDiferencia1.ReadOnly = True
        Me.txDiferencia1.Size = New System.Drawing.Size(90, 23)
        Me.txDiferencia1.TabIndex = 6
        Me.txDiferencia1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txDiferencia1.Visible = False
        '
        'lbDiferencia
        '
        Me.lbDiferencia.BackColor = System.Drawing.Color.Red
        Me.lbDiferencia.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDiferencia.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbDiferencia.Location = New System.Drawing.Point(385, 28)
        Me.lbDiferencia.Name = "lbDiferencia"
        Me.lbDiferencia.Size = New System.Drawing.Size(150, 21)
        Me.lbDiferencia.TabIndex = 5
        Me.lbDiferencia.Text = "DIFERENCIA"
        Me.lbDiferencia.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbDiferencia.Visible = False
        '
        'txTot_Poliza2
        '
        Me.txTot_Poliza2.BackColor = System.Drawing.Color.AliceBlue
        Me.txTot_Poliza2.Enabled = False
        Me.txTot_Poliza2.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTot_Poliza2.Location = New System.Drawing.Point(628, 3)
        Me.txTot_Poliza2.MaxLength = 100
        Me.txTot_Poliza2.Name = "txTot_Poliza2"
        Me.txTot_Poliza2.ReadOnly = True
        Me.txTot_Poliza2.Size = New System.Drawing.Size(90, 23)
        Me.txTot_Poliza2.TabIndex = 4
        Me.txTot_Poliza2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txTot_Poliza1
        '
        Me.txTot_Poliza1.BackColor = System.Drawing.Color.AliceBlue
        Me.txTot_Poliza1.Enabled = False
        Me.txTot_Poliza1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTot_Poliza1.Location = New System.Drawing.Point(537, 3)
        Me.txTot_Poliza1.MaxLength = 100
        Me.txTot_Poliza1.Name = "txTot_Poliza1"
        Me.txTot_Poliza1.ReadOnly = True
        Me.txTot_Poliza1.Size = New System.Drawing.Size(90, 23)
        Me.txTot_Poliza1.TabIndex = 3
        Me.txTot_Poliza1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbTot_Poliza
        '
        Me.lbTot_Poliza.BackColor = System.Drawing.Color.Blue
        Me.lbTot_Poliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTot_Poliza.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbTot_Poliza.Location = New System.Drawing.Point(385, 4)
        Me.lbTot_Poliza.Name = "lbTot_Poliza"
        Me.lbTot_Poliza.Size = New System.Drawing.Size(150, 21)
        Me.lbTot_Poliza.TabIndex = 2
        Me.lbTot_Poliza.Text = "TOTAL DE LA POLIZA"
        Me.lbTot_Poliza.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkTipoMoneda
        '
        Me.chkTipoMoneda.AutoSize = True
        Me.chkTipoMoneda.Location = New System.Drawing.Point(605, 9)
        Me.chkTipoMoneda.Name = "chkTipoMoneda"
        Me.chkTipoMoneda.Size = New System.Drawing.Size(115, 17)
        Me.chkTipoMoneda.TabIndex = 2
        Me.chkTipoMoneda.Text = "Moneda Extranjera"
        Me.chkTipoMoneda.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkTipoMoneda.UseVisualStyleBackColor = True
        '
        'panFlujo_Efectivo
        '
        Me.panFlujo_Efectivo.Controls.Add(Me.cbFlujo)
        Me.panFlujo_Efectivo.Location = New System.Drawing.Point(26, 5)
        Me.panFlujo_Efectivo.Name = "panFlujo_Efectivo"
        Me.panFlujo_Efectivo.Size = New System.Drawing.Size(287, 24)
        Me.panFlujo_Efectivo.TabIndex = 34
        '
        'cbFlujo
        '
        Me.cbFlujo.FormattingEnabled = True
        Me.cbFlujo.Items.AddRange(New Object() {"Moneda Extranjera", "Flujo Efectivo Moneda Extranjera", "Flujo Efectivo con IVA"})
        Me.cbFlujo.Location = New System.Drawing.Point(0, 0)
        Me.cbFlujo.Name = "cbFlujo"
        Me.cbFlujo.Size = New System.Drawing.Size(279, 21)
        Me.cbFlujo.TabIndex = 0
        Me.cbFlujo.Text = "Cuenta con Flujo de Efectivo con Moneda Extranjera"
        '
        'panPol_Opc
        '
        Me.panPol_Opc.Controls.Add(Me.cmdFlujo_Efectivo1)
        Me.panPol_Opc.Controls.Add(Me.panFlujo_Efectivo)
        Me.panPol_Opc.Controls.Add(Me.cmdFlujo_Efectivo2)
        Me.panPol_Opc.Controls.Add(Me.chkTipoMoneda)
        Me.panPol_Opc.Location = New System.Drawing.Point(0, 148)
        Me.panPol_Opc.Name = "panPol_Opc"
        Me.panPol_Opc.Size = New System.Drawing.Size(730, 35)
        Me.panPol_Opc.TabIndex = 3
        '
        'cmdFlujo_Efectivo1
        '
        Me.cmdFlujo_Efectivo1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFlujo_Efectivo1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdFlujo_Efectivo1.Image = CType(resources.GetObject("cmdFlujo_Efectivo1.Image"), System.Drawing.Image)
        Me.cmdFlujo_Efectivo1.Location = New System.Drawing.Point(5, 6)
        Me.cmdFlujo_Efectivo1.Name = "cmdFlujo_Efectivo1"
        Me.cmdFlujo_Efectivo1.Size = New System.Drawing.Size(20, 20)
        Me.cmdFlujo_Efectivo1.TabIndex = 0
        Me.cmdFlujo_Efectivo1.UseVisualStyleBackColor = False
        '
        'cmdFlujo_Efectivo2
        '
        Me.cmdFlujo_Efectivo2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFlujo_Efectivo2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdFlujo_Efectivo2.Image = CType(resources.GetObject("cmdFlujo_Efectivo2.Image"), System.Drawing.Image)
        Me.cmdFlujo_Efectivo2.Location = New System.Drawing.Point(5, 6)
        Me.cmdFlujo_Efectivo2.Name = "cmdFlujo_Efectivo2"
        Me.cmdFlujo_Efectivo2.Size = New System.Drawing.Size(20, 20)
        Me.cmdFlujo_Efectivo2.TabIndex = 36
        Me.cmdFlujo_Efectivo2.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'Timer2
        '
        Me.Timer2.Interval = 1
        '
        'Timer3
        '
        Me.Timer3.Interval = 1
        '
        'Timer4
        '
        Me.Timer4.Interval = 1
        '
        'frmPol_Alta
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(784, 541)
        Me.Controls.Add(Me.panPol_Totales)
        Me.Controls.Add(Me.panPol_Opc)
        Me.Controls.Add(Me.panPol_Grd)
        Me.Controls.Add(Me.panPol_Datos)
        Me.Controls.Add(Me.ts1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(780, 580)
        Me.Name = "frmPol_Alta"
        Me.Text = "Creación de Pólizas"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.panPol_Datos.ResumeLayout(False)
        Me.panPol_Datos.PerformLayout()
        Me.panPol_Grd.ResumeLayout(False)
        CType(Me.grdPoliza, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panPol_Totales.ResumeLayout(False)
        Me.panPol_Totales.PerformLayout()
        Me.ts2.ResumeLayout(False)
        Me.ts2.PerformLayout()
        Me.panFlujo_Efectivo.ResumeLayout(False)
        Me.panPol_Opc.ResumeLayout(False)
        Me.panPol_Opc.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCFDIs_Listado
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCFDIs_Listado))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnXML = New System.Windows.Forms.ToolStripButton()
        Me.btnVerCFDI = New System.Windows.Forms.ToolStripButton()
        Me.btnCFDI_Estado = New System.Windows.Forms.ToolStripButton()
        Me.cmdCFDI_Agregar = New System.Windows.Forms.ToolStripButton()
        Me.cmdXML = New System.Windows.Forms.ToolStripButton()
        Me.tsssss2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdCopiar = New System.Windows.Forms.ToolStripButton()
        Me.tsss3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdExpExcel = New System.Windows.Forms.ToolStripButton()
        Me.cmdPDF = New System.Windows.Forms.ToolStripButton()
        Me.tsss4 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panGrd = New System.Windows.Forms.Panel()
        Me.txUUID = New System.Windows.Forms.TextBox()
        Me.lbUUID = New System.Windows.Forms.Label()
        Me.lbActualizando = New System.Windows.Forms.Label()
        Me.cbMostrarRFC = New System.Windows.Forms.ComboBox()
        Me.lbMostrarRFC = New System.Windows.Forms.Label()
        Me.cbTipoDocs = New System.Windows.Forms.ComboBox()
        Me.lbTipoDocs = New System.Windows.Forms.Label()
        Me.cbPeriodo = New System.Windows.Forms.ComboBox()
        Me.cmdCambioFecha = New System.Windows.Forms.Button()
        Me.dtPeriodo = New System.Windows.Forms.DateTimePicker()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.grdCFDIs = New System.Windows.Forms.DataGridView()
        Me.colMovs = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colTipoCFDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmisor_RFC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmisor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colReceptor_RFC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colReceptor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMonto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMoneda = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEstado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.tmr1 = New System.Windows.Forms.Timer(Me.components)
        Me.tmr2 = New System.Windows.Forms.Timer(Me.components)
        Me.ts1.SuspendLayout()
        Me.panGrd.SuspendLayout()
        CType(Me.grdCFDIs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator2, Me.btnXML, Me.btnVerCFDI, Me.btnCFDI_Estado, Me.cmdCFDI_Agregar, Me.cmdXML, Me.tsssss2, Me.cmdCopiar, Me.tsss3, Me.cmdExpExcel, Me.cmdPDF, Me.tsss4, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(1346, 46)
        Me.ts1.TabIndex = 5
        Me.ts1.Text = "ToolStrip1"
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
        Me.cmdMov_Ultimo.Size = New System.Drawing.Size(46, 43)
        Me.cmdMov_Ultimo.Text = "Última"
        Me.cmdMov_Ultimo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Ultimo.ToolTipText = "Ir ultimo movimiento"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
        '
        'btnXML
        '
        Me.btnXML.Image = My.Resources.Resources.xml
        Me.btnXML.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnXML.Name = "btnXML"
        Me.btnXML.Size = New System.Drawing.Size(64, 43)
        Me.btnXML.Text = "Abrir XML"
        Me.btnXML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnXML.ToolTipText = "Ver datos del CFDI"
        '
        'btnVerCFDI
        '
        Me.btnVerCFDI.Image = My.Resources.Resources.cfdi_ver
        Me.btnVerCFDI.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnVerCFDI.Name = "btnVerCFDI"
        Me.btnVerCFDI.Size = New System.Drawing.Size(55, 43)
        Me.btnVerCFDI.Text = "Ver CFDI"
        Me.btnVerCFDI.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnVerCFDI.ToolTipText = "Ver datos del CFDI"
        '
        'btnCFDI_Estado
        '
        Me.btnCFDI_Estado.Image = My.Resources.Resources.cfdi2
        Me.btnCFDI_Estado.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCFDI_Estado.Name = "btnCFDI_Estado"
        Me.btnCFDI_Estado.Size = New System.Drawing.Size(74, 43)
        Me.btnCFDI_Estado.Text = "Estado CFDI"
        Me.btnCFDI_Estado.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCFDI_Estado.ToolTipText = "Ver datos del CFDI"
        Me.btnCFDI_Estado.Visible = False
        '
        'cmdCFDI_Agregar
        '
        Me.cmdCFDI_Agregar.Image = My.Resources.Resources.Nuevo_24
        Me.cmdCFDI_Agregar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCFDI_Agregar.Name = "cmdCFDI_Agregar"
        Me.cmdCFDI_Agregar.Size = New System.Drawing.Size(118, 43)
        Me.cmdCFDI_Agregar.Text = "Importar desde XML"
        Me.cmdCFDI_Agregar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdXML
        '
        Me.cmdXML.Image = My.Resources.Resources.xml
        Me.cmdXML.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdXML.Name = "cmdXML"
        Me.cmdXML.Size = New System.Drawing.Size(118, 43)
        Me.cmdXML.Text = "Importar desde XML"
        Me.cmdXML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdXML.Visible = False
        '
        'tsssss2
        '
        Me.tsssss2.Name = "tsssss2"
        Me.tsssss2.Size = New System.Drawing.Size(6, 46)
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
        'tsss3
        '
        Me.tsss3.Name = "tsss3"
        Me.tsss3.Size = New System.Drawing.Size(6, 46)
        '
        'cmdExpExcel
        '
        Me.cmdExpExcel.Image = My.Resources.Resources.excel_16
        Me.cmdExpExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdExpExcel.Name = "cmdExpExcel"
        Me.cmdExpExcel.Size = New System.Drawing.Size(92, 43)
        Me.cmdExpExcel.Text = "Exportar a Excel"
        Me.cmdExpExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdPDF
        '
        Me.cmdPDF.Image = My.Resources.Resources.pdf_24
        Me.cmdPDF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPDF.Name = "cmdPDF"
        Me.cmdPDF.Size = New System.Drawing.Size(76, 43)
        Me.cmdPDF.Text = "Generar PDF"
        Me.cmdPDF.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdPDF.Visible = False
        '
        'tsss4
        '
        Me.tsss4.Name = "tsss4"
        Me.tsss4.Size = New System.Drawing.Size(6, 46)
        '
        'cmdSalir
        '
        Me.cmdSalir.Image = My.Resources.Resources.Salir
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(51, 43)
        Me.cmdSalir.Text = "   Salir   "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'panGrd
        '
        Me.panGrd.Controls.Add(Me.txUUID)
        Me.panGrd.Controls.Add(Me.lbUUID)
        Me.panGrd.Controls.Add(Me.lbActualizando)
        Me.panGrd.Controls.Add(Me.cbMostrarRFC)
        Me.panGrd.Controls.Add(Me.lbMostrarRFC)
        Me.panGrd.Controls.Add(Me.cbTipoDocs)
        Me.panGrd.Controls.Add(Me.lbTipoDocs)
        Me.panGrd.Controls.Add(Me.cbPeriodo)
        Me.panGrd.Controls.Add(Me.cmdCambioFecha)
        Me.panGrd.Controls.Add(Me.dtPeriodo)
        Me.panGrd.Controls.Add(Me.lbPeriodo)
        Me.panGrd.Controls.Add(Me.grdCFDIs)
        Me.panGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panGrd.Location = New System.Drawing.Point(0, 46)
        Me.panGrd.Name = "panGrd"
        Me.panGrd.Size = New System.Drawing.Size(1346, 515)
        Me.panGrd.TabIndex = 13
        '
        'txUUID
        '
        Me.txUUID.BackColor = System.Drawing.Color.White
        Me.txUUID.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txUUID.Location = New System.Drawing.Point(980, 14)
        Me.txUUID.MaxLength = 50
        Me.txUUID.Name = "txUUID"
        Me.txUUID.Size = New System.Drawing.Size(219, 21)
        Me.txUUID.TabIndex = 24
        '
        'lbUUID
        '
        Me.lbUUID.AutoSize = True
        Me.lbUUID.BackColor = System.Drawing.Color.White
        Me.lbUUID.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbUUID.Location = New System.Drawing.Point(901, 16)
        Me.lbUUID.Name = "lbUUID"
        Me.lbUUID.Size = New System.Drawing.Size(76, 15)
        Me.lbUUID.TabIndex = 23
        Me.lbUUID.Text = "Buscar CFDI"
        Me.lbUUID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbActualizando
        '
        Me.lbActualizando.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.lbActualizando.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbActualizando.ForeColor = System.Drawing.Color.Blue
        Me.lbActualizando.Location = New System.Drawing.Point(12, 41)
        Me.lbActualizando.Name = "lbActualizando"
        Me.lbActualizando.Size = New System.Drawing.Size(216, 172)
        Me.lbActualizando.TabIndex = 22
        Me.lbActualizando.Text = "Actualizando"
        Me.lbActualizando.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lbActualizando.Visible = False
        '
        'cbMostrarRFC
        '
        Me.cbMostrarRFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbMostrarRFC.FormattingEnabled = True
        Me.cbMostrarRFC.Location = New System.Drawing.Point(738, 14)
        Me.cbMostrarRFC.Name = "cbMostrarRFC"
        Me.cbMostrarRFC.Size = New System.Drawing.Size(145, 23)
        Me.cbMostrarRFC.TabIndex = 21
        '
        'lbMostrarRFC
        '
        Me.lbMostrarRFC.AutoSize = True
        Me.lbMostrarRFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMostrarRFC.Location = New System.Drawing.Point(575, 16)
        Me.lbMostrarRFC.Name = "lbMostrarRFC"
        Me.lbMostrarRFC.Size = New System.Drawing.Size(159, 15)
        Me.lbMostrarRFC.TabIndex = 20
        Me.lbMostrarRFC.Text = "Mostrar CFDIs solo del RFC"
        '
        'cbTipoDocs
        '
        Me.cbTipoDocs.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbTipoDocs.FormattingEnabled = True
        Me.cbTipoDocs.Location = New System.Drawing.Point(138, 12)
        Me.cbTipoDocs.Name = "cbTipoDocs"
        Me.cbTipoDocs.Size = New System.Drawing.Size(186, 23)
        Me.cbTipoDocs.TabIndex = 19
        '
        'lbTipoDocs
        '
        Me.lbTipoDocs.AutoSize = True
        Me.lbTipoDocs.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoDocs.Location = New System.Drawing.Point(10, 16)
        Me.lbTipoDocs.Name = "lbTipoDocs"
        Me.lbTipoDocs.Size = New System.Drawing.Size(123, 15)
        Me.lbTipoDocs.TabIndex = 18
        Me.lbTipoDocs.Text = "Tipo de Documentos"
        '
        'cbPeriodo
        '
        Me.cbPeriodo.FormattingEnabled = True
        Me.cbPeriodo.Location = New System.Drawing.Point(390, 14)
        Me.cbPeriodo.Name = "cbPeriodo"
        Me.cbPeriodo.Size = New System.Drawing.Size(150, 21)
        Me.cbPeriodo.TabIndex = 16
        '
        'cmdCambioFecha
        '
        Me.cmdCambioFecha.Image = My.Resources.Resources.Refresh_16
        Me.cmdCambioFecha.Location = New System.Drawing.Point(542, 14)
        Me.cmdCambioFecha.Name = "cmdCambioFecha"
        Me.cmdCambioFecha.Size = New System.Drawing.Size(21, 21)
        Me.cmdCambioFecha.TabIndex = 17
        Me.cmdCambioFecha.TabStop = False
        Me.cmdCambioFecha.UseVisualStyleBackColor = True
        '
        'dtPeriodo
        '
        Me.dtPeriodo.CustomFormat = "MMMM' de 'yyyy"
        Me.dtPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPeriodo.Location = New System.Drawing.Point(390, 14)
        Me.dtPeriodo.Name = "dtPeriodo"
        Me.dtPeriodo.Size = New System.Drawing.Size(150, 21)
        Me.dtPeriodo.TabIndex = 15
        Me.dtPeriodo.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(335, 16)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(51, 15)
        Me.lbPeriodo.TabIndex = 14
        Me.lbPeriodo.Text = "Período"
        '
        'grdCFDIs
        '
        Me.grdCFDIs.AllowUserToAddRows = False
        Me.grdCFDIs.AllowUserToDeleteRows = False
        Me.grdCFDIs.AllowUserToOrderColumns = True
        Me.grdCFDIs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdCFDIs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCFDIs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colMovs, Me.colTipoCFDI, Me.colUUID, Me.colEmisor_RFC, Me.colEmisor, Me.colReceptor_RFC, Me.colReceptor, Me.colMonto, Me.colMoneda, Me.colEstado})
        Me.grdCFDIs.Location = New System.Drawing.Point(11, 41)
        Me.grdCFDIs.MultiSelect = False
        Me.grdCFDIs.Name = "grdCFDIs"
        Me.grdCFDIs.RowHeadersWidth = 25
        Me.grdCFDIs.Size = New System.Drawing.Size(762, 462)
        Me.grdCFDIs.TabIndex = 13
        '
        'colMovs
        '
        Me.colMovs.FillWeight = 40.0!
        Me.colMovs.HeaderText = "Movs."
        Me.colMovs.Image = CType(resources.GetObject("colMovs.Image"), System.Drawing.Image)
        Me.colMovs.Name = "colMovs"
        Me.colMovs.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colMovs.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colMovs.Width = 40
        '
        'colTipoCFDI
        '
        Me.colTipoCFDI.HeaderText = "Tipo de CFDI"
        Me.colTipoCFDI.MinimumWidth = 100
        Me.colTipoCFDI.Name = "colTipoCFDI"
        Me.colTipoCFDI.ReadOnly = True
        Me.colTipoCFDI.Width = 120
        '
        'colUUID
        '
        Me.colUUID.HeaderText = "Folio Fiscal / UUID"
        Me.colUUID.MinimumWidth = 200
        Me.colUUID.Name = "colUUID"
        Me.colUUID.ReadOnly = True
        Me.colUUID.Width = 235
        '
        'colEmisor_RFC
        '
        Me.colEmisor_RFC.HeaderText = "RFC Emisor"
        Me.colEmisor_RFC.MinimumWidth = 90
        Me.colEmisor_RFC.Name = "colEmisor_RFC"
        Me.colEmisor_RFC.ReadOnly = True
        Me.colEmisor_RFC.Width = 95
        '
        'colEmisor
        '
        Me.colEmisor.HeaderText = "Emisor"
        Me.colEmisor.MinimumWidth = 150
        Me.colEmisor.Name = "colEmisor"
        Me.colEmisor.ReadOnly = True
        Me.colEmisor.Width = 180
        '
        'colReceptor_RFC
        '
        Me.colReceptor_RFC.HeaderText = "RFC Receptor"
        Me.colReceptor_RFC.MinimumWidth = 90
        Me.colReceptor_RFC.Name = "colReceptor_RFC"
        Me.colReceptor_RFC.ReadOnly = True
        Me.colReceptor_RFC.Width = 95
        '
        'colReceptor
        '
        Me.colReceptor.HeaderText = "Receptor"
        Me.colReceptor.MinimumWidth = 150
        Me.colReceptor.Name = "colReceptor"
        Me.colReceptor.ReadOnly = True
        Me.colReceptor.Width = 180
        '
        'colMonto
        '
        Me.colMonto.HeaderText = "Monto"
        Me.colMonto.MinimumWidth = 60
        Me.colMonto.Name = "colMonto"
        Me.colMonto.ReadOnly = True
        Me.colMonto.Width = 75
        '
        'colMoneda
        '
        Me.colMoneda.HeaderText = "Moneda"
        Me.colMoneda.MinimumWidth = 30
        Me.colMoneda.Name = "colMoneda"
        Me.colMoneda.ReadOnly = True
        Me.colMoneda.Width = 150
        '
        'colEstado
        '
        Me.colEstado.HeaderText = "Estado"
        Me.colEstado.MinimumWidth = 50
        Me.colEstado.Name = "colEstado"
        Me.colEstado.Width = 180
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.FillWeight = 40.0!
        Me.DataGridViewImageColumn1.HeaderText = "Movs."
        Me.DataGridViewImageColumn1.Image = CType(resources.GetObject("DataGridViewImageColumn1.Image"), System.Drawing.Image)
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewImageColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewImageColumn1.Width = 40
        '
        'tmr1
        '
        Me.tmr1.Interval = 1
        '
        'tmr2
        '
        Me.tmr2.Interval = 1
        '
        'frmCFDIs_Listado
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1346, 561)
        Me.Controls.Add(Me.panGrd)
        Me.Controls.Add(Me.ts1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCFDIs_Listado"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Listado de CFDIs cargados"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout
        Me.panGrd.ResumeLayout(False)
        Me.panGrd.PerformLayout
        CType(Me.grdCFDIs,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsssss2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdCopiar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdExpExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPDF As System.Windows.Forms.ToolStripButton
    Friend WithEvents panGrd As System.Windows.Forms.Panel
    Friend WithEvents grdCFDIs As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents cmdCFDI_Agregar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tmr1 As System.Windows.Forms.Timer
    Friend WithEvents cbPeriodo As System.Windows.Forms.ComboBox
    Friend WithEvents cmdCambioFecha As System.Windows.Forms.Button
    Friend WithEvents dtPeriodo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbPeriodo As System.Windows.Forms.Label
    Friend WithEvents colMovs As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colTipoCFDI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEmisor_RFC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEmisor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colReceptor_RFC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colReceptor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMonto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMoneda As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEstado As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cbTipoDocs As System.Windows.Forms.ComboBox
    Friend WithEvents lbTipoDocs As System.Windows.Forms.Label
    Friend WithEvents cbMostrarRFC As System.Windows.Forms.ComboBox
    Friend WithEvents lbMostrarRFC As System.Windows.Forms.Label
    Friend WithEvents lbActualizando As System.Windows.Forms.Label
    Friend WithEvents tmr2 As System.Windows.Forms.Timer
    Friend WithEvents cmdXML As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnVerCFDI As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnXML As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCFDI_Estado As System.Windows.Forms.ToolStripButton
    Friend WithEvents txUUID As System.Windows.Forms.TextBox
    Friend WithEvents lbUUID As System.Windows.Forms.Label
End Class

Partial Class frmCFDI_CargarDatos_Poliza
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCFDI_CargarDatos_Poliza))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.panTipoCDFI = New System.Windows.Forms.Panel()
        Me.chkTipoCdfiPagos3 = New System.Windows.Forms.CheckBox()
        Me.chkTipoCdfiPagos2 = New System.Windows.Forms.CheckBox()
        Me.cmdTipoCfdiCerrar = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkMetodoPagoPpd = New System.Windows.Forms.CheckBox()
        Me.chkMetodoPagoTodos = New System.Windows.Forms.CheckBox()
        Me.chkMetodoPagoPue = New System.Windows.Forms.CheckBox()
        Me.chkTipoCdfiNomina = New System.Windows.Forms.CheckBox()
        Me.chkTipoCdfiTraslados = New System.Windows.Forms.CheckBox()
        Me.chkTipoCdfiEgresos = New System.Windows.Forms.CheckBox()
        Me.chkTipoCdfiPagos = New System.Windows.Forms.CheckBox()
        Me.chkTipoCdfiTodos = New System.Windows.Forms.CheckBox()
        Me.chkTipoCdfiIngresos = New System.Windows.Forms.CheckBox()
        Me.chkTipoCdfiEmitido = New System.Windows.Forms.CheckBox()
        Me.chkTipoCdfiRecibido = New System.Windows.Forms.CheckBox()
        Me.grdCFDIs = New System.Windows.Forms.DataGridView()
        Me.panPoliza = New System.Windows.Forms.Panel()
        Me.cmdTipoDocs = New System.Windows.Forms.Button()
        Me.cmdSelecc_QuitarRestantes = New System.Windows.Forms.Button()
        Me.cmdSelecc_5 = New System.Windows.Forms.Button()
        Me.cmdSelecc_10 = New System.Windows.Forms.Button()
        Me.cmdConfig = New System.Windows.Forms.Button()
        Me.txTipoDocs = New System.Windows.Forms.TextBox()
        Me.cmdSelecc_Quitar = New System.Windows.Forms.Button()
        Me.cmdSelecc_Todos = New System.Windows.Forms.Button()
        Me.cbMostrarRFC = New System.Windows.Forms.ComboBox()
        Me.lbMostrarRFC = New System.Windows.Forms.Label()
        Me.txFechaTermino = New System.Windows.Forms.TextBox()
        Me.lbFechaTermino = New System.Windows.Forms.Label()
        Me.txFechaInicio = New System.Windows.Forms.TextBox()
        Me.lbFechaInicio = New System.Windows.Forms.Label()
        Me.cbBancoAsoc = New System.Windows.Forms.ComboBox()
        Me.lbBancoAsoc = New System.Windows.Forms.Label()
        Me.cbTipoDocs = New System.Windows.Forms.ComboBox()
        Me.lbTipoDocs = New System.Windows.Forms.Label()
        Me.chkMostarTodos = New System.Windows.Forms.CheckBox()
        Me.cbPeriodo = New System.Windows.Forms.ComboBox()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.txTipoPoliza = New System.Windows.Forms.TextBox()
        Me.lbTipoPoliza = New System.Windows.Forms.Label()
        Me.lbActualizando = New System.Windows.Forms.Label()
        Me.chkVerReceptor = New System.Windows.Forms.CheckBox()
        Me.chkVerEmisor = New System.Windows.Forms.CheckBox()
        Me.chkCtaAsoc2 = New System.Windows.Forms.CheckBox()
        Me.chkCtaAsoc1 = New System.Windows.Forms.CheckBox()
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdXML = New System.Windows.Forms.ToolStripButton()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.tsss2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdDeshacer = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnVerCFDI = New System.Windows.Forms.ToolStripButton()
        Me.btnXML = New System.Windows.Forms.ToolStripButton()
        Me.cmdExcel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.menuVerCFDI = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menud_VerCFDI = New System.Windows.Forms.ToolStripMenuItem()
        Me.menud_VerXML = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmr1 = New System.Windows.Forms.Timer(Me.components)
        Me.panConfig = New System.Windows.Forms.Panel()
        Me.chkAcumuladoTotal = New System.Windows.Forms.CheckBox()
        Me.chkActualizaCtaGastos = New System.Windows.Forms.CheckBox()
        Me.chkAcumuladoMetodoPago = New System.Windows.Forms.CheckBox()
        Me.chkVerFechaCFDI = New System.Windows.Forms.CheckBox()
        Me.colCargar = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colTipoCFDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmisor_RFC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmisor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colReceptor_RFC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colReceptor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMonto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMoneda = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNumFactura = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMetodoPago = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNumCtaAsoc = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colNomCtaAsoc = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colEstado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFechaCFDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel2.SuspendLayout()
        Me.panTipoCDFI.SuspendLayout()
        CType(Me.grdCFDIs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panPoliza.SuspendLayout()
        Me.ts1.SuspendLayout()
        Me.menuVerCFDI.SuspendLayout()
        Me.panConfig.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Controls.Add(Me.panTipoCDFI)
        Me.Panel2.Controls.Add(Me.grdCFDIs)
        Me.Panel2.Controls.Add(Me.panPoliza)
        Me.Panel2.Controls.Add(Me.lbActualizando)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 46)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1984, 558)
        Me.Panel2.TabIndex = 3
        '
        'panTipoCDFI
        '
        Me.panTipoCDFI.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panTipoCDFI.Controls.Add(Me.chkTipoCdfiPagos3)
        Me.panTipoCDFI.Controls.Add(Me.chkTipoCdfiPagos2)
        Me.panTipoCDFI.Controls.Add(Me.cmdTipoCfdiCerrar)
        Me.panTipoCDFI.Controls.Add(Me.Label3)
        Me.panTipoCDFI.Controls.Add(Me.Label2)
        Me.panTipoCDFI.Controls.Add(Me.Label1)
        Me.panTipoCDFI.Controls.Add(Me.chkMetodoPagoPpd)
        Me.panTipoCDFI.Controls.Add(Me.chkMetodoPagoTodos)
        Me.panTipoCDFI.Controls.Add(Me.chkMetodoPagoPue)
        Me.panTipoCDFI.Controls.Add(Me.chkTipoCdfiNomina)
        Me.panTipoCDFI.Controls.Add(Me.chkTipoCdfiTraslados)
        Me.panTipoCDFI.Controls.Add(Me.chkTipoCdfiEgresos)
        Me.panTipoCDFI.Controls.Add(Me.chkTipoCdfiPagos)
        Me.panTipoCDFI.Controls.Add(Me.chkTipoCdfiTodos)
        Me.panTipoCDFI.Controls.Add(Me.chkTipoCdfiIngresos)
        Me.panTipoCDFI.Controls.Add(Me.chkTipoCdfiEmitido)
        Me.panTipoCDFI.Controls.Add(Me.chkTipoCdfiRecibido)
        Me.panTipoCDFI.Location = New System.Drawing.Point(415, 210)
        Me.panTipoCDFI.Name = "panTipoCDFI"
        Me.panTipoCDFI.Size = New System.Drawing.Size(515, 204)
        Me.panTipoCDFI.TabIndex = 3
        Me.panTipoCDFI.Visible = False
        '
        'chkTipoCdfiPagos3
        '
        Me.chkTipoCdfiPagos3.AutoSize = True
        Me.chkTipoCdfiPagos3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTipoCdfiPagos3.Location = New System.Drawing.Point(328, 182)
        Me.chkTipoCdfiPagos3.Name = "chkTipoCdfiPagos3"
        Me.chkTipoCdfiPagos3.Size = New System.Drawing.Size(184, 18)
        Me.chkTipoCdfiPagos3.TabIndex = 22
        Me.chkTipoCdfiPagos3.Text = "Permitir seleccionar CFDI pagado"
        Me.chkTipoCdfiPagos3.UseVisualStyleBackColor = True
        '
        'chkTipoCdfiPagos2
        '
        Me.chkTipoCdfiPagos2.AutoSize = True
        Me.chkTipoCdfiPagos2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTipoCdfiPagos2.Location = New System.Drawing.Point(144, 120)
        Me.chkTipoCdfiPagos2.Name = "chkTipoCdfiPagos2"
        Me.chkTipoCdfiPagos2.Size = New System.Drawing.Size(190, 18)
        Me.chkTipoCdfiPagos2.TabIndex = 21
        Me.chkTipoCdfiPagos2.Text = "Pagos (cargar CFDIs pagados)"
        Me.chkTipoCdfiPagos2.UseVisualStyleBackColor = True
        '
        'cmdTipoCfdiCerrar
        '
        Me.cmdTipoCfdiCerrar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTipoCfdiCerrar.Location = New System.Drawing.Point(491, 1)
        Me.cmdTipoCfdiCerrar.Name = "cmdTipoCfdiCerrar"
        Me.cmdTipoCfdiCerrar.Size = New System.Drawing.Size(20, 20)
        Me.cmdTipoCfdiCerrar.TabIndex = 20
        Me.cmdTipoCfdiCerrar.Text = "X"
        Me.cmdTipoCfdiCerrar.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(257, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 14)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Método de Pago"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(141, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 14)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Tipo CFDI"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(11, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 14)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Tipo CFDI"
        '
        'chkMetodoPagoPpd
        '
        Me.chkMetodoPagoPpd.AutoSize = True
        Me.chkMetodoPagoPpd.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMetodoPagoPpd.Location = New System.Drawing.Point(260, 73)
        Me.chkMetodoPagoPpd.Name = "chkMetodoPagoPpd"
        Me.chkMetodoPagoPpd.Size = New System.Drawing.Size(233, 18)
        Me.chkMetodoPagoPpd.TabIndex = 16
        Me.chkMetodoPagoPpd.Text = "PPD - Pago en parcialidades o diferido"
        Me.chkMetodoPagoPpd.UseVisualStyleBackColor = True
        '
        'chkMetodoPagoTodos
        '
        Me.chkMetodoPagoTodos.AutoSize = True
        Me.chkMetodoPagoTodos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMetodoPagoTodos.Location = New System.Drawing.Point(260, 25)
        Me.chkMetodoPagoTodos.Name = "chkMetodoPagoTodos"
        Me.chkMetodoPagoTodos.Size = New System.Drawing.Size(60, 18)
        Me.chkMetodoPagoTodos.TabIndex = 14
        Me.chkMetodoPagoTodos.Text = "Todos"
        Me.chkMetodoPagoTodos.UseVisualStyleBackColor = True
        '
        'chkMetodoPagoPue
        '
        Me.chkMetodoPagoPue.AutoSize = True
        Me.chkMetodoPagoPue.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMetodoPagoPue.Location = New System.Drawing.Point(260, 49)
        Me.chkMetodoPagoPue.Name = "chkMetodoPagoPue"
        Me.chkMetodoPagoPue.Size = New System.Drawing.Size(208, 18)
        Me.chkMetodoPagoPue.TabIndex = 15
        Me.chkMetodoPagoPue.Text = "PUE - Pago en una sola exhibición"
        Me.chkMetodoPagoPue.UseVisualStyleBackColor = True
        '
        'chkTipoCdfiNomina
        '
        Me.chkTipoCdfiNomina.AutoSize = True
        Me.chkTipoCdfiNomina.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTipoCdfiNomina.Location = New System.Drawing.Point(144, 145)
        Me.chkTipoCdfiNomina.Name = "chkTipoCdfiNomina"
        Me.chkTipoCdfiNomina.Size = New System.Drawing.Size(67, 18)
        Me.chkTipoCdfiNomina.TabIndex = 12
        Me.chkTipoCdfiNomina.Text = "Nómina"
        Me.chkTipoCdfiNomina.UseVisualStyleBackColor = True
        '
        'chkTipoCdfiTraslados
        '
        Me.chkTipoCdfiTraslados.AutoSize = True
        Me.chkTipoCdfiTraslados.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTipoCdfiTraslados.Location = New System.Drawing.Point(144, 169)
        Me.chkTipoCdfiTraslados.Name = "chkTipoCdfiTraslados"
        Me.chkTipoCdfiTraslados.Size = New System.Drawing.Size(80, 18)
        Me.chkTipoCdfiTraslados.TabIndex = 13
        Me.chkTipoCdfiTraslados.Text = "Traslados"
        Me.chkTipoCdfiTraslados.UseVisualStyleBackColor = True
        '
        'chkTipoCdfiEgresos
        '
        Me.chkTipoCdfiEgresos.AutoSize = True
        Me.chkTipoCdfiEgresos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTipoCdfiEgresos.Location = New System.Drawing.Point(144, 72)
        Me.chkTipoCdfiEgresos.Name = "chkTipoCdfiEgresos"
        Me.chkTipoCdfiEgresos.Size = New System.Drawing.Size(72, 18)
        Me.chkTipoCdfiEgresos.TabIndex = 10
        Me.chkTipoCdfiEgresos.Text = "Egresos"
        Me.chkTipoCdfiEgresos.UseVisualStyleBackColor = True
        '
        'chkTipoCdfiPagos
        '
        Me.chkTipoCdfiPagos.AutoSize = True
        Me.chkTipoCdfiPagos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTipoCdfiPagos.Location = New System.Drawing.Point(144, 96)
        Me.chkTipoCdfiPagos.Name = "chkTipoCdfiPagos"
        Me.chkTipoCdfiPagos.Size = New System.Drawing.Size(60, 18)
        Me.chkTipoCdfiPagos.TabIndex = 11
        Me.chkTipoCdfiPagos.Text = "Pagos"
        Me.chkTipoCdfiPagos.UseVisualStyleBackColor = True
        '
        'chkTipoCdfiTodos
        '
        Me.chkTipoCdfiTodos.AutoSize = True
        Me.chkTipoCdfiTodos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTipoCdfiTodos.Location = New System.Drawing.Point(144, 24)
        Me.chkTipoCdfiTodos.Name = "chkTipoCdfiTodos"
        Me.chkTipoCdfiTodos.Size = New System.Drawing.Size(60, 18)
        Me.chkTipoCdfiTodos.TabIndex = 8
        Me.chkTipoCdfiTodos.Text = "Todos"
        Me.chkTipoCdfiTodos.UseVisualStyleBackColor = True
        '
        'chkTipoCdfiIngresos
        '
        Me.chkTipoCdfiIngresos.AutoSize = True
        Me.chkTipoCdfiIngresos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTipoCdfiIngresos.Location = New System.Drawing.Point(144, 48)
        Me.chkTipoCdfiIngresos.Name = "chkTipoCdfiIngresos"
        Me.chkTipoCdfiIngresos.Size = New System.Drawing.Size(76, 18)
        Me.chkTipoCdfiIngresos.TabIndex = 9
        Me.chkTipoCdfiIngresos.Text = "Ingresos"
        Me.chkTipoCdfiIngresos.UseVisualStyleBackColor = True
        '
        'chkTipoCdfiEmitido
        '
        Me.chkTipoCdfiEmitido.AutoSize = True
        Me.chkTipoCdfiEmitido.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTipoCdfiEmitido.Location = New System.Drawing.Point(14, 25)
        Me.chkTipoCdfiEmitido.Name = "chkTipoCdfiEmitido"
        Me.chkTipoCdfiEmitido.Size = New System.Drawing.Size(101, 18)
        Me.chkTipoCdfiEmitido.TabIndex = 6
        Me.chkTipoCdfiEmitido.Text = "CFDI Emitidos"
        Me.chkTipoCdfiEmitido.UseVisualStyleBackColor = True
        '
        'chkTipoCdfiRecibido
        '
        Me.chkTipoCdfiRecibido.AutoSize = True
        Me.chkTipoCdfiRecibido.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTipoCdfiRecibido.Location = New System.Drawing.Point(14, 49)
        Me.chkTipoCdfiRecibido.Name = "chkTipoCdfiRecibido"
        Me.chkTipoCdfiRecibido.Size = New System.Drawing.Size(107, 18)
        Me.chkTipoCdfiRecibido.TabIndex = 7
        Me.chkTipoCdfiRecibido.Text = "CFDI Recibidos"
        Me.chkTipoCdfiRecibido.UseVisualStyleBackColor = True
        '
        'grdCFDIs
        '
        Me.grdCFDIs.AllowUserToAddRows = False
        Me.grdCFDIs.AllowUserToDeleteRows = False
        Me.grdCFDIs.AllowUserToOrderColumns = True
        Me.grdCFDIs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdCFDIs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCFDIs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCargar, Me.colTipoCFDI, Me.colUUID, Me.colEmisor_RFC, Me.colEmisor, Me.colReceptor_RFC, Me.colReceptor, Me.colMonto, Me.colMoneda, Me.colNumFactura, Me.colMetodoPago, Me.colNumCtaAsoc, Me.colNomCtaAsoc, Me.colEstado, Me.colFechaCFDI})
        Me.grdCFDIs.Location = New System.Drawing.Point(13, 66)
        Me.grdCFDIs.MultiSelect = False
        Me.grdCFDIs.Name = "grdCFDIs"
        Me.grdCFDIs.Size = New System.Drawing.Size(1146, 480)
        Me.grdCFDIs.TabIndex = 1
        '
        'panPoliza
        '
        Me.panPoliza.BackColor = System.Drawing.Color.Gainsboro
        Me.panPoliza.Controls.Add(Me.cmdTipoDocs)
        Me.panPoliza.Controls.Add(Me.cmdSelecc_QuitarRestantes)
        Me.panPoliza.Controls.Add(Me.cmdSelecc_5)
        Me.panPoliza.Controls.Add(Me.cmdSelecc_10)
        Me.panPoliza.Controls.Add(Me.cmdConfig)
        Me.panPoliza.Controls.Add(Me.txTipoDocs)
        Me.panPoliza.Controls.Add(Me.cmdSelecc_Quitar)
        Me.panPoliza.Controls.Add(Me.cmdSelecc_Todos)
        Me.panPoliza.Controls.Add(Me.cbMostrarRFC)
        Me.panPoliza.Controls.Add(Me.lbMostrarRFC)
        Me.panPoliza.Controls.Add(Me.txFechaTermino)
        Me.panPoliza.Controls.Add(Me.lbFechaTermino)
        Me.panPoliza.Controls.Add(Me.txFechaInicio)
        Me.panPoliza.Controls.Add(Me.lbFechaInicio)
        Me.panPoliza.Controls.Add(Me.cbBancoAsoc)
        Me.panPoliza.Controls.Add(Me.lbBancoAsoc)
        Me.panPoliza.Controls.Add(Me.cbTipoDocs)
        Me.panPoliza.Controls.Add(Me.lbTipoDocs)
        Me.panPoliza.Controls.Add(Me.chkMostarTodos)
        Me.panPoliza.Controls.Add(Me.cbPeriodo)
        Me.panPoliza.Controls.Add(Me.lbPeriodo)
        Me.panPoliza.Controls.Add(Me.txTipoPoliza)
        Me.panPoliza.Controls.Add(Me.lbTipoPoliza)
        Me.panPoliza.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPoliza.Location = New System.Drawing.Point(0, 0)
        Me.panPoliza.Name = "panPoliza"
        Me.panPoliza.Size = New System.Drawing.Size(1984, 60)
        Me.panPoliza.TabIndex = 0
        '
        'cmdTipoDocs
        '
        Me.cmdTipoDocs.BackColor = System.Drawing.Color.White
        Me.cmdTipoDocs.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdTipoDocs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTipoDocs.Image = My.Resources.Resources.Combo_16
        Me.cmdTipoDocs.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdTipoDocs.Location = New System.Drawing.Point(274, 7)
        Me.cmdTipoDocs.Name = "cmdTipoDocs"
        Me.cmdTipoDocs.Size = New System.Drawing.Size(19, 21)
        Me.cmdTipoDocs.TabIndex = 26
        Me.cmdTipoDocs.TabStop = False
        Me.cmdTipoDocs.UseVisualStyleBackColor = False
        '
        'cmdSelecc_QuitarRestantes
        '
        Me.cmdSelecc_QuitarRestantes.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSelecc_QuitarRestantes.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelecc_QuitarRestantes.Location = New System.Drawing.Point(1067, 32)
        Me.cmdSelecc_QuitarRestantes.Name = "cmdSelecc_QuitarRestantes"
        Me.cmdSelecc_QuitarRestantes.Size = New System.Drawing.Size(110, 22)
        Me.cmdSelecc_QuitarRestantes.TabIndex = 23
        Me.cmdSelecc_QuitarRestantes.Text = "Quitar Restantes"
        Me.cmdSelecc_QuitarRestantes.UseVisualStyleBackColor = False
        Me.cmdSelecc_QuitarRestantes.Visible = False
        '
        'cmdSelecc_5
        '
        Me.cmdSelecc_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSelecc_5.CausesValidation = False
        Me.cmdSelecc_5.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelecc_5.Location = New System.Drawing.Point(1268, 8)
        Me.cmdSelecc_5.Name = "cmdSelecc_5"
        Me.cmdSelecc_5.Size = New System.Drawing.Size(71, 22)
        Me.cmdSelecc_5.TabIndex = 22
        Me.cmdSelecc_5.Text = "Primeros 5"
        Me.cmdSelecc_5.UseVisualStyleBackColor = False
        Me.cmdSelecc_5.Visible = False
        '
        'cmdSelecc_10
        '
        Me.cmdSelecc_10.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSelecc_10.CausesValidation = False
        Me.cmdSelecc_10.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelecc_10.Location = New System.Drawing.Point(1268, 29)
        Me.cmdSelecc_10.Name = "cmdSelecc_10"
        Me.cmdSelecc_10.Size = New System.Drawing.Size(71, 22)
        Me.cmdSelecc_10.TabIndex = 21
        Me.cmdSelecc_10.Text = "Primeros 10"
        Me.cmdSelecc_10.UseVisualStyleBackColor = False
        Me.cmdSelecc_10.Visible = False
        '
        'cmdConfig
        '
        Me.cmdConfig.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdConfig.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfig.Image = My.Resources.Resources.Configurar
        Me.cmdConfig.Location = New System.Drawing.Point(1183, 6)
        Me.cmdConfig.Name = "cmdConfig"
        Me.cmdConfig.Size = New System.Drawing.Size(45, 45)
        Me.cmdConfig.TabIndex = 20
        Me.cmdConfig.UseVisualStyleBackColor = False
        '
        'txTipoDocs
        '
        Me.txTipoDocs.BackColor = System.Drawing.Color.White
        Me.txTipoDocs.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTipoDocs.Location = New System.Drawing.Point(138, 7)
        Me.txTipoDocs.MaxLength = 100
        Me.txTipoDocs.Name = "txTipoDocs"
        Me.txTipoDocs.ReadOnly = True
        Me.txTipoDocs.Size = New System.Drawing.Size(138, 21)
        Me.txTipoDocs.TabIndex = 19
        '
        'cmdSelecc_Quitar
        '
        Me.cmdSelecc_Quitar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSelecc_Quitar.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelecc_Quitar.Location = New System.Drawing.Point(1067, 6)
        Me.cmdSelecc_Quitar.Name = "cmdSelecc_Quitar"
        Me.cmdSelecc_Quitar.Size = New System.Drawing.Size(110, 22)
        Me.cmdSelecc_Quitar.TabIndex = 18
        Me.cmdSelecc_Quitar.Text = "Quitar Selección"
        Me.cmdSelecc_Quitar.UseVisualStyleBackColor = False
        '
        'cmdSelecc_Todos
        '
        Me.cmdSelecc_Todos.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdSelecc_Todos.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelecc_Todos.Location = New System.Drawing.Point(951, 6)
        Me.cmdSelecc_Todos.Name = "cmdSelecc_Todos"
        Me.cmdSelecc_Todos.Size = New System.Drawing.Size(110, 22)
        Me.cmdSelecc_Todos.TabIndex = 17
        Me.cmdSelecc_Todos.Text = "Seleccionar Todos"
        Me.cmdSelecc_Todos.UseVisualStyleBackColor = False
        '
        'cbMostrarRFC
        '
        Me.cbMostrarRFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbMostrarRFC.FormattingEnabled = True
        Me.cbMostrarRFC.Location = New System.Drawing.Point(670, 6)
        Me.cbMostrarRFC.Name = "cbMostrarRFC"
        Me.cbMostrarRFC.Size = New System.Drawing.Size(145, 23)
        Me.cbMostrarRFC.TabIndex = 6
        '
        'lbMostrarRFC
        '
        Me.lbMostrarRFC.AutoSize = True
        Me.lbMostrarRFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMostrarRFC.Location = New System.Drawing.Point(600, 10)
        Me.lbMostrarRFC.Name = "lbMostrarRFC"
        Me.lbMostrarRFC.Size = New System.Drawing.Size(159, 15)
        Me.lbMostrarRFC.TabIndex = 4
        Me.lbMostrarRFC.Text = "Mostrar CFDIs solo del RFC"
        '
        'txFechaTermino
        '
        Me.txFechaTermino.BackColor = System.Drawing.Color.White
        Me.txFechaTermino.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFechaTermino.Location = New System.Drawing.Point(974, 7)
        Me.txFechaTermino.MaxLength = 24
        Me.txFechaTermino.Name = "txFechaTermino"
        Me.txFechaTermino.ReadOnly = True
        Me.txFechaTermino.Size = New System.Drawing.Size(156, 21)
        Me.txFechaTermino.TabIndex = 9
        Me.txFechaTermino.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbFechaTermino
        '
        Me.lbFechaTermino.AutoSize = True
        Me.lbFechaTermino.BackColor = System.Drawing.Color.Gainsboro
        Me.lbFechaTermino.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFechaTermino.Location = New System.Drawing.Point(840, 10)
        Me.lbFechaTermino.Name = "lbFechaTermino"
        Me.lbFechaTermino.Size = New System.Drawing.Size(131, 15)
        Me.lbFechaTermino.TabIndex = 8
        Me.lbFechaTermino.Text = "Fecha de Terminación"
        Me.lbFechaTermino.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txFechaInicio
        '
        Me.txFechaInicio.BackColor = System.Drawing.Color.White
        Me.txFechaInicio.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFechaInicio.Location = New System.Drawing.Point(675, 7)
        Me.txFechaInicio.MaxLength = 24
        Me.txFechaInicio.Name = "txFechaInicio"
        Me.txFechaInicio.ReadOnly = True
        Me.txFechaInicio.Size = New System.Drawing.Size(156, 21)
        Me.txFechaInicio.TabIndex = 7
        Me.txFechaInicio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbFechaInicio
        '
        Me.lbFechaInicio.AutoSize = True
        Me.lbFechaInicio.BackColor = System.Drawing.Color.Gainsboro
        Me.lbFechaInicio.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFechaInicio.Location = New System.Drawing.Point(580, 10)
        Me.lbFechaInicio.Name = "lbFechaInicio"
        Me.lbFechaInicio.Size = New System.Drawing.Size(91, 15)
        Me.lbFechaInicio.TabIndex = 5
        Me.lbFechaInicio.Text = "Fecha de inicio"
        Me.lbFechaInicio.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbBancoAsoc
        '
        Me.cbBancoAsoc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbBancoAsoc.FormattingEnabled = True
        Me.cbBancoAsoc.Location = New System.Drawing.Point(415, 32)
        Me.cbBancoAsoc.Name = "cbBancoAsoc"
        Me.cbBancoAsoc.Size = New System.Drawing.Size(156, 23)
        Me.cbBancoAsoc.TabIndex = 13
        '
        'lbBancoAsoc
        '
        Me.lbBancoAsoc.AutoSize = True
        Me.lbBancoAsoc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBancoAsoc.Location = New System.Drawing.Point(305, 35)
        Me.lbBancoAsoc.Name = "lbBancoAsoc"
        Me.lbBancoAsoc.Size = New System.Drawing.Size(99, 15)
        Me.lbBancoAsoc.TabIndex = 12
        Me.lbBancoAsoc.Text = "Banco Asociado"
        '
        'cbTipoDocs
        '
        Me.cbTipoDocs.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbTipoDocs.FormattingEnabled = True
        Me.cbTipoDocs.Location = New System.Drawing.Point(138, 6)
        Me.cbTipoDocs.Name = "cbTipoDocs"
        Me.cbTipoDocs.Size = New System.Drawing.Size(156, 23)
        Me.cbTipoDocs.TabIndex = 1
        '
        'lbTipoDocs
        '
        Me.lbTipoDocs.AutoSize = True
        Me.lbTipoDocs.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoDocs.Location = New System.Drawing.Point(10, 10)
        Me.lbTipoDocs.Name = "lbTipoDocs"
        Me.lbTipoDocs.Size = New System.Drawing.Size(123, 15)
        Me.lbTipoDocs.TabIndex = 0
        Me.lbTipoDocs.Text = "Tipo de Documentos"
        '
        'chkMostarTodos
        '
        Me.chkMostarTodos.AutoSize = True
        Me.chkMostarTodos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMostarTodos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkMostarTodos.Location = New System.Drawing.Point(578, 35)
        Me.chkMostarTodos.Name = "chkMostarTodos"
        Me.chkMostarTodos.Size = New System.Drawing.Size(159, 18)
        Me.chkMostarTodos.TabIndex = 14
        Me.chkMostarTodos.Text = "Mostrar todos los CFDIs"
        Me.chkMostarTodos.UseVisualStyleBackColor = True
        '
        'cbPeriodo
        '
        Me.cbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbPeriodo.FormattingEnabled = True
        Me.cbPeriodo.Location = New System.Drawing.Point(415, 6)
        Me.cbPeriodo.Name = "cbPeriodo"
        Me.cbPeriodo.Size = New System.Drawing.Size(156, 23)
        Me.cbPeriodo.TabIndex = 3
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(305, 10)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(103, 15)
        Me.lbPeriodo.TabIndex = 2
        Me.lbPeriodo.Text = "Período de datos"
        '
        'txTipoPoliza
        '
        Me.txTipoPoliza.BackColor = System.Drawing.Color.White
        Me.txTipoPoliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTipoPoliza.Location = New System.Drawing.Point(138, 33)
        Me.txTipoPoliza.MaxLength = 24
        Me.txTipoPoliza.Name = "txTipoPoliza"
        Me.txTipoPoliza.ReadOnly = True
        Me.txTipoPoliza.Size = New System.Drawing.Size(156, 21)
        Me.txTipoPoliza.TabIndex = 11
        Me.txTipoPoliza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbTipoPoliza
        '
        Me.lbTipoPoliza.AutoSize = True
        Me.lbTipoPoliza.BackColor = System.Drawing.Color.Gainsboro
        Me.lbTipoPoliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoPoliza.Location = New System.Drawing.Point(10, 35)
        Me.lbTipoPoliza.Name = "lbTipoPoliza"
        Me.lbTipoPoliza.Size = New System.Drawing.Size(85, 15)
        Me.lbTipoPoliza.TabIndex = 10
        Me.lbTipoPoliza.Text = "Tipo de Póliza"
        Me.lbTipoPoliza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbActualizando
        '
        Me.lbActualizando.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.lbActualizando.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbActualizando.ForeColor = System.Drawing.Color.Blue
        Me.lbActualizando.Location = New System.Drawing.Point(12, 66)
        Me.lbActualizando.Name = "lbActualizando"
        Me.lbActualizando.Size = New System.Drawing.Size(959, 172)
        Me.lbActualizando.TabIndex = 2
        Me.lbActualizando.Text = "Actualizando"
        Me.lbActualizando.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lbActualizando.Visible = False
        '
        'chkVerReceptor
        '
        Me.chkVerReceptor.AutoSize = True
        Me.chkVerReceptor.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVerReceptor.Location = New System.Drawing.Point(16, 84)
        Me.chkVerReceptor.Name = "chkVerReceptor"
        Me.chkVerReceptor.Size = New System.Drawing.Size(152, 18)
        Me.chkVerReceptor.TabIndex = 16
        Me.chkVerReceptor.Text = "Ver datos del Receptor"
        Me.chkVerReceptor.UseVisualStyleBackColor = True
        '
        'chkVerEmisor
        '
        Me.chkVerEmisor.AutoSize = True
        Me.chkVerEmisor.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVerEmisor.Location = New System.Drawing.Point(16, 60)
        Me.chkVerEmisor.Name = "chkVerEmisor"
        Me.chkVerEmisor.Size = New System.Drawing.Size(141, 18)
        Me.chkVerEmisor.TabIndex = 15
        Me.chkVerEmisor.Text = "Ver datos del Emisor"
        Me.chkVerEmisor.UseVisualStyleBackColor = True
        '
        'chkCtaAsoc2
        '
        Me.chkCtaAsoc2.AutoSize = True
        Me.chkCtaAsoc2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCtaAsoc2.Location = New System.Drawing.Point(16, 36)
        Me.chkCtaAsoc2.Name = "chkCtaAsoc2"
        Me.chkCtaAsoc2.Size = New System.Drawing.Size(170, 18)
        Me.chkCtaAsoc2.TabIndex = 5
        Me.chkCtaAsoc2.Text = "Mostrar todas las cuentas"
        Me.chkCtaAsoc2.UseVisualStyleBackColor = True
        '
        'chkCtaAsoc1
        '
        Me.chkCtaAsoc1.AutoSize = True
        Me.chkCtaAsoc1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCtaAsoc1.Location = New System.Drawing.Point(16, 12)
        Me.chkCtaAsoc1.Name = "chkCtaAsoc1"
        Me.chkCtaAsoc1.Size = New System.Drawing.Size(139, 18)
        Me.chkCtaAsoc1.TabIndex = 4
        Me.chkCtaAsoc1.Text = "Mostrar solo Gastos"
        Me.chkCtaAsoc1.UseVisualStyleBackColor = True
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdXML, Me.cmdGuardar, Me.tsss2, Me.cmdDeshacer, Me.ToolStripSeparator1, Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator2, Me.btnVerCFDI, Me.btnXML, Me.cmdExcel, Me.ToolStripSeparator3, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(1984, 46)
        Me.ts1.TabIndex = 0
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdXML
        '
        Me.cmdXML.Image = My.Resources.Resources.cfdi_cons
        Me.cmdXML.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdXML.Name = "cmdXML"
        Me.cmdXML.Size = New System.Drawing.Size(201, 43)
        Me.cmdXML.Text = "Elaborar Póliza y Cargar Datos CFDIs"
        Me.cmdXML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdGuardar
        '
        Me.cmdGuardar.Image = CType(resources.GetObject("cmdGuardar.Image"), System.Drawing.Image)
        Me.cmdGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGuardar.Name = "cmdGuardar"
        Me.cmdGuardar.Size = New System.Drawing.Size(53, 43)
        Me.cmdGuardar.Text = "Guardar"
        Me.cmdGuardar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdGuardar.Visible = False
        '
        'tsss2
        '
        Me.tsss2.Name = "tsss2"
        Me.tsss2.Size = New System.Drawing.Size(6, 46)
        '
        'cmdDeshacer
        '
        Me.cmdDeshacer.Image = My.Resources.Resources.Deshacer
        Me.cmdDeshacer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdDeshacer.Name = "cmdDeshacer"
        Me.cmdDeshacer.Size = New System.Drawing.Size(59, 43)
        Me.cmdDeshacer.Text = "Deshacer"
        Me.cmdDeshacer.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 46)
        '
        'cmdMov_Primero
        '
        Me.cmdMov_Primero.Image = My.Resources.Resources.Primero
        Me.cmdMov_Primero.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Primero.Name = "cmdMov_Primero"
        Me.cmdMov_Primero.Size = New System.Drawing.Size(55, 43)
        Me.cmdMov_Primero.Text = " Primera"
        Me.cmdMov_Primero.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdMov_Anterior
        '
        Me.cmdMov_Anterior.Image = My.Resources.Resources.Anterior
        Me.cmdMov_Anterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Anterior.Name = "cmdMov_Anterior"
        Me.cmdMov_Anterior.Size = New System.Drawing.Size(60, 43)
        Me.cmdMov_Anterior.Text = " Anterior "
        Me.cmdMov_Anterior.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdMov_Siguiente
        '
        Me.cmdMov_Siguiente.Image = My.Resources.Resources.Siguiente
        Me.cmdMov_Siguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Siguiente.Name = "cmdMov_Siguiente"
        Me.cmdMov_Siguiente.Size = New System.Drawing.Size(60, 43)
        Me.cmdMov_Siguiente.Text = "Siguiente"
        Me.cmdMov_Siguiente.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdMov_Ultimo
        '
        Me.cmdMov_Ultimo.Image = My.Resources.Resources.Ultimo
        Me.cmdMov_Ultimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Ultimo.Name = "cmdMov_Ultimo"
        Me.cmdMov_Ultimo.Size = New System.Drawing.Size(58, 43)
        Me.cmdMov_Ultimo.Text = "  Ultima  "
        Me.cmdMov_Ultimo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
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
        'cmdExcel
        '
        Me.cmdExcel.Image = My.Resources.Resources.Excel
        Me.cmdExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(94, 43)
        Me.cmdExcel.Text = "Exportar a Excel"
        Me.cmdExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdExcel.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 46)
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
        'menuVerCFDI
        '
        Me.menuVerCFDI.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menud_VerCFDI, Me.menud_VerXML})
        Me.menuVerCFDI.Name = "menuVerCFDI"
        Me.menuVerCFDI.Size = New System.Drawing.Size(170, 48)
        '
        'menud_VerCFDI
        '
        Me.menud_VerCFDI.Name = "menud_VerCFDI"
        Me.menud_VerCFDI.Size = New System.Drawing.Size(169, 22)
        Me.menud_VerCFDI.Text = "Ver datos del CFDI"
        '
        'menud_VerXML
        '
        Me.menud_VerXML.Name = "menud_VerXML"
        Me.menud_VerXML.Size = New System.Drawing.Size(169, 22)
        Me.menud_VerXML.Text = "Abrir archivo XML"
        '
        'panConfig
        '
        Me.panConfig.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panConfig.Controls.Add(Me.chkVerFechaCFDI)
        Me.panConfig.Controls.Add(Me.chkAcumuladoTotal)
        Me.panConfig.Controls.Add(Me.chkActualizaCtaGastos)
        Me.panConfig.Controls.Add(Me.chkAcumuladoMetodoPago)
        Me.panConfig.Controls.Add(Me.chkCtaAsoc1)
        Me.panConfig.Controls.Add(Me.chkCtaAsoc2)
        Me.panConfig.Controls.Add(Me.chkVerEmisor)
        Me.panConfig.Controls.Add(Me.chkVerReceptor)
        Me.panConfig.Location = New System.Drawing.Point(1183, 243)
        Me.panConfig.Name = "panConfig"
        Me.panConfig.Size = New System.Drawing.Size(234, 218)
        Me.panConfig.TabIndex = 3
        '
        'chkAcumuladoTotal
        '
        Me.chkAcumuladoTotal.AutoSize = True
        Me.chkAcumuladoTotal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAcumuladoTotal.Location = New System.Drawing.Point(16, 156)
        Me.chkAcumuladoTotal.Name = "chkAcumuladoTotal"
        Me.chkAcumuladoTotal.Size = New System.Drawing.Size(117, 18)
        Me.chkAcumuladoTotal.TabIndex = 19
        Me.chkAcumuladoTotal.Text = "Acumulado Total"
        Me.chkAcumuladoTotal.UseVisualStyleBackColor = True
        '
        'chkActualizaCtaGastos
        '
        Me.chkActualizaCtaGastos.AutoSize = True
        Me.chkActualizaCtaGastos.Checked = True
        Me.chkActualizaCtaGastos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActualizaCtaGastos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkActualizaCtaGastos.Location = New System.Drawing.Point(16, 180)
        Me.chkActualizaCtaGastos.Name = "chkActualizaCtaGastos"
        Me.chkActualizaCtaGastos.Size = New System.Drawing.Size(190, 18)
        Me.chkActualizaCtaGastos.TabIndex = 18
        Me.chkActualizaCtaGastos.Text = "Actualizar la cuenta de gastos"
        Me.chkActualizaCtaGastos.UseVisualStyleBackColor = True
        '
        'chkAcumuladoMetodoPago
        '
        Me.chkAcumuladoMetodoPago.AutoSize = True
        Me.chkAcumuladoMetodoPago.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAcumuladoMetodoPago.Location = New System.Drawing.Point(16, 132)
        Me.chkAcumuladoMetodoPago.Name = "chkAcumuladoMetodoPago"
        Me.chkAcumuladoMetodoPago.Size = New System.Drawing.Size(202, 18)
        Me.chkAcumuladoMetodoPago.TabIndex = 17
        Me.chkAcumuladoMetodoPago.Text = "Acumulado por Método de Pago"
        Me.chkAcumuladoMetodoPago.UseVisualStyleBackColor = True
        '
        'chkVerFechaCFDI
        '
        Me.chkVerFechaCFDI.AutoSize = True
        Me.chkVerFechaCFDI.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVerFechaCFDI.Location = New System.Drawing.Point(16, 108)
        Me.chkVerFechaCFDI.Name = "chkVerFechaCFDI"
        Me.chkVerFechaCFDI.Size = New System.Drawing.Size(125, 18)
        Me.chkVerFechaCFDI.TabIndex = 20
        Me.chkVerFechaCFDI.Text = "Ver fecha del CFDI"
        Me.chkVerFechaCFDI.UseVisualStyleBackColor = True
        '
        'colCargar
        '
        Me.colCargar.HeaderText = "Cargar"
        Me.colCargar.MinimumWidth = 20
        Me.colCargar.Name = "colCargar"
        Me.colCargar.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colCargar.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colCargar.Width = 50
        '
        'colTipoCFDI
        '
        Me.colTipoCFDI.HeaderText = "Tipo de CFDI"
        Me.colTipoCFDI.MinimumWidth = 50
        Me.colTipoCFDI.Name = "colTipoCFDI"
        Me.colTipoCFDI.ReadOnly = True
        Me.colTipoCFDI.Width = 80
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
        'colNumFactura
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colNumFactura.DefaultCellStyle = DataGridViewCellStyle1
        Me.colNumFactura.HeaderText = "Factura"
        Me.colNumFactura.Name = "colNumFactura"
        Me.colNumFactura.ReadOnly = True
        Me.colNumFactura.Visible = False
        Me.colNumFactura.Width = 80
        '
        'colMetodoPago
        '
        Me.colMetodoPago.HeaderText = "Forma de Pago"
        Me.colMetodoPago.Name = "colMetodoPago"
        Me.colMetodoPago.ReadOnly = True
        Me.colMetodoPago.Visible = False
        Me.colMetodoPago.Width = 120
        '
        'colNumCtaAsoc
        '
        Me.colNumCtaAsoc.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colNumCtaAsoc.HeaderText = "Número de la Cuenta Asociada"
        Me.colNumCtaAsoc.MinimumWidth = 50
        Me.colNumCtaAsoc.Name = "colNumCtaAsoc"
        Me.colNumCtaAsoc.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colNumCtaAsoc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colNumCtaAsoc.Width = 110
        '
        'colNomCtaAsoc
        '
        Me.colNomCtaAsoc.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colNomCtaAsoc.HeaderText = "Nombre de la Cuenta Asociada"
        Me.colNomCtaAsoc.MinimumWidth = 100
        Me.colNomCtaAsoc.Name = "colNomCtaAsoc"
        Me.colNomCtaAsoc.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colNomCtaAsoc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colNomCtaAsoc.Width = 170
        '
        'colEstado
        '
        Me.colEstado.HeaderText = "Estado"
        Me.colEstado.MinimumWidth = 50
        Me.colEstado.Name = "colEstado"
        Me.colEstado.Width = 180
        '
        'colFechaCFDI
        '
        Me.colFechaCFDI.HeaderText = "Fecha de emisión"
        Me.colFechaCFDI.Name = "colFechaCFDI"
        Me.colFechaCFDI.Visible = False
        '
        'frmCFDI_CargarDatos_Poliza
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1984, 604)
        Me.Controls.Add(Me.panConfig)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCFDI_CargarDatos_Poliza"
        Me.Text = "CargarDatos de CFDIs"
        Me.Panel2.ResumeLayout(False)
        Me.panTipoCDFI.ResumeLayout(False)
        Me.panTipoCDFI.PerformLayout()
        CType(Me.grdCFDIs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panPoliza.ResumeLayout(False)
        Me.panPoliza.PerformLayout()
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.menuVerCFDI.ResumeLayout(False)
        Me.panConfig.ResumeLayout(False)
        Me.panConfig.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmINV_Captura
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmINV_Captura))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.cmdDeshacer = New System.Windows.Forms.ToolStripButton()
        Me.cmdModificar = New System.Windows.Forms.ToolStripButton()
        Me.tsss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.cmdEliminar = New System.Windows.Forms.ToolStripButton()
        Me.cmdNuevo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.pan1 = New System.Windows.Forms.Panel()
        Me.lbTitCuentas = New System.Windows.Forms.Label()
        Me.txDeduccionInmediata = New System.Windows.Forms.TextBox()
        Me.chkDeduccionInmediata = New System.Windows.Forms.CheckBox()
        Me.lbDeduccionInmediata = New System.Windows.Forms.Label()
        Me.txFechaEnajenada = New System.Windows.Forms.TextBox()
        Me.dtFechaEnajenada = New System.Windows.Forms.DateTimePicker()
        Me.chkEnajenada = New System.Windows.Forms.CheckBox()
        Me.cbConcepto = New System.Windows.Forms.ComboBox()
        Me.txFechaCompra = New System.Windows.Forms.TextBox()
        Me.cbCtaGas2 = New System.Windows.Forms.ComboBox()
        Me.cbCtaGas1 = New System.Windows.Forms.ComboBox()
        Me.cbCtaAct2 = New System.Windows.Forms.ComboBox()
        Me.cbCtaAct1 = New System.Windows.Forms.ComboBox()
        Me.dtFechaCompra = New System.Windows.Forms.DateTimePicker()
        Me.txCtaGas1 = New System.Windows.Forms.TextBox()
        Me.lbCtaGas = New System.Windows.Forms.Label()
        Me.txDepreciacionAnual = New System.Windows.Forms.TextBox()
        Me.lbDepreciacionAnual = New System.Windows.Forms.Label()
        Me.lbFechaEnajenada = New System.Windows.Forms.Label()
        Me.txCtaAct2 = New System.Windows.Forms.TextBox()
        Me.txCtaAct1 = New System.Windows.Forms.TextBox()
        Me.lbCtaAct = New System.Windows.Forms.Label()
        Me.txValorCompra = New System.Windows.Forms.TextBox()
        Me.lbValorCompra = New System.Windows.Forms.Label()
        Me.lbFechaCompra = New System.Windows.Forms.Label()
        Me.txINV_ID = New System.Windows.Forms.TextBox()
        Me.lbINV_ID = New System.Windows.Forms.Label()
        Me.txConcepto = New System.Windows.Forms.TextBox()
        Me.lbConcepto = New System.Windows.Forms.Label()
        Me.txCtaGas2 = New System.Windows.Forms.TextBox()
        Me.ts1.SuspendLayout()
        Me.pan1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.cmdDeshacer, Me.cmdModificar, Me.tsss1, Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.cmdEliminar, Me.cmdNuevo, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(784, 46)
        Me.ts1.TabIndex = 1
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdGuardar
        '
        Me.cmdGuardar.Image = My.Resources.Resources.Guardar
        Me.cmdGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGuardar.Name = "cmdGuardar"
        Me.cmdGuardar.Size = New System.Drawing.Size(53, 43)
        Me.cmdGuardar.Text = "Guardar"
        Me.cmdGuardar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
        'cmdModificar
        '
        Me.cmdModificar.Image = My.Resources.Resources.Editar
        Me.cmdModificar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdModificar.Name = "cmdModificar"
        Me.cmdModificar.Size = New System.Drawing.Size(62, 43)
        Me.cmdModificar.Text = "Modificar"
        Me.cmdModificar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsss1
        '
        Me.tsss1.Name = "tsss1"
        Me.tsss1.Size = New System.Drawing.Size(6, 46)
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
        'cmdEliminar
        '
        Me.cmdEliminar.Image = My.Resources.Resources.Borrar_24
        Me.cmdEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEliminar.Name = "cmdEliminar"
        Me.cmdEliminar.Size = New System.Drawing.Size(54, 43)
        Me.cmdEliminar.Text = "Eliminar"
        Me.cmdEliminar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdNuevo
        '
        Me.cmdNuevo.Image = My.Resources.Resources.Nuevo_24
        Me.cmdNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdNuevo.Name = "cmdNuevo"
        Me.cmdNuevo.Size = New System.Drawing.Size(57, 43)
        Me.cmdNuevo.Text = "  Nueva  "
        Me.cmdNuevo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 46)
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
        'pan1
        '
        Me.pan1.BackColor = System.Drawing.Color.Transparent
        Me.pan1.Controls.Add(Me.lbTitCuentas)
        Me.pan1.Controls.Add(Me.txDeduccionInmediata)
        Me.pan1.Controls.Add(Me.chkDeduccionInmediata)
        Me.pan1.Controls.Add(Me.lbDeduccionInmediata)
        Me.pan1.Controls.Add(Me.txFechaEnajenada)
        Me.pan1.Controls.Add(Me.dtFechaEnajenada)
        Me.pan1.Controls.Add(Me.chkEnajenada)
        Me.pan1.Controls.Add(Me.cbConcepto)
        Me.pan1.Controls.Add(Me.txFechaCompra)
        Me.pan1.Controls.Add(Me.cbCtaGas2)
        Me.pan1.Controls.Add(Me.cbCtaGas1)
        Me.pan1.Controls.Add(Me.cbCtaAct2)
        Me.pan1.Controls.Add(Me.cbCtaAct1)
        Me.pan1.Controls.Add(Me.dtFechaCompra)
        Me.pan1.Controls.Add(Me.txCtaGas1)
        Me.pan1.Controls.Add(Me.lbCtaGas)
        Me.pan1.Controls.Add(Me.txDepreciacionAnual)
        Me.pan1.Controls.Add(Me.lbDepreciacionAnual)
        Me.pan1.Controls.Add(Me.lbFechaEnajenada)
        Me.pan1.Controls.Add(Me.txCtaAct2)
        Me.pan1.Controls.Add(Me.txCtaAct1)
        Me.pan1.Controls.Add(Me.lbCtaAct)
        Me.pan1.Controls.Add(Me.txValorCompra)
        Me.pan1.Controls.Add(Me.lbValorCompra)
        Me.pan1.Controls.Add(Me.lbFechaCompra)
        Me.pan1.Controls.Add(Me.txINV_ID)
        Me.pan1.Controls.Add(Me.lbINV_ID)
        Me.pan1.Controls.Add(Me.txConcepto)
        Me.pan1.Controls.Add(Me.lbConcepto)
        Me.pan1.Controls.Add(Me.txCtaGas2)
        Me.pan1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan1.Location = New System.Drawing.Point(0, 46)
        Me.pan1.MinimumSize = New System.Drawing.Size(740, 225)
        Me.pan1.Name = "pan1"
        Me.pan1.Size = New System.Drawing.Size(784, 240)
        Me.pan1.TabIndex = 0
        '
        'lbTitCuentas
        '
        Me.lbTitCuentas.AutoSize = True
        Me.lbTitCuentas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTitCuentas.Location = New System.Drawing.Point(13, 154)
        Me.lbTitCuentas.Name = "lbTitCuentas"
        Me.lbTitCuentas.Size = New System.Drawing.Size(160, 15)
        Me.lbTitCuentas.TabIndex = 20
        Me.lbTitCuentas.Text = "Cuentas de la Depreciación"
        '
        'txDeduccionInmediata
        '
        Me.txDeduccionInmediata.BackColor = System.Drawing.Color.White
        Me.txDeduccionInmediata.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDeduccionInmediata.ForeColor = System.Drawing.Color.Navy
        Me.txDeduccionInmediata.Location = New System.Drawing.Point(563, 147)
        Me.txDeduccionInmediata.MaxLength = 250
        Me.txDeduccionInmediata.Name = "txDeduccionInmediata"
        Me.txDeduccionInmediata.Size = New System.Drawing.Size(102, 21)
        Me.txDeduccionInmediata.TabIndex = 19
        Me.txDeduccionInmediata.Tag = "F_Alta"
        Me.txDeduccionInmediata.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txDeduccionInmediata.Visible = False
        '
        'chkDeduccionInmediata
        '
        Me.chkDeduccionInmediata.AutoSize = True
        Me.chkDeduccionInmediata.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDeduccionInmediata.Location = New System.Drawing.Point(13, 150)
        Me.chkDeduccionInmediata.Name = "chkDeduccionInmediata"
        Me.chkDeduccionInmediata.Size = New System.Drawing.Size(230, 19)
        Me.chkDeduccionInmediata.TabIndex = 17
        Me.chkDeduccionInmediata.Text = "Deducción Inmediata de la Inversión"
        Me.chkDeduccionInmediata.UseVisualStyleBackColor = True
        Me.chkDeduccionInmediata.Visible = False
        '
        'lbDeduccionInmediata
        '
        Me.lbDeduccionInmediata.AutoSize = True
        Me.lbDeduccionInmediata.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDeduccionInmediata.Location = New System.Drawing.Point(350, 151)
        Me.lbDeduccionInmediata.Name = "lbDeduccionInmediata"
        Me.lbDeduccionInmediata.Size = New System.Drawing.Size(207, 15)
        Me.lbDeduccionInmediata.TabIndex = 18
        Me.lbDeduccionInmediata.Text = "Porcentaje de deducción inmediata"
        Me.lbDeduccionInmediata.Visible = False
        '
        'txFechaEnajenada
        '
        Me.txFechaEnajenada.BackColor = System.Drawing.Color.White
        Me.txFechaEnajenada.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFechaEnajenada.ForeColor = System.Drawing.Color.Navy
        Me.txFechaEnajenada.Location = New System.Drawing.Point(490, 119)
        Me.txFechaEnajenada.MaxLength = 250
        Me.txFechaEnajenada.Name = "txFechaEnajenada"
        Me.txFechaEnajenada.Size = New System.Drawing.Size(172, 21)
        Me.txFechaEnajenada.TabIndex = 15
        Me.txFechaEnajenada.Tag = "F_Alta"
        Me.txFechaEnajenada.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'dtFechaEnajenada
        '
        Me.dtFechaEnajenada.CustomFormat = "d' de 'MMMM' de 'yyyy"
        Me.dtFechaEnajenada.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtFechaEnajenada.Location = New System.Drawing.Point(490, 120)
        Me.dtFechaEnajenada.Name = "dtFechaEnajenada"
        Me.dtFechaEnajenada.Size = New System.Drawing.Size(175, 20)
        Me.dtFechaEnajenada.TabIndex = 16
        Me.dtFechaEnajenada.Tag = "F_Alta"
        '
        'chkEnajenada
        '
        Me.chkEnajenada.AutoSize = True
        Me.chkEnajenada.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnajenada.Location = New System.Drawing.Point(13, 122)
        Me.chkEnajenada.Name = "chkEnajenada"
        Me.chkEnajenada.Size = New System.Drawing.Size(140, 19)
        Me.chkEnajenada.TabIndex = 13
        Me.chkEnajenada.Text = "Inversión enajenada"
        Me.chkEnajenada.UseVisualStyleBackColor = True
        '
        'cbConcepto
        '
        Me.cbConcepto.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbConcepto.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbConcepto.FormattingEnabled = True
        Me.cbConcepto.Items.AddRange(New Object() {"Activo", "Pasivo", "Capital", "Ingresos", "Costos", "Gastos", "Cuentas de Orden"})
        Me.cbConcepto.Location = New System.Drawing.Point(209, 11)
        Me.cbConcepto.Name = "cbConcepto"
        Me.cbConcepto.Size = New System.Drawing.Size(264, 21)
        Me.cbConcepto.TabIndex = 2
        Me.cbConcepto.Tag = ""
        '
        'txFechaCompra
        '
        Me.txFechaCompra.BackColor = System.Drawing.Color.White
        Me.txFechaCompra.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFechaCompra.ForeColor = System.Drawing.Color.Navy
        Me.txFechaCompra.Location = New System.Drawing.Point(170, 39)
        Me.txFechaCompra.MaxLength = 250
        Me.txFechaCompra.Name = "txFechaCompra"
        Me.txFechaCompra.Size = New System.Drawing.Size(172, 21)
        Me.txFechaCompra.TabIndex = 8
        Me.txFechaCompra.Tag = "F_Alta"
        Me.txFechaCompra.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbCtaGas2
        '
        Me.cbCtaGas2.FormattingEnabled = True
        Me.cbCtaGas2.Location = New System.Drawing.Point(424, 201)
        Me.cbCtaGas2.Name = "cbCtaGas2"
        Me.cbCtaGas2.Size = New System.Drawing.Size(162, 21)
        Me.cbCtaGas2.TabIndex = 0
        Me.cbCtaGas2.Tag = ""
        '
        'cbCtaGas1
        '
        Me.cbCtaGas1.FormattingEnabled = True
        Me.cbCtaGas1.Location = New System.Drawing.Point(189, 201)
        Me.cbCtaGas1.Name = "cbCtaGas1"
        Me.cbCtaGas1.Size = New System.Drawing.Size(151, 21)
        Me.cbCtaGas1.TabIndex = 28
        Me.cbCtaGas1.Tag = ""
        '
        'cbCtaAct2
        '
        Me.cbCtaAct2.FormattingEnabled = True
        Me.cbCtaAct2.Location = New System.Drawing.Point(424, 174)
        Me.cbCtaAct2.Name = "cbCtaAct2"
        Me.cbCtaAct2.Size = New System.Drawing.Size(162, 21)
        Me.cbCtaAct2.TabIndex = 25
        Me.cbCtaAct2.Tag = ""
        '
        'cbCtaAct1
        '
        Me.cbCtaAct1.FormattingEnabled = True
        Me.cbCtaAct1.Location = New System.Drawing.Point(189, 174)
        Me.cbCtaAct1.Name = "cbCtaAct1"
        Me.cbCtaAct1.Size = New System.Drawing.Size(151, 21)
        Me.cbCtaAct1.TabIndex = 23
        Me.cbCtaAct1.Tag = ""
        '
        'dtFechaCompra
        '
        Me.dtFechaCompra.CustomFormat = "d' de 'MMMM' de 'yyyy"
        Me.dtFechaCompra.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtFechaCompra.Location = New System.Drawing.Point(170, 39)
        Me.dtFechaCompra.Name = "dtFechaCompra"
        Me.dtFechaCompra.Size = New System.Drawing.Size(212, 20)
        Me.dtFechaCompra.TabIndex = 7
        Me.dtFechaCompra.Tag = "F_Alta"
        '
        'txCtaGas1
        '
        Me.txCtaGas1.BackColor = System.Drawing.Color.White
        Me.txCtaGas1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCtaGas1.ForeColor = System.Drawing.Color.Navy
        Me.txCtaGas1.Location = New System.Drawing.Point(168, 202)
        Me.txCtaGas1.MaxLength = 250
        Me.txCtaGas1.Name = "txCtaGas1"
        Me.txCtaGas1.Size = New System.Drawing.Size(183, 21)
        Me.txCtaGas1.TabIndex = 27
        Me.txCtaGas1.Tag = ""
        '
        'lbCtaGas
        '
        Me.lbCtaGas.AutoSize = True
        Me.lbCtaGas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCtaGas.Location = New System.Drawing.Point(13, 205)
        Me.lbCtaGas.Name = "lbCtaGas"
        Me.lbCtaGas.Size = New System.Drawing.Size(107, 15)
        Me.lbCtaGas.TabIndex = 26
        Me.lbCtaGas.Text = "Cuenta de Gastos"
        '
        'txDepreciacionAnual
        '
        Me.txDepreciacionAnual.BackColor = System.Drawing.Color.White
        Me.txDepreciacionAnual.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDepreciacionAnual.ForeColor = System.Drawing.Color.Navy
        Me.txDepreciacionAnual.Location = New System.Drawing.Point(220, 93)
        Me.txDepreciacionAnual.MaxLength = 250
        Me.txDepreciacionAnual.Name = "txDepreciacionAnual"
        Me.txDepreciacionAnual.Size = New System.Drawing.Size(70, 21)
        Me.txDepreciacionAnual.TabIndex = 12
        Me.txDepreciacionAnual.Tag = "Nivel"
        Me.txDepreciacionAnual.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbDepreciacionAnual
        '
        Me.lbDepreciacionAnual.AutoSize = True
        Me.lbDepreciacionAnual.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDepreciacionAnual.Location = New System.Drawing.Point(13, 96)
        Me.lbDepreciacionAnual.Name = "lbDepreciacionAnual"
        Me.lbDepreciacionAnual.Size = New System.Drawing.Size(199, 15)
        Me.lbDepreciacionAnual.TabIndex = 11
        Me.lbDepreciacionAnual.Text = "Porcentaje de Depreciación Anual"
        '
        'lbFechaEnajenada
        '
        Me.lbFechaEnajenada.AutoSize = True
        Me.lbFechaEnajenada.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFechaEnajenada.Location = New System.Drawing.Point(350, 123)
        Me.lbFechaEnajenada.Name = "lbFechaEnajenada"
        Me.lbFechaEnajenada.Size = New System.Drawing.Size(130, 15)
        Me.lbFechaEnajenada.TabIndex = 14
        Me.lbFechaEnajenada.Text = "Fecha de Enajenación"
        '
        'txCtaAct2
        '
        Me.txCtaAct2.BackColor = System.Drawing.Color.White
        Me.txCtaAct2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCtaAct2.ForeColor = System.Drawing.Color.Navy
        Me.txCtaAct2.Location = New System.Drawing.Point(357, 175)
        Me.txCtaAct2.MaxLength = 250
        Me.txCtaAct2.Name = "txCtaAct2"
        Me.txCtaAct2.Size = New System.Drawing.Size(408, 21)
        Me.txCtaAct2.TabIndex = 24
        Me.txCtaAct2.Tag = ""
        '
        'txCtaAct1
        '
        Me.txCtaAct1.BackColor = System.Drawing.Color.White
        Me.txCtaAct1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCtaAct1.ForeColor = System.Drawing.Color.Navy
        Me.txCtaAct1.Location = New System.Drawing.Point(168, 175)
        Me.txCtaAct1.MaxLength = 250
        Me.txCtaAct1.Name = "txCtaAct1"
        Me.txCtaAct1.Size = New System.Drawing.Size(183, 21)
        Me.txCtaAct1.TabIndex = 22
        Me.txCtaAct1.Tag = ""
        '
        'lbCtaAct
        '
        Me.lbCtaAct.AutoSize = True
        Me.lbCtaAct.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCtaAct.Location = New System.Drawing.Point(13, 178)
        Me.lbCtaAct.Name = "lbCtaAct"
        Me.lbCtaAct.Size = New System.Drawing.Size(102, 15)
        Me.lbCtaAct.TabIndex = 21
        Me.lbCtaAct.Text = "Cuenta de Activo"
        '
        'txValorCompra
        '
        Me.txValorCompra.BackColor = System.Drawing.Color.White
        Me.txValorCompra.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txValorCompra.ForeColor = System.Drawing.Color.Navy
        Me.txValorCompra.Location = New System.Drawing.Point(170, 66)
        Me.txValorCompra.MaxLength = 250
        Me.txValorCompra.Name = "txValorCompra"
        Me.txValorCompra.Size = New System.Drawing.Size(120, 21)
        Me.txValorCompra.TabIndex = 10
        Me.txValorCompra.Tag = "TipoCuenta"
        Me.txValorCompra.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbValorCompra
        '
        Me.lbValorCompra.AutoSize = True
        Me.lbValorCompra.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbValorCompra.Location = New System.Drawing.Point(13, 69)
        Me.lbValorCompra.Name = "lbValorCompra"
        Me.lbValorCompra.Size = New System.Drawing.Size(101, 15)
        Me.lbValorCompra.TabIndex = 9
        Me.lbValorCompra.Text = "Valor de Compra"
        '
        'lbFechaCompra
        '
        Me.lbFechaCompra.AutoSize = True
        Me.lbFechaCompra.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFechaCompra.Location = New System.Drawing.Point(13, 42)
        Me.lbFechaCompra.Name = "lbFechaCompra"
        Me.lbFechaCompra.Size = New System.Drawing.Size(139, 15)
        Me.lbFechaCompra.TabIndex = 5
        Me.lbFechaCompra.Text = "Fecha de la adquisición"
        '
        'txINV_ID
        '
        Me.txINV_ID.BackColor = System.Drawing.Color.White
        Me.txINV_ID.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txINV_ID.ForeColor = System.Drawing.Color.Navy
        Me.txINV_ID.Location = New System.Drawing.Point(702, 10)
        Me.txINV_ID.MaxLength = 15
        Me.txINV_ID.Name = "txINV_ID"
        Me.txINV_ID.Size = New System.Drawing.Size(65, 21)
        Me.txINV_ID.TabIndex = 4
        Me.txINV_ID.Tag = "IdCta"
        '
        'lbINV_ID
        '
        Me.lbINV_ID.AutoSize = True
        Me.lbINV_ID.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbINV_ID.Location = New System.Drawing.Point(675, 13)
        Me.lbINV_ID.Name = "lbINV_ID"
        Me.lbINV_ID.Size = New System.Drawing.Size(21, 15)
        Me.lbINV_ID.TabIndex = 3
        Me.lbINV_ID.Text = "ID:"
        '
        'txConcepto
        '
        Me.txConcepto.BackColor = System.Drawing.Color.White
        Me.txConcepto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txConcepto.ForeColor = System.Drawing.Color.Navy
        Me.txConcepto.Location = New System.Drawing.Point(170, 12)
        Me.txConcepto.MaxLength = 250
        Me.txConcepto.Name = "txConcepto"
        Me.txConcepto.Size = New System.Drawing.Size(482, 21)
        Me.txConcepto.TabIndex = 1
        Me.txConcepto.Tag = ""
        '
        'lbConcepto
        '
        Me.lbConcepto.AutoSize = True
        Me.lbConcepto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbConcepto.Location = New System.Drawing.Point(13, 15)
        Me.lbConcepto.Name = "lbConcepto"
        Me.lbConcepto.Size = New System.Drawing.Size(146, 15)
        Me.lbConcepto.TabIndex = 0
        Me.lbConcepto.Text = "Concepto de la Inversión"
        '
        'txCtaGas2
        '
        Me.txCtaGas2.BackColor = System.Drawing.Color.White
        Me.txCtaGas2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCtaGas2.ForeColor = System.Drawing.Color.Navy
        Me.txCtaGas2.Location = New System.Drawing.Point(357, 202)
        Me.txCtaGas2.MaxLength = 100
        Me.txCtaGas2.Name = "txCtaGas2"
        Me.txCtaGas2.Size = New System.Drawing.Size(408, 21)
        Me.txCtaGas2.TabIndex = 29
        Me.txCtaGas2.Tag = ""
        '
        'frmINV_Captura
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(784, 286)
        Me.Controls.Add(Me.pan1)
        Me.Controls.Add(Me.ts1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(700, 325)
        Me.Name = "frmINV_Captura"
        Me.Text = "Captura de Inversiones"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.pan1.ResumeLayout(False)
        Me.pan1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdDeshacer As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdModificar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdNuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents pan1 As System.Windows.Forms.Panel
    Friend WithEvents chkEnajenada As System.Windows.Forms.CheckBox
    Friend WithEvents cbConcepto As System.Windows.Forms.ComboBox
    Friend WithEvents cbCtaGas2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCtaGas1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCtaAct2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbCtaAct1 As System.Windows.Forms.ComboBox
    Friend WithEvents dtFechaCompra As System.Windows.Forms.DateTimePicker
    Friend WithEvents txCtaGas1 As System.Windows.Forms.TextBox
    Friend WithEvents lbCtaGas As System.Windows.Forms.Label
    Friend WithEvents txDepreciacionAnual As System.Windows.Forms.TextBox
    Friend WithEvents lbDepreciacionAnual As System.Windows.Forms.Label
    Friend WithEvents lbFechaEnajenada As System.Windows.Forms.Label
    Friend WithEvents txCtaAct2 As System.Windows.Forms.TextBox
    Friend WithEvents txCtaAct1 As System.Windows.Forms.TextBox
    Friend WithEvents lbCtaAct As System.Windows.Forms.Label
    Friend WithEvents txValorCompra As System.Windows.Forms.TextBox
    Friend WithEvents lbValorCompra As System.Windows.Forms.Label
    Friend WithEvents lbFechaCompra As System.Windows.Forms.Label
    Friend WithEvents txINV_ID As System.Windows.Forms.TextBox
    Friend WithEvents lbINV_ID As System.Windows.Forms.Label
    Friend WithEvents txConcepto As System.Windows.Forms.TextBox
    Friend WithEvents lbConcepto As System.Windows.Forms.Label
    Friend WithEvents txCtaGas2 As System.Windows.Forms.TextBox
    Friend WithEvents txFechaEnajenada As System.Windows.Forms.TextBox
    Friend WithEvents dtFechaEnajenada As System.Windows.Forms.DateTimePicker
    Friend WithEvents txFechaCompra As System.Windows.Forms.TextBox
    Friend WithEvents txDeduccionInmediata As System.Windows.Forms.TextBox
    Friend WithEvents chkDeduccionInmediata As System.Windows.Forms.CheckBox
    Friend WithEvents lbDeduccionInmediata As System.Windows.Forms.Label
    Friend WithEvents lbTitCuentas As System.Windows.Forms.Label
End Class

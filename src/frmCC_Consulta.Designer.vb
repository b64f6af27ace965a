Partial Class frmCC_Consulta
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCC_Consulta))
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
        Me.cmdNiveles = New System.Windows.Forms.ToolStripButton()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panCC = New System.Windows.Forms.Panel()
        Me.lbActualizando = New System.Windows.Forms.Label()
        Me.txNivelTipoCuenta = New System.Windows.Forms.TextBox()
        Me.lbNivelTipoCuenta = New System.Windows.Forms.Label()
        Me.cbISR_Determina = New System.Windows.Forms.ComboBox()
        Me.txISR_Determina = New System.Windows.Forms.TextBox()
        Me.lbISR_Determina = New System.Windows.Forms.Label()
        Me.chkCC_CtaEspecial_Prov = New System.Windows.Forms.CheckBox()
        Me.cmdNuevo2 = New System.Windows.Forms.Button()
        Me.cbCC_CtaEspecial2 = New System.Windows.Forms.ComboBox()
        Me.chkCC_CtaEspecial = New System.Windows.Forms.CheckBox()
        Me.cbCC_CtaEspecial1 = New System.Windows.Forms.ComboBox()
        Me.txCC_CtaEspecial = New System.Windows.Forms.TextBox()
        Me.lbCC_CtaEspecial = New System.Windows.Forms.Label()
        Me.lbCC_Formato = New System.Windows.Forms.Label()
        Me.cbCC_ManejoReportes = New System.Windows.Forms.ComboBox()
        Me.txCC_ManejoReportes = New System.Windows.Forms.TextBox()
        Me.lbCC_ManejoReportes = New System.Windows.Forms.Label()
        Me.cbCC_Nom = New System.Windows.Forms.ComboBox()
        Me.cbCC_Num = New System.Windows.Forms.ComboBox()
        Me.txCC_Alta = New System.Windows.Forms.TextBox()
        Me.cbCC_CASAT2 = New System.Windows.Forms.ComboBox()
        Me.cbCC_CASAT1 = New System.Windows.Forms.ComboBox()
        Me.cbCC_SubCta2 = New System.Windows.Forms.ComboBox()
        Me.cbCC_SubCta1 = New System.Windows.Forms.ComboBox()
        Me.cbCC_TipoCta = New System.Windows.Forms.ComboBox()
        Me.cbCC_AD = New System.Windows.Forms.ComboBox()
        Me.lbNuevo = New System.Windows.Forms.Label()
        Me.dtCC_Alta = New System.Windows.Forms.DateTimePicker()
        Me.lbCC_Alta = New System.Windows.Forms.Label()
        Me.txCC_CASAT1 = New System.Windows.Forms.TextBox()
        Me.lbCC_CASAT = New System.Windows.Forms.Label()
        Me.txCC_Nivel = New System.Windows.Forms.TextBox()
        Me.lbCC_Nivel = New System.Windows.Forms.Label()
        Me.txCC_AD = New System.Windows.Forms.TextBox()
        Me.lbCC_AD = New System.Windows.Forms.Label()
        Me.txCC_SubCta2 = New System.Windows.Forms.TextBox()
        Me.txCC_SubCta1 = New System.Windows.Forms.TextBox()
        Me.lbCC_SubCta = New System.Windows.Forms.Label()
        Me.txCC_TipoCta = New System.Windows.Forms.TextBox()
        Me.lbCC_TipoCta = New System.Windows.Forms.Label()
        Me.txCC_Nom = New System.Windows.Forms.TextBox()
        Me.lbCC_Nom = New System.Windows.Forms.Label()
        Me.txCC_ID = New System.Windows.Forms.TextBox()
        Me.lbCC_ID = New System.Windows.Forms.Label()
        Me.txCC_Num = New System.Windows.Forms.TextBox()
        Me.lbCC_Num = New System.Windows.Forms.Label()
        Me.txCC_CASAT2 = New System.Windows.Forms.TextBox()
        Me.panNiveles = New System.Windows.Forms.Panel()
        Me.lbNiveles = New System.Windows.Forms.Label()
        Me.tvNiveles = New System.Windows.Forms.TreeView()
        Me.panCL_PV = New System.Windows.Forms.Panel()
        Me.chkCC_EsCombustible = New System.Windows.Forms.CheckBox()
        Me.txPorcCoprop = New System.Windows.Forms.TextBox()
        Me.lbPorcCoprop = New System.Windows.Forms.Label()
        Me.chkCC_Coprop = New System.Windows.Forms.CheckBox()
        Me.cbPV_Pais2 = New System.Windows.Forms.ComboBox()
        Me.lbPV_Pais2 = New System.Windows.Forms.Label()
        Me.cbPV_Pais1 = New System.Windows.Forms.ComboBox()
        Me.txPV_Pais = New System.Windows.Forms.TextBox()
        Me.lbPV_Pais = New System.Windows.Forms.Label()
        Me.lbPV_IdFiscal2 = New System.Windows.Forms.Label()
        Me.txPV_IdFiscal = New System.Windows.Forms.TextBox()
        Me.lbPV_IdFiscal = New System.Windows.Forms.Label()
        Me.cbPV_TipoOp = New System.Windows.Forms.ComboBox()
        Me.txPV_TipoOp = New System.Windows.Forms.TextBox()
        Me.lbPV_TipoOp = New System.Windows.Forms.Label()
        Me.cbPV_TipoTercero = New System.Windows.Forms.ComboBox()
        Me.txPV_TipoTercero = New System.Windows.Forms.TextBox()
        Me.lbPV_TipoTercero = New System.Windows.Forms.Label()
        Me.cbCtaAsoc2 = New System.Windows.Forms.ComboBox()
        Me.cbCtaAsoc1 = New System.Windows.Forms.ComboBox()
        Me.txCtaAsoc2 = New System.Windows.Forms.TextBox()
        Me.txCtaAsoc1 = New System.Windows.Forms.TextBox()
        Me.lbCtaAsoc = New System.Windows.Forms.Label()
        Me.txRFC = New System.Windows.Forms.TextBox()
        Me.lbRFC = New System.Windows.Forms.Label()
        Me.lbCL_PV = New System.Windows.Forms.Label()
        Me.panBAN = New System.Windows.Forms.Panel()
        Me.cbBAN_Datos3 = New System.Windows.Forms.ComboBox()
        Me.txBAN_Datos3 = New System.Windows.Forms.TextBox()
        Me.cbBAN_Datos2 = New System.Windows.Forms.ComboBox()
        Me.cbBAN_Datos1 = New System.Windows.Forms.ComboBox()
        Me.txBAN_Datos2 = New System.Windows.Forms.TextBox()
        Me.txBAN_NumCta = New System.Windows.Forms.TextBox()
        Me.lbBAN_NumCta = New System.Windows.Forms.Label()
        Me.txBAN_Datos1 = New System.Windows.Forms.TextBox()
        Me.lbBAN_Datos = New System.Windows.Forms.Label()
        Me.lbBAN = New System.Windows.Forms.Label()
        Me.ts1.SuspendLayout()
        Me.panCC.SuspendLayout()
        Me.panNiveles.SuspendLayout()
        Me.panCL_PV.SuspendLayout()
        Me.panBAN.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.cmdDeshacer, Me.cmdModificar, Me.tsss1, Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.cmdEliminar, Me.cmdNuevo, Me.ToolStripSeparator1, Me.cmdNiveles, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(771, 46)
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
        'cmdNiveles
        '
        Me.cmdNiveles.Image = My.Resources.Resources.TreeView
        Me.cmdNiveles.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdNiveles.Name = "cmdNiveles"
        Me.cmdNiveles.Size = New System.Drawing.Size(49, 43)
        Me.cmdNiveles.Text = "Niveles"
        Me.cmdNiveles.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
        'panCC
        '
        Me.panCC.BackColor = System.Drawing.Color.Transparent
        Me.panCC.Controls.Add(Me.lbActualizando)
        Me.panCC.Controls.Add(Me.txNivelTipoCuenta)
        Me.panCC.Controls.Add(Me.lbNivelTipoCuenta)
        Me.panCC.Controls.Add(Me.cbISR_Determina)
        Me.panCC.Controls.Add(Me.txISR_Determina)
        Me.panCC.Controls.Add(Me.lbISR_Determina)
        Me.panCC.Controls.Add(Me.chkCC_CtaEspecial_Prov)
        Me.panCC.Controls.Add(Me.cmdNuevo2)
        Me.panCC.Controls.Add(Me.cbCC_CtaEspecial2)
        Me.panCC.Controls.Add(Me.chkCC_CtaEspecial)
        Me.panCC.Controls.Add(Me.cbCC_CtaEspecial1)
        Me.panCC.Controls.Add(Me.txCC_CtaEspecial)
        Me.panCC.Controls.Add(Me.lbCC_CtaEspecial)
        Me.panCC.Controls.Add(Me.lbCC_Formato)
        Me.panCC.Controls.Add(Me.cbCC_ManejoReportes)
        Me.panCC.Controls.Add(Me.txCC_ManejoReportes)
        Me.panCC.Controls.Add(Me.lbCC_ManejoReportes)
        Me.panCC.Controls.Add(Me.cbCC_Nom)
        Me.panCC.Controls.Add(Me.cbCC_Num)
        Me.panCC.Controls.Add(Me.txCC_Alta)
        Me.panCC.Controls.Add(Me.cbCC_CASAT2)
        Me.panCC.Controls.Add(Me.cbCC_CASAT1)
        Me.panCC.Controls.Add(Me.cbCC_SubCta2)
        Me.panCC.Controls.Add(Me.cbCC_SubCta1)
        Me.panCC.Controls.Add(Me.cbCC_TipoCta)
        Me.panCC.Controls.Add(Me.cbCC_AD)
        Me.panCC.Controls.Add(Me.lbNuevo)
        Me.panCC.Controls.Add(Me.dtCC_Alta)
        Me.panCC.Controls.Add(Me.lbCC_Alta)
        Me.panCC.Controls.Add(Me.txCC_CASAT1)
        Me.panCC.Controls.Add(Me.lbCC_CASAT)
        Me.panCC.Controls.Add(Me.txCC_Nivel)
        Me.panCC.Controls.Add(Me.lbCC_Nivel)
        Me.panCC.Controls.Add(Me.txCC_AD)
        Me.panCC.Controls.Add(Me.lbCC_AD)
        Me.panCC.Controls.Add(Me.txCC_SubCta2)
        Me.panCC.Controls.Add(Me.txCC_SubCta1)
        Me.panCC.Controls.Add(Me.lbCC_SubCta)
        Me.panCC.Controls.Add(Me.txCC_TipoCta)
        Me.panCC.Controls.Add(Me.lbCC_TipoCta)
        Me.panCC.Controls.Add(Me.txCC_Nom)
        Me.panCC.Controls.Add(Me.lbCC_Nom)
        Me.panCC.Controls.Add(Me.txCC_ID)
        Me.panCC.Controls.Add(Me.lbCC_ID)
        Me.panCC.Controls.Add(Me.txCC_Num)
        Me.panCC.Controls.Add(Me.lbCC_Num)
        Me.panCC.Controls.Add(Me.txCC_CASAT2)
        Me.panCC.Location = New System.Drawing.Point(11, 60)
        Me.panCC.MinimumSize = New System.Drawing.Size(740, 260)
        Me.panCC.Name = "panCC"
        Me.panCC.Size = New System.Drawing.Size(760, 262)
        Me.panCC.TabIndex = 0
        '
        'lbActualizando
        '
        Me.lbActualizando.AutoSize = True
        Me.lbActualizando.BackColor = System.Drawing.Color.Aquamarine
        Me.lbActualizando.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbActualizando.ForeColor = System.Drawing.Color.MediumBlue
        Me.lbActualizando.Location = New System.Drawing.Point(573, 4)
        Me.lbActualizando.Name = "lbActualizando"
        Me.lbActualizando.Size = New System.Drawing.Size(80, 15)
        Me.lbActualizando.TabIndex = 42
        Me.lbActualizando.Text = "Actualizando"
        '
        'txNivelTipoCuenta
        '
        Me.txNivelTipoCuenta.BackColor = System.Drawing.Color.White
        Me.txNivelTipoCuenta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNivelTipoCuenta.ForeColor = System.Drawing.Color.Navy
        Me.txNivelTipoCuenta.Location = New System.Drawing.Point(709, 195)
        Me.txNivelTipoCuenta.MaxLength = 15
        Me.txNivelTipoCuenta.Name = "txNivelTipoCuenta"
        Me.txNivelTipoCuenta.Size = New System.Drawing.Size(32, 21)
        Me.txNivelTipoCuenta.TabIndex = 41
        Me.txNivelTipoCuenta.Tag = "NivelTipoCuenta"
        Me.txNivelTipoCuenta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbNivelTipoCuenta
        '
        Me.lbNivelTipoCuenta.AutoSize = True
        Me.lbNivelTipoCuenta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbNivelTipoCuenta.Location = New System.Drawing.Point(560, 198)
        Me.lbNivelTipoCuenta.Name = "lbNivelTipoCuenta"
        Me.lbNivelTipoCuenta.Size = New System.Drawing.Size(144, 15)
        Me.lbNivelTipoCuenta.TabIndex = 40
        Me.lbNivelTipoCuenta.Text = "Nivel del Tipo de Cuenta:"
        '
        'cbISR_Determina
        '
        Me.cbISR_Determina.FormattingEnabled = True
        Me.cbISR_Determina.Location = New System.Drawing.Point(217, 195)
        Me.cbISR_Determina.Name = "cbISR_Determina"
        Me.cbISR_Determina.Size = New System.Drawing.Size(162, 22)
        Me.cbISR_Determina.TabIndex = 35
        Me.cbISR_Determina.Tag = "ISR_Integra"
        '
        'txISR_Determina
        '
        Me.txISR_Determina.BackColor = System.Drawing.Color.White
        Me.txISR_Determina.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txISR_Determina.ForeColor = System.Drawing.Color.Navy
        Me.txISR_Determina.Location = New System.Drawing.Point(176, 195)
        Me.txISR_Determina.MaxLength = 250
        Me.txISR_Determina.Name = "txISR_Determina"
        Me.txISR_Determina.Size = New System.Drawing.Size(205, 21)
        Me.txISR_Determina.TabIndex = 34
        Me.txISR_Determina.Tag = "ISR_Integra"
        '
        'lbISR_Determina
        '
        Me.lbISR_Determina.AutoSize = True
        Me.lbISR_Determina.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbISR_Determina.Location = New System.Drawing.Point(10, 198)
        Me.lbISR_Determina.Name = "lbISR_Determina"
        Me.lbISR_Determina.Size = New System.Drawing.Size(138, 15)
        Me.lbISR_Determina.TabIndex = 33
        Me.lbISR_Determina.Text = "Determinación del ISR :"
        '
        'chkCC_CtaEspecial_Prov
        '
        Me.chkCC_CtaEspecial_Prov.AutoSize = True
        Me.chkCC_CtaEspecial_Prov.BackColor = System.Drawing.Color.PaleTurquoise
        Me.chkCC_CtaEspecial_Prov.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCC_CtaEspecial_Prov.Location = New System.Drawing.Point(393, 59)
        Me.chkCC_CtaEspecial_Prov.Name = "chkCC_CtaEspecial_Prov"
        Me.chkCC_CtaEspecial_Prov.Size = New System.Drawing.Size(216, 19)
        Me.chkCC_CtaEspecial_Prov.TabIndex = 39
        Me.chkCC_CtaEspecial_Prov.Text = "Cuenta Afectable de Proveedores"
        Me.chkCC_CtaEspecial_Prov.UseVisualStyleBackColor = False
        '
        'cmdNuevo2
        '
        Me.cmdNuevo2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNuevo2.Image = My.Resources.Resources.Nuevo_24
        Me.cmdNuevo2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdNuevo2.Location = New System.Drawing.Point(566, 90)
        Me.cmdNuevo2.Name = "cmdNuevo2"
        Me.cmdNuevo2.Size = New System.Drawing.Size(175, 42)
        Me.cmdNuevo2.TabIndex = 38
        Me.cmdNuevo2.Text = "Agregar SubCuenta  "
        Me.cmdNuevo2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdNuevo2.UseVisualStyleBackColor = True
        '
        'cbCC_CtaEspecial2
        '
        Me.cbCC_CtaEspecial2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_CtaEspecial2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_CtaEspecial2.FormattingEnabled = True
        Me.cbCC_CtaEspecial2.Items.AddRange(New Object() {"Mayor de Bancos", "Cuenta de Flujo", "Mayor de Clientes", "Mayor de Proveedores", "Cuenta de Resultados", "Cuenta de Cuadre"})
        Me.cbCC_CtaEspecial2.Location = New System.Drawing.Point(599, 57)
        Me.cbCC_CtaEspecial2.Name = "cbCC_CtaEspecial2"
        Me.cbCC_CtaEspecial2.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_CtaEspecial2.TabIndex = 37
        Me.cbCC_CtaEspecial2.Tag = "CtaEspecial"
        '
        'chkCC_CtaEspecial
        '
        Me.chkCC_CtaEspecial.AutoSize = True
        Me.chkCC_CtaEspecial.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCC_CtaEspecial.Location = New System.Drawing.Point(393, 59)
        Me.chkCC_CtaEspecial.Name = "chkCC_CtaEspecial"
        Me.chkCC_CtaEspecial.Size = New System.Drawing.Size(160, 19)
        Me.chkCC_CtaEspecial.TabIndex = 36
        Me.chkCC_CtaEspecial.Text = "Maneja cuenta especial"
        Me.chkCC_CtaEspecial.UseVisualStyleBackColor = True
        '
        'cbCC_CtaEspecial1
        '
        Me.cbCC_CtaEspecial1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_CtaEspecial1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_CtaEspecial1.FormattingEnabled = True
        Me.cbCC_CtaEspecial1.Items.AddRange(New Object() {"Mayor de Bancos", "Cuenta de Flujo", "Mayor de Clientes", "Mayor de Proveedores", "Cuenta de Resultados", "Cuenta de Cuadre"})
        Me.cbCC_CtaEspecial1.Location = New System.Drawing.Point(566, 56)
        Me.cbCC_CtaEspecial1.Name = "cbCC_CtaEspecial1"
        Me.cbCC_CtaEspecial1.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_CtaEspecial1.TabIndex = 14
        Me.cbCC_CtaEspecial1.Tag = "CtaEspecial"
        '
        'txCC_CtaEspecial
        '
        Me.txCC_CtaEspecial.BackColor = System.Drawing.Color.White
        Me.txCC_CtaEspecial.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CtaEspecial.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CtaEspecial.Location = New System.Drawing.Point(525, 57)
        Me.txCC_CtaEspecial.MaxLength = 250
        Me.txCC_CtaEspecial.Name = "txCC_CtaEspecial"
        Me.txCC_CtaEspecial.Size = New System.Drawing.Size(236, 21)
        Me.txCC_CtaEspecial.TabIndex = 13
        Me.txCC_CtaEspecial.Tag = "CtaEspecial"
        '
        'lbCC_CtaEspecial
        '
        Me.lbCC_CtaEspecial.AutoSize = True
        Me.lbCC_CtaEspecial.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CtaEspecial.Location = New System.Drawing.Point(390, 60)
        Me.lbCC_CtaEspecial.Name = "lbCC_CtaEspecial"
        Me.lbCC_CtaEspecial.Size = New System.Drawing.Size(125, 15)
        Me.lbCC_CtaEspecial.TabIndex = 12
        Me.lbCC_CtaEspecial.Text = "Cuentas Especiales :"
        '
        'lbCC_Formato
        '
        Me.lbCC_Formato.AutoSize = True
        Me.lbCC_Formato.BackColor = System.Drawing.Color.Transparent
        Me.lbCC_Formato.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Formato.ForeColor = System.Drawing.Color.Gray
        Me.lbCC_Formato.Location = New System.Drawing.Point(387, 4)
        Me.lbCC_Formato.Name = "lbCC_Formato"
        Me.lbCC_Formato.Size = New System.Drawing.Size(60, 15)
        Me.lbCC_Formato.TabIndex = 32
        Me.lbCC_Formato.Text = "Formato: "
        '
        'cbCC_ManejoReportes
        '
        Me.cbCC_ManejoReportes.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_ManejoReportes.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_ManejoReportes.FormattingEnabled = True
        Me.cbCC_ManejoReportes.Items.AddRange(New Object() {"Manejar como Cuenta Título (NIvel 1)", "Manejar como Cuenta de Mayor (Nivel 2)", "Manejar como SubCuenta (Nivel 3)", "Esta cuenta no se maneja en reportes"})
        Me.cbCC_ManejoReportes.Location = New System.Drawing.Point(566, 87)
        Me.cbCC_ManejoReportes.Name = "cbCC_ManejoReportes"
        Me.cbCC_ManejoReportes.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_ManejoReportes.TabIndex = 22
        Me.cbCC_ManejoReportes.Tag = "CC_ManejoReportes"
        Me.cbCC_ManejoReportes.Visible = False
        '
        'txCC_ManejoReportes
        '
        Me.txCC_ManejoReportes.BackColor = System.Drawing.Color.White
        Me.txCC_ManejoReportes.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_ManejoReportes.ForeColor = System.Drawing.Color.Navy
        Me.txCC_ManejoReportes.Location = New System.Drawing.Point(525, 88)
        Me.txCC_ManejoReportes.MaxLength = 250
        Me.txCC_ManejoReportes.Name = "txCC_ManejoReportes"
        Me.txCC_ManejoReportes.Size = New System.Drawing.Size(236, 21)
        Me.txCC_ManejoReportes.TabIndex = 21
        Me.txCC_ManejoReportes.Tag = "CC_ManejoReportes"
        Me.txCC_ManejoReportes.Visible = False
        '
        'lbCC_ManejoReportes
        '
        Me.lbCC_ManejoReportes.AutoSize = True
        Me.lbCC_ManejoReportes.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_ManejoReportes.Location = New System.Drawing.Point(390, 91)
        Me.lbCC_ManejoReportes.Name = "lbCC_ManejoReportes"
        Me.lbCC_ManejoReportes.Size = New System.Drawing.Size(113, 15)
        Me.lbCC_ManejoReportes.TabIndex = 20
        Me.lbCC_ManejoReportes.Text = "Manejo de cuenta :"
        Me.lbCC_ManejoReportes.Visible = False
        '
        'cbCC_Nom
        '
        Me.cbCC_Nom.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_Nom.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_Nom.FormattingEnabled = True
        Me.cbCC_Nom.Items.AddRange(New Object() {"Activo", "Pasivo", "Capital", "Ingresos", "Costos", "Gastos", "Cuentas de Orden"})
        Me.cbCC_Nom.Location = New System.Drawing.Point(186, 29)
        Me.cbCC_Nom.Name = "cbCC_Nom"
        Me.cbCC_Nom.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_Nom.TabIndex = 8
        Me.cbCC_Nom.Tag = "NumCta"
        '
        'cbCC_Num
        '
        Me.cbCC_Num.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_Num.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_Num.FormattingEnabled = True
        Me.cbCC_Num.Items.AddRange(New Object() {"Activo", "Pasivo", "Capital", "Ingresos", "Costos", "Gastos", "Cuentas de Orden"})
        Me.cbCC_Num.Location = New System.Drawing.Point(186, 2)
        Me.cbCC_Num.Name = "cbCC_Num"
        Me.cbCC_Num.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_Num.TabIndex = 1
        Me.cbCC_Num.Tag = "NumCta"
        '
        'txCC_Alta
        '
        Me.txCC_Alta.BackColor = System.Drawing.Color.White
        Me.txCC_Alta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Alta.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Alta.Location = New System.Drawing.Point(217, 222)
        Me.txCC_Alta.MaxLength = 250
        Me.txCC_Alta.Name = "txCC_Alta"
        Me.txCC_Alta.Size = New System.Drawing.Size(172, 21)
        Me.txCC_Alta.TabIndex = 38
        Me.txCC_Alta.Tag = "F_Alta"
        '
        'cbCC_CASAT2
        '
        Me.cbCC_CASAT2.FormattingEnabled = True
        Me.cbCC_CASAT2.Location = New System.Drawing.Point(421, 167)
        Me.cbCC_CASAT2.Name = "cbCC_CASAT2"
        Me.cbCC_CASAT2.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_CASAT2.TabIndex = 32
        Me.cbCC_CASAT2.Tag = "CodAgrup"
        '
        'cbCC_CASAT1
        '
        Me.cbCC_CASAT1.FormattingEnabled = True
        Me.cbCC_CASAT1.Location = New System.Drawing.Point(217, 167)
        Me.cbCC_CASAT1.Name = "cbCC_CASAT1"
        Me.cbCC_CASAT1.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_CASAT1.TabIndex = 30
        Me.cbCC_CASAT1.Tag = "CodAgrup"
        '
        'cbCC_SubCta2
        '
        Me.cbCC_SubCta2.FormattingEnabled = True
        Me.cbCC_SubCta2.Location = New System.Drawing.Point(421, 140)
        Me.cbCC_SubCta2.Name = "cbCC_SubCta2"
        Me.cbCC_SubCta2.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_SubCta2.TabIndex = 27
        Me.cbCC_SubCta2.Tag = "SubCtaDe"
        '
        'cbCC_SubCta1
        '
        Me.cbCC_SubCta1.FormattingEnabled = True
        Me.cbCC_SubCta1.Location = New System.Drawing.Point(186, 140)
        Me.cbCC_SubCta1.Name = "cbCC_SubCta1"
        Me.cbCC_SubCta1.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_SubCta1.TabIndex = 25
        Me.cbCC_SubCta1.Tag = "SubCtaDe"
        '
        'cbCC_TipoCta
        '
        Me.cbCC_TipoCta.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_TipoCta.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_TipoCta.FormattingEnabled = True
        Me.cbCC_TipoCta.Items.AddRange(New Object() {"Activo", "Pasivo", "Capital", "Ingresos", "Costos", "Gastos", "Cuentas de Orden"})
        Me.cbCC_TipoCta.Location = New System.Drawing.Point(186, 56)
        Me.cbCC_TipoCta.Name = "cbCC_TipoCta"
        Me.cbCC_TipoCta.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_TipoCta.TabIndex = 11
        Me.cbCC_TipoCta.Tag = "TipoCuenta"
        '
        'cbCC_AD
        '
        Me.cbCC_AD.FormattingEnabled = True
        Me.cbCC_AD.Items.AddRange(New Object() {"Acreedora", "Deudora"})
        Me.cbCC_AD.Location = New System.Drawing.Point(186, 110)
        Me.cbCC_AD.Name = "cbCC_AD"
        Me.cbCC_AD.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_AD.TabIndex = 19
        Me.cbCC_AD.Tag = "Acredora"
        '
        'lbNuevo
        '
        Me.lbNuevo.AutoSize = True
        Me.lbNuevo.BackColor = System.Drawing.Color.Red
        Me.lbNuevo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbNuevo.ForeColor = System.Drawing.Color.White
        Me.lbNuevo.Location = New System.Drawing.Point(627, 3)
        Me.lbNuevo.Name = "lbNuevo"
        Me.lbNuevo.Size = New System.Drawing.Size(134, 15)
        Me.lbNuevo.TabIndex = 5
        Me.lbNuevo.Text = "Creando nueva cuenta"
        '
        'dtCC_Alta
        '
        Me.dtCC_Alta.CustomFormat = "d' de 'MMMM' de 'yyyy"
        Me.dtCC_Alta.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtCC_Alta.Location = New System.Drawing.Point(176, 222)
        Me.dtCC_Alta.Name = "dtCC_Alta"
        Me.dtCC_Alta.Size = New System.Drawing.Size(200, 20)
        Me.dtCC_Alta.TabIndex = 37
        Me.dtCC_Alta.Tag = "F_Alta"
        '
        'lbCC_Alta
        '
        Me.lbCC_Alta.AutoSize = True
        Me.lbCC_Alta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Alta.Location = New System.Drawing.Point(10, 225)
        Me.lbCC_Alta.Name = "lbCC_Alta"
        Me.lbCC_Alta.Size = New System.Drawing.Size(160, 15)
        Me.lbCC_Alta.TabIndex = 36
        Me.lbCC_Alta.Text = "Fecha de alta de la cuenta :"
        '
        'txCC_CASAT1
        '
        Me.txCC_CASAT1.BackColor = System.Drawing.Color.White
        Me.txCC_CASAT1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CASAT1.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CASAT1.Location = New System.Drawing.Point(176, 168)
        Me.txCC_CASAT1.MaxLength = 250
        Me.txCC_CASAT1.Name = "txCC_CASAT1"
        Me.txCC_CASAT1.Size = New System.Drawing.Size(205, 21)
        Me.txCC_CASAT1.TabIndex = 29
        Me.txCC_CASAT1.Tag = "CodAgrup"
        '
        'lbCC_CASAT
        '
        Me.lbCC_CASAT.AutoSize = True
        Me.lbCC_CASAT.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CASAT.Location = New System.Drawing.Point(10, 171)
        Me.lbCC_CASAT.Name = "lbCC_CASAT"
        Me.lbCC_CASAT.Size = New System.Drawing.Size(160, 15)
        Me.lbCC_CASAT.TabIndex = 28
        Me.lbCC_CASAT.Text = "Código Agrupador del SAT :"
        '
        'txCC_Nivel
        '
        Me.txCC_Nivel.BackColor = System.Drawing.Color.White
        Me.txCC_Nivel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Nivel.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Nivel.Location = New System.Drawing.Point(145, 84)
        Me.txCC_Nivel.MaxLength = 250
        Me.txCC_Nivel.Name = "txCC_Nivel"
        Me.txCC_Nivel.Size = New System.Drawing.Size(236, 21)
        Me.txCC_Nivel.TabIndex = 16
        Me.txCC_Nivel.Tag = "Nivel"
        '
        'lbCC_Nivel
        '
        Me.lbCC_Nivel.AutoSize = True
        Me.lbCC_Nivel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Nivel.Location = New System.Drawing.Point(10, 87)
        Me.lbCC_Nivel.Name = "lbCC_Nivel"
        Me.lbCC_Nivel.Size = New System.Drawing.Size(40, 15)
        Me.lbCC_Nivel.TabIndex = 15
        Me.lbCC_Nivel.Text = "Nivel :"
        '
        'txCC_AD
        '
        Me.txCC_AD.BackColor = System.Drawing.Color.White
        Me.txCC_AD.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_AD.ForeColor = System.Drawing.Color.Navy
        Me.txCC_AD.Location = New System.Drawing.Point(145, 111)
        Me.txCC_AD.MaxLength = 250
        Me.txCC_AD.Name = "txCC_AD"
        Me.txCC_AD.Size = New System.Drawing.Size(236, 21)
        Me.txCC_AD.TabIndex = 18
        Me.txCC_AD.Tag = "Acredora"
        '
        'lbCC_AD
        '
        Me.lbCC_AD.AutoSize = True
        Me.lbCC_AD.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_AD.Location = New System.Drawing.Point(10, 114)
        Me.lbCC_AD.Name = "lbCC_AD"
        Me.lbCC_AD.Size = New System.Drawing.Size(127, 15)
        Me.lbCC_AD.TabIndex = 17
        Me.lbCC_AD.Text = "Acreedora / Deudora:"
        '
        'txCC_SubCta2
        '
        Me.txCC_SubCta2.BackColor = System.Drawing.Color.White
        Me.txCC_SubCta2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_SubCta2.ForeColor = System.Drawing.Color.Navy
        Me.txCC_SubCta2.Location = New System.Drawing.Point(390, 141)
        Me.txCC_SubCta2.MaxLength = 250
        Me.txCC_SubCta2.Name = "txCC_SubCta2"
        Me.txCC_SubCta2.Size = New System.Drawing.Size(351, 21)
        Me.txCC_SubCta2.TabIndex = 26
        Me.txCC_SubCta2.Tag = "SubCtaDe"
        '
        'txCC_SubCta1
        '
        Me.txCC_SubCta1.BackColor = System.Drawing.Color.White
        Me.txCC_SubCta1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_SubCta1.ForeColor = System.Drawing.Color.Navy
        Me.txCC_SubCta1.Location = New System.Drawing.Point(145, 141)
        Me.txCC_SubCta1.MaxLength = 250
        Me.txCC_SubCta1.Name = "txCC_SubCta1"
        Me.txCC_SubCta1.Size = New System.Drawing.Size(236, 21)
        Me.txCC_SubCta1.TabIndex = 24
        Me.txCC_SubCta1.Tag = "SubCtaDe"
        '
        'lbCC_SubCta
        '
        Me.lbCC_SubCta.AutoSize = True
        Me.lbCC_SubCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_SubCta.Location = New System.Drawing.Point(10, 144)
        Me.lbCC_SubCta.Name = "lbCC_SubCta"
        Me.lbCC_SubCta.Size = New System.Drawing.Size(91, 15)
        Me.lbCC_SubCta.TabIndex = 23
        Me.lbCC_SubCta.Text = "Subcuenta de :"
        '
        'txCC_TipoCta
        '
        Me.txCC_TipoCta.BackColor = System.Drawing.Color.White
        Me.txCC_TipoCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_TipoCta.ForeColor = System.Drawing.Color.Navy
        Me.txCC_TipoCta.Location = New System.Drawing.Point(145, 57)
        Me.txCC_TipoCta.MaxLength = 250
        Me.txCC_TipoCta.Name = "txCC_TipoCta"
        Me.txCC_TipoCta.Size = New System.Drawing.Size(236, 21)
        Me.txCC_TipoCta.TabIndex = 10
        Me.txCC_TipoCta.Tag = "TipoCuenta"
        '
        'lbCC_TipoCta
        '
        Me.lbCC_TipoCta.AutoSize = True
        Me.lbCC_TipoCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_TipoCta.Location = New System.Drawing.Point(10, 60)
        Me.lbCC_TipoCta.Name = "lbCC_TipoCta"
        Me.lbCC_TipoCta.Size = New System.Drawing.Size(96, 15)
        Me.lbCC_TipoCta.TabIndex = 9
        Me.lbCC_TipoCta.Text = "Tipo de cuenta :"
        '
        'txCC_Nom
        '
        Me.txCC_Nom.BackColor = System.Drawing.Color.White
        Me.txCC_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Nom.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Nom.Location = New System.Drawing.Point(145, 30)
        Me.txCC_Nom.MaxLength = 250
        Me.txCC_Nom.Name = "txCC_Nom"
        Me.txCC_Nom.Size = New System.Drawing.Size(596, 21)
        Me.txCC_Nom.TabIndex = 7
        Me.txCC_Nom.Tag = "NomCta"
        '
        'lbCC_Nom
        '
        Me.lbCC_Nom.AutoSize = True
        Me.lbCC_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Nom.Location = New System.Drawing.Point(10, 33)
        Me.lbCC_Nom.Name = "lbCC_Nom"
        Me.lbCC_Nom.Size = New System.Drawing.Size(127, 15)
        Me.lbCC_Nom.TabIndex = 6
        Me.lbCC_Nom.Text = "Nombre de la cuenta:"
        '
        'txCC_ID
        '
        Me.txCC_ID.BackColor = System.Drawing.Color.White
        Me.txCC_ID.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_ID.ForeColor = System.Drawing.Color.Navy
        Me.txCC_ID.Location = New System.Drawing.Point(556, 3)
        Me.txCC_ID.MaxLength = 15
        Me.txCC_ID.Name = "txCC_ID"
        Me.txCC_ID.Size = New System.Drawing.Size(65, 21)
        Me.txCC_ID.TabIndex = 4
        Me.txCC_ID.Tag = "IdCta"
        Me.txCC_ID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCC_ID
        '
        Me.lbCC_ID.AutoSize = True
        Me.lbCC_ID.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_ID.Location = New System.Drawing.Point(532, 6)
        Me.lbCC_ID.Name = "lbCC_ID"
        Me.lbCC_ID.Size = New System.Drawing.Size(21, 15)
        Me.lbCC_ID.TabIndex = 3
        Me.lbCC_ID.Text = "ID:"
        '
        'txCC_Num
        '
        Me.txCC_Num.BackColor = System.Drawing.Color.White
        Me.txCC_Num.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Num.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Num.Location = New System.Drawing.Point(145, 3)
        Me.txCC_Num.MaxLength = 250
        Me.txCC_Num.Name = "txCC_Num"
        Me.txCC_Num.Size = New System.Drawing.Size(236, 21)
        Me.txCC_Num.TabIndex = 2
        Me.txCC_Num.Tag = "NumCta"
        '
        'lbCC_Num
        '
        Me.lbCC_Num.AutoSize = True
        Me.lbCC_Num.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Num.Location = New System.Drawing.Point(10, 6)
        Me.lbCC_Num.Name = "lbCC_Num"
        Me.lbCC_Num.Size = New System.Drawing.Size(114, 15)
        Me.lbCC_Num.TabIndex = 0
        Me.lbCC_Num.Text = "Número de cuenta:"
        '
        'txCC_CASAT2
        '
        Me.txCC_CASAT2.BackColor = System.Drawing.Color.White
        Me.txCC_CASAT2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CASAT2.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CASAT2.Location = New System.Drawing.Point(390, 168)
        Me.txCC_CASAT2.MaxLength = 100
        Me.txCC_CASAT2.Name = "txCC_CASAT2"
        Me.txCC_CASAT2.Size = New System.Drawing.Size(351, 21)
        Me.txCC_CASAT2.TabIndex = 31
        Me.txCC_CASAT2.Tag = "CodAgrup"
        '
        'panNiveles
        '
        Me.panNiveles.BackColor = System.Drawing.Color.WhiteSmoke
        Me.panNiveles.Controls.Add(Me.lbNiveles)
        Me.panNiveles.Controls.Add(Me.tvNiveles)
        Me.panNiveles.Location = New System.Drawing.Point(750, 50)
        Me.panNiveles.MinimumSize = New System.Drawing.Size(380, 250)
        Me.panNiveles.Name = "panNiveles"
        Me.panNiveles.Size = New System.Drawing.Size(382, 250)
        Me.panNiveles.TabIndex = 40
        '
        'lbNiveles
        '
        Me.lbNiveles.AutoSize = True
        Me.lbNiveles.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbNiveles.Location = New System.Drawing.Point(3, 1)
        Me.lbNiveles.Name = "lbNiveles"
        Me.lbNiveles.Size = New System.Drawing.Size(185, 15)
        Me.lbNiveles.TabIndex = 1
        Me.lbNiveles.Text = "Listado de Cuentas por Niveles:"
        '
        'tvNiveles
        '
        Me.tvNiveles.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tvNiveles.ForeColor = System.Drawing.Color.Navy
        Me.tvNiveles.Location = New System.Drawing.Point(3, 20)
        Me.tvNiveles.Name = "tvNiveles"
        Me.tvNiveles.Size = New System.Drawing.Size(376, 97)
        Me.tvNiveles.TabIndex = 0
        '
        'panCL_PV
        '
        Me.panCL_PV.BackColor = System.Drawing.Color.Gainsboro
        Me.panCL_PV.Controls.Add(Me.chkCC_EsCombustible)
        Me.panCL_PV.Controls.Add(Me.txPorcCoprop)
        Me.panCL_PV.Controls.Add(Me.lbPorcCoprop)
        Me.panCL_PV.Controls.Add(Me.chkCC_Coprop)
        Me.panCL_PV.Controls.Add(Me.cbPV_Pais2)
        Me.panCL_PV.Controls.Add(Me.lbPV_Pais2)
        Me.panCL_PV.Controls.Add(Me.cbPV_Pais1)
        Me.panCL_PV.Controls.Add(Me.txPV_Pais)
        Me.panCL_PV.Controls.Add(Me.lbPV_Pais)
        Me.panCL_PV.Controls.Add(Me.lbPV_IdFiscal2)
        Me.panCL_PV.Controls.Add(Me.txPV_IdFiscal)
        Me.panCL_PV.Controls.Add(Me.lbPV_IdFiscal)
        Me.panCL_PV.Controls.Add(Me.cbPV_TipoOp)
        Me.panCL_PV.Controls.Add(Me.txPV_TipoOp)
        Me.panCL_PV.Controls.Add(Me.lbPV_TipoOp)
        Me.panCL_PV.Controls.Add(Me.cbPV_TipoTercero)
        Me.panCL_PV.Controls.Add(Me.txPV_TipoTercero)
        Me.panCL_PV.Controls.Add(Me.lbPV_TipoTercero)
        Me.panCL_PV.Controls.Add(Me.cbCtaAsoc2)
        Me.panCL_PV.Controls.Add(Me.cbCtaAsoc1)
        Me.panCL_PV.Controls.Add(Me.txCtaAsoc2)
        Me.panCL_PV.Controls.Add(Me.txCtaAsoc1)
        Me.panCL_PV.Controls.Add(Me.lbCtaAsoc)
        Me.panCL_PV.Controls.Add(Me.txRFC)
        Me.panCL_PV.Controls.Add(Me.lbRFC)
        Me.panCL_PV.Controls.Add(Me.lbCL_PV)
        Me.panCL_PV.Location = New System.Drawing.Point(0, 250)
        Me.panCL_PV.Name = "panCL_PV"
        Me.panCL_PV.Size = New System.Drawing.Size(771, 150)
        Me.panCL_PV.TabIndex = 41
        Me.panCL_PV.Visible = False
        '
        'chkCC_EsCombustible
        '
        Me.chkCC_EsCombustible.AutoSize = True
        Me.chkCC_EsCombustible.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCC_EsCombustible.ForeColor = System.Drawing.Color.MediumBlue
        Me.chkCC_EsCombustible.Location = New System.Drawing.Point(529, 111)
        Me.chkCC_EsCombustible.Name = "chkCC_EsCombustible"
        Me.chkCC_EsCombustible.Size = New System.Drawing.Size(149, 18)
        Me.chkCC_EsCombustible.TabIndex = 54
        Me.chkCC_EsCombustible.Tag = "EsCombustible"
        Me.chkCC_EsCombustible.Text = "Gasto de Combustible"
        Me.chkCC_EsCombustible.UseVisualStyleBackColor = True
        '
        'txPorcCoprop
        '
        Me.txPorcCoprop.BackColor = System.Drawing.Color.White
        Me.txPorcCoprop.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPorcCoprop.ForeColor = System.Drawing.Color.Navy
        Me.txPorcCoprop.Location = New System.Drawing.Point(677, 28)
        Me.txPorcCoprop.MaxLength = 30
        Me.txPorcCoprop.Name = "txPorcCoprop"
        Me.txPorcCoprop.Size = New System.Drawing.Size(74, 21)
        Me.txPorcCoprop.TabIndex = 53
        Me.txPorcCoprop.Tag = "FactorAplicacion"
        Me.txPorcCoprop.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbPorcCoprop
        '
        Me.lbPorcCoprop.AutoSize = True
        Me.lbPorcCoprop.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPorcCoprop.Location = New System.Drawing.Point(500, 31)
        Me.lbPorcCoprop.Name = "lbPorcCoprop"
        Me.lbPorcCoprop.Size = New System.Drawing.Size(167, 15)
        Me.lbPorcCoprop.TabIndex = 52
        Me.lbPorcCoprop.Text = "Porcentaje de Copropiedad :"
        '
        'chkCC_Coprop
        '
        Me.chkCC_Coprop.AutoSize = True
        Me.chkCC_Coprop.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCC_Coprop.ForeColor = System.Drawing.Color.MediumBlue
        Me.chkCC_Coprop.Location = New System.Drawing.Point(529, 4)
        Me.chkCC_Coprop.Name = "chkCC_Coprop"
        Me.chkCC_Coprop.Size = New System.Drawing.Size(222, 18)
        Me.chkCC_Coprop.TabIndex = 51
        Me.chkCC_Coprop.Tag = "CoPropiedad"
        Me.chkCC_Coprop.Text = "Manejo de Cliente con Copropiedad"
        Me.chkCC_Coprop.UseVisualStyleBackColor = True
        '
        'cbPV_Pais2
        '
        Me.cbPV_Pais2.FormattingEnabled = True
        Me.cbPV_Pais2.Location = New System.Drawing.Point(384, 163)
        Me.cbPV_Pais2.Name = "cbPV_Pais2"
        Me.cbPV_Pais2.Size = New System.Drawing.Size(74, 22)
        Me.cbPV_Pais2.TabIndex = 46
        Me.cbPV_Pais2.Tag = ""
        '
        'lbPV_Pais2
        '
        Me.lbPV_Pais2.AutoSize = True
        Me.lbPV_Pais2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPV_Pais2.ForeColor = System.Drawing.Color.Red
        Me.lbPV_Pais2.Location = New System.Drawing.Point(507, 167)
        Me.lbPV_Pais2.Name = "lbPV_Pais2"
        Me.lbPV_Pais2.Size = New System.Drawing.Size(212, 15)
        Me.lbPV_Pais2.TabIndex = 45
        Me.lbPV_Pais2.Text = "* solo para proveedores extranjeros"
        '
        'cbPV_Pais1
        '
        Me.cbPV_Pais1.FormattingEnabled = True
        Me.cbPV_Pais1.Location = New System.Drawing.Point(242, 163)
        Me.cbPV_Pais1.Name = "cbPV_Pais1"
        Me.cbPV_Pais1.Size = New System.Drawing.Size(74, 22)
        Me.cbPV_Pais1.TabIndex = 44
        Me.cbPV_Pais1.Tag = ""
        '
        'txPV_Pais
        '
        Me.txPV_Pais.BackColor = System.Drawing.Color.White
        Me.txPV_Pais.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPV_Pais.ForeColor = System.Drawing.Color.Navy
        Me.txPV_Pais.Location = New System.Drawing.Point(201, 164)
        Me.txPV_Pais.MaxLength = 250
        Me.txPV_Pais.Name = "txPV_Pais"
        Me.txPV_Pais.Size = New System.Drawing.Size(300, 21)
        Me.txPV_Pais.TabIndex = 43
        Me.txPV_Pais.Tag = "Pais_IVA"
        '
        'lbPV_Pais
        '
        Me.lbPV_Pais.AutoSize = True
        Me.lbPV_Pais.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPV_Pais.Location = New System.Drawing.Point(20, 167)
        Me.lbPV_Pais.Name = "lbPV_Pais"
        Me.lbPV_Pais.Size = New System.Drawing.Size(159, 15)
        Me.lbPV_Pais.TabIndex = 42
        Me.lbPV_Pais.Text = "País de Residencia (DIOT) :"
        '
        'lbPV_IdFiscal2
        '
        Me.lbPV_IdFiscal2.AutoSize = True
        Me.lbPV_IdFiscal2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPV_IdFiscal2.ForeColor = System.Drawing.Color.Red
        Me.lbPV_IdFiscal2.Location = New System.Drawing.Point(506, 140)
        Me.lbPV_IdFiscal2.Name = "lbPV_IdFiscal2"
        Me.lbPV_IdFiscal2.Size = New System.Drawing.Size(212, 15)
        Me.lbPV_IdFiscal2.TabIndex = 41
        Me.lbPV_IdFiscal2.Text = "* solo para proveedores extranjeros"
        '
        'txPV_IdFiscal
        '
        Me.txPV_IdFiscal.BackColor = System.Drawing.Color.White
        Me.txPV_IdFiscal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPV_IdFiscal.ForeColor = System.Drawing.Color.Navy
        Me.txPV_IdFiscal.Location = New System.Drawing.Point(201, 137)
        Me.txPV_IdFiscal.MaxLength = 250
        Me.txPV_IdFiscal.Name = "txPV_IdFiscal"
        Me.txPV_IdFiscal.Size = New System.Drawing.Size(300, 21)
        Me.txPV_IdFiscal.TabIndex = 40
        Me.txPV_IdFiscal.Tag = "IdFiscal"
        '
        'lbPV_IdFiscal
        '
        Me.lbPV_IdFiscal.AutoSize = True
        Me.lbPV_IdFiscal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPV_IdFiscal.Location = New System.Drawing.Point(20, 140)
        Me.lbPV_IdFiscal.Name = "lbPV_IdFiscal"
        Me.lbPV_IdFiscal.Size = New System.Drawing.Size(163, 15)
        Me.lbPV_IdFiscal.TabIndex = 39
        Me.lbPV_IdFiscal.Text = "Número de ID Fiscal (DIOT) :"
        '
        'cbPV_TipoOp
        '
        Me.cbPV_TipoOp.FormattingEnabled = True
        Me.cbPV_TipoOp.Location = New System.Drawing.Point(241, 109)
        Me.cbPV_TipoOp.Name = "cbPV_TipoOp"
        Me.cbPV_TipoOp.Size = New System.Drawing.Size(116, 22)
        Me.cbPV_TipoOp.TabIndex = 38
        Me.cbPV_TipoOp.Tag = ""
        '
        'txPV_TipoOp
        '
        Me.txPV_TipoOp.BackColor = System.Drawing.Color.White
        Me.txPV_TipoOp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPV_TipoOp.ForeColor = System.Drawing.Color.Navy
        Me.txPV_TipoOp.Location = New System.Drawing.Point(201, 110)
        Me.txPV_TipoOp.MaxLength = 250
        Me.txPV_TipoOp.Name = "txPV_TipoOp"
        Me.txPV_TipoOp.Size = New System.Drawing.Size(300, 21)
        Me.txPV_TipoOp.TabIndex = 37
        Me.txPV_TipoOp.Tag = "IdTipoOp"
        '
        'lbPV_TipoOp
        '
        Me.lbPV_TipoOp.AutoSize = True
        Me.lbPV_TipoOp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPV_TipoOp.Location = New System.Drawing.Point(20, 113)
        Me.lbPV_TipoOp.Name = "lbPV_TipoOp"
        Me.lbPV_TipoOp.Size = New System.Drawing.Size(154, 15)
        Me.lbPV_TipoOp.TabIndex = 36
        Me.lbPV_TipoOp.Text = "Tipo de Operación (DIOT) :"
        '
        'cbPV_TipoTercero
        '
        Me.cbPV_TipoTercero.FormattingEnabled = True
        Me.cbPV_TipoTercero.Location = New System.Drawing.Point(241, 81)
        Me.cbPV_TipoTercero.Name = "cbPV_TipoTercero"
        Me.cbPV_TipoTercero.Size = New System.Drawing.Size(116, 22)
        Me.cbPV_TipoTercero.TabIndex = 35
        Me.cbPV_TipoTercero.Tag = ""
        '
        'txPV_TipoTercero
        '
        Me.txPV_TipoTercero.BackColor = System.Drawing.Color.White
        Me.txPV_TipoTercero.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPV_TipoTercero.ForeColor = System.Drawing.Color.Navy
        Me.txPV_TipoTercero.Location = New System.Drawing.Point(201, 82)
        Me.txPV_TipoTercero.MaxLength = 250
        Me.txPV_TipoTercero.Name = "txPV_TipoTercero"
        Me.txPV_TipoTercero.Size = New System.Drawing.Size(300, 21)
        Me.txPV_TipoTercero.TabIndex = 34
        Me.txPV_TipoTercero.Tag = "IdTipoProv"
        '
        'lbPV_TipoTercero
        '
        Me.lbPV_TipoTercero.AutoSize = True
        Me.lbPV_TipoTercero.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPV_TipoTercero.Location = New System.Drawing.Point(20, 85)
        Me.lbPV_TipoTercero.Name = "lbPV_TipoTercero"
        Me.lbPV_TipoTercero.Size = New System.Drawing.Size(139, 15)
        Me.lbPV_TipoTercero.TabIndex = 33
        Me.lbPV_TipoTercero.Text = "Tipo de Tercero (DIOT) :"
        '
        'cbCtaAsoc2
        '
        Me.cbCtaAsoc2.FormattingEnabled = True
        Me.cbCtaAsoc2.Location = New System.Drawing.Point(431, 54)
        Me.cbCtaAsoc2.Name = "cbCtaAsoc2"
        Me.cbCtaAsoc2.Size = New System.Drawing.Size(162, 22)
        Me.cbCtaAsoc2.TabIndex = 32
        Me.cbCtaAsoc2.Tag = ""
        '
        'cbCtaAsoc1
        '
        Me.cbCtaAsoc1.FormattingEnabled = True
        Me.cbCtaAsoc1.Location = New System.Drawing.Point(242, 54)
        Me.cbCtaAsoc1.Name = "cbCtaAsoc1"
        Me.cbCtaAsoc1.Size = New System.Drawing.Size(116, 22)
        Me.cbCtaAsoc1.TabIndex = 30
        Me.cbCtaAsoc1.Tag = ""
        '
        'txCtaAsoc2
        '
        Me.txCtaAsoc2.BackColor = System.Drawing.Color.White
        Me.txCtaAsoc2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCtaAsoc2.ForeColor = System.Drawing.Color.Navy
        Me.txCtaAsoc2.Location = New System.Drawing.Point(400, 55)
        Me.txCtaAsoc2.MaxLength = 250
        Me.txCtaAsoc2.Name = "txCtaAsoc2"
        Me.txCtaAsoc2.Size = New System.Drawing.Size(351, 21)
        Me.txCtaAsoc2.TabIndex = 31
        Me.txCtaAsoc2.Tag = "SubCtaDe"
        '
        'txCtaAsoc1
        '
        Me.txCtaAsoc1.BackColor = System.Drawing.Color.White
        Me.txCtaAsoc1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCtaAsoc1.ForeColor = System.Drawing.Color.Navy
        Me.txCtaAsoc1.Location = New System.Drawing.Point(201, 55)
        Me.txCtaAsoc1.MaxLength = 250
        Me.txCtaAsoc1.Name = "txCtaAsoc1"
        Me.txCtaAsoc1.Size = New System.Drawing.Size(190, 21)
        Me.txCtaAsoc1.TabIndex = 29
        Me.txCtaAsoc1.Tag = "SubCtaDe"
        '
        'lbCtaAsoc
        '
        Me.lbCtaAsoc.AutoSize = True
        Me.lbCtaAsoc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCtaAsoc.Location = New System.Drawing.Point(20, 58)
        Me.lbCtaAsoc.Name = "lbCtaAsoc"
        Me.lbCtaAsoc.Size = New System.Drawing.Size(165, 15)
        Me.lbCtaAsoc.TabIndex = 28
        Me.lbCtaAsoc.Text = "Cuenta de Gastos asociada:"
        '
        'txRFC
        '
        Me.txRFC.BackColor = System.Drawing.Color.White
        Me.txRFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txRFC.ForeColor = System.Drawing.Color.Navy
        Me.txRFC.Location = New System.Drawing.Point(70, 27)
        Me.txRFC.MaxLength = 30
        Me.txRFC.Name = "txRFC"
        Me.txRFC.Size = New System.Drawing.Size(133, 21)
        Me.txRFC.TabIndex = 4
        Me.txRFC.Tag = "NumCta"
        '
        'lbRFC
        '
        Me.lbRFC.AutoSize = True
        Me.lbRFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRFC.Location = New System.Drawing.Point(21, 30)
        Me.lbRFC.Name = "lbRFC"
        Me.lbRFC.Size = New System.Drawing.Size(43, 15)
        Me.lbRFC.TabIndex = 3
        Me.lbRFC.Text = "R.F.C. :"
        '
        'lbCL_PV
        '
        Me.lbCL_PV.AutoSize = True
        Me.lbCL_PV.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCL_PV.ForeColor = System.Drawing.Color.Navy
        Me.lbCL_PV.Location = New System.Drawing.Point(21, 7)
        Me.lbCL_PV.Name = "lbCL_PV"
        Me.lbCL_PV.Size = New System.Drawing.Size(109, 15)
        Me.lbCL_PV.TabIndex = 2
        Me.lbCL_PV.Text = "Datos de Clientes:"
        '
        'panBAN
        '
        Me.panBAN.BackColor = System.Drawing.Color.Gainsboro
        Me.panBAN.Controls.Add(Me.cbBAN_Datos3)
        Me.panBAN.Controls.Add(Me.txBAN_Datos3)
        Me.panBAN.Controls.Add(Me.cbBAN_Datos2)
        Me.panBAN.Controls.Add(Me.cbBAN_Datos1)
        Me.panBAN.Controls.Add(Me.txBAN_Datos2)
        Me.panBAN.Controls.Add(Me.txBAN_NumCta)
        Me.panBAN.Controls.Add(Me.lbBAN_NumCta)
        Me.panBAN.Controls.Add(Me.txBAN_Datos1)
        Me.panBAN.Controls.Add(Me.lbBAN_Datos)
        Me.panBAN.Controls.Add(Me.lbBAN)
        Me.panBAN.Location = New System.Drawing.Point(0, 300)
        Me.panBAN.Name = "panBAN"
        Me.panBAN.Size = New System.Drawing.Size(771, 93)
        Me.panBAN.TabIndex = 42
        Me.panBAN.Visible = False
        '
        'cbBAN_Datos3
        '
        Me.cbBAN_Datos3.FormattingEnabled = True
        Me.cbBAN_Datos3.Location = New System.Drawing.Point(431, 26)
        Me.cbBAN_Datos3.Name = "cbBAN_Datos3"
        Me.cbBAN_Datos3.Size = New System.Drawing.Size(279, 22)
        Me.cbBAN_Datos3.TabIndex = 8
        Me.cbBAN_Datos3.Tag = ""
        '
        'txBAN_Datos3
        '
        Me.txBAN_Datos3.BackColor = System.Drawing.Color.White
        Me.txBAN_Datos3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAN_Datos3.ForeColor = System.Drawing.Color.Navy
        Me.txBAN_Datos3.Location = New System.Drawing.Point(432, 27)
        Me.txBAN_Datos3.MaxLength = 250
        Me.txBAN_Datos3.Name = "txBAN_Datos3"
        Me.txBAN_Datos3.Size = New System.Drawing.Size(312, 21)
        Me.txBAN_Datos3.TabIndex = 7
        Me.txBAN_Datos3.Tag = "SubCtaDe"
        '
        'cbBAN_Datos2
        '
        Me.cbBAN_Datos2.FormattingEnabled = True
        Me.cbBAN_Datos2.Location = New System.Drawing.Point(247, 26)
        Me.cbBAN_Datos2.Name = "cbBAN_Datos2"
        Me.cbBAN_Datos2.Size = New System.Drawing.Size(148, 22)
        Me.cbBAN_Datos2.TabIndex = 6
        Me.cbBAN_Datos2.Tag = ""
        '
        'cbBAN_Datos1
        '
        Me.cbBAN_Datos1.FormattingEnabled = True
        Me.cbBAN_Datos1.Location = New System.Drawing.Point(156, 26)
        Me.cbBAN_Datos1.Name = "cbBAN_Datos1"
        Me.cbBAN_Datos1.Size = New System.Drawing.Size(67, 22)
        Me.cbBAN_Datos1.TabIndex = 4
        Me.cbBAN_Datos1.Tag = ""
        '
        'txBAN_Datos2
        '
        Me.txBAN_Datos2.BackColor = System.Drawing.Color.White
        Me.txBAN_Datos2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAN_Datos2.ForeColor = System.Drawing.Color.Navy
        Me.txBAN_Datos2.Location = New System.Drawing.Point(247, 27)
        Me.txBAN_Datos2.MaxLength = 250
        Me.txBAN_Datos2.Name = "txBAN_Datos2"
        Me.txBAN_Datos2.Size = New System.Drawing.Size(178, 21)
        Me.txBAN_Datos2.TabIndex = 5
        Me.txBAN_Datos2.Tag = "SubCtaDe"
        '
        'txBAN_NumCta
        '
        Me.txBAN_NumCta.BackColor = System.Drawing.Color.White
        Me.txBAN_NumCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAN_NumCta.ForeColor = System.Drawing.Color.Navy
        Me.txBAN_NumCta.Location = New System.Drawing.Point(156, 55)
        Me.txBAN_NumCta.MaxLength = 50
        Me.txBAN_NumCta.Name = "txBAN_NumCta"
        Me.txBAN_NumCta.Size = New System.Drawing.Size(190, 21)
        Me.txBAN_NumCta.TabIndex = 10
        Me.txBAN_NumCta.Tag = "SubCtaDe"
        '
        'lbBAN_NumCta
        '
        Me.lbBAN_NumCta.AutoSize = True
        Me.lbBAN_NumCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBAN_NumCta.Location = New System.Drawing.Point(20, 58)
        Me.lbBAN_NumCta.Name = "lbBAN_NumCta"
        Me.lbBAN_NumCta.Size = New System.Drawing.Size(115, 15)
        Me.lbBAN_NumCta.TabIndex = 9
        Me.lbBAN_NumCta.Text = "Número de Cuenta:"
        '
        'txBAN_Datos1
        '
        Me.txBAN_Datos1.BackColor = System.Drawing.Color.White
        Me.txBAN_Datos1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAN_Datos1.ForeColor = System.Drawing.Color.Navy
        Me.txBAN_Datos1.Location = New System.Drawing.Point(156, 27)
        Me.txBAN_Datos1.MaxLength = 30
        Me.txBAN_Datos1.Name = "txBAN_Datos1"
        Me.txBAN_Datos1.Size = New System.Drawing.Size(85, 21)
        Me.txBAN_Datos1.TabIndex = 3
        Me.txBAN_Datos1.Tag = "NumCta"
        '
        'lbBAN_Datos
        '
        Me.lbBAN_Datos.AutoSize = True
        Me.lbBAN_Datos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBAN_Datos.Location = New System.Drawing.Point(21, 30)
        Me.lbBAN_Datos.Name = "lbBAN_Datos"
        Me.lbBAN_Datos.Size = New System.Drawing.Size(102, 15)
        Me.lbBAN_Datos.TabIndex = 2
        Me.lbBAN_Datos.Text = "Datos del Banco:"
        '
        'lbBAN
        '
        Me.lbBAN.AutoSize = True
        Me.lbBAN.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBAN.ForeColor = System.Drawing.Color.Navy
        Me.lbBAN.Location = New System.Drawing.Point(21, 7)
        Me.lbBAN.Name = "lbBAN"
        Me.lbBAN.Size = New System.Drawing.Size(172, 15)
        Me.lbBAN.TabIndex = 1
        Me.lbBAN.Text = "Datos de Bancos Nacionales:"
        '
        'frmCC_Consulta
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(771, 461)
        Me.Controls.Add(Me.panCL_PV)
        Me.Controls.Add(Me.panCC)
        Me.Controls.Add(Me.panBAN)
        Me.Controls.Add(Me.panNiveles)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(780, 350)
        Me.Name = "frmCC_Consulta"
        Me.Text = "Catálogo de cuentas"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.panCC.ResumeLayout(False)
        Me.panCC.PerformLayout()
        Me.panNiveles.ResumeLayout(False)
        Me.panNiveles.PerformLayout()
        Me.panCL_PV.ResumeLayout(False)
        Me.panCL_PV.PerformLayout()
        Me.panBAN.ResumeLayout(False)
        Me.panBAN.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

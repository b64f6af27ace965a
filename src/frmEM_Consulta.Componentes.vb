Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEM_Consulta))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.cmdDeshacer = New System.Windows.Forms.ToolStripButton()
        Me.cmdEliminar = New System.Windows.Forms.ToolStripButton()
        Me.cmdModificar = New System.Windows.Forms.ToolStripButton()
        Me.tsss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.tc1 = New System.Windows.Forms.TabControl()
        Me.tp1 = New System.Windows.Forms.TabPage()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.txEM_Ubic = New System.Windows.Forms.TextBox()
        Me.lbEM_Ubic = New System.Windows.Forms.Label()
        Me.txEM_Regimen = New System.Windows.Forms.TextBox()
        Me.lbEM_Regimen = New System.Windows.Forms.Label()
        Me.txEM_NoInt = New System.Windows.Forms.TextBox()
        Me.lbEM_NoInt = New System.Windows.Forms.Label()
        Me.txEM_Mun = New System.Windows.Forms.TextBox()
        Me.lbEM_Mun = New System.Windows.Forms.Label()
        Me.txEM_NoExt = New System.Windows.Forms.TextBox()
        Me.lbEM_NoExt = New System.Windows.Forms.Label()
        Me.txEM_EMail = New System.Windows.Forms.TextBox()
        Me.lbEM_EMail = New System.Windows.Forms.Label()
        Me.txEM_Tel = New System.Windows.Forms.TextBox()
        Me.lbEM_Tel = New System.Windows.Forms.Label()
        Me.txEM_CP = New System.Windows.Forms.TextBox()
        Me.lbEM_CP = New System.Windows.Forms.Label()
        Me.txEM_Edo = New System.Windows.Forms.TextBox()
        Me.lbEM_Edo = New System.Windows.Forms.Label()
        Me.txEM_Cd = New System.Windows.Forms.TextBox()
        Me.lbEM_Cd = New System.Windows.Forms.Label()
        Me.txEM_Col = New System.Windows.Forms.TextBox()
        Me.lbEM_Col = New System.Windows.Forms.Label()
        Me.txEM_Calle = New System.Windows.Forms.TextBox()
        Me.lbEM_Calle = New System.Windows.Forms.Label()
        Me.txEM_RFC = New System.Windows.Forms.TextBox()
        Me.lbEM_RFC = New System.Windows.Forms.Label()
        Me.txEM_Nom = New System.Windows.Forms.TextBox()
        Me.lbEM_Nom = New System.Windows.Forms.Label()
        Me.tp2 = New System.Windows.Forms.TabPage()
        Me.panCC = New System.Windows.Forms.Panel()
        Me.chkCC_Coprop = New System.Windows.Forms.CheckBox()
        Me.lbCC_NivelDetermanaISR = New System.Windows.Forms.Label()
        Me.cbCC_NivelDetermanaISR = New System.Windows.Forms.ComboBox()
        Me.txCC_NivelDetermanaISR = New System.Windows.Forms.TextBox()
        Me.chkCC_ManejoCodAgrup = New System.Windows.Forms.CheckBox()
        Me.cmdCargarCatalogo2 = New System.Windows.Forms.Button()
        Me.cmdCargarCatalogo1 = New System.Windows.Forms.Button()
        Me.txCC_CantCuentas = New System.Windows.Forms.TextBox()
        Me.lbCantCuentas = New System.Windows.Forms.Label()
        Me.chkCC_FormatoMostarSubCta = New System.Windows.Forms.CheckBox()
        Me.chkCC_FormatoRelleno = New System.Windows.Forms.CheckBox()
        Me.panCC_CarBloq = New System.Windows.Forms.Panel()
        Me.txCC_CarBloq20 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq20 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq19 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq19 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq18 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq18 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq17 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq17 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq16 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq16 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq15 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq15 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq14 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq14 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq13 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq13 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq12 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq12 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq11 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq11 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq10 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq10 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq9 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq9 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq8 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq8 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq7 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq7 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq6 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq6 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq5 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq5 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq4 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq4 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq3 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq3 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq2 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq2 = New System.Windows.Forms.Label()
        Me.txCC_CarBloq1 = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq1 = New System.Windows.Forms.Label()
        Me.cbCC_Formato = New System.Windows.Forms.ComboBox()
        Me.chkCC_Config = New System.Windows.Forms.CheckBox()
        Me.cmdCC_Ayuda = New System.Windows.Forms.Button()
        Me.chlCC_TipoCar = New System.Windows.Forms.CheckedListBox()
        Me.cmdCC_ManejoBloq1 = New System.Windows.Forms.Button()
        Me.chlCC_ManejoBloq = New System.Windows.Forms.CheckedListBox()
        Me.cmdCC_CarBloq1 = New System.Windows.Forms.Button()
        Me.txCC_CarTot = New System.Windows.Forms.TextBox()
        Me.lbCC_CarTot = New System.Windows.Forms.Label()
        Me.txCC_CarBloq = New System.Windows.Forms.TextBox()
        Me.lbCC_CarBloq = New System.Windows.Forms.Label()
        Me.lbCC_TipoCar = New System.Windows.Forms.Label()
        Me.lbCC_ManejoBloq = New System.Windows.Forms.Label()
        Me.txCC_Bloq = New System.Windows.Forms.TextBox()
        Me.lbCC_Bloq = New System.Windows.Forms.Label()
        Me.txCC_Formato = New System.Windows.Forms.TextBox()
        Me.lbCC_Formato = New System.Windows.Forms.Label()
        Me.cmdCC_CarBloq2 = New System.Windows.Forms.Button()
        Me.cmdCC_ManejoBloq2 = New System.Windows.Forms.Button()
        Me.cbCC_ManejoBloq = New System.Windows.Forms.ComboBox()
        Me.txCC_ManejoBloq = New System.Windows.Forms.TextBox()
        Me.tp4 = New System.Windows.Forms.TabPage()
        Me.panCP = New System.Windows.Forms.Panel()
        Me.cbCP_BancoAsoc = New System.Windows.Forms.ComboBox()
        Me.lbCP_BancoAsoc = New System.Windows.Forms.Label()
        Me.cbCP_TipoPolPred = New System.Windows.Forms.ComboBox()
        Me.txCP_TipoPolPred = New System.Windows.Forms.TextBox()
        Me.lbCP_TipoPolPred = New System.Windows.Forms.Label()
        Me.txCP_BancoAsoc = New System.Windows.Forms.TextBox()
        Me.tp5 = New System.Windows.Forms.TabPage()
        Me.panCP_CFDI = New System.Windows.Forms.Panel()
        Me.picCP_ImpCFDI_ManejoDIA0 = New System.Windows.Forms.PictureBox()
        Me.chkCP_ImpCFDI_ManejoDIA3 = New System.Windows.Forms.CheckBox()
        Me.chkCP_ImpCFDI_ManejoDIA2 = New System.Windows.Forms.CheckBox()
        Me.picCP_ImpCFDI_ManejoDIA3 = New System.Windows.Forms.PictureBox()
        Me.picCP_ImpCFDI_ManejoDIA2 = New System.Windows.Forms.PictureBox()
        Me.picCP_ImpCFDI_ManejoDIA1 = New System.Windows.Forms.PictureBox()
        Me.chkCP_ImpCFDI_ManejoPV = New System.Windows.Forms.CheckBox()
        Me.chkCP_ImpCFDI_ManejoDIA1 = New System.Windows.Forms.CheckBox()
        Me.chkCP_ImpCFDI_Banco_x_Mov = New System.Windows.Forms.CheckBox()
        Me.panCP_CFDI_Ctas = New System.Windows.Forms.Panel()
        Me.chkCP_ImpCFDI_MovFormaPago = New System.Windows.Forms.CheckBox()
        Me.chkCP_ImpCFDI_PublicoGeneralPorNombre = New System.Windows.Forms.CheckBox()
        Me.lbCP_Num_IVA_AC = New System.Windows.Forms.Label()
        Me.cbCta_Costos2 = New System.Windows.Forms.ComboBox()
        Me.txCta_Costos2 = New System.Windows.Forms.TextBox()
        Me.cbCta_Costos1 = New System.Windows.Forms.ComboBox()
        Me.txCta_Costos1 = New System.Windows.Forms.TextBox()
        Me.lbCta_Costos = New System.Windows.Forms.Label()
        Me.cbCta_Ingresos2 = New System.Windows.Forms.ComboBox()
        Me.txCta_Ingresos2 = New System.Windows.Forms.TextBox()
        Me.cbCta_Ingresos1 = New System.Windows.Forms.ComboBox()
        Me.txCta_Ingresos1 = New System.Windows.Forms.TextBox()
        Me.lbCta_Ingresos = New System.Windows.Forms.Label()
        Me.cbCP_Nom_IVA_TP = New System.Windows.Forms.ComboBox()
        Me.cbCP_Nom_IVA_TR = New System.Windows.Forms.ComboBox()
        Me.txCP_Nom_IVA_TP = New System.Windows.Forms.TextBox()
        Me.txCP_Nom_IVA_TR = New System.Windows.Forms.TextBox()
        Me.cbCP_Num_IVA_TP = New System.Windows.Forms.ComboBox()
        Me.cbCP_Num_IVA_TR = New System.Windows.Forms.ComboBox()
        Me.txCP_Num_IVA_TP = New System.Windows.Forms.TextBox()
        Me.lbCP_Num_IVA_TP = New System.Windows.Forms.Label()
        Me.txCP_Num_IVA_TR = New System.Windows.Forms.TextBox()
        Me.lbCP_Num_IVA_TR = New System.Windows.Forms.Label()
        Me.cbCP_Nom_IVA_AP = New System.Windows.Forms.ComboBox()
        Me.cbCP_Nom_IVA_AC = New System.Windows.Forms.ComboBox()
        Me.txCP_Nom_IVA_AP = New System.Windows.Forms.TextBox()
        Me.txCP_Nom_IVA_AC = New System.Windows.Forms.TextBox()
        Me.cbCP_Num_IVA_AP = New System.Windows.Forms.ComboBox()
        Me.cbCP_Num_IVA_AC = New System.Windows.Forms.ComboBox()
        Me.txCP_Num_IVA_AP = New System.Windows.Forms.TextBox()
        Me.lbCP_Num_IVA_AP = New System.Windows.Forms.Label()
        Me.txCP_Num_IVA_AC = New System.Windows.Forms.TextBox()
        Me.tp3 = New System.Windows.Forms.TabPage()
        Me.chkManejoOpenSSL = New System.Windows.Forms.CheckBox()
        Me.chkTimbradoClieCerSaltoLinea = New System.Windows.Forms.CheckBox()
        Me.chkTimbradoCont = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ts1.SuspendLayout()
        Me.tc1.SuspendLayout()
        Me.tp1.SuspendLayout()
        Me.panel1.SuspendLayout()
        Me.tp2.SuspendLayout()
        Me.panCC.SuspendLayout()
        Me.panCC_CarBloq.SuspendLayout()
        Me.tp4.SuspendLayout()
        Me.panCP.SuspendLayout()
        Me.tp5.SuspendLayout()
        Me.panCP_CFDI.SuspendLayout()
        CType(Me.picCP_ImpCFDI_ManejoDIA0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCP_ImpCFDI_ManejoDIA3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCP_ImpCFDI_ManejoDIA2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCP_ImpCFDI_ManejoDIA1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panCP_CFDI_Ctas.SuspendLayout()
        Me.tp3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.cmdDeshacer, Me.cmdEliminar, Me.cmdModificar, Me.tsss1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(904, 46)
        Me.ts1.TabIndex = 27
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
        'cmdEliminar
        '
        Me.cmdEliminar.Image = CType(resources.GetObject("cmdEliminar.Image"), System.Drawing.Image)
        Me.cmdEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEliminar.Name = "cmdEliminar"
        Me.cmdEliminar.Size = New System.Drawing.Size(138, 43)
        Me.cmdEliminar.Text = "Eliminar Ejercicio Actual"
        Me.cmdEliminar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdEliminar.ToolTipText = "Elimina concepto seleccionado"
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
        'cmdSalir
        '
        Me.cmdSalir.Image = My.Resources.Resources.Salir
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(51, 43)
        Me.cmdSalir.Text = "   Salir   "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tc1
        '
        Me.tc1.Controls.Add(Me.tp1)
        Me.tc1.Controls.Add(Me.tp2)
        Me.tc1.Controls.Add(Me.tp4)
        Me.tc1.Controls.Add(Me.tp5)
        Me.tc1.Controls.Add(Me.tp3)
        Me.tc1.Location = New System.Drawing.Point(12, 56)
        Me.tc1.MinimumSize = New System.Drawing.Size(780, 245)
        Me.tc1.Name = "tc1"
        Me.tc1.SelectedIndex = 0
        Me.tc1.Size = New System.Drawing.Size(880, 463)
        Me.tc1.TabIndex = 1
        '
        'tp1
        '
        Me.tp1.Controls.Add(Me.panel1)
        Me.tp1.Location = New System.Drawing.Point(4, 23)
        Me.tp1.Name = "tp1"
        Me.tp1.Padding = New System.Windows.Forms.Padding(3)
        Me.tp1.Size = New System.Drawing.Size(872, 410)
        Me.tp1.TabIndex = 0
        Me.tp1.Text = "      Datos Generales      "
        Me.tp1.UseVisualStyleBackColor = True
        '
        'panel1
        '
        Me.panel1.BackColor = System.Drawing.Color.Transparent
        Me.panel1.Controls.Add(Me.txEM_Ubic)
        Me.panel1.Controls.Add(Me.lbEM_Ubic)
        Me.panel1.Controls.Add(Me.txEM_Regimen)
        Me.panel1.Controls.Add(Me.lbEM_Regimen)
        Me.panel1.Controls.Add(Me.txEM_NoInt)
        Me.panel1.Controls.Add(Me.lbEM_NoInt)
        Me.panel1.Controls.Add(Me.txEM_Mun)
        Me.panel1.Controls.Add(Me.lbEM_Mun)
        Me.panel1.Controls.Add(Me.txEM_NoExt)
        Me.panel1.Controls.Add(Me.lbEM_NoExt)
        Me.panel1.Controls.Add(Me.txEM_EMail)
        Me.panel1.Controls.Add(Me.lbEM_EMail)
        Me.panel1.Controls.Add(Me.txEM_Tel)
        Me.panel1.Controls.Add(Me.lbEM_Tel)
        Me.panel1.Controls.Add(Me.txEM_CP)
        Me.panel1.Controls.Add(Me.lbEM_CP)
        Me.panel1.Controls.Add(Me.txEM_Edo)
        Me.panel1.Controls.Add(Me.lbEM_Edo)
        Me.panel1.Controls.Add(Me.txEM_Cd)
        Me.panel1.Controls.Add(Me.lbEM_Cd)
        Me.panel1.Controls.Add(Me.txEM_Col)
        Me.panel1.Controls.Add(Me.lbEM_Col)
        Me.panel1.Controls.Add(Me.txEM_Calle)
        Me.panel1.Controls.Add(Me.lbEM_Calle)
        Me.panel1.Controls.Add(Me.txEM_RFC)
        Me.panel1.Controls.Add(Me.lbEM_RFC)
        Me.panel1.Controls.Add(Me.txEM_Nom)
        Me.panel1.Controls.Add(Me.lbEM_Nom)
        Me.panel1.Location = New System.Drawing.Point(0, 10)
        Me.panel1.MinimumSize = New System.Drawing.Size(760, 202)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(760, 252)
        Me.panel1.TabIndex = 0
        '
        'txEM_Ubic
        '
        Me.txEM_Ubic.BackColor = System.Drawing.Color.White
        Me.txEM_Ubic.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_Ubic.ForeColor = System.Drawing.Color.Navy
        Me.txEM_Ubic.Location = New System.Drawing.Point(258, 190)
        Me.txEM_Ubic.MaxLength = 100
        Me.txEM_Ubic.Multiline = True
        Me.txEM_Ubic.Name = "txEM_Ubic"
        Me.txEM_Ubic.Size = New System.Drawing.Size(483, 40)
        Me.txEM_Ubic.TabIndex = 29
        Me.txEM_Ubic.Tag = ""
        '
        'lbEM_Ubic
        '
        Me.lbEM_Ubic.AutoSize = True
        Me.lbEM_Ubic.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_Ubic.Location = New System.Drawing.Point(195, 194)
        Me.lbEM_Ubic.Name = "lbEM_Ubic"
        Me.lbEM_Ubic.Size = New System.Drawing.Size(57, 14)
        Me.lbEM_Ubic.TabIndex = 28
        Me.lbEM_Ubic.Text = "Ubicación:"
        '
        'txEM_Regimen
        '
        Me.txEM_Regimen.BackColor = System.Drawing.Color.White
        Me.txEM_Regimen.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_Regimen.ForeColor = System.Drawing.Color.Navy
        Me.txEM_Regimen.Location = New System.Drawing.Point(95, 138)
        Me.txEM_Regimen.MaxLength = 100
        Me.txEM_Regimen.Name = "txEM_Regimen"
        Me.txEM_Regimen.Size = New System.Drawing.Size(647, 21)
        Me.txEM_Regimen.TabIndex = 27
        Me.txEM_Regimen.Tag = "RegimenFiscal"
        '
        'lbEM_Regimen
        '
        Me.lbEM_Regimen.AutoSize = True
        Me.lbEM_Regimen.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_Regimen.Location = New System.Drawing.Point(10, 141)
        Me.lbEM_Regimen.Name = "lbEM_Regimen"
        Me.lbEM_Regimen.Size = New System.Drawing.Size(80, 14)
        Me.lbEM_Regimen.TabIndex = 26
        Me.lbEM_Regimen.Text = "Régimen fiscal:"
        '
        'txEM_NoInt
        '
        Me.txEM_NoInt.BackColor = System.Drawing.Color.White
        Me.txEM_NoInt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_NoInt.ForeColor = System.Drawing.Color.Navy
        Me.txEM_NoInt.Location = New System.Drawing.Point(631, 30)
        Me.txEM_NoInt.MaxLength = 50
        Me.txEM_NoInt.Name = "txEM_NoInt"
        Me.txEM_NoInt.Size = New System.Drawing.Size(110, 21)
        Me.txEM_NoInt.TabIndex = 11
        Me.txEM_NoInt.Tag = "Dom_NumInt"
        '
        'lbEM_NoInt
        '
        Me.lbEM_NoInt.AutoSize = True
        Me.lbEM_NoInt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_NoInt.Location = New System.Drawing.Point(576, 33)
        Me.lbEM_NoInt.Name = "lbEM_NoInt"
        Me.lbEM_NoInt.Size = New System.Drawing.Size(48, 15)
        Me.lbEM_NoInt.TabIndex = 10
        Me.lbEM_NoInt.Text = "No. Int.:"
        '
        'txEM_Mun
        '
        Me.txEM_Mun.BackColor = System.Drawing.Color.White
        Me.txEM_Mun.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_Mun.ForeColor = System.Drawing.Color.Navy
        Me.txEM_Mun.Location = New System.Drawing.Point(513, 57)
        Me.txEM_Mun.MaxLength = 100
        Me.txEM_Mun.Name = "txEM_Mun"
        Me.txEM_Mun.Size = New System.Drawing.Size(228, 21)
        Me.txEM_Mun.TabIndex = 15
        Me.txEM_Mun.Tag = "Dom_Municipio"
        '
        'lbEM_Mun
        '
        Me.lbEM_Mun.AutoSize = True
        Me.lbEM_Mun.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_Mun.Location = New System.Drawing.Point(387, 60)
        Me.lbEM_Mun.Name = "lbEM_Mun"
        Me.lbEM_Mun.Size = New System.Drawing.Size(116, 14)
        Me.lbEM_Mun.TabIndex = 14
        Me.lbEM_Mun.Text = "Delegación / Municipio:"
        '
        'txEM_NoExt
        '
        Me.txEM_NoExt.BackColor = System.Drawing.Color.White
        Me.txEM_NoExt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_NoExt.ForeColor = System.Drawing.Color.Navy
        Me.txEM_NoExt.Location = New System.Drawing.Point(442, 30)
        Me.txEM_NoExt.MaxLength = 50
        Me.txEM_NoExt.Name = "txEM_NoExt"
        Me.txEM_NoExt.Size = New System.Drawing.Size(125, 21)
        Me.txEM_NoExt.TabIndex = 9
        Me.txEM_NoExt.Tag = "Dom_NumExt"
        '
        'lbEM_NoExt
        '
        Me.lbEM_NoExt.AutoSize = True
        Me.lbEM_NoExt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_NoExt.Location = New System.Drawing.Point(387, 33)
        Me.lbEM_NoExt.Name = "lbEM_NoExt"
        Me.lbEM_NoExt.Size = New System.Drawing.Size(52, 15)
        Me.lbEM_NoExt.TabIndex = 8
        Me.lbEM_NoExt.Text = "No. Ext.:"
        '
        'txEM_EMail
        '
        Me.txEM_EMail.BackColor = System.Drawing.Color.White
        Me.txEM_EMail.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_EMail.ForeColor = System.Drawing.Color.Navy
        Me.txEM_EMail.Location = New System.Drawing.Point(513, 111)
        Me.txEM_EMail.MaxLength = 100
        Me.txEM_EMail.Name = "txEM_EMail"
        Me.txEM_EMail.Size = New System.Drawing.Size(228, 21)
        Me.txEM_EMail.TabIndex = 25
        Me.txEM_EMail.Tag = "Correo"
        '
        'lbEM_EMail
        '
        Me.lbEM_EMail.AutoSize = True
        Me.lbEM_EMail.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_EMail.Location = New System.Drawing.Point(387, 114)
        Me.lbEM_EMail.Name = "lbEM_EMail"
        Me.lbEM_EMail.Size = New System.Drawing.Size(116, 15)
        Me.lbEM_EMail.TabIndex = 24
        Me.lbEM_EMail.Text = "Correo Electrónico:"
        '
        'txEM_Tel
        '
        Me.txEM_Tel.BackColor = System.Drawing.Color.White
        Me.txEM_Tel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_Tel.ForeColor = System.Drawing.Color.Navy
        Me.txEM_Tel.Location = New System.Drawing.Point(95, 111)
        Me.txEM_Tel.MaxLength = 100
        Me.txEM_Tel.Name = "txEM_Tel"
        Me.txEM_Tel.Size = New System.Drawing.Size(286, 21)
        Me.txEM_Tel.TabIndex = 23
        Me.txEM_Tel.Tag = "Telefono"
        '
        'lbEM_Tel
        '
        Me.lbEM_Tel.AutoSize = True
        Me.lbEM_Tel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_Tel.Location = New System.Drawing.Point(10, 114)
        Me.lbEM_Tel.Name = "lbEM_Tel"
        Me.lbEM_Tel.Size = New System.Drawing.Size(73, 15)
        Me.lbEM_Tel.TabIndex = 22
        Me.lbEM_Tel.Text = "Telefono(s):"
        '
        'txEM_CP
        '
        Me.txEM_CP.BackColor = System.Drawing.Color.White
        Me.txEM_CP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_CP.ForeColor = System.Drawing.Color.Navy
        Me.txEM_CP.Location = New System.Drawing.Point(686, 84)
        Me.txEM_CP.MaxLength = 5
        Me.txEM_CP.Name = "txEM_CP"
        Me.txEM_CP.Size = New System.Drawing.Size(56, 21)
        Me.txEM_CP.TabIndex = 21
        Me.txEM_CP.Tag = "CodPost"
        Me.txEM_CP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbEM_CP
        '
        Me.lbEM_CP.AutoSize = True
        Me.lbEM_CP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_CP.Location = New System.Drawing.Point(650, 87)
        Me.lbEM_CP.Name = "lbEM_CP"
        Me.lbEM_CP.Size = New System.Drawing.Size(30, 15)
        Me.lbEM_CP.TabIndex = 20
        Me.lbEM_CP.Text = "C.P.:"
        '
        'txEM_Edo
        '
        Me.txEM_Edo.BackColor = System.Drawing.Color.White
        Me.txEM_Edo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_Edo.ForeColor = System.Drawing.Color.Navy
        Me.txEM_Edo.Location = New System.Drawing.Point(442, 84)
        Me.txEM_Edo.MaxLength = 100
        Me.txEM_Edo.Name = "txEM_Edo"
        Me.txEM_Edo.Size = New System.Drawing.Size(202, 21)
        Me.txEM_Edo.TabIndex = 19
        Me.txEM_Edo.Tag = "Estado"
        '
        'lbEM_Edo
        '
        Me.lbEM_Edo.AutoSize = True
        Me.lbEM_Edo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_Edo.Location = New System.Drawing.Point(387, 87)
        Me.lbEM_Edo.Name = "lbEM_Edo"
        Me.lbEM_Edo.Size = New System.Drawing.Size(49, 15)
        Me.lbEM_Edo.TabIndex = 18
        Me.lbEM_Edo.Text = "Estado:"
        '
        'txEM_Cd
        '
        Me.txEM_Cd.BackColor = System.Drawing.Color.White
        Me.txEM_Cd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_Cd.ForeColor = System.Drawing.Color.Navy
        Me.txEM_Cd.Location = New System.Drawing.Point(95, 84)
        Me.txEM_Cd.MaxLength = 100
        Me.txEM_Cd.Name = "txEM_Cd"
        Me.txEM_Cd.Size = New System.Drawing.Size(286, 21)
        Me.txEM_Cd.TabIndex = 17
        Me.txEM_Cd.Tag = "Ciudad"
        '
        'lbEM_Cd
        '
        Me.lbEM_Cd.AutoSize = True
        Me.lbEM_Cd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_Cd.Location = New System.Drawing.Point(10, 87)
        Me.lbEM_Cd.Name = "lbEM_Cd"
        Me.lbEM_Cd.Size = New System.Drawing.Size(49, 15)
        Me.lbEM_Cd.TabIndex = 16
        Me.lbEM_Cd.Text = "Ciudad:"
        '
        'txEM_Col
        '
        Me.txEM_Col.BackColor = System.Drawing.Color.White
        Me.txEM_Col.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_Col.ForeColor = System.Drawing.Color.Navy
        Me.txEM_Col.Location = New System.Drawing.Point(95, 57)
        Me.txEM_Col.MaxLength = 100
        Me.txEM_Col.Name = "txEM_Col"
        Me.txEM_Col.Size = New System.Drawing.Size(286, 21)
        Me.txEM_Col.TabIndex = 13
        Me.txEM_Col.Tag = "Dom_Colonia"
        '
        'lbEM_Col
        '
        Me.lbEM_Col.AutoSize = True
        Me.lbEM_Col.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_Col.Location = New System.Drawing.Point(10, 60)
        Me.lbEM_Col.Name = "lbEM_Col"
        Me.lbEM_Col.Size = New System.Drawing.Size(52, 15)
        Me.lbEM_Col.TabIndex = 12
        Me.lbEM_Col.Text = "Colonia:"
        '
        'txEM_Calle
        '
        Me.txEM_Calle.BackColor = System.Drawing.Color.White
        Me.txEM_Calle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_Calle.ForeColor = System.Drawing.Color.Navy
        Me.txEM_Calle.Location = New System.Drawing.Point(95, 30)
        Me.txEM_Calle.MaxLength = 150
        Me.txEM_Calle.Name = "txEM_Calle"
        Me.txEM_Calle.Size = New System.Drawing.Size(286, 21)
        Me.txEM_Calle.TabIndex = 7
        Me.txEM_Calle.Tag = "Dom_Calle"
        '
        'lbEM_Calle
        '
        Me.lbEM_Calle.AutoSize = True
        Me.lbEM_Calle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_Calle.Location = New System.Drawing.Point(10, 33)
        Me.lbEM_Calle.Name = "lbEM_Calle"
        Me.lbEM_Calle.Size = New System.Drawing.Size(38, 15)
        Me.lbEM_Calle.TabIndex = 6
        Me.lbEM_Calle.Text = "Calle:"
        '
        'txEM_RFC
        '
        Me.txEM_RFC.BackColor = System.Drawing.Color.White
        Me.txEM_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_RFC.ForeColor = System.Drawing.Color.Navy
        Me.txEM_RFC.Location = New System.Drawing.Point(580, 3)
        Me.txEM_RFC.MaxLength = 15
        Me.txEM_RFC.Name = "txEM_RFC"
        Me.txEM_RFC.Size = New System.Drawing.Size(162, 21)
        Me.txEM_RFC.TabIndex = 5
        Me.txEM_RFC.Tag = "RFC"
        '
        'lbEM_RFC
        '
        Me.lbEM_RFC.AutoSize = True
        Me.lbEM_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_RFC.Location = New System.Drawing.Point(520, 6)
        Me.lbEM_RFC.Name = "lbEM_RFC"
        Me.lbEM_RFC.Size = New System.Drawing.Size(40, 15)
        Me.lbEM_RFC.TabIndex = 4
        Me.lbEM_RFC.Text = "R.F.C.:"
        '
        'txEM_Nom
        '
        Me.txEM_Nom.BackColor = System.Drawing.Color.White
        Me.txEM_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_Nom.ForeColor = System.Drawing.Color.Navy
        Me.txEM_Nom.Location = New System.Drawing.Point(95, 3)
        Me.txEM_Nom.MaxLength = 250
        Me.txEM_Nom.Name = "txEM_Nom"
        Me.txEM_Nom.Size = New System.Drawing.Size(419, 21)
        Me.txEM_Nom.TabIndex = 3
        Me.txEM_Nom.Tag = "NombreEmp"
        '
        'lbEM_Nom
        '
        Me.lbEM_Nom.AutoSize = True
        Me.lbEM_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_Nom.Location = New System.Drawing.Point(10, 6)
        Me.lbEM_Nom.Name = "lbEM_Nom"
        Me.lbEM_Nom.Size = New System.Drawing.Size(55, 15)
        Me.lbEM_Nom.TabIndex = 2
        Me.lbEM_Nom.Text = "Nombre:"
        '
        'tp2
        '
        Me.tp2.Controls.Add(Me.panCC)
        Me.tp2.Location = New System.Drawing.Point(4, 23)
        Me.tp2.Name = "tp2"
        Me.tp2.Size = New System.Drawing.Size(872, 410)
        Me.tp2.TabIndex = 2
        Me.tp2.Text = " Configuración del Catálogo de Cuentas "
        Me.tp2.UseVisualStyleBackColor = True
        '
        'panCC
        '
        Me.panCC.BackColor = System.Drawing.Color.Transparent
        Me.panCC.Controls.Add(Me.chkCC_Coprop)
        Me.panCC.Controls.Add(Me.lbCC_NivelDetermanaISR)
        Me.panCC.Controls.Add(Me.cbCC_NivelDetermanaISR)
        Me.panCC.Controls.Add(Me.txCC_NivelDetermanaISR)
        Me.panCC.Controls.Add(Me.chkCC_ManejoCodAgrup)
        Me.panCC.Controls.Add(Me.cmdCargarCatalogo2)
        Me.panCC.Controls.Add(Me.cmdCargarCatalogo1)
        Me.panCC.Controls.Add(Me.txCC_CantCuentas)
        Me.panCC.Controls.Add(Me.lbCantCuentas)
        Me.panCC.Controls.Add(Me.chkCC_FormatoMostarSubCta)
        Me.panCC.Controls.Add(Me.chkCC_FormatoRelleno)
        Me.panCC.Controls.Add(Me.panCC_CarBloq)
        Me.panCC.Controls.Add(Me.cbCC_Formato)
        Me.panCC.Controls.Add(Me.chkCC_Config)
        Me.panCC.Controls.Add(Me.cmdCC_Ayuda)
        Me.panCC.Controls.Add(Me.chlCC_TipoCar)
        Me.panCC.Controls.Add(Me.cmdCC_ManejoBloq1)
        Me.panCC.Controls.Add(Me.chlCC_ManejoBloq)
        Me.panCC.Controls.Add(Me.cmdCC_CarBloq1)
        Me.panCC.Controls.Add(Me.txCC_CarTot)
        Me.panCC.Controls.Add(Me.lbCC_CarTot)
        Me.panCC.Controls.Add(Me.txCC_CarBloq)
        Me.panCC.Controls.Add(Me.lbCC_CarBloq)
        Me.panCC.Controls.Add(Me.lbCC_TipoCar)
        Me.panCC.Controls.Add(Me.lbCC_ManejoBloq)
        Me.panCC.Controls.Add(Me.txCC_Bloq)
        Me.panCC.Controls.Add(Me.lbCC_Bloq)
        Me.panCC.Controls.Add(Me.txCC_Formato)
        Me.panCC.Controls.Add(Me.lbCC_Formato)
        Me.panCC.Controls.Add(Me.cmdCC_CarBloq2)
        Me.panCC.Controls.Add(Me.cmdCC_ManejoBloq2)
        Me.panCC.Controls.Add(Me.cbCC_ManejoBloq)
        Me.panCC.Controls.Add(Me.txCC_ManejoBloq)
        Me.panCC.Location = New System.Drawing.Point(0, 10)
        Me.panCC.MinimumSize = New System.Drawing.Size(760, 202)
        Me.panCC.Name = "panCC"
        Me.panCC.Size = New System.Drawing.Size(760, 355)
        Me.panCC.TabIndex = 0
        '
        'chkCC_Coprop
        '
        Me.chkCC_Coprop.AutoSize = True
        Me.chkCC_Coprop.Location = New System.Drawing.Point(12, 160)
        Me.chkCC_Coprop.Name = "chkCC_Coprop"
        Me.chkCC_Coprop.Size = New System.Drawing.Size(201, 18)
        Me.chkCC_Coprop.TabIndex = 50
        Me.chkCC_Coprop.Tag = ""
        Me.chkCC_Coprop.Text = "Manejo de Clientes con Copropiedad"
        Me.chkCC_Coprop.UseVisualStyleBackColor = True
        Me.chkCC_Coprop.Visible = False
        '
        'lbCC_NivelDetermanaISR
        '
        Me.lbCC_NivelDetermanaISR.AutoSize = True
        Me.lbCC_NivelDetermanaISR.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_NivelDetermanaISR.Location = New System.Drawing.Point(10, 113)
        Me.lbCC_NivelDetermanaISR.Name = "lbCC_NivelDetermanaISR"
        Me.lbCC_NivelDetermanaISR.Size = New System.Drawing.Size(266, 15)
        Me.lbCC_NivelDetermanaISR.TabIndex = 47
        Me.lbCC_NivelDetermanaISR.Text = "Nivel de Cuenta para la determinación del ISR:"
        '
        'cbCC_NivelDetermanaISR
        '
        Me.cbCC_NivelDetermanaISR.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_NivelDetermanaISR.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_NivelDetermanaISR.FormattingEnabled = True
        Me.cbCC_NivelDetermanaISR.Location = New System.Drawing.Point(287, 110)
        Me.cbCC_NivelDetermanaISR.Name = "cbCC_NivelDetermanaISR"
        Me.cbCC_NivelDetermanaISR.Size = New System.Drawing.Size(121, 22)
        Me.cbCC_NivelDetermanaISR.TabIndex = 49
        Me.cbCC_NivelDetermanaISR.Tag = ""
        '
        'txCC_NivelDetermanaISR
        '
        Me.txCC_NivelDetermanaISR.BackColor = System.Drawing.Color.White
        Me.txCC_NivelDetermanaISR.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_NivelDetermanaISR.ForeColor = System.Drawing.Color.Navy
        Me.txCC_NivelDetermanaISR.Location = New System.Drawing.Point(287, 110)
        Me.txCC_NivelDetermanaISR.MaxLength = 100
        Me.txCC_NivelDetermanaISR.Name = "txCC_NivelDetermanaISR"
        Me.txCC_NivelDetermanaISR.Size = New System.Drawing.Size(149, 21)
        Me.txCC_NivelDetermanaISR.TabIndex = 48
        Me.txCC_NivelDetermanaISR.Tag = ""
        '
        'chkCC_ManejoCodAgrup
        '
        Me.chkCC_ManejoCodAgrup.AutoSize = True
        Me.chkCC_ManejoCodAgrup.Location = New System.Drawing.Point(12, 136)
        Me.chkCC_ManejoCodAgrup.Name = "chkCC_ManejoCodAgrup"
        Me.chkCC_ManejoCodAgrup.Size = New System.Drawing.Size(337, 18)
        Me.chkCC_ManejoCodAgrup.TabIndex = 46
        Me.chkCC_ManejoCodAgrup.Tag = "CC_Config"
        Me.chkCC_ManejoCodAgrup.Text = "Manejo automático de Código Agrupador del SAT en SubCuentas"
        Me.chkCC_ManejoCodAgrup.UseVisualStyleBackColor = True
        '
        'cmdCargarCatalogo2
        '
        Me.cmdCargarCatalogo2.Image = My.Resources.Resources.Documentos
        Me.cmdCargarCatalogo2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCargarCatalogo2.Location = New System.Drawing.Point(440, 292)
        Me.cmdCargarCatalogo2.Name = "cmdCargarCatalogo2"
        Me.cmdCargarCatalogo2.Size = New System.Drawing.Size(300, 32)
        Me.cmdCargarCatalogo2.TabIndex = 45
        Me.cmdCargarCatalogo2.Text = "Cargar Catálogo de Cuentas predefinido por el SAT"
        Me.cmdCargarCatalogo2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdCargarCatalogo2.UseVisualStyleBackColor = True
        '
        'cmdCargarCatalogo1
        '
        Me.cmdCargarCatalogo1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCargarCatalogo1.Location = New System.Drawing.Point(440, 323)
        Me.cmdCargarCatalogo1.Name = "cmdCargarCatalogo1"
        Me.cmdCargarCatalogo1.Size = New System.Drawing.Size(300, 20)
        Me.cmdCargarCatalogo1.TabIndex = 44
        Me.cmdCargarCatalogo1.Text = "Cargar Catálogo de Cuentas predefinido"
        Me.cmdCargarCatalogo1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdCargarCatalogo1.UseVisualStyleBackColor = True
        '
        'txCC_CantCuentas
        '
        Me.txCC_CantCuentas.BackColor = System.Drawing.Color.White
        Me.txCC_CantCuentas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CantCuentas.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CantCuentas.Location = New System.Drawing.Point(143, 253)
        Me.txCC_CantCuentas.MaxLength = 50
        Me.txCC_CantCuentas.Name = "txCC_CantCuentas"
        Me.txCC_CantCuentas.Size = New System.Drawing.Size(55, 21)
        Me.txCC_CantCuentas.TabIndex = 43
        Me.txCC_CantCuentas.Tag = "CantCuentas"
        Me.txCC_CantCuentas.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCantCuentas
        '
        Me.lbCantCuentas.AutoSize = True
        Me.lbCantCuentas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCantCuentas.Location = New System.Drawing.Point(10, 256)
        Me.lbCantCuentas.Name = "lbCantCuentas"
        Me.lbCantCuentas.Size = New System.Drawing.Size(107, 15)
        Me.lbCantCuentas.TabIndex = 42
        Me.lbCantCuentas.Text = "Total de Cuentas :"
        '
        'chkCC_FormatoMostarSubCta
        '
        Me.chkCC_FormatoMostarSubCta.AutoSize = True
        Me.chkCC_FormatoMostarSubCta.Location = New System.Drawing.Point(389, 256)
        Me.chkCC_FormatoMostarSubCta.Name = "chkCC_FormatoMostarSubCta"
        Me.chkCC_FormatoMostarSubCta.Size = New System.Drawing.Size(331, 18)
        Me.chkCC_FormatoMostarSubCta.TabIndex = 39
        Me.chkCC_FormatoMostarSubCta.Tag = "CC_Config"
        Me.chkCC_FormatoMostarSubCta.Text = "Mostrar los caracteres de la subcuenta para cuentas de mayor"
        Me.chkCC_FormatoMostarSubCta.UseVisualStyleBackColor = True
        Me.chkCC_FormatoMostarSubCta.Visible = False
        '
        'chkCC_FormatoRelleno
        '
        Me.chkCC_FormatoRelleno.AutoSize = True
        Me.chkCC_FormatoRelleno.Location = New System.Drawing.Point(10, 256)
        Me.chkCC_FormatoRelleno.Name = "chkCC_FormatoRelleno"
        Me.chkCC_FormatoRelleno.Size = New System.Drawing.Size(320, 18)
        Me.chkCC_FormatoRelleno.TabIndex = 38
        Me.chkCC_FormatoRelleno.Tag = ""
        Me.chkCC_FormatoRelleno.Text = "Utilizar el caracter ""0"" en los caracteres faltantes del formato"
        Me.chkCC_FormatoRelleno.UseVisualStyleBackColor = True
        Me.chkCC_FormatoRelleno.Visible = False
        '
        'panCC_CarBloq
        '
        Me.panCC_CarBloq.BackColor = System.Drawing.Color.Gainsboro
        Me.panCC_CarBloq.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq20)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq20)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq19)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq19)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq18)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq18)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq17)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq17)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq16)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq16)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq15)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq15)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq14)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq14)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq13)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq13)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq12)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq12)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq11)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq11)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq10)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq10)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq9)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq9)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq8)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq8)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq7)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq7)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq6)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq6)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq5)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq5)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq4)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq4)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq3)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq3)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq2)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq2)
        Me.panCC_CarBloq.Controls.Add(Me.txCC_CarBloq1)
        Me.panCC_CarBloq.Controls.Add(Me.lbCC_CarBloq1)
        Me.panCC_CarBloq.Location = New System.Drawing.Point(73, 283)
        Me.panCC_CarBloq.Name = "panCC_CarBloq"
        Me.panCC_CarBloq.Size = New System.Drawing.Size(467, 146)
        Me.panCC_CarBloq.TabIndex = 2
        '
        'txCC_CarBloq20
        '
        Me.txCC_CarBloq20.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq20.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq20.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq20.Location = New System.Drawing.Point(420, 114)
        Me.txCC_CarBloq20.MaxLength = 2
        Me.txCC_CarBloq20.Name = "txCC_CarBloq20"
        Me.txCC_CarBloq20.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq20.TabIndex = 39
        Me.txCC_CarBloq20.Tag = "CC_CarBloq20"
        '
        'lbCC_CarBloq20
        '
        Me.lbCC_CarBloq20.AutoSize = True
        Me.lbCC_CarBloq20.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq20.Location = New System.Drawing.Point(348, 117)
        Me.lbCC_CarBloq20.Name = "lbCC_CarBloq20"
        Me.lbCC_CarBloq20.Size = New System.Drawing.Size(66, 15)
        Me.lbCC_CarBloq20.TabIndex = 38
        Me.lbCC_CarBloq20.Text = "Bloque 20:"
        '
        'txCC_CarBloq19
        '
        Me.txCC_CarBloq19.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq19.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq19.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq19.Location = New System.Drawing.Point(420, 87)
        Me.txCC_CarBloq19.MaxLength = 2
        Me.txCC_CarBloq19.Name = "txCC_CarBloq19"
        Me.txCC_CarBloq19.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq19.TabIndex = 37
        Me.txCC_CarBloq19.Tag = "CC_CarBloq19"
        '
        'lbCC_CarBloq19
        '
        Me.lbCC_CarBloq19.AutoSize = True
        Me.lbCC_CarBloq19.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq19.Location = New System.Drawing.Point(348, 90)
        Me.lbCC_CarBloq19.Name = "lbCC_CarBloq19"
        Me.lbCC_CarBloq19.Size = New System.Drawing.Size(66, 15)
        Me.lbCC_CarBloq19.TabIndex = 36
        Me.lbCC_CarBloq19.Text = "Bloque 19:"
        '
        'txCC_CarBloq18
        '
        Me.txCC_CarBloq18.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq18.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq18.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq18.Location = New System.Drawing.Point(420, 60)
        Me.txCC_CarBloq18.MaxLength = 2
        Me.txCC_CarBloq18.Name = "txCC_CarBloq18"
        Me.txCC_CarBloq18.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq18.TabIndex = 35
        Me.txCC_CarBloq18.Tag = "CC_CarBloq18"
        '
        'lbCC_CarBloq18
        '
        Me.lbCC_CarBloq18.AutoSize = True
        Me.lbCC_CarBloq18.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq18.Location = New System.Drawing.Point(348, 63)
        Me.lbCC_CarBloq18.Name = "lbCC_CarBloq18"
        Me.lbCC_CarBloq18.Size = New System.Drawing.Size(66, 15)
        Me.lbCC_CarBloq18.TabIndex = 34
        Me.lbCC_CarBloq18.Text = "Bloque 18:"
        '
        'txCC_CarBloq17
        '
        Me.txCC_CarBloq17.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq17.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq17.Location = New System.Drawing.Point(420, 33)
        Me.txCC_CarBloq17.MaxLength = 2
        Me.txCC_CarBloq17.Name = "txCC_CarBloq17"
        Me.txCC_CarBloq17.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq17.TabIndex = 33
        Me.txCC_CarBloq17.Tag = "CC_CarBloq17"
        '
        'lbCC_CarBloq17
        '
        Me.lbCC_CarBloq17.AutoSize = True
        Me.lbCC_CarBloq17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq17.Location = New System.Drawing.Point(349, 36)
        Me.lbCC_CarBloq17.Name = "lbCC_CarBloq17"
        Me.lbCC_CarBloq17.Size = New System.Drawing.Size(66, 15)
        Me.lbCC_CarBloq17.TabIndex = 32
        Me.lbCC_CarBloq17.Text = "Bloque 17:"
        '
        'txCC_CarBloq16
        '
        Me.txCC_CarBloq16.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq16.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq16.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq16.Location = New System.Drawing.Point(420, 6)
        Me.txCC_CarBloq16.MaxLength = 2
        Me.txCC_CarBloq16.Name = "txCC_CarBloq16"
        Me.txCC_CarBloq16.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq16.TabIndex = 31
        Me.txCC_CarBloq16.Tag = "CC_CarBloq16"
        '
        'lbCC_CarBloq16
        '
        Me.lbCC_CarBloq16.AutoSize = True
        Me.lbCC_CarBloq16.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq16.Location = New System.Drawing.Point(348, 9)
        Me.lbCC_CarBloq16.Name = "lbCC_CarBloq16"
        Me.lbCC_CarBloq16.Size = New System.Drawing.Size(66, 15)
        Me.lbCC_CarBloq16.TabIndex = 30
        Me.lbCC_CarBloq16.Text = "Bloque 16:"
        '
        'txCC_CarBloq15
        '
        Me.txCC_CarBloq15.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq15.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq15.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq15.Location = New System.Drawing.Point(294, 114)
        Me.txCC_CarBloq15.MaxLength = 2
        Me.txCC_CarBloq15.Name = "txCC_CarBloq15"
        Me.txCC_CarBloq15.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq15.TabIndex = 29
        Me.txCC_CarBloq15.Tag = "CC_CarBloq15"
        '
        'lbCC_CarBloq15
        '
        Me.lbCC_CarBloq15.AutoSize = True
        Me.lbCC_CarBloq15.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq15.Location = New System.Drawing.Point(221, 117)
        Me.lbCC_CarBloq15.Name = "lbCC_CarBloq15"
        Me.lbCC_CarBloq15.Size = New System.Drawing.Size(66, 15)
        Me.lbCC_CarBloq15.TabIndex = 28
        Me.lbCC_CarBloq15.Text = "Bloque 15:"
        '
        'txCC_CarBloq14
        '
        Me.txCC_CarBloq14.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq14.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq14.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq14.Location = New System.Drawing.Point(294, 87)
        Me.txCC_CarBloq14.MaxLength = 2
        Me.txCC_CarBloq14.Name = "txCC_CarBloq14"
        Me.txCC_CarBloq14.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq14.TabIndex = 27
        Me.txCC_CarBloq14.Tag = "CC_CarBloq14"
        '
        'lbCC_CarBloq14
        '
        Me.lbCC_CarBloq14.AutoSize = True
        Me.lbCC_CarBloq14.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq14.Location = New System.Drawing.Point(221, 90)
        Me.lbCC_CarBloq14.Name = "lbCC_CarBloq14"
        Me.lbCC_CarBloq14.Size = New System.Drawing.Size(66, 15)
        Me.lbCC_CarBloq14.TabIndex = 26
        Me.lbCC_CarBloq14.Text = "Bloque 14:"
        '
        'txCC_CarBloq13
        '
        Me.txCC_CarBloq13.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq13.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq13.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq13.Location = New System.Drawing.Point(294, 60)
        Me.txCC_CarBloq13.MaxLength = 2
        Me.txCC_CarBloq13.Name = "txCC_CarBloq13"
        Me.txCC_CarBloq13.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq13.TabIndex = 25
        Me.txCC_CarBloq13.Tag = "CC_CarBloq13"
        '
        'lbCC_CarBloq13
        '
        Me.lbCC_CarBloq13.AutoSize = True
        Me.lbCC_CarBloq13.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq13.Location = New System.Drawing.Point(221, 63)
        Me.lbCC_CarBloq13.Name = "lbCC_CarBloq13"
        Me.lbCC_CarBloq13.Size = New System.Drawing.Size(66, 15)
        Me.lbCC_CarBloq13.TabIndex = 24
        Me.lbCC_CarBloq13.Text = "Bloque 13:"
        '
        'txCC_CarBloq12
        '
        Me.txCC_CarBloq12.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq12.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq12.Location = New System.Drawing.Point(294, 33)
        Me.txCC_CarBloq12.MaxLength = 2
        Me.txCC_CarBloq12.Name = "txCC_CarBloq12"
        Me.txCC_CarBloq12.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq12.TabIndex = 23
        Me.txCC_CarBloq12.Tag = "CC_CarBloq12"
        '
        'lbCC_CarBloq12
        '
        Me.lbCC_CarBloq12.AutoSize = True
        Me.lbCC_CarBloq12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq12.Location = New System.Drawing.Point(222, 36)
        Me.lbCC_CarBloq12.Name = "lbCC_CarBloq12"
        Me.lbCC_CarBloq12.Size = New System.Drawing.Size(66, 15)
        Me.lbCC_CarBloq12.TabIndex = 22
        Me.lbCC_CarBloq12.Text = "Bloque 12:"
        '
        'txCC_CarBloq11
        '
        Me.txCC_CarBloq11.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq11.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq11.Location = New System.Drawing.Point(294, 6)
        Me.txCC_CarBloq11.MaxLength = 2
        Me.txCC_CarBloq11.Name = "txCC_CarBloq11"
        Me.txCC_CarBloq11.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq11.TabIndex = 21
        Me.txCC_CarBloq11.Tag = "CC_CarBloq11"
        '
        'lbCC_CarBloq11
        '
        Me.lbCC_CarBloq11.AutoSize = True
        Me.lbCC_CarBloq11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq11.Location = New System.Drawing.Point(221, 9)
        Me.lbCC_CarBloq11.Name = "lbCC_CarBloq11"
        Me.lbCC_CarBloq11.Size = New System.Drawing.Size(65, 15)
        Me.lbCC_CarBloq11.TabIndex = 20
        Me.lbCC_CarBloq11.Text = "Bloque 11:"
        '
        'txCC_CarBloq10
        '
        Me.txCC_CarBloq10.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq10.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq10.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq10.Location = New System.Drawing.Point(178, 114)
        Me.txCC_CarBloq10.MaxLength = 2
        Me.txCC_CarBloq10.Name = "txCC_CarBloq10"
        Me.txCC_CarBloq10.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq10.TabIndex = 19
        Me.txCC_CarBloq10.Tag = "CC_CarBloq10"
        '
        'lbCC_CarBloq10
        '
        Me.lbCC_CarBloq10.AutoSize = True
        Me.lbCC_CarBloq10.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq10.Location = New System.Drawing.Point(112, 117)
        Me.lbCC_CarBloq10.Name = "lbCC_CarBloq10"
        Me.lbCC_CarBloq10.Size = New System.Drawing.Size(66, 15)
        Me.lbCC_CarBloq10.TabIndex = 18
        Me.lbCC_CarBloq10.Text = "Bloque 10:"
        '
        'txCC_CarBloq9
        '
        Me.txCC_CarBloq9.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq9.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq9.Location = New System.Drawing.Point(178, 87)
        Me.txCC_CarBloq9.MaxLength = 2
        Me.txCC_CarBloq9.Name = "txCC_CarBloq9"
        Me.txCC_CarBloq9.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq9.TabIndex = 17
        Me.txCC_CarBloq9.Tag = "CC_CarBloq9"
        '
        'lbCC_CarBloq9
        '
        Me.lbCC_CarBloq9.AutoSize = True
        Me.lbCC_CarBloq9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq9.Location = New System.Drawing.Point(112, 90)
        Me.lbCC_CarBloq9.Name = "lbCC_CarBloq9"
        Me.lbCC_CarBloq9.Size = New System.Drawing.Size(59, 15)
        Me.lbCC_CarBloq9.TabIndex = 16
        Me.lbCC_CarBloq9.Text = "Bloque 9:"
        '
        'txCC_CarBloq8
        '
        Me.txCC_CarBloq8.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq8.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq8.Location = New System.Drawing.Point(178, 60)
        Me.txCC_CarBloq8.MaxLength = 2
        Me.txCC_CarBloq8.Name = "txCC_CarBloq8"
        Me.txCC_CarBloq8.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq8.TabIndex = 15
        Me.txCC_CarBloq8.Tag = "CC_CarBloq8"
        '
        'lbCC_CarBloq8
        '
        Me.lbCC_CarBloq8.AutoSize = True
        Me.lbCC_CarBloq8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq8.Location = New System.Drawing.Point(112, 63)
        Me.lbCC_CarBloq8.Name = "lbCC_CarBloq8"
        Me.lbCC_CarBloq8.Size = New System.Drawing.Size(59, 15)
        Me.lbCC_CarBloq8.TabIndex = 14
        Me.lbCC_CarBloq8.Text = "Bloque 8:"
        '
        'txCC_CarBloq7
        '
        Me.txCC_CarBloq7.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq7.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq7.Location = New System.Drawing.Point(178, 33)
        Me.txCC_CarBloq7.MaxLength = 2
        Me.txCC_CarBloq7.Name = "txCC_CarBloq7"
        Me.txCC_CarBloq7.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq7.TabIndex = 13
        Me.txCC_CarBloq7.Tag = "CC_CarBloq7"
        '
        'lbCC_CarBloq7
        '
        Me.lbCC_CarBloq7.AutoSize = True
        Me.lbCC_CarBloq7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq7.Location = New System.Drawing.Point(113, 36)
        Me.lbCC_CarBloq7.Name = "lbCC_CarBloq7"
        Me.lbCC_CarBloq7.Size = New System.Drawing.Size(59, 15)
        Me.lbCC_CarBloq7.TabIndex = 12
        Me.lbCC_CarBloq7.Text = "Bloque 7:"
        '
        'txCC_CarBloq6
        '
        Me.txCC_CarBloq6.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq6.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq6.Location = New System.Drawing.Point(178, 6)
        Me.txCC_CarBloq6.MaxLength = 2
        Me.txCC_CarBloq6.Name = "txCC_CarBloq6"
        Me.txCC_CarBloq6.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq6.TabIndex = 11
        Me.txCC_CarBloq6.Tag = "CC_CarBloq6"
        '
        'lbCC_CarBloq6
        '
        Me.lbCC_CarBloq6.AutoSize = True
        Me.lbCC_CarBloq6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq6.Location = New System.Drawing.Point(112, 9)
        Me.lbCC_CarBloq6.Name = "lbCC_CarBloq6"
        Me.lbCC_CarBloq6.Size = New System.Drawing.Size(59, 15)
        Me.lbCC_CarBloq6.TabIndex = 10
        Me.lbCC_CarBloq6.Text = "Bloque 6:"
        '
        'txCC_CarBloq5
        '
        Me.txCC_CarBloq5.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq5.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq5.Location = New System.Drawing.Point(69, 114)
        Me.txCC_CarBloq5.MaxLength = 2
        Me.txCC_CarBloq5.Name = "txCC_CarBloq5"
        Me.txCC_CarBloq5.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq5.TabIndex = 9
        Me.txCC_CarBloq5.Tag = "CC_CarBloq5"
        '
        'lbCC_CarBloq5
        '
        Me.lbCC_CarBloq5.AutoSize = True
        Me.lbCC_CarBloq5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq5.Location = New System.Drawing.Point(5, 117)
        Me.lbCC_CarBloq5.Name = "lbCC_CarBloq5"
        Me.lbCC_CarBloq5.Size = New System.Drawing.Size(59, 15)
        Me.lbCC_CarBloq5.TabIndex = 8
        Me.lbCC_CarBloq5.Text = "Bloque 5:"
        '
        'txCC_CarBloq4
        '
        Me.txCC_CarBloq4.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq4.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq4.Location = New System.Drawing.Point(69, 87)
        Me.txCC_CarBloq4.MaxLength = 2
        Me.txCC_CarBloq4.Name = "txCC_CarBloq4"
        Me.txCC_CarBloq4.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq4.TabIndex = 7
        Me.txCC_CarBloq4.Tag = "CC_CarBloq4"
        '
        'lbCC_CarBloq4
        '
        Me.lbCC_CarBloq4.AutoSize = True
        Me.lbCC_CarBloq4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq4.Location = New System.Drawing.Point(5, 90)
        Me.lbCC_CarBloq4.Name = "lbCC_CarBloq4"
        Me.lbCC_CarBloq4.Size = New System.Drawing.Size(59, 15)
        Me.lbCC_CarBloq4.TabIndex = 6
        Me.lbCC_CarBloq4.Text = "Bloque 4:"
        '
        'txCC_CarBloq3
        '
        Me.txCC_CarBloq3.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq3.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq3.Location = New System.Drawing.Point(69, 60)
        Me.txCC_CarBloq3.MaxLength = 2
        Me.txCC_CarBloq3.Name = "txCC_CarBloq3"
        Me.txCC_CarBloq3.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq3.TabIndex = 5
        Me.txCC_CarBloq3.Tag = "CC_CarBloq3"
        '
        'lbCC_CarBloq3
        '
        Me.lbCC_CarBloq3.AutoSize = True
        Me.lbCC_CarBloq3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq3.Location = New System.Drawing.Point(5, 63)
        Me.lbCC_CarBloq3.Name = "lbCC_CarBloq3"
        Me.lbCC_CarBloq3.Size = New System.Drawing.Size(59, 15)
        Me.lbCC_CarBloq3.TabIndex = 4
        Me.lbCC_CarBloq3.Text = "Bloque 3:"
        '
        'txCC_CarBloq2
        '
        Me.txCC_CarBloq2.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq2.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq2.Location = New System.Drawing.Point(69, 33)
        Me.txCC_CarBloq2.MaxLength = 2
        Me.txCC_CarBloq2.Name = "txCC_CarBloq2"
        Me.txCC_CarBloq2.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq2.TabIndex = 3
        Me.txCC_CarBloq2.Tag = "CC_CarBloq2"
        '
        'lbCC_CarBloq2
        '
        Me.lbCC_CarBloq2.AutoSize = True
        Me.lbCC_CarBloq2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq2.Location = New System.Drawing.Point(6, 36)
        Me.lbCC_CarBloq2.Name = "lbCC_CarBloq2"
        Me.lbCC_CarBloq2.Size = New System.Drawing.Size(59, 15)
        Me.lbCC_CarBloq2.TabIndex = 2
        Me.lbCC_CarBloq2.Text = "Bloque 2:"
        '
        'txCC_CarBloq1
        '
        Me.txCC_CarBloq1.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq1.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq1.Location = New System.Drawing.Point(69, 6)
        Me.txCC_CarBloq1.MaxLength = 2
        Me.txCC_CarBloq1.Name = "txCC_CarBloq1"
        Me.txCC_CarBloq1.Size = New System.Drawing.Size(37, 21)
        Me.txCC_CarBloq1.TabIndex = 1
        Me.txCC_CarBloq1.Tag = "CC_CarBloq1"
        '
        'lbCC_CarBloq1
        '
        Me.lbCC_CarBloq1.AutoSize = True
        Me.lbCC_CarBloq1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq1.Location = New System.Drawing.Point(5, 9)
        Me.lbCC_CarBloq1.Name = "lbCC_CarBloq1"
        Me.lbCC_CarBloq1.Size = New System.Drawing.Size(59, 15)
        Me.lbCC_CarBloq1.TabIndex = 0
        Me.lbCC_CarBloq1.Text = "Bloque 1:"
        '
        'cbCC_Formato
        '
        Me.cbCC_Formato.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_Formato.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_Formato.FormattingEnabled = True
        Me.cbCC_Formato.Items.AddRange(New Object() {"XXX-XXXX", "XXX-XX-XXX", "XXX-XXX-XXX", "XXX-XXX-XXXX", "XXX-XXX-XXXXX", "Formato Libre", "Especificado por el usuario"})
        Me.cbCC_Formato.Location = New System.Drawing.Point(149, 2)
        Me.cbCC_Formato.Name = "cbCC_Formato"
        Me.cbCC_Formato.Size = New System.Drawing.Size(254, 22)
        Me.cbCC_Formato.TabIndex = 3
        Me.cbCC_Formato.Tag = "CC_Formato1"
        '
        'chkCC_Config
        '
        Me.chkCC_Config.AutoSize = True
        Me.chkCC_Config.Location = New System.Drawing.Point(10, 280)
        Me.chkCC_Config.Name = "chkCC_Config"
        Me.chkCC_Config.Size = New System.Drawing.Size(242, 18)
        Me.chkCC_Config.TabIndex = 20
        Me.chkCC_Config.Tag = "CC_Config"
        Me.chkCC_Config.Text = "Configuración inicial del Catálogo de Cuentas"
        Me.chkCC_Config.UseVisualStyleBackColor = True
        '
        'cmdCC_Ayuda
        '
        Me.cmdCC_Ayuda.Image = My.Resources.Resources.Ayuda16
        Me.cmdCC_Ayuda.Location = New System.Drawing.Point(726, 279)
        Me.cmdCC_Ayuda.Name = "cmdCC_Ayuda"
        Me.cmdCC_Ayuda.Size = New System.Drawing.Size(30, 23)
        Me.cmdCC_Ayuda.TabIndex = 21
        Me.cmdCC_Ayuda.UseVisualStyleBackColor = True
        Me.cmdCC_Ayuda.Visible = False
        '
        'chlCC_TipoCar
        '
        Me.chlCC_TipoCar.FormattingEnabled = True
        Me.chlCC_TipoCar.Items.AddRange(New Object() {"Alfanumérico", "Solo Numérico"})
        Me.chlCC_TipoCar.Location = New System.Drawing.Point(149, 83)
        Me.chlCC_TipoCar.MultiColumn = True
        Me.chlCC_TipoCar.Name = "chlCC_TipoCar"
        Me.chlCC_TipoCar.Size = New System.Drawing.Size(287, 19)
        Me.chlCC_TipoCar.TabIndex = 19
        Me.chlCC_TipoCar.Tag = "CC_TipoCar"
        '
        'cmdCC_ManejoBloq1
        '
        Me.cmdCC_ManejoBloq1.Image = My.Resources.Resources.Nuevo_16
        Me.cmdCC_ManejoBloq1.Location = New System.Drawing.Point(442, 55)
        Me.cmdCC_ManejoBloq1.Name = "cmdCC_ManejoBloq1"
        Me.cmdCC_ManejoBloq1.Size = New System.Drawing.Size(30, 23)
        Me.cmdCC_ManejoBloq1.TabIndex = 15
        Me.cmdCC_ManejoBloq1.UseVisualStyleBackColor = True
        '
        'chlCC_ManejoBloq
        '
        Me.chlCC_ManejoBloq.BackColor = System.Drawing.Color.Gainsboro
        Me.chlCC_ManejoBloq.FormattingEnabled = True
        Me.chlCC_ManejoBloq.Items.AddRange(New Object() {"Cada bloque es un nivel de cuenta", "Los niveles son a partir de la cuenta de mayor", "Manejo manual de los niveles de cuenta"})
        Me.chlCC_ManejoBloq.Location = New System.Drawing.Point(477, 57)
        Me.chlCC_ManejoBloq.Name = "chlCC_ManejoBloq"
        Me.chlCC_ManejoBloq.Size = New System.Drawing.Size(264, 49)
        Me.chlCC_ManejoBloq.TabIndex = 17
        Me.chlCC_ManejoBloq.Tag = "CC_ManejoBloq1"
        '
        'cmdCC_CarBloq1
        '
        Me.cmdCC_CarBloq1.Image = My.Resources.Resources.Nuevo_16
        Me.cmdCC_CarBloq1.Location = New System.Drawing.Point(523, 28)
        Me.cmdCC_CarBloq1.Name = "cmdCC_CarBloq1"
        Me.cmdCC_CarBloq1.Size = New System.Drawing.Size(30, 23)
        Me.cmdCC_CarBloq1.TabIndex = 8
        Me.cmdCC_CarBloq1.UseVisualStyleBackColor = True
        '
        'txCC_CarTot
        '
        Me.txCC_CarTot.BackColor = System.Drawing.Color.White
        Me.txCC_CarTot.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarTot.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarTot.Location = New System.Drawing.Point(686, 30)
        Me.txCC_CarTot.MaxLength = 50
        Me.txCC_CarTot.Name = "txCC_CarTot"
        Me.txCC_CarTot.Size = New System.Drawing.Size(55, 21)
        Me.txCC_CarTot.TabIndex = 12
        Me.txCC_CarTot.Tag = "CC_CarTot"
        Me.txCC_CarTot.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCC_CarTot
        '
        Me.lbCC_CarTot.AutoSize = True
        Me.lbCC_CarTot.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarTot.Location = New System.Drawing.Point(559, 33)
        Me.lbCC_CarTot.Name = "lbCC_CarTot"
        Me.lbCC_CarTot.Size = New System.Drawing.Size(121, 15)
        Me.lbCC_CarTot.TabIndex = 11
        Me.lbCC_CarTot.Text = "Total de Caracteres:"
        '
        'txCC_CarBloq
        '
        Me.txCC_CarBloq.BackColor = System.Drawing.Color.White
        Me.txCC_CarBloq.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CarBloq.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CarBloq.Location = New System.Drawing.Point(390, 30)
        Me.txCC_CarBloq.MaxLength = 50
        Me.txCC_CarBloq.Name = "txCC_CarBloq"
        Me.txCC_CarBloq.Size = New System.Drawing.Size(127, 21)
        Me.txCC_CarBloq.TabIndex = 7
        Me.txCC_CarBloq.Tag = "CC_CarBloq"
        '
        'lbCC_CarBloq
        '
        Me.lbCC_CarBloq.AutoSize = True
        Me.lbCC_CarBloq.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CarBloq.Location = New System.Drawing.Point(243, 33)
        Me.lbCC_CarBloq.Name = "lbCC_CarBloq"
        Me.lbCC_CarBloq.Size = New System.Drawing.Size(138, 15)
        Me.lbCC_CarBloq.TabIndex = 0
        Me.lbCC_CarBloq.Text = "Caracteres por Bloque:"
        '
        'lbCC_TipoCar
        '
        Me.lbCC_TipoCar.AutoSize = True
        Me.lbCC_TipoCar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_TipoCar.Location = New System.Drawing.Point(10, 87)
        Me.lbCC_TipoCar.Name = "lbCC_TipoCar"
        Me.lbCC_TipoCar.Size = New System.Drawing.Size(118, 15)
        Me.lbCC_TipoCar.TabIndex = 18
        Me.lbCC_TipoCar.Text = "Tipo de Caracteres:"
        '
        'lbCC_ManejoBloq
        '
        Me.lbCC_ManejoBloq.AutoSize = True
        Me.lbCC_ManejoBloq.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_ManejoBloq.Location = New System.Drawing.Point(10, 60)
        Me.lbCC_ManejoBloq.Name = "lbCC_ManejoBloq"
        Me.lbCC_ManejoBloq.Size = New System.Drawing.Size(117, 15)
        Me.lbCC_ManejoBloq.TabIndex = 13
        Me.lbCC_ManejoBloq.Text = "Manejo de Bloques:"
        '
        'txCC_Bloq
        '
        Me.txCC_Bloq.BackColor = System.Drawing.Color.White
        Me.txCC_Bloq.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Bloq.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Bloq.Location = New System.Drawing.Point(149, 30)
        Me.txCC_Bloq.MaxLength = 150
        Me.txCC_Bloq.Name = "txCC_Bloq"
        Me.txCC_Bloq.Size = New System.Drawing.Size(88, 21)
        Me.txCC_Bloq.TabIndex = 5
        Me.txCC_Bloq.Tag = "CC_Bloq"
        Me.txCC_Bloq.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCC_Bloq
        '
        Me.lbCC_Bloq.AutoSize = True
        Me.lbCC_Bloq.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Bloq.Location = New System.Drawing.Point(10, 33)
        Me.lbCC_Bloq.Name = "lbCC_Bloq"
        Me.lbCC_Bloq.Size = New System.Drawing.Size(121, 15)
        Me.lbCC_Bloq.TabIndex = 4
        Me.lbCC_Bloq.Text = "Número de Bloques:"
        '
        'txCC_Formato
        '
        Me.txCC_Formato.BackColor = System.Drawing.Color.White
        Me.txCC_Formato.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Formato.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Formato.Location = New System.Drawing.Point(149, 3)
        Me.txCC_Formato.MaxLength = 250
        Me.txCC_Formato.Name = "txCC_Formato"
        Me.txCC_Formato.Size = New System.Drawing.Size(287, 21)
        Me.txCC_Formato.TabIndex = 2
        Me.txCC_Formato.Tag = "CC_Formato"
        '
        'lbCC_Formato
        '
        Me.lbCC_Formato.AutoSize = True
        Me.lbCC_Formato.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Formato.Location = New System.Drawing.Point(10, 6)
        Me.lbCC_Formato.Name = "lbCC_Formato"
        Me.lbCC_Formato.Size = New System.Drawing.Size(133, 15)
        Me.lbCC_Formato.TabIndex = 0
        Me.lbCC_Formato.Text = "Formato de la Cuenta :"
        '
        'cmdCC_CarBloq2
        '
        Me.cmdCC_CarBloq2.Image = My.Resources.Resources.Menos16
        Me.cmdCC_CarBloq2.Location = New System.Drawing.Point(523, 28)
        Me.cmdCC_CarBloq2.Name = "cmdCC_CarBloq2"
        Me.cmdCC_CarBloq2.Size = New System.Drawing.Size(30, 23)
        Me.cmdCC_CarBloq2.TabIndex = 10
        Me.cmdCC_CarBloq2.UseVisualStyleBackColor = True
        '
        'cmdCC_ManejoBloq2
        '
        Me.cmdCC_ManejoBloq2.Image = My.Resources.Resources.Menos16
        Me.cmdCC_ManejoBloq2.Location = New System.Drawing.Point(441, 55)
        Me.cmdCC_ManejoBloq2.Name = "cmdCC_ManejoBloq2"
        Me.cmdCC_ManejoBloq2.Size = New System.Drawing.Size(30, 23)
        Me.cmdCC_ManejoBloq2.TabIndex = 37
        Me.cmdCC_ManejoBloq2.UseVisualStyleBackColor = True
        '
        'cbCC_ManejoBloq
        '
        Me.cbCC_ManejoBloq.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_ManejoBloq.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_ManejoBloq.FormattingEnabled = True
        Me.cbCC_ManejoBloq.Items.AddRange(New Object() {"Cada bloque es un nivel de cuenta", "Los niveles son a partir de la cuenta de mayor", "Manejo manual de los niveles de cuenta"})
        Me.cbCC_ManejoBloq.Location = New System.Drawing.Point(149, 57)
        Me.cbCC_ManejoBloq.Name = "cbCC_ManejoBloq"
        Me.cbCC_ManejoBloq.Size = New System.Drawing.Size(254, 22)
        Me.cbCC_ManejoBloq.TabIndex = 14
        Me.cbCC_ManejoBloq.Tag = "CC_ManejoBloq1"
        '
        'txCC_ManejoBloq
        '
        Me.txCC_ManejoBloq.BackColor = System.Drawing.Color.White
        Me.txCC_ManejoBloq.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_ManejoBloq.ForeColor = System.Drawing.Color.Navy
        Me.txCC_ManejoBloq.Location = New System.Drawing.Point(149, 57)
        Me.txCC_ManejoBloq.MaxLength = 100
        Me.txCC_ManejoBloq.Name = "txCC_ManejoBloq"
        Me.txCC_ManejoBloq.Size = New System.Drawing.Size(287, 21)
        Me.txCC_ManejoBloq.TabIndex = 13
        Me.txCC_ManejoBloq.Tag = "CC_ManejoBloq0"
        '
        'tp4
        '
        Me.tp4.Controls.Add(Me.panCP)
        Me.tp4.Location = New System.Drawing.Point(4, 23)
        Me.tp4.Name = "tp4"
        Me.tp4.Size = New System.Drawing.Size(872, 410)
        Me.tp4.TabIndex = 3
        Me.tp4.Text = "Configuración de Pólizas"
        Me.tp4.UseVisualStyleBackColor = True
        '
        'panCP
        '
        Me.panCP.Controls.Add(Me.cbCP_BancoAsoc)
        Me.panCP.Controls.Add(Me.lbCP_BancoAsoc)
        Me.panCP.Controls.Add(Me.cbCP_TipoPolPred)
        Me.panCP.Controls.Add(Me.txCP_TipoPolPred)
        Me.panCP.Controls.Add(Me.lbCP_TipoPolPred)
        Me.panCP.Controls.Add(Me.txCP_BancoAsoc)
        Me.panCP.Location = New System.Drawing.Point(0, 10)
        Me.panCP.Name = "panCP"
        Me.panCP.Size = New System.Drawing.Size(772, 305)
        Me.panCP.TabIndex = 0
        '
        'cbCP_BancoAsoc
        '
        Me.cbCP_BancoAsoc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCP_BancoAsoc.FormattingEnabled = True
        Me.cbCP_BancoAsoc.Location = New System.Drawing.Point(200, 30)
        Me.cbCP_BancoAsoc.Name = "cbCP_BancoAsoc"
        Me.cbCP_BancoAsoc.Size = New System.Drawing.Size(156, 23)
        Me.cbCP_BancoAsoc.TabIndex = 15
        '
        'lbCP_BancoAsoc
        '
        Me.lbCP_BancoAsoc.AutoSize = True
        Me.lbCP_BancoAsoc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCP_BancoAsoc.Location = New System.Drawing.Point(10, 33)
        Me.lbCP_BancoAsoc.Name = "lbCP_BancoAsoc"
        Me.lbCP_BancoAsoc.Size = New System.Drawing.Size(140, 15)
        Me.lbCP_BancoAsoc.TabIndex = 14
        Me.lbCP_BancoAsoc.Text = "Banco predeterminado:"
        '
        'cbCP_TipoPolPred
        '
        Me.cbCP_TipoPolPred.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCP_TipoPolPred.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCP_TipoPolPred.FormattingEnabled = True
        Me.cbCP_TipoPolPred.Items.AddRange(New Object() {"-- Ninguno --", "Diario", "Egreso", "Ingreso"})
        Me.cbCP_TipoPolPred.Location = New System.Drawing.Point(200, 2)
        Me.cbCP_TipoPolPred.Name = "cbCP_TipoPolPred"
        Me.cbCP_TipoPolPred.Size = New System.Drawing.Size(254, 22)
        Me.cbCP_TipoPolPred.TabIndex = 1
        Me.cbCP_TipoPolPred.Tag = ""
        '
        'txCP_TipoPolPred
        '
        Me.txCP_TipoPolPred.BackColor = System.Drawing.Color.White
        Me.txCP_TipoPolPred.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCP_TipoPolPred.ForeColor = System.Drawing.Color.Navy
        Me.txCP_TipoPolPred.Location = New System.Drawing.Point(200, 3)
        Me.txCP_TipoPolPred.MaxLength = 250
        Me.txCP_TipoPolPred.Name = "txCP_TipoPolPred"
        Me.txCP_TipoPolPred.Size = New System.Drawing.Size(287, 21)
        Me.txCP_TipoPolPred.TabIndex = 2
        Me.txCP_TipoPolPred.Tag = ""
        '
        'lbCP_TipoPolPred
        '
        Me.lbCP_TipoPolPred.AutoSize = True
        Me.lbCP_TipoPolPred.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCP_TipoPolPred.Location = New System.Drawing.Point(10, 6)
        Me.lbCP_TipoPolPred.Name = "lbCP_TipoPolPred"
        Me.lbCP_TipoPolPred.Size = New System.Drawing.Size(182, 15)
        Me.lbCP_TipoPolPred.TabIndex = 0
        Me.lbCP_TipoPolPred.Text = "Tipo predeterminado de Póliza:"
        '
        'txCP_BancoAsoc
        '
        Me.txCP_BancoAsoc.BackColor = System.Drawing.Color.White
        Me.txCP_BancoAsoc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCP_BancoAsoc.ForeColor = System.Drawing.Color.Navy
        Me.txCP_BancoAsoc.Location = New System.Drawing.Point(200, 30)
        Me.txCP_BancoAsoc.MaxLength = 250
        Me.txCP_BancoAsoc.Name = "txCP_BancoAsoc"
        Me.txCP_BancoAsoc.Size = New System.Drawing.Size(287, 21)
        Me.txCP_BancoAsoc.TabIndex = 16
        Me.txCP_BancoAsoc.Tag = ""
        '
        'tp5
        '
        Me.tp5.Controls.Add(Me.panCP_CFDI)
        Me.tp5.Location = New System.Drawing.Point(4, 23)
        Me.tp5.Name = "tp5"
        Me.tp5.Padding = New System.Windows.Forms.Padding(3)
        Me.tp5.Size = New System.Drawing.Size(872, 436)
        Me.tp5.TabIndex = 4
        Me.tp5.Text = "Importación de Póliza desde CFDI"
        Me.tp5.UseVisualStyleBackColor = True
        '
        'panCP_CFDI
        '
        Me.panCP_CFDI.Controls.Add(Me.picCP_ImpCFDI_ManejoDIA0)
        Me.panCP_CFDI.Controls.Add(Me.chkCP_ImpCFDI_ManejoDIA3)
        Me.panCP_CFDI.Controls.Add(Me.chkCP_ImpCFDI_ManejoDIA2)
        Me.panCP_CFDI.Controls.Add(Me.picCP_ImpCFDI_ManejoDIA3)
        Me.panCP_CFDI.Controls.Add(Me.picCP_ImpCFDI_ManejoDIA2)
        Me.panCP_CFDI.Controls.Add(Me.picCP_ImpCFDI_ManejoDIA1)
        Me.panCP_CFDI.Controls.Add(Me.chkCP_ImpCFDI_ManejoPV)
        Me.panCP_CFDI.Controls.Add(Me.chkCP_ImpCFDI_ManejoDIA1)
        Me.panCP_CFDI.Controls.Add(Me.chkCP_ImpCFDI_Banco_x_Mov)
        Me.panCP_CFDI.Controls.Add(Me.panCP_CFDI_Ctas)
        Me.panCP_CFDI.Location = New System.Drawing.Point(0, 7)
        Me.panCP_CFDI.Name = "panCP_CFDI"
        Me.panCP_CFDI.Size = New System.Drawing.Size(872, 400)
        Me.panCP_CFDI.TabIndex = 34
        '
        'picCP_ImpCFDI_ManejoDIA0
        '
        Me.picCP_ImpCFDI_ManejoDIA0.BackgroundImage = My.Resources.Resources.ImpCFDI_ManejoDIA1a
        Me.picCP_ImpCFDI_ManejoDIA0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picCP_ImpCFDI_ManejoDIA0.Location = New System.Drawing.Point(0, 0)
        Me.picCP_ImpCFDI_ManejoDIA0.Name = "picCP_ImpCFDI_ManejoDIA0"
        Me.picCP_ImpCFDI_ManejoDIA0.Size = New System.Drawing.Size(10, 10)
        Me.picCP_ImpCFDI_ManejoDIA0.TabIndex = 68
        Me.picCP_ImpCFDI_ManejoDIA0.TabStop = False
        Me.picCP_ImpCFDI_ManejoDIA0.Visible = False
        '
        'chkCP_ImpCFDI_ManejoDIA3
        '
        Me.chkCP_ImpCFDI_ManejoDIA3.AutoSize = True
        Me.chkCP_ImpCFDI_ManejoDIA3.BackColor = System.Drawing.Color.Honeydew
        Me.chkCP_ImpCFDI_ManejoDIA3.Location = New System.Drawing.Point(624, 5)
        Me.chkCP_ImpCFDI_ManejoDIA3.Name = "chkCP_ImpCFDI_ManejoDIA3"
        Me.chkCP_ImpCFDI_ManejoDIA3.Size = New System.Drawing.Size(171, 18)
        Me.chkCP_ImpCFDI_ManejoDIA3.TabIndex = 67
        Me.chkCP_ImpCFDI_ManejoDIA3.Tag = ""
        Me.chkCP_ImpCFDI_ManejoDIA3.Text = "No maneja creación de Pasivo"
        Me.chkCP_ImpCFDI_ManejoDIA3.UseVisualStyleBackColor = False
        '
        'chkCP_ImpCFDI_ManejoDIA2
        '
        Me.chkCP_ImpCFDI_ManejoDIA2.AutoSize = True
        Me.chkCP_ImpCFDI_ManejoDIA2.BackColor = System.Drawing.Color.Honeydew
        Me.chkCP_ImpCFDI_ManejoDIA2.Location = New System.Drawing.Point(280, 5)
        Me.chkCP_ImpCFDI_ManejoDIA2.Name = "chkCP_ImpCFDI_ManejoDIA2"
        Me.chkCP_ImpCFDI_ManejoDIA2.Size = New System.Drawing.Size(291, 18)
        Me.chkCP_ImpCFDI_ManejoDIA2.TabIndex = 66
        Me.chkCP_ImpCFDI_ManejoDIA2.Tag = ""
        Me.chkCP_ImpCFDI_ManejoDIA2.Text = "Creación de Pasivo en Póliza (sin IVA en parcialidades)"
        Me.chkCP_ImpCFDI_ManejoDIA2.UseVisualStyleBackColor = False
        '
        'picCP_ImpCFDI_ManejoDIA3
        '
        Me.picCP_ImpCFDI_ManejoDIA3.BackgroundImage = My.Resources.Resources.ImpCFDI_ManejoDIA3
        Me.picCP_ImpCFDI_ManejoDIA3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picCP_ImpCFDI_ManejoDIA3.Location = New System.Drawing.Point(624, 25)
        Me.picCP_ImpCFDI_ManejoDIA3.Name = "picCP_ImpCFDI_ManejoDIA3"
        Me.picCP_ImpCFDI_ManejoDIA3.Size = New System.Drawing.Size(170, 135)
        Me.picCP_ImpCFDI_ManejoDIA3.TabIndex = 64
        Me.picCP_ImpCFDI_ManejoDIA3.TabStop = False
        '
        'picCP_ImpCFDI_ManejoDIA2
        '
        Me.picCP_ImpCFDI_ManejoDIA2.BackgroundImage = My.Resources.Resources.ImpCFDI_ManejoDIA2
        Me.picCP_ImpCFDI_ManejoDIA2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picCP_ImpCFDI_ManejoDIA2.Location = New System.Drawing.Point(343, 25)
        Me.picCP_ImpCFDI_ManejoDIA2.Name = "picCP_ImpCFDI_ManejoDIA2"
        Me.picCP_ImpCFDI_ManejoDIA2.Size = New System.Drawing.Size(170, 135)
        Me.picCP_ImpCFDI_ManejoDIA2.TabIndex = 63
        Me.picCP_ImpCFDI_ManejoDIA2.TabStop = False
        '
        'picCP_ImpCFDI_ManejoDIA1
        '
        Me.picCP_ImpCFDI_ManejoDIA1.BackgroundImage = My.Resources.Resources.ImpCFDI_ManejoDIA1
        Me.picCP_ImpCFDI_ManejoDIA1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picCP_ImpCFDI_ManejoDIA1.Location = New System.Drawing.Point(43, 25)
        Me.picCP_ImpCFDI_ManejoDIA1.Name = "picCP_ImpCFDI_ManejoDIA1"
        Me.picCP_ImpCFDI_ManejoDIA1.Size = New System.Drawing.Size(170, 135)
        Me.picCP_ImpCFDI_ManejoDIA1.TabIndex = 62
        Me.picCP_ImpCFDI_ManejoDIA1.TabStop = False
        '
        'chkCP_ImpCFDI_ManejoPV
        '
        Me.chkCP_ImpCFDI_ManejoPV.AutoSize = True
        Me.chkCP_ImpCFDI_ManejoPV.Location = New System.Drawing.Point(12, 190)
        Me.chkCP_ImpCFDI_ManejoPV.Name = "chkCP_ImpCFDI_ManejoPV"
        Me.chkCP_ImpCFDI_ManejoPV.Size = New System.Drawing.Size(299, 18)
        Me.chkCP_ImpCFDI_ManejoPV.TabIndex = 61
        Me.chkCP_ImpCFDI_ManejoPV.Tag = ""
        Me.chkCP_ImpCFDI_ManejoPV.Text = " Manejo de Proveedores en cuentas de Gastos y Costos"
        Me.chkCP_ImpCFDI_ManejoPV.UseVisualStyleBackColor = True
        '
        'chkCP_ImpCFDI_ManejoDIA1
        '
        Me.chkCP_ImpCFDI_ManejoDIA1.AutoSize = True
        Me.chkCP_ImpCFDI_ManejoDIA1.BackColor = System.Drawing.Color.Honeydew
        Me.chkCP_ImpCFDI_ManejoDIA1.Location = New System.Drawing.Point(23, 5)
        Me.chkCP_ImpCFDI_ManejoDIA1.Name = "chkCP_ImpCFDI_ManejoDIA1"
        Me.chkCP_ImpCFDI_ManejoDIA1.Size = New System.Drawing.Size(210, 18)
        Me.chkCP_ImpCFDI_ManejoDIA1.TabIndex = 54
        Me.chkCP_ImpCFDI_ManejoDIA1.Tag = ""
        Me.chkCP_ImpCFDI_ManejoDIA1.Text = "Creación de Pasivo en Póliza de Diario"
        Me.chkCP_ImpCFDI_ManejoDIA1.UseVisualStyleBackColor = False
        '
        'chkCP_ImpCFDI_Banco_x_Mov
        '
        Me.chkCP_ImpCFDI_Banco_x_Mov.AutoSize = True
        Me.chkCP_ImpCFDI_Banco_x_Mov.Location = New System.Drawing.Point(12, 170)
        Me.chkCP_ImpCFDI_Banco_x_Mov.Name = "chkCP_ImpCFDI_Banco_x_Mov"
        Me.chkCP_ImpCFDI_Banco_x_Mov.Size = New System.Drawing.Size(554, 18)
        Me.chkCP_ImpCFDI_Banco_x_Mov.TabIndex = 55
        Me.chkCP_ImpCFDI_Banco_x_Mov.Tag = ""
        Me.chkCP_ImpCFDI_Banco_x_Mov.Text = " Manejo de solo un movimiento de Bancos en la Creación de Poliza de Ingreso o E" &
    "greso desde Póliza de Diario"
        Me.chkCP_ImpCFDI_Banco_x_Mov.UseVisualStyleBackColor = True
        '
        'panCP_CFDI_Ctas
        '
        Me.panCP_CFDI_Ctas.Controls.Add(Me.chkCP_ImpCFDI_MovFormaPago)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.chkCP_ImpCFDI_PublicoGeneralPorNombre)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.lbCP_Num_IVA_AC)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCta_Costos2)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCta_Costos2)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCta_Costos1)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCta_Costos1)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.lbCta_Costos)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCta_Ingresos2)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCta_Ingresos2)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCta_Ingresos1)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCta_Ingresos1)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.lbCta_Ingresos)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCP_Nom_IVA_TP)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCP_Nom_IVA_TR)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCP_Nom_IVA_TP)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCP_Nom_IVA_TR)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCP_Num_IVA_TP)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCP_Num_IVA_TR)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCP_Num_IVA_TP)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.lbCP_Num_IVA_TP)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCP_Num_IVA_TR)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.lbCP_Num_IVA_TR)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCP_Nom_IVA_AP)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCP_Nom_IVA_AC)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCP_Nom_IVA_AP)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCP_Nom_IVA_AC)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCP_Num_IVA_AP)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.cbCP_Num_IVA_AC)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCP_Num_IVA_AP)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.lbCP_Num_IVA_AP)
        Me.panCP_CFDI_Ctas.Controls.Add(Me.txCP_Num_IVA_AC)
        Me.panCP_CFDI_Ctas.Location = New System.Drawing.Point(3, 210)
        Me.panCP_CFDI_Ctas.Name = "panCP_CFDI_Ctas"
        Me.panCP_CFDI_Ctas.Size = New System.Drawing.Size(866, 215)
        Me.panCP_CFDI_Ctas.TabIndex = 74
        '
        'chkCP_ImpCFDI_MovFormaPago
        '
        Me.chkCP_ImpCFDI_MovFormaPago.AutoSize = True
        Me.chkCP_ImpCFDI_MovFormaPago.Location = New System.Drawing.Point(520, 0)
        Me.chkCP_ImpCFDI_MovFormaPago.Name = "chkCP_ImpCFDI_MovFormaPago"
        Me.chkCP_ImpCFDI_MovFormaPago.Size = New System.Drawing.Size(332, 18)
        Me.chkCP_ImpCFDI_MovFormaPago.TabIndex = 77
        Me.chkCP_ImpCFDI_MovFormaPago.Tag = ""
        Me.chkCP_ImpCFDI_MovFormaPago.Text = " Manejo de movimientos por forma de pago en Póliza de Ingreso"
        Me.chkCP_ImpCFDI_MovFormaPago.UseVisualStyleBackColor = True
        '
        'chkCP_ImpCFDI_PublicoGeneralPorNombre
        '
        Me.chkCP_ImpCFDI_PublicoGeneralPorNombre.AutoSize = True
        Me.chkCP_ImpCFDI_PublicoGeneralPorNombre.Location = New System.Drawing.Point(9, 0)
        Me.chkCP_ImpCFDI_PublicoGeneralPorNombre.Name = "chkCP_ImpCFDI_PublicoGeneralPorNombre"
        Me.chkCP_ImpCFDI_PublicoGeneralPorNombre.Size = New System.Drawing.Size(406, 18)
        Me.chkCP_ImpCFDI_PublicoGeneralPorNombre.TabIndex = 76
        Me.chkCP_ImpCFDI_PublicoGeneralPorNombre.Tag = ""
        Me.chkCP_ImpCFDI_PublicoGeneralPorNombre.Text = " Manejo de Cuentas de Publico en General por Nombres en Pólizas de Ingresos"
        Me.chkCP_ImpCFDI_PublicoGeneralPorNombre.UseVisualStyleBackColor = True
        Me.chkCP_ImpCFDI_PublicoGeneralPorNombre.Visible = False
        '
        'lbCP_Num_IVA_AC
        '
        Me.lbCP_Num_IVA_AC.AutoSize = True
        Me.lbCP_Num_IVA_AC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCP_Num_IVA_AC.Location = New System.Drawing.Point(8, 25)
        Me.lbCP_Num_IVA_AC.Name = "lbCP_Num_IVA_AC"
        Me.lbCP_Num_IVA_AC.Size = New System.Drawing.Size(136, 15)
        Me.lbCP_Num_IVA_AC.TabIndex = 34
        Me.lbCP_Num_IVA_AC.Text = "Cuenta de I.V.A. a favor"
        '
        'cbCta_Costos2
        '
        Me.cbCta_Costos2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCta_Costos2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCta_Costos2.FormattingEnabled = True
        Me.cbCta_Costos2.Location = New System.Drawing.Point(411, 151)
        Me.cbCta_Costos2.Name = "cbCta_Costos2"
        Me.cbCta_Costos2.Size = New System.Drawing.Size(312, 22)
        Me.cbCta_Costos2.TabIndex = 72
        Me.cbCta_Costos2.Tag = "NumCta"
        '
        'txCta_Costos2
        '
        Me.txCta_Costos2.BackColor = System.Drawing.Color.White
        Me.txCta_Costos2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCta_Costos2.ForeColor = System.Drawing.Color.Navy
        Me.txCta_Costos2.Location = New System.Drawing.Point(411, 152)
        Me.txCta_Costos2.MaxLength = 250
        Me.txCta_Costos2.Name = "txCta_Costos2"
        Me.txCta_Costos2.Size = New System.Drawing.Size(350, 21)
        Me.txCta_Costos2.TabIndex = 73
        Me.txCta_Costos2.Tag = "NumCta"
        '
        'cbCta_Costos1
        '
        Me.cbCta_Costos1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCta_Costos1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCta_Costos1.FormattingEnabled = True
        Me.cbCta_Costos1.Location = New System.Drawing.Point(245, 151)
        Me.cbCta_Costos1.Name = "cbCta_Costos1"
        Me.cbCta_Costos1.Size = New System.Drawing.Size(117, 22)
        Me.cbCta_Costos1.TabIndex = 70
        Me.cbCta_Costos1.Tag = "NumCta"
        '
        'txCta_Costos1
        '
        Me.txCta_Costos1.BackColor = System.Drawing.Color.White
        Me.txCta_Costos1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCta_Costos1.ForeColor = System.Drawing.Color.Navy
        Me.txCta_Costos1.Location = New System.Drawing.Point(245, 152)
        Me.txCta_Costos1.MaxLength = 250
        Me.txCta_Costos1.Name = "txCta_Costos1"
        Me.txCta_Costos1.Size = New System.Drawing.Size(160, 21)
        Me.txCta_Costos1.TabIndex = 71
        Me.txCta_Costos1.Tag = "NumCta"
        '
        'lbCta_Costos
        '
        Me.lbCta_Costos.AutoSize = True
        Me.lbCta_Costos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCta_Costos.Location = New System.Drawing.Point(8, 155)
        Me.lbCta_Costos.Name = "lbCta_Costos"
        Me.lbCta_Costos.Size = New System.Drawing.Size(207, 15)
        Me.lbCta_Costos.TabIndex = 69
        Me.lbCta_Costos.Text = "Cuenta de alta nuevos proveedores"
        '
        'cbCta_Ingresos2
        '
        Me.cbCta_Ingresos2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCta_Ingresos2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCta_Ingresos2.FormattingEnabled = True
        Me.cbCta_Ingresos2.Location = New System.Drawing.Point(411, 126)
        Me.cbCta_Ingresos2.Name = "cbCta_Ingresos2"
        Me.cbCta_Ingresos2.Size = New System.Drawing.Size(312, 22)
        Me.cbCta_Ingresos2.TabIndex = 59
        Me.cbCta_Ingresos2.Tag = "NumCta"
        '
        'txCta_Ingresos2
        '
        Me.txCta_Ingresos2.BackColor = System.Drawing.Color.White
        Me.txCta_Ingresos2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCta_Ingresos2.ForeColor = System.Drawing.Color.Navy
        Me.txCta_Ingresos2.Location = New System.Drawing.Point(411, 126)
        Me.txCta_Ingresos2.MaxLength = 250
        Me.txCta_Ingresos2.Name = "txCta_Ingresos2"
        Me.txCta_Ingresos2.Size = New System.Drawing.Size(350, 21)
        Me.txCta_Ingresos2.TabIndex = 60
        Me.txCta_Ingresos2.Tag = "NumCta"
        '
        'cbCta_Ingresos1
        '
        Me.cbCta_Ingresos1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCta_Ingresos1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCta_Ingresos1.FormattingEnabled = True
        Me.cbCta_Ingresos1.Location = New System.Drawing.Point(245, 126)
        Me.cbCta_Ingresos1.Name = "cbCta_Ingresos1"
        Me.cbCta_Ingresos1.Size = New System.Drawing.Size(117, 22)
        Me.cbCta_Ingresos1.TabIndex = 57
        Me.cbCta_Ingresos1.Tag = "NumCta"
        '
        'txCta_Ingresos1
        '
        Me.txCta_Ingresos1.BackColor = System.Drawing.Color.White
        Me.txCta_Ingresos1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCta_Ingresos1.ForeColor = System.Drawing.Color.Navy
        Me.txCta_Ingresos1.Location = New System.Drawing.Point(245, 126)
        Me.txCta_Ingresos1.MaxLength = 250
        Me.txCta_Ingresos1.Name = "txCta_Ingresos1"
        Me.txCta_Ingresos1.Size = New System.Drawing.Size(160, 21)
        Me.txCta_Ingresos1.TabIndex = 58
        Me.txCta_Ingresos1.Tag = "NumCta"
        '
        'lbCta_Ingresos
        '
        Me.lbCta_Ingresos.AutoSize = True
        Me.lbCta_Ingresos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCta_Ingresos.Location = New System.Drawing.Point(8, 129)
        Me.lbCta_Ingresos.Name = "lbCta_Ingresos"
        Me.lbCta_Ingresos.Size = New System.Drawing.Size(182, 15)
        Me.lbCta_Ingresos.TabIndex = 56
        Me.lbCta_Ingresos.Text = "Cuenta para registro de ventas"
        '
        'cbCP_Nom_IVA_TP
        '
        Me.cbCP_Nom_IVA_TP.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCP_Nom_IVA_TP.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCP_Nom_IVA_TP.FormattingEnabled = True
        Me.cbCP_Nom_IVA_TP.Location = New System.Drawing.Point(411, 100)
        Me.cbCP_Nom_IVA_TP.Name = "cbCP_Nom_IVA_TP"
        Me.cbCP_Nom_IVA_TP.Size = New System.Drawing.Size(312, 22)
        Me.cbCP_Nom_IVA_TP.TabIndex = 52
        Me.cbCP_Nom_IVA_TP.Tag = "NumCta"
        '
        'cbCP_Nom_IVA_TR
        '
        Me.cbCP_Nom_IVA_TR.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCP_Nom_IVA_TR.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCP_Nom_IVA_TR.FormattingEnabled = True
        Me.cbCP_Nom_IVA_TR.Location = New System.Drawing.Point(411, 74)
        Me.cbCP_Nom_IVA_TR.Name = "cbCP_Nom_IVA_TR"
        Me.cbCP_Nom_IVA_TR.Size = New System.Drawing.Size(312, 22)
        Me.cbCP_Nom_IVA_TR.TabIndex = 47
        Me.cbCP_Nom_IVA_TR.Tag = "NumCta"
        '
        'txCP_Nom_IVA_TP
        '
        Me.txCP_Nom_IVA_TP.BackColor = System.Drawing.Color.White
        Me.txCP_Nom_IVA_TP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCP_Nom_IVA_TP.ForeColor = System.Drawing.Color.Navy
        Me.txCP_Nom_IVA_TP.Location = New System.Drawing.Point(411, 100)
        Me.txCP_Nom_IVA_TP.MaxLength = 250
        Me.txCP_Nom_IVA_TP.Name = "txCP_Nom_IVA_TP"
        Me.txCP_Nom_IVA_TP.Size = New System.Drawing.Size(350, 21)
        Me.txCP_Nom_IVA_TP.TabIndex = 53
        Me.txCP_Nom_IVA_TP.Tag = "NomCta"
        '
        'txCP_Nom_IVA_TR
        '
        Me.txCP_Nom_IVA_TR.BackColor = System.Drawing.Color.White
        Me.txCP_Nom_IVA_TR.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCP_Nom_IVA_TR.ForeColor = System.Drawing.Color.Navy
        Me.txCP_Nom_IVA_TR.Location = New System.Drawing.Point(411, 74)
        Me.txCP_Nom_IVA_TR.MaxLength = 250
        Me.txCP_Nom_IVA_TR.Name = "txCP_Nom_IVA_TR"
        Me.txCP_Nom_IVA_TR.Size = New System.Drawing.Size(350, 21)
        Me.txCP_Nom_IVA_TR.TabIndex = 48
        Me.txCP_Nom_IVA_TR.Tag = "NumCta"
        '
        'cbCP_Num_IVA_TP
        '
        Me.cbCP_Num_IVA_TP.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCP_Num_IVA_TP.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCP_Num_IVA_TP.FormattingEnabled = True
        Me.cbCP_Num_IVA_TP.Location = New System.Drawing.Point(245, 100)
        Me.cbCP_Num_IVA_TP.Name = "cbCP_Num_IVA_TP"
        Me.cbCP_Num_IVA_TP.Size = New System.Drawing.Size(117, 22)
        Me.cbCP_Num_IVA_TP.TabIndex = 50
        Me.cbCP_Num_IVA_TP.Tag = "NumCta"
        '
        'cbCP_Num_IVA_TR
        '
        Me.cbCP_Num_IVA_TR.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCP_Num_IVA_TR.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCP_Num_IVA_TR.FormattingEnabled = True
        Me.cbCP_Num_IVA_TR.Location = New System.Drawing.Point(245, 74)
        Me.cbCP_Num_IVA_TR.Name = "cbCP_Num_IVA_TR"
        Me.cbCP_Num_IVA_TR.Size = New System.Drawing.Size(117, 22)
        Me.cbCP_Num_IVA_TR.TabIndex = 45
        Me.cbCP_Num_IVA_TR.Tag = "NumCta"
        '
        'txCP_Num_IVA_TP
        '
        Me.txCP_Num_IVA_TP.BackColor = System.Drawing.Color.White
        Me.txCP_Num_IVA_TP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCP_Num_IVA_TP.ForeColor = System.Drawing.Color.Navy
        Me.txCP_Num_IVA_TP.Location = New System.Drawing.Point(245, 100)
        Me.txCP_Num_IVA_TP.MaxLength = 250
        Me.txCP_Num_IVA_TP.Name = "txCP_Num_IVA_TP"
        Me.txCP_Num_IVA_TP.Size = New System.Drawing.Size(160, 21)
        Me.txCP_Num_IVA_TP.TabIndex = 51
        Me.txCP_Num_IVA_TP.Tag = "NomCta"
        '
        'lbCP_Num_IVA_TP
        '
        Me.lbCP_Num_IVA_TP.AutoSize = True
        Me.lbCP_Num_IVA_TP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCP_Num_IVA_TP.Location = New System.Drawing.Point(8, 103)
        Me.lbCP_Num_IVA_TP.Name = "lbCP_Num_IVA_TP"
        Me.lbCP_Num_IVA_TP.Size = New System.Drawing.Size(211, 15)
        Me.lbCP_Num_IVA_TP.TabIndex = 49
        Me.lbCP_Num_IVA_TP.Text = "Cuenta de I.V.A. Trasladado Cobrado"
        '
        'txCP_Num_IVA_TR
        '
        Me.txCP_Num_IVA_TR.BackColor = System.Drawing.Color.White
        Me.txCP_Num_IVA_TR.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCP_Num_IVA_TR.ForeColor = System.Drawing.Color.Navy
        Me.txCP_Num_IVA_TR.Location = New System.Drawing.Point(245, 74)
        Me.txCP_Num_IVA_TR.MaxLength = 250
        Me.txCP_Num_IVA_TR.Name = "txCP_Num_IVA_TR"
        Me.txCP_Num_IVA_TR.Size = New System.Drawing.Size(160, 21)
        Me.txCP_Num_IVA_TR.TabIndex = 46
        Me.txCP_Num_IVA_TR.Tag = "NumCta"
        '
        'lbCP_Num_IVA_TR
        '
        Me.lbCP_Num_IVA_TR.AutoSize = True
        Me.lbCP_Num_IVA_TR.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCP_Num_IVA_TR.Location = New System.Drawing.Point(8, 77)
        Me.lbCP_Num_IVA_TR.Name = "lbCP_Num_IVA_TR"
        Me.lbCP_Num_IVA_TR.Size = New System.Drawing.Size(227, 15)
        Me.lbCP_Num_IVA_TR.TabIndex = 44
        Me.lbCP_Num_IVA_TR.Text = "Cuenta de I.V.A. Trasladado no cobrado"
        '
        'cbCP_Nom_IVA_AP
        '
        Me.cbCP_Nom_IVA_AP.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCP_Nom_IVA_AP.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCP_Nom_IVA_AP.FormattingEnabled = True
        Me.cbCP_Nom_IVA_AP.Location = New System.Drawing.Point(411, 48)
        Me.cbCP_Nom_IVA_AP.Name = "cbCP_Nom_IVA_AP"
        Me.cbCP_Nom_IVA_AP.Size = New System.Drawing.Size(312, 22)
        Me.cbCP_Nom_IVA_AP.TabIndex = 42
        Me.cbCP_Nom_IVA_AP.Tag = "NumCta"
        '
        'cbCP_Nom_IVA_AC
        '
        Me.cbCP_Nom_IVA_AC.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCP_Nom_IVA_AC.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCP_Nom_IVA_AC.FormattingEnabled = True
        Me.cbCP_Nom_IVA_AC.Location = New System.Drawing.Point(411, 22)
        Me.cbCP_Nom_IVA_AC.Name = "cbCP_Nom_IVA_AC"
        Me.cbCP_Nom_IVA_AC.Size = New System.Drawing.Size(312, 22)
        Me.cbCP_Nom_IVA_AC.TabIndex = 37
        Me.cbCP_Nom_IVA_AC.Tag = "NumCta"
        '
        'txCP_Nom_IVA_AP
        '
        Me.txCP_Nom_IVA_AP.BackColor = System.Drawing.Color.White
        Me.txCP_Nom_IVA_AP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCP_Nom_IVA_AP.ForeColor = System.Drawing.Color.Navy
        Me.txCP_Nom_IVA_AP.Location = New System.Drawing.Point(411, 48)
        Me.txCP_Nom_IVA_AP.MaxLength = 250
        Me.txCP_Nom_IVA_AP.Name = "txCP_Nom_IVA_AP"
        Me.txCP_Nom_IVA_AP.Size = New System.Drawing.Size(350, 21)
        Me.txCP_Nom_IVA_AP.TabIndex = 43
        Me.txCP_Nom_IVA_AP.Tag = "NomCta"
        '
        'txCP_Nom_IVA_AC
        '
        Me.txCP_Nom_IVA_AC.BackColor = System.Drawing.Color.White
        Me.txCP_Nom_IVA_AC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCP_Nom_IVA_AC.ForeColor = System.Drawing.Color.Navy
        Me.txCP_Nom_IVA_AC.Location = New System.Drawing.Point(411, 22)
        Me.txCP_Nom_IVA_AC.MaxLength = 250
        Me.txCP_Nom_IVA_AC.Name = "txCP_Nom_IVA_AC"
        Me.txCP_Nom_IVA_AC.Size = New System.Drawing.Size(350, 21)
        Me.txCP_Nom_IVA_AC.TabIndex = 38
        Me.txCP_Nom_IVA_AC.Tag = "NumCta"
        '
        'cbCP_Num_IVA_AP
        '
        Me.cbCP_Num_IVA_AP.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCP_Num_IVA_AP.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCP_Num_IVA_AP.FormattingEnabled = True
        Me.cbCP_Num_IVA_AP.Location = New System.Drawing.Point(245, 48)
        Me.cbCP_Num_IVA_AP.Name = "cbCP_Num_IVA_AP"
        Me.cbCP_Num_IVA_AP.Size = New System.Drawing.Size(117, 22)
        Me.cbCP_Num_IVA_AP.TabIndex = 40
        Me.cbCP_Num_IVA_AP.Tag = "NumCta"
        '
        'cbCP_Num_IVA_AC
        '
        Me.cbCP_Num_IVA_AC.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCP_Num_IVA_AC.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCP_Num_IVA_AC.FormattingEnabled = True
        Me.cbCP_Num_IVA_AC.Location = New System.Drawing.Point(245, 22)
        Me.cbCP_Num_IVA_AC.Name = "cbCP_Num_IVA_AC"
        Me.cbCP_Num_IVA_AC.Size = New System.Drawing.Size(117, 22)
        Me.cbCP_Num_IVA_AC.TabIndex = 35
        Me.cbCP_Num_IVA_AC.Tag = "NumCta"
        '
        'txCP_Num_IVA_AP
        '
        Me.txCP_Num_IVA_AP.BackColor = System.Drawing.Color.White
        Me.txCP_Num_IVA_AP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCP_Num_IVA_AP.ForeColor = System.Drawing.Color.Navy
        Me.txCP_Num_IVA_AP.Location = New System.Drawing.Point(245, 48)
        Me.txCP_Num_IVA_AP.MaxLength = 250
        Me.txCP_Num_IVA_AP.Name = "txCP_Num_IVA_AP"
        Me.txCP_Num_IVA_AP.Size = New System.Drawing.Size(160, 21)
        Me.txCP_Num_IVA_AP.TabIndex = 41
        Me.txCP_Num_IVA_AP.Tag = "NomCta"
        '
        'lbCP_Num_IVA_AP
        '
        Me.lbCP_Num_IVA_AP.AutoSize = True
        Me.lbCP_Num_IVA_AP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCP_Num_IVA_AP.Location = New System.Drawing.Point(8, 51)
        Me.lbCP_Num_IVA_AP.Name = "lbCP_Num_IVA_AP"
        Me.lbCP_Num_IVA_AP.Size = New System.Drawing.Size(205, 15)
        Me.lbCP_Num_IVA_AP.TabIndex = 39
        Me.lbCP_Num_IVA_AP.Text = "Cuenta de I.V.A. Acreditado Pagado"
        '
        'txCP_Num_IVA_AC
        '
        Me.txCP_Num_IVA_AC.BackColor = System.Drawing.Color.White
        Me.txCP_Num_IVA_AC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCP_Num_IVA_AC.ForeColor = System.Drawing.Color.Navy
        Me.txCP_Num_IVA_AC.Location = New System.Drawing.Point(245, 22)
        Me.txCP_Num_IVA_AC.MaxLength = 250
        Me.txCP_Num_IVA_AC.Name = "txCP_Num_IVA_AC"
        Me.txCP_Num_IVA_AC.Size = New System.Drawing.Size(160, 21)
        Me.txCP_Num_IVA_AC.TabIndex = 36
        Me.txCP_Num_IVA_AC.Tag = "NumCta"
        '
        'tp3
        '
        Me.tp3.Controls.Add(Me.chkManejoOpenSSL)
        Me.tp3.Controls.Add(Me.chkTimbradoClieCerSaltoLinea)
        Me.tp3.Controls.Add(Me.chkTimbradoCont)
        Me.tp3.Location = New System.Drawing.Point(4, 22)
        Me.tp3.Name = "tp3"
        Me.tp3.Padding = New System.Windows.Forms.Padding(3)
        Me.tp3.Size = New System.Drawing.Size(872, 411)
        Me.tp3.TabIndex = 1
        Me.tp3.Text = "  Timbrado de Contabilidad  "
        Me.tp3.UseVisualStyleBackColor = True
        '
        'chkManejoOpenSSL
        '
        Me.chkManejoOpenSSL.AutoSize = True
        Me.chkManejoOpenSSL.Location = New System.Drawing.Point(10, 58)
        Me.chkManejoOpenSSL.Name = "chkManejoOpenSSL"
        Me.chkManejoOpenSSL.Size = New System.Drawing.Size(252, 18)
        Me.chkManejoOpenSSL.TabIndex = 2
        Me.chkManejoOpenSSL.Tag = "ManejoOpenSSL"
        Me.chkManejoOpenSSL.Text = " Manejo de certificados por medio de OpenSSL"
        Me.chkManejoOpenSSL.UseVisualStyleBackColor = True
        '
        'chkTimbradoClieCerSaltoLinea
        '
        Me.chkTimbradoClieCerSaltoLinea.AutoSize = True
        Me.chkTimbradoClieCerSaltoLinea.Location = New System.Drawing.Point(10, 34)
        Me.chkTimbradoClieCerSaltoLinea.Name = "chkTimbradoClieCerSaltoLinea"
        Me.chkTimbradoClieCerSaltoLinea.Size = New System.Drawing.Size(376, 18)
        Me.chkTimbradoClieCerSaltoLinea.TabIndex = 1
        Me.chkTimbradoClieCerSaltoLinea.Tag = "TimbradoClieCerSaltoLinea"
        Me.chkTimbradoClieCerSaltoLinea.Text = " Manejo de secuencias de escape en el Certificado de Sello Digital (CSD)"
        Me.chkTimbradoClieCerSaltoLinea.UseVisualStyleBackColor = True
        '
        'chkTimbradoCont
        '
        Me.chkTimbradoCont.AutoSize = True
        Me.chkTimbradoCont.Location = New System.Drawing.Point(10, 10)
        Me.chkTimbradoCont.Name = "chkTimbradoCont"
        Me.chkTimbradoCont.Size = New System.Drawing.Size(332, 18)
        Me.chkTimbradoCont.TabIndex = 0
        Me.chkTimbradoCont.Tag = "TimbradoContabilidad"
        Me.chkTimbradoCont.Text = " Manejo de Timbrado de la Exportación de datos de Contabilidad"
        Me.chkTimbradoCont.UseVisualStyleBackColor = True
        '
        'frmEM_Consulta
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(904, 531)
        Me.Controls.Add(Me.tc1)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 520)
        Me.Name = "frmEM_Consulta"
        Me.Text = "Empresa (Consulta/Modificación)"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.tc1.ResumeLayout(False)
        Me.tp1.ResumeLayout(False)
        Me.panel1.ResumeLayout(False)
        Me.panel1.PerformLayout()
        Me.tp2.ResumeLayout(False)
        Me.panCC.ResumeLayout(False)
        Me.panCC.PerformLayout()
        Me.panCC_CarBloq.ResumeLayout(False)
        Me.panCC_CarBloq.PerformLayout()
        Me.tp4.ResumeLayout(False)
        Me.panCP.ResumeLayout(False)
        Me.panCP.PerformLayout()
        Me.tp5.ResumeLayout(False)
        Me.panCP_CFDI.ResumeLayout(False)
        Me.panCP_CFDI.PerformLayout()
        CType(Me.picCP_ImpCFDI_ManejoDIA0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCP_ImpCFDI_ManejoDIA3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCP_ImpCFDI_ManejoDIA2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCP_ImpCFDI_ManejoDIA1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panCP_CFDI_Ctas.ResumeLayout(False)
        Me.panCP_CFDI_Ctas.PerformLayout()
        Me.tp3.ResumeLayout(False)
        Me.tp3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

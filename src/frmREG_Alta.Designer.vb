Partial Class frmREG_Alta
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmREG_Alta))
        Me.tbar1 = New System.Windows.Forms.ToolStrip()
        Me.cmdEnviarSolicitud = New System.Windows.Forms.ToolStripButton()
        Me.cmdValidar = New System.Windows.Forms.ToolStripButton()
        Me.tbSapara1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdTexto = New System.Windows.Forms.ToolStripButton()
        Me.cmdPDF = New System.Windows.Forms.ToolStripButton()
        Me.cmdCorreo = New System.Windows.Forms.ToolStripButton()
        Me.cmdAcercaDe = New System.Windows.Forms.ToolStripButton()
        Me.tbSapara2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panelInicial = New System.Windows.Forms.Panel()
        Me.panelUbica = New System.Windows.Forms.Panel()
        Me.chkMostrarSolicitud = New System.Windows.Forms.CheckBox()
        Me.lbVer = New System.Windows.Forms.Label()
        Me.txAP_UbicEM = New System.Windows.Forms.TextBox()
        Me.lbAP_UbicEM = New System.Windows.Forms.Label()
        Me.txAP_Ubic = New System.Windows.Forms.TextBox()
        Me.lbAP_Ubic = New System.Windows.Forms.Label()
        Me.lbCodServidor = New System.Windows.Forms.Label()
        Me.lbSysOp = New System.Windows.Forms.Label()
        Me.cmdDesp0 = New System.Windows.Forms.Button()
        Me.cmdDesp1 = New System.Windows.Forms.Button()
        Me.txTipoInst = New System.Windows.Forms.TextBox()
        Me.lbTipoInst = New System.Windows.Forms.Label()
        Me.panelCliente = New System.Windows.Forms.Panel()
        Me.txSol_Giro = New System.Windows.Forms.TextBox()
        Me.lbSol_Giro = New System.Windows.Forms.Label()
        Me.txSol_NoInt = New System.Windows.Forms.TextBox()
        Me.lbSol_NoInt = New System.Windows.Forms.Label()
        Me.txSol_Mun = New System.Windows.Forms.TextBox()
        Me.lbSol_Mun = New System.Windows.Forms.Label()
        Me.txSol_NoExt = New System.Windows.Forms.TextBox()
        Me.lbSol_NoExt = New System.Windows.Forms.Label()
        Me.txSol_Contacto = New System.Windows.Forms.TextBox()
        Me.lbSol_Contacto = New System.Windows.Forms.Label()
        Me.txSol_EMail = New System.Windows.Forms.TextBox()
        Me.lbSol_EMail = New System.Windows.Forms.Label()
        Me.txSol_Tel = New System.Windows.Forms.TextBox()
        Me.lbSol_Tel = New System.Windows.Forms.Label()
        Me.txSol_CP = New System.Windows.Forms.TextBox()
        Me.lbSol_CP = New System.Windows.Forms.Label()
        Me.txSol_Edo = New System.Windows.Forms.TextBox()
        Me.lbSol_Edo = New System.Windows.Forms.Label()
        Me.txSol_Cd = New System.Windows.Forms.TextBox()
        Me.lbSol_Cd = New System.Windows.Forms.Label()
        Me.txSol_Col = New System.Windows.Forms.TextBox()
        Me.lbSol_Col = New System.Windows.Forms.Label()
        Me.txSol_Calle = New System.Windows.Forms.TextBox()
        Me.lbSol_Calle = New System.Windows.Forms.Label()
        Me.txSol_RFC = New System.Windows.Forms.TextBox()
        Me.lbSol_RFC = New System.Windows.Forms.Label()
        Me.lbDatosSol = New System.Windows.Forms.Label()
        Me.txSol_Nom = New System.Windows.Forms.TextBox()
        Me.lbSol_Nom = New System.Windows.Forms.Label()
        Me.panelCompra = New System.Windows.Forms.Panel()
        Me.panelImagen = New System.Windows.Forms.Panel()
        Me.picDepo = New System.Windows.Forms.PictureBox()
        Me.cmdDesp2 = New System.Windows.Forms.Button()
        Me.cmdDesp3 = New System.Windows.Forms.Button()
        Me.cmdBuscarDeposito = New System.Windows.Forms.Button()
        Me.lbArchivoDeposito = New System.Windows.Forms.Label()
        Me.txArchivoDeposito = New System.Windows.Forms.TextBox()
        Me.lbFA_Importe = New System.Windows.Forms.Label()
        Me.txFA_Importe = New System.Windows.Forms.TextBox()
        Me.lbFA_NoFact = New System.Windows.Forms.Label()
        Me.txFA_NoFact = New System.Windows.Forms.TextBox()
        Me.lbFA_FechaPago = New System.Windows.Forms.Label()
        Me.cbFA_FormaDePago = New System.Windows.Forms.ComboBox()
        Me.txFA_FechaPago = New System.Windows.Forms.TextBox()
        Me.lbFA_FormaDePago = New System.Windows.Forms.Label()
        Me.cbFA_Dist = New System.Windows.Forms.ComboBox()
        Me.lbDatosFact = New System.Windows.Forms.Label()
        Me.txFA_Dist = New System.Windows.Forms.TextBox()
        Me.lbFA_Dist = New System.Windows.Forms.Label()
        Me.panelCodigo = New System.Windows.Forms.Panel()
        Me.txCodAuto5 = New System.Windows.Forms.TextBox()
        Me.lbCodAuto4 = New System.Windows.Forms.Label()
        Me.txCodAuto4 = New System.Windows.Forms.TextBox()
        Me.lbCodAuto3 = New System.Windows.Forms.Label()
        Me.txCodAuto3 = New System.Windows.Forms.TextBox()
        Me.lbCodAuto2 = New System.Windows.Forms.Label()
        Me.txCodAuto2 = New System.Windows.Forms.TextBox()
        Me.lbCodAuto1 = New System.Windows.Forms.Label()
        Me.txCodAuto1 = New System.Windows.Forms.TextBox()
        Me.lbCodAuto0 = New System.Windows.Forms.Label()
        Me.txCodSol = New System.Windows.Forms.TextBox()
        Me.lbCodSol = New System.Windows.Forms.Label()
        Me.panTipoInstalacion = New System.Windows.Forms.Panel()
        Me.lbUsVerificacion2 = New System.Windows.Forms.Label()
        Me.lbVerificacionAcceso = New System.Windows.Forms.Label()
        Me.txVerificacionAcceso = New System.Windows.Forms.TextBox()
        Me.cmdModificarTipoInstalacion = New System.Windows.Forms.Button()
        Me.lbUbicacionAplicacion = New System.Windows.Forms.Label()
        Me.txUbicacionAplicacion = New System.Windows.Forms.TextBox()
        Me.cbTipoInstalacion = New System.Windows.Forms.ComboBox()
        Me.lbTipoInstalacion = New System.Windows.Forms.Label()
        Me.panelEnviarSolicitud = New System.Windows.Forms.Panel()
        Me.lbEnEspera = New System.Windows.Forms.Label()
        Me.chkMensaje = New System.Windows.Forms.CheckBox()
        Me.cmdEnviarSolicitud2 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.tbar1.SuspendLayout()
        Me.panelInicial.SuspendLayout()
        Me.panelUbica.SuspendLayout()
        Me.panelCliente.SuspendLayout()
        Me.panelCompra.SuspendLayout()
        Me.panelImagen.SuspendLayout()
        CType(Me.picDepo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelCodigo.SuspendLayout()
        Me.panTipoInstalacion.SuspendLayout()
        Me.panelEnviarSolicitud.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbar1
        '
        Me.tbar1.AllowMerge = False
        Me.tbar1.BackColor = System.Drawing.SystemColors.Control
        Me.tbar1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.tbar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdEnviarSolicitud, Me.cmdValidar, Me.tbSapara1, Me.cmdTexto, Me.cmdPDF, Me.cmdCorreo, Me.cmdAcercaDe, Me.tbSapara2, Me.cmdSalir})
        Me.tbar1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tbar1.Location = New System.Drawing.Point(0, 0)
        Me.tbar1.Name = "tbar1"
        Me.tbar1.Size = New System.Drawing.Size(764, 54)
        Me.tbar1.TabIndex = 4
        '
        'cmdEnviarSolicitud
        '
        Me.cmdEnviarSolicitud.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdEnviarSolicitud.Image = My.Resources.Resources.ACE48x48
        Me.cmdEnviarSolicitud.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEnviarSolicitud.Name = "cmdEnviarSolicitud"
        Me.cmdEnviarSolicitud.Size = New System.Drawing.Size(242, 51)
        Me.cmdEnviarSolicitud.Text = "Enviar solicitud a www.registro-licencias.example"
        Me.cmdEnviarSolicitud.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEnviarSolicitud.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.cmdEnviarSolicitud.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdEnviarSolicitud.ToolTipText = "Enviar solicitud a www.registro-licencias.example"
        '
        'cmdValidar
        '
        Me.cmdValidar.Image = My.Resources.Resources.Check_24
        Me.cmdValidar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmdValidar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdValidar.Name = "cmdValidar"
        Me.cmdValidar.Size = New System.Drawing.Size(174, 51)
        Me.cmdValidar.Text = "Validar Código de Autorización"
        Me.cmdValidar.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.cmdValidar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdValidar.ToolTipText = "Validar código de autorización"
        '
        'tbSapara1
        '
        Me.tbSapara1.Name = "tbSapara1"
        Me.tbSapara1.Size = New System.Drawing.Size(6, 54)
        '
        'cmdTexto
        '
        Me.cmdTexto.Image = My.Resources.Resources.Texto
        Me.cmdTexto.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmdTexto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdTexto.Name = "cmdTexto"
        Me.cmdTexto.Size = New System.Drawing.Size(94, 51)
        Me.cmdTexto.Text = "Exportar a texto"
        Me.cmdTexto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdPDF
        '
        Me.cmdPDF.Image = My.Resources.Resources.pdf_24
        Me.cmdPDF.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmdPDF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPDF.Name = "cmdPDF"
        Me.cmdPDF.Size = New System.Drawing.Size(88, 51)
        Me.cmdPDF.Text = "Exportar a PDF"
        Me.cmdPDF.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdCorreo
        '
        Me.cmdCorreo.Image = My.Resources.Resources.Mail_2
        Me.cmdCorreo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmdCorreo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCorreo.Name = "cmdCorreo"
        Me.cmdCorreo.Size = New System.Drawing.Size(101, 51)
        Me.cmdCorreo.Text = "Enviar por correo"
        Me.cmdCorreo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdAcercaDe
        '
        Me.cmdAcercaDe.Image = My.Resources.Resources.ZenroRel
        Me.cmdAcercaDe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdAcercaDe.Name = "cmdAcercaDe"
        Me.cmdAcercaDe.Size = New System.Drawing.Size(63, 51)
        Me.cmdAcercaDe.Text = "Acerca de"
        Me.cmdAcercaDe.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tbSapara2
        '
        Me.tbSapara2.Name = "tbSapara2"
        Me.tbSapara2.Size = New System.Drawing.Size(6, 54)
        '
        'cmdSalir
        '
        Me.cmdSalir.Image = My.Resources.Resources.Salir
        Me.cmdSalir.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(63, 51)
        Me.cmdSalir.Text = "     Salir     "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'panelInicial
        '
        Me.panelInicial.Controls.Add(Me.panelUbica)
        Me.panelInicial.Controls.Add(Me.lbCodServidor)
        Me.panelInicial.Controls.Add(Me.lbSysOp)
        Me.panelInicial.Controls.Add(Me.cmdDesp0)
        Me.panelInicial.Controls.Add(Me.cmdDesp1)
        Me.panelInicial.Controls.Add(Me.txTipoInst)
        Me.panelInicial.Controls.Add(Me.lbTipoInst)
        Me.panelInicial.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelInicial.Location = New System.Drawing.Point(0, 54)
        Me.panelInicial.Name = "panelInicial"
        Me.panelInicial.Size = New System.Drawing.Size(764, 110)
        Me.panelInicial.TabIndex = 3
        '
        'panelUbica
        '
        Me.panelUbica.BackColor = System.Drawing.Color.Silver
        Me.panelUbica.Controls.Add(Me.chkMostrarSolicitud)
        Me.panelUbica.Controls.Add(Me.lbVer)
        Me.panelUbica.Controls.Add(Me.txAP_UbicEM)
        Me.panelUbica.Controls.Add(Me.lbAP_UbicEM)
        Me.panelUbica.Controls.Add(Me.txAP_Ubic)
        Me.panelUbica.Controls.Add(Me.lbAP_Ubic)
        Me.panelUbica.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelUbica.Location = New System.Drawing.Point(0, 40)
        Me.panelUbica.Name = "panelUbica"
        Me.panelUbica.Size = New System.Drawing.Size(761, 70)
        Me.panelUbica.TabIndex = 0
        '
        'chkMostrarSolicitud
        '
        Me.chkMostrarSolicitud.AutoSize = True
        Me.chkMostrarSolicitud.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMostrarSolicitud.Location = New System.Drawing.Point(607, 3)
        Me.chkMostrarSolicitud.Name = "chkMostrarSolicitud"
        Me.chkMostrarSolicitud.Size = New System.Drawing.Size(151, 18)
        Me.chkMostrarSolicitud.TabIndex = 5
        Me.chkMostrarSolicitud.Text = "Mostar código de solicitud"
        Me.chkMostrarSolicitud.UseVisualStyleBackColor = True
        '
        'lbVer
        '
        Me.lbVer.BackColor = System.Drawing.Color.Transparent
        Me.lbVer.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbVer.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbVer.ForeColor = System.Drawing.Color.White
        Me.lbVer.Location = New System.Drawing.Point(642, 0)
        Me.lbVer.Name = "lbVer"
        Me.lbVer.Size = New System.Drawing.Size(119, 70)
        Me.lbVer.TabIndex = 4
        Me.lbVer.Text = "-"
        Me.lbVer.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'txAP_UbicEM
        '
        Me.txAP_UbicEM.BackColor = System.Drawing.Color.White
        Me.txAP_UbicEM.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txAP_UbicEM.ForeColor = System.Drawing.Color.Navy
        Me.txAP_UbicEM.Location = New System.Drawing.Point(230, 35)
        Me.txAP_UbicEM.Name = "txAP_UbicEM"
        Me.txAP_UbicEM.ReadOnly = True
        Me.txAP_UbicEM.Size = New System.Drawing.Size(300, 23)
        Me.txAP_UbicEM.TabIndex = 3
        Me.txAP_UbicEM.TabStop = False
        '
        'lbAP_UbicEM
        '
        Me.lbAP_UbicEM.AutoSize = True
        Me.lbAP_UbicEM.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAP_UbicEM.Location = New System.Drawing.Point(20, 37)
        Me.lbAP_UbicEM.Name = "lbAP_UbicEM"
        Me.lbAP_UbicEM.Size = New System.Drawing.Size(204, 16)
        Me.lbAP_UbicEM.TabIndex = 2
        Me.lbAP_UbicEM.Text = "Ubicación de las empresas :"
        '
        'txAP_Ubic
        '
        Me.txAP_Ubic.BackColor = System.Drawing.Color.White
        Me.txAP_Ubic.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txAP_Ubic.ForeColor = System.Drawing.Color.Navy
        Me.txAP_Ubic.Location = New System.Drawing.Point(230, 5)
        Me.txAP_Ubic.Name = "txAP_Ubic"
        Me.txAP_Ubic.ReadOnly = True
        Me.txAP_Ubic.Size = New System.Drawing.Size(300, 23)
        Me.txAP_Ubic.TabIndex = 1
        Me.txAP_Ubic.TabStop = False
        '
        'lbAP_Ubic
        '
        Me.lbAP_Ubic.AutoSize = True
        Me.lbAP_Ubic.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAP_Ubic.Location = New System.Drawing.Point(20, 7)
        Me.lbAP_Ubic.Name = "lbAP_Ubic"
        Me.lbAP_Ubic.Size = New System.Drawing.Size(198, 16)
        Me.lbAP_Ubic.TabIndex = 0
        Me.lbAP_Ubic.Text = "Ubicación de la aplicación :"
        '
        'lbCodServidor
        '
        Me.lbCodServidor.AutoSize = True
        Me.lbCodServidor.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCodServidor.Location = New System.Drawing.Point(492, 23)
        Me.lbCodServidor.Name = "lbCodServidor"
        Me.lbCodServidor.Size = New System.Drawing.Size(205, 12)
        Me.lbCodServidor.TabIndex = 29
        Me.lbCodServidor.Text = "Aut. Seridor: XXXX-XXXX-XXXX-XXXX-XXXXX"
        Me.lbCodServidor.Visible = False
        '
        'lbSysOp
        '
        Me.lbSysOp.AutoSize = True
        Me.lbSysOp.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSysOp.Location = New System.Drawing.Point(627, 7)
        Me.lbSysOp.Name = "lbSysOp"
        Me.lbSysOp.Size = New System.Drawing.Size(42, 12)
        Me.lbSysOp.TabIndex = 28
        Me.lbSysOp.Text = "Windows"
        '
        'cmdDesp0
        '
        Me.cmdDesp0.BackColor = System.Drawing.Color.Gray
        Me.cmdDesp0.Image = My.Resources.Resources.Cancel_2_B
        Me.cmdDesp0.Location = New System.Drawing.Point(730, 7)
        Me.cmdDesp0.Name = "cmdDesp0"
        Me.cmdDesp0.Size = New System.Drawing.Size(30, 30)
        Me.cmdDesp0.TabIndex = 3
        Me.cmdDesp0.TabStop = False
        Me.cmdDesp0.UseVisualStyleBackColor = False
        '
        'cmdDesp1
        '
        Me.cmdDesp1.AutoSize = True
        Me.cmdDesp1.BackColor = System.Drawing.Color.Gray
        Me.cmdDesp1.Image = My.Resources.Resources.load
        Me.cmdDesp1.Location = New System.Drawing.Point(700, 7)
        Me.cmdDesp1.Name = "cmdDesp1"
        Me.cmdDesp1.Size = New System.Drawing.Size(30, 30)
        Me.cmdDesp1.TabIndex = 2
        Me.cmdDesp1.TabStop = False
        Me.cmdDesp1.UseVisualStyleBackColor = False
        '
        'txTipoInst
        '
        Me.txTipoInst.BackColor = System.Drawing.Color.White
        Me.txTipoInst.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTipoInst.ForeColor = System.Drawing.Color.Navy
        Me.txTipoInst.Location = New System.Drawing.Point(190, 10)
        Me.txTipoInst.Name = "txTipoInst"
        Me.txTipoInst.ReadOnly = True
        Me.txTipoInst.Size = New System.Drawing.Size(300, 26)
        Me.txTipoInst.TabIndex = 1
        Me.txTipoInst.Text = "SERVIDOR"
        '
        'lbTipoInst
        '
        Me.lbTipoInst.AutoSize = True
        Me.lbTipoInst.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoInst.Location = New System.Drawing.Point(20, 12)
        Me.lbTipoInst.Name = "lbTipoInst"
        Me.lbTipoInst.Size = New System.Drawing.Size(159, 19)
        Me.lbTipoInst.TabIndex = 0
        Me.lbTipoInst.Text = "Tipo de Instalación:"
        '
        'panelCliente
        '
        Me.panelCliente.BackColor = System.Drawing.Color.Transparent
        Me.panelCliente.Controls.Add(Me.txSol_Giro)
        Me.panelCliente.Controls.Add(Me.lbSol_Giro)
        Me.panelCliente.Controls.Add(Me.txSol_NoInt)
        Me.panelCliente.Controls.Add(Me.lbSol_NoInt)
        Me.panelCliente.Controls.Add(Me.txSol_Mun)
        Me.panelCliente.Controls.Add(Me.lbSol_Mun)
        Me.panelCliente.Controls.Add(Me.txSol_NoExt)
        Me.panelCliente.Controls.Add(Me.lbSol_NoExt)
        Me.panelCliente.Controls.Add(Me.txSol_Contacto)
        Me.panelCliente.Controls.Add(Me.lbSol_Contacto)
        Me.panelCliente.Controls.Add(Me.txSol_EMail)
        Me.panelCliente.Controls.Add(Me.lbSol_EMail)
        Me.panelCliente.Controls.Add(Me.txSol_Tel)
        Me.panelCliente.Controls.Add(Me.lbSol_Tel)
        Me.panelCliente.Controls.Add(Me.txSol_CP)
        Me.panelCliente.Controls.Add(Me.lbSol_CP)
        Me.panelCliente.Controls.Add(Me.txSol_Edo)
        Me.panelCliente.Controls.Add(Me.lbSol_Edo)
        Me.panelCliente.Controls.Add(Me.txSol_Cd)
        Me.panelCliente.Controls.Add(Me.lbSol_Cd)
        Me.panelCliente.Controls.Add(Me.txSol_Col)
        Me.panelCliente.Controls.Add(Me.lbSol_Col)
        Me.panelCliente.Controls.Add(Me.txSol_Calle)
        Me.panelCliente.Controls.Add(Me.lbSol_Calle)
        Me.panelCliente.Controls.Add(Me.txSol_RFC)
        Me.panelCliente.Controls.Add(Me.lbSol_RFC)
        Me.panelCliente.Controls.Add(Me.lbDatosSol)
        Me.panelCliente.Controls.Add(Me.txSol_Nom)
        Me.panelCliente.Controls.Add(Me.lbSol_Nom)
        Me.panelCliente.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelCliente.Location = New System.Drawing.Point(0, 164)
        Me.panelCliente.Name = "panelCliente"
        Me.panelCliente.Size = New System.Drawing.Size(764, 217)
        Me.panelCliente.TabIndex = 0
        '
        'txSol_Giro
        '
        Me.txSol_Giro.BackColor = System.Drawing.Color.White
        Me.txSol_Giro.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_Giro.ForeColor = System.Drawing.Color.Navy
        Me.txSol_Giro.Location = New System.Drawing.Point(106, 157)
        Me.txSol_Giro.MaxLength = 250
        Me.txSol_Giro.Name = "txSol_Giro"
        Me.txSol_Giro.Size = New System.Drawing.Size(647, 21)
        Me.txSol_Giro.TabIndex = 28
        '
        'lbSol_Giro
        '
        Me.lbSol_Giro.AutoSize = True
        Me.lbSol_Giro.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_Giro.Location = New System.Drawing.Point(21, 160)
        Me.lbSol_Giro.Name = "lbSol_Giro"
        Me.lbSol_Giro.Size = New System.Drawing.Size(84, 15)
        Me.lbSol_Giro.TabIndex = 27
        Me.lbSol_Giro.Text = "Giro/Actividad:"
        '
        'txSol_NoInt
        '
        Me.txSol_NoInt.BackColor = System.Drawing.Color.White
        Me.txSol_NoInt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_NoInt.ForeColor = System.Drawing.Color.Navy
        Me.txSol_NoInt.Location = New System.Drawing.Point(642, 49)
        Me.txSol_NoInt.MaxLength = 100
        Me.txSol_NoInt.Name = "txSol_NoInt"
        Me.txSol_NoInt.Size = New System.Drawing.Size(110, 21)
        Me.txSol_NoInt.TabIndex = 12
        '
        'lbSol_NoInt
        '
        Me.lbSol_NoInt.AutoSize = True
        Me.lbSol_NoInt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_NoInt.Location = New System.Drawing.Point(587, 52)
        Me.lbSol_NoInt.Name = "lbSol_NoInt"
        Me.lbSol_NoInt.Size = New System.Drawing.Size(48, 15)
        Me.lbSol_NoInt.TabIndex = 11
        Me.lbSol_NoInt.Text = "No. Int.:"
        '
        'txSol_Mun
        '
        Me.txSol_Mun.BackColor = System.Drawing.Color.White
        Me.txSol_Mun.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_Mun.ForeColor = System.Drawing.Color.Navy
        Me.txSol_Mun.Location = New System.Drawing.Point(524, 76)
        Me.txSol_Mun.MaxLength = 250
        Me.txSol_Mun.Name = "txSol_Mun"
        Me.txSol_Mun.Size = New System.Drawing.Size(228, 21)
        Me.txSol_Mun.TabIndex = 16
        '
        'lbSol_Mun
        '
        Me.lbSol_Mun.AutoSize = True
        Me.lbSol_Mun.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_Mun.Location = New System.Drawing.Point(398, 79)
        Me.lbSol_Mun.Name = "lbSol_Mun"
        Me.lbSol_Mun.Size = New System.Drawing.Size(116, 14)
        Me.lbSol_Mun.TabIndex = 15
        Me.lbSol_Mun.Text = "Delegación / Municipio:"
        '
        'txSol_NoExt
        '
        Me.txSol_NoExt.BackColor = System.Drawing.Color.White
        Me.txSol_NoExt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_NoExt.ForeColor = System.Drawing.Color.Navy
        Me.txSol_NoExt.Location = New System.Drawing.Point(453, 49)
        Me.txSol_NoExt.MaxLength = 100
        Me.txSol_NoExt.Name = "txSol_NoExt"
        Me.txSol_NoExt.Size = New System.Drawing.Size(125, 21)
        Me.txSol_NoExt.TabIndex = 10
        '
        'lbSol_NoExt
        '
        Me.lbSol_NoExt.AutoSize = True
        Me.lbSol_NoExt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_NoExt.Location = New System.Drawing.Point(398, 52)
        Me.lbSol_NoExt.Name = "lbSol_NoExt"
        Me.lbSol_NoExt.Size = New System.Drawing.Size(52, 15)
        Me.lbSol_NoExt.TabIndex = 9
        Me.lbSol_NoExt.Text = "No. Ext.:"
        '
        'txSol_Contacto
        '
        Me.txSol_Contacto.BackColor = System.Drawing.Color.White
        Me.txSol_Contacto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_Contacto.ForeColor = System.Drawing.Color.Navy
        Me.txSol_Contacto.Location = New System.Drawing.Point(287, 184)
        Me.txSol_Contacto.MaxLength = 250
        Me.txSol_Contacto.Name = "txSol_Contacto"
        Me.txSol_Contacto.Size = New System.Drawing.Size(466, 21)
        Me.txSol_Contacto.TabIndex = 30
        '
        'lbSol_Contacto
        '
        Me.lbSol_Contacto.AutoSize = True
        Me.lbSol_Contacto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_Contacto.Location = New System.Drawing.Point(21, 187)
        Me.lbSol_Contacto.Name = "lbSol_Contacto"
        Me.lbSol_Contacto.Size = New System.Drawing.Size(262, 15)
        Me.lbSol_Contacto.TabIndex = 29
        Me.lbSol_Contacto.Text = "Contacto - Persona encargada del programa:"
        '
        'txSol_EMail
        '
        Me.txSol_EMail.BackColor = System.Drawing.Color.White
        Me.txSol_EMail.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_EMail.ForeColor = System.Drawing.Color.Navy
        Me.txSol_EMail.Location = New System.Drawing.Point(524, 130)
        Me.txSol_EMail.MaxLength = 250
        Me.txSol_EMail.Name = "txSol_EMail"
        Me.txSol_EMail.Size = New System.Drawing.Size(228, 21)
        Me.txSol_EMail.TabIndex = 26
        '
        'lbSol_EMail
        '
        Me.lbSol_EMail.AutoSize = True
        Me.lbSol_EMail.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_EMail.Location = New System.Drawing.Point(398, 133)
        Me.lbSol_EMail.Name = "lbSol_EMail"
        Me.lbSol_EMail.Size = New System.Drawing.Size(116, 15)
        Me.lbSol_EMail.TabIndex = 25
        Me.lbSol_EMail.Text = "Correo Electrónico:"
        '
        'txSol_Tel
        '
        Me.txSol_Tel.BackColor = System.Drawing.Color.White
        Me.txSol_Tel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_Tel.ForeColor = System.Drawing.Color.Navy
        Me.txSol_Tel.Location = New System.Drawing.Point(106, 130)
        Me.txSol_Tel.MaxLength = 250
        Me.txSol_Tel.Name = "txSol_Tel"
        Me.txSol_Tel.Size = New System.Drawing.Size(286, 21)
        Me.txSol_Tel.TabIndex = 24
        '
        'lbSol_Tel
        '
        Me.lbSol_Tel.AutoSize = True
        Me.lbSol_Tel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_Tel.Location = New System.Drawing.Point(21, 133)
        Me.lbSol_Tel.Name = "lbSol_Tel"
        Me.lbSol_Tel.Size = New System.Drawing.Size(73, 15)
        Me.lbSol_Tel.TabIndex = 23
        Me.lbSol_Tel.Text = "Telefono(s):"
        '
        'txSol_CP
        '
        Me.txSol_CP.BackColor = System.Drawing.Color.White
        Me.txSol_CP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_CP.ForeColor = System.Drawing.Color.Navy
        Me.txSol_CP.Location = New System.Drawing.Point(697, 103)
        Me.txSol_CP.MaxLength = 5
        Me.txSol_CP.Name = "txSol_CP"
        Me.txSol_CP.Size = New System.Drawing.Size(56, 21)
        Me.txSol_CP.TabIndex = 22
        Me.txSol_CP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbSol_CP
        '
        Me.lbSol_CP.AutoSize = True
        Me.lbSol_CP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_CP.Location = New System.Drawing.Point(661, 106)
        Me.lbSol_CP.Name = "lbSol_CP"
        Me.lbSol_CP.Size = New System.Drawing.Size(30, 15)
        Me.lbSol_CP.TabIndex = 21
        Me.lbSol_CP.Text = "C.P.:"
        '
        'txSol_Edo
        '
        Me.txSol_Edo.BackColor = System.Drawing.Color.White
        Me.txSol_Edo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_Edo.ForeColor = System.Drawing.Color.Navy
        Me.txSol_Edo.Location = New System.Drawing.Point(453, 103)
        Me.txSol_Edo.MaxLength = 250
        Me.txSol_Edo.Name = "txSol_Edo"
        Me.txSol_Edo.Size = New System.Drawing.Size(202, 21)
        Me.txSol_Edo.TabIndex = 20
        '
        'lbSol_Edo
        '
        Me.lbSol_Edo.AutoSize = True
        Me.lbSol_Edo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_Edo.Location = New System.Drawing.Point(398, 106)
        Me.lbSol_Edo.Name = "lbSol_Edo"
        Me.lbSol_Edo.Size = New System.Drawing.Size(49, 15)
        Me.lbSol_Edo.TabIndex = 19
        Me.lbSol_Edo.Text = "Estado:"
        '
        'txSol_Cd
        '
        Me.txSol_Cd.BackColor = System.Drawing.Color.White
        Me.txSol_Cd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_Cd.ForeColor = System.Drawing.Color.Navy
        Me.txSol_Cd.Location = New System.Drawing.Point(106, 103)
        Me.txSol_Cd.MaxLength = 250
        Me.txSol_Cd.Name = "txSol_Cd"
        Me.txSol_Cd.Size = New System.Drawing.Size(286, 21)
        Me.txSol_Cd.TabIndex = 18
        '
        'lbSol_Cd
        '
        Me.lbSol_Cd.AutoSize = True
        Me.lbSol_Cd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_Cd.Location = New System.Drawing.Point(21, 106)
        Me.lbSol_Cd.Name = "lbSol_Cd"
        Me.lbSol_Cd.Size = New System.Drawing.Size(49, 15)
        Me.lbSol_Cd.TabIndex = 17
        Me.lbSol_Cd.Text = "Ciudad:"
        '
        'txSol_Col
        '
        Me.txSol_Col.BackColor = System.Drawing.Color.White
        Me.txSol_Col.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_Col.ForeColor = System.Drawing.Color.Navy
        Me.txSol_Col.Location = New System.Drawing.Point(106, 76)
        Me.txSol_Col.MaxLength = 250
        Me.txSol_Col.Name = "txSol_Col"
        Me.txSol_Col.Size = New System.Drawing.Size(286, 21)
        Me.txSol_Col.TabIndex = 14
        '
        'lbSol_Col
        '
        Me.lbSol_Col.AutoSize = True
        Me.lbSol_Col.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_Col.Location = New System.Drawing.Point(21, 79)
        Me.lbSol_Col.Name = "lbSol_Col"
        Me.lbSol_Col.Size = New System.Drawing.Size(52, 15)
        Me.lbSol_Col.TabIndex = 13
        Me.lbSol_Col.Text = "Colonia:"
        '
        'txSol_Calle
        '
        Me.txSol_Calle.BackColor = System.Drawing.Color.White
        Me.txSol_Calle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_Calle.ForeColor = System.Drawing.Color.Navy
        Me.txSol_Calle.Location = New System.Drawing.Point(106, 49)
        Me.txSol_Calle.MaxLength = 250
        Me.txSol_Calle.Name = "txSol_Calle"
        Me.txSol_Calle.Size = New System.Drawing.Size(286, 21)
        Me.txSol_Calle.TabIndex = 8
        '
        'lbSol_Calle
        '
        Me.lbSol_Calle.AutoSize = True
        Me.lbSol_Calle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_Calle.Location = New System.Drawing.Point(21, 52)
        Me.lbSol_Calle.Name = "lbSol_Calle"
        Me.lbSol_Calle.Size = New System.Drawing.Size(38, 15)
        Me.lbSol_Calle.TabIndex = 7
        Me.lbSol_Calle.Text = "Calle:"
        '
        'txSol_RFC
        '
        Me.txSol_RFC.BackColor = System.Drawing.Color.White
        Me.txSol_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_RFC.ForeColor = System.Drawing.Color.Navy
        Me.txSol_RFC.Location = New System.Drawing.Point(591, 22)
        Me.txSol_RFC.MaxLength = 15
        Me.txSol_RFC.Name = "txSol_RFC"
        Me.txSol_RFC.Size = New System.Drawing.Size(162, 21)
        Me.txSol_RFC.TabIndex = 6
        '
        'lbSol_RFC
        '
        Me.lbSol_RFC.AutoSize = True
        Me.lbSol_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_RFC.Location = New System.Drawing.Point(531, 25)
        Me.lbSol_RFC.Name = "lbSol_RFC"
        Me.lbSol_RFC.Size = New System.Drawing.Size(40, 15)
        Me.lbSol_RFC.TabIndex = 5
        Me.lbSol_RFC.Text = "R.F.C.:"
        '
        'lbDatosSol
        '
        Me.lbDatosSol.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbDatosSol.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDatosSol.ForeColor = System.Drawing.Color.Navy
        Me.lbDatosSol.Location = New System.Drawing.Point(0, 0)
        Me.lbDatosSol.Name = "lbDatosSol"
        Me.lbDatosSol.Size = New System.Drawing.Size(764, 19)
        Me.lbDatosSol.TabIndex = 1
        Me.lbDatosSol.Text = "DATOS DE FACTURACIÓN DEL PROGRAMA"
        Me.lbDatosSol.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txSol_Nom
        '
        Me.txSol_Nom.BackColor = System.Drawing.Color.White
        Me.txSol_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSol_Nom.ForeColor = System.Drawing.Color.Navy
        Me.txSol_Nom.Location = New System.Drawing.Point(106, 22)
        Me.txSol_Nom.MaxLength = 250
        Me.txSol_Nom.Name = "txSol_Nom"
        Me.txSol_Nom.Size = New System.Drawing.Size(419, 21)
        Me.txSol_Nom.TabIndex = 3
        '
        'lbSol_Nom
        '
        Me.lbSol_Nom.AutoSize = True
        Me.lbSol_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSol_Nom.Location = New System.Drawing.Point(21, 25)
        Me.lbSol_Nom.Name = "lbSol_Nom"
        Me.lbSol_Nom.Size = New System.Drawing.Size(55, 15)
        Me.lbSol_Nom.TabIndex = 2
        Me.lbSol_Nom.Text = "Nombre:"
        '
        'panelCompra
        '
        Me.panelCompra.BackColor = System.Drawing.Color.Transparent
        Me.panelCompra.Controls.Add(Me.panelImagen)
        Me.panelCompra.Controls.Add(Me.cmdDesp2)
        Me.panelCompra.Controls.Add(Me.cmdDesp3)
        Me.panelCompra.Controls.Add(Me.cmdBuscarDeposito)
        Me.panelCompra.Controls.Add(Me.lbArchivoDeposito)
        Me.panelCompra.Controls.Add(Me.txArchivoDeposito)
        Me.panelCompra.Controls.Add(Me.lbFA_Importe)
        Me.panelCompra.Controls.Add(Me.txFA_Importe)
        Me.panelCompra.Controls.Add(Me.lbFA_NoFact)
        Me.panelCompra.Controls.Add(Me.txFA_NoFact)
        Me.panelCompra.Controls.Add(Me.lbFA_FechaPago)
        Me.panelCompra.Controls.Add(Me.cbFA_FormaDePago)
        Me.panelCompra.Controls.Add(Me.txFA_FechaPago)
        Me.panelCompra.Controls.Add(Me.lbFA_FormaDePago)
        Me.panelCompra.Controls.Add(Me.cbFA_Dist)
        Me.panelCompra.Controls.Add(Me.lbDatosFact)
        Me.panelCompra.Controls.Add(Me.txFA_Dist)
        Me.panelCompra.Controls.Add(Me.lbFA_Dist)
        Me.panelCompra.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelCompra.Location = New System.Drawing.Point(0, 381)
        Me.panelCompra.Name = "panelCompra"
        Me.panelCompra.Size = New System.Drawing.Size(764, 284)
        Me.panelCompra.TabIndex = 1
        '
        'panelImagen
        '
        Me.panelImagen.BackColor = System.Drawing.Color.Silver
        Me.panelImagen.Controls.Add(Me.picDepo)
        Me.panelImagen.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelImagen.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.panelImagen.Location = New System.Drawing.Point(0, 134)
        Me.panelImagen.Name = "panelImagen"
        Me.panelImagen.Size = New System.Drawing.Size(764, 150)
        Me.panelImagen.TabIndex = 17
        '
        'picDepo
        '
        Me.picDepo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picDepo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picDepo.InitialImage = My.Resources.Resources.Adjunto
        Me.picDepo.Location = New System.Drawing.Point(219, 0)
        Me.picDepo.Name = "picDepo"
        Me.picDepo.Size = New System.Drawing.Size(295, 148)
        Me.picDepo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picDepo.TabIndex = 0
        Me.picDepo.TabStop = False
        '
        'cmdDesp2
        '
        Me.cmdDesp2.BackColor = System.Drawing.Color.Gray
        Me.cmdDesp2.Image = My.Resources.Resources.Cancel_2_B
        Me.cmdDesp2.Location = New System.Drawing.Point(722, 99)
        Me.cmdDesp2.Name = "cmdDesp2"
        Me.cmdDesp2.Size = New System.Drawing.Size(30, 30)
        Me.cmdDesp2.TabIndex = 16
        Me.cmdDesp2.TabStop = False
        Me.cmdDesp2.UseVisualStyleBackColor = False
        '
        'cmdDesp3
        '
        Me.cmdDesp3.AutoSize = True
        Me.cmdDesp3.BackColor = System.Drawing.Color.Gray
        Me.cmdDesp3.Image = My.Resources.Resources.load
        Me.cmdDesp3.Location = New System.Drawing.Point(722, 99)
        Me.cmdDesp3.Name = "cmdDesp3"
        Me.cmdDesp3.Size = New System.Drawing.Size(30, 30)
        Me.cmdDesp3.TabIndex = 15
        Me.cmdDesp3.TabStop = False
        Me.cmdDesp3.UseVisualStyleBackColor = False
        '
        'cmdBuscarDeposito
        '
        Me.cmdBuscarDeposito.AutoSize = True
        Me.cmdBuscarDeposito.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdBuscarDeposito.BackColor = System.Drawing.Color.AliceBlue
        Me.cmdBuscarDeposito.Image = My.Resources.Resources.Adjunto_24
        Me.cmdBuscarDeposito.Location = New System.Drawing.Point(693, 99)
        Me.cmdBuscarDeposito.Name = "cmdBuscarDeposito"
        Me.cmdBuscarDeposito.Size = New System.Drawing.Size(30, 30)
        Me.cmdBuscarDeposito.TabIndex = 14
        Me.cmdBuscarDeposito.TabStop = False
        Me.cmdBuscarDeposito.UseVisualStyleBackColor = False
        '
        'lbArchivoDeposito
        '
        Me.lbArchivoDeposito.AutoSize = True
        Me.lbArchivoDeposito.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbArchivoDeposito.Location = New System.Drawing.Point(20, 106)
        Me.lbArchivoDeposito.Name = "lbArchivoDeposito"
        Me.lbArchivoDeposito.Size = New System.Drawing.Size(200, 15)
        Me.lbArchivoDeposito.TabIndex = 12
        Me.lbArchivoDeposito.Text = "Archivo de la imagen del depósito:"
        '
        'txArchivoDeposito
        '
        Me.txArchivoDeposito.BackColor = System.Drawing.Color.White
        Me.txArchivoDeposito.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txArchivoDeposito.ForeColor = System.Drawing.Color.Navy
        Me.txArchivoDeposito.Location = New System.Drawing.Point(230, 103)
        Me.txArchivoDeposito.MaxLength = 500
        Me.txArchivoDeposito.Multiline = True
        Me.txArchivoDeposito.Name = "txArchivoDeposito"
        Me.txArchivoDeposito.Size = New System.Drawing.Size(457, 20)
        Me.txArchivoDeposito.TabIndex = 13
        '
        'lbFA_Importe
        '
        Me.lbFA_Importe.AutoSize = True
        Me.lbFA_Importe.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFA_Importe.Location = New System.Drawing.Point(398, 79)
        Me.lbFA_Importe.Name = "lbFA_Importe"
        Me.lbFA_Importe.Size = New System.Drawing.Size(99, 15)
        Me.lbFA_Importe.TabIndex = 10
        Me.lbFA_Importe.Text = "Importe pagado:"
        '
        'txFA_Importe
        '
        Me.txFA_Importe.BackColor = System.Drawing.Color.White
        Me.txFA_Importe.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFA_Importe.ForeColor = System.Drawing.Color.Navy
        Me.txFA_Importe.Location = New System.Drawing.Point(524, 76)
        Me.txFA_Importe.MaxLength = 250
        Me.txFA_Importe.Name = "txFA_Importe"
        Me.txFA_Importe.Size = New System.Drawing.Size(228, 21)
        Me.txFA_Importe.TabIndex = 11
        '
        'lbFA_NoFact
        '
        Me.lbFA_NoFact.AutoSize = True
        Me.lbFA_NoFact.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFA_NoFact.Location = New System.Drawing.Point(20, 79)
        Me.lbFA_NoFact.Name = "lbFA_NoFact"
        Me.lbFA_NoFact.Size = New System.Drawing.Size(74, 15)
        Me.lbFA_NoFact.TabIndex = 8
        Me.lbFA_NoFact.Text = "No. Factura:"
        '
        'txFA_NoFact
        '
        Me.txFA_NoFact.BackColor = System.Drawing.Color.White
        Me.txFA_NoFact.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFA_NoFact.ForeColor = System.Drawing.Color.Navy
        Me.txFA_NoFact.Location = New System.Drawing.Point(118, 76)
        Me.txFA_NoFact.MaxLength = 250
        Me.txFA_NoFact.Name = "txFA_NoFact"
        Me.txFA_NoFact.Size = New System.Drawing.Size(274, 21)
        Me.txFA_NoFact.TabIndex = 9
        '
        'lbFA_FechaPago
        '
        Me.lbFA_FechaPago.AutoSize = True
        Me.lbFA_FechaPago.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFA_FechaPago.Location = New System.Drawing.Point(398, 52)
        Me.lbFA_FechaPago.Name = "lbFA_FechaPago"
        Me.lbFA_FechaPago.Size = New System.Drawing.Size(114, 15)
        Me.lbFA_FechaPago.TabIndex = 6
        Me.lbFA_FechaPago.Text = "Fecha de la factura:"
        '
        'cbFA_FormaDePago
        '
        Me.cbFA_FormaDePago.AutoCompleteCustomSource.AddRange(New String() {"Factura", "BBVA Bancomer (Depósito)", "Santander (Depósito)", "BBVA Bancomer (Transferencia)", "Santander (Transferencia)"})
        Me.cbFA_FormaDePago.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbFA_FormaDePago.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbFA_FormaDePago.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFA_FormaDePago.ForeColor = System.Drawing.Color.Navy
        Me.cbFA_FormaDePago.FormattingEnabled = True
        Me.cbFA_FormaDePago.Items.AddRange(New Object() {"Factura", "BBVA Bancomer (Depósito)", "Santander (Depósito)", "BBVA Bancomer (Transferencia)", "Santander (Transferencia)"})
        Me.cbFA_FormaDePago.Location = New System.Drawing.Point(118, 48)
        Me.cbFA_FormaDePago.Name = "cbFA_FormaDePago"
        Me.cbFA_FormaDePago.Size = New System.Drawing.Size(274, 23)
        Me.cbFA_FormaDePago.TabIndex = 5
        '
        'txFA_FechaPago
        '
        Me.txFA_FechaPago.BackColor = System.Drawing.Color.White
        Me.txFA_FechaPago.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFA_FechaPago.ForeColor = System.Drawing.Color.Navy
        Me.txFA_FechaPago.Location = New System.Drawing.Point(524, 49)
        Me.txFA_FechaPago.MaxLength = 250
        Me.txFA_FechaPago.Name = "txFA_FechaPago"
        Me.txFA_FechaPago.Size = New System.Drawing.Size(228, 21)
        Me.txFA_FechaPago.TabIndex = 7
        '
        'lbFA_FormaDePago
        '
        Me.lbFA_FormaDePago.AutoSize = True
        Me.lbFA_FormaDePago.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFA_FormaDePago.Location = New System.Drawing.Point(20, 52)
        Me.lbFA_FormaDePago.Name = "lbFA_FormaDePago"
        Me.lbFA_FormaDePago.Size = New System.Drawing.Size(94, 15)
        Me.lbFA_FormaDePago.TabIndex = 4
        Me.lbFA_FormaDePago.Text = "Forma de pago:"
        '
        'cbFA_Dist
        '
        Me.cbFA_Dist.AutoCompleteCustomSource.AddRange(New String() {"DISTRIBUIDORA EJEMPLO, S.A. DE C.V.", "OTRO:"})
        Me.cbFA_Dist.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbFA_Dist.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbFA_Dist.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFA_Dist.ForeColor = System.Drawing.Color.Navy
        Me.cbFA_Dist.FormattingEnabled = True
        Me.cbFA_Dist.Items.AddRange(New Object() {"DISTRIBUIDORA EJEMPLO, S.A. DE C.V.", "OTRO:"})
        Me.cbFA_Dist.Location = New System.Drawing.Point(118, 21)
        Me.cbFA_Dist.Name = "cbFA_Dist"
        Me.cbFA_Dist.Size = New System.Drawing.Size(78, 23)
        Me.cbFA_Dist.TabIndex = 2
        '
        'lbDatosFact
        '
        Me.lbDatosFact.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbDatosFact.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDatosFact.ForeColor = System.Drawing.Color.Navy
        Me.lbDatosFact.Location = New System.Drawing.Point(0, 0)
        Me.lbDatosFact.Name = "lbDatosFact"
        Me.lbDatosFact.Size = New System.Drawing.Size(764, 19)
        Me.lbDatosFact.TabIndex = 0
        Me.lbDatosFact.Text = "DATOS DE LA FACTURA DE COMPRA DEL PRODUCTO"
        Me.lbDatosFact.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txFA_Dist
        '
        Me.txFA_Dist.BackColor = System.Drawing.Color.White
        Me.txFA_Dist.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFA_Dist.ForeColor = System.Drawing.Color.Navy
        Me.txFA_Dist.Location = New System.Drawing.Point(202, 22)
        Me.txFA_Dist.MaxLength = 250
        Me.txFA_Dist.Name = "txFA_Dist"
        Me.txFA_Dist.Size = New System.Drawing.Size(550, 21)
        Me.txFA_Dist.TabIndex = 3
        '
        'lbFA_Dist
        '
        Me.lbFA_Dist.AutoSize = True
        Me.lbFA_Dist.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFA_Dist.Location = New System.Drawing.Point(21, 25)
        Me.lbFA_Dist.Name = "lbFA_Dist"
        Me.lbFA_Dist.Size = New System.Drawing.Size(79, 15)
        Me.lbFA_Dist.TabIndex = 1
        Me.lbFA_Dist.Text = "Distribuidor :"
        '
        'panelCodigo
        '
        Me.panelCodigo.BackColor = System.Drawing.Color.Transparent
        Me.panelCodigo.Controls.Add(Me.txCodAuto5)
        Me.panelCodigo.Controls.Add(Me.lbCodAuto4)
        Me.panelCodigo.Controls.Add(Me.txCodAuto4)
        Me.panelCodigo.Controls.Add(Me.lbCodAuto3)
        Me.panelCodigo.Controls.Add(Me.txCodAuto3)
        Me.panelCodigo.Controls.Add(Me.lbCodAuto2)
        Me.panelCodigo.Controls.Add(Me.txCodAuto2)
        Me.panelCodigo.Controls.Add(Me.lbCodAuto1)
        Me.panelCodigo.Controls.Add(Me.txCodAuto1)
        Me.panelCodigo.Controls.Add(Me.lbCodAuto0)
        Me.panelCodigo.Controls.Add(Me.txCodSol)
        Me.panelCodigo.Controls.Add(Me.lbCodSol)
        Me.panelCodigo.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelCodigo.Location = New System.Drawing.Point(0, 665)
        Me.panelCodigo.Name = "panelCodigo"
        Me.panelCodigo.Size = New System.Drawing.Size(764, 139)
        Me.panelCodigo.TabIndex = 2
        Me.panelCodigo.Visible = False
        '
        'txCodAuto5
        '
        Me.txCodAuto5.BackColor = System.Drawing.Color.White
        Me.txCodAuto5.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCodAuto5.ForeColor = System.Drawing.Color.Black
        Me.txCodAuto5.Location = New System.Drawing.Point(625, 100)
        Me.txCodAuto5.Margin = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.txCodAuto5.MaxLength = 5
        Me.txCodAuto5.Name = "txCodAuto5"
        Me.txCodAuto5.Size = New System.Drawing.Size(134, 29)
        Me.txCodAuto5.TabIndex = 11
        Me.txCodAuto5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCodAuto4
        '
        Me.lbCodAuto4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCodAuto4.ForeColor = System.Drawing.Color.Navy
        Me.lbCodAuto4.Location = New System.Drawing.Point(604, 100)
        Me.lbCodAuto4.Margin = New System.Windows.Forms.Padding(3, 0, 3, 10)
        Me.lbCodAuto4.Name = "lbCodAuto4"
        Me.lbCodAuto4.Size = New System.Drawing.Size(21, 29)
        Me.lbCodAuto4.TabIndex = 10
        Me.lbCodAuto4.Text = "-"
        Me.lbCodAuto4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCodAuto4
        '
        Me.txCodAuto4.BackColor = System.Drawing.Color.White
        Me.txCodAuto4.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCodAuto4.ForeColor = System.Drawing.Color.Black
        Me.txCodAuto4.Location = New System.Drawing.Point(470, 100)
        Me.txCodAuto4.Margin = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.txCodAuto4.MaxLength = 4
        Me.txCodAuto4.Name = "txCodAuto4"
        Me.txCodAuto4.Size = New System.Drawing.Size(134, 29)
        Me.txCodAuto4.TabIndex = 9
        Me.txCodAuto4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCodAuto3
        '
        Me.lbCodAuto3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCodAuto3.ForeColor = System.Drawing.Color.Navy
        Me.lbCodAuto3.Location = New System.Drawing.Point(449, 100)
        Me.lbCodAuto3.Margin = New System.Windows.Forms.Padding(3, 0, 3, 10)
        Me.lbCodAuto3.Name = "lbCodAuto3"
        Me.lbCodAuto3.Size = New System.Drawing.Size(21, 29)
        Me.lbCodAuto3.TabIndex = 8
        Me.lbCodAuto3.Text = "-"
        Me.lbCodAuto3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCodAuto3
        '
        Me.txCodAuto3.BackColor = System.Drawing.Color.White
        Me.txCodAuto3.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCodAuto3.ForeColor = System.Drawing.Color.Black
        Me.txCodAuto3.Location = New System.Drawing.Point(315, 100)
        Me.txCodAuto3.Margin = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.txCodAuto3.MaxLength = 4
        Me.txCodAuto3.Name = "txCodAuto3"
        Me.txCodAuto3.Size = New System.Drawing.Size(134, 29)
        Me.txCodAuto3.TabIndex = 7
        Me.txCodAuto3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCodAuto2
        '
        Me.lbCodAuto2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCodAuto2.ForeColor = System.Drawing.Color.Navy
        Me.lbCodAuto2.Location = New System.Drawing.Point(294, 100)
        Me.lbCodAuto2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 10)
        Me.lbCodAuto2.Name = "lbCodAuto2"
        Me.lbCodAuto2.Size = New System.Drawing.Size(21, 29)
        Me.lbCodAuto2.TabIndex = 6
        Me.lbCodAuto2.Text = "-"
        Me.lbCodAuto2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCodAuto2
        '
        Me.txCodAuto2.BackColor = System.Drawing.Color.White
        Me.txCodAuto2.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCodAuto2.ForeColor = System.Drawing.Color.Black
        Me.txCodAuto2.Location = New System.Drawing.Point(160, 100)
        Me.txCodAuto2.Margin = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.txCodAuto2.MaxLength = 4
        Me.txCodAuto2.Name = "txCodAuto2"
        Me.txCodAuto2.Size = New System.Drawing.Size(134, 29)
        Me.txCodAuto2.TabIndex = 5
        Me.txCodAuto2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCodAuto1
        '
        Me.lbCodAuto1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCodAuto1.ForeColor = System.Drawing.Color.Navy
        Me.lbCodAuto1.Location = New System.Drawing.Point(139, 100)
        Me.lbCodAuto1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 10)
        Me.lbCodAuto1.Name = "lbCodAuto1"
        Me.lbCodAuto1.Size = New System.Drawing.Size(21, 29)
        Me.lbCodAuto1.TabIndex = 4
        Me.lbCodAuto1.Text = "-"
        Me.lbCodAuto1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCodAuto1
        '
        Me.txCodAuto1.BackColor = System.Drawing.Color.White
        Me.txCodAuto1.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCodAuto1.ForeColor = System.Drawing.Color.Black
        Me.txCodAuto1.Location = New System.Drawing.Point(20, 100)
        Me.txCodAuto1.Margin = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.txCodAuto1.MaxLength = 4
        Me.txCodAuto1.Name = "txCodAuto1"
        Me.txCodAuto1.Size = New System.Drawing.Size(134, 29)
        Me.txCodAuto1.TabIndex = 3
        Me.txCodAuto1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCodAuto0
        '
        Me.lbCodAuto0.BackColor = System.Drawing.Color.Transparent
        Me.lbCodAuto0.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbCodAuto0.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCodAuto0.ForeColor = System.Drawing.Color.Navy
        Me.lbCodAuto0.Location = New System.Drawing.Point(0, 56)
        Me.lbCodAuto0.Margin = New System.Windows.Forms.Padding(3, 0, 3, 10)
        Me.lbCodAuto0.Name = "lbCodAuto0"
        Me.lbCodAuto0.Size = New System.Drawing.Size(764, 40)
        Me.lbCodAuto0.TabIndex = 2
        Me.lbCodAuto0.Text = "CODIGO DE AUTORIZACION DE USO"
        Me.lbCodAuto0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCodSol
        '
        Me.txCodSol.BackColor = System.Drawing.Color.White
        Me.txCodSol.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txCodSol.Dock = System.Windows.Forms.DockStyle.Top
        Me.txCodSol.Font = New System.Drawing.Font("Times New Roman", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCodSol.ForeColor = System.Drawing.Color.Black
        Me.txCodSol.Location = New System.Drawing.Point(0, 28)
        Me.txCodSol.Margin = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.txCodSol.Name = "txCodSol"
        Me.txCodSol.ReadOnly = True
        Me.txCodSol.Size = New System.Drawing.Size(764, 28)
        Me.txCodSol.TabIndex = 1
        Me.txCodSol.TabStop = False
        Me.txCodSol.Text = "4646-546"
        Me.txCodSol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCodSol
        '
        Me.lbCodSol.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbCodSol.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCodSol.ForeColor = System.Drawing.Color.Navy
        Me.lbCodSol.Location = New System.Drawing.Point(0, 0)
        Me.lbCodSol.Margin = New System.Windows.Forms.Padding(3, 0, 3, 10)
        Me.lbCodSol.Name = "lbCodSol"
        Me.lbCodSol.Size = New System.Drawing.Size(764, 28)
        Me.lbCodSol.TabIndex = 0
        Me.lbCodSol.Text = "CODIGO DE SOLICITUD DE USO"
        Me.lbCodSol.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panTipoInstalacion
        '
        Me.panTipoInstalacion.BackColor = System.Drawing.Color.WhiteSmoke
        Me.panTipoInstalacion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panTipoInstalacion.Controls.Add(Me.lbUsVerificacion2)
        Me.panTipoInstalacion.Controls.Add(Me.lbVerificacionAcceso)
        Me.panTipoInstalacion.Controls.Add(Me.txVerificacionAcceso)
        Me.panTipoInstalacion.Controls.Add(Me.cmdModificarTipoInstalacion)
        Me.panTipoInstalacion.Controls.Add(Me.lbUbicacionAplicacion)
        Me.panTipoInstalacion.Controls.Add(Me.txUbicacionAplicacion)
        Me.panTipoInstalacion.Controls.Add(Me.cbTipoInstalacion)
        Me.panTipoInstalacion.Controls.Add(Me.lbTipoInstalacion)
        Me.panTipoInstalacion.Location = New System.Drawing.Point(190, 192)
        Me.panTipoInstalacion.Name = "panTipoInstalacion"
        Me.panTipoInstalacion.Size = New System.Drawing.Size(570, 155)
        Me.panTipoInstalacion.TabIndex = 5
        Me.panTipoInstalacion.Visible = False
        '
        'lbUsVerificacion2
        '
        Me.lbUsVerificacion2.AutoSize = True
        Me.lbUsVerificacion2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbUsVerificacion2.ForeColor = System.Drawing.Color.Black
        Me.lbUsVerificacion2.Location = New System.Drawing.Point(9, 85)
        Me.lbUsVerificacion2.Name = "lbUsVerificacion2"
        Me.lbUsVerificacion2.Size = New System.Drawing.Size(332, 14)
        Me.lbUsVerificacion2.TabIndex = 17
        Me.lbUsVerificacion2.Text = "** Solicitar verificación a Distribuidora Ejemplo al 55-0000-0000"
        '
        'lbVerificacionAcceso
        '
        Me.lbVerificacionAcceso.AutoSize = True
        Me.lbVerificacionAcceso.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbVerificacionAcceso.Location = New System.Drawing.Point(10, 65)
        Me.lbVerificacionAcceso.Name = "lbVerificacionAcceso"
        Me.lbVerificacionAcceso.Size = New System.Drawing.Size(139, 15)
        Me.lbVerificacionAcceso.TabIndex = 15
        Me.lbVerificacionAcceso.Text = "Verificación de acceso:"
        '
        'txVerificacionAcceso
        '
        Me.txVerificacionAcceso.BackColor = System.Drawing.Color.White
        Me.txVerificacionAcceso.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txVerificacionAcceso.ForeColor = System.Drawing.Color.Navy
        Me.txVerificacionAcceso.Location = New System.Drawing.Point(172, 62)
        Me.txVerificacionAcceso.MaxLength = 250
        Me.txVerificacionAcceso.Name = "txVerificacionAcceso"
        Me.txVerificacionAcceso.Size = New System.Drawing.Size(387, 21)
        Me.txVerificacionAcceso.TabIndex = 16
        '
        'cmdModificarTipoInstalacion
        '
        Me.cmdModificarTipoInstalacion.AutoSize = True
        Me.cmdModificarTipoInstalacion.BackColor = System.Drawing.Color.Gainsboro
        Me.cmdModificarTipoInstalacion.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdModificarTipoInstalacion.Image = My.Resources.Resources.Check_24
        Me.cmdModificarTipoInstalacion.Location = New System.Drawing.Point(304, 105)
        Me.cmdModificarTipoInstalacion.Name = "cmdModificarTipoInstalacion"
        Me.cmdModificarTipoInstalacion.Size = New System.Drawing.Size(255, 42)
        Me.cmdModificarTipoInstalacion.TabIndex = 14
        Me.cmdModificarTipoInstalacion.TabStop = False
        Me.cmdModificarTipoInstalacion.Text = "  Modificar de tipo instalación"
        Me.cmdModificarTipoInstalacion.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdModificarTipoInstalacion.UseVisualStyleBackColor = False
        '
        'lbUbicacionAplicacion
        '
        Me.lbUbicacionAplicacion.AutoSize = True
        Me.lbUbicacionAplicacion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbUbicacionAplicacion.Location = New System.Drawing.Point(10, 38)
        Me.lbUbicacionAplicacion.Name = "lbUbicacionAplicacion"
        Me.lbUbicacionAplicacion.Size = New System.Drawing.Size(157, 15)
        Me.lbUbicacionAplicacion.TabIndex = 12
        Me.lbUbicacionAplicacion.Text = "Ubicación de la aplicación:"
        '
        'txUbicacionAplicacion
        '
        Me.txUbicacionAplicacion.BackColor = System.Drawing.Color.White
        Me.txUbicacionAplicacion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txUbicacionAplicacion.ForeColor = System.Drawing.Color.Navy
        Me.txUbicacionAplicacion.Location = New System.Drawing.Point(172, 35)
        Me.txUbicacionAplicacion.MaxLength = 250
        Me.txUbicacionAplicacion.Name = "txUbicacionAplicacion"
        Me.txUbicacionAplicacion.Size = New System.Drawing.Size(387, 21)
        Me.txUbicacionAplicacion.TabIndex = 13
        '
        'cbTipoInstalacion
        '
        Me.cbTipoInstalacion.AutoCompleteCustomSource.AddRange(New String() {"Factura", "BBVA Bancomer (Depósito)", "Santander (Depósito)", "BBVA Bancomer (Transferencia)", "Santander (Transferencia)"})
        Me.cbTipoInstalacion.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbTipoInstalacion.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbTipoInstalacion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbTipoInstalacion.ForeColor = System.Drawing.Color.Navy
        Me.cbTipoInstalacion.FormattingEnabled = True
        Me.cbTipoInstalacion.Items.AddRange(New Object() {"SERVIDOR", "TERMINAL", "SERVIDOR PARA EDUCACIÓN", "SERVIDOR PARA ALUMNOS", "TERMINAL PARA EDUCACIÓN", "TERMINAL PARA MAESTROS"})
        Me.cbTipoInstalacion.Location = New System.Drawing.Point(172, 7)
        Me.cbTipoInstalacion.Name = "cbTipoInstalacion"
        Me.cbTipoInstalacion.Size = New System.Drawing.Size(387, 23)
        Me.cbTipoInstalacion.TabIndex = 11
        '
        'lbTipoInstalacion
        '
        Me.lbTipoInstalacion.AutoSize = True
        Me.lbTipoInstalacion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoInstalacion.Location = New System.Drawing.Point(10, 11)
        Me.lbTipoInstalacion.Name = "lbTipoInstalacion"
        Me.lbTipoInstalacion.Size = New System.Drawing.Size(116, 15)
        Me.lbTipoInstalacion.TabIndex = 10
        Me.lbTipoInstalacion.Text = "Tipo de Instalación:"
        '
        'panelEnviarSolicitud
        '
        Me.panelEnviarSolicitud.Controls.Add(Me.lbEnEspera)
        Me.panelEnviarSolicitud.Controls.Add(Me.chkMensaje)
        Me.panelEnviarSolicitud.Controls.Add(Me.cmdEnviarSolicitud2)
        Me.panelEnviarSolicitud.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelEnviarSolicitud.Location = New System.Drawing.Point(0, 804)
        Me.panelEnviarSolicitud.Name = "panelEnviarSolicitud"
        Me.panelEnviarSolicitud.Size = New System.Drawing.Size(764, 106)
        Me.panelEnviarSolicitud.TabIndex = 6
        '
        'lbEnEspera
        '
        Me.lbEnEspera.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEnEspera.ForeColor = System.Drawing.Color.Black
        Me.lbEnEspera.Location = New System.Drawing.Point(12, 24)
        Me.lbEnEspera.Name = "lbEnEspera"
        Me.lbEnEspera.Size = New System.Drawing.Size(738, 58)
        Me.lbEnEspera.TabIndex = 17
        Me.lbEnEspera.Text = "."
        Me.lbEnEspera.Visible = False
        '
        'chkMensaje
        '
        Me.chkMensaje.AutoSize = True
        Me.chkMensaje.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMensaje.Location = New System.Drawing.Point(6, 85)
        Me.chkMensaje.Name = "chkMensaje"
        Me.chkMensaje.Size = New System.Drawing.Size(99, 18)
        Me.chkMensaje.TabIndex = 16
        Me.chkMensaje.Text = "Enviar mensaje"
        Me.chkMensaje.UseVisualStyleBackColor = True
        Me.chkMensaje.Visible = False
        '
        'cmdEnviarSolicitud2
        '
        Me.cmdEnviarSolicitud2.AutoSize = True
        Me.cmdEnviarSolicitud2.BackColor = System.Drawing.Color.Gainsboro
        Me.cmdEnviarSolicitud2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEnviarSolicitud2.Image = My.Resources.Resources.ACE48x48
        Me.cmdEnviarSolicitud2.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEnviarSolicitud2.Location = New System.Drawing.Point(204, 15)
        Me.cmdEnviarSolicitud2.Name = "cmdEnviarSolicitud2"
        Me.cmdEnviarSolicitud2.Size = New System.Drawing.Size(335, 74)
        Me.cmdEnviarSolicitud2.TabIndex = 15
        Me.cmdEnviarSolicitud2.TabStop = False
        Me.cmdEnviarSolicitud2.Text = "Enviar solicitud a www.registro-licencias.example"
        Me.cmdEnviarSolicitud2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEnviarSolicitud2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdEnviarSolicitud2.UseVisualStyleBackColor = False
        '
        'frmREG_Alta
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(764, 923)
        Me.Controls.Add(Me.panelEnviarSolicitud)
        Me.Controls.Add(Me.panTipoInstalacion)
        Me.Controls.Add(Me.panelCodigo)
        Me.Controls.Add(Me.panelCompra)
        Me.Controls.Add(Me.panelCliente)
        Me.Controls.Add(Me.panelInicial)
        Me.Controls.Add(Me.tbar1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(700, 400)
        Me.Name = "frmREG_Alta"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZenroRel v 1.00: Solicitud de Autorización de Uso"
        Me.tbar1.ResumeLayout(False)
        Me.tbar1.PerformLayout()
        Me.panelInicial.ResumeLayout(False)
        Me.panelInicial.PerformLayout()
        Me.panelUbica.ResumeLayout(False)
        Me.panelUbica.PerformLayout()
        Me.panelCliente.ResumeLayout(False)
        Me.panelCliente.PerformLayout()
        Me.panelCompra.ResumeLayout(False)
        Me.panelCompra.PerformLayout()
        Me.panelImagen.ResumeLayout(False)
        CType(Me.picDepo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelCodigo.ResumeLayout(False)
        Me.panelCodigo.PerformLayout()
        Me.panTipoInstalacion.ResumeLayout(False)
        Me.panTipoInstalacion.PerformLayout()
        Me.panelEnviarSolicitud.ResumeLayout(False)
        Me.panelEnviarSolicitud.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPol_SAT_Pago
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPol_SAT_Pago))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.cmdModificar = New System.Windows.Forms.ToolStripButton()
        Me.tsss2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdDeshacer = New System.Windows.Forms.ToolStripButton()
        Me.tsss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdCopiar = New System.Windows.Forms.ToolStripButton()
        Me.cmdPegar = New System.Windows.Forms.ToolStripButton()
        Me.cmdCortar = New System.Windows.Forms.ToolStripButton()
        Me.tsss4 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panPoliza = New System.Windows.Forms.Panel()
        Me.lbBANE_Datos = New System.Windows.Forms.Label()
        Me.txBAN_Datos3 = New System.Windows.Forms.TextBox()
        Me.txBAN_Datos2 = New System.Windows.Forms.TextBox()
        Me.txBAN_Datos1 = New System.Windows.Forms.TextBox()
        Me.txFormaPago = New System.Windows.Forms.TextBox()
        Me.lbImporte = New System.Windows.Forms.Label()
        Me.txImporte = New System.Windows.Forms.TextBox()
        Me.lbCta = New System.Windows.Forms.Label()
        Me.txCta = New System.Windows.Forms.TextBox()
        Me.lbDatosMov = New System.Windows.Forms.Label()
        Me.cbFormaPago = New System.Windows.Forms.ComboBox()
        Me.lbFormaPago = New System.Windows.Forms.Label()
        Me.cbBAN_Datos3 = New System.Windows.Forms.ComboBox()
        Me.cbBAN_Datos2 = New System.Windows.Forms.ComboBox()
        Me.cbBAN_Datos1 = New System.Windows.Forms.ComboBox()
        Me.txBAN_NumCta = New System.Windows.Forms.TextBox()
        Me.lbBAN_NumCta = New System.Windows.Forms.Label()
        Me.lbBAN_Datos = New System.Windows.Forms.Label()
        Me.txTipoPoliza = New System.Windows.Forms.TextBox()
        Me.lbTipoPoliza = New System.Windows.Forms.Label()
        Me.txBANE_Datos = New System.Windows.Forms.TextBox()
        Me.panCheque = New System.Windows.Forms.Panel()
        Me.txMP_MetodoPago = New System.Windows.Forms.TextBox()
        Me.cbMP_MetodoPago = New System.Windows.Forms.ComboBox()
        Me.lbMP_MetodoPago = New System.Windows.Forms.Label()
        Me.lbBANED_Datos = New System.Windows.Forms.Label()
        Me.txBAND_Datos3 = New System.Windows.Forms.TextBox()
        Me.txBAND_Datos2 = New System.Windows.Forms.TextBox()
        Me.txBAND_Datos1 = New System.Windows.Forms.TextBox()
        Me.cbBAND_Datos3 = New System.Windows.Forms.ComboBox()
        Me.cbBAND_Datos2 = New System.Windows.Forms.ComboBox()
        Me.cbBAND_Datos1 = New System.Windows.Forms.ComboBox()
        Me.txBAND_NumCta = New System.Windows.Forms.TextBox()
        Me.lbBAND_NumCta = New System.Windows.Forms.Label()
        Me.lbBAND_Datos = New System.Windows.Forms.Label()
        Me.txBANED_Datos = New System.Windows.Forms.TextBox()
        Me.txCH_Moneda = New System.Windows.Forms.TextBox()
        Me.txCH_Num = New System.Windows.Forms.TextBox()
        Me.lbCH_Num = New System.Windows.Forms.Label()
        Me.txCH_RFC = New System.Windows.Forms.TextBox()
        Me.lbCH_RFC = New System.Windows.Forms.Label()
        Me.txCH_Benef = New System.Windows.Forms.TextBox()
        Me.lbCH_Benef = New System.Windows.Forms.Label()
        Me.txCH_TipoCambio = New System.Windows.Forms.TextBox()
        Me.lbCH_TipoCambio = New System.Windows.Forms.Label()
        Me.txCH_Monto = New System.Windows.Forms.TextBox()
        Me.lbCH_Monto = New System.Windows.Forms.Label()
        Me.cbCH_Moneda = New System.Windows.Forms.ComboBox()
        Me.lbCH_Moneda = New System.Windows.Forms.Label()
        Me.txCH_Fecha = New System.Windows.Forms.TextBox()
        Me.lbCH_Fecha = New System.Windows.Forms.Label()
        Me.lbCH_Datos = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ts1.SuspendLayout()
        Me.panPoliza.SuspendLayout()
        Me.panCheque.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.cmdModificar, Me.tsss2, Me.cmdDeshacer, Me.tsss1, Me.cmdCopiar, Me.cmdPegar, Me.cmdCortar, Me.tsss4, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(753, 46)
        Me.ts1.TabIndex = 2
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdGuardar
        '
        Me.cmdGuardar.Image = CType(resources.GetObject("cmdGuardar.Image"), System.Drawing.Image)
        Me.cmdGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGuardar.Name = "cmdGuardar"
        Me.cmdGuardar.Size = New System.Drawing.Size(85, 43)
        Me.cmdGuardar.Text = "Guardar datos"
        Me.cmdGuardar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdModificar
        '
        Me.cmdModificar.Image = CType(resources.GetObject("cmdModificar.Image"), System.Drawing.Image)
        Me.cmdModificar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdModificar.Name = "cmdModificar"
        Me.cmdModificar.Size = New System.Drawing.Size(62, 43)
        Me.cmdModificar.Text = "Modificar"
        Me.cmdModificar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsss2
        '
        Me.tsss2.Name = "tsss2"
        Me.tsss2.Size = New System.Drawing.Size(6, 46)
        '
        'cmdDeshacer
        '
        Me.cmdDeshacer.Image = CType(resources.GetObject("cmdDeshacer.Image"), System.Drawing.Image)
        Me.cmdDeshacer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdDeshacer.Name = "cmdDeshacer"
        Me.cmdDeshacer.Size = New System.Drawing.Size(59, 43)
        Me.cmdDeshacer.Text = "Deshacer"
        Me.cmdDeshacer.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
        'tsss4
        '
        Me.tsss4.Name = "tsss4"
        Me.tsss4.Size = New System.Drawing.Size(6, 46)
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
        'panPoliza
        '
        Me.panPoliza.BackColor = System.Drawing.Color.Gainsboro
        Me.panPoliza.Controls.Add(Me.lbBANE_Datos)
        Me.panPoliza.Controls.Add(Me.txBAN_Datos3)
        Me.panPoliza.Controls.Add(Me.txBAN_Datos2)
        Me.panPoliza.Controls.Add(Me.txBAN_Datos1)
        Me.panPoliza.Controls.Add(Me.txFormaPago)
        Me.panPoliza.Controls.Add(Me.lbImporte)
        Me.panPoliza.Controls.Add(Me.txImporte)
        Me.panPoliza.Controls.Add(Me.lbCta)
        Me.panPoliza.Controls.Add(Me.txCta)
        Me.panPoliza.Controls.Add(Me.lbDatosMov)
        Me.panPoliza.Controls.Add(Me.cbFormaPago)
        Me.panPoliza.Controls.Add(Me.lbFormaPago)
        Me.panPoliza.Controls.Add(Me.cbBAN_Datos3)
        Me.panPoliza.Controls.Add(Me.cbBAN_Datos2)
        Me.panPoliza.Controls.Add(Me.cbBAN_Datos1)
        Me.panPoliza.Controls.Add(Me.txBAN_NumCta)
        Me.panPoliza.Controls.Add(Me.lbBAN_NumCta)
        Me.panPoliza.Controls.Add(Me.lbBAN_Datos)
        Me.panPoliza.Controls.Add(Me.txTipoPoliza)
        Me.panPoliza.Controls.Add(Me.lbTipoPoliza)
        Me.panPoliza.Controls.Add(Me.txBANE_Datos)
        Me.panPoliza.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPoliza.Location = New System.Drawing.Point(0, 46)
        Me.panPoliza.Name = "panPoliza"
        Me.panPoliza.Size = New System.Drawing.Size(753, 228)
        Me.panPoliza.TabIndex = 0
        '
        'lbBANE_Datos
        '
        Me.lbBANE_Datos.AutoSize = True
        Me.lbBANE_Datos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBANE_Datos.Location = New System.Drawing.Point(10, 198)
        Me.lbBANE_Datos.Name = "lbBANE_Datos"
        Me.lbBANE_Datos.Size = New System.Drawing.Size(108, 15)
        Me.lbBANE_Datos.TabIndex = 19
        Me.lbBANE_Datos.Text = "Banco Extranjero:"
        '
        'txBAN_Datos3
        '
        Me.txBAN_Datos3.BackColor = System.Drawing.Color.White
        Me.txBAN_Datos3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAN_Datos3.ForeColor = System.Drawing.Color.Navy
        Me.txBAN_Datos3.Location = New System.Drawing.Point(405, 139)
        Me.txBAN_Datos3.MaxLength = 250
        Me.txBAN_Datos3.Name = "txBAN_Datos3"
        Me.txBAN_Datos3.Size = New System.Drawing.Size(336, 21)
        Me.txBAN_Datos3.TabIndex = 15
        Me.txBAN_Datos3.Tag = ""
        '
        'txBAN_Datos2
        '
        Me.txBAN_Datos2.BackColor = System.Drawing.Color.White
        Me.txBAN_Datos2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAN_Datos2.ForeColor = System.Drawing.Color.Navy
        Me.txBAN_Datos2.Location = New System.Drawing.Point(220, 139)
        Me.txBAN_Datos2.MaxLength = 250
        Me.txBAN_Datos2.Name = "txBAN_Datos2"
        Me.txBAN_Datos2.Size = New System.Drawing.Size(179, 21)
        Me.txBAN_Datos2.TabIndex = 13
        Me.txBAN_Datos2.Tag = ""
        '
        'txBAN_Datos1
        '
        Me.txBAN_Datos1.BackColor = System.Drawing.Color.White
        Me.txBAN_Datos1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAN_Datos1.ForeColor = System.Drawing.Color.Navy
        Me.txBAN_Datos1.Location = New System.Drawing.Point(129, 139)
        Me.txBAN_Datos1.MaxLength = 30
        Me.txBAN_Datos1.Name = "txBAN_Datos1"
        Me.txBAN_Datos1.Size = New System.Drawing.Size(85, 21)
        Me.txBAN_Datos1.TabIndex = 11
        Me.txBAN_Datos1.Tag = ""
        '
        'txFormaPago
        '
        Me.txFormaPago.BackColor = System.Drawing.Color.White
        Me.txFormaPago.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFormaPago.Location = New System.Drawing.Point(130, 37)
        Me.txFormaPago.MaxLength = 24
        Me.txFormaPago.Name = "txFormaPago"
        Me.txFormaPago.ReadOnly = True
        Me.txFormaPago.Size = New System.Drawing.Size(204, 25)
        Me.txFormaPago.TabIndex = 3
        Me.txFormaPago.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbImporte
        '
        Me.lbImporte.AutoSize = True
        Me.lbImporte.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbImporte.Location = New System.Drawing.Point(554, 104)
        Me.lbImporte.Name = "lbImporte"
        Me.lbImporte.Size = New System.Drawing.Size(54, 15)
        Me.lbImporte.TabIndex = 8
        Me.lbImporte.Text = "Importe:"
        '
        'txImporte
        '
        Me.txImporte.BackColor = System.Drawing.Color.White
        Me.txImporte.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txImporte.ForeColor = System.Drawing.Color.Navy
        Me.txImporte.Location = New System.Drawing.Point(614, 100)
        Me.txImporte.MaxLength = 20
        Me.txImporte.Name = "txImporte"
        Me.txImporte.Size = New System.Drawing.Size(127, 21)
        Me.txImporte.TabIndex = 9
        Me.txImporte.Tag = ""
        Me.txImporte.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbCta
        '
        Me.lbCta.AutoSize = True
        Me.lbCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCta.Location = New System.Drawing.Point(10, 104)
        Me.lbCta.Name = "lbCta"
        Me.lbCta.Size = New System.Drawing.Size(120, 15)
        Me.lbCta.TabIndex = 6
        Me.lbCta.Text = "Cuenta relacionada:"
        '
        'txCta
        '
        Me.txCta.BackColor = System.Drawing.Color.White
        Me.txCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCta.ForeColor = System.Drawing.Color.Navy
        Me.txCta.Location = New System.Drawing.Point(130, 100)
        Me.txCta.MaxLength = 500
        Me.txCta.Name = "txCta"
        Me.txCta.Size = New System.Drawing.Size(358, 21)
        Me.txCta.TabIndex = 7
        Me.txCta.Tag = ""
        '
        'lbDatosMov
        '
        Me.lbDatosMov.AutoSize = True
        Me.lbDatosMov.Font = New System.Drawing.Font("Arial", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDatosMov.Location = New System.Drawing.Point(10, 82)
        Me.lbDatosMov.Name = "lbDatosMov"
        Me.lbDatosMov.Size = New System.Drawing.Size(145, 16)
        Me.lbDatosMov.TabIndex = 5
        Me.lbDatosMov.Text = "Datos del Movimiento"
        '
        'cbFormaPago
        '
        Me.cbFormaPago.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFormaPago.FormattingEnabled = True
        Me.cbFormaPago.Items.AddRange(New Object() {"Cheque", "Transferencia", "Otros métodos de pago"})
        Me.cbFormaPago.Location = New System.Drawing.Point(130, 37)
        Me.cbFormaPago.Name = "cbFormaPago"
        Me.cbFormaPago.Size = New System.Drawing.Size(204, 25)
        Me.cbFormaPago.TabIndex = 4
        '
        'lbFormaPago
        '
        Me.lbFormaPago.AutoSize = True
        Me.lbFormaPago.BackColor = System.Drawing.Color.Gainsboro
        Me.lbFormaPago.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFormaPago.Location = New System.Drawing.Point(10, 40)
        Me.lbFormaPago.Name = "lbFormaPago"
        Me.lbFormaPago.Size = New System.Drawing.Size(114, 18)
        Me.lbFormaPago.TabIndex = 2
        Me.lbFormaPago.Text = "Forma de Pago"
        Me.lbFormaPago.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbBAN_Datos3
        '
        Me.cbBAN_Datos3.FormattingEnabled = True
        Me.cbBAN_Datos3.Location = New System.Drawing.Point(405, 139)
        Me.cbBAN_Datos3.Name = "cbBAN_Datos3"
        Me.cbBAN_Datos3.Size = New System.Drawing.Size(336, 22)
        Me.cbBAN_Datos3.TabIndex = 16
        Me.cbBAN_Datos3.Tag = ""
        '
        'cbBAN_Datos2
        '
        Me.cbBAN_Datos2.FormattingEnabled = True
        Me.cbBAN_Datos2.Location = New System.Drawing.Point(221, 139)
        Me.cbBAN_Datos2.Name = "cbBAN_Datos2"
        Me.cbBAN_Datos2.Size = New System.Drawing.Size(178, 22)
        Me.cbBAN_Datos2.TabIndex = 14
        Me.cbBAN_Datos2.Tag = ""
        '
        'cbBAN_Datos1
        '
        Me.cbBAN_Datos1.FormattingEnabled = True
        Me.cbBAN_Datos1.Location = New System.Drawing.Point(130, 139)
        Me.cbBAN_Datos1.Name = "cbBAN_Datos1"
        Me.cbBAN_Datos1.Size = New System.Drawing.Size(85, 22)
        Me.cbBAN_Datos1.TabIndex = 12
        Me.cbBAN_Datos1.Tag = ""
        '
        'txBAN_NumCta
        '
        Me.txBAN_NumCta.BackColor = System.Drawing.Color.White
        Me.txBAN_NumCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAN_NumCta.ForeColor = System.Drawing.Color.Navy
        Me.txBAN_NumCta.Location = New System.Drawing.Point(130, 167)
        Me.txBAN_NumCta.MaxLength = 50
        Me.txBAN_NumCta.Name = "txBAN_NumCta"
        Me.txBAN_NumCta.Size = New System.Drawing.Size(190, 21)
        Me.txBAN_NumCta.TabIndex = 18
        Me.txBAN_NumCta.Tag = ""
        '
        'lbBAN_NumCta
        '
        Me.lbBAN_NumCta.AutoSize = True
        Me.lbBAN_NumCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBAN_NumCta.Location = New System.Drawing.Point(10, 170)
        Me.lbBAN_NumCta.Name = "lbBAN_NumCta"
        Me.lbBAN_NumCta.Size = New System.Drawing.Size(115, 15)
        Me.lbBAN_NumCta.TabIndex = 17
        Me.lbBAN_NumCta.Text = "Número de Cuenta:"
        '
        'lbBAN_Datos
        '
        Me.lbBAN_Datos.AutoSize = True
        Me.lbBAN_Datos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBAN_Datos.Location = New System.Drawing.Point(10, 143)
        Me.lbBAN_Datos.Name = "lbBAN_Datos"
        Me.lbBAN_Datos.Size = New System.Drawing.Size(102, 15)
        Me.lbBAN_Datos.TabIndex = 10
        Me.lbBAN_Datos.Text = "Datos del Banco:"
        '
        'txTipoPoliza
        '
        Me.txTipoPoliza.BackColor = System.Drawing.Color.White
        Me.txTipoPoliza.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTipoPoliza.Location = New System.Drawing.Point(130, 6)
        Me.txTipoPoliza.MaxLength = 24
        Me.txTipoPoliza.Name = "txTipoPoliza"
        Me.txTipoPoliza.ReadOnly = True
        Me.txTipoPoliza.Size = New System.Drawing.Size(204, 25)
        Me.txTipoPoliza.TabIndex = 1
        Me.txTipoPoliza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbTipoPoliza
        '
        Me.lbTipoPoliza.AutoSize = True
        Me.lbTipoPoliza.BackColor = System.Drawing.Color.Gainsboro
        Me.lbTipoPoliza.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoPoliza.Location = New System.Drawing.Point(10, 9)
        Me.lbTipoPoliza.Name = "lbTipoPoliza"
        Me.lbTipoPoliza.Size = New System.Drawing.Size(109, 18)
        Me.lbTipoPoliza.TabIndex = 0
        Me.lbTipoPoliza.Text = "Tipo de Póliza"
        Me.lbTipoPoliza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txBANE_Datos
        '
        Me.txBANE_Datos.BackColor = System.Drawing.Color.White
        Me.txBANE_Datos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBANE_Datos.ForeColor = System.Drawing.Color.Navy
        Me.txBANE_Datos.Location = New System.Drawing.Point(130, 195)
        Me.txBANE_Datos.MaxLength = 250
        Me.txBANE_Datos.Name = "txBANE_Datos"
        Me.txBANE_Datos.Size = New System.Drawing.Size(611, 21)
        Me.txBANE_Datos.TabIndex = 20
        Me.txBANE_Datos.Tag = ""
        '
        'panCheque
        '
        Me.panCheque.BackColor = System.Drawing.Color.White
        Me.panCheque.Controls.Add(Me.txMP_MetodoPago)
        Me.panCheque.Controls.Add(Me.cbMP_MetodoPago)
        Me.panCheque.Controls.Add(Me.lbMP_MetodoPago)
        Me.panCheque.Controls.Add(Me.lbBANED_Datos)
        Me.panCheque.Controls.Add(Me.txBAND_Datos3)
        Me.panCheque.Controls.Add(Me.txBAND_Datos2)
        Me.panCheque.Controls.Add(Me.txBAND_Datos1)
        Me.panCheque.Controls.Add(Me.cbBAND_Datos3)
        Me.panCheque.Controls.Add(Me.cbBAND_Datos2)
        Me.panCheque.Controls.Add(Me.cbBAND_Datos1)
        Me.panCheque.Controls.Add(Me.txBAND_NumCta)
        Me.panCheque.Controls.Add(Me.lbBAND_NumCta)
        Me.panCheque.Controls.Add(Me.lbBAND_Datos)
        Me.panCheque.Controls.Add(Me.txBANED_Datos)
        Me.panCheque.Controls.Add(Me.txCH_Moneda)
        Me.panCheque.Controls.Add(Me.txCH_Num)
        Me.panCheque.Controls.Add(Me.lbCH_Num)
        Me.panCheque.Controls.Add(Me.txCH_RFC)
        Me.panCheque.Controls.Add(Me.lbCH_RFC)
        Me.panCheque.Controls.Add(Me.txCH_Benef)
        Me.panCheque.Controls.Add(Me.lbCH_Benef)
        Me.panCheque.Controls.Add(Me.txCH_TipoCambio)
        Me.panCheque.Controls.Add(Me.lbCH_TipoCambio)
        Me.panCheque.Controls.Add(Me.txCH_Monto)
        Me.panCheque.Controls.Add(Me.lbCH_Monto)
        Me.panCheque.Controls.Add(Me.cbCH_Moneda)
        Me.panCheque.Controls.Add(Me.lbCH_Moneda)
        Me.panCheque.Controls.Add(Me.txCH_Fecha)
        Me.panCheque.Controls.Add(Me.lbCH_Fecha)
        Me.panCheque.Controls.Add(Me.lbCH_Datos)
        Me.panCheque.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panCheque.Location = New System.Drawing.Point(0, 273)
        Me.panCheque.Name = "panCheque"
        Me.panCheque.Size = New System.Drawing.Size(753, 210)
        Me.panCheque.TabIndex = 1
        '
        'txMP_MetodoPago
        '
        Me.txMP_MetodoPago.BackColor = System.Drawing.Color.White
        Me.txMP_MetodoPago.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txMP_MetodoPago.ForeColor = System.Drawing.Color.Navy
        Me.txMP_MetodoPago.Location = New System.Drawing.Point(276, 32)
        Me.txMP_MetodoPago.MaxLength = 20
        Me.txMP_MetodoPago.Name = "txMP_MetodoPago"
        Me.txMP_MetodoPago.Size = New System.Drawing.Size(190, 21)
        Me.txMP_MetodoPago.TabIndex = 4
        Me.txMP_MetodoPago.Tag = ""
        '
        'cbMP_MetodoPago
        '
        Me.cbMP_MetodoPago.FormattingEnabled = True
        Me.cbMP_MetodoPago.Location = New System.Drawing.Point(276, 31)
        Me.cbMP_MetodoPago.Name = "cbMP_MetodoPago"
        Me.cbMP_MetodoPago.Size = New System.Drawing.Size(190, 22)
        Me.cbMP_MetodoPago.TabIndex = 5
        Me.cbMP_MetodoPago.Tag = ""
        '
        'lbMP_MetodoPago
        '
        Me.lbMP_MetodoPago.AutoSize = True
        Me.lbMP_MetodoPago.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMP_MetodoPago.Location = New System.Drawing.Point(156, 35)
        Me.lbMP_MetodoPago.Name = "lbMP_MetodoPago"
        Me.lbMP_MetodoPago.Size = New System.Drawing.Size(100, 15)
        Me.lbMP_MetodoPago.TabIndex = 3
        Me.lbMP_MetodoPago.Text = "Método de pago:"
        '
        'lbBANED_Datos
        '
        Me.lbBANED_Datos.AutoSize = True
        Me.lbBANED_Datos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBANED_Datos.Location = New System.Drawing.Point(10, 180)
        Me.lbBANED_Datos.Name = "lbBANED_Datos"
        Me.lbBANED_Datos.Size = New System.Drawing.Size(108, 15)
        Me.lbBANED_Datos.TabIndex = 28
        Me.lbBANED_Datos.Text = "Banco Extranjero:"
        '
        'txBAND_Datos3
        '
        Me.txBAND_Datos3.BackColor = System.Drawing.Color.White
        Me.txBAND_Datos3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAND_Datos3.ForeColor = System.Drawing.Color.Navy
        Me.txBAND_Datos3.Location = New System.Drawing.Point(405, 119)
        Me.txBAND_Datos3.MaxLength = 250
        Me.txBAND_Datos3.Name = "txBAND_Datos3"
        Me.txBAND_Datos3.Size = New System.Drawing.Size(336, 21)
        Me.txBAND_Datos3.TabIndex = 24
        Me.txBAND_Datos3.Tag = ""
        '
        'txBAND_Datos2
        '
        Me.txBAND_Datos2.BackColor = System.Drawing.Color.White
        Me.txBAND_Datos2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAND_Datos2.ForeColor = System.Drawing.Color.Navy
        Me.txBAND_Datos2.Location = New System.Drawing.Point(220, 119)
        Me.txBAND_Datos2.MaxLength = 250
        Me.txBAND_Datos2.Name = "txBAND_Datos2"
        Me.txBAND_Datos2.Size = New System.Drawing.Size(179, 21)
        Me.txBAND_Datos2.TabIndex = 22
        Me.txBAND_Datos2.Tag = ""
        '
        'txBAND_Datos1
        '
        Me.txBAND_Datos1.BackColor = System.Drawing.Color.White
        Me.txBAND_Datos1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAND_Datos1.ForeColor = System.Drawing.Color.Navy
        Me.txBAND_Datos1.Location = New System.Drawing.Point(129, 119)
        Me.txBAND_Datos1.MaxLength = 30
        Me.txBAND_Datos1.Name = "txBAND_Datos1"
        Me.txBAND_Datos1.Size = New System.Drawing.Size(85, 21)
        Me.txBAND_Datos1.TabIndex = 20
        Me.txBAND_Datos1.Tag = ""
        '
        'cbBAND_Datos3
        '
        Me.cbBAND_Datos3.FormattingEnabled = True
        Me.cbBAND_Datos3.Location = New System.Drawing.Point(405, 118)
        Me.cbBAND_Datos3.Name = "cbBAND_Datos3"
        Me.cbBAND_Datos3.Size = New System.Drawing.Size(336, 22)
        Me.cbBAND_Datos3.TabIndex = 25
        Me.cbBAND_Datos3.Tag = ""
        '
        'cbBAND_Datos2
        '
        Me.cbBAND_Datos2.FormattingEnabled = True
        Me.cbBAND_Datos2.Location = New System.Drawing.Point(221, 118)
        Me.cbBAND_Datos2.Name = "cbBAND_Datos2"
        Me.cbBAND_Datos2.Size = New System.Drawing.Size(178, 22)
        Me.cbBAND_Datos2.TabIndex = 23
        Me.cbBAND_Datos2.Tag = ""
        '
        'cbBAND_Datos1
        '
        Me.cbBAND_Datos1.FormattingEnabled = True
        Me.cbBAND_Datos1.Location = New System.Drawing.Point(130, 118)
        Me.cbBAND_Datos1.Name = "cbBAND_Datos1"
        Me.cbBAND_Datos1.Size = New System.Drawing.Size(85, 22)
        Me.cbBAND_Datos1.TabIndex = 21
        Me.cbBAND_Datos1.Tag = ""
        '
        'txBAND_NumCta
        '
        Me.txBAND_NumCta.BackColor = System.Drawing.Color.White
        Me.txBAND_NumCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBAND_NumCta.ForeColor = System.Drawing.Color.Navy
        Me.txBAND_NumCta.Location = New System.Drawing.Point(130, 148)
        Me.txBAND_NumCta.MaxLength = 50
        Me.txBAND_NumCta.Name = "txBAND_NumCta"
        Me.txBAND_NumCta.Size = New System.Drawing.Size(190, 21)
        Me.txBAND_NumCta.TabIndex = 27
        Me.txBAND_NumCta.Tag = ""
        '
        'lbBAND_NumCta
        '
        Me.lbBAND_NumCta.AutoSize = True
        Me.lbBAND_NumCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBAND_NumCta.Location = New System.Drawing.Point(10, 151)
        Me.lbBAND_NumCta.Name = "lbBAND_NumCta"
        Me.lbBAND_NumCta.Size = New System.Drawing.Size(95, 15)
        Me.lbBAND_NumCta.TabIndex = 26
        Me.lbBAND_NumCta.Text = "Cuenta destino:"
        '
        'lbBAND_Datos
        '
        Me.lbBAND_Datos.AutoSize = True
        Me.lbBAND_Datos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBAND_Datos.Location = New System.Drawing.Point(10, 122)
        Me.lbBAND_Datos.Name = "lbBAND_Datos"
        Me.lbBAND_Datos.Size = New System.Drawing.Size(91, 15)
        Me.lbBAND_Datos.TabIndex = 19
        Me.lbBAND_Datos.Text = "Banco destino:"
        '
        'txBANED_Datos
        '
        Me.txBANED_Datos.BackColor = System.Drawing.Color.White
        Me.txBANED_Datos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBANED_Datos.ForeColor = System.Drawing.Color.Navy
        Me.txBANED_Datos.Location = New System.Drawing.Point(130, 177)
        Me.txBANED_Datos.MaxLength = 250
        Me.txBANED_Datos.Name = "txBANED_Datos"
        Me.txBANED_Datos.Size = New System.Drawing.Size(611, 21)
        Me.txBANED_Datos.TabIndex = 29
        Me.txBANED_Datos.Tag = ""
        '
        'txCH_Moneda
        '
        Me.txCH_Moneda.BackColor = System.Drawing.Color.White
        Me.txCH_Moneda.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCH_Moneda.ForeColor = System.Drawing.Color.Navy
        Me.txCH_Moneda.Location = New System.Drawing.Point(130, 61)
        Me.txCH_Moneda.MaxLength = 20
        Me.txCH_Moneda.Name = "txCH_Moneda"
        Me.txCH_Moneda.Size = New System.Drawing.Size(190, 21)
        Me.txCH_Moneda.TabIndex = 9
        Me.txCH_Moneda.Tag = ""
        '
        'txCH_Num
        '
        Me.txCH_Num.BackColor = System.Drawing.Color.White
        Me.txCH_Num.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCH_Num.ForeColor = System.Drawing.Color.Navy
        Me.txCH_Num.Location = New System.Drawing.Point(130, 32)
        Me.txCH_Num.MaxLength = 20
        Me.txCH_Num.Name = "txCH_Num"
        Me.txCH_Num.Size = New System.Drawing.Size(190, 21)
        Me.txCH_Num.TabIndex = 2
        Me.txCH_Num.Tag = ""
        '
        'lbCH_Num
        '
        Me.lbCH_Num.AutoSize = True
        Me.lbCH_Num.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCH_Num.Location = New System.Drawing.Point(10, 35)
        Me.lbCH_Num.Name = "lbCH_Num"
        Me.lbCH_Num.Size = New System.Drawing.Size(118, 15)
        Me.lbCH_Num.TabIndex = 1
        Me.lbCH_Num.Text = "Número de Cheque:"
        '
        'txCH_RFC
        '
        Me.txCH_RFC.BackColor = System.Drawing.Color.White
        Me.txCH_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCH_RFC.ForeColor = System.Drawing.Color.Navy
        Me.txCH_RFC.Location = New System.Drawing.Point(603, 90)
        Me.txCH_RFC.MaxLength = 15
        Me.txCH_RFC.Name = "txCH_RFC"
        Me.txCH_RFC.Size = New System.Drawing.Size(138, 21)
        Me.txCH_RFC.TabIndex = 18
        Me.txCH_RFC.Tag = ""
        '
        'lbCH_RFC
        '
        Me.lbCH_RFC.AutoSize = True
        Me.lbCH_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCH_RFC.Location = New System.Drawing.Point(554, 93)
        Me.lbCH_RFC.Name = "lbCH_RFC"
        Me.lbCH_RFC.Size = New System.Drawing.Size(43, 15)
        Me.lbCH_RFC.TabIndex = 17
        Me.lbCH_RFC.Text = "R.F.C. :"
        '
        'txCH_Benef
        '
        Me.txCH_Benef.BackColor = System.Drawing.Color.White
        Me.txCH_Benef.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCH_Benef.ForeColor = System.Drawing.Color.Navy
        Me.txCH_Benef.Location = New System.Drawing.Point(130, 90)
        Me.txCH_Benef.MaxLength = 250
        Me.txCH_Benef.Name = "txCH_Benef"
        Me.txCH_Benef.Size = New System.Drawing.Size(414, 21)
        Me.txCH_Benef.TabIndex = 16
        Me.txCH_Benef.Tag = ""
        '
        'lbCH_Benef
        '
        Me.lbCH_Benef.AutoSize = True
        Me.lbCH_Benef.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCH_Benef.Location = New System.Drawing.Point(10, 93)
        Me.lbCH_Benef.Name = "lbCH_Benef"
        Me.lbCH_Benef.Size = New System.Drawing.Size(78, 15)
        Me.lbCH_Benef.TabIndex = 15
        Me.lbCH_Benef.Text = "Beneficiario:"
        '
        'txCH_TipoCambio
        '
        Me.txCH_TipoCambio.BackColor = System.Drawing.Color.White
        Me.txCH_TipoCambio.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCH_TipoCambio.ForeColor = System.Drawing.Color.Navy
        Me.txCH_TipoCambio.Location = New System.Drawing.Point(631, 61)
        Me.txCH_TipoCambio.MaxLength = 19
        Me.txCH_TipoCambio.Name = "txCH_TipoCambio"
        Me.txCH_TipoCambio.Size = New System.Drawing.Size(110, 21)
        Me.txCH_TipoCambio.TabIndex = 14
        Me.txCH_TipoCambio.Tag = ""
        Me.txCH_TipoCambio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbCH_TipoCambio
        '
        Me.lbCH_TipoCambio.AutoSize = True
        Me.lbCH_TipoCambio.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCH_TipoCambio.Location = New System.Drawing.Point(529, 64)
        Me.lbCH_TipoCambio.Name = "lbCH_TipoCambio"
        Me.lbCH_TipoCambio.Size = New System.Drawing.Size(96, 15)
        Me.lbCH_TipoCambio.TabIndex = 13
        Me.lbCH_TipoCambio.Text = "Tipo de cambio:"
        '
        'txCH_Monto
        '
        Me.txCH_Monto.BackColor = System.Drawing.Color.White
        Me.txCH_Monto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCH_Monto.ForeColor = System.Drawing.Color.Navy
        Me.txCH_Monto.Location = New System.Drawing.Point(414, 61)
        Me.txCH_Monto.MaxLength = 20
        Me.txCH_Monto.Name = "txCH_Monto"
        Me.txCH_Monto.Size = New System.Drawing.Size(100, 21)
        Me.txCH_Monto.TabIndex = 12
        Me.txCH_Monto.Tag = ""
        Me.txCH_Monto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbCH_Monto
        '
        Me.lbCH_Monto.AutoSize = True
        Me.lbCH_Monto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCH_Monto.Location = New System.Drawing.Point(363, 64)
        Me.lbCH_Monto.Name = "lbCH_Monto"
        Me.lbCH_Monto.Size = New System.Drawing.Size(45, 15)
        Me.lbCH_Monto.TabIndex = 11
        Me.lbCH_Monto.Text = "Monto:"
        '
        'cbCH_Moneda
        '
        Me.cbCH_Moneda.FormattingEnabled = True
        Me.cbCH_Moneda.Location = New System.Drawing.Point(130, 60)
        Me.cbCH_Moneda.Name = "cbCH_Moneda"
        Me.cbCH_Moneda.Size = New System.Drawing.Size(190, 22)
        Me.cbCH_Moneda.TabIndex = 10
        Me.cbCH_Moneda.Tag = ""
        '
        'lbCH_Moneda
        '
        Me.lbCH_Moneda.AutoSize = True
        Me.lbCH_Moneda.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCH_Moneda.Location = New System.Drawing.Point(10, 64)
        Me.lbCH_Moneda.Name = "lbCH_Moneda"
        Me.lbCH_Moneda.Size = New System.Drawing.Size(99, 15)
        Me.lbCH_Moneda.TabIndex = 8
        Me.lbCH_Moneda.Text = "Tipo de Moneda:"
        '
        'txCH_Fecha
        '
        Me.txCH_Fecha.BackColor = System.Drawing.Color.White
        Me.txCH_Fecha.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCH_Fecha.ForeColor = System.Drawing.Color.Navy
        Me.txCH_Fecha.Location = New System.Drawing.Point(603, 32)
        Me.txCH_Fecha.MaxLength = 20
        Me.txCH_Fecha.Name = "txCH_Fecha"
        Me.txCH_Fecha.Size = New System.Drawing.Size(138, 21)
        Me.txCH_Fecha.TabIndex = 7
        Me.txCH_Fecha.Tag = ""
        '
        'lbCH_Fecha
        '
        Me.lbCH_Fecha.AutoSize = True
        Me.lbCH_Fecha.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCH_Fecha.Location = New System.Drawing.Point(554, 35)
        Me.lbCH_Fecha.Name = "lbCH_Fecha"
        Me.lbCH_Fecha.Size = New System.Drawing.Size(44, 15)
        Me.lbCH_Fecha.TabIndex = 6
        Me.lbCH_Fecha.Text = "Fecha:"
        '
        'lbCH_Datos
        '
        Me.lbCH_Datos.AutoSize = True
        Me.lbCH_Datos.Font = New System.Drawing.Font("Arial", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCH_Datos.Location = New System.Drawing.Point(10, 10)
        Me.lbCH_Datos.Name = "lbCH_Datos"
        Me.lbCH_Datos.Size = New System.Drawing.Size(120, 16)
        Me.lbCH_Datos.TabIndex = 0
        Me.lbCH_Datos.Text = "Datos del Cheque"
        '
        'frmPol_SAT_Pago
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(753, 483)
        Me.Controls.Add(Me.panCheque)
        Me.Controls.Add(Me.panPoliza)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPol_SAT_Pago"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Detalle de la forma de Pago"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.panPoliza.ResumeLayout(False)
        Me.panPoliza.PerformLayout()
        Me.panCheque.ResumeLayout(False)
        Me.panCheque.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ts1 As ToolStrip
    Friend WithEvents cmdGuardar As ToolStripButton
    Friend WithEvents tsss2 As ToolStripSeparator
    Friend WithEvents cmdDeshacer As ToolStripButton
    Friend WithEvents tsss1 As ToolStripSeparator
    Friend WithEvents cmdCopiar As ToolStripButton
    Friend WithEvents cmdPegar As ToolStripButton
    Friend WithEvents cmdCortar As ToolStripButton
    Friend WithEvents tsss4 As ToolStripSeparator
    Friend WithEvents cmdSalir As ToolStripButton
    Friend WithEvents panPoliza As Panel
    Friend WithEvents txTipoPoliza As TextBox
    Friend WithEvents lbTipoPoliza As Label
    Friend WithEvents cbFormaPago As ComboBox
    Friend WithEvents lbFormaPago As Label
    Friend WithEvents cbBAN_Datos3 As ComboBox
    Friend WithEvents cbBAN_Datos2 As ComboBox
    Friend WithEvents cbBAN_Datos1 As ComboBox
    Friend WithEvents txBAN_NumCta As TextBox
    Friend WithEvents lbBAN_NumCta As Label
    Friend WithEvents lbBAN_Datos As Label
    Friend WithEvents lbCta As Label
    Friend WithEvents txCta As TextBox
    Friend WithEvents lbDatosMov As Label
    Friend WithEvents panCheque As Panel
    Friend WithEvents lbImporte As Label
    Friend WithEvents txImporte As TextBox
    Friend WithEvents txCH_TipoCambio As TextBox
    Friend WithEvents lbCH_TipoCambio As Label
    Friend WithEvents txCH_Monto As TextBox
    Friend WithEvents lbCH_Monto As Label
    Friend WithEvents cbCH_Moneda As ComboBox
    Friend WithEvents lbCH_Moneda As Label
    Friend WithEvents txCH_Fecha As TextBox
    Friend WithEvents lbCH_Fecha As Label
    Friend WithEvents lbCH_Datos As Label
    Friend WithEvents txCH_RFC As TextBox
    Friend WithEvents lbCH_RFC As Label
    Friend WithEvents txCH_Benef As TextBox
    Friend WithEvents lbCH_Benef As Label
    Friend WithEvents cmdModificar As ToolStripButton
    Friend WithEvents txCH_Num As TextBox
    Friend WithEvents lbCH_Num As Label
    Friend WithEvents txFormaPago As TextBox
    Friend WithEvents txBAN_Datos3 As TextBox
    Friend WithEvents txBAN_Datos2 As TextBox
    Friend WithEvents txBAN_Datos1 As TextBox
    Friend WithEvents txCH_Moneda As TextBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents txBANE_Datos As TextBox
    Friend WithEvents lbBANE_Datos As Label
    Friend WithEvents lbBANED_Datos As Label
    Friend WithEvents txBAND_Datos3 As TextBox
    Friend WithEvents txBAND_Datos2 As TextBox
    Friend WithEvents txBAND_Datos1 As TextBox
    Friend WithEvents cbBAND_Datos3 As ComboBox
    Friend WithEvents cbBAND_Datos2 As ComboBox
    Friend WithEvents cbBAND_Datos1 As ComboBox
    Friend WithEvents txBAND_NumCta As TextBox
    Friend WithEvents lbBAND_NumCta As Label
    Friend WithEvents lbBAND_Datos As Label
    Friend WithEvents txBANED_Datos As TextBox
    Friend WithEvents txMP_MetodoPago As TextBox
    Friend WithEvents cbMP_MetodoPago As ComboBox
    Friend WithEvents lbMP_MetodoPago As Label
End Class

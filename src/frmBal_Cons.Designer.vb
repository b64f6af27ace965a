<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBal_Cons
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBal_Cons))
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.txAcredora = New System.Windows.Forms.TextBox()
        Me.lbAcredora = New System.Windows.Forms.Label()
        Me.cbPeriodo = New System.Windows.Forms.ComboBox()
        Me.txSdoFinal = New System.Windows.Forms.TextBox()
        Me.lbSdoFinal = New System.Windows.Forms.Label()
        Me.cbCC_Nom = New System.Windows.Forms.ComboBox()
        Me.cbCC_Num = New System.Windows.Forms.ComboBox()
        Me.txPeriodo = New System.Windows.Forms.TextBox()
        Me.lbNuevo = New System.Windows.Forms.Label()
        Me.dtPeriodo = New System.Windows.Forms.DateTimePicker()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.txCC_CASAT1 = New System.Windows.Forms.TextBox()
        Me.lbCC_CASAT = New System.Windows.Forms.Label()
        Me.txSdoIni = New System.Windows.Forms.TextBox()
        Me.lbSdoIni = New System.Windows.Forms.Label()
        Me.txCC_CASAT2 = New System.Windows.Forms.TextBox()
        Me.txDebe = New System.Windows.Forms.TextBox()
        Me.lbDebe = New System.Windows.Forms.Label()
        Me.txHaber = New System.Windows.Forms.TextBox()
        Me.lbHaber = New System.Windows.Forms.Label()
        Me.lbCC_TipoCta = New System.Windows.Forms.Label()
        Me.txCC_Nom = New System.Windows.Forms.TextBox()
        Me.lbCC_Nom = New System.Windows.Forms.Label()
        Me.txBal_ID = New System.Windows.Forms.TextBox()
        Me.lbBal_ID = New System.Windows.Forms.Label()
        Me.txCC_Num = New System.Windows.Forms.TextBox()
        Me.lbCC_Num = New System.Windows.Forms.Label()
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
        Me.panel1.SuspendLayout()
        Me.ts1.SuspendLayout()
        Me.SuspendLayout()
        '
        'panel1
        '
        Me.panel1.BackColor = System.Drawing.Color.Transparent
        Me.panel1.Controls.Add(Me.txAcredora)
        Me.panel1.Controls.Add(Me.lbAcredora)
        Me.panel1.Controls.Add(Me.cbPeriodo)
        Me.panel1.Controls.Add(Me.txSdoFinal)
        Me.panel1.Controls.Add(Me.lbSdoFinal)
        Me.panel1.Controls.Add(Me.cbCC_Nom)
        Me.panel1.Controls.Add(Me.cbCC_Num)
        Me.panel1.Controls.Add(Me.txPeriodo)
        Me.panel1.Controls.Add(Me.lbNuevo)
        Me.panel1.Controls.Add(Me.dtPeriodo)
        Me.panel1.Controls.Add(Me.lbPeriodo)
        Me.panel1.Controls.Add(Me.txCC_CASAT1)
        Me.panel1.Controls.Add(Me.lbCC_CASAT)
        Me.panel1.Controls.Add(Me.txSdoIni)
        Me.panel1.Controls.Add(Me.lbSdoIni)
        Me.panel1.Controls.Add(Me.txCC_CASAT2)
        Me.panel1.Controls.Add(Me.txDebe)
        Me.panel1.Controls.Add(Me.lbDebe)
        Me.panel1.Controls.Add(Me.txHaber)
        Me.panel1.Controls.Add(Me.lbHaber)
        Me.panel1.Controls.Add(Me.lbCC_TipoCta)
        Me.panel1.Controls.Add(Me.txCC_Nom)
        Me.panel1.Controls.Add(Me.lbCC_Nom)
        Me.panel1.Controls.Add(Me.txBal_ID)
        Me.panel1.Controls.Add(Me.lbBal_ID)
        Me.panel1.Controls.Add(Me.txCC_Num)
        Me.panel1.Controls.Add(Me.lbCC_Num)
        Me.panel1.Location = New System.Drawing.Point(0, 55)
        Me.panel1.MinimumSize = New System.Drawing.Size(740, 215)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(776, 250)
        Me.panel1.TabIndex = 0
        '
        'txAcredora
        '
        Me.txAcredora.BackColor = System.Drawing.Color.White
        Me.txAcredora.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txAcredora.ForeColor = System.Drawing.Color.Navy
        Me.txAcredora.Location = New System.Drawing.Point(172, 113)
        Me.txAcredora.MaxLength = 250
        Me.txAcredora.Name = "txAcredora"
        Me.txAcredora.Size = New System.Drawing.Size(162, 21)
        Me.txAcredora.TabIndex = 17
        Me.txAcredora.Tag = "Acredora"
        Me.txAcredora.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbAcredora
        '
        Me.lbAcredora.AutoSize = True
        Me.lbAcredora.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAcredora.Location = New System.Drawing.Point(10, 115)
        Me.lbAcredora.Name = "lbAcredora"
        Me.lbAcredora.Size = New System.Drawing.Size(146, 15)
        Me.lbAcredora.TabIndex = 16
        Me.lbAcredora.Text = "Naturaleza de la cuenta :"
        '
        'cbPeriodo
        '
        Me.cbPeriodo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbPeriodo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbPeriodo.FormattingEnabled = True
        Me.cbPeriodo.Location = New System.Drawing.Point(172, 5)
        Me.cbPeriodo.Name = "cbPeriodo"
        Me.cbPeriodo.Size = New System.Drawing.Size(162, 22)
        Me.cbPeriodo.TabIndex = 1
        Me.cbPeriodo.Tag = "CtaBal"
        '
        'txSdoFinal
        '
        Me.txSdoFinal.BackColor = System.Drawing.Color.White
        Me.txSdoFinal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSdoFinal.ForeColor = System.Drawing.Color.Navy
        Me.txSdoFinal.Location = New System.Drawing.Point(172, 221)
        Me.txSdoFinal.MaxLength = 250
        Me.txSdoFinal.Name = "txSdoFinal"
        Me.txSdoFinal.Size = New System.Drawing.Size(118, 21)
        Me.txSdoFinal.TabIndex = 25
        Me.txSdoFinal.Tag = "SaldoFin"
        Me.txSdoFinal.Text = "$ 0.00"
        Me.txSdoFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbSdoFinal
        '
        Me.lbSdoFinal.AutoSize = True
        Me.lbSdoFinal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSdoFinal.Location = New System.Drawing.Point(10, 223)
        Me.lbSdoFinal.Name = "lbSdoFinal"
        Me.lbSdoFinal.Size = New System.Drawing.Size(155, 15)
        Me.lbSdoFinal.TabIndex = 24
        Me.lbSdoFinal.Text = "Saldo Final al 31-Dic-2014:"
        '
        'cbCC_Nom
        '
        Me.cbCC_Nom.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_Nom.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_Nom.FormattingEnabled = True
        Me.cbCC_Nom.Items.AddRange(New Object() {"Activo", "Pasivo", "Capital", "Ingresos", "Costos", "Gastos", "Cuentas de Orden"})
        Me.cbCC_Nom.Location = New System.Drawing.Point(172, 59)
        Me.cbCC_Nom.Name = "cbCC_Nom"
        Me.cbCC_Nom.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_Nom.TabIndex = 11
        Me.cbCC_Nom.Tag = "NumCta"
        '
        'cbCC_Num
        '
        Me.cbCC_Num.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_Num.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_Num.FormattingEnabled = True
        Me.cbCC_Num.Items.AddRange(New Object() {"Activo", "Pasivo", "Capital", "Ingresos", "Costos", "Gastos", "Cuentas de Orden"})
        Me.cbCC_Num.Location = New System.Drawing.Point(172, 32)
        Me.cbCC_Num.Name = "cbCC_Num"
        Me.cbCC_Num.Size = New System.Drawing.Size(162, 22)
        Me.cbCC_Num.TabIndex = 8
        Me.cbCC_Num.Tag = "NumCta"
        '
        'txPeriodo
        '
        Me.txPeriodo.BackColor = System.Drawing.Color.White
        Me.txPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPeriodo.ForeColor = System.Drawing.Color.Navy
        Me.txPeriodo.Location = New System.Drawing.Point(172, 5)
        Me.txPeriodo.MaxLength = 250
        Me.txPeriodo.Name = "txPeriodo"
        Me.txPeriodo.Size = New System.Drawing.Size(172, 21)
        Me.txPeriodo.TabIndex = 2
        Me.txPeriodo.Tag = "PeriodoTxt"
        '
        'lbNuevo
        '
        Me.lbNuevo.AutoSize = True
        Me.lbNuevo.BackColor = System.Drawing.Color.Red
        Me.lbNuevo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbNuevo.ForeColor = System.Drawing.Color.White
        Me.lbNuevo.Location = New System.Drawing.Point(639, 0)
        Me.lbNuevo.Name = "lbNuevo"
        Me.lbNuevo.Size = New System.Drawing.Size(134, 15)
        Me.lbNuevo.TabIndex = 6
        Me.lbNuevo.Text = "Creando nueva cuenta"
        '
        'dtPeriodo
        '
        Me.dtPeriodo.CustomFormat = "MMMM' de 'yyyy"
        Me.dtPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPeriodo.Location = New System.Drawing.Point(172, 5)
        Me.dtPeriodo.Name = "dtPeriodo"
        Me.dtPeriodo.Size = New System.Drawing.Size(200, 20)
        Me.dtPeriodo.TabIndex = 3
        Me.dtPeriodo.Tag = "Periodo"
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(10, 7)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(115, 15)
        Me.lbPeriodo.TabIndex = 0
        Me.lbPeriodo.Text = "Mes de la Balanza :"
        '
        'txCC_CASAT1
        '
        Me.txCC_CASAT1.BackColor = System.Drawing.Color.White
        Me.txCC_CASAT1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CASAT1.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CASAT1.Location = New System.Drawing.Point(172, 86)
        Me.txCC_CASAT1.MaxLength = 250
        Me.txCC_CASAT1.Name = "txCC_CASAT1"
        Me.txCC_CASAT1.Size = New System.Drawing.Size(85, 21)
        Me.txCC_CASAT1.TabIndex = 14
        Me.txCC_CASAT1.Tag = "CodAgrup"
        '
        'lbCC_CASAT
        '
        Me.lbCC_CASAT.AutoSize = True
        Me.lbCC_CASAT.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_CASAT.Location = New System.Drawing.Point(10, 88)
        Me.lbCC_CASAT.Name = "lbCC_CASAT"
        Me.lbCC_CASAT.Size = New System.Drawing.Size(140, 15)
        Me.lbCC_CASAT.TabIndex = 13
        Me.lbCC_CASAT.Text = "Código Agrupador SAT :"
        '
        'txSdoIni
        '
        Me.txSdoIni.BackColor = System.Drawing.Color.White
        Me.txSdoIni.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txSdoIni.ForeColor = System.Drawing.Color.Navy
        Me.txSdoIni.Location = New System.Drawing.Point(172, 140)
        Me.txSdoIni.MaxLength = 250
        Me.txSdoIni.Name = "txSdoIni"
        Me.txSdoIni.Size = New System.Drawing.Size(118, 21)
        Me.txSdoIni.TabIndex = 19
        Me.txSdoIni.Tag = "SaldoIni"
        Me.txSdoIni.Text = "$ 0.00"
        Me.txSdoIni.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbSdoIni
        '
        Me.lbSdoIni.AutoSize = True
        Me.lbSdoIni.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSdoIni.Location = New System.Drawing.Point(10, 142)
        Me.lbSdoIni.Name = "lbSdoIni"
        Me.lbSdoIni.Size = New System.Drawing.Size(155, 15)
        Me.lbSdoIni.TabIndex = 18
        Me.lbSdoIni.Text = "Saldo Inicial al 1-Dic-2014:"
        '
        'txCC_CASAT2
        '
        Me.txCC_CASAT2.BackColor = System.Drawing.Color.White
        Me.txCC_CASAT2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_CASAT2.ForeColor = System.Drawing.Color.Navy
        Me.txCC_CASAT2.Location = New System.Drawing.Point(263, 86)
        Me.txCC_CASAT2.MaxLength = 100
        Me.txCC_CASAT2.Name = "txCC_CASAT2"
        Me.txCC_CASAT2.Size = New System.Drawing.Size(502, 21)
        Me.txCC_CASAT2.TabIndex = 15
        Me.txCC_CASAT2.Tag = "Cuenta"
        '
        'txDebe
        '
        Me.txDebe.BackColor = System.Drawing.Color.White
        Me.txDebe.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txDebe.ForeColor = System.Drawing.Color.Navy
        Me.txDebe.Location = New System.Drawing.Point(172, 167)
        Me.txDebe.MaxLength = 250
        Me.txDebe.Name = "txDebe"
        Me.txDebe.Size = New System.Drawing.Size(118, 21)
        Me.txDebe.TabIndex = 21
        Me.txDebe.Tag = "Debe"
        Me.txDebe.Text = "$ 0.00"
        Me.txDebe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbDebe
        '
        Me.lbDebe.AutoSize = True
        Me.lbDebe.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDebe.Location = New System.Drawing.Point(10, 169)
        Me.lbDebe.Name = "lbDebe"
        Me.lbDebe.Size = New System.Drawing.Size(42, 15)
        Me.lbDebe.TabIndex = 20
        Me.lbDebe.Text = "Debe :"
        '
        'txHaber
        '
        Me.txHaber.BackColor = System.Drawing.Color.White
        Me.txHaber.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txHaber.ForeColor = System.Drawing.Color.Navy
        Me.txHaber.Location = New System.Drawing.Point(172, 194)
        Me.txHaber.MaxLength = 250
        Me.txHaber.Name = "txHaber"
        Me.txHaber.Size = New System.Drawing.Size(118, 21)
        Me.txHaber.TabIndex = 23
        Me.txHaber.Tag = "Haber"
        Me.txHaber.Text = "$ 0.00"
        Me.txHaber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbHaber
        '
        Me.lbHaber.AutoSize = True
        Me.lbHaber.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbHaber.Location = New System.Drawing.Point(10, 196)
        Me.lbHaber.Name = "lbHaber"
        Me.lbHaber.Size = New System.Drawing.Size(47, 15)
        Me.lbHaber.TabIndex = 22
        Me.lbHaber.Text = "Haber :"
        '
        'lbCC_TipoCta
        '
        Me.lbCC_TipoCta.AutoSize = True
        Me.lbCC_TipoCta.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_TipoCta.Location = New System.Drawing.Point(12, 88)
        Me.lbCC_TipoCta.Name = "lbCC_TipoCta"
        Me.lbCC_TipoCta.Size = New System.Drawing.Size(96, 15)
        Me.lbCC_TipoCta.TabIndex = 6
        Me.lbCC_TipoCta.Text = "Tipo de cuenta :"
        '
        'txCC_Nom
        '
        Me.txCC_Nom.BackColor = System.Drawing.Color.White
        Me.txCC_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Nom.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Nom.Location = New System.Drawing.Point(172, 59)
        Me.txCC_Nom.MaxLength = 250
        Me.txCC_Nom.Name = "txCC_Nom"
        Me.txCC_Nom.Size = New System.Drawing.Size(596, 21)
        Me.txCC_Nom.TabIndex = 12
        Me.txCC_Nom.Tag = "NomCta"
        '
        'lbCC_Nom
        '
        Me.lbCC_Nom.AutoSize = True
        Me.lbCC_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Nom.Location = New System.Drawing.Point(10, 61)
        Me.lbCC_Nom.Name = "lbCC_Nom"
        Me.lbCC_Nom.Size = New System.Drawing.Size(130, 15)
        Me.lbCC_Nom.TabIndex = 10
        Me.lbCC_Nom.Text = "Nombre de la cuenta :"
        '
        'txBal_ID
        '
        Me.txBal_ID.BackColor = System.Drawing.Color.White
        Me.txBal_ID.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txBal_ID.ForeColor = System.Drawing.Color.Navy
        Me.txBal_ID.Location = New System.Drawing.Point(447, 5)
        Me.txBal_ID.MaxLength = 15
        Me.txBal_ID.Name = "txBal_ID"
        Me.txBal_ID.Size = New System.Drawing.Size(162, 21)
        Me.txBal_ID.TabIndex = 5
        Me.txBal_ID.Tag = "IdMovBalanza"
        '
        'lbBal_ID
        '
        Me.lbBal_ID.AutoSize = True
        Me.lbBal_ID.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBal_ID.Location = New System.Drawing.Point(387, 7)
        Me.lbBal_ID.Name = "lbBal_ID"
        Me.lbBal_ID.Size = New System.Drawing.Size(21, 15)
        Me.lbBal_ID.TabIndex = 4
        Me.lbBal_ID.Text = "ID:"
        '
        'txCC_Num
        '
        Me.txCC_Num.BackColor = System.Drawing.Color.White
        Me.txCC_Num.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Num.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Num.Location = New System.Drawing.Point(172, 32)
        Me.txCC_Num.MaxLength = 250
        Me.txCC_Num.Name = "txCC_Num"
        Me.txCC_Num.Size = New System.Drawing.Size(236, 21)
        Me.txCC_Num.TabIndex = 9
        Me.txCC_Num.Tag = "NumCta"
        '
        'lbCC_Num
        '
        Me.lbCC_Num.AutoSize = True
        Me.lbCC_Num.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Num.Location = New System.Drawing.Point(10, 34)
        Me.lbCC_Num.Name = "lbCC_Num"
        Me.lbCC_Num.Size = New System.Drawing.Size(117, 15)
        Me.lbCC_Num.TabIndex = 7
        Me.lbCC_Num.Text = "Número de cuenta :"
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.cmdDeshacer, Me.cmdModificar, Me.tsss1, Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.cmdEliminar, Me.cmdNuevo, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(784, 46)
        Me.ts1.TabIndex = 3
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
        'frmBal_Cons
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(784, 311)
        Me.Controls.Add(Me.panel1)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 350)
        Me.Name = "frmBal_Cons"
        Me.Text = "Balanza de comprobación por cuenta"
        Me.panel1.ResumeLayout(False)
        Me.panel1.PerformLayout()
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents panel1 As System.Windows.Forms.Panel
    Friend WithEvents txSdoFinal As System.Windows.Forms.TextBox
    Friend WithEvents lbSdoFinal As System.Windows.Forms.Label
    Friend WithEvents cbCC_Nom As System.Windows.Forms.ComboBox
    Friend WithEvents cbCC_Num As System.Windows.Forms.ComboBox
    Friend WithEvents txPeriodo As System.Windows.Forms.TextBox
    Friend WithEvents lbNuevo As System.Windows.Forms.Label
    Friend WithEvents dtPeriodo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbPeriodo As System.Windows.Forms.Label
    Friend WithEvents txCC_CASAT1 As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CASAT As System.Windows.Forms.Label
    Friend WithEvents txSdoIni As System.Windows.Forms.TextBox
    Friend WithEvents lbSdoIni As System.Windows.Forms.Label
    Friend WithEvents txCC_CASAT2 As System.Windows.Forms.TextBox
    Friend WithEvents txDebe As System.Windows.Forms.TextBox
    Friend WithEvents lbDebe As System.Windows.Forms.Label
    Friend WithEvents txHaber As System.Windows.Forms.TextBox
    Friend WithEvents lbHaber As System.Windows.Forms.Label
    Friend WithEvents lbCC_TipoCta As System.Windows.Forms.Label
    Friend WithEvents txCC_Nom As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_Nom As System.Windows.Forms.Label
    Friend WithEvents txBal_ID As System.Windows.Forms.TextBox
    Friend WithEvents lbBal_ID As System.Windows.Forms.Label
    Friend WithEvents txCC_Num As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_Num As System.Windows.Forms.Label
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
    Friend WithEvents cbPeriodo As System.Windows.Forms.ComboBox
    Friend WithEvents txAcredora As TextBox
    Friend WithEvents lbAcredora As Label
End Class

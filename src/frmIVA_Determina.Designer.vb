<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIVA_Determina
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
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIVA_Determina))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.cmdDeshacer = New System.Windows.Forms.ToolStripButton()
        Me.cmdModificar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdExpExcel = New System.Windows.Forms.ToolStripButton()
        Me.cmdPDF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txPeridoDeterminacion = New System.Windows.Forms.TextBox()
        Me.txRFC = New System.Windows.Forms.TextBox()
        Me.lbRFC = New System.Windows.Forms.Label()
        Me.cmdConfig = New System.Windows.Forms.Button()
        Me.txRegimen = New System.Windows.Forms.TextBox()
        Me.cbRegimen = New System.Windows.Forms.ComboBox()
        Me.lbRegimen = New System.Windows.Forms.Label()
        Me.cbPeriodo = New System.Windows.Forms.ComboBox()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.tabIVA = New System.Windows.Forms.TabControl()
        Me.tabDetermina = New System.Windows.Forms.TabPage()
        Me.grdDetermina = New System.Windows.Forms.DataGridView()
        Me.tabTrasladado = New System.Windows.Forms.TabPage()
        Me.chkTras_Desg = New System.Windows.Forms.CheckBox()
        Me.grdTrasladado = New System.Windows.Forms.DataGridView()
        Me.colTras_Concepto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTras_Acumulado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTras_Act = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTras_Total = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabAcreditado = New System.Windows.Forms.TabPage()
        Me.chkAcred_Desg = New System.Windows.Forms.CheckBox()
        Me.grdAcreditado = New System.Windows.Forms.DataGridView()
        Me.colAcred_Concepto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAcred_Acumulado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAcred_Actual = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAcred_Total = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDet_Concepto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDet_Signo1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDet_Parcial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDet_Signo2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDet_Importe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ts1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tabIVA.SuspendLayout()
        Me.tabDetermina.SuspendLayout()
        CType(Me.grdDetermina, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTrasladado.SuspendLayout()
        CType(Me.grdTrasladado, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAcreditado.SuspendLayout()
        CType(Me.grdAcreditado, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.cmdDeshacer, Me.cmdModificar, Me.ToolStripSeparator1, Me.cmdExpExcel, Me.cmdPDF, Me.ToolStripSeparator3, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(1042, 46)
        Me.ts1.TabIndex = 7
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 46)
        '
        'cmdExpExcel
        '
        Me.cmdExpExcel.Image = My.Resources.Resources.excel_16
        Me.cmdExpExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdExpExcel.Name = "cmdExpExcel"
        Me.cmdExpExcel.Size = New System.Drawing.Size(94, 43)
        Me.cmdExpExcel.Text = "Exportar a Excel"
        Me.cmdExpExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdPDF
        '
        Me.cmdPDF.Image = My.Resources.Resources.pdf_24
        Me.cmdPDF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPDF.Name = "cmdPDF"
        Me.cmdPDF.Size = New System.Drawing.Size(70, 43)
        Me.cmdPDF.Text = "Gnerar PDF"
        Me.cmdPDF.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdPDF.Visible = False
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
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txPeridoDeterminacion)
        Me.Panel1.Controls.Add(Me.txRFC)
        Me.Panel1.Controls.Add(Me.lbRFC)
        Me.Panel1.Controls.Add(Me.cmdConfig)
        Me.Panel1.Controls.Add(Me.txRegimen)
        Me.Panel1.Controls.Add(Me.cbRegimen)
        Me.Panel1.Controls.Add(Me.lbRegimen)
        Me.Panel1.Controls.Add(Me.cbPeriodo)
        Me.Panel1.Controls.Add(Me.lbPeriodo)
        Me.Panel1.Controls.Add(Me.tabIVA)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1042, 615)
        Me.Panel1.TabIndex = 8
        '
        'txPeridoDeterminacion
        '
        Me.txPeridoDeterminacion.Location = New System.Drawing.Point(940, 12)
        Me.txPeridoDeterminacion.Name = "txPeridoDeterminacion"
        Me.txPeridoDeterminacion.ReadOnly = True
        Me.txPeridoDeterminacion.Size = New System.Drawing.Size(66, 20)
        Me.txPeridoDeterminacion.TabIndex = 30
        Me.txPeridoDeterminacion.Text = "Trimestral"
        '
        'txRFC
        '
        Me.txRFC.Location = New System.Drawing.Point(338, 12)
        Me.txRFC.Name = "txRFC"
        Me.txRFC.Size = New System.Drawing.Size(128, 20)
        Me.txRFC.TabIndex = 29
        Me.txRFC.Text = "-"
        '
        'lbRFC
        '
        Me.lbRFC.AutoSize = True
        Me.lbRFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRFC.Location = New System.Drawing.Point(300, 14)
        Me.lbRFC.Name = "lbRFC"
        Me.lbRFC.Size = New System.Drawing.Size(32, 15)
        Me.lbRFC.TabIndex = 28
        Me.lbRFC.Text = "RFC:"
        '
        'cmdConfig
        '
        Me.cmdConfig.BackColor = System.Drawing.Color.LightCyan
        Me.cmdConfig.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfig.Image = My.Resources.Resources.Configurar
        Me.cmdConfig.Location = New System.Drawing.Point(1012, 10)
        Me.cmdConfig.Name = "cmdConfig"
        Me.cmdConfig.Size = New System.Drawing.Size(24, 24)
        Me.cmdConfig.TabIndex = 25
        Me.cmdConfig.UseVisualStyleBackColor = False
        '
        'txRegimen
        '
        Me.txRegimen.Location = New System.Drawing.Point(571, 12)
        Me.txRegimen.Name = "txRegimen"
        Me.txRegimen.ReadOnly = True
        Me.txRegimen.Size = New System.Drawing.Size(363, 20)
        Me.txRegimen.TabIndex = 23
        Me.txRegimen.Text = "Personas Físicas con Actividades Empresariales y Profesionales"
        '
        'cbRegimen
        '
        Me.cbRegimen.FormattingEnabled = True
        Me.cbRegimen.Location = New System.Drawing.Point(571, 12)
        Me.cbRegimen.Name = "cbRegimen"
        Me.cbRegimen.Size = New System.Drawing.Size(363, 21)
        Me.cbRegimen.TabIndex = 22
        '
        'lbRegimen
        '
        Me.lbRegimen.AutoSize = True
        Me.lbRegimen.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRegimen.Location = New System.Drawing.Point(472, 14)
        Me.lbRegimen.Name = "lbRegimen"
        Me.lbRegimen.Size = New System.Drawing.Size(96, 15)
        Me.lbRegimen.TabIndex = 21
        Me.lbRegimen.Text = "Régimen Fiscal:"
        '
        'cbPeriodo
        '
        Me.cbPeriodo.FormattingEnabled = True
        Me.cbPeriodo.Location = New System.Drawing.Point(78, 12)
        Me.cbPeriodo.Name = "cbPeriodo"
        Me.cbPeriodo.Size = New System.Drawing.Size(208, 21)
        Me.cbPeriodo.TabIndex = 20
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(15, 14)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(57, 15)
        Me.lbPeriodo.TabIndex = 19
        Me.lbPeriodo.Text = "Período :"
        '
        'tabIVA
        '
        Me.tabIVA.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabIVA.Controls.Add(Me.tabDetermina)
        Me.tabIVA.Controls.Add(Me.tabTrasladado)
        Me.tabIVA.Controls.Add(Me.tabAcreditado)
        Me.tabIVA.Location = New System.Drawing.Point(12, 39)
        Me.tabIVA.Name = "tabIVA"
        Me.tabIVA.SelectedIndex = 0
        Me.tabIVA.Size = New System.Drawing.Size(1018, 564)
        Me.tabIVA.TabIndex = 0
        '
        'tabDetermina
        '
        Me.tabDetermina.Controls.Add(Me.grdDetermina)
        Me.tabDetermina.Location = New System.Drawing.Point(4, 22)
        Me.tabDetermina.Name = "tabDetermina"
        Me.tabDetermina.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDetermina.Size = New System.Drawing.Size(1010, 538)
        Me.tabDetermina.TabIndex = 0
        Me.tabDetermina.Text = "                 Determinación del IVA                 "
        Me.tabDetermina.UseVisualStyleBackColor = True
        '
        'grdDetermina
        '
        Me.grdDetermina.AllowUserToAddRows = False
        Me.grdDetermina.AllowUserToDeleteRows = False
        Me.grdDetermina.AllowUserToOrderColumns = True
        Me.grdDetermina.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdDetermina.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.grdDetermina.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdDetermina.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDet_Concepto, Me.colDet_Signo1, Me.colDet_Parcial, Me.colDet_Signo2, Me.colDet_Importe})
        Me.grdDetermina.Location = New System.Drawing.Point(8, 8)
        Me.grdDetermina.MultiSelect = False
        Me.grdDetermina.Name = "grdDetermina"
        Me.grdDetermina.RowHeadersWidth = 30
        Me.grdDetermina.Size = New System.Drawing.Size(992, 524)
        Me.grdDetermina.TabIndex = 0
        '
        'tabTrasladado
        '
        Me.tabTrasladado.Controls.Add(Me.chkTras_Desg)
        Me.tabTrasladado.Controls.Add(Me.grdTrasladado)
        Me.tabTrasladado.Location = New System.Drawing.Point(4, 22)
        Me.tabTrasladado.Name = "tabTrasladado"
        Me.tabTrasladado.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTrasladado.Size = New System.Drawing.Size(1010, 538)
        Me.tabTrasladado.TabIndex = 1
        Me.tabTrasladado.Text = "     Determinación de IVA Trasladado     "
        Me.tabTrasladado.UseVisualStyleBackColor = True
        '
        'chkTras_Desg
        '
        Me.chkTras_Desg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkTras_Desg.AutoSize = True
        Me.chkTras_Desg.Location = New System.Drawing.Point(760, 518)
        Me.chkTras_Desg.Name = "chkTras_Desg"
        Me.chkTras_Desg.Size = New System.Drawing.Size(182, 17)
        Me.chkTras_Desg.TabIndex = 2
        Me.chkTras_Desg.Text = "Mostrar desglose de movimientos"
        Me.chkTras_Desg.UseVisualStyleBackColor = True
        '
        'grdTrasladado
        '
        Me.grdTrasladado.AllowUserToAddRows = False
        Me.grdTrasladado.AllowUserToDeleteRows = False
        Me.grdTrasladado.AllowUserToOrderColumns = True
        Me.grdTrasladado.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdTrasladado.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdTrasladado.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdTrasladado.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTras_Concepto, Me.colTras_Acumulado, Me.colTras_Act, Me.colTras_Total})
        Me.grdTrasladado.Location = New System.Drawing.Point(8, 8)
        Me.grdTrasladado.MultiSelect = False
        Me.grdTrasladado.Name = "grdTrasladado"
        Me.grdTrasladado.RowHeadersWidth = 30
        Me.grdTrasladado.Size = New System.Drawing.Size(934, 506)
        Me.grdTrasladado.TabIndex = 1
        '
        'colTras_Concepto
        '
        Me.colTras_Concepto.HeaderText = "Concepto"
        Me.colTras_Concepto.Name = "colTras_Concepto"
        Me.colTras_Concepto.ReadOnly = True
        Me.colTras_Concepto.Width = 400
        '
        'colTras_Acumulado
        '
        Me.colTras_Acumulado.HeaderText = "Acumulado"
        Me.colTras_Acumulado.Name = "colTras_Acumulado"
        Me.colTras_Acumulado.ReadOnly = True
        Me.colTras_Acumulado.Width = 90
        '
        'colTras_Act
        '
        Me.colTras_Act.HeaderText = "Actual"
        Me.colTras_Act.Name = "colTras_Act"
        Me.colTras_Act.ReadOnly = True
        Me.colTras_Act.Width = 90
        '
        'colTras_Total
        '
        Me.colTras_Total.HeaderText = "Total"
        Me.colTras_Total.Name = "colTras_Total"
        Me.colTras_Total.ReadOnly = True
        '
        'tabAcreditado
        '
        Me.tabAcreditado.Controls.Add(Me.chkAcred_Desg)
        Me.tabAcreditado.Controls.Add(Me.grdAcreditado)
        Me.tabAcreditado.Location = New System.Drawing.Point(4, 22)
        Me.tabAcreditado.Name = "tabAcreditado"
        Me.tabAcreditado.Size = New System.Drawing.Size(1010, 538)
        Me.tabAcreditado.TabIndex = 2
        Me.tabAcreditado.Text = "     Determinación de IVA Acreditado     "
        Me.tabAcreditado.UseVisualStyleBackColor = True
        '
        'chkAcred_Desg
        '
        Me.chkAcred_Desg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAcred_Desg.AutoSize = True
        Me.chkAcred_Desg.Location = New System.Drawing.Point(760, 519)
        Me.chkAcred_Desg.Name = "chkAcred_Desg"
        Me.chkAcred_Desg.Size = New System.Drawing.Size(182, 17)
        Me.chkAcred_Desg.TabIndex = 3
        Me.chkAcred_Desg.Text = "Mostrar desglose de movimientos"
        Me.chkAcred_Desg.UseVisualStyleBackColor = True
        '
        'grdAcreditado
        '
        Me.grdAcreditado.AllowUserToAddRows = False
        Me.grdAcreditado.AllowUserToDeleteRows = False
        Me.grdAcreditado.AllowUserToOrderColumns = True
        Me.grdAcreditado.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdAcreditado.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.grdAcreditado.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdAcreditado.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colAcred_Concepto, Me.colAcred_Acumulado, Me.colAcred_Actual, Me.colAcred_Total})
        Me.grdAcreditado.Location = New System.Drawing.Point(8, 8)
        Me.grdAcreditado.MultiSelect = False
        Me.grdAcreditado.Name = "grdAcreditado"
        Me.grdAcreditado.RowHeadersWidth = 30
        Me.grdAcreditado.Size = New System.Drawing.Size(934, 507)
        Me.grdAcreditado.TabIndex = 2
        '
        'colAcred_Concepto
        '
        Me.colAcred_Concepto.HeaderText = "Concepto"
        Me.colAcred_Concepto.Name = "colAcred_Concepto"
        Me.colAcred_Concepto.ReadOnly = True
        Me.colAcred_Concepto.Width = 400
        '
        'colAcred_Acumulado
        '
        Me.colAcred_Acumulado.HeaderText = "Acumulado"
        Me.colAcred_Acumulado.Name = "colAcred_Acumulado"
        Me.colAcred_Acumulado.ReadOnly = True
        Me.colAcred_Acumulado.Width = 90
        '
        'colAcred_Actual
        '
        Me.colAcred_Actual.HeaderText = "Actual"
        Me.colAcred_Actual.Name = "colAcred_Actual"
        Me.colAcred_Actual.ReadOnly = True
        Me.colAcred_Actual.Width = 90
        '
        'colAcred_Total
        '
        Me.colAcred_Total.HeaderText = "Total"
        Me.colAcred_Total.Name = "colAcred_Total"
        Me.colAcred_Total.ReadOnly = True
        '
        'colDet_Concepto
        '
        Me.colDet_Concepto.HeaderText = "Concepto"
        Me.colDet_Concepto.Name = "colDet_Concepto"
        Me.colDet_Concepto.ReadOnly = True
        Me.colDet_Concepto.Width = 400
        '
        'colDet_Signo1
        '
        Me.colDet_Signo1.HeaderText = ""
        Me.colDet_Signo1.Name = "colDet_Signo1"
        Me.colDet_Signo1.ReadOnly = True
        Me.colDet_Signo1.Width = 15
        '
        'colDet_Parcial
        '
        Me.colDet_Parcial.HeaderText = "Parcial"
        Me.colDet_Parcial.Name = "colDet_Parcial"
        Me.colDet_Parcial.ReadOnly = True
        Me.colDet_Parcial.Visible = False
        Me.colDet_Parcial.Width = 90
        '
        'colDet_Signo2
        '
        Me.colDet_Signo2.HeaderText = ""
        Me.colDet_Signo2.Name = "colDet_Signo2"
        Me.colDet_Signo2.ReadOnly = True
        Me.colDet_Signo2.Visible = False
        Me.colDet_Signo2.Width = 20
        '
        'colDet_Importe
        '
        Me.colDet_Importe.HeaderText = "Importe"
        Me.colDet_Importe.Name = "colDet_Importe"
        Me.colDet_Importe.ReadOnly = True
        Me.colDet_Importe.Width = 90
        '
        'frmIVA_Determina
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1042, 661)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ts1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "frmIVA_Determina"
        Me.Text = "Determinación del IVA"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tabIVA.ResumeLayout(False)
        Me.tabDetermina.ResumeLayout(False)
        CType(Me.grdDetermina, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTrasladado.ResumeLayout(False)
        Me.tabTrasladado.PerformLayout()
        CType(Me.grdTrasladado, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAcreditado.ResumeLayout(False)
        Me.tabAcreditado.PerformLayout()
        CType(Me.grdAcreditado, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As ToolStrip
    Friend WithEvents cmdGuardar As ToolStripButton
    Friend WithEvents cmdDeshacer As ToolStripButton
    Friend WithEvents cmdModificar As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents cmdExpExcel As ToolStripButton
    Friend WithEvents cmdPDF As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents cmdSalir As ToolStripButton
    Friend WithEvents Panel1 As Panel
    Friend WithEvents tabIVA As TabControl
    Friend WithEvents tabDetermina As TabPage
    Friend WithEvents tabTrasladado As TabPage
    Friend WithEvents tabAcreditado As TabPage
    Friend WithEvents cbPeriodo As ComboBox
    Friend WithEvents lbPeriodo As Label
    Friend WithEvents grdDetermina As DataGridView
    Friend WithEvents grdTrasladado As DataGridView
    Friend WithEvents grdAcreditado As DataGridView
    Friend WithEvents chkTras_Desg As CheckBox
    Friend WithEvents txRegimen As TextBox
    Friend WithEvents cbRegimen As ComboBox
    Friend WithEvents lbRegimen As Label
    Friend WithEvents cmdConfig As Button
    Friend WithEvents txRFC As TextBox
    Friend WithEvents lbRFC As Label
    Friend WithEvents txPeridoDeterminacion As TextBox
    Friend WithEvents colTras_Concepto As DataGridViewTextBoxColumn
    Friend WithEvents colTras_Acumulado As DataGridViewTextBoxColumn
    Friend WithEvents colTras_Act As DataGridViewTextBoxColumn
    Friend WithEvents colTras_Total As DataGridViewTextBoxColumn
    Friend WithEvents chkAcred_Desg As CheckBox
    Friend WithEvents colAcred_Concepto As DataGridViewTextBoxColumn
    Friend WithEvents colAcred_Acumulado As DataGridViewTextBoxColumn
    Friend WithEvents colAcred_Actual As DataGridViewTextBoxColumn
    Friend WithEvents colAcred_Total As DataGridViewTextBoxColumn
    Friend WithEvents colDet_Concepto As DataGridViewTextBoxColumn
    Friend WithEvents colDet_Signo1 As DataGridViewTextBoxColumn
    Friend WithEvents colDet_Parcial As DataGridViewTextBoxColumn
    Friend WithEvents colDet_Signo2 As DataGridViewTextBoxColumn
    Friend WithEvents colDet_Importe As DataGridViewTextBoxColumn
End Class

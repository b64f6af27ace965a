<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPol_Cierre_Ini
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPol_Cierre_Ini))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.tsss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panCC = New System.Windows.Forms.Panel()
        Me.gb3 = New System.Windows.Forms.GroupBox()
        Me.txMensje = New System.Windows.Forms.TextBox()
        Me.gb2 = New System.Windows.Forms.GroupBox()
        Me.chkRecalcularSaldos = New System.Windows.Forms.CheckBox()
        Me.chkPasarSaldos = New System.Windows.Forms.CheckBox()
        Me.chkMostarTodasCtas = New System.Windows.Forms.CheckBox()
        Me.gb1 = New System.Windows.Forms.GroupBox()
        Me.chkCostos = New System.Windows.Forms.CheckBox()
        Me.chkGastos = New System.Windows.Forms.CheckBox()
        Me.chkIngresos = New System.Windows.Forms.CheckBox()
        Me.cbCC_Nom_Perd = New System.Windows.Forms.ComboBox()
        Me.cbCC_Nom_Util = New System.Windows.Forms.ComboBox()
        Me.txCC_Nom_Perd = New System.Windows.Forms.TextBox()
        Me.txCC_Nom_Util = New System.Windows.Forms.TextBox()
        Me.cbCC_Num_Perd = New System.Windows.Forms.ComboBox()
        Me.cbCC_Num_Util = New System.Windows.Forms.ComboBox()
        Me.txCC_Num_Perd = New System.Windows.Forms.TextBox()
        Me.lbCC_Num_Perd = New System.Windows.Forms.Label()
        Me.txCC_Num_Util = New System.Windows.Forms.TextBox()
        Me.lbCC_Num_Util = New System.Windows.Forms.Label()
        Me.ts1.SuspendLayout()
        Me.panCC.SuspendLayout()
        Me.gb3.SuspendLayout()
        Me.gb2.SuspendLayout()
        Me.gb1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.tsss1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(787, 46)
        Me.ts1.TabIndex = 2
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdGuardar
        '
        Me.cmdGuardar.Image = My.Resources.Resources.Guardar
        Me.cmdGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGuardar.Name = "cmdGuardar"
        Me.cmdGuardar.Size = New System.Drawing.Size(123, 43)
        Me.cmdGuardar.Text = "Crear Póliza de Cierre"
        Me.cmdGuardar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
        'panCC
        '
        Me.panCC.BackColor = System.Drawing.Color.Transparent
        Me.panCC.Controls.Add(Me.gb3)
        Me.panCC.Controls.Add(Me.gb2)
        Me.panCC.Controls.Add(Me.gb1)
        Me.panCC.Controls.Add(Me.cbCC_Nom_Perd)
        Me.panCC.Controls.Add(Me.cbCC_Nom_Util)
        Me.panCC.Controls.Add(Me.txCC_Nom_Perd)
        Me.panCC.Controls.Add(Me.txCC_Nom_Util)
        Me.panCC.Controls.Add(Me.cbCC_Num_Perd)
        Me.panCC.Controls.Add(Me.cbCC_Num_Util)
        Me.panCC.Controls.Add(Me.txCC_Num_Perd)
        Me.panCC.Controls.Add(Me.lbCC_Num_Perd)
        Me.panCC.Controls.Add(Me.txCC_Num_Util)
        Me.panCC.Controls.Add(Me.lbCC_Num_Util)
        Me.panCC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panCC.Location = New System.Drawing.Point(0, 46)
        Me.panCC.MinimumSize = New System.Drawing.Size(740, 225)
        Me.panCC.Name = "panCC"
        Me.panCC.Size = New System.Drawing.Size(787, 225)
        Me.panCC.TabIndex = 3
        '
        'gb3
        '
        Me.gb3.Controls.Add(Me.txMensje)
        Me.gb3.Location = New System.Drawing.Point(495, 81)
        Me.gb3.Name = "gb3"
        Me.gb3.Size = New System.Drawing.Size(280, 90)
        Me.gb3.TabIndex = 15
        Me.gb3.TabStop = False
        Me.gb3.Text = " Mensajes "
        '
        'txMensje
        '
        Me.txMensje.BackColor = System.Drawing.Color.White
        Me.txMensje.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txMensje.ForeColor = System.Drawing.Color.Navy
        Me.txMensje.Location = New System.Drawing.Point(6, 16)
        Me.txMensje.Multiline = True
        Me.txMensje.Name = "txMensje"
        Me.txMensje.ReadOnly = True
        Me.txMensje.Size = New System.Drawing.Size(268, 63)
        Me.txMensje.TabIndex = 0
        '
        'gb2
        '
        Me.gb2.Controls.Add(Me.chkRecalcularSaldos)
        Me.gb2.Controls.Add(Me.chkPasarSaldos)
        Me.gb2.Controls.Add(Me.chkMostarTodasCtas)
        Me.gb2.Location = New System.Drawing.Point(249, 81)
        Me.gb2.Name = "gb2"
        Me.gb2.Size = New System.Drawing.Size(240, 90)
        Me.gb2.TabIndex = 14
        Me.gb2.TabStop = False
        Me.gb2.Text = " Datos adicionales "
        '
        'chkRecalcularSaldos
        '
        Me.chkRecalcularSaldos.AutoSize = True
        Me.chkRecalcularSaldos.Checked = True
        Me.chkRecalcularSaldos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRecalcularSaldos.Location = New System.Drawing.Point(21, 61)
        Me.chkRecalcularSaldos.Name = "chkRecalcularSaldos"
        Me.chkRecalcularSaldos.Size = New System.Drawing.Size(169, 17)
        Me.chkRecalcularSaldos.TabIndex = 18
        Me.chkRecalcularSaldos.Text = "Recalcular Saldos de Cuentas"
        Me.chkRecalcularSaldos.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRecalcularSaldos.UseVisualStyleBackColor = True
        '
        'chkPasarSaldos
        '
        Me.chkPasarSaldos.AutoSize = True
        Me.chkPasarSaldos.Checked = True
        Me.chkPasarSaldos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPasarSaldos.Location = New System.Drawing.Point(21, 40)
        Me.chkPasarSaldos.Name = "chkPasarSaldos"
        Me.chkPasarSaldos.Size = New System.Drawing.Size(187, 17)
        Me.chkPasarSaldos.TabIndex = 17
        Me.chkPasarSaldos.Text = "Pasar Saldos al Ejercicio siguiente"
        Me.chkPasarSaldos.UseVisualStyleBackColor = True
        '
        'chkMostarTodasCtas
        '
        Me.chkMostarTodasCtas.AutoSize = True
        Me.chkMostarTodasCtas.Location = New System.Drawing.Point(21, 19)
        Me.chkMostarTodasCtas.Name = "chkMostarTodasCtas"
        Me.chkMostarTodasCtas.Size = New System.Drawing.Size(208, 17)
        Me.chkMostarTodasCtas.TabIndex = 16
        Me.chkMostarTodasCtas.Text = "Mostrar todas las cuentas del catálogo"
        Me.chkMostarTodasCtas.UseVisualStyleBackColor = True
        '
        'gb1
        '
        Me.gb1.Controls.Add(Me.chkCostos)
        Me.gb1.Controls.Add(Me.chkGastos)
        Me.gb1.Controls.Add(Me.chkIngresos)
        Me.gb1.Location = New System.Drawing.Point(13, 81)
        Me.gb1.Name = "gb1"
        Me.gb1.Size = New System.Drawing.Size(230, 90)
        Me.gb1.TabIndex = 13
        Me.gb1.TabStop = False
        Me.gb1.Text = " Datos a Incluir "
        '
        'chkCostos
        '
        Me.chkCostos.AutoSize = True
        Me.chkCostos.Checked = True
        Me.chkCostos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCostos.Location = New System.Drawing.Point(112, 53)
        Me.chkCostos.Name = "chkCostos"
        Me.chkCostos.Size = New System.Drawing.Size(58, 17)
        Me.chkCostos.TabIndex = 17
        Me.chkCostos.Text = "Costos"
        Me.chkCostos.UseVisualStyleBackColor = True
        '
        'chkGastos
        '
        Me.chkGastos.AutoSize = True
        Me.chkGastos.Checked = True
        Me.chkGastos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGastos.Location = New System.Drawing.Point(112, 30)
        Me.chkGastos.Name = "chkGastos"
        Me.chkGastos.Size = New System.Drawing.Size(59, 17)
        Me.chkGastos.TabIndex = 16
        Me.chkGastos.Text = "Gastos"
        Me.chkGastos.UseVisualStyleBackColor = True
        '
        'chkIngresos
        '
        Me.chkIngresos.AutoSize = True
        Me.chkIngresos.Checked = True
        Me.chkIngresos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIngresos.Location = New System.Drawing.Point(21, 30)
        Me.chkIngresos.Name = "chkIngresos"
        Me.chkIngresos.Size = New System.Drawing.Size(66, 17)
        Me.chkIngresos.TabIndex = 15
        Me.chkIngresos.Text = "Ingresos"
        Me.chkIngresos.UseVisualStyleBackColor = True
        '
        'cbCC_Nom_Perd
        '
        Me.cbCC_Nom_Perd.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_Nom_Perd.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_Nom_Perd.FormattingEnabled = True
        Me.cbCC_Nom_Perd.Location = New System.Drawing.Point(396, 39)
        Me.cbCC_Nom_Perd.Name = "cbCC_Nom_Perd"
        Me.cbCC_Nom_Perd.Size = New System.Drawing.Size(312, 21)
        Me.cbCC_Nom_Perd.TabIndex = 12
        Me.cbCC_Nom_Perd.Tag = "NumCta"
        '
        'cbCC_Nom_Util
        '
        Me.cbCC_Nom_Util.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_Nom_Util.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_Nom_Util.FormattingEnabled = True
        Me.cbCC_Nom_Util.Location = New System.Drawing.Point(396, 12)
        Me.cbCC_Nom_Util.Name = "cbCC_Nom_Util"
        Me.cbCC_Nom_Util.Size = New System.Drawing.Size(312, 21)
        Me.cbCC_Nom_Util.TabIndex = 9
        Me.cbCC_Nom_Util.Tag = "NumCta"
        '
        'txCC_Nom_Perd
        '
        Me.txCC_Nom_Perd.BackColor = System.Drawing.Color.White
        Me.txCC_Nom_Perd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Nom_Perd.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Nom_Perd.Location = New System.Drawing.Point(396, 40)
        Me.txCC_Nom_Perd.MaxLength = 250
        Me.txCC_Nom_Perd.Name = "txCC_Nom_Perd"
        Me.txCC_Nom_Perd.Size = New System.Drawing.Size(379, 21)
        Me.txCC_Nom_Perd.TabIndex = 11
        Me.txCC_Nom_Perd.Tag = "NomCta"
        '
        'txCC_Nom_Util
        '
        Me.txCC_Nom_Util.BackColor = System.Drawing.Color.White
        Me.txCC_Nom_Util.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Nom_Util.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Nom_Util.Location = New System.Drawing.Point(396, 13)
        Me.txCC_Nom_Util.MaxLength = 250
        Me.txCC_Nom_Util.Name = "txCC_Nom_Util"
        Me.txCC_Nom_Util.Size = New System.Drawing.Size(379, 21)
        Me.txCC_Nom_Util.TabIndex = 10
        Me.txCC_Nom_Util.Tag = "NumCta"
        '
        'cbCC_Num_Perd
        '
        Me.cbCC_Num_Perd.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_Num_Perd.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_Num_Perd.FormattingEnabled = True
        Me.cbCC_Num_Perd.Location = New System.Drawing.Point(230, 38)
        Me.cbCC_Num_Perd.Name = "cbCC_Num_Perd"
        Me.cbCC_Num_Perd.Size = New System.Drawing.Size(117, 21)
        Me.cbCC_Num_Perd.TabIndex = 8
        Me.cbCC_Num_Perd.Tag = "NumCta"
        '
        'cbCC_Num_Util
        '
        Me.cbCC_Num_Util.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbCC_Num_Util.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbCC_Num_Util.FormattingEnabled = True
        Me.cbCC_Num_Util.Location = New System.Drawing.Point(230, 11)
        Me.cbCC_Num_Util.Name = "cbCC_Num_Util"
        Me.cbCC_Num_Util.Size = New System.Drawing.Size(117, 21)
        Me.cbCC_Num_Util.TabIndex = 1
        Me.cbCC_Num_Util.Tag = "NumCta"
        '
        'txCC_Num_Perd
        '
        Me.txCC_Num_Perd.BackColor = System.Drawing.Color.White
        Me.txCC_Num_Perd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Num_Perd.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Num_Perd.Location = New System.Drawing.Point(230, 39)
        Me.txCC_Num_Perd.MaxLength = 250
        Me.txCC_Num_Perd.Name = "txCC_Num_Perd"
        Me.txCC_Num_Perd.Size = New System.Drawing.Size(160, 21)
        Me.txCC_Num_Perd.TabIndex = 7
        Me.txCC_Num_Perd.Tag = "NomCta"
        '
        'lbCC_Num_Perd
        '
        Me.lbCC_Num_Perd.AutoSize = True
        Me.lbCC_Num_Perd.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Num_Perd.Location = New System.Drawing.Point(13, 42)
        Me.lbCC_Num_Perd.Name = "lbCC_Num_Perd"
        Me.lbCC_Num_Perd.Size = New System.Drawing.Size(213, 15)
        Me.lbCC_Num_Perd.TabIndex = 6
        Me.lbCC_Num_Perd.Text = "Número de cuenta Perdida Ejercicio:"
        '
        'txCC_Num_Util
        '
        Me.txCC_Num_Util.BackColor = System.Drawing.Color.White
        Me.txCC_Num_Util.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCC_Num_Util.ForeColor = System.Drawing.Color.Navy
        Me.txCC_Num_Util.Location = New System.Drawing.Point(230, 12)
        Me.txCC_Num_Util.MaxLength = 250
        Me.txCC_Num_Util.Name = "txCC_Num_Util"
        Me.txCC_Num_Util.Size = New System.Drawing.Size(160, 21)
        Me.txCC_Num_Util.TabIndex = 2
        Me.txCC_Num_Util.Tag = "NumCta"
        '
        'lbCC_Num_Util
        '
        Me.lbCC_Num_Util.AutoSize = True
        Me.lbCC_Num_Util.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCC_Num_Util.Location = New System.Drawing.Point(13, 15)
        Me.lbCC_Num_Util.Name = "lbCC_Num_Util"
        Me.lbCC_Num_Util.Size = New System.Drawing.Size(211, 15)
        Me.lbCC_Num_Util.TabIndex = 0
        Me.lbCC_Num_Util.Text = "Número de cuenta Utilidad Ejercicio:"
        '
        'frmPol_Cierre_Ini
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(787, 227)
        Me.Controls.Add(Me.panCC)
        Me.Controls.Add(Me.ts1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(803, 266)
        Me.Name = "frmPol_Cierre_Ini"
        Me.Text = "Póliza de Cierre. Datos iniciales"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.panCC.ResumeLayout(False)
        Me.panCC.PerformLayout()
        Me.gb3.ResumeLayout(False)
        Me.gb3.PerformLayout()
        Me.gb2.ResumeLayout(False)
        Me.gb2.PerformLayout()
        Me.gb1.ResumeLayout(False)
        Me.gb1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As ToolStrip
    Friend WithEvents cmdGuardar As ToolStripButton
    Friend WithEvents tsss1 As ToolStripSeparator
    Friend WithEvents cmdSalir As ToolStripButton
    Friend WithEvents panCC As Panel
    Friend WithEvents cbCC_Num_Util As ComboBox
    Friend WithEvents txCC_Num_Util As TextBox
    Friend WithEvents lbCC_Num_Util As Label
    Friend WithEvents cbCC_Num_Perd As ComboBox
    Friend WithEvents txCC_Num_Perd As TextBox
    Friend WithEvents lbCC_Num_Perd As Label
    Friend WithEvents gb2 As GroupBox
    Friend WithEvents gb1 As GroupBox
    Friend WithEvents chkCostos As CheckBox
    Friend WithEvents chkGastos As CheckBox
    Friend WithEvents chkIngresos As CheckBox
    Friend WithEvents cbCC_Nom_Perd As ComboBox
    Friend WithEvents cbCC_Nom_Util As ComboBox
    Friend WithEvents txCC_Nom_Perd As TextBox
    Friend WithEvents txCC_Nom_Util As TextBox
    Friend WithEvents chkMostarTodasCtas As CheckBox
    Friend WithEvents gb3 As GroupBox
    Friend WithEvents txMensje As TextBox
    Friend WithEvents chkPasarSaldos As CheckBox
    Friend WithEvents chkRecalcularSaldos As CheckBox
End Class

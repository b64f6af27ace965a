<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEF_AnalisisIndCtas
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
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEF_AnalisisIndCtas))
      Me.ts1 = New System.Windows.Forms.ToolStrip()
      Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
      Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
      Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
      Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
      Me.cmdExcel = New System.Windows.Forms.ToolStripButton()
      Me.cmdPDF = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
      Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
      Me.Panel2 = New System.Windows.Forms.Panel()
      Me.cbPeriodo = New System.Windows.Forms.ComboBox()
      Me.cmdCambioFecha = New System.Windows.Forms.Button()
      Me.chkOrdenarFecha = New System.Windows.Forms.CheckBox()
      Me.chkSaldos = New System.Windows.Forms.CheckBox()
      Me.cbMostrar = New System.Windows.Forms.ComboBox()
      Me.lbMostrar = New System.Windows.Forms.Label()
      Me.cbCC_Nom = New System.Windows.Forms.ComboBox()
      Me.cbCC_Num = New System.Windows.Forms.ComboBox()
      Me.lbCC_Num = New System.Windows.Forms.Label()
      Me.txTotCtas = New System.Windows.Forms.TextBox()
      Me.lbTotCtas = New System.Windows.Forms.Label()
      Me.dtPeriodo = New System.Windows.Forms.DateTimePicker()
      Me.lbPeriodo = New System.Windows.Forms.Label()
      Me.grdEF = New System.Windows.Forms.DataGridView()
      Me.panPol_Totales = New System.Windows.Forms.Panel()
      Me.txTot_Poliza2 = New System.Windows.Forms.TextBox()
      Me.txTot_Poliza1 = New System.Windows.Forms.TextBox()
      Me.lbTot_Poliza = New System.Windows.Forms.Label()
      Me.chkMostarNomCtas = New System.Windows.Forms.CheckBox()
      Me.ts1.SuspendLayout()
      Me.Panel2.SuspendLayout()
      CType(Me.grdEF, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.panPol_Totales.SuspendLayout()
      Me.SuspendLayout()
      '
      'ts1
      '
      Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
      Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator2, Me.cmdExcel, Me.cmdPDF, Me.ToolStripSeparator1, Me.cmdSalir})
      Me.ts1.Location = New System.Drawing.Point(0, 0)
      Me.ts1.Name = "ts1"
      Me.ts1.Size = New System.Drawing.Size(993, 46)
      Me.ts1.TabIndex = 2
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
      'cmdExcel
      '
      Me.cmdExcel.Image = My.Resources.Resources.Excel
      Me.cmdExcel.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.cmdExcel.Name = "cmdExcel"
      Me.cmdExcel.Size = New System.Drawing.Size(92, 43)
      Me.cmdExcel.Text = "Exportar a Excel"
      Me.cmdExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
      'Panel2
      '
      Me.Panel2.AutoSize = True
      Me.Panel2.Controls.Add(Me.chkMostarNomCtas)
      Me.Panel2.Controls.Add(Me.cbPeriodo)
      Me.Panel2.Controls.Add(Me.cmdCambioFecha)
      Me.Panel2.Controls.Add(Me.chkOrdenarFecha)
      Me.Panel2.Controls.Add(Me.chkSaldos)
      Me.Panel2.Controls.Add(Me.cbMostrar)
      Me.Panel2.Controls.Add(Me.lbMostrar)
      Me.Panel2.Controls.Add(Me.cbCC_Nom)
      Me.Panel2.Controls.Add(Me.cbCC_Num)
      Me.Panel2.Controls.Add(Me.lbCC_Num)
      Me.Panel2.Controls.Add(Me.txTotCtas)
      Me.Panel2.Controls.Add(Me.lbTotCtas)
      Me.Panel2.Controls.Add(Me.dtPeriodo)
      Me.Panel2.Controls.Add(Me.lbPeriodo)
      Me.Panel2.Controls.Add(Me.grdEF)
      Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Panel2.Location = New System.Drawing.Point(0, 46)
      Me.Panel2.Name = "Panel2"
      Me.Panel2.Size = New System.Drawing.Size(993, 521)
      Me.Panel2.TabIndex = 0
      '
      'cbPeriodo
      '
      Me.cbPeriodo.FormattingEnabled = True
      Me.cbPeriodo.Location = New System.Drawing.Point(158, 36)
      Me.cbPeriodo.Name = "cbPeriodo"
      Me.cbPeriodo.Size = New System.Drawing.Size(150, 22)
      Me.cbPeriodo.TabIndex = 5
      '
      'cmdCambioFecha
      '
      Me.cmdCambioFecha.Image = My.Resources.Resources.Refresh_16
      Me.cmdCambioFecha.Location = New System.Drawing.Point(310, 36)
      Me.cmdCambioFecha.Name = "cmdCambioFecha"
      Me.cmdCambioFecha.Size = New System.Drawing.Size(21, 21)
      Me.cmdCambioFecha.TabIndex = 6
      Me.cmdCambioFecha.TabStop = False
      Me.cmdCambioFecha.UseVisualStyleBackColor = True
      '
      'chkOrdenarFecha
      '
      Me.chkOrdenarFecha.AutoSize = True
      Me.chkOrdenarFecha.Checked = True
      Me.chkOrdenarFecha.CheckState = System.Windows.Forms.CheckState.Checked
      Me.chkOrdenarFecha.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.chkOrdenarFecha.ForeColor = System.Drawing.Color.Navy
      Me.chkOrdenarFecha.Location = New System.Drawing.Point(810, 10)
      Me.chkOrdenarFecha.Name = "chkOrdenarFecha"
      Me.chkOrdenarFecha.Size = New System.Drawing.Size(208, 19)
      Me.chkOrdenarFecha.TabIndex = 11
      Me.chkOrdenarFecha.Text = "Ordenar movimientos por Fecha"
      Me.chkOrdenarFecha.UseVisualStyleBackColor = True
      '
      'chkSaldos
      '
      Me.chkSaldos.AutoSize = True
      Me.chkSaldos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.chkSaldos.ForeColor = System.Drawing.Color.Crimson
      Me.chkSaldos.Location = New System.Drawing.Point(673, 10)
      Me.chkSaldos.Name = "chkSaldos"
      Me.chkSaldos.Size = New System.Drawing.Size(113, 19)
      Me.chkSaldos.TabIndex = 10
      Me.chkSaldos.Text = "Mostrar Saldos"
      Me.chkSaldos.UseVisualStyleBackColor = True
      '
      'cbMostrar
      '
      Me.cbMostrar.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
      Me.cbMostrar.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
      Me.cbMostrar.FormattingEnabled = True
      Me.cbMostrar.Items.AddRange(New Object() {"Todos los Movimientos", "Acumulado por SubCuenta", "Acumulado por SubCuenta y Tipo de Póliza", "Acumulado por Fecha", "Acumulado por Fecha y SubCuenta", "Acumulado por Concepto de la Póliza", "Acumulado por Referencia del Movimiento"})
      Me.cbMostrar.Location = New System.Drawing.Point(396, 36)
      Me.cbMostrar.Name = "cbMostrar"
      Me.cbMostrar.Size = New System.Drawing.Size(256, 22)
      Me.cbMostrar.TabIndex = 7
      Me.cbMostrar.Tag = ""
      '
      'lbMostrar
      '
      Me.lbMostrar.AutoSize = True
      Me.lbMostrar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lbMostrar.Location = New System.Drawing.Point(332, 38)
      Me.lbMostrar.Name = "lbMostrar"
      Me.lbMostrar.Size = New System.Drawing.Size(58, 15)
      Me.lbMostrar.TabIndex = 6
      Me.lbMostrar.Text = "Mostrar :"
      '
      'cbCC_Nom
      '
      Me.cbCC_Nom.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
      Me.cbCC_Nom.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
      Me.cbCC_Nom.FormattingEnabled = True
      Me.cbCC_Nom.Location = New System.Drawing.Point(326, 9)
      Me.cbCC_Nom.Name = "cbCC_Nom"
      Me.cbCC_Nom.Size = New System.Drawing.Size(326, 22)
      Me.cbCC_Nom.TabIndex = 2
      Me.cbCC_Nom.Tag = "NumCta"
      '
      'cbCC_Num
      '
      Me.cbCC_Num.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
      Me.cbCC_Num.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
      Me.cbCC_Num.FormattingEnabled = True
      Me.cbCC_Num.Location = New System.Drawing.Point(158, 9)
      Me.cbCC_Num.Name = "cbCC_Num"
      Me.cbCC_Num.Size = New System.Drawing.Size(162, 22)
      Me.cbCC_Num.TabIndex = 1
      Me.cbCC_Num.Tag = "NumCta"
      '
      'lbCC_Num
      '
      Me.lbCC_Num.AutoSize = True
      Me.lbCC_Num.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lbCC_Num.Location = New System.Drawing.Point(12, 12)
      Me.lbCC_Num.Name = "lbCC_Num"
      Me.lbCC_Num.Size = New System.Drawing.Size(140, 15)
      Me.lbCC_Num.TabIndex = 0
      Me.lbCC_Num.Text = "Cuentas y Subcuentas :"
      '
      'txTotCtas
      '
      Me.txTotCtas.BackColor = System.Drawing.Color.AliceBlue
      Me.txTotCtas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txTotCtas.Location = New System.Drawing.Point(808, 32)
      Me.txTotCtas.Name = "txTotCtas"
      Me.txTotCtas.ReadOnly = True
      Me.txTotCtas.Size = New System.Drawing.Size(65, 21)
      Me.txTotCtas.TabIndex = 8
      Me.txTotCtas.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      '
      'lbTotCtas
      '
      Me.lbTotCtas.AutoSize = True
      Me.lbTotCtas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lbTotCtas.Location = New System.Drawing.Point(672, 35)
      Me.lbTotCtas.Name = "lbTotCtas"
      Me.lbTotCtas.Size = New System.Drawing.Size(130, 15)
      Me.lbTotCtas.TabIndex = 8
      Me.lbTotCtas.Text = "Total de movimientos:"
      '
      'dtPeriodo
      '
      Me.dtPeriodo.CustomFormat = "MMMM' de 'yyyy"
      Me.dtPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.dtPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
      Me.dtPeriodo.Location = New System.Drawing.Point(158, 36)
      Me.dtPeriodo.Name = "dtPeriodo"
      Me.dtPeriodo.Size = New System.Drawing.Size(150, 21)
      Me.dtPeriodo.TabIndex = 4
      Me.dtPeriodo.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
      '
      'lbPeriodo
      '
      Me.lbPeriodo.AutoSize = True
      Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lbPeriodo.Location = New System.Drawing.Point(13, 38)
      Me.lbPeriodo.Name = "lbPeriodo"
      Me.lbPeriodo.Size = New System.Drawing.Size(109, 15)
      Me.lbPeriodo.TabIndex = 3
      Me.lbPeriodo.Text = "Período de datos :"
      '
      'grdEF
      '
      Me.grdEF.AllowUserToAddRows = False
      Me.grdEF.AllowUserToDeleteRows = False
      Me.grdEF.AllowUserToOrderColumns = True
      Me.grdEF.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.grdEF.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
      Me.grdEF.Location = New System.Drawing.Point(12, 63)
      Me.grdEF.MultiSelect = False
      Me.grdEF.Name = "grdEF"
      Me.grdEF.Size = New System.Drawing.Size(971, 397)
      Me.grdEF.TabIndex = 9
      '
      'panPol_Totales
      '
      Me.panPol_Totales.BackColor = System.Drawing.SystemColors.Control
      Me.panPol_Totales.Controls.Add(Me.txTot_Poliza2)
      Me.panPol_Totales.Controls.Add(Me.txTot_Poliza1)
      Me.panPol_Totales.Controls.Add(Me.lbTot_Poliza)
      Me.panPol_Totales.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.panPol_Totales.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.panPol_Totales.Location = New System.Drawing.Point(0, 535)
      Me.panPol_Totales.Name = "panPol_Totales"
      Me.panPol_Totales.Size = New System.Drawing.Size(993, 32)
      Me.panPol_Totales.TabIndex = 3
      '
      'txTot_Poliza2
      '
      Me.txTot_Poliza2.BackColor = System.Drawing.Color.AliceBlue
      Me.txTot_Poliza2.Enabled = False
      Me.txTot_Poliza2.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txTot_Poliza2.Location = New System.Drawing.Point(863, 3)
      Me.txTot_Poliza2.MaxLength = 100
      Me.txTot_Poliza2.Name = "txTot_Poliza2"
      Me.txTot_Poliza2.ReadOnly = True
      Me.txTot_Poliza2.Size = New System.Drawing.Size(120, 23)
      Me.txTot_Poliza2.TabIndex = 12
      Me.txTot_Poliza2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
      '
      'txTot_Poliza1
      '
      Me.txTot_Poliza1.BackColor = System.Drawing.Color.AliceBlue
      Me.txTot_Poliza1.Enabled = False
      Me.txTot_Poliza1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txTot_Poliza1.Location = New System.Drawing.Point(742, 3)
      Me.txTot_Poliza1.MaxLength = 100
      Me.txTot_Poliza1.Name = "txTot_Poliza1"
      Me.txTot_Poliza1.ReadOnly = True
      Me.txTot_Poliza1.Size = New System.Drawing.Size(120, 23)
      Me.txTot_Poliza1.TabIndex = 11
      Me.txTot_Poliza1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
      '
      'lbTot_Poliza
      '
      Me.lbTot_Poliza.BackColor = System.Drawing.Color.Blue
      Me.lbTot_Poliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lbTot_Poliza.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
      Me.lbTot_Poliza.Location = New System.Drawing.Point(590, 4)
      Me.lbTot_Poliza.Name = "lbTot_Poliza"
      Me.lbTot_Poliza.Size = New System.Drawing.Size(150, 21)
      Me.lbTot_Poliza.TabIndex = 10
      Me.lbTot_Poliza.Text = "TOTALES"
      Me.lbTot_Poliza.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      '
      'chkMostarNomCtas
      '
      Me.chkMostarNomCtas.AutoSize = True
      Me.chkMostarNomCtas.Checked = True
      Me.chkMostarNomCtas.CheckState = System.Windows.Forms.CheckState.Checked
      Me.chkMostarNomCtas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.chkMostarNomCtas.ForeColor = System.Drawing.Color.Navy
      Me.chkMostarNomCtas.Location = New System.Drawing.Point(1022, 10)
      Me.chkMostarNomCtas.Name = "chkMostarNomCtas"
      Me.chkMostarNomCtas.Size = New System.Drawing.Size(265, 19)
      Me.chkMostarNomCtas.TabIndex = 12
      Me.chkMostarNomCtas.Text = "Mostrar nombre de la cuenta en el reporte"
      Me.chkMostarNomCtas.UseVisualStyleBackColor = True
      '
      'frmEF_AnalisisIndCtas
      '
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
      Me.BackColor = System.Drawing.Color.White
      Me.ClientSize = New System.Drawing.Size(993, 567)
      Me.Controls.Add(Me.panPol_Totales)
      Me.Controls.Add(Me.Panel2)
      Me.Controls.Add(Me.ts1)
      Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.Name = "frmEF_AnalisisIndCtas"
      Me.Text = "Análisis Individual  de Cuentas"
      Me.ts1.ResumeLayout(False)
      Me.ts1.PerformLayout()
      Me.Panel2.ResumeLayout(False)
      Me.Panel2.PerformLayout()
      CType(Me.grdEF, System.ComponentModel.ISupportInitialize).EndInit()
      Me.panPol_Totales.ResumeLayout(False)
      Me.panPol_Totales.PerformLayout()
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
   Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
   Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
   Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
   Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
   Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
   Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
   Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
   Friend WithEvents cmdExcel As System.Windows.Forms.ToolStripButton
   Friend WithEvents Panel2 As System.Windows.Forms.Panel
   Friend WithEvents grdEF As System.Windows.Forms.DataGridView
   Friend WithEvents dtPeriodo As System.Windows.Forms.DateTimePicker
   Friend WithEvents lbPeriodo As System.Windows.Forms.Label
   Friend WithEvents txTotCtas As System.Windows.Forms.TextBox
   Friend WithEvents lbTotCtas As System.Windows.Forms.Label
   Friend WithEvents cmdPDF As System.Windows.Forms.ToolStripButton
   Friend WithEvents cbCC_Nom As System.Windows.Forms.ComboBox
   Friend WithEvents cbCC_Num As System.Windows.Forms.ComboBox
   Friend WithEvents lbCC_Num As System.Windows.Forms.Label
   Friend WithEvents cbMostrar As System.Windows.Forms.ComboBox
   Friend WithEvents lbMostrar As System.Windows.Forms.Label
   Friend WithEvents panPol_Totales As System.Windows.Forms.Panel
   Friend WithEvents txTot_Poliza2 As System.Windows.Forms.TextBox
   Friend WithEvents txTot_Poliza1 As System.Windows.Forms.TextBox
   Friend WithEvents lbTot_Poliza As System.Windows.Forms.Label
   Friend WithEvents chkSaldos As System.Windows.Forms.CheckBox
   Friend WithEvents chkOrdenarFecha As System.Windows.Forms.CheckBox
   Friend WithEvents cbPeriodo As System.Windows.Forms.ComboBox
   Friend WithEvents cmdCambioFecha As System.Windows.Forms.Button
   Friend WithEvents chkMostarNomCtas As System.Windows.Forms.CheckBox
End Class

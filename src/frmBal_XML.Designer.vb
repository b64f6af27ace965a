<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBal_XML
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBal_XML))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdXML = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cbPeriodo = New System.Windows.Forms.ComboBox()
        Me.cmdCambioFecha = New System.Windows.Forms.Button()
        Me.chkBalanza_Cero = New System.Windows.Forms.CheckBox()
        Me.chkBalanza13 = New System.Windows.Forms.CheckBox()
        Me.chkBal_Comp = New System.Windows.Forms.CheckBox()
        Me.cbMostrar = New System.Windows.Forms.ComboBox()
        Me.lbMostrar = New System.Windows.Forms.Label()
        Me.chkTimbradoCont = New System.Windows.Forms.CheckBox()
        Me.dtFechaModBal = New System.Windows.Forms.DateTimePicker()
        Me.lbFechaModBal = New System.Windows.Forms.Label()
        Me.txTotCtas = New System.Windows.Forms.TextBox()
        Me.lbTotCtas = New System.Windows.Forms.Label()
        Me.dtPeriodo = New System.Windows.Forms.DateTimePicker()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.txEM_RFC = New System.Windows.Forms.TextBox()
        Me.lbEM_RFC = New System.Windows.Forms.Label()
        Me.grdXML = New System.Windows.Forms.DataGridView()
        Me.ts1.SuspendLayout
        Me.Panel2.SuspendLayout
        CType(Me.grdXML,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator2, Me.cmdXML, Me.ToolStripSeparator1, Me.cmdSalir})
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
        'cmdXML
        '
        Me.cmdXML.Image = My.Resources.Resources.xml
        Me.cmdXML.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdXML.Name = "cmdXML"
        Me.cmdXML.Size = New System.Drawing.Size(79, 43)
        Me.cmdXML.Text = "Generar XML"
        Me.cmdXML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
        Me.Panel2.AutoSize = true
        Me.Panel2.Controls.Add(Me.cbPeriodo)
        Me.Panel2.Controls.Add(Me.cmdCambioFecha)
        Me.Panel2.Controls.Add(Me.chkBalanza_Cero)
        Me.Panel2.Controls.Add(Me.chkBalanza13)
        Me.Panel2.Controls.Add(Me.chkBal_Comp)
        Me.Panel2.Controls.Add(Me.cbMostrar)
        Me.Panel2.Controls.Add(Me.lbMostrar)
        Me.Panel2.Controls.Add(Me.chkTimbradoCont)
        Me.Panel2.Controls.Add(Me.dtFechaModBal)
        Me.Panel2.Controls.Add(Me.lbFechaModBal)
        Me.Panel2.Controls.Add(Me.txTotCtas)
        Me.Panel2.Controls.Add(Me.lbTotCtas)
        Me.Panel2.Controls.Add(Me.dtPeriodo)
        Me.Panel2.Controls.Add(Me.lbPeriodo)
        Me.Panel2.Controls.Add(Me.txEM_RFC)
        Me.Panel2.Controls.Add(Me.lbEM_RFC)
        Me.Panel2.Controls.Add(Me.grdXML)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 46)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(993, 521)
        Me.Panel2.TabIndex = 0
        '
        'cbPeriodo
        '
        Me.cbPeriodo.FormattingEnabled = true
        Me.cbPeriodo.Location = new System.Drawing.Point(465, 35)
        Me.cbPeriodo.Name = "cbPeriodo"
        Me.cbPeriodo.Size = new System.Drawing.Size(156, 22)
        Me.cbPeriodo.TabIndex = 22
        '
        'cmdCambioFecha
        '
        Me.cmdCambioFecha.Image = My.Resources.Resources.Refresh_16
        Me.cmdCambioFecha.Location = New System.Drawing.Point(627, 36)
        Me.cmdCambioFecha.Name = "cmdCambioFecha"
        Me.cmdCambioFecha.Size = New System.Drawing.Size(21, 21)
        Me.cmdCambioFecha.TabIndex = 21
        Me.cmdCambioFecha.TabStop = false
        Me.cmdCambioFecha.UseVisualStyleBackColor = true
        '
        'chkBalanza_Cero
        '
        Me.chkBalanza_Cero.AutoSize = true
        Me.chkBalanza_Cero.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.chkBalanza_Cero.ForeColor = System.Drawing.Color.Red
        Me.chkBalanza_Cero.Location = New System.Drawing.Point(655, 11)
        Me.chkBalanza_Cero.Name = "chkBalanza_Cero"
        Me.chkBalanza_Cero.Size = New System.Drawing.Size(214, 18)
        Me.chkBalanza_Cero.TabIndex = 20
        Me.chkBalanza_Cero.Text = " Balanza de comprobación en cero"
        Me.chkBalanza_Cero.UseVisualStyleBackColor = true
        '
        'chkBalanza13
        '
        Me.chkBalanza13.AutoSize = true
        Me.chkBalanza13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.chkBalanza13.ForeColor = System.Drawing.Color.Red
        Me.chkBalanza13.Location = New System.Drawing.Point(655, 11)
        Me.chkBalanza13.Name = "chkBalanza13"
        Me.chkBalanza13.Size = New System.Drawing.Size(255, 18)
        Me.chkBalanza13.TabIndex = 19
        Me.chkBalanza13.Text = " Balanza al cierre del ejercicio (Balanza 13)"
        Me.chkBalanza13.UseVisualStyleBackColor = true
        '
        'chkBal_Comp
        '
        Me.chkBal_Comp.AutoSize = true
        Me.chkBal_Comp.Location = New System.Drawing.Point(655, 38)
        Me.chkBal_Comp.Name = "chkBal_Comp"
        Me.chkBal_Comp.Size = New System.Drawing.Size(232, 18)
        Me.chkBal_Comp.TabIndex = 18
        Me.chkBal_Comp.Text = " Balanza de comprobación complementaria"
        Me.chkBal_Comp.UseVisualStyleBackColor = true
        '
        'cbMostrar
        '
        Me.cbMostrar.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbMostrar.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbMostrar.FormattingEnabled = true
        Me.cbMostrar.Items.AddRange(New Object() {"Todos los Movimientos", "Mayor y Título", "Solo Mayor", "Solo Título", "Solo Afectables"})
        Me.cbMostrar.Location = New System.Drawing.Point(89, 9)
        Me.cbMostrar.Name = "cbMostrar"
        Me.cbMostrar.Size = New System.Drawing.Size(256, 22)
        Me.cbMostrar.TabIndex = 1
        Me.cbMostrar.Tag = ""
        '
        'lbMostrar
        '
        Me.lbMostrar.AutoSize = true
        Me.lbMostrar.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbMostrar.Location = New System.Drawing.Point(14, 12)
        Me.lbMostrar.Name = "lbMostrar"
        Me.lbMostrar.Size = New System.Drawing.Size(58, 15)
        Me.lbMostrar.TabIndex = 0
        Me.lbMostrar.Text = "Mostrar :"
        '
        'chkTimbradoCont
        '
        Me.chkTimbradoCont.AutoSize = true
        Me.chkTimbradoCont.Location = New System.Drawing.Point(1072, 11)
        Me.chkTimbradoCont.Name = "chkTimbradoCont"
        Me.chkTimbradoCont.Size = New System.Drawing.Size(187, 18)
        Me.chkTimbradoCont.TabIndex = 13
        Me.chkTimbradoCont.Tag = "TimbradoContabilidad"
        Me.chkTimbradoCont.Text = " Timbrado del Catálgo de Cuentas"
        Me.chkTimbradoCont.UseVisualStyleBackColor = true
        '
        'dtFechaModBal
        '
        Me.dtFechaModBal.CustomFormat = "dd' de 'MMMM' de 'yyyy"
        Me.dtFechaModBal.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.dtFechaModBal.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtFechaModBal.Location = New System.Drawing.Point(465, 62)
        Me.dtFechaModBal.MinDate = New Date(2014, 1, 1, 0, 0, 0, 0)
        Me.dtFechaModBal.Name = "dtFechaModBal"
        Me.dtFechaModBal.Size = New System.Drawing.Size(182, 21)
        Me.dtFechaModBal.TabIndex = 15
        Me.dtFechaModBal.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
        Me.dtFechaModBal.Visible = false
        '
        'lbFechaModBal
        '
        Me.lbFechaModBal.AutoSize = true
        Me.lbFechaModBal.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbFechaModBal.Location = New System.Drawing.Point(13, 64)
        Me.lbFechaModBal.Name = "lbFechaModBal"
        Me.lbFechaModBal.Size = New System.Drawing.Size(422, 15)
        Me.lbFechaModBal.TabIndex = 14
        Me.lbFechaModBal.Text = "Fecha de la última modificación contable de la balanza de comprobación :"
        Me.lbFechaModBal.Visible = false
        '
        'txTotCtas
        '
        Me.txTotCtas.BackColor = System.Drawing.Color.AliceBlue
        Me.txTotCtas.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txTotCtas.Location = New System.Drawing.Point(582, 10)
        Me.txTotCtas.Name = "txTotCtas"
        Me.txTotCtas.ReadOnly = true
        Me.txTotCtas.Size = New System.Drawing.Size(65, 21)
        Me.txTotCtas.TabIndex = 13
        Me.txTotCtas.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbTotCtas
        '
        Me.lbTotCtas.AutoSize = true
        Me.lbTotCtas.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbTotCtas.Location = New System.Drawing.Point(473, 12)
        Me.lbTotCtas.Name = "lbTotCtas"
        Me.lbTotCtas.Size = New System.Drawing.Size(103, 15)
        Me.lbTotCtas.TabIndex = 12
        Me.lbTotCtas.Text = "Total de cuentas:"
        '
        'dtPeriodo
        '
        Me.dtPeriodo.CustomFormat = "MMMM' de 'yyyy"
        Me.dtPeriodo.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.dtPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPeriodo.Location = New System.Drawing.Point(465, 35)
        Me.dtPeriodo.Name = "dtPeriodo"
        Me.dtPeriodo.Size = New System.Drawing.Size(182, 21)
        Me.dtPeriodo.TabIndex = 11
        Me.dtPeriodo.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = true
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(350, 37)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(109, 15)
        Me.lbPeriodo.TabIndex = 10
        Me.lbPeriodo.Text = "Período de datos :"
        '
        'txEM_RFC
        '
        Me.txEM_RFC.BackColor = System.Drawing.Color.AliceBlue
        Me.txEM_RFC.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txEM_RFC.Location = New System.Drawing.Point(147, 36)
        Me.txEM_RFC.Name = "txEM_RFC"
        Me.txEM_RFC.ReadOnly = true
        Me.txEM_RFC.Size = New System.Drawing.Size(198, 21)
        Me.txEM_RFC.TabIndex = 9
        '
        'lbEM_RFC
        '
        Me.lbEM_RFC.AutoSize = true
        Me.lbEM_RFC.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbEM_RFC.Location = New System.Drawing.Point(14, 38)
        Me.lbEM_RFC.Name = "lbEM_RFC"
        Me.lbEM_RFC.Size = New System.Drawing.Size(127, 15)
        Me.lbEM_RFC.TabIndex = 8
        Me.lbEM_RFC.Text = "R.F.C. de la empresa :"
        '
        'grdXML
        '
        Me.grdXML.AllowUserToAddRows = false
        Me.grdXML.AllowUserToDeleteRows = false
        Me.grdXML.AllowUserToOrderColumns = true
        Me.grdXML.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdXML.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdXML.Location = New System.Drawing.Point(12, 67)
        Me.grdXML.MultiSelect = false
        Me.grdXML.Name = "grdXML"
        Me.grdXML.Size = New System.Drawing.Size(971, 447)
        Me.grdXML.TabIndex = 16
        '
        'frmBal_XML
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(993, 567)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "frmBal_XML"
        Me.Text = "Generar archivo XML de la Balanza de comprobación"
        Me.ts1.ResumeLayout(false)
        Me.ts1.PerformLayout
        Me.Panel2.ResumeLayout(false)
        Me.Panel2.PerformLayout
        CType(Me.grdXML,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdXML As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents grdXML As System.Windows.Forms.DataGridView
    Friend WithEvents dtPeriodo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbPeriodo As System.Windows.Forms.Label
    Friend WithEvents txEM_RFC As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_RFC As System.Windows.Forms.Label
    Friend WithEvents txTotCtas As System.Windows.Forms.TextBox
    Friend WithEvents lbTotCtas As System.Windows.Forms.Label
    Friend WithEvents dtFechaModBal As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbFechaModBal As System.Windows.Forms.Label
    Friend WithEvents chkTimbradoCont As CheckBox
    Friend WithEvents cbMostrar As ComboBox
    Friend WithEvents lbMostrar As Label
    Friend WithEvents chkBal_Comp As CheckBox
    Friend WithEvents chkBalanza13 As CheckBox
    Friend WithEvents chkBalanza_Cero As CheckBox
    Friend WithEvents cbPeriodo As ComboBox
    Friend WithEvents cmdCambioFecha As Button
End Class

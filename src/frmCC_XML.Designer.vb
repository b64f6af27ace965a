<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCC_XML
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCC_XML))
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
        Me.chkTimbradoCont = New System.Windows.Forms.CheckBox()
        Me.dtPeriodo = New System.Windows.Forms.DateTimePicker()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.txEM_RFC = New System.Windows.Forms.TextBox()
        Me.lbEM_RFC = New System.Windows.Forms.Label()
        Me.dtSelect = New System.Windows.Forms.DateTimePicker()
        Me.lbSelect = New System.Windows.Forms.Label()
        Me.cbSelect = New System.Windows.Forms.ComboBox()
        Me.grdXML = New System.Windows.Forms.DataGridView()
        Me.ts1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.grdXML, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator2, Me.cmdXML, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(991, 46)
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
        Me.Panel2.AutoSize = True
        Me.Panel2.Controls.Add(Me.chkTimbradoCont)
        Me.Panel2.Controls.Add(Me.dtPeriodo)
        Me.Panel2.Controls.Add(Me.lbPeriodo)
        Me.Panel2.Controls.Add(Me.txEM_RFC)
        Me.Panel2.Controls.Add(Me.lbEM_RFC)
        Me.Panel2.Controls.Add(Me.dtSelect)
        Me.Panel2.Controls.Add(Me.lbSelect)
        Me.Panel2.Controls.Add(Me.cbSelect)
        Me.Panel2.Controls.Add(Me.grdXML)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 46)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(991, 521)
        Me.Panel2.TabIndex = 0
        '
        'chkTimbradoCont
        '
        Me.chkTimbradoCont.AutoSize = True
        Me.chkTimbradoCont.Location = New System.Drawing.Point(698, 16)
        Me.chkTimbradoCont.Name = "chkTimbradoCont"
        Me.chkTimbradoCont.Size = New System.Drawing.Size(187, 18)
        Me.chkTimbradoCont.TabIndex = 8
        Me.chkTimbradoCont.Tag = "TimbradoContabilidad"
        Me.chkTimbradoCont.Text = " Timbrado del Catálgo de Cuentas"
        Me.chkTimbradoCont.UseVisualStyleBackColor = True
        '
        'dtPeriodo
        '
        Me.dtPeriodo.CustomFormat = "MMMM' de 'yyyy"
        Me.dtPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPeriodo.Location = New System.Drawing.Point(466, 11)
        Me.dtPeriodo.Name = "dtPeriodo"
        Me.dtPeriodo.Size = New System.Drawing.Size(192, 21)
        Me.dtPeriodo.TabIndex = 3
        Me.dtPeriodo.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(351, 13)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(109, 15)
        Me.lbPeriodo.TabIndex = 2
        Me.lbPeriodo.Text = "Período de datos :"
        '
        'txEM_RFC
        '
        Me.txEM_RFC.BackColor = System.Drawing.Color.AliceBlue
        Me.txEM_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_RFC.Location = New System.Drawing.Point(147, 11)
        Me.txEM_RFC.Name = "txEM_RFC"
        Me.txEM_RFC.ReadOnly = True
        Me.txEM_RFC.Size = New System.Drawing.Size(198, 21)
        Me.txEM_RFC.TabIndex = 1
        '
        'lbEM_RFC
        '
        Me.lbEM_RFC.AutoSize = True
        Me.lbEM_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_RFC.Location = New System.Drawing.Point(14, 13)
        Me.lbEM_RFC.Name = "lbEM_RFC"
        Me.lbEM_RFC.Size = New System.Drawing.Size(127, 15)
        Me.lbEM_RFC.TabIndex = 0
        Me.lbEM_RFC.Text = "R.F.C. de la empresa :"
        '
        'dtSelect
        '
        Me.dtSelect.CustomFormat = "d' de 'MMMM' de 'yyyy"
        Me.dtSelect.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtSelect.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtSelect.Location = New System.Drawing.Point(466, 37)
        Me.dtSelect.Name = "dtSelect"
        Me.dtSelect.Size = New System.Drawing.Size(192, 21)
        Me.dtSelect.TabIndex = 6
        Me.dtSelect.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
        '
        'lbSelect
        '
        Me.lbSelect.AutoSize = True
        Me.lbSelect.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSelect.Location = New System.Drawing.Point(14, 39)
        Me.lbSelect.Name = "lbSelect"
        Me.lbSelect.Size = New System.Drawing.Size(130, 15)
        Me.lbSelect.TabIndex = 4
        Me.lbSelect.Text = "Seleccionar cuentas :"
        '
        'cbSelect
        '
        Me.cbSelect.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbSelect.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbSelect.FormattingEnabled = True
        Me.cbSelect.Items.AddRange(New Object() {"Todas las cuentas", "Cuentas nuevas o modificadas", "Cuentas de Nivel 1", "Cuentas de Nivel 1 nuevas o modificadas", "Cuentas de Nivel 1 y 2", "Cuentas de Nivel 1 y 2 nuevas o modificadas", "Cuentas creadas desde la fecha:"})
        Me.cbSelect.Location = New System.Drawing.Point(147, 37)
        Me.cbSelect.Name = "cbSelect"
        Me.cbSelect.Size = New System.Drawing.Size(313, 22)
        Me.cbSelect.TabIndex = 5
        '
        'grdXML
        '
        Me.grdXML.AllowUserToAddRows = False
        Me.grdXML.AllowUserToDeleteRows = False
        Me.grdXML.AllowUserToOrderColumns = True
        Me.grdXML.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdXML.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdXML.Location = New System.Drawing.Point(12, 65)
        Me.grdXML.MultiSelect = False
        Me.grdXML.Name = "grdXML"
        Me.grdXML.Size = New System.Drawing.Size(971, 447)
        Me.grdXML.TabIndex = 7
        '
        'frmCC_XML
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(991, 567)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCC_XML"
        Me.Text = "Generar archivo XML del Catálogo de cuentas"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.grdXML, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents cmdXML As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents grdXML As System.Windows.Forms.DataGridView
    Friend WithEvents lbSelect As System.Windows.Forms.Label
    Friend WithEvents cbSelect As System.Windows.Forms.ComboBox
    Friend WithEvents dtSelect As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtPeriodo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbPeriodo As System.Windows.Forms.Label
    Friend WithEvents txEM_RFC As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_RFC As System.Windows.Forms.Label
    Friend WithEvents chkTimbradoCont As System.Windows.Forms.CheckBox
End Class

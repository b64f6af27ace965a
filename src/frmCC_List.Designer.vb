<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCC_List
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCC_List))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdImprimir = New System.Windows.Forms.ToolStripButton()
        Me.cmdImpPrever = New System.Windows.Forms.ToolStripButton()
        Me.cmdExpExcel = New System.Windows.Forms.ToolStripButton()
        Me.cmdExpTexto = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdCC_Elim = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cmdZonaFront2 = New System.Windows.Forms.Button()
        Me.cmdZonaFront1 = New System.Windows.Forms.Button()
        Me.dtSelect = New System.Windows.Forms.DateTimePicker()
        Me.lbSelect = New System.Windows.Forms.Label()
        Me.cbSelect = New System.Windows.Forms.ComboBox()
        Me.grdCC = New System.Windows.Forms.DataGridView()
        Me.ts1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.grdCC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator1, Me.cmdImprimir, Me.cmdImpPrever, Me.cmdExpExcel, Me.cmdExpTexto, Me.ToolStripSeparator2, Me.cmdCC_Elim, Me.ToolStripSeparator3, Me.cmdSalir})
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 46)
        '
        'cmdImprimir
        '
        Me.cmdImprimir.Image = My.Resources.Resources.Imprimir
        Me.cmdImprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdImprimir.Name = "cmdImprimir"
        Me.cmdImprimir.Size = New System.Drawing.Size(57, 43)
        Me.cmdImprimir.Text = "Imprimir"
        Me.cmdImprimir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdImprimir.Visible = False
        '
        'cmdImpPrever
        '
        Me.cmdImpPrever.Image = My.Resources.Resources.Prever2
        Me.cmdImpPrever.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdImpPrever.Name = "cmdImpPrever"
        Me.cmdImpPrever.Size = New System.Drawing.Size(50, 43)
        Me.cmdImpPrever.Text = " Prever "
        Me.cmdImpPrever.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdImpPrever.Visible = False
        '
        'cmdExpExcel
        '
        Me.cmdExpExcel.Image = My.Resources.Resources.excel_16
        Me.cmdExpExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdExpExcel.Name = "cmdExpExcel"
        Me.cmdExpExcel.Size = New System.Drawing.Size(92, 43)
        Me.cmdExpExcel.Text = "Exportar a Excel"
        Me.cmdExpExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdExpTexto
        '
        Me.cmdExpTexto.Image = My.Resources.Resources.Exportar_24
        Me.cmdExpTexto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdExpTexto.Name = "cmdExpTexto"
        Me.cmdExpTexto.Size = New System.Drawing.Size(94, 43)
        Me.cmdExpTexto.Text = "Exportar a Texto"
        Me.cmdExpTexto.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
        '
        'cmdCC_Elim
        '
        Me.cmdCC_Elim.Image = My.Resources.Resources.Borrar_24
        Me.cmdCC_Elim.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCC_Elim.Name = "cmdCC_Elim"
        Me.cmdCC_Elim.Size = New System.Drawing.Size(105, 43)
        Me.cmdCC_Elim.Text = "Eliminar Catálogo"
        Me.cmdCC_Elim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Controls.Add(Me.cmdZonaFront2)
        Me.Panel2.Controls.Add(Me.cmdZonaFront1)
        Me.Panel2.Controls.Add(Me.dtSelect)
        Me.Panel2.Controls.Add(Me.lbSelect)
        Me.Panel2.Controls.Add(Me.cbSelect)
        Me.Panel2.Controls.Add(Me.grdCC)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 46)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(991, 521)
        Me.Panel2.TabIndex = 0
        '
        'cmdZonaFront2
        '
        Me.cmdZonaFront2.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdZonaFront2.Location = New System.Drawing.Point(835, 1)
        Me.cmdZonaFront2.Name = "cmdZonaFront2"
        Me.cmdZonaFront2.Size = New System.Drawing.Size(170, 32)
        Me.cmdZonaFront2.TabIndex = 10
        Me.cmdZonaFront2.Text = "Renumerar Cuentas por cambio de Zona Fronteriza al final de Ingresos"
        Me.cmdZonaFront2.UseVisualStyleBackColor = True
        '
        'cmdZonaFront1
        '
        Me.cmdZonaFront1.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdZonaFront1.Location = New System.Drawing.Point(665, 1)
        Me.cmdZonaFront1.Name = "cmdZonaFront1"
        Me.cmdZonaFront1.Size = New System.Drawing.Size(170, 32)
        Me.cmdZonaFront1.TabIndex = 9
        Me.cmdZonaFront1.Text = "Agregar Cuentas de Zona Fronteriza al final de Ingresos"
        Me.cmdZonaFront1.UseVisualStyleBackColor = True
        '
        'dtSelect
        '
        Me.dtSelect.CustomFormat = "d' de 'MMMM' de 'yyyy"
        Me.dtSelect.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtSelect.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtSelect.Location = New System.Drawing.Point(466, 9)
        Me.dtSelect.Name = "dtSelect"
        Me.dtSelect.Size = New System.Drawing.Size(192, 21)
        Me.dtSelect.TabIndex = 8
        Me.dtSelect.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
        '
        'lbSelect
        '
        Me.lbSelect.AutoSize = True
        Me.lbSelect.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbSelect.Location = New System.Drawing.Point(14, 9)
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
        Me.cbSelect.Items.AddRange(New Object() {"Todas las cuentas", "Cuentas nuevas o modificadas", "Cuentas de Nivel 1", "Cuentas de Nivel 1 nuevas o modificadas", "Cuentas de Nivel 1 y 2", "Cuentas de Nivel 1 y 2 nuevas o modificadas", "Cuentas creadas desde la fecha:", "Cuentas de Clientes", "Cuentas de Proveedores", "Cuentas de Bancos", "Cuentas de Caja", "Ingresos"})
        Me.cbSelect.Location = New System.Drawing.Point(147, 7)
        Me.cbSelect.Name = "cbSelect"
        Me.cbSelect.Size = New System.Drawing.Size(313, 22)
        Me.cbSelect.TabIndex = 5
        '
        'grdCC
        '
        Me.grdCC.AllowUserToAddRows = False
        Me.grdCC.AllowUserToDeleteRows = False
        Me.grdCC.AllowUserToOrderColumns = True
        Me.grdCC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdCC.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCC.Location = New System.Drawing.Point(12, 35)
        Me.grdCC.MultiSelect = False
        Me.grdCC.Name = "grdCC"
        Me.grdCC.ReadOnly = True
        Me.grdCC.Size = New System.Drawing.Size(971, 477)
        Me.grdCC.TabIndex = 7
        '
        'frmCC_List
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(991, 567)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCC_List"
        Me.Text = "Listado del Catálogo de cuentas"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.grdCC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents grdCC As System.Windows.Forms.DataGridView
    Friend WithEvents lbSelect As System.Windows.Forms.Label
    Friend WithEvents cbSelect As System.Windows.Forms.ComboBox
    Friend WithEvents dtSelect As System.Windows.Forms.DateTimePicker
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdImprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdImpPrever As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdExpTexto As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdExpExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdCC_Elim As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdZonaFront2 As System.Windows.Forms.Button
    Friend WithEvents cmdZonaFront1 As System.Windows.Forms.Button
End Class

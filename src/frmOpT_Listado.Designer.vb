<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpT_Listado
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpT_Listado))
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkVerIVA = New System.Windows.Forms.CheckBox()
        Me.lbOperaciones = New System.Windows.Forms.Label()
        Me.cmdCambioFecha = New System.Windows.Forms.Button()
        Me.cbPeriodo = New System.Windows.Forms.ComboBox()
        Me.grdOpT = New System.Windows.Forms.DataGridView()
        Me.dtPeriodo = New System.Windows.Forms.DateTimePicker()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.cmdDeshacer = New System.Windows.Forms.ToolStripButton()
        Me.cmdModificar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.cmdEliminar = New System.Windows.Forms.ToolStripButton()
        Me.cmdNuevo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdExpExcel = New System.Windows.Forms.ToolStripButton()
        Me.cmdPDF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.cmdRecargar = New System.Windows.Forms.ToolStripButton()
        Me.Panel2.SuspendLayout()
        CType(Me.grdOpT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Controls.Add(Me.chkVerIVA)
        Me.Panel2.Controls.Add(Me.lbOperaciones)
        Me.Panel2.Controls.Add(Me.cmdCambioFecha)
        Me.Panel2.Controls.Add(Me.cbPeriodo)
        Me.Panel2.Controls.Add(Me.grdOpT)
        Me.Panel2.Controls.Add(Me.dtPeriodo)
        Me.Panel2.Controls.Add(Me.lbPeriodo)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 46)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(984, 565)
        Me.Panel2.TabIndex = 0
        '
        'chkVerIVA
        '
        Me.chkVerIVA.AutoSize = True
        Me.chkVerIVA.Location = New System.Drawing.Point(748, 20)
        Me.chkVerIVA.Name = "chkVerIVA"
        Me.chkVerIVA.Size = New System.Drawing.Size(136, 18)
        Me.chkVerIVA.TabIndex = 11
        Me.chkVerIVA.Text = "Mostrar importe de IVA"
        Me.chkVerIVA.UseVisualStyleBackColor = True
        '
        'lbOperaciones
        '
        Me.lbOperaciones.AutoSize = True
        Me.lbOperaciones.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbOperaciones.ForeColor = System.Drawing.Color.Red
        Me.lbOperaciones.Location = New System.Drawing.Point(746, 5)
        Me.lbOperaciones.Name = "lbOperaciones"
        Me.lbOperaciones.Size = New System.Drawing.Size(232, 12)
        Me.lbOperaciones.TabIndex = 10
        Me.lbOperaciones.Text = "** Operaciones de Proveedores en Pólizas de Egresos"
        '
        'cmdCambioFecha
        '
        Me.cmdCambioFecha.Image = My.Resources.Resources.Refresh_16
        Me.cmdCambioFecha.Location = New System.Drawing.Point(289, 9)
        Me.cmdCambioFecha.Name = "cmdCambioFecha"
        Me.cmdCambioFecha.Size = New System.Drawing.Size(21, 21)
        Me.cmdCambioFecha.TabIndex = 9
        Me.cmdCambioFecha.TabStop = False
        Me.cmdCambioFecha.UseVisualStyleBackColor = True
        '
        'cbPeriodo
        '
        Me.cbPeriodo.FormattingEnabled = True
        Me.cbPeriodo.Location = New System.Drawing.Point(127, 8)
        Me.cbPeriodo.Name = "cbPeriodo"
        Me.cbPeriodo.Size = New System.Drawing.Size(156, 22)
        Me.cbPeriodo.TabIndex = 2
        '
        'grdOpT
        '
        Me.grdOpT.AllowUserToAddRows = False
        Me.grdOpT.AllowUserToDeleteRows = False
        Me.grdOpT.AllowUserToOrderColumns = True
        Me.grdOpT.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdOpT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdOpT.Location = New System.Drawing.Point(7, 41)
        Me.grdOpT.MultiSelect = False
        Me.grdOpT.Name = "grdOpT"
        Me.grdOpT.ReadOnly = True
        Me.grdOpT.Size = New System.Drawing.Size(971, 477)
        Me.grdOpT.TabIndex = 8
        '
        'dtPeriodo
        '
        Me.dtPeriodo.CustomFormat = "MMMM' de 'yyyy"
        Me.dtPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPeriodo.Location = New System.Drawing.Point(127, 9)
        Me.dtPeriodo.Name = "dtPeriodo"
        Me.dtPeriodo.Size = New System.Drawing.Size(156, 21)
        Me.dtPeriodo.TabIndex = 3
        Me.dtPeriodo.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(12, 11)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(109, 15)
        Me.lbPeriodo.TabIndex = 1
        Me.lbPeriodo.Text = "Período de datos :"
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.cmdDeshacer, Me.cmdModificar, Me.ToolStripSeparator1, Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.cmdEliminar, Me.cmdRecargar, Me.cmdNuevo, Me.ToolStripSeparator2, Me.cmdExpExcel, Me.cmdPDF, Me.ToolStripSeparator3, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(984, 46)
        Me.ts1.TabIndex = 6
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
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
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
        Me.cmdPDF.Size = New System.Drawing.Size(76, 43)
        Me.cmdPDF.Text = "Generar PDF"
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
        'cmdRecargar
        '
        Me.cmdRecargar.Image = My.Resources.Resources.Refresh_16
        Me.cmdRecargar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdRecargar.Name = "cmdRecargar"
        Me.cmdRecargar.Size = New System.Drawing.Size(57, 43)
        Me.cmdRecargar.Text = "Recargar"
        Me.cmdRecargar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'frmOpT_Listado
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(984, 611)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOpT_Listado"
        Me.Text = "Listado de Operaciones con Terceros"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.grdOpT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cbPeriodo As System.Windows.Forms.ComboBox
    Friend WithEvents grdOpT As System.Windows.Forms.DataGridView
    Friend WithEvents dtPeriodo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbPeriodo As System.Windows.Forms.Label
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdExpExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPDF As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdCambioFecha As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdDeshacer As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdModificar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdNuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbOperaciones As System.Windows.Forms.Label
    Friend WithEvents chkVerIVA As System.Windows.Forms.CheckBox
    Friend WithEvents cmdRecargar As System.Windows.Forms.ToolStripButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUS_MaestrosListado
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUS_MaestrosListado))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdEliminar = New System.Windows.Forms.ToolStripButton()
        Me.cmdValidar = New System.Windows.Forms.ToolStripButton()
        Me.cmdAgregarMaestro = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.grdMaestros = New System.Windows.Forms.DataGridView()
        Me.colIdUsuario = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMaestro = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCorreo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVerificado = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.cmdEnviarValidacion = New System.Windows.Forms.ToolStripButton()
        Me.ts1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.grdMaestros, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdEliminar, Me.cmdValidar, Me.cmdAgregarMaestro, Me.ToolStripSeparator2, Me.cmdEnviarValidacion, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(798, 46)
        Me.ts1.TabIndex = 18
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdEliminar
        '
        Me.cmdEliminar.Image = My.Resources.Resources.Borrar_24
        Me.cmdEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEliminar.Name = "cmdEliminar"
        Me.cmdEliminar.Size = New System.Drawing.Size(100, 43)
        Me.cmdEliminar.Text = "Eliminar Maestro"
        Me.cmdEliminar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdValidar
        '
        Me.cmdValidar.Image = My.Resources.Resources.Check_24
        Me.cmdValidar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdValidar.Name = "cmdValidar"
        Me.cmdValidar.Size = New System.Drawing.Size(92, 43)
        Me.cmdValidar.Text = "Validar Maestro"
        Me.cmdValidar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdAgregarMaestro
        '
        Me.cmdAgregarMaestro.Image = My.Resources.Resources.Nuevo_24
        Me.cmdAgregarMaestro.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdAgregarMaestro.Name = "cmdAgregarMaestro"
        Me.cmdAgregarMaestro.Size = New System.Drawing.Size(99, 43)
        Me.cmdAgregarMaestro.Text = "Agregar Maestro"
        Me.cmdAgregarMaestro.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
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
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.grdMaestros)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(798, 401)
        Me.Panel1.TabIndex = 19
        '
        'grdMaestros
        '
        Me.grdMaestros.AllowUserToAddRows = False
        Me.grdMaestros.AllowUserToDeleteRows = False
        Me.grdMaestros.AllowUserToOrderColumns = True
        Me.grdMaestros.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdMaestros.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIdUsuario, Me.colMaestro, Me.colCorreo, Me.colVerificado})
        Me.grdMaestros.Location = New System.Drawing.Point(10, 10)
        Me.grdMaestros.Name = "grdMaestros"
        Me.grdMaestros.RowHeadersVisible = False
        Me.grdMaestros.Size = New System.Drawing.Size(776, 380)
        Me.grdMaestros.TabIndex = 18
        '
        'colIdUsuario
        '
        Me.colIdUsuario.HeaderText = "Id"
        Me.colIdUsuario.Name = "colIdUsuario"
        Me.colIdUsuario.ReadOnly = True
        Me.colIdUsuario.Visible = False
        '
        'colMaestro
        '
        Me.colMaestro.HeaderText = "Nombre del Maestro"
        Me.colMaestro.Name = "colMaestro"
        Me.colMaestro.ReadOnly = True
        Me.colMaestro.Width = 300
        '
        'colCorreo
        '
        Me.colCorreo.HeaderText = "Correo"
        Me.colCorreo.Name = "colCorreo"
        Me.colCorreo.ReadOnly = True
        Me.colCorreo.Width = 200
        '
        'colVerificado
        '
        Me.colVerificado.HeaderText = "Verificado"
        Me.colVerificado.Name = "colVerificado"
        Me.colVerificado.ReadOnly = True
        Me.colVerificado.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colVerificado.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'cmdEnviarValidacion
        '
        Me.cmdEnviarValidacion.Image = My.Resources.Resources.Mail_2
        Me.cmdEnviarValidacion.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEnviarValidacion.Name = "cmdEnviarValidacion"
        Me.cmdEnviarValidacion.Size = New System.Drawing.Size(100, 43)
        Me.cmdEnviarValidacion.Text = "Enviar Validación"
        Me.cmdEnviarValidacion.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'frmUS_MaestrosListado
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(798, 447)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ts1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUS_MaestrosListado"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Listado de Maestros"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.grdMaestros, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdAgregarMaestro As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents grdMaestros As System.Windows.Forms.DataGridView
    Friend WithEvents cmdValidar As System.Windows.Forms.ToolStripButton
    Friend WithEvents colIdUsuario As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMaestro As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCorreo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVerificado As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents cmdEnviarValidacion As System.Windows.Forms.ToolStripButton
End Class

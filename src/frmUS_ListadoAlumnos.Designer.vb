<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUS_ListadoAlumnos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUS_ListadoAlumnos))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdEliminar = New System.Windows.Forms.ToolStripButton()
        Me.cmdValidar = New System.Windows.Forms.ToolStripButton()
        Me.cmdAgregar = New System.Windows.Forms.ToolStripButton()
        Me.cmdVerEmpresas = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdEnviarValidacion = New System.Windows.Forms.ToolStripButton()
        Me.cmdAgregarMateria = New System.Windows.Forms.ToolStripButton()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbMostrar = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbMaestro = New System.Windows.Forms.Label()
        Me.txMaestro = New System.Windows.Forms.TextBox()
        Me.cbMateria = New System.Windows.Forms.ComboBox()
        Me.lbMateria = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.grdAlumnos = New System.Windows.Forms.DataGridView()
        Me.colId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAlumno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMateria = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCorreo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmpresas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCuentas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPolizas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colValidado = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ts1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.grdAlumnos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdEliminar, Me.cmdValidar, Me.cmdAgregar, Me.cmdVerEmpresas, Me.ToolStripSeparator2, Me.cmdEnviarValidacion, Me.cmdAgregarMateria, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(817, 46)
        Me.ts1.TabIndex = 8
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdEliminar
        '
        Me.cmdEliminar.Image = My.Resources.Resources.Borrar_24
        Me.cmdEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEliminar.Name = "cmdEliminar"
        Me.cmdEliminar.Size = New System.Drawing.Size(100, 43)
        Me.cmdEliminar.Text = "Eliminar Alumno"
        Me.cmdEliminar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdValidar
        '
        Me.cmdValidar.Image = My.Resources.Resources.Check_24
        Me.cmdValidar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdValidar.Name = "cmdValidar"
        Me.cmdValidar.Size = New System.Drawing.Size(92, 43)
        Me.cmdValidar.Text = "Validar Alumno"
        Me.cmdValidar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdAgregar
        '
        Me.cmdAgregar.Image = My.Resources.Resources.Nuevo_24
        Me.cmdAgregar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdAgregar.Name = "cmdAgregar"
        Me.cmdAgregar.Size = New System.Drawing.Size(99, 43)
        Me.cmdAgregar.Text = "Agregar Alumno"
        Me.cmdAgregar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdVerEmpresas
        '
        Me.cmdVerEmpresas.Image = My.Resources.Resources.Tabla
        Me.cmdVerEmpresas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdVerEmpresas.Name = "cmdVerEmpresas"
        Me.cmdVerEmpresas.Size = New System.Drawing.Size(80, 43)
        Me.cmdVerEmpresas.Text = "Ver Empresas"
        Me.cmdVerEmpresas.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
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
        'cmdAgregarMateria
        '
        Me.cmdAgregarMateria.Image = My.Resources.Resources.Nuevo_24
        Me.cmdAgregarMateria.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdAgregarMateria.Name = "cmdAgregarMateria"
        Me.cmdAgregarMateria.Size = New System.Drawing.Size(96, 43)
        Me.cmdAgregarMateria.Text = "Agregar Materia"
        Me.cmdAgregarMateria.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
        Me.Panel1.Controls.Add(Me.cbMostrar)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.lbMaestro)
        Me.Panel1.Controls.Add(Me.txMaestro)
        Me.Panel1.Controls.Add(Me.cbMateria)
        Me.Panel1.Controls.Add(Me.lbMateria)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(817, 60)
        Me.Panel1.TabIndex = 17
        '
        'cbMostrar
        '
        Me.cbMostrar.FormattingEnabled = True
        Me.cbMostrar.Location = New System.Drawing.Point(72, 30)
        Me.cbMostrar.Name = "cbMostrar"
        Me.cbMostrar.Size = New System.Drawing.Size(156, 21)
        Me.cbMostrar.TabIndex = 22
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(10, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 15)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Ver por :"
        '
        'lbMaestro
        '
        Me.lbMaestro.AutoSize = True
        Me.lbMaestro.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMaestro.Location = New System.Drawing.Point(10, 8)
        Me.lbMaestro.Name = "lbMaestro"
        Me.lbMaestro.Size = New System.Drawing.Size(60, 15)
        Me.lbMaestro.TabIndex = 20
        Me.lbMaestro.Text = "Maestro :"
        '
        'txMaestro
        '
        Me.txMaestro.Location = New System.Drawing.Point(72, 6)
        Me.txMaestro.Name = "txMaestro"
        Me.txMaestro.ReadOnly = True
        Me.txMaestro.Size = New System.Drawing.Size(264, 20)
        Me.txMaestro.TabIndex = 19
        '
        'cbMateria
        '
        Me.cbMateria.FormattingEnabled = True
        Me.cbMateria.Location = New System.Drawing.Point(335, 30)
        Me.cbMateria.Name = "cbMateria"
        Me.cbMateria.Size = New System.Drawing.Size(156, 21)
        Me.cbMateria.TabIndex = 18
        '
        'lbMateria
        '
        Me.lbMateria.AutoSize = True
        Me.lbMateria.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMateria.Location = New System.Drawing.Point(247, 33)
        Me.lbMateria.Name = "lbMateria"
        Me.lbMateria.Size = New System.Drawing.Size(80, 15)
        Me.lbMateria.TabIndex = 17
        Me.lbMateria.Text = "Por materia :"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.grdAlumnos)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 106)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(817, 344)
        Me.Panel2.TabIndex = 18
        '
        'grdAlumnos
        '
        Me.grdAlumnos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdAlumnos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colId, Me.colAlumno, Me.colMateria, Me.colCorreo, Me.colEmpresas, Me.colCuentas, Me.colPolizas, Me.colValidado})
        Me.grdAlumnos.Location = New System.Drawing.Point(10, 7)
        Me.grdAlumnos.Name = "grdAlumnos"
        Me.grdAlumnos.RowHeadersVisible = False
        Me.grdAlumnos.Size = New System.Drawing.Size(793, 340)
        Me.grdAlumnos.TabIndex = 5
        '
        'colId
        '
        Me.colId.HeaderText = "Id"
        Me.colId.Name = "colId"
        Me.colId.ReadOnly = True
        Me.colId.Visible = False
        '
        'colAlumno
        '
        Me.colAlumno.HeaderText = "Nombre del Alumno"
        Me.colAlumno.Name = "colAlumno"
        Me.colAlumno.Width = 250
        '
        'colMateria
        '
        Me.colMateria.HeaderText = "Materia"
        Me.colMateria.Name = "colMateria"
        Me.colMateria.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colMateria.Width = 200
        '
        'colCorreo
        '
        Me.colCorreo.HeaderText = "Correo"
        Me.colCorreo.Name = "colCorreo"
        Me.colCorreo.Width = 200
        '
        'colEmpresas
        '
        Me.colEmpresas.HeaderText = "Empresas"
        Me.colEmpresas.Name = "colEmpresas"
        Me.colEmpresas.Visible = False
        Me.colEmpresas.Width = 60
        '
        'colCuentas
        '
        Me.colCuentas.HeaderText = "Cuentas"
        Me.colCuentas.Name = "colCuentas"
        Me.colCuentas.Visible = False
        Me.colCuentas.Width = 60
        '
        'colPolizas
        '
        Me.colPolizas.HeaderText = "Polizas"
        Me.colPolizas.Name = "colPolizas"
        Me.colPolizas.Visible = False
        Me.colPolizas.Width = 60
        '
        'colValidado
        '
        Me.colValidado.HeaderText = "Validado"
        Me.colValidado.Name = "colValidado"
        Me.colValidado.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colValidado.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colValidado.Width = 80
        '
        'frmUS_ListadoAlumnos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(817, 450)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ts1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUS_ListadoAlumnos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Listado de Alumnos"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.grdAlumnos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As ToolStrip
    Friend WithEvents cmdEliminar As ToolStripButton
    Friend WithEvents cmdVerEmpresas As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents cmdSalir As ToolStripButton
    Friend WithEvents cmdAgregar As ToolStripButton
    Friend WithEvents cmdValidar As ToolStripButton
    Friend WithEvents cmdEnviarValidacion As ToolStripButton
    Friend WithEvents Panel1 As Panel
    Friend WithEvents cbMostrar As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents lbMaestro As Label
    Friend WithEvents txMaestro As TextBox
    Friend WithEvents cbMateria As ComboBox
    Friend WithEvents lbMateria As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents grdAlumnos As DataGridView
    Friend WithEvents colId As DataGridViewTextBoxColumn
    Friend WithEvents colAlumno As DataGridViewTextBoxColumn
    Friend WithEvents colMateria As DataGridViewTextBoxColumn
    Friend WithEvents colCorreo As DataGridViewTextBoxColumn
    Friend WithEvents colEmpresas As DataGridViewTextBoxColumn
    Friend WithEvents colCuentas As DataGridViewTextBoxColumn
    Friend WithEvents colPolizas As DataGridViewTextBoxColumn
    Friend WithEvents colValidado As DataGridViewCheckBoxColumn
    Friend WithEvents cmdAgregarMateria As ToolStripButton
End Class

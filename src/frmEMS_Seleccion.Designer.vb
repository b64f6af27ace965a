<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEMS_Seleccion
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEMS_Seleccion))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdEMS_Abrir = New System.Windows.Forms.ToolStripButton()
        Me.cmdEMS_Elim = New System.Windows.Forms.ToolStripButton()
        Me.cmdEMS_Agragr = New System.Windows.Forms.ToolStripButton()
        Me.cmdEMS_Importar = New System.Windows.Forms.ToolStripButton()
        Me.cmdAdjuntar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdEMS_Respaldar = New System.Windows.Forms.ToolStripButton()
        Me.cmdEMS_Recupera = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.grdEMS = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbMateria = New System.Windows.Forms.Label()
        Me.cbMateria = New System.Windows.Forms.ComboBox()
        Me.lbAlumno = New System.Windows.Forms.Label()
        Me.cbAlumno = New System.Windows.Forms.ComboBox()
        Me.cmdSalir2 = New System.Windows.Forms.Button()
        Me.lbEMS = New System.Windows.Forms.Label()
        Me.cbEMS = New System.Windows.Forms.ComboBox()
        Me.cmdEMS_Compactar = New System.Windows.Forms.ToolStripButton()
        Me.ts1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.grdEMS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.AutoSize = False
        Me.ts1.BackColor = System.Drawing.SystemColors.Control
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator2, Me.cmdEMS_Abrir, Me.cmdEMS_Elim, Me.cmdEMS_Agragr, Me.cmdEMS_Importar, Me.cmdEMS_Compactar, Me.cmdAdjuntar, Me.ToolStripSeparator3, Me.cmdEMS_Respaldar, Me.cmdEMS_Recupera, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(1079, 53)
        Me.ts1.TabIndex = 0
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdMov_Primero
        '
        Me.cmdMov_Primero.Image = My.Resources.Resources.Primero
        Me.cmdMov_Primero.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Primero.Name = "cmdMov_Primero"
        Me.cmdMov_Primero.Size = New System.Drawing.Size(58, 50)
        Me.cmdMov_Primero.Text = " Primera "
        Me.cmdMov_Primero.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdMov_Anterior
        '
        Me.cmdMov_Anterior.Image = My.Resources.Resources.Anterior
        Me.cmdMov_Anterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Anterior.Name = "cmdMov_Anterior"
        Me.cmdMov_Anterior.Size = New System.Drawing.Size(60, 50)
        Me.cmdMov_Anterior.Text = " Anterior "
        Me.cmdMov_Anterior.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdMov_Siguiente
        '
        Me.cmdMov_Siguiente.Image = My.Resources.Resources.Siguiente
        Me.cmdMov_Siguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Siguiente.Name = "cmdMov_Siguiente"
        Me.cmdMov_Siguiente.Size = New System.Drawing.Size(60, 50)
        Me.cmdMov_Siguiente.Text = "Siguiente"
        Me.cmdMov_Siguiente.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdMov_Ultimo
        '
        Me.cmdMov_Ultimo.Image = My.Resources.Resources.Ultimo
        Me.cmdMov_Ultimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Ultimo.Name = "cmdMov_Ultimo"
        Me.cmdMov_Ultimo.Size = New System.Drawing.Size(58, 50)
        Me.cmdMov_Ultimo.Text = "  Ultima  "
        Me.cmdMov_Ultimo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 53)
        '
        'cmdEMS_Abrir
        '
        Me.cmdEMS_Abrir.Image = My.Resources.Resources.Check_24
        Me.cmdEMS_Abrir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEMS_Abrir.Name = "cmdEMS_Abrir"
        Me.cmdEMS_Abrir.Size = New System.Drawing.Size(91, 50)
        Me.cmdEMS_Abrir.Text = " Abrir Empresa "
        Me.cmdEMS_Abrir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdEMS_Elim
        '
        Me.cmdEMS_Elim.Image = My.Resources.Resources.Borrar_24
        Me.cmdEMS_Elim.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEMS_Elim.Name = "cmdEMS_Elim"
        Me.cmdEMS_Elim.Size = New System.Drawing.Size(102, 50)
        Me.cmdEMS_Elim.Text = "Eliminar Empresa"
        Me.cmdEMS_Elim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdEMS_Agragr
        '
        Me.cmdEMS_Agragr.Image = My.Resources.Resources.Nuevo_24
        Me.cmdEMS_Agragr.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEMS_Agragr.Name = "cmdEMS_Agragr"
        Me.cmdEMS_Agragr.Size = New System.Drawing.Size(101, 50)
        Me.cmdEMS_Agragr.Text = "Agregar Empresa"
        Me.cmdEMS_Agragr.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdEMS_Importar
        '
        Me.cmdEMS_Importar.Image = My.Resources.Resources.Importar_32
        Me.cmdEMS_Importar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEMS_Importar.Name = "cmdEMS_Importar"
        Me.cmdEMS_Importar.Size = New System.Drawing.Size(105, 50)
        Me.cmdEMS_Importar.Text = "Importar Empresa"
        Me.cmdEMS_Importar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdAdjuntar
        '
        Me.cmdAdjuntar.Image = My.Resources.Resources.Descargar_24
        Me.cmdAdjuntar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdAdjuntar.Name = "cmdAdjuntar"
        Me.cmdAdjuntar.Size = New System.Drawing.Size(105, 50)
        Me.cmdAdjuntar.Text = "Adjuntar Empresa"
        Me.cmdAdjuntar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdAdjuntar.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 53)
        '
        'cmdEMS_Respaldar
        '
        Me.cmdEMS_Respaldar.Image = My.Resources.Resources.Exportar_24
        Me.cmdEMS_Respaldar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEMS_Respaldar.Name = "cmdEMS_Respaldar"
        Me.cmdEMS_Respaldar.Size = New System.Drawing.Size(110, 50)
        Me.cmdEMS_Respaldar.Text = "Respaldar Empresa"
        Me.cmdEMS_Respaldar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdEMS_Recupera
        '
        Me.cmdEMS_Recupera.Image = My.Resources.Resources.Importar_32
        Me.cmdEMS_Recupera.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEMS_Recupera.Name = "cmdEMS_Recupera"
        Me.cmdEMS_Recupera.Size = New System.Drawing.Size(108, 43)
        Me.cmdEMS_Recupera.Text = "Recupera respaldo"
        Me.cmdEMS_Recupera.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 53)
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
        Me.Panel2.Controls.Add(Me.grdEMS)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 53)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1079, 620)
        Me.Panel2.TabIndex = 4
        '
        'grdEMS
        '
        Me.grdEMS.AllowUserToAddRows = False
        Me.grdEMS.AllowUserToDeleteRows = False
        Me.grdEMS.AllowUserToOrderColumns = True
        Me.grdEMS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdEMS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdEMS.Location = New System.Drawing.Point(12, 49)
        Me.grdEMS.MultiSelect = False
        Me.grdEMS.Name = "grdEMS"
        Me.grdEMS.Size = New System.Drawing.Size(1055, 516)
        Me.grdEMS.TabIndex = 0
        Me.grdEMS.Visible = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbMateria)
        Me.Panel1.Controls.Add(Me.cbMateria)
        Me.Panel1.Controls.Add(Me.lbAlumno)
        Me.Panel1.Controls.Add(Me.cbAlumno)
        Me.Panel1.Controls.Add(Me.cmdSalir2)
        Me.Panel1.Controls.Add(Me.lbEMS)
        Me.Panel1.Controls.Add(Me.cbEMS)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 53)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1079, 43)
        Me.Panel1.TabIndex = 5
        '
        'lbMateria
        '
        Me.lbMateria.AutoSize = True
        Me.lbMateria.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMateria.Location = New System.Drawing.Point(757, 12)
        Me.lbMateria.Name = "lbMateria"
        Me.lbMateria.Size = New System.Drawing.Size(56, 15)
        Me.lbMateria.TabIndex = 11
        Me.lbMateria.Text = "Materia :"
        Me.lbMateria.Visible = False
        '
        'cbMateria
        '
        Me.cbMateria.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbMateria.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbMateria.FormattingEnabled = True
        Me.cbMateria.Location = New System.Drawing.Point(817, 9)
        Me.cbMateria.Name = "cbMateria"
        Me.cbMateria.Size = New System.Drawing.Size(250, 23)
        Me.cbMateria.TabIndex = 10
        Me.cbMateria.Visible = False
        '
        'lbAlumno
        '
        Me.lbAlumno.AutoSize = True
        Me.lbAlumno.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAlumno.Location = New System.Drawing.Point(429, 12)
        Me.lbAlumno.Name = "lbAlumno"
        Me.lbAlumno.Size = New System.Drawing.Size(56, 15)
        Me.lbAlumno.TabIndex = 9
        Me.lbAlumno.Text = "Alumno :"
        Me.lbAlumno.Visible = False
        '
        'cbAlumno
        '
        Me.cbAlumno.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbAlumno.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbAlumno.FormattingEnabled = True
        Me.cbAlumno.Location = New System.Drawing.Point(491, 9)
        Me.cbAlumno.Name = "cbAlumno"
        Me.cbAlumno.Size = New System.Drawing.Size(260, 23)
        Me.cbAlumno.TabIndex = 8
        Me.cbAlumno.Visible = False
        '
        'cmdSalir2
        '
        Me.cmdSalir2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdSalir2.Location = New System.Drawing.Point(1004, 7)
        Me.cmdSalir2.Name = "cmdSalir2"
        Me.cmdSalir2.Size = New System.Drawing.Size(1, 1)
        Me.cmdSalir2.TabIndex = 7
        Me.cmdSalir2.UseVisualStyleBackColor = True
        '
        'lbEMS
        '
        Me.lbEMS.AutoSize = True
        Me.lbEMS.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEMS.Location = New System.Drawing.Point(12, 12)
        Me.lbEMS.Name = "lbEMS"
        Me.lbEMS.Size = New System.Drawing.Size(143, 15)
        Me.lbEMS.TabIndex = 6
        Me.lbEMS.Text = "Empresa seleccionada :"
        '
        'cbEMS
        '
        Me.cbEMS.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbEMS.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbEMS.FormattingEnabled = True
        Me.cbEMS.Location = New System.Drawing.Point(161, 9)
        Me.cbEMS.Name = "cbEMS"
        Me.cbEMS.Size = New System.Drawing.Size(450, 23)
        Me.cbEMS.TabIndex = 5
        '
        'cmdEMS_Compactar
        '
        Me.cmdEMS_Compactar.Image = My.Resources.Resources.Descargar_24
        Me.cmdEMS_Compactar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEMS_Compactar.Name = "cmdEMS_Compactar"
        Me.cmdEMS_Compactar.Size = New System.Drawing.Size(99, 50)
        Me.cmdEMS_Compactar.Text = "Reparar Empresa"
        Me.cmdEMS_Compactar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'frmEMS_Seleccion
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdSalir2
        Me.ClientSize = New System.Drawing.Size(1079, 673)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(500, 500)
        Me.Name = "frmEMS_Seleccion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selección de Empresa"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.grdEMS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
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
    Friend WithEvents cmdEMS_Abrir As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdEMS_Elim As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdEMS_Agragr As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdEMS_Importar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdEMS_Respaldar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents grdEMS As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbEMS As System.Windows.Forms.Label
    Friend WithEvents cbEMS As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSalir2 As System.Windows.Forms.Button
    Friend WithEvents cmdAdjuntar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdEMS_Recupera As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbMateria As System.Windows.Forms.Label
    Friend WithEvents cbMateria As System.Windows.Forms.ComboBox
    Friend WithEvents lbAlumno As System.Windows.Forms.Label
    Friend WithEvents cbAlumno As System.Windows.Forms.ComboBox
    Friend WithEvents cmdEMS_Compactar As System.Windows.Forms.ToolStripButton
End Class

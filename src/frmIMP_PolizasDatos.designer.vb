<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIMP_PolizasDatos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIMP_PolizasDatos))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdImportar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txMovsImp = New System.Windows.Forms.TextBox()
        Me.lbMovsImp = New System.Windows.Forms.Label()
        Me.txTotMovs = New System.Windows.Forms.TextBox()
        Me.lbTotMovs = New System.Windows.Forms.Label()
        Me.chkMod = New System.Windows.Forms.CheckBox()
        Me.grdIMP = New System.Windows.Forms.DataGridView()
        Me.cmdSelecc_Quitar = New System.Windows.Forms.Button()
        Me.cmdSelecc_Todos = New System.Windows.Forms.Button()
        Me.ts1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.grdIMP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdImportar, Me.ToolStripSeparator2, Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(1010, 46)
        Me.ts1.TabIndex = 2
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdImportar
        '
        Me.cmdImportar.Image = My.Resources.Resources.Check_24
        Me.cmdImportar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdImportar.Name = "cmdImportar"
        Me.cmdImportar.Size = New System.Drawing.Size(57, 43)
        Me.cmdImportar.Text = "Importar"
        Me.cmdImportar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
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
        Me.Panel2.Controls.Add(Me.txMovsImp)
        Me.Panel2.Controls.Add(Me.lbMovsImp)
        Me.Panel2.Controls.Add(Me.txTotMovs)
        Me.Panel2.Controls.Add(Me.lbTotMovs)
        Me.Panel2.Controls.Add(Me.chkMod)
        Me.Panel2.Controls.Add(Me.grdIMP)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 46)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1010, 522)
        Me.Panel2.TabIndex = 6
        '
        'txMovsImp
        '
        Me.txMovsImp.BackColor = System.Drawing.Color.White
        Me.txMovsImp.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txMovsImp.Location = New System.Drawing.Point(505, 7)
        Me.txMovsImp.MaxLength = 1
        Me.txMovsImp.Name = "txMovsImp"
        Me.txMovsImp.ReadOnly = True
        Me.txMovsImp.Size = New System.Drawing.Size(88, 23)
        Me.txMovsImp.TabIndex = 9
        Me.txMovsImp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbMovsImp
        '
        Me.lbMovsImp.AutoSize = True
        Me.lbMovsImp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMovsImp.Location = New System.Drawing.Point(359, 11)
        Me.lbMovsImp.Name = "lbMovsImp"
        Me.lbMovsImp.Size = New System.Drawing.Size(141, 15)
        Me.lbMovsImp.TabIndex = 8
        Me.lbMovsImp.Text = "Movimientos a importar"
        '
        'txTotMovs
        '
        Me.txTotMovs.BackColor = System.Drawing.Color.White
        Me.txTotMovs.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTotMovs.Location = New System.Drawing.Point(247, 7)
        Me.txTotMovs.MaxLength = 1
        Me.txTotMovs.Name = "txTotMovs"
        Me.txTotMovs.ReadOnly = True
        Me.txTotMovs.Size = New System.Drawing.Size(88, 23)
        Me.txTotMovs.TabIndex = 7
        Me.txTotMovs.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbTotMovs
        '
        Me.lbTotMovs.AutoSize = True
        Me.lbTotMovs.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTotMovs.Location = New System.Drawing.Point(15, 11)
        Me.lbTotMovs.Name = "lbTotMovs"
        Me.lbTotMovs.Size = New System.Drawing.Size(225, 15)
        Me.lbTotMovs.TabIndex = 6
        Me.lbTotMovs.Text = "Cantidad de movimientos encontradas"
        '
        'chkMod
        '
        Me.chkMod.AutoSize = True
        Me.chkMod.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMod.Location = New System.Drawing.Point(722, 12)
        Me.chkMod.Name = "chkMod"
        Me.chkMod.Size = New System.Drawing.Size(249, 19)
        Me.chkMod.TabIndex = 1
        Me.chkMod.Text = " Permitir modificar los datos a importar"
        Me.chkMod.UseVisualStyleBackColor = True
        Me.chkMod.Visible = False
        '
        'grdIMP
        '
        Me.grdIMP.AllowUserToAddRows = False
        Me.grdIMP.AllowUserToDeleteRows = False
        Me.grdIMP.AllowUserToOrderColumns = True
        Me.grdIMP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdIMP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdIMP.Location = New System.Drawing.Point(12, 38)
        Me.grdIMP.MultiSelect = False
        Me.grdIMP.Name = "grdIMP"
        Me.grdIMP.Size = New System.Drawing.Size(971, 474)
        Me.grdIMP.TabIndex = 0
        '
        'cmdSelecc_Quitar
        '
        Me.cmdSelecc_Quitar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSelecc_Quitar.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelecc_Quitar.Location = New System.Drawing.Point(873, 22)
        Me.cmdSelecc_Quitar.Name = "cmdSelecc_Quitar"
        Me.cmdSelecc_Quitar.Size = New System.Drawing.Size(110, 21)
        Me.cmdSelecc_Quitar.TabIndex = 20
        Me.cmdSelecc_Quitar.Text = "Quitar Selección"
        Me.cmdSelecc_Quitar.UseVisualStyleBackColor = False
        '
        'cmdSelecc_Todos
        '
        Me.cmdSelecc_Todos.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdSelecc_Todos.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelecc_Todos.Location = New System.Drawing.Point(873, 2)
        Me.cmdSelecc_Todos.Name = "cmdSelecc_Todos"
        Me.cmdSelecc_Todos.Size = New System.Drawing.Size(110, 21)
        Me.cmdSelecc_Todos.TabIndex = 19
        Me.cmdSelecc_Todos.Text = "Seleccionar Todos"
        Me.cmdSelecc_Todos.UseVisualStyleBackColor = False
        '
        'frmIMP_PolizasDatos
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1010, 568)
        Me.Controls.Add(Me.cmdSelecc_Quitar)
        Me.Controls.Add(Me.cmdSelecc_Todos)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmIMP_PolizasDatos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importación de Pólizas"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.grdIMP, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents grdIMP As System.Windows.Forms.DataGridView
    Friend WithEvents chkMod As System.Windows.Forms.CheckBox
    Friend WithEvents cmdImportar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents txMovsImp As TextBox
    Friend WithEvents lbMovsImp As Label
    Friend WithEvents txTotMovs As TextBox
    Friend WithEvents lbTotMovs As Label
    Friend WithEvents cmdSelecc_Quitar As Button
    Friend WithEvents cmdSelecc_Todos As Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIMP_Bal_Datos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIMP_Bal_Datos))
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
        Me.txCtasImp = New System.Windows.Forms.TextBox()
        Me.lbCtasImp = New System.Windows.Forms.Label()
        Me.txTotCtas = New System.Windows.Forms.TextBox()
        Me.lbTotCtas = New System.Windows.Forms.Label()
        Me.dtPeriodo = New System.Windows.Forms.DateTimePicker()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.grdIMP = New System.Windows.Forms.DataGridView()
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
        Me.Panel2.Controls.Add(Me.txCtasImp)
        Me.Panel2.Controls.Add(Me.lbCtasImp)
        Me.Panel2.Controls.Add(Me.txTotCtas)
        Me.Panel2.Controls.Add(Me.lbTotCtas)
        Me.Panel2.Controls.Add(Me.dtPeriodo)
        Me.Panel2.Controls.Add(Me.lbPeriodo)
        Me.Panel2.Controls.Add(Me.grdIMP)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 46)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1010, 522)
        Me.Panel2.TabIndex = 6
        '
        'txCtasImp
        '
        Me.txCtasImp.BackColor = System.Drawing.Color.White
        Me.txCtasImp.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCtasImp.Location = New System.Drawing.Point(805, 10)
        Me.txCtasImp.MaxLength = 1
        Me.txCtasImp.Name = "txCtasImp"
        Me.txCtasImp.ReadOnly = True
        Me.txCtasImp.Size = New System.Drawing.Size(88, 23)
        Me.txCtasImp.TabIndex = 13
        Me.txCtasImp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbCtasImp
        '
        Me.lbCtasImp.AutoSize = True
        Me.lbCtasImp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCtasImp.Location = New System.Drawing.Point(681, 14)
        Me.lbCtasImp.Name = "lbCtasImp"
        Me.lbCtasImp.Size = New System.Drawing.Size(116, 15)
        Me.lbCtasImp.TabIndex = 12
        Me.lbCtasImp.Text = "Cuentas a importar"
        '
        'txTotCtas
        '
        Me.txTotCtas.BackColor = System.Drawing.Color.White
        Me.txTotCtas.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTotCtas.Location = New System.Drawing.Point(569, 11)
        Me.txTotCtas.MaxLength = 1
        Me.txTotCtas.Name = "txTotCtas"
        Me.txTotCtas.ReadOnly = True
        Me.txTotCtas.Size = New System.Drawing.Size(88, 23)
        Me.txTotCtas.TabIndex = 11
        Me.txTotCtas.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbTotCtas
        '
        Me.lbTotCtas.AutoSize = True
        Me.lbTotCtas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTotCtas.Location = New System.Drawing.Point(359, 14)
        Me.lbTotCtas.Name = "lbTotCtas"
        Me.lbTotCtas.Size = New System.Drawing.Size(198, 15)
        Me.lbTotCtas.TabIndex = 10
        Me.lbTotCtas.Text = "Cantidad de cuentas encontradas"
        '
        'dtPeriodo
        '
        Me.dtPeriodo.CustomFormat = "MMMM' de 'yyyy"
        Me.dtPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPeriodo.Location = New System.Drawing.Point(129, 12)
        Me.dtPeriodo.Name = "dtPeriodo"
        Me.dtPeriodo.Size = New System.Drawing.Size(184, 21)
        Me.dtPeriodo.TabIndex = 5
        Me.dtPeriodo.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(14, 14)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(109, 15)
        Me.lbPeriodo.TabIndex = 4
        Me.lbPeriodo.Text = "Período de datos :"
        '
        'grdIMP
        '
        Me.grdIMP.AllowUserToAddRows = False
        Me.grdIMP.AllowUserToDeleteRows = False
        Me.grdIMP.AllowUserToOrderColumns = True
        Me.grdIMP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdIMP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdIMP.Location = New System.Drawing.Point(12, 39)
        Me.grdIMP.MultiSelect = False
        Me.grdIMP.Name = "grdIMP"
        Me.grdIMP.Size = New System.Drawing.Size(971, 473)
        Me.grdIMP.TabIndex = 0
        '
        'frmIMP_Bal_Datos
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1010, 568)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmIMP_Bal_Datos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importar datos de la Balanza de comprobación"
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
    Friend WithEvents cmdImportar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents dtPeriodo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbPeriodo As System.Windows.Forms.Label
    Friend WithEvents txCtasImp As System.Windows.Forms.TextBox
    Friend WithEvents lbCtasImp As System.Windows.Forms.Label
    Friend WithEvents txTotCtas As System.Windows.Forms.TextBox
    Friend WithEvents lbTotCtas As System.Windows.Forms.Label
End Class

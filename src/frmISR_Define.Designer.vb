<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmISR_Define
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmISR_Define))
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkCC_MostrarTodo = New System.Windows.Forms.CheckBox()
        Me.grdCC = New System.Windows.Forms.DataGridView()
        Me.IdCta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TipoCuenta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ISR_Integra = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumCta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NomCta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Tipo_Cuenta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NivelTipoCuenta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Tipo_Determina = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ISR_Integra1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.cmdDeshacer = New System.Windows.Forms.ToolStripButton()
        Me.cmdModificar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdExpExcel = New System.Windows.Forms.ToolStripButton()
        Me.cmdPDF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel2.SuspendLayout()
        CType(Me.grdCC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Controls.Add(Me.chkCC_MostrarTodo)
        Me.Panel2.Controls.Add(Me.grdCC)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 46)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(984, 565)
        Me.Panel2.TabIndex = 0
        '
        'chkCC_MostrarTodo
        '
        Me.chkCC_MostrarTodo.AutoSize = True
        Me.chkCC_MostrarTodo.Location = New System.Drawing.Point(695, 8)
        Me.chkCC_MostrarTodo.Name = "chkCC_MostrarTodo"
        Me.chkCC_MostrarTodo.Size = New System.Drawing.Size(187, 18)
        Me.chkCC_MostrarTodo.TabIndex = 9
        Me.chkCC_MostrarTodo.Text = "Mostrar todos los tipos de cuenta"
        Me.chkCC_MostrarTodo.UseVisualStyleBackColor = True
        '
        'grdCC
        '
        Me.grdCC.AllowUserToAddRows = False
        Me.grdCC.AllowUserToDeleteRows = False
        Me.grdCC.AllowUserToOrderColumns = True
        Me.grdCC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdCC.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCC.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IdCta, Me.TipoCuenta, Me.ISR_Integra, Me.NumCta, Me.NomCta, Me.Tipo_Cuenta, Me.NivelTipoCuenta, Me.Tipo_Determina, Me.ISR_Integra1})
        Me.grdCC.Location = New System.Drawing.Point(7, 26)
        Me.grdCC.MultiSelect = False
        Me.grdCC.Name = "grdCC"
        Me.grdCC.ReadOnly = True
        Me.grdCC.RowHeadersWidth = 25
        Me.grdCC.Size = New System.Drawing.Size(971, 496)
        Me.grdCC.TabIndex = 8
        '
        'IdCta
        '
        Me.IdCta.HeaderText = "IdCta"
        Me.IdCta.Name = "IdCta"
        Me.IdCta.ReadOnly = True
        Me.IdCta.Visible = False
        '
        'TipoCuenta
        '
        Me.TipoCuenta.HeaderText = "TipoCuenta"
        Me.TipoCuenta.Name = "TipoCuenta"
        Me.TipoCuenta.ReadOnly = True
        Me.TipoCuenta.Visible = False
        '
        'ISR_Integra
        '
        Me.ISR_Integra.HeaderText = "ISR_Integra"
        Me.ISR_Integra.Name = "ISR_Integra"
        Me.ISR_Integra.ReadOnly = True
        Me.ISR_Integra.Visible = False
        '
        'NumCta
        '
        Me.NumCta.HeaderText = "Número de Cuenta"
        Me.NumCta.Name = "NumCta"
        Me.NumCta.ReadOnly = True
        Me.NumCta.Width = 120
        '
        'NomCta
        '
        Me.NomCta.HeaderText = "Nombre de Cuenta"
        Me.NomCta.Name = "NomCta"
        Me.NomCta.ReadOnly = True
        Me.NomCta.Width = 300
        '
        'Tipo_Cuenta
        '
        Me.Tipo_Cuenta.HeaderText = "Tipo de Cuenta"
        Me.Tipo_Cuenta.Name = "Tipo_Cuenta"
        Me.Tipo_Cuenta.ReadOnly = True
        '
        'NivelTipoCuenta
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NivelTipoCuenta.DefaultCellStyle = DataGridViewCellStyle1
        Me.NivelTipoCuenta.HeaderText = "Nivel Tipo Cuenta"
        Me.NivelTipoCuenta.Name = "NivelTipoCuenta"
        Me.NivelTipoCuenta.ReadOnly = True
        Me.NivelTipoCuenta.Width = 90
        '
        'Tipo_Determina
        '
        Me.Tipo_Determina.HeaderText = "Determinación de ISR"
        Me.Tipo_Determina.Name = "Tipo_Determina"
        Me.Tipo_Determina.ReadOnly = True
        Me.Tipo_Determina.Width = 150
        '
        'ISR_Integra1
        '
        Me.ISR_Integra1.HeaderText = "Determinación de ISR"
        Me.ISR_Integra1.Name = "ISR_Integra1"
        Me.ISR_Integra1.ReadOnly = True
        Me.ISR_Integra1.Width = 150
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.cmdDeshacer, Me.cmdModificar, Me.ToolStripSeparator1, Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator2, Me.cmdExpExcel, Me.cmdPDF, Me.ToolStripSeparator3, Me.cmdSalir})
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
        Me.cmdExpExcel.Size = New System.Drawing.Size(92, 43)
        Me.cmdExpExcel.Text = "Exportar a Excel"
        Me.cmdExpExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdPDF
        '
        Me.cmdPDF.Image = My.Resources.Resources.pdf_24
        Me.cmdPDF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPDF.Name = "cmdPDF"
        Me.cmdPDF.Size = New System.Drawing.Size(70, 43)
        Me.cmdPDF.Text = "Gnerar PDF"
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
        'Timer3
        '
        Me.Timer3.Interval = 1
        '
        'frmISR_Define
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(984, 611)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmISR_Define"
        Me.Text = "Definición de Conceptos ISR"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.grdCC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents grdCC As System.Windows.Forms.DataGridView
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
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdDeshacer As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdModificar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Timer3 As Timer
    Friend WithEvents chkCC_MostrarTodo As CheckBox
    Friend WithEvents IdCta As DataGridViewTextBoxColumn
    Friend WithEvents TipoCuenta As DataGridViewTextBoxColumn
    Friend WithEvents ISR_Integra As DataGridViewTextBoxColumn
    Friend WithEvents NumCta As DataGridViewTextBoxColumn
    Friend WithEvents NomCta As DataGridViewTextBoxColumn
    Friend WithEvents Tipo_Cuenta As DataGridViewTextBoxColumn
    Friend WithEvents NivelTipoCuenta As DataGridViewTextBoxColumn
    Friend WithEvents Tipo_Determina As DataGridViewTextBoxColumn
    Friend WithEvents ISR_Integra1 As DataGridViewComboBoxColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPol_Movs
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPol_Movs))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.cmdDeshacer = New System.Windows.Forms.ToolStripButton()
        Me.tsss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdCopiar = New System.Windows.Forms.ToolStripButton()
        Me.cmdPegar = New System.Windows.Forms.ToolStripButton()
        Me.cmdCortar = New System.Windows.Forms.ToolStripButton()
        Me.tsss2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panPol_Datos = New System.Windows.Forms.Panel()
        Me.chkModReferencia = New System.Windows.Forms.CheckBox()
        Me.chkMostrarTodos = New System.Windows.Forms.CheckBox()
        Me.txPoliza = New System.Windows.Forms.TextBox()
        Me.lbUUID = New System.Windows.Forms.Label()
        Me.txUUID = New System.Windows.Forms.TextBox()
        Me.lbPoliza = New System.Windows.Forms.Label()
        Me.panPol_Grd = New System.Windows.Forms.Panel()
        Me.grdPoliza = New System.Windows.Forms.DataGridView()
        Me.colIdMovPol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSeleccionar = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colNumCuenta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNomCuenta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colConcepto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDebe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHaber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.cmdSelecc_Quitar = New System.Windows.Forms.Button()
        Me.cmdSelecc_Todos = New System.Windows.Forms.Button()
        Me.ts1.SuspendLayout()
        Me.panPol_Datos.SuspendLayout()
        Me.panPol_Grd.SuspendLayout()
        CType(Me.grdPoliza, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.cmdDeshacer, Me.tsss1, Me.cmdCopiar, Me.cmdPegar, Me.cmdCortar, Me.tsss2, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(834, 46)
        Me.ts1.TabIndex = 4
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
        'tsss1
        '
        Me.tsss1.Name = "tsss1"
        Me.tsss1.Size = New System.Drawing.Size(6, 46)
        '
        'cmdCopiar
        '
        Me.cmdCopiar.Image = CType(resources.GetObject("cmdCopiar.Image"), System.Drawing.Image)
        Me.cmdCopiar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCopiar.Name = "cmdCopiar"
        Me.cmdCopiar.Size = New System.Drawing.Size(46, 43)
        Me.cmdCopiar.Text = "Copiar"
        Me.cmdCopiar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdPegar
        '
        Me.cmdPegar.Image = CType(resources.GetObject("cmdPegar.Image"), System.Drawing.Image)
        Me.cmdPegar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPegar.Name = "cmdPegar"
        Me.cmdPegar.Size = New System.Drawing.Size(41, 43)
        Me.cmdPegar.Text = "Pegar"
        Me.cmdPegar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdCortar
        '
        Me.cmdCortar.Image = CType(resources.GetObject("cmdCortar.Image"), System.Drawing.Image)
        Me.cmdCortar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCortar.Name = "cmdCortar"
        Me.cmdCortar.Size = New System.Drawing.Size(44, 43)
        Me.cmdCortar.Text = "Cortar"
        Me.cmdCortar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsss2
        '
        Me.tsss2.Name = "tsss2"
        Me.tsss2.Size = New System.Drawing.Size(6, 46)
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
        'panPol_Datos
        '
        Me.panPol_Datos.BackColor = System.Drawing.Color.White
        Me.panPol_Datos.Controls.Add(Me.chkModReferencia)
        Me.panPol_Datos.Controls.Add(Me.chkMostrarTodos)
        Me.panPol_Datos.Controls.Add(Me.txPoliza)
        Me.panPol_Datos.Controls.Add(Me.lbUUID)
        Me.panPol_Datos.Controls.Add(Me.txUUID)
        Me.panPol_Datos.Controls.Add(Me.lbPoliza)
        Me.panPol_Datos.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPol_Datos.Location = New System.Drawing.Point(0, 46)
        Me.panPol_Datos.Name = "panPol_Datos"
        Me.panPol_Datos.Size = New System.Drawing.Size(834, 38)
        Me.panPol_Datos.TabIndex = 0
        '
        'chkModReferencia
        '
        Me.chkModReferencia.AutoSize = True
        Me.chkModReferencia.Checked = True
        Me.chkModReferencia.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkModReferencia.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkModReferencia.ForeColor = System.Drawing.Color.Navy
        Me.chkModReferencia.Location = New System.Drawing.Point(834, 18)
        Me.chkModReferencia.Name = "chkModReferencia"
        Me.chkModReferencia.Size = New System.Drawing.Size(180, 18)
        Me.chkModReferencia.TabIndex = 13
        Me.chkModReferencia.Text = "Ordenar movimientos por Fecha"
        Me.chkModReferencia.UseVisualStyleBackColor = True
        '
        'chkMostrarTodos
        '
        Me.chkMostrarTodos.AutoSize = True
        Me.chkMostrarTodos.Location = New System.Drawing.Point(834, 2)
        Me.chkMostrarTodos.Name = "chkMostrarTodos"
        Me.chkMostrarTodos.Size = New System.Drawing.Size(167, 17)
        Me.chkMostrarTodos.TabIndex = 12
        Me.chkMostrarTodos.Text = "Mostrar todos los movimientos"
        Me.chkMostrarTodos.UseVisualStyleBackColor = True
        '
        'txPoliza
        '
        Me.txPoliza.BackColor = System.Drawing.Color.White
        Me.txPoliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPoliza.Location = New System.Drawing.Point(54, 7)
        Me.txPoliza.MaxLength = 20
        Me.txPoliza.Name = "txPoliza"
        Me.txPoliza.Size = New System.Drawing.Size(347, 21)
        Me.txPoliza.TabIndex = 6
        Me.txPoliza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbUUID
        '
        Me.lbUUID.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbUUID.Location = New System.Drawing.Point(420, 9)
        Me.lbUUID.Name = "lbUUID"
        Me.lbUUID.Size = New System.Drawing.Size(111, 15)
        Me.lbUUID.TabIndex = 10
        Me.lbUUID.Text = "Folio Fiscal / UUID"
        Me.lbUUID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txUUID
        '
        Me.txUUID.BackColor = System.Drawing.Color.White
        Me.txUUID.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txUUID.Location = New System.Drawing.Point(537, 7)
        Me.txUUID.MaxLength = 100
        Me.txUUID.Name = "txUUID"
        Me.txUUID.ReadOnly = True
        Me.txUUID.Size = New System.Drawing.Size(291, 20)
        Me.txUUID.TabIndex = 11
        Me.txUUID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbPoliza
        '
        Me.lbPoliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPoliza.Location = New System.Drawing.Point(10, 9)
        Me.lbPoliza.Name = "lbPoliza"
        Me.lbPoliza.Size = New System.Drawing.Size(50, 15)
        Me.lbPoliza.TabIndex = 4
        Me.lbPoliza.Text = "Póliza"
        Me.lbPoliza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panPol_Grd
        '
        Me.panPol_Grd.Controls.Add(Me.grdPoliza)
        Me.panPol_Grd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panPol_Grd.Location = New System.Drawing.Point(0, 84)
        Me.panPol_Grd.Name = "panPol_Grd"
        Me.panPol_Grd.Size = New System.Drawing.Size(834, 377)
        Me.panPol_Grd.TabIndex = 1
        '
        'grdPoliza
        '
        Me.grdPoliza.AllowUserToOrderColumns = True
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.grdPoliza.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdPoliza.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdPoliza.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdPoliza.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIdMovPol, Me.colSeleccionar, Me.colNumCuenta, Me.colNomCuenta, Me.colConcepto, Me.colDebe, Me.colHaber})
        Me.grdPoliza.Location = New System.Drawing.Point(10, 3)
        Me.grdPoliza.MultiSelect = False
        Me.grdPoliza.Name = "grdPoliza"
        Me.grdPoliza.RowHeadersWidth = 25
        Me.grdPoliza.Size = New System.Drawing.Size(818, 364)
        Me.grdPoliza.TabIndex = 0
        '
        'colIdMovPol
        '
        DataGridViewCellStyle3.Format = "N2"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.colIdMovPol.DefaultCellStyle = DataGridViewCellStyle3
        Me.colIdMovPol.HeaderText = "IdMovPol"
        Me.colIdMovPol.Name = "colIdMovPol"
        Me.colIdMovPol.ReadOnly = True
        Me.colIdMovPol.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colIdMovPol.Visible = False
        '
        'colSeleccionar
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.NullValue = False
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.colSeleccionar.DefaultCellStyle = DataGridViewCellStyle4
        Me.colSeleccionar.HeaderText = "Seleccionar"
        Me.colSeleccionar.Name = "colSeleccionar"
        Me.colSeleccionar.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colSeleccionar.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colSeleccionar.Width = 70
        '
        'colNumCuenta
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.colNumCuenta.DefaultCellStyle = DataGridViewCellStyle5
        Me.colNumCuenta.HeaderText = "Número de Cuenta"
        Me.colNumCuenta.MinimumWidth = 50
        Me.colNumCuenta.Name = "colNumCuenta"
        Me.colNumCuenta.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colNumCuenta.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colNumCuenta.Width = 110
        '
        'colNomCuenta
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.Black
        Me.colNomCuenta.DefaultCellStyle = DataGridViewCellStyle6
        Me.colNomCuenta.HeaderText = "Nombre de la Cuenta"
        Me.colNomCuenta.MinimumWidth = 100
        Me.colNomCuenta.Name = "colNomCuenta"
        Me.colNomCuenta.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colNomCuenta.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colNomCuenta.Width = 170
        '
        'colConcepto
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        Me.colConcepto.DefaultCellStyle = DataGridViewCellStyle7
        Me.colConcepto.HeaderText = "Concepto / Referencia"
        Me.colConcepto.MaxInputLength = 250
        Me.colConcepto.MinimumWidth = 50
        Me.colConcepto.Name = "colConcepto"
        Me.colConcepto.Width = 200
        '
        'colDebe
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle8.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle8.Format = "N2"
        DataGridViewCellStyle8.NullValue = Nothing
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.Color.Black
        Me.colDebe.DefaultCellStyle = DataGridViewCellStyle8
        Me.colDebe.HeaderText = "Debe"
        Me.colDebe.MaxInputLength = 250
        Me.colDebe.MinimumWidth = 50
        Me.colDebe.Name = "colDebe"
        Me.colDebe.ToolTipText = "Registro de las Cuentas Deudoras"
        Me.colDebe.Width = 90
        '
        'colHaber
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle9.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle9.Format = "N2"
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.Color.Black
        Me.colHaber.DefaultCellStyle = DataGridViewCellStyle9
        Me.colHaber.HeaderText = "Haber"
        Me.colHaber.MaxInputLength = 250
        Me.colHaber.MinimumWidth = 50
        Me.colHaber.Name = "colHaber"
        Me.colHaber.ToolTipText = "Registro de las cuentas acreedoras"
        Me.colHaber.Width = 90
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'Timer2
        '
        Me.Timer2.Interval = 1
        '
        'Timer3
        '
        Me.Timer3.Interval = 1
        '
        'Timer4
        '
        Me.Timer4.Interval = 1
        '
        'cmdSelecc_Quitar
        '
        Me.cmdSelecc_Quitar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSelecc_Quitar.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelecc_Quitar.Location = New System.Drawing.Point(662, 23)
        Me.cmdSelecc_Quitar.Name = "cmdSelecc_Quitar"
        Me.cmdSelecc_Quitar.Size = New System.Drawing.Size(110, 22)
        Me.cmdSelecc_Quitar.TabIndex = 20
        Me.cmdSelecc_Quitar.Text = "Quitar Selección"
        Me.cmdSelecc_Quitar.UseVisualStyleBackColor = False
        '
        'cmdSelecc_Todos
        '
        Me.cmdSelecc_Todos.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdSelecc_Todos.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelecc_Todos.Location = New System.Drawing.Point(662, 1)
        Me.cmdSelecc_Todos.Name = "cmdSelecc_Todos"
        Me.cmdSelecc_Todos.Size = New System.Drawing.Size(110, 22)
        Me.cmdSelecc_Todos.TabIndex = 19
        Me.cmdSelecc_Todos.Text = "Seleccionar Todos"
        Me.cmdSelecc_Todos.UseVisualStyleBackColor = False
        '
        'frmPol_Movs
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(834, 461)
        Me.Controls.Add(Me.cmdSelecc_Quitar)
        Me.Controls.Add(Me.cmdSelecc_Todos)
        Me.Controls.Add(Me.panPol_Grd)
        Me.Controls.Add(Me.panPol_Datos)
        Me.Controls.Add(Me.ts1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(780, 500)
        Me.Name = "frmPol_Movs"
        Me.Text = "Póliza"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.panPol_Datos.ResumeLayout(False)
        Me.panPol_Datos.PerformLayout()
        Me.panPol_Grd.ResumeLayout(False)
        CType(Me.grdPoliza, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdCopiar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPegar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdCortar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents panPol_Datos As System.Windows.Forms.Panel
    Friend WithEvents lbPoliza As System.Windows.Forms.Label
    Friend WithEvents panPol_Grd As System.Windows.Forms.Panel
    Friend WithEvents grdPoliza As System.Windows.Forms.DataGridView
    Friend WithEvents cmdGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txPoliza As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents cmdDeshacer As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbUUID As System.Windows.Forms.Label
    Friend WithEvents txUUID As System.Windows.Forms.TextBox
    Friend WithEvents colIdMovPol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSeleccionar As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colNumCuenta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNomCuenta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colConcepto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDebe As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHaber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdSelecc_Quitar As System.Windows.Forms.Button
    Friend WithEvents cmdSelecc_Todos As System.Windows.Forms.Button
    Friend WithEvents chkMostrarTodos As System.Windows.Forms.CheckBox
    Friend WithEvents chkModReferencia As System.Windows.Forms.CheckBox
End Class

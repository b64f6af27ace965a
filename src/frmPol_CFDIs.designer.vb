<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPol_CFDIs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPol_CFDIs))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.TSSS1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnVerCFDI = New System.Windows.Forms.ToolStripButton()
        Me.btnXML = New System.Windows.Forms.ToolStripButton()
        Me.cmdCFDI_Agregar = New System.Windows.Forms.ToolStripButton()
        Me.tsssss2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdCopiar = New System.Windows.Forms.ToolStripButton()
        Me.tsss3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdExpExcel = New System.Windows.Forms.ToolStripButton()
        Me.cmdPDF = New System.Windows.Forms.ToolStripButton()
        Me.tsss4 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panGrd = New System.Windows.Forms.Panel()
        Me.lbPoliza = New System.Windows.Forms.Label()
        Me.txPoliza = New System.Windows.Forms.TextBox()
        Me.grdCFDIs = New System.Windows.Forms.DataGridView()
        Me.colMovs = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colTipoCFDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmisor_RFC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmisor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colReceptor_RFC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colReceptor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMonto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMoneda = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEliminar = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.tmr1 = New System.Windows.Forms.Timer(Me.components)
        Me.ts1.SuspendLayout()
        Me.panGrd.SuspendLayout()
        CType(Me.grdCFDIs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.TSSS1, Me.btnVerCFDI, Me.btnXML, Me.cmdCFDI_Agregar, Me.tsssss2, Me.cmdCopiar, Me.tsss3, Me.cmdExpExcel, Me.cmdPDF, Me.tsss4, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(784, 46)
        Me.ts1.TabIndex = 5
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdMov_Primero
        '
        Me.cmdMov_Primero.Image = My.Resources.Primero
        Me.cmdMov_Primero.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Primero.Name = "cmdMov_Primero"
        Me.cmdMov_Primero.Size = New System.Drawing.Size(55, 43)
        Me.cmdMov_Primero.Text = " Primera"
        Me.cmdMov_Primero.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Primero.ToolTipText = "Ir primer concepto"
        '
        'cmdMov_Anterior
        '
        Me.cmdMov_Anterior.Image = My.Resources.Anterior
        Me.cmdMov_Anterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Anterior.Name = "cmdMov_Anterior"
        Me.cmdMov_Anterior.Size = New System.Drawing.Size(60, 43)
        Me.cmdMov_Anterior.Text = " Anterior "
        Me.cmdMov_Anterior.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Anterior.ToolTipText = "Ir concepto anterior"
        '
        'cmdMov_Siguiente
        '
        Me.cmdMov_Siguiente.Image = My.Resources.Siguiente
        Me.cmdMov_Siguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Siguiente.Name = "cmdMov_Siguiente"
        Me.cmdMov_Siguiente.Size = New System.Drawing.Size(60, 43)
        Me.cmdMov_Siguiente.Text = "Siguiente"
        Me.cmdMov_Siguiente.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Siguiente.ToolTipText = "Ir movimiento siguiente"
        '
        'cmdMov_Ultimo
        '
        Me.cmdMov_Ultimo.Image = My.Resources.Ultimo
        Me.cmdMov_Ultimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Ultimo.Name = "cmdMov_Ultimo"
        Me.cmdMov_Ultimo.Size = New System.Drawing.Size(46, 43)
        Me.cmdMov_Ultimo.Text = "Última"
        Me.cmdMov_Ultimo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdMov_Ultimo.ToolTipText = "Ir ultimo movimiento"
        '
        'TSSS1
        '
        Me.TSSS1.Name = "TSSS1"
        Me.TSSS1.Size = New System.Drawing.Size(6, 46)
        '
        'btnVerCFDI
        '
        Me.btnVerCFDI.Image = My.Resources.cfdi_ver
        Me.btnVerCFDI.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnVerCFDI.Name = "btnVerCFDI"
        Me.btnVerCFDI.Size = New System.Drawing.Size(55, 43)
        Me.btnVerCFDI.Text = "Ver CFDI"
        Me.btnVerCFDI.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnVerCFDI.ToolTipText = "Ver datos del CFDI"
        '
        'btnXML
        '
        Me.btnXML.Image = My.Resources.xml
        Me.btnXML.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnXML.Name = "btnXML"
        Me.btnXML.Size = New System.Drawing.Size(64, 43)
        Me.btnXML.Text = "Abrir XML"
        Me.btnXML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnXML.ToolTipText = "Ver datos del CFDI"
        '
        'cmdCFDI_Agregar
        '
        Me.cmdCFDI_Agregar.Image = My.Resources.Nuevo_24
        Me.cmdCFDI_Agregar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCFDI_Agregar.Name = "cmdCFDI_Agregar"
        Me.cmdCFDI_Agregar.Size = New System.Drawing.Size(81, 43)
        Me.cmdCFDI_Agregar.Text = "Agregar CFDI"
        Me.cmdCFDI_Agregar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsssss2
        '
        Me.tsssss2.Name = "tsssss2"
        Me.tsssss2.Size = New System.Drawing.Size(6, 46)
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
        'tsss3
        '
        Me.tsss3.Name = "tsss3"
        Me.tsss3.Size = New System.Drawing.Size(6, 46)
        '
        'cmdExpExcel
        '
        Me.cmdExpExcel.Image = My.Resources.excel_16
        Me.cmdExpExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdExpExcel.Name = "cmdExpExcel"
        Me.cmdExpExcel.Size = New System.Drawing.Size(92, 43)
        Me.cmdExpExcel.Text = "Exportar a Excel"
        Me.cmdExpExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdPDF
        '
        Me.cmdPDF.Image = My.Resources.pdf_24
        Me.cmdPDF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPDF.Name = "cmdPDF"
        Me.cmdPDF.Size = New System.Drawing.Size(76, 43)
        Me.cmdPDF.Text = "Generar PDF"
        Me.cmdPDF.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdPDF.Visible = False
        '
        'tsss4
        '
        Me.tsss4.Name = "tsss4"
        Me.tsss4.Size = New System.Drawing.Size(6, 46)
        '
        'cmdSalir
        '
        Me.cmdSalir.Image = My.Resources.Salir
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(51, 43)
        Me.cmdSalir.Text = "   Salir   "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'panGrd
        '
        Me.panGrd.Controls.Add(Me.lbPoliza)
        Me.panGrd.Controls.Add(Me.txPoliza)
        Me.panGrd.Controls.Add(Me.grdCFDIs)
        Me.panGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panGrd.Location = New System.Drawing.Point(0, 46)
        Me.panGrd.Name = "panGrd"
        Me.panGrd.Size = New System.Drawing.Size(784, 515)
        Me.panGrd.TabIndex = 13
        '
        'lbPoliza
        '
        Me.lbPoliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPoliza.Location = New System.Drawing.Point(11, 14)
        Me.lbPoliza.Name = "lbPoliza"
        Me.lbPoliza.Size = New System.Drawing.Size(50, 15)
        Me.lbPoliza.TabIndex = 14
        Me.lbPoliza.Text = "Póliza"
        Me.lbPoliza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txPoliza
        '
        Me.txPoliza.BackColor = System.Drawing.Color.AliceBlue
        Me.txPoliza.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txPoliza.Location = New System.Drawing.Point(61, 12)
        Me.txPoliza.MaxLength = 100
        Me.txPoliza.Name = "txPoliza"
        Me.txPoliza.ReadOnly = True
        Me.txPoliza.Size = New System.Drawing.Size(360, 23)
        Me.txPoliza.TabIndex = 15
        '
        'grdCFDIs
        '
        Me.grdCFDIs.AllowUserToAddRows = False
        Me.grdCFDIs.AllowUserToDeleteRows = False
        Me.grdCFDIs.AllowUserToOrderColumns = True
        Me.grdCFDIs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdCFDIs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCFDIs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colMovs, Me.colTipoCFDI, Me.colUUID, Me.colEmisor_RFC, Me.colEmisor, Me.colReceptor_RFC, Me.colReceptor, Me.colMonto, Me.colMoneda, Me.colEliminar})
        Me.grdCFDIs.Location = New System.Drawing.Point(11, 41)
        Me.grdCFDIs.MultiSelect = False
        Me.grdCFDIs.Name = "grdCFDIs"
        Me.grdCFDIs.RowHeadersWidth = 25
        Me.grdCFDIs.Size = New System.Drawing.Size(762, 462)
        Me.grdCFDIs.TabIndex = 13
        '
        'colMovs
        '
        Me.colMovs.FillWeight = 40.0!
        Me.colMovs.HeaderText = "Movs."
        Me.colMovs.Image = CType(resources.GetObject("colMovs.Image"), System.Drawing.Image)
        Me.colMovs.Name = "colMovs"
        Me.colMovs.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colMovs.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colMovs.Width = 40
        '
        'colTipoCFDI
        '
        Me.colTipoCFDI.HeaderText = "Tipo de CFDI"
        Me.colTipoCFDI.MinimumWidth = 100
        Me.colTipoCFDI.Name = "colTipoCFDI"
        Me.colTipoCFDI.ReadOnly = True
        Me.colTipoCFDI.Width = 120
        '
        'colUUID
        '
        Me.colUUID.HeaderText = "Folio Fiscal / UUID"
        Me.colUUID.MinimumWidth = 200
        Me.colUUID.Name = "colUUID"
        Me.colUUID.ReadOnly = True
        Me.colUUID.Width = 235
        '
        'colEmisor_RFC
        '
        Me.colEmisor_RFC.HeaderText = "RFC Emisor"
        Me.colEmisor_RFC.MinimumWidth = 90
        Me.colEmisor_RFC.Name = "colEmisor_RFC"
        Me.colEmisor_RFC.ReadOnly = True
        Me.colEmisor_RFC.Width = 95
        '
        'colEmisor
        '
        Me.colEmisor.HeaderText = "Emisor"
        Me.colEmisor.MinimumWidth = 150
        Me.colEmisor.Name = "colEmisor"
        Me.colEmisor.ReadOnly = True
        Me.colEmisor.Width = 180
        '
        'colReceptor_RFC
        '
        Me.colReceptor_RFC.HeaderText = "RFC Receptor"
        Me.colReceptor_RFC.MinimumWidth = 90
        Me.colReceptor_RFC.Name = "colReceptor_RFC"
        Me.colReceptor_RFC.ReadOnly = True
        Me.colReceptor_RFC.Width = 95
        '
        'colReceptor
        '
        Me.colReceptor.HeaderText = "Receptor"
        Me.colReceptor.MinimumWidth = 150
        Me.colReceptor.Name = "colReceptor"
        Me.colReceptor.ReadOnly = True
        Me.colReceptor.Width = 180
        '
        'colMonto
        '
        Me.colMonto.HeaderText = "Monto"
        Me.colMonto.MinimumWidth = 60
        Me.colMonto.Name = "colMonto"
        Me.colMonto.ReadOnly = True
        Me.colMonto.Width = 75
        '
        'colMoneda
        '
        Me.colMoneda.HeaderText = "Moneda"
        Me.colMoneda.MinimumWidth = 30
        Me.colMoneda.Name = "colMoneda"
        Me.colMoneda.ReadOnly = True
        Me.colMoneda.Width = 150
        '
        'colEliminar
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.NullValue = CType(resources.GetObject("DataGridViewCellStyle1.NullValue"), Object)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Transparent
        Me.colEliminar.DefaultCellStyle = DataGridViewCellStyle2
        Me.colEliminar.HeaderText = "Eliminar"
        Me.colEliminar.Image = My.Resources.Borrar_16
        Me.colEliminar.Name = "colEliminar"
        Me.colEliminar.Width = 60
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.FillWeight = 40.0!
        Me.DataGridViewImageColumn1.HeaderText = "Movs."
        Me.DataGridViewImageColumn1.Image = CType(resources.GetObject("DataGridViewImageColumn1.Image"), System.Drawing.Image)
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewImageColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewImageColumn1.Width = 40
        '
        'tmr1
        '
        Me.tmr1.Interval = 1
        '
        'frmPol_CFDIs
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.panGrd)
        Me.Controls.Add(Me.ts1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPol_CFDIs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CFDIs ultilizados en la Póliza"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.panGrd.ResumeLayout(False)
        Me.panGrd.PerformLayout()
        CType(Me.grdCFDIs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsssss2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdCopiar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdExpExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPDF As System.Windows.Forms.ToolStripButton
    Friend WithEvents panGrd As System.Windows.Forms.Panel
    Friend WithEvents lbPoliza As System.Windows.Forms.Label
    Friend WithEvents txPoliza As System.Windows.Forms.TextBox
    Friend WithEvents grdCFDIs As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents cmdCFDI_Agregar As System.Windows.Forms.ToolStripButton
    Friend WithEvents colMovs As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colTipoCFDI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEmisor_RFC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEmisor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colReceptor_RFC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colReceptor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMonto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMoneda As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEliminar As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents tmr1 As System.Windows.Forms.Timer
    Friend WithEvents TSSS1 As ToolStripSeparator
    Friend WithEvents btnVerCFDI As ToolStripButton
    Friend WithEvents btnXML As ToolStripButton
End Class

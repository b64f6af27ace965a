<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPol_XML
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
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPol_XML))
        Me.panXML = New System.Windows.Forms.Panel()
        Me.chkTimbradoCont = New System.Windows.Forms.CheckBox()
        Me.panPol_Grd = New System.Windows.Forms.Panel()
        Me.panCompl = New System.Windows.Forms.Panel()
        Me.lbCompl = New System.Windows.Forms.Label()
        Me.grdCompl = New System.Windows.Forms.DataGridView()
        Me.colIdCompl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTipoCompl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComplSerie = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNomTipoCompl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComplNumDoc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComplRFC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComplBenif = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComplFecha = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComplMonto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComplMoneda = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComplTipCamb = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBanEmisNal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBanEmisExt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCtaOri = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBancoDestNal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBancoDestExt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCtaDest = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lbMovimientos = New System.Windows.Forms.Label()
        Me.grdPoliza = New System.Windows.Forms.DataGridView()
        Me.colIdMovPol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNumCuenta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNomCuenta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colConcepto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDebe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHaber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txNumOrden = New System.Windows.Forms.TextBox()
        Me.lbNumOrden = New System.Windows.Forms.Label()
        Me.txNumTramite = New System.Windows.Forms.TextBox()
        Me.cbTipoSol = New System.Windows.Forms.ComboBox()
        Me.lbNumTramite = New System.Windows.Forms.Label()
        Me.lbTipoSol = New System.Windows.Forms.Label()
        Me.cbMostrar = New System.Windows.Forms.ComboBox()
        Me.lbMostrar = New System.Windows.Forms.Label()
        Me.txTotCtas = New System.Windows.Forms.TextBox()
        Me.lbTotCtas = New System.Windows.Forms.Label()
        Me.txEM_RFC = New System.Windows.Forms.TextBox()
        Me.lbEM_RFC = New System.Windows.Forms.Label()
        Me.grdXML = New System.Windows.Forms.DataGridView()
        Me.dtPeriodo = New System.Windows.Forms.DateTimePicker()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdMovPoliza = New System.Windows.Forms.ToolStripButton()
        Me.cmdCompl = New System.Windows.Forms.ToolStripButton()
        Me.cmdXML = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panXML.SuspendLayout()
        Me.panPol_Grd.SuspendLayout()
        Me.panCompl.SuspendLayout()
        CType(Me.grdCompl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdPoliza, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdXML, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts1.SuspendLayout()
        Me.SuspendLayout()
        '
        'panXML
        '
        Me.panXML.AutoSize = True
        Me.panXML.Controls.Add(Me.chkTimbradoCont)
        Me.panXML.Controls.Add(Me.panPol_Grd)
        Me.panXML.Controls.Add(Me.txNumOrden)
        Me.panXML.Controls.Add(Me.lbNumOrden)
        Me.panXML.Controls.Add(Me.txNumTramite)
        Me.panXML.Controls.Add(Me.cbTipoSol)
        Me.panXML.Controls.Add(Me.lbNumTramite)
        Me.panXML.Controls.Add(Me.lbTipoSol)
        Me.panXML.Controls.Add(Me.cbMostrar)
        Me.panXML.Controls.Add(Me.lbMostrar)
        Me.panXML.Controls.Add(Me.txTotCtas)
        Me.panXML.Controls.Add(Me.lbTotCtas)
        Me.panXML.Controls.Add(Me.txEM_RFC)
        Me.panXML.Controls.Add(Me.lbEM_RFC)
        Me.panXML.Controls.Add(Me.grdXML)
        Me.panXML.Controls.Add(Me.dtPeriodo)
        Me.panXML.Controls.Add(Me.lbPeriodo)
        Me.panXML.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panXML.Location = New System.Drawing.Point(0, 46)
        Me.panXML.Name = "panXML"
        Me.panXML.Size = New System.Drawing.Size(984, 558)
        Me.panXML.TabIndex = 3
        '
        'chkTimbradoCont
        '
        Me.chkTimbradoCont.AutoSize = True
        Me.chkTimbradoCont.Location = New System.Drawing.Point(960, 13)
        Me.chkTimbradoCont.Name = "chkTimbradoCont"
        Me.chkTimbradoCont.Size = New System.Drawing.Size(207, 18)
        Me.chkTimbradoCont.TabIndex = 18
        Me.chkTimbradoCont.Tag = "TimbradoContabilidad"
        Me.chkTimbradoCont.Text = " Timbrado de las Pólizas en el Período"
        Me.chkTimbradoCont.UseVisualStyleBackColor = True
        '
        'panPol_Grd
        '
        Me.panPol_Grd.BackColor = System.Drawing.Color.Gainsboro
        Me.panPol_Grd.Controls.Add(Me.panCompl)
        Me.panPol_Grd.Controls.Add(Me.lbMovimientos)
        Me.panPol_Grd.Controls.Add(Me.grdPoliza)
        Me.panPol_Grd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panPol_Grd.Location = New System.Drawing.Point(0, 358)
        Me.panPol_Grd.Name = "panPol_Grd"
        Me.panPol_Grd.Size = New System.Drawing.Size(984, 200)
        Me.panPol_Grd.TabIndex = 17
        '
        'panCompl
        '
        Me.panCompl.BackColor = System.Drawing.Color.Gainsboro
        Me.panCompl.Controls.Add(Me.lbCompl)
        Me.panCompl.Controls.Add(Me.grdCompl)
        Me.panCompl.Location = New System.Drawing.Point(477, 3)
        Me.panCompl.Name = "panCompl"
        Me.panCompl.Size = New System.Drawing.Size(984, 200)
        Me.panCompl.TabIndex = 20
        '
        'lbCompl
        '
        Me.lbCompl.AutoSize = True
        Me.lbCompl.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCompl.Location = New System.Drawing.Point(12, 3)
        Me.lbCompl.Name = "lbCompl"
        Me.lbCompl.Size = New System.Drawing.Size(160, 15)
        Me.lbCompl.TabIndex = 9
        Me.lbCompl.Text = "Complementos de la Póliza"
        '
        'grdCompl
        '
        Me.grdCompl.AllowUserToAddRows = False
        Me.grdCompl.AllowUserToDeleteRows = False
        DataGridViewCellStyle26.BackColor = System.Drawing.Color.AliceBlue
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle26.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle26.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.Color.Black
        Me.grdCompl.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle26
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle27.BackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle27.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdCompl.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle27
        Me.grdCompl.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCompl.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIdCompl, Me.colTipoCompl, Me.colComplSerie, Me.colNomTipoCompl, Me.colComplNumDoc, Me.colComplRFC, Me.colComplBenif, Me.colComplFecha, Me.colComplMonto, Me.colComplMoneda, Me.colComplTipCamb, Me.colBanEmisNal, Me.colBanEmisExt, Me.colCtaOri, Me.colBancoDestNal, Me.colBancoDestExt, Me.colCtaDest})
        Me.grdCompl.Location = New System.Drawing.Point(10, 21)
        Me.grdCompl.MultiSelect = False
        Me.grdCompl.Name = "grdCompl"
        Me.grdCompl.ReadOnly = True
        Me.grdCompl.Size = New System.Drawing.Size(962, 172)
        Me.grdCompl.TabIndex = 0
        '
        'colIdCompl
        '
        Me.colIdCompl.HeaderText = "IdCompl"
        Me.colIdCompl.Name = "colIdCompl"
        Me.colIdCompl.ReadOnly = True
        Me.colIdCompl.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colIdCompl.Visible = False
        '
        'colTipoCompl
        '
        Me.colTipoCompl.HeaderText = "TipoCompl"
        Me.colTipoCompl.Name = "colTipoCompl"
        Me.colTipoCompl.ReadOnly = True
        Me.colTipoCompl.Visible = False
        '
        'colComplSerie
        '
        Me.colComplSerie.HeaderText = "ComplSerie"
        Me.colComplSerie.Name = "colComplSerie"
        Me.colComplSerie.ReadOnly = True
        Me.colComplSerie.Visible = False
        '
        'colNomTipoCompl
        '
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colNomTipoCompl.DefaultCellStyle = DataGridViewCellStyle23
        Me.colNomTipoCompl.HeaderText = "Tipo de Complemento"
        Me.colNomTipoCompl.MinimumWidth = 50
        Me.colNomTipoCompl.Name = "colNomTipoCompl"
        Me.colNomTipoCompl.ReadOnly = True
        Me.colNomTipoCompl.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colNomTipoCompl.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colNomTipoCompl.Width = 180
        '
        'colComplNumDoc
        '
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colComplNumDoc.DefaultCellStyle = DataGridViewCellStyle24
        Me.colComplNumDoc.HeaderText = "Número de Documento"
        Me.colComplNumDoc.MinimumWidth = 100
        Me.colComplNumDoc.Name = "colComplNumDoc"
        Me.colComplNumDoc.ReadOnly = True
        Me.colComplNumDoc.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colComplNumDoc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colComplNumDoc.Width = 220
        '
        'colComplRFC
        '
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colComplRFC.DefaultCellStyle = DataGridViewCellStyle25
        Me.colComplRFC.HeaderText = "RFC"
        Me.colComplRFC.MaxInputLength = 250
        Me.colComplRFC.MinimumWidth = 50
        Me.colComplRFC.Name = "colComplRFC"
        Me.colComplRFC.ReadOnly = True
        Me.colComplRFC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colComplBenif
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colComplBenif.DefaultCellStyle = DataGridViewCellStyle14
        Me.colComplBenif.HeaderText = "Nombre"
        Me.colComplBenif.Name = "colComplBenif"
        Me.colComplBenif.ReadOnly = True
        Me.colComplBenif.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colComplBenif.Width = 150
        '
        'colComplFecha
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle15.Format = "dd/MMM/yyyy"
        DataGridViewCellStyle15.NullValue = "-"
        Me.colComplFecha.DefaultCellStyle = DataGridViewCellStyle15
        Me.colComplFecha.HeaderText = "Fecha"
        Me.colComplFecha.Name = "colComplFecha"
        Me.colComplFecha.ReadOnly = True
        Me.colComplFecha.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colComplMonto
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.Format = "N2"
        Me.colComplMonto.DefaultCellStyle = DataGridViewCellStyle16
        Me.colComplMonto.HeaderText = "Monto Total"
        Me.colComplMonto.MaxInputLength = 250
        Me.colComplMonto.MinimumWidth = 50
        Me.colComplMonto.Name = "colComplMonto"
        Me.colComplMonto.ReadOnly = True
        Me.colComplMonto.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colComplMonto.Width = 90
        '
        'colComplMoneda
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colComplMoneda.DefaultCellStyle = DataGridViewCellStyle17
        Me.colComplMoneda.HeaderText = "Moneda"
        Me.colComplMoneda.MaxInputLength = 250
        Me.colComplMoneda.MinimumWidth = 50
        Me.colComplMoneda.Name = "colComplMoneda"
        Me.colComplMoneda.ReadOnly = True
        Me.colComplMoneda.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colComplMoneda.Width = 90
        '
        'colComplTipCamb
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Format = "N2"
        Me.colComplTipCamb.DefaultCellStyle = DataGridViewCellStyle18
        Me.colComplTipCamb.HeaderText = "Tipo de Cambio"
        Me.colComplTipCamb.MinimumWidth = 20
        Me.colComplTipCamb.Name = "colComplTipCamb"
        Me.colComplTipCamb.ReadOnly = True
        Me.colComplTipCamb.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colComplTipCamb.Width = 80
        '
        'colBanEmisNal
        '
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colBanEmisNal.DefaultCellStyle = DataGridViewCellStyle19
        Me.colBanEmisNal.HeaderText = "Banco Emisor Nacional"
        Me.colBanEmisNal.Name = "colBanEmisNal"
        Me.colBanEmisNal.ReadOnly = True
        Me.colBanEmisNal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colBanEmisExt
        '
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colBanEmisExt.DefaultCellStyle = DataGridViewCellStyle20
        Me.colBanEmisExt.HeaderText = "Banco Emisor Extranjero"
        Me.colBanEmisExt.Name = "colBanEmisExt"
        Me.colBanEmisExt.ReadOnly = True
        Me.colBanEmisExt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colCtaOri
        '
        Me.colCtaOri.HeaderText = "Cuenta de Origen"
        Me.colCtaOri.Name = "colCtaOri"
        Me.colCtaOri.ReadOnly = True
        Me.colCtaOri.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colBancoDestNal
        '
        Me.colBancoDestNal.HeaderText = "Banco Destino Nacional"
        Me.colBancoDestNal.Name = "colBancoDestNal"
        Me.colBancoDestNal.ReadOnly = True
        Me.colBancoDestNal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colBancoDestExt
        '
        Me.colBancoDestExt.HeaderText = "Banco Destino Extranjero"
        Me.colBancoDestExt.Name = "colBancoDestExt"
        Me.colBancoDestExt.ReadOnly = True
        Me.colBancoDestExt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colCtaDest
        '
        Me.colCtaDest.HeaderText = "Cuenta Destino"
        Me.colCtaDest.Name = "colCtaDest"
        Me.colCtaDest.ReadOnly = True
        Me.colCtaDest.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lbMovimientos
        '
        Me.lbMovimientos.AutoSize = True
        Me.lbMovimientos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMovimientos.Location = New System.Drawing.Point(12, 3)
        Me.lbMovimientos.Name = "lbMovimientos"
        Me.lbMovimientos.Size = New System.Drawing.Size(146, 15)
        Me.lbMovimientos.TabIndex = 9
        Me.lbMovimientos.Text = "Movimientos de la Póliza"
        '
        'grdPoliza
        '
        Me.grdPoliza.AllowUserToOrderColumns = True
        DataGridViewCellStyle28.BackColor = System.Drawing.Color.AliceBlue
        DataGridViewCellStyle28.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle28.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle28.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle28.SelectionForeColor = System.Drawing.Color.Black
        Me.grdPoliza.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle28
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.Silver
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdPoliza.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.grdPoliza.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdPoliza.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIdMovPol, Me.colNumCuenta, Me.colNomCuenta, Me.colConcepto, Me.colDebe, Me.colHaber})
        Me.grdPoliza.Location = New System.Drawing.Point(10, 21)
        Me.grdPoliza.MultiSelect = False
        Me.grdPoliza.Name = "grdPoliza"
        Me.grdPoliza.Size = New System.Drawing.Size(962, 172)
        Me.grdPoliza.TabIndex = 0
        '
        'colIdMovPol
        '
        Me.colIdMovPol.HeaderText = "IdMovPol"
        Me.colIdMovPol.Name = "colIdMovPol"
        Me.colIdMovPol.ReadOnly = True
        Me.colIdMovPol.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colIdMovPol.Visible = False
        '
        'colNumCuenta
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.colNumCuenta.DefaultCellStyle = DataGridViewCellStyle1
        Me.colNumCuenta.HeaderText = "Número de Cuenta"
        Me.colNumCuenta.MinimumWidth = 50
        Me.colNumCuenta.Name = "colNumCuenta"
        Me.colNumCuenta.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colNumCuenta.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colNumCuenta.Width = 120
        '
        'colNomCuenta
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.colNomCuenta.DefaultCellStyle = DataGridViewCellStyle2
        Me.colNomCuenta.HeaderText = "Nombre de la Cuenta"
        Me.colNomCuenta.MinimumWidth = 100
        Me.colNomCuenta.Name = "colNomCuenta"
        Me.colNomCuenta.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colNomCuenta.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colNomCuenta.Width = 250
        '
        'colConcepto
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.colConcepto.DefaultCellStyle = DataGridViewCellStyle3
        Me.colConcepto.HeaderText = "Concepto / Referencia"
        Me.colConcepto.MaxInputLength = 250
        Me.colConcepto.MinimumWidth = 50
        Me.colConcepto.Name = "colConcepto"
        Me.colConcepto.Width = 300
        '
        'colDebe
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.colDebe.DefaultCellStyle = DataGridViewCellStyle4
        Me.colDebe.HeaderText = "Debe"
        Me.colDebe.MaxInputLength = 250
        Me.colDebe.MinimumWidth = 50
        Me.colDebe.Name = "colDebe"
        Me.colDebe.ToolTipText = "Registro de las Cuentas Deudoras"
        Me.colDebe.Width = 90
        '
        'colHaber
        '
        Me.colHaber.DefaultCellStyle = DataGridViewCellStyle4
        Me.colHaber.HeaderText = "Haber"
        Me.colHaber.MaxInputLength = 250
        Me.colHaber.MinimumWidth = 50
        Me.colHaber.Name = "colHaber"
        Me.colHaber.ToolTipText = "Registro de las cuentas acreedoras"
        Me.colHaber.Width = 90
        '
        'txNumOrden
        '
        Me.txNumOrden.BackColor = System.Drawing.Color.White
        Me.txNumOrden.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNumOrden.Location = New System.Drawing.Point(820, 10)
        Me.txNumOrden.MaxLength = 13
        Me.txNumOrden.Name = "txNumOrden"
        Me.txNumOrden.Size = New System.Drawing.Size(120, 21)
        Me.txNumOrden.TabIndex = 11
        Me.txNumOrden.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbNumOrden
        '
        Me.lbNumOrden.AutoSize = True
        Me.lbNumOrden.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbNumOrden.Location = New System.Drawing.Point(701, 13)
        Me.lbNumOrden.Name = "lbNumOrden"
        Me.lbNumOrden.Size = New System.Drawing.Size(110, 15)
        Me.lbNumOrden.TabIndex = 10
        Me.lbNumOrden.Text = "Número de Orden:"
        '
        'txNumTramite
        '
        Me.txNumTramite.BackColor = System.Drawing.Color.White
        Me.txNumTramite.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNumTramite.Location = New System.Drawing.Point(820, 63)
        Me.txNumTramite.MaxLength = 10
        Me.txNumTramite.Name = "txNumTramite"
        Me.txNumTramite.Size = New System.Drawing.Size(120, 21)
        Me.txNumTramite.TabIndex = 13
        Me.txNumTramite.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbTipoSol
        '
        Me.cbTipoSol.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbTipoSol.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbTipoSol.FormattingEnabled = True
        Me.cbTipoSol.Items.AddRange(New Object() {"Acto de Fiscalización", "Fiscalización Compulsa", "Devolución", "Compensación"})
        Me.cbTipoSol.Location = New System.Drawing.Point(465, 10)
        Me.cbTipoSol.Name = "cbTipoSol"
        Me.cbTipoSol.Size = New System.Drawing.Size(224, 22)
        Me.cbTipoSol.TabIndex = 9
        Me.cbTipoSol.Tag = ""
        '
        'lbNumTramite
        '
        Me.lbNumTramite.AutoSize = True
        Me.lbNumTramite.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbNumTramite.Location = New System.Drawing.Point(701, 65)
        Me.lbNumTramite.Name = "lbNumTramite"
        Me.lbNumTramite.Size = New System.Drawing.Size(118, 15)
        Me.lbNumTramite.TabIndex = 12
        Me.lbNumTramite.Text = "Número de Trámite:"
        '
        'lbTipoSol
        '
        Me.lbTipoSol.AutoSize = True
        Me.lbTipoSol.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoSol.Location = New System.Drawing.Point(350, 13)
        Me.lbTipoSol.Name = "lbTipoSol"
        Me.lbTipoSol.Size = New System.Drawing.Size(103, 15)
        Me.lbTipoSol.TabIndex = 8
        Me.lbTipoSol.Text = "Tipo de Solicitud:"
        '
        'cbMostrar
        '
        Me.cbMostrar.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbMostrar.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbMostrar.FormattingEnabled = True
        Me.cbMostrar.Items.AddRange(New Object() {"Todos los Movimientos"})
        Me.cbMostrar.Location = New System.Drawing.Point(89, 10)
        Me.cbMostrar.Name = "cbMostrar"
        Me.cbMostrar.Size = New System.Drawing.Size(256, 22)
        Me.cbMostrar.TabIndex = 12
        Me.cbMostrar.Tag = ""
        '
        'lbMostrar
        '
        Me.lbMostrar.AutoSize = True
        Me.lbMostrar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMostrar.Location = New System.Drawing.Point(14, 12)
        Me.lbMostrar.Name = "lbMostrar"
        Me.lbMostrar.Size = New System.Drawing.Size(58, 15)
        Me.lbMostrar.TabIndex = 11
        Me.lbMostrar.Text = "Mostrar :"
        '
        'txTotCtas
        '
        Me.txTotCtas.BackColor = System.Drawing.Color.AliceBlue
        Me.txTotCtas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTotCtas.Location = New System.Drawing.Point(820, 35)
        Me.txTotCtas.Name = "txTotCtas"
        Me.txTotCtas.ReadOnly = True
        Me.txTotCtas.Size = New System.Drawing.Size(120, 21)
        Me.txTotCtas.TabIndex = 14
        Me.txTotCtas.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbTotCtas
        '
        Me.lbTotCtas.AutoSize = True
        Me.lbTotCtas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTotCtas.Location = New System.Drawing.Point(701, 39)
        Me.lbTotCtas.Name = "lbTotCtas"
        Me.lbTotCtas.Size = New System.Drawing.Size(98, 15)
        Me.lbTotCtas.TabIndex = 13
        Me.lbTotCtas.Text = "Total de Pólizas:"
        '
        'txEM_RFC
        '
        Me.txEM_RFC.BackColor = System.Drawing.Color.AliceBlue
        Me.txEM_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_RFC.Location = New System.Drawing.Point(147, 36)
        Me.txEM_RFC.Name = "txEM_RFC"
        Me.txEM_RFC.ReadOnly = True
        Me.txEM_RFC.Size = New System.Drawing.Size(198, 21)
        Me.txEM_RFC.TabIndex = 16
        '
        'lbEM_RFC
        '
        Me.lbEM_RFC.AutoSize = True
        Me.lbEM_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEM_RFC.Location = New System.Drawing.Point(14, 38)
        Me.lbEM_RFC.Name = "lbEM_RFC"
        Me.lbEM_RFC.Size = New System.Drawing.Size(127, 15)
        Me.lbEM_RFC.TabIndex = 15
        Me.lbEM_RFC.Text = "R.F.C. de la empresa :"
        '
        'grdXML
        '
        Me.grdXML.AllowUserToAddRows = False
        Me.grdXML.AllowUserToDeleteRows = False
        Me.grdXML.AllowUserToOrderColumns = True
        Me.grdXML.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdXML.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdXML.Location = New System.Drawing.Point(7, 62)
        Me.grdXML.MultiSelect = False
        Me.grdXML.Name = "grdXML"
        Me.grdXML.ReadOnly = True
        Me.grdXML.Size = New System.Drawing.Size(971, 456)
        Me.grdXML.TabIndex = 8
        '
        'dtPeriodo
        '
        Me.dtPeriodo.CustomFormat = "MMMM' de 'yyyy"
        Me.dtPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPeriodo.Location = New System.Drawing.Point(465, 35)
        Me.dtPeriodo.Name = "dtPeriodo"
        Me.dtPeriodo.Size = New System.Drawing.Size(156, 21)
        Me.dtPeriodo.TabIndex = 3
        Me.dtPeriodo.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(350, 37)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(109, 15)
        Me.lbPeriodo.TabIndex = 2
        Me.lbPeriodo.Text = "Período de datos :"
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator2, Me.cmdMovPoliza, Me.cmdCompl, Me.cmdXML, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(984, 46)
        Me.ts1.TabIndex = 4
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
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
        '
        'cmdMovPoliza
        '
        Me.cmdMovPoliza.Image = My.Resources.Resources.Tabla
        Me.cmdMovPoliza.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMovPoliza.Name = "cmdMovPoliza"
        Me.cmdMovPoliza.Size = New System.Drawing.Size(100, 43)
        Me.cmdMovPoliza.Text = "Ver Movimientos"
        Me.cmdMovPoliza.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdCompl
        '
        Me.cmdCompl.Image = My.Resources.Resources.cfdi2
        Me.cmdCompl.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCompl.Name = "cmdCompl"
        Me.cmdCompl.Size = New System.Drawing.Size(112, 43)
        Me.cmdCompl.Text = "Ver Complementos"
        Me.cmdCompl.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdXML
        '
        Me.cmdXML.Image = My.Resources.Resources.xml
        Me.cmdXML.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdXML.Name = "cmdXML"
        Me.cmdXML.Size = New System.Drawing.Size(79, 43)
        Me.cmdXML.Text = "Generar XML"
        Me.cmdXML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
        'frmPol_XML
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(984, 604)
        Me.Controls.Add(Me.panXML)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmPol_XML"
        Me.Text = "Generar archivo XML de las Pólizas"
        Me.panXML.ResumeLayout(False)
        Me.panXML.PerformLayout()
        Me.panPol_Grd.ResumeLayout(False)
        Me.panPol_Grd.PerformLayout()
        Me.panCompl.ResumeLayout(False)
        Me.panCompl.PerformLayout()
        CType(Me.grdCompl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdPoliza, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdXML, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents panXML As System.Windows.Forms.Panel
    Friend WithEvents dtPeriodo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbPeriodo As System.Windows.Forms.Label
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdMov_Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMov_Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents grdXML As System.Windows.Forms.DataGridView
    Friend WithEvents cbMostrar As System.Windows.Forms.ComboBox
    Friend WithEvents lbMostrar As System.Windows.Forms.Label
    Friend WithEvents txTotCtas As System.Windows.Forms.TextBox
    Friend WithEvents lbTotCtas As System.Windows.Forms.Label
    Friend WithEvents txEM_RFC As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_RFC As System.Windows.Forms.Label
    Friend WithEvents cmdXML As System.Windows.Forms.ToolStripButton
    Friend WithEvents txNumTramite As System.Windows.Forms.TextBox
    Friend WithEvents lbNumTramite As System.Windows.Forms.Label
    Friend WithEvents txNumOrden As System.Windows.Forms.TextBox
    Friend WithEvents lbNumOrden As System.Windows.Forms.Label
    Friend WithEvents cbTipoSol As System.Windows.Forms.ComboBox
    Friend WithEvents lbTipoSol As System.Windows.Forms.Label
    Friend WithEvents cmdMovPoliza As System.Windows.Forms.ToolStripButton
    Friend WithEvents colHaber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDebe As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colConcepto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNomCuenta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNumCuenta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIdMovPol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grdPoliza As System.Windows.Forms.DataGridView
    Friend WithEvents lbMovimientos As System.Windows.Forms.Label
    Friend WithEvents panPol_Grd As System.Windows.Forms.Panel
    Friend WithEvents chkTimbradoCont As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCompl As System.Windows.Forms.ToolStripButton
    Friend WithEvents colCtaDest As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBancoDestExt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBancoDestNal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCtaOri As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBanEmisExt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBanEmisNal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComplTipCamb As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComplMoneda As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComplMonto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComplFecha As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComplBenif As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComplRFC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComplNumDoc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNomTipoCompl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComplSerie As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTipoCompl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIdCompl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grdCompl As System.Windows.Forms.DataGridView
    Friend WithEvents lbCompl As System.Windows.Forms.Label
    Friend WithEvents panCompl As System.Windows.Forms.Panel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCFDI_Lector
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCFDI_Lector))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdXML_Importar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdXML_Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.cmdXML_PDF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txXML = New System.Windows.Forms.TextBox()
        Me.lbXML = New System.Windows.Forms.Label()
        Me.lbXML2 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbVersion = New System.Windows.Forms.Label()
        Me.txVersion = New System.Windows.Forms.TextBox()
        Me.txComplementos = New System.Windows.Forms.TextBox()
        Me.lbComplementos = New System.Windows.Forms.Label()
        Me.txCFDI_Tipo = New System.Windows.Forms.TextBox()
        Me.lbCFDI_Tipo = New System.Windows.Forms.Label()
        Me.txCFDI_Tot = New System.Windows.Forms.TextBox()
        Me.lbCFDI_Tot = New System.Windows.Forms.Label()
        Me.txFecha_Cert = New System.Windows.Forms.TextBox()
        Me.lbFecha_Cert = New System.Windows.Forms.Label()
        Me.txReceptor_Nom = New System.Windows.Forms.TextBox()
        Me.lbReceptor_Nom = New System.Windows.Forms.Label()
        Me.txFolioFiscal = New System.Windows.Forms.TextBox()
        Me.lbFolioFiscal = New System.Windows.Forms.Label()
        Me.txFecha_Exp = New System.Windows.Forms.TextBox()
        Me.lbFecha_Exp = New System.Windows.Forms.Label()
        Me.txReceptor_RFC = New System.Windows.Forms.TextBox()
        Me.lbReceptor_RFC = New System.Windows.Forms.Label()
        Me.txEmisor_Nom = New System.Windows.Forms.TextBox()
        Me.lbEmisor_Nom = New System.Windows.Forms.Label()
        Me.txEmisor_RFC = New System.Windows.Forms.TextBox()
        Me.lbEmisir_RFC = New System.Windows.Forms.Label()
        Me.ts1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdXML_Importar, Me.ToolStripSeparator2, Me.cmdXML_Imprimir, Me.cmdXML_PDF, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(588, 46)
        Me.ts1.TabIndex = 2
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdXML_Importar
        '
        Me.cmdXML_Importar.Image = My.Resources.Resources.Importar_32
        Me.cmdXML_Importar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdXML_Importar.Name = "cmdXML_Importar"
        Me.cmdXML_Importar.Size = New System.Drawing.Size(57, 43)
        Me.cmdXML_Importar.Text = "Importar"
        Me.cmdXML_Importar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
        '
        'cmdXML_Imprimir
        '
        Me.cmdXML_Imprimir.Image = My.Resources.Resources.Imprimir
        Me.cmdXML_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdXML_Imprimir.Name = "cmdXML_Imprimir"
        Me.cmdXML_Imprimir.Size = New System.Drawing.Size(57, 43)
        Me.cmdXML_Imprimir.Text = "Imprimir"
        Me.cmdXML_Imprimir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdXML_PDF
        '
        Me.cmdXML_PDF.Image = My.Resources.Resources.pdf_24
        Me.cmdXML_PDF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdXML_PDF.Name = "cmdXML_PDF"
        Me.cmdXML_PDF.Size = New System.Drawing.Size(76, 43)
        Me.cmdXML_PDF.Text = "Generar PDF"
        Me.cmdXML_PDF.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txXML)
        Me.Panel1.Controls.Add(Me.lbXML)
        Me.Panel1.Controls.Add(Me.lbXML2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(588, 40)
        Me.Panel1.TabIndex = 0
        '
        'txXML
        '
        Me.txXML.BackColor = System.Drawing.Color.AliceBlue
        Me.txXML.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txXML.ForeColor = System.Drawing.Color.Navy
        Me.txXML.Location = New System.Drawing.Point(167, 14)
        Me.txXML.MaxLength = 250
        Me.txXML.Name = "txXML"
        Me.txXML.ReadOnly = True
        Me.txXML.Size = New System.Drawing.Size(409, 21)
        Me.txXML.TabIndex = 1
        Me.txXML.Tag = ""
        '
        'lbXML
        '
        Me.lbXML.AutoSize = True
        Me.lbXML.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbXML.Location = New System.Drawing.Point(13, 17)
        Me.lbXML.Name = "lbXML"
        Me.lbXML.Size = New System.Drawing.Size(144, 15)
        Me.lbXML.TabIndex = 0
        Me.lbXML.Text = "Archivo CFDI  a verificar:"
        '
        'lbXML2
        '
        Me.lbXML2.BackColor = System.Drawing.Color.Red
        Me.lbXML2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lbXML2.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbXML2.ForeColor = System.Drawing.Color.White
        Me.lbXML2.Location = New System.Drawing.Point(0, 20)
        Me.lbXML2.Name = "lbXML2"
        Me.lbXML2.Size = New System.Drawing.Size(588, 20)
        Me.lbXML2.TabIndex = 2
        Me.lbXML2.Text = "No se reconoce el formato del CFDI"
        Me.lbXML2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lbXML2.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lbVersion)
        Me.Panel2.Controls.Add(Me.txVersion)
        Me.Panel2.Controls.Add(Me.txComplementos)
        Me.Panel2.Controls.Add(Me.lbComplementos)
        Me.Panel2.Controls.Add(Me.txCFDI_Tipo)
        Me.Panel2.Controls.Add(Me.lbCFDI_Tipo)
        Me.Panel2.Controls.Add(Me.txCFDI_Tot)
        Me.Panel2.Controls.Add(Me.lbCFDI_Tot)
        Me.Panel2.Controls.Add(Me.txFecha_Cert)
        Me.Panel2.Controls.Add(Me.lbFecha_Cert)
        Me.Panel2.Controls.Add(Me.txReceptor_Nom)
        Me.Panel2.Controls.Add(Me.lbReceptor_Nom)
        Me.Panel2.Controls.Add(Me.txFolioFiscal)
        Me.Panel2.Controls.Add(Me.lbFolioFiscal)
        Me.Panel2.Controls.Add(Me.txFecha_Exp)
        Me.Panel2.Controls.Add(Me.lbFecha_Exp)
        Me.Panel2.Controls.Add(Me.txReceptor_RFC)
        Me.Panel2.Controls.Add(Me.lbReceptor_RFC)
        Me.Panel2.Controls.Add(Me.txEmisor_Nom)
        Me.Panel2.Controls.Add(Me.lbEmisor_Nom)
        Me.Panel2.Controls.Add(Me.txEmisor_RFC)
        Me.Panel2.Controls.Add(Me.lbEmisir_RFC)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 86)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(588, 323)
        Me.Panel2.TabIndex = 1
        '
        'lbVersion
        '
        Me.lbVersion.AutoSize = True
        Me.lbVersion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbVersion.Location = New System.Drawing.Point(306, 265)
        Me.lbVersion.Name = "lbVersion"
        Me.lbVersion.Size = New System.Drawing.Size(101, 15)
        Me.lbVersion.TabIndex = 21
        Me.lbVersion.Text = "Versión del CFDI:"
        '
        'txVersion
        '
        Me.txVersion.BackColor = System.Drawing.Color.White
        Me.txVersion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txVersion.ForeColor = System.Drawing.Color.Navy
        Me.txVersion.Location = New System.Drawing.Point(457, 262)
        Me.txVersion.MaxLength = 250
        Me.txVersion.Name = "txVersion"
        Me.txVersion.Size = New System.Drawing.Size(119, 21)
        Me.txVersion.TabIndex = 18
        Me.txVersion.Tag = ""
        '
        'txComplementos
        '
        Me.txComplementos.BackColor = System.Drawing.Color.White
        Me.txComplementos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txComplementos.ForeColor = System.Drawing.Color.Navy
        Me.txComplementos.Location = New System.Drawing.Point(167, 289)
        Me.txComplementos.MaxLength = 250
        Me.txComplementos.Name = "txComplementos"
        Me.txComplementos.Size = New System.Drawing.Size(409, 21)
        Me.txComplementos.TabIndex = 20
        Me.txComplementos.Tag = ""
        '
        'lbComplementos
        '
        Me.lbComplementos.AutoSize = True
        Me.lbComplementos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbComplementos.Location = New System.Drawing.Point(13, 292)
        Me.lbComplementos.Name = "lbComplementos"
        Me.lbComplementos.Size = New System.Drawing.Size(96, 15)
        Me.lbComplementos.TabIndex = 19
        Me.lbComplementos.Text = "Complementos:"
        '
        'txCFDI_Tipo
        '
        Me.txCFDI_Tipo.BackColor = System.Drawing.Color.White
        Me.txCFDI_Tipo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCFDI_Tipo.ForeColor = System.Drawing.Color.Navy
        Me.txCFDI_Tipo.Location = New System.Drawing.Point(167, 262)
        Me.txCFDI_Tipo.MaxLength = 250
        Me.txCFDI_Tipo.Name = "txCFDI_Tipo"
        Me.txCFDI_Tipo.Size = New System.Drawing.Size(120, 21)
        Me.txCFDI_Tipo.TabIndex = 17
        Me.txCFDI_Tipo.Tag = ""
        '
        'lbCFDI_Tipo
        '
        Me.lbCFDI_Tipo.AutoSize = True
        Me.lbCFDI_Tipo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCFDI_Tipo.Location = New System.Drawing.Point(13, 265)
        Me.lbCFDI_Tipo.Name = "lbCFDI_Tipo"
        Me.lbCFDI_Tipo.Size = New System.Drawing.Size(149, 15)
        Me.lbCFDI_Tipo.TabIndex = 16
        Me.lbCFDI_Tipo.Text = "Efecto del Comprobante :"
        '
        'txCFDI_Tot
        '
        Me.txCFDI_Tot.BackColor = System.Drawing.Color.White
        Me.txCFDI_Tot.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCFDI_Tot.ForeColor = System.Drawing.Color.Navy
        Me.txCFDI_Tot.Location = New System.Drawing.Point(167, 235)
        Me.txCFDI_Tot.MaxLength = 250
        Me.txCFDI_Tot.Name = "txCFDI_Tot"
        Me.txCFDI_Tot.Size = New System.Drawing.Size(120, 21)
        Me.txCFDI_Tot.TabIndex = 15
        Me.txCFDI_Tot.Tag = ""
        '
        'lbCFDI_Tot
        '
        Me.lbCFDI_Tot.AutoSize = True
        Me.lbCFDI_Tot.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCFDI_Tot.Location = New System.Drawing.Point(13, 238)
        Me.lbCFDI_Tot.Name = "lbCFDI_Tot"
        Me.lbCFDI_Tot.Size = New System.Drawing.Size(88, 15)
        Me.lbCFDI_Tot.TabIndex = 14
        Me.lbCFDI_Tot.Text = "Total del CFDI :"
        '
        'txFecha_Cert
        '
        Me.txFecha_Cert.BackColor = System.Drawing.Color.White
        Me.txFecha_Cert.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFecha_Cert.ForeColor = System.Drawing.Color.Navy
        Me.txFecha_Cert.Location = New System.Drawing.Point(167, 200)
        Me.txFecha_Cert.MaxLength = 250
        Me.txFecha_Cert.Name = "txFecha_Cert"
        Me.txFecha_Cert.Size = New System.Drawing.Size(217, 21)
        Me.txFecha_Cert.TabIndex = 13
        Me.txFecha_Cert.Tag = ""
        '
        'lbFecha_Cert
        '
        Me.lbFecha_Cert.AutoSize = True
        Me.lbFecha_Cert.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFecha_Cert.Location = New System.Drawing.Point(13, 203)
        Me.lbFecha_Cert.Name = "lbFecha_Cert"
        Me.lbFecha_Cert.Size = New System.Drawing.Size(147, 15)
        Me.lbFecha_Cert.TabIndex = 12
        Me.lbFecha_Cert.Text = "Fecha Certificación SAT :"
        '
        'txReceptor_Nom
        '
        Me.txReceptor_Nom.BackColor = System.Drawing.Color.White
        Me.txReceptor_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txReceptor_Nom.ForeColor = System.Drawing.Color.Navy
        Me.txReceptor_Nom.Location = New System.Drawing.Point(167, 98)
        Me.txReceptor_Nom.MaxLength = 250
        Me.txReceptor_Nom.Name = "txReceptor_Nom"
        Me.txReceptor_Nom.Size = New System.Drawing.Size(409, 21)
        Me.txReceptor_Nom.TabIndex = 7
        Me.txReceptor_Nom.Tag = ""
        '
        'lbReceptor_Nom
        '
        Me.lbReceptor_Nom.AutoSize = True
        Me.lbReceptor_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbReceptor_Nom.Location = New System.Drawing.Point(13, 101)
        Me.lbReceptor_Nom.Name = "lbReceptor_Nom"
        Me.lbReceptor_Nom.Size = New System.Drawing.Size(144, 15)
        Me.lbReceptor_Nom.TabIndex = 6
        Me.lbReceptor_Nom.Text = "Nombre o Razón Social :"
        '
        'txFolioFiscal
        '
        Me.txFolioFiscal.BackColor = System.Drawing.Color.White
        Me.txFolioFiscal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFolioFiscal.ForeColor = System.Drawing.Color.Navy
        Me.txFolioFiscal.Location = New System.Drawing.Point(167, 137)
        Me.txFolioFiscal.MaxLength = 250
        Me.txFolioFiscal.Name = "txFolioFiscal"
        Me.txFolioFiscal.Size = New System.Drawing.Size(409, 21)
        Me.txFolioFiscal.TabIndex = 9
        Me.txFolioFiscal.Tag = ""
        '
        'lbFolioFiscal
        '
        Me.lbFolioFiscal.AutoSize = True
        Me.lbFolioFiscal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFolioFiscal.Location = New System.Drawing.Point(13, 140)
        Me.lbFolioFiscal.Name = "lbFolioFiscal"
        Me.lbFolioFiscal.Size = New System.Drawing.Size(75, 15)
        Me.lbFolioFiscal.TabIndex = 8
        Me.lbFolioFiscal.Text = "Folio Fiscal :"
        '
        'txFecha_Exp
        '
        Me.txFecha_Exp.BackColor = System.Drawing.Color.White
        Me.txFecha_Exp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFecha_Exp.ForeColor = System.Drawing.Color.Navy
        Me.txFecha_Exp.Location = New System.Drawing.Point(167, 173)
        Me.txFecha_Exp.MaxLength = 250
        Me.txFecha_Exp.Name = "txFecha_Exp"
        Me.txFecha_Exp.Size = New System.Drawing.Size(217, 21)
        Me.txFecha_Exp.TabIndex = 11
        Me.txFecha_Exp.Tag = ""
        '
        'lbFecha_Exp
        '
        Me.lbFecha_Exp.AutoSize = True
        Me.lbFecha_Exp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFecha_Exp.Location = New System.Drawing.Point(13, 176)
        Me.lbFecha_Exp.Name = "lbFecha_Exp"
        Me.lbFecha_Exp.Size = New System.Drawing.Size(129, 15)
        Me.lbFecha_Exp.TabIndex = 10
        Me.lbFecha_Exp.Text = "Fecha de Expedición :"
        '
        'txReceptor_RFC
        '
        Me.txReceptor_RFC.BackColor = System.Drawing.Color.White
        Me.txReceptor_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txReceptor_RFC.ForeColor = System.Drawing.Color.Navy
        Me.txReceptor_RFC.Location = New System.Drawing.Point(167, 71)
        Me.txReceptor_RFC.MaxLength = 250
        Me.txReceptor_RFC.Name = "txReceptor_RFC"
        Me.txReceptor_RFC.Size = New System.Drawing.Size(217, 21)
        Me.txReceptor_RFC.TabIndex = 5
        Me.txReceptor_RFC.Tag = ""
        '
        'lbReceptor_RFC
        '
        Me.lbReceptor_RFC.AutoSize = True
        Me.lbReceptor_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbReceptor_RFC.Location = New System.Drawing.Point(13, 74)
        Me.lbReceptor_RFC.Name = "lbReceptor_RFC"
        Me.lbReceptor_RFC.Size = New System.Drawing.Size(110, 15)
        Me.lbReceptor_RFC.TabIndex = 4
        Me.lbReceptor_RFC.Text = "RFC del Receptor :"
        '
        'txEmisor_Nom
        '
        Me.txEmisor_Nom.BackColor = System.Drawing.Color.White
        Me.txEmisor_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEmisor_Nom.ForeColor = System.Drawing.Color.Navy
        Me.txEmisor_Nom.Location = New System.Drawing.Point(167, 33)
        Me.txEmisor_Nom.MaxLength = 250
        Me.txEmisor_Nom.Name = "txEmisor_Nom"
        Me.txEmisor_Nom.Size = New System.Drawing.Size(409, 21)
        Me.txEmisor_Nom.TabIndex = 3
        Me.txEmisor_Nom.Tag = ""
        '
        'lbEmisor_Nom
        '
        Me.lbEmisor_Nom.AutoSize = True
        Me.lbEmisor_Nom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEmisor_Nom.Location = New System.Drawing.Point(13, 36)
        Me.lbEmisor_Nom.Name = "lbEmisor_Nom"
        Me.lbEmisor_Nom.Size = New System.Drawing.Size(144, 15)
        Me.lbEmisor_Nom.TabIndex = 2
        Me.lbEmisor_Nom.Text = "Nombre o Razón Social :"
        '
        'txEmisor_RFC
        '
        Me.txEmisor_RFC.BackColor = System.Drawing.Color.White
        Me.txEmisor_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEmisor_RFC.ForeColor = System.Drawing.Color.Navy
        Me.txEmisor_RFC.Location = New System.Drawing.Point(167, 6)
        Me.txEmisor_RFC.MaxLength = 250
        Me.txEmisor_RFC.Name = "txEmisor_RFC"
        Me.txEmisor_RFC.Size = New System.Drawing.Size(217, 21)
        Me.txEmisor_RFC.TabIndex = 1
        Me.txEmisor_RFC.Tag = ""
        '
        'lbEmisir_RFC
        '
        Me.lbEmisir_RFC.AutoSize = True
        Me.lbEmisir_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEmisir_RFC.Location = New System.Drawing.Point(13, 9)
        Me.lbEmisir_RFC.Name = "lbEmisir_RFC"
        Me.lbEmisir_RFC.Size = New System.Drawing.Size(95, 15)
        Me.lbEmisir_RFC.TabIndex = 0
        Me.lbEmisir_RFC.Text = "RFC del Emisor:"
        '
        'frmCFDI_Lector
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(588, 421)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 460)
        Me.Name = "frmCFDI_Lector"
        Me.Text = "Lector de CFDIs"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As ToolStrip
    Friend WithEvents cmdXML_Importar As ToolStripButton
    Friend WithEvents cmdXML_Imprimir As ToolStripButton
    Friend WithEvents cmdXML_PDF As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents cmdSalir As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents txXML As TextBox
    Friend WithEvents lbXML As Label
    Friend WithEvents lbXML2 As Label
    Friend WithEvents txCFDI_Tot As TextBox
    Friend WithEvents lbCFDI_Tot As Label
    Friend WithEvents txFecha_Cert As TextBox
    Friend WithEvents lbFecha_Cert As Label
    Friend WithEvents txReceptor_Nom As TextBox
    Friend WithEvents lbReceptor_Nom As Label
    Friend WithEvents txFolioFiscal As TextBox
    Friend WithEvents lbFolioFiscal As Label
    Friend WithEvents txFecha_Exp As TextBox
    Friend WithEvents lbFecha_Exp As Label
    Friend WithEvents txReceptor_RFC As TextBox
    Friend WithEvents lbReceptor_RFC As Label
    Friend WithEvents txEmisor_Nom As TextBox
    Friend WithEvents lbEmisor_Nom As Label
    Friend WithEvents txEmisor_RFC As TextBox
    Friend WithEvents lbEmisir_RFC As Label
    Friend WithEvents txCFDI_Tipo As TextBox
    Friend WithEvents lbCFDI_Tipo As Label
    Friend WithEvents txComplementos As TextBox
    Friend WithEvents lbComplementos As Label
    Friend WithEvents txVersion As TextBox
    Friend WithEvents lbVersion As Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEM_CSD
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

    'NOTE: El Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEM_CSD))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdValidar = New System.Windows.Forms.ToolStripButton()
        Me.tsss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdEliminar = New System.Windows.Forms.ToolStripButton()
        Me.cmdNuevo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.grdCSD = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.txCSD_Verif_key = New System.Windows.Forms.TextBox()
        Me.lbCSD_Verif_key = New System.Windows.Forms.Label()
        Me.txCSD_Verif_RFC = New System.Windows.Forms.TextBox()
        Me.lbCSD_Verif_RFC = New System.Windows.Forms.Label()
        Me.txCSD_UsoExt = New System.Windows.Forms.TextBox()
        Me.lbCSD_UsoExt = New System.Windows.Forms.Label()
        Me.txCSD_Uso = New System.Windows.Forms.TextBox()
        Me.lbCSD_Uso = New System.Windows.Forms.Label()
        Me.txCSD_Val_Fin = New System.Windows.Forms.TextBox()
        Me.lbCSD_Val_Fin = New System.Windows.Forms.Label()
        Me.txCSD_Val_Ini = New System.Windows.Forms.TextBox()
        Me.lbCSD_Val_Ini = New System.Windows.Forms.Label()
        Me.txCSD_NoCert = New System.Windows.Forms.TextBox()
        Me.lbCSD_NoCert = New System.Windows.Forms.Label()
        Me.txCSD_Tipo = New System.Windows.Forms.TextBox()
        Me.lbCSD_Tipo = New System.Windows.Forms.Label()
        Me.txCSD_Verif_Pass = New System.Windows.Forms.TextBox()
        Me.lbCSD_Verif_Pass = New System.Windows.Forms.Label()
        Me.chkCertDirecto = New System.Windows.Forms.CheckBox()
        Me.ts1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.grdCSD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdValidar, Me.tsss1, Me.cmdEliminar, Me.cmdNuevo, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ts1.Size = New System.Drawing.Size(792, 46)
        Me.ts1.TabIndex = 4
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdValidar
        '
        Me.cmdValidar.Image = My.Resources.Resources.Check_24
        Me.cmdValidar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdValidar.Name = "cmdValidar"
        Me.cmdValidar.Size = New System.Drawing.Size(107, 43)
        Me.cmdValidar.Text = "Validar Certificado"
        Me.cmdValidar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsss1
        '
        Me.tsss1.Name = "tsss1"
        Me.tsss1.Size = New System.Drawing.Size(6, 46)
        '
        'cmdEliminar
        '
        Me.cmdEliminar.Image = My.Resources.Resources.Borrar_24
        Me.cmdEliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEliminar.Name = "cmdEliminar"
        Me.cmdEliminar.Size = New System.Drawing.Size(54, 43)
        Me.cmdEliminar.Text = "Eliminar"
        Me.cmdEliminar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdNuevo
        '
        Me.cmdNuevo.Image = My.Resources.Resources.Nuevo_24
        Me.cmdNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdNuevo.Name = "cmdNuevo"
        Me.cmdNuevo.Size = New System.Drawing.Size(57, 43)
        Me.cmdNuevo.Text = "  Nueva  "
        Me.cmdNuevo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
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
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(792, 346)
        Me.Panel1.TabIndex = 8
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(8, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(765, 350)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.grdCSD)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(757, 322)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "eFirma / Certificados de Sello Digital en la base de datos  "
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'grdCSD
        '
        Me.grdCSD.AllowUserToAddRows = False
        Me.grdCSD.AllowUserToDeleteRows = False
        Me.grdCSD.AllowUserToOrderColumns = True
        Me.grdCSD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdCSD.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCSD.Location = New System.Drawing.Point(5, 5)
        Me.grdCSD.MultiSelect = False
        Me.grdCSD.Name = "grdCSD"
        Me.grdCSD.Size = New System.Drawing.Size(650, 200)
        Me.grdCSD.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkCertDirecto)
        Me.TabPage2.Controls.Add(Me.txCSD_Verif_key)
        Me.TabPage2.Controls.Add(Me.lbCSD_Verif_key)
        Me.TabPage2.Controls.Add(Me.txCSD_Verif_RFC)
        Me.TabPage2.Controls.Add(Me.lbCSD_Verif_RFC)
        Me.TabPage2.Controls.Add(Me.txCSD_UsoExt)
        Me.TabPage2.Controls.Add(Me.lbCSD_UsoExt)
        Me.TabPage2.Controls.Add(Me.txCSD_Uso)
        Me.TabPage2.Controls.Add(Me.lbCSD_Uso)
        Me.TabPage2.Controls.Add(Me.txCSD_Val_Fin)
        Me.TabPage2.Controls.Add(Me.lbCSD_Val_Fin)
        Me.TabPage2.Controls.Add(Me.txCSD_Val_Ini)
        Me.TabPage2.Controls.Add(Me.lbCSD_Val_Ini)
        Me.TabPage2.Controls.Add(Me.txCSD_NoCert)
        Me.TabPage2.Controls.Add(Me.lbCSD_NoCert)
        Me.TabPage2.Controls.Add(Me.txCSD_Tipo)
        Me.TabPage2.Controls.Add(Me.lbCSD_Tipo)
        Me.TabPage2.Controls.Add(Me.txCSD_Verif_Pass)
        Me.TabPage2.Controls.Add(Me.lbCSD_Verif_Pass)
        Me.TabPage2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(757, 322)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "                        Verificación del Cerficado                        "
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'txCSD_Verif_key
        '
        Me.txCSD_Verif_key.BackColor = System.Drawing.Color.White
        Me.txCSD_Verif_key.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCSD_Verif_key.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Verif_key.Location = New System.Drawing.Point(321, 210)
        Me.txCSD_Verif_key.MaxLength = 250
        Me.txCSD_Verif_key.Name = "txCSD_Verif_key"
        Me.txCSD_Verif_key.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Verif_key.TabIndex = 15
        Me.txCSD_Verif_key.Tag = "CSD_CP_Corr"
        '
        'lbCSD_Verif_key
        '
        Me.lbCSD_Verif_key.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCSD_Verif_key.Location = New System.Drawing.Point(5, 210)
        Me.lbCSD_Verif_key.Name = "lbCSD_Verif_key"
        Me.lbCSD_Verif_key.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Verif_key.TabIndex = 14
        Me.lbCSD_Verif_key.Text = "Verificación de CSD con la Clave Privada"
        Me.lbCSD_Verif_key.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Verif_RFC
        '
        Me.txCSD_Verif_RFC.BackColor = System.Drawing.Color.White
        Me.txCSD_Verif_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCSD_Verif_RFC.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Verif_RFC.Location = New System.Drawing.Point(321, 167)
        Me.txCSD_Verif_RFC.MaxLength = 250
        Me.txCSD_Verif_RFC.Name = "txCSD_Verif_RFC"
        Me.txCSD_Verif_RFC.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Verif_RFC.TabIndex = 13
        Me.txCSD_Verif_RFC.Tag = "CSD_CP_RFC"
        '
        'lbCSD_Verif_RFC
        '
        Me.lbCSD_Verif_RFC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCSD_Verif_RFC.Location = New System.Drawing.Point(5, 167)
        Me.lbCSD_Verif_RFC.Name = "lbCSD_Verif_RFC"
        Me.lbCSD_Verif_RFC.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Verif_RFC.TabIndex = 12
        Me.lbCSD_Verif_RFC.Text = "Verificación del RFC del certificado"
        Me.lbCSD_Verif_RFC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_UsoExt
        '
        Me.txCSD_UsoExt.BackColor = System.Drawing.Color.White
        Me.txCSD_UsoExt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCSD_UsoExt.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_UsoExt.Location = New System.Drawing.Point(321, 140)
        Me.txCSD_UsoExt.MaxLength = 250
        Me.txCSD_UsoExt.Name = "txCSD_UsoExt"
        Me.txCSD_UsoExt.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_UsoExt.TabIndex = 11
        Me.txCSD_UsoExt.Tag = "CSD_UsoExtLlave"
        '
        'lbCSD_UsoExt
        '
        Me.lbCSD_UsoExt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCSD_UsoExt.Location = New System.Drawing.Point(5, 140)
        Me.lbCSD_UsoExt.Name = "lbCSD_UsoExt"
        Me.lbCSD_UsoExt.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_UsoExt.TabIndex = 10
        Me.lbCSD_UsoExt.Text = "Uso Extendido de Clave del Certificado"
        Me.lbCSD_UsoExt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Uso
        '
        Me.txCSD_Uso.BackColor = System.Drawing.Color.White
        Me.txCSD_Uso.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCSD_Uso.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Uso.Location = New System.Drawing.Point(321, 113)
        Me.txCSD_Uso.MaxLength = 250
        Me.txCSD_Uso.Name = "txCSD_Uso"
        Me.txCSD_Uso.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Uso.TabIndex = 9
        Me.txCSD_Uso.Tag = "CSD_UsoLlave"
        '
        'lbCSD_Uso
        '
        Me.lbCSD_Uso.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCSD_Uso.Location = New System.Drawing.Point(5, 113)
        Me.lbCSD_Uso.Name = "lbCSD_Uso"
        Me.lbCSD_Uso.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Uso.TabIndex = 8
        Me.lbCSD_Uso.Text = "Uso de Clave del Certificado"
        Me.lbCSD_Uso.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Val_Fin
        '
        Me.txCSD_Val_Fin.BackColor = System.Drawing.Color.White
        Me.txCSD_Val_Fin.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCSD_Val_Fin.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Val_Fin.Location = New System.Drawing.Point(321, 86)
        Me.txCSD_Val_Fin.MaxLength = 250
        Me.txCSD_Val_Fin.Name = "txCSD_Val_Fin"
        Me.txCSD_Val_Fin.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Val_Fin.TabIndex = 7
        Me.txCSD_Val_Fin.Tag = "CSD_Fin"
        '
        'lbCSD_Val_Fin
        '
        Me.lbCSD_Val_Fin.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCSD_Val_Fin.Location = New System.Drawing.Point(5, 86)
        Me.lbCSD_Val_Fin.Name = "lbCSD_Val_Fin"
        Me.lbCSD_Val_Fin.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Val_Fin.TabIndex = 6
        Me.lbCSD_Val_Fin.Text = "El certificado es válida hasta"
        Me.lbCSD_Val_Fin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Val_Ini
        '
        Me.txCSD_Val_Ini.BackColor = System.Drawing.Color.White
        Me.txCSD_Val_Ini.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCSD_Val_Ini.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Val_Ini.Location = New System.Drawing.Point(321, 59)
        Me.txCSD_Val_Ini.MaxLength = 250
        Me.txCSD_Val_Ini.Name = "txCSD_Val_Ini"
        Me.txCSD_Val_Ini.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Val_Ini.TabIndex = 5
        Me.txCSD_Val_Ini.Tag = "CSD_Inicio"
        '
        'lbCSD_Val_Ini
        '
        Me.lbCSD_Val_Ini.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCSD_Val_Ini.Location = New System.Drawing.Point(5, 59)
        Me.lbCSD_Val_Ini.Name = "lbCSD_Val_Ini"
        Me.lbCSD_Val_Ini.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Val_Ini.TabIndex = 4
        Me.lbCSD_Val_Ini.Text = "El certificado es válido desde"
        Me.lbCSD_Val_Ini.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_NoCert
        '
        Me.txCSD_NoCert.BackColor = System.Drawing.Color.White
        Me.txCSD_NoCert.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCSD_NoCert.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_NoCert.Location = New System.Drawing.Point(321, 32)
        Me.txCSD_NoCert.MaxLength = 250
        Me.txCSD_NoCert.Name = "txCSD_NoCert"
        Me.txCSD_NoCert.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_NoCert.TabIndex = 3
        Me.txCSD_NoCert.Tag = "CSD_Serie"
        '
        'lbCSD_NoCert
        '
        Me.lbCSD_NoCert.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCSD_NoCert.Location = New System.Drawing.Point(5, 32)
        Me.lbCSD_NoCert.Name = "lbCSD_NoCert"
        Me.lbCSD_NoCert.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_NoCert.TabIndex = 2
        Me.lbCSD_NoCert.Text = "Número de Serie del Certificado"
        Me.lbCSD_NoCert.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Tipo
        '
        Me.txCSD_Tipo.BackColor = System.Drawing.Color.White
        Me.txCSD_Tipo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCSD_Tipo.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Tipo.Location = New System.Drawing.Point(321, 5)
        Me.txCSD_Tipo.MaxLength = 250
        Me.txCSD_Tipo.Name = "txCSD_Tipo"
        Me.txCSD_Tipo.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Tipo.TabIndex = 1
        Me.txCSD_Tipo.Tag = "CSD_Tipo"
        '
        'lbCSD_Tipo
        '
        Me.lbCSD_Tipo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCSD_Tipo.Location = New System.Drawing.Point(5, 5)
        Me.lbCSD_Tipo.Name = "lbCSD_Tipo"
        Me.lbCSD_Tipo.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Tipo.TabIndex = 0
        Me.lbCSD_Tipo.Text = "Tipo de Certificado"
        Me.lbCSD_Tipo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Verif_Pass
        '
        Me.txCSD_Verif_Pass.BackColor = System.Drawing.Color.White
        Me.txCSD_Verif_Pass.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCSD_Verif_Pass.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Verif_Pass.Location = New System.Drawing.Point(321, 237)
        Me.txCSD_Verif_Pass.MaxLength = 250
        Me.txCSD_Verif_Pass.Name = "txCSD_Verif_Pass"
        Me.txCSD_Verif_Pass.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Verif_Pass.TabIndex = 17
        Me.txCSD_Verif_Pass.Tag = "CSD_CP_Llave"
        '
        'lbCSD_Verif_Pass
        '
        Me.lbCSD_Verif_Pass.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCSD_Verif_Pass.Location = New System.Drawing.Point(5, 237)
        Me.lbCSD_Verif_Pass.Name = "lbCSD_Verif_Pass"
        Me.lbCSD_Verif_Pass.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Verif_Pass.TabIndex = 16
        Me.lbCSD_Verif_Pass.Text = "Verificación de la contraseña de la Clave Privada"
        Me.lbCSD_Verif_Pass.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkCertDirecto
        '
        Me.chkCertDirecto.AutoSize = True
        Me.chkCertDirecto.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCertDirecto.Location = New System.Drawing.Point(585, 284)
        Me.chkCertDirecto.Name = "chkCertDirecto"
        Me.chkCertDirecto.Size = New System.Drawing.Size(166, 16)
        Me.chkCertDirecto.TabIndex = 18
        Me.chkCertDirecto.Text = "Verificación directa del certificado"
        Me.chkCertDirecto.UseVisualStyleBackColor = True
        '
        'frmEM_CSD
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(792, 392)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 400)
        Me.Name = "frmEM_CSD"
        Me.Text = "eFirma / Certificados de Sello Digital de la Empresa"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.grdCSD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdEliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdNuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdValidar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents grdCSD As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txCSD_Tipo As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Tipo As System.Windows.Forms.Label
    Friend WithEvents txCSD_Verif_Pass As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Verif_Pass As System.Windows.Forms.Label
    Friend WithEvents txCSD_Verif_key As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Verif_key As System.Windows.Forms.Label
    Friend WithEvents txCSD_Verif_RFC As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Verif_RFC As System.Windows.Forms.Label
    Friend WithEvents txCSD_UsoExt As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_UsoExt As System.Windows.Forms.Label
    Friend WithEvents txCSD_Uso As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Uso As System.Windows.Forms.Label
    Friend WithEvents txCSD_Val_Fin As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Val_Fin As System.Windows.Forms.Label
    Friend WithEvents txCSD_Val_Ini As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Val_Ini As System.Windows.Forms.Label
    Friend WithEvents txCSD_NoCert As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_NoCert As System.Windows.Forms.Label
    Friend WithEvents chkCertDirecto As System.Windows.Forms.CheckBox
End Class

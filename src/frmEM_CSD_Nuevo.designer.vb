<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEM_CSD_Nuevo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEM_CSD_Nuevo))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdValidar = New System.Windows.Forms.ToolStripButton()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.cmdDeshacer = New System.Windows.Forms.ToolStripButton()
        Me.tsss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmdBusqKey = New System.Windows.Forms.Button()
        Me.cmdBusqCer = New System.Windows.Forms.Button()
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
        Me.txCSD_Key = New System.Windows.Forms.TextBox()
        Me.lbCSD_Key = New System.Windows.Forms.Label()
        Me.txCSD_Cer = New System.Windows.Forms.TextBox()
        Me.lbCSD_Cer = New System.Windows.Forms.Label()
        Me.txCSD_Clave = New System.Windows.Forms.TextBox()
        Me.lbCSD_Clave = New System.Windows.Forms.Label()
        Me.txCSD_RFC = New System.Windows.Forms.TextBox()
        Me.lbCSD_RFC = New System.Windows.Forms.Label()
        Me.ts1.SuspendLayout
        Me.Panel1.SuspendLayout
        Me.SuspendLayout
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdValidar, Me.cmdGuardar, Me.cmdDeshacer, Me.tsss1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(784, 46)
        Me.ts1.TabIndex = 1
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdValidar
        '
        Me.cmdValidar.Image = Global.ZenroRel.My.Resources.Resources.Check_24
        Me.cmdValidar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdValidar.Name = "cmdValidar"
        Me.cmdValidar.Size = New System.Drawing.Size(107, 43)
        Me.cmdValidar.Text = "Validar Certificado"
        Me.cmdValidar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdGuardar
        '
        Me.cmdGuardar.Image = Global.ZenroRel.My.Resources.Resources.Guardar
        Me.cmdGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGuardar.Name = "cmdGuardar"
        Me.cmdGuardar.Size = New System.Drawing.Size(53, 43)
        Me.cmdGuardar.Text = "Guardar"
        Me.cmdGuardar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdDeshacer
        '
        Me.cmdDeshacer.Image = Global.ZenroRel.My.Resources.Resources.Deshacer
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
        'cmdSalir
        '
        Me.cmdSalir.Image = Global.ZenroRel.My.Resources.Resources.Salir
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(51, 43)
        Me.cmdSalir.Text = "   Salir   "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdBusqKey)
        Me.Panel1.Controls.Add(Me.cmdBusqCer)
        Me.Panel1.Controls.Add(Me.txCSD_Verif_key)
        Me.Panel1.Controls.Add(Me.lbCSD_Verif_key)
        Me.Panel1.Controls.Add(Me.txCSD_Verif_RFC)
        Me.Panel1.Controls.Add(Me.lbCSD_Verif_RFC)
        Me.Panel1.Controls.Add(Me.txCSD_UsoExt)
        Me.Panel1.Controls.Add(Me.lbCSD_UsoExt)
        Me.Panel1.Controls.Add(Me.txCSD_Uso)
        Me.Panel1.Controls.Add(Me.lbCSD_Uso)
        Me.Panel1.Controls.Add(Me.txCSD_Val_Fin)
        Me.Panel1.Controls.Add(Me.lbCSD_Val_Fin)
        Me.Panel1.Controls.Add(Me.txCSD_Val_Ini)
        Me.Panel1.Controls.Add(Me.lbCSD_Val_Ini)
        Me.Panel1.Controls.Add(Me.txCSD_NoCert)
        Me.Panel1.Controls.Add(Me.lbCSD_NoCert)
        Me.Panel1.Controls.Add(Me.txCSD_Tipo)
        Me.Panel1.Controls.Add(Me.lbCSD_Tipo)
        Me.Panel1.Controls.Add(Me.txCSD_Verif_Pass)
        Me.Panel1.Controls.Add(Me.lbCSD_Verif_Pass)
        Me.Panel1.Controls.Add(Me.txCSD_Key)
        Me.Panel1.Controls.Add(Me.lbCSD_Key)
        Me.Panel1.Controls.Add(Me.txCSD_Cer)
        Me.Panel1.Controls.Add(Me.lbCSD_Cer)
        Me.Panel1.Controls.Add(Me.txCSD_Clave)
        Me.Panel1.Controls.Add(Me.lbCSD_Clave)
        Me.Panel1.Controls.Add(Me.txCSD_RFC)
        Me.Panel1.Controls.Add(Me.lbCSD_RFC)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(784, 465)
        Me.Panel1.TabIndex = 0
        '
        'cmdBusqKey
        '
        Me.cmdBusqKey.Font = New System.Drawing.Font("Arial Black", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdBusqKey.Location = New System.Drawing.Point(740, 142)
        Me.cmdBusqKey.Name = "cmdBusqKey"
        Me.cmdBusqKey.Size = New System.Drawing.Size(40, 21)
        Me.cmdBusqKey.TabIndex = 30
        Me.cmdBusqKey.Text = "..."
        Me.cmdBusqKey.UseVisualStyleBackColor = true
        '
        'cmdBusqCer
        '
        Me.cmdBusqCer.Font = New System.Drawing.Font("Arial Black", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdBusqCer.Location = New System.Drawing.Point(740, 96)
        Me.cmdBusqCer.Name = "cmdBusqCer"
        Me.cmdBusqCer.Size = New System.Drawing.Size(40, 21)
        Me.cmdBusqCer.TabIndex = 29
        Me.cmdBusqCer.Text = "..."
        Me.cmdBusqCer.UseVisualStyleBackColor = true
        '
        'txCSD_Verif_key
        '
        Me.txCSD_Verif_key.BackColor = System.Drawing.Color.White
        Me.txCSD_Verif_key.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_Verif_key.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Verif_key.Location = New System.Drawing.Point(324, 397)
        Me.txCSD_Verif_key.MaxLength = 250
        Me.txCSD_Verif_key.Name = "txCSD_Verif_key"
        Me.txCSD_Verif_key.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Verif_key.TabIndex = 25
        Me.txCSD_Verif_key.Tag = "CSD_CP_Corr"
        '
        'lbCSD_Verif_key
        '
        Me.lbCSD_Verif_key.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_Verif_key.Location = New System.Drawing.Point(8, 397)
        Me.lbCSD_Verif_key.Name = "lbCSD_Verif_key"
        Me.lbCSD_Verif_key.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Verif_key.TabIndex = 24
        Me.lbCSD_Verif_key.Text = "Verificación de CSD con la Clave Privada"
        Me.lbCSD_Verif_key.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Verif_RFC
        '
        Me.txCSD_Verif_RFC.BackColor = System.Drawing.Color.White
        Me.txCSD_Verif_RFC.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_Verif_RFC.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Verif_RFC.Location = New System.Drawing.Point(324, 354)
        Me.txCSD_Verif_RFC.MaxLength = 250
        Me.txCSD_Verif_RFC.Name = "txCSD_Verif_RFC"
        Me.txCSD_Verif_RFC.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Verif_RFC.TabIndex = 23
        Me.txCSD_Verif_RFC.Tag = "CSD_CP_RFC"
        '
        'lbCSD_Verif_RFC
        '
        Me.lbCSD_Verif_RFC.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_Verif_RFC.Location = New System.Drawing.Point(8, 354)
        Me.lbCSD_Verif_RFC.Name = "lbCSD_Verif_RFC"
        Me.lbCSD_Verif_RFC.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Verif_RFC.TabIndex = 22
        Me.lbCSD_Verif_RFC.Text = "Verificación del RFC del certificado"
        Me.lbCSD_Verif_RFC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_UsoExt
        '
        Me.txCSD_UsoExt.BackColor = System.Drawing.Color.White
        Me.txCSD_UsoExt.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_UsoExt.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_UsoExt.Location = New System.Drawing.Point(324, 327)
        Me.txCSD_UsoExt.MaxLength = 250
        Me.txCSD_UsoExt.Name = "txCSD_UsoExt"
        Me.txCSD_UsoExt.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_UsoExt.TabIndex = 21
        Me.txCSD_UsoExt.Tag = "CSD_UsoExtLlave"
        '
        'lbCSD_UsoExt
        '
        Me.lbCSD_UsoExt.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_UsoExt.Location = New System.Drawing.Point(8, 327)
        Me.lbCSD_UsoExt.Name = "lbCSD_UsoExt"
        Me.lbCSD_UsoExt.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_UsoExt.TabIndex = 20
        Me.lbCSD_UsoExt.Text = "Uso Extendido de Clave del Certificado"
        Me.lbCSD_UsoExt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Uso
        '
        Me.txCSD_Uso.BackColor = System.Drawing.Color.White
        Me.txCSD_Uso.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_Uso.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Uso.Location = New System.Drawing.Point(324, 300)
        Me.txCSD_Uso.MaxLength = 250
        Me.txCSD_Uso.Name = "txCSD_Uso"
        Me.txCSD_Uso.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Uso.TabIndex = 19
        Me.txCSD_Uso.Tag = "CSD_UsoLlave"
        '
        'lbCSD_Uso
        '
        Me.lbCSD_Uso.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_Uso.Location = New System.Drawing.Point(8, 300)
        Me.lbCSD_Uso.Name = "lbCSD_Uso"
        Me.lbCSD_Uso.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Uso.TabIndex = 18
        Me.lbCSD_Uso.Text = "Uso de Clave del Certificado"
        Me.lbCSD_Uso.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Val_Fin
        '
        Me.txCSD_Val_Fin.BackColor = System.Drawing.Color.White
        Me.txCSD_Val_Fin.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_Val_Fin.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Val_Fin.Location = New System.Drawing.Point(324, 273)
        Me.txCSD_Val_Fin.MaxLength = 250
        Me.txCSD_Val_Fin.Name = "txCSD_Val_Fin"
        Me.txCSD_Val_Fin.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Val_Fin.TabIndex = 17
        Me.txCSD_Val_Fin.Tag = "CSD_Fin"
        '
        'lbCSD_Val_Fin
        '
        Me.lbCSD_Val_Fin.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_Val_Fin.Location = New System.Drawing.Point(8, 273)
        Me.lbCSD_Val_Fin.Name = "lbCSD_Val_Fin"
        Me.lbCSD_Val_Fin.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Val_Fin.TabIndex = 16
        Me.lbCSD_Val_Fin.Text = "El certificado es válida hasta"
        Me.lbCSD_Val_Fin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Val_Ini
        '
        Me.txCSD_Val_Ini.BackColor = System.Drawing.Color.White
        Me.txCSD_Val_Ini.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_Val_Ini.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Val_Ini.Location = New System.Drawing.Point(324, 246)
        Me.txCSD_Val_Ini.MaxLength = 250
        Me.txCSD_Val_Ini.Name = "txCSD_Val_Ini"
        Me.txCSD_Val_Ini.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Val_Ini.TabIndex = 15
        Me.txCSD_Val_Ini.Tag = "CSD_Inicio"
        '
        'lbCSD_Val_Ini
        '
        Me.lbCSD_Val_Ini.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_Val_Ini.Location = New System.Drawing.Point(8, 246)
        Me.lbCSD_Val_Ini.Name = "lbCSD_Val_Ini"
        Me.lbCSD_Val_Ini.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Val_Ini.TabIndex = 14
        Me.lbCSD_Val_Ini.Text = "El certificado es válido desde"
        Me.lbCSD_Val_Ini.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_NoCert
        '
        Me.txCSD_NoCert.BackColor = System.Drawing.Color.White
        Me.txCSD_NoCert.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_NoCert.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_NoCert.Location = New System.Drawing.Point(324, 219)
        Me.txCSD_NoCert.MaxLength = 250
        Me.txCSD_NoCert.Name = "txCSD_NoCert"
        Me.txCSD_NoCert.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_NoCert.TabIndex = 13
        Me.txCSD_NoCert.Tag = "CSD_Serie"
        '
        'lbCSD_NoCert
        '
        Me.lbCSD_NoCert.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_NoCert.Location = New System.Drawing.Point(8, 219)
        Me.lbCSD_NoCert.Name = "lbCSD_NoCert"
        Me.lbCSD_NoCert.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_NoCert.TabIndex = 12
        Me.lbCSD_NoCert.Text = "Número de Serie del Certificado"
        Me.lbCSD_NoCert.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Tipo
        '
        Me.txCSD_Tipo.BackColor = System.Drawing.Color.White
        Me.txCSD_Tipo.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_Tipo.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Tipo.Location = New System.Drawing.Point(324, 192)
        Me.txCSD_Tipo.MaxLength = 250
        Me.txCSD_Tipo.Name = "txCSD_Tipo"
        Me.txCSD_Tipo.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Tipo.TabIndex = 11
        Me.txCSD_Tipo.Tag = "CSD_Tipo"
        '
        'lbCSD_Tipo
        '
        Me.lbCSD_Tipo.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_Tipo.Location = New System.Drawing.Point(8, 192)
        Me.lbCSD_Tipo.Name = "lbCSD_Tipo"
        Me.lbCSD_Tipo.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Tipo.TabIndex = 10
        Me.lbCSD_Tipo.Text = "Tipo de Certificado"
        Me.lbCSD_Tipo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Verif_Pass
        '
        Me.txCSD_Verif_Pass.BackColor = System.Drawing.Color.White
        Me.txCSD_Verif_Pass.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_Verif_Pass.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Verif_Pass.Location = New System.Drawing.Point(324, 424)
        Me.txCSD_Verif_Pass.MaxLength = 250
        Me.txCSD_Verif_Pass.Name = "txCSD_Verif_Pass"
        Me.txCSD_Verif_Pass.Size = New System.Drawing.Size(430, 21)
        Me.txCSD_Verif_Pass.TabIndex = 27
        Me.txCSD_Verif_Pass.Tag = "CSD_CP_Llave"
        '
        'lbCSD_Verif_Pass
        '
        Me.lbCSD_Verif_Pass.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_Verif_Pass.Location = New System.Drawing.Point(8, 424)
        Me.lbCSD_Verif_Pass.Name = "lbCSD_Verif_Pass"
        Me.lbCSD_Verif_Pass.Size = New System.Drawing.Size(312, 21)
        Me.lbCSD_Verif_Pass.TabIndex = 26
        Me.lbCSD_Verif_Pass.Text = "Verificación de la contraseña de la Clave Privada"
        Me.lbCSD_Verif_Pass.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Key
        '
        Me.txCSD_Key.BackColor = System.Drawing.Color.White
        Me.txCSD_Key.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_Key.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Key.Location = New System.Drawing.Point(250, 123)
        Me.txCSD_Key.MaxLength = 0
        Me.txCSD_Key.Multiline = true
        Me.txCSD_Key.Name = "txCSD_Key"
        Me.txCSD_Key.Size = New System.Drawing.Size(486, 40)
        Me.txCSD_Key.TabIndex = 9
        Me.txCSD_Key.Tag = ""
        '
        'lbCSD_Key
        '
        Me.lbCSD_Key.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_Key.Location = New System.Drawing.Point(5, 123)
        Me.lbCSD_Key.Name = "lbCSD_Key"
        Me.lbCSD_Key.Size = New System.Drawing.Size(240, 40)
        Me.lbCSD_Key.TabIndex = 8
        Me.lbCSD_Key.Text = "Ubicación del archivo de la Clave Privada (Archivo .key)"
        Me.lbCSD_Key.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Cer
        '
        Me.txCSD_Cer.BackColor = System.Drawing.Color.White
        Me.txCSD_Cer.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_Cer.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Cer.Location = New System.Drawing.Point(250, 77)
        Me.txCSD_Cer.MaxLength = 0
        Me.txCSD_Cer.Multiline = true
        Me.txCSD_Cer.Name = "txCSD_Cer"
        Me.txCSD_Cer.Size = New System.Drawing.Size(486, 40)
        Me.txCSD_Cer.TabIndex = 7
        Me.txCSD_Cer.Tag = ""
        '
        'lbCSD_Cer
        '
        Me.lbCSD_Cer.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_Cer.Location = New System.Drawing.Point(5, 77)
        Me.lbCSD_Cer.Name = "lbCSD_Cer"
        Me.lbCSD_Cer.Size = New System.Drawing.Size(240, 40)
        Me.lbCSD_Cer.TabIndex = 6
        Me.lbCSD_Cer.Text = "Ubicación del archivo del Certificado de Sello Digital (Archivo .cer)"
        Me.lbCSD_Cer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_Clave
        '
        Me.txCSD_Clave.BackColor = System.Drawing.Color.White
        Me.txCSD_Clave.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_Clave.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_Clave.Location = New System.Drawing.Point(250, 50)
        Me.txCSD_Clave.MaxLength = 250
        Me.txCSD_Clave.Name = "txCSD_Clave"
        Me.txCSD_Clave.Size = New System.Drawing.Size(190, 21)
        Me.txCSD_Clave.TabIndex = 3
        Me.txCSD_Clave.Tag = "CSD_Clave"
        '
        'lbCSD_Clave
        '
        Me.lbCSD_Clave.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_Clave.Location = New System.Drawing.Point(5, 50)
        Me.lbCSD_Clave.Name = "lbCSD_Clave"
        Me.lbCSD_Clave.Size = New System.Drawing.Size(240, 21)
        Me.lbCSD_Clave.TabIndex = 2
        Me.lbCSD_Clave.Text = "Contraseña de Clave Privada"
        Me.lbCSD_Clave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txCSD_RFC
        '
        Me.txCSD_RFC.BackColor = System.Drawing.Color.White
        Me.txCSD_RFC.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txCSD_RFC.ForeColor = System.Drawing.Color.Navy
        Me.txCSD_RFC.Location = New System.Drawing.Point(250, 10)
        Me.txCSD_RFC.MaxLength = 250
        Me.txCSD_RFC.Name = "txCSD_RFC"
        Me.txCSD_RFC.Size = New System.Drawing.Size(190, 21)
        Me.txCSD_RFC.TabIndex = 1
        Me.txCSD_RFC.Tag = "EM_RFC"
        '
        'lbCSD_RFC
        '
        Me.lbCSD_RFC.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbCSD_RFC.Location = New System.Drawing.Point(5, 10)
        Me.lbCSD_RFC.Name = "lbCSD_RFC"
        Me.lbCSD_RFC.Size = New System.Drawing.Size(240, 21)
        Me.lbCSD_RFC.TabIndex = 0
        Me.lbCSD_RFC.Text = "R.F.C. de la empresa"
        Me.lbCSD_RFC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmEM_CSD_Nuevo
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(784, 511)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ts1)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 550)
        Me.Name = "frmEM_CSD_Nuevo"
        Me.Text = "Cargar eFirma / Certificado de Sello Digital (CSD)"
        Me.ts1.ResumeLayout(false)
        Me.ts1.PerformLayout
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdDeshacer As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txCSD_RFC As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_RFC As System.Windows.Forms.Label
    Friend WithEvents txCSD_Key As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Key As System.Windows.Forms.Label
    Friend WithEvents txCSD_Cer As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Cer As System.Windows.Forms.Label
    Friend WithEvents txCSD_Clave As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Clave As System.Windows.Forms.Label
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
    Friend WithEvents txCSD_Tipo As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Tipo As System.Windows.Forms.Label
    Friend WithEvents txCSD_Verif_Pass As System.Windows.Forms.TextBox
    Friend WithEvents lbCSD_Verif_Pass As System.Windows.Forms.Label
    Friend WithEvents cmdValidar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdBusqKey As System.Windows.Forms.Button
    Friend WithEvents cmdBusqCer As System.Windows.Forms.Button

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUT_CorreoACE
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUT_CorreoACE))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdCorreo = New System.Windows.Forms.ToolStripButton()
        Me.cmdAdjuntar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.chkEM_Adjuntar = New System.Windows.Forms.CheckBox()
        Me.txAsunto = New System.Windows.Forms.TextBox()
        Me.lbAsunto = New System.Windows.Forms.Label()
        Me.cmdAdjuntar2 = New System.Windows.Forms.Button()
        Me.cmdAdjuntar1 = New System.Windows.Forms.Button()
        Me.txNom = New System.Windows.Forms.TextBox()
        Me.lbNom = New System.Windows.Forms.Label()
        Me.txMensaje = New System.Windows.Forms.TextBox()
        Me.lbMensaje = New System.Windows.Forms.Label()
        Me.txAdjunto1 = New System.Windows.Forms.TextBox()
        Me.lbAdjunto1 = New System.Windows.Forms.Label()
        Me.txAdjunto2 = New System.Windows.Forms.TextBox()
        Me.lbAdjunto2 = New System.Windows.Forms.Label()
        Me.txTel = New System.Windows.Forms.TextBox()
        Me.lbTel = New System.Windows.Forms.Label()
        Me.txCorreo = New System.Windows.Forms.TextBox()
        Me.lbCorreo = New System.Windows.Forms.Label()
        Me.ts1.SuspendLayout()
        Me.panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdCorreo, Me.cmdAdjuntar, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(790, 54)
        Me.ts1.TabIndex = 2
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdCorreo
        '
        Me.cmdCorreo.Image = My.Resources.Resources.Mail_2
        Me.cmdCorreo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmdCorreo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCorreo.Name = "cmdCorreo"
        Me.cmdCorreo.Size = New System.Drawing.Size(80, 51)
        Me.cmdCorreo.Text = "Enviar correo"
        Me.cmdCorreo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdAdjuntar
        '
        Me.cmdAdjuntar.Image = My.Resources.Resources.Adjunto
        Me.cmdAdjuntar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmdAdjuntar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdAdjuntar.Name = "cmdAdjuntar"
        Me.cmdAdjuntar.Size = New System.Drawing.Size(92, 51)
        Me.cmdAdjuntar.Text = "Ajuntar archivo"
        Me.cmdAdjuntar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 54)
        '
        'cmdSalir
        '
        Me.cmdSalir.Image = My.Resources.Resources.Salir
        Me.cmdSalir.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(51, 51)
        Me.cmdSalir.Text = "   Salir   "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'panel1
        '
        Me.panel1.BackColor = System.Drawing.Color.Transparent
        Me.panel1.Controls.Add(Me.chkEM_Adjuntar)
        Me.panel1.Controls.Add(Me.txAsunto)
        Me.panel1.Controls.Add(Me.lbAsunto)
        Me.panel1.Controls.Add(Me.cmdAdjuntar2)
        Me.panel1.Controls.Add(Me.cmdAdjuntar1)
        Me.panel1.Controls.Add(Me.txNom)
        Me.panel1.Controls.Add(Me.lbNom)
        Me.panel1.Controls.Add(Me.txMensaje)
        Me.panel1.Controls.Add(Me.lbMensaje)
        Me.panel1.Controls.Add(Me.txAdjunto1)
        Me.panel1.Controls.Add(Me.lbAdjunto1)
        Me.panel1.Controls.Add(Me.txAdjunto2)
        Me.panel1.Controls.Add(Me.lbAdjunto2)
        Me.panel1.Controls.Add(Me.txTel)
        Me.panel1.Controls.Add(Me.lbTel)
        Me.panel1.Controls.Add(Me.txCorreo)
        Me.panel1.Controls.Add(Me.lbCorreo)
        Me.panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.panel1.Location = New System.Drawing.Point(0, 54)
        Me.panel1.MinimumSize = New System.Drawing.Size(700, 290)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(790, 290)
        Me.panel1.TabIndex = 0
        '
        'chkEM_Adjuntar
        '
        Me.chkEM_Adjuntar.AutoSize = True
        Me.chkEM_Adjuntar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEM_Adjuntar.Location = New System.Drawing.Point(149, 256)
        Me.chkEM_Adjuntar.Name = "chkEM_Adjuntar"
        Me.chkEM_Adjuntar.Size = New System.Drawing.Size(303, 19)
        Me.chkEM_Adjuntar.TabIndex = 16
        Me.chkEM_Adjuntar.Text = " Adjuntar la empresa actual al correo electrónico"
        Me.chkEM_Adjuntar.UseVisualStyleBackColor = True
        '
        'txAsunto
        '
        Me.txAsunto.BackColor = System.Drawing.Color.White
        Me.txAsunto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txAsunto.ForeColor = System.Drawing.Color.Navy
        Me.txAsunto.Location = New System.Drawing.Point(149, 94)
        Me.txAsunto.MaxLength = 250
        Me.txAsunto.Name = "txAsunto"
        Me.txAsunto.Size = New System.Drawing.Size(260, 21)
        Me.txAsunto.TabIndex = 7
        Me.txAsunto.Tag = ""
        '
        'lbAsunto
        '
        Me.lbAsunto.AutoSize = True
        Me.lbAsunto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAsunto.Location = New System.Drawing.Point(10, 96)
        Me.lbAsunto.Name = "lbAsunto"
        Me.lbAsunto.Size = New System.Drawing.Size(53, 15)
        Me.lbAsunto.TabIndex = 6
        Me.lbAsunto.Text = "Asunto :"
        '
        'cmdAdjuntar2
        '
        Me.cmdAdjuntar2.AutoSize = True
        Me.cmdAdjuntar2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdAdjuntar2.BackColor = System.Drawing.Color.LemonChiffon
        Me.cmdAdjuntar2.Image = My.Resources.Resources.Adjunto_24
        Me.cmdAdjuntar2.Location = New System.Drawing.Point(748, 229)
        Me.cmdAdjuntar2.Name = "cmdAdjuntar2"
        Me.cmdAdjuntar2.Size = New System.Drawing.Size(30, 30)
        Me.cmdAdjuntar2.TabIndex = 15
        Me.cmdAdjuntar2.TabStop = False
        Me.cmdAdjuntar2.UseVisualStyleBackColor = False
        '
        'cmdAdjuntar1
        '
        Me.cmdAdjuntar1.AutoSize = True
        Me.cmdAdjuntar1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdAdjuntar1.BackColor = System.Drawing.Color.LemonChiffon
        Me.cmdAdjuntar1.Image = My.Resources.Resources.Adjunto_24
        Me.cmdAdjuntar1.Location = New System.Drawing.Point(748, 198)
        Me.cmdAdjuntar1.Name = "cmdAdjuntar1"
        Me.cmdAdjuntar1.Size = New System.Drawing.Size(30, 30)
        Me.cmdAdjuntar1.TabIndex = 12
        Me.cmdAdjuntar1.TabStop = False
        Me.cmdAdjuntar1.UseVisualStyleBackColor = False
        '
        'txNom
        '
        Me.txNom.BackColor = System.Drawing.Color.White
        Me.txNom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txNom.ForeColor = System.Drawing.Color.Navy
        Me.txNom.Location = New System.Drawing.Point(149, 13)
        Me.txNom.MaxLength = 250
        Me.txNom.Name = "txNom"
        Me.txNom.Size = New System.Drawing.Size(260, 21)
        Me.txNom.TabIndex = 1
        Me.txNom.Tag = ""
        '
        'lbNom
        '
        Me.lbNom.AutoSize = True
        Me.lbNom.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbNom.Location = New System.Drawing.Point(10, 15)
        Me.lbNom.Name = "lbNom"
        Me.lbNom.Size = New System.Drawing.Size(72, 15)
        Me.lbNom.TabIndex = 0
        Me.lbNom.Text = "Su nombre:"
        '
        'txMensaje
        '
        Me.txMensaje.BackColor = System.Drawing.Color.White
        Me.txMensaje.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txMensaje.ForeColor = System.Drawing.Color.Navy
        Me.txMensaje.Location = New System.Drawing.Point(149, 121)
        Me.txMensaje.MaxLength = 3000
        Me.txMensaje.Multiline = True
        Me.txMensaje.Name = "txMensaje"
        Me.txMensaje.Size = New System.Drawing.Size(629, 75)
        Me.txMensaje.TabIndex = 9
        Me.txMensaje.Tag = ""
        '
        'lbMensaje
        '
        Me.lbMensaje.AutoSize = True
        Me.lbMensaje.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMensaje.Location = New System.Drawing.Point(10, 124)
        Me.lbMensaje.Name = "lbMensaje"
        Me.lbMensaje.Size = New System.Drawing.Size(58, 15)
        Me.lbMensaje.TabIndex = 8
        Me.lbMensaje.Text = "Mensaje:"
        '
        'txAdjunto1
        '
        Me.txAdjunto1.BackColor = System.Drawing.Color.White
        Me.txAdjunto1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txAdjunto1.ForeColor = System.Drawing.Color.Navy
        Me.txAdjunto1.Location = New System.Drawing.Point(149, 202)
        Me.txAdjunto1.MaxLength = 250
        Me.txAdjunto1.Name = "txAdjunto1"
        Me.txAdjunto1.Size = New System.Drawing.Size(593, 21)
        Me.txAdjunto1.TabIndex = 11
        Me.txAdjunto1.Tag = ""
        '
        'lbAdjunto1
        '
        Me.lbAdjunto1.AutoSize = True
        Me.lbAdjunto1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAdjunto1.Location = New System.Drawing.Point(10, 205)
        Me.lbAdjunto1.Name = "lbAdjunto1"
        Me.lbAdjunto1.Size = New System.Drawing.Size(105, 15)
        Me.lbAdjunto1.TabIndex = 10
        Me.lbAdjunto1.Text = "Archivo adjunto 1"
        '
        'txAdjunto2
        '
        Me.txAdjunto2.BackColor = System.Drawing.Color.White
        Me.txAdjunto2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txAdjunto2.ForeColor = System.Drawing.Color.Navy
        Me.txAdjunto2.Location = New System.Drawing.Point(149, 229)
        Me.txAdjunto2.MaxLength = 250
        Me.txAdjunto2.Name = "txAdjunto2"
        Me.txAdjunto2.Size = New System.Drawing.Size(593, 21)
        Me.txAdjunto2.TabIndex = 14
        Me.txAdjunto2.Tag = ""
        '
        'lbAdjunto2
        '
        Me.lbAdjunto2.AutoSize = True
        Me.lbAdjunto2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAdjunto2.Location = New System.Drawing.Point(10, 232)
        Me.lbAdjunto2.Name = "lbAdjunto2"
        Me.lbAdjunto2.Size = New System.Drawing.Size(105, 15)
        Me.lbAdjunto2.TabIndex = 13
        Me.lbAdjunto2.Text = "Archivo adjunto 2"
        '
        'txTel
        '
        Me.txTel.BackColor = System.Drawing.Color.White
        Me.txTel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTel.ForeColor = System.Drawing.Color.Navy
        Me.txTel.Location = New System.Drawing.Point(149, 67)
        Me.txTel.MaxLength = 250
        Me.txTel.Name = "txTel"
        Me.txTel.Size = New System.Drawing.Size(260, 21)
        Me.txTel.TabIndex = 5
        Me.txTel.Tag = ""
        '
        'lbTel
        '
        Me.lbTel.AutoSize = True
        Me.lbTel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTel.Location = New System.Drawing.Point(10, 69)
        Me.lbTel.Name = "lbTel"
        Me.lbTel.Size = New System.Drawing.Size(58, 15)
        Me.lbTel.TabIndex = 4
        Me.lbTel.Text = "Teléfono:"
        '
        'txCorreo
        '
        Me.txCorreo.BackColor = System.Drawing.Color.White
        Me.txCorreo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txCorreo.ForeColor = System.Drawing.Color.Navy
        Me.txCorreo.Location = New System.Drawing.Point(149, 40)
        Me.txCorreo.MaxLength = 250
        Me.txCorreo.Name = "txCorreo"
        Me.txCorreo.Size = New System.Drawing.Size(260, 21)
        Me.txCorreo.TabIndex = 3
        Me.txCorreo.Tag = ""
        '
        'lbCorreo
        '
        Me.lbCorreo.AutoSize = True
        Me.lbCorreo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCorreo.Location = New System.Drawing.Point(10, 42)
        Me.lbCorreo.Name = "lbCorreo"
        Me.lbCorreo.Size = New System.Drawing.Size(133, 15)
        Me.lbCorreo.TabIndex = 2
        Me.lbCorreo.Text = "Su correo electrónico:"
        '
        'frmUT_CorreoACE
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(790, 351)
        Me.Controls.Add(Me.panel1)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 390)
        Me.Name = "frmUT_CorreoACE"
        Me.Text = "Enviar correo electrónico a Soporte - Sistemas Nimbo"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.panel1.ResumeLayout(False)
        Me.panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdCorreo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents panel1 As System.Windows.Forms.Panel
    Friend WithEvents txNom As System.Windows.Forms.TextBox
    Friend WithEvents lbNom As System.Windows.Forms.Label
    Friend WithEvents txMensaje As System.Windows.Forms.TextBox
    Friend WithEvents lbMensaje As System.Windows.Forms.Label
    Friend WithEvents txTel As System.Windows.Forms.TextBox
    Friend WithEvents lbTel As System.Windows.Forms.Label
    Friend WithEvents txCorreo As System.Windows.Forms.TextBox
    Friend WithEvents lbCorreo As System.Windows.Forms.Label
    Friend WithEvents txAdjunto1 As System.Windows.Forms.TextBox
    Friend WithEvents lbAdjunto1 As System.Windows.Forms.Label
    Friend WithEvents txAdjunto2 As System.Windows.Forms.TextBox
    Friend WithEvents lbAdjunto2 As System.Windows.Forms.Label
    Friend WithEvents cmdAdjuntar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdAdjuntar2 As System.Windows.Forms.Button
    Friend WithEvents cmdAdjuntar1 As System.Windows.Forms.Button
    Friend WithEvents txAsunto As System.Windows.Forms.TextBox
    Friend WithEvents lbAsunto As System.Windows.Forms.Label
    Friend WithEvents chkEM_Adjuntar As System.Windows.Forms.CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEMS_Alta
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEMS_Alta))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdEMS_Crea = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdEMS_Separa2 = New System.Windows.Forms.ToolStripButton()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.lbEM_Nom = New System.Windows.Forms.Label()
        Me.txEM_Nom = New System.Windows.Forms.TextBox()
        Me.txEM_Carpeta = New System.Windows.Forms.TextBox()
        Me.lbEM_Carpeta = New System.Windows.Forms.Label()
        Me.txEM_RFC = New System.Windows.Forms.TextBox()
        Me.lbEM_RFC = New System.Windows.Forms.Label()
        Me.lbEjercicio = New System.Windows.Forms.Label()
        Me.cbEjercicio = New System.Windows.Forms.ComboBox()
        Me.chkRFC_NomArchivo = New System.Windows.Forms.CheckBox()
        Me.lbImportar = New System.Windows.Forms.Label()
        Me.chkModUbic = New System.Windows.Forms.CheckBox()
        Me.cbMateria = New System.Windows.Forms.ComboBox()
        Me.lbMateria = New System.Windows.Forms.Label()
        Me.ts1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdEMS_Crea, Me.ToolStripSeparator1, Me.cmdEMS_Separa2, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(715, 46)
        Me.ts1.TabIndex = 10
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdEMS_Crea
        '
        Me.cmdEMS_Crea.Image = Global.ZenroRel.My.Resources.Resources.Check_24
        Me.cmdEMS_Crea.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEMS_Crea.Name = "cmdEMS_Crea"
        Me.cmdEMS_Crea.Size = New System.Drawing.Size(93, 43)
        Me.cmdEMS_Crea.Text = " Crear Empresa "
        Me.cmdEMS_Crea.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 46)
        '
        'cmdEMS_Separa2
        '
        Me.cmdEMS_Separa2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.None
        Me.cmdEMS_Separa2.Enabled = False
        Me.cmdEMS_Separa2.Image = CType(resources.GetObject("cmdEMS_Separa2.Image"), System.Drawing.Image)
        Me.cmdEMS_Separa2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEMS_Separa2.Name = "cmdEMS_Separa2"
        Me.cmdEMS_Separa2.Size = New System.Drawing.Size(23, 43)
        Me.cmdEMS_Separa2.Text = "ToolStripButton1"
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
        'lbEM_Nom
        '
        Me.lbEM_Nom.AutoSize = True
        Me.lbEM_Nom.BackColor = System.Drawing.Color.White
        Me.lbEM_Nom.Location = New System.Drawing.Point(12, 63)
        Me.lbEM_Nom.Name = "lbEM_Nom"
        Me.lbEM_Nom.Size = New System.Drawing.Size(149, 16)
        Me.lbEM_Nom.TabIndex = 0
        Me.lbEM_Nom.Text = "Nombre de la Empresa :"
        '
        'txEM_Nom
        '
        Me.txEM_Nom.Location = New System.Drawing.Point(167, 60)
        Me.txEM_Nom.MaxLength = 250
        Me.txEM_Nom.Name = "txEM_Nom"
        Me.txEM_Nom.Size = New System.Drawing.Size(536, 22)
        Me.txEM_Nom.TabIndex = 1
        '
        'txEM_Carpeta
        '
        Me.txEM_Carpeta.BackColor = System.Drawing.Color.White
        Me.txEM_Carpeta.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txEM_Carpeta.ForeColor = System.Drawing.Color.Navy
        Me.txEM_Carpeta.Location = New System.Drawing.Point(167, 144)
        Me.txEM_Carpeta.MaxLength = 50
        Me.txEM_Carpeta.Name = "txEM_Carpeta"
        Me.txEM_Carpeta.Size = New System.Drawing.Size(189, 22)
        Me.txEM_Carpeta.TabIndex = 8
        '
        'lbEM_Carpeta
        '
        Me.lbEM_Carpeta.AutoSize = True
        Me.lbEM_Carpeta.BackColor = System.Drawing.Color.White
        Me.lbEM_Carpeta.Location = New System.Drawing.Point(12, 147)
        Me.lbEM_Carpeta.Name = "lbEM_Carpeta"
        Me.lbEM_Carpeta.Size = New System.Drawing.Size(116, 16)
        Me.lbEM_Carpeta.TabIndex = 7
        Me.lbEM_Carpeta.Text = "Carpeta a Utilizar :"
        '
        'txEM_RFC
        '
        Me.txEM_RFC.Location = New System.Drawing.Point(167, 88)
        Me.txEM_RFC.MaxLength = 250
        Me.txEM_RFC.Name = "txEM_RFC"
        Me.txEM_RFC.Size = New System.Drawing.Size(189, 22)
        Me.txEM_RFC.TabIndex = 3
        '
        'lbEM_RFC
        '
        Me.lbEM_RFC.AutoSize = True
        Me.lbEM_RFC.BackColor = System.Drawing.Color.White
        Me.lbEM_RFC.Location = New System.Drawing.Point(12, 91)
        Me.lbEM_RFC.Name = "lbEM_RFC"
        Me.lbEM_RFC.Size = New System.Drawing.Size(130, 16)
        Me.lbEM_RFC.TabIndex = 2
        Me.lbEM_RFC.Text = "RFC de la Empresa :"
        '
        'lbEjercicio
        '
        Me.lbEjercicio.AutoSize = True
        Me.lbEjercicio.BackColor = System.Drawing.Color.White
        Me.lbEjercicio.Location = New System.Drawing.Point(12, 119)
        Me.lbEjercicio.Name = "lbEjercicio"
        Me.lbEjercicio.Size = New System.Drawing.Size(105, 16)
        Me.lbEjercicio.TabIndex = 5
        Me.lbEjercicio.Text = "Ejercicio actual :"
        '
        'cbEjercicio
        '
        Me.cbEjercicio.FormattingEnabled = True
        Me.cbEjercicio.Location = New System.Drawing.Point(167, 116)
        Me.cbEjercicio.Name = "cbEjercicio"
        Me.cbEjercicio.Size = New System.Drawing.Size(110, 24)
        Me.cbEjercicio.TabIndex = 6
        '
        'chkRFC_NomArchivo
        '
        Me.chkRFC_NomArchivo.AutoSize = True
        Me.chkRFC_NomArchivo.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRFC_NomArchivo.Location = New System.Drawing.Point(362, 90)
        Me.chkRFC_NomArchivo.Name = "chkRFC_NomArchivo"
        Me.chkRFC_NomArchivo.Size = New System.Drawing.Size(350, 17)
        Me.chkRFC_NomArchivo.TabIndex = 4
        Me.chkRFC_NomArchivo.Text = "Utilizar el RFC para generar el nombre de los archivos de la empresa"
        Me.chkRFC_NomArchivo.UseVisualStyleBackColor = True
        '
        'lbImportar
        '
        Me.lbImportar.AutoSize = True
        Me.lbImportar.BackColor = System.Drawing.Color.Red
        Me.lbImportar.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbImportar.ForeColor = System.Drawing.Color.White
        Me.lbImportar.Location = New System.Drawing.Point(415, 150)
        Me.lbImportar.Name = "lbImportar"
        Me.lbImportar.Size = New System.Drawing.Size(288, 16)
        Me.lbImportar.TabIndex = 11
        Me.lbImportar.Text = "IMPORTANDO RESPALDO DE UNA EMPRESA"
        Me.lbImportar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbImportar.Visible = False
        '
        'chkModUbic
        '
        Me.chkModUbic.AutoSize = True
        Me.chkModUbic.Font = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkModUbic.Location = New System.Drawing.Point(362, 90)
        Me.chkModUbic.Name = "chkModUbic"
        Me.chkModUbic.Size = New System.Drawing.Size(295, 17)
        Me.chkModUbic.TabIndex = 12
        Me.chkModUbic.Text = "Modificar el nombre de la carpeta original de la empresa"
        Me.chkModUbic.UseVisualStyleBackColor = True
        Me.chkModUbic.Visible = False
        '
        'cbMateria
        '
        Me.cbMateria.FormattingEnabled = True
        Me.cbMateria.Location = New System.Drawing.Point(167, 172)
        Me.cbMateria.Name = "cbMateria"
        Me.cbMateria.Size = New System.Drawing.Size(536, 24)
        Me.cbMateria.TabIndex = 20
        '
        'lbMateria
        '
        Me.lbMateria.AutoSize = True
        Me.lbMateria.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbMateria.Location = New System.Drawing.Point(12, 176)
        Me.lbMateria.Name = "lbMateria"
        Me.lbMateria.Size = New System.Drawing.Size(108, 15)
        Me.lbMateria.TabIndex = 19
        Me.lbMateria.Text = "Materia asignada:"
        Me.lbMateria.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmEMS_Alta
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(715, 209)
        Me.Controls.Add(Me.cbMateria)
        Me.Controls.Add(Me.lbMateria)
        Me.Controls.Add(Me.chkModUbic)
        Me.Controls.Add(Me.lbImportar)
        Me.Controls.Add(Me.chkRFC_NomArchivo)
        Me.Controls.Add(Me.cbEjercicio)
        Me.Controls.Add(Me.lbEjercicio)
        Me.Controls.Add(Me.txEM_RFC)
        Me.Controls.Add(Me.lbEM_RFC)
        Me.Controls.Add(Me.txEM_Carpeta)
        Me.Controls.Add(Me.lbEM_Carpeta)
        Me.Controls.Add(Me.txEM_Nom)
        Me.Controls.Add(Me.lbEM_Nom)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MinimumSize = New System.Drawing.Size(600, 160)
        Me.Name = "frmEMS_Alta"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Alta de Empresas"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdEMS_Crea As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdEMS_Separa2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbEM_Nom As System.Windows.Forms.Label
    Friend WithEvents txEM_Nom As System.Windows.Forms.TextBox
    Friend WithEvents txEM_Carpeta As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_Carpeta As System.Windows.Forms.Label
    Friend WithEvents txEM_RFC As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_RFC As System.Windows.Forms.Label
    Friend WithEvents lbEjercicio As System.Windows.Forms.Label
    Friend WithEvents cbEjercicio As System.Windows.Forms.ComboBox
    Friend WithEvents chkRFC_NomArchivo As System.Windows.Forms.CheckBox
    Friend WithEvents lbImportar As System.Windows.Forms.Label
    Friend WithEvents chkModUbic As System.Windows.Forms.CheckBox
    Friend WithEvents cbMateria As ComboBox
    Friend WithEvents lbMateria As Label
End Class

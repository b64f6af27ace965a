<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUS_Alta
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUS_Alta))
        Me.lbUS_Nom = New System.Windows.Forms.Label()
        Me.txUS_Nom = New System.Windows.Forms.TextBox()
        Me.txUS_Clave1 = New System.Windows.Forms.TextBox()
        Me.lbUS_Clave1 = New System.Windows.Forms.Label()
        Me.txUS_Clave2 = New System.Windows.Forms.TextBox()
        Me.lbUS_Clave2 = New System.Windows.Forms.Label()
        Me.panAcciones = New System.Windows.Forms.Panel()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txUS_NomAct = New System.Windows.Forms.TextBox()
        Me.lbUS_NomAct = New System.Windows.Forms.Label()
        Me.txUS_ClaveAct = New System.Windows.Forms.TextBox()
        Me.lbUS_ClaveAct = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.fraAdmin = New System.Windows.Forms.GroupBox()
        Me.chkNoUs = New System.Windows.Forms.CheckBox()
        Me.chkNoAdmin = New System.Windows.Forms.CheckBox()
        Me.chkAdmin = New System.Windows.Forms.CheckBox()
        Me.panPassword = New System.Windows.Forms.Panel()
        Me.lbUsVerificacion2 = New System.Windows.Forms.Label()
        Me.lbUsVerificacion = New System.Windows.Forms.Label()
        Me.txUsVerificacion = New System.Windows.Forms.TextBox()
        Me.lbUS_ClaveVerif = New System.Windows.Forms.Label()
        Me.chkUS_Asignar = New System.Windows.Forms.CheckBox()
        Me.panAcciones.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.fraAdmin.SuspendLayout()
        Me.panPassword.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbUS_Nom
        '
        Me.lbUS_Nom.AutoSize = True
        Me.lbUS_Nom.Location = New System.Drawing.Point(10, 14)
        Me.lbUS_Nom.Name = "lbUS_Nom"
        Me.lbUS_Nom.Size = New System.Drawing.Size(122, 16)
        Me.lbUS_Nom.TabIndex = 0
        Me.lbUS_Nom.Text = "Nombre del Usuario"
        '
        'txUS_Nom
        '
        Me.txUS_Nom.Location = New System.Drawing.Point(190, 12)
        Me.txUS_Nom.MaxLength = 100
        Me.txUS_Nom.Name = "txUS_Nom"
        Me.txUS_Nom.Size = New System.Drawing.Size(245, 22)
        Me.txUS_Nom.TabIndex = 1
        '
        'txUS_Clave1
        '
        Me.txUS_Clave1.Location = New System.Drawing.Point(190, 52)
        Me.txUS_Clave1.MaxLength = 12
        Me.txUS_Clave1.Name = "txUS_Clave1"
        Me.txUS_Clave1.Size = New System.Drawing.Size(150, 22)
        Me.txUS_Clave1.TabIndex = 3
        '
        'lbUS_Clave1
        '
        Me.lbUS_Clave1.AutoSize = True
        Me.lbUS_Clave1.Location = New System.Drawing.Point(10, 54)
        Me.lbUS_Clave1.Name = "lbUS_Clave1"
        Me.lbUS_Clave1.Size = New System.Drawing.Size(139, 16)
        Me.lbUS_Clave1.TabIndex = 2
        Me.lbUS_Clave1.Text = "Contraseña de Acceso"
        '
        'txUS_Clave2
        '
        Me.txUS_Clave2.Location = New System.Drawing.Point(190, 82)
        Me.txUS_Clave2.MaxLength = 12
        Me.txUS_Clave2.Name = "txUS_Clave2"
        Me.txUS_Clave2.Size = New System.Drawing.Size(150, 22)
        Me.txUS_Clave2.TabIndex = 5
        '
        'lbUS_Clave2
        '
        Me.lbUS_Clave2.AutoSize = True
        Me.lbUS_Clave2.Location = New System.Drawing.Point(10, 85)
        Me.lbUS_Clave2.Name = "lbUS_Clave2"
        Me.lbUS_Clave2.Size = New System.Drawing.Size(171, 16)
        Me.lbUS_Clave2.TabIndex = 4
        Me.lbUS_Clave2.Text = "Confirmación de Contraseña"
        '
        'panAcciones
        '
        Me.panAcciones.BackColor = System.Drawing.SystemColors.ControlDark
        Me.panAcciones.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panAcciones.Controls.Add(Me.cmdCancelar)
        Me.panAcciones.Controls.Add(Me.cmdOK)
        Me.panAcciones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panAcciones.Location = New System.Drawing.Point(0, 414)
        Me.panAcciones.Name = "panAcciones"
        Me.panAcciones.Size = New System.Drawing.Size(451, 80)
        Me.panAcciones.TabIndex = 3
        '
        'cmdCancelar
        '
        Me.cmdCancelar.FlatAppearance.BorderSize = 0
        Me.cmdCancelar.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancelar.Image = My.Resources.Resources.Borrar_24
        Me.cmdCancelar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancelar.Location = New System.Drawing.Point(225, 10)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(150, 60)
        Me.cmdCancelar.TabIndex = 1
        Me.cmdCancelar.Text = vbCrLf & vbCrLf & "CANCELAR"
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.FlatAppearance.BorderSize = 0
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Image = My.Resources.Resources.Check_241
        Me.cmdOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOK.Location = New System.Drawing.Point(75, 10)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(150, 60)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = vbCrLf & vbCrLf & "ACEPTAR"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'txUS_NomAct
        '
        Me.txUS_NomAct.BackColor = System.Drawing.Color.White
        Me.txUS_NomAct.Location = New System.Drawing.Point(190, 11)
        Me.txUS_NomAct.MaxLength = 100
        Me.txUS_NomAct.Name = "txUS_NomAct"
        Me.txUS_NomAct.ReadOnly = True
        Me.txUS_NomAct.Size = New System.Drawing.Size(245, 22)
        Me.txUS_NomAct.TabIndex = 1
        '
        'lbUS_NomAct
        '
        Me.lbUS_NomAct.AutoSize = True
        Me.lbUS_NomAct.Location = New System.Drawing.Point(10, 14)
        Me.lbUS_NomAct.Name = "lbUS_NomAct"
        Me.lbUS_NomAct.Size = New System.Drawing.Size(162, 16)
        Me.lbUS_NomAct.TabIndex = 0
        Me.lbUS_NomAct.Text = "Nombre Actual del Usuario"
        '
        'txUS_ClaveAct
        '
        Me.txUS_ClaveAct.Location = New System.Drawing.Point(190, 39)
        Me.txUS_ClaveAct.MaxLength = 12
        Me.txUS_ClaveAct.Name = "txUS_ClaveAct"
        Me.txUS_ClaveAct.Size = New System.Drawing.Size(150, 22)
        Me.txUS_ClaveAct.TabIndex = 3
        '
        'lbUS_ClaveAct
        '
        Me.lbUS_ClaveAct.AutoSize = True
        Me.lbUS_ClaveAct.Location = New System.Drawing.Point(10, 41)
        Me.lbUS_ClaveAct.Name = "lbUS_ClaveAct"
        Me.lbUS_ClaveAct.Size = New System.Drawing.Size(179, 16)
        Me.lbUS_ClaveAct.TabIndex = 2
        Me.lbUS_ClaveAct.Text = "Contraseña Actual de Acceso"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txUS_NomAct)
        Me.Panel2.Controls.Add(Me.txUS_ClaveAct)
        Me.Panel2.Controls.Add(Me.lbUS_NomAct)
        Me.Panel2.Controls.Add(Me.lbUS_ClaveAct)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(451, 71)
        Me.Panel2.TabIndex = 0
        '
        'fraAdmin
        '
        Me.fraAdmin.BackColor = System.Drawing.SystemColors.Control
        Me.fraAdmin.Controls.Add(Me.chkNoUs)
        Me.fraAdmin.Controls.Add(Me.chkNoAdmin)
        Me.fraAdmin.Controls.Add(Me.chkAdmin)
        Me.fraAdmin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAdmin.Location = New System.Drawing.Point(13, 273)
        Me.fraAdmin.Name = "fraAdmin"
        Me.fraAdmin.Size = New System.Drawing.Size(422, 135)
        Me.fraAdmin.TabIndex = 2
        Me.fraAdmin.TabStop = False
        Me.fraAdmin.Text = "  Opciones para administrar el sistema  "
        '
        'chkNoUs
        '
        Me.chkNoUs.AutoSize = True
        Me.chkNoUs.Location = New System.Drawing.Point(18, 99)
        Me.chkNoUs.Name = "chkNoUs"
        Me.chkNoUs.Size = New System.Drawing.Size(240, 20)
        Me.chkNoUs.TabIndex = 2
        Me.chkNoUs.Text = " No manejar usuarios en el programa"
        Me.chkNoUs.UseVisualStyleBackColor = True
        '
        'chkNoAdmin
        '
        Me.chkNoAdmin.AutoSize = True
        Me.chkNoAdmin.Location = New System.Drawing.Point(18, 64)
        Me.chkNoAdmin.Name = "chkNoAdmin"
        Me.chkNoAdmin.Size = New System.Drawing.Size(250, 20)
        Me.chkNoAdmin.TabIndex = 1
        Me.chkNoAdmin.Text = " No manejar administrador del sistema"
        Me.chkNoAdmin.UseVisualStyleBackColor = True
        '
        'chkAdmin
        '
        Me.chkAdmin.AutoSize = True
        Me.chkAdmin.Location = New System.Drawing.Point(18, 29)
        Me.chkAdmin.Name = "chkAdmin"
        Me.chkAdmin.Size = New System.Drawing.Size(359, 20)
        Me.chkAdmin.TabIndex = 0
        Me.chkAdmin.Text = " Utilizar usuario actual como el administrador del sistema"
        Me.chkAdmin.UseVisualStyleBackColor = True
        '
        'panPassword
        '
        Me.panPassword.Controls.Add(Me.lbUsVerificacion2)
        Me.panPassword.Controls.Add(Me.lbUsVerificacion)
        Me.panPassword.Controls.Add(Me.txUsVerificacion)
        Me.panPassword.Controls.Add(Me.txUS_Nom)
        Me.panPassword.Controls.Add(Me.lbUS_Nom)
        Me.panPassword.Controls.Add(Me.lbUS_Clave1)
        Me.panPassword.Controls.Add(Me.txUS_Clave1)
        Me.panPassword.Controls.Add(Me.lbUS_Clave2)
        Me.panPassword.Controls.Add(Me.txUS_Clave2)
        Me.panPassword.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPassword.Location = New System.Drawing.Point(0, 71)
        Me.panPassword.Name = "panPassword"
        Me.panPassword.Size = New System.Drawing.Size(451, 165)
        Me.panPassword.TabIndex = 1
        '
        'lbUsVerificacion2
        '
        Me.lbUsVerificacion2.AutoSize = True
        Me.lbUsVerificacion2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbUsVerificacion2.ForeColor = System.Drawing.Color.Black
        Me.lbUsVerificacion2.Location = New System.Drawing.Point(10, 138)
        Me.lbUsVerificacion2.Name = "lbUsVerificacion2"
        Me.lbUsVerificacion2.Size = New System.Drawing.Size(332, 14)
        Me.lbUsVerificacion2.TabIndex = 8
        Me.lbUsVerificacion2.Text = "** Solicitar verificación a Soporte Demo al 55-5555-0100"
        '
        'lbUsVerificacion
        '
        Me.lbUsVerificacion.AutoSize = True
        Me.lbUsVerificacion.Location = New System.Drawing.Point(10, 116)
        Me.lbUsVerificacion.Name = "lbUsVerificacion"
        Me.lbUsVerificacion.Size = New System.Drawing.Size(140, 16)
        Me.lbUsVerificacion.TabIndex = 7
        Me.lbUsVerificacion.Text = "Verificacion de Usuario"
        '
        'txUsVerificacion
        '
        Me.txUsVerificacion.Location = New System.Drawing.Point(190, 113)
        Me.txUsVerificacion.MaxLength = 60
        Me.txUsVerificacion.Name = "txUsVerificacion"
        Me.txUsVerificacion.Size = New System.Drawing.Size(150, 22)
        Me.txUsVerificacion.TabIndex = 6
        '
        'lbUS_ClaveVerif
        '
        Me.lbUS_ClaveVerif.AutoSize = True
        Me.lbUS_ClaveVerif.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbUS_ClaveVerif.ForeColor = System.Drawing.Color.Red
        Me.lbUS_ClaveVerif.Location = New System.Drawing.Point(287, 225)
        Me.lbUS_ClaveVerif.Name = "lbUS_ClaveVerif"
        Me.lbUS_ClaveVerif.Size = New System.Drawing.Size(148, 14)
        Me.lbUS_ClaveVerif.TabIndex = 6
        Me.lbUS_ClaveVerif.Text = "Contraseñas no coincidentes"
        '
        'chkUS_Asignar
        '
        Me.chkUS_Asignar.AutoSize = True
        Me.chkUS_Asignar.Location = New System.Drawing.Point(31, 242)
        Me.chkUS_Asignar.Name = "chkUS_Asignar"
        Me.chkUS_Asignar.Size = New System.Drawing.Size(219, 20)
        Me.chkUS_Asignar.TabIndex = 4
        Me.chkUS_Asignar.Text = " Asignar usuario al equipo actual "
        Me.chkUS_Asignar.UseVisualStyleBackColor = True
        Me.chkUS_Asignar.Visible = False
        '
        'frmUS_Alta
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(451, 494)
        Me.Controls.Add(Me.lbUS_ClaveVerif)
        Me.Controls.Add(Me.chkUS_Asignar)
        Me.Controls.Add(Me.panPassword)
        Me.Controls.Add(Me.fraAdmin)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.panAcciones)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MinimizeBox = False
        Me.Name = "frmUS_Alta"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Alta de Usuarios"
        Me.panAcciones.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.fraAdmin.ResumeLayout(False)
        Me.fraAdmin.PerformLayout()
        Me.panPassword.ResumeLayout(False)
        Me.panPassword.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbUS_Nom As System.Windows.Forms.Label
    Friend WithEvents txUS_Nom As System.Windows.Forms.TextBox
    Friend WithEvents txUS_Clave1 As System.Windows.Forms.TextBox
    Friend WithEvents lbUS_Clave1 As System.Windows.Forms.Label
    Friend WithEvents txUS_Clave2 As System.Windows.Forms.TextBox
    Friend WithEvents lbUS_Clave2 As System.Windows.Forms.Label
    Friend WithEvents panAcciones As System.Windows.Forms.Panel
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txUS_NomAct As System.Windows.Forms.TextBox
    Friend WithEvents lbUS_NomAct As System.Windows.Forms.Label
    Friend WithEvents txUS_ClaveAct As System.Windows.Forms.TextBox
    Friend WithEvents lbUS_ClaveAct As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents fraAdmin As System.Windows.Forms.GroupBox
    Friend WithEvents chkNoUs As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoAdmin As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdmin As System.Windows.Forms.CheckBox
    Friend WithEvents panPassword As System.Windows.Forms.Panel
    Friend WithEvents lbUS_ClaveVerif As System.Windows.Forms.Label
    Friend WithEvents chkUS_Asignar As System.Windows.Forms.CheckBox
    Friend WithEvents lbUsVerificacion As Label
    Friend WithEvents txUsVerificacion As TextBox
    Friend WithEvents lbUsVerificacion2 As Label
End Class

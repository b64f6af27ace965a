<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAY_AcercaDe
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAY_AcercaDe))
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lb01 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pic01 = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lb02 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lb03 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.ll04 = New System.Windows.Forms.LinkLabel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.ll03 = New System.Windows.Forms.LinkLabel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.ll02 = New System.Windows.Forms.LinkLabel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.ll01 = New System.Windows.Forms.LinkLabel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.lb04 = New System.Windows.Forms.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.lbAutoriza = New System.Windows.Forms.Label()
        Me.lbRegistradoA = New System.Windows.Forms.Label()
        Me.lb05 = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.lbTipoInst = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.ll05 = New System.Windows.Forms.LinkLabel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.cmdDAO = New System.Windows.Forms.Button()
        Me.cmdAceptar = New System.Windows.Forms.Button()
        Me.lbVersion = New System.Windows.Forms.Label()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.pic01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.lb01)
        Me.Panel2.Location = New System.Drawing.Point(170, 12)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(540, 55)
        Me.Panel2.TabIndex = 5
        '
        'lb01
        '
        Me.lb01.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lb01.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb01.Font = New System.Drawing.Font("Arial", 16.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb01.ForeColor = System.Drawing.Color.White
        Me.lb01.Location = New System.Drawing.Point(0, 0)
        Me.lb01.Name = "lb01"
        Me.lb01.Size = New System.Drawing.Size(536, 51)
        Me.lb01.TabIndex = 5
        Me.lb01.Text = "Servicios Fiscales Delta, S.A. de C.V."
        Me.lb01.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.pic01)
        Me.Panel1.Location = New System.Drawing.Point(10, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(160, 160)
        Me.Panel1.TabIndex = 6
        '
        'pic01
        '
        Me.pic01.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pic01.BackColor = System.Drawing.Color.Black
        Me.pic01.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pic01.Image = My.Resources.Resources.ACE_Logo_150
        Me.pic01.Location = New System.Drawing.Point(3, 3)
        Me.pic01.Name = "pic01"
        Me.pic01.Size = New System.Drawing.Size(150, 150)
        Me.pic01.TabIndex = 4
        Me.pic01.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.lb02)
        Me.Panel3.Location = New System.Drawing.Point(170, 67)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(539, 55)
        Me.Panel3.TabIndex = 7
        '
        'lb02
        '
        Me.lb02.BackColor = System.Drawing.Color.Black
        Me.lb02.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb02.Font = New System.Drawing.Font("Arial", 16.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb02.ForeColor = System.Drawing.Color.White
        Me.lb02.Location = New System.Drawing.Point(0, 0)
        Me.lb02.Name = "lb02"
        Me.lb02.Size = New System.Drawing.Size(535, 51)
        Me.lb02.TabIndex = 5
        Me.lb02.Text = "ZenroRel v 1.00"
        Me.lb02.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.lb03)
        Me.Panel4.Location = New System.Drawing.Point(10, 172)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(700, 80)
        Me.Panel4.TabIndex = 6
        '
        'lb03
        '
        Me.lb03.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lb03.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb03.Font = New System.Drawing.Font("Arial", 13.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb03.ForeColor = System.Drawing.Color.Navy
        Me.lb03.Location = New System.Drawing.Point(0, 0)
        Me.lb03.Name = "lb03"
        Me.lb03.Size = New System.Drawing.Size(696, 76)
        Me.lb03.TabIndex = 5
        Me.lb03.Text = "Av. Ejemplo No. 100, Col. Centro, Ciudad Ejemplo, Estado"
        Me.lb03.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel5.Controls.Add(Me.Panel9)
        Me.Panel5.Controls.Add(Me.Panel8)
        Me.Panel5.Controls.Add(Me.Panel7)
        Me.Panel5.Controls.Add(Me.Panel6)
        Me.Panel5.Location = New System.Drawing.Point(10, 252)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(700, 57)
        Me.Panel5.TabIndex = 8
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.ll04)
        Me.Panel9.Location = New System.Drawing.Point(350, 26)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(350, 25)
        Me.Panel9.TabIndex = 15
        '
        'll04
        '
        Me.ll04.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ll04.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ll04.LinkColor = System.Drawing.Color.Navy
        Me.ll04.Location = New System.Drawing.Point(0, 0)
        Me.ll04.Name = "ll04"
        Me.ll04.Size = New System.Drawing.Size(350, 25)
        Me.ll04.TabIndex = 0
        Me.ll04.TabStop = True
        Me.ll04.Text = "soporte@ejemplo-norte.example"
        Me.ll04.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.ll03)
        Me.Panel8.Location = New System.Drawing.Point(0, 26)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(350, 25)
        Me.Panel8.TabIndex = 14
        '
        'll03
        '
        Me.ll03.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ll03.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ll03.LinkColor = System.Drawing.Color.Navy
        Me.ll03.Location = New System.Drawing.Point(0, 0)
        Me.ll03.Name = "ll03"
        Me.ll03.Size = New System.Drawing.Size(350, 25)
        Me.ll03.TabIndex = 0
        Me.ll03.TabStop = True
        Me.ll03.Text = "soporte@ejemplo-sur.example "
        Me.ll03.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.ll02)
        Me.Panel7.Location = New System.Drawing.Point(340, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(350, 25)
        Me.Panel7.TabIndex = 13
        '
        'll02
        '
        Me.ll02.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ll02.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ll02.LinkColor = System.Drawing.Color.Navy
        Me.ll02.Location = New System.Drawing.Point(0, 0)
        Me.ll02.Name = "ll02"
        Me.ll02.Size = New System.Drawing.Size(350, 25)
        Me.ll02.TabIndex = 0
        Me.ll02.TabStop = True
        Me.ll02.Text = "www.ejemplo-norte.example"
        Me.ll02.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.ll01)
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(350, 25)
        Me.Panel6.TabIndex = 10
        '
        'll01
        '
        Me.ll01.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ll01.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ll01.LinkColor = System.Drawing.Color.Navy
        Me.ll01.Location = New System.Drawing.Point(0, 0)
        Me.ll01.Name = "ll01"
        Me.ll01.Size = New System.Drawing.Size(350, 25)
        Me.ll01.TabIndex = 0
        Me.ll01.TabStop = True
        Me.ll01.Text = "www.ejemplo-sur.example"
        Me.ll01.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.Transparent
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel10.Controls.Add(Me.lb04)
        Me.Panel10.Location = New System.Drawing.Point(170, 122)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(540, 50)
        Me.Panel10.TabIndex = 9
        '
        'lb04
        '
        Me.lb04.BackColor = System.Drawing.Color.Silver
        Me.lb04.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb04.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb04.ForeColor = System.Drawing.Color.Navy
        Me.lb04.Location = New System.Drawing.Point(0, 0)
        Me.lb04.Name = "lb04"
        Me.lb04.Size = New System.Drawing.Size(536, 46)
        Me.lb04.TabIndex = 5
        Me.lb04.Text = "© 2015 Servicios Fiscales Delta, S.A. de C.V., Derechos Reservados"
        Me.lb04.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.Navy
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel11.Controls.Add(Me.lbAutoriza)
        Me.Panel11.Controls.Add(Me.lbRegistradoA)
        Me.Panel11.Controls.Add(Me.lb05)
        Me.Panel11.Location = New System.Drawing.Point(10, 311)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(700, 85)
        Me.Panel11.TabIndex = 11
        '
        'lbAutoriza
        '
        Me.lbAutoriza.BackColor = System.Drawing.Color.Transparent
        Me.lbAutoriza.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbAutoriza.Font = New System.Drawing.Font("Times New Roman", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAutoriza.ForeColor = System.Drawing.Color.White
        Me.lbAutoriza.Location = New System.Drawing.Point(0, 48)
        Me.lbAutoriza.Name = "lbAutoriza"
        Me.lbAutoriza.Size = New System.Drawing.Size(696, 28)
        Me.lbAutoriza.TabIndex = 7
        Me.lbAutoriza.Text = "-"
        Me.lbAutoriza.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbRegistradoA
        '
        Me.lbRegistradoA.BackColor = System.Drawing.Color.Transparent
        Me.lbRegistradoA.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbRegistradoA.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRegistradoA.ForeColor = System.Drawing.Color.White
        Me.lbRegistradoA.Location = New System.Drawing.Point(0, 22)
        Me.lbRegistradoA.Name = "lbRegistradoA"
        Me.lbRegistradoA.Size = New System.Drawing.Size(696, 26)
        Me.lbRegistradoA.TabIndex = 6
        Me.lbRegistradoA.Text = "-"
        Me.lbRegistradoA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb05
        '
        Me.lb05.BackColor = System.Drawing.Color.Transparent
        Me.lb05.Dock = System.Windows.Forms.DockStyle.Top
        Me.lb05.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb05.ForeColor = System.Drawing.Color.White
        Me.lb05.Location = New System.Drawing.Point(0, 0)
        Me.lb05.Name = "lb05"
        Me.lb05.Size = New System.Drawing.Size(696, 22)
        Me.lb05.TabIndex = 5
        Me.lb05.Text = "Se Autoriza el uso de este producto a :"
        Me.lb05.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.Transparent
        Me.Panel12.Controls.Add(Me.lbTipoInst)
        Me.Panel12.Location = New System.Drawing.Point(10, 395)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(700, 40)
        Me.Panel12.TabIndex = 12
        '
        'lbTipoInst
        '
        Me.lbTipoInst.BackColor = System.Drawing.Color.Transparent
        Me.lbTipoInst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbTipoInst.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoInst.ForeColor = System.Drawing.Color.Navy
        Me.lbTipoInst.Location = New System.Drawing.Point(0, 0)
        Me.lbTipoInst.Name = "lbTipoInst"
        Me.lbTipoInst.Size = New System.Drawing.Size(700, 40)
        Me.lbTipoInst.TabIndex = 5
        Me.lbTipoInst.Text = "Tipo de Instalación: SERVIDOR"
        Me.lbTipoInst.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.Color.Transparent
        Me.Panel13.Controls.Add(Me.ll05)
        Me.Panel13.Location = New System.Drawing.Point(10, 435)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(700, 25)
        Me.Panel13.TabIndex = 14
        '
        'll05
        '
        Me.ll05.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ll05.Font = New System.Drawing.Font("Arial", 11.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ll05.LinkColor = System.Drawing.Color.Navy
        Me.ll05.Location = New System.Drawing.Point(0, 0)
        Me.ll05.Name = "ll05"
        Me.ll05.Size = New System.Drawing.Size(700, 25)
        Me.ll05.TabIndex = 1
        Me.ll05.TabStop = True
        Me.ll05.Text = "Actualización de ZenroRels"
        Me.ll05.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel14
        '
        Me.Panel14.BackColor = System.Drawing.Color.Transparent
        Me.Panel14.Controls.Add(Me.cmdDAO)
        Me.Panel14.Controls.Add(Me.cmdAceptar)
        Me.Panel14.Controls.Add(Me.lbVersion)
        Me.Panel14.Location = New System.Drawing.Point(10, 465)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(700, 70)
        Me.Panel14.TabIndex = 15
        '
        'cmdDAO
        '
        Me.cmdDAO.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDAO.Image = My.Resources.Resources.Check_24
        Me.cmdDAO.Location = New System.Drawing.Point(5, 50)
        Me.cmdDAO.Name = "cmdDAO"
        Me.cmdDAO.Size = New System.Drawing.Size(20, 20)
        Me.cmdDAO.TabIndex = 7
        Me.cmdDAO.Text = "Aceptar"
        Me.cmdDAO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdDAO.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdDAO.UseVisualStyleBackColor = True
        Me.cmdDAO.Visible = False
        '
        'cmdAceptar
        '
        Me.cmdAceptar.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAceptar.Image = My.Resources.Resources.Check_24
        Me.cmdAceptar.Location = New System.Drawing.Point(273, 20)
        Me.cmdAceptar.Name = "cmdAceptar"
        Me.cmdAceptar.Size = New System.Drawing.Size(150, 40)
        Me.cmdAceptar.TabIndex = 6
        Me.cmdAceptar.Text = "Aceptar"
        Me.cmdAceptar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAceptar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdAceptar.UseVisualStyleBackColor = True
        '
        'lbVersion
        '
        Me.lbVersion.BackColor = System.Drawing.Color.Transparent
        Me.lbVersion.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lbVersion.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbVersion.ForeColor = System.Drawing.Color.Navy
        Me.lbVersion.Location = New System.Drawing.Point(0, 35)
        Me.lbVersion.Name = "lbVersion"
        Me.lbVersion.Size = New System.Drawing.Size(700, 35)
        Me.lbVersion.TabIndex = 5
        Me.lbVersion.Text = "Versión: 1.00.00.35"
        Me.lbVersion.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'frmAY_AcercaDe
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(724, 541)
        Me.Controls.Add(Me.Panel14)
        Me.Controls.Add(Me.Panel13)
        Me.Controls.Add(Me.Panel12)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(740, 580)
        Me.Name = "frmAY_AcercaDe"
        Me.Text = "Acerca de ZenroRel 1.00"
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.pic01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lb01 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pic01 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lb02 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lb03 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents ll03 As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents ll02 As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents ll01 As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents ll04 As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents lb04 As System.Windows.Forms.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents lb05 As System.Windows.Forms.Label
    Friend WithEvents lbAutoriza As System.Windows.Forms.Label
    Friend WithEvents lbRegistradoA As System.Windows.Forms.Label
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents lbTipoInst As System.Windows.Forms.Label
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents ll05 As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents lbVersion As System.Windows.Forms.Label
    Friend WithEvents cmdAceptar As Button
    Friend WithEvents cmdDAO As Button
End Class

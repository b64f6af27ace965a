<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUS_agregarEDU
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUS_agregarEDU))
        Me.lbCorreoUsuario = New System.Windows.Forms.Label()
        Me.lbTipoUsuario = New System.Windows.Forms.Label()
        Me.cbTipoUsuario = New System.Windows.Forms.ComboBox()
        Me.cbMateria = New System.Windows.Forms.ComboBox()
        Me.lbMateria = New System.Windows.Forms.Label()
        Me.txCorreoUsuario = New System.Windows.Forms.TextBox()
        Me.lbUsuario = New System.Windows.Forms.Label()
        Me.txUsuario = New System.Windows.Forms.TextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.cmdAlta = New System.Windows.Forms.Button()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbCorreoUsuario
        '
        Me.lbCorreoUsuario.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lbCorreoUsuario.Location = New System.Drawing.Point(17, 50)
        Me.lbCorreoUsuario.Name = "lbCorreoUsuario"
        Me.lbCorreoUsuario.Size = New System.Drawing.Size(162, 16)
        Me.lbCorreoUsuario.TabIndex = 0
        Me.lbCorreoUsuario.Text = "Correo del Usuario"
        '
        'lbTipoUsuario
        '
        Me.lbTipoUsuario.AutoSize = True
        Me.lbTipoUsuario.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lbTipoUsuario.Location = New System.Drawing.Point(17, 18)
        Me.lbTipoUsuario.Name = "lbTipoUsuario"
        Me.lbTipoUsuario.Size = New System.Drawing.Size(98, 16)
        Me.lbTipoUsuario.TabIndex = 1
        Me.lbTipoUsuario.Text = "Tipo de Usuario"
        '
        'cbTipoUsuario
        '
        Me.cbTipoUsuario.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.cbTipoUsuario.FormattingEnabled = True
        Me.cbTipoUsuario.Location = New System.Drawing.Point(179, 10)
        Me.cbTipoUsuario.Name = "cbTipoUsuario"
        Me.cbTipoUsuario.Size = New System.Drawing.Size(150, 24)
        Me.cbTipoUsuario.TabIndex = 2
        '
        'cbMateria
        '
        Me.cbMateria.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.cbMateria.FormattingEnabled = True
        Me.cbMateria.Location = New System.Drawing.Point(179, 110)
        Me.cbMateria.Name = "cbMateria"
        Me.cbMateria.Size = New System.Drawing.Size(245, 24)
        Me.cbMateria.TabIndex = 3
        '
        'lbMateria
        '
        Me.lbMateria.AutoSize = True
        Me.lbMateria.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lbMateria.Location = New System.Drawing.Point(17, 113)
        Me.lbMateria.Name = "lbMateria"
        Me.lbMateria.Size = New System.Drawing.Size(51, 16)
        Me.lbMateria.TabIndex = 4
        Me.lbMateria.Text = "Materia"
        '
        'txCorreoUsuario
        '
        Me.txCorreoUsuario.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.txCorreoUsuario.Location = New System.Drawing.Point(179, 47)
        Me.txCorreoUsuario.Name = "txCorreoUsuario"
        Me.txCorreoUsuario.Size = New System.Drawing.Size(245, 22)
        Me.txCorreoUsuario.TabIndex = 5
        '
        'lbUsuario
        '
        Me.lbUsuario.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lbUsuario.Location = New System.Drawing.Point(17, 81)
        Me.lbUsuario.Name = "lbUsuario"
        Me.lbUsuario.Size = New System.Drawing.Size(162, 16)
        Me.lbUsuario.TabIndex = 6
        Me.lbUsuario.Text = "Nombre del Usuario"
        '
        'txUsuario
        '
        Me.txUsuario.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.txUsuario.Location = New System.Drawing.Point(179, 78)
        Me.txUsuario.Name = "txUsuario"
        Me.txUsuario.Size = New System.Drawing.Size(245, 22)
        Me.txUsuario.TabIndex = 7
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.cmdCancelar)
        Me.Panel3.Controls.Add(Me.cmdAlta)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 147)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(451, 80)
        Me.Panel3.TabIndex = 10
        '
        'cmdCancelar
        '
        Me.cmdCancelar.FlatAppearance.BorderSize = 0
        Me.cmdCancelar.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancelar.Image = My.Resources.Resources.Borrar_24
        Me.cmdCancelar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancelar.Location = New System.Drawing.Point(219, 6)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(150, 60)
        Me.cmdCancelar.TabIndex = 1
        Me.cmdCancelar.Text = vbCrLf & vbCrLf & "CANCELAR"
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'cmdAlta
        '
        Me.cmdAlta.FlatAppearance.BorderSize = 0
        Me.cmdAlta.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAlta.Image = My.Resources.Resources.Check_241
        Me.cmdAlta.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAlta.Location = New System.Drawing.Point(69, 6)
        Me.cmdAlta.Name = "cmdAlta"
        Me.cmdAlta.Size = New System.Drawing.Size(150, 60)
        Me.cmdAlta.TabIndex = 0
        Me.cmdAlta.Text = vbCrLf & vbCrLf & "ACEPTAR"
        Me.cmdAlta.UseVisualStyleBackColor = True
        '
        'frmUS_agregarEDU
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 227)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.txUsuario)
        Me.Controls.Add(Me.lbUsuario)
        Me.Controls.Add(Me.txCorreoUsuario)
        Me.Controls.Add(Me.lbMateria)
        Me.Controls.Add(Me.cbMateria)
        Me.Controls.Add(Me.cbTipoUsuario)
        Me.Controls.Add(Me.lbTipoUsuario)
        Me.Controls.Add(Me.lbCorreoUsuario)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmUS_agregarEDU"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Alta de Alumno/Maestro"
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbCorreoUsuario As Label
    Friend WithEvents lbTipoUsuario As Label
    Friend WithEvents cbTipoUsuario As ComboBox
    Friend WithEvents cbMateria As ComboBox
    Friend WithEvents lbMateria As Label
    Friend WithEvents txCorreoUsuario As TextBox
    Friend WithEvents lbUsuario As Label
    Friend WithEvents txUsuario As TextBox
    Friend WithEvents Panel3 As Panel
    Friend WithEvents cmdCancelar As Button
    Friend WithEvents cmdAlta As Button
End Class

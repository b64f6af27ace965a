<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUS_agregarMateria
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUS_agregarMateria))
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cmdEliminar = New System.Windows.Forms.Button()
        Me.cmdAceptar = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txMateria = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbMaestro = New System.Windows.Forms.ComboBox()
        Me.txMaestro = New System.Windows.Forms.TextBox()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.cmdEliminar)
        Me.Panel3.Controls.Add(Me.cmdAceptar)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 85)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(451, 80)
        Me.Panel3.TabIndex = 11
        '
        'cmdEliminar
        '
        Me.cmdEliminar.FlatAppearance.BorderSize = 0
        Me.cmdEliminar.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEliminar.Image = My.Resources.Resources.Borrar_24
        Me.cmdEliminar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEliminar.Location = New System.Drawing.Point(219, 6)
        Me.cmdEliminar.Name = "cmdEliminar"
        Me.cmdEliminar.Size = New System.Drawing.Size(150, 60)
        Me.cmdEliminar.TabIndex = 1
        Me.cmdEliminar.Text = vbCrLf & vbCrLf & "CANCELAR"
        Me.cmdEliminar.UseVisualStyleBackColor = True
        '
        'cmdAceptar
        '
        Me.cmdAceptar.FlatAppearance.BorderSize = 0
        Me.cmdAceptar.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAceptar.Image = My.Resources.Resources.Check_241
        Me.cmdAceptar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAceptar.Location = New System.Drawing.Point(69, 6)
        Me.cmdAceptar.Name = "cmdAceptar"
        Me.cmdAceptar.Size = New System.Drawing.Size(150, 60)
        Me.cmdAceptar.TabIndex = 0
        Me.cmdAceptar.Text = vbCrLf & vbCrLf & "ACEPTAR"
        Me.cmdAceptar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.Label1.Location = New System.Drawing.Point(21, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(141, 18)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Nombre de la Materia"
        '
        'txMateria
        '
        Me.txMateria.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.txMateria.Location = New System.Drawing.Point(159, 41)
        Me.txMateria.Name = "txMateria"
        Me.txMateria.Size = New System.Drawing.Size(267, 22)
        Me.txMateria.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.Label2.Location = New System.Drawing.Point(21, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(141, 18)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Maestro"
        '
        'cbMaestro
        '
        Me.cbMaestro.FormattingEnabled = True
        Me.cbMaestro.Location = New System.Drawing.Point(159, 9)
        Me.cbMaestro.Name = "cbMaestro"
        Me.cbMaestro.Size = New System.Drawing.Size(267, 21)
        Me.cbMaestro.TabIndex = 19
        '
        'txMaestro
        '
        Me.txMaestro.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.txMaestro.Location = New System.Drawing.Point(159, 8)
        Me.txMaestro.Name = "txMaestro"
        Me.txMaestro.Size = New System.Drawing.Size(267, 22)
        Me.txMaestro.TabIndex = 20
        Me.txMaestro.Visible = False
        '
        'frmUS_agregarMateria
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 165)
        Me.Controls.Add(Me.txMaestro)
        Me.Controls.Add(Me.cbMaestro)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txMateria)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUS_agregarMateria"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Agregar Nueva Materia"
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cmdEliminar As System.Windows.Forms.Button
    Friend WithEvents cmdAceptar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txMateria As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbMaestro As System.Windows.Forms.ComboBox
    Friend WithEvents txMaestro As System.Windows.Forms.TextBox
End Class

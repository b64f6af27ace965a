<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmUS_Act
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lbUsuario = New System.Windows.Forms.Label()
        Me.cbUsuario = New System.Windows.Forms.ComboBox()
        Me.lbClave = New System.Windows.Forms.Label()
        Me.txClave = New System.Windows.Forms.TextBox()
        Me.panAcciones = New System.Windows.Forms.Panel()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.panAcciones.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbUsuario
        '
        Me.lbUsuario.AutoSize = True
        Me.lbUsuario.Location = New System.Drawing.Point(20, 16)
        Me.lbUsuario.Name = "lbUsuario"
        Me.lbUsuario.Text = "Nombre del Usuario"
        '
        'cbUsuario
        '
        Me.cbUsuario.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUsuario.Location = New System.Drawing.Point(20, 36)
        Me.cbUsuario.Name = "cbUsuario"
        Me.cbUsuario.Size = New System.Drawing.Size(300, 21)
        Me.cbUsuario.TabIndex = 0
        '
        'lbClave
        '
        Me.lbClave.AutoSize = True
        Me.lbClave.Location = New System.Drawing.Point(20, 70)
        Me.lbClave.Name = "lbClave"
        Me.lbClave.Text = "Contraseña de Acceso"
        '
        'txClave
        '
        Me.txClave.Location = New System.Drawing.Point(20, 90)
        Me.txClave.Name = "txClave"
        Me.txClave.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.txClave.Size = New System.Drawing.Size(300, 20)
        Me.txClave.TabIndex = 1
        '
        'panAcciones
        '
        Me.panAcciones.Controls.Add(Me.cmdCancelar)
        Me.panAcciones.Controls.Add(Me.cmdOK)
        Me.panAcciones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panAcciones.Location = New System.Drawing.Point(0, 126)
        Me.panAcciones.Name = "panAcciones"
        Me.panAcciones.Size = New System.Drawing.Size(340, 50)
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Location = New System.Drawing.Point(220, 10)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(100, 30)
        Me.cmdCancelar.TabIndex = 3
        Me.cmdCancelar.Text = "CANCELAR"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(110, 10)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 30)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "ACEPTAR"
        '
        'frmUS_Act
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancelar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(340, 176)
        Me.Controls.Add(Me.lbUsuario)
        Me.Controls.Add(Me.cbUsuario)
        Me.Controls.Add(Me.lbClave)
        Me.Controls.Add(Me.txClave)
        Me.Controls.Add(Me.panAcciones)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUS_Act"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Acceso de usuarios a ZenroRel"
        Me.panAcciones.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbUsuario As System.Windows.Forms.Label
    Friend WithEvents cbUsuario As System.Windows.Forms.ComboBox
    Friend WithEvents lbClave As System.Windows.Forms.Label
    Friend WithEvents txClave As System.Windows.Forms.TextBox
    Friend WithEvents panAcciones As System.Windows.Forms.Panel
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class

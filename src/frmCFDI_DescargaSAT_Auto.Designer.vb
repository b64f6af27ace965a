<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCFDI_DescargaSAT_Auto
    Inherits System.Windows.Forms.Form

    'Form invalida a Dispose para limpiar la lista de componentes.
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
        Me.components = New System.ComponentModel.Container()
        Me.chkAutoDescarga = New System.Windows.Forms.CheckBox()
        Me.chkDescargaAuto = New System.Windows.Forms.CheckBox()
        Me.log = New System.Windows.Forms.TextBox()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'chkAutoDescarga
        '
        Me.chkAutoDescarga.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAutoDescarga.AutoSize = True
        Me.chkAutoDescarga.Checked = True
        Me.chkAutoDescarga.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoDescarga.Enabled = False
        Me.chkAutoDescarga.Location = New System.Drawing.Point(729, 31)
        Me.chkAutoDescarga.Name = "chkAutoDescarga"
        Me.chkAutoDescarga.Size = New System.Drawing.Size(176, 17)
        Me.chkAutoDescarga.TabIndex = 0
        Me.chkAutoDescarga.Text = "Realizar verificación automatica"
        Me.chkAutoDescarga.UseVisualStyleBackColor = True
        '
        'chkDescargaAuto
        '
        Me.chkDescargaAuto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDescargaAuto.AutoSize = True
        Me.chkDescargaAuto.Checked = True
        Me.chkDescargaAuto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDescargaAuto.Enabled = False
        Me.chkDescargaAuto.Location = New System.Drawing.Point(729, 8)
        Me.chkDescargaAuto.Name = "chkDescargaAuto"
        Me.chkDescargaAuto.Size = New System.Drawing.Size(166, 17)
        Me.chkDescargaAuto.TabIndex = 1
        Me.chkDescargaAuto.Text = "Realizar descarga automatica"
        Me.chkDescargaAuto.UseVisualStyleBackColor = True
        '
        'log
        '
        Me.log.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.log.Location = New System.Drawing.Point(2, 6)
        Me.log.Multiline = True
        Me.log.Name = "log"
        Me.log.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.log.Size = New System.Drawing.Size(713, 278)
        Me.log.TabIndex = 3
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancelar.Image = My.Resources.Resources.Borrar_24
        Me.cmdCancelar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancelar.Location = New System.Drawing.Point(729, 54)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(166, 50)
        Me.cmdCancelar.TabIndex = 2
        Me.cmdCancelar.Text = "Cancelar descargas"
        Me.cmdCancelar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'frmCFDI_DescargaSAT_Auto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(921, 291)
        Me.Controls.Add(Me.log)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.chkDescargaAuto)
        Me.Controls.Add(Me.chkAutoDescarga)
        Me.Name = "frmCFDI_DescargaSAT_Auto"
        Me.Text = "Descarga autimática de CFDIs"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chkAutoDescarga As CheckBox
    Friend WithEvents chkDescargaAuto As CheckBox
    Friend WithEvents cmdCancelar As Button
    Friend WithEvents log As TextBox
    Friend WithEvents Timer1 As Timer
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUT_EDU_Importar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUT_EDU_Importar))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdImportar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.lbDatos = New System.Windows.Forms.Label()
        Me.txVerificacion = New System.Windows.Forms.TextBox()
        Me.lbVerificacion = New System.Windows.Forms.Label()
        Me.ts1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdImportar, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(339, 54)
        Me.ts1.TabIndex = 14
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdImportar
        '
        Me.cmdImportar.Image = My.Resources.Resources.Importar_32
        Me.cmdImportar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdImportar.Name = "cmdImportar"
        Me.cmdImportar.Size = New System.Drawing.Size(90, 51)
        Me.cmdImportar.Text = "Importar Datos"
        Me.cmdImportar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 54)
        '
        'cmdSalir
        '
        Me.cmdSalir.Image = My.Resources.Resources.Salir
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(51, 51)
        Me.cmdSalir.Text = "   Salir   "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'lbDatos
        '
        Me.lbDatos.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDatos.Location = New System.Drawing.Point(9, 93)
        Me.lbDatos.Name = "lbDatos"
        Me.lbDatos.Size = New System.Drawing.Size(311, 129)
        Me.lbDatos.TabIndex = 17
        Me.lbDatos.Text = "-"
        '
        'txVerificacion
        '
        Me.txVerificacion.BackColor = System.Drawing.Color.White
        Me.txVerificacion.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txVerificacion.Location = New System.Drawing.Point(149, 57)
        Me.txVerificacion.MaxLength = 20
        Me.txVerificacion.Name = "txVerificacion"
        Me.txVerificacion.Size = New System.Drawing.Size(171, 23)
        Me.txVerificacion.TabIndex = 16
        Me.txVerificacion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbVerificacion
        '
        Me.lbVerificacion.AutoSize = True
        Me.lbVerificacion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbVerificacion.Location = New System.Drawing.Point(7, 61)
        Me.lbVerificacion.Name = "lbVerificacion"
        Me.lbVerificacion.Size = New System.Drawing.Size(136, 15)
        Me.lbVerificacion.TabIndex = 15
        Me.lbVerificacion.Text = "Verificación de acceso"
        '
        'frmUT_EDU_Importar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(339, 203)
        Me.Controls.Add(Me.ts1)
        Me.Controls.Add(Me.lbDatos)
        Me.Controls.Add(Me.txVerificacion)
        Me.Controls.Add(Me.lbVerificacion)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmUT_EDU_Importar"
        Me.Text = "Importar Datos de Educación"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdImportar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbDatos As System.Windows.Forms.Label
    Friend WithEvents txVerificacion As System.Windows.Forms.TextBox
    Friend WithEvents lbVerificacion As System.Windows.Forms.Label
End Class

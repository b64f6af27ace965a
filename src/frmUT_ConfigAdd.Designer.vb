<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUT_ConfigAdd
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
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdGuardar = New System.Windows.Forms.ToolStripButton()
        Me.cmdDeshacer = New System.Windows.Forms.ToolStripButton()
        Me.cmdModificar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.pan1 = New System.Windows.Forms.Panel()
        Me.grupoAbrirPDF = New System.Windows.Forms.GroupBox()
        Me.chkAbrirPDF_Exe = New System.Windows.Forms.RadioButton()
        Me.chkAbrirPDF_HTML = New System.Windows.Forms.RadioButton()
        Me.chkAbrirPDF_Chrome = New System.Windows.Forms.RadioButton()
        Me.ts1.SuspendLayout()
        Me.pan1.SuspendLayout()
        Me.grupoAbrirPDF.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdGuardar, Me.cmdDeshacer, Me.cmdModificar, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(374, 46)
        Me.ts1.TabIndex = 8
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdGuardar
        '
        Me.cmdGuardar.Image = My.Resources.Resources.Guardar
        Me.cmdGuardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGuardar.Name = "cmdGuardar"
        Me.cmdGuardar.Size = New System.Drawing.Size(53, 43)
        Me.cmdGuardar.Text = "Guardar"
        Me.cmdGuardar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdDeshacer
        '
        Me.cmdDeshacer.Image = My.Resources.Resources.Deshacer
        Me.cmdDeshacer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdDeshacer.Name = "cmdDeshacer"
        Me.cmdDeshacer.Size = New System.Drawing.Size(59, 43)
        Me.cmdDeshacer.Text = "Deshacer"
        Me.cmdDeshacer.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdModificar
        '
        Me.cmdModificar.Image = My.Resources.Resources.Editar
        Me.cmdModificar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdModificar.Name = "cmdModificar"
        Me.cmdModificar.Size = New System.Drawing.Size(62, 43)
        Me.cmdModificar.Text = "Modificar"
        Me.cmdModificar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 46)
        '
        'cmdSalir
        '
        Me.cmdSalir.Image = My.Resources.Resources.Salir
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(51, 43)
        Me.cmdSalir.Text = "   Salir   "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'pan1
        '
        Me.pan1.Controls.Add(Me.grupoAbrirPDF)
        Me.pan1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan1.Location = New System.Drawing.Point(0, 46)
        Me.pan1.Name = "pan1"
        Me.pan1.Size = New System.Drawing.Size(374, 130)
        Me.pan1.TabIndex = 9
        '
        'grupoAbrirPDF
        '
        Me.grupoAbrirPDF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grupoAbrirPDF.Controls.Add(Me.chkAbrirPDF_Exe)
        Me.grupoAbrirPDF.Controls.Add(Me.chkAbrirPDF_HTML)
        Me.grupoAbrirPDF.Controls.Add(Me.chkAbrirPDF_Chrome)
        Me.grupoAbrirPDF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grupoAbrirPDF.Location = New System.Drawing.Point(12, 13)
        Me.grupoAbrirPDF.Name = "grupoAbrirPDF"
        Me.grupoAbrirPDF.Size = New System.Drawing.Size(347, 105)
        Me.grupoAbrirPDF.TabIndex = 0
        Me.grupoAbrirPDF.TabStop = False
        Me.grupoAbrirPDF.Text = "  Abrir archivos PDF y XML  "
        '
        'chkAbrirPDF_Exe
        '
        Me.chkAbrirPDF_Exe.AutoSize = True
        Me.chkAbrirPDF_Exe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAbrirPDF_Exe.Location = New System.Drawing.Point(20, 75)
        Me.chkAbrirPDF_Exe.Name = "chkAbrirPDF_Exe"
        Me.chkAbrirPDF_Exe.Size = New System.Drawing.Size(309, 17)
        Me.chkAbrirPDF_Exe.TabIndex = 3
        Me.chkAbrirPDF_Exe.TabStop = True
        Me.chkAbrirPDF_Exe.Text = "Abrir con el programa predeterminado para el tipo de archivo"
        Me.chkAbrirPDF_Exe.UseVisualStyleBackColor = True
        '
        'chkAbrirPDF_HTML
        '
        Me.chkAbrirPDF_HTML.AutoSize = True
        Me.chkAbrirPDF_HTML.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAbrirPDF_HTML.Location = New System.Drawing.Point(20, 50)
        Me.chkAbrirPDF_HTML.Name = "chkAbrirPDF_HTML"
        Me.chkAbrirPDF_HTML.Size = New System.Drawing.Size(250, 17)
        Me.chkAbrirPDF_HTML.TabIndex = 2
        Me.chkAbrirPDF_HTML.TabStop = True
        Me.chkAbrirPDF_HTML.Text = "Abrir en el navegador predeterminado de HTML"
        Me.chkAbrirPDF_HTML.UseVisualStyleBackColor = True
        '
        'chkAbrirPDF_Chrome
        '
        Me.chkAbrirPDF_Chrome.AutoSize = True
        Me.chkAbrirPDF_Chrome.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAbrirPDF_Chrome.Location = New System.Drawing.Point(20, 25)
        Me.chkAbrirPDF_Chrome.Name = "chkAbrirPDF_Chrome"
        Me.chkAbrirPDF_Chrome.Size = New System.Drawing.Size(137, 17)
        Me.chkAbrirPDF_Chrome.TabIndex = 1
        Me.chkAbrirPDF_Chrome.TabStop = True
        Me.chkAbrirPDF_Chrome.Text = "Abrir en Google Chrome"
        Me.chkAbrirPDF_Chrome.UseVisualStyleBackColor = True
        '
        'frmUT_ConfigAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(374, 176)
        Me.Controls.Add(Me.pan1)
        Me.Controls.Add(Me.ts1)
        Me.Name = "frmUT_ConfigAdd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuraciones adicionales"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.pan1.ResumeLayout(False)
        Me.grupoAbrirPDF.ResumeLayout(False)
        Me.grupoAbrirPDF.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdDeshacer As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdModificar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents pan1 As System.Windows.Forms.Panel
    Friend WithEvents grupoAbrirPDF As System.Windows.Forms.GroupBox
    Friend WithEvents chkAbrirPDF_Chrome As System.Windows.Forms.RadioButton
    Friend WithEvents chkAbrirPDF_Exe As System.Windows.Forms.RadioButton
    Friend WithEvents chkAbrirPDF_HTML As System.Windows.Forms.RadioButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIMP_Polizas
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdExportar = New System.Windows.Forms.ToolStripButton()
        Me.cmdImportar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.lbTipoImp1 = New System.Windows.Forms.Label()
        Me.cbTipoImp1 = New System.Windows.Forms.ComboBox()
        Me.lbTipoImp2 = New System.Windows.Forms.Label()
        Me.cbTipoImp2 = New System.Windows.Forms.ComboBox()
        Me.lbImpChr = New System.Windows.Forms.Label()
        Me.txImpChr = New System.Windows.Forms.TextBox()
        Me.ts1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(16, 16)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdExportar, Me.cmdImportar, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(459, 54)
        Me.ts1.TabIndex = 2
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdExportar
        '
        Me.cmdExportar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdExportar.Name = "cmdExportar"
        Me.cmdExportar.Size = New System.Drawing.Size(98, 51)
        Me.cmdExportar.Text = "Exportar Archivo"
        Me.cmdExportar.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.cmdExportar.Visible = False
        '
        'cmdImportar
        '
        Me.cmdImportar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdImportar.Name = "cmdImportar"
        Me.cmdImportar.Size = New System.Drawing.Size(101, 51)
        Me.cmdImportar.Text = "Importar Archivo"
        Me.cmdImportar.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 54)
        '
        'cmdSalir
        '
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(51, 51)
        Me.cmdSalir.Text = "   Salir   "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'lbTipoImp1
        '
        Me.lbTipoImp1.AutoSize = True
        Me.lbTipoImp1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoImp1.Location = New System.Drawing.Point(9, 69)
        Me.lbTipoImp1.Name = "lbTipoImp1"
        Me.lbTipoImp1.Size = New System.Drawing.Size(119, 15)
        Me.lbTipoImp1.TabIndex = 0
        Me.lbTipoImp1.Text = "Tipo de Importación"
        '
        'cbTipoImp1
        '
        Me.cbTipoImp1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbTipoImp1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbTipoImp1.FormattingEnabled = True
        Me.cbTipoImp1.Location = New System.Drawing.Point(162, 67)
        Me.cbTipoImp1.Name = "cbTipoImp1"
        Me.cbTipoImp1.Size = New System.Drawing.Size(285, 22)
        Me.cbTipoImp1.TabIndex = 1
        '
        'lbTipoImp2
        '
        Me.lbTipoImp2.AutoSize = True
        Me.lbTipoImp2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoImp2.Location = New System.Drawing.Point(9, 97)
        Me.lbTipoImp2.Name = "lbTipoImp2"
        Me.lbTipoImp2.Size = New System.Drawing.Size(142, 15)
        Me.lbTipoImp2.TabIndex = 2
        Me.lbTipoImp2.Text = "Formato de Importación"
        '
        'cbTipoImp2
        '
        Me.cbTipoImp2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbTipoImp2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbTipoImp2.FormattingEnabled = True
        Me.cbTipoImp2.Location = New System.Drawing.Point(162, 95)
        Me.cbTipoImp2.Name = "cbTipoImp2"
        Me.cbTipoImp2.Size = New System.Drawing.Size(285, 22)
        Me.cbTipoImp2.TabIndex = 3
        '
        'lbImpChr
        '
        Me.lbImpChr.AutoSize = True
        Me.lbImpChr.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbImpChr.Location = New System.Drawing.Point(12, 126)
        Me.lbImpChr.Name = "lbImpChr"
        Me.lbImpChr.Size = New System.Drawing.Size(258, 15)
        Me.lbImpChr.TabIndex = 4
        Me.lbImpChr.Text = "Caracter especial de separación de campos"
        '
        'txImpChr
        '
        Me.txImpChr.BackColor = System.Drawing.Color.White
        Me.txImpChr.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txImpChr.Location = New System.Drawing.Point(277, 123)
        Me.txImpChr.MaxLength = 1
        Me.txImpChr.Name = "txImpChr"
        Me.txImpChr.Size = New System.Drawing.Size(170, 23)
        Me.txImpChr.TabIndex = 5
        Me.txImpChr.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmIMP_Polizas
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(459, 168)
        Me.Controls.Add(Me.txImpChr)
        Me.Controls.Add(Me.lbImpChr)
        Me.Controls.Add(Me.lbTipoImp2)
        Me.Controls.Add(Me.cbTipoImp2)
        Me.Controls.Add(Me.lbTipoImp1)
        Me.Controls.Add(Me.cbTipoImp1)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(430, 200)
        Me.Name = "frmIMP_Polizas"
        Me.Text = "Importar Pólizas"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdExportar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdImportar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbTipoImp1 As System.Windows.Forms.Label
    Friend WithEvents cbTipoImp1 As System.Windows.Forms.ComboBox
    Friend WithEvents lbTipoImp2 As System.Windows.Forms.Label
    Friend WithEvents cbTipoImp2 As System.Windows.Forms.ComboBox
    Friend WithEvents lbImpChr As System.Windows.Forms.Label
    Friend WithEvents txImpChr As System.Windows.Forms.TextBox
End Class

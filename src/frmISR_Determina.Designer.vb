<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmISR_Determina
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdRecalcular = New System.Windows.Forms.ToolStripButton()
        Me.cmdExpExcel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.cbPeriodo = New System.Windows.Forms.ComboBox()
        Me.lbResumen = New System.Windows.Forms.Label()
        Me.grdISR = New System.Windows.Forms.DataGridView()
        Me.ts1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.grdISR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdRecalcular, Me.cmdExpExcel, Me.ToolStripSeparator1, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(900, 25)
        Me.ts1.TabIndex = 0
        '
        'cmdRecalcular
        '
        Me.cmdRecalcular.Name = "cmdRecalcular"
        Me.cmdRecalcular.Text = "Recalcular"
        '
        'cmdExpExcel
        '
        Me.cmdExpExcel.Name = "cmdExpExcel"
        Me.cmdExpExcel.Text = "Exportar a Excel"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'cmdSalir
        '
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Text = "Salir"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lbPeriodo)
        Me.Panel2.Controls.Add(Me.cbPeriodo)
        Me.Panel2.Controls.Add(Me.lbResumen)
        Me.Panel2.Controls.Add(Me.grdISR)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 25)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(900, 475)
        Me.Panel2.TabIndex = 1
        '
        'lbPeriodo
        '
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbPeriodo.Location = New System.Drawing.Point(7, 11)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(110, 15)
        Me.lbPeriodo.TabIndex = 0
        Me.lbPeriodo.Text = "Período hasta"
        '
        'cbPeriodo
        '
        Me.cbPeriodo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPeriodo.Location = New System.Drawing.Point(120, 8)
        Me.cbPeriodo.Name = "cbPeriodo"
        Me.cbPeriodo.Size = New System.Drawing.Size(160, 22)
        Me.cbPeriodo.TabIndex = 1
        '
        'lbResumen
        '
        Me.lbResumen.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbResumen.Location = New System.Drawing.Point(300, 11)
        Me.lbResumen.Name = "lbResumen"
        Me.lbResumen.Size = New System.Drawing.Size(590, 15)
        Me.lbResumen.TabIndex = 2
        '
        'grdISR
        '
        Me.grdISR.AllowUserToAddRows = False
        Me.grdISR.AllowUserToDeleteRows = False
        Me.grdISR.Location = New System.Drawing.Point(7, 38)
        Me.grdISR.Name = "grdISR"
        Me.grdISR.ReadOnly = True
        Me.grdISR.Size = New System.Drawing.Size(886, 430)
        Me.grdISR.TabIndex = 3
        '
        'frmISR_Determina
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(900, 500)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmISR_Determina"
        Me.Text = "Determinación del ISR"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.grdISR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdRecalcular As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdExpExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lbPeriodo As System.Windows.Forms.Label
    Friend WithEvents cbPeriodo As System.Windows.Forms.ComboBox
    Friend WithEvents lbResumen As System.Windows.Forms.Label
    Friend WithEvents grdISR As System.Windows.Forms.DataGridView
End Class

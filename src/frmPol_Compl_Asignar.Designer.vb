<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPol_Compl_Asignar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPol_Compl_Asignar))
        Me.ts1 = New System.Windows.Forms.ToolStrip()
        Me.cmdMov_Primero = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Anterior = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.cmdMov_Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.panPoliza = New System.Windows.Forms.Panel()
        Me.txFecha = New System.Windows.Forms.TextBox()
        Me.txConceptoPoliza = New System.Windows.Forms.TextBox()
        Me.lbConceptoPoliza = New System.Windows.Forms.Label()
        Me.lbFecha = New System.Windows.Forms.Label()
        Me.dtPeriodo = New System.Windows.Forms.DateTimePicker()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.cbPoliza = New System.Windows.Forms.ComboBox()
        Me.lbPoliza = New System.Windows.Forms.Label()
        Me.ts1.SuspendLayout()
        Me.panPoliza.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts1
        '
        Me.ts1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdMov_Primero, Me.cmdMov_Anterior, Me.cmdMov_Siguiente, Me.cmdMov_Ultimo, Me.ToolStripSeparator2, Me.cmdSalir})
        Me.ts1.Location = New System.Drawing.Point(0, 0)
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(900, 46)
        Me.ts1.TabIndex = 5
        Me.ts1.Text = "ToolStrip1"
        '
        'cmdMov_Primero
        '
        Me.cmdMov_Primero.Image = My.Resources.Resources.Primero
        Me.cmdMov_Primero.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Primero.Name = "cmdMov_Primero"
        Me.cmdMov_Primero.Size = New System.Drawing.Size(55, 43)
        Me.cmdMov_Primero.Text = " Primera"
        Me.cmdMov_Primero.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdMov_Anterior
        '
        Me.cmdMov_Anterior.Image = My.Resources.Resources.Anterior
        Me.cmdMov_Anterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Anterior.Name = "cmdMov_Anterior"
        Me.cmdMov_Anterior.Size = New System.Drawing.Size(60, 43)
        Me.cmdMov_Anterior.Text = " Anterior "
        Me.cmdMov_Anterior.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdMov_Siguiente
        '
        Me.cmdMov_Siguiente.Image = My.Resources.Resources.Siguiente
        Me.cmdMov_Siguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Siguiente.Name = "cmdMov_Siguiente"
        Me.cmdMov_Siguiente.Size = New System.Drawing.Size(60, 43)
        Me.cmdMov_Siguiente.Text = "Siguiente"
        Me.cmdMov_Siguiente.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdMov_Ultimo
        '
        Me.cmdMov_Ultimo.Image = My.Resources.Resources.Ultimo
        Me.cmdMov_Ultimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMov_Ultimo.Name = "cmdMov_Ultimo"
        Me.cmdMov_Ultimo.Size = New System.Drawing.Size(58, 43)
        Me.cmdMov_Ultimo.Text = "  Ultima  "
        Me.cmdMov_Ultimo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 46)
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
        'panPoliza
        '
        Me.panPoliza.Controls.Add(Me.txFecha)
        Me.panPoliza.Controls.Add(Me.txConceptoPoliza)
        Me.panPoliza.Controls.Add(Me.lbConceptoPoliza)
        Me.panPoliza.Controls.Add(Me.lbFecha)
        Me.panPoliza.Controls.Add(Me.dtPeriodo)
        Me.panPoliza.Controls.Add(Me.lbPeriodo)
        Me.panPoliza.Controls.Add(Me.cbPoliza)
        Me.panPoliza.Controls.Add(Me.lbPoliza)
        Me.panPoliza.Dock = System.Windows.Forms.DockStyle.Top
        Me.panPoliza.Location = New System.Drawing.Point(0, 46)
        Me.panPoliza.Name = "panPoliza"
        Me.panPoliza.Size = New System.Drawing.Size(900, 70)
        Me.panPoliza.TabIndex = 6
        '
        'txFecha
        '
        Me.txFecha.BackColor = System.Drawing.Color.White
        Me.txFecha.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txFecha.Location = New System.Drawing.Point(62, 40)
        Me.txFecha.MaxLength = 20
        Me.txFecha.Name = "txFecha"
        Me.txFecha.Size = New System.Drawing.Size(149, 23)
        Me.txFecha.TabIndex = 18
        Me.txFecha.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txConceptoPoliza
        '
        Me.txConceptoPoliza.BackColor = System.Drawing.Color.White
        Me.txConceptoPoliza.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txConceptoPoliza.Location = New System.Drawing.Point(291, 40)
        Me.txConceptoPoliza.MaxLength = 250
        Me.txConceptoPoliza.Multiline = True
        Me.txConceptoPoliza.Name = "txConceptoPoliza"
        Me.txConceptoPoliza.Size = New System.Drawing.Size(595, 23)
        Me.txConceptoPoliza.TabIndex = 20
        '
        'lbConceptoPoliza
        '
        Me.lbConceptoPoliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbConceptoPoliza.Location = New System.Drawing.Point(217, 44)
        Me.lbConceptoPoliza.Name = "lbConceptoPoliza"
        Me.lbConceptoPoliza.Size = New System.Drawing.Size(68, 15)
        Me.lbConceptoPoliza.TabIndex = 19
        Me.lbConceptoPoliza.Text = "Concepto"
        Me.lbConceptoPoliza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbFecha
        '
        Me.lbFecha.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFecha.Location = New System.Drawing.Point(12, 44)
        Me.lbFecha.Name = "lbFecha"
        Me.lbFecha.Size = New System.Drawing.Size(50, 15)
        Me.lbFecha.TabIndex = 17
        Me.lbFecha.Text = "Fecha"
        Me.lbFecha.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtPeriodo
        '
        Me.dtPeriodo.CustomFormat = "MMMM' de 'yyyy"
        Me.dtPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtPeriodo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPeriodo.Location = New System.Drawing.Point(465, 9)
        Me.dtPeriodo.Name = "dtPeriodo"
        Me.dtPeriodo.Size = New System.Drawing.Size(156, 21)
        Me.dtPeriodo.TabIndex = 5
        Me.dtPeriodo.Value = New Date(2014, 9, 28, 0, 0, 0, 0)
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(350, 11)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(109, 15)
        Me.lbPeriodo.TabIndex = 4
        Me.lbPeriodo.Text = "Período de datos :"
        '
        'cbPoliza
        '
        Me.cbPoliza.FormattingEnabled = True
        Me.cbPoliza.Items.AddRange(New Object() {"Ingreso", "Egreso", "Diario", "Orden", "Estadística"})
        Me.cbPoliza.Location = New System.Drawing.Point(62, 9)
        Me.cbPoliza.Name = "cbPoliza"
        Me.cbPoliza.Size = New System.Drawing.Size(270, 22)
        Me.cbPoliza.TabIndex = 3
        '
        'lbPoliza
        '
        Me.lbPoliza.BackColor = System.Drawing.Color.White
        Me.lbPoliza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbPoliza.Location = New System.Drawing.Point(12, 11)
        Me.lbPoliza.Name = "lbPoliza"
        Me.lbPoliza.Size = New System.Drawing.Size(50, 17)
        Me.lbPoliza.TabIndex = 2
        Me.lbPoliza.Text = "Póliza"
        Me.lbPoliza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmPol_Compl_Asignar
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(900, 664)
        Me.Controls.Add(Me.panPoliza)
        Me.Controls.Add(Me.ts1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPol_Compl_Asignar"
        Me.Text = "Asignación de Complementos a los Movimietos de las Pólizas"
        Me.ts1.ResumeLayout(False)
        Me.ts1.PerformLayout()
        Me.panPoliza.ResumeLayout(False)
        Me.panPoliza.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ts1 As ToolStrip
    Friend WithEvents cmdMov_Primero As ToolStripButton
    Friend WithEvents cmdMov_Anterior As ToolStripButton
    Friend WithEvents cmdMov_Siguiente As ToolStripButton
    Friend WithEvents cmdMov_Ultimo As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents cmdSalir As ToolStripButton
    Friend WithEvents panPoliza As Panel
    Friend WithEvents cbPoliza As ComboBox
    Friend WithEvents lbPoliza As Label
    Friend WithEvents dtPeriodo As DateTimePicker
    Friend WithEvents lbPeriodo As Label
    Friend WithEvents txFecha As TextBox
    Friend WithEvents txConceptoPoliza As TextBox
    Friend WithEvents lbConceptoPoliza As Label
    Friend WithEvents lbFecha As Label
End Class

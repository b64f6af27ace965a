<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class frmUT_Inicio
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUT_Inicio))
        Me.lbVersion = New System.Windows.Forms.Label()
        Me.lbDerechos = New System.Windows.Forms.Label()
        Me.lbRegA = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbVersion
        '
        Me.lbVersion.BackColor = System.Drawing.Color.Transparent
        Me.lbVersion.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbVersion.ForeColor = System.Drawing.Color.White
        Me.lbVersion.Location = New System.Drawing.Point(237, 242)
        Me.lbVersion.Name = "lbVersion"
        Me.lbVersion.Size = New System.Drawing.Size(251, 33)
        Me.lbVersion.TabIndex = 0
        Me.lbVersion.Text = "Versión 1.00.00"
        Me.lbVersion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbDerechos
        '
        Me.lbDerechos.BackColor = System.Drawing.Color.Transparent
        Me.lbDerechos.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDerechos.ForeColor = System.Drawing.Color.LightBlue
        Me.lbDerechos.Location = New System.Drawing.Point(16, 275)
        Me.lbDerechos.Name = "lbDerechos"
        Me.lbDerechos.Size = New System.Drawing.Size(472, 29)
        Me.lbDerechos.TabIndex = 1
        Me.lbDerechos.Text = "© 2015 Compañía Ejemplo, S.A. de C.V., Derechos Reservados"
        Me.lbDerechos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbRegA
        '
        Me.lbRegA.BackColor = System.Drawing.Color.Transparent
        Me.lbRegA.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRegA.ForeColor = System.Drawing.Color.White
        Me.lbRegA.Location = New System.Drawing.Point(28, 55)
        Me.lbRegA.Name = "lbRegA"
        Me.lbRegA.Size = New System.Drawing.Size(472, 85)
        Me.lbRegA.TabIndex = 2
        Me.lbRegA.Text = "Registrado a:"
        Me.lbRegA.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmUT_Inicio
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(500, 434)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbRegA)
        Me.Controls.Add(Me.lbDerechos)
        Me.Controls.Add(Me.lbVersion)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUT_Inicio"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbVersion As System.Windows.Forms.Label
    Friend WithEvents lbDerechos As System.Windows.Forms.Label
    Friend WithEvents lbRegA As System.Windows.Forms.Label
End Class

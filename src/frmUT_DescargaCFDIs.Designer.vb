<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUT_DescargaCFDIs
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUT_DescargaCFDIs))
        Me.gbContrib = New System.Windows.Forms.GroupBox()
        Me.chkGuardarContra = New System.Windows.Forms.CheckBox()
        Me.txRFC = New System.Windows.Forms.TextBox()
        Me.txCIEC = New System.Windows.Forms.TextBox()
        Me.lbCIEC = New System.Windows.Forms.Label()
        Me.lbRFC = New System.Windows.Forms.Label()
        Me.gbDatosDescarga = New System.Windows.Forms.GroupBox()
        Me.chkBitacora = New System.Windows.Forms.CheckBox()
        Me.chkDescargaSoloMes = New System.Windows.Forms.CheckBox()
        Me.chkVerProceso = New System.Windows.Forms.CheckBox()
        Me.cbTiempoEspera = New System.Windows.Forms.ComboBox()
        Me.lbTiempoEspera = New System.Windows.Forms.Label()
        Me.cbTipoDescarga = New System.Windows.Forms.ComboBox()
        Me.lbTipoDescarga = New System.Windows.Forms.Label()
        Me.cmdUbicDescarga = New System.Windows.Forms.Button()
        Me.txUbicDescarga = New System.Windows.Forms.TextBox()
        Me.lbUbicacion = New System.Windows.Forms.Label()
        Me.cbPeriodo = New System.Windows.Forms.ComboBox()
        Me.cbEjercicio = New System.Windows.Forms.ComboBox()
        Me.txInicio = New System.Windows.Forms.TextBox()
        Me.txFinal = New System.Windows.Forms.TextBox()
        Me.lbFinal = New System.Windows.Forms.Label()
        Me.lbInicio = New System.Windows.Forms.Label()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.lbEjercicio = New System.Windows.Forms.Label()
        Me.txLog = New System.Windows.Forms.TextBox()
        Me.cmdDescargar = New System.Windows.Forms.Button()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbEstado = New System.Windows.Forms.Label()
        Me.gbContrib.SuspendLayout()
        Me.gbDatosDescarga.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbContrib
        '
        Me.gbContrib.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.gbContrib.Controls.Add(Me.chkGuardarContra)
        Me.gbContrib.Controls.Add(Me.txRFC)
        Me.gbContrib.Controls.Add(Me.txCIEC)
        Me.gbContrib.Controls.Add(Me.lbCIEC)
        Me.gbContrib.Controls.Add(Me.lbRFC)
        Me.gbContrib.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbContrib.Location = New System.Drawing.Point(10, 11)
        Me.gbContrib.Name = "gbContrib"
        Me.gbContrib.Size = New System.Drawing.Size(378, 75)
        Me.gbContrib.TabIndex = 0
        Me.gbContrib.TabStop = False
        Me.gbContrib.Text = "  Datos del Contribuyente  "
        '
        'chkGuardarContra
        '
        Me.chkGuardarContra.AutoSize = True
        Me.chkGuardarContra.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkGuardarContra.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGuardarContra.Location = New System.Drawing.Point(225, 51)
        Me.chkGuardarContra.Name = "chkGuardarContra"
        Me.chkGuardarContra.Size = New System.Drawing.Size(135, 18)
        Me.chkGuardarContra.TabIndex = 4
        Me.chkGuardarContra.Text = "Guardar la contraseña"
        Me.chkGuardarContra.UseVisualStyleBackColor = True
        '
        'txRFC
        '
        Me.txRFC.Location = New System.Drawing.Point(40, 26)
        Me.txRFC.Name = "txRFC"
        Me.txRFC.Size = New System.Drawing.Size(120, 20)
        Me.txRFC.TabIndex = 1
        '
        'txCIEC
        '
        Me.txCIEC.Location = New System.Drawing.Point(244, 26)
        Me.txCIEC.Name = "txCIEC"
        Me.txCIEC.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txCIEC.Size = New System.Drawing.Size(116, 20)
        Me.txCIEC.TabIndex = 3
        '
        'lbCIEC
        '
        Me.lbCIEC.AutoSize = True
        Me.lbCIEC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCIEC.Location = New System.Drawing.Point(175, 30)
        Me.lbCIEC.Name = "lbCIEC"
        Me.lbCIEC.Size = New System.Drawing.Size(63, 14)
        Me.lbCIEC.TabIndex = 2
        Me.lbCIEC.Text = "Contraseña"
        '
        'lbRFC
        '
        Me.lbRFC.AutoSize = True
        Me.lbRFC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRFC.Location = New System.Drawing.Point(7, 30)
        Me.lbRFC.Name = "lbRFC"
        Me.lbRFC.Size = New System.Drawing.Size(27, 14)
        Me.lbRFC.TabIndex = 0
        Me.lbRFC.Text = "RFC"
        '
        'gbDatosDescarga
        '
        Me.gbDatosDescarga.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.gbDatosDescarga.Controls.Add(Me.chkBitacora)
        Me.gbDatosDescarga.Controls.Add(Me.chkDescargaSoloMes)
        Me.gbDatosDescarga.Controls.Add(Me.chkVerProceso)
        Me.gbDatosDescarga.Controls.Add(Me.cbTiempoEspera)
        Me.gbDatosDescarga.Controls.Add(Me.lbTiempoEspera)
        Me.gbDatosDescarga.Controls.Add(Me.cbTipoDescarga)
        Me.gbDatosDescarga.Controls.Add(Me.lbTipoDescarga)
        Me.gbDatosDescarga.Controls.Add(Me.cmdUbicDescarga)
        Me.gbDatosDescarga.Controls.Add(Me.txUbicDescarga)
        Me.gbDatosDescarga.Controls.Add(Me.lbUbicacion)
        Me.gbDatosDescarga.Controls.Add(Me.cbPeriodo)
        Me.gbDatosDescarga.Controls.Add(Me.cbEjercicio)
        Me.gbDatosDescarga.Controls.Add(Me.txInicio)
        Me.gbDatosDescarga.Controls.Add(Me.txFinal)
        Me.gbDatosDescarga.Controls.Add(Me.lbFinal)
        Me.gbDatosDescarga.Controls.Add(Me.lbInicio)
        Me.gbDatosDescarga.Controls.Add(Me.lbPeriodo)
        Me.gbDatosDescarga.Controls.Add(Me.lbEjercicio)
        Me.gbDatosDescarga.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDatosDescarga.Location = New System.Drawing.Point(10, 95)
        Me.gbDatosDescarga.Name = "gbDatosDescarga"
        Me.gbDatosDescarga.Size = New System.Drawing.Size(726, 144)
        Me.gbDatosDescarga.TabIndex = 1
        Me.gbDatosDescarga.TabStop = False
        Me.gbDatosDescarga.Text = "  Datos de la Descarga  "
        '
        'chkBitacora
        '
        Me.chkBitacora.AutoSize = True
        Me.chkBitacora.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBitacora.Location = New System.Drawing.Point(662, 86)
        Me.chkBitacora.Name = "chkBitacora"
        Me.chkBitacora.Size = New System.Drawing.Size(58, 16)
        Me.chkBitacora.TabIndex = 17
        Me.chkBitacora.Text = "Bitacora"
        Me.chkBitacora.UseVisualStyleBackColor = True
        '
        'chkDescargaSoloMes
        '
        Me.chkDescargaSoloMes.AutoSize = True
        Me.chkDescargaSoloMes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDescargaSoloMes.Location = New System.Drawing.Point(10, 124)
        Me.chkDescargaSoloMes.Name = "chkDescargaSoloMes"
        Me.chkDescargaSoloMes.Size = New System.Drawing.Size(150, 18)
        Me.chkDescargaSoloMes.TabIndex = 16
        Me.chkDescargaSoloMes.Text = "Realizar descarga por día"
        Me.chkDescargaSoloMes.UseVisualStyleBackColor = True
        '
        'chkVerProceso
        '
        Me.chkVerProceso.AutoSize = True
        Me.chkVerProceso.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVerProceso.Location = New System.Drawing.Point(10, 108)
        Me.chkVerProceso.Name = "chkVerProceso"
        Me.chkVerProceso.Size = New System.Drawing.Size(172, 18)
        Me.chkVerProceso.TabIndex = 15
        Me.chkVerProceso.Text = "Ver el proceso de la descarga"
        Me.chkVerProceso.UseVisualStyleBackColor = True
        '
        'cbTiempoEspera
        '
        Me.cbTiempoEspera.FormattingEnabled = True
        Me.cbTiempoEspera.Items.AddRange(New Object() {"CFDIs Recibidos"})
        Me.cbTiempoEspera.Location = New System.Drawing.Point(178, 56)
        Me.cbTiempoEspera.Name = "cbTiempoEspera"
        Me.cbTiempoEspera.Size = New System.Drawing.Size(52, 22)
        Me.cbTiempoEspera.TabIndex = 14
        '
        'lbTiempoEspera
        '
        Me.lbTiempoEspera.AutoSize = True
        Me.lbTiempoEspera.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTiempoEspera.Location = New System.Drawing.Point(7, 61)
        Me.lbTiempoEspera.Name = "lbTiempoEspera"
        Me.lbTiempoEspera.Size = New System.Drawing.Size(168, 14)
        Me.lbTiempoEspera.TabIndex = 13
        Me.lbTiempoEspera.Text = "Tiempo de espera para Descarga"
        '
        'cbTipoDescarga
        '
        Me.cbTipoDescarga.FormattingEnabled = True
        Me.cbTipoDescarga.Items.AddRange(New Object() {"CFDIs Recibidos", "CFDIs Emitidos"})
        Me.cbTipoDescarga.Location = New System.Drawing.Point(105, 25)
        Me.cbTipoDescarga.Name = "cbTipoDescarga"
        Me.cbTipoDescarga.Size = New System.Drawing.Size(125, 22)
        Me.cbTipoDescarga.TabIndex = 1
        '
        'lbTipoDescarga
        '
        Me.lbTipoDescarga.AutoSize = True
        Me.lbTipoDescarga.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoDescarga.Location = New System.Drawing.Point(7, 30)
        Me.lbTipoDescarga.Name = "lbTipoDescarga"
        Me.lbTipoDescarga.Size = New System.Drawing.Size(92, 14)
        Me.lbTipoDescarga.TabIndex = 0
        Me.lbTipoDescarga.Text = "Tipo de Descarga"
        '
        'cmdUbicDescarga
        '
        Me.cmdUbicDescarga.Font = New System.Drawing.Font("Arial Black", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUbicDescarga.Location = New System.Drawing.Point(662, 115)
        Me.cmdUbicDescarga.Name = "cmdUbicDescarga"
        Me.cmdUbicDescarga.Size = New System.Drawing.Size(40, 23)
        Me.cmdUbicDescarga.TabIndex = 12
        Me.cmdUbicDescarga.Text = "..."
        Me.cmdUbicDescarga.UseVisualStyleBackColor = True
        '
        'txUbicDescarga
        '
        Me.txUbicDescarga.Location = New System.Drawing.Point(242, 86)
        Me.txUbicDescarga.Multiline = True
        Me.txUbicDescarga.Name = "txUbicDescarga"
        Me.txUbicDescarga.Size = New System.Drawing.Size(414, 52)
        Me.txUbicDescarga.TabIndex = 11
        '
        'lbUbicacion
        '
        Me.lbUbicacion.AutoSize = True
        Me.lbUbicacion.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbUbicacion.Location = New System.Drawing.Point(7, 90)
        Me.lbUbicacion.Name = "lbUbicacion"
        Me.lbUbicacion.Size = New System.Drawing.Size(229, 14)
        Me.lbUbicacion.TabIndex = 10
        Me.lbUbicacion.Text = "Ubicación donde se descargarán los archivos"
        '
        'cbPeriodo
        '
        Me.cbPeriodo.FormattingEnabled = True
        Me.cbPeriodo.Location = New System.Drawing.Point(516, 25)
        Me.cbPeriodo.Name = "cbPeriodo"
        Me.cbPeriodo.Size = New System.Drawing.Size(140, 22)
        Me.cbPeriodo.TabIndex = 5
        '
        'cbEjercicio
        '
        Me.cbEjercicio.FormattingEnabled = True
        Me.cbEjercicio.Items.AddRange(New Object() {"2016", "2015", "2014"})
        Me.cbEjercicio.Location = New System.Drawing.Point(300, 25)
        Me.cbEjercicio.Name = "cbEjercicio"
        Me.cbEjercicio.Size = New System.Drawing.Size(140, 22)
        Me.cbEjercicio.TabIndex = 3
        '
        'txInicio
        '
        Me.txInicio.Location = New System.Drawing.Point(300, 57)
        Me.txInicio.Name = "txInicio"
        Me.txInicio.Size = New System.Drawing.Size(140, 20)
        Me.txInicio.TabIndex = 7
        Me.txInicio.Text = "21 de Septiembre de 2016"
        '
        'txFinal
        '
        Me.txFinal.Location = New System.Drawing.Point(516, 57)
        Me.txFinal.Name = "txFinal"
        Me.txFinal.Size = New System.Drawing.Size(140, 20)
        Me.txFinal.TabIndex = 9
        '
        'lbFinal
        '
        Me.lbFinal.AutoSize = True
        Me.lbFinal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFinal.Location = New System.Drawing.Point(460, 61)
        Me.lbFinal.Name = "lbFinal"
        Me.lbFinal.Size = New System.Drawing.Size(29, 14)
        Me.lbFinal.TabIndex = 8
        Me.lbFinal.Text = "Final"
        '
        'lbInicio
        '
        Me.lbInicio.AutoSize = True
        Me.lbInicio.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbInicio.Location = New System.Drawing.Point(244, 61)
        Me.lbInicio.Name = "lbInicio"
        Me.lbInicio.Size = New System.Drawing.Size(31, 14)
        Me.lbInicio.TabIndex = 6
        Me.lbInicio.Text = "Inicio"
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(460, 30)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(43, 14)
        Me.lbPeriodo.TabIndex = 4
        Me.lbPeriodo.Text = "Período"
        '
        'lbEjercicio
        '
        Me.lbEjercicio.AutoSize = True
        Me.lbEjercicio.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEjercicio.Location = New System.Drawing.Point(244, 30)
        Me.lbEjercicio.Name = "lbEjercicio"
        Me.lbEjercicio.Size = New System.Drawing.Size(47, 14)
        Me.lbEjercicio.TabIndex = 2
        Me.lbEjercicio.Text = "Ejercicio"
        '
        'txLog
        '
        Me.txLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txLog.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txLog.Location = New System.Drawing.Point(10, 255)
        Me.txLog.Multiline = True
        Me.txLog.Name = "txLog"
        Me.txLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txLog.Size = New System.Drawing.Size(723, 312)
        Me.txLog.TabIndex = 3
        '
        'cmdDescargar
        '
        Me.cmdDescargar.BackColor = System.Drawing.Color.LightGray
        Me.cmdDescargar.Font = New System.Drawing.Font("Arial", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDescargar.Image = My.Resources.Resources.cfdi_descarga_web
        Me.cmdDescargar.Location = New System.Drawing.Point(454, 10)
        Me.cmdDescargar.Name = "cmdDescargar"
        Me.cmdDescargar.Size = New System.Drawing.Size(279, 76)
        Me.cmdDescargar.TabIndex = 2
        Me.cmdDescargar.Text = "Descargar CFDIs del SAT"
        Me.cmdDescargar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdDescargar.UseVisualStyleBackColor = False
        '
        'cmdCancelar
        '
        Me.cmdCancelar.BackColor = System.Drawing.Color.LightGray
        Me.cmdCancelar.FlatAppearance.BorderSize = 0
        Me.cmdCancelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancelar.Font = New System.Drawing.Font("Arial Black", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancelar.Image = My.Resources.Resources.Borrar_24
        Me.cmdCancelar.Location = New System.Drawing.Point(680, 37)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(45, 45)
        Me.cmdCancelar.TabIndex = 13
        Me.cmdCancelar.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbEstado)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 572)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(746, 19)
        Me.Panel1.TabIndex = 14
        '
        'lbEstado
        '
        Me.lbEstado.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbEstado.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEstado.Location = New System.Drawing.Point(8, 0)
        Me.lbEstado.Name = "lbEstado"
        Me.lbEstado.Size = New System.Drawing.Size(728, 16)
        Me.lbEstado.TabIndex = 5
        Me.lbEstado.Text = "Estado:"
        '
        'frmUT_DescargaCFDIs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(746, 591)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.txLog)
        Me.Controls.Add(Me.cmdDescargar)
        Me.Controls.Add(Me.gbDatosDescarga)
        Me.Controls.Add(Me.gbContrib)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(760, 630)
        Me.Name = "frmUT_DescargaCFDIs"
        Me.Text = "Descarga masiva de archivos CFDIs"
        Me.gbContrib.ResumeLayout(False)
        Me.gbContrib.PerformLayout()
        Me.gbDatosDescarga.ResumeLayout(False)
        Me.gbDatosDescarga.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents gbContrib As System.Windows.Forms.GroupBox
    Private WithEvents txRFC As System.Windows.Forms.TextBox
    Private WithEvents txCIEC As System.Windows.Forms.TextBox
    Private WithEvents lbCIEC As System.Windows.Forms.Label
    Private WithEvents lbRFC As System.Windows.Forms.Label
    Private WithEvents gbDatosDescarga As System.Windows.Forms.GroupBox
    Friend WithEvents cbEjercicio As System.Windows.Forms.ComboBox
    Private WithEvents txInicio As System.Windows.Forms.TextBox
    Private WithEvents txFinal As System.Windows.Forms.TextBox
    Private WithEvents lbFinal As System.Windows.Forms.Label
    Private WithEvents lbInicio As System.Windows.Forms.Label
    Private WithEvents lbPeriodo As System.Windows.Forms.Label
    Private WithEvents lbEjercicio As System.Windows.Forms.Label
    Friend WithEvents cmdUbicDescarga As System.Windows.Forms.Button
    Private WithEvents txUbicDescarga As System.Windows.Forms.TextBox
    Private WithEvents lbUbicacion As System.Windows.Forms.Label
    Friend WithEvents cbPeriodo As System.Windows.Forms.ComboBox
    Friend WithEvents cbTipoDescarga As System.Windows.Forms.ComboBox
    Private WithEvents lbTipoDescarga As System.Windows.Forms.Label
    Private WithEvents cmdDescargar As System.Windows.Forms.Button
    Private WithEvents txLog As System.Windows.Forms.TextBox
    Friend WithEvents chkGuardarContra As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cbTiempoEspera As System.Windows.Forms.ComboBox
    Private WithEvents lbTiempoEspera As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents lbEstado As System.Windows.Forms.Label
    Friend WithEvents chkBitacora As CheckBox
    Friend WithEvents chkDescargaSoloMes As CheckBox
    Friend WithEvents chkVerProceso As CheckBox
End Class

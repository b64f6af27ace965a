<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCFDI_DescargaSAT
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCFDI_DescargaSAT))
        Me.txLog = New System.Windows.Forms.TextBox()
        Me.cmdDescargar = New System.Windows.Forms.Button()
        Me.gbDatosDescarga = New System.Windows.Forms.GroupBox()
        Me.chkBitacora = New System.Windows.Forms.CheckBox()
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
        Me.gbContrib = New System.Windows.Forms.GroupBox()
        Me.lbVigencia = New System.Windows.Forms.Label()
        Me.cbCer = New System.Windows.Forms.ComboBox()
        Me.txRFC = New System.Windows.Forms.TextBox()
        Me.lbCertificado = New System.Windows.Forms.Label()
        Me.lbRFC = New System.Windows.Forms.Label()
        Me.lbEstado = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkNuevaSolicitud = New System.Windows.Forms.CheckBox()
        Me.gbDatosDescarga.SuspendLayout()
        Me.gbContrib.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txLog
        '
        Me.txLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txLog.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txLog.Location = New System.Drawing.Point(10, 240)
        Me.txLog.Multiline = True
        Me.txLog.Name = "txLog"
        Me.txLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txLog.Size = New System.Drawing.Size(723, 312)
        Me.txLog.TabIndex = 18
        '
        'cmdDescargar
        '
        Me.cmdDescargar.BackColor = System.Drawing.Color.LightGray
        Me.cmdDescargar.Font = New System.Drawing.Font("Arial", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDescargar.Image = My.Resources.Resources.cfdi_descarga_web
        Me.cmdDescargar.Location = New System.Drawing.Point(454, 5)
        Me.cmdDescargar.Name = "cmdDescargar"
        Me.cmdDescargar.Size = New System.Drawing.Size(279, 76)
        Me.cmdDescargar.TabIndex = 17
        Me.cmdDescargar.Text = "Descargar CFDIs del SAT"
        Me.cmdDescargar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdDescargar.UseVisualStyleBackColor = False
        '
        'gbDatosDescarga
        '
        Me.gbDatosDescarga.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.gbDatosDescarga.Controls.Add(Me.chkNuevaSolicitud)
        Me.gbDatosDescarga.Controls.Add(Me.chkBitacora)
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
        Me.gbDatosDescarga.Location = New System.Drawing.Point(10, 90)
        Me.gbDatosDescarga.Name = "gbDatosDescarga"
        Me.gbDatosDescarga.Size = New System.Drawing.Size(726, 144)
        Me.gbDatosDescarga.TabIndex = 16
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
        'gbContrib
        '
        Me.gbContrib.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.gbContrib.Controls.Add(Me.lbVigencia)
        Me.gbContrib.Controls.Add(Me.cbCer)
        Me.gbContrib.Controls.Add(Me.txRFC)
        Me.gbContrib.Controls.Add(Me.lbCertificado)
        Me.gbContrib.Controls.Add(Me.lbRFC)
        Me.gbContrib.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbContrib.Location = New System.Drawing.Point(10, 6)
        Me.gbContrib.Name = "gbContrib"
        Me.gbContrib.Size = New System.Drawing.Size(438, 75)
        Me.gbContrib.TabIndex = 15
        Me.gbContrib.TabStop = False
        Me.gbContrib.Text = "  Datos del Contribuyente  "
        '
        'lbVigencia
        '
        Me.lbVigencia.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbVigencia.AutoSize = True
        Me.lbVigencia.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbVigencia.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbVigencia.Location = New System.Drawing.Point(338, 16)
        Me.lbVigencia.Name = "lbVigencia"
        Me.lbVigencia.Size = New System.Drawing.Size(94, 14)
        Me.lbVigencia.TabIndex = 5
        Me.lbVigencia.Text = "Vigencia:  x a xaa"
        Me.lbVigencia.Visible = False
        '
        'cbCer
        '
        Me.cbCer.FormattingEnabled = True
        Me.cbCer.Location = New System.Drawing.Point(68, 44)
        Me.cbCer.Name = "cbCer"
        Me.cbCer.Size = New System.Drawing.Size(364, 22)
        Me.cbCer.TabIndex = 4
        '
        'txRFC
        '
        Me.txRFC.Location = New System.Drawing.Point(68, 20)
        Me.txRFC.Name = "txRFC"
        Me.txRFC.Size = New System.Drawing.Size(120, 20)
        Me.txRFC.TabIndex = 1
        '
        'lbCertificado
        '
        Me.lbCertificado.AutoSize = True
        Me.lbCertificado.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCertificado.Location = New System.Drawing.Point(6, 48)
        Me.lbCertificado.Name = "lbCertificado"
        Me.lbCertificado.Size = New System.Drawing.Size(59, 14)
        Me.lbCertificado.TabIndex = 2
        Me.lbCertificado.Text = "Certificado"
        '
        'lbRFC
        '
        Me.lbRFC.AutoSize = True
        Me.lbRFC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRFC.Location = New System.Drawing.Point(7, 24)
        Me.lbRFC.Name = "lbRFC"
        Me.lbRFC.Size = New System.Drawing.Size(27, 14)
        Me.lbRFC.TabIndex = 0
        Me.lbRFC.Text = "RFC"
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
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbEstado)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 566)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(740, 19)
        Me.Panel1.TabIndex = 19
        '
        'chkNuevaSolicitud
        '
        Me.chkNuevaSolicitud.AutoSize = True
        Me.chkNuevaSolicitud.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNuevaSolicitud.Location = New System.Drawing.Point(10, 115)
        Me.chkNuevaSolicitud.Name = "chkNuevaSolicitud"
        Me.chkNuevaSolicitud.Size = New System.Drawing.Size(123, 16)
        Me.chkNuevaSolicitud.TabIndex = 18
        Me.chkNuevaSolicitud.Text = "Generar nueva solicitud"
        Me.chkNuevaSolicitud.UseVisualStyleBackColor = True
        Me.chkNuevaSolicitud.Visible = False
        '
        'frmCFDI_DescargaSAT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(740, 585)
        Me.Controls.Add(Me.txLog)
        Me.Controls.Add(Me.cmdDescargar)
        Me.Controls.Add(Me.gbDatosDescarga)
        Me.Controls.Add(Me.gbContrib)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCFDI_DescargaSAT"
        Me.Text = "Descarga masiva de CFDIs"
        Me.gbDatosDescarga.ResumeLayout(False)
        Me.gbDatosDescarga.PerformLayout()
        Me.gbContrib.ResumeLayout(False)
        Me.gbContrib.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents txLog As TextBox
    Private WithEvents cmdDescargar As Button
    Private WithEvents gbDatosDescarga As GroupBox
    Friend WithEvents chkBitacora As CheckBox
    Friend WithEvents cbTiempoEspera As ComboBox
    Private WithEvents lbTiempoEspera As Label
    Friend WithEvents cbTipoDescarga As ComboBox
    Private WithEvents lbTipoDescarga As Label
    Friend WithEvents cmdUbicDescarga As Button
    Private WithEvents txUbicDescarga As TextBox
    Private WithEvents lbUbicacion As Label
    Friend WithEvents cbPeriodo As ComboBox
    Friend WithEvents cbEjercicio As ComboBox
    Private WithEvents txInicio As TextBox
    Private WithEvents txFinal As TextBox
    Private WithEvents lbFinal As Label
    Private WithEvents lbInicio As Label
    Private WithEvents lbPeriodo As Label
    Private WithEvents lbEjercicio As Label
    Private WithEvents gbContrib As GroupBox
    Private WithEvents lbVigencia As Label
    Friend WithEvents cbCer As ComboBox
    Private WithEvents txRFC As TextBox
    Private WithEvents lbCertificado As Label
    Private WithEvents lbRFC As Label
    Private WithEvents lbEstado As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents chkNuevaSolicitud As CheckBox
End Class

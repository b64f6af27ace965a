<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCFDI_DescargaSAT_Solicitudes
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grdSolicitudes = New System.Windows.Forms.DataGridView()
        Me.Solicitud = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Período = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FechaSolicitud = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Paquete = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Descargado = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Descompactado = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Mensaje = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EstadoSolicitud = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodEstatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodigoEstadoSolicitud = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumeroCFDIs = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.grdSolicitudes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdSolicitudes
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdSolicitudes.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.grdSolicitudes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSolicitudes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Solicitud, Me.Período, Me.FechaSolicitud, Me.Paquete, Me.Descargado, Me.Descompactado, Me.Mensaje, Me.EstadoSolicitud, Me.CodEstatus, Me.CodigoEstadoSolicitud, Me.NumeroCFDIs})
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdSolicitudes.DefaultCellStyle = DataGridViewCellStyle15
        Me.grdSolicitudes.Location = New System.Drawing.Point(14, 103)
        Me.grdSolicitudes.Name = "grdSolicitudes"
        Me.grdSolicitudes.ReadOnly = True
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdSolicitudes.RowHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.grdSolicitudes.Size = New System.Drawing.Size(1020, 245)
        Me.grdSolicitudes.TabIndex = 4
        '
        'Solicitud
        '
        Me.Solicitud.HeaderText = "Solicitud"
        Me.Solicitud.Name = "Solicitud"
        Me.Solicitud.ReadOnly = True
        '
        'Período
        '
        Me.Período.HeaderText = "Período"
        Me.Período.Name = "Período"
        Me.Período.ReadOnly = True
        '
        'FechaSolicitud
        '
        Me.FechaSolicitud.HeaderText = "Fecha Solicitud"
        Me.FechaSolicitud.Name = "FechaSolicitud"
        Me.FechaSolicitud.ReadOnly = True
        '
        'Paquete
        '
        Me.Paquete.HeaderText = "Paquete"
        Me.Paquete.Name = "Paquete"
        Me.Paquete.ReadOnly = True
        '
        'Descargado
        '
        Me.Descargado.HeaderText = "Descargado"
        Me.Descargado.Name = "Descargado"
        Me.Descargado.ReadOnly = True
        Me.Descargado.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Descargado.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Descargado.Width = 60
        '
        'Descompactado
        '
        Me.Descompactado.HeaderText = "Descompactado"
        Me.Descompactado.Name = "Descompactado"
        Me.Descompactado.ReadOnly = True
        Me.Descompactado.Width = 60
        '
        'Mensaje
        '
        Me.Mensaje.HeaderText = "Mensaje"
        Me.Mensaje.Name = "Mensaje"
        Me.Mensaje.ReadOnly = True
        Me.Mensaje.Width = 80
        '
        'EstadoSolicitud
        '
        Me.EstadoSolicitud.HeaderText = "Estado Solicitud"
        Me.EstadoSolicitud.Name = "EstadoSolicitud"
        Me.EstadoSolicitud.ReadOnly = True
        '
        'CodEstatus
        '
        Me.CodEstatus.HeaderText = "Código Estatus"
        Me.CodEstatus.Name = "CodEstatus"
        Me.CodEstatus.ReadOnly = True
        Me.CodEstatus.Width = 80
        '
        'CodigoEstadoSolicitud
        '
        Me.CodigoEstadoSolicitud.HeaderText = "Estado Solicitud"
        Me.CodigoEstadoSolicitud.Name = "CodigoEstadoSolicitud"
        Me.CodigoEstadoSolicitud.ReadOnly = True
        Me.CodigoEstadoSolicitud.Width = 80
        '
        'NumeroCFDIs
        '
        Me.NumeroCFDIs.HeaderText = "Numero CFDIs"
        Me.NumeroCFDIs.Name = "NumeroCFDIs"
        Me.NumeroCFDIs.ReadOnly = True
        Me.NumeroCFDIs.Width = 80
        '
        'frmCFDI_DescargaSAT_Solicitudes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1048, 450)
        Me.Controls.Add(Me.grdSolicitudes)
        Me.Name = "frmCFDI_DescargaSAT_Solicitudes"
        Me.Text = "frmCFDI_DescargaSAT_Solicitudes"
        CType(Me.grdSolicitudes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grdSolicitudes As DataGridView
    Friend WithEvents Solicitud As DataGridViewTextBoxColumn
    Friend WithEvents Período As DataGridViewTextBoxColumn
    Friend WithEvents FechaSolicitud As DataGridViewTextBoxColumn
    Friend WithEvents Paquete As DataGridViewTextBoxColumn
    Friend WithEvents Descargado As DataGridViewCheckBoxColumn
    Friend WithEvents Descompactado As DataGridViewCheckBoxColumn
    Friend WithEvents Mensaje As DataGridViewTextBoxColumn
    Friend WithEvents EstadoSolicitud As DataGridViewTextBoxColumn
    Friend WithEvents CodEstatus As DataGridViewTextBoxColumn
    Friend WithEvents CodigoEstadoSolicitud As DataGridViewTextBoxColumn
    Friend WithEvents NumeroCFDIs As DataGridViewTextBoxColumn
End Class

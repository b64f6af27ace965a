' Declares the controls of a designer-built Windows Forms window as WithEvents fields, so handlers
' in other parts of this partial class can bind to them with Handles clauses.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmREG_Alta
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field is Nothing until assigned, and assigning a new control moves the
    ''' Handles bindings to it.
    ''' </summary>
    Friend WithEvents cmdModificarTipoInstalacion As System.Windows.Forms.Button
    Friend WithEvents lbUbicacionAplicacion As System.Windows.Forms.Label
    Friend WithEvents txUbicacionAplicacion As System.Windows.Forms.TextBox
    Friend WithEvents cbTipoInstalacion As System.Windows.Forms.ComboBox
    Friend WithEvents lbTipoInstalacion As System.Windows.Forms.Label
    Friend WithEvents lbUsVerificacion2 As System.Windows.Forms.Label
    Friend WithEvents chkMostrarSolicitud As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The ToolStripButton and the Button below are separate controls, each needing its own Handles
    ''' entry.
    ''' </summary>
    Friend WithEvents cmdEnviarSolicitud As System.Windows.Forms.ToolStripButton
    Friend WithEvents panelEnviarSolicitud As System.Windows.Forms.Panel
    Friend WithEvents cmdEnviarSolicitud2 As System.Windows.Forms.Button
    Friend WithEvents chkMensaje As System.Windows.Forms.CheckBox
    Friend WithEvents lbEnEspera As System.Windows.Forms.Label
    ''' <summary>
    ''' A Forms timer raises Tick on the UI thread, and only while Enabled is True.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer

    Private boEnProceso As Boolean
    ''' <summary>
    ''' Until assigned this holds Date.MinValue, the default for Date.
    ''' </summary>
    Private fFactura As Date
    'Configuración inicial



End Class

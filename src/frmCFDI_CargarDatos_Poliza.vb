' Declares the controls and private working state of a Windows Forms form built around a data
' grid. Each grid row has a checkbox column for selecting it, text columns and two combo box
' columns. Toolbar buttons, a timer, a status label and two panels of checkboxes sit alongside the
' grid. All of these are declared WithEvents, so handlers attached with Handles clauses bind as
' soon as each field is assigned. The remaining fields hold filters, dates, flags and a DataSet
' that last for the form's lifetime.
Imports Newtonsoft
Imports Newtonsoft.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCFDI_CargarDatos_Poliza
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbActualizando As System.Windows.Forms.Label
    Friend WithEvents tmr1 As System.Windows.Forms.Timer
    Friend WithEvents cmdConfig As System.Windows.Forms.Button
    Friend WithEvents panConfig As System.Windows.Forms.Panel
    Friend WithEvents chkAcumuladoMetodoPago As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSelecc_10 As System.Windows.Forms.Button
    Friend WithEvents cmdSelecc_QuitarRestantes As System.Windows.Forms.Button
    Friend WithEvents cmdSelecc_5 As System.Windows.Forms.Button
    Friend WithEvents chkActualizaCtaGastos As System.Windows.Forms.CheckBox
    Friend WithEvents chkAcumuladoTotal As System.Windows.Forms.CheckBox
    Friend WithEvents panTipoCDFI As System.Windows.Forms.Panel
    Friend WithEvents chkTipoCdfiNomina As System.Windows.Forms.CheckBox
    Friend WithEvents chkTipoCdfiTraslados As System.Windows.Forms.CheckBox
    Friend WithEvents chkTipoCdfiEgresos As System.Windows.Forms.CheckBox
    Friend WithEvents chkTipoCdfiPagos As System.Windows.Forms.CheckBox
    Friend WithEvents chkTipoCdfiTodos As System.Windows.Forms.CheckBox
    Friend WithEvents chkTipoCdfiIngresos As System.Windows.Forms.CheckBox
    Friend WithEvents chkTipoCdfiEmitido As System.Windows.Forms.CheckBox
    Friend WithEvents chkTipoCdfiRecibido As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkMetodoPagoPpd As System.Windows.Forms.CheckBox
    Friend WithEvents chkMetodoPagoTodos As System.Windows.Forms.CheckBox
    Friend WithEvents chkMetodoPagoPue As System.Windows.Forms.CheckBox
    Friend WithEvents cmdTipoDocs As System.Windows.Forms.Button
    Friend WithEvents cmdTipoCfdiCerrar As System.Windows.Forms.Button
    Friend WithEvents chkTipoCdfiPagos2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTipoCdfiPagos3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkVerFechaCFDI As CheckBox
    ''' <summary>
    ''' Keeping the grid columns as fields lets code reach a row's cells through these column
    ''' objects rather than by numeric position.
    ''' </summary>
    Friend WithEvents colCargar As DataGridViewCheckBoxColumn
    Friend WithEvents colTipoCFDI As DataGridViewTextBoxColumn
    Friend WithEvents colUUID As DataGridViewTextBoxColumn
    Friend WithEvents colEmisor_RFC As DataGridViewTextBoxColumn
    Friend WithEvents colEmisor As DataGridViewTextBoxColumn
    Friend WithEvents colReceptor_RFC As DataGridViewTextBoxColumn
    Friend WithEvents colReceptor As DataGridViewTextBoxColumn
    Friend WithEvents colMonto As DataGridViewTextBoxColumn
    Friend WithEvents colMoneda As DataGridViewTextBoxColumn
    Friend WithEvents colNumFactura As DataGridViewTextBoxColumn
    Friend WithEvents colMetodoPago As DataGridViewTextBoxColumn
    Friend WithEvents colNumCtaAsoc As DataGridViewComboBoxColumn
    Friend WithEvents colNomCtaAsoc As DataGridViewComboBoxColumn
    Friend WithEvents colEstado As DataGridViewTextBoxColumn
    Friend WithEvents colFechaCFDI As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Created together with the form, so it is never Nothing and holds no tables until something
    ''' fills it.
    ''' </summary>
    Private dsEMA_CC As New DataSet
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Starts True, so the form reads as busy from construction onward until code clears it.
    ''' </summary>
    Private boEnProceso As Boolean = True
    ''' <summary>
    ''' The first dimension, 0 to 14, gives 15 string slots per CFDI. The second starts at 0 to 0
    ''' and is the only one that can grow, because ReDim Preserve may resize only the last
    ''' dimension.
    ''' </summary>
    Private aCFDI(14, 0) As String
    Private aEstadoCFDI() As Long
    Private IdCtaGastos As Long
    Private boDiarioVentas As Boolean
    Private sTipoPoliza As String
    Private iCantCargaCFDI As Integer
    Private iCB_Periodo As Integer 'Solo el folio sin el Año
    Private fInicio As Date
    Private fTerminacion As Date
    Private boSoloIngresoEgreso As Boolean
    Private sMostrarRFC As String
    Private boSoloGastos As Boolean
    Private boSoloCFDI As Boolean
    Private sFiltroEspecial As String
    Private boMovFormaPago As Boolean
    Private iTipoDoc As Integer
    Private iTipoCfdi As modDef.TipoCFDI
    Private iMetodoPago As Integer

    ''' <summary>
    ''' Calls the designer's InitializeComponent first, because the WithEvents control fields hold
    ''' Nothing until it assigns them. Any further setup belongs after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class

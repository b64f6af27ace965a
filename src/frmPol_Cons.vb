' Declares a Windows Forms form's controls: toolbar buttons and drop-down menu items, a panel of
' combo boxes, text boxes, labels and a date picker, and grid columns. Alongside them it holds
' form-level state that lasts between event handlers: current identifiers, flags, two OleDb
' adapter and DataSet pairs, another DataSet, and arrays with counters. The constructor only calls
' InitializeComponent.
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports ZenroRel.modGeneral

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPol_Cons
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields start as Nothing, and any Handles clause bound to them attaches only once
    ''' InitializeComponent assigns each control.
    ''' </summary>
    Friend WithEvents cmdCFDI As ToolStripButton
    Friend WithEvents panPol_Datos As Panel
    Friend WithEvents cbPoliza As ComboBox
    Friend WithEvents lbPoliza As Label
    Friend WithEvents txTipoPoliza As TextBox
    Friend WithEvents lbPeriodo As Label
    Friend WithEvents txPeriodo As TextBox
    Friend WithEvents txFecha As TextBox
    Friend WithEvents cmdCambioFecha As Button
    Friend WithEvents lbID_Poliza As Label
    Friend WithEvents txID_Poliza As TextBox
    Friend WithEvents txConceptoPoliza As TextBox
    Friend WithEvents lbConceptoPoliza As Label
    Friend WithEvents txNumPoliza As TextBox
    Friend WithEvents cbTipoPoliza As ComboBox
    Friend WithEvents lbNumPoliza As Label
    Friend WithEvents lbTipoPoliza As Label
    Friend WithEvents dtFecha As DateTimePicker
    Friend WithEvents lbFecha As Label
    Friend WithEvents lbMovs As Label
    Friend WithEvents cbMostrarPeriodo As ComboBox
    Friend WithEvents lbMostrarPeriodo As Label
    Friend WithEvents cmdXML As ToolStripButton
    Friend WithEvents cmdGuardar2 As ToolStripButton
    Friend WithEvents cmdImpPoliza As ToolStripButton
    Friend WithEvents cmdDeshacer As ToolStripButton
    Friend WithEvents cmdSAT_Pago As ToolStripButton
    ''' <summary>
    ''' The two account columns are combo-box columns, so a cell can only hold values from its list;
    ''' the other grid columns are free text.
    ''' </summary>
    Friend WithEvents colIdMovCompl_Pago As DataGridViewTextBoxColumn
    Friend WithEvents colHaber As DataGridViewTextBoxColumn
    Friend WithEvents colDebe As DataGridViewTextBoxColumn
    Friend WithEvents colConcepto As DataGridViewTextBoxColumn
    Friend WithEvents colNomCuenta As DataGridViewComboBoxColumn
    Friend WithEvents colNumCuenta As DataGridViewComboBoxColumn
    Friend WithEvents colIdXML As DataGridViewTextBoxColumn
    Friend WithEvents colIdMovPol As DataGridViewTextBoxColumn
    Friend WithEvents cmdCFDI_Carga As ToolStripButton
    Friend WithEvents cmdExportar As ToolStripDropDownButton
    Friend WithEvents cmdExportar_txt As ToolStripMenuItem
    Friend WithEvents cmdExportar_excel As ToolStripMenuItem
    Friend WithEvents cmdCreaIE As ToolStripDropDownButton
    Friend WithEvents cmdCreaIE_1Mov As ToolStripMenuItem
    Friend WithEvents cmdCreaIE_Movs As ToolStripMenuItem
    Friend WithEvents chkQuitarCFDIsinMovs As CheckBox

    Private IdPolizaAct As Integer = 0          'No. de la póliza actual que se presenta en pantalla (Jet's Long Integer, Int32, as the IdPoliza the combo holds)
    Private iEstado As Integer = 0              'Indicador de estado: 0. Activo, 1. Cancelado
    Private iPolizaRegAct As Integer = 0        'No. del registro de la póliza actual
    Private boEnProceso As Boolean = False      'Indicador de que el programa está en un evento
    Private boGuardado As Boolean = False       'Indicador de que el movimiento de la póliza fue guardado
    Private boMostrarOpc As Boolean = False
    Private boKeyPress As Boolean = False
    Private boTX_Fecha As Boolean = False
    Private iFilaSelect As Integer = 0            'Fila seleccionada en el Grid
    Private sCampoTab As String = ""
    Private boActPendiente As Boolean = False
    Private iPeriodoAct As Integer = 0
    ''' <summary>
    ''' Having no initializer, these two flags start as False, the same as the explicitly
    ''' initialized flags above.
    ''' </summary>
    Private boDiarioVentas As Boolean
    Private boErrorDatos As Boolean

    ''' <summary>
    ''' Each OleDbDataAdapter is kept beside its own DataSet as a form-level field, giving two
    ''' separate adapter-and-DataSet pairs.
    ''' </summary>
    Private adapterPol As OleDbDataAdapter
    Private dsPol As DataSet
    Private adapterPolMov As OleDbDataAdapter
    Private dsPolMov As DataSet

    'Variable para la Hoja de Cuentas Contables
    Private dsCC As DataSet
    ''' <summary>
    ''' The first dimension has 15 fixed slots (0 to 14). ReDim Preserve can resize only the last
    ''' dimension, so the array can grow only along its second dimension, which starts with one
    ''' column.
    ''' </summary>
    Private aCFDIs(14, 0) As String
    Private iCFDI As Integer = 0
    ''' <summary>
    ''' An upper bound of 0 means the array starts with one element.
    ''' </summary>
    Private aPagos(0) As modDef.Pol_Compl_Pagos
    Private iPagos As Integer = 0
    ''' <summary>
    ''' Long is 64-bit, wider than the Integer identifiers above.
    ''' </summary>
    Private IdCtaBanco As Long

    ''' <summary>
    ''' InitializeComponent must run before any control field is used; until it runs, every control
    ''' field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class

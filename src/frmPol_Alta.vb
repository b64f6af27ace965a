Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPol_Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent creates the controls. Until it runs, every WithEvents field below is
    ''' Nothing, so no control may be touched before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Form is still disposed even if disposing the components
        ' throws.
        Try
            ' The components are only disposed on an explicit Dispose call. When disposing is
            ' False, other managed objects must be left alone. The Nothing check covers the case
            ' where no container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdCambioFecha As System.Windows.Forms.Button
    Friend WithEvents txFecha As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lbPeriodo As System.Windows.Forms.Label
    Friend WithEvents txPeriodo As System.Windows.Forms.TextBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents cmdCFDI_Importar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdCFDI As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbEstado As System.Windows.Forms.Label
    Friend WithEvents cmdPDF As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdNuevaCuenta As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdGuardar2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents txTipoPoliza As System.Windows.Forms.TextBox
    Friend WithEvents cmdSAT_Pago As System.Windows.Forms.ToolStripButton
    Friend WithEvents colIdMovCompl_Pago As DataGridViewTextBoxColumn
    Friend WithEvents colHaber As DataGridViewTextBoxColumn
    Friend WithEvents colDebe As DataGridViewTextBoxColumn
    Friend WithEvents colConcepto As DataGridViewTextBoxColumn
    Friend WithEvents colNomCuenta As DataGridViewComboBoxColumn
    Friend WithEvents colNumCuenta As DataGridViewComboBoxColumn
    Friend WithEvents colIdXML As DataGridViewTextBoxColumn
    Friend WithEvents colIdCta As DataGridViewTextBoxColumn
    Friend WithEvents colIdMovPol As DataGridViewTextBoxColumn
    Friend WithEvents cmdCFDI_Carga As ToolStripButton
    Friend WithEvents cmdBorrarPoliza As ToolStripButton
    Friend WithEvents chkQuitarCFDIsinMovs As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' A class-level Dim is Private. These fields are reset to the values shown each time a new
    ''' form is constructed.
    ''' </summary>
    Dim boEnProceso As Boolean = False 'Variable para impedir que al modificar texto en un TextBox, se ejecute el evento TextChanged
    Dim boGuardado As Boolean = False 'Para saber si se guardó el registro actual y se puede dar de alta uno nuevo
    Dim boMostrarOpc As Boolean = False ' Para saber si hay que mostrar el panel de opciones
    Dim boKeyPress As Boolean = False 'Para saber que se usó el teclado
    Dim boTX_Fecha As Boolean = False 'Para saber que se modificó la fecha del TextBox del menú (y el DTPicker no)
    Dim iFilaSelect As Integer = 0 'Para saber cuál es la fila que se seleccionó con el ratón
    Dim sCampoTab As String = ""
    Dim boCambios As Boolean = False
    Dim adapterPol As OleDbDataAdapter
    Dim dsPol As DataSet

    Dim adapterPolMov As OleDbDataAdapter
    Dim dsPolMov As DataSet
    Dim dsCC As DataSet
    ''' <summary>
    ''' The bounds are 0 to 14 by 0 to 0, so the array starts with 15 rows and one column. ReDim
    ''' Preserve can only resize the last dimension, so any growth that keeps the contents must be
    ''' along the second index, and the first bound must stay at 14.
    ''' </summary>
    Dim aCFDIs(14, 0) As String 'Array para almacenar los archivos XML seleccionados para integrar a la póliza
    Dim iCFDI As Integer = 0
    Dim boDiarioVentas As Boolean
    ''' <summary>
    ''' The array starts with one slot at index 0, not empty. That slot exists before any payment is
    ''' stored, separate from iPagos starting at 0.
    ''' </summary>
    Dim aPagos(0) As modDef.Pol_Compl_Pagos
    Dim iPagos As Integer = 0
    Dim IdCtaBanco As Long = 0

End Class

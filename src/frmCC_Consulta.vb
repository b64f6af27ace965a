<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCC_Consulta
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is declared WithEvents, so any method in this class with a Handles clause
    ''' naming it is attached to whatever control the field holds, and assigning a new control to
    ''' the field moves those handlers to it. Friend lets other code in the same assembly reach the
    ''' controls directly.
    ''' </summary>
    Friend WithEvents cbBAN_Datos3 As System.Windows.Forms.ComboBox
    Friend WithEvents txBAN_Datos3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Renaming any of these fields means renaming it in every Handles clause that names it too,
    ''' since those clauses bind by field name.
    ''' </summary>
    Friend WithEvents cbPV_TipoOp As System.Windows.Forms.ComboBox
    Friend WithEvents txPV_TipoOp As System.Windows.Forms.TextBox
    Friend WithEvents lbPV_TipoOp As System.Windows.Forms.Label
    Friend WithEvents cbPV_TipoTercero As System.Windows.Forms.ComboBox
    Friend WithEvents txPV_TipoTercero As System.Windows.Forms.TextBox
    Friend WithEvents lbPV_TipoTercero As System.Windows.Forms.Label
    Friend WithEvents cbPV_Pais2 As System.Windows.Forms.ComboBox
    Friend WithEvents lbPV_Pais2 As System.Windows.Forms.Label
    Friend WithEvents cbPV_Pais1 As System.Windows.Forms.ComboBox
    Friend WithEvents txPV_Pais As System.Windows.Forms.TextBox
    Friend WithEvents lbPV_Pais As System.Windows.Forms.Label
    Friend WithEvents lbPV_IdFiscal2 As System.Windows.Forms.Label
    Friend WithEvents txPV_IdFiscal As System.Windows.Forms.TextBox
    Friend WithEvents lbPV_IdFiscal As System.Windows.Forms.Label
    Friend WithEvents chkCC_CtaEspecial_Prov As System.Windows.Forms.CheckBox
    Friend WithEvents cbISR_Determina As System.Windows.Forms.ComboBox
    Friend WithEvents txISR_Determina As System.Windows.Forms.TextBox
    Friend WithEvents lbISR_Determina As System.Windows.Forms.Label
    Friend WithEvents txNivelTipoCuenta As System.Windows.Forms.TextBox
    Friend WithEvents lbNivelTipoCuenta As System.Windows.Forms.Label
    Friend WithEvents lbActualizando As System.Windows.Forms.Label
    Friend WithEvents txPorcCoprop As System.Windows.Forms.TextBox
    Friend WithEvents lbPorcCoprop As System.Windows.Forms.Label
    Friend WithEvents chkCC_Coprop As System.Windows.Forms.CheckBox
    Friend WithEvents chkCC_EsCombustible As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Both fields below hold zero from construction until code assigns them.
    ''' </summary>
    Private iReg As Integer
    ''' <summary>
    ''' iEstado is a Short, so any value stored in it must fit between -32768 and 32767; converting
    ''' a larger Integer, such as 40000, into it throws an OverflowException.
    ''' </summary>
    Private iEstado As Short
    ''' <summary>
    ''' Every Boolean in this block starts as False when the form is constructed. Any state they
    ''' track must be set explicitly before it is read.
    ''' </summary>
    Private boEnProceso As Boolean
    ''' <summary>
    ''' These flags are independent fields with no shared lock, so reads and writes from more than
    ''' one thread are not coordinated.
    ''' </summary>
    Private boPendiente As Boolean
    Private boRecargar As Boolean
    Private boCtaAfectable As Boolean
    Private boCC_ManejoCodAgrup As Boolean
    Private boCoPropiedad As Boolean
    Private boEsCombustible As Boolean

End Class

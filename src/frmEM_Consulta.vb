' Declares the controls and private state of the Windows Forms form frmEM_Consulta, a partial
' class that the designer attribute marks for the Windows Forms Designer. A toolbar carries action
' buttons, and a tab control with three tab pages holds panels of paired labels, text boxes, combo
' boxes and check boxes. Every control field is declared WithEvents, so event handlers in the
' class can bind to it with a Handles clause. The private fields in the Variables region start at
' their language defaults and carry flags and Long identifiers between event handlers.
Imports System.Net.Http

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    'Necesario para el Diseñador de Windows Forms

    Friend WithEvents ts1 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' These buttons and the separator tsss1 are ToolStrip items, and any Handles clause on a
    ''' button names its field, so renaming a field here also breaks those clauses.
    ''' </summary>
    Friend WithEvents cmdGuardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdDeshacer As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdModificar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsss1 As ToolStripSeparator
    Friend WithEvents cmdSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents tc1 As System.Windows.Forms.TabControl
    Friend WithEvents tp1 As System.Windows.Forms.TabPage
    Friend WithEvents panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Each text box is declared next to a label with the same suffix, as with txEM_Regimen and
    ''' lbEM_Regimen, and this pairing repeats for every EM_ field on the panel.
    ''' </summary>
    Friend WithEvents txEM_Regimen As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_Regimen As System.Windows.Forms.Label
    Friend WithEvents txEM_NoInt As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_NoInt As System.Windows.Forms.Label
    Friend WithEvents txEM_Mun As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_Mun As System.Windows.Forms.Label
    Friend WithEvents txEM_NoExt As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_NoExt As System.Windows.Forms.Label
    Friend WithEvents txEM_EMail As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_EMail As System.Windows.Forms.Label
    Friend WithEvents txEM_Tel As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_Tel As System.Windows.Forms.Label
    Friend WithEvents txEM_CP As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_CP As System.Windows.Forms.Label
    Friend WithEvents txEM_Edo As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_Edo As System.Windows.Forms.Label
    Friend WithEvents txEM_Cd As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_Cd As System.Windows.Forms.Label
    Friend WithEvents txEM_Col As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_Col As System.Windows.Forms.Label
    Friend WithEvents txEM_Calle As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_Calle As System.Windows.Forms.Label
    Friend WithEvents txEM_RFC As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_RFC As System.Windows.Forms.Label
    Friend WithEvents txEM_Nom As System.Windows.Forms.TextBox
    Friend WithEvents lbEM_Nom As System.Windows.Forms.Label
    Friend WithEvents tp3 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Each check box exposes its on or off state through its Checked property.
    ''' </summary>
    Friend WithEvents chkTimbradoClieCerSaltoLinea As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimbradoCont As System.Windows.Forms.CheckBox
    Friend WithEvents chkManejoOpenSSL As System.Windows.Forms.CheckBox
    Friend WithEvents tp2 As System.Windows.Forms.TabPage
    Friend WithEvents panCC As System.Windows.Forms.Panel
    Friend WithEvents txCC_CarTot As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarTot As System.Windows.Forms.Label
    Friend WithEvents txCC_CarBloq As System.Windows.Forms.TextBox
    Friend WithEvents lbCC_CarBloq As System.Windows.Forms.Label
    Friend WithEvents lbCC_TipoCar As System.Windows.Forms.Label
    Friend WithEvents lbCP_Num_IVA_AP As System.Windows.Forms.Label
    Friend WithEvents txCP_Num_IVA_AC As System.Windows.Forms.TextBox
    Friend WithEvents lbCP_Num_IVA_AC As System.Windows.Forms.Label
    Friend WithEvents picCP_ImpCFDI_ManejoDIA0 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Combo boxes and text boxes come in pairs with a shared suffix, as with cbCta_Costos1 and
    ''' txCta_Costos1; cbCP_BancoAsoc and txCP_BancoAsoc below follow the same pattern.
    ''' </summary>
    Friend WithEvents cbCta_Costos2 As System.Windows.Forms.ComboBox
    Friend WithEvents txCta_Costos2 As System.Windows.Forms.TextBox
    Friend WithEvents cbCta_Costos1 As System.Windows.Forms.ComboBox
    Friend WithEvents txCta_Costos1 As System.Windows.Forms.TextBox
    Friend WithEvents lbCta_Costos As System.Windows.Forms.Label
    Friend WithEvents chkCC_ManejoCodAgrup As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' These declarations use the shorter Windows.Forms qualification, which names the same
    ''' System.Windows.Forms types as the fully qualified declarations above.
    ''' </summary>
    Friend WithEvents lbCC_NivelDetermanaISR As Windows.Forms.Label
    Friend WithEvents cbCC_NivelDetermanaISR As Windows.Forms.ComboBox
    Friend WithEvents txCC_NivelDetermanaISR As Windows.Forms.TextBox
    Friend WithEvents panCP_CFDI_Ctas As Windows.Forms.Panel
    Friend WithEvents chkCP_ImpCFDI_PublicoGeneralPorNombre As Windows.Forms.CheckBox
    Friend WithEvents chkCC_Coprop As Windows.Forms.CheckBox
    Friend WithEvents cbCP_BancoAsoc As Windows.Forms.ComboBox
    Friend WithEvents lbCP_BancoAsoc As Windows.Forms.Label
    Friend WithEvents txCP_BancoAsoc As Windows.Forms.TextBox
    Friend WithEvents chkCP_ImpCFDI_MovFormaPago As Windows.Forms.CheckBox

#Region "Variables"

    ''' <summary>
    ''' Dim at class level makes each of these fields Private to the form, and each Boolean starts
    ''' as False until it is assigned.
    ''' </summary>
    Dim boModificar As Boolean
    Dim boEnProceso As Boolean
    ''' <summary>
    ''' This String starts as Nothing, so any read before it is assigned must allow for Nothing.
    ''' </summary>
    Dim sCP_ImpCFDI_ManejoDIA As String
    Dim boCC_ManejoCodAgrup As Boolean
    Dim boCC_Coprop As Boolean
    Dim boCP_ImpCFDI_ManejoPV As Boolean
    Dim boCP_ImpCFDI_Pol_BxM As Boolean
    Dim boCP_ImpCFDI_PublicoGeneralPorNombre As Boolean
    Dim boUnicoEjercicio As Boolean

    ''' <summary>
    ''' Each Long identifier starts at 0, so 0 is what it holds before any assignment.
    ''' </summary>
    Dim IdCP_Num_IVA_AC As Long
    Dim IdCP_Num_IVA_AP As Long
    Dim IdCP_Num_IVA_TP As Long
    Dim IdCP_Num_IVA_TR As Long
    Dim IdCtaPV_Cost As Long
    Dim IdCtaIng As Long
    ''' <summary>
    ''' As a Long, IdBanco holds up to 9223372036854775807, well beyond the range of an Integer.
    ''' </summary>
    Dim IdBanco As Long
#End Region
End Class

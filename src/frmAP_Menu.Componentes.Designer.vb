Partial Class frmAP_Menu
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAP_Menu))
        Me.menu1 = New System.Windows.Forms.MenuStrip()
        Me.tsmt_Empresa = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EM_Selec = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EM_Alta = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EM_Cerrar = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EM_L1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_EM_Cons = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EM_CSD = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EM_L2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_EM_Salir = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmt_CatCuentas = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CC_Cons = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CC_List = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CC_SdoIni = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CC_L1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_CC_XML = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CC_SAT = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmt_Polizas = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Pol_Alta = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Pol_Cons = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Pol_List = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CC_SdoIni1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Pol_Cierre = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Pol_Compl_Asig = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Pol_L1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_Pol_XML = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmt_Balanza = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Bal_Cons = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EF_BalGral = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EF_EdoPerGan = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EF_AnalisisCtas = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EF_AnalisisIndCtas = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EF_LibroMayor = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EF_LibroDiario = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Bal_L1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_Bal_XML = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmt_ISR = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_ISR_Determina = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_ISR_Define = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_ISR_Linea1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_IVA_Determina = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_OpT_Listado = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_OpT_Exporta = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_IVA_Resumen = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmt_OtrasOp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_INV_Captura = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_INV_Deduccion = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmt_Importar = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_IMP_CatCuentas = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_IMP_Balanza = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_IMP_Polizas = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmt_CFDI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_Listado = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_Lector = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CDFI_DescargaMasiva = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_XML = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_XML_Auto = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_L1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_XML_Formato = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_XML_ElimSec = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_L3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_SAT_VerifCFDI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_SAT_ValidaCFDI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_SAT_ConsCFDI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_SAT_DescargaCSD = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmt_Util = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_UT_Resp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_UT_Recupera = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_UT_Compactar = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Util_L1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_UT_Recalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_UT_Recalc2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_UT_VerifSubCtas = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_UT_VerifInversiones = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Util_L3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmt_US = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_US_Act = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_US_Mod = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_US_Alta = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_UT_ConfigAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Util_L2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_UT_Desintala = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_UT_Edu_Importa = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmt_Ayuda = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_AY_Manual = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_AY_TeamViewer = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_AY_CorreoACE = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_AY_AcercaDe = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts01 = New System.Windows.Forms.ToolStrip()
        Me.txEmpresa = New System.Windows.Forms.ToolStripTextBox()
        Me.cbEjercicio = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdEmpresa = New System.Windows.Forms.ToolStripButton()
        Me.cmdCuentas = New System.Windows.Forms.ToolStripButton()
        Me.cmdPolizas = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsmi_Pol_Alta1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Pol_Cons1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdBalanza = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsmi_Bal_Cons2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EF_BalGral2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EF_EdoPerGan2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EF_AnalisisCtas2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_EF_AnalisiIndCtas2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdISR_IVA = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsmi_ISR_Determina2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_ISR_Linea2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_IVA_Determina2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_OpT_Listado2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_OpT_Exporta2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_IVA_Resumen2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdXML = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsmi_CC_XML2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Bal_XML2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_Pol_XML2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdImportar = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsmi_IMP_CatCuentas2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_IMP_Balanza2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_IMP_Polizas2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdCFDI_descarga = New System.Windows.Forms.ToolStripButton()
        Me.cmdCFDI = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsmi_CFDI_Listado2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_Lector2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_ReporteSAT2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_XML2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_L2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_XML_Formato2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_XML_ElimSec2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_CFDI_L4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_SAT_VerifCFDI2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_SAT_ValidaCFDI2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_SAT_ConsCFDI2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_SAT_DescargaCSD2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSalir = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ts1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ts2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ts3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ts4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pan1 = New System.Windows.Forms.Panel()
        Me.timerDescargasSAT = New System.Windows.Forms.Timer(Me.components)
        Me.panActualiza = New System.Windows.Forms.Panel()
        Me.lbActualiza = New System.Windows.Forms.Label()
        Me.menu1.SuspendLayout()
        Me.ts01.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.panActualiza.SuspendLayout()
        Me.SuspendLayout()
        '
        'menu1
        '
        Me.menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmt_Empresa, Me.tsmt_CatCuentas, Me.tsmt_Polizas, Me.tsmt_Balanza, Me.tsmt_ISR, Me.tsmt_OtrasOp, Me.tsmt_Importar, Me.tsmt_CFDI, Me.tsmt_Util, Me.tsmt_Ayuda})
        Me.menu1.Location = New System.Drawing.Point(0, 0)
        Me.menu1.Name = "menu1"
        Me.menu1.Size = New System.Drawing.Size(1045, 24)
        Me.menu1.TabIndex = 3
        Me.menu1.Text = "MenuStrip1"
        '
        'tsmt_Empresa
        '
        Me.tsmt_Empresa.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_EM_Selec, Me.tsmi_EM_Alta, Me.tsmi_EM_Cerrar, Me.tsmi_EM_L1, Me.tsmi_EM_Cons, Me.tsmi_EM_CSD, Me.tsmi_EM_L2, Me.tsmi_EM_Salir})
        Me.tsmt_Empresa.Name = "tsmt_Empresa"
        Me.tsmt_Empresa.Size = New System.Drawing.Size(69, 20)
        Me.tsmt_Empresa.Text = "Empresas"
        '
        'tsmi_EM_Selec
        '
        Me.tsmi_EM_Selec.Name = "tsmi_EM_Selec"
        Me.tsmi_EM_Selec.Size = New System.Drawing.Size(265, 22)
        Me.tsmi_EM_Selec.Text = "Selección de Empresa"
        '
        'tsmi_EM_Alta
        '
        Me.tsmi_EM_Alta.Name = "tsmi_EM_Alta"
        Me.tsmi_EM_Alta.Size = New System.Drawing.Size(265, 22)
        Me.tsmi_EM_Alta.Text = "Alta de Empresa"
        '
        'tsmi_EM_Cerrar
        '
        Me.tsmi_EM_Cerrar.Name = "tsmi_EM_Cerrar"
        Me.tsmi_EM_Cerrar.Size = New System.Drawing.Size(265, 22)
        Me.tsmi_EM_Cerrar.Text = "Cerrar Empresa actual"
        '
        'tsmi_EM_L1
        '
        Me.tsmi_EM_L1.Name = "tsmi_EM_L1"
        Me.tsmi_EM_L1.Size = New System.Drawing.Size(262, 6)
        '
        'tsmi_EM_Cons
        '
        Me.tsmi_EM_Cons.Name = "tsmi_EM_Cons"
        Me.tsmi_EM_Cons.Size = New System.Drawing.Size(265, 22)
        Me.tsmi_EM_Cons.Text = "Empresa (Consulta/Modificación)"
        '
        'tsmi_EM_CSD
        '
        Me.tsmi_EM_CSD.Name = "tsmi_EM_CSD"
        Me.tsmi_EM_CSD.Size = New System.Drawing.Size(265, 22)
        Me.tsmi_EM_CSD.Text = "eFirma / Certificados de Sello Digital"
        '
        'tsmi_EM_L2
        '
        Me.tsmi_EM_L2.Name = "tsmi_EM_L2"
        Me.tsmi_EM_L2.Size = New System.Drawing.Size(262, 6)
        '
        'tsmi_EM_Salir
        '
        Me.tsmi_EM_Salir.Name = "tsmi_EM_Salir"
        Me.tsmi_EM_Salir.Size = New System.Drawing.Size(265, 22)
        Me.tsmi_EM_Salir.Text = "Salir del sistema"
        '
        'tsmt_CatCuentas
        '
        Me.tsmt_CatCuentas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_CC_Cons, Me.tsmi_CC_List, Me.tsmi_CC_SdoIni, Me.tsmi_CC_L1, Me.tsmi_CC_XML, Me.tsmi_CC_SAT})
        Me.tsmt_CatCuentas.Name = "tsmt_CatCuentas"
        Me.tsmt_CatCuentas.Size = New System.Drawing.Size(127, 20)
        Me.tsmt_CatCuentas.Text = "Catálogo de cuentas"
        '
        'tsmi_CC_Cons
        '
        Me.tsmi_CC_Cons.Name = "tsmi_CC_Cons"
        Me.tsmi_CC_Cons.Size = New System.Drawing.Size(315, 22)
        Me.tsmi_CC_Cons.Text = "Catálogo de cuentas (Consulta/Modificación)"
        '
        'tsmi_CC_List
        '
        Me.tsmi_CC_List.Name = "tsmi_CC_List"
        Me.tsmi_CC_List.Size = New System.Drawing.Size(315, 22)
        Me.tsmi_CC_List.Text = "Listado del Catálogo de Cuentas"
        '
        'tsmi_CC_SdoIni
        '
        Me.tsmi_CC_SdoIni.Name = "tsmi_CC_SdoIni"
        Me.tsmi_CC_SdoIni.Size = New System.Drawing.Size(315, 22)
        Me.tsmi_CC_SdoIni.Text = "Saldos Iniciales de Cuentas"
        '
        'tsmi_CC_L1
        '
        Me.tsmi_CC_L1.Name = "tsmi_CC_L1"
        Me.tsmi_CC_L1.Size = New System.Drawing.Size(312, 6)
        '
        'tsmi_CC_XML
        '
        Me.tsmi_CC_XML.Name = "tsmi_CC_XML"
        Me.tsmi_CC_XML.Size = New System.Drawing.Size(315, 22)
        Me.tsmi_CC_XML.Text = "Generar archivo XML del Catálogo de cuentas"
        '
        'tsmi_CC_SAT
        '
        Me.tsmi_CC_SAT.Name = "tsmi_CC_SAT"
        Me.tsmi_CC_SAT.Size = New System.Drawing.Size(315, 22)
        Me.tsmi_CC_SAT.Text = "Código Agrupador de cuentas del SAT"
        '
        'tsmt_Polizas
        '
        Me.tsmt_Polizas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_Pol_Alta, Me.tsmi_Pol_Cons, Me.tsmi_Pol_List, Me.tsmi_CC_SdoIni1, Me.tsmi_Pol_Cierre, Me.tsmi_Pol_Compl_Asig, Me.tsmi_Pol_L1, Me.tsmi_Pol_XML})
        Me.tsmt_Polizas.Name = "tsmt_Polizas"
        Me.tsmt_Polizas.Size = New System.Drawing.Size(55, 20)
        Me.tsmt_Polizas.Text = "Pólizas"
        '
        'tsmi_Pol_Alta
        '
        Me.tsmi_Pol_Alta.Name = "tsmi_Pol_Alta"
        Me.tsmi_Pol_Alta.Size = New System.Drawing.Size(440, 22)
        Me.tsmi_Pol_Alta.Text = "Creación de Pólizas"
        '
        'tsmi_Pol_Cons
        '
        Me.tsmi_Pol_Cons.Name = "tsmi_Pol_Cons"
        Me.tsmi_Pol_Cons.Size = New System.Drawing.Size(440, 22)
        Me.tsmi_Pol_Cons.Text = "Consulta y Modificación de Pólizas"
        '
        'tsmi_Pol_List
        '
        Me.tsmi_Pol_List.Name = "tsmi_Pol_List"
        Me.tsmi_Pol_List.Size = New System.Drawing.Size(440, 22)
        Me.tsmi_Pol_List.Text = "Listado de Pólizas"
        '
        'tsmi_CC_SdoIni1
        '
        Me.tsmi_CC_SdoIni1.Name = "tsmi_CC_SdoIni1"
        Me.tsmi_CC_SdoIni1.Size = New System.Drawing.Size(440, 22)
        Me.tsmi_CC_SdoIni1.Text = "Saldos Iniciales de Cuentas"
        '
        'tsmi_Pol_Cierre
        '
        Me.tsmi_Pol_Cierre.Name = "tsmi_Pol_Cierre"
        Me.tsmi_Pol_Cierre.Size = New System.Drawing.Size(440, 22)
        Me.tsmi_Pol_Cierre.Text = "Póliza de Cierre del Ejercicio"
        '
        'tsmi_Pol_Compl_Asig
        '
        Me.tsmi_Pol_Compl_Asig.Name = "tsmi_Pol_Compl_Asig"
        Me.tsmi_Pol_Compl_Asig.Size = New System.Drawing.Size(440, 22)
        Me.tsmi_Pol_Compl_Asig.Text = "Asignación de Complementos del SAT a los Movimietos de las Pólizas"
        Me.tsmi_Pol_Compl_Asig.Visible = False
        '
        'tsmi_Pol_L1
        '
        Me.tsmi_Pol_L1.Name = "tsmi_Pol_L1"
        Me.tsmi_Pol_L1.Size = New System.Drawing.Size(437, 6)
        '
        'tsmi_Pol_XML
        '
        Me.tsmi_Pol_XML.Name = "tsmi_Pol_XML"
        Me.tsmi_Pol_XML.Size = New System.Drawing.Size(440, 22)
        Me.tsmi_Pol_XML.Text = "Generar archivo XML de las Pólizas"
        '
        'tsmt_Balanza
        '
        Me.tsmt_Balanza.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_Bal_Cons, Me.tsmi_EF_BalGral, Me.tsmi_EF_EdoPerGan, Me.tsmi_EF_AnalisisCtas, Me.tsmi_EF_AnalisisIndCtas, Me.tsmi_EF_LibroMayor, Me.tsmi_EF_LibroDiario, Me.tsmi_Bal_L1, Me.tsmi_Bal_XML})
        Me.tsmt_Balanza.Name = "tsmt_Balanza"
        Me.tsmt_Balanza.Size = New System.Drawing.Size(122, 20)
        Me.tsmt_Balanza.Text = "Estados Financieros"
        '
        'tsmi_Bal_Cons
        '
        Me.tsmi_Bal_Cons.Name = "tsmi_Bal_Cons"
        Me.tsmi_Bal_Cons.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_Bal_Cons.Text = "Balanza de comprobación"
        '
        'tsmi_EF_BalGral
        '
        Me.tsmi_EF_BalGral.Name = "tsmi_EF_BalGral"
        Me.tsmi_EF_BalGral.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_EF_BalGral.Text = "Balance General"
        '
        'tsmi_EF_EdoPerGan
        '
        Me.tsmi_EF_EdoPerGan.Name = "tsmi_EF_EdoPerGan"
        Me.tsmi_EF_EdoPerGan.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_EF_EdoPerGan.Text = "Estado de Pérdidas y Ganancias"
        '
        'tsmi_EF_AnalisisCtas
        '
        Me.tsmi_EF_AnalisisCtas.Name = "tsmi_EF_AnalisisCtas"
        Me.tsmi_EF_AnalisisCtas.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_EF_AnalisisCtas.Text = "Análisis de Cuentas"
        '
        'tsmi_EF_AnalisisIndCtas
        '
        Me.tsmi_EF_AnalisisIndCtas.Name = "tsmi_EF_AnalisisIndCtas"
        Me.tsmi_EF_AnalisisIndCtas.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_EF_AnalisisIndCtas.Text = "Análisis Individual de Cuentas"
        '
        'tsmi_EF_LibroMayor
        '
        Me.tsmi_EF_LibroMayor.Name = "tsmi_EF_LibroMayor"
        Me.tsmi_EF_LibroMayor.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_EF_LibroMayor.Text = "Libro Mayor"
        '
        'tsmi_EF_LibroDiario
        '
        Me.tsmi_EF_LibroDiario.Name = "tsmi_EF_LibroDiario"
        Me.tsmi_EF_LibroDiario.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_EF_LibroDiario.Text = "Libro Diario"
        '
        'tsmi_Bal_L1
        '
        Me.tsmi_Bal_L1.Name = "tsmi_Bal_L1"
        Me.tsmi_Bal_L1.Size = New System.Drawing.Size(349, 6)
        '
        'tsmi_Bal_XML
        '
        Me.tsmi_Bal_XML.Name = "tsmi_Bal_XML"
        Me.tsmi_Bal_XML.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_Bal_XML.Text = "Generar archivo XML de la Balanza de comprobación"
        '
        'tsmt_ISR
        '
        Me.tsmt_ISR.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_ISR_Determina, Me.tsmi_ISR_Define, Me.tsmi_ISR_Linea1, Me.tsmi_IVA_Determina, Me.tsmi_OpT_Listado, Me.tsmi_OpT_Exporta, Me.ToolStripMenuItem1, Me.tsmi_IVA_Resumen})
        Me.tsmt_ISR.Name = "tsmt_ISR"
        Me.tsmt_ISR.Size = New System.Drawing.Size(64, 20)
        Me.tsmt_ISR.Text = "ISR e IVA"
        '
        'tsmi_ISR_Determina
        '
        Me.tsmi_ISR_Determina.Name = "tsmi_ISR_Determina"
        Me.tsmi_ISR_Determina.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_ISR_Determina.Text = "Determinación del ISR"
        '
        'tsmi_ISR_Define
        '
        Me.tsmi_ISR_Define.Name = "tsmi_ISR_Define"
        Me.tsmi_ISR_Define.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_ISR_Define.Text = "Definición de Conceptos ISR"
        '
        'tsmi_ISR_Linea1
        '
        Me.tsmi_ISR_Linea1.Name = "tsmi_ISR_Linea1"
        Me.tsmi_ISR_Linea1.Size = New System.Drawing.Size(420, 6)
        '
        'tsmi_IVA_Determina
        '
        Me.tsmi_IVA_Determina.Name = "tsmi_IVA_Determina"
        Me.tsmi_IVA_Determina.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_IVA_Determina.Text = "Determinación de IVA"
        '
        'tsmi_OpT_Listado
        '
        Me.tsmi_OpT_Listado.Name = "tsmi_OpT_Listado"
        Me.tsmi_OpT_Listado.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_OpT_Listado.Text = "Listado de Operaciones con Terceros (I.V.A.)"
        '
        'tsmi_OpT_Exporta
        '
        Me.tsmi_OpT_Exporta.Name = "tsmi_OpT_Exporta"
        Me.tsmi_OpT_Exporta.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_OpT_Exporta.Text = "Resumen de Operaciones con Terceros (I.V.A.) - Exportación al SAT"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(420, 6)
        Me.ToolStripMenuItem1.Visible = False
        '
        'tsmi_IVA_Resumen
        '
        Me.tsmi_IVA_Resumen.Name = "tsmi_IVA_Resumen"
        Me.tsmi_IVA_Resumen.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_IVA_Resumen.Text = "Resumen de I.V.A."
        Me.tsmi_IVA_Resumen.Visible = False
        '
        'tsmt_OtrasOp
        '
        Me.tsmt_OtrasOp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_INV_Captura, Me.tsmi_INV_Deduccion})
        Me.tsmt_OtrasOp.Name = "tsmt_OtrasOp"
        Me.tsmt_OtrasOp.Size = New System.Drawing.Size(116, 20)
        Me.tsmt_OtrasOp.Text = "Otras Operaciones"
        '
        'tsmi_INV_Captura
        '
        Me.tsmi_INV_Captura.Name = "tsmi_INV_Captura"
        Me.tsmi_INV_Captura.Size = New System.Drawing.Size(209, 22)
        Me.tsmi_INV_Captura.Text = "Captura de Inversiones"
        '
        'tsmi_INV_Deduccion
        '
        Me.tsmi_INV_Deduccion.Name = "tsmi_INV_Deduccion"
        Me.tsmi_INV_Deduccion.Size = New System.Drawing.Size(209, 22)
        Me.tsmi_INV_Deduccion.Text = "Deducción de Inversiones"
        '
        'tsmt_Importar
        '
        Me.tsmt_Importar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_IMP_CatCuentas, Me.tsmi_IMP_Balanza, Me.tsmi_IMP_Polizas})
        Me.tsmt_Importar.Name = "tsmt_Importar"
        Me.tsmt_Importar.Size = New System.Drawing.Size(95, 20)
        Me.tsmt_Importar.Text = "Importaciones"
        '
        'tsmi_IMP_CatCuentas
        '
        Me.tsmi_IMP_CatCuentas.Name = "tsmi_IMP_CatCuentas"
        Me.tsmi_IMP_CatCuentas.Size = New System.Drawing.Size(320, 22)
        Me.tsmi_IMP_CatCuentas.Text = "Importar Catálogo de cuentas"
        '
        'tsmi_IMP_Balanza
        '
        Me.tsmi_IMP_Balanza.Name = "tsmi_IMP_Balanza"
        Me.tsmi_IMP_Balanza.Size = New System.Drawing.Size(320, 22)
        Me.tsmi_IMP_Balanza.Text = "Importar datos de la Balanza de comprobación"
        '
        'tsmi_IMP_Polizas
        '
        Me.tsmi_IMP_Polizas.Name = "tsmi_IMP_Polizas"
        Me.tsmi_IMP_Polizas.Size = New System.Drawing.Size(320, 22)
        Me.tsmi_IMP_Polizas.Text = "Importar Pólizas"
        '
        'tsmt_CFDI
        '
        Me.tsmt_CFDI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_CFDI_Listado, Me.tsmi_CFDI_Lector, Me.tsmi_CDFI_DescargaMasiva, Me.tsmi_CFDI_XML, Me.tsmi_CFDI_XML_Auto, Me.tsmi_CFDI_L1, Me.tsmi_XML_Formato, Me.tsmi_XML_ElimSec, Me.tsmi_CFDI_L3, Me.tsmi_SAT_VerifCFDI, Me.tsmi_SAT_ValidaCFDI, Me.tsmi_SAT_ConsCFDI, Me.tsmi_SAT_DescargaCSD})
        Me.tsmt_CFDI.Name = "tsmt_CFDI"
        Me.tsmt_CFDI.Size = New System.Drawing.Size(49, 20)
        Me.tsmt_CFDI.Text = "CFDIs"
        '
        'tsmi_CFDI_Listado
        '
        Me.tsmi_CFDI_Listado.Name = "tsmi_CFDI_Listado"
        Me.tsmi_CFDI_Listado.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_CFDI_Listado.Text = "Listado de CFDIs cargados"
        '
        'tsmi_CFDI_Lector
        '
        Me.tsmi_CFDI_Lector.Name = "tsmi_CFDI_Lector"
        Me.tsmi_CFDI_Lector.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_CFDI_Lector.Text = "Lector de CFDIs"
        '
        'tsmi_CDFI_DescargaMasiva
        '
        Me.tsmi_CDFI_DescargaMasiva.Name = "tsmi_CDFI_DescargaMasiva"
        Me.tsmi_CDFI_DescargaMasiva.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_CDFI_DescargaMasiva.Text = "Descarga masiva de archivos XML desde el SAT"
        '
        'tsmi_CFDI_XML
        '
        Me.tsmi_CFDI_XML.Name = "tsmi_CFDI_XML"
        Me.tsmi_CFDI_XML.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_CFDI_XML.Text = "Descarga de archivos XML desde el SAT"
        Me.tsmi_CFDI_XML.Visible = False
        '
        'tsmi_CFDI_XML_Auto
        '
        Me.tsmi_CFDI_XML_Auto.Name = "tsmi_CFDI_XML_Auto"
        Me.tsmi_CFDI_XML_Auto.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_CFDI_XML_Auto.Text = "Descarga autmática de archivos XML desde el SAT"
        '
        'tsmi_CFDI_L1
        '
        Me.tsmi_CFDI_L1.Name = "tsmi_CFDI_L1"
        Me.tsmi_CFDI_L1.Size = New System.Drawing.Size(454, 6)
        '
        'tsmi_XML_Formato
        '
        Me.tsmi_XML_Formato.Name = "tsmi_XML_Formato"
        Me.tsmi_XML_Formato.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_XML_Formato.Text = "Dar formato a archivos XML"
        '
        'tsmi_XML_ElimSec
        '
        Me.tsmi_XML_ElimSec.Name = "tsmi_XML_ElimSec"
        Me.tsmi_XML_ElimSec.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_XML_ElimSec.Text = "Eliminar las secuencias de escape de archivos XML"
        '
        'tsmi_CFDI_L3
        '
        Me.tsmi_CFDI_L3.Name = "tsmi_CFDI_L3"
        Me.tsmi_CFDI_L3.Size = New System.Drawing.Size(454, 6)
        '
        'tsmi_SAT_VerifCFDI
        '
        Me.tsmi_SAT_VerifCFDI.Name = "tsmi_SAT_VerifCFDI"
        Me.tsmi_SAT_VerifCFDI.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_SAT_VerifCFDI.Text = "SAT: Verificación de Comprobantes Fiscales Digitales por Internet"
        '
        'tsmi_SAT_ValidaCFDI
        '
        Me.tsmi_SAT_ValidaCFDI.Name = "tsmi_SAT_ValidaCFDI"
        Me.tsmi_SAT_ValidaCFDI.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_SAT_ValidaCFDI.Text = "SAT:  " & vbTab & "Validador de forma y sintaxis de Comprobantes Fiscales Digitales v3"
        '
        'tsmi_SAT_ConsCFDI
        '
        Me.tsmi_SAT_ConsCFDI.Name = "tsmi_SAT_ConsCFDI"
        Me.tsmi_SAT_ConsCFDI.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_SAT_ConsCFDI.Text = "SAT: Consulta y recupera tus facturas electrónicas (CFDIs)"
        '
        'tsmi_SAT_DescargaCSD
        '
        Me.tsmi_SAT_DescargaCSD.Name = "tsmi_SAT_DescargaCSD"
        Me.tsmi_SAT_DescargaCSD.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_SAT_DescargaCSD.Text = "SAT:  Sistema de Recuperación de Certificados"
        '
        'tsmt_Util
        '
        Me.tsmt_Util.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_UT_Resp, Me.tsmi_UT_Recupera, Me.tsmi_UT_Compactar, Me.tsmi_Util_L1, Me.tsmi_UT_Recalc, Me.tsmi_UT_Recalc2, Me.tsmi_UT_VerifSubCtas, Me.tsmi_UT_VerifInversiones, Me.tsmi_Util_L3, Me.tsmt_US, Me.tsmi_UT_ConfigAdd, Me.tsmi_Util_L2, Me.tsmi_UT_Desintala, Me.tsmi_UT_Edu_Importa})
        Me.tsmt_Util.Name = "tsmt_Util"
        Me.tsmt_Util.Size = New System.Drawing.Size(61, 20)
        Me.tsmt_Util.Text = "Utílerias"
        '
        'tsmi_UT_Resp
        '
        Me.tsmi_UT_Resp.Name = "tsmi_UT_Resp"
        Me.tsmi_UT_Resp.Size = New System.Drawing.Size(574, 22)
        Me.tsmi_UT_Resp.Text = "Respaldar Empresa"
        '
        'tsmi_UT_Recupera
        '
        Me.tsmi_UT_Recupera.Name = "tsmi_UT_Recupera"
        Me.tsmi_UT_Recupera.Size = New System.Drawing.Size(574, 22)
        Me.tsmi_UT_Recupera.Text = "Recuperar respaldo de Empresa"
        '
        'tsmi_UT_Compactar
        '
        Me.tsmi_UT_Compactar.Name = "tsmi_UT_Compactar"
        Me.tsmi_UT_Compactar.Size = New System.Drawing.Size(574, 22)
        Me.tsmi_UT_Compactar.Text = "Compactar y reparar Empresa"
        '
        'tsmi_Util_L1
        '
        Me.tsmi_Util_L1.Name = "tsmi_Util_L1"
        Me.tsmi_Util_L1.Size = New System.Drawing.Size(571, 6)
        '
        'tsmi_UT_Recalc
        '
        Me.tsmi_UT_Recalc.Name = "tsmi_UT_Recalc"
        Me.tsmi_UT_Recalc.Size = New System.Drawing.Size(574, 22)
        Me.tsmi_UT_Recalc.Text = "Recalcular Saldos de Cuentas"
        '
        'tsmi_UT_Recalc2
        '
        Me.tsmi_UT_Recalc2.Name = "tsmi_UT_Recalc2"
        Me.tsmi_UT_Recalc2.Size = New System.Drawing.Size(574, 22)
        Me.tsmi_UT_Recalc2.Text = "Recalcular Saldos de Cuentas (verificación de decimales)"
        Me.tsmi_UT_Recalc2.Visible = False
        '
        'tsmi_UT_VerifSubCtas
        '
        Me.tsmi_UT_VerifSubCtas.Name = "tsmi_UT_VerifSubCtas"
        Me.tsmi_UT_VerifSubCtas.Size = New System.Drawing.Size(574, 22)
        Me.tsmi_UT_VerifSubCtas.Text = "Verificar SubCuentas sin asignar"
        '
        'tsmi_UT_VerifInversiones
        '
        Me.tsmi_UT_VerifInversiones.Name = "tsmi_UT_VerifInversiones"
        Me.tsmi_UT_VerifInversiones.Size = New System.Drawing.Size(574, 22)
        Me.tsmi_UT_VerifInversiones.Text = "Verificar importación de datos de las inversiones desde el ejercicio anterior"
        '
        'tsmi_Util_L3
        '
        Me.tsmi_Util_L3.Name = "tsmi_Util_L3"
        Me.tsmi_Util_L3.Size = New System.Drawing.Size(571, 6)
        '
        'tsmt_US
        '
        Me.tsmt_US.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_US_Act, Me.tsmi_US_Mod, Me.ToolStripMenuItem3, Me.tsmi_US_Alta})
        Me.tsmt_US.Name = "tsmt_US"
        Me.tsmt_US.Size = New System.Drawing.Size(574, 22)
        Me.tsmt_US.Text = "Usuarios"
        '
        'tsmi_US_Act
        '
        Me.tsmi_US_Act.Name = "tsmi_US_Act"
        Me.tsmi_US_Act.Size = New System.Drawing.Size(257, 22)
        Me.tsmi_US_Act.Text = "Cambiar Usuario Actual"
        '
        'tsmi_US_Mod
        '
        Me.tsmi_US_Mod.Name = "tsmi_US_Mod"
        Me.tsmi_US_Mod.Size = New System.Drawing.Size(257, 22)
        Me.tsmi_US_Mod.Text = "Modificación de Datos de Usuarios"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(254, 6)
        '
        'tsmi_US_Alta
        '
        Me.tsmi_US_Alta.Name = "tsmi_US_Alta"
        Me.tsmi_US_Alta.Size = New System.Drawing.Size(257, 22)
        Me.tsmi_US_Alta.Text = "Alta y Baja de Usuarios"
        '
        'tsmi_UT_ConfigAdd
        '
        Me.tsmi_UT_ConfigAdd.Name = "tsmi_UT_ConfigAdd"
        Me.tsmi_UT_ConfigAdd.Size = New System.Drawing.Size(574, 22)
        Me.tsmi_UT_ConfigAdd.Text = "Configuraciones adicionales del sistema"
        '
        'tsmi_Util_L2
        '
        Me.tsmi_Util_L2.Name = "tsmi_Util_L2"
        Me.tsmi_Util_L2.Size = New System.Drawing.Size(571, 6)
        '
        'tsmi_UT_Desintala
        '
        Me.tsmi_UT_Desintala.Name = "tsmi_UT_Desintala"
        Me.tsmi_UT_Desintala.Size = New System.Drawing.Size(574, 22)
        Me.tsmi_UT_Desintala.Text = "&Desinstalación del Sistema Norfis Contabilidad Express - Contabilidad Electrónica g" &
    "enración XML"
        '
        'tsmi_UT_Edu_Importa
        '
        Me.tsmi_UT_Edu_Importa.Name = "tsmi_UT_Edu_Importa"
        Me.tsmi_UT_Edu_Importa.Size = New System.Drawing.Size(574, 22)
        Me.tsmi_UT_Edu_Importa.Text = "Importación de datos educación"
        '
        'tsmt_Ayuda
        '
        Me.tsmt_Ayuda.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_AY_Manual, Me.tsmi_AY_TeamViewer, Me.tsmi_AY_CorreoACE, Me.tsmi_AY_AcercaDe})
        Me.tsmt_Ayuda.Name = "tsmt_Ayuda"
        Me.tsmt_Ayuda.Size = New System.Drawing.Size(53, 20)
        Me.tsmt_Ayuda.Text = "Ayuda"
        '
        'tsmi_AY_Manual
        '
        Me.tsmi_AY_Manual.Name = "tsmi_AY_Manual"
        Me.tsmi_AY_Manual.Size = New System.Drawing.Size(537, 22)
        Me.tsmi_AY_Manual.Text = "Manual del sistema Norfis Contabilidad Express - Contabilidad Electrónica genración " &
    "XML"
        '
        'tsmi_AY_TeamViewer
        '
        Me.tsmi_AY_TeamViewer.Name = "tsmi_AY_TeamViewer"
        Me.tsmi_AY_TeamViewer.Size = New System.Drawing.Size(537, 22)
        Me.tsmi_AY_TeamViewer.Text = "Abrir TeamViewer - soporte remoto"
        '
        'tsmi_AY_CorreoACE
        '
        Me.tsmi_AY_CorreoACE.Name = "tsmi_AY_CorreoACE"
        Me.tsmi_AY_CorreoACE.Size = New System.Drawing.Size(537, 22)
        Me.tsmi_AY_CorreoACE.Text = "Enviar correo electrónico a Soporte - Norfis Consultores"
        '
        'tsmi_AY_AcercaDe
        '
        Me.tsmi_AY_AcercaDe.Name = "tsmi_AY_AcercaDe"
        Me.tsmi_AY_AcercaDe.Size = New System.Drawing.Size(537, 22)
        Me.tsmi_AY_AcercaDe.Text = "Acerca de Norfis Contabilidad Express - Contabilidad Electrónica genración XML"
        '
        'ts01
        '
        Me.ts01.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ts01.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txEmpresa, Me.cbEjercicio, Me.ToolStripSeparator1, Me.cmdEmpresa, Me.cmdCuentas, Me.cmdPolizas, Me.cmdBalanza, Me.cmdISR_IVA, Me.cmdXML, Me.cmdImportar, Me.cmdCFDI_descarga, Me.cmdCFDI, Me.tss1, Me.cmdSalir})
        Me.ts01.Location = New System.Drawing.Point(0, 24)
        Me.ts01.Name = "ts01"
        Me.ts01.Size = New System.Drawing.Size(1045, 46)
        Me.ts01.TabIndex = 7
        Me.ts01.Text = "ToolStrip1"
        '
        'txEmpresa
        '
        Me.txEmpresa.BackColor = System.Drawing.Color.White
        Me.txEmpresa.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txEmpresa.Name = "txEmpresa"
        Me.txEmpresa.ReadOnly = True
        Me.txEmpresa.Size = New System.Drawing.Size(250, 46)
        ' Mono sizes a toolbar text box by its text alone (0 while empty): the box keeps its 250.
        Me.txEmpresa.TextBox.MinimumSize = New System.Drawing.Size(250, 0)
        '
        'cbEjercicio
        '
        Me.cbEjercicio.Name = "cbEjercicio"
        Me.cbEjercicio.Size = New System.Drawing.Size(75, 46)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 46)
        '
        'cmdEmpresa
        '
        Me.cmdEmpresa.Image = My.Resources.Resources.Usuario
        Me.cmdEmpresa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdEmpresa.Name = "cmdEmpresa"
        Me.cmdEmpresa.Size = New System.Drawing.Size(56, 43)
        Me.cmdEmpresa.Text = "Empresa"
        Me.cmdEmpresa.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdCuentas
        '
        Me.cmdCuentas.Image = My.Resources.Resources.Documentos
        Me.cmdCuentas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCuentas.Name = "cmdCuentas"
        Me.cmdCuentas.Size = New System.Drawing.Size(54, 43)
        Me.cmdCuentas.Text = "Cuentas"
        Me.cmdCuentas.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdPolizas
        '
        Me.cmdPolizas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_Pol_Alta1, Me.tsmi_Pol_Cons1})
        Me.cmdPolizas.Image = My.Resources.Resources.Poliza
        Me.cmdPolizas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPolizas.Name = "cmdPolizas"
        Me.cmdPolizas.ShowDropDownArrow = False
        Me.cmdPolizas.Size = New System.Drawing.Size(47, 43)
        Me.cmdPolizas.Text = "Pólizas"
        Me.cmdPolizas.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsmi_Pol_Alta1
        '
        Me.tsmi_Pol_Alta1.Name = "tsmi_Pol_Alta1"
        Me.tsmi_Pol_Alta1.Size = New System.Drawing.Size(258, 22)
        Me.tsmi_Pol_Alta1.Text = "Creación de Polizas"
        '
        'tsmi_Pol_Cons1
        '
        Me.tsmi_Pol_Cons1.Name = "tsmi_Pol_Cons1"
        Me.tsmi_Pol_Cons1.Size = New System.Drawing.Size(258, 22)
        Me.tsmi_Pol_Cons1.Text = "Consulta y Modificación de Pólizas"
        '
        'cmdBalanza
        '
        Me.cmdBalanza.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_Bal_Cons2, Me.tsmi_EF_BalGral2, Me.tsmi_EF_EdoPerGan2, Me.tsmi_EF_AnalisisCtas2, Me.tsmi_EF_AnalisiIndCtas2})
        Me.cmdBalanza.Image = My.Resources.Resources.Reportes
        Me.cmdBalanza.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdBalanza.Name = "cmdBalanza"
        Me.cmdBalanza.ShowDropDownArrow = False
        Me.cmdBalanza.Size = New System.Drawing.Size(51, 43)
        Me.cmdBalanza.Text = "Balanza"
        Me.cmdBalanza.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsmi_Bal_Cons2
        '
        Me.tsmi_Bal_Cons2.Name = "tsmi_Bal_Cons2"
        Me.tsmi_Bal_Cons2.Size = New System.Drawing.Size(239, 22)
        Me.tsmi_Bal_Cons2.Text = "Balanza de comprobación"
        '
        'tsmi_EF_BalGral2
        '
        Me.tsmi_EF_BalGral2.Name = "tsmi_EF_BalGral2"
        Me.tsmi_EF_BalGral2.Size = New System.Drawing.Size(239, 22)
        Me.tsmi_EF_BalGral2.Text = "Balance General"
        '
        'tsmi_EF_EdoPerGan2
        '
        Me.tsmi_EF_EdoPerGan2.Name = "tsmi_EF_EdoPerGan2"
        Me.tsmi_EF_EdoPerGan2.Size = New System.Drawing.Size(239, 22)
        Me.tsmi_EF_EdoPerGan2.Text = "Estado de Pérdidas y Ganancias"
        '
        'tsmi_EF_AnalisisCtas2
        '
        Me.tsmi_EF_AnalisisCtas2.Name = "tsmi_EF_AnalisisCtas2"
        Me.tsmi_EF_AnalisisCtas2.Size = New System.Drawing.Size(239, 22)
        Me.tsmi_EF_AnalisisCtas2.Text = "Análisis de Cuenta"
        '
        'tsmi_EF_AnalisiIndCtas2
        '
        Me.tsmi_EF_AnalisiIndCtas2.Name = "tsmi_EF_AnalisiIndCtas2"
        Me.tsmi_EF_AnalisiIndCtas2.Size = New System.Drawing.Size(239, 22)
        Me.tsmi_EF_AnalisiIndCtas2.Text = "Análisis Individual de Cuentas"
        '
        'cmdISR_IVA
        '
        Me.cmdISR_IVA.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_ISR_Determina2, Me.tsmi_ISR_Linea2, Me.tsmi_IVA_Determina2, Me.tsmi_OpT_Listado2, Me.tsmi_OpT_Exporta2, Me.ToolStripMenuItem2, Me.tsmi_IVA_Resumen2})
        Me.cmdISR_IVA.Image = My.Resources.Resources.ISR_IVA
        Me.cmdISR_IVA.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdISR_IVA.Name = "cmdISR_IVA"
        Me.cmdISR_IVA.ShowDropDownArrow = False
        Me.cmdISR_IVA.Size = New System.Drawing.Size(56, 43)
        Me.cmdISR_IVA.Text = "ISR e IVA"
        Me.cmdISR_IVA.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsmi_ISR_Determina2
        '
        Me.tsmi_ISR_Determina2.Name = "tsmi_ISR_Determina2"
        Me.tsmi_ISR_Determina2.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_ISR_Determina2.Text = "Determinación del ISR"
        '
        'tsmi_ISR_Linea2
        '
        Me.tsmi_ISR_Linea2.Name = "tsmi_ISR_Linea2"
        Me.tsmi_ISR_Linea2.Size = New System.Drawing.Size(420, 6)
        '
        'tsmi_IVA_Determina2
        '
        Me.tsmi_IVA_Determina2.Name = "tsmi_IVA_Determina2"
        Me.tsmi_IVA_Determina2.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_IVA_Determina2.Text = "Determinación del IVA"
        '
        'tsmi_OpT_Listado2
        '
        Me.tsmi_OpT_Listado2.Name = "tsmi_OpT_Listado2"
        Me.tsmi_OpT_Listado2.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_OpT_Listado2.Text = "Listado de Operaciones con Terceros (I.V.A.)"
        '
        'tsmi_OpT_Exporta2
        '
        Me.tsmi_OpT_Exporta2.Name = "tsmi_OpT_Exporta2"
        Me.tsmi_OpT_Exporta2.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_OpT_Exporta2.Text = "Resumen de Operaciones con Terceros (I.V.A.) - Exportación al SAT"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(420, 6)
        Me.ToolStripMenuItem2.Visible = False
        '
        'tsmi_IVA_Resumen2
        '
        Me.tsmi_IVA_Resumen2.Name = "tsmi_IVA_Resumen2"
        Me.tsmi_IVA_Resumen2.Size = New System.Drawing.Size(423, 22)
        Me.tsmi_IVA_Resumen2.Text = "Resumen de I.V.A."
        Me.tsmi_IVA_Resumen2.Visible = False
        '
        'cmdXML
        '
        Me.cmdXML.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_CC_XML2, Me.tsmi_Bal_XML2, Me.tsmi_Pol_XML2})
        Me.cmdXML.Image = My.Resources.Resources.xml_24
        Me.cmdXML.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdXML.Name = "cmdXML"
        Me.cmdXML.ShowDropDownArrow = False
        Me.cmdXML.Size = New System.Drawing.Size(79, 43)
        Me.cmdXML.Text = "Generar XML"
        Me.cmdXML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsmi_CC_XML2
        '
        Me.tsmi_CC_XML2.Name = "tsmi_CC_XML2"
        Me.tsmi_CC_XML2.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_CC_XML2.Text = "Generar archivo XML del Catálogo de cuentas"
        '
        'tsmi_Bal_XML2
        '
        Me.tsmi_Bal_XML2.Name = "tsmi_Bal_XML2"
        Me.tsmi_Bal_XML2.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_Bal_XML2.Text = "Generar archivo XML de la Balanza de comprobación"
        '
        'tsmi_Pol_XML2
        '
        Me.tsmi_Pol_XML2.Name = "tsmi_Pol_XML2"
        Me.tsmi_Pol_XML2.Size = New System.Drawing.Size(352, 22)
        Me.tsmi_Pol_XML2.Text = "Generar archivo XML de las Pólizas"
        '
        'cmdImportar
        '
        Me.cmdImportar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_IMP_CatCuentas2, Me.tsmi_IMP_Balanza2, Me.tsmi_IMP_Polizas2})
        Me.cmdImportar.Image = My.Resources.Resources.Importar_32
        Me.cmdImportar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdImportar.Name = "cmdImportar"
        Me.cmdImportar.ShowDropDownArrow = False
        Me.cmdImportar.Size = New System.Drawing.Size(57, 43)
        Me.cmdImportar.Text = "Importar"
        Me.cmdImportar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdImportar.ToolTipText = "Importar datos a la empresa"
        '
        'tsmi_IMP_CatCuentas2
        '
        Me.tsmi_IMP_CatCuentas2.Name = "tsmi_IMP_CatCuentas2"
        Me.tsmi_IMP_CatCuentas2.Size = New System.Drawing.Size(320, 22)
        Me.tsmi_IMP_CatCuentas2.Text = "Importar Catálogo de cuentas"
        '
        'tsmi_IMP_Balanza2
        '
        Me.tsmi_IMP_Balanza2.Name = "tsmi_IMP_Balanza2"
        Me.tsmi_IMP_Balanza2.Size = New System.Drawing.Size(320, 22)
        Me.tsmi_IMP_Balanza2.Text = "Importar datos de la Balanza de comprobación"
        '
        'tsmi_IMP_Polizas2
        '
        Me.tsmi_IMP_Polizas2.Name = "tsmi_IMP_Polizas2"
        Me.tsmi_IMP_Polizas2.Size = New System.Drawing.Size(320, 22)
        Me.tsmi_IMP_Polizas2.Text = "Importar Pólizas"
        '
        'cmdCFDI_descarga
        '
        Me.cmdCFDI_descarga.Image = My.Resources.Resources.cfdi_descarga_web
        Me.cmdCFDI_descarga.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCFDI_descarga.Name = "cmdCFDI_descarga"
        Me.cmdCFDI_descarga.Size = New System.Drawing.Size(133, 43)
        Me.cmdCFDI_descarga.Text = "Descarga CFDIs del SAT"
        Me.cmdCFDI_descarga.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'cmdCFDI
        '
        Me.cmdCFDI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmi_CFDI_Listado2, Me.tsmi_CFDI_Lector2, Me.tsmi_CFDI_ReporteSAT2, Me.tsmi_CFDI_XML2, Me.tsmi_CFDI_L2, Me.tsmi_XML_Formato2, Me.tsmi_XML_ElimSec2, Me.tsmi_CFDI_L4, Me.tsmi_SAT_VerifCFDI2, Me.tsmi_SAT_ValidaCFDI2, Me.tsmi_SAT_ConsCFDI2, Me.tsmi_SAT_DescargaCSD2})
        Me.cmdCFDI.Image = CType(resources.GetObject("cmdCFDI.Image"), System.Drawing.Image)
        Me.cmdCFDI.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCFDI.Name = "cmdCFDI"
        Me.cmdCFDI.ShowDropDownArrow = False
        Me.cmdCFDI.Size = New System.Drawing.Size(41, 43)
        Me.cmdCFDI.Text = "CFDIs"
        Me.cmdCFDI.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsmi_CFDI_Listado2
        '
        Me.tsmi_CFDI_Listado2.Name = "tsmi_CFDI_Listado2"
        Me.tsmi_CFDI_Listado2.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_CFDI_Listado2.Text = "Listado de CFDIs cargados"
        '
        'tsmi_CFDI_Lector2
        '
        Me.tsmi_CFDI_Lector2.Name = "tsmi_CFDI_Lector2"
        Me.tsmi_CFDI_Lector2.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_CFDI_Lector2.Text = "Lector de CFDIs"
        '
        'tsmi_CFDI_ReporteSAT2
        '
        Me.tsmi_CFDI_ReporteSAT2.Name = "tsmi_CFDI_ReporteSAT2"
        Me.tsmi_CFDI_ReporteSAT2.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_CFDI_ReporteSAT2.Text = "Lector de reporte CFDIs del SAT"
        '
        'tsmi_CFDI_XML2
        '
        Me.tsmi_CFDI_XML2.Name = "tsmi_CFDI_XML2"
        Me.tsmi_CFDI_XML2.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_CFDI_XML2.Text = "Descarga de archivos XML desde el SAT"
        '
        'tsmi_CFDI_L2
        '
        Me.tsmi_CFDI_L2.Name = "tsmi_CFDI_L2"
        Me.tsmi_CFDI_L2.Size = New System.Drawing.Size(454, 6)
        '
        'tsmi_XML_Formato2
        '
        Me.tsmi_XML_Formato2.Name = "tsmi_XML_Formato2"
        Me.tsmi_XML_Formato2.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_XML_Formato2.Text = "Dar formato a archivos XML"
        '
        'tsmi_XML_ElimSec2
        '
        Me.tsmi_XML_ElimSec2.Name = "tsmi_XML_ElimSec2"
        Me.tsmi_XML_ElimSec2.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_XML_ElimSec2.Text = "Eliminar las secuencias de escape de archivos XML"
        '
        'tsmi_CFDI_L4
        '
        Me.tsmi_CFDI_L4.Name = "tsmi_CFDI_L4"
        Me.tsmi_CFDI_L4.Size = New System.Drawing.Size(454, 6)
        '
        'tsmi_SAT_VerifCFDI2
        '
        Me.tsmi_SAT_VerifCFDI2.Name = "tsmi_SAT_VerifCFDI2"
        Me.tsmi_SAT_VerifCFDI2.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_SAT_VerifCFDI2.Text = "SAT: Verificación de Comprobantes Fiscales Digitales por Internet"
        '
        'tsmi_SAT_ValidaCFDI2
        '
        Me.tsmi_SAT_ValidaCFDI2.Name = "tsmi_SAT_ValidaCFDI2"
        Me.tsmi_SAT_ValidaCFDI2.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_SAT_ValidaCFDI2.Text = "SAT:  " & vbTab & "Validador de forma y sintaxis de Comprobantes Fiscales Digitales v3"
        '
        'tsmi_SAT_ConsCFDI2
        '
        Me.tsmi_SAT_ConsCFDI2.Name = "tsmi_SAT_ConsCFDI2"
        Me.tsmi_SAT_ConsCFDI2.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_SAT_ConsCFDI2.Text = "SAT: Consulta y recupera tus facturas electrónicas (CFDIs)"
        '
        'tsmi_SAT_DescargaCSD2
        '
        Me.tsmi_SAT_DescargaCSD2.Name = "tsmi_SAT_DescargaCSD2"
        Me.tsmi_SAT_DescargaCSD2.Size = New System.Drawing.Size(457, 22)
        Me.tsmi_SAT_DescargaCSD2.Text = "SAT:  Sistema de Recuperación de Certificados"
        '
        'tss1
        '
        Me.tss1.Name = "tss1"
        Me.tss1.Size = New System.Drawing.Size(6, 46)
        '
        'cmdSalir
        '
        Me.cmdSalir.Image = My.Resources.Resources.Salir
        Me.cmdSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(45, 43)
        Me.cmdSalir.Text = "  Salir  "
        Me.cmdSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts1, Me.ts2, Me.ts3, Me.ts4})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 577)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1045, 24)
        Me.StatusStrip1.TabIndex = 9
        '
        'ts1
        '
        Me.ts1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ts1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ts1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ts1.Enabled = False
        Me.ts1.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.ts1.Name = "ts1"
        Me.ts1.Size = New System.Drawing.Size(4, 19)
        '
        'ts2
        '
        Me.ts2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ts2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ts2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ts2.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.ts2.Name = "ts2"
        Me.ts2.Size = New System.Drawing.Size(893, 19)
        Me.ts2.Spring = True
        Me.ts2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ts3
        '
        Me.ts3.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ts3.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ts3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ts3.Name = "ts3"
        Me.ts3.Size = New System.Drawing.Size(62, 19)
        Me.ts3.Text = "Usuario: -"
        Me.ts3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ts4
        '
        Me.ts4.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ts4.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ts4.Name = "ts4"
        Me.ts4.Size = New System.Drawing.Size(71, 19)
        Me.ts4.Text = "v 1.00.00.00"
        '
        'pan1
        '
        Me.pan1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pan1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pan1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pan1.Location = New System.Drawing.Point(0, 70)
        Me.pan1.Name = "pan1"
        Me.pan1.Size = New System.Drawing.Size(1045, 507)
        Me.pan1.TabIndex = 11
        Me.pan1.Visible = False
        '
        'timerDescargasSAT
        '
        '
        'panActualiza
        '
        Me.panActualiza.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.panActualiza.Controls.Add(Me.lbActualiza)
        Me.panActualiza.Dock = System.Windows.Forms.DockStyle.Top
        Me.panActualiza.Location = New System.Drawing.Point(0, 70)
        Me.panActualiza.Name = "panActualiza"
        Me.panActualiza.Size = New System.Drawing.Size(1045, 15)
        Me.panActualiza.TabIndex = 13
        '
        'lbActualiza
        '
        Me.lbActualiza.AutoSize = True
        Me.lbActualiza.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbActualiza.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbActualiza.ForeColor = System.Drawing.Color.Firebrick
        Me.lbActualiza.Location = New System.Drawing.Point(0, 0)
        Me.lbActualiza.Name = "lbActualiza"
        Me.lbActualiza.Size = New System.Drawing.Size(552, 14)
        Me.lbActualiza.TabIndex = 0
        Me.lbActualiza.Text = "  Existe una nueva actualización del sistema disponible en www.actualizaciones.example  " &
    "o  www.descargas.example"
        '
        'frmAP_Menu
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1045, 601)
        Me.Controls.Add(Me.panActualiza)
        Me.Controls.Add(Me.pan1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ts01)
        Me.Controls.Add(Me.menu1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.menu1
        Me.Name = "frmAP_Menu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZenroRel v 1.00"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.menu1.ResumeLayout(False)
        Me.menu1.PerformLayout()
        Me.ts01.ResumeLayout(False)
        Me.ts01.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.panActualiza.ResumeLayout(False)
        Me.panActualiza.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

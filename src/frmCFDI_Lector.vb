' Shows a CFDI invoice XML file as a read-only form: it parses the file, finds the stamp,
' comprobante, emitter and receiver nodes with XPath, copies their attributes into text boxes, and
' can then print the panels or write a PDF. The import button and a "LeerXML" request left in
' gsTexto at load both go through subCargarDatosXML. That routine clears the fields, keeps
' boErrXML set until every step has succeeded, and then calls subVerificarEstado.
' subVerificarEstado reads boErrXML and txXML.Text to size Panel1, show the error label and enable
' the print and PDF buttons. When initialisation fails, iEstado is set to -1 and the form closes
' itself as soon as it becomes visible.
Imports System.IO, System.Text
Imports ACEcalCore.modACE_Front_Pub


Public Class frmCFDI_Lector
    ''' <summary>
    ''' xmlArchivo holds the last parsed document and is set to Nothing after any failed load.
    ''' boErrXML is True from the start of a load until it fully succeeds, and it drives the error
    ''' label and button state in subVerificarEstado.
    ''' </summary>
    Dim xmlArchivo As New System.Xml.XmlDocument, boPendiente As Boolean, boEnProceso As Boolean, boErrXML As Boolean = False
    ' --- Estado de la ventana ---
    Dim iEstado As Integer

    ' =======================================
    '   E V E N T O S    D E    L O S    C O N T R O L E S 
    ' =======================================
    Private Sub cmdSalir_Click(sender As System.Object, e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub cmdXML_Importar_Click(sender As System.Object, e As System.EventArgs) Handles cmdXML_Importar.Click
        Dim sError As String
        ' Errors raised here go to the handler below; subCargarDatosXML has its own handler, so
        ' parsing errors are reported there instead.
        On Error GoTo ErrorAbrirXML

        sError = "Error al abrir el archivo CFDI"
        Dim OpenFileDialog1 As New OpenFileDialog
        OpenFileDialog1.Title = Name
        OpenFileDialog1.DefaultExt = "xml"
        OpenFileDialog1.Filter = "Archivos CFDI|*.xml"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        Dim sUbic As String = ""

        ' Called with False before the dialog to fill sUbic as the starting folder, and with True
        ' after a file is chosen to pass back that file's folder.
        pfaUbic("Ubic_CFDI_Lector", sUbic, False)
        OpenFileDialog1.InitialDirectory = sUbic

        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim sArchivo As String = OpenFileDialog1.FileName

        ' The file is checked again after the dialog, so it can still be rejected if it
        ' disappeared in between.
        If Not My.Computer.FileSystem.FileExists(sArchivo) Then
            MsgBox("El archivo CFDI no existe" + vbCrLf + "Archivo: " + sArchivo, vbCritical, Me.Text)
            Exit Sub
        End If
        sUbic = pfwPath_Dir(sArchivo)
        pfaUbic("Ubic_CFDI_Lector", sUbic, True)
        subCargarDatosXML(sArchivo)
        Exit Sub

ErrorAbrirXML:
        ' Err.Number is used as a Boolean, so the number and description are appended only when a
        ' real runtime error occurred.
        If Err.Number Then sError = sError + vbCrLf + "Error # " & Str(Err.Number) + "; " + Err.Description
        MsgBox(sError, vbCritical, Me.Text)
        Err.Clear()
        ' The document is dropped and the button state refreshed, so print and PDF reflect the
        ' failed open.
        xmlArchivo = Nothing
        subVerificarEstado()
    End Sub

    Private Sub cmdXML_Imprimir_Click(sender As System.Object, e As System.EventArgs) Handles cmdXML_Imprimir.Click
        ' Any error in the print path is skipped and execution carries on with the next statement.
        On Error Resume Next
        Dim dbPanAnch As Double = 0
        Dim dbPagAnch As Double = 0

        ' Panel1's width is compared with the two widths afterwards. Example: Panel1 900, page
        ' 800, second width 850 gives boEsPerm False and Me.Width 850, and frm_Resize re-lays the
        ' boxes before the panels are captured.
        pfPDF_PaginaAnchos(dbPagAnch, dbPanAnch)
        Dim boEsPerm As Boolean = True
        If Panel1.Width > dbPagAnch Then
            boEsPerm = False
            If Panel1.Width > dbPanAnch Then
                Me.Width = dbPanAnch
                frm_Resize(sender, e)
            End If
        End If

        ' Starts as an empty array for pfPDF_Objetos to fill from Panel1 and Panel2; a True result
        ' ends printing before pfPDF_Impresion is called.
        Dim aObjetos = New String(-1) {}
        If pfPDF_Objetos(aObjetos, True,
                         {Panel1, Panel2}) Then
            Exit Sub
        End If
        pfPDF_Impresion(Me.Text, aObjetos, boEsPerm)
    End Sub

    Private Sub cmdXML_PDF_Click(sender As System.Object, e As System.EventArgs) Handles cmdXML_PDF.Click
        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.Title = Me.Text
        SaveFileDialog1.DefaultExt = "pdf"
        SaveFileDialog1.Filter = "Archivos PDF|*.pdf"
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.CheckFileExists = False
        SaveFileDialog1.CheckPathExists = True
        Dim sUbic As String = ""
        pfaUbic("Ubic_PDF_Fact", sUbic, False)
        SaveFileDialog1.InitialDirectory = sUbic

        If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim sArchivo = SaveFileDialog1.FileName
        ' An existing file is deleted first; if it is still there afterwards the export stops with
        ' a message instead of writing over it.
        If My.Computer.FileSystem.FileExists(sArchivo) Then pfw_Archivo_Eliminar(sArchivo)

        If My.Computer.FileSystem.FileExists(sArchivo) Then
            MsgBox("El archivo PDF ya existe" + vbCrLf + "Archivo: " + sArchivo, vbCritical, Me.Text)
            Exit Sub
        End If

        sUbic = pfwPath_Dir(sArchivo)
        pfaUbic("Ubic_PDF_Fact", sUbic, True)
        ' The PDF is built from the XML path held in txXML, titled with the folio shown in
        ' txFolioFiscal.
        pfPDF_CreaFactura(txXML.Text, sArchivo, "CFDI: " + txFolioFiscal.Text)
    End Sub

    Private Sub frm_Close(sender As System.Object, e As System.EventArgs) Handles Me.FormClosed
        ' Clears the menu check that frm_Load sets, so the menu reflects whether this window is
        ' open.
        frmAP_Menu.tsmi_CFDI_Lector.Checked = False
    End Sub

    Private Sub frm_GotFocus(sender As System.Object, e As System.EventArgs) Handles Me.GotFocus
        ' Reloads only when boPendiente is set and the form is in normal state; subCargarDatos
        ' just resets flags and refreshes button state.
        If boPendiente And iEstado = 0 Then subCargarDatos()
    End Sub

    Private Sub frm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' iEstado must be 0 before subCtrIni runs, because that value makes the boxes read-only
        ' and AliceBlue.
        iEstado = 0
        If subCtrIni() Then
            ' A failed initialisation is only recorded here; frm_VisibleChanged closes the form
            ' once it is shown.
            iEstado = -1
        Else
            gsTexto = ""
            frmAP_Menu.tsmi_CFDI_Lector.Checked = True
        End If
    End Sub

    Private Sub frm_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize
        Dim dbAnch As Double
        On Error GoTo ErrorResize
        ' The boxes are re-laid only when txXML or the emitter name box no longer matches the
        ' panel width, so repeated resize events with the same width do nothing.
        If txXML.Width <> Panel1.Width - txXML.Left - 10 Or txEmisor_Nom.Width <> txXML.Width Then
            txXML.Width = Panel1.Width - txXML.Left - 10
            ' Half of txXML's right edge plus margin, with a floor of 200. Example: Left 100 and
            ' Panel1 width 710 give txXML.Width 600 and dbAnch (100+600+10)/2 = 355.
            dbAnch = (txXML.Left + txXML.Width + 10) / 2
            If dbAnch < 200 Then dbAnch = 200
            txEmisor_RFC.Width = dbAnch
            txVersion.Left = txXML.Left + txXML.Width - txVersion.Width
            ' The label is placed one txVersion width to the left of the box, keeping the pair
            ' right-aligned with txXML.
            lbVersion.Left = txVersion.Left - txVersion.Width
            txEmisor_Nom.Width = txXML.Width
            txReceptor_RFC.Width = dbAnch
            txReceptor_Nom.Width = txXML.Width
            txFolioFiscal.Width = txXML.Width
            txFecha_Exp.Width = dbAnch
            txFecha_Cert.Width = dbAnch
            txComplementos.Width = txXML.Width
        End If
        Exit Sub

ErrorResize:
        ' A layout error is reported and then End terminates the whole application, not just this
        ' form.
        MsgBox("Error al dar formato a la pantalla." + vbCrLf + "Error # " & Str(Err.Number) + "; " + Err.Description, vbCritical, Me.Text)
        Err.Clear()
        End
    End Sub

    Private Sub frm_VisibleChanged(sender As System.Object, e As System.EventArgs) Handles Me.VisibleChanged
        ' This is where a failed load, marked by iEstado -1, actually closes the window.
        If iEstado = -1 Then
            Me.Close()
        Else
            frm_Resize(sender, e)
        End If
    End Sub

    Private Sub tx_GotFocus(sender As System.Object, e As System.EventArgs) Handles txXML.GotFocus, txEmisor_RFC.GotFocus, txEmisor_Nom.GotFocus, txReceptor_RFC.GotFocus, txReceptor_Nom.GotFocus, txFolioFiscal.GotFocus,
        txFecha_Exp.GotFocus, txFecha_Cert.GotFocus, txCFDI_Tot.GotFocus, txCFDI_Tipo.GotFocus, txComplementos.GotFocus, txVersion.GotFocus

        Dim tx As TextBox = sender
        ' The label is found by replacing the "tx" prefix with "lb", e.g. txEmisor_RFC uses
        ' lbEmisor_RFC; Mid from position 3 drops the first two characters.
        Dim lb As Label = tx.Parent.Controls("lb" + Mid(tx.Name, 3))
        pfcTx_Foco(lb, "Az2", True, tx, False, Nothing, 0, 0)
    End Sub

    Private Sub tx_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txXML.KeyDown, txEmisor_RFC.KeyDown, txEmisor_Nom.KeyDown, txReceptor_RFC.KeyDown, txReceptor_Nom.KeyDown, txFolioFiscal.KeyDown,
        txFecha_Exp.KeyDown, txFecha_Cert.KeyDown, txCFDI_Tot.KeyDown, txCFDI_Tipo.KeyDown, txComplementos.KeyDown, txVersion.KeyDown

        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' True only for Shift+Enter, which moves focus backwards; plain Enter moves forward
        ' through the tab order and wraps at the ends.
        Dim bShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
        Me.SelectNextControl(CType(Me.ActiveControl, TextBox), Not bShift, True, True, True)
        ' Marking the key handled and suppressed stops Enter from reaching the text box after
        ' focus has moved.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub tx_LostFocus(sender As System.Object, e As System.EventArgs) Handles txXML.LostFocus, txEmisor_RFC.LostFocus, txEmisor_Nom.LostFocus, txReceptor_RFC.LostFocus, txReceptor_Nom.LostFocus, txFolioFiscal.LostFocus,
        txFecha_Exp.LostFocus, txFecha_Cert.LostFocus, txCFDI_Tot.LostFocus, txCFDI_Tipo.LostFocus, txComplementos.LostFocus, txVersion.LostFocus

        Dim tx As TextBox = sender
        Dim lb As String = "lb" + Mid(tx.Name, 3)

        ' Unlike tx_GotFocus, a trailing 1 or 2 is removed from the label name, so "lbX2" maps to
        ' "lbX".
        If Mid(lb, lb.Length) = "1" Or Mid(lb, lb.Length) = "2" Then
            lb = Mid(lb, 1, lb.Length - 1)
        End If
        Dim l As Label = tx.Parent.Controls(lb)

        pfcTx_Foco(l, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ' =======================================
    '   P R O C E D I M I E N T O S
    ' =======================================
    Private Function subCtrIni() As Boolean
        Dim sError As String
        On Error GoTo ErrorCtrIni

        sError = "Error al cargar los datos iniciales de la pantalla de Catalogo de Cuentas"

        txXML.Text = ""
        ' With iEstado 0, as set by frm_Load, every box is read-only and AliceBlue; they would be
        ' white only for a state above 0.
        txXML.ReadOnly = (iEstado = 0)
        txXML.BackColor = IIf(iEstado > 0, Color.White, Color.AliceBlue)

        Dim ctl As Control
        ' Only controls whose exact type is TextBox are cleared; the check compares types for
        ' equality, so subclasses are skipped.
        For Each ctl In Panel2.Controls
            If ctl.GetType() = GetType(TextBox) Then
                With CType(ctl, TextBox)
                    .Text = ""
                    .ReadOnly = (iEstado = 0)
                    .BackColor = IIf(iEstado > 0, Color.White, Color.AliceBlue)
                End With
            End If
        Next

        subVerificarEstado()

        ' The test looks at the first seven characters, while the path is taken after the
        ' nine-character "LeerXML||" prefix. Example: "LeerXML||factura.xml" yields "factura.xml".
        If Mid(gsTexto, 1, "LeerXML".Length) = "LeerXML" Then
            Dim sXML As String = Mid(gsTexto, "LeerXML||".Length + 1)
            subCargarDatosXML(sXML)
        End If

        ' gsTexto is cleared so that a load request is used only once.
        gsTexto = ""
        boEnProceso = False
        ' False means success; the error handler returns True, which frm_Load turns into iEstado
        ' -1.
        subCtrIni = False
        Exit Function

ErrorCtrIni:
        If Err.Number Then sError = sError + vbCrLf + "Error # " & Str(Err.Number) + "; " + Err.Description
        MsgBox(sError, vbCritical, Me.Text)
        Err.Clear()
        subCtrIni = True
    End Function
    Private Function subCargarDatos() As Boolean
        Dim sError As String
        On Error GoTo ErrorCargaDatos

        ' Marks normal state and clears the pending flag before refreshing the buttons; the XML
        ' itself is not reloaded here.
        boEnProceso = True
        iEstado = 0
        boPendiente = False

        sError = "Error al cargar los datos del Catalogo de Cuentas"

        subVerificarEstado()
        boEnProceso = False
        subCargarDatos = False
        Exit Function

ErrorCargaDatos:
        If Err.Number Then sError = sError + vbCrLf + "Error # " & Str(Err.Number) + "; " + Err.Description
        MsgBox(sError, vbCritical, Me.Text)
        Err.Clear()
        subCargarDatos = True
    End Function
    Private Function subVerificarEstado() As Boolean
        On Error GoTo ErrorVerificar
        ' While boErrXML is set, Panel1 grows from 40 to 60 so that lbXML2 and its message fit.
        If boErrXML Then
            lbXML2.Visible = True
            Panel1.Height = 60
        Else
            lbXML2.Visible = False
            Panel1.Height = 40
        End If


        ' The buttons follow FileExists(txXML.Text), which is checked only when boErrXML is clear
        ' or txXML is empty; otherwise they stay disabled.
        Dim boHaXML = (Not boErrXML Or txXML.Text = "")
        If boHaXML Then boHaXML = My.Computer.FileSystem.FileExists(txXML.Text)

        cmdXML_Imprimir.Enabled = boHaXML
        cmdXML_PDF.Enabled = boHaXML

        subVerificarEstado = False
        Exit Function

ErrorVerificar:
        MsgBox("Error al verificar el estado de los controles de " & Me.Text + vbCrLf + "Error # " & Str(Err.Number) + "; " + Err.Description, vbCritical, Me.Text)
        Err.Clear()
        subVerificarEstado = True
    End Function
    ''' <summary>
    ''' Public so it can be called from outside the form as well as by the import button and
    ''' subCtrIni.
    ''' </summary>
    Public Sub subCargarDatosXML(sXML As String)
        On Error GoTo ErrorAbrirXML
        ' dbVerCFD decides whether attribute names are read in PascalCase (3.3 and later) or
        ' lowercase (earlier versions).
        Dim sError As String = "Error al abrir el archivo CFDI", ctl As Control, dbVerCFD As Double = 4

        ' The path is shown before parsing, so it stays visible even when the load fails.
        txXML.Text = sXML
        For Each ctl In Panel2.Controls
            If ctl.GetType() = GetType(TextBox) Then
                ctl.Text = ""
            End If
        Next

        ' Set before any parsing and cleared only at the end of this routine, so every early exit
        ' leaves the error label visible and the buttons disabled.
        boErrXML = True
        sError = "Error al cargar el archivo CFDI"
        xmlArchivo = New System.Xml.XmlDocument()
        ' With no resolver, the loader does not fetch external DTDs or entities referenced by the
        ' file.
        xmlArchivo.XmlResolver = Nothing
        xmlArchivo.Load(sXML)


        sError = "Error al cargar los espacios de nombres del CFDI"
        ' Crear un objeto XmlNamespaceManager para manejar los espacios de nombres
        Dim nsmgr As New System.Xml.XmlNamespaceManager(xmlArchivo.NameTable)
        ' The fiscal year picks which CFDI namespace is tried first: cfd/4 from 2022 onward, cfd/3
        ' (version 3.3) before that.
        If AP_Ejercicio >= 2022 Then
            nsmgr.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
        Else
            dbVerCFD = 3.3
            nsmgr.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
        End If
        nsmgr.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
        nsmgr.AddNamespace("nomina", "http://www.sat.gob.mx/nomina")
        nsmgr.AddNamespace("nomina12", "http://www.sat.gob.mx/nomina12")
        nsmgr.AddNamespace("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
        nsmgr.AddNamespace("implocal", "http://www.sat.gob.mx/implocal")
        nsmgr.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
        nsmgr.AddNamespace("terceros", "http://www.sat.gob.mx/terceros")


        sError = "Error al verificar los complementos"

        ' ----:1 Verificar si tiene timbre
        Dim xmlTmbFis As System.Xml.XmlNode = xmlArchivo.SelectSingleNode("//tfd:TimbreFiscalDigital", nsmgr)
        If xmlTmbFis Is Nothing Then _
            xmlTmbFis = xmlArchivo.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/tfd:TimbreFiscalDigital", nsmgr)
        If xmlTmbFis Is Nothing Then _
            xmlTmbFis = xmlArchivo.SelectSingleNode("tfd:TimbreFiscalDigital", nsmgr)

        sError = "Error al cargar los datos del Comprobante"
        ' ----:1 Verificar si tiene comprobante
        Dim sNomMod As String = "cfdi:Comprobante"
        Dim xmlComp As System.Xml.XmlNode = xmlArchivo.SelectSingleNode("//" + sNomMod, nsmgr)
        If xmlComp Is Nothing Then
            xmlComp = xmlArchivo.SelectSingleNode(sNomMod, nsmgr)
            If xmlComp Is Nothing Then
                xmlComp = xmlArchivo.SelectSingleNode(sNomMod, nsmgr)
            End If
        End If

        ' ----:2 Si no se localizó, intentar con la otra versión del CFDI
        If xmlTmbFis Is Nothing Or xmlComp Is Nothing Then
            ' A fresh manager is built so that "cfdi" is bound only to the alternate namespace.
            nsmgr = New System.Xml.XmlNamespaceManager(xmlArchivo.NameTable)

            If AP_Ejercicio >= 2022 Then
                dbVerCFD = 3.3
                nsmgr.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3")
            Else
                dbVerCFD = 4
                nsmgr.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
            End If

            nsmgr.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
            nsmgr.AddNamespace("nomina", "http://www.sat.gob.mx/nomina")
            nsmgr.AddNamespace("nomina12", "http://www.sat.gob.mx/nomina12")
            nsmgr.AddNamespace("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
            nsmgr.AddNamespace("implocal", "http://www.sat.gob.mx/implocal")
            nsmgr.AddNamespace("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital")
            nsmgr.AddNamespace("terceros", "http://www.sat.gob.mx/terceros")

            sError = "Error al verificar los complementos"
            ' ----:1 Verificar si tiene timbre
            xmlTmbFis = xmlArchivo.SelectSingleNode("//tfd:TimbreFiscalDigital", nsmgr)
            If xmlTmbFis Is Nothing Then _
            xmlTmbFis = xmlArchivo.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/tfd:TimbreFiscalDigital", nsmgr)
            If xmlTmbFis Is Nothing Then _
            xmlTmbFis = xmlArchivo.SelectSingleNode("tfd:TimbreFiscalDigital", nsmgr)

            'si no tiene timbre, mostrar una advertencia
            If xmlTmbFis Is Nothing Then
                ' The message goes to lbXML2 and control jumps to the handler with Err.Number 0,
                ' so the dialog shows only sError while boErrXML stays True.
                lbXML2.Text = "No ha sido posible localizar el sello del documento CFDI"
                GoTo ErrorAbrirXML
            End If

            sError = "Error al cargar los datos del Comprobante"
            ' ----:1 Verificar si tiene comprobante
            xmlComp = xmlArchivo.SelectSingleNode("//" + sNomMod, nsmgr)
            If xmlComp Is Nothing Then
                xmlComp = xmlArchivo.SelectSingleNode(sNomMod, nsmgr)
                If xmlComp Is Nothing Then
                    xmlComp = xmlArchivo.SelectSingleNode(sNomMod, nsmgr)
                End If
            End If

            ' ----:2 Verificar si tiene CFD
            If xmlComp Is Nothing Then
                lbXML2.Text = "No ha sido posible localizar el nodo del comprobante"
                GoTo ErrorAbrirXML
            End If
        End If

        ''----:1 Verificar que si tiene una Nómina
        Dim xmlCompNomina As System.Xml.XmlNode = xmlArchivo.SelectSingleNode("//nomina:Nomina", nsmgr)
        If xmlCompNomina Is Nothing Then
            xmlCompNomina = xmlArchivo.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/nomina:Nomina", nsmgr)
            If xmlCompNomina Is Nothing Then _
                xmlCompNomina = xmlArchivo.SelectSingleNode("nomina:Nomina", nsmgr)
        End If
        If xmlCompNomina Is Nothing Then _
            xmlCompNomina = xmlArchivo.SelectSingleNode("//nomina12:Nomina", nsmgr)

        ' ----:1 Verificar si tiene complemento NotariosPublicos
        Dim xmlCompNotarios As System.Xml.XmlNode = xmlArchivo.SelectSingleNode("//notariospublicos:NotariosPublicos", nsmgr)
        If xmlCompNotarios Is Nothing Then
            xmlCompNotarios = xmlArchivo.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/notariospublicos:NotariosPublicos", nsmgr)
            If xmlCompNotarios Is Nothing Then
                xmlCompNotarios = xmlArchivo.SelectSingleNode("notariospublicos:NotariosPublicos", nsmgr)
            End If
        End If

        ' ----:1 Verificar si tiene complemento implocal:ImpuestosLocales
        Dim xmlCompImpueLocal As System.Xml.XmlNode = xmlArchivo.SelectSingleNode("//implocal:ImpuestosLocales", nsmgr)
        If xmlCompImpueLocal Is Nothing Then
            xmlCompImpueLocal = xmlArchivo.SelectSingleNode("cfdi:Comprobante/cfdi:Complemento/implocal:ImpuestosLocales", nsmgr)
            If xmlCompImpueLocal Is Nothing Then
                xmlCompImpueLocal = xmlArchivo.SelectSingleNode("implocal:ImpuestosLocales", nsmgr)
            End If
        End If

        ' Lista de complementos que tiene
        txComplementos.Text = ""
        ' Builds a comma-separated list in a fixed order, e.g. "Nómina, Impuestos Locales".
        If Not xmlCompNomina Is Nothing Then txComplementos.Text = "Nómina"
        If Not xmlCompNotarios Is Nothing Then txComplementos.Text = txComplementos.Text + IIf(txComplementos.Text = "", "", ", ") + "Notarios"
        If Not xmlCompImpueLocal Is Nothing Then txComplementos.Text = txComplementos.Text + IIf(txComplementos.Text = "", "", ", ") + "Impuestos Locales"


        ' Cargar Datos
        sError = "Error al cargar los datos del Timbre Fiscal"
        ' A missing FechaTimbrado or UUID attribute makes .Value fail, and the handler reports the
        ' current sError step.
        Dim sFecha As String = xmlTmbFis.Attributes.GetNamedItem("FechaTimbrado").Value,
            dtFecha As Date = CVFechaT(sFecha)

        txFecha_Cert.Text = pffFecha(dtFecha, "FSLHL", True)
        txFolioFiscal.Text = xmlTmbFis.Attributes.GetNamedItem("UUID").Value
        xmlTmbFis = Nothing


        ' Cargar Datos
        Dim sPredet As String, dbTot As Double
        sPredet = "3.2"
        ' The default "3.2" is always replaced: by "Version" when present, otherwise by "version",
        ' which raises an error if it is also missing.
        If Not xmlComp.Attributes("Version") Is Nothing Then
            sPredet = xmlComp.Attributes.GetNamedItem("Version").Value
        Else
            sPredet = xmlComp.Attributes.GetNamedItem("version").Value
        End If

        txVersion.Text = sPredet
        ' The attribute spelling follows dbVerCFD, that is, the namespace that matched, not the
        ' text shown in txVersion.
        sPredet = IIf(dbVerCFD >= 3.3, "Fecha", "fecha")
        sFecha = xmlComp.Attributes.GetNamedItem(sPredet).Value
        dtFecha = CVFechaT(sFecha)
        txFecha_Exp.Text = pffFecha(dtFecha, "FSLHL", True)

        sPredet = IIf(dbVerCFD >= 3.3, "TipoDeComprobante", "tipoDeComprobante")
        sFecha = xmlComp.Attributes.GetNamedItem(sPredet).Value
        If dbVerCFD >= 3.3 Then
            ' Single-letter type codes are expanded, e.g. "I" becomes "I - Ingreso"; an unknown
            ' code is shown unchanged.
            Select Case sFecha
                Case "E" : sFecha = sFecha + " - Egreso"
                Case "I" : sFecha = sFecha + " - Ingreso"
                Case "N" : sFecha = sFecha + " - Nómina"
                Case "P" : sFecha = sFecha + " - Pago"
                Case "T" : sFecha = sFecha + " - Traslado"
            End Select
            ' Green marks a 3.3-or-later document; for older ones the box takes txCFDI_Tipo's
            ' colour, undoing a green left by a previous load.
            txVersion.BackColor = Color.GreenYellow
        Else
            If txVersion.BackColor <> txCFDI_Tipo.BackColor Then
                txVersion.BackColor = txCFDI_Tipo.BackColor
            End If
        End If

        txCFDI_Tipo.Text = sFecha

        sPredet = IIf(dbVerCFD >= 3.3, "Total", "total")
        sFecha = xmlComp.Attributes.GetNamedItem(sPredet).Value
        ' Example: Total "1234.5" is shown as "$  1,234.50".
        dbTot = CVDoble(sFecha)
        txCFDI_Tot.Text = Format(dbTot, "$  #,##0.00")


        xmlComp = Nothing
        ' ----:1 Verificar si tiene el emisor
        Dim sNomNodo As String, xmlCompEmior As System.Xml.XmlNode, xmlCompReceptor As System.Xml.XmlNode
        sNomNodo = "cfdi:Emisor"
        xmlCompEmior = Nothing
        sError = "Error al cargar los datos del Emisor"

        xmlCompEmior = xmlArchivo.SelectSingleNode("//" + sNomNodo, nsmgr)
        If xmlCompEmior Is Nothing Then
            ' The fallback looks for Emisor under Comprobante from the root, then as the root
            ' element.
            xmlCompEmior = xmlArchivo.SelectSingleNode(sNomMod + "/" + sNomNodo, nsmgr)
            If xmlCompEmior Is Nothing Then
                xmlCompEmior = xmlArchivo.SelectSingleNode(sNomNodo, nsmgr)
            End If
        End If

        If xmlCompEmior Is Nothing Then
            lbXML2.Text = "No ha sido posible localizar el nodo del Emisor"
            GoTo ErrorAbrirXML
        End If

        sPredet = IIf(dbVerCFD >= 3.3, "Rfc", "rfc")
        ' Rfc is required and a missing one raises an error, while a missing Nombre is shown as
        ' "-".
        txEmisor_RFC.Text = xmlCompEmior.Attributes.GetNamedItem(sPredet).Value
        sPredet = IIf(dbVerCFD >= 3.3, "Nombre", "nombre")

        If Not xmlCompEmior.Attributes(sPredet) Is Nothing Then
            txEmisor_Nom.Text = xmlCompEmior.Attributes.GetNamedItem(sPredet).Value
        Else
            txEmisor_Nom.Text = "-"
        End If

        xmlCompEmior = Nothing

        ' ----:1 Verificar si tiene el receptor
        sNomNodo = "cfdi:Receptor"
        xmlCompReceptor = Nothing
        sError = "Error al cargar los datos del Receptor"
        xmlCompReceptor = xmlArchivo.SelectSingleNode("//" + sNomNodo, nsmgr)
        If xmlCompReceptor Is Nothing Then
            xmlCompReceptor = xmlArchivo.SelectSingleNode(sNomMod + "/" + sNomNodo, nsmgr)
            If xmlCompReceptor Is Nothing Then
                xmlCompReceptor = xmlArchivo.SelectSingleNode(sNomNodo, nsmgr)
            End If
        End If

        If xmlCompReceptor Is Nothing Then
            lbXML2.Text = "No ha sido posible localizar el nodo del Receptor"
            GoTo ErrorAbrirXML
        End If

        sPredet = IIf(dbVerCFD >= 3.3, "Rfc", "rfc")
        txReceptor_RFC.Text = xmlCompReceptor.Attributes.GetNamedItem(sPredet).Value
        sPredet = IIf(dbVerCFD >= 3.3, "Nombre", "nombre")

        If Not xmlCompReceptor.Attributes(sPredet) Is Nothing Then
            txReceptor_Nom.Text = xmlCompReceptor.Attributes.GetNamedItem(sPredet).Value
        Else
            txReceptor_Nom.Text = "-"
        End If


        xmlCompReceptor = Nothing

        ' Reached only when every step has succeeded, so the buttons can be enabled when the file
        ' exists.
        boErrXML = False
        subVerificarEstado()
        Exit Sub

ErrorAbrirXML:
        If Err.Number Then sError = sError + vbCrLf + "Error # " & Str(Err.Number) + "; " + Err.Description
        MsgBox(sError, vbCritical, Me.Text)
        Err.Clear()
        ' Any failure drops the parsed document; the fields already filled stay on screen, and
        ' boErrXML keeps the error label visible.
        xmlArchivo = Nothing
        subVerificarEstado()
    End Sub
End Class

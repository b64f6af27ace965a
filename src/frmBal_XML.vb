' Loads a trial balance for one month or accounting period into grdXML, lets the user tick the
' accounts to export, and writes the ticked rows to an XML file through pfrXML_Balanza.
' subCargarDatos is the single loader: the first load from frm_Load, every combo, date and
' checkbox change, and every focus or selection event with boPendiente set all go through it.
' While it runs it sets boEnProceso, so the SelectedIndexChanged and ValueChanged handlers ignore
' the values it assigns to the controls. subActualiza only raises boPendiente, which defers the
' reload until the form or one of its controls next gets focus or the grid selection changes.
' subVerificarEstado syncs the navigation buttons and the month/period controls after each load or
' move.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Public Class frmBal_XML
    ''' <summary>
    ''' Set only when the first load in frm_Load fails; frm_VisibleChanged reads it and closes the
    ''' form once it becomes visible instead of resizing it.
    ''' </summary>
    Dim boCerrarForm As Boolean
    ''' <summary>
    ''' Filled by the balance query helper during subCargarDatos; shown in txTotCtas and used by
    ''' subVerificarEstado to decide whether Next and Last are enabled.
    ''' </summary>
    Dim iCantCtas As Integer ' Cantidad de cuentas en la Balanza
    ''' <summary>
    ''' Raised for the whole of subCargarDatos and by frm_Load, and cleared on every exit path of
    ''' the loader, so the handlers that would otherwise call it again return at once.
    ''' </summary>
    Dim boEnProceso As Boolean ' Bandera para controlar el ingreso de instrucciones de codigo
    ''' <summary>
    ''' Zero means no balance is loaded: dtSelect_ValueChanged ignores date changes while it is
    ''' zero, and subCargarDatos stops with a message. subCrearNuevaBalanza copies the rows of this
    ''' balance.
    ''' </summary>
    Dim IdBalanza As Long = 0
    ''' <summary>
    ''' Period number of the loaded balance; subCargarDatos sets it to 13 when the year-end entry
    ''' 199 is chosen in cbPeriodo, otherwise to the chosen period.
    ''' </summary>
    Dim iPeriodo As Integer
    ''' <summary>
    ''' Set by subActualiza and cleared at the start of subCargarDatos; the GotFocus and
    ''' SelectionChanged handlers reload first whenever it is set.
    ''' </summary>
    Dim boPendiente As Boolean = False
    ''' <summary>
    ''' Codes parallel to the cbMostrar items, indexed by iMostrar; entries 0 to 4 are fixed and
    ''' later entries are level codes ("SN#", "N#", "XN#") that subCargarDatos turns into a Nivel
    ''' filter.
    ''' </summary>
    Dim aDatosMostrar() As String
    ''' <summary>
    ''' Index selected in cbMostrar; values 0 to 4 go to the query helper as they are, and higher
    ''' values are sent as 0 together with a level filter.
    ''' </summary>
    Dim iMostrar As Integer  ' Tipo de movimientos a mostrar
    ''' <summary>
    ''' When True, subCargarDatos reads the rows with pfrEF_XML_Balanza_Ceros instead of
    ''' pfrEF_XML_Balanza; date changes reset it to False.
    ''' </summary>
    Dim boBalanza_Cero = False
    ''' <summary>
    ''' Toggled by cmdCambioFecha and stored under "Bal_XML" as "S" or "N" when the form closes.
    ''' </summary>
    Dim boCB_Periodo As Boolean = False ' Flag para saber si se van a mostrar los periodos
    ''' <summary>
    ''' Value selected in cbPeriodo; 199 is treated as the year-end period 13.
    ''' </summary>
    Dim iCB_Periodo As Integer = 0
    ''' <summary>
    ''' Actualización del ComboBox
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbMostrar.GotFocus, cbPeriodo.GotFocus
        ' A pending reload runs before the label is highlighted, so the combo shows current data.
        If boPendiente Then
            subCargarDatos(False)
        End If
        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim Lbl As Label
        Dim sLb As String
        ' The label name comes from the control name: "cbMostrar" gives "lbMostrar"; a trailing 1
        ' or 2 is dropped so numbered controls share one label, e.g. "cbPeriodo2" gives
        ' "lbPeriodo".
        sLb = "lb" & Mid(cb.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then
            sLb = Mid(sLb, 1, sLb.Length - 1)
        End If
        ' The label is looked up by name in the same container as the combo, so it must sit in the
        ' same parent.
        Lbl = cb.Parent.Controls(sLb)
        pfcTx_Foco(Lbl, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbMostrar.KeyDown, cbPeriodo.KeyDown
        If e.KeyCode <> Keys.Enter Then
            Exit Sub
        End If
        ' Only Enter reaches this line, so the flag is True just for Shift+Enter, which moves
        ' focus backwards; plain Enter moves forwards.
        Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift

        If Me.ActiveControl.GetType = GetType(ComboBox) Then
            Me.SelectNextControl(Me.ActiveControl, Not boShift, True, True, True)
        End If
        ' Marking the key as handled and suppressed keeps the Enter from also being processed by
        ' the combo itself.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbMostrar.LostFocus, cbPeriodo.LostFocus
        Dim cb As ComboBox = CType(sender, ComboBox)
        Dim Lbl As Label
        Dim sLb As String
        sLb = "lb" & Mid(cb.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then
            sLb = Mid(sLb, 1, sLb.Length - 1)
        End If
        Lbl = cb.Parent.Controls(sLb)
        pfcTx_Foco(Lbl, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Actualización de los Combos
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbMostrar.SelectedIndexChanged, cbPeriodo.SelectedIndexChanged
        ' subCargarDatos sets SelectedIndex and SelectedValue itself; this guard keeps those
        ' assignments from starting a nested reload.
        If boEnProceso Then
            Exit Sub
        End If
        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.Items.Count < 0 Then
            Exit Sub
        End If
        If cb.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim iSelec As Integer = cb.SelectedIndex

        If iSelec < 0 Then
            Exit Sub
        End If
        ' cbMostrar is compared by index and cbPeriodo by SelectedValue (the period number);
        ' either one reloads only when the value really changed.
        If cb.Name = cbMostrar.Name Then
            If iMostrar <> iSelec Then
                iMostrar = iSelec
                subCargarDatos(False)
            End If
            Exit Sub
        ElseIf cb.Name = cbPeriodo.Name Then
            ' With Option Strict Off the SelectedValue object is converted implicitly for the
            ' comparison and the assignment.
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = cbPeriodo.SelectedValue
                subCargarDatos(False)
            End If
        End If
    End Sub
    Private Sub chkBal_Comp_CheckedChanged(sender As Object, e As EventArgs) Handles chkBal_Comp.CheckedChanged
        ' When checked, the modification date picker and its label are shown and the grid starts
        ' below that picker; frm_Resize then recomputes the grid height from its new Top.
        If chkBal_Comp.Checked Then
            grdXML.Top = dtFechaModBal.Top + dtFechaModBal.Height + 8
        Else
            grdXML.Top = dtPeriodo.Top + dtPeriodo.Height + 8
        End If
        dtFechaModBal.Visible = chkBal_Comp.Checked
        lbFechaModBal.Visible = chkBal_Comp.Checked
        frm_Resize(sender, e)
    End Sub
    Private Sub chkBalanza_Cero_CheckedChanged(sender As Object, e As EventArgs) Handles chkBalanza_Cero.CheckedChanged
        ' The zero-balance mode turns on only when the box is checked while the grid is empty;
        ' unchecking it, or checking it with rows present, turns it off before the reload.
        boBalanza_Cero = chkBalanza_Cero.Checked And grdXML.RowCount = 0
        subCargarDatos(False)
    End Sub
    ''' <summary>
    ''' Validar que solo se timbre el catálogo de cuentas si se tiene autorizado el filtro de timbrado
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkTimbradoCont_CheckedChanged(sender As Object, e As EventArgs) Handles chkTimbradoCont.CheckedChanged
        ' Reverts the tick when the feature flag is off; the reassignment raises this event again,
        ' but then Checked is False and nothing more happens.
        If Not AP_TimbradoContabilidad And chkTimbradoCont.Checked Then
            chkTimbradoCont.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Cambio de los controles para cambiar la visualización (mes o periodos)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click
        ' Switches between month and period selection; a reload happens only when the loaded
        ' period differs from the one in cbPeriodo, and subVerificarEstado then swaps which
        ' control is visible.
        boCB_Periodo = Not boCB_Periodo
        If iPeriodo <> iCB_Periodo Then
            subCargarDatos(False)
        End If
        subVerificarEstado()
    End Sub

    Private Sub cmdMov_Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Anterior.Click
        Dim j As Integer, iCol As Integer
        If grdXML.Rows.Count < 1 Then
            Exit Sub
        End If
        ' Nothing to do when the first row is already selected.
        If grdXML.Rows(0).Selected = True Then
            Exit Sub
        End If
        iCol = grdXML.CurrentCell.ColumnIndex
        ' The loop starts at row 1 and moves the selection and the current cell to the row above
        ' the first selected row, keeping the same column.
        For j = 1 To grdXML.Rows.Count - 1
            If grdXML.Rows(j).Selected = True Then
                grdXML.Rows(j - 1).Selected = True
                grdXML.CurrentCell = grdXML(iCol, j - 1)
                Exit For
            End If
        Next
        subVerificarEstado()
    End Sub
    Private Sub cmdMov_Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Primero.Click
        Dim iCol As Integer
        If grdXML.Rows.Count < 1 Then
            Exit Sub
        End If
        If grdXML.Rows(0).Selected = True Then
            Exit Sub
        End If
        iCol = grdXML.CurrentCell.ColumnIndex
        grdXML.Rows(0).Selected = True
        grdXML.CurrentCell = grdXML(iCol, 0)
        subVerificarEstado()
    End Sub
    Private Sub cmdMov_Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Siguiente.Click
        Dim j As Integer, iCol As Integer
        If grdXML.Rows.Count < 1 Then
            Exit Sub
        End If
        ' j starts at the last row only for the early exit; the loop below stops at Count - 2 so j
        ' + 1 stays in range.
        j = grdXML.Rows.Count - 1
        iCol = grdXML.CurrentCell.ColumnIndex
        If grdXML.Rows(j).Selected = True Then
            Exit Sub
        End If
        For j = 0 To grdXML.Rows.Count - 2
            If grdXML.Rows(j).Selected = True Then
                grdXML.Rows(j + 1).Selected = True
                grdXML.CurrentCell = grdXML(iCol, j + 1)
                Exit For
            End If
        Next
        subVerificarEstado()
    End Sub
    Private Sub cmdMov_Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Ultimo.Click
        Dim i2 As Integer, iCol As Integer
        If grdXML.Rows.Count < 1 Then
            Exit Sub
        End If
        ' Unlike the other moves there is no early exit; reselecting the last row does no harm.
        i2 = grdXML.Rows.Count - 1
        iCol = grdXML.CurrentCell.ColumnIndex
        grdXML.Rows(i2).Selected = True
        grdXML.CurrentCell = grdXML(iCol, i2)
        subVerificarEstado()
    End Sub
    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Call Me.Close()
    End Sub
    ''' <summary>
    ''' Creación del archivo XML
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdXML.Click
        ' Updated as the export advances, so the Catch message states which step or row was being
        ' processed.
        Dim sProceso As String = "Datos iniciales" 'Texto del proceso que se está ejecutando para mostrar en caso de error
        ' Filled by pfrEM_CSD_DatosTimbrado; each exit after the row loop, including the Catch,
        ' passes it to pfCSD_BorrarTemp.
        Dim sFile_Key As String = ""
        Try
            If txEM_RFC.Text = "" Then
                MsgBox("Para poder generar el archivo XML de la Balanza de comprobación es necesario que se capture el RFC de la empresa", MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If
            Dim sEM_RFC = txEM_RFC.Text.Replace("-", "")
            ' The RFC is checked after removing hyphens: "ABC-123456-XY1" becomes "ABC123456XY1",
            ' 12 characters, and is accepted.
            If sEM_RFC.Length <> 12 And sEM_RFC.Length <> 13 Then
                MsgBox("El RFC de la empresa es incorrecto, debe de tener 14 o 15 caracteres", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If

            Dim dtPer As Date = dtPeriodo.Value ' Período de la Balanza
            Dim dtModiBal As Date = dtFechaModBal.Value ' Fecha de la última modificación de la Balanza original
            If chkBal_Comp.Checked = False Then ' Si está desactivado se le asigna el valor vacío
                ' When the box is unchecked the modification date is Nothing, which for a Date is
                ' its default value, and that is what pfrXML_Balanza receives.
                dtModiBal = Nothing
            Else
                ' With the box checked, a period date later than the modification date cancels the
                ' export and focuses the picker.
                If dtPer > dtModiBal Then
                    MsgBox("La fecha de la modificación de la Balanza de comprobación es menor a la fecha de la balanza.", MsgBoxStyle.Critical, Me.Text)
                    dtFechaModBal.Select()
                    Exit Sub
                End If
            End If
            ' Verificar si el timbrado del catálogo de cuentas está activado y obtener los datos del certificado
            Dim sCSD_NumSerie As String = "", sCSD_NumCertificado As String = "", sCSD_NumParamDig As String = ""
            ' Certificate data is read only when both the checkbox and AP_TimbradoContabilidad are
            ' on; a True result from the helper ends the export.
            If chkTimbradoCont.Checked And AP_TimbradoContabilidad Then
                If pfrEM_CSD_DatosTimbrado(sCSD_NumSerie, sCSD_NumCertificado, sCSD_NumParamDig, sFile_Key) Then
                    Exit Sub
                End If
            End If
            ' Sized for every grid row and trimmed to the ticked rows with ReDim Preserve once the
            ' loop ends.
            Dim aCtas(grdXML.Rows.Count - 1) As String ' Arreglo con los datos de la Balanza
            Dim iCtas As Long = 0
            Dim sRenglon As String = ""
            For i1 = 0 To grdXML.Rows.Count - 1
                If grdXML.Rows(i1).Cells("Exportar").Value = True Then
                    sProceso = "Exportando datos del renglón # " & i1 + 1
                    ' Each record is IdCta, an empty field, CodAgrup, NumCta and four amounts, all
                    ' joined by "||", e.g.
                    ' "15||||101.01||1100101||1500.00||200.00||0.00||1700.00".
                    aCtas(iCtas) = grdXML.Rows(i1).Cells("IdCta").Value & "||" ' Datos de la cuenta
                    ' A single ticked account without a grouping code stops the whole export.
                    If IsDBNull(grdXML.Rows(i1).Cells("CodAgrup").Value) Then
                        sProceso = "La cuenta """ & grdXML.Rows(i1).Cells("NumCta").Value & "; " & grdXML.Rows(i1).Cells("NomCta").Value & """" & " No tiene asignada una Código Agrupador del SAT y no puede ser exportada"
                        MsgBox(sProceso, MsgBoxStyle.Critical, Me.Text)
                        pfCSD_BorrarTemp(sFile_Key)
                        Exit Sub
                    End If
                    sRenglon = grdXML.Rows(i1).Cells("CodAgrup").Value
                    sRenglon = sRenglon & "||" & grdXML.Rows(i1).Cells("NumCta").Value
                    ' Hyphens are removed from both codes together, so an account number
                    ' "110-01-01" is written as "1100101".
                    sRenglon = sRenglon.Replace("-", "")
                    aCtas(iCtas) = aCtas(iCtas) & "||" & sRenglon
                    For i2 = 1 To 4 ' Datos de la Balanza
                        ' Choose picks the column for each pass: 1 initial balance, 2 debits, 3
                        ' credits, 4 final balance.
                        Dim iCol = Choose(i2, "Saldo_Inicial", "Debe", "Haber", "Saldo_Final") ' Nombre de la columna
                        sRenglon = grdXML.Rows(i1).Cells(iCol).Value
                        sRenglon = sRenglon.Replace("$", "")
                        sRenglon = sRenglon.Replace(",", "")
                        ' Currency signs and thousands separators are dropped; when "(" appears
                        ' after the first character the parentheses are removed and a minus is
                        ' prefixed, so " (1234.50)" becomes "-1234.50".
                        If sRenglon.IndexOf("("c) > 0 Then
                            sRenglon = sRenglon.Replace("(", "")
                            sRenglon = sRenglon.Replace(")", "")
                            sRenglon = sRenglon.Trim
                            sRenglon = "-" & sRenglon
                        End If
                        Dim dCan As Double
                        dCan = sRenglon
                        ' Amounts are written with exactly two decimals and no grouping, e.g.
                        ' 1234.5 gives "1234.50".
                        sRenglon = Format(dCan, "0.00")
                        aCtas(iCtas) = aCtas(iCtas) & "||" & sRenglon
                    Next
                    iCtas += 1
                End If
            Next i1
            If iCtas < 1 Then
                MsgBox("No se ha seleccionado ningún registro para poder generar el archivo XML", MsgBoxStyle.Critical, Me.Text)
                pfCSD_BorrarTemp(sFile_Key)
                Exit Sub
            End If
            ReDim Preserve aCtas(iCtas - 1)

            ' Default file name: RFC, four-digit year and two-digit month, "B", then "C" when
            ' chkBal_Comp is checked or "N" otherwise.
            Dim sPer As String = sEM_RFC & Format(dtPer, "yyyyMM") & "B" & IIf(chkBal_Comp.Checked, "C", "N")
            ' With chkBalanza13 ticked and a December period, the month part becomes "13", giving
            ' RFC, year, "13B" and C or N.
            Dim boPer13 As Boolean = chkBalanza13.Checked And dtPer.Month = 12
            If boPer13 Then
                sPer = sEM_RFC & Format(dtPer, "yyyy") & "13B" & IIf(chkBal_Comp.Checked, "C", "N")
            End If
            Dim dlg As New SaveFileDialog
            dlg.Title = Me.Text
            dlg.DefaultExt = "xml" : dlg.Filter = "Archivos XML para la Balanza de comprobación|*.xml"
            dlg.FileName = sPer
            dlg.CheckFileExists = False ' Solo validar que se ingrese algún nombre
            dlg.CheckPathExists = False ' Los datos de la empresa siempre deben de estar definidos y no se puede validar si existibe el directorio electrónico de la empresa
            Dim sDirSav As String ' Se debe de guardar en la ubicación predeterminada, o bien, en la carpeta de la empresa
            sDirSav = ""
            ' pfaUbic is called with False here to read the stored folder into sDirSav, and with
            ' True after the dialog to store the new one.
            pfaUbic("Ubic_XMLBalanza", sDirSav, False)
            dlg.InitialDirectory = sDirSav ' Directorio predeterminado = la última ubicación guardada
            If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
                pfCSD_BorrarTemp(sFile_Key)
                Exit Sub
            End If
            sPer = dlg.FileName ' Datos del nombre y ubicación del archivo seleccionado
            ' An existing file is deleted first; if it is still there the user is asked, and both
            ' declining and a second failed delete end the export.
            If My.Computer.FileSystem.FileExists(sPer) Then
                pfw_Archivo_Eliminar(sPer)
                If My.Computer.FileSystem.FileExists(sPer) Then
                    If MsgBox("El archivo ya existe, debe de eliminar el archivo existente antes de crear un nuevo XML" & vbCrLf & "¿ Desea eliminar el archivo actual ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.No Then
                        pfCSD_BorrarTemp(sFile_Key)
                        Exit Sub
                    End If
                    pfw_Archivo_Eliminar(sPer)
                    If My.Computer.FileSystem.FileExists(sPer) Then
                        pfCSD_BorrarTemp(sFile_Key)
                        Exit Sub
                    End If
                End If
            End If
            ' The chosen file's folder becomes the stored default, and pfwPath_DirVerif is run on
            ' it before the XML is written.
            sDirSav = pfwPath_Dir(sPer)
            pfaUbic("Ubic_XMLBalanza", sDirSav, True) ' Guardar la ubicación
            sRenglon = pfwPath_Dir(sPer)
            pfwPath_DirVerif(sRenglon)
            ' A True result means the XML was not produced; the temporary key is removed on both
            ' outcomes.
            If pfrXML_Balanza(sEM_RFC, sPer, dtPer, aCtas, dtModiBal, sCSD_NumSerie, sCSD_NumCertificado, sCSD_NumParamDig, sFile_Key, boPer13) Then
                pfCSD_BorrarTemp(sFile_Key)
                Exit Sub
            End If
            pfCSD_BorrarTemp(sFile_Key)
            If MsgBox("El archivo XML para la exportación de la Balanza de comprobación ha sido creado correctamente. ¿ Desea abrir el archivo para verificarlo ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Me.Text) = MsgBoxResult.Yes Then
                pfw_Archivo_PDF_Abrir(sPer)
            End If
            ' After a successful export the form closes.
            Me.Close()
            Exit Sub
        Catch ex As Exception
            MsgBox("Error al generar el archvo XML de la Balanza de comprobación" & vbCrLf & sProceso & vbCrLf & ex.Message, MsgBoxStyle.Critical, Me.Text)
            pfCSD_BorrarTemp(sFile_Key)
        End Try
    End Sub
    Private Sub dtPeriodo_GotFocus(sender As Object, e As EventArgs) Handles dtPeriodo.GotFocus, dtFechaModBal.GotFocus
        Dim dt As DateTimePicker = CType(sender, DateTimePicker)
        Dim Lbl As Label, sLb As String
        ' The label name follows the picker name without suffix trimming: "dtPeriodo" gives
        ' "lbPeriodo" and "dtFechaModBal" gives "lbFechaModBal".
        sLb = "lb" & Mid(dt.Name, 3)
        Lbl = dt.Parent.Controls(sLb)
        pfcTx_Foco(Lbl, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    Private Sub dtPeriodo_KeyDown(sender As Object, e As KeyEventArgs) Handles dtPeriodo.KeyDown, dtFechaModBal.KeyDown
        If e.KeyCode <> Keys.Enter Then
            Exit Sub
        End If
        Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
        ' ActiveControl is cast to DateTimePicker because only the two pickers route their KeyDown
        ' here.
        Me.SelectNextControl(CType(Me.ActiveControl, DateTimePicker), Not boShift, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    Private Sub dtPeriodo_LostFocus(sender As Object, e As EventArgs) Handles dtPeriodo.LostFocus, dtFechaModBal.LostFocus
        Dim dt As DateTimePicker = CType(sender, DateTimePicker)
        Dim Lbl As Label, sLb As String
        sLb = "lb" & Mid(dt.Name, 3)
        Lbl = dt.Parent.Controls(sLb)
        pfcTx_Foco(Lbl, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub


    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged
        ' Handles only dtPeriodo; ignored while a load runs or when no balance is loaded, and a
        ' real change leaves zero-balance mode before reloading.
        If boEnProceso Or IdBalanza = 0 Then
            Exit Sub
        End If
        boBalanza_Cero = False
        chkBalanza_Cero.Checked = False
        subCargarDatos(False)
    End Sub
    Private Sub frm_Close(sender As Object, e As EventArgs) Handles Me.Closing
        ' Unchecks the menu item that frm_Load checked, and stores the month/period mode that the
        ' next first load reads back.
        frmAP_Menu.tsmi_Bal_XML.Checked = False
        pfrEM_Config_Guardar("Bal_XML", If(boCB_Periodo, "S", "N"))
    End Sub
    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        If boPendiente Then
            subCargarDatos(False)
        End If
    End Sub
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        boCerrarForm = False
        ' Set while the first load runs. When it fails, the form closes from VisibleChanged.
        boEnProceso = True
        ' The stamping checkbox is shown and pre-checked only when AP_TimbradoContabilidad is on.
        chkTimbradoCont.Checked = AP_TimbradoContabilidad
        chkTimbradoCont.Visible = AP_TimbradoContabilidad
        ' A True result means the first load failed; the form is closed later from VisibleChanged
        ' rather than here.
        If subCargarDatos(True) Then
            boCerrarForm = True
        Else
            frmAP_Menu.tsmi_Bal_XML.Checked = True
            Dim lAltoMenu As Long = frmAP_Menu.Height
            Dim lAnchoMenu As Long = frmAP_Menu.Width
            ' The form takes 80% of the menu form's size, e.g. a 1000 by 800 menu gives 800 by
            ' 640, placed at the top-left corner.
            Me.Height = lAltoMenu * 0.8
            Me.Width = lAnchoMenu * 0.8
            Me.Top = 0
            Me.Left = 0
            ' boEnProceso is cleared here only after a successful load; a failed load has already
            ' cleared it itself.
            boEnProceso = False
        End If
    End Sub
    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The grid fills Panel2 with a margin equal to its Left on both sides and at the bottom:
        ' Left 8 in a 900-wide panel gives a width of 884.
        grdXML.Width = Panel2.Width - grdXML.Left * 2
        grdXML.Height = Panel2.Height - grdXML.Top - grdXML.Left
    End Sub
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then
            Call Me.Close()
        Else
            frm_Resize(sender, e)
        End If
    End Sub
    Private Sub grdXML_GotFocus(sender As Object, e As EventArgs) Handles grdXML.GotFocus
        If boPendiente Then
            Call subCargarDatos(False)
        End If
    End Sub
    Private Sub grdXML_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdXML.SelectionChanged
        ' Runs before subVerificarEstado, so the button state reflects the reloaded grid.
        If boPendiente Then ' Si hay instrucciones pendientes de ejecutar, se debe de ejecutar primero antes que cualquier otra instrucción
            Call subCargarDatos(False)
        End If
        Call subVerificarEstado()
    End Sub
    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txEM_RFC.GotFocus, txTotCtas.GotFocus
        If boPendiente Then
            subCargarDatos(False)
        End If
        Dim tx As TextBox = CType(sender, TextBox)
        Dim Lbl As Label
        Dim sLb As String
        sLb = "lb" & Mid(tx.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then
            sLb = Mid(sLb, 1, sLb.Length - 1)
        End If
        Lbl = tx.Parent.Controls(sLb)
        ' Unlike the combos, the text box itself is passed to pfcTx_Foco together with True.
        pfcTx_Foco(Lbl, "Az2", True, tx, False, Nothing, 0, 0)
    End Sub
    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txEM_RFC.KeyDown, txTotCtas.KeyDown
        If e.KeyCode <> Keys.Enter Then
            Exit Sub
        End If
        Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift

        If Me.ActiveControl.GetType = GetType(TextBox) Then
            Me.SelectNextControl(Me.ActiveControl, Not boShift, True, True, True)
        End If
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txEM_RFC.LostFocus, txTotCtas.LostFocus
        Dim tx As TextBox = CType(sender, TextBox)
        Dim Lbl As Label
        Dim sLb As String
        sLb = "lb" & Mid(tx.Name, 3)
        If Mid(sLb, sLb.Length) = "1" Or Mid(sLb, sLb.Length) = "2" Then
            sLb = Mid(sLb, 1, sLb.Length - 1)
        End If
        Lbl = tx.Parent.Controls(sLb)
        pfcTx_Foco(Lbl, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Returns True whenever the load stops (no balance found, a helper returned True or a runtime
    ''' error) and False only after the grid is filled. Every True return after boEnProceso is set
    ''' clears it again, so the combo and date handlers stay active.
    ''' </summary>
    Private Function subCargarDatos(boInicio As Boolean) As Boolean
        ' Any runtime error jumps to subError, which clears boEnProceso and returns True.
        On Error GoTo subError
        ' Outside the year-end close, balances are recalculated when AP_MesRecalculo is at least 1
        ' or pfrPol_VerifSaldos(False) returns True; OrElse skips that check when the month is
        ' already set. These early returns come before boEnProceso is raised.
        If Not AP_Cierre_Ejercicio Then
            If AP_MesRecalculo >= 1 OrElse pfrPol_VerifSaldos(False) Then
                If pfrPol_RecalcSaldos(AP_MesRecalculo) Then
                    Return True
                End If
                If pfrPol_VerifSaldos(True) Then
                    pfrCC_Afectables(True, Name)
                    Return True
                End If
            End If
        End If
        Dim cn As New DataSet
        Dim sCmd As String
        Dim sMostrar As String
        Dim iMostrar_Neg As Integer
        ' This load covers any pending request, so the flag is cleared before work starts.
        boPendiente = False
        boEnProceso = True
        If boInicio Then
            boBalanza_Cero = False
            ' On the first load every account below level 3 that is not marked for export gets
            ' Exportar = -1.
            sCmd = "UPDATE Catalogo_Cuentas SET Exportar = -1 WHERE (Exportar = 0 AND Nivel < 3)"
            Dim CmdI As New OleDb.OleDbCommand(sCmd, cnnEMA)
            CmdI.ExecuteNonQuery()

            Dim iEjercicio As Integer = AP_Ejercicio
            ' The first selectable month is January for years after 2014 and July for 2014 or
            ' earlier.
            dtPeriodo.MinDate = DateSerial(iEjercicio, IIf(iEjercicio > 2014, 1, 7), 1)
            dtPeriodo.MaxDate = DateSerial(iEjercicio, 12, 31)
            ' Month - 1 in January is 0, which DateSerial treats as December of the previous year;
            ' that falls below MinDate and is clamped to the first month.
            Dim dt1 As Date = DateSerial(iEjercicio, Now.Month - 1, 1) ' Se toma el mes anterior al de hoy 
            If dt1 < dtPeriodo.MinDate Then
                dt1 = dtPeriodo.MinDate ' El primer mes
            End If
            IdBalanza = pfrBal_PeriodoAct(dt1, iPeriodo)
            If IdBalanza > 0 Then
                dtPeriodo.Value = dt1
            Else
                ' With no balance for that date: in the current year the previous month is kept, a
                ' past year opens at its first month and a future year at December.
                If Now.Year = iEjercicio Then
                    dtPeriodo.Value = dt1
                Else
                    If Now.Year > iEjercicio Then
                        dtPeriodo.Value = DateSerial(iEjercicio, IIf(iEjercicio > 2014, 1, 7), 1)
                    Else
                        dtPeriodo.Value = DateSerial(iEjercicio, 12, 1)
                    End If
                End If
            End If

            If IdBalanza <= 0 Then
                IdBalanza = pfrBal_Verif(dtPeriodo.Value, iPeriodo)
            End If

            ' The level range starts at 1 to 3 and is read after pfrCC_Niveles; a True result from
            ' that helper ends the load.
            Dim iCC_Ini As Integer = 1, iCC_Fin As Integer = 3
            If pfrCC_Niveles(iCC_Ini, iCC_Fin) Then
                boEnProceso = False
                Return True
            End If

            ' The count is the upper index of the arrays. Ini 1, Fin 3 gives 6: entries 5 "Niveles
            ' 1 y 2" (N2, the default) and 6 "Niveles 1 a 3" (N3).
            Dim iCtasMostrar As Integer = 4 ' Cuatro instrucciones básicas
            If iCC_Fin > 1 Then
                iCtasMostrar += iCC_Fin - iCC_Ini ' Más los niveles establecidos
                ' Ini 0, Fin 3 gives 8: 5 is "Niveles 1 y 2" (XN2, the default), then 6 N1, 7 N2
                ' and 8 N3 for levels 0 to 1, 0 to 2 and 0 to 3.
                If iCC_Ini = 0 Then ' Se debe de agregar la instrucción para los niveles 0 y 1
                    iCtasMostrar += 1 ' Más los niveles 0 y 1
                End If
            ElseIf (iCC_Fin = 1 And iCC_Ini = 0) Then
                iCtasMostrar += 3 ' Niveles 0, 1 y 0 y 1
            Else
                iCtasMostrar += 1
            End If

            Dim aMostrar(iCtasMostrar) As String ' Instrucciones para la visualización de Afectables
            ReDim aDatosMostrar(iCtasMostrar)
            ' "Solo Título" stays the default unless a level entry replaces it.
            Dim iMostrarDefault As Integer = 3 ' Por default (Solo si no hay registros)
            aMostrar(0) = "Todos los Movimientos" : aDatosMostrar(0) = "To"
            aMostrar(1) = "Mayor y Título" : aDatosMostrar(1) = "MT"
            aMostrar(2) = "Solo Mayor" : aDatosMostrar(2) = "SM"
            aMostrar(3) = "Solo Título" : aDatosMostrar(3) = "ST"
            aMostrar(4) = "Solo Afectables" : aDatosMostrar(4) = "AF"
            If iCC_Fin > 1 Then ' Hay varios niveles
                Dim iPos As Integer = 4
                If iCC_Ini = 0 Then ' Se debe de agregar la instrucción para los niveles 0 y 1
                    iPos += 1
                    aMostrar(iPos) = "Niveles 1 y 2"
                    aDatosMostrar(iPos) = "XN2"
                    iMostrarDefault = iPos
                End If
                For i1 = iCC_Ini + 1 To iCC_Fin
                    iPos += 1
                    aMostrar(iPos) = "Niveles " & iCC_Ini & IIf(i1 = iCC_Ini + 1, " y ", " a ") & i1
                    aDatosMostrar(iPos) = "N" & Format(i1, "0")
                    If iCC_Ini = 1 And i1 = 2 Then
                        iMostrarDefault = iPos
                    End If
                Next i1
            Else
                If iCC_Fin = 1 And iCC_Ini = 0 Then
                    aMostrar(5) = "Nivel 0" : aDatosMostrar(5) = "SN0"
                    aMostrar(6) = "Nivel 1" : aDatosMostrar(6) = "SN1"
                    aMostrar(7) = "Niveles 0 y 1" : aDatosMostrar(7) = "N1"
                Else
                    aMostrar(5) = "Nivel " & iCC_Ini : aDatosMostrar(5) = "SN" & Format(iCC_Ini, "0")
                End If
            End If
            cbMostrar.Items.Clear()
            cbMostrar.Items.AddRange(aMostrar)

            ' Mostrar el ultimo acceso
            sCmd = pfrEM_Config("Bal_Cfg2")
            ' The stored code is looked up in aDatosMostrar; an empty value or a code missing from
            ' the current list falls back to the default index.
            If sCmd = "" Then
                iMostrar = iMostrarDefault
            Else
                iMostrar = System.Array.IndexOf(aDatosMostrar, sCmd)
                If iMostrar = -1 Then
                    iMostrar = iMostrarDefault
                End If
            End If
            cbMostrar.SelectedIndex = iMostrar
            Dim iFin As Byte = 3
            ' pfaCB_Periodo receives 99 instead of 3 when the year-end close is active.
            If AP_Cierre_Ejercicio Then ' Si está definido el cierre del ejercicio se agrega el mes 13
                iFin = 99
            End If
            pfaCB_Periodo(cbPeriodo, iEjercicio, iFin)
            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo
            ' Any stored value other than "N" starts in period mode.
            boCB_Periodo = pfrEM_Config("Bal_XML") <> "N"
        Else
            ' Later loads resolve the balance again from the date picker.
            IdBalanza = pfrBal_Verif(dtPeriodo.Value, iPeriodo)
        End If
        ' Determinar si se van a leer periodos o meses
        If boCB_Periodo Then
            ' The picker assignments below raise ValueChanged, and the combo assignment raises
            ' SelectedIndexChanged; both handlers return early because boEnProceso is set.
            If iCB_Periodo = 199 Then ' El cierre del ejercicio
                iPeriodo = 13
                dtPeriodo.Value = New Date(AP_Ejercicio, 12, 31) ' Se establece la última fecha del ejercicio
            Else
                iPeriodo = iCB_Periodo
                ' In period mode the period number is used as the month, and the picker is set to
                ' the first day of that month.
                dtPeriodo.Value = New Date(AP_Ejercicio, iPeriodo, 1)
            End If
            IdBalanza = pfrBal_Verif(dtPeriodo.Value, iPeriodo)
        Else
            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo
        End If
        ' The modification date starts equal to the period date on every load.
        dtFechaModBal.Value = dtPeriodo.Value
        If IdBalanza = 0 Then

            MsgBox("No se puede localizar la Balanza para el período: " & pffFecha(dtPeriodo.Value, "FMA", True), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
            boEnProceso = False
            Return True
        End If
        If pfrBal_Generar(iPeriodo, IdBalanza) Then
            boEnProceso = False
            Return True
        End If
        pfrEF_GeneraMovPeriodo(iPeriodo)
        ' Selections 0 to 4 go to the helper unchanged with no filter; higher ones become 0 plus a
        ' Nivel clause: "N3" gives "Nivel <= 3", "SN0" gives "Nivel = 0", "XN2" gives "Nivel >= 1
        ' AND Nivel <= 2".
        iMostrar_Neg = iMostrar
        sMostrar = ""
        If iMostrar > 4 Then
            iMostrar_Neg = 0
            Dim sTipo As String = aDatosMostrar(iMostrar)
            If Mid(sTipo, 1, 2) = "SN" Then
                sMostrar = "Catalogo_Cuentas.Nivel = " & Mid(sTipo, 3)
            ElseIf Mid(sTipo, 1, 1) = "N" Then
                sMostrar = "Catalogo_Cuentas.Nivel <= " & Mid(sTipo, 2)
            ElseIf Mid(sTipo, 1, 2) = "XN" Then
                sMostrar = "Catalogo_Cuentas.Nivel >= 1 AND Catalogo_Cuentas.Nivel <= " & Mid(sTipo, 3)
            End If
        End If

        ' The zero-balance mode swaps in a different query helper with the same arguments; either
        ' helper returning True ends the load.
        If boBalanza_Cero = False Then
            If pfrEF_XML_Balanza(cn, iPeriodo, iMostrar_Neg, sMostrar, iCantCtas) Then
                boEnProceso = False
                Return True
            End If
        Else
            If pfrEF_XML_Balanza_Ceros(cn, iPeriodo, iMostrar_Neg, sMostrar, iCantCtas) Then
                boEnProceso = False
                Return True
            End If
        End If
        grdXML.DataSource = cn
        '---- obtener el RFC de la empresa
        sCmd = pfrEM_Campo("RFC")
        ' The company RFC is reloaded from pfrEM_Campo on every load, replacing any edit in the
        ' text box.
        txEM_RFC.Text = sCmd
        ' The grid ends up bound to the "Catalogo_Saldo" table of the helper's DataSet.
        grdXML.DataSource = cn.Tables("Catalogo_Saldo")


        ' Null cells, such as a missing grouping code, are displayed as "-".
        grdXML.DefaultCellStyle.NullValue = "-"

        grdXML.AllowUserToAddRows = False
        grdXML.AllowUserToDeleteRows = False
        grdXML.AllowUserToOrderColumns = True
        ' The grid is editable, but the loop below makes every column except Exportar read-only,
        ' so only the export tick can change.
        grdXML.ReadOnly = False
        grdXML.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdXML.MultiSelect = False
        grdXML.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdXML.AllowUserToResizeColumns = True
        grdXML.AllowUserToResizeRows = False
        grdXML.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty  ' En las filas seleccionadas no se cambia el color de fondo
        grdXML.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdXML.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdXML.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdXML.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

        For i As Integer = 0 To grdXML.ColumnCount - 1
            Select Case grdXML.Columns(i).Name
                ' IdCta is hidden but still read by the XML export.
                Case "IdCta"
                    grdXML.Columns(i).Width = grdXML.Columns(i).MinimumWidth
                    grdXML.Columns(i).Visible = False
                Case "Exportar"
                    grdXML.Columns(i).Width = 70
                    grdXML.Columns(i).HeaderText = "Exportar"
                Case "NumCta"
                    grdXML.Columns(i).Width = 120
                    grdXML.Columns(i).HeaderText = "Número de Cuenta"
                    grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "NomCta"
                    grdXML.Columns(i).Width = 250
                    grdXML.Columns(i).HeaderText = "Nombre de Cuenta"
                Case "Acredora"
                    grdXML.Columns(i).Width = 70
                    grdXML.Columns(i).HeaderText = "Acreedora"

                Case "CodAgrup"
                    grdXML.Columns(i).Width = 110
                    grdXML.Columns(i).HeaderText = "Código agrupador SAT"
                    grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "CtaSAT"
                    grdXML.Columns(i).Width = 180
                    grdXML.Columns(i).HeaderText = "Nombre de la Cuenta (SAT)"
                Case "Saldo_Inicial"
                    grdXML.Columns(i).Width = 90
                    grdXML.Columns(i).HeaderText = "Saldo Inicial"
                    grdXML.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                    grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "Debe", "Haber"
                    grdXML.Columns(i).Width = 90
                    grdXML.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                    grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "Saldo_Final"
                    grdXML.Columns(i).Width = 90
                    grdXML.Columns(i).HeaderText = "Saldo Final"
                    grdXML.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                    grdXML.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End Select
            ' Columns not named in the Select Case keep their default width and header but are
            ' read-only as well.
            grdXML.Columns(i).ReadOnly = grdXML.Columns(i).Name <> "Exportar"
        Next
        grdXML.Select()
        txTotCtas.Text = iCantCtas
        Call subVerificarEstado()
        boEnProceso = False
        Return False
subError:
        MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        boEnProceso = False
        Return True
    End Function
    Private Sub subVerificarEstado()
        ' With an empty grid CurrentRow is Nothing, the assignment fails and iReng stays 0; Resume
        ' Next lets the remaining lines still run.
        On Error Resume Next
        Dim iReng As Integer = grdXML.CurrentRow.Index
        cmdMov_Primero.Enabled = iReng > 0
        cmdMov_Anterior.Enabled = iReng > 0
        ' Next and Last compare against iCantCtas from the loader rather than the grid's row
        ' count.
        cmdMov_Siguiente.Enabled = iReng < iCantCtas - 1
        cmdMov_Ultimo.Enabled = iReng < iCantCtas - 1
        cmdXML.Enabled = True
        dtPeriodo.Enabled = True
        ' chkBalanza13 appears only when the modification date falls in December and the grid has
        ' rows; cmdXML uses it only for a December period.
        chkBalanza13.Visible = (dtFechaModBal.Value.Month = 12 And grdXML.RowCount > 0)
        ' The zero-balance checkbox stays visible while that mode is on or while the grid is
        ' empty.
        chkBalanza_Cero.Visible = boBalanza_Cero Or grdXML.RowCount = 0
        cbPeriodo.Visible = boCB_Periodo
        dtPeriodo.Visible = Not boCB_Periodo
    End Sub
    Private Sub subCrearNuevaBalanza()
        On Error GoTo subError
        ' Copies the current balance into the following month: each account's SaldoFin becomes
        ' both SaldoIni and SaldoFin, with Debe and Haber at 0.
        Dim dt1 As Date = dtPeriodo.Value.AddMonths(1)
        ' This local iPeriodo hides the form field, so the loaded period is left as it is.
        Dim iPeriodo As Integer = 0
        Dim IdBalanzaNueva As Long = pfrBal_Verif(dt1, iPeriodo) ' Crear la nueva Balanza y el periodo
        Dim daB As New OleDb.OleDbDataAdapter
        Dim dsMesSiguiente As New DataSet ' Movimientos de la balanza de comprobación del mes siguiente
        Dim sCmd As String
        sCmd = "SELECT * FROM Balanza_Movimientos WHERE (IdBalanza = " & CStr(IdBalanzaNueva) & ")"
        If pfrBal_Mov_DataSet(daB, dsMesSiguiente, sCmd) Then
            Exit Sub
        End If
        ' Any existing row for the next month stops the copy, so a balance is never copied twice.
        If dsMesSiguiente.Tables("Balanza_Movimientos").Rows.Count > 0 Then
            MsgBox("Ya existen movimientos en la Balanza de comprobación del mes de : " & pffFecha(dt1, "FMA", True))
            Exit Sub
        End If
        ' Obtener los registros del mes actual
        Dim daA As New OleDb.OleDbDataAdapter
        Dim dsMesActual As New DataSet ' Movimientos de la balanza de comprobación del mes actual
        sCmd = "SELECT * FROM Balanza_Movimientos WHERE (IdBalanza = " & CStr(IdBalanza) & ")"
        If pfrBal_Mov_DataSet(daA, dsMesActual, sCmd) Then
            Exit Sub
        End If
        Dim iCtas As Integer = 0
        For i1 = 0 To dsMesActual.Tables("Balanza_Movimientos").Rows.Count - 1
            ' The command builder supplies the INSERT that daB.Update needs for the new rows.
            Dim b As New OleDb.OleDbCommandBuilder(daB)
            Dim Reg As DataRow
            Reg = dsMesActual.Tables("Balanza_Movimientos").Rows(i1)
            Dim RegNuevo As DataRow = dsMesSiguiente.Tables("Balanza_Movimientos").NewRow
            With RegNuevo
                .BeginEdit()
                .Item("IdBalanza") = IdBalanzaNueva
                .Item("IdCta") = Reg.Item("IdCta")
                ' A final balance of 1500 becomes initial balance 1500 and final balance 1500,
                ' with no debits or credits.
                .Item("SaldoIni") = Reg.Item("SaldoFin")
                .Item("Debe") = 0
                .Item("Haber") = 0
                .Item("SaldoFin") = Reg.Item("SaldoFin")
                .EndEdit()
            End With
            dsMesSiguiente.Tables("Balanza_Movimientos").Rows.Add(RegNuevo)
            ' Each row is saved as soon as it is added, and AcceptChanges marks it unchanged so
            ' the next Update does not send it again.
            daB.Update(dsMesSiguiente, "Balanza_Movimientos")
            dsMesSiguiente.AcceptChanges()
            iCtas += 1
        Next
        daA.Dispose()
        daB.Dispose()
        dsMesActual.Dispose()
        dsMesSiguiente.Dispose()
        ' The picker moves and the grid reloads only when the next month is in the same year;
        ' copying out of December leaves the view unchanged.
        If dt1.Year = dtPeriodo.Value.Year Then
            dtPeriodo.Value = dt1
            subCargarDatos(False)
        End If
        MsgBox("Se crearon " & CStr(iCtas) & " nuevas cuentas", MsgBoxStyle.Information, Me.Text)
        pfaActualiza("Balanza_Cuenta", Name)
        Exit Sub
subError:
        MsgBox("Error al guardar los datos de la Balanza de comprobación" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Exit Sub
        Resume
    End Sub
    Public Sub subActualiza()
        ' Only marks a reload as pending; the focus and selection handlers perform it the next
        ' time the user interacts with the form.
        boPendiente = True
    End Sub
End Class

' Lets the user list the chart of accounts with a chosen filter, tick which accounts to export,
' and write them as an XML catalogue file for a chosen month, optionally with signing data when
' the application enables timbrado. Load sets the default filter and dates while boEnProceso is
' raised, then calls subCargarDatos. subCargarDatos runs again whenever the filter changes, or on
' the next activation or focus after subActualiza marks the list stale. The navigation buttons
' move the single selected row, and subVerificarEstado enables them from the current row and
' iCantCtas. Across these helpers, a True return from a loader or generator signals failure and
' makes the caller stop.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Public Class frmCC_XML
    ''' <summary>
    ''' Raised when the first load in frm_Load fails. The form is then closed from VisibleChanged
    ''' rather than from inside Load.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Row count of the last loaded table. subVerificarEstado compares the current row index
    ''' against it to enable Next and Last.
    ''' </summary>
    Private iCantCtas As Integer
    ''' <summary>
    ''' boEnProceso stops the filter controls from reloading the grid while values are being
    ''' assigned in code. boPendiente is set by subActualiza, and the reload waits for the next
    ''' Activated, or the next focus on the grid or a filter control (Mono raises no Activated
    ''' when an MDI child is activated again).
    ''' </summary>
    Private boEnProceso, boPendiente As Boolean

    Private Sub cbSelect_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cbSelect.GotFocus, dtSelect.GotFocus, _
            dtPeriodo.GotFocus, _
            txEM_RFC.GotFocus
        ' Shared by the combo, both date pickers and the RFC box. The caption label is found by
        ' name, so each of these controls needs a label in the same parent whose name is "lb" plus
        ' the control name from its third character on, e.g. cbSelect gives lbSelect and txEM_RFC
        ' gives lbEM_RFC.
        Dim ctr As Windows.Forms.Control = sender
        Dim sName As String = ctr.Name
        Dim lb As Windows.Forms.Label

        sName = "lb" & Mid(sName, 3)
        lb = ctr.Parent.Controls.Item(sName)

        ' Only a TextBox passes itself as well, so pfcTx_Foco receives the edit control along with
        ' the label.
        If TypeOf ctr Is TextBox Then
            pfcTx_Foco(lb, "Az2", True, ctr)
        Else
            pfcTx_Foco(lb, "Az2")
        End If 'Es Textbox? 
    End Sub

    Private Sub cbSelect_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles cbSelect.KeyDown, dtSelect.KeyDown, _
            dtPeriodo.KeyDown, _
            txEM_RFC.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' KeyCode never carries modifier bits, so this is true when Shift is held with Enter,
            ' and focus then moves backwards instead of forwards.
            Dim boShift As Boolean = (e.KeyCode And (Not Keys.Modifiers)) = Keys.Enter AndAlso e.Modifiers = Keys.Shift

            If TypeOf sender Is ComboBox Then
                Me.SelectNextControl(CType(Me.ActiveControl, ComboBox), Not boShift, True, True, True)
            ElseIf TypeOf sender Is DateTimePicker Then
                Me.SelectNextControl(CType(Me.ActiveControl, DateTimePicker), Not boShift, True, True, True)
            ElseIf TypeOf sender Is TextBox Then
                Me.SelectNextControl(CType(Me.ActiveControl, TextBox), Not boShift, True, True, True)
            End If
            ' Suppressing the key keeps Enter from reaching the control after focus has moved.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub cbSelect_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cbSelect.LostFocus, dtSelect.LostFocus, _
            dtPeriodo.LostFocus, _
            txEM_RFC.LostFocus
        Dim ctr As Windows.Forms.Control = sender
        Dim sName As String = ctr.Name
        Dim lb As Windows.Forms.Label

        ' Same label lookup as on GotFocus, with style "Neg" in place of "Az2".
        sName = "lb" & Mid(sName, 3)
        lb = ctr.Parent.Controls.Item(sName)

        If TypeOf ctr Is TextBox Then
            pfcTx_Foco(lb, "Neg", True, ctr)
        Else
            pfcTx_Foco(lb, "Neg")
        End If 'Es Textbox? 
    End Sub

    Private Sub cbSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSelect.SelectedIndexChanged
        ' Assignments made in code during load would otherwise trigger a reload for each one.
        If boEnProceso Then Exit Sub
        subCargarDatos()
    End Sub
    Private Sub cbSelect_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles cbSelect.Validating
        If boEnProceso Then Exit Sub
        ' Validation only runs when no item is selected, i.e. when the user typed text into the
        ' combo.
        If cbSelect.SelectedIndex >= 0 Then Exit Sub

        Dim sNom As String, iInd As Integer
        sNom = cbSelect.Text
        ' Empty text cancels the focus change without any message.
        If sNom = "" Then
            ' No poner mensaje de error (se supone que ya lo puso alguna variable obligatoria)
            e.Cancel = True
            Exit Sub
        End If

        iInd = cbSelect.FindStringExact(sNom)
        If iInd >= 0 Then
            ' Selecting the exact match raises SelectedIndexChanged, which reloads the grid for
            ' that filter.
            cbSelect.SelectedIndex = iInd
        Else
            MsgBox("No se puede localizar la selección de la cuenta: " & sNom, vbCritical, Me.Text)
            ' Cancelling keeps focus in the combo until a listed text is entered.
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    Private Sub chkTimbradoCont_CheckedChanged(sender As Object, e As EventArgs) Handles chkTimbradoCont.CheckedChanged
        ' The box can only stay ticked when AP_TimbradoContabilidad is on. Any attempt to tick it
        ' otherwise is undone at once.
        If Not AP_TimbradoContabilidad And chkTimbradoCont.Checked Then chkTimbradoCont.Checked = False
    End Sub

    Private Sub cmdMov_Anterior_Click(sender As Object, e As EventArgs) Handles cmdMov_Anterior.Click
        Dim i As Integer

        If grdXML.Rows.Count < 1 Then Exit Sub          'No hay ningún registro y no continuamos
        ' The loop below starts at row 1 because the case of row 0 being selected has already
        ' returned here.
        If grdXML.Rows(0).Selected = True Then Exit Sub 'SI está seleccionador el primer registro, no hay anteriores; NO continuamos

        For i = 1 To grdXML.Rows.Count - 1              'Ciclo para cada registro
            If grdXML.Rows(i).Selected = True Then      'Es el seleccionado
                grdXML.Rows(i - 1).Selected = True      ' Seleccionamos el anterior
                ' Setting CurrentCell as well as Selected moves the grid's current row, which
                ' subVerificarEstado reads.
                grdXML.CurrentCell = grdXML(1, i - 1)
                Exit For
            End If
        Next i
        Call subVerificarEstado()
    End Sub
    Private Sub cmdMov_Primero_Click(sender As Object, e As EventArgs) Handles cmdMov_Primero.Click
        If grdXML.Rows.Count < 1 Then Exit Sub          'No hay ningún registro y no continuamos
        If grdXML.Rows(0).Selected = True Then Exit Sub 'Ya estamos en primero, no hay anteriores; NO continuamos

        grdXML.Rows(0).Selected = True                  ' Seleccionamos el primero
        grdXML.CurrentCell = grdXML(1, 0)
        Call subVerificarEstado()
    End Sub
    Private Sub cmdMov_Siguiente_Click(sender As Object, e As EventArgs) Handles cmdMov_Siguiente.Click
        Dim i As Integer

        If grdXML.Rows.Count < 1 Then Exit Sub          'No hay ningún registro y no continuamos
        i = grdXML.Rows.Count - 1
        If grdXML.Rows(i).Selected = True Then Exit Sub 'SI está seleccionador el último registro, no hay siguientes; NO continuamos

        ' The loop stops one short of the last row, because the case of the last row being
        ' selected has already returned.
        For i = 0 To grdXML.Rows.Count - 2              'Ciclo para cada registro (menos uno)
            If grdXML.Rows(i).Selected = True Then      'Es el seleccionado
                grdXML.Rows(i + 1).Selected = True      'Seleccionados el siguiente
                grdXML.CurrentCell = grdXML(1, i + 1)
                Exit For
            End If
        Next i
        Call subVerificarEstado()
    End Sub
    Private Sub cmdMov_Ultimo_Click(sender As Object, e As EventArgs) Handles cmdMov_Ultimo.Click
        Dim i As Integer
        If grdXML.Rows.Count < 1 Then Exit Sub          'No hay ningún registro y no continuamos
        i = grdXML.Rows.Count - 1

        ' No early exit here. Re-selecting the last row when it is already selected is harmless.
        grdXML.Rows(i).Selected = True              'Seleccionados el último
        grdXML.CurrentCell = grdXML(1, i)
        Call subVerificarEstado()
    End Sub
    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
    Private Sub cmdXML_Click(sender As Object, e As EventArgs) Handles cmdXML.Click
        Dim sNoCuenta(), sTemp As String
        Dim sRFC As String
        Dim iCol(7) As Integer
        Dim lNumRegs As Long
        Dim iInd As Integer
        Dim dtPeriodo As Date
        Dim sArchivo As String
        Dim SaveFileDialog As Windows.Forms.SaveFileDialog
        Dim sDir As String

        Dim sPass_Archivo, sSello_Digital_Emisor, sCertificados_Digitales, sArch_Temp As String

        Try
            ' The RFC must be present before anything else, because it forms both the file name
            ' and the data passed to the generator.
            If txEM_RFC.Text = "" Then MsgBox("Para poder generar el archivo XML del Catálogo de Cuentas es necesario que se capture el RFC de la empresa", MsgBoxStyle.Information, Me.Text) : Exit Sub
            sRFC = txEM_RFC.Text.Replace("-", "")
            ' Checked on the length after hyphens are removed, which must be 12 or 13.
            If (sRFC.Length <> 12 And sRFC.Length <> 13) Then MsgBox("El RFC de la empresa es incorrecto, debe de tener 14 o 15 caracteres", vbCritical, Me.Text) : Exit Sub

            ' Preparar datos de la Firma Digital
            sPass_Archivo = ""
            sSello_Digital_Emisor = ""
            sCertificados_Digitales = ""
            sArch_Temp = ""
            ' Signing data is fetched only when the box is ticked and timbrado is enabled. A True
            ' result aborts with nothing written. From here on, each exit calls pfCSD_BorrarTemp
            ' on sArch_Temp.
            If chkTimbradoCont.Checked And AP_TimbradoContabilidad Then If pfrEM_CSD_DatosTimbrado(sPass_Archivo, sSello_Digital_Emisor, sCertificados_Digitales, sArch_Temp) Then Exit Sub

            ' Sized for every row and trimmed after the loop to the number actually ticked.
            ReDim sNoCuenta(grdXML.Rows.Count - 1)
            ' Columns are located by name, so column order in the grid does not matter. A name
            ' that is not found leaves its slot at index 0.
            For iInd = 0 To grdXML.Columns.Count - 1                    ' Encontrar las columnas a leer
                Select Case grdXML.Columns(iInd).Name
                    Case "Exportar" : iCol(0) = iInd
                    Case "IdCta" : iCol(1) = iInd
                    Case "CodAgrup" : iCol(2) = iInd
                    Case "NumCta" : iCol(3) = iInd
                    Case "NomCta" : iCol(4) = iInd
                    Case "SubCtaDe" : iCol(5) = iInd
                    Case "Nivel" : iCol(6) = iInd
                    Case "Acredora" : iCol(7) = iInd
                End Select
            Next
            lNumRegs = 0
            sTemp = ""
            For iInd = 0 To grdXML.Rows.Count - 1                   ' Pasar los datos al arreglo
                If grdXML.Rows(iInd).Cells(iCol(0)).Value = True Then
                    ' Each ticked row becomes one "||"-separated record: IdCta, CodAgrup, NumCta,
                    ' NomCta, SubCtaDe, Nivel, then A or D. For example, NumCta "101-01" with
                    ' SubCtaDe "101", Nivel 2 and Acredora unticked gives
                    ' ...||10101||name||101||2||D.
                    sNoCuenta(lNumRegs) = grdXML.Rows(iInd).Cells(iCol(1)).Value & "||" & grdXML.Rows(iInd).Cells(iCol(2)).Value
                    sTemp = grdXML.Rows(iInd).Cells(iCol(3)).Value
                    ' Hyphens are stripped from both the account number and the parent account
                    ' number.
                    sTemp = sTemp.Replace("-", "")
                    sNoCuenta(lNumRegs) &= "||" & sTemp & "||" & grdXML.Rows(iInd).Cells(iCol(4)).Value
                    sTemp = grdXML.Rows(iInd).Cells(iCol(5)).Value
                    sTemp = sTemp.Replace("-", "")
                    sNoCuenta(lNumRegs) &= "||" & sTemp & "||" & grdXML.Rows(iInd).Cells(iCol(6)).Value
                    ' A ticked Acredora column gives "A" and an unticked one gives "D".
                    sTemp = IIf(grdXML.Rows(iInd).Cells(iCol(7)).Value = True, "A", "D")
                    sNoCuenta(lNumRegs) &= "||" & sTemp
                    lNumRegs += 1
                End If
            Next
            ' With no ticked rows, the temp file is removed before leaving, since it may already
            ' have been created at the signing step.
            If lNumRegs < 1 Then MsgBox("No se ha seleccionado ningún registro para poder generar el archivo XML", MsgBoxStyle.Critical, Me.Text) : pfCSD_BorrarTemp(sArch_Temp) : Exit Sub
            ' Drops the unused tail of the array, so the generator receives exactly lNumRegs
            ' records.
            ReDim Preserve sNoCuenta(lNumRegs - 1)

            dtPeriodo = Me.dtPeriodo.Value
            ' The default name is the RFC plus year and month plus "CT". For March 2015 it ends in
            ' 201503CT.
            sArchivo = sRFC & Format(dtPeriodo, "yyyyMM") & "CT"

            SaveFileDialog = New Windows.Forms.SaveFileDialog
            With SaveFileDialog                 ' Buscar archivo de salida
                .Title = Me.Text
                .DefaultExt = "xml"
                .Filter = "Archivos XML para el catálogo de cuentas|*.xml"
                .FileName = sArchivo
                .CheckFileExists = False
                .CheckPathExists = False

                sDir = ""
                ' Reads the directory stored under "Ubic_XMLCatCtas" to use as the dialog's
                ' starting folder.
                pfaUbic("Ubic_XMLCatCtas", sDir)
                .InitialDirectory = sDir
                If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then pfCSD_BorrarTemp(sArch_Temp) : Exit Sub

                sArchivo = .FileName
            End With
            ' An existing file is first passed to pfw_Archivo_Eliminar. Only if it is still there
            ' is the user asked, and a Yes deletes it directly.
            If My.Computer.FileSystem.FileExists(sArchivo) Then ' Si el archivo existe, preguntar si se actualiza/elimina ?
                pfw_Archivo_Eliminar(sArchivo)
                If My.Computer.FileSystem.FileExists(sArchivo) Then
                    If MsgBox("El archivo ya existe, debe de eliminar el archivo existente antes de crear un nuevo XML" _
                              & vbCrLf & "¿ Desea eliminar el archivo actual ?", vbYesNo + MsgBoxStyle.Critical, Me.Text) = vbNo Then pfCSD_BorrarTemp(sArch_Temp) : Exit Sub
                    My.Computer.FileSystem.DeleteFile(sArchivo)
                End If
            End If

            sDir = pfwPath_Dir(sArchivo)
            ' The directory of the file finally chosen is passed back under the same key, with the
            ' third argument True.
            pfaUbic("Ubic_XMLCatCtas", sDir, True)

            sTemp = pfwPath_Dir(sArchivo)
            ' Makes sure the output directory exists before the generator writes to it.
            pfwPath_DirVerif(sTemp)

            ' A True result means the generator failed. It is expected to report its own error, so
            ' only the temp file is cleaned up here.
            If pfrXML_CatCtas(sRFC, sArchivo, dtPeriodo, sNoCuenta, sPass_Archivo, sSello_Digital_Emisor, sCertificados_Digitales, sArch_Temp) Then
                pfCSD_BorrarTemp(sArch_Temp)                            'Borrar el archivo temporal (si existe)
                Exit Sub
            End If
            pfCSD_BorrarTemp(sArch_Temp)                                'Borrar el archivo temporal (si existe)

            ' The default button is No, so pressing Enter skips opening the file. The form closes
            ' in either case once the file has been written.
            If MsgBox("El archivo XML para la exportación del Catálogo de Cuentas ha sido creado correctamente. ¿ Desea abrir el archivo para verificarlo ?", vbYesNo + vbInformation + vbDefaultButton2, Me.Text) = vbYes Then
                pfw_Archivo_PDF_Abrir(sArchivo)
            End If
            Me.Close()
        Catch ex As Exception
            MsgBox("Error al generar el archvo XML del Catálogo de Cuentas" & vbCrLf & ex.Message, MsgBoxStyle.Critical, Me.Text)
            ' Any exception still removes the temp file, if one was created.
            pfCSD_BorrarTemp(sArch_Temp)
        End Try
    End Sub
    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtSelect.ValueChanged
        ' The date only matters for filter 6, but any change made outside a load reloads the grid.
        If boEnProceso Then Exit Sub
        subCargarDatos()
    End Sub
    Private Sub frm_Close(sender As Object, e As EventArgs) Handles MyBase.Closing
        ' Unchecks the menu entry that frm_Load checks only after a successful first load.
        frmAP_Menu.tsmi_CC_XML.Checked = False
    End Sub
    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles MyBase.Activated, grdXML.GotFocus, cbSelect.GotFocus, dtSelect.GotFocus, dtPeriodo.GotFocus, txEM_RFC.GotFocus
        ' Shares the GotFocus events of the filter controls with the label-styling handler, so
        ' both run. The reload happens only when subActualiza has flagged it.
        If boPendiente Then subCargarDatos()
    End Sub
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim iHeig, iWidth As Long
        Dim iEjer As Long

        boCerrarForm = False            'No cerrar el formulario (se actualizará desde este mismo)
        ' Stays raised through the assignments below, so the ValueChanged and SelectedIndexChanged
        ' handlers do not reload before the explicit call further down.
        boEnProceso = True              ' Proceso en lo que se asignan los datos iniciales

        iEjer = AP_Ejercicio
        ' Picks the default "created since" month. In the exercise year after January it is the
        ' previous month (May 2015 gives 1 April 2015). In January of that year, or in any later
        ' year, it is December of the exercise year. If the exercise year is still ahead, it is
        ' month AP_Ejercicio_Periodo.
        If Now.Year = iEjer And (Now.Month <> 1) Then
            dtSelect.Value = DateSerial(iEjer, Now.Month - 1, 1)
        ElseIf Now.Year >= iEjer Then
            dtSelect.Value = DateSerial(iEjer, 12, 1)
        Else
            dtSelect.Value = DateSerial(iEjer, AP_Ejercicio_Periodo, 1)
        End If

        dtPeriodo.MinDate = #1/1/1990#
        dtPeriodo.MaxDate = AP_Ejercicio_PerFin

        ' Assigned while the wide 1990 range applies. subCargarDatos then narrows the range to the
        ' exercise year.
        dtPeriodo.Value = dtSelect.Value

        ' Defaults to filter 4, levels 1 and 2, so the combo must hold at least five items.
        cbSelect.SelectedItem = cbSelect.Items(4)

        chkTimbradoCont.Checked = AP_TimbradoContabilidad
        chkTimbradoCont.Visible = AP_TimbradoContabilidad

        ' A True result means the load failed and already showed its message. The close is left to
        ' VisibleChanged.
        If subCargarDatos() Then          ' si el resultado es diferente de NULO hubo error
            boCerrarForm = True
            Exit Sub
        End If

        frmAP_Menu.tsmi_CC_XML.Checked = True

        iHeig = frmAP_Menu.Height
        iWidth = frmAP_Menu.Width
        ' The form is sized to 80% of the menu form and placed at the top-left corner.
        Me.Height = iHeig * 0.8
        Me.Width = iWidth * 0.8
        Me.Top = 0
        Me.Left = 0
        ' subCargarDatos has already cleared the flag at its end. This line covers the case where
        ' the load completes normally.
        boEnProceso = False
    End Sub
    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' The grid fills Panel2 with a margin equal to its Left offset on both sides and at the
        ' bottom.
        grdXML.Width = Panel2.Width - grdXML.Left * 2
        grdXML.Height = Panel2.Height - grdXML.Top - grdXML.Left
    End Sub
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' Closing here happens once the form is shown, after the failed load inside frm_Load.
        If boCerrarForm Then        ' error al validar los datos; se debe de cerrar
            Me.Close()
            Exit Sub
        End If
        ' Sizes the grid once the panel has its real size on first display.
        frm_Resize(sender, e)
    End Sub
    Private Sub grdEMS_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdXML.SelectionChanged
        subVerificarEstado()
    End Sub

    Private Function subCargarDatos() As Boolean
        Dim ds As New DataSet
        Dim sCondic, sMsg As String, iEjerci As Integer
        Dim iCol As Integer

        On Error GoTo ERR_Disp

        ' Cleared first, so a later activation or focus does not reload again unless subActualiza
        ' is called anew.
        boPendiente = False

        ' Each filter index maps to a WHERE fragment on Catalogo_Cuentas. Index 6 compares the
        ' creation date against dtSelect, formatted by pffFecha_Busq.
        Select Case cbSelect.SelectedIndex
            Case 0 : sCondic = ""         ' Todas las cuentas
            Case 1 : sCondic = "Catalogo_Cuentas.Exportado = 0"     ' Cuentas nuevas o modificadas
            Case 2 : sCondic = "Catalogo_Cuentas.Nivel = 1"      ' Cuentas de Nivel 1
            Case 3 : sCondic = "Catalogo_Cuentas.Nivel = 1 AND Catalogo_Cuentas.Exportado = 0"      ' Cuentas de Nivel 1 nuevas o modificadas
            Case 4 : sCondic = "(Catalogo_Cuentas.Nivel = 1 OR Catalogo_Cuentas.Nivel = 2)"   ' Cuentas de Nivel 1 y 2
            Case 5 : sCondic = "(Catalogo_Cuentas.Nivel = 1 OR Catalogo_Cuentas.Nivel = 2) AND Catalogo_Cuentas.Exportado = 0"   ' Cuentas de Nivel 1 y 2 nuevas o modificadas
            Case 6 : sCondic = "Catalogo_Cuentas.F_Alta >= " & pffFecha_Busq(dtSelect.Value) ' Cuentas creadas desde la fecha
            Case Else
                ' An index outside 0 to 6, such as -1 when nothing is selected, falls back to the
                ' first item and loads every account.
                If cbSelect.Items.Count > 0 Then cbSelect.SelectedItem = cbSelect.Items.Item(0)
                sCondic = ""
        End Select
        ' The date picker is shown only for filter 6, the only filter that uses it.
        dtSelect.Visible = (cbSelect.SelectedIndex = 6)     'Mostrar el selector de fecha de alta (cuentas nuevas)

        sMsg = ""
        ' A True result means the dataset could not be filled. Otherwise the text returned in sMsg
        ' is shown in the RFC box.
        If pfrCC_XML_DataSet(ds, sMsg, sCondic) Then Return True
        txEM_RFC.Text = sMsg

        iEjerci = AP_Ejercicio
        ' The export period is limited to months of the exercise year, starting in July for years
        ' up to 2014 and in January after that. For example, 2014 allows July to December and 2015
        ' allows January to December.
        dtPeriodo.MinDate = DateSerial(iEjerci, IIf(iEjerci > 2014, 1, 7), 1)
        dtPeriodo.MaxDate = DateSerial(iEjerci, 12, 1)

        iCantCtas = ds.Tables.Item("Catalogo_Cuentas").Rows.Count

        ' Binding replaces the previous table, so the column setup below is reapplied on every
        ' load.
        grdXML.DataSource = ds.Tables.Item("Catalogo_Cuentas")

        grdXML.DefaultCellStyle.NullValue = "-"
        grdXML.AllowUserToAddRows = False
        grdXML.AllowUserToDeleteRows = False
        grdXML.AllowUserToOrderColumns = True
        grdXML.ReadOnly = False
        grdXML.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdXML.MultiSelect = False
        grdXML.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdXML.AllowUserToResizeColumns = True
        grdXML.AllowUserToResizeRows = False

        grdXML.RowHeadersDefaultCellStyle.SelectionBackColor = System.Drawing.Color.Empty
        grdXML.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdXML.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        grdXML.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdXML.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

        For iCol = 0 To grdXML.ColumnCount - 1
            Select Case grdXML.Columns(iCol).Name
                ' IdCta and Exportado are hidden but remain in the grid, so cmdXML_Click can still
                ' read IdCta by column name.
                Case "IdCta", "Exportado" : grdXML.Columns(iCol).Visible = False
                Case "Exportar" : grdXML.Columns(iCol).Width = 70 : grdXML.Columns(iCol).HeaderText = "Exportar"
                Case "NumCta" : grdXML.Columns(iCol).Width = 120 : grdXML.Columns(iCol).HeaderText = "Número de Cuenta" : _
                                grdXML.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "NomCta" : grdXML.Columns(iCol).Width = 150 : grdXML.Columns(iCol).HeaderText = "Nombre de Cuenta"
                Case "TipoCuenta" : grdXML.Columns(iCol).Width = 120 : grdXML.Columns(iCol).HeaderText = "Tipo de Cuenta"
                Case "Nivel" : grdXML.Columns(iCol).Width = 70 : grdXML.Columns(iCol).HeaderText = "Nivel" : _
                                grdXML.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "Acredora" : grdXML.Columns(iCol).Width = 70 : grdXML.Columns(iCol).HeaderText = "Acreedora"
                Case "SubCtaDe" : grdXML.Columns(iCol).Width = 120 : grdXML.Columns(iCol).HeaderText = "Subcuenta de" : _
                                  grdXML.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "CodAgrup" : grdXML.Columns(iCol).Width = 110 : grdXML.Columns(iCol).HeaderText = "Código agrupador SAT" :
                                  grdXML.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "NombreCuenta" : grdXML.Columns(iCol).Width = 180 : grdXML.Columns(iCol).HeaderText = "Nombre de la Cuenta (SAT)"
                Case "Alta" : grdXML.Columns(iCol).Width = 90 : grdXML.Columns(iCol).HeaderText = "Fecha Alta" : _
                              grdXML.Columns(iCol).DefaultCellStyle.Format = "dd-MMM-yyyy" : grdXML.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End Select 'Nombre de  la columna
            ' Only the Exportar check column can be edited. Every other column is read-only
            ' whatever its name.
            grdXML.Columns(iCol).ReadOnly = (grdXML.Columns(iCol).Name <> "Exportar")
        Next iCol

        grdXML.Select()

        subVerificarEstado()
        ' Also clears the guard when called from frm_Load, so filter changes made after this point
        ' reload the grid.
        boEnProceso = False
        Return False

' On any error the message is shown, the guard is cleared, and True is returned so callers stop.
ERR_Disp:
        MsgBox("Error al cargar los datos del Catálogo de cuentas" & vbCrLf _
               & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        boEnProceso = False
        Return True
    End Function
    Private Sub subVerificarEstado()
        Dim iInd As Integer

        ' With an empty grid CurrentRow is Nothing, the next line fails, and iInd stays 0. With
        ' iCantCtas 0, every button then ends up disabled.
        On Error Resume Next
        iInd = grdXML.CurrentRow.Index
        ' For example, with 5 accounts and row 4 current, First and Previous are enabled and Next
        ' and Last are disabled, since 4 < 4 is false.
        cmdMov_Primero.Enabled = (iInd > 0)
        cmdMov_Anterior.Enabled = (iInd > 0)
        cmdMov_Siguiente.Enabled = (iInd < iCantCtas - 1)
        cmdMov_Ultimo.Enabled = (iInd < iCantCtas - 1)
    End Sub

    ''' <summary>
    ''' Called from outside to mark the list as stale. The reload happens on the next Activated or
    ''' focus on the grid or a filter control, not here.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub
End Class

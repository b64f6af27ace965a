' Manages a company's digital seal certificates (CSD) in a form with a grid list on TabPage1 and a
' detail tab, TabPage2, whose text boxes map to table columns through their Tag. subCargarDatos is
' the hub: it loads the data, fills the detail boxes from the first row, binds the grid to a
' second dataset, records the column indices of the ID, serial and active flag, and then calls
' subCambioLinea and subVerificarEstado. Selecting a row sets IdCSD_Act, which controls which
' buttons are enabled. Delete and validate both recheck that IdCSD_Act still matches the current
' grid row before acting, and each action ends by reloading.
Imports System.Text

Public Class frmEM_CSD
#Region "Variables"
    ''' <summary>
    ''' Filled by pfrEM_CSD_DataSet in subCargarDatos. The detail boxes are read from row 0 of its
    ''' EM_CSD table and cmdEliminar looks rows up here, while the grid is bound to a separate
    ''' dataset.
    ''' </summary>
    Private adapterEMA_CSD As New OleDb.OleDbDataAdapter
    Private dsEMA_CSD As New DataSet
    ''' <summary>
    ''' ID of the grid's current row, where -1 means none. subVerificarEstado enables the buttons
    ''' only when it is above 0.
    ''' </summary>
    Private IdCSD_Act As Long
    ''' <summary>
    ''' Column positions in grdCSD, found by name in subCargarDatos. Until a load has run they stay
    ''' 0.
    ''' </summary>
    Private iColId, iColActivo, iColNoCert As Integer
#End Region

    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        ' With an empty grid there is no current row to read below.
        If grdCSD.Rows.Count < 1 Then
            MsgBox("No se puede localizar el CSD seleccionado", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' Guards against a stale IdCSD_Act, for example when the selection changed without
        ' subCambioLinea updating it.
        If IdCSD_Act <> grdCSD(iColId, grdCSD.CurrentRow.Index).Value Then
            MsgBox("El renglon seleccionado no corresponde con el valor el ID actual", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' Datos de la empresa seleccionada
        Dim Adap3 As New OleDb.OleDbDataAdapter
        Dim Ds3 As New DataSet

        ' A True result from pfrEM_CSD_DataSet3 is treated as a failure and stops the handler.
        If pfrEM_CSD_DataSet3(Adap3, Ds3) Then Exit Sub
        Dim CSD_Ser_Act As String = grdCSD(iColNoCert, grdCSD.CurrentRow.Index).Value

        Dim Row As DataRow
        ' Rows.Find searches by the table's primary key, so EM_CSD in dsEMA_CSD must have one set.
        ' The ID and serial are then both compared against the grid row, so the delete runs only
        ' when the selection, the ID and the serial all agree.
        Row = dsEMA_CSD.Tables("EM_CSD").Rows.Find(IdCSD_Act)
        If Row("IdCSD") <> IdCSD_Act Then
            MsgBox("No se puede localizar el CSD seleccionado", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        If Row("CSD_Serie") <> CSD_Ser_Act Then
            MsgBox("No se puede localizar el CSD seleccionado. Error en el número de certificado", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        Row = Nothing

        Dim sqlDelete As String
        ' The ID is built into the statement by concatenation, e.g. IdCSD_Act 7 gives DELETE *
        ' FROM EM_CSD WHERE (IdCSD = 7).
        sqlDelete = "DELETE * FROM EM_CSD WHERE (IdCSD = " & IdCSD_Act & ")"

        Dim Cmd As New OleDb.OleDbCommand

        ' Runs on the shared cnnEMA connection, which must already be open because the command is
        ' executed directly.
        Cmd = New OleDb.OleDbCommand(sqlDelete, cnnEMA)
        Cmd.ExecuteNonQuery()

        ' Clearing the ID before the reload means no row counts as selected until subCambioLinea
        ' reads the new current row.
        IdCSD_Act = -1
        subCargarDatos()
    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        ' The dialog is modal, so the reload runs only after the new-certificate form closes.
        frmEM_CSD_Nuevo.ShowDialog(frmAP_Menu)
        subCargarDatos()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub cmdValidar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdValidar.Click
        ' Unlike cmdEliminar there is no empty-grid check here. subVerificarEstado enables this
        ' button only when a row with a positive ID is current.
        If IdCSD_Act <> grdCSD(iColId, grdCSD.CurrentRow.Index).Value Then
            MsgBox("El renglon seleccionado no corresponde con el valor el ID actual", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' Datos de la empresa seleccionada
        Dim Adap3 As New OleDb.OleDbDataAdapter
        ' A fresh copy of the table is loaded so the row edited and saved below belongs to Adap3,
        ' whose command builder generates the UPDATE.
        Dim Ds3 As New DataSet

        If pfrEM_CSD_DataSet3(Adap3, Ds3) Then Exit Sub
        Dim CSD_Ser_Act As String = grdCSD(iColNoCert, grdCSD.CurrentRow.Index).Value

        Dim Row As DataRow
        ' Same ID and serial checks as in cmdEliminar, but made against the fresh Ds3.
        Row = Ds3.Tables("EM_CSD").Rows.Find(IdCSD_Act)
        If Row("IdCSD") <> IdCSD_Act Then
            MsgBox("No se puede localizar el CSD seleccionado", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        If Row("CSD_Serie") <> CSD_Ser_Act Then
            MsgBox("No se puede localizar el CSD seleccionado. Error en el número de certificado", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' The CSD_Clave column value is passed to pfCSD_Verif as the third argument, alongside the
        ' certificate and key bytes.
        Dim CSD_Key As String = Row("CSD_Clave")

        ' The issuer RFC comes from the selected company's record, with dashes stripped by
        ' CS_QuitarGuiones before it is passed to pfCSD_Verif.
        Dim RFC_Emisor As String = CS_QuitarGuiones(pfrEM_Campo("RFC"))

        Dim Enco As Encoding = Encoding.GetEncoding("utf-8")
        Dim Cadena_DB As String

        Cadena_DB = Row("CSD_Cer")

        Dim Cad() As String
        ' CSD_Cer is stored as decimal byte values joined by "||". For example, "1||2||255" splits
        ' into three parts and yields the bytes {1, 2, 255}. A part that is not numeric or lies
        ' outside 0 to 255 makes the conversion throw.
        Cad = Split(Cadena_DB, "||", , CompareMethod.Text)
        Dim CSD_Cer(Cad.Length - 1) As Byte
        For iCont As Integer = 0 To Cad.Length - 1
            CSD_Cer(iCont) = CInt(Cad(iCont))
        Next
        Cadena_DB = Row("CSD_Key")

        ' The private key column CSD_Key uses the same "||" format and is rebuilt the same way.
        Cad = Split(Cadena_DB, "||", , CompareMethod.Text)
        Dim CSD_KeyB(Cad.Length - 1) As Byte
        For iCont As Integer = 0 To Cad.Length - 1
            CSD_KeyB(iCont) = CInt(Cad(iCont))
        Next

        Dim Valido As Boolean = False

        ' With AP_CertDirecto the bytes go straight to pfCSD_Verif. Otherwise they are first
        ' written as .cer and .key files named by the serial under the CSD folder of AP_Ubicacion,
        ' and those paths are passed instead.
        If AP_CertDirecto Then
            ' pfCSD_Verif's result is negated, so Valido is True only when it returns False. The
            ' text boxes passed in are read back below for the dates and the colour checks.
            Valido = Not pfCSD_Verif(CSD_Cer, CSD_KeyB, CSD_Key, txCSD_NoCert.Text, "", txCSD_Tipo.Text, txCSD_Val_Ini.Text, txCSD_Val_Fin.Text, txCSD_Uso.Text, txCSD_UsoExt.Text, txCSD_Verif_Pass.Text, txCSD_Verif_key.Text, txCSD_Verif_RFC.Text, RFC_Emisor, True, Date.MinValue)
        Else
            Dim ArchCer As String = AP_Ubicacion & "CSD\" & CSD_Ser_Act & ".cer"
            Dim ArchKey As String = AP_Ubicacion & "CSD\" & CSD_Ser_Act & ".key"

            ' Any earlier file with the same name is removed before writing.
            pfw_Archivo_Eliminar(ArchCer)
            My.Computer.FileSystem.WriteAllBytes(ArchCer, CSD_Cer, False)
            pfw_Archivo_Eliminar(ArchKey)
            My.Computer.FileSystem.WriteAllBytes(ArchKey, CSD_KeyB, False)

            Valido = Not pfCSD_Verif(ArchCer, ArchKey, CSD_Key, txCSD_NoCert.Text, "", txCSD_Tipo.Text, txCSD_Val_Ini.Text, txCSD_Val_Fin.Text, txCSD_Uso.Text, txCSD_UsoExt.Text, txCSD_Verif_Pass.Text, txCSD_Verif_key.Text, txCSD_Verif_RFC.Text, RFC_Emisor, True, Date.MinValue)
        End If

        ' An empty box leaves the date at Nothing, which for a Date is its default value, and that
        ' is what gets saved.
        Dim CSD_Inicio As Date
        If txCSD_Val_Ini.Text <> "" Then
            CSD_Inicio = CVFechaT(txCSD_Val_Ini.Text)
            ' The text is parsed and rewritten with the FSL-HL format, so the box shows the same
            ' layout as after a load.
            txCSD_Val_Ini.Text = pffFecha(CSD_Inicio, "FSL-HL", True)
        Else
            CSD_Inicio = Nothing
        End If
        Dim CSD_Fin As Date
        If txCSD_Val_Fin.Text <> "" Then
            CSD_Fin = CVFechaT(txCSD_Val_Fin.Text)
            txCSD_Val_Fin.Text = pffFecha(CSD_Fin, "FSL-HL", True)
        Else
            CSD_Fin = Nothing
        End If
        ' These are the same colouring rules as in subCargarDatos, so changing one set means
        ' changing the other. A box is AliceBlue/Navy when its text has the expected value and
        ' Red/White otherwise; for the serial, any 20-character text passes, so a 19-character
        ' serial turns red. The colours are applied whether or not Valido is True.
        If txCSD_Tipo.Text = "CSD" Or txCSD_Tipo.Text = "Certificado de Sello Digital (CSD)" Then
            txCSD_Tipo.Text = "Certificado de Sello Digital (CSD)"
            txCSD_Tipo.BackColor = Color.AliceBlue
            txCSD_Tipo.ForeColor = Color.Navy
        Else
            txCSD_Tipo.BackColor = Color.Red
            txCSD_Tipo.ForeColor = Color.White
        End If
        If txCSD_NoCert.Text.Length = 20 Then
            txCSD_NoCert.BackColor = Color.AliceBlue
            txCSD_NoCert.ForeColor = Color.Navy
        Else
            txCSD_NoCert.BackColor = Color.Red
            txCSD_NoCert.ForeColor = Color.White
        End If
        If txCSD_Verif_RFC.Text = "Existe correspondencia entre el Certificado y el RFC" Then
            txCSD_Verif_RFC.BackColor = Color.AliceBlue
            txCSD_Verif_RFC.ForeColor = Color.Navy
        Else
            txCSD_Verif_RFC.BackColor = Color.Red
            txCSD_Verif_RFC.ForeColor = Color.White
        End If
        If txCSD_Verif_Pass.Text = "Contraseña Correcta" Then
            txCSD_Verif_Pass.BackColor = Color.AliceBlue
            txCSD_Verif_Pass.ForeColor = Color.Navy
        Else
            txCSD_Verif_Pass.BackColor = Color.Red
            txCSD_Verif_Pass.ForeColor = Color.White
        End If
        If txCSD_Verif_key.Text = "Existe correspondencia entre el Certificado y la Clave Privada" Then
            txCSD_Verif_key.BackColor = Color.AliceBlue
            txCSD_Verif_key.ForeColor = Color.Navy
        Else
            txCSD_Verif_key.BackColor = Color.Red
            txCSD_Verif_key.ForeColor = Color.White
        End If

        ' Only a successful verification writes the values back. Otherwise the boxes keep their
        ' new text and colours, but nothing is saved.
        If Valido Then
            TabPage2.Select()

            ' Grabar los datos 
            Dim CmdB As New OleDb.OleDbCommandBuilder(Adap3)
            ' The row is looked up again in Ds3, and each TextBox on TabPage2 writes into the
            ' column named by its Tag. Dates are stored as Date values rather than their displayed
            ' text, and boxes with an empty Tag are skipped.
            Row = Ds3.Tables("EM_CSD").Rows.Find(IdCSD_Act)
            Row.BeginEdit()
            For Each Ctrl As Control In TabPage2.Controls
                If Ctrl.GetType Is GetType(TextBox) Then
                    With CType(Ctrl, TextBox)
                        If .Name = txCSD_Val_Ini.Name Then
                            Row.Item(.Tag) = CSD_Inicio
                        ElseIf .Name = txCSD_Val_Fin.Name Then
                            Row.Item(.Tag) = CSD_Fin
                        ElseIf .Name = txCSD_Tipo.Name Then
                            ' The type keeps its stored short code; the box shows the long label.
                        Else
                            If .Tag <> "" Then Row.Item(.Tag) = .Text
                        End If
                    End With
                End If
            Next
            Row.EndEdit()

            ' Update sends the edited row through the commands generated by CmdB, and
            ' AcceptChanges then marks Ds3 as unchanged.
            Adap3.Update(Ds3, "EM_CSD")
            Ds3.AcceptChanges()
        End If

        ' Runs on every path past the checks, whether or not verification succeeded, using the
        ' serial that named any written files.
        pfCSD_BorrarTemp(CSD_Ser_Act)
    End Sub

    Private Sub frmEM_CSD_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Keeps the menu item's check mark in step with whether the form is open; Load sets it.
        frmAP_Menu.tsmi_EM_CSD.Checked = False
    End Sub

    Private Sub frmEM_CSD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' subCtrIni returns True on failure, in which case the form closes before the menu item is
        ' checked.
        If subCtrIni() Then
            Me.Close()
            Exit Sub
        End If
        ' Called directly so the tab control and grid fill the panel from the first display.
        frmEM_CSD_Resize(Me, e)
        frmAP_Menu.tsmi_EM_CSD.Checked = True
    End Sub

    Private Sub frmEM_CSD_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Each control's Left offset is reused as its margin. For example, TabControl1.Left of 8
        ' on a 600-wide panel gives a width of 584 and leaves an 8-pixel gap at the bottom too.
        TabControl1.Width = Panel1.Width - TabControl1.Left * 2
        TabControl1.Height = Panel1.Height - TabControl1.Top - TabControl1.Left
        grdCSD.Width = TabPage1.Width - grdCSD.Left * 2
        grdCSD.Height = TabPage1.Height - grdCSD.Top - grdCSD.Left

        Dim Ctrl As Control
        For Each Ctrl In TabPage2.Controls
            ' Each TextBox stretches toward the tab's right edge, keeping a right margin equal to
            ' lbCSD_Tipo's left position.
            If Ctrl.GetType Is GetType(TextBox) Then Ctrl.Width = TabPage2.Width - Ctrl.Left - lbCSD_Tipo.Left
        Next
    End Sub

    Private Sub grdCSD_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCSD.DoubleClick
        Dim Valor As String
        Dim blnActivo As Boolean = False
        If grdCSD.CurrentRow Is Nothing Then Exit Sub
        ' The active flag may arrive as "True" or as a number. "True" is mapped to -1 so both
        ' forms go through the same numeric test, and only -1 counts as active; an empty or
        ' non-numeric value means inactive.
        Valor = grdCSD(iColActivo, grdCSD.CurrentRow.Index).Value
        If Valor = "True" Then Valor = "-1"
        If Valor <> "" Then
            If IsNumeric(Valor) Then
                blnActivo = (Valor = -1)
            End If
        End If
        ' Double-clicking the row that is already active does nothing.
        If blnActivo Then Exit Sub

        Dim CSD_Cer As String = grdCSD(iColNoCert, grdCSD.CurrentRow.Index).Value

        If MsgBox("¿ Desea hacer activo el CSD con número: " & CSD_Cer & " ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then Exit Sub
        ' Activation is keyed on the serial number, not the ID, and the list is then reloaded to
        ' show the new flag.
        pfrEM_CSD_Activo2(CSD_Cer)
        subCargarDatos()
    End Sub

    Private Sub grdCSD_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdCSD.SelectionChanged
        ' Every selection change updates IdCSD_Act and the button states.
        subCambioLinea()
    End Sub

    Private Sub TabPage1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.GotFocus, TabPage2.GotFocus
        ' Both tab pages rerun the layout when they get focus.
        frmEM_CSD_Resize(sender, e)
    End Sub

    Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txCSD_Verif_key.GotFocus, txCSD_Verif_Pass.GotFocus, txCSD_Verif_RFC.GotFocus, txCSD_UsoExt.GotFocus, txCSD_Uso.GotFocus, txCSD_Val_Fin.GotFocus, txCSD_Val_Ini.GotFocus, txCSD_NoCert.GotFocus, txCSD_Tipo.GotFocus
        Dim Txt As TextBox = sender
        ' Each box's label is found by replacing its first two characters with "lb", so txCSD_Uso
        ' gives lbCSD_Uso. A box without such a label yields Nothing.
        Dim LB As Label = Txt.Parent.Controls("lb" & Mid(Txt.Name, 3))
        pfcTx_Foco(LB, "Az2", True, Txt, False, Nothing, 0, 0)
    End Sub

    Private Sub tx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txCSD_Verif_key.KeyDown, txCSD_Verif_Pass.KeyDown, txCSD_Verif_RFC.KeyDown, txCSD_UsoExt.KeyDown, txCSD_Uso.KeyDown, txCSD_Val_Fin.KeyDown, txCSD_Val_Ini.KeyDown, txCSD_NoCert.KeyDown, txCSD_Tipo.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' KeyCode carries no modifiers, so Shift+Enter also reaches this point. Back is True
            ' only in that case, which moves focus to the previous control instead of the next.
            Dim Back As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            Me.SelectNextControl(DirectCast(Me.ActiveControl, TextBox), Not Back, True, True, True)
            ' Marking the key handled and suppressed stops the Enter from being passed on to the
            ' TextBox.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub tx_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txCSD_Verif_key.LostFocus, txCSD_Verif_Pass.LostFocus, txCSD_Verif_RFC.LostFocus, txCSD_UsoExt.LostFocus, txCSD_Uso.LostFocus, txCSD_Val_Fin.LostFocus, txCSD_Val_Ini.LostFocus, txCSD_NoCert.LostFocus, txCSD_Tipo.LostFocus
        Dim Txt As TextBox = sender
        Dim LB As Label = Txt.Parent.Controls("lb" & Mid(Txt.Name, 3))
        ' Restores the label to the Neg style when the box loses focus.
        pfcTx_Foco(LB, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

#Region "Métodos"
    ''' <summary>
    ''' Returns True on any error after showing the message, which makes Load close the form.
    ''' Setting chkCertDirecto.Checked raises CheckedChanged when the value differs, and that saves
    ''' the setting again.
    ''' </summary>
    Private Function subCtrIni() As Boolean
        On Error GoTo ErrTrap

        Dim Msg As String = "Error al cargar los datos de los Certificados de Sello Digital de la Empresa"

        subCargarDatos()

        subVerificarEstado()
        chkCertDirecto.Checked = AP_CertDirecto
        Exit Function
ErrTrap:
        If Err.Number <> 0 Then Msg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(Msg, MsgBoxStyle.Critical, Me.Text)
        Return True
        Resume Next
        Exit Function
    End Function

    ''' <summary>
    ''' Returns True on failure. Order matters here: IdCSD_Act is reset before loading, and the
    ''' column loop records iColId, iColNoCert and iColActivo. Only after that do subCambioLinea and
    ''' subVerificarEstado read the grid using those indices.
    ''' </summary>
    Private Function subCargarDatos() As Boolean
        On Error GoTo ErrTrap

        Dim Msg As String = "Error al cargar los datos de los Certificados de Sello Digital de la Empresa"

        IdCSD_Act = -1
        If pfrEM_CSD_DataSet(adapterEMA_CSD, dsEMA_CSD, IdCSD_Act) Then Return True

        ' If the dataset is Nothing, execution runs past this block into ErrTrap with no error
        ' set, which shows this message and returns True.
        If dsEMA_CSD Is Nothing Then
            Msg = "No ha sido posible cargar los datos de los Certificados de Sello Digital de la Empresa"
        Else
            Dim Row As DataRow
            ' The detail boxes always show the first row of the table, not the row selected in the
            ' grid.
            If dsEMA_CSD.Tables("EM_CSD").Rows.Count > 0 Then
                Row = dsEMA_CSD.Tables("EM_CSD").Rows(0)
            Else
                Row = Nothing
            End If

            Dim Ctrl As Control
            For Each Ctrl In TabPage2.Controls
                If Ctrl.GetType Is GetType(TextBox) Then
                    Dim Caja As TextBox = Ctrl
                    With Caja
                        ' Boxes with no Tag are left as they are. With no rows, or with a DBNull
                        ' value, the box is cleared, so Row.Item is read only when at least one
                        ' row exists.
                        If .Tag = "" Then
                        ElseIf dsEMA_CSD.Tables("EM_CSD").Rows.Count < 1 Then
                            .Text = ""
                        ElseIf IsDBNull(Row.Item(Caja.Tag)) Then
                            .Text = ""
                        Else
                            ' Dates are formatted with FSL-HL, and a stored CSD_Tipo of "CSD" is
                            ' shown as the long label, which cmdValidar does not write back.
                            If .Tag = "CSD_Inicio" Or .Tag = "CSD_Fin" Then
                                .Text = pffFecha(Row.Item(Caja.Tag), "FSL-HL", True)
                            ElseIf .Tag = "CSD_Tipo" And Row.Item(Caja.Tag) = "CSD" Then
                                .Text = "Certificado de Sello Digital (CSD)"
                            Else
                                .Text = Row.Item(Caja.Tag)
                            End If
                        End If
                    End With
                End If
            Next

            If txCSD_Tipo.Text = "CSD" Or txCSD_Tipo.Text = "Certificado de Sello Digital (CSD)" Then
                txCSD_Tipo.Text = "Certificado de Sello Digital (CSD)"
                txCSD_Tipo.BackColor = Color.AliceBlue
                txCSD_Tipo.ForeColor = Color.Navy
            Else
                txCSD_Tipo.BackColor = Color.Red
                txCSD_Tipo.ForeColor = Color.White
            End If
            If txCSD_NoCert.Text.Length = 20 Then
                txCSD_NoCert.BackColor = Color.AliceBlue
                txCSD_NoCert.ForeColor = Color.Navy
            Else
                txCSD_NoCert.BackColor = Color.Red
                txCSD_NoCert.ForeColor = Color.White
            End If
            If txCSD_Verif_RFC.Text = "Existe correspondencia entre el Certificado y el RFC" Then
                txCSD_Verif_RFC.BackColor = Color.AliceBlue
                txCSD_Verif_RFC.ForeColor = Color.Navy
            Else
                txCSD_Verif_RFC.BackColor = Color.Red
                txCSD_Verif_RFC.ForeColor = Color.White
            End If
            If txCSD_Verif_Pass.Text = "Contraseña Correcta" Then
                txCSD_Verif_Pass.BackColor = Color.AliceBlue
                txCSD_Verif_Pass.ForeColor = Color.Navy
            Else
                txCSD_Verif_Pass.BackColor = Color.Red
                txCSD_Verif_Pass.ForeColor = Color.White
            End If
            If txCSD_Verif_key.Text = "Existe correspondencia entre el Certificado y la Clave Privada" Then
                txCSD_Verif_key.BackColor = Color.AliceBlue
                txCSD_Verif_key.ForeColor = Color.Navy
            Else
                txCSD_Verif_key.BackColor = Color.Red
                txCSD_Verif_key.ForeColor = Color.White
            End If

            ' Datos de la empresa seleccionada
            Dim Adap3 As New OleDb.OleDbDataAdapter
            Dim Ds3 As New DataSet

            If pfrEM_CSD_DataSet3(Adap3, Ds3) Then Return True
            ' The grid is bound to a separately loaded table, not to dsEMA_CSD.
            grdCSD.DataSource = Ds3.Tables("EM_CSD")
            grdCSD.DefaultCellStyle.NullValue = "-"

            grdCSD.AllowUserToAddRows = False
            grdCSD.AllowUserToDeleteRows = False
            grdCSD.AllowUserToOrderColumns = True
            grdCSD.ReadOnly = True
            grdCSD.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            grdCSD.MultiSelect = False
            grdCSD.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            grdCSD.AllowUserToResizeColumns = True
            grdCSD.AllowUserToResizeRows = False
            grdCSD.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
            grdCSD.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grdCSD.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grdCSD.RowsDefaultCellStyle.BackColor = Color.LightCyan
            grdCSD.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke

            ' Columns are matched by name, so their order in the table does not matter. Any column
            ' not listed is hidden, including the certificate and key data read in cmdValidar.
            For iCont As Integer = 0 To grdCSD.ColumnCount - 1
                Select Case grdCSD.Columns(iCont).Name
                    Case "IdCSD"
                        grdCSD.Columns(iCont).Width = grdCSD.Columns(iCont).MinimumWidth
                        grdCSD.Columns(iCont).Visible = False
                        iColId = iCont
                    Case "CSD_Serie"
                        grdCSD.Columns(iCont).Width = 150
                        grdCSD.Columns(iCont).HeaderText = "Número de Serie"
                        grdCSD.Columns(iCont).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        iColNoCert = iCont
                    Case "CSD_Tipo"
                        grdCSD.Columns(iCont).Width = 100
                        grdCSD.Columns(iCont).HeaderText = "Tipo"
                        grdCSD.Columns(iCont).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case "CSD_Inicio"
                        grdCSD.Columns(iCont).Width = 150
                        grdCSD.Columns(iCont).HeaderText = "Inicio de Vigencia"
                        ' Dates show as day-month-year followed by hh, the 12-hour hour field,
                        ' with no AM/PM marker.
                        grdCSD.Columns(iCont).DefaultCellStyle.Format = "d'-'MMM'-'yyyy' 'hh:mm:ss"
                        grdCSD.Columns(iCont).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case "CSD_Fin"
                        grdCSD.Columns(iCont).Width = 150
                        grdCSD.Columns(iCont).HeaderText = "Final de Vigencia"
                        grdCSD.Columns(iCont).DefaultCellStyle.Format = "d'-'MMM'-'yyyy' 'hh:mm:ss"
                        grdCSD.Columns(iCont).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case "CSD_Act"
                        grdCSD.Columns(iCont).Width = 80
                        grdCSD.Columns(iCont).HeaderText = "Activo"
                        grdCSD.Columns(iCont).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        iColActivo = iCont
                    Case Else
                        grdCSD.Columns(iCont).Width = grdCSD.Columns(iCont).MinimumWidth
                        grdCSD.Columns(iCont).Visible = False
                End Select
                grdCSD.Columns(iCont).ReadOnly = True
            Next
            ' Focusing the grid and calling subCambioLinea sets IdCSD_Act from the current row,
            ' which subVerificarEstado then uses for the buttons.
            grdCSD.Select()
            subCambioLinea()
            subVerificarEstado()
            Exit Function
        End If
' Reached both by errors and by the Nothing-dataset case above. Err.Number is 0 in that case, so
' only the message text is shown.
ErrTrap:
        If Err.Number <> 0 Then Msg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(Msg, MsgBoxStyle.Critical, Me.Text)
        Return True
        Resume Next
        Exit Function

    End Function

    Private Function subGuardarDatos() As Boolean
        ' Passes IdCSD_Act to pfrEM_CSD_Activo and reloads so the grid and boxes reflect the
        ' stored data. No value is returned explicitly, so the result is False.
        pfrEM_CSD_Activo(IdCSD_Act)

        subCargarDatos()
    End Function

    Private Sub chkCertDirecto_CheckedChanged(sender As Object, e As EventArgs) Handles chkCertDirecto.CheckedChanged
        ' The setting is saved as "Si" or "No" and then read back, so AP_CertDirecto is True for
        ' any stored value other than "No".
        pfrEM_Config_Guardar("CertDirect", If(chkCertDirecto.Checked, "Si", "No"))
        AP_CertDirecto = pfrEM_Config("CertDirect") <> "No"
    End Sub

    Private Function subVerificarEstado() As Boolean
        On Error GoTo ErrTrap

        ' Definir el estado actual de los textbox
        Dim boEditable As Boolean = False
        ' boEditable is not changed in this function, so every TextBox directly inside Panel1
        ' becomes read-only with an AliceBlue background.
        Dim Ctrl As Control
        For Each Ctrl In Panel1.Controls
            If Ctrl.GetType Is GetType(TextBox) Then
                With CType(Ctrl, TextBox)
                    .ReadOnly = Not boEditable
                    .BackColor = IIf(boEditable, Color.White, Color.AliceBlue)
                End With
            End If
        Next

        Dim CSD_Activo As Boolean = False

        If grdCSD.CurrentRow IsNot Nothing Then
            ' Same active-flag test as in grdCSD_DoubleClick: "True" or -1 means active.
            Dim Valor As String = grdCSD(iColActivo, grdCSD.CurrentRow.Index).Value
            If Valor = "True" Then
                Valor = "-1"
            End If
            If Valor <> "" Then
                If IsNumeric(Valor) Then
                    CSD_Activo = (Valor = -1)
                End If
            End If
        End If

        ' Validation needs a selected row that is also the active one, while deletion needs only a
        ' selected row. Both require IdCSD_Act above 0, so the -1 set after a reset disables them.
        cmdValidar.Enabled = IdCSD_Act > 0 And CSD_Activo
        cmdEliminar.Enabled = IdCSD_Act > 0
        cmdNuevo.Visible = True
        cmdSalir.Enabled = True

        Exit Function
ErrTrap:
        MsgBox("Error al verificar el estado de los controles de la Empresa" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Return True
        Resume Next
    End Function

    Private Sub subCambioLinea()
        ' With no rows or no current row, IdCSD_Act keeps its previous value.
        If grdCSD.Rows.Count < 1 Then Exit Sub
        If grdCSD.CurrentRow Is Nothing Then Exit Sub
        Dim Valor As String = grdCSD(iColId, grdCSD.CurrentRow.Index).Value

        ' An empty or non-numeric ID cell also leaves IdCSD_Act unchanged and skips the button
        ' refresh.
        If Valor = "" Or Not IsNumeric(Valor) Then Exit Sub

        IdCSD_Act = CLng(Valor)

        subVerificarEstado()
    End Sub
#End Region

End Class

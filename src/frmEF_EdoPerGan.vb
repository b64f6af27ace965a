''' <summary>
''' Builds a period income statement in the grid grdEF, with income ("Ing"), cost ("Cos") and
''' expense ("Gas") sections, a "SUMAN" subtotal per section and a final "UTILIDAD (PERDIDA)" row.
''' The period comes either from the month of dtPeriodo or from cbPeriodo, and boCB_Periodo chooses
''' which one; subCargarDatos keeps iPeriodo and iCB_Periodo in step. Every reload goes through
''' subCargarDatos, which returns True when the load is aborted or fails. While subCargarDatos runs,
''' boEnProceso is True, so the change handlers ignore the control values it sets itself.
''' subActualiza only sets boPendiente, and the next focus event on the form or on either period
''' control does the reload.
''' </summary>
Public Class frmEF_EdoPerGan
    ''' <summary>
    ''' Set by frm_Load when the first load returns True; frm_VisibleChanged then closes the form.
    ''' </summary>
    Dim boCerrarForm As Boolean
    ''' <summary>
    ''' Starts True, so the period change handlers do nothing until frm_Load finishes.
    ''' subCargarDatos sets it again for the whole reload.
    ''' </summary>
    Dim boEnProceso As Boolean = True
    ''' <summary>
    ''' Month (1 to 12) of the fiscal year that the grid currently shows.
    ''' </summary>
    Dim iPeriodo As Integer = 0
    ''' <summary>
    ''' Does not reload at once; the next GotFocus on the form, cbPeriodo or dtPeriodo sees
    ''' boPendiente and calls subCargarDatos.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub
    ''' <summary>
    ''' Cleared by subCargarDatos only after the balance checks pass, so an aborted reload stays
    ''' pending.
    ''' </summary>
    Dim boPendiente As Boolean = False

    ''' <summary>
    ''' Runs a pending reload first, then highlights the label that goes with the combo box.
    ''' </summary>
    Private Sub cb_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPeriodo.GotFocus
        If boPendiente Then
            Call subCargarDatos(False)
        End If

        Dim tx As System.Windows.Forms.ComboBox = sender

        ' The label name is derived from the control name: "cbPeriodo" drops its first two
        ' characters and becomes "lbPeriodo".
        Dim lb As String = "lb" & Mid(tx.Name, 3)

        ' A trailing 1 or 2 is stripped, so "cbPeriodo1" would also map to "lbPeriodo".
        If Mid(lb, lb.Length) = "1" Or Mid(lb, lb.Length) = "2" Then lb = Mid(lb, 1, lb.Length - 1)
        Dim lbFocus As Label = tx.Parent.Controls.Item(lb)
        pfcTx_Foco(lbFocus, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Makes Enter act like Tab, and Shift+Enter like Shift+Tab. All other keys pass through
    ''' untouched.
    ''' </summary>
    Private Sub cb_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cbPeriodo.KeyDown
        If eventArgs.KeyCode <> Keys.Enter Then Exit Sub

        ' KeyCode holds no modifier bits, so Shift+Enter passes the check above, and Modifiers
        ' tells the two cases apart.
        Dim boShiftTab As Boolean = (eventArgs.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso eventArgs.Modifiers = Keys.Shift

        Dim ActiveCB As System.Windows.Forms.ComboBox
        ' Focus only moves when the active control really is a ComboBox. The key is swallowed in
        ' either case.
        If Me.ActiveControl.GetType Is GetType(System.Windows.Forms.ComboBox) Then
            ActiveCB = Me.ActiveControl
            Me.SelectNextControl(ActiveCB, Not boShiftTab, True, True, True)
        End If

        ' Suppressing the key press keeps Enter from reaching the combo box after focus has moved.
        eventArgs.Handled = True
        eventArgs.SuppressKeyPress = True
    End Sub
    ''' <summary>
    ''' Restores the label style by the same name mapping that cb_GotFocus uses.
    ''' </summary>
    Private Sub cb_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPeriodo.LostFocus
        Dim tx As System.Windows.Forms.ComboBox = sender

        Dim lb As String = "lb" & Mid(tx.Name, 3)

        If Mid(lb, lb.Length) = "1" Or Mid(lb, lb.Length) = "2" Then lb = Mid(lb, 1, lb.Length - 1)
        Dim lbFocus As Label = tx.Parent.Controls.Item(lb)
        pfcTx_Foco(lbFocus, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Reloads only on a real user change to a different period. Values set during subCargarDatos
    ''' are ignored through boEnProceso.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbPeriodo.SelectedIndexChanged
        If boEnProceso Then Exit Sub

        Dim cb As ComboBox = sender
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub

        Dim id_Dato As Integer = cb.SelectedIndex
        If id_Dato < 0 Then Exit Sub

        ' Storing the new value in iCB_Periodo before the reload matters because subCargarDatos
        ' copies it into iPeriodo when the combo mode is active.
        If cb.Name = cbPeriodo.Name Then
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = cbPeriodo.SelectedValue
                Call subCargarDatos(False)
            End If

        End If
    End Sub
    ''' <summary>
    ''' True means the period comes from cbPeriodo, False means it comes from the month of
    ''' dtPeriodo. It is read from and saved to the "EF_ePerGan" setting.
    ''' </summary>
    Dim boCB_Periodo As Boolean = False
    ''' <summary>
    ''' Period selected in cbPeriodo, kept equal to iPeriodo after each reload.
    ''' </summary>
    Dim iCB_Periodo As Integer = 0
    ''' <summary>
    ''' Switches between date picker mode and combo mode.
    ''' </summary>
    Private Sub cmdCambioFecha_Click(sender As Object, e As EventArgs) Handles cmdCambioFecha.Click
        boCB_Periodo = Not boCB_Periodo
        ' When the two controls hold different periods, the reload takes the newly active one. For
        ' example, with the picker in March (iPeriodo 3) and the combo at 5, switching to combo
        ' mode reloads period 5. subVerificarEstado then swaps which control is visible.
        If iPeriodo <> iCB_Periodo Then Call subCargarDatos(False)
        Call subVerificarEstado()
    End Sub

    Private Sub chkDesglose_CheckedChanged(sender As Object, e As EventArgs) Handles chkDesglose.CheckedChanged
        ' The ISR determination mode requires the breakdown, so the box cannot stay unchecked
        ' while chkManejoDeterminaISR is checked.
        If chkManejoDeterminaISR.Checked And chkDesglose.Checked = False Then chkDesglose.Checked = True

        subCargarDatos(False)
    End Sub

    Private Sub chkManejoDeterminaISR_CheckedChanged(sender As Object, e As EventArgs) Handles chkManejoDeterminaISR.CheckedChanged
        If chkManejoDeterminaISR.Checked And chkDesglose.Checked = False Then chkDesglose.Checked = True
        ' Forces the breakdown on in ISR mode, stores the choice as "Si"/"No", and rebuilds the
        ' grid with the other account filter.
        Call pfrCFDI_EM_Config_Guardar("EF_CtaISR", If(chkManejoDeterminaISR.Checked, "Si", "No"))
        subCargarDatos(False)
    End Sub

    Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
        ' The export title is the period label plus the text of whichever period control is
        ' active.
        Dim sTitulo As String = lbPeriodo.Text & " " & If(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text)

        pfcEX_Excel({Me.Text, sTitulo}, grdEF, New String() {}, 0, "", False, True, False)
    End Sub
    ''' <summary>
    ''' The four navigation buttons keep the current column and move only the row, then refresh the
    ''' button states.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Primero.Click
        If grdEF.Rows.Count < 1 Then Exit Sub

        Dim Fldlngcol As Integer = grdEF.CurrentCell.ColumnIndex
        Dim Fldlngrow As Integer = grdEF.CurrentCell.RowIndex

        ' Already on the first row, so nothing changes.
        If Fldlngrow = 0 Then Exit Sub

        grdEF.CurrentCell = grdEF(Fldlngcol, 0)

        Call subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Moves one row up, unless the current row is row 0.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Anterior.Click
        If grdEF.Rows.Count < 1 Then Exit Sub

        Dim Fldlngcol As Integer = grdEF.CurrentCell.ColumnIndex
        Dim Fldlngrow As Integer = grdEF.CurrentCell.RowIndex

        If Fldlngrow = 0 Then Exit Sub

        Fldlngrow = Fldlngrow - 1
        grdEF.CurrentCell = grdEF(Fldlngcol, Fldlngrow)
        Call subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Moves one row down, unless the current row is the last one.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Siguiente.Click
        If grdEF.Rows.Count < 1 Then Exit Sub

        Dim Fldlngcol As Integer = grdEF.CurrentCell.ColumnIndex
        Dim Fldlngrow As Integer = grdEF.CurrentCell.RowIndex

        ' The last valid index is Rows.Count - 1; for example, with 12 rows the cursor stops at
        ' row 11.
        If Fldlngrow = grdEF.Rows.Count - 1 Then Exit Sub

        Fldlngrow = Fldlngrow + 1
        grdEF.CurrentCell = grdEF(Fldlngcol, Fldlngrow)

        Call subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Jumps to the last row while keeping the current column.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Ultimo.Click
        If grdEF.Rows.Count < 1 Then Exit Sub

        Dim Fldlngcol As Integer = grdEF.CurrentCell.ColumnIndex
        Dim Fldlngrow As Integer = grdEF.CurrentCell.RowIndex

        If Fldlngrow = grdEF.Rows.Count - 1 Then Exit Sub

        Fldlngrow = grdEF.Rows.Count - 1
        grdEF.CurrentCell = grdEF(Fldlngcol, Fldlngrow)

        Call subVerificarEstado()
    End Sub
    ''' <summary>
    ''' Rebuilds the grid for the current period and settings.
    ''' </summary>
    Private Sub cmdPDF_Click(sender As Object, e As EventArgs) Handles cmdPDF.Click
        Call subCargarDatos(False)
    End Sub
    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs a pending reload, then highlights the matching label. The picker name maps the same
    ''' way: "dtPeriodo" becomes "lbPeriodo".
    ''' </summary>
    Private Sub dtPeriodo_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtPeriodo.GotFocus
        If boPendiente Then
            Call subCargarDatos(False)
        End If

        Dim tx As System.Windows.Forms.DateTimePicker = sender

        Dim lb As String = "lb" & Mid(tx.Name, 3)

        Dim lbFocus As Label = tx.Parent.Controls.Item(lb)
        pfcTx_Foco(lbFocus, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub
    ''' <summary>
    ''' Enter moves focus forward and Shift+Enter moves it back. The key is then swallowed.
    ''' </summary>
    Private Sub dtPeriodo_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles dtPeriodo.KeyDown
        If eventArgs.KeyCode <> Keys.Enter Then Exit Sub

        Dim boShiftTab As Boolean = (eventArgs.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso eventArgs.Modifiers = Keys.Shift

        Dim ActiveDT As System.Windows.Forms.DateTimePicker
        ' The cast assumes the active control is the DateTimePicker that raised the event.
        ActiveDT = Me.ActiveControl
        Me.SelectNextControl(ActiveDT, Not boShiftTab, True, True, True)

        eventArgs.Handled = True
        eventArgs.SuppressKeyPress = True
    End Sub
    ''' <summary>
    ''' Restores the label style once the picker loses focus.
    ''' </summary>
    Private Sub dtPeriodo_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtPeriodo.LostFocus
        Dim tx As System.Windows.Forms.DateTimePicker = sender

        Dim lb As String = "lb" & Mid(tx.Name, 3)

        Dim lbFocus As Label = tx.Parent.Controls.Item(lb)
        pfcTx_Foco(lbFocus, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Only a change of month triggers a reload; picking another day in the same month is ignored.
    ''' Min/MaxDate limit the picker to the fiscal year, so the month identifies the period.
    ''' </summary>
    Private Sub dtSelect_ValueChanged(sender As Object, e As EventArgs) Handles dtPeriodo.ValueChanged
        If boEnProceso Then Exit Sub

        If dtPeriodo.Value.Month <> iPeriodo Then
            iPeriodo = dtPeriodo.Value.Month
            Call subCargarDatos(False)
        End If
    End Sub

    ''' <summary>
    ''' Unchecks the menu item and saves the period mode ("S"/"N") and the ISR mode ("Si"/"No") for
    ''' the next time the form opens.
    ''' </summary>
    Private Sub frm_Close(sender As Object, e As System.EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_EF_EdoPerGan.Checked = False

        Call pfrEM_Config_Guardar("EF_ePerGan", If(boCB_Periodo, "S", "N"))

        Call pfrEM_Config_Guardar("EF_CtaISR", If(chkManejoDeterminaISR.Checked, "Si", "No"))
    End Sub
    Private Sub frm_GotFocus(sender As Object, e As System.EventArgs) Handles Me.GotFocus
        If boPendiente Then
            Call subCargarDatos(False)
        End If
    End Sub
    ''' <summary>
    ''' The first load runs with boInicio True, which sets up the period controls and reads the
    ''' saved settings before the grid is filled.
    ''' </summary>
    Private Sub frm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        boEnProceso = True
        boCerrarForm = False

        ' A True result means the load aborted or failed, so the form is marked to be closed once
        ' it becomes visible.
        If subCargarDatos(True) = True Then
            boCerrarForm = True
            Exit Sub
        End If

        frmAP_Menu.tsmi_EF_EdoPerGan.Checked = True

        ' The size is 80% of the menu form: a menu of 1000 by 800 gives a form of 800 by 640.
        Dim lngAlto As Long = frmAP_Menu.Height
        Dim lngAncho As Long = frmAP_Menu.Width
        Me.Height = lngAlto * 0.8
        Me.Width = lngAncho * 0.8

        Me.Top = 0
        Me.Left = 0

        ' From here on, user changes to the period controls trigger reloads.
        boEnProceso = False
    End Sub
    ''' <summary>
    ''' Keeps the grid inside Panel2 with a margin equal to its Left on both sides and at the
    ''' bottom. For example, with a panel 600 wide, Left 8 and Top 40, the width is 584; with a
    ''' panel height of 400, the height is 352.
    ''' </summary>
    Private Sub frm_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize
        grdEF.Width = Panel2.Width - grdEF.Left * 2
        grdEF.Height = Panel2.Height - grdEF.Top - grdEF.Left
    End Sub
    ''' <summary>
    ''' The close requested by frm_Load happens here. Otherwise the grid is resized to the current
    ''' panel.
    ''' </summary>
    Private Sub frm_VisibleChanged(sender As System.Object, e As System.EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then
            Me.Close()
        Else
            frm_Resize(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Runs a pending reload when this grid gets focus.
    ''' </summary>
    Private Sub grdXML_GotFocus(sender As Object, e As System.EventArgs)
        If boPendiente Then
            Call subCargarDatos(False)
        End If
    End Sub
    ''' <summary>
    ''' Runs a pending reload, then refreshes the navigation buttons for the new selection.
    ''' </summary>
    Private Sub grdEMS_SelectionChanged(sender As Object, e As System.EventArgs)
        If boPendiente Then
            Call subCargarDatos(False)
        End If

        Call subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Clicking this label makes the ISR mode check box visible even when that mode is off.
    ''' </summary>
    Private Sub lbING_Informativo_Click(sender As Object, e As EventArgs) Handles lbING_Informativo.Click
        chkManejoDeterminaISR.Visible = True
    End Sub

    ''' <summary>
    ''' Returns False on success and True when a balance check, a data set load or an error stops
    ''' it. In every case it leaves boEnProceso False. Rows are added through subCreaRenglon, and
    ''' each style code sets how a row looks.
    ''' </summary>
    Private Function subCargarDatos(ByVal boInicio As Boolean) As Boolean
        On Error GoTo HayError

        boEnProceso = True
        ' Unless the fiscal year is closed, balances are checked first. Each path that returns
        ' True leaves the grid untouched and clears boEnProceso.
        If AP_Cierre_Ejercicio = False Then
            ' Or evaluates both sides, so pfrPol_VerifSaldos runs even when AP_MesRecalculo is 1
            ' or more.
            If AP_MesRecalculo >= 1 Or pfrPol_VerifSaldos() = True Then
                If pfrPol_RecalcSaldos(AP_MesRecalculo) = True Then
                    boEnProceso = False
                    Return True
                Else
                    ' Reached when pfrPol_RecalcSaldos returns something other than True. If
                    ' pfrPol_VerifSaldos(True) then returns True, pfrCC_Afectables runs with this
                    ' form's name and the load aborts.
                    If pfrPol_VerifSaldos(True) = True Then
                        Call pfrCC_Afectables(True, Me.Name)
                        boEnProceso = False
                        Return True
                    End If
                End If
            End If
        End If
        ' Cleared here so that focus events raised while the grid is rebuilt do not start another
        ' reload.
        boPendiente = False

        Dim dsTB As DataSet
        Dim dsCC As DataSet
        Dim dsTCD As DataSet

        Dim dUtilidad As Double
        Dim dPeriodo As Double
        Dim dAcumUtil As Double
        Dim dAcumPeriodo As Double

        If boInicio Then
            Dim iEjercicio As Integer = AP_Ejercicio
            ' Limits the picker to the fiscal year AP_Ejercicio, so its month alone selects the
            ' period.
            dtPeriodo.MinDate = DateSerial(iEjercicio, 1, 1)
            dtPeriodo.MaxDate = DateSerial(iEjercicio, 12, 31)

            Call pfrEM_Periodo()
            ' The starting period is AP_Ejercicio_Periodo, read after the call to pfrEM_Periodo.
            iPeriodo = AP_Ejercicio_Periodo

            Dim dt As Date = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)
            If dt < dtPeriodo.MinDate Then dt = dtPeriodo.MinDate
            dtPeriodo.Value = DateSerial(iEjercicio, AP_Ejercicio_Periodo, 1)

            ' Fills cbPeriodo for the fiscal year. Its SelectedValue is compared with iCB_Periodo
            ' as a month number.
            Call pfaCB_Periodo(cbPeriodo, iEjercicio, 3)

            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo

            ' Any stored value other than "N" starts the form in combo mode.
            boCB_Periodo = pfrEM_Config("EF_ePerGan") <> "N"

            ' The check box is only shown when the ISR mode is on; otherwise lbING_Informativo
            ' reveals it.
            chkManejoDeterminaISR.Checked = pfrEM_Config("EF_CtaISR") <> "No"
            chkManejoDeterminaISR.Visible = chkManejoDeterminaISR.Checked
        End If

        ' Enforces the same rule as the check box handlers on every load.
        If chkManejoDeterminaISR.Checked And chkDesglose.Checked = False Then chkDesglose.Checked = True

        ' The active control wins. In combo mode the picker moves to the first day of the combo's
        ' month; otherwise the combo follows iPeriodo. boEnProceso keeps both change handlers from
        ' reacting.
        If boCB_Periodo Then
            iPeriodo = iCB_Periodo

            Dim dt As Date = DateSerial(AP_Ejercicio, iPeriodo, 1)
            dtPeriodo.Value = dt
        Else
            iCB_Periodo = iPeriodo
            cbPeriodo.SelectedValue = iCB_Periodo
        End If

        ' Called with the chosen period before the data sets below are built.
        pfrEF_GeneraMovPeriodo(iPeriodo)

        dsTB = New DataSet
        dsCC = New DataSet
        dsTCD = New DataSet

        ' Either catalog load returning True aborts the reload before the grid is cleared.
        If pfrCC_DataSet3(dsCC, "") = True Then boEnProceso = False : Return True
        If pfrCC_TipoCtaDiff_DataSet(dsTCD, "") = True Then boEnProceso = False : Return True

        ' Empty cells show as blank text.
        grdEF.DefaultCellStyle.NullValue = ""
        grdEF.AllowUserToAddRows = False                'para que no me permita añadir filas el usuario
        grdEF.AllowUserToDeleteRows = False             'para que no me permita borrar filas el usuario
        grdEF.AllowUserToOrderColumns = True            'para que permita mover las columnas (Tambien el header)
        grdEF.ReadOnly = True

        grdEF.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdEF.MultiSelect = False       'para que no me permita seleccionar mas de una celda

        'autoajustar (las columnas s ele hace en el formatting) y (las filas para que sean siempre los mismos tamaño)
        grdEF.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdEF.AllowUserToResizeColumns = True
        grdEF.AllowUserToResizeRows = False

        grdEF.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdEF.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEF.RowHeadersDefaultCellStyle.Font = New System.Drawing.Font(grdEF.Font, FontStyle.Bold)
        grdEF.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        grdEF.RowsDefaultCellStyle.BackColor = Color.White
        grdEF.AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.None

        grdEF.Columns.Item(colPer.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        grdEF.Columns.Item(colAcum.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        grdEF.RowHeadersVisible = False
        ' The grid is rebuilt from scratch on each load.
        grdEF.Rows.Clear()

        ' The running results start at zero. Income adds to them, and costs and expenses subtract.
        dUtilidad = 0
        dPeriodo = 0
        dAcumUtil = 0
        dAcumPeriodo = 0

        ' One pass per section: 1 = income, 2 = costs, 3 = expenses. Each pass ends with a blank
        ' spacer row.
        For Tipo = 1 To 3
            Dim sTipoCta As String = Choose(Tipo, "Ing", "Cos", "Gas")
            Dim sTipoCtaDesc As String = Choose(Tipo, "INGRESOS", "COSTOS", "GASTOS")
            Dim sSQL As String

            If chkManejoDeterminaISR.Checked = False Then
                'Se requiere basarlo en el manejo del Catálogo General Financiero (Manejo del sistema)
                sSQL = String.Format("TipoCuenta = '{0}'", sTipoCta)
            Else
                'Se requiere basarlo en el manejo de Cuentas de la determinación de ISR
                Dim ISR_Integra As Integer = Choose(Tipo, 10, 30, 20)
                ' In ISR mode each section takes two ISR_Integra codes. Choose gives 10 for
                ' income, 30 for costs and 20 for expenses, so costs filter on "ISR_Integra In
                ' (30, 31)".
                sSQL = String.Format("ISR_Integra In ({1}, {2})", sTipoCta, ISR_Integra, ISR_Integra + 1)
            End If


            ' dsTB is refilled with this period and section filter. A True result aborts the whole
            ' load.
            If pfrEF_DataSet(dsTB, iPeriodo, sSQL) = True Then boEnProceso = False : Return True
            ' Accounts of this section taken from dsTCD. They are added after the hierarchy, at
            ' _SaltarTitulos.
            Dim drSC() As DataRow = dsTCD.Tables("Catalogo_Saldo").Select(sSQL)

            Dim sFiltro As String = "IdSubCtaDe = 0"
            ' Top-level rows of the section, the ones with no parent account (IdSubCtaDe = 0).
            Dim drSC2() As DataRow = dsTB.Tables("Catalogo_Saldo").Select(sFiltro)

            Dim sNomCta As String = sTipoCtaDesc
            Dim sImpCta As Double = 0
            Dim sSldCta As Double = 0

            Dim boManejo_Titulos As Boolean = True
            Dim dblTotParcial As Double = 0
            Dim dblTotAcum As Double = 0

            ' With no top-level row, the title comes from the account catalog, or else the default
            ' section name. The hierarchy is skipped and only the dsTCD accounts below are listed.
            If drSC2 Is Nothing OrElse drSC2.Length < 1 Then
                'Verificar si en el Catalogo hay titulo, caso contrario le ponemos el que se encontro en el Saldo
                sFiltro &= " AND TipoCuenta = '" & sTipoCta & "'"
                drSC2 = dsCC.Tables("Catalogo_Cuentas").Select(sFiltro)
                If drSC2 Is Nothing OrElse drSC2.Length < 1 Then
                    sNomCta = sNomCta
                Else
                    sNomCta = drSC2(0)("NomCta")
                End If

                sTipoCtaDesc = sNomCta

                ' The title carries amounts (code -1, shown as zero) and no "SUMAN" row follows
                ' when dsTCD has no accounts for the section. Otherwise the title has blank
                ' amounts (code 1).
                boManejo_Titulos = If(drSC Is Nothing OrElse drSC.Length < 1, False, True)

                'Crear Titulo y salir
                Call subCreaRenglon(sNomCta, 0, 0, If(boManejo_Titulos, 1, -1))
                GoTo _SaltarTitulos
            ElseIf drSC2.Length = 1 Then
                ' A single top-level row gives its own name to the "SUMAN" line; with several, the
                ' generic section name is used.
                sTipoCtaDesc = drSC2(0)("NomCta")
            Else
                sTipoCtaDesc = Choose(Tipo, "INGRESOS", "COSTOS", "GASTOS")
            End If

            ' Walks three levels: top-level titles, their child accounts, and, with the breakdown
            ' on, the grandchildren.
            For a = 0 To drSC2.Length - 1
                sNomCta = drSC2(a)("NomCta")

                Call subCreaRenglon(sNomCta, 0, 0, 1)

                ' The children of the current top-level account.
                sFiltro = "IdSubCtaDe = " & drSC2(a)("IdCta")
                Dim dr() As DataRow = dsTB.Tables("Catalogo_Saldo").Select(sFiltro)
                For a1 As Integer = 0 To dr.Length - 1
                    sNomCta = dr(a1)("NomCta")
                    ' Income is credit minus debit, and costs and expenses are debit minus credit.
                    ' For example, Debe 100 and Haber 350 give 250 for income and -250 for an
                    ' expense.
                    If Tipo = 1 Then
                        sImpCta = dr(a1)("Haber") - dr(a1)("Debe")
                    Else
                        sImpCta = dr(a1)("Debe") - dr(a1)("Haber")
                    End If
                    sSldCta = dr(a1)("Saldo_Final")
                    ' The breakdown decides whether grandchildren are looked up.
                    If chkDesglose.Checked Then
                        'Mostrar Cuentas
                        sFiltro = "IdSubCtaDe = " & dr(a1)("IdCta")
                    Else
                        'No mostrar Cuentas
                        sFiltro = "IdSubCtaDe = -1 AND IdSubCtaDe = 0"

                    End If
                    ' The filter with both -1 and 0 matches no rows, so with the breakdown off
                    ' each child account is added as a leaf below.
                    Dim dr2() As DataRow = dsTB.Tables("Catalogo_Saldo").Select(sFiltro)
                    If dr2 Is Nothing OrElse dr2.Length < 1 Then
                        Call subCreaRenglon(sNomCta, sImpCta, sSldCta, 4)

                        ' Only leaf amounts go into the section totals.
                        dblTotParcial += sImpCta
                        dblTotAcum += sSldCta
                    Else
                        ' An account with sub-accounts becomes a bold header without amounts (code
                        ' 5). Its own amounts are not totalled, so its sub-accounts are not
                        ' counted twice.
                        Call subCreaRenglon(sNomCta, sImpCta, sSldCta, 5)

                        For a2 As Integer = 0 To dr2.Length - 1
                            sNomCta = dr2(a2)("NomCta")
                            If Tipo = 1 Then
                                ' Grandchild amounts are rounded to 2 decimals, both for display
                                ' and for the totals.
                                sImpCta = Math.Round(dr2(a2)("Haber") - dr2(a2)("Debe"), 2)
                            Else
                                sImpCta = Math.Round(dr2(a2)("Debe") - dr2(a2)("Haber"), 2)
                            End If
                            sSldCta = Math.Round(dr2(a2)("Saldo_Final"), 2)

                            Call subCreaRenglon(sNomCta, sImpCta, sSldCta, 0)

                            dblTotParcial += Math.Round(sImpCta, 2)
                            dblTotAcum += Math.Round(sSldCta, 2)
                        Next
                    End If
                Next
            Next

_SaltarTitulos:
            ' Each dsTCD account found in dsTB is added as a bold row and counted in the section
            ' totals.
            If drSC Is Nothing OrElse drSC.Length < 1 Then
            Else
                For b As Integer = 0 To drSC.Length - 1
                    sFiltro = "IdCta = " & drSC(b)("IdCta")
                    Dim drTipoCtaNoEnSaldo() As DataRow = dsTB.Tables("Catalogo_Saldo").Select(sFiltro)
                    If drTipoCtaNoEnSaldo Is Nothing OrElse drTipoCtaNoEnSaldo.Length < 1 Then
                    Else
                        sNomCta = drTipoCtaNoEnSaldo(0)("NomCta")
                        ' The partial amount takes the absolute value here: Debe 100 and Haber 300
                        ' give 200, whatever the section.
                        sImpCta = Math.Abs(drTipoCtaNoEnSaldo(0)("Debe") - drTipoCtaNoEnSaldo(0)("Haber"))
                        sSldCta = drTipoCtaNoEnSaldo(0)("Saldo_Final")
                        Call subCreaRenglon(sNomCta, sImpCta, sSldCta, 4)

                        dblTotParcial += sImpCta
                        dblTotAcum += sSldCta
                    End If
                Next
            End If


            ' The "SUMAN" subtotal row is skipped only on the path where boManejo_Titulos was set
            ' False.
            If boManejo_Titulos Then
                sNomCta = "SUMAN " & sTipoCtaDesc
                Call subCreaRenglon(sNomCta, dblTotParcial, dblTotAcum, 2)
            End If

            ' The income section adds to the result and the other two subtract. For example,
            ' income 1000, costs 400 and expenses 250 give 350 in the partial column.
            If Tipo = 1 Then
                dUtilidad += dblTotParcial
                dAcumUtil += dblTotParcial
                dPeriodo += dblTotAcum
                dAcumPeriodo += dblTotAcum
            Else
                dUtilidad -= dblTotParcial
                dAcumUtil -= dblTotParcial
                dPeriodo -= dblTotAcum
                dAcumPeriodo -= dblTotAcum
            End If
            ' Blank spacer row after each section.
            grdEF.Rows.Add()
        Next

        ' dUtilidad fills the partial column and dPeriodo, built from the Saldo_Final totals,
        ' fills the accumulated column.
        Call subCreaRenglon("UTILIDAD (PERDIDA)", dUtilidad, dPeriodo, 3)
        grdEF.Rows.Add()

        ' Refreshes the navigation buttons and the period control visibility for the new rows.
        Call subVerificarEstado()
        boEnProceso = False

        Return False

HayError:
        ' The error path returns True, so frm_Load closes the form after the message.
        MsgBox("Error al cargar los datos de la Balanza de comprobación" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, vbCritical, Me.Text)
        boEnProceso = False
        subCargarDatos = True
        Exit Function
        Resume
    End Function
    ''' <summary>
    ''' Appends one row. iTitulo selects the style: 1 or -1 is a cyan bold title (1 with blank
    ''' amounts), 4 is a bold name with amounts, 5 is a bold name without amounts, 0 is a plain
    ''' detail row, 2 is a centered "SUMAN" subtotal and 3 is the light blue result row.
    ''' </summary>
    Private Sub subCreaRenglon(ByVal sNomCta As String, ByVal dParcial As Double, ByVal dAcumulado As Double, ByVal iTitulo As Integer)
        grdEF.Rows.Add()
        ' The new row is always the last row, because the grid is filled in order and is not
        ' sorted.
        Dim NewRowIndex As Long = grdEF.Rows.Count - 1

        grdEF.Rows(NewRowIndex).Cells(colCta.Name).Value = sNomCta

        ' Title rows have a cyan, bold name cell.
        If iTitulo = 1 Or iTitulo = -1 Then
            grdEF.Rows(NewRowIndex).Cells(colCta.Name).Style.BackColor = Color.Cyan

            grdEF.Rows(NewRowIndex).Cells(colCta.Name).Style.Font = New System.Drawing.Font(grdEF.Font, FontStyle.Bold)
            If iTitulo = 1 Then
                grdEF.Rows(NewRowIndex).Cells(colPer.Name).Value = ""
                grdEF.Rows(NewRowIndex).Cells(colAcum.Name).Value = ""
            Else
                grdEF.Rows(NewRowIndex).Cells(colPer.Name).Value = pffNum(dParcial, "MilesF2", 0)
                grdEF.Rows(NewRowIndex).Cells(colAcum.Name).Value = pffNum(dAcumulado, "MilesF2", 0)
            End If
        Else
            ' Code 4 is a leaf account with amounts and a bold name.
            If iTitulo = 4 Then
                grdEF.Rows(NewRowIndex).Cells(colPer.Name).Value = pffNum(dParcial, "MilesF2", 0)
                grdEF.Rows(NewRowIndex).Cells(colAcum.Name).Value = pffNum(dAcumulado, "MilesF2", 0)

                grdEF.Rows(NewRowIndex).Cells(colCta.Name).Style.Font = New System.Drawing.Font(grdEF.Font, FontStyle.Bold)
            ElseIf iTitulo = 5 Then

                ' Code 5 is a parent account header whose amounts are left empty.
                grdEF.Rows(NewRowIndex).Cells(colCta.Name).Style.Font = New System.Drawing.Font(grdEF.Font, FontStyle.Bold)
            Else
                ' Codes 0, 2 and 3 reach this branch and are formatted with pffNum.
                grdEF.Rows(NewRowIndex).Cells(colPer.Name).Value = pffNum(dParcial, "MilesF2", 0)
                grdEF.Rows(NewRowIndex).Cells(colAcum.Name).Value = pffNum(dAcumulado, "MilesF2", 0)

                ' After the branches above only 2 or 3 can pass this test; they get a bold,
                ' centered name.
                If iTitulo > 1 Then
                    grdEF.Rows(NewRowIndex).Cells(colCta.Name).Style.Font = New System.Drawing.Font(grdEF.Font, FontStyle.Bold)
                    grdEF.Rows(NewRowIndex).Cells(colCta.Name).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' Code 3 highlights all three cells; code 2 only tints the name.
                    If iTitulo > 2 Then
                        grdEF.Rows(NewRowIndex).Cells(colCta.Name).Style.BackColor = Color.LightBlue
                        grdEF.Rows(NewRowIndex).Cells(colPer.Name).Style.BackColor = Color.LightBlue
                        grdEF.Rows(NewRowIndex).Cells(colPer.Name).Style.Font = New System.Drawing.Font(grdEF.Font, FontStyle.Bold)
                        grdEF.Rows(NewRowIndex).Cells(colAcum.Name).Style.BackColor = Color.LightBlue
                        grdEF.Rows(NewRowIndex).Cells(colAcum.Name).Style.Font = New System.Drawing.Font(grdEF.Font, FontStyle.Bold)
                    Else
                        grdEF.Rows(NewRowIndex).Cells(colCta.Name).Style.BackColor = Color.LightCyan
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Enables each navigation button only where a move is possible, and shows only the period
    ''' control of the active mode.
    ''' </summary>
    Private Sub subVerificarEstado()
        ' With no current row the index line fails and is skipped, so iRow stays 0 and only the
        ' forward buttons can be enabled.
        On Error Resume Next

        Dim iRow As Integer = grdEF.CurrentRow.Index
        Dim iTot As Integer = grdEF.Rows.Count

        cmdMov_Primero.Enabled = If(iRow > 0, True, False)
        cmdMov_Anterior.Enabled = iRow > 0
        cmdMov_Siguiente.Enabled = iRow < iTot - 1
        cmdMov_Ultimo.Enabled = iRow < iTot - 1

        ' Only the control of the active mode is visible: cbPeriodo in combo mode, dtPeriodo
        ' otherwise.
        cbPeriodo.Visible = boCB_Periodo
        dtPeriodo.Visible = Not boCB_Periodo
    End Sub

End Class

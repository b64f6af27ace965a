Option Strict Off
Option Explicit On

''' <summary>
''' ISR e IVA › Determinación del ISR. For the month chosen it runs pfrISR_Determina_Calcula (which
''' stores the monthly and accumulated amounts per account up to that month in
''' ISR_Determina_Declara / ISR_Determina_Movimientos) and shows the month's detail with its
''' income, deductions and base.
''' </summary>
Public Class frmISR_Determina

    ''' <summary>
    ''' Holds the first load's failure result. The VisibleChanged handler closes the form when it is
    ''' True.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Starts True, so cbPeriodo changes raised while the combo is filled during the first load are
    ''' ignored.
    ''' </summary>
    Private boEnProceso As Boolean = True
    ''' <summary>
    ''' Set by subActualiza. The next GotFocus of the form or of grdISR triggers a reload, and
    ''' subCargarDatos clears it again.
    ''' </summary>
    Private boPendiente As Boolean
    ''' <summary>
    ''' The period last loaded. Comparing against it avoids a reload when the same period is
    ''' selected again.
    ''' </summary>
    Private iCB_Periodo As Integer

    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        boCerrarForm = subCargarDatos(True, False)
        ' The menu item stays checked while the form is open and is cleared in frm_Close.
        If Not boCerrarForm Then frmAP_Menu.tsmi_ISR_Determina.Checked = True
    End Sub

    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then Close() Else frm_Resize(sender, e)
    End Sub

    Private Sub frm_Close(sender As Object, e As EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_ISR_Determina.Checked = False
    End Sub

    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The grid fills Panel2, keeping its left offset as the margin on the right and at the
        ' bottom.
        grdISR.Width = Panel2.Width - grdISR.Left * 2
        grdISR.Height = Panel2.Height - grdISR.Top - grdISR.Left
    End Sub

    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus, grdISR.GotFocus
        If boPendiente Then subCargarDatos(False, False)
    End Sub

    Private Sub cbPeriodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPeriodo.SelectedIndexChanged
        ' SelectedIndex is -1 while the combo has no selection, so there is no period to load.
        If boEnProceso OrElse cbPeriodo.SelectedIndex < 0 Then Exit Sub
        If iCB_Periodo <> cbPeriodo.SelectedValue Then
            iCB_Periodo = cbPeriodo.SelectedValue
            subCargarDatos(False, False)
        End If
    End Sub

    Private Sub cmdRecalcular_Click(sender As Object, e As EventArgs) Handles cmdRecalcular.Click
        ' boRecargar True is passed on to pfrISR_Determina_Calcula.
        subCargarDatos(False, True)
    End Sub

    Private Sub cmdExpExcel_Click(sender As Object, e As EventArgs) Handles cmdExpExcel.Click
        ' The exported header lines are the form title, the period label with the chosen period,
        ' and the income/deduction summary.
        pfcEX_Excel({Me.Text, lbPeriodo.Text & " " & cbPeriodo.Text, lbResumen.Text}, grdISR, New String() {}, 0, "", False, True, False)
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Close()
    End Sub

    ''' <summary>
    ''' Called by pfaActualiza when pólizas or accounts change: reload on the next focus.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub

    ''' <summary>
    ''' Returns True on failure. The declaration type follows the company's regime (first three
    ''' characters of Empresa.RegimenFiscal): 601/612 and a company's 626 accumulate month by month
    ''' (12), 621 by bimester (2), the rest are monthly only (1).
    ''' </summary>
    Private Function subCargarDatos(boInicio As Boolean, boRecargar As Boolean) As Boolean
        boEnProceso = True
        boPendiente = False
        Try
            If boInicio Then
                pfrEM_Periodo()
                pfaCB_Periodo(cbPeriodo, AP_Ejercicio, 3)
                iCB_Periodo = AP_Ejercicio_Periodo
                cbPeriodo.SelectedValue = iCB_Periodo
            End If
            Dim sRegimen As String = Mid(pfrEM_Campo("RegimenFiscal"), 1, 3)
            ' A 12-character RFC, once dashes are removed, marks a company. For regime 626, any
            ' other length falls back to monthly (1).
            Dim boPM As Boolean = CS_QuitarGuiones(pfrEM_Campo("RFC")).Length = 12
            Dim iTipoDec As Integer = 1
            Select Case sRegimen
                Case "601", "612" : iTipoDec = 12
                Case "621" : iTipoDec = 2
                Case "626" : iTipoDec = If(boPM, 12, 1)
            End Select
            ' These start at -1 before being passed to the calculation. This method does not read
            ' them afterward.
            Dim iCiega As Integer = -1, dCoef As Double = -1, iAños As Short = -1
            ' True means failure. The early return leaves the grid as it was, and Finally still
            ' clears boEnProceso.
            If pfrISR_Determina_Calcula(iCB_Periodo, sRegimen, iTipoDec, iCiega, dCoef, iAños, boRecargar) Then Return True

            Dim adDec As OleDb.OleDbDataAdapter = Nothing, dsDec As DataSet = Nothing
            If pfrISR_Determina_Declaracion_DataSet(adDec, dsDec, iCB_Periodo) Then Return True
            ' Only the declaration of the current fiscal year is used. When there is none,
            ' IdDeclara -1 is requested at the next step.
            Dim aDec() As DataRow = dsDec.Tables("ISR_Determina_Declara").Select("Ejercicio = " & AP_Ejercicio)
            Dim dsMov As New DataSet
            If pfrISR_Determina_Movimientos_DataSet(dsMov, If(aDec.Length > 0, CLng(aDec(0)("IdDeclara")), -1), "") Then Return True

            Dim dt As DataTable = dsMov.Tables("ISR_Determina_Movimientos")
            ' Total is a DataTable expression column: a month amount of 5,000 with 20,000
            ' accumulated before gives 25,000.
            dt.Columns.Add("Total", GetType(Double), "Importe + Acumulado")
            Dim dIngresos As Double = 0, dDeducciones As Double = 0
            For Each dr As DataRow In dt.Rows
                Dim iIntegra As Integer = If(IsDBNull(dr("ISR_Integra")), 0, dr("ISR_Integra"))
                ' Income is tested first, so a row matching both rules counts as income. A null
                ' ISR_Integra becomes 0 and matches neither range. Rows of other types are left
                ' out. For example, income 25,000 and deductions 8,000 give a base of 17,000.
                If dr("TipoCuenta") = "Ing" Or (iIntegra >= 10 And iIntegra <= 12) Then
                    dIngresos += dr("Total")
                ElseIf dr("TipoCuenta") = "Gas" Or dr("TipoCuenta") = "Cos" Or (iIntegra >= 20 And iIntegra <= 22) Then
                    dDeducciones += dr("Total")
                End If
            Next
            lbResumen.Text = "Ingresos: " & pffNum(dIngresos, "MilesF2") & "   Deducciones: " & pffNum(dDeducciones, "MilesF2") &
                             "   Base: " & pffNum(dIngresos - dDeducciones, "MilesF2")

            grdISR.DataSource = dt
            grdISR.RowsDefaultCellStyle.BackColor = Color.LightCyan
            grdISR.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
            ' Any column not named below is hidden. DisplayIndex puts the account number and name
            ' first.
            For Each oCol As DataGridViewColumn In grdISR.Columns
                Select Case oCol.Name
                    Case "NumCta" : oCol.HeaderText = "Cuenta" : oCol.DisplayIndex = 0
                    Case "NomCta" : oCol.HeaderText = "Nombre de la Cuenta" : oCol.Width = 250 : oCol.DisplayIndex = 1
                    Case "TipoCuenta" : oCol.HeaderText = "Tipo"
                    Case "ISR_Integra" : oCol.HeaderText = "Concepto ISR"
                    Case "Importe", "Acumulado", "Total"
                        oCol.HeaderText = If(oCol.Name = "Importe", "Importe del Mes", If(oCol.Name = "Acumulado", "Acumulado Anterior", "Acumulado"))
                        oCol.DefaultCellStyle.Format = "#,##0.00"
                        oCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case Else : oCol.Visible = False
                End Select
            Next
            Return False
        Catch ex As Exception
            MsgBox("Error al cargar la Determinación del ISR" & vbNewLine & ex.Message, MsgBoxStyle.Critical, Me.Text)
            Return True
        Finally
            ' Runs on every exit, including the early Return True paths, so the combo handler is
            ' never left blocked.
            boEnProceso = False
        End Try
    End Function

End Class

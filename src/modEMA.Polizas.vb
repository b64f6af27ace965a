Imports System.Data.OleDb

Partial Module modEMA

    ''' <summary>
    ''' True when the account balances are out of step with the pólizas (and then, unless boSoloVerificar,
    ''' AP_MesRecalculo = -1 so the caller recalculates the whole year). It compares the póliza
    ''' totals with the Catalogo_Saldo totals of periods 1 to 12 and with the check row
    ''' (Mes 13) that pfrPol_SaldosMes_Guardar stored after the last recalculation. boSoloVerificar is the
    ''' check made after recalculating: it only reports.
    ''' </summary>
    Public Function pfrPol_VerifSaldos(Optional boSoloVerificar As Boolean = False) As Boolean
        If AP_Cierre_Ejercicio Then Return False
        Dim boMal As Boolean = (AP_MesRecalculo = -1 And Not boSoloVerificar)
        Try
            Dim sSQL As String = "SELECT Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber, Count(Poliza_Movimiento.IdMovPoliza) AS CMov, Max(Poliza.FechaRegistro) AS UltimaPoliza, Max(Poliza.FechaUMod) AS UltimaMod"
            sSQL &= " FROM Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza"
            Dim rPol As DataRow = pfrPol_VerifFila(sSQL & " WHERE (Poliza.FechaRegistro > #1/1/1900# And Poliza.TipoPoliza <> 'INI')")
            Dim rPer As DataRow = pfrPol_VerifFila(sSQL & " WHERE (Poliza.FechaRegistro > #1/1/1900# And Poliza.TipoPoliza <> 'INI' And Poliza.Periodo >= 1 And Poliza.Periodo <= 12)")
            Dim rSdo As DataRow = pfrPol_VerifFila("SELECT Sum(Debe) AS TDebe, Sum(Haber) AS THaber FROM Catalogo_Saldo WHERE (Periodo >= 1 AND Periodo <= 12 AND Afectable = -1)")
            Dim rMes As DataRow = pfrPol_VerifFila("SELECT * FROM Catalogo_Saldo_Mes WHERE (Ejercicio = ? AND Mes = 13) ORDER BY IdMes", AP_Ejercicio)

            ' Movements of periods 1 to 12 must equal the balances.
            If Math.Abs(pfrPol_Val(rPer, "TDebe") - pfrPol_Val(rSdo, "TDebe")) > 0.011 Or Math.Abs(pfrPol_Val(rPer, "THaber") - pfrPol_Val(rSdo, "THaber")) > 0.011 Then boMal = True
            If rMes Is Nothing Then
                If pfrPol_Val(rPol, "CMov") > 0 Then boMal = True
            Else
                ' Anything saved since the last recalculation changes the totals or the dates.
                If Math.Abs(pfrPol_Val(rPol, "TDebe") - pfrPol_Val(rMes, "TDebePoliza")) > 0.011 Or Math.Abs(pfrPol_Val(rPol, "THaber") - pfrPol_Val(rMes, "THaberPoliza")) > 0.011 Or
                   pfrPol_Val(rPol, "CMov") <> pfrPol_Val(rMes, "CMovPoliza") Then boMal = True
                Dim fUlt As Date = DateSerial(1900, 1, 1)
                If rPol IsNot Nothing AndAlso Not IsDBNull(rPol("UltimaPoliza")) Then fUlt = CDate(rPol("UltimaPoliza"))
                If rPol IsNot Nothing AndAlso Not IsDBNull(rPol("UltimaMod")) AndAlso CDate(rPol("UltimaMod")) > fUlt Then fUlt = CDate(rPol("UltimaMod"))
                If Not IsDBNull(rMes("UltimaAct")) AndAlso fUlt > CDate(rMes("UltimaAct")).AddSeconds(1) Then boMal = True
            End If
        Catch ex As Exception
            MsgBox("Error al verificar los saldos de las pólizas" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Datos de las Pólizas")
            boMal = True
        End Try
        If boMal And Not boSoloVerificar Then AP_MesRecalculo = -1
        Return boMal
    End Function

    Private Function pfrPol_VerifFila(sSQL As String, ParamArray aValores() As Object) As DataRow
        Dim ad As New OleDbDataAdapter(sSQL, cnnEMA)
        For Each v As Object In aValores
            ad.SelectCommand.Parameters.AddWithValue("?", v)
        Next
        Dim ds As New DataSet
        ad.Fill(ds, "T")
        ad.Dispose()
        If ds.Tables("T").Rows.Count = 0 Then Return Nothing
        Return ds.Tables("T").Rows(0)
    End Function

    Private Function pfrPol_Val(r As DataRow, sCol As String) As Double
        If r Is Nothing OrElse IsDBNull(r(sCol)) Then Return 0
        Return Math.Round(CDbl(r(sCol)), 2)
    End Function

    ''' <summary>
    ''' Saves a póliza captured in a form: refuses an unbalanced one, stamps NumUnIdenPol
    ''' ("TIP-PP-NNN"), saves header and lines with pfrPol_Guardar, then the CFDIs and payment
    ''' complements, and links each line to them. sRefCFDI(i) is the line's colIdXML text ("" or
    ''' "0" none; "|"-separated ids; a negative id -n is CFDI n-1 of aCFDIs); iRefPago(i) is the
    ''' index in aPagos of the line's payment or -1. Returns True on failure (T=fail).
    ''' </summary>
    Public Function pfrPol_GuardarCaptura(pol As modDef.Poliza, mpol() As modDef.Mov_Poliza, sRefCFDI() As String, iRefPago() As Integer,
                                          iCFDI As Integer, aCFDIs(,) As String, aPagos() As modDef.Pol_Compl_Pagos, iPagos As Integer, sForm As String) As Boolean
        Dim dDebe As Double = 0, dHaber As Double = 0
        For Each m As modDef.Mov_Poliza In mpol
            dDebe += m.Debe : dHaber += m.Haber
        Next
        If Math.Abs(Math.Round(dDebe - dHaber, 2)) >= 0.01 Then
            MsgBox("La póliza no está cuadrada, la suma del Debe (" & pffNum(dDebe, "MilesE2", 0) & ") es diferente a la suma del Haber (" & pffNum(dHaber, "MilesE2", 0) & ")", MsgBoxStyle.Critical, "Guardar Póliza")
            Return True
        End If
        pol.NumUnIdenPol = pol.TipoPoliza & "-" & Format(pol.Periodo, "00") & "-" & Format(pol.NumPoliza, "000")
        ' Lines with a CFDI or a payment carry a temporary IdMovCFDI marker (-2, -3 ...) so they can
        ' be found again once the CFDI and payment ids exist.
        For i As Integer = 0 To mpol.Length - 1
            mpol(i).IdMovCFDI = 0
            If (sRefCFDI(i) <> "" And sRefCFDI(i) <> "0") Or iRefPago(i) >= 0 Then mpol(i).IdMovCFDI = -(i + 2)
        Next
        If pfrPol_Guardar(pol, mpol) Then Return True

        If iCFDI >= 0 Then
            If pfrCFDI_Guardar(pol.IdPoliza, iCFDI, aCFDIs, pol.TipoPoliza, False) Then Return True
        End If
        pfrPol_Compl_Pagos_Guardar(aPagos, iPagos, pol.IdPoliza)

        Try
            For i As Integer = 0 To mpol.Length - 1
                If mpol(i).IdMovCFDI >= 0 Then Continue For
                Dim r As DataRow = pfrPol_VerifFila("SELECT IdMovPoliza FROM Poliza_Movimiento WHERE (IdPoliza = ? AND IdMovCFDI = ?)", pol.IdPoliza, mpol(i).IdMovCFDI)
                If r Is Nothing Then Continue For
                Dim lIdMov As Long = r("IdMovPoliza")
                Dim lIdCFDI As Long = 0
                For Each sId As String In Split(sRefCFDI(i), "|")
                    Dim lId As Long = CLng(Val(sId))
                    If lId < 0 AndAlso -lId - 1 <= iCFDI Then
                        ' A CFDI of the array: its Poliza_CFDI row of this póliza, found by UUID.
                        Dim cmd As New OleDbCommand("SELECT IdMovCFDI FROM Poliza_CFDI WHERE (IdPoliza = ? AND UUID_CFDI = ?)", cnnEMA)
                        cmd.Parameters.AddWithValue("?", pol.IdPoliza)
                        cmd.Parameters.AddWithValue("?", "" & aCFDIs(1, -lId - 1))
                        Dim ad As New OleDbDataAdapter(cmd), ds As New DataSet
                        ad.Fill(ds, "Poliza_CFDI")
                        lId = If(ds.Tables("Poliza_CFDI").Rows.Count > 0, CLng(ds.Tables("Poliza_CFDI").Rows(0)("IdMovCFDI")), 0)
                    End If
                    If lId <= 0 Then Continue For
                    ' One CFDI: the line keeps its id; several: -1, and each Poliza_CFDI row names the line.
                    lIdCFDI = If(lIdCFDI = 0, lId, -1)
                    pfrPol_Ejecutar("UPDATE Poliza_CFDI SET IdMovPoliza = ? WHERE (IdMovCFDI = ?)", lIdMov, lId)
                Next
                Dim lIdPago As Long = 0
                If iRefPago(i) >= 0 AndAlso iRefPago(i) <= iPagos Then lIdPago = aPagos(iRefPago(i)).IdCompl
                pfrPol_Ejecutar("UPDATE Poliza_Movimiento SET IdMovCFDI = ?, IdMovComplPA = ? WHERE (IdMovPoliza = ?)", lIdCFDI, lIdPago, lIdMov)
            Next
        Catch ex As Exception
            MsgBox("Error al guardar los CFDIs y pagos de los movimientos de la póliza" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Guardar Póliza")
            Return True
        End Try

        pfaActualiza("Poliza", sForm)
        Return False
    End Function

    Public Sub pfrPol_Ejecutar(sSQL As String, ParamArray aValores() As Object)
        Dim cmd As New OleDbCommand(sSQL, cnnEMA)
        For Each o As Object In aValores
            cmd.Parameters.AddWithValue("?", o)
        Next
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Amount of a Debe/Haber cell ("1,234.50", a number, "" or Nothing).
    ''' </summary>
    Public Function pfrPol_Importe(oValor As Object) As Double
        If oValor Is Nothing OrElse IsDBNull(oValor) Then Return 0
        Return Math.Round(CVDoble(oValor.ToString), 2)
    End Function

    ''' <summary>
    ''' Shared body of the pólizas forms' subVerificarTotales: sums the grid's Debe and Haber into
    ''' the totals boxes and shows the difference only when the póliza does not balance.
    ''' </summary>
    Public Sub pfrPol_Totales(grd As DataGridView, sColDebe As String, sColHaber As String, txTot1 As TextBox, txTot2 As TextBox,
                              txDif1 As TextBox, txDif2 As TextBox, lbDif As Label, ByRef dDebe As Double, ByRef dHaber As Double)
        dDebe = 0 : dHaber = 0
        For Each r As DataGridViewRow In grd.Rows
            If r.IsNewRow Then Continue For
            dDebe += pfrPol_Importe(r.Cells(sColDebe).Value)
            dHaber += pfrPol_Importe(r.Cells(sColHaber).Value)
        Next
        txTot1.Text = pffNum(dDebe, "MilesF2", 0)
        txTot2.Text = pffNum(dHaber, "MilesF2", 0)
        Dim dDif As Double = Math.Round(dDebe - dHaber, 2)
        txDif1.Text = If(dDif < 0, pffNum(-dDif, "MilesF2", 0), "")
        txDif2.Text = If(dDif > 0, pffNum(dDif, "MilesF2", 0), "")
        lbDif.Visible = dDif <> 0
        txDif1.Visible = dDif <> 0
        txDif2.Visible = dDif <> 0
    End Sub

    ''' <summary>
    ''' Layout shared by the pólizas forms (same panel set in each designer): header, options and
    ''' grid panels take the form's width; the grid panel fills down to the totals panel.
    ''' </summary>
    Public Sub pfrPol_Acomodar(frm As Form, panDatos As Panel, panOpc As Panel, panGrd As Panel, grd As DataGridView, panTot As Panel)
        If frm.WindowState = FormWindowState.Minimized Then Exit Sub
        Dim iAncho As Integer = frm.ClientSize.Width
        panDatos.Width = iAncho
        panOpc.Width = iAncho
        panGrd.Top = If(panOpc.Visible, panOpc.Bottom, panDatos.Bottom) + 4
        panGrd.Left = 0
        panGrd.Width = iAncho
        panGrd.Height = Math.Max(60, panTot.Top - panGrd.Top - 2)
        grd.Width = Math.Max(100, panGrd.Width - grd.Left * 2)
        grd.Height = Math.Max(40, panGrd.Height - grd.Top - 3)
    End Sub

    ''' <summary>
    ''' Writes the period-13 balances (closing): period-12 final balance of every account plus the
    ''' closing póliza's movements, rolled up to the parent accounts. pfrPol_RecalcSaldos stops at
    ''' period 12, and the balance of period 13 is what is carried to the next year. T=fail.
    ''' </summary>
    Public Function pfrPol_SaldosCierre(IdPoliza As Long) As Boolean
        Try
            pfrEF_GeneraMovPeriodo(12)
            Dim dsCC As New DataSet
            If pfrCC_DataSet3(dsCC, "") Then Return True
            Dim dDebe As New Dictionary(Of Long, Double), dHaber As New Dictionary(Of Long, Double)
            Dim adM As New OleDbDataAdapter("SELECT IdCta, Sum(Debe) AS TDebe, Sum(Haber) AS THaber FROM Poliza_Movimiento WHERE (IdPoliza = ?) GROUP BY IdCta", cnnEMA)
            adM.SelectCommand.Parameters.AddWithValue("?", IdPoliza)
            Dim dsM As New DataSet
            adM.Fill(dsM, "M")
            For Each rM As DataRow In dsM.Tables("M").Rows
                Dim rCta As DataRow = dsCC.Tables("Catalogo_Cuentas").Rows.Find(rM("IdCta"))
                Dim sVistas As String = "|"
                Do While rCta IsNot Nothing AndAlso InStr(sVistas, "|" & rCta("IdCta") & "|") = 0
                    Dim lId As Long = rCta("IdCta")
                    sVistas &= lId & "|"
                    dDebe(lId) = If(dDebe.ContainsKey(lId), dDebe(lId), 0) + pfrPol_Val(rM, "TDebe")
                    dHaber(lId) = If(dHaber.ContainsKey(lId), dHaber(lId), 0) + pfrPol_Val(rM, "THaber")
                    rCta = If(rCta("IdSubCtaDe") > 0, dsCC.Tables("Catalogo_Cuentas").Rows.Find(rCta("IdSubCtaDe")), Nothing)
                Loop
            Next
            pfrPol_Ejecutar("DELETE FROM Catalogo_Saldo WHERE (Periodo = 13)")
            Dim ad As New OleDbDataAdapter("SELECT * FROM Catalogo_Saldo WHERE (Periodo = 12 OR Periodo = 13) ORDER BY IdMov", cnnEMA)
            ad.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim ds As New DataSet
            ad.Fill(ds, "Catalogo_Saldo")
            Dim tSdo As DataTable = ds.Tables("Catalogo_Saldo")
            Dim aIds As New List(Of Long)(dDebe.Keys)
            For Each r As DataRow In tSdo.Select("Periodo = 12")
                If Not aIds.Contains(CLng(r("IdCta"))) Then aIds.Add(CLng(r("IdCta")))
            Next
            Dim cb As New OleDbCommandBuilder(ad)
            For Each lId As Long In aIds
                Dim rCta As DataRow = dsCC.Tables("Catalogo_Cuentas").Rows.Find(lId)
                If rCta Is Nothing Then Continue For
                Dim a12() As DataRow = tSdo.Select("Periodo = 12 AND IdCta = " & lId)
                Dim dIni As Double = If(a12.Length > 0, pfrPol_Val(a12(0), "SaldoFinal"), 0)
                Dim iNat As Integer = If(IsDBNull(rCta("Naturaleza_Manejo")), 1, CInt(rCta("Naturaleza_Manejo")))
                Dim dD As Double = If(dDebe.ContainsKey(lId), dDebe(lId), 0), dH As Double = If(dHaber.ContainsKey(lId), dHaber(lId), 0)
                Dim r As DataRow = tSdo.NewRow
                r("IdCta") = lId
                r("SubCtaDe") = rCta("SubCtaDe")
                r("Afectable") = rCta("Afectable")
                r("Periodo") = 13
                r("Naturaleza_Manejo") = iNat
                r("SaldoInicial") = dIni
                r("Saldo_Inicial") = dIni * iNat
                r("Debe") = dD
                r("Haber") = dH
                r("SaldoFinal") = Math.Round(dIni + dD - dH, 2)
                r("Saldo_Final") = Math.Round(dIni + dD - dH, 2) * iNat
                r("UltimaAct") = Now
                tSdo.Rows.Add(r)
            Next
            ad.Update(ds, "Catalogo_Saldo")
            ds.AcceptChanges()
            Return False
        Catch ex As Exception
            MsgBox("Error al generar los saldos del cierre del ejercicio" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Póliza de Cierre")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' The catalogue row of an account typed in a póliza grid's account column (sCampo: NumCta or
    ''' NomCta). Text that is no account is refused: Nothing, the cell shows the error and the edit stays.
    ''' </summary>
    Friend Function pfrPol_CuentaTecleada(grd As DataGridView, e As DataGridViewCellValidatingEventArgs, dtCC As DataTable, sCampo As String) As DataRow
        Dim rows() As DataRow = dtCC.Select(sCampo & " = '" & Replace(e.FormattedValue, "'", "''") & "'")
        grd.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = If(rows.Length = 0, "Error de datos, la cuenta no existe o ya no es válida", "")
        e.Cancel = rows.Length = 0
        Return If(rows.Length = 0, Nothing, rows(0))
    End Function

    ''' <summary>
    ''' In a grid whose account columns hold the account id (Saldos Iniciales, Consulta), Mono's combo
    ''' cell stores the text of the list (number or name) and keeps a row being typed in as the grid's
    ''' new row until the edit ends: text that is no account is refused (e.Cancel), an account's id is
    ''' written to both cells once the grid is done.
    ''' </summary>
    Friend Sub subPol_CuentaTecleadaId(grd As DataGridView, e As DataGridViewCellValidatingEventArgs, dsCC As DataSet, colNum As DataGridViewComboBoxColumn, colNom As DataGridViewComboBoxColumn)
        If (e.ColumnIndex <> colNum.Index And e.ColumnIndex <> colNom.Index) OrElse "" & e.FormattedValue = "" Then Exit Sub
        Dim drCta As DataRow = pfrPol_CuentaTecleada(grd, e, dsCC.Tables("Catalogo_Cuentas"), If(e.ColumnIndex = colNum.Index, colNum, colNom).DisplayMember)
        If drCta Is Nothing Then Exit Sub
        Dim iFila As Integer = e.RowIndex
        grd.BeginInvoke(New Action(Sub()
                                       grd.Rows(iFila).Cells(colNum.Name).Value = drCta.Item("IdCta")
                                       grd.Rows(iFila).Cells(colNom.Name).Value = drCta.Item("IdCta")
                                   End Sub))
    End Sub

    ''' <summary>
    ''' Mono's combo cell shows the value it holds, not the list's text for it: an account id in the
    ''' account columns is shown as its account's number or name.
    ''' </summary>
    Friend Sub subPol_CuentaFormato(e As DataGridViewCellFormattingEventArgs, dsCC As DataSet, colNum As DataGridViewComboBoxColumn, colNom As DataGridViewComboBoxColumn)
        If e.ColumnIndex <> colNum.Index And e.ColumnIndex <> colNom.Index Then Exit Sub
        If dsCC Is Nothing OrElse Not IsNumeric(e.Value) Then Exit Sub
        Dim dr As DataRow = dsCC.Tables("Catalogo_Cuentas").Rows.Find(e.Value)
        If dr Is Nothing Then Exit Sub
        e.Value = dr(If(e.ColumnIndex = colNum.Index, colNum, colNom).DisplayMember)
        e.FormattingApplied = True
    End Sub

    ''' <summary>
    ''' Starts an account edit in the grid's reused combo (the pólizas forms' EditingControlShowing).
    ''' Mono leaves the text of the last edit in the combo: it starts from the cell's own text,
    ''' selected, so what is typed replaces it, with the form's boEnProceso set meanwhile. With
    ''' boIdComoTexto the id the cell holds is held as text while the cell is edited: Mono parses the
    ''' committed text with the converter of the value the cell holds, and an id held as a number
    ''' would make every account typed a data error.
    ''' </summary>
    Friend Sub subPol_CuentaEditor(cb As ComboBox, celda As DataGridViewCell, ByRef boEnProceso As Boolean, boIdComoTexto As Boolean)
        Dim boEn As Boolean = boEnProceso
        boEnProceso = True
        cb.Text = "" & celda.FormattedValue
        cb.SelectAll()
        If boIdComoTexto AndAlso celda.Value IsNot Nothing Then celda.Value = celda.Value.ToString
        boEnProceso = boEn
    End Sub
End Module

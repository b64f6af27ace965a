Imports System.Data.OleDb
Imports Newtonsoft.Json
Partial Module modEMA

#Region "Datos de las Pólizas"
    ''' <summary>
    ''' Loads posted movement totals into dsPolMov, with the grouping chosen by iMostar: 1 by
    ''' account, 2 by account and policy type, 3 by policy date, 4 by account and date, 5 by policy
    ''' concept, 6 by movement concept, and any other value gives one ungrouped row per movement.
    ''' Each query joins Catalogo_SubCuentas on IdCta, so only accounts that have a row there (rows
    ''' pfrCC_SubCuentas writes) contribute. Returns False on success and True after the error
    ''' message is shown.
    ''' </summary>
    Public Function pfrPolMovCC_AnalisisInd_Mayor_DataSet(ByRef dsPolMov As DataSet, iMostar As Integer, sFiltro As String, boSaldos As Boolean, listPagos As ArrayList, listDatosPagos As ArrayList) As Boolean
        On Error GoTo ErrorHandler
        Dim sErrDescripcion As String = "Error al verificar datos de los Movimientos de las Pólizas"
        Dim sSql As String
        Dim adpPol As OleDbDataAdapter
        Dim boPagosProv As Boolean = False

        ' The payment lists are emptied first, so they are empty whenever iMostar is 1 to 6, and
        ' they cannot keep entries from an earlier call.
        listPagos.Clear()
        listDatosPagos.Clear()


        Select Case iMostar
            Case 1
                sSql = "SELECT Poliza_Movimiento.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Sum(Poliza_Movimiento.Debe) As TDebe, Sum(Poliza_Movimiento.Haber) As THaber"
                sSql &= " FROM ((Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) INNER JOIN Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta) INNER JOIN Catalogo_SubCuentas On Poliza_Movimiento.IdCta = Catalogo_SubCuentas.IdCta"
                ' Every mode uses the same base condition: the four policy classes and
                ' FechaRegistro after 1990. sFiltro, when not empty, is wrapped in parentheses and
                ' ANDed inside the outer parenthesis, which the GROUP BY or ORDER BY line closes.
                sSql &= " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql &= " And (" & sFiltro & ")"
                sSql &= ") GROUP BY Poliza_Movimiento.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                sSql &= " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
            Case 2
                sSql = "SELECT Poliza_Movimiento.IdCta, Poliza_Tipos.Tipo, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Sum(Poliza_Movimiento.Debe) As TDebe, Sum(Poliza_Movimiento.Haber) As THaber"
                sSql &= " FROM (((Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) INNER JOIN Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta) INNER JOIN Poliza_Tipos On Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza) INNER JOIN Catalogo_SubCuentas On Poliza_Movimiento.IdCta = Catalogo_SubCuentas.IdCta"
                sSql &= " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql &= " And (" & sFiltro & ")"
                sSql &= ") GROUP BY Poliza_Movimiento.IdCta, Poliza_Tipos.Tipo, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                ' boSaldos puts the account first in the sort, so each account's rows are
                ' contiguous. Otherwise the rows are grouped by policy type first.
                If boSaldos Then
                    sSql &= " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Poliza_Tipos.Tipo"
                Else
                    sSql &= " ORDER BY Poliza_Tipos.Tipo, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                End If
            Case 3
                sSql = "SELECT Poliza.FechaPoliza, Sum(Poliza_Movimiento.Debe) As TDebe, Sum(Poliza_Movimiento.Haber) As THaber"
                sSql &= " FROM (Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) INNER JOIN Catalogo_SubCuentas On Poliza_Movimiento.IdCta = Catalogo_SubCuentas.IdCta"
                sSql &= " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql &= " And (" & sFiltro & ")"
                sSql &= ") GROUP BY Poliza.FechaPoliza"
                sSql &= " ORDER BY Poliza.FechaPoliza"
            Case 4
                sSql = "SELECT Poliza_Movimiento.IdCta, Poliza.FechaPoliza, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Sum(Poliza_Movimiento.Debe) As TDebe, Sum(Poliza_Movimiento.Haber) As THaber"
                sSql &= " FROM ((Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) INNER JOIN Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta) INNER JOIN Catalogo_SubCuentas On Poliza_Movimiento.IdCta = Catalogo_SubCuentas.IdCta"
                sSql &= " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql &= " And (" & sFiltro & ")"
                sSql &= ") GROUP BY Poliza_Movimiento.IdCta, Poliza.FechaPoliza, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                If boSaldos Then
                    sSql &= " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Poliza.FechaPoliza"
                Else
                    sSql &= " ORDER BY Poliza.FechaPoliza, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                End If
            Case 5
                sSql = "SELECT Poliza.Concepto, Sum(Poliza_Movimiento.Debe) As TDebe, Sum(Poliza_Movimiento.Haber) As THaber"
                sSql &= " FROM (Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) INNER JOIN Catalogo_SubCuentas On Poliza_Movimiento.IdCta = Catalogo_SubCuentas.IdCta"
                sSql &= " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql &= " And (" & sFiltro & ")"
                sSql &= ") GROUP BY Poliza.Concepto"
                sSql &= " ORDER BY Poliza.Concepto"
            Case 6
                sSql = "SELECT Poliza_Movimiento.Concepto As Referencia, Sum(Poliza_Movimiento.Debe) As TDebe, Sum(Poliza_Movimiento.Haber) As THaber"
                sSql &= " FROM (Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) INNER JOIN Catalogo_SubCuentas On Poliza_Movimiento.IdCta = Catalogo_SubCuentas.IdCta"
                sSql &= " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql &= " And (" & sFiltro & ")"
                sSql &= ") GROUP BY Poliza_Movimiento.Concepto"
                sSql &= " ORDER BY Poliza_Movimiento.Concepto"
            Case Else
                ' Only the detailed mode collects payment complements. It is also the only mode
                ' that returns IdMovPoliza, which the caller needs to match listPagos entries to
                ' rows.
                boPagosProv = True
                sSql = "SELECT Poliza_Movimiento.IdCta, Poliza.IdPoliza, Poliza_Movimiento.IdMovPoliza, Poliza.NumPoliza, Poliza_Tipos.Tipo, Poliza.FechaPoliza, Poliza.Concepto, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Poliza_Movimiento.Concepto As Referencia, Poliza_Movimiento.Debe As TDebe, Poliza_Movimiento.Haber As THaber"
                sSql &= " FROM (((Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) INNER JOIN Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta) INNER JOIN Poliza_Tipos On Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza) INNER JOIN Catalogo_SubCuentas On Poliza_Movimiento.IdCta = Catalogo_SubCuentas.IdCta"
                sSql &= " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql &= " And (" & sFiltro & ")"
                If boSaldos Then
                    ' The detailed mode has no GROUP BY, so the closing parenthesis of the WHERE
                    ' is added here together with the ORDER BY.
                    sSql &= ") ORDER BY Catalogo_Cuentas.NumCta, Poliza.Periodo, Poliza.TipoPoliza, Poliza.NumPoliza"
                Else
                    sSql &= ") ORDER BY Poliza.Periodo, Poliza.TipoPoliza, Poliza.NumPoliza"
                End If
        End Select

        adpPol = New OleDbDataAdapter(sSql, cnnEMA)
        adpPol.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' The ByRef DataSet is replaced with a new one, and the result table is named "Poliza" in
        ' every mode, so callers read the same table name whatever grouping they requested.
        dsPolMov = New DataSet
        adpPol.Fill(dsPolMov, "Poliza")

        If boPagosProv Then
            ' Complements are linked to movements through IdMovComplPA and filtered with the same
            ' classes, dates and sFiltro as the movement query, so they cover the same set of
            ' policies.
            sSql = "SELECT Poliza_Complemento_Pago.*, Poliza_Movimiento.IdMovPoliza FROM ((Poliza_Complemento_Pago INNER JOIN Poliza_Movimiento ON Poliza_Complemento_Pago.IdMov = Poliza_Movimiento.IdMovComplPA) INNER JOIN Poliza ON Poliza_Complemento_Pago.IdPoliza = Poliza.IdPoliza) INNER JOIN Catalogo_SubCuentas On Poliza_Movimiento.IdCta = Catalogo_SubCuentas.IdCta"
            sSql &= " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
            If sFiltro <> "" Then sSql &= " AND (" & sFiltro & ")"
            sSql &= ")"

            Dim adpCom As New OleDbDataAdapter(sSql, cnnEMA)
            adpCom.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim dsCom As New DataSet
            adpCom.Fill(dsCom, "Poliza_Complemento_Pago")

            If dsCom.Tables("Poliza_Complemento_Pago").Rows.Count > 0 Then
                Dim RowCom As DataRow
                For Each RowCom In dsCom.Tables("Poliza_Complemento_Pago").Rows
                    ' listPagos and listDatosPagos are filled in step, one entry per joined
                    ' complement row, so index i in one matches index i in the other.
                    listPagos.Add(RowCom("IdMovPoliza").ToString())
                    ' sSql is reused here as the text buffer for the payment description. A
                    ' TipoCompl outside CH, TR and OM shows "-".
                    Select Case RowCom("TipoCompl")
                        Case "CH"
                            sSql = "Forma de pago: Cheque"
                        Case "TR"
                            sSql = "Forma de pago: Transferencia"
                        Case "OM"
                            sSql = "Forma de pago: Otros métodos de pago"
                        Case Else
                            sSql = "Forma de pago: -"
                    End Select
                    ' A bank code of "-" or empty is skipped. If both the national and the foreign
                    ' code are present, two "Banco:" segments appear, e.g. "Forma de pago: Cheque,
                    ' Banco: A, Banco: B, Número de cuenta: 123".
                    If RowCom("BanEmisNal") <> "-" And RowCom("BanEmisNal") <> "" Then
                        sSql = sSql & ", Banco: " & pfrSAT_Bancos_Datos(RowCom("BanEmisNal"), False)
                    End If
                    If RowCom("BanEmisExt") <> "-" And RowCom("BanEmisExt") <> "" Then
                        sSql = sSql & ", Banco: " & pfrSAT_Bancos_Datos(RowCom("BanEmisExt"), False)
                    End If
                    ' When neither code added a bank, a "-" placeholder keeps the text in the same
                    ' field order.
                    If InStr(sSql, ", Banco: ") = 0 Then sSql = sSql & ", Banco: - "
                    sSql = sSql & ", Número de cuenta: " & RowCom("CtaOri")
                    listDatosPagos.Add(sSql)
                Next RowCom

            End If

        End If

        Return False

ErrorHandler:
        ' Err.Number is used as a Boolean, so any nonzero error code adds the number and
        ' description to the message.
        If Err.Number Then sErrDescripcion = sErrDescripcion & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sErrDescripcion, 64, "Datos de los Movimientos de las Pólizas")
        Return True
    End Function

    ''' <summary>
    ''' Returns the next policy number for the current exercise, the given or current period, and
    ''' the type. Each type is accepted as a full name or a three-letter code, and any other text
    ''' counts as "ING". Returns -1 after an error message.
    ''' </summary>
    Public Function pfrPol_Numero(ByVal sTipoPoliza As String, Optional iPeriodo As Integer = -1) As Long
        On Error GoTo ErrorHandler
        Dim sErrDescripcion As String = "Error al verificar datos de las Pólizas"
        Dim sSql As String = "Select TOP 3 * FROM Poliza"
        Dim sWhere As String = "Ejercicio = " & AP_Ejercicio & " And Periodo = "

        ' Only 1 to 12 counts as an explicit period. The default -1, or any other value, uses
        ' AP_Ejercicio_Periodo.
        If iPeriodo >= 1 AndAlso iPeriodo <= 12 Then
            sWhere = sWhere & iPeriodo & " And TipoPoliza = '"
        Else
            sWhere = sWhere & AP_Ejercicio_Periodo & " AND TipoPoliza = '"
        End If

        Select Case sTipoPoliza
            Case "Ingreso", "ING"
                sWhere = sWhere & "ING"
            Case "Egreso", "EGR"
                sWhere = sWhere & "EGR"
            Case "Diario", "DIA"
                sWhere = sWhere & "DIA"
            Case "Orden", "ORD"
                sWhere = sWhere & "ORD"
            Case "Estadística", "EST"
                sWhere = sWhere & "EST"
            Case Else
                sWhere = sWhere & "ING"
        End Select
        sWhere = sWhere & "' AND FechaRegistro > #1/1/1900#"
        sSql = sSql & " WHERE (" & sWhere & ")"
        ' The descending sort makes the first row the highest number, so only that row is read.
        ' For example, highest 17 gives 18, and an empty period gives 1.
        sSql = sSql & " ORDER BY NumPoliza DESC"

        Dim adpPol As New OleDbDataAdapter(sSql, cnnEMA)
        adpPol.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsPol As New DataSet
        adpPol.Fill(dsPol, "Poliza")

        Dim iNumPol As Integer = 0

        Dim RowPol As DataRow
        If dsPol.Tables("Poliza").Rows.Count > 0 Then
            RowPol = dsPol.Tables("Poliza").Rows(0)
            iNumPol = RowPol("NumPoliza")
            RowPol = Nothing
        End If

        adpPol.Dispose()
        dsPol.Dispose()
        adpPol = Nothing
        dsPol = Nothing

        Return (iNumPol + 1)

ErrorHandler:
        If Err.Number Then sErrDescripcion = sErrDescripcion & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sErrDescripcion, 64, "Datos de las Pólizas")
        Return -1
        Resume
        Exit Function
    End Function

    ''' <summary>
    ''' Builds the label of the current period from AP_Ejercicio_PerTipo: monthly (0 or 1),
    ''' bimonthly, quarterly, four-monthly, half-yearly or annual. When boVerifMinMax is set it also
    ''' writes the period's first and last day into the ByRef dates, and otherwise leaves them
    ''' untouched.
    ''' </summary>
    Public Function pfrPol_PeriodoTxt(boVerifMinMax As Boolean, ByRef fMinDate As Date, ByRef fMaxDate As Date) As String
        pfrPol_PeriodoTxt = ""
        Select Case AP_Ejercicio_PerTipo
            Case 0, 1
                pfrPol_PeriodoTxt = AP_Ejercicio_Periodo & " - " & pffFecha(DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1), "Mes", True)
                If boVerifMinMax Then
                    fMinDate = AP_Ejercicio_PerInicio
                    fMaxDate = AP_Ejercicio_PerFin
                End If
            Case 2
                pfrPol_PeriodoTxt = pffFecha(DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1), "BIM", True)
                If boVerifMinMax Then
                    fMinDate = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1)
                    ' The end date is the first day of the following period minus one day.
                    ' DateSerial rolls a month past 12 into the next year, so bimonthly period 11
                    ' gives DateSerial(year, 13, 1) = 1 January of the next year, and then 31
                    ' December.
                    fMaxDate = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo + 2, 1).AddDays(-1)
                End If
            Case 3
                pfrPol_PeriodoTxt = pffFecha(DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1), "TRIM", True)
                If boVerifMinMax Then
                    fMinDate = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1)
                    fMaxDate = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo + 3, 1).AddDays(-1)
                End If
            Case 4
                pfrPol_PeriodoTxt = pffFecha(DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1), "CUAT", True)
                If boVerifMinMax Then
                    fMinDate = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1)
                    fMaxDate = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo + 4, 1).AddDays(-1)
                End If
            Case 6
                pfrPol_PeriodoTxt = pffFecha(DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1), "SEM", True)
                If boVerifMinMax Then
                    fMinDate = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1)
                    fMaxDate = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo + 6, 1).AddDays(-1)
                End If
            Case 12
                pfrPol_PeriodoTxt = "Anual " & AP_Ejercicio
                If boVerifMinMax Then
                    fMinDate = AP_Ejercicio_PerInicio
                    fMaxDate = AP_Ejercicio_PerFin
                End If
            Case Else
                ' An unknown period type is reset to monthly in the shared global, so later calls,
                ' including pfrPol_PeriodoTxt2, also treat it as monthly.
                AP_Ejercicio_PerTipo = 0
                pfrPol_PeriodoTxt = AP_Ejercicio_Periodo & " - " & pffFecha(DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1), "Mes", True)
                If boVerifMinMax Then
                    fMinDate = AP_Ejercicio_PerInicio
                    fMaxDate = AP_Ejercicio_PerFin
                End If
        End Select
    End Function

    ''' <summary>
    ''' Labels the period that contains fVerif. fVerif is ByRef, and any date not on the 1st is
    ''' moved back one day in the caller's variable, e.g. 15 March becomes 14 March while 1 March
    ''' stays. The year always comes from AP_Ejercicio, not from fVerif.
    ''' </summary>
    Public Function pfrPol_PeriodoTxt2(ByRef fVerif As Date) As String
        pfrPol_PeriodoTxt2 = ""
        Dim iDia As Integer = fVerif.Day - 1

        If fVerif.Day <> 1 Then
            fVerif = fVerif.AddDays(-1)
        End If

        ' A copy keeps the caller's date in its own month; only the label uses the period start.
        Dim fPer As Date = fVerif

        Select Case AP_Ejercicio_PerTipo
            Case 0, 1
                pfrPol_PeriodoTxt2 = fVerif.Month & " - " & pffFecha(DateSerial(AP_Ejercicio, fVerif.Month, 1), "Mes", True)
            Case 2
                ' Bimonthly periods start in odd months, so an even month steps back one, e.g.
                ' April goes to March.
                If fPer.Month Mod 2 = 0 Then fPer = fPer.AddMonths(-1)
                pfrPol_PeriodoTxt2 = pffFecha(DateSerial(AP_Ejercicio, fPer.Month, 1), "BIM", True)
            Case 3
                ' Quarters start in months 1, 4, 7 and 10. Month 6 (mod 0) goes back two to 4, and
                ' month 5 (mod 2) goes back one to 4.
                If fPer.Month Mod 3 = 0 Then fPer = fPer.AddMonths(-2)
                If fPer.Month Mod 3 = 2 Then fPer = fPer.AddMonths(-1)
                pfrPol_PeriodoTxt2 = pffFecha(DateSerial(AP_Ejercicio, fPer.Month, 1), "TRIM", True)
            Case 4
                ' Four-month periods start in 1, 5 and 9. Month 8 goes back three, 7 back two and
                ' 6 back one, each reaching 5.
                If fPer.Month Mod 4 = 0 Then fPer = fPer.AddMonths(-3)
                If fPer.Month Mod 4 = 3 Then fPer = fPer.AddMonths(-2)
                If fPer.Month Mod 4 = 2 Then fPer = fPer.AddMonths(-1)
                pfrPol_PeriodoTxt2 = pffFecha(DateSerial(AP_Ejercicio, fPer.Month, 1), "CUAT", True)
            Case 6
                ' Half-years start in 1 and 7, which have remainder 1 and stay as they are. Month
                ' 12 goes back five to 7, and month 9 (remainder 3) goes back two to 7.
                If fPer.Month Mod 6 = 0 Then
                    fPer = fPer.AddMonths(-5)
                ElseIf fPer.Month Mod 6 = 1 Then
                Else
                    fPer = fPer.AddMonths((fPer.Month Mod 6 - 1) * -1)
                End If
                pfrPol_PeriodoTxt2 = pffFecha(DateSerial(AP_Ejercicio, fPer.Month, 1), "SEM", True)
            Case 12
                pfrPol_PeriodoTxt2 = "Anual " & AP_Ejercicio
            Case Else
                AP_Ejercicio_PerTipo = 0
                pfrPol_PeriodoTxt2 = fVerif.Month & " - " & pffFecha(DateSerial(AP_Ejercicio, fVerif.Month, 1), "Mes", True)
        End Select

    End Function

    ''' <summary>
    ''' Fills the combo with each distinct period that has non-INI policies, labeled by month name,
    ''' after an optional whole-exercise entry with id 0. Display and value bind to ComboList's
    ''' "name" and "id" members. Returns False on success and True after an error message.
    ''' </summary>
    Public Function pfrPol_Periodos(ByRef cbPeriodo As ComboBox, boAnual As Boolean) As Boolean

        On Error GoTo ErrorHandler
        Dim List As New List(Of ComboList)
        If boAnual Then List.Add(New ComboList(0, "Ejercicio " & AP_Ejercicio))

        ' GROUP BY returns each period once, in ascending order, so the list never repeats a
        ' month.
        Dim sSql As String = "SELECT Poliza.Periodo FROM Poliza WHERE (Poliza.TipoPoliza <> 'INI' AND Poliza.FechaRegistro > #1/1/1900#) GROUP BY Poliza.Periodo ORDER BY Poliza.Periodo"
        Dim adpPol As New OleDbDataAdapter(sSql, cnnEMA)
        adpPol.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsPol As New DataSet
        adpPol.Fill(dsPol, "Poliza")

        Dim RowPol As DataRow
        For Each RowPol In dsPol.Tables("Poliza").Rows
            List.Add(New ComboList(RowPol("Periodo"), pffFecha(DateSerial(AP_Ejercicio, RowPol("Periodo"), 1), "Mes", True)))
        Next RowPol

        adpPol.Dispose()
        dsPol.Dispose()
        adpPol = Nothing
        dsPol = Nothing

        cbPeriodo.DataSource = List
        cbPeriodo.DisplayMember = "name"
        cbPeriodo.ValueMember = "id"
        cbPeriodo.Visible = True

        Return False

ErrorHandler:
        MsgBox("Error al verificar los períodos" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, 64, "Períodos de las Pólizas")
        Return True
        Resume
        Exit Function
    End Function
#End Region


End Module

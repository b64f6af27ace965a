' Keeps the accounting tables consistent through four independent routines that share the module
' connection cnnEMA. Each follows the same pattern: fill a DataSet through an OleDbDataAdapter
' with key info, edit rows, and write back through an OleDbCommandBuilder. One routine rounds
' movement amounts. One stores a year-level comparison of account balances against policy
' movements. One fills in missing policy identifiers. One turns a single policy and its movements
' into pipe-delimited lines for export. None depends on another having run first.
Imports System.Data.OleDb
Imports System.Text

Partial Module modEMA

    ''' <summary>
    ''' Loads every policy movement and rewrites any row whose Debe or Haber is null or carries more
    ''' than two decimals, so both columns end up as non-null values rounded to cents. For example,
    ''' Debe 100.456 with Haber null is saved as Debe 100.46 and Haber 0. Math.Round uses banker's
    ''' rounding at exact midpoints. Any exception is reported in a message box, and the disposal
    ''' steps after the loop are then skipped.
    ''' </summary>
    Public Sub pfrPol_RecalcSaldos_QuitaDecimales()
        Dim strSQL As String
        Dim adoMov As OleDbDataAdapter
        Dim dstMov As DataSet
        Try
            strSQL = "SELECT Poliza_Movimiento.* FROM Poliza_Movimiento"
            adoMov = New OleDbDataAdapter(strSQL, cnnEMA)
            ' AddWithKey brings in the primary key, which the command builder needs to generate
            ' the UPDATE statement's WHERE clause.
            adoMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dstMov = New DataSet
            adoMov.Fill(dstMov, "Poliza_Movimiento")
            For Each rowMov As DataRow In dstMov.Tables("Poliza_Movimiento").Rows
                Dim dDebe As Double = 0
                Dim dHaber As Double = 0
                Dim bCambio As Boolean = False
                ' Both columns null: the row is rewritten with the zeros already held in dDebe and
                ' dHaber.
                If IsDBNull(rowMov("Debe")) AndAlso IsDBNull(rowMov("Haber")) Then
                    bCambio = True
                Else
                    If IsDBNull(rowMov("Debe")) Then
                        bCambio = True
                        dHaber = Math.Round(rowMov("Haber"), 2)
                    ElseIf IsDBNull(rowMov("Haber")) Then
                        bCambio = True
                        dDebe = Math.Round(rowMov("Debe"), 2)
                    Else
                        dDebe = Math.Round(rowMov("Debe"), 2)
                        dHaber = Math.Round(rowMov("Haber"), 2)
                        ' A row is flagged only when rounding actually changed a value, so rows
                        ' already at two decimals cause no database write.
                        bCambio = (dDebe <> rowMov("Debe")) Or (dHaber <> rowMov("Haber"))
                    End If
                End If
                If bCambio Then
                    ' Creating the builder attaches it to adoMov, which gives Update the insert,
                    ' update and delete commands it lacks, because only a select command was
                    ' given.
                    Dim oCBMov As OleDbCommandBuilder = New OleDbCommandBuilder(adoMov)
                    rowMov.BeginEdit()
                    rowMov("Debe") = dDebe
                    rowMov("Haber") = dHaber
                    rowMov.EndEdit()
                    ' Update sends only rows in Modified state, so each call writes just this row.
                    ' AcceptChanges then clears the state so the row is not sent again on a later
                    ' iteration.
                    adoMov.Update(dstMov, "Poliza_Movimiento")
                    dstMov.AcceptChanges()
                End If
            Next
            dstMov.Dispose()
            adoMov.Dispose()
        Catch ex As Exception
            MsgBox("Error al verificar los saldos de las pólizas" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Datos de las Pólizas")
        End Try
    End Sub

    ''' <summary>
    ''' Stores, in the Catalogo_Saldo_Mes row for AP_Ejercicio with Mes = 13, a side-by-side summary
    ''' of two totals. One is the Debe/Haber totals posted in Catalogo_Saldo for periods 1 to 12.
    ''' The other is the same totals summed from registered policy movements. The row also records
    ''' movement counts and the latest policy registration or modification date. If no Mes 13 row
    ''' exists, a new one is inserted. Otherwise the existing one is updated.
    ''' </summary>
    Public Function pfrPol_SaldosMes_Guardar() As Boolean
        Dim bResultado As Boolean
        Dim strSQL As String = "SELECT Sum(Catalogo_Saldo.Debe) AS TDebe, Sum(Catalogo_Saldo.Haber) AS THaber, Count(Catalogo_Saldo.IdMov) AS CMov, Catalogo_Saldo.Afectable"
        ' Afectable = -1 is the Access value for True. Grouping by that single value yields one
        ' row when any movements match, and none otherwise.
        strSQL &= " FROM Catalogo_Saldo WHERE (Catalogo_Saldo.Periodo >= 1 AND Catalogo_Saldo.Periodo <= 12 AND Catalogo_Saldo.Afectable = -1)"
        strSQL &= " GROUP BY Catalogo_Saldo.Afectable"
        Dim adoSaldo As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnnEMA)
        adoSaldo.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dstSaldo As DataSet = New DataSet
        adoSaldo.Fill(dstSaldo, "Catalogo_Saldo")
        strSQL = "SELECT Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber, Count(Poliza_Movimiento.IdMovPoliza) AS CMov, Max(Poliza.FechaRegistro) AS UltimaPoliza, Max(Poliza.FechaUMod) AS UltimaMod"
        strSQL &= " FROM Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza"
        ' Policies with an empty registration date (1/1/1900 or earlier) and opening entries of
        ' type INI are left out of the policy totals.
        strSQL &= " WHERE (Poliza.FechaRegistro > #1/1/1900# And Poliza.TipoPoliza <> 'INI')"
        Dim adoMov As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnnEMA)
        adoMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dstMov As DataSet = New DataSet
        adoMov.Fill(dstMov, "Poliza_Movimiento")
        strSQL = "SELECT * FROM Catalogo_Saldo_Mes"
        strSQL &= String.Format(" WHERE (Ejercicio = {0} AND Mes = 13) ORDER BY Ejercicio, Mes, IdMes", AP_Ejercicio)
        Dim adoMes As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnnEMA)
        adoMes.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dstMes As DataSet = New DataSet
        adoMes.Fill(dstMes, "Catalogo_Saldo_Mes")
        Dim dTDebePol As Double = 0
        Dim dTHaberPol As Double = 0
        Dim dTDebeSal As Double = 0
        Dim dTHaberSal As Double = 0
        Dim dTMovPol As Double = 0
        Dim dTMovSal As Double = 0
        Dim iCMovPol As Integer = 0
        Dim iCMovSal As Integer = 0
        ' Stays at 1/1/1900 when no policy dates are found. Otherwise it ends as the later of the
        ' newest registration date and the newest modification date.
        Dim dUltAct As Date = DateSerial(1900, 1, 1)
        Dim dDifDebe, dDifHaber As Double
        Dim bNuevo As Boolean
        Dim rowMes As DataRow
        Dim oCBMes As OleDbCommandBuilder

        ' The branches cover which query returned rows. Any total that is missing keeps its zero
        ' default, so the stored summary never holds nulls.
        If dstSaldo.Tables("Catalogo_Saldo").Rows.Count > 0 AndAlso dstMov.Tables("Poliza_Movimiento").Rows.Count > 0 Then
            Dim rowSaldo As DataRow = dstSaldo.Tables("Catalogo_Saldo").Rows(0)
            Dim rowMov As DataRow = dstMov.Tables("Poliza_Movimiento").Rows(0)
            If Not IsDBNull(rowSaldo("TDebe")) Then dTDebeSal = CDbl(rowSaldo("TDebe"))
            If Not IsDBNull(rowMov("TDebe")) Then dTDebePol = CDbl(rowMov("TDebe"))
            If Not IsDBNull(rowSaldo("THaber")) Then dTHaberSal = CDbl(rowSaldo("THaber"))
            If Not IsDBNull(rowMov("THaber")) Then dTHaberPol = CDbl(rowMov("THaber"))
            If Not IsDBNull(rowSaldo("CMov")) Then iCMovSal = CInt(rowSaldo("CMov"))
            If Not IsDBNull(rowMov("CMov")) Then iCMovPol = CInt(rowMov("CMov"))
            If Not IsDBNull(rowMov("UltimaPoliza")) Then dUltAct = CDate(rowMov("UltimaPoliza"))
            If Not IsDBNull(rowMov("UltimaMod")) Then
                If dUltAct < rowMov("UltimaMod") Then dUltAct = CDate(rowMov("UltimaMod"))
            End If
        ElseIf dstSaldo.Tables("Catalogo_Saldo").Rows.Count = 0 AndAlso dstMov.Tables("Poliza_Movimiento").Rows.Count > 0 Then
            Dim rowMov As DataRow = dstMov.Tables("Poliza_Movimiento").Rows(0)
            If Not IsDBNull(rowMov("TDebe")) Then dTDebePol = CDbl(rowMov("TDebe"))
            If Not IsDBNull(rowMov("THaber")) Then dTHaberPol = CDbl(rowMov("THaber"))
            If Not IsDBNull(rowMov("CMov")) Then iCMovPol = CInt(rowMov("CMov"))
            If Not IsDBNull(rowMov("UltimaPoliza")) Then dUltAct = CDate(rowMov("UltimaPoliza"))
            If Not IsDBNull(rowMov("UltimaMod")) Then
                If dUltAct < rowMov("UltimaMod") Then dUltAct = CDate(rowMov("UltimaMod"))
            End If
        ElseIf dstSaldo.Tables("Catalogo_Saldo").Rows.Count > 0 AndAlso dstMov.Tables("Poliza_Movimiento").Rows.Count = 0 Then
            Dim rowSaldo As DataRow = dstSaldo.Tables("Catalogo_Saldo").Rows(0)
            dTDebeSal = CDbl(rowSaldo("TDebe"))
            dTHaberSal = CDbl(rowSaldo("THaber"))
            iCMovSal = CInt(rowSaldo("CMov"))
        End If
        dDifDebe = dTDebeSal - dTDebePol
        dDifHaber = dTHaberSal - dTHaberPol
        ' TMov totals add debit and credit together. For example, balances of 1500/1500 and policy
        ' sums of 1400/1400 give TMovSaldos 3000 and TMovPoliza 2800.
        dTMovSal = dTDebeSal + dTHaberSal
        dTMovPol = dTDebePol + dTHaberPol
        ' dstMes is kept open because it still has to receive the summary row.
        adoSaldo.Dispose()
        dstSaldo.Dispose()
        adoMov.Dispose()
        dstMov.Dispose()

        If dstMes.Tables("Catalogo_Saldo_Mes").Rows.Count > 0 Then
            rowMes = dstMes.Tables("Catalogo_Saldo_Mes").Rows(0)
        Else
            rowMes = dstMes.Tables("Catalogo_Saldo_Mes").NewRow()
            bNuevo = True
        End If
        oCBMes = New OleDbCommandBuilder(adoMes)
        rowMes.BeginEdit()
        ' Ejercicio and Mes are set only on a new row. An existing row already matched them in the
        ' query filter.
        If bNuevo Then
            rowMes("Ejercicio") = AP_Ejercicio
            rowMes("Mes") = 13
        End If
        rowMes("TDebePoliza") = dTDebePol
        rowMes("THaberPoliza") = dTHaberPol
        rowMes("TDebeSaldos") = dTDebeSal
        rowMes("THaberSaldos") = dTHaberSal
        rowMes("TMovPoliza") = dTMovPol
        rowMes("TMovSaldos") = dTMovSal
        rowMes("CMovPoliza") = iCMovPol
        rowMes("CMovSaldos") = iCMovSal
        rowMes("UltimaAct") = dUltAct
        rowMes.EndEdit()
        ' A row from NewRow is detached until added here. Only after that does Update issue an
        ' INSERT for it instead of ignoring it.
        If bNuevo Then dstMes.Tables("Catalogo_Saldo_Mes").Rows.Add(rowMes)
        adoMes.Update(dstMes, "Catalogo_Saldo_Mes")
        dstMes.AcceptChanges()
        adoMes.Dispose()
        dstMes.Dispose()
        Return bResultado
    End Function

    ''' <summary>
    ''' Finds registered policies whose NumUnIdenPol is null, empty or "-" and rebuilds it from
    ''' type, period and number. It returns True only when an error was trapped.
    ''' </summary>
    Public Function pfrPol_VerifNumUnIdenPol() As Boolean
        'Esta función identifica si hay pólizas sin NumUnIdenPol (Número Único de Identificación), normalmente provocado porque se hace
        'ajustes específicos para autoincrementar el NumPoliza, si hay movimientos que se anotaron con la función de modificación directa
        'raw, cuando se cambia un tipo de póliza con movimientos no se ajusta el nuevo NumUnIdenPol
        On Error GoTo pfrPol_VerifNumUnIdenPol_Err
        Dim strSQL As String = "SELECT Poliza.* FROM Poliza WHERE (Poliza.FechaRegistro > #1/1/1900# AND (IsNull(NumUnIdenPol) OR NumUnIdenPol = '' OR NumUnIdenPol = '-'))"
        Dim adoPoliza As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnnEMA)
        Dim oCBPoliza As OleDbCommandBuilder
        adoPoliza.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dstPoliza As DataSet = New DataSet
        adoPoliza.Fill(dstPoliza, "Poliza")
        Dim rowPoliza As DataRow

        If dstPoliza.Tables("Poliza").Rows.Count > 0 Then
            For Each rowPoliza In dstPoliza.Tables("Poliza").Rows
                ' strSQL is reused to hold the identifier. For example, TipoPoliza "DIA", Periodo
                ' 3 and NumPoliza 7 give "DIA-03-007". Numbers over three digits are not
                ' truncated, so 1234 gives "DIA-03-1234".
                strSQL = rowPoliza("TipoPoliza") & "-" & Format(rowPoliza("Periodo"), "00") & "-" & Format(rowPoliza("NumPoliza"), "000")
                oCBPoliza = New OleDbCommandBuilder(adoPoliza)
                rowPoliza.BeginEdit()
                rowPoliza("NumUnIdenPol") = strSQL
                rowPoliza.EndEdit()
                ' Each row is written and accepted before the next one is edited, so every Update
                ' call sends a single modified row.
                adoPoliza.Update(dstPoliza, "Poliza")
                dstPoliza.AcceptChanges()
            Next rowPoliza
        End If
        adoPoliza.Dispose()
        dstPoliza.Dispose()
        adoPoliza = Nothing : dstPoliza = Nothing
pfrPol_VerifNumUnIdenPol_Fin:
        Exit Function

pfrPol_VerifNumUnIdenPol_Err:
        MsgBox("Error al verificar los Números de únicos de identificación de la Póliza" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, vbInformation, "Datos de las Pólizas")
        ' Assigning to the function name sets the return value, which signals the failure to the
        ' caller. The result stays False on the normal path.
        pfrPol_VerifNumUnIdenPol = True
        Resume pfrPol_VerifNumUnIdenPol_Fin
    End Function

    ''' <summary>
    ''' Fills aMov with the export lines for one policy: index 0 holds the header line, and indexes
    ''' 1 to n hold one line per movement. On return, iMovs is the total number of lines, so three
    ''' movements give aMov(0..3) and iMovs = 4. If the policy does not exist, aMov is left empty
    ''' and iMovs is 0. The function returns True only when an error was trapped.
    ''' </summary>
    Public Function pfrPol_Exporta_Datos(ByVal IdPolizaAct As Long, ByRef aMov() As String, ByRef iMovs As Long) As Boolean
        'ESTA FUNCION GENERA EL ARREGLO PARA PASARLO AL ARCHIVO DE EXPORTACIÓN
        On Error GoTo pfrPol_Exporta_Datos_Err

        iMovs = 0
        ' ReDim to -1 leaves a zero-length array, so a caller sees no lines when the policy is not
        ' found.
        ReDim aMov(-1)
        Dim strSQL As New StringBuilder
        strSQL.AppendFormat("SELECT Poliza.* FROM Poliza WHERE (Poliza.IdPoliza = {0})", IdPolizaAct)
        Dim adoPoliza As OleDbDataAdapter = New OleDbDataAdapter(strSQL.ToString, cnnEMA)
        adoPoliza.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dstPoliza As DataSet = New DataSet
        adoPoliza.Fill(dstPoliza, "Poliza")
        Dim rowPoliza As DataRow
        Dim rowMovPol As DataRow
        Dim bDebe As Boolean

        If dstPoliza.Tables("Poliza").Rows.Count > 0 Then
            rowPoliza = dstPoliza.Tables("Poliza").Rows(0)
            strSQL.Clear()
            ' Types other than the five listed add no prefix, and the header then starts with "|".
            Select Case rowPoliza("TipoPoliza")
                Case "ING" : strSQL.Append("P|IN")
                Case "EGR" : strSQL.Append("P|EG")
                Case "DIA" : strSQL.Append("P|DI")
                Case "ORD" : strSQL.Append("P|OR")
                Case "EST" : strSQL.Append("P|ES")
            End Select
            ' NumPoliza, FechaPoliza DMA, Concepto
            strSQL.AppendFormat("|{0}|{1}|{2}", rowPoliza("NumPoliza"), pffFecha(rowPoliza("FechaPoliza"), "DMA", True), rowPoliza("Concepto"))
            ReDim aMov(0)
            aMov(0) = strSQL.ToString
            adoPoliza.Dispose()
            dstPoliza.Dispose()
            adoPoliza = Nothing : dstPoliza = Nothing
            strSQL.Clear()
            strSQL.Append("SELECT Poliza_Movimiento.*, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta")
            strSQL.AppendFormat(" FROM Poliza_Movimiento LEFT JOIN Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta WHERE (Poliza_Movimiento.IdPoliza = {0})", IdPolizaAct)
            adoPoliza = New OleDbDataAdapter(strSQL.ToString, cnnEMA)
            adoPoliza.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dstPoliza = New DataSet
            adoPoliza.Fill(dstPoliza, "Poliza_Movimiento")
            iMovs = dstPoliza.Tables("Poliza_Movimiento").Rows.Count
            ' Preserve keeps the header at index 0 while growing the array to one slot per
            ' movement after it. iMovs is reset to 1 so movements fill from index 1.
            ReDim Preserve aMov(iMovs)
            iMovs = 1
            For Each rowMovPol In dstPoliza.Tables("Poliza_Movimiento").Rows
                ' A nonzero Debe marks the movement as a charge, C, exported with its Debe amount.
                ' Otherwise it is exported as A with its Haber amount. For example, Debe 0 with
                ' Haber 250 gives "A" and 250.
                bDebe = (rowMovPol("Debe") <> 0)
                strSQL.Clear()
                ' NumCta, TipoMto C o A, monto, concepto, abono (aquí se pone vacío)
                strSQL.AppendFormat("M|{0}|{1}|{2}|{3}|{4}", CS_QuitarGuiones(rowMovPol("NumCta")), If(bDebe, "C", "A"), If(bDebe, rowMovPol("Debe"), rowMovPol("Haber")), rowMovPol("Concepto"), "")
                aMov(iMovs) = strSQL.ToString
                iMovs += 1
            Next rowMovPol
        End If
        adoPoliza.Dispose()
        dstPoliza.Dispose()
        adoPoliza = Nothing : dstPoliza = Nothing
pfrPol_Exporta_Datos_Fin:
        Exit Function

pfrPol_Exporta_Datos_Err:
        MsgBox("Error al exportar la Póliza" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, vbInformation, "Datos al Exportar Pólizas")
        ' On error, the lines already built stay in aMov, and True tells the caller the export
        ' failed.
        pfrPol_Exporta_Datos = True
        Resume pfrPol_Exporta_Datos_Fin
    End Function
End Module

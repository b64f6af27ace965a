' Renumbers and recodes the frontier-zone accounts in Catalogo_Cuentas, and reads or creates
' balance records (Balanza), all over the shared OleDb connection cnnEMA. The account routines
' select rows by a list of grouping codes (CodAgrup) and a classifier version (VerCodAgrup). Each
' edited row is saved at once through an OleDbCommandBuilder with no transaction, so rows saved
' before a failure stay saved. pfrCC_CambiarCodAgrupCtasZonaFront turns version 3 codes into
' version 4 codes and uses its ByRef flag to report whether account numbers still carry old code
' digits. pfrCC_MoverCtasZonaFront2 uses the reverse mapping to rewrite those digits, and every
' routine reports errors by message box instead of throwing.
Imports System.Text
Imports System.Data.OleDb

Partial Module modEMA

    Public Function pfrCC_MoverCtasZonaFront1() As Boolean
        'Mover todas las cuentas de la zona fornteriza porque agruparán subcuentas
        Dim strCtasSQL As New StringBuilder
        Dim adapterEMA As OleDbDataAdapter
        Dim dsEMA As New DataSet
        Try
            ' Builds the IN list as quoted two-decimal text: '401.07' first, then codes stepping
            ' by 0.01 from 401.08 and from 402.03, each formatted with "0.00", so CodAgrup is
            ' matched as text.
            strCtasSQL.Append("SELECT * FROM Catalogo_Cuentas WHERE (CodAgrup In('401.07'")
            For dNumCta As Double = 401.08 To 401.41 Step 0.01
                strCtasSQL.AppendFormat(", '{0}'", dNumCta.ToString("0.00"))
            Next
            For dNumCta As Double = 402.03 To 402.05 Step 0.01
                strCtasSQL.AppendFormat(", '{0}'", dNumCta.ToString("0.00"))
            Next
            ' Only version 3 rows are taken. Descending NumCta order moves higher account numbers
            ' first, so the slot a lower account shifts into has usually been vacated already.
            strCtasSQL.Append(") AND VerCodAgrup = 3) ORDER BY NumCta DESC")

            adapterEMA = New OleDbDataAdapter(strCtasSQL.ToString, cnnEMA)
            ' AddWithKey loads the primary key, which the command builder created later needs to
            ' generate the UPDATE that Update runs.
            adapterEMA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adapterEMA.Fill(dsEMA, "Catalogo_Cuentas")
        Catch ex As Exception
            MsgBox("Error al cargar el Catálogo de Cuentas" & vbNewLine &
               "Error: " & ex.Message, MsgBoxStyle.Critical, "Mover Cuentas de la Zona Fronteriza")
            Return False
        End Try

        Dim boCambio As Boolean = True
        Dim strNums As String = ""
        For Each row As DataRow In dsEMA.Tables("Catalogo_Cuentas").Rows
            Dim strNumCta As String = row("NumCta")
            Dim dCodAgrup As Double = CVDoble(row("CodAgrup"))
            Dim boCta8 As Boolean = False
            ' Turns the code into an ordinal within its range, measuring 401 codes from 401.03 and
            ' 402 codes from 402.01; for example, 401.07 gives 4 and 402.03 gives 2.
            If dCodAgrup >= 402.0 Then
                boCta8 = True
                dCodAgrup -= 402.01
            Else
                dCodAgrup -= 401.03
            End If
            ' Rounding to two places before Fix keeps a product such as 3.9999 from truncating to
            ' 3.
            dCodAgrup = Fix(Math.Round(dCodAgrup * 100, 2))
            'reubicar la cta en el nuevo clasificador
            Dim iPosCta As Integer = strNumCta.LastIndexOf(dCodAgrup.ToString("00"))
            ' The last occurrence of the two digits is taken as the code's place in NumCta. An
            ' index of 2 or less means the digits are within the first three characters or not
            ' found, and the account is left alone.
            If iPosCta > 2 Then
                'modificar la cta
                dCodAgrup += If(boCta8, 1, 3)
                ' Adds 3 for 401 codes and 1 for 402 codes, then splices the new digits over the
                ' old ones. Example: NumCta 40104001 with CodAgrup 401.07 gives ordinal 4, "04" is
                ' found at index 3 and becomes 07, and the result is 401 & 07 & 001 = 40107001.
                strNumCta = Mid(strNumCta, 1, iPosCta) & dCodAgrup.ToString("00") &
                    If(strNumCta.Length > iPosCta + 2, Mid(strNumCta, iPosCta + 3), "")
                'validar que no exista
                Dim adapterCta As OleDbDataAdapter
                Dim dsCta As New DataSet
                Try
                    ' Reuses the same StringBuilder. The new number is passed as a parameter and
                    ' checked against the whole catalogue, not just this code range.
                    strCtasSQL.Clear()
                    strCtasSQL.Append("SELECT * FROM Catalogo_Cuentas")
                    strCtasSQL.Append(" WHERE (NumCta = ?)")
                    adapterCta = New OleDbDataAdapter(strCtasSQL.ToString, cnnEMA)
                    adapterCta.SelectCommand.Parameters.AddWithValue("@NumCta", strNumCta)
                    adapterCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    adapterCta.Fill(dsCta, "Catalogo_Cuentas")
                Catch ex As Exception
                    MsgBox("Error al modificar el número de cuenta: " & row("NumCta") & "; " & row("NomCta") &
                       vbNewLine & "Catálgo de Cuentas para verificación" & vbNewLine &
                       "Error: " & ex.Message, MsgBoxStyle.Critical, "Mover Cuentas de la Zona Fronteriza")
                    Return False
                End Try
                ' A clash leaves the row unchanged and makes the function return False. Only the
                ' first clash is reported; later ones are skipped without a message.
                If dsCta.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                    If boCambio Then
                        MsgBox("No se puede modificar el número de cuenta: " & row("NumCta") & "; " & row("NomCta") & _
                               ", al número: " & strNumCta & " debido a que la cuenta ya existe", _
                               MsgBoxStyle.Critical, "Mover Cuentas de la Zona Fronteriza")
                    End If
                    boCambio = False
                Else
                    Try
                        ' Each change is saved immediately, so numbers already moved are in the
                        ' database when the next row's clash check runs.
                        Dim cmdBuilder As New OleDbCommandBuilder(adapterEMA)
                        row.BeginEdit()
                        row("NumCta") = strNumCta
                        row.EndEdit()
                        adapterEMA.Update(dsEMA, "Catalogo_Cuentas")
                        dsEMA.AcceptChanges()
                    Catch ex As Exception
                        MsgBox("Error al modificar el número de cuenta: " & row("NumCta") & "; " & row("NomCta") & vbNewLine &
                               "Error: " & ex.Message, MsgBoxStyle.Critical, "Mover Cuentas de la Zona Fronteriza")
                        Return False
                    End Try
                End If
                adapterCta.Dispose()
                dsCta.Dispose()
                adapterCta = Nothing
                dsCta = Nothing
            End If
        Next

        adapterEMA.Dispose()
        dsEMA.Dispose()
        adapterEMA = Nothing
        dsEMA = Nothing

        'Mover todas las cuentas de la zona fornteriza porque agruparán subcuentas
        'que son completamente nuevas del 402.03 al 402.05

        Return boCambio
    End Function

    ''' <summary>
    ''' Works on version 4 rows whose NumCta still holds the digits of the code they had before
    ''' recoding, and rewrites those digits to the current code's last two digits. Accounts that
    ''' already show their current code are left unchanged. Returns False only when loading or
    ''' saving fails.
    ''' </summary>
    Public Function pfrCC_MoverCtasZonaFront2() As Boolean
        'Mover las cuentas de la zona fornteriza cuya ubicación cambió debido a que se trata de
        ' la misma subcuenta pero está ubicada en un registro distinto
        Dim strCtasSQL As New StringBuilder
        Dim adapterEMA As OleDbDataAdapter
        Dim dsEMA As New DataSet
        Try
            strCtasSQL.Append("SELECT * FROM Catalogo_Cuentas WHERE (CodAgrup In('401.04'")
            For dNumCta As Double = 401.05 To 401.41 Step 0.01
                strCtasSQL.AppendFormat(", '{0}'", dNumCta.ToString("0.00"))
            Next
            For dNumCta As Double = 402.02 To 402.05 Step 0.01
                strCtasSQL.AppendFormat(", '{0}'", dNumCta.ToString("0.00"))
            Next
            ' Unlike the version 3 pass, rows come in ascending order, and the range also covers
            ' 401.04 to 401.06 and 402.02.
            strCtasSQL.Append(") AND VerCodAgrup = 4) ORDER BY NumCta")

            adapterEMA = New OleDbDataAdapter(strCtasSQL.ToString, cnnEMA)
            adapterEMA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adapterEMA.Fill(dsEMA, "Catalogo_Cuentas")
        Catch ex As Exception
            MsgBox("Error al cargar el Catálogo de Cuentas" & vbNewLine &
               "Error: " & ex.Message, MsgBoxStyle.Critical, "Mover Cuentas de la Zona Fronteriza")
            Return False
        End Try

        Dim boCambioNumCta As Boolean = True
        Dim strNums As String = ""
        For Each row As DataRow In dsEMA.Tables("Catalogo_Cuentas").Rows
            Dim strNumCta As String = row("NumCta")
            ' The first two characters of NumCta are dropped before searching, so a match at index
            ' i in strNum is at index i + 2 in NumCta.
            Dim strNum As String = Mid(strNumCta, 3)
            Dim dCodAgrup As Double = CVDoble(row("CodAgrup"))
            Dim strCodAgrup As String = dCodAgrup.ToString("0.00")
            ' Keeps the last two digits of the formatted code; for example, 401.07 gives "07".
            strCodAgrup = Mid(strCodAgrup, strCodAgrup.Length - 1, 2)
            Dim boCta8 As Boolean = dCodAgrup >= 402.0
            Dim iPosCta As Integer = strNum.LastIndexOf(strCodAgrup)
            ' A match past the start of strNum means NumCta already carries the current code, and
            ' the row is skipped by setting iPosCta to 0. A miss, or a match at index 0, falls
            ' through to the old-code search.
            If iPosCta <= 0 Then
                'buscar subcuenta en el clasificador fiscal de EMA
                Dim dCodAgrupEMA As Double = dCodAgrup
                ' Maps the current code back to the one it replaced, the reverse of
                ' pfrCC_CambiarCodAgrupCtasZonaFront: 402.00–402.04 add 0.01, 402.05 becomes
                ' 402.02, 401.04–401.38 add 0.03, and 401.39–401.41 subtract 0.35. So 401.07 maps
                ' to 401.10 and 401.39 maps to 401.04.
                If dCodAgrup >= 402.0 And dCodAgrup <= 402.04 Then
                    dCodAgrupEMA += 0.01
                ElseIf dCodAgrup = 402.05 Then
                    dCodAgrupEMA = 402.02
                ElseIf dCodAgrup >= 401.04 And dCodAgrup <= 401.38 Then
                    dCodAgrupEMA += 0.03
                ElseIf dCodAgrup >= 401.39 And dCodAgrup <= 401.41 Then
                    dCodAgrupEMA -= 0.35
                End If
                Dim strCodAgrupEMA As String = dCodAgrupEMA.ToString("0.00")
                strCodAgrupEMA = Mid(strCodAgrupEMA, strCodAgrupEMA.Length - 1, 2)
                iPosCta = strNum.LastIndexOf(strCodAgrupEMA)
                If iPosCta <= 0 Then
                    'buscar subcuenta en el clasificador incluído +0.01
                    If dCodAgrup = 401.41 Then
                        dCodAgrupEMA = 401.39
                    Else
                        dCodAgrupEMA += 0.01
                    End If
                    strCodAgrupEMA = dCodAgrupEMA.ToString("0.00")
                    strCodAgrupEMA = Mid(strCodAgrupEMA, strCodAgrupEMA.Length - 1, 2)
                    iPosCta = strNum.LastIndexOf(strCodAgrupEMA)
                    ' Adding 2 turns the strNum index into a NumCta index, which the splice below
                    ' expects.
                    If iPosCta > 0 Then
                        iPosCta += 2
                    End If
                Else
                    iPosCta += 2
                End If
            Else
                iPosCta = 0
            End If
            If iPosCta > 0 Then
                ' Example: NumCta 40110001 with CodAgrup 401.07. "07" is not in 110001, the mapped
                ' code 401.10 finds "10" at index 1, iPosCta becomes 3, and NumCta becomes 401 &
                ' 07 & 001 = 40107001.
                strNumCta = Mid(strNumCta, 1, iPosCta) & strCodAgrup &
                    If(strNumCta.Length > iPosCta + 2, Mid(strNumCta, iPosCta + 3), "")
                'modificar la cta
                Try
                    Dim cmdBuilder As New OleDbCommandBuilder(adapterEMA)
                    row.BeginEdit()
                    row("NumCta") = strNumCta
                    row.EndEdit()
                    adapterEMA.Update(dsEMA, "Catalogo_Cuentas")
                    dsEMA.AcceptChanges()
                Catch ex As Exception
                    MsgBox("Error al modificar el número de cuenta: " & row("NumCta") & "; " & row("NomCta") & vbNewLine &
                           "Error: " & ex.Message, MsgBoxStyle.Critical, "Mover Cuentas de la Zona Fronteriza")
                    Return False
                End Try
            End If
        Next

        adapterEMA.Dispose()
        dsEMA.Dispose()
        adapterEMA = Nothing
        dsEMA = Nothing

        ' Nothing sets this flag to False, so the result is True whenever every load and save
        ' succeeds.
        Return boCambioNumCta
    End Function

    ''' <summary>
    ''' Recodes version 3 rows to their version 4 codes. It then sets boCambiarNumCta when some
    ''' account number still needs its code digits rewritten by pfrCC_MoverCtasZonaFront2.
    ''' </summary>
    Public Function pfrCC_CambiarCodAgrupCtasZonaFront(ByRef boCambiarNumCta As Boolean) As Boolean
        'Cambiar el código de agrupación en las cuentas de la zona fnoteriza
        'que siguen en la misma ubicación y solo las pone "en espera" Verde
        Dim strCtasSQL As New StringBuilder
        Dim adapterEMA As OleDbDataAdapter
        Dim dsEMA As New DataSet

        ' Starts False; only the first pass and the fallback second pass can raise it.
        boCambiarNumCta = False
        Try
            strCtasSQL.Append("SELECT * FROM Catalogo_Cuentas WHERE (CodAgrup In('401.04'")
            For dNumCta As Double = 401.05 To 401.41 Step 0.01
                strCtasSQL.AppendFormat(", '{0}'", dNumCta.ToString("0.00"))
            Next
            For dNumCta As Double = 402.02 To 402.05 Step 0.01
                strCtasSQL.AppendFormat(", '{0}'", dNumCta.ToString("0.00"))
            Next
            strCtasSQL.Append(") AND VerCodAgrup = 3) ORDER BY NumCta DESC")
            adapterEMA = New OleDbDataAdapter(strCtasSQL.ToString, cnnEMA)
            adapterEMA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adapterEMA.Fill(dsEMA, "Catalogo_Cuentas")
        Catch ex As Exception
            MsgBox("Error al cargar el Catálogo de Cuentas" & vbNewLine &
               "Error: " & ex.Message, MsgBoxStyle.Critical, "Mover Cuentas de la Zona Fronteriza")
            Return False
        End Try

        Dim boCambio As Boolean = True
        For Each row As DataRow In dsEMA.Tables("Catalogo_Cuentas").Rows
            Dim strNumCta As String = row("NumCta")
            Dim dCodAgrup As Double = CVDoble(row("CodAgrup"))
            Dim boCta8 As Boolean = False
            ' Version 3 to 4 mapping: 401.04–401.06 add 0.35 (becoming 401.39–401.41), other 401
            ' codes subtract 0.03 (401.07 becomes 401.04), 402.02 becomes 402.05, and other 402
            ' codes subtract 0.01 (402.03 becomes 402.02).
            If dCodAgrup < 402.0 Then
                If dCodAgrup <= 401.06 Then
                    dCodAgrup += 0.35
                Else
                    dCodAgrup -= 0.03
                End If
            Else
                If dCodAgrup = 402.02 Then
                    boCta8 = True
                    dCodAgrup += 0.03
                Else
                    boCta8 = True
                    dCodAgrup -= 0.01
                End If
            End If

            Try
                ' Once raised, the flag stays set and later rows skip this test. It is raised only
                ' when the new code's digits are last found at the third character of NumCta.
                If Not boCambiarNumCta Then
                    Dim strCodAgrup As String = dCodAgrup.ToString("0.00")
                    strCodAgrup = Mid(strCodAgrup, strCodAgrup.Length - 1, 2)
                    Dim strNum As String = Mid(strNumCta, 3)
                    Dim iPosCta As Integer = strNum.LastIndexOf(strCodAgrup)
                    boCambiarNumCta = iPosCta = 0
                End If
                'Cambiar el código de agrupación de la cuenta y dejarla "en espera" con color verde
                Dim cmdBuilder As New OleDbCommandBuilder(adapterEMA)
                row.BeginEdit()
                row("CodAgrup") = Format(dCodAgrup, "0.00")
                ' Setting VerCodAgrup to 4 takes the row out of this pass's version 3 filter, so
                ' running the pass again does not recode it twice.
                row("VerCodAgrup") = 4
                row.EndEdit()
                adapterEMA.Update(dsEMA, "Catalogo_Cuentas")
                dsEMA.AcceptChanges()
            Catch ex As Exception
                MsgBox("Error al modificar el número de cuenta: " & row("NumCta") & "; " & row("NomCta") & vbNewLine &
                       "Error: " & ex.Message, MsgBoxStyle.Critical, "Mover Cuentas de la Zona Fronteriza")
                Return False
            End Try
        Next

        adapterEMA.Dispose()
        dsEMA.Dispose()
        adapterEMA = Nothing
        dsEMA = Nothing

        ' If the first pass already found a case, the second pass is skipped.
        If boCambiarNumCta Then
            Return boCambio
        End If

        'Cambiar el número de las cuentas nuevas
        'que identificar cuales cuentas se pueden cambiar el número y ubicación
        Try
            strCtasSQL.Clear()
            strCtasSQL.Append("SELECT * FROM Catalogo_Cuentas WHERE (CodAgrup In('401.04'")
            For dNumCta As Double = 401.05 To 401.41 Step 0.01
                strCtasSQL.AppendFormat(", '{0}'", dNumCta.ToString("0.00"))
            Next
            For dNumCta As Double = 402.02 To 402.05 Step 0.01
                strCtasSQL.AppendFormat(", '{0}'", dNumCta.ToString("0.00"))
            Next
            ' The second pass reloads the rows that are now version 4 and runs the same old-code
            ' search as pfrCC_MoverCtasZonaFront2, without changing anything.
            strCtasSQL.Append(") AND VerCodAgrup = 4) ORDER BY NumCta DESC")
            adapterEMA = New OleDbDataAdapter(strCtasSQL.ToString, cnnEMA)
            adapterEMA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsEMA = New DataSet
            adapterEMA.Fill(dsEMA, "Catalogo_Cuentas")
        Catch ex As Exception
            MsgBox("Error al cargar el Catálogo de Cuentas" & vbNewLine &
               "Error: " & ex.Message, MsgBoxStyle.Critical, "Mover Cuentas de la Zona Fronteriza")
            Return False
        End Try

        For Each row As DataRow In dsEMA.Tables("Catalogo_Cuentas").Rows
            Dim strNumCta As String = row("NumCta")
            Dim dCodAgrup As Double = CVDoble(row("CodAgrup"))
            Try
                Dim strNum As String = Mid(strNumCta, 3)
                Dim strCodAgrup As String = dCodAgrup.ToString("0.00")
                strCodAgrup = Mid(strCodAgrup, strCodAgrup.Length - 1, 2)
                Dim boCta8 As Boolean = dCodAgrup >= 402.0
                Dim iPosCta As Integer = strNum.LastIndexOf(strCodAgrup)
                If iPosCta <= 0 Then
                    'buscar subcuenta en el clasificador fiscal de EMA
                    Dim dCodAgrupEMA As Double = dCodAgrup
                    If dCodAgrup >= 402.0 And dCodAgrup <= 402.04 Then
                        dCodAgrupEMA += 0.01
                    ElseIf dCodAgrup = 402.05 Then
                        dCodAgrupEMA = 402.02
                    ElseIf dCodAgrup >= 401.04 And dCodAgrup <= 401.38 Then
                        dCodAgrupEMA += 0.03
                    ElseIf dCodAgrup >= 401.39 And dCodAgrup <= 401.41 Then
                        dCodAgrupEMA -= 0.35
                    End If
                    Dim strCodAgrupEMA As String = dCodAgrupEMA.ToString("0.00")
                    strCodAgrupEMA = Mid(strCodAgrupEMA, strCodAgrupEMA.Length - 1, 2)
                    iPosCta = strNum.LastIndexOf(strCodAgrupEMA)
                    If iPosCta <= 0 Then
                        'buscar subcuenta en el clasificador incluído +0.01
                        If dCodAgrup = 401.41 Then
                            dCodAgrupEMA = 401.39
                        Else
                            dCodAgrupEMA += 0.01
                        End If
                        strCodAgrupEMA = dCodAgrupEMA.ToString("0.00")
                        strCodAgrupEMA = Mid(strCodAgrupEMA, strCodAgrupEMA.Length - 1, 2)
                        iPosCta = strNum.LastIndexOf(strCodAgrupEMA)
                        If iPosCta > 0 Then
                            iPosCta += 2
                        End If
                    Else
                        iPosCta += 2
                    End If
                Else
                    iPosCta = 0
                End If
                ' Stops at the first row that pfrCC_MoverCtasZonaFront2 would renumber.
                boCambiarNumCta = iPosCta > 0
                If boCambiarNumCta Then
                    Exit For
                End If
            Catch ex As Exception
                MsgBox("Error al modificar el número de cuenta: " & row("NumCta") & "; " & row("NomCta") & vbNewLine &
                       "Error: " & ex.Message, MsgBoxStyle.Critical, "Mover Cuentas de la Zona Fronteriza")
                Return False
            End Try
        Next

        adapterEMA.Dispose()
        dsEMA.Dispose()
        adapterEMA = Nothing
        dsEMA = Nothing

        ' Returns True unless a load or save failed; the answer the caller needs is in
        ' boCambiarNumCta.
        Return boCambio

    End Function

    '**************************************************************************************************************
    '
    'Datos de la balanza
    '
    Public Function pfrBal_Datos_DataSet(ByRef adapterEMA_Bal As OleDbDataAdapter, ByRef dsEMA_Bal As DataSet, _
                                         ByVal lEjercicio As Long) As Boolean
        'obtener los datos EMA de la poliza
        On Error GoTo L0
        ' Fills the caller's adapter and dataset, both ByRef, with one row per balance movement of
        ' year lEjercicio in table Balanza_Datos. Returns False on success and True after an
        ' error, the reverse of the account routines.
        Dim strMensaje As String = "Error al verificar datos de la balanza de comprobación"
        Dim sqlBal As String = "SELECT Balanza.IdBalanza, Balanza.Periodo, Balanza.PeriodoTxt, " &
              "Balanza_Movimientos.IdMovBalanza, Balanza_Movimientos.IdCta, Catalogo_Cuentas.NumCta, " &
              "Catalogo_Cuentas.NomCta, Catalogo_SAT.CodAgrup,"
        ' Access joins text with &, and the doubled quotes put " - " between the parts of the
        ' computed Cuenta and CtaBal columns.
        sqlBal += " (Catalogo_SAT.TipoCuenta & "" - "" & Catalogo_SAT.NombreCuenta) As Cuenta, " &
              "Catalogo_Cuentas.Acredora, Balanza_Movimientos.SaldoIni, " &
              "Balanza_Movimientos.Debe, Balanza_Movimientos.Haber, " &
              "Balanza_Movimientos.SaldoFin, (Balanza.PeriodoTxt & "" - "" & Catalogo_Cuentas.NomCta) As CtaBal"
        ' Catalogo_SAT is on the outer side of the RIGHT JOIN, so movements whose account code has
        ' no SAT entry still appear, with empty SAT columns.
        sqlBal += " FROM Catalogo_SAT RIGHT JOIN ((Balanza INNER JOIN Balanza_Movimientos On Balanza.IdBalanza = " &
              "Balanza_Movimientos.IdBalanza) INNER JOIN Catalogo_Cuentas On " &
              "Balanza_Movimientos.IdCta = Catalogo_Cuentas.IdCta) On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
        sqlBal += " WHERE (Balanza.Ejercicio = " & lEjercicio & ")"
        sqlBal += " ORDER BY Balanza.Periodo, Catalogo_Cuentas.NumCta"
        adapterEMA_Bal = New OleDbDataAdapter(sqlBal, cnnEMA)
        adapterEMA_Bal.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMA_Bal = New DataSet
        adapterEMA_Bal.Fill(dsEMA_Bal, "Balanza_Datos")

        ' Returning here keeps a successful run from falling into the error handler below.
        Return False
L0:
        ' Err.Number is converted to Boolean, so any nonzero error adds its number and description
        ' to the message.
        If Err.Number Then
            strMensaje &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(strMensaje, MsgBoxStyle.Information, "Datos de la balanza de comprobación")
        Return True
    End Function

    ''' <summary>
    ''' Finds or creates the Balanza record for the month of fPeriodo, or for the year-end closing
    ''' when iPeriodo is 13, and returns its IdBalanza, or -1 after an error. Both arguments are
    ''' rewritten for the caller.
    ''' </summary>
    Public Function pfrBal_Verif(ByRef fPeriodo As Date, ByRef iPeriodo As Integer) As Long
        On Error GoTo L0
        Dim strMensaje As String = "Error al verificar datos de las Balanzas de comprobación"

        Dim strPeriodo As String = pfrPol_PeriodoTxt2(fPeriodo)
        ' Any period other than 13 is replaced by the month of fPeriodo.
        If iPeriodo <> 13 Then iPeriodo = fPeriodo.Month
        Dim iAño As Integer = fPeriodo.Year
        Dim iMes As Integer = fPeriodo.Month
        ' lIdBalanza stays 0 until a record is found or created. Next, fPeriodo is reset to day 1
        ' of its month, or to day 31 for the closing; in a shorter month, DateSerial carries day
        ' 31 over into the next month.
        Dim lIdBalanza As Long = 0
        'Verificar si ya existe un registro para el ejercicio y mes de la póliza actual
        fPeriodo = DateSerial(iAño, iMes, If(iPeriodo = 13, 31, 1))
        Dim strSql As String = "SELECT * FROM Balanza WHERE (Ejercicio = " &
                                    iAño & " And Mes = " & iMes & ")"
        ' The closing record is stored with Mes 13 and gets the fixed text Cierre del Ejercicio
        ' instead of the month text.
        If iPeriodo = 13 Then
            strSql = "SELECT * FROM Balanza WHERE (Ejercicio = " &
                                    iAño & " And Mes = 13)"
            strPeriodo = "Cierre del Ejercicio"
        End If
        Dim adapterEMA As New OleDbDataAdapter(strSql, cnnEMA)
        adapterEMA.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsEMA As New DataSet
        Dim cmdBuilder As OleDbCommandBuilder
        adapterEMA.Fill(dsEMA, "Balanza")
        If dsEMA.Tables("Balanza").Rows.Count = 0 Then
            'actualizar las pólizas en el EMA
            cmdBuilder = New OleDbCommandBuilder(adapterEMA)
            Dim row As DataRow = dsEMA.Tables("Balanza").NewRow
            row.BeginEdit()
            If iPeriodo = 13 Then
                row("Mes") = 13
            Else
                row("Mes") = iMes
            End If
            row("Ejercicio") = iAño
            row("Periodo") = fPeriodo
            row("PeriodoTxt") = strPeriodo
            row.EndEdit()
            dsEMA.Tables("Balanza").Rows.Add(row)
            adapterEMA.Update(dsEMA, "Balanza")
            dsEMA.AcceptChanges()
            ' The key is read from the in-memory row after the save. When it is still 0, the same
            ' query runs again below to fetch the stored key.
            lIdBalanza = row("IdBalanza")
        Else
            lIdBalanza = dsEMA.Tables("Balanza").Rows(0).Item("IdBalanza")
        End If
        dsEMA.Dispose()
        adapterEMA.Dispose()
        If lIdBalanza = 0 Then         'Buscar si ya se guardaron los datos
            adapterEMA = New OleDbDataAdapter(strSql, cnnEMA)
            adapterEMA.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsEMA = New DataSet
            adapterEMA.Fill(dsEMA, "Balanza")
            lIdBalanza = dsEMA.Tables("Balanza").Rows(0).Item("IdBalanza")
            dsEMA.Dispose()
            adapterEMA.Dispose()
        End If
        Return lIdBalanza
L0:
        If Err.Number Then
            strMensaje &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(strMensaje, MsgBoxStyle.Information, "Datos de la Balanzas de comprobación")
        Return -1
    End Function

    ''' <summary>
    ''' Looks up the balance for the month of fPeriodo in year AP_Ejercicio, counting only balances
    ''' that have movement rows. Returns its IdBalanza and moves fPeriodo to the stored Periodo, 0
    ''' when no such balance exists, or -1 after an error.
    ''' </summary>
    Public Function pfrBal_PeriodoAct(ByRef fPeriodo As Date, ByRef iPeriodo As Integer) As Long
        On Error GoTo L0
        Dim strMensaje As String = "Error al verificar datos de las Balanzas de comprobación"

        ' The year comes from AP_Ejercicio, not from fPeriodo, so only the month of fPeriodo is
        ' used.
        Dim iEjercicio As Integer = AP_Ejercicio
        Dim strPeriodo As String = pfrPol_PeriodoTxt2(fPeriodo)
        iPeriodo = fPeriodo.Month
        Dim lIdBalanza As Long = 0
        'Verificar si ya existe un registro para el ejercicio y mes de la póliza actual
        Dim sqlBal As String = "SELECT Balanza.IdBalanza, Balanza.Mes, Balanza.Ejercicio, " &
                                    "Balanza.Periodo, Balanza.PeriodoTxt," &
                                    " Count(Balanza_Movimientos.IdCta) As CantCtas"
        ' The inner join drops balances without movements, so only a balance with at least one
        ' movement row can be returned.
        sqlBal += " FROM Balanza INNER JOIN Balanza_Movimientos On Balanza.IdBalanza = " &
                                    "Balanza_Movimientos.IdBalanza"
        sqlBal += " WHERE (Balanza.Ejercicio = " & iEjercicio &
                    " And Mes = " & fPeriodo.Month & ")"
        sqlBal += " GROUP BY Balanza.IdBalanza, Balanza.Mes, Balanza.Ejercicio, " &
                                    "Balanza.Periodo, Balanza.PeriodoTxt"
        sqlBal += " HAVING (Count(Balanza_Movimientos.IdCta > 0))"
        sqlBal += " ORDER BY Balanza.Mes DESC"
        Dim adapterEMA_Bal As New OleDbDataAdapter(sqlBal, cnnEMA)
        adapterEMA_Bal.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsEMA_Bal As New DataSet
        adapterEMA_Bal.Fill(dsEMA_Bal, "Balanza")
        If dsEMA_Bal.Tables("Balanza").Rows.Count = 0 Then
            lIdBalanza = 0
        Else
            lIdBalanza = dsEMA_Bal.Tables("Balanza").Rows(0).Item("IdBalanza")
            ' fPeriodo is rewritten only when a balance is found.
            fPeriodo = dsEMA_Bal.Tables("Balanza").Rows(0).Item("Periodo")
        End If
        dsEMA_Bal.Dispose()
        adapterEMA_Bal.Dispose()
        Return lIdBalanza
L0:
        If Err.Number Then
            strMensaje &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(strMensaje, MsgBoxStyle.Information, "Datos de la Balanzas de comprobación")
        Return -1
    End Function

End Module

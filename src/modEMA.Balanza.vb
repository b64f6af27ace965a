Partial Module modEMA

#Region "Balanza"
    ''' <summary>
    ''' Builds the trial balance for one period or a run of months into aBalanza. It returns False
    ''' on success, or True after showing an error message. iMostrar picks which accounts the query
    ''' joins. Rows that share an account across months are merged into one entry, and a last
    ''' "SUMAN" entry carries the totals. On return, iCantCtas counts the account entries without
    ''' the totals row, and that row sits at index iCantCtas. With no rows, aBalanza is Nothing.
    ''' </summary>
    Function pfrEF_Balanza(ByRef aBalanza() As Bal_Movimientos, _
                           ByVal iPeriodo As Integer, _
                           ByVal iMostrar As Integer, _
                           ByVal sFiltro As String, _
                           ByRef iCantCtas As Integer, _
                           ByVal boSumaSoloMayor As Boolean, _
                           ByVal iMeses As Integer) As Boolean

        ' Any runtime error jumps to local_error, which reports it and makes the function return
        ' True. This includes a failed query or a failed value conversion on a row.
        On Error GoTo local_error

        Dim sMsgErr As String = "Error al verificar datos de la Balanza de Comprobación"
        Dim objSQL As New Text.StringBuilder

        '--- SELECT
        objSQL.Append("SELECT Catalogo_Saldo.*, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.IdSubCtaDe")
        ' Each case writes the FROM clause. Cases 2 and 4 also open the WHERE with their own
        ' condition ending in AND, so the period test that follows completes it. The other cases
        ' get their WHERE opened right after this Select.
        Select Case iMostrar
            Case 0  'Balanza completa
                objSQL.Append(" FROM Catalogo_Saldo INNER JOIN Catalogo_Cuentas On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta")
            Case 1  'Movimientos de la Cuenta de Mayor Seleccionada
                ' The derived table CC1 holds the ids of the top-level accounts plus one extra row
                ' with IdCta 0. The join therefore keeps accounts whose parent is 0 (top level)
                ' and accounts whose parent is a top-level account: two levels in all.
                objSQL.Append(" FROM (Catalogo_Cuentas INNER JOIN" & _
                              " (Select Catalogo_Cuentas.IdCta, Catalogo_Cuentas.IdSubCtaDe" & _
                              " FROM Catalogo_Cuentas" & _
                              " WHERE (Catalogo_Cuentas.IdSubCtaDe = 0)" & _
                              " UNION Select TOP 1 0 As IdCta, 0 As SubCta FROM Catalogo_Cuentas) As CC1" & _
                              " On Catalogo_Cuentas.IdSubCtaDe = CC1.IdCta) INNER JOIN Catalogo_Saldo" & _
                              " On Catalogo_Cuentas.IdCta = Catalogo_Saldo.IdCta")
                ' This view lists both levels, so the totals are forced to take only top-level
                ' rows, whatever the caller passed.
                boSumaSoloMayor = True
            Case 2  'Solo Cuentas de Mayor
                objSQL.Append(" FROM Catalogo_Saldo INNER JOIN Catalogo_Cuentas" & _
                              " On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta")
                objSQL.Append(" WHERE (Catalogo_Cuentas.IdSubCtaDe = 0 AND ")
            Case 3  'Solo Cuentas con Subcuentas
                ' Without the extra IdCta 0 row of case 1, CC1 matches only accounts whose parent
                ' is a top-level account, so the top-level accounts themselves are left out.
                objSQL.Append(" FROM (Catalogo_Cuentas INNER JOIN" & _
                              " (Select Catalogo_Cuentas.IdCta, Catalogo_Cuentas.IdSubCtaDe" & _
                              " FROM Catalogo_Cuentas" & _
                              " WHERE (Catalogo_Cuentas.IdSubCtaDe = 0)) As CC1" & _
                              " On Catalogo_Cuentas.IdSubCtaDe = CC1.IdCta) INNER JOIN Catalogo_Saldo" & _
                              " On Catalogo_Cuentas.IdCta = Catalogo_Saldo.IdCta")
                ' Every listed row feeds the totals here.
                boSumaSoloMayor = False
            Case 4  'Solo Cuentas Afectables
                objSQL.Append(" FROM Catalogo_Saldo INNER JOIN Catalogo_Cuentas" & _
                              " On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta")
                objSQL.Append(" WHERE (Catalogo_Cuentas.Afectable = -1 AND ")
                boSumaSoloMayor = False
        End Select
        ' Cases 0, 1 and 3 have no WHERE yet, so it is opened here. The parenthesis is closed
        ' after the optional filter.
        If iMostrar <> 2 And iMostrar <> 4 Then objSQL.AppendFormat(" WHERE (")
        ' Several months become an IN list of consecutive periods. For example, iPeriodo 3 with
        ' iMeses 3 gives "Catalogo_Saldo.Periodo In (3, 4, 5)". An iMeses of 1 or less tests a
        ' single period.
        If iMeses > 1 Then
            objSQL.AppendFormat("Catalogo_Saldo.Periodo In ({0}", iPeriodo)
            For i = 1 To iMeses - 1
                objSQL.AppendFormat(", {0}", iPeriodo + i)
            Next
            objSQL.Append(")")
        Else
            objSQL.AppendFormat("Catalogo_Saldo.Periodo = {0}", iPeriodo)
        End If
        ' sFiltro is inserted as raw SQL text inside the parentheses, so it must be a valid
        ' condition on the joined tables.
        If sFiltro <> "" Then objSQL.AppendFormat(" AND {0}", sFiltro)
        objSQL.Append(")")
        ' Ordering by account number and then period keeps all months of one account adjacent and
        ' in period order. The merge and the first-month/last-month balance logic below depend on
        ' that order.
        objSQL.Append(" ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo")

        '--- Creando las tablas virtuales para trabajar la informacion
        Dim odaCtaSdo As New OleDb.OleDbDataAdapter(objSQL.ToString, cnnEMA)
        ' AddWithKey brings the source's primary key into the DataTable schema along with the
        ' columns.
        odaCtaSdo.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsCtaSdo As New DataSet
        odaCtaSdo.Fill(dsCtaSdo, "Catalogo_Saldo")
        iCantCtas = dsCtaSdo.Tables("Catalogo_Saldo").Rows.Count
        If iCantCtas > 0 Then
            ' The upper bound iCantCtas leaves one slot past the account rows for the SUMAN totals
            ' entry. For example, 12 rows give indexes 0 to 12.
            ReDim aBalanza(iCantCtas)
            Dim rwCta As DataRow
            Dim dSumaSdoIniHaber As Double = 0.0
            Dim dSumaSdoIniDebe As Double = 0.0
            Dim dSumaSdoFinHaber As Double = 0.0
            Dim dSumaSdoFinDebe As Double = 0.0
            Dim dSumaDebe As Double = 0.0
            Dim dSumaHaber As Double = 0.0
            Dim j, iNivel As Integer
            Dim sSdoIniHaber As String = ""
            Dim sSdoIniDebe As String = ""
            Dim sDebe, sHaber, sSdoFinHaber, sSdoFinDebe As String
            ' aCtasEmp lists each IdCta in the order its entry was written, so an account's index
            ' here equals its index in aBalanza.
            Dim aCtasEmp As New ArrayList
            Dim iPos As Long = -1
            ' iReg is the next free index in aBalanza. It falls behind j once months of an account
            ' are merged.
            Dim iReg As Long = 0
            '------------ Inicio del proceso
            For j = 0 To iCantCtas - 1
                rwCta = dsCtaSdo.Tables("Catalogo_Saldo").Rows(j)
                ' Level codes written to the entry are 0 for a top-level account, 1 for a
                ' subaccount whose Afectable flag is false, and 10 for other subaccounts. The
                ' totals row later uses -1.
                iNivel = 10
                '------------ Calculos no afectado por la naturaleza de la cuenta - Sdo Inicial debe ser cero
                If rwCta("IdSubCtaDe") = 0 Then
                    iNivel = 0  'En este nivel queda la cuenta de Ctas de Mayor acumulado
                Else
                    If Not rwCta("Afectable") Then iNivel = 1  'En este nivel queda las cuentas de Mayor
                End If
                sSdoIniHaber = ""
                sSdoIniDebe = ""
                sDebe = pffNum(rwCta("Debe"), "MilesF2", 0)
                sHaber = pffNum(rwCta("Haber"), "MilesF2", 0)
                sSdoFinHaber = ""
                sSdoFinDebe = ""

                '--- Obteniendo suman parciales
                If (boSumaSoloMayor And rwCta("IdSubCtaDe") = 0) Or (Not boSumaSoloMayor) Then
                    dSumaDebe = dSumaDebe + rwCta("Debe")
                    dSumaHaber = dSumaHaber + rwCta("Haber")
                End If
                '--- Calculos dependientes del Tipo de Cuenta
                If IsDBNull(rwCta("Naturaleza_Manejo")) OrElse rwCta("Naturaleza_Manejo") <> "-1" Then
                    sSdoIniDebe = pffNum(rwCta("Saldo_Inicial"), "MilesF2", 0)
                    sSdoFinDebe = pffNum(rwCta("Saldo_Final"), "MilesF2", 0)
                    If (boSumaSoloMayor And rwCta("IdSubCtaDe") = 0) Or (Not boSumaSoloMayor) Then
                        ' The initial balance counts only for the first month of an account,
                        ' because aCtasEmp gains the account later in this iteration and later
                        ' months find it. The final balance counts only on the account's last row,
                        ' whose next row has another IdCta. Example: months 3 and 4 with initial
                        ' 100 and 150 and final 150 and 120 add 100 and 120 to the totals.
                        If Not aCtasEmp.Contains(rwCta("IdCta")) Then dSumaSdoIniDebe = dSumaSdoIniDebe + rwCta("Saldo_Inicial")
                        ' OrElse keeps Rows(j + 1) from being read on the last row.
                        If j = iCantCtas - 1 OrElse dsCtaSdo.Tables("Catalogo_Saldo").Rows(j + 1)("IdCta") <> rwCta("IdCta") Then dSumaSdoFinDebe = dSumaSdoFinDebe + rwCta("Saldo_Final")
                    End If
                Else
                    sSdoIniHaber = pffNum(rwCta("Saldo_Inicial"), "MilesF2", 0)
                    sSdoFinHaber = pffNum(rwCta("Saldo_Final"), "MilesF2", 0)
                    If (boSumaSoloMayor And rwCta("IdSubCtaDe") = 0) Or (Not boSumaSoloMayor) Then
                        If Not aCtasEmp.Contains(rwCta("IdCta")) Then dSumaSdoIniHaber = dSumaSdoIniHaber + rwCta("Saldo_Inicial")
                        If j = iCantCtas - 1 OrElse dsCtaSdo.Tables("Catalogo_Saldo").Rows(j + 1)("IdCta") <> rwCta("IdCta") Then dSumaSdoFinHaber = dSumaSdoFinHaber + rwCta("Saldo_Final")
                    End If
                End If

                '--- Verificando si la cuenta se repite
                iPos = -1
                ' Finds the entry already written for this account, if any. Its position in
                ' aCtasEmp is its index in aBalanza.
                If aCtasEmp.Contains(rwCta("IdCta")) Then iPos = aCtasEmp.IndexOf(rwCta("IdCta"))
                If iPos = -1 Then
                    'cuenta nueva
                    aBalanza(iReg) = New Bal_Movimientos(rwCta("IdCta"), iNivel, rwCta("NumCta"), rwCta("NomCta"), sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber)
                    iReg = iReg + 1
                    aCtasEmp.Add(rwCta("IdCta"))
                Else    'cuenta repetida, acumular valores
                    ' A later month is merged only when its debit or credit text is not "-". When
                    ' both are "-", the row changes nothing and the earlier month's final balance
                    ' stays.
                    If sDebe <> "-" Or sHaber <> "-" Then
                        ' The formatted amounts are read back with CVDoble, added, and formatted
                        ' again, so the entry keeps text. The final balance is replaced rather
                        ' than added: rows arrive in period order, so the latest month's closing
                        ' balance wins.
                        aBalanza(iPos).Debe = pffNum(CVDoble(aBalanza(iPos).Debe) + CVDoble(sDebe), "MilesF2", 0)
                        aBalanza(iPos).Haber = pffNum(CVDoble(aBalanza(iPos).Haber) + CVDoble(sHaber), "MilesF2", 0)
                        aBalanza(iPos).SdoFin_Deudor = sSdoFinDebe
                        aBalanza(iPos).SdoFin_Acreed = sSdoFinHaber
                    End If
                End If
            Next

            '--- Verificando si las cuentas fueron las mismas
            If iReg <> iCantCtas Then
                ReDim Preserve aBalanza(iReg)
                iCantCtas = iReg
            End If

            '--- Sumando
            j = iCantCtas
            iNivel = -1
            sSdoIniHaber = pffNum(dSumaSdoIniHaber, "MilesF2", 0)
            sSdoIniDebe = pffNum(dSumaSdoIniDebe, "MilesF2", 0)
            sDebe = pffNum(dSumaDebe, "MilesF2", 0)
            sHaber = pffNum(dSumaHaber, "MilesF2", 0)
            sSdoFinHaber = pffNum(dSumaSdoFinHaber, "MilesF2", 0)
            sSdoFinDebe = pffNum(dSumaSdoFinDebe, "MilesF2", 0)
            aBalanza(j) = New Bal_Movimientos(0, iNivel, "", "SUMAN", sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber)
        Else
            ' With no rows, the caller gets Nothing and iCantCtas stays 0.
            aBalanza = Nothing
        End If

        '--- Liberando la memoria
        odaCtaSdo.Dispose()
        dsCtaSdo.Dispose()
        odaCtaSdo = Nothing
        dsCtaSdo = Nothing

        ' False means success. True comes only from the error path.
        Return False

local_error:
        If Err.Number <> 0 Then
            sMsgErr = sMsgErr & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsgErr, vbInformation, "Datos de la Balanza de Comprobación")
        ' Resume salir clears the error state and continues at salir, which returns True.
        Resume salir
salir:
        Return True
    End Function

    ''' <summary>
    ''' Builds the same kind of trial balance, ordered as a tree. Each top-level account is followed
    ''' by its subaccounts down to four levels, each level's name indented by one more space (two to
    ''' five). Every level is a separate query per parent account. It returns False on success or
    ''' True after an error message. The totals entry sits at index iCantCtas, and aBalanza is
    ''' Nothing when no top-level rows match.
    ''' </summary>
    Function pfrEF_Balanza_OrdSubCta(ByRef aBalanza() As Bal_Movimientos, _
                           ByVal iPeriodo As Integer, _
                           ByVal sFiltro As String, _
                           ByRef iCantCtas As Integer, _
                           ByVal iMeses As Integer) As Boolean

        On Error GoTo local_error

        Dim sMsgErr As String = "Error al verificar datos de la Balanza de Comprobación"
        Dim sSQL As String = "SELECT Catalogo_Saldo.*, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.IdSubCtaDe"
        sSQL = sSQL & " FROM Catalogo_Saldo INNER JOIN Catalogo_Cuentas On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta"

        '--- SQL
        If iMeses > 1 Then
            sSQL = sSQL & " WHERE (Catalogo_Saldo.Periodo In (" & iPeriodo
            For i = 1 To iMeses - 1
                sSQL = sSQL & ", " & iPeriodo + i
            Next
            sSQL = sSQL & ")"
        Else
            sSQL = sSQL & " WHERE (Catalogo_Saldo.Periodo = " & iPeriodo
        End If
        If sFiltro <> "" Then sSQL = sSQL & " AND " & sFiltro
        ' The first query takes only top-level accounts. Their children are fetched later, parent
        ' by parent.
        Dim sSQL_Inicial = sSQL & " AND Catalogo_Cuentas.IdSubCtaDe = 0)"
        sSQL_Inicial = sSQL_Inicial & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo"

        '--- Creando las tablas virtuales para trabajar la informacion
        Dim odaCtaSdo As New OleDb.OleDbDataAdapter(sSQL_Inicial, cnnEMA)
        odaCtaSdo.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsCtaSdo As New DataSet
        odaCtaSdo.Fill(dsCtaSdo, "Catalogo_Saldo")
        iCantCtas = dsCtaSdo.Tables("Catalogo_Saldo").Rows.Count
        If iCantCtas > 0 Then
            ' The array starts with one slot per top-level row plus one. The subaccount loops grow
            ' it as needed, and it is trimmed at the end.
            ReDim aBalanza(iCantCtas)
            Dim rwCta As DataRow
            Dim dSumaSdoIniHaber As Double = 0.0
            Dim dSumaSdoIniDebe As Double = 0.0
            Dim dSumaSdoFinHaber As Double = 0.0
            Dim dSumaSdoFinDebe As Double = 0.0
            Dim dSumaDebe As Double = 0.0
            Dim dSumaHaber As Double = 0.0
            Dim j, iNivel As Integer
            Dim sSdoIniHaber As String = ""
            Dim sSdoIniDebe As String = ""
            Dim sDebe As String = ""
            Dim sHaber As String = ""
            Dim sSdoFinHaber As String = ""
            Dim sSdoFinDebe As String = ""
            Dim aCtasEmp As New ArrayList
            Dim iPos As Long = 0
            ' From here, iCantCtas is reused as the next free index in aBalanza and ends as the
            ' entry count.
            iCantCtas = 0
            '------------ Inicio del proceso
            For j = 0 To dsCtaSdo.Tables("Catalogo_Saldo").Rows.Count - 1
                rwCta = dsCtaSdo.Tables("Catalogo_Saldo").Rows(j)
                '----btieneCalculosGenerales----
                pfrEF_Balanza_OrdSubCta_Sub(rwCta, iNivel, sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber, _
                             dSumaDebe, dSumaHaber, dSumaSdoIniDebe, dSumaSdoFinDebe, dSumaSdoIniHaber, dSumaSdoFinHaber)

                '--- Verificando si la cuenta se repite
                iPos = -1
                ' Repeats are looked for only when several months are read. With a single month,
                ' every row is taken as a new account.
                If aCtasEmp.Contains(rwCta("IdCta")) And iMeses > 1 Then iPos = aCtasEmp.IndexOf(rwCta("IdCta"))
                If iPos = -1 Then
                    'cuenta nueva
                    aCtasEmp.Add(rwCta("IdCta"))
                    aBalanza(iCantCtas) = New Bal_Movimientos(rwCta("IdCta"), iNivel, rwCta("NumCta"), rwCta("NomCta"), sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber)
                    iPos = iCantCtas
                    iCantCtas = iCantCtas + 1
                Else    'cuenta repetida, acumular valores
                    ' The movements are added and the final balance is taken from this later
                    ' month, the same merge the repeat helper applies to subaccounts.
                    aBalanza(iPos).Debe = pffNum(CVDoble(aBalanza(iPos).Debe) + CVDoble(sDebe), "MilesF2", 0)
                    aBalanza(iPos).Haber = pffNum(CVDoble(aBalanza(iPos).Haber) + CVDoble(sHaber), "MilesF2", 0)
                    aBalanza(iPos).SdoFin_Deudor = sSdoFinDebe
                    aBalanza(iPos).SdoFin_Acreed = sSdoFinHaber
                    ' Its subaccounts were listed with its first month
                    Continue For
                End If

                '--- Obteniendo subcuentas
                sSQL_Inicial = sSQL & " AND IdSubCtaDe = " & rwCta("IdCta") & ")"
                sSQL_Inicial = sSQL_Inicial & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo"

                '--- Creando las tablas virtuales para trabajar la informacion
                Dim odaCtaSdoSub As New OleDb.OleDbDataAdapter(sSQL_Inicial, cnnEMA)
                odaCtaSdoSub.MissingSchemaAction = MissingSchemaAction.AddWithKey
                Dim dsCtaSdoSub As New DataSet
                odaCtaSdoSub.Fill(dsCtaSdoSub, "Catalogo_Saldo")
                Dim rwCtaSub As DataRow
                For iCta = 0 To dsCtaSdoSub.Tables("Catalogo_Saldo").Rows.Count - 1
                    ' Grows the array so every row of this child query fits after the entries
                    ' already written, with one spare slot. Example: iCantCtas 5, upper bound 5
                    ' and 3 children give 8 > 5, so the new upper bound is 8 and rows go to 5, 6
                    ' and 7. The test runs on each pass because deeper levels also write entries
                    ' and resize.
                    If iCantCtas + dsCtaSdoSub.Tables("Catalogo_Saldo").Rows.Count > aBalanza.GetUpperBound(0) Then
                        ReDim Preserve aBalanza(iCantCtas + dsCtaSdoSub.Tables("Catalogo_Saldo").Rows.Count)
                    End If
                    rwCtaSub = dsCtaSdoSub.Tables("Catalogo_Saldo").Rows(iCta)
                    '----btieneCalculosGenerales----
                    pfrEF_Balanza_OrdSubCta_Sub(rwCtaSub, iNivel, sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber, _
                                 dSumaDebe, dSumaHaber, dSumaSdoIniDebe, dSumaSdoFinDebe, dSumaSdoIniHaber, dSumaSdoFinHaber)
                    ' A later month of a child that is already listed is merged into its entry.
                    ' Its own children are not queried again, since they were read with its first
                    ' month.
                    If pfrEF_Balanza_OrdSubCta_Repetida(aBalanza, aCtasEmp, rwCtaSub, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber) Then Continue For
                    ' Two leading spaces mark the first sublevel. The deeper levels use three,
                    ' four and five.
                    aBalanza(iCantCtas) = New Bal_Movimientos(rwCtaSub("IdCta"), iNivel, rwCtaSub("NumCta"), "  " & rwCtaSub("NomCta"), sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber)
                    iCantCtas = iCantCtas + 1
                    '--- Segunda subcuenta
                    sSQL_Inicial = sSQL & " And IdSubCtaDe = " & rwCtaSub("IdCta") & ")"
                    sSQL_Inicial = sSQL_Inicial & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo"

                    '--- Creando las tablas virtuales para trabajar la informacion
                    Dim odaCtaSdoSub2 As New OleDb.OleDbDataAdapter(sSQL_Inicial, cnnEMA)
                    odaCtaSdoSub2.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    Dim dsCtaSdoSub2 As New DataSet
                    odaCtaSdoSub2.Fill(dsCtaSdoSub2, "Catalogo_Saldo")
                    Dim rwCtaSub2 As DataRow
                    For iCta2 = 0 To dsCtaSdoSub2.Tables("Catalogo_Saldo").Rows.Count - 1
                        If iCantCtas + dsCtaSdoSub2.Tables("Catalogo_Saldo").Rows.Count > aBalanza.GetUpperBound(0) Then
                            ReDim Preserve aBalanza(iCantCtas + dsCtaSdoSub2.Tables("Catalogo_Saldo").Rows.Count)
                        End If
                        rwCtaSub2 = dsCtaSdoSub2.Tables("Catalogo_Saldo").Rows(iCta2)
                        '----btieneCalculosGenerales----
                        pfrEF_Balanza_OrdSubCta_Sub(rwCtaSub2, iNivel, sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber, _
                                     dSumaDebe, dSumaHaber, dSumaSdoIniDebe, dSumaSdoFinDebe, dSumaSdoIniHaber, dSumaSdoFinHaber)
                        If pfrEF_Balanza_OrdSubCta_Repetida(aBalanza, aCtasEmp, rwCtaSub2, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber) Then Continue For
                        aBalanza(iCantCtas) = New Bal_Movimientos(rwCtaSub2("IdCta"), iNivel, rwCtaSub2("NumCta"), "   " & rwCtaSub2("NomCta"), sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber)
                        iCantCtas = iCantCtas + 1
                        '--- Tercera subcuenta
                        sSQL_Inicial = sSQL & " And IdSubCtaDe = " & rwCtaSub2("IdCta") & ")"
                        sSQL_Inicial = sSQL_Inicial & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo"

                        '--- Creando las tablas virtuales para trabajar la informacion
                        Dim odaCtaSdoSub3 As New OleDb.OleDbDataAdapter(sSQL_Inicial, cnnEMA)
                        odaCtaSdoSub3.MissingSchemaAction = MissingSchemaAction.AddWithKey
                        Dim dsCtaSdoSub3 As New DataSet
                        odaCtaSdoSub3.Fill(dsCtaSdoSub3, "Catalogo_Saldo")
                        Dim rwCtaSub3 As DataRow
                        For iCta3 = 0 To dsCtaSdoSub3.Tables("Catalogo_Saldo").Rows.Count - 1
                            If iCantCtas + dsCtaSdoSub3.Tables("Catalogo_Saldo").Rows.Count > aBalanza.GetUpperBound(0) Then
                                ReDim Preserve aBalanza(iCantCtas + dsCtaSdoSub3.Tables("Catalogo_Saldo").Rows.Count)
                            End If
                            rwCtaSub3 = dsCtaSdoSub3.Tables("Catalogo_Saldo").Rows(iCta3)
                            '----btieneCalculosGenerales----
                            pfrEF_Balanza_OrdSubCta_Sub(rwCtaSub3, iNivel, sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber, _
                                         dSumaDebe, dSumaHaber, dSumaSdoIniDebe, dSumaSdoFinDebe, dSumaSdoIniHaber, dSumaSdoFinHaber)
                            If pfrEF_Balanza_OrdSubCta_Repetida(aBalanza, aCtasEmp, rwCtaSub3, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber) Then Continue For
                            aBalanza(iCantCtas) = New Bal_Movimientos(rwCtaSub3("IdCta"), iNivel, rwCtaSub3("NumCta"), "    " & rwCtaSub3("NomCta"), sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber)
                            iCantCtas = iCantCtas + 1
                            '--- Cuarta subcuenta
                            sSQL_Inicial = sSQL & " And IdSubCtaDe = " & rwCtaSub3("IdCta") & ")"
                            sSQL_Inicial = sSQL_Inicial & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo"

                            '--- Creando las tablas virtuales para trabajar la informacion
                            Dim odaCtaSdoSub4 As New OleDb.OleDbDataAdapter(sSQL_Inicial, cnnEMA)
                            odaCtaSdoSub4.MissingSchemaAction = MissingSchemaAction.AddWithKey
                            Dim dsCtaSdoSub4 As New DataSet
                            odaCtaSdoSub4.Fill(dsCtaSdoSub4, "Catalogo_Saldo")
                            Dim rwCtaSub4 As DataRow
                            For iCta4 = 0 To dsCtaSdoSub4.Tables("Catalogo_Saldo").Rows.Count - 1
                                If iCantCtas + dsCtaSdoSub4.Tables("Catalogo_Saldo").Rows.Count > aBalanza.GetUpperBound(0) Then
                                    ReDim Preserve aBalanza(iCantCtas + dsCtaSdoSub4.Tables("Catalogo_Saldo").Rows.Count)
                                End If
                                rwCtaSub4 = dsCtaSdoSub4.Tables("Catalogo_Saldo").Rows(iCta4)
                                '----btieneCalculosGenerales----
                                pfrEF_Balanza_OrdSubCta_Sub(rwCtaSub4, iNivel, sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber, _
                                             dSumaDebe, dSumaHaber, dSumaSdoIniDebe, dSumaSdoFinDebe, dSumaSdoIniHaber, dSumaSdoFinHaber)
                                If pfrEF_Balanza_OrdSubCta_Repetida(aBalanza, aCtasEmp, rwCtaSub4, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber) Then Continue For
                                aBalanza(iCantCtas) = New Bal_Movimientos(rwCtaSub4("IdCta"), iNivel, rwCtaSub4("NumCta"), "     " & rwCtaSub4("NomCta"), sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber)
                                iCantCtas = iCantCtas + 1
                            Next
                        Next
                    Next
                Next
            Next

            '--- Sumando
            j = iCantCtas
            ' Cuts the array to exactly one slot past the last entry, which holds the totals row.
            ReDim Preserve aBalanza(iCantCtas)
            iNivel = -1
            sSdoIniHaber = pffNum(dSumaSdoIniHaber, "MilesF2", 0)
            sSdoIniDebe = pffNum(dSumaSdoIniDebe, "MilesF2", 0)
            sDebe = pffNum(dSumaDebe, "MilesF2", 0)
            sHaber = pffNum(dSumaHaber, "MilesF2", 0)
            sSdoFinHaber = pffNum(dSumaSdoFinHaber, "MilesF2", 0)
            sSdoFinDebe = pffNum(dSumaSdoFinDebe, "MilesF2", 0)
            aBalanza(j) = New Bal_Movimientos(0, iNivel, "", "SUMAN", sSdoIniDebe, sSdoIniHaber, sDebe, sHaber, sSdoFinDebe, sSdoFinHaber)
        Else
            aBalanza = Nothing
        End If

        '--- Liberando la memoria
        odaCtaSdo.Dispose()
        dsCtaSdo.Dispose()
        odaCtaSdo = Nothing
        dsCtaSdo = Nothing

        Return False

local_error:
        If Err.Number <> 0 Then
            sMsgErr = sMsgErr & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsgErr, vbInformation, "Datos de la Balanza de Comprobación")
        Resume salir
salir:
        Return True
    End Function

    ''' <summary>
    ''' With several months a subaccount comes once per month. True when rwCta's account is already
    ''' listed: its debit and credit are added and its final balance replaced, as for a repeated
    ''' major account. Otherwise the account is noted in aCtasEmp, whose positions follow aBalanza.
    ''' </summary>
    Private Function pfrEF_Balanza_OrdSubCta_Repetida(aBalanza() As Bal_Movimientos, aCtasEmp As ArrayList, rwCta As DataRow,
                                                      sDebe As String, sHaber As String, sSdoFinDebe As String, sSdoFinHaber As String) As Boolean
        Dim iPos As Integer = aCtasEmp.IndexOf(rwCta("IdCta"))
        If iPos = -1 Then aCtasEmp.Add(rwCta("IdCta")) : Return False
        ' aBalanza is passed by value, but the array itself is shared, so the With block writes
        ' into the caller's element. The array is never resized here.
        With aBalanza(iPos)
            .Debe = pffNum(CVDoble(.Debe) + CVDoble(sDebe), "MilesF2", 0)
            .Haber = pffNum(CVDoble(.Haber) + CVDoble(sHaber), "MilesF2", 0)
            .SdoFin_Deudor = sSdoFinDebe
            .SdoFin_Acreed = sSdoFinHaber
        End With
        Return True
    End Function
#End Region

End Module

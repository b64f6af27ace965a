' Normalizes the special-account marks (CtaEspecial) in Catalogo_Cuentas through the connection
' cnnEMA. It runs passes for clients, providers, a cost/expense rule, banks and cash. Each
' anchored pass finds up to three anchor accounts, first by a plain mark such as 'CL' and then by
' fixed CodAgrup codes. For each anchor it asks pfrCC_SubCuentas for a level index iC, then stamps
' a ".A" mark on postable accounts whose IdSubCuentaN column in Catalogo_SubCuentas equals that
' anchor. The passes run in sequence, reuse adp, ds, cmd and the anchor variables, and clear the
' anchors before each new search.
Imports System.Data.OleDb

Partial Module modEMA

#Region "Declarar variables de Modulo"

#End Region

    ''' <summary>
    ''' Writes to the database as it goes, with no transaction in this code, so an early True return
    ''' or a trapped error leaves the passes already done in place; it returns False only when every
    ''' pass has finished.
    ''' </summary>
    Public Function pfrCC_Verif_ClieProv() As Boolean
        ' Any runtime error jumps to Err_, which shows a message and makes the function return
        ' True.
        On Error GoTo Err_
        Dim strError As String = "Error al verificar datos de las SubCuentas del Catalogo de Cuentas"
        Dim iC As Long = 0
        Dim iCta As Long = 0, iCta1nivel As Long = 0, iCta2nivel As Long = 0

        ' When the EM_Imp_DIA setting is "NDia", the client pass also covers income accounts that
        ' carry an RFC.
        Dim bAplicarOrigen As Boolean = (pfrEM_Config("EM_Imp_DIA") = "NDia")
        Dim strSQL As String

        ' Null marks and codes are replaced first because a SQL test such as CtaEspecial <> 'CL.A'
        ' excludes Null rows, and comparing a DBNull field with a string in the row loops below
        ' would raise an error.
        strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = '-' WHERE (Catalogo_Cuentas.CtaEspecial Is Null)"
        Dim cmd As OleDbCommand = New OleDbCommand(strSQL, cnnEMA)
        cmd.ExecuteNonQuery()

        strSQL = "UPDATE Catalogo_Cuentas SET CodAgrup = '0' WHERE (Catalogo_Cuentas.CodAgrup Is Null OR Catalogo_Cuentas.CodAgrup = '')"
        cmd = New OleDbCommand(strSQL, cnnEMA)
        cmd.ExecuteNonQuery()

        strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas WHERE (TipoCuenta = 'Act') ORDER BY Catalogo_Cuentas.NumCta"
        Dim adp As OleDbDataAdapter = New OleDbDataAdapter(strSQL, cnnEMA)
        ' AddWithKey loads the table's key so later refills merge into existing rows by key and
        ' the command builders can generate UPDATE statements for the edited rows.
        adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds As DataSet = New DataSet()
        adp.Fill(ds, "Catalogo_Cuentas")

        'verificar si encuentra CODIGO EN ESPECIAL PARA CLIENTES Y ENCUENTRA Y UTILIZA EL DE CLIENTES
        strSQL = "CtaEspecial = 'CL'" '<=== Clientes
        Dim fFilas As DataRow() = ds.Tables("Catalogo_Cuentas").Select(strSQL)
        If Not fFilas Is Nothing AndAlso fFilas.Length > 0 Then
            ' An account already marked 'CL' becomes the first anchor, so it wins over any
            ' CodAgrup match.
            iCta = fFilas(0).Item("IdCta")
        End If
        ' Choose picks the code by 1-based index. Example: 'CL' on IdCta 10, code 105 on 10,
        ' 105.01 on 12, 105.02 on 15 gives anchors 10, 12 and 15; 105 repeats anchor 10 and is
        ' skipped. Without 'CL', 105 on IdCta 20 becomes iCta and later matches fill the next free
        ' slot.
        For iCod As Integer = 1 To 3 '<== Clientes
            strSQL = "CodAgrup = '" & Choose(iCod, "105", "105.01", "105.02") & "'"
            fFilas = ds.Tables("Catalogo_Cuentas").Select(strSQL)
            If Not fFilas Is Nothing AndAlso fFilas.Length > 0 Then
                If iCta = fFilas(0).Item("IdCta") Then
                ElseIf iCta = 0 Then
                    iCta = fFilas(0).Item("IdCta")
                ElseIf iCta1nivel = 0 Then
                    iCta1nivel = fFilas(0).Item("IdCta")
                ElseIf iCta2nivel = 0 Then
                    iCta2nivel = fFilas(0).Item("IdCta")
                    Exit For
                End If
            End If
        Next

        adp.Dispose()
        ds.Dispose()

        ' A nonzero Long counts as True, so nothing is marked when no anchor was found; level 1
        ' uses iCta, and levels 2 and 3 switch to the next anchor or stop at the first empty slot.
        If iCta Then
            For iNivel As Integer = 1 To 3
                If iNivel = 2 Then
                    If iCta1nivel Then
                        iCta = iCta1nivel
                    Else
                        Exit For
                    End If
                ElseIf iNivel = 3 Then
                    If iCta2nivel Then
                        iCta = iCta2nivel
                    Else
                        Exit For
                    End If
                End If
                ' A True result from pfrCC_SubCuentas ends the whole function with True, skipping
                ' all later passes.
                If pfrCC_SubCuentas(iCta, iC) Then
                    adp = Nothing
                    ds = Nothing
                    Return True
                End If

                'si aplica activo y pasivo sin Iva por Utilidades
                If bAplicarOrigen Then
                    'marcar las cuentas sin RFC
                    strSQL = "UPDATE Catalogo_Cuentas SET RFC = '-' WHERE (IsNull(RFC) OR RFC = '')"
                    ' Blank RFCs become '-' first so the next update's RFC <> '-' test separates
                    ' accounts that have an RFC from those without; a Null RFC would fall out of
                    ' both sides.
                    cmd = New OleDbCommand(strSQL, cnnEMA)
                    cmd.ExecuteNonQuery()

                    'marcar como clientes las cuentas de ingresos con RFC
                    strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = 'CL.A' WHERE (CtaEspecial <> 'CL.A' AND TipoCuenta = 'Ing' AND Afectable = -1 AND RFC <> '-')"
                    cmd = New OleDbCommand(strSQL, cnnEMA)
                    cmd.ExecuteNonQuery()
                End If

                ' The column name is built from iC as it stands after the call, e.g. iC = 2 gives
                ' "IdSubCuenta2".
                Dim strCampoIdSubCta As String = "IdSubCuenta" & Format(iC, "0")
                'encontrar cuenta de clientes
                strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas INNER JOIN Catalogo_SubCuentas ON Catalogo_Cuentas.IdCta = Catalogo_SubCuentas.IdCta"
                strSQL = strSQL & " WHERE (Catalogo_Cuentas.Afectable = -1 AND Catalogo_SubCuentas." & strCampoIdSubCta & " = " & iCta
                If bAplicarOrigen Then
                    ' In "NDia" mode income accounts join the search, although those with an RFC
                    ' were already marked CL.A just above and are filtered out here.
                    strSQL = strSQL & " AND Catalogo_Cuentas.TipoCuenta In('Act', 'Ing') AND Catalogo_Cuentas.CtaEspecial <> 'CL.A')"
                Else
                    strSQL = strSQL & " AND Catalogo_Cuentas.TipoCuenta = 'Act' AND Catalogo_Cuentas.CtaEspecial <> 'CL.A')"
                End If
                adp = New OleDbDataAdapter(strSQL, cnnEMA)
                adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ds = New DataSet()
                adp.Fill(ds, "Catalogo_Cuentas")
                ' For each hit, the command builder derives the UPDATE from the adapter's SELECT,
                ' the table is refilled, the row is marked, Update writes it back and
                ' AcceptChanges leaves the row unchanged for the next round.
                For Each dtrRow As DataRow In ds.Tables("Catalogo_Cuentas").Rows
                    If dtrRow("CtaEspecial") <> "CL.A" Then
                        Dim objCmdBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(adp)
                        adp.Fill(ds, "Catalogo_Cuentas")
                        dtrRow.BeginEdit()
                        dtrRow("CtaEspecial") = "CL.A"
                        dtrRow.EndEdit()
                        adp.Update(ds, "Catalogo_Cuentas")
                        ds.AcceptChanges()
                    End If
                Next

                adp.Dispose()
                ds.Dispose()
                adp = Nothing
                ds = Nothing

                ' The mark is kept only on postable accounts; any non-postable account that
                ' carries CL.A goes back to '-'.
                strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = '-' WHERE (Catalogo_Cuentas.Afectable = 0 AND Catalogo_Cuentas.CtaEspecial = 'CL.A')"
                cmd = New OleDbCommand(strSQL, cnnEMA)
                cmd.ExecuteNonQuery()
            Next
        End If

        ' Providers repeat the client scheme on liability ('Pas') accounts with the 'PV' mark and
        ' codes 201, 201.01, 201.02, without the RFC step.
        iCta = 0 : iCta1nivel = 0 : iCta2nivel = 0
        strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas WHERE (TipoCuenta = 'Pas') ORDER BY Catalogo_Cuentas.NumCta"
        adp = New OleDbDataAdapter(strSQL, cnnEMA)
        adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds = New DataSet()
        adp.Fill(ds, "Catalogo_Cuentas")

        'verificar si encuentra CODIGO EN ESPECIAL PARA PROVEEDORES Y ENCUENTRA Y UTILIZA EL DE PROVEEDORES
        strSQL = "CtaEspecial = 'PV'" '<=== Proveedores
        fFilas = ds.Tables("Catalogo_Cuentas").Select(strSQL)
        If Not fFilas Is Nothing AndAlso fFilas.Length > 0 Then
            iCta = fFilas(0).Item("IdCta")
        End If
        For iCod As Integer = 1 To 3 '<== proveedores
            strSQL = "CodAgrup = '" & Choose(iCod, "201", "201.01", "201.02") & "'"
            fFilas = ds.Tables("Catalogo_Cuentas").Select(strSQL)
            If Not fFilas Is Nothing AndAlso fFilas.Length > 0 Then
                If iCta = fFilas(0).Item("IdCta") Then
                ElseIf iCta = 0 Then
                    iCta = fFilas(0).Item("IdCta")
                ElseIf iCta1nivel = 0 Then
                    iCta1nivel = fFilas(0).Item("IdCta")
                ElseIf iCta2nivel = 0 Then
                    iCta2nivel = fFilas(0).Item("IdCta")
                    Exit For
                End If
            End If
        Next

        adp.Dispose()
        ds.Dispose()

        If iCta Then
            For iNivel As Integer = 1 To 3
                If iNivel = 2 Then
                    If iCta1nivel Then
                        iCta = iCta1nivel
                    Else
                        Exit For
                    End If
                ElseIf iNivel = 3 Then
                    If iCta2nivel Then
                        iCta = iCta2nivel
                    Else
                        Exit For
                    End If
                End If
                ' The adapter and dataset were already disposed after the search, so this only
                ' repeats the cleanup before the True exit.
                If pfrCC_SubCuentas(iCta, iC) Then
                    adp.Dispose()
                    ds.Dispose()
                    adp = Nothing
                    ds = Nothing
                    Return True
                End If
                Dim strCampoIdSubCta As String = "IdSubCuenta" & Format(iC, "0")
                'encontrar cuenta de proveedores
                strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas INNER JOIN Catalogo_SubCuentas ON Catalogo_Cuentas.IdCta = Catalogo_SubCuentas.IdCta"
                ' The SQL keeps every postable liability under the anchor; accounts already marked
                ' PV.A are skipped by the row test below.
                strSQL = strSQL & " WHERE (Catalogo_Cuentas.Afectable = -1 AND Catalogo_SubCuentas." & strCampoIdSubCta & " = " & iCta & " AND Catalogo_Cuentas.TipoCuenta = 'Pas' AND Catalogo_Cuentas.CtaEspecial <> ' ')"
                adp = New OleDbDataAdapter(strSQL, cnnEMA)
                adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ds = New DataSet()
                adp.Fill(ds, "Catalogo_Cuentas")
                For Each dtrRow As DataRow In ds.Tables("Catalogo_Cuentas").Rows
                    If dtrRow("CtaEspecial") <> "PV.A" Then
                        Dim objCmdBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(adp)
                        adp.Fill(ds, "Catalogo_Cuentas")
                        dtrRow.BeginEdit()
                        dtrRow("CtaEspecial") = "PV.A"
                        dtrRow.EndEdit()
                        adp.Update(ds, "Catalogo_Cuentas")
                        ds.AcceptChanges()
                    End If
                Next

                adp.Dispose()
                ds.Dispose()

                strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = '-' WHERE (Catalogo_Cuentas.Afectable = 0 AND Catalogo_Cuentas.CtaEspecial = 'PV.A')"
                cmd = New OleDbCommand(strSQL, cnnEMA)
                cmd.ExecuteNonQuery()

                ' The LEFT JOIN yields accounts marked PV.A whose IdSubCuentaN value is Null,
                ' including those with no Catalogo_SubCuentas row at all, and each one is reset to
                ' '-'.
                strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas LEFT JOIN Catalogo_SubCuentas ON Catalogo_Cuentas.IdCta = Catalogo_SubCuentas.IdCta"
                strSQL = strSQL & " WHERE (Catalogo_Cuentas.CtaEspecial = 'PV.A' AND Catalogo_SubCuentas." & strCampoIdSubCta & " Is Null)"
                adp = New OleDbDataAdapter(strSQL, cnnEMA)
                adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ds = New DataSet()
                adp.Fill(ds, "Catalogo_Cuentas")
                For Each dtrRow As DataRow In ds.Tables("Catalogo_Cuentas").Rows
                    Dim objCmdBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(adp)
                    adp.Fill(ds, "Catalogo_Cuentas")
                    dtrRow.BeginEdit()
                    dtrRow("CtaEspecial") = "-"
                    dtrRow.EndEdit()
                    adp.Update(ds, "Catalogo_Cuentas")
                    ds.AcceptChanges()
                Next

                adp.Dispose()
                ds.Dispose()
            Next
        End If

        ' Each distinct parent (IdSubCtaDe > 0) that has a CST.A child spreads CST.A to its other
        ' postable children. Example: under parent 40, cost account A is CST.A, so cost account B
        ' and expense account C become CST.A; the next update then turns C into GST.A.
        strSQL = "SELECT Catalogo_Cuentas.CtaEspecial, Catalogo_Cuentas.IdSubCtaDe FROM Catalogo_Cuentas GROUP BY Catalogo_Cuentas.CtaEspecial, Catalogo_Cuentas.IdSubCtaDe HAVING (Catalogo_Cuentas.CtaEspecial = 'CST.A' AND Catalogo_Cuentas.IdSubCtaDe > 0)"
        adp = New OleDbDataAdapter(strSQL, cnnEMA)
        adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds = New DataSet()
        adp.Fill(ds, "Catalogo_Cuentas")
        For Each dtrRow As DataRow In ds.Tables("Catalogo_Cuentas").Rows
            strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = 'CST.A' WHERE (IdSubCtaDe = " & dtrRow("IdSubCtaDe") & " AND Catalogo_Cuentas.CtaEspecial <> 'CST.A' AND Catalogo_Cuentas.Afectable = -1)"
            cmd = New OleDbCommand(strSQL, cnnEMA)
            cmd.ExecuteNonQuery()
        Next
        adp.Dispose()
        ds.Dispose()

        ' Marks are then aligned with the account type: expense accounts take GST.A and cost
        ' accounts take CST.A.
        strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = 'GST.A' WHERE (TipoCuenta = 'Gas' AND CtaEspecial = 'CST.A')"
        cmd = New OleDbCommand(strSQL, cnnEMA)
        cmd.ExecuteNonQuery()

        strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = 'CST.A' WHERE (TipoCuenta = 'Cos' AND CtaEspecial = 'GST.A')"
        cmd = New OleDbCommand(strSQL, cnnEMA)
        cmd.ExecuteNonQuery()

        ' After the spread, CST.A survives only on postable cost accounts.
        strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = '-' WHERE ((TipoCuenta <> 'Cos' OR Afectable = 0) AND CtaEspecial = 'CST.A')"
        cmd = New OleDbCommand(strSQL, cnnEMA)
        cmd.ExecuteNonQuery()

        strSQL = "SELECT Catalogo_Cuentas.CtaEspecial, Catalogo_Cuentas.IdSubCtaDe FROM Catalogo_Cuentas GROUP BY Catalogo_Cuentas.CtaEspecial, Catalogo_Cuentas.IdSubCtaDe HAVING (Catalogo_Cuentas.CtaEspecial = 'GST.A' AND Catalogo_Cuentas.IdSubCtaDe > 0)"
        adp = New OleDbDataAdapter(strSQL, cnnEMA)
        adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds = New DataSet()
        adp.Fill(ds, "Catalogo_Cuentas")
        For Each dtrRow As DataRow In ds.Tables("Catalogo_Cuentas").Rows
            ' GST.A spreads to postable siblings under each parent the same way, but never
            ' overwrites a CST.A mark.
            strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = 'GST.A' WHERE (IdSubCtaDe = " & dtrRow("IdSubCtaDe") & " AND Catalogo_Cuentas.CtaEspecial <> 'CST.A' AND Catalogo_Cuentas.Afectable = -1)"
            cmd = New OleDbCommand(strSQL, cnnEMA)
            cmd.ExecuteNonQuery()
        Next
        adp.Dispose()
        ds.Dispose()

        ' GST.A survives only on postable expense accounts.
        strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = '-' WHERE ((TipoCuenta <> 'Gas' OR Afectable = 0) AND CtaEspecial = 'GST.A')"
        cmd = New OleDbCommand(strSQL, cnnEMA)
        cmd.ExecuteNonQuery()

        ' Banks repeat the provider scheme on asset accounts with the 'BAN' mark, codes 102,
        ' 102.01, 102.02 and the BAN.A mark.
        iCta = 0 : iCta1nivel = 0 : iCta2nivel = 0
        strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas WHERE (TipoCuenta = 'Act') ORDER BY Catalogo_Cuentas.NumCta"
        adp = New OleDbDataAdapter(strSQL, cnnEMA)
        adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds = New DataSet()
        adp.Fill(ds, "Catalogo_Cuentas")

        'verificar si encuentra CODIGO EN ESPECIAL PARA BANCOS/CHEQUES Y ENCUENTRA Y UTILIZA EL DE BANCOS
        strSQL = "CtaEspecial = 'BAN'"
        fFilas = ds.Tables("Catalogo_Cuentas").Select(strSQL)
        If Not fFilas Is Nothing AndAlso fFilas.Length > 0 Then
            iCta = fFilas(0).Item("IdCta")
        End If
        For iCod As Integer = 1 To 3
            strSQL = "CodAgrup = '" & Choose(iCod, "102", "102.01", "102.02") & "'"
            fFilas = ds.Tables("Catalogo_Cuentas").Select(strSQL)
            If Not fFilas Is Nothing AndAlso fFilas.Length > 0 Then
                If iCta = fFilas(0).Item("IdCta") Then
                ElseIf iCta = 0 Then
                    iCta = fFilas(0).Item("IdCta")
                ElseIf iCta1nivel = 0 Then
                    iCta1nivel = fFilas(0).Item("IdCta")
                ElseIf iCta2nivel = 0 Then
                    iCta2nivel = fFilas(0).Item("IdCta")
                    Exit For
                End If
            End If
        Next

        adp.Dispose()
        ds.Dispose()

        If iCta Then
            For iNivel As Integer = 1 To 3
                If iNivel = 2 Then
                    If iCta1nivel Then
                        iCta = iCta1nivel
                    Else
                        Exit For
                    End If
                ElseIf iNivel = 3 Then
                    If iCta2nivel Then
                        iCta = iCta2nivel
                    Else
                        Exit For
                    End If
                End If
                If pfrCC_SubCuentas(iCta, iC) Then
                    adp.Dispose()
                    ds.Dispose()
                    adp = Nothing
                    ds = Nothing
                    Return True
                End If
                Dim strCampoIdSubCta As String = "IdSubCuenta" & Format(iC, "0")
                'encontrar cuenta de bancos
                strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas INNER JOIN Catalogo_SubCuentas ON Catalogo_Cuentas.IdCta = Catalogo_SubCuentas.IdCta"
                strSQL = strSQL & " WHERE (Catalogo_Cuentas.Afectable = -1 AND Catalogo_SubCuentas." & strCampoIdSubCta & " = " & iCta & " AND Catalogo_Cuentas.TipoCuenta = 'Act' AND Catalogo_Cuentas.CtaEspecial <> 'BAN.A')"
                adp = New OleDbDataAdapter(strSQL, cnnEMA)
                adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ds = New DataSet()
                adp.Fill(ds, "Catalogo_Cuentas")
                For Each dtrRow As DataRow In ds.Tables("Catalogo_Cuentas").Rows
                    If dtrRow("CtaEspecial") <> "BAN.A" Then
                        Dim objCmdBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(adp)
                        adp.Fill(ds, "Catalogo_Cuentas")
                        dtrRow.BeginEdit()
                        dtrRow("CtaEspecial") = "BAN.A"
                        dtrRow.EndEdit()
                        adp.Update(ds, "Catalogo_Cuentas")
                        ds.AcceptChanges()
                    End If
                Next

                adp.Dispose()
                ds.Dispose()

                strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = '-' WHERE (Catalogo_Cuentas.Afectable = 0 AND Catalogo_Cuentas.CtaEspecial = 'BAN.A')"
                cmd = New OleDbCommand(strSQL, cnnEMA)
                cmd.ExecuteNonQuery()

                strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas LEFT JOIN Catalogo_SubCuentas ON Catalogo_Cuentas.IdCta = Catalogo_SubCuentas.IdCta"
                strSQL = strSQL & " WHERE (Catalogo_Cuentas.CtaEspecial = 'BAN.A' AND Catalogo_SubCuentas." & strCampoIdSubCta & " Is Null)"
                adp = New OleDbDataAdapter(strSQL, cnnEMA)
                adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ds = New DataSet()
                adp.Fill(ds, "Catalogo_Cuentas")
                For Each dtrRow As DataRow In ds.Tables("Catalogo_Cuentas").Rows
                    Dim objCmdBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(adp)
                    adp.Fill(ds, "Catalogo_Cuentas")
                    dtrRow.BeginEdit()
                    dtrRow("CtaEspecial") = "-"
                    dtrRow.EndEdit()
                    adp.Update(ds, "Catalogo_Cuentas")
                    ds.AcceptChanges()
                Next

                adp.Dispose()
                ds.Dispose()
            Next
        End If

        ' Cash repeats it with the 'CAJ' mark and CAJ.A; only codes 101 and 101.01 are tried, so a
        ' third anchor needs a 'CAJ' account that differs from both code matches.
        iCta = 0 : iCta1nivel = 0 : iCta2nivel = 0
        strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas WHERE (TipoCuenta = 'Act') ORDER BY Catalogo_Cuentas.NumCta"
        adp = New OleDbDataAdapter(strSQL, cnnEMA)
        adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds = New DataSet()
        adp.Fill(ds, "Catalogo_Cuentas")

        'verificar si encuentra CODIGO EN ESPECIAL PARA CAJA Y ENCUENTRA Y UTILIZA EL DE CAJA
        strSQL = "CtaEspecial = 'CAJ'"
        fFilas = ds.Tables("Catalogo_Cuentas").Select(strSQL)
        If Not fFilas Is Nothing AndAlso fFilas.Length > 0 Then
            iCta = fFilas(0).Item("IdCta")
        End If
        For iCod As Integer = 1 To 2
            strSQL = "CodAgrup = '" & Choose(iCod, "101", "101.01") & "'"
            fFilas = ds.Tables("Catalogo_Cuentas").Select(strSQL)
            If Not fFilas Is Nothing AndAlso fFilas.Length > 0 Then
                If iCta = fFilas(0).Item("IdCta") Then
                ElseIf iCta = 0 Then
                    iCta = fFilas(0).Item("IdCta")
                ElseIf iCta1nivel = 0 Then
                    iCta1nivel = fFilas(0).Item("IdCta")
                ElseIf iCta2nivel = 0 Then
                    iCta2nivel = fFilas(0).Item("IdCta")
                    Exit For
                End If
            End If
        Next

        adp.Dispose()
        ds.Dispose()

        If iCta Then
            For iNivel As Integer = 1 To 3
                If iNivel = 2 Then
                    If iCta1nivel Then
                        iCta = iCta1nivel
                    Else
                        Exit For
                    End If
                ElseIf iNivel = 3 Then
                    If iCta2nivel Then
                        iCta = iCta2nivel
                    Else
                        Exit For
                    End If
                End If
                If pfrCC_SubCuentas(iCta, iC) Then
                    adp.Dispose()
                    ds.Dispose()
                    adp = Nothing
                    ds = Nothing
                    Return True
                End If
                Dim strCampoIdSubCta As String = "IdSubCuenta" & Format(iC, "0")
                'encontrar cuenta de caja
                strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas INNER JOIN Catalogo_SubCuentas ON Catalogo_Cuentas.IdCta = Catalogo_SubCuentas.IdCta"
                strSQL = strSQL & " WHERE (Catalogo_Cuentas.Afectable = -1 AND Catalogo_SubCuentas." & strCampoIdSubCta & " = " & iCta & " AND Catalogo_Cuentas.TipoCuenta = 'Act' AND Catalogo_Cuentas.CtaEspecial <> 'CAJ.A')"
                adp = New OleDbDataAdapter(strSQL, cnnEMA)
                adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ds = New DataSet()
                adp.Fill(ds, "Catalogo_Cuentas")
                For Each dtrRow As DataRow In ds.Tables("Catalogo_Cuentas").Rows
                    If dtrRow("CtaEspecial") <> "CAJ.A" Then
                        Dim objCmdBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(adp)
                        adp.Fill(ds, "Catalogo_Cuentas")
                        dtrRow.BeginEdit()
                        dtrRow("CtaEspecial") = "CAJ.A"
                        dtrRow.EndEdit()
                        adp.Update(ds, "Catalogo_Cuentas")
                        ds.AcceptChanges()
                    End If
                Next

                adp.Dispose()
                ds.Dispose()

                strSQL = "UPDATE Catalogo_Cuentas SET CtaEspecial = '-' WHERE (Catalogo_Cuentas.Afectable = 0 AND Catalogo_Cuentas.CtaEspecial = 'CAJ.A')"
                cmd = New OleDbCommand(strSQL, cnnEMA)
                cmd.ExecuteNonQuery()

                strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas LEFT JOIN Catalogo_SubCuentas ON Catalogo_Cuentas.IdCta = Catalogo_SubCuentas.IdCta"
                strSQL = strSQL & " WHERE (Catalogo_Cuentas.CtaEspecial = 'CAJ.A' AND Catalogo_SubCuentas." & strCampoIdSubCta & " Is Null)"
                adp = New OleDbDataAdapter(strSQL, cnnEMA)
                adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ds = New DataSet()
                adp.Fill(ds, "Catalogo_Cuentas")
                For Each dtrRow As DataRow In ds.Tables("Catalogo_Cuentas").Rows
                    Dim objCmdBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(adp)
                    adp.Fill(ds, "Catalogo_Cuentas")
                    dtrRow.BeginEdit()
                    dtrRow("CtaEspecial") = "-"
                    dtrRow.EndEdit()
                    adp.Update(ds, "Catalogo_Cuentas")
                    ds.AcceptChanges()
                Next

                adp.Dispose()
                ds.Dispose()
            Next
        End If

        ' The last adapter and dataset are released here, whether or not the cash pass ran.
        adp.Dispose()
        ds.Dispose()
        adp = Nothing
        ds = Nothing

        ' Normal completion returns False; Err_ below is reached only through On Error.
        Return False
' Err.Number is nonzero on a trapped error, so its number and description are appended to the
' fixed message.
Err_:
        If Err.Number Then
            strError = strError & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(strError, MsgBoxStyle.Information, "Datos de las SubCuentas del Catalogo de Cuentas")
        pfrCC_Verif_ClieProv = False
        ' Resume clears the pending error before continuing at Salir_; the value False assigned
        ' above is then replaced by the Return True at the end.
        Resume Salir_
Salir_:
        adp = Nothing
        ds = Nothing

        Return True
    End Function

End Module

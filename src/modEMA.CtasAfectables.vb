' Repairs and checks the chart of accounts in Catalogo_Cuentas, mirrors some of its fields into
' Catalogo_Saldo, and runs every statement on the connection cnnEMA. The single function runs a
' fixed series of steps. Each step is either a direct SQL statement or a cycle of filling a
' DataSet, editing rows and writing them back through an OleDbCommandBuilder. The order matters:
' blank parent text becomes '-' before parent ids are linked, MayorDe is recomputed from those
' links, Afectable is then derived from MayorDe, and only after that are the fields copied into
' Catalogo_Saldo. ISR_Integra codes are then seeded on top-level income, cost and expense accounts
' and copied down their subaccounts. Optional final checks report broken hierarchies in message
' boxes, and the other routines it calls (pfrCC_VerifSubCtas, pfrCC_Naturaleza_Manejo,
' pfrCC_Verif_ClieProv, pfrCC_NivelesSistema, pfaActualiza, pfrEM_Config_Guardar) are only
' invoked, never inspected.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports ACEconta.ACEcore.ACEcoreFarmacia
Imports System.Data.OleDb
Imports System.Data
Imports ZenroRel.modContadorExpress100

Partial Module modEMA

    ''' <summary>
    ''' Returns True when a problem was reported to the user, either by a failed check or by a
    ''' runtime error. Returns False when all checks pass or when boVerifSubCtas is False, which
    ''' skips the checks but still runs every repair step. sForm is used only as the argument to
    ''' pfaActualiza after a failed check.
    ''' </summary>
    Public Function pfrCC_Afectables(ByVal boVerifSubCtas As Boolean, ByVal sForm As String) As Boolean
        ' Any runtime error in any step jumps to Err_Proc, so repairs that already ran stay
        ' committed and the later steps do not run.
        On Error GoTo Err_Proc
        Dim sErrProc As String = "Error al verificar datos del Catalogo de Cuentas"

        ' One builder is reused for every SQL statement, every DataTable.Select filter and the
        ' message texts, so each use starts with Clear.
        Dim sSQL As New System.Text.StringBuilder
        Dim comando As OleDbCommand
        Dim conjunto As DataSet
        Dim adaptador As OleDbDataAdapter
        Dim armador As OleDbCommandBuilder
        Dim Resultado() As DataRow
        Dim dRow As DataRow
        Dim sCuentas As String
        ' Used both as a batch counter in the MayorDe reset and as a row count in the later steps.
        Dim iNumReg As Long

        '   * Poner en blanco la(s) cuenta(s) de SubCtaDe que SON 
        '     la misma que el IdCta

        sSQL.Append("UPDATE Catalogo_Cuentas Set Catalogo_Cuentas.IdSubCtaDe = 0, Catalogo_Cuentas.SubCtaDe = '-'")
        ' IdSubCtaDe 0 with SubCtaDe '-' is the code's marker for an account with no parent. A
        ' Null link or an account that points to itself is reset to that marker so it cannot act
        ' as its own parent.
        sSQL.Append(" WHERE (Catalogo_Cuentas.IdSubCtaDe Is Null OR Catalogo_Cuentas.IdSubCtaDe = Catalogo_Cuentas.IdCta)")
        comando = New OleDbCommand(sSQL.ToString, cnnEMA)
        ' ExecuteNonQuery needs cnnEMA to be open already; if it is closed, the call fails and
        ' control goes to Err_Proc.
        comando.ExecuteNonQuery()

        '   * Poner la(s) cuenta(s) de SubCtaDe de datos con
        '     una cadena vacia con el dato de: "-"

        sSQL.Clear()
        sSQL.Append("UPDATE Catalogo_Cuentas SET Catalogo_Cuentas.SubCtaDe = '-'")
        ' Null, empty and single-space parent text all become '-'. A Null would make the later <>
        ' comparisons evaluate to unknown, and those rows would be skipped silently.
        sSQL.Append(" WHERE (Catalogo_Cuentas.SubCtaDe Is Null OR Catalogo_Cuentas.SubCtaDe = '' OR Catalogo_Cuentas.SubCtaDe = ' ')")
        comando = New OleDbCommand(sSQL.ToString, cnnEMA)
        comando.ExecuteNonQuery()

        sSQL.Clear()
        ' The same normalisation runs on the balance table so that the SubCtaDe comparison in the
        ' later sync step compares like with like.
        sSQL.Append("UPDATE Catalogo_Saldo SET Catalogo_Saldo.SubCtaDe = '-'")
        sSQL.Append(" WHERE (Catalogo_Saldo.SubCtaDe Is Null OR Catalogo_Saldo.SubCtaDe = '' OR Catalogo_Saldo.SubCtaDe = ' ')")
        comando = New OleDbCommand(sSQL.ToString, cnnEMA)
        comando.ExecuteNonQuery()

        '   * Buscar si existen cuentas que:
        '     - Tienen NumCta en el campo SubCtaDe
        '     - NO tienen una cuenta acumuladora en el campo de IdSubCtaDe
        '     Asignarles la cuenta acumuladora con dicho número de cuenta

        sSQL.Clear()
        ' Picks accounts that name a parent number in SubCtaDe but have no parent id linked yet.
        sSQL.Append("SELECT * FROM Catalogo_Cuentas WHERE (Catalogo_Cuentas.IdSubCtaDe = 0 And Catalogo_Cuentas.SubCtaDe <> '' AND Catalogo_Cuentas.SubCtaDe <> '-')")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        ' AddWithKey loads the primary key into the DataTable, which the OleDbCommandBuilder needs
        ' in order to generate the UPDATE used by adaptador.Update.
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")

        ' The full table is loaded only when at least one account needs linking.
        If conjunto.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            sSQL.Clear()
            sSQL.Append("SELECT * FROM Catalogo_Cuentas")

            Dim adaptadorDT As OleDbDataAdapter
            Dim conjuntoDT As DataSet

            ' Loads the whole chart once so each parent lookup is an in-memory Select rather than
            ' a query per row.
            adaptadorDT = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
            adaptadorDT.MissingSchemaAction = MissingSchemaAction.AddWithKey
            conjuntoDT = New DataSet
            adaptadorDT.Fill(conjuntoDT, "Catalogo_Cuentas")

            For Each dRow In conjunto.Tables("Catalogo_Cuentas").Rows
                sSQL.Clear()
                ' NumCta is compared as quoted text. For example, SubCtaDe '1105' produces the
                ' filter NumCta = '1105'.
                sSQL.AppendFormat("NumCta = '{0}'", dRow("SubCtaDe"))
                Resultado = conjuntoDT.Tables("Catalogo_Cuentas").Select(sSQL.ToString)
                If Not Resultado Is Nothing Then
                    ' When no account has that number, the row keeps IdSubCtaDe 0 and is blanked
                    ' to '-' by the UPDATE after this loop.
                    If Resultado.Length > 0 Then
                        dRow.BeginEdit()
                        armador = New OleDbCommandBuilder(adaptador)
                        dRow.BeginEdit()
                        ' If several accounts share the same NumCta, the first match in the table
                        ' is used as the parent.
                        dRow.Item("IdSubCtaDe") = Resultado(0).Item("IdCta")
                        dRow.Item("F_Mod") = VB.Now
                        dRow.EndEdit()
                        ' Update sends only the rows changed since the last AcceptChanges, so each
                        ' pass writes the single row just edited.
                        adaptador.Update(conjunto, "Catalogo_Cuentas")
                        conjunto.AcceptChanges()
                    End If
                End If
            Next
            adaptadorDT.Dispose()
            conjuntoDT.Dispose()
            adaptadorDT = Nothing
            conjuntoDT = Nothing
        End If

        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing
        sSQL.Clear()

        sSQL.Append("UPDATE Catalogo_Cuentas SET Catalogo_Cuentas.SubCtaDe = '-'")
        ' Unresolved parent text is discarded. For example, a top-level row with SubCtaDe '1105'
        ' and no account 1105 is left with '-', so the text never names a parent that IdSubCtaDe
        ' does not hold.
        sSQL.Append(" WHERE (Catalogo_Cuentas.IdSubCtaDe = 0 AND Catalogo_Cuentas.SubCtaDe <> '-')")
        comando = New OleDbCommand(sSQL.ToString, cnnEMA)
        comando.ExecuteNonQuery()

        '   * Si ninguna cuenta tiene cuenta acumuladora, entonces
        '     verificar las subcuentas.
        sSQL.Clear()

        ' Only the row count is used. When no account has a real parent link (neither 0 nor -1),
        ' the subaccount check routine runs.
        sSQL.Append("SELECT * FROM Catalogo_Cuentas WHERE (Catalogo_Cuentas.IdSubCtaDe <> 0 AND Catalogo_Cuentas.IdSubCtaDe  <> -1)")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")
        If conjunto.Tables("Catalogo_Cuentas").Rows.Count = 0 Then
            pfrCC_VerifSubCtas()
        End If
        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing

        '   * Actualizar la(s) cuenta(s) cuya NaturalezaManejo sea NULO

        sSQL.Clear()
        ' A missing Naturaleza_Manejo defaults to 1 in both tables before the comparisons further
        ' down, which also treat 0 as a value to correct.
        sSQL.Append("UPDATE Catalogo_Cuentas SET Catalogo_Cuentas.Naturaleza_Manejo = 1")
        sSQL.Append(" WHERE (Catalogo_Cuentas.Naturaleza_Manejo Is Null)")
        comando = New OleDbCommand(sSQL.ToString, cnnEMA)
        comando.ExecuteNonQuery()

        sSQL.Clear()
        sSQL.Append("UPDATE Catalogo_Saldo SET Catalogo_Saldo.Naturaleza_Manejo = 1")
        sSQL.Append(" WHERE (Catalogo_Saldo.Naturaleza_Manejo Is Null)")
        comando = New OleDbCommand(sSQL.ToString, cnnEMA)
        comando.ExecuteNonQuery()

        '   * Prender las cuentas acumuladores

        sSQL.Clear()
        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.MayorDe FROM Catalogo_Cuentas LEFT JOIN")
        ' Grouping SubCtaDe turns it into a list of distinct parent numbers, so the join cannot
        ' repeat an account that has several children.
        sSQL.Append(" (SELECT SubCtaDe FROM Catalogo_Cuentas GROUP BY SubCtaDe) AS CC1")
        ' Finds accounts whose number is named as a parent by at least one account but whose
        ' MayorDe flag is still off.
        sSQL.Append(" ON Catalogo_Cuentas.NumCta = CC1.SubCtaDe WHERE ((Not IsNull(CC1.SubCtaDe)) AND Not Catalogo_Cuentas.MayorDe)")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")

        sCuentas = ""
        If conjunto.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            For Each drRow As DataRow In conjunto.Tables("Catalogo_Cuentas").Rows
                sCuentas = String.Concat(If(sCuentas <> "", sCuentas & ", ", ""), _
                    drRow("IdCta"))
            Next
            sCuentas = "Catalogo_Cuentas.IdCta In(" & sCuentas & ")"
            sSQL.Clear()
            sSQL.AppendFormat("UPDATE Catalogo_Cuentas Set Catalogo_Cuentas.MayorDe = True WHERE ({0})", sCuentas)
            comando = New OleDbCommand(sSQL.ToString, cnnEMA)
            comando.ExecuteNonQuery()
        End If

        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing

        '   * Actualizar el número de la cuenta acumuladora cuando
        '     sea diferente del dato de SubCtaDe de sus subcuentas

        sSQL.Clear()
        ' The SELECT only checks whether any child's parent text disagrees with its linked
        ' parent's NumCta. Its rows are not used otherwise.
        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.IdSubCtaDe, Catalogo_Cuentas.SubCtaDe, CC_SC.NumCta AS SC_Num, CC_SC.NomCta AS SC_Nom, CC_SC.Afectable AS AF_SC")
        sSQL.Append(" FROM Catalogo_Cuentas AS CC_SC INNER JOIN Catalogo_Cuentas ON CC_SC.IdCta = Catalogo_Cuentas.IdSubCtaDe")
        sSQL.Append(" WHERE (CC_SC.NumCta <> Catalogo_Cuentas.SubCtaDe)")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")
        If conjunto.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            sSQL.Clear()
            ' The child's SubCtaDe text wins and overwrites the parent's NumCta. Children whose
            ' text is '-' are excluded so a parent is never renumbered to '-'.
            sSQL.Append("UPDATE Catalogo_Cuentas AS CC_SC INNER JOIN Catalogo_Cuentas ON CC_SC.IdCta = Catalogo_Cuentas.IdSubCtaDe SET CC_SC.NumCta = Catalogo_Cuentas.SubCtaDe WHERE (CC_SC.NumCta <> Catalogo_Cuentas.SubCtaDe AND Catalogo_Cuentas.SubCtaDe <> '-')")
            comando = New OleDbCommand(sSQL.ToString, cnnEMA)
            comando.ExecuteNonQuery()
        End If
        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing

        '   * Llenar el dato de SubCtaDe de las cuentas que tienen
        '     cuenta acumuladora y no tienen dicho dato

        sSQL.Clear()
        sSQL.Append("SELECT * FROM Catalogo_Cuentas")
        ' Picks accounts linked to a parent by id but without usable parent text, which is the
        ' reverse of the earlier linking step.
        sSQL.Append(" WHERE (Catalogo_Cuentas.IdSubCtaDe <> 0 AND (Catalogo_Cuentas.SubCtaDe Is Null OR Catalogo_Cuentas.SubCtaDe = '' OR Catalogo_Cuentas.SubCtaDe = '-'))")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")

        If conjunto.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            sSQL.Clear()
            sSQL.Append("SELECT * FROM Catalogo_Cuentas")

            Dim adaptadorSC As OleDbDataAdapter
            Dim conjuntoSC As DataSet

            adaptadorSC = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
            adaptadorSC.MissingSchemaAction = MissingSchemaAction.AddWithKey
            conjuntoSC = New DataSet
            adaptadorSC.Fill(conjuntoSC, "Catalogo_Cuentas")

            For Each dRow In conjunto.Tables("Catalogo_Cuentas").Rows
                sSQL.Clear()
                ' IdCta is numeric, so the filter has no quotes. For example, IdSubCtaDe 40 gives
                ' IdCta = 40.
                sSQL.AppendFormat("IdCta = {0}", dRow("IdSubCtaDe"))
                Resultado = conjuntoSC.Tables("Catalogo_Cuentas").Select(sSQL.ToString)
                If Not Resultado Is Nothing Then
                    If Resultado.Length > 0 Then
                        dRow.BeginEdit()
                        armador = New OleDbCommandBuilder(adaptador)
                        dRow.BeginEdit()
                        ' Copies the parent's current number into the child's text, so SubCtaDe
                        ' and IdSubCtaDe agree after this loop.
                        dRow.Item("SubCtaDe") = Resultado(0).Item("NumCta")
                        dRow.Item("F_Mod") = VB.Now
                        dRow.EndEdit()
                        adaptador.Update(conjunto, "Catalogo_Cuentas")
                        conjunto.AcceptChanges()
                    End If
                End If
            Next
            adaptadorSC.Dispose()
            conjuntoSC.Dispose()
            adaptadorSC = Nothing
            conjuntoSC = Nothing
        End If

        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing

        '   * Apagar las cuentas acumuladoras que no tienen subcuentas

        sSQL.Clear()
        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.MayorDe FROM Catalogo_Cuentas LEFT JOIN")
        sSQL.Append(" (SELECT SubCtaDe FROM Catalogo_Cuentas GROUP BY SubCtaDe) AS CC1")
        ' Finds accounts flagged MayorDe whose number no account names as its parent.
        sSQL.Append(" ON Catalogo_Cuentas.NumCta = CC1.SubCtaDe WHERE (IsNull(CC1.SubCtaDe) AND Catalogo_Cuentas.MayorDe)")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")

        sCuentas = ""
        If conjunto.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            iNumReg = 0
            For Each drRow As DataRow In conjunto.Tables("Catalogo_Cuentas").Rows
                sCuentas = IIf(sCuentas <> "", sCuentas & ", ", "") & drRow("IdCta")
                iNumReg = iNumReg + 1
                ' Ids are flushed in batches of 31 to keep each IN list short. For example, 70
                ' rows give updates of 31, 31 and a final 8.
                If iNumReg > 30 Then
                    sCuentas = "Catalogo_Cuentas.IdCta In(" & sCuentas & ")"
                    sSQL.Clear()
                    sSQL.AppendFormat("UPDATE Catalogo_Cuentas Set Catalogo_Cuentas.MayorDe = False WHERE ({0})", sCuentas)
                    comando = New OleDbCommand(sSQL.ToString, cnnEMA)
                    comando.ExecuteNonQuery()
                    sCuentas = ""
                    iNumReg = 0
                End If
            Next
            ' A single leftover id is written as an equality instead of an IN list. For example,
            ' 32 rows flush 31 and leave iNumReg 1. Exactly 31 rows leave sCuentas empty, so no
            ' extra UPDATE runs.
            If conjunto.Tables("Catalogo_Cuentas").Rows.Count = 1 Or iNumReg = 1 Then
                sCuentas = "Catalogo_Cuentas.IdCta = " & sCuentas
            Else
                If sCuentas <> "" Then
                    sCuentas = "Catalogo_Cuentas.IdCta In(" & sCuentas & ")"
                End If
            End If
            If sCuentas <> "" Then
                sSQL.Clear()
                sSQL.AppendFormat("UPDATE Catalogo_Cuentas Set Catalogo_Cuentas.MayorDe = False WHERE ({0})", sCuentas)
                comando = New OleDbCommand(sSQL.ToString, cnnEMA)
                comando.ExecuteNonQuery()
            End If
        End If

        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing

        '   * Verificar que NO exista una cuenta que siendo 
        '     acumuladora se tenga como afectable

        sSQL.Clear()
        ' Afectable is made the opposite of MayorDe wherever the two are equal, so parent accounts
        ' become non-postable and leaf accounts become postable. Elsewhere the code treats true as
        ' -1 and false as 0.
        sSQL.Append("UPDATE Catalogo_Cuentas Set Catalogo_Cuentas.Afectable = Not Catalogo_Cuentas.MayorDe")
        sSQL.Append(" WHERE (Catalogo_Cuentas.Afectable = Catalogo_Cuentas.MayorDe)")
        comando = New OleDbCommand(sSQL.ToString, cnnEMA)
        comando.ExecuteNonQuery()

        '----------------------------------------------------------
        '   * Actualizar la(s) cuentas según el tipo de cuenta
        '     que pudiera y/o debiera de 
        '----------------------------------------------------------

        sSQL.Clear()
        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.TipoCuenta, TipoCuentas.TipoCuenta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.Naturaleza_Manejo")
        sSQL.Append(" FROM Catalogo_Cuentas INNER JOIN TipoCuentas ON Catalogo_Cuentas.TipoCuenta = TipoCuentas.TipoCta")
        ' Flags accounts whose Naturaleza_Manejo differs from that of their account type in
        ' TipoCuentas, or is 0. Only the count is used, to decide whether to call the correction
        ' routine.
        sSQL.Append(" WHERE (Catalogo_Cuentas.Naturaleza_Manejo <> TipoCuentas.Naturaleza_Manejo OR Catalogo_Cuentas.Naturaleza_Manejo = 0)")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")
        iNumReg = conjunto.Tables("Catalogo_Cuentas").Rows.Count
        If iNumReg > 0 Then
            pfrCC_Naturaleza_Manejo()
        End If

        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing

        '   * Verificar si existen los registros en el catalogo de saldo
        '     los que si son diferentes a los que tiene la(s) cuenta(s)
        '     de CatalogoCuentas

        '       O las cuentas de saldo tienen naturaleza_manejo = 0

        sSQL.Clear()

        ' DISTINCT over Catalogo_Cuentas columns means an account joined to several balance rows
        ' is listed once, and its UPDATE still reaches all of those rows through the IdCta filter.
        sSQL.Append("SELECT DISTINCT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.SubCtaDe, Catalogo_Cuentas.Afectable, Catalogo_Cuentas.Naturaleza_Manejo")
        sSQL.Append(" FROM Catalogo_Cuentas INNER JOIN Catalogo_Saldo On Catalogo_Cuentas.IdCta = Catalogo_Saldo.IdCta")
        ' A row is listed when any of the three mirrored fields differs between the tables, or
        ' when either side has Naturaleza_Manejo 0.
        sSQL.Append(" WHERE (Catalogo_Cuentas.SubCtaDe <> Catalogo_Saldo.SubCtaDe Or Catalogo_Cuentas.Afectable <> Catalogo_Saldo.Afectable OR Catalogo_Cuentas.Naturaleza_Manejo <> Catalogo_Saldo.Naturaleza_Manejo OR Catalogo_Cuentas.Naturaleza_Manejo = 0 OR Catalogo_Saldo.Naturaleza_Manejo = 0)")
        sSQL.Append(" ORDER BY Catalogo_Cuentas.IdCta")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")
        iNumReg = conjunto.Tables("Catalogo_Cuentas").Rows.Count
        If iNumReg > 0 Then
            For Each dRow In conjunto.Tables("Catalogo_Cuentas").Rows
                sSQL.Clear()
                ' SubCtaDe goes through a ? placeholder. The other two values are written into the
                ' SQL text directly, and the account id is inserted as {0}.
                sSQL.AppendFormat("UPDATE Catalogo_Saldo Set Catalogo_Saldo.SubCtaDe = ?, Catalogo_Saldo.Afectable = " & dRow("Afectable") & ", Catalogo_Saldo.Naturaleza_Manejo = " & dRow("Naturaleza_Manejo") & " WHERE (Catalogo_Saldo.IdCta = {0})", dRow("IdCta"))
                comando = New OleDbCommand(sSQL.ToString, cnnEMA)
                ' OleDb binds parameters by position, so this value fills the single ? no matter
                ' what name it is given.
                comando.Parameters.AddWithValue("@SubCtaDe", dRow("SubCtaDe"))
                comando.ExecuteNonQuery()
            Next
        End If
        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing

        '   * Verificar los datos de cliente_proveedor

        pfrCC_Verif_ClieProv()

        '   * Buscar si existen cuentas con integracion de ISR con valor
        '     diferente de CERO y es de tipo: Ingresos, Costos y Gastos

        sSQL.Clear()
        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.ISR_Integra FROM Catalogo_Cuentas")
        ' Checks whether any income (Ing), cost (Cos) or expense (Gas) account already has a
        ' nonzero ISR_Integra.
        sSQL.Append(" WHERE (Catalogo_Cuentas.ISR_Integra <> 0 AND Catalogo_Cuentas.TipoCuenta In('Ing', 'Cos', 'Gas'))")
        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")
        iNumReg = conjunto.Tables("Catalogo_Cuentas").Rows.Count
        If iNumReg <= 0 Then
            '       * Todas aquellas cuentas de grupo Ingresos, Costos y Gastos
            '         que son CERO, dejarlas con valor de '-1' para COMPROMETERLAS

            sSQL.Clear()
            ' Runs only when none of those accounts has a nonzero ISR_Integra. Every zero among
            ' them becomes -1, and the next query treats 0 and -1 the same.
            sSQL.Append("UPDATE Catalogo_Cuentas SET ISR_Integra = -1 WHERE (Catalogo_Cuentas.TipoCuenta In('Ing', 'Cos', 'Gas') AND ISR_Integra = 0)")
            comando = New OleDbCommand(sSQL.ToString, cnnEMA)
            comando.ExecuteNonQuery()
        End If
        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing

        '         * Seleccionar las cuentas de mayor NO afectables de grupo: Ingresos,
        '           Costos y Gastos que tienen ISR_Integra en 0 o -1

        sSQL.Clear()
        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.ISR_Integra, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.CodAgrup FROM Catalogo_Cuentas")
        ' Selects top-level (IdSubCtaDe = 0), non-postable income, cost and expense accounts whose
        ' ISR_Integra is still 0 or -1, as the starting points of the cascade below.
        sSQL.Append(" WHERE (Catalogo_Cuentas.ISR_Integra In(0, -1) AND Catalogo_Cuentas.TipoCuenta In('Ing', 'Cos', 'Gas') AND IdSubCtaDe = 0 AND Afectable = 0)")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")
        iNumReg = conjunto.Tables("Catalogo_Cuentas").Rows.Count
        If iNumReg > 0 Then
            For Each drRow As DataRow In conjunto.Tables("Catalogo_Cuentas").Rows
                ' Seeds the code by account type: Ing gets 10, Gas gets 20 and Cos gets 30. Each
                ' value is written at once so that drRow holds it when the children are read.
                Select Case drRow("TipoCuenta")
                    Case "Ing"      'Ingresos
                        armador = New OleDbCommandBuilder(adaptador)
                        drRow.BeginEdit()
                        drRow("ISR_Integra") = 10
                        drRow.EndEdit()
                        adaptador.Update(conjunto, "Catalogo_Cuentas")
                        conjunto.AcceptChanges()

                    Case "Cos"      'Costos
                        armador = New OleDbCommandBuilder(adaptador)
                        drRow.BeginEdit()
                        drRow("ISR_Integra") = 30
                        drRow.EndEdit()
                        adaptador.Update(conjunto, "Catalogo_Cuentas")
                        conjunto.AcceptChanges()

                    Case "Gas"      'Gastos
                        armador = New OleDbCommandBuilder(adaptador)
                        drRow.BeginEdit()
                        drRow("ISR_Integra") = 20
                        drRow.EndEdit()
                        adaptador.Update(conjunto, "Catalogo_Cuentas")
                        conjunto.AcceptChanges()
                End Select

                '       * Actualizar las subcuentas de grupo: Ingresos,
                '         Costos y Gastos que tienen ISR_Integra en 0 o -1
                sSQL.Clear()
                sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.ISR_Integra, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.CodAgrup FROM Catalogo_Cuentas")
                ' Reads the direct children of the current top-level account that share its type
                ' and still have ISR_Integra 0 or -1. Children already given a nonzero code are
                ' left alone.
                sSQL.AppendFormat(" WHERE (Catalogo_Cuentas.ISR_Integra In(0, -1) AND Catalogo_Cuentas.TipoCuenta = '{0}' AND IdSubCtaDe = {1})", drRow("TipoCuenta"), drRow("IdCta"))

                Dim adaptador_1 As OleDbDataAdapter
                Dim conjunto_1 As DataSet
                Dim armador_1 As OleDbCommandBuilder

                adaptador_1 = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
                adaptador_1.MissingSchemaAction = MissingSchemaAction.AddWithKey
                conjunto_1 = New DataSet
                adaptador_1.Fill(conjunto_1, "Catalogo_Cuentas")
                For Each drRow_1 In conjunto_1.Tables("Catalogo_Cuentas").Rows
                    armador_1 = New OleDbCommandBuilder(adaptador_1)
                    drRow_1.BeginEdit()
                    drRow_1("ISR_Integra") = drRow("ISR_Integra")
                    ' Each child inherits its parent's code, and the units digit is then taken
                    ' from CodAgrup. For example, under a Cos parent with 30, a child whose
                    ' CodAgrup starts with 503 gets Fix(30/10)*10+1 = 31, and an ordinary child
                    ' gets 30. CodAgrup must not be Null here, because converting Null to text
                    ' raises an error that jumps to Err_Proc.
                    If Mid$(drRow_1("CodAgrup"), 1, 3) = "402" Or Mid$(drRow_1("CodAgrup"), 1, 3) = "503" Then
                        drRow_1("ISR_Integra") = (Fix(drRow("ISR_Integra") / 10) * 10) + 1
                    Else
                        ' These four exact codes get units digit 2. For example, under a Gas
                        ' parent with 20, CodAgrup 601.83 gives Fix(20/10)*10+2 = 22.
                        If drRow_1("CodAgrup") = "601.83" Or drRow_1("CodAgrup") = "602.83" Or drRow_1("CodAgrup") = "603.81" Or drRow_1("CodAgrup") = "604.81" Then
                            drRow_1("ISR_Integra") = (Fix(drRow("ISR_Integra") / 10) * 10) + 2
                        End If
                    End If
                    drRow_1.EndEdit()
                    adaptador_1.Update(conjunto_1, "Catalogo_Cuentas")
                    conjunto_1.AcceptChanges()

                    sSQL.Clear()
                    sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.ISR_Integra, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.CodAgrup FROM Catalogo_Cuentas")
                    ' The next level repeats the same rule, using the value just written on
                    ' drRow_1 as the parent code. Fix keeps the tens digit, so under a parent with
                    ' 31 a 402 child gets 31 and a 601.83 child gets 32.
                    sSQL.AppendFormat(" WHERE (Catalogo_Cuentas.ISR_Integra In(0, -1) AND Catalogo_Cuentas.TipoCuenta = '{0}' AND IdSubCtaDe = {1})", drRow_1("TipoCuenta"), drRow_1("IdCta"))

                    Dim adaptador_2 As OleDbDataAdapter
                    Dim conjunto_2 As DataSet
                    Dim armador_2 As OleDbCommandBuilder

                    adaptador_2 = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
                    adaptador_2.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    conjunto_2 = New DataSet
                    adaptador_2.Fill(conjunto_2, "Catalogo_Cuentas")
                    For Each drRow_2 In conjunto_2.Tables("Catalogo_Cuentas").Rows
                        armador_2 = New OleDbCommandBuilder(adaptador_2)
                        drRow_2.BeginEdit()
                        drRow_2("ISR_Integra") = drRow_1("ISR_Integra")
                        If Mid$(drRow_2("CodAgrup"), 1, 3) = "402" Or Mid$(drRow_2("CodAgrup"), 1, 3) = "503" Then
                            drRow_2("ISR_Integra") = (Fix(drRow_1("ISR_Integra") / 10) * 10) + 1
                        Else
                            If drRow_2("CodAgrup") = "601.83" Or drRow_2("CodAgrup") = "602.83" Or drRow_2("CodAgrup") = "603.81" Or drRow_2("CodAgrup") = "604.81" Then
                                drRow_2("ISR_Integra") = (Fix(drRow_1("ISR_Integra") / 10) * 10) + 2
                            End If
                        End If
                        drRow_2.EndEdit()
                        adaptador_2.Update(conjunto_2, "Catalogo_Cuentas")
                        conjunto_2.AcceptChanges()

                        sSQL.Clear()
                        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.ISR_Integra, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.CodAgrup FROM Catalogo_Cuentas")
                        sSQL.AppendFormat(" WHERE (Catalogo_Cuentas.ISR_Integra In(0, -1) AND Catalogo_Cuentas.TipoCuenta = '{0}' AND IdSubCtaDe = {1})", drRow_2("TipoCuenta"), drRow_2("IdCta"))

                        Dim adaptador_3 As OleDbDataAdapter
                        Dim conjunto_3 As DataSet
                        Dim armador_3 As OleDbCommandBuilder

                        adaptador_3 = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
                        adaptador_3.MissingSchemaAction = MissingSchemaAction.AddWithKey
                        conjunto_3 = New DataSet
                        adaptador_3.Fill(conjunto_3, "Catalogo_Cuentas")
                        ' The fourth level down follows the same inherit-then-adjust rule against
                        ' drRow_2.
                        For Each drRow_3 In conjunto_3.Tables("Catalogo_Cuentas").Rows
                            armador_3 = New OleDbCommandBuilder(adaptador_3)
                            drRow_3.BeginEdit()
                            drRow_3("ISR_Integra") = drRow_2("ISR_Integra")
                            If Mid$(drRow_3("CodAgrup"), 1, 3) = "402" Or Mid$(drRow_3("CodAgrup"), 1, 3) = "503" Then
                                drRow_3("ISR_Integra") = (Fix(drRow_2("ISR_Integra") / 10) * 10) + 1
                            Else
                                If drRow_3("CodAgrup") = "601.83" Or drRow_3("CodAgrup") = "602.83" Or drRow_3("CodAgrup") = "603.81" Or drRow_3("CodAgrup") = "604.81" Then
                                    drRow_3("ISR_Integra") = (Fix(drRow_2("ISR_Integra") / 10) * 10) + 2
                                End If
                            End If
                            drRow_3.EndEdit()
                            adaptador_3.Update(conjunto_3, "Catalogo_Cuentas")
                            conjunto_3.AcceptChanges()

                            sSQL.Clear()
                            sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.ISR_Integra, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.CodAgrup FROM Catalogo_Cuentas")
                            sSQL.AppendFormat(" WHERE (Catalogo_Cuentas.ISR_Integra In(0, -1) AND Catalogo_Cuentas.TipoCuenta = '{0}' AND IdSubCtaDe = {1})", drRow_3("TipoCuenta"), drRow_3("IdCta"))

                            Dim adaptador_4 As OleDbDataAdapter
                            Dim conjunto_4 As DataSet
                            Dim armador_4 As OleDbCommandBuilder

                            adaptador_4 = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
                            adaptador_4.MissingSchemaAction = MissingSchemaAction.AddWithKey
                            conjunto_4 = New DataSet
                            adaptador_4.Fill(conjunto_4, "Catalogo_Cuentas")
                            ' Fifth level down, adjusted against drRow_3.
                            For Each drRow_4 In conjunto_4.Tables("Catalogo_Cuentas").Rows
                                armador_4 = New OleDbCommandBuilder(adaptador_4)
                                drRow_4.BeginEdit()
                                drRow_4("ISR_Integra") = drRow_3("ISR_Integra")
                                If Mid$(drRow_4("CodAgrup"), 1, 3) = "402" Or Mid$(drRow_4("CodAgrup"), 1, 3) = "503" Then
                                    drRow_4("ISR_Integra") = (Fix(drRow_3("ISR_Integra") / 10) * 10) + 1
                                Else
                                    If drRow_4("CodAgrup") = "601.83" Or drRow_4("CodAgrup") = "602.83" Or drRow_4("CodAgrup") = "603.81" Or drRow_4("CodAgrup") = "604.81" Then
                                        drRow_4("ISR_Integra") = (Fix(drRow_3("ISR_Integra") / 10) * 10) + 2
                                    End If
                                End If
                                drRow_4.EndEdit()
                                adaptador_4.Update(conjunto_4, "Catalogo_Cuentas")
                                conjunto_4.AcceptChanges()

                                sSQL.Clear()
                                sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.ISR_Integra, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.CodAgrup FROM Catalogo_Cuentas")
                                sSQL.AppendFormat(" WHERE (Catalogo_Cuentas.ISR_Integra In(0, -1) AND Catalogo_Cuentas.TipoCuenta = '{0}' AND IdSubCtaDe = {1})", drRow_4("TipoCuenta"), drRow_4("IdCta"))

                                Dim adaptador_5 As OleDbDataAdapter
                                Dim conjunto_5 As DataSet
                                Dim armador_5 As OleDbCommandBuilder

                                adaptador_5 = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
                                adaptador_5.MissingSchemaAction = MissingSchemaAction.AddWithKey
                                conjunto_5 = New DataSet
                                adaptador_5.Fill(conjunto_5, "Catalogo_Cuentas")
                                ' Sixth level, the deepest one walked here. Accounts more than
                                ' five levels below a top-level account are not changed by this
                                ' cascade.
                                For Each drRow_5 In conjunto_5.Tables("Catalogo_Cuentas").Rows
                                    armador_5 = New OleDbCommandBuilder(adaptador_5)
                                    drRow_5.BeginEdit()
                                    drRow_5("ISR_Integra") = drRow_4("ISR_Integra")
                                    If Mid$(drRow_5("CodAgrup"), 1, 3) = "402" Or Mid$(drRow_5("CodAgrup"), 1, 3) = "503" Then
                                        drRow_5("ISR_Integra") = (Fix(drRow_4("ISR_Integra") / 10) * 10) + 1
                                    Else
                                        If drRow_5("CodAgrup") = "601.83" Or drRow_5("CodAgrup") = "602.83" Or drRow_5("CodAgrup") = "603.81" Or drRow_5("CodAgrup") = "604.81" Then
                                            drRow_5("ISR_Integra") = (Fix(drRow_4("ISR_Integra") / 10) * 10) + 2
                                        End If
                                    End If
                                    drRow_5.EndEdit()
                                    adaptador_5.Update(conjunto_5, "Catalogo_Cuentas")
                                    conjunto_5.AcceptChanges()
                                Next
                            Next
                        Next
                    Next
                Next
            Next

            ' Runs only when top-level accounts were seeded, and it runs before the next query,
            ' which filters on NivelSistema.
            pfrCC_NivelesSistema()
        End If
        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing

        '   * Pasar el ISR_Integra de las cuentas acumuladoras a sus subcuentas afectables

        sSQL.Clear()
        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.IdSubCtaDe, Catalogo_Cuentas.ISR_Integra, CC1.ISR_Integra AS CMISR_Integra, Catalogo_Cuentas.Afectable")
        sSQL.Append(" FROM Catalogo_Cuentas INNER JOIN Catalogo_Cuentas AS CC1 ON Catalogo_Cuentas.IdSubCtaDe = CC1.IdCta")
        ' Finds postable accounts with NivelSistema above 3 whose ISR_Integra differs from their
        ' direct parent's.
        sSQL.Append(" WHERE (CC1.ISR_Integra <> Catalogo_Cuentas.ISR_Integra AND Catalogo_Cuentas.Afectable = -1 AND Catalogo_Cuentas.NivelSistema > 3)")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")
        If conjunto.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            Dim aIdSubCtaDe As ArrayList

            aIdSubCtaDe = New ArrayList
            For Each dRow In conjunto.Tables("Catalogo_Cuentas").Rows
                ' The first row always adds its parent id and runs the UPDATE. Later rows do so
                ' only if their parent id is not in the list yet.
                If aIdSubCtaDe.Count = 0 Then
                    aIdSubCtaDe.Add(dRow("IdSubCtaDe"))

                    sSQL.Clear()
                    ' Every account under this parent gets the parent's value, not only the
                    ' postable ones past level 3 that the query found. aIdSubCtaDe makes sure each
                    ' parent is updated once. Three matching rows under IdSubCtaDe 40 therefore
                    ' cause one UPDATE.
                    sSQL.AppendFormat("UPDATE Catalogo_Cuentas SET ISR_Integra = {0} WHERE (IdSubCtaDe = {1})", dRow("CMISR_Integra"), dRow("IdSubCtaDe"))
                    comando = New OleDbCommand(sSQL.ToString, cnnEMA)
                    comando.ExecuteNonQuery()

                Else
                    If Not aIdSubCtaDe.Contains(dRow("IdSubCtaDe")) Then
                        aIdSubCtaDe.Add(dRow("IdSubCtaDe"))

                        sSQL.Clear()
                        sSQL.AppendFormat("UPDATE Catalogo_Cuentas SET ISR_Integra = {0} WHERE (IdSubCtaDe = {1})", dRow("CMISR_Integra"), dRow("IdSubCtaDe"))
                        comando = New OleDbCommand(sSQL.ToString, cnnEMA)
                        comando.ExecuteNonQuery()
                    End If
                End If
            Next
        End If
        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing

        '       * Buscar si existen cuentas en el sistema con la(s)
        '         cuenta(s) acumuladora errónea(s)

        If boVerifSubCtas = False Then
            ' With verification off, the function ends here and returns False, after all repairs
            ' and before any message can be shown.
            Return False
        End If

        sSQL.Clear()
        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.Afectable, Catalogo_Cuentas.IdSubCtaDe, Catalogo_Cuentas_1.NumCta AS NumCta1")
        sSQL.Append(" FROM Catalogo_Cuentas LEFT JOIN Catalogo_Cuentas AS Catalogo_Cuentas_1 ON Catalogo_Cuentas.IdSubCtaDe = Catalogo_Cuentas_1.IdCta")
        ' The LEFT JOIN finds accounts whose IdSubCtaDe is positive but points to an IdCta that
        ' does not exist.
        sSQL.Append(" WHERE (Catalogo_Cuentas.IdSubCtaDe > 0 AND IsNull(Catalogo_Cuentas_1.NumCta))")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")
        iNumReg = conjunto.Tables("Catalogo_Cuentas").Rows.Count
        If iNumReg > 0 Then
            dRow = conjunto.Tables("Catalogo_Cuentas").Rows(0)
            sSQL.Clear()
            ' With several bad accounts, the message gives the count and only the first one. With
            ' one bad account, it names that account directly.
            If iNumReg > 1 Then
                sSQL.AppendFormat("Existen {0} cuentas a las cuales tienen error en su cuenta acumuladora.", iNumReg)
                sSQL.AppendLine()
                sSQL.AppendFormat("Primera cuenta con error: {0}  {1}", dRow("NumCta"), dRow("NomCta"))
            Else
                sSQL.AppendFormat("La cuenta: {0}  {1} tiene un error en su cuenta acumuladora.", dRow("NumCta"), dRow("NomCta"))
            End If
            MsgBox(sSQL.ToString, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Datos del Catalogo de Cuentas")

            adaptador.Dispose()
            conjunto.Dispose()
            adaptador = Nothing
            conjunto = Nothing
            dRow = Nothing

            pfaActualiza("Cuenta", sForm)
            ' The first failed check stops the function, so the later checks run only after this
            ' one passes.
            Return True
        End If
        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing
        sSQL.Clear()
        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.Afectable, Catalogo_Cuentas.IdSubCtaDe")
        sSQL.Append(" FROM Catalogo_Cuentas")
        ' Finds top-level accounts still flagged postable, which this check reports as accounts
        ' without a parent.
        sSQL.Append(" WHERE (Catalogo_Cuentas.IdSubCtaDe = 0 AND Catalogo_Cuentas.Afectable)")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")
        iNumReg = conjunto.Tables("Catalogo_Cuentas").Rows.Count
        If iNumReg > 0 Then
            dRow = conjunto.Tables("Catalogo_Cuentas").Rows(0)
            sSQL.Clear()
            If iNumReg > 1 Then
                sSQL.AppendFormat("Existen {0} cuentas a las cuales NO tienen su cuenta acumuladora.", iNumReg)
                sSQL.AppendLine()
                sSQL.AppendFormat("Primera cuenta con error: {0}  {1}", dRow("NumCta"), dRow("NomCta"))
            Else
                sSQL.AppendFormat("La cuenta: {0}  {1} NO tiene una cuenta acumuladora", dRow("NumCta"), dRow("NomCta"))
            End If
            MsgBox(sSQL.ToString, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Datos del Catalogo de Cuentas")

            adaptador.Dispose()
            conjunto.Dispose()
            adaptador = Nothing
            conjunto = Nothing

            pfaActualiza("Cuenta", sForm)

            dRow = Nothing
            Return True
        End If

        '   * Verificar que NO exista una cuenta afectable con subcuenta(Catalogo_Cuentas.IdSubCtaDe)

        sSQL.Clear()
        sSQL.Append("SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.IdSubCtaDe, Catalogo_Cuentas.SubCtaDe, CC_SC.NumCta AS SC_Num, CC_SC.NomCta AS SC_Nom, CC_SC.Afectable AS AF_SC")
        sSQL.Append(" FROM Catalogo_Cuentas AS CC_SC INNER JOIN Catalogo_Cuentas ON CC_SC.IdCta = Catalogo_Cuentas.IdSubCtaDe")
        ' Finds accounts whose parent is itself postable (Afectable = -1). Only the first such
        ' pair is reported.
        sSQL.Append(" WHERE (CC_SC.Afectable = -1)")

        adaptador = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
        conjunto = New DataSet
        adaptador.Fill(conjunto, "Catalogo_Cuentas")
        If conjunto.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            dRow = conjunto.Tables("Catalogo_Cuentas").Rows(0)
            sSQL.Clear()
            ' The parent (SC_Num, SC_Nom) appears first as the postable account, and the child
            ' appears in parentheses as its subaccount.
            sSQL.AppendFormat("La cuenta afectable: ""{0}  {1}"" tiene una cuenta afectable (""{2}  {3}"") como una subcuenta lo cual generará un error en los saldos de las cuentas", dRow("SC_Num"), dRow("SC_Nom"), dRow("NumCta"), dRow("NomCta"))
            MsgBox(sSQL.ToString, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Verificación de Sub-Cuentas y cuentas afectables")

            Return True
        End If
        adaptador.Dispose()
        conjunto.Dispose()
        adaptador = Nothing
        conjunto = Nothing
        ' Reached only when verification ran and all three checks passed.
        Return False

Err_Proc:
        If Err.Number <> 0 Then
            ' The error number and description are appended only when an error is actually set.
            sErrProc = sErrProc & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(sErrProc, vbInformation, "Datos del Catalogo de Cuentas")

        '   * Dejar el Saldo de las Cuentas de Catalogo de Cuentas
        '     para que se elimine todos los saldos

        pfrEM_Config_Guardar("CC_Sdo_Elm", "ESdo")

        ' An error always counts as a reported problem, so the caller receives True just as after
        ' a failed check.
        Return True
        Resume

    End Function

End Module

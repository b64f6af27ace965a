' Rebuilds the per-period account balance table Catalogo_Saldo from the posted journal movements,
' showing progress in the main menu's two status labels. First the opening ('INI') journals are
' turned into period-1 opening balances. Then each period is walked in steps of the fiscal period
' length. For each period, the summed Debe and Haber of every movement account are added to that
' account and to every ancestor reached through IdSubCtaDe. Each period's opening balance is the
' SaldoFinal of the latest earlier period for the same account, so periods must be processed in
' ascending order. Duplicate rows and rows for accounts missing from the catalog are blanked to
' IdCta 0 and Periodo 0 rather than deleted, and a failure stores a config flag that makes the
' next call offer to recreate the table.
Imports System.Data.OleDb

Partial Module modEMA

    ''' <summary>
    ''' Returns False on completion and True when the catalog cannot be loaded, when an account
    ''' chain loops back on itself, or when an error reaches L_0. iMesInicial is the first period to
    ''' recalculate. Values below 1 are treated as 1, and only a value of 1 or less rebuilds the
    ''' period-1 opening balances from the 'INI' journals.
    ''' </summary>
    Friend Function pfrPol_RecalcSaldos(ByVal iMesInicial As Integer) As Boolean
        ' Any runtime error jumps to L_0, which reports it and marks the balance table for a
        ' rebuild on the next call.
        On Error GoTo L_0

        ' While AP_Cierre_Ejercicio is set, nothing is recalculated and the call reports success.
        If AP_Cierre_Ejercicio Then Return False

        Dim sForm As String, iNoMeses As Integer
        ' The current status text is kept so a successful run can restore it at the end.
        sForm = frmAP_Menu.ts1.Text
        ' "ESdo" is the value the error handler below stores, so seeing it here offers the user a
        ' full rebuild of the balance table before recalculating.
        If pfrEM_Config("CC_Sdo_Elm") = "ESdo" Then
            If MsgBox("¿ Desea reiniciar la base de datos de los saldos de las cuentas ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Recalculo de Saldos") = MsgBoxResult.Yes Then
                Dim sQuery As String
                ' Dropping and recreating discards every stored balance; the loops below insert
                ' rows again as movements and carried-forward accounts are found.
                sQuery = "DROP TABLE Catalogo_Saldo"
                Dim ODcm_Sdo As New OleDbCommand(sQuery, cnnEMA)
                ODcm_Sdo.ExecuteNonQuery()

                ' Saldo_Inicial and Saldo_Final hold balances multiplied by the account's
                ' Naturaleza_Manejo, while SaldoInicial and SaldoFinal hold the plain
                ' debit-minus-credit figure. IdMov is the autonumber primary key the adapters
                ' below need in order to update single rows.
                sQuery = "CREATE TABLE Catalogo_Saldo (IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdCta LONG, SubCtaDe Text(50), Afectable LOGICAL, " & _
                    "Periodo INTEGER, Saldo_Inicial DOUBLE, Debe DOUBLE, Haber DOUBLE, Saldo_Final DOUBLE, UltimaAct DATE, Naturaleza_Manejo LONG" & _
                    ", SaldoInicial DOUBLE, SaldoFinal DOUBLE)"

                ODcm_Sdo = New OleDbCommand(sQuery, cnnEMA)
                ODcm_Sdo.ExecuteNonQuery()

            End If
            ' The flag is cleared whether or not the user accepted, so the question is asked once
            ' per stored failure.
            pfrEM_Config_Guardar("CC_Sdo_Elm", "-")
        End If
        ' ODS_CC holds the account catalog; ODS_SI with OleDbD_SI holds balance rows being
        ' rewritten; ODS_Sdos with OleDbD_Sdos holds the movement totals or candidate rows of the
        ' current pass.
        Dim ODS_CC As DataSet
        Dim sSQL As String
        'Catalogo
        Dim ODc_CC As DataRow
        Dim lIdCta As Long, iNoReg As Long

        'Movimientos contables
        Dim OleDbD_Sdos As OleDbDataAdapter
        Dim ODS_Sdos As DataSet
        'Saldos de las cuentas
        Dim OleDbD_SI As OleDbDataAdapter
        Dim ODS_SI As DataSet
        Dim ODr_Tmp As DataRow
        Dim dImp As Double
        'Saldo Inicial
        Dim ODrs_Saldo_Anterior() As DataRow
        Dim ODcm_Tmp As OleDbCommand
        Dim OleDbCD_SI As OleDbCommandBuilder
        'Cuentas Iniciales
        Dim ODc_Tmp As DataRow
        Dim dSdoFin As Double

        frmAP_Menu.ts1.Text = "Verificación de saldos"
        'Cargar los movimientos de las cuentas hijo.
        iNoMeses = 1
        ' iNoMeses becomes the Step of the period loop. For example, a type of 3 with periods 1 to
        ' 12 visits 1, 4, 7 and 10. Any type not listed keeps the step at 1.
        Select Case AP_Ejercicio_PerTipo
            Case 0
                iNoMeses = 1
            Case 1 : iNoMeses = 1
            Case 2 : iNoMeses = 2
            Case 3 : iNoMeses = 3
            Case 4 : iNoMeses = 4
            Case 6 : iNoMeses = 6
            Case 12 : iNoMeses = 12
        End Select

        ODS_CC = New DataSet
        ' The catalog table Catalogo_Cuentas must be keyed by IdCta, because every lookup below
        ' uses Rows.Find with an account id. A True result aborts the whole recalculation with
        ' True.
        If pfrCC_DataSet3(ODS_CC, "") Then Return True

        ' Only whether any row exists matters, so TOP 5 keeps the read small. A difference between
        ' the nature stored in the catalog and in a balance row triggers pfrCC_Afectables before
        ' anything is recalculated.
        sSQL = "SELECT TOP 5 Catalogo_Cuentas.IdCta, Catalogo_Cuentas.TipoCuenta, Catalogo_Saldo.Naturaleza_Manejo" & _
               " FROM Catalogo_Cuentas INNER JOIN Catalogo_Saldo ON Catalogo_Cuentas.IdCta = Catalogo_Saldo.IdCta" & _
               " WHERE (Catalogo_Cuentas.Naturaleza_Manejo <> Catalogo_Saldo.Naturaleza_Manejo)"
        OleDbD_SI = New OleDbDataAdapter(sSQL, cnnEMA)
        OleDbD_SI.MissingSchemaAction = MissingSchemaAction.AddWithKey

        ODS_SI = New DataSet
        OleDbD_SI.Fill(ODS_SI, "Catalogo_Cuentas")
        iNoReg = ODS_SI.Tables("Catalogo_Cuentas").Rows.Count
        If iNoReg > 0 Then pfrCC_Afectables(False, "")
        OleDbD_SI.Dispose()
        ODS_SI.Dispose()

        'Ajuste del 2010 05 Mayo
        'Aquí se deben de incluir las pólizas iniciales.
        frmAP_Menu.ts2.Text = "Verificación de saldos iniciales"

        ' Debe and Haber totals per account of all opening journals; they feed the period-1
        ' SaldoInicial values.
        sSQL = "SELECT Poliza_Movimiento.IdCta, Sum(Poliza_Movimiento.Debe) As TDebe, Sum(Poliza_Movimiento.Haber) As THaber"
        sSQL &= " FROM Poliza_Movimiento INNER JOIN Poliza On Poliza_Movimiento.IdPoliza = Poliza.IdPoliza"
        sSQL &= " WHERE (Poliza.TipoPoliza = 'INI' AND Poliza.FechaRegistro > #1/1/1900#)"
        sSQL &= " GROUP BY Poliza_Movimiento.IdCta"
        sSQL &= " ORDER BY Poliza_Movimiento.IdCta"
        OleDbD_Sdos = New OleDbDataAdapter(sSQL, cnnEMA)
        OleDbD_Sdos.MissingSchemaAction = MissingSchemaAction.AddWithKey

        ODS_Sdos = New DataSet
        OleDbD_Sdos.Fill(ODS_Sdos, "Poliza_Movimiento")

        'BORRAR EL SALDO DE LAS CUENTAS
        sSQL = "UPDATE Catalogo_Saldo SET Debe = 0, Haber = 0, SaldoFinal = 0, SaldoInicial = 0, Saldo_Final = 0, Saldo_Inicial = 0, UltimaAct = #1/1/1900#"
        ' With a start month above 1, only rows from that month on are zeroed, leaving earlier
        ' periods as the source of opening balances; otherwise every row, period 1 included, is
        ' reset. Debe and Haber must start at 0 because the period loop adds to them.
        If iMesInicial > 1 Then sSQL &= " WHERE (Periodo >= " & iMesInicial & ")"
        ODcm_Tmp = New OleDbCommand(sSQL, cnnEMA)
        ODcm_Tmp.ExecuteNonQuery()

        ' bIni records that at least one opening-journal account was processed; it decides the
        ' final period when the journal periods end at -1.
        Dim bIni As Boolean = False
        'Cuentas iniciales
        'Son cuentas que por error se movieron a un mes diferente al dos...
        'o que ya tienen cuentas iniciales
        If iMesInicial <= 1 Then
            ' Period-1 balance rows are loaded only when there are opening movements; with none,
            ' the loop below does not run and ODS_SI is never needed.
            If ODS_Sdos.Tables("Poliza_Movimiento").Rows.Count > 0 Then
                'Si hay movimientos
                sSQL = "SELECT Catalogo_Saldo.* FROM Catalogo_Saldo WHERE Periodo = 1 ORDER BY Catalogo_Saldo.IdMov"
                OleDbD_SI = New OleDbDataAdapter(sSQL, cnnEMA)
                OleDbD_SI.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ODS_SI = New DataSet
                OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
            End If
            ' For each account with opening movements, the net amount is applied to the account
            ' and then to each ancestor in turn, climbing until an account has no parent or is not
            ' in the catalog.
            For Each ODr_Tmp In ODS_Sdos.Tables("Poliza_Movimiento").Rows
                If bIni = False Then bIni = True
                lIdCta = ODr_Tmp.Item("IdCta")

                ODc_CC = ODS_CC.Tables("Catalogo_Cuentas").Rows.Find(lIdCta)
                If ODc_CC Is Nothing Then
                    frmAP_Menu.ts2.Text = "Verificación de saldos iniciales. Id Cuenta " & lIdCta
                Else
                    frmAP_Menu.ts2.Text = "Verificación de saldos iniciales. Cuenta " & ODc_CC("NumCta") & " " & ODc_CC("NomCta")
                End If

                ' sIdsCtas collects "|id|" tokens of the chain walked for this movement row only;
                ' meeting an id twice means a parent chain loops, and the run stops with True.
                Dim sIdsCtas As String = ""
                'El saldo del mes
                dImp = Math.Round(ODr_Tmp.Item("TDebe") - ODr_Tmp.Item("THaber"), 2)

                ' dSdoFin restarts from the net amount at every level. For ancestors, the
                ' SaldoInicial already stored is added, so a parent collects the sum of its
                ' children. Example: a child with TDebe 1000 and THaber 250 gets 750, and a parent
                ' already holding 300 becomes 1050.
                Do While Not IsNothing(ODc_CC)
                    dSdoFin = dImp
                    'Ajustes, Ago-13-2008, Lun, 13:56
                    'Verificar que no exista una referencia circular
                    If InStr(sIdsCtas, "|" & ODc_CC("IdCta") & "|", CompareMethod.Text) <> 0 Then
                        MsgBox("La cuenta " & ODc_CC("NumCta") & " " & ODc_CC("NomCta") & " es una cuenta recursiva, tiene como cuenta de mayor una de sus subcuentas, Favor de Verificar...", MsgBoxStyle.Critical, "Verificación de Saldos")
                        Return True
                    End If

                    'Tiene catalogos iniciales
                    'Debe crear la cuenta tomando en cuenta el saldo de los acumulados
                    ODrs_Saldo_Anterior = ODS_SI.Tables("Catalogo_Saldo").Select("IdCta = " & ODc_CC("IdCta"))
                    ' With no period-1 row yet, one is inserted carrying the opening amount as
                    ' both initial and final balance, with Debe and Haber 0.
                    If ODrs_Saldo_Anterior Is Nothing OrElse ODrs_Saldo_Anterior.Length = 0 Then
                        'Crear una subcuenta
                        OleDbCD_SI = New OleDbCommandBuilder(OleDbD_SI)

                        ' The OleDbCommandBuilder created just above supplies the insert and
                        ' update commands that OleDbD_SI.Update needs, because the adapter was
                        ' built only from a SELECT.
                        ODc_Tmp = ODS_SI.Tables("Catalogo_Saldo").NewRow
                        ODc_Tmp.BeginEdit()
                        ODc_Tmp.Item("IdCta") = ODc_CC("IdCta")
                        ODc_Tmp.Item("SubCtaDe") = ODc_CC("SubCtaDe")
                        ODc_Tmp.Item("Afectable") = ODc_CC("Afectable")
                        ODc_Tmp.Item("Periodo") = 1
                        ODc_Tmp.Item("Naturaleza_Manejo") = ODc_CC("Naturaleza_Manejo")
                        ODc_Tmp.Item("Saldo_Inicial") = (dSdoFin * ODc_CC("Naturaleza_Manejo"))
                        ODc_Tmp.Item("SaldoInicial") = dSdoFin
                        ODc_Tmp.Item("Debe") = 0
                        ODc_Tmp.Item("Haber") = 0
                        ODc_Tmp.Item("Saldo_Final") = (dSdoFin * ODc_CC("Naturaleza_Manejo"))
                        ODc_Tmp.Item("SaldoFinal") = dSdoFin
                        ODc_Tmp.Item("UltimaAct") = Date.Now
                        ODc_Tmp.EndEdit()
                        ODS_SI.Tables("Catalogo_Saldo").Rows.Add(ODc_Tmp)
                        ' The row is written at once, then the table is refilled from the database
                        ' so later Select calls on ODS_SI see what was stored.
                        OleDbD_SI.Update(ODS_SI, "Catalogo_Saldo")
                        ODS_SI.AcceptChanges()

                        OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
                    Else
                        ' Extra rows for the same account and period are neutralised rather than
                        ' deleted. Setting IdCta and Periodo to 0 keeps them out of every later
                        ' filter, and only the first row returned is kept.
                        If ODrs_Saldo_Anterior.Count > 1 Then
                            For iNoReg = 1 To ODrs_Saldo_Anterior.Count - 1
                                ODc_Tmp = ODrs_Saldo_Anterior(iNoReg)
                                OleDbCD_SI = New OleDbCommandBuilder(OleDbD_SI)
                                ODc_Tmp.BeginEdit()
                                ODc_Tmp.Item("IdCta") = 0
                                ODc_Tmp.Item("SubCtaDe") = "-"
                                ODc_Tmp.Item("Afectable") = 0
                                ODc_Tmp.Item("Periodo") = 0
                                ODc_Tmp.Item("Naturaleza_Manejo") = 1
                                ODc_Tmp.Item("Saldo_Inicial") = 0
                                ODc_Tmp.Item("SaldoInicial") = 0
                                ODc_Tmp.Item("Debe") = 0
                                ODc_Tmp.Item("Haber") = 0
                                ODc_Tmp.Item("Saldo_Final") = 0
                                ODc_Tmp.Item("SaldoFinal") = 0
                                ODc_Tmp.Item("UltimaAct") = Date.Now
                                ODc_Tmp.EndEdit()
                                OleDbD_SI.Update(ODS_SI, "Catalogo_Saldo")
                                ODS_SI.AcceptChanges()
                                OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
                            Next
                        End If
                        ODc_Tmp = ODrs_Saldo_Anterior(0)

                        ' Only ancestors add the stored SaldoInicial; the account that owns the
                        ' movement row takes the net amount alone.
                        If ODc_CC("IdCta") <> ODr_Tmp.Item("IdCta") Then
                            dSdoFin += ODc_Tmp.Item("SaldoInicial")
                        End If

                        ' When the stored row already matches the target values exactly, nothing
                        ' is written. Otherwise the row is rewritten with Debe and Haber 0 and the
                        ' final balance equal to the opening.
                        If Not IsDBNull(ODc_Tmp.Item("Naturaleza_Manejo")) _
                           AndAlso ODc_Tmp.Item("Naturaleza_Manejo") = ODc_CC("Naturaleza_Manejo") _
                           AndAlso ODc_Tmp.Item("Saldo_Inicial") = (dSdoFin * ODc_CC("Naturaleza_Manejo")) _
                           AndAlso ODc_Tmp.Item("SaldoInicial") = dSdoFin _
                           AndAlso ODc_Tmp.Item("Debe") = 0 _
                           AndAlso ODc_Tmp.Item("Haber") = 0 _
                           AndAlso ODc_Tmp.Item("Saldo_Final") = (dSdoFin * ODc_CC("Naturaleza_Manejo")) _
                           AndAlso ODc_Tmp.Item("SaldoFinal") = dSdoFin Then
                            'El catalogo tiene bien los saldos iniciales
                        Else
                            ' Dropping unsaved edits first leaves only this row's change pending
                            ' when Update runs.
                            ODS_SI.RejectChanges()
                            OleDbCD_SI = New OleDbCommandBuilder(OleDbD_SI)
                            ODc_Tmp.BeginEdit()
                            ODc_Tmp.Item("Naturaleza_Manejo") = ODc_CC("Naturaleza_Manejo")
                            ODc_Tmp.Item("Saldo_Inicial") = (dSdoFin * ODc_CC("Naturaleza_Manejo"))
                            ODc_Tmp.Item("SaldoInicial") = dSdoFin
                            ODc_Tmp.Item("Debe") = 0
                            ODc_Tmp.Item("Haber") = 0
                            ODc_Tmp.Item("Saldo_Final") = (dSdoFin * ODc_CC("Naturaleza_Manejo"))
                            ODc_Tmp.Item("SaldoFinal") = dSdoFin
                            ODc_Tmp.Item("UltimaAct") = Date.Now
                            ODc_Tmp.EndEdit()

                            ODS_SI.GetChanges()
                            OleDbD_SI.Update(ODS_SI, "Catalogo_Saldo")
                            ODS_SI.AcceptChanges()
                            OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
                        End If

                    End If

                    ' After the account is added to the chain, the walk moves to its parent; an
                    ' IdSubCtaDe of 0 or less ends it.
                    sIdsCtas &= "|" & ODc_CC("IdCta") & "|"
                    If ODc_CC("IdSubCtaDe") > 0 Then
                        lIdCta = ODc_CC("IdSubCtaDe")
                        ODc_CC = Nothing
                        ODc_CC = ODS_CC.Tables("Catalogo_Cuentas").Rows.Find(lIdCta)
                    Else
                        ODc_CC = Nothing
                    End If
                Loop
            Next
            OleDbD_Sdos.Dispose()
            ODS_Sdos.Dispose()
        End If

        'Obtner el periodo final
        Dim iPeriodoIni As Long, iPeriodoFin As Long
        iPeriodoFin = 12
        ' The highest Periodo of any journal dated after 1990 becomes the last period to
        ' recalculate; with no such journal the default of 12 stands.
        sSQL = "SELECT Poliza.Periodo FROM Poliza WHERE (Poliza.FechaRegistro > #1/1/1990#) GROUP BY Poliza.Periodo ORDER BY Poliza.Periodo DESC"
        OleDbD_SI = New OleDbDataAdapter(sSQL, cnnEMA)

        OleDbD_SI.MissingSchemaAction = MissingSchemaAction.AddWithKey

        ODS_SI = New DataSet
        OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
        If ODS_SI.Tables("Catalogo_Saldo").Rows.Count > 0 Then
            ODr_Tmp = ODS_SI.Tables("Catalogo_Saldo").Rows(0)
            iPeriodoFin = ODr_Tmp.Item("Periodo")
        End If

        ODS_SI.Dispose()
        OleDbD_SI.Dispose()

        ' Start and end are clamped to the range the loop expects, at most 12 for the end.
        If iMesInicial < 1 Then iMesInicial = 1
        If iPeriodoFin > 12 Then iPeriodoFin = 12

        ' A last period of -1 together with processed opening journals limits the loop to the
        ' start month alone. Without opening journals, a -1 leaves the loop empty.
        If iPeriodoFin = -1 AndAlso bIni Then iPeriodoFin = iMesInicial

        ' Periods run in ascending order because each one reads the final balances already written
        ' for earlier periods.
        For iPeriodoIni = iMesInicial To iPeriodoFin Step iNoMeses
            'Leer las cuentas

            If iPeriodoIni = 2 Then
                sSQL = ""
            End If
            frmAP_Menu.ts2.Text = "Verificación de saldos del mes " & pffFecha(DateSerial(AP_Ejercicio, iPeriodoIni, 1), "Mes", True)


            ' Every period is loaded, not just this one, because the opening balance is looked up
            ' in earlier periods.
            sSQL = "SELECT Catalogo_Saldo.* FROM Catalogo_Saldo ORDER BY Catalogo_Saldo.IdMov"
            OleDbD_SI = New OleDbDataAdapter(sSQL, cnnEMA)
            OleDbD_SI.MissingSchemaAction = MissingSchemaAction.AddWithKey

            ODS_SI = New DataSet
            OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")

            ' Debe and Haber totals of this period's journals, one row per account.
            sSQL = "SELECT Poliza_Movimiento.IdCta, Sum(Poliza_Movimiento.Debe) As TDebe, Sum(Poliza_Movimiento.Haber) As THaber"
            sSQL &= " FROM Poliza_Movimiento INNER JOIN Poliza On Poliza_Movimiento.IdPoliza = Poliza.IdPoliza"
            sSQL &= " WHERE (Poliza.Periodo = " & iPeriodoIni & " AND Poliza.FechaRegistro > #1/1/1900#)"
            sSQL &= " GROUP BY Poliza_Movimiento.IdCta"
            sSQL &= " ORDER BY Poliza_Movimiento.IdCta"
            OleDbD_Sdos = New OleDbDataAdapter(sSQL, cnnEMA)
            OleDbD_Sdos.MissingSchemaAction = MissingSchemaAction.AddWithKey

            ODS_Sdos = New DataSet
            OleDbD_Sdos.Fill(ODS_Sdos, "Poliza_Movimiento")

            'Esta matriz guarda las cuentas que se procesaron
            '   de esta manera, previiene que las cuentas se
            '   vuelvan recursivas
            Dim ODc_IdsCta As New Dictionary(Of Long, String)

            ' ODc_IdsCta lives for the whole period, so parents shared by many accounts are often
            ' found in it, and that alone is not treated as a loop. lRecur counts steps of the
            ' walk for one movement row. Only an already-seen account after more than 500 steps
            ' stops the run with True.
            For Each ODr_Tmp In ODS_Sdos.Tables("Poliza_Movimiento").Rows
                'Verificar el saldo final inicial del primer nivel
                OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
                lIdCta = ODr_Tmp.Item("IdCta")

                ODc_CC = ODS_CC.Tables("Catalogo_Cuentas").Rows.Find(lIdCta)

                If ODc_CC Is Nothing Then
                    frmAP_Menu.ts2.Text = "Verificación de saldos del mes " & pffFecha(DateSerial(AP_Ejercicio, iPeriodoIni, 1), "Mes", True) _
                        & ". Id Cuenta " & lIdCta
                Else
                    frmAP_Menu.ts2.Text = "Verificación de saldos del mes " & pffFecha(DateSerial(AP_Ejercicio, iPeriodoIni, 1), "Mes", True) _
                        & ". Cuenta " & ODc_CC("NumCta") & " " & ODc_CC("NomCta")
                End If

                Dim lRecur As Long = 0

                If iPeriodoIni = 2 Then lRecur = 0

                ' As in the opening pass, the movement totals are applied to the account and then
                ' to every ancestor.
                Do While Not IsNothing(ODc_CC)
                    Dim dSdoFinIni As Double = 0
                    lRecur += 1

                    If ODc_IdsCta.ContainsKey(ODc_CC.Item("IdCta")) Then
                        If lRecur > 500 Then
                            MsgBox("La cuenta " & ODc_CC("NumCta") & " " & ODc_CC("NomCta") & " es una cuenta recursiva, tiene como cuenta de mayor una de sus subcuentas, Favor de Verificar...", MsgBoxStyle.Critical, "Verificación de Saldos")
                            Return True
                        End If
                    Else
                        'Puede ser que esten iguales
                        ODc_IdsCta.Add(ODc_CC.Item("IdCta"), ODc_CC.Item("NumCta"))
                    End If

                    ' The opening balance is the SaldoFinal of the latest earlier period for this
                    ' account. Rows are scanned in order, each row with a higher Periodo is taken,
                    ' and the scan stops at the immediately preceding period; for period 4 with
                    ' rows for 1, 2 and 3 it ends on 3. With no earlier row the opening stays 0.
                    If iPeriodoIni > 1 Then
                        sSQL = "IdCta = " & ODc_CC("IdCta") & " And Periodo < " & iPeriodoIni
                        ODrs_Saldo_Anterior = ODS_SI.Tables("Catalogo_Saldo").Select(sSQL)
                        If ODrs_Saldo_Anterior IsNot Nothing AndAlso ODrs_Saldo_Anterior.Length > 0 Then
                            Dim iPerSdo As Integer = -1
                            'Obtener el saldo final del mes anterior
                            For iNoReg = 0 To ODrs_Saldo_Anterior.Count - 1
                                If iPerSdo = -1 OrElse ODrs_Saldo_Anterior(iNoReg).Item("Periodo") > iPerSdo Then
                                    dSdoFinIni = ODrs_Saldo_Anterior(iNoReg).Item("SaldoFinal")
                                    iPerSdo = ODrs_Saldo_Anterior(iNoReg).Item("Periodo")
                                    If iPerSdo + 1 >= iPeriodoIni Then Exit For
                                End If
                            Next
                        End If
                    End If

                    'Siempre leer el saldo del mes para no caer en rounding error
                    sSQL = "IdCta = " & ODc_CC("IdCta") & " And Periodo = " & iPeriodoIni

                    'Ajustes, Ago-9-2008, Sab, 19:37
                    'Debe estar creado y todo el catalogo acumulado
                    ODrs_Saldo_Anterior = ODS_SI.Tables("Catalogo_Saldo").Select(sSQL)
                    ' A new row for the period takes this movement row's totals as Debe and Haber.
                    ' Its final balance is opening plus Debe minus Haber, rounded to 2 decimals;
                    ' for example, opening 500 with TDebe 100 and THaber 0 gives 600.
                    If ODrs_Saldo_Anterior Is Nothing OrElse ODrs_Saldo_Anterior.Length = 0 Then
                        'Crear una subcuenta
                        OleDbCD_SI = New OleDbCommandBuilder(OleDbD_SI)
                        ODc_Tmp = ODS_SI.Tables("Catalogo_Saldo").NewRow
                        ODc_Tmp.BeginEdit()
                        ODc_Tmp.Item("IdCta") = ODc_CC("IdCta")
                        ODc_Tmp.Item("SubCtaDe") = ODc_CC("SubCtaDe")
                        ODc_Tmp.Item("Afectable") = ODc_CC("Afectable")
                        ODc_Tmp.Item("Periodo") = iPeriodoIni
                        ODc_Tmp.Item("Naturaleza_Manejo") = ODc_CC("Naturaleza_Manejo")
                        ODc_Tmp.Item("Saldo_Inicial") = (dSdoFinIni * ODc_CC("Naturaleza_Manejo"))
                        ODc_Tmp.Item("SaldoInicial") = dSdoFinIni
                        ODc_Tmp.Item("Debe") = ODr_Tmp.Item("TDebe")
                        ODc_Tmp.Item("Haber") = ODr_Tmp.Item("THaber")
                        ODc_Tmp.Item("Saldo_Final") = Math.Round(((dSdoFinIni + ODr_Tmp.Item("TDebe") - ODr_Tmp.Item("THaber")) * ODc_CC("Naturaleza_Manejo")), 2)
                        ODc_Tmp.Item("SaldoFinal") = Math.Round((dSdoFinIni + ODr_Tmp.Item("TDebe") - ODr_Tmp.Item("THaber")), 2)
                        ODc_Tmp.Item("UltimaAct") = Date.Now
                        ODc_Tmp.EndEdit()
                        ODS_SI.Tables("Catalogo_Saldo").Rows.Add(ODc_Tmp)
                        OleDbD_SI.Update(ODS_SI, "Catalogo_Saldo")
                        ODS_SI.AcceptChanges()
                        OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
                    Else
                        ' Duplicate rows for this account and period are blanked the same way as
                        ' in the opening pass, keeping the first one.
                        If ODrs_Saldo_Anterior.Count > 1 Then
                            For iNoReg = 1 To ODrs_Saldo_Anterior.Count - 1
                                ODc_Tmp = ODrs_Saldo_Anterior(iNoReg)
                                OleDbCD_SI = New OleDbCommandBuilder(OleDbD_SI)
                                ODc_Tmp.BeginEdit()
                                ODc_Tmp.Item("IdCta") = 0
                                ODc_Tmp.Item("SubCtaDe") = "-"
                                ODc_Tmp.Item("Afectable") = 0
                                ODc_Tmp.Item("Periodo") = 0
                                ODc_Tmp.Item("Naturaleza_Manejo") = 1
                                ODc_Tmp.Item("Saldo_Inicial") = 0
                                ODc_Tmp.Item("SaldoInicial") = 0
                                ODc_Tmp.Item("Debe") = 0
                                ODc_Tmp.Item("Haber") = 0
                                ODc_Tmp.Item("Saldo_Final") = 0
                                ODc_Tmp.Item("SaldoFinal") = 0
                                ODc_Tmp.Item("UltimaAct") = Date.Now
                                ODc_Tmp.EndEdit()
                                OleDbD_SI.Update(ODS_SI, "Catalogo_Saldo")
                                ODS_SI.AcceptChanges()
                                OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
                            Next
                        End If
                        ' Period 1 has no earlier period, so its opening is the SaldoInicial the
                        ' opening-journal pass already placed in the row.
                        ODc_Tmp = ODrs_Saldo_Anterior(0)
                        'Agregar una validación. Marzo de 2010
                        '   este error era anterior a la versión 2010
                        If iPeriodoIni = 1 Then dSdoFinIni = ODc_Tmp.Item("SaldoInicial")
                        ' Debe and Haber accumulate because a parent receives each child's totals
                        ' in turn, starting from the zeros written at the start. Example: with
                        ' opening 500, child A adds Debe 100 (final 600), then child B adds Haber
                        ' 40, leaving Debe 100, Haber 40 and final 560.
                        Dim dDebe As Double = ODc_Tmp.Item("Debe") + ODr_Tmp.Item("TDebe")
                        Dim dHaber As Double = ODc_Tmp.Item("Haber") + ODr_Tmp.Item("THaber")
                        Dim dSdoFinMes As Double = Math.Round(dSdoFinIni + dDebe - dHaber, 2)
                        ' The row is rewritten only when some stored value differs exactly from
                        ' the computed ones.
                        If Not IsDBNull(ODc_Tmp.Item("Naturaleza_Manejo")) _
                           AndAlso ODc_Tmp.Item("Naturaleza_Manejo") = ODc_CC.Item("Naturaleza_Manejo") _
                           AndAlso ODc_Tmp.Item("Saldo_Inicial") = (dSdoFinIni * ODc_CC.Item("Naturaleza_Manejo")) _
                           AndAlso ODc_Tmp.Item("SaldoInicial") = dSdoFinIni _
                           AndAlso ODc_Tmp.Item("Debe") = dDebe _
                           AndAlso ODc_Tmp.Item("Haber") = dHaber _
                           AndAlso ODc_Tmp.Item("Saldo_Final") = (dSdoFinMes * ODc_CC.Item("Naturaleza_Manejo")) _
                           AndAlso ODc_Tmp.Item("SaldoFinal") = dSdoFinMes _
                           Then
                        Else
                            OleDbCD_SI = New OleDbCommandBuilder(OleDbD_SI)
                            ODc_Tmp.BeginEdit()
                            ODc_Tmp.Item("Naturaleza_Manejo") = ODc_CC.Item("Naturaleza_Manejo")
                            ODc_Tmp.Item("Saldo_Inicial") = (dSdoFinIni * ODc_CC.Item("Naturaleza_Manejo"))
                            ODc_Tmp.Item("SaldoInicial") = dSdoFinIni
                            ODc_Tmp.Item("Debe") = dDebe
                            ODc_Tmp.Item("Haber") = dHaber
                            ODc_Tmp.Item("Saldo_Final") = (dSdoFinMes * ODc_CC.Item("Naturaleza_Manejo"))
                            ODc_Tmp.Item("SaldoFinal") = dSdoFinMes
                            ODc_Tmp.Item("UltimaAct") = Date.Now
                            ODc_Tmp.EndEdit()
                            OleDbD_SI.Update(ODS_SI, "Catalogo_Saldo")
                            ODS_SI.AcceptChanges()
                            OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
                        End If
                        If ODc_Tmp.Item("IdCta") = 1 Or ODc_Tmp.Item("IdCta") = 2 Then
                            'Para que puedan hacerse los cambios
                            dSdoFinIni = ODc_Tmp.Item("SaldoInicial")
                        End If
                    End If

                    ' The walk continues with the parent account until there is none.
                    If ODc_CC("IdSubCtaDe") > 0 Then
                        lIdCta = ODc_CC("IdSubCtaDe")
                        ODc_CC = Nothing
                        ODc_CC = ODS_CC.Tables("Catalogo_Cuentas").Rows.Find(lIdCta)
                    Else
                        ODc_CC = Nothing
                    End If
                Loop
            Next

            ' Refilled after all movement rows so the checks below see every row written for this
            ' period.
            OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")

            'Añadir los saldos iniciales
            'Era diferente la validación, por eso no había agregado los saldos iniciales
            If iPeriodoIni > 1 Then
                ' From period 2 on, two passes handle accounts without movements this period. Rows
                ' that exist with no Debe or Haber get their opening carried forward, and accounts
                ' present in the previous period but missing here get a new row.
                frmAP_Menu.ts2.Text = "Verificación de saldos iniciales del mes " & pffFecha(DateSerial(AP_Ejercicio, iPeriodoIni, 1), "Mes", True) & "."
                sSQL = "SELECT * FROM Catalogo_Saldo WHERE (Periodo = " & iPeriodoIni & " AND Debe = 0 AND Haber = 0)"
                OleDbD_Sdos = New OleDbDataAdapter(sSQL, cnnEMA)
                OleDbD_Sdos.MissingSchemaAction = MissingSchemaAction.AddWithKey

                ODS_Sdos = New DataSet
                OleDbD_Sdos.Fill(ODS_Sdos, "Catalogo_Saldo")

                For Each ODr_Tmp In ODS_Sdos.Tables("Catalogo_Saldo").Rows
                    OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
                    lIdCta = ODr_Tmp.Item("IdCta")

                    ODc_CC = ODS_CC.Tables("Catalogo_Cuentas").Rows.Find(lIdCta)

                    If Not ODc_CC Is Nothing Then
                        frmAP_Menu.ts2.Text = "Verificación de saldos mes " & pffFecha(DateSerial(AP_Ejercicio, iPeriodoIni, 1), "Mes", True) _
                            & ". Cuenta " & ODc_CC("NumCta") & " " & ODc_CC("NomCta")

                        Dim dSdoFinIni As Double = 0
                        sSQL = "IdCta = " & ODr_Tmp.Item("IdCta") & " And Periodo < " & iPeriodoIni

                        ODrs_Saldo_Anterior = ODS_SI.Tables("Catalogo_Saldo").Select(sSQL)
                        If Not (ODrs_Saldo_Anterior Is Nothing OrElse ODrs_Saldo_Anterior.Length = 0) Then
                            Dim iPerSdo As Integer = -1
                            'Obtener el saldo final del mes anterior
                            For iNoReg = 0 To ODrs_Saldo_Anterior.Count - 1
                                If iPerSdo = -1 OrElse ODrs_Saldo_Anterior(iNoReg).Item("Periodo") > iPerSdo Then
                                    dSdoFinIni = ODrs_Saldo_Anterior(iNoReg).Item("SaldoFinal")
                                    iPerSdo = ODrs_Saldo_Anterior(iNoReg).Item("Periodo")
                                    If iPerSdo + 1 >= iPeriodoIni Then Exit For
                                End If
                            Next
                        End If
                        ' Only a difference above 0.01 between the computed opening and the stored
                        ' SaldoInicial leads to a rewrite. Since Debe and Haber are 0 here, the
                        ' final balance equals the opening; a previous final of 560 over a stored
                        ' 0 gives 560 for both.
                        If Math.Abs(dSdoFinIni - ODr_Tmp.Item("SaldoInicial")) > 0.01 Then
                            'Las necesita modificar
                            Dim dSdoFinMes As Double = dSdoFinIni + ODr_Tmp.Item("Debe") - ODr_Tmp.Item("Haber")

                            If Not IsDBNull(ODr_Tmp.Item("Naturaleza_Manejo")) _
                                   AndAlso ODr_Tmp.Item("Naturaleza_Manejo") = ODc_CC.Item("Naturaleza_Manejo") _
                                   AndAlso ODr_Tmp.Item("Saldo_Inicial") = (dSdoFinIni * ODc_CC.Item("Naturaleza_Manejo")) _
                                   AndAlso ODr_Tmp.Item("SaldoInicial") = dSdoFinIni _
                                   AndAlso ODr_Tmp.Item("Saldo_Final") = (dSdoFinMes * ODc_CC.Item("Naturaleza_Manejo")) _
                                   AndAlso ODr_Tmp.Item("SaldoFinal") = dSdoFinMes _
                                   Then
                            Else
                                ' These rows were read through OleDbD_Sdos, so that adapter gets
                                ' the builder and writes them back.
                                OleDbCD_SI = New OleDbCommandBuilder(OleDbD_Sdos)
                                ODr_Tmp.BeginEdit()
                                ODr_Tmp.Item("Naturaleza_Manejo") = ODc_CC.Item("Naturaleza_Manejo")
                                ODr_Tmp.Item("SaldoInicial") = dSdoFinIni
                                ODr_Tmp.Item("Saldo_Inicial") = (dSdoFinIni * ODc_CC.Item("Naturaleza_Manejo"))
                                ODr_Tmp.Item("SaldoFinal") = dSdoFinMes
                                ODr_Tmp.Item("Saldo_Final") = (dSdoFinMes * ODc_CC.Item("Naturaleza_Manejo"))
                                ODr_Tmp.Item("UltimaAct") = Date.Now
                                ODr_Tmp.EndEdit()
                                OleDbD_Sdos.Update(ODS_Sdos, "Catalogo_Saldo")
                                ODS_Sdos.AcceptChanges()
                            End If
                        End If
                    Else
                        'Habiendo una cuenta inválida
                        OleDbCD_SI = New OleDbCommandBuilder(OleDbD_Sdos)
                        ' A row whose account is no longer in the catalog is blanked like a
                        ' duplicate. Errors from this write are ignored, and the normal handler is
                        ' restored afterwards.
                        ODr_Tmp.BeginEdit()
                        ODr_Tmp.Item("IdCta") = 0
                        ODr_Tmp.Item("SubCtaDe") = "-"
                        ODr_Tmp.Item("Afectable") = 0
                        ODr_Tmp.Item("Periodo") = 0
                        ODr_Tmp.Item("Naturaleza_Manejo") = 1
                        ODr_Tmp.Item("Saldo_Inicial") = 0
                        ODr_Tmp.Item("SaldoInicial") = 0
                        ODr_Tmp.Item("Debe") = 0
                        ODr_Tmp.Item("Haber") = 0
                        ODr_Tmp.Item("Saldo_Final") = 0
                        ODr_Tmp.Item("SaldoFinal") = 0
                        ODr_Tmp.Item("UltimaAct") = Date.Now
                        ODr_Tmp.EndEdit()
                        On Error Resume Next
                        OleDbD_Sdos.Update(ODS_Sdos, "Catalogo_Saldo")
                        ODS_Sdos.AcceptChanges()
                        Err.Clear()
                        On Error GoTo L_0
                    End If
                Next
                OleDbD_Sdos.Dispose()
                ODS_Sdos.Dispose()

                frmAP_Menu.ts2.Text = "Verificación de saldos iniciales del mes " & pffFecha(DateSerial(AP_Ejercicio, iPeriodoIni, 1), "Mes", True) & ".."
                ' Rows of period iPeriodoIni - 1 whose account has no row in the current period,
                ' found by a LEFT JOIN against the current period's ids and an IsNull test.
                sSQL = "SELECT Catalogo_Saldo.*, CCS.IdCta_CCS"
                sSQL &= " FROM Catalogo_Saldo LEFT JOIN (SELECT IdCta AS IdCta_CCS FROM Catalogo_Saldo WHERE (Periodo = " & iPeriodoIni & ")) AS CCS ON Catalogo_Saldo.IdCta = CCS.IdCta_CCS"
                sSQL &= " WHERE (IsNull(CCS.IdCta_CCS) AND Catalogo_Saldo.Periodo = " & (iPeriodoIni - 1) & ") ORDER BY Catalogo_Saldo.IdCta"

                OleDbD_Sdos = New OleDbDataAdapter(sSQL, cnnEMA)
                OleDbD_Sdos.MissingSchemaAction = MissingSchemaAction.AddWithKey

                ODS_Sdos = New DataSet
                OleDbD_Sdos.Fill(ODS_Sdos, "Catalogo_Saldo")
                ' sIdCta builds an OR list of IdMov values for rows whose account is missing from
                ' the catalog; they are blanked together in one UPDATE after the loop.
                Dim sIdCta As String = ""

                For Each ODr_Tmp In ODS_Sdos.Tables("Catalogo_Saldo").Rows
                    OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
                    lIdCta = ODr_Tmp.Item("IdCta")

                    ODc_CC = ODS_CC.Tables("Catalogo_Cuentas").Rows.Find(lIdCta)

                    If Not ODc_CC Is Nothing Then
                        frmAP_Menu.ts2.Text = "Verificación de saldos mes " & pffFecha(DateSerial(AP_Ejercicio, iPeriodoIni, 1), "Mes", True) _
                            & ". Cuenta " & ODc_CC("NumCta") & " " & ODc_CC("NomCta")

                        Dim dSdoFinIni As Double = 0

                        sSQL = "IdCta = " & ODr_Tmp.Item("IdCta") & " And Periodo < " & iPeriodoIni

                        ODrs_Saldo_Anterior = ODS_SI.Tables("Catalogo_Saldo").Select(sSQL)
                        If Not (ODrs_Saldo_Anterior Is Nothing OrElse ODrs_Saldo_Anterior.Length = 0) Then
                            Dim iPerSdo As Integer = -1
                            'Obtener el saldo final del mes anterior
                            For iNoReg = 0 To ODrs_Saldo_Anterior.Count - 1
                                If iPerSdo = -1 OrElse ODrs_Saldo_Anterior(iNoReg).Item("Periodo") > iPerSdo Then
                                    dSdoFinIni = ODrs_Saldo_Anterior(iNoReg).Item("SaldoFinal")
                                    iPerSdo = ODrs_Saldo_Anterior(iNoReg).Item("Periodo")
                                    If iPerSdo + 1 >= iPeriodoIni Then Exit For
                                End If
                            Next
                        End If

                        sSQL = "IdCta = " & ODr_Tmp.Item("IdCta") & " And Periodo = " & iPeriodoIni

                        ODrs_Saldo_Anterior = ODS_SI.Tables("Catalogo_Saldo").Select(sSQL)
                        ' The carried-forward row has opening and final both equal to the latest
                        ' earlier final balance, with Debe and Haber 0.
                        If ODrs_Saldo_Anterior Is Nothing OrElse ODrs_Saldo_Anterior.Length = 0 Then
                            'Crear una subcuenta
                            OleDbCD_SI = New OleDbCommandBuilder(OleDbD_SI)
                            ODc_Tmp = ODS_SI.Tables("Catalogo_Saldo").NewRow
                            ODc_Tmp.BeginEdit()
                            ODc_Tmp.Item("IdCta") = ODc_CC("IdCta")
                            ODc_Tmp.Item("SubCtaDe") = ODc_CC("SubCtaDe")
                            ODc_Tmp.Item("Afectable") = ODc_CC("Afectable")
                            ODc_Tmp.Item("Periodo") = iPeriodoIni
                            ODc_Tmp.Item("Naturaleza_Manejo") = ODc_CC("Naturaleza_Manejo")
                            ODc_Tmp.Item("Saldo_Inicial") = (dSdoFinIni * ODc_CC("Naturaleza_Manejo"))
                            ODc_Tmp.Item("SaldoInicial") = dSdoFinIni
                            ODc_Tmp.Item("Debe") = 0
                            ODc_Tmp.Item("Haber") = 0
                            ODc_Tmp.Item("Saldo_Final") = (dSdoFinIni * ODc_CC("Naturaleza_Manejo"))
                            ODc_Tmp.Item("SaldoFinal") = dSdoFinIni
                            ODc_Tmp.Item("UltimaAct") = Date.Now
                            ODc_Tmp.EndEdit()
                            ODS_SI.Tables("Catalogo_Saldo").Rows.Add(ODc_Tmp)
                            OleDbD_SI.Update(ODS_SI, "Catalogo_Saldo")
                            ODS_SI.AcceptChanges()
                            OleDbD_SI.Fill(ODS_SI, "Catalogo_Saldo")
                        End If
                    Else
                        If sIdCta <> "" Then
                            sIdCta &= " OR IdMov = " & ODr_Tmp.Item("IdMov")
                        Else
                            sIdCta = "IdMov = " & ODr_Tmp.Item("IdMov")
                        End If
                    End If
                Next
                OleDbD_Sdos.Dispose()
                ODS_Sdos.Dispose()

                If sIdCta <> "" Then
                    ' Rows of unknown accounts are neutralised with IdCta and Periodo 0, like
                    ' duplicates, rather than deleted.
                    sSQL = "UPDATE Catalogo_Saldo SET IdCta = 0, SubCtaDe = '-', Afectable = 0, Periodo = 0, Naturaleza_Manejo = 1" & _
                           ", Saldo_Inicial = 0, SaldoInicial = 0, Debe = 0, Haber = 0, Saldo_Final = 0, SaldoFinal = 0, UltimaAct = #1/1/1990#"

                    sSQL &= " WHERE (" & sIdCta & ")"
                    ODcm_Tmp = New OleDbCommand(sSQL.ToString, cnnEMA)
                    ODcm_Tmp.ExecuteNonQuery()
                End If

            End If

            ' This period's balance adapter and dataset are released; the next period builds new
            ' ones.
            OleDbD_SI.Dispose()
            ODS_SI.Dispose()
        Next

        If Not AP_Cierre_Ejercicio Then
            ' When the last period with journals comes before 12, balance rows of later periods
            ' are deleted; otherwise the period-13 rows are zeroed.
            If iPeriodoFin < 12 Then
                'Eliminar
                sSQL = "DELETE Catalogo_Saldo.* FROM Catalogo_Saldo WHERE (Catalogo_Saldo.Periodo > " & iPeriodoFin & ")"
                ODcm_Tmp = New OleDbCommand(sSQL.ToString, cnnEMA)
                ODcm_Tmp.ExecuteNonQuery()
            Else
                'Borra el saldo de cierre
                sSQL = "UPDATE Catalogo_Saldo SET Catalogo_Saldo.Saldo_Inicial = 0, Catalogo_Saldo.SaldoInicial = 0, Catalogo_Saldo.Saldo_Final = 0, Catalogo_Saldo.SaldoFinal = 0, Catalogo_Saldo.Debe = 0, Catalogo_Saldo.Haber = 0 WHERE (Catalogo_Saldo.Periodo = 13)"
                ODcm_Tmp = New OleDbCommand(sSQL.ToString, cnnEMA)
                ODcm_Tmp.ExecuteNonQuery()
            End If
        End If

        ' Runs only after every period has been rebuilt; the recalculation month is then reset to
        ' 0 and both status labels restored.
        pfrPol_SaldosMes_Guardar()

        AP_MesRecalculo = 0
        frmAP_Menu.ts1.Text = sForm
        frmAP_Menu.ts2.Text = ""
        Return False
L_0:
        ' Shows the error number and description, then sets CC_Sdo_Elm to "ESdo" so the next call
        ' offers to recreate Catalogo_Saldo, and returns True.
        MsgBox("Error al generar los acumulados" & Chr(13) & Chr(10) _
            & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Information, "Datos de las Pólizas")
        pfrEM_Config_Guardar("CC_Sdo_Elm", "ESdo")
        Return True
        Resume
    End Function

End Module

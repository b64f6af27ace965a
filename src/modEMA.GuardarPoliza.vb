' Saves accounting pólizas: a header row in Poliza plus its lines in Poliza_Movimiento, through
' OleDb data adapters on the shared connection modEMA.cnnEMA. It also loads per-period balances
' from Catalogo_Saldo, or extends them to a new period. Every function returns False on success
' and True when it stopped, in most cases after showing a message box; pfrPol_Existe also returns
' True when a match exists. Saving works on a pool of movement rows: lines whose IdPoliza is 0 are
' free slots that a save fills before it inserts new rows, and lines left over after an edit are
' put back into that pool. A new header keeps FechaRegistro at 1 Jan 1900 until its lines are
' written, and the lookups count only rows with a later date.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Math
Imports System.Text
Partial Module modEMA


    ''' <summary>
    ''' Inserts the header pol when IdPoliza &lt;= 0 and updates it otherwise, then writes one
    ''' movement row per element of mpol. The steps run in this order: duplicate check, header save,
    ''' key recovery, reset of movement rows, per-line writes, final stamping, then recalculation
    ''' marks. Each step commits as it goes, so a stop midway leaves the earlier steps saved.
    ''' </summary>
    Public Function pfrPol_Guardar(pol As modDef.Poliza, mpol() As modDef.Mov_Poliza) As Boolean
        Dim sSQL As New StringBuilder
        Dim bNuevo As Boolean = (pol.IdPoliza <= 0)
        Dim dats As OleDb.OleDbDataAdapter
        Dim ds As New DataSet

        sSQL.Clear()
        sSQL.Append("SELECT * FROM Poliza")
        ' Looks for another póliza with the same type, number and period; the type is bound
        ' through the single ? parameter and the other values are formatted into the text. Rows
        ' still carrying the 1900 placeholder FechaRegistro are not counted, so a new póliza that
        ' has not reached its final step does not block its number.
        sSQL.AppendFormat(" WHERE (IdPoliza <> {0} AND FechaRegistro > {1} AND TipoPoliza = ? AND NumPoliza = {2} AND Periodo = {3})", pol.IdPoliza, modACE_Comun.pffFecha_Busq(DateSerial(1900, 1, 1), False), pol.NumPoliza, pol.Periodo)

        Try
            Dim cmdBusq As New OleDbCommand(sSQL.ToString, modEMA.cnnEMA)
            cmdBusq.Parameters.AddWithValue("@TipoPoliza", "" & pol.TipoPoliza)
            dats = New OleDb.OleDbDataAdapter(cmdBusq)
            dats.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ds = New DataSet
            dats.Fill(ds, "Poliza")
        Catch ex As Exception
            MsgBox("Error al abrir datos de las Pólizas" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Guardar Póliza")
            Return True
        End Try

        Dim dr As DataRow
        If ds.Tables("Poliza").Rows.Count > 0 Then
            MsgBox("El número de póliza ya se encuetra en uso", MsgBoxStyle.Critical, "Guardar Póliza")
            Return True
        End If
        dats.Dispose()
        ds.Dispose()
        dats = Nothing
        ds = Nothing

        sSQL.Clear()
        sSQL.Append("SELECT * FROM Poliza")
        ' For a new póliza IdPoliza is 0 or negative, so this query serves to get the table schema
        ' and an adapter whose command builder can insert the new row.
        sSQL.AppendFormat(" WHERE (IdPoliza = {0})", pol.IdPoliza)

        Try
            dats = New OleDb.OleDbDataAdapter(sSQL.ToString, modEMA.cnnEMA)
            dats.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ds = New DataSet
            dats.Fill(ds, "Poliza")
        Catch ex As Exception
            MsgBox("Error al abrir datos de las Pólizas" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Guardar Póliza")
            Return True
        End Try

        If Not bNuevo AndAlso ds.Tables("Poliza").Rows.Count = 0 Then
            MsgBox("No ha sido posible localizar la Póliza seleccionada", MsgBoxStyle.Critical, "Guardar Póliza")
            Return True
        End If

        If Not bNuevo Then
            dr = ds.Tables("Poliza").Rows(0)
        Else
            dr = ds.Tables("Poliza").NewRow
        End If
        Try
            Dim cbd As New OleDb.OleDbCommandBuilder(dats)

            dr.BeginEdit()
            dr("NumPoliza") = pol.NumPoliza
            dr("Periodo") = pol.Periodo
            dr("FechaPoliza") = pol.FechaPoliza
            dr("Concepto") = pol.Concepto
            dr("Mes") = pol.Mes
            ' A new póliza overwrites this with the 1900 placeholder below; only an edit keeps the
            ' date passed in.
            dr("FechaRegistro") = pol.FechaRegistro

            ' Class, type, TipoSAT, Ejercicio, currency and exchange rate are written only on
            ' insert, so an edit cannot change them.
            If bNuevo Then
                dr("ClasePoliza") = pol.ClasePoliza
                dr("TipoPoliza") = pol.TipoPoliza
                dr("TipoSAT") = pol.TipoSAT
                dr("Ejercicio") = pol.Ejercicio
                dr("FechaRegistro") = DateSerial(1900, 1, 1)
                dr("IdUsuarioAlta") = IdUsuarioAct
                dr("IdUsuarioUMod") = 0
                dr("FechaUMod") = DateSerial(1900, 1, 1)
                dr("Moneda") = pol.Moneda
                dr("TipoCambio") = pol.TipoCambio
            Else
                dr("IdUsuarioUMod") = IdUsuarioAct
                dr("FechaUMod") = Now
            End If
            dr("NumUnIdenPol") = pol.NumUnIdenPol
            dr("IdPol_RefIE") = pol.IdPol_RefIE
            dr.EndEdit()
            If bNuevo Then ds.Tables("Poliza").Rows.Add(dr)
            ' The command builder created above supplies the INSERT or UPDATE command that Update
            ' runs for this row.
            dats.Update(ds, "Poliza")
            ds.AcceptChanges()
        Catch ex As Exception
            MsgBox("Error al abrir datos de las Pólizas" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Guardar Póliza")
            Return True
        End Try

        If bNuevo Then
            dr = ds.Tables("Poliza").Rows(0)
            ' A zero IdPoliza means the generated key was not read back into the row. The header
            ' is then reloaded by number, type and period, and the first match supplies the row
            ' and its key; quotes in the type are doubled for the filter text.
            If dr("IdPoliza") = 0 Then
                dats.Dispose()
                ds.Dispose()
                dats = Nothing
                ds = Nothing
                dr = Nothing
                sSQL.Clear()
                sSQL.AppendFormat("NumPoliza = {0} AND TipoPoliza = '{1}' AND Periodo = {2}", pol.NumPoliza, ("" & pol.TipoPoliza).Replace("'", "''"), pol.Periodo)
                If pfrPol_DataSet(dats, ds, sSQL.ToString) Then Return True
                If ds Is Nothing OrElse ds.Tables("Poliza").Rows.Count = 0 Then
                    MsgBox("No ha sido posible seleccionar la captura del Cierre del Ejercicio, intente nuevamente", MsgBoxStyle.Critical, "Guardar Póliza")
                    Return True
                End If
                dr = ds.Tables("Poliza").Rows(0)
            End If
        End If

        Try
            If bNuevo Then
                sSQL.Clear()
                ' For a new póliza, every row that is already a free slot or still carries the
                ' unsaved key is blanked, so the loop below can reuse it.
                sSQL.Append("UPDATE Poliza_Movimiento SET IdPoliza = 0, IdCta = 0, Concepto = '-', Debe = 0, Haber = 0, Moneda = 'MXP', TipCamb = 0, MovVerif = 0, IdMovCFDI = 0, IdMovComplFA = 0, IdMovComplPA = 0")
                sSQL.AppendFormat(" WHERE (IdPoliza = {0} OR IdPoliza = 0)", pol.IdPoliza)
                Dim cmm As New OleDbCommand(sSQL.ToString, modEMA.cnnEMA)
                cmm.ExecuteNonQuery()
            Else
                sSQL.Clear()
                ' On edit all of the póliza's lines are marked unverified; the loop sets MovVerif
                ' to True on each line it writes, and any line still at 0 is freed after the loop.
                sSQL.Append("UPDATE Poliza_Movimiento SET MovVerif = 0")
                sSQL.AppendFormat(" WHERE (IdPoliza = {0})", pol.IdPoliza)
                Dim cmm As New OleDbCommand(sSQL.ToString, modEMA.cnnEMA)
                cmm.ExecuteNonQuery()
            End If
        Catch ex As Exception
            MsgBox("No ha sido posible actualizar los datos de los movimientos de las pólizas en blanco" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Guardar Póliza")
            Return True
        End Try

        Dim datsM As New OleDb.OleDbDataAdapter
        Dim dsM As New DataSet
        sSQL.Clear()
        ' Loads the póliza's own lines together with every free slot, so the loop can match either
        ' kind.
        sSQL.AppendFormat("IdPoliza = {0} OR IdPoliza = 0", pol.IdPoliza)
        If pfrPolMov_DataSet(datsM, dsM, sSQL.ToString) Then Return True

        Dim dsCC As New DataSet
        If pfrCC_DataSet3(dsCC, "") Then Return True
        ' An empty account catalog stops the save with no message.
        If dsCC.Tables("Catalogo_Cuentas").Rows.Count < 1 Then Return True
        Dim rCta As DataRow

        Dim [iS] As Double = 0, iSaldoIni, iSaldoFin As Double
        Dim bNR As Boolean = False
        Dim lIdMov As Long = 0
        Dim drM As DataRow

        Dim iRen As Integer = dsM.Tables("Poliza_Movimiento").Rows.Count
        For i As Integer = 0 To mpol.Count - 1
            Dim lIdCta As Long = 0
            Try
                lIdCta = mpol(i).IdCta
                ' Find looks the account up by its primary key value lIdCta. A missing account, or
                ' one that is not Afectable, stops the whole save, and lines written before it
                ' stay committed.
                rCta = dsCC.Tables("Catalogo_Cuentas").Rows.Find(lIdCta)
                If rCta Is Nothing Then
                    sSQL.Clear()
                    sSQL.Append("E"c, i)
                    sSQL.AppendLine("La cuenta no se puede localizar en la base de datos como una cuenta afectable, es posible que hayan sido modificados los datos de la cuenta")
                    MsgBox(sSQL.ToString, MsgBoxStyle.Critical, "Guardar Póliza")
                    Return True
                End If
                If Not rCta("Afectable") Then

                    sSQL.Clear()
                    sSQL.AppendFormat("La cuenta {0}; {1} no se puede localizar en la base de datos como una cuenta afectable, es posible que hayan sido modificados los datos de la cuenta", rCta("NumCta"), rCta("NomCta"))
                    MsgBox(sSQL.ToString, MsgBoxStyle.Critical, "Guardar Póliza")
                    Return True
                End If
                lIdMov = mpol(i).IdMovPoliza
                ' A new póliza never reuses the movement ids given in mpol; its lines go to free
                ' slots or to new rows.
                If bNuevo Then lIdMov = 0
                Dim cbd As OleDbCommandBuilder
                ' Once one line has needed a new row, every later line also gets a new row without
                ' searching, because the pool of matching rows is taken as used up.
                If bNR Then
                    lIdMov = 0
                    If bNR Or i > iRen - 1 Then
                        drM = dsM.Tables("Poliza_Movimiento").NewRow
                        If Not bNR Then bNR = True
                    Else
                        drM = dsM.Tables("Poliza_Movimiento").Rows(i)
                    End If
                Else
                    If lIdMov = 0 Then
                        sSQL.Clear()
                        sSQL.Append("IdCta = 0")
                    Else
                        sSQL.Clear()
                        sSQL.Append("IdMovPoliza = " & lIdMov)
                    End If
                    Dim dRen() As DataRow = dsM.Tables("Poliza_Movimiento").Select(sSQL.ToString)
                    If dRen IsNot Nothing AndAlso dRen.Length > 0 Then
                        drM = dRen(0)
                        bNR = False
                    Else
                        drM = dsM.Tables("Poliza_Movimiento").NewRow
                        lIdMov = 0
                        bNR = True
                    End If
                    dRen = Nothing
                End If
                cbd = New OleDbCommandBuilder
                ' When an existing line moves to another account, its row is first saved with
                ' account 0 and zero amounts, then rewritten below with the new account in a
                ' second update.
                If Not lIdMov = 0 Then
                    If drM("IdCta") <> 0 AndAlso drM("IdCta") <> lIdCta Then
                        cbd = New OleDbCommandBuilder(datsM)
                        drM.BeginEdit()
                        drM("IdCta") = 0
                        drM("Debe") = 0
                        drM("Haber") = 0
                        drM.EndEdit()
                        datsM.Update(dsM, "Poliza_Movimiento")
                        dsM.AcceptChanges()
                        lIdMov = 0
                    End If
                End If

                Dim lIdMovCFDI As Long = 0
                If Not mpol(i).IdMovCFDI = 0 Then lIdMovCFDI = mpol(i).IdMovCFDI
                cbd = New OleDbCommandBuilder(datsM)
                drM.BeginEdit()
                ' A free slot (IdPoliza 0) taken while editing must be given the póliza too.
                If bNuevo OrElse bNR OrElse drM("IdPoliza") <> dr("IdPoliza") Then drM("IdPoliza") = dr("IdPoliza")
                drM("IdCta") = lIdCta
                drM("Concepto") = mpol(i).Concepto
                drM("Debe") = mpol(i).Debe
                drM("Haber") = mpol(i).Haber
                drM("Moneda") = mpol(i).Moneda
                drM("TipCamb") = mpol(i).TipCamb
                drM("IdMovCFDI") = mpol(i).IdMovCFDI
                drM("IdMovComplFA") = 0
                drM("IdMovComplPA") = mpol(i).IdMovComplPA
                drM("MovVerif") = True
                drM.EndEdit()
                ' Only rows created with NewRow are added; a reused row is already in the table
                ' and is updated in place.
                If bNR Then dsM.Tables("Poliza_Movimiento").Rows.Add(drM)
                datsM.Update(dsM, "Poliza_Movimiento")
                dsM.AcceptChanges()

            Catch ex As Exception
                ' The reported row number is 1-based, so index i = 0 is shown as renglón 1.
                Dim sMsg As String = "Error al guardar los datos de la póliza, guardando los movimientos de la póliza en el renglón # " & i + 1 & vbNewLine & ex.Message
                MsgBox(sMsg, MsgBoxStyle.Critical, "Guardar Póliza")
                Return True
            End Try
        Next

        Try
            If bNuevo Then
                Dim cbd As New OleDb.OleDbCommandBuilder(dats)
                ' Refills the header table through the adapter in use before stamping the row:
                ' either the one from the IdPoliza query or the one returned by pfrPol_DataSet.
                dats.Fill(ds, "Poliza")
                dr.BeginEdit()
                ' Setting the real registration date is the last header step, so only from here
                ' does the póliza count in the duplicate check and in pfrPol_Existe.
                dr("FechaRegistro") = Date.Now
                dr.EndEdit()
                dats.Update(ds, "Poliza")
                ds.AcceptChanges()

                pol.IdPoliza = dr("IdPoliza")
            Else
                sSQL.Clear()
                ' Lines of this póliza still at MovVerif 0 were not written by the loop; an edit
                ' that goes from five lines to three leaves two such lines. Each one is blanked
                ' into a free slot with IdPoliza 0 and committed.
                sSQL.AppendFormat("MovVerif = 0 AND IdPoliza = {0}", pol.IdPoliza)
                Dim aR() As DataRow = dsM.Tables("Poliza_Movimiento").Select(sSQL.ToString)
                For Each drM In aR
                    Dim cbd As New OleDb.OleDbCommandBuilder(datsM)
                    drM.BeginEdit()
                    drM("IdPoliza") = 0
                    drM("IdCta") = 0
                    drM("Concepto") = "-"
                    drM("Debe") = 0
                    drM("Haber") = 0
                    drM("Moneda") = "MXP"
                    drM("TipCamb") = 0
                    drM("MovVerif") = 0
                    drM("IdMovCFDI") = 0
                    drM("IdMovComplFA") = 0
                    drM("IdMovComplPA") = 0
                    drM.EndEdit()
                    datsM.Update(dsM, "Poliza_Movimiento")
                    dsM.AcceptChanges()

                Next
                aR = Nothing
                datsM.Dispose()
                datsM = Nothing
                dsM.Dispose()
                dsM = Nothing
            End If


        Catch ex As Exception
            Dim sMsg As String = "Error al guardar los datos de la póliza, guardando la fecha de elaboració de la póliza" & vbNewLine & ex.Message
            MsgBox(sMsg, MsgBoxStyle.Critical, "Guardar Póliza")
            Return True
        End Try

        Try
            pfrEM_Config_Guardar("OpT_Calc", "-1")
            ' Keeps the earliest period to recalculate, with 0 counted as unset. Example: if
            ' AP_MesRecalculo is 5, a period-3 póliza sets it to 3, while a period-7 póliza leaves
            ' it at 5.
            If AP_MesRecalculo = 0 Or AP_MesRecalculo > pol.Periodo Then AP_MesRecalculo = pol.Periodo
        Catch ex As Exception
            Dim sMsg As String = "Error al guardar los datos de la póliza, guardando los acumulados" & vbNewLine & ex.Message
            MsgBox(sMsg, MsgBoxStyle.Critical, "Guardar Póliza")
            Return True
        End Try

        dats.Dispose()
        ds.Dispose()
        dsCC.Dispose()
        dats = Nothing
        ds = Nothing
        dr = Nothing
        dsCC = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Returns True when a registered póliza exists with the given type, class, period and
    ''' IdPol_RefIE, where registered means FechaRegistro is after the 1900 placeholder. It also
    ''' returns True when the lookup fails, so False comes only from a query that ran and found
    ''' nothing.
    ''' </summary>
    Public Function pfrPol_Existe(sTipoPoliza As String, sClasePoliza As String, iPeriodo As Integer, IdRef As Long) As Boolean

        Dim sSQL As New StringBuilder
        Dim dats As OleDb.OleDbDataAdapter
        Dim ds As New DataSet

        sSQL.Clear()
        sSQL.Append("SELECT * FROM Poliza")
        sSQL.AppendFormat(" WHERE (TipoPoliza = ? AND FechaRegistro > {0} AND ClasePoliza = ? AND Periodo = {1} AND IdPol_RefIE = {2})", modACE_Comun.pffFecha_Busq(DateSerial(1900, 1, 1), False), iPeriodo, IdRef)

        Try
            Dim cmdBusq As New OleDbCommand(sSQL.ToString, modEMA.cnnEMA)
            ' OleDb binds ? placeholders by position, not by name, so the type must be added
            ' before the class to match their order in the WHERE text.
            cmdBusq.Parameters.AddWithValue("@TipoPoliza", "" & sTipoPoliza)
            cmdBusq.Parameters.AddWithValue("@ClasePoliza", "" & sClasePoliza)
            dats = New OleDb.OleDbDataAdapter(cmdBusq)
            dats.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ds = New DataSet
            dats.Fill(ds, "Poliza")
        Catch ex As Exception
            MsgBox("Error al abrir datos de las Pólizas" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Verificación de Pólizas")
            Return True
        End Try

        If ds.Tables("Poliza").Rows.Count > 0 Then
            dats.Dispose()
            ds.Dispose()
            dats = Nothing
            ds = Nothing
            Return True
        End If
        dats.Dispose()
        ds.Dispose()
        dats = Nothing
        ds = Nothing

        Return False
    End Function

    ''' <summary>
    ''' Fills dsEF with a new DataSet whose table Catalogo_Saldo holds the period's saldo rows
    ''' joined with account fields, sorted by account number. Returns False on success; on any error
    ''' the handler shows a message and returns True.
    ''' </summary>
    Public Function pfrEF_DataSet(ByRef dsEF As DataSet, iPeriodo As Integer, ByVal sFiltro As String) As Boolean
        On Error GoTo ErrorHandler

        Dim sMsg As String
        Dim sSQL As String

        sMsg = "Error al verificar datos de las Pólizas"

        sSQL = "SELECT Catalogo_Saldo.*, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.IdSubCtaDe, Catalogo_Cuentas.ISR_Integra"
        sSQL &= " FROM Catalogo_Saldo INNER JOIN Catalogo_Cuentas On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta"
        sSQL &= " WHERE (Catalogo_Saldo.Periodo = " & iPeriodo
        ' sFiltro is raw SQL joined with AND inside the closing parenthesis, so it can use columns
        ' of either table; an empty filter adds nothing.
        If Not sFiltro = "" Then sSQL &= " AND " & sFiltro
        sSQL &= ")"
        sSQL &= " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo"

        Dim dats As OleDb.OleDbDataAdapter
        dats = New OleDb.OleDbDataAdapter(sSQL, modEMA.cnnEMA)
        dats.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEF = New DataSet

        dats.Fill(dsEF, "Catalogo_Saldo")

        Return False

ErrorHandler:
        If Err.Number Then
            sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsg, MsgBoxStyle.Information, "Datos de las Pólizas")

        pfrEF_DataSet = False
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Same contract as pfrEF_DataSet, but with a fixed column list and an optional period range.
    ''' </summary>
    Public Function pfrEF_DataSet2(ByRef dsEF As DataSet, iPeriodo As Int16, iPeriodoFinal As Int16, ByVal sFiltro As String) As Boolean
        On Error GoTo ErrorHandler

        Dim sMsg As String
        Dim sSQL As String

        sMsg = "Error al verificar datos de las Pólizas"

        sSQL = "SELECT Catalogo_Saldo.IdMov, Catalogo_Saldo.Periodo, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta,"
        sSQL &= " Catalogo_Saldo.Saldo_Inicial, Catalogo_Saldo.Debe, Catalogo_Saldo.Haber, Catalogo_Saldo.Saldo_Final"
        sSQL &= " FROM Catalogo_Saldo INNER JOIN Catalogo_Cuentas On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta"
        ' A range is used only when the final period is greater than the first: (3, 5) reads
        ' periods 3 to 5, while (5, 3) or (4, 4) read only the first period.
        If iPeriodoFinal > iPeriodo Then
            sSQL &= " WHERE (Catalogo_Saldo.Periodo >= " & iPeriodo & " AND Catalogo_Saldo.Periodo <= " & iPeriodoFinal
        Else
            sSQL &= " WHERE (Catalogo_Saldo.Periodo = " & iPeriodo
        End If
        If Not sFiltro = "" Then sSQL &= " AND " & sFiltro
        sSQL &= ")"
        sSQL &= " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo"

        Dim dats As OleDb.OleDbDataAdapter
        dats = New OleDb.OleDbDataAdapter(sSQL, modEMA.cnnEMA)
        dats.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEF = New DataSet

        dats.Fill(dsEF, "Catalogo_Saldo")

        Return False

ErrorHandler:
        If Err.Number Then
            sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsg, MsgBoxStyle.Information, "Datos de las Pólizas")

        pfrEF_DataSet2 = False
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Makes sure each account with saldo history has a Catalogo_Saldo row for iPeriodo. A missing
    ''' row is created by carrying forward the latest earlier balance, with zero Debe and Haber.
    ''' Returns False on success and True after an error message.
    ''' </summary>
    Public Function pfrEF_GeneraMovPeriodo(iPeriodo As Integer) As Boolean
        On Error GoTo ErrorHandler

        Dim sMsg As String
        Dim sSQL As String

        sMsg = "Error al verificar datos de las Pólizas"
        ' Period 1 or lower has no earlier period to carry from, so the function does nothing and
        ' reports success.
        If iPeriodo <= 1 Then Return False

        sSQL = "SELECT Catalogo_Saldo.*, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.IdSubCtaDe"
        sSQL &= " FROM Catalogo_Saldo INNER JOIN Catalogo_Cuentas On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta"
        ' Sorting by period descending puts each account's latest period at or before iPeriodo
        ' first.
        sSQL &= " WHERE (Catalogo_Saldo.Periodo <= " & iPeriodo & ")"
        sSQL &= " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo DESC"

        Dim dats As OleDb.OleDbDataAdapter
        dats = New OleDb.OleDbDataAdapter(sSQL, modEMA.cnnEMA)
        dats.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds As New DataSet

        dats.Fill(ds, "Catalogo_Saldo")

        ' This adapter is used only for inserts: its query gives the schema for the command
        ' builder's INSERT, and new rows are added to dsA, not ds.
        sSQL = "SELECT * FROM Catalogo_Saldo WHERE (IdCta = 0)"

        Dim datsA As OleDb.OleDbDataAdapter
        datsA = New OleDb.OleDbDataAdapter(sSQL, modEMA.cnnEMA)
        datsA.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsA As New DataSet

        datsA.Fill(dsA, "Catalogo_Saldo")

        Dim dra() As DataRow

        ' Sorted as the query (an unsorted Select follows the primary key, IdMov, and would split an
        ' account's rows).
        Dim aC() As DataRow = ds.Tables("Catalogo_Saldo").Select("", "NumCta, Periodo DESC")
        ' Starting at 0 makes the first row count as a new account; an account whose IdCta is
        ' itself 0 is never handled.
        Dim lIdCtaAnt As Long = 0
        For i As Long = 0 To aC.Length - 1

            ' Only the first row of each account is examined, and that row holds its latest
            ' period.
            If lIdCtaAnt <> aC(i)("IdCta") Then
                ' Example: for an account with rows for periods 1 and 3 and iPeriodo 5, the first
                ' row seen is period 3. No period-5 row exists, so one is inserted with
                ' Saldo_Inicial and Saldo_Final both equal to period 3's Saldo_Final.
                If aC(i)("Periodo") <> iPeriodo Then
                    sSQL = "IdCta = " & aC(i)("IdCta") & " AND Periodo = " & iPeriodo
                    dra = ds.Tables("Catalogo_Saldo").Select(sSQL)
                    If dra Is Nothing OrElse dra.Length = 0 Then
                        ReDim dra(0)
                        Dim cbdA As New OleDbCommandBuilder(datsA)
                        dra(0) = dsA.Tables("Catalogo_Saldo").NewRow
                        dra(0).BeginEdit()
                        dra(0)("IdCta") = aC(i)("IdCta")
                        dra(0)("SubCtaDe") = aC(i)("SubCtaDe")
                        dra(0)("Afectable") = aC(i)("Afectable")
                        dra(0)("Periodo") = iPeriodo
                        dra(0)("Naturaleza_Manejo") = aC(i)("Naturaleza_Manejo")
                        ' Both balance pairs (Saldo_Inicial/Saldo_Final and
                        ' SaldoInicial/SaldoFinal) are carried forward; nothing moves in the new
                        ' period, so each final value equals its initial one.
                        dra(0)("Saldo_Inicial") = aC(i)("Saldo_Final")
                        dra(0)("SaldoInicial") = aC(i)("SaldoFinal")
                        dra(0)("Debe") = 0
                        dra(0)("Haber") = 0
                        dra(0)("Saldo_Final") = aC(i)("Saldo_Final")
                        dra(0)("SaldoFinal") = aC(i)("SaldoFinal")
                        dra(0)("UltimaAct") = Date.Now
                        dra(0).EndEdit()
                        dsA.Tables("Catalogo_Saldo").Rows.Add(dra(0))
                        datsA.Update(dsA, "Catalogo_Saldo")
                        dsA.AcceptChanges()
                    End If
                End If
                lIdCtaAnt = aC(i)("IdCta")
            End If
        Next

        dats.Dispose()
        ds.Dispose()
        dats = Nothing
        ds = Nothing
        datsA.Dispose()
        dsA.Dispose()
        datsA = Nothing
        dsA = Nothing
        dra = Nothing
        aC = Nothing

        Return False

ErrorHandler:
        If Err.Number Then
            sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsg, MsgBoxStyle.Information, "Datos de las Pólizas")
        Return True
    End Function

End Module

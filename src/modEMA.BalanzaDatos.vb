' Loads trial-balance (Balanza) and journal-entry (Poliza) data from the database behind the
' module's cnnEMA connection into DataSets, and rebuilds one balance's movement rows from the
' account balances of a period. Every function uses On Error GoTo and inverts the usual result. On
' success it returns False. On any runtime error it shows a MsgBox with the error number and
' description and returns True, so callers test for True to detect failure. The filled DataSet,
' and in two functions the adapter too, come back through ByRef parameters. The two XML variants
' first set Exportar = -1 on every row of their table, and each sFiltro string is spliced verbatim
' into the SQL WHERE clause.
Partial Module modEMA

#Region "Balanza"

    ''' <summary>
    ''' Builds a new adapter from the caller's SELECT text sFuente and fills it into table
    ''' Balanza_Movimientos. The adapter is handed back ByRef so the caller can later push edits
    ''' through it with the same query.
    ''' </summary>
    Public Function pfrBal_Mov_DataSet(ByRef adapterEMA_BalMov As OleDb.OleDbDataAdapter, ByRef dsEMA_BalMov As DataSet, ByVal sFuente As String) As Boolean

        On Error GoTo ErrProg
        Dim ErrMsg As String = "Error al verificar datos de los movimientos de la Balanza de comprobación"
        'Abre la tabla de los conceptos del movimiento
        adapterEMA_BalMov = New OleDb.OleDbDataAdapter(sFuente, cnnEMA)
        adapterEMA_BalMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMA_BalMov = New DataSet
        adapterEMA_BalMov.Fill(dsEMA_BalMov, "Balanza_Movimientos")

        ' False means success. The handler below is reached only through On Error, and it always
        ' ends by returning True.
        Return False
ErrProg:
        If Err.Number <> 0 Then
            ErrMsg += ControlChars.CrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(ErrMsg, MsgBoxStyle.Information, "Datos de la balanza de comprobación")

        Return True
    End Function

    ''' <summary>
    ''' Loads the movements of every balance whose Mes and Ejercicio match fPerido, together with
    ''' each balance's Periodo, Mes and Ejercicio columns from the join.
    ''' </summary>
    Public Function pfrBal_Mov_DataSet2(ByRef dsEMA_BalMov As DataSet, ByVal fPerido As Date) As Boolean

        On Error GoTo ErrProg
        Dim ErrMsg As String = "Error al verificar datos de los movimientos de la Balanza de comprobación"

        ' Moves the date to day 1 of its month, so day 17 becomes day 1 of the same month and
        ' year. Only Month and Year reach the WHERE below, so the rows returned are the same
        ' either way.
        If fPerido.Day <> 1 Then fPerido = DateSerial(fPerido.Year, fPerido.Month, 1)

        Dim com As String = "SELECT Balanza.Periodo, Balanza.Mes, Balanza.Ejercicio, Balanza_Movimientos.*"
        com += " FROM Balanza INNER JOIN Balanza_Movimientos On Balanza.IdBalanza = Balanza_Movimientos.IdBalanza"
        ' Month and Year are concatenated as numeric literals, for example Mes = 3 And Ejercicio =
        ' 2021 for a date in the third month of that year.
        com += " WHERE (Balanza.Mes = " & fPerido.Month & " And Balanza.Ejercicio = " & fPerido.Year & ")"

        'Abre la tabla de los conceptos del movimiento
        Dim adperMovEMA As New OleDb.OleDbDataAdapter(com, cnnEMA)
        adperMovEMA.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMA_BalMov = New DataSet
        adperMovEMA.Fill(dsEMA_BalMov, "Balanza_Movimientos")

        Return False
ErrProg:
        If Err.Number <> 0 Then
            ErrMsg += ControlChars.CrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(ErrMsg, MsgBoxStyle.Information, "Datos de la balanza de comprobación")

        Return True
    End Function

    ''' <summary>
    ''' Marks all balance movements for export, reads the company RFC into sRFC, and loads the
    ''' movements matching sFiltro, joined to their account and SAT grouping code. The result is
    ''' ordered by account number.
    ''' </summary>
    Public Function pfrBal_XML_DataSet(ByRef dsEMA_Bal As DataSet, ByRef sRFC As String, sFiltro As String) As Boolean

        On Error GoTo ErrProg
        Dim ErrMsg As String = "Error al verificar datos la Balanza de comprobación"

        ' Sets Exportar to -1 (Access True) on every Balanza_Movimientos row, not only the
        ' filtered ones. Unlike Fill, ExecuteNonQuery needs cnnEMA to be open already.
        Dim com As String = "UPDATE Balanza_Movimientos Set Exportar = -1"
        Dim cmdWrk As New OleDb.OleDbCommand(com, cnnEMA)
        cmdWrk.ExecuteNonQuery()

        ' Clearing sRFC first makes an empty Empresa table, or a blank RFC, come back as "".
        sRFC = ""

        com = "SELECT * FROM Empresa"
        cmdWrk = New OleDb.OleDbCommand(com, cnnEMA)
        Dim rsEMA As OleDb.OleDbDataReader = cmdWrk.ExecuteReader
        ' Only the first Empresa row is read, and RFC is copied only when its text is non-empty.
        If rsEMA.HasRows Then
            rsEMA.Read()
            If rsEMA("RFC").ToString <> "" Then sRFC = rsEMA("RFC")
        End If
        cmdWrk.Dispose()
        ' The reader is closed before the next query runs on the same connection.
        rsEMA.Close()


        com = "SELECT Balanza_Movimientos.IdMovBalanza, Balanza_Movimientos.IdBalanza, Balanza_Movimientos.Exportar, Balanza_Movimientos.IdCta,"
        com += " Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_SAT.CodAgrup, "
        ' Inside the SQL, & is Access string concatenation and the doubled quotes produce " - ",
        ' so Cuenta reads as TipoCuenta - NombreCuenta.
        com += " (Catalogo_SAT.TipoCuenta & "" - "" & Catalogo_SAT.NombreCuenta) As Cuenta, Catalogo_Cuentas.Acredora,"
        com += " Balanza_Movimientos.SaldoIni, Balanza_Movimientos.Debe, Balanza_Movimientos.Haber, Balanza_Movimientos.SaldoFin"
        ' The RIGHT JOIN keeps movements whose account has no matching Catalogo_SAT code. Those
        ' rows come back with a null Cuenta.
        com += " FROM Catalogo_SAT RIGHT JOIN (Balanza_Movimientos INNER JOIN Catalogo_Cuentas On Balanza_Movimientos.IdCta = Catalogo_Cuentas.IdCta) On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
        ' sFiltro must be a complete SQL condition over the joined columns, because it is inserted
        ' as is between the parentheses.
        com += " WHERE (" & sFiltro & ")"
        com += " ORDER BY Catalogo_Cuentas.NumCta"

        'Abre la tabla de los conceptos del movimiento
        Dim adperMovEMA As New OleDb.OleDbDataAdapter(com, cnnEMA)
        adperMovEMA.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMA_Bal = New DataSet
        adperMovEMA.Fill(dsEMA_Bal, "Balanza_Movimientos")

        Return False
ErrProg:
        If Err.Number <> 0 Then
            ErrMsg += ControlChars.CrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(ErrMsg, MsgBoxStyle.Information, "Datos la Balanza de comprobación")

        Return True
    End Function

    ''' <summary>
    ''' Loads the movements matching sFiltro, joined to the account number and name and ordered by
    ''' NumCta. This is the same as the XML variant, but without the export flag update, the SAT
    ''' join or the RFC lookup.
    ''' </summary>
    Public Function pfrBal_Balanza_DataSet(ByRef dsEMA_Bal As DataSet, sFiltro As String) As Boolean

        On Error GoTo ErrProg
        Dim ErrMsg As String = "Error al verificar datos la Balanza de comprobación"

        Dim com As String = "SELECT Balanza_Movimientos.IdMovBalanza, Balanza_Movimientos.IdBalanza, Balanza_Movimientos.IdCta,"
        com += " Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, "
        com += " Balanza_Movimientos.SaldoIni, Balanza_Movimientos.Debe, Balanza_Movimientos.Haber, Balanza_Movimientos.SaldoFin"
        com += " FROM Balanza_Movimientos INNER JOIN Catalogo_Cuentas On Balanza_Movimientos.IdCta = Catalogo_Cuentas.IdCta"
        com += " WHERE (" & sFiltro & ")"
        com += " ORDER BY Catalogo_Cuentas.NumCta"

        'Abre la tabla de los conceptos del movimiento
        Dim adperMovEMA As New OleDb.OleDbDataAdapter(com, cnnEMA)
        adperMovEMA.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMA_Bal = New DataSet
        adperMovEMA.Fill(dsEMA_Bal, "Balanza_Movimientos")

        Return False
ErrProg:
        If Err.Number <> 0 Then
            ErrMsg += ControlChars.CrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(ErrMsg, MsgBoxStyle.Information, "Datos la Balanza de comprobación")

        Return True
    End Function

    ''' <summary>
    ''' Rewrites the movement rows of balance IdBalanza from the Catalogo_Saldo rows of period
    ''' iPeriodo. It reuses freed rows where it can and appends new ones otherwise.
    ''' </summary>
    Public Function pfrBal_Generar(ByVal iPeriodo As Integer, ByVal IdBalanza As Long) As Boolean

        On Error GoTo ErrProg

        Dim com As String = "SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.SubCtaDe,"
        com += " Catalogo_Saldo.Periodo, Catalogo_Saldo.Saldo_Inicial, Catalogo_Saldo.Debe, Catalogo_Saldo.Haber, Catalogo_Saldo.Saldo_Final, Catalogo_Saldo.UltimaAct"
        ' CC1 holds the top-level accounts (IdSubCtaDe = 0). Joining on it keeps only accounts
        ' whose parent is top level, so only that second level of the catalogue enters the
        ' balance, and only if it has a saldo row for iPeriodo.
        com += " FROM (Catalogo_Cuentas INNER JOIN (SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.IdSubCtaDe FROM Catalogo_Cuentas WHERE (Catalogo_Cuentas.IdSubCtaDe = 0)) As CC1 On Catalogo_Cuentas.IdSubCtaDe = CC1.IdCta) INNER JOIN Catalogo_Saldo On Catalogo_Cuentas.IdCta = Catalogo_Saldo.IdCta"
        com += " WHERE (Catalogo_Saldo.Periodo = " & iPeriodo & ")"

        Dim adperRegSdo As New OleDb.OleDbDataAdapter(com, cnnEMA)
        adperRegSdo.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsEMA_Sdo As New DataSet
        adperRegSdo.Fill(dsEMA_Sdo, "Catalogo_Saldo")

        ' Zeroes every existing row of this balance, including IdBalanza, turning those rows into
        ' free slots instead of deleting them.
        com = "UPDATE Balanza_Movimientos Set IdBalanza = 0, IdCta = 0, SaldoIni = 0, Debe = 0, Haber = 0, SaldoFin = 0, Exportar = 0 WHERE (IdBalanza = " & IdBalanza & ")"
        Dim cmdWrk As New OleDb.OleDbCommand(com, cnnEMA)
        cmdWrk.ExecuteNonQuery()

        ' After the update above, this query returns only free slots with IdBalanza = 0: the rows
        ' just released plus any left free by earlier runs.
        com = "SELECT * FROM Balanza_Movimientos WHERE (IdBalanza = " & IdBalanza & " Or IdBalanza = 0)"
        Dim adperBalMov As New OleDb.OleDbDataAdapter(com, cnnEMA)
        adperBalMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsEMA_BalMov As New DataSet
        adperBalMov.Fill(dsEMA_BalMov, "Balanza_Movimientos")

        Dim drwBal() As DataRow = dsEMA_BalMov.Tables("Balanza_Movimientos").Select
        ' bExistenRegs and drwBal.Length decide below whether a free slot can be reused.
        Dim bExistenRegs As Boolean = (drwBal.Length > 0)

        Dim i As Long = 0
        For Each drwSdo As DataRow In dsEMA_Sdo.Tables("Catalogo_Saldo").Rows
            ' The command builder derives the INSERT and UPDATE commands from the adapter's SELECT
            ' and key. It relies on the AddWithKey schema loaded above.
            Dim cmbMovBalanza As New OleDb.OleDbCommandBuilder(adperBalMov)
            ' The first rows fill the existing slots in order, and the rest are new rows. With 3
            ' free slots and 5 saldo rows, i = 0..2 reuse drwBal(0..2), while i = 3 and 4 take
            ' this branch.
            If Not bExistenRegs Or i > drwBal.Length - 1 Then
                ' ReDim leaves a one-element array. Since i is already at least 1 on every later
                ' pass, the condition keeps choosing this branch for all remaining saldo rows.
                ReDim drwBal(0)
                drwBal(0) = dsEMA_BalMov.Tables("Balanza_Movimientos").NewRow
                drwBal(0).BeginEdit()
                drwBal(0)("IdBalanza") = IdBalanza
                drwBal(0)("IdCta") = drwSdo("IdCta")
                drwBal(0)("SaldoIni") = drwSdo("Saldo_Inicial")
                drwBal(0)("Debe") = drwSdo("Debe")
                drwBal(0)("Haber") = drwSdo("Haber")
                drwBal(0)("SaldoFin") = drwSdo("Saldo_Final")
                ' New and reused rows both start with Exportar = 0, so the export flag is cleared
                ' for the whole regenerated balance.
                drwBal(0)("Exportar") = 0
                drwBal(0).EndEdit()
                dsEMA_BalMov.Tables("Balanza_Movimientos").Rows.Add(drwBal(0))
                bExistenRegs = True
            Else
                drwBal(i).BeginEdit()
                drwBal(i)("IdBalanza") = IdBalanza
                drwBal(i)("IdCta") = drwSdo("IdCta")
                drwBal(i)("SaldoIni") = drwSdo("Saldo_Inicial")
                drwBal(i)("Debe") = drwSdo("Debe")
                drwBal(i)("Haber") = drwSdo("Haber")
                drwBal(i)("SaldoFin") = drwSdo("Saldo_Final")
                drwBal(i)("Exportar") = 0
                drwBal(i).EndEdit()
            End If
            i += 1
            ' Update runs on every pass, so each row is written right away. Slots beyond the
            ' number of saldo rows stay free with IdBalanza = 0 for later runs.
            adperBalMov.Update(dsEMA_BalMov, "Balanza_Movimientos")
        Next
        dsEMA_BalMov.AcceptChanges()

        adperBalMov.Dispose()
        adperRegSdo.Dispose()
        dsEMA_BalMov.Dispose()
        dsEMA_Sdo.Dispose()
        drwBal = Nothing
        adperBalMov = Nothing
        adperRegSdo = Nothing
        dsEMA_BalMov = Nothing
        dsEMA_Sdo = Nothing

        Return False
ErrProg:
        MsgBox("Error al generar el acumualdo de la balanza" & ControlChars.CrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Information, "Datos la Balanza de comprobación")

        Return True
    End Function

#End Region

#Region "Pólizas"

    ''' <summary>
    ''' Fills table Poliza with the journal entries matching sFiltro, and returns the adapter ByRef
    ''' so the caller can update through it. An empty sFiltro loads every entry.
    ''' </summary>
    Public Function pfrPol_DataSet(ByRef adapterPol As OleDb.OleDbDataAdapter, ByRef dsPol As DataSet, sFiltro As String) As Boolean

        On Error GoTo ErrProg
        Dim ErrMsg As String = "Error al verificar datos de las Pólizas"
        Dim com As String
        com = "SELECT * FROM Poliza"
        If sFiltro <> "" Then com += " WHERE (" & sFiltro & ")"
        ' Entries are ordered by Periodo, then TipoPoliza, then NumPoliza.
        com += " ORDER BY Periodo, TipoPoliza, NumPoliza"

        adapterPol = New OleDb.OleDbDataAdapter(com, cnnEMA)
        adapterPol.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsPol = New DataSet
        adapterPol.Fill(dsPol, "Poliza")

        Return False
ErrProg:
        If Err.Number <> 0 Then
            ErrMsg += ControlChars.CrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(ErrMsg, MsgBoxStyle.Information, "Datos de las Pólizas")

        Return True
    End Function

    ''' <summary>
    ''' Lists the journal entries with their type name and the count, Debe sum and Haber sum of
    ''' their movements. It returns no adapter, so the result is meant for display only.
    ''' </summary>
    Public Function pfrPol_List_DataSet(ByRef dsPol As DataSet, sFiltro As String) As Boolean

        On Error GoTo ErrProg
        Dim ErrMsg As String = "Error al verificar datos de las Pólizas"
        Dim com As String
        com = "SELECT Poliza.IdPoliza, Poliza_Tipos.Tipo, Poliza.NumPoliza, Poliza.FechaPoliza, Poliza.Concepto,"
        com += " MovPol.CantMov AS Movimientos, MovPol.TDebe AS Debe, MovPol.THaber AS Haber"
        com += " FROM (Poliza INNER JOIN Poliza_Tipos ON Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza) LEFT JOIN"
        ' The LEFT JOIN on the grouped subquery keeps entries that have no movements; their
        ' Movimientos, Debe and Haber are null, not 0. The INNER JOIN with Poliza_Tipos drops
        ' entries whose TipoPoliza has no matching type.
        com += " (SELECT Count(Poliza_Movimiento.IdMovPoliza) AS CantMov, Poliza_Movimiento.IdPoliza, Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber FROM Poliza_Movimiento GROUP BY Poliza_Movimiento.IdPoliza) AS MovPol ON Poliza.IdPoliza = MovPol.IdPoliza"
        ' The filter is applied after the joins, so sFiltro can refer to Poliza_Tipos or MovPol
        ' columns as well as Poliza columns.
        If sFiltro <> "" Then com += " WHERE (" & sFiltro & ")"

        com += " ORDER BY Poliza_Tipos.Tipo, Poliza.NumPoliza"

        Dim adapterPol As OleDb.OleDbDataAdapter
        adapterPol = New OleDb.OleDbDataAdapter(com, cnnEMA)
        adapterPol.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsPol = New DataSet
        adapterPol.Fill(dsPol, "Poliza")

        Return False
ErrProg:
        If Err.Number <> 0 Then
            ErrMsg += ControlChars.CrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(ErrMsg, MsgBoxStyle.Information, "Datos de las Pólizas")

        Return True
    End Function

    ''' <summary>
    ''' Marks every journal entry for export, then loads the filtered list with the extra columns
    ''' TipoPoliza, Exportar and NumUnIdenPol.
    ''' </summary>
    Public Function pfrPol_XML_DataSet(ByRef dsPol As DataSet, sFiltro As String) As Boolean

        On Error GoTo ErrProg
        Dim ErrMsg As String = "Error al actualizar datos de las Pólizas"

        ' Exportar is set to -1 on all Poliza rows regardless of sFiltro, and this needs cnnEMA
        ' already open.
        Dim com As String = "UPDATE Poliza SET Exportar = -1"
        Dim cmdWrk As New OleDb.OleDbCommand(com, cnnEMA)
        cmdWrk.ExecuteNonQuery()

        ' ErrMsg is switched after the update succeeds, so the message shown tells whether the
        ' failure came from the update or from the load.
        ErrMsg = "Error al verificar datos de las Pólizas"

        com = "SELECT Poliza.IdPoliza, Poliza.TipoPoliza, Poliza.Exportar, Poliza_Tipos.Tipo, Poliza.NumPoliza, Poliza.NumUnIdenPol, Poliza.FechaPoliza, Poliza.Concepto,"
        com += " MovPol.CantMov AS Movimientos, MovPol.TDebe AS Debe, MovPol.THaber AS Haber"
        com += " FROM (Poliza INNER JOIN Poliza_Tipos ON Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza) LEFT JOIN"
        com += " (SELECT Count(Poliza_Movimiento.IdMovPoliza) AS CantMov, Poliza_Movimiento.IdPoliza, Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber FROM Poliza_Movimiento GROUP BY Poliza_Movimiento.IdPoliza) AS MovPol ON Poliza.IdPoliza = MovPol.IdPoliza"
        If sFiltro <> "" Then com += " WHERE (" & sFiltro & ")"
        com += " ORDER BY Poliza_Tipos.Tipo, Poliza.NumPoliza"

        Dim adpterPol As New OleDb.OleDbDataAdapter(com, cnnEMA)
        adpterPol.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsPol = New DataSet
        adpterPol.Fill(dsPol, "Poliza")

        Return False
ErrProg:
        If Err.Number <> 0 Then
            ErrMsg += ControlChars.CrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(ErrMsg, MsgBoxStyle.Information, "Datos de las Pólizas")

        Return True
    End Function

    ''' <summary>
    ''' Loads the same export list as pfrPol_XML_DataSet plus each entry's CFDI UUIDs, without
    ''' changing any Exportar flag.
    ''' </summary>
    Public Function pfrPol_CFDI_DataSet(ByRef dsPol As DataSet, sFiltro As String) As Boolean

        On Error GoTo ErrProg
        Dim ErrMsg As String = "Error al actualizar datos de las Pólizas"
        Dim com = New Text.StringBuilder

        ErrMsg = "Error al verificar datos de las Pólizas"

        com.Append("SELECT Poliza.IdPoliza, Poliza.TipoPoliza, Poliza.Exportar, Poliza_Tipos.Tipo, Poliza.NumPoliza, Poliza.NumUnIdenPol," &
                   " Poliza.FechaPoliza, Poliza.Concepto, MovPol.CantMov AS Movimientos, MovPol.TDebe AS Debe, MovPol.THaber AS Haber," &
                   " Poliza_CFDI.IdMovCFDI, Poliza_CFDI.UUID_CFDI")
        ' Access SQL needs each extra join to wrap the previous ones in parentheses, hence the
        ' nested FROM.
        com.Append(" FROM ((Poliza INNER JOIN Poliza_Tipos ON Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza) LEFT JOIN")
        com.Append(" (SELECT Count(Poliza_Movimiento.IdMovPoliza) AS CantMov, Poliza_Movimiento.IdPoliza," &
                   " Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber" &
                   " FROM Poliza_Movimiento GROUP BY Poliza_Movimiento.IdPoliza)" &
                   " AS MovPol ON Poliza.IdPoliza = MovPol.IdPoliza)")
        ' Each Poliza_CFDI match yields its own row. An entry with two CFDI appears twice with the
        ' same totals, and an entry with none appears once with null IdMovCFDI and UUID_CFDI.
        com.Append(" LEFT JOIN Poliza_CFDI ON Poliza.IdPoliza = Poliza_CFDI.IdPoliza")
        ' sFiltro is passed as a format argument rather than as the format string, so braces
        ' inside it are copied literally.
        If sFiltro <> "" Then com.AppendFormat(" WHERE ({0})", sFiltro)
        com.Append(" ORDER BY Poliza_Tipos.Tipo, Poliza.NumPoliza")

        Dim adpterPol As New OleDb.OleDbDataAdapter(com.ToString, cnnEMA)
        adpterPol.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsPol = New DataSet
        adpterPol.Fill(dsPol, "Poliza")

        Return False
ErrProg:
        If Err.Number <> 0 Then
            ErrMsg += ControlChars.CrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(ErrMsg, MsgBoxStyle.Information, "Datos de las Pólizas")

        Return True
    End Function

#End Region

End Module

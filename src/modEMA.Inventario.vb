Imports System.Data.OleDb

Imports ACEcalCore
Imports System.Text

Partial Module modEMA

    ''' <summary>
    ''' Loads every active investment (Activo = -1, the Access value for True), ordered by Concepto,
    ''' into a new "Inversiones" table. It returns False on success and True after the error handler
    ''' has shown its message, the same convention the other loaders here use.
    ''' </summary>
    Public Function pfrINV_DataSet(ByRef dsINV As DataSet) As Boolean

        On Error GoTo ErrPFRINV_DataSet
        Const ProcName As String = "pfrINV_DataSet"
        Dim sMsg As String
        Dim sSQL As String

        sMsg = "Error al verificar datos del Catalogo de Bancos del SAT"

        sSQL = "Select Inversiones.* FROM Inversiones" _
             & " WHERE (Inversiones.Activo = -1)" _
             & " ORDER BY Inversiones.Concepto"

        Dim adINV As New OleDbDataAdapter(sSQL, cnnEMA)
        adINV.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' dsINV is ByRef, so the caller receives this new DataSet and any DataSet it passed in is
        ' replaced, not filled.
        dsINV = New DataSet
        adINV.Fill(dsINV, "Inversiones")

        ' Returning here keeps the flow from falling into the label below, which is reached only
        ' by the On Error jump.
        Return False

ErrPFRINV_DataSet:
        If Err.Number <> 0 Then
            sMsg = sMsg & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsg, MsgBoxStyle.Information, "Datos del Catalogo de Bancos del SAT")
        Return True

    End Function

    ''' <summary>
    ''' Works like the first overload but ANDs sFiltro inside the WHERE parentheses as raw SQL, so
    ''' it must be a complete condition on Inversiones columns. An empty sFiltro leaves "And )" in
    ''' the query, so Fill fails and the method returns True after the message.
    ''' </summary>
    Public Function pfrINV_DataSet(ByRef dsINV As DataSet, sFiltro As String) As Boolean

        On Error GoTo ErrPFRINV_DataSet
        Const ProcName As String = "pfrINV_DataSet"
        Dim sMsg As String
        Dim sSQL As String

        sMsg = "Error al verificar datos del Catalogo de Bancos del SAT"

        sSQL = "Select Inversiones.* FROM Inversiones" _
             & " WHERE (Inversiones.Activo = -1"
        sSQL = sSQL & " And " & sFiltro & ")"
        sSQL = sSQL _
             & " ORDER BY Inversiones.Concepto"

        Dim adINV As New OleDbDataAdapter(sSQL, cnnEMA)
        adINV.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsINV = New DataSet
        adINV.Fill(dsINV, "Inversiones")

        Return False

ErrPFRINV_DataSet:
        If Err.Number <> 0 Then
            sMsg = sMsg & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsg, MsgBoxStyle.Information, "Datos del Catalogo de Bancos del SAT")
        Return True

    End Function

    ''' <summary>
    ''' The two LEFT JOINs add the number and name of the account linked through IdCtaAct and
    ''' through IdCtaGas, so an investment with no matching account still appears, with null
    ''' NumCta_/NomCta_ columns. Access needs the parentheses around the first join when two joins
    ''' are chained.
    ''' </summary>
    Public Function pfrINV_DataSet(ByRef dsINV As DataSet, sFiltro As String, boCtas As Boolean) As Boolean

        On Error GoTo ErrPFRINV_DataSet
        Const ProcName As String = "pfrINV_DataSet"
        Dim sMsg As String
        Dim sSQL As String

        sMsg = "Error al verificar datos del Catalogo de Inversiones"

        sSQL = "Select Inversiones.*, CC_Act.NumCta As NumCta_Act, CC_Act.NomCta As NomCta_Act, CC_Gas.NumCta As NumCta_Gas, CC_Gas.NomCta As NomCta_Gas"
        sSQL = sSQL & " FROM (Inversiones LEFT JOIN Catalogo_Cuentas As CC_Act On Inversiones.IdCtaAct = CC_Act.IdCta) LEFT JOIN Catalogo_Cuentas As CC_Gas On Inversiones.IdCtaGas = CC_Gas.IdCta"
        sSQL = sSQL & " WHERE (Inversiones.Activo = -1 And " & sFiltro & ")"
        sSQL = sSQL & " ORDER BY Inversiones.Concepto"

        Dim adINV As New OleDbDataAdapter(sSQL, cnnEMA)
        adINV.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsINV = New DataSet
        adINV.Fill(dsINV, "Inversiones")

        Return False

ErrPFRINV_DataSet:
        If Err.Number <> 0 Then
            sMsg = sMsg & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsg, MsgBoxStyle.Information, "Datos del Catalogo de Bancos del SAT")
        Return True

    End Function

    ''' <summary>
    ''' Copies into the current database (cnnEMA) each active investment from the previous fiscal
    ''' year's database that has no current row with the same purchase date and value, remapping its
    ''' two account links by account number. It returns False on success and True after an error
    ''' message.
    ''' </summary>
    Public Function pfrINV_Verif(boVerifAñoAnterior As Boolean) As Boolean

        On Error GoTo ErrpfrINV_Verif
        Const ProcName As String = "pfrINV_Verif"
        Dim sMsg As String
        Dim sSQL As String
        Dim rowEmpr() As DataRow

        sMsg = "Error al verificar datos del Catalogo de Inversiones (1)"

        Dim cnnEMA_AE As New OleDbConnection

        ' Opens the database for year AP_Ejercicio - 1 of the company typed in the menu. If that
        ' fails, the method returns False after its own message, the same value it returns on
        ' success.
        cnnEMA_AE = pfrEMS_AbrirEjercicio_EMA2(frmAP_Menu.txEmpresa.Text, AP_Ejercicio - 1, AP_DBu_EMA, AP_DBg_EMA)
        If cnnEMA_AE Is Nothing Then
            MsgBox("No se puede abrir el archivo de la empresa del ejercicio " & AP_Ejercicio - 1, MsgBoxStyle.Critical, "Inversiones")
            Return False
        End If

        sMsg = "Error al verificar datos del Catalogo de Inversiones (2)"

        ' All current investments are loaded, active or not, so the duplicate test below also
        ' matches inactive rows.
        sSQL = "SELECT Inversiones.* FROM Inversiones"
        Dim adINV_AA As New OleDbDataAdapter(sSQL, cnnEMA)
        adINV_AA.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsINV_AA As New DataSet
        adINV_AA.Fill(dsINV_AA, "Inversiones")

        ' The whole current account catalog is loaded once, so each account number can be turned
        ' into an IdCta below without another query.
        sSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas"
        Dim adCC_AA As New OleDbDataAdapter(sSQL, cnnEMA)
        adCC_AA.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsCC_AA As New DataSet
        adCC_AA.Fill(dsCC_AA, "Catalogo_Cuentas")

        sSQL = "SELECT Inversiones.*, CC_Act.NumCta As NumCta_Act, CC_Act.NomCta As NomCta_Act, CC_Gas.NumCta As NumCta_Gas, CC_Gas.NomCta As NomCta_Gas"
        sSQL = sSQL & " FROM (Inversiones LEFT JOIN Catalogo_Cuentas As CC_Act On Inversiones.IdCtaAct = CC_Act.IdCta) LEFT JOIN Catalogo_Cuentas As CC_Gas On Inversiones.IdCtaGas = CC_Gas.IdCta"
        sSQL = sSQL & " WHERE (Inversiones.Activo = -1)"
        sSQL = sSQL & " ORDER BY Inversiones.Concepto"
        ' Only this adapter uses the previous year's connection, and it reads only active rows
        ' together with their account numbers.
        Dim adINV_AE As New OleDbDataAdapter(sSQL, cnnEMA_AE)
        adINV_AE.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsINV_AE As New DataSet
        adINV_AE.Fill(dsINV_AE, "Inversiones")

        For Each dRenglon As DataRow In dsINV_AE.Tables("Inversiones").Rows
            ' The duplicate key is purchase date plus purchase value; the date goes through
            ' pffFecha_Busq before it enters the Select filter. For example, a previous-year row
            ' with vCompra 15000 is skipped when a current row has the same fCompra and vCompra
            ' 15000.
            sSQL = String.Format("fCompra = {0} AND vCompra = {1}", pffFecha_Busq(CDate(dRenglon.Item("fCompra")), False), dRenglon.Item("vCompra"))
            rowEmpr = dsINV_AA.Tables("Inversiones").Select(sSQL)
            If rowEmpr IsNot Nothing AndAlso rowEmpr.Length > 0 Then Continue For

            ' The builder generates the INSERT that adINV_AA.Update sends, derived from the
            ' adapter's SELECT and the key loaded by AddWithKey.
            Dim cbINV As New OleDbCommandBuilder(adINV_AA)

            ' sMsg moves through codes 201 to 220, so an error message shows which group of steps
            ' was running when it failed.
            sMsg = "Error al guardar los datos de la inversión, código 201"
            Dim drINV As DataRow
            drINV = dsINV_AA.Tables("Inversiones").NewRow()
            drINV.BeginEdit()
            drINV.Item("Concepto") = dRenglon.Item("Concepto")
            drINV.Item("fCompra") = dRenglon.Item("fCompra")
            drINV.Item("vCompra") = dRenglon.Item("vCompra")
            drINV.Item("DepreciacionAnual") = dRenglon.Item("DepreciacionAnual")

            sMsg = "Error al guardar los datos de la inversión, código 202"
            drINV.Item("Enajenada") = dRenglon.Item("Enajenada")
            drINV.Item("fEnajenada") = dRenglon.Item("fEnajenada")
            drINV.Item("DeduccionInmediata") = dRenglon.Item("DeduccionInmediata")
            drINV.Item("porcDeduccionInmediata") = dRenglon.Item("porcDeduccionInmediata")

            sMsg = "Error al guardar los datos de la inversión, código 203"
            ' Account IDs are specific to each yearly database, so the link is remapped by account
            ' number: NumCta_Act is looked up in the current catalog and its IdCta is stored. With
            ' no match, or a null number (which formats as NumCta = ''), 0 is stored.
            sSQL = String.Format("NumCta = '{0}'", dRenglon.Item("NumCta_Act"))
            rowEmpr = dsCC_AA.Tables("Catalogo_Cuentas").Select(sSQL)
            If rowEmpr IsNot Nothing AndAlso rowEmpr.Length > 0 Then
                drINV.Item("IdCtaAct") = rowEmpr(0).Item("IdCta")
            Else
                drINV.Item("IdCtaAct") = 0
            End If
            ' Same remapping for the expense account, stored in IdCtaGas.
            sSQL = String.Format("NumCta = '{0}'", dRenglon.Item("NumCta_Gas"))
            rowEmpr = dsCC_AA.Tables("Catalogo_Cuentas").Select(sSQL)
            sMsg = "Error al guardar los datos de la inversión, código 204"
            If rowEmpr IsNot Nothing AndAlso rowEmpr.Length > 0 Then
                drINV.Item("IdCtaGas") = rowEmpr(0).Item("IdCta")
            Else
                drINV.Item("IdCtaGas") = 0
            End If

            drINV.Item("Activo") = dRenglon.Item("Activo")

            drINV.EndEdit()

            sMsg = "Error al guardar los datos de la inversión, código 220"
            ' Each row is inserted at once. AcceptChanges stops the next Update in the loop from
            ' inserting it again. Because the row is now in the table that the next Select
            ' searches, a duplicate within the previous-year data is copied only once.
            dsINV_AA.Tables("Inversiones").Rows.Add(drINV)
            adINV_AA.Update(dsINV_AA, "Inversiones")
            dsINV_AA.AcceptChanges()
        Next dRenglon

        ' Cleanup on success. The handler repeats it with Nothing checks because the jump can
        ' happen before some of these objects were created.
        adINV_AA.Dispose()
        adINV_AE.Dispose()
        adCC_AA.Dispose()
        dsINV_AA.Dispose()
        dsINV_AE.Dispose()
        dsCC_AA.Dispose()
        cnnEMA_AE.Dispose()

        Return False

ErrpfrINV_Verif:
        If Err.Number <> 0 Then
            sMsg = sMsg & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        If adINV_AA IsNot Nothing Then adINV_AA.Dispose()
        If adINV_AE IsNot Nothing Then adINV_AE.Dispose()
        If adCC_AA IsNot Nothing Then adCC_AA.Dispose()
        If dsINV_AA IsNot Nothing Then dsINV_AA.Dispose()
        If dsINV_AE IsNot Nothing Then dsINV_AE.Dispose()
        If dsCC_AA IsNot Nothing Then dsCC_AA.Dispose()
        If cnnEMA_AE IsNot Nothing Then cnnEMA_AE.Dispose()
        MsgBox(sMsg, MsgBoxStyle.Information, "Datos del Catalogo de Bancos del SAT")
        Return True

    End Function

    ''' <summary>
    ''' Fills ISR_Determina_Declara rows for month iMesDeclara and hands back both the adapter and
    ''' the DataSet through ByRef, so the caller holds the same adapter that filled the table.
    ''' Exceptions are caught, shown, and reported as True.
    ''' </summary>
    Public Function pfrISR_Determina_Declaracion_DataSet(ByRef adISR_Determina As OleDbDataAdapter, ByRef dsISR_Determina As DataSet, iMesDeclara As Integer) As Boolean

        Const ProcName As String = "pfrISR_Determina_Declaracion_DataSet"
        Dim sMsg As String

        sMsg = "Error al verificar datos de la Determinación del ISR"

        Try
            Dim sSQL As String
            sSQL = "SELECT ISR_Determina_Declara.* FROM ISR_Determina_Declara WHERE (ISR_Determina_Declara.Mes = " & iMesDeclara & ")"
            adISR_Determina = New OleDbDataAdapter(sSQL, cnnEMA)
            adISR_Determina.MissingSchemaAction = MissingSchemaAction.AddWithKey

            dsISR_Determina = New DataSet
            adISR_Determina.Fill(dsISR_Determina, "ISR_Determina_Declara")
        Catch ex As Exception
            sMsg = sMsg & vbNewLine & ex.Message
            MsgBox(sMsg, MsgBoxStyle.Information, "Datos de la Determinación del ISR")
            Return True
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Loads the movements of declaration IdDeclara with each movement's account number and name.
    ''' The INNER JOIN drops any movement whose IdCta has no row in the catalog. Rows are ordered by
    ''' NumCta, then NomCta.
    ''' </summary>
    Public Function pfrISR_Determina_Movimientos_DataSet(ByRef dsISR_Movs As DataSet, IdDeclara As Long, sFiltro As String) As Boolean

        Const ProcName As String = "pfrISR_Determina_Movimientos_DataSet"
        Dim sMsg As String

        sMsg = "Error al verificar los datos de los Movimientos de la Determinación del ISR"

        Try
            Dim sSQL As New Text.StringBuilder()
            sSQL.Append("SELECT ISR_Determina_Movimientos.*, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta")
            sSQL.Append(" FROM ISR_Determina_Movimientos INNER JOIN Catalogo_Cuentas ON Catalogo_Cuentas.IdCta = ISR_Determina_Movimientos.IdCta")
            sSQL.AppendFormat(" WHERE (ISR_Determina_Movimientos.IdDeclara = {0}", IdDeclara)
            ' The WHERE closes only after the optional filter, and the filter gets its own
            ' parentheses so an OR inside it cannot escape the IdDeclara test. For example, "A OR
            ' B" becomes "(IdDeclara = 5 AND (A OR B))".
            If sFiltro <> "" Then sSQL.AppendFormat(" AND ({0})", sFiltro)
            sSQL.Append(") ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta")

            Dim adISR_Determina_Movs As New OleDbDataAdapter(sSQL.ToString(), cnnEMA)
            adISR_Determina_Movs.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsISR_Movs = New DataSet
            adISR_Determina_Movs.Fill(dsISR_Movs, "ISR_Determina_Movimientos")
        Catch ex As Exception
            sMsg = sMsg & vbNewLine & ex.Message
            MsgBox(sMsg, MsgBoxStyle.Information, "Datos de los Movimientos de la Determinación del ISR")
            Return True
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Totals Debe and Haber of month iMes's posted movements per parent account CC, reached
    ''' through the posted account's IdSubCtaDe, and per policy type and posted account ISR_Integra.
    ''' Only parents with ISR_Integra above 0 or of type Ing, Gas or Cos are kept. The third inner
    ''' join drops postings to accounts whose parent row is missing.
    ''' </summary>
    Public Function pfrISR_Determina_PolMovimientos_DataSet(ByRef dsISR_PolMovs As DataSet, iMes As Integer, boDesglose As Boolean, sFiltro As String) As Boolean

        Const ProcName As String = "pfrISR_Determina_PolMovimientos_DataSet"
        Dim sMsg As String

        sMsg = "Error al verificar los datos de los Movimientos en Póliza de la Determinación del ISR. Mes " & iMes

        Try
            Dim sSQL As New StringBuilder()
            ' TISR_Integra sums the posted account's code over the grouped movements, so it equals
            ' the code times the movement count; code 11 over 3 movements gives 33.
            sSQL.Append("SELECT CC.IdCta, Poliza.TipoPoliza, Poliza.Mes, CC.NumCta, CC.NomCta, CC.TipoCuenta, Catalogo_Cuentas.ISR_Integra, Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber, Sum(Catalogo_Cuentas.ISR_Integra) AS TISR_Integra")
            ' With boDesglose, the posted account's id, number and name are added here, to GROUP
            ' BY and to ORDER BY, splitting each parent's totals per child account. The SELECT and
            ' GROUP BY additions must stay in step, because Access requires every non-aggregate
            ' column to be grouped.
            If boDesglose Then sSQL.Append(", Catalogo_Cuentas.IdCta AS IdCtaOrg, Catalogo_Cuentas.NumCta AS NumCtaOrg, Catalogo_Cuentas.NomCta AS NomCtaOrg")
            sSQL.Append(" FROM ((Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza) INNER JOIN Catalogo_Cuentas ON Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta) INNER JOIN Catalogo_Cuentas AS CC ON Catalogo_Cuentas.IdSubCtaDe = CC.IdCta")
            ' #1/1/1990# is a Jet date literal in month/day/year order, so only policies
            ' registered after that date count. The opening parenthesis is closed after the
            ' optional filter.
            sSQL.AppendFormat(" WHERE (Poliza.FechaRegistro > #1/1/1990# AND Poliza.Mes = {0} AND (CC.ISR_Integra > 0 OR CC.TipoCuenta In('Ing', 'Gas', 'Cos'))", iMes)
            If sFiltro <> "" Then sSQL.AppendFormat(" AND ({0})", sFiltro)
            sSQL.Append(") GROUP BY CC.IdCta, Poliza.TipoPoliza, Poliza.Mes, CC.NumCta, CC.NomCta, CC.TipoCuenta, Catalogo_Cuentas.ISR_Integra")
            If boDesglose Then sSQL.Append(", Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta")
            sSQL.Append(" ORDER BY Poliza.Mes, CC.NumCta")
            If boDesglose Then sSQL.Append(", Catalogo_Cuentas.NumCta")

            Dim adISR_PolMovs As New OleDbDataAdapter(sSQL.ToString(), cnnEMA)
            adISR_PolMovs.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsISR_PolMovs = New DataSet
            ' Despite the table name, each row is a grouped total, not a single movement.
            adISR_PolMovs.Fill(dsISR_PolMovs, "Poliza_Movimiento")
        Catch ex As Exception
            sMsg = sMsg & vbNewLine & ex.Message
            MsgBox(sMsg, MsgBoxStyle.Information, "Datos de los Movimientos en Póliza de la Determinación del ISR")
            Return True
        End Try

        Return False

    End Function

End Module

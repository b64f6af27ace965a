Imports System.Math
Imports System.Data.OleDb

Partial Module modEMA

#Region "Movtos_Pólizas"
    ''' <summary>
    ''' Builds one OleDb query from iMostar and the flags, then fills dsPolMov with a new DataSet
    ''' whose single table is named "Poliza". If boSaldos is set and the query returns no rows, it
    ''' runs a second query against Catalogo_Cuentas. That query produces zero-total rows with the
    ''' same column names, so callers can read the result the same way. In detail mode it also fills
    ''' listPagos and listDatosPagos from the payment complements. It returns False when everything
    ''' completes and True after the error handler has shown its message.
    ''' </summary>
    Public Function pfrPolMovCC_AnalisisInd_DataSet(ByRef dsPolMov As DataSet, ByVal iMostar As Integer, ByVal sFiltro As String, _
                                                ByVal boSaldos As Boolean, ByVal boFecha As Boolean, ByVal boMayor As Boolean, ByVal boLibroDiario As Boolean, _
                                                ByRef listPagos As ArrayList, ByRef listDatosPagos As ArrayList, ByVal IdCtaAct As Long, ByVal iPeriodo As Integer, _
                                                ByVal boMostarNomCtas As Boolean) As Boolean
        ' Se usa para el Analizar los Movtos. de las Pólizas
        On Error GoTo ErrProc
        ' The error handler appends the error number and description to this base text before
        ' showing it.
        Dim Mensaje As String = "Error al verificar datos de los Movimientos de las Pólizas"
        Dim sSql As String
        Dim dapPolMov As OleDbDataAdapter
        ' Only the Case Else branches set this, in both the main query and the fallback query, so
        ' payment complements are loaded only for per-movement detail rows.
        Dim boCompl As Boolean = False
        ' Records whether the ORDER BY list already holds a column, so the next column is written
        ' with a leading comma.
        Dim boUnion As Boolean
        Dim sWhereCta As String

        ' Both lists are filled together further down, so entry i of listPagos always pairs with
        ' entry i of listDatosPagos; clearing them keeps earlier calls from shifting that pairing.
        listPagos.Clear()
        listDatosPagos.Clear()

        ' Values 1 to 6 return totals grouped by account, account and type, date, account and
        ' date, póliza concept, or movement concept; any other value returns one row per movement.
        Select Case iMostar
            Case 1
                ' With names the account catalogue is joined and NumCta and NomCta are added to
                ' GROUP BY, because every non-aggregated selected column has to be grouped.
                If boMostarNomCtas Then
                    sSql = "SELECT Poliza_Movimiento.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Sum(Poliza_Movimiento.Debe) As TDebe, " & _
                        "Sum(Poliza_Movimiento.Haber) As THaber"
                Else
                    sSql = "SELECT Poliza_Movimiento.IdCta, Sum(Poliza_Movimiento.Debe) As TDebe, Sum(Poliza_Movimiento.Haber) As THaber"
                End If
                If boMostarNomCtas Then
                    sSql = sSql & " FROM (Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) INNER JOIN " & _
                    "Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta"
                Else
                    sSql = sSql & " FROM Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza"
                End If
                ' The WHERE opens a parenthesis that the GROUP BY or ORDER BY line closes. It
                ' keeps only classes NOR, INI, CIE and INV, plus registration dates after a fixed
                ' cutoff.
                sSql = sSql & " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                ' sFiltro is raw SQL text from the caller. Wrapping it in parentheses keeps an OR
                ' inside it from bypassing the class and date conditions.
                If sFiltro <> "" Then sSql = sSql & " AND (" & sFiltro & ")"
                If boMostarNomCtas Then
                    ' The leading ")" closes the WHERE parenthesis opened above.
                    sSql = sSql & ") GROUP BY Poliza_Movimiento.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                    sSql = sSql & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                Else
                    sSql = sSql & ") GROUP BY Poliza_Movimiento.IdCta"
                    sSql = sSql & " ORDER BY Poliza_Movimiento.IdCta"
                End If

            Case 2
                If boMostarNomCtas Then
                    sSql = "SELECT Poliza_Movimiento.IdCta, Poliza_Tipos.Tipo, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, " & _
                        "Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber"
                Else
                    sSql = "SELECT Poliza_Movimiento.IdCta, Poliza_Tipos.Tipo, Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber"
                End If

                ' This branch always inner-joins Catalogo_Cuentas, even without names, so
                ' movements whose IdCta has no catalogue row are left out. Poliza_Tipos supplies
                ' the Tipo text used for grouping.
                sSql = sSql & " FROM ((Poliza INNER JOIN Poliza_Movimiento ON Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) " & _
                    "INNER JOIN Catalogo_Cuentas ON Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta) INNER JOIN " & _
                    "Poliza_Tipos ON Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza"
                sSql = sSql & " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql = sSql & " AND (" & sFiltro & ")"
                If boMostarNomCtas Then
                    sSql = sSql & ") GROUP BY Poliza_Movimiento.IdCta, Poliza_Tipos.Tipo, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                Else
                    sSql = sSql & ") GROUP BY Poliza_Movimiento.IdCta, Poliza_Tipos.Tipo"
                End If

                ' Without names the rows are ordered by type text only. With names they are
                ' ordered by account number and name, and then by type.
                If Not boMostarNomCtas Then
                    sSql = sSql & " ORDER BY Poliza_Tipos.Tipo"
                Else
                    If boMostarNomCtas Then
                        sSql = sSql & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Poliza_Tipos.Tipo"
                    Else
                        sSql = sSql & " ORDER BY Poliza_Tipos.Tipo"
                    End If
                End If

            Case 3
                ' Totals are summed across all accounts for each FechaPoliza, so every póliza date
                ' in the filter yields exactly one row.
                sSql = "SELECT Poliza.FechaPoliza, Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber"
                sSql = sSql & " FROM Poliza INNER JOIN Poliza_Movimiento ON Poliza.IdPoliza = Poliza_Movimiento.IdPoliza"
                sSql = sSql & " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql = sSql & " And (" & sFiltro & ")"
                sSql = sSql & ") GROUP BY Poliza.FechaPoliza"
                sSql = sSql & " ORDER BY Poliza.FechaPoliza"

            Case 4
                If boMostarNomCtas Then
                    sSql = "SELECT Poliza_Movimiento.IdCta, Poliza.FechaPoliza, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, " & _
                        "Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber"
                Else
                    sSql = "SELECT Poliza_Movimiento.IdCta, Poliza.FechaPoliza, Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber"

                End If

                ' The catalogue is joined in both variants here, so the same inner-join exclusion
                ' applies as in case 2.
                sSql = sSql & " FROM (Poliza INNER JOIN Poliza_Movimiento ON Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) " & _
                    "INNER JOIN Catalogo_Cuentas ON Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta"
                sSql = sSql & " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql = sSql & " And (" & sFiltro & ")"
                If boMostarNomCtas Then
                    sSql = sSql & ") GROUP BY Poliza_Movimiento.IdCta, Poliza.FechaPoliza, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                Else
                    sSql = sSql & ") GROUP BY Poliza_Movimiento.IdCta, Poliza.FechaPoliza"
                End If

                ' For balances with names, ordering by account first keeps each account's rows
                ' together and in date order. Without names, ordering by date is the only choice
                ' in both branches.
                If boSaldos Then
                    If boMostarNomCtas Then
                        sSql = sSql & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Poliza.FechaPoliza"
                    Else
                        sSql = sSql & " ORDER BY Poliza.FechaPoliza"
                    End If
                Else
                    If boMostarNomCtas Then
                        sSql = sSql & " ORDER BY Poliza.FechaPoliza, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                    Else
                        sSql = sSql & " ORDER BY Poliza.FechaPoliza"
                    End If
                End If

            Case 5
                ' Groups on the póliza header concept, so all movements of pólizas that share a
                ' concept are summed into one row.
                sSql = "SELECT Poliza.Concepto, Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber"
                sSql = sSql & " FROM Poliza INNER JOIN Poliza_Movimiento ON Poliza.IdPoliza = Poliza_Movimiento.IdPoliza"
                sSql = sSql & " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql = sSql & " And (" & sFiltro & ")"
                sSql = sSql & ") GROUP BY Poliza.Concepto"
                sSql = sSql & " ORDER BY Poliza.Concepto"

            Case 6
                ' The movement concept is aliased as Referencia, the same name the detail query
                ' uses for that column.
                sSql = "SELECT Poliza_Movimiento.Concepto AS Referencia, Sum(Poliza_Movimiento.Debe) AS TDebe, " & _
                    "Sum(Poliza_Movimiento.Haber) AS THaber"
                sSql = sSql & " FROM Poliza INNER JOIN Poliza_Movimiento ON Poliza.IdPoliza = Poliza_Movimiento.IdPoliza"
                sSql = sSql & " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') AND Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql = sSql & " AND (" & sFiltro & ")"
                sSql = sSql & ") GROUP BY Poliza_Movimiento.Concepto"
                sSql = sSql & " ORDER BY Poliza_Movimiento.Concepto"

            Case Else
                boCompl = True
                ' Per-movement rows without aggregation. Debe and Haber are still aliased TDebe
                ' and THaber, so consumers read the same column names as in the grouped modes.
                sSql = "SELECT Poliza_Movimiento.IdCta, Poliza.IdPoliza, Poliza_Movimiento.IdMovPoliza"
                If boMayor Then
                    ' For the ledger layout, Poliza is a composed label. For example, Tipo "X" and
                    ' NumPoliza 12 give "X, Póliza 12".
                    sSql = sSql & ", Catalogo_Cuentas.IdSubCtaDe, Poliza.FechaPoliza, (Poliza_Tipos.Tipo & ', Póliza ' & Poliza.NumPoliza) AS Poliza"
                Else
                    If boMostarNomCtas Then
                        sSql = sSql & ", Poliza.NumPoliza, Poliza_Tipos.Tipo, Poliza.FechaPoliza, Poliza.Concepto, Catalogo_Cuentas.NumCta, " & _
                            "Catalogo_Cuentas.NomCta"
                    Else
                        sSql = sSql & ", Poliza.NumPoliza, Poliza_Tipos.Tipo, Poliza.FechaPoliza, Poliza.Concepto"
                    End If
                End If

                sSql = sSql & ", Poliza_Movimiento.Concepto As Referencia, Poliza_Movimiento.Debe As TDebe, Poliza_Movimiento.Haber As THaber"
                sSql = sSql & " FROM ((Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) INNER JOIN " & _
                    "Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta) INNER JOIN Poliza_Tipos On " & _
                    "Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza"
                sSql = sSql & " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
                If sFiltro <> "" Then sSql = sSql & " AND (" & sFiltro & ")"

                ' The ORDER BY is assembled piece by piece. For example, with boMayor False,
                ' boSaldos True, no names and boFecha True, it becomes "Poliza.FechaPoliza,
                ' Poliza.TipoPoliza, Poliza.NumPoliza".
                sSql = sSql & ") ORDER BY "
                boUnion = boMayor
                If boMayor Then sSql = sSql & "Catalogo_Cuentas.SubCtaDe, Catalogo_Cuentas.IdSubCtaDe"
                If boSaldos Then
                    If boMostarNomCtas Then sSql = sSql & If(boUnion, ", ", "") & "Catalogo_Cuentas.NumCta"
                    ' boUnion is recomputed from every flag that could already have added a
                    ' column, not just the last one.
                    boUnion = boMayor Or boMostarNomCtas
                    If boFecha Then sSql = sSql & If(boUnion, ", ", "") & "Poliza.FechaPoliza"
                    boUnion = boMayor Or boMostarNomCtas Or boFecha
                    sSql = sSql & If(boUnion, ", ", "") & "Poliza.TipoPoliza, Poliza.NumPoliza"
                Else
                    ' Without balances the order is fixed after the optional ledger prefix, ending
                    ' with IdMovPoliza so movements stay in entry order within a póliza.
                    sSql = sSql & If(boUnion, ", ", "") & "Poliza.TipoPoliza, Poliza.NumPoliza, Poliza.FechaPoliza, Poliza_Movimiento.IdMovPoliza"
                End If
        End Select

        ' The adapter uses the shared connection cnnEMA. AddWithKey makes Fill also bring primary
        ' key information into the table schema.
        dapPolMov = New OleDbDataAdapter(sSql, cnnEMA)
        dapPolMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' Because dsPolMov is ByRef, the caller's variable is rebound to this new DataSet rather
        ' than having its old one refilled.
        dsPolMov = New DataSet
        dapPolMov.Fill(dsPolMov, "Poliza")
        ' The fallback runs only when balances are requested and nothing matched. The first
        ' DataSet and adapter are released before new ones are assigned.
        If (boSaldos AndAlso dsPolMov.Tables("Poliza").Rows.Count = 0) Then
            dsPolMov.Dispose()
            dapPolMov.Dispose()
            dsPolMov = Nothing
            dapPolMov = Nothing
            sWhereCta = ""
            ' A positive IdCtaAct limits the placeholder rows to that single account; otherwise
            ' every catalogue account gets one.
            If IdCtaAct > 0 Then sWhereCta = " WHERE (Catalogo_Cuentas.IdCta = " & IdCtaAct & ")"
            Select Case iMostar
                Case 1
                    If boMostarNomCtas Then
                        sSql = "SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, 0 As TDebe, " & _
                            "0 As THaber"
                    Else
                        sSql = "SELECT Catalogo_Cuentas.IdCta, 0 As TDebe, 0 As THaber"
                    End If

                    ' TDebe and THaber are literal zeros, so each placeholder account shows no
                    ' movement.
                    sSql = sSql & " FROM Catalogo_Cuentas" & sWhereCta
                    sSql = sSql & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"

                Case 2
                    If boMostarNomCtas Then
                        sSql = "SELECT Catalogo_Cuentas.IdCta, '-' AS Tipo, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, 0 As TDebe, " & _
                            "0 As THaber"
                    Else
                        sSql = "SELECT Catalogo_Cuentas.IdCta, '-' AS Tipo, 0 As TDebe, 0 As THaber"
                    End If
                    sSql = sSql & " FROM Catalogo_Cuentas" & sWhereCta
                    sSql = sSql & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"

                Case 3
                    ' Jet # literals read month/day/year, so iPeriodo is taken as the month and
                    ' AP_Ejercicio as the year, on day 1. One row is produced per selected
                    ' catalogue account, all with that same date and zero totals.
                    sSql = "SELECT #" & iPeriodo & "/1/" & modDef.AP_Ejercicio & "# AS FechaPoliza, 0 As TDebe, 0 As THaber"
                    sSql = sSql & " FROM Catalogo_Cuentas" & sWhereCta

                Case 4
                    If boMostarNomCtas Then
                        sSql = "SELECT Catalogo_Cuentas.IdCta, #" & iPeriodo & "/1/" & modDef.AP_Ejercicio & "# AS FechaPoliza, Catalogo_Cuentas.NumCta, " & _
                            "Catalogo_Cuentas.NomCta, 0 As TDebe, 0 As THaber"
                    Else
                        sSql = "SELECT Catalogo_Cuentas.IdCta, #" & iPeriodo & "/1/" & modDef.AP_Ejercicio & "# AS FechaPoliza, 0 As TDebe, 0 As THaber"
                    End If

                    sSql = sSql & " FROM Catalogo_Cuentas" & sWhereCta
                    sSql = sSql & " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"

                Case 5
                    ' The filter IdCta = 0 gives the table the Concepto, TDebe and THaber columns.
                    ' It holds rows only if a catalogue entry has that id.
                    sSql = "SELECT '-' AS Concepto, 0 As TDebe, 0 As THaber"
                    sSql = sSql & " FROM Catalogo_Cuentas"
                    sSql = sSql & " WHERE (Catalogo_Cuentas.IdCta = 0)"

                Case 6
                    sSql = "SELECT '-' AS Referencia, 0 As TDebe, 0 As THaber"
                    sSql = sSql & " FROM Catalogo_Cuentas"
                    sSql = sSql & " WHERE (Catalogo_Cuentas.IdCta = 0)"

                Case Else
                    ' Setting boCompl here still triggers the payment lookup below, which then
                    ' runs with the same sFiltro as the empty main query.
                    boCompl = True
                    ' Placeholder detail rows use 0 for both ids and "-" for text fields, keeping
                    ' the column names of the detail query.
                    sSql = "SELECT Catalogo_Cuentas.IdCta, 0 AS IdPoliza, 0 AS IdMovPoliza"
                    If boMayor Then
                        sSql = sSql & ", Catalogo_Cuentas.IdSubCtaDe, #" & iPeriodo & "/1/" & modDef.AP_Ejercicio & "# AS FechaPoliza, '-' AS Poliza"
                    Else
                        If boMostarNomCtas Then
                            sSql = sSql & ", '-' AS NumPoliza, '-' AS Tipo, #" & iPeriodo & "/1/" & modDef.AP_Ejercicio & "# AS FechaPoliza, " & _
                                "'-' AS Concepto, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
                        Else
                            sSql = sSql & ", '-' AS NumPoliza, '-' AS Tipo, #" & iPeriodo & "/1/" & modDef.AP_Ejercicio & "# AS FechaPoliza, " & _
                                "'-' AS Concepto"
                        End If
                    End If
                    sSql = sSql & ", '-' AS Referencia, 0 As TDebe, 0 As THaber"
                    sSql = sSql & " FROM Catalogo_Cuentas" & sWhereCta
                    sSql = sSql & " ORDER BY "
                    ' The ledger prefix keeps placeholder rows grouped by parent account, in the
                    ' same way as the detail query.
                    If boMayor Then sSql = sSql & "Catalogo_Cuentas.SubCtaDe, Catalogo_Cuentas.IdSubCtaDe, "
                    sSql = sSql & "Catalogo_Cuentas.NumCta"

            End Select

            ' This second Fill replaces dsPolMov again, so the caller only ever sees the
            ' placeholder set in this case.
            dapPolMov = New OleDbDataAdapter(sSql, cnnEMA)
            dapPolMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsPolMov = New DataSet
            dapPolMov.Fill(dsPolMov, "Poliza")
        End If

        ' Each payment complement is linked to its movement through IdMovComplPA. The same class,
        ' date and sFiltro conditions are applied, so only payments of the queried pólizas are
        ' read.
        If boCompl Then
            '---- Complemento de Pagos ----
            sSql = "SELECT Poliza_Complemento_Pago.*, Poliza_Movimiento.IdMovPoliza FROM (Poliza_Complemento_Pago " & _
                "INNER JOIN Poliza_Movimiento ON Poliza_Complemento_Pago.IdMov = Poliza_Movimiento.IdMovComplPA) " & _
                "INNER JOIN Poliza ON Poliza_Complemento_Pago.IdPoliza = Poliza.IdPoliza"
            sSql = sSql & " WHERE (Poliza.ClasePoliza In ('NOR', 'INI', 'CIE', 'INV') And Poliza.FechaRegistro > #1/1/1990#"
            If sFiltro <> "" Then sSql = sSql & " AND (" & sFiltro & ")"
            ' Closes the WHERE parenthesis; this query has no grouping or ordering, so rows come
            ' back in whatever order the provider returns them.
            sSql = sSql & ")"
            Dim dapPago As OleDbDataAdapter = New OleDbDataAdapter(sSql, cnnEMA)
            dapPago.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim dsPago As DataSet = New DataSet
            dapPago.Fill(dsPago, "Poliza_Complemento_Pago")

            Dim RowPoliza_Complemento_Pago As DataRow
            If dsPago.Tables("Poliza_Complemento_Pago").Rows.Count > 0 Then
                For Each RowPoliza_Complemento_Pago In dsPago.Tables("Poliza_Complemento_Pago").Rows
                    ' The movement id is stored as text. A movement with several complement rows
                    ' appears once per row, each with its own description.
                    listPagos.Add(RowPoliza_Complemento_Pago("IdMovPoliza").ToString)

                    ' sSql is reused here as a text buffer for the description, not as a query.
                    ' Unknown TipoCompl codes fall to "Forma de pago: -".
                    Select Case RowPoliza_Complemento_Pago("TipoCompl")
                        Case "CH"
                            sSql = "Forma de pago: Cheque"
                        Case "TR"
                            sSql = "Forma de pago: Transferencia"
                        Case "OM"
                            sSql = "Forma de pago: Otros métodos de pago"
                        Case Else
                            sSql = "Forma de pago: -"
                    End Select
                    If Not IsDBNull(RowPoliza_Complemento_Pago("BanEmisNal")) Then
                        ' DBNull is checked first, because comparing a DBNull value with a string
                        ' would raise an error and jump to the handler. The values "-" and empty
                        ' are treated as absent.
                        If RowPoliza_Complemento_Pago("BanEmisNal") <> "-" AndAlso RowPoliza_Complemento_Pago("BanEmisNal") <> "" Then
                            ' Whatever pfrSAT_Bancos_Datos returns for the national bank code is
                            ' appended after the "Banco:" label.
                            sSql = sSql & ", Banco: " & pfrSAT_Bancos_Datos(RowPoliza_Complemento_Pago("BanEmisNal"), False)
                        End If
                    End If
                    If Not IsDBNull(RowPoliza_Complemento_Pago("BanEmisExt")) Then
                        If RowPoliza_Complemento_Pago("BanEmisExt") <> "-" AndAlso RowPoliza_Complemento_Pago("BanEmisExt") <> "" Then
                            ' If both a national and a foreign bank are present, two "Banco:"
                            ' segments are written, national first.
                            sSql = sSql & ", Banco: " & pfrSAT_Bancos_Datos(RowPoliza_Complemento_Pago("BanEmisExt"), False)
                        End If
                    End If
                    If Not IsDBNull(RowPoliza_Complemento_Pago("CtaOri")) Then
                        If RowPoliza_Complemento_Pago("CtaOri") <> "-" AndAlso RowPoliza_Complemento_Pago("CtaOri") <> "" Then
                            ' A "Banco: -" segment is inserted when no bank was written, so the
                            ' account number is always preceded by a bank segment. For example, TR
                            ' with only CtaOri gives "Forma de pago: Transferencia, Banco: - ,
                            ' Número de cuenta: ...".
                            If InStr(sSql, ", Banco: ") = 0 Then sSql = sSql & ", Banco: - "
                            sSql = sSql & ", Número de cuenta: " & pfrSAT_Bancos_Datos(RowPoliza_Complemento_Pago("CtaOri"), False)
                        End If
                    End If

                    ' The description is added right after its movement id, which keeps the two
                    ' lists index-aligned.
                    listDatosPagos.Add(sSql)
                Next 'RowPoliza_Complemento_Pago
            End If
            RowPoliza_Complemento_Pago = Nothing

            ' The payment DataSet and adapter are local and released here; only the two lists
            ' carry their data back to the caller.
            dsPago.Dispose()
            dapPago.Dispose()
            dsPago = Nothing
            dapPago = Nothing

            Dim dapPagoMov As OleDbDataAdapter = New OleDbDataAdapter(sSql, cnnEMA)
        End If

        ' False tells the caller that no error occurred.
        Return False
' Any runtime error from building, filling or reading jumps here, whether it comes from the query,
' the connection or a column conversion.
ErrProc:
        If Err.Number <> 0 Then
            Mensaje = Mensaje & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        ' The message box is shown to the user, and True is returned so the caller can tell the
        ' call failed.
        MsgBox(Mensaje, vbInformation, "Datos de los Movimientos de las Pólizas")
        Return True
        Resume
    End Function
#End Region

End Module

' Rebuilds a journal voucher grid in place as an income or expense voucher with bank counterpart
' rows. One pass over the grid classifies rows by the special type of their account. It keeps one
' customer, supplier, income, cost or expense row per run of rows sharing an XML id, and gathers
' the tax rows that follow it under the same id. A second phase finds, for each tax row, a
' counterpart account under a parallel grouping code, and picks a bank account from configuration
' or from the chart of accounts. The grid is then cleared and refilled in a fixed order: each kept
' row, its tax rows paired with their counterparts, and either one bank row per kept row or a
' single bank row carrying the signed total.
Imports System.Text
Imports System.Data.SqlClient
Imports System.Windows

Partial Module modEMA

    ''' <summary>
    ''' Returns True when the conversion is abandoned after a message box or a failed catalog load,
    ''' and False once the grid has been rewritten. Every True return happens before the grid is
    ''' cleared, so on True the grid is unchanged. sTipoPoliza comes back as "Ingreso", "Egreso" or
    ''' empty. boNumCtaTxt chooses which column holds the account key. iTipoBancos values 1 and 2
    ''' override the bank-row setting.
    ''' </summary>
    Public Function pfrPol_DiarioA(ByRef grdPoliza As DataGridView, ByRef aCFDIs As String(,), ByRef iCFDI As Integer,
                                   ByRef iEstado As Integer, ByRef sTipoPoliza As String,
                                   boNumCtaTxt As Boolean, iTipoBancos As Short) As Boolean

        ' iEstado stays 0 on every early return and becomes 2 only when the grid is about to be
        ' rebuilt.
        iEstado = 0
        ' Kept entries are stored as columns: 0 account key, 1 concept, 2 amount, 3 XML id, 4
        ' account number, 5 account name, 6 side flag ("-1" when the amount came from the opposite
        ' column). The array is trimmed to cnDiario columns after the scan.
        Dim aPolizaNew(6, grdPoliza.RowCount - 2) As Object
        Dim aPolBancos(,) As String
        Dim lFilaCFDI As Integer
        ' Tax rows, one column each, grown with ReDim Preserve: 0 account key, 1 concept, 2
        ' amount, 3 XML id, 4 grouping code, 5 number, 6 name, 7 to 9 counterpart id, number and
        ' name, 10 index of the parent column in aPolizaNew.
        Dim aViaticos(,) As Object = New Object(10, 0) {}
        Dim sColDebe As String = ""
        Dim sColHaber As String = ""
        Dim lFilaPoliza As Integer = 0
        Dim cnDiario As Integer = 0
        Dim lFilaViaticos As Integer = 0
        Dim IdCtaBanco As Long = 0
        Dim IdCtaIva As Long = 0
        Dim IdCtaIvaPDT As Long = 0
        Dim sSQL As New StringBuilder

        Dim dsCatCtas As New DataSet
        Dim dsCtasBanco As New DataSet

        Dim drCtaBanco() As DataRow
        Dim sNumCtaBanco As String = ""
        Dim sNomCtaBanco As String = ""

        sSQL.Append(pfrEM_Config("EM_Imp_DIA"))
        ' Tax rows are gathered only when the EM_Imp_DIA setting is anything other than "DSIV".
        Dim boViaticosX_Cat As Boolean = sSQL.ToString <> "DSIV"
        Dim sColCuenta As String
        ' The same column is used both to read the account key and to write it back during the
        ' refill.
        If boNumCtaTxt = True Then
            sColCuenta = "colIdCta"
        Else
            sColCuenta = "colNumCuenta"
        End If
        Dim sColCC As String = ""
        sSQL.Clear()

        ' Only afectable accounts of the five special types are loaded, so a grid row finds a
        ' catalog row below exactly when its account has one of those types. Rows.Find needs the
        ' loaded table to carry a primary key that matches the value read from the account column.
        sSQL.Append("Afectable = -1 AND CtaEspecial In('CL.A', 'PV.A', 'ING.A', 'CST.A', 'GST.A')")
        ' A True result from the loader means failure and is passed straight back.
        If pfrCC_DataSet5(dsCatCtas, sSQL.ToString) = True Then Return True


        Dim boDebug As Boolean = False
        sTipoPoliza = ""

        For lFilaPoliza = 0 To grdPoliza.RowCount - 1
            Dim lIdCta As Long = 0
            Dim drCtaDet As DataRow = Nothing
            ' A blank or missing account cell leaves lIdCta at 0 and drCtaDet at Nothing, so the
            ' row is treated as a possible tax row.
            If grdPoliza.Rows(lFilaPoliza).Cells(sColCuenta).Value IsNot Nothing Then
                If grdPoliza.Rows(lFilaPoliza).Cells(sColCuenta).Value.ToString <> "" Then
                    lIdCta = CLng(grdPoliza.Rows(lFilaPoliza).Cells(sColCuenta).Value)
                    drCtaDet = dsCatCtas.Tables("Catalogo_Cuentas").Rows.Find(lIdCta)
                End If
            End If

            ' colIdXML groups rows: a kept row and the tax rows after it share this value.
            If grdPoliza.Rows(lFilaPoliza).Cells("colIdXML").Value Is Nothing Then
                sColCC = ""
            Else
                sColCC = grdPoliza.Rows(lFilaPoliza).Cells("colIdXML").Value.ToString
            End If

            If boDebug = True Then Console.WriteLine(String.Format("{0} --> grdPoliza.Rows(i).Cells('colIdXML'): {1}",
                                                                   lFilaPoliza, sColCC))
            If drCtaDet IsNot Nothing Then
                ' Customer and income accounts make the voucher an income one. The first special
                ' row fixes the type, and a later row of the other kind aborts with a message.
                If drCtaDet("CtaEspecial") = "CL.A" Or
                   drCtaDet("CtaEspecial") = "ING.A" Then
                    If sTipoPoliza <> "" And sTipoPoliza <> "Ingreso" Then
                        MsgBox("Existen movimientos de Ingresos y Egresos en la misma Póliza de Diario",
                                   vbCritical, "Póliza de Diario a Ingreso / Egreso")
                        Return True
                    ElseIf sTipoPoliza = "" Then
                        sTipoPoliza = "Ingreso"
                        ' For income the debit and credit column names keep their meaning; for
                        ' expense they are swapped at 104. Every later write through sColDebe and
                        ' sColHaber therefore flips sides with the voucher type.
                        sColDebe = "colDebe"
                        sColHaber = "colHaber"
                        sSQL.Clear()
                        ' Income tax candidates are the afectable accounts grouped 207.01 or
                        ' 207.02, plus the IdCta_CP_IVA_TR account when it is positive;
                        ' IdCta_CP_IVA_TP is kept as that account's counterpart. Example: IdCtaIva
                        ' 57 gives "(CodAgrup In('207.01', '207.02') OR IdCta = 57) AND Afectable
                        ' = True".
                        sSQL.Append("CodAgrup In('207.01', '207.02')")
                        IdCtaIva = pfrEM_Campo("IdCta_CP_IVA_TR")
                        IdCtaIvaPDT = pfrEM_Campo("IdCta_CP_IVA_TP")

                        If IdCtaIva > 0 Then
                            sSQL.Insert(0, "(")
                            sSQL.AppendFormat(" OR IdCta = {0})", IdCtaIva)
                        End If
                        sSQL.Append(" AND Afectable = True")
                        ' This load runs only while sTipoPoliza is still empty, so dsCtasBanco is
                        ' filled once per call and is always loaded before any tax row is looked
                        ' up.
                        If pfrCC_DataSet2(dsCtasBanco, sSQL.ToString) = True Then Return True

                    End If

                ElseIf drCtaDet("CtaEspecial") = "PV.A" Or
                       drCtaDet("CtaEspecial") = "GST.A" Or
                       drCtaDet("CtaEspecial") = "CST.A" Then
                    If sTipoPoliza <> "" And sTipoPoliza <> "Egreso" Then
                        MsgBox("Existen movimientos de Ingresos y Egresos en la misma Póliza de Diario",
                                   vbCritical, "Póliza de Diario a Ingreso / Egreso")
                        Return True
                    ElseIf sTipoPoliza = "" Then
                        sTipoPoliza = "Egreso"
                        sColDebe = "colHaber"
                        sColHaber = "colDebe"
                        sSQL.Clear()
                        ' Expense tax candidates are grouped 113.01 through 113.08, plus the
                        ' IdCta_CP_IVA_AC account; IdCta_CP_IVA_AP is its counterpart.
                        sSQL.Append("CodAgrup In('113.01', '113.02', '113.03', '113.04', '113.05', '113.06', '113.07', '113.08')")
                        IdCtaIva = pfrEM_Campo("IdCta_CP_IVA_AC")
                        IdCtaIvaPDT = pfrEM_Campo("IdCta_CP_IVA_AP")

                        If IdCtaIva > 0 Then
                            sSQL.Insert(0, "(")
                            sSQL.AppendFormat(" OR IdCta = {0})", IdCtaIva)
                        End If
                        sSQL.Append(" AND Afectable = True")
                        If pfrCC_DataSet2(dsCtasBanco, sSQL.ToString) = True Then Return True

                    End If

                End If

                ' A special row starts a new entry only when it is the first, when its XML id
                ' differs from the previous entry's, or when that previous id is "0". Consecutive
                ' rows sharing any other id, an empty one included, collapse into the first.
                ' Example: ids "A","A","B" keep rows 0 and 2; ids "0","0" keep both.
                If ((cnDiario = 0 OrElse aPolizaNew(3, cnDiario - 1) <> sColCC) OrElse CStr(aPolizaNew(3, cnDiario - 1)) = "0") And
                   (drCtaDet("CtaEspecial") = "CL.A" Or
                    drCtaDet("CtaEspecial") = "ING.A" Or
                    drCtaDet("CtaEspecial") = "PV.A" Or
                    drCtaDet("CtaEspecial") = "GST.A" Or
                    drCtaDet("CtaEspecial") = "CST.A") Then
                    aPolizaNew(0, cnDiario) = grdPoliza.Rows(lFilaPoliza).Cells(sColCuenta).Value
                    aPolizaNew(1, cnDiario) = grdPoliza.Rows(lFilaPoliza).Cells("colConcepto").Value
                    ' The amount is read from the voucher's debit-side column first.
                    aPolizaNew(2, cnDiario) = grdPoliza.Rows(lFilaPoliza).Cells(sColDebe).Value
                    aPolizaNew(3, cnDiario) = sColCC
                    aPolizaNew(4, cnDiario) = drCtaDet("NumCta")
                    aPolizaNew(5, cnDiario) = drCtaDet("NomCta")
                    aPolizaNew(6, cnDiario) = "0"

                    ' When that cell is empty and the row has an XML id, the amount comes from the
                    ' other column and flag 6 becomes "-1". That flag later reverses every side
                    ' written for this entry and its tax rows, and subtracts the amount from the
                    ' total. Without an XML id the amount becomes "0.00".
                    If aPolizaNew(2, cnDiario).ToString = "" Then
                        If aPolizaNew(3, cnDiario).ToString <> "" Then
                            aPolizaNew(6, cnDiario) = "-1"
                            aPolizaNew(2, cnDiario) = grdPoliza.Rows(lFilaPoliza).Cells(sColHaber).Value
                        Else
                            aPolizaNew(2, cnDiario) = "0.00"
                        End If
                    End If
                    cnDiario += 1
                End If
            Else
                ' A non-special row becomes a tax row only when tax gathering is on, the row has
                ' an XML id, and that id matches the most recent kept entry. Rows before the first
                ' entry, or under a different id, are ignored.
                If sColCC <> "" Then
                    If boViaticosX_Cat = True AndAlso
                       cnDiario > 0 AndAlso
                       aPolizaNew(3, cnDiario - 1) = sColCC Then
                        ' The row must also be one of the tax candidates loaded at 91 or 116;
                        ' other accounts are dropped.
                        drCtaDet = dsCtasBanco.Tables("Catalogo_Cuentas").Rows.Find(lIdCta)
                        If drCtaDet IsNot Nothing Then
                            ReDim Preserve aViaticos(10, lFilaViaticos)

                            aViaticos(0, lFilaViaticos) = grdPoliza.Rows(lFilaPoliza).Cells(sColCuenta).Value
                            aViaticos(1, lFilaViaticos) = grdPoliza.Rows(lFilaPoliza).Cells("colConcepto").Value
                            ' The tax amount is read opposite the parent's amount: normally from
                            ' sColHaber, or from sColDebe when the parent is flagged "-1".
                            If aPolizaNew(6, cnDiario - 1) <> "-1" Then
                                aViaticos(2, lFilaViaticos) = grdPoliza.Rows(lFilaPoliza).Cells(sColHaber).Value
                            Else
                                aViaticos(2, lFilaViaticos) = grdPoliza.Rows(lFilaPoliza).Cells(sColDebe).Value
                            End If
                            aViaticos(3, lFilaViaticos) = sColCC

                            aViaticos(4, lFilaViaticos) = drCtaDet("CodAgrup")
                            aViaticos(5, lFilaViaticos) = drCtaDet("NumCta")
                            aViaticos(6, lFilaViaticos) = drCtaDet("NomCta")
                            aViaticos(7, lFilaViaticos) = ""
                            aViaticos(8, lFilaViaticos) = ""
                            aViaticos(9, lFilaViaticos) = ""
                            ' The parent index lets the refill place each tax row under its own
                            ' entry, even when two entries share an XML id such as "0".
                            aViaticos(10, lFilaViaticos) = cnDiario - 1

                            lFilaViaticos += 1
                        End If
                    End If

                End If
            End If

        Next

        dsCatCtas.Dispose()
        dsCtasBanco.Dispose()

        ' After the scan, dsCatCtas is reloaded with an empty filter; the bank account searches
        ' below read from this reload.
        If (pfrCC_DataSet2(dsCatCtas, "") = True) Then Return True

        Dim sViaNumCta As String
        Dim sViaNomCta As String

        ' Counterparts are resolved only when at least one tax row was gathered.
        If lFilaViaticos > 0 Then
            sViaNumCta = ""
            sViaNomCta = ""
            sSQL.Clear()
            ' Counterpart candidates are grouped 208.01/208.02 for income and 118.01 through
            ' 118.08 otherwise.
            If sTipoPoliza = "Ingreso" Then
                sSQL.Append("CodAgrup In('208.01', '208.02') AND Afectable = True")
            Else
                sSQL.Append("CodAgrup In('118.01', '118.02', '118.03', '118.04', '118.05', '118.06', '118.07', '118.08') AND Afectable = True")
            End If


            dsCtasBanco = New DataSet
            ' When a configured tax account exists, its counterpart IdCtaIvaPDT is looked up
            ' first. If that account is not found, both ids are zeroed, so the configured account
            ' falls back to the grouping-code mapping below.
            If IdCtaIva <> 0 Then
                If pfrCC_DataSet2(dsCtasBanco, "IdCta = " & IdCtaIvaPDT) = True Then Return True

                Dim drCtaBancoX As DataRow
                drCtaBancoX = dsCtasBanco.Tables("Catalogo_Cuentas").Rows.Find(IdCtaIvaPDT)
                If drCtaBancoX IsNot Nothing Then
                    sViaNumCta = drCtaBancoX("NumCta")
                    sViaNomCta = drCtaBancoX("NomCta")
                Else
                    IdCtaIva = 0
                    IdCtaIvaPDT = 0
                End If

                dsCtasBanco.Dispose()
                dsCtasBanco = New DataSet
            End If

            ' After this reload, the Select calls in the loop search only the counterpart
            ' candidates.
            If pfrCC_DataSet5(dsCtasBanco, sSQL.ToString) = True Then Return True

            For lFilaPoliza = 0 To lFilaViaticos - 1
                ' A tax row on the configured account takes the configured counterpart directly
                ' and skips the code mapping.
                If IdCtaIva <> 0 AndAlso IdCtaIva = aViaticos(0, lFilaPoliza) Then
                    aViaticos(7, lFilaPoliza) = IdCtaIvaPDT
                    aViaticos(8, lFilaPoliza) = sViaNumCta
                    aViaticos(9, lFilaPoliza) = sViaNomCta
                    Continue For
                End If

                sSQL.Clear()

                ' Maps a tax grouping code to its counterpart code, for example 113.02 to 118.02
                ' and 113.08 to 118.03. Any code not listed leaves the filter empty.
                Select Case aViaticos(4, lFilaPoliza)
                    Case "113.01" : sSQL.Append("CodAgrup = '118.01' AND Afectable = True")

                    Case "113.02" : sSQL.Append("CodAgrup = '118.02' AND Afectable = True")

                    Case "113.08" : sSQL.Append("CodAgrup = '118.03' AND Afectable = True")

                    Case "207.01" : sSQL.Append("CodAgrup = '208.01' AND Afectable = True")

                    Case "207.02" : sSQL.Append("CodAgrup = '208.02' AND Afectable = True")

                End Select

                drCtaBanco = dsCtasBanco.Tables("Catalogo_Cuentas").Select(sSQL.ToString)
                ' The length check keeps an empty filter, which Select treats as matching every
                ' row, from picking an arbitrary account. Otherwise the first match wins.
                If sSQL.Length > 0 AndAlso drCtaBanco IsNot Nothing AndAlso
                   drCtaBanco.Length > 0 Then
                    aViaticos(7, lFilaPoliza) = drCtaBanco(0)("IdCta")
                    aViaticos(8, lFilaPoliza) = drCtaBanco(0)("NumCta")
                    aViaticos(9, lFilaPoliza) = drCtaBanco(0)("NomCta")
                Else
                    ' Zero in column 7 means no counterpart, so the refill writes that counterpart
                    ' row without an account.
                    aViaticos(7, lFilaPoliza) = 0
                    aViaticos(8, lFilaPoliza) = 0
                    aViaticos(9, lFilaPoliza) = 0
                End If
            Next

            dsCtasBanco.Dispose()
        End If

        lFilaPoliza = 0
        aPolBancos = aCFDIs
        lFilaCFDI = iCFDI

        ' The array is trimmed to its used columns. With no kept entries the call aborts with a
        ' message naming customers for income and suppliers otherwise.
        If cnDiario > 0 Then
            ReDim Preserve aPolizaNew(6, cnDiario - 1)
        Else
            sSQL.Clear()
            sSQL.AppendFormat("No se localizaron {0} en la Póliza seleccionada",
                              If(sTipoPoliza = "Ingreso",
                              "Clientes", "Proveedores"))
            MsgBox(sSQL.ToString, vbCritical, "Póliza de Diario a Ingreso / Egreso")

            Return True
        End If

        ' No early return follows this point; the grid is rewritten from here on.
        iEstado = 2

        grdPoliza.Rows.Clear()

        grdPoliza.SelectionMode = DataGridViewSelectionMode.CellSelect
        grdPoliza.MultiSelect = False
        grdPoliza.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdPoliza.AllowUserToResizeColumns = True
        grdPoliza.AllowUserToResizeRows = False
        grdPoliza.RowHeadersDefaultCellStyle.SelectionBackColor = Drawing.Color.Empty
        grdPoliza.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdPoliza.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' The bank account is chosen in this order: the configured IdCta_Banco if it is afectable
        ' in the reloaded catalog; then the first afectable BAN or BAN.A account; then each
        ' BAN/BAN.A account or its first subaccount; then the same search over grouping codes
        ' 102.01, 102.02 and 102. IdCtaBanco stays 0 if all of these fail.
        IdCtaBanco = pfrEM_Campo("IdCta_Banco")

        If IdCtaBanco > 0 Then
            sSQL.Clear()
            sSQL.AppendFormat("IdCta = {0} AND Afectable = True", IdCtaBanco)
            drCtaBanco = dsCatCtas.Tables("Catalogo_Cuentas").Select(sSQL.ToString)
            If drCtaBanco IsNot Nothing AndAlso drCtaBanco.Length > 0 Then
                IdCtaBanco = drCtaBanco(0)("IdCta")
                sNumCtaBanco = drCtaBanco(0)("NumCta")
                sNomCtaBanco = drCtaBanco(0)("NomCta")
            Else
                IdCtaBanco = 0
            End If
        Else
            IdCtaBanco = 0
        End If

        If IdCtaBanco = 0 Then
            sSQL.Clear()
            sSQL.Append("CtaEspecial In('BAN', 'BAN.A') AND Afectable = True")
            drCtaBanco = dsCatCtas.Tables("Catalogo_Cuentas").Select(sSQL.ToString)
            If drCtaBanco IsNot Nothing AndAlso drCtaBanco.Length > 0 Then
                IdCtaBanco = drCtaBanco(0)("IdCta")
                sNumCtaBanco = drCtaBanco(0)("NumCta")
                sNomCtaBanco = drCtaBanco(0)("NomCta")
            End If

        End If

        ' Walks the BAN/BAN.A accounts in order and takes an afectable one, or else its first
        ' child by IdSubCtaDe. lFilaPoliza is reused here as a plain counter.
        If IdCtaBanco = 0 Then
            sSQL.Clear()
            sSQL.Append("CtaEspecial In('BAN', 'BAN.A')")
            drCtaBanco = dsCatCtas.Tables("Catalogo_Cuentas").Select(sSQL.ToString)
            If drCtaBanco IsNot Nothing AndAlso drCtaBanco.Length > 0 Then
                For lFilaPoliza = 0 To drCtaBanco.Length - 1
                    If CBool(drCtaBanco(lFilaPoliza)("Afectable")) = True Then
                        IdCtaBanco = drCtaBanco(lFilaPoliza)("IdCta")
                        sNumCtaBanco = drCtaBanco(lFilaPoliza)("NumCta")
                        sNomCtaBanco = drCtaBanco(lFilaPoliza)("NomCta")
                        Exit For
                    Else
                        sSQL.Clear()
                        sSQL.Append("IdSubCtaDe = ")
                        sSQL.Append(drCtaBanco(lFilaPoliza)("IdCta"))
                        Dim drCtasBan() As DataRow = dsCatCtas.Tables("Catalogo_Cuentas").Select(sSQL.ToString)
                        If drCtasBan IsNot Nothing AndAlso drCtasBan.Length > 0 Then
                            IdCtaBanco = drCtasBan(0)("IdCta")
                            sNumCtaBanco = drCtasBan(0)("NumCta")
                            sNomCtaBanco = drCtasBan(0)("NomCta")
                            Exit For
                        End If

                    End If
                Next
            End If
        End If

        ' Same two-step search, this time over the bank grouping codes.
        If IdCtaBanco = 0 Then
            sSQL.Clear()
            sSQL.Append("CodAgrup In('102.01', '102.02', '102')")
            drCtaBanco = dsCatCtas.Tables("Catalogo_Cuentas").Select(sSQL.ToString)
            If drCtaBanco IsNot Nothing AndAlso drCtaBanco.Length > 0 Then
                For lFilaPoliza = 0 To drCtaBanco.Length - 1
                    If CBool(drCtaBanco(lFilaPoliza)("Afectable")) = True Then
                        IdCtaBanco = drCtaBanco(lFilaPoliza)("IdCta")
                        sNumCtaBanco = drCtaBanco(lFilaPoliza)("NumCta")
                        sNomCtaBanco = drCtaBanco(lFilaPoliza)("NomCta")
                        Exit For
                    Else
                        sSQL.Clear()
                        sSQL.AppendFormat("IdSubCtaDe = {0}", drCtaBanco(lFilaPoliza)("IdCta"))

                        Dim drCtasBan() As DataRow = dsCatCtas.Tables("Catalogo_Cuentas").Select(sSQL.ToString)
                        If drCtasBan IsNot Nothing AndAlso drCtasBan.Length > 0 Then
                            IdCtaBanco = drCtasBan(0)("IdCta")
                            sNumCtaBanco = drCtasBan(0)("NumCta")
                            sNomCtaBanco = drCtasBan(0)("NomCta")
                            Exit For
                        End If
                    End If
                Next

            End If

        End If

        Dim boMovimientoPorBanco As Boolean
        ' iTipoBancos 2 forces one bank row per entry and 1 forces a single bank row. Any other
        ' value defers to EM_Pol_BxM, where anything but "1mov" means one row per entry.
        If iTipoBancos = 1 Or iTipoBancos = 2 Then
            boMovimientoPorBanco = iTipoBancos = 2
        Else
            boMovimientoPorBanco = (pfrEM_Config("EM_Pol_BxM") <> "1mov")
        End If

        ' Exact row count: one per entry, two per tax row, plus one bank row per entry or one in
        ' total. Example: 3 entries and 2 tax rows give 3 + 4 + 3 = 10, or 3 + 4 + 1 = 8 with a
        ' single bank row. The rows are added up front because the writes below index into
        ' existing rows.
        lFilaPoliza = cnDiario + (lFilaViaticos * 2) + If(boMovimientoPorBanco, cnDiario, 1)

        Dim iSangria As Long = 0
        Dim vgTipoDatoCuentasNum As Type
        grdPoliza.Rows.Clear()
        For iSangria = 0 To lFilaPoliza - 1
            grdPoliza.Rows.Add()
        Next

        vgTipoDatoCuentasNum = Nothing
        iSangria = 0
        Dim vgTotalSaldoCuentas As Double = 0
        ' iSangria is the next grid row to write and advances once for every row written.
        For lFilaPoliza = 0 To cnDiario - 1

            If aPolizaNew(2, lFilaPoliza).ToString = "" Then aPolizaNew(2, lFilaPoliza) = "0.00"
            grdPoliza.Rows(CInt(iSangria)).Cells("colIdMovPol").Value = 0
            grdPoliza.Rows(CInt(iSangria)).Cells("colIdXML").Value = aPolizaNew(3, lFilaPoliza)
            grdPoliza.Rows(CInt(iSangria)).Cells(sColCuenta).Value = aPolizaNew(0, lFilaPoliza)
            If boNumCtaTxt Then
                grdPoliza.Rows(CInt(iSangria)).Cells("colNumCuenta").Value = aPolizaNew(4, lFilaPoliza)
                grdPoliza.Rows(CInt(iSangria)).Cells("colNomCuenta").Value = aPolizaNew(5, lFilaPoliza)
            Else
                grdPoliza.Rows(CInt(iSangria)).Cells("colNomCuenta").Value = aPolizaNew(0, lFilaPoliza)
            End If
            grdPoliza.Rows(CInt(iSangria)).Cells("colConcepto").Value = aPolizaNew(1, lFilaPoliza)
            ' A normal entry goes on sColHaber, which is the credit column for income and the
            ' debit column for expense. A "-1" entry goes on the other side.
            If aPolizaNew(6, lFilaPoliza) <> "-1" Then
                grdPoliza.Rows(CInt(iSangria)).Cells(sColDebe).Value = ""
                grdPoliza.Rows(CInt(iSangria)).Cells(sColHaber).Value = aPolizaNew(2, lFilaPoliza)
            Else
                grdPoliza.Rows(CInt(iSangria)).Cells(sColHaber).Value = ""
                grdPoliza.Rows(CInt(iSangria)).Cells(sColDebe).Value = aPolizaNew(2, lFilaPoliza)
            End If
            ' Captures the runtime type of the first account value written. It is used with
            ' Convert.ChangeType to match later account ids when boNumCtaTxt is False.
            If vgTipoDatoCuentasNum Is Nothing Then vgTipoDatoCuentasNum = grdPoliza.Rows(CInt(iSangria)).Cells(sColCuenta).Value.GetType

            ' The total is signed: normal entries add and "-1" entries subtract, with string
            ' amounts converted to Double implicitly. Example: 100 plus a "-1" entry of 30 leaves
            ' 70 for the single bank row.
            If aPolizaNew(6, lFilaPoliza) <> "-1" Then
                vgTotalSaldoCuentas += aPolizaNew(2, lFilaPoliza)
            Else
                vgTotalSaldoCuentas -= aPolizaNew(2, lFilaPoliza)
            End If

            iSangria += 1

            For iViatico As Integer = 0 To lFilaViaticos - 1
                ' Both the XML id and the parent index must match, so each tax row is written
                ' under exactly one entry.
                If aViaticos(3, iViatico) = aPolizaNew(3, lFilaPoliza) AndAlso aViaticos(10, iViatico) = lFilaPoliza Then
                    If aViaticos(2, iViatico).ToString = "" Then aViaticos(2, iViatico) = "0.00"
                    grdPoliza.Rows(CInt(iSangria)).Cells("colIdMovPol").Value = 0
                    grdPoliza.Rows(CInt(iSangria)).Cells("colIdXML").Value = aViaticos(3, iViatico)

                    If boNumCtaTxt Then
                        grdPoliza.Rows(CInt(iSangria)).Cells(sColCuenta).Value = aViaticos(0, iViatico)
                        grdPoliza.Rows(CInt(iSangria)).Cells("colNumCuenta").Value = aViaticos(5, iViatico)
                        grdPoliza.Rows(CInt(iSangria)).Cells("colNomCuenta").Value = aViaticos(6, iViatico)
                    Else
                        grdPoliza.Rows(CInt(iSangria)).Cells("colNumCuenta").Value = Convert.ChangeType(aViaticos(0, iViatico), vgTipoDatoCuentasNum)
                        grdPoliza.Rows(CInt(iSangria)).Cells("colNomCuenta").Value = Convert.ChangeType(aViaticos(0, iViatico), vgTipoDatoCuentasNum)
                    End If

                    grdPoliza.Rows(CInt(iSangria)).Cells("colConcepto").Value = aViaticos(1, iViatico)
                    If aPolizaNew(6, lFilaPoliza) <> "-1" Then
                        ' Each tax amount appears twice. It goes first on the tax account,
                        ' opposite the entry's side, and then on its counterpart, on the entry's
                        ' side, so the pair nets to zero.
                        grdPoliza.Rows(CInt(iSangria)).Cells(sColDebe).Value = aViaticos(2, iViatico)
                        grdPoliza.Rows(CInt(iSangria)).Cells(sColHaber).Value = ""
                    Else
                        grdPoliza.Rows(CInt(iSangria)).Cells(sColHaber).Value = aViaticos(2, iViatico)
                        grdPoliza.Rows(CInt(iSangria)).Cells(sColDebe).Value = ""
                    End If
                    iSangria += 1

                    grdPoliza.Rows(CInt(iSangria)).Cells("colIdMovPol").Value = 0
                    grdPoliza.Rows(CInt(iSangria)).Cells("colIdXML").Value = aViaticos(3, iViatico)

                    ' When no counterpart was found, the second row keeps only the group id,
                    ' concept and amount, and its account cells stay empty.
                    If aViaticos(7, iViatico) > 0 Then
                        If boNumCtaTxt Then
                            grdPoliza.Rows(CInt(iSangria)).Cells(sColCuenta).Value = aViaticos(7, iViatico)
                            grdPoliza.Rows(CInt(iSangria)).Cells("colNumCuenta").Value = aViaticos(8, iViatico)
                            grdPoliza.Rows(CInt(iSangria)).Cells("colNomCuenta").Value = aViaticos(9, iViatico)
                        Else
                            grdPoliza.Rows(CInt(iSangria)).Cells("colNumCuenta").Value = Convert.ChangeType(aViaticos(7, iViatico), vgTipoDatoCuentasNum)
                            grdPoliza.Rows(CInt(iSangria)).Cells("colNomCuenta").Value = Convert.ChangeType(aViaticos(7, iViatico), vgTipoDatoCuentasNum)
                        End If
                    End If
                    grdPoliza.Rows(CInt(iSangria)).Cells("colConcepto").Value = aViaticos(1, iViatico)
                    If aPolizaNew(6, lFilaPoliza) <> "-1" Then
                        grdPoliza.Rows(CInt(iSangria)).Cells(sColDebe).Value = ""
                        grdPoliza.Rows(CInt(iSangria)).Cells(sColHaber).Value = aViaticos(2, iViatico)
                    Else
                        grdPoliza.Rows(CInt(iSangria)).Cells(sColHaber).Value = ""
                        grdPoliza.Rows(CInt(iSangria)).Cells(sColDebe).Value = aViaticos(2, iViatico)
                    End If

                    iSangria += 1
                End If
            Next

            ' The per-entry bank row repeats the entry's XML id, concept and amount on the
            ' opposite side, so each entry balances against the bank.
            If boMovimientoPorBanco Then
                grdPoliza.Rows(CInt(iSangria)).Cells("colIdMovPol").Value = 0
                grdPoliza.Rows(CInt(iSangria)).Cells("colIdXML").Value = aPolizaNew(3, lFilaPoliza)
                If IdCtaBanco > 0 Then
                    If boNumCtaTxt Then
                        grdPoliza.Rows(CInt(iSangria)).Cells(sColCuenta).Value = IdCtaBanco
                        grdPoliza.Rows(CInt(iSangria)).Cells("colNumCuenta").Value = sNumCtaBanco
                        grdPoliza.Rows(CInt(iSangria)).Cells("colNomCuenta").Value = sNomCtaBanco
                    Else
                        grdPoliza.Rows(CInt(iSangria)).Cells("colNumCuenta").Value = Convert.ChangeType(IdCtaBanco, vgTipoDatoCuentasNum)
                        grdPoliza.Rows(CInt(iSangria)).Cells("colNomCuenta").Value = Convert.ChangeType(IdCtaBanco, vgTipoDatoCuentasNum)
                    End If
                End If
                grdPoliza.Rows(CInt(iSangria)).Cells("colConcepto").Value = aPolizaNew(1, lFilaPoliza)
                If aPolizaNew(6, lFilaPoliza) <> "-1" Then
                    grdPoliza.Rows(CInt(iSangria)).Cells(sColDebe).Value = aPolizaNew(2, lFilaPoliza)
                    grdPoliza.Rows(CInt(iSangria)).Cells(sColHaber).Value = ""
                Else
                    grdPoliza.Rows(CInt(iSangria)).Cells(sColHaber).Value = aPolizaNew(2, lFilaPoliza)
                    grdPoliza.Rows(CInt(iSangria)).Cells(sColDebe).Value = ""
                End If
                iSangria += 1
            End If

        Next

        ' With at least one entry the type was already set at 413; otherwise this falls back to
        ' the column's declared value type.
        If vgTipoDatoCuentasNum Is Nothing Then vgTipoDatoCuentasNum = grdPoliza.Rows(CInt(iSangria)).Cells(sColCuenta).ValueType

        ' The single bank row takes the first entry's XML id and concept and puts the signed total
        ' on sColDebe, opposite normal entries. That is colDebe for income and colHaber for
        ' expense.
        If Not boMovimientoPorBanco Then
            grdPoliza.Rows(CInt(iSangria)).Cells("colIdMovPol").Value = 0
            grdPoliza.Rows(CInt(iSangria)).Cells("colIdXML").Value = aPolizaNew(3, 0)
            If IdCtaBanco > 0 Then
                If boNumCtaTxt Then
                    grdPoliza.Rows(CInt(iSangria)).Cells(sColCuenta).Value = IdCtaBanco
                    grdPoliza.Rows(CInt(iSangria)).Cells("colNumCuenta").Value = sNumCtaBanco
                    grdPoliza.Rows(CInt(iSangria)).Cells("colNomCuenta").Value = sNomCtaBanco
                Else
                    grdPoliza.Rows(CInt(iSangria)).Cells("colNumCuenta").Value = Convert.ChangeType(IdCtaBanco, vgTipoDatoCuentasNum)
                    grdPoliza.Rows(CInt(iSangria)).Cells("colNomCuenta").Value = Convert.ChangeType(IdCtaBanco, vgTipoDatoCuentasNum)
                End If
            End If
            grdPoliza.Rows(CInt(iSangria)).Cells("colConcepto").Value = aPolizaNew(1, 0)
            grdPoliza.Rows(CInt(iSangria)).Cells(sColDebe).Value = vgTotalSaldoCuentas
            grdPoliza.Rows(CInt(iSangria)).Cells(sColHaber).Value = ""
            iSangria += 1
        End If

        aPolizaNew = Nothing
        aPolBancos = Nothing

        ' False tells the caller the grid now holds the converted voucher.
        Return False

    End Function
End Module

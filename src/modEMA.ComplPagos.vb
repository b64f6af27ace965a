' Keeps the stored payment rows of one entry in Poliza_Complemento_Pago in step with an in-memory
' array, reads them back into that array, and maps a date to the first month of its reporting
' period. Both data functions go through the shared connection cnnEMA and follow the same
' convention: they return False on success, and on any error they show a message box and return
' True. The save function works on a keyed DataSet, pushing each change to the database with its
' own Update call. The period function reads and may rewrite the shared AP_Ejercicio_PerTipo
' setting.
Imports System.Data.OleDb

Partial Module modEMA

    ''' <summary>
    ''' Syncs the stored payment rows of one journal entry with aPagos(0..iPagos): rows no entry
    ''' carries are deleted (all of them when iPagos is -1, an empty list), changed rows are
    ''' rewritten, and entries with IdCompl &lt;= 0 and a nonzero IdCtaBan are inserted. ByRef
    ''' because IdCompl is rewritten here.
    ''' </summary>
    Public Function pfrPol_Compl_Pagos_Guardar(ByRef aPagos() As Pol_Compl_Pagos, ByVal iPagos As Integer, ByVal IdPolizaAct As Long) As Boolean
        ' Any failure below jumps to ErrHand, so callers see True for an error and False for
        ' success.
        On Error GoTo ErrHand
        Dim strSql As String
        strSql = "Select Poliza_Complemento_Pago.* FROM Poliza_Complemento_Pago"
        strSql = strSql & " WHERE (Poliza_Complemento_Pago.IdPoliza = " & IdPolizaAct & ")"
        Dim cmd As New OleDbDataAdapter(strSql, cnnEMA)
        ' AddWithKey loads the table's primary key, which Rows.Find needs later at the delete and
        ' reset steps.
        cmd.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds As New DataSet
        cmd.Fill(ds, "Poliza_Complemento_Pago")

        ' aEliminar collects the IdMov of stored rows that matched an entry, as strings for Join.
        ' iElimina starts at -1, so the first ReDim Preserve overwrites the initial slot.
        Dim aEliminar() As String = New String(0) {}
        Dim aEliminaId() As Long = New Long() {0}
        Dim iElimina As Integer = -1, iElimId As Integer = -1
        Dim dr As DataRow
        Dim i As Int64, x As Integer, x1 As Int32
        If ds.Tables("Poliza_Complemento_Pago").Rows.Count > 0 Then
            For Each dr In ds.Tables("Poliza_Complemento_Pago").Rows
                i = -1
                For x = 0 To iPagos
                    ' An entry matches a stored row when its IdCompl equals that row's IdMov. A
                    ' row that no entry matches is queued in aEliminaId for deletion.
                    If aPagos(x).IdCompl = dr("IdMov") Then
                        i = x
                        Exit For
                    End If
                Next
                If i = -1 Then
                    iElimId += 1
                    ReDim Preserve aEliminaId(iElimId)
                    aEliminaId(iElimId) = dr("IdMov")
                Else
                    If dr("TipoCompl") <> aPagos(i).TipoCompl Or dr("MetodoPago") <> aPagos(i).TipoFormaPago Or dr("NumDoc") <> aPagos(i).NumDoc Or dr("RFC") <> aPagos(i).RFC Or dr("Benef") <> aPagos(i).Nombre Or dr("Fecha") <> aPagos(i).Fecha Or dr("MontoTotal") <> aPagos(i).Monto Or dr("Moneda") <> aPagos(i).Moneda Or dr("TipCamb") <> aPagos(i).TipoCmbio Or dr("BanEmisNal") <> aPagos(i).BanEmisNal Or dr("BanEmisExt") <> aPagos(i).BanEmisExt Or dr("CtaOri") <> aPagos(i).CtaOri Or dr("BancoDestNal") <> aPagos(i).BancoDestNal Or dr("BancoDestExt") <> aPagos(i).BancoDestExt Or dr("CtaDest") <> aPagos(i).CtaDest Then
                        ' Creating the builder on the adapter lets cmd.Update generate the UPDATE,
                        ' DELETE and INSERT commands; the variable itself is not used.
                        Dim cb = New OleDbCommandBuilder(cmd)
                        dr.BeginEdit()
                        dr("TipoCompl") = aPagos(i).TipoCompl
                        dr("MetodoPago") = aPagos(i).TipoFormaPago
                        dr("NumDoc") = aPagos(i).NumDoc
                        dr("RFC") = aPagos(i).RFC
                        dr("Benef") = aPagos(i).Nombre
                        dr("Fecha") = aPagos(i).Fecha
                        dr("MontoTotal") = aPagos(i).Monto
                        dr("Moneda") = aPagos(i).Moneda
                        dr("TipCamb") = aPagos(i).TipoCmbio
                        dr("BanEmisNal") = aPagos(i).BanEmisNal
                        dr("BanEmisExt") = aPagos(i).BanEmisExt
                        dr("CtaOri") = aPagos(i).CtaOri
                        dr("BancoDestNal") = aPagos(i).BancoDestNal
                        dr("BancoDestExt") = aPagos(i).BancoDestExt
                        dr("CtaDest") = aPagos(i).CtaDest
                        dr.EndEdit()
                        ' Each change is sent at once, and AcceptChanges resets row states so the
                        ' next Update does not resend it.
                        cmd.Update(ds, "Poliza_Complemento_Pago")
                        ds.AcceptChanges()
                    End If
                End If
                If i <> -1 Then
                    iElimina += 1
                    ReDim Preserve aEliminar(iElimina)
                    aEliminar(iElimina) = dr("IdMov")
                End If
            Next
            ' Deletion waits until the For Each has finished, so the row collection is not altered
            ' while it is being enumerated.
            For x = 0 To iElimId
                Dim cb = New OleDbCommandBuilder(cmd)
                dr = ds.Tables("Poliza_Complemento_Pago").Rows.Find(aEliminaId(x))
                If Not dr Is Nothing Then
                    dr.Delete()
                    cmd.Update(ds, "Poliza_Complemento_Pago")
                    ds.AcceptChanges()
                End If
            Next

            ' Within this block, an entry whose IdCompl no longer finds a row, such as a deleted
            ' id, is reset to 0 so the insert loop treats it as new.
            For x = 0 To iPagos
                dr = ds.Tables("Poliza_Complemento_Pago").Rows.Find(aPagos(x).IdCompl)
                If dr Is Nothing Then
                    aPagos(x).IdCompl = 0
                End If
            Next
        End If

        For x1 = 0 To iPagos
            ' Only entries with no stored id and a nonzero IdCtaBan are inserted. Entries loaded
            ' by pfrPol_Compl_Pagos_Consulta carry -1 in the second constructor argument.
            If aPagos(x1).IdCompl <= 0& And aPagos(x1).IdCtaBan <> 0& Then
                Dim cb = New OleDbCommandBuilder(cmd)
                dr = ds.Tables("Poliza_Complemento_Pago").NewRow()
                dr.BeginEdit()
                dr("IdPoliza") = IdPolizaAct
                dr("TipoCompl") = aPagos(x1).TipoCompl
                dr("MetodoPago") = aPagos(x1).TipoFormaPago
                dr("NumDoc") = aPagos(x1).NumDoc
                dr("RFC") = aPagos(x1).RFC
                dr("Benef") = aPagos(x1).Nombre
                dr("Fecha") = aPagos(x1).Fecha
                dr("MontoTotal") = aPagos(x1).Monto
                dr("Moneda") = aPagos(x1).Moneda
                dr("TipCamb") = aPagos(x1).TipoCmbio
                dr("BanEmisNal") = aPagos(x1).BanEmisNal
                dr("BanEmisExt") = aPagos(x1).BanEmisExt
                dr("CtaOri") = aPagos(x1).CtaOri
                dr("BancoDestNal") = aPagos(x1).BancoDestNal
                dr("BancoDestExt") = aPagos(x1).BancoDestExt
                dr("CtaDest") = aPagos(x1).CtaDest
                dr.EndEdit()
                ds.Tables("Poliza_Complemento_Pago").Rows.Add(dr)
                cmd.Update(ds, "Poliza_Complemento_Pago")
                ds.AcceptChanges()

                '   Actualizar el DataSet
                ds.Dispose()
                cmd.Dispose()

                strSql = "Select Poliza_Complemento_Pago.* FROM Poliza_Complemento_Pago"
                strSql = strSql & " WHERE (Poliza_Complemento_Pago.IdPoliza = " & IdPolizaAct & ")"
                cmd = New OleDbDataAdapter(strSql, cnnEMA)
                cmd.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ds = New DataSet
                cmd.Fill(ds, "Poliza_Complemento_Pago")

                ' Buscar existente
                strSql = "IdPoliza = " & IdPolizaAct & " And TipoCompl = '" & aPagos(x1).TipoCompl & "'"
                ' The exclusion clause is added only when at least one id has been collected.
                If iElimina >= 0 Then
                    strSql = strSql & " AND IdMov <> " & Join(aEliminar, " AND IdMov <> ")
                End If
                Dim drC As DataRow() = ds.Tables("Poliza_Complemento_Pago").Select(strSql)
                If Not drC Is Nothing AndAlso drC.Length > 0 Then
                    ' The found id is recorded in two places. Adding it to aEliminar excludes it
                    ' from later searches in this loop, and writing it to the entry's IdCompl
                    ' means the next save sees it as existing.
                    iElimina += 1
                    ReDim Preserve aEliminar(iElimina)
                    aEliminar(iElimina) = drC(0)("IdMov")
                    aPagos(x1).IdCompl = drC(0)("IdMov")
                End If
            End If
        Next

        dr = Nothing
        ds.Dispose()
        cmd.Dispose()

        ds = Nothing : cmd = Nothing
        Return False

ErrHand:
        MsgBox("Error al guardar los pagos relacionados con la póliza" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Information, "Complementos de Pólizas")
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Loads every payment row of IdPolizaAct into aPagos, with IdMov as IdCompl, and sets iPagos
    ''' to the last index, or -1 when there are none.
    ''' </summary>
    Public Function pfrPol_Compl_Pagos_Consulta(ByRef aPagos() As Pol_Compl_Pagos, ByRef iPagos As Integer, ByVal IdPolizaAct As Long) As Boolean
        On Error GoTo ErrHand
        Dim strSql As String
        '   Actualizar las cadenas nulas
        strSql = "UPDATE Poliza_Complemento_Pago SET BanEmisNal = '' WHERE (IsNull(BanEmisNal))"
        Dim cmd As New OleDbCommand(strSql, cnnEMA)
        cmd.ExecuteNonQuery()

        strSql = "UPDATE Poliza_Complemento_Pago SET BanEmisExt = '' WHERE (IsNull(BanEmisExt))"
        cmd = New OleDbCommand(strSql, cnnEMA)
        cmd.ExecuteNonQuery()

        strSql = "UPDATE Poliza_Complemento_Pago SET CtaOri = '' WHERE (IsNull(CtaOri))"
        cmd = New OleDbCommand(strSql, cnnEMA)
        cmd.ExecuteNonQuery()

        strSql = "UPDATE Poliza_Complemento_Pago SET BancoDestNal = '' WHERE (IsNull(BancoDestNal))"
        cmd = New OleDbCommand(strSql, cnnEMA)
        cmd.ExecuteNonQuery()

        strSql = "UPDATE Poliza_Complemento_Pago SET BancoDestExt = '' WHERE (IsNull(BancoDestExt))"
        cmd = New OleDbCommand(strSql, cnnEMA)
        cmd.ExecuteNonQuery()

        strSql = "UPDATE Poliza_Complemento_Pago SET CtaDest = '' WHERE (IsNull(CtaDest))"
        cmd = New OleDbCommand(strSql, cnnEMA)
        cmd.ExecuteNonQuery()

        strSql = "UPDATE Poliza_Complemento_Pago SET MetodoPago = '' WHERE (IsNull(MetodoPago))"
        cmd = New OleDbCommand(strSql, cnnEMA)
        cmd.ExecuteNonQuery()

        strSql = "SELECT Poliza_Complemento_Pago.* FROM Poliza_Complemento_Pago"
        strSql = strSql & " WHERE (Poliza_Complemento_Pago.IdPoliza = " & IdPolizaAct & ")"
        Dim da As New OleDbDataAdapter(strSql, cnnEMA)
        da.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds As New DataSet
        da.Fill(ds, "Poliza_Complemento_Pago")

        Dim dr As DataRow
        ' aPagos always keeps at least one slot. Callers must use iPagos, not the array length, to
        ' know how many entries are valid.
        iPagos = -1 : ReDim aPagos(0)
        If ds.Tables("Poliza_Complemento_Pago").Rows.Count > 0 Then
            For Each dr In ds.Tables("Poliza_Complemento_Pago").Rows
                iPagos += 1 : ReDim Preserve aPagos(iPagos)
                ' A null TipoCompl is replaced with "TR" in the in-memory row only; the database
                ' is not changed.
                If IsDBNull(dr("TipoCompl")) Then dr("TipoCompl") = "TR"
                aPagos(iPagos) = New Pol_Compl_Pagos(dr("IdMov"), -1&, dr("TipoCompl"), dr("MetodoPago"), dr("NumDoc"), dr("RFC"), dr("Benef"), CDate(dr("Fecha")), dr("MontoTotal"), dr("Moneda"), dr("TipCamb"), dr("BanEmisNal"), dr("BanEmisExt"), dr("CtaOri"), dr("BancoDestNal"), dr("BancoDestExt"), dr("CtaDest"))
            Next
        End If
        dr = Nothing
        ds.Dispose()
        da.Dispose()

        ds = Nothing : da = Nothing
        Return False

ErrHand:
        MsgBox("Error al consultar los pagos relacionados con la póliza" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Information, "Complementos de Pólizas")
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Returns the month that starts the period containing fPeriodo's month, grouping months by
    ''' AP_Ejercicio_PerTipo.
    ''' </summary>
    Public Function pfrPol_Periodo(ByVal fPeriodo As Date) As Integer
        Dim iPer As Integer = fPeriodo.Month

        ' The shared setting is normalised in place. Negative values, and values above 6 other
        ' than 12, become 0, which leaves the month unchanged. A value of 5 passes this check but
        ' matches no case below, so the month is also returned unchanged.
        If AP_Ejercicio_PerTipo < 0 Then
            AP_Ejercicio_PerTipo = 0
        ElseIf AP_Ejercicio_PerTipo > 6 And Not AP_Ejercicio_PerTipo = 12 Then
            AP_Ejercicio_PerTipo = 0
        End If

        If iPer < 1 Or iPer > 12 Then
            If AP_Ejercicio = Now.Year Then
                If Now.Month = 1 Or Now.Day > 15 Then
                    iPer = fPeriodo.Month
                Else
                    iPer = fPeriodo.Month - 1
                End If
            Else
                If AP_Ejercicio > fPeriodo.Year Then
                    iPer = 12
                Else
                    iPer = 1
                End If
            End If
        End If

        Select Case AP_Ejercicio_PerTipo
            Case 0, 1
            Case 2
                If iPer Mod 2 <> 1 Then iPer = iPer - 1
            Case 3
                ' Quarters start at months 1, 4, 7 and 10. For month 8, (8 - 1) Mod 3 = 1, so the
                ' result is 7.
                If iPer Mod 3 <> 1 Then iPer = iPer - ((iPer - 1) Mod 3)
            Case 4
                ' Four-month groups start at months 1, 5 and 9. For month 8, (8 - 1) Mod 4 = 3, so
                ' the result is 5.
                If iPer Mod 4 <> 1 Then iPer = iPer - ((iPer - 1) Mod 4)
            Case 6
                ' Half-years start at months 1 and 7. For month 8, (8 - 1) Mod 6 = 1, so the
                ' result is 7.
                If iPer Mod 6 <> 1 Then iPer = iPer - ((iPer - 1) Mod 6)
            Case 12
                ' An annual period always starts at month 1.
                If iPer <> 1 Then iPer = 1
        End Select

        Return iPer
    End Function

End Module

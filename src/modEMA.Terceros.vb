Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Partial Module modEMA

    ''' <summary>
    ''' Rebuilds SAT_Operaciones_Terceros from the pólizas (frmOpT_Listado) and then the monthly
    ''' totals per account in SAT_Operaciones_Terceros_Acum (frmOpT_Exporta). The detail is rebuilt
    ''' when EM_Config "OpT_Calc" is not "0" (never built, or "Recargar" asked for it); rows edited
    ''' by hand (ModManual) are kept. Each charge to a third-party account (IdTipoProv AC/PE/PG/PN)
    ''' is one operation: the VAT of the póliza charged to the VAT-paid account (Empresa
    ''' IdCta_CP_IVA_AP) is shared among its third-party charges by amount, the rate (16 %, 8 % or
    ''' 0 %) follows from VAT/base, and credits to the withheld-VAT account (CodAgrup 216.10) are
    ''' shared the same way. Returns False on success, True after a message.
    ''' </summary>
    Public Function pfrSAT_OpTerceros_Crea() As Boolean
        Dim sMsg As String = "Error al generar las Operaciones con Terceros"
        Try
            ' When the flag is already "0" the detail step is skipped, and only the monthly totals
            ' below are rebuilt from the rows already stored.
            If pfrEM_Config("OpT_Calc") <> "0" Then
                Dim lIVA_AP As Long = 0, lIVA_Ret As Long = 0
                Dim dsC As New DataSet
                Dim adC As New OleDbDataAdapter("SELECT IdCta_CP_IVA_AP FROM Empresa", cnnEMA)
                adC.Fill(dsC, "Empresa")
                ' lIVA_AP stays 0 when Empresa has no row or the column is null.
                If dsC.Tables("Empresa").Rows.Count > 0 AndAlso Not IsDBNull(dsC.Tables("Empresa").Rows(0)(0)) Then lIVA_AP = dsC.Tables("Empresa").Rows(0)(0)
                adC = New OleDbDataAdapter("SELECT IdCta FROM Catalogo_Cuentas WHERE (CodAgrup = '216.10' AND Afectable = True)", cnnEMA)
                adC.Fill(dsC, "Ret")
                If dsC.Tables("Ret").Rows.Count > 0 Then lIVA_Ret = dsC.Tables("Ret").Rows(0)(0)

                ' Every movement of each dated póliza in months 1 to 12 is read, not just
                ' third-party ones, so the VAT and withheld-VAT lines of the same póliza are
                ' available when its charges are split.
                Dim sSQL As String = "SELECT Poliza_Movimiento.IdMovPoliza, Poliza_Movimiento.IdPoliza, Poliza_Movimiento.IdCta, Poliza_Movimiento.Debe, Poliza_Movimiento.Haber," &
                    " Poliza.FechaPoliza, Poliza.Mes, Catalogo_Cuentas.IdTipoProv, Catalogo_Cuentas.GastoCombustible" &
                    " FROM (Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza)" &
                    " INNER JOIN Catalogo_Cuentas ON Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta" &
                    " WHERE (Poliza.FechaRegistro > #1/1/1900# AND Poliza.Mes Between 1 And 12) ORDER BY Poliza_Movimiento.IdPoliza"
                Dim dsM As New DataSet
                Dim adM As New OleDbDataAdapter(sSQL, cnnEMA)
                adM.Fill(dsM, "Mov")

                ' Deleting first means the rows read back next are exactly the kept manual ones,
                ' so lstManual lists the movements that must not get a second, generated row.
                Dim cmd As New OleDbCommand("DELETE * FROM SAT_Operaciones_Terceros WHERE (ModManual <> -1 OR ModManual Is Null)", cnnEMA)
                cmd.ExecuteNonQuery()
                Dim dsH As New DataSet
                Dim adH As New OleDbDataAdapter("SELECT IdMovPoliza FROM SAT_Operaciones_Terceros", cnnEMA)
                adH.Fill(dsH, "Man")
                Dim lstManual As New List(Of Long)
                For Each dr As DataRow In dsH.Tables("Man").Rows
                    lstManual.Add(CLng(dr(0)))
                Next

                Dim aRows() As DataRow = dsM.Tables("Mov").Select("", "IdPoliza")
                ' Each distinct IdPoliza is processed once, and its movements are then filtered
                ' again from the full table.
                For Each lIdPol As Long In aRows.Select(Function(r) CLng(r("IdPoliza"))).Distinct()
                    Dim aPol() As DataRow = dsM.Tables("Mov").Select("IdPoliza = " & lIdPol)
                    ' A movement counts as a third-party charge only when its provider type is two
                    ' characters found in the list and its Debe is positive.
                    Dim aTer() As DataRow = aPol.Where(Function(r) Not IsDBNull(r("IdTipoProv")) AndAlso CStr(r("IdTipoProv")).Length = 2 AndAlso "AC|PE|PG|PN".Contains(CStr(r("IdTipoProv"))) AndAlso CDbl(r("Debe")) > 0).ToArray
                    If aTer.Length = 0 Then Continue For
                    ' Net debit on the VAT-paid account: Debe minus Haber over that póliza's
                    ' lines.
                    Dim dIVA As Double = aPol.Where(Function(r) CLng(r("IdCta")) = lIVA_AP).Sum(Function(r) CDbl(r("Debe")) - CDbl(r("Haber")))
                    ' Net credit on the withheld-VAT account, Haber minus Debe, or 0 when no such
                    ' account exists.
                    Dim dRet As Double = If(lIVA_Ret = 0, 0, aPol.Where(Function(r) CLng(r("IdCta")) = lIVA_Ret).Sum(Function(r) CDbl(r("Haber")) - CDbl(r("Debe"))))
                    ' dTotal is positive because aTer is non-empty and each Debe is above 0, so
                    ' each dParte below lies between 0 and 1.
                    Dim dTotal As Double = aTer.Sum(Function(r) CDbl(r("Debe")))
                    For Each dr As DataRow In aTer
                        ' A manual movement is skipped but its amount stays in dTotal, so its
                        ' share of VAT is not passed on to the other charges.
                        If lstManual.Contains(CLng(dr("IdMovPoliza"))) Then Continue For
                        ' Example: one charge of 1160 with VAT 160 and no withholding gives dParte
                        ' 1, dIVA_Mov 160, dBase 1160 − 160 = 1000 and dTasa 0.16.
                        Dim dParte As Double = CDbl(dr("Debe")) / dTotal
                        Dim dIVA_Mov As Double = Math.Round(dIVA * dParte, 2)
                        Dim dBase As Double = Math.Round(CDbl(dr("Debe")) - dIVA_Mov + dRet * dParte, 2)
                        ' A zero base gives rate 0, which avoids dividing by zero and files the
                        ' row under the 0 % bucket.
                        Dim dTasa As Double = If(dBase = 0, 0, Math.Round(dIVA_Mov / dBase, 2))
                        ' OleDb binds "?" placeholders by position, so the AddWithValue calls
                        ' below must stay in the column order; the literal values fix the
                        ' remaining columns, with OpTerceros and Verificado set to -1 and
                        ' ModManual to 0.
                        cmd = New OleDbCommand("INSERT INTO SAT_Operaciones_Terceros (IdPoliza, IdMovPoliza, IdCta, Fecha, Mes, ImporteSIVA, IVA_Total," &
                            " IVA_16_Importe, IVA_8_Importe, IVA_0_Importe, IVA_Exento_Importe, IVA_NoDeducible, IVA16_NoDeducible, IVA8_NoDeducible," &
                            " IVA_Porc_NoDeducible, IVA_Retenido, Importacion, EsCombustible, OpTerceros, ModManual, Verificado)" &
                            " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, 0, 0, 0, 0, 0, ?, 0, ?, -1, 0, -1)", cnnEMA)
                        cmd.Parameters.AddWithValue("@IdPoliza", dr("IdPoliza"))
                        cmd.Parameters.AddWithValue("@IdMovPoliza", dr("IdMovPoliza"))
                        cmd.Parameters.AddWithValue("@IdCta", dr("IdCta"))
                        cmd.Parameters.AddWithValue("@Fecha", dr("FechaPoliza"))
                        cmd.Parameters.AddWithValue("@Mes", dr("Mes"))
                        cmd.Parameters.AddWithValue("@ImporteSIVA", dBase)
                        cmd.Parameters.AddWithValue("@IVA_Total", dIVA_Mov)
                        ' Exactly one bucket receives the base: rate 0.12 or more goes to 16 %,
                        ' 0.04 up to 0.12 to 8 %, anything lower (negatives included) to 0 %.
                        ' Example: 0.08 lands in IVA_8.
                        cmd.Parameters.AddWithValue("@IVA_16", If(dTasa >= 0.12, dBase, 0))
                        cmd.Parameters.AddWithValue("@IVA_8", If(dTasa >= 0.04 And dTasa < 0.12, dBase, 0))
                        cmd.Parameters.AddWithValue("@IVA_0", If(dTasa < 0.04, dBase, 0))
                        ' The withheld VAT stored is the same share already added back into dBase.
                        cmd.Parameters.AddWithValue("@IVA_Retenido", Math.Round(dRet * dParte, 2))
                        ' Booleans are written as -1 and 0 so they match the other -1/0 flags in
                        ' this insert.
                        cmd.Parameters.AddWithValue("@EsCombustible", If(Not IsDBNull(dr("GastoCombustible")) AndAlso CBool(dr("GastoCombustible")), -1, 0))
                        cmd.ExecuteNonQuery()
                    Next
                Next
                ' The flag is reset only after every insert succeeds; after an exception it keeps
                ' its value and the next call rebuilds the detail again.
                pfrEM_Config_Guardar("OpT_Calc", "0")
            End If

            ' Monthly totals per account; the "Individual" marks of the small operations are kept.
            sMsg = "Error al generar los acumulados de las Operaciones con Terceros"
            Dim dsA As New DataSet
            Dim adA As New OleDbDataAdapter("SELECT IdCta, Mes, EsCombustible, Individual FROM SAT_Operaciones_Terceros_Acum WHERE (IdCta > 0)", cnnEMA)
            adA.Fill(dsA, "Acum")
            Dim dicInd As New Dictionary(Of String, Boolean)
            For Each dr As DataRow In dsA.Tables("Acum").Rows
                ' The key joins IdCta, Mes and the fuel flag with "|"; a null Individual is read
                ' as False.
                dicInd(dr("IdCta") & "|" & dr("Mes") & "|" & CBool(dr("EsCombustible"))) = Not IsDBNull(dr("Individual")) AndAlso CBool(dr("Individual"))
            Next
            ' The marks are read before this delete because the rows holding them are removed
            ' here.
            Dim cmdA As New OleDbCommand("DELETE * FROM SAT_Operaciones_Terceros_Acum WHERE (IdCta > 0)", cnnEMA)
            cmdA.ExecuteNonQuery()
            Dim dsS As New DataSet
            ' Only verified third-party rows are summed, manual rows included, grouped by account,
            ' month and fuel flag.
            Dim adS As New OleDbDataAdapter("SELECT IdCta, Mes, EsCombustible, Sum(ImporteSIVA) AS T0, Sum(IVA_16_Importe) AS T1, Sum(IVA_8_Importe) AS T2," &
                " Sum(IVA_0_Importe) AS T3, Sum(IVA_Exento_Importe) AS T4, Sum(IVA_NoDeducible) AS T5, Sum(IVA16_NoDeducible) AS T6," &
                " Sum(IVA8_NoDeducible) AS T7, Sum(IVA_Retenido) AS T8 FROM SAT_Operaciones_Terceros" &
                " WHERE (OpTerceros <> 0 AND Verificado = -1) GROUP BY IdCta, Mes, EsCombustible", cnnEMA)
            adS.Fill(dsS, "Suma")
            For Each dr As DataRow In dsS.Tables("Suma").Rows
                Dim sLlave As String = dr("IdCta") & "|" & dr("Mes") & "|" & CBool(dr("EsCombustible"))
                cmdA = New OleDbCommand("INSERT INTO SAT_Operaciones_Terceros_Acum (IdCta, Mes, ImporteSIVA, IVA_16_Importe, IVA_8_Importe, IVA_0_Importe," &
                    " IVA_Exento_Importe, IVA_NoDeducible, IVA16_NoDeducible, IVA8_NoDeducible, IVA_Retenido, IVA_16_Importacion, IVA_Exento_Importacion," &
                    " IVA_NoDeducible_Importacion, EsCombustible, Individual, Verificado) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, 0, 0, 0, ?, ?, -1)", cnnEMA)
                cmdA.Parameters.AddWithValue("@IdCta", dr("IdCta"))
                cmdA.Parameters.AddWithValue("@Mes", dr("Mes"))
                ' The nine sums T0 to T8 fill the nine placeholders after Mes in alias order; a
                ' null sum is written as 0.
                For i As Integer = 0 To 8
                    cmdA.Parameters.AddWithValue("@T" & i, If(IsDBNull(dr("T" & i)), 0, dr("T" & i)))
                Next
                cmdA.Parameters.AddWithValue("@EsCombustible", If(CBool(dr("EsCombustible")), -1, 0))
                ' Individual is 0 only when the same group existed before with its mark cleared;
                ' new groups and groups marked before get -1.
                cmdA.Parameters.AddWithValue("@Individual", If(dicInd.ContainsKey(sLlave) AndAlso Not dicInd(sLlave), 0, -1))
                cmdA.ExecuteNonQuery()
            Next
        Catch ex As Exception
            ' sMsg names the stage that failed, since it is switched before the totals step.
            MsgBox(sMsg & vbNewLine & ex.Message, MsgBoxStyle.Information, "Operaciones con Terceros")
            Return True
        End Try
        Return False
    End Function

End Module

' Loads and maintains the accumulated SAT third-party operations data in the OleDb database
' reached through the module-level connection cnnEMA. Two export functions fill read-only datasets
' that join accumulated rows with the account catalog and its lookup tables: one returns row-level
' records, the other returns sums per month and account. A third function hands back both the
' adapter and the raw table so the caller can write changes back. A private routine sets NaN or
' infinite amounts in the detailed SAT_Operaciones_Terceros rows to zero. The last function
' rebuilds a month's summary rows, which have negative account ids, from verified non-individual
' rows grouped by operation type; the public functions return True on failure after a message box,
' False on success.
Imports ZenroRel.ACEcal
Imports ZenroRel.ACEcalCore
Imports ZenroRel.clsEmpresa
Imports System.Data.OleDb
Imports System.Net.WebRequestMethods
Imports System.Threading.Thread
Imports System.Web
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Fonts
Imports System.Drawing.Drawing2D


Partial Module modEMA
#Region "OpTerceros"
    ''' <summary>
    ''' Provider type, operation type and country names come through left joins, so accumulated rows
    ''' with no matching catalog account still appear, with empty account columns. sFiltro is
    ''' inserted verbatim inside the WHERE parentheses, so it must be a complete Jet SQL condition
    ''' written against these table names. The ByRef dataset is replaced only once the fill step is
    ''' reached.
    ''' </summary>
    Public Function pfrSAT_OpTerceros_Exporta2_DataSet(ByRef dsSAT_OpTerceros As DataSet, sFiltro As String) As Object
        ' Any runtime error jumps to NotificaError, which reports it and returns True, so callers
        ' treat True as failure.
        On Error GoTo NotificaError

        Dim sSQL As String
        Dim sMsg As String = "Error al verificar datos del Resumen de las Operaciones de Terceros del SAT"

        sSQL = "SELECT SAT_Operaciones_Terceros_Acum.IdMovOpTA, SAT_Operaciones_Terceros_Acum.Mes, SAT_Operaciones_Terceros_Acum.IdCta, Catalogo_Cuentas.IdTipoProv, Catalogo_Cuentas.IdTipoOp, Catalogo_Cuentas.Pais_IVA, SAT_Operaciones_Terceros_Acum.Verificado, SAT_Operaciones_Terceros_Acum.EsCombustible, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.RFC, SAT_IVA_PV_Tipos.Nombre, SAT_IVA_TiposOp.Operacion, Catalogo_Cuentas.IdFiscal, SAT_IVA_Paises.Nombre As Pais, SAT_Operaciones_Terceros_Acum.Individual, SAT_Operaciones_Terceros_Acum.ImporteSIVA, SAT_Operaciones_Terceros_Acum.IVA_16_Importe, SAT_Operaciones_Terceros_Acum.IVA_8_Importe, SAT_Operaciones_Terceros_Acum.IVA_0_Importe, SAT_Operaciones_Terceros_Acum.IVA_Exento_Importe, SAT_Operaciones_Terceros_Acum.IVA_NoDeducible, SAT_Operaciones_Terceros_Acum.IVA16_NoDeducible, SAT_Operaciones_Terceros_Acum.IVA8_NoDeducible, SAT_Operaciones_Terceros_Acum.IVA_Retenido, SAT_Operaciones_Terceros_Acum.IVA_16_Importacion, SAT_Operaciones_Terceros_Acum.IVA_Exento_Importacion, SAT_Operaciones_Terceros_Acum.IVA_NoDeducible_Importacion"
        sSQL = sSQL & " FROM (((SAT_Operaciones_Terceros_Acum LEFT JOIN Catalogo_Cuentas On SAT_Operaciones_Terceros_Acum.IdCta = Catalogo_Cuentas.IdCta) LEFT JOIN SAT_IVA_PV_Tipos On Catalogo_Cuentas.IdTipoProv = SAT_IVA_PV_Tipos.IdTipoProv) LEFT JOIN SAT_IVA_Paises On Catalogo_Cuentas.Pais_IVA = SAT_IVA_Paises.Clave) LEFT JOIN SAT_IVA_TiposOp On Catalogo_Cuentas.IdTipoOp = SAT_IVA_TiposOp.Clave"
        sSQL = sSQL & " WHERE (" & sFiltro & ")"
        ' Sort keys, in order: whether the joined catalog account id is positive, then the largest
        ' ImporteSIVA, then account number, month and fuel flag.
        sSQL = sSQL & " ORDER BY (Catalogo_Cuentas.IdCta > 0) DESC, SAT_Operaciones_Terceros_Acum.ImporteSIVA DESC, Catalogo_Cuentas.NumCta, SAT_Operaciones_Terceros_Acum.Mes, SAT_Operaciones_Terceros_Acum.EsCombustible"
        Dim daSAT As New OleDbDataAdapter(sSQL, cnnEMA)
        ' AddWithKey copies the table's primary key into the DataTable schema along with the rows.
        daSAT.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_OpTerceros = New DataSet
        daSAT.Fill(dsSAT_OpTerceros, "SAT_Operaciones_Terceros_Acum")
        Return False

' Reached only through On Error, because the success path has already returned False; the message
' shown is the fixed text plus the error number and description.
NotificaError:
        If Err.Number <> 0 Then sMsg = sMsg & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information, "Datos del Resumen de las Operaciones de Terceros del SAT")
        Return True
    End Function
    Public Function pfrSAT_OpTerceros_Exporta3_DataSet(ByRef dsSAT_OpTerceros As DataSet, sFiltro As String) As Object
        On Error GoTo NotificaError

        Dim sSQL As String
        Dim sMsg As String = "Error al verificar datos del Resumen de las Operaciones de Terceros del SAT"

        ' Uses the same data with only the country lookup, aggregated to one row per month and
        ' account. Each amount column is summed under a T-prefixed name, VerCta exposes the
        ' positive-id test as a column, and the country comes from Descripcion rather than Nombre.
        sSQL = "SELECT SAT_Operaciones_Terceros_Acum.Mes, ([Catalogo_Cuentas].[IdCta]>0) AS VerCta, SAT_Operaciones_Terceros_Acum.IdCta, Catalogo_Cuentas.IdTipoProv, Catalogo_Cuentas.IdTipoOp, Catalogo_Cuentas.Pais_IVA, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.RFC, Catalogo_Cuentas.IdFiscal, SAT_IVA_Paises.Descripcion AS Pais, Sum(SAT_Operaciones_Terceros_Acum.ImporteSIVA) AS TImporteSIVA, Sum(SAT_Operaciones_Terceros_Acum.IVA_16_Importe) AS TIVA_16_Importe, Sum(SAT_Operaciones_Terceros_Acum.IVA_8_Importe) AS TIVA_8_Importe, Sum(SAT_Operaciones_Terceros_Acum.IVA_0_Importe) AS TIVA_0_Importe, Sum(SAT_Operaciones_Terceros_Acum.IVA_Exento_Importe) AS TIVA_Exento_Importe, Sum(SAT_Operaciones_Terceros_Acum.IVA_NoDeducible) AS TIVA_NoDeducible, Sum(SAT_Operaciones_Terceros_Acum.IVA16_NoDeducible) AS TIVA16_NoDeducible, Sum(SAT_Operaciones_Terceros_Acum.IVA8_NoDeducible) AS TIVA8_NoDeducible, Sum(SAT_Operaciones_Terceros_Acum.IVA_Retenido) AS TIVA_Retenido, Sum(SAT_Operaciones_Terceros_Acum.IVA_16_Importacion) AS TIVA_16_Importacion, Sum(SAT_Operaciones_Terceros_Acum.IVA_Exento_Importacion) AS TIVA_Exento_Importacion, Sum(SAT_Operaciones_Terceros_Acum.IVA_NoDeducible_Importacion) AS TIVA_NoDeducible_Importacion"
        sSQL = sSQL & " FROM (SAT_Operaciones_Terceros_Acum LEFT JOIN Catalogo_Cuentas ON SAT_Operaciones_Terceros_Acum.IdCta = Catalogo_Cuentas.IdCta) LEFT JOIN SAT_IVA_Paises ON Catalogo_Cuentas.Pais_IVA = SAT_IVA_Paises.Clave"
        sSQL = sSQL & " WHERE (" & sFiltro & ")"
        ' Jet requires every non-aggregated select expression in the GROUP BY, including the
        ' VerCta comparison, or the query fails.
        sSQL = sSQL & " GROUP BY SAT_Operaciones_Terceros_Acum.Mes, ([Catalogo_Cuentas].[IdCta]>0), SAT_Operaciones_Terceros_Acum.IdCta, Catalogo_Cuentas.IdTipoProv, Catalogo_Cuentas.IdTipoOp, Catalogo_Cuentas.Pais_IVA, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.RFC, Catalogo_Cuentas.IdFiscal, SAT_IVA_Paises.Descripcion"
        ' Within each VerCta group, accounts with the biggest summed ImporteSIVA come first.
        sSQL = sSQL & " ORDER BY ([Catalogo_Cuentas].[IdCta]>0) DESC , Sum(SAT_Operaciones_Terceros_Acum.ImporteSIVA) DESC"
        Dim daSAT As New OleDbDataAdapter(sSQL, cnnEMA)
        daSAT.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_OpTerceros = New DataSet
        daSAT.Fill(dsSAT_OpTerceros, "SAT_Operaciones_Terceros_Acum")
        Return False

NotificaError:
        If Err.Number <> 0 Then sMsg = sMsg & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information, "Datos del Resumen de las Operaciones de Terceros del SAT")
        Return True
    End Function
    ''' <summary>
    ''' Returns the adapter ByRef as well as the dataset, so the caller can attach an
    ''' OleDbCommandBuilder and call Update on the same table. The key loaded through AddWithKey is
    ''' what lets the builder generate UPDATE and DELETE statements. An empty filter omits the WHERE
    ''' clause and loads every month.
    ''' </summary>
    Public Function pfrSAT_OpTerceros_Acum_DataSet(ByRef adSAT As OleDbDataAdapter, ByRef dsSAT_OpTA As DataSet, sFiltro As String) As Object
        On Error GoTo NotificaError

        Dim sSQL As String
        Dim sMsg As String = "Error al verificar datos del Resumen de las Operaciones de Terceros del SAT"

        sSQL = "SELECT SAT_Operaciones_Terceros_Acum.* FROM SAT_Operaciones_Terceros_Acum"
        If sFiltro <> "" Then sSQL = sSQL & " WHERE (" & sFiltro & ")"
        sSQL = sSQL & " ORDER BY SAT_Operaciones_Terceros_Acum.Mes, SAT_Operaciones_Terceros_Acum.IdCta"
        adSAT = New OleDbDataAdapter(sSQL, cnnEMA)
        adSAT.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_OpTA = New DataSet
        adSAT.Fill(dsSAT_OpTA, "SAT_Operaciones_Terceros_Acum")
        Return False

NotificaError:
        If Err.Number <> 0 Then sMsg = sMsg & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information, "Datos de las Operaciones de Terceros del SAT")
        Return True
    End Function
    ''' <summary>
    ''' Works on the detailed table, not the accumulated one; an iMes of zero or less scans every
    ''' month. There is no error handler, so database or conversion errors propagate to the caller.
    ''' </summary>
    Private Sub subVerificarDesbordamiento(iMes As Integer)
        Dim sSQL As String

        sSQL = "SELECT * FROM SAT_Operaciones_Terceros"
        If iMes > 0 Then sSQL = sSQL & " WHERE (Mes = " & CStr(iMes) & ")"
        Dim daDEMA As New OleDbDataAdapter(sSQL, cnnEMA)
        daDEMA.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsDEMA As New DataSet
        daDEMA.Fill(dsDEMA, "SAT_Operaciones_Terceros")
        For Each drDEMA As DataRow In dsDEMA.Tables("SAT_Operaciones_Terceros").Rows
            ' A row is repaired only when at least one of its ten amount columns is NaN or
            ' infinite; every other row is left untouched and never written.
            If Double.IsNaN(drDEMA!ImporteSIVA) Or Double.IsNaN(drDEMA!IVA_16_Importe) Or Double.IsNaN(drDEMA!IVA_8_Importe) Or Double.IsNaN(drDEMA!IVA_0_Importe) Or Double.IsNaN(drDEMA!IVA_Exento_Importe) Or Double.IsNaN(drDEMA!IVA_NoDeducible) Or Double.IsNaN(drDEMA!IVA16_NoDeducible) Or Double.IsNaN(drDEMA!IVA8_NoDeducible) Or Double.IsNaN(drDEMA!IVA_Porc_NoDeducible) Or Double.IsNaN(drDEMA!IVA_Retenido) Or Double.IsInfinity(drDEMA!ImporteSIVA) Or Double.IsInfinity(drDEMA!IVA_16_Importe) Or Double.IsInfinity(drDEMA!IVA_8_Importe) Or Double.IsInfinity(drDEMA!IVA_0_Importe) Or Double.IsInfinity(drDEMA!IVA_Exento_Importe) Or Double.IsInfinity(drDEMA!IVA_NoDeducible) Or Double.IsInfinity(drDEMA!IVA16_NoDeducible) Or Double.IsInfinity(drDEMA!IVA8_NoDeducible) Or Double.IsInfinity(drDEMA!IVA_Porc_NoDeducible) Or Double.IsInfinity(drDEMA!IVA_Retenido) Then
                ' The builder attaches to daDEMA and supplies the UPDATE command that
                ' daDEMA.Update needs, based on the key loaded through AddWithKey.
                Dim cbrEMA = New OleDbCommandBuilder(daDEMA)

                drDEMA.BeginEdit()

                If Double.IsNaN(drDEMA!ImporteSIVA) Or Double.IsInfinity(drDEMA!ImporteSIVA) Then drDEMA!ImporteSIVA = 0
                If Double.IsNaN(drDEMA!IVA_16_Importe) Or Double.IsInfinity(drDEMA!IVA_16_Importe) Then drDEMA!IVA_16_Importe = 0
                If Double.IsNaN(drDEMA!IVA_8_Importe) Or Double.IsInfinity(drDEMA!IVA_8_Importe) Then drDEMA!IVA_8_Importe = 0
                If Double.IsNaN(drDEMA!IVA_0_Importe) Or Double.IsInfinity(drDEMA!IVA_0_Importe) Then drDEMA!IVA_0_Importe = 0
                If Double.IsNaN(drDEMA!IVA_Exento_Importe) Or Double.IsInfinity(drDEMA!IVA_Exento_Importe) Then drDEMA!IVA_Exento_Importe = 0
                If Double.IsNaN(drDEMA!IVA_NoDeducible) Or Double.IsInfinity(drDEMA!IVA_NoDeducible) Then drDEMA!IVA_NoDeducible = 0
                If Double.IsNaN(drDEMA!IVA16_NoDeducible) Or Double.IsInfinity(drDEMA!IVA16_NoDeducible) Then drDEMA!IVA16_NoDeducible = 0
                If Double.IsNaN(drDEMA!IVA8_NoDeducible) Or Double.IsInfinity(drDEMA!IVA8_NoDeducible) Then drDEMA!IVA8_NoDeducible = 0
                If Double.IsNaN(drDEMA!IVA_Porc_NoDeducible) Or Double.IsInfinity(drDEMA!IVA_Porc_NoDeducible) Then drDEMA!IVA_Porc_NoDeducible = 0
                If Double.IsNaN(drDEMA!IVA_Retenido) Or Double.IsInfinity(drDEMA!IVA_Retenido) Then drDEMA!IVA_Retenido = 0

                ' Every repaired row also gets OpTerceros cleared to 0, whichever column triggered
                ' the repair.
                drDEMA!OpTerceros = 0
                drDEMA.EndEdit()

                ' Each repaired row is written as soon as it is fixed, and AcceptChanges then
                ' marks the whole dataset unchanged before the scan continues.
                daDEMA.Update(dsDEMA, "SAT_Operaciones_Terceros")
                dsDEMA.AcceptChanges()
            End If
        Next
        daDEMA.Dispose()
        daDEMA = Nothing
        dsDEMA.Dispose()
        dsDEMA = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds the month's summary rows, IdCta -1, -2 and -4, by resetting them, summing verified
    ''' non-individual rows per operation type, and then adding or creating one summary row per
    ''' type. dImporteActual is a running total the caller passes in; it is never reset here.
    ''' Starting at 200, with groups totalling 1000 and 500, it ends at 1700.
    ''' </summary>
    Public Function pfrSAT_OpTercerosAcumMenores_Crea(iMes As Integer, ByRef dImporteActual As Double) As Boolean
        On Error GoTo NotificaError

        Dim sSQL As String, sIT As String
        Dim dsSAT As DataSet
        Dim daSAT As OleDbDataAdapter
        Dim daSAT0 As OleDbDataAdapter
        Dim rsSAT As DataSet
        Dim drSAT As DataRow()
        Dim cbrEMA As OleDbCommandBuilder
        Dim sMsg As String = "Error al verificar datos de los Acumulados de las Operaciones con Terceros (" & CStr(iMes) & ")"
        Dim iIdCta As Long
        Dim drRE As DataRow

        ' The reset zeroes every amount and sets Verificado and Individual to 0 on the four
        ' summary ids for this month. This keeps a rerun from adding new totals on top of old
        ' ones.
        sSQL = "UPDATE SAT_Operaciones_Terceros_Acum SET Verificado = 0, ImporteSIVA = 0, IVA_16_Importe = 0, IVA_8_Importe = 0, IVA_0_Importe = 0, IVA_Exento_Importe = 0, IVA_NoDeducible = 0, IVA16_NoDeducible = 0, IVA8_NoDeducible = 0, IVA_Retenido = 0, IVA_16_Importacion = 0, IVA_Exento_Importacion = 0, IVA_NoDeducible_Importacion = 0, Individual = 0 WHERE (IdCta In ( -1, -2, -3, -4) AND Mes = " & CStr(iMes) & ")"
        Dim cmdEMA As New OleDbCommand(sSQL, cnnEMA)

        cmdEMA.ExecuteNonQuery()
        ' This dataset holds the non-fuel summary rows the loop updates. After the reset, each
        ' summary row for the month that has EsCombustible = 0 matches this filter.
        sSQL = "SELECT * FROM SAT_Operaciones_Terceros_Acum WHERE (Mes = " & CStr(iMes) & " AND Verificado = 0 AND IdCta In( -1, -2, -3, -4) AND EsCombustible = 0) ORDER BY ImporteSIVA, IdCta"
        daSAT0 = New OleDbDataAdapter(sSQL, cnnEMA)
        daSAT0.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT = New DataSet
        daSAT0.Fill(dsSAT, "SAT_Operaciones_Terceros_Acum")

        ' One aggregate row per catalog operation type for the month. The INNER JOIN drops
        ' accumulated rows whose IdCta has no catalog entry.
        sSQL = "SELECT Catalogo_Cuentas.IdTipoOp, SAT_Operaciones_Terceros_Acum.Mes, Sum(SAT_Operaciones_Terceros_Acum.ImporteSIVA) AS TImporteSIVA, Sum(SAT_Operaciones_Terceros_Acum.IVA_16_Importe) AS TIVA_16_Importe, Sum(SAT_Operaciones_Terceros_Acum.IVA_8_Importe) AS TIVA_8_Importe, Sum(SAT_Operaciones_Terceros_Acum.IVA_0_Importe) AS TIVA_0_Importe, Sum(SAT_Operaciones_Terceros_Acum.IVA_Exento_Importe) AS TIVA_Exento_Importe, Sum(SAT_Operaciones_Terceros_Acum.IVA_NoDeducible) AS TIVA_NoDeducible, Sum(SAT_Operaciones_Terceros_Acum.IVA16_NoDeducible) AS TIVA16_NoDeducible, Sum(SAT_Operaciones_Terceros_Acum.IVA8_NoDeducible) AS TIVA8_NoDeducible, Sum(SAT_Operaciones_Terceros_Acum.IVA_Retenido) AS TIVA_Retenido, Sum(SAT_Operaciones_Terceros_Acum.IVA_16_Importacion) AS TIVA_16_Importacion, Sum(SAT_Operaciones_Terceros_Acum.IVA_Exento_Importacion) AS TIVA_Exento_Importacion, Sum(SAT_Operaciones_Terceros_Acum.IVA_NoDeducible_Importacion) AS TIVA_NoDeducible_Importacion"
        sSQL = sSQL & " FROM SAT_Operaciones_Terceros_Acum INNER JOIN Catalogo_Cuentas ON SAT_Operaciones_Terceros_Acum.IdCta = Catalogo_Cuentas.IdCta"
        ' Requiring Verificado = -1 and Individual = 0 excludes the summary rows just reset, so
        ' they are not summed into themselves.
        sSQL = sSQL & " WHERE (SAT_Operaciones_Terceros_Acum.Mes = " & iMes & " AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.Individual = 0)"
        sSQL = sSQL & " GROUP BY Catalogo_Cuentas.IdTipoOp, SAT_Operaciones_Terceros_Acum.Mes ORDER BY Catalogo_Cuentas.IdTipoOp"
        daSAT = New OleDbDataAdapter(sSQL, cnnEMA)
        daSAT.MissingSchemaAction = MissingSchemaAction.AddWithKey
        rsSAT = New DataSet
        daSAT.Fill(rsSAT, "SAT_Operaciones_Terceros_Acum")
        For Each drSAT0 As DataRow In rsSAT.Tables("SAT_Operaciones_Terceros_Acum").Rows
            ' Defaults to -4, so a null operation type is still added into the -4 summary.
            iIdCta = -4
            If Not IsDBNull(drSAT0!IdTipoOp) Then
                ' Only codes "03" and "06" have their own summary ids, and no branch yields -3.
                ' Types "04" and "85" with totals 1000 and 500 both map to -4, so that row ends at
                ' 1500.
                Select Case drSAT0!IdTipoOp
                    Case "03" : iIdCta = -1 'Prestacion de servicios
                    Case "06" : iIdCta = -2 'Arrendamiento de inmbueles y de bienes muebles
                    Case Else : iIdCta = -4 'Proveedor individual
                End Select
            End If

            ' The message is rebuilt for each group, so an error names the summary id being
            ' processed.
            sMsg = "Error al verificar datos de los Acumulados de las Operaciones con Terceros (" & CStr(iMes) & ") (" & CStr(iIdCta) & ")"
            sIT = "IdCta = " & CStr(iIdCta)
            ' DataTable.Select searches the summary rows already in memory, not the database.
            drSAT = dsSAT.Tables("SAT_Operaciones_Terceros_Acum").Select(sIT)
            cbrEMA = New OleDbCommandBuilder(daSAT)
            ' No summary row exists for this id and month yet, so a new one is built from the
            ' group totals.
            If (drSAT Is Nothing) Or (drSAT.Length = 0) Then
                daSAT0.Fill(dsSAT, "SAT_Operaciones_Terceros_Acum")
                cbrEMA = New OleDbCommandBuilder(daSAT0)
                ' The new row takes the group's totals and is marked Individual = -1 and
                ' Verificado = -1, so the aggregate query never counts it as an ordinary verified
                ' row.
                drRE = dsSAT.Tables("SAT_Operaciones_Terceros_Acum").NewRow()
                drRE.BeginEdit()
                drRE!IdCta = iIdCta
                drRE!Mes = iMes
                drRE!ImporteSIVA = drSAT0!TImporteSIVA
                drRE!IVA_16_Importe = drSAT0!TIVA_16_Importe
                drRE!IVA_8_Importe = drSAT0!TIVA_8_Importe
                drRE!IVA_Exento_Importe = drSAT0!TIVA_Exento_Importe
                drRE!IVA_NoDeducible = drSAT0!TIVA_NoDeducible
                drRE!IVA16_NoDeducible = drSAT0!TIVA16_NoDeducible
                drRE!IVA8_NoDeducible = drSAT0!TIVA8_NoDeducible
                drRE!IVA_16_Importacion = drSAT0!TIVA_16_Importacion
                drRE!IVA_Exento_Importacion = drSAT0!TIVA_Exento_Importacion
                drRE!IVA_NoDeducible_Importacion = drSAT0!TIVA_NoDeducible_Importacion
                drRE!IVA_0_Importe = drSAT0!TIVA_0_Importe
                drRE!IVA_Retenido = drSAT0!TIVA_Retenido
                drRE!EsCombustible = 0
                drRE!Individual = -1
                drRE!Verificado = -1
                drRE.EndEdit()
                dsSAT.Tables("SAT_Operaciones_Terceros_Acum").Rows.Add(drRE)
                daSAT0.Fill(dsSAT, "SAT_Operaciones_Terceros_Acum")
            Else
                cbrEMA = New OleDbCommandBuilder(daSAT0)
                ' The existing row is added to, not overwritten. Several operation types mapping
                ' to the same id therefore accumulate within one run, starting from the zeroes set
                ' by the reset.
                drSAT(0).BeginEdit()
                drSAT(0)!ImporteSIVA += drSAT0!TImporteSIVA
                drSAT(0)!IVA_16_Importe += drSAT0!TIVA_16_Importe
                drSAT(0)!IVA_8_Importe += drSAT0!TIVA_8_Importe
                drSAT(0)!IVA_Exento_Importe += drSAT0!TIVA_Exento_Importe
                drSAT(0)!IVA_NoDeducible += drSAT0!TIVA_NoDeducible
                drSAT(0)!IVA16_NoDeducible += drSAT0!TIVA16_NoDeducible
                drSAT(0)!IVA8_NoDeducible += drSAT0!TIVA8_NoDeducible
                drSAT(0)!IVA_16_Importacion += drSAT0!TIVA_16_Importacion
                drSAT(0)!IVA_Exento_Importacion += drSAT0!TIVA_Exento_Importacion
                drSAT(0)!IVA_NoDeducible_Importacion += drSAT0!TIVA_NoDeducible_Importacion
                drSAT(0)!IVA_0_Importe += drSAT0!TIVA_0_Importe
                drSAT(0)!IVA_Retenido += drSAT0!TIVA_Retenido
                drSAT(0)!EsCombustible = 0
                drSAT(0)!Individual = -1
                drSAT(0)!Verificado = -1
                drSAT(0).EndEdit()
                daSAT0.Update(dsSAT, "SAT_Operaciones_Terceros_Acum")
                daSAT0.Fill(dsSAT, "SAT_Operaciones_Terceros_Acum")
            End If
            ' Writes the new row or the accumulated changes through daSAT0, then AcceptChanges
            ' clears row states so the next iteration's Update sends only its own edits.
            daSAT0.Update(dsSAT, "SAT_Operaciones_Terceros_Acum")
            dsSAT.AcceptChanges()
            ' The group's TImporteSIVA is added to the caller's total whether the row was created
            ' or updated.
            dImporteActual += drSAT0!TImporteSIVA
        Next drSAT0

        ' Datasets and adapters are released only on the success path; the error path returns
        ' without disposing them.
        dsSAT.Dispose()
        dsSAT = Nothing
        daSAT0.Dispose()
        daSAT0 = Nothing
        rsSAT.Dispose()
        rsSAT = Nothing
        daSAT.Dispose()
        daSAT = Nothing
        Return False

' Any failure stops the loop at the current group. Summary rows already written stay in the
' database, and the function returns True.
NotificaError:
        If Err.Number <> 0 Then sMsg = sMsg & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information, "Operaciones menores con Terceros")
        Return True
        Resume
    End Function
#End Region
End Module

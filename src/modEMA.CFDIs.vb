Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Data.OleDb
Imports ACEcalCore

Partial Module modEMA

#Region "CFDIs"

    ''' <summary>
    ''' Unlinks every CFDI from one policy. It first reads the policy's Poliza_CFDI rows to collect
    ''' their UUIDs, then deletes all of those rows, then passes the collected UUIDs to
    ''' pfrCFDI_VerifDatosXML_DatosPoliza. Poliza_Movimiento rows are left untouched. On success it
    ''' falls through to Exit Function with the default result False. Any runtime error jumps to the
    ''' handler, which shows a message and returns True.
    ''' </summary>
    Function pfrCFDI_Eliminar(ByVal IdPolizaAct As Long) As Boolean
        On Error GoTo ErrorHandler

        ' sSQL holds the message text for the error handler, not a query. The handler appends the
        ' error number and description to it.
        Dim sSQL As String = "Error al verificar datos de los datos de los CFDIs de las Pólizas"

        'Buscar los Movs de la Póliza
        Dim stSQL As New StringBuilder
        Dim oAdaptPolz As OleDb.OleDbDataAdapter
        Dim oDSetPolz As DataSet

        'Buscar los Movs de la Póliza
        stSQL.AppendFormat("SELECT * FROM Poliza_CFDI WHERE (IdPoliza = {0})", IdPolizaAct)
        ' IdPolizaAct is a Long, so formatting it straight into the SQL text yields a plain
        ' number.
        oAdaptPolz = New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
        oAdaptPolz.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDSetPolz = New DataSet
        oAdaptPolz.Fill(oDSetPolz, "Poliza_CFDI")
        stSQL.Clear()

        'Obtener a quien se relaciona cada CFDI con la Póliza
        Dim arTodosUUID As New ArrayList
        For Each oDRowCFDI As DataRow In oDSetPolz.Tables("Poliza_CFDI").Rows
            ' Each row adds one entry made of two quoted literals, the stored UUID and its
            ' CS_QuitarGuiones form, separated by ", ". Joining the entries later therefore gives
            ' one flat comma-separated list of literals.
            arTodosUUID.Add(CFDI_LiteralSQL(oDRowCFDI("UUID_CFDI")) & ", " & CFDI_LiteralSQL(CS_QuitarGuiones(oDRowCFDI("UUID_CFDI"))))
        Next

        ' The UUIDs must be read before the DELETE below, because afterwards the rows no longer
        ' exist to report them.
        oAdaptPolz.Dispose()
        oDSetPolz.Dispose()
        oAdaptPolz = Nothing
        oDSetPolz = Nothing

        'Si se borran los movs de los CFDIs
        stSQL.AppendFormat("DELETE * FROM Poliza_CFDI WHERE (IdPoliza = {0})", IdPolizaAct)
        Dim oCmdDel As New OleDb.OleDbCommand(stSQL.ToString, cnnEMA)
        oCmdDel.ExecuteNonQuery()

        stSQL.Clear()

        'Actualizar los datos que hacen falta del Folio Fiscal
        If arTodosUUID.Count > 0 Then pfrCFDI_VerifDatosXML_DatosPoliza(String.Join(", ", arTodosUUID.ToArray))

        ' Exit Function returns the unassigned result, which is False, so False means the work
        ' finished.
        Exit Function
        ErrorHandler:
        If Err.Number Then sSQL = sSQL & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sSQL, MsgBoxStyle.Information, "Datos de los CFDIs de las Pólizas")
        pfrCFDI_Eliminar = False
        ' The result is set to False first, but Return True overrides it, so callers see True
        ' after an error.
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Removes one UUID from a policy. It first finds every Poliza_CFDI row carrying that UUID,
    ''' with no IdPoliza filter, and collects their IdMovCFDI values. It then clears those links on
    ''' this policy's movements, deletes this policy's row for the UUID, refreshes the UUID through
    ''' pfrCFDI_VerifDatosXML_DatosPoliza and calls pfaActualiza. It returns False on success and
    ''' True on error.
    ''' </summary>
    Function pfrCFDI_Quitar(ByVal IdPolizaAct As Long, ByVal sUUID As String) As Boolean
        On Error GoTo ErrorHandler

        Dim sSQL As String = "Error al verificar datos de los datos de los CFDIs de las Pólizas"

        'Buscar los Movs de la Póliza
        Dim stSQL As New StringBuilder
        Dim oAdaptPolz As OleDb.OleDbDataAdapter
        Dim oDSetPolz As DataSet

        'Buscar los Movs de la Póliza
        stSQL.Append("SELECT * FROM Poliza_CFDI WHERE (UUID_CFDI = ?)")
        oAdaptPolz = New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
        ' OLE DB binds parameters by position, not by name, so each ? is matched to the parameters
        ' in the order they are added. A Nothing UUID is sent as an empty string.
        oAdaptPolz.SelectCommand.Parameters.AddWithValue("@UUID", If(sUUID, ""))
        oAdaptPolz.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDSetPolz = New DataSet
        oAdaptPolz.Fill(oDSetPolz, "Poliza_CFDI")
        stSQL.Clear()

        'Obtener a quien se relaciona cada CFDI con la Póliza
        Dim arTodosIdMovCFDI As New ArrayList
        ' Seeding the list with "-1" keeps the In list from being empty. It also means the update
        ' block below always runs and includes movements marked -1.
        arTodosIdMovCFDI.Add("-1")
        For Each oDRowCFDI As DataRow In oDSetPolz.Tables("Poliza_CFDI").Rows
            arTodosIdMovCFDI.Add(String.Format("{0}", oDRowCFDI("IdMovCFDI")))
        Next

        oAdaptPolz.Dispose()
        oDSetPolz.Dispose()
        oAdaptPolz = Nothing
        oDSetPolz = Nothing

        Dim oCmd As New OleDb.OleDbCommand

        'Actualizar los Movs de las Pólizas que estaban asignados a estos CFDIs
        If arTodosIdMovCFDI.Count > 0 Then
            ' Concepto is reset to '-' only when it equals the UUID exactly. A Concepto such as
            ' "uuid, Pago", built by pfrCFDI_AgregarMov, does not match and is kept. This update
            ' must run before the next one, because the next one zeroes the IdMovCFDI values that
            ' this WHERE filters on.
            stSQL.AppendFormat("UPDATE Poliza_Movimiento SET Concepto = '-' WHERE (IdPoliza = {0} AND IdMovCFDI In({1}) AND Concepto = ?)", IdPolizaAct, String.Join(", ", arTodosIdMovCFDI.ToArray))
            oCmd = New OleDb.OleDbCommand(stSQL.ToString, cnnEMA)
            oCmd.Parameters.AddWithValue("@Concepto", If(sUUID, ""))
            oCmd.ExecuteNonQuery()
            stSQL.Clear()
            ' Movements marked -1 keep that mark. Every other matching movement is unlinked with
            ' 0. Both updates filter on IdPoliza, so other policies holding the same UUID are
            ' unaffected.
            stSQL.AppendFormat("UPDATE Poliza_Movimiento SET IdMovCFDI = 0 WHERE (IdPoliza = {0} AND IdMovCFDI In({1}) AND IdMovCFDI <> -1)", IdPolizaAct, String.Join(", ", arTodosIdMovCFDI.ToArray))
            oCmd = New OleDb.OleDbCommand(stSQL.ToString, cnnEMA)
            oCmd.ExecuteNonQuery()
        End If

        'Entonces borrar los CFDIs
        stSQL.Clear()
        ' Only this policy's row is deleted, and rows of the same UUID in other policies remain.
        stSQL.AppendFormat("DELETE * FROM Poliza_CFDI WHERE (IdPoliza = {0} AND UUID_CFDI = ?)", IdPolizaAct)
        oCmd = New OleDb.OleDbCommand(stSQL.ToString, cnnEMA)
        oCmd.Parameters.AddWithValue("@UUID", If(sUUID, ""))
        oCmd.ExecuteNonQuery()
        stSQL.Clear()

        'Actualizar los datos que hacen falta del Folio Fiscal
        pfrCFDI_VerifDatosXML_DatosPoliza(CFDI_LiteralSQL(sUUID) & ", " & CFDI_LiteralSQL(CS_QuitarGuiones(sUUID)))

        pfaActualiza("Poliza", "xxx")

        Exit Function
        ErrorHandler:
        If Err.Number Then sSQL = sSQL & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sSQL, MsgBoxStyle.Information, "Datos de los CFDIs de las Pólizas")
        pfrCFDI_Quitar = False
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Unlinks a single movement from a UUID. It sets the movement's IdMovCFDI to 0 and its
    ''' Concepto back to '-' when Concepto equals the UUID. It then checks whether any other
    ''' movement of the policy still uses the CFDI, and deletes the policy's Poliza_CFDI rows for
    ''' the UUID only when none does. It returns False on success and True on error.
    ''' </summary>
    Function pfrCFDI_QuitarMov(ByVal IdPolizaAct As Long, ByVal IdMovPoliza As Long, ByVal sUUID As String) As Boolean
        On Error GoTo ErrorHandler

        Dim sSQL As String = "Error al verificar datos de los datos de los CFDIs de las Pólizas"

        'Buscar los Movs de la Póliza
        Dim stSQL As New StringBuilder
        Dim oAdaptPolz As OleDb.OleDbDataAdapter
        Dim oDSetPolz As DataSet

        'Buscar los Movs de la Póliza
        stSQL.AppendFormat("SELECT * FROM Poliza_Movimiento WHERE (IdPoliza = {0} AND IdMovPoliza = {1})", IdPolizaAct, IdMovPoliza)
        oAdaptPolz = New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
        oAdaptPolz.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDSetPolz = New DataSet
        oAdaptPolz.Fill(oDSetPolz, "Poliza_Movimiento")
        stSQL.Clear()

        ' iIDCFDI keeps the link the movement had before the edit. If no row matches it stays 0
        ' and the cleanup below is skipped.
        Dim iIDCFDI As Long = 0

        For Each ORow As DataRow In oDSetPolz.Tables("Poliza_Movimiento").Rows
            iIDCFDI = ORow("IdMovCFDI")
            ' The command builder attached to the adapter generates the UPDATE used by Update. It
            ' relies on the key loaded through AddWithKey.
            Dim oCmm As New OleDb.OleDbCommandBuilder(oAdaptPolz)
            ORow.BeginEdit()
            ORow("IdMovCFDI") = 0
            ' This is an exact string comparison, so a concatenated Concepto is kept.
            If ORow("Concepto") = sUUID Then ORow("Concepto") = "-"
            ORow.EndEdit()
            oAdaptPolz.Update(oDSetPolz, "Poliza_Movimiento")
            oDSetPolz.AcceptChanges()
        Next

        oAdaptPolz.Dispose()
        oDSetPolz.Dispose()

        ' A value of 0 means the movement was not linked, so there is nothing to clean up.
        If iIDCFDI > 0 Or iIDCFDI = -1 Then
            If iIDCFDI > 0 Then
                ' The movement itself was just set to 0, so this query counts only the other
                ' movements still carrying the same IdMovCFDI.
                stSQL.AppendFormat("SELECT * FROM Poliza_Movimiento WHERE (IdPoliza = {0} AND IdMovCFDI = {1})", IdPolizaAct, iIDCFDI)
            Else
                ' For a shared (-1) movement, this finds other linked movements of the policy
                ' whose IdMovPoliza appears in this UUID's Poliza_CFDI rows. The single ? sits in
                ' the subquery and is bound below.
                stSQL.AppendFormat("SELECT * FROM Poliza_Movimiento WHERE (IdPoliza = {0} AND IdMovPoliza <> {1} AND IdMovCFDI <> 0 AND IdMovPoliza In (SELECT IdMovPoliza FROM Poliza_CFDI WHERE IdPoliza = {0} AND UUID_CFDI = ?))", IdPolizaAct, IdMovPoliza)
            End If
            oAdaptPolz = New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
            If iIDCFDI = -1 Then oAdaptPolz.SelectCommand.Parameters.AddWithValue("@UUID", If(sUUID, ""))
            oAdaptPolz.MissingSchemaAction = MissingSchemaAction.AddWithKey
            oDSetPolz = New DataSet
            oAdaptPolz.Fill(oDSetPolz, "Poliza_Movimiento")
            stSQL.Clear()
            ' Example: movements 5 and 8 share IdMovCFDI 12. Removing 5 leaves 8, so the CFDI row
            ' stays. Removing 8 afterwards finds no rows and deletes it.
            If oDSetPolz.Tables("Poliza_Movimiento").Rows.Count <= 0 Then
                Dim oCmmm As New OleDb.OleDbCommand
                ' This deletes every row of this policy with the UUID, including the copies added
                ' for shared movements.
                stSQL.AppendFormat("DELETE * FROM Poliza_CFDI WHERE (IdPoliza = {0} AND UUID_CFDI = ?)", IdPolizaAct)
                oCmmm = New OleDb.OleDbCommand(stSQL.ToString, cnnEMA)
                oCmmm.Parameters.AddWithValue("@UUID", If(sUUID, ""))
                oCmmm.ExecuteNonQuery()
                stSQL.Clear()
            End If

            oAdaptPolz.Dispose()
            oDSetPolz.Dispose()
        End If

        stSQL.Clear()
        oAdaptPolz = Nothing
        oDSetPolz = Nothing

        'Actualizar los datos que hacen falta del Folio Fiscal
        pfrCFDI_VerifDatosXML_DatosPoliza(CFDI_LiteralSQL(sUUID) & ", " & CFDI_LiteralSQL(CS_QuitarGuiones(sUUID)))

        Exit Function
        ErrorHandler:
        If Err.Number Then sSQL = sSQL & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sSQL, MsgBoxStyle.Information, "Datos de los CFDIs de las Pólizas")
        pfrCFDI_QuitarMov = False
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Links the movements listed in sIdMovPoliza to the policy's existing Poliza_CFDI row for the
    ''' UUID. It writes the link into each movement and ties the CFDI row to a movement, adding
    ''' per-movement CFDI copies where a movement is shared. It returns True both when the CFDI row
    ''' is missing and on error, and False on success.
    ''' </summary>
    Function pfrCFDI_AgregarMov(ByVal IdPolizaAct As Long, ByVal sIdMovPoliza As String, ByVal sUUID As String) As Boolean
        On Error GoTo ErrorHandler

        Dim sSQL As String = "Error al verificar datos de los datos de los CFDIs de las Pólizas"

        'Buscar los Movs de la Póliza
        Dim stSQL As New StringBuilder
        stSQL.AppendFormat("SELECT * FROM Poliza_CFDI WHERE (IdPoliza = {0} AND UUID_CFDI = ?)", IdPolizaAct)
        Dim oAdaptCFDI As New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
        oAdaptCFDI.SelectCommand.Parameters.AddWithValue("@UUID", If(sUUID, ""))
        oAdaptCFDI.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim oDSetCFDI As New DataSet
        oAdaptCFDI.Fill(oDSetCFDI, "Poliza_CFDI")

        Dim iIdMovCFDI As Integer = 0
        Dim oRowAct As DataRow
        If oDSetCFDI.Tables("Poliza_CFDI").Rows.Count > 0 Then
            ' The first row found is the main row. Its IdMovCFDI is the value written into the
            ' movements.
            oRowAct = oDSetCFDI.Tables("Poliza_CFDI").Rows(0)
            iIdMovCFDI = oRowAct.Item("IdMovCFDI")
        Else
            oRowAct = Nothing
        End If

        ' A missing row leaves iIdMovCFDI at 0, so either test alone rejects that case. A row
        ' whose IdMovCFDI is 0 is rejected too.
        If iIdMovCFDI = 0 Or oRowAct Is Nothing Then
            oAdaptCFDI.Dispose()
            oDSetCFDI.Dispose()
            MsgBox("No se puede localizar el movimiento del Folio Fiscal / UUID dentro de la Póliza seleccionada", MsgBoxStyle.Critical, "Pólizas")
            Return True
        End If

        stSQL.Clear()
        ' sIdMovPoliza is inserted into the SQL text as is, so it must already be a
        ' comma-separated numeric list such as "3, 7".
        stSQL.AppendFormat("SELECT * FROM Poliza_Movimiento WHERE (IdPoliza = {0} AND IdMovPoliza In({1}))", IdPolizaAct, sIdMovPoliza)
        Dim oAdaptPolz As New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
        oAdaptPolz.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim oDSetPolz As New DataSet
        oAdaptPolz.Fill(oDSetPolz, "Poliza_Movimiento")

        ' With the CFDI_ConcM setting equal to "Si", the UUID is prepended to an existing Concepto
        ' instead of leaving it unchanged.
        Dim boCFDIconcM As Boolean = (pfrEM_Config("CFDI_ConcM") = "Si")
        For Each oDRow As DataRow In oDSetPolz.Tables("Poliza_Movimiento").Rows
            ' A movement already marked -1 is not edited, but it still goes through the
            ' Poliza_CFDI steps that follow.
            If oDRow.Item("IdMovCFDI") <> -1 Then
                Dim oCmmb As New OleDb.OleDbCommandBuilder(oAdaptPolz)
                oDRow.BeginEdit()
                'Si el movimiento ya tenía otro CFDI asociado, marcarlo como compartido
                If oDRow.Item("IdMovCFDI") <> 0 And oDRow.Item("IdMovCFDI") <> iIdMovCFDI Then
                    oDRow.Item("IdMovCFDI") = -1
                Else
                    oDRow.Item("IdMovCFDI") = iIdMovCFDI
                End If
                ' A Concepto of "-" or empty becomes the UUID. With the setting on, "Pago" becomes
                ' "uuid, Pago", and otherwise it stays "Pago".
                If oDRow.Item("Concepto") = "-" Or oDRow.Item("Concepto") = "" Then
                    oDRow.Item("Concepto") = sUUID
                ElseIf boCFDIconcM Then
                    oDRow.Item("Concepto") = sUUID & ", " & oDRow.Item("Concepto")
                End If
                oDRow.EndEdit()
                oAdaptPolz.Update(oDSetPolz, "Poliza_Movimiento")
                oDSetPolz.AcceptChanges()
            End If
            ' If the main row is not yet tied to a movement, the first movement processed becomes
            ' its IdMovPoliza. The Fill afterwards reloads the table so the Select below sees
            ' stored values.
            If oRowAct.Item("IdMovPoliza") = 0 Then
                Dim oCmmb As New OleDb.OleDbCommandBuilder(oAdaptCFDI)
                oRowAct.BeginEdit()
                oRowAct.Item("IdMovPoliza") = oDRow.Item("IdMovPoliza")
                oRowAct.EndEdit()
                oAdaptCFDI.Update(oDSetCFDI, "Poliza_CFDI")
                oDSetCFDI.AcceptChanges()
                oAdaptCFDI.Fill(oDSetCFDI, "Poliza_CFDI")
            End If

            ' A shared movement that is not the main row's movement gets its own Poliza_CFDI row,
            ' whose fields are copied from the main row.
            If (oDRow.Item("IdMovCFDI") = -1 And oRowAct.Item("IdMovPoliza") <> oDRow.Item("IdMovPoliza")) Then
                stSQL.Clear()
                stSQL.AppendFormat("IdMovPoliza = {0}", oDRow.Item("IdMovPoliza"))
                ' The local table holds only this policy's rows for this UUID, so this checks
                ' whether the movement already has a copy of this UUID.
                Dim aRows() As DataRow = oDSetCFDI.Tables("Poliza_CFDI").Select(stSQL.ToString)
                If aRows Is Nothing OrElse aRows.Length = 0 Then
                    Dim oCmmb As New OleDb.OleDbCommandBuilder(oAdaptCFDI)
                    ReDim aRows(0)
                    aRows(0) = oDSetCFDI.Tables("Poliza_CFDI").NewRow
                    aRows(0).BeginEdit()
                    aRows(0).Item("IdPoliza") = IdPolizaAct
                    aRows(0).Item("IdMovPoliza") = oDRow.Item("IdMovPoliza")
                    aRows(0).Item("IdXML") = oRowAct.Item("IdXML")
                    aRows(0).Item("IdClie") = 0
                    aRows(0).Item("IdProv") = 0
                    aRows(0).Item("Tipo_CFDI") = oRowAct.Item("Tipo_CFDI")
                    aRows(0).Item("UUID_CFDI") = oRowAct.Item("UUID_CFDI")
                    aRows(0).Item("RFC") = oRowAct.Item("RFC")
                    aRows(0).Item("Emisor") = oRowAct.Item("Emisor")
                    aRows(0).Item("RFC_Receptor") = oRowAct.Item("RFC_Receptor")
                    aRows(0).Item("Receptor") = oRowAct.Item("Receptor")
                    aRows(0).Item("MontoTotal") = oRowAct.Item("MontoTotal")
                    aRows(0).Item("Moneda") = oRowAct.Item("Moneda")
                    aRows(0).Item("TipCamb") = oRowAct.Item("TipCamb")
                    aRows(0).Item("FechaCertificacion") = oRowAct.Item("FechaCertificacion")
                    aRows(0).Item("Trasladados") = oRowAct.Item("Trasladados")
                    aRows(0).Item("Retenciones") = oRowAct.Item("Retenciones")
                    aRows(0).EndEdit()
                    oDSetCFDI.Tables("Poliza_CFDI").Rows.Add(aRows(0))
                    ' Errors from this refill are ignored, and the error handler is restored
                    ' before the insert is saved.
                    On Error Resume Next
                    oAdaptCFDI.Fill(oDSetCFDI, "Poliza_CFDI")
                    On Error GoTo ErrorHandler
                    oAdaptCFDI.Update(oDSetCFDI, "Poliza_CFDI")
                    oDSetCFDI.AcceptChanges()
                End If
                aRows = Nothing
            End If
        Next

        oAdaptPolz.Dispose()
        oDSetPolz.Dispose()
        oAdaptCFDI.Dispose()
        oDSetCFDI.Dispose()
        oAdaptPolz = Nothing
        oDSetPolz = Nothing
        oAdaptCFDI = Nothing
        oDSetCFDI = Nothing

        'Actualizar los datos que hacen falta del Folio Fiscal
        pfrCFDI_VerifDatosXML_DatosPoliza(CFDI_LiteralSQL(sUUID) & ", " & CFDI_LiteralSQL(CS_QuitarGuiones(sUUID)))

        Exit Function
        ErrorHandler:
        If Err.Number Then sSQL = sSQL & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sSQL, MsgBoxStyle.Information, "Datos de los CFDIs de las Pólizas")
        pfrCFDI_AgregarMov = False
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Checks whether the UUID, as given or in its CS_QuitarGuiones form, is already loaded in
    ''' another policy, optionally of the same type. If it is, the user is asked whether to load it
    ''' anyway. The result is True when the user answers anything but Yes, and also on error. It is
    ''' False when no match exists or the user confirms.
    ''' </summary>
    Function pfrCFDI_VerifExist(ByVal IdPolizaAct As Long, ByVal sTipoPoliza As String, ByVal sUUID As String) As Boolean
        On Error GoTo ErrorHandler

        Dim sSQL As String = "Error al actualizar los datos de las CFDIs"
        Dim stSQL As New StringBuilder
        ' The WHERE opens a parenthesis that the next lines close, placing the optional type test
        ' inside it. The parameters must be added in the order of the ? marks: UUID,
        ' CS_QuitarGuiones form, then type.
        stSQL.AppendFormat("SELECT Poliza_CFDI.IdMovCFDI, Poliza_CFDI.UUID_CFDI, Poliza.IdPoliza, Poliza.TipoPoliza, Poliza.NumPoliza, Poliza.FechaPoliza FROM Poliza_CFDI INNER JOIN Poliza ON Poliza_CFDI.IdPoliza = Poliza.IdPoliza WHERE ((Poliza_CFDI.UUID_CFDI = ? OR Poliza_CFDI.UUID_CFDI = ?) AND Poliza.IdPoliza <> {0}", IdPolizaAct)
        If sTipoPoliza <> "" Then
            stSQL.Append(" AND Poliza.TipoPoliza = ?)")
        Else
            stSQL.Append(")")
        End If

        Dim oAdaptCFDI As New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
        oAdaptCFDI.SelectCommand.Parameters.AddWithValue("@UUID", If(sUUID, ""))
        oAdaptCFDI.SelectCommand.Parameters.AddWithValue("@UUIDSinGuiones", If(CS_QuitarGuiones(sUUID), ""))
        If sTipoPoliza <> "" Then oAdaptCFDI.SelectCommand.Parameters.AddWithValue("@TipoPoliza", sTipoPoliza)
        oAdaptCFDI.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim oDSetCFDI As New DataSet
        oAdaptCFDI.Fill(oDSetCFDI, "Poliza_CFDI")
        stSQL.Clear()

        Dim boOK As Boolean = False
        If oDSetCFDI.Tables("Poliza_CFDI").Rows.Count > 0 Then
            ' Only the first matching policy is named in the question, even when several hold the
            ' UUID.
            Dim oRow As DataRow = oDSetCFDI.Tables("Poliza_CFDI").Rows(0)
            stSQL.AppendFormat("El CFDI {0} ya ha sido cargado en la Póliza de {1} número {2} de fecha {3}", sUUID, pfrEM_TipoPolizaStr(oRow("TipoPoliza")), Format(oRow("NumPoliza"), "0"), pffFecha(oRow("FechaPoliza"), "FSL", True))
            stSQL.AppendLine()
            stSQL.Append("¿ Desea cargar el CFDI de todas maneras a la Póliza actual ?")
            If MsgBox(stSQL.ToString, MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Carga de archivos CFDI") <> MsgBoxResult.Yes Then
                boOK = True
            End If
        End If

        oAdaptCFDI.Dispose()
        oAdaptCFDI = Nothing
        oDSetCFDI.Dispose()
        oDSetCFDI = Nothing

        ' Returning here keeps the normal path from falling into the error handler.
        Return boOK

        ErrorHandler:
        If Err.Number Then sSQL = sSQL & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sSQL, MsgBoxStyle.Critical, "Verificación de archivos CFDIs")
        pfrCFDI_VerifExist = False
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Re-checks which Poliza_CFDI rows of a policy are still in use. A row is kept if its
    ''' IdMovCFDI appears on a movement (other than 0 and -1), or if it belongs to a movement marked
    ''' -1. When boQuitarCFDIsmov is True the other rows are deleted. Every UUID of the policy is
    ''' then passed to pfrCFDI_VerifDatosXML_DatosPoliza. It returns False on success and True on
    ''' error.
    ''' </summary>
    Function pfrCFDI_VerifPoliza(ByVal IdPolizaAct As Long, ByVal boQuitarCFDIsmov As Boolean) As Boolean
        On Error GoTo ErrorHandler

        Dim sSQL As String = "Error al verificar datos de los datos de los CFDIs de las Pólizas"

        'Buscar los Movs de la Póliza
        Dim stSQL As New StringBuilder
        ' GROUP BY makes each IdMovCFDI appear once in the keep list.
        stSQL.AppendFormat("SELECT IdPoliza, IdMovCFDI FROM Poliza_Movimiento WHERE (IdPoliza = {0} AND IdMovCFDI <> -1 AND IdMovCFDI <> 0) GROUP BY IdPoliza, IdMovCFDI", IdPolizaAct)
        Dim oAdaptPolz As New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
        oAdaptPolz.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim oDSetPolz As New DataSet
        oAdaptPolz.Fill(oDSetPolz, "Poliza_Movimiento")

        Dim arAMantener As New ArrayList
        Dim arTodosUUID As New ArrayList
        For Each oDRow As DataRow In oDSetPolz.Tables("Poliza_Movimiento").Rows
            arAMantener.Add(oDRow.Item("IdMovCFDI"))
        Next

        oAdaptPolz.Dispose()
        oDSetPolz.Dispose()

        'Verificar si hay Movs con que relacionar que se hayan creado dentro de esta misma Póliza
        stSQL.Clear()
        stSQL.AppendFormat("SELECT IdPoliza, IdMovPoliza FROM Poliza_Movimiento WHERE (IdPoliza = {0} AND IdMovCFDI = -1)", IdPolizaAct)
        oAdaptPolz = New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
        oAdaptPolz.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDSetPolz = New DataSet
        oAdaptPolz.Fill(oDSetPolz, "Poliza_Movimiento")

        'Obtener el ID del CFDI
        Dim arIdMovPoliza As New ArrayList
        For Each oDRow As DataRow In oDSetPolz.Tables("Poliza_Movimiento").Rows
            arIdMovPoliza.Add(oDRow("IdMovPoliza"))
        Next

        oAdaptPolz.Dispose()
        oDSetPolz.Dispose()

        If arIdMovPoliza.Count > 0 Then
            stSQL.Clear()
            ' Rows whose IdMovPoliza is a shared movement keep their own IdMovCFDI.
            stSQL.AppendFormat("SELECT IdMovCFDI, IdPoliza, IdMovPoliza FROM Poliza_CFDI WHERE (IdPoliza = {0} AND IdMovPoliza In ({1}))", IdPolizaAct, Join(arIdMovPoliza.ToArray, ","))
            oAdaptPolz = New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
            oAdaptPolz.MissingSchemaAction = MissingSchemaAction.AddWithKey
            oDSetPolz = New DataSet
            oAdaptPolz.Fill(oDSetPolz, "Poliza_CFDI")
            For Each oDRow As DataRow In oDSetPolz.Tables("Poliza_CFDI").Rows
                arAMantener.Add(oDRow.Item("IdMovCFDI"))
            Next
            oAdaptPolz.Dispose()
            oDSetPolz.Dispose()
        End If

        stSQL.Clear()
        stSQL.AppendFormat("SELECT * FROM Poliza_CFDI WHERE (IdPoliza = {0})", IdPolizaAct)
        oAdaptPolz = New OleDb.OleDbDataAdapter(stSQL.ToString, cnnEMA)
        oAdaptPolz.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDSetPolz = New DataSet
        oAdaptPolz.Fill(oDSetPolz, "Poliza_CFDI")
        For Each oDRow As DataRow In oDSetPolz.Tables("Poliza_CFDI").Rows
            ' Rows with a null UUID are skipped. Each UUID adds two literals, as stored and in its
            ' CS_QuitarGuiones form.
            If oDRow("UUID_CFDI") IsNot Nothing And Not IsDBNull(oDRow("UUID_CFDI")) Then
                arTodosUUID.Add(CFDI_LiteralSQL(oDRow("UUID_CFDI")))
                arTodosUUID.Add(CFDI_LiteralSQL(CS_QuitarGuiones(oDRow("UUID_CFDI"))))
            End If
        Next

        oAdaptPolz.Dispose()
        oDSetPolz.Dispose()

        ' The "-100" entry keeps Not In valid. With nothing else to keep, every row of the policy
        ' except any holding -100 is deleted.
        If arAMantener.Count = 0 Then arAMantener.Add("-100")

        If boQuitarCFDIsmov Then
            stSQL.Clear()
            Dim oCmmm As New OleDb.OleDbCommand
            ' Example: movements carry 12 and 15, and shared movement 7 owns a row with 20. Rows
            ' 12, 15 and 20 stay, and a row with 18 is removed.
            stSQL.AppendFormat("DELETE * FROM Poliza_CFDI WHERE (IdPoliza = {0} AND IdMovCFDI Not In({1}))", IdPolizaAct, Join(arAMantener.ToArray, ","))
            oCmmm = New OleDb.OleDbCommand(stSQL.ToString, cnnEMA)
            oCmmm.ExecuteNonQuery()
        End If

        oAdaptPolz = Nothing
        oDSetPolz = Nothing

        'Actualizar los datos que hacen falta del Folio Fiscal
        pfrCFDI_VerifDatosXML_DatosPoliza(Join(arTodosUUID.ToArray, ","))

        Exit Function
        ErrorHandler:
        If Err.Number Then sSQL = sSQL & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sSQL, MsgBoxStyle.Information, "Datos de los CFDIs de las Pólizas")
        pfrCFDI_VerifPoliza = False
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes and doubles any quote inside it, so O'Brien becomes
    ''' 'O''Brien'. Nothing and DBNull both convert to an empty string, giving ''.
    ''' </summary>
    Private Function CFDI_LiteralSQL(ByVal oValor As Object) As String
        Return "'" & Convert.ToString(oValor).Replace("'", "''") & "'"
    End Function

#End Region

End Module

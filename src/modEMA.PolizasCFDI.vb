' Reads and repairs the links between póliza movements (Poliza_Movimiento) and their CFDI records
' (Poliza_CFDI) through OleDb queries on the shared cnnEMA connection. Each function builds its
' SQL as a string, fills a new DataSet and reports failures in a message box instead of throwing.
' The return conventions differ. The DataSet loader and the repair routine return False on success
' and True on error. The existence and assignment checks return True for their positive outcome
' and False on error. The repair routine writes back through OleDbCommandBuilder commands, which
' rely on the key schema that every adapter requests with AddWithKey.
Imports System.Data.OleDb
Imports System.Math
Imports System.Text
Imports Newtonsoft
Imports System.Web.HttpUtility
Imports System.IO.Compression
Imports ZenroRel.modFac_CFD_CDI


Partial Module modEMA

    ''' <summary>
    ''' Loads each movement with its account number and name and any linked CFDI UUID into a new
    ''' table named Poliza_Movimiento. Returns False on success and True after showing the error. On
    ''' success dsPolMov is replaced, not merged, so a previous DataSet held by the caller is
    ''' dropped.
    ''' </summary>
    Public Function pfrPolMovCC_DataSet5(ByRef dsPolMov As DataSet, ByVal sFiltro As String, ByVal sUUID As String) As Boolean
        'Regresa fAlse Si no hay problemas al abrir el DataSet de Catalogo_Cuentas con los parametros dados
        On Error GoTo L_Err
        Dim sErr As String
        Dim sConsulta As String, daPolMov As OleDb.OleDbDataAdapter


        sErr = "Error al verificar datos de los Movimientos de las Pólizas"
        sConsulta = "SELECT Poliza_Movimiento.*, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.CtaEspecial, Poliza_CFDI.UUID_CFDI"
        sConsulta += " FROM (Poliza_Movimiento LEFT JOIN Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta)"
        If sUUID <> "" Then
            ' The UUID filter sits inside the joined subquery, so movements with another UUID or
            ' no CFDI still come back, with a null UUID_CFDI, instead of being dropped. Single
            ' quotes are doubled so the literal stays intact. Because the join matches on
            ' IdMovCFDI or IdMovPoliza, a movement can appear once for each matching CFDI row.
            sConsulta += " LEFT JOIN (SELECT * FROM Poliza_CFDI WHERE (Poliza_CFDI.UUID_CFDI = '" & sUUID.Replace("'", "''") & "')) AS Poliza_CFDI ON (Poliza_CFDI.IdMovCFDI = Poliza_Movimiento.IdMovCFDI Or Poliza_CFDI.IdMovPoliza = Poliza_Movimiento.IdMovPoliza)"
        Else
            sConsulta += " LEFT JOIN Poliza_CFDI ON (Poliza_CFDI.IdMovCFDI = Poliza_Movimiento.IdMovCFDI Or Poliza_CFDI.IdMovPoliza = Poliza_Movimiento.IdMovPoliza)"
        End If
        ' sFiltro is inserted as raw SQL and may use columns from any of the joined tables.
        If sFiltro <> "" Then sConsulta += " WHERE (" & sFiltro & ")"

        daPolMov = New OleDbDataAdapter(sConsulta, cnnEMA)
        ' AddWithKey brings the primary key into the filled table, so rows can be found by key and
        ' update commands can be generated from it.
        daPolMov.MissingSchemaAction = MissingSchemaAction.AddWithKey

        dsPolMov = New DataSet()
        daPolMov.Fill(dsPolMov, "Poliza_Movimiento")


        Return False

' This label follows the Return, so only an error reaches it. Err.Number is then nonzero and its
' details are added to the message.
L_Err:
        If Err.Number Then sErr &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sErr, MsgBoxStyle.Information, "Datos de los Movimientos de las Pólizas")
        Return True
    End Function

    ''' <summary>
    ''' Reports whether any dated movement uses account IdCta, where -1 means any account, and puts
    ''' a description of the earliest matching póliza in sDatos. Returns True when one was found and
    ''' False when none exists or on error.
    ''' </summary>
    Public Function pfrPolMovCC_VerifExist(ByVal IdCta As Long, ByRef sDatos As String) As Boolean
        'Regresa fAlse Si no hay problemas al abrir el DataSet de Poliza_Movimiento con los parametros dados
        On Error GoTo L_Err
        Dim sErr As String
        Dim sConsulta As String, daPolMov As OleDb.OleDbDataAdapter
        Dim dsPolMov As DataSet
        Dim oRow As DataRow

        sDatos = ""
        sErr = "Error al verificar datos de los Movimientos de las Pólizas"
        ' Only the first row is used, so TOP 3 with the ORDER BY simply yields the earliest
        ' FechaPoliza. The date condition leaves out pólizas whose FechaRegistro is null or not
        ' after 1/1/1900.
        sConsulta = "SELECT TOP 3 Poliza_Movimiento.IdPoliza, Poliza_Movimiento.IdCta, Poliza.FechaRegistro, Poliza_Tipos.Tipo, Poliza.NumPoliza, Poliza.FechaPoliza"
        sConsulta += " FROM (Poliza INNER JOIN Poliza_Movimiento On Poliza.IdPoliza = Poliza_Movimiento.IdPoliza) INNER JOIN Poliza_Tipos On Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza"
        If IdCta <> -1 Then
            sConsulta += " WHERE (Poliza_Movimiento.IdCta = " & IdCta & " And Poliza.FechaRegistro > #1/1/1900#)"
        Else
            sConsulta += " WHERE (Poliza.FechaRegistro > #1/1/1900#)"
        End If
        sConsulta += " ORDER BY Poliza.FechaPoliza"

        daPolMov = New OleDbDataAdapter(sConsulta, cnnEMA)
        daPolMov.MissingSchemaAction = MissingSchemaAction.AddWithKey

        dsPolMov = New DataSet()
        daPolMov.Fill(dsPolMov, "Poliza_Movimiento")

        If dsPolMov.Tables("Poliza_Movimiento").Rows.Count > 0 Then
            oRow = dsPolMov.Tables("Poliza_Movimiento").Rows(0)
            sDatos = "Póliza " & oRow("Tipo") & " Número " & oRow("NumPoliza") & " del día " & pffFecha(CDate(oRow("FechaPoliza")), "FSL", True)
        End If


        daPolMov.Dispose()
        dsPolMov.Dispose()
        daPolMov = Nothing
        dsPolMov = Nothing

        ' sDatos was cleared at the start, so it is non-empty only if a row was found.
        Return (sDatos <> "")

L_Err:
        If Err.Number Then sErr &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sErr, MsgBoxStyle.Information, "Datos de los Movimientos de las Pólizas")
        Return False
    End Function

    ''' <summary>
    ''' Repairs movements whose IdMovCFDI points to a Poliza_CFDI row of a different póliza, so that
    ''' each one ends up linked to a CFDI row with the same UUID inside its own póliza. Returns
    ''' False when done and True after reporting an error. The first error stops the run, and
    ''' movements already updated stay updated.
    ''' </summary>
    Public Function pfrPolMov_CFDI_Verif() As Boolean
        'Regresa False Si no hay problemas 
        On Error GoTo L_Err
        Dim sErr As String, sConsulta As System.Text.StringBuilder
        Dim daMov As OleDbDataAdapter, dsMov As DataSet
        Dim daPMC As OleDbDataAdapter, dsPMC As DataSet
        Dim daPolMov As OleDbDataAdapter, dsPolMov As DataSet
        Dim drPolMov As DataRow, drPMC As DataRow


        sErr = "Error al abrir los movimientos de Pólizas con referencia a sus CFDIs"
        sConsulta = New System.Text.StringBuilder()
        sConsulta.Append("SELECT Poliza_Movimiento.IdMovPoliza, Poliza_Movimiento.IdPoliza, Poliza_Movimiento.IdCta, Poliza_Movimiento.IdMovCFDI, Poliza_CFDI.IdXML, Poliza_CFDI.IdClie, Poliza_CFDI.IdProv, Poliza_CFDI.Tipo_CFDI, Poliza_CFDI.UUID_CFDI, Poliza_CFDI.RFC, Poliza_CFDI.MontoTotal, Poliza_CFDI.Moneda, Poliza_CFDI.TipCamb, Poliza_CFDI.Emisor, Poliza_CFDI.RFC_Receptor, Poliza_CFDI.Receptor, Poliza_CFDI.FechaCertificacion, Poliza_CFDI.Trasladados, Poliza_CFDI.Retenciones,")
        sConsulta.Append(" Poliza_CFDI.Receptor, Poliza_CFDI.FechaCertificacion, Poliza_CFDI.Trasladados, Poliza_CFDI.Retenciones")
        sConsulta.Append(" FROM Poliza_Movimiento INNER JOIN Poliza_CFDI ON Poliza_Movimiento.IdMovCFDI = Poliza_CFDI.IdMovCFDI")
        ' Only links with a non-empty UUID that cross into another póliza are selected. The CFDI
        ' columns are fetched too, so a new row can be copied from them later.
        sConsulta.Append(" WHERE (Poliza_Movimiento.IdPoliza <> Poliza_CFDI.IdPoliza AND Poliza_CFDI.UUID_CFDI <> '')")
        daMov = New OleDbDataAdapter(sConsulta.ToString, cnnEMA)
        daMov.MissingSchemaAction = MissingSchemaAction.AddWithKey

        dsMov = New DataSet()
        daMov.Fill(dsMov, "Poliza_Movimiento")

        For Each drMov As DataRow In dsMov.Tables("Poliza_Movimiento").Rows
            sErr = "Error al abrir los movimientos de CFDIs en Pólizas. UUID: " & drMov("UUID_CFDI") & " - MP: " & drMov("IdMovPoliza")
            sConsulta.Clear()

            'Agregar movimiento de CFDI...
            sConsulta.AppendFormat("SELECT * FROM Poliza_CFDI WHERE (IdPoliza = {0} AND UUID_CFDI = '{1}' AND IdMovPoliza In(-1, 0, {2})) ORDER BY IdMovPoliza", drMov("IdPoliza"), drMov("UUID_CFDI").ToString().Replace("'", "''"), drMov("IdMovPoliza"))
            daPMC = New OleDbDataAdapter(sConsulta.ToString, cnnEMA)
            daPMC.MissingSchemaAction = MissingSchemaAction.AddWithKey

            dsPMC = New DataSet()
            daPMC.Fill(dsPMC, "Poliza_CFDI")

            sErr = "Error al abrir los movimientos de Pólizas. UUID: " & drMov("UUID_CFDI") & " - MP: " & drMov("IdMovPoliza")
            sConsulta.Clear()

            'Modificando la póliza de destino...
            sConsulta.AppendFormat("SELECT * FROM Poliza_Movimiento WHERE (IdMovPoliza = {0})", drMov("IdMovPoliza"))
            daPolMov = New OleDbDataAdapter(sConsulta.ToString, cnnEMA)
            daPolMov.MissingSchemaAction = MissingSchemaAction.AddWithKey

            dsPolMov = New DataSet()
            daPolMov.Fill(dsPolMov, "Poliza_Movimiento")

            ' If the movement row no longer exists, nothing is changed for this link.
            If dsPolMov.Tables("Poliza_Movimiento").Rows.Count = 0 Then Continue For

            drPolMov = dsPolMov.Tables("Poliza_Movimiento").Rows(0)

            sErr = "Modificando los movimientos de CFDIs en Pólizas. UUID: " & drMov("UUID_CFDI") & " - MP: " & drMov("IdMovPoliza")

            Dim cbuCtb As New OleDbCommandBuilder
            Dim drMovOK As Boolean = False
            ' Only the first candidate is used, because the loop exits after one pass. It acts as
            ' "take row 0 if there is one".
            For Each drPMC In dsPMC.Tables("Poliza_CFDI").Rows
                'Si la póliza de origen existe avisar si se modifica...
                If drPMC("IdMovPoliza") <> -1 Then
                    ' A command builder attached to the adapter supplies the UPDATE command that
                    ' Update needs, keyed on the primary key fetched with AddWithKey.
                    cbuCtb = New OleDbCommandBuilder(daPMC)
                    drPMC.BeginEdit()
                    'Referenciando el mivimiento de la póliza de origen al de destino... 
                    drPMC("IdMovPoliza") = If(drPMC("IdMovPoliza") = 0, drMov("IdMovPoliza"), -1)
                    drPMC.EndEdit()
                    daPMC.Update(dsPMC, "Poliza_CFDI")
                    dsPMC.AcceptChanges()
                End If

                cbuCtb = New OleDbCommandBuilder(daPolMov)
                drPolMov.BeginEdit()
                'Referenciando el mivimiento de la poóza de destino al de origen... 
                drPolMov("IdMovCFDI") = drPMC("IdMovCFDI")
                drPolMov.EndEdit()
                daPolMov.Update(dsPolMov, "Poliza_Movimiento")
                dsPolMov.AcceptChanges()

                drMovOK = True
                Exit For
            Next
            ' A candidate was linked, so the insert path below is skipped.
            If drMovOK Then Continue For

            sErr = "Modificando (2) los movimientos de CFDIs en Pólizas. UUID: " & drMov("UUID_CFDI") & " - MP: " & drMov("IdMovPoliza")

            'Si la póliza de origen no existe
            drPMC = dsPMC.Tables("Poliza_CFDI").NewRow()
            cbuCtb = New OleDbCommandBuilder(daPMC)
            drPMC.BeginEdit()
            drPMC("IdPoliza") = drMov("IdPoliza")
            drPMC("IdMovPoliza") = drMov("IdMovPoliza")
            drPMC("IdXML") = drMov("IdXML")
            drPMC("IdClie") = drMov("IdClie")
            drPMC("IdProv") = drMov("IdProv")
            drPMC("Tipo_CFDI") = drMov("Tipo_CFDI")
            drPMC("UUID_CFDI") = drMov("UUID_CFDI")
            drPMC("RFC") = drMov("RFC")
            drPMC("MontoTotal") = drMov("MontoTotal")
            drPMC("Moneda") = drMov("Moneda")
            drPMC("TipCamb") = drMov("TipCamb")
            drPMC("Emisor") = drMov("Emisor")
            drPMC("RFC_Receptor") = drMov("RFC_Receptor")
            drPMC("Receptor") = drMov("Receptor")
            drPMC("FechaCertificacion") = drMov("FechaCertificacion")
            drPMC("Trasladados") = drMov("Trasladados")
            drPMC("Retenciones") = drMov("Retenciones")

            drPMC.EndEdit()
            dsPMC.Tables("Poliza_CFDI").Rows.Add(drPMC)
            daPMC.Update(dsPMC, "Poliza_CFDI")
            dsPMC.AcceptChanges()

            dsPMC.Dispose()
            daPMC.Dispose()

            sErr = "Modificando (3) los movimientos de CFDIs en Pólizas. UUID: " & drMov("UUID_CFDI") & " - MP: " & drMov("IdMovPoliza")
            sConsulta.Clear()
            ' The inserted row is read back by póliza, UUID and movement to learn the IdMovCFDI
            ' the database gave it. If the row is not found, the movement keeps its old link.
            sConsulta.AppendFormat("SELECT * FROM Poliza_CFDI WHERE (IdPoliza = {0} AND UUID_CFDI = '{1}' AND IdMovPoliza = {2}) ORDER BY IdMovPoliza", drMov("IdPoliza"), drMov("UUID_CFDI").ToString().Replace("'", "''"), drMov("IdMovPoliza"))
            daPMC = New OleDbDataAdapter(sConsulta.ToString, cnnEMA)
            daPMC.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsPMC = New DataSet
            daPMC.Fill(dsPMC, "Poliza_CFDI")

            If dsPMC.Tables("Poliza_CFDI").Rows.Count = 0 Then
                Continue For
            End If

            drPMC = dsPMC.Tables("Poliza_CFDI").Rows(0)

            cbuCtb = New OleDbCommandBuilder(daPolMov)
            drPolMov.BeginEdit()
            'Referenciando el mivimiento de la poóza de destino al de origen... 
            drPolMov("IdMovCFDI") = drPMC("IdMovCFDI")
            drPolMov.EndEdit()
            daPolMov.Update(dsPolMov, "Poliza_Movimiento")
            dsPolMov.AcceptChanges()

            dsPMC.Dispose()
            daPMC.Dispose()
            dsPolMov.Dispose()
            daPolMov.Dispose()
        Next

        ' Reached only after every selected movement has been processed without error.
        Return False

L_Err:
        If Err.Number Then sErr &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sErr, MsgBoxStyle.Information, "Datos de los Movimientos de las Pólizas")
        Return True
        Resume

    End Function

    ''' <summary>
    ''' Returns the IdMovCFDI values of the CFDI rows assigned to the given póliza and movement,
    ''' joined by "|", for example "12|15". Returns "0" when there are none or when the query fails.
    ''' </summary>
    Public Function pfrPolMov_MovCFDIs(ByVal IdPoliza As Long, ByVal IdMovPoliza As Long) As String
        'Regresa los Movimientos de CFDIs de la Póliza y el Movimiento de la Póliza
        Dim sMCFDIs As String
        Try
            Dim sConsulta As New System.Text.StringBuilder
            Dim daMov As OleDbDataAdapter, dsMov As DataSet


            sConsulta.AppendFormat("SELECT IdMovCFDI, IdPoliza, IdMovPoliza FROM Poliza_CFDI WHERE (IdPoliza = {0} And IdMovPoliza = {1})", IdPoliza, IdMovPoliza)
            daMov = New OleDbDataAdapter(sConsulta.ToString, cnnEMA)
            daMov.MissingSchemaAction = MissingSchemaAction.AddWithKey

            dsMov = New DataSet()
            daMov.Fill(dsMov, "Poliza_CFDI")

            sConsulta.Clear()
            ' The first id is written bare and each later one gets a "|" prefix, so no separator
            ' leads or trails.
            For Each drMov As DataRow In dsMov.Tables("Poliza_CFDI").Rows
                If sConsulta.Length = 0 Then
                    sConsulta.AppendFormat("{0}", drMov("IdMovCFDI"))
                Else
                    sConsulta.AppendFormat("|{0}", drMov("IdMovCFDI"))
                End If
            Next

            daMov.Dispose()
            dsMov.Dispose()
            daMov = Nothing
            dsMov = Nothing

            ' An empty list becomes "0", the same value returned on error, so the result is never
            ' an empty string.
            If sConsulta.Length = 0 Then sConsulta.Append("0")
            sMCFDIs = sConsulta.ToString

        Catch ex As Exception
            Dim sErr As String = "Error al verificar datos CFDI de los Movimientos de las Pólizas" _
                                   & vbNewLine & "Error: " & ex.Message

            MsgBox(sErr, MsgBoxStyle.Information, "Datos de los Movimientos de las Pólizas")
            sMCFDIs = "0"
        End Try

        Return sMCFDIs
    End Function

    ''' <summary>
    ''' Returns True when every CFDI row of the period's dated pólizas is tied to a movement that
    ''' links back to a CFDI. Otherwise it returns False and describes the first such póliza in
    ''' sDatos. Errors also return False, so False alone does not prove that unassigned CFDIs exist.
    ''' sDatos is left unchanged when all CFDIs are assigned.
    ''' </summary>
    Public Function pfrPol_VerifCFDIs_Asig(ByVal iPeriodo As Integer, ByRef sDatos As String) As Boolean
        'Regresa VERDADERO Si todos lo CFDIs de la Póliza estan asignados
        On Error GoTo L_Err
        Dim sErr As String
        Dim sConsulta As String, daCFDI As OleDb.OleDbDataAdapter
        Dim dsCFDI As DataSet, oRow As DataRow

        sErr = "Error al verificar datos de los CFDIs de las Pólizas"
        sConsulta = "SELECT Poliza_CFDI.IdMovCFDI, Poliza_CFDI.IdPoliza, Poliza.Periodo, Poliza_CFDI.IdMovPoliza, Poliza_CFDI.Tipo_CFDI, Poliza_CFDI.UUID_CFDI, Poliza_CFDI.RFC, Poliza.FechaRegistro, Poliza.TipoPoliza, Poliza.NumPoliza, Poliza.FechaPoliza"
        sConsulta += " FROM (Poliza_CFDI LEFT JOIN Poliza ON Poliza_CFDI.IdPoliza = Poliza.IdPoliza) LEFT JOIN Poliza_Movimiento ON Poliza_CFDI.IdMovPoliza = Poliza_Movimiento.IdMovPoliza"
        ' A CFDI counts as unassigned when no movement has its IdMovPoliza, or when that
        ' movement's IdMovCFDI is null. The Periodo condition on the left-joined Poliza also drops
        ' CFDI rows that have no póliza.
        sConsulta += " WHERE (Poliza.Periodo = " & iPeriodo & " And (Poliza_Movimiento.IdMovCFDI Is Null) And Poliza.FechaRegistro > #1/1/1900#)"

        daCFDI = New OleDbDataAdapter(sConsulta, cnnEMA)
        daCFDI.MissingSchemaAction = MissingSchemaAction.AddWithKey

        dsCFDI = New DataSet()
        daCFDI.Fill(dsCFDI, "Poliza_CFDI")

        Dim bCFDIsOK As Boolean = True
        If dsCFDI.Tables("Poliza_CFDI").Rows.Count > 0 Then
            bCFDIsOK = False
            oRow = dsCFDI.Tables("Poliza_CFDI").Rows(0)
            ' The póliza type is turned into text by modDef.pfrEM_TipoPolizaStr, and the date is
            ' formatted by pffFecha.
            sDatos = "Póliza " & modDef.pfrEM_TipoPolizaStr(oRow("TipoPoliza")) & " Número " & oRow("NumPoliza") & " del día " & pffFecha(CDate(oRow("FechaPoliza")), "FSL", True)
        End If

        daCFDI.Dispose()
        dsCFDI.Dispose()
        daCFDI = Nothing
        dsCFDI = Nothing
        Return bCFDIsOK

L_Err:
        If Err.Number Then sErr &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sErr, MsgBoxStyle.Information, "Datos de los CFDIs de las Pólizas")
        Return False
    End Function

End Module

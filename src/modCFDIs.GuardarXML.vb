' Saves CFDI data into the CFDIs table through the OleDb connection cnnCFDIs and keeps per-row
' status flags consistent. pfrCFDI_Veificar finds UUIDs stored more than once and sets the
' Duplicado flags. pfrCFDI_GuardarXML takes one column of a string matrix and looks up its UUID.
' If a row exists, it updates the row's status, taxes and cancelled flag; if not, it inserts a new
' row with the XML text read from disk. Both functions catch errors with On Error, show a message
' box and return a failure value instead of raising.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Compression
Imports System.Math
Imports System.Net.Http
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports ACEcalCore
Partial Module modCFDIs

    ''' <summary>
    ''' Marks duplicates per UUID. The first row read for a UUID gets Duplicado False and every
    ''' later row gets True, so three rows become False, True, True. A row is written only when its
    ''' flag changes. Returns False after showing any error.
    ''' </summary>
    Public Function pfrCFDI_Veificar() As Boolean
        On Error GoTo Problema
        Dim Problema As String = "Error al abrir el archivo la base de datos de los CFDIs"
        Dim sSQL As String = "SELECT CFDIs.UUID_CFDI, Count(CFDIs.IdXML) AS Cant FROM CFDIs GROUP BY CFDIs.UUID_CFDI HAVING (Count(CFDIs.IdXML)>1)"
        Dim daAmarres As New OleDbDataAdapter(sSQL, cnnCFDIs)
        ' AddWithKey loads the primary key, which OleDbCommandBuilder needs to generate the UPDATE
        ' used below.
        daAmarres.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsAmarres As New DataSet
        daAmarres.Fill(dsAmarres, "CFDIs")
        For Each drAmarre As DataRow In dsAmarres.Tables("CFDIs").Rows
            ' Reloads every full row for the repeated UUID so that the flags can be edited and
            ' saved.
            sSQL = "SELECT CFDIs.* FROM CFDIs WHERE (UUID_CFDI = ?)"
            daAmarres = New OleDbDataAdapter(sSQL, cnnCFDIs)
            daAmarres.SelectCommand.Parameters.AddWithValue("@UUID_CFDI", drAmarre("UUID_CFDI").ToString())
            daAmarres.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim dsAmarresTmp As New DataSet
            daAmarres.Fill(dsAmarresTmp, "CFDIs")
            Dim boDuplicar As Boolean = False
            For Each drAmarreTmp As DataRow In dsAmarresTmp.Tables("CFDIs").Rows
                If drAmarreTmp("Duplicado") Is Nothing OrElse drAmarreTmp("Duplicado") <> boDuplicar Then
                    ' The builder attaches generated commands to daAmarres, so Update can save the
                    ' edited row.
                    Dim cmbDA As New OleDbCommandBuilder(daAmarres)
                    drAmarreTmp.BeginEdit()
                    drAmarreTmp("Duplicado") = boDuplicar
                    drAmarreTmp.EndEdit()
                    daAmarres.Update(dsAmarresTmp, "CFDIs")
                    dsAmarresTmp.AcceptChanges()
                End If
                boDuplicar = True
            Next
        Next
        Return True
Problema:
        If Err.Number Then Problema = Problema & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(Problema, vbInformation, "Datos de los CFDIs")
        Return False
    End Function
    ''' <summary>
    ''' Matrix rows are used by index: 0 type, 1 UUID, 2 to 5 issuer and receiver, 6 total, 7
    ''' currency, 8 exchange rate, 9 certification date, 10 and 11 taxes, 12 file path. Returns the
    ''' existing row's IdXML. The insert path leaves the return value at its default of zero, and an
    ''' error also returns 0.
    ''' </summary>
    Public Function pfrCFDI_GuardarXML(ByVal aCFDIs(,) As String, ByVal iCFDI As Integer, sTipoPoliza As String, boVerifCancelados As Boolean, aCancelados As String()) As Long
        On Error GoTo Problema
        Dim Problema As String = "Error al abrir el archivo XML " & aCFDIs(12, iCFDI)
        Dim sXML As String = ""
        ' The file is read only when the path contains ".xml", ignoring case; otherwise the stored
        ' XML stays empty.
        If aCFDIs(12, iCFDI) <> "" AndAlso InStr(aCFDIs(12, iCFDI), ".xml", CompareMethod.Text) > 0 Then
            sXML = File.ReadAllText(aCFDIs(12, iCFDI))
        End If
        Problema = "Error al abrir los archivos XML desde la base de datos"
        Dim sSQL As String = "SELECT CFDIs.* FROM CFDIs"
        sSQL = sSQL & " WHERE (CFDIs.UUID_CFDI = ?)"
        Dim daCFDI As New OleDbDataAdapter(sSQL, cnnCFDIs)
        ' A Nothing UUID is sent as an empty string, so the query runs and matches by that value.
        daCFDI.SelectCommand.Parameters.AddWithValue("@UUID_CFDI", If(aCFDIs(1, iCFDI), ""))
        daCFDI.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsXML As New DataSet
        Dim drCFDI As DataRow
        daCFDI.Fill(dsXML, "CFDIs")
        Problema = "Error al verificar el CFDI " & aCFDIs(1, iCFDI)
        If dsXML.Tables("CFDIs").Rows.Count > 0 Then
            drCFDI = dsXML.Tables("CFDIs").Rows(0)
            pfrCFDI_GuardarXML = drCFDI("IdXML")
            Dim iEstado As Integer = 0
            ' Estado records which policy types have touched the CFDI: 1 DIA, 2 EGR, 3 ING, 12
            ' DIA+EGR, 13 DIA+ING, 14 EGR+ING, 15 all three. For example, 1 with EGR becomes 12,
            ' then ING makes it 15. A type already counted leaves the value unchanged.
            If sTipoPoliza <> "" Then
                If Not IsDBNull(drCFDI("Estado")) Then iEstado = drCFDI("Estado")
                Select Case sTipoPoliza
                    Case "DIA"
                        If iEstado = 0 Then
                            iEstado = 1
                        ElseIf iEstado = 2 Or iEstado = 3 Then
                            iEstado = iEstado + 10
                        ElseIf iEstado = 14 Then
                            iEstado = 15
                        End If
                    Case "EGR"
                        If iEstado = 0 Then
                            iEstado = 2
                        ElseIf iEstado = 1 Then
                            iEstado = 12
                        ElseIf iEstado = 3 Then
                            iEstado = 14
                        ElseIf iEstado = 13 Then
                            iEstado = 15
                        End If
                    Case "ING"
                        If iEstado = 0 Then
                            iEstado = 3
                        ElseIf iEstado = 1 Then
                            iEstado = 13
                        ElseIf iEstado = 2 Then
                            iEstado = 14
                        ElseIf iEstado = 12 Then
                            iEstado = 15
                        End If
                End Select
                Problema = "Error al actualizar los datos el CFDI " & aCFDIs(1, iCFDI)
                Dim cmbCFDI As New OleDbCommandBuilder(daCFDI)
                drCFDI.BeginEdit()
                drCFDI("Estado") = iEstado
                If boVerifCancelados Then
                    ' IndexOf returns -1 when the UUID is not in aCancelados, so the flag is True
                    ' only on a match.
                    Dim iCancelado As Integer = Array.IndexOf(aCancelados, aCFDIs(1, iCFDI))
                    drCFDI("Cancelado") = (iCancelado >= 0)
                End If
                drCFDI.EndEdit()
                daCFDI.Update(dsXML, "CFDIs")
                dsXML.AcceptChanges()
            End If
            ' Runs even without a policy type, refreshing taxes and the cancelled flag against the
            ' matrix values.
            If boVerifCancelados OrElse drCFDI("Trasladados") <> aCFDIs(10, iCFDI) OrElse drCFDI("Retenciones") <> aCFDIs(11, iCFDI) Then
                Problema = "Error al actualizar los datos el CFDI " & aCFDIs(1, iCFDI)
                Dim iCancelado As Integer = Array.IndexOf(aCancelados, aCFDIs(1, iCFDI))
                ' Writes to the database only when a value actually differs, which avoids an
                ' Update when nothing changed.
                If (boVerifCancelados AndAlso drCFDI("Cancelado") <> (iCancelado >= 0)) OrElse drCFDI("Trasladados") <> aCFDIs(10, iCFDI) OrElse drCFDI("Retenciones") <> aCFDIs(11, iCFDI) Then
                    Dim cmbCFDI As New OleDbCommandBuilder(daCFDI)
                    drCFDI.BeginEdit()
                    If drCFDI("Trasladados") <> aCFDIs(10, iCFDI) OrElse drCFDI("Retenciones") <> aCFDIs(11, iCFDI) Then
                        drCFDI("Trasladados") = aCFDIs(10, iCFDI)
                        drCFDI("Retenciones") = aCFDIs(11, iCFDI)
                    End If
                    If boVerifCancelados AndAlso drCFDI("Cancelado") <> (iCancelado >= 0) Then drCFDI("Cancelado") = (iCancelado >= 0)
                    drCFDI.EndEdit()
                    daCFDI.Update(dsXML, "CFDIs")
                    dsXML.AcceptChanges()
                End If
            End If
        Else
            ' Entries whose type is "-" are never inserted.
            If aCFDIs(0, iCFDI) <> "-" Then
                Problema = "Error al guardar los datos el CFDI " & aCFDIs(1, iCFDI)
                ' An empty or unrecognised policy type leaves iEstado at 0.
                Dim iEstado As Integer
                Select Case sTipoPoliza
                    Case "DIA"
                        iEstado = 1
                    Case "EGR"
                        iEstado = 2
                    Case "ING"
                        iEstado = 3
                End Select
                Dim drNew As DataRow = dsXML.Tables("CFDIs").NewRow
                Dim cmbDA As New OleDbCommandBuilder(daCFDI)
                drNew = dsXML.Tables("CFDIs").NewRow
                drNew.BeginEdit()
                drNew("Tipo_CFDI") = aCFDIs(0, iCFDI)
                drNew("UUID_CFDI") = aCFDIs(1, iCFDI)
                drNew("RFC_Emisor") = aCFDIs(2, iCFDI)
                drNew("Emisor") = aCFDIs(3, iCFDI)
                drNew("RFC_Receptor") = aCFDIs(4, iCFDI)
                ' The receiver name is cut to the column's MaxLength, which the AddWithKey schema
                ' supplies, so the insert does not overflow.
                drNew("Receptor") = Mid(aCFDIs(5, iCFDI), 1, dsXML.Tables("CFDIs").Columns("Receptor").MaxLength)
                drNew("MontoTotal") = CVDoble(aCFDIs(6, iCFDI))
                ' Currency defaults to "-", has its spaces removed and is cut to 15 characters.
                ' The cleaned value is also written back into the matrix.
                If aCFDIs(7, iCFDI) Is Nothing OrElse aCFDIs(7, iCFDI) = "" Then aCFDIs(7, iCFDI) = "-"
                aCFDIs(7, iCFDI) = (Mid(CS_QuitarEspacios(aCFDIs(7, iCFDI)), 1, 15))
                Problema = "Error al guardar los datos el CFDI " & aCFDIs(1, iCFDI) & " Moneda: " & aCFDIs(7, iCFDI)
                drNew("Moneda") = aCFDIs(7, iCFDI)
                If IsDBNull(drNew("Moneda")) Then drNew("Moneda") = "-"
                ' An empty exchange rate becomes "1", and any non-numeric value is stored as 1.
                If aCFDIs(8, iCFDI) = "" Then aCFDIs(8, iCFDI) = "1"
                Problema = "Error al guardar los datos el CFDI " & aCFDIs(1, iCFDI) & "  paso (2)"
                If IsDBNull(aCFDIs(8, iCFDI)) OrElse Not IsNumeric(aCFDIs(8, iCFDI)) Then
                    drNew("TipCamb") = 1
                Else
                    drNew("TipCamb") = aCFDIs(8, iCFDI)
                End If
                drNew("FechaCertificacion") = CVFechaT(aCFDIs(9, iCFDI))
                drNew("Trasladados") = aCFDIs(10, iCFDI)
                drNew("Retenciones") = aCFDIs(11, iCFDI)
                drNew("XML") = sXML
                drNew("Cancelado") = False
                If boVerifCancelados Then
                    Dim iCancelado As Integer = Array.IndexOf(aCancelados, aCFDIs(1, iCFDI))
                    drNew("Cancelado") = (iCancelado >= 0)
                End If
                drNew("Estado") = iEstado
                drNew("Duplicado") = False
                drNew.EndEdit()
                dsXML.Tables("CFDIs").Rows.Add(drNew)
                daCFDI.Update(dsXML, "CFDIs")
                dsXML.AcceptChanges()

                ' A missing certification date is taken from the previous matrix entry, or from
                ' January 1 of AP_Ejercicio for the first entry. This happens after the insert, so
                ' the date only feeds the year check below.
                If aCFDIs(9, iCFDI) Is Nothing Then
                    If iCFDI > 0 Then
                        aCFDIs(9, iCFDI) = aCFDIs(9, iCFDI - 1)
                    Else
                        aCFDIs(9, iCFDI) = String.Format("{0}-01-01T12:00:00", AP_Ejercicio)
                    End If
                End If
                ' The first four characters are read as the year, e.g. "2023-05-10T…" gives 2023.
                ' Text that is not numeric raises an error and goes to the handler.
                Dim lEjercicio As Long = Long.Parse(Mid(aCFDIs(9, iCFDI), 1, 4))        '' AñoT
                ' A CFDI from a year other than AP_Ejercicio is passed, with its new row, to
                ' pfrCFDI_GuardarXML_PasarEjercicio.
                If lEjercicio <> AP_Ejercicio Then
                    pfrCFDI_GuardarXML_PasarEjercicio(lEjercicio, drNew)
                End If
            End If
        End If
        daCFDI.Dispose()
        dsXML.Dispose()
        Return pfrCFDI_GuardarXML
' Every failure reaches this point, shows the accumulated step message and returns 0.
Problema:
        If Err.Number Then Problema = Problema & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(Problema, vbInformation, "Datos del Catalogo de Cuentas")
        Return 0
    End Function

End Module

Imports System.Data.OleDb
Imports System.Text

Partial Module modEMA

#Region "Balanza de Comprobación"
    ''' <summary>
    ''' Fills the display fields for one balance row and adds the row to the running totals. The
    ''' level, the six display strings and the six totals are ByRef. The strings are overwritten on
    ''' each call while the totals keep growing, so the caller must pass the same total variables
    ''' for the whole build. Level codes are 0 for a top-level account, 1 for a subaccount whose
    ''' Afectable is false, and 10 otherwise.
    ''' </summary>
    Private Sub pfrEF_Balanza_OrdSubCta_Sub(ByVal rowEF As System.Data.DataRow,
                                        ByRef iTipoCta As Integer, ByRef sSdoIniDeudor As String, ByRef sSdoIniAcreed As String, ByRef sDebe As String, ByRef sHaber As String, ByRef sSdoFinDeudor As String, ByRef sSdoFinAcreed As String, ByRef dTDebe As Double, ByRef dTHaber As Double, ByRef dSdoIniDeudor As Double, ByRef dSdoFinDeudor As Double, ByRef dSdoIniAcreed As Double, ByRef dSdoFinAcreed As Double)
        iTipoCta = 10
        If rowEF("IdSubCtaDe") = 0 Then
            iTipoCta = 0
        ElseIf Not rowEF("Afectable") Then
            iTipoCta = 1
        End If

        sSdoIniAcreed = ""
        sSdoIniDeudor = ""
        sDebe = pffNum(rowEF("Debe"), "MilesF2", 0)
        sHaber = pffNum(rowEF("Haber"), "MilesF2", 0)
        sSdoFinAcreed = ""
        sSdoFinDeudor = ""
        ' Debit and credit are added for every row, whatever its level or Afectable flag.
        dTDebe += rowEF("Debe")
        dTHaber += rowEF("Haber")
        ' A null Naturaleza_Manejo, or anything but "-1", puts the balances on the debit side. The
        ' value "-1" puts them on the credit side.
        If IsDBNull(rowEF("Naturaleza_Manejo")) OrElse rowEF("Naturaleza_Manejo") <> "-1" Then
            sSdoIniDeudor = pffNum(rowEF("Saldo_Inicial"), "MilesF2", 0)
            sSdoFinDeudor = pffNum(rowEF("Saldo_Final"), "MilesF2", 0)
            ' Only rows whose Afectable converts to True add their initial and final balances to
            ' the totals. Other rows are shown with their balances but do not enter the sums.
            If CBool(rowEF("Afectable")) Then
                dSdoIniDeudor += rowEF("Saldo_Inicial")
                dSdoFinDeudor += rowEF("Saldo_Final")
            End If
        Else
            sSdoIniAcreed = pffNum(rowEF("Saldo_Inicial"), "MilesF2", 0)
            sSdoFinAcreed = pffNum(rowEF("Saldo_Final"), "MilesF2", 0)
            If CBool(rowEF("Afectable")) Then
                dSdoIniAcreed += rowEF("Saldo_Inicial")
                dSdoFinAcreed += rowEF("Saldo_Final")
            End If
        End If
    End Sub

    ''' <summary>Recuperar los datos de la balanza de comprobación para reportes.</summary>
    Public Function pfrEF_Balanza_Datos(ByRef dsBalanza As DataSet,
                                        ByVal iPeriodo As Integer, ByVal sFiltro As String) As Boolean
        ' Returns False on success. On any error, it shows a message and returns True.
        On Error GoTo ErrHandler
        Dim sError As String = "Error al verificar datos de la Balanza de Comprobación"

        'Leer registros
        Dim sSQL As New StringBuilder

        ' Reads every account joined to its balance for the single period iPeriodo, plus the
        ' optional raw filter, ordered by account number.
        sSQL.Append("Select Catalogo_Saldo.*, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.IdSubCtaDe")
        sSQL.Append(" FROM Catalogo_Saldo INNER JOIN Catalogo_Cuentas On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta")
        sSQL.AppendFormat(" WHERE (Catalogo_Saldo.Periodo = {0}", iPeriodo)
        If sFiltro <> "" Then
            sSQL.Append(" And " & sFiltro)
        End If
        sSQL.Append(") ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo")
        Dim adSaldos As New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adSaldos.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' Fill adds to the caller's DataSet, which must already exist. Because the key is loaded,
        ' rows whose key is already in its Catalogo_Saldo table are refreshed instead of
        ' duplicated.
        adSaldos.Fill(dsBalanza, "Catalogo_Saldo")


        pfrEF_Balanza_Datos = False
        Exit Function

ErrHandler:
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(sError, vbOKOnly + vbInformation, "Datos de la Balanza de Comprobación")
        pfrEF_Balanza_Datos = True
        Exit Function
        Resume
    End Function

    ''' <summary>Recuperar los datos de la balanza de comprobación para los reportes en XML.</summary>
    Public Function pfrEF_XML_Balanza(ByRef dsXML As DataSet,
                                      ByVal iPeriodo As Integer, ByVal iMostrar As Integer, ByVal sFiltro As String,
                                      ByRef iCantCtas As Integer) As Boolean
        ' Loads the balance rows of one period for the XML export into a new DataSet and sets
        ' iCantCtas to the row count. Each row carries its export flag, its Acredora flag, and the
        ' linked Catalogo_SAT grouping code and name. It returns False on success or True after an
        ' error message.
        On Error GoTo ErrHandler
        Dim sError As String = "Error al verificar datos de la Balanza de Comprobación"

        'Leer registros
        Dim sSQL As String = "Select Catalogo_Saldo.IdCta, Catalogo_Cuentas.Exportar, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_SAT.CodAgrup, " &
            "([Catalogo_SAT].[TipoCuenta] & "" - "" & [Catalogo_SAT].[NombreCuenta]) As CtaSAT , " &
            "Catalogo_Cuentas.Acredora, Catalogo_Saldo.Saldo_Inicial, Catalogo_Saldo.Debe, Catalogo_Saldo.Haber, Catalogo_Saldo.Saldo_Final"

        ' iMostrar picks the account set as in pfrEF_Balanza: 0 all, 1 top level plus their direct
        ' children, 2 top level only, 3 direct children of top-level accounts only, 4 Afectable =
        ' -1 only. The LEFT JOIN keeps accounts with no matching grouping code, leaving CodAgrup
        ' and CtaSAT null.
        Select Case iMostrar
            Case 0 'Todas las Cuentas
                sSQL &= " FROM (Catalogo_Saldo INNER JOIN Catalogo_Cuentas On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta) " &
                    "LEFT JOIN Catalogo_SAT On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
            Case 1  'Todas con Grafico
                sSQL &= " FROM ((Catalogo_Cuentas INNER JOIN (" &
                    "Select Catalogo_Cuentas.IdCta, Catalogo_Cuentas.IdSubCtaDe FROM Catalogo_Cuentas WHERE (Catalogo_Cuentas.IdSubCtaDe = 0) " &
                    "UNION Select TOP 1 0 As IdCta, 0 As SubCta FROM Catalogo_Cuentas) As CC1 On Catalogo_Cuentas.IdSubCtaDe = CC1.IdCta) " &
                    "INNER JOIN Catalogo_Saldo On Catalogo_Cuentas.IdCta = Catalogo_Saldo.IdCta) " &
                    "LEFT JOIN Catalogo_SAT On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
            Case 2  'Cuentas Globales
                sSQL &= " FROM (Catalogo_Saldo INNER JOIN Catalogo_Cuentas On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta) " &
                    "LEFT JOIN Catalogo_SAT On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
                ' Here the period test sits in the case's own WHERE. The open parenthesis is
                ' closed after the filter.
                sSQL &= " WHERE (Catalogo_Saldo.Periodo = " & iPeriodo & " And Catalogo_Cuentas.IdSubCtaDe = 0"
            Case 3  'Globales con Grafico
                sSQL &= " FROM ((Catalogo_Cuentas " &
                    "INNER JOIN (Select Catalogo_Cuentas.IdCta, Catalogo_Cuentas.IdSubCtaDe FROM Catalogo_Cuentas WHERE (Catalogo_Cuentas.IdSubCtaDe = 0)) As CC1 On Catalogo_Cuentas.IdSubCtaDe = CC1.IdCta) " &
                    "INNER JOIN Catalogo_Saldo On Catalogo_Cuentas.IdCta = Catalogo_Saldo.IdCta) " &
                    "LEFT JOIN Catalogo_SAT On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
            Case 4  'Solo Cuentas Afectables
                sSQL &= " FROM (Catalogo_Saldo INNER JOIN Catalogo_Cuentas On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta) " &
                    "LEFT JOIN Catalogo_SAT On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
                sSQL &= " WHERE (Catalogo_Saldo.Periodo = " & iPeriodo & " And Catalogo_Cuentas.Afectable = -1"
        End Select

        ' For cases 0, 1 and 3, the WHERE is opened here with the period test.
        If Not iMostrar = 2 And Not iMostrar = 4 Then
            sSQL &= " WHERE (Catalogo_Saldo.Periodo = " & iPeriodo
        End If
        If sFiltro <> "" Then
            sSQL &= " And " & sFiltro
        End If
        sSQL &= ")"

        sSQL &= " ORDER BY Catalogo_Cuentas.NumCta, Catalogo_Saldo.Periodo"
        Dim adXML As New OleDbDataAdapter(sSQL, cnnEMA)
        adXML.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' dsXML is replaced by a new DataSet, so whatever the caller passed in is dropped.
        dsXML = New DataSet
        adXML.Fill(dsXML, "Catalogo_Saldo")
        iCantCtas = dsXML.Tables("Catalogo_Saldo").Rows.Count
        adXML.Dispose()
        adXML = Nothing

        pfrEF_XML_Balanza = False
        Exit Function

ErrHandler:
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(sError, vbOKOnly + vbInformation, "Datos de la Balanza de Comprobación")
        pfrEF_XML_Balanza = True
    End Function

    ''' <summary>
    ''' Lists accounts with the same columns and account choice as pfrEF_XML_Balanza, but reads from
    ''' the account catalog alone with every amount set to 0, so no period is involved. The result
    ''' table is still named Catalogo_Saldo, so code that reads that table by name can take either
    ''' result. It returns False on success or True after an error message.
    ''' </summary>
    Public Function pfrEF_XML_Balanza_Ceros(ByRef dsXML As DataSet,
                                            ByVal iPeriodo As Integer, ByVal iMostrar As Integer, ByVal sFiltro As String,
                                            ByRef iCantCtas As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim sError As String = "Error al verificar datos de la Balanza de Comprobación"

        'Leer registros
        Dim sSQL As String = "Select Catalogo_Cuentas.IdCta, Catalogo_Cuentas.Exportar, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_SAT.CodAgrup, " &
            "([Catalogo_SAT].[TipoCuenta] & "" - "" & [Catalogo_SAT].[NombreCuenta]) As CtaSAT , " &
            "Catalogo_Cuentas.Acredora, 0 As Saldo_Inicial, 0 As Debe, 0 As Haber, 0 As Saldo_Final"

        Select Case iMostrar
            Case 0 'Todas las Cuentas
                sSQL &= " FROM Catalogo_Cuentas " &
                    "LEFT JOIN Catalogo_SAT On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
            Case 1  'Todas con Grafico
                sSQL &= " FROM (Catalogo_Cuentas INNER JOIN (" &
                    "Select Catalogo_Cuentas.IdCta, Catalogo_Cuentas.IdSubCtaDe FROM Catalogo_Cuentas WHERE (Catalogo_Cuentas.IdSubCtaDe = 0) " &
                    "UNION Select TOP 1 0 As IdCta, 0 As SubCta FROM Catalogo_Cuentas) As CC1 On Catalogo_Cuentas.IdSubCtaDe = CC1.IdCta) " &
                    "LEFT JOIN Catalogo_SAT On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
            Case 2  'Cuentas Globales
                sSQL &= " FROM Catalogo_Cuentas " &
                    "LEFT JOIN Catalogo_SAT On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
                sSQL &= " WHERE (Catalogo_Cuentas.IdSubCtaDe = 0"
            Case 3  'Globales con Grafico
                sSQL &= " FROM (Catalogo_Cuentas " &
                    "INNER JOIN (Select Catalogo_Cuentas.IdCta, Catalogo_Cuentas.IdSubCtaDe FROM Catalogo_Cuentas WHERE (Catalogo_Cuentas.IdSubCtaDe = 0)) As CC1 On Catalogo_Cuentas.IdSubCtaDe = CC1.IdCta) " &
                    "LEFT JOIN Catalogo_SAT On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
            Case 4  'Solo Cuentas Afectables
                sSQL &= " FROM Catalogo_Cuentas " &
                    "LEFT JOIN Catalogo_SAT On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
                sSQL &= " WHERE (Catalogo_Cuentas.Afectable = -1"
        End Select

        If Not iMostrar = 2 And Not iMostrar = 4 Then
            ' For cases 0, 1 and 3, IdCta <> 0 opens the WHERE so the filter can always follow
            ' with AND.
            sSQL &= " WHERE (Catalogo_Cuentas.IdCta <> 0"
        End If
        If sFiltro <> "" Then
            sSQL &= " AND " & sFiltro
        End If
        sSQL &= ")"

        ' Ordered only by account number, since there are no period rows.
        sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
        Dim adXML As New OleDbDataAdapter(sSQL, cnnEMA)
        adXML.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsXML = New DataSet
        adXML.Fill(dsXML, "Catalogo_Saldo")
        iCantCtas = dsXML.Tables("Catalogo_Saldo").Rows.Count
        adXML.Dispose()
        adXML = Nothing

        pfrEF_XML_Balanza_Ceros = False
        Exit Function

ErrHandler:
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(sError, vbOKOnly + vbInformation, "Datos de la Balanza de Comprobación")
        pfrEF_XML_Balanza_Ceros = True
    End Function
#End Region

#Region "CFDIs"
    ''' <summary>
    ''' Opens the CFDI rows that match an optional raw filter, wrapped in parentheses, ordered by
    ''' IdMovCFDI. Both the adapter and the DataSet are handed back new and undisposed, so the
    ''' caller can write changes back through the same adapter. It returns False on success or True
    ''' after a message.
    ''' </summary>
    Public Function pfrCFDI_DataSet(ByRef adCFDIs As OleDbDataAdapter,
                                    ByRef dsCFDIs As DataSet, ByVal sFiltro As String) As Boolean
        On Error GoTo ErrHandler
        Dim sError As String = "Error al verificar los datos de los CFDIs de las Pólizas"

        'Leer registros
        Dim sSQL As String = "SELECT Poliza_CFDI.* FROM Poliza_CFDI"
        If sFiltro <> "" Then
            sSQL &= " WHERE (" & sFiltro & ")"
        End If
        sSQL &= " ORDER BY Poliza_CFDI.IdMovCFDI"
        adCFDIs = New OleDbDataAdapter(sSQL, cnnEMA)
        adCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsCFDIs = New DataSet
        adCFDIs.Fill(dsCFDIs, "Poliza_CFDI")

        pfrCFDI_DataSet = False
        Exit Function

ErrHandler:
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(sError, vbOKOnly + vbInformation, "Datos de los CFDIs de las Pólizas")
        pfrCFDI_DataSet = True
    End Function

    ''' <summary>
    ''' Saves the CFDI list aCFDIs for policy IdPolizaAct. Each entry is one column of aCFDIs, with
    ''' fields laid out on the first index as pfrCFDI_Cargar fills them. iCFDI is the last column
    ''' index, so -1 means an empty list. Entries are matched by UUID: new ones get a stored XML and
    ''' a new row, while existing rows are kept. Unless boSoloAgregar is set, policy rows whose UUID
    ''' is missing from the list are deleted. It returns False on success.
    ''' </summary>
    Public Function pfrCFDI_Guardar(ByVal IdPolizaAct As Long,
                                    ByVal iCFDI As Integer, ByVal aCFDIs(,) As String,
                                    ByVal sTipoPoliza As String, ByVal boSoloAgregar As Boolean) As Boolean
        On Error GoTo ErrHandler
        Dim sError As String = "Error al verificar datos de los datos de los CFDIs de las Pólizas"

        'Validar si ya existe
        Dim sSQL As New StringBuilder
        sSQL.AppendFormat("SELECT Poliza_CFDI.* FROM Poliza_CFDI WHERE (IdPoliza = {0}) ORDER BY Poliza_CFDI.IdMovCFDI", IdPolizaAct)
        Dim adCFDIs As New OleDbDataAdapter(sSQL.ToString, cnnEMA)
        adCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsCFDIs As New DataSet
        adCFDIs.Fill(dsCFDIs, "Poliza_CFDI")

        'Actualizar registros
        Dim aUUIDs As New ArrayList
        Dim rowsPoliza_CFDI() As DataRow
        ' aUUIDs starts as the distinct UUIDs already on the policy. Matches found below are
        ' removed, so what remains are UUIDs the new list no longer carries.
        For Each rowActual As DataRow In dsCFDIs.Tables("Poliza_CFDI").Rows
            If Not aUUIDs.Contains(rowActual("UUID_CFDI")) Then
                aUUIDs.Add(rowActual("UUID_CFDI"))
            End If
            ' In replace mode, every existing row is marked with IdMovPoliza -1 and written at
            ' once. Rows matched below are set back to 0, and those still at -1 are deleted at the
            ' end.
            If Not boSoloAgregar Then
                ' The command builder gives the adapter the INSERT, UPDATE and DELETE commands
                ' that Update needs, built from the key loaded with AddWithKey.
                Dim cbAct As New OleDbCommandBuilder(adCFDIs)
                rowActual.BeginEdit()
                rowActual("IdMovPoliza") = -1   'No estaba el UUID
                rowActual.EndEdit()
                adCFDIs.Update(dsCFDIs, "Poliza_CFDI")
                dsCFDIs.AcceptChanges()
            End If
        Next

        'Guardar el CFDIs
        For iX As Integer = 0 To iCFDI
            ' Refilling on each pass brings in rows saved by earlier passes. With the key loaded,
            ' these refresh existing rows instead of duplicating them.
            adCFDIs.Fill(dsCFDIs, "Poliza_CFDI")
            ' pffTextoLiteral doubles single quotes so a UUID cannot break the quoted literal in
            ' the Select filter.
            rowsPoliza_CFDI = dsCFDIs.Tables("Poliza_CFDI").Select("UUID_CFDI = '" & pffTextoLiteral(aCFDIs(1, iX)) & "'")
            Dim cbAct As New OleDbCommandBuilder(adCFDIs)

            Dim nIdXML As Long = 0
            ' No row carries this UUID yet, so a new row is built for it.
            If rowsPoliza_CFDI Is Nothing Or rowsPoliza_CFDI.Length < 1 Then
                '1.- Agregar el XMLs sin mover la Poliza
                nIdXML = pfrCFDI_GuardarXML(aCFDIs, iX, sTipoPoliza, False, New String() {})

                '2.- Agregar el registro
                ReDim rowsPoliza_CFDI(0)
                rowsPoliza_CFDI(0) = dsCFDIs.Tables("Poliza_CFDI").NewRow
                rowsPoliza_CFDI(0).BeginEdit()
                rowsPoliza_CFDI(0)("IdPoliza") = IdPolizaAct
                rowsPoliza_CFDI(0)("IdMovPoliza") = 0		'No estaba el UUID
                rowsPoliza_CFDI(0)("IdXML") = nIdXML
                rowsPoliza_CFDI(0)("IdClie") = 0
                rowsPoliza_CFDI(0)("IdProv") = 0
                rowsPoliza_CFDI(0)("Tipo_CFDI") = aCFDIs(0, iX)
                rowsPoliza_CFDI(0)("UUID_CFDI") = aCFDIs(1, iX)
                rowsPoliza_CFDI(0)("RFC") = aCFDIs(2, iX)
                rowsPoliza_CFDI(0)("Emisor") = aCFDIs(3, iX)
                rowsPoliza_CFDI(0)("RFC_Receptor") = aCFDIs(4, iX)
                rowsPoliza_CFDI(0)("Receptor") = aCFDIs(5, iX)
                rowsPoliza_CFDI(0)("MontoTotal") = CVDoble(aCFDIs(6, iX))
                rowsPoliza_CFDI(0)("Moneda") = aCFDIs(7, iX)
                rowsPoliza_CFDI(0)("TipCamb") = aCFDIs(8, iX)
                rowsPoliza_CFDI(0)("FechaCertificacion") = CVFechaT(aCFDIs(9, iX))
                ' Empty tax fields are stored as "-". The change is also written into aCFDIs,
                ' whose elements the caller shares, so the caller sees "-" afterwards.
                If aCFDIs(10, iX) = "" Then
                    aCFDIs(10, iX) = "-"
                End If
                rowsPoliza_CFDI(0)("Trasladados") = aCFDIs(10, iX)
                If aCFDIs(11, iX) = "" Then
                    aCFDIs(11, iX) = "-"
                End If
                rowsPoliza_CFDI(0)("Retenciones") = aCFDIs(11, iX)
                rowsPoliza_CFDI(0).EndEdit()
                dsCFDIs.Tables("Poliza_CFDI").Rows.Add(rowsPoliza_CFDI(0))
                adCFDIs.Fill(dsCFDIs, "Poliza_CFDI")
            Else
                ' A matched UUID is taken off aUUIDs, so it is not in the list passed on at the
                ' end.
                If aUUIDs.Contains(rowsPoliza_CFDI(0)("UUID_CFDI")) Then
                    aUUIDs.Remove(rowsPoliza_CFDI(0)("UUID_CFDI"))
                End If
                ' The XML is stored only when the first matching row has none. Matching rows still
                ' at IdXML 0 then get nIdXML, which stays 0 unless the XML was just stored. All
                ' matching rows get IdMovPoliza 0, which clears the -1 mark and keeps them out of
                ' the final delete.
                If rowsPoliza_CFDI(0)("IdXML") = 0 Then
                    nIdXML = pfrCFDI_GuardarXML(aCFDIs, iX, sTipoPoliza, False, New String() {})
                End If

                For iY As Integer = 0 To rowsPoliza_CFDI.Count - 1
                    rowsPoliza_CFDI(iY).BeginEdit()
                    If rowsPoliza_CFDI(iY)("IdXML") = 0 Then
                        rowsPoliza_CFDI(iY)("IdXML") = nIdXML
                    End If
                    rowsPoliza_CFDI(iY)("IdMovPoliza") = 0		'No estaba el UUID
                    rowsPoliza_CFDI(iY).EndEdit()
                Next
            End If
            adCFDIs.Update(dsCFDIs, "Poliza_CFDI")
            dsCFDIs.AcceptChanges()
            ' A first matching row with IdMovCFDI 0 is treated as just added. The adapter and
            ' DataSet are rebuilt from the database and the row is found again by UUID, so
            ' position 13 can receive the stored id.
            If rowsPoliza_CFDI(0)("IdMovCFDI") = 0 Then  '=0 Agregar, <>0 Actualizar
                adCFDIs.Dispose()
                dsCFDIs.Dispose()
                sSQL.Clear()
                sSQL.AppendFormat("SELECT Poliza_CFDI.* FROM Poliza_CFDI WHERE (IdPoliza = {0}) ORDER BY Poliza_CFDI.IdMovCFDI", IdPolizaAct)
                adCFDIs = New OleDbDataAdapter(sSQL.ToString, cnnEMA)
                adCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dsCFDIs = New DataSet
                adCFDIs.Fill(dsCFDIs, "Poliza_CFDI")
                rowsPoliza_CFDI = dsCFDIs.Tables("Poliza_CFDI").Select("UUID_CFDI = '" & pffTextoLiteral(aCFDIs(1, iX)) & "'")
                If rowsPoliza_CFDI IsNot Nothing Or rowsPoliza_CFDI.Length > 0 Then
                    Dim nIdMovCFDI1 As Long = 0
                    ' Position 13 is overwritten only when it does not already hold a positive
                    ' number. For example, "", "-" or "0" are replaced by the row's IdMovCFDI,
                    ' while "57" stays.
                    If Not aCFDIs(13, iX) = "" AndAlso Not aCFDIs(13, iX) = "-" AndAlso IsNumeric(aCFDIs(13, iX)) Then nIdMovCFDI1 = Long.Parse(aCFDIs(13, iX))
                    If Not nIdMovCFDI1 > 0 Then
                        aCFDIs(13, iX) = rowsPoliza_CFDI(0)("IdMovCFDI")
                    End If
                End If
            Else
                Dim nIdMovCFDI2 As Long = 0
                If Not aCFDIs(13, iX) = "" AndAlso Not aCFDIs(13, iX) = "-" AndAlso IsNumeric(aCFDIs(13, iX)) Then nIdMovCFDI2 = Long.Parse(aCFDIs(13, iX))
                If Not nIdMovCFDI2 > 0 Then
                    aCFDIs(13, iX) = rowsPoliza_CFDI(0)("IdMovCFDI")
                End If
            End If
        Next

        adCFDIs.Dispose()
        dsCFDIs.Dispose()
        adCFDIs = Nothing
        dsCFDIs = Nothing

        'EXTRA
        If Not boSoloAgregar Then
            sSQL.Clear()
            ' Deletes the rows of this policy that are still marked -1, that is, those whose UUID
            ' the new list dropped.
            sSQL.AppendFormat("DELETE Poliza_CFDI.* FROM Poliza_CFDI WHERE (IdPoliza = {0} AND IdMovPoliza = -1)", IdPolizaAct)
            Dim cmdMov As New OleDbCommand(sSQL.ToString, cnnEMA)
            cmdMov.ExecuteNonQuery()
        End If

        ' The leftover UUIDs are joined as quoted literals, such as 'A', 'B', with any inner
        ' quotes doubled. The list is then handed to pfrCFDI_VerifDatosXML_DatosPoliza.
        If aUUIDs.Count > 0 Then
            sSQL.Clear()
            For iC As Integer = 0 To aUUIDs.Count - 1
                If Not iC = 0 Then
                    sSQL.Append(", ")
                End If
                sSQL.AppendFormat("'{0}'", pffTextoLiteral(aUUIDs(iC)))
            Next
            'CALCULAR/RECALCULAR LOS DATOS EN LAS POLIZAS
            pfrCFDI_VerifDatosXML_DatosPoliza(sSQL.ToString)
        End If

        pfrCFDI_Guardar = False
        Exit Function

ErrHandler:
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(sError, vbOKOnly + vbInformation, "Datos de los CFDIs de las Pólizas")
        pfrCFDI_Guardar = True
        Exit Function
        Resume
    End Function

    ''' <summary>
    ''' Loads the CFDI rows of policy IdPolizaAct into aCFDIs, one column per CFDI with 15 fields on
    ''' the first index, and sets iCFDI to the last column index. Rows with a null Tipo_CFDI or
    ''' UUID_CFDI are skipped. When none are kept, iCFDI is -1 while the array still holds one empty
    ''' column. It returns False on success or True after an error message.
    ''' </summary>
    Public Function pfrCFDI_Cargar(ByVal IdPolizaAct As Long,
                                   ByRef iCFDI As Integer, ByRef aCFDIs(,) As String) As Boolean
        On Error GoTo ErrHandler
        Dim sError As String = "Error al verificar datos los CFDIs de las Pólizas"

        Dim sSQL As String = "SELECT Poliza_CFDI.* FROM Poliza_CFDI"
        sSQL &= " WHERE (IdPoliza = " & IdPolizaAct & ")"
        sSQL &= " ORDER BY Poliza_CFDI.IdMovCFDI"
        Dim adCFDIs As New OleDbDataAdapter(sSQL, cnnEMA)
        adCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsCFDIs As New DataSet
        adCFDIs.Fill(dsCFDIs, "Poliza_CFDI")
        iCFDI = -1
        ' The entry index is the last dimension because ReDim Preserve can change only the last
        ' dimension of an array.
        ReDim aCFDIs(14, 0)
        For Each rowActual As DataRow In dsCFDIs.Tables("Poliza_CFDI").Rows
            If Not IsDBNull(rowActual("Tipo_CFDI")) AndAlso Not IsDBNull(rowActual("UUID_CFDI")) Then
                iCFDI += 1
                ReDim Preserve aCFDIs(14, iCFDI)
                aCFDIs(0, iCFDI) = rowActual("Tipo_CFDI")
                aCFDIs(1, iCFDI) = rowActual("UUID_CFDI")
                aCFDIs(2, iCFDI) = rowActual("RFC")
                aCFDIs(3, iCFDI) = rowActual("Emisor")
                aCFDIs(4, iCFDI) = rowActual("RFC_Receptor")
                aCFDIs(5, iCFDI) = rowActual("Receptor")
                aCFDIs(6, iCFDI) = rowActual("MontoTotal")
                ' Only Moneda gets "-" for a null. A null in the other copied fields fails the
                ' conversion and sends the call to ErrHandler.
                If IsDBNull(rowActual("Moneda")) Then
                    aCFDIs(7, iCFDI) = "-"
                Else
                    aCFDIs(7, iCFDI) = rowActual("Moneda")
                End If
                aCFDIs(8, iCFDI) = rowActual("TipCamb")
                ' The date is written with pffFecha's "FT" format, and pfrCFDI_Guardar reads it
                ' back with CVFechaT.
                aCFDIs(9, iCFDI) = pffFecha(CDate(rowActual("FechaCertificacion")), "FT", True)
                aCFDIs(10, iCFDI) = rowActual("Trasladados")
                aCFDIs(11, iCFDI) = rowActual("Retenciones")
                ' Fields 12 and 14 are left empty. Field 13 holds IdMovCFDI, the value
                ' pfrCFDI_Guardar keeps or fills.
                aCFDIs(12, iCFDI) = ""
                aCFDIs(13, iCFDI) = rowActual("IdMovCFDI")
                aCFDIs(14, iCFDI) = ""
            End If
        Next
        adCFDIs.Dispose()
        dsCFDIs.Dispose()
        adCFDIs = Nothing
        dsCFDIs = Nothing

        pfrCFDI_Cargar = False
        Exit Function

ErrHandler:
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(sError, vbOKOnly + vbInformation, "Datos de los CFDIs de las Pólizas")
        pfrCFDI_Cargar = True
        Exit Function
        Resume
    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted literal in SQL or in a
    ''' DataTable filter. For example, a'b becomes a''b.
    ''' </summary>
    Private Function pffTextoLiteral(ByVal oValor As Object) As String
        Return Convert.ToString(oValor).Replace("'", "''")
    End Function
#End Region

End Module

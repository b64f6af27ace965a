Imports System.Data.OleDb
Partial Module modEMA
    '
    '
    '***  S E C C I O N   P A R A   C A T A L O G O   D E   C U E N T A S   *****
    '
    '
    ' busca el CC y regresa el valor de Cantidad de registros que encontró
    Public Function pfrCC_Cantidad(sFiltro As String) As Integer
        ' Any runtime error jumps to ErrMsg, which shows a message box and returns 0, so a failed
        ' query reads the same as a filter that matched no accounts.
        On Error GoTo ErrMsg
        Dim sMsg As String = "Error al verificar datos del Catalogo de Cuentas"
        Dim sSQL As String
        Dim oCmd As OleDb.OleDbDataAdapter
        Dim dsEMA_CC As DataSet
        '
        sSQL = "Select " &
        "Catalogo_Cuentas.IdCta, " &
        "Catalogo_Cuentas.NumCta, " &
        "Catalogo_Cuentas.NomCta, " &
        "Catalogo_Cuentas.MayorDe, " &
        "Catalogo_Cuentas.Afectable, " &
        "Catalogo_Cuentas.SubCtaDe, " &
        "Catalogo_Cuentas.IdSubCtaDe, " &
        "Catalogo_Cuentas.TipoCuenta, " &
        "Catalogo_Cuentas.Naturaleza_Manejo " &
        "FROM Catalogo_Cuentas"
        ' Unlike the other loaders, there is no empty check here, so callers must pass a non-empty
        ' condition or the statement ends in "WHERE ()". The filter text is inserted into the SQL
        ' as written, so its column names must resolve against Catalogo_Cuentas.
        sSQL &= " WHERE (" & sFiltro & ")"
        sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
        oCmd = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        ' AddWithKey copies the table's primary key into the filled DataTable schema.
        oCmd.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMA_CC = New DataSet
        oCmd.Fill(dsEMA_CC, "Catalogo_Cuentas")
        ' Only the row count is used; the DataSet is local and is dropped when the function
        ' returns.
        pfrCC_Cantidad = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Count
        Exit Function
ErrMsg:
        ' Err.Number is nonzero only when a real error occurred, and only then are the number and
        ' description appended to the message.
        If Err.Number Then sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Datos del Catalogo de Cuentas")
        pfrCC_Cantidad = 0
    End Function
    '
    ' Get and create the DataSet for Catalogo_Saldo
    Public Function pfrCC_Saldo_DataSet(ByRef adapterEMA_CC As System.Data.OleDb.OleDbDataAdapter, ByRef dsCCS As DataSet,
                                     ByVal sFiltro As String) As Boolean
        ' Returns False on success and True on error. The adapter and DataSet are created here and
        ' handed back through the ByRef parameters, replacing whatever the caller passed in.
        On Error GoTo ErrMsg
        Dim sMsg As String = "Error al verificar los saldos del Catalogo de Cuentas"
        Dim sSQL As String
        '
        sSQL = "Select Catalogo_Saldo.* FROM Catalogo_Saldo"
        ' An empty filter loads every balance row.
        If sFiltro <> "" Then
            sSQL &= " WHERE (" & sFiltro & ")"
        End If
        ' Rows are grouped by account, newest period first: for IdCta 3 with Periodo 2 and 1, the
        ' rows come as 3/2 and then 3/1.
        sSQL &= " ORDER BY IdCta, Periodo DESC"
        adapterEMA_CC = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        adapterEMA_CC.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsCCS = New DataSet
        adapterEMA_CC.Fill(dsCCS, "Catalogo_Saldo")
        Return False
ErrMsg:
        If Err.Number Then sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Saldos del Catalogo de Cuentas")
        Return True
    End Function
    '
    ' Get and create the DataSet for Catalogo_Saldo
    Public Function pfrCC_Saldo_NomCta_DataSet(ByRef adapterEMA_CC As System.Data.OleDb.OleDbDataAdapter, ByRef dsCCS As DataSet,
                                     ByVal sFiltro As String) As Boolean
        On Error GoTo ErrMsg
        Dim sMsg As String = "Error al verificar los saldos del Catalogo de Cuentas"
        Dim sSQL As String
        '
        sSQL = "Select Catalogo_Saldo.*, Catalogo_Cuentas.NumCta As CC_NumCta, Catalogo_Cuentas.NomCta"
        ' The inner join keeps only balance rows whose IdCta exists in Catalogo_Cuentas. The
        ' account number is read back as CC_NumCta beside the balance columns and NomCta.
        sSQL &= " FROM Catalogo_Saldo INNER JOIN Catalogo_Cuentas On Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta"
        If sFiltro <> "" Then
            sSQL &= " WHERE (" & sFiltro & ")"
        End If
        ' Columns are qualified with Catalogo_Saldo because both joined tables have IdCta. A
        ' filter must qualify ambiguous names the same way.
        sSQL &= " ORDER BY Catalogo_Saldo.IdCta, Catalogo_Saldo.Periodo DESC"
        adapterEMA_CC = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        adapterEMA_CC.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsCCS = New DataSet
        ' The joined result is still stored under the table name Catalogo_Saldo, so callers read
        ' it by that name.
        adapterEMA_CC.Fill(dsCCS, "Catalogo_Saldo")
        Return False
ErrMsg:
        If Err.Number Then sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Saldos del Catalogo de Cuentas")
        Return True
    End Function
    '
    ' IMPRESION del CC        Rep_CatalogoCtas_List
    Public Function pfrCC_CodSAT_DataSet(ByRef dsEMA_CC As DataSet) As Boolean
        On Error GoTo ErrMsg
        Dim sMsg As String = "Error al verificar datos del Catalogo de Cuentas"
        Dim sSQL As String
        Dim oCmd As OleDb.OleDbDataAdapter
        '
        sSQL = "Select Catalogo_Cuentas.*, ([Catalogo_SAT].[TipoCuenta] & "" - "" & [Catalogo_SAT].[NombreCuenta]) As Cta"
        ' The RIGHT JOIN keeps every account, including those whose CodAgrup has no match in
        ' Catalogo_SAT. With Access's & operator, the SAT fields count as empty for such rows, so
        ' Cta comes out as " - ". No filter is applied, so the whole catalog is loaded.
        sSQL &= " FROM Catalogo_SAT RIGHT JOIN Catalogo_Cuentas On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
        sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
        oCmd = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        oCmd.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMA_CC = New DataSet
        oCmd.Fill(dsEMA_CC, "Catalogo_Cuentas")
        Return False
ErrMsg:
        If Err.Number Then sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Datos del Catalogo de Cuentas")
        Return True
    End Function
    '
    Public Function pfrCC_XML_DataSet(ByRef dsEMA_CC As DataSet, ByRef sRFC As String,
                                      ByVal sFiltro As String) As Boolean
        On Error GoTo ErrMsg
        Dim sMsg As String = "Error al verificar datos del Catalogo de Cuentas"
        Dim sSQL As String
        Dim cmdEMA As OleDb.OleDbCommand
        Dim dtrEMA As OleDb.OleDbDataReader
        Dim oCmd As OleDb.OleDbDataAdapter
        '
        sSQL = "UPDATE Catalogo_Cuentas Set Exportar = -1"
        ' Before reading, every account's Exportar flag is set to -1 (True in Access). This write
        ' is committed on its own and stays in place even if a later step fails.
        cmdEMA = New OleDb.OleDbCommand(sSQL, cnnEMA)
        cmdEMA.ExecuteNonQuery()
        '
        sRFC = ""
        ' The RFC is taken from the first Empresa row only. It stays "" when the table is empty or
        ' that field is empty.
        sSQL = "Select * FROM Empresa"
        cmdEMA = New OleDb.OleDbCommand(sSQL, cnnEMA)
        dtrEMA = cmdEMA.ExecuteReader()
        If dtrEMA.HasRows Then
            dtrEMA.Read()
            ' ToString turns a DBNull value into "", so a null RFC leaves sRFC empty instead of
            ' failing the assignment.
            If dtrEMA("RFC").ToString <> "" Then sRFC = dtrEMA("RFC")
        End If
        ' The reader is closed before the adapter runs its query on the same connection.
        cmdEMA.Dispose()
        dtrEMA.Close()
        '
        sSQL = "Select " &
        "Catalogo_Cuentas.IdCta, " &
        "Catalogo_Cuentas.Exportar, " &
        "Catalogo_Cuentas.NumCta, " &
        "Catalogo_Cuentas.NomCta, " &
        "TipoCuentas.TipoCuenta, " &
        "Catalogo_Cuentas.Nivel, " &
        "Catalogo_Cuentas.Acredora, " &
        "Catalogo_Cuentas.SubCtaDe, " &
        "Catalogo_SAT.CodAgrup, " &
        "Catalogo_SAT.NombreCuenta, " &
        "Catalogo_Cuentas.F_Alta, " &
        "Catalogo_Cuentas.Exportado"
        ' The LEFT JOIN keeps accounts without a TipoCuentas match, and the outer RIGHT JOIN keeps
        ' them without a SAT match. Every filtered account therefore appears, with null
        ' TipoCuenta, CodAgrup or NombreCuenta where no match exists; CodAgrup comes from
        ' Catalogo_SAT, not from the account.
        sSQL &= " FROM Catalogo_SAT RIGHT JOIN (Catalogo_Cuentas LEFT JOIN TipoCuentas On Catalogo_Cuentas.TipoCuenta = TipoCuentas.TipoCta) On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
        If sFiltro <> "" Then
            sSQL &= " WHERE (" & sFiltro & ")"
        End If
        sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
        oCmd = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        oCmd.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMA_CC = New DataSet
        oCmd.Fill(dsEMA_CC, "Catalogo_Cuentas")
        Return False
ErrMsg:
        If Err.Number Then sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Datos del Catalogo de Cuentas")
        Return True
        Resume
    End Function
    '
    ' IMPRESION del CC        Rep_CatalogoCtas_List
    Public Function pfrCC_List_DataSet(ByRef dsEMA_CC As DataSet, ByVal sFiltro As String) As Boolean
        On Error GoTo ErrMsg
        Dim sMsg As String = "Error al verificar datos del Catalogo de Cuentas"
        Dim sSQL As String
        Dim cmdEMA As OleDb.OleDbCommand
        Dim oCmd As OleDb.OleDbDataAdapter
        '
        sSQL = "UPDATE Catalogo_Cuentas Set Exportar = -1"
        ' As in pfrCC_XML_DataSet, every account is marked Exportar = -1 before the list is read,
        ' whatever the filter.
        cmdEMA = New OleDb.OleDbCommand(sSQL, cnnEMA)
        cmdEMA.ExecuteNonQuery()
        '
        sSQL = "SELECT " &
        "Catalogo_Cuentas.IdCta, " &
        "Catalogo_Cuentas.NumCta, " &
        "Catalogo_Cuentas.NomCta, " &
        "TipoCuentas.TipoCuenta, " &
        "Catalogo_Cuentas.Nivel, " &
        "Catalogo_Cuentas.Acredora, " &
        "Catalogo_Cuentas.SubCtaDe, " &
        "Catalogo_SAT.CodAgrup, " &
        "Catalogo_SAT.NombreCuenta, " &
        "Catalogo_Cuentas.NivelTipoCuenta"
        ' The joins are the same as in the XML loader, so unmatched accounts still appear.
        ' NivelTipoCuenta is loaded instead of the export and date columns.
        sSQL &= " FROM Catalogo_SAT RIGHT JOIN (Catalogo_Cuentas LEFT JOIN TipoCuentas On Catalogo_Cuentas.TipoCuenta = TipoCuentas.TipoCta) On Catalogo_SAT.CodAgrup = Catalogo_Cuentas.CodAgrup"
        If sFiltro <> "" Then
            sSQL &= " WHERE (" & sFiltro & ")"
        End If
        sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
        oCmd = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        oCmd.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMA_CC = New DataSet
        oCmd.Fill(dsEMA_CC, "Catalogo_Cuentas")
        Return False
ErrMsg:
        If Err.Number Then sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Datos del Catalogo de Cuentas")
        Return True
        Resume
    End Function
    '
    Public Function pfrCC_List_ISR_Define_DataSet(ByRef dsEMA_CC As DataSet, ByVal sFiltro As String) As Boolean
        On Error GoTo ErrMsg
        Dim sMsg As String = "Error al verificar datos del Catalogo de Cuentas"
        Dim sSQL As String
        Dim oCmd As OleDb.OleDbDataAdapter
        '
        sSQL = "SELECT " &
        "Catalogo_Cuentas.IdCta, " &
        "Catalogo_Cuentas.TipoCuenta, " &
        "Catalogo_Cuentas.ISR_Integra, " &
        "Catalogo_Cuentas.NumCta, " &
        "Catalogo_Cuentas.NomCta, " &
        "TipoCuentas.TipoCuenta AS Tipo_Cuenta, " &
        "Catalogo_Cuentas.NivelTipoCuenta, " &
        "ISR_Tipo_Determina.Tipo_Determina"
        ' Both joins are inner joins, so an account whose TipoCuenta has no TipoCuentas row, or
        ' whose ISR_Integra has no ISR_Tipo_Determina row, is left out. The joined type name is
        ' returned as Tipo_Cuenta so it does not clash with the account's own TipoCuenta code.
        sSQL &= " FROM TipoCuentas INNER JOIN (Catalogo_Cuentas INNER JOIN ISR_Tipo_Determina ON Catalogo_Cuentas.ISR_Integra = ISR_Tipo_Determina.IdTipoDetermina) ON TipoCuentas.TipoCta = Catalogo_Cuentas.TipoCuenta"
        If sFiltro <> "" Then
            sSQL &= " WHERE (" & sFiltro & ")"
        End If
        sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
        oCmd = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        oCmd.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMA_CC = New DataSet
        oCmd.Fill(dsEMA_CC, "Catalogo_Cuentas")
        Return False
ErrMsg:
        If Err.Number Then sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Datos del Catalogo de Cuentas")
        Return True
        Resume
    End Function
    '
    Public Function pfrCC_ISR_Define_DataSet(ByRef dsISRdet As DataSet) As Boolean
        On Error GoTo ErrMsg
        Dim sMsg As String = "Error al verificar datos de la Determinación del ISR"
        Dim sSQL As String
        Dim oCmd As OleDb.OleDbDataAdapter
        '
        sSQL = "SELECT * FROM ISR_Tipo_Determina ORDER BY ISR_Tipo_Determina.IdTipoDetermina"
        ' The whole ISR_Tipo_Determina lookup table is loaded, ordered by IdTipoDetermina.
        oCmd = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        oCmd.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsISRdet = New DataSet
        oCmd.Fill(dsISRdet, "ISR_Tipo_Determina")
        Return False
ErrMsg:
        If Err.Number Then sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Datos del Catalogo de Cuentas")
        Return True
        Resume
    End Function
    '
    Function pfrCC_Nuevo(sCuenta As String, sFuente As String) As Long
        'Crea una cuenta en el catálogo de Cuentas
        'sCuenta NomCta
        'sFuente Instrucción SQL INSERT
        On Error GoTo ErrMsg
        Dim sMsg As String = "Error al agregar los datos del catálogo de cuentas"
        Dim sSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim oAdp As OleDb.OleDbDataAdapter
        Dim ds As DataSet
        '
        oCmd = New OleDb.OleDbCommand(sFuente, cnnEMA)
        oCmd.ExecuteNonQuery()
        '
        sSQL = "Select Catalogo_Cuentas.* FROM Catalogo_Cuentas WHERE (NomCta = ?)"
        oAdp = New OleDb.OleDbDataAdapter(sSQL, cnnEMA)
        ' The ? placeholder is bound by position. A Nothing name is sent as "".
        oAdp.SelectCommand.Parameters.AddWithValue("@NomCta", If(sCuenta, ""))
        oAdp.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ds = New DataSet
        oAdp.Fill(ds, "Catalogo_Cuentas")
        Dim rws() As DataRow
        ' The rows are filtered again in memory with quotes doubled for the DataTable expression,
        ' so Caja 'A' becomes Caja ''A''. The highest IdCta comes first, so when names repeat, the
        ' largest id is returned.
        rws = ds.Tables("Catalogo_Cuentas").Select("NomCta='" & Replace(sCuenta, "'", "''") & "'", "IdCta DESC")
        ' When no row is found, control falls through into ErrMsg with Err.Number at 0. Only the
        ' "could not create" text is shown, and -1 is returned.
        If rws.Count = 0 Then
            sMsg = "No ha sido posible crear la cuenta: '" & sCuenta & "'"
        Else
            Return rws(0)("IdCta")
        End If
ErrMsg:
        If Err.Number Then sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Catálogo de Cuentas")
        ' -1 is the failure value, both for a thrown error and for an account that was not found
        ' after the insert.
        Return -1
    End Function
    '
    Function pfrCC_NuevaCta(sCuentaMayor As String, dsCC As DataSet, boAfectable As Boolean) As String
        On Error GoTo ErrMsg
        'Proporciona el siguiente nombre de cuenta disponible en el catálogo
        'Se utiliza el objeto dsCC
        'Regresa el nuevo número de cuenta o vacío "" si no fue posible determinar su número de cuenta
        If sCuentaMayor = "" Then sCuentaMayor = AP_CC_Formato
        Dim sCta() As String = Split(sCuentaMayor, "-")
        ' By default the last dash-separated segment is the one incremented.
        Dim I As Integer = sCta.Length - 1
        ' For a non-afectable account with three or more segments, the second-to-last segment is
        ' incremented, but only when both of the last two segments are all zeros. For 1100-000-000
        ' the index is 1; for 1100-001-000 a non-zero segment moves the index back to 2.
        If Not boAfectable And sCta.Length > 2 Then
            I = sCta.Length - 2
            For K As Integer = sCta.Length - 2 To sCta.Length - 1
                Dim sQ As String = Replace(sCta(K), "0", "", 1, -1, CompareMethod.Text)
                If sQ <> "" Then I = sCta.Length - 1
            Next
        End If

        Dim sNumCta As String = sCta(I)
        ' Each pass produces the next candidate for segment I. The loop ends when a candidate is
        ' not in dsCC or when the counter wraps around.
        Do While sNumCta.Length = sCta(I).Length
            Dim sChars As String
            Dim sQ As String
            ' The segment is counted up from its rightmost character with carry. The digits 0–8
            ' and the letters A–Y (or a–y) step up by one and stop. A 9 becomes 0 and carries, a Z
            ' becomes A and carries, and any other character becomes 0 and carries. So 009 gives
            ' 010, and 0AZ gives 0BA.
            For K1 As Integer = sNumCta.Length To 1 Step -1
                sChars = Mid(sNumCta, K1, 1)
                sQ = ""
                If K1 > 1 Then sQ = Mid(sNumCta, 1, K1 - 1)
                If IsNumeric(sChars) Then
                    If sChars <> "9" Then
                        sChars = Format(CInt(sChars) + 1, "0")
                        sQ &= sChars
                        If K1 < sNumCta.Length Then sQ &= Mid(sNumCta, K1 + 1)
                        sNumCta = sQ
                        Exit For
                    Else
                        sQ &= "0"
                    End If
                ElseIf Asc(sChars.ToUpper()) < 65 Or Asc(sChars.ToUpper()) > 90 Then
                    sQ &= "0"
                ElseIf sChars <> "Z" And sChars <> "z" Then
                    ' Adding 1 to the character code keeps the case, so a becomes b and A becomes
                    ' B.
                    sChars = Chr(Asc(sChars) + 1)
                    sQ &= sChars
                    If K1 < sNumCta.Length Then sQ &= Mid(sNumCta, K1 + 1)
                    sNumCta = sQ
                    Exit For
                Else
                    sQ &= "A"
                End If
                If K1 < sNumCta.Length Then sQ &= Mid(sNumCta, K1 + 1)
                sNumCta = sQ
            Next
            ' A result made only of 0s and As means the carry ran off the left end; for example,
            ' 99 gives 00. "" is returned to say that no number is available.
            If sNumCta <> "" AndAlso Replace(Replace(sNumCta, "0", ""), "A", "") = "" Then Return ""
            sCta(I) = sNumCta
            sChars = Join(sCta, "-")
            Dim rw() As DataRow
            ' Uniqueness is checked only against the rows already loaded in dsCC's
            ' Catalogo_Cuentas table, using the full dashed number. For example, 1100-002 is tried
            ' after 1100-001.
            rw = dsCC.Tables("Catalogo_Cuentas").Select("NumCta = '" & sChars & "'")
            If rw Is Nothing Or rw.Length = 0 Then Exit Do
        Loop
        ' The free segment is joined back with the untouched segments, so 1100-000-000
        ' (non-afectable) becomes 1100-001-000 if that number is free.
        sCta(I) = sNumCta
        sNumCta = Join(sCta, "-")
        Return sNumCta
ErrMsg:
        ' An error also returns "", which looks the same to callers as running out of numbers.
        MsgBox("Error al verificar el nuevo número de cuenta" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Catálogo de Cuentas")
        Return ""
    End Function
    '
End Module

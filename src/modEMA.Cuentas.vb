' Works on the account catalog reached through the shared cnnEMA OleDb connection, which must
' already be open. It gives each account type a sign in Naturaleza_Manejo and copies that sign to
' the matching accounts. It can also count or delete every catalog account. Finally, it can mark
' an account and all accounts below it in one of five IdSubCuenta columns of Catalogo_SubCuentas.
' The routines with error handlers show a message box on failure: the Boolean ones return False on
' success and True after an error, and the count returns -1.
Partial Module modEMA


#Region "Conexión a Bases de Datos de EMA"

    ''' <summary>
    ''' Sets the sign for each account type: Act, Cos, Gas and Ord get 1, while Pas, Cap and Ing get
    ''' -1. Rows with any other TipoCta keep their value, and their accounts are not changed.
    ''' Returns True once the loop ends.
    ''' </summary>
    Public Function pfrCC_Naturaleza_Manejo() As Boolean
        Dim strSQL As String = "SELECT * FROM TipoCuentas"
        Dim daTipoCta As New OleDb.OleDbDataAdapter(strSQL, cnnEMA)
        ' AddWithKey loads the primary key, which the command builder needs to generate the UPDATE
        ' that writes an edited row back.
        daTipoCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsTipoCta As New DataSet


        daTipoCta.Fill(dsTipoCta, "TipoCuentas")

        For Each drwTipoCta In dsTipoCta.Tables("TipoCuentas").Rows
            Dim NatMan As String = ""
            Select Case drwTipoCta("TipoCta")
                Case "Act"
                    NatMan = "1"
                Case "Pas"
                    NatMan = "-1"
                Case "Cap"
                    NatMan = "-1"
                Case "Ing"
                    NatMan = "-1"
                Case "Cos"
                    NatMan = "1"
                Case "Gas"
                    NatMan = "1"
                Case "Ord"
                    NatMan = "1"
            End Select
            If NatMan <> "" Then
                ' The builder attaches itself to the adapter and supplies the update command used
                ' by the Update call below.
                Dim cmdCommandBuilder As New OleDb.OleDbCommandBuilder(daTipoCta)
                drwTipoCta.BeginEdit()
                drwTipoCta("Naturaleza_Manejo") = CInt(NatMan)
                drwTipoCta.EndEdit()
                ' Each row is saved right after it is edited. AcceptChanges then marks it
                ' unchanged, so the next pass's Update sends only that pass's row.
                daTipoCta.Update(dsTipoCta, "TipoCuentas")
                dsTipoCta.AcceptChanges()

                ' NatMan can only be "1" or "-1" here, so it is joined into the SQL text, while
                ' the type code goes in as the ? parameter. For example, a "Pas" row sets every
                ' Catalogo_Cuentas row with TipoCuenta = "Pas" to -1.
                strSQL = "UPDATE Catalogo_Cuentas SET Naturaleza_Manejo = " & NatMan & " WHERE (TipoCuenta = ?)"
                Dim cmdContabilizar As New OleDb.OleDbCommand(strSQL, cnnEMA)
                cmdContabilizar.Parameters.AddWithValue("@TipoCuenta", drwTipoCta("TipoCta"))
                cmdContabilizar.ExecuteNonQuery()
            End If
        Next

        daTipoCta.Dispose()
        dsTipoCta.Dispose()

        strSQL = "UPDATE Catalogo_Cuentas SET Naturaleza_Manejo = 1 WHERE (IsNull(Naturaleza_Manejo) OR Naturaleza_Manejo = 0)"
        Return True
    End Function

    ''' <summary>
    ''' Returns the number of rows in Catalogo_Cuentas, 0 when the table is empty, or -1 after the
    ''' error message if the read fails.
    ''' </summary>
    Public Function pfrCC_Cuentas() As Long
        On Error GoTo ErrorHandler
        Dim sError As String = "Error al verificar datos del Catalogo de Cuentas"
        Dim strSQL As String = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas ORDER BY Catalogo_Cuentas.NumCta"
        Dim daCatalogoCtas As New OleDb.OleDbDataAdapter(strSQL, cnnEMA)
        daCatalogoCtas.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsCatalogoCtas As New DataSet
        daCatalogoCtas.Fill(dsCatalogoCtas, "Catalogo_Cuentas")
        Dim CtasCont As Long = 0
        If dsCatalogoCtas.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            CtasCont = dsCatalogoCtas.Tables("Catalogo_Cuentas").Rows.Count
        End If
        daCatalogoCtas.Dispose()
        dsCatalogoCtas.Dispose()
        daCatalogoCtas = Nothing
        dsCatalogoCtas = Nothing
        Return CtasCont

' Reached only through On Error, because the success path returns before this label.
ErrorHandler:
        If Err.Number <> 0 Then
            sError = sError & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(sError, vbInformation, "Datos del Catalogo de Cuentas")
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every row of Catalogo_Cuentas without a filter. Returns False when the delete runs
    ''' and True after showing any error.
    ''' </summary>
    Public Function pfrCC_Cuentas_Eliminar() As Boolean
        On Error GoTo ErrorHandler
        Dim sError As String = "Error al verificar datos del Catalogo de Cuentas"
        Dim strSQL As String = "DELETE Catalogo_Cuentas.* FROM Catalogo_Cuentas"
        Dim cmdEliminar As New OleDb.OleDbCommand(strSQL, cnnEMA)
        cmdEliminar.ExecuteNonQuery()
        Return False

ErrorHandler:
        If Err.Number <> 0 Then
            sError = sError & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(sError, vbInformation, "Datos del Catalogo de Cuentas")
        Return True
    End Function

    ''' <summary>
    ''' Writes IdCtaAct into one IdSubCuenta slot for the account itself and for each account below
    ''' it, following IdSubCtaDe links. IdSubCtaNum is ByRef, so a slot chosen here is handed back
    ''' to the caller. Returns False when done, and True if the account is missing or an error
    ''' occurs.
    ''' </summary>
    Public Function pfrCC_SubCuentas(ByVal IdCtaAct As Long, ByRef IdSubCtaNum As Long) As Boolean
        On Error GoTo ErrorHandler
        Dim sError As String = "Error al verificar datos de las SubCuentas del Catalogo de Cuentas"
        Dim strSQL As String = ""

        frmAP_Menu.ts2.Text = "Verificando SubCuentas"

        ' With no slot given, takes the first CC_SubCta1..5 setting that is empty, "0" or already
        ' holds the current user's id. If all five belong to others, slot 5 is reused, and the
        ' chosen setting is saved with the user's id.
        If IdSubCtaNum = 0 Then
            For I = 1 To 5
                strSQL = pfrEM_Config("CC_SubCta" & Format(I, "0"))
                If strSQL = "" Or strSQL = "0" OrElse CDbl(strSQL) = IdUsuarioAct Then
                    IdSubCtaNum = I
                    Exit For
                End If
            Next
            If IdSubCtaNum = 0 Then
                IdSubCtaNum = 5
            End If
            pfrEM_Config_Guardar("CC_SubCta" & Format(IdSubCtaNum, "0"), Format(IdUsuarioAct, "0"))
        End If

        Dim strCampoIdSubCta As String = "IdSubCuenta" & Format(IdSubCtaNum, "0")
        ' Clears the chosen slot in every row so that marks from an earlier run of that slot do
        ' not remain.
        strSQL = "UPDATE Catalogo_SubCuentas SET " & strCampoIdSubCta & " = 0"
        Dim cmdEliminar As New OleDb.OleDbCommand(strSQL, cnnEMA)
        cmdEliminar.ExecuteNonQuery()

        strSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas ORDER BY Catalogo_Cuentas.NumCta"
        Dim daCatalogoCtas As New OleDb.OleDbDataAdapter(strSQL, cnnEMA)
        daCatalogoCtas.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsCatalogoCtas As New DataSet

        daCatalogoCtas.Fill(dsCatalogoCtas, "Catalogo_Cuentas")
        ' Rows.Find looks accounts up by the IdCta key loaded by AddWithKey.
        Dim drwCta As DataRow = dsCatalogoCtas.Tables("Catalogo_Cuentas").Rows.Find(IdCtaAct)
        If drwCta Is Nothing Then
            daCatalogoCtas.Dispose()
            dsCatalogoCtas.Dispose()
            daCatalogoCtas = Nothing
            dsCatalogoCtas = Nothing
            Return True
        End If
        drwCta = Nothing


        ' The walk goes level by level, and this array holds the current level, starting with the
        ' account itself.
        Dim rowsCatalogoCtas(0) As DataRow
        rowsCatalogoCtas(0) = dsCatalogoCtas.Tables("Catalogo_Cuentas").Rows.Find(IdCtaAct)
        Dim ActNumCta As String = rowsCatalogoCtas(0)("NumCta") & "  " & rowsCatalogoCtas(0)("NomCta")
        Dim Nivel As Integer = 0

        frmAP_Menu.ts2.Text = "Verificando SubCuentas de la Cuenta " & ActNumCta

        ' Example: account 10 has children 20 and 21, and account 30 sits under 20. The passes
        ' handle {10}, then {20, 21}, then {30}. The filter "IdSubCtaDe In(30)" then returns no
        ' rows, and the loop ends.
        Do While Not rowsCatalogoCtas Is Nothing
            If rowsCatalogoCtas.Length < 1 Then Exit Do

            Dim daSubCatalogoCtas As OleDb.OleDbDataAdapter
            Dim dsSubCatalogoCtas As DataSet
            Dim drwSubCta As DataRow
            Dim cmdSubCommandBuilder As OleDb.OleDbCommandBuilder
            Dim ListIdCta As New List(Of String)
            For I = 0 To rowsCatalogoCtas.Length - 1
                ' Meeting the starting account again after the first row means the IdSubCtaDe
                ' links form a cycle. The walk stops and continues to the cleanup below.
                If rowsCatalogoCtas(I)("IdCta") = IdCtaAct And Nivel <> 0 Then
                    MsgBox("La Cuenta: " & ActNumCta & " tiene como Cuenta de Mayor una SubCuenta y hace que el procedimiento sea recursivo", MsgBoxStyle.Critical, "Verificación de SubCuentas")
                    Exit Do
                End If
                ' Nivel counts processed rows, not levels. A count above twice the catalog's row
                ' count is treated as a loop.
                If Nivel > dsCatalogoCtas.Tables("Catalogo_Cuentas").Rows.Count * 2 Then
                    MsgBox("La Cuenta: " & ActNumCta & " tiene como Cuenta de Mayor una SubCuenta y hace que el procedimiento sea recursivo", MsgBoxStyle.Information, "Verificación de SubCuentas")
                    Exit Do
                End If
                Nivel += 1
                strSQL = "SELECT Catalogo_SubCuentas.* FROM Catalogo_SubCuentas WHERE (IdCta = ?)"
                daSubCatalogoCtas = New OleDb.OleDbDataAdapter(strSQL, cnnEMA)
                daSubCatalogoCtas.SelectCommand.Parameters.AddWithValue("@IdCta", rowsCatalogoCtas(I)("IdCta"))
                daSubCatalogoCtas.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dsSubCatalogoCtas = New DataSet
                daSubCatalogoCtas.Fill(dsSubCatalogoCtas, "Catalogo_SubCuentas")
                ' Find uses IdCta as the key of Catalogo_SubCuentas, so each account has at most
                ' one row there, which is either created or updated.
                drwSubCta = dsSubCatalogoCtas.Tables("Catalogo_SubCuentas").Rows.Find(rowsCatalogoCtas(I)("IdCta"))
                cmdSubCommandBuilder = New OleDb.OleDbCommandBuilder(daSubCatalogoCtas)

                If drwSubCta Is Nothing Then
                    ' A new row starts with all five slots at 0 and only the chosen slot holding
                    ' IdCtaAct.
                    drwSubCta = dsSubCatalogoCtas.Tables("Catalogo_SubCuentas").NewRow
                    drwSubCta.BeginEdit()
                    drwSubCta("IdCta") = rowsCatalogoCtas(I)("IdCta")
                    drwSubCta("IdSubCuenta1") = 0
                    drwSubCta("IdSubCuenta2") = 0
                    drwSubCta("IdSubCuenta3") = 0
                    drwSubCta("IdSubCuenta4") = 0
                    drwSubCta("IdSubCuenta5") = 0
                    drwSubCta(strCampoIdSubCta) = IdCtaAct
                    drwSubCta.EndEdit()
                    dsSubCatalogoCtas.Tables("Catalogo_SubCuentas").Rows.Add(drwSubCta)
                Else
                    drwSubCta.BeginEdit()
                    drwSubCta(strCampoIdSubCta) = IdCtaAct
                    drwSubCta.EndEdit()
                End If
                daSubCatalogoCtas.Update(dsSubCatalogoCtas, "Catalogo_SubCuentas")
                dsSubCatalogoCtas.AcceptChanges()
                ListIdCta.Add(rowsCatalogoCtas(I)("IdCta"))
                daSubCatalogoCtas.Dispose()
                dsSubCatalogoCtas.Dispose()
                daSubCatalogoCtas = Nothing
                dsSubCatalogoCtas = Nothing
                drwSubCta = Nothing
            Next
            ' The ids handled in this pass become the parent filter, so the next pass picks up
            ' their direct sub-accounts from the in-memory catalog.
            strSQL = "IdSubCtaDe In(" & Join(ListIdCta.ToArray, ", ") & ")"
            rowsCatalogoCtas = dsCatalogoCtas.Tables("Catalogo_Cuentas").Select(strSQL)
        Loop

        rowsCatalogoCtas = Nothing
        daCatalogoCtas.Dispose()
        dsCatalogoCtas.Dispose()
        daCatalogoCtas = Nothing
        dsCatalogoCtas = Nothing
        frmAP_Menu.ts2.Text = ""
        Return False

' Shows the error and leaves through Salir_Error, so the caller receives True.
ErrorHandler:
        If Err.Number <> 0 Then
            sError = sError & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(sError, vbInformation, "Datos de las SubCuentas del Catalogo de Cuentas")
        pfrCC_SubCuentas = False
        GoTo Salir_Error

        Resume
Salir_Error:
        Return True
    End Function
#End Region
End Module

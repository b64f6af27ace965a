' Loads accounting data and SAT tax catalogs from the shared OLE DB connection cnnEMA into
' DataSets for the IVA and third-party operation screens. Each function builds a SELECT, replaces
' the ByRef DataSet with a new one filled into a named table, and returns False on success or True
' after showing a message box. The IVA determination function works in two stages: it first reads
' the relevant account id from Empresa or Catalogo_Cuentas, then queries grouped policy movements
' for a period worked out from the month and the calculation type. Some functions splice a
' caller-supplied filter into the WHERE clause as SQL text, while the lookups by key bind a
' positional ? parameter.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Text
Imports Microsoft.VisualBasic

Partial Module modEMA

#Region "Ingresos"
    ''' <summary>
    ''' Returns True both on an exception and when the needed IVA account is missing, and False only
    ''' after the movement query has filled table "Poliza_Movimiento". On either early exit
    ''' dsIVA_PolMovs is left as an empty DataSet.
    ''' </summary>
    Public Function pfrIva_Determina_PolMovimientos_DataSet(ByRef dsIVA_PolMovs As System.Data.DataSet, ByVal iMes As Integer, ByVal iTipoCalculo As Integer, ByVal iTipoDatos As Integer, ByVal boDesglose As Boolean, ByVal sFiltro As String) As Boolean
        ' iTipoDatos = 0 - Datos de IVA trasladado cobrado
        ' iTipoDatos = 1 - Datos de IVA acreditado pagado
        ' iTipoDatos = 2 - Datos de IVA retenido

        Dim strRutina As String = "Error al verificar los datos de los Movimientos en Póliza de la Determinación del IVA. Mes " & iMes
        Dim strSQL As String
        Try
            Dim adPoliza As OleDbDataAdapter
            Dim lngIdCta_IVA_Trasladado_Cobrado As Long = 0                 ' Id Cta Contable de IVA trasladado cobrado
            Dim lngIdCta_IVA_Acreditado_Pagado As Long = 0                  ' Id Cta Contable de IVA acreditado pagado
            Dim lngIdCta_IVA_Retenido As Long = 0                           ' Id Cat Contable de IVA retenido
            Dim strSQLFiltro As New StringBuilder

            ' Any iTipoDatos other than 2, not just 0 and 1, takes this branch and reads both
            ' account ids from the company record.
            If iTipoDatos <> 2 Then
                ' IVA Trasladado o Acreditado

                ' Obtiene las Cuentas Contables de IVA trasladado cobrado y IVA acreditado pagado  
                strSQL = "SELECT * FROM Empresa"
                adPoliza = New OleDbDataAdapter(strSQL, cnnEMA)
                adPoliza.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dsIVA_PolMovs = New System.Data.DataSet
                adPoliza.Fill(dsIVA_PolMovs, "Empresa")
                ' Only the first Empresa row is read. If the table is empty, Rows(0) throws, and
                ' the Catch block reports the error and returns True.
                Dim rowEmpresa As DataRow = dsIVA_PolMovs.Tables("Empresa").Rows(0)
                ' The Items are converted implicitly to Long. A DBNull value throws here and ends
                ' in the Catch block.
                lngIdCta_IVA_Acreditado_Pagado = rowEmpresa.Item("IdCta_CP_IVA_AP")
                lngIdCta_IVA_Trasladado_Cobrado = rowEmpresa.Item("IdCta_CP_IVA_TP")
                ' Replaced so the Empresa lookup table is not handed back to the caller mixed with
                ' the movement data.
                dsIVA_PolMovs = New System.Data.DataSet
                ' Either account id being zero or negative stops the process. Or evaluates both
                ' sides, which is harmless here.
                If lngIdCta_IVA_Acreditado_Pagado <= 0 Or lngIdCta_IVA_Trasladado_Cobrado <= 0 Then
                    MsgBox("No ha sido posible localizar las cuentas de IVA Acreditado Pagado y/o IVA Trasladado Cobrado", MsgBoxStyle.Information, "Datos de los Movimientos en Póliza de la Determinación del IVA")
                    ' Brings frmEM_Consulta forward if it is already open, otherwise shows it as
                    ' an MDI child of frmAP_Menu.
                    If Application.OpenForms().OfType(Of Form).Contains(frmEM_Consulta) Then
                        frmEM_Consulta.Select()
                    Else
                        frmEM_Consulta.MdiParent = frmAP_Menu
                        frmEM_Consulta.Show()
                    End If
                    ' True is returned here as well, so the caller sees missing accounts the same
                    ' way it sees a failure.
                    Return True
                End If
            Else
                ' Determina la Cuenta contable de IVA retenido
                strSQL = "SELECT * FROM Catalogo_Cuentas WHERE (CodAgrup = '216.10' AND Afectable = True)"
                adPoliza = New OleDbDataAdapter(strSQL, cnnEMA)
                adPoliza.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dsIVA_PolMovs = New System.Data.DataSet
                adPoliza.Fill(dsIVA_PolMovs, "Catalogo_Cuentas")
                Dim rowCta As DataRow = dsIVA_PolMovs.Tables("Catalogo_Cuentas").Rows(0)
                lngIdCta_IVA_Retenido = rowCta.Item("IdCta")
                dsIVA_PolMovs = New System.Data.DataSet
                ' Only a zero id is rejected on this path.
                If lngIdCta_IVA_Retenido = 0 Then
                    MsgBox("No ha sido posible localizar las cuentas de IVA retenido", MsgBoxStyle.Information, "Datos de los Movimientos en Póliza de la Determinación del IVA")
                    Return True
                End If
            End If

            strSQLFiltro.Clear()
            ' Debe and Haber are summed per account, policy type and month. Every non-aggregated
            ' column here must also appear in the GROUP BY below, or the provider rejects the
            ' query.
            strSQLFiltro.Append("SELECT CC.IdCta, Poliza.TipoPoliza, Poliza.Mes, CC.NumCta, CC.NomCta, CC.TipoCuenta")
            strSQLFiltro.Append(", Sum(Poliza_Movimiento.Debe) AS TDebe, Sum(Poliza_Movimiento.Haber) AS THaber")
            ' Adding IdMovPoliza both here and in the GROUP BY at the end splits the sums so that
            ' each movement becomes its own row. The two places must be kept in step.
            If boDesglose = True Then
                strSQLFiltro.Append(", Poliza_Movimiento.IdMovPoliza")
            End If
            strSQLFiltro.Append(" FROM (Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza) INNER JOIN Catalogo_Cuentas AS CC ON")
            strSQLFiltro.Append(" Poliza_Movimiento.IdCta = CC.IdCta")
            ' iMesBase is the first month of the period that contains iMes. Example for bimonths
            ' (2): iMes=5 gives Fix(2.5)*2=4, then 5 Mod 2=1 adds 1, giving 5 (months 5 and 6).
            ' iMes=6 gives 6, and 6 Mod 2=0 adds -(2-1), giving 5 again.
            Dim iMesBase As Integer = Fix(iMes / iTipoCalculo) * iTipoCalculo
            ' Example for quarters (3): iMes=4 gives 3+1=4, and iMes=6 gives 6-2=4, so both select
            ' months 4, 5 and 6. For monthly (1), iMesBase always equals iMes.
            iMesBase += If((iMes Mod iTipoCalculo) >= 1, 1, (iTipoCalculo - 1) * -1)
            ' Types 1, 2, 3 and 6 filter by month. Other values, such as 4 or 12, reach Case Else
            ' and include all months.
            Select Case iTipoCalculo
                Case 1      ' Mes
                    ' Each branch opens the WHERE parenthesis that is closed by ") GROUP BY"
                    ' further down. #1/1/1990# is an Access/Jet date literal.
                    strSQLFiltro.Append(String.Format(" WHERE (Poliza.FechaRegistro > #1/1/1990# AND Poliza.Mes = {0}", iMes))
                Case 2      ' Bimestre
                    strSQLFiltro.Append(String.Format(" WHERE (Poliza.FechaRegistro > #1/1/1990# AND Poliza.Mes In({0}, {1})", iMesBase, iMesBase + 1))
                Case 3      ' Trimestre
                    strSQLFiltro.Append(String.Format(" WHERE (Poliza.FechaRegistro > #1/1/1990# AND Poliza.Mes In({0}, {1}, {2})", iMesBase, iMesBase + 1, iMesBase + 2))
                Case 6      ' Semestre
                    strSQLFiltro.Append(String.Format(" WHERE (Poliza.FechaRegistro > #1/1/1990# AND Poliza.Mes In({0}, {1}, {2}, {3}, {4}, {5})", iMesBase, (iMesBase + 1), (iMesBase + 2), (iMesBase + 3), (iMesBase + 4), (iMesBase + 5)))
                Case Else   ' Todas
                    strSQLFiltro.Append(" WHERE (Poliza.FechaRegistro > #1/1/1990#")
            End Select
            ' For an iTipoDatos value outside 0 to 2, no account condition is appended, and
            ' movements of every account are returned.
            Select Case iTipoDatos
                Case 0      ' Datos de IVA trasladado cobrado
                    strSQLFiltro.Append(String.Format(" AND CC.IdCta = {0}", lngIdCta_IVA_Trasladado_Cobrado))
                Case 1      ' Datos de IVA acreditado pagado
                    strSQLFiltro.Append(String.Format(" AND CC.IdCta = {0}", lngIdCta_IVA_Acreditado_Pagado))
                Case 2      ' Datos de IVA retenido
                    strSQLFiltro.Append(String.Format(" AND CC.IdCta = {0}", lngIdCta_IVA_Retenido))
            End Select
            ' sFiltro is inserted verbatim as SQL, ANDed inside its own parentheses. It may refer
            ' to Poliza, Poliza_Movimiento or the alias CC.
            If sFiltro <> "" Then
                strSQLFiltro.AppendFormat(" AND ({0})", sFiltro)
            End If
            ' This closing parenthesis matches the one opened in whichever WHERE variant was
            ' chosen above.
            strSQLFiltro.Append(") GROUP BY CC.IdCta, Poliza.TipoPoliza, Poliza.Mes, CC.NumCta, CC.NomCta, CC.TipoCuenta")
            If boDesglose = True Then
                strSQLFiltro.Append(", Poliza_Movimiento.IdMovPoliza")
            End If
            ' Rows come out ordered by month and then by account number.
            strSQLFiltro.Append(" ORDER BY Poliza.Mes, CC.NumCta")

            ' The adapter variable is reused for the final query, and a new DataSet replaces any
            ' left from the lookup step.
            adPoliza = New OleDbDataAdapter(strSQLFiltro.ToString, cnnEMA)
            adPoliza.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsIVA_PolMovs = New System.Data.DataSet
            adPoliza.Fill(dsIVA_PolMovs, "Poliza_Movimiento")
        Catch ex As Exception
            ' The exception text is appended under the routine's description for the message box.
            strRutina += vbNewLine & ex.Message
            MsgBox(strRutina, MsgBoxStyle.Information, "Datos de los Movimientos en Póliza de la Determinación del IVA")
            Return True
        End Try
        ' False signals success, the opposite of the usual Boolean sense.
        Return False
    End Function
#End Region

#Region " Datos del Catalogo de Bancos del SAT "
    ''' <summary>
    ''' Fills "SAT_Bancos" ordered by Clave and returns False, or shows a message and returns True
    ''' on error. With boSinSeleccion, a placeholder row is inserted in front of the real banks.
    ''' </summary>
    Public Function pfrSAT_Bancos_DataSet(ByRef dsSAT_Bancos As System.Data.DataSet, ByVal boSinSeleccion As Boolean) As Boolean
        ' Any runtime error in the body jumps to SATBanco_Error, skipping the remaining steps.
        On Error GoTo SATBanco_Error
        Dim strRutina As String = "Error al verificar datos del Catalogo de Bancos del SAT"
        Dim strSQL As String = "SELECT SAT_Bancos.* FROM SAT_Bancos"
        strSQL += " ORDER BY SAT_Bancos.Clave"

        Dim adSATBanco As New OleDbDataAdapter(strSQL, cnnEMA)
        adSATBanco.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_Bancos = New DataSet
        adSATBanco.Fill(dsSAT_Bancos, "SAT_Bancos")

        ' 2021.02.09
        If boSinSeleccion = True Then
            ' NewRow takes the schema loaded by the Fill. Columns not set below keep their
            ' defaults.
            Dim rowBnc As DataRow = dsSAT_Bancos.Tables("SAT_Bancos").NewRow
            ' If the key information loaded by AddWithKey makes a column unique or non-null in a
            ' way this row breaks, InsertAt raises an error and the handler runs.
            rowBnc.Item("Clave") = "000"
            rowBnc.Item("NomCorto") = "--- Sin seleccionar ---"
            rowBnc.Item("Nombre") = "--- Sin seleccionar ---"
            ' InsertAt(0) places the placeholder first regardless of the ORDER BY. The row exists
            ' only in memory, and nothing is written to the database here.
            dsSAT_Bancos.Tables("SAT_Bancos").Rows.InsertAt(rowBnc, 0)
        End If

        ' Returning here keeps the success path from falling into the error handler below.
        Return False
SATBanco_Error:
        ' A nonzero Err.Number converts to True, so the number and description are added only when
        ' an error is actually set.
        If Err.Number Then
            strRutina += vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(strRutina, MsgBoxStyle.Information, "Datos del Catalogo de Bancos del SAT")
        Return True
        Resume
    End Function

    ''' <summary>
    ''' Looks up one bank by Clave and returns "Clave  NomCorto", plus "  Nombre" when boIncNombre
    ''' is set, each joined by two spaces. Returns "" when no row matches and also after an error,
    ''' although the error case shows a message first.
    ''' </summary>
    Public Function pfrSAT_Bancos_Datos(ByVal sClave As String, ByVal boIncNombre As Boolean) As String
        On Error GoTo fin_error
        Dim strRutina As String = "Error al verificar datos del Catalogo de Bancos del SAT"
        ' The ? is a positional OleDb parameter. The name given to AddWithValue does not bind it;
        ' only the order does.
        Dim strSQL As String = "SELECT SAT_Bancos.* FROM SAT_Bancos WHERE (Clave = ?) ORDER BY SAT_Bancos.Clave"

        Dim adSATBanco As New OleDbDataAdapter(strSQL, cnnEMA)
        ' A Nothing clave becomes "", so the command gets a string value instead of Nothing.
        adSATBanco.SelectCommand.Parameters.AddWithValue("Clave", If(sClave, ""))
        adSATBanco.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dsSATBanco As New DataSet
        adSATBanco.Fill(dsSATBanco, "SAT_Bancos")
        ' strSQL is reused from here on to hold the result text.
        strSQL = ""
        ' Only the first matching row is used.
        If dsSATBanco.Tables("SAT_Bancos").Rows.Count > 0 Then
            Dim row As DataRow = dsSATBanco.Tables("SAT_Bancos").Rows(0)
            strSQL = row.Item("Clave") & "  " & row.Item("NomCorto")
            If boIncNombre = True Then
                strSQL = strSQL & "  " & row.Item("Nombre")
            End If
        End If
        Return strSQL
fin_error:
        If Err.Number Then
            strRutina = strRutina & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(strRutina, MsgBoxStyle.Information, "Datos del Catalogo de Bancos del SAT")
        Return ""
        Resume
    End Function
#End Region

#Region " Datos del Catalogo de Monedas del SAT "
    ''' <summary>
    ''' Fills "SAT_Moneda" with every currency ordered by Codigo. Same False/True convention as the
    ''' other loaders.
    ''' </summary>
    Public Function pfrSAT_Monedas_DataSet(ByRef dsSAT_Monedas As System.Data.DataSet) As Boolean
        On Error GoTo fin_error
        Dim strRutina As String = "Error al verificar datos del Catalogo de Monedas del SAT"
        Dim strSQL As String = "Select SAT_Moneda.* FROM SAT_Moneda ORDER BY SAT_Moneda.Codigo"
        Dim adSATMonedas As New OleDbDataAdapter(strSQL, cnnEMA)
        adSATMonedas.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_Monedas = New DataSet
        ' Select rows.
        adSATMonedas.Fill(dsSAT_Monedas, "SAT_Moneda")
        Return False

fin_error:
        If Err.Number Then
            strRutina = strRutina & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(strRutina, MsgBoxStyle.Information, "Datos del Catalogo de Monedas del SAT")
        Return True
    End Function
#End Region

#Region " Datos del Catalogo de Métodos de Pago del SAT "
    ''' <summary>
    ''' Fills "SAT_MetodoPago" with every payment method ordered by Clave.
    ''' </summary>
    Public Function pfrSAT_MetodosPago_DataSet(ByRef dsSAT_MPago As System.Data.DataSet) As Boolean
        On Error GoTo fin_error
        Dim strRutina As String = "Error al verificar datos del Catalogo de Métodos de Pago del SAT"
        Dim strSQL As String = "Select SAT_MetodoPago.* FROM SAT_MetodoPago ORDER BY SAT_MetodoPago.Clave"
        Dim adMPagoSAT As New OleDbDataAdapter(strSQL, cnnEMA)
        adMPagoSAT.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_MPago = New DataSet
        ' Select rows.
        adMPagoSAT.Fill(dsSAT_MPago, "SAT_MetodoPago")
        Return False

fin_error:
        If Err.Number Then
            strRutina = strRutina & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(strRutina, MsgBoxStyle.Information, "Datos del Catalogo de Métodos de Pago del SAT")
        Return True
    End Function
#End Region

#Region " Datos del Catalogo DE IVA de Tipos de Tercero del SAT "
    ''' <summary>
    ''' Fills "SAT_IVA_PV_Tipos" with third-party types and a computed PV_Tipo column. boSoloProv
    ''' keeps only IdTipoProv 'PN' and 'PE'. boIncNoAplica adds a constant 'NA' row.
    ''' </summary>
    Public Function pfrSAT_IVA_PV_Tipos_DataSet(ByRef dsSAT_IVA_PV_Tipos As System.Data.DataSet, ByVal boSoloProv As Boolean, ByVal boIncNoAplica As Boolean) As Boolean
        On Error GoTo fin_error
        Dim strRutina As String = "Error al verificar datos del Catalogo DE IVA de Tipos de Tercero del SAT"
        ' The doubled quotes place " - " inside the SQL, where Jet's & joins it into "Clave -
        ' Nombre".
        Dim strSQL As String = "SELECT SAT_IVA_PV_Tipos.IdTipoProv, SAT_IVA_PV_Tipos.Nombre, SAT_IVA_PV_Tipos.Clave, ([SAT_IVA_PV_Tipos].[Clave] & "" - "" & [SAT_IVA_PV_Tipos].[Nombre]) As PV_Tipo FROM SAT_IVA_PV_Tipos"
        If boSoloProv = True Then
            ' This WHERE belongs to the first SELECT only. The No Aplica row added by the UNION is
            ' not filtered by it.
            strSQL += " WHERE (SAT_IVA_PV_Tipos.IdTipoProv = 'PN' OR SAT_IVA_PV_Tipos.IdTipoProv = 'PE')"
        End If
        If boIncNoAplica = True Then
            ' TOP 1 over the table yields a single constant row, and only if SAT_IVA_PV_Tipos has
            ' at least one row. UNION removes duplicates. The trailing ORDER BY Clave sorts the
            ' combined result, so the placeholder lands wherever '999' falls among the keys.
            strSQL += " UNION SELECT TOP 1 'NA' AS IdTipoProv, '-- No Aplica --' AS Nombre, '999' AS Clave, '-- No Aplica --' AS PV_Tipo FROM SAT_IVA_PV_Tipos ORDER BY Clave"
        Else
            strSQL += " ORDER BY SAT_IVA_PV_Tipos.Clave"
        End If
        Dim adSATIVA_PV_Tipo As New OleDbDataAdapter(strSQL, cnnEMA)
        adSATIVA_PV_Tipo.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_IVA_PV_Tipos = New DataSet
        ' Select rows.
        adSATIVA_PV_Tipo.Fill(dsSAT_IVA_PV_Tipos, "SAT_IVA_PV_Tipos")
        Return False

fin_error:
        If Err.Number Then
            strRutina = strRutina & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(strRutina, MsgBoxStyle.Information, "Datos del Catalogo DE IVA de Tipos de Tercero del SAT")
        Return True
    End Function
#End Region

#Region " Datos del Catalogo de IVA, Tipos de Operaciones de Tercero del SAT "
    ''' <summary>
    ''' Fills "SAT_IVA_PV_TipoOp" with the operation types linked to third-party type sTipoPV, each
    ''' with a "Clave - Operacion" label. A constant 'NA' row is optional.
    ''' </summary>
    Public Function pfrSAT_IVA_PV_TiposOp_DataSet(ByRef dsSAT_IVA_PV_TiposOp As System.Data.DataSet, ByVal sTipoPV As String, ByVal boIncNoAplica As Boolean) As Boolean
        On Error GoTo fin_error
        Dim strRutina As String = "Error al verificar datos del Catalogo de IVA, Tipos de Operaciones de Tercero del SAT"
        Dim strSQL As String = "SELECT SAT_IVA_PV_TipoOp.IdMov, SAT_IVA_PV_TipoOp.IdTipoProv, SAT_IVA_PV_TipoOp.IdTipoOp, SAT_IVA_TiposOp.Operacion, SAT_IVA_TiposOp.Clave, [SAT_IVA_TiposOp].[Clave] & "" - "" & [SAT_IVA_TiposOp].[Operacion] AS PV_TipoOp FROM SAT_IVA_PV_TipoOp INNER JOIN SAT_IVA_TiposOp ON SAT_IVA_PV_TipoOp.IdTipoOp = SAT_IVA_TiposOp.IdTipoOp"
        ' The only parameter of the query. The UNION branch has no placeholder, so exactly one
        ' value is bound.
        strSQL += " WHERE (SAT_IVA_PV_TipoOp.IdTipoProv = ?)"
        If boIncNoAplica = True Then
            ' The constant row uses IdMov 0 and Clave '999', and like the other catalog it needs
            ' at least one row in SAT_IVA_PV_TipoOp for TOP 1 to return anything.
            strSQL += " UNION SELECT TOP 1 0 AS IdMov, 'NA' AS IdTipoProv, 'NA' AS IdTipoOp, '-- No Aplica--' AS Operacion, '999' AS Clave, '-- No Aplica--' AS PV_TipoOp"
            strSQL += " FROM SAT_IVA_PV_TipoOp ORDER BY Clave"
        Else
            strSQL += " ORDER BY SAT_IVA_TiposOp.Clave"
        End If

        Dim adSATIVA_PV_TipoOp As New OleDbDataAdapter(strSQL, cnnEMA)
        ' A Nothing type becomes "", which matches no IdTipoProv unless one is stored as an empty
        ' string.
        adSATIVA_PV_TipoOp.SelectCommand.Parameters.AddWithValue("IdTipoProv", If(sTipoPV, ""))
        adSATIVA_PV_TipoOp.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_IVA_PV_TiposOp = New DataSet
        ' Select rows.
        adSATIVA_PV_TipoOp.Fill(dsSAT_IVA_PV_TiposOp, "SAT_IVA_PV_TipoOp")
        Return False

fin_error:
        If Err.Number Then
            strRutina = strRutina & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(strRutina, MsgBoxStyle.Information, "Datos del Catalogo DE IVA de Tipos de Operaciones de Tercero del SAT")
        Return True
    End Function
#End Region

#Region " Datos del Catalogo de IVA, Paises del SAT "
    ''' <summary>
    ''' Fills "SAT_IVA_Paises" with Clave, Nombre and Descripcion for every country, ordered by
    ''' Clave.
    ''' </summary>
    Public Function pfrSAT_IVA_Paises_DataSet(ByRef dsSAT_IVA_Paises As System.Data.DataSet) As Boolean
        On Error GoTo fin_error
        Dim strRutina As String = "Error al verificar datos del Catalogo de IVA, Paises del SAT"
        Dim strSQL As String = "SELECT SAT_IVA_Paises.Clave, SAT_IVA_Paises.Nombre, SAT_IVA_Paises.Descripcion FROM SAT_IVA_Paises ORDER BY SAT_IVA_Paises.Clave"
        Dim adSAT_IVA_Paises As New OleDbDataAdapter(strSQL, cnnEMA)
        adSAT_IVA_Paises.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_IVA_Paises = New DataSet
        ' Select rows.
        adSAT_IVA_Paises.Fill(dsSAT_IVA_Paises, "SAT_IVA_Paises")
        Return False

fin_error:
        If Err.Number Then
            strRutina = strRutina & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(strRutina, MsgBoxStyle.Information, "Datos del Catalogo de IVA, Paises del SAT")
        Return True
    End Function
#End Region

#Region " Datos del Resumen de las Operaciones de Terceros del SAT "
    ''' <summary>
    ''' Loads "SAT_Operaciones_Terceros" rows, optionally filtered, ordered by month and account. No
    ''' return type is declared, so the result is an Object holding False or True. The adapter is
    ''' returned through adSAT together with the DataSet, so the caller keeps the same command and
    ''' connection that produced the rows.
    ''' </summary>
    Public Function pfrSAT_OpTerceros_DataSet(ByRef adSAT As OleDb.OleDbDataAdapter, ByRef dsSAT_OpTerceros As DataSet, ByVal sFiltro As String)
        On Error GoTo fin_error
        Dim strRutina As String = "Error al verificar datos del Resumen de las Operaciones de Terceros del SAT"
        Dim strSQL As String = "SELECT SAT_Operaciones_Terceros.* FROM SAT_Operaciones_Terceros"

        ' An empty sFiltro loads the whole table. Any other value is inserted as raw SQL inside
        ' the parentheses.
        If sFiltro <> "" Then
            strSQL += " WHERE (" & sFiltro & ")"
        End If
        strSQL += " ORDER BY SAT_Operaciones_Terceros.Mes, SAT_Operaciones_Terceros.IdCta"

        adSAT = New OleDbDataAdapter(strSQL, cnnEMA)
        adSAT.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_OpTerceros = New DataSet
        adSAT.Fill(dsSAT_OpTerceros, "SAT_Operaciones_Terceros")
        Return False

fin_error:
        If Err.Number Then
            strRutina = strRutina & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(strRutina, MsgBoxStyle.Information, "Datos de las Operaciones de Terceros del SAT")
        Return True
    End Function

    ''' <summary>
    ''' Loads the operation detail joined to account number and name for a listing. The IVA_Total
    ''' column is included only when boVerIVA is set, so callers must not rely on that column
    ''' otherwise.
    ''' </summary>
    Public Function pfrSAT_OpTerceros_Listado_DataSet(ByRef dsSAT_OpTerceros As DataSet, ByVal boVerIVA As Boolean, ByVal sFiltro As String)
        On Error GoTo fin_error
        Dim strRutina As String = "Error al verificar datos de las Operaciones de Terceros del SAT"
        Dim strSQL As String = "SELECT SAT_Operaciones_Terceros.IdMovOpT, SAT_Operaciones_Terceros.IdPoliza,"
        strSQL += " SAT_Operaciones_Terceros.IdMovPoliza, SAT_Operaciones_Terceros.Mes, SAT_Operaciones_Terceros.IdCta,"
        strSQL += " SAT_Operaciones_Terceros.Verificado, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta,"
        strSQL += " SAT_Operaciones_Terceros.Fecha, SAT_Operaciones_Terceros.ImporteSIVA"
        If boVerIVA = True Then
            strSQL += ", SAT_Operaciones_Terceros.IVA_Total"
        End If
        strSQL += ", SAT_Operaciones_Terceros.IVA_16_Importe, SAT_Operaciones_Terceros.IVA_8_Importe,"
        strSQL += " SAT_Operaciones_Terceros.IVA_0_Importe, SAT_Operaciones_Terceros.IVA_Exento_Importe,"
        strSQL += " SAT_Operaciones_Terceros.IVA_Porc_NoDeducible, SAT_Operaciones_Terceros.IVA_NoDeducible,"
        strSQL += " SAT_Operaciones_Terceros.IVA16_NoDeducible, SAT_Operaciones_Terceros.IVA8_NoDeducible,"
        strSQL += " SAT_Operaciones_Terceros.IVA_Retenido, SAT_Operaciones_Terceros.Importacion,"
        strSQL += " SAT_Operaciones_Terceros.EsCombustible, SAT_Operaciones_Terceros.OpTerceros,"
        strSQL += " SAT_Operaciones_Terceros.ModManual"
        ' The INNER JOIN drops operations whose IdCta has no matching account.
        strSQL += " FROM SAT_Operaciones_Terceros INNER JOIN Catalogo_Cuentas On SAT_Operaciones_Terceros.IdCta = Catalogo_Cuentas.IdCta"

        ' The filter is always wrapped in WHERE, so callers must pass a non-empty condition. An
        ' empty one produces "WHERE ()", which the provider rejects, and the handler then returns
        ' True.
        strSQL += " WHERE (" & sFiltro & ")"
        ' Rows are ordered by account number, then by date within each account.
        strSQL += " ORDER BY Catalogo_Cuentas.NumCta, SAT_Operaciones_Terceros.Fecha"

        Dim adSATOpTerAcum As New OleDbDataAdapter(strSQL, cnnEMA)
        adSATOpTerAcum.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_OpTerceros = New DataSet
        adSATOpTerAcum.Fill(dsSAT_OpTerceros, "SAT_Operaciones_Terceros")
        Return False

fin_error:
        If Err.Number Then
            strRutina = strRutina & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(strRutina, MsgBoxStyle.Information, "Datos de las Operaciones de Terceros del SAT")
        Return True
    End Function

    ''' <summary>
    ''' Loads accumulated third-party operations for export, enriched with the account's RFC, fiscal
    ''' id, type, operation and country names. Like the listing, it requires a non-empty sFiltro.
    ''' </summary>
    Public Function pfrSAT_OpTerceros_Exporta_DataSet(ByRef dsSAT_OpTerceros As DataSet, ByVal sFiltro As String)
        On Error GoTo fin_error
        Dim strRutina As String = "Error al verificar datos del Resumen de las Operaciones de Terceros del SAT"
        Dim strSQL As String = "SELECT SAT_Operaciones_Terceros_Acum.IdMovOpTA, SAT_Operaciones_Terceros_Acum.Mes,"
        strSQL += " SAT_Operaciones_Terceros_Acum.IdCta, Catalogo_Cuentas.IdTipoProv, Catalogo_Cuentas.IdTipoOp,"
        strSQL += " Catalogo_Cuentas.Pais_IVA, SAT_Operaciones_Terceros_Acum.Verificado,"
        strSQL += " SAT_Operaciones_Terceros_Acum.Individual, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta,"
        strSQL += " Catalogo_Cuentas.RFC, SAT_Operaciones_Terceros_Acum.EsCombustible, SAT_IVA_PV_Tipos.Nombre,"
        ' The country name is aliased as Pais because SAT_IVA_PV_Tipos.Nombre is already selected,
        ' and two Nombre columns would collide in the DataTable.
        strSQL += " SAT_IVA_TiposOp.Operacion, Catalogo_Cuentas.IdFiscal, SAT_IVA_Paises.Nombre As Pais,"
        strSQL += " SAT_Operaciones_Terceros_Acum.ImporteSIVA, SAT_Operaciones_Terceros_Acum.IVA_16_Importe,"
        strSQL += " SAT_Operaciones_Terceros_Acum.IVA_8_Importe, SAT_Operaciones_Terceros_Acum.IVA_0_Importe,"
        strSQL += " SAT_Operaciones_Terceros_Acum.IVA_Exento_Importe, SAT_Operaciones_Terceros_Acum.IVA_NoDeducible,"
        strSQL += " SAT_Operaciones_Terceros_Acum.IVA16_NoDeducible, SAT_Operaciones_Terceros_Acum.IVA8_NoDeducible,"
        strSQL += " SAT_Operaciones_Terceros_Acum.IVA_Retenido, SAT_Operaciones_Terceros_Acum.IVA_16_Importacion,"
        strSQL += " SAT_Operaciones_Terceros_Acum.IVA_Exento_Importacion, SAT_Operaciones_Terceros_Acum.IVA_NoDeducible_Importacion"
        ' LEFT JOINs keep accumulated rows even when the account or its catalog entries are
        ' missing. Those columns then come back as nulls. Jet requires the nested parentheses when
        ' several joins are chained.
        strSQL += " FROM (((SAT_Operaciones_Terceros_Acum LEFT JOIN Catalogo_Cuentas On SAT_Operaciones_Terceros_Acum.IdCta = Catalogo_Cuentas.IdCta)"
        strSQL += " LEFT JOIN SAT_IVA_PV_Tipos On Catalogo_Cuentas.IdTipoProv = SAT_IVA_PV_Tipos.IdTipoProv)"
        strSQL += " LEFT JOIN SAT_IVA_Paises On Catalogo_Cuentas.Pais_IVA = SAT_IVA_Paises.Clave)"
        ' This join uses Clave, unlike the IdTipoOp join in the operation-type catalog above, so
        ' Catalogo_Cuentas.IdTipoOp must hold the operation's Clave value for the name to be
        ' found.
        strSQL += " LEFT JOIN SAT_IVA_TiposOp On Catalogo_Cuentas.IdTipoOp = SAT_IVA_TiposOp.Clave"

        strSQL += " WHERE (" & sFiltro & ")"
        ' The first sort key is the Boolean expression (Catalogo_Cuentas.IdCta > 0), which groups
        ' rows by whether the joined account id is positive. Within each group, rows are ordered
        ' by amount without IVA, largest first, then by account number, month and the fuel flag.
        strSQL += " ORDER BY (Catalogo_Cuentas.IdCta > 0) DESC, SAT_Operaciones_Terceros_Acum.ImporteSIVA DESC, Catalogo_Cuentas.NumCta,"
        strSQL += " SAT_Operaciones_Terceros_Acum.Mes, SAT_Operaciones_Terceros_Acum.EsCombustible"

        Dim adSATOpTerAcum As New OleDbDataAdapter(strSQL, cnnEMA)
        adSATOpTerAcum.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsSAT_OpTerceros = New DataSet
        adSATOpTerAcum.Fill(dsSAT_OpTerceros, "SAT_Operaciones_Terceros_Acum")
        Return False

fin_error:
        If Err.Number Then
            strRutina = strRutina & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If
        MsgBox(strRutina, MsgBoxStyle.Information, "Datos del Resumen de las Operaciones de Terceros del SAT")
        Return True
        Resume
    End Function
#End Region

End Module

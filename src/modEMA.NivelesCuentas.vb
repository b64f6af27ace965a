' Reads and repairs the chart of accounts in Catalogo_Cuentas, and loads related catalogs, through
' the shared OleDb connection cnnEMA. pfrCC_NivelesSistema rebuilds the stored hierarchy levels by
' walking parent links one level at a time. It then derives levels counted within each account
' type and ISR_Integra codes that flow from parents down to subaccounts. pfrCC_VerifSubCtas links
' subaccounts to their major accounts by account number. The *_DataSet functions put a fresh
' DataSet into a ByRef argument, some with a placeholder row on top. Every function returns False
' when it completes, and most return True after showing an error message.
Imports System.Data.OleDb

Partial Module modEMA

  ''' <summary>
  ''' Reads the distinct Nivel values in ascending order, so the first row holds the smallest and
  ''' the last row the largest; for levels 1, 2 and 4 it sets iNivelMin = 1 and iNivelMax = 4.
  ''' Returns False on success and True after showing the error message.
  ''' </summary>
  Public Function pfrCC_Niveles(ByRef iNivelMin As Integer, ByRef iNivelMax As Integer) As Boolean


    On Error GoTo ErrorHandler
    Dim sErrDescription As String = "Error al verificar los niveles de cuentas del catálogo"
    Dim strSQL As String
    Dim adoComm As OleDbDataAdapter
    Dim dsEMACC_Niveles As DataSet
    Dim intRegs As Integer

    strSQL = "SELECT Catalogo_Cuentas.Nivel FROM Catalogo_Cuentas GROUP BY Catalogo_Cuentas.Nivel ORDER BY Catalogo_Cuentas.Nivel"
    adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
    adoComm.MissingSchemaAction = MissingSchemaAction.AddWithKey
    dsEMACC_Niveles = New DataSet
    adoComm.Fill(dsEMACC_Niveles, "Catalogo_SubCuentas")
    ' Both ByRef results stay at 1 when the catalog has no rows.
    iNivelMin = 1
    iNivelMax = 1
    intRegs = dsEMACC_Niveles.Tables("Catalogo_SubCuentas").Rows.Count
    If intRegs > 0 Then
      iNivelMin = dsEMACC_Niveles.Tables("Catalogo_SubCuentas").Rows(0).Item("Nivel")
      iNivelMax = dsEMACC_Niveles.Tables("Catalogo_SubCuentas").Rows(intRegs - 1).Item("Nivel")
    End If
    adoComm.Dispose()
    dsEMACC_Niveles.Dispose()
    adoComm = Nothing
    dsEMACC_Niveles = Nothing
    Return False
ErrorHandler:
    If Err.Number <> 0 Then
      sErrDescription = sErrDescription & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
    End If
    MsgBox(sErrDescription, MsgBoxStyle.Information, "Datos de las SubCuentas del Catalogo de Cuentas")
    Return True
    Resume Next

    Return True
  End Function

  ''' <summary>
  ''' Recomputes NivelSistema, the depth below a top-level account (which is 1), for every account.
  ''' It then sets NivelTipoCuenta, the depth counted from the shallowest account of the same
  ''' TipoCuenta, and fills ISR_Integra codes. The steps must run in this order, because each later
  ''' query filters on values written by the earlier ones. sErrDescription is changed before each
  ''' step so the message names the stage that failed.
  ''' </summary>
  Public Function pfrCC_NivelesSistema() As Boolean
    Dim sErrDescription As String = "Error al cargar los datos del Catálogo de Cuentas (0)"
    Dim strSQL As String
    Dim cmdSQL As OleDbCommand
    Dim adoComm As OleDbDataAdapter
    Dim dsEMACC As DataSet
    ' iNiveles starts at 10 and can only grow, so the ISR pass below visits at least levels 1 to
    ' 10 even when the catalog is shallower.
    Dim iNiveles As Integer = 10
    Dim i, n As Integer

    Try

      ' -1 marks an account the level walk has not reached yet, so values from an earlier run
      ' cannot survive.
      strSQL = "UPDATE Catalogo_Cuentas SET NivelSistema = -1, NivelTipoCuenta = -1"
      cmdSQL = New OleDbCommand(strSQL, cnnEMA)
      cmdSQL.ExecuteNonQuery()

      ' Accounts with no parent (IdSubCtaDe = 0) are the roots at level 1.
      strSQL = "UPDATE Catalogo_Cuentas SET NivelSistema = 1 WHERE (IdSubCtaDe = 0)"
      cmdSQL = New OleDbCommand(strSQL, cnnEMA)
      cmdSQL.ExecuteNonQuery()

      ' Nulls become -1, the unset marker, so the >= 0 and <> comparisons further down see a number.
      strSQL = "UPDATE Catalogo_Cuentas SET ISR_Integra = -1 WHERE (ISR_Integra Is Null)"
      cmdSQL = New OleDbCommand(strSQL, cnnEMA)
      cmdSQL.ExecuteNonQuery()

      adoComm = New OleDbDataAdapter
      dsEMACC = New DataSet
      i = 1
      ' Breadth-first walk: pass i gives every direct child of a level-i account level i + 1.
      ' Example: root A at level 1 with child B and grandchild C gives B level 2 on pass 1 and C
      ' level 3 on pass 2.
      Do
        sErrDescription = "Error al cargar los datos del Catálogo de Cuentas (" & i & ")"
        strSQL = "Select IdCta FROM Catalogo_Cuentas WHERE (NivelSistema = " & i & ")"
        adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
        adoComm.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMACC = New DataSet
        adoComm.Fill(dsEMACC, "Catalogo_Cuentas")

        For Each rwCat As DataRow In dsEMACC.Tables("Catalogo_Cuentas").Rows
          n = i + 1
          ' Each child takes its level from its parent's IdCta, so an account whose parent is
          ' never reached keeps -1.
          strSQL = "UPDATE Catalogo_Cuentas Set NivelSistema = " & n & " WHERE (IdSubCtaDe = " & rwCat.Item("IdCta") & ")"
          cmdSQL = New OleDbCommand(strSQL, cnnEMA)
          cmdSQL.ExecuteNonQuery()
        Next

        adoComm.Dispose()
        dsEMACC.Dispose()


        sErrDescription = "Error al cargar los datos del Catálogo de Cuentas (" & i & "b)"
        ' This fill targets the same DataSet and table name as the level-i query above, so the
        ' emptiness test below counts whatever rows that table holds after both fills.
        strSQL = "Select Catalogo_Cuentas.* FROM Catalogo_Cuentas WHERE (NivelSistema = -1)"
        adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
        adoComm.Fill(dsEMACC, "Catalogo_Cuentas")
        ' Records the deepest pass reached, which becomes the upper bound of the ISR loop.
        If (i > iNiveles) Then
          iNiveles = i
        End If
        ' The walk stops early only when that table is empty; otherwise it runs until i passes
        ' 1000.
        If dsEMACC.Tables("Catalogo_Cuentas") Is Nothing OrElse dsEMACC.Tables("Catalogo_Cuentas").Rows.Count = 0 Then
          i = 1000
          Exit Do
        End If

        adoComm.Dispose()
        dsEMACC.Dispose()

        adoComm = Nothing
        dsEMACC = Nothing

        i = i + 1
      Loop While i <= 1000
      sErrDescription = "Error al cargar los datos del Catálogo de Cuentas 2a"

      ' Finds, for each TipoCuenta, the shallowest and deepest NivelSistema among reached
      ' accounts; rows still at -1 are left out of the grouping.
      strSQL = "Select Catalogo_Cuentas.TipoCuenta, Min(Catalogo_Cuentas.NivelSistema) As MinNivel, Max(Catalogo_Cuentas.NivelSistema) As MaxNivel"
      strSQL += " FROM Catalogo_Cuentas WHERE (Catalogo_Cuentas.NivelSistema >= 0) GROUP BY Catalogo_Cuentas.TipoCuenta"
      adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
      adoComm.MissingSchemaAction = MissingSchemaAction.AddWithKey
      dsEMACC = New DataSet
      adoComm.Fill(dsEMACC, "Catalogo_Cuentas")

      Dim iNivelResta As Integer

      For Each rwCta As DataRow In dsEMACC.Tables("Catalogo_Cuentas").Rows
        ' NivelTipoCuenta = NivelSistema - (MinNivel - 1), so the shallowest account of each type
        ' becomes 1. Example: a type whose accounts start at level 3 gets iNivelResta = 2, which
        ' maps levels 3, 4 and 5 to 1, 2 and 3. The update covers every row of the type, including
        ' any still at -1.
        iNivelResta = rwCta.Item("MinNivel") - 1
        sErrDescription = "Error al cargar los datos del Catálogo de Cuentas 2-" & rwCta.Item("TipoCuenta")
        If rwCta.Item("MinNivel") > 1 Then
          strSQL = "UPDATE Catalogo_Cuentas Set NivelTipoCuenta = NivelSistema - " & iNivelResta & " WHERE (TipoCuenta = ?)"
        Else
          strSQL = "UPDATE Catalogo_Cuentas SET NivelTipoCuenta = NivelSistema WHERE (TipoCuenta = ?)"
        End If
        cmdSQL = New OleDbCommand(strSQL, cnnEMA)
        ' OleDb binds parameters by position to the ?, so the name is only a label.
        cmdSQL.Parameters.AddWithValue("@TipoCuenta", rwCta.Item("TipoCuenta").ToString())
        cmdSQL.ExecuteNonQuery()
      Next

      adoComm.Dispose()
      dsEMACC.Dispose()

      sErrDescription = "Error al verificar las aplicaciones para el ISR en los datos del Catálogo de Cuentas 3a"
      Dim ConcCta As Integer
      ' Pre-assigns ISR_Integra only to rows still at -1: 11 for CodAgrup 402 to 402.04, and 31
      ' for 503 and 503.01. Rows that already hold a code keep it.
      For ConcCta = 1 To 2
        Select Case ConcCta
          Case 1
            strSQL = "UPDATE Catalogo_Cuentas SET ISR_Integra = 11 WHERE (ISR_Integra = -1 AND CodAgrup In('402', '402.01', '402.02', '402.03', '402.04'))"
          Case 2
            strSQL = "UPDATE Catalogo_Cuentas SET ISR_Integra = 31 WHERE (ISR_Integra = -1 AND CodAgrup In('503', '503.01'))"
          Case 3
            strSQL = "UPDATE Catalogo_Cuentas SET ISR_Integra = 32 WHERE (ISR_Integra = -1 AND CodAgrup In('601.83', '602.83', '603.81', '604.81'))"
        End Select
        cmdSQL = New OleDbCommand(strSQL, cnnEMA)
        cmdSQL.ExecuteNonQuery()
      Next
      ' Levels are walked top-down, so a parent's ISR_Integra is settled before its children are
      ' read on the next pass.
      For i = 1 To iNiveles
        sErrDescription = "Error al verificar las aplicaciones para el ISR en los datos del Catálogo de Cuentas 3(" & i & ")"
        strSQL = "SELECT IdCta, TipoCuenta, ISR_Integra, NivelTipoCuenta, CodAgrup FROM Catalogo_Cuentas WHERE (NivelSistema = " & i & ")"
        adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
        adoComm.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsEMACC = New DataSet
        adoComm.Fill(dsEMACC, "Catalogo_Cuentas")
        Dim iISR_Integra As Integer
        For Each rwCta As DataRow In dsEMACC.Tables("Catalogo_Cuentas").Rows
          sErrDescription = "Error al verificar las aplicaciones para el ISR en los datos del Catálogo de Cuentas 3(" & i & ")-" & rwCta.Item("IdCta")
          ' Default code by TipoCuenta: Ing gives 10, or 11 when CodAgrup starts with 402. Gas
          ' gives 20. Cos gives 30, or 31 when CodAgrup starts with 503. Any other type gives 0.
          iISR_Integra = 0
          Select Case rwCta.Item("TipoCuenta")
            Case "Ing"
              iISR_Integra = 10
              If Mid(rwCta.Item("CodAgrup"), 1, 3) = "402" Then
                iISR_Integra = iISR_Integra + 1
              End If
            Case "Gas"
              iISR_Integra = 20
              If rwCta.Item("CodAgrup") = "601.83" Or rwCta.Item("CodAgrup") = "602.83" Or rwCta.Item("CodAgrup") = "603.81" Or rwCta.Item("CodAgrup") = "604.81" Then
                ' For the four listed CodAgrup values the row itself is set in memory: Fix(20 /
                ' 10) * 10 + 2 = 22 here, and 32 in the Cos case. That value then wins the >= 0
                ' test below over the type default.
                rwCta.Item("ISR_Integra") = (Fix(iISR_Integra / 10) * 10) + 2 'Compras
              End If
            Case "Cos"
              iISR_Integra = 30
              If Mid(rwCta.Item("CodAgrup"), 1, 3) = "503" Then
                iISR_Integra = iISR_Integra + 1
              ElseIf rwCta.Item("CodAgrup") = "601.83" Or rwCta.Item("CodAgrup") = "602.83" Or rwCta.Item("CodAgrup") = "603.81" Or rwCta.Item("CodAgrup") = "604.81" Then
                rwCta.Item("ISR_Integra") = (Fix(iISR_Integra / 10) * 10) + 2 'Compras
              End If
          End Select
          ' A stored or just-set code of 0 or more is kept and becomes the value handed to
          ' subaccounts; only a row at -1 takes the type default and writes it back.
          If rwCta.Item("ISR_Integra") >= 0 Then
            iISR_Integra = rwCta.Item("ISR_Integra")
          Else
            sErrDescription = "Error al verificar las aplicaciones para el ISR en los datos del Catálogo de Cuentas 3(" & i & ")act-" & rwCta.Item("IdCta")
            ' The command builder generates the UPDATE for adoComm from the key columns that
            ' AddWithKey loaded; without a key it could not build that statement.
            Dim cmdEMA3 As OleDbCommandBuilder = New OleDbCommandBuilder(adoComm)
            rwCta.BeginEdit()
            rwCta.Item("ISR_Integra") = iISR_Integra
            rwCta.EndEdit()
            adoComm.Update(dsEMACC, "Catalogo_Cuentas")
            dsEMACC.AcceptChanges()
          End If
          ' Only accounts at type level 3 or deeper push their code down, overwriting each direct
          ' child whose ISR_Integra differs. Because levels run top-down, that child then passes
          ' the same code on to its own children. Example: a Gas account at type level 3 with code
          ' 22 sets 22 on its subaccounts.
          If rwCta.Item("NivelTipoCuenta") >= 3 Then
            strSQL = "UPDATE Catalogo_Cuentas SET ISR_Integra = " & iISR_Integra & " WHERE (IdSubCtaDe = " & rwCta.Item("IdCta") & " AND ISR_Integra <> " & iISR_Integra & ")"
            cmdSQL = New OleDbCommand(strSQL, cnnEMA)
            cmdSQL.ExecuteNonQuery()
          End If
        Next

        adoComm.Dispose()
        dsEMACC.Dispose()

      Next

      adoComm = Nothing
      dsEMACC = Nothing

      'Configuración CC_Niveles
      pfrEM_Config_Guardar("CC_Niveles", "NAct")

    Catch ex As Exception
      ' sErrDescription at this point names the stage, level or account that was being processed
      ' when the exception was thrown.
      MsgBox(sErrDescription & vbNewLine & "Error: " & ex.Message, MsgBoxStyle.Information, "Datos de los Niveles de Cuentas del Catalogo")
      Return True
    End Try

    Return False
  End Function

  ''' <summary>
  ''' Fills a new DataSet, assigned to the ByRef argument, with table Cuentas_SAT. It adds a Cuenta
  ''' display column built as TipoCuenta - NombreCuenta and sorts by CodAgrup, then NombreCuenta.
  ''' </summary>
  Public Function pfrCSAT_DataSet(ByRef dsEMA_CSAT As DataSet) As Boolean
    On Error GoTo ErrorHandler
    Dim sErrDescription As String = "Error al verificar datos del Catalogo de Cuentas SAT"
    Dim strSQL As String
    Dim adoComm As OleDbDataAdapter
    Dim rwCta As DataRow

    strSQL = "SELECT * FROM (SELECT Catalogo_SAT.IdCtaSAT, Catalogo_SAT.CodAgrup, Catalogo_SAT.NombreCuenta, (Catalogo_SAT.TipoCuenta & ' - ' & Catalogo_SAT.NombreCuenta) AS Cuenta FROM Catalogo_SAT ORDER BY CodAgrup, NombreCuenta) AS Cuentas_SAT"
    strSQL += " ORDER BY CodAgrup, NombreCuenta"
    adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
    adoComm.MissingSchemaAction = MissingSchemaAction.AddWithKey
    dsEMA_CSAT = New DataSet
    adoComm.Fill(dsEMA_CSAT, "Cuentas_SAT")

    ' A placeholder row with IdCtaSAT 0 and CodAgrup "0" is inserted at index 0, so it comes
    ' before every fetched row; NombreCuenta is left unset.
    rwCta = dsEMA_CSAT.Tables("Cuentas_SAT").NewRow
    rwCta.Item("IdCtaSAT") = 0
    rwCta.Item("CodAgrup") = "0"
    rwCta.Item("Cuenta") = "--- Sin código agrupador ---"
    dsEMA_CSAT.Tables("Cuentas_SAT").Rows.InsertAt(rwCta, 0)

    adoComm.Dispose()
    adoComm = Nothing

    Return False
ErrorHandler:
    If Err.Number <> 0 Then
      sErrDescription = sErrDescription & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
    End If
    MsgBox(sErrDescription, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas SAT")
    Return False
    Resume Next

    Return True
  End Function

  ''' <summary>
  ''' boQuitarPV_Costo = True leaves out the special accounts CST.A and GST.A; either way the rows
  ''' are sorted by NomCtaEspecial.
  ''' </summary>
  Public Function pfrCCEsp_DataSet(ByRef dsEMA_CCEsp As DataSet, boQuitarPV_Costo As Boolean) As Boolean


    On Error GoTo ErrorHandler
    Dim sErrDescription As String = "Error al verificar datos de las Cuentas Especiales"
    Dim strSQL As String
    Dim adoComm As OleDbDataAdapter
    Dim rwCta As DataRow

    strSQL = "SELECT * FROM Catalogo_CtaEspeciales"
    If boQuitarPV_Costo = True Then
      strSQL += " WHERE (IdCtaEspecial <> 'CST.A' AND IdCtaEspecial <> 'GST.A') ORDER BY NomCtaEspecial"
    Else
      strSQL += " ORDER BY NomCtaEspecial"
    End If
    adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
    adoComm.MissingSchemaAction = MissingSchemaAction.AddWithKey
    dsEMA_CCEsp = New DataSet
    adoComm.Fill(dsEMA_CCEsp, "Catalogo_CtaEspeciales")

    ' The placeholder at index 0 has an empty IdCtaEspecial and the text for having no special
    ' account.
    rwCta = dsEMA_CCEsp.Tables("Catalogo_CtaEspeciales").NewRow
    rwCta.Item("IdCtaEspecial") = ""
    rwCta.Item("NomCtaEspecial") = "--- Sin cuenta especial ---"
    dsEMA_CCEsp.Tables("Catalogo_CtaEspeciales").Rows.InsertAt(rwCta, 0)

    adoComm.Dispose()
    adoComm = Nothing

    Return False
ErrorHandler:
    If Err.Number <> 0 Then
      sErrDescription = sErrDescription & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
    End If
    MsgBox(sErrDescription, MsgBoxStyle.Information, "Datos de las Cuentas Especiales")
    Return False
    Resume Next

    Return True
  End Function

  ''' <summary>
  ''' Works like pfrCSAT_DataSet, except that the Cuenta display column uses TipoCuenta2 and the
  ''' query has no ORDER BY, so the rows come in whatever order the provider returns.
  ''' </summary>
  Public Function pfrCSATv100_DataSet(ByRef dsEMA_CSAT As DataSet) As Boolean


    On Error GoTo ErrorHandler
    Dim sErrDescription As String = "Error al verificar datos del Catalogo de Cuentas SAT"
    Dim strSQL As String
    Dim adoComm As OleDbDataAdapter
    Dim rwCta As DataRow

    strSQL = "SELECT * FROM (SELECT Catalogo_SAT.IdCtaSAT, Catalogo_SAT.CodAgrup, Catalogo_SAT.NombreCuenta, (Catalogo_SAT.TipoCuenta2 & ' - ' & Catalogo_SAT.NombreCuenta) AS Cuenta FROM Catalogo_SAT) AS Cuentas_SAT"
    strSQL = strSQL
    adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
    adoComm.MissingSchemaAction = MissingSchemaAction.AddWithKey
    dsEMA_CSAT = New DataSet
    adoComm.Fill(dsEMA_CSAT, "Cuentas_SAT")

    rwCta = dsEMA_CSAT.Tables("Cuentas_SAT").NewRow
    rwCta.Item("IdCtaSAT") = 0
    rwCta.Item("CodAgrup") = "0"
    rwCta.Item("Cuenta") = "--- Sin código agrupador ---"
    dsEMA_CSAT.Tables("Cuentas_SAT").Rows.InsertAt(rwCta, 0)

    adoComm.Dispose()
    adoComm = Nothing

    Return False
ErrorHandler:
    If Err.Number <> 0 Then
      sErrDescription = sErrDescription & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
    End If
    MsgBox(sErrDescription, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas SAT")
    Return False
    Resume Next

    Return True
  End Function

  ''' <summary>
  ''' Loads every Catalogo_SAT column, sorted by CodAgrup, into table Catalogo_SAT of a new DataSet,
  ''' with key information from AddWithKey.
  ''' </summary>
  Public Function pfrCSAT_Grd_DataSet(ByRef dsEMA_CSAT As DataSet) As Boolean
    On Error GoTo ErrorHandler
    Dim sErrDescription As String = "Error al verificar datos del Catalogo de Cuentas SAT"
    Dim strSQL As String
    Dim adoComm As OleDbDataAdapter

    strSQL = "SELECT Catalogo_SAT.* FROM Catalogo_SAT ORDER BY CodAgrup"
    strSQL = strSQL
    adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
    adoComm.MissingSchemaAction = MissingSchemaAction.AddWithKey
    dsEMA_CSAT = New DataSet
    adoComm.Fill(dsEMA_CSAT, "Catalogo_SAT")
    Return False
ErrorHandler:
    If Err.Number <> 0 Then
      sErrDescription = sErrDescription & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
    End If
    MsgBox(sErrDescription, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas SAT")
    Return True
  End Function

  ''' <summary>
  ''' Lists accounts that appear in Catalogo_Saldo and whose parent account (IdSubCtaDe) has a
  ''' different TipoCuenta, returning the parent's NumCta and TipoCuenta as NumSubCta and
  ''' TipoSubCuenta. DISTINCT collapses accounts with several Catalogo_Saldo rows, and accounts with
  ''' no matching parent row drop out of the inner join.
  ''' </summary>
  Public Function pfrCC_TipoCtaDiff_DataSet(ByRef dsEMA_CC As DataSet, ByVal sFiltro As String) As Boolean
    On Error GoTo ErrorHandler
    Dim sErrDescription As String = "Error al verificar datos del Catalogo de Cuentas"
    Dim strSQL As String
    Dim adoComm As OleDbDataAdapter

    strSQL = "SELECT DISTINCT Catalogo_Saldo.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Saldo.SubCtaDe, Catalogo_Saldo.Afectable, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.IdSubCtaDe, Catalogo_Cuentas.ISR_Integra, "
    strSQL += " Catalogo_Cuentas_1.NumCta AS NumSubCta, Catalogo_Cuentas_1.TipoCuenta AS TipoSubCuenta"
    strSQL += " FROM (Catalogo_Saldo INNER JOIN Catalogo_Cuentas ON Catalogo_Saldo.IdCta = Catalogo_Cuentas.IdCta) INNER JOIN Catalogo_Cuentas AS Catalogo_Cuentas_1 ON Catalogo_Cuentas.IdSubCtaDe = Catalogo_Cuentas_1.IdCta"
    strSQL += " WHERE (Catalogo_Cuentas_1.TipoCuenta <> Catalogo_Cuentas.TipoCuenta"
    ' sFiltro is appended as raw SQL after AND inside the WHERE parentheses, so it must be a
    ' complete condition over these tables; an empty string adds no filter.
    If sFiltro <> "" Then
      strSQL += " AND " & sFiltro
    End If
    strSQL += ") ORDER BY Catalogo_Cuentas.NumCta"

    adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
    adoComm.MissingSchemaAction = MissingSchemaAction.AddWithKey
    dsEMA_CC = New DataSet
    adoComm.Fill(dsEMA_CC, "Catalogo_Saldo")

    Return False
ErrorHandler:
    If Err.Number <> 0 Then
      sErrDescription = sErrDescription & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
    End If
    MsgBox(sErrDescription, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas")
    Return True
  End Function

  ''' <summary>
  ''' For each leading digit from 1 to 9, finds the account numbered like AP_CC_Formato with that
  ''' digit in front. It walks candidate subaccount numbers from pfrCC_SiguienteCuenta, and links
  ''' any that exists and has no parent to that account. Deeper levels go to pfrCC_VerifSubSubCtas,
  ''' and pfrCC_VerifSubCtaSinMayor runs at the end. Returns True on an error, or when
  ''' pfrCC_VerifSubSubCtas returns True.
  ''' </summary>
  Public Function pfrCC_VerifSubCtas() As Boolean
    Dim sCuentas, sCod1, sCod2 As String
    Dim sErrDescription As String = "Error al abir los datos del Catálogo de Cuentas"

    Try

      frmAP_Menu.ts1.Text = "Verificando SubCuentas"
      frmAP_Menu.ts2.Text = "Abirendo base de datos"
      sCuentas = AP_CC_Formato

      Dim strSQL As String
      Dim adoComm As OleDbDataAdapter
      Dim dsEMACC As DataSet
      Dim rwEMACC As DataRow

      strSQL = "SELECT * FROM Catalogo_Cuentas"
      adoComm = New OleDbDataAdapter(strSQL, cnnEMA)
      adoComm.MissingSchemaAction = MissingSchemaAction.AddWithKey
      dsEMACC = New DataSet
      adoComm.Fill(dsEMACC, "Catalogo_Cuentas")
      If dsEMACC.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
        Dim j As Integer = 1
        Do
          frmAP_Menu.ts1.Text = "Verificando la Cuenta: " & sCuentas
          frmAP_Menu.ts2.Text = "Verificando la SubCuenta: -"
          ' Replaces the first character of the format with j: for a format of 000-000, j = 3
          ' gives 300-000.
          sCuentas = j.ToString("0") & Mid(sCuentas, 2)
          ' strSQL holds a progress text here and is not run as a query.
          strSQL = "Verificando la subcuentas de " & sCuentas
          Try
            ' First throws when Select finds no row, and the catch turns that into Nothing,
            ' meaning the account does not exist.
            rwEMACC = dsEMACC.Tables("Catalogo_Cuentas").Select("NumCta = '" & sCuentas & "'").First
          Catch ex As Exception
            rwEMACC = Nothing
          End Try
          If Not rwEMACC Is Nothing Then
            sErrDescription = "Error al abir los datos del Catálogo de Cuentas (" & sCuentas & ")"
            Dim Estructura() As String = Split(AP_CC_Formato, "-", -1, CompareMethod.Text)
            Dim lngIdCta As Long = rwEMACC.Item("IdCta")
            Dim sCtaSup() As String = Split(sCuentas, "-", -1, CompareMethod.Text)
            sCod2 = sCtaSup(0)
            Dim sUltSubCta As String = sCuentas
            ' Stays among numbers whose first segment has the format's first-segment length and
            ' starts with digit j. Inside the loop sCod2 is only passed to pfrCC_SiguienteCuenta
            ' and sCuentas never changes, so the loop ends only through a change that call makes
            ' or through a Return.
            Do While (sCod2.Length = Estructura(0).Length And sCuentas.Chars(0) = sCod2.Chars(0))
              sCtaSup = Split(sCuentas, "-", -1, CompareMethod.Text)
              sCod1 = pfrCC_SiguienteCuenta(sCod2, sCtaSup, 0)
              ' The condition is tested again after the call, and a candidate equal to the one
              ' just handled is skipped.
              If sCod2.Length = Estructura(0).Length And sCuentas.Chars(0) = sCod2.Chars(0) And sUltSubCta <> sCod1 Then
                sUltSubCta = sCod1
                frmAP_Menu.ts2.Text = "Verificando la SubCuenta: " & sUltSubCta
                Try
                  rwEMACC = dsEMACC.Tables("Catalogo_Cuentas").Select("NumCta = '" & sUltSubCta & "'").First
                Catch ex As Exception
                  rwEMACC = Nothing
                End Try
                If Not rwEMACC Is Nothing Then
                  sErrDescription = "Error al actualizar las Cuentas de Mayor aplicación a la cuenta (" & sUltSubCta & ")"
                  ' Only accounts without a parent are linked, so one already attached elsewhere
                  ' keeps its parent. IdSubCtaDe and SubCtaDe are written through the command
                  ' builder, which relies on the key from AddWithKey.
                  If rwEMACC("IdSubCtaDe") = 0 Then
                    'Verificar Subcuenta
                    Dim cmdEMA2 As OleDbCommandBuilder = New OleDbCommandBuilder(adoComm)
                    rwEMACC.BeginEdit()
                    rwEMACC("IdSubCtaDe") = lngIdCta
                    rwEMACC("SubCtaDe") = sCuentas
                    rwEMACC.EndEdit()
                    adoComm.Update(dsEMACC, "Catalogo_Cuentas")
                    dsEMACC.AcceptChanges()
                  End If
                  'subcuentas mayores 
                  If Estructura.Length > 1 Then
                    ' When the format has more than one segment, deeper levels are checked from
                    ' this subaccount; a True result ends the whole method and is returned as it
                    ' is.
                    If pfrCC_VerifSubSubCtas(rwEMACC.Item("IdCta"), sUltSubCta, 1) = True Then
                      Return True
                    End If
                  End If
                End If
                strSQL = "Verificando la subcuentas de " & sCuentas
              End If
            Loop
          End If
          j = j + 1
        Loop While j <= 9
      End If
      adoComm.Dispose()
      dsEMACC.Dispose()
      adoComm = Nothing
      dsEMACC = Nothing

      'Actualizar las SubCuentas
      Call pfrCC_VerifSubCtaSinMayor()

    Catch ex As Exception
      MsgBox(sErrDescription & vbNewLine & "Error: " & ex.Message, MsgBoxStyle.Critical, "SubCuentas del Catálogo de Cuentas")
      Return True
    End Try

    Return False
  End Function

End Module

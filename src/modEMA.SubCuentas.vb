' Repairs and maintains the parent links in the chart of accounts stored in Catalogo_Cuentas,
' using the shared OleDb connection cnnEMA. pfrCC_VerifSubCtaSinMayor takes each account that has
' no parent and derives its parent number from the segment format in AP_CC_Formato. It links the
' account to that parent, then hands off to pfrCC_VerifSubSubCtas. That function walks candidate
' child numbers level by level, using pfrCC_SiguienteCuenta to step each segment, and recurses one
' level deeper for every child it finds. pfrCC_EnPoliza flags in IdTemp1 the accounts used in
' Poliza_Movimiento, the two pfrCC_CuentasZonaFront functions report whether certain grouping
' codes are missing and return the ids of the 401 and 402 accounts, and pfrCC_CreaSubCuenta
' creates a child under a given account.
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Text
Imports PdfSharp
Imports System.Net.Http
Imports Newtonsoft.Json


Partial Module modEMA
#Region "PARA CUENTAS* Inicio"
    ''' <summary>
    ''' Proceso para verificar el final del listado de las subcuentas a las que todas las cuentas de mayor
    ''' tiene aplicación. Este principalmente lo usaremos para pasenos de versiones.
    ''' </summary>
    Public Function pfrCC_VerifSubCtaSinMayor() As Boolean
        Dim sSQL As String = "?" & Mid(AP_CC_Formato, 2)
        sSQL = "SELECT IdCta, NumCta, IdSubCtaDe, SubCtaDe" &
             " FROM Catalogo_Cuentas" &
             " WHERE (Catalogo_Cuentas.IdSubCtaDe = 0)"
        ' Segments of the format: index 0 is the group segment and each later index is one
        ' sublevel. Every NumCta below is split the same way and must have at least as many
        ' segments as the format, because aNumCta(i) is read for each format index.
        Dim aCC_Formato() As String = Split(AP_CC_Formato, "-", , CompareMethod.Text)
        Dim oDaCta As New OleDbDataAdapter(sSQL, cnnEMA)
        oDaCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim oDsCta As New DataSet
        oDaCta.Fill(oDsCta, "Catalogo_Cuentas")
        '-----------------------------------------------------
        If oDsCta.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            ' Only rows with IdSubCtaDe = 0, that is accounts without a parent, are visited.
            For Each orRow In oDsCta.Tables("Catalogo_Cuentas").Rows
                frmAP_Menu.ts1.Text = "Verificando la Cuenta: " & orRow("NumCta")
                ' Lets the status label repaint during the long pass.
                Application.DoEvents()
                Dim aNumCta() As String = Split(orRow("NumCta"), "-", , CompareMethod.Text)
                Dim boOk As Boolean = True
                Dim boWarnig As Boolean = False
                Dim iElemento As Short = 1
                ' iElemento ends one above the index of the rightmost segment that differs from
                ' the format. With format 0000-00-00 as an example, account 1100-05-03 differs at
                ' 1 and 2, so iElemento = 3. For 1100-05-00 it is 2, and when every later segment
                ' matches it stays 1.
                For i As Integer = 1 To aCC_Formato.Length - 1
                    If aNumCta(i) <> aCC_Formato(i) Then
                        boOk = False
                        boWarnig = True
                        iElemento = i + 1
                    End If
                Next i
                ' An account whose later segments all match the format is a top-level account of
                ' its group. It still needs a parent, unless its first segment after the first
                ' character also matches the format; that is the group root itself (1000-00-00 in
                ' the example) and is left alone.
                If boOk = True Then
                    If Mid(aCC_Formato(0), 2) = Mid(aNumCta(0), 2) Then
                        boOk = False
                    End If
                End If
                ' Here boOk marks a top-level account and boWarnig a subaccount; either way a
                ' parent number is built.
                If boOk = True Or boWarnig = True Then
                    '-------------------------------------------------------------------------
                    'Corregir la cuenta
                    Dim sCorregir As String = orRow("NumCta")
                    Dim aCorregir() As String = Split(sCorregir, "-", , CompareMethod.Text)
                    ' Resets the rightmost differing segment and everything after it to the
                    ' format, which gives the direct parent: 1100-05-03 becomes 1100-05-00, and
                    ' 1100-05-00 becomes 1100-00-00. With iElemento = 1 every segment is reset,
                    ' index 0 included.
                    For i As Integer = aNumCta.Length - 1 To iElemento - 1 Step -1
                        aCorregir(i) = aCC_Formato(i)
                    Next i
                    ' For a top-level account the group character is put back: 1100-00-00 first
                    ' becomes 0000-00-00 and then 1000-00-00, so its parent is the group root with
                    ' the same first character.
                    If iElemento = 1 Then
                        aCorregir(0) = Mid(sCorregir, 1, 1) & Mid(aCorregir(0), 2)
                    End If
                    '-------------------------------------------------------------------------
                    sSQL = "SELECT IdCta, NumCta" &
                         " FROM Catalogo_Cuentas" &
                         " WHERE (Catalogo_Cuentas.NumCta = ?)"
                    Dim oDaTemp As New OleDbDataAdapter(sSQL, cnnEMA)
                    ' OleDb binds ? parameters by position, so the name is only a label; the value
                    ' is the derived parent number.
                    oDaTemp.SelectCommand.Parameters.AddWithValue("@NumCta", Join(aCorregir, "-"))
                    oDaTemp.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    Dim oDsTemp As New DataSet
                    oDaTemp.Fill(oDsTemp, "Catalogo_Cuentas")
                    ' If the parent does not exist nothing is updated. An error while updating is
                    ' swallowed and the pass goes on, leaving this row without a parent.
                    Try
                        If oDsTemp.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                            Dim oRowTemp As DataRow = oDsTemp.Tables("Catalogo_Cuentas").Rows(0)
                            If oRowTemp Is Nothing = False Then
                                ' Links the orphan to the parent found, storing both the parent's
                                ' id and its number.
                                sSQL = "UPDATE Catalogo_Cuentas" &
                                     " SET IdSubCtaDe = " & oRowTemp("IdCta") &
                                     ", SubCtaDe = ?" &
                                     " WHERE (IdCta = " & orRow("IdCta") & ")"
                                Dim oCmdUpdCtas As New OleDbCommand(sSQL, cnnEMA)
                                oCmdUpdCtas.Parameters.AddWithValue("@SubCtaDe", oRowTemp("NumCta").ToString())
                                oCmdUpdCtas.ExecuteNonQuery()
                            End If
                        End If
                    Catch ex As Exception
                        sCorregir = orRow("NumCta")
                    End Try
                    oDaTemp.Dispose()
                    oDsTemp.Dispose()
                    oDaTemp = Nothing
                    oDsTemp = Nothing
                    '-------------------------------------------------------------------------
                    If aNumCta.Length > iElemento Then
                        ' True means the child walk already showed an error message, so the whole
                        ' pass stops.
                        If pfrCC_VerifSubSubCtas(orRow("IdCta"), orRow("NumCta"), iElemento) = True Then
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        ' Clears both status labels whether the pass finished or was cut short.
        frmAP_Menu.ts1.Text = ""
        frmAP_Menu.ts2.Text = ""
        oDaCta.Dispose()
        oDsCta.Dispose()
        oDaCta = Nothing
        oDsCta = Nothing
        ' Always reports False; failures are shown or swallowed inside.
        Return (False)
    End Function
    ''' <summary>
    ''' Verifica que exista la cuenta controladora y que su clave sea correcta
    ''' Si se requiere se debe crear.
    ''' </summary>
    ''' <param name="IdSubCtaDe">Identificador de la cuenta de mayor</param>
    ''' <param name="sCuenta">Identificador de la cuenta de mayor</param>
    ''' <param name="iNivel">Renglen donde se encuentra la cuenta de mayor</param>
    ''' <returns>True si hay error o False si no hay error</returns>
    Private Function pfrCC_VerifSubSubCtas(IdSubCtaDe As Long, sCuenta As String, iNivel As Short) As Boolean
        ' Text shown if the final catch runs. It is replaced once a child row is about to be
        ' written, so the message names that account.
        Dim sError As String = "Error al abir los datos del Catálogo de Cuentas (" & iNivel & ")"
        Try
            '-------------------------------------------------------------
            Dim sSQL As String = "SELECT * FROM Catalogo_Cuentas"
            Dim oDaCta As New OleDbDataAdapter(sSQL, cnnEMA)
            oDaCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim oDsCta As New DataSet
            ' The whole catalog is loaded once per call and searched in memory for each candidate.
            ' AddWithKey loads the key columns, so changed rows can be written back through this
            ' adapter.
            oDaCta.Fill(oDsCta, "Catalogo_Cuentas")
            '-------------------------------------------------------------
            sSQL = "Verificando la subcuentas de " & sCuenta
            Dim oRow As DataRow
            '-------------------------------------------------------------
            Dim aCC_Formato() As String = Split(AP_CC_Formato, "-", , CompareMethod.Text)
            ' sNumero starts from the format's own segment at this level (for example 00) and is
            ' stepped upward; pfrCC_SiguienteCuenta changes it in place.
            Dim sNumero As String = aCC_Formato(iNivel)
            Dim sSubCta As String = sCuenta
            ' Counts consecutive candidates with no matching account; it is reset whenever one is
            ' found and caps the search.
            Dim iCntError As Short = 0
            ' The loop ends when the segment grows past its width (99 steps to 100) or after too
            ' many misses in a row.
            Do While sNumero.Length = aCC_Formato(iNivel).Length And
                     iCntError < 200
                iCntError += 1
                ' sCuenta is split again on each pass because pfrCC_SiguienteCuenta writes the new
                ' segment into the array it receives.
                Dim aSubCta() As String = Split(sCuenta, "-", , CompareMethod.Text)
                ' Builds the candidate child by replacing segment iNivel of the parent: for parent
                ' 1100-05-00 at level 2 the candidates are 1100-05-01, 1100-05-02 and so on.
                Dim sSubCta2 As String = pfrCC_SiguienteCuenta(sNumero, aSubCta, iNivel)
                ' The width check skips the widened value produced at the end of the range, and
                ' the comparison skips a candidate equal to the previous one.
                If sNumero.Length = aCC_Formato(iNivel).Length And
                   sSubCta <> sSubCta2 Then
                    sSubCta = sSubCta2
                    '------------------
                    frmAP_Menu.ts2.Text = "Verificando la SubCuenta: " & sSubCta
                    Application.DoEvents()
                    '------------------
                    Try
                        ' First throws when no row matches, and the catch turns that into Nothing,
                        ' meaning a miss. The number is spliced into the filter text.
                        oRow = oDsCta.Tables("Catalogo_Cuentas").Select("NumCta = '" & sSubCta & "'").First()
                    Catch ex As Exception
                        oRow = Nothing
                    End Try
                    If oRow Is Nothing = False Then
                        sError = "Error al actualizar las Cuentas de Mayor aplicación a la cuenta (" & sSubCta & ")"
                        ' Only children without a parent are linked. A child that already has one
                        ' keeps it, but its own descendants are still walked.
                        If oRow("IdSubCtaDe") = 0 Then
                            ' The command builder attached to the adapter supplies the UPDATE that
                            ' oDaCta.Update runs, based on the key loaded by AddWithKey.
                            Dim oCB As OleDbCommandBuilder = New OleDbCommandBuilder(oDaCta)
                            oRow.BeginEdit()
                            oRow("IdSubCtaDe") = IdSubCtaDe
                            oRow("SubCtaDe") = sCuenta
                            oRow.EndEdit()
                            oDaCta.Update(oDsCta, "Catalogo_Cuentas")
                            oDsCta.AcceptChanges()
                        End If
                        iCntError = 0
                        ' While the format has another level, the search recurses one level deeper
                        ' with this child as the new parent.
                        If aCC_Formato.Length > iNivel + 1 Then
                            ' An error deeper down ends this level too and passes True upward.
                            If pfrCC_VerifSubSubCtas(oRow("IdCta"), sSubCta, iNivel + 1) = True Then
                                Return (True)
                            End If
                        End If
                        sSQL = "Verificando la subcuentas de " & sCuenta
                    End If
                End If
                ' Miss limits depend on segment width. A two-character segment stops after 31
                ' misses in a row, a three-character last segment after 41, and any other
                ' three-character segment after 101. Other widths stop only at 200 misses or when
                ' the segment widens.
                If iCntError > 30 And aCC_Formato(iNivel).Length = 2 Then
                    iCntError = 200
                    Exit Do
                End If
                If iCntError > 40 And aCC_Formato(iNivel).Length = 3 And iNivel = aCC_Formato.Length - 1 Then
                    iCntError = 200
                    Exit Do
                End If
                If iCntError > 100 And aCC_Formato(iNivel).Length = 3 Then
                    iCntError = 200
                    Exit Do
                End If
            Loop
            '-------------------------------------------------------------
            oDaCta.Dispose()
            oDsCta.Dispose()
            oDaCta = Nothing
            oDsCta = Nothing
            '-------------------------------------------------------------
        Catch ex As Exception
            ' Any exception while reading or writing the catalog is shown with the current sError
            ' text and reported as True, so every caller up the chain stops.
            MsgBox(sError & vbNewLine & "Error: " & ex.Message, MsgBoxStyle.Critical, "SubCuentas del Catálogo de Cuentas")
            Return (True)
        End Try
        ' False means this level and all levels below were checked without error.
        Return (False)
    End Function
    ''' <summary>
    ''' Devuelve el numero de la subcuenta que sigue al que se encuentra en la varible
    ''' sNumero.
    ''' </summary>
    ''' <param name="sCta">Cuenta encontrada</param>
    ''' <param name="aCta">Cuenta completa</param>
    ''' <param name="iNivel">Nivel en que se encuentra la cuenta completa en cuestión</param>
    Private Function pfrCC_SiguienteCuenta(ByRef sCta As String,
                                           aCta() As String,
                                           iNivel As Short) As String
        '------------------------------------------------------------
        Dim sLetra As String
        Dim sNumNew As String
        '------------------------------------------------------------
        For i As Integer = sCta.Length To 1 Step -1
            sLetra = Mid(sCta, i, 1)
            sNumNew = ""
            ' sNumNew collects the characters left of position i; those to its right are appended
            ' afterwards.
            If i > 1 Then
                sNumNew = Mid(sCta, 1, i - 1)
            End If
            If IsNumeric(sLetra) = True Then
                If sLetra <> "9" Then
                    ' A digit below 9 is raised by one and the increment ends here, keeping the
                    ' characters on both sides.
                    sLetra = Format(CInt(sLetra) + 1, "0")
                    sNumNew = sNumNew & sLetra
                    If i < sCta.Length Then
                        sNumNew = sNumNew & Mid(sCta, i + 1)
                    End If
                    sCta = sNumNew
                    Exit For
                Else
                    ' The value widens only when the rightmost digit is 9 and every character is
                    ' 9, so 99 becomes 100. The caller treats the longer result as the end of the
                    ' range.
                    If i = sCta.Length AndAlso Replace(sCta, "9", "", 1, -1, CompareMethod.Text).Length = 0 Then
                        '---------------------------------------------------------
                        sCta = "1" & Replace(sCta, "9", "0", 1, -1, CompareMethod.Text)
                        Exit For
                    Else
                        ' A 9 elsewhere in the segment becomes 0 and the carry continues left: 19
                        ' first becomes 10 on this pass, then 20 on the next.
                        sNumNew = sNumNew & "0"
                    End If
                End If
            Else
                'LETRAS MAYUSCULAS  ASCII:65=A  ...  ASCII:90=Z
                'LETRAS MINUSCULAS  ASCII:97=A' ...  ASCII:122=Z'
                If Asc(sLetra.ToUpper) < 65 Or Asc(sLetra.ToUpper) > 90 Then
                    ' A character that is neither a digit nor a letter becomes 0 and carries left.
                    sLetra = "0"
                    sNumNew = sNumNew & sLetra
                Else
                    If sLetra <> "Z" And sLetra <> "z" Then
                        ' A letter other than Z or z moves to the next character code and the
                        ' increment ends, so lowercase stays lowercase.
                        sLetra = Chr(Asc(sLetra) + 1)
                        sNumNew = sNumNew & sLetra
                        If i < sCta.Length Then
                            sNumNew = sNumNew & Mid(sCta, i + 1)
                        End If
                        sCta = sNumNew
                        Exit For
                    Else
                        ' Z and z both wrap to uppercase A and carry. If the carry runs off the
                        ' left end the width is kept, so ZZ becomes AA and 9Z becomes 0A. Such
                        ' values never widen, so the caller's miss limits end the search.
                        sLetra = "A"
                        sNumNew = sNumNew & sLetra
                    End If
                End If
            End If
            ' Puts back the untouched right-hand characters and stores the partial result, so the
            ' next pass one position left works on it.
            If i < sCta.Length Then
                sNumNew = sNumNew & Mid(sCta, i + 1)
            End If
            sCta = sNumNew
        Next i
        ' The stepped segment, also returned through sCta, is written into the caller's array at
        ' iNivel, and the full number is rebuilt with dashes.
        aCta(iNivel) = sCta
        '------------------------------------------------
        Return (Join(aCta, "-"))
    End Function
    ''' <summary>
    ''' Proceso para que verifique las cuentas que están siendo usadas en Pólizas y las marque
    ''' para que no sean borradas por errores humanos.
    ''' </summary>
    Public Function pfrCC_EnPoliza() As Boolean
        Dim sSQL As String = ""
        Dim cmd As OleDbCommand
        '---------------------------------------------------------------------------
        sSQL = "UPDATE Catalogo_Cuentas SET IdTemp1 = 0"
        cmd = New OleDbCommand(sSQL, cnnEMA)
        cmd.ExecuteNonQuery()
        '---------------------------------------------------------------------------
        sSQL = "SELECT Poliza_Movimiento.IdCta FROM Poliza_Movimiento INNER JOIN Poliza ON Poliza_Movimiento.IdPoliza = Poliza.IdPoliza"
        ' Lists the accounts used in movements of entries registered after 1 January 1900; GROUP
        ' BY lists each id once.
        sSQL = sSQL & " WHERE (Poliza.FechaRegistro > #1/1/1900#) GROUP BY Poliza_Movimiento.IdCta"
        Dim oDa As New OleDbDataAdapter(sSQL, cnnEMA)
        oDa.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim oDs As New DataSet
        oDa.Fill(oDs, "Poliza_Movimiento")
        If oDs.Tables("Poliza_Movimiento").Rows.Count > 0 Then
            ' Ids are written directly into IN lists in batches. The counter is checked after each
            ' append, so a statement is sent once it holds 21 ids; for example, 50 ids give
            ' statements of 21, 21 and 8.
            sSQL = "UPDATE Catalogo_Cuentas SET IdTemp1 = -1 WHERE (IdCta In("
            Dim iCntSQL As Short = 0
            For Each oRow As DataRow In oDs.Tables("Poliza_Movimiento").Rows
                sSQL = sSQL & IIf(iCntSQL <> 0, ", ", "") & oRow("IdCta")
                iCntSQL = iCntSQL + 1
                If iCntSQL > 20 Then
                    sSQL = sSQL & "))"
                    cmd = New OleDbCommand(sSQL, cnnEMA)
                    cmd.ExecuteNonQuery()
                    sSQL = "UPDATE Catalogo_Cuentas SET IdTemp1 = -1 WHERE (IdCta In("
                    iCntSQL = 0
                End If
            Next
            ' Sends the last partial batch. When the count is an exact multiple of 21 nothing
            ' remains, and no empty IN list is sent.
            If iCntSQL <> 0 Then
                sSQL = sSQL & "))"
                cmd = New OleDbCommand(sSQL, cnnEMA)
                cmd.ExecuteNonQuery()
            End If
        End If
        oDa.Dispose()
        oDs.Dispose()
        oDa = Nothing
        oDs = Nothing
        '---------------------------------------------------------------------------
        Return (False)
    End Function
    ''' <summary>
    ''' Procesos para la creación de cuentas para verificar su existencia
    ''' </summary>
    Public Function pfrCC_CuentasZonaFront1(ByRef boAgregarZonaFront As Boolean,
                                            ByRef IdCta401 As Long,
                                            ByRef IdCta402 As Long) As Boolean
        Dim sSQL As String = ""
        ' Defaults are that creation is needed and no ids are known, until the queries below say
        ' otherwise.
        boAgregarZonaFront = True
        IdCta401 = 0
        IdCta402 = 0
        '---------------------------------------------------------------------------
        'Creando proceso para agregar las cuentas de mayor que sean necesarias
        sSQL = "SELECT * FROM Catalogo_Cuentas"
        ' Looks for grouping codes 401.04 to 401.06 and 402.02 on rows whose VerCodAgrup is at
        ' least 3.
        sSQL = sSQL & " WHERE (CodAgrup In('401.04', '401.05', '401.06', '402.02') AND VerCodAgrup >= 3) ORDER BY CodAgrup"
        Dim oDaCta As New OleDbDataAdapter(sSQL, cnnEMA)
        oDaCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim oDsCta As New DataSet
        oDaCta.Fill(oDsCta, "Catalogo_Cuentas")
        If oDsCta.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            Dim boCta401 As Boolean = False
            Dim boCta402 As Boolean = False
            For Each oRowCta As DataRow In oDsCta.Tables("Catalogo_Cuentas").Rows
                If oRowCta("CodAgrup") = "402.02" Then
                    boCta402 = True
                ElseIf oRowCta("CodAgrup") = "401.04" Or
                        oRowCta("CodAgrup") = "401.05" Or
                        oRowCta("CodAgrup") = "401.06" Then
                    boCta401 = True
                End If
            Next
            ' Comparisons bind tighter than Or, so this reads (boCta401 = False) Or (boCta402 =
            ' False). Creation is needed unless at least one of the three 401 codes and the 402
            ' code are both present.
            boAgregarZonaFront = boCta401 = False Or boCta402 = False
            ' With both present, the function returns with boAgregarZonaFront False and both ids
            ' still 0.
            If boAgregarZonaFront = False Then
                oDaCta.Dispose()
                oDsCta.Dispose()
                oDaCta = Nothing
                oDsCta = Nothing
                Return (False)
            End If
        End If
        ' When no row matched at all, the flag stays True and the ids are still looked up.
        oDaCta.Dispose()
        oDsCta.Dispose()
        oDaCta = Nothing
        oDsCta = Nothing
        '---------------------------------------------------------------------------
        'Buscando el identificador de las cuentas de mayor 401 y 402
        sSQL = "SELECT * FROM Catalogo_Cuentas"
        ' Fetches the accounts whose grouping code is exactly 401 or 402. If several rows share a
        ' code the last one read wins, and a missing code leaves its id at 0.
        sSQL = sSQL & " WHERE (CodAgrup In('401', '402')) ORDER BY CodAgrup"
        oDaCta = New OleDbDataAdapter(sSQL, cnnEMA)
        oDaCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDsCta = New DataSet
        oDaCta.Fill(oDsCta, "Catalogo_Cuentas")
        If oDsCta.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            For Each oRowCta As DataRow In oDsCta.Tables("Catalogo_Cuentas").Rows
                If oRowCta("CodAgrup") = "402" Then
                    IdCta402 = oRowCta("IdCta")
                ElseIf oRowCta("CodAgrup") = "401" Then
                    IdCta401 = oRowCta("IdCta")
                End If
            Next
        End If
        oDaCta.Dispose()
        oDsCta.Dispose()
        oDaCta = Nothing
        oDsCta = Nothing
        ' Always returns False; the results travel through the ByRef arguments.
        Return (False)
    End Function
    ''' <summary>
    ''' Same flow as pfrCC_CuentasZonaFront1, but for grouping codes 401.39 to 401.41 and 402.05
    ''' with VerCodAgrup at least 4. It returns the ids of the 401 and 402 accounts through the same
    ''' ByRef arguments.
    ''' </summary>
    Public Function pfrCC_CuentasZonaFront2(ByRef boAgregarZonaFront As Boolean,
                                            ByRef IdCta401 As Long,
                                            ByRef IdCta402 As Long) As Boolean
        Dim sSQL As String = ""
        boAgregarZonaFront = True
        IdCta401 = 0
        IdCta402 = 0
        '---------------------------------------------------------------------------
        'Creando proceso para agregar las cuentas de mayor que sean necesarias
        sSQL = "SELECT * FROM Catalogo_Cuentas"
        sSQL = sSQL & " WHERE (CodAgrup In('401.39', '401.40', '401.41', '402.05') AND VerCodAgrup >= 4) ORDER BY CodAgrup"
        Dim oDaCta As New OleDbDataAdapter(sSQL, cnnEMA)
        oDaCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim oDsCta As New DataSet
        oDaCta.Fill(oDsCta, "Catalogo_Cuentas")
        If oDsCta.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            Dim boCta401 As Boolean = False
            Dim boCta402 As Boolean = False
            For Each oRowCta As DataRow In oDsCta.Tables("Catalogo_Cuentas").Rows
                If oRowCta("CodAgrup") = "402.05" Then
                    boCta402 = True
                ElseIf oRowCta("CodAgrup") = "401.39" Or
                        oRowCta("CodAgrup") = "401.40" Or
                        oRowCta("CodAgrup") = "401.41" Then
                    boCta401 = True
                End If
            Next
            ' Creation is needed unless a 401 code from this set and 402.05 are both present.
            boAgregarZonaFront = boCta401 = False Or boCta402 = False
            If boAgregarZonaFront = False Then
                oDaCta.Dispose()
                oDsCta.Dispose()
                oDaCta = Nothing
                oDsCta = Nothing
                Return (False)
            End If
        End If
        oDaCta.Dispose()
        oDsCta.Dispose()
        oDaCta = Nothing
        oDsCta = Nothing
        '---------------------------------------------------------------------------
        'Buscando el identificador de las cuentas de mayor 401 y 402
        sSQL = "SELECT * FROM Catalogo_Cuentas"
        sSQL = sSQL & " WHERE (CodAgrup In('401', '402')) ORDER BY CodAgrup"
        oDaCta = New OleDbDataAdapter(sSQL, cnnEMA)
        oDaCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDsCta = New DataSet
        oDaCta.Fill(oDsCta, "Catalogo_Cuentas")
        If oDsCta.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            For Each oRowCta As DataRow In oDsCta.Tables("Catalogo_Cuentas").Rows
                If oRowCta("CodAgrup") = "402" Then
                    IdCta402 = oRowCta("IdCta")
                ElseIf oRowCta("CodAgrup") = "401" Then
                    IdCta401 = oRowCta("IdCta")
                End If
            Next
        End If
        oDaCta.Dispose()
        oDsCta.Dispose()
        oDaCta = Nothing
        oDsCta = Nothing
        Return (False)
    End Function
    ''' <summary>
    ''' Proceso para crear las subcuentas basadas por un código de agrupación
    ''' Considerando un código de agrupación exclusivo
    ''' </summary>
    Public Function pfrCC_CreaSubCuenta(sNomCta As String,
                                        IdSubCtaDe As Long,
                                        sCodAgrup As String,
                                        boVerifExistCodAgrup As Boolean,
                                        boAfectable As Boolean) As Boolean
        '---------------------------------------------------------------------------
        Dim sSQL As String = "SELECT * FROM Catalogo_Cuentas WHERE (IdCta = " & IdSubCtaDe
        ' With the code check on, rows holding sCodAgrup are fetched together with the parent. The
        ' code is bound as a parameter, and Nothing is sent as an empty string.
        If boVerifExistCodAgrup = True Then
            sSQL = sSQL & " OR CodAgrup = ?" & ")"
        Else
            sSQL = sSQL & ")"
        End If
        Dim oDaCta As New OleDbDataAdapter(sSQL, cnnEMA)
        If boVerifExistCodAgrup = True Then
            oDaCta.SelectCommand.Parameters.AddWithValue("@CodAgrup", If(sCodAgrup, ""))
        End If
        oDaCta.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim oDsCta As New DataSet
        oDaCta.Fill(oDsCta, "Catalogo_Cuentas")
        '-----------------------------------------------------
        Dim boCreo As Boolean = True
        Dim sCtaNew As String = ""
        ' No row means neither the parent nor the code was found, so nothing is created and False
        ' is returned.
        If oDsCta.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            '-----------------------------------------------------
            sSQL = "SELECT * FROM Catalogo_Cuentas"
            Dim oDaCta2 As New OleDbDataAdapter(sSQL, cnnEMA)
            oDaCta2.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim oDsCta2 As New DataSet
            ' The full catalog is passed to pfrCC_NuevaCta to choose the new number.
            oDaCta2.Fill(oDsCta2, "Catalogo_Cuentas")
            '-----------------------------------------------------
            Dim oRowTemp As DataRow
            Dim sNumCta As String
            '-------------------------------------------------
            If boVerifExistCodAgrup = True Then
                ' Any row already holding sCodAgrup means such an account exists, so False is
                ' returned without creating one. The code is spliced into the filter text.
                sSQL = "CodAgrup = '" & sCodAgrup & "'"
                Dim orRows() As DataRow
                orRows = oDsCta.Tables("Catalogo_Cuentas").Select(sSQL)
                If orRows Is Nothing = False Then
                    If orRows.Length > 0 Then
                        Return (False)
                    End If
                End If
            End If
            '-------------------------------------------------
            oRowTemp = oDsCta.Tables("Catalogo_Cuentas").Rows.Find(IdSubCtaDe)
            sCtaNew = oRowTemp("NumCta")
            sNumCta = sCtaNew
            ' The new number comes from pfrCC_NuevaCta, given the parent's NumCta, the whole
            ' catalog and boAfectable.
            sNumCta = pfrCC_NuevaCta(sCtaNew, oDsCta2, boAfectable)
            Dim iIdCtaNew As Long = 0
            ' Hands the parent row, the adapter and dataset, the computed number, sNomCta and
            ' sCodAgrup to pfrCC_CreaCuenta, with iIdCtaNew starting at 0.
            pfrCC_CreaCuenta(oRowTemp, oDaCta, oDsCta, sNumCta, sNomCta, "", sCodAgrup, "-", iIdCtaNew, 0, False)
            '----------------------------------------------
            oDaCta2.Dispose()
            oDsCta2.Dispose()
            oDaCta2 = Nothing
            oDsCta2 = Nothing
        Else
            ' boCreo stays True on the creation path and is False only here.
            boCreo = False
        End If
        oDaCta.Dispose()
        oDsCta.Dispose()
        oDaCta = Nothing
        oDsCta = Nothing
        '----------------------------------
        Return (boCreo)
        '----------------------------------
    End Function
#End Region
End Module

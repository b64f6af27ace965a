' Rebuilds, month by month, the stored ISR determination data for the current fiscal year
' (modDef.AP_Ejercicio) from the income and expense policy movements. For each month it loads the
' movements through pfrISR_Determina_PolMovimientos_DataSet, finds or creates the
' ISR_Determina_Declara header row and decides from stored check sums whether that month needs
' recalculation. When it does, the month's ISR_Determina_Movimientos detail rows are rebuilt from
' the month's movements plus the previous month's detail rows. Months must run in order from 1,
' because each month reads the detail rows and the running check total that the month before
' produced. All reads and writes go through the shared connection cnnEMA, and progress is shown in
' frmAP_Menu.ts1/ts2.
Imports ACEcalCore
Imports System.Data
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Text
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports Newtonsoft.Json

Imports System.Net.Http

Partial Module modEMA


    ''' <summary>
    ''' Returns False on success and True on failure, either after the error message box or when the
    ''' movement loader returns True, which also stops all later months. The three ByRef settings
    ''' act as inputs and outputs: a value of -1 means "use what is stored", and the stored value is
    ''' then written back to the caller's variable and used for every later month.
    ''' </summary>
    Public Function pfrISR_Determina_Calcula(iMesMax As Integer,
                                             sRegimenFiscal As String,
                                             iTipoDec As Integer,
                                             ByRef iManejoDedducionCiega As Integer,
                                             ByRef dCoeficienteUtilidad As Double,
                                             ByRef iAñosRegimen As Short,
                                             recargar As Boolean) As Boolean
        ' Holds a message naming the current stage and month. It is rewritten before each step so
        ' that the Catch block can report where the failure happened.
        Dim myEx As New System.Text.StringBuilder
        Dim dtsPol As DataSet
        ' Per-month check sums over the loaded movements: the sum of IdCta, the sum of TDebe +
        ' THaber and the sum of TISR_Integra. They are compared with the values stored on the
        ' header row to detect changed source data.
        Dim dblISR_VerifID As Double
        Dim dblISR_VerifAct As Double
        Dim dblISR_VerifIntegra As Double

        myEx.Append("Error al cargar los datos del acumulado de pólizas de Ingresos y Egresos")

        frmAP_Menu.ts1.Text = "Determinación de ISR"
        frmAP_Menu.ts2.Text = "Inicializando datos"
        ' Keeps the month loop within 1..12, so 0 or a negative value still processes January and
        ' 15 processes the full year.
        If iMesMax <= 0 Then
            iMesMax = 1
        ElseIf iMesMax > 12 Then
            iMesMax = 12
        End If
        If IsDBNull(sRegimenFiscal) Then sRegimenFiscal = "-"

        Try
            ' Running sum of the ISR_VerifAct totals of all earlier months. It is stored as
            ' ISR_VerifAcum and compared with it, so a change in any earlier month also forces
            ' this month to recalculate.
            Dim dblAcumuladoAnterior As Double
            Dim lngIdAnterior As Long

            dblAcumuladoAnterior = 0
            ' The IdDeclara of the previous month's header. For month 1 the previous-month detail
            ' query filters on this starting value of -2.
            lngIdAnterior = -2

            For i As Integer = 1 To iMesMax
                frmAP_Menu.ts2.Text = "Acumulados del Mes " & CStr(i)
                myEx.Clear()
                myEx.AppendFormat("Error al cargar los datos del acumulado de pólizas de Ingresos y Egresos. Mes {0}", i)

                dtsPol = New DataSet
                ' A True result ends the whole method with True, which is the same value the error
                ' path returns.
                If pfrISR_Determina_PolMovimientos_DataSet(dtsPol, i, False, "") Then
                    Return True
                End If
                dblISR_VerifID = 0
                dblISR_VerifAct = 0
                dblISR_VerifIntegra = 0

                myEx.Clear()
                myEx.AppendFormat("Error al validar los datos del acumulado de pólizas de Ingresos y Egresos. Mes {0}", i)
                ' The column values are summed through late binding, so a null in any of these
                ' columns raises an error and lands in the Catch block.
                For Each dtrPolMov As DataRow In dtsPol.Tables("Poliza_Movimiento").Rows
                    dblISR_VerifIntegra += dtrPolMov("TISR_Integra")
                    dblISR_VerifID += dtrPolMov("IdCta")
                    dblISR_VerifAct += dtrPolMov("TDebe") + dtrPolMov("THaber")
                Next

                myEx.Clear()
                myEx.AppendFormat("Error al cargar los datos de la determinación del ISR. Mes {0}", i)
                Dim sSqlQuery As New System.Text.StringBuilder
                ' At most one header row per year and month is read, and the rest of the method
                ' uses only row 0.
                sSqlQuery.AppendFormat("SELECT TOP 1 * FROM ISR_Determina_Declara WHERE (Ejercicio = {0} AND Mes = {1})", modDef.AP_Ejercicio, i)
                Dim adpQuery As New OleDbDataAdapter(sSqlQuery.ToString, cnnEMA)
                ' AddWithKey loads the primary key so that the OleDbCommandBuilders created below
                ' can generate UPDATE commands for this adapter.
                adpQuery.MissingSchemaAction = MissingSchemaAction.AddWithKey
                Dim dtsQuery As New DataSet
                adpQuery.Fill(dtsQuery, "ISR_Determina_Declara")
                Dim bRecargar As Boolean = recargar
                Dim drw As DataRow

                myEx.Clear()
                myEx.AppendFormat("Error al validar los datos de la determinación del ISR. Mes {0}", i)
                ' With no header for the month, a row is created with zeroed results and check
                ' sums, and a recalculation is forced. A -1 passed in any ByRef setting is stored
                ' as is.
                If dtsQuery.Tables("ISR_Determina_Declara").Rows Is Nothing OrElse dtsQuery.Tables("ISR_Determina_Declara").Rows.Count = 0 Then
                    bRecargar = True

                    Dim cmbCmdB As New OleDbCommandBuilder(adpQuery)
                    drw = dtsQuery.Tables("ISR_Determina_Declara").NewRow
                    drw.BeginEdit()
                    drw("Ejercicio") = modDef.AP_Ejercicio
                    drw("Mes") = i
                    ' Only the first three characters of the regime are stored and compared, so
                    ' "601 General" and "601" count as the same regime.
                    drw("c_RegimenFiscal") = Mid(sRegimenFiscal, 1, 3)
                    drw("TipoDec") = iTipoDec
                    drw("DeducibilidadFiscal") = 0
                    drw("CoefUtil") = dCoeficienteUtilidad
                    drw("UtilidadFiscalAnterior") = 0
                    drw("EjerciciosEnRegimen") = iAñosRegimen
                    drw("ISR") = 0
                    drw("Provisional_ISR") = 0
                    drw("AcumuladoProv_ISR") = 0
                    drw("Diferimiento_ISR") = 0
                    drw("DatosModUs_ISR") = 0
                    drw("IVA_PendA") = 0
                    drw("IVA_PendT") = 0
                    drw("ISR_VerifID") = 0
                    drw("ISR_VerifAct") = 0
                    drw("ISR_VerifAcum") = 0
                    drw("ISR_VerifIntegra") = 0

                    drw("ManejoDedducionCiega") = iManejoDedducionCiega
                    drw.EndEdit()

                    dtsQuery.Tables("ISR_Determina_Declara").Rows.Add(drw)
                    ' After the insert the row is queried again with a fresh adapter and dataset,
                    ' so that drw below carries the IdDeclara that the new row never sets.
                    adpQuery.Update(dtsQuery, "ISR_Determina_Declara")
                    dtsQuery.AcceptChanges()
                    adpQuery.Dispose()
                    dtsQuery.Dispose()
                    adpQuery = New OleDbDataAdapter(sSqlQuery.ToString, cnnEMA)
                    adpQuery.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    dtsQuery = New DataSet
                    adpQuery.Fill(dtsQuery, "ISR_Determina_Declara")
                Else
                    drw = dtsQuery.Tables("ISR_Determina_Declara").Rows(0)

                    ' -1 acts as "not supplied": the caller's variable takes the stored value.
                    ' Example: if month 1 stores CoefUtil 0.25 and the caller passed -1,
                    ' dCoeficienteUtilidad becomes 0.25, and months 2 onward are compared with and
                    ' updated to 0.25.
                    If drw("ManejoDedducionCiega") <> iManejoDedducionCiega AndAlso iManejoDedducionCiega = -1 Then iManejoDedducionCiega = drw("ManejoDedducionCiega")
                    If drw("CoefUtil") <> dCoeficienteUtilidad AndAlso dCoeficienteUtilidad = -1 Then dCoeficienteUtilidad = drw("CoefUtil")
                    If drw("EjerciciosEnRegimen") <> iAñosRegimen AndAlso iAñosRegimen = -1 Then iAñosRegimen = drw("EjerciciosEnRegimen")
                    If drw("c_RegimenFiscal") <> Mid(sRegimenFiscal, 1, 3) OrElse
                         drw("TipoDec") <> iTipoDec OrElse
                         drw("ManejoDedducionCiega") <> iManejoDedducionCiega OrElse
                         drw("CoefUtil") <> dCoeficienteUtilidad OrElse drw("EjerciciosEnRegimen") <> iAñosRegimen Then
                        '4.97 Cambio para las páginas que ya se habías usado y no se habían generado desde el tiempo que tiene ConExp
                        bRecargar = (drw("c_RegimenFiscal") <> Mid(sRegimenFiscal, 1, 3) OrElse drw("TipoDec") <> iTipoDec)
                        Dim cmbCmdB As New OleDbCommandBuilder(adpQuery)
                        drw.BeginEdit()
                        drw("c_RegimenFiscal") = Mid(sRegimenFiscal, 1, 3)
                        drw("TipoDec") = iTipoDec
                        drw("ManejoDedducionCiega") = iManejoDedducionCiega
                        drw("CoefUtil") = dCoeficienteUtilidad
                        drw("EjerciciosEnRegimen") = iAñosRegimen

                        drw.EndEdit()

                        adpQuery.Update(dtsQuery, "ISR_Determina_Declara")
                        dtsQuery.AcceptChanges()
                    End If

                End If
                ' Re-read after both branches because the insert branch replaced dtsQuery.
                drw = dtsQuery.Tables("ISR_Determina_Declara").Rows(0)
                'Verificación de que la información del acumulado se encuentre ya verificada.
                If Math.Abs(dblISR_VerifID - drw("ISR_VerifID")) > 0.01 OrElse
                    Math.Abs(dblISR_VerifAct - drw("ISR_VerifAct")) > 0.01 OrElse
                    Math.Abs(dblAcumuladoAnterior - drw("ISR_VerifAcum")) > 0.01 OrElse
                    Math.Abs(dblISR_VerifIntegra - drw("ISR_VerifIntegra")) > 0.01 Then
                    ' The 0.01 tolerance absorbs floating-point noise in the Double sums. Example:
                    ' a stored ISR_VerifAct of 1500.00 against a new sum of 1500.004 does not
                    ' trigger recalculation, but 1500.02 does.
                    bRecargar = True
                End If

                ' A caller that passes recargar = True always gets a recalculation, whatever the
                ' stored state.
                bRecargar = bRecargar Or recargar

                'se optimizo el procedimiento 
                'Determinar si la información del mes si se encuentra guarada.
                If Not bRecargar Then
                    sSqlQuery.Clear()
                    ' When the header check sums match, the stored details are also checked: the
                    ' sum of the absolute Importe values must match ISR_VerifAct and the sum of
                    ' the absolute Acumulado values must match ISR_VerifAcum. With no detail rows
                    ' both sums stay 0.
                    sSqlQuery.Append("SELECT ISR_Determina_Movimientos.IdDeclara, Sum(Abs(ISR_Determina_Movimientos.Acumulado)) AS TAcumulado, Sum(Abs(ISR_Determina_Movimientos.Importe)) AS TImporte")
                    sSqlQuery.AppendFormat(" FROM ISR_Determina_Movimientos WHERE (IdDeclara = {0})", drw("IdDeclara"))
                    sSqlQuery.Append("GROUP BY ISR_Determina_Movimientos.IdDeclara")
                    Dim adpTotales As New OleDbDataAdapter(sSqlQuery.ToString, cnnEMA)
                    adpTotales.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    Dim dtsTotales As New DataSet
                    adpTotales.Fill(dtsTotales, "ISR_Determina_Movimientos")
                    Dim dblEnDetalleImporte As Double = 0
                    Dim dblEnDetalleAcumulado As Double = 0
                    For Each dtr As DataRow In dtsTotales.Tables("ISR_Determina_Movimientos").Rows
                        dblEnDetalleImporte += dtr("TImporte")
                        dblEnDetalleAcumulado += dtr("TAcumulado")
                    Next
                    dtsTotales.Dispose()
                    adpTotales.Dispose()
                    dtsTotales = Nothing
                    adpTotales = Nothing
                    'Se cambio la validación de que la autuallización
                    If Math.Abs(dblEnDetalleImporte - drw("ISR_VerifAct")) > 0.01 OrElse
                        Math.Abs(dblEnDetalleAcumulado - drw("ISR_VerifAcum")) > 0.01 Then
                        ' A mismatch means the detail rows are out of step with the header, so the
                        ' month is rebuilt.
                        bRecargar = True
                    End If
                End If

                If bRecargar Then
                    myEx.Clear()
                    myEx.AppendFormat("Error al cargar los datos del cálculo de la determinación del ISR. Mes {0}", i)
                    'Limpiar la información anterior
                    sSqlQuery.Clear()
                    ' Every existing detail row is marked with TipoCuenta '-' and ISR_Integra -2
                    ' and cleared. Rows that the later steps do not refill keep the '-' marker and
                    ' are deleted in step 4. Reusing rows keeps their IdDeclara/IdCta records in
                    ' place.
                    sSqlQuery.AppendFormat("UPDATE ISR_Determina_Movimientos SET TipoCuenta = '-', ISR_Integra = -2, Acumulado = 0, Importe = 0 WHERE (IdDeclara = {0})", drw("IdDeclara"))
                    Dim cmdQuery As New OleDbCommand(sSqlQuery.ToString, cnnEMA)
                    cmdQuery.ExecuteNonQuery()
                    'Cargar la información actual.
                    sSqlQuery.Clear()
                    ' Loaded after the reset, so every row read here has ISR_Integra -2.
                    sSqlQuery.AppendFormat("SELECT * FROM ISR_Determina_Movimientos WHERE (IdDeclara = {0})", drw("IdDeclara"))
                    Dim adpDetalle As New OleDbDataAdapter(sSqlQuery.ToString, cnnEMA)
                    adpDetalle.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    Dim dtsDetalle As New DataSet
                    adpDetalle.Fill(dtsDetalle, "ISR_Determina_Movimientos")
                    sSqlQuery.Clear()
                    ' The previous month's rebuilt details are the source for carried-forward
                    ' Acumulado values.
                    sSqlQuery.AppendFormat("SELECT * FROM ISR_Determina_Movimientos WHERE (IdDeclara = {0})", lngIdAnterior)
                    Dim adpDetalleAnterior As New OleDbDataAdapter(sSqlQuery.ToString, cnnEMA)
                    adpDetalleAnterior.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    Dim dtsDetalleAnterior As New DataSet
                    adpDetalleAnterior.Fill(dtsDetalleAnterior, "ISR_Determina_Movimientos")

                    myEx.Clear()
                    myEx.AppendFormat("Error al validar los datos del cálculo de la determinación del ISR (paso 1). Mes {0}", i)

                    ' Parallel lists, always appended together: one holds IdCta and the other
                    ' holds "IdCta|ISR_Integra". Index i2 in one matches index i2 in the other,
                    ' which the filters built in steps 2 and 3 rely on.
                    Dim lstDetalleCuentaID As New ArrayList
                    Dim lstDetailleCuentaIDIntegra As New ArrayList
                    For Each dtrDetalle As DataRow In dtsDetalle.Tables("ISR_Determina_Movimientos").Rows
                        '23may20 esta validacion no debe darse si es el folio 0 (SDD) debe mantenerse el valor
                        If lstDetalleCuentaID.Count = 0 OrElse Not lstDetailleCuentaIDIntegra.Contains(String.Format("{0}|{1}", dtrDetalle("IdCta"), dtrDetalle("ISR_Integra"))) Then

                            Dim dblImporteCalculo As Double = 0
                            Dim dblAcumuladoCalculo As Double = 0
                            Dim sTipoCuenta As String = "-"
                            Dim iIsrIntegra As Integer = -1
                            ' The first movement found for the account fixes its ISR_Integra and
                            ' TipoCuenta. Later movements for the same account count only if they
                            ' have the same integration. Movements with another integration are
                            ' picked up in step 2 as a separate row.
                            For Each dtrMovimiento As DataRow In dtsPol.Tables("Poliza_Movimiento").Select("IdCta = " & dtrDetalle("IdCta"))
                                If iIsrIntegra = -1 Or iIsrIntegra = dtrMovimiento("ISR_Integra") Then
                                    sTipoCuenta = dtrMovimiento("TipoCuenta")
                                    iIsrIntegra = dtrMovimiento("ISR_Integra")
                                    ' Income-side movements add credit minus debit; all others add
                                    ' debit minus credit. Example: an ING movement with TDebe 0
                                    ' and THaber 500 adds 500, and an EGR movement with TDebe 300
                                    ' and THaber 0 adds 300. A DIA movement counts as income if
                                    ' the account type is "Ing" or the integration is 10, 11 or
                                    ' 12.
                                    If (dtrMovimiento("TipoPoliza") = "ING" Or
                                        (dtrMovimiento("TipoPoliza") = "DIA" And
                                         (sTipoCuenta = "Ing" Or
                                          dtrMovimiento("ISR_Integra") = 10 Or
                                          dtrMovimiento("ISR_Integra") = 11 Or
                                          dtrMovimiento("ISR_Integra") = 12))) Then
                                        dblImporteCalculo += dtrMovimiento("THaber") - dtrMovimiento("TDebe")
                                    Else
                                        dblImporteCalculo += dtrMovimiento("TDebe") - dtrMovimiento("THaber")
                                    End If
                                End If
                            Next

                            For Each dtrMovimiento As DataRow In dtsDetalleAnterior.Tables("ISR_Determina_Movimientos").Select("IdCta = " & dtrDetalle("IdCta"))
                                If iIsrIntegra = -1 Or iIsrIntegra = dtrMovimiento("ISR_Integra") Then
                                    If iIsrIntegra = -1 Then iIsrIntegra = dtrMovimiento("ISR_Integra")
                                    If sTipoCuenta = "-" Then sTipoCuenta = dtrMovimiento("TipoCuenta")
                                    ' And binds tighter than OrElse, so carrying forward applies
                                    ' for TipoDec 12 in every month, or for TipoDec 2 in even
                                    ' months only. Example: with TipoDec 2, month 4 adds the
                                    ' previous month's Importe + Acumulado, while month 3 starts
                                    ' its Acumulado at 0.
                                    If iTipoDec = 12 OrElse iTipoDec = 2 And i Mod 2 = 0 Then dblAcumuladoCalculo += dtrMovimiento("Importe") + dtrMovimiento("Acumulado")
                                End If
                            Next

                            ' An account with neither current movements nor matching prior rows
                            ' leaves iIsrIntegra at -1, so its row keeps the '-' marker and is
                            ' deleted later. A second reset row for a pair already written is
                            ' skipped in the same way.
                            If iIsrIntegra <> -1 And (lstDetalleCuentaID.Count = 0 OrElse Not lstDetailleCuentaIDIntegra.Contains(String.Format("{0}|{1}", dtrDetalle("IdCta"), iIsrIntegra))) Then
                                Dim cmbCmdBx As New OleDbCommandBuilder(adpDetalle)
                                dtrDetalle.BeginEdit()
                                dtrDetalle("TipoCuenta") = sTipoCuenta
                                dtrDetalle("ISR_Integra") = iIsrIntegra
                                ' Step 1 rounds to two decimals, while steps 2 and 3 store the
                                ' sums unrounded.
                                dtrDetalle("Acumulado") = Math.Round(dblAcumuladoCalculo, 2)
                                dtrDetalle("Importe") = Math.Round(dblImporteCalculo, 2)

                                dtrDetalle.EndEdit()
                                ' Each row is saved as soon as it changes, so a failure partway
                                ' through leaves the rows saved so far in the database.
                                adpDetalle.Update(dtsDetalle, "ISR_Determina_Movimientos")
                                dtsDetalle.AcceptChanges()

                                lstDetalleCuentaID.Add(dtrDetalle("IdCta"))
                                lstDetailleCuentaIDIntegra.Add(String.Format("{0}|{1}", dtrDetalle("IdCta"), dtrDetalle("ISR_Integra")))
                            End If
                        End If
                    Next

                    myEx.Clear()
                    myEx.AppendFormat("Error al validar los datos del cálculo de la determinación del ISR (paso 2). Mes {0}", i)

                    'Revisión para que se pongan las cuentas pendientes
                    adpDetalle.Fill(dtsDetalle, "ISR_Determina_Movimientos")
                    '2725 06nov2023
                    sSqlQuery.Clear()

                    '24abr2023
                    If lstDetalleCuentaID.Count > 0 Then
                        ' Filter for movements not yet covered. Example: with lists [5, 8] and
                        ' ["5|1", "8|3"] it reads "IdCta Not In (5, 8) OR (IdCta = 5 AND
                        ' ISR_Integra <> 1) OR (IdCta = 8 AND ISR_Integra <> 3)". With empty lists
                        ' the -2 placeholder lets every movement through.
                        sSqlQuery.AppendFormat("IdCta Not In ({0})", String.Join(", ", lstDetalleCuentaID.ToArray))
                        For i2 As Integer = 0 To lstDetailleCuentaIDIntegra.Count - 1
                            Dim sDato As String() = Split(CStr(lstDetailleCuentaIDIntegra(i2)), "|", -1, CompareMethod.Text)
                            sSqlQuery.AppendFormat(" OR (IdCta = {0} AND ISR_Integra <> {1})", lstDetalleCuentaID(i2), sDato(1))
                        Next
                    Else
                        sSqlQuery.AppendFormat("IdCta Not In ({0})", -2)
                    End If

                    ' Step 2 adds one new detail row for each (IdCta, ISR_Integra) pair that has
                    ' current movements but no reused row. The first movement of a pair registers
                    ' it, so later movements of the same pair are skipped here.
                    For Each dtrMovimiento As DataRow In dtsPol.Tables("Poliza_Movimiento").Select(sSqlQuery.ToString)
                        If lstDetalleCuentaID.Count = 0 OrElse Not lstDetailleCuentaIDIntegra.Contains(String.Format("{0}|{1}", dtrMovimiento("IdCta"), dtrMovimiento("ISR_Integra"))) Then

                            Dim dblImporteCalculo As Double = 0
                            Dim dblAcumuladoCalculo As Double = 0
                            lstDetalleCuentaID.Add(dtrMovimiento("IdCta"))
                            lstDetailleCuentaIDIntegra.Add(String.Format("{0}|{1}", dtrMovimiento("IdCta"), dtrMovimiento("ISR_Integra")))
                            Dim sTipoCuenta As String = dtrMovimiento("TipoCuenta")
                            Dim iIsrIntegra As Integer = dtrMovimiento("ISR_Integra")
                            'Este condicional es el cambio para la últimas modificaciones
                            If (dtrMovimiento("TipoPoliza") = "ING" Or
                                (dtrMovimiento("TipoPoliza") = "DIA" And
                                 (sTipoCuenta = "Ing" Or
                                  dtrMovimiento("ISR_Integra") = 10 Or
                                  dtrMovimiento("ISR_Integra") = 11 Or
                                  dtrMovimiento("ISR_Integra") = 12))) Then
                                dblImporteCalculo += dtrMovimiento("THaber") - dtrMovimiento("TDebe")
                            Else
                                dblImporteCalculo += dtrMovimiento("TDebe") - dtrMovimiento("THaber")
                            End If

                            ' Carries forward the previous month's values for the same account and
                            ' integration, under the same TipoDec/month rule as step 1.
                            For Each dtrMovimiento2 As DataRow In dtsDetalleAnterior.Tables("ISR_Determina_Movimientos").Select("IdCta = " & dtrMovimiento("IdCta") & " AND ISR_Integra = " & dtrMovimiento("ISR_Integra"))
                                If iIsrIntegra = -1 Or iIsrIntegra = dtrMovimiento("ISR_Integra") Then
                                    If sTipoCuenta = "-" Then sTipoCuenta = dtrMovimiento2("TipoCuenta")
                                    If iIsrIntegra = -1 Then iIsrIntegra = dtrMovimiento2("ISR_Integra")
                                    If iTipoDec = 12 OrElse iTipoDec = 2 And i Mod 2 = 0 Then dblAcumuladoCalculo += dtrMovimiento2("Importe") + dtrMovimiento2("Acumulado")
                                End If
                            Next

                            ' Adds the movements of the same account and integration under the
                            ' other policy types, each signed by the same income/expense rule as
                            ' above.
                            Dim sFiltro As String = String.Format("IdCta = {0} AND TipoPoliza <> '{1}' AND ISR_Integra = {2}",
                                                   dtrMovimiento("IdCta"),
                                                   dtrMovimiento("TipoPoliza"),
                                                   iIsrIntegra)
                            For Each dtrMovimiento2 As DataRow In dtsPol.Tables("Poliza_Movimiento").Select(sFiltro)
                                If (dtrMovimiento2("TipoPoliza") = "ING" Or
                                    (dtrMovimiento2("TipoPoliza") = "DIA" And
                                     (dtrMovimiento2("TipoCuenta") = "Ing" Or
                                      dtrMovimiento2("ISR_Integra") = 10 Or
                                      dtrMovimiento2("ISR_Integra") = 11 Or
                                      dtrMovimiento2("ISR_Integra") = 12))) Then
                                    dblImporteCalculo += dtrMovimiento2("THaber") - dtrMovimiento2("TDebe")
                                Else
                                    dblImporteCalculo += dtrMovimiento2("TDebe") - dtrMovimiento2("THaber")
                                End If
                            Next

                            Dim cmbCmdBDetPoliza As New OleDbCommandBuilder(adpDetalle)
                            Dim drwDetPolizaDet As DataRow = dtsDetalle.Tables("ISR_Determina_Movimientos").NewRow
                            drwDetPolizaDet.BeginEdit()
                            drwDetPolizaDet("IdDeclara") = drw("IdDeclara")
                            drwDetPolizaDet("IdCta") = dtrMovimiento("IdCta")
                            drwDetPolizaDet("TipoCuenta") = sTipoCuenta
                            drwDetPolizaDet("ISR_Integra") = iIsrIntegra
                            drwDetPolizaDet("Acumulado") = dblAcumuladoCalculo
                            drwDetPolizaDet("Importe") = dblImporteCalculo

                            drwDetPolizaDet.EndEdit()
                            dtsDetalle.Tables("ISR_Determina_Movimientos").Rows.Add(drwDetPolizaDet)
                            adpDetalle.Update(dtsDetalle, "ISR_Determina_Movimientos")
                            dtsDetalle.AcceptChanges()

                            ' Refilling after each insert merges the rows as the database now
                            ' holds them.
                            adpDetalle.Fill(dtsDetalle, "ISR_Determina_Movimientos")
                        End If
                    Next

                    myEx.Clear()
                    myEx.AppendFormat("Error al validar los datos del cálculo de la determinación del ISR (paso 3). Mes {0}", i)

                    adpDetalle.Fill(dtsDetalle, "ISR_Determina_Declara")
                    '2725 06nov2023
                    sSqlQuery.Clear()
                    '24abr2023
                    If lstDetalleCuentaID.Count > 0 Then
                        sSqlQuery.AppendFormat("IdCta Not In ({0})", String.Join(", ", lstDetalleCuentaID.ToArray))
                        For i2 As Integer = 0 To lstDetailleCuentaIDIntegra.Count - 1
                            Dim sDato As String() = Split(CStr(lstDetailleCuentaIDIntegra(i2)), "|", -1, CompareMethod.Text)
                            sSqlQuery.AppendFormat(" OR (IdCta = {0} AND ISR_Integra <> {1})", lstDetalleCuentaID(i2), sDato(1))
                        Next
                    Else
                        sSqlQuery.AppendFormat("IdCta Not In ({0})", -2)
                    End If

                    ' Step 3 handles pairs that appear only in the previous month. Their Importe +
                    ' Acumulado becomes this month's Acumulado with Importe 0, and this
                    ' carry-forward does not depend on TipoDec or the month.
                    For Each dtrMovimiento As DataRow In dtsDetalleAnterior.Tables("ISR_Determina_Movimientos").Select(sSqlQuery.ToString)
                        If lstDetalleCuentaID.Count = 0 OrElse Not lstDetailleCuentaIDIntegra.Contains(String.Format("{0}|{1}", dtrMovimiento("IdCta"), dtrMovimiento("ISR_Integra"))) Then

                            Dim dblImporteCalculo As Double = 0
                            Dim dblAcumuladoCalculo As Double = 0
                            lstDetalleCuentaID.Add(dtrMovimiento("IdCta"))
                            lstDetailleCuentaIDIntegra.Add(String.Format("{0}|{1}", dtrMovimiento("IdCta"), dtrMovimiento("ISR_Integra")))
                            Dim sTipoCuenta As String = dtrMovimiento("TipoCuenta")
                            Dim iIsrIntegra As Integer = dtrMovimiento("ISR_Integra")
                            If iIsrIntegra = 0 Then
                                'Se cambio el comportmiento a Cero 24abr2023
                                iIsrIntegra = 0
                            End If
                            ' Example: a prior row with Importe 200 and Acumulado 800 is carried
                            ' as Acumulado 1000 and Importe 0.
                            dblAcumuladoCalculo += dtrMovimiento("Importe") + dtrMovimiento("Acumulado")

                            Dim cmbCmdBDetPoliza As New OleDbCommandBuilder(adpDetalle)
                            Dim drwDetPolizaDet As DataRow = dtsDetalle.Tables("ISR_Determina_Movimientos").NewRow
                            drwDetPolizaDet.BeginEdit()
                            drwDetPolizaDet("IdDeclara") = drw("IdDeclara")
                            drwDetPolizaDet("IdCta") = dtrMovimiento("IdCta")
                            drwDetPolizaDet("TipoCuenta") = sTipoCuenta
                            drwDetPolizaDet("ISR_Integra") = iIsrIntegra
                            drwDetPolizaDet("Acumulado") = dblAcumuladoCalculo
                            drwDetPolizaDet("Importe") = dblImporteCalculo

                            drwDetPolizaDet.EndEdit()
                            dtsDetalle.Tables("ISR_Determina_Movimientos").Rows.Add(drwDetPolizaDet)
                            adpDetalle.Update(dtsDetalle, "ISR_Determina_Movimientos")
                            dtsDetalle.AcceptChanges()
                            adpDetalle.Fill(dtsDetalle, "ISR_Determina_Movimientos")

                        End If
                    Next

                    myEx.Clear()
                    myEx.AppendFormat("Error al validar los datos del cálculo de la determinación del ISR (paso 4). Mes {0}", i)

                    sSqlQuery.Clear()
                    ' Step 4 deletes the reset rows that no step reclaimed, which are the ones
                    ' still marked with TipoCuenta '-'.
                    sSqlQuery.AppendFormat("DELETE * FROM ISR_Determina_Movimientos WHERE (TipoCuenta = '-' AND IdDeclara = {0})", drw("IdDeclara"))
                    cmdQuery = New OleDbCommand(sSqlQuery.ToString, cnnEMA)
                    '5abr2023
                    cmdQuery.ExecuteNonQuery()

                    dtsDetalle.Dispose()
                    adpDetalle.Dispose()
                    dtsDetalle = Nothing
                    adpDetalle = Nothing
                    dtsDetalleAnterior.Dispose()
                    adpDetalleAnterior.Dispose()
                    dtsDetalleAnterior = Nothing
                    adpDetalleAnterior = Nothing

                    myEx.Clear()
                    myEx.AppendFormat("Error al guardar los datos del cálculo de la determinación del ISR. Mes {0}", i)

                    Dim cmbCmdBDeclara As New OleDbCommandBuilder(adpQuery)
                    drw.BeginEdit()

                    'no hay calculo real del ISR se guarda un valor cero para que no
                    'encuentre diferencias
                    drw("ISR") = 0

                    ' The new check sums are stored so that a later call with unchanged movements
                    ' finds matching values and skips recalculating this month.
                    drw("ISR_VerifID") = dblISR_VerifID
                    drw("ISR_VerifAct") = dblISR_VerifAct
                    drw("ISR_VerifAcum") = dblAcumuladoAnterior
                    drw("ISR_VerifIntegra") = dblISR_VerifIntegra
                    drw.EndEdit()
                    adpQuery.Update(dtsQuery, "ISR_Determina_Declara")
                    dtsQuery.AcceptChanges()
                    adpQuery.Fill(dtsQuery, "ISR_Determina_Declara")
                End If

                ' Runs whether or not the month was recalculated, so later months always compare
                ' against the full running total and read this month's details as their previous
                ' month.
                dblAcumuladoAnterior += dblISR_VerifAct
                lngIdAnterior = drw("IdDeclara")
            Next

            ' The status texts are cleared only on success; after an error they still show the
            ' last stage reached.
            frmAP_Menu.ts1.Text = ""
            frmAP_Menu.ts2.Text = ""
        Catch ex As Exception
            ' The exception text is appended to the stage message, so the box shows both the step
            ' and month and the underlying error.
            myEx.AppendLine("")
            myEx.Append("Error: " & ex.Message)
            MsgBox(myEx.ToString, MsgBoxStyle.Critical, "Determinación del ISR")
            Return True
        End Try

        ' Reached only after every month up to iMesMax was processed.
        Return False

    End Function

End Module

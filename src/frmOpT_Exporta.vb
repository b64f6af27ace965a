' Builds and edits a third-party operations export for a chosen period, then writes it as a
' pipe-delimited ASCII text file. The period comes either from a month date picker or from a combo
' of period codes, and that choice is saved on close. The upper grid lists the accumulated
' operations to export. The lower grid lists smaller rows whose Individual flag the user can
' toggle and save back through an OleDb adapter. Loading goes through subCargarDatos, which
' callers treat as failed when it returns True. Other forms call subActualiza to mark the data
' stale, and the reload waits until the form, a grid or the date picker next receives focus.
Imports System.Data.OleDb
Public Class frmOpT_Exporta

    ''' <summary>
    ''' Set when the initial load fails; frm_VisibleChanged then closes the form once it is shown
    ''' instead of closing it inside Load.
    ''' </summary>
    Private boCerrarForm As Boolean
    ''' <summary>
    ''' Starts True so selection and value events raised while the controls are being filled are
    ''' ignored; frm_Load clears it only after a successful load.
    ''' </summary>
    Private boEnProceso As Boolean = True
    ''' <summary>
    ''' Month (1–12) taken from dtPeriodo; used as the period when the combo mode is off and as the
    ''' month in the output file name.
    ''' </summary>
    Private iPeriodo As Integer = 0
    ''' <summary>
    ''' Stale-data flag raised by subActualiza; focus and selection handlers reload when it is set.
    ''' </summary>
    Private boPendiente As Boolean = False
    ''' <summary>
    ''' True shows cbPeriodo (period codes) and False shows dtPeriodo (single month); stored as
    ''' "S"/"N" under "OpT_LPer" when the form closes.
    ''' </summary>
    Private boCB_Periodo As Boolean = False
    ''' <summary>
    ''' Selected combo period code: 1–12 is one month, 21–32 is two months, 41–52 is three months
    ''' and 61–72 is six months, each starting at code minus 20, 40 or 60; any other value covers
    ''' all months.
    ''' </summary>
    Private iCB_Periodo As Integer = 0
    ''' <summary>
    ''' Unsaved changes to the Individual column of grdOpTMenores; drives the Save/Undo buttons and
    ''' the prompt before changing period.
    ''' </summary>
    Private boModifiado As Boolean
    ''' <summary>
    ''' Only rows with ImporteSIVA below this amount are loaded for saving in subGuardarMenores.
    ''' </summary>
    Private dImporteMax As Double = 50000
    Private boAutoCargar_CtasInd As Boolean = True
    ''' <summary>
    ''' Minimum share of the total that must come from individually reported accounts; below it the
    ''' export asks for confirmation.
    ''' </summary>
    Private dOpTA_PPG As Double = 0.9

    ''' <summary>
    ''' Highlights the caption label of the focused combo, found by name: "cbPeriodo" becomes
    ''' "lbPeriodo", and a trailing 1 or 2 is dropped so numbered combos share one label.
    ''' </summary>
    Private Sub cb_GotFocus(sender As Object, e As System.EventArgs) Handles cbPeriodo.GotFocus
        Dim cb As ComboBox = sender
        Dim sNomControl As String = "lb" & Mid(cb.Name, 3)
        If Mid(sNomControl, sNomControl.Length) = "1" Or Mid(sNomControl, sNomControl.Length) = "2" Then
            sNomControl = Mid(sNomControl, 1, sNomControl.Length - 1)
        End If
        Dim lb As Label = CType(cb.Parent.Controls(sNomControl), Label)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Enter moves to the next control and Shift+Enter to the previous one; the key press is
    ''' suppressed so the combo does not also process it.
    ''' </summary>
    Private Sub cb_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cbPeriodo.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim reverse As Boolean
            reverse = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) And e.Modifiers = Keys.Shift
            SelectNextControl(CType(ActiveControl, ComboBox), Not reverse, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub cb_LostFocus(sender As Object, e As System.EventArgs) Handles cbPeriodo.LostFocus
        Dim cb As ComboBox = sender
        Dim sNomControl As String = "lb" & Mid(cb.Name, 3)
        If Mid(sNomControl, sNomControl.Length) = "1" Or Mid(sNomControl, sNomControl.Length) = "2" Then
            sNomControl = Mid(sNomControl, 1, sNomControl.Length - 1)
        End If
        Dim lb As Label = CType(cb.Parent.Controls(sNomControl), Label)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' When the period code changes, first offers to save pending Individual edits, then reloads.
    ''' boEnProceso is raised so that setting SelectedValue back does not re-enter this handler.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbPeriodo.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        Dim cb As ComboBox = sender
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub
        Dim iIdx As Integer = cb.SelectedIndex
        If iIdx < 0 Then Exit Sub
        boEnProceso = True
        If cb.Name = cbPeriodo.Name Then
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                If boModifiado Then
                    ' Answering No discards the pending edits, because the reload below rebuilds
                    ' the grids.
                    If MsgBox("Existen modificaciones realizadas en las cuentas a enviar de manera individual, ¿ Desea guardar las modificaciones realizadas ?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                        ' subGuardarMenores returns True on failure; the combo then goes back to
                        ' the previous code and no reload happens.
                        If subGuardarMenores() Then
                            cbPeriodo.SelectedValue = iCB_Periodo
                            boEnProceso = False
                            Exit Sub
                        Else
                            boModifiado = False
                        End If
                    End If
                End If
                iCB_Periodo = cbPeriodo.SelectedValue
                subCargarDatos(False)
            End If
        End If
        boEnProceso = False
    End Sub


    Private Sub chkMostrarDatosMenores_CheckedChanged(sender As Object, e As EventArgs) Handles chkMostrarDatosMenores.CheckedChanged
        subCambioTamanio()
    End Sub

    ''' <summary>
    ''' Toggles between the date picker and the combo. It reloads only when the two stored periods
    ''' differ; for example, month 3 and code 3 select the same data, so no reload happens.
    ''' </summary>
    Private Sub cmdCambioFecha_Click(sender As Object, e As System.EventArgs) Handles cmdCambioFecha.Click
        boCB_Periodo = Not boCB_Periodo
        If iPeriodo <> iCB_Periodo Then
            subCargarDatos(False)
        End If
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Drops the unsaved Individual edits by reloading from the database.
    ''' </summary>
    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        boModifiado = False
        subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Builds one 24-field line per verified Individual row of the selected period, validates the
    ''' provider data, checks the global share, and then writes the lines to a user-chosen file. Any
    ''' runtime error jumps to L0 and is reported with its number.
    ''' </summary>
    Private Sub cmdEnvioSAT_Click(sender As Object, e As System.EventArgs) Handles cmdEnvioSAT.Click

        On Error GoTo L0
        Dim iCtasCuantos As Integer = grdOpT.Rows.Count
        If iCtasCuantos = 0 Then
            MsgBox("No existe nada a exportar", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        Dim sSQL As String = ""
        Dim iMesIni As Long
        ' ***** Periodo 
        If boCB_Periodo Then
            Select Case iCB_Periodo
                Case 1 To 12
                    sSQL = "SAT_Operaciones_Terceros_Acum.Mes = " & iCB_Periodo & " AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.Individual = -1"
                Case 21 To 32
                    iMesIni = iCB_Periodo - 20
                    sSQL = "(SAT_Operaciones_Terceros_Acum.Mes = " & iMesIni & " OR SAT_Operaciones_Terceros_Acum.Mes = " & iMesIni + 1 & ") AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.Individual = -1"
                Case 41 To 52
                    iMesIni = iCB_Periodo - 40
                    sSQL = "(SAT_Operaciones_Terceros_Acum.Mes >= " & iMesIni & " AND SAT_Operaciones_Terceros_Acum.Mes <= " & iMesIni + 2 & ") AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.Individual = -1"
                Case 61 To 72
                    iMesIni = iCB_Periodo - 60
                    sSQL = "(SAT_Operaciones_Terceros_Acum.Mes >= " & iMesIni & " AND SAT_Operaciones_Terceros_Acum.Mes <= " & iMesIni + 5 & ") AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.Individual = -1"
                Case Else
                    sSQL = "SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.Individual = -1"
            End Select
        Else
            sSQL = "SAT_Operaciones_Terceros_Acum.Mes = " & iPeriodo & " AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.Individual = -1"
        End If

        ' ***** Prov_IVA 
        Dim ds_Temp As New DataSet
        Dim dOpTSIVA As Double = 0
        Dim dOpTGlobal As Double = 0
        Dim sMsg As String = ""

        ' Sized from the grid row count as a first guess; it is grown below if the query returns
        ' more rows and trimmed after the loop.
        Dim sDIOT(0 To iCtasCuantos - 1) As String
        Dim iCtas As Integer = 0
        Dim sTipoProv As String = ""

        ' A True result means the query failed, so the export stops silently.
        If pfrSAT_OpTerceros_Exporta3_DataSet(ds_Temp, sSQL) Then Exit Sub
        Dim r_Prov_IVA As DataRow
        For Each r_Prov_IVA In ds_Temp.Tables("SAT_Operaciones_Terceros_Acum").Rows
            ' 24 pipes split into 25 elements (0–24). Element 0 stays empty and is removed after
            ' the Join by Mid(...,2), leaving exactly 24 pipe-separated fields.
            sSQL = StrDup(24, "|")
            Dim sDIOT_Detalle() As String = Split(sSQL, "|", -1, CompareMethod.Text)
            sDIOT_Detalle(1) = "00"
            sDIOT_Detalle(2) = "00"
            sDIOT_Detalle(3) = ""
            sTipoProv = "PG"
            '         + ******* Gastos Generales / Prestacion de servicios, Adquisicion y arrendamiento
            If r_Prov_IVA("IdCta") = (-1) OrElse r_Prov_IVA("IdCta") = (-2) OrElse r_Prov_IVA("IdCta") = (-3) OrElse r_Prov_IVA("IdCta") = (-4) Then
                sDIOT_Detalle(1) = "15"
                ' Only grouped rows add to dOpTGlobal, while dOpTSIVA adds every row; the two feed
                ' the share check after the loop.
                dOpTGlobal = dOpTGlobal + r_Prov_IVA("TImporteSIVA")
                If r_Prov_IVA("IdCta") = (-1) Then
                    sDIOT_Detalle(2) = "03"
                ElseIf r_Prov_IVA("IdCta") = (-2) Then
                    sDIOT_Detalle(2) = "06"
                ElseIf r_Prov_IVA("IdCta") = (-3) Then
                    sDIOT_Detalle(2) = "29"
                ElseIf r_Prov_IVA("IdCta") = (-4) Then
                    sDIOT_Detalle(2) = "85"
                End If
            Else
                ' Checks run in order: a missing or invalid provider type is reported before the
                ' operation type, so each account gets at most one of these two messages. Only a
                ' foreign provider can add several messages.
                If IsDBNull(r_Prov_IVA("IdTipoProv")) OrElse (r_Prov_IVA("IdTipoProv") <> "PN" And r_Prov_IVA("IdTipoProv") <> "PE") Then
                    sMsg = sMsg & IIf(sMsg <> "", vbCrLf, "") & "La cuenta " & r_Prov_IVA("NomCta") & " no tiene especificado el campo de Tipo de Proveedor"
                ElseIf IsDBNull(r_Prov_IVA("IdTipoOp")) OrElse (r_Prov_IVA("IdTipoOp") <> "03" And r_Prov_IVA("IdTipoOp") <> "06" And r_Prov_IVA("IdTipoOp") <> "29" And r_Prov_IVA("IdTipoOp") <> "85") Then
                    sMsg = sMsg & IIf(sMsg <> "", vbCrLf, "") & "La cuenta " & r_Prov_IVA("NomCta") & " no tiene especificado el campo de Tipo de Operción con Terceros"
                ElseIf r_Prov_IVA("IdTipoProv") = "PE" Then
                    '      + ******* Prov Ext / Prestacion de servicios, Adquisicion y arrendamiento
                    sDIOT_Detalle(1) = "05"
                    sDIOT_Detalle(2) = r_Prov_IVA("IdTipoOp")
                    ' The RFC is optional for foreign providers and is kept as stored, with
                    ' hyphens.
                    If Not IsDBNull(r_Prov_IVA("RFC")) AndAlso r_Prov_IVA("RFC") <> "" AndAlso r_Prov_IVA("RFC") <> "-" Then
                        sDIOT_Detalle(3) = r_Prov_IVA("RFC")
                    End If
                    ' "-" and "" are treated as empty in the same way as DBNull.
                    If (IsDBNull(r_Prov_IVA("IdFiscal")) OrElse r_Prov_IVA("IdFiscal") = "-") OrElse r_Prov_IVA("IdFiscal") = "" Then
                        sMsg = sMsg & IIf(sMsg <> "", vbCrLf, "") & "La cuenta " & r_Prov_IVA("NomCta") & " no tiene especificado el campo de Número de Id Fiscal para Proveedores extranjeros"
                    Else
                        sDIOT_Detalle(4) = r_Prov_IVA("IdFiscal")
                    End If
                    ' The name is trimmed and cut to its first 50 characters.
                    sDIOT_Detalle(5) = Mid(Trim(r_Prov_IVA("NomCta")), 1, 50)
                    If (IsDBNull(r_Prov_IVA("Pais_IVA")) OrElse r_Prov_IVA("Pais_IVA") = "-") OrElse r_Prov_IVA("Pais_IVA") = "" Then
                        sMsg = sMsg & IIf(sMsg <> "", vbCrLf, "") & "La cuenta " & r_Prov_IVA("NomCta") & " no tiene especificado el campo de Pais del Proveedor extranjero"
                    Else
                        sDIOT_Detalle(6) = r_Prov_IVA("Pais_IVA")
                    End If
                    If IsDBNull(r_Prov_IVA("Pais")) Then
                        sMsg = sMsg & IIf(sMsg <> "", vbCrLf, "") & "La cuenta " & r_Prov_IVA("NomCta") & " no tiene especificado el campo de Nacionalidad del Proveedor extranjero"
                    Else
                        sDIOT_Detalle(7) = r_Prov_IVA("Pais")
                    End If
                    sTipoProv = "PE"
                    '               + ******* Prov Nal / Prestacion de servicios, Adquisicion y arrendamiento
                Else
                    ' National provider: the RFC is required, and hyphens are stripped by
                    ' CS_QuitarGuiones.
                    sDIOT_Detalle(1) = "04"
                    sDIOT_Detalle(2) = r_Prov_IVA("IdTipoOp")
                    If Not IsDBNull(r_Prov_IVA("RFC")) AndAlso r_Prov_IVA("RFC") <> "" AndAlso r_Prov_IVA("RFC") <> "-" Then
                        sDIOT_Detalle(3) = CS_QuitarGuiones(r_Prov_IVA("RFC"))
                    Else
                        sMsg = sMsg & IIf(sMsg <> "", vbCrLf, "") & "La cuenta " & r_Prov_IVA("NomCta") & " no tiene especificado el campo de RFC"
                    End If
                    sTipoProv = "PN"
                End If
            End If

            ' Operation code "29" is written as "85", whether it came from IdCta -3 or from the
            ' account's IdTipoOp.
            If sDIOT_Detalle(2) = "29" Then
                sDIOT_Detalle(2) = "85"
            End If
            '      + ******* MOVIMIENTOS DOM Y/O NAL
            sDIOT_Detalle(8) = Format(r_Prov_IVA("TIVA_16_Importe"), StrDup(1, "0"))                    ' T IVA 16 IMPORTE
            sDIOT_Detalle(9) = ""                                                                       ' TIVA 16 IMPORTE No Desc DE DEVOLUCIONES, DESCUENTOS O BONIFICACIONES
            sDIOT_Detalle(10) = Format(r_Prov_IVA("TIVA16_NoDeducible"), StrDup(1, "0"))                ' TIVA 16 NO ACRED
            sDIOT_Detalle(11) = ""                                                                      ' TIVA 16 IMPORTE DE RETENCIONES DE IVA SUFRIDAS
            sDIOT_Detalle(12) = ""                                                                      ' TIVA 16 IMPORTE DEL IVA PAGADO PERO NO ACREDITABLE
            ' The 8% rate fields are filled only for exercise years from 2019 on; earlier years
            ' leave them blank between pipes.
            If modDef.AP_Ejercicio >= 2019 Then
                sDIOT_Detalle(13) = Format(r_Prov_IVA("TIVA_8_Importe"), StrDup(1, "0"))                ' TIVA 8 IMPORTE
                sDIOT_Detalle(14) = ""                                                                  ' TIVA 8 IMPORTE No Desc DE DEVOLUCIONES, DESCUENTOS O BONIFICACIONES
                sDIOT_Detalle(15) = Format(r_Prov_IVA("TIVA8_NoDeducible"), StrDup(1, "0"))             ' TIVA 8 NO ACRED
            Else
                sDIOT_Detalle(13) = ""                                                                  ' TIVA 8 IMPORTE
                sDIOT_Detalle(14) = ""                                                                  ' TIVA 8 IMPORTE No Desc DE DEVOLUCIONES, DESCUENTOS O BONIFICACIONES
                sDIOT_Detalle(15) = ""                                                                  ' TIVA 8 NO ACRED
            End If
            '      + ******* MOVIMIENTOS IMPORTACIONES
            If sTipoProv = "PE" OrElse (sTipoProv = "PG" And (r_Prov_IVA("TIVA_16_Importacion") > 0 Or r_Prov_IVA("TIVA_NoDeducible_Importacion") Or r_Prov_IVA("TIVA_Exento_Importacion"))) Then
                sDIOT_Detalle(16) = Format(r_Prov_IVA("TIVA_16_Importacion"), StrDup(1, "0"))           ' IVA 16 (IMPORTACIÓN) A LA TARIFA GENERAL (16%)
                sDIOT_Detalle(17) = Format(r_Prov_IVA("TIVA_NoDeducible_Importacion"), StrDup(1, "0"))  ' IVA 16 (IMPORTACIÓN)  DE ESTE IVA CORRESPONDIÓ A DEVOLUCIONES, DESCUENTOS Y BONIFICACIONES
                sDIOT_Detalle(18) = Format(r_Prov_IVA("TIVA_Exento_Importacion"), StrDup(1, "0"))       ' IVA (IMPORTACIÓN) ACTIVIDADES POR LAS QUE NO SE PAGÓ IVA (EXENTOS)
            End If
            '      + ******* ACTIVIDADES POR LAS QUE NO SE PAGÓ IVA (EXENTOS)
            sDIOT_Detalle(19) = ""                                                                      ' IVA TASA PARCIAL DEL 11% (FRONTERA)
            sDIOT_Detalle(20) = ""                                                                      ' IVA A OTRAS TASAS 
            sDIOT_Detalle(21) = Format(r_Prov_IVA("TIVA_0_Importe"), StrDup(1, "0"))                    ' A la Tasa del 0% (CERO)
            sDIOT_Detalle(22) = Format(r_Prov_IVA("TIVA_Exento_Importe"), StrDup(1, "0"))               ' ACTIVIDADES POR LAS QUE NO SE PAGÓ IVA (Exento)
            '      + ******* PAGOS E IVA RETENIDO
            sDIOT_Detalle(23) = Format(r_Prov_IVA("TIVA_Retenido"), StrDup(1, "0"))         ' IVA RETENIDO POR EL CONTRIBUYENTE
            sDIOT_Detalle(24) = "0"                                                                     ' DEVOLUCIONES DESCUENTOS Y BONIFICACIONES DE IVA
            sSQL = Join(sDIOT_Detalle, "|")
            sSQL = Mid(sSQL, 2)

            ' Grows the array when the data set has more rows than the grid had.
            If iCtas >= sDIOT.Length Then ReDim Preserve sDIOT(iCtas)
            sDIOT(iCtas) = sSQL

            dOpTSIVA = dOpTSIVA + r_Prov_IVA("TImporteSIVA")
            iCtas = iCtas + 1
        Next

        ' Trims unused slots so the Join below adds no trailing blank lines.
        If Not iCtas = sDIOT.Length Then ReDim Preserve sDIOT(0 To iCtas - 1)

        ' Any validation message cancels the export before a file is chosen, listing every problem
        ' in one box.
        If sMsg <> "" Then
            MsgBox(sMsg, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' ***** Verificar el acumulado de las operaciones con Proveedores globales
        If ((dOpTSIVA - dOpTGlobal) / dOpTSIVA) < dOpTA_PPG Then
            sSQL = "El acumulado de las Operaciones con Terceros no especificadas de manera individual supera el " & pffNum(1 - dOpTA_PPG, "%2E", 0) & " del total de la Operaciones con Terceros" & vbCrLf & "¿ Desea continuar con el envío de datos a la DIOT ?"
            If MsgBox(sSQL, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, Me.Text) <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        ' ***** Archivo de salida
        Dim sNomArch As String = pfrEM_Campo("RFC")
        sNomArch = CS_QuitarGuiones(sNomArch)
        If sNomArch = "" Then sNomArch = "XXXX"
        sNomArch = sNomArch & "_" & modDef.AP_Ejercicio & "_" & Format(iPeriodo, "00") & ".TXT"

        Dim fd As New SaveFileDialog
        fd.Title = "Generación de archivo para " & cmdEnvioSAT.Text
        fd.DefaultExt = "txt"
        fd.Filter = "Archivos de texto|*.txt"
        fd.FileName = sNomArch
        fd.CheckFileExists = False
        fd.CheckPathExists = False

        Dim sPath As String = ""
        ' The starting folder is read under the "Ubic_DIOT" key. After the dialog, the chosen
        ' file's folder is passed back under the same key with True.
        pfaUbic("Ubic_DIOT", sPath, False)
        pfwPath_DirVerif(sPath)
        fd.InitialDirectory = sPath

        If Not fd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        sNomArch = fd.FileName

        ' **** Eliminar el archivo
        If My.Computer.FileSystem.FileExists(sNomArch) Then
            My.Computer.FileSystem.DeleteFile(sNomArch)
            If My.Computer.FileSystem.FileExists(sNomArch) Then
                MsgBox("El archivo ya existe, debe de eliminar el archivo existente antes de crear un nuevo archivo para la DIOT", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If
        End If

        sPath = pfwPath_Dir(sNomArch)
        pfaUbic("Ubic_DIOT", sPath, True)
        pfwPath_DirVerif(sPath)

        ' ********** Imprimir la DIOT
        sSQL = Join(sDIOT, vbCrLf)
        sSQL = CS_QuitarAcentos(sSQL)
        sSQL = Replace(sSQL, "Ñ", "N")
        sSQL = Replace(sSQL, "ñ", "n")
        sSQL = Replace(sSQL, "(", "")
        sSQL = Replace(sSQL, ")", "")

        My.Computer.FileSystem.WriteAllText(sNomArch, sSQL, False, System.Text.Encoding.ASCII)

        If MsgBox("El " & cmdEnvioSAT.Text & " se ha realizado con éxito." & vbCrLf & "¿ Desea abrir el archivo para verificarlo ?", MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
            pfw_Archivo_Abrir(sNomArch)
        End If

        Exit Sub

L0:
        MsgBox("Error al generar el archivo para envío de la información de la DIOT" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)

        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Exports the upper grid to Excel with the form title and the active period selector's text as
    ''' subtitles.
    ''' </summary>
    Private Sub cmdExpExcel_Click(sender As System.Object, e As System.EventArgs) Handles cmdExpExcel.Click
        Dim sSubTitulo As String = lbPeriodo.Text & " " & IIf(boCB_Periodo, cbPeriodo.Text, dtPeriodo.Text)
        Dim sSubTitulos() As String = {Me.Text, sSubTitulo}
        pfcEX_Excel(sSubTitulos, grdOpT, New String() {}, 0, "", False, True, False)
    End Sub

    ''' <summary>
    ''' If the Individual cell is current, moving one column left ends its edit so the checkbox
    ''' value is committed before saving.
    ''' </summary>
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        If Not boModifiado Then Exit Sub
        If grdOpTMenores.Columns("Individual").Index = grdOpTMenores.CurrentCell.ColumnIndex Then
            grdOpTMenores.CurrentCell = grdOpTMenores(grdOpTMenores.CurrentCell.ColumnIndex - 1, grdOpTMenores.CurrentCell.RowIndex)
        End If
        subGuardarMenores()
    End Sub

    ''' <summary>
    ''' The four navigation handlers keep the current column, change only the row, and then refresh
    ''' the button states.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Anterior.Click
        If grdOpT.Rows.Count < 1 Then Exit Sub
        Dim iColActual As Integer = grdOpT.CurrentCell.ColumnIndex
        Dim iRowActual As Integer = grdOpT.CurrentCell.RowIndex
        If iRowActual = 0 Then Exit Sub
        iRowActual = iRowActual - 1
        grdOpT.CurrentCell = grdOpT(iColActual, iRowActual)
        subVerificarEstado()
    End Sub

    Private Sub cmdMov_Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Primero.Click
        If grdOpT.Rows.Count < 1 Then Exit Sub
        Dim iColActual As Integer = grdOpT.CurrentCell.ColumnIndex
        Dim iRowActual As Integer = grdOpT.CurrentCell.RowIndex
        If iRowActual = 0 Then Exit Sub
        grdOpT.CurrentCell = grdOpT(iColActual, 0)
        subVerificarEstado()
    End Sub

    Private Sub cmdMov_Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Siguiente.Click
        If grdOpT.Rows.Count < 1 Then Exit Sub
        Dim iColActual As Integer = grdOpT.CurrentCell.ColumnIndex
        Dim iRowActual As Integer = grdOpT.CurrentCell.RowIndex
        If iRowActual = grdOpT.Rows.Count - 1 Then Exit Sub
        iRowActual = iRowActual + 1
        grdOpT.CurrentCell = grdOpT(iColActual, iRowActual)
        subVerificarEstado()
    End Sub

    Private Sub cmdMov_Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Ultimo.Click
        If grdOpT.Rows.Count < 1 Then Exit Sub
        Dim iColActual As Integer = grdOpT.CurrentCell.ColumnIndex
        Dim iRowActual As Integer = grdOpT.CurrentCell.RowIndex
        If iRowActual = grdOpT.Rows.Count - 1 Then Exit Sub
        iRowActual = grdOpT.Rows.Count - 1
        grdOpT.CurrentCell = grdOpT(iColActual, iRowActual)
        subVerificarEstado()
    End Sub

    Private Sub cmdPDF_Click(sender As System.Object, e As System.EventArgs) Handles cmdPDF.Click
        subCargarDatos(False)
    End Sub

    Private Sub cmdSalir_Click(sender As System.Object, e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reloads stale data on focus, then highlights the label derived from the picker name
    ''' ("dtPeriodo" becomes "lbPeriodo").
    ''' </summary>
    Private Sub dtPeriodo_GotFocus(sender As Object, e As System.EventArgs) Handles dtPeriodo.GotFocus
        If boPendiente Then
            subCargarDatos(False)
        End If
        Dim dt As DateTimePicker = sender
        Dim sNomControl As String = "lb" & Mid(dt.Name, 3)
        Dim lb As Label = CType(dt.Parent.Controls(sNomControl), Label)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub dtPeriodo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dtPeriodo.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim reverse As Boolean
            reverse = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) And e.Modifiers = Keys.Shift
            SelectNextControl(CType(ActiveControl, DateTimePicker), Not reverse, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub dtPeriodo_LostFocus(sender As Object, e As System.EventArgs) Handles dtPeriodo.LostFocus
        Dim dt As DateTimePicker = sender
        Dim sNomControl As String = "lb" & Mid(dt.Name, 3)
        Dim lb As Label = CType(dt.Parent.Controls(sNomControl), Label)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Only a change of month matters, so moving the day within the same month does nothing. A
    ''' failed save puts the picker back on day 1 of the previous month; that raises this event
    ''' again, but the month then equals iPeriodo, so no reload happens.
    ''' </summary>
    Private Sub dtSelect_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtPeriodo.ValueChanged
        If boEnProceso Then Exit Sub
        If dtPeriodo.Value.Month <> iPeriodo Then
            If boModifiado Then
                If MsgBox("Existen modificaciones realizadas en las cuentas a enviar de manera individual, ¿ Desea guardar las modificaciones realizadas ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, Me.Text) = MsgBoxResult.Yes Then
                    If subGuardarMenores() Then
                        dtPeriodo.Value = DateSerial(modDef.AP_Ejercicio, iPeriodo, 1)
                        Exit Sub
                    Else
                        boModifiado = False
                    End If
                End If
            End If
            iPeriodo = dtPeriodo.Value.Month
            subCargarDatos(False)
        End If
    End Sub


    ''' <summary>
    ''' Unchecks the menu entry that tracks this open form and stores the period mode for the next
    ''' session.
    ''' </summary>
    Private Sub frm_Close(sender As Object, e As System.EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_OpT_Exporta.Checked = False
        pfrEM_Config_Guardar("OpT_LPer", IIf(boCB_Periodo, "S", "N"))
    End Sub

    Private Sub frm_GotFocus(sender As Object, e As System.EventArgs) Handles Me.GotFocus
        If boPendiente Then
            subCargarDatos(False)
        End If
    End Sub

    ''' <summary>
    ''' The first load is done with True. On failure the form is flagged to close; otherwise it is
    ''' sized to 85% of the menu form's height and 98% of its width at the top-left, and events are
    ''' enabled.
    ''' </summary>
    Private Sub frm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        boEnProceso = True
        boCerrarForm = False
        If subCargarDatos(True) Then
            boCerrarForm = True
        Else
            frmAP_Menu.tsmi_OpT_Exporta.Checked = True
            Dim iAltoParent As Long = frmAP_Menu.Height
            Dim iAnchoParent As Long = frmAP_Menu.Width
            Me.Height = iAltoParent * 0.85
            Me.Width = iAnchoParent * 0.98

            Me.Top = 0
            Me.Left = 0
            boEnProceso = False
        End If
    End Sub

    Private Sub frm_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        subCambioTamanio()
    End Sub

    ''' <summary>
    ''' Closes a form whose load failed as soon as it becomes visible; otherwise re-lays out the
    ''' grids.
    ''' </summary>
    Private Sub frm_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then
            Me.Close()
        Else
            frm_Resize(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Shared by both grids; the local grdOpT is the grid that was clicked. IdCta values of zero or
    ''' below, which include the grouped rows, do not open the account consultation.
    ''' </summary>
    Private Sub grdOpT_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdOpT.CellDoubleClick, grdOpTMenores.CellDoubleClick
        Dim grdOpT As DataGridView = sender
        If grdOpT.CurrentCell Is Nothing Then Exit Sub
        If grdOpT.Rows.Count <= 0 Then Exit Sub
        Dim iIdCta As Long = grdOpT.Rows(grdOpT.CurrentRow.Index).Cells("IdCta").Value
        If iIdCta <= 0 Then Exit Sub


        ' Reuses the open consultation form if there is one; otherwise it is shown as an MDI child
        ' of the menu, and then the account is selected in it.
        Dim boEstaAbierto As Boolean = Application.OpenForms().OfType(Of Form).Contains(frmCC_Consulta)
        If boEstaAbierto Then
            frmCC_Consulta.Select()
        Else
            frmCC_Consulta.MdiParent = frmAP_Menu
            frmCC_Consulta.Show()
        End If
        frmCC_Consulta.subSelecciona(iIdCta)

    End Sub

    ''' <summary>
    ''' Grouped rows (IdCta -1 to -4) get fixed display texts and a grey generic RFC. Other rows get
    ''' a MistyRose background on fields the export would reject: RFC unless the provider is
    ''' foreign, Nombre and Operacion always, and IdFiscal and Pais only for foreign providers.
    ''' </summary>
    Private Sub grdOpT_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles grdOpT.CellFormatting
        If grdOpT.DataSource Is Nothing Then Exit Sub
        If grdOpT.Rows(e.RowIndex).Cells("IdCta").Value = (-1) OrElse grdOpT.Rows(e.RowIndex).Cells("IdCta").Value = (-2) OrElse grdOpT.Rows(e.RowIndex).Cells("IdCta").Value = (-3) OrElse grdOpT.Rows(e.RowIndex).Cells("IdCta").Value = (-4) Then
            Select Case e.ColumnIndex
                Case grdOpT.Columns("NomCta").Index
                    e.Value = "Acumulado de Terceros"
                Case grdOpT.Columns("RFC").Index
                    e.Value = "XXX010101000"
                    e.CellStyle.BackColor = Color.LightGray
                Case grdOpT.Columns("Nombre").Index
                    e.Value = "Proveedor global"
                Case grdOpT.Columns("Operacion").Index
                    Select Case grdOpT.Rows(e.RowIndex).Cells("IdCta").Value
                        Case (-1)
                            e.Value = "Prestación de Servicios Profesionales"
                        Case (-2)
                            e.Value = "Arrendamiento  de Inmuebles"
                        Case (-3)
                            e.Value = "Adquisición de otros bienes intangibles"
                        Case (-4)
                            e.Value = "Otros"
                    End Select
            End Select
        Else
            Select Case e.ColumnIndex
                Case grdOpT.Columns("RFC").Index
                    If (IsDBNull(e.Value) OrElse e.Value = "-") AndAlso (IsDBNull(grdOpT.Rows(e.RowIndex).Cells("IdTipoProv").Value) OrElse grdOpT.Rows(e.RowIndex).Cells("IdTipoProv").Value <> "PE") Then
                        e.CellStyle.BackColor = Color.MistyRose
                    End If
                Case grdOpT.Columns("Nombre").Index, grdOpT.Columns("Operacion").Index
                    If IsDBNull(e.Value) OrElse e.Value = "-" Then
                        e.CellStyle.BackColor = Color.MistyRose
                    End If
                Case grdOpT.Columns("IdFiscal").Index, grdOpT.Columns("Pais").Index
                    If Not IsDBNull(grdOpT.Rows(e.RowIndex).Cells("IdTipoProv").Value) Then
                        If IsDBNull(e.Value) OrElse e.Value = "-" Then
                            If grdOpT.Rows(e.RowIndex).Cells("IdTipoProv").Value = "PE" Then
                                e.CellStyle.BackColor = Color.MistyRose
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Marks the bad cell with an error text and stops the grid from raising its default exception.
    ''' </summary>
    Private Sub grdOpT_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdOpT.DataError, grdOpTMenores.DataError
        Dim grdOpT As DataGridView = sender
        grdOpT.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error de datos"
        e.ThrowException = False
    End Sub

    Private Sub grdOpT_GotFocus(sender As Object, e As EventArgs) Handles grdOpT.GotFocus, grdOpTMenores.GotFocus
        If boPendiente Then
            subCargarDatos(False)
        End If
    End Sub

    Private Sub grdOpT_SelectionChanged(sender As Object, e As EventArgs) Handles grdOpT.SelectionChanged, grdOpTMenores.SelectionChanged
        If boEnProceso Then Exit Sub
        If boPendiente Then
            subCargarDatos(False)
        End If
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Only a validated edit in the Individual column marks the form as modified.
    ''' </summary>
    Private Sub grdOpTMenores_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles grdOpTMenores.CellValidated
        Dim grdOpT As DataGridView = sender
        If grdOpT.CurrentCell Is Nothing Then Exit Sub
        If Not grdOpT.CurrentCell.ColumnIndex = grdOpTMenores.Columns("Individual").Index Then Exit Sub
        boModifiado = True
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Updates the navigation buttons, the visible period selector and the Save/Undo buttons. With
    ''' an empty grid, CurrentRow access fails and is skipped, so iRowActual stays 0 and all four
    ''' navigation buttons end up disabled.
    ''' </summary>
    Private Sub subVerificarEstado()
        On Error Resume Next
        Dim iRowActual As Integer = grdOpT.CurrentRow.Index
        Dim iRows As Integer = grdOpT.Rows.Count

        cmdMov_Primero.Enabled = (iRowActual > 0)
        cmdMov_Anterior.Enabled = (iRowActual > 0)
        cmdMov_Siguiente.Enabled = (iRowActual < iRows - 1)
        cmdMov_Ultimo.Enabled = (iRowActual < iRows - 1)

        cbPeriodo.Visible = boCB_Periodo
        dtPeriodo.Visible = Not boCB_Periodo

        cmdGuardar.Visible = boModifiado
        cmdDeshacer.Visible = boModifiado
        ToolStripSeparator3.Visible = boModifiado

    End Sub

    ''' <summary>
    ''' Height available = Panel2 height minus the grid top, using the left margin as the bottom
    ''' margin. With the lower grid shown, the space minus the label and two 10-pixel gaps is split
    ''' in half; for example, 600, 40, 10 and a 20-pixel label give 255 each, with the label at 305
    ''' and the lower grid at 335.
    ''' </summary>
    Private Sub subCambioTamanio()
        Dim dAltoGrids As Double = Panel2.Height - grdOpT.Top - grdOpT.Left
        If chkMostrarDatosMenores.Checked Then
            dAltoGrids = (dAltoGrids - lbMenores1.Height - 20) / 2
            grdOpTMenores.Height = dAltoGrids
            lbMenores1.Top = grdOpT.Top + dAltoGrids + 10
            grdOpTMenores.Top = lbMenores1.Top + lbMenores1.Height + 10
        End If
        grdOpT.Width = Panel2.Width - grdOpT.Left * 2
        grdOpTMenores.Width = grdOpT.Width
        grdOpT.Height = dAltoGrids
        grdOpTMenores.Visible = chkMostrarDatosMenores.Checked
        lbMenores1.Visible = chkMostrarDatosMenores.Checked
    End Sub

    ''' <summary>
    ''' Writes changed Individual flags from grdOpTMenores back to the table, rebuilds the
    ''' small-amount rows for the period, and reloads. Returns True on any failure, so callers keep
    ''' the current period.
    ''' </summary>
    Private Function subGuardarMenores() As Boolean
        ' ***** Periodo 
        Dim sSQL_Where As String = ""
        ' The filter matches the export's period codes but selects non-fuel rows below dImporteMax
        ' instead of Individual rows.
        If boCB_Periodo Then
            Dim iMesIni As Long
            Select Case iCB_Periodo
                Case 1 To 12
                    sSQL_Where = "SAT_Operaciones_Terceros_Acum.Mes = " & iCB_Periodo & " AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.EsCombustible = 0 AND SAT_Operaciones_Terceros_Acum.ImporteSIVA < " & dImporteMax
                Case 21 To 32
                    iMesIni = iCB_Periodo - 20
                    sSQL_Where = "(SAT_Operaciones_Terceros_Acum.Mes = " & iMesIni & " OR SAT_Operaciones_Terceros_Acum.Mes = " & iMesIni + 1 & ") AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.EsCombustible = 0 AND SAT_Operaciones_Terceros_Acum.ImporteSIVA < " & dImporteMax
                Case 41 To 52
                    iMesIni = iCB_Periodo - 40
                    sSQL_Where = "(SAT_Operaciones_Terceros_Acum.Mes >= " & iMesIni & " AND SAT_Operaciones_Terceros_Acum.Mes <= " & iMesIni + 2 & ") AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.EsCombustible = 0 AND SAT_Operaciones_Terceros_Acum.ImporteSIVA < " & dImporteMax
                Case 61 To 72
                    iMesIni = iCB_Periodo - 60
                    sSQL_Where = "(SAT_Operaciones_Terceros_Acum.Mes >= " & iMesIni & " AND SAT_Operaciones_Terceros_Acum.Mes <= " & iMesIni + 5 & ") AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.EsCombustible = 0 AND SAT_Operaciones_Terceros_Acum.ImporteSIVA < " & dImporteMax
                Case Else
                    sSQL_Where = "SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.EsCombustible = 0 AND SAT_Operaciones_Terceros_Acum.ImporteSIVA < " & dImporteMax
            End Select
        Else
            sSQL_Where = "SAT_Operaciones_Terceros_Acum.Mes = " & iPeriodo & " AND SAT_Operaciones_Terceros_Acum.Verificado = -1 AND SAT_Operaciones_Terceros_Acum.EsCombustible = 0 AND SAT_Operaciones_Terceros_Acum.ImporteSIVA < " & dImporteMax
        End If

        Dim dataAdapter_Movs_2_Acum As New OleDbDataAdapter
        Dim dtSet As New DataSet
        If pfrSAT_OpTerceros_Acum_DataSet(dataAdapter_Movs_2_Acum, dtSet, sSQL_Where) Then
            Return True
        End If
        Dim J As Integer

        Dim iIdMovOpTA As Long
        Dim r_Mov As DataRow

        For J = 0 To grdOpTMenores.RowCount - 1
            iIdMovOpTA = grdOpTMenores.Rows(J).Cells("IdMovOpTA").Value
            ' Rows.Find looks the row up by the table's primary key, IdMovOpTA. If any grid row is
            ' missing, the save stops after releasing the adapter and data set.
            r_Mov = dtSet.Tables("SAT_Operaciones_Terceros_Acum").Rows.Find(iIdMovOpTA)
            If r_Mov Is Nothing Then
                MsgBox("No se puede localizar el renglón de la cuenta " & grdOpTMenores.Rows(J).Cells("NomCta").Value, MsgBoxStyle.Critical, Me.Text)
                dtSet.Dispose()
                dtSet = Nothing
                dataAdapter_Movs_2_Acum.Dispose()
                dataAdapter_Movs_2_Acum = Nothing
                Return True
            End If
            ' Only rows whose flag differs are written. The command builder supplies the update
            ' command, and each change is saved at once and then accepted.
            If r_Mov("Individual") <> grdOpTMenores.Rows(J).Cells("Individual").Value Then
                Dim objComBldr As New OleDbCommandBuilder(dataAdapter_Movs_2_Acum)
                r_Mov.BeginEdit()
                r_Mov("Individual") = grdOpTMenores.Rows(J).Cells("Individual").Value
                r_Mov.EndEdit()
                dataAdapter_Movs_2_Acum.Update(dtSet, "SAT_Operaciones_Terceros_Acum")
                dtSet.AcceptChanges()
            End If
        Next
        dtSet.Dispose()
        dtSet = Nothing
        dataAdapter_Movs_2_Acum.Dispose()
        dataAdapter_Movs_2_Acum = Nothing

        ' In combo mode the period code is passed, otherwise the month.
        Dim iMes As Integer = If(boCB_Periodo, iCB_Periodo, iPeriodo)
        Dim dImporte As Double = 0
        If pfrSAT_OpTercerosAcumMenores_Crea(iMes, dImporte) Then Return True

        boModifiado = False
        Return subCargarDatos(False)
    End Function

    ''' <summary>
    ''' Called from outside the form to mark its data stale; the reload waits for the next focus or
    ''' selection event.
    ''' </summary>
    Public Sub subActualiza()
        boPendiente = True
    End Sub

End Class

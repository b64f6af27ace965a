' Requests, verifies and downloads CFDI XML packages from the SAT for the company RFC over a
' chosen date range, then unpacks and loads them. On load the form fills the year, period,
' wait-time, certificate and destination controls. Picking a year or period recomputes the range
' held in fInicio and fFin, and the date boxes can edit it only for periods above 12. The download
' button checks the inputs, locks the controls and calls subSolicitudDescarga. That method reuses
' a stored request or sends a new one, and keeps the SAT token and its expiry in form fields
' between calls.
Imports System.IO

Public Class frmCFDI_DescargaSAT


    ''' <summary>
    ''' Start of the range sent to the SAT; the validating handler keeps it no later than fFin.
    ''' </summary>
    Dim fInicio As Date
    Dim fFin As Date
    Dim boDescargadoCFDIs As Boolean = False
    ''' <summary>
    ''' Reentrancy flag: while it is True, selection and validating handlers return at once, so
    ''' programmatic changes to combos and date boxes do not cascade.
    ''' </summary>
    Dim boEnProceso As Boolean
    ''' <summary>
    ''' Last period applied. Values 1 to 12 are calendar months with computed, read-only dates;
    ''' larger values mean a user-edited range.
    ''' </summary>
    Dim iCB_Periodo As Integer
    Dim iArchivosDescargados As Integer
    Dim dtInicio As Date

    Dim txtBitacora As New Text.StringBuilder

    ''' <summary>
    ''' SAT token reused across requests until vigenciaToken passes. subSolicitudDescarga updates
    ''' both from each response.
    ''' </summary>
    Dim token As String
    Dim vigenciaToken As Date

    ''' <summary>
    ''' Highlights the caption label of the focused combo with the "Az2" style; cb_LostFocus undoes
    ''' it with "Neg".
    ''' </summary>
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) _
        Handles cbPeriodo.GotFocus, cbEjercicio.GotFocus, cbTipoDescarga.GotFocus, cbCer.GotFocus
        Dim cb As ComboBox
        cb = CType(sender, ComboBox)

        Dim sNombre As String
        ' The label name is "lb" plus the control name without its two-letter prefix, so cbPeriodo
        ' maps to lbPeriodo. A trailing 1 or 2 is dropped so numbered twin controls share one
        ' label.
        sNombre = "lb" & Mid(cb.Name, 3)
        If Mid(sNombre, sNombre.Length) = "1" Or Mid(sNombre, sNombre.Length) = "2" Then
            sNombre = Mid(sNombre, 1, sNombre.Length - 1)
        End If

        Dim lb As Label
        lb = CType(cb.Parent.Controls.Item(sNombre), Label)

        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Enter moves focus like Tab, and Shift+Enter moves backwards; other keys keep their normal
    ''' behaviour.
    ''' </summary>
    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) _
        Handles cbPeriodo.KeyDown, cbEjercicio.KeyDown, cbTipoDescarga.KeyDown, cbCer.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub

        Dim bShiftEsPresionado As Boolean
        ' Modifiers must equal exactly Shift; Ctrl+Shift+Enter counts as a plain Enter.
        bShiftEsPresionado = ((e.KeyCode = Keys.Enter) AndAlso (Keys.Shift = e.Modifiers))

        Me.SelectNextControl(CType(Me.ActiveControl, ComboBox), Not bShiftEsPresionado, True, True, True)
        ' Suppressing the key press stops the Enter from also reaching the combo.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub cb_LostFocus(sender As Object, e As EventArgs) _
        Handles cbPeriodo.LostFocus, cbEjercicio.LostFocus, cbTipoDescarga.LostFocus, cbCer.LostFocus
        Dim cb As ComboBox
        cb = CType(sender, ComboBox)

        Dim sNombre As String
        sNombre = "lb" & Mid(cb.Name, 3)
        If Mid(sNombre, sNombre.Length) = "1" Or Mid(sNombre, sNombre.Length) = "2" Then
            sNombre = Mid(sNombre, 1, sNombre.Length - 1)
        End If

        Dim lb As Label
        lb = CType(cb.Parent.Controls.Item(sNombre), Label)

        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Applies a new year or period and recomputes the date range.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cbEjercicio.SelectedIndexChanged, cbPeriodo.SelectedIndexChanged
        If boEnProceso Then Exit Sub

        Dim cb As ComboBox
        cb = CType(sender, ComboBox)
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub

        Dim iSel As Integer
        iSel = cb.SelectedIndex
        If iSel < 0 Then Exit Sub

        ' Set before the changes below because assigning cbPeriodo.SelectedValue raises this same
        ' event again.
        boEnProceso = True
        If cb.Name = cbPeriodo.Name Then
            ' Recomputes only when the period really changed, so reselecting the current one keeps
            ' any user-edited range.
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = CInt(cbPeriodo.SelectedValue)
                subCambiarPeriodo()
            End If
        ElseIf cb.Name = cbEjercicio.Name Then
            If cbEjercicio.SelectedValue Is Nothing Then
                MsgBox("No se puede localizar el ejercicio seleccionado", MsgBoxStyle.Critical, Me.Text)
            Else
                Dim lEjercicio As Long
                lEjercicio = CLng(cbEjercicio.SelectedValue)
                ' Refills the period list for the new year, then reselects the previous period so
                ' the month stays the same across years.
                pfaCB_Periodo(cbPeriodo, lEjercicio, 4)
                cbPeriodo.SelectedValue = iCB_Periodo
                subCambiarPeriodo()
            End If
        End If
        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Validates the inputs in order, stopping at the first failure with a status message and focus
    ''' on the offending control, then runs the request with the inputs locked.
    ''' </summary>
    Private Sub cmdDescargar_Click(sender As Object, e As EventArgs) Handles cmdDescargar.Click

        Try
            lbEstado.ForeColor = Color.Black

            If txUbicDescarga.Text = "" Then
                ' An empty destination defaults to a folder named after the RFC.
                txUbicDescarga.Text = "C:\DalraVia\SAT_Descarga\" & txRFC.Text & "\"
            End If

            If Not Internet.IsConnectedToInternet() Then
                subMensaje("Se requiere conexión a Internet para utilizar esta aplicación.")
                Exit Sub
            End If

            If cbCer.SelectedIndex < 0 Then
                cbCer.Select()
                subMensaje("Debe de seleccionar una e.Firma para la descarga masiva desde el SAT")
                Exit Sub
            End If

            If txRFC.Text.Trim = "" Then
                txRFC.Select()
                subMensaje("Debe de proporcionar el RFC de la empresa")
                Exit Sub
            End If

            If Not pfwPath_Valido(txUbicDescarga.Text) Then
                txUbicDescarga.Select()
                subMensaje("La ruta de guardado de los archivos de los CFDIs no es válida")
                Exit Sub
            End If

            iArchivosDescargados = 0

            ' Remembers the chosen certificate in configuration before the request runs.
            pfrEM_Config_Guardar("dCFDIcer", cbCer.SelectedValue)

            cmdDescargar.Enabled = False
            cbTipoDescarga.Enabled = False
            cbEjercicio.Enabled = False
            cbPeriodo.Enabled = False
            txInicio.ReadOnly = True
            txFinal.ReadOnly = True
            txUbicDescarga.ReadOnly = True
            cmdUbicDescarga.Enabled = False
            cbTiempoEspera.Enabled = False

            boDescargadoCFDIs = True
            txtBitacora = New Text.StringBuilder
            dtInicio = Now
            If txLog.Width <> 723 Then txLog.Width = 723

            ' The Finally unlocks the controls even when the request throws; the outer Catch then
            ' reports the exception text through subMensaje.
            Try
                subSolicitudDescarga()
            Finally
                cmdDescargar.Enabled = True
                cbTipoDescarga.Enabled = True
                cbEjercicio.Enabled = True
                cbPeriodo.Enabled = True
                txInicio.ReadOnly = False
                txFinal.ReadOnly = False
                txUbicDescarga.ReadOnly = False
                cmdUbicDescarga.Enabled = True
                cbTiempoEspera.Enabled = True
                boDescargadoCFDIs = False
            End Try

        Catch ex As Exception
            subMensaje(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the folder picker at the current destination. Cancelling or an empty selection keeps
    ''' the old value.
    ''' </summary>
    Private Sub UbicDescarga_Click(sender As Object, e As EventArgs) Handles cmdUbicDescarga.Click
        Dim fbd As New FolderBrowserDialog
        fbd.Description = "Selecciona la carpeta para guardar los archivos CFDIs"
        fbd.ShowNewFolderButton = True

        Dim newPath As String
        newPath = txUbicDescarga.Text
        fbd.SelectedPath = newPath

        If Not fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then Exit Sub

        newPath = fbd.SelectedPath
        If newPath = "" Then Exit Sub
        txUbicDescarga.Text = newPath
    End Sub

    ''' <summary>
    ''' Disables the download button when subCargarDatos returns True.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If subCargarDatos() Then
            cmdDescargar.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Saves the selected wait time to the "DescXML_TE" setting, which subCargarDatos reads on the
    ''' next load.
    ''' </summary>
    Private Sub frmCFDI_DescargaSAT_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) _
        Handles Me.Closing
        pfrEM_Config_Guardar("DescXML_TE", cbTiempoEspera.SelectedValue)
        Dispose()
    End Sub

    ''' <summary>
    ''' Keeps the log box 5 pixels below the data group and 5 pixels above Panel1, with equal side
    ''' margins. For example, with Panel1 800 wide and a left of 12, the width becomes 776.
    ''' </summary>
    Private Sub frmUT_DescargaCFDIs_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If txLog.Top <> gbDatosDescarga.Top + gbDatosDescarga.Height + 5 Then txLog.Top = gbDatosDescarga.Top + gbDatosDescarga.Height + 5
        txLog.Height = Panel1.Top - txLog.Top - 5
        txLog.Width = Panel1.Width - (txLog.Left * 2)
    End Sub

    ''' <summary>
    ''' Runs the request directly, without the input checks or control locking of the download
    ''' button, and shows the log-file checkbox.
    ''' </summary>
    Private Sub gbContrib_DoubleClick(sender As Object, e As EventArgs) Handles gbContrib.DoubleClick

        subSolicitudDescarga()

        chkBitacora.Visible = True
        txLog.Select(0, 0)
        txLog.SelectionLength = 0
    End Sub

    Private Sub tx_GotFocus(sender As Object, e As System.EventArgs) _
        Handles txLog.GotFocus, txUbicDescarga.GotFocus, txRFC.GotFocus, txInicio.GotFocus, txInicio.GotFocus, txFinal.GotFocus, txFinal.GotFocus
        Dim tx As TextBox
        tx = CType(sender, TextBox)

        Dim sNombre As String
        sNombre = "lb" & Mid(tx.Name, 3)
        If Mid(sNombre, sNombre.Length) = "1" Or Mid(sNombre, sNombre.Length) = "2" Then
            sNombre = Mid(sNombre, 1, sNombre.Length - 1)
        End If

        Dim lb As Label
        lb = CType(tx.Parent.Controls.Item(sNombre), Label)

        pfcTx_Foco(lb, "Az2", True, tx, False, Nothing, 0, 0)
    End Sub

    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) _
        Handles txLog.KeyDown, txUbicDescarga.KeyDown, txRFC.KeyDown, txInicio.KeyDown, txFinal.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub

        Dim bShiftEsPresionado As Boolean
        bShiftEsPresionado = (e.KeyCode = Keys.Enter) AndAlso (Keys.Shift = e.Modifiers)

        Me.SelectNextControl(CType(Me.ActiveControl, TextBox), Not bShiftEsPresionado, True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub tx_LostFocus(sender As Object, e As System.EventArgs) _
        Handles txLog.LostFocus, txUbicDescarga.LostFocus, txRFC.LostFocus, txInicio.LostFocus, txInicio.LostFocus, txFinal.LostFocus, txFinal.LostFocus
        Dim tx As TextBox
        tx = CType(sender, TextBox)

        Dim sNombre As String
        sNombre = "lb" & Mid(tx.Name, 3)
        If Mid(sNombre, sNombre.Length) = "1" Or Mid(sNombre, sNombre.Length) = "2" Then
            sNombre = Mid(sNombre, 1, sNombre.Length - 1)
        End If

        Dim lb As Label
        lb = CType(tx.Parent.Controls.Item(sNombre), Label)

        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Applies to free ranges only (periods above 12). Accepts dates from one year before the
    ''' fiscal year's start to one year after its end, then keeps fInicio no later than fFin.
    ''' </summary>
    Private Sub txFecha_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txInicio.Validating, txFinal.Validating
        If boEnProceso Then Exit Sub
        If iCB_Periodo <= 12 Then Exit Sub

        Dim tx As TextBox
        tx = CType(sender, TextBox)

        Dim lCancelar As Boolean = False
        Dim lCambiarIndice As Boolean = False
        Dim dtFecha As Date
        Dim dtAPValor As Date
        dtAPValor = (If(tx.Name = txInicio.Name, fInicio, fFin))

        dtFecha = pfcTB_Fecha_Validar(tx,
                                      dtAPValor,
                                      "FSL",
                                      AP_Ejercicio_PerFin.AddDays(365),
                                      AP_Ejercicio_PerInicio.AddDays(-365),
                                      "La fecha máxima del periodo es " & pffFecha(AP_Ejercicio_PerFin.AddDays(365), "FSL", True),
                                      "La fecha mínima del período " & pffFecha(AP_Ejercicio_PerInicio.AddDays(-365), "FSL", True),
                                      Me.Text,
                                      lCancelar,
                                      lCambiarIndice,
                                      dtAPValor,
                                      boEnProceso,
                                      False
                                      )
        ' If the validator asks to cancel or to change focus, the edit is not applied. Cancelling
        ' keeps focus in the box.
        If lCambiarIndice Or lCancelar Then
            e.Cancel = lCancelar
            boEnProceso = False
            Exit Sub
        End If

        boEnProceso = True
        If tx.Name = txInicio.Name Then
            fInicio = dtFecha
            ' Moving the start past the end drags the end along. A start of the 10th with an end
            ' of the 5th makes both the 10th.
            If fInicio > fFin Then
                fFin = fInicio
                txFinal.Text = pffFecha(fFin, "FSL", True)
            End If
        ElseIf tx.Name = txFinal.Name Then
            fFin = dtFecha
            If fInicio > fFin Then
                fInicio = fFin
                txInicio.Text = pffFecha(fInicio, "FSL", True)
            End If

        End If
        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Fills every control from configuration and company data with the change handlers muted. The
    ''' error handler shows the message and resumes at the next statement, so loading carries on
    ''' after a failure.
    ''' </summary>
    Private Function subCargarDatos() As Boolean

        On Error GoTo L0

        boEnProceso = True
        boDescargadoCFDIs = False

        Dim iEjercicio As Integer

        iEjercicio = AP_Ejercicio

        pfrEMS_Ejercicios(cbEjercicio)

        token = ""
        ' An expiry already in the past makes the first request treat the token as expired.
        vigenciaToken = Now.AddDays(-1)
        chkNuevaSolicitud.Checked = False

        Dim i As Integer
        i = cbEjercicio.FindStringExact(AP_Ejercicio)
        If i >= 0 Then
            cbEjercicio.SelectedIndex = i
        Else
            ' If the working year is not listed, the last listed year is selected.
            cbEjercicio.SelectedIndex = cbEjercicio.Items.Count - 1
        End If
        pfaCB_Periodo(cbPeriodo, iEjercicio, 4)

        pfc_CB_Numeros(cbTiempoEspera, 1, 10)
        Dim sCadena As String
        sCadena = pfrEM_Config("DescXML_TE")
        ' The wait time defaults to 5 and is clamped to 1 to 10. A stored "15" becomes 10 and "0"
        ' becomes 1.
        i = 5
        If Not IsDBNull(sCadena) AndAlso sCadena <> "" AndAlso IsNumeric(sCadena) Then
            i = CInt(CLng(sCadena))
            If i <= 0 Then i = 1
            If i > 10 Then i = 10
        End If
        cbTiempoEspera.SelectedValue = i

        sCadena = pfrEM_Config("DescXML_Bi")
        ' The log-file option is shown and checked only when the setting is exactly "Bit".
        chkBitacora.Checked = sCadena = "Bit"
        chkBitacora.Visible = sCadena = "Bit"

        Dim sRFC As String
        sRFC = pfrEM_Campo("RFC")
        sRFC = CS_QuitarGuiones(sRFC)
        txRFC.Text = sRFC

        pfrCFDI_CSD_Carga()                         'Cargar todos los certificados en tblCertificados
        pfrEM_CSD_Carga()                           'Cargar los certificados de la empresa
        pfrEM_CSD(cbCer, i)
        i = cbCer.FindStringExact(sCadena)
        If i >= 0 Then
            cbCer.SelectedIndex = i
        Else
            ' With no exact match the first certificate is selected. An empty list leaves nothing
            ' selected, which the download button rejects.
            If cbCer.Items.Count > 0 Then cbCer.SelectedIndex = 0
        End If

        Dim sNuevo As String
        sNuevo = ""
        pfaUbic("Ubic_DescargaCFDI", sNuevo, False)
        If sNuevo = "" Then
            sNuevo = "C:\DalraVia\SAT_Descarga\" & sRFC & "\"
        Else
            ' A case-insensitive search; the RFC is appended as a subfolder only when the stored
            ' path does not already contain it.
            i = InStr(sNuevo, txRFC.Text, CompareMethod.Text)
            If i <= 0 Then sNuevo = Path.Combine(sNuevo, sRFC)
        End If

        txUbicDescarga.Text = sNuevo

        cbTipoDescarga.SelectedIndex = 0

        pfrEM_Periodo()
        iCB_Periodo = AP_Ejercicio_Periodo
        cbPeriodo.SelectedValue = iCB_Periodo
        ' Computes the dates for the working period.
        subCambiarPeriodo()

        'TXT DE BITACORA:
        txLog.Text = ""
        lbEstado.Visible = False

        txRFC.ReadOnly = True
        txRFC.BackColor = Color.AliceBlue

        boEnProceso = False

        Return False
L0:
        MsgBox("Error al cargar los datos" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Resume Next

        Return True

    End Function

    ''' <summary>
    ''' For periods 1 to 12, sets the range to the whole month of the selected year; period 2 of a
    ''' leap year gives the 1st to the 29th. Larger periods keep the current dates and make the
    ''' boxes editable.
    ''' </summary>
    Private Sub subCambiarPeriodo()
        Dim iEjercicio As Integer
        iEjercicio = CInt(cbEjercicio.SelectedValue)
        If iCB_Periodo <= 12 Then
            fInicio = DateSerial(iEjercicio, iCB_Periodo, 1)
            Dim iDiasPer = Date.DaysInMonth(fInicio.Year(), fInicio.Month())
            fFin = DateSerial(fInicio.Year(), fInicio.Month(), iDiasPer)
            txInicio.Text = pffFecha(fInicio, "FSL", True)
            txFinal.Text = pffFecha(fFin, "FSL", True)
        End If

        txInicio.ReadOnly = iCB_Periodo <= 12
        txFinal.ReadOnly = iCB_Periodo <= 12
        txInicio.BackColor = If(iCB_Periodo <= 12, Color.AliceBlue, Color.White)
        txFinal.BackColor = If(iCB_Periodo <= 12, Color.AliceBlue, Color.White)
    End Sub

    ''' <summary>
    ''' Shows a message in the status label and appends it to the log. DoEvents lets the form
    ''' repaint while long work is running.
    ''' </summary>
    Private Sub subMensaje(sMensaje As String)
        Try
            lbEstado.Text = sMensaje                    'Label al final de forma
            lbEstado.Visible = True
            txLog.AppendText(sMensaje & System.Environment.NewLine)
            ' This exact runtime text for a null reference adds an instruction to reopen the
            ' company and disables the download button until then.
            If sMensaje = "Referencia a objeto no establecida como instancia de un objeto." Then
                txLog.AppendText("SERÁ NECESARIO CERRAR LA EMPRESA E INGRESAR NUEVAMENTE A LA PANTALLA PARA REINICIAR LA DESCARGA" & vbLf)
                cmdDescargar.Enabled = False
            End If
            Application.DoEvents()
        Catch ex As Exception
            ' Errors raised while the form is closing or hidden are dropped.
            If Not Visible Then Exit Sub
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Decides whether to reuse a stored request or send a new one, updates the token, then unpacks
    ''' and loads any downloaded package and writes the outcome to the log.
    ''' </summary>
    Private Sub subSolicitudDescarga()

        txLog.Text = ""

        ' A start in the future is refused; an end in the future is trimmed to today.
        If fInicio > Now Then
            MsgBox(String.Format("No se puede enviar solicitudes de CFDI en el futuro, Fecha Inicial: {0}", pffFecha(fInicio, "FSL", True)), MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        If fFin > Now Then
            fFin = Today
        End If

        Dim regCSD As Certificados
        regCSD = pfrEM_CSD(CLng(cbCer.SelectedValue), "")
        If regCSD Is Nothing Then
            MsgBox("No se ha seleccionado un certificado", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        Dim stRFC As String = txRFC.Text.Replace("-", "")
        ' The second download type sets the flag passed to every SAT call.
        Dim bTipoC As Boolean = cbTipoDescarga.SelectedIndex = 1

        Dim sUbicacionDestino As String = txUbicDescarga.Text

        Dim bArchivoBitacora As Boolean = chkBitacora.Checked
        Dim sCSD64 As String = pfrEM_Config("CSD64")
        Dim bCSDSE As Boolean = pfrEM_Config("CSDse") = "Si"

        Dim solicitud As New DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta()
        Dim iSolicitudDescargaXML As Integer = 0 'Indicador para saber si fue una solicitud aceptada o ya vigente en el SAT

        ' Looks up a stored request for the RFC, type and range. iSolicitudDescargaXML comes back
        ' set and is passed on when a new request is forced.
        solicitud = pfrCFDI_SolicitudDescarga(stRFC, bTipoC,
                                             fInicio.ToString("yyyy"), fFin.ToString("MM"),
                                             fInicio, fFin,
                                             iSolicitudDescargaXML
                                             )

        Dim sToken As String = token
        ' An expired token is cleared before any SAT call.
        If Date.Now > vigenciaToken Then token = ""

        ' No stored request, so a new one is sent with 0 as the indicator.
        If solicitud Is Nothing Then
            solicitud = DescargaCFDI.SAT_DescargaCFDI.SolicitudDescarga(
                    regCSD.bCer,
                    regCSD.bKey,
                    regCSD.Contrasena,
                    stRFC,
                    bTipoC,
                    fInicio,
                    fFin,
                    sUbicacionDestino,
                    bArchivoBitacora,
                    0,
                    token, vigenciaToken, sCSD64, bCSDSE)
        ElseIf chkNuevaSolicitud.Checked Then
            solicitud = DescargaCFDI.SAT_DescargaCFDI.SolicitudDescarga(
                    regCSD.bCer,
                    regCSD.bKey,
                    regCSD.Contrasena,
                    stRFC,
                    bTipoC,
                    fInicio,
                    fFin,
                    sUbicacionDestino,
                    bArchivoBitacora,
                    iSolicitudDescargaXML,
                    token, vigenciaToken, sCSD64, bCSDSE)

        Else
            ' For a stored request not forced anew: log only if it is already downloaded;
            ' otherwise verify it when it has no package id, or download the package when it has
            ' one.
            If solicitud.descargado Then
                solicitud.log = New System.Text.StringBuilder()
                solicitud.log.AppendLine("Datos ya descargados")
            Else
                solicitud.log = New System.Text.StringBuilder()
                solicitud.log.AppendLine(String.Format("Solicitud existente: {0}, procesando verificación", solicitud.idSolicitud))

                If String.IsNullOrEmpty(solicitud.idPaquete) Then
                    'Verificar la solicitud
                    solicitud = DescargaCFDI.SAT_DescargaCFDI.VerificiónDescarga(
                            solicitud, regCSD.bCer, regCSD.bKey, regCSD.Contrasena, stRFC, bTipoC, fInicio, fFin, token, vigenciaToken, sUbicacionDestino, bArchivoBitacora, sCSD64, bCSDSE)
                Else
                    'Descargar
                    solicitud = DescargaCFDI.SAT_DescargaCFDI.DescargaSolicitud(
                            solicitud, regCSD.bCer, regCSD.bKey, regCSD.Contrasena, stRFC, bTipoC, fInicio, fFin, token, vigenciaToken, sUbicacionDestino, bArchivoBitacora, sCSD64, bCSDSE)

                End If
            End If
        End If

        ' Keeps the returned token and expiry for the next call on this form.
        token = solicitud.token
        vigenciaToken = solicitud.vigenciaToken

        chkNuevaSolicitud.Visible = False
        chkNuevaSolicitud.Checked = False
        solicitud.log.AppendLine(String.Format("Fecha de la solicitud original: {0}", pffFecha(solicitud.fechaSolicitud, "FSL-HM", True)))

        'MUESTRA LA BITACORA
        txLog.Text = solicitud.log.ToString

        ' Already unpacked data is reloaded only if the user answers Yes. A No checks the
        ' new-request box so the next run sends a fresh request.
        If solicitud.descargado Then
            Dim bDescompactado As Boolean = solicitud.descompactado
            If bDescompactado Then
                If MsgBox("Los archivos ya fueron descargados y descompactados" & vbCrLf & "¿ desea realizar la carga nuevamente ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, Me.Text) = MsgBoxResult.Yes Then
                    bDescompactado = False
                Else
                    chkNuevaSolicitud.Visible = True
                    chkNuevaSolicitud.Checked = True
                End If
            End If
            If Not bDescompactado Then pfrCFDI_SolicitudesDescargaPendientes_DescompactarArchivosYCargar(solicitud)
            solicitud.log.AppendLine("Proceso terminado")
        ElseIf Not String.IsNullOrEmpty(solicitud.idSolicitud) Then
            ' Saves the request before checking its state so a later run can resume it.
            pfrCFDI_SolicitudDescarga_Guardar(solicitud)
            If DescargaCFDI.SAT_DescargaCFDI.SolicitudRechazada(solicitud.VSD_EstadoSolicitud) Then
                solicitud.log.AppendLine("Solicitud rechazada")
                chkNuevaSolicitud.Visible = True
                chkNuevaSolicitud.Checked = True
            ElseIf Not solicitud.descargado Then
                solicitud.log.AppendLine(DescargaCFDI.SAT_DescargaCFDI.EstadoSolicitud(solicitud.VSD_EstadoSolicitud, "EstadoSolicitud"))
                If String.IsNullOrEmpty(solicitud.idPaquete) Then
                    ' States "1" and "2" get no in-process note; every other state without a
                    ' package id is flagged to be checked again later.
                    If solicitud.VSD_EstadoSolicitud <> "1" And solicitud.VSD_EstadoSolicitud <> "2" Then
                        solicitud.log.Append(", la solicitud está en proceso, será necesario verificarla más tarde para saber si ha sido aprobada")
                    End If
                Else
                    solicitud.log.AppendLine("Existe idPaquete pero no se ha descargado información")
                End If
            ElseIf Not solicitud.descompactado Then
                pfrCFDI_SolicitudesDescargaPendientes_DescompactarArchivosYCargar(solicitud)
            End If
            solicitud.log.AppendLine("Proceso terminado")
        Else
            solicitud.log.AppendLine("No ha sido posible realizar la solicitud al SAT")
        End If

        ' Shows the log again because the steps above appended to it after the first display.
        txLog.Text = solicitud.log.ToString
        txLog.Select(0, 0)
        txLog.SelectionLength = 0

    End Sub

End Class

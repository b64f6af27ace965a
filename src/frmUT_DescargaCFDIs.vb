' Drives an embedded WebBrowser through the tax portal to download the company's CFDI XML files
' for a chosen period, then passes them to modCFDIs for parsing and storage. cmdDescargar_Click
' checks the inputs, locks the form and calls subAutenticar. From then on wbSAT_DocumentCompleted
' acts as a state machine keyed on the loaded address: it fills the login form, shows the browser,
' opens the received or issued query page and calls subDescargarRecibidos or subDescargarEmitidos.
' Those methods fill the query form, poll with Application.DoEvents until results appear, and call
' subProcessResult, which scrapes the result spans, downloads each file and reports cancelled
' CFDIs. Timer1 watches the login stage, boCancelar is polled inside the loops, and
' subCerrarSesion ends a run by saving settings, logging out and unlocking the controls.
Imports ACEcalCore
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text
Imports PdfSharp
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' Form state lives in the fields below and is shared by event handlers that can run inside one
''' another through Application.DoEvents. For that reason, flags such as boEnProceso and boCancelar
''' are checked at the start of handlers and inside the wait loops.
''' </summary>
Public Class frmUT_DescargaCFDIs
    ''' <summary>
    ''' Browser used for the whole session. It is created fresh for each run and may be added to the
    ''' form to show the login page or the progress. subCerrarSesion disposes it and sets it to
    ''' Nothing, which is why most methods test it for Nothing before use.
    ''' </summary>
    Dim wbSAT As WebBrowser
    ''' <summary>
    ''' Address of the last page whose load finished, stored at the end of wbSAT_DocumentCompleted.
    ''' Comparing against it stops a query page from starting the download twice, and Timer1_Tick
    ''' uses it to tell whether the browser is still on the login page.
    ''' </summary>
    Dim sUrl As String
    ''' <summary>
    ''' Start and end of the download range. subCambiarPeriodo sets them to a whole month for
    ''' periods 1 to 12, and txCC_Num_Validating keeps fInicio not after fFin for other periods.
    ''' </summary>
    Dim fInicio As Date
    Dim fFin As Date
    ''' <summary>
    ''' Set after subProcessResult's first download attempt in a run and cleared by subCerrarSesion.
    ''' It makes subCerrarSesion save settings and the log file, and it lifts the minute limit in
    ''' the result-wait loops.
    ''' </summary>
    Dim boDescargadoCFDIs As Boolean = False
    ''' <summary>
    ''' Run state as set in this form: 0 after subCerrarSesion, 1 when a download starts, 2 after
    ''' loading, 10 after a download attempt. While it is above 0, closing the form only hides it.
    ''' </summary>
    Dim iEstadoDescarga As Int16 = 0
    ''' <summary>
    ''' Reentrancy guard, set while code changes the combo boxes or date fields so that the change
    ''' and validation handlers ignore the events this code raises itself.
    ''' </summary>
    Dim boEnProceso As Boolean
    ''' <summary>
    ''' Selected period value. Values up to 12 are months and make the date boxes read-only; larger
    ''' values let the user type the range.
    ''' </summary>
    Dim iCB_Periodo As Integer
    ''' <summary>
    ''' Number of target files found on disk after a download in this run. It is reset to 0 when a
    ''' run starts and is used in log messages and to lift the minute limit in the wait loops.
    ''' </summary>
    Dim iArchivosDescargados As Integer
    ''' <summary>
    ''' Set by the Cancel button and by any exception during a file download. The timer, the wait
    ''' loops and the download loops poll it and call subCancelar.
    ''' </summary>
    Dim boCancelar As Boolean = False
    ''' <summary>
    ''' True once subVerProceso has placed the browser on the form. Resize then keeps the log at a
    ''' fixed width and stretches the browser.
    ''' </summary>
    Dim boWB_Activo As Boolean = False
    ''' <summary>
    ''' Time the current wait started. Timer1_Tick measures elapsed time from it and resets it when
    ''' the user chooses to retry.
    ''' </summary>
    Dim dtInicio As Date
    ''' <summary>
    ''' True while the login page is shown on the form. It is cleared by the next page load, which
    ''' shrinks the form back unless the process view is on.
    ''' </summary>
    Dim boWB_Captcha As Boolean = False
    ''' <summary>
    ''' Holds one line per scraped CFDI record. subCerrarSesion writes it to a text file when
    ''' chkBitacora is checked.
    ''' </summary>
    Dim txtBitacora As New StringBuilder
    ''' <summary>
    ''' Login page address. It has no format placeholders, so String.Format in Timer1_Tick returns
    ''' it unchanged.
    ''' </summary>
    Dim sURL_inicio As String = "https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon&sid=0&option=credential&sid=0"
    ''' <summary>
    ''' Portal home page. Navigating to it starts the login, and once it loads as the current page
    ''' it shows that the user is authenticated.
    ''' </summary>
    Dim sURL_portal As String = "https://portalcfdi.facturaelectronica.sat.gob.mx/"

    ''' <summary>
    ''' Highlights the caption label of the focused combo. The label name is "lb" plus the control
    ''' name after its two-letter prefix, with a trailing 1 or 2 dropped, so cbPeriodo maps to
    ''' lbPeriodo. The label is looked up in the combo's own parent container.
    ''' </summary>
    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbPeriodo.GotFocus, cbEjercicio.GotFocus, cbTipoDescarga.GotFocus
        Dim cb As ComboBox = sender
        Dim sLabel As String = "lb" & Mid(cb.Name, 3)
        If Mid(sLabel, sLabel.Length) = "1" Or Mid(sLabel, sLabel.Length) = "2" Then sLabel = Mid(sLabel, 1, sLabel.Length - 1)
        Dim lb As Label = cb.Parent.Controls(sLabel)

        modACE_Comun.pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Enter moves focus to the next control and Shift+Enter to the previous one. The key is marked
    ''' handled and suppressed so the combo itself never receives the Enter.
    ''' </summary>
    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbPeriodo.KeyDown, cbEjercicio.KeyDown, cbTipoDescarga.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim isShiftKeyDown As Boolean = e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            Me.SelectNextControl(DirectCast(Me.ActiveControl, ComboBox), Not isShiftKeyDown, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Restores the caption label set in cb_GotFocus, using the same name mapping.
    ''' </summary>
    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbPeriodo.LostFocus, cbEjercicio.LostFocus, cbTipoDescarga.LostFocus
        Dim cb As ComboBox = sender
        Dim sLabel As String = "lb" & Mid(cb.Name, 3)
        If Mid(sLabel, sLabel.Length) = "1" Or Mid(sLabel, sLabel.Length) = "2" Then sLabel = Mid(sLabel, 1, sLabel.Length - 1)
        Dim lb As Label = cb.Parent.Controls(sLabel)

        modACE_Comun.pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Changing the fiscal year rebuilds the period list, which raises this event again.
    ''' boEnProceso makes those nested events return at once, so the period change runs only through
    ''' subCambiarPeriodo here.
    ''' </summary>
    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPeriodo.SelectedIndexChanged, cbEjercicio.SelectedIndexChanged
        If boEnProceso Then Exit Sub

        Dim cb As ComboBox = sender
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub
        Dim iIndex As Integer = cb.SelectedIndex
        If iIndex < 0 Then Exit Sub
        boEnProceso = True

        If cb.Name = cbPeriodo.Name Then
            ' Reselecting the same period does nothing, so a typed custom range is not
            ' overwritten.
            If iCB_Periodo <> cbPeriodo.SelectedValue Then
                iCB_Periodo = CInt(cbPeriodo.SelectedValue)
                subCambiarPeriodo()
            End If
        ElseIf cb.Name = cbEjercicio.Name Then
            If cbEjercicio.SelectedValue Is Nothing Then
                MsgBox("No se puede localizar el ejercicio seleccionado", MsgBoxStyle.Critical, Me.Text)
            Else
                ' The period list is reloaded for the new year and the previous period is
                ' reselected. Moving to another year therefore keeps the same month and recomputes
                ' its dates for that year.
                Dim iCb_Ejercicio = CLng(cbEjercicio.SelectedValue)
                modACE_Comun.pfaCB_Periodo(cbPeriodo, iCb_Ejercicio, 4)
                cbPeriodo.SelectedValue = iCB_Periodo
                subCambiarPeriodo()
            End If
        End If

        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Only checking the box acts. Unchecking does not hide a browser that is already shown.
    ''' </summary>
    Private Sub chkVerProceso_Click(sender As Object, e As EventArgs) Handles chkVerProceso.Click
        If boEnProceso Then Exit Sub

        If chkVerProceso.Checked Then
            subVerProceso()
        End If
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        boCancelar = True
    End Sub

    ''' <summary>
    ''' Starts a run: checks the inputs, locks every input for the run, starts the watchdog timer,
    ''' recreates the browser and begins the login. Checking stops at the first missing item and
    ''' puts focus on that field.
    ''' </summary>
    Private Sub cmdDescargar_Click(sender As Object, e As System.EventArgs) Handles cmdDescargar.Click
        Try
            lbEstado.ForeColor = Color.Black
            ' An empty location gets a default folder per RFC, which is then checked like any
            ' typed path.
            If txUbicDescarga.Text = "" Then
                txUbicDescarga.Text = "C:\ACExpress\SAT_Descarga\" & txRFC.Text & "\"
            End If

            If Not Internet.IsConnectedToInternet() Then
                subMensaje("Se requiere conexión a Internet para utilizar esta aplicación.")
                Exit Sub
            End If

            If txCIEC.Text.Trim = "" Then
                txCIEC.Select()
                subMensaje("Debe de proporcionar la contraseña para conectarse al SAT")
                Exit Sub
            End If

            If txRFC.Text.Trim = "" Then
                txRFC.Select()
                subMensaje("Debe de proporcionar el RFC de la empresa")
                Exit Sub
            End If

            If Not modACE_Comun.pfwPath_Valido(txUbicDescarga.Text) Then
                txUbicDescarga.Select()
                subMensaje("La ruta de guardado de los archivos de los CFDIs no es válida")
                Exit Sub
            End If

            iArchivosDescargados = 0
            boCancelar = False
            ' The process-view choice is saved now so that the next load can size the form for it.
            modEMA.pfrEM_Config_Guardar("dCFDIver", If(chkVerProceso.Checked, "vproc", "nproc"))

            cmdDescargar.Enabled = False
            txCIEC.ReadOnly = True
            cbTipoDescarga.Enabled = False
            cbEjercicio.Enabled = False
            cbPeriodo.Enabled = False
            txInicio.ReadOnly = True
            txFinal.ReadOnly = True
            txUbicDescarga.ReadOnly = True
            cmdUbicDescarga.Enabled = False
            cmdCancelar.Visible = True
            cbTiempoEspera.Enabled = False
            chkVerProceso.Enabled = False
            chkDescargaSoloMes.Enabled = False
            boDescargadoCFDIs = False
            ' State 1 marks a running download, so closing the form hides it instead of disposing
            ' it.
            iEstadoDescarga = 1
            txtBitacora = New StringBuilder

            dtInicio = Now
            ' Watchdog ticking every 10 seconds. Timer1_Tick gives up on the login after about a
            ' minute unless a later page load stops the timer.
            Timer1.Interval = 10000
            Timer1.Enabled = True

            ' A previous browser is stopped and disposed so that page loads from an earlier run
            ' cannot reach this one.
            If wbSAT Is Nothing Then
                wbSAT = New WebBrowser
            Else
                wbSAT.Stop()
                wbSAT.Dispose()
                wbSAT = New WebBrowser
            End If

            boWB_Captcha = False
            ' The log is fixed at 723 pixels while the browser is shown, the same width that
            ' Resize uses.
            If txLog.Width <> 723 Then txLog.Width = 723

            ' Sizing uses the browser's current Left and Top, which stay at 0 on a new control
            ' until subVerProceso or the login step places it.
            wbSAT.Width = Panel1.Width - wbSAT.Left - txLog.Left
            wbSAT.Height = Panel1.Top - wbSAT.Top - 5

            subAutenticar()
        Catch ex As Exception
            subMensaje(ex.Message)
        End Try
    End Sub

    Private Sub UbicDescarga_Click(sender As System.Object, e As EventArgs) Handles cmdUbicDescarga.Click
        Dim dlgFolder As New FolderBrowserDialog
        dlgFolder.Description = "Selecciona la carpeta para guardar los archivos CFDIs"
        dlgFolder.ShowNewFolderButton = True

        Dim sDefaultPath As String = txUbicDescarga.Text
        dlgFolder.SelectedPath = sDefaultPath

        If dlgFolder.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        sDefaultPath = dlgFolder.SelectedPath
        If sDefaultPath = "" Then Exit Sub

        txUbicDescarga.Text = sDefaultPath
    End Sub

    ''' <summary>
    ''' Settings are saved on every close attempt, even when the close is turned into a hide.
    ''' </summary>
    Private Sub frmUT_DescargaCFDIs_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        modEMA.pfrEM_Config_Guardar("DescXML_TE", Me.cbTiempoEspera.SelectedValue)
        modEMA.pfrEM_Config_Guardar("DescXML_DD", If(chkDescargaSoloMes.Checked, "DD", "NDD"))

        ' While iEstadoDescarga is above 0 the form stays alive but hidden. Loading sets it to 2,
        ' and only subCerrarSesion resets it to 0.
        If iEstadoDescarga > 0 Then
            e.Cancel = True
            Me.Visible = False
            Exit Sub
        End If

        ' Errors while disposing the browser are ignored because the form is being disposed
        ' anyway.
        Try
            If wbSAT IsNot Nothing Then
                wbSAT.Dispose()
                wbSAT = Nothing
            End If
        Catch ex As Exception

        End Try

        Me.Dispose()
    End Sub

    ''' <summary>
    ''' subCargarDatos returns True only after a load error, and downloads are then blocked.
    ''' </summary>
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If subCargarDatos() Then
            cmdDescargar.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The log sits 5 pixels under the data group box and reaches to 5 pixels above Panel1. With
    ''' the browser shown, the log keeps a fixed 723-pixel width and the browser takes the rest of
    ''' Panel1's width.
    ''' </summary>
    Private Sub frmUT_DescargaCFDIs_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If txLog.Top <> gbDatosDescarga.Top + gbDatosDescarga.Height + 5 Then txLog.Top = gbDatosDescarga.Top + gbDatosDescarga.Height + 5

        txLog.Height = Panel1.Top - txLog.Top - 5

        If boWB_Activo Or boWB_Captcha Then
            If txLog.Width <> 723 Then txLog.Width = 723

            Try
                If wbSAT IsNot Nothing Then
                    wbSAT.Width = Panel1.Width - wbSAT.Left - txLog.Left
                    wbSAT.Height = Panel1.Top - wbSAT.Top - 5
                End If
            Catch ex As Exception

            End Try
        Else
            txLog.Width = Panel1.Width - (txLog.Left * 2)
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the company group box shows the browser and makes chkBitacora visible.
    ''' Loading shows that box only when the saved setting is "Bit".
    ''' </summary>
    Private Sub gbContrib_DoubleClick(sender As Object, e As EventArgs) Handles gbContrib.DoubleClick
        subVerProceso()
        chkBitacora.Visible = True
    End Sub

    ''' <summary>
    ''' Watchdog for the login stage. Timer1 is stopped once the portal home loads or a query
    ''' starts, so ticks arrive only while waiting. Each tick shows the elapsed seconds and honours
    ''' cancel, and after about a minute it decides the login failed.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim sActividad As String = "Validación de proceso"
        Try
            If Not Timer1.Enabled Then Exit Sub
            ' Once a wrong password has been reported, the ticks do nothing until a new run
            ' changes the status text.
            If lbEstado.Text = "Clave incorrecta, favor de verificar RFC y Clave." Then Exit Sub

            ' Losing the connection ends the session at once.
            If Not Internet.IsConnectedToInternet() Then
                subMensaje("Se requiere conexión a Internet para utilizar esta aplicación.")
                subCerrarSesion()
                Exit Sub
            End If

            sActividad = "Validación de proceso terminado"
            Dim ts As TimeSpan = Now.Subtract(dtInicio)
            If lbEstado.Text <> "Proceso terminado" Then
                ' ts.Seconds is only the seconds part, so the shown count starts again at 0 each
                ' minute.
                If Not wbSAT Is Nothing Then lbEstado.Text = String.Format("Esperando respuesta del servidor ({0})", ts.Seconds.ToString("0"))
            End If

            sActividad = "Validación de proceso cancelado"
            If boCancelar Then
                subCancelar()
                Exit Sub
            End If
            ' With 10-second ticks, the tick at about 50 seconds still exits here (0 minutes, 50
            ' seconds). The tick at about 60 seconds (1 minute) goes on to the failure checks.
            If ts.Minutes < 1 AndAlso ts.Seconds < 59 Then
                Exit Sub
            End If

            sActividad = "Validación de datos del usuario"
            Dim sRFC As String = txRFC.Text.Trim.ToUpper()
            Dim sNIP As String = txCIEC.Text.Trim()
            ' sTempUrl equals the login address. This branch therefore means the last finished
            ' page was still the login page after a minute, which is reported as a wrong password.
            Dim sTempUrl As String = String.Format(sURL_inicio, sRFC, sNIP)
            If sUrl = sTempUrl Then
                Timer1.Enabled = False
                txCIEC.Focus()
                txCIEC.SelectionStart = 0
                txCIEC.SelectionLength = txCIEC.Text.Length
                subCerrarSesion()

                subMensaje("Clave CIEC incorrecta, favor de verificar RFC y Clave.")
                lbEstado.Text = "Clave incorrecta, favor de verificar RFC y Clave."
                lbEstado.ForeColor = Color.Red
            Else
                Timer1.Enabled = False
                ' Yes restarts the one-minute window from now; No ends the session and reports the
                ' failure.
                If MsgBox("No ha sido posible conectarse con el servidor ¿ Desea intentarlo nuevamente ?" & vbNewLine & "Es posible que el RFC o la clave sean incorrectos", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                    dtInicio = Now
                    Timer1.Enabled = True
                Else
                    Timer1.Enabled = False
                    txCIEC.Focus()
                    txCIEC.SelectionStart = 0
                    txCIEC.SelectionLength = txCIEC.Text.Length
                    subCerrarSesion()

                    subMensaje("No ha sido posible conectarse con el servidor")
                    lbEstado.Text = "No ha sido posible conectarse con el servidor"
                    lbEstado.ForeColor = Color.Red
                End If
            End If
        Catch ex As Exception
            ' The name of the failing step comes first, followed by the exception message.
            sActividad &= vbNewLine & ex.Message
            subMensaje(sActividad)
        End Try
    End Sub

    ''' <summary>
    ''' Same label highlighting as cb_GotFocus, but the text box itself is also passed to
    ''' pfcTx_Foco.
    ''' </summary>
    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txRFC.GotFocus, txCIEC.GotFocus, txInicio.GotFocus, txFinal.GotFocus, txLog.GotFocus, txUbicDescarga.GotFocus
        Dim tx As TextBox = sender
        Dim sLabel As String = "lb" & Mid(tx.Name, 3)
        If Mid(sLabel, sLabel.Length) = "1" Or Mid(sLabel, sLabel.Length) = "2" Then sLabel = Mid(sLabel, 1, sLabel.Length - 1)
        Dim lb As Label = tx.Parent.Controls(sLabel)

        modACE_Comun.pfcTx_Foco(lb, "Az2", True, tx, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Same Enter handling as cb_KeyDown, so Enter in txLog also moves focus instead of adding a
    ''' line.
    ''' </summary>
    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txRFC.KeyDown, txCIEC.KeyDown, txInicio.KeyDown, txFinal.KeyDown, txLog.KeyDown, txUbicDescarga.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim isShiftKeyDown As Boolean = e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            Me.SelectNextControl(DirectCast(Me.ActiveControl, TextBox), Not isShiftKeyDown, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txRFC.LostFocus, txCIEC.LostFocus, txInicio.LostFocus, txFinal.LostFocus, txLog.LostFocus, txUbicDescarga.LostFocus
        Dim tx As TextBox = sender
        Dim sLabel As String = "lb" & Mid(tx.Name, 3)
        If Mid(sLabel, sLabel.Length) = "1" Or Mid(sLabel, sLabel.Length) = "2" Then sLabel = Mid(sLabel, 1, sLabel.Length - 1)
        Dim lb As Label = tx.Parent.Controls(sLabel)

        modACE_Comun.pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Checks a typed start or end date. It runs only for periods above 12, since month periods
    ''' make the boxes read-only and subCambiarPeriodo sets both dates. Dates are allowed from 365
    ''' days before the fiscal year start to 365 days after its end.
    ''' </summary>
    Private Sub txCC_Num_Validating(sender As Object, e As CancelEventArgs) Handles txInicio.Validating, txFinal.Validating
        If boEnProceso Then Exit Sub
        If iCB_Periodo <= 12 Then Exit Sub

        Dim txFecha As TextBox = sender
        Dim boCancelar As Boolean = False
        Dim boCorrecto As Boolean = False
        Dim dFecha = If(txFecha.Name = txInicio.Name, fInicio, fFin)
        Dim fValida = modACE_Comun.pfcTB_Fecha_Validar(txFecha, dFecha,
                    "FSL",
                     AP_Ejercicio_PerFin.AddDays(365), modDef.AP_Ejercicio_PerInicio.AddDays(-365),
                     "La fecha máxima del periodo es " & pffFecha(AP_Ejercicio_PerFin.AddDays(365), "FSL", True),
                     "La fecha mínima del período " & pffFecha(AP_Ejercicio_PerInicio.AddDays(-365), "FSL", True),
                    Text,
                    boCancelar, boCorrecto,
                    dFecha,
                    boEnProceso, False)
        ' When pfcTB_Fecha_Validar reports either flag, the stored dates stay as they were and
        ' e.Cancel follows boCancelar.
        If boCorrecto = True Or boCancelar = True Then
            e.Cancel = boCancelar
            boEnProceso = False
            Exit Sub
        End If

        boEnProceso = True
        ' The range is kept in order by moving the other end. Typing a start later than the end
        ' moves the end to the same day, and the end box works the same way in reverse.
        If txFecha.Name = txInicio.Name Then
            fInicio = fValida
            If fInicio > fFin Then
                fFin = fInicio
                txFinal.Text = pffFecha(fFin, "FSL", True)
            End If
        ElseIf txFecha.Name = txFinal.Name Then
            fFin = fValida
            If fInicio > fFin Then
                fInicio = fFin
                txInicio.Text = pffFecha(fInicio, "FSL", True)
            End If
        End If

        boEnProceso = False
    End Sub

    ''' <summary>
    ''' Fills the form from saved settings and returns False on success. Any error jumps to
    ''' HayError, which reports it and returns True. The period setup near the end needs cbEjercicio
    ''' already selected, because subCambiarPeriodo reads its value.
    ''' </summary>
    Private Function subCargarDatos() As Boolean
        On Error GoTo HayError
        boEnProceso = True
        Timer1.Enabled = False
        boDescargadoCFDIs = False
        iEstadoDescarga = 2

        Dim iEjercicio As Integer = AP_Ejercicio
        modDef.pfrEMS_Ejercicios(Me.cbEjercicio)

        ' When the process view was used last time, the form moves to the corner and grows to 99%
        ' of the main menu panel. The log grows by the same height the form gained.
        If pfrEM_Config("dCFDIver") = "vproc" Then
            Me.Left = 0
            Me.Top = 0
            If Me.Height < My.Forms.frmAP_Menu.pan1.Height Then
                Dim dAltura As Double = Me.Height
                Me.Height = CInt(My.Forms.frmAP_Menu.pan1.Height * 0.99)
                Me.Width = CInt(My.Forms.frmAP_Menu.pan1.Width * 0.99)
                dAltura = Me.Height - dAltura + txLog.Height
                txLog.Height = CInt(dAltura)
            End If
            chkVerProceso.Checked = True
            If chkVerProceso.Checked Then
                subVerProceso()
            End If
        End If

        ' The current fiscal year is selected, or the last listed year when it is not found.
        Dim iPos As Integer = Me.cbEjercicio.FindStringExact(AP_Ejercicio)
        If iPos >= 0 Then
            Me.cbEjercicio.SelectedIndex = iPos
        Else
            Me.cbEjercicio.SelectedIndex = Me.cbEjercicio.Items.Count - 1
        End If

        modACE_Comun.pfaCB_Periodo(Me.cbPeriodo, iEjercicio, 4)

        modACE_Comun.pfc_CB_Numeros(cbTiempoEspera, 1, 10)

        Dim sCadena As String = pfrEM_Config("DescXML_TE")
        ' Wait time in minutes, default 5 and clamped to 1..10. A saved "15" becomes 10 and "0"
        ' becomes 1.
        Dim iTE As Integer = 5
        If Not IsDBNull(sCadena) AndAlso sCadena <> "" AndAlso IsNumeric(sCadena) Then
            iTE = CLng(sCadena)
            If iTE <= 0 Then iTE = 1
            If iTE > 10 Then iTE = 10
        End If
        cbTiempoEspera.SelectedValue = iTE

        sCadena = pfrEM_Config("DescXML_DD")
        ' With no saved choice, the chkDescargaSoloMes mode defaults to the opposite of the
        ' process-view box.
        If sCadena = "" Then
            chkDescargaSoloMes.Checked = Not chkVerProceso.Checked
        Else
            chkDescargaSoloMes.Checked = sCadena <> "NDD"
        End If

        sCadena = pfrEM_Config("DescXML_Bi")
        chkBitacora.Checked = sCadena = "Bit"
        chkBitacora.Visible = sCadena = "Bit"

        Dim sRFC As String = pfrEM_Campo("RFC")
        sRFC = modACE_Comun.CS_QuitarGuiones(sRFC)
        txRFC.Text = sRFC
        txCIEC.Text = ""

        ' The saved password is loaded unless saving was turned off ("NGua").
        If pfrEM_Config("Desc_XML") <> "NGua" Then
            txCIEC.Text = pfrEM_Campo("CIEC")
            chkGuardarContra.Checked = True
        Else
            chkGuardarContra.Checked = False
        End If

        sCadena = ""
        pfaUbic("Ubic_DescargaCFDI", sCadena, False)
        ' Saved locations are stored without the RFC folder, since subCerrarSesion cuts it off.
        ' The RFC is appended here when the path does not already contain it, compared
        ' case-insensitively.
        If sCadena = "" Then
            sCadena = "C:\ACExpress\SAT_Descarga\" & sRFC & "\"
        Else
            iPos = InStr(sCadena, txRFC.Text, vbTextCompare)
            If iPos <= 0 Then sCadena = Path.Combine(sCadena, sRFC)
        End If
        txUbicDescarga.Text = sCadena

        cbTipoDescarga.SelectedIndex = 0

        ' pfrEM_Periodo runs before AP_Ejercicio_Periodo is read. The period set here then drives
        ' subCambiarPeriodo while boEnProceso still blocks the change handler.
        pfrEM_Periodo()
        iCB_Periodo = AP_Ejercicio_Periodo
        cbPeriodo.SelectedValue = iCB_Periodo
        subCambiarPeriodo()

        txLog.Text = ""
        lbEstado.Visible = False

        txRFC.ReadOnly = True
        txRFC.BackColor = Color.AliceBlue

        cmdCancelar.Visible = False
        boEnProceso = False

        Exit Function
HayError:
        MsgBox("Error al cargar los datos" & vbNewLine & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        ' A failing statement shows the message and ends the load with True.
        boEnProceso = False

        Return True
    End Function

    ''' <summary>
    ''' For periods 1 to 12 the range becomes the whole month of the selected year; for example,
    ''' period 2 in a leap year gives day 1 to day 29. Other periods keep their dates and make the
    ''' two date boxes editable.
    ''' </summary>
    Private Sub subCambiarPeriodo()
        Dim iEjercicio As Integer = CInt(cbEjercicio.SelectedValue)
        If iCB_Periodo <= 12 Then
            fInicio = DateSerial(iEjercicio, iCB_Periodo, 1)
            Dim iDias As Integer = System.DateTime.DaysInMonth(fInicio.Year, fInicio.Month)
            fFin = DateSerial(fInicio.Year, fInicio.Month, iDias)

            txInicio.Text = pffFecha(fInicio, "FSL", True)
            txFinal.Text = pffFecha(fFin, "FSL", True)
        End If

        txInicio.ReadOnly = (iCB_Periodo <= 12)
        txFinal.ReadOnly = (iCB_Periodo <= 12)
        txInicio.BackColor = If(iCB_Periodo <= 12, Color.AliceBlue, Color.White)
        txFinal.BackColor = If(iCB_Periodo <= 12, Color.AliceBlue, Color.White)
    End Sub

    ''' <summary>
    ''' Starts the login by loading the portal home in the browser. The DocumentCompleted handler
    ''' attached here then reacts to the login page that loads next.
    ''' </summary>
    Private Sub subAutenticar()
        Try
            Dim uriURL As New Uri(sURL_portal)
            Dim sTemp As String = "Iniciando sesion del usuario " & txRFC.Text
            ' The start message is written unless the log already ends with that exact text.
            Dim iPos As Integer = txLog.Text.LastIndexOf(sTemp)
            If iPos >= 0 Then
                If txLog.Text.Length - sTemp.Length > iPos Then
                    'siguiente linea del log no es del último ingreso, es de una ejecución anterior
                    iPos = -1
                Else
                    iPos += 1
                End If
            End If
            If iPos = -1 Then subMensaje(sTemp)

            boWB_Activo = False
            If wbSAT Is Nothing Then wbSAT = New WebBrowser
            ' Removing the handler before adding it leaves exactly one DocumentCompleted handler,
            ' even when the same browser instance is reused.
            RemoveHandler wbSAT.DocumentCompleted, AddressOf wbSAT_DocumentCompleted
            AddHandler wbSAT.DocumentCompleted, AddressOf wbSAT_DocumentCompleted
            ' Script error dialogs from the portal pages are suppressed so they do not stop the
            ' run.
            wbSAT.ScriptErrorsSuppressed = True
            wbSAT.Navigate(uriURL)
            wbSAT.Visible = True
            If chkVerProceso.Checked Then subVerProceso()
        Catch ex As Exception
            subMensaje(ex.Message)
        End Try
    End Sub

    Private Sub wbDescarga_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs)
        Dim wb As WebBrowser
        Try
            wb = CType(sender, WebBrowser)
        Catch ex As Exception
            Exit Sub
        End Try

        If wb Is Nothing Then Exit Sub
        If wb.Document Is Nothing Then Exit Sub

        Dim sUrl As String = wb.Url.ToString
        Dim sHtml As String = wb.DocumentText
    End Sub

    ''' <summary>
    ''' Runs after each page load and acts on the loaded address. The home page means the user is
    ''' logged in, so the query page opens. The login page means the credentials are filled in and
    ''' the browser is shown. The first arrival at a query page runs the download and closes the
    ''' session. It ends by waiting until the browser is idle and storing the address in sUrl.
    ''' </summary>
    Private Sub wbSAT_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs)
        Dim iAnyo As Integer = cbEjercicio.SelectedValue

        Dim ts As TimeSpan = Now.Subtract(dtInicio)
        If Not wbSAT Is Nothing Then lbEstado.Text = String.Format("Esperando respuesta del servidor ({0})", ts.Seconds.ToString("0"))

        If wbSAT IsNot Nothing AndAlso Not wbSAT.Document Is Nothing Then
            Dim sPaso As String = "Validando URL"
            Try
                ' Index 1 of cbTipoDescarga opens the issued-CFDI query and any other index opens
                ' the received-CFDI query. The watchdog stops because the login succeeded.
                If wbSAT.Url = New Uri(sURL_portal) Then
                    If lbEstado.Text <> "Usuario " & txRFC.Text & " Autentificado correctamente" Then
                        subMensaje("Usuario " & txRFC.Text & " Autentificado correctamente")
                    End If
                    If cbTipoDescarga.SelectedIndex <> 1 Then
                        wbSAT.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx")
                    End If
                    If cbTipoDescarga.SelectedIndex = 1 Then
                        wbSAT.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx")
                    End If
                    Timer1.Enabled = False
                End If

                Dim sUrlPaso As String = wbSAT.Url.AbsoluteUri
                Dim boValida As Boolean
                ' Each of the known login addresses counts as the login page, including session-id
                ' variants matched by two substrings.
                If wbSAT.Url = New Uri(sURL_inicio) Or wbSAT.Url = New Uri("https://cfdiau.sat.gob.mx/nidp/app/login?sid=0&sid=0") Or (InStr(sUrlPaso, "https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon&sid=", vbTextCompare) > 0 AndAlso InStr(sUrlPaso, "&option=credential&sid=", vbTextCompare) > 0) Then
                    sPaso = "Validando URL (paso 2)"
                    Dim elmTag As HtmlElement = wbSAT.Document.All("Ecom_User_ID")
                    ' Without the user field, the login page did not load with its form, so the
                    ' session is ended.
                    If elmTag Is Nothing Then
                        If elmTag Is Nothing Then
                            Timer1.Enabled = False
                            txCIEC.Focus()
                            txCIEC.SelectionStart = 0
                            txCIEC.SelectionLength = txCIEC.Text.Length
                            subCerrarSesion()

                            subMensaje("No ha sido posible conectarse con el servidor")
                            lbEstado.Text = "No ha sido posible conectarse con el servidor"
                            lbEstado.ForeColor = Color.Red

                            Exit Sub
                        End If
                    End If
                    ' The RFC is entered in upper case and the password as typed. Nothing here
                    ' submits the form: the browser is placed 930 pixels wide beside the buttons,
                    ' and the next page load continues the flow.
                    elmTag = wbSAT.Document.GetElementById("Ecom_User_ID")
                    elmTag.SetAttribute("value", txRFC.Text.Trim.ToUpper)
                    elmTag = wbSAT.Document.GetElementById("Ecom_Password")
                    elmTag.SetAttribute("value", txCIEC.Text)

                    sPaso = "Validando URL (paso 2a)"
                    boWB_Captcha = True
                    If txLog.Width <> 723 Then txLog.Width = 723
                    If Me.Width < cmdDescargar.Left + cmdDescargar.Width + 950 Then Me.Width = cmdDescargar.Left + cmdDescargar.Width + 950

                    sPaso = "Validando URL (paso 2b)"
                    Me.Controls.Add(wbSAT)
                    wbSAT.Left = cmdDescargar.Left + cmdDescargar.Width + 20
                    wbSAT.Top = cmdDescargar.Top
                    wbSAT.Width = 930
                    wbSAT.Height = (txLog.Top + txLog.Height) - wbSAT.Top
                    wbSAT.Visible = True
                Else
                    ' The first load after the login page ends captcha mode. The form shrinks back
                    ' to the button column, and the browser is hidden unless the process view is
                    ' on.
                    If boWB_Captcha Then
                        sPaso = "Validando URL (paso 2z)"
                        If Not boWB_Activo Then
                            Me.Width = cmdDescargar.Left + cmdDescargar.Width + 10
                            wbSAT.Visible = Not chkVerProceso.Checked
                        End If
                        boWB_Captcha = False
                    End If
                End If

                ' Not boValida holds only when the received-query page is loaded and its address
                ' differs from sUrl, the last finished page. Later loads of that same address
                ' leave sUrl equal and skip this block.
                boValida = wbSAT.Url <> New Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx")
                boValida = boValida OrElse Not (wbSAT.Url <> New Uri(sUrl))
                If Not boValida Then
                    sPaso = "Validando período de descarga de CFDIs Recibidos"
                    Timer1.Enabled = False
                    ' Period values up to 100 use month or padded-day searches. Larger values
                    ' search each day from fInicio to fFin.
                    If cbPeriodo.SelectedValue <= 100 Then
                        Dim iMes_I As Integer = Me.fInicio.Month
                        Dim iMes_F As Integer = Me.fFin.Month

                        If Not chkDescargaSoloMes.Checked Then
                            ' Month mode queries each month from fInicio's month to fFin's. For
                            ' example, start month 11 and end month 2 of the next year give 1*12 +
                            ' 2 - 11 = 3, so iMes runs 0..3 and covers four months. Day 0 makes
                            ' subDescargarRecibidos set only the year and month.
                            For iMes As Integer = 0 To (fFin.Year - fInicio.Year) * 12 + fFin.Month - fInicio.Month
                                Dim dMes As Date = fInicio.AddMonths(iMes)
                                sPaso = "Validando datos recibidos del período " & pffFecha(dMes, "FMA", True)
                                subMensaje(sPaso)
                                subDescargarRecibidos(dMes.Year, dMes.Month, 0)
                            Next
                        Else
                            ' With chkDescargaSoloMes checked, the range is padded by three days
                            ' on each side. For a 30-day month, (fFin - fInicio).Days is 29 and
                            ' iDias is 32, so iDia runs -3..32: 36 days, from three days before
                            ' fInicio to three days after fFin.
                            Dim iDias As Integer = (fFin - fInicio).Days + 3
                            For iDia As Integer = -3 To iDias
                                Dim dFecha As DateTime = fInicio.AddDays(iDia)
                                If boCancelar Then
                                    subCancelar()
                                    Exit Sub
                                End If

                                sPaso = "Validando datos recibidos del día " & pffFecha(dFecha, "FSL", True)
                                subMensaje(sPaso)
                                subDescargarRecibidos(dFecha.Year, dFecha.Month, dFecha.Day)
                            Next
                        End If
                    Else
                        Dim iDias As Integer = (fFin - fInicio).Days
                        For iDia = 0 To iDias
                            Dim dFecha As DateTime = fInicio.AddDays(iDia)
                            sPaso = "Validando datos recibidos del día " & pffFecha(dFecha, "FSL", True)
                            subMensaje(sPaso)
                            subDescargarRecibidos(dFecha.Year, dFecha.Month, dFecha.Day)
                        Next
                    End If
                    ' After all searches the session is closed, which disposes wbSAT; hence the
                    ' Nothing check below.
                    subCerrarSesion()
                End If

                If wbSAT Is Nothing Then Exit Sub
                ' Same first-arrival test for the issued-CFDI page. Issued CFDIs are fetched in
                ' one date-range search, widened by three days on each side when
                ' chkDescargaSoloMes is checked.
                boValida = wbSAT.Url <> New Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx")
                boValida = boValida OrElse Not (wbSAT.Url <> New Uri(sUrl))
                If Not boValida Then
                    Timer1.Enabled = False
                    Dim fIni As Date = Me.fInicio
                    Dim fFn As Date = Me.fFin
                    If chkDescargaSoloMes.Checked Then
                        fIni = Me.fInicio.AddDays(-3)
                        fFn = Me.fFin.AddDays(3)
                    End If
                    sPaso = "Validando datos emitidos del día " & pffPeriodo(fIni, fFn, "FSL", 5, " al ")
                    subMensaje(sPaso)
                    subDescargarEmitidos(fIni, fFn)
                    subCerrarSesion()
                End If
            Catch ex As Exception
                ' An error in any step is logged only as a waiting message; sPaso is not shown.
                subMensaje("Esperando datos de descarga")
            End Try
            If wbSAT Is Nothing Then Exit Sub
            Try
                ' DoEvents lets the browser finish loading before its address is stored. An error
                ' here drops the browser reference.
                While wbSAT.IsBusy
                    Application.DoEvents()
                End While
                sUrl = wbSAT.Url.ToString
            Catch ex As Exception
                wbSAT = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs one received-CFDI search for a year and month, plus a day when iDia is above 0, waits
    ''' for the results and then processes them. All waiting is polling with Application.DoEvents,
    ''' so other events, including Cancel clicks and nested page loads, run inside these loops.
    ''' </summary>
    Private Sub subDescargarRecibidos(ByVal iAnyo As Integer, ByVal iMes As Integer, ByVal iDia As Integer)
        Try
            ' Wait limit in minutes, clamped to 1..10 like the saved setting.
            Dim iTiempoEspera As Integer = CInt(cbTiempoEspera.SelectedValue)  'min
            If iTiempoEspera <= 0 Then iTiempoEspera = 1
            If iTiempoEspera > 10 Then iTiempoEspera = 10

            Dim elmTag As HtmlElement
            If wbSAT.Document IsNot Nothing Then
                subMensaje("Esperando datos de descarga")

                ' Selecting the search-by-date option enables the year list. The first loop waits
                ' until that list exists and is no longer disabled.
                elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_RdoFechas")
                If elmTag IsNot Nothing Then elmTag.InvokeMember("click")

                Dim boAwait As Boolean = True
                While boAwait
                    Application.DoEvents()
                    If wbSAT Is Nothing Then Exit Sub
                    elmTag = wbSAT.Document.GetElementById("DdlAnio")
                    boAwait = (elmTag Is Nothing OrElse elmTag.GetAttribute("disabled") = "disabled")
                End While

                elmTag = wbSAT.Document.GetElementById("DdlAnio")
                ' The year is written as invariant digits; month and day are written without
                ' padding.
                If elmTag IsNot Nothing Then elmTag.SetAttribute("value", iAnyo.ToString(Globalization.CultureInfo.InvariantCulture))

                elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_CldFecha_DdlMes")
                If elmTag IsNot Nothing Then elmTag.SetAttribute("value", iMes.ToString("0"))
                If iDia > 0 Then
                    elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_CldFecha_DdlDia")
                    If elmTag IsNot Nothing Then elmTag.SetAttribute("value", iDia.ToString("0"))
                End If

                elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_BtnBusqueda")
                If elmTag IsNot Nothing Then elmTag.InvokeMember("click")

                ' Result wait. While the progress element is shown, the loop allows up to
                ' 1,000,000 passes; once it is hidden, up to 100,000. The no-results panel ends
                ' the wait at once. While nothing has been downloaded in the run, the wait also
                ' ends after iTiempoEspera minutes.
                Dim iCont As Integer = 0
                Dim dtEspera As DateTime = Now
                boAwait = True
                While boAwait
                    Application.DoEvents()
                    If wbSAT Is Nothing Then Exit Sub

                    Dim elmTagProgress As HtmlElement = wbSAT.Document.GetElementById("ctl00_MainContent_UpdateProgress1")
                    If elmTagProgress IsNot Nothing Then
                        boAwait = If(elmTagProgress.Style <> "display: none;", iCont <= 1000000, iCont <= 100000)
                        iCont += 1
                    End If
                    elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_PnlNoResultados")
                    If Not elmTag.Style.Contains("none") Then
                        Dim elmPnlResultados As HtmlElement = wbSAT.Document.GetElementById("ctl00_MainContent_PnlResultados")
                        If Not elmTag.Style.Contains("none") Then boAwait = False
                    End If

                    If iArchivosDescargados = 0 And Not boDescargadoCFDIs Then
                        Dim ts As TimeSpan = Now.Subtract(dtEspera)
                        Dim sMsj As String = String.Format("Esperando datos de descarga ({0})", ts.Seconds.ToString("0"))

                        If ts.Minutes > 0 Then
                            ' After the first minute, the elapsed time is shown as HH:mm:ss by
                            ' turning the span into a Date. The first 34 characters run through
                            ' the minutes, so within one minute the status label is updated in
                            ' place, and each new minute writes a new log line.
                            sMsj = String.Format("Esperando datos de descarga ({0:HH:mm:ss})  -  {1}", New Date(ts.Ticks), If(elmTagProgress IsNot Nothing, elmTagProgress.Style, ""))
                            If ts.Minutes >= iTiempoEspera Then boAwait = False

                            If lbEstado.Text <> sMsj Then
                                If lbEstado.Text.StartsWith(Mid(sMsj, 1, 34)) Then
                                    lbEstado.Text = sMsj
                                Else
                                    subMensaje(sMsj)
                                End If
                            End If
                        Else
                            If lbEstado.Text <> sMsj Then lbEstado.Text = sMsj
                        End If
                    End If

                    If boCancelar Then
                        subCancelar()
                        Exit Sub
                    End If
                End While

                ' The limit panel means the portal returned a capped list, so the user is told to
                ' search by day.
                elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_PnlLimiteRegistros")
                If elmTag IsNot Nothing Then
                    subMensaje("Solo es posible descargar los primeros 500 CFDIs, será necesario que realize una descarga por día")
                End If
                subProcessResult()
            End If
        Catch ex As Exception
            subMensaje(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one issued-CFDI search for a date range. It waits for the receiver RFC box to be
    ''' enabled and types both dates as dd/MM/yyyy, then clicks the calendar button and search. Next
    ''' it waits for the date picker, clicks both buttons again, and waits for the progress and
    ''' result panels before processing.
    ''' </summary>
    Private Sub subDescargarEmitidos(ByVal fInicial As Date, ByVal fFinal As Date)
        Dim sPaso As String = "Proceso Descarga Emitidos"
        Try
            Dim iTiempoEspera As Integer = CInt(cbTiempoEspera.SelectedValue)  'min
            If iTiempoEspera <= 0 Then iTiempoEspera = 1
            If iTiempoEspera > 10 Then iTiempoEspera = 10

            Dim elmTag As HtmlElement
            If wbSAT.Document IsNot Nothing Then
                sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga"
                subMensaje("Esperando datos de descarga")

                elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_RdoFechas")
                If elmTag IsNot Nothing Then elmTag.InvokeMember("click")

                Dim boAwait As Boolean = True
                Dim elmInputFI As HtmlElement
                Dim elmInputFF As HtmlElement
                While boAwait
                    Application.DoEvents()
                    If wbSAT Is Nothing Then Exit Sub
                    elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_TxtRfcReceptor")
                    boAwait = (elmTag Is Nothing OrElse elmTag.GetAttribute("disabled") = "disabled")
                End While

                sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga paso 2"
                elmInputFI = wbSAT.Document.GetElementById("ctl00_MainContent_CldFechaInicial2_Calendario_text")
                If elmInputFI IsNot Nothing Then elmInputFI.SetAttribute("value", fInicial.ToString("dd/MM/yyyy"))

                elmInputFF = wbSAT.Document.GetElementById("ctl00_MainContent_CldFechaFinal2_Calendario_text")
                If elmInputFF IsNot Nothing Then elmInputFF.SetAttribute("value", fFinal.ToString("dd/MM/yyyy"))

                elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_CldFechaInicial2_BtnFecha2")
                If elmTag IsNot Nothing Then elmTag.InvokeMember("click")

                elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_BtnBusqueda")
                If elmTag IsNot Nothing Then elmTag.InvokeMember("click")

                sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga paso 3"
                Dim iCont As Integer = 0
                Dim dtEspera As DateTime = Now
                boAwait = True
                While boAwait
                    Application.DoEvents()
                    If wbSAT Is Nothing Then Exit Sub

                    ' Waits until the date picker becomes visible or 200,000 passes have run. This
                    ' loop has no time limit.
                    Dim elmDatepicker As HtmlElement = wbSAT.Document.GetElementById("datepicker")
                    If elmDatepicker IsNot Nothing Then
                        boAwait = CBool(IIf(elmDatepicker.Style.Contains("visibility: visible"), False, iCont <= 200000))
                    End If
                    iCont += 1

                    If boCancelar Then
                        subCancelar()
                        Exit Sub
                    End If
                End While

                ' The calendar button and search are clicked a second time, after the picker has
                ' shown.
                sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga paso 4"
                elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_CldFechaInicial2_BtnFecha2")
                If elmTag IsNot Nothing Then elmTag.InvokeMember("click")
                elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_BtnBusqueda")
                If elmTag IsNot Nothing Then elmTag.InvokeMember("click")

                iCont = 0
                boAwait = True
                sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga paso 5"
                While boAwait
                    Application.DoEvents()
                    If wbSAT Is Nothing Then Exit Sub

                    Dim elmTagProgress As HtmlElement = wbSAT.Document.GetElementById("ctl00_MainContent_UpdateProgress1")
                    If elmTagProgress IsNot Nothing Then
                        ' With OrElse, the loop keeps going until the progress element is hidden
                        ' and more than 100,000 passes have run, or the wait time runs out.
                        boAwait = elmTagProgress.Style <> "display: none;" OrElse Not (iCont > 100000)
                    End If
                    iCont += 1
                    ' Whatever the progress element shows, this wait stops iTiempoEspera minutes
                    ' after dtEspera.
                    If Now.Subtract(dtEspera).TotalMinutes >= iTiempoEspera Then boAwait = False

                    If boCancelar Then
                        subCancelar()
                        Exit Sub
                    End If
                End While

                ' Final wait. It ends when the results panel is no longer hidden, when the
                ' no-results panel shows, after 300,000 passes while the results panel stays
                ' hidden, or after iTiempoEspera minutes while nothing has been downloaded.
                ' dtEspera is not reset, so time spent in the earlier waits counts.
                iCont = 0
                boAwait = True
                sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga paso 6"
                While boAwait
                    sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga paso 6a"
                    If wbSAT Is Nothing Then Exit Sub

                    Dim elmPnlResultados As HtmlElement = wbSAT.Document.GetElementById("ctl00_MainContent_PnlResultados")
                    If elmPnlResultados IsNot Nothing Then
                        boAwait = If(elmPnlResultados.Style.Contains("display: none;") Or elmPnlResultados.Style.Contains("display:none;"), (iCont <= 300000), False)
                        iCont += 1
                    End If
                    elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_PnlNoResultados")
                    If Not elmTag.Style.Contains("none") Then
                        Dim elmResultados As HtmlElement = wbSAT.Document.GetElementById("ctl00_MainContent_PnlResultados")
                        If Not elmTag.Style.Contains("none") Then boAwait = False
                    End If

                    sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga paso 6b"
                    If iArchivosDescargados = 0 And Not boDescargadoCFDIs Then
                        Dim ts As TimeSpan = Now.Subtract(dtEspera)
                        Dim sMsj As String = String.Format("Esperando datos de descarga ({0})", ts.Seconds.ToString("0"))
                        If ts.Minutes > 0 Then
                            sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga paso 6c"
                            sMsj = String.Format("Esperando datos de descarga ({0:HH:mm:ss})  -  {1}", New Date(ts.Ticks), If(elmPnlResultados IsNot Nothing, elmPnlResultados.Style, ""))
                            If ts.Minutes >= iTiempoEspera Then boAwait = False
                            If lbEstado.Text <> sMsj Then
                                If lbEstado.Text.StartsWith(Mid(sMsj, 1, 34)) Then
                                    lbEstado.Text = sMsj
                                Else
                                    subMensaje(sMsj)
                                End If
                            End If
                        ElseIf lbEstado.Text <> sMsj Then
                            sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga paso 6d"
                            lbEstado.Text = sMsj
                        End If
                    End If

                    If boCancelar Then
                        subCancelar()
                        Exit Sub
                    End If
                End While

                sPaso = "Proceso Descarga Emitidos - Esperando datos de descarga paso 7"
                elmTag = wbSAT.Document.GetElementById("ctl00_MainContent_PnlLimiteRegistros")
                If elmTag IsNot Nothing Then
                    subMensaje("Solo es posible descargar los primeros 500 CFDIs, será necesario que realize una descarga por día")
                End If
                subProcessResult()
            End If
        Catch ex As Exception
            sPaso &= vbNewLine & ex.Message
            subMensaje(sPaso)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the result table from the loaded page and downloads each listed CFDI into a year/month
    ''' folder under Recibidos or Enviados. It then parses and stores the downloaded XML through
    ''' modCFDIs and reports cancelled CFDIs and those being cancelled. Links and row data come from
    ''' the same span scan, and the i-th link is paired with the i-th record by order.
    ''' </summary>
    Private Sub subProcessResult()
        Dim sPaso As String = "Inicio del proceso"
        Try
            Dim rgxTagParams As New Regex("'.*?'")
            Dim strDatos(14, 0) As String
            Dim iArchivoCFDIs As Integer = -1
            Dim strCanceladas() As String = {"0"}
            Dim iCanceladas As Integer = -1
            Dim arCancelablesProceso As New ArrayList

            If wbSAT.Document IsNot Nothing Then
                Dim arVinculos As New ArrayList, arRutas As New ArrayList
                Dim arPath As New ArrayList
                Dim arDatosParamsFinal As New ArrayList
                Dim sPath_CFDI As String = ""

                ' The base folder gets the RFC appended only when its path does not already
                ' contain it.
                If InStr(txUbicDescarga.Text, txRFC.Text.ToString, vbTextCompare) > 0 Then
                    sPath_CFDI = txUbicDescarga.Text
                Else
                    sPath_CFDI = Path.Combine(txUbicDescarga.Text, txRFC.Text.ToString)
                End If
                If Not Directory.Exists(sPath_CFDI) Then
                    Directory.CreateDirectory(sPath_CFDI)
                End If

                sPaso = "Cargando ubicación de los CFDIs"
                ' Every span is scanned once: spans with id BtnDescarga give download links, and
                ' the others give row text.
                For Each elmTag As HtmlElement In wbSAT.Document.GetElementsByTagName("span")
                    If boCancelar Then
                        subCancelar()
                        Exit Sub
                    End If

                    Dim sId As String = elmTag.GetAttribute("id")
                    If sId = "BtnDescarga" Then

                        ' Quotes become spaces, then the text from "Datos=" up to the
                        ' ','Recuperacion') marker is cut out. For a handler holding
                        ' ...?Datos=ABC','Recuperacion' the result is "Datos=ABC", which is
                        ' appended to the recovery page address.
                        Dim sCadena As String = elmTag.OuterHtml.Replace(""""c, " "c)

                        Dim sCadenaPar As String = "?Datos="
                        Dim iPosIniDatos As Integer = sCadena.IndexOf(sCadenaPar) + 1
                        Dim iPosFinDatos As Integer = sCadena.IndexOf("','Recuperacion')")

                        sCadena = sCadena.Substring(iPosIniDatos, iPosFinDatos - iPosIniDatos)
                        sCadena = "https://portalcfdi.facturaelectronica.sat.gob.mx/RecuperaCfdi.aspx?" & sCadena
                        arVinculos.Add(sCadena)
                    Else
                        sId = elmTag.InnerText
                        If sId Is Nothing Then
                            Continue For
                        End If
                        Dim sStyle As String = elmTag.GetAttribute("style")
                        Dim sInnerHtml As String = elmTag.InnerHtml

                        Dim sMemberHTML = String.Format("--> Id: {0}   Style: {1}  InnerText: {2}  InnerHtml: {3}", New Object() {sId, sStyle, elmTag.InnerText, sInnerHtml})
                        System.Console.WriteLine(sMemberHTML)

                        ' A 36-character text with dashes at positions 8 and 13 is taken as a UUID
                        ' and starts a new record. Later span texts join that record until the
                        ' next UUID, and texts before the first UUID are dropped. Records are
                        ' stored as fields joined by "|".
                        If sId.Length = 36 AndAlso sId(8) = "-"c AndAlso sId(13) = "-"c Then
                            If arPath.Count > 0 Then
                                arDatosParamsFinal.Add(Join(arPath.ToArray, "|"))
                            End If
                            arPath.Clear()
                        Else
                            If arPath.Count < 1 Then Continue For
                        End If
                        arPath.Add(sId)
                    End If
                Next

                ' The last record has no following UUID to close it, so it is added here.
                If arPath.Count > 0 Then
                    arDatosParamsFinal.Add(Join(arPath.ToArray, "|"))
                End If

                Dim colCFDIs As New ArrayList
                If arVinculos.Count > 0 Then
                    For i As Integer = 0 To arVinculos.Count - 1
                        Dim sCampos As String = arDatosParamsFinal(i).ToString
                        arPath = New ArrayList(sCampos.Split("|"c))
                        ' Short records are padded with "-" until index 15 exists, so a 10-field
                        ' record gains six fields. The first of fields 3 and 4 that is not a
                        ' 19-character yyyy-MM-ddTHH:mm:ss value shifts fields right. When field 3
                        ' fails, fields 3..12 move to 5..14, field 2 moves to 3, and fields 2 and
                        ' 4 become "-".
                        If arPath.Count < 15 Then
                            For iCampo As Integer = arPath.Count To 15
                                arPath.Add("-")
                            Next
                            'Se validan las fechas de Emisión y Certificación

                            For iCampoFecha As Integer = 3 To 4
                                Dim sFecha As String = arPath(iCampoFecha).ToString.Trim
                                If sFecha.Length <> 19 OrElse sFecha.Substring(4, 1) <> "-" OrElse sFecha.Substring(7, 1) <> "-" OrElse sFecha.Substring(4, 1) <> "-" OrElse sFecha.Substring(10, 1) <> "T" Then
                                    For iCampo As Integer = 14 To 5 Step -1
                                        arPath(iCampo) = arPath(iCampo - 5 + iCampoFecha)
                                    Next
                                    ' When only field 4 fails, fields 4..13 move one place right.
                                    ' A 12- or 13-character field 3 then keeps its place and field
                                    ' 4 becomes "-"; otherwise field 2 moves to 3 and field 2
                                    ' becomes "-".
                                    If iCampoFecha = 3 Then
                                        arPath(3) = arPath(2)
                                        arPath(2) = "-"
                                        arPath(4) = "-"
                                    Else
                                        sFecha = arPath(3).ToString.Trim
                                        If sFecha.Length = 13 Or sFecha.Length = 12 Then
                                            arPath(4) = "-"
                                        Else
                                            arPath(3) = arPath(2)
                                            arPath(2) = "-"
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next
                        End If

                        ' Field 6 is read as the date that picks the year and month folder, and
                        ' the folder is created before any download.
                        Dim sPathNuevoArchivo As String = subPathNuevoArchivo(CStr(arPath(6)))
                        arRutas.Add(sPathNuevoArchivo)

                        If Not Directory.Exists(sPathNuevoArchivo) Then
                            Directory.CreateDirectory(sPathNuevoArchivo)
                        End If

                        colCFDIs.Add(Join(arPath.ToArray, "|"))
                        ' With the log option on, each normalized record is kept for the log file.
                        If chkBitacora.Checked Then txtBitacora.AppendLine(CStr(colCFDIs(i)))
                    Next
                End If

                For i As Integer = 0 To arVinculos.Count - 1
                    If boCancelar Then
                        subCancelar()
                        Exit Sub
                    End If

                    sPaso = "Procesando ubicación del CFDI " & If(arPath(0) = "-", "(" & i & ")", arPath(0))
                    arPath = New ArrayList(colCFDIs(i).ToString.Split("|"c))
                    Dim sArchivo As String = CStr(arRutas(i))

                    ' A record without a UUID is saved under a yyyyMMddHHmmss name in the base
                    ' folder. Otherwise the file is the UUID plus .xml in its year/month folder.
                    If arPath(0) = "-" Then
                        Dim dtTemp As DateTime = Now
                        Dim sFechaUnica As String = dtTemp.Year.ToString("0000") & dtTemp.Month.ToString("00") & dtTemp.Day.ToString("00") & dtTemp.Hour.ToString("00") & dtTemp.Minute.ToString("00") & dtTemp.Second.ToString("00")
                        sArchivo = Path.Combine(sPath_CFDI, sFechaUnica & ".xml")
                    Else
                        sArchivo = Path.Combine(CStr(arRutas(i)), arPath(0) & ".xml")
                    End If
                    arRutas(i) = sArchivo

                    ' The run is marked as having downloaded data whether the file already
                    ' existed, was fetched, or failed. As a result, subCerrarSesion saves settings
                    ' and the minute limits in the wait loops stop applying.
                    subDescargarArchivo(CStr(arVinculos.Item(i)), sArchivo, CStr(arPath(0)))
                    boDescargadoCFDIs = True
                    iEstadoDescarga = 10

                    'Se detectan los CFDIs cancelados
                    If arPath(12) <> "Vigente" AndAlso arPath(11) <> "Vigente" AndAlso arPath(10) <> "Vigente" AndAlso
                        arPath(9) <> "Vigente" AndAlso arPath(9) <> "-" Then

                        ' A record counts as cancelled when none of fields 9..12 reads "Vigente"
                        ' and field 9 is filled; its UUID is stored in single quotes.
                        ' strCanceladas starts as {"0"} with iCanceladas at -1, so the first match
                        ' overwrites that initial "0".
                        iCanceladas = iCanceladas + 1
                        ReDim Preserve strCanceladas(iCanceladas)
                        strCanceladas(iCanceladas) = "'" & arPath(0) & "'"
                    End If

                    ' A field 10 value other than the four known cancellation states and "-" is
                    ' listed as in the cancellation process, with the UUID and the status.
                    If arPath(10) <> "Cancelable con aceptación" And arPath(10) <> "Cancelable sin aceptación" And arPath(10) <> "Cancelado" And arPath(10) <> "-" And arPath(10) <> "No Cancelable" Then
                        arCancelablesProceso.Add(arPath(0) & " -- " & arPath(10))
                    End If
                Next


                ' Only files present on disk are parsed. Each adds a column to strDatos, whose
                ' last dimension ReDim Preserve can grow, and pfrCFDI_DatosXML2 fills column
                ' iArchivoCFDIs.
                For i As Integer = 0 To arVinculos.Count - 1
                    sPaso = "Procesando datos del CFDI (" & i & ")"
                    If File.Exists(CStr(arRutas(i))) Then
                        iArchivoCFDIs = iArchivoCFDIs + 1
                        ReDim Preserve strDatos(14, iArchivoCFDIs)

                        lbEstado.Text = String.Format("Analizando información del CFDI: {0}", Path.GetFileName(CStr(arRutas(i))))
                        modCFDIs.pfrCFDI_DatosXML2(CStr(arRutas(i)), strDatos, iArchivoCFDIs)
                    End If
                Next

                ' Every parsed column is saved along with the cancelled list before the
                ' cancellations themselves are applied.
                For i As Integer = 0 To iArchivoCFDIs
                    sPaso = "Procesando CFDI (" & i & ")"
                    modCFDIs.pfrCFDI_GuardarXML(strDatos, i, "", True, strCanceladas)
                Next
                iArchivoCFDIs = -1

                ' iCanceladas stays -1 when nothing was cancelled, so the initial "0" never
                ' reaches pfrCFDI_Canceladas.
                If iCanceladas >= 0 Then
                    sPaso = "Aplicando CFDIs Cancelados"
                    modCFDIs.pfrCFDI_Canceladas(strCanceladas)

                    subMensaje("CFDIs cancelados: ")
                    For i As Integer = 0 To iCanceladas
                        subMensaje("  --  " & strCanceladas(i).Replace("'", ""))
                    Next
                End If

                If arCancelablesProceso.Count > 0 Then
                    subMensaje("CFDIs en proceso de cancelación:")
                    For i As Integer = 0 To arCancelablesProceso.Count - 1
                        subMensaje("  --  " & arCancelablesProceso(i))
                    Next
                End If
            End If
        Catch ex As Exception
            subMensaje(sPaso & ". " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the folder for one CFDI from sFechaFT: base folder, then the RFC unless the base
    ''' already contains it, then Recibidos or Enviados, a four-digit year and a two-digit month.
    ''' Text that does not parse leaves DateTime.MinValue (year 1), which becomes the current year
    ''' with month 01.
    ''' </summary>
    Private Function subPathNuevoArchivo(ByVal sFechaFT As String) As String
        Dim dtTemp As DateTime
        DateTime.TryParse(sFechaFT, dtTemp)

        If dtTemp.Year < 2000 Then dtTemp = New DateTime(Now.Year, dtTemp.Month, dtTemp.Day)

        Dim arPathCFDI As String() = {txUbicDescarga.Text, txRFC.Text.ToString, Nothing, Nothing, Nothing}
        Dim iPos As Integer = 2
        ' With the RFC already in the base path, index 1 is reused for the type folder and ReDim
        ' Preserve trims the unused last slot. The result is base, type, year and month: four
        ' parts instead of five.
        If InStr(arPathCFDI(0), arPathCFDI(1), vbTextCompare) > 0 Then iPos = 1

        arPathCFDI(iPos) = If(cbTipoDescarga.SelectedIndex <> 1, "Recibidos", "Enviados")
        iPos += 1
        arPathCFDI(iPos) = dtTemp.Year.ToString("0000")
        iPos += 1
        arPathCFDI(iPos) = dtTemp.Month.ToString("00")

        ReDim Preserve arPathCFDI(iPos)
        Return Path.Combine(arPathCFDI)
    End Function

    ''' <summary>
    ''' Skips a file already on disk. Otherwise it points the browser at the link, calls
    ''' pfrCFDI_ArchivoXML_Verif on the target path, and counts the file only if it exists
    ''' afterwards. Any exception sets boCancelar, so the remaining loops cancel the run.
    ''' </summary>
    Private Sub subDescargarArchivo(ByVal sDireccion As String, ByVal sArchivo As String, ByVal sUUID As String)
        Try
            Dim sCookie As String = CookieReader.GetCookie(wbSAT.Url.ToString)
            Dim webClient As New WebClient
            If File.Exists(sArchivo) Then
                subMensaje("El archivo " & sArchivo & " ya existe")
            Else
                wbSAT.Navigate(sDireccion)
                pfrCFDI_ArchivoXML_Verif(sArchivo, True)

                If File.Exists(sArchivo) Then
                    iArchivosDescargados += 1
                    subMensaje("Descargando archivo - " & iArchivosDescargados & " - " & sArchivo)
                Else
                    If sUUID = "" Or sUUID = "-" Then
                        subMensaje("No fue posible descargar desde:  " & sDireccion)
                    Else
                        subMensaje("No fue posible descargar el CFDI:  " & sUUID)
                    End If
                End If
            End If
        Catch ex As Exception
            If boCancelar Then
                subCancelar()
                Exit Sub
            End If
            subMensaje(ex.Message)
            boCancelar = True
        End Try
    End Sub

    Private Sub subDescargarArchivo2(ByVal sDireccion As String, ByVal sArchivo As String, ByVal sUUID As String)
        Try
            Dim sCookie As String = CookieReader.GetCookie(wbSAT.Url.ToString)
            Dim webClient As New WebClient
            If File.Exists(sArchivo) Then
                subMensaje("El archivo " & sArchivo & " ya existe")
            Else
                Dim sPath As String
                sPath = Path.Combine(txUbicDescarga.Text, txRFC.Text.ToString, "Temp")
                If Not Directory.Exists(sPath) Then
                    Directory.CreateDirectory(sPath)
                End If

                Dim dtTemp As DateTime = Now
                Dim sFechaUnica As String = dtTemp.Year.ToString("0000") & dtTemp.Month.ToString("00") & dtTemp.Day.ToString("00") & dtTemp.Hour.ToString("00") & dtTemp.Minute.ToString("00") & dtTemp.Second.ToString("00")
                sPath = Path.Combine(sPath, sFechaUnica & ".xml")

                Dim boCFDI As Boolean = False
                webClient.Headers.Add(HttpRequestHeader.Cookie, sCookie)
                If File.Exists(sPath) Then
                    subVerificarDescarga(webClient, sDireccion, sPath, boCFDI)
                End If

                If Not boCFDI Then
                    webClient.DownloadFile(sDireccion, sArchivo)
                    pfrCFDI_ArchivoXML_Verif(sArchivo, True)
                End If

                If File.Exists(sArchivo) Then
                    iArchivosDescargados += 1
                    subMensaje("Descargando archivo - " & iArchivosDescargados & " - " & sArchivo)
                Else
                    If sUUID = "" Or sUUID = "-" Then
                        subMensaje("No fue posible descargar el CFDI:  " & sUUID)
                    Else
                        subMensaje("No fue posible descargar desde:  " & sDireccion)
                    End If
                End If
            End If
        Catch ex As Exception
            subMensaje(ex.Message)
        End Try
    End Sub

    Private Sub subVerificarDescarga(ByVal webClient As WebClient, ByVal sDireccion As String, ByVal sArchivo As String, ByVal boCFDI As Boolean)
        webClient.DownloadFile(sDireccion, sArchivo)
        pfrCFDI_ArchivoXML_Verif(sArchivo, True)

        If File.Exists(sArchivo) Then
            Dim docXML As New XmlDocument
            docXML.Load(sArchivo)
        End If
    End Sub

    ''' <summary>
    ''' Ends a run: stops the watchdog, saves settings only if something was downloaded, sends
    ''' logout requests to both sites and disposes the browser. It then resets iEstadoDescarga to 0
    ''' and unlocks the controls that cmdDescargar_Click locked.
    ''' </summary>
    Private Sub subCerrarSesion()
        Try
            Timer1.Enabled = False
            If boDescargadoCFDIs Then
                modEMA.pfrEM_Config_Guardar("Desc_XML", If(chkGuardarContra.Checked, "Guar", "NGua"))
                If chkGuardarContra.Checked AndAlso txCIEC.Text <> "" Then modEMA.pfrEM_Campo_Guardar("CIEC", txCIEC.Text)

                Dim sUbic As String = txUbicDescarga.Text
                ' The saved location drops everything from the RFC onward; for example,
                ' "D:\CFDI\ABC123\" with RFC ABC123 is saved as "D:\CFDI\". subCargarDatos adds
                ' the RFC back.
                Dim iPos As Integer = InStr(sUbic, txRFC.Text, vbTextCompare)
                If iPos > 0 Then sUbic = Mid(sUbic, 1, iPos - 1)
                pfaUbic("Ubic_DescargaCFDI", sUbic, True)
                modEMA.pfrEM_Config_Guardar("DescXML_Bi", If(chkBitacora.Checked, "Bit", "-"))

                If chkBitacora.Checked Then
                    Dim sArchivo As String = txUbicDescarga.Text
                    If Not Directory.Exists(sArchivo) Then
                        Directory.CreateDirectory(sArchivo)
                    End If
                    ' The log file is named RFC_date.txt in the download folder and overwrites any
                    ' earlier file of that name.
                    sArchivo = Path.Combine(sArchivo, txRFC.Text & "_" & modACE_Comun.pffFecha(Now, "FLA", True) & ".txt")

                    My.Computer.FileSystem.WriteAllText(sArchivo, txtBitacora.ToString, False)
                End If
                boDescargadoCFDIs = False
            End If

            If wbSAT IsNot Nothing Then
                subMensaje("Cerrando sesion del usuario " & txRFC.Text)
                wbSAT.Navigate(New Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/logout.aspx?salir=y"))
                wbSAT.Navigate(New Uri("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?option=credential&Cancel.x=true&sid=0"))
                subMensaje("Proceso terminado")
                wbSAT.Dispose()
                wbSAT = Nothing

                Me.Controls.Remove(wbSAT)
            End If

            iEstadoDescarga = 0
            cmdDescargar.Enabled = True
            txCIEC.ReadOnly = False
            cbTipoDescarga.Enabled = True
            cbEjercicio.Enabled = True
            cbPeriodo.Enabled = True
            ' The date boxes become editable again only for custom periods above 12.
            txInicio.ReadOnly = iCB_Periodo <= 12
            txFinal.ReadOnly = iCB_Periodo <= 12
            txUbicDescarga.ReadOnly = False
            cmdUbicDescarga.Enabled = True
            cmdCancelar.Visible = False
            cbTiempoEspera.Enabled = True
            chkVerProceso.Enabled = True
            chkDescargaSoloMes.Enabled = True

        Catch ex As Exception
            subMensaje(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a message in the status label and appends it to the log, then pumps events so the form
    ''' repaints during long polling loops. The Spanish text of a null-reference exception also adds
    ''' a restart instruction and disables Download.
    ''' </summary>
    Private Sub subMensaje(ByVal sMensaje As String)
        Try
            lbEstado.Text = sMensaje
            lbEstado.Visible = True
            txLog.AppendText(sMensaje & Environment.NewLine)
            If sMensaje = "Referencia a objeto no establecida como instancia de un objeto." Then
                txLog.AppendText("SERÁ NECESARIO CERRAR LA EMPRESA E INGRESAR NUEVAMENTE A LA PANTALLA PARA REINICIAR LA DESCARGA" & vbLf)
                cmdDescargar.Enabled = False
            End If
            Application.DoEvents()
        Catch ex As Exception
            ' A failure while logging is shown only when the form is visible.
            If Me.Visible Then
                MessageBox.Show(ex.Message)
            Else
                Exit Sub
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Stops the watchdog, logs the cancellation and sends the two logout requests. It then runs
    ''' subCerrarSesion, which resets the form for the next run.
    ''' </summary>
    Private Sub subCancelar()
        Try
            Timer1.Enabled = False
            subMensaje("Proceso cancelado por el usuario")
            wbSAT.Navigate(New Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/logout.aspx?salir=y"))
            wbSAT.Navigate(New Uri("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?option=credential&Cancel.x=true&sid=0"))
            subCerrarSesion()
        Catch ex As Exception
            subMensaje("Error al cerrar el proceso de cerrado de sesión. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Places the browser on the form to the right of the Download button, 930 pixels wide and
    ''' reaching the bottom of the log, and widens the form to fit. It does nothing when the browser
    ''' is already shown or does not exist. Setting boWB_Activo keeps the browser visible through
    ''' later login steps and resizes.
    ''' </summary>
    Private Sub subVerProceso()
        Try
            If boWB_Activo Or wbSAT Is Nothing Then Exit Sub

            If txLog.Width <> 723 Then txLog.Width = 723
            If Me.Width < cmdDescargar.Left + cmdDescargar.Width + 950 Then Me.Width = cmdDescargar.Left + cmdDescargar.Width + 950

            Me.Controls.Add(wbSAT)
            wbSAT.Left = cmdDescargar.Left + cmdDescargar.Width + 20
            wbSAT.Top = cmdDescargar.Top
            wbSAT.Width = 930
            wbSAT.Height = (txLog.Top + txLog.Height) - wbSAT.Top
            wbSAT.Visible = True
            boWB_Captcha = False
            boWB_Activo = True
        Catch ex As Exception
            subMensaje("Error al ver el proceso de descarga. " & ex.Message)
        End Try
    End Sub

End Class

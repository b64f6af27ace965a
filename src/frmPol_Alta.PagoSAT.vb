' Handles a journal-entry form: its payment button, date picker, grid navigation and account
' selection, load and close. The payment button works only on an "Egreso" entry. It searches
' grdPoliza for a credit row on a bank account, then for a debit row on a beneficiary or liability
' account. It packs these findings into the shared string gsTexto and opens frmPol_SAT_Pago
' modally. The flag boEnProceso keeps handlers from acting while another handler writes to
' controls. PreviewKeyDown and KeyDown share boKeyPress so that one Enter moves the grid cursor
' only once.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Partial Public Class frmPol_Alta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the data for the payment dialog in stages. It first tries the cursor row, then the
    ''' rows below it, then the rows above it, and then the cursor row's own account as a last
    ''' resort. When the rows give no payment index, it looks for a debtor account, first among
    ''' beneficiary accounts and then among liability accounts.
    ''' </summary>
    Private Sub cmdSAT_Pago_Click(sender As Object, e As EventArgs) Handles cmdSAT_Pago.Click
        'Valida que exista Tipo de Póliza = Egreso
        If cbTipoPoliza.Text <> "Egreso" Then Exit Sub
        'Valida que exista movimientos en la póliza
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.RowCount < 1 Then Exit Sub
        Dim Fila As Integer             'Fila en la que se encuentra el cursor
        ' The last grid row is never used as a starting point, and every search loop below also
        ' stops at RowCount - 2.
        If grdPoliza.CurrentCell.RowIndex = grdPoliza.RowCount - 1 Then Exit Sub
        'Define variables
        Dim CtaID As Long = 0
        ' Holds five fields joined by "||": NumCta, NomCta, BancoClave, DatosAdd1 and CtaEspecial.
        ' This is the same layout that is built from a catalog row below. The default stays when
        ' no bank row is found in the catalog.
        Dim CtaCL As String = "-||-||-||-||BAN.A"
        ' A value of -1 means no payment position was found. It decides whether the beneficiary
        ' and supplier searches run.
        Dim N_Pago As Integer = -1
        Dim ds As New DataSet
        Dim sFilter As String
        Dim dMonto As Double = 0
        ' Holds the name and RFC joined by "||". It stays as two empty fields when no debtor
        ' account is found.
        Dim ProvCte As String = "||"
        Dim dRowC As DataRow

        'Toma Catalogo de cuentas
        sFilter = "(Catalogo_Cuentas.CtaEspecial = 'BAN.A' OR Catalogo_Cuentas.CtaEspecial = 'BANE.A') " & _
            "AND Catalogo_Cuentas.Afectable = -1"
        ' A True result from the loader ends the click without opening anything. Rows.Find below
        ' needs this table to be keyed by the account ID.
        If modEMA.pfrCC_DataSet2(ds, sFilter) Then Exit Sub


        '1. Campo requerido en la primera fila (Revision 11-02-2019)
        'Actualiza NULLS en la columna IdMovCompl_Pago por ""
        For i = 0 To grdPoliza.Rows.Count - 1
            ' Empty cells are set to "" so that the many .Value.ToString calls below do not fail
            ' on Nothing.
            If grdPoliza.Rows(i).Cells(colIdMovCompl_Pago.Name).Value Is Nothing Then
                grdPoliza.Rows(i).Cells(colIdMovCompl_Pago.Name).Value = ""
            End If
        Next

        '2. Validación que considera el partido mas CERCANO al ABONO
        Fila = grdPoliza.CurrentCell.RowIndex   'Activa la fila donde esta el cursor
        ' The amount comes from the credit (Haber) cell of the cursor row. If that cell is blank,
        ' dMonto stays 0.
        If grdPoliza.Rows(Fila).Cells(colHaber.Name).Value IsNot Nothing Then
            If grdPoliza.Rows(Fila).Cells(colHaber.Name).Value.ToString <> "" Then
                dMonto = grdPoliza.Rows(Fila).Cells(colHaber.Name).Value     'Monto del abono
            End If
        End If
        CtaID = grdPoliza.Rows(Fila).Cells(colIdCta.Name).Value     'Toma ID de la cuenta 
        If CtaID <> 0 Then
            dRowC = ds.Tables("Catalogo_Cuentas").Rows.Find(CtaID)
            '                           valida con Haber o esta vació el campo cunado sea nulo
            If dMonto = 0 Or dRowC Is Nothing Then
                CtaID = 0
            Else
                CtaCL = dRowC.Item("NumCta") & "||" & dRowC.Item("NomCta") & "||" & _
                    dRowC.Item("BancoClave") & "||" & dRowC.Item("DatosAdd1") & "||" & dRowC.Item("CtaEspecial")
                ' In IdMovCompl_Pago, "" and "-1" both mean the row is not tied to a payment. Any
                ' other value is used as the payment index.
                If grdPoliza.Rows(Fila).Cells(colIdMovCompl_Pago.Name).Value.ToString <> "" And _
                    grdPoliza.Rows(Fila).Cells(colIdMovCompl_Pago.Name).Value.ToString <> "-1" Then
                    N_Pago = grdPoliza.Rows(Fila).Cells(colIdMovCompl_Pago.Name).Value
                End If
            End If
        End If
        '            para el caso de que no exista los (Indices)                                  
        If CtaID = 0 And iPagos >= 0 And dMonto <> 0 Then
            'Referencia el numero de pago
            'Referenciar el numero de la cuenta
            If grdPoliza.Rows(Fila).Cells(colIdMovCompl_Pago.Name).Value.ToString <> "" And _
                grdPoliza.Rows(Fila).Cells(colIdMovCompl_Pago.Name).Value.ToString <> "-1" Then
                ' Applies when the cursor row has a credit but no bank account. If the row carries
                ' a payment index and iPagos is not negative, the bank account comes from that
                ' aPagos entry. CtaCL keeps its default because no catalog row is read here.
                N_Pago = grdPoliza.Rows(Fila).Cells(colIdMovCompl_Pago.Name).Value
                CtaID = aPagos(N_Pago).IdCtaBan
            End If
        End If

        '3. Validación que toma en cuenta los partidos siguientes hasta el final
        ' Busca número de pago hasta el final
        If CtaID = 0 Then
            ' Scans downward from the row after the cursor. The first credit row with no payment
            ' index and a bank account wins, and Fila moves to it. A non-bank account resets
            ' CtaID, so scanning continues. Example: with the cursor on row 2, a debit on row 3
            ' and a bank credit on row 4, Fila becomes 4.
            For j = Fila + 1 To grdPoliza.Rows.Count - 2
                If grdPoliza.Rows(j).Cells(colHaber.Name).Value IsNot Nothing Then
                    If grdPoliza.Rows(j).Cells(colHaber.Name).Value.ToString <> "" Then
                        'Validar maniobra para pagos nuevos sin no encontrar información, toma la primer cuenta de haber
                        If grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "" Or _
                            grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "-1" Then

                            ' Only credit rows that are not yet tied to a payment are candidates.
                            ' Rows that already carry an index are passed over.
                            CtaID = grdPoliza.Rows(j).Cells(colIdCta.Name).Value
                        End If
                    End If
                End If
                If CtaID <> 0 Then
                    dRowC = ds.Tables("Catalogo_Cuentas").Rows.Find(CtaID)
                    If dRowC Is Nothing Then
                        CtaID = 0
                    Else
                        CtaCL = dRowC.Item("NumCta") & "||" & dRowC.Item("NomCta") & "||" & _
                            dRowC.Item("BancoClave") & "||" & dRowC.Item("DatosAdd1") & "||" & dRowC.Item("CtaEspecial")
                        Fila = j
                        Exit For
                    End If
                End If
            Next
        End If

        '4. Validación que toma en cuenta los partidos anteriores al inicio
        If CtaID = 0 Then
            ' Scans from the top row down to the row before Fila, so the match nearest the top
            ' wins, not the one nearest the cursor. The same candidate rules as the downward scan
            ' apply.
            For j = 0 To Fila - 1
                'Toma ID de la cuenta
                If grdPoliza.Rows(j).Cells(colHaber.Name).Value IsNot Nothing Then
                    If grdPoliza.Rows(j).Cells(colHaber.Name).Value.ToString <> "" Then
                        'Validar maniobra para pagos nuevos sin no encontrar informacióm, toma la primer cuenta de haber
                        If grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "" Or _
                            grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "-1" Then

                            CtaID = grdPoliza.Rows(j).Cells(colIdCta.Name).Value
                        End If
                    End If
                End If
                If CtaID <> 0 Then
                    dRowC = ds.Tables("Catalogo_Cuentas").Rows.Find(CtaID)
                    If dRowC Is Nothing Then
                        CtaID = 0
                    Else
                        CtaCL = dRowC.Item("NumCta") & "||" & dRowC.Item("NomCta") & "||" & _
                            dRowC.Item("BancoClave") & "||" & dRowC.Item("DatosAdd1") & "||" & dRowC.Item("CtaEspecial")
                        Fila = j
                        ' Leaves the loop with Fila set to the matched row, just as Exit For does
                        ' in the downward scan.
                        GoTo Encontre
                    End If

                End If
            Next
        End If
Encontre:
        'Revisada la detección de pagos, se tienen las siguientes opciones:
        '1. No se tiene posición de pago y se toma la cuenta asociada
        '2. No se detecto pago ni cuenta y se abre opción de pagos (No se encontro movimiento en el reporte)
        'Si No se encontro la cuenta ni la posición de pago, toma la relacionada con la fila de colocación
        If CtaID = 0 Then
            ' No bank credit was found, so the cursor row's own account is sent, even if it is not
            ' a bank account. CtaCL keeps its default in this case.
            CtaID = grdPoliza.Rows(Fila).Cells(colIdCta.Name).Value
        Else
            'Si la Fila sigue siendo la misma, se debe omitir estas validaciones (Permitir abrir pago a nuevo)
            If Fila <> grdPoliza.CurrentCell.RowIndex Then
                'Monto solo cuando es diferente la fila de colocación
                If grdPoliza.Rows(Fila).Cells(colHaber.Name).Value IsNot Nothing Then
                    ' When the match is on another row, the amount comes from that row. If that
                    ' row's credit is blank, the cursor row's amount stays.
                    If grdPoliza.Rows(Fila).Cells(colHaber.Name).Value.ToString <> "" Then
                        dMonto = grdPoliza.Rows(Fila).Cells(colHaber.Name).Value     'Monto del abono
                    End If
                End If
                'Posición de pago asociada al Rencglon del Abono (MovID)
                If grdPoliza.Rows(Fila).Cells(colIdMovCompl_Pago.Name).Value.ToString <> "" And _
                    grdPoliza.Rows(Fila).Cells(colIdMovCompl_Pago.Name).Value.ToString <> "0" Then
                    ' A matched row always has "" or "-1" here, because of the candidate rules.
                    ' "-1" passes the text test but is dropped by lNum >= 0, so N_Pago stays as it
                    ' was.
                    Dim lNum As Long = grdPoliza.Rows(Fila).Cells(colIdMovCompl_Pago.Name).Value
                    If lNum >= 0 Then N_Pago = lNum
                End If
            End If
        End If
        ' The bank-account DataSet is released before ds is reused for the debtor catalogs.
        ds.Dispose()
        ds = Nothing

        'Retorno de Tipo de Proveedor
        If N_Pago = -1 Then
            'Toma BENEFICIARIO
            ds = New DataSet
            ' First debtor pass: beneficiary accounts (PV.A) that can be posted to.
            sFilter = "Catalogo_Cuentas.CtaEspecial = 'PV.A' AND Catalogo_Cuentas.Afectable = -1"

            If modEMA.pfrCC_DataSet2(ds, sFilter) Then Exit Sub

            ' Set to the account of the first qualifying debit row. It is reset to 0 when that
            ' account is not in the loaded catalog.
            Dim CtaDeudoraID As Long = 0
            '1-buscar beneficiario hacia arriba hasta encontrar posición (Ya existe)
            For j = Fila - 1 To 0 Step -1
                ' Walks upward from Fila and stops at the first row that carries a payment index,
                ' so the search stays inside the current unpaid block. Example: Fila = 5, row 4
                ' has no index and no debit, and row 3 is a PV.A debit, so ProvCte comes from row
                ' 3. If row 4 carried index 2, nothing above it would be read.
                If grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "" Or _
                    grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "-1" Then
                    If grdPoliza.Rows(j).Cells(colDebe.Name).Value IsNot Nothing Then
                        If grdPoliza.Rows(j).Cells(colDebe.Name).Value.ToString <> "" Then
                            CtaDeudoraID = grdPoliza.Rows(j).Cells(colIdCta.Name).Value
                        End If
                    End If
                Else
                    Exit For
                End If
                If CtaDeudoraID <> 0 Then
                    dRowC = ds.Tables("Catalogo_Cuentas").Rows.Find(CtaDeudoraID)
                    If dRowC Is Nothing Then
                        CtaDeudoraID = 0
                    Else
                        ' The first catalog match fills both ProvCte fields and ends the walk.
                        ProvCte = dRowC("NomCta") & "||" & dRowC("RFC")
                        Exit For
                    End If
                End If
            Next

            '2-buscar beneficiario hacia abajo
            If CtaDeudoraID = 0 Then
                ' Downward walk with the same rules, stopping before the last grid row.
                For j = Fila + 1 To grdPoliza.Rows.Count - 2
                    If grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "" Or _
                        grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "-1" Then
                        If grdPoliza.Rows(j).Cells(colDebe.Name).Value IsNot Nothing Then
                            If grdPoliza.Rows(j).Cells(colDebe.Name).Value.ToString <> "" Then
                                CtaDeudoraID = grdPoliza.Rows(j).Cells(colIdCta.Name).Value
                            End If
                        End If
                    Else
                        Exit For
                    End If
                    If CtaDeudoraID <> 0 Then
                        dRowC = ds.Tables("Catalogo_Cuentas").Rows.Find(CtaDeudoraID)
                        If dRowC Is Nothing Then
                            CtaDeudoraID = 0
                        Else
                            ProvCte = dRowC("NomCta") & "||" & dRowC("RFC")
                            Exit For
                        End If
                    End If
                Next
            End If
            ds.Dispose()
            ds = Nothing

            '¿PROVEEDOR? Si se deja sin encontrar la cuenta, toma un Proveedor como cuenta deudora
            If CtaDeudoraID = 0 Then
                'Toma PROVEEDOR
                ds = New DataSet
                ' Second debtor pass, run only when no beneficiary matched: any liability account
                ' ('Pas') that can be posted to, found with the same upward and then downward
                ' walks.
                sFilter = "Catalogo_Cuentas.Afectable = -1 AND Catalogo_Cuentas.TipoCuenta = 'Pas'"

                ' A True result from the loader ends the click here as well, without opening the
                ' dialog.
                If modEMA.pfrCC_DataSet2(ds, sFilter) Then Exit Sub

                'buscar proveedor hacia arriba hasta encontrar posición
                'buscar proveedor
                For j = Fila - 1 To 0 Step -1
                    If grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "" Or _
                        grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "-1" Then
                        If grdPoliza.Rows(j).Cells(colDebe.Name).Value IsNot Nothing Then
                            If grdPoliza.Rows(j).Cells(colDebe.Name).Value.ToString <> "" Then
                                CtaDeudoraID = grdPoliza.Rows(j).Cells(colIdCta.Name).Value
                            End If
                        End If
                    Else
                        Exit For
                    End If
                    If CtaDeudoraID <> 0 Then
                        dRowC = ds.Tables("Catalogo_Cuentas").Rows.Find(CtaDeudoraID)
                        If dRowC Is Nothing Then
                            CtaDeudoraID = 0
                        Else
                            ProvCte = dRowC("NomCta") & "||" & dRowC("RFC")
                            Exit For
                        End If
                    End If
                Next

                'buscar proveedor hacia abajo
                If CtaDeudoraID = 0 Then
                    For j = Fila + 1 To grdPoliza.Rows.Count - 2
                        If grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "" Or _
                            grdPoliza.Rows(j).Cells(colIdMovCompl_Pago.Name).Value.ToString = "-1" Then
                            If grdPoliza.Rows(j).Cells(colDebe.Name).Value IsNot Nothing Then
                                If grdPoliza.Rows(j).Cells(colDebe.Name).Value.ToString <> "" Then
                                    CtaDeudoraID = grdPoliza.Rows(j).Cells(colIdCta.Name).Value
                                End If
                            End If
                        Else
                            Exit For
                        End If
                        If CtaDeudoraID <> 0 Then
                            dRowC = ds.Tables("Catalogo_Cuentas").Rows.Find(CtaDeudoraID)
                            If dRowC Is Nothing Then
                                CtaDeudoraID = 0
                            Else
                                ProvCte = dRowC("NomCta") & "||" & dRowC("RFC")
                                Exit For
                            End If
                        End If
                    Next
                End If
                ds.Dispose()
                ds = Nothing
            End If
        End If
        ' With no credit amount from any stage, nothing is opened, even though the catalogs were
        ' read.
        If dMonto = 0 Then Exit Sub
        ' Splitting gsTexto on "||" gives 16 fields. In order they are: form tag, caller name,
        ' entry type, CtaID, the five CtaCL fields, N_Pago, date, amount, matched row, the two
        ' ProvCte fields, and "2". Any change in order must match the code that reads gsTexto.
        gsTexto = "frmPol_SAT_Pago||" & Name
        gsTexto = gsTexto & "||" & cbTipoPoliza.Text & "||" & CtaID & "||" & CtaCL & "||" & N_Pago
        gsTexto = gsTexto & "||" & pffFecha(dtFecha.Value, "FT", True) & "||" & dMonto & "||" & Fila & "||" & ProvCte & "||2"
        ' Opened modally with the menu form as owner, so this handler waits until the payment form
        ' closes.
        frmPol_SAT_Pago.ShowDialog(frmAP_Menu)
    End Sub

    ''' <summary>
    ''' Finds the caption label by name. "dt" is replaced with "lb", and a trailing 1 or 2 is
    ''' dropped. So dtFecha gives lbFecha, and dtFecha2 would also give lbFecha. The label is then
    ''' recolored with the "Az2" style while the picker has focus.
    ''' </summary>
    Private Sub dt_GotFocus(sender As Object, e As EventArgs) Handles dtFecha.GotFocus
        Dim dt As DateTimePicker = DirectCast(sender, DateTimePicker)
        Dim sName As String = "lb" & Mid(dt.Name, 3)
        If Mid(sName, sName.Length) = "1" Or Mid(sName, sName.Length) = "2" Then sName = Mid(sName, 1, sName.Length - 1)
        Dim lb As Label = CType(dt.Parent.Controls(sName), Label)
        pfcTx_Foco(lb, "Az2", False, Nothing, False, Nothing, 0, 0)  'cambia color de Etiqueta de txt
    End Sub

    Private Sub dt_KeyDown(sender As Object, e As KeyEventArgs) Handles dtFecha.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' KeyCode has no modifier bits, so this is True only for Shift+Enter.
            ' SelectNextControl then moves backward instead of forward.
            Dim boEnter As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter And e.Modifiers = Keys.Shift)
            SelectNextControl(DirectCast(ActiveControl, DateTimePicker), Not boEnter, True, True, True)
            ' Marking the key handled and suppressed keeps the Enter from also reaching the
            ' picker.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' The saved flag is restored at the end. Callers that had boEnProceso set keep it, and others
    ''' get it cleared again after the label is recolored.
    ''' </summary>
    Private Sub dt_LostFocus(sender As Object, e As EventArgs) Handles dtFecha.LostFocus
        Dim boEn As Boolean = boEnProceso
        ' subCambiarFecha runs before the flag is raised, so it sees the caller's state.
        subCambiarFecha()
        boEnProceso = True
        Dim dt As DateTimePicker = DirectCast(sender, DateTimePicker)
        Dim sName As String = "lb" & Mid(dt.Name, 3)
        If Mid(sName, sName.Length) = "1" Or Mid(sName, sName.Length) = "2" Then sName = Mid(sName, 1, sName.Length - 1)
        Dim lb As Label = CType(dt.Parent.Controls(sName), Label)
        pfcTx_Foco(lb, "Neg", False, Nothing, False, Nothing, 0, 0)  'cambia color de Etiqueta de txt
        boEnProceso = boEn
    End Sub

    ''' <summary>
    ''' subCambiarFecha is also called from ValueChanged, Validating and LostFocus. One edit can
    ''' therefore run it several times, so it must give the same result when repeated.
    ''' </summary>
    Private Sub dtFecha_TextChanged(sender As Object, e As EventArgs) Handles dtFecha.TextChanged
        subCambiarFecha()
    End Sub

    Private Sub dtFecha_Validating(sender As Object, e As CancelEventArgs) Handles dtFecha.Validating
        subCambiarFecha()
    End Sub

    Private Sub dtFecha_ValueChanged(sender As Object, e As EventArgs) Handles dtFecha.ValueChanged
        subCambiarFecha()
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when there are changes and nothing has been saved. Answering No
    ''' cancels the close and leaves the menu check mark on.
    ''' </summary>
    Private Sub frmPol_Alta_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If Not boGuardado And boCambios Then
            If MsgBox("No se han guardado las modificaciones realizadas a la pantalla de " & Me.Text & vbNewLine & _
                    "¿ Desea salir sin guardar las modificaciones realizadas ?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Yes Then
            Else : e.Cancel = True : Exit Sub
            End If
        End If
        ' Clears the menu check that Load sets when the form opens normally.
        frmAP_Menu.tsmi_Pol_Alta.Checked = False
    End Sub

    Private Sub frmPol_Alta_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Errors jump to the handler below instead of raising exceptions.
        On Error GoTo ErrorHandler
        boGuardado = True
        ' A True result from subCtrIni hides all panels and the toolbar and starts Timer1.
        ' boGuardado stays True, so Closing will not ask to save.
        If subCtrIni(True) Then
            For Each ctrl As Panel In Controls.OfType(Of Panel)()
                ctrl.Visible = False
            Next
            ts1.Visible = False
            Timer1.Enabled = True
        Else
            boGuardado = False
            Dim Tamano As Size = frmAP_Menu.GetMdiClientWindowSize()
            ' The form is narrowed to the sum of these control widths plus 35, but only when the
            ' MDI client is wider than that. Timer2 is started only in that case.
            If Tamano.Width > cmdCambioFecha.Left + cmdCambioFecha.Width + lbTipoPoliza.Left + lbPeriodo.Width + txPeriodo.Width + 35 Then
                Me.Width = cmdCambioFecha.Left + cmdCambioFecha.Width + lbTipoPoliza.Left + lbPeriodo.Width + txPeriodo.Width + 35
                Timer2.Enabled = True
            End If
            ' Fills the MDI client height, less 10, from its top-left corner.
            Me.Height = Tamano.Height - 10
            Me.Top = 0
            Me.Left = 0
            ' The resize handler is called directly so the layout fits the size just set.
            frmPol_Alta_Resize(sender, e)
            frmAP_Menu.tsmi_Pol_Alta.Checked = True
        End If

        Exit Sub

ErrorHandler:
        ' Error 94 (invalid use of Null) is skipped, and execution goes on with the next
        ' statement. Any other error shows a message and ends the load.
        If Err.Number = 94 Then
            Resume Next
        End If
        MsgBox("Error al cargar los datos de la pantalla " & Me.Text & vbNewLine & _
            "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        ' Marks the form as unsaved after a load error, so closing it will prompt if changes are
        ' flagged.
        boGuardado = False
        Exit Sub
        Resume
    End Sub

    Private Sub frmPol_Alta_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        If cbTipoPoliza.SelectedIndex = Constantes.cCmbSinNada Then Exit Sub
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only where it is attached with AddHandler. It copies the
    ''' chosen catalog account into the current grid row.
    ''' </summary>
    Private Sub grd_cb_SelectedIndexChanged(sender As Object, e As EventArgs)
        If boEnProceso Then Exit Sub
        Dim cb As ComboBox = DirectCast(sender, ComboBox)
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub
        Dim Fila As Integer = cb.SelectedIndex
        If Fila < 0 Then Exit Sub
        ' Skips the call made while the combo is being bound, when SelectedValue is still a
        ' DataRowView.
        If cb.SelectedValue.ToString = "System.Data.DataRowView" Then Exit Sub
        ' The combo index was used only for the checks above. From here on Fila is the grid row
        ' being edited.
        Fila = grdPoliza.CurrentRow.Index
        Dim sCampoSync As String

        ' The combo text is matched against the account-number field when editing the number
        ' column, and against the name field otherwise.
        If grdPoliza.CurrentCell.ColumnIndex <> colNumCuenta.Index Then sCampoSync = colNomCuenta.DisplayMember Else sCampoSync = colNumCuenta.DisplayMember

        Try
            boEnProceso = True
            ' Single quotes are doubled so the typed text cannot break the Select filter.
            Dim dRow() As DataRow = dsCC.Tables("Catalogo_Cuentas").Select(sCampoSync & " = '" & cb.Text.Replace("'", "''") & "'")
            If dRow IsNot Nothing Then
                If dRow.Length > 0 Then
                    ' Each cell is written only when it is empty or differs from the catalog
                    ' value.
                    If grdPoliza.Rows(Fila).Cells(colNomCuenta.Index).Value Is Nothing Then
                        If grdPoliza.Rows(Fila).Cells(colNomCuenta.Index).Value IsNot dRow(0).Item("NomCta") Then
                            grdPoliza.Rows(Fila).Cells(colNomCuenta.Index).Value = dRow(0).Item("NomCta")
                        End If
                    ElseIf grdPoliza.Rows(Fila).Cells(colNomCuenta.Index).Value <> dRow(0).Item("NomCta") Then
                        grdPoliza.Rows(Fila).Cells(colNomCuenta.Index).Value = dRow(0).Item("NomCta")
                    End If
                    If grdPoliza.Rows(Fila).Cells(colNumCuenta.Index).Value Is Nothing Then
                        If grdPoliza.Rows(Fila).Cells(colNumCuenta.Index).Value IsNot dRow(0).Item("NumCta") Then
                            grdPoliza.Rows(Fila).Cells(colNumCuenta.Index).Value = dRow(0).Item("NumCta")
                        End If
                    ElseIf grdPoliza.Rows(Fila).Cells(colNumCuenta.Index).Value <> dRow(0).Item("NumCta") Then
                        grdPoliza.Rows(Fila).Cells(colNumCuenta.Index).Value = dRow(0).Item("NumCta")
                    End If
                    grdPoliza.Rows(Fila).Cells(colIdCta.Name).Value = dRow(0).Item("IdCta")
                    If grdPoliza.Rows(Fila).Cells(colIdMovPol.Index).Value Is Nothing Then
                        ' A new row gets a negative ID from its position: row 0 gets -1 and row 3
                        ' gets -4. An existing ID is never overwritten.
                        grdPoliza.Rows(Fila).Cells(colIdMovPol.Index).Value = (Fila + 1) * -1
                    End If
                    ' A valid account was found, so earlier error marks on the ID, number and name
                    ' cells are cleared.
                    grdPoliza.Rows(Fila).Cells(colIdMovPol.Index).ErrorText = ""
                    grdPoliza.Rows(Fila).Cells(colNumCuenta.Index).ErrorText = ""
                    grdPoliza.Rows(Fila).Cells(colNomCuenta.Index).ErrorText = ""
                End If
            End If
            boEnProceso = False
            ' The row and the Concepto column name are stored in shared fields, and Timer4 is
            ' started. The move to that column is left to the timer's handler.
            iFilaSelect = Fila
            sCampoTab = colConcepto.Name
            Timer4.Enabled = True
        Catch ex As Exception
            MsgBox("Error al validar los datos de la selección de la cuenta. " & ex.Message, MsgBoxStyle.Critical, Me.Text)
            ' The flag is also cleared on error, so later selections are not ignored.
            boEnProceso = False
        End Try
    End Sub

    Private Sub grd_cb_DropDown(sender As Object, e As EventArgs)
        If boEnProceso Then Exit Sub
    End Sub

    Private Sub grd_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' boKeyPress is set when PreviewKeyDown has already moved the cell. This Enter is then
            ' swallowed and the flag cleared, so the cursor moves only once.
            If boKeyPress Then
                e.Handled = True
                e.SuppressKeyPress = True
                boKeyPress = False
            Else
                Dim boEnter As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter And e.Modifiers = Keys.Shift)
                Dim iR, iC As Integer
                iR = grdPoliza.CurrentCell.RowIndex
                iC = grdPoliza.CurrentCell.ColumnIndex
                If boEnter Then
                    iC -= 1
                    ' Shift+Enter moves one column back, but never below column 1.
                    If iC < 1 Then iC = 1
                Else
                    ' From the debit column, a filled debit skips the next column. Example: debit
                    ' at column 4 holding 100 moves to column 6, and an empty debit moves to 5.
                    If iC = colDebe.Index Then
                        If Not IsNothing(grdPoliza.CurrentCell.Value) Then
                            If grdPoliza.CurrentCell.Value.ToString <> "" Then
                                iC += 2
                            Else
                                iC += 1
                            End If
                        Else : iC += 1
                        End If
                    Else : iC += 1
                    End If

                    ' Past the last column the cursor wraps to the account-number column of the
                    ' next row. On the last row it stays on the same row.
                    If iC >= grdPoliza.ColumnCount Then
                        iC = colNumCuenta.Index
                        If grdPoliza.RowCount - 1 > iR Then iR += 1
                    End If
                End If
                grdPoliza.CurrentCell = grdPoliza.Rows(iR).Cells(iC)
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' KeyData includes modifiers, so only a plain Enter gets here, and boEnter is always False.
    ''' The column rules match KeyDown.
    ''' </summary>
    Private Sub grd_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
        If e.KeyData = Keys.Enter Then
            Dim boEnter As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter And e.Modifiers = Keys.Shift)
            Dim iR, iC As Integer
            iR = grdPoliza.CurrentCell.RowIndex
            iC = grdPoliza.CurrentCell.ColumnIndex
            If boEnter Then
                iC -= 1
                If iC < 1 Then iC = 1
            Else
                If iC = colDebe.Index Then
                    If Not IsNothing(grdPoliza.CurrentCell.Value) Then
                        If grdPoliza.CurrentCell.Value.ToString <> "" Then
                            iC += 2
                        Else
                            iC += 1
                        End If
                    Else : iC += 1
                    End If
                Else : iC += 1
                End If

                If iC >= grdPoliza.ColumnCount Then
                    iC = colNumCuenta.Index
                    If grdPoliza.RowCount - 1 > iR Then iR += 1
                End If
            End If
            ' Makes the grid treat Enter as an input key, so KeyDown still fires. There boKeyPress
            ' stops a second move.
            e.IsInputKey = True
            boKeyPress = True
            ' Timer3 is started together with the flag. The current cell is then moved by this
            ' handler.
            Timer3.Enabled = True
            grdPoliza.CurrentCell = grdPoliza.Rows(iR).Cells(iC)
        End If
    End Sub

    ''' <summary>
    ''' Forwards the edit control's validation to the grid's Validating handler.
    ''' </summary>
    Private Sub grd_tx_CellValidating(sender As Object, e As CancelEventArgs)
        Call grdPoliza_Validating(sender, e)
    End Sub

    Private Sub grd_tx_Enter(sender As Object, e As EventArgs)
        ' The cell handlers receive Nothing as event data here, so they must not rely on e.
        Dim ee As DataGridViewCellEventArgs = Nothing
        Call grdPoliza_CellEnter(sender, ee)
    End Sub

    Private Sub grd_tx_Leave(sender As Object, e As EventArgs)
        Dim ee As DataGridViewCellEventArgs = Nothing
        Call grdPoliza_CellLeave(sender, ee)
    End Sub

    ''' <summary>
    ''' Only a double-click on a filled account number or name cell, in a row with an account
    ''' number, opens the account lookup.
    ''' </summary>
    Private Sub grdPoliza_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdPoliza.CellDoubleClick
        If grdPoliza.CurrentCell Is Nothing Then Exit Sub
        If grdPoliza.CurrentCell.Value Is Nothing Then Exit Sub
        If e.ColumnIndex <> colNumCuenta.Index And e.ColumnIndex <> colNomCuenta.Index Then Exit Sub
        If grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colNumCuenta.Name).Value Is Nothing Then Exit Sub

        Dim lID As Integer = grdPoliza.Rows(grdPoliza.CurrentRow.Index).Cells(colIdCta.Name).Value

        ' Uses the form's default instance. If it is already open it is brought forward, otherwise
        ' it is shown as an MDI child of the menu.
        If Application.OpenForms.OfType(Of Form)().Contains(frmCC_Consulta) Then
            frmCC_Consulta.Select()
        Else
            frmCC_Consulta.MdiParent = frmAP_Menu
            frmCC_Consulta.Show()
        End If
        ' Selects the row's account ID in the lookup form, whether it was just opened or already
        ' open.
        frmCC_Consulta.subSelecciona(lID)

    End Sub

End Class

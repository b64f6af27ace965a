' Validates and formats the company phone number, closes the form from a timer, and runs the
' form's start-up load. Two flags are shared. boEnProceso blocks re-entry and boModificar enables
' editing, and Timer1_Tick sets both before closing so the phone check stands aside. subCtrIni
' uses an inverted result: True means failure and False means success. It loads the company
' datasets, brings the stored account count into line, binds the account combos, arranges layout
' and only then calls subCargarDatos and subVerificarEstado.
Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    '17/Jul/2013

    '11/Nov/2011

    '31/Mar/2013

    '28/Ene/2016

    Private Sub txEM_Tel_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txEM_Tel.Validating

        ' The check is skipped while another step holds boEnProceso or when editing is off, which
        ' is the state Timer1_Tick leaves before closing.
        If boEnProceso Or Not boModificar Then Exit Sub

        ' Raised before Text may be reassigned, so any handler that tests boEnProceso exits early
        ' until the flag is cleared below.
        boEnProceso = True

        If txEM_Tel.Text <> "" Then

            Dim sTel As String
            sTel = CS_SoloNumeros(txEM_Tel.Text)

            ' The length counts sTel, not the typed text. When it is under 10, e.Cancel keeps
            ' focus in the box, and the flag is still cleared below because there is no early
            ' exit.
            If sTel.Length < 10 Then
                MsgBox("Número telefónico no VALIDO debe tener al menos " & Format(10, "0") & " caracteres numéricos (incluye claves de larga distancia)" &
                       ", Favor de Verificar...", MsgBoxStyle.Information, Me.Text)
                e.Cancel = True
            Else

                ' Only an entry that CS_SoloNumeros returned unchanged is regrouped; any entry it
                ' altered stays exactly as typed.
                If sTel = txEM_Tel.Text Then
                    ' The city is compared in upper case, so "Zapopan" and "ZAPOPAN" take the same
                    ' two-digit grouping.
                    If UCase(txEM_Cd.Text) = "MONTERREY" Or UCase(txEM_Cd.Text) = "GUADALAJARA" Or
                       UCase(txEM_Cd.Text) = "MEXICO" Or UCase(txEM_Cd.Text) = "MÉXICO" Or UCase(txEM_Cd.Text) = "D.F." Or
                       UCase(txEM_Cd.Text) = "ZAPOPAN" Or UCase(txEM_Cd.Text) = "TONALA" Or UCase(txEM_Cd.Text) = "TLAQUEPAQUE" Then

                        ' For example, 8112345678 gives Mid(1,2)="81", Mid(3,4)="1234" and
                        ' Mid(7)="5678", so the box shows 81-1234-5678.
                        txEM_Tel.Text = Mid(sTel, 1, 2) & "-" & Mid(sTel, 3, 4) & "-" & Mid(sTel, 7)
                    Else
                        ' For example, 6141234567 gives 614-123-4567. The last group takes
                        ' everything from position 7 on, so a 12-digit entry ends with a 6-digit
                        ' group.
                        txEM_Tel.Text = Mid(sTel, 1, 3) & "-" & Mid(sTel, 4, 3) & "-" & Mid(sTel, 7)
                    End If
                End If
            End If
        End If

        boEnProceso = False

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Both flags are set before Close so that a Validating event raised while the form closes
        ' leaves txEM_Tel at its first test.
        boEnProceso = True
        boModificar = False

        Me.Close()

    End Sub

    ''' <summary>
    ''' A True result from any pfr helper returns True at once with no message here. A runtime error
    ''' or a missing dataset falls to L_subCtrIni_Err, which shows sError.
    ''' </summary>
    Private Function subCtrIni() As Boolean

        ' Every runtime error jumps to the handler, and the message then carries whichever sError
        ' text was set at that moment.
        On Error GoTo L_subCtrIni_Err

        Dim sError As String
        sError = "Error al cargar los datos iniciales de la pantalla de empresas"


        If pfrEM_DataSet(adapterEMA_EM, dsEMA_EM) Then Return True

        If pfrSEM_DataSet(adapterSEM_EM, dsSEM_EM) Then Return True


        ' If either dataset is still Nothing, the specific text is set and control falls through
        ' to the handler label. There Err.Number is 0, so only that text is shown.
        If dsEMA_EM Is Nothing Then
            sError = "No ha sido posible cargar los datos de la empresa"
        Else
            If dsSEM_EM Is Nothing Then
                sError = "No ha sido posible cargar los datos del controlador de la empresa"
            Else

                '28/Ene/2016 ¿Empresa de un solo ejercicio?
                boUnicoEjercicio = pfrSEM_Ejercicios() < 2

                '05/Abr/2012 actualizar Num Cuentas
                Dim lCC_Cuentas, lNumCtasActL As Long
                ' pfrCC_Cuentas gives the current account count, which is checked against the
                ' CantCuentas value stored on the company row.
                lCC_Cuentas = pfrCC_Cuentas()
                lNumCtasActL = 0

                ' Rows.Find needs a primary key on "Empresa". If no row has key 1, row is Nothing,
                ' the next line raises an error and the handler runs.
                Dim row As DataRow = dsEMA_EM.Tables("Empresa").Rows.Find(1)
                ' A null count is read as 0. For example, a null stored value with 25 accounts
                ' leads to writing 25.
                If Not IsDBNull(row("CantCuentas")) Then
                    lNumCtasActL = CLng(row("CantCuentas"))
                End If

                If lCC_Cuentas <> lNumCtasActL Then

                    row.BeginEdit()
                    row("CantCuentas") = lCC_Cuentas
                    row.EndEdit()

                    ' Creating the builder ties it to adapterEMA_EM, so Update can produce the
                    ' UPDATE command for the edited row.
                    Dim cb As New OleDb.OleDbCommandBuilder(adapterEMA_EM)
                    adapterEMA_EM.Update(dsEMA_EM, "Empresa")

                    ' After the write, the row is marked unchanged so a later Update does not send
                    ' it again.
                    dsEMA_EM.AcceptChanges()

                End If
                row = Nothing


                '20/Mar/2010 CARGAR combos
                pfrEM_ISR_Niveles_Determina(cbCC_NivelDetermanaISR)


                '<SECC_Combos_S>
                Dim dsCmb As DataSet

                '11/Nov/2011 Combos Cuentas: LIMPIAR
                cbCP_BancoAsoc.DataSource = Nothing

                ' Each combo is unbound before rebinding. When there are no accounts, every combo
                ' stays empty.
                cbCP_Num_IVA_AC.DataSource = Nothing
                cbCP_Nom_IVA_AC.DataSource = Nothing

                cbCP_Num_IVA_AP.DataSource = Nothing
                cbCP_Nom_IVA_AP.DataSource = Nothing

                cbCP_Num_IVA_TR.DataSource = Nothing
                cbCP_Nom_IVA_TR.DataSource = Nothing

                cbCP_Num_IVA_TP.DataSource = Nothing
                cbCP_Nom_IVA_TP.DataSource = Nothing


                '18/Oct/2011
                cbCta_Ingresos1.DataSource = Nothing
                cbCta_Ingresos2.DataSource = Nothing

                cbCta_Costos1.DataSource = Nothing
                cbCta_Costos2.DataSource = Nothing

                '31/Mar/2013 
                IdBanco = 0
                ' These ids are zeroed each time the combos are cleared, whether or not they are
                ' rebound.
                IdCP_Num_IVA_AC = 0
                IdCP_Num_IVA_AP = 0
                IdCP_Num_IVA_TP = 0
                IdCP_Num_IVA_TR = 0

                IdCtaIng = 0
                IdCtaPV_Cost = 0

                If lCC_Cuentas > 0 Then

                    ' This runs before the loads below that filter on Afectable, and a True result
                    ' aborts the start-up.
                    If pfrCC_Afectables(True, Me.Name) Then Return True

                    'Cargando los Combos con Info de las Cuentas

                    '11/Nov/2011

                    '** /ACT/ **
                    'Cta Detalle 1, Afectable:  incluye Cta Acreedores Por IVA
                    'Cta Detalle 2, Afectable:  incluye Cta Acreedores Por IVA
                    ' (solo Activos)
                    dsCmb = New DataSet
                    ' Each combo pair gets its own DataSet. Both combos of a pair share one
                    ' DataTable, so they share a position and picking a number also selects the
                    ' matching name.
                    If pfrCC_DataSet2(dsCmb, "Afectable = -1 AND TipoCuenta = 'Act'") Then Return True

                    cbCP_Num_IVA_AC.DisplayMember = "NumCta"
                    cbCP_Num_IVA_AC.ValueMember = "IdCta"
                    cbCP_Num_IVA_AC.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    cbCP_Nom_IVA_AC.DisplayMember = "NomCta"
                    cbCP_Nom_IVA_AC.ValueMember = "IdCta"
                    cbCP_Nom_IVA_AC.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    dsCmb.Dispose()
                    dsCmb = Nothing


                    'Cta Detalle 1, Afectable:  incluye Cta Acreedores Por IVA
                    'Cta Detalle 2, Afectable:  incluye Cta Acreedores Por IVA
                    ' (solo Activos)
                    dsCmb = New DataSet
                    ' The filter repeats the AC one, but the new DataSet keeps the AP pair's
                    ' selection independent of the AC pair.
                    If pfrCC_DataSet2(dsCmb, "Afectable = -1 AND TipoCuenta = 'Act'") Then Return True

                    cbCP_Num_IVA_AP.DisplayMember = "NumCta"
                    cbCP_Num_IVA_AP.ValueMember = "IdCta"
                    cbCP_Num_IVA_AP.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    cbCP_Nom_IVA_AP.DisplayMember = "NomCta"
                    cbCP_Nom_IVA_AP.ValueMember = "IdCta"
                    cbCP_Nom_IVA_AP.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    dsCmb.Dispose()
                    dsCmb = Nothing


                    '** /PAS/ **
                    'Cta Detalle 1, Afectable:  incluye Cta Acreedores Por IVA
                    'Cta Detalle 2, Afectable:  incluye Cta Acreedores Por IVA
                    ' (solo Pasivos)
                    dsCmb = New DataSet
                    ' This is the same pattern with liability ('Pas') accounts, bound to the TP
                    ' pair.
                    If pfrCC_DataSet2(dsCmb, "Afectable = -1 AND TipoCuenta = 'Pas'") Then Return True

                    cbCP_Num_IVA_TP.DisplayMember = "NumCta"
                    cbCP_Num_IVA_TP.ValueMember = "IdCta"
                    cbCP_Num_IVA_TP.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    cbCP_Nom_IVA_TP.DisplayMember = "NomCta"
                    cbCP_Nom_IVA_TP.ValueMember = "IdCta"
                    cbCP_Nom_IVA_TP.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    dsCmb.Dispose()
                    dsCmb = Nothing


                    'Cta Detalle 1, Afectable:  incluye Cta Acreedores Por IVA
                    'Cta Detalle 2, Afectable:  incluye Cta Acreedores Por IVA
                    ' (solo Pasivos)
                    dsCmb = New DataSet
                    ' A separate liability DataSet for the TR pair keeps its position apart from
                    ' the TP pair.
                    If pfrCC_DataSet2(dsCmb, "Afectable = -1 AND TipoCuenta = 'Pas'") Then Return True

                    cbCP_Num_IVA_TR.DisplayMember = "NumCta"
                    cbCP_Num_IVA_TR.ValueMember = "IdCta"
                    cbCP_Num_IVA_TR.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    cbCP_Nom_IVA_TR.DisplayMember = "NomCta"
                    cbCP_Nom_IVA_TR.ValueMember = "IdCta"
                    cbCP_Nom_IVA_TR.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    dsCmb.Dispose()
                    dsCmb = Nothing


                    '** /Cuentas de Ingresos/ **
                    'muestra solo ingresos

                    '09/Jun/2009
                    'Estruc Cta Predef
                    'Ingresos y costos:             Agregar, cuenta 99999

                    '01/Oct/2023
                    'Módulo Facturación: 
                    ' guardar conf a nivel DIARIO de Facturas : 
                    '   Reporte en automático: Ventas Netas x Día
                    '   Factura Genérica, "Público en General"
                    'para esa cuenta se necesita info de Afectable/IdTemp1 (En Póliza)

                    dsCmb = New DataSet

                    ' In "NDia" mode, pfrCC_EnPoliza runs first. The filter then admits
                    ' non-afectable income accounts plus afectable ones with IdTemp1 = 0; an
                    ' afectable account with IdTemp1 = 1 is left out.
                    If sCP_ImpCFDI_ManejoDIA = "NDia" Then

                        pfrCC_EnPoliza()
                        If pfrCC_DataSet2(dsCmb, "(Afectable = 0 OR (Afectable = -1 AND IdTemp1 = 0)) AND TipoCuenta = 'Ing' ") Then Return True

                    Else

                        If pfrCC_DataSet2(dsCmb, "Afectable = -1 AND TipoCuenta = 'Ing'") Then Return True

                    End If

                    cbCta_Ingresos1.DisplayMember = "NumCta"
                    cbCta_Ingresos1.ValueMember = "IdCta"
                    cbCta_Ingresos1.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    cbCta_Ingresos2.DisplayMember = "NomCta"
                    cbCta_Ingresos2.ValueMember = "IdCta"
                    cbCta_Ingresos2.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    dsCmb.Dispose()
                    dsCmb = Nothing


                    '** /Cuentas de Costo/ **
                    'muestra solo costos y gastos

                    '09/Jun/2009
                    'Estruc Cta Predef
                    'Ingresos y costos:             Agregar, cuenta 99999

                    '28/Ene/2016 NO Afectables

                    dsCmb = New DataSet

                    ' Afectable cost and expense accounts appear only when the mode is not "NDia"
                    ' and the box is ticked. Any other combination, such as "NDia" with the box
                    ' ticked, lists non-afectable ones. The box is read before subCargarDatos
                    ' runs.
                    If sCP_ImpCFDI_ManejoDIA <> "NDia" And chkCP_ImpCFDI_MovFormaPago.Checked Then
                        If pfrCC_DataSet2(dsCmb, "Afectable = -1 AND (TipoCuenta = 'Cos' OR TipoCuenta = 'Gas')") Then Return True
                    Else
                        If pfrCC_DataSet2(dsCmb, "Afectable = 0 AND (TipoCuenta = 'Cos' OR TipoCuenta = 'Gas')") Then Return True
                    End If

                    cbCta_Costos1.DisplayMember = "NumCta"
                    cbCta_Costos1.ValueMember = "IdCta"
                    cbCta_Costos1.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    cbCta_Costos2.DisplayMember = "NomCta"
                    cbCta_Costos2.ValueMember = "IdCta"
                    cbCta_Costos2.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    dsCmb.Dispose()
                    dsCmb = Nothing


                    '<SECC_M_PolCust_Detalle_CR_S>
                    dsCmb = New DataSet
                    'si fuera de crédito, solo las cuentas afectables asociadas a Bco o IDCaja
                    '06/Jul/2018 Datos 4

                    If pfrCC_DataSet4(dsCmb, "Catalogo_Cuentas.Afectable = True AND " &
                                      "(Catalogo_Cuentas.CtaEspecial = 'BAN.A' OR Catalogo_Cuentas.CtaEspecial = 'CAJ.A')", True, False) Then Return True

                    ' Only the name combo is bound, using afectable accounts whose CtaEspecial is
                    ' 'BAN.A' or 'CAJ.A'.
                    cbCP_BancoAsoc.DisplayMember = "NomCta"
                    cbCP_BancoAsoc.ValueMember = "IdCta"
                    cbCP_BancoAsoc.DataSource = dsCmb.Tables("Catalogo_Cuentas")

                    dsCmb.Dispose()
                    dsCmb = Nothing
                    '</SECC_M_PolCust_Detalle_CR_E>

                End If

                '</SECC_Combos_E>

                '07/Jun/2008

                panCC_CarBloq.Top = cmdCC_CarBloq1.Top
                ' The panel is aligned with cmdCC_CarBloq1 and starts hidden.
                panCC_CarBloq.Visible = False

                chlCC_ManejoBloq.Visible = False
                chkCC_Coprop.Visible = False

                '1ra Sección

                cbCC_Formato.Width = txCC_Formato.Width

                '06/Ago/2010
                cbCC_ManejoBloq.Width = txCC_ManejoBloq.Width

                ' Each combo takes the width of its paired text box.
                cbCP_TipoPolPred.Width = txCP_TipoPolPred.Width

                '26/Jun/2009
                cbCP_BancoAsoc.Width = txCP_BancoAsoc.Width

                '04/Dic/2013
                chkCP_ImpCFDI_MovFormaPago.Visible = False

                ' Both CFDI check boxes are hidden on every load.
                chkCP_ImpCFDI_PublicoGeneralPorNombre.Visible = False


                '*** MOSTRAR LOS DATOS DE LA EMPRESA EN PANTALLA ***
                subCargarDatos()

                '15/Ene/2010
                subVerificarEstado()

                ' False is returned only after subCargarDatos and subVerificarEstado have run.
                Return False

            End If
        End If

' The handler is reached either by a runtime error or by the fall-through when a dataset is
' missing.
L_subCtrIni_Err:
        ' The error number and description are appended only for a real runtime error.
        If Err.Number <> 0 Then sError = sError & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(sError, MsgBoxStyle.Critical, Me.Text)

        ' Every path through the handler reports failure.
        Return True

    End Function

End Class

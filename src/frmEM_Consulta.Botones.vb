' Handles the button, load, close and resize events of the company screen. The largest handler
' replaces the company's empty account catalog with a predefined template. It first writes a fixed
' account format into the company row held in both dsEMA_EM and dsSEM_EM. It then drops and
' recreates the Catalogo_Cuentas table, copies the template rows in, refreshes shared settings and
' opens the catalog screen. The boModificar flag is set by Modificar, cleared by Deshacer and
' Eliminar, and checked by the Closing handler before the form may close. Helper functions such as
' pfrCC_DataSet are treated as a stop signal when they return True, so callers exit at that point.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports ACEcalCore.DSdb
Partial Public Class frmEM_Consulta
    Inherits Form

    ''' <summary>
    ''' Shared by both load buttons: cmdCargarCatalogo2 selects template table CC_F04 and any other
    ''' sender keeps CC_F01. The table name then drives the source table, the confirmation text and
    ''' the VerCodAgrup value.
    ''' </summary>
    Private Sub cmdCargarCatalogo_Click(sender As System.Object, e As System.EventArgs) Handles cmdCargarCatalogo1.Click, cmdCargarCatalogo2.Click
        ' Every runtime error jumps to Error_, which shows sTXT_Error. That text is reassigned
        ' before each stage, so the message names the stage that failed.
        On Error GoTo Error_
        Dim sTXT_Error As String = "Error al cargar el Catálogo de Cuentas de la empresa actual"
        Dim Adapter As New OleDbDataAdapter
        Dim ds As New DataSet
        Dim cmd As Button = CType(sender, Button)
        Dim oCtas As String = "CC_F01"
        If cmd.Name = cmdCargarCatalogo2.Name Then oCtas = "CC_F04"

        ' A True return ends the handler silently, with no message of its own.
        If modEMA.pfrCC_DataSet(Adapter, ds) Then Exit Sub
        ' The current table is dropped further down, so the load is refused if it holds even one
        ' account.
        If ds.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
            MsgBox("Existen cuentas en el Catálogo de Cuentas actual por lo tanto no se puede realizar este procedimiento, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
            GoTo Salir_
        End If

        sTXT_Error = "Error al cargar el Catálogo de Cuentas de la empresa predeterminado"
        Dim Adapter_DB As New OleDbDataAdapter
        Dim ds_DB As New DataSet
        If pfrEMS_CC_DataSet(Adapter_DB, ds_DB, oCtas) Then Exit Sub
        If ds_DB.Tables(oCtas).Rows.Count < 1 Then
            MsgBox("No existen cuentas en el Catálogo de Cuentas PREDETERMINADO, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
            GoTo Salir_
        End If

        Dim TXT As String
        Dim r_From As DataRow
        Dim r_To As DataRow
        Dim cb_From As OleDbCommandBuilder
        Dim cb_To As OleDbCommandBuilder

        ' The open forms are scanned only when more than two are open. If the catalog screen is
        ' among them the load is refused, because its table is about to be rebuilt.
        If Application.OpenForms.Count > 2 Then
            Dim frm As Form
            For Each frm In Application.OpenForms
                If frm Is frmCC_Consulta Then
                    MsgBox("No es posible modificar la configuración del Catálogo de Cuentas mientras se encuentre abierta la pantalla de la ""Consulta del Catálogo de Cuentas"", favor de cerrar la pantalla e intentar nuevamente", MsgBoxStyle.Critical, Me.Text)
                    GoTo Salir_
                End If
            Next
        End If

        TXT = cmd.Text
        ' Removes "Cargar" from the caption without regard to case. A caption "Cargar Catálogo X"
        ' yields the question "¿ Desea cargar el  Catálogo X ?".
        TXT = Replace(TXT, "Cargar", "", 1, -1, CompareMethod.Text)
        If MsgBox("¿ Desea cargar el " & TXT & " ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, cmdCargarCatalogo1.Text) <> MsgBoxResult.Yes Then Exit Sub

        sTXT_Error = "Error al cargar los datos de la empresa"
        ' Rows.Find needs a primary key on Empresa and returns Nothing when key 1 is absent. In
        ' that case the BeginEdit below raises an error that lands in Error_.
        r_From = dsEMA_EM.Tables("Empresa").Rows.Find(1)
        r_To = dsSEM_EM.Tables("Empresa").Rows.Find(1)
        r_From.BeginEdit()
        r_To.BeginEdit()
        ' Fixed format: three blocks of 3, 2 and 3 numeric characters (3+2+3 = 8 = CC_CarTot),
        ' shown as XXX-XX-XXX. The same values go to both rows so the two stores agree.
        r_From("CC_Formato") = "XXX-XX-XXX"
        r_To("CC_Formato") = "XXX-XX-XXX"
        r_From("CC_Bloq") = 3
        r_To("CC_Bloq") = 3
        r_From("CC_CarTot") = 8
        r_To("CC_CarTot") = 8
        r_From("CC_CarBloq") = "3, 2, 3"
        r_To("CC_CarBloq") = "3, 2, 3"
        r_From("CC_ManejoBloq") = "BN"
        r_To("CC_ManejoBloq") = "BN"
        r_From("CC_TipoCar") = "NU"
        r_To("CC_TipoCar") = "NU"
        r_From("CC_Config") = True
        r_To("CC_Config") = True
        r_From("CC_Config") = True
        r_To("CC_Config") = True
        r_From.EndEdit()
        r_To.EndEdit()

        ' The command builder derives the UPDATE command from the adapter's SELECT and must exist
        ' before Update is called.
        cb_From = New OleDbCommandBuilder(adapterEMA_EM)
        adapterEMA_EM.Update(dsEMA_EM, "Empresa")
        cb_To = New OleDbCommandBuilder(adapterSEM_EM)
        adapterSEM_EM.Update(dsSEM_EM, "Empresa")

        ' Both company datasets are reloaded after the save, before the catalog table is touched.
        If pfrEM_DataSet(adapterEMA_EM, dsEMA_EM) Then Exit Sub
        If pfrSEM_DataSet(adapterSEM_EM, dsSEM_EM) Then Exit Sub

        sTXT_Error = "Error al ELIMINAR el Catálogo de Cuentas actual"
        ' Dropping the table discards every account, which is why the empty-catalog check above
        ' must pass first.
        TXT = "DROP TABLE Catalogo_Cuentas"
        Dim cmdEMA As New OleDbCommand(TXT, cnnEMA)
        cmdEMA.ExecuteNonQuery()

        sTXT_Error = "Error al crear el nuevo Catálogo de Cuentas"
        ' IdCta is a COUNTER primary key, so the database numbers the rows itself. This is why the
        ' copy loop below never writes IdCta.
        TXT = "CREATE TABLE Catalogo_Cuentas (IdCta COUNTER CONSTRAINT indiceprim PRIMARY KEY, TipoCuenta TEXT(6), " &
           "NumCta TEXT(100), NomCta TEXT(200), IdSubCtaDe LONG, SubCtaDe TEXT(100), Nivel LONG, Acredora LOGICAL, " &
           "CC_ManejoReportes TEXT(2), CodAgrup TEXT(10), Detalle LOGICAL, MayorDe LOGICAL, Afectable LOGICAL, " &
           "CtaEspecial TEXT(6), MovEj INTEGER, F_Alta DATE, F_Baja DATE, F_Elim DATE, F_Mod DATE, " &
           "Exportar LOGICAL, Exportado LOGICAL, RFC TEXT(15), IdCtaAsoc LONG, BancoClave TEXT(3), " &
           "DatosAdd1 TEXT(50), IdTipoProv TEXT(2), IdTipoOp TEXT(4), IdFiscal TEXT(50), " &
           "Pais_IVA TEXT(2), GastoCombustible LOGICAL, " &
           "IVA_Porc DOUBLE, IVA_Retencion DOUBLE, IVA_NoDeducible DOUBLE, " &
           "NivelTipoCuenta INTEGER, NivelSistema INTEGER, " &
           "ISR_Integra INTEGER, IdTemp1 LONG, IdTemp2 LONG, IdTemp3 LONG, " &
           "FactorAplicacion DOUBLE, CoPropiedad LOGICAL, VerCodAgrup INTEGER)"
        cmdEMA = New OleDbCommand(TXT, cnnEMA)
        cmdEMA.ExecuteNonQuery()

        sTXT_Error = "Error al guardar los datos del nuevo Catálogo de Cuentas"
        ' Refills the same adapter and dataset so they carry the new, empty table's schema.
        If pfrCC_DataSet(Adapter, ds) Then Exit Sub
        Dim cb As New OleDbCommandBuilder(Adapter)
        Dim i As Integer = 0
        Dim r_Add As DataRow
        Dim r_DB As DataRow
        Dim c As DataColumn
        ' Each template row is copied column by column, skipping IdCta. Every template column name
        ' must also exist in Catalogo_Cuentas, or the assignment raises an error.
        For Each r_DB In ds_DB.Tables(oCtas).Rows
            r_Add = ds.Tables("Catalogo_Cuentas").NewRow
            r_Add.BeginEdit()
            i += 1
            For Each c In ds_DB.Tables(oCtas).Columns
                If c.ColumnName <> "IdCta" Then r_Add(c.ColumnName) = r_DB(c.ColumnName)
            Next
            ' A missing parent id becomes 0, and a missing or "0" parent number becomes "-".
            If IsDBNull(r_Add("IdSubCtaDe")) Then r_Add("IdSubCtaDe") = 0
            If IsDBNull(r_Add("SubCtaDe")) OrElse r_Add("SubCtaDe") = "0" Then r_Add("SubCtaDe") = "-"
            ' Records which template was used: 4 for CC_F04 and 1 otherwise.
            r_Add("VerCodAgrup") = If(oCtas = "CC_F04", 4, 1)
            r_Add.EndEdit()
            ds.Tables("Catalogo_Cuentas").Rows.Add(r_Add)
            ' Each row is saved and accepted on its own. An error midway leaves the earlier rows
            ' stored and goes to Error_.
            Adapter.Update(ds, "Catalogo_Cuentas")
            ds.AcceptChanges()
        Next
        ' The refill makes the row count reflect what is in the database. That count is then
        ' stored as CantCuentas in both company rows.
        Adapter.Fill(ds, "Catalogo_Cuentas")
        r_From.BeginEdit()
        r_To.BeginEdit()
        r_From("CantCuentas") = ds.Tables("Catalogo_Cuentas").Rows.Count
        r_To("CantCuentas") = ds.Tables("Catalogo_Cuentas").Rows.Count
        r_From.EndEdit()
        r_To.EndEdit()

        cb_From = New OleDbCommandBuilder(adapterEMA_EM)
        adapterEMA_EM.Update(dsEMA_EM, "Empresa")
        cb_To = New OleDbCommandBuilder(adapterSEM_EM)
        adapterSEM_EM.Update(dsSEM_EM, "Empresa")

        ' Sets the shared format settings from the saved row. The format counts as numeric unless
        ' the column named by chlCC_TipoCar.Tag holds "AL". pfrEMA_CC_Formato is then called with
        ' these settings in place.
        AP_CCF_Numerico = r_From(chlCC_TipoCar.Tag) <> "AL"
        AP_CCF_Txt = r_From("CC_Formato")
        AP_CCF_ManejoBloques = r_From("CC_ManejoBloq")
        pfrEMA_CC_Formato()

        sTXT_Error = "Error al terminar el nuevo Catálogo de Cuentas"

        r_Add = Nothing
        Adapter.Dispose()
        ds.Dispose()
        Adapter_DB.Dispose()
        Adapter_DB = Nothing
        ds_DB.Dispose()
        ds_DB = Nothing
        Dim icta As Long
        Dim sCta As Object
        Dim pcta As Long

        sTXT_Error = "Error al verificar el Catálogo de Cuentas. Paso 1.65"
        ' Post-load correction: selects rows numbered 213-00-000 whose CodAgrup is 212 or 213.
        ' Only when both exist is the 212 row renumbered to 212-00-000 and its children
        ' re-parented.
        TXT = "SELECT * FROM Catalogo_Cuentas WHERE ((NumCta = '213-00-000' AND CodAgrup = '212') OR (NumCta = '213-00-000' AND CodAgrup = '213'))"
        Adapter = New OleDbDataAdapter(TXT, cnnEMA)
        ds = New DataSet
        Adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Adapter.Fill(ds, "Catalogo_Cuentas")
        If ds.Tables("Catalogo_Cuentas").Rows.Count > 1 Then
            TXT = "UPDATE Catalogo_Cuentas SET NumCta = '212-00-000' WHERE (NumCta = '213-00-000' AND CodAgrup = '212')"
            cmdEMA = New OleDbCommand(TXT, cnnEMA)
            cmdEMA.ExecuteNonQuery()
            icta = 0
            pcta = 0
            ' icta takes the id of the CodAgrup 212 row and pcta that of the 213 row. The loop
            ' stops once both are nonzero.
            For Each sCta In ds.Tables("Catalogo_Cuentas").Rows
                If sCta("CodAgrup") = 212 Then
                    icta = sCta("IdCta")
                ElseIf sCta("CodAgrup") = 213 Then
                    pcta = sCta("IdCta")
                End If
                If icta > 0 And pcta > 0 Then Exit For
            Next
            ' Subaccounts 213.01 to 213.07 that hung under the 212 row move to the 213 row.
            If pcta > 0 Then
                TXT = "UPDATE Catalogo_Cuentas SET IdSubCtaDe = " & pcta & " WHERE (CodAgrup In('213.01', '213.02', '213.03', '213.04', '213.05', '213.06', '213.07') AND IdSubCtaDe = " & icta & ")"
                cmdEMA = New OleDbCommand(TXT, cnnEMA)
                cmdEMA.ExecuteNonQuery()
            End If
            ' Rows with CodAgrup 212.01 under the 212 row keep that parent and get its new number,
            ' 212-00-000, as SubCtaDe.
            If icta > 0 Then
                TXT = "UPDATE Catalogo_Cuentas SET IdSubCtaDe = " & icta & ", SubCtaDe = '212-00-000' WHERE (CodAgrup = '212.01' AND IdSubCtaDe In(" & icta & ", " & icta & "))"
                cmdEMA = New OleDbCommand(TXT, cnnEMA)
                cmdEMA.ExecuteNonQuery()
            End If
        End If
        Adapter.Dispose()
        ds.Dispose()
        Adapter = Nothing
        ds = Nothing

        ' Reloads this screen and notifies other screens that "Cuenta" changed. It then marks the
        ' catalog as configured and brings up the catalog screen, as an MDI child of frmAP_Menu if
        ' it is not already open.
        pfrEMA_Actualiza(0)
        subCtrIni()
        Call pfaActualiza("Cuenta", Me.Name)
        pfrCC_NivelesSistema()
        AP_CC_Config = True
        If Application.OpenForms.OfType(Of Form)().Contains(frmCC_Consulta) Then
            frmCC_Consulta.Select()
        Else
            frmCC_Consulta.MdiParent = frmAP_Menu
            frmCC_Consulta.Show()
        End If

' Single exit point, shared by the refusals above and the error handler.
Salir_:
        Exit Sub
Error_:
        MsgBox(sTXT_Error & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, cmdCargarCatalogo1.Text)
        GoTo Salir_
        Resume
    End Sub

    ''' <summary>
    ''' Shows the block-length panel, brings panCC forward and focuses the first box.
    ''' subVerificarEstado then refreshes the control states.
    ''' </summary>
    Private Sub cmdCC_CarBloq1_Click(sender As Object, e As System.EventArgs) Handles cmdCC_CarBloq1.Click
        panCC_CarBloq.Visible = True
        panCC.BringToFront()
        txCC_CarBloq1.Select()
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Moves focus to txCC_CarBloq before hiding the panel, then refreshes the control states.
    ''' </summary>
    Private Sub cmdCC_CarBloq2_Click(sender As Object, e As System.EventArgs) Handles cmdCC_CarBloq2.Click
        txCC_CarBloq.Select()
        panCC_CarBloq.Visible = False
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Shows the block-handling list; the companion button hides it again. Both refresh the control
    ''' states.
    ''' </summary>
    Private Sub cmdCC_ManejoBloq1_Click(sender As Object, e As System.EventArgs) Handles cmdCC_ManejoBloq1.Click
        chlCC_ManejoBloq.Visible = True
        subVerificarEstado()
    End Sub

    Private Sub cmdCC_ManejoBloq2_Click(sender As Object, e As System.EventArgs) Handles cmdCC_ManejoBloq2.Click
        chlCC_ManejoBloq.Visible = False
        subVerificarEstado()
    End Sub

    Private Sub cmdGuardar_Click(sender As System.Object, e As System.EventArgs) Handles cmdGuardar.Click
        subGuardarDatos()
    End Sub

    ''' <summary>
    ''' Elimina las modificaciones realizadas al registro despues de que a sido abierto para su modificación
    ''' 17/feb/2009
    ''' </summary>
    Private Sub cmdDeshacer_Click(sender As System.Object, e As System.EventArgs) Handles cmdDeshacer.Click
        ' Clears the edit flag before reloading, so pending edits are discarded and closing no
        ' longer prompts.
        boModificar = False
        subCargarDatos()
    End Sub

    Private Sub cmdEliminar_Click(sender As System.Object, e As System.EventArgs) Handles cmdEliminar.Click
        ' Deletion needs at least two fiscal years and a pfrCC_Cuentas count of at most 1. For
        ' example, a count of 2 refuses.
        Dim l As Long = pfrSEM_Ejercicios()
        ' Captured before the company is closed, so the deletion below gets the value from before
        ' the close.
        Dim sDBg_old As String = AP_DBg_EMA
        If l < 2 Then
            MsgBox("No existe ningún otro ejercicio para la empresa actual, por lo cual no es posible eliminar el ejercicio seleccionado", MsgBoxStyle.Critical, Me.Text)
            GoTo sSalir
        End If
        l = pfrCC_Cuentas()
        If l > 1 Then
            MsgBox("No es posible eliminar el ejercicio actual debido a que tiene Cuentas activas", MsgBoxStyle.Critical, Me.Text)
            GoTo sSalir
        End If
        If MsgBox("¿ Desea eliminar el ejercicio " & AP_Ejercicio & " de la empresa " & frmAP_Menu.txEmpresa.Text & " ?" & vbCrLf &
                  "Podrá generar nuevamente este ejercicio cuando lo seleccione nuevamente",
                  MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then GoTo sSalir
        ' The year and the second database path are also captured before closing and passed to the
        ' deletion.
        Dim ie As Long = AP_Ejercicio
        Dim sDBu As String = AP_DBu_EMA
        Me.Hide()
        frmAP_Menu.tsmi_EM_Cons.Checked = False
        ' Whether or not disposal throws, all four form-level adapters and datasets end up set to
        ' Nothing.
        Try
            adapterEMA_EM.Dispose()
            dsEMA_EM.Dispose()
            adapterSEM_EM.Dispose()
            dsSEM_EM.Dispose()
            adapterEMA_EM = Nothing
            dsEMA_EM = Nothing
            adapterSEM_EM = Nothing
            dsSEM_EM = Nothing
        Catch ex As Exception
            adapterEMA_EM = Nothing
            dsEMA_EM = Nothing
            adapterSEM_EM = Nothing
            dsSEM_EM = Nothing
        End Try
        ' Deletion runs only when closing returns False. The success message appears when the
        ' deletion call also returns False.
        If Not pfrEMA_Cerrar(False, Me.Name) Then
            If Not pfrEMS_Ejercicios_Eliminar(ie, sDBg_old, sDBu) Then MsgBox("El ejercicio ha sido eliminado correctamente", MsgBoxStyle.Information, "ZenroRel")
        End If
        ' Clearing the flag lets Me.Close pass the Closing prompt.
        boModificar = False
        Me.Close()
sSalir:
    End Sub

    Private Sub cmdModificar_Click(sender As System.Object, e As System.EventArgs) Handles cmdModificar.Click
        boModificar = True
        subVerificarEstado()
    End Sub

    Private Sub cmdSalir_Click(sender As System.Object, e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Si no se ha guardado algún cambio en la pantalla de Empresa, preguntar si desea guardar antes de salir
    ''' 09/ene/2009: Creación
    ''' </summary>
    Private Sub frmEM_Consulta_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' With unsaved edits, any answer but Yes cancels the close and leaves the menu item
        ' checked. Otherwise the menu item is unchecked.
        If boModificar Then
            If MsgBox("No se han guardado las modificaciones realizadas a la pantalla de Empresa" & vbCrLf &
                      "¿ Desea salir sin guardar las modificaciones realizadas ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, Me.Text) <> MsgBoxResult.Yes Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        frmAP_Menu.tsmi_EM_Cons.Checked = False
    End Sub

    ''' <summary>
    ''' When subCtrIni returns True, every panel and the toolbar are hidden and Timer1 is started.
    ''' Otherwise the layout is applied and the menu item is checked.
    ''' </summary>
    Private Sub frmEM_Consulta_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrLoad
        boModificar = False
        If subCtrIni() Then
            For Each p As Panel In Me.Controls.OfType(Of Panel)()
                p.Visible = False
            Next
            ts1.Visible = False
            Timer1.Enabled = True
        Else
            frmEM_Consulta_Resize(sender, e)
            frmAP_Menu.tsmi_EM_Cons.Checked = True
        End If
        Exit Sub

ErrLoad:
        ' Error number 94 resumes at the next statement. Any other error shows a message and
        ' leaves Load.
        If Err.Number = 94 Then
            Resume Next
        End If
        MsgBox("Error al cargar los datos de la pantalla " & Me.Text & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Enforces a minimum width of 820 and fits the tab control to the form. For example, a width
    ''' of 1000 gives tc1.Width 965.
    ''' </summary>
    Private Sub frmEM_Consulta_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        On Error GoTo ErrReajuste
        If Me.Width < 820 Then Me.Width = 820
        tc1.Width = Me.Width - 35
        tc1.Height = Me.Height - tc1.Top - 50

        panel1.Width = tp1.Width
        panel1.Height = tp1.Height
        ' The address layout is recomputed only when the RFC box is not already 13 px from the
        ' panel's right edge. For example, a panel 900 wide with a 120-wide RFC box gives Left 767
        ' and the label at 707.
        If txEM_RFC.Left <> panel1.Width - txEM_RFC.Width - 13 Then
            txEM_RFC.Left = panel1.Width - txEM_RFC.Width - 13
            lbEM_RFC.Left = txEM_RFC.Left - 60

            txEM_Nom.Width = lbEM_RFC.Left - txEM_Nom.Left - 6
            ' The street box leaves room for two NoExt label widths plus 29 px, so the exterior
            ' and interior number fields fit on its right.
            txEM_Calle.Width = txEM_Nom.Width - (lbEM_NoExt.Width * 2) - 29
            lbEM_NoExt.Left = txEM_Calle.Left + txEM_Calle.Width + 6
            txEM_NoExt.Left = lbEM_NoExt.Left + lbEM_NoExt.Width + 3
            lbEM_NoInt.Left = txEM_NoExt.Left + txEM_NoExt.Width + 9
            txEM_NoInt.Left = lbEM_NoInt.Left + lbEM_NoInt.Width + 7
            txEM_NoInt.Width = panel1.Width - txEM_NoInt.Left - 13

            txEM_Col.Width = txEM_Calle.Width
            lbEM_Mun.Left = lbEM_NoExt.Left
            txEM_Mun.Left = lbEM_Mun.Left + lbEM_Mun.Width + 10
            txEM_Mun.Width = panel1.Width - txEM_Mun.Left - 13

            txEM_Cd.Width = txEM_Calle.Width
            txEM_CP.Left = panel1.Width - txEM_CP.Width - 13
            lbEM_CP.Left = txEM_CP.Left - 37
            lbEM_Edo.Left = lbEM_NoExt.Left
            txEM_Edo.Left = txEM_NoExt.Left
            txEM_Edo.Width = lbEM_CP.Left - 6 - txEM_Edo.Left

            txEM_Tel.Width = txEM_Calle.Width
            lbEM_EMail.Left = lbEM_Mun.Left
            txEM_EMail.Left = txEM_Mun.Left
            txEM_EMail.Width = panel1.Width - txEM_EMail.Left - 13

            txEM_Regimen.Width = panel1.Width - txEM_Regimen.Left - 13

            txEM_Ubic.Width = txEM_Regimen.Left + txEM_Regimen.Width - txEM_Ubic.Left
            txEM_Ubic.Top = panel1.Height - txEM_Ubic.Height - 15
            lbEM_Ubic.Top = txEM_Ubic.Top + 3
        End If

        panCP.Width = tp4.Width
        panCP.Height = tp4.Height

        panCP_CFDI.Width = tp5.Width
        panCP_CFDI.Height = tp5.Height
        panCP_CFDI_Ctas.Width = panCP_CFDI.Width
        ' Same idea for the CFDI tab: widths are reset only when the number or name combos no
        ' longer match their expected widths.
        If txCP_Num_IVA_AC.Width <> cbCP_Num_IVA_AC.Width Or cbCP_Nom_IVA_AC.Width <> panCP_CFDI.Width - cbCP_Nom_IVA_AC.Left - 13 Then
            cbCP_Nom_IVA_AC.Width = panCP_CFDI.Width - cbCP_Nom_IVA_AC.Left - 13
            cbCP_Nom_IVA_AP.Width = cbCP_Nom_IVA_AC.Width
            cbCP_Nom_IVA_TP.Width = cbCP_Nom_IVA_AC.Width
            cbCP_Nom_IVA_TR.Width = cbCP_Nom_IVA_AC.Width
            cbCP_Num_IVA_AC.Width = txCP_Num_IVA_AC.Width
            cbCP_Num_IVA_AP.Width = txCP_Num_IVA_AP.Width
            cbCP_Num_IVA_TP.Width = txCP_Num_IVA_TP.Width
            cbCP_Num_IVA_TR.Width = txCP_Num_IVA_TR.Width
            txCP_Nom_IVA_AC.Width = cbCP_Nom_IVA_AC.Width
            txCP_Nom_IVA_AP.Width = cbCP_Nom_IVA_AP.Width
            txCP_Nom_IVA_TP.Width = cbCP_Nom_IVA_TP.Width
            txCP_Nom_IVA_TR.Width = cbCP_Nom_IVA_TR.Width

            cbCta_Ingresos1.Width = cbCP_Num_IVA_AC.Width
            cbCta_Ingresos2.Width = cbCP_Nom_IVA_AC.Width
            txCta_Ingresos1.Width = cbCta_Ingresos1.Width
            txCta_Ingresos2.Width = cbCta_Ingresos2.Width
            cbCta_Costos1.Width = cbCP_Num_IVA_AC.Width
            cbCta_Costos2.Width = cbCP_Nom_IVA_AC.Width
            txCta_Costos1.Width = cbCta_Costos1.Width
            txCta_Costos2.Width = cbCta_Costos2.Width
            ' A width of 10 is the size the click handler below sets. Once the picture has been
            ' dismissed this way, resizing no longer stretches it across the panel.
            If picCP_ImpCFDI_ManejoDIA0.Width <> 10 Then
                picCP_ImpCFDI_ManejoDIA0.Width = panCP_CFDI.Width
                picCP_ImpCFDI_ManejoDIA0.Height = panCP_CFDI.Height - panCP_CFDI.Top
            End If
        End If

        Exit Sub
' A layout error shows its message and then ends the whole application with End.
ErrReajuste:
        MsgBox("Error al dar formato a la pantalla." & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        GoTo Err_Cierra
        Resume
Err_Cierra:
        End
    End Sub

    ''' <summary>
    ''' Double-clicking the accounts panel makes the two CFDI checkboxes visible.
    ''' </summary>
    Private Sub panCP_CFDI_Ctas_DoubleClick(sender As Object, e As System.EventArgs) Handles panCP_CFDI_Ctas.DoubleClick
        chkCP_ImpCFDI_MovFormaPago.Visible = True
        chkCP_ImpCFDI_PublicoGeneralPorNombre.Visible = True
    End Sub

    ''' <summary>
    ''' Hides the picture and shrinks it to 10x10, the size the Resize handler checks before
    ''' stretching it again.
    ''' </summary>
    Private Sub picCP_ImpCFDI_ManejoDIA0_Click(sender As Object, e As System.EventArgs) Handles picCP_ImpCFDI_ManejoDIA0.Click
        picCP_ImpCFDI_ManejoDIA0.Visible = False
        picCP_ImpCFDI_ManejoDIA0.Width = 10
        picCP_ImpCFDI_ManejoDIA0.Height = 10
    End Sub

End Class

' Loads the account selected by IdCtaAct from the chart-of-accounts dataset into the consultation
' form's controls. subCargarDatos first reads configuration flags and refills the dataset. It then
' finds the account's row, retrying once with a rebuilt dataset. Next it copies each column into
' its paired combo and text box, and fills extra sections only for special account kinds: the CL,
' PV and BAN flags. boEnProceso is raised while controls change and is lowered at the end or in
' ErrPoint. subResize runs only when the account kind differs from the previous load.
Partial Public Class frmCC_Consulta
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns False after a complete load. Returns True when the account cannot be found, a
    ''' related-account query fails, or an error occurs. An empty catalog returns whatever
    ''' subNuevoRegistro gives, and a pending reload returns False after subCtrIni.
    ''' </summary>
    Private Function subCargarDatos() As Boolean
        Dim sbError As String = "Error al cargar los datos del Catalogo de Cuentas"
        Dim I As Integer = 0
        Dim boCL_Ant As Boolean
        Dim boPV_Ant As Boolean
        Dim boBAN_Ant As Boolean
        Dim drCta As DataRow
        Dim dsS As DataSet
        Dim sbFiltro As String
        Dim CatCta_Ctrl As TextBox
        ' Any runtime error jumps to ErrPoint, which appends the error number to sbError, hides
        ' the busy label, lowers boEnProceso and returns True.
        On Error GoTo ErrPoint
        If lbActualizando.Text <> "Actualizando" Then
            lbActualizando.Text = "Actualizando"
        End If
        lbActualizando.Visible = True
        ' boPV_Cost becomes True when EM_Imp_DIA is "NDia". The check on the next line runs only
        ' when that is False, so either setting enables it.
        boPV_Cost = IIf(pfrEM_Config("EM_Imp_DIA") = "NDia", True, False)
        boCoPropiedad = IIf(pfrEM_Config("CC_Coprop") = "Copr", True, False)
        If Not boPV_Cost Then boPV_Cost = IIf(pfrEM_Config("EM_PV_Cost") = "Cost", True, False)
        ' The level structure is rebuilt on each load unless CC_Niveles is set to "NAct".
        If pfrEM_Config("CC_Niveles") <> "NAct" Then Call pfrCC_NivelesSistema()
        boEnProceso = True
        iEstado = Estado.Consulta
        ' With a pending reload, only subCtrIni runs and no account data is read here.
        If boRecargar Then
            subCtrIni()
            Return False
        End If
        boPendiente = False
        boRecargar = False
        adapterEMA_CC.Fill(dsEMA_CC, "Catalogo_Cuentas")
        sbError = "Error al cargar los datos del Catalogo de Cuentas"
        If dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Count < 1 Then
            lbActualizando.Visible = False
            Return subNuevoRegistro(False)
        Else
            ' A key of zero or less means no account is chosen yet, so the first row's first
            ' column is used. For example, with IdCtaAct = 0 and a first row keyed 15, account 15
            ' is loaded.
            If IdCtaAct <= 0 Then
                IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(0)(0)
            End If
        End If
        ' Rows.Find searches by the table's primary key. IndexOf gives -1 when the row is Nothing,
        ' so iReg is only meaningful after the check below.
        drCta = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(IdCtaAct)
        iReg = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.IndexOf(drCta)
        ' An account missing from the cached data gets one more try: the adapter and dataset are
        ' disposed and rebuilt by pfrCC_DataSet. A second miss reports the problem and closes the
        ' form.
        If drCta Is Nothing Then
            adapterEMA_CC.Dispose()
            dsEMA_CC.Dispose()
            Call pfrCC_DataSet(adapterEMA_CC, dsEMA_CC)
            drCta = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(IdCtaAct)
            iReg = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.IndexOf(drCta)
            If drCta Is Nothing Then
                MsgBox("No se puede localizar los datos seleccionados", vbCritical, Me.Text)
                Me.Close()
                Return True
            End If
        End If
        lbCC_Formato.Text = "Formato : " + AP_CCF_Txt
        ' Each TextBox in panCC names its source column in Tag, and a DBNull value is shown as an
        ' empty box.
        For Each CatCta_Ctrl In panCC.Controls.OfType(Of TextBox)()
            With CatCta_Ctrl
                If Not IsDBNull(drCta.Item(CatCta_Ctrl.Tag)) Then
                    CatCta_Ctrl.Text = drCta.Item(CatCta_Ctrl.Tag)
                Else
                    CatCta_Ctrl.Text = ""
                End If
            End With
        Next
        cbCC_Num.SelectedValue = IdCtaAct
        cbCC_Nom.SelectedValue = IdCtaAct
        cbCC_CtaEspecial1.SelectedIndex = -1
        txCC_CtaEspecial.Text = ""
        ' The previous kind flags are kept so the end of the method can tell whether the layout
        ' must change.
        boCL_Ant = boCL
        boPV_Ant = boPV
        boBAN_Ant = boBAN
        I = 0
        ' A special-account value that is DBNull, "-" or empty leaves the combo unselected.
        ' Otherwise the value is selected and its index kept in I.
        If Not IsDBNull(drCta.Item(cbCC_CtaEspecial1.Tag)) AndAlso drCta.Item(cbCC_CtaEspecial1.Tag) <> "-" AndAlso drCta.Item(cbCC_CtaEspecial1.Tag) <> "" Then
            cbCC_CtaEspecial1.SelectedValue = drCta.Item(cbCC_CtaEspecial1.Tag)
            I = cbCC_CtaEspecial1.SelectedIndex
        End If
        ' Index 0 also counts as no special account. If the stored value maps to the combo's first
        ' entry, the check box stays cleared.
        If I <= 0 Then
            chkCC_CtaEspecial.Checked = False
        Else
            chkCC_CtaEspecial.Checked = True
            txCC_CtaEspecial.Text = cbCC_CtaEspecial1.Text
        End If
        If IsDBNull(drCta.Item("CtaEspecial")) Then
            boCL = False
            boPV = False
            boBAN = False
        Else
            ' "CL.A" sets boCL; "PV.A", "CST.A" or "GST.A" set boPV; "BAN.A" sets boBAN. Any other
            ' code leaves all three False.
            boCL = drCta.Item("CtaEspecial") = "CL.A"
            boPV = (drCta.Item("CtaEspecial") = "PV.A") Or (drCta.Item("CtaEspecial") = "CST.A") Or (drCta.Item("CtaEspecial") = "GST.A")
            boBAN = (drCta.Item("CtaEspecial") = "BAN.A")
        End If
        ' The Boolean column named by cbCC_AD.Tag selects item 0 when True and item 1 when False.
        cbCC_AD.SelectedIndex = IIf(drCta.Item(cbCC_AD.Tag), 0, 1)
        txCC_AD.Text = cbCC_AD.Items(cbCC_AD.SelectedIndex)
        ' Type codes map to fixed combo positions, so the combo's item order must match this list.
        ' An unknown code falls to index 0, the same as "Act".
        Select Case drCta.Item(cbCC_TipoCta.Tag)
            Case "Act" : cbCC_TipoCta.SelectedIndex = 0
            Case "Pas" : cbCC_TipoCta.SelectedIndex = 1
            Case "Cap" : cbCC_TipoCta.SelectedIndex = 2
            Case "Ing" : cbCC_TipoCta.SelectedIndex = 3
            Case "Cos" : cbCC_TipoCta.SelectedIndex = 4
            Case "Gas" : cbCC_TipoCta.SelectedIndex = 5
            Case "Ord" : cbCC_TipoCta.SelectedIndex = 6
            Case Else : cbCC_TipoCta.SelectedIndex = 0
        End Select
        txCC_TipoCta.Text = cbCC_TipoCta.Items(cbCC_TipoCta.SelectedIndex).ToString
        If IsDBNull(drCta.Item("IdSubCtaDe")) Then
            I = 0
        Else
            I = CInt(drCta.Item("IdSubCtaDe"))
        End If
        ' A positive parent id selects by value. Otherwise the text already loaded from the panel
        ' is matched, and the first item is used when no exact match exists.
        If I > 0 Then
            cbCC_SubCta1.SelectedValue = I
        Else
            I = cbCC_SubCta1.FindStringExact(txCC_SubCta1.Text)
            If I < 0 Then I = 0
            cbCC_SubCta1.SelectedIndex = I
            If I = 0 Then txCC_SubCta1.Text = cbCC_SubCta1.Text
        End If
        If cbCC_SubCta2.SelectedIndex >= 0 Then txCC_SubCta2.Text = cbCC_SubCta2.Text
        ' CASAT1 is matched by the text the panel loop placed in txCC_CASAT1, falling back to the
        ' first item.
        I = cbCC_CASAT1.FindStringExact(txCC_CASAT1.Text)
        If I < 0 Then I = 0
        cbCC_CASAT1.SelectedIndex = I
        If cbCC_CASAT2.SelectedIndex >= 0 Then txCC_CASAT2.Text = cbCC_CASAT2.Text
        If IsNumeric(txISR_Determina.Text) Then
            I = CLng(txISR_Determina.Text)
            ' IdTipoDetermina is Jet's Integer (Int16): Mono's SelectedValue compares by type.
            cbISR_Determina.SelectedValue = CShort(I)
            txISR_Determina.Text = cbISR_Determina.Text
        Else
            ' A non-numeric determination value is shown as "-".
            txISR_Determina.Text = "-"
        End If
        ' A non-numeric level is shown as "100".
        If Not IsNumeric(txNivelTipoCuenta.Text) Then txNivelTipoCuenta.Text = "100"
        dtCC_Alta.Value = drCta.Item(dtCC_Alta.Tag)
        txCC_Alta.Text = pffFecha(drCta.Item(txCC_Alta.Tag), "FSL", True)
        ' Related-account, RFC and third-party fields are cleared first, so an account of another
        ' kind never shows the previous account's values.
        txRFC.Text = ""
        txCtaAsoc1.Text = ""
        txCtaAsoc2.Text = ""
        cbCtaAsoc1.SelectedIndex = -1
        cbCtaAsoc2.SelectedIndex = -1
        cbPV_TipoTercero.SelectedIndex = -1
        cbPV_TipoOp.SelectedIndex = -1
        cbPV_Pais1.SelectedIndex = -1
        cbPV_Pais2.SelectedIndex = -1
        txPV_TipoTercero.Text = ""
        txPV_TipoOp.Text = ""
        txPV_IdFiscal.Text = ""
        txPV_Pais.Text = ""
        If boCL Or boPV Then
            ' cbCtaAsoc1.Tag records which list is bound, "Ventas" or "Costos", so the query runs
            ' only when the kind changes between loads. CL accounts list postable "Ing" accounts;
            ' PV accounts list postable "Gas" and "Cos" accounts.
            If boCL And (cbCtaAsoc1.Tag <> "Ventas") Then
                dsS = New DataSet
                sbFiltro = "Catalogo_Cuentas.Afectable = True AND Catalogo_Cuentas.TipoCuenta = 'Ing'"
                ' A True result from pfrCC_DataSet4 is handled as failure: loading stops, the busy
                ' state is cleared and True is returned.
                If pfrCC_DataSet4(dsS, sbFiltro, True, False) Then
                    boEnProceso = False : lbActualizando.Visible = False
                    Return True
                Else
                    With dsS.Tables("Catalogo_Cuentas")
                        cbCtaAsoc1.DisplayMember = "NumCta"
                        cbCtaAsoc1.ValueMember = "IdCta"
                        cbCtaAsoc1.DataSource = dsS.Tables("Catalogo_Cuentas")
                        cbCtaAsoc2.DisplayMember = "NomCta"
                        cbCtaAsoc2.ValueMember = "IdCta"
                        cbCtaAsoc2.DataSource = dsS.Tables("Catalogo_Cuentas")
                    End With
                    cbCtaAsoc1.Tag = "Ventas"
                End If
                dsS.Dispose()
            ElseIf boPV And (cbCtaAsoc1.Tag <> "Costos") Then
                dsS = New DataSet
                sbFiltro = "Catalogo_Cuentas.Afectable = True AND Catalogo_Cuentas.TipoCuenta In('Gas', 'Cos')"
                If pfrCC_DataSet4(dsS, sbFiltro, True, False) Then
                    boEnProceso = False : lbActualizando.Visible = False
                    Return True
                Else
                    With dsS.Tables("Catalogo_Cuentas")
                        cbCtaAsoc1.DisplayMember = "NumCta"
                        cbCtaAsoc1.ValueMember = "IdCta"
                        cbCtaAsoc1.DataSource = dsS.Tables("Catalogo_Cuentas")
                        cbCtaAsoc2.DisplayMember = "NomCta"
                        cbCtaAsoc2.ValueMember = "IdCta"
                        cbCtaAsoc2.DataSource = dsS.Tables("Catalogo_Cuentas")
                    End With
                    cbCtaAsoc1.Tag = "Costos"
                End If
                dsS.Dispose()
            End If
            If IsDBNull(drCta.Item("RFC")) Then
                txRFC.Text = ""
            ElseIf drCta.Item("RFC") = "-" Then
                txRFC.Text = ""
            ElseIf drCta.Item("RFC") = "" Then
                txRFC.Text = ""
            Else
                ' Values of 12 or 13 characters are passed through CS_RFC, and any other length is
                ' shown unchanged.
                If Len(drCta.Item("RFC")) = 12 Or Len(drCta.Item("RFC")) = 13 Then
                    txRFC.Text = CS_RFC(drCta.Item("RFC"))
                Else
                    txRFC.Text = drCta.Item("RFC")
                End If
            End If
            ' A zero or DBNull IdCtaAsoc leaves both combos at the -1 set earlier, so the text
            ' boxes below receive the combos' unselected text.
            If (Not IsDBNull(drCta.Item("IdCtaAsoc"))) AndAlso drCta.Item("IdCtaAsoc") <> 0 Then
                cbCtaAsoc1.SelectedValue = drCta.Item("IdCtaAsoc")
                cbCtaAsoc2.SelectedValue = drCta.Item("IdCtaAsoc")
            End If
            txCtaAsoc1.Text = cbCtaAsoc1.Text
            txCtaAsoc2.Text = cbCtaAsoc2.Text
            If boPV Then
                If Not IsDBNull(drCta.Item("IdTipoProv")) AndAlso drCta.Item("IdTipoProv") <> "" AndAlso drCta.Item("IdTipoProv") <> "-" Then
                    cbPV_TipoTercero.SelectedValue = drCta.Item("IdTipoProv")
                End If
                ' cbPV_TipoOp.Tag holds the third-party type its list was built for. subPV_TipoOp
                ' rebuilds the list only when that type changes, and it must run before IdTipoOp
                ' is selected.
                If cbPV_TipoOp.Tag <> cbPV_TipoTercero.SelectedValue Then Call subPV_TipoOp(cbPV_TipoTercero.SelectedValue)
                If Not IsDBNull(drCta.Item("IdTipoOp")) AndAlso drCta.Item("IdTipoOp") <> "" AndAlso drCta.Item("IdTipoOp") <> "-" Then
                    cbPV_TipoOp.SelectedValue = drCta.Item("IdTipoOp")
                Else
                    cbPV_TipoOp.SelectedIndex = -1
                End If
                If Not IsDBNull(drCta.Item("Pais_IVA")) AndAlso drCta.Item("Pais_IVA") <> "" AndAlso drCta.Item("Pais_IVA") <> "-" Then
                    cbPV_Pais1.SelectedValue = drCta.Item("Pais_IVA")
                    ' The second country combo is set only when its value differs. txPV_Pais then
                    ' joins both displays with " - ".
                    If cbPV_Pais2.SelectedValue <> drCta.Item("Pais_IVA") Then
                        cbPV_Pais2.SelectedValue = drCta.Item("Pais_IVA")
                    End If
                    txPV_Pais.Text = cbPV_Pais1.Text + " - " + cbPV_Pais2.Text
                End If
                txPV_TipoTercero.Text = cbPV_TipoTercero.Text
                txPV_TipoOp.Text = cbPV_TipoOp.Text
                If Not IsDBNull(drCta.Item("IdFiscal")) AndAlso drCta.Item("IdFiscal") <> "-" AndAlso drCta.Item("IdFiscal") <> "" Then txPV_IdFiscal.Text = drCta.Item("IdFiscal")
            End If
        End If
        If boBAN Then
            ' DBNull or "-" clears all three bank combos and boxes. Otherwise the same BancoClave
            ' selects each combo, and their texts are copied.
            If IsDBNull(drCta.Item("BancoClave")) OrElse drCta.Item("BancoClave") = "-" Then
                txBAN_Datos1.Text = ""
                txBAN_Datos2.Text = ""
                txBAN_Datos3.Text = ""
                cbBAN_Datos1.SelectedIndex = -1
                cbBAN_Datos2.SelectedIndex = -1
                cbBAN_Datos3.SelectedIndex = -1
            Else
                cbBAN_Datos1.SelectedValue = drCta.Item("BancoClave")
                cbBAN_Datos2.SelectedValue = drCta.Item("BancoClave")
                cbBAN_Datos3.SelectedValue = drCta.Item("BancoClave")
                txBAN_Datos1.Text = cbBAN_Datos1.Text
                txBAN_Datos2.Text = cbBAN_Datos2.Text
                txBAN_Datos3.Text = cbBAN_Datos3.Text
            End If
            If IsDBNull(drCta.Item("DatosAdd1")) OrElse drCta.Item("DatosAdd1") = "-" Then
                txBAN_NumCta.Text = ""
            Else
                txBAN_NumCta.Text = drCta.Item("DatosAdd1")
            End If
        Else
            txBAN_Datos1.Text = ""
            txBAN_Datos2.Text = ""
            txBAN_Datos3.Text = ""
            cbBAN_Datos1.SelectedIndex = -1
            cbBAN_Datos2.SelectedIndex = -1
            cbBAN_Datos3.SelectedIndex = -1
            txBAN_NumCta.Text = ""
        End If
        ' The co-ownership box is checked only when the CC_Coprop setting is on, the account is CL
        ' and its CoPropiedad column is True.
        chkCC_Coprop.Checked = (boCoPropiedad And boCL) And drCta.Item("CoPropiedad")
        ' FactorAplicacion is shown only under those same conditions. Otherwise the value 1 is
        ' formatted with "%2E".
        txPorcCoprop.Text = pffNum(If((boCoPropiedad And boCL) And drCta.Item("CoPropiedad"), drCta.Item("FactorAplicacion"), 1), "%2E", 0)
        chkCC_CtaEspecial_Prov.Checked = boPV
        ' The fuel flag is taken from the row only for PV accounts and is False for every other
        ' kind.
        boEsCombustible = boPV And drCta.Item("EsCombustible")
        chkCC_EsCombustible.Checked = boEsCombustible
        Dim sbNivelChk As String
        If boNiveles Then
            ' Tree nodes are matched by NumCta, two spaces, then NomCta. The node is expanded only
            ' when subBuscarNivel selected one whose text matches exactly.
            sbNivelChk = drCta.Item("NumCta") & "  " & drCta.Item("NomCta")
            Call subBuscarNivel(sbNivelChk)
            If tvNiveles.SelectedNode IsNot Nothing Then
                If tvNiveles.SelectedNode.Text = sbNivelChk Then
                    If Not tvNiveles.SelectedNode.IsExpanded Then tvNiveles.SelectedNode.ExpandAll()
                End If
            End If
        End If
        ' The postable flag is stored before subVerificarEstado runs.
        boCtaAfectable = drCta.Item("Afectable")
        Call subVerificarEstado()

        boEnProceso = False
        ' The layout is recomputed only when at least one of the CL, PV or BAN flags changed since
        ' the last load.
        If (boCL <> boCL_Ant) Or (boPV <> boPV_Ant) Or (boBAN <> boBAN_Ant) Then Call subResize()
        lbActualizando.Visible = False
        Return False
ErrPoint:
        ' The runtime error number and description are appended to the generic message shown to
        ' the user.
        If Err.Number <> 0 Then sbError = sbError + vbCrLf + "Error # " + CStr(Err.Number) + "; " + Err.Description
        boEnProceso = False
        lbActualizando.Visible = False
        MsgBox(sbError, vbCritical, Me.Text)
        Return True
        Resume
    End Function
End Class

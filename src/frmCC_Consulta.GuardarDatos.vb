' Saves one account of the account catalog from the form's controls into the Catalogo_Cuentas
' table through adapterEMA_CC, and highlights an account in the tvNiveles tree. subGuardarDatos
' first reloads the table and validates the input. It then derives the type, parent and level,
' fills a new or existing DataRow, and writes it to the database. After refreshing the data it
' ends one of three ways: it hands the new account to frmIMP_Bal_Datos and closes the form, it
' re-initializes the form through subCtrIni, or it reloads the fields through subCargarDatos.
' subBuscarNivel is independent and only walks the tree nodes.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Public Class frmCC_Consulta
    Inherits System.Windows.Forms.Form

#Region "' --- Procedimientos y Funciones no modulares ---------------------------------------------------------------------"

    ''' <summary>
    ''' Returns True only in two cases: when subVerificarCC_ManejoReportes yields an empty string,
    ''' or when subCtrIni returns True. Every other path returns False. Validation failures and
    ''' runtime errors both end at lError.
    ''' </summary>
    Private Function subGuardarDatos() As Boolean
        'Guarda en la tabla que corresponda.
        On Error GoTo lError

        ' Each validation overwrites sMsg before jumping to lError, so the message box explains
        ' the specific reason instead of this default text.
        Dim sMsg As String = "Error al guardar los datos del Catalogo de Cuentas"
        lbActualizando.Text = "Guardando"
        lbActualizando.Visible = True

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim boAltaNivel As Boolean = False
        ' Discards pending edits and refills the table, so the duplicate checks and Rows.Find
        ' lookups below see current database rows rather than stale or half-edited ones.
        dsEMA_CC.RejectChanges()
        adapterEMA_CC.Fill(dsEMA_CC, "Catalogo_Cuentas")
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        '------------------------------------------------------------------------------------------------------------------
        'Verifica la validez de la información
        If txCC_Num.Text = "" Then
            sMsg = "Para guardar los datos de cuenta es necesario que capture el campo del número de cuenta"
            GoTo lError
        End If
        If txCC_Nom.Text = "" Then
            sMsg = "Para guardar los datos de cuenta es necesario que capture el campo del nombre de cuenta"
            GoTo lError
        End If

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim drCC() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("NomCta='" & Replace(txCC_Num.Text, "'", "''") & "' AND IdCta <> " & IdCtaAct)
        ' The filter excludes the row whose IdCta equals IdCtaAct, so editing an account does not
        ' match itself. Single quotes are doubled for the filter expression, so "A'1" is searched
        ' as 'A''1'. The message quotes only the first match.
        If Linq.Enumerable.Count(drCC) > 0 Then
            sMsg = "La cuenta: '" & drCC(0)("NomCta") & "' ya ha sido asignada con el número de cuenta: '" & drCC(0)("NumCta") & "'"
            GoTo lError
        End If

        drCC = Nothing
        ' Any other row that already uses the typed account number blocks the save.
        drCC = dsEMA_CC.Tables("Catalogo_Cuentas").Select("NumCta='" & Replace(txCC_Num.Text, "'", "''") & "' AND IdCta <> " & IdCtaAct)
        If Linq.Enumerable.Count(drCC) > 0 Then
            sMsg = "El número de cuenta: '" & drCC(0)("NumCta") & "' ya ha sido asignada a la cuenta : '" & drCC(0)("NomCta") & "'"
            GoTo lError
        End If

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Verifica si la cuenta actual es MAYOR DE alguna otra:
        drCC = Nothing
        Dim boEsMayor As Boolean = False
        ' The account is a summary account when any row names its number in SubCtaDe. That flag
        ' later sets MayorDe, makes Afectable its opposite, and excludes the CST.A/GST.A
        ' special-account path.
        drCC = dsEMA_CC.Tables("Catalogo_Cuentas").Select("SubCtaDe='" & Replace(txCC_Num.Text, "'", "''") & "'")
        boEsMayor = Linq.Enumerable.Count(drCC) > 0
        drCC = Nothing

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim sTipo As String = "Act"
        Dim sOpTipoCta As Integer = 1
        If cbCC_TipoCta.SelectedIndex >= 0 Then
            ' Choose is 1-based, so SelectedIndex 0 gives "Act" and 6 gives "Ord". An index beyond
            ' 6 makes Choose return Nothing. Only "Pas", "Cap" and "Ing" switch sOpTipoCta to -1.
            sTipo = Choose(cbCC_TipoCta.SelectedIndex + 1, "Act", "Pas", "Cap", "Ing", "Cos", "Gas", "Ord")
            If sTipo = "Pas" Or sTipo = "Cap" Or sTipo = "Ing" Then sOpTipoCta = -1
        End If

        ' With Option Strict Off, SelectedValue converts implicitly to Long. The combo entry "---
        ' Cuenta de mayor ---" means no parent and is stored as "-".
        Dim iIdCtaPadre As Long = cbCC_SubCta1.SelectedValue
        Dim sSubCtaDe As String = cbCC_SubCta1.Text
        If sSubCtaDe = "--- Cuenta de mayor ---" Then sSubCtaDe = "-"

        ' When a parent number was typed but not picked from the list, SelectedValue is 0.
        ' FindStringExact locates the text in the list, and selecting that entry recovers the
        ' parent's id. If the text is not found, the id stays 0 while SubCtaDe keeps the typed
        ' text.
        If iIdCtaPadre = 0 And sSubCtaDe <> "-" Then
            Dim indice As Integer = cbCC_SubCta1.FindStringExact(sSubCtaDe)
            If indice >= 0 Then
                'Pudo localizar la subcuenta en el combo box y se genera la cuenta
                cbCC_SubCta1.SelectedIndex = indice
                iIdCtaPadre = cbCC_SubCta1.SelectedValue
            End If
        End If

        ' An account cannot be its own parent. Existing accounts (IdCtaAct > 0) are checked by id,
        ' and any account is also checked by number text.
        If (IdCtaAct = iIdCtaPadre And IdCtaAct > 0) Or (sSubCtaDe = txCC_Num.Text) Then
            sMsg = "La SubCuenta de la Cuenta actual no puede ser ella misma"
            GoTo lError
        End If

        If iIdCtaPadre <> 0 Then
            Dim drCtaPadre As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(iIdCtaPadre)

            Dim CorteCta As String = ""
            ' The save is refused only when pfrPolMovCC_VerifExist returns True and CorteCta is
            ' non-empty afterwards. The message names the parent from its row when found,
            ' otherwise from the combo text.
            If Not pfrPolMovCC_VerifExist(iIdCtaPadre, CorteCta) Then

            Else

                If CorteCta <> "" Then
                    If Not drCtaPadre Is Nothing Then
                        sMsg = "No es posible crear una SubCuenta de """ & drCtaPadre("NumCta") & "; " & drCtaPadre("NomCta") & """ debido a que tiene movimientos de Póliza" & vbNewLine & CorteCta
                    Else
                        sMsg = "No es posible crear una SubCuenta de """ & sSubCtaDe & """ debido a que tiene movimientos de Póliza" & vbNewLine & CorteCta
                    End If
                    GoTo lError
                End If

            End If

        End If

        ' In block modes "BN" and "BM" the level is derived rather than typed. A child gets its
        ' parent's Nivel + 1, so a parent at level 2 gives 3. A root account keeps 0 or 1, and any
        ' other value becomes 1.
        If modDef.AP_CCF_ManejoBloques = "BN" Or modDef.AP_CCF_ManejoBloques = "BM" Then
            If iIdCtaPadre <> 0 Then
                Dim drCtaPadre As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(iIdCtaPadre)
                If Not drCtaPadre Is Nothing Then
                    txCC_Nivel.Text = drCtaPadre("Nivel") + 1
                End If
            Else
                If txCC_Nivel.Text <> "0" And txCC_Nivel.Text <> "1" Then
                    txCC_Nivel.Text = "1"
                End If
            End If
        End If

        Dim indexNivelCta As Integer = 1
        ' Non-numeric or negative levels fall back to 1. CLng rounds, so "2.6" becomes 3.
        If IsNumeric(txCC_Nivel.Text) Then
            indexNivelCta = CLng(txCC_Nivel.Text)
            If indexNivelCta < 0 Then indexNivelCta = 1
        Else
            indexNivelCta = 1
        End If

#Disable Warning
        ' An empty report-handling value ends the method with True without writing any row.
        Dim sCtaReporte As String = subVerificarCC_ManejoReportes()
        If sCtaReporte = "" Then
            lbActualizando.Visible = False
            Return True
        End If
#Enable Warning

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim dsCBu As New OleDbCommandBuilder(adapterEMA_CC)
        Dim drCta As DataRow

        ' The OleDbCommandBuilder above generates the adapter's insert and update commands, which
        ' Update relies on. In edit mode, boAltaNivel turns True only if the number, name or
        ' parent id changed. A new account always sets it. The flag later chooses between
        ' re-initializing the form and just reloading it.
        If iEstado <> Estado.Nuevo Then    ' Actualiza
            drCta = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(IdCtaAct)
            If drCta Is Nothing Then
                sMsg = "No se puede localizar la cuenta seleccionada"
                GoTo lError
            End If
            If drCta("NumCta") <> txCC_Num.Text OrElse drCta("NomCta") <> txCC_Nom.Text OrElse drCta("IdSubCtaDe") <> iIdCtaPadre Then boAltaNivel = True     ' Indica que DEBERA ACTUALIZAR los datos!!
        Else
            drCta = dsEMA_CC.Tables("Catalogo_Cuentas").NewRow
            boAltaNivel = True      ' Indica que DEBERA ACTUALIZAR los datos!!
        End If

        Dim sNumCta As String = txCC_Num.Text
        ' BeginEdit defers change notification and validation until EndEdit, so the row is
        ' committed once, with every column assigned.
        drCta.BeginEdit()
        drCta("TipoCuenta") = sTipo
        drCta("NumCta") = sNumCta
        drCta("NomCta") = txCC_Nom.Text
        drCta("IdSubCtaDe") = iIdCtaPadre
        drCta("SubCtaDe") = sSubCtaDe
        drCta("Nivel") = indexNivelCta
        ' Acredora is True only when the first entry of cbCC_AD is selected.
        drCta("Acredora") = cbCC_AD.SelectedIndex = 0
        drCta("CC_ManejoReportes") = sCtaReporte
        ' Unselected combos store placeholders ("0" here, "-" for the text codes), so these
        ' columns never receive a null from the form.
        If cbCC_CASAT1.SelectedIndex = -1 Then
            drCta("CodAgrup") = "0"
        Else
            drCta("CodAgrup") = cbCC_CASAT1.SelectedValue
        End If
        drCta("VerCodAgrup") = iVerCodAgrup
        drCta("Detalle") = False
        drCta("MayorDe") = boEsMayor
        drCta("Afectable") = Not boEsMayor

        ' The special account is CST.A for type "Cos" and GST.A for any other type. This applies
        ' only when boPV_Cost and boCtaAfectable hold, the account is not a summary one, and the
        ' checkbox is checked. Otherwise the value comes from cbCC_CtaEspecial1.
        If boPV_Cost And Not boEsMayor And boCtaAfectable And chkCC_CtaEspecial_Prov.Checked Then
            If sTipo = "Cos" Then drCta("CtaEspecial") = "CST.A" Else drCta("CtaEspecial") = "GST.A"
        Else
            If cbCC_CtaEspecial1.SelectedIndex = -1 Then
                drCta("CtaEspecial") = "-"
            Else
                drCta("CtaEspecial") = cbCC_CtaEspecial1.SelectedValue
            End If
        End If
        drCta("Naturaleza_Manejo") = 0

        ' New rows get defaults for every column the form does not edit. Exportar is True only for
        ' levels below 3, so level 2 exports and level 3 does not.
        If iEstado = Estado.Nuevo Then     'Alta
            drCta("F_Alta") = CVFechaF(dtCC_Alta.Value)
            drCta("F_Baja") = Date.MinValue
            drCta("F_Elim") = Date.MinValue
            drCta("MovEj") = 0
            drCta("Exportar") = indexNivelCta < 3
            drCta("Exportado") = 0
            drCta("RFC") = "-"
            drCta("IdCtaAsoc") = 0
            drCta("BancoClave") = "-"
            drCta("DatosAdd1") = "-"
            drCta("IVA_Porc") = 0.16
            drCta("IVA_NoDeducible") = 0
            drCta("IVA_Retencion") = 0
            drCta("IdTipoProv") = "-"
            drCta("IdTipoOp") = "-"
            drCta("IdFiscal") = "-"
            drCta("Pais_IVA") = "-"
            drCta("ISR_Integra") = -1
            drCta("IdTemp1") = 0
            drCta("IdTemp2") = 0
            drCta("IdTemp3") = 0
        Else
            ' For edits, ISR_Integra changes only when txNivelTipoCuenta holds a number from 1
            ' through AP_CC_NivelDetermanaISR. Otherwise the stored value stays.
            If IsDBNull(drCta("RFC")) Then drCta("RFC") = "-"
            If IsNumeric(txNivelTipoCuenta.Text) Then
                If CLng(txNivelTipoCuenta.Text) <= AP_CC_NivelDetermanaISR And CLng(txNivelTipoCuenta.Text) > CLng(0) Then
                    If cbISR_Determina.SelectedValue Is Nothing Then
                        drCta("ISR_Integra") = -1
                    Else
                        drCta("ISR_Integra") = cbISR_Determina.SelectedValue
                    End If
                End If
            End If
        End If

        ' The RFC, associated account and fuel flag apply only when boCL or boPV is set. Otherwise
        ' EsCombustible is cleared.
        If boCL Or boPV Then
            If txRFC.Text = "" Then
                drCta("RFC") = "-"
            Else
                drCta("RFC") = CS_QuitarGuiones(txRFC.Text)
            End If
            ' With boPV_Cost and no associated account chosen, the account is linked to IdCtaAct.
            If boPV_Cost And cbCtaAsoc1.SelectedValue Is Nothing Then
                drCta("IdCtaAsoc") = IdCtaAct
            Else
                If cbCtaAsoc1.SelectedValue Is Nothing Then
                    drCta("IdCtaAsoc") = 0
                Else
                    drCta("IdCtaAsoc") = cbCtaAsoc1.SelectedValue
                End If
            End If

            drCta("EsCombustible") = (boPV And chkCC_EsCombustible.Checked)

        Else
            drCta("EsCombustible") = 0

        End If

        ' The third-party type, operation type, fiscal id and country are written only when boPV
        ' is set. Unselected combos store "-".
        If boPV Then
            If cbPV_TipoTercero.SelectedIndex = -1 Then
                drCta("IdTipoProv") = "-"
            Else
                drCta("IdTipoProv") = cbPV_TipoTercero.SelectedValue
            End If

            If cbPV_TipoOp.SelectedIndex = -1 Then
                drCta("IdTipoOp") = "-"
            Else
                drCta("IdTipoOp") = cbPV_TipoOp.SelectedValue
            End If

            drCta("IdFiscal") = txPV_IdFiscal.Text
            If cbPV_Pais1.SelectedIndex = -1 Then
                drCta("Pais_IVA") = "-"
            Else
                drCta("Pais_IVA") = cbPV_Pais1.SelectedValue
            End If
        End If

        If boBAN Then   'Cuentas bancarias
            drCta("BancoClave") = cbBAN_Datos1.SelectedValue
            drCta("DatosAdd1") = txBAN_NumCta.Text
        End If

        ' -1 marks both level columns for recalculation rather than storing a computed value.
        drCta("NivelTipoCuenta") = -1               'Se recalcula
        drCta("NivelSistema") = -1                  'Se recalcula

        ' The factor comes from txPorcCoprop only when boCoPropiedad, the checkbox and boCL are
        ' all true. Otherwise it is 1.
        drCta("CoPropiedad") = boCoPropiedad And chkCC_Coprop.Checked And boCL
        If boCoPropiedad And chkCC_Coprop.Checked And boCL Then
            drCta("FactorAplicacion") = CVDoble(txPorcCoprop.Text)
        Else
            drCta("FactorAplicacion") = 1
        End If

        drCta("F_Mod") = Now

        ' A null or empty IdFiscal is normalized to "-", whichever branch set it.
        If IsDBNull(drCta("IdFiscal")) Then
            drCta("IdFiscal") = "-"
        Else
            If drCta("IdFiscal") = "" Then drCta("IdFiscal") = "-"
        End If

        drCta.EndEdit()

        ' A new row is added only after EndEdit, and Update then sends either the insert or the
        ' update.
        If iEstado = Estado.Nuevo Then     'Alta
            dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Add(drCta)
        End If
        adapterEMA_CC.Update(dsEMA_CC, "Catalogo_Cuentas")
        ' The new id is read from the column whose name is held in txCC_ID.Tag.
        If iEstado = Estado.Nuevo Then IdCtaAct = drCta(txCC_ID.Tag)
        ' Accepting changes and refilling reloads the table from the database before pfaActualiza
        ' is notified with "Cuenta" and this form's name.
        dsEMA_CC.AcceptChanges()
        adapterEMA_CC.Fill(dsEMA_CC, "Catalogo_Cuentas")
        pfaActualiza("Cuenta", Me.Name)

        ' A new account, or a change of number, name or parent, re-initializes the form. Any other
        ' edit just reloads the fields.
        If iEstado = Estado.Nuevo Or boAltaNivel Then
            lbActualizando.Text = "Actualizando"
            ' When boAltaCuenta is set, the new account's id, number and name go to
            ' frmIMP_Bal_Datos.subAlta_Datos and the form closes, returning False.
            If boAltaCuenta And iEstado = Estado.Nuevo Then

                frmIMP_Bal_Datos.subAlta_Datos(IdCtaAct, txCC_Num.Text, txCC_Nom.Text, True)
                iEstado = Estado.Consulta
                Me.Close()
                lbActualizando.Visible = False
                Return False

            Else
                If iEstado = Estado.Nuevo Then
                    ' If the refreshed row for IdCtaAct is missing or has a different number,
                    ' IdCtaAct is re-read by the saved number, so subCtrIni starts from the row
                    ' just inserted.
                    drCta = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(IdCtaAct)
                    If drCta Is Nothing OrElse drCta("NumCta") <> sNumCta Then
                        Dim drNumCuenta() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("NumCta = '" & Replace(sNumCta, "'", "''") & "'")
                        If Not (drNumCuenta Is Nothing) And drNumCuenta.Length > 0 Then IdCtaAct = drNumCuenta(0)("IdCta")
                    End If
                End If

                pfrEM_Config_Guardar("CC_Niveles", "Act")

                Return subCtrIni()

            End If

        Else
            ' No identifying field changed: the form returns to consultation and reloads its
            ' fields from the saved data.
            iEstado = Estado.Consulta
            pfrEM_Config_Guardar("CC_Niveles", "Act")
            subCargarDatos()
            lbActualizando.Visible = False
            Return False
        End If

        Exit Function
lError:
        ' Err.Number is non-zero only for runtime errors. Validation jumps leave it 0, so only
        ' sMsg is shown.
        If Err.Number Then sMsg = sMsg & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(sMsg, MsgBoxStyle.Critical, Me.Text)

        Return False
        Resume

    End Function

    ''' <summary>
    ''' Paints Aqua every node whose text equals sCta, down to nine levels deep, and clears Aqua
    ''' from non-matching nodes at those levels. The selection ends on the last match visited in
    ''' depth-first order. Deeper nodes are neither searched nor cleared.
    ''' </summary>
    Private Sub subBuscarNivel(sCta As String)
        For Each drNv As TreeNode In tvNiveles.Nodes
            If drNv.Text = sCta Then
                drNv.BackColor = Color.Aqua
                tvNiveles.SelectedNode = drNv
            Else
                If drNv.BackColor = Color.Aqua Then drNv.BackColor = tvNiveles.BackColor
            End If
            For Each drNvEx As TreeNode In drNv.Nodes
                If drNvEx.Text = sCta Then
                    drNvEx.BackColor = Color.Aqua
                    tvNiveles.SelectedNode = drNvEx
                Else
                    If drNvEx.BackColor = Color.Aqua Then drNvEx.BackColor = tvNiveles.BackColor
                End If
                For Each drNvExEx As TreeNode In drNvEx.Nodes
                    If drNvExEx.Text = sCta Then
                        drNvExEx.BackColor = Color.Aqua
                        tvNiveles.SelectedNode = drNvExEx
                    Else
                        If drNvExEx.BackColor = Color.Aqua Then drNvExEx.BackColor = tvNiveles.BackColor
                    End If
                    For Each drNvExExEx As TreeNode In drNvExEx.Nodes
                        If drNvExExEx.Text = sCta Then
                            drNvExExEx.BackColor = Color.Aqua
                            tvNiveles.SelectedNode = drNvExExEx
                        Else
                            If drNvExExEx.BackColor = Color.Aqua Then drNvExExEx.BackColor = tvNiveles.BackColor
                        End If
                        For Each drNvExExExEx As TreeNode In drNvExExEx.Nodes
                            If drNvExExExEx.Text = sCta Then
                                drNvExExExEx.BackColor = Color.Aqua
                                tvNiveles.SelectedNode = drNvExExExEx
                            Else
                                If drNvExExExEx.BackColor = Color.Aqua Then drNvExExExEx.BackColor = tvNiveles.BackColor
                            End If
                            For Each drNvExExExExEx As TreeNode In drNvExExExEx.Nodes
                                If drNvExExExExEx.Text = sCta Then
                                    drNvExExExExEx.BackColor = Color.Aqua
                                    tvNiveles.SelectedNode = drNvExExExExEx
                                Else
                                    If drNvExExExExEx.BackColor = Color.Aqua Then drNvExExExExEx.BackColor = tvNiveles.BackColor
                                End If
                                For Each drNvExExExExExEx As TreeNode In drNvExExExExEx.Nodes
                                    If drNvExExExExExEx.Text = sCta Then
                                        drNvExExExExExEx.BackColor = Color.Aqua
                                        tvNiveles.SelectedNode = drNvExExExExExEx
                                    Else
                                        If drNvExExExExExEx.BackColor = Color.Aqua Then drNvExExExExExEx.BackColor = tvNiveles.BackColor
                                    End If
                                    For Each drNvExExExExExExEx As TreeNode In drNvExExExExExEx.Nodes
                                        If drNvExExExExExExEx.Text = sCta Then
                                            drNvExExExExExExEx.BackColor = Color.Aqua
                                            tvNiveles.SelectedNode = drNvExExExExExExEx
                                        Else
                                            If drNvExExExExExExEx.BackColor = Color.Aqua Then drNvExExExExExExEx.BackColor = tvNiveles.BackColor
                                        End If
                                        For Each drNvExExExExExExExEx As TreeNode In drNvExExExExExExEx.Nodes
                                            If drNvExExExExExExExEx.Text = sCta Then
                                                drNvExExExExExExExEx.BackColor = Color.Aqua
                                                tvNiveles.SelectedNode = drNvExExExExExExExEx
                                            Else
                                                If drNvExExExExExExExEx.BackColor = Color.Aqua Then drNvExExExExExExExEx.BackColor = tvNiveles.BackColor
                                            End If
                                            For Each drNvExExExExExExExExEx As TreeNode In drNvExExExExExExExEx.Nodes
                                                If drNvExExExExExExExExEx.Text = sCta Then
                                                    drNvExExExExExExExExEx.BackColor = Color.Aqua
                                                    tvNiveles.SelectedNode = drNvExExExExExExExExEx
                                                Else
                                                    If drNvExExExExExExExExEx.BackColor = Color.Aqua Then drNvExExExExExExExExEx.BackColor = tvNiveles.BackColor
                                                End If
                                            Next
                                        Next
                                    Next
                                Next
                            Next
                        Next
                    Next
                Next
            Next
        Next

        ' The tree scrolls only when the selected node actually matches. If nothing matched,
        ' SelectedNode may still hold an earlier selection, and the text check keeps the tree from
        ' scrolling to it.
        If Not (tvNiveles.SelectedNode Is Nothing) Then
            If tvNiveles.SelectedNode.Text = sCta Then
                If Not tvNiveles.SelectedNode.IsVisible Then tvNiveles.SelectedNode.EnsureVisible()
            End If
        End If
    End Sub

#End Region

End Class

' Fills the company settings form from the single row with key 1 of the "Empresa" table in
' dsEMA_EM and from named settings read through pfrEM_Config. Text boxes and check boxes hold a
' column name in their Tag, so each control is matched to its column by that Tag. Coded values are
' turned into combo, list and check selections. Three tp3 check boxes and several account ids are
' also copied into form or application variables. The load runs with boEnProceso raised and ends
' by calling the verification routines, which see every control already filled.
Imports System.Data.SqlClient
Imports ACE
Imports ZenroRel.modEMA
Imports ZenroRel.modZaltazo
Imports ZenroRel.modFechas
Imports ZenroRel.modNomina

Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns False when all data loaded and True after an error has been reported, so callers
    ''' must treat True as failure.
    ''' </summary>
    Private Function subCargarDatos() As Boolean

        ' Any runtime error, such as a Tag naming a column the row lacks, jumps to subCargar_Err.
        On Error GoTo subCargar_Err


        Dim strError As String
        Dim drFound As DataRow
        Dim ctl As Control
        Dim strTag As String, strTexto As String
        Dim i As Integer, n As Integer

        boEnProceso = True
        boModificar = False ' Making sure we will load data

        ' Base message; the handler appends the error number and description to it.
        strError = "Error al cargar los datos de la empresa"
        ' Rows.Find needs a primary key on the table and returns Nothing when no row has key 1;
        ' the first drFound.Item call then raises an error that ends in the handler.
        drFound = dsEMA_EM.Tables("Empresa").Rows.Find(1)

        For Each ctl In panel1.Controls
            If ctl.GetType Is GetType(TextBox) Then
                With CType(ctl, TextBox)
                    ' The location box shows AP_DBu_EMA instead of a column value.
                    If .Name = txEM_Ubic.Name Then
                        .Text = AP_DBu_EMA
                    Else
                        If IsDBNull(drFound.Item(.Tag)) Then
                            .Text = ""
                        Else
                            .Text = drFound.Item(.Tag)
                        End If
                    End If
                End With
            End If
        Next

        ' Limpiar seleccion de chlCC_ManejoBloq
        For i = 0 To chlCC_ManejoBloq.Items.Count - 1
            chlCC_ManejoBloq.SetItemChecked(i, False)
        Next

        ' Tags such as "CC_CarBloq3" or "CC_CarBloq12" are cut back to the base column name by
        ' dropping one or two trailing characters. For "CC_CarBloq12" (12 characters), the first
        ' 11 do not match, but the first 10 equal "CC_CarBloq".
        For Each ctl In panCC.Controls.OfType(Of TextBox)()
            strTag = ctl.Tag
            If InStr(strTag, "CC_CarBloq", CompareMethod.Text) > 0 Then
                If Mid(strTag, 1, strTag.ToString.Length - 1) = "CC_CarBloq" Then strTag = Mid(strTag, 1, strTag.ToString.Length - 1)
                If Mid(strTag, 1, strTag.ToString.Length - 2) = "CC_CarBloq" Then strTag = Mid(strTag, 1, strTag.ToString.Length - 2)
            End If

            If InStr(strTag, "CC_ManejoBloq", CompareMethod.Text) > 0 Then
                If Mid(strTag, 1, strTag.ToString.Length - 1) = "CC_ManejoBloq" Then strTag = Mid(strTag, 1, strTag.ToString.Length - 1)
                If Mid(strTag, 1, strTag.ToString.Length - 2) = "CC_ManejoBloq" Then strTag = Mid(strTag, 1, strTag.ToString.Length - 2)
                ' The combo is cleared first, so a null or unrecognised code leaves nothing
                ' selected.
                cbCC_ManejoBloq.SelectedIndex = -1

                If IsDBNull(drFound.Item(strTag)) Then
                    ctl.Text = ""
                Else
                    ' Each code picks the same index in the combo and the checked list: BN is 0,
                    ' BM is 1 and MM is 2. Any other code leaves the text box unchanged.
                    Select Case drFound.Item(strTag)
                        Case "BN" ' Bloques horizontales
                            cbCC_ManejoBloq.SelectedIndex = 0
                            ' SelectionMode is set before SelectedIndex so that only one item can
                            ' be selected.
                            chlCC_ManejoBloq.SelectionMode = SelectionMode.One
                            chlCC_ManejoBloq.SelectedIndex = 0
                            chlCC_ManejoBloq.SetItemChecked(0, True)
                            ctl.Text = cbCC_ManejoBloq.Items(0).ToString

                        Case "BM" ' Bloques Multiples
                            cbCC_ManejoBloq.SelectedIndex = 1
                            chlCC_ManejoBloq.SelectionMode = SelectionMode.One
                            chlCC_ManejoBloq.SelectedIndex = 1
                            chlCC_ManejoBloq.SetItemChecked(1, True)
                            ctl.Text = cbCC_ManejoBloq.Items(1).ToString

                        Case "MM" ' Máscara móvil
                            cbCC_ManejoBloq.SelectedIndex = 2
                            chlCC_ManejoBloq.SelectionMode = SelectionMode.One
                            chlCC_ManejoBloq.SelectedIndex = 2
                            chlCC_ManejoBloq.SetItemChecked(2, True)
                            ctl.Text = cbCC_ManejoBloq.Items(2).ToString

                    End Select
                End If


            Else
                ' The ISR level comes from AP_CC_NivelDetermanaISR, not from the row. If no item
                ' has that value, the box's text "Nivel n" is searched, and failing that index n-2
                ' is used. For example, level 3 gives the text "Nivel 3" and the fallback index 1.
                If ctl.Name = txCC_NivelDetermanaISR.Name Then
                    ctl.Text = "Nivel " & AP_CC_NivelDetermanaISR
                    cbCC_NivelDetermanaISR.SelectedValue = AP_CC_NivelDetermanaISR
                    If cbCC_NivelDetermanaISR.SelectedValue Is Nothing Then
                        i = cbCC_NivelDetermanaISR.FindStringExact(ctl.Text)
                        If i < 0 Then i = AP_CC_NivelDetermanaISR - 2
                        cbCC_NivelDetermanaISR.SelectedIndex = i
                    End If
                Else
                    If IsDBNull(drFound.Item(strTag)) Then
                        ctl.Text = ""
                    Else
                        ' A numbered block box has a Tag longer than the base name. The stored
                        ' value is split on "|", and the suffix after the base name gives a
                        ' 1-based position. For example, Tag "CC_CarBloq2" with "4|4|2" shows "4".
                        ' A stored value equal to the literal "CC_CarBloq" means blocks 3, 2, 3,
                        ' and a position past the end shows blank.
                        If strTag = "CC_CarBloq" And ctl.Tag <> strTag Then
                            Dim arrBloques As String() = Split(drFound(strTag), "|", -1, CompareMethod.Text)
                            If drFound(strTag) = "CC_CarBloq" Then arrBloques = New String() {3, 2, 3}
                            strTexto = Mid(ctl.Tag, Len(strTag) + 1)
                            n = CLng(strTexto) - 1
                            If n >= arrBloques.Length Then
                                ctl.Text = ""
                            Else
                                ctl.Text = arrBloques(n)
                            End If
                        Else
                            ' The summary box shows the pipes as ", " (for example, "4|4|2"
                            ' becomes "4, 4, 2"), or "3, 2, 3" for the literal default value.
                            If strTag = "CC_CarBloq" Then
                                If drFound(strTag) = strTag Then
                                    ctl.Text = "3, 2, 3"
                                Else
                                    ctl.Text = Replace(drFound(strTag), "|", ", ", 1, -1, CompareMethod.Text)
                                End If
                            Else
                                ' A zero in these two numeric columns is shown as blank instead of
                                ' "0".
                                If strTag = "CC_CarTot" Or strTag = "CC_Bloq" Then
                                    If drFound(strTag) = 0 Then
                                        ctl.Text = ""
                                    Else
                                        ctl.Text = drFound(strTag)
                                    End If
                                Else
                                    ctl.Text = drFound(strTag)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' A non-empty format that no combo item matches exactly selects the last item.
        If txCC_Formato.Text = "" Then
            cbCC_Formato.SelectedIndex = -1
        Else
            i = cbCC_Formato.FindStringExact(txCC_Formato.Text)
            If i >= 0 Then
                cbCC_Formato.SelectedIndex = i
            Else
                cbCC_Formato.SelectedIndex = cbCC_Formato.Items.Count - 1
            End If
        End If


        Dim boElDefault As Boolean = True
        ' The summary text is split again on ", " into the 20 boxes named txCC_CarBloq1 to
        ' txCC_CarBloq20; boxes past the number of blocks are cleared. Controls(name) returns
        ' Nothing for a missing name, which would raise an error here.
        Dim arrBloq As String() = Split(txCC_CarBloq.Text, ", ", -1, CompareMethod.Text)
        For n = 1 To 20 ' Ejecutar para todos los posibles campos
            Dim ct As String = "txCC_CarBloq" & Format(n, "0")
            Dim txtBloque As TextBox = panCC_CarBloq.Controls(ct)
            If n > arrBloq.Length Then
                txtBloque.Text = ""
            Else
                txtBloque.Text = arrBloq(n - 1)
            End If
        Next

        ' All items are unchecked first; AL checks item 0, NU checks item 1, and any other code
        ' leaves none checked.
        For i = 0 To chlCC_TipoCar.Items.Count - 1
            chlCC_TipoCar.SetItemChecked(i, False)
        Next
        If Not IsDBNull(drFound.Item(chlCC_TipoCar.Tag)) Then
            Select Case drFound.Item(chlCC_TipoCar.Tag)
                Case "AL"
                    chlCC_TipoCar.SetItemChecked(0, True)
                Case "NU"
                    chlCC_TipoCar.SetItemChecked(1, True)
            End Select
        End If

        chkCC_Config.Checked = False
        If Not IsDBNull(drFound.Item(chkCC_Config.Tag)) Then
            chkCC_Config.Checked = drFound.Item(chkCC_Config.Tag)
        End If

        ' Code grouping is on unless the setting is "NCA", while co-ownership is on only for
        ' "Copr".
        boCC_ManejoCodAgrup = pfrEM_Config("CC_CodAgr") <> "NCA"
        chkCC_ManejoCodAgrup.Checked = boCC_ManejoCodAgrup
        boCC_Coprop = pfrEM_Config("CC_Coprop") = "Copr"
        chkCC_Coprop.Checked = boCC_Coprop

        Dim cb As CheckBox
        Dim boVar As Boolean

        ' Each tp3 check box follows its Tagged column. Three of them also update application-wide
        ' flags, and these are left untouched when the column is null.
        For Each ctl In tp3.Controls
            If ctl.GetType Is GetType(CheckBox) Then
                cb = CType(ctl, CheckBox)
                If IsDBNull(drFound.Item(cb.Tag)) Then
                    cb.Checked = False
                Else
                    boVar = drFound.Item(cb.Tag)
                    cb.Checked = boVar
                    Select Case cb.Name
                        Case chkTimbradoCont.Name
                            AP_TimbradoContabilidad = cb.Checked
                        Case chkTimbradoClieCerSaltoLinea.Name
                            AP_TimbradoClieCerSaltoLinea = cb.Checked
                        Case chkManejoOpenSSL.Name
                            AP_OpenSSL = cb.Checked
                    End Select
                End If
            End If
        Next

        ' DIA, EGR and ING map to indexes 1, 2 and 3; any other setting selects index 0.
        Dim strPol As String = pfrEM_Config("EM_CP_Pol")
        Dim lngPolD As Long = 0
        Select Case strPol
            Case "DIA"
                lngPolD = 1
            Case "EGR"
                lngPolD = 2
            Case "ING"
                lngPolD = 3
        End Select
        cbCP_TipoPolPred.SelectedIndex = lngPolD
        txCP_TipoPolPred.Text = cbCP_TipoPolPred.Text

        ' The three boxes are exclusive: "DSIV" checks the second, "NDia" the third, and any other
        ' value the first.
        sCP_ImpCFDI_ManejoDIA = pfrEM_Config("EM_Imp_DIA")
        chkCP_ImpCFDI_ManejoDIA1.Checked = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"
        chkCP_ImpCFDI_ManejoDIA2.Checked = sCP_ImpCFDI_ManejoDIA = "DSIV"
        chkCP_ImpCFDI_ManejoDIA3.Checked = sCP_ImpCFDI_ManejoDIA = "NDia"
        boCP_ImpCFDI_ManejoPV = pfrEM_Config("EM_PV_Cost") = "Cost"
        ' "NDia" forces cost handling on and saves "Cost" back, so later loads read it directly.
        If Not boCP_ImpCFDI_ManejoPV And sCP_ImpCFDI_ManejoDIA = "NDia" Then
            boCP_ImpCFDI_ManejoPV = True
            pfrEM_Config_Guardar("EM_PV_Cost", "Cost")
        End If
        chkCP_ImpCFDI_ManejoPV.Checked = boCP_ImpCFDI_ManejoPV

        boCP_ImpCFDI_Pol_BxM = pfrEM_Config("EM_Pol_BxM") = "1mov"
        chkCP_ImpCFDI_Banco_x_Mov.Checked = boCP_ImpCFDI_Pol_BxM

        boCP_ImpCFDI_PublicoGeneralPorNombre = pfrEM_Config("EM_Imp_PGe") = "Nom"
        chkCP_ImpCFDI_PublicoGeneralPorNombre.Checked = boCP_ImpCFDI_PublicoGeneralPorNombre
        ' These two boxes are only made visible when checked; nothing here hides them.
        If boCP_ImpCFDI_PublicoGeneralPorNombre Then chkCP_ImpCFDI_PublicoGeneralPorNombre.Visible = True
        chkCP_ImpCFDI_MovFormaPago.Checked = pfrEM_Config("EM_Imp_MFP") = "Si"
        If chkCP_ImpCFDI_MovFormaPago.Checked Then chkCP_ImpCFDI_MovFormaPago.Visible = True

        IdBanco = drFound("IdCta_Banco")
        IdCP_Num_IVA_AC = drFound("IdCta_CP_IVA_AC")
        IdCP_Num_IVA_AP = drFound("IdCta_CP_IVA_AP")
        IdCP_Num_IVA_TR = drFound("IdCta_CP_IVA_TR")
        IdCP_Num_IVA_TP = drFound("IdCta_CP_IVA_TP")
        IdCtaIng = drFound("IdCta_CP_Ventas")
        IdCtaPV_Cost = drFound("IdCta_CP_Costos")
        ' Each id drives both the number combo and the name combo of its account, and
        ' SelectedValue is assigned only when it differs. The text boxes below then copy whatever
        ' text the combos display.
        If cbCP_BancoAsoc.SelectedValue <> IdBanco Then cbCP_BancoAsoc.SelectedValue = IdBanco
        If cbCP_Num_IVA_AC.SelectedValue <> IdCP_Num_IVA_AC Then cbCP_Num_IVA_AC.SelectedValue = IdCP_Num_IVA_AC
        If cbCP_Nom_IVA_AC.SelectedValue <> IdCP_Num_IVA_AC Then cbCP_Nom_IVA_AC.SelectedValue = IdCP_Num_IVA_AC
        If cbCP_Num_IVA_AP.SelectedValue <> IdCP_Num_IVA_AP Then cbCP_Num_IVA_AP.SelectedValue = IdCP_Num_IVA_AP
        If cbCP_Nom_IVA_AP.SelectedValue <> IdCP_Num_IVA_AP Then cbCP_Nom_IVA_AP.SelectedValue = IdCP_Num_IVA_AP
        If cbCP_Num_IVA_TP.SelectedValue <> IdCP_Num_IVA_TP Then cbCP_Num_IVA_TP.SelectedValue = IdCP_Num_IVA_TP
        If cbCP_Nom_IVA_TP.SelectedValue <> IdCP_Num_IVA_TP Then cbCP_Nom_IVA_TP.SelectedValue = IdCP_Num_IVA_TP
        If cbCP_Num_IVA_TR.SelectedValue <> IdCP_Num_IVA_TR Then cbCP_Num_IVA_TR.SelectedValue = IdCP_Num_IVA_TR
        If cbCP_Nom_IVA_TR.SelectedValue <> IdCP_Num_IVA_TR Then cbCP_Nom_IVA_TR.SelectedValue = IdCP_Num_IVA_TR
        If cbCta_Ingresos1.SelectedValue <> IdCtaIng Then cbCta_Ingresos1.SelectedValue = IdCtaIng
        If cbCta_Ingresos2.SelectedValue <> IdCtaIng Then cbCta_Ingresos2.SelectedValue = IdCtaIng
        If cbCta_Costos1.SelectedValue <> IdCtaPV_Cost Then cbCta_Costos1.SelectedValue = IdCtaPV_Cost
        If cbCta_Costos2.SelectedValue <> IdCtaPV_Cost Then cbCta_Costos2.SelectedValue = IdCtaPV_Cost
        txCP_BancoAsoc.Text = cbCP_BancoAsoc.Text
        txCP_Num_IVA_AC.Text = cbCP_Num_IVA_AC.Text
        txCP_Nom_IVA_AC.Text = cbCP_Nom_IVA_AC.Text
        txCP_Num_IVA_AP.Text = cbCP_Num_IVA_AP.Text
        txCP_Nom_IVA_AP.Text = cbCP_Nom_IVA_AP.Text
        txCP_Num_IVA_TP.Text = cbCP_Num_IVA_TP.Text
        txCP_Nom_IVA_TP.Text = cbCP_Nom_IVA_TP.Text
        txCP_Num_IVA_TR.Text = cbCP_Num_IVA_TR.Text
        txCP_Nom_IVA_TR.Text = cbCP_Nom_IVA_TR.Text
        txCta_Ingresos1.Text = cbCta_Ingresos1.Text
        txCta_Ingresos2.Text = cbCta_Ingresos2.Text
        txCta_Costos1.Text = cbCta_Costos1.Text
        txCta_Costos2.Text = cbCta_Costos2.Text

        ' The per-block panel is placed over the summary box and starts hidden.
        panCC_CarBloq.Top = txCC_CarBloq.Top
        panCC_CarBloq.Visible = False
        chlCC_ManejoBloq.Visible = False
        chlCC_TipoCar.Visible = True

        ' These routines run last because they read the controls filled above.
        subVerif_ImpCFDI()

        subVerificarEstado()

        subVerificarCarBloqDetalle()

        boEnProceso = False
        Return False ' Regresa False si se cargaron correctamente los datos.



' Reports the error with its number and description, then returns True to signal failure.
subCargar_Err:
        If Err.Number Then _
            strError = strError & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(strError, MsgBoxStyle.Critical, Me.Text)
        Return True
        Resume

    End Function
End Class

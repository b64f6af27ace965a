' Keeps the CFDI import options on this form in step with the mode held in sCP_ImpCFDI_ManejoDIA.
' subVerif_ImpCFDI maps the mode to one of three options: the third for "NDia", the second for
' "DSIV", and the first for any other value. It highlights the chosen option and shows or hides
' the dependent account rows. It then restacks the rows so hidden ones leave no gap. Finally it
' rebinds the income and cost account combos to filtered catalogs and reselects IdCtaIng and
' IdCtaPV_Cost, with boEnProceso held True throughout the rebinding.
Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    Private Sub subVerif_ImpCFDI()
        ' Each checkbox is assigned only when its state differs from the mode, so exactly one of
        ' the three ends up checked.
        If chkCP_ImpCFDI_ManejoDIA1.Checked <> (sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia") Then chkCP_ImpCFDI_ManejoDIA1.Checked = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"
        If chkCP_ImpCFDI_ManejoDIA2.Checked <> CBool(sCP_ImpCFDI_ManejoDIA = "DSIV") Then chkCP_ImpCFDI_ManejoDIA2.Checked = sCP_ImpCFDI_ManejoDIA = "DSIV"
        If chkCP_ImpCFDI_ManejoDIA3.Checked <> CBool(sCP_ImpCFDI_ManejoDIA = "NDia") Then chkCP_ImpCFDI_ManejoDIA3.Checked = sCP_ImpCFDI_ManejoDIA = "NDia"

        picCP_ImpCFDI_ManejoDIA1.BackColor = If(sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia", Color.Cyan, Color.White)
        picCP_ImpCFDI_ManejoDIA2.BackColor = If(sCP_ImpCFDI_ManejoDIA = "DSIV", Color.Cyan, Color.White)
        picCP_ImpCFDI_ManejoDIA3.BackColor = If(sCP_ImpCFDI_ManejoDIA = "NDia", Color.Cyan, Color.White)

        chkCP_ImpCFDI_ManejoDIA1.BackColor = If(sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia", Color.Cyan, Color.White)
        chkCP_ImpCFDI_ManejoDIA2.BackColor = If(sCP_ImpCFDI_ManejoDIA = "DSIV", Color.Cyan, Color.White)
        chkCP_ImpCFDI_ManejoDIA3.BackColor = If(sCP_ImpCFDI_ManejoDIA = "NDia", Color.Cyan, Color.White)

        ' The bank and PV options are hidden in "NDia" mode; they show in the other two modes.
        chkCP_ImpCFDI_Banco_x_Mov.Visible = (sCP_ImpCFDI_ManejoDIA <> "NDia")
        chkCP_ImpCFDI_ManejoPV.Visible = (sCP_ImpCFDI_ManejoDIA <> "NDia")

        ' The AC and TR VAT rows appear only in the first mode, when the value is neither "DSIV"
        ' nor "NDia".
        txCP_Num_IVA_AC.Visible = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"
        cbCP_Num_IVA_AC.Visible = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"
        txCP_Nom_IVA_AC.Visible = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"
        cbCP_Nom_IVA_AC.Visible = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"
        lbCP_Num_IVA_AC.Visible = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"

        txCP_Num_IVA_TR.Visible = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"
        cbCP_Num_IVA_TR.Visible = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"
        txCP_Nom_IVA_TR.Visible = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"
        cbCP_Nom_IVA_TR.Visible = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"
        lbCP_Num_IVA_TR.Visible = sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia"

        txCta_Costos1.Visible = (sCP_ImpCFDI_ManejoDIA = "NDia" Or chkCP_ImpCFDI_ManejoPV.Checked Or chkCP_ImpCFDI_MovFormaPago.Checked) And Not boModificar
        cbCta_Costos1.Visible = (sCP_ImpCFDI_ManejoDIA = "NDia" Or chkCP_ImpCFDI_ManejoPV.Checked Or chkCP_ImpCFDI_MovFormaPago.Checked) And boModificar

        txCta_Costos2.Visible = (sCP_ImpCFDI_ManejoDIA = "NDia" Or chkCP_ImpCFDI_ManejoPV.Checked Or chkCP_ImpCFDI_MovFormaPago.Checked) And Not boModificar
        cbCta_Costos2.Visible = (sCP_ImpCFDI_ManejoDIA = "NDia" Or chkCP_ImpCFDI_ManejoPV.Checked Or chkCP_ImpCFDI_MovFormaPago.Checked) And boModificar

        lbCta_Costos.Visible = sCP_ImpCFDI_ManejoDIA = "NDia" Or chkCP_ImpCFDI_ManejoPV.Checked Or chkCP_ImpCFDI_MovFormaPago.Checked

        ' In "DSIV" or "NDia" mode the AC row is hidden, so the AP row takes its place. For
        ' example, with AC at Top 100 and Height 21, AP lands at 126 in the first mode and at 100
        ' otherwise.
        cbCP_Num_IVA_AP.Top = cbCP_Num_IVA_AC.Top + If(sCP_ImpCFDI_ManejoDIA = "NDia" Or sCP_ImpCFDI_ManejoDIA = "DSIV", 0, cbCP_Num_IVA_AC.Height + 5)
        ' The companion controls move only when the row's position changed. Each label sits 3
        ' pixels lower than its row.
        If txCP_Num_IVA_AP.Top <> cbCP_Num_IVA_AP.Top Then
            txCP_Num_IVA_AP.Top = cbCP_Num_IVA_AP.Top
            cbCP_Nom_IVA_AP.Top = cbCP_Num_IVA_AP.Top
            txCP_Nom_IVA_AP.Top = cbCP_Num_IVA_AP.Top
            lbCP_Num_IVA_AP.Top = cbCP_Num_IVA_AP.Top + 3
        End If

        ' TP follows AP when the AC and TR rows are hidden, and otherwise follows TR, always with
        ' a 5-pixel gap.
        cbCP_Num_IVA_TP.Top = If(sCP_ImpCFDI_ManejoDIA = "NDia" Or sCP_ImpCFDI_ManejoDIA = "DSIV", cbCP_Num_IVA_AP.Top + cbCP_Num_IVA_AP.Height, txCP_Num_IVA_TR.Top + txCP_Num_IVA_TR.Height) + 5
        If txCP_Num_IVA_TP.Top <> cbCP_Num_IVA_TP.Top Then
            txCP_Num_IVA_TP.Top = cbCP_Num_IVA_TP.Top
            cbCP_Nom_IVA_TP.Top = cbCP_Num_IVA_TP.Top
            txCP_Nom_IVA_TP.Top = cbCP_Num_IVA_TP.Top
            lbCP_Num_IVA_TP.Top = cbCP_Num_IVA_TP.Top + 3
        End If

        cbCta_Ingresos1.Top = If(sCP_ImpCFDI_ManejoDIA = "NDia" Or sCP_ImpCFDI_ManejoDIA = "DSIV", cbCP_Num_IVA_TP.Top + cbCP_Num_IVA_TP.Height, cbCP_Num_IVA_TP.Top + cbCP_Num_IVA_TP.Height) + 5
        If cbCta_Ingresos1.Top <> txCta_Ingresos1.Top Then
            txCta_Ingresos1.Top = cbCta_Ingresos1.Top
            cbCta_Ingresos2.Top = cbCta_Ingresos1.Top
            txCta_Ingresos2.Top = cbCta_Ingresos1.Top
            lbCta_Ingresos.Top = cbCta_Ingresos1.Top + 3
        End If

        ' The costs row always sits one row height plus 5 pixels below the income row.
        cbCta_Costos1.Top = cbCta_Ingresos1.Top + cbCta_Ingresos1.Height + 5
        If cbCta_Costos1.Top <> txCta_Costos1.Top Then
            txCta_Costos1.Top = cbCta_Costos1.Top
            cbCta_Costos2.Top = cbCta_Costos1.Top
            txCta_Costos2.Top = cbCta_Costos1.Top
            lbCta_Costos.Top = cbCta_Costos1.Top + 3
        End If

        Dim dsCC_Ing As New DataSet
        ' pfrCC_EnPoliza must run before the "NDia" filter, because that filter reads IdTemp1. The
        ' filter admits non-affectable accounts, plus affectable ones whose IdTemp1 is 0.
        If sCP_ImpCFDI_ManejoDIA = "NDia" Then
            pfrCC_EnPoliza()
            pfrCC_DataSet2(dsCC_Ing, "(Afectable = 0 OR (Afectable = -1 AND IdTemp1 = 0)) AND TipoCuenta = 'Ing' ")
        Else
            pfrCC_DataSet2(dsCC_Ing, "Afectable = -1 AND TipoCuenta = 'Ing'")
        End If

        ' The flag stays True while all four combos are rebound and reselected, and is cleared
        ' only at the end of the method.
        boEnProceso = True
        cbCta_Ingresos1.DisplayMember = "NumCta"
        cbCta_Ingresos1.ValueMember = "IdCta"
        cbCta_Ingresos1.DataSource = dsCC_Ing.Tables("Catalogo_Cuentas")
        cbCta_Ingresos2.DisplayMember = "NomCta"
        cbCta_Ingresos2.ValueMember = "IdCta"
        cbCta_Ingresos2.DataSource = dsCC_Ing.Tables("Catalogo_Cuentas")

        ' This reselects the stored income account and copies the combo's display text into the
        ' matching text box. The ElseIf branch refreshes the text box when the selection already
        ' matched but the text did not.
        If cbCta_Ingresos1.SelectedValue <> IdCtaIng Then
            cbCta_Ingresos1.SelectedValue = IdCtaIng
            txCta_Ingresos1.Text = cbCta_Ingresos1.Text
        ElseIf txCta_Ingresos1.Text <> cbCta_Ingresos1.Text Then
            txCta_Ingresos1.Text = cbCta_Ingresos1.Text
        End If

        If cbCta_Ingresos2.SelectedValue <> IdCtaIng Then
            cbCta_Ingresos2.SelectedValue = IdCtaIng
            txCta_Ingresos2.Text = cbCta_Ingresos2.Text
        ElseIf txCta_Ingresos2.Text <> cbCta_Ingresos2.Text Then
            txCta_Ingresos2.Text = cbCta_Ingresos2.Text
        End If

        dsCC_Ing.Dispose()
        dsCC_Ing = Nothing

        Dim dsCC_Cos As New DataSet
        ' Affectable cost and expense accounts are offered only outside "NDia" mode with
        ' MovFormaPago checked. Every other case lists the non-affectable ones.
        If sCP_ImpCFDI_ManejoDIA <> "NDia" And chkCP_ImpCFDI_MovFormaPago.Checked Then
            pfrCC_DataSet2(dsCC_Cos, "Afectable = -1 AND (TipoCuenta = 'Cos' OR TipoCuenta = 'Gas')")
        Else
            pfrCC_DataSet2(dsCC_Cos, "Afectable = 0 AND (TipoCuenta = 'Cos' OR TipoCuenta = 'Gas')")
        End If

        cbCta_Costos1.DisplayMember = "NumCta"
        cbCta_Costos1.ValueMember = "IdCta"
        cbCta_Costos1.DataSource = dsCC_Cos.Tables("Catalogo_Cuentas")
        cbCta_Costos2.DisplayMember = "NomCta"
        cbCta_Costos2.ValueMember = "IdCta"
        cbCta_Costos2.DataSource = dsCC_Cos.Tables("Catalogo_Cuentas")

        ' This follows the same reselect-and-mirror pattern as the income combos, using
        ' IdCtaPV_Cost.
        If cbCta_Costos1.SelectedValue <> IdCtaPV_Cost Then
            cbCta_Costos1.SelectedValue = IdCtaPV_Cost
            txCta_Costos1.Text = cbCta_Costos1.Text
        ElseIf txCta_Costos1.Text <> cbCta_Costos1.Text Then
            txCta_Costos1.Text = cbCta_Costos1.Text
        End If

        If cbCta_Costos2.SelectedValue <> IdCtaPV_Cost Then
            cbCta_Costos2.SelectedValue = IdCtaPV_Cost
            txCta_Costos2.Text = cbCta_Costos2.Text
        ElseIf txCta_Costos2.Text <> cbCta_Costos2.Text Then
            txCta_Costos2.Text = cbCta_Costos2.Text
        End If

        dsCC_Cos.Dispose()
        dsCC_Cos = Nothing
        boEnProceso = False
    End Sub

End Class

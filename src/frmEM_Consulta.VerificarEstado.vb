' Sets the read-only, colour, enabled and visibility state of the form's edit controls from the
' shared flag boModificar, and sizes the panel of numbered per-block character boxes.
' subVerificarEstado walks each panel's controls by type and by name. It derives a second flag
' from the account count so that account-structure fields stay locked once accounts exist, and it
' returns False on success or True after showing an error box. subVerificarCarBloqDetalle shows
' the first max(block count, 3) of twenty numbered text/label pairs and resizes panCC_CarBloq
' around them. Both methods read the block count from txCC_Bloq and rely on the numbered names
' txCC_CarBloq1 to txCC_CarBloq20.
Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when every step ran and True when an error was caught, so callers can treat
    ''' the result as an error flag.
    ''' </summary>
    Private Function subVerificarEstado() As Boolean
        ' A runtime error, such as CLng on non-numeric text, jumps to hayerror. Controls handled
        ' before the error keep their new state and the rest stay as they were.
        On Error GoTo hayerror

        Dim i As Control
        Dim boModificarCC As Boolean

        ' In panel1 every TextBox follows edit mode except txEM_Ubic, which is read-only in both
        ' modes.
        For Each i In panel1.Controls
            If i.GetType() Is GetType(TextBox) Then
                With DirectCast(i, TextBox)
                    If (.Name = txEM_Ubic.Name) Then
                        .ReadOnly = True
                        .BackColor = Color.AliceBlue

                    Else
                        .ReadOnly = Not boModificar
                        .BackColor = If(boModificar, Color.White, Color.AliceBlue)

                    End If
                End With


            End If

        Next

        ' boModificarCC stays True unless txCC_CantCuentas holds a number above zero. For example,
        ' "" or "0" keep it True and "12" makes it False, which locks the account-structure
        ' controls even in edit mode.
        boModificarCC = True

            If txCC_CantCuentas.Text <> "" Then
                If IsNumeric(txCC_CantCuentas.Text) Then
                    If CLng(txCC_CantCuentas.Text) > 0 Then boModificarCC = False
                End If
            End If

            For Each i In panCC.Controls
                If i.GetType() Is GetType(TextBox) Then
                    ' Each TextBox starts from boModificar. The cases below override it, and
                    ' unnamed text boxes keep the edit-mode value.
                    Dim boModificarCCno As Boolean = boModificar
                    With DirectCast(i, TextBox)
                        Select Case .Name
                            Case txCC_Formato.Name
                            boModificarCCno = False
                            ' txCC_Formato is shown when its combo counterpart is hidden, that is,
                            ' outside edit mode or when accounts exist.
                            .Visible = (Not boModificarCC Or Not boModificar)

                        Case txCC_ManejoBloq.Name, txCC_NivelDetermanaISR.Name
                            boModificarCCno = False
                            .Visible = Not boModificar

                        Case txCC_Bloq.Name, txCC_CarBloq.Name
                            ' Editable only in edit mode, with the last cbCC_Formato item selected
                            ' and no accounts yet.
                            boModificarCCno = (boModificar And cbCC_Formato.SelectedIndex = cbCC_Formato.Items.Count - 1) And boModificarCC

                        ' These two are read-only in every mode.
                        Case txCC_CarTot.Name, txCC_CantCuentas.Name
                            boModificarCCno = False
                    End Select
                        .ReadOnly = Not boModificarCCno
                        .BackColor = If(boModificarCCno, Color.White, Color.AliceBlue)

                    End With

                Else
                    If i.GetType() Is GetType(ComboBox) Then
                        With DirectCast(i, ComboBox)
                            ' These two combos follow edit mode alone and take the place of the
                            ' text boxes hidden in edit mode. Every other combo in panCC also
                            ' requires that no accounts exist.
                            If .Name = cbCC_ManejoBloq.Name Or
                                .Name = cbCC_NivelDetermanaISR.Name Then
                                .Enabled = boModificar
                                .BackColor = If(boModificar, Color.White, Color.AliceBlue)

                            .Visible = boModificar
                        Else
                                .Enabled = boModificar And boModificarCC
                                .BackColor = If(boModificar And boModificarCC, Color.White, Color.AliceBlue)
                                .Visible = boModificar And boModificarCC

                            End If
                        End With
                    Else
                        If i.GetType() Is GetType(CheckedListBox) Then
                            With DirectCast(i, CheckedListBox)
                                ' The CheckedListBox is locked through SelectionMode.None rather
                                ' than Enabled, under the same condition as the other combos.
                                .SelectionMode = If(boModificar And boModificarCC, SelectionMode.One, SelectionMode.None)
                                .BackColor = If(boModificar And boModificarCC, Color.White, Color.AliceBlue)
                            End With

                        End If
                    End If
                End If
            Next


        chkCC_Config.Enabled = False
        ' This checkbox is never enabled here, and it is hidden only when it is checked and
        ' accounts exist.
        chkCC_Config.Visible = Not chkCC_Config.Checked Or boModificarCC

        ' A checked chkCC_Coprop is forced visible, while an unchecked one keeps its current
        ' visibility.
        If chkCC_Coprop.Checked Then chkCC_Coprop.Visible = True

        chkCC_FormatoMostarSubCta.Enabled = False
        chkCC_FormatoRelleno.Enabled = False
        cmdCargarCatalogo1.Enabled = Not boModificar
        cmdCargarCatalogo2.Enabled = Not boModificar
        cmdCC_Ayuda.Visible = False

        For Each i In panCC_CarBloq.Controls
            If i.GetType() Is GetType(TextBox) Then
                ' A numbered box is editable only when its number does not exceed the block count
                ' in txCC_Bloq and the format condition used for txCC_Bloq also holds.
                Dim boModificarDetalle As Boolean = boModificar And cbCC_Formato.SelectedIndex = cbCC_Formato.Items.Count - 1
                With DirectCast(i, TextBox)

                    Dim sTipo As String = .Name

                    ' Strips one, then two, trailing characters to recover the "txCC_CarBloq"
                    ' prefix. "txCC_CarBloq7" matches on the first check and "txCC_CarBloq12"
                    ' matches on the second.
                    If Mid(sTipo, 1, sTipo.ToString.Length - 1) = "txCC_CarBloq" Then sTipo = Mid(sTipo, 1, sTipo.ToString.Length - 1)
                    If Mid(sTipo, 1, sTipo.ToString.Length - 2) = "txCC_CarBloq" Then sTipo = Mid(sTipo, 1, sTipo.ToString.Length - 2)

                    Dim iCantBloq As Long = 0
                    ' The trailing digits become lNumero. For example, txCC_CarBloq12 gives 12, so
                    ' it is read-only when txCC_Bloq is 4. Every TextBox here must end in digits
                    ' after the prefix, or CLng raises an error caught at hayerror.
                    Dim sNumero As String = Mid(.Name, Len(sTipo) + 1)
                    Dim lNumero As Long = CLng(sNumero)
                    If IsNumeric(txCC_Bloq.Text) Then iCantBloq = CLng(txCC_Bloq.Text)
                    boModificarDetalle = iCantBloq >= lNumero And (boModificar And cbCC_Formato.SelectedIndex = cbCC_Formato.Items.Count - 1)

                    .ReadOnly = Not boModificarDetalle

                    .BackColor = IIf(boModificarDetalle, Color.White, Color.AliceBlue)
                End With
            End If
        Next

        ' Text boxes and combos swap roles by mode. Read-only text boxes are shown outside edit
        ' mode, and enabled combos are shown in edit mode.
        For Each i In panCP.Controls
            If i.GetType() Is GetType(TextBox) Then
                With DirectCast(i, TextBox)
                    .Visible = Not boModificar
                    .ReadOnly = Not boModificar
                    .BackColor = Color.AliceBlue
                End With
            Else
                If i.GetType() Is GetType(ComboBox) Then
                    With DirectCast(i, ComboBox)
                        .Enabled = boModificar
                        .BackColor = IIf(boModificar, Color.White, Color.AliceBlue)
                        .Visible = boModificar
                    End With
                Else
                    If i.GetType() Is GetType(CheckBox) Then
                        With DirectCast(i, CheckBox)
                            .Enabled = boModificar
                        End With
                    End If
                End If
            End If
        Next

        For Each i In panCP_CFDI.Controls
            If i.GetType() Is GetType(CheckBox) Then
                With DirectCast(i, CheckBox)
                    .Enabled = boModificar
                End With

            End If
        Next


        ' The same swap applies here, but two named groups also depend on sCP_ImpCFDI_ManejoDIA
        ' and on two checkboxes.
        For Each i In panCP_CFDI_Ctas.Controls
            If i.GetType() Is GetType(TextBox) Then
                With DirectCast(i, TextBox)
                    If (.Name = "txCP_Num_IVA_AC" Or
                        .Name = "txCP_Nom_IVA_AC" Or
                        .Name = "txCP_Num_IVA_TR" Or
                        .Name = "txCP_Nom_IVA_TR") Then
                        ' The four IVA boxes are hidden whenever sCP_ImpCFDI_ManejoDIA is "DSIV"
                        ' or "NDia". The matching combos below use the same test for edit mode.
                        .Visible = (Not boModificar And sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia")

                    Else
                        If (.Name = "txCta_Costos1" Or
                            .Name = "txCta_Costos2") Then
                            ' The cost-account boxes are shown only with "NDia" or when either
                            ' checkbox is checked.
                            .Visible = (Not boModificar And (sCP_ImpCFDI_ManejoDIA = "NDia" Or
                                chkCP_ImpCFDI_ManejoPV.Checked Or
                                chkCP_ImpCFDI_MovFormaPago.Checked))

                        Else
                            .Visible = Not boModificar
                        End If
                    End If
                    .ReadOnly = Not boModificar
                    .BackColor = Color.AliceBlue

                End With
            Else
                If i.GetType() Is GetType(ComboBox) Then
                    With DirectCast(i, ComboBox)
                        If (.Name = "cbCP_Num_IVA_AC" Or
                            .Name = "cbCP_Nom_IVA_AC" Or
                            .Name = "cbCP_Num_IVA_TR" Or
                            .Name = "cbCP_Nom_IVA_TR") Then
                            .Visible = (boModificar And sCP_ImpCFDI_ManejoDIA <> "DSIV" And sCP_ImpCFDI_ManejoDIA <> "NDia")
                        Else
                            If (.Name = "cbCta_Costos1" Or
                            .Name = "cbCta_Costos2") Then
                                .Visible = (boModificar And (sCP_ImpCFDI_ManejoDIA = "NDia" Or
                                chkCP_ImpCFDI_ManejoPV.Checked Or
                                chkCP_ImpCFDI_MovFormaPago.Checked))

                            Else
                                .Visible = boModificar
                            End If
                        End If
                        .BackColor = If(boModificar, Color.White, Color.AliceBlue)
                        .Enabled = boModificar
                    End With
                Else

                    If i.GetType() Is GetType(CheckBox) Then
                        With DirectCast(i, CheckBox)
                            .Enabled = boModificar
                        End With
                    End If
                End If
            End If
        Next


        ' Save and undo appear only while editing, modify appears only outside editing, and exit
        ' is disabled during editing.
        cmdGuardar.Visible = boModificar
        cmdDeshacer.Visible = boModificar
        cmdModificar.Visible = Not boModificar
        cmdSalir.Enabled = Not boModificar
        ' Each button pair shows the member that matches whether its panel or list is currently
        ' visible.
        cmdCC_CarBloq1.Visible = Not panCC_CarBloq.Visible
        cmdCC_CarBloq2.Visible = panCC_CarBloq.Visible
        cmdCC_ManejoBloq1.Visible = Not chlCC_ManejoBloq.Visible
        cmdCC_ManejoBloq2.Visible = chlCC_ManejoBloq.Visible

        ' OrElse skips CLng on an empty count. Delete is offered only in edit mode, when
        ' boUnicoEjercicio is False and no accounts exist.
        If Not boUnicoEjercicio AndAlso (txCC_CantCuentas.Text = "" OrElse CLng(txCC_CantCuentas.Text) = 0) Then
            cmdEliminar.Enabled = boModificar
            cmdEliminar.Visible = boModificar
        Else
            cmdEliminar.Enabled = False
            cmdEliminar.Visible = False
        End If

        Return False

' Shows the error number and description, then returns True so the caller knows the update stopped
' partway.
hayerror:
        MsgBox("Error al verificar el estado de los controles de la Empresa" &
                vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)

        Return True
        Resume Next
        Return True

    End Function



    Private Sub subVerificarCarBloqDetalle()
        Dim iBloq As Integer = 0
        ' A non-numeric block count is treated as 0.
        If IsNumeric(txCC_Bloq.Text) Then iBloq = CInt(txCC_Bloq.Text)

        Dim j As Integer = iBloq

        ' j becomes max(iBloq, 3). For example, 0 or 2 give 3 and 7 gives 7.
        If j > 3 Then j = iBloq Else j = 3

        For i As Integer = 1 To 20
            Dim sObjeto As String = "txCC_CarBloq" + Format(i, "0")
            ' Looks up controls by name, so txCC_CarBloq1 to 20 and lbCC_CarBloq1 to 20 must exist
            ' in panCC_CarBloq. This method has no error handler.
            Dim t As TextBox = DirectCast(panCC_CarBloq.Controls(sObjeto), TextBox)

            sObjeto = "lbCC_CarBloq" + Format(i, "0")
            Dim lb As Label = DirectCast(panCC_CarBloq.Controls(sObjeto), Label)

            t.Visible = i <= j
            lb.Visible = i <= j

            ' At the last visible box the panel ends 15 pixels past it. Its right edge is aligned
            ' with txCC_CarBloq's right edge, so it grows to the left.
            If j = i Then
                panCC_CarBloq.Width = t.Left + t.Width + 15
                panCC_CarBloq.Left = txCC_CarBloq.Left + txCC_CarBloq.Width - panCC_CarBloq.Width
            End If
        Next i

        ' Below five blocks, the height fits the last visible box (number 3 or 4). From five
        ' blocks on, it is fixed at txCC_CarBloq5's bottom plus 10.
        If iBloq < 5 Then
            Dim sObjeto As String = "txCC_CarBloq" + Format(j, "0")
            Dim t As TextBox = DirectCast(panCC_CarBloq.Controls(sObjeto), TextBox)
            panCC_CarBloq.Height = t.Top + t.Height + 15
        Else
            panCC_CarBloq.Height = txCC_CarBloq5.Top + txCC_CarBloq5.Height + 10

        End If


    End Sub

End Class

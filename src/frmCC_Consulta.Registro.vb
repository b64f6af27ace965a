' Implements the record-level actions of the account catalog query form: creating a blank account
' or a subaccount of the current one, deleting the current account, working out an account's level
' and parent from its dash-separated number, laying out the panels and fields on resize, and
' switching the displayed account. All of these work on the shared dataset dsEMA_CC (table
' Catalogo_Cuentas, looked up by IdCta), the current-account id IdCtaAct and the form state
' iEstado. The boEnProceso flag is raised while a method changes controls, so that handlers and
' nested resizes stand aside. The record functions return False when the action completed and True
' when it was refused or failed.
Imports System.Data.OleDb

Partial Public Class frmCC_Consulta
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Puts the form into New state and prepares the controls for a new account. With boSubCuenta
    ''' False everything is blanked. With True the new account takes the current one as parent, one
    ''' level deeper, with a number proposed by pfrCC_NuevaCta. Returns False on success; on any
    ''' error it reports, closes the form and returns True.
    ''' </summary>
    Private Function subNuevoRegistro(boSubCuenta As Boolean) As Boolean
        'Crea un nuevo registro ---------------------------------------------------------------
        On Error GoTo NotificaError

        iEstado = Estado.Nuevo
        boEnProceso = True

        ' Plain new account: every TextBox directly in panCC is cleared, and the SubCta and CASAT
        ' combos go to index 0, the same reset position subPonerCodAgrup_SubCta falls back to.
        If boSubCuenta = False Then
            Dim ctrl As Object
            For Each ctrl In panCC.Controls
                If ctrl.GetType Is GetType(TextBox) Then
                    ctrl.Text = ""
                End If
            Next

            txCC_Nivel.Text = ""
            cbCC_TipoCta.SelectedIndex = -1

            cbCC_AD.SelectedIndex = -1

            cbCC_SubCta1.SelectedIndex = 0
            cbCC_SubCta2.SelectedIndex = 0
            cbCC_CASAT1.SelectedIndex = 0
            cbCC_CASAT2.SelectedIndex = 0
        Else
            Dim lNivel As Long = 0
            Dim sCta As String = txCC_Num.Text
            Dim sNom As String = txCC_Nom.Text

            ' The subaccount's level is the parent's plus one, and a blank or non-numeric level
            ' counts as 0. So "2" becomes 3 and "" becomes 1.
            If IsNumeric(txCC_Nivel.Text) Then lNivel = CLng(txCC_Nivel.Text)
            lNivel += 1
            txCC_Nivel.Text = lNivel
            ' These read IdCtaAct before it is reset to -1 below, so the current account becomes
            ' the parent in both combos; moving that reset above this point would lose the parent.
            cbCC_SubCta1.SelectedValue = IdCtaAct
            cbCC_SubCta2.SelectedValue = IdCtaAct
            cbCC_CASAT1.SelectedIndex = 0
            cbCC_CASAT2.SelectedIndex = 0

            ' The parent's grouping code is copied only when grouping codes are managed and the
            ' parent has one other than "0". Passing False makes subPonerCodAgrup_SubCta use this
            ' text instead of looking the code up.
            If boCC_ManejoCodAgrup AndAlso txCC_CASAT1.Text <> "" AndAlso txCC_CASAT1.Text <> "0" Then
                Call subPonerCodAgrup_SubCta(txCC_CASAT1.Text, False)
            End If


            ' The proposed number is derived from the parent's number held in sCta against the
            ' loaded catalog. The name is cleared so the user must type one.
            sNom = modEMA.pfrCC_NuevaCta(sCta, dsEMA_CC, True)
            txCC_Num.Text = sNom

            txCC_Nom.Text = ""
        End If
        cbCC_CtaEspecial1.SelectedIndex = -1
        ' -1 in IdCtaAct and txCC_ID marks a record not yet stored, so the calls further down
        ' receive -1 as the account id.
        IdCtaAct = -1

        txCC_ID.Text = "-1"
        ' The registration date defaults to the current date through CVFechaF; the remaining
        ' fields get the defaults of a fresh account.
        dtCC_Alta.Value = CVFechaF(Now())
        txISR_Determina.Text = "-"
        txNivelTipoCuenta.Text = "100"
        txRFC.Text = ""
        txCtaAsoc1.Text = ""
        txCtaAsoc2.Text = ""
        cbCC_CtaEspecial1.SelectedIndex = -1
        cbCC_CtaEspecial2.SelectedIndex = -1

        boCtaAfectable = True

        Call subVerificarEstado()



        If boAltaCuenta = True Then
            ' With boAltaCuenta set, frmIMP_Bal_Datos is passed the new number and name through
            ' subAlta_Datos.
            Call frmIMP_Bal_Datos.subAlta_Datos(IdCtaAct, txCC_Num.Text, txCC_Nom.Text, False)
        End If

        If boNiveles Then
            Call subBuscarNivel("-")
        End If

        ' Focus goes to the account number so typing starts there; the flag is lowered only after
        ' every control change is done.
        txCC_Num.Select()

        boEnProceso = False
        Return False

NotificaError:
        MsgBox("Error al crear nuevo registro" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Resume Salir
Salir:
        Me.Close()

        Return True
    End Function

    ''' <summary>
    ''' Deletes the current account only after several refusal checks: the form is not in Consulta
    ''' state, the account has policy movements (pfrPolMovCC_VerifExist True), the catalog is empty,
    ''' subaccounts exist, or the user does not confirm. Each refusal returns True without touching
    ''' data. On success it returns False after reloading the dataset and choosing a neighbour
    ''' account.
    ''' </summary>
    Private Function subEliminarRegistro() As Boolean
        On Error GoTo NotificaError

        If iEstado <> Estado.Consulta Then
            lbActualizando.Visible = False
            Return True
        End If

        lbActualizando.Text = "Eliminando"
        lbActualizando.Visible = True

        Dim s As String = ""
        ' A True result blocks the deletion; the message appears only when the check supplied
        ' detail text in s.
        If pfrPolMovCC_VerifExist(IdCtaAct, s) = True Then
            If s <> "" Then
                MsgBox("No es posible eliminar la cuenta actual debido a que tiene movimientos de Pólizas" & vbCrLf & s, MsgBoxStyle.Critical, Me.Text)
            End If

            lbActualizando.Visible = False
            Return True
        End If

        If dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Count < 1 Then
            lbActualizando.Visible = False
            Return True
        End If
        ' The command builder attached to the adapter supplies the DELETE command that Update uses
        ' below.
        Dim scb As New OleDbCommandBuilder(adapterEMA_CC)

        ' This is the row count before the delete; it decides whether the form closes and which
        ' row becomes current afterwards.
        Dim l As Long = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Count

        ' Any row whose IdSubCtaDe points at this account is a child; only the first one found is
        ' named in the message.
        Dim dr() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = " & IdCtaAct)
        If Not dr Is Nothing And dr.Length > 0 Then
            MsgBox("No es posible eliminar la cuenta actual debido a que existen SubCuentas asociadas con la cuenta actual" & vbCrLf & "SubCuenta: " & dr(0).Item("NumCta") & "  " & dr(0).Item("NomCta"), MsgBoxStyle.Critical, Me.Text)

            lbActualizando.Visible = False
            Return True
        End If

        ReDim dr(0)
        ' Rows.Find looks up by the table's primary key.
        dr(0) = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(IdCtaAct)

        ' The parent id is read before Delete because a deleted row's current values can no longer
        ' be read.
        Dim lIdSubCtaDe As Long = dr(0).Item("IdSubCtaDe")

        If MsgBox("¿ Desea eliminar la cuenta: " & dr(0).Item("NumCta") & "  " & dr(0).Item("NomCta") & " ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, Me.Text) <> MsgBoxResult.Yes Then
            lbActualizando.Visible = False
            Return True
        End If

        ' Held until subCtrIni ends: Mono moves the bound combos off the removed row, and their
        ' handlers would reload the account in the middle of the delete.
        boEnProceso = True
        dr(0).Delete()
        ' Update sends the deletion to the database, and AcceptChanges then removes the row from
        ' the table.
        adapterEMA_CC.Update(dsEMA_CC, "Catalogo_Cuentas")
        dsEMA_CC.AcceptChanges()

        ' Deleting the only account leaves nothing to show, so the form closes.
        If l < 2 Then
            Me.Close()
            lbActualizando.Visible = False
            Return True
        End If

        ' A top-level account (parent 0) is replaced by the last remaining row. With 10 rows
        ' before the delete, 9 remain, and index l - 2 = 8 is the last one. A subaccount is
        ' replaced by its parent.
        If lIdSubCtaDe = 0 Then
            IdCtaAct = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(l - 2).Item("IdCta")
        Else
            IdCtaAct = lIdSubCtaDe
        End If

        Call pfaActualiza("Cuenta", Me.Name)


        'Actualiza Data Set
        adapterEMA_CC.Dispose()
        ' The adapter and dataset are disposed and rebuilt from the database by pfrCC_DataSet
        ' before subCtrIni runs.
        dsEMA_CC.Dispose()

        Call pfrCC_DataSet(adapterEMA_CC, dsEMA_CC)

        Call subCtrIni()
        lbActualizando.Visible = False
        Return False

NotificaError:
        ' On failure the message is shown, subCtrIni still runs and True is returned.
        MsgBox("Error al eliminar el registro" & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Call subCtrIni()
        lbActualizando.Visible = False
        Return True

    End Function

    ''' <summary>
    ''' Maps the report-handling combo to a code: index 0 gives "TI", 1 gives "MA" and 2 gives "SC".
    ''' No selection (-1) or any other index gives "NM".
    ''' </summary>
    Private Function subVerificarCC_ManejoReportes() As String
        Dim sCC_ManejoReportes As String = "NM"
        Dim sCC_ManejoReportesDesc As String = "No aparece en reportes"
        'ManejoReportes ----------------------------------------------------------------------------------
        Select Case cbCC_ManejoReportes.SelectedIndex
            Case 0
                sCC_ManejoReportes = "TI"
                sCC_ManejoReportesDesc = "Cuenta Título (Nivel 1)"
            Case 1
                sCC_ManejoReportes = "MA"
                sCC_ManejoReportesDesc = "Cuenta de Mayor (Nivel 2)"
            Case 2
                sCC_ManejoReportes = "SC"
                sCC_ManejoReportesDesc = "SubCuenta (Nivel 3)"
        End Select
        Return sCC_ManejoReportes
    End Function

    ''' <summary>
    ''' Fills txCC_Nivel and the parent combo cbCC_SubCta1 when AP_CCF_ManejoBloques is "BN" or
    ''' "BM"; in any other mode it only defaults a blank level to "1". When the combo resolves to a
    ''' catalog row, that row is the parent and its level plus one becomes this account's level.
    ''' Otherwise the parent is inferred from the account number.
    ''' </summary>
    Private Sub subVerificaNivel()
        If AP_CCF_ManejoBloques = "BN" Or AP_CCF_ManejoBloques = "BM" Then
            Dim IdCta As Long = cbCC_SubCta1.SelectedValue
            ' SelectedValue 0 may mean the text was typed rather than picked, so the text is
            ' matched exactly against the list. The "--- Cuenta de mayor ---" entry is treated
            ' like "-", meaning no parent.
            If IdCta = 0 Then
                Dim s As String = cbCC_SubCta1.Text
                If s = "--- Cuenta de mayor ---" Then s = "-"
                If s <> "-" Then
                    Dim x As Integer = cbCC_SubCta1.FindStringExact(s)
                    If x >= 0 Then
                        cbCC_SubCta1.SelectedIndex = x
                        IdCta = cbCC_SubCta1.SelectedValue
                    End If
                End If
            End If
            ' A parent id that is no longer in the catalog is treated as no parent, so the
            ' number-based rule below applies.
            If IdCta <> 0 Then
                Dim dr As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(IdCta)
                If Not dr Is Nothing Then
                    txCC_Nivel.Text = dr.Item("Nivel") + 1
                Else
                    IdCta = 0
                End If
            End If

            ' The part from the first dash on, with dashes and zeros removed, is non-empty only
            ' when some segment after the first has a nonzero digit. Otherwise the number is a
            ' first-level one and the level is left unchanged.
            If IdCta = 0 And txCC_Num.Text <> "" Then
                Dim sCta As String = txCC_Num.Text
                Dim lPos As Long = InStr(sCta, "-")
                Dim sOp As String = Mid(sCta, lPos)
                sOp = Replace(sOp, "-", "")
                sOp = Replace(sOp, "0", "")

                If sOp <> "" Then
                    ' Counts the trailing all-zero segments: once zeros are removed, each such
                    ' segment leaves a bare trailing dash. For "1100-0010-0000" the tail
                    ' "-0010-0000" becomes "-1-", giving lPos = 2. For "1100-0010-0005" it becomes
                    ' "-1-5", giving lPos = 1.
                    sOp = Mid(sCta, lPos)
                    sOp = Replace(sOp, "0", "")
                    lPos = 1

                    For l As Integer = Len(sOp) To 1 Step -1
                        If Mid(sOp, l, 1) = "-" Then
                            lPos += 1
                        Else
                            Exit For
                        End If
                    Next l

                    ' The last lPos segments are replaced by zeros of the same width, leaving the
                    ' parent's number. The level is the segment count minus lPos plus one.
                    ' "1100-0010-0000" gives parent "1100-0000-0000" and level 2; "1100-0010-0005"
                    ' gives "1100-0010-0000" and level 3.
                    Dim s() As String = Split(sCta, "-")
                    For lp As Long = s.Length - lPos To s.Length - 1
                        Dim sCta2 As String = StrDup(s(lp).Length, "0")
                        s(lp) = sCta2
                    Next

                    txCC_Nivel.Text = Format(s.Length - lPos + 1, "0")
                    Dim sCtaMezc As String = Join(s, "-")

                    ' The parent combo is moved only when it shows something else, and a match at
                    ' index 0 is not taken but falls to the reset branch. The message is skipped
                    ' when the derived parent is all zeros, but the combo is still reset to index
                    ' 0.
                    If sCtaMezc <> cbCC_SubCta1.Text And Not s.Length = lPos Then
                        lPos = cbCC_SubCta1.FindStringExact(sCtaMezc)
                        If lPos > 0 Then
                            cbCC_SubCta1.SelectedIndex = lPos
                        Else
                            sOp = Replace(sCtaMezc, "0", "")
                            sOp = Replace(sOp, "-", "")
                            If sOp <> "" Then
                                MsgBox("La Cuenta acumuladora (" & sCtaMezc & ") no se puede localizar", MsgBoxStyle.Critical, Me.Text)
                            End If
                            cbCC_SubCta1.SelectedIndex = 0
                        End If
                    End If
                End If

            End If


        ElseIf txCC_Nivel.Text = "" Then
            txCC_Nivel.Text = "1"
        End If

    End Sub

    ''' <summary>
    ''' Lays out the form: the widths of panCC and of panNiveles (when boNiveles), the extra panel
    ''' below panCC in CL/PV or BAN modes, and the column positions of the fields inside panCC. The
    ''' flag raised here makes nested calls caused by these size changes return at once. Any error
    ''' is reported and the form closes.
    ''' </summary>
    Private Sub subResize()
        'Ajusta las ventanas a la pantalla del usuario
        On Error GoTo NotificaError

        If boEnProceso Then Exit Sub
        Dim EnProceso As Boolean
        EnProceso = boEnProceso
        boEnProceso = True


        Dim nuevo_ancho As Double

        ' The form may not be wider than frmAP_Menu minus 50. When it is, or both panels would not
        ' fit, the form is clamped and panNiveles gets the width left after panCC, never below its
        ' minimum, in which case panCC gives way. Example: a menu of 1000, panCC of 600 and a
        ' minimum of 300 give a form of 950 and panNiveles of 950 - 35 - 600 = 315.
        If boNiveles Then
            nuevo_ancho = Me.Width - 35

            If Me.Width > frmAP_Menu.Width - 50 Or panCC.Width + panNiveles.Width + 35 > frmAP_Menu.Width - 50 Then

                Me.Width = frmAP_Menu.Width - 50
                nuevo_ancho = Me.Width - 35 - panCC.Width

                If nuevo_ancho < panNiveles.MinimumSize.Width Then
                    panNiveles.Width = panNiveles.MinimumSize.Width
                    nuevo_ancho = Me.Width - 35 - panNiveles.Width
                    panCC.Width = nuevo_ancho
                Else
                    panNiveles.Width = nuevo_ancho
                End If

            Else
                ' Within the limit, panNiveles takes the spare width when the form is wide enough
                ' for both panels; otherwise the form is widened to fit them.
                If Me.Width >= panCC.Width + panNiveles.Width + 35 Then
                    panNiveles.Width = nuevo_ancho - panCC.Width
                Else
                    Me.Width = panCC.Width + panNiveles.Width + 35
                End If
            End If

            ' panNiveles sits right after panCC, and the tree view fills it, reusing its left
            ' offset as the bottom margin.
            panNiveles.Left = panCC.Left + panCC.Width

            tvNiveles.Width = panNiveles.Width - tvNiveles.Left

            panNiveles.Height = Me.Height - panNiveles.Top - 50
            tvNiveles.Height = panNiveles.Height - tvNiveles.Top - tvNiveles.Left
        Else
            panCC.Width = Me.Width - 35
        End If

        ' In CL/PV or BAN mode, panCC shrinks to its minimum height and the extra panel is stacked
        ' under it, with the form growing to show it. The CL/PV panel reaches the bottom of
        ' txPV_Pais in PV mode, or of txCtaAsoc1 otherwise, plus 20.
        If boCL Or boPV Then
            panCC.Height = panCC.MinimumSize.Height

            panCL_PV.Height = IIf(boPV, txPV_Pais.Top + txPV_Pais.Height, txCtaAsoc1.Top + txCtaAsoc1.Height) + 20
            panCL_PV.Top = panCC.Top + panCC.Height

            If Me.Height < panCL_PV.Top + panCL_PV.Height + 50 Then Me.Height = panCL_PV.Top + panCL_PV.Height + 30

            panCL_PV.Left = 0
            If boNiveles Then
                panCL_PV.Width = panNiveles.Left - 5
            Else
                panCL_PV.Width = Me.Width
            End If

        ElseIf boBAN Then

            panCC.Height = panCC.MinimumSize.Height

            panBAN.Top = panCC.Top + panCC.Height

            If Me.Height < panBAN.Top + panBAN.Height + 50 Then Me.Height = panBAN.Top + panBAN.Height + 30

            panBAN.Left = 0
            If boNiveles Then
                panBAN.Width = panNiveles.Left - 5
            Else
                panBAN.Width = Me.Width
            End If


        Else
            panCC.Height = Me.Height - panCC.Top - 50
        End If


        ' The field layout is redone only when the name box width no longer matches panCC, so
        ' repeated resizes at the same width skip it.
        If txCC_Nom.Width <> panCC.Width - txCC_Nom.Left - 10 Then
            txCC_Nom.Width = panCC.Width - txCC_Nom.Left - 10


            ' The midpoint splits panCC into two columns. Left-column fields end 10 before it;
            ' right-column fields start at it and end 10 before the panel edge. Example:
            ' txCC_Nom.Left of 100 in a 900-wide panCC gives a name box of 790 and a midpoint of
            ' 450.
            nuevo_ancho = (txCC_Nom.Left + txCC_Nom.Width + 10) / 2


            lbCC_Formato.Left = nuevo_ancho
            ' Each combo gets the same Left and Width as its companion text box, so the two occupy
            ' the same spot.
            cbCC_Nom.Left = txCC_Nom.Left
            cbCC_Nom.Width = txCC_Nom.Width


            lbCC_ID.Left = lbCC_Formato.Left + lbCC_Formato.Width + 30
            txCC_ID.Left = lbCC_ID.Left + lbCC_ID.Width + 5

            txCC_Num.Width = nuevo_ancho - 10 - txCC_Num.Left
            cbCC_Num.Left = txCC_Num.Left
            cbCC_Num.Width = txCC_Num.Width

            txCC_TipoCta.Width = txCC_Num.Width
            cbCC_TipoCta.Left = txCC_Num.Left
            cbCC_TipoCta.Width = txCC_Num.Width

            chkCC_CtaEspecial.Left = nuevo_ancho
            lbCC_CtaEspecial.Left = nuevo_ancho
            txCC_CtaEspecial.Left = lbCC_CtaEspecial.Left + lbCC_CtaEspecial.Width + 10
            txCC_CtaEspecial.Width = panCC.Width - txCC_CtaEspecial.Left - 10
            cbCC_CtaEspecial1.Left = txCC_CtaEspecial.Left
            cbCC_CtaEspecial1.Width = txCC_CtaEspecial.Width

            cbCC_CtaEspecial2.Left = txCC_CtaEspecial.Left
            cbCC_CtaEspecial2.Width = txCC_CtaEspecial.Width

            txCC_Nivel.Width = txCC_Num.Width
            txCC_AD.Width = txCC_Num.Width
            cbCC_AD.Left = txCC_AD.Left
            cbCC_AD.Width = txCC_AD.Width

            txCC_SubCta1.Width = nuevo_ancho - 10 - txCC_SubCta1.Left
            cbCC_SubCta1.Left = txCC_SubCta1.Left
            cbCC_SubCta1.Width = txCC_SubCta1.Width


            txCC_SubCta2.Left = nuevo_ancho
            txCC_SubCta2.Width = panCC.Width - txCC_SubCta2.Left - 10
            cbCC_SubCta2.Width = txCC_SubCta2.Width
            cbCC_SubCta2.Left = txCC_SubCta2.Left


            txCC_CASAT1.Width = nuevo_ancho - 10 - txCC_CASAT1.Left

            cbCC_CASAT1.Width = txCC_CASAT1.Width
            cbCC_CASAT1.Left = txCC_CASAT1.Left

            txCC_CASAT2.Left = nuevo_ancho
            txCC_CASAT2.Width = panCC.Width - txCC_CASAT2.Left - 10
            cbCC_CASAT2.Width = txCC_CASAT2.Width
            cbCC_CASAT2.Left = txCC_CASAT2.Left

            txISR_Determina.Width = cbCC_CASAT1.Width
            cbISR_Determina.Width = txISR_Determina.Width
            cbISR_Determina.Left = txISR_Determina.Left

            dtCC_Alta.Width = nuevo_ancho - 10 - dtCC_Alta.Left
            txCC_Alta.Left = dtCC_Alta.Left
            txCC_Alta.Width = dtCC_Alta.Width

            cmdNuevo2.Left = txCC_SubCta2.Left + txCC_SubCta2.Width - cmdNuevo2.Width
            lbNuevo.Left = panCC.Width - lbNuevo.Width

            ' The associated-account boxes take the CASAT column positions, shifted by panCC.Left,
            ' so they line up with the CASAT columns of panCC.
            txCtaAsoc1.Left = txCC_CASAT1.Left + panCC.Left
            cbCtaAsoc1.Left = txCtaAsoc1.Left
            txCtaAsoc1.Width = txCC_CASAT1.Width
            cbCtaAsoc1.Width = txCtaAsoc1.Width

            txCtaAsoc2.Left = txCC_CASAT2.Left + panCC.Left
            cbCtaAsoc2.Left = txCtaAsoc2.Left
            txCtaAsoc2.Width = txCC_CASAT2.Width
            cbCtaAsoc2.Width = txCtaAsoc2.Width

            cbPV_TipoOp.Left = txPV_TipoOp.Left : cbPV_TipoOp.Width = txPV_TipoOp.Width
            cbPV_TipoTercero.Left = txPV_TipoTercero.Left : cbPV_TipoTercero.Width = txPV_TipoTercero.Width
            cbPV_Pais1.Left = txPV_Pais.Left
            cbPV_Pais2.Left = cbPV_Pais1.Left + cbPV_Pais1.Width + 8
            cbPV_Pais2.Width = cbPV_TipoTercero.Left + cbPV_TipoTercero.Width - cbPV_Pais2.Left

            ' The BAN combos are realigned to their text boxes only when their widths differ.
            If cbBAN_Datos1.Width <> txBAN_Datos1.Width Then
                cbBAN_Datos1.Width = txBAN_Datos1.Width : cbBAN_Datos1.Left = txBAN_Datos1.Left
                cbBAN_Datos2.Width = txBAN_Datos2.Width : cbBAN_Datos2.Left = txBAN_Datos2.Left
                cbBAN_Datos3.Width = txBAN_Datos3.Width : cbBAN_Datos3.Left = txBAN_Datos3.Left
            End If


        End If

        boEnProceso = EnProceso

        Exit Sub
NotificaError:
        MsgBox("Error al dar formato a la pantalla." & vbCrLf & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Resume Salir
Salir:
        ' On error the flag is restored before closing.
        boEnProceso = EnProceso
        Me.Close()

    End Sub

    ''' <summary>
    ''' Loads the operation types for sTipoPV into cbPV_TipoOp. When the loader returns True, the
    ''' combo is not rebound and its Tag is cleared. Otherwise it is bound to table
    ''' SAT_IVA_PV_TipoOp, showing PV_TipoOp with Clave as the value, and Tag keeps the type the
    ''' list was loaded for.
    ''' </summary>
    Private Sub subPV_TipoOp(sTipoPV As String)
        Dim dsData As New DataSet

        If pfrSAT_IVA_PV_TiposOp_DataSet(dsData, sTipoPV, True) = True Then
            cbPV_TipoOp.Tag = ""
        Else
            cbPV_TipoOp.DisplayMember = "PV_TipoOp"
            cbPV_TipoOp.ValueMember = "Clave"
            cbPV_TipoOp.DataSource = dsData.Tables("SAT_IVA_PV_TipoOp")
            cbPV_TipoOp.Tag = sTipoPV
        End If
    End Sub

    ''' <summary>
    ''' Selects the grouping code in both CASAT combos. With boBuscarCodAgrup, the sCodAgrup
    ''' argument is ignored and the code is taken from the parent chosen in cbCC_SubCta1. If there
    ''' is no parent or its code is empty, both combos are reset to index 0.
    ''' </summary>
    Private Sub subPonerCodAgrup_SubCta(sCodAgrup As String, boBuscarCodAgrup As Boolean)

        If boBuscarCodAgrup Then
            Dim IdCta_SubCta1 As Long = cbCC_SubCta1.SelectedValue
            sCodAgrup = ""

            If IdCta_SubCta1 > 0 Then
                Dim dr As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Find(IdCta_SubCta1)
                If Not dr Is Nothing Then
                    sCodAgrup = dr.Item("CodAgrup")
                End If
            End If

            If sCodAgrup = "" Then
                cbCC_CASAT1.SelectedIndex = 0
                cbCC_CASAT2.SelectedIndex = 0
                Exit Sub
            End If
        End If

        Dim sCodAgrup2 As String = sCodAgrup
        ' A code without a dot is tried first with ".01" appended, so "102" is tried as "102.01",
        ' and then as given. The text box receives whichever form matched.
        If sCodAgrup.IndexOf(".") = -1 Then sCodAgrup2 &= ".01"

        '--Buscando Código Agrupador Agrupador
        Dim l As Integer = cbCC_CASAT1.FindStringExact(sCodAgrup2)
        If l >= 0 Then
            cbCC_CASAT1.SelectedIndex = l
        Else
            l = cbCC_CASAT1.FindStringExact(sCodAgrup)
            If l >= 0 Then
                cbCC_CASAT1.SelectedIndex = l
                sCodAgrup2 = sCodAgrup
            End If
        End If

        ' CASAT2 follows CASAT1's value, and its text box mirrors its display text. With no match,
        ' both combos return to index 0 and the text boxes keep their contents.
        If l >= 0 Then
            txCC_CASAT1.Text = sCodAgrup2
            If cbCC_CASAT1.SelectedValue <> cbCC_CASAT2.SelectedValue Then
                cbCC_CASAT2.SelectedValue = cbCC_CASAT1.SelectedValue
            End If
            txCC_CASAT2.Text = cbCC_CASAT2.Text
        Else
            cbCC_CASAT1.SelectedIndex = 0
            cbCC_CASAT2.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Only flags a pending refresh and shows the notice; no data is reloaded here.
    ''' </summary>
    Public Sub subActualiza()
        lbActualizando.Text = "Actualización pendiente"
        lbActualizando.Visible = True
        boPendiente = True
    End Sub

    ''' <summary>
    ''' Requests a full reload instead of a pending refresh and clears boPendiente; always returns
    ''' False.
    ''' </summary>
    Public Function subReCargarTodo() As Boolean
        lbActualizando.Text = "Actualización pendiente"
        lbActualizando.Visible = True
        boRecargar = True
        boPendiente = False
        Return False
    End Function

    ''' <summary>
    ''' Switches to account IdCtaNueva only in Consulta state. While an edit is in progress, a
    ''' different account is refused with a message, and the same account leaves the edit untouched
    ''' and only brings the form forward.
    ''' </summary>
    Public Sub subSelecciona(IdCtaNueva As Long)
        If iEstado <> Estado.Consulta Then
            If IdCtaAct <> IdCtaNueva Then
                MsgBox("La Cuenta actual se encuentra en una modificación y no puede ser cancelada para seleccionar una cuenta diferente", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If
        Else
            IdCtaAct = IdCtaNueva
            Call subCargarDatos()
        End If

        Me.Select()
    End Sub

    ''' <summary>
    ''' Finds an account by its displayed number. The combo index is used as a row index into
    ''' Catalogo_Cuentas and column 0 as the id, so the combo list has to be in the same order as
    ''' the table rows. An unknown number only beeps.
    ''' </summary>
    Public Sub subSeleccionaCta(sCtaNueva As String)
        Dim index As Long = cbCC_Num.FindStringExact(sCtaNueva)
        If index < 0 Then
            Beep()
            Exit Sub
        End If

        Dim IdCta As Long = dsEMA_CC.Tables("Catalogo_Cuentas").Rows(index).Item(0)

        If iEstado <> Estado.Consulta Then
            If IdCtaAct <> IdCta Then
                MsgBox("La Cuenta actual se encuentra en una modificación y no puede ser cancelada para seleccionar una cuenta diferente", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If
        Else
            IdCtaAct = IdCta
            Call subCargarDatos()
        End If

        Me.Select()
    End Sub

End Class

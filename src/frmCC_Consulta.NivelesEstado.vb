' Builds the account hierarchy tree and sets each control's editable, visible and enabled state on
' the account catalog form. subNiveles reads the Catalogo_Cuentas table of dsEMA_CC and nests rows
' under their parent by matching IdSubCtaDe to the parent's IdCta, down to nine levels.
' subVerificarEstado reads the form mode iEstado, the account-kind flags boCL, boPV, boBAN,
' boCoPropiedad and boCtaAfectable, several check boxes and the record index iReg. It then sets
' the controls of panCC, panCL_PV and panBAN and the command buttons from them. The controls
' reflect those shared fields only as they stood at the last call, so a change of mode or record
' needs another call before the screen matches.
Imports System.ComponentModel
Imports ACE

Partial Public Class frmCC_Consulta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds tvNiveles from scratch, one loop per depth, each running a Select on the table for
    ''' the children of the current row. Every node's text is the account number and name, and its
    ''' children are the rows whose IdSubCtaDe equals its IdCta.
    ''' </summary>
    Private Sub subNiveles()
        'Primero borrar los Nodos anteriores
        tvNiveles.Nodes.Clear()

        'Consultar los elementos del primer nivel
        Dim Vector() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = 0")

        ' Top-level accounts are the rows with IdSubCtaDe = 0; with none, the tree stays empty
        ' after the Clear above.
        If Vector IsNot Nothing And Vector.Length > 0 Then                      'Solo continua si hay Cuentas en el primer nivel
            'Agregar cada elemento del primer nivel
            For k1 = 0 To Vector.Length - 1
                Dim Nodo1 As New TreeNode
                Dim Texto1 As String

                ' Two spaces separate number and name, so a row with NumCta 1100 and NomCta Bancos
                ' shows as "1100  Bancos".
                Texto1 = Vector(k1)("NumCta") & "  " & Vector(k1)("NomCta")
                Nodo1 = New TreeNode(Texto1)
                ' Only first-level nodes go into the tree's root collection; every deeper node is
                ' added under its parent node.
                tvNiveles.Nodes.Add(Nodo1)

                'Consultar los elementos del 2o nivel
                Dim VectorB() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = " & Vector(k1)("IdCta"))

                'Agregar cada elemento del 2o nivel
                For k2 = 0 To VectorB.Length - 1
                    Dim Nodo2 As New TreeNode
                    Dim Texto2 As String

                    Texto2 = VectorB(k2)("NumCta") & "  " & VectorB(k2)("NomCta")
                    ' Nodes.Add(String) returns the TreeNode it creates, and that node becomes the
                    ' parent for the next level's rows.
                    Nodo2 = Nodo1.Nodes.Add(Texto2)

                    'Consultar los elementos del 3er nivel
                    Dim VectorC() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = " & VectorB(k2)("IdCta"))

                    'Agregar cada elemento del 3ro nivel
                    For k3 = 0 To VectorC.Length - 1
                        Dim Nodo3 As New TreeNode
                        Dim Texto3 As String

                        Texto3 = VectorC(k3)("NumCta") & "  " & VectorC(k3)("NomCta")
                        ' Rows whose IdSubCtaDe names an IdCta not present in the table are never
                        ' reached by any loop, so they do not appear in the tree.
                        Nodo3 = Nodo2.Nodes.Add(Texto3)

                        'Consultar los elementos del 4o nivel
                        Dim VectorD() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = " & VectorC(k3)("IdCta"))

                        'Agregar cada elemento del 4o nivel
                        For k4 = 0 To VectorD.Length - 1
                            Dim Nodo4 As New TreeNode
                            Dim Texto4 As String

                            Texto4 = VectorD(k4)("NumCta") & "  " & VectorD(k4)("NomCta")
                            Nodo4 = Nodo3.Nodes.Add(Texto4)

                            'Consultar los elementos del 5o nivel
                            Dim VectorE() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = " & VectorD(k4)("IdCta"))

                            'Agregar cada elemento del 5o nivel
                            For k5 = 0 To VectorE.Length - 1
                                Dim Nodo5 As New TreeNode
                                Dim Texto5 As String

                                Texto5 = VectorE(k5)("NumCta") & "  " & VectorE(k5)("NomCta")
                                Nodo5 = Nodo4.Nodes.Add(Texto5)

                                'Consultar los elementos del 6o nivel
                                Dim VectorF() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = " & VectorE(k5)("IdCta"))

                                'Agregar cada elemento del 6o nivel
                                For k6 = 0 To VectorF.Length - 1
                                    Dim Nodo6 As New TreeNode
                                    Dim Texto6 As String

                                    Texto6 = VectorF(k6)("NumCta") & "  " & VectorF(k6)("NomCta")
                                    ' Each level repeats the same pattern: build the text, add
                                    ' under the previous level's node, then query that row's
                                    ' children.
                                    Nodo6 = Nodo5.Nodes.Add(Texto6)

                                    'Consultar los elementos del 7o nivel
                                    Dim VectorG() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = " & VectorF(k6)("IdCta"))

                                    'Agregar cada elemento del 7o nivel
                                    For k7 = 0 To VectorG.Length - 1
                                        Dim Nodo7 As New TreeNode
                                        Dim Texto7 As String

                                        Texto7 = VectorG(k7)("NumCta") & "  " & VectorG(k7)("NomCta")
                                        Nodo7 = Nodo6.Nodes.Add(Texto7)

                                        'Consultar los elementos del 8o nivel
                                        Dim VectorH() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = " & VectorG(k7)("IdCta"))

                                        'Agregar cada elemento del 8o nivel
                                        For k8 = 0 To VectorH.Length - 1
                                            Dim Nodo8 As New TreeNode
                                            Dim Texto8 As String

                                            Texto8 = VectorH(k8)("NumCta") & "  " & VectorH(k8)("NomCta")
                                            Nodo8 = Nodo7.Nodes.Add(Texto8)

                                            'Consultar los elementos del 9o nivel
                                            Dim VectorI() As DataRow = dsEMA_CC.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = " & VectorH(k8)("IdCta"))

                                            'Agregar cada elemento del 9o nivel
                                            For k9 = 0 To VectorI.Length - 1
                                                Dim Nodo9 As TreeNode
                                                Dim Texto9 As String

                                                Texto9 = VectorI(k9)("NumCta") & "  " & VectorI(k9)("NomCta")
                                                ' This ninth level is the deepest one built; its
                                                ' rows' own children are never queried, so accounts
                                                ' below it are left out of the tree.
                                                Nodo9 = Nodo8.Nodes.Add(Texto9)
                                            Next k9
                                        Next k8
                                    Next k7
                                Next k6
                            Next k5
                        Next k4
                    Next k3
                Next k2
            Next k1
        End If
    End Sub

    ''' <summary>
    ''' Returns False when all controls were set and True when an error was caught and reported.
    ''' </summary>
    Private Function subVerificarEstado() As Boolean
        ' Any runtime error in the checks below jumps to the handler at the end instead of
        ' propagating to the caller.
        On Error GoTo Error_subVerificarEstado
        'Control del Catalogo de Cuentas
        For Each ctl As TextBox In Me.panCC.Controls.OfType(Of TextBox)()
            If ctl.Name = txCC_Num.Name Or ctl.Name = txCC_Nom.Name Then
                ' Number and name text boxes are editable and white only outside Consulta, and
                ' they are shown only then; in Consulta the cbCC_Num and cbCC_Nom combos are shown
                ' instead.
                ctl.ReadOnly = iEstado = Estado.Consulta
                ctl.BackColor = IIf(iEstado > Estado.Consulta, Color.White, Color.AliceBlue)
                If ctl.Name = txCC_Num.Name Or ctl.Name = txCC_Nom.Name Then
                    ctl.Visible = iEstado > Estado.Consulta
                End If
            ElseIf ctl.Name = txCC_Nivel.Name Then
                ' The level box is read-only in Consulta and also whenever AP_CCF_ManejoBloques is
                ' "BM" or "BN", even while editing.
                ctl.ReadOnly = iEstado = Estado.Consulta Or (AP_CCF_ManejoBloques = "BM" Or AP_CCF_ManejoBloques = "BN")
                ctl.BackColor = IIf(iEstado = Estado.Consulta Or (AP_CCF_ManejoBloques = "BM" Or AP_CCF_ManejoBloques = "BN"), Color.AliceBlue, Color.White)
            ElseIf ctl.Name = txCC_ID.Name Or ctl.Name = txCC_ManejoReportes.Name Then
                If ctl.Name = txCC_ID.Name Then
                    ' The ID box and its label are shown only when lbCC_Num's Tag holds exactly
                    ' "ID-Visible".
                    lbCC_ID.Visible = lbCC_Num.Tag = "ID-Visible"
                    ctl.Visible = lbCC_Num.Tag = "ID-Visible"
                Else
                    lbCC_ID.Visible = False
                    ctl.Visible = False
                End If
                ctl.ReadOnly = True
                ctl.BackColor = Color.AliceBlue
            Else
                'Campos de la Cuenta siempre de Solo Lectura
                ctl.ReadOnly = True
                ctl.BackColor = Color.AliceBlue

                If ctl.Name = txCC_Alta.Name Then
                    ' txCC_Alta is shown below Nuevo, while dtCC_Alta further down is enabled only
                    ' above Modificar.
                    ctl.Visible = iEstado < Estado.Nuevo
                ElseIf ctl.Name = txCC_CtaEspecial.Name Then
                    ' The special-account text shows only in Consulta for a special account that
                    ' is not also marked as a provider special account.
                    ctl.Visible = iEstado = Estado.Consulta And chkCC_CtaEspecial.Checked = True And chkCC_CtaEspecial_Prov.Checked = False
                    lbCC_CtaEspecial.Visible = (txCC_Nivel.Text = "1" Or txCC_Nivel.Text = "2" Or iEstado = Estado.Consulta) And chkCC_CtaEspecial.Checked = True And chkCC_CtaEspecial_Prov.Checked = False
                ElseIf ctl.Name = txISR_Determina.Name Then
                    ' AndAlso stops before CLng when the text is not numeric. With
                    ' AP_CC_NivelDetermanaISR at 3, a text of "2" in Modificar gives True, while
                    ' "0", "4" or any text outside Modificar gives False.
                    Dim DeterminaISR As Boolean = iEstado = Estado.Modificar AndAlso IsNumeric(txNivelTipoCuenta.Text) AndAlso CLng(txNivelTipoCuenta.Text) <= AP_CC_NivelDetermanaISR AndAlso CLng(txNivelTipoCuenta.Text) > 0
                    ' Together with the cbISR_Determina branch below, exactly one of the text box
                    ' and the combo is visible: the combo when DeterminaISR is True, the read-only
                    ' text box otherwise.
                    ctl.Visible = iEstado = Estado.Consulta Or DeterminaISR = False
                ElseIf ctl.Name = txNivelTipoCuenta.Name Then
                    ctl.Visible = True
                Else
                    ' Remaining read-only text boxes show only in Consulta; the else branch of the
                    ' combo loop shows the panel's other combos only while editing.
                    ctl.Visible = iEstado = Estado.Consulta
                End If

            End If
        Next

        For Each ctl As ComboBox In Me.panCC.Controls.OfType(Of ComboBox)()
            ctl.BackColor = Color.White
            If ctl.Name = cbCC_Num.Name Or ctl.Name = cbCC_Nom.Name Then
                ctl.Visible = iEstado = Estado.Consulta
                ctl.Enabled = iEstado = Estado.Consulta

            ElseIf ctl.Name = cbCC_CtaEspecial1.Name Then
                Dim Nivel As Integer = CVDoble(txCC_Nivel.Text)
                ' The first special-account combo is offered only while editing a level 1 or 2
                ' account that is marked special and not afectable.
                ctl.Visible = iEstado > Estado.Consulta And (Nivel = 1 Or Nivel = 2) And chkCC_CtaEspecial.Checked = True And boCtaAfectable = False
                ctl.Enabled = iEstado > Estado.Consulta And (Nivel = 1 Or Nivel = 2) And chkCC_CtaEspecial.Checked = True And boCtaAfectable = False
            ElseIf ctl.Name = cbCC_CtaEspecial2.Name Or ctl.Name = cbCC_ManejoReportes.Name Then
                ctl.Visible = False
                ctl.Enabled = False

            ElseIf ctl.Name = cbISR_Determina.Name Then
                Dim DeterminaISR As Boolean = iEstado = Estado.Modificar AndAlso IsNumeric(txNivelTipoCuenta.Text) AndAlso CLng(txNivelTipoCuenta.Text) <= AP_CC_NivelDetermanaISR AndAlso CLng(txNivelTipoCuenta.Text) > 0
                ctl.Visible = DeterminaISR
                ctl.Enabled = DeterminaISR
            Else
                ctl.Visible = iEstado > Estado.Consulta
                ctl.Enabled = iEstado > Estado.Consulta
            End If
        Next

        For Each ctl As TextBox In Me.panCL_PV.Controls.OfType(Of TextBox)()
            Select Case ctl.Name
                Case txRFC.Name
                    ctl.ReadOnly = iEstado = Estado.Consulta
                    ctl.BackColor = IIf(iEstado > Estado.Consulta, Color.White, Color.AliceBlue)

                Case txCtaAsoc1.Name, txCtaAsoc2.Name
                    ctl.ReadOnly = True
                    ctl.BackColor = Color.AliceBlue
                    ' Associated-account text is shown in Consulta, or for an account that is
                    ' neither client nor provider nor provider special.
                    ctl.Visible = iEstado = Estado.Consulta Or (boCL = False And boPV = False And chkCC_CtaEspecial_Prov.Checked = False)

                Case txPV_TipoTercero.Name, txPV_TipoOp.Name
                    ctl.ReadOnly = True
                    ctl.BackColor = Color.AliceBlue
                    ctl.Visible = iEstado = Estado.Consulta And boPV = True

                Case txPV_IdFiscal.Name
                    ' The fiscal ID is editable only while editing a provider account whose
                    ' third-party type value is "PE".
                    ctl.ReadOnly = (iEstado = Estado.Consulta Or boPV = False Or cbPV_TipoTercero.SelectedValue <> "PE")
                    ctl.BackColor = IIf(iEstado = Estado.Consulta Or boPV = False Or cbPV_TipoTercero.SelectedValue <> "PE", Color.AliceBlue, Color.White)
                    ctl.Visible = boPV

                Case txPV_Pais.Name
                    ctl.ReadOnly = True
                    ctl.BackColor = Color.AliceBlue
                    ' The country text box shows for providers in Consulta or when the type is not
                    ' "PE"; while editing a "PE" provider, the cbPV_Pais combos show instead.
                    ctl.Visible = (iEstado = Estado.Consulta Or cbPV_TipoTercero.SelectedValue <> "PE") And boPV = True

                Case txPorcCoprop.Name
                    ' Co-ownership percentage is editable only while editing a client account with
                    ' co-ownership enabled and chkCC_Coprop checked; otherwise it is read-only and
                    ' tinted.
                    ctl.ReadOnly = iEstado = Estado.Consulta Or boCoPropiedad = False Or chkCC_Coprop.Checked = False Or boCL = False
                    ctl.BackColor = IIf(iEstado = Estado.Consulta Or boCoPropiedad = False Or chkCC_Coprop.Checked = False Or boCL = False, Color.AliceBlue, Color.White)
                    ctl.Visible = boCoPropiedad = True And boCL = True And chkCC_Coprop.Checked = True

                Case Else
                    ctl.ReadOnly = True
                    ctl.BackColor = Color.AliceBlue
            End Select
        Next

        For Each ctl As ComboBox In Me.panCL_PV.Controls.OfType(Of ComboBox)()
            ctl.BackColor = Color.White
            If ctl.Name = cbCtaAsoc1.Name Or ctl.Name = cbCtaAsoc2.Name Then
                ' Associated-account combos appear only while editing a client or provider
                ' account.
                ctl.Visible = (iEstado > Estado.Consulta And (boCL = True Or boPV = True))
                ctl.Enabled = (iEstado > Estado.Consulta And (boCL = True Or boPV = True))
            ElseIf ctl.Name = cbPV_TipoTercero.Name Or ctl.Name = cbPV_TipoOp.Name Then
                ctl.Visible = (iEstado > Estado.Consulta And boPV)
                ctl.Enabled = (iEstado > Estado.Consulta And boPV)
            ElseIf ctl.Name = cbPV_Pais1.Name Or ctl.Name = cbPV_Pais2.Name Then
                ctl.Visible = (iEstado > Estado.Consulta And boPV) And cbPV_TipoTercero.SelectedValue = "PE"
                ctl.Enabled = (iEstado > Estado.Consulta And boPV) And cbPV_TipoTercero.SelectedValue = "PE"
            Else
                ctl.Visible = iEstado > Estado.Consulta
                ctl.Enabled = iEstado > Estado.Consulta
            End If
        Next

        For Each ctl As Label In Me.panCL_PV.Controls.OfType(Of Label)()
            ' Only these provider labels and the co-ownership label are changed; other labels in
            ' the panel keep their current visibility.
            If ctl.Name = lbPV_TipoTercero.Name Or ctl.Name = lbPV_TipoOp.Name Or ctl.Name = lbPV_IdFiscal.Name Or ctl.Name = lbPV_IdFiscal2.Name Or ctl.Name = lbPV_Pais.Name Or ctl.Name = lbPV_Pais2.Name Then
                ctl.Visible = boPV
            ElseIf ctl.Name = lbPorcCoprop.Name Then
                ctl.Visible = boCoPropiedad = True And boCL = True And chkCC_Coprop.Checked = True
            End If
        Next

        chkCC_Coprop.Visible = boCoPropiedad = True And boCL = True
        chkCC_EsCombustible.Visible = boPV
        'Control de los datos Bancarios
        For Each ctl As TextBox In Me.panBAN.Controls.OfType(Of TextBox)()
            ' Only the bank account number is editable; the other bank text boxes are read-only
            ' and shown in Consulta or when the account has no bank data.
            If ctl.Name = txBAN_NumCta.Name Then
                ctl.ReadOnly = iEstado = Estado.Consulta
                ctl.BackColor = IIf(iEstado > Estado.Consulta, Color.White, Color.AliceBlue)
            Else
                ctl.ReadOnly = True
                ctl.BackColor = Color.AliceBlue
                ctl.Visible = iEstado = Estado.Consulta Or boBAN = False
            End If
        Next

        For Each ctl As ComboBox In Me.panBAN.Controls.OfType(Of ComboBox)()
            ctl.BackColor = Color.White
            ' Bank combos appear and work only while editing an account flagged with boBAN.
            ctl.Visible = iEstado > Estado.Consulta And boBAN
            ctl.Enabled = iEstado > Estado.Consulta And boBAN
        Next

        ' The special-account check box is offered only while still unchecked, so once checked it
        ' hides itself while editing.
        chkCC_CtaEspecial.Visible = chkCC_CtaEspecial.Checked = False And iEstado > Estado.Consulta And boCtaAfectable = False
        ' The provider special check box stays visible whenever checked; otherwise it appears only
        ' while editing an afectable account with boPV_Cost set and type text "Gastos" or
        ' "Costos".
        chkCC_CtaEspecial_Prov.Visible = chkCC_CtaEspecial_Prov.Checked = True Or (boCtaAfectable = True And boPV_Cost = True And iEstado > Estado.Consulta And (cbCC_TipoCta.Text = "Gastos" Or cbCC_TipoCta.Text = "Costos"))
        dtCC_Alta.Enabled = iEstado > Estado.Modificar
        dtCC_Alta.Visible = iEstado > Estado.Modificar
        dtCC_Alta.BackColor = IIf(iEstado > Estado.Modificar, Color.White, Color.AliceBlue)

        ' Save and undo appear only while editing, while Modificar and Salir work only in
        ' Consulta, so the user cannot leave mid-edit.
        cmdGuardar.Visible = iEstado > Estado.Consulta
        cmdDeshacer.Visible = iEstado > Estado.Consulta
        cmdModificar.Visible = iEstado = Estado.Consulta
        cmdSalir.Enabled = iEstado = Estado.Consulta

        Dim N As Integer
        ' N is the last row index. With 5 rows N is 4, so iReg 0 disables first and previous and
        ' iReg 4 disables next and last. With an empty table N is -1, so next and last stay
        ' disabled for any non-negative iReg.
        N = dsEMA_CC.Tables("Catalogo_Cuentas").Rows.Count - 1

        cmdMov_Primero.Enabled = iReg > 0 And iEstado = Estado.Consulta
        cmdMov_Anterior.Enabled = iReg > 0 And iEstado = Estado.Consulta
        cmdMov_Siguiente.Enabled = iReg < N And iEstado = Estado.Consulta
        cmdMov_Ultimo.Enabled = iReg < N And iEstado = Estado.Consulta
        cmdEliminar.Enabled = iEstado = Estado.Consulta
        cmdNuevo.Enabled = iEstado = Estado.Consulta
        cmdNuevo2.Enabled = iEstado = Estado.Consulta
        cmdNiveles.Enabled = iEstado = Estado.Consulta
        lbNuevo.Visible = iEstado = Estado.Nuevo
        ' The client/provider panel is hidden for accounts that are neither; its caption reads as
        ' providers whenever boPV is set, even if boCL is also set.
        panCL_PV.Visible = (boCL = True Or boPV = True)
        lbCL_PV.Text = IIf(boPV, "DATOS DE LA CUENTA DE PROVEEDORES:", "DATOS DE LA CUENTA DE CLIENTES:")
        panBAN.Visible = boBAN
        Exit Function

' Shows the error number and description, then reports failure to the caller by returning True;
' the normal path leaves through Exit Function with the default False.
Error_subVerificarEstado:
        MsgBox("Error al verificar el estado de los controles del Catalogo de Cuentas" & vbCrLf _
               & "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
        Return True
    End Function

End Class

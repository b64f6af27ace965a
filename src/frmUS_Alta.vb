''' <summary>
''' Windows form that creates a new user or edits the current user, depending on the mode chosen at
''' load. On load, the form reads the shared gsTexto, IdUsuarioAct and AP_* globals to pick the
''' mode, then subCtrIni fills the fields, chooses which controls show and resizes the window.
''' cmdOK_Click checks the current password, name, password confirmation and any verification code,
''' then saves through pfrUS_Alta or pfrUS_Modificar and then pfrUS_ManejoUS_Guardar. The three
''' admin check boxes act as a group where checking one unchecks the others. In education mode,
''' closing the form through cancel or failure paths ends the whole application instead of only
''' closing the window.
''' </summary>
Public Class frmUS_Alta
    ''' <summary>
    ''' lCantVerifPWD counts wrong current-password attempts across OK clicks; subCtrIni resets it
    ''' to zero, and so does a correct password.
    ''' </summary>
    Dim boVerifcado As Boolean, boModificarUS As Boolean, lCantVerifPWD As Long, boPonerUsAct As Boolean
    Dim boUS_Equipo As Boolean
    Dim eduAsignarContraseña As Boolean
    Dim validacionCorreo As String
    Private Sub chkAdmin_CheckedChanged(sender As Object, e As EventArgs) Handles chkAdmin.CheckedChanged
        ' Only a check acts, so unchecking a box never re-checks another, and the False
        ' assignments that re-enter the sibling handlers do nothing there.
        If chkAdmin.Checked = True Then
            If chkNoAdmin.Checked = True Then chkNoAdmin.Checked = False
            If chkNoUs.Checked = True Then chkNoUs.Checked = False
        End If
    End Sub

    Private Sub chkNoAdmin_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoAdmin.CheckedChanged
        If chkNoAdmin.Checked = True Then
            If chkAdmin.Checked = True Then chkAdmin.Checked = False
            If chkNoUs.Checked = True Then chkNoUs.Checked = False
        End If

    End Sub

    Private Sub chkNoUs_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoUs.CheckedChanged
        If chkNoUs.Checked = True Then
            If chkAdmin.Checked = True Then chkAdmin.Checked = False
            If chkNoAdmin.Checked = True Then chkNoAdmin.Checked = False
        End If

    End Sub

    Private Sub frmUS_Alta_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Edit mode needs both a "ModUS" style request and a real current user id; ids 0 and -1
        ' fall back to the new-user layout even when gsTexto asks for editing.
        boModificarUS = (gsTexto = "ModUS" Or gsTexto = "ModUS-EDU") And IdUsuarioAct <> 0 And IdUsuarioAct <> -1
        eduAsignarContraseña = (gsTexto = "ModUS-EDU")
        If boModificarUS Then
            Text = "Modificación de datos del usuario"
        ElseIf AP_EsEducacion Then
            Text = "Alta de administrador de ZenroRel"
        Else
            Text = "Alta de usuarios de ZenroRel"
        End If
        boVerifcado = False
        ' Both statements belong to the single-line If, so the form closes, and in education mode
        ' the program ends, only when subCtrIni returns True; that happens only on the
        ' education-terminal refusal.
        If subCtrIni() Then Me.Close() : If AP_EsEducacion Then End
    End Sub

    Private Sub txUS_Clave1_GotFocus(sender As Object, e As EventArgs) Handles txUS_Clave1.GotFocus
        pfcTx_Foco(lbUS_Clave1, "Az", True, txUS_Clave1)
        ' An empty box drops its mask while it has focus, so typing shows in clear until LostFocus
        ' puts the "•" back.
        If txUS_Clave1.Text = "" Then txUS_Clave1.PasswordChar = ""
    End Sub


    Private Sub txUS_Clave1_LostFocus(sender As Object, e As EventArgs) Handles txUS_Clave1.LostFocus
        pfcTx_Foco(lbUS_Clave1, "Neg", False, Nothing)
        txUS_Clave1.PasswordChar = "•"
        ' The mismatch warning appears only when both boxes are filled and differ; an empty box
        ' never shows it.
        lbUS_ClaveVerif.Visible = txUS_Clave1.Text <> txUS_Clave2.Text And txUS_Clave1.Text <> "" And txUS_Clave2.Text <> ""
    End Sub

    Private Sub txUS_Clave2_GotFocus(sender As Object, e As EventArgs) Handles txUS_Clave2.GotFocus
        pfcTx_Foco(lbUS_Clave2, "Az", True, txUS_Clave2)
        If txUS_Clave2.Text = "" Then txUS_Clave2.PasswordChar = ""
    End Sub


    Private Sub txUS_Clave2_LostFocus(sender As Object, e As EventArgs) Handles txUS_Clave2.LostFocus
        pfcTx_Foco(lbUS_Clave2, "Neg", False, Nothing)
        txUS_Clave2.PasswordChar = "•"
        lbUS_ClaveVerif.Visible = txUS_Clave1.Text <> txUS_Clave2.Text And txUS_Clave1.Text <> "" And txUS_Clave2.Text <> ""
    End Sub

    Private Sub txUS_ClaveAct_GotFocus(sender As Object, e As EventArgs) Handles txUS_ClaveAct.GotFocus
        pfcTx_Foco(lbUS_ClaveAct, "Az", True, txUS_ClaveAct)
        If txUS_ClaveAct.Text = "" Then txUS_ClaveAct.PasswordChar = ""
    End Sub


    Private Sub txUS_ClaveAct_LostFocus(sender As Object, e As EventArgs) Handles txUS_ClaveAct.LostFocus
        pfcTx_Foco(lbUS_ClaveAct, "Neg", False, Nothing)
        txUS_ClaveAct.PasswordChar = "•"
    End Sub


    Private Sub txUS_Nom_GotFocus(sender As Object, e As EventArgs) Handles txUS_Nom.GotFocus
        pfcTx_Foco(lbUS_Nom, "Az", True, txUS_Nom)
    End Sub

    Private Sub txUS_Nom_LostFocus(sender As Object, e As EventArgs) Handles txUS_Nom.LostFocus
        pfcTx_Foco(lbUS_Nom, "Neg", False, Nothing)
    End Sub

    Private Sub txUS_NomAct_GotFocus(sender As Object, e As EventArgs) Handles txUS_NomAct.GotFocus
        pfcTx_Foco(lbUS_NomAct, "Az", True, txUS_NomAct)
    End Sub

    ''' <summary>
    ''' This one handler serves all five name and password boxes but not txUsVerificacion: Enter
    ''' moves focus to the next control in tab order and clears the typed character.
    ''' </summary>
    Private Sub txUS_NomAct_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txUS_Clave1.KeyPress, txUS_Clave2.KeyPress, txUS_ClaveAct.KeyPress, txUS_Nom.KeyPress, txUS_NomAct.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True) : e.KeyChar = ""
        End If
    End Sub
    Private Sub txUsVerificacion_GotFocus(sender As Object, e As EventArgs) Handles txUsVerificacion.GotFocus
        pfcTx_Foco(lbUsVerificacion, "Az", True, txUsVerificacion)
        If txUsVerificacion.Text = "" Then txUsVerificacion.PasswordChar = ""
    End Sub
    Private Sub txUsVerificacion_LostFocus(sender As Object, e As EventArgs) Handles txUsVerificacion.LostFocus
        pfcTx_Foco(lbUsVerificacion, "Neg", False, Nothing)
        txUsVerificacion.PasswordChar = "•"
    End Sub
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles lbUsVerificacion.Click

    End Sub

    Private Sub lbUS_Clave2_Click(sender As Object, e As EventArgs) Handles lbUS_Clave2.Click

    End Sub


    Private Sub txUS_NomAct_LostFocus(sender As Object, e As EventArgs) Handles txUS_NomAct.LostFocus
        pfcTx_Foco(lbUS_NomAct, "Neg", False, Nothing)
    End Sub

    Private Function subCtrIni() As Boolean
        ' On an error, the handler shows a message and Resume Next continues with the following
        ' statement, so loading is not aborted and the function still ends with False.
        On Error GoTo hError
        Dim strNom As String, boVerifPWD As Boolean
        Dim boAdmin As Boolean, boNoUS As Boolean
        Dim lCantUs As Long
        ' True is kept only if the education-terminal check below exits early; every other path
        ' ends by setting False.
        subCtrIni = True
        If (AP_TipoAuto = "RED-EDUCACION" Or AP_TipoAuto = "MAESTRO-EDUCACION") And IdUsuarioAct = 0 Then
            MsgBox("No se pueden crear usuarios en las terminales de educación", vbCritical, "ZenroRel") : Exit Function
        End If
        lCantVerifPWD = 0

        pfcTx_Chk(txUS_NomAct, True)
        pfcTx_Chk(txUS_ClaveAct, True)
        pfcTx_Chk(txUS_Nom, True)
        pfcTx_Chk(txUS_Clave1, True)
        pfcTx_Chk(txUS_Clave2, True)
        pfcTx_Chk(txUsVerificacion, True)
        lbUS_ClaveVerif.Visible = False
        ' Only the exact text "NoPonerUsAct" turns this off; the value is later passed to
        ' pfrUS_Alta.
        boPonerUsAct = (gsTexto <> "NoPonerUsAct")

        Panel2.Visible = boModificarUS And Not eduAsignarContraseña

        ' Operator precedence groups this as (new user And tipo "EDUCACION") Or
        ' eduAsignarContraseña, so the verification field also shows when assigning a password in
        ' edit mode.
        Dim isEduAlta As Boolean = Not boModificarUS And AP_TipoAuto = "EDUCACION" Or eduAsignarContraseña
        If boModificarUS Then
            ' The later code reads boAdmin, boUS_Equipo and validacionCorreo after this call; in
            ' the new-user branch below they are set directly instead.
            strNom = pfrUS_Nombre(IdUsuarioAct, boAdmin, boUS_Equipo, validacionCorreo)
        Else
            strNom = If(AP_TipoAuto = "EDUCACION", "Administrador", Environment.UserName)
            boUS_Equipo = True
            boAdmin = False
        End If
        txUS_Nom.Text = strNom
        txUS_Nom.Enabled = Not eduAsignarContraseña
        If boModificarUS Then
            txUS_NomAct.Text = strNom
        End If
        txUS_ClaveAct.Text = ""
        txUS_Clave1.Text = ""
        txUS_Clave2.Text = ""
        chkUS_Asignar.Checked = boUS_Equipo
        chkUS_Asignar.Visible = boModificarUS And Not eduAsignarContraseña
        txUsVerificacion.Text = ""
        lbUsVerificacion.Visible = isEduAlta
        txUsVerificacion.Visible = isEduAlta
        lbUsVerificacion2.Visible = isEduAlta
        If eduAsignarContraseña Then
            lbUsVerificacion2.Text = "** la validación fue enviada a su correo electrónico"
        End If
        ' The password panel grows from 113 to 165 to make room for the verification label and box
        ' when they are visible.
        panPassword.Height = If(isEduAlta, 165, 113)
        chkUS_Asignar.Top = panPassword.Top + panPassword.Height + 20
        If AP_TipoAuto = "EDUCACION" And Not boModificarUS Then
            Me.lbUS_Nom.Text = "Nombre del Administrador"
            boNoUS = False
            lCantUs = 1
            boAdmin = True
            boVerifPWD = False
        Else
            If AP_EsEducacion Then
                boNoUS = False : lCantUs = 1 : boAdmin = False : boVerifPWD = False
            Else
                pfrUS_ManejoUS_Consulta(boNoUS, boVerifPWD)
                lCantUs = pfrUS_ExisteAdmin()
            End If
        End If
        ' The admin frame shows when no administrator exists yet or the user is already one, and
        ' never in education mode.
        If (lCantUs < 1 Or boAdmin) And Not AP_EsEducacion Then
            fraAdmin.Top = If(boModificarUS, chkUS_Asignar.Top + chkUS_Asignar.Height + 10, 0) + panPassword.Height + 10
            fraAdmin.Visible = True
            ' The new height puts panAcciones 10 below the frame and keeps the form's original
            ' margin under panAcciones, which is the difference between Me.Height and that panel's
            ' bottom.
            Me.Height = fraAdmin.Top + fraAdmin.Height + 10 + panAcciones.Height + (Me.Height - (panAcciones.Top + panAcciones.Height))
            ' For an admin this is True. Otherwise boNoUS True gives 0, which is unchecked, and
            ' boNoUS False gives 1, which is checked.
            chkAdmin.Checked = If(boAdmin, boAdmin, If(boNoUS, 0, 1))
        Else
            fraAdmin.Visible = False
            chkAdmin.Checked = boAdmin
            If boModificarUS And Not eduAsignarContraseña Then
                Me.Height = chkUS_Asignar.Top + chkUS_Asignar.Height + 10 + panAcciones.Height + (Me.Height - (panAcciones.Top + panAcciones.Height))
            Else
                Me.Height = panPassword.Height + panAcciones.Height + (Me.Height - (panAcciones.Top + panAcciones.Height))
            End If
        End If
        ' The default of 10 applies only to tipo "EDUCACION", where the MONOUSUARIO conditions
        ' below already disable both boxes.
        Dim lCantUS_Activos As Long = 10
        If AP_TipoAuto <> "EDUCACION" Then
            lCantUS_Activos = pfrUS_ExistUS()
        End If

        chkAdmin.Enabled = (lCantUs < 1 Or boAdmin) And boNoUS = False And AP_TipoAuto <> "EDUCACION"
        chkNoAdmin.Enabled = AP_TipoAuto = "MONOUSUARIO" And lCantUS_Activos <= 1 And AP_TipoAuto <> "EDUCACION"
        chkNoUs.Enabled = AP_TipoAuto = "MONOUSUARIO" And lCantUS_Activos <= 1 And AP_TipoAuto <> "EDUCACION"
        chkNoAdmin.Checked = boNoUS
        chkNoUs.Checked = boVerifPWD
        subCtrIni = False : Exit Function
hError:
        MsgBox("Error al cargar los datos iniciales para la pantalla de " & Me.Text & vbCrLf &
                     "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        subCtrIni = False
        Resume Next
    End Function

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim boRes As Boolean, pwdVerif As String
        Dim lVerif As Long = 0
        If boModificarUS Then
            ' A result of zero or more counts as accepted; a negative result is treated as a wrong
            ' password.
            If pfrUS_VerifPWD(IdUsuarioAct, txUS_ClaveAct.Text) >= 0 Then
                lCantVerifPWD = 0
            Else
                MsgBox("La contraseña actual no es correcta, Favor de Verifcar...", MsgBoxStyle.Critical, Me.Text)
                txUS_ClaveAct.Select() : lCantVerifPWD = lCantVerifPWD + 1
                ' The count is checked after increasing it, so the first three failures only warn
                ' and the fourth closes the form.
                If lCantVerifPWD > 3 Then Me.Close() : If AP_EsEducacion Then End
                Exit Sub
            End If
        End If
        ' "No users" skips every field check and the user save, and jumps straight to saving the
        ' user-handling settings.
        If chkNoUs.Checked Then GoTo ManejoUS
        If txUS_Nom.Text = "" Then MsgBox("El nombre del usuario no puede estar en blanco, favor de verificar...", MsgBoxStyle.Critical, Me.Text) : txUS_Nom.Select() : Exit Sub
        If txUS_Clave1.Text <> txUS_Clave2.Text Then MsgBox("La confirmación de la contraseña de acceso no es correcta, favor de verificar...", MsgBoxStyle.Critical, Me.Text) : txUS_Clave2.Select() : Exit Sub
        If AP_EsEducacion Then
            ' A length of 5 or less is rejected, so education passwords need at least 6
            ' characters.
            If String.IsNullOrEmpty(txUS_Clave1.Text) Or txUS_Clave1.Text.Length <= 5 Then MsgBox("La contraseña de acceso no es correcta, debe tener al menos 6 caracteres, favor de verificar...", MsgBoxStyle.Critical, Me.Text) : txUS_Clave1.Select() : Exit Sub
        End If
        ' A first administrator on an education install passes lVerif = 10 to pfrUS_Alta and must
        ' enter a code rebuilt from the current date, so the expected code changes with the date.
        If AP_TipoAuto = "EDUCACION" And IdUsuarioAct = 0 Then
            lVerif = 10
            Dim strCvFch As String = pffFecha(Now(), "FLA")
            pwdVerif = "asesor0" & Mid(strCvFch, 4, 1) & Mid(strCvFch, 5, 1) & Mid(strCvFch, 7, 1) & Mid(strCvFch, 8, 1) & Mid(strCvFch, 6, 1)
            If txUsVerificacion.Text.Length <= 5 Then MsgBox("La verificación de acceso no es correcta, debe tener al menos 6 caracteres, favor de verificar...", MsgBoxStyle.Critical, Me.Text) : txUsVerificacion.Select() : Exit Sub
            If txUsVerificacion.Text <> pwdVerif Then MsgBox("La verificación de acceso no es correcta, favor de verificar...", MsgBoxStyle.Critical, Me.Text) : txUsVerificacion.Select() : Exit Sub
        Else
            ' When assigning a password, a non-empty code matching validacionCorreo passes at
            ' once; otherwise the date-derived code is tried, and the message suffix (1) or (2)
            ' tells whether a stored code existed.
            If eduAsignarContraseña And (txUsVerificacion.Text <> validacionCorreo Or String.IsNullOrEmpty(validacionCorreo)) Then
                Dim strCvFch As String = pffFecha(Now(), "FLA")
                pwdVerif = "asesor0" & Mid(strCvFch, 4, 1) & Mid(strCvFch, 5, 1) & Mid(strCvFch, 7, 1) & Mid(strCvFch, 8, 1) & Mid(strCvFch, 6, 1)
                If txUsVerificacion.Text <> pwdVerif Then
                    If String.IsNullOrEmpty(validacionCorreo) Then
                        MsgBox("La verificación de acceso no es correcta, favor de verificar... (1)", MsgBoxStyle.Critical, Me.Text)
                    Else
                        MsgBox("La verificación de acceso no es correcta, favor de verificar... (2)", MsgBoxStyle.Critical, Me.Text)

                    End If
                    txUsVerificacion.Select() : Exit Sub
                End If

            End If
        End If
        ' This check runs after edit-mode validation too, so an admin can never be saved with an
        ' empty new password.
        If chkAdmin.Checked = True And txUS_Clave1.Text = "" Then MsgBox("Al dar de alta un Administrador es necesario que introduzca una contraseña, favor de verificar...", MsgBoxStyle.Critical, Me.Text) : txUS_Clave1.Select() : Exit Sub
        If boModificarUS Then
            boRes = pfrUS_Modificar(txUS_Nom.Text, txUS_Clave1.Text, "", chkAdmin.Checked, chkUS_Asignar.Checked)
        Else
            boRes = pfrUS_Alta(txUS_Nom.Text, txUS_Clave1.Text, "", chkAdmin.Checked, boPonerUsAct, lVerif, "")
        End If
        ' A True result leaves the form open; only False from the user save and then from
        ' pfrUS_ManejoUS_Guardar reaches Close.
        If boRes Then Exit Sub
ManejoUS:
        boRes = pfrUS_ManejoUS_Guardar(chkNoAdmin.Checked, chkNoUs.Checked)
        If boRes Then Exit Sub
        Me.Close()
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        ' In education mode, cancelling ends the whole application rather than returning to a
        ' caller.
        If AP_EsEducacion Then End
        Me.Close()
    End Sub

End Class

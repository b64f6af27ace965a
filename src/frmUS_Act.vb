''' <summary>
''' Login / change of the current user. Sets IdUsuarioAct (stays 0 when nobody logs in: the
''' caller ends the program) and the user label of the main window. Without users it first shows
''' frmUS_Alta to create one; in the "no users" mode, or at start when a user is assigned to this
''' computer, it logs in without asking.
''' </summary>
Public Class frmUS_Act
    Private lIntentos As Long
    ''' <summary>
    ''' The main window whose start login already ran: the automatic login of the user assigned to
    ''' this computer is only for a start, not for a change of user in the same window.
    ''' </summary>
    Private Shared frmInicio As Form

    Private Sub frmUS_Act_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        Dim boInicio As Boolean = Owner IsNot Nothing AndAlso Owner IsNot frmInicio
        If Owner IsNot Nothing Then frmInicio = Owner
        If subCtrIni(boInicio) Then Me.Close()
    End Sub

    ''' <summary>True when there is nothing to ask (already logged in, or nobody can log in).</summary>
    Private Function subCtrIni(boInicio As Boolean) As Boolean
        Dim boNoAdmin As Boolean, boNoUS As Boolean, boAdmin As Boolean, boEquipo As Boolean
        lIntentos = 0
        txClave.Text = ""
        pfrUS_ManejoUS_Consulta(boNoAdmin, boNoUS)
        If pfrUS_CBini(cbUsuario, 0, 0, 0, False, -1) Then Return True
        Dim dt As DataTable = cbUsuario.DataSource
        If boNoUS And Not AP_EsEducacion Then Return subEntrar(If(dt.Rows.Count > 0, CLng(dt.Rows(0)("IdUsuario")), -1))
        If dt.Rows.Count = 0 Then
            ' First run: the first user (or the "no users" option) is made in frmUS_Alta.
            gsTexto = ""
            frmUS_Alta.ShowDialog()
            If IdUsuarioAct <> 0 Then Return True
            pfrUS_ManejoUS_Consulta(boNoAdmin, boNoUS)
            Return If(boNoUS, subEntrar(-1), True)
        End If
        If boInicio Then
            For Each r As DataRow In dt.Rows
                pfrUS_Nombre(CLng(r("IdUsuario")), boAdmin, boEquipo, "")
                If boEquipo Then Return subEntrar(CLng(r("IdUsuario")))
            Next
        End If
        cbUsuario.SelectedIndex = 0
        cbUsuario.Select()
        Return False
    End Function

    Private Function subEntrar(lId As Long) As Boolean
        IdUsuarioAct = lId
        subUS_Etiqueta(If(lId = -1, "", pfrUS_Nombre(lId, False, False, "")))
        Return True
    End Function

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If cbUsuario.SelectedIndex < 0 Then MsgBox("Es necesario seleccionar el usuario", MsgBoxStyle.Critical, Me.Text) : Exit Sub
        Dim lId As Long = CLng(cbUsuario.SelectedValue)
        Dim lRes As Long = pfrUS_VerifPWD(lId, txClave.Text)
        If lRes < 0 Then
            MsgBox("La contraseña no es correcta, favor de verificar...", MsgBoxStyle.Critical, Me.Text)
            lIntentos += 1
            If lIntentos > 3 Then Me.Close() Else txClave.Select()
            Exit Sub
        End If
        subEntrar(lId)
        If AP_EsEducacion And lRes = 1 Then
            ' Teacher or student added by another user: the first access sets the password.
            gsTexto = "ModUS-EDU"
            frmUS_Alta.ShowDialog(Me)
        End If
        Me.Close()
    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub
End Class

' Collects a new teacher or student account and submits it through pfrUS_Alta. On load,
' subCargarDatos fills the type and subject combos and picks the starting type from AP_TipoAuto
' and gsTexto. If it returns True, boCerrarForm is set and the VisibleChanged handler closes the
' form. boEnProceso stays True until loading ends, so the type combo's change handler ignores the
' selections made during setup. iTipoUsuario is the shared state: it decides, through
' subVerificarEstado, whether the subject combo shows, and it sets the values sent on submission.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class frmUS_agregarEDU

    ''' <summary>
    ''' Starts True so that selection events raised while the combos are being filled are ignored
    ''' until loading finishes.
    ''' </summary>
    Private boEnProceso As Boolean = True
    Private boCerrarForm As Boolean = False
    Private iTipoUsuario As Long = -1

    Private Sub cb_GotFocus(sender As Object, e As EventArgs) Handles cbTipoUsuario.GotFocus
        Dim cb As ComboBox = sender
        ' Builds the caption label's name from the combo's, dropping the two-letter prefix:
        ' cbTipoUsuario gives lbTipoUsuario.
        Dim lb As String = "lb" & Mid(cb.Name, 3)
        ' A trailing 1 or 2 is removed, so combos such as cbX1 and cbX2 share the one label lbX.
        If Mid(lb, lb.Length) = "1" Or Mid(lb, lb.Length) = "2" Then
            lb = Mid(lb, 1, lb.Length - 1)
        End If
        Dim lbl As Label = cb.Parent.Controls.Item(lb)
        pfcTx_Foco(lbl, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub cb_KeyDown(sender As Object, e As KeyEventArgs) Handles cbTipoUsuario.KeyDown
        Dim Shift As Boolean

        If e.KeyCode = Keys.Enter Then
            ' Shift+Enter moves focus backwards and a plain Enter moves it forwards, wrapping at
            ' the ends and stopping only on tab stops.
            Shift = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            If Me.ActiveControl.GetType Is GetType(ComboBox) Then
                Dim cb As Control
                cb = CType(Me.ActiveControl, ComboBox)
                Me.SelectNextControl(cb, Not Shift, True, True, True)
            End If
            ' Marking the key handled and suppressed stops the combo from also processing Enter
            ' itself.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub cb_LostFocus(sender As Object, e As EventArgs) Handles cbTipoUsuario.LostFocus
        Dim cb As ComboBox = sender
        Dim lb As String = "lb" & Mid(cb.Name, 3)
        If Mid(lb, lb.Length) = "1" Or Mid(lb, lb.Length) = "2" Then
            lb = Mid(lb, 1, lb.Length - 1)
        End If
        Dim lbl As Label = cb.Parent.Controls.Item(lb)
        ' Resets the label with the "Neg" style after the "Az2" style applied on focus.
        pfcTx_Foco(lbl, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub cb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTipoUsuario.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        Dim cb As ComboBox = sender
        If cb.Items.Count < 0 Then Exit Sub
        If cb.SelectedIndex < 0 Then Exit Sub
        Dim iIndice As Integer = cb.SelectedIndex
        If iIndice < 0 Then Exit Sub

        If cb.Name = cbTipoUsuario.Name Then
            ' Only a real change of type recomputes the visible fields, so reselecting the same
            ' type does nothing.
            If iTipoUsuario <> cbTipoUsuario.SelectedValue Then
                iTipoUsuario = cbTipoUsuario.SelectedValue
                subVerificarEstado()
            End If
        End If
    End Sub

    Private Sub cmdAlta_Click(sender As Object, e As EventArgs) Handles cmdAlta.Click

        ' Only types 1 (Maestro) and 2 (Alumno) are accepted.
        If cbTipoUsuario.SelectedValue < 1 Or cbTipoUsuario.SelectedValue > 2 Then
            MsgBox("Es necesario que se seleccione el tipo de usuario", MsgBoxStyle.Critical, Me.Text)

        ElseIf String.IsNullOrEmpty(txCorreoUsuario.Text) Then
            MsgBox("Es necesario que se llene el campo del correo del " & cbTipoUsuario.Text, MsgBoxStyle.Critical, Me.Text)

        ElseIf Not txCorreoUsuario.Text.Contains("@") Or txCorreoUsuario.Text.Length < 10 Then
            MsgBox("Es necesario que se llene correctamente el campo del correo del " & cbTipoUsuario.Text, MsgBoxStyle.Critical, Me.Text)

        ElseIf String.IsNullOrEmpty(txUsuario.Text) Then
            MsgBox("Es necesario que se llene el campo del nombre del " & cbTipoUsuario.Text, MsgBoxStyle.Critical, Me.Text)

        ElseIf txUsuario.Text.Length < 3 Then
            MsgBox("Es necesario que se llene correctamente el campo del nombre del " & cbTipoUsuario.Text, MsgBoxStyle.Critical, Me.Text)
        Else
            ' Teachers send -100 and any other type sends -1000 as the materias argument.
            Dim iMaterias As Long = If(iTipoUsuario = 1, -100, -1000)
            ' A student is registered in the subject chosen in cbMateria.
            Dim lIdMateria As Long = 0
            If iTipoUsuario = 2 Then
                If cbMateria.SelectedIndex < 0 Then MsgBox("Es necesario que se seleccione la materia del Alumno", MsgBoxStyle.Critical, Me.Text) : Exit Sub
                lIdMateria = CLng(cbMateria.SelectedValue)
            End If
            ' A True result leaves the form open with the entered data kept.
            If pfrUS_Alta(txUsuario.Text, "", "", False, False, iMaterias, txCorreoUsuario.Text, lIdMateria) Then Exit Sub

            ' With no current user, the form is hidden and frmUS_Act is opened, owned by
            ' frmAP_Menu.
            If IdUsuarioAct = 0 Then
                Me.Visible = False
                frmUS_Act.Show(frmAP_Menu)
            End If
            txUsuario.Text = ""
            txUsuario.Text = ""
            Me.Close()
        End If

    End Sub

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub

    Private Sub frmUS_agregarEDU_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        boEnProceso = True
        boCerrarForm = False

        ' A True result means loading failed; the form closes once it becomes visible.
        If subCargarDatos(True) Then
            boCerrarForm = True
            Exit Sub
        End If

        boEnProceso = False

    End Sub

    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then Me.Close()

    End Sub

    Private Function subCargarDatos(ByVal boInicio As Boolean) As Boolean
        ' Any runtime error jumps to the handler, which returns True so the caller closes the
        ' form.
        On Error GoTo ErrorHandler

        If boInicio Then
            txUsuario.Text = ""
            txCorreoUsuario.Text = ""
            pfrUS_TipoEdu(cbTipoUsuario)
            ' The subjects of the current teacher, for the student's registration.
            Dim daMat As New System.Data.OleDb.OleDbDataAdapter, dsMat As New DataSet
            ' On failure boEnProceso is not cleared here, and the form closes.
            If pfrUS_MateriaDataSet(IdUsuarioAct, daMat, dsMat, True) Then Return True
            cbMateria.DisplayMember = "Nombre"
            cbMateria.ValueMember = "IdMateria"
            cbMateria.DataSource = dsMat.Tables("Materias")

            If AP_TipoAuto = "EDUCACION" Or AP_TipoAuto = "ALUMNO-EDUCACION" Or AP_TipoAuto = "MAESTRO-EDUCACION" Then
                iTipoUsuario = 1
            End If

            ' Checked after the teacher rule, so MAESTRO-EDUCACION ends as type 2, Alumno. If
            ' neither rule matches, the type keeps its previous value and the combo shows
            ' "Alumno".
            If AP_TipoAuto = "RED-EDUCACION" Or AP_TipoAuto = "MAESTRO-EDUCACION" Or gsTexto = "AltaAlumnos" Then
                iTipoUsuario = 2
            End If
            cbTipoUsuario.SelectedValue = iTipoUsuario
            cbTipoUsuario.Text = If(iTipoUsuario = 1, "Maestro", "Alumno")

            ' The type can be changed only when the form was opened for AltaAlumnos under one of
            ' the three education modes. This must run before gsTexto is cleared on the next line.
            cbTipoUsuario.Enabled = gsTexto = "AltaAlumnos" And
                (AP_TipoAuto = "EDUCACION" Or AP_TipoAuto = "ALUMNO-EDUCACION" Or AP_TipoAuto = "MAESTRO-EDUCACION")

            gsTexto = ""
        End If

        subVerificarEstado()

        boEnProceso = False

        Return False

ErrorHandler:
        MsgBox("Error al cargar los datos del Alta de Alumnos/Maestros" & vbNewLine &
            "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        pfcLog_Error("Alta Alumnos: " + Err.Description)
        Return True

    End Function

    Private Sub subVerificarEstado()

        ' The subject chooser matters only for students, whose subject ID is sent on submission.
        cbMateria.Visible = iTipoUsuario = 2
        lbMateria.Visible = iTipoUsuario = 2

    End Sub

End Class

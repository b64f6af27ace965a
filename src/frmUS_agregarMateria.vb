''' <summary>
''' Lets the current user add a subject under a teacher. On load, subCargarDatos fills the teacher
''' combo and reads the user's type; a failed combo fill or a type other than 10 or 100 sets
''' boCerrarForm, and the VisibleChanged handler then closes the form once it becomes visible.
''' Accept checks for a selected teacher and a name of at least five characters, then calls
''' pfrUS_MateriaAgregar and closes on success.
''' </summary>
Public Class frmUS_agregarMateria
    Dim boCerrarForm As Boolean = False
    Dim iTipoUsuario As Long = -1

    Private Sub cmdAceptar_Click(sender As Object, e As EventArgs) Handles cmdAceptar.Click
        If cbMaestro.SelectedIndex < 0 Then
            MsgBox("No se ha seleccionado ningún maetro", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        Dim idMae As Long = CLng(cbMaestro.SelectedValue)
        ' A blank name or one shorter than five characters, such as "Arte", is rejected before
        ' anything is saved.
        If String.IsNullOrEmpty(txMateria.Text) Or txMateria.Text.Length < 5 Then
            MsgBox("Es necesario que se llene correctamente el campo del nombre de la materia", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        Else
            If pfrUS_MateriaAgregar(idMae, txMateria.Text) Then
                MsgBox("La materia: " & txMateria.Text & " fue creada exitosamente", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
                txMateria.Text = ""
                Me.Close()
            End If
        End If



    End Sub

    Private Sub cmdEliminar_Click(sender As Object, e As EventArgs) Handles cmdEliminar.Click
        Me.Close()

    End Sub

    Private Sub frmUS_AlumnosListado_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If subCargarDatos(True) Then
            boCerrarForm = True
        Else

        End If
    End Sub

    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True when the form should close; esInicio is not read.
    ''' </summary>
    Private Function subCargarDatos(esInicio As Boolean) As Boolean
        'procesar mae
        If pfrUS_CBini(cbMaestro, 0, 0, 0, False, 100) Then Return True

        Dim nStudent As String = ""
        iTipoUsuario = pfrUS_TipoUsuario(IdUsuarioAct, nStudent, "")
        txMaestro.Text = nStudent
        ' Type 10 picks a teacher from the combo; type 100 sees txMaestro, showing whatever
        ' nStudent holds after the lookup.
        cbMaestro.Visible = iTipoUsuario = 10
        txMaestro.Visible = iTipoUsuario = 100
        If iTipoUsuario <> 10 And iTipoUsuario <> 100 Then
            MsgBox("No tiene permisos para ingresar a esta pantallaº", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
            Return True
        End If
        Return False
    End Function

End Class

''' <summary>
''' Shows the current user's students in a read-only grid with their subject, email and validated
''' flag, and lets the user add, delete or validate students, or open company selection for a
''' student. Load calls subCargarDatos(True), which refuses access by returning True. The form then
''' sets boCerrarForm, and frm_VisibleChanged closes it once it is shown. Deleting or validating
''' reloads the grid through subCargarDatos(False). Grid selection and focus events run
''' subVerificarEstado, which enables the row buttons according to the selected row's validated
''' flag.
''' </summary>
Public Class frmUS_ListadoAlumnos

    Private boEnProceso As Boolean = True ' Para evitar otros eventos cuando estas en formLoad
    Private boCerrarForm As Boolean = False
    Private sVerMateria As String = "", sVerAlumno As String = ""

    Private Sub cmdAgregar_Click(sender As Object, e As EventArgs) Handles cmdAgregar.Click
        ' Hides the listing while the dialog runs, then closes it afterwards, so the listing does
        ' not reappear when the dialog returns.
        Me.Visible = False
        modACE_Comun.gsTexto = "AltaAlumnos"
        ' Disposing the default instance first means the VB default-instance access in the next
        ' line builds a fresh form, with no state kept from an earlier showing.
        frmUS_agregarEDU.Dispose()
        frmUS_agregarEDU.ShowDialog(Me)
        Me.Close()
    End Sub

    Private Sub cmdAgregarMateria_Click(sender As Object, e As EventArgs) Handles cmdAgregarMateria.Click
        Me.Visible = False
        frmUS_agregarMateria.ShowDialog(Me)
        Me.Close()
    End Sub

    Private Sub cmdEliminar_Click(sender As Object, e As EventArgs) Handles cmdEliminar.Click
        If grdAlumnos.Rows.Count < 1 Then Exit Sub

        Dim lgIndice As Long = grdAlumnos.CurrentRow.Index
        ' The cell value is implicitly converted to Long, so colId must hold a number.
        Dim lgId As Long = grdAlumnos.Rows(lgIndice).Cells("colId").Value
        Dim lgAlumno As String = grdAlumnos.Rows(lgIndice).Cells("colAlumno").Value

        Dim lsMsg As String = "¿ Desea eliminar al usuario: " & lgAlumno & " ?" & Environment.NewLine & "No será posible deshacer el movimiento"
        Dim lgRes As MsgBoxResult = MsgBox(lsMsg, MsgBoxStyle.YesNo + vbCritical, Text)
        ' Any answer other than Yes leaves the student untouched.
        If lgRes <> MsgBoxResult.Yes Then Exit Sub

        ' True from the delete call means the row was removed; only then is the grid reloaded.
        Dim boRes As Boolean = pfrUS_AlumnosMateiaEliminar(lgId)

        If boRes Then
            ' Waits one second before confirming, then reloads with esInicio False so Panel1's
            ' height is not reset.
            System.Threading.Thread.Sleep(1000)
            MsgBox("Alumno eliminado correctamente", MsgBoxStyle.Information, Text)
            subCargarDatos(False)
        Else
            MsgBox("No fue posible eliminar el Alumno seleccionado", MsgBoxStyle.Critical, Text)
        End If
    End Sub

    Private Sub cmdEnviarValidacion_Click(sender As Object, e As EventArgs) Handles cmdEnviarValidacion.Click
        MsgBox("No fue posible enviar el correo de validación del Alumno seleccionado", MsgBoxStyle.Critical, Text)
    End Sub

    ''' <summary>
    ''' Opens the company selection filtered to the subject and student of the current row, once
    ''' the selection has loaded its combos.
    ''' </summary>
    Private Sub cmdVerEmpresas_Click(sender As Object, e As EventArgs) Handles cmdVerEmpresas.Click
        If grdAlumnos.CurrentRow Is Nothing Then Exit Sub
        ' The row values are copied into fields because the filter handler runs later, from the
        ' other form's event, and reads them from there.
        sVerMateria = CStr(grdAlumnos.CurrentRow.Cells("colMateria").Value)
        sVerAlumno = CStr(grdAlumnos.CurrentRow.Cells("colAlumno").Value)
        ' The handler is attached only while the dialog is open. ShowDialog blocks until it
        ' closes, and removing the handler afterwards keeps later showings of that form
        ' unfiltered.
        AddHandler frmEMS_Seleccion.VisibleChanged, AddressOf frmEMS_Seleccion_Filtrar
        frmEMS_Seleccion.ShowDialog(Me)
        RemoveHandler frmEMS_Seleccion.VisibleChanged, AddressOf frmEMS_Seleccion_Filtrar
    End Sub

    Private Sub frmEMS_Seleccion_Filtrar(sender As Object, e As EventArgs)
        With frmEMS_Seleccion
            ' VisibleChanged also fires when the dialog hides on closing; only the showing
            ' transition applies the filter.
            If Not .Visible Then Exit Sub
            ' FindStringExact returns -1 when no item matches exactly, and setting SelectedIndex
            ' to -1 leaves the combo with no selection.
            .cbMateria.SelectedIndex = .cbMateria.FindStringExact(sVerMateria)
            .cbAlumno.SelectedIndex = .cbAlumno.FindStringExact(sVerAlumno)
        End With
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub cmdValidar_Click(sender As Object, e As EventArgs) Handles cmdValidar.Click
        If grdAlumnos.Rows.Count < 1 Then Exit Sub
        ' CurrentRow can have a negative index only in unusual grid states; this check stops
        ' before reading cells.
        If grdAlumnos.CurrentRow.Index < 0 Then Exit Sub

        Dim lgId As Long = grdAlumnos.Rows(grdAlumnos.CurrentRow.Index).Cells("colId").Value
        ' When validation returns False nothing is shown and the grid is not reloaded.
        Dim boRes As Boolean = pfrUS_AlumnosMateiaValidar(lgId)
        If boRes Then
            System.Threading.Thread.Sleep(1000)
            MsgBox("Datos guardados correctamente", MsgBoxStyle.Information, Text)

            subCargarDatos(False)
        End If
    End Sub

    Private Sub frmUS_AlumnosListado_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.boEnProceso = True
        Me.boCerrarForm = False

        ' The close is not done here. The flag is set, and frm_VisibleChanged closes the form once
        ' it becomes visible.
        If Me.subCargarDatos(True) Then
            Me.boCerrarForm = True
        Else
            ' The grid is sized once at load, and boEnProceso is cleared only when access was
            ' granted.
            frm_Resize(sender, e)
            Me.boEnProceso = False
        End If
    End Sub

    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.boCerrarForm Then
            Me.Close()
        End If
    End Sub

    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps the grid's left offset as a margin on both sides: with Panel2 800 wide and Left
        ' 10, the width becomes 780.
        grdAlumnos.Width = Panel2.Width - grdAlumnos.Left * 2
        grdAlumnos.Height = Panel2.Height - grdAlumnos.Top - grdAlumnos.Left
    End Sub

    Private Sub grdAlumnos_SelectionChanged(sender As Object, e As EventArgs) Handles grdAlumnos.SelectionChanged
        subVerificarEstado()
    End Sub

    Private Sub grdAlumnos_GotFocus(sender As Object, e As EventArgs) Handles grdAlumnos.GotFocus
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' Returns True to mean "close the form", not success; False means the grid was filled.
    ''' </summary>
    Private Function subCargarDatos(esInicio As Boolean) As Boolean
        Dim lsMaestro As String = ""
        Dim lgId As Long = IdUsuarioAct
        Dim lsMaterias As String = ""
        Dim lgRes As Long = pfrUS_TipoUsuario(lgId, lsMaestro, lsMaterias)

        ' Access requires both a type code of 100 and AP_EsEducacion; if either fails the grid is
        ' left unfilled.
        If lgRes <> 100 Or Not AP_EsEducacion Then
            MsgBox("Not esta autorizado ingresar a esta pantalla", MsgBoxStyle.Critical, Text)
            Return True
        End If

        txMaestro.Text = lsMaestro

        If esInicio Then
            ' Only on first load; reloads keep whatever height Panel1 has.
            Panel1.Height = 30
        End If

        Dim lcAlumnos As List(Of Edu_Alumnos) = pfrUS_AlumnosMateriaListado(IdUsuarioAct)

        grdAlumnos.DefaultCellStyle.NullValue = ""
        grdAlumnos.AllowUserToAddRows = False
        grdAlumnos.AllowUserToDeleteRows = False
        grdAlumnos.AllowUserToOrderColumns = True
        grdAlumnos.ReadOnly = True
        grdAlumnos.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdAlumnos.MultiSelect = False
        grdAlumnos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdAlumnos.AllowUserToResizeColumns = True
        grdAlumnos.AllowUserToResizeRows = False

        grdAlumnos.RowHeadersDefaultCellStyle.SelectionBackColor = Color.Empty
        grdAlumnos.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdAlumnos.RowHeadersDefaultCellStyle.Font = New Font(grdAlumnos.Font, FontStyle.Bold)
        grdAlumnos.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdAlumnos.RowsDefaultCellStyle.BackColor = Color.White
        grdAlumnos.AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.None
        grdAlumnos.RowHeadersVisible = False

        grdAlumnos.AlternatingRowsDefaultCellStyle.BackColor = Color.LightCyan

        ' The grid is emptied and refilled on every call, and all the style settings above are
        ' applied again each time.
        grdAlumnos.Rows.Clear()
        For Each oAlum As Edu_Alumnos In lcAlumnos
            grdAlumnos.Rows.Add()
            Dim lgInd As Long = grdAlumnos.Rows.Count - 1

            grdAlumnos.Rows(lgInd).Cells("colId").Value = oAlum.Id
            grdAlumnos.Rows(lgInd).Cells("colAlumno").Value = oAlum.Alumno
            grdAlumnos.Rows(lgInd).Cells("colMateria").Value = oAlum.Materia
            grdAlumnos.Rows(lgInd).Cells("colCorreo").Value = oAlum.Correo
            ' colValidado is what subVerificarEstado reads to decide which buttons apply.
            grdAlumnos.Rows(lgInd).Cells("colValidado").Value = oAlum.Verificado
        Next

        subVerificarEstado()
        Return False
    End Function

    Private Sub subVerificarEstado()
        ' Any runtime error, such as reading a cell or converting its value, makes execution
        ' continue at the next statement.
        On Error Resume Next

        Dim lgTotal As Integer = grdAlumnos.Rows.Count
        Dim lgIndice As Integer = -1

        If lgTotal > 0 Then lgIndice = grdAlumnos.CurrentRow.Index
        Dim boVerificado As Boolean = False
        ' Example: a selected row with colValidado True enables Eliminar, EnviarValidacion and
        ' VerEmpresas and disables Validar. With no rows, lgIndice stays -1 and all four buttons
        ' are disabled.
        If lgIndice >= 0 And lgTotal > 0 Then boVerificado = grdAlumnos.Rows(lgIndice).Cells("colValidado").Value

        cmdEliminar.Enabled = lgIndice >= 0 And lgTotal > 0
        cmdValidar.Enabled = lgIndice >= 0 And lgTotal > 0 And Not boVerificado
        cmdEnviarValidacion.Enabled = lgIndice >= 0 And lgTotal > 0 And boVerificado
        cmdVerEmpresas.Enabled = lgIndice >= 0 And lgTotal > 0 And boVerificado
    End Sub
End Class

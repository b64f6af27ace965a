''' <summary>
''' Shows the teachers in a read-only grid and lets the user add, delete or verify them. Loading,
''' deleting and verifying all end in subCargarDatos, which rebuilds the rows and then calls
''' subVerificarEstado. Selection and focus changes also call subVerificarEstado, which enables
''' buttons according to the current row's verified flag. Adding hides this form, waits on the add
''' dialog, then closes this form.
''' </summary>
Public Class frmUS_MaestrosListado

    Private Sub cmdAgregarMaestro_Click(sender As Object, e As EventArgs) Handles cmdAgregarMaestro.Click
        ' The form is hidden rather than refreshed, since it closes as soon as the modal add
        ' dialog returns.
        Visible = False
        frmUS_agregarEDU.ShowDialog(Me)
        Call Me.Close()
    End Sub

    Private Sub cmdEliminar_Click(sender As Object, e As EventArgs) Handles cmdEliminar.Click
        ' An empty grid exits here before CurrentRow is read.
        If grdMaestros.Rows.Count < 1 Then Exit Sub
        Dim iFila As Long = grdMaestros.CurrentRow.Index
        ' The id goes to the delete call; the name is only used in the confirmation text.
        Dim iIDUSER As Long = grdMaestros.Rows.Item(iFila).Cells("colIdUsuario").Value
        Dim sUsuario As String = grdMaestros.Rows.Item(iFila).Cells("colMaestro").Value
        Dim sMsg1 As String = "¿ Desea eliminar al usuario: " & sUsuario & " ?" & Environment.NewLine & "No será posible deshacer el movimiento"
        ' Any answer other than Yes cancels, because the deletion cannot be undone.
        If MsgBox(sMsg1, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then Exit Sub
        If pfrUS_MaestrosEliminar(iIDUSER) Then
            System.Threading.Thread.Sleep(1000)
            MsgBox("Maestro eliminado correctamente", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
            ' Reloading removes the deleted row and recalculates which buttons are enabled.
            subCargarDatos()
        Else
            MsgBox("No fue posible eliminar el maestro seleccionado", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, Me.Text)
        End If
    End Sub

    Private Sub cmdEnviarValidacion_Click(sender As Object, e As EventArgs) Handles cmdEnviarValidacion.Click
        MsgBox("No fue posible enviar el correo de validación del maestro seleccionado", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, Me.Text)
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub cmdValidar_Click(sender As Object, e As EventArgs) Handles cmdValidar.Click
        If grdMaestros.Rows.Count < 1 Then Exit Sub
        If grdMaestros.CurrentRow.Index < 0 Then Exit Sub
        Dim iIdUser As Long = grdMaestros.Rows.Item(grdMaestros.CurrentRow.Index).Cells("colIdUsuario").Value
        ' Nothing is shown on failure; on success the reload turns the row's verified flag on,
        ' which disables this button.
        If pfrUS_MaestrosValidar(iIdUser) Then
            System.Threading.Thread.Sleep(1000)
            MsgBox("Datos guardados correctamente", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
            subCargarDatos()
        End If
    End Sub

    Private Sub frmUS_MaestrosListado_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        subCargarDatos()
        ' Called directly so the grid fits the panel from the start, not only after the user
        ' resizes.
        frm_Resize(sender, e)
    End Sub

    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The left margin is mirrored on the right: a panel 800 wide with the grid at Left 10
        ' gives width 780.
        grdMaestros.Width = Panel1.Width - grdMaestros.Left * 2
        ' The bottom margin equals the left one: a height of 600, Top 50 and Left 10 give 540.
        grdMaestros.Height = Panel1.Height - grdMaestros.Top - grdMaestros.Left
    End Sub

    Private Sub grdMaestros_SelectionChanged(sender As Object, e As EventArgs) Handles grdMaestros.SelectionChanged
        subVerificarEstado()
    End Sub

    Private Sub grdMaestros_GotFocus(sender As Object, e As EventArgs) Handles grdMaestros.GotFocus
        subVerificarEstado()
    End Sub

    ''' <summary>
    ''' The grid settings are reapplied and the rows cleared on every call, so repeated reloads
    ''' never duplicate rows.
    ''' </summary>
    Private Function subCargarDatos() As Boolean
        Dim oMaestros As List(Of Edu_Maestros) = pfrUS_MaestrosListado()
        With grdMaestros
            .DefaultCellStyle.NullValue = "" ' Mostrar los valores nulos como campos nulos
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = True
            .ReadOnly = True
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .RowHeadersDefaultCellStyle.SelectionBackColor = Drawing.Color.Empty
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .RowHeadersDefaultCellStyle.Font = New Font(.Font, FontStyle.Bold)
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            .RowsDefaultCellStyle.BackColor = Color.White
            ' Eliminar fronteras
            .AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.None
            .RowHeadersVisible = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightCyan
            .Rows.Clear()
            For Each oMaestro As Edu_Maestros In oMaestros
                .Rows.Add()
                ' With AllowUserToAddRows off there is no placeholder row, so the row just added
                ' is the last one.
                Dim iIndex As Long = .Rows.Count - 1
                .Rows(iIndex).Cells("colIdUsuario").Value = oMaestro.Id
                .Rows(iIndex).Cells("colMaestro").Value = oMaestro.Maestro
                .Rows(iIndex).Cells("colCorreo").Value = oMaestro.Correo
                .Rows(iIndex).Cells("colVerificado").Value = oMaestro.Verificado
            Next
        End With
        ' The current row changes after clearing and refilling, so the button states must be
        ' recomputed.
        subVerificarEstado()
        Exit Function
    End Function

    Private Sub subVerificarEstado()
        ' Any error skips only the failing statement, so the remaining button states are still
        ' assigned.
        On Error Resume Next
        Dim iRows As Integer = grdMaestros.Rows.Count
        Dim iCurrent As Integer = -1
        ' iCurrent stays -1 when the grid is empty, which disables every button below.
        If iRows > 0 Then iCurrent = grdMaestros.CurrentRow.Index
        Dim bVerificado As Boolean = False
        If iCurrent >= 0 And iRows > 0 Then bVerificado = grdMaestros.Rows.Item(iCurrent).Cells("colVerificado").Value
        cmdEliminar.Enabled = iCurrent >= 0 And iRows > 0
        ' Validate is offered only for unverified rows and send-validation only for verified ones,
        ' so for any row at most one of them is enabled.
        cmdValidar.Enabled = iCurrent >= 0 And iRows > 0 And Not bVerificado
        cmdEnviarValidacion.Enabled = iCurrent >= 0 And iRows > 0 And bVerificado
    End Sub

End Class

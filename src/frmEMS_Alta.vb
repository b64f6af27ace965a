' Creates a new company data file, or imports an existing one once subCargarDatos has switched the
' form into import mode. Load closes any open company, proposes a folder name, fills the
' fiscal-year combo and runs subInicializar, which reads the user type and, in education mode,
' loads the subjects and generates a timestamped folder name. The focus handlers highlight the
' label paired with each control by name, and the Validating handlers normalise the RFC and the
' year. The create button checks the inputs, permissions and reserved names, then passes
' everything to pfrSEM_Crea. While boEnProceso is set, the validation and checkbox handlers ignore
' changes that the code itself makes to the controls.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Newtonsoft.Json

Public Class frmEMS_Alta
    ''' <summary>
    ''' Set when subInicializar fails during Load. frm_VisibleChanged then closes the form once it
    ''' becomes visible.
    ''' </summary>
    Private boCerrarForm As Boolean = False
    ''' <summary>
    ''' Guards the Validating and CheckedChanged handlers so that values assigned by Load or by RFC
    ''' normalisation do not re-run their logic.
    ''' </summary>
    Private boEnProceso As Boolean = False
    ''' <summary>
    ''' Import mode, set by subCargarDatos. sArchivoImporatr keeps the source path given to
    ''' pfrSEM_Crea, and sUbicImp keeps the location derived from it.
    ''' </summary>
    Private boImportar As Boolean = False
    Private sUbicImp As String = ""
    Private sArchivoImporatr As String = ""
    ''' <summary>
    ''' User type from pfrUS_TipoUsuario. The code compares it with 100 and 1000 to decide subject
    ''' visibility, requirements and access in education mode.
    ''' </summary>
    Private tipoUsuario As Long = 0
    ''' <summary>
    ''' Filled by pfrUS_TipoUsuario. In education mode an empty value denies access.
    ''' </summary>
    Private sVerificacionEducacion as string = ""
    Private Sub cbEjercicio_GotFocus(sender As Object, e As EventArgs) Handles cbEjercicio.GotFocus
        Dim cbTmp As ComboBox = CType(sender, ComboBox)
        ' Builds the label name by replacing the two-letter prefix: "cbEjercicio" becomes
        ' "lbEjercicio". A trailing "2" is then dropped, so a control "cbX2" shares the label
        ' "lbX".
        Dim sNomLbTmp As String = "lb" & Mid(cbTmp.Name, 3)
        If Mid(sNomLbTmp, sNomLbTmp.Length) = "2" Then sNomLbTmp = Mid(sNomLbTmp, 1, sNomLbTmp.Length - 1)
        Dim lbTmp As Label = CType(cbTmp.Parent.Controls.Item(sNomLbTmp), Label)
        pfcTx_Foco(lbTmp, "Az2", False)
    End Sub
    Private Sub cbEjercicio_KeyDown(sender As Object, e As KeyEventArgs) Handles cbEjercicio.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' KeyCode is already Enter here, so shift is True only when Shift is the sole
            ' modifier. Shift+Enter moves focus backwards and plain Enter moves it forwards.
            ' Suppressing the key stops the default Enter handling.
            Dim shift = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            Me.SelectNextControl(CType(Me.ActiveControl, ComboBox), Not shift, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub cbEjercicio_LostFocus(sender As Object, e As EventArgs) Handles cbEjercicio.LostFocus
        Dim cbTmp As ComboBox = CType(sender, ComboBox)
        Dim sNomLbTmp As String = "lb" & Mid(cbTmp.Name, 3)
        If Mid(sNomLbTmp, sNomLbTmp.Length) = "2" Then sNomLbTmp = Mid(sNomLbTmp, 1, sNomLbTmp.Length - 1)
        Dim lbTmp As Label = CType(cbTmp.Parent.Controls.Item(sNomLbTmp), Label)
        pfcTx_Foco(lbTmp, "Neg", False)
    End Sub
    Private Sub cbEjercicio_Validating(sender As Object, e As CancelEventArgs) Handles cbEjercicio.Validating
        ' An unselected combo must hold text matching an item. Empty text cancels, which keeps
        ' focus in the combo.
        If boEnProceso Or cbEjercicio.Enabled = False Then Exit Sub
        Dim cbTmp As ComboBox = CType(sender, ComboBox)
        If cbTmp.SelectedIndex >= 0 Then Exit Sub
        If cbTmp.Items.Count < 0 Then Exit Sub
        Dim sTmp00 As String = cbTmp.Text
        If sTmp00 = "" Then
            e.Cancel = True
            Exit Sub
        End If
        ' FindStringExact ignores case. Typing "2024" selects the item "2024" if present;
        ' otherwise an error is shown and focus is kept.
        Dim iPos As Integer = cbTmp.FindStringExact(sTmp00)
        If iPos >= 0 Then
            cbTmp.SelectedIndex = iPos
            Exit Sub
        End If
        MsgBox("No se puede localizar la cuenta: " & sTmp00, vbCritical, Me.Text)
        e.Cancel = True
    End Sub
    Private Sub chkModUbic_CheckedChanged(sender As Object, e As EventArgs) Handles chkModUbic.CheckedChanged
        If boEnProceso Or chkModUbic.Enabled = False Then Exit Sub

        ' The unlock is one-way: the folder becomes editable and the checkbox is disabled, so it
        ' cannot be unchecked again.
        txEM_Carpeta.ReadOnly = False
        txEM_Carpeta.BackColor = Color.White
        chkModUbic.Enabled = False
    End Sub
    Private Sub chkRFC_NomArchivo_CheckedChanged(sender As Object, e As EventArgs) Handles chkRFC_NomArchivo.CheckedChanged
        If boEnProceso Or chkRFC_NomArchivo.Enabled = False Then Exit Sub
        ' In education mode, user types above 100 keep the folder name that subInicializar
        ' generated.
        If AP_EsEducacion And tipoUsuario > 100 Then
            Exit Sub
        End If
        ' When checked with an RFC present, the folder is the RFC after CS_QuitarGuiones.
        ' Otherwise pfrEMA_NuevaCarpeta proposes a fresh name.
        If txEM_RFC.Text <> "" And chkRFC_NomArchivo.Checked Then
            Dim sArch As String = CS_QuitarGuiones(txEM_RFC.Text)
            txEM_Carpeta.Text = sArch
        Else
            txEM_Carpeta.Text = pfrEMA_NuevaCarpeta()
        End If
    End Sub
    Private Sub cmdEMS_Crea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEMS_Crea.Click
        If txEM_Nom.Text = "" Then
            MsgBox("Es necesario llenar el nombre de la empresa", vbInformation, Me.Text)
            txEM_Nom.Select()
            Exit Sub
        End If
        If txEM_Carpeta.TextLength < 3 Then
            MsgBox("El tamaño mínimo para el nombre del archivo son 3 caracteres", vbInformation, Me.Text)
            txEM_Carpeta.Select()
            Exit Sub
        End If
        Dim lIdUsuario As Long = 0
        Dim lIdMateria As Long = 0
        Dim lIdCatalogo as Long = 0
        ' In education mode, a type below 100 ends the whole application. Type 1000 must pick a
        ' subject. The catalog id comes from the subject via pfrUS_MateriaMaestro, and when it is
        ' zero only type 100 falls back to its own user id.
        If AP_EsEducacion Then
            If tipoUsuario < 100 Then
                MsgBox($"No tiene permisos para ingresar a esta pantalla. t-u({tipoUsuario})", vbCritical, Me.Text)
                End
            End If
            If cbMateria.SelectedIndex >= 0 Then lIdMateria = cbMateria.SelectedValue
            If lIdMateria = 0 And tipoUsuario = 1000 Then
                MsgBox("Debe de seleccionar una materia para la empresa", vbCritical, Me.Text)
                Exit Sub
            End If
            lIdUsuario = IdUsuarioAct
            If lIdMateria > 0 Then
                lIdCatalogo = pfrUS_MateriaMaestro(lIdMateria)
            End If

            If lIdCatalogo = 0 Then
                If tipoUsuario <> 100 Then
                    MsgBox("Debe de seleccionar una materia para la empresa", vbCritical, Me.Text)
                    Exit Sub
                Else
                    lIdCatalogo = IdUsuarioAct
                End If
            End If
        End If
        'Verifica que el nombre del archivo sea diferente a los reservados para el sistema
        Select Case txEM_Carpeta.Text + ".md_"
            ' The folder name plus ".md_" is matched against reserved file names. For example,
            ' folder "CEems" gives "CEems.md_" and is rejected.
            Case "CEem.md_", "CEems.md_", "CEsem.md_"
                MsgBox("El nombre del archivo es un nombre reservado para el sistema", vbCritical, Me.Text)
                Exit Sub
        End Select
        ' The year is taken from the combo text through an implicit conversion to Long.
        Dim iEjer As Long = cbEjercicio.Text
        Dim sTmp00 As String = ""
        ' Outside import mode an empty source path is passed, so pfrSEM_Crea creates rather than
        ' imports.
        If boImportar Then sTmp00 = sArchivoImporatr
        ' The form is disabled during creation, so it cannot be clicked again. A False result
        ' closes the form, while True leaves it open and enabled.
        Me.Enabled = False
        If pfrSEM_Crea(txEM_Nom.Text, txEM_Carpeta.Text, txEM_RFC.Text, iEjer, sTmp00, sUbicImp, lIdUsuario, lIdMateria, lIdCatalogo) = False Then
            Me.Enabled = True : Me.Close() : Exit Sub
        End If
        Me.Enabled = True
    End Sub
    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
    Private Sub frmEMS_Alta_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' comprobamos si hay una empresa abierta intentaran cerrarla
        boEnProceso = True
        ' A second check of AP_DBg_EMA detects that closing the current company did not succeed,
        ' and Load stops there.
        If AP_DBg_EMA <> "" Then pfrEMA_Cerrar(True, "-")
        If AP_DBg_EMA <> "" Then MsgBox("No ha sido posible cerrar la empresa actual", vbInformation, Me.Text) : Me.Close() : Exit Sub
        txEM_Nom.Text = "" : txEM_RFC.Text = "" : txEM_Carpeta.Text = ""
        txEM_Carpeta.Text = pfrEMA_NuevaCarpeta()

        pfrEMS_Ejercicios(cbEjercicio)
        ' The Long 2025 is matched as the text "2025". If it is missing, the last year in the list
        ' is selected.
        Dim iPos As Integer = cbEjercicio.FindStringExact(2025L)
        If iPos >= 0 Then
            cbEjercicio.SelectedIndex = iPos
        Else
            cbEjercicio.SelectedIndex = cbEjercicio.Items.Count - 1
        End If
        chkRFC_NomArchivo.Checked = True

        ' Closing from inside Load is deferred: the flag is acted on in frm_VisibleChanged.
        If subInicializar() = False Then boCerrarForm = True
        boEnProceso = False
    End Sub
    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrarForm Then Me.Close()
    End Sub
    ''' <summary>
    ''' Only these two text boxes pass themselves as the fourth argument to pfcTx_Foco. txEM_RFC
    ''' handles KeyDown and LostFocus but not GotFocus.
    ''' </summary>
    Private Sub txEMS_Nom_GotFocus(sender As Object, e As EventArgs) Handles txEM_Nom.GotFocus, txEM_Carpeta.GotFocus
        Dim tbTmp As TextBox = CType(sender, TextBox)
        Dim sNomLbTmp As String = "lb" & Mid(tbTmp.Name, 3)
        If Mid(sNomLbTmp, sNomLbTmp.Length) = "2" Then sNomLbTmp = Mid(sNomLbTmp, 1, sNomLbTmp.Length - 1)
        Dim lbTmp As Label = CType(tbTmp.Parent.Controls.Item(sNomLbTmp), Label)
        pfcTx_Foco(lbTmp, "Az2", True, tbTmp)
    End Sub
    Private Sub txEMS_Nom_KeyDown(sender As Object, e As KeyEventArgs) Handles txEM_Nom.KeyDown, txEM_Carpeta.KeyDown, txEM_RFC.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim shift = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            Me.SelectNextControl(CType(Me.ActiveControl, TextBox), Not shift, True, True, True)
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub txEMS_Nom_LostFocus(sender As Object, e As EventArgs) Handles txEM_Nom.LostFocus, txEM_Carpeta.LostFocus, txEM_RFC.LostFocus
        Dim tbTmp As TextBox = CType(sender, TextBox)
        Dim sNomLbTmp As String = "lb" & Mid(tbTmp.Name, 3)
        If Mid(sNomLbTmp, sNomLbTmp.Length) = "2" Then sNomLbTmp = Mid(sNomLbTmp, 1, sNomLbTmp.Length - 1)
        Dim lbTmp As Label = CType(tbTmp.Parent.Controls.Item(sNomLbTmp), Label)
        pfcTx_Foco(lbTmp, "Neg", False)
    End Sub
    Private Sub txEM_RFC_Validating(sender As Object, e As CancelEventArgs) Handles txEM_RFC.Validating
        ' With On Error Resume Next, a failing statement is skipped and execution continues with
        ' the next one.
        On Error Resume Next
        If boEnProceso Then Exit Sub
        If txEM_RFC.ReadOnly Then Exit Sub
        ' Set before assigning txEM_RFC.Text so the resulting events do not re-enter this
        ' validation.
        boEnProceso = True
        If txEM_RFC.Text <> "" Then
            ' CS_RFC is tried first and CS_RFC_Empl second. If both return empty, the RFC is
            ' rejected and focus is kept. A non-empty result that differs from the typed text
            ' replaces it, and its dash-free form becomes the folder when the checkbox is checked.
            Dim sRFC_Mal As String = CS_RFC(txEM_RFC.Text)
            If sRFC_Mal = "" Then
                sRFC_Mal = CS_RFC_Empl(txEM_RFC.Text)
                If sRFC_Mal = "" Then
                    MsgBox("El R.F.C. está mal capturado, Favor de Verificar...", vbCritical, Me.Text)
                    e.Cancel = True
                End If
            End If
            If sRFC_Mal <> "" And txEM_RFC.Text <> sRFC_Mal Then
                txEM_RFC.Text = sRFC_Mal
                sRFC_Mal = CS_QuitarGuiones(sRFC_Mal)
                If chkRFC_NomArchivo.Checked Then
                    txEM_Carpeta.Text = sRFC_Mal
                End If
            End If
        End If
        boEnProceso = False
    End Sub

    Private Function subInicializar() As Boolean
        Dim sRutaBase as string = ""
        ' Also returns sVerificacionEducacion and sRutaBase through its arguments. Both are used
        ' below.
        tipoUsuario = pfrUS_TipoUsuario(IdUsuarioAct, "", sVerificacionEducacion, sRutaBase)
        ' End terminates the application, not just this form.
        If AP_EsEducacion and (tipoUsuario < 100 or string.IsNullOrEmpty(sVerificacionEducacion) ) Then
            MsgBox("No tiene permisos para ingresar a esta pantalla", vbCritical, Me.Text)
            End
        End If
        lbMateria.Visible = tipoUsuario >= 100
        cbMateria.Visible = tipoUsuario >= 100
        If AP_EsEducacion Then
            chkRFC_NomArchivo.Enabled = false
            chkRFC_NomArchivo.Checked = false
            chkRFC_NomArchivo.Visible = false
            Dim daTmp01 as New OleDbDataAdapter
            Dim dsTmp01 as New DataSet
            ' A True result from pfrUS_MateriaDataSet makes initialization fail. The last argument
            ' is True only for user type 100 in education mode.
            If pfrUS_MateriaDataSet(IdUsuarioAct, daTmp01, dsTmp01, (AP_EsEducacion And tipoUsuario = 100)) Then
                Return False
            End If

            ' Only user types above 100 need at least one subject. Type 100 may continue with an
            ' empty list.
            If dsTmp01.Tables("Materias").Rows.Count < 1 And tipoUsuario > 100 Then
                MsgBox("No existen materias asignadas para el Alumno actual, favor de verificar...", vbCritical, Me.Text)
                Return False
            End If

            cbMateria.DisplayMember = "Nombre"
            cbMateria.ValueMember = "IdMateria"
            cbMateria.DataSource = dsTmp01.Tables("Materias")

            '<<48903 06 - 05 - 2024 El nombre con la fecha y hora generada.
            If boImportar = False Then
                ' Outside import mode, the folder is sRutaBase followed by twelve digits:
                ' two-digit year, month, day, hour, minute and second. The text box is disabled so
                ' the name cannot be edited.
                txEM_Carpeta.Text = $"{sRutaBase}{Now:yyMMddHHmmss}"
                txEM_Carpeta.Enabled = False
            End If
            '>>48903 06 - 05 - 2024
        End If
        Return True
    End Function

    ''' <summary>
    ''' Load clears the name, RFC and folder, so the values set here survive only if this runs after
    ''' Load. subInicializar is then run again with boImportar True.
    ''' </summary>
    Public Sub subCargarDatos(sNomEmpresa As String, sRFC As String, lEjercicio As Long, sUbic As String)
        txEM_Nom.Text = sNomEmpresa : txEM_RFC.Text = sRFC : chkRFC_NomArchivo.Checked = True
        lbImportar.Visible = True

        sUbicImp = pfwPath_Archivo(sUbic, False)
        ' Removes only the first "CEse" from the derived path, ignoring case, and shows the result
        ' as the folder.
        sUbicImp = Replace(sUbicImp, "CEse", "", 1, 1, vbTextCompare)
        txEM_Carpeta.Text = sUbicImp
        ' If the year is not in the list, the first year is selected.
        Dim iPos As Integer = cbEjercicio.FindStringExact(lEjercicio.ToString())
        If iPos < 0 Then iPos = 0
        cbEjercicio.SelectedIndex = iPos

        boImportar = True : sArchivoImporatr = sUbic : cmdEMS_Crea.Text = " Importar Empresa "

        ' Me.Controls holds only the form's direct children, so text boxes nested in containers
        ' stay editable.
        For Each tbTmp As TextBox In Me.Controls.OfType(Of TextBox)()
            tbTmp.ReadOnly = True : tbTmp.BackColor = Color.LightCyan
        Next
        cbEjercicio.Enabled = False
        chkRFC_NomArchivo.Enabled = False : chkModUbic.Visible = True : chkRFC_NomArchivo.Visible = False
        ' Because boImportar is already True, education mode keeps the imported folder instead of
        ' generating a timestamped one.
        subInicializar()
    End Sub
End Class

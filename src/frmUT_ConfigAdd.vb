''' <summary>
''' Edits the single "pdfAbrir" setting through three check boxes, which choose between Chrome, HTML
''' and exe. Loading reads the stored value into the boxes in view-only mode. Modify unlocks them,
''' Save writes the choice back, and Undo reloads the stored value. Each of these steps ends in
''' subVerificarEstado, which syncs the controls with boModificar.
''' </summary>
Public Class frmUT_ConfigAdd
    Private boModificar As Boolean
    Private boCerrarForm As Boolean
    Private boEnProceso As Boolean

#Region " Funciones de botones "
    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        ' Reloading also sets boModificar back to False, so unsaved choices are dropped and the
        ' form leaves edit mode.
        subCargarDatos()
    End Sub

    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        subGuardarDatos()
    End Sub

    Private Sub cmdModificar_Click(sender As Object, e As EventArgs) Handles cmdModificar.Click
        boModificar = True
        subVerificarEstado()
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
#End Region

#Region " Control del form "
    ''' <summary>
    ''' Unticks the menu entry that frm_Load ticks, so the menu shows the form as closed.
    ''' </summary>
    Private Sub frm_Close(sender As Object, e As EventArgs) Handles Me.Closing
        'Aquí descargamos el formulario de la lista de formularios activos, ya que ocurrió un evento Closing
        frmAP_Menu.tsmi_UT_ConfigAdd.Checked = False
    End Sub
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim boError As Boolean

        boCerrarForm = False
        boEnProceso = True
        ' subCargarDatos returns True only when loading failed, so True closes the form before the
        ' menu entry is ticked.
        boError = subCargarDatos()
        If boError Then
            boCerrarForm = True
            Me.Close()
        Else
            'Aquí registramos el formualrio en la lista de formularios activos, ya que tuvo éxito
            frmAP_Menu.tsmi_UT_ConfigAdd.Checked = True
            boEnProceso = False
        End If
    End Sub
#End Region

#Region " Funciones de trabajo "
    Private Function subCargarDatos() As Boolean
        Dim vtAbrirPDF As String

        On Error GoTo errHand
        ' Each load starts in view-only mode.
        boModificar = False
        vtAbrirPDF = pfrEMS_Config("pdfAbrir")
        Select Case vtAbrirPDF
            Case "html"
                If chkAbrirPDF_HTML.Checked = False Then chkAbrirPDF_HTML.Checked = True
            Case "exe"
                If chkAbrirPDF_Exe.Checked = False Then chkAbrirPDF_Exe.Checked = True
            ' Any other value, including the "Chrom" that subGuardarDatos writes, selects Chrome.
            Case Else
                If chkAbrirPDF_Chrome.Checked = False Then chkAbrirPDF_Chrome.Checked = True
        End Select
        Call subVerificarEstado()
        ' Exits with the default False, meaning success.
        Exit Function
errHand:
        MsgBox("Error al cargar los datos del Catálogo de cuentas" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description,
                vbCritical, Me.Text)
        Return True

    End Function

    Private Sub subGuardarDatos()
        ' Stays "Chrom" if no box is checked. Chrome has priority over HTML, and HTML over exe.
        Dim vtAbrirPDF As String = "Chrom"

        If chkAbrirPDF_Chrome.Checked Then
            vtAbrirPDF = "Chrom"
        Else
            If chkAbrirPDF_HTML.Checked Then
                vtAbrirPDF = "html"
            Else
                If chkAbrirPDF_Exe.Checked Then vtAbrirPDF = "exe"
            End If
        End If
        Call pfrEMS_Config_Guardar("pdfAbrir", vtAbrirPDF)
        boModificar = False
        Call subVerificarEstado()
    End Sub

    ''' <summary>
    ''' In edit mode the boxes are enabled and Undo/Save are shown in place of Modify. Outside edit
    ''' mode this is reversed.
    ''' </summary>
    Private Sub subVerificarEstado()
        On Error Resume Next
        chkAbrirPDF_Chrome.Enabled = boModificar
        chkAbrirPDF_HTML.Enabled = boModificar
        chkAbrirPDF_Exe.Enabled = boModificar
        cmdDeshacer.Visible = boModificar
        cmdGuardar.Visible = boModificar
        cmdModificar.Visible = Not boModificar
    End Sub
#End Region


End Class

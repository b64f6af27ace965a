' A Windows Forms window lists the companies in the catalog and runs the actions on the chosen
' one: open, add, attach, import, recover, back up, compact and repair, and delete. subCargarDatos
' fills one DataTable that is bound to both the grid and the company combo, so a row index and a
' combo index point to the same company. The boEnProceso flag is set whenever code changes a
' selection, which keeps the grid and combo handlers from echoing each other's changes. In
' education mode the subject and student combos filter the list, and the user type and
' verification string gate attach, import, recovery and backup.
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

''' <summary>
''' Most actions read the grid's CurrentRow and build the company file path from its ArchEmp,
''' Carpeta, ManejoEsp and Ubicacion cells. The helper functions are treated as returning True on
''' failure, the same way subCargarDatos does, so a True result makes the caller stop.
''' </summary>
Public Class frmEMS_Seleccion
    ''' <summary>
    ''' Re-entrancy guard. Every selection handler and the validators return at once while it is
    ''' True, so selections that code sets do not start a reload or a grid/combo resync.
    ''' </summary>
    Dim boEnProceso As Boolean
    ''' <summary>
    ''' Holds the IdEmp of the current grid row. It is updated by grdEMS_SelectionChanged and by the
    ''' initial selection in subCargarDatos.
    ''' </summary>
    Dim IdEmpresa As Int64 = -1
    ''' <summary>
    ''' Filled by pfrUS_TipoUsuario only in education mode, so it stays 0 otherwise. The exact value
    ''' 100 enables attaching, and values above 100 require the imported company's ValidarEducacion
    ''' to match sVerificacion.
    ''' </summary>
    Dim tipoUsuario As Int64 = 0
    ''' <summary>
    ''' In education mode, import, recovery and backup reject the user when this string is empty or
    ''' shorter than 10 characters.
    ''' </summary>
    Dim sVerificacion As String = ""
    ''' <summary>
    ''' The subject and student filters passed to pfrEMS_DataSet. Both start at 0 and are reset to 0
    ''' when the education combos are first filled.
    ''' </summary>
    Dim IdMateria As Int64 = 0
    Dim IdAlumno As Int64 = 0

    Private Sub cbEdu_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMateria.GotFocus, cbAlumno.GotFocus
        ' Derives the caption label from the combo name by replacing its two-character prefix. For
        ' example, "cbMateria" becomes Mid(…, 3) = "Materia", which gives "lbMateria". Each combo
        ' that shares this handler needs a matching label in the same parent container.
        Dim sCampo_Nm As String = "lb" & Mid(CType(sender, Windows.Forms.ComboBox).Name, 3)
        Dim oLb As Windows.Forms.Label = CType(DirectCast(sender, Windows.Forms.ComboBox).Parent.Controls.Item(sCampo_Nm), Windows.Forms.Label)
        pfcTx_Foco(oLb, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub cbEdu_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbMateria.KeyDown, cbAlumno.KeyDown
        If e.KeyCode <> Keys.Enter Then Return
        ' presionó Enter + Shift
        Dim boShift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso e.Modifiers = Keys.Shift

        ' el control que provocó el evento se mueve
        Me.SelectNextControl(CType(Me.ActiveControl, Windows.Forms.ComboBox), Not boShift, True, True, True)

        ' se supprime el sonido
        e.Handled = True
        ' Marking the key as handled and suppressed keeps Enter from reaching the combo.
        e.SuppressKeyPress = True
    End Sub

    Private Sub cbEdu_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMateria.LostFocus, cbAlumno.LostFocus
        ' Uses the same label lookup as the GotFocus handler, but passes the other style code so
        ' the label reverts when focus leaves.
        Dim sCampo_Nm As String = "lb" & Mid(CType(sender, Windows.Forms.ComboBox).Name, 3)
        Dim oLb As Windows.Forms.Label = CType(DirectCast(sender, Windows.Forms.ComboBox).Parent.Controls.Item(sCampo_Nm), Windows.Forms.Label)
        pfcTx_Foco(oLb, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Runs only when the user typed text that is not a selected item. The order of checks is:
    ''' already selected or empty list, then accept; blank text, then keep focus; exact match, then
    ''' select it; anything else, then show an error and keep focus.
    ''' </summary>
    Private Sub cbEdu_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cbMateria.Validating, cbAlumno.Validating
        If boEnProceso Then Exit Sub
        Dim oCb As ComboBox = CType(sender, ComboBox)
        If oCb.SelectedIndex >= 0 Then Exit Sub
        If oCb.Items.Count <= 0 Then Exit Sub
        Dim sEmpSel As String = oCb.Text
        If sEmpSel = "" Then
            e.Cancel = True
            Exit Sub
        End If
        Dim IdEmp As Integer = oCb.FindStringExact(sEmpSel)
        If IdEmp >= 0 Then
            oCb.SelectedIndex = IdEmp
            Exit Sub
        End If
        MsgBox("No se puede localizar: " & sEmpSel, MsgBoxStyle.Critical, Me.Text)
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' A new student reloads the company list through subCargarDatos(False). The False skips
    ''' refilling the education combos, so the current subject and student filters stay in place.
    ''' </summary>
    Private Sub cbAlumno_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbAlumno.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        ' SelectedValue is the bound IdAlumno column. The guard keeps the data-binding changes
        ' made in subCargarDatos from getting here.
        IdAlumno = CType(cbAlumno.SelectedValue, Int64)
        subCargarDatos(False)
    End Sub

    Private Sub cbEMS_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbEMS.GotFocus
        pfcTx_Foco(lbEMS, "Az2", False, Nothing, False, Nothing, 0, 0)
    End Sub

    Private Sub cbEMS_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbEMS.KeyDown
        If e.KeyCode <> Keys.Enter Then Return
        ' presionó Enter + Shift
        Dim boShift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso e.Modifiers = Keys.Shift

        ' el control que provocó el evento se mueve
        Me.SelectNextControl(CType(Me.ActiveControl, Windows.Forms.ComboBox), Not boShift, True, True, True)

        ' se supprime el sonido
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub cbEMS_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbEMS.LostFocus
        pfcTx_Foco(lbEMS, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

    ''' <summary>
    ''' Keeps the grid in step with a company picked in the combo by selecting the first row whose
    ''' hidden IdEmp equals the combo's value.
    ''' </summary>
    Private Sub cbEMS_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbEMS.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        If grdEMS Is Nothing Then Exit Sub
        If grdEMS.Rows.Count < 1 Then Exit Sub
        ' Raised for the whole scan, so the row selection below does not come back through
        ' grdEMS_SelectionChanged and set the combo again.
        boEnProceso = True
        For RowNum As Integer = 0 To grdEMS.Rows.Count - 1
            ' Both operands are Object, so the comparison is late-bound and compares the values
            ' rather than the references.
            If cbEMS.SelectedValue = grdEMS.Rows(RowNum).Cells("IdEmp").Value Then
                grdEMS.Rows(RowNum).Selected = True
                Exit For
            End If
        Next
        boEnProceso = False

    End Sub

    ''' <summary>
    ''' Resolves typed company text that matches no item. An exact match is selected first. If some
    ''' item starts with the text, the first grid row whose name sorts after the text
    ''' (case-insensitive) is chosen instead. Anything else shows an error and cancels the focus
    ''' change.
    ''' </summary>
    Private Sub cbEMS_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cbEMS.Validating
        If boEnProceso Then Exit Sub
        If cbEMS.Items.Count <= 0 Then Exit Sub
        If cbEMS.SelectedIndex >= 0 Then Exit Sub
        Dim sEmpSel As String = cbEMS.Text
        If sEmpSel = "" Then

            e.Cancel = True
            Exit Sub
        End If
        Dim IdEmp As Integer = cbEMS.FindStringExact(sEmpSel)
        If IdEmp >= 0 Then
            cbEMS.SelectedIndex = IdEmp
            Exit Sub
        End If

        ' A prefix hit only confirms that the text is a partial name. The row that is actually
        ' chosen comes from the scan below, not from this index.
        IdEmp = cbEMS.FindString(sEmpSel)
        If IdEmp >= 0 Then
            For RowNum As Integer = 0 To grdEMS.Rows.Count - 1
                Dim ValCampo As Object = grdEMS.Rows(RowNum).Cells("NomEmpresa").Value
                ' StrComp returns 1 when the cell sorts after the typed text. For example, typed
                ' "Ab" against rows "Aa" and "Abc": "Aa" gives -1 and is skipped, "Abc" gives 1
                ' and is picked. An exact "Ab" would already have been matched above.
                If StrComp(ValCampo, sEmpSel, CompareMethod.Text) > 0 Then
                    IdEmp = cbEMS.FindStringExact(CStr(ValCampo))
                    cbEMS.SelectedIndex = IdEmp
                    ' The combo item index is reused as the grid row index, which depends on both
                    ' controls being bound to the same table in the same row order.
                    grdEMS.Rows(IdEmp).Selected = True
                    Exit Sub
                End If
            Next
        End If

        MsgBox("No se puede localizar la empresa: " & sEmpSel, MsgBoxStyle.Critical, Me.Text)
        e.Cancel = True
    End Sub

    Private Sub cbMateria_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbMateria.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        IdMateria = CType(cbMateria.SelectedValue, Int64)
        subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Registers an existing company file in the catalog without importing it. The file's own
    ''' Empresa and DatosGenerales tables are read, a company whose GUID is already listed is
    ''' refused, and the file is then opened in place.
    ''' </summary>
    Private Sub cmdAdjuntar_Click(sender As Object, e As EventArgs) Handles cmdAdjuntar.Click
        On Error GoTo L_ErrCargar
        ' Outside education mode anyone may attach. In education mode only user type 100 may.
        If AP_EsEducacion And tipoUsuario <> 100 Then Exit Sub

        ' sMsg is rewritten before each stage, so the error handler reports the stage that was
        ' running when the error happened.
        Dim sMsg As String = "Error al buscar el archivo a importar"

        Dim oDialogo As New OpenFileDialog With {
            .Title = "ZenroRel",
            .DefaultExt = "md*",
            .Filter = "Archivos de empresas|CEe*.md*;CEr*.md*;CEse*.md*;CEsr*.md*",
            .FileName = "",
            .CheckFileExists = True,
            .CheckPathExists = True}

        Dim sUbic_Archivo As String = ""
        ' Called with False to fill the start folder, with the attach folder tried first, then the
        ' import folder, then the application location. After a successful pick it is called again
        ' with True and the chosen folder.
        pfaUbic("Ubic_AsjEMS", sUbic_Archivo, False)
        If sUbic_Archivo = "" Then
            pfaUbic("Ubic_ImpEMS", sUbic_Archivo, False)
        End If
        If sUbic_Archivo = "" Then
            sUbic_Archivo = AP_Ubicacion
        End If
        oDialogo.InitialDirectory = sUbic_Archivo

        If oDialogo.ShowDialog = Windows.Forms.DialogResult.OK Then
            If My.Computer.FileSystem.FileExists(oDialogo.FileName) Then
                sUbic_Archivo = pfwPath_Archivo(oDialogo.FileName, True)
                ' These file names are refused before any connection is opened.
                If sUbic_Archivo = "CEem.md_" Or sUbic_Archivo = "CEems.md_" Or sUbic_Archivo = "CEsem.md_" Then
                    MsgBox("El nombre del archivo es un nombre reservado para el sistema", MsgBoxStyle.Critical, Me.Text)
                    Exit Sub
                End If
                sUbic_Archivo = pfwPath_Dir(oDialogo.FileName)
                pfaUbic("Ubic_AsjEMS", sUbic_Archivo, True)

                Dim sEMS_Archivo As String = oDialogo.FileName
                sMsg = "Error al abrir la base de datos de la empresa"
                Dim sConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;"
                sConn &= "Data Source=" & sEMS_Archivo & ";"
                sConn &= "Persist Security Info=False;"
                sConn &= "Jet OLEDB:System database=System.MDW;"
                sConn &= "Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
                ' cnnEMA is shared with the rest of the program and is replaced here by a
                ' connection to the chosen file. It is set to Nothing once the file has been read.
                cnnEMA = Nothing
                cnnEMA = New OleDb.OleDbConnection
                cnnEMA.ConnectionString = sConn
                cnnEMA.Open()
                'Recupera los datos del ejercicio actual:
                sMsg = "Error al actualizar los datos de la empresa"
                Dim sSQL As String = "SELECT * FROM Empresa"
                Dim dtaADO = New OleDbDataAdapter(sSQL, cnnEMA)
                ' AddWithKey loads the primary key into the table, which Rows.Find needs. Without
                ' it, Find(1) throws instead of returning the row whose key is 1.
                dtaADO.MissingSchemaAction = MissingSchemaAction.AddWithKey
                Dim dstADO = New DataSet
                dtaADO.Fill(dstADO, "Empresa")
                ' Only the Empresa row with key 1 is used. It supplies the name, the RFC and the
                ' current exercise that are passed on to pfrSEM_Abrir.
                Dim rowBase As DataRow = dstADO.Tables("Empresa").Rows.Find(1)
                Dim sEmpresa_Nombre As String = CStr(rowBase.Item("NombreEmp"))
                Dim sEmpresa_RFC As String = CStr(rowBase.Item("RFC"))
                Dim iPeriodoActual As Int64 = CType(rowBase.Item("EjercicioAct"), Int64)
                dtaADO.Dispose()
                dstADO.Dispose()
                '
                If iPeriodoActual < 2014 Then
                    MsgBox("El ejercicio no puede ser menor a " & CStr(2014), MsgBoxStyle.Critical, Me.Text)
                    Exit Sub
                End If
                If iPeriodoActual > 2026 Then
                    MsgBox("El ejercicio no puede ser mayor a " & CStr(2026), MsgBoxStyle.Critical, Me.Text)
                    Exit Sub
                End If
                '
                sMsg = "Error al actualizar los datos generales de la empresa"
                sSQL = "SELECT * FROM DatosGenerales"
                dtaADO = New OleDbDataAdapter(sSQL, cnnEMA)
                dtaADO.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dstADO = New DataSet
                dtaADO.Fill(dstADO, "DatosGenerales")
                ' The company's GUID_EMS is taken from the first row of DatosGenerales. An empty
                ' table raises an error, which the handler reports with the message set just
                ' above.
                rowBase = dstADO.Tables("DatosGenerales").Rows.Item(0)
                Dim sGUID_EMS As String = CStr(rowBase.Item("GUID_EMS"))
                dtaADO.Dispose()
                dstADO.Dispose()
                rowBase = Nothing
                '
                cnnEMA.Close()
                cnnEMA = Nothing
                Dim cnnEMS = New OleDbConnection
                ' Opens the catalog connection. A True result means the catalog could not be
                ' opened, so the attach stops.
                If pfrEMS_Abrir(cnnEMS) Then Exit Sub

                ' The lookup is by GUID, not by name. A listed company with a different name is
                ' still refused, and the message shows the name under which it is listed.
                sSQL = "SELECT * FROM Empresas WHERE (GUID_EMS = ?) ORDER BY NomEmpresa"
                Dim cmdADO As New OleDbCommand(sSQL, cnnEMS)
                cmdADO.Parameters.AddWithValue("@GUID_EMS", sGUID_EMS)
                dtaADO = New OleDbDataAdapter(cmdADO)
                dtaADO.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dstADO = New DataSet
                dtaADO.Fill(dstADO, "Empresas")
                If dstADO.Tables("Empresas").Rows.Count > 0 Then
                    rowBase = dstADO.Tables("Empresas").Rows(0)
                    If rowBase("NomEmpresa") <> sEmpresa_Nombre Then
                        MsgBox("La empresa " & sEmpresa_Nombre & " ya existe en el catálogo de empresas con el nombre: " & rowBase("NomEmpresa"), MsgBoxStyle.Critical, Me.Text)
                    Else
                        MsgBox("La empresa " & sEmpresa_Nombre & " ya existe en el catálogo de empresas.", MsgBoxStyle.Critical, Me.Text)
                    End If
                    dtaADO.Dispose()
                    dstADO.Dispose()
                    dtaADO = Nothing
                    dstADO = Nothing
                    cnnEMS.Close()
                    cnnEMS = Nothing
                    Exit Sub
                End If

                dtaADO.Dispose()
                dstADO.Dispose()
                dtaADO = Nothing
                dstADO = Nothing
                cnnEMS.Close()
                cnnEMS = Nothing

                ' The form is hidden before the company opens and then closed. The FormClosing
                ' handler lets this hidden form close even if validation fails.
                Me.Visible = False
                Dim sUbic As String = pfwPath_Carpeta(sEMS_Archivo)
                ' The "AE|" argument uses the same prefix that cmdEMS_Abrir and cmdEMS_Compactar
                ' test in ManejoEsp. For those rows the path is built from the Ubicacion column
                ' instead of the catalog folder.
                pfrSEM_Abrir(sEMS_Archivo, sEmpresa_Nombre, sEmpresa_RFC, iPeriodoActual, sUbic, True, False, False, "", "AE|", "", False, 0, 0, 0)
                Me.Close()
                Exit Sub
            Else
                MsgBox("No ha sido localizar el archivo seleccionado", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If
        End If
        Exit Sub
L_ErrCargar:
        ' VB error 5 (invalid procedure call or argument) is reported as "not a company file".
        ' Every other error gets the stage message followed by its number and description.
        If Err.Number <> 5 Then
            sMsg &= vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        Else
            sMsg = "El archivo seleccionado no es el manejador de una empresa de ZenroRel"
        End If
        MsgBox(sMsg, MsgBoxStyle.Critical, Me.Text)
        Return
        Resume
    End Sub

    ''' <summary>
    ''' Opens the grid's current company. It is also called from the grid's double-click.
    ''' </summary>
    Private Sub cmdEMS_Abrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEMS_Abrir.Click
        If grdEMS.Rows.Count < 1 Then Exit Sub
        If grdEMS.SelectedRows.Count < 1 And cbEMS.Items.Count < 1 Then
            MsgBox("No se ha seleccionado ninguna empresa", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        ' CurrentRow is read, not SelectedRows. The navigation buttons and grdEMS_SelectionChanged
        ' keep the two the same.
        Dim iRowNum As Integer = grdEMS.CurrentRow.Index

        Dim sEMS_Archivo As String = CStr(grdEMS.Rows(iRowNum).Cells("ArchEmp").Value)
        Dim sEMS_Carpeta As String = CStr(grdEMS.Rows(iRowNum).Cells("Carpeta").Value)
        Dim nPeriodo As Int64 = CType(grdEMS.Rows(iRowNum).Cells("PeriodoAct").Value, Int64)
        If sEMS_Archivo = "CEem.md_" Or sEMS_Archivo = "CEems.md_" Then
            MsgBox("El nombre del archivo es un nombre reservado para el sistema", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        ' OrElse evaluates left to right, so the DBNull test runs before the string checks. Rows
        ' whose ManejoEsp is null, empty, shorter than three characters or not starting with "AE"
        ' open from AP_DB_Ubicacion\Empresas\Carpeta. Other rows join Ubicacion and ArchEmp
        ' directly, so Ubicacion has to end with a path separator.
        If IsDBNull(grdEMS.Rows(iRowNum).Cells("ManejoEsp").Value) OrElse grdEMS.Rows(iRowNum).Cells("ManejoEsp").Value = "" OrElse grdEMS.Rows(iRowNum).Cells("ManejoEsp").Value.Length < 3 OrElse Mid(CType(grdEMS.Rows(iRowNum).Cells("ManejoEsp").Value, String), 1, 2) <> "AE" Then
            sEMS_Archivo = AP_DB_Ubicacion & "Empresas\" & sEMS_Carpeta & "\" & sEMS_Archivo
        Else
            sEMS_Archivo = CStr(grdEMS.Rows(iRowNum).Cells("Ubicacion").Value & sEMS_Archivo)
        End If
        ' The form is disabled and hidden while pfrSEM_Abrir runs, and it is closed in either
        ' case.
        Me.Enabled = False
        Me.Visible = False
        ' On a True result the shared cnnSEM and cnnEMA connections are disposed and cleared, so
        ' no half-opened connection is kept.
        If pfrSEM_Abrir(sEMS_Archivo, "", "", nPeriodo, sEMS_Carpeta, False, False, False, "", "", "", False, 0, 0, 0) Then
            If Not IsNothing(cnnSEM) Then
                cnnSEM.Dispose()
            End If
            If Not IsNothing(cnnEMA) Then
                cnnEMA.Dispose()
            End If
            cnnEMA = Nothing
            cnnSEM = Nothing
        End If

        Me.Enabled = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the add-company dialog modally. When AP_DBg_EMA is non-empty afterwards, that dialog
    ''' has left a company open, so the consultation window is shown inside the main MDI window and
    ''' this form closes.
    ''' </summary>
    Private Sub cmdEMS_Agragr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEMS_Agragr.Click
        frmEMS_Alta.ShowDialog(Me)
        If AP_DBg_EMA <> "" Then
            Me.Visible = False
            frmEM_Consulta.MdiParent = frmAP_Menu
            frmEM_Consulta.Show()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Compacts and repairs the exercise database of the current company. The path is built the
    ''' same way as in cmdEMS_Abrir, and the error handler reports only the error number and
    ''' description.
    ''' </summary>
    Private Sub cmdEMS_Compactar_Click(sender As Object, e As EventArgs) Handles cmdEMS_Compactar.Click
        On Error GoTo L_ErrCargar
        If grdEMS.Rows.Count < 1 Then
            MsgBox("Seleccione la empresa a compactar y reparar", MsgBoxStyle.Critical, "Empresa")
            Exit Sub
        End If
        If grdEMS.SelectedRows.Count < 1 Then
            MsgBox("No se ha seleccionado ninguna empresa", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        Dim iRowNum As Integer = grdEMS.CurrentRow.Index
        Dim sEmpresa_Nombre As String = "-"
        If Not IsDBNull(grdEMS.Rows(iRowNum).Cells("NomEmpresa").Value) Then sEmpresa_Nombre = CStr(grdEMS.Rows(iRowNum).Cells("NomEmpresa").Value)
        Dim sEMS_Archivo As String = CStr(grdEMS.Rows(iRowNum).Cells("ArchEmp").Value)
        Dim sEMS_Carpeta As String = CStr(grdEMS.Rows(iRowNum).Cells("Carpeta").Value)
        Dim nPeriodo As Int64 = CType(grdEMS.Rows(iRowNum).Cells("PeriodoAct").Value, Int64)
        If IsDBNull(grdEMS.Rows(iRowNum).Cells("ManejoEsp").Value) OrElse grdEMS.Rows(iRowNum).Cells("ManejoEsp").Value = "" OrElse grdEMS.Rows(iRowNum).Cells("ManejoEsp").Value.Length < 3 OrElse Mid(CType(grdEMS.Rows(iRowNum).Cells("ManejoEsp").Value, String), 1, 2) <> "AE" Then
            sEMS_Archivo = AP_DB_Ubicacion & "Empresas\" & sEMS_Carpeta & "\" & sEMS_Archivo
        Else
            sEMS_Archivo = CStr(grdEMS.Rows(iRowNum).Cells("Ubicacion").Value & sEMS_Archivo)
        End If

        Dim sArchEMS As String = pfwPath_Archivo(sEMS_Archivo, False)
        ' Mid from position "CEse".Length + 1 = 5 drops the first four characters of the file
        ' name, so the result only makes sense when the name starts with that prefix.
        sArchEMS = Mid(sArchEMS, "CEse".Length + 1)
        Dim sWorkDir As String = pfwPath_Dir(sEMS_Archivo)
        ' Builds the per-exercise file name in the same folder. For example, a remainder of "Abc"
        ' with period 3 gives dir & "CEeAbc_3.md_". The "0" format writes the period as a plain
        ' integer.
        Dim sMDB_Archivo As String = sWorkDir & "CEe" & sArchEMS & "_" & nPeriodo.ToString("0") & ".md_"

        If Not My.Computer.FileSystem.FileExists(sMDB_Archivo) Then
            MsgBox("No se puede localizar el archivo de la empresa" & Environment.NewLine & sMDB_Archivo, MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        ' The message names the company. The year in parentheses is AP_Ejercicio, not the row's
        ' PeriodoAct that was used to build the file name.
        Dim sMsg As String = "Compactar y reparar la base de datos de la empresa: " & sEmpresa_Nombre &
            " (" & CStr(AP_Ejercicio) & ")"
        Me.Enabled = False
        ' The form stays disabled while pfdDB_Compactar runs and is enabled again whatever the
        ' result.
        If pfdDB_Compactar(sMDB_Archivo, "YOUR_COMPACT_PASSWORD", sMsg) Then
            Me.Enabled = True
            Exit Sub
        End If
        Me.Enabled = True
        Exit Sub
L_ErrCargar:
        Dim sMsg1 As String = "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(sMsg1, MsgBoxStyle.Information, "ZenroRel")
        Return
        Resume
    End Sub

    ''' <summary>
    ''' Asks for confirmation, deletes the current company through pfrEMA_Eliminar and then reloads
    ''' the list. The grid and the combo go back to the first row.
    ''' </summary>
    Private Sub cmdEMS_Elim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEMS_Elim.Click
        If grdEMS.Rows.Count < 1 Then Exit Sub
        If grdEMS.SelectedRows.Count < 1 Then
            MsgBox("No se ha seleccionado ninguna empresa", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        Dim iRowNum As Integer = grdEMS.CurrentRow.Index
        Dim sEmpresa_Nombre As String = "-"
        If Not IsDBNull(grdEMS.Rows(iRowNum).Cells("NomEmpresa").Value) Then sEmpresa_Nombre = CStr(grdEMS.Rows(iRowNum).Cells("NomEmpresa").Value)
        Dim sEMS_Archivo As String = CStr(grdEMS.Rows(iRowNum).Cells("ArchEmp").Value)
        Dim sEMS_Carpeta As String = CStr(grdEMS.Rows(iRowNum).Cells("Carpeta").Value)
        If MsgBox("¿ Desea eliminar la empresa: '" & sEmpresa_Nombre & "' ?",
                  MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Eliminar empresa") <> MsgBoxResult.Yes Then Exit Sub
        pfrEMA_Eliminar(sEMS_Archivo, sEmpresa_Nombre, sEMS_Carpeta)
        subCargarDatos(False)
    End Sub

    ''' <summary>
    ''' Reads a backup file's identity (name, RFC, exercise) and passes it to the add-company form,
    ''' which handles the import. Nothing is written to the catalog here.
    ''' </summary>
    Private Sub cmdEMS_Importar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEMS_Importar.Click
        On Error GoTo L_ErrCargar
        Dim sMsg As String = "Error al buscar el archivo a importar"
        ' And does not short-circuit, but Or lets the length check run on an empty string. A null
        ' string would still reach .Length, which the error handler would then catch.
        If AP_EsEducacion And (String.IsNullOrEmpty(sVerificacion) Or sVerificacion.Length < 10) Then
            MsgBox("El usuario actual no ha sido validado", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        Dim oDialogo As New OpenFileDialog With {
            .Title = "ZenroRel",
            .DefaultExt = "md*",
            .Filter = "Archivos de respaldos|CEse*.md*;CEsr*.md*",
            .FileName = "",
            .CheckFileExists = True,
            .CheckPathExists = True}

        Dim sUbic_Archivo As String = ""
        pfaUbic("Ubic_ImpEMS", sUbic_Archivo, False)
        If sUbic_Archivo = "" Then
            sUbic_Archivo = AP_Ubicacion
        End If
        oDialogo.InitialDirectory = sUbic_Archivo
        If oDialogo.ShowDialog = Windows.Forms.DialogResult.OK Then
            If My.Computer.FileSystem.FileExists(oDialogo.FileName) Then
                sUbic_Archivo = pfwPath_Archivo(oDialogo.FileName, True)
                If sUbic_Archivo = "CEem.md_" Or sUbic_Archivo = "CEems.md_" Or sUbic_Archivo = "CEsem.md_" Then
                    MsgBox("El nombre del archivo es un nombre reservado para el sistema", MsgBoxStyle.Critical, Me.Text)
                    Exit Sub
                End If
                sUbic_Archivo = pfwPath_Dir(oDialogo.FileName)
                pfaUbic("Ubic_ImpEMS", sUbic_Archivo, True)

                Dim sEMS_Archivo As String = oDialogo.FileName
                sMsg = "Error al abrir la base de datos de la empresa"
                Dim sConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;"
                sConn &= "Data Source=" & sEMS_Archivo & ";"
                sConn &= "Persist Security Info=False;"
                sConn &= "Jet OLEDB:System database=System.MDW;"
                sConn &= "Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
                cnnEMA = Nothing
                cnnEMA = New OleDb.OleDbConnection
                cnnEMA.ConnectionString = sConn
                cnnEMA.Open()
                'Recupera los datos del ejercicio actual:
                sMsg = "Error al actualizar los datos de la empresa"
                Dim sSQL As String = "SELECT * FROM Empresa"
                Dim dtaADO = New OleDbDataAdapter(sSQL, cnnEMA)
                dtaADO.MissingSchemaAction = MissingSchemaAction.AddWithKey
                Dim dstADO = New DataSet
                dtaADO.Fill(dstADO, "Empresa")
                Dim rowBase As DataRow = dstADO.Tables("Empresa").Rows.Find(1)
                Dim sEmpresa_Nombre As String = CStr(rowBase.Item("NombreEmp"))
                Dim sEmpresa_RFC As String = CStr(rowBase.Item("RFC"))
                Dim iPeriodoActual As Int64 = CType(rowBase.Item("EjercicioAct"), Int64)
                ' Only user types above 100 are limited to backups whose ValidarEducacion value
                ' equals their own verification string.
                If AP_EsEducacion And tipoUsuario > 100 Then
                    If sVerificacion <> rowBase.Item("ValidarEducacion") Then
                        MsgBox("La empresa a importar no pertenece al alumno", MsgBoxStyle.Critical, Me.Text)
                        Exit Sub
                    End If

                End If

                dtaADO.Dispose()
                dstADO.Dispose()
                rowBase = Nothing
                ' The file's connection is closed before the range check, so the two exits below
                ' leave no connection open.
                cnnEMA.Close()
                cnnEMA = Nothing
                If iPeriodoActual < 2014 Then
                    MsgBox("El ejercicio no puede ser menor a " & CStr(2014), MsgBoxStyle.Critical, Me.Text)
                    Exit Sub
                End If
                If iPeriodoActual > 2026 Then
                    MsgBox("El ejercicio no puede ser mayor a " & CStr(2026), MsgBoxStyle.Critical, Me.Text)
                    Exit Sub
                End If
                ' frmEMS_Alta is shown as an MDI child before subCargarDatos is called on it, and
                ' this form is closed afterwards.
                Me.Visible = False
                frmEMS_Alta.MdiParent = frmAP_Menu
                frmEMS_Alta.Show()
                frmEMS_Alta.subCargarDatos(sEmpresa_Nombre, sEmpresa_RFC, iPeriodoActual, sEMS_Archivo)
                Me.Close()
                Exit Sub
            Else
                MsgBox("No ha sido localizar el archivo seleccionado", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If
        End If
        Exit Sub
L_ErrCargar:
        If Err.Number <> 5 Then
            sMsg &= vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        Else
            sMsg = "El archivo seleccionado no es el manejador de una empresa de ZenroRel"
        End If
        MsgBox(sMsg, MsgBoxStyle.Critical, Me.Text)
        Return
    End Sub

    ''' <summary>
    ''' Recovery itself happens in pfrSEM_Recuepra. This handler only checks the education-mode
    ''' verification and passes on the verification string and the user type.
    ''' </summary>
    Private Sub cmdEMS_Recupera_Click(sender As Object, e As EventArgs) Handles cmdEMS_Recupera.Click
        If AP_EsEducacion And (String.IsNullOrEmpty(sVerificacion) Or sVerificacion.Length < 10) Then
            MsgBox("El usuario actual no ha sido validado", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        pfrSEM_Recuepra(sVerificacion, tipoUsuario)
    End Sub

    ''' <summary>
    ''' Backs up the current company's file. The company is opened read-only, its file list is
    ''' collected, the company is closed, and pfrEMA_Respalda_Empresa copies the files and reports
    ''' the destination folder.
    ''' </summary>
    Private Sub cmdEMS_Respaldar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEMS_Respaldar.Click
        On Error GoTo L_ErrCargar

        If AP_EsEducacion And (String.IsNullOrEmpty(sVerificacion) Or sVerificacion.Length < 10) Then
            MsgBox("El usuario actual no ha sido validado", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        If grdEMS.Rows.Count < 1 Then Exit Sub

        Dim sMsg_ErrGrabar As String = "Error al respaldar el archivo de la empresa seleccionada"
        Dim iRowNum As Integer = grdEMS.CurrentRow.Index

        ' No backup is made while another company is loaded (AP_DBg_EMA non-empty). The handler
        ' returns without a message.
        If AP_DBg_EMA <> "" Then
            Exit Sub
        End If

        ' Path.Combine joins the catalog folder, "Empresas\" and the row's Carpeta. Unlike
        ' cmdEMS_Abrir, it never uses ManejoEsp or Ubicacion.
        Dim sWorkDir As String = System.IO.Path.Combine(AP_DB_Ubicacion, "Empresas\", CStr(grdEMS.Rows(iRowNum).Cells("Carpeta").Value))
        Dim sEMS_Archivo As String = System.IO.Path.Combine(sWorkDir, CStr(grdEMS.Rows(iRowNum).Cells("ArchEmp").Value))
        Dim sEmpresaNom As String = CStr(grdEMS.Rows(iRowNum).Cells("NomEmpresa").Value)
        Dim sEmpresaRFC As String = CStr(grdEMS.Rows(iRowNum).Cells("RFC").Value)
        Dim lEmpresaPeriodo As Int64 = CType(grdEMS.Rows(iRowNum).Cells("PeriodoAct").Value, Int64)
        '
        If Not My.Computer.FileSystem.FileExists(sEMS_Archivo) Then
            MsgBox("No se puede localizar el archivo de la empresa", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        ' A True result means the file could not be opened, so the backup stops.
        If pfrSEM_SoloAbrir(sEMS_Archivo) Then Exit Sub

        ' The array holds only ArchEmp at first. It is passed to pfrSEM_Archivos together with the
        ' period, and then to the backup call.
        Dim AryArchivos(0) As String
        AryArchivos(0) = CStr(grdEMS.Rows(iRowNum).Cells("ArchEmp").Value)
        Dim sMsg As String = ""
        If pfrSEM_Archivos(AryArchivos, True, lEmpresaPeriodo, sMsg) Then
            Exit Sub
        End If
        ' The company is closed before copying. This runs only when pfrSEM_Archivos returned
        ' False.
        pfrSEM_Cerrar()

        ' Filled by pfrEMA_Respalda_Empresa. A False result from that call is treated as success,
        ' as the comment below notes.
        Dim _carpetaDestino As String = ""
        ' éxito en el respaldo de archivos
        If Not pfrEMA_Respalda_Empresa(sWorkDir, AryArchivos, sEmpresaRFC, _carpetaDestino) Then
            ' The file count is the array's upper bound plus 1, so an array that still has only
            ' the single starting entry reports 1.
            MsgBox("Se respaldaron " & CStr(AryArchivos.GetUpperBound(0) + 1) & " archivos de la empresa " & sEmpresaNom &
                   " en la carpeta " & _carpetaDestino,
                   MsgBoxStyle.Information, Me.Text)

                Exit Sub
        End If
        Exit Sub
L_ErrCargar:
        ' mensaje de error en el respaldo
        MsgBox(sMsg_ErrGrabar & vbNewLine &
               "Error # " & CStr(Err.Number) & "; " & Err.Description,
              MsgBoxStyle.Critical, Me.Text)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Moves the current cell to the row above the selected one. It does nothing when the list is
    ''' empty or the first row is already selected.
    ''' </summary>
    Private Sub cmdMov_Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Anterior.Click
        If grdEMS.Rows.Count < 1 Then Exit Sub
        If grdEMS.Rows(0).Selected Then Exit Sub
        ' The scan starts at row 1 because the first row was handled above. Moving the current cell
        ' selects its row (CurrentRow is the row Abrir, Eliminar, Reparar and Respaldar use) and
        ' raises SelectionChanged, which updates the combo.
        For RowNum As Integer = 1 To grdEMS.Rows.Count - 1
            If grdEMS.Rows(RowNum).Selected Then
                grdEMS.CurrentCell = grdEMS.Rows(RowNum - 1).Cells("NomEmpresa")
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Setting CurrentCell to the first row's NomEmpresa selects that row and resyncs the combo
    ''' through SelectionChanged.
    ''' </summary>
    Private Sub cmdMov_Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Primero.Click
        If grdEMS.Rows.Count < 1 Then Exit Sub
        If grdEMS.Rows(0).Selected Then Exit Sub
        grdEMS.CurrentCell = grdEMS.Rows(0).Cells("NomEmpresa")
    End Sub

    ''' <summary>
    ''' Moves the current cell to the row below the selected one. The last row is excluded both by
    ''' the early exit and by the loop stopping at Count - 2.
    ''' </summary>
    Private Sub cmdMov_Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Siguiente.Click
        If grdEMS.Rows.Count < 1 Then Exit Sub
        If grdEMS.Rows(grdEMS.Rows.Count - 1).Selected Then Exit Sub
        For RowNum As Integer = 0 To grdEMS.Rows.Count - 2
            If grdEMS.Rows(RowNum).Selected Then
                grdEMS.CurrentCell = grdEMS.Rows(RowNum + 1).Cells("NomEmpresa")
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Always jumps to the last row. It has no "already selected" check, unlike the other three
    ''' buttons.
    ''' </summary>
    Private Sub cmdMov_Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMov_Ultimo.Click
        If grdEMS.Rows.Count < 1 Then Exit Sub
        grdEMS.CurrentCell = grdEMS.Rows(grdEMS.Rows.Count - 1).Cells("NomEmpresa")
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub cmdSalir2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Mono validates the child controls on Close and hands a failed validation in as a cancel. A
    ''' dialog its own code has already hidden still closes, so FormClosed re-enables the main window.
    ''' </summary>
    Private Sub frmEMS_Seleccion_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a hidden form overrides the cancel. When it is visible, a failed validation can
        ' still keep the form open.
        If Not Me.Visible Then e.Cancel = False
    End Sub

    ''' <summary>
    ''' Closes any company still loaded before the list is filled for the first time.
    ''' subCargarDatos(True) also loads the education combos.
    ''' </summary>
    Private Sub frmEMS_Seleccion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If AP_DBg_EMA <> "" Then pfrEMA_Cerrar(True, "-")

        subCargarDatos(True)

        Dim nAlto As Long = Me.Height
        Dim nAncho As Long = Me.Width

        If Me.WindowState = FormWindowState.Maximized Then
            ' A maximized form is shrunk to 95% and offset by 2.5% on each side, which centers it.
            ' For example, a height of 800 becomes 760 with Top = 20.
            Me.Height = CInt(nAlto * 0.95)
            Me.Width = CInt(nAncho * 0.95)
            Me.WindowState = FormWindowState.Normal
            Me.Top = CInt(nAlto * 0.025)
            Me.Left = CInt(nAncho * 0.025)
            ' Mono stacks the child controls at the first show only while the form is still maximized;
            ' after this change Panel1 (the company combo) would stay under Panel2, so they are
            ' stacked here.
            Me.OnVisibleChanged(EventArgs.Empty)
        End If

    End Sub

    ''' <summary>
    ''' Makes the grid fill Panel2, using grdEMS.Left as the margin on both sides and at the bottom.
    ''' For example, Panel2.Width = 600 with Left = 10 gives a width of 580.
    ''' </summary>
    Private Sub frmEMS_Seleccion_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        grdEMS.Width = Panel2.Width - grdEMS.Left * 2
        grdEMS.Height = Panel2.Height - grdEMS.Top - grdEMS.Left
        Return
    End Sub
    ''' <summary>
    ''' Double-clicking anywhere on the grid acts like the Open button, on the current row.
    ''' </summary>
    Private Sub grdEMS_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdEMS.DoubleClick
        cmdEMS_Abrir_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Pushes the current grid row to the combo and to IdEmpresa. The guard keeps
    ''' cbEMS_SelectedIndexChanged from selecting the row again.
    ''' </summary>
    Private Sub grdEMS_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdEMS.SelectionChanged
        If boEnProceso Then Exit Sub
        If cbEMS.Items.Count < 1 Then Exit Sub
        If grdEMS.SelectedRows.Count < 0 Then Exit Sub
        If grdEMS.CurrentRow Is Nothing Then Exit Sub

        boEnProceso = True
        If grdEMS.CurrentRow.Index >= 0 Then
            ' The id is read from the hidden IdEmp cell and pushed to the combo under the guard. The
            ' combo gets the cell's own value: Mono's SelectedValue compares by type, and an Int64
            ' against the table's Int32 finds nothing and moves the shared table back to row 1.
            IdEmpresa = CType(grdEMS.Rows(grdEMS.CurrentRow.Index).Cells("IdEmp").Value, Int64)
            cbEMS.SelectedValue = grdEMS.Rows(grdEMS.CurrentRow.Index).Cells("IdEmp").Value
        Else
            ' Without a valid current row, IdEmpresa is cleared and the combo shows no selection.
            IdEmpresa = 0
            cbEMS.SelectedIndex = -1
        End If
        boEnProceso = False

    End Sub

    ''' <summary>
    ''' Reloads the company list and restyles the grid. It returns False on success and True when an
    ''' error reaches the handler. When esInicio is True, it also loads the user type and the
    ''' subject and student combos. The flag stays raised for the whole body, so the bindings made
    ''' here trigger no handlers.
    ''' </summary>
    Private Function subCargarDatos(esInicio As Boolean) As Boolean
        On Error GoTo L_ErrCargar
        boEnProceso = True
        Dim boAdjuntarEmpresa As Boolean = True
        ' The attach button is shown and enabled only when the local-machine key exists and its
        ' Opc_AdjEM value is exactly "Si". A missing key or value hides the button.
        Dim clave = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", False)
        If clave Is Nothing Then
            cmdAdjuntar.Enabled = False
            cmdAdjuntar.Visible = False
        Else
            Dim sReciboPermitido As String = CStr(clave.GetValue("Opc_AdjEM"))
            If sReciboPermitido Is Nothing Then sReciboPermitido = ""
            cmdAdjuntar.Enabled = sReciboPermitido = "Si"
            cmdAdjuntar.Visible = sReciboPermitido = "Si"
        End If
        ' The key is opened read-only and closed once it has been read.
        If clave IsNot Nothing Then clave.Close()

        If AP_EsEducacion And esInicio Then
            Dim sMsg As String = ""
            ' Gives the user type and fills sVerificacion, which the import, recovery and backup
            ' checks depend on.
            tipoUsuario = pfrUS_TipoUsuario(IdUsuarioAct, sMsg, sVerificacion)
            cbEMS.Width = cbAlumno.Width

            Dim dtaMateria As New OleDbDataAdapter
            Dim dstMateria As New DataSet
            ' Both loaders write into the same adapter and DataSet, so the Materias and
            ' MateriasRegistro tables sit side by side in dstMateria. A True result stops the load
            ' and returns False, the same value a success returns.
            If pfrUS_MateriaDataSet(IdUsuarioAct, dtaMateria, dstMateria, AP_EsEducacion And tipoUsuario = 100, True) Then
                Return False
            End If
            cbMateria.DisplayMember = "Nombre"
            cbMateria.ValueMember = "IdMateria"
            cbMateria.DataSource = dstMateria.Tables("Materias")

            If pfrUS_AlumnosDataSet(IdUsuarioAct, dtaMateria, dstMateria, AP_EsEducacion And tipoUsuario = 100, True) Then
                Return False
            End If
            cbAlumno.DisplayMember = "NomUsuario"
            cbAlumno.ValueMember = "IdAlumno"
            cbAlumno.DataSource = dstMateria.Tables("MateriasRegistro")
            ' Both filters restart at 0. Setting SelectedValue to 0 happens under the guard, so it
            ' does not start the reload handlers.
            IdMateria = 0
            IdAlumno = 0
            cbAlumno.SelectedValue = IdAlumno
            cbMateria.SelectedValue = IdMateria


        End If
        ' The education combos and their labels are shown only in education mode, both on the
        ' first load and on every reload.
        lbAlumno.Visible = AP_EsEducacion
        cbAlumno.Visible = AP_EsEducacion
        lbMateria.Visible = AP_EsEducacion
        cbMateria.Visible = AP_EsEducacion

        Dim dtsEMS As New DataSet
        ' The returned set holds the Empresas table, already filtered by user type, student and
        ' subject.
        dtsEMS = pfrEMS_DataSet(False, tipoUsuario, IdAlumno, IdMateria)

        ' The grid stays hidden while it is rebound and restyled, and is shown again once the
        ' columns are set. It is created visible (Designer), so its handle already exists here:
        ' under Mono a handle created later rebinds and regenerates the columns unformatted.
        grdEMS.Visible = False
        grdEMS.DataSource = dtsEMS.Tables("Empresas")
        ' The combo is bound to the same table as the grid. Index-based lookups such as
        ' cbEMS_Validating and the initial selection below depend on that.
        cbEMS.DataSource = dtsEMS.Tables("Empresas")
        cbEMS.DisplayMember = "NomEmpresa"
        cbEMS.ValueMember = "IdEmp"

        ' Cells with no value show "-". The flags keep the grid read-only, one full row selected
        ' at a time, and fixed in row height.
        grdEMS.DefaultCellStyle.NullValue = "-"
        grdEMS.AllowUserToAddRows = False
        grdEMS.AllowUserToDeleteRows = False
        grdEMS.AllowUserToOrderColumns = True
        grdEMS.ReadOnly = True
        grdEMS.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        grdEMS.MultiSelect = False
        grdEMS.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        grdEMS.AllowUserToResizeColumns = True
        grdEMS.AllowUserToResizeRows = False
        grdEMS.RowHeadersDefaultCellStyle.SelectionBackColor = Drawing.Color.Empty
        grdEMS.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEMS.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdEMS.RowsDefaultCellStyle.BackColor = Color.LightCyan
        grdEMS.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke



        grdEMS.Visible = False
        ' Columns are matched by name. Columns that are not listed keep their generated width and
        ' header. Every column is set to not sortable, so the row order stays the same as the
        ' combo's.
        For iCol As Integer = 0 To grdEMS.ColumnCount - 1
            Select Case grdEMS.Columns(iCol).Name
                Case "IdEmp", "Ubicacion", "GUID_EMS"            ' No visibles
                    grdEMS.Columns(iCol).Visible = False
                Case "EmpSelect", "Estado", "ManejoEsp"          ' Estas columnas son de servicio
                    grdEMS.Columns(iCol).Width = grdEMS.Columns(iCol).MinimumWidth
                    grdEMS.Columns(iCol).Visible = False
                Case "Materia"
                    grdEMS.Columns(iCol).Width = 280

                Case "Alumno"
                    ' For user types above 100, the student column shrinks to its minimum width.
                    grdEMS.Columns(iCol).Width = If(tipoUsuario > 100, grdEMS.Columns(iCol).MinimumWidth, 250)


                Case "NomEmpresa"
                    ' With any user type above 0, the name column is narrower to leave room for
                    ' the subject and student columns.
                    grdEMS.Columns(iCol).Width = If(tipoUsuario > 0, 370, 500)
                    grdEMS.Columns(iCol).HeaderText = "Empresa"
                Case "RFC"
                    grdEMS.Columns(iCol).Width = 150
                    grdEMS.Columns(iCol).HeaderText = "RFC"
                Case "FechaAlta"
                    grdEMS.Columns(iCol).Width = 70
                    grdEMS.Columns(iCol).HeaderText = "Alta"
                    grdEMS.Columns(iCol).DefaultCellStyle.Format = "dd/MM/yyyy"
                    grdEMS.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "PeriodoAct"
                    grdEMS.Columns(iCol).Width = 70
                    grdEMS.Columns(iCol).HeaderText = "Ejercicio"
                    grdEMS.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "ArchEmp"
                    grdEMS.Columns(iCol).Width = 150
                    grdEMS.Columns(iCol).HeaderText = "Archivo"
                Case "Carpeta"
                    grdEMS.Columns(iCol).Width = 150
                    grdEMS.Columns(iCol).HeaderText = "Carpeta"
                Case "EnUso"
                    grdEMS.Columns(iCol).Width = 70
                    grdEMS.Columns(iCol).HeaderText = "En Uso"
                Case "CantCuentas"
                    grdEMS.Columns(iCol).Width = 90
                    grdEMS.Columns(iCol).HeaderText = "Cuentas"
                    grdEMS.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case "CantPolizas"
                    grdEMS.Columns(iCol).Width = 100
                    grdEMS.Columns(iCol).HeaderText = "Pólizas"
                    grdEMS.Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End Select
            grdEMS.Columns(iCol).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        grdEMS.Visible = True

        boEnProceso = True
        ' After a reload, the first company is selected in the combo, and the grid row with the
        ' same IdEmp is selected directly because the guard blocks the usual sync.
        Dim RowCount As Integer = grdEMS.Rows.Count
        If RowCount > 0 Then
            cbEMS.SelectedIndex = 0
            IdEmpresa = CType(cbEMS.SelectedValue, Int64)
            For RowNum As Integer = 0 To grdEMS.Rows.Count - 1
                If grdEMS.Rows(RowNum).Cells("IdEmp").Value = IdEmpresa Then
                    grdEMS.Rows(RowNum).Selected = True
                    Exit For
                End If
            Next
            grdEMS.Select()
        Else
            ' An empty list disables the navigation buttons. Open, delete and backup follow the
            ' row count on every reload.
            cmdMov_Anterior.Enabled = False
            cmdMov_Primero.Enabled = False
            cmdMov_Siguiente.Enabled = False
            cmdMov_Ultimo.Enabled = False
        End If
        cmdEMS_Abrir.Enabled = (RowCount > 0)
        cmdEMS_Elim.Enabled = (RowCount > 0)
        cmdEMS_Respaldar.Enabled = (RowCount > 0)
        boEnProceso = False

        Return False
' VB error 91 (object variable not set) is dropped silently. Any other error is shown. Either way
' the guard is cleared, the grid is made visible again, and True tells the caller that the load
' failed.
L_ErrCargar:
        If Err.Number <> 91 Then MsgBox("Error al cargar los datos de las empresas" & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        boEnProceso = False
        grdEMS.Visible = True
        Return True
    End Function

End Class

' Imports a chart of accounts from another accounting system or from a text or Excel file. The
' user picks a source in cbTipoImp1 and a format in cbTipoImp2, then chooses a file or folder, and
' a modXML reader fills aCuentas. On load, subCtrIni restores the last choice saved under "IMP_CC"
' and subCargarFormatos refills the format list, while boEnProceso keeps the selection handlers
' quiet. cmdImportar_Click checks the account format read from the file against modDef.AP_CCF_Txt,
' saves the choice and opens frmIMP_CatCtas modally. subCuentas hands the loaded rows to other
' code.
Imports System.ComponentModel

Public Class frmIMP_CatCuentas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set in Load when subCtrIni reports an error, so the next VisibleChanged closes the form.
    ''' </summary>
    Private boCerrar As Boolean

    ''' <summary>
    ''' True while subCtrIni fills the combo boxes, so the SelectedIndexChanged and Validating
    ''' handlers ignore those programmatic changes.
    ''' </summary>
    Private boEnProceso As Boolean
    ''' <summary>
    ''' Rows filled by the modXML readers, with fields separated by "||". It starts empty, so Length
    ''' stays 0 when no reader adds rows.
    ''' </summary>
    Private aCuentas() As String = {}

    ''' <summary>
    ''' Finds the matching label by replacing the first two characters of the control name with
    ''' "lb", so cbTipoImp1 gives lbTipoImp1 and txImpChr gives lbImpChr. The label must sit in the
    ''' same parent, or oLb is Nothing. A text box also passes itself and True.
    ''' </summary>
    Private Sub cbTipoImp1_GotFocus(sender As Object, e As EventArgs) Handles cbTipoImp1.GotFocus, cbTipoImp2.GotFocus, txImpChr.GotFocus
        Dim oObj As Control = sender

        Dim sNamObj As String = oObj.Name
        sNamObj = "lb" & Mid(sNamObj, 3)

        Dim oLb As Label = oObj.Parent.Controls(sNamObj)

        If TypeOf oObj Is TextBox Then
            Call modACE_Comun.pfcTx_Foco(oLb, "Az2", True, oObj)
        Else
            Call modACE_Comun.pfcTx_Foco(oLb, "Az2")
        End If
    End Sub

    ''' <summary>
    ''' Only Enter (key code 13) is handled here; every other key passes through untouched.
    ''' </summary>
    Private Sub cbTipoImp1_KeyDown(sender As Object, e As KeyEventArgs) Handles cbTipoImp1.KeyDown, cbTipoImp2.KeyDown, txImpChr.KeyDown
        If e.KeyCode <> 13 Then Exit Sub

        ' The key is already Enter at this point, so boShift is true only when Shift alone is
        ' held, and then focus moves backwards.
        Dim boShift As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) And (e.Modifiers = Keys.Shift)
        If TypeOf sender Is ComboBox Then
            Me.SelectNextControl(CType(Me.ActiveControl, ComboBox), Not boShift, True, True, True)
        ElseIf TypeOf sender Is DateTimePicker Then
            Me.SelectNextControl(CType(Me.ActiveControl, DateTimePicker), Not boShift, True, True, True)
        ElseIf TypeOf sender Is TextBox Then
            Me.SelectNextControl(CType(Me.ActiveControl, TextBox), Not boShift, True, True, True)
        End If

        ' Both flags stop the Enter keystroke from going any further once focus has moved.
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Mirrors the GotFocus handler, using "Neg" and False when focus leaves.
    ''' </summary>
    Private Sub cbTipoImp1_LostFocus(sender As Object, e As EventArgs) Handles cbTipoImp1.LostFocus, cbTipoImp2.LostFocus, txImpChr.LostFocus
        Dim oObj As Control = sender

        Dim sNamObj As String = oObj.Name
        sNamObj = "lb" & Mid(sNamObj, 3)

        Dim oLb As Label = oObj.Parent.Controls(sNamObj)

        If TypeOf oObj Is TextBox Then
            Call modACE_Comun.pfcTx_Foco(oLb, "Neg", False, oObj)
        Else
            Call modACE_Comun.pfcTx_Foco(oLb, "Neg")
        End If
    End Sub

    ''' <summary>
    ''' A new source rebuilds the format list with item 0 selected. A new format only updates the
    ''' visibility of the delimiter box.
    ''' </summary>
    Private Sub cbTipoImp1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTipoImp1.SelectedIndexChanged, cbTipoImp2.SelectedIndexChanged
        If boEnProceso Then Exit Sub

        If sender.Name = cbTipoImp1.Name Then
            Call subCargarFormatos(0)
        Else
            Call subVerificarCampos()
        End If
    End Sub

    ''' <summary>
    ''' Runs only when the typed text has no selected item. An exact, case-insensitive match is
    ''' selected for the user; otherwise the error is shown and Cancel keeps focus in the box.
    ''' </summary>
    Private Sub cbTipoImp1_Validating(sender As Object, e As CancelEventArgs) Handles cbTipoImp1.Validating, cbTipoImp2.Validating
        If boEnProceso Then Exit Sub

        Dim oCb As ComboBox = sender
        If oCb.SelectedIndex >= 0 Then Exit Sub

        Dim sNo As String = oCb.Text
        Dim iNo As Integer = oCb.FindStringExact(sNo)
        If iNo >= 0 Then
            oCb.SelectedItem = oCb.Items(iNo)
        Else
            MsgBox("No se puede localizar el tipo de importación: " & sNo, MsgBoxStyle.Critical, Me.Text)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The first Select builds the dialog filter and picks the dialog type; the second passes
    ''' sArchivo to the reader. A reader that returns True ends the handler without loading or
    ''' closing the form.
    ''' </summary>
    Private Sub cmdImportar_Click(sender As Object, e As EventArgs) Handles cmdImportar.Click
        Try

            ' Default filter for any pair not overridden below. For example, COI with "Versión
            ' 5.00" gives "Archivos de COI|*.txt".
            Dim sFiltro As String = "Archivos de " & cbTipoImp1.Text & "|*.txt"
            Dim sExt As String = "txt"

            Dim esCarpeta As Boolean = False
            Dim esGuardar As Boolean = False

            Dim boSale As Boolean = False
            Select Case cbTipoImp1.SelectedIndex
                Case 0 'ZenroRel
                    If cbTipoImp2.SelectedIndex = 0 Then 'Excel
                        sFiltro = "Archivos de " & cbTipoImp2.Text & "|*.xl*"
                    ElseIf cbTipoImp2.SelectedIndex = 1 Then 'Texto
                        sFiltro = "Archivos de " & cbTipoImp2.Text & "|*.txt"
                    End If
                Case 1 'Contpaq
                    If cbTipoImp2.SelectedIndex = 0 Then 'Excel
                        sFiltro = "Archivos de " & cbTipoImp2.Text & "|*.xl*"
                    End If
                Case 2 'COI
                    If cbTipoImp2.SelectedIndex = 1 Or cbTipoImp2.SelectedIndex = 2 Then 'Texto
                        sFiltro = cbTipoImp2.Text & "|*.txt;*.a01"
                    End If
                Case 3 'Texto
                    ' The text sample format writes a new file, so it gets a save dialog instead
                    ' of an open dialog.
                    esGuardar = (cbTipoImp2.SelectedIndex = 1)
                Case 4 'Excel
                    ' Sample Excel formats (3 and 4) show no dialog, so sArchivo stays empty.
                    If cbTipoImp2.SelectedIndex = 3 Or cbTipoImp2.SelectedIndex = 4 Then 'Es ejemplo
                        sFiltro = ""
                        esCarpeta = False
                    Else
                        sFiltro = cbTipoImp2.Text & "|*.xl*"
                        sExt = "xl*"
                    End If
                Case 5 'Otros programas
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0 'Softland
                            sFiltro = "Archivos de " & cbTipoImp2.Text & "|*.txt"
                        Case 1 'PeachTree
                            sFiltro = cbTipoImp2.Text & "|*.xl*"
                            sExt = "xl*"
                        ' ContaPlus and Contable Facil ask for a folder. The folder description
                        ' reuses sFiltro as its text.
                        Case 10 'ContaPlus
                            sFiltro = "Carpeta con los Archivos del Programa " & Chr(34) & "ContaPlus" & Chr(34)
                            esCarpeta = True
                        Case 11 'ContaW
                            sFiltro = cbTipoImp2.Text & "|*.txt;*.dat"
                        Case 12 'Contable Facil
                            sFiltro = "Carpeta con los Archivos del Programa " & Chr(34) & "Contable FACIL (DOS)" & Chr(34)
                            esCarpeta = True
                    End Select
            End Select

            Dim sArchivo As String = ""
            If esCarpeta Then
                Dim oObjBA As New FolderBrowserDialog
                oObjBA.Description = sFiltro
                If oObjBA.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

                sArchivo = oObjBA.SelectedPath

                ' The chosen path goes through pfwPath_DirVerif before the existence check.
                Call modACE_Comun.pfwPath_DirVerif(sArchivo)
                If Not My.Computer.FileSystem.DirectoryExists(sArchivo) Then
                    MsgBox("No se puede localizar la carpeta: " & sArchivo, MsgBoxStyle.Critical, Me.Text)
                    Exit Sub
                End If
            Else
                ' An empty filter means no dialog is shown, so sArchivo stays "".
                If sFiltro <> "" Then
                    Dim oObjBA As Object

                    If esGuardar Then
                        oObjBA = New SaveFileDialog
                    Else
                        oObjBA = New OpenFileDialog
                    End If

                    With oObjBA
                        .Title = Me.Name
                        .DefaultExt = sExt
                        .Filter = sFiltro
                        .FileName = ""
                        ' The open dialog requires an existing file; the save dialog does not.
                        .CheckFileExists = Not esGuardar
                        .CheckPathExists = True
                        Dim sUbic As String = ""
                        ' The same "Ubic_ImpCatCtas" key is read here, with False, to get the
                        ' starting folder. It is written after the dialog, with True, using the
                        ' chosen file's folder.
                        Call modContadorExpress100.pfaUbic("Ubic_ImpCatCtas", sUbic, False)
                        .InitialDirectory() = sUbic

                        If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
                        sArchivo = .FileName

                        If esGuardar Then
                            ' An existing sample file is deleted first. If it is still there
                            ' afterwards, the import stops rather than overwrite it.
                            If My.Computer.FileSystem.FileExists(sArchivo) Then Call modACE_Comun.pfw_Archivo_Eliminar(sArchivo)
                            If My.Computer.FileSystem.FileExists(sArchivo) Then
                                MsgBox("El archivo ya existe" & vbNewLine & "Archivo: " & sArchivo, MsgBoxStyle.Critical, "Ejemplo catálogo de cuentas")
                                Exit Sub
                            End If
                        Else
                            If Not My.Computer.FileSystem.FileExists(sArchivo) Then
                                MsgBox("El archivo con los datos del catálogo de cuentas no existe" & vbNewLine & "Archivo: " & sArchivo, MsgBoxStyle.Critical, "Cargar catálogo de cuentas")
                                Exit Sub
                            End If
                        End If

                        sUbic = modACE_Comun.pfwPath_Dir(sArchivo)
                        Call modContadorExpress100.pfaUbic("Ubic_ImpCatCtas", sUbic, True)
                    End With
                End If
            End If

            frmAP_Menu.ts1.Text = "Importando datos de " & cbTipoImp1.Text & ". " & cbTipoImp2.Text

            ' Filled by the readers with the account format found in the file, where 0 marks digit
            ' positions.
            Dim sFormato As String = ""
            Select Case cbTipoImp1.SelectedIndex
                Case 0 'ZenroRel
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0 'Excel
                            If modXML.pfrIMP_Excel_CatCta(sArchivo, aCuentas, True, sFormato) Then Exit Sub
                        Case 1 'Texto
                            If modXML.pfrIMP_TXT_CatCta(sArchivo, aCuentas, "|", sFormato) Then Exit Sub
                    End Select
                Case 1 'Contpaq
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0 'Excel
                            If modXML.pfrIMP_Contpaqi_Excel_CatCta(sArchivo, aCuentas, sFormato) Then Exit Sub
                        Case 1 'Windows
                            If modXML.pfrIMP_ContpaqW_CatCta(sArchivo, aCuentas, sFormato) Then Exit Sub
                        Case 2 'DOS
                            If modXML.pfrIMP_ContpaqDOS_CatCta(sArchivo, aCuentas, sFormato) Then Exit Sub
                    End Select
                Case 2 'COI
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0 'v5.00
                            If modXML.pfrIMP_COI_v500_CatCta(sArchivo, aCuentas, sFormato) Then Exit Sub
                        Case 1 'ASCII
                            If modXML.pfrIMP_COI_ASCII_CatCta(sArchivo, aCuentas, sFormato) Then Exit Sub
                        Case 2 'ASCII delimitado
                            If modXML.pfrIMP_COI_ASCII_Delim_CatCta(sArchivo, aCuentas, sFormato) Then Exit Sub
                    End Select
                Case 3 'Texto
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0 'Texto
                            ' The user's delimiter from txImpChr is used here; subCtrIni sets it
                            ' to "," by default.
                            If modXML.pfrIMP_TXT_CatCta(sArchivo, aCuentas, Me.txImpChr.Text, sFormato) Then Exit Sub
                        Case 1 'Ejemplo
                            ' Sample outputs only write their file and return, so the form stays
                            ' open and nothing is loaded.
                            Call modXML.pfrIMP_TXT_CatCta_Ej(sArchivo, Me.txImpChr.Text)
                            Exit Sub
                    End Select
                Case 4 'Excel
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0 'Formato Contpaq
                            If modXML.pfrIMP_Contpaqi_Excel_CatCta(sArchivo, aCuentas, sFormato) Then Exit Sub
                        Case 1 'Archivo Excel con Encabezado
                            If modXML.pfrIMP_Excel_CatCta(sArchivo, aCuentas, True, sFormato) Then Exit Sub
                        Case 2 'Archivo Excel sin Encabezado
                            If modXML.pfrIMP_Excel_CatCta(sArchivo, aCuentas, False, sFormato) Then Exit Sub
                        Case 3 'Formato con Encabezados
                            Call modXML.pfrIMP_Excel_CatCta_Ej(True)
                            Exit Sub
                        Case 4 'Formato sin Encabezados
                            Call modXML.pfrIMP_Excel_CatCta_Ej(False)
                            Exit Sub
                    End Select
                Case 5 'Otros programas
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0 'Softland
                            If modXML.pfrIMP_Softland_TXT_CatCta(sArchivo, aCuentas, sFormato) Then Exit Sub
                        Case 1 'Peachtree
                            If modXML.pfrIMP_PeachTree_CatCta(sArchivo, aCuentas, True, sFormato) Then Exit Sub
                        Case 10 'ContaPlus
                        Case 11 'ContaW
                        Case 12 'Contable Facil
                    End Select
            End Select

            If aCuentas.Length > 0 Then
                frmAP_Menu.ts2.Text = "Cargando cuentas (" & aCuentas.Length & ")"

                ' Removing every 0 shows whether the file carried a real format. For example, ""
                ' or "0000" leaves nothing, so the rows are adapted to the current catalog format
                ' instead.
                sFiltro = Replace(sFormato, "0", "", 1, -1, CompareMethod.Text)
                If sFiltro Is Nothing OrElse sFiltro = "" Then
                    sFormato = modDef.AP_CCF_Txt
                    sFiltro = modDef.AP_CC_Formato

                    For X As Integer = 0 To aCuentas.GetUpperBound(0)
                        frmAP_Menu.ts2.Text = "Cargando cuentas (" & X + 1 & " / " & aCuentas.Length & ")"
                        ' Fields 0 and 2 of each row are passed through pfrEMA_CCF and then joined
                        ' back with "||". If boSale comes back true, the whole import stops.
                        Dim aDatos() As String = Split(aCuentas(X), "||")

                        aDatos(0) = modEMA.pfrEMA_CCF(aDatos(0), True, True, True, boSale)
                        If boSale Then Exit Sub

                        aDatos(2) = modEMA.pfrEMA_CCF(aDatos(2), True, True, True, boSale)
                        If boSale Then Exit Sub

                        aCuentas(X) = Join(aDatos, "||")
                    Next
                End If

                ' The format is turned into the catalog notation for comparison, so "0000-00"
                ' becomes "XXXX-XX".
                sFormato = Replace(sFormato, "0", "X", 1, -1, CompareMethod.Text)

                ' A mismatch blocks the load only when the catalog already has a format and that
                ' format is not "Formato Libre".
                If modDef.AP_CCF_Txt <> sFormato And modDef.AP_CCF_Txt <> "" And modDef.AP_CCF_Txt <> "Formato Libre" Then
                    MsgBox("No fue posible cargar datos de cuentas desde el archivo seleccionado debido a que los formato de cuenta no coinciden" & vbNewLine &
                           "Formato actual del catálogo de cuentas: " & modDef.AP_CCF_Txt & vbNewLine &
                           "Formato del archivo de importacion: " & sFormato, MsgBoxStyle.Critical, Me.Text)
                Else
                    ' Saves the choice as "source-format", for example "4-1", which subCtrIni
                    ' reads back on the next open.
                    Call modEMA.pfrEM_Config_Guardar("IMP_CC", cbTipoImp1.SelectedIndex.ToString("0") & "-" & cbTipoImp2.SelectedIndex.ToString("0"))
                    frmIMP_CatCtas.ShowDialog(frmAP_Menu)
                End If
            Else
                MsgBox("No fue posible cargar datos de cuentas desde el archivo seleccionado", MsgBoxStyle.Critical, Me.Text)
            End If

            ' Reached after the catalog dialog, after a format mismatch or after the empty-result
            ' message, so the form closes in each of these cases.
            Me.Close()

        Catch ex As Exception
            ' Any exception from the dialogs or readers ends here, and the form stays open.
            MsgBox("Error al cargar el archivo del catálogo de cuentas" & vbNewLine &
                   ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unchecks the menu item that Load checked, so it reflects whether the form is open.
    ''' </summary>
    Private Sub frmIMP_CatCuentas_Close(sender As Object, e As EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_IMP_CatCuentas.Checked = False
    End Sub

    ''' <summary>
    ''' A failed setup sets boCerrar instead of closing the form here, and the menu item is left
    ''' unchecked.
    ''' </summary>
    Private Sub frmIMP_CatCuentas_Load(sender As Object, e As EventArgs) Handles Me.Load
        boCerrar = False

        If subCtrIni() Then
            boCerrar = True
            Exit Sub
        End If

        frmAP_Menu.tsmi_IMP_CatCuentas.Checked = True
    End Sub

    Private Sub frmIMP_CatCuentas_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If boCerrar Then Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when the error handler ran. On the normal path the function value is never
    ''' assigned, so it returns False.
    ''' </summary>
    Private Function subCtrIni() As Boolean
        On Error GoTo ErrorHandler
        boEnProceso = True

        cbTipoImp1.Items.Clear()
        cbTipoImp1.Items.Insert(0, "ZenroRel")
        cbTipoImp1.Items.Insert(1, "Contpaq")
        cbTipoImp1.Items.Insert(2, "COI")
        cbTipoImp1.Items.Insert(3, "Archivo de Texto")
        cbTipoImp1.Items.Insert(4, "Archivo en Excel")
        cbTipoImp1.Items.Insert(5, "Otros Programas")

        Me.txImpChr.Text = ","

        ' The saved value has the form "source-format". For example, "2-1" selects COI with
        ' "Archivo ASCII". A missing or non-numeric part leaves 0.
        Dim sConf As String = modEMA.pfrEM_Config("IMP_CC")

        Dim iRe As Integer = 0
        Dim iTi As Integer = 0
        Dim aRes() As String
        If sConf <> "" Then
            aRes = Split(sConf, "-", , CompareMethod.Text)
            If IsNumeric(aRes(0)) Then
                iRe = Convert.ToInt16(aRes(0))
                If aRes.Length > 1 Then
                    If IsNumeric(aRes(1)) Then
                        iTi = Convert.ToInt16(aRes(1))
                    End If
                End If
            End If
        End If

        ' An out-of-range saved source makes Items(iRe) fail; the handler then reports it and the
        ' function returns True, which closes the form.
        cbTipoImp1.SelectedItem = cbTipoImp1.Items(iRe)
        ' Because boEnProceso is True, the selection above does not trigger subCargarFormatos, so
        ' it is called here with the saved format index.
        Call subCargarFormatos(iTi)

        boEnProceso = False

        Return subCtrIni

ErrorHandler:
        MsgBox("Error al configurar la pantalla : " & Me.Text & vbNewLine &
               "Error # " & Err.Number & "; " & Err.Description,
               MsgBoxStyle.Critical, Me.Text)

        subCtrIni = True
        ' Resume Next continues the remaining setup after the error, so boEnProceso is still
        ' reset.
        Resume Next
    End Function

    ''' <summary>
    ''' Rebuilds the format list for the selected source and selects iTipo2, falling back to item 0
    ''' when the index is too large. For example, a saved 4 with Contpaq (three items) selects item
    ''' 0.
    ''' </summary>
    Private Sub subCargarFormatos(iTipo2 As Integer)
        On Error GoTo ErrorHandler

        cbTipoImp2.Items.Clear()
        Select Case cbTipoImp1.SelectedIndex
            Case 0 'ZenroRel
                cbTipoImp2.Items.Insert(0, "ZenroRel Excel")
                cbTipoImp2.Items.Insert(1, "ZenroRel Texto")
            Case 1 'Contpaq
                cbTipoImp2.Items.Insert(0, "Contpaqi Excel")
                cbTipoImp2.Items.Insert(1, "Versión Windows")
                cbTipoImp2.Items.Insert(2, "Versión DOS")
            Case 2 'COI
                cbTipoImp2.Items.Insert(0, "Versión 5.00")
                cbTipoImp2.Items.Insert(1, "Archivo ASCII")
                cbTipoImp2.Items.Insert(2, "Archivo ASCII delimitado")
            Case 3 'Texto
                cbTipoImp2.Items.Insert(0, "Archivo delimitado por caracter especial")
                cbTipoImp2.Items.Insert(1, "Ejempo de Archivo Delimitado")
            Case 4 'Excel
                cbTipoImp2.Items.Insert(0, "Contpaqi Excel")
                cbTipoImp2.Items.Insert(1, "Archivo con Encabezados")
                cbTipoImp2.Items.Insert(2, "Archivo sin Encabezados")
                cbTipoImp2.Items.Insert(3, "Ejemplo con Encabezados")
                cbTipoImp2.Items.Insert(4, "Ejemplo sin Encabezados")
            Case 5 'Otros programas
                cbTipoImp2.Items.Insert(0, "Archivo de contabilidad Softland")
                cbTipoImp2.Items.Insert(1, "Archivo de contabilidad Peachtree Accounting")
        End Select

        If cbTipoImp2.Items.Count > 0 Then
            If cbTipoImp2.Items.Count > iTipo2 Then
                cbTipoImp2.SelectedItem = cbTipoImp2.Items(iTipo2)
            Else
                cbTipoImp2.SelectedItem = cbTipoImp2.Items(0)
            End If
        End If

        ' Called directly because the selection above may not reach subVerificarCampos while
        ' boEnProceso is True.
        Call subVerificarCampos()
        Exit Sub

ErrorHandler:
        MsgBox("Error la cargar los formatos de importación." & vbNewLine &
               "Error # " & Err.Number & "; " & Err.Description,
                MsgBoxStyle.Critical, Me.Text)

        ' After an error, the method carries on with the next statement instead of stopping.
        Resume Next
    End Sub

    ''' <summary>
    ''' The delimiter label and text box are shown only for "Archivo de Texto" (index 3).
    ''' </summary>
    Private Sub subVerificarCampos()
        lbImpChr.Visible = (cbTipoImp1.SelectedIndex = 3)
        txImpChr.Visible = (cbTipoImp1.SelectedIndex = 3)

    End Sub

    ''' <summary>
    ''' Assigns the array reference itself, so the caller and this form share the same rows.
    ''' </summary>
    Public Sub subCuentas(ByRef aCtas() As String)
        On Error Resume Next
        aCtas = aCuentas

    End Sub

End Class

' Lets the user pick an import source in two linked combo boxes, choose a file or folder for it,
' and hand it to a loader that fills this form's account array and period date. Load runs
' subCtrIni, which fills the first list and, through subCargarFormatos, the second list and the
' visible fields. boEnProceso is set during that setup so the selection and validation handlers
' ignore the changes it causes. cmdImportar_Click serves both the import and export buttons: it
' builds the dialog from the two selected indexes, runs the matching routine, and opens the data
' form when accounts were loaded. subCuentas lets other code read back the accounts and the
' period.
Option Strict Off
Option Explicit On 


Public Class frmIMP_Balanza
    ''' <summary>
    ''' Set when setup fails during Load; VisibleChanged checks it and closes the form once it is
    ''' shown.
    ''' </summary>
    Dim boCerrar As Boolean
    ''' <summary>
    ''' True while subCtrIni rebuilds the lists; the SelectedIndexChanged and Validating handlers
    ''' return at once while it is set.
    ''' </summary>
    Dim boEnProceso As Boolean

    ''' <summary>
    ''' Passed to the import routines and checked afterwards: if it is still empty after an import,
    ''' nothing was loaded. subCuentas hands it out.
    ''' </summary>
    Dim aCuentas() As String = New String() {}
    ''' <summary>
    ''' Period date passed to the import routines along with aCuentas and returned by subCuentas.
    ''' </summary>
    Dim fPeriodo As Date

    ''' <summary>
    ''' Shared by the text box and both combo boxes. The label is found by replacing the control
    ''' name's two-character prefix with "lb", e.g. cbTipoImp1 gives lbTipoImp1 and txImpChr gives
    ''' lbImpChr. Only a text box is also passed to pfcTx_Foco as the control itself.
    ''' </summary>
    Private Sub cbTipoImp1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txImpChr.GotFocus, cbTipoImp1.GotFocus, cbTipoImp2.GotFocus
        'Rutina que controla la actividad de la rejilla al recibir el foco
        Dim oObj As Control = sender

        Dim sNamObj As String = oObj.Name
        sNamObj = "lb" & Mid(sNamObj, 3)
        ' The matching label has to be in the same container as the control, because it is looked
        ' up in the parent's Controls collection.
        Dim oLb As Label = oObj.Parent.Controls.Item(sNamObj)
        If TypeOf oObj Is TextBox Then
            pfcTx_Foco(oLb, "Az2", True, oObj, False, Nothing, 0, 0) 'Texto en Azul Fuerte
        Else
            pfcTx_Foco(oLb, "Az2", False, Nothing, False, Nothing, 0, 0) 'Texto en Azul Fuerte
        End If
    End Sub

    Private Sub cbTipoImp1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txImpChr.KeyDown, cbTipoImp1.KeyDown, cbTipoImp2.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Shift+Enter moves focus backward, because the forward argument below is Not boShift.
            Dim boShift As Boolean = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift

            If TypeOf sender Is ComboBox Then
                ' Moves only among tab-stop controls, including nested ones, and wraps around at
                ' either end of the form.
                Me.SelectNextControl(CType(Me.ActiveControl, ComboBox), (Not boShift), True, True, True)
            ElseIf TypeOf sender Is DateTimePicker Then
                Me.SelectNextControl(CType(Me.ActiveControl, DateTimePicker), (Not boShift), True, True, True)
            ElseIf TypeOf sender Is TextBox Then
                Me.SelectNextControl(CType(Me.ActiveControl, TextBox), (Not boShift), True, True, True)
            End If

            ' Swallowing the key makes Enter act only as a move to another field, so the control
            ' never receives it.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the GotFocus handler: the label goes back to "Neg" and the highlight flag is False.
    ''' </summary>
    Private Sub cbTipoImp1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txImpChr.LostFocus, cbTipoImp1.LostFocus, cbTipoImp2.LostFocus
        'Rutina que controla la actividad de la rejilla al perder el foco
        Dim oObj As Control = sender

        Dim sNamObj As String = oObj.Name
        sNamObj = "lb" & Mid(sNamObj, 3)
        Dim oLb As Label = oObj.Parent.Controls.Item(sNamObj)
        If TypeOf oObj Is TextBox Then
            pfcTx_Foco(oLb, "Neg", False, oObj, False, Nothing, 0, 0) 'Texto en Negro
        Else
            pfcTx_Foco(oLb, "Neg", False, Nothing, False, Nothing, 0, 0) 'Texto en Negro

        End If
    End Sub

    Private Sub cbTipoImp1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTipoImp1.SelectedIndexChanged, cbTipoImp2.SelectedIndexChanged

        If boEnProceso Then Exit Sub

        ' A change in the first list rebuilds the second list. A change in the second list only
        ' updates which fields and buttons are shown.
        If sender.Name = cbTipoImp1.Name Then
            subCargarFormatos()
        Else
            subVerificarCampos()
        End If
    End Sub

    Private Sub cbTipoImp1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cbTipoImp1.Validating, cbTipoImp2.Validating
        If boEnProceso Then Exit Sub

        Dim cbSender As ComboBox = sender
        ' Only typed text that does not match a selected item needs checking.
        If cbSender.SelectedIndex >= 0 Then Exit Sub
        'SI NO TIENE NINGUN ITEM SELECCIONADO
        'Obtiene el texto de la entrada del usario
        Dim sTexto As String = cbSender.Text
        ' FindStringExact ignores case, so typing an item's text in a different case still selects
        ' that item.
        Dim iRespuesta As Integer = cbSender.FindStringExact(sTexto)
        If iRespuesta >= 0 Then
            'Se encontro el item en busqueda exacta
            cbSender.SelectedItem = cbSender.Items(iRespuesta)
            Exit Sub
        Else
            MsgBox("No se puede localizar el tipo de importación: " & sTexto, vbCritical, Me.Text)
            ' Cancelling keeps focus on the combo box until a listed value is typed or chosen.
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Both buttons run this handler. subVerificarCampos decides which one is visible, and the same
    ''' index pair decides here whether a save dialog is used.
    ''' </summary>
    Private Sub cmdImportar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExportar.Click, cmdImportar.Click
        'CARGAR LA BALANZA DE COMPROBACION
        Try
            ' Default filter for text files, e.g. "Archivos de Archivo de Texto|*.txt". The cases
            ' below override it.
            Dim sFiltro As String = "Archivos de " & cbTipoImp1.Text & "|*.txt"
            Dim sDefExt As String = "txt"
            Dim boFolder As Boolean = False
            Dim boGuardar As Boolean = False

            Select Case cbTipoImp1.SelectedIndex
                Case 0 'Contpaq
                    If cbTipoImp2.SelectedIndex = 0 Then
                        sFiltro = "Archivos de " & cbTipoImp2.Text & "|*.xl*"
                    End If
                Case 1 'Archivo de Texto
                    ' Under text files, second-level index 1 is the sample export, so a save
                    ' dialog is used instead of an open dialog.
                    boGuardar = (cbTipoImp2.SelectedIndex = 1)
                Case 2 'Archivo en Excel
                    If cbTipoImp2.SelectedIndex = 2 Or cbTipoImp2.SelectedIndex = 3 Then
                        ' The sample spreadsheet options need no file from the user, so an empty
                        ' filter skips both dialogs below.
                        sFiltro = ""
                        boFolder = False
                    Else
                        sFiltro = cbTipoImp2.Text & "|*.xl*"
                        sDefExt = "xl*"
                    End If
                Case 3 'Otros Programas
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0
                            sFiltro = "Archivos de " & cbTipoImp2.Text & "|*.txt"
                        Case 1
                            sFiltro = "Archivos de " & cbTipoImp2.Text & "|*.xl*"
                        Case 10
                            sFiltro = ""
                            boFolder = False
                        Case 11
                            sFiltro = cbTipoImp2.Text & "|*.txt;*.dat"
                        Case 12
                            ' In the folder case this text becomes the folder dialog's
                            ' description, not a file filter.
                            sFiltro = "Carpeta con los Archivos del Programa ""Contable FACIL (DOS)"""
                            boFolder = True
                    End Select
            End Select

            ' Stays empty when no dialog is shown, as with the spreadsheet samples.
            Dim sArchivo As String = ""
            If boFolder Then
                Dim dialog As New System.Windows.Forms.FolderBrowserDialog()
                dialog.Description = sFiltro
                If dialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    sArchivo = dialog.SelectedPath
                    pfwPath_DirVerif(sArchivo)
                    If Not My.Computer.FileSystem.DirectoryExists(sArchivo) Then
                        MsgBox("No se puede localizar la carpeta: " & sArchivo, vbCritical, Me.Text)
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If

            ElseIf sFiltro <> "" Then
                ' Declared as Object so the same property assignments work on either dialog type
                ' through late binding, which Option Strict Off allows.
                Dim openFileDialog1 As Object
                If boGuardar Then
                    openFileDialog1 = New SaveFileDialog()
                Else
                    openFileDialog1 = New OpenFileDialog()
                End If
                openFileDialog1.Title = Me.Name
                openFileDialog1.DefaultExt = sDefExt
                openFileDialog1.Filter = sFiltro
                openFileDialog1.FileName = ""
                ' Opening requires the file to exist; saving does not.
                openFileDialog1.CheckFileExists = Not boGuardar
                openFileDialog1.CheckPathExists = True
                'Lee la ultima ubicacion
                Dim sUbic As String = ""
                ' The last folder used is read from the setting Ubic_ImpBalanza here and written
                ' back below, so the next dialog opens in that folder.
                pfaUbic("Ubic_ImpBalanza", sUbic, False)
                openFileDialog1.InitialDirectory = sUbic
                If openFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                sArchivo = openFileDialog1.FileName

                'Verifica si es exportar
                If boGuardar Then
                    'Elimina el archivo anterior
                    If My.Computer.FileSystem.FileExists(sArchivo) Then
                        ' An existing export target is deleted first. The check after it stops the
                        ' export if the file is still there.
                        pfw_Archivo_Eliminar(sArchivo)
                    End If
                    'Verifica que no exista el archivo
                    If My.Computer.FileSystem.FileExists(sArchivo) Then
                        MsgBox("El archivo ya existe" & vbNewLine & "Archivo: " & sArchivo, vbCritical, "Ejemplo Balanza de comprobación")
                        Exit Sub
                    End If
                Else
                    'Verificar que exista
                    If Not My.Computer.FileSystem.FileExists(sArchivo) Then
                        MsgBox("El archivo con los datos la Balanza de comprobación no existe" & vbNewLine & "Archivo: " & sArchivo, vbCritical, "Cargar Balanza de comprobación")
                        Exit Sub
                    End If
                End If

                'Graba la nueva ubicacion
                sUbic = pfwPath_Dir(sArchivo)
                pfaUbic("Ubic_ImpBalanza", sUbic, True)
            End If

            frmAP_Menu.ts1.Text = "Importando datos de " & cbTipoImp1.Text & ". " & cbTipoImp2.Text

            Select Case cbTipoImp1.SelectedIndex
                Case 0 'Contpaq
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0
                            ' Each loader receives the path, the account array and the period. A
                            ' True result leaves the handler without opening the data form or
                            ' closing this one.
                            If pfrIMP_Contpaqi_Excel_Balanza(sArchivo, aCuentas, fPeriodo) Then Exit Sub
                        Case 1
                            If pfrIMP_ContpaqW_Balanza(sArchivo, aCuentas, fPeriodo) Then Exit Sub
                        Case 2

                    End Select
                Case 1 'Archivo de Texto
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0 'Desde Archivo de Texto
                            If pfrIMP_TXT_Balanza(sArchivo, aCuentas, txImpChr.Text, fPeriodo) Then Exit Sub
                        Case 1 'DESDE EJEMPLO
                            ' The sample options write their example file and return without
                            ' checking the account array.
                            modXML.pfrIMP_TXT_Balanza_Ej(sArchivo, txImpChr.Text)
                            Exit Sub
                    End Select
                Case 2 'Archivo en Excel
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0, 1 'Con o sin Encabezados
                            ' The third argument is True for index 0, the file with headers.
                            If pfrIMP_Excel_Balanza(sArchivo, aCuentas, cbTipoImp2.SelectedIndex = 0, fPeriodo) Then Exit Sub
                        Case 2, 3 'Ejemplo con o sin Encabezados
                            pfrIMP_Excel_Balanza_Ej(cbTipoImp2.SelectedIndex = 2)
                            Exit Sub
                    End Select
                Case 3
                    Select Case cbTipoImp2.SelectedIndex
                        Case 0
                            ' IMPORTAR DE UN ARCHIVO DE TEXTO
                            If pfrIMP_Softland_TXT_Balanza(sArchivo, aCuentas, fPeriodo) Then Exit Sub
                        Case 1
                            If pfrIMP_PeachTree_Balanza(sArchivo, aCuentas, True, fPeriodo) Then Exit Sub
                        Case 10

                        Case 11

                        Case 12

                    End Select
            End Select

            ' When the loader returned False but the array is still empty, nothing usable was
            ' read. Either way this form closes afterwards.
            If aCuentas.Length > 0 Then
                ' The data form is shown modally with the menu form as its owner, then disposed.
                frmIMP_Bal_Datos.ShowDialog(frmAP_Menu)
                frmIMP_Bal_Datos.Dispose()
            Else
                MsgBox("No fue posible cargar datos de la balanza desde el archivo seleccionado", vbCritical, Me.Text)
            End If
            Me.Close()

        Catch ex As Exception
            ' Any exception, whether from the dialogs or the loaders, is reported here and the
            ' form stays open.
            MsgBox("Error al cargar el archivo la Balanza de comprobación" & vbNewLine & ex.Message, vbCritical, Me.Text)
        End Try
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unchecks the menu item that Load checks to mark the form as open.
    ''' </summary>
    Private Sub frmIMP_CatCuentas_Close(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closing
        'Indica que el Formulario ya fue descargado
        frmAP_Menu.tsmi_IMP_Balanza.Checked = False
    End Sub

    Private Sub frmIMP_CatCuentas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        boCerrar = False

        ' subCtrIni returns True only from its error handler. In that case the menu item stays
        ' unchecked and the form closes as soon as it becomes visible.
        If subCtrIni() Then
            boCerrar = True
            Exit Sub
        End If

        'Indica que ya fue cargado
        frmAP_Menu.tsmi_IMP_Balanza.Checked = True
    End Sub

    Private Sub frmIMP_CatCuentas_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If boCerrar Then Me.Close()
    End Sub

    Private Function subCtrIni() As Boolean
        'MANEJO DE ERROR AL CARGAR EL FORMULARIO
        On Error GoTo Err_subCtrIni
        ' Suppresses the handlers for the selection changes made during setup.
        boEnProceso = True

        cbTipoImp1.Items.Clear()
        cbTipoImp1.Items.Insert(0, "Contpaq")
        cbTipoImp1.Items.Insert(1, "Archivo de Texto")
        cbTipoImp1.Items.Insert(2, "Archivo en Excel")
        cbTipoImp1.Items.Insert(3, "Otros Programas")
        ' The SelectedIndexChanged fired by this line is ignored while boEnProceso is set, so
        ' subCargarFormatos is called explicitly below.
        cbTipoImp1.SelectedItem = cbTipoImp1.Items(0)

        ' Default delimiter for text-file import is a comma.
        txImpChr.Text = ","

        subCargarFormatos()
        boEnProceso = False
        Exit Function
Err_subCtrIni:
        MsgBox("Error al configurar la pantalla : " & Me.Text & vbNewLine & _
            "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Return True
        Resume
    End Function

    Private Sub subCargarFormatos()
        'MANEJO DE ERROR AL CARGAR EL FORMULARIO
        On Error GoTo Err_subCargarFormatos

        ' The position of each entry is the index that cmdImportar_Click and subVerificarCampos
        ' test, so the order here must match theirs.
        cbTipoImp2.Items.Clear()
        Select Case cbTipoImp1.SelectedIndex
            Case 0
                cbTipoImp2.Items.Insert(0, "Contpaqi Excel")
                cbTipoImp2.Items.Insert(1, "Versión Windows")

            Case 1
                cbTipoImp2.Items.Insert(0, "Archivo delimitado por caracter especial")
                cbTipoImp2.Items.Insert(1, "Ejempo de Archivo Delimitado")

            Case 2
                cbTipoImp2.Items.Insert(0, "Archivo con Encabezados")
                cbTipoImp2.Items.Insert(1, "Archivo sin Encabezados")
                cbTipoImp2.Items.Insert(2, "Ejemplo con Encabezados")
                cbTipoImp2.Items.Insert(3, "Ejemplo sin Encabezados")

            Case 3
                cbTipoImp2.Items.Insert(0, "Archivo de contabilidad Softland")
                cbTipoImp2.Items.Insert(1, "Archivo de contabilidad Peachtree Accounting")

        End Select

        ' Selecting the first format keeps SelectedIndex from being -1 after a change of source.
        If cbTipoImp2.Items.Count > 0 Then
            cbTipoImp2.SelectedItem = cbTipoImp2.Items(0)
        End If
        subVerificarCampos()

        Exit Sub
Err_subCargarFormatos:
        MsgBox("Error la cargar los formatos de importación." & vbNewLine & _
         "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text)
        Return
        Resume
    End Sub

    Private Sub subVerificarCampos()
        'Muestra u oculta los diferentes campos necesarios

        lbImpChr.Visible = (cbTipoImp1.SelectedIndex = 1)
        txImpChr.Visible = (cbTipoImp1.SelectedIndex = 1)

        'Muestra u Oculta el boton de exportar o importar
        Dim boExportar As Boolean = False
        ' Export mode matches the cases that write a sample: text index 1, or spreadsheet index 2
        ' or 3. These are the same cases for which cmdImportar_Click uses a save dialog or no
        ' dialog.
        If cbTipoImp1.SelectedIndex = 1 Then 'Archivo de Texto
            boExportar = (cbTipoImp2.SelectedIndex = 1)
        ElseIf cbTipoImp1.SelectedIndex = 2 Then 'Archivo en Excel
            boExportar = (cbTipoImp2.SelectedIndex = 2 Or cbTipoImp2.SelectedIndex = 3)
        End If
        cmdExportar.Visible = boExportar
        cmdImportar.Visible = Not boExportar
    End Sub

    ''' <summary>
    ''' Assigns the array reference and the period to the caller's variables, so aCtas then refers
    ''' to the same array as aCuentas.
    ''' </summary>
    Sub subCuentas(ByRef aCtas() As String, ByRef fPer As Date)
        'Retorna la matriz de cuentas
        On Error Resume Next
        aCtas = aCuentas
        fPer = fPeriodo
    End Sub

End Class

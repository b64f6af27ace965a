Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Public Class frmEM_CSD_Nuevo
    Dim fVig_Ini As Date
    Dim fVig_Fin As Date
    Private Function subCtrIni() As Boolean
        On Error GoTo Salir
        Dim Rutina As String = "Error al cargar los datos de los Certificados de Sello Digital de la Empresa"

        ' Resets every TextBox in Panel1 to empty. Only the password box stays editable; all the
        ' others become read-only with an AliceBlue background, because their values are filled in
        ' by validation rather than typed.
        For Each Ctrl As Control In Panel1.Controls
            If Ctrl.GetType Is GetType(TextBox) Then
                Ctrl.Text = ""

                Dim boEditable As Boolean = (Ctrl.Name = txCSD_Clave.Name)
                With DirectCast(Ctrl, TextBox)
                    .ReadOnly = Not boEditable
                    .BackColor = If(boEditable, Color.White, Color.AliceBlue)
                End With
            End If
        Next
        txCSD_Clave.PasswordChar = "•"c

        ' The RFC box is the only one that starts with content: the company's RFC field from
        ' pfrEM_Campo, passed through CS_QuitarGuiones.
        txCSD_RFC.Text = modACE_Comun.CS_QuitarGuiones(pfrEM_Campo("RFC"))

        'Estas son tareas de inicio por el tipo de Forma
        cmdGuardar.Enabled = False
        ' False means initialisation succeeded; the Load handler closes the form only on True.
        ' Save starts disabled and only cmdValidar_Click can enable it.
        Return False

        '---------------------------------
Salir:
        ' Any run-time error inside this function jumps here through On Error GoTo Salir. The
        ' message gets the error number and description appended, and the function returns True,
        ' which the Load handler treats as failure and closes the form.
        If Err.Number Then _
            Rutina = Rutina & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(Rutina, MsgBoxStyle.Critical, Text)
        Return True
    End Function
    ''' <summary>
    ''' Inserts one new certificate row built from the panel's text boxes and the two chosen files.
    ''' It returns True on any failure (wrong type, duplicate number, run-time error) so that
    ''' cmdGuardar_Click keeps the form open, and False after the insert.
    ''' </summary>
    Private Function subGuardarDatos() As Boolean
        On Error GoTo Salir
        Dim Rutina As String = "Error al cargar los datos de la empresa"

        ' Maps the display text written by cmdValidar_Click back to the short code stored in the
        ' table. "Certificado de Sello Digital (CSD)" becomes "CSD", "e.Firma / Fiel" becomes
        ' "Fiel", and anything else becomes "xxx", which is rejected just below.
        Dim Tipo As String = "CSD"
        If txCSD_Tipo.Text <> "Certificado de Sello Digital (CSD)" Then
            If txCSD_Tipo.Text = "e.Firma / Fiel" Then
                Tipo = "Fiel"
            Else
                Tipo = "xxx"
            End If
        End If
        If Tipo <> "CSD" And Tipo <> "Fiel" Then
            MsgBox("Tipo de Certificado incorrecto", MsgBoxStyle.Critical, Text)
            Return True
        End If

        Dim DaDatos As New OleDbDataAdapter
        Dim DsDatos As New DataSet
        ' The adapter and dataset are filled for this certificate number. Any row in table EM_CSD
        ' is treated as an existing certificate, so the same number cannot be inserted twice.
        pfrEM_CSD_DataSet2(DaDatos, DsDatos, txCSD_NoCert.Text)
        If DsDatos.Tables("EM_CSD").Rows.Count > 0 Then
            MsgBox("El Certificado de Sello Digitala con el número: " & txCSD_NoCert.Text & " ya existe.", MsgBoxStyle.Critical, Text)
            Return True
        End If

        ' The command builder derives the INSERT command from the adapter's select command.
        ' Without it, the Update call further down would have no command for the added row.
        Dim cb As New OleDbCommandBuilder(DaDatos)

        Dim RwDatos As DataRow = DsDatos.Tables("EM_CSD").NewRow
        RwDatos.BeginEdit()
        'Lee los datos de las propiedades de los controles dentro del Panel
        For Each Ctrl As Control In Panel1.Controls
            If Ctrl.GetType Is GetType(TextBox) Then
                With DirectCast(Ctrl, TextBox)
                    If .Name = txCSD_Val_Ini.Name Then
                        RwDatos.Item(.Tag) = fVig_Ini
                    ElseIf .Name = txCSD_Val_Fin.Name Then
                        RwDatos.Item(.Tag) = fVig_Fin
                    Else
                        If .Tag <> "" Then RwDatos.Item(.Tag) = .Text
                    End If
                End With
            End If
        Next
        ' Runs after the loop so that it overwrites whatever the type box's display text put in
        ' that column with the short code chosen above.
        RwDatos.Item(txCSD_Tipo.Tag) = Tipo

        Dim FileInf As FileInfo         'Informacion del archivo
        Dim FileLen As Long             'Tamaño del archivo
        Dim FileStr As FileStream       'Flujo de datos desde el archivo
        Dim FileRdr As BinaryReader     'Para leer los datos binarios obtenidos de FileStr
        Dim ByData() As Byte            'Arreglo de bytes con los datos leidos de FileStr
        Dim txCodifLee As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")     'Codificación de los datos en el archivo
        Dim txCadena As String

        'Archivo de Certificado
        FileInf = New FileInfo(txCSD_Cer.Text)  'Obtiene la informacion del archivo
        FileLen = FileInf.Length             'Longitud del mismo
        FileStr = New FileStream(txCSD_Cer.Text, FileMode.Open, FileAccess.Read)
        FileRdr = New BinaryReader(FileStr)
        ' The file length is a Long, but ReadBytes takes an Integer. A file too large for that
        ' conversion raises an error, which goes to Salir like any other. Closing the reader also
        ' closes the underlying FileStream.
        ByData = FileRdr.ReadBytes(FileLen)     'Con todos los datos binarios del archivo
        FileRdr.Close()
        'Los guarda por separado para poder ser leidos directamente mas tarde,
        '      en formato UTF-Y sin asignar los caracteres#0, ya que ciertos 
        '      formatos de SQL no pueden recibir este caracter

        txCadena = ""

        ' Stores the bytes as decimal numbers joined by "||". For example, bytes 48, 130, 5 become
        ' "48||130||5", and an empty file gives an empty string. This keeps zero bytes out of the
        ' text sent to the database.
        For xa As Integer = 0 To ByData.Length - 1
            If xa <> 0 Then txCadena &= "||"
            txCadena &= ByData(xa)
        Next xa

        RwDatos.Item("CSD_Cer") = txCadena

        'Archivo de la Clave
        FileInf = New FileInfo(txCSD_Key.Text)  'Obtiene la informacion del archivo
        FileLen = FileInf.Length             'Longitud del mismo
        FileStr = New FileStream(txCSD_Key.Text, FileMode.Open, FileAccess.Read)
        FileRdr = New BinaryReader(FileStr)
        ByData = FileRdr.ReadBytes(FileLen)     'Con todos los datos binarios del archivo
        FileRdr.Close()
        '      en formato UTF-Y sin asignar los caracteres#0, ya que ciertos 
        '      formatos de SQL no pueden recibir este caracter

        txCadena = ""

        ' Same byte-to-text conversion as for the certificate, applied to the private key file.
        For xa As Integer = 0 To ByData.Length - 1
            If xa <> 0 Then txCadena &= "||"
            txCadena &= ByData(xa)
        Next xa

        RwDatos.Item("CSD_Key") = txCadena

        ' The row is inserted with CSD_Act set to 0. After the insert, pfrEM_CSD_Activo2 is called
        ' with the certificate number, so it runs only once the row exists in the database.
        RwDatos.Item("CSD_Act") = 0
        RwDatos.EndEdit()

        DsDatos.Tables("EM_CSD").Rows.Add(RwDatos)
        ' Update sends the added row through the builder's INSERT. AcceptChanges then marks the
        ' row unchanged in the local dataset before the dataset and adapter are disposed.
        DaDatos.Update(DsDatos, "EM_CSD")
        DsDatos.AcceptChanges()

        Dim IdCSD As Long = RwDatos.Item("IdCSD")

        DsDatos.Dispose()
        DaDatos.Dispose()

        pfrEM_CSD_Activo2(txCSD_NoCert.Text)

        Return False

        '---------------------------------
Salir:
        If Err.Number Then _
            Rutina = Rutina & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(Rutina, MsgBoxStyle.Critical, Text)
        Return True
    End Function
    Private Sub cmdBusqCer_Click(sender As Object, e As EventArgs) Handles cmdBusqCer.Click
        ' Opens a file dialog limited to *.cer files, with the title and filter built from the
        ' label's caption.
        Dim dialogo As OpenFileDialog = New OpenFileDialog() With {
            .Title = "Seleccione un Archivo de " & lbCSD_Cer.Text,
            .DefaultExt = "cer",
            .Filter = "Archivos de " & lbCSD_Cer.Text & "|*.cer",
            .CheckFileExists = True,
            .CheckPathExists = True
        }

        ' Si existe, obtiene la ruta de donde leerá el archivo.
        If txCSD_Cer.Text <> "" Then
            ' When a path was already chosen, the dialog reopens in that folder with that file
            ' name preselected.
            dialogo.FileName = My.Computer.FileSystem.GetName(txCSD_Cer.Text)
            dialogo.InitialDirectory = My.Computer.FileSystem.GetParentPath(txCSD_Cer.Text)
        Else
            dialogo.FileName = txCSD_Cer.Text
            dialogo.InitialDirectory = ""
        End If

        ' Muestra el control de diálogo, almacena dentro de fichero el archivo
        '      seleccionado por el usuario. Si no hubiera seleccionado nada,
        '      saldría del procedimiento.
        If dialogo.ShowDialog() <> DialogResult.OK Then Exit Sub

        Dim fichero As String = dialogo.FileName

        ' Si el archivo no existe, muestra un mensaje de error y sale.
        If Not My.Computer.FileSystem.FileExists(fichero) Then
            MsgBox("No se puede localizar el archivo: " & fichero, MsgBoxStyle.Critical, Text)
            Exit Sub
        End If

        ' Guardamos el nombre nuevo del archivo.
        txCSD_Cer.Text = fichero
    End Sub
    ''' <summary>
    ''' Same browse logic as for the certificate, but for the *.key private key file. The result
    ''' goes into txCSD_Key.
    ''' </summary>
    Private Sub cmdBusqKey_Click(sender As Object, e As EventArgs) Handles cmdBusqKey.Click
        Dim dialogo As OpenFileDialog = New OpenFileDialog() With {
            .Title = "Seleccione un Archivo de " & lbCSD_Key.Text,
            .DefaultExt = "key",
            .Filter = "Archivos de " & lbCSD_Key.Text & "|*.key",
            .CheckFileExists = True,
            .CheckPathExists = True
        }

        ' Si existe, obtiene la ruta de donde leerá el archivo.
        If txCSD_Key.Text <> "" Then
            dialogo.FileName = My.Computer.FileSystem.GetName(txCSD_Key.Text)
            dialogo.InitialDirectory = My.Computer.FileSystem.GetParentPath(txCSD_Key.Text)
        Else
            dialogo.FileName = txCSD_Cer.Text
            dialogo.InitialDirectory = ""
        End If

        ' Muestra el control de diálogo, almacena dentro de fichero el archivo
        '      seleccionado por el usuario. Si no hubiera seleccionado nada,
        '      saldría del procedimiento.
        If dialogo.ShowDialog() <> DialogResult.OK Then Exit Sub

        Dim fichero As String = dialogo.FileName

        ' Si el archivo no existe, muestra un mensaje de error y sale.
        If Not My.Computer.FileSystem.FileExists(fichero) Then
            MsgBox("No se puede localizar el archivo: " & fichero, MsgBoxStyle.Critical, Text)
            Exit Sub
        End If

        ' Guardamos el nombre nuevo del archivo.
        txCSD_Key.Text = fichero
    End Sub
    Private Sub cmdDeshacer_Click(sender As Object, e As EventArgs) Handles cmdDeshacer.Click
        Close()
    End Sub
    Private Sub cmdGuardar_Click(sender As Object, e As EventArgs) Handles cmdGuardar.Click
        ' subGuardarDatos returns True on failure; the form then stays open with its data so the
        ' user can correct it. It closes only after a successful insert.
        If subGuardarDatos() Then Exit Sub
        Close()
    End Sub
    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Close()
    End Sub
    Private Sub cmdValidar_Click(sender As Object, e As EventArgs) Handles cmdValidar.Click
        ' AP_CertDirecto chooses between the two verifiers; both get the same arguments. The code
        ' below reads the type, number, dates and verification boxes expecting the call to have
        ' filled them.
        If AP_CertDirecto Then
            pfCSD_Verif2(txCSD_Cer.Text,
                               txCSD_Key.Text,
                               txCSD_Clave.Text,
                               txCSD_NoCert.Text, "",
                               txCSD_Tipo.Text,
                               txCSD_Val_Ini.Text,
                               txCSD_Val_Fin.Text,
                               txCSD_Uso.Text,
                               txCSD_UsoExt.Text,
                               txCSD_Verif_Pass.Text,
                               txCSD_Verif_key.Text,
                               txCSD_Verif_RFC.Text,
                               txCSD_RFC.Text, True, Now)
        Else
            pfCSD_Verif(txCSD_Cer.Text,
                               txCSD_Key.Text,
                               txCSD_Clave.Text,
                               txCSD_NoCert.Text, "",
                               txCSD_Tipo.Text,
                               txCSD_Val_Ini.Text,
                               txCSD_Val_Fin.Text,
                               txCSD_Uso.Text,
                               txCSD_UsoExt.Text,
                               txCSD_Verif_Pass.Text,
                               txCSD_Verif_key.Text,
                               txCSD_Verif_RFC.Text,
                               txCSD_RFC.Text, True, Now)
        End If

        ' Must run before the type text is rewritten below. Save is enabled only while the
        ' verifier's short result is exactly "CSD" or "Fiel". Example: "Fiel" enables Save, is
        ' then shown as "e.Firma / Fiel", and subGuardarDatos maps it back to "Fiel".
        cmdGuardar.Enabled = (txCSD_Tipo.Text = "CSD") Or (txCSD_Tipo.Text = "Fiel")

        If txCSD_Tipo.Text = "Fiel" Then txCSD_Tipo.Text = "e.Firma / Fiel"

        ' Parses each validity date into its field with CVFechaT, then redisplays it through
        ' pffFecha. An empty box sets the field to the default Date value, and that value is what
        ' subGuardarDatos saves.
        If txCSD_Val_Ini.Text <> "" Then
            fVig_Ini = CVFechaT(txCSD_Val_Ini.Text)
            txCSD_Val_Ini.Text = pffFecha(fVig_Ini, "FSL-HL", True)
        Else
            fVig_Ini = CDate(Nothing)
        End If
        If txCSD_Val_Fin.Text <> "" Then
            fVig_Fin = CVFechaT(txCSD_Val_Fin.Text)
            txCSD_Val_Fin.Text = pffFecha(fVig_Fin, "FSL-HL", True)
        Else
            fVig_Fin = CDate(Nothing)
        End If

        ' A CSD type is normalised to its long display text and shown in normal colours; any other
        ' type, including Fiel, is highlighted in red.
        If txCSD_Tipo.Text = "CSD" Or txCSD_Tipo.Text = "Certificado de Sello Digital (CSD)" Then
            txCSD_Tipo.Text = "Certificado de Sello Digital (CSD)"
            txCSD_Tipo.BackColor = Color.AliceBlue
            txCSD_Tipo.ForeColor = Color.Navy
        Else
            txCSD_Tipo.BackColor = Color.Red
            txCSD_Tipo.ForeColor = Color.White
        End If

        ' Certificate numbers of exactly 20 characters are shown normally; any other length is
        ' highlighted in red.
        If txCSD_NoCert.Text.Length = 20 Then
            txCSD_NoCert.BackColor = Color.AliceBlue
            txCSD_NoCert.ForeColor = Color.Navy
        Else
            txCSD_NoCert.BackColor = Color.Red
            txCSD_NoCert.ForeColor = Color.White
        End If

        ' Each verification box is compared with its exact success text; any other message turns
        ' the box red with white text.
        If txCSD_Verif_RFC.Text = "Existe correspondencia entre el Certificado y el RFC" Then
            txCSD_Verif_RFC.BackColor = Color.AliceBlue
            txCSD_Verif_RFC.ForeColor = Color.Navy
        Else
            txCSD_Verif_RFC.BackColor = Color.Red
            txCSD_Verif_RFC.ForeColor = Color.White
        End If

        If txCSD_Verif_Pass.Text = "Contraseña Correcta" Then
            txCSD_Verif_Pass.BackColor = Color.AliceBlue
            txCSD_Verif_Pass.ForeColor = Color.Navy
        Else
            txCSD_Verif_Pass.BackColor = Color.Red
            txCSD_Verif_Pass.ForeColor = Color.White
        End If

        If txCSD_Verif_key.Text = "Existe correspondencia entre el Certificado y la Clave Privada" Then
            txCSD_Verif_key.BackColor = Color.AliceBlue
            txCSD_Verif_key.ForeColor = Color.Navy
        Else
            txCSD_Verif_key.BackColor = Color.Red
            txCSD_Verif_key.ForeColor = Color.White
        End If

        ' Called after all boxes have been read and coloured, with the certificate number as it
        ' stands after validation.
        pfCSD_BorrarTemp(txCSD_NoCert.Text)
    End Sub
    Private Sub frmEM_CSD_Nuevo_Load(sender As Object, e As EventArgs) Handles Me.Load
        '------------------------------------------
        'Esta es la primera instrucción que se debe ejecutar, en caso de error en la carga del DataSet.
        'Código estándar; no lo modifique.
        If subCtrIni() Then Me.Close()
        '------------------------------------------

        'Esto sirve para "dar presentación" al formulario
        '------------------------------------------
        'Esta instruccion ejecuta la rutina que redimensiona los controles.
        ' Vea el procedimiento frmEM_CSD_Nuevo_Resize() para mas detalles.
        Call frmEM_CSD_Nuevo_Resize(Me, e)
    End Sub
    ''' <summary>
    ''' Resizes the panel's text boxes, using lbCSD_Tipo.Left as the margin. The RFC and password
    ''' boxes are fixed at 200. The two file boxes leave room for a browse button plus two margins.
    ''' Every other box stretches to one margin short of the panel's right edge.
    ''' </summary>
    Private Sub frmEM_CSD_Nuevo_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        'Redimenciona los controles en el formulario
        For Each Ctrl As Control In Panel1.Controls
            If Ctrl.GetType Is GetType(TextBox) Then
                Select Case Ctrl.Name
                    Case txCSD_RFC.Name, txCSD_Clave.Name
                        Ctrl.Width = 200
                    Case txCSD_Cer.Name, txCSD_Key.Name
                        Ctrl.Width = Panel1.Width - Ctrl.Left - cmdBusqCer.Width - (lbCSD_Tipo.Left * 2)
                    Case Else
                        Ctrl.Width = Panel1.Width - Ctrl.Left - lbCSD_Tipo.Left
                End Select
            End If

        Next

        ' The browse buttons are placed one margin to the right of the certificate box. The key
        ' button shares the same Left so the two stay aligned.
        cmdBusqCer.Left = txCSD_Cer.Left + txCSD_Cer.Width + lbCSD_Tipo.Left
        cmdBusqKey.Left = cmdBusqCer.Left

    End Sub
    Private Sub txCSD_Clave_DoubleClick(sender As Object, e As EventArgs) Handles txCSD_Clave.DoubleClick

    End Sub
    Private Sub txCSD_Clave_TextChanged(sender As Object, e As EventArgs) Handles txCSD_Clave.TextChanged
        ' Masking is removed while the password box is empty. tx_LostFocus puts the bullet back
        ' when focus leaves.
        If txCSD_Clave.Text = "" Then txCSD_Clave.PasswordChar = Nothing
    End Sub
    '------------------------------------------------------------------------------------
    Private Sub tx_DC(sender As Object, e As EventArgs) Handles txCSD_Cer.DoubleClick, txCSD_Key.DoubleClick
        ' Double-clicking a file box opens the folder that contains the chosen file through
        ' pfw_Archivo_Abrir. Nothing happens if no file has been chosen.
        Dim Ctrl As TextBox = sender

        If Ctrl.Text <> "" Then
            Dim Ruta As String = My.Computer.FileSystem.GetParentPath(Ctrl.Text)
            Ruta = "\EXPLORER.EXE /n,/e," & Ruta
            Ruta = System.Environment.GetEnvironmentVariable("WinDir") + Ruta
            pfw_Archivo_Abrir(My.Computer.FileSystem.GetParentPath(Ctrl.Text))
        End If
    End Sub
    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txCSD_Cer.GotFocus,
                                                                      txCSD_Clave.GotFocus,
                                                                      txCSD_Key.GotFocus,
                                                                      txCSD_Tipo.GotFocus,
                                                                      txCSD_NoCert.GotFocus,
                                                                      txCSD_Val_Ini.GotFocus,
                                                                      txCSD_Val_Fin.GotFocus,
                                                                      txCSD_Uso.GotFocus,
                                                                      txCSD_UsoExt.GotFocus,
                                                                      txCSD_Verif_Pass.GotFocus,
                                                                      txCSD_Verif_key.GotFocus,
                                                                      txCSD_Verif_RFC.GotFocus,
                                                                      txCSD_RFC.GotFocus
        Dim CtrlT As TextBox = sender
        ' Finds the caption label by naming convention: for example, "txCSD_Cer" minus its first
        ' two characters is "CSD_Cer", so the label is "lbCSD_Cer". The label and box are then
        ' highlighted through pfcTx_Foco.
        Dim CtrlL As Label = CtrlT.Parent.Controls("lb" & Mid(CtrlT.Name, 3))
        pfcTx_Foco(CtrlL, "Az2", True, CtrlT, False, Nothing, 0, 0)

        ' When the empty password box gets focus, masking is dropped.
        If CtrlT.Name = txCSD_Clave.Name Then
            If CtrlT.Text = "" Then txCSD_Clave.PasswordChar = Nothing
            Return
        End If
    End Sub
    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txCSD_Cer.KeyDown,
                                                                         txCSD_Clave.KeyDown,
                                                                         txCSD_Key.KeyDown,
                                                                         txCSD_Tipo.KeyDown,
                                                                         txCSD_NoCert.KeyDown,
                                                                         txCSD_Val_Ini.KeyDown,
                                                                         txCSD_Val_Fin.KeyDown,
                                                                         txCSD_Uso.KeyDown,
                                                                         txCSD_UsoExt.KeyDown,
                                                                         txCSD_Verif_Pass.KeyDown,
                                                                         txCSD_Verif_key.KeyDown,
                                                                         txCSD_Verif_RFC.KeyDown,
                                                                         txCSD_RFC.KeyDown
        ' Only Enter is handled. Enter moves to the next control and Shift+Enter to the previous
        ' one; any other modifier combination, such as Ctrl+Shift, counts as plain Enter. The
        ' search stays on tab stops, includes nested controls and wraps around. The key press is
        ' then suppressed so the text box does not process it.
        If e.KeyCode <> Keys.Enter Then Return
        Dim isShiftPressed As Boolean = ((e.KeyCode And Keys.KeyCode) = Keys.Enter) AndAlso e.Modifiers = Keys.Shift
        Me.SelectNextControl(DirectCast(ActiveControl, TextBox), (Not isShiftPressed), True, True, True)
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txCSD_Cer.LostFocus,
                                                                       txCSD_Clave.LostFocus,
                                                                       txCSD_Key.LostFocus,
                                                                       txCSD_Tipo.LostFocus,
                                                                       txCSD_NoCert.LostFocus,
                                                                       txCSD_Val_Ini.LostFocus,
                                                                       txCSD_Val_Fin.LostFocus,
                                                                       txCSD_Uso.LostFocus,
                                                                       txCSD_UsoExt.LostFocus,
                                                                       txCSD_Verif_Pass.LostFocus,
                                                                       txCSD_Verif_key.LostFocus,
                                                                       txCSD_Verif_RFC.LostFocus,
                                                                       txCSD_RFC.LostFocus
        Dim CtrlT As TextBox = sender
        ' Uses the same "lb" naming convention as tx_GotFocus to return the label to its normal
        ' style through pfcTx_Foco.
        Dim CtrlL As Label = CtrlT.Parent.Controls("lb" & Mid(CtrlT.Name, 3))
        pfcTx_Foco(CtrlL, "Neg", False, Nothing, False, Nothing, 0, 0)

        ' Masking is always restored when the password box loses focus, whether or not it contains
        ' text.
        If CtrlT.Name = txCSD_Clave.Name Then
            txCSD_Clave.PasswordChar = "•"c
            Return
        End If
    End Sub
End Class

' Builds and sends a support e-mail from a form that collects contact details, a subject, a
' message and up to two attachment paths. On load, the contact fields are filled from the
' registry. The browse buttons and the checkbox fill the two attachment boxes, and the send button
' builds a plain text body with version and registration data before calling pfw_CorreoACE. When
' the checkbox is on, the second attachment is the current company file: sending closes it, copies
' it under a dated name, attaches the copy and reopens the company in a Finally block.
Imports System.ComponentModel
Imports Microsoft.Win32

Public Class frmUT_CorreoACE

    ''' <summary>
    ''' Registered-to name read from the registry in subCtrIni and placed in the mail body; it stays
    ''' empty when the key is missing.
    ''' </summary>
    Dim sRegA As String = ""
    ''' <summary>
    ''' Re-entry guard, set while subCtrIni or the checkbox handler changes controls, so a Click
    ''' raised during those changes returns early.
    ''' </summary>
    Dim boEnProceso As Boolean

#Region "Variables Passworded"

#End Region

#Region "Variables Color Systema - Generales"

#End Region

#Region "Procedimientos Basicos de la Pantalla"

    Private Sub chkEM_Adjuntar_Click(sender As Object, e As EventArgs) Handles chkEM_Adjuntar.Click

        ' The option can only be used when AP_DBg_EMA has a value; with no value the checkbox is
        ' disabled and cleared, and the second box's browse button is enabled again.
        chkEM_Adjuntar.Enabled = AP_DBg_EMA <> ""

        If AP_DBg_EMA = "" Then
            chkEM_Adjuntar.Checked = False
            txAdjunto2.ReadOnly = True
            txAdjunto2.BackColor = Color.White
            cmdAdjuntar2.Enabled = True
            Exit Sub
        End If

        If boEnProceso Then Exit Sub
        boEnProceso = True

        ' Se adjunta copia de la empresa actual ..
        If chkEM_Adjuntar.Checked Then
            ' When the option is turned on, a file the user had put in the second box is kept by
            ' moving it to the first box, but only if the first box is free; otherwise it is
            ' overwritten by AP_DBu_EMA.
            If txAdjunto1.Text = "" And txAdjunto2.Text <> "" Then
                txAdjunto1.Text = txAdjunto2.Text
            End If

            txAdjunto2.Text = AP_DBu_EMA
            txAdjunto2.ReadOnly = True
            txAdjunto2.BackColor = Color.AliceBlue
            cmdAdjuntar2.Enabled = False
        Else
            ' The second box is cleared only if it still holds the company path, so a file the
            ' user chose is not lost.
            If txAdjunto2.Text = AP_DBu_EMA Then
                txAdjunto2.Text = ""
            End If

            txAdjunto2.ReadOnly = True
            txAdjunto2.BackColor = Color.White
            cmdAdjuntar2.Enabled = True
        End If

        boEnProceso = False
    End Sub

    ''' <summary>
    ''' One handler serves all three browse buttons; the sender's Name decides which box receives
    ''' the chosen path.
    ''' </summary>
    Private Sub cmdAdjuntar_Click(sender As Object, e As EventArgs) Handles cmdAdjuntar.Click, cmdAdjuntar1.Click, cmdAdjuntar2.Click

        Dim opDialog As New Windows.Forms.OpenFileDialog()
        opDialog.Title = "ZenroRel"
        opDialog.DefaultExt = "*"
        opDialog.Filter = "Todos los archivos|*.*"
        opDialog.FileName = ""
        opDialog.CheckFileExists = True
        opDialog.CheckPathExists = True
        opDialog.InitialDirectory = AP_Ubicacion

        If opDialog.ShowDialog() = DialogResult.OK Then
            ' Existence is checked again after the dialog returns; if the file is gone, a message
            ' is shown and both boxes stay unchanged.
            If Not My.Computer.FileSystem.FileExists(opDialog.FileName) Then
                MsgBox("No se puede localizar el archivo: " + opDialog.FileName, MsgBoxStyle.Critical, Me.Text) : Exit Sub
            End If

            Select Case sender.Name
                Case cmdAdjuntar.Name
                    ' The general button fills the first box when it is empty or when the second
                    ' box holds the company file; otherwise it fills the second box.
                    If txAdjunto1.Text = "" Or chkEM_Adjuntar.Checked Then txAdjunto1.Text = opDialog.FileName Else txAdjunto2.Text = opDialog.FileName
                Case cmdAdjuntar1.Name
                    txAdjunto1.Text = opDialog.FileName
                Case cmdAdjuntar2.Name
                    txAdjunto2.Text = opDialog.FileName
            End Select
        End If
    End Sub

    Private Sub cmdCorreo_Click(sender As Object, e As EventArgs) Handles cmdCorreo.Click

        ' Enviar correo a soporte

        ' Prepara HTML
        ' Determina Version 
        Dim sVer = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
        ' Actualiza version
        Dim inP = InStrRev(sVer, ".", , CompareMethod.Text)
        Dim chNum As Integer
        If inP > 0 Then
            sVer = Mid(sVer, inP + 1) : chNum = CInt(sVer)
            sVer = "." + Format(chNum, "00")
        End If
        ' Version
        sVer = Format(My.Application.Info.Version.Major, "0") + "." +
                Format(My.Application.Info.Version.Minor, "00") + "." +
                Format(My.Application.Info.Version.Build, "00") + "." +
                Format(My.Application.Info.Version.MinorRevision, "00") +
            sVer

        Dim stHTM = "Programa : " + "ZenroRel" + " v " + sVer
        stHTM += vbCrLf + "Registrado a: " + sRegA
        stHTM += vbCrLf + "Código Autorización: " + AP_Autoriza
        stHTM += vbCrLf + "Tipo instalación: " + AP_TipoAuto
        stHTM += vbCrLf + "Contacto: " + txNom.Text
        stHTM += vbCrLf + "Correo Electrónico: " + txCorreo.Text
        stHTM += vbCrLf + "Teléfono: " + txTel.Text
        stHTM += vbCrLf + "Mensaje: " + txMensaje.Text

        ' Adjuntos
        Dim stAd = ""

        ' Adjunto 1
        If txAdjunto1.Text <> "" Then
            ' A missing first attachment stops the send before anything is closed, so the Finally
            ' block has nothing to undo.
            If Not My.Computer.FileSystem.FileExists(txAdjunto1.Text) Then
                MsgBox("No se puede localizar el archivo: " + txAdjunto1.Text, MsgBoxStyle.Critical, Me.Text) : Exit Sub
            Else
                stAd = txAdjunto1.Text
            End If
        End If

        ' boCerrada records that the company was actually closed; the Finally block reopens it
        ' only then, including when a later step throws or exits early.
        Dim boCerrada As Boolean = False
        Try
        ' Adjunto 2
        If txAdjunto2.Text <> "" Then
            If chkEM_Adjuntar.Checked Then

                ' Any open form other than the main menu and this one blocks the send; this exit
                ' happens before closing, so nothing is reopened.
                For Each formulario As Form In Application.OpenForms
                    If formulario.Name <> frmAP_Menu.Name And formulario.Name <> Me.Name Then
                        MsgBox("Para poder enviar un ressplado de la empresa actual por correo electrónico es necesario que cierre todas las otras pantallas que tiene abiertas (" + formulario.Text + ")", MsgBoxStyle.Critical, Me.Text) : Exit Sub
                    End If
                Next

                ' Cierra la empresa ...
                If pfrEMA_Cerrar(False, "-") Then
                    ' A True result from pfrEMA_Cerrar is treated as a failure to close, and the
                    ' send is abandoned with boCerrada still False.
                    MsgBox("No ha sido posible cerrar la empresa actual", MsgBoxStyle.Critical, Me.Text) : Exit Sub
                End If
                boCerrada = True

                ' Adjunta la empresa actual ... 
                Dim stNN, stNU As String
                ' stNN receives a folder path from pfaUbic for Ubic_Resp and is passed to
                ' pfwPath_DirVerif before the copy's path is built inside it.
                pfaUbic("Ubic_Resp", stNN, False)
                pfwPath_DirVerif(stNN)

                ' Archivo a adjuntar
                stNU = stNN + pfwPath_Archivo(txAdjunto2.Text, True)

                ' Le cambia el nombre al archivo 
                stNN = "_" + pffFecha(Now(), "FLA", True)
                ' The copy takes the company file's name from pfwPath_Archivo, altered by
                ' pfw_Archivo_CambiaFin with an underscore plus the text pffFecha returns for Now
                ' in FLA form.
                stNU = pfw_Archivo_CambiaFin(stNU, stNN)

                ' The copy is what gets attached, and it is made while the company is closed.
                FileCopy(txAdjunto2.Text, stNU)

                ' Agrega el archivo adjunto
                If stAd <> "" Then stAd += "||"
                ' Attachment paths are joined with || into one string for pfw_CorreoACE.
                stAd += stNU
            Else
                If Not My.Computer.FileSystem.FileExists(txAdjunto2.Text) Then
                    MsgBox("No se puede localizar el archivo: " + txAdjunto2.Text, MsgBoxStyle.Critical, Me.Text) : Exit Sub
                Else
                    If stAd <> "" Then stAd += "||"
                    stAd += txAdjunto2.Text
                End If
            End If

        End If

        ' Envia correo a soporte
        pfw_CorreoACE(txAsunto.Text, stHTM, False, stAd)

        Finally
        ' Regresa archivo a la misma empresa 

        If boCerrada Then pfrEMA_Abrir(txAdjunto2.Text, "", False)
        End Try

    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub frm_Close(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Clears the menu check mark that frm_Load set, so the menu shows this form as no longer
        ' open.
        frmAP_Menu.tsmi_AY_CorreoACE.Checked = False
    End Sub

    Private Sub frm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus

    End Sub

    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Carga datos de pantalla
        If subCtrIni() Then
        End If

        ' Da formato a la pantalla
        frmAP_Menu.tsmi_AY_CorreoACE.Checked = True
        ' Runs the layout once at load so the controls fit the starting size.
        frm_Resize(sender, e)
    End Sub

    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        On Error GoTo ErrPant
        ' Layout is anchored to panel1: the panel reaches to 50 pixels above the form's bottom
        ' edge, and the controls are stacked upward from the panel's bottom. The recalculation
        ' runs only when the message width or checkbox position differs from its target.
        panel1.Height = Me.Height - panel1.Top - 50

        ' Da formato a la pantalla 

        ' Condiciones para ajsutar detalle
        If txMensaje.Width <> panel1.Width - txTel.Left - 10 Or
                chkEM_Adjuntar.Top <> panel1.Height - chkEM_Adjuntar.Height - 3 Then

            ' Ajusta tamaño de objetos 
            txMensaje.Width = panel1.Width - txTel.Left - 10

            cmdAdjuntar1.Left = txMensaje.Width + txMensaje.Left - cmdAdjuntar1.Width
            cmdAdjuntar2.Left = cmdAdjuntar1.Left

            txAdjunto1.Width = cmdAdjuntar1.Left - txAdjunto1.Left - 10
            txAdjunto2.Width = txAdjunto1.Width

            ' Arma la lista de arriba hacia abajo 
            chkEM_Adjuntar.Top = panel1.Height - chkEM_Adjuntar.Height - 3
            ' Each control is placed relative to the one below it with 3 or 6 pixel gaps, and the
            ' message box takes the height left above the first browse button. Labels sit 3 pixels
            ' lower than their text boxes.
            txAdjunto2.Top = chkEM_Adjuntar.Top - txAdjunto2.Height - 3
            cmdAdjuntar2.Top = txAdjunto2.Top
            cmdAdjuntar1.Top = cmdAdjuntar2.Top - cmdAdjuntar1.Height - 6
            lbAdjunto2.Top = txAdjunto2.Top + 3
            txAdjunto1.Top = txAdjunto2.Top - txAdjunto1.Height - 6
            lbAdjunto1.Top = txAdjunto1.Top + 3
            txMensaje.Height = cmdAdjuntar1.Top - txMensaje.Top - 3
        End If
        Exit Sub
' Any layout error shows a message, and End then stops the whole application, not just this form.
ErrPant:
        MsgBox("Error al dar formato a la pantalla." + vbCrLf +
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, Me.Text) : End
    End Sub

    Private Sub frm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

    End Sub

    Private Sub tx_GotFocus(sender As Object, e As EventArgs) Handles txAsunto.GotFocus,
            txAdjunto1.GotFocus, txAdjunto2.GotFocus, txMensaje.GotFocus, txCorreo.GotFocus, txNom.GotFocus, txTel.GotFocus
        ' The matching label is found by name by replacing the first two letters with lb, so
        ' txAdjunto1 looks up lbAdjunto1 in the same parent. Each handled text box needs such a
        ' label.
        Dim txA As TextBox
        txA = sender
        Dim lbN As String
        lbN = "lb" + Mid(txA.Name, 3)
        Dim lbA As Label
        lbA = txA.Parent.Controls(lbN)
        ' The label gets the Az2 style on entry with this text box; tx_LostFocus later calls
        ' pfcTx_Foco with Neg and no text box.
        pfcTx_Foco(lbA, "Az2", True, txA, False, Nothing, 0, 0)
    End Sub

    Private Sub tx_KeyDown(sender As Object, e As KeyEventArgs) Handles txAsunto.KeyDown,
            txAdjunto1.KeyDown, txAdjunto2.KeyDown, txMensaje.KeyDown, txCorreo.KeyDown, txNom.KeyDown, txTel.KeyDown
        ' Enter moves focus forward like Tab and Shift+Enter moves it back. Ctrl+Enter in the
        ' message box is left unhandled so the box receives the key, while Ctrl+Enter elsewhere
        ' still moves forward.
        If e.KeyCode = Keys.Enter Then

            If e.KeyCode = Keys.Enter And e.Modifiers = Keys.Control Then
                If sender.name = txMensaje.Name Then Exit Sub
            End If

            Dim sh As Boolean
            sh = (e.KeyCode And Keys.KeyCode) = Keys.Enter AndAlso e.Modifiers = Keys.Shift
            Me.SelectNextControl(ActiveControl, Not sh, True, True, True)
            ' Handled and SuppressKeyPress keep the Enter from also reaching the text box as a key
            ' press.
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub tx_LostFocus(sender As Object, e As EventArgs) Handles txAsunto.LostFocus,
            txAdjunto1.LostFocus, txAdjunto2.LostFocus, txMensaje.LostFocus, txCorreo.LostFocus, txNom.LostFocus, txTel.LostFocus
        Dim txA As TextBox
        txA = sender
        Dim lbN As String
        lbN = "lb" + Mid(txA.Name, 3)
        Dim lbA As Label
        lbA = txA.Parent.Controls(lbN)
        pfcTx_Foco(lbA, "Neg", False, Nothing, False, Nothing, 0, 0)
    End Sub

#End Region

#Region "Procedimientos Detalle"

#End Region

#Region "Procedimientos Manejo Informacion"

#End Region

#Region "Procedimientos Iniciales"

    ''' <summary>
    ''' Returns False on success, because the normal path leaves through Exit Function with the
    ''' default value, and True only after an error has been reported. frm_Load ignores the result.
    ''' </summary>
    Private Function subCtrIni() As Boolean

        On Error GoTo ErrExi

        Dim stMs = "Error al cargar los datos iniciales de la pantalla de " + Me.Text

        ' Desactiva cambios de combos y tabs
        boEnProceso = True

        Dim obCtr As Control
        ' Limpia los textbox de la pantalla
        For Each obCtr In panel1.Controls
            ' Only direct children of panel1 whose exact type is TextBox are cleared; boxes inside
            ' other containers keep their text.
            If obCtr.GetType = GetType(TextBox) Then
                obCtr.Text = ""
            End If
        Next

        ' Datos iniciales de la empresa 
        ' x registro
        Dim regClave As RegistryKey

        ' The key is opened read-only under HKEY_LOCAL_MACHINE. If it is absent, the fields stay
        ' blank, and a value missing inside it comes back as Nothing, which leaves the box empty.
        regClave = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", False)

        ' Cargar datos de la empresa almacenados en el registro
        If Not regClave Is Nothing Then
            ' Datos empresa, dirección y contacto
            txNom.Text = regClave.GetValue("Contacto")
            txCorreo.Text = regClave.GetValue("Correo")
            txTel.Text = regClave.GetValue("Telefono")
            sRegA = regClave.GetValue("RegistradoA")
            regClave.Close()
        End If

        chkEM_Adjuntar.Enabled = AP_DBg_EMA <> ""
        ' The option starts unchecked and is enabled only when AP_DBg_EMA has a value, matching
        ' the rule in chkEM_Adjuntar_Click.
        chkEM_Adjuntar.Checked = False

        ' Reactiva cambios de combos y tabs
        boEnProceso = False

        Exit Function
ErrExi:
        ' The guard is also reset on the error path; otherwise the checkbox handler would keep
        ' returning early.
        boEnProceso = False
        If Err.Number <> 0 Then
            stMs += vbCrLf & "Error # " + CStr(Err.Number) + "; " + Err.Description
        End If
        MsgBox(stMs, MsgBoxStyle.Critical, Me.Text)
        Return True
    End Function

#End Region

End Class

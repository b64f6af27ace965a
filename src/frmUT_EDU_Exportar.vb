' Exports rows prepared elsewhere to a text file, gated by a date-derived verification code typed
' by the user. On load, subCtrIni fills aDatos once and enables the export button only when rows
' exist. The export click then checks the code and builds a default file name from the registry
' RFC value. It asks for a destination, remembering the last folder under Ubic_EDU, and writes the
' rows as one ASCII line. The verification box masks its text except while focused and empty.
Imports System.Data
Imports System.Math
Imports System.Windows.Forms

Public Class frmUT_EDU_Exportar
    ''' <summary>
    ''' Holds the rows to export. It is loaded once in subCtrIni and read only by the export click.
    ''' </summary>
    Dim aDatos As String()
    Private Sub cmdImportar_Click(sender As Object, e As EventArgs) Handles cmdImportar.Click
        If aDatos.Length < 1 Then
            MsgBox("No existen datos a exportar", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        Dim w_pswd As String
        w_pswd = Format(Now, "yyyyMMdd")
        ' The code is "asesor0" followed by digits 4, 5, 7, 8 and 6 of today's yyyyMMdd. For
        ' 20240315 that gives "asesor040153", so the code changes every day.
        w_pswd = "asesor0" + Mid(w_pswd, 4, 1) + Mid(w_pswd, 5, 1) + Mid(w_pswd, 7, 1) + Mid(w_pswd, 8, 1) + Mid(w_pswd, 6, 1)
        If String.IsNullOrEmpty(txVerificacion.Text) Or txVerificacion.Text <> w_pswd Then
            MsgBox("No existen datos a exportar", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' Opened read-only under LocalMachine; Nothing here stops the export before any dialog is
        ' shown.
        Dim w_keyRAIZ_Eja As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", False)
        If w_keyRAIZ_Eja Is Nothing Then
            MsgBox("No ha sido posible crear el registro de la aplicación, es posible que no tenga permisos de administrador para crear el registro", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        Dim w_rfc As String
        w_rfc = w_keyRAIZ_Eja.GetValue("RFC")
        w_keyRAIZ_Eja.Close()
        ' The name becomes the RFC without dashes, or "XXXX" when empty, then "_EDU_", the
        ' pffFecha stamp of now, and ".TXT".
        w_rfc = CS_QuitarGuiones(w_rfc)
        If w_rfc = "" Then w_rfc = "XXXX"
        w_rfc = w_rfc & "_EDU_" & pffFecha(Now, "FLA", True) & ".TXT"
        '
        Dim fSelectFolder As New SaveFileDialog
        fSelectFolder.Title = "Generación de archivo para exportación de datos"
        fSelectFolder.DefaultExt = "txt"
        fSelectFolder.Filter = "Archivos de texto|*.txt"
        fSelectFolder.FileName = w_rfc
        fSelectFolder.CheckFileExists = False
        fSelectFolder.CheckPathExists = False
        'Ruta sugerida
        Dim aRuta As String = ""
        ' Passing False fills aRuta for key Ubic_EDU before the dialog. The matching call after
        ' the dialog passes True with the chosen folder.
        pfaUbic("Ubic_EDU", aRuta, False)
        Call pfwPath_DirVerif(aRuta)
        fSelectFolder.InitialDirectory = aRuta
        If fSelectFolder.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        w_rfc = fSelectFolder.FileName
        'Verificar si el archivo existe
        If My.Computer.FileSystem.FileExists(w_rfc) Then
            ' SaveFileDialog asks before overwriting by default, so the old file is deleted here.
            ' If it survives the delete, the export stops rather than mixing old and new content.
            My.Computer.FileSystem.DeleteFile(w_rfc)
            If My.Computer.FileSystem.FileExists(w_rfc) Then
                MsgBox("El archivo ya existe, debe de eliminar el archivo existente antes de crear un nuevo archivo de exportación de datos", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If
        End If
        ''Respalda el último directorio
        aRuta = pfwPath_Dir(w_rfc)
        pfaUbic("Ubic_EDU", aRuta, True)
        Call pfwPath_DirVerif(aRuta)
        ''
        ''Guardar los datos
        ''
        w_pswd = Join(aDatos, "~")
        ' False overwrites instead of appending. ASCII encoding turns any non-ASCII character into
        ' "?".
        My.Computer.FileSystem.WriteAllText(w_rfc, w_pswd, False, System.Text.Encoding.ASCII)

    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()

    End Sub

    Private Sub frmUT_EDU_Exportar_Load(sender As Object, e As EventArgs) Handles Me.Load
        lbDatos.Text = ""
        subCtrIni()
    End Sub
    Private Sub tx_TextChanged(sender As Object, e As EventArgs) Handles txVerificacion.TextChanged
    End Sub

    Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txVerificacion.GotFocus
        ' Text stays readable only while the box is focused and still empty.
        pfcTx_Foco(lbVerificacion, "Az", True, txVerificacion, False, Nothing, 0, 0)
        If txVerificacion.Text = "" Then
            txVerificacion.PasswordChar = ""
        End If
    End Sub
    Private Sub txUS_ClaveAct_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txVerificacion.LostFocus
        pfcTx_Foco(lbVerificacion, "Neg", False, Nothing, False, Nothing, 0, 0)
        txVerificacion.PasswordChar = "•"c
    End Sub

    Private Sub txVerificacion_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txVerificacion.KeyUp

    End Sub
    Private Sub txVerificacion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txVerificacion.KeyPress
        ' Enter or Tab masks the typed code before focus moves away.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Or e.KeyChar = Convert.ToChar(Keys.Tab) Then
            txVerificacion.PasswordChar = "•"c
        End If
    End Sub

    Private Sub lbDatos_Click(sender As Object, e As EventArgs) Handles lbDatos.Click
        txVerificacion.PasswordChar = "•"c
    End Sub

    ''' <summary>
    ''' Any message from pfrUS_EDU_Exportar is shown in lbDatos. Export is enabled only when at
    ''' least one row came back, and the function always returns False.
    ''' </summary>
    Private Function subCtrIni() As Boolean
        Dim w_msgErr As String = ""
        aDatos = pfrUS_EDU_Exportar(w_msgErr)
        lbDatos.Text = w_msgErr
        cmdImportar.Enabled = aDatos.Length > 0
        Return False
    End Function
End Class

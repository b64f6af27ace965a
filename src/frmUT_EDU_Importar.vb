Imports Microsoft.Win32
Imports System.Text

Public Class frmUT_EDU_Importar

    Private Sub cmdImportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImportar.Click
        Dim sCP As String
        sCP = Format(Now(), "yyyyMMdd")
        ' The expected code is "asesor0" followed by five digits of today's yyyyMMdd string, in
        ' this order: the year's last digit, the month's tens digit, the day's tens digit, the
        ' day's units digit, then the month's units digit. It therefore changes every day.
        sCP = "asesor0" & Mid(sCP, 4, 1) & Mid(sCP, 5, 1) & Mid(sCP, 7, 1) & Mid(sCP, 8, 1) & Mid(sCP, 6, 1)
        ' Import continues only if the typed verification text equals today's code exactly. An
        ' empty or wrong entry stops here with an error message.
        If String.IsNullOrEmpty(txVerificacion.Text) Or txVerificacion.Text <> sCP Then
            MsgBox("No existen datos a exportar", MsgBoxStyle.Critical, Me.Text)
            Return
        End If

        ' The key is opened read-only. If it is missing, OpenSubKey returns Nothing and the import
        ' is abandoned.
        Dim rkApp As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", False)
        If rkApp Is Nothing Then
            MsgBox("No ha sido posible crear el registro de la aplicación, es posible que no tenga permisos de administrador para crear el registro", MsgBoxStyle.Critical, Me.Text)
            Return
        End If

        Dim sDatosArchivo As String
        Try
            sDatosArchivo = CStr(rkApp.GetValue("RFC"))
        Finally
            ' The key is closed in Finally so it is released even if GetValue or CStr throws.
            rkApp.Close()
        End Try
        sDatosArchivo = CS_QuitarGuiones(sDatosArchivo)
        ' "XXXX" replaces an empty RFC so the suggested file name still has a prefix.
        If sDatosArchivo = "" Then sDatosArchivo = "XXXX"
        ' The suggested name has the form RFC_<formatted now>.TXT, using pffFecha's "FLA" format.
        sDatosArchivo = sDatosArchivo & "_" & pffFecha(Now(), "FLA", True) & ".TXT"
        Dim fdlg As New OpenFileDialog
        fdlg.Title = "Generación de archivo para exportación de datos"
        fdlg.DefaultExt = "txt"
        fdlg.Filter = "Archivos de texto|*.txt"
        fdlg.FileName = sDatosArchivo
        ' The dialog does not reject names that don't exist, so the explicit check below gives the
        ' user its own error message instead.
        fdlg.CheckFileExists = False
        fdlg.CheckPathExists = False
        Dim sPath As String = ""
        pfaUbic("Ubic_EDU", sPath, False)
        ' The stored folder is passed through pfwPath_DirVerif before the dialog uses it as the
        ' starting directory.
        pfwPath_DirVerif(sPath)
        fdlg.InitialDirectory = sPath
        ' Cancelling the dialog ends the import silently.
        If fdlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Return
        sDatosArchivo = fdlg.FileName

        If Not My.Computer.FileSystem.FileExists(sDatosArchivo) Then
            MsgBox("El archivo seleccionado no existe", MsgBoxStyle.Critical, Me.Text)
            Return
        End If

        ' The whole file is read as ASCII, so any non-ASCII bytes do not come through unchanged.
        Dim sDatos As String = My.Computer.FileSystem.ReadAllText(sDatosArchivo, System.Text.Encoding.ASCII)
        ' Records in the file are separated by "~". The full list of pieces goes to the import
        ' routine below.
        Dim vVectRept As String() = sDatos.Split("~"c)
        If vVectRept.Length < 1 Then
            MsgBox("No existen datos a importar", MsgBoxStyle.Critical, Me.Text)
            Return
        End If
        ' On True, whatever sDatos holds after the call is shown as an information message and the
        ' form closes. On False, the form stays open.
        If pfrUS_EDU_Importar(vVectRept, sDatos) Then
            MsgBox(sDatos, MsgBoxStyle.Information, Me.Text)
            Me.Close()
        End If
    End Sub   ' Fin del Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub   ' Fin del Sub

    Private Sub frmUT_EDU_Exportar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbDatos.Text = ""
    End Sub

    Private Sub tx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txVerificacion.GotFocus
        pfcTx_Foco(lbVerificacion, "Az", True, txVerificacion, False, Nothing, 0, 0)
        ' While the field is focused and empty, masking is turned off so the code shows as it is
        ' typed.
        If txVerificacion.Text = "" Then
            txVerificacion.PasswordChar = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Masking comes back when focus leaves the field, when Enter or Tab is pressed, or when
    ''' lbDatos is clicked.
    ''' </summary>
    Private Sub txUS_ClaveAct_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txVerificacion.LostFocus
        pfcTx_Foco(lbVerificacion, "Neg", False, Nothing, False, Nothing, 0, 0)
        txVerificacion.PasswordChar = "•"c
    End Sub

    Private Sub txVerificacion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txVerificacion.KeyPress
        If (e.KeyChar = Convert.ToChar(Keys.Enter) Or e.KeyChar = Convert.ToChar(Keys.Tab)) Then
            txVerificacion.PasswordChar = "•"c
        End If
    End Sub

    Private Sub lbDatos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbDatos.Click
        txVerificacion.PasswordChar = "•"c
    End Sub
End Class

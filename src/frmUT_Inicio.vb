Option Compare Binary
Option Explicit On
Option Strict On
'
#Region "Imports"
Imports Microsoft.Win32
#End Region
'
Public NotInheritable Class frmUT_Inicio
    '
    '
    Private Sub frmUT_Inicio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        '   Version
        lbVersion.Text = "Versión " & Format(My.Application.Info.Version.Major, "0") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Build, "00") & "." & Format(My.Application.Info.Version.MinorRevision, "00")
        '
        '   Derechos de autor
        lbDerechos.Text = My.Application.Info.Copyright
        '
        '   Registro del software
        Dim rkApp As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", False)
        ' "-" is shown when the registration key cannot be opened.
        Dim sRA As String = "-"
        If Not rkApp Is Nothing Then
            ' The key is closed right after the single read it is needed for.
            sRA = CStr(rkApp.GetValue("RegistradoA"))
            rkApp.Close()
        End If
        '
        '   Registrado a...
        lbRegA.Text = "Registrado a:" & vbCrLf & sRA
    End Sub
End Class

Partial Public Class frmAP_Menu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Start of the main window: installation values, year list, version, menus for "no company"
    ''' and the user's login.
    ''' </summary>
    Private Sub frmAP_Menu_Load(sender As Object, e As EventArgs) Handles Me.Load
        'INSTALACION: a key without values takes those of the previous version (ZenroRel_100)
        If pfaInstalacion() Then
            Call subActualizarDatos()
            Call pfaInstalacion()
        End If

        'EJERCICIOS: the year box is filled while disabled, so no year change is triggered
        Call pfaVerifMenus(False, -1)
        Call pfrEMS_Ejercicio()

        ' The status labels' DoubleClick handlers (user change, About) need this switch.
        ts3.DoubleClickEnabled = True
        ts4.DoubleClickEnabled = True
        ts4.Text = "v " & Format(My.Application.Info.Version.Major, "0") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Build, "00") & "." & Format(My.Application.Info.Version.MinorRevision, "00")

        'USUARIOS
        pfrUS_CerrarSesion()
        IdUsuarioAct = 0
        frmUS_Act.ShowDialog(Me)
        ' frmUS_Act shows the user in ts3.
        If IdUsuarioAct = 0 Then End
    End Sub

End Class

' Runs routines for the main MDI form. A timer tick opens or refocuses the automatic SAT XML
' download child form. One helper measures the client area left after the menu, toolbar and status
' bar, and another fills the fiscal-year combo. Registry settings are copied from the ZenroRel_100
' key to the ZenroRel_2026 key, which sets AP_Ubicacion. subAppCreaAccesoDirecto reads
' AP_Ubicacion, so the shortcut step must run after that assignment.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmAP_Menu
    Inherits System.Windows.Forms.Form

#Region " Descargas automáticas "

    Private Sub timerDescargasSAT_Tick(sender As Object, e As EventArgs) Handles timerDescargasSAT.Tick

        ' The timer is switched off first, so each enabling of it starts the download only once.
        timerDescargasSAT.Enabled = False

        'Descarga de XML del SAT de manera automática
        If Application.OpenForms.OfType(Of Form).Contains(frmCFDI_DescargaSAT_Auto) Then
            ' If the form is already open, it is brought forward and its downloads are
            ' re-initialized instead of showing it again.
            frmCFDI_DescargaSAT_Auto.Select()
            frmCFDI_DescargaSAT_Auto.subInicializarDescargas()
        Else
            ' The MdiParent must be set before Show, so the form opens inside this window.
            frmCFDI_DescargaSAT_Auto.MdiParent = Me
            frmCFDI_DescargaSAT_Auto.Show()
        End If
        ' The menu item is checked in both branches.
        tsmi_CFDI_XML_Auto.Checked = True

    End Sub

#End Region

    ''' <summary>
    ''' Only the height is reduced; the width stays the full client width. For example, a client
    ''' height of 800 minus 24, 25 and 22 leaves 729.
    ''' </summary>
    Public Function GetMdiClientWindowSize() As Size
        Dim clientWindowSize As Size = ClientRectangle.Size

        clientWindowSize.Height -= menu1.Height
        clientWindowSize.Height -= ts01.Height
        clientWindowSize.Height -= StatusStrip1.Height

        Return clientWindowSize
    End Function

#Region " General "

    ''' <summary>
    ''' Returns False on success, since the result is never assigned on that path. It returns True
    ''' only after an error has been shown.
    ''' </summary>
    Private Function pfrEMS_Ejercicio() As Boolean
        On Error GoTo L_Err:

        '-----------------------------------------------------------------------
        'EJERCICIOS
        '-----------------------------------------------------------------------
        Dim lcLista As List(Of modDef.ComboList)

        lcLista = New List(Of modDef.ComboList)
        ' Counts down, so the newest year is first. In 2025 this gives 12 entries, 2025 to 2014.
        For L_Ejercicio As Integer = Date.Today.Year To 2014 Step -1
            lcLista.Add(New modDef.ComboList(L_Ejercicio, CStr(L_Ejercicio)))
        Next

        cbEjercicio.ComboBox.DataSource = lcLista
        cbEjercicio.ComboBox.DisplayMember = "name"
        cbEjercicio.ComboBox.ValueMember = "id"

        '-----------------------------------------------------------------------
        Exit Function
L_Err:
        MsgBox("Error al cargar los ejercicios." _
                & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description _
                , MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ZenroRel")

        pfrEMS_Ejercicio = True

    End Function


    ''' <summary>
    ''' Returns True when the old key is missing. It returns False when no location is stored and
    ''' the startup path does not match. Otherwise it returns True only if the copied location is
    ''' empty.
    ''' </summary>
    Private Function subActualizarDatos() As Boolean
        'Inicializar Ubicación para actualizar datos
        Dim RegKeyHKLM_N As RegistryKey

        Dim RegKeyHKLM_O As RegistryKey

        Dim L_Choose As String

        Dim L_Ubicacion As Object
        Dim L_Ingresar As Boolean

        RegKeyHKLM_N = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", True)
        RegKeyHKLM_O = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_100", False)
        Try

        If RegKeyHKLM_O Is Nothing Then
            Return True
        End If

        L_Ubicacion = RegKeyHKLM_O.GetValue("Ubicacion")
        L_Ingresar = False
        ' With no stored location, the startup path is used only if it contains
        ' "DalraVia\Contabilidad\"; otherwise nothing is copied and False is returned.
        If String.IsNullOrEmpty(L_Ubicacion) Then
            L_Ubicacion = Application.StartupPath
            If Not (InStr(L_Ubicacion.ToString, "DalraVia\Contabilidad\", CompareMethod.Text) <> 0) Then
                Return False
            Else
                L_Ingresar = True
            End If
        End If

        ' The loop runs from 1 to 21 because Choose is 1-based and lists 21 names.
        For L_IndiceDato As Integer = 1 To 21

            L_Choose = Choose(L_IndiceDato, _
                "DB_Ubicacion", _
                "TipoSeguridad", _
                "Solicitud", _
                "Autorizacion", _
                "FechaSolicitud", _
                "RegistradoA", _
                "RFC", _
                "Calle", _
                "NoExt", _
                "NoInt", _
                "Colonia", _
                "Municipio", _
                "Ciudad", _
                "Estado", _
                "CP", _
                "Telefono", _
                "Correo", _
                "Giro", _
                "Contacto", _
                "Distribuidor", _
                "Opc_Excel")

            ' When the location came from the startup path, every value is written blank.
            ' Solicitud and Autorizacion are always blanked, so they are never carried over.
            Dim L_Valor As Object = If(L_Ingresar Or L_Choose = "Autorizacion" Or L_Choose = "Solicitud", _
                                       "", _
                                       RegKeyHKLM_O.GetValue(L_Choose))

            ' Names missing from the old key return Nothing and are skipped. Empty strings are
            ' still written.
            If L_Valor IsNot Nothing Then RegKeyHKLM_N.SetValue(L_Choose, L_Valor)
        Next

        RegKeyHKLM_N.SetValue("Ubicacion", L_Ubicacion)
        RegKeyHKLM_N.SetValue("FechaInstalacion", pffFecha(Date.Today, "FSL", True))

        ' The location is read back from the new key because subAppCreaAccesoDirecto uses
        ' AP_Ubicacion to find the executable.
        AP_Ubicacion = RegKeyHKLM_N.GetValue("Ubicacion")

        Call subAppCreaAccesoDirecto()

        Return String.IsNullOrEmpty(AP_Ubicacion)
        Finally
            ' Both keys are closed on every return path, including the early returns.
            If RegKeyHKLM_N IsNot Nothing Then RegKeyHKLM_N.Close()
            If RegKeyHKLM_O IsNot Nothing Then RegKeyHKLM_O.Close()
        End Try
    End Function

    Private Sub subAppCreaAccesoDirecto()
        'Crear un acceso directo en el equipo
        Dim L_Desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        ' 2026.0 is written as "2026", giving "ZenroRel 2026.lnk".
        Dim L_PrgVersion As String = String.Format("{0} {1}", "ZenroRel", 2026.0)
        Dim L_AccesoDirecto As String = IO.Path.Combine(L_Desktop, String.Format("{0}.lnk", L_PrgVersion))
        Dim L_AppEjecutar As String = IO.Path.Combine(AP_Ubicacion, "ZenroRel2026.exe")
        ' No shortcut is created if one already exists or if the executable is not in the
        ' location.
        If Not IO.File.Exists(L_AccesoDirecto) AndAlso IO.File.Exists(L_AppEjecutar) Then
            pfwAccesoDirecto(L_AccesoDirecto, L_AppEjecutar)
        End If
    End Sub

#End Region

End Class

' Moves the registration form's data between its controls, the Windows registry, a shared network
' INI file and a request object for the authorization service. The save routine writes the
' applicant and payment fields under the application's LocalMachine key. On 64-bit systems it
' mirrors those values to the Wow6432Node key, and for server and education installs it also
' copies them into the INI file that network terminals read. Terminal installs go the other way:
' they register the machine in that INI file and load the server's data into their own registry
' key. Most routines return True to mean "stop, something failed" and False to mean success.
Imports System
Imports System.Web
Imports System.Drawing
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports ACE_Comun
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json

Partial Public Class frmREG_Alta
    Inherits System.Windows.Forms.Form

#Region " Declaraciones"

    ''' <summary>
    ''' Returns False when every write succeeds and True after an error has been shown, so callers
    ''' treat True as failure. sAutoriza controls whether the request and authorization fields are
    ''' stored, and boVerProcedimiento is passed back ByRef from the stored "ManejoP" value.
    ''' </summary>
    Private Function subGuardarDatos(ByVal sAutoriza As String, Optional ByRef boVerProcedimiento As Boolean = False) As Boolean
        'Con esta funcion se procede a guardar los datos del formulario en el registro de Windows
        On Error GoTo ErrGuardarDatos

        Dim sRet As String

        ' sRet is updated before each group of writes so the error handler can say which stage
        ' failed, for example "(6)" for the payment fields.
        sRet = "Error al modificar la instalación del programa"
        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", True)
        ' OpenSubKey returns Nothing when the key is absent or write access is refused, and
        ' execution then jumps straight to the error message.
        If regKey Is Nothing Then
            sRet = "No ha sido posible crear el registro de la aplicación, es posible que no tenga permisos de administrador para crear el registro"
            GoTo ErrGuardarDatos
        End If

        sRet = "Error al modificar la instalación del programa (1)"
        regKey.SetValue("RegistradoA", txSol_Nom.Text)
        regKey.SetValue("RFC", txSol_RFC.Text)

        sRet = "Error al modificar la instalación del programa (2)"
        regKey.SetValue("Calle", txSol_Calle.Text)
        regKey.SetValue("NoExt", txSol_NoExt.Text)
        regKey.SetValue("NoInt", txSol_NoInt.Text)
        regKey.SetValue("Colonia", txSol_Col.Text)

        regKey.SetValue("Municipio", txSol_Mun.Text)
        regKey.SetValue("Ciudad", txSol_Cd.Text)
        regKey.SetValue("Estado", txSol_Edo.Text)
        regKey.SetValue("CP", txSol_CP.Text)
        regKey.SetValue("Telefono", txSol_Tel.Text)
        regKey.SetValue("Correo", txSol_EMail.Text)

        sRet = "Error al modificar la instalación del programa (5)"
        regKey.SetValue("Contacto", txSol_Contacto.Text)
        regKey.SetValue("Giro", txSol_Giro.Text)

        sRet = "Error al modificar la instalación del programa (6)"
        regKey.SetValue("FormaDePago", cbFA_FormaDePago.Text)
        regKey.SetValue("FechaFact", txFA_FechaPago.Text)
        regKey.SetValue("NumeroFact", txFA_NoFact.Text)

        sRet = "Error al modificar la instalación del programa (7)"
        regKey.SetValue("Deposito", txFA_Importe.Text)
        regKey.SetValue("ImagenDeposito", txArchivoDeposito.Text)

        sRet = "Error al modificar la instalación del programa (8)"

        ' The request, authorization date and authorization code are written only when an
        ' authorization code was supplied, so saving without one leaves any earlier values in
        ' place.
        If sAutoriza <> "" Then
            regKey.SetValue("Solicitud", sSolicitud)
            regKey.SetValue("FechaAutorizacion", pffFecha(Now(), "FSL", True))
            regKey.SetValue("Autorizacion", sAutoriza)
        End If
        sRet = "Error al modificar la instalación del programa (9)"
        ' The comparison is True only when "ManejoP" holds exactly "MP"; a missing value compares
        ' as an empty string and yields False.
        boVerProcedimiento = regKey.GetValue("ManejoP") = "MP"
        Dim sKey As String
        Dim sTmp As String
        Dim regKey64 As Microsoft.Win32.RegistryKey
        ' Every value name currently in the main key is copied one by one into the Wow6432Node
        ' key, so both views hold the same data after this point.
        If Environment.Is64BitOperatingSystem Then
            'Si es un sistema de 64 bits entonces el registro de ZenroRel
            ' se encuentra en el registro de 32 bits
            regKey64 = Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\DalraVia\ZenroRel_2026", True)
            For Each sKey In regKey.GetValueNames
                regKey64.SetValue(sKey, regKey.GetValue(sKey))
            Next

            regKey64.Close()
        End If

        ' Only the "DISTRIBUIDORA MODELO" choice stores the combo text; any other choice stores
        ' whatever was typed in txFA_Dist.
        If cbFA_Dist.Text = "DISTRIBUIDORA MODELO" Then
            sTmp = "DISTRIBUIDORA MODELO"
        Else
            sTmp = txFA_Dist.Text
        End If

        sRet = "Error al modificar la instalación del programa (10)"
        regKey.SetValue("Distribuidor", sTmp)

        sRet = "Error al modificar la instalación del programa (11)"
        ' Only these three installation types write the shared INI file; RED and the other
        ' terminal types keep their data in the registry alone.
        If AP_TipoAuto = "SERVIDOR" Or AP_TipoAuto = "EDUCACION" Or AP_TipoAuto = "ALUMNO-EDUCACION" Then
            pfwIni_Guardar(sArchivoRed, "Registro", "RegistradoA", txSol_Nom.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "RFC", txSol_RFC.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "Calle", txSol_Calle.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "NoExt", txSol_NoExt.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "NoInt", txSol_NoInt.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "Colonia", txSol_Col.Text, False)

            pfwIni_Guardar(sArchivoRed, "Registro", "Municipio", txSol_Mun.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "Ciudad", txSol_Cd.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "Estado", txSol_Edo.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "CP", txSol_CP.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "Telefono", txSol_Tel.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "Correo", txSol_EMail.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "Contacto", txSol_Contacto.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "Giro", txSol_Giro.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "Distribuidor", sTmp, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "FormaDePago", cbFA_FormaDePago.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "FechaFact", txFA_FechaPago.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "NumeroFact", txFA_NoFact.Text, False)

            pfwIni_Guardar(sArchivoRed, "Registro", "Deposito", txFA_Importe.Text, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "ImagenDeposito", txArchivoDeposito.Text, False)

            pfwIni_Guardar(sArchivoRed, "Registro", "Solicitud", sSolicitud, False)
            ' FechaSolicitud and FechaInstalacion are not on the form, so they are read back from
            ' the registry key, which must still be open here.
            pfwIni_Guardar(sArchivoRed, "Registro", "FechaSolicitud", regKey.GetValue("FechaSolicitud"), False)

            pfwIni_Guardar(sArchivoRed, "Registro", "TipoSeguridad", AP_TipoAuto, False)
            pfwIni_Guardar(sArchivoRed, "Registro", "FechaInstalacion", regKey.GetValue("FechaInstalacion"), False)

            ' As in the registry, the authorization fields reach the INI file only when a code was
            ' given; FechaAutorizacion is taken from the value written to the registry a few lines
            ' above.
            If sAutoriza <> "" Then
                pfwIni_Guardar(sArchivoRed, "Registro", "Autorizacion", sAutoriza, False)
                pfwIni_Guardar(sArchivoRed, "Registro", "FechaAutorizacion", regKey.GetValue("FechaAutorizacion"), False)
            End If

        End If

        sRet = "Error al modificar la instalación del programa (20)"
        regKey.Close()
        Return False

' Error handler reached either from a runtime error or from the explicit GoTo when the key could
' not be opened; it appends the error number and description to the stage message.
ErrGuardarDatos:
        sRet = sRet & vbCrLf & "Error # " & Err().Number & "; " & Err().Description
        MsgBox(sRet, MsgBoxStyle.Critical, Me.Text)
        Return True

    End Function

    ''' <summary>
    ''' Checks nine required fields in a fixed order and stops at the first one that fails, focusing
    ''' it where applicable and naming it in a message. Returns True on the first failure and False
    ''' when all fields pass.
    ''' </summary>
    Private Function subVerificarDatos() As Boolean
        'Con esta funcion se pretende que se verifiquen los textbox que contienen los datos del formulario
        'Este codigo y seccion de codigo funciona para varios de los formularios que se usan para la captura
        ' de la autorizacion del uso de ZenroRel.
        Dim sName As String
        Dim sCampo As String
        Dim sDato As String
        Dim o01 As TextBox

        ' The Select Case maps each loop index to a text box, and the second Select Case below
        ' maps the same index to its label, so the two lists must stay in the same order.
        For iCiclo = 1 To 9
            Select Case iCiclo
                Case 1
                    o01 = txSol_Nom
                Case 2
                    o01 = txSol_RFC
                Case 3
                    o01 = txSol_CP
                Case 4
                    o01 = txSol_Tel
                Case 5
                    o01 = txSol_EMail
                Case 6
                    o01 = txFA_Dist
                Case 7
                    o01 = txFA_FechaPago
                Case 8
                    o01 = txFA_NoFact
                Case 9
                    o01 = txFA_Importe
            End Select
            sDato = o01.Text
            sName = o01.Name
            ' For education installs an empty RFC is accepted, while a filled one still falls
            ' through and passes.
            If sName = "txSol_RFC" And String.IsNullOrEmpty(sDato) = True And AP_EsEducacion = True Then
                ' No se obliga a la captura para las escuelas
            ElseIf sName = "txSol_EMail" And AP_EsEducacion = True And String.IsNullOrEmpty(sDato) = False Then
                If sDato.EndsWith(".edu.mx") = False And sDato.EndsWith("xoc.uam.mx") = False Then
                    MsgBox("Es necesario que capture el campo correo electrónico, dato actual: " & sDato, MsgBoxStyle.Critical, Me.Text)
                    Return True
                End If
            ElseIf (sDato = "" And sName <> "txFA_Dist") Or (sDato = "" And sName = "txFA_Dist" And cbFA_Dist.Text = "OTRO:") Then
                Dim o02 As Label
                o01.Focus()
                Select Case iCiclo
                    Case 1
                        o02 = lbSol_Nom
                    Case 2
                        o02 = lbSol_RFC
                    Case 3
                        o02 = lbSol_CP
                    Case 4
                        o02 = lbSol_Tel
                    Case 5
                        o02 = lbSol_EMail
                    Case 6
                        o02 = lbFA_Dist
                    Case 7
                        o02 = lbFA_FechaPago
                    Case 8
                        o02 = lbFA_NoFact
                    Case 9
                        o02 = lbFA_Importe
                End Select
                ' The label text minus its colon names the field in the message, so a label
                ' "Correo:" gives "Correo".
                sCampo = Trim(Replace(o02.Text, ":", "", , , CompareMethod.Text))
                MsgBox("Es necesario que capture el campo: " & sCampo, MsgBoxStyle.Critical, Me.Text)
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Makes the twelve applicant fields read-only for the RED, MAESTRO-EDUCACION and RED-EDUCACION
    ''' types and editable for every other type. The NoExt and NoInt boxes are not in the list and
    ''' keep their current state. Always returns False.
    ''' </summary>
    Private Function subBloquearTx() As Boolean
        Dim o01 As TextBox
        Dim bValor As Boolean

        For iCiclo = 1 To 12
            Select Case iCiclo
                Case 1
                    o01 = txSol_Nom
                Case 2
                    o01 = txSol_RFC
                Case 3
                    o01 = txSol_Calle
                Case 4
                    o01 = txSol_Col
                Case 5
                    o01 = txSol_Mun
                Case 6
                    o01 = txSol_Cd
                Case 7
                    o01 = txSol_Edo
                Case 8
                    o01 = txSol_CP
                Case 9
                    o01 = txSol_Tel
                Case 10
                    o01 = txSol_EMail
                Case 11
                    o01 = txSol_Giro
                Case 12
                    o01 = txSol_Contacto
            End Select
            bValor = AP_TipoAuto = "RED" Or AP_TipoAuto = "MAESTRO-EDUCACION" Or AP_TipoAuto = "RED-EDUCACION"
            o01.ReadOnly = bValor
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds a plain-text copy of the request as label and value pairs in form order, joined by
    ''' the line break passed in. Sections are separated by rows of 40 "=" characters.
    ''' </summary>
    Private Function subDatosTexto(ByVal sSaltoLinea As String) As String
        Dim Ret As String
        ' Format with "0.00" turns 2026.0 into "2026.00".
        Ret = "ZenroRel v " & Format(2026.0, "0.00")
        Ret &= sSaltoLinea & "Solicitud de Autorización de Uso"
        Ret &= sSaltoLinea & lbTipoInst.Text & " " & txTipoInst.Text
        Ret &= sSaltoLinea & StrDup(40, "=")
        Ret &= sSaltoLinea & lbDatosSol.Text
        Ret &= sSaltoLinea & StrDup(40, "=")
        Ret &= sSaltoLinea & lbSol_Nom.Text & " " & txSol_Nom.Text
        Ret &= sSaltoLinea & lbSol_RFC.Text & " " & txSol_RFC.Text
        Ret &= sSaltoLinea & lbSol_Calle.Text & " " & txSol_Calle.Text
        Ret &= sSaltoLinea & lbSol_NoExt.Text & " " & txSol_NoExt.Text
        Ret &= sSaltoLinea & lbSol_NoInt.Text & " " & txSol_NoInt.Text
        Ret &= sSaltoLinea & lbSol_Col.Text & " " & txSol_Col.Text
        Ret &= sSaltoLinea & lbSol_Mun.Text & " " & txSol_Mun.Text
        Ret &= sSaltoLinea & lbSol_Cd.Text & " " & txSol_Cd.Text
        Ret &= sSaltoLinea & lbSol_Edo.Text & " " & txSol_Edo.Text
        Ret &= sSaltoLinea & lbSol_CP.Text & " " & txSol_CP.Text
        Ret &= sSaltoLinea & lbSol_Tel.Text & " " & txSol_Tel.Text
        Ret &= sSaltoLinea & lbSol_EMail.Text & " " & txSol_EMail.Text
        Ret &= sSaltoLinea & lbSol_Giro.Text & " " & txSol_Giro.Text
        Ret &= sSaltoLinea & lbSol_Contacto.Text & " " & txSol_Contacto.Text

        Ret &= sSaltoLinea & StrDup(40, "=")
        Ret &= sSaltoLinea & lbDatosFact.Text
        Ret &= sSaltoLinea & StrDup(40, "=")
        ' With "OTRO:" the typed distributor name is shown; with any other choice the combo text
        ' itself is used.
        If cbFA_Dist.Text = "OTRO:" Then
            Ret &= sSaltoLinea & lbFA_Dist.Text & " " & txFA_Dist.Text
        Else
            Ret &= sSaltoLinea & lbFA_Dist.Text & " " & cbFA_Dist.Text
        End If
        Ret &= sSaltoLinea & lbFA_FormaDePago.Text & " " & cbFA_FormaDePago.Text
        Ret &= sSaltoLinea & lbFA_FechaPago.Text & " " & txFA_FechaPago.Text
        Ret &= sSaltoLinea & lbFA_NoFact.Text & " " & txFA_NoFact.Text
        Ret &= sSaltoLinea & lbFA_Importe.Text & " " & txFA_Importe.Text
        Ret &= sSaltoLinea & StrDup(40, "=")
        If AP_TipoAuto = "RED" Or AP_TipoAuto = "MAESTRO-EDUCACION" Or AP_TipoAuto = "RED-EDUCACION" Then
            Ret &= sSaltoLinea & "Código de Autorización del Servidor"
            ' Strips the "Código Servidor: " prefix so only the server code follows its heading.
            Ret &= sSaltoLinea & Replace(lbCodServidor.Text, "Código Servidor: ", "")
            Ret &= sSaltoLinea & StrDup(40, "=")
            ' The heading above was already added, so this new txTipoInst text only appears in the
            ' next call and in the form itself.
            txTipoInst.Text = "Código de Solicitud de la Terminal de Red"
        End If
        Ret &= sSaltoLinea & lbCodSol.Text
        Ret &= sSaltoLinea & StrDup(40, "=")
        Ret &= sSaltoLinea & txCodSol.Text
        Ret &= sSaltoLinea & StrDup(40, "=")
        Ret &= sSaltoLinea & "Versión " & Format(My.Application.Info.Version.Major, "0") & "." _
            & Format(My.Application.Info.Version.Minor, "00") & "." _
            & Format(My.Application.Info.Version.Build, "00") & "." _
            & Format(My.Application.Info.Version.MinorRevision, "00")
        Return Ret
    End Function

    ''' <summary>
    ''' Builds the INI-style text of the request in sTmp, with the sections [Programa], [Registro]
    ''' and [DatosPago] in that order. Errors show a message with the error number and description.
    ''' </summary>
    Private Sub subSolicitudINA(ByVal sArchivo As String)
        'Con esta seccion se genera el archivo INA que se envia para realizar el envio de 
        ' la solicitud y esperar la autorizacion sin que sea necesario el copiar el archivo
        ' a diskettes o CD
        On Error GoTo ErrSolicitudINA
        sArchivo = ""
        Dim sLineas As String
        Dim sTmp As String

        sLineas = "Error al enviar la solicitud del programa a un archivo"

        sTmp = "[Programa]"
        sTmp &= vbCrLf & "Programa=ZenroRel"
        sTmp &= vbCrLf & "Clave=ZenroRel2026"
        ' Uses the same padded version format as the text summary, so both outputs report the same
        ' string.
        sTmp &= vbCrLf & "Version=" & Format(My.Application.Info.Version.Major, "0") & "." _
            & Format(My.Application.Info.Version.Minor, "00") & "." _
            & Format(My.Application.Info.Version.Build, "00") & "." _
            & Format(My.Application.Info.Version.MinorRevision, "00")
        sTmp &= vbCrLf & "TipoSeguridad=ZenroRel2026"
        sTmp &= vbCrLf & vbCrLf & "[Registro]"
        sTmp &= vbCrLf & "RegistradoA=" & txSol_Nom.Text
        sTmp &= vbCrLf & "RFC=" & txSol_RFC.Text
        sTmp &= vbCrLf & "Calle=" & txSol_Calle.Text
        sTmp &= vbCrLf & "NoExt=" & txSol_NoExt.Text
        sTmp &= vbCrLf & "NoInt=" & txSol_NoInt.Text
        sTmp &= vbCrLf & "Colonia=" & txSol_Col.Text

        sTmp &= vbCrLf & "Municipio=" & txSol_Mun.Text
        sTmp &= vbCrLf & "Ciudad=" & txSol_Cd.Text
        sTmp &= vbCrLf & "Estado=" & txSol_Edo.Text
        sTmp &= vbCrLf & "CP=" & txSol_CP.Text
        sTmp &= vbCrLf & "Telefono=" & txSol_Tel.Text
        sTmp &= vbCrLf & "Correo=" & txSol_EMail.Text
        sTmp &= vbCrLf & "Contacto=" & txSol_Contacto.Text
        sTmp &= vbCrLf & "Giro=" & txSol_Giro.Text
        sTmp &= vbCrLf & vbCrLf & "[DatosPago]"
        Dim sTmp1 As String
        ' Same distributor rule as the save routine: the model distributor by name, otherwise the
        ' typed text.
        If cbFA_Dist.Text = "DISTRIBUIDORA MODELO" Then
            sTmp1 = "DISTRIBUIDORA MODELO"
        Else
            sTmp1 = txFA_Dist.Text
        End If
        sTmp &= vbCrLf & "Distribuidor=" & sTmp1
        sTmp &= vbCrLf & "FormaDePago=" & cbFA_FormaDePago.Text
        sTmp &= vbCrLf & "FechaFact=" & txFA_FechaPago.Text
        sTmp &= vbCrLf & "NumeroFact=" & txFA_NoFact.Text
        sTmp &= vbCrLf & "Deposito=" & txFA_Importe.Text

        Exit Sub
ErrSolicitudINA:
        sLineas &= vbCrLf & "Error # " & Err().Number & "; " & Err().Description
        MsgBox(sLineas, MsgBoxStyle.Critical, Me.Text)
    End Sub

    ''' <summary>
    ''' Registers the current machine in the server's shared INI file so a network terminal can be
    ''' installed against the server's request. The method writes a verification entry, claims or
    ''' reuses a "TermN" slot, and stores the current request code under the machine's name.
    ''' </summary>
    Private Sub pfaPasarSolicitudServidor()
        'Esta seccion se utiliza para realizar el automatismo de installar las versiones Red de las terminales
        'En este evento se realiza la verificacion del codigo de autorizacion de la Solicitud del servidor
        On Error GoTo errPasarSol
        Const iMaxTerminales As Integer = 200

        'Comenzar verificando la PC que esta solicitando el acceso
        Dim sMachineName As String
        ' Spaces in the machine name become underscores, so "PC CAJA 1" is stored as "PC_CAJA_1"
        ' and matched in that form later.
        sMachineName = Environment.MachineName

        'Validar que el nombre de la computadora no tenga espacios, si tienen espacios el nombre de las terminales se
        ' va a convertir cambiando el invervalo por guiones bajos
        Dim sTerminal As String
        sMachineName = sMachineName.Replace(" ", "_")

        sTerminal = sMachineName & "_" & pffFecha(Now(), "FLA", True)
        ' This first write is a test: when it fails, the shared file or folder is taken as
        ' read-only and the application is ended with End.
        If Not pfwIni_Guardar(sArchivoRed, "Terminales", "ACE_Verificacion", sTerminal, True) Then
            MsgBox("El archivo de captura de las terminales es de solo lectura y es posible que la carpeta DalraVia del SERVIDOR tambien lo sea." &
                   vbCrLf & "Deberá verificar que la carpeta compartida DalraVia en el servidor tenga la opción de que los usuarios de la red cambien los archivos.", MsgBoxStyle.Critical, Me.Text)
            End
        End If

        Dim iCiclo As Long = 1
        sTerminal = ""
        ' Scans Term1, Term2 and so on until it finds this machine's name or the first empty slot,
        ' writing the name into the empty slot when one is found.
        While sTerminal = ""
            sTerminal = pfwIni_Leer(sArchivoRed, "Terminales", "Term" & Format(iCiclo, "0"), "")
            If sTerminal = sMachineName Then ' La máquina ya existe
                Exit While
            End If
            If sTerminal = "" Then ' La máquina no existe, solamente se posicionó en el primer renglón vacío, ENCONTRADO
                pfwIni_Guardar(sArchivoRed, "Terminales", "Term" & Format(iCiclo, "0"), sMachineName, False)
                Exit While
            End If
            iCiclo += 1
            ' At most 200 slots are scanned; after a full scan iCiclo is 201.
            If iCiclo > iMaxTerminales Then ' Ya no hay renglones, el archivo esta lleno
                Exit While
            End If
        End While

        ' Guardar de todas maneras el último renglón vacío con el equipo, aunque se haya llenado el archivo
        pfwIni_Guardar(sArchivoRed, "Terminales", "Term" & Format(iCiclo, "0"), sMachineName, False)

        ' Guardar el código de solicitud para que en siguientes ejecuciones de terminales se verifique y no se
        ' pida el código de solicitud del servidor
        pfwIni_Guardar(sArchivoRed, "RegistroTerminales", "EquipoS_" & sMachineName, sSolicitud, True)

        Exit Sub
' Any runtime error in the steps above ends here with a single generic message, and no later step
' runs.
errPasarSol:
        MsgBox("Error al verifcar el código de solicitud de autorización de uso." & vbCrLf _
            & "Error # " & Err().Number & "; " & Err().Description, MsgBoxStyle.Critical, "Solicitud de Autorización de Uso")

    End Sub

    ''' <summary>
    ''' Copies the server's registration data from the shared INI file into the terminal's registry
    ''' key so both installs carry the same data. Returns True when the INI file has no RegistradoA
    ''' value, which leaves the key unchanged, and False after copying.
    ''' </summary>
    Private Function pfaVerifDatosServidor(ByVal regKey As Microsoft.Win32.RegistryKey) As Boolean

        'Esta seccion se utiliza para realizar el automatismo de installar las versiones Red de las terminales
        ' Obtener los datos del servidor, esto se hace para que no existan cambios en la informacion que provenga
        ' de un servidor de versión red, los archivos INI del servidor deberán ser la base para los datos de
        ' ambas solicitudes si es que existieran
        Dim sTmp As String
        sTmp = pfwIni_Leer(sArchivoRed, "Registro", "RegistradoA", "")
        If sTmp = "" Then
            Return True
        End If

        Dim sNombreCampo As String

        regKey.SetValue("RegistradoA", sTmp)

        ' The loop index picks each field name in turn; RegistradoA is handled above and is not in
        ' this list.
        For iCiclo = 1 To 18
            Select Case iCiclo
                Case 1
                    sNombreCampo = "RFC"
                Case 2
                    sNombreCampo = "Calle"
                Case 3
                    sNombreCampo = "NoExt"
                Case 4
                    sNombreCampo = "NoInt"
                Case 5
                    sNombreCampo = "Colonia"
                Case 6
                    sNombreCampo = "Municipio"
                Case 7
                    sNombreCampo = "Ciudad"
                Case 8
                    sNombreCampo = "Estado"
                Case 9
                    sNombreCampo = "CP"
                Case 10
                    sNombreCampo = "Telefono"
                Case 11
                    sNombreCampo = "Correo"
                Case 12
                    sNombreCampo = "Giro"
                Case 13
                    sNombreCampo = "Contacto"
                Case 14
                    sNombreCampo = "Distribuidor"
                Case 15
                    sNombreCampo = "FormaDePago"
                Case 16
                    sNombreCampo = "FechaFact"
                Case 17
                    sNombreCampo = "NumeroFact"
                Case 18
                    sNombreCampo = "Deposito"
            End Select
            sTmp = pfwIni_Leer(sArchivoRed, "Registro", sNombreCampo, "")
            ' Indexes 16 to 18 (FechaFact, NumeroFact, Deposito) keep any value already in the
            ' registry by clearing the INI value; a missing registry value counts as empty and is
            ' filled from the INI.
            If iCiclo > 15 Then
                If regKey.GetValue(sNombreCampo) <> "" Then
                    sTmp = ""
                End If
            End If
            ' The distributor is always written. An empty value or the model distributor selects
            ' combo item 0 and stores its text; any other name selects item 1 and stores the INI
            ' value.
            If sNombreCampo = "Distribuidor" Then
                If sTmp = "" Or sTmp = "DISTRIBUIDORA MODELO" Then
                    cbFA_Dist.SelectedIndex = 0
                    sTmp = cbFA_Dist.Text
                Else
                    cbFA_Dist.SelectedIndex = 1
                End If
                regKey.SetValue(sNombreCampo, sTmp)
            Else
                ' Other fields are written only when the INI has a value, so an empty INI entry
                ' never blanks the registry.
                If sTmp <> "" Then
                    regKey.SetValue(sNombreCampo, sTmp)
                End If
            End If
        Next

        ' Comprobar la forma de pago
        subVerifFormaDePago()

        Return False
    End Function

    ''' <summary>
    ''' Switches the form between the code panel and the send-request panel, showing only the
    ''' buttons that belong to each. It then resizes the form to fit the visible panel.
    ''' </summary>
    Private Sub subVerificarCodigos()
        'Este es el evento que genera el mostrar unos controles y esconder otros y viceversa
        panelCodigo.Visible = chkMostrarSolicitud.Checked
        panelEnviarSolicitud.Visible = Not chkMostrarSolicitud.Checked

        cmdValidar.Visible = chkMostrarSolicitud.Checked
        cmdTexto.Visible = chkMostrarSolicitud.Checked
        cmdPDF.Visible = chkMostrarSolicitud.Checked
        cmdCorreo.Visible = chkMostrarSolicitud.Checked

        cmdEnviarSolicitud.Visible = Not chkMostrarSolicitud.Checked

        ' The height is the visible panel's bottom plus 35; for a panel at Top 300 with Height 200
        ' the form becomes 535 high.
        Me.Height = If(chkMostrarSolicitud.Checked, panelCodigo.Top + panelCodigo.Height, panelEnviarSolicitud.Top + panelEnviarSolicitud.Height) + 35
    End Sub

    ''' <summary>
    ''' With inicial True it starts the waiting state: resets iVerificacion to 3 and fVerificacion
    ''' to 1900-01-01, and sets both busy flags. In every call it then syncs the message and buttons
    ''' to enEsperaAutoriza.
    ''' </summary>
    Private Sub subEnEsperaAutoriza(ByVal inicial As Boolean)
        If inicial Then
            iVerificacion = 3
            fVerificacion = New Date(1900, 1, 1)
            boEnProceso = True
            enEsperaAutoriza = True

            lbEnEspera.Text = "Creando solicitud para enviar a www.dalravia.com.mx"
        End If
        lbEnEspera.Visible = enEsperaAutoriza
        cmdEnviarSolicitud.Enabled = Not enEsperaAutoriza
        cmdEnviarSolicitud2.Enabled = Not enEsperaAutoriza
        cmdEnviarSolicitud2.Visible = Not enEsperaAutoriza
        ' Leaving the waiting state clears boEnProceso and stops both timers, so callers set
        ' enEsperaAutoriza to False before calling with False.
        If enEsperaAutoriza = False Then
            If boEnProceso Then boEnProceso = False
            If Timer1.Enabled Then Timer1.Enabled = False
            If Timer2.Enabled Then Timer2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the request object sent to the authorization service from the form, the registry key
    ''' and the installation type. On any failure it shows a message, ends the waiting state and
    ''' returns Nothing.
    ''' </summary>
    Private Function subCrearSolicitud() As DatosSolicitud
        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", True)
        If regKey Is Nothing Then
            MsgBox("No ha sido posible crear el registro de la aplicación, es posible que no tenga permisos de administrador para crear el registro", MsgBoxStyle.Critical, "Envío de solicitud al servidor de DalraVia")
            enEsperaAutoriza = False
            subEnEsperaAutoriza(False)
            Return Nothing
        End If

        Dim sDeviceIdS As String
        Dim sDeviceIdSAnt As String
        Dim sTipoSolicitud As String

        sDeviceIdS = regKey.GetValue("DeviceId")
        sDeviceIdSAnt = regKey.GetValue("DeviceIdAnt")

        ' A missing DeviceId is generated once from the name, RFC and request code and saved, so
        ' later requests reuse it.
        If String.IsNullOrEmpty(sDeviceIdS) Then
            Dim oWs As New modACE_WS
            sDeviceIdS = oWs.pfrACE_WS_DeviceKey(txSol_Nom.Text, txSol_RFC.Text, sSolicitud, "", True)
            regKey.SetValue("DeviceId", sDeviceIdS)
        End If
        ' The previous DeviceId is taken from the ZenroRel_100 key only when the current key
        ' lacks one. It is not stored back, so this lookup runs on every request.
        If String.IsNullOrEmpty(sDeviceIdSAnt) Then
            Dim regKeyAux As Microsoft.Win32.RegistryKey
            regKeyAux = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_100", False)
            If regKeyAux IsNot Nothing Then
                sDeviceIdSAnt = regKeyAux.GetValue("DeviceId")
                regKeyAux.Close()
            End If
        End If

        ' The key is closed before the type check, so the error path below does not need to close
        ' it.
        regKey.Close()
        ' Maps the installation type to a three-letter request type; both RED-EDUCACION and
        ' MAESTRO-EDUCACION map to "EDR", and any unknown type ends the request.
        Select Case AP_TipoAuto
            Case "SERVIDOR" : sTipoSolicitud = "SRV"
            Case "EDUCACION" : sTipoSolicitud = "EDU"
            Case "ALUMNO-EDUCACION" : sTipoSolicitud = "EDA"
            Case "RED-EDUCACION", "MAESTRO-EDUCACION" : sTipoSolicitud = "EDR"
            Case "RED" : sTipoSolicitud = "RED"
            Case Else
                MsgBox("El programa no ha sido instalado debidamente, Favor de Verificar..." & vbCrLf _
                       & "Error en los datos del registro de Windows, verificación # 1-B", MsgBoxStyle.Critical, "Envío de solicitud al servidor de DalraVia")
                enEsperaAutoriza = False
                subEnEsperaAutoriza(False)
                Return Nothing
        End Select

        Dim oDatosSolicitud As New DatosSolicitud
        oDatosSolicitud.RegistradoA = txSol_Nom.Text
        oDatosSolicitud.Rfc = txSol_RFC.Text
        oDatosSolicitud.RegimenFiscal = ""
        oDatosSolicitud.Cp = txSol_CP.Text
        oDatosSolicitud.AppId = "CExp"
        oDatosSolicitud.Version = 2026
        ' DeviceId joins the fixed prefix, the year and the request code, for example "CExp.2026."
        ' followed by the sSolicitud value.
        oDatosSolicitud.DeviceId = String.Format("{0}.{1}.{2}", "CExp", 2026, sSolicitud)
        oDatosSolicitud.DeviceIdS = sDeviceIdS
        oDatosSolicitud.DeviceIdSAnt = sDeviceIdSAnt
        oDatosSolicitud.TipoSolicitud = sTipoSolicitud
        oDatosSolicitud.Solicitud = sSolicitud
        oDatosSolicitud.DatoSolicitud = "DSA-2023"
        oDatosSolicitud.Mensaje = ""
        ' Equipo takes the raw machine name with any spaces intact, unlike the underscored form
        ' written to the terminal list.
        oDatosSolicitud.Equipo = Environment.MachineName
        Return oDatosSolicitud
    End Function

#End Region

End Class

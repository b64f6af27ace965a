Option Explicit On

Imports Microsoft.Win32

Public Class frmAY_AcercaDe

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click

        Me.Close()

    End Sub

    Private Sub frmAY_AcercaDe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim pstrCadena As String

        Me.Text = "Acerca de ZenroRel v " & Format(2026.0, "0.00")
        Me.lb02.Text = "ZenroRel v " & Format(2026.0, "0.00")
        Me.lb03.Text = "Av. Ejemplo No. 100, Col. Centro" & vbNewLine _
                      & "Ciudad Ejemplo, Estado   C.P. 00000" & vbNewLine & "Tel. (00) 0000-0000, 0000-0001"

        pstrCadena = "© 2015"
        If #1/8/2026#.Year > 2015 Then
            pstrCadena = pstrCadena & " - " & #1/8/2026#.Year
        End If
        pstrCadena = pstrCadena & "   Servicios Fiscales Delta, S.A. de C.V."
        If #1/8/2026#.Year > 2015 Then
            pstrCadena = pstrCadena & vbNewLine & "Derechos Reservados"
        Else
            pstrCadena = pstrCadena & ", Derechos Reservados"
        End If
        Me.lb04.Text = pstrCadena

        Me.lbTipoInst.Text = "Tipo de Instalación: "
        ' Known installation codes become a readable suffix; any other code, including an empty
        ' one, is appended unchanged.
        Select Case modDef.AP_TipoAuto
            Case "EDUCACION" : Me.lbTipoInst.Text = Me.lbTipoInst.Text & " PARA EDUCACION"
            Case "RED-EDUCACION" : Me.lbTipoInst.Text = Me.lbTipoInst.Text & " PARA EDUCACION - TERMINAL DE RED"
            Case "ALUMNO-EDUCACION" : Me.lbTipoInst.Text = Me.lbTipoInst.Text & " PARA EDUCACION - ALUMNOS"
            Case "MAESTRO-EDUCACION" : Me.lbTipoInst.Text = Me.lbTipoInst.Text & " PARA EDUCACION - TERMINAL MAESTROS"
            Case "RED" : Me.lbTipoInst.Text = Me.lbTipoInst.Text & "TERMINAL DE RED"
            Case Else : Me.lbTipoInst.Text = Me.lbTipoInst.Text & modDef.AP_TipoAuto
        End Select

        ' SI EXISTE EL NOMBRE DEL FABRICANTE, SE SACA INFORMACION DEL MISMO
        Dim k As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalraVia\ZenroRel_2026", False)
        ' The key is opened read-only; when it does not exist the form reports an unregistered
        ' program, otherwise the RegistradoA value is shown and the key is closed once read.
        If k Is Nothing Then
            Me.lbRegistradoA.Text = "Programa sin registrar"

        Else
            Me.lbRegistradoA.Text = k.GetValue("RegistradoA")
            k.Close()
        End If
        pstrCadena = modDef.AP_Autoriza
        If pstrCadena = "" Then
            pstrCadena = "Programa sin autorización de uso"
        Else
            ' Groups the code in blocks of four separated by hyphens, with everything after
            ' position 16 in the last block: ABCDEFGHIJKLMNOPQRST becomes
            ' ABCD-EFGH-IJKL-MNOP-QRST, while a short code ABCDEF gives ABCD-EF--- because Mid
            ' returns empty text past the end.
            pstrCadena = Mid(pstrCadena, 1, 4) & "-" & Mid(pstrCadena, 5, 4) & "-" & Mid(pstrCadena, 9, 4) & "-" & Mid(pstrCadena, 13, 4) & "-" & Mid(pstrCadena, 17)
        End If
        Me.lbAutoriza.Text = pstrCadena

        ' Minor and build are padded to two digits, so version 3.5.7 reads 3.05.07.
        pstrCadena = "Versión: " & Format(My.Application.Info.Version.Major(), "0") & "." & Format(My.Application.Info.Version.Minor(), "00") & "." & Format(My.Application.Info.Version.Build(), "00")
        pstrCadena = pstrCadena & vbNewLine & pffFecha(#1/8/2026#, "FSL", True)
        Me.lbVersion.Text = pstrCadena


        ' Calling the resize handler directly applies the layout after the labels are filled,
        ' without waiting for the form to change size.
        frmAY_AcercaDe_Resize(sender, e)

    End Sub

    Private Sub frmAY_AcercaDe_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim pdblAncho As Double

        ' Usable width runs from Panel1's left edge to 15 pixels short of the form's right edge,
        ' and the wide panels are stretched to end there.
        pdblAncho = Me.Width - Me.Panel1.Left - 15
        Me.Panel2.Width = pdblAncho - Me.Panel2.Left
        Me.Panel3.Width = Me.Panel2.Width
        Me.Panel10.Width = Me.Panel2.Width

        Me.Panel4.Width = pdblAncho - Me.Panel4.Left
        Me.Panel5.Width = Me.Panel4.Width
        ' Panel5 is split into two columns with a 10-pixel gap: for a width of 410 each column is
        ' 200, the left ones keep their position and the right ones start at 210.
        pdblAncho = Me.Panel5.Width / 2
        pdblAncho = pdblAncho - 5
        Me.Panel6.Width = pdblAncho
        Me.Panel7.Width = pdblAncho
        Me.Panel7.Left = Me.Panel5.Width - pdblAncho
        Me.Panel8.Width = pdblAncho
        Me.Panel9.Width = pdblAncho
        Me.Panel9.Left = Me.Panel7.Left

        pdblAncho = Me.Panel5.Width
        Me.Panel11.Width = pdblAncho
        Me.Panel12.Width = pdblAncho
        Me.Panel13.Width = pdblAncho

        Me.Panel14.Width = pdblAncho
        ' Centres the OK button under Panel5: with a width of 410 and a button of 80, its left
        ' edge is 165.
        pdblAncho = pdblAncho - Me.cmdAceptar.Width
        pdblAncho = pdblAncho / 2
        Me.cmdAceptar.Left = pdblAncho

    End Sub
    Private Sub ll01_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ll01.LinkClicked, ll02.LinkClicked, ll05.LinkClicked
        Dim pobjLinkL As LinkLabel
        Dim pstrNavega As String

        ' Any error, for example when the page cannot be opened, is skipped so the cursors are
        ' still reset.
        On Error Resume Next

        pobjLinkL = CType(sender, LinkLabel)
        pobjLinkL.LinkVisited = True
        pstrNavega = pobjLinkL.Text
        ' The sender's name picks the address, and any other sender leaves without navigating.
        Select Case pobjLinkL.Name
            Case ll02.Name : pstrNavega = "https://www.ejemplo-norte.example/"
            Case ll01.Name : pstrNavega = "http://www.ejemplo-sur.example/"
            Case ll05.Name : pstrNavega = "http://www.ejemplo-sur.example/zenrorel.html"
            Case Else : Exit Sub
        End Select

        Me.Cursor = Cursors.WaitCursor
        pobjLinkL.Cursor = Cursors.WaitCursor
        pfw_Archivo_Abrir(pstrNavega)
        Me.Cursor = Cursors.Default
        pobjLinkL.Cursor = Cursors.Default

    End Sub

    Private Sub ll03_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ll03.LinkClicked, ll04.LinkClicked
        ' SE ABRE FORMULARIO DE UTILIERIAS REDACTAR CORREOS
        If Application.OpenForms.OfType(Of Form).Contains(frmUT_CorreoACE) Then
            frmUT_CorreoACE.Select()
        Else
            frmUT_CorreoACE.MdiParent = frmAP_Menu
            frmUT_CorreoACE.Show()
        End If
    End Sub

    Private Sub lbVersion_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbVersion.DoubleClick
        Dim pstrVersionFecha As String
        Dim pintRev As Integer

        pstrVersionFecha = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
        pintRev = InStrRev(pstrVersionFecha, ".", -1, CompareMethod.Text)
        If pintRev > 0 Then
            pstrVersionFecha = Mid(pstrVersionFecha, pintRev + 1)
            pintRev = CInt(pstrVersionFecha)
            pstrVersionFecha = "." & Format(pintRev, "00")

        End If
        pstrVersionFecha = "Versión: " & Format(My.Application.Info.Version.Major(), "0") & "." & Format(My.Application.Info.Version.Minor(), "00") & "." & Format(My.Application.Info.Version.Build(), "00") & pstrVersionFecha

        pstrVersionFecha = pstrVersionFecha & vbNewLine & "Fecha Ver: " & pffFecha(#12/12/2024#, "FSL", True) & vbNewLine & "Fecha Act: " & pffFecha(#1/8/2026#, "FSL", True)
        Me.lbVersion.Text = pstrVersionFecha

        ' The label grows to fit the three lines of version and dates.
        Me.lbVersion.Height = 50
    End Sub

    Private Sub pic01_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic01.DoubleClick, lbTipoInst.DoubleClick
        ' Only a Yes answer goes on to the modal registration dialog.
        If MsgBox("¿ Desea modificar los datos de la instalación del programa ?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "ZenroRel") <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        frmREG_Alta.ShowDialog()
    End Sub

End Class

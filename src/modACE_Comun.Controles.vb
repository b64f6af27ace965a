' Provides helpers for Windows Forms input controls. One recolours a caption label (and optionally
' a second control) and can select a text box's whole text. One sets a text box's enabled state,
' tab stop, colours and caret from a flag plus override codes. One checks the date typed into a
' control against bounds and writes it back formatted. None of the three calls another; the date
' check reports through ByRef flags instead of exceptions, and every routine runs under On Error
' Resume Next, so a failing statement is skipped and the rest still runs.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.Math
Imports ACE

Imports System.Text.Encoding
Imports Newtonsoft.Json
Imports System.Net.Http
Partial Module modACE_Comun

    ''' <summary>
    ''' sTipo selects a colour pair; an unrecognised code leaves the label as it is. The default
    ''' "B/Az" gives white text on navy. "Neg", "Az", "Am", "Az2" and "Am2" set only ForeColor and
    ''' keep the label's current background.
    ''' </summary>
    Sub pfcTx_Foco(lb As System.Windows.Forms.Label, _
                   Optional ByVal sTipo As String = "B/Az", _
                   Optional ByVal boSelec As Boolean = False, _
                   Optional ByVal tx As System.Windows.Forms.TextBox = Nothing, _
                   Optional ByVal boLB2 As Boolean = False, _
                   Optional ByVal lb2 As System.Windows.Forms.Control = Nothing, _
                   Optional ByVal byNegritasLB As Byte = 0, _
                   Optional ByVal byNegritasTB As Byte = 0)
        On Error Resume Next

        If Not lb Is Nothing Then
            Select Case sTipo
                Case "B/N"
                    lb.BackColor = Color.Black
                    lb.ForeColor = Color.White
                Case "Am/N"
                    lb.BackColor = Color.Black
                    lb.ForeColor = Color.Yellow
                Case "Az/G"
                    lb.BackColor = Color.LightGray
                    lb.ForeColor = Color.Navy
                Case "Neg"
                    lb.ForeColor = Color.Black
                Case "Az"
                    lb.ForeColor = Color.Navy
                Case "B/Az"
                    lb.BackColor = Color.Navy
                    lb.ForeColor = Color.White
                Case "Am/Az"
                    lb.BackColor = Color.Navy
                    lb.ForeColor = Color.Yellow
                Case "N/G"
                    lb.BackColor = Color.LightGray
                    lb.ForeColor = Color.Black
                Case "G/Az"
                    lb.BackColor = Color.Navy
                    lb.ForeColor = Color.LightGray
                Case "G3/Az"
                    lb.BackColor = Color.Navy
                    lb.ForeColor = Color.Gray
                Case "Az/Gf"
                    lb.BackColor = Color.SlateGray
                    lb.ForeColor = Color.Navy
                Case "B/V"
                    lb.BackColor = Color.LightGreen
                    lb.ForeColor = Color.White
                Case "B/G2"
                    lb.BackColor = Color.Gray
                    lb.ForeColor = Color.White
                Case "Am"
                    lb.ForeColor = Color.Yellow
                Case "Az/Gc"
                    lb.BackColor = Color.LightGray
                    lb.ForeColor = Color.Navy
                Case "N/B"
                    lb.BackColor = Color.White
                    lb.ForeColor = Color.Black
                Case "Az2"
                    lb.ForeColor = Color.Blue
                Case "Am2"
                    lb.ForeColor = Color.GreenYellow
                Case "Az/Azc"
                    lb.BackColor = Color.LightBlue
                    lb.ForeColor = Color.Navy
            End Select
        End If

        If byNegritasLB > 0 Then
        End If

        ' Starting at 0 with the full text length highlights everything, so the next keystroke
        ' replaces the old value. This needs tx; when tx is Nothing these statements fail and are
        ' skipped.
        If boSelec Then
            tx.SelectionStart = 0
            tx.SelectionLength = tx.Text.Length
            If byNegritasTB > 0 Then
            End If
        Else
            If byNegritasTB > 0 Then
            End If
        End If

        ' Runs after lb has been recoloured, so lb2 mirrors whichever pair sTipo produced.
        If boLB2 And Not lb2 Is Nothing Then
            lb2.BackColor = lb.BackColor
            lb2.ForeColor = lb.ForeColor
            If byNegritasLB > 0 Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' boActivado drives the enabled state and, unless an override code says otherwise, the tab
    ''' stop and colours. Each property is written only when it differs from the wanted value.
    ''' </summary>
    Sub pfcTx_Chk(tx As TextBox, ByVal boActivado As Boolean, _
                    Optional ByVal byConFoco As Byte = 0, _
                    Optional ByVal byModColor As Byte = 0, _
                    Optional ByVal byModFondo As Byte = 0, _
                    Optional ByVal byDesSeleccionar As Byte = 0)
        On Error Resume Next

        If tx.Enabled = Not boActivado Then
            tx.Enabled = boActivado
        End If

        ' byConFoco 2 forces TabStop on and 1 forces it off. Any other value makes TabStop follow
        ' boActivado.
        If byConFoco <> 1 And byConFoco <> 2 Then
            If tx.TabStop <> boActivado Then
                tx.TabStop = boActivado
            End If
        ElseIf byConFoco = 2 Then
            If tx.TabStop = False Then
                tx.TabStop = True
            End If
        ElseIf tx.TabStop = True Then
            tx.TabStop = False
        End If

        ' byModFondo 3, 4 and 5 force white, light gray or gray whatever boActivado is, and 1
        ' leaves the background untouched. Other values mean white when enabled and light gray
        ' when disabled, e.g. byModFondo 0 with boActivado False gives LightGray.
        If byModFondo = 3 Then
            If tx.BackColor <> Color.White Then tx.BackColor = Color.White
        ElseIf byModFondo = 4 Then
            If tx.BackColor <> Color.LightGray Then tx.BackColor = Color.LightGray
        ElseIf byModFondo = 5 Then
            If tx.BackColor <> Color.Gray Then tx.BackColor = Color.Gray
        ElseIf byModFondo <> 1 Then
            If boActivado Then
                If tx.BackColor <> Color.White Then tx.BackColor = Color.White
            Else
                If tx.BackColor <> Color.LightGray Then tx.BackColor = Color.LightGray
            End If
        End If

        ' byModColor follows the same scheme: 3 forces black, 4 forces navy, 1 leaves the text
        ' colour alone, and otherwise it is black when enabled and navy when disabled.
        If byModColor = 3 Then
            If tx.ForeColor <> Color.Black Then tx.ForeColor = Color.Black
        ElseIf byModColor = 4 Then
            If tx.ForeColor <> Color.Navy Then tx.ForeColor = Color.Navy
        ElseIf byModColor <> 1 Then
            If boActivado Then
                If tx.ForeColor <> Color.Black Then tx.ForeColor = Color.Black
            Else
                If tx.ForeColor <> Color.Navy Then tx.ForeColor = Color.Navy
            End If
        End If

        ' Putting SelectionStart at the text length moves the caret to the end, where no
        ' characters remain to be selected.
        If byDesSeleccionar = 1 Then
            tx.SelectionStart = Len(tx.Text)
        End If
    End Sub

    ''' <summary>
    ''' Returns the accepted date and rewrites the control's text in sFormat. Exits through sSalir
    ''' return the default Date (Date.MinValue), because no value is assigned on those paths.
    ''' boSalir True means nothing needed checking; boCancel True means the entry was rejected after
    ''' a message.
    ''' </summary>
    Function pfcTB_Fecha_Validar(ctrFecha As Control, fValor As Date, _
                                  sFormat As String, fValorMax As Date, fValorMin As Date, _
                                  sMsgMax As String, sMsgMin As String, sTitMsg As String, _
                                  ByRef boCancel As Boolean, _
                                  ByRef boSalir As Boolean, _
                                  fFechaDef As Date, ByRef boEnProceso As Boolean, _
                                  Optional ByVal boCeroCancel As Boolean = False) As Date

        On Error Resume Next
        Dim fsalida As Date
        ' Both flags are reset first, so values left by an earlier call never carry over.
        boSalir = True
        boCancel = False

        If Not ctrFecha.Enabled Then
            GoTo sSalir
        End If
        If ctrFecha.Text = "-" And Mid(sFormat, Len(sFormat) - 1, 1) = "-" Then
            GoTo sSalir
        End If
        ' Text that already equals the formatted fValor needs no check, but only when fValor is
        ' set; an unset previous value still goes through validation.
        If ctrFecha.Text = pffFecha(fValor, sFormat, True) And fValor <> Date.MinValue Then
            GoTo sSalir
        End If

        boSalir = False
        ' boEnProceso stays True while the checks and messages run, and is cleared on every exit
        ' path below.
        boEnProceso = True

        ' Blank, "-" and "0" count as no date. With boCeroCancel the entry is rejected with the
        ' sMsgMin message; otherwise fFechaDef is used.
        If ctrFecha.Text <> vbNullString And ctrFecha.Text <> "-" And ctrFecha.Text <> "0" Then
            fsalida = CVFecha(ctrFecha.Text)

            ' With no fValorMax, any date after 1/1/2050 is rejected, except exactly 12/31/2099.
            ' For example, 3/5/2060 fails while 12/31/2099 passes.
            If fValorMax = Date.MinValue Then
                If fsalida > #1/1/2050# And _
                     fsalida <> #12/31/2099# Then
                    MsgBox(sMsgMax & " no puede ser mayor que el 1º de Enero del 2050, Favor de Verificar... ", MsgBoxStyle.Information, sTitMsg)
                    GoTo sError
                End If
            Else
                If fsalida > fValorMax Then
                    MsgBox(sMsgMax & ", Favor de Verificar... ", MsgBoxStyle.Information, sTitMsg)
                    GoTo sError
                End If
            End If

            ' With no fValorMin, the floor is 1/1/1950; with one, the caller's sMsgMin text is
            ' shown as is.
            If fValorMin = Date.MinValue Then
                If fsalida < #1/1/1950# Then
                    MsgBox(sMsgMin & " no puede ser menor que el 1º de Enero del 1950, Favor de Verificar... ", MsgBoxStyle.Information, sTitMsg)
                    GoTo sError
                End If
            Else
                If fsalida < fValorMin Then
                    MsgBox(sMsgMin & ", Favor de Verificar... ", MsgBoxStyle.Information, sTitMsg)
                    GoTo sError
                End If
            End If

        ElseIf boCeroCancel Then
            MsgBox(sMsgMin & ", Favor de Verificar... ", MsgBoxStyle.Information, sTitMsg)
            GoTo sError
        Else
            fsalida = fFechaDef
        End If

        ' Writing the value back normalises what the user typed. On the fFechaDef path it also
        ' shows the default date.
        ctrFecha.Text = pffFecha(fsalida, sFormat, True)
        boEnProceso = False
        Return fsalida

        Exit Function

' Rejections set boCancel and then share the sSalir cleanup, so boEnProceso is always cleared.
sError:
        boCancel = True
        GoTo sSalir
sSalir:
        boEnProceso = False
        Exit Function
    End Function

End Module

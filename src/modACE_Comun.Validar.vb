Option Strict Off
Option Explicit On

Partial Module modACE_Comun

    ''' <summary>
    ''' Number twin of pfcTB_Fecha_Validar. Reads the number typed in ctr, checks it against dMax and
    ''' dMin, rewrites the text with pffNum(value, sFormato) and returns the value. boPorc: a number
    ''' typed without "%" is a percent, so "10" reads 0.10 (with "%" CVDoble already divides).
    ''' boSalir stays True when there is nothing to check (disabled box, view state, text unchanged);
    ''' boCancel is True when the value is refused (the caller keeps the focus).
    ''' </summary>
    Function pfcTB_Num_Validar(ctr As TextBox, dValor As Double, sFormato As String, boPorc As Boolean,
                               dMax As Double, dMin As Double, sMsgMax As String, sMsgMin As String, sTitulo As String,
                               ByRef boCancel As Boolean, ByRef boSalir As Boolean, ByRef boEnProceso As Boolean,
                               iEstado As Integer) As Double
        boSalir = True
        boCancel = False
        If Not ctr.Enabled Or iEstado = 0 Then Return dValor
        If ctr.Text = pffNum(dValor, sFormato) Then Return dValor

        boSalir = False
        boEnProceso = True
        Dim sTexto As String = Trim(ctr.Text)
        Dim dSalida As Double = 0
        If sTexto <> "" And sTexto <> "-" Then
            dSalida = CVDoble(sTexto)
            If boPorc And InStr(sTexto, "%") = 0 Then dSalida = dSalida / 100
        End If

        If dSalida > dMax Then
            MsgBox(sMsgMax & ", Favor de Verificar... ", MsgBoxStyle.Information, sTitulo)
            boCancel = True
        ElseIf dSalida < dMin Then
            MsgBox(sMsgMin & ", Favor de Verificar... ", MsgBoxStyle.Information, sTitulo)
            boCancel = True
        Else
            ctr.Text = pffNum(dSalida, sFormato)
        End If
        boEnProceso = False
        Return If(boCancel, dValor, dSalida)
    End Function

    ''' <summary>
    ''' Twin of fpTieneOpCond for arithmetic: True when the text holds + - * / or %.
    ''' </summary>
    Public Function fpTieneOpNum(sValStr As String) As Boolean
        If Len(Trim(sValStr)) = 0 Then Return False
        For Each c As Char In "+-*/%"
            If InStr(1, sValStr, c) > 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Evaluates one comparison of EvalCondicion: sIzq sOp sDer, where sOp (upper case) is = &lt;&gt;
    ''' &lt; &gt; &lt;= &gt;= AND OR and the operands are numbers (or arithmetic) or True/False.
    ''' </summary>
    Public Function EvalSoloCond(sIzq As String, sOp As String, sDer As String) As Boolean
        Dim fnValor = Function(s As String) As Double
                          s = Trim(s)
                          If StrComp(s, "True", CompareMethod.Text) = 0 Then Return -1
                          If StrComp(s, "False", CompareMethod.Text) = 0 Or s = "" Then Return 0
                          Return EvalCM(s, 0)
                      End Function
        Dim dIzq As Double = fnValor(sIzq)
        Dim dDer As Double = fnValor(sDer)
        Select Case UCase(Trim(sOp))
            Case "=" : Return dIzq = dDer
            Case "<>" : Return dIzq <> dDer
            Case "<" : Return dIzq < dDer
            Case ">" : Return dIzq > dDer
            Case "<=" : Return dIzq <= dDer
            Case ">=" : Return dIzq >= dDer
            Case "AND" : Return dIzq <> 0 And dDer <> 0
            Case "OR" : Return dIzq <> 0 Or dDer <> 0
        End Select
        Return False
    End Function

End Module

Option Strict Off
Option Explicit On

Partial Module modACE_Comun

#Region "evaluadores matemáticos tanto para FUNCFORMULA como para CALC"

    ''' <summary>
    ''' Reduces the innermost bracket group to a number until none is left, then evaluates the flat
    ''' rest. For example, "2*(3+4)" becomes "2*7" and returns 14. An unknown prefix before "(" sets
    ''' cmErr to 1 and returns 0.
    ''' </summary>
    Public Function EvalCM(sValStr As String, ByRef cmErr As Long) As Double
        ' Runtime errors are skipped, so bad input yields the result already set, 0 by default,
        ' and never an exception.
        On Error Resume Next
        Dim sStr As String
        Dim sParte As String
        Dim vPos1 As Long
        Dim vPos2 As Long
        Dim a As String
        Dim f As Double

        cmErr = 0
        EvalCM = 0
        'Variable a devolver
        'Comprobar si hay contenido
        If Len(sValStr) = 0 Then
            GoTo eEvalCME
        End If
        'Localizar primer parentesis abierto
        sStr = sValStr
        ' The last "(" together with the first ")" after it is always an innermost group, so its
        ' content holds no brackets.
        vPos1 = InStrRev(sStr, "(", , vbTextCompare)
        Do While vPos1 > 0
            'Localizar primer parentesis cerrado
            vPos2 = InStr(CInt(vPos1), sStr, ")", vbTextCompare)
            ' A missing ")" is supplied at the end, so "(1+2" counts as "(1+2)".
            If vPos2 = 0 Then
                'Error de falta parentesis
                sStr = sStr & ")"
                vPos2 = Len(sStr)
            End If
            'Extraer parte de o a evaluar
            Dim bEsIIF As Boolean
            bEsIIF = False
            sParte = ""
            If vPos1 <> 1 Then
                sParte = Mid(sStr, vPos1 - 1, 1)
                ' A group after an operator is plain arithmetic. Otherwise the three characters
                ' before "(" must read IIF in any case, so "2(3)" or "ABS(1)" ends with cmErr = 1.
                If sParte <> "+" And sParte <> "-" And sParte <> "*" And sParte <> "/" Then
                    ' With fewer than three characters before "(", sParte stays a single character
                    ' and fails the IIF test.
                    If vPos1 >= 3 Then sParte = UCase(Mid(sStr, vPos1 - 3, 3))
                    'Si no es una operción, comprueba si es una funcion conocida, y si no da error
                    If sParte <> "IIF" Then
                        cmErr = 1
                        GoTo eEvalCME
                    Else
                        ' Takes "IIF(" through ")" so the whole call is what gets replaced.
                        sParte = Mid(sStr, vPos1 - 3, vPos2 - vPos1 + 4)
                        ' Rounding to 10 decimals drops binary tails, so 0.1+0.2 is kept as 0.3
                        ' rather than 0.30000000000000004.
                        f = Math.Round(Eval_IIF_CM(sParte), 10)
                        bEsIIF = True
                    End If
                End If
            End If
            If Not bEsIIF Then
                sParte = Mid(sStr, vPos1, vPos2 - vPos1 + 1)
                f = Math.Round(EvalFunc(Mid(sParte, 2, Len(sParte) - 2)), 10)
            End If
            'Sustituye la parte evaluada por un numero
            sStr = Replace(sStr, sParte, f, 1, -1, CompareMethod.Binary)
            'Y obtener el siguiente parentesis abierto
            vPos1 = InStrRev(sStr, "(", , vbTextCompare)
        Loop
        'Evaluar oero sin parentesis
        EvalCM = EvalFunc(sStr)


eEvalCME:
        Exit Function
    End Function
    ''' <summary>
    ''' Evaluates a bracket-free expression in passes: every % first, then /, *, - and finally +,
    ''' each pass finishing before the next starts. Each step swaps "left op right" for its result
    ''' in the text.
    ''' </summary>
    Private Function EvalFunc(sValOper As String) As Double
        On Error Resume Next
        Dim sStr As String
        Dim a As String
        Dim vPos As Long, vIzq As Long, vDer As Long
        Dim vVal As Double, vDer0 As Double, vIzq0 As Double
        sStr = sValOper
        'Situacion Sustituciones
        'Eliminar blancos
        sStr = Replace(sStr, " ", "")

        'Operaciones de izq a der
        'Porcentajes
        vPos = InStrRev(sStr, "%", , vbTextCompare)
        Do While vPos > 0
            'obtener numero a la izquierda
            vIzq = fpEncuentraOper(sStr, vPos, False)
            a = Mid(sStr, vIzq, vPos - vIzq)

            vIzq0 = CS_Null(a)
            ' "200*10%" becomes "200*0.1" before the multiplication pass, giving 20.
            vVal = vIzq0 / 100
            'Sustituir
            sStr = Mid(sStr, 1, vIzq - 1) & pffNum(vVal, "DECALL", 0) & Mid(sStr, vPos + 1)
            'Siguiente porcentaje
            vPos = InStrRev(sStr, "%", , vbTextCompare)
        Loop
        ' Division and subtraction are searched from the left, so "8/4/2" is (8/4)/2 = 1.
        vPos = InStr(1, sStr, "/")
        Do While vPos > 0
            'obtener numero a la derecha
            vDer = fpEncuentraOper(sStr, vPos, True)
            a = Mid(sStr, vPos + 1, vDer - vPos)

            vDer0 = CS_Null(a)

            'obtener numero a la izquierda
            vIzq = fpEncuentraOper(sStr, vPos, False)
            a = Mid(sStr, vIzq, vPos - vIzq)

            vIzq0 = CS_Null(a)
            ' Double division by zero gives Infinity or NaN, not an error.
            vVal = vIzq0 / vDer0
            'Sustituir
            sStr = Mid(sStr, 1, vIzq - 1) & pffNum(vVal, "DECALL", 0) & Mid(sStr, vDer + 1)
            'Siguiente division
            vPos = InStr(1, sStr, "/")
        Loop
        'Multiplicaciones
        vPos = InStrRev(sStr, "*", , vbTextCompare)
        Do While vPos > 0
            'obtener numero a la derecha
            vDer = fpEncuentraOper(sStr, vPos, True)
            a = Mid(sStr, vPos + 1, vDer - vPos)
            vDer0 = CS_Null(a)
            'obener numero a la izq
            vIzq = fpEncuentraOper(sStr, vPos, False)
            a = Mid(sStr, vIzq, vPos - vIzq)
            vIzq0 = CS_Null(a)
            vVal = vDer0 * vIzq0
            'Sustituir
            sStr = Mid(sStr, 1, vIzq - 1) & pffNum(vVal, "DECALL", 0) & Mid(sStr, vDer + 1)

            'Siguiente multiplicacion
            vPos = InStrRev(sStr, "*", , vbTextCompare)
        Loop
        'Restas
        sStr = Replace(sStr, "-+", "-")
        vPos = fpPrimeraResta(sStr)
        ' Starting at 2 leaves a lone leading minus, the sign of the result, untouched.
        Do While vPos > 1
            'miro si el carater precedente es un menos
            a = Mid(sStr, vPos - 1, 1)
            ' In "5--3" the pass takes the first minus, reads "-3" as the right operand
            ' and yields 5-(-3) = 8.
            If a = "-" Then vPos = vPos - 1
            'obtener numero a la derecha
            vDer = fpEncuentraOper(sStr, vPos, True)
            a = Mid(sStr, vPos + 1, vDer - vPos)
            vDer0 = CS_Null(a)
            'obener numero a la izq
            vIzq = fpEncuentraOper(sStr, vPos, False)
            a = Mid(sStr, vIzq, vPos - vIzq)
            vIzq0 = CS_Null(a)
            vVal = vIzq0 - vDer0
            'Sustituir
            sStr = Mid(sStr, 1, vIzq - 1) & pffNum(vVal, "DECALL", 0) & Mid(sStr, vDer + 1)
            'Siguiente resta
            vPos = fpPrimeraResta(sStr)
        Loop
        'Sumas
        vPos = InStrRev(sStr, "+", , vbTextCompare)
        Do While vPos > 0
            'obtener numero a la derecha
            vDer = fpEncuentraOper(sStr, vPos, True)
            a = Mid(sStr, vPos + 1, vDer - vPos)
            vDer0 = CS_Null(a)
            'obener numero a la izq
            vIzq = fpEncuentraOper(sStr, vPos, False)
            a = Mid(sStr, vIzq, vPos - vIzq)
            vIzq0 = CS_Null(a)
            vVal = vDer0 + vIzq0
            'Sustituir
            sStr = Mid(sStr, 1, vIzq - 1) & pffNum(vVal, "DECALL", 0) & Mid(sStr, vDer + 1)

            'Siguiente suma
            vPos = InStrRev(sStr, "+", , vbTextCompare)
        Loop

        'Devolver resultado
        EvalFunc = sStr
    End Function
    ''' <summary>
    ''' Returns the position of the first minus that is a subtraction, that is one not at the start
    ''' and not right after another operator, or 0 when there is none.
    ''' </summary>
    Private Function fpPrimeraResta(sValOper As String) As Long
        Dim vPos As Long
        fpPrimeraResta = 0
        For vPos = 2 To Len(sValOper)
            If Mid(sValOper, vPos, 1) = "-" And InStr(1, "+-*/%", Mid(sValOper, vPos - 1, 1)) = 0 Then
                fpPrimeraResta = vPos
                Exit Function
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns where the operand next to the operator at lIni ends (boIzqDer True, scanning right)
    ''' or starts (False, scanning left). A minus right after the operator, at the start of the text
    ''' or after another operator is the number's sign. For example, in "2*-3" with lIni 2, scanning
    ''' right gives 4 ("-3") and scanning left gives 1.
    ''' </summary>
    Public Function fpEncuentraOper(sValOper As String, lIni As Long, boIzqDer As Boolean) As Long
        On Error Resume Next
        Dim vPos As Long
        Dim sz As String
        '=== Funcion que localiza el comienzo de un operando o termino, errañndo desde el operador
        '   hasta encontrar el principio del numero
        fpEncuentraOper = 0

        If boIzqDer Then
            'a derechas
            For vPos = lIni + 1 To Len(sValOper)
                sz = Mid(sValOper, vPos, 1)
                If sz = "+" Or sz = "*" Or sz = "/" Or sz = "%" Then
                    fpEncuentraOper = vPos - 1
                    Exit Function
                ElseIf sz = "-" Then
                    'miro valor anterior
                    If vPos <> lIni + 1 Then
                        fpEncuentraOper = vPos - 1
                        Exit Function
                    End If
                End If
            Next
            'si va hasta el final, lo hara hasta el final
            fpEncuentraOper = Len(sValOper)
        Else
            'a isquierda
            For vPos = lIni - 1 To 1 Step -1
                sz = Mid(sValOper, vPos, 1)
                If sz = "+" Or sz = "*" Or sz = "/" Or sz = "%" Then
                    fpEncuentraOper = vPos + 1
                    Exit Function
                ElseIf sz = "-" Then
                    If vPos = 1 Then
                        'es el principio de la cadena
                        fpEncuentraOper = 1
                    Else
                        'miro valor anterior
                        sz = Mid(sValOper, vPos - 1, 1)
                        ' A minus preceded by an operator is a sign and is included. Otherwise it
                        ' is a subtraction and the operand starts after it.
                        If sz = "+" Or sz = "*" Or sz = "/" Or sz = "%" Or sz = "-" Then
                            fpEncuentraOper = vPos
                        Else
                            fpEncuentraOper = vPos + 1
                        End If
                    End If
                    Exit Function
                End If
            Next
            'si va hasta el principio, lo hara hasta el principio
            fpEncuentraOper = 1
        End If
    End Function
    ''' <summary>
    ''' Splits "IIF(cond,ifTrue,ifFalse)" at its first two commas. The condition starts at character
    ''' 5, after "IIF(", and the closing ")" is cut from the false part, so "IIF(1&gt;0,5,7)" gives
    ''' "1&gt;0", "5" and "7". Any further comma stays in the false part.
    ''' </summary>
    Public Function Eval_IIF_CM(sValStrIIF As String) As Double
        On Error Resume Next
        Dim i As Integer
        Dim sResCond As String
        Dim sResComIIF As String
        Dim sResSinF As String

        'Obtener las tres parte de la funcion IIF
        i = InStr(1, sValStrIIF, ",")
        If i = 0 Then
            'No hay condicion ERROR
            Eval_IIF_CM = EvalCM(Mid(sValStrIIF, 4), 0)
            GoTo eEvalIIFe
        Else
            sResCond = Mid(sValStrIIF, 5, i - 5)
        End If
        Dim vPos As Long
        vPos = InStr(i + 1, sValStrIIF, ",")
        If vPos = 0 Then
            'No hay segundo operador ERROR
            Eval_IIF_CM = EvalCM(Mid(sValStrIIF, 4), 0)
            GoTo eEvalIIFe
        Else
            sResComIIF = Mid(sValStrIIF, i + 1, vPos - i - 1)
        End If
        sResSinF = Mid(sValStrIIF, vPos + 1)
        sResSinF = Mid(sResSinF, 1, Len(sResSinF) - 1)
        ' An empty false part counts as 0.
        If sResSinF = vbNullString Then sResSinF = 0

        If EvalCondicion(sResCond) Then
            Eval_IIF_CM = EvalCM(sResComIIF, 0)
        Else
            Eval_IIF_CM = EvalCM(sResSinF, 0)
        End If
        GoTo eEvalIIFe


eEvalIIFe:
        Exit Function
    End Function
    ''' <summary>
    ''' Rewrites the condition step by step: numeric parts to numbers, bracket groups to True or
    ''' False, then comparisons and AND/OR from left to right. Only a final text equal to "True"
    ''' returns True, so any leftover text gives False.
    ''' </summary>
    Public Function EvalCondicion(sCondicion As String) As Boolean
        On Error Resume Next
        Dim f As Double
        Dim sTemp As String
        Dim sTRes As String
        Dim sTFrase As String
        Dim sTSinRes As String
        Dim sCondIzq As String
        Dim sCondDer As String
        Dim lPosIni As Long, lPosIniCond As Long, lLenCond As Long
        Dim vPosIni As Long
        Dim lResLen As Long
        Dim nCont As Long
        Dim sResCond As String
        sTFrase = sCondicion

        '30/11/2006 cambio conexion con texto por signo
        'Tratamos las funciones que no traen comparador
        ' 200514 parche feo feo... el icono al activar una carpeta electrónica pone la condicion : "=<>"
        sTFrase = Replace(sTFrase, "><", "<>", 1, -1, vbTextCompare)
        sTFrase = Replace(sTFrase, "=>", ">=", 1, -1, vbTextCompare)
        sTFrase = Replace(sTFrase, "=<", "<=", 1, -1, vbTextCompare)
        sTFrase = Replace(sTFrase, "==", "=", 1, -1, vbTextCompare)
        sTFrase = Replace(sTFrase, "!=", "<>", 1, -1, vbTextCompare)
        sTFrase = Replace(sTFrase, "=!", "<>", 1, -1, vbTextCompare)
        sTFrase = Replace(sTFrase, "! =", "<>", 1, -1, vbTextCompare)
        sTFrase = Replace(sTFrase, "= !", "<>", 1, -1, vbTextCompare)
        ' Runs after the "!=" and "= !" forms, because earlier it would turn "!=" into "<>=".
        sTFrase = Replace(sTFrase, "!", "<>", 1, -1, vbTextCompare)
        ' 200514 fin parche

        'Cuento operadores a reducir
        nCont = 0

        'Condiciones unarias o cond sin parentesis
        Do While fpTieneOpNum(sTFrase)
            subCond1erOp(sTFrase, 1, lLenCond, lPosIni, 1)
            If lPosIni = 1 Then
                ' A condition with no comparison is a number and is true when it evaluates to
                ' anything but 0.
                f = EvalCM(sTFrase, 1)
                EvalCondicion = f <> 0
                Exit Function
            End If

            'El contenido es un valor que se puede convertir a numero.
            vPosIni = 1
            Do
                sTemp = Trim(Mid(sTFrase, vPosIni, lPosIni - 1))
                subCond1erOp(sTemp, 1, lPosIniCond, nCont, 1)
                If nCont <> 1 Then sTemp = Trim(Mid(sTemp, 1, nCont - 1))

                If fpTieneOpNum(sTemp) Then
                    lPosIniCond = InStrRev(sTemp, "(", , vbTextCompare)
                    lResLen = InStr(IIf(lPosIniCond > 0, lPosIniCond, 1), sTemp, ")", vbTextCompare)
                    If lResLen = 0 And lPosIniCond > 0 Then
                        'Noi ha cerrado
                        sTemp = Mid(sTemp, lPosIniCond + 1)
                    ElseIf lPosIniCond > 0 Then
                        'Esta todo entre parentesis
                        sTemp = Mid(sTemp, lPosIniCond, lResLen - lPosIniCond + 1)
                    ElseIf lResLen > 0 Then
                        'Tiene cerrado pero no abierto
                        sTemp = Mid(sTemp, 1, lResLen - 1)
                    End If
                    lResLen = 0
                    f = EvalCM(sTemp, lResLen)
                    If lResLen = 0 Then
                        sResCond = f
                        sTFrase = Replace(sTFrase, sTemp, sResCond, 1, 1, vbTextCompare)
                        lResLen = Len(sResCond) - Len(sTemp)
                        sTSinRes = Replace(sTFrase, sResCond, vbNullString, 1, 1, vbTextCompare)
                        'Si no hay operador unario al comienzo continuamos
                        If Not fpTieneOpNum(sTSinRes) Then GoTo eEvCondNext
                    Else
                        'Error evaluando la funcion
                        nCont = nCont + 1
                    End If
                Else
                    lResLen = 0
                End If

                vPosIni = lPosIni + lResLen + lLenCond
                subCond1erOp(sTFrase, vPosIni, lLenCond, lPosIni, 1)
            Loop While vPosIni <> lPosIni

            'Comprobar si el sigueinte valor encontrado no es directo un valor
            'Y en ese caso salir sin pasar por las condiciones
            sTemp = Trim(Mid(sTFrase, vPosIni))
            subCond1erOp(sTemp, 1, lPosIniCond, nCont, 1)
            If nCont <> 1 Then sTemp = Trim(Mid(sTemp, 1, nCont - 1))

            If fpTieneOpNum(sTemp) Then
                lPosIniCond = InStrRev(sTemp, "(", , vbTextCompare)
                lResLen = InStr(IIf(lPosIniCond > 0, lPosIniCond, 1), sTemp, ")", vbTextCompare)
                If lResLen = 0 And lPosIniCond > 0 Then
                    'Noi ha cerrado
                    sTemp = Mid(sTemp, lPosIniCond + 1)
                ElseIf lPosIniCond > 0 Then
                    'Esta todo entre parentesis
                    sTemp = Mid(sTemp, lPosIniCond, lResLen - lPosIniCond + 1)
                ElseIf lResLen > 0 Then
                    'Tiene cerrado pero no abierto
                    sTemp = Mid(sTemp, 1, lResLen - 1)
                End If
                lResLen = 0
                f = EvalCM(sTemp, lResLen)
                If lResLen = 0 Then
                    sResCond = f
                    sTFrase = Replace(sTFrase, sTemp, sResCond, 1, 1, vbTextCompare)
                Else
                    'Error evaluando la funcion
                    nCont = nCont + 1
                End If
            End If
            'Buscar otra con la condicion con numero ya procesada
            '   si no contina con las condiciones normales
            If nCont > 10 Then Exit Do

        Loop
eEvCondNext:
        'Condiciones sin parentesis
        'Eliminar las funciones directas
        lPosIni = InStr(1, sTFrase, "(")
        Do While lPosIni > 0
            ' Innermost group first. Without ")" the group runs to the end of the text.
            lPosIni = InStrRev(sTFrase, "(", , vbTextCompare)
            lResLen = InStr(lPosIni, sTFrase, ")", vbTextCompare)
            If lResLen = 0 Then lResLen = Len(sTFrase)
            sTemp = Mid(sTFrase, lPosIni, lResLen - lPosIni + 1)
            sTemp = Trim(sTemp)
            '===================================
            'Buscar separador. Si lo hay existe
            '   una condicon
            subCond1erOp(sTemp, 1, lLenCond, lPosIniCond, 1)
            If lPosIniCond = 1 Then
                'No hay condicon = condicion. Es una funcion
                lLenCond = 5
                ' Mid raises an error when its start is below 1, that is when "(" is within the
                ' first five characters. The characters before "(" are then taken instead.
                Err.Clear()
                ' The five-character window ends right before "(", so it holds "NOT(True)" as well
                ' as "NOT (True)".
                sResCond = Trim(Mid(sTFrase, lPosIni - 5, 5))
                If Err.Number <> 0 Then
                    sResCond = Trim(Mid(sTFrase, 1, lPosIni - 1))
                    lLenCond = lPosIni - 1
                End If
                ' A bracket group with no operator counts as True when its text contains "True"
                ' anywhere. A NOT in front inverts it and is replaced along with the group, so
                ' "NOT (True)" becomes "False".
                If InStr(1, sResCond, "not", vbTextCompare) <> 0 Then
                    'Es lo contratio, Condicion Falsa
                    If UCase(Mid(sResCond, 1, 1)) <> "N" Then lLenCond = lLenCond - 1
                    If InStr(1, sTemp, "True", vbTextCompare) > 0 Then
                        sResCond = "False"
                    Else
                        sResCond = "True"
                    End If
                    sTemp = Mid(sTFrase, lPosIni - lLenCond, lResLen - (lPosIni - lLenCond) + 1)
                    If lPosIni > lLenCond Then lPosIni = lPosIni - lLenCond
                Else
                    If InStr(1, sTemp, "True", vbTextCompare) > 0 Then
                        sResCond = "True"
                    Else
                        sResCond = "False"
                    End If
                End If
            Else
                ' An unclosed group only loses its "(".
                If Right(sTemp, 1) <> ")" Then
                    sTemp = Trim(Mid(sTemp, 2, Len(sTemp) - 1))
                Else
                    sTemp = Trim(Mid(sTemp, 2, Len(sTemp) - 2))
                End If
                'Reducir Condicion
                'Buscar el operador. Sera la primera alfabetica posterior a la condicion
                subCond1erOp(sTemp, 1, lLenCond, lPosIniCond, 1)
                sCondIzq = Trim(Mid(sTemp, 1, lPosIniCond - 1))
                sTRes = UCase(Trim(Mid(sTemp, lPosIniCond, lLenCond)))
                subCond1erOp(sTemp, lPosIniCond + lLenCond, nCont, vPosIni, 1)
                If lPosIniCond + lLenCond = vPosIni Then
                    vPosIni = Len(sTemp) + 1
                ElseIf sTRes = "AND" Or sTRes = "OR" Then
                    sCondDer = UCase(Trim(Mid(sTemp, vPosIni, nCont)))
                    If sCondDer <> "AND" And sCondDer <> "OR" Then
                        sCondIzq = Trim(Mid(sTemp, lPosIniCond + lLenCond, vPosIni - (lPosIniCond + lLenCond)))
                        sTRes = sCondDer
                        sTemp = Trim(Mid(sTemp, lPosIniCond + lLenCond))
                        subCond1erOp(sTemp, 1, lLenCond, lPosIniCond, 1)
                        subCond1erOp(sTemp, lPosIniCond + lLenCond, nCont, vPosIni, 1)
                        If lPosIniCond + lLenCond = vPosIni Then
                            vPosIni = Len(sTemp) + 1
                        End If
                    End If
                End If
                sCondDer = Trim(Mid(sTemp, lPosIniCond + lLenCond, vPosIni - (lPosIniCond + lLenCond)))
                ' Cuts sTemp down to the reduced piece so the Replace swaps only that piece.
                If nCont > 0 Then sTemp = Trim(Mid(sTemp, 1, vPosIni - 1))
                If EvalSoloCond(sCondIzq, sTRes, sCondDer) Then
                    sResCond = "True"
                Else
                    sResCond = "False"
                End If
            End If
            ' Only the first match from the group's start is replaced, compared without regard to case.
            sTFrase = Mid(sTFrase, 1, lPosIni - 1) & Replace(sTFrase, sTemp, sResCond, lPosIni, 1, vbTextCompare)
            lPosIni = InStr(1, sTFrase, "(")
        Loop

        'Condiciones de izquierda a derecha
        'Recorrer y ejecutar las operaciones
        Do While fpTieneOpCond(sTFrase)
            'Obtener primera condicion
            lPosIni = 1
            lResLen = Len(sTFrase)
            If lResLen = 0 Then lResLen = Len(sTFrase)
            sTemp = Trim(Mid(sTFrase, lPosIni, lResLen - lPosIni + 1))
            subCond1erOp(sTemp, 1, lLenCond, lPosIniCond, 1)
            ' Position 1 is what subCond1erOp reports when it finds no operator, so nothing is
            ' left to reduce.
            If lPosIniCond = 1 Then Exit Do
            'obtener primera condicion y primer operador
            subCond1erOp(sTemp, 1, lLenCond, lPosIniCond, 1)
            sCondIzq = Trim(Mid(sTemp, 1, lPosIniCond - 1))
            sTRes = UCase(Trim(Mid(sTemp, lPosIniCond, lLenCond)))
            subCond1erOp(sTemp, lPosIniCond + lLenCond, nCont, vPosIni, 1)
            If lPosIniCond + lLenCond = vPosIni Then
                vPosIni = Len(sTemp) + 1
            ElseIf sTRes = "AND" Or sTRes = "OR" Then
                sCondDer = UCase(Trim(Mid(sTemp, vPosIni, nCont)))
                If sCondDer <> "AND" And sCondDer <> "OR" Then
                    sCondIzq = Trim(Mid(sTemp, lPosIniCond + lLenCond, vPosIni - (lPosIniCond + lLenCond)))
                    sTRes = sCondDer
                    sTemp = Trim(Mid(sTemp, lPosIniCond + lLenCond))
                    subCond1erOp(sTemp, 1, lLenCond, lPosIniCond, 1)
                    subCond1erOp(sTemp, lPosIniCond + lLenCond, nCont, vPosIni, 1)
                    If lPosIniCond + lLenCond = vPosIni Then
                        vPosIni = Len(sTemp) + 1
                    End If
                End If
            End If
            sCondDer = Trim(Mid(sTemp, lPosIniCond + lLenCond, vPosIni - (lPosIniCond + lLenCond)))
            If nCont > 0 Then sTemp = Trim(Mid(sTemp, 1, vPosIni - 1))
            If EvalSoloCond(sCondIzq, sTRes, sCondDer) Then
                sResCond = "True"
            Else
                sResCond = "False"
            End If
            sTFrase = Replace(sTFrase, sTemp, sResCond, 1, 1, vbTextCompare)
        Loop
        EvalCondicion = sTFrase = "True"

    End Function
    ''' <summary>
    ''' Finds the earliest operator from lInicioBusq and puts its position in lInicioCond and its
    ''' length in lLenCond. byTipo 0 looks only for AND/OR. Any other value adds comparisons, and 10
    ''' or 15 also add arithmetic signs, with 15 dropping any AND/OR or comparison found. When
    ''' nothing is found, lLenCond is 0 and lInicioCond equals lInicioBusq.
    ''' </summary>
    Private Sub subCond1erOp(sCond As String, lInicioBusq As Long, ByRef lLenCond As Long, ByRef lInicioCond As Long, Optional byTipo As Byte = 0)
        On Error Resume Next
        Dim lPosIniCond As Long
        Dim lPosIniCond2 As Long
        Dim lPosIniCond3 As Long
        'Buscar el operador. Sera la primera alfabetica posterior a la condicion
        lPosIniCond = InStr(lInicioBusq, sCond, "AND", vbTextCompare)
        lPosIniCond2 = InStr(lInicioBusq, sCond, "OR", vbTextCompare)
        If (lPosIniCond < lPosIniCond2 Or lPosIniCond2 = 0) And lPosIniCond > 0 Then
            lInicioCond = lPosIniCond
            lLenCond = 3
        ElseIf lPosIniCond2 > 0 Then
            lInicioCond = lPosIniCond2
            lLenCond = 2
        Else
            lInicioCond = lInicioBusq
            lLenCond = 0
        End If
        If byTipo = 0 Then GoTo eSCo1erOp
        ' Without AND/OR, any comparison before the last character can win.
        If lLenCond = 0 Then lInicioCond = Len(sCond)
        lPosIniCond = InStr(lInicioBusq, sCond, "<>", vbTextCompare)
        lPosIniCond2 = InStr(lInicioBusq, sCond, "<=", vbTextCompare)
        lPosIniCond3 = InStr(lInicioBusq, sCond, ">=", vbTextCompare)
        ' Two-character comparisons are checked first, and a later candidate must start strictly
        ' earlier to win, so "<=" is never taken as "<".
        If lPosIniCond < lInicioCond And lPosIniCond > 0 Then
            lInicioCond = lPosIniCond
            lLenCond = 2
        End If
        If lPosIniCond2 < lInicioCond And lPosIniCond2 > 0 Then
            lInicioCond = lPosIniCond2
            lLenCond = 2
        End If
        If lPosIniCond3 < lInicioCond And lPosIniCond3 > 0 Then
            lInicioCond = lPosIniCond3
            lLenCond = 2
        End If
        lPosIniCond = InStr(lInicioBusq, sCond, "=", vbTextCompare)
        lPosIniCond2 = InStr(lInicioBusq, sCond, "<", vbTextCompare)
        lPosIniCond3 = InStr(lInicioBusq, sCond, ">", vbTextCompare)
        If lPosIniCond < lInicioCond And lPosIniCond > 0 Then
            lInicioCond = lPosIniCond
            lLenCond = 1
        End If
        If lPosIniCond2 < lInicioCond And lPosIniCond2 > 0 Then
            lInicioCond = lPosIniCond2
            lLenCond = 1
        End If
        If lPosIniCond3 < lInicioCond And lPosIniCond3 > 0 Then
            lInicioCond = lPosIniCond3
            lLenCond = 1
        End If
        If byTipo <> 10 And byTipo <> 15 Then
            If lLenCond = 0 Then lInicioCond = lInicioBusq
        Else
            If byTipo = 15 Then
                lLenCond = 0
                lInicioCond = Len(sCond)
            End If
            lPosIniCond = InStr(lInicioBusq, sCond, "+-", vbTextCompare)
            lPosIniCond2 = InStr(lInicioBusq, sCond, "-+", vbTextCompare)
            lPosIniCond3 = InStr(lInicioBusq, sCond, "+", vbTextCompare)
            If lPosIniCond < lInicioCond And lPosIniCond > 0 Then
                lInicioCond = lPosIniCond
                lLenCond = 2
            End If
            If lPosIniCond2 < lInicioCond And lPosIniCond2 > 0 Then
                lInicioCond = lPosIniCond2
                lLenCond = 2
            End If
            If lPosIniCond3 < lInicioCond And lPosIniCond3 > 0 Then
                lInicioCond = lPosIniCond3
                lLenCond = 1
            End If
            lPosIniCond = InStr(lInicioBusq, sCond, "-", vbTextCompare)
            If lPosIniCond < lInicioCond And lPosIniCond > 0 Then
                lInicioCond = lPosIniCond
                lLenCond = 1
            End If
            lPosIniCond = InStr(lInicioBusq, sCond, "/", vbTextCompare)
            lPosIniCond2 = InStr(lInicioBusq, sCond, "%", vbTextCompare)
            lPosIniCond3 = InStr(lInicioBusq, sCond, "*", vbTextCompare)
            If lPosIniCond < lInicioCond And lPosIniCond > 0 Then
                lInicioCond = lPosIniCond
                lLenCond = 1
            End If
            If lPosIniCond2 < lInicioCond And lPosIniCond2 > 0 Then
                lInicioCond = lPosIniCond2
                lLenCond = 1
            End If
            If lPosIniCond3 < lInicioCond And lPosIniCond3 > 0 Then
                lInicioCond = lPosIniCond3
                lLenCond = 1
            End If
            If lLenCond = 0 Then lInicioCond = lInicioBusq
        End If
eSCo1erOp:
        Exit Sub
    End Sub
#End Region


End Module

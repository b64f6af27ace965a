' Turns numbers and date ranges into display text for the rest of the program. pffNum upper-cases
' a layout code and picks one Select Case branch, each building the result on its own with Format,
' Fix, Round and string slicing; codes not matched by name are read by prefix or passed through as
' a format string. pffPeriodo formats each end of a date range with pffFecha, deciding per end
' whether the year is requested, then joins the two. Both functions run under On Error Resume
' Next, and neither keeps any state between calls.
Option Compare Binary
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math
Imports System.Net.Mime.MediaTypeNames

Imports ACECipherBridge
Imports System.Data.Common

Partial Module modACE_Comun

    'Objetivo   : Imprime el formato númerico requerido.
    '07-iv-2022 se agrega formato MILD
    Public Function pffNum(dNumAct As Double, sTipo As String, Optional byTipo As Byte = 0) As String
        ' With errors suppressed, a failing statement is skipped and its target keeps its prior
        ' value, e.g. lNumActual stays 0 from Dim when CLng cannot read a MILD or MILF suffix.
        On Error Resume Next

        Dim i As String
        Dim sLocal As String
        Dim lNumActual As Long
        Dim lNumTotal As Long

        Select Case UCase$(sTipo)
            ' Scales by 100 by moving the period two places in the text of Abs(dNumAct) instead of
            ' multiplying, padding to two decimals: 0.5 gives "050.00", 0.1234 gives "012.34", 5
            ' gives "500.00".
            Case "POR" : i = Trim$(CStr(Abs(dNumAct))) : lNumActual = InStr(1, i, ".") : If lNumActual = 0 Then pffNum = Trim(i) & "00.00" Else If (lNumActual + 1) = Len(i) Then pffNum = Mid(i, 1, CInt(lNumActual) - 1) & Mid(i, CInt(lNumActual) + 1) & "0.00" Else If (lNumActual + 2) = Len(i) Then pffNum = Mid(i, 1, CInt(lNumActual) - 1) & Mid(i, CInt(lNumActual) + 1, 2) & ".00" Else If (lNumActual + 3) = Len(i) Then pffNum = Mid(i, 1, CInt(lNumActual) - 1) & Mid(i, CInt(lNumActual) + 1, 2) & "." & Mid(i, CInt(lNumActual) + 3) & "0" Else pffNum = Mid(i, 1, CInt(lNumActual) - 1) & Mid(i, CInt(lNumActual) + 1, 2) & "." & Mid(i, CInt(lNumActual) + 3)
                ' Strips leading zeros and spaces but stops once one zero is left before the
                ' period, so 0.001 goes "000.10" to "0.10" and 0 goes "000.00" to "0.00".
                While Left(pffNum, 1) = "0" Or Left(pffNum, 1) = " " : pffNum = Mid(pffNum, 2) : If Left(pffNum, 2) = "0." Then Exit While
                End While
                ' The sign is restored separately because the digits came from Abs.
                If dNumAct < 0 Then pffNum = "- " & pffNum
                pffNum = pffNum & " %"
                Exit Function

            Case "POR1"
                pffNum = Format(dNumAct * 100, "0.00")
                ' The test is on the unscaled value, so the space before % is dropped only from
                ' 1000% upward.
                If dNumAct >= 10 Then pffNum = pffNum & "%" Else pffNum = pffNum & " %"
                Exit Function

            Case "POR2" : pffNum = Format(dNumAct * 100, "0.00") : pffNum = pffNum & " %" : Exit Function

            ' Scales by 100 with up to two decimals, trims a trailing period if the format leaves
            ' one and adds no percent sign.
            Case "%E" : pffNum = Format(dNumAct * 100, "0.##") : If Mid(pffNum, Len(pffNum), 1) = "." Then pffNum = Mid(pffNum, 1, Len(pffNum) - 1)
                Exit Function

            Case "%2E" : pffNum = Format(dNumAct * 100, "0.##") : If Mid(pffNum, Len(pffNum), 1) = "." Then pffNum = Mid(pffNum, 1, Len(pffNum) - 1)
                ' Results longer than four characters get no space before %, e.g. 0.125 gives
                ' "12.5 %" but 0.12345 gives "12.35%".
                If Len(pffNum) > 4 Then pffNum = pffNum & "%" Else pffNum = pffNum & " %"
                Exit Function

            'Porcentaje con 2 decimales Editables con la opción Exento
            Case "%2EE"
                ' Negative input is used as the marker for the "Exento" label, not as a negative
                ' rate.
                If dNumAct < 0 Then
                    pffNum = "Exento"
                Else
                    pffNum = Format(dNumAct * 100, "0.##") : If Mid(pffNum, Len(pffNum), 1) = "." Then pffNum = Mid(pffNum, 1, Len(pffNum) - 1)
                    If Len(pffNum) > 4 Then pffNum = pffNum & "%" Else pffNum = pffNum & " %"
                End If
                Exit Function

            'Porcentaje con 2 decimales Editables con la opción '-
            Case "%2E-"
                ' Zero shows as a dash; other values follow the %2E layout.
                If dNumAct = 0 Then
                    pffNum = "-"
                Else
                    pffNum = Format(dNumAct * 100, "0.##") : If Mid(pffNum, Len(pffNum), 1) = "." Then pffNum = Mid(pffNum, 1, Len(pffNum) - 1)
                    If Len(pffNum) > 4 Then pffNum = pffNum & "%" Else pffNum = pffNum & " %"
                End If
                Exit Function

            'Porcentaje con 4 decimales Editables
            Case "%4E"
                ' Same layout as %2E, allowing up to four decimals.
                pffNum = Format(dNumAct * 100, "0.####") : If Mid(pffNum, Len(pffNum), 1) = "." Then pffNum = Mid(pffNum, 1, Len(pffNum) - 1)
                If Len(pffNum) > 4 Then pffNum = pffNum & "%" Else pffNum = pffNum & " %"
                Exit Function

            'Porcentaje con 6 decimales Editables
            Case "%6E"
                ' Same layout as %2E, allowing up to six decimals.
                pffNum = Format(dNumAct * 100, "0.######") : If Mid(pffNum, Len(pffNum), 1) = "." Then pffNum = Mid(pffNum, 1, Len(pffNum) - 1)
                If Len(pffNum) > 4 Then pffNum = pffNum & "%" Else pffNum = pffNum & " %"
                Exit Function

            'Porcentaje con 10 decimales No Editables
            Case "%DE"
                ' Same layout as %2E, allowing up to ten decimals.
                pffNum = Format(dNumAct * 100, "0.##########") : If Mid(pffNum, Len(pffNum), 1) = "." Then pffNum = Mid(pffNum, 1, Len(pffNum) - 1)
                If Len(pffNum) > 4 Then pffNum = pffNum & "%" Else pffNum = pffNum & " %"
                Exit Function

            'Porcentaje con 10 decimales Editables con la opción Exento
            Case "%DEE"
                ' Negative input again yields "Exento"; other values use the ten-decimal layout.
                If dNumAct < 0 Then
                    pffNum = "Exento"
                Else
                    pffNum = Format(dNumAct * 100, "0.##########") : If Mid(pffNum, Len(pffNum), 1) = "." Then pffNum = Mid(pffNum, 1, Len(pffNum) - 1)
                    If Len(pffNum) > 4 Then pffNum = pffNum & "%" Else pffNum = pffNum & " %"
                End If
                Exit Function

            'Representa un número decimal sin separador de miles
            Case "DEC" : pffNum = Format(dNumAct) : Exit Function

            ' Keeps every decimal the general format produces while grouping the integer part in
            ' thousands.
            Case "DECALL"
                sLocal = Format(dNumAct)
                ' Scientific notation is rewritten as fixed-point with up to 20 decimals so a
                ' period can be located.
                If InStr(1, sLocal, "E", CompareMethod.Text) > 0 Then sLocal = Format(dNumAct, "0.0###################")
                lNumActual = 0
                lNumActual = InStr(1, sLocal, ".")
                ' Only the integer part is grouped; the fraction is appended from sLocal starting
                ' at its period, so 1234.5 gives "1,234.5".
                pffNum = Format(Fix(dNumAct), "#,##0")

                If lNumActual > 0 Then
                    ' For values between -1 and 0, Fix yields 0 and loses the sign, so it is taken
                    ' from sLocal: -0.5 gives "-0.5".
                    pffNum = IIf(Mid$(sLocal, 1, 1) = "-" And Left$(pffNum, 1) <> "-", "-", Nothing) & pffNum & Mid$(sLocal, CInt(lNumActual))

                Else
                    pffNum = pffNum & ".00"
                End If

                Exit Function

            ' Whole numbers print without decimals; others are rounded to one decimal.
            Case "DEC1" : If dNumAct = Fix(dNumAct) Then pffNum = Format(dNumAct, "0") Else pffNum = Format(dNumAct, "0.0") : Exit Function

            Case "DEC2" : If dNumAct = Fix(dNumAct) Then pffNum = Format(dNumAct, "0") Else pffNum = Format(dNumAct, "0.00") : Exit Function

            ' DEC4- prints zero as a dash; otherwise whole numbers print bare and fractions keep
            ' two to four decimals.
            Case "DEC4", "DEC4-" : If dNumAct = 0 And UCase$(sTipo) = "DEC4-" Then pffNum = "-" Else If dNumAct = Fix(dNumAct) Then pffNum = Format(dNumAct, "0") Else pffNum = Format(dNumAct, "0.00##") : Exit Function

            Case "DEC6" : If dNumAct = Fix(dNumAct) Then pffNum = Format(dNumAct, "0") Else pffNum = Format(dNumAct, "0.00####") : Exit Function

            Case "DEC8" : If dNumAct = Fix(dNumAct) Then pffNum = Format(dNumAct, "0") Else pffNum = Format(dNumAct, "0.00######") : Exit Function

            Case "DEC12" : If dNumAct = Fix(dNumAct) Then pffNum = Format(dNumAct, "0") Else pffNum = Format(dNumAct, "0.00##########") : Exit Function

            ' Values that round to their integer part print bare: 3.001 gives "3", 3.456 gives
            ' "3.46".
            Case "DEC_E2" : If Round(dNumAct, 2) = Fix(dNumAct) Then pffNum = Format(dNumAct, "0") Else pffNum = Format(dNumAct, "0.00") : Exit Function

            Case "MILES2" : pffNum = Format(Fix(dNumAct), "#,##0")
                ' Puts back the minus sign that Fix drops for values between -1 and 0.
                If dNumAct < 0 And Left$(pffNum, 1) <> "-" Then pffNum = "-" & pffNum
                lNumActual = InStr(dNumAct.ToString(), ".", CompareMethod.Text)
                ' With no period lNumActual is 0 and Mid$ raises an error that is skipped, leaving
                ' sLocal empty so ".00" is appended below.
                sLocal = Mid$(CStr(dNumAct), CInt(lNumActual))
                sLocal = Trim$(sLocal)
                If Left$(sLocal, 2) = "0." Then sLocal = Mid$(sLocal, 3) Else If Left$(sLocal, 1) = "." Then sLocal = Mid$(sLocal, 2)
                ' One or two decimals are padded to two (1234.5 gives "1,234.50"); longer
                ' fractions are kept whole (1234.567 gives "1,234.567").
                If Len(sLocal) <= 0 Then pffNum = pffNum & ".00" Else If Len(sLocal) <= 2 Then pffNum = pffNum & Format(Val(Mid$(CStr(dNumAct), CInt(lNumActual))), ".00") Else pffNum = pffNum & "." & sLocal
                Exit Function

            ' Miles/Fondo
            Case "MILES2E" : pffNum = Format(dNumAct, "#,##0.00")
                ' Whole amounts drop ".00": 1500 gives "1,500".
                If Mid(pffNum, Len(pffNum) - 2) = ".00" Then pffNum = Mid(pffNum, 1, Len(pffNum) - 3)
                Exit Function

            'Miles Factura positivo o negativo
            Case "MILESF2"
                ' Zero shows as a dash; negatives are shown unsigned inside spaced parentheses,
                ' e.g. "( 1,234.50 )".
                If dNumAct = 0 Then pffNum = "-" Else pffNum = Format(Abs(dNumAct), "#,##0.00") : If dNumAct < 0 Then pffNum = "( " & pffNum & " )"
                Exit Function

            Case "MILESE2" : If dNumAct = 0 Then pffNum = "0.00" Else pffNum = Format(dNumAct, "#,##0.00")
                Exit Function

            'Miles Factura positivo o negativo
            Case "MILESF4"
                If dNumAct = 0 Then pffNum = "-" Else pffNum = Format(Abs(dNumAct), "#,##0.00##")
                If dNumAct < 0 Then pffNum = "( " & pffNum & " )"
                Exit Function

            'Miles Factura positivo o negativo
            Case "MILESF6"
                If dNumAct = 0 Then pffNum = "-" Else pffNum = Format(Abs(dNumAct), "#,##0.00####")
                If dNumAct < 0 Then pffNum = "( " & pffNum & " )"
                Exit Function


            'Miles Factura positivo o negativo
            Case "MILESF8"
                If dNumAct = 0 Then
                    ' byTipo 1 shows zero as "0.00" instead of a dash.
                    If byTipo <> 1 Then pffNum = "-" Else pffNum = "0.00"
                Else
                    pffNum = Format(Abs(dNumAct), "#,##0.00######")
                    If dNumAct < 0 Then pffNum = "( " & pffNum & " )"
                End If
                Exit Function

            'Miles Factura positivo o negativo
            Case "MILESF8SM"
                If dNumAct = 0 Then
                    If byTipo <> 1 Then pffNum = "-" Else pffNum = "0.00"
                Else
                    ' Exactly -1 is used as the marker for the minimum-wage label instead of a
                    ' number.
                    If dNumAct = -1 Then
                        pffNum = "Salario Mínimo"
                    Else
                        pffNum = Format(Abs(dNumAct), "#,##0.00######")
                        If dNumAct < 0 Then pffNum = "( " & pffNum & " )"
                    End If
                End If
                Exit Function

            Case "MIL2" : pffNum = Format(dNumAct, "#,##0.00")
                Exit Function

            Case "MIL5" : pffNum = Format(dNumAct, "#,##0.00000")
                Exit Function

            Case "M"
                If dNumAct = 0 Then
                    pffNum = "-"
                Else
                    pffNum = Format(Abs(dNumAct), "#,##0.00") : If dNumAct < 0 Then pffNum = "( " & pffNum & " )"
                    ' The currency sign goes outside any parentheses: "$  ( 1,234.50 )".
                    pffNum = "$  " & pffNum
                End If
                Exit Function

            Case "DENOM"
                If Abs(dNumAct) < 1 Then
                    ' Amounts under 1 show as whole cents with Chr(162), the cent sign, ignoring
                    ' sign: 0.25 gives "25 ¢".
                    pffNum = Format(Round((Abs(dNumAct) * 100), 0), "0") & " " & Chr(162)
                Else
                    ' Amounts whole after rounding to two decimals end in ".-" (2.001 gives "$
                    ' 2.-"); others show two decimals.
                    If Fix(Abs(dNumAct)) = Round(Abs(dNumAct), 2) Then pffNum = "$  " & Format(Fix(Abs(dNumAct)), "#,##0") & ".-" Else pffNum = "$  " & Format(Round(Abs(dNumAct), 2), "#,##0.00")
                End If
                Exit Function

            Case Else
                'Miles (Cantidad flotante del 0 al 6 decimales)
                If UCase$(Mid$(sTipo, 1, Len("MILD"))) = "MILD" Then
                    ' The digits after MILD set the maximum decimals; whole numbers never show
                    ' any, so MILD3 formats 1234.5678 as "1,234.568".
                    lNumActual = CLng(Mid$(sTipo, Len("MILD") + 1))
                    If lNumActual > 0 And Fix(dNumAct) <> dNumAct Then
                        sLocal = "#,##0." & StrDup(CInt(lNumActual), "#")
                    Else
                        sLocal = "#,##0"
                    End If
                    pffNum = Format(dNumAct, sLocal)

                    'Miles con 0 a 8 decimales
                ElseIf UCase$(Mid$(sTipo, 1, Len("MILF"))) = "MILF" Or UCase$(Mid$(sTipo, 1, Len("MILF"))) = "MILA" Then
                    ' For MILF and MILA two decimals are always shown and the suffix sets the
                    ' maximum: MILF4 gives "#,##0.00##".
                    lNumActual = CLng(Mid$(sTipo, Len("MILF") + 1))
                    If lNumActual > 2 Then
                        sLocal = "#,##0.00" & StrDup(CInt(lNumActual - 2), "#")
                    Else
                        sLocal = "#,##0.00"
                    End If
                    pffNum = Format(dNumAct, sLocal)
                Else
                    ' This prefix test is case-sensitive, unlike the upper-cased codes above.
                    If Mid$(sTipo, 1, 3) = "Esp" Then
                        'Verificar si existe algún tipo de formato anteponiendo la palabra Esp
                        sLocal = Replace(Mid$(sTipo, 4), "X", "#", 1, -1, CompareMethod.Text)
                        ' An empty pattern after "Esp" falls back to "0".
                        If sLocal = Nothing Then sLocal = "0"
                        pffNum = Format(dNumAct, sLocal)
                        'Consultar las letras en el formato para saber donde empieza el estilo
                        lNumTotal = 0
                        For lNumActual = 1 To Len(pffNum)
                            sLocal = Mid(pffNum, CInt(lNumActual), 1)
                            ' Finds the first digit so any text the pattern put before the number
                            ' is dropped; a leading minus sign is dropped too.
                            If Asc(sLocal) >= 48 And Asc(sLocal) <= 57 Then lNumTotal = lNumActual : Exit For

                        Next

                        If lNumTotal > 0 Then
                            If lNumTotal > Len(pffNum) Then pffNum = "0" Else pffNum = Mid(pffNum, CInt(lNumTotal))
                        End If

                    Else
                        ' Any other code is used directly as the format string.
                        pffNum = Format(dNumAct, sTipo)

                    End If


                End If

        End Select

    End Function

    'Objetivo   : Imprime el período de trabajo.
    Public Function pffPeriodo(fInicio As Date, fTerminacion As Date, sFormato As String,
                              Optional byIncAnyo As Byte = 5, Optional sSeparador As String = " al ") As String
        On Error Resume Next


        '* CARGA VALORES

        'byIncAnyo = 0   No incluir el año.
        'byIncAnyo = 1   Incluir el año solo al inicio.
        'byIncAnyo = 2   Incluir el año solo al final.
        'byIncAnyo = 3   Incluir el año solo al inicio y al final.
        'byIncAnyo = 5   Incluir el año al inicio y al final solo si son diferentes.
        'byIncAnyo = 6   Incluir el año al inicio, y al final solo si son diferentes.
        'byIncAnyo = 7   Incluir el año al final, y al inicio solo si son diferentes.

        '* TERMINA - CARGA VALORES

        Dim bDifAnyos As Boolean 'Determina diferencias de años

        ' The start date shows its year for codes 1, 3 and 6, or for 5 and 7 when the two years
        ' differ; other codes leave it off.
        bDifAnyos = CBool(IIf((byIncAnyo = 1 Or byIncAnyo = 3 Or byIncAnyo = 6), True,
                       IIf((byIncAnyo = 5 Or byIncAnyo = 7) And
                       (Year(fInicio) <> Year(fTerminacion)), True, False)))

        Dim sLocal(0 To 1) As String

        sLocal(0) = pffFecha(fInicio, sFormato, bDifAnyos)

        ' The end date shows its year for codes 2, 3 and 7, or for 5 and 6 when the years differ.
        ' With code 5 and a range crossing into a new year both ends show it; within one year
        ' neither does.
        bDifAnyos = CBool(IIf((byIncAnyo = 2 Or byIncAnyo = 3 Or byIncAnyo = 7), True,
                       IIf((byIncAnyo = 5 Or byIncAnyo = 6) And
                       (Year(fInicio) <> Year(fTerminacion)), True, False)))

        sLocal(1) = pffFecha(fTerminacion, sFormato, bDifAnyos)
        ' A range of one day returns a single formatted date, using the end date's year rule.
        If fInicio = fTerminacion Then Return sLocal(1)
        Return String.Concat(sLocal(0), sSeparador, sLocal(1))

    End Function

End Module

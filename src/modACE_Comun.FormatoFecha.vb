' Turns dates into Spanish text in many named layouts, builds #-delimited date strings for
' database searches, and checks condition strings for logical, comparison and arithmetic
' operators. The private operator scanner returns two values through ByRef arguments: the position
' and the length of the right-most operator it accepts. A numeric type code from the caller
' chooses which operator families count. pffFecha picks a layout from a code that ignores case,
' and a trailing hyphen on that code turns empty or far-future dates into a dash. Every routine
' except CVDif runs under On Error Resume Next, so runtime errors are skipped instead of raised.
Imports ACEcalCore

Partial Module modACE_Comun

    ''' <summary>
    ''' Finds the right-most operator in sCond and returns its 1-based start in lInicioCond and its
    ''' length in lLenCond. When nothing is accepted, lLenCond is 0 and lInicioCond equals
    ''' lInicioBusq. byTipo 0 looks only at AND/OR, 10 and 15 also look at arithmetic operators, and
    ''' any other nonzero value adds comparison operators only.
    ''' </summary>
    Private Sub subCondLastOp(sCond As String, lInicioBusq As Long, ByRef lLenCond As Long, ByRef lInicioCond As Long, Optional byTipo As Byte = 0)
        'busca operadores al final de la condición
        On Error Resume Next

        '1 - operadores multicaracter
        Dim lInicioAnd, lInicioOr As Long
        ' Both searches ignore case and match anywhere in the text, not only whole words.
        lInicioAnd = InStrRev(sCond, "AND", Compare:=vbTextCompare)
        lInicioOr = InStrRev(sCond, "OR", Compare:=vbTextCompare)

        ' AND wins when it lies after the last OR (or there is no OR) and after lInicioBusq.
        ' Otherwise OR is used if it lies after lInicioBusq. For example, "a or b and c" with
        ' lInicioBusq 0 gives AND at 8 with length 3.
        If (lInicioAnd > lInicioOr Or lInicioOr = 0) And lInicioAnd > lInicioBusq Then
            lInicioCond = lInicioAnd
            lLenCond = 3
        ElseIf lInicioOr > lInicioBusq Then
            lInicioCond = lInicioOr
            lLenCond = 2
        Else
            ' No logical operator after lInicioBusq, so the later checks compare against
            ' lInicioBusq itself.
            lInicioCond = lInicioBusq
            lLenCond = 0
        End If

        '2 - operadores de 1 caracter
        If byTipo = 0 Then Exit Sub

        ' The two-character comparisons are checked first, so a later single-character check can
        ' tell whether its match is only the second character of one of them.
        Dim lInicio1, lInicio2, lInicio3 As Long
        lInicio1 = InStrRev(sCond, "<>", Compare:=vbTextCompare)
        lInicio2 = InStrRev(sCond, "<=", Compare:=vbTextCompare)
        lInicio3 = InStrRev(sCond, ">=", Compare:=vbTextCompare)

        If lInicio1 > lInicioCond Then lInicioCond = lInicio1 : lLenCond = 2
        If lInicio2 > lInicioCond Then lInicioCond = lInicio2 : lLenCond = 2
        If lInicio3 > lInicioCond Then lInicioCond = lInicio3 : lLenCond = 2

        lInicio1 = InStrRev(sCond, "=", Compare:=vbTextCompare)
        lInicio2 = InStrRev(sCond, "<", Compare:=vbTextCompare)
        lInicio3 = InStrRev(sCond, ">", Compare:=vbTextCompare)

        ' A single character replaces the current operator only if it lies past that operator's
        ' last character. For "a<=5", "<=" sits at 2 with length 2, so the "=" at 3 is not greater
        ' than 2+1 and the result stays at 2 with length 2.
        If lInicio1 > lInicioCond + Math.Max(lLenCond - 1, 0) Then lInicioCond = lInicio1 : lLenCond = 1
        If lInicio2 > lInicioCond + Math.Max(lLenCond - 1, 0) Then lInicioCond = lInicio2 : lLenCond = 1
        If lInicio3 > lInicioCond + Math.Max(lLenCond - 1, 0) Then lInicioCond = lInicio3 : lLenCond = 1

        ' Any type code other than 10 or 15 stops after the comparison operators.
        If Not byTipo = 10 And Not byTipo = 15 Then
            'si es tipo String solo buscamos opeadores de comparación
            If lLenCond = 0 Then lInicioCond = lInicioBusq
        Else
            'si es numerico o fecha/hora buscamos operadores aritméticos
            If byTipo = 15 Then lLenCond = 0 : lInicioCond = lInicioBusq 'solo buscamos de derecha a izq para fechas
            ' For 15, everything found so far is discarded, so only arithmetic operators decide
            ' the result. For 10, they can override a comparison. For "x=3+-2" with type 10: "="
            ' at 2 length 1, then "+-" at 4 takes over with length 2, and "+" at 4 and "-" at 5 do
            ' not reach past 4+1, so the result is 4 with length 2.
            lInicio1 = InStrRev(sCond, "+-", Compare:=vbTextCompare)
            lInicio2 = InStrRev(sCond, "-+", Compare:=vbTextCompare)
            lInicio3 = InStrRev(sCond, "+", Compare:=vbTextCompare)
            If lInicio1 > lInicioCond Then lInicioCond = lInicio1 : lLenCond = 2
            If lInicio2 > lInicioCond Then lInicioCond = lInicio2 : lLenCond = 2
            If lInicio3 > lInicioCond + Math.Max(lLenCond - 1, 0) Then lInicioCond = lInicio3 : lLenCond = 1
            lInicio1 = InStrRev(sCond, "-", Compare:=vbTextCompare)
            If lInicio1 > lInicioCond + Math.Max(lLenCond - 1, 0) Then lInicioCond = lInicio1 : lLenCond = 1

            lInicio1 = InStrRev(sCond, "/", Compare:=vbTextCompare)
            lInicio2 = InStrRev(sCond, "%", Compare:=vbTextCompare)
            lInicio3 = InStrRev(sCond, "*", Compare:=vbTextCompare)

            ' These three compare only against the start position, not against the end of a
            ' two-character operator already held.
            If lInicio1 > lInicioCond Then lInicioCond = lInicio1 : lLenCond = 1
            If lInicio2 > lInicioCond Then lInicioCond = lInicio2 : lLenCond = 1
            If lInicio3 > lInicioCond Then lInicioCond = lInicio3 : lLenCond = 1
            If lLenCond = 0 Then lInicioCond = lInicioBusq
        End If


    End Sub

    ''' <summary>
    ''' Returns True if the text contains any of &gt;, &lt;, =, !, AND or OR, ignoring case. Blank
    ''' or whitespace-only text returns False.
    ''' </summary>
    Public Function fpTieneOpCond(sValStr As String) As Boolean
        'tiene operadores de condición
        On Error Resume Next

        If Len(Trim(sValStr)) = 0 Then Return False

        ' The result is preset to True so that each Exit Function below returns True. These are
        ' plain substring tests, so a word such as "Norte" returns True through "OR".
        fpTieneOpCond = True
        If InStr(1, sValStr, ">", CompareMethod.Text) > 0 Then Exit Function
        If InStr(1, sValStr, "<", CompareMethod.Text) > 0 Then Exit Function
        If InStr(1, sValStr, "=", CompareMethod.Text) > 0 Then Exit Function
        If InStr(1, sValStr, "!", CompareMethod.Text) > 0 Then Exit Function
        If InStr(1, sValStr, "AND", CompareMethod.Text) > 0 Then Exit Function
        If InStr(1, sValStr, "OR", CompareMethod.Text) > 0 Then Exit Function
        Return False

    End Function

    ''' <summary>
    ''' Absolute difference, so argument order does not matter: (3, 5) and (5, 3) both give 2.
    ''' </summary>
    Public Function CVDif(valor1 As Double, valor2 As Double) As Double
        CVDif = Math.Abs(valor1 - valor2)
    End Function

    ''' <summary>
    ''' Builds the text for fFecha in the layout named by sTipo. Codes ignore case, and a code that
    ''' is not listed is passed to Format as a custom pattern. boIncAnyo controls the year only in
    ''' the layouts that check it.
    ''' </summary>
    Public Function pffFecha(fFecha As DateTime, Optional sTipo As String = "FSL", Optional boIncAnyo As Boolean = True) As String
        'retorna la representcion en cadena de la fecha de acuerdo al tipo
        'tipos @24076

        On Error Resume Next 'para evitar error si llega vacío

        Dim sSalida, sMes As String
        ' Month names are capitalized Spanish, so June gives "Junio". Layouts that use the first
        ' three letters get "Jun".
        Select Case Month(fFecha)
            Case 1 : sMes = "Enero"
            Case 2 : sMes = "Febrero"
            Case 3 : sMes = "Marzo"
            Case 4 : sMes = "Abril"
            Case 5 : sMes = "Mayo"
            Case 6 : sMes = "Junio"
            Case 7 : sMes = "Julio"
            Case 8 : sMes = "Agosto"
            Case 9 : sMes = "Septiembre"
            Case 10 : sMes = "Octubre"
            Case 11 : sMes = "Noviembre"
            Case 12 : sMes = "Diciembre"
            Case Else : sMes = "Enero"
        End Select

        Dim sTipoAdj As String
        ' A trailing "-" is only a flag for the dash rule at the end of the function. It is
        ' stripped here so that "FSL-" selects the same layout as "FSL", while "FL-HM" keeps its
        ' inner hyphen.
        If Mid(sTipo, Len(sTipo)) = "-" Then
            sTipoAdj = Mid(sTipo, 1, Len(sTipo) - 1)
        Else
            sTipoAdj = sTipo
        End If


        ' Weekday with Sunday as the first day numbers Sunday 1 through Saturday 7, so Case Else
        ' covers Sunday.
        Select Case UCase(sTipoAdj)           'factura
            Case "FL", "FL-HM"               'lunes, 3 de junio de 2021
                Select Case Weekday(fFecha, FirstDayOfWeek.Sunday)
                    Case 2 : sSalida = "Lunes, "
                    Case 3 : sSalida = "Martes, "
                    Case 4 : sSalida = "Miércoles, "
                    Case 5 : sSalida = "Jueves, "
                    Case 6 : sSalida = "Viernes, "
                    Case 7 : sSalida = "Sábado, "
                    Case Else : sSalida = "Domingo, "
                End Select
                sSalida = sSalida & fFecha.Day & " de " & sMes

                If boIncAnyo Then
                    ' Both branches append the same four-digit year.
                    If Year(fFecha) < 2000 Then sSalida = sSalida & " de " & Format(fFecha, "yyyy") Else sSalida = sSalida & " de " & Format(fFecha, "yyyy")
                End If

                If UCase(sTipoAdj) = "FL-HM" Then
                    sSalida = sSalida & " " & Format(fFecha, "HH:mm")
                End If

            ' For 3 June 2021 at 14:05:09, "FSL" gives "3 de Junio de 2021", "FSLH" adds " 14:05",
            ' and "FSLHC" adds " 14:05:09".
            Case "FSL", "FSL-HM", "FSLH", "FSL-HMC", "FSLHC", "FSL-HL", "FSLHL"     '3 de junio de 2021
                sSalida = fFecha.Day & " de " & sMes
                If boIncAnyo Then
                    If Year(fFecha) < 2000 Then sSalida = sSalida & " de " & Format(fFecha, "yyyy") Else sSalida = sSalida & " de " & Format(fFecha, "yyyy")
                End If

                If UCase(sTipoAdj) = "FSL-HM" Or UCase(sTipoAdj) = "FSLH" Then
                    sSalida = sSalida & " " & Format(fFecha, "HH:mm")
                ElseIf UCase(sTipoAdj) = "FSL-HMC" Or UCase(sTipoAdj) = "FSLHC" Then
                    sSalida = sSalida & " " & Format(fFecha, "HH:mm:ss")
                ElseIf UCase(sTipoAdj) = "FSL-HL" Or UCase(sTipoAdj) = "FSLHL" Then
                    ' In "t\m", the "t" is the first letter of the current culture's AM/PM
                    ' designator and "\m" is a literal m. The suffix therefore depends on the
                    ' culture.
                    sSalida = sSalida & " " & Format(fFecha, "h:mm:ss t\m")
                End If

            Case "FSL2", "FS2"
                sSalida = fFecha.Day & " " & sMes
                If boIncAnyo Then sSalida = sSalida & " " & Format(fFecha, "yyyy")
            ' Uses the full month name and four-digit year: 3 June 2021 gives "3-Junio-2021".
            Case "FSC"                        '3-jun-21
                sSalida = fFecha.Day & "-" & sMes
                If boIncAnyo Then sSalida = sSalida & "-" & Format(fFecha, "yyyy")
            Case "FLA"                        '20210721_125500
                sSalida = Format(fFecha, "yyyyMMdd_HHmmss")
            Case "FLA2"                        '21072021125500
                sSalida = Format(fFecha, "ddMMyyyyHHmmss")
            Case "FSA"                        '20210721
                sSalida = Format(fFecha, "yyyyMMdd")
            Case "FC", "FCHC"                  '03-Jun 2021
                sSalida = Format(fFecha, "dd") & "-" & Microsoft.VisualBasic.Left(sMes, 3)
                If boIncAnyo Then sSalida = sSalida & " " & Format(fFecha, "yyyy")
                If UCase(sTipoAdj) = "FCHC" Then sSalida = sSalida & " " & Format(fFecha, "HH:mm:ss")
            Case "FCC"                        '03-Jun 21
                sSalida = Format(fFecha, "dd") & "-" & Microsoft.VisualBasic.Left(sMes, 3)
                If boIncAnyo Then sSalida = sSalida & " " & Format(fFecha, "yy")
            Case "FCCC"                        '03-Jun
                sSalida = Format(fFecha, "dd") & "-" & Microsoft.VisualBasic.Left(sMes, 3)
            Case "FCCC2"                        '3-Jun
                sSalida = Format(fFecha, "d") & "-" & Microsoft.VisualBasic.Left(sMes, 3)
            Case "FCU"                      '06/03/2021
                ' In Format patterns, "/" is replaced by the current culture's date separator, so
                ' the output of FCU and FC/ varies with culture.
                sSalida = Format(fFecha, "MM/dd")
                If boIncAnyo Then sSalida = sSalida & Format(fFecha, "/yyyy")
            Case "FC/"                      '03/06/21
                sSalida = Format(fFecha, "dd/MM")
                If boIncAnyo Then sSalida = sSalida & Format(fFecha, "/yy")
            Case "DIA"                      'día de la semana
                Select Case Weekday(fFecha, FirstDayOfWeek.Sunday)
                    Case 2 : sSalida = "Lunes"
                    Case 3 : sSalida = "Martes"
                    Case 4 : sSalida = "Miércoles"
                    Case 5 : sSalida = "Jueves"
                    Case 6 : sSalida = "Viernes"
                    Case 7 : sSalida = "Sábado"
                    Case Else : sSalida = "Domingo"
                End Select
            Case "FMA"              'mayo de 2021
                sSalida = sMes
                If boIncAnyo Then sSalida = sSalida & " de " & Format(fFecha, "yyyy")
            Case "FMAC"              'May-2021
                sSalida = Mid(sMes, 1, 3)
                If boIncAnyo Then sSalida = sSalida & "-" & Format(fFecha, "yyyy")
            Case "FDM"              '21 de mayo
                sSalida = Format(fFecha, "d") & " de " & sMes
            Case "FDM2"              '7 mayo
                sSalida = Format(fFecha, "d") & " " & sMes
            Case "MES" 'mayo
                sSalida = sMes
            Case "MES3" 'may
                sSalida = Mid(sMes, 1, 3)
            Case "HM" '16:25
                sSalida = Format(fFecha, "HH:mm")
            Case "BIM" '1er Bimestre
                ' Each bimestre covers two months. July, for example, fails the checks up to <= 6
                ' and becomes "4to Bimestre".
                If Month(fFecha) <= 2 Then
                    sSalida = "1er Bimestre"
                ElseIf Month(fFecha) <= 4 Then
                    sSalida = "2do Bimestre"
                ElseIf Month(fFecha) <= 6 Then
                    sSalida = "3er Bimestre"
                ElseIf Month(fFecha) <= 8 Then
                    sSalida = "4to Bimestre"
                ElseIf Month(fFecha) <= 10 Then
                    sSalida = "5to Bimestre"
                Else
                    sSalida = "6to Bimestre"
                End If
                If boIncAnyo Then sSalida = sSalida & " de " & Format(fFecha, "yyyy")
            Case "TRIM" '1er Trimestre
                If Month(fFecha) <= 3 Then
                    sSalida = "1er Trimestre"
                ElseIf Month(fFecha) <= 6 Then
                    sSalida = "2do Trimestre"
                ElseIf Month(fFecha) <= 9 Then
                    sSalida = "3er Trimestre"
                Else
                    sSalida = "4to Trimestre"
                End If
                If boIncAnyo Then sSalida = sSalida & " de " & Format(fFecha, "yyyy")
            Case "TRIM2" '1er y 2do Trimestre
                If Month(fFecha) <= 6 Then
                    sSalida = "1er y 2do Trimestre"
                Else
                    sSalida = "3er y 4to Trimestre"
                End If
                If boIncAnyo Then sSalida = sSalida & " de " & Format(fFecha, "yyyy")
            Case "SEM" '1er Semestre
                If Month(fFecha) <= 6 Then
                    sSalida = "1er Semestre"
                Else
                    sSalida = "2do Semestre"
                End If
                If boIncAnyo Then sSalida = sSalida & " de " & Format(fFecha, "yyyy")
            Case "H-AMPM" '3:25 P.M.
                ' Upper-casing turns the culture's suffix into capitals, for example "3:25 PM".
                sSalida = UCase(Format(fFecha, "h:mm t\m"))
            Case "H-AMPM-L" '3:25 P.M.
                sSalida = Format(fFecha, "h:mm t\m")
            Case "HH-AMPM" '03:25 p.m.
                sSalida = UCase(Format(fFecha, "hh:mm t\m"))
            Case "HMS-AMPM" '03:25:23 p.m.
                sSalida = UCase(Format(fFecha, "h:mm:ss t\m"))
            Case "HMH" '3:25 Hrs
                sSalida = Format(fFecha, "h:mm") & " Hrs"
            Case "FT" 'ISO8601 - 2021-06-03T05:15:21 ISO complete
                sSalida = Format(fFecha, "yyyy-MM-ddTHH:mm:ss")
            Case "XS:DATE"
                sSalida = Format(fFecha, "yyyy-MM-dd")
            Case "DMA"
                sSalida = Format(fFecha, "ddMMyyyy")
            ' Any other code is used as a .NET custom format string, so "dd.MM" on 3 June gives
            ' "03.06".
            Case Else
                sSalida = Format(fFecha, sTipoAdj)
        End Select

        ' Only when sTipo ends in "-", dates on or after 30 Dec 2099 and the #12:00:00 AM# literal
        ' (the default DateTime value) are shown as "-" whatever the layout.
        If (fFecha >= #12/30/2099# Or fFecha = #12:00:00 AM#) And Right(sTipo, 1) = "-" Then sSalida = "-"

        pffFecha = sSalida

    End Function

    ''' <summary>
    ''' Builds a date literal for search text. The month is two digits, the day is unpadded, and
    ''' hyphens are used as separators, so they stay literal whatever the culture.
    ''' </summary>
    Public Function pffFecha_Busq(fValor As DateTime, Optional boHora As Boolean = False) As String
        'genera cadena de fecha para buscar en BD (default formatear sin tipo)

        On Error Resume Next

        Dim sSalida As String
        sSalida = "#" & Format(fValor, "MM-d-yyyy")
        ' With boHora, 3 June 2021 14:05:09 gives "#06-3-2021 14:05:09#". Without it, the result
        ' is "#06-3-2021#".
        If boHora Then sSalida = sSalida & " " & Format(fValor, "HH:mm:ss")
        sSalida = sSalida & "#"
        pffFecha_Busq = sSalida

    End Function

End Module

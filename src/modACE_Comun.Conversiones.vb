Partial Module modACE_Comun

Function CVFecha_Certificado(ByVal sFecha_Certificado As String) As Date
    'retorna la fecha y hora del sistema para la fecha y hora que
    ' que el certificado de firma trae. : "Sep 09 11:36:17 2015 GMT"
    'el certificado trae la fecha/hora gmt
    Dim d As Date
    Dim nmes As Integer
    Dim nDia As Integer
    Dim nHor As Integer
    Dim nMin As Integer
    Dim nSeg As Integer
    Dim nAnn As Integer
    Dim nDia_1 As Double
    Dim sMes As String
    sFecha_Certificado = Trim(sFecha_Certificado)
    ' Fields are read at fixed positions, e.g. "Sep 09 11:36:17 2015 GMT". The month is at 1, day
    ' 5, hour 8, minute 11, second 14, year 17 and "GMT" at 22. A prefix that is not a known month
    ' sends the whole text to CDate.
    sMes = Mid(sFecha_Certificado, 1, 3)
    Select Case sMes
        Case "Ene", "Jan" : nmes = 1
        Case "Feb" : nmes = 2
        Case "Mar" : nmes = 3
        Case "Abr", "Apr" : nmes = 4
        Case "May" : nmes = 5
        Case "Jun" : nmes = 6
        Case "Jul" : nmes = 7
        Case "Ago", "Aug" : nmes = 8
        Case "Sep" : nmes = 9
        Case "Oct" : nmes = 10
        Case "Nov" : nmes = 11
        Case "Dic", "Dec" : nmes = 12
        Case Else : Return CDate(sFecha_Certificado)
    End Select
    nDia = Mid(sFecha_Certificado, 5, 2)
    nHor = Mid(sFecha_Certificado, 8, 2)
    nMin = Mid(sFecha_Certificado, 11, 2)
    nSeg = Mid(sFecha_Certificado, 14, 2)
    nAnn = Mid(sFecha_Certificado, 17, 4)
    d = DateSerial(nAnn, nmes, nDia)
    d = d.AddHours(nHor)
    d = d.AddMinutes(nMin)
    d = d.AddSeconds(nSeg)
    ' obtiene diferencia de horas con gmt.
    nDia_1 = TimeZoneInfo.Local.GetUtcOffset(Date.Now).TotalHours
    If Mid(sFecha_Certificado, 22, 3) = "GMT" Then Return d.AddHours(nDia_1) ' agrega la diferencia horaria
    Return d
End Function

Function CVFecha(ByVal sFecha As String) As Date
    'convierte una fecha en cadena a date
    On Error Resume Next
    If Trim(sFecha) = "" Then Return Fix(Now)
    ' A lone "-" is read as the far date 31/12/2099.
    If Trim(sFecha) = "-" Then Return DateSerial(2099, 12, 31)
    Dim frutaT As String
    Dim tx As String
    Dim n As Long
    Dim nCar As Long
    Dim nDia As Long
    Dim nMes As Long
    Dim nAno As Long
    Dim c As String
    ' Weekday names are removed before the month names are replaced, so that "MARTES" does not
    ' lose "MAR" to the March rule and become "03TES".
    frutaT = Replace(UCase(sFecha), "LUNES", "")
    frutaT = Replace(frutaT, "MARTES", "")
    frutaT = Replace(frutaT, "Miércoles", "")
    frutaT = Replace(frutaT, "MIÉRCOLES", "")
    frutaT = Replace(frutaT, "JUEVES", "")
    frutaT = Replace(frutaT, "VIERNES", "")
    frutaT = Replace(frutaT, "SÁBADO", "")
    frutaT = Replace(frutaT, "SABADO", "")
    frutaT = Replace(frutaT, "DOMINGO", "")

    frutaT = Replace(frutaT, "MONDAY", "")
    frutaT = Replace(frutaT, "TUESDAY", "")
    frutaT = Replace(frutaT, "WEDNESDAY", "")
    frutaT = Replace(frutaT, "THURSDAY", "")
    frutaT = Replace(frutaT, "FRIDAY", "")
    frutaT = Replace(frutaT, "SATURDAY", "")
    frutaT = Replace(frutaT, "SUNDAY", "")

    frutaT = Replace(frutaT, ",", "") ' comas la final del dia de la semana
    frutaT = Replace(frutaT, " DEL ", " ") ' par la fecha larga
    frutaT = Replace(frutaT, " DE ", " ")


    ' Full month names come before their abbreviations. If "ENE" were replaced first, "ENERO"
    ' would become "01RO". For example, "15 de marzo de 2024" ends up as "15-03-2024".
    frutaT = Replace(frutaT, "ENERO", "01")
    frutaT = Replace(frutaT, "JANUARY", "01")
    frutaT = Replace(frutaT, "ENE", "01")
    frutaT = Replace(frutaT, "JAN", "01")
    frutaT = Replace(frutaT, "FEBRERO", "02")
    frutaT = Replace(frutaT, "FEBRUARY", "02")
    frutaT = Replace(frutaT, "FEB", "02")
    frutaT = Replace(frutaT, "MARZO", "03")
    frutaT = Replace(frutaT, "MARCH", "03")
    frutaT = Replace(frutaT, "MAR", "03")
    frutaT = Replace(frutaT, "MZO", "03")
    frutaT = Replace(frutaT, "ABRIL", "04")
    frutaT = Replace(frutaT, "APRIL", "04")
    frutaT = Replace(frutaT, "ABR", "04")
    frutaT = Replace(frutaT, "APR", "04")
    frutaT = Replace(frutaT, "MAYO", "05")
    frutaT = Replace(frutaT, "MAY", "05")
    frutaT = Replace(frutaT, "JUNIO", "06")
    frutaT = Replace(frutaT, "JUNE", "06")
    frutaT = Replace(frutaT, "JUN", "06")
    frutaT = Replace(frutaT, "JULIO", "07")
    frutaT = Replace(frutaT, "JULY", "07")
    frutaT = Replace(frutaT, "JUL", "07")
    frutaT = Replace(frutaT, "AGOSTO", "08")
    frutaT = Replace(frutaT, "AUGUST", "08")
    frutaT = Replace(frutaT, "AGO", "08")
    frutaT = Replace(frutaT, "AUG", "08")
    frutaT = Replace(frutaT, "SEPTIEMBRE", "09")
    frutaT = Replace(frutaT, "SEPTEMBER", "09")
    frutaT = Replace(frutaT, "SEP", "09")
    frutaT = Replace(frutaT, "OCTUBRE", "10")
    frutaT = Replace(frutaT, "OCTOBER", "10")
    frutaT = Replace(frutaT, "OCT", "10")
    frutaT = Replace(frutaT, "NOVIEMBRE", "11")
    frutaT = Replace(frutaT, "NOVEMBER", "11")
    frutaT = Replace(frutaT, "NOV", "11")
    frutaT = Replace(frutaT, "DICIEMBRE", "12")
    frutaT = Replace(frutaT, "DECEMBER", "12")
    frutaT = Replace(frutaT, "DIC", "12")
    frutaT = Replace(frutaT, "DEC", "12")
    frutaT = Replace(Trim(frutaT), "  ", " ")
    frutaT = Replace(frutaT, "  ", " ")
    frutaT = Replace(frutaT, " ", "-")
    frutaT = Replace(frutaT, "/", "-")
    frutaT = Replace(frutaT, "\", "-")
    frutaT = Replace(frutaT, "--", "-")
    nDia = Now.Day
    nMes = Now.Month
    nAno = Now.Year
    ' The order is always day, then month, then year. With a single separator the year stays the
    ' current one.
    nCar = InStr(1, frutaT, "-", CompareMethod.Text)
    If nCar > 0 Then
        nDia = CLng(Mid(frutaT, 1, nCar - 1))
        frutaT = Mid(frutaT, nCar + 1)
        nCar = InStr(1, frutaT, "-", CompareMethod.Text)
        If nCar > 0 Then
            nMes = CLng(Mid(frutaT, 1, nCar - 1))
            frutaT = Mid(frutaT, nCar + 1)
            If Len(frutaT) > 0 Then nAno = CLng(frutaT)
        Else
            nMes = CLng(frutaT)
        End If
    Else
        If Len(frutaT) < 3 Then Return Fix(Now)
        nCar = Len(frutaT)
        Select Case nCar
            ' With no separator, an odd length means a one-digit day. "150324" gives 15/03/2024,
            ' and "5032024" gives 05/03/2024.
            Case 7, 5, 3, 1 : nCar = 1
            Case Else : nCar = 2
        End Select
        nDia = CLng(Mid(frutaT, 1, nCar))
        nMes = CLng(Mid(frutaT, nCar + 1, 2))
        c = Mid(frutaT, nCar + 3)
        ' A year of 1 to 3 digits is counted from 2000.
        If Len(c) > 0 And Len(c) < 4 Then
            nAno = CLng(2000 + CLng(c))
        ElseIf Len(c) >= 4 Then
            nAno = CLng(Mid(c, 1, 4))
        End If
    End If
    CVFecha = DateSerial(nAno, nMes, nDia)
End Function

Function CVFechaT(ByVal sFecha As String) As Date
    'convierte una fecha text (aaaa-mm-ddThh:mi:ss en fecha completa)
    If sFecha = "" Or sFecha = "0" Then Return Nothing
    Dim d As Date
    ' This expects exactly yyyy-MM-ddTHH:mm:ss, the layout fechaT writes.
    d = DateSerial(CInt(Mid(sFecha, 1, 4)), CInt(Mid(sFecha, 6, 2)), CInt(Mid(sFecha, 9, 2)))
    d = d.AddHours(CInt(Mid(sFecha, 12, 2)))
    d = d.AddMinutes(CInt(Mid(sFecha, 15, 2)))
    d = d.AddSeconds(CInt(Mid(sFecha, 18, 2)))
    Return d
End Function

Function CVFechaTxt(ByVal sFecha As String, Optional boIncHora As Boolean = False) As Date
    'convierte un string conteniendo una fecha (aaaammdd, aaaammddhhmmss, aaaa-mm-ddThh:mm:ss en fecha completa)
    If sFecha = "" Or sFecha = "0" Then Return Nothing
    Dim d As Date
    ' Separators are stripped so the digits line up as yyyyMMddHHmmss. The time part is read only
    ' when boIncHora is set.
    sFecha = Replace(sFecha, "_", "", , , CompareMethod.Text)
    sFecha = Replace(sFecha, "-", "", , , CompareMethod.Text)
    sFecha = Replace(sFecha, "/", "", , , CompareMethod.Text)
    sFecha = Replace(sFecha, ":", "", , , CompareMethod.Text)
    sFecha = Replace(sFecha, " ", "", , , CompareMethod.Text)
    d = DateSerial(CInt(Mid(sFecha, 1, 4)), CInt(Mid(sFecha, 5, 2)), CInt(Mid(sFecha, 7, 2)))
    If boIncHora Then
        d = d.AddHours(CInt(Mid(sFecha, 9, 2)))
        d = d.AddMinutes(CInt(Mid(sFecha, 11, 2)))
        d = d.AddSeconds(CInt(Mid(sFecha, 13, 2)))
    End If
    Return d
End Function

Function CVFechaF(ByVal fFecha As Date) As Date
    'extrae la fecha (sin hora ni minutos) de un date
    Return Date.FromOADate(Fix(fFecha.ToOADate))
End Function

Function fechaT(ByVal fecha As Date) As String
    Return Format(fecha, "yyyy-MM-ddTHH:mm:ss")
End Function

Function EsFecha(ByVal sTexto As String) As Boolean
    If sTexto = "" Then Return False
    If IsDate(sTexto) Then Return True
    ' This accepts any text holding "/" or "-", even one that is not a valid date.
    If InStr(sTexto, "/", CompareMethod.Text) > 0 Or InStr(sTexto, "-", CompareMethod.Text) > 0 Then Return True
    Return False
End Function

Function CVDoble(ByVal sValor As String) As Double
    'convierte un valor string a su correspondiente valor numerico
    On Error Resume Next
    Dim cara As String
    Dim i As Long
    Dim a As String
    Dim bPunto As Boolean = False
    ' Only digits, the first dot and "%" are kept, so "1,234.50" gives 1234.5. A "-" or "(" before
    ' any digit makes the value negative, so "(12)" gives -12.
    If sValor Is Nothing Or sValor = "-" Or sValor = "" Or sValor = "0" Then Return 0.0
    a = "0"
    Dim iDerecha As Boolean = False
    For i = 1 To Len(sValor)
        cara = Mid(sValor, i, 1)
        If cara >= "0" And cara <= "9" Then a = a & cara
        If cara = "." And bPunto = False Then
            a = a & cara
            bPunto = True
        End If
        If cara = "%" Then a = a & cara : iDerecha = True
        If (cara = "-" Or cara = "(") And a = "0" Then a = "-0"
    Next
    If a = "." Or a = "" Then a = "0"
    ' Text containing a percent sign is handed to EvalCM rather than CDbl.
    If InStr(1, a, "%", CompareMethod.Text) > 0 Then
        CVDoble = EvalCM(a, 0)
    Else
        CVDoble = CDbl(a)
    End If
End Function

Public Function CV_ValBinaryToLong(ByVal binary_value As String) As Long
    ' Trim and remove all spaces.
    binary_value = binary_value.Trim.ToUpper
    If binary_value.StartsWith("&B") Then binary_value = binary_value.Substring(2)
    binary_value = binary_value.Replace(" ", "")
    ' Force the string to be 64 characters long.
    binary_value = binary_value.PadLeft(64, "0"c)
    ' Parse each group of 4 digits.
    Dim hex_value As String = ""
    For group As Integer = 0 To 15
        ' Get the value of this group.
        Dim big_value As Integer = 1
        Dim value As Integer = 0
        For i As Integer = 3 To 0 Step -1
            ' Position 3 of each group is the lowest bit, so "0101" gives 5.
            If binary_value.Substring(group * 4 + i, 1).Equals("1") Then value += big_value
            big_value = big_value * 2
        Next i
        hex_value &= value.ToString("X")
    Next group
    ' Convert the hex value into a long.
    Return Long.Parse(hex_value, Globalization.NumberStyles.HexNumber)
End Function

Public Function CV_ValLongToBinary(ByVal long_value As Long, Optional separate_bytes As Boolean = True, Optional iCantChr As Integer = -1) As String
    ' Convert to hex.
    Dim hex_value As String = long_value.ToString("X")
    ' Pad the hex value to full length.
    hex_value = hex_value.PadLeft(16, "0"c)
    ' Parse the digits.
    Dim binary_value As String = ""
    For i As Integer = 0 To 15
        ' Parse this digit.
        Dim value As Integer = Integer.Parse(hex_value.Substring(i, 1), Globalization.NumberStyles.HexNumber)
        Dim digit_value As Integer = &H8

        Dim this_value As String = ""
        For j = 0 To 3
            If (value And digit_value) <> 0 Then
                this_value &= "1"
            Else
                this_value &= "0"
            End If
            digit_value = digit_value \ 2
        Next j
        binary_value &= this_value
    Next i
    ' By default the output is 8 bytes separated by spaces, 71 characters in all.
    If separate_bytes Then
        Dim sBin As String = ""
        For i As Integer = 0 To binary_value.Length - 8 Step 8
            sBin &= binary_value.Substring(i, 8) & " "
        Next i
        binary_value = sBin.Substring(0, sBin.Length - 1)
    ElseIf iCantChr > 0 Then
        Dim nPri As Long = InStr(binary_value, "1", CompareMethod.Text)
        If nPri = 0 Then nPri = binary_value.Length
        Dim sVal As String = Mid(binary_value, nPri)
        binary_value = sVal.PadLeft(iCantChr, "0")
    End If
    Return binary_value
End Function

End Module

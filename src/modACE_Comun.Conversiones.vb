' Converts between text and Date values in several layouts, and between Long numbers and binary
' text. CVFecha_Certificado reads a fixed-column "Mon dd hh:mm:ss yyyy GMT" stamp and shifts GMT
' times by the local offset. CVFecha handles free-form Spanish or English dates by removing
' weekday names and turning month names into numbers before splitting day, month and year.
' CVFechaT and CVFechaTxt read fixed-position numeric layouts, and CVDoble filters a string down
' to digits, one point and a sign before converting. The binary functions pass through a 16-digit
' hexadecimal string, four bits per digit, and none of the functions share state.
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
    ' The first three characters pick the month with a case-sensitive match. Any other prefix
    ' sends the whole text to CDate unchanged.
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
    ' The columns are fixed. In "Sep 09 11:36:17 2015 GMT", day is at 5, hour at 8, minute at 11,
    ' second at 14 and year at 17. A non-numeric slice makes the implicit Integer conversion
    ' throw.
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
    ' Only an exact "GMT" at columns 22-24 triggers the shift. Any other suffix returns the time
    ' as read.
    If Mid(sFecha_Certificado, 22, 3) = "GMT" Then Return d.AddHours(nDia_1) ' agrega la diferencia horaria
    Return d
End Function

Function CVFecha(ByVal sFecha As String) As Date
    'convierte una fecha en cadena a date
    If Trim(sFecha) = "" Then Return Today
    If Trim(sFecha) = "-" Then Return DateSerial(2099, 12, 31)
    Dim sFechaTxt As String
    Dim nCar As Long
    Dim nDia As Long
    Dim nMes As Long
    Dim nAno As Long
    Dim c As String
    sFechaTxt = Replace(UCase(sFecha), "LUNES", "")
    sFechaTxt = Replace(sFechaTxt, "MARTES", "")
    sFechaTxt = Replace(sFechaTxt, "Miércoles", "")
    sFechaTxt = Replace(sFechaTxt, "MIÉRCOLES", "")
    sFechaTxt = Replace(sFechaTxt, "JUEVES", "")
    sFechaTxt = Replace(sFechaTxt, "VIERNES", "")
    sFechaTxt = Replace(sFechaTxt, "SÁBADO", "")
    sFechaTxt = Replace(sFechaTxt, "SABADO", "")
    sFechaTxt = Replace(sFechaTxt, "DOMINGO", "")

    sFechaTxt = Replace(sFechaTxt, "MONDAY", "")
    sFechaTxt = Replace(sFechaTxt, "TUESDAY", "")
    sFechaTxt = Replace(sFechaTxt, "WEDNESDAY", "")
    sFechaTxt = Replace(sFechaTxt, "THURSDAY", "")
    sFechaTxt = Replace(sFechaTxt, "FRIDAY", "")
    sFechaTxt = Replace(sFechaTxt, "SATURDAY", "")
    sFechaTxt = Replace(sFechaTxt, "SUNDAY", "")

    ' Commas and the connectors " DE " and " DEL " go first. "Lunes, 5 de Marzo del 2024" ends up
    ' as "5 03 2024" and then "5-03-2024".
    sFechaTxt = Replace(sFechaTxt, ",", "") ' comas la final del dia de la semana
    sFechaTxt = Replace(sFechaTxt, " DEL ", " ") ' par la fecha larga
    sFechaTxt = Replace(sFechaTxt, " DE ", " ")


    ' Full month names must be replaced before their abbreviations. If "MAR" ran before "MARZO",
    ' the text would be left as "03ZO", and "MAY" before "MAYO" would leave "05O".
    sFechaTxt = Replace(sFechaTxt, "ENERO", "01")
    sFechaTxt = Replace(sFechaTxt, "JANUARY", "01")
    sFechaTxt = Replace(sFechaTxt, "ENE", "01")
    sFechaTxt = Replace(sFechaTxt, "JAN", "01")
    sFechaTxt = Replace(sFechaTxt, "FEBRERO", "02")
    sFechaTxt = Replace(sFechaTxt, "FEBRUARY", "02")
    sFechaTxt = Replace(sFechaTxt, "FEB", "02")
    sFechaTxt = Replace(sFechaTxt, "MARZO", "03")
    sFechaTxt = Replace(sFechaTxt, "MARCH", "03")
    sFechaTxt = Replace(sFechaTxt, "MAR", "03")
    sFechaTxt = Replace(sFechaTxt, "MZO", "03")
    sFechaTxt = Replace(sFechaTxt, "ABRIL", "04")
    sFechaTxt = Replace(sFechaTxt, "APRIL", "04")
    sFechaTxt = Replace(sFechaTxt, "ABR", "04")
    sFechaTxt = Replace(sFechaTxt, "APR", "04")
    sFechaTxt = Replace(sFechaTxt, "MAYO", "05")
    sFechaTxt = Replace(sFechaTxt, "MAY", "05")
    sFechaTxt = Replace(sFechaTxt, "JUNIO", "06")
    sFechaTxt = Replace(sFechaTxt, "JUNE", "06")
    sFechaTxt = Replace(sFechaTxt, "JUN", "06")
    sFechaTxt = Replace(sFechaTxt, "JULIO", "07")
    sFechaTxt = Replace(sFechaTxt, "JULY", "07")
    sFechaTxt = Replace(sFechaTxt, "JUL", "07")
    sFechaTxt = Replace(sFechaTxt, "AGOSTO", "08")
    sFechaTxt = Replace(sFechaTxt, "AUGUST", "08")
    sFechaTxt = Replace(sFechaTxt, "AGO", "08")
    sFechaTxt = Replace(sFechaTxt, "AUG", "08")
    sFechaTxt = Replace(sFechaTxt, "SEPTIEMBRE", "09")
    sFechaTxt = Replace(sFechaTxt, "SEPTEMBER", "09")
    sFechaTxt = Replace(sFechaTxt, "SEP", "09")
    sFechaTxt = Replace(sFechaTxt, "OCTUBRE", "10")
    sFechaTxt = Replace(sFechaTxt, "OCTOBER", "10")
    sFechaTxt = Replace(sFechaTxt, "OCT", "10")
    sFechaTxt = Replace(sFechaTxt, "NOVIEMBRE", "11")
    sFechaTxt = Replace(sFechaTxt, "NOVEMBER", "11")
    sFechaTxt = Replace(sFechaTxt, "NOV", "11")
    sFechaTxt = Replace(sFechaTxt, "DICIEMBRE", "12")
    sFechaTxt = Replace(sFechaTxt, "DECEMBER", "12")
    sFechaTxt = Replace(sFechaTxt, "DIC", "12")
    sFechaTxt = Replace(sFechaTxt, "DEC", "12")
    ' Double spaces are collapsed, then spaces, slashes and backslashes all become hyphens, so the
    ' splitting below only has to look for "-".
    sFechaTxt = Replace(Trim(sFechaTxt), "  ", " ")
    sFechaTxt = Replace(sFechaTxt, "  ", " ")
    sFechaTxt = Replace(sFechaTxt, " ", "-")
    sFechaTxt = Replace(sFechaTxt, "/", "-")
    sFechaTxt = Replace(sFechaTxt, "\", "-")
    sFechaTxt = Replace(sFechaTxt, "--", "-")
    ' Any part the text leaves out falls back to the current day, month or year.
    nDia = Now.Day
    nMes = Now.Month
    nAno = Now.Year
    ' With hyphens, the order is day, month, year. "5-03" keeps the current year, and a trailing
    ' hyphen leaves the year unchanged. CLng throws on a piece that is not a number, such as an
    ' unrecognised month word.
    nCar = InStr(1, sFechaTxt, "-", CompareMethod.Text)
    If nCar > 0 Then
        nDia = CLng(Mid(sFechaTxt, 1, nCar - 1))
        sFechaTxt = Mid(sFechaTxt, nCar + 1)
        nCar = InStr(1, sFechaTxt, "-", CompareMethod.Text)
        If nCar > 0 Then
            nMes = CLng(Mid(sFechaTxt, 1, nCar - 1))
            sFechaTxt = Mid(sFechaTxt, nCar + 1)
            If Len(sFechaTxt) > 0 Then nAno = CLng(sFechaTxt)
        Else
            nMes = CLng(sFechaTxt)
        End If
    Else
        ' Without separators, the text is read as compact digits, and fewer than three characters
        ' yields today.
        If Len(sFechaTxt) < 3 Then Return Today
        nCar = Len(sFechaTxt)
        ' Odd lengths (1, 3, 5, 7) take a one-digit day and the rest take two. "50324" gives day
        ' 5, month 03, year 24; "05032024" gives day 05, month 03, year 2024.
        Select Case nCar
            Case 7, 5, 3, 1 : nCar = 1
            Case Else : nCar = 2
        End Select
        nDia = CLng(Mid(sFechaTxt, 1, nCar))
        nMes = CLng(Mid(sFechaTxt, nCar + 1, 2))
        c = Mid(sFechaTxt, nCar + 3)
        ' A one-to-three-digit year gets 2000 added ("24" becomes 2024). Four or more digits use
        ' only the first four.
        If Len(c) > 0 And Len(c) < 4 Then
            nAno = 2000 + CLng(c)
        ElseIf Len(c) >= 4 Then
            nAno = CLng(Mid(c, 1, 4))
        End If
    End If
    ' DateSerial rolls an out-of-range day or month into the next period, so day 31 of month 04
    ' becomes the first of May.
    CVFecha = DateSerial(nAno, nMes, nDia)
End Function

Function CVFechaT(ByVal sFecha As String) As Date
    'convierte una fecha text (aaaa-mm-ddThh:mi:ss en fecha completa)
    If sFecha = "" Or sFecha = "0" Then Return Nothing
    Dim d As Date
    ' Positions follow yyyy-MM-ddTHH:mm:ss. A shorter string gives empty slices, and CInt throws
    ' on those.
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
    ' Removing "_", "-", "/", ":" and spaces turns "yyyy-MM-dd HH:mm:ss" into "yyyyMMddHHmmss", so
    ' the fixed positions below apply.
    sFecha = Replace(sFecha, "_", "", , , CompareMethod.Text)
    sFecha = Replace(sFecha, "-", "", , , CompareMethod.Text)
    sFecha = Replace(sFecha, "/", "", , , CompareMethod.Text)
    sFecha = Replace(sFecha, ":", "", , , CompareMethod.Text)
    sFecha = Replace(sFecha, " ", "", , , CompareMethod.Text)
    d = DateSerial(CInt(Mid(sFecha, 1, 4)), CInt(Mid(sFecha, 5, 2)), CInt(Mid(sFecha, 7, 2)))
    ' Without boIncHora, the result is midnight of that day and any time digits are ignored.
    If boIncHora Then
        d = d.AddHours(CInt(Mid(sFecha, 9, 2)))
        d = d.AddMinutes(CInt(Mid(sFecha, 11, 2)))
        d = d.AddSeconds(CInt(Mid(sFecha, 13, 2)))
    End If
    Return d
End Function

''' <summary>
''' In an OLE Automation date the whole part counts days and the fraction holds the time of day. Fix
''' drops the fraction, leaving midnight.
''' </summary>
Function CVFechaF(ByVal fFecha As Date) As Date
    'extrae la fecha (sin hora ni minutos) de un date
    Return Date.FromOADate(Fix(fFecha.ToOADate))
End Function

''' <summary>
''' Produces second-precision text in the layout CVFechaT reads back.
''' </summary>
Function fechaT(ByVal fecha As Date) As String
    Return Format(fecha, "yyyy-MM-ddTHH:mm:ss")
End Function

Function EsFecha(ByVal sTexto As String) As Boolean
    If sTexto = "" Then Return False
    If IsDate(sTexto) Then Return True
    ' Text that IsDate rejects still counts as a date if it contains "/" or "-", so "-5" returns
    ' True.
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
    If sValor Is Nothing Or sValor = "-" Or sValor = "" Or sValor = "0" Then Return 0.0
    a = "0"
    Dim iDerecha As Boolean = False
    ' Only digits and the first point are kept, so "1,234.50" becomes "01234.50" (1234.5). A "-"
    ' or "(" makes the value negative only before any digit: "(12)" gives -12, but "5-3" gives 53.
    For i = 1 To Len(sValor)
        cara = Mid(sValor, i, 1)
        If cara >= "0" And cara <= "9" Then a = a & cara
        If cara = "." And bPunto = False Then
            a = a & cara
            bPunto = True
        End If
        ' A percent sign is kept in the text and sends it to EvalCM instead of CDbl.
        If cara = "%" Then a = a & cara : iDerecha = True
        If (cara = "-" Or cara = "(") And a = "0" Then a = "-0"
    Next
    If a = "." Or a = "" Then a = "0"
    If InStr(1, a, "%", CompareMethod.Text) > 0 Then
        CVDoble = EvalCM(a, 0)
    Else
        CVDoble = CDbl(a)
    End If
End Function

Public Function CV_ValBinaryToLong(ByVal binary_value As String) As Long
    ' Trim and remove all spaces.
    binary_value = binary_value.Trim.ToUpper
    ' After the "&B" prefix and spaces are removed, the text is padded to 64 bits. Any character
    ' other than "1" counts as 0.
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
        ' Within a group of four, the last character has weight 1 and the first weight 8, so
        ' "0101" gives 5.
        For i As Integer = 3 To 0 Step -1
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
        ' The mask starts at 8 and halves each pass, writing the bits from high to low.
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
    ' Byte grouping wins over iCantChr and yields eight 8-bit groups separated by single spaces.
    If separate_bytes Then
        Dim sBin As String = ""
        For i As Integer = 0 To binary_value.Length - 8 Step 8
            sBin &= binary_value.Substring(i, 8) & " "
        Next i
        binary_value = sBin.Substring(0, sBin.Length - 1)
    ElseIf iCantChr > 0 Then
        ' Leading zeros are dropped and the value is padded back to iCantChr, with no truncation.
        ' For 5 and 8 this gives "00000101". For zero, only the final "0" is kept before padding.
        Dim nPri As Long = InStr(binary_value, "1", CompareMethod.Text)
        If nPri = 0 Then nPri = binary_value.Length
        Dim sVal As String = Mid(binary_value, nPri)
        binary_value = sVal.PadLeft(iCantChr, "0")
    End If
    Return binary_value
End Function

End Module

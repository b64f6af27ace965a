' Converts a Mexican state, given as a name, an abbreviation or a two-digit key, into whichever of
' those three forms is requested. It also fills a period ComboBox with numbered entries for
' months, bimesters, quarters, semesters, the year and special ranges. The entries in that
' ComboBox depend on a mode byte. The two routines share no state and can be called in any order.
' Both run under On Error Resume Next, so a runtime error skips to the next statement instead of
' being raised.
Partial Module modACE_Comun

    ''' <summary>
    ''' The input is upper-cased before matching, so "jal", "Jal" and "JALISCO" all resolve alike.
    ''' The key, abbreviation and full name are all set first, and sFormato then picks one of them.
    ''' For example, ("Jalisco", "SAT") gives "14" and ("14", "Completo") gives "JALISCO".
    ''' </summary>
    Function pfc_ClaveEstado(sEstado As String, sFormato As String) As String
        On Error Resume Next
        Dim sClave As String = Nothing
        Dim sCorto As String
        Dim sCompleto As String

        'Veremos si nos mandan la clave o el nombre
        Select Case UCase(sEstado)
            Case "AGUASCALIENTES", "AGS", "01"
                sClave = "01"
                sCorto = "AGS"
                sCompleto = "AGUASCALIENTES"
            Case "BAJA CALIFORNIA", "BC", "02"
                sClave = "02"
                sCorto = "BC"
                sCompleto = "BAJA CALIFORNIA"
            Case "BAJA CALIFORNIA SUR", "BCS", "03"
                sClave = "03"
                sCorto = "BCS"
                sCompleto = "BAJA CALIFORNIA SUR"
            Case "CAMPECHE", "CAM", "04"
                sClave = "04"
                sCorto = "CAM"
                sCompleto = "CAMPECHE"
            Case "COAHUILA", "COA", "05"
                sClave = "05"
                sCorto = "COA"
                sCompleto = "COAHUILA"
            Case "COLIMA", "COL", "06"
                sClave = "06"
                sCorto = "COL"
                sCompleto = "COLIMA"
            Case "CHIAPAS", "CHA", "07"
                sClave = "07"
                sCorto = "CHA"
                sCompleto = "CHIAPAS"
            Case "CHIHUAHUA", "CHI", "08"
                sClave = "08"
                sCorto = "CHI"
                sCompleto = "CHIHUAHUA"
            Case "DISTRITO FEDERAL", "DF", "09"
                sClave = "09"
                sCorto = "DF"
                sCompleto = "DISTRITO FEDERAL"
            Case "DURANGO", "DUR", "10"
                sClave = "10"
                sCorto = "DUR"
                sCompleto = "DURANGO"
            Case "GUANAJUATO", "GTO", "11"
                sClave = "11"
                sCorto = "GTO"
                sCompleto = "GUANAJUATO"
            Case "GUERRERO", "GUE", "12"
                sClave = "12"
                sCorto = "GUE"
                sCompleto = "GUERRERO"
            Case "HIDALGO", "HID", "13"
                sClave = "13"
                sCorto = "HID"
                sCompleto = "HIDALGO"
            Case "JALISCO", "JAL", "14"
                sClave = "14"
                sCorto = "JAL"
                sCompleto = "JALISCO"
            ' Both the accented and unaccented spellings match here, but the returned full name is
            ' always the accented one; the same holds for the Querétaro and San Luis Potosí cases.
            Case "ESTADO DE MÉXICO", "EMX", "ESTADO DE MEXICO", "15"
                sClave = "15"
                sCorto = "EMX"
                sCompleto = "ESTADO DE MÉXICO"
            Case "MICHOACÁN", "MIC", "16"
                sClave = "16"
                sCorto = "MIC"
                sCompleto = "MICHOACÁN"
            Case "MORELOS", "MOR", "17"
                sClave = "17"
                sCorto = "MOR"
                sCompleto = "MORELOS"
            Case "NAYARIT", "NAY", "18"
                sClave = "18"
                sCorto = "NAY"
                sCompleto = "NAYARIT"
            Case "NUEVO LEÓN", "NL", "19"
                sClave = "19"
                sCorto = "NL"
                sCompleto = "NUEVO LEÓN"
            Case "OAXACA", "OAX", "20"
                sClave = "20"
                sCorto = "OAX"
                sCompleto = "OAXACA"
            Case "PUEBLA", "PUE", "21"
                sClave = "21"
                sCorto = "PUE"
                sCompleto = "PUEBLA"
            Case "QUERÉTARO", "QUE", "QUERETARO", "22"
                sClave = "22"
                sCorto = "QUE"
                sCompleto = "QUERÉTARO"
            Case "QUINTANA ROO", "QUI", "23"
                sClave = "23"
                sCorto = "QUI"
                sCompleto = "QUINTANA ROO"
            Case "SAN LUIS POTOSÍ", "SLP", "SAN LUIS POTOSI", "24"
                sClave = "24"
                sCorto = "SLP"
                sCompleto = "SAN LUIS POTOSÍ"
            Case "SINALOA", "SIN", "25"
                sClave = "25"
                sCorto = "SIN"
                sCompleto = "SINALOA"
            Case "SONORA", "SON", "26"
                sClave = "26"
                sCorto = "SON"
                sCompleto = "SONORA"
            Case "TABASCO", "TAB", "27"
                sClave = "27"
                sCorto = "TAB"
                sCompleto = "TABASCO"
            Case "TAMAULIPAS", "TAM", "28"
                sClave = "28"
                sCorto = "TAM"
                sCompleto = "TAMAULIPAS"
            Case "TLAXCALA", "TLA", "29"
                sClave = "29"
                sCorto = "TLA"
                sCompleto = "TLAXCALA"
            Case "VERACRUZ", "VER", "30"
                sClave = "30"
                sCorto = "VER"
                sCompleto = "VERACRUZ"
            Case "YUCATÁN", "YUC", "31"
                sClave = "31"
                sCorto = "YUC"
                sCompleto = "YUCATÁN"
            Case "ZACATECAS", "ZAC", "32"
                sClave = "32"
                sCorto = "ZAC"
                sCompleto = "ZACATECAS"
            ' For unmatched input the key is "00" and the abbreviation is empty. The full name is
            ' the input exactly as passed, without upper-casing. So ("Texas", "Completo") returns
            ' "Texas" and ("Texas", "Abrev") returns "".
            Case Else
                sClave = "00"
                sCorto = ""
                sCompleto = sEstado
        End Select

        ' Format names are compared exactly and case-sensitively. "DIPSS2003" and "SAT" both yield
        ' the numeric key, and any other format value falls back to the abbreviation, the same as
        ' "Abrev".
        Select Case sFormato
            Case "DIPSS2003", "SAT"
                Return sClave
            Case "Abrev"
                Return sCorto
            Case "Completo"
                Return sCompleto
            Case Else
                Return sCorto
        End Select
    End Function

    ''' <summary>
    ''' The ids encode the period kind and its starting month. Months use 1 to 12, bimesters 21 to
    ''' 31, quarters 41, 44, 47 and 50, semesters 61 and 67, and the year 100. Special choices use
    ''' 101, 102, 103, 189 and 199. byManejoEsp decides which of these groups are added.
    ''' </summary>
    Sub pfaCB_Periodo(cbPeriodo As System.Windows.Forms.ComboBox, lAnyoAct As Int64, Optional byManejoEsp As Byte = 0)
        On Error Resume Next
        Dim n As Int64
        Dim conaño As Boolean

        ' A zero year means the current year is used and labels are built without a year; any
        ' other value is used as given and is shown in the labels.
        If lAnyoAct = 0 Then
            conaño = False
            lAnyoAct = Microsoft.VisualBasic.Year(Microsoft.VisualBasic.Now)
        Else
            conaño = True
        End If

        'Usamos 20 para cuando se presentan botones en lugar de combo
        Dim oComboList As List(Of modDef.ComboList) = New List(Of modDef.ComboList)()
        ' The twelve month entries are added in every mode, so they always come first in the list.
        For n = 1 To 12
            oComboList.Add(New modDef.ComboList(n, pffFecha(DateSerial(lAnyoAct, n, 1), "FMA", conaño)))
        Next

        ' Each id is the starting month plus a fixed offset. Bimesters step by 2 from month 1,
        ' giving 21, 23 and so on up to 31. Quarters step by 3, giving 41 to 50, and semesters
        ' step by 6, giving 61 and 67. These groups are left out in modes 20, 3, 4, 89 and 99.
        If byManejoEsp <> 20 And byManejoEsp <> 3 And byManejoEsp <> 4 And byManejoEsp <> 89 And byManejoEsp <> 99 Then
            For n = 1 To 12 Step 2
                oComboList.Add(New modDef.ComboList(n + 20, pffFecha(DateSerial(lAnyoAct, n, 1), "BIM", conaño)))
            Next n
            For n = 1 To 12 Step 3
                oComboList.Add(New modDef.ComboList(n + 40, pffFecha(DateSerial(lAnyoAct, n, 1), "TRIM", conaño)))
            Next n
            For n = 1 To 12 Step 6
                oComboList.Add(New modDef.ComboList(n + 60, pffFecha(DateSerial(lAnyoAct, n, 1), "SEM", conaño)))
            Next n
        End If

        ' Mode 20 still gets the annual entry even though it skips the sub-year groups. Format
        ' "0000" pads the year in the label to four digits.
        If byManejoEsp <> 3 And byManejoEsp <> 4 And byManejoEsp <> 89 And byManejoEsp <> 99 Then
            oComboList.Add(New modDef.ComboList(100, "Anual" & Microsoft.VisualBasic.IIf(conaño, " para el " & Format(lAnyoAct, "0000"), "")))
        End If

        ' Modes 4 and 89 add the user-defined range 102, and mode 89 also adds 189. Mode 10 adds
        ' only 101, and modes 98 and 99 add 199. Modes 20, 5 and 3 add nothing here, and every
        ' other mode gets 102 and 103, plus a 101 entry.
        If byManejoEsp = 4 Or byManejoEsp = 89 Then
            'Reportes analíticos de contabilidad
            oComboList.Add(New modDef.ComboList(102, "Período Especificado por el Usuario"))
            If byManejoEsp = 89 Then
                oComboList.Add(New modDef.ComboList(189, "CFDIs Seleccionados"))
            End If

        ElseIf byManejoEsp = 10 Then
            'Aquí siempre va todo el historial
            oComboList.Add(New modDef.ComboList(101, "Historial Completo"))
        ElseIf byManejoEsp = 98 Or byManejoEsp = 99 Then
            'Cierre del ejercicio
            oComboList.Add(New modDef.ComboList(199, "Cierre del ejercicio"))
        ElseIf byManejoEsp <> 20 And byManejoEsp <> 5 And byManejoEsp <> 3 Then
            'Reportes analíticos de contabilidad
            oComboList.Add(New modDef.ComboList(102, "Período Especificado por el Usuario"))
            'Analíticas de Costos
            oComboList.Add(New modDef.ComboList(103, "Día"))
            ' Mode 2 gets no 101 entry. Mode 1 gets 101 labelled "Consecutivo" below instead of
            ' "Historial Completo".
            If byManejoEsp <> 2 And byManejoEsp <> 1 Then
                oComboList.Add(New modDef.ComboList(101, "Historial Completo"))
            End If
            If byManejoEsp = 1 Then
                'Polizas individuales, la opcion completo es Consecutivo
                oComboList.Add(New modDef.ComboList(101, "Consecutivo"))
            End If
        End If

        ' The whole list is assigned as the data source in one step, and its order above is the
        ' order shown in the control.
        cbPeriodo.DataSource = oComboList
        cbPeriodo.DisplayMember = "name"
        cbPeriodo.ValueMember = "id"
    End Sub

End Module

Partial Module modACE_Comun

    Public Function CS_RFC(ByVal sValor As String) As String
        'Proposito: Obtener el formato del R.F.C. con homoclave
        'Recibe:    sValor = R.F.C. con o sin guiones
        'Devuelve:  Persona moral (12): AAA-aammdd-HHH; persona física (13): AAAA-aammdd-HHH;
        '           "" cuando no es un R.F.C. válido
        On Error Resume Next
        Dim sRFC As String

        sRFC = UCase(CS_QuitarGuiones(Trim(sValor)))
        CS_RFC = ""
        If Len(sRFC) = 12 Then
            If sRFC Like "[A-ZÑ&][A-ZÑ&][A-ZÑ&]######[A-Z0-9][A-Z0-9][A-Z0-9]" Then
                CS_RFC = Mid(sRFC, 1, 3) & "-" & Mid(sRFC, 4, 6) & "-" & Mid(sRFC, 10, 3)
            End If
        ElseIf Len(sRFC) = 13 Then
            If sRFC Like "[A-ZÑ&][A-ZÑ&][A-ZÑ&][A-ZÑ&]######[A-Z0-9][A-Z0-9][A-Z0-9]" Then
                CS_RFC = Mid(sRFC, 1, 4) & "-" & Mid(sRFC, 5, 6) & "-" & Mid(sRFC, 11, 3)
            End If
        End If
        Err.Clear()
    End Function

    Public Function CS_RFC_Empl(ByVal sValor As String) As String
        'Proposito: Obtener el formato del R.F.C. de persona física sin homoclave (empleados)
        'Recibe:    sValor = R.F.C. con o sin guiones
        'Devuelve:  AAAA-aammdd; "" cuando no tiene esa forma
        On Error Resume Next
        Dim sRFC As String

        sRFC = UCase(CS_QuitarGuiones(Trim(sValor)))
        CS_RFC_Empl = ""
        If Len(sRFC) = 10 Then
            If sRFC Like "[A-ZÑ&][A-ZÑ&][A-ZÑ&][A-ZÑ&]######" Then
                CS_RFC_Empl = Mid(sRFC, 1, 4) & "-" & Mid(sRFC, 5, 6)
            End If
        End If
        Err.Clear()
    End Function

End Module

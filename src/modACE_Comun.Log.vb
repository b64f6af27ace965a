Partial Module modACE_Comun

    ''' <summary>
    ''' Appends one dated line to ZenroRel_Errores.log in the data folder (AP_DB_Ubicacion, else
    ''' AP_Ubicacion, else the temporary folder). A failure to write is ignored.
    ''' </summary>
    Public Sub pfcLog_Error(sTexto As String)
        Try
            Dim sCarpeta As String = If(AP_DB_Ubicacion <> "", AP_DB_Ubicacion, If(AP_Ubicacion <> "", AP_Ubicacion, IO.Path.GetTempPath))
            IO.File.AppendAllText(IO.Path.Combine(sCarpeta, "ZenroRel_Errores.log"), Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & sTexto & vbCrLf)
        Catch
        End Try
    End Sub

End Module

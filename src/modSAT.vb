Module modSAT
    ''' <summary>Se realizan la consulta de CFDI ante el SAT</summary>
    Public Function pfwsSAT_ConsultaCFDI(ByVal sOperacion As String, ByVal sEM_RFC As String, ByVal sCL_RFC As String, ByVal sTotal As String, ByVal sUUID As String, ByRef respEstado As wsSAT_ConsultaCFDI.Acuse) As Boolean
        ' Returns True on any error or unknown operation and False only when the query
        ' finished; only the CFDI_Estado branch sets respEstado.
        Dim sError As String = "Error al consultar el CFDI SAT"

        ' The form is created before the Try so the catch block can close and dispose it.
        Dim fProceso As frmUTC_Proceso = New frmUTC_Proceso
        fProceso.Show()
        fProceso.Text = "Consulta de CFDI ante el SAT"
        fProceso.lbEstado.Text = "Consulta de CFDI ante el SAT"
        pfw_Proceso(fProceso, 0, "Obtener Token")
        fProceso.Visible = True


        Try
            ' sError is set before each step so the error message names the step that failed.
            sError = "Creando WS SAT Consulta CFDI - Obtener Token"
            Dim ws As wsSAT_ConsultaCFDI.ConsultaCFDIService = New wsSAT_ConsultaCFDI.ConsultaCFDIService()
            sError = "Creando WS SAT Consulta CFDI - Cargar Certificado"

            ' 30 / 100 evaluates to the Double 0.3.
            pfw_Proceso(fProceso, 30 / 100, "Generando operación " & sOperacion & " SAT")

            sError = "Procesando datos " & sOperacion
            pfw_Proceso(fProceso, 35 / 100, "Procesando datos " & sOperacion & " SAT")

            ' -- Datos de entrada para la consulta --
            'A.Emisor + B.Receptor + C.Total + D.UUID de los datos
            'Validar la notación de los datos a enviar de acuerdo a lo siguiente : 
            'Emisor y Receptor RFC: “&re=xxxxxxxxx&rr=yyyyyyyyy&” y UUID: “&id=zzzzzzzzz”, donde xxx, yyy y zzz son los datos y &, = son separadores. 
            'Total: “&tt=0000000000.000000”, donde se integra el monto de 10 enteros y 6 decimales, 
            'en caso de no contar con todas las posiciones se deberá anteponer ceros hasta cubrir dicho formato; 
            'para el caso de este ejemplo se trataba de un monto de 1 peso, 
            'su representación impresa es el digito 1. y el separador decimal (.) y el significado de los 6 ceros son decimales que se asumen ceros.

            'A)  RFC del Emisor 9 – 13 caracteres
            'B) RFC del Receptor 9 – 13 caracteres
            'C) Total a 17 caracteres
            'D) UUID de CFDI 36 caracteres


            Select Case sOperacion
                Case "CFDI_Estado"
                    Dim sDatosCampos As String = "?"

                    ' sTotal is sent as given, so the caller must pad it to 17 characters, for
                    ' example 1 peso as 0000000001.000000.
                    sDatosCampos = String.Format("?re={0}&rr={1}&tt={2}&id={3}", sEM_RFC, sCL_RFC, sTotal, sUUID)

                    sError = "Enviando datos " & sOperacion
                    pfw_Proceso(fProceso, 90 / 100, "Enviando datos " & sOperacion & " SAT")
                    respEstado = ws.Consulta(sDatosCampos)

                    sError = "Consulta SAT, operación: " & sOperacion

                    sError = "Guardando datos " & sOperacion
                    pfw_Proceso(fProceso, 99 / 100, "Guardando datos de la operación " & sOperacion & " SAT")
                Case Else
                    sError = "No se reconoce el formato " & sOperacion
                    ' An unrecognised operation reports failure without calling the service.
                    fProceso.Close()
                    fProceso.Dispose()
                    Return True
            End Select

            sError = "Proceso terminado"
        Catch ex As Exception
            sError = sError & vbCrLf & ex.Message
            MsgBox(sError, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Consulta de CFDI ante el SAT")
            fProceso.Close()
            fProceso.Dispose()
            fProceso = Nothing

            Return True
        End Try

        fProceso.Close()
        fProceso.Dispose()
        fProceso = Nothing

        Return False
    End Function
End Module

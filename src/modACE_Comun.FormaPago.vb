Partial Module modACE_Comun

    ''' <summary>
    ''' Maps a payment-form code to "code - description" text, e.g. "03" becomes "03 - Transferencia
    ''' electrónica de fondos". Matching is an exact string comparison, so "3" or " 03" falls
    ''' through to Case Else.
    ''' </summary>
    Public Function pfcSAT_FormaPago(sFormaPago As String) As String
        Select Case sFormaPago
            Case "01" : Return sFormaPago & " - " & "Efectivo"
            Case "02" : Return sFormaPago & " - " & "Cheque nominativo"
            Case "03" : Return sFormaPago & " - " & "Transferencia electrónica de fondos"
            Case "04" : Return sFormaPago & " - " & "Tarjeta de crédito"
            Case "05" : Return sFormaPago & " - " & "Monedero electrónico"
            Case "06" : Return sFormaPago & " - " & "Dinero electrónico"
            Case "08" : Return sFormaPago & " - " & "Vales de despensa"
            Case "12" : Return sFormaPago & " - " & "Dación en pago"
            Case "13" : Return sFormaPago & " - " & "Pago por subrogación"
            Case "14" : Return sFormaPago & " - " & "Pago por consignación"
            Case "15" : Return sFormaPago & " - " & "Condonación"
            Case "17" : Return sFormaPago & " - " & "Compensación"
            Case "23" : Return sFormaPago & " - " & "Novación"
            Case "24" : Return sFormaPago & " - " & "Confusión"
            Case "25" : Return sFormaPago & " - " & "Remisión de deuda"
            Case "26" : Return sFormaPago & " - " & "Prescripción o caducidad"
            Case "27" : Return sFormaPago & " - " & "A satisfacción del acreedor"
            Case "28" : Return sFormaPago & " - " & "Tarjeta de débito"
            Case "29" : Return sFormaPago & " - " & "Tarjeta de servicios"
            Case "30" : Return sFormaPago & " - " & "Aplicación de anticipo"
            Case "99" : Return sFormaPago & " - " & "Por definir"
            ' Unrecognised codes, including an empty string, come back exactly as given, so the
            ' caller still has something to show for a code missing from this list.
            Case Else : Return sFormaPago
        End Select
    End Function

    ''' <summary>
    ''' Gives a short label for the same codes without the numeric prefix. It covers the same code
    ''' set as pfcSAT_FormaPago, so a code added to one function should be added to the other as
    ''' well.
    ''' </summary>
    Public Function pfcSAT_FormaPago_Abrev(sFormaPago As String) As String
        Select Case sFormaPago
            Case "01" : Return "Efectivo"
            Case "02" : Return "Cheque"
            Case "03" : Return "Transferencia"
            Case "04" : Return "Tarjeta de crédito"
            Case "05" : Return "Monedero"
            Case "06" : Return "Dinero Elec."
            Case "08" : Return "Vales Despensa"
            Case "12" : Return "Dación"
            Case "13" : Return "Subrogación"
            Case "14" : Return "Consignación"
            Case "15" : Return "Condonación"
            Case "17" : Return "Compensación"
            Case "23" : Return "Novación"
            Case "24" : Return "Confusión"
            Case "25" : Return "Remisión de deuda"
            Case "26" : Return "Prescripción"
            Case "27" : Return "Satisfacción acreedor"
            Case "28" : Return "Tarjeta de débito"
            Case "29" : Return "Tarjeta de servicios"
            Case "30" : Return "Aplicación anticipo"
            ' Code "99" is labelled "Crédito" here, while pfcSAT_FormaPago labels it "Por
            ' definir", so the long and short texts differ for this code.
            Case "99" : Return "Crédito"
            ' As in the long form, any other input is returned unchanged.
            Case Else : Return sFormaPago
        End Select
    End Function

End Module

Option Compare Text
Option Strict Off
Option Explicit On
Imports ACEcalCore

Partial Module modXML


    Private Function subCargarCelda(ByVal sValorCelda As String) As String
        ' If a step fails, the value from the step before is returned.
        On Error Resume Next

        Dim sValor As String

        sValor = sValorCelda



        ' Both separators go, so "1.234,56" becomes "123456".
        sValor = Replace(sValor, ".", "") 'para cada punto quitamos el punto
        sValor = Replace(sValor, ",", "") 'para cada coma quitamos la coma
        sValor = CS_QuitarAcentos(sValor)

        subCargarCelda = sValor



    End Function


End Module

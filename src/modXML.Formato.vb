Option Strict Off
Option Explicit On

Partial Module modXML

    ''' <summary>
    ''' Folds one imported account code into the running mask of the catalog importers. Every
    ''' character of a block becomes "0" and the blocks are joined with "-" (separators "-", "." and
    ''' " " all count), keeping for each block the longest length seen: "101-01" then "1102-001"
    ''' gives "0000-000". frmIMP_CatCuentas turns the zeros into X and compares with AP_CCF_Txt. A
    ''' code without separators gives "000000", which the caller reformats to the company mask.
    ''' boX is passed False by all callers and is not used.
    ''' </summary>
    Function subComparaFormato(sCuenta As String, sFormato As String, boX As Boolean) As String
        Dim aCta() As String = Split(Trim(sCuenta).Replace(".", "-").Replace(" ", "-"), "-")
        Dim aFor() As String = If(sFormato Is Nothing OrElse sFormato = "", New String() {}, Split(sFormato, "-"))
        Dim iBloques As Integer = Math.Max(aCta.Length, aFor.Length)
        Dim aSalida(iBloques - 1) As String
        For i As Integer = 0 To iBloques - 1
            Dim iLargo As Integer = 0
            If i < aCta.Length Then iLargo = aCta(i).Length
            If i < aFor.Length Then iLargo = Math.Max(iLargo, aFor(i).Length)
            aSalida(i) = New String("0"c, iLargo)
        Next
        Return Join(aSalida, "-")
    End Function

End Module

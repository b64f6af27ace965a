Option Strict Off
Option Explicit On

''' <summary>
''' Importaciones › Pólizas: choose program and format, read the file with its parser
''' (pfrIMP_*_Poliza, modXML.Poliza{COI,Contpaqi,ContpaqW,Excel,Texto}), check every movement against the open company and show
''' them in frmIMP_PolizasDatos, which saves the chosen ones.
''' </summary>
Public Class frmIMP_Polizas
    Dim boCerrar As Boolean
    ''' <summary>
    ''' Set while frm_Load fills the combos, so the shared SelectedIndexChanged handler ignores the
    ''' events those programmatic changes raise.
    ''' </summary>
    Dim boEnProceso As Boolean
    ''' <summary>
    ''' The selected parser fills this, subVerificarMovimientos rewrites it, and subMovimientos
    ''' reads it back. It starts as an empty array so that Length is valid before any import.
    ''' </summary>
    Dim aMovimientos() As String = New String() {}

    Private Sub cbTipoImp1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTipoImp1.SelectedIndexChanged, cbTipoImp2.SelectedIndexChanged
        If boEnProceso Then Exit Sub
        ' A change of program reloads the format list, and that reload refreshes the fields
        ' itself. A change of format only refreshes the fields.
        If sender Is cbTipoImp1 Then subCargarFormatos() Else subVerificarCampos()
    End Sub

    Private Sub cmdImportar_Click(sender As Object, e As EventArgs) Handles cmdExportar.Click, cmdImportar.Click
        Try
            Dim iTipo As Integer = cbTipoImp1.SelectedIndex, iFormato As Integer = cbTipoImp2.SelectedIndex
            ' cmdExportar is visible only for the sample entries (format 1 under text or Excel),
            ' so its visibility decides between saving a sample and opening a file to import.
            Dim boEjemplo As Boolean = cmdExportar.Visible
            Dim sArchivo As String = ""
            ' The Excel sample is built in Excel itself; every other choice needs a file.
            If Not (iTipo = 3 And iFormato = 1) Then
                ' Sample mode asks where to save and import mode asks for an existing file to
                ' read. CheckFileExists follows the same choice.
                Dim dlg As FileDialog = If(boEjemplo, CType(New SaveFileDialog(), FileDialog), New OpenFileDialog())
                dlg.Title = Me.Text
                ' The Excel filter is used for the Excel program and for the Contpaqi Excel format
                ' (program 0, format 0). Every other choice offers text-like extensions plus all
                ' files.
                dlg.Filter = "Archivos de " & cbTipoImp2.Text & If(iTipo = 3 Or (iTipo = 0 And iFormato = 0), "|*.xl*", "|*.txt;*.asc;*.dat;*.*")
                dlg.CheckFileExists = Not boEjemplo
                Dim sUbic As String = ""
                ' pfaUbic is called with False before the dialog to supply the starting folder,
                ' and with True afterwards, passing the folder of the chosen file.
                pfaUbic("Ubic_ImpPolizas", sUbic, False)
                dlg.InitialDirectory = sUbic
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                sArchivo = dlg.FileName
                sUbic = pfwPath_Dir(sArchivo)
                pfaUbic("Ubic_ImpPolizas", sUbic, True)
            End If

            frmAP_Menu.ts1.Text = "Importando pólizas de " & cbTipoImp1.Text & ". " & cbTipoImp2.Text
            Dim sFormato As String = cbTipoImp2.Text
            ' Starts True, so an index with no matching Case, such as format -1, ends the import
            ' without touching aMovimientos.
            Dim boError As Boolean = True
            Select Case iTipo
                Case 0 'Contpaq
                    Select Case iFormato
                        Case 0 : boError = pfrIMP_Contpaqi_Excel_Poliza(sArchivo, aMovimientos, sFormato)
                        Case 1 : boError = pfrIMP_ContpaqW_Poliza(sArchivo, aMovimientos, sFormato)
                        Case 2 : boError = pfrIMP_ContpaqDOS_Poliza(sArchivo, aMovimientos, sFormato)
                    End Select
                Case 1 'COI
                    Select Case iFormato
                        Case 0 : boError = pfrIMP_COI_ASCII_Poliza(sArchivo, aMovimientos, sFormato)
                        Case 1 : boError = pfrIMP_COI_ASCII_Delim_Poliza(sArchivo, aMovimientos, sFormato)
                        Case 2 : boError = pfrIMP_COI_5_Poliza(sArchivo, aMovimientos, sFormato)
                    End Select
                Case 2 'Archivo de Texto
                    If iFormato = 1 Then
                        ' Both sample entries produce an example instead of importing and exit
                        ' before Me.Close, which leaves the form open.
                        pfrIMP_TXT_Poliza_Ej(sArchivo, txImpChr.Text)
                        Exit Sub
                    End If
                    boError = pfrIMP_TXT_Poliza(sArchivo, aMovimientos, txImpChr.Text, sFormato)
                Case 3 'Excel
                    If iFormato = 1 Then
                        pfrIMP_Excel_Poliza_Ej()
                        Exit Sub
                    End If
                    boError = pfrIMP_Excel_Poliza(sArchivo, aMovimientos, sFormato)
                Case 4 'Otros programas
                    boError = pfrIMP_OPr_ContaFacil_Poliza(sArchivo, aMovimientos)
            End Select
            ' A True result from a parser ends the import here and keeps the form open.
            If boError Then Exit Sub

            ' Only a non-empty result is checked and shown. The form closes either after the
            ' results dialog or after the message.
            If aMovimientos IsNot Nothing AndAlso aMovimientos.Length > 0 Then
                subVerificarMovimientos(aMovimientos)
                frmIMP_PolizasDatos.ShowDialog(frmAP_Menu)
                frmIMP_PolizasDatos.Dispose()
            Else
                MsgBox("No fue posible cargar pólizas desde el archivo seleccionado", vbCritical, Me.Text)
            End If
            Me.Close()
        Catch ex As Exception
            MsgBox("Error al cargar el archivo de las Pólizas" & vbNewLine & ex.Message, vbCritical, Me.Text)
        End Try
    End Sub

    Private Sub cmdSalir_Click(sender As Object, e As EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unchecks the menu item that frm_Load checked, so the menu shows whether this form is open.
    ''' </summary>
    Private Sub frm_Close(sender As Object, e As EventArgs) Handles Me.Closing
        frmAP_Menu.tsmi_IMP_Polizas.Checked = False
    End Sub

    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Guards the combos while they are filled here. subCargarFormatos is then called directly
        ' instead of through the event.
        boEnProceso = True
        cbTipoImp1.Items.Clear()
        cbTipoImp1.Items.AddRange(New Object() {"Contpaq", "COI", "Archivo de Texto", "Archivo en Excel", "Otros Programas"})
        cbTipoImp1.SelectedIndex = 0
        ' Comma is the default delimiter passed to the text-file parser and to its sample.
        txImpChr.Text = ","
        subCargarFormatos()
        boEnProceso = False
        frmAP_Menu.tsmi_IMP_Polizas.Checked = True
    End Sub

    Private Sub subCargarFormatos()
        cbTipoImp2.Items.Clear()
        Select Case cbTipoImp1.SelectedIndex
            Case 0 : cbTipoImp2.Items.AddRange(New Object() {"Contpaqi Excel", "Versión Windows", "Versión DOS"})
            Case 1 : cbTipoImp2.Items.AddRange(New Object() {"ASCII", "ASCII delimitado", "Versión 5.00"})
            Case 2 : cbTipoImp2.Items.AddRange(New Object() {"Archivo delimitado por caracter especial", "Ejemplo de Archivo Delimitado"})
            Case 3 : cbTipoImp2.Items.AddRange(New Object() {"Archivo en Excel", "Ejemplo de Archivo en Excel"})
            Case 4 : cbTipoImp2.Items.AddRange(New Object() {"Contable FACIL"})
        End Select
        ' Items.Clear leaves no selection, so the first format is selected. subVerificarCampos
        ' then sees index 0 rather than -1.
        If cbTipoImp2.Items.Count > 0 Then cbTipoImp2.SelectedIndex = 0
        subVerificarCampos()
    End Sub

    Private Sub subVerificarCampos()
        lbImpChr.Visible = (cbTipoImp1.SelectedIndex = 2)
        txImpChr.Visible = (cbTipoImp1.SelectedIndex = 2)
        ' Sample mode is format 1 of the text (2) or Excel (3) programs. For example, program 3
        ' with format 1 shows cmdExportar and hides cmdImportar.
        Dim boEjemplo As Boolean = (cbTipoImp1.SelectedIndex = 2 Or cbTipoImp1.SelectedIndex = 3) And cbTipoImp2.SelectedIndex = 1
        cmdExportar.Visible = boEjemplo
        cmdImportar.Visible = Not boEjemplo
    End Sub

    ''' <summary>
    ''' Completes each parser record (11 or 12 "||" fields) to the 14 that frmIMP_PolizasDatos
    ''' reads: type code to DIA/EGR/ING/ORD/EST, 5 account name, 10 status, 11 period (month),
    ''' 12 IdCta, 13 "1" when selected for import. Status: IdPoliza (&gt;0) when the póliza already
    ''' exists, -2 date outside the fiscal year, -3 unknown type, -10 account not in the catalog,
    ''' -12 account not afectable, 0 ready. The result is what subMovimientos hands over.
    ''' </summary>
    Friend Sub subVerificarMovimientos(ByRef aMovs() As String)
        Dim dsCC As New DataSet
        ' When pfrCC_DataSet2 returns True, the method exits and leaves aMovs and aMovimientos as
        ' they were.
        If pfrCC_DataSet2(dsCC, "") Then Exit Sub
        Dim dicCtas As New Dictionary(Of String, DataRow)
        For Each dr As DataRow In dsCC.Tables("Catalogo_Cuentas").Rows
            ' Each account is indexed twice: by the CS_SoloNumeros form of its number, where the
            ' first row wins on a clash, and by its exact number, where the last row wins. A
            ' record's account can therefore match in either form.
            Dim sLlave As String = CS_SoloNumeros("" & dr("NumCta"))
            If Not dicCtas.ContainsKey(sLlave) Then dicCtas(sLlave) = dr
            dicCtas("" & dr("NumCta")) = dr
        Next
        Dim dsPol As New DataSet
        ' Every póliza is loaded once, so the duplicate check below filters in memory instead of
        ' querying the database per record.
        Dim adPol As New OleDb.OleDbDataAdapter("SELECT IdPoliza, TipoPoliza, NumPoliza, Periodo FROM Poliza WHERE (FechaRegistro > #1/1/1900#)", cnnEMA)
        adPol.Fill(dsPol, "Poliza")

        For n As Integer = 0 To aMovs.Length - 1
            Dim aCampos() As String = Split(aMovs(n), "||")
            ' Pads to 14 fields (indexes 0–13). A record with more fields loses the extras.
            ReDim Preserve aCampos(13)
            ' 0 means ready. An unknown type code sets -3, and the later checks run only while the
            ' status is still 0.
            Dim iEstado As Long = 0
            Select Case aCampos(0)
                Case "DI", "Dr", "DIA" : aCampos(0) = "DIA"
                Case "EG", "Eg", "EGR" : aCampos(0) = "EGR"
                Case "IN", "Ig", "ING" : aCampos(0) = "ING"
                Case "OR", "ORD" : aCampos(0) = "ORD"
                Case "ES", "EST" : aCampos(0) = "EST"
                Case Else : iEstado = -3
            End Select
            ' Field 2 must hold an OLE Automation date number. Non-numeric text makes CDbl raise
            ' out of this method.
            Dim fPoliza As Date = DateTime.FromOADate(CDbl(aCampos(2)))
            aCampos(11) = fPoliza.Month
            aCampos(12) = "0"
            Dim drCta As DataRow = Nothing
            ' Tries the trimmed account text first, then its CS_SoloNumeros form.
            If Not dicCtas.TryGetValue(Trim(aCampos(4)), drCta) Then dicCtas.TryGetValue(CS_SoloNumeros(aCampos(4)), drCta)
            If drCta IsNot Nothing Then
                aCampos(5) = "" & drCta("NomCta")
                aCampos(12) = drCta("IdCta")
            End If
            ' The checks run in order and the first failure sets the status: year, then catalog,
            ' then Afectable, then duplicate.
            If iEstado = 0 And fPoliza.Year <> AP_Ejercicio Then
                iEstado = -2
            ElseIf iEstado = 0 And drCta Is Nothing Then
                iEstado = -10
            ElseIf iEstado = 0 AndAlso Not CBool(drCta("Afectable")) Then
                iEstado = -12
            ElseIf iEstado = 0 Then
                ' A duplicate has the same type, number and month, and field 1 must be numeric for
                ' CLng. When one is found, the status becomes its IdPoliza.
                Dim aExiste() As DataRow = dsPol.Tables("Poliza").Select(String.Format("TipoPoliza = '{0}' AND NumPoliza = {1} AND Periodo = {2}", aCampos(0), CLng(aCampos(1)), fPoliza.Month))
                If aExiste.Length > 0 Then iEstado = aExiste(0)("IdPoliza")
            End If
            aCampos(10) = iEstado
            ' Only records with status 0 are preselected for saving.
            aCampos(13) = If(iEstado = 0, "1", "0")
            aMovs(n) = Join(aCampos, "||")
        Next
        ' The rewritten array is also kept for subMovimientos.
        aMovimientos = aMovs
    End Sub

    ''' <summary>
    ''' Hands the checked movements to frmIMP_PolizasDatos.
    ''' </summary>
    Public Sub subMovimientos(ByRef aPolizas() As String)
        ' Returns the same array reference, not a copy.
        aPolizas = aMovimientos
    End Sub

End Class

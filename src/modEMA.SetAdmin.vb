Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
Imports System.Text

Partial Module modEMA
    'Definición de variables

#Region "CFDIs"
    ''' <summary>
    ''' Links CFDI records to a póliza movement. The CFDIs in IdMovCFDI that belong to póliza
    ''' IdPolizaAct and that no other movement has claimed (IdMovPoliza of zero or less) are stamped
    ''' with IdMovPoliza in place. Those already tied to another movement are copied as new rows for
    ''' IdMovPoliza, so one CFDI can back several movements. Returns False on success and True after
    ''' an error has been shown to the user.
    ''' </summary>
    Public Function pfrCFDI_CargarMovPoliza(ByVal IdPolizaAct As Long,
                                            ByVal IdMovPoliza As Long,
                                            ByVal IdMovCFDI As String) As Boolean
        Dim sMsg As String
        Dim sSQL As String
        Dim adCFDI As OleDbDataAdapter
        Dim dsCFDI As DataSet
        Dim xCadena As New StringBuilder
        Dim i As Integer
        Dim aCFDI(,) As String
        Dim iCic As Long
        Dim builder As OleDbCommandBuilder
        Dim rowCFDI As DataRow
        Dim rowCFDI_Add As DataRow

        On Error GoTo ErrUbic

        sMsg = "Error al verificar datos de los datos de los CFDIs de las Pólizas"

        xCadena.Clear()
        ' IdMovCFDI arrives pipe-separated, and every "|" becomes "," for the IN list. For
        ' example, "12|15|20" with IdPolizaAct 7 and IdMovPoliza 3 gives "IdPoliza = 7 AND
        ' IdMovCFDI In (12,15,20) AND IdMovPoliza <> 3". Rows already on this movement are left
        ' out, so they are never duplicated.
        xCadena.AppendFormat("SELECT * FROM Poliza_CFDI WHERE (IdPoliza = {0} AND " &
                             "IdMovCFDI In ({1}) AND IdMovPoliza <> {2})", IdPolizaAct, Replace(IdMovCFDI, "|", ",", 1, -1, CompareMethod.Text), IdMovPoliza)
        sSQL = xCadena.ToString
        adCFDI = New OleDbDataAdapter(sSQL, cnnEMA)
        ' AddWithKey loads the table's primary key, which the OleDbCommandBuilder needs to
        ' generate the UPDATE and INSERT commands used by adCFDI.Update below.
        adCFDI.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsCFDI = New DataSet
        adCFDI.Fill(dsCFDI, "Poliza_CFDI")

        ' aCFDI keeps one column per CFDI that must be copied, with rows 0..14 as the fields.
        ' Column 0 starts with the marker "0" in aCFDI(0, 0), meaning "nothing captured yet".
        ReDim aCFDI(14, 0)
        aCFDI(0, 0) = "0"
        For Each rowCFDI In dsCFDI.Tables("Poliza_CFDI").Rows
            ' The builder attaches itself to adCFDI, so Update has commands to send the edited or
            ' added rows to the database.
            builder = New OleDbCommandBuilder(adCFDI)
            If rowCFDI("IdMovPoliza") > 0 Then
                ' The first captured CFDI reuses the empty column 0. Each later one grows the
                ' second dimension by one, and only the last dimension can be changed by ReDim
                ' Preserve.
                If aCFDI.GetLength(1) = 1 And aCFDI(0, 0) = "0" Then
                    iCic = 0
                Else
                    iCic = aCFDI.GetLength(1)
                    ReDim Preserve aCFDI(14, iCic)
                End If
                aCFDI(0, iCic) = IdPolizaAct
                aCFDI(1, iCic) = IdMovPoliza
                aCFDI(2, iCic) = rowCFDI("IdXML")
                aCFDI(3, iCic) = rowCFDI("Tipo_CFDI")
                aCFDI(4, iCic) = rowCFDI("UUID_CFDI")
                aCFDI(5, iCic) = rowCFDI("RFC")
                aCFDI(6, iCic) = rowCFDI("Emisor")
                aCFDI(7, iCic) = rowCFDI("RFC_Receptor")
                aCFDI(8, iCic) = rowCFDI("Receptor")
                aCFDI(9, iCic) = rowCFDI("MontoTotal")
                aCFDI(10, iCic) = rowCFDI("Moneda")
                aCFDI(11, iCic) = rowCFDI("TipCamb")
                aCFDI(12, iCic) = rowCFDI("FechaCertificacion")
                aCFDI(13, iCic) = rowCFDI("Trasladados")
                aCFDI(14, iCic) = rowCFDI("Retenciones")
            Else
                ' An unassigned CFDI is claimed directly. Its row is written back and accepted at
                ' once, so the later Update calls for new rows do not send it again.
                rowCFDI.BeginEdit()
                rowCFDI("IdMovPoliza") = IdMovPoliza
                rowCFDI.EndEdit()
                adCFDI.Update(dsCFDI, "Poliza_CFDI")
                dsCFDI.AcceptChanges()
            End If
        Next

        ' The copy step runs only if at least one row was captured. That means more than one
        ' column, or column 0 no longer holding the "0" marker because it was overwritten with
        ' IdPolizaAct.
        If aCFDI.GetLength(1) > 1 Or aCFDI(0, 0) <> "0" Then
            For i = 0 To aCFDI.GetLength(1) - 1
                rowCFDI_Add = dsCFDI.Tables("Poliza_CFDI").NewRow
                rowCFDI_Add.BeginEdit()
                rowCFDI_Add("IdPoliza") = IdPolizaAct
                rowCFDI_Add("IdMovPoliza") = aCFDI(1, i)
                rowCFDI_Add("IdXML") = aCFDI(2, i)
                ' Copies start with no customer or supplier link (IdClie and IdProv are 0), while
                ' the XML identifier and fiscal data come from the original row.
                rowCFDI_Add("IdClie") = 0
                rowCFDI_Add("IdProv") = 0
                rowCFDI_Add("Tipo_CFDI") = aCFDI(3, i)
                rowCFDI_Add("UUID_CFDI") = aCFDI(4, i)
                rowCFDI_Add("RFC") = aCFDI(5, i)
                rowCFDI_Add("Emisor") = aCFDI(6, i)
                rowCFDI_Add("RFC_Receptor") = aCFDI(7, i)
                rowCFDI_Add("Receptor") = aCFDI(8, i)
                rowCFDI_Add("MontoTotal") = aCFDI(9, i)
                rowCFDI_Add("Moneda") = aCFDI(10, i)
                rowCFDI_Add("TipCamb") = aCFDI(11, i)
                rowCFDI_Add("FechaCertificacion") = aCFDI(12, i)
                rowCFDI_Add("Trasladados") = aCFDI(13, i)
                rowCFDI_Add("Retenciones") = aCFDI(14, i)
                rowCFDI_Add.EndEdit()
                dsCFDI.Tables("Poliza_CFDI").Rows.Add(rowCFDI_Add)
                adCFDI.Update(dsCFDI, "Poliza_CFDI")
                dsCFDI.AcceptChanges()
            Next
        End If
        adCFDI.Dispose()
        dsCFDI.Dispose()
        adCFDI = Nothing
        dsCFDI = Nothing
        ' False means success. The error handler below returns True.
        pfrCFDI_CargarMovPoliza = False

CloseErr:
        Exit Function

ErrUbic:
        If Err.Number <> 0 Then
            sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
                     "Datos de los CFDIs de las Pólizas")
        pfrCFDI_CargarMovPoliza = True
        Resume CloseErr
    End Function

    ''' <summary>
    ''' Lets the user pick one or more CFDI XML files, reads and stores each one, and then, unless
    ''' boSoloImportar is set, opens frmCFDI_CargarDatos_Poliza so the user can choose which ones to
    ''' load. The chosen CFDIs go to pfrCFDI_CargarDatos, which appends lines to grdPoliza and to
    ''' aCFDIs. The result starts as True and stays True when the dialog is cancelled, when nothing
    ''' could be read, when the form returns no CFDIs, or on error. It is False after a successful
    ''' import-only run, and otherwise it is whatever pfrCFDI_CargarDatos returns.
    ''' </summary>
    Public Function pfrCFDI_ImportarXML(ByVal sTipoPoliza As String,
                                        ByVal iPeriodo As Integer,
                                        ByRef iCFDI As Integer,
                                        ByRef aCFDIs(,) As String,
                                        ByRef grdPoliza As DataGridView,
                                        ByRef boDiarioVentas As Boolean,
                                        ByVal sForm As String,
                                        ByVal IdCtaBanco As Long,
                                        ByVal boSoloImportar As Boolean) As Boolean
        Dim dlgImportarXML As OpenFileDialog
        Dim sUbic As String
        Dim aCFDI(,) As String
        Dim iNumCFDIs As Integer = 0
        Dim sFiles() As String
        Dim iCfdi_Tmp As Integer
        Dim frmCFDIs_Cargar As frmCFDI_CargarDatos_Poliza = Nothing
        Dim aIdClie() As Long
        Dim boPolizas_Sustit As Boolean
        Dim boUpdXML As Boolean
        Dim boSoloLibresUpd As Boolean
        Dim IdCtaBanco_XML As Long

        On Error GoTo ErrUbic

        pfrCFDI_ImportarXML = True

        'Muestra el cuadro de dialogo para la búsqueda del achivo CFDI
        dlgImportarXML = New OpenFileDialog
        dlgImportarXML.Title = "Importar archivos CFDIs a las Pólizas"
        dlgImportarXML.DefaultExt = "xml"
        dlgImportarXML.Filter = "Archivos de CDFIs|*.xml"
        dlgImportarXML.FileName = ""
        dlgImportarXML.Multiselect = True
        dlgImportarXML.CheckFileExists = True
        dlgImportarXML.CheckPathExists = True
        sUbic = ""
        ' Before the dialog, the "Ubic_CFDIs" setting is passed with False to fill sUbic as the
        ' starting folder. After a selection it is passed with True together with the folder of
        ' the first chosen file.
        pfaUbic("Ubic_CFDIs", sUbic, False)
        dlgImportarXML.InitialDirectory = sUbic
        If dlgImportarXML.ShowDialog() = DialogResult.OK Then
            ReDim aCFDI(14, 0)
            If dlgImportarXML.FileNames.Count >= 1 Then
                iNumCFDIs = 0
                sUbic = pfwPath_Dir(dlgImportarXML.FileNames(0))
                pfaUbic("Ubic_CFDIs", sUbic, True)
                sFiles = dlgImportarXML.FileNames
                frmAP_Menu.ts1.Text = "Verificando CFDIs seleccionados"
                For iCfdi_Tmp = 0 To dlgImportarXML.FileNames.Count - 1
                    If File.Exists(sFiles(iCfdi_Tmp)) Then
                        frmAP_Menu.ts2.Text = "CFDI : " & sFiles(iCfdi_Tmp)
                        ' Each existing file gets its own column in aCFDI, at index iNumCFDIs.
                        ' pfrCFDI_DatosXML2 fills that column and advances iNumCFDIs, and
                        ' pfrCFDI_GuardarXML stores it.
                        ReDim Preserve aCFDI(14, iNumCFDIs)
                        pfrCFDI_DatosXML2(sFiles(iCfdi_Tmp), aCFDI, iNumCFDIs)
                        pfrCFDI_GuardarXML(aCFDI, iNumCFDIs, "", True, New String() {})
                        ' sFiles is reused to hold the quoted value of row 1 of each CFDI that was
                        ' read. This overwrite is possible because the write index iNumCFDIs never
                        ' passes the read index iCfdi_Tmp. For example, with three files where the
                        ' second is missing, slots 0 and 1 end up holding the first and third
                        ' values.
                        sFiles(iNumCFDIs) = "'" & aCFDI(1, iNumCFDIs) & "'"

                        iNumCFDIs += 1
                    End If
                Next
                If iNumCFDIs = 0 Then
                    MsgBox("No fue posible obtener datos de los archivos seleccionados",
                           MsgBoxStyle.Critical, "CFDIs")
                    GoTo CloseErr
                End If
                If boSoloImportar = True Then
                    pfrCFDI_ImportarXML = False
                    GoTo CloseErr
                End If
                frmAP_Menu.ts2.Text = "Cargando CFDIs a la pantalla"
                ' Once the files are read, sFiles is cut to the number that were read, and aIdClie
                ' gets one slot per CFDI. aCFDI is emptied because the form refills it with only
                ' the CFDIs the user accepts.
                ReDim aIdClie(iNumCFDIs - 1)
                ReDim Preserve sFiles(iNumCFDIs - 1)
                iNumCFDIs = 0
                ReDim aCFDI(14, 0)
                frmCFDIs_Cargar = New frmCFDI_CargarDatos_Poliza
                ' gsTexto carries the arguments into the form: form name, póliza type, period, the
                ' "CFDIsSelec" mode and the quoted values joined with "|". The form reports
                ' acceptance by leaving gsTexto as its name followed by "||CargarCFDI".
                gsTexto = frmCFDIs_Cargar.Name & "||" & sTipoPoliza & "||" & iPeriodo & "||CFDIsSelec||" & Join(sFiles, "|")
                Call frmCFDIs_Cargar.ShowDialog(frmAP_Menu)
                boPolizas_Sustit = False
                boUpdXML = False
                boSoloLibresUpd = False
                If gsTexto = frmCFDIs_Cargar.Name & "||CargarCFDI" Then
                    Call frmCFDIs_Cargar.subDatosCFDI(aCFDI, aIdClie, boDiarioVentas, iNumCFDIs, IdCtaBanco_XML, boPolizas_Sustit, boUpdXML, boSoloLibresUpd)
                Else
                    iNumCFDIs = 0
                End If
                Call frmCFDIs_Cargar.Dispose()
                frmCFDIs_Cargar = Nothing
                frmAP_Menu.ts1.Text = ""
                frmAP_Menu.ts2.Text = ""
                If iNumCFDIs < 1 Then
                    GoTo CloseErr
                End If
                ' A bank account chosen in the form replaces the caller's IdCtaBanco. Otherwise
                ' the caller's account is passed on. Both are ByVal here, so the caller does not
                ' see the change.
                If IdCtaBanco_XML > 0 Then
                    IdCtaBanco = IdCtaBanco_XML
                Else
                    IdCtaBanco_XML = IdCtaBanco
                End If
                pfrCFDI_ImportarXML = pfrCFDI_CargarDatos(sTipoPoliza, iCFDI, aCFDIs, grdPoliza, boDiarioVentas,
                                                          sForm, aCFDI, iNumCFDIs, aIdClie, IdCtaBanco_XML,
                                                          boPolizas_Sustit, boUpdXML, boSoloLibresUpd)
            End If
        End If

CloseErr:
        Exit Function

ErrUbic:
        MsgBox("Error al importar el CFDI" & vbNewLine &
               "Error # " & Err.Number & "; " & Err.Description,
               MsgBoxStyle.Critical + MsgBoxStyle.OkOnly,
               "Importar archivos CFDIs a las Pólizas")
        pfrCFDI_ImportarXML = True
        Resume CloseErr
    End Function

    ''' <summary>
    ''' Writes the XML text sXML to a file named after sUUID_CFDI in the Temp folder under
    ''' AP_Ubicacion. It then parses that file with pfrCFDI_DatosXML_Datos and returns slots 12, 13
    ''' and 14 of the parsed array through sSerie, sNumFact and sFormaPago. The result is True on
    ''' any failure and False on success. The function has no declared type, so with Option Strict
    ''' Off it returns Object.
    ''' </summary>
    Public Function pfrCFDI_DatosXML_FormaPago(ByVal sUUID_CFDI As String,
                                               ByRef sSerie As String,
                                               ByRef sNumFact As String,
                                               ByRef sFormaPago As String,
                                               ByVal sXML As String)
        Dim xDirXML As String
        ' The parser fills a 15-slot array (indexes 0..14), and only the last three slots are read
        ' here.
        Dim sCFDI_Archivos(14) As String
        Dim IdxCFDI As Integer = 0
        Dim xArchXML As String

        Try
            xDirXML = Path.Combine(AP_Ubicacion, "Temp")
            pfwPath_DirVerif(xDirXML)
            xArchXML = Path.GetFullPath(Path.Combine(xDirXML, sUUID_CFDI & ".xml"))
            ' The full path is rebuilt and its folder is compared with the Temp folder. A UUID
            ' that holds path separators or ".." would resolve to another directory, and such a
            ' value returns True before any file is touched.
            If Not String.Equals(Path.GetDirectoryName(xArchXML), Path.GetFullPath(xDirXML),
                                 StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
            IdxCFDI = 0
            ' Any earlier file with this name is removed first, and the XML is written only when
            ' no file remains. A file that could not be deleted is therefore parsed as it already
            ' was.
            If My.Computer.FileSystem.FileExists(xArchXML) Then
                Call pfw_Archivo_Eliminar(xArchXML)
            End If
            If My.Computer.FileSystem.FileExists(xArchXML) = False Then
                Call File.WriteAllText(xArchXML, sXML, Encoding.UTF8)
            End If
            Call pfrCFDI_DatosXML_Datos(xArchXML, sCFDI_Archivos, True, True)
            sSerie = sCFDI_Archivos(12)
            sNumFact = sCFDI_Archivos(13)
            sFormaPago = sCFDI_Archivos(14)
            sCFDI_Archivos = Nothing

        Catch ex As Exception
            Return True
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Opens frmCFDI_CargarDatos_Poliza without a file selection. The "||-" mode in gsTexto stands
    ''' in place of a file list, and whatever CFDIs the user accepts are sent to
    ''' pfrCFDI_CargarDatos. Here IdCtaBanco is ByRef, so a bank account chosen in the form goes
    ''' back to the caller. The result is True when no CFDIs were chosen, and the
    ''' pfrCFDI_CargarDatos result otherwise. Unlike the other routines in this module, the error
    ''' handler returns False.
    ''' </summary>
    Public Function pfrCFDI_CargarDatos_Poliza(ByVal sTipoPoliza As String,
                                               ByRef iCFDI As Integer,
                                               ByRef aCFDIs(,) As String,
                                               ByRef grdPoliza As DataGridView,
                                               ByRef boDiarioVentas As Boolean,
                                               ByVal sForm As String,
                                               ByVal iPeriodo As Integer,
                                               ByRef IdCtaBanco As Long) As Boolean
        Dim frmCFDIs_Cargar As frmCFDI_CargarDatos_Poliza = Nothing
        Dim aCFDI(,) As String
        Dim aIdClie() As Long
        Dim iNumCFDIs As Integer
        Dim boPolizas_Sustit As Boolean
        Dim boUpdXML As Boolean
        Dim boSoloLibresUpd As Boolean
        Dim IdCtaBanco_XML As Integer

        On Error GoTo ErrUbic

        'Cargar los CFDIs de las facturas
        ReDim aIdClie(0)
        ReDim aCFDI(14, 0)
        frmCFDIs_Cargar = New frmCFDI_CargarDatos_Poliza
        gsTexto = frmCFDIs_Cargar.Name & "||" & sTipoPoliza & "||" & iPeriodo & "||-"
        Call frmCFDIs_Cargar.ShowDialog(frmAP_Menu)
        boPolizas_Sustit = False
        boUpdXML = False
        boSoloLibresUpd = False
        iNumCFDIs = 0
        ' The form's data is read only when the form confirmed with "||CargarCFDI". Otherwise
        ' iNumCFDIs stays 0 and the function returns True below.
        If gsTexto = frmCFDIs_Cargar.Name & "||CargarCFDI" Then
            Call frmCFDIs_Cargar.subDatosCFDI(aCFDI, aIdClie, boDiarioVentas, iNumCFDIs, IdCtaBanco_XML, boPolizas_Sustit, boUpdXML, boSoloLibresUpd)
        End If
        Call frmCFDIs_Cargar.Dispose()
        frmCFDIs_Cargar = Nothing
        If iNumCFDIs < 1 Then
            pfrCFDI_CargarDatos_Poliza = True
            Exit Function
        End If
        If IdCtaBanco_XML > 0 Then
            IdCtaBanco = IdCtaBanco_XML
        Else
            IdCtaBanco_XML = IdCtaBanco
        End If
        pfrCFDI_CargarDatos_Poliza = pfrCFDI_CargarDatos(sTipoPoliza, iCFDI, aCFDIs, grdPoliza, boDiarioVentas,
                                                         sForm, aCFDI, iNumCFDIs, aIdClie, IdCtaBanco_XML,
                                                         boPolizas_Sustit, boUpdXML, boSoloLibresUpd)

CloseErr:
        Exit Function

ErrUbic:
        MsgBox("Error al importar el CFDI" & vbNewLine &
               "Error # " & Err.Number & "; " & Err.Description,
               MsgBoxStyle.Critical + MsgBoxStyle.OkOnly,
               "Importar archivos CFDIs a las Pólizas")
        pfrCFDI_CargarDatos_Poliza = False
        Resume CloseErr
    End Function

    ''' <summary>
    ''' Turns the CFDIs chosen in frmCFDI_CargarDatos_Poliza (aCFDI, iNumCFDIs; layout of
    ''' pfrCFDI_DatosXML2) into póliza lines appended to grdPoliza and appends them to aCFDIs
    ''' (iCFDI = last index). Each line's colIdXML is -(CFDI index + 1). Issued by the company
    ''' (sale): debit customer/bank for the total (+ withholdings), credit income for the subtotal
    ''' and VAT; received (purchase): the mirror image. Income/expense account = aIdClie(i) when
    ''' chosen; bank = IdCtaBanco on Ingreso/Egreso pólizas; customer/supplier = account with the
    ''' RFC; otherwise by SAT grouping code. True = failure.
    ''' </summary>
    Public Function pfrCFDI_CargarDatos(ByVal sTipoPoliza As String,
                                        ByRef iCFDI As Integer,
                                        ByRef aCFDIs(,) As String,
                                        ByRef grdPoliza As DataGridView,
                                        ByRef boDiarioVentas As Boolean,
                                        ByVal sForm As String,
                                        ByVal aCFDI(,) As String,
                                        ByVal iNumCFDIs As Integer,
                                        ByVal aIdClie() As Long,
                                        ByVal IdCtaBanco As Integer,
                                        ByVal boPolizas_Sustit As Boolean,
                                        ByVal boUpdXML As Boolean,
                                        ByVal boSoloLibresUpd As Boolean) As Boolean
        Dim sMsg As String = "Error al cargar los datos de los CFDIs a la póliza"
        Try
            Dim dsCC1 As New DataSet
            ' Only afectable accounts are loaded, sorted by NumCta. Every lookup through
            ' pfrCFDI_CargarDatos_Cuenta therefore returns the lowest-numbered afectable match.
            Dim adCC As New OleDbDataAdapter("SELECT IdCta, NumCta, NomCta, CodAgrup, RFC FROM Catalogo_Cuentas WHERE (Afectable = -1) ORDER BY NumCta", cnnEMA)
            adCC.Fill(dsCC1, "Catalogo_Cuentas")
            adCC.Dispose()
            Dim sTipo As String = pfrEM_TipoPolizaStr2(sTipoPoliza)
            ' The company's own RFC has its hyphens removed so it can be compared with the RFC in
            ' column 2 of each CFDI. A match makes the CFDI a sale.
            Dim sRFC_EM As String = CS_QuitarGuiones(pfrEM_Campo("RFC"))

            For i As Integer = 0 To iNumCFDIs - 1
                ' iCFDI holds the last used index of aCFDIs, so a caller with no CFDIs yet passes
                ' -1. The first increment then gives 0, which creates the array from scratch, and
                ' later increments grow it with Preserve.
                iCFDI += 1
                If iCFDI = 0 Then ReDim aCFDIs(14, 0) Else ReDim Preserve aCFDIs(14, iCFDI)
                For iCol As Integer = 0 To 14
                    aCFDIs(iCol, iCFDI) = aCFDI(iCol, i)
                Next
                Dim boVenta As Boolean = String.Equals(aCFDI(2, i), sRFC_EM, StringComparison.OrdinalIgnoreCase)
                Dim boBanco As Boolean = IdCtaBanco > 0 And (sTipo = "ING" Or sTipo = "EGR")
                Dim dTotal As Double = CVDoble(aCFDI(6, i)), dIVA As Double = 0, dRet As Double = 0
                ' Column 10 holds "||"-separated taxes. Only three-part items whose first part is
                ' "IVA" add their third part to dIVA. For example, "IVA|0.16|160||IEPS|0.08|8"
                ' gives dIVA = 160.
                For Each sImp As String In Split("" & aCFDI(10, i), "||")
                    Dim a() As String = Split(sImp, "|")
                    If a.Length = 3 AndAlso a(0) = "IVA" Then dIVA += CVDoble(a(2))
                Next
                ' Column 11 holds "||"-separated withholdings, and every two-part item adds its
                ' second part. For example, "ISR|100||IVA|106.67" gives dRet = 206.67.
                For Each sImp As String In Split("" & aCFDI(11, i), "||")
                    Dim a() As String = Split(sImp, "|")
                    If a.Length = 2 Then dRet += CVDoble(a(1))
                Next
                Dim sConcepto As String = aCFDI(0, i) & " " & aCFDI(If(boVenta, 5, 3), i) & " " & aCFDI(1, i)
                ' Rows: 0 contraparte (cliente/proveedor/banco), 1 ingreso/gasto, 2 IVA, 3 retenciones.
                Dim aGrd(4, 3) As String
                Dim aCta(2, 0) As String
                If boBanco Then
                    pfrCFDI_CargarDatos_Cuenta("IdCta=" & IdCtaBanco, "", dsCC1, aCta)
                Else
                    pfrCFDI_CargarDatos_Cuenta("RFC=" & aCFDI(If(boVenta, 4, 2), i), "", dsCC1, aCta)
                    If aCta(0, 0) = "" Then pfrCFDI_CargarDatos_Cuenta(If(boVenta, "105", "201"), If(boVenta, "Clientes", "Proveedores"), dsCC1, aCta)
                End If
                ' aCta(k, 0) is cleared after each copy. If the aIdClie lookup below is skipped,
                ' aCta(0, 0) is then "" and the fallback on the next line runs, instead of the
                ' counterparty's account being reused for the income or expense line.
                For k As Integer = 0 To 2 : aGrd(k, 0) = aCta(k, 0) : aCta(k, 0) = "" : Next
                If aIdClie IsNot Nothing AndAlso i <= aIdClie.GetUpperBound(0) AndAlso aIdClie(i) > 0 Then pfrCFDI_CargarDatos_Cuenta("IdCta=" & aIdClie(i), "", dsCC1, aCta)
                If aCta(0, 0) = "" Then pfrCFDI_CargarDatos_Cuenta(If(boVenta, "401", "601"), If(boVenta, "Ventas", "Gastos"), dsCC1, aCta)
                For k As Integer = 0 To 2 : aGrd(k, 1) = aCta(k, 0) : aCta(k, 0) = "" : Next
                ' The IVA account's code prefix depends on both the direction (sale or purchase)
                ' and whether the counterparty is the bank. The name "IVA" is the fallback search
                ' text.
                pfrCFDI_CargarDatos_Cuenta(If(boVenta, If(boBanco, "208", "209"), If(boBanco, "118", "119")), "IVA", dsCC1, aCta)
                For k As Integer = 0 To 2 : aGrd(k, 2) = aCta(k, 0) : aCta(k, 0) = "" : Next
                pfrCFDI_CargarDatos_Cuenta(If(boVenta, "113", "216"), "Retenido", dsCC1, aCta)
                For k As Integer = 0 To 2 : aGrd(k, 3) = aCta(k, 0) : Next
                ' Amounts: (3) Debe, (4) Haber, sale side first; a purchase swaps them.
                Dim aImp() As Double = {dTotal, dTotal - dIVA + dRet, dIVA, dRet}
                Dim aDebe() As Boolean = {True, False, False, True}
                For iRen As Integer = 0 To 3
                    ' The counterparty and income or expense lines are always added. The IVA and
                    ' withholding lines are added only when their amount is not zero.
                    If aImp(iRen) = 0 And iRen > 1 Then Continue For
                    Dim iFila As Integer = grdPoliza.Rows.Add()
                    With grdPoliza.Rows(iFila)
                        .Cells("colIdMovPol").Value = 0
                        ' Every line from the same CFDI gets the same negative marker. The +1
                        ' keeps it below zero even for index 0.
                        .Cells("colIdXML").Value = -(iCFDI + 1)
                        If grdPoliza.Columns.Contains("colIdCta") And aGrd(0, iRen) <> "" Then .Cells("colIdCta").Value = aGrd(0, iRen)
                        If aGrd(1, iRen) <> "" And grdPoliza.Columns.Contains("colIdCta") Then
                            .Cells("colNumCuenta").Value = aGrd(1, iRen)
                            .Cells("colNomCuenta").Value = aGrd(2, iRen)
                        ElseIf aGrd(1, iRen) <> "" Then
                            ' A grid with no colIdCta (frmPol_Cons) holds the account's id in both columns.
                            .Cells("colNumCuenta").Value = CInt(aGrd(0, iRen))
                            .Cells("colNomCuenta").Value = CInt(aGrd(0, iRen))
                        End If
                        .Cells("colConcepto").Value = sConcepto
                        Dim sImporte As String = Format(aImp(iRen), "0.00")
                        .Cells("colDebe").Value = If(aDebe(iRen) = boVenta, sImporte, "")
                        .Cells("colHaber").Value = If(aDebe(iRen) = boVenta, "", sImporte)
                    End With
                Next
            Next
            dsCC1.Dispose()
            Return False
        Catch ex As Exception
            MsgBox(sMsg & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Importar archivos CFDIs a las Pólizas")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Finds an afectable account in dsCC1 and writes IdCta, NumCta, NomCta into aGrd(0..2, 0)
    ''' ("" when none). sFuente: "IdCta=n", "RFC=xxx" or a SAT grouping code prefix ("401"); when
    ''' the code finds nothing, the first account whose name contains sNomCta.
    ''' </summary>
    Private Sub pfrCFDI_CargarDatos_Cuenta(ByVal sFuente As String,
                                           ByVal sNomCta As String,
                                           ByVal dsCC1 As DataSet,
                                           ByVal aGrd(,) As String)
        Dim rowCC As DataRow = Nothing
        For Each r As DataRow In dsCC1.Tables("Catalogo_Cuentas").Rows
            ' The "IdCta=" and "RFC=" forms are tested before the code-prefix form. A source
            ' string in either of those forms is therefore never read as a grouping code.
            If sFuente.StartsWith("IdCta=") Then
                If r("IdCta").ToString = sFuente.Substring(6) Then rowCC = r
            ElseIf sFuente.StartsWith("RFC=") Then
                ' Accounts with no RFC are skipped. Both RFCs have their hyphens removed and are
                ' compared without regard to case, so "ABC-010101" matches "abc010101".
                If CS_QuitarGuiones("" & r("RFC").ToString) <> "" AndAlso String.Equals(CS_QuitarGuiones(r("RFC").ToString), CS_QuitarGuiones(sFuente.Substring(4)), StringComparison.OrdinalIgnoreCase) Then rowCC = r
            ElseIf ("" & r("CodAgrup").ToString).StartsWith(sFuente) Then
                rowCC = r
            End If
            If rowCC IsNot Nothing Then Exit For
        Next
        ' The name fallback runs only when nothing matched and sNomCta is not empty. InStr with
        ' CompareMethod.Text finds the name anywhere in NomCta, ignoring case.
        If rowCC Is Nothing And sNomCta <> "" Then
            rowCC = dsCC1.Tables("Catalogo_Cuentas").Rows.Cast(Of DataRow).FirstOrDefault(Function(r) InStr(r("NomCta").ToString, sNomCta, CompareMethod.Text) > 0)
        End If
        ' aGrd is passed ByVal, but an array is a reference type. These writes therefore land in
        ' the caller's aCta.
        aGrd(0, 0) = If(rowCC Is Nothing, "", rowCC("IdCta").ToString)
        aGrd(1, 0) = If(rowCC Is Nothing, "", rowCC("NumCta").ToString)
        aGrd(2, 0) = If(rowCC Is Nothing, "", rowCC("NomCta").ToString)
    End Sub

    ''' <summary>
    ''' Adds an afectable subaccount under rowCC to Catalogo_Cuentas through adCC and returns its
    ''' IdCta in IdCtaAct. The new row copies the parent's type, nature and creditor flag, sits one
    ''' level below it, and gets fixed defaults for the fiscal fields. adCC must have a select
    ''' command that returns a key, because the command builder creates the INSERT from it. IdCtaAct
    ''' should be 0 on entry, so the checks below can tell whether the new id was found.
    ''' </summary>
    Public Sub pfrCC_CreaCuenta(ByVal rowCC As DataRow,
                                ByVal adCC As OleDbDataAdapter,
                                ByVal dsCC1 As DataSet,
                                ByVal sNumCta As String,
                                ByVal sNomCta As String,
                                ByVal sRFC As String,
                                ByVal sCodAgrupSAT As String,
                                ByVal sTipoCtaEsp As String,
                                ByRef IdCtaAct As Long,
                                ByVal IdCtaAsoc As Long,
                                ByVal boComustible As Boolean)
        Dim builderCC As OleDbCommandBuilder
        Dim rowCC_Add As DataRow

        ' When no number is supplied, pfrCC_NuevaCta derives one from the parent's NumCta and the
        ' accounts already in dsCC1.
        If sNumCta = "" Then
            sNumCta = pfrCC_NuevaCta(rowCC("NumCta"), dsCC1, True)
        End If

        builderCC = New OleDbCommandBuilder(adCC)
        rowCC_Add = dsCC1.Tables("Catalogo_Cuentas").NewRow
        rowCC_Add.BeginEdit()
        rowCC_Add.Item("TipoCuenta") = rowCC("TipoCuenta")
        rowCC_Add.Item("NumCta") = sNumCta
        rowCC_Add.Item("NomCta") = sNomCta
        rowCC_Add.Item("IdSubCtaDe") = rowCC("IdCta")
        rowCC_Add.Item("SubCtaDe") = rowCC("NumCta")
        rowCC_Add.Item("Nivel") = rowCC("Nivel") + 1
        rowCC_Add.Item("Acredora") = rowCC("Acredora")
        rowCC_Add.Item("CC_ManejoReportes") = "NM"
        ' An empty SAT grouping code is stored as "-".
        If sCodAgrupSAT = "" Then
            sCodAgrupSAT = "-"
        End If
        rowCC_Add.Item("CodAgrup") = sCodAgrupSAT
        rowCC_Add.Item("Detalle") = False
        rowCC_Add.Item("MayorDe") = False
        rowCC_Add.Item("Afectable") = True
        rowCC_Add.Item("CtaEspecial") = sTipoCtaEsp
        rowCC_Add.Item("F_Alta") = CVFechaF(Now)
        rowCC_Add.Item("F_Baja") = Date.MinValue
        rowCC_Add.Item("F_Elim") = Date.MinValue
        rowCC_Add.Item("MovEj") = 0
        rowCC_Add.Item("Exportar") = False
        rowCC_Add.Item("Exportado") = 0
        rowCC_Add.Item("RFC") = sRFC
        rowCC_Add.Item("IdCtaAsoc") = IdCtaAsoc
        rowCC_Add.Item("Naturaleza_Manejo") = rowCC("Naturaleza_Manejo")
        rowCC_Add.Item("BancoClave") = "-"
        rowCC_Add.Item("DatosAdd1") = "-"
        rowCC_Add.Item("IVA_Porc") = 0.16
        rowCC_Add.Item("IVA_NoDeducible") = 0
        rowCC_Add.Item("IVA_Retencion") = 0
        rowCC_Add.Item("IdTipoProv") = "-"
        rowCC_Add.Item("IdTipoOp") = "-"
        rowCC_Add.Item("IdFiscal") = "-"
        rowCC_Add.Item("Pais_IVA") = "-"
        rowCC_Add.Item("NivelTipoCuenta") = -1
        rowCC_Add.Item("NivelSistema") = -1
        rowCC_Add.Item("ISR_Integra") = -1
        rowCC_Add.Item("IdTemp1") = 0
        rowCC_Add.Item("IdTemp2") = 0
        rowCC_Add.Item("IdTemp3") = 0
        rowCC_Add.Item("CoPropiedad") = 0
        rowCC_Add.Item("FactorAplicacion") = 1
        rowCC_Add.Item("EsCombustible") = boComustible
        rowCC_Add.Item("F_Mod") = Now()
        rowCC_Add.Item("VerCodAgrup") = iVerCodAgrup
        rowCC_Add.EndEdit()
        dsCC1.Tables("Catalogo_Cuentas").Rows.Add(rowCC_Add)
        adCC.Update(dsCC1, "Catalogo_Cuentas")
        ' The new IdCta is taken only if the row holds a numeric IdCta after Update.
        If rowCC_Add.Item("IdCta") IsNot Nothing AndAlso IsNumeric(rowCC_Add.Item("IdCta")) = True Then
            IdCtaAct = rowCC_Add.Item("IdCta")
        End If
        dsCC1.AcceptChanges()
        ' The table is refilled from the database after accepting changes, so dsCC1 reflects the
        ' stored catalog for the search below.
        adCC.Fill(dsCC1, "Catalogo_Cuentas")
        'Actualizar los niveles en la cuenta
        pfrEM_Config_Guardar("CC_Niveles", "Act")
        If IdCtaAct = 0 Then
            ' If the id is still unknown, the account is found again as the child of rowCC with
            ' the same RFC. When several children share that RFC, FirstOrDefault returns the first
            ' one.
            rowCC_Add = dsCC1.Tables("Catalogo_Cuentas").Select("IdSubCtaDe = " & rowCC("IdCta") & " And RFC = '" & sRFC & "'").FirstOrDefault
            If rowCC_Add IsNot Nothing Then
                IdCtaAct = rowCC_Add("IdCta")
            End If
        End If
        If IdCtaAct = 0 Then
            MsgBox("No ha sido posible localizar la cuenta relacionada",
                   MsgBoxStyle.Critical,
                   "Importar archivos CFDIs a las Pólizas")
        End If
    End Sub

    ''' <summary>
    ''' Renumbers Catalogo_Cuentas to follow each account's SAT grouping code, and carries the new
    ''' prefix down to subaccounts that have no code of their own. The result is True on success and
    ''' False if an error escapes the inner handlers. Failures on a single account or subaccount are
    ''' shown to the user and skipped.
    ''' </summary>
    Public Function pfrCC_CambiarNumCta_aSAT() As Boolean
        Dim sMsg As String
        Dim sSQL As String
        Dim cmdCC As OleDbCommand
        Dim adCC As OleDbDataAdapter
        Dim dsCC As DataSet
        Dim adCC_Aux As OleDbDataAdapter
        Dim dsCC_Aux As DataSet
        Dim iCic As Integer
        Dim rowCC As DataRow
        Dim rowCC_Aux As DataRow
        Dim sCodAgrup As String
        Dim sOldNumCta As String
        Dim builderCC As OleDbCommandBuilder
        Dim builderCC_Aux As OleDbCommandBuilder
        Dim NuevoNumCta As String

        sMsg = "Error al verificar datos del Catalogo de Cuentas"

        Try
            ' Empty, blank, "-" and null codes are first set to "0". From then on, "0" alone marks
            ' an account without a grouping code.
            sSQL = "UPDATE Catalogo_Cuentas SET CodAgrup = '0' " &
                   "WHERE (IsNull(CodAgrup) OR CodAgrup = '-' OR CodAgrup = '' OR CodAgrup = ' ')"
            cmdCC = New OleDbCommand(sSQL, cnnEMA)
            cmdCC.ExecuteNonQuery()
            adCC = New OleDbDataAdapter(sSQL, cnnEMA)
            dsCC = New DataSet
            adCC_Aux = New OleDbDataAdapter
            dsCC_Aux = New DataSet
            iCic = 0
            ' iCic is set to -1 on the first pass, so the While body runs exactly once.
            While iCic = 0
                sSQL = "Select Catalogo_Cuentas.* FROM Catalogo_Cuentas WHERE (CodAgrup <> '0') " &
                       "ORDER BY Catalogo_Cuentas.NumCta"
                adCC = New OleDbDataAdapter(sSQL, cnnEMA)
                adCC.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dsCC = New DataSet
                adCC.Fill(dsCC, "Catalogo_Cuentas")
                iCic -= 1
                For Each rowCC In dsCC.Tables("Catalogo_Cuentas").Rows
                    sCodAgrup = ""
                    sOldNumCta = rowCC("NumCta")
                    If Not IsDBNull(rowCC("CodAgrup")) Then
                        sCodAgrup = rowCC("CodAgrup")
                    End If
                    ' Codes are expanded to the NumCta pattern. A three-character code "101"
                    ' becomes "101-00-000". For a longer code such as "102.01", characters 1-3 and
                    ' 5-6 are kept, giving "102-01-000".
                    If sCodAgrup.Length = 3 Then
                        sCodAgrup &= "-00-000"
                    ElseIf sCodAgrup.Length > 3 Then
                        sCodAgrup = Mid(sCodAgrup, 1, 3) & "-" & Mid(sCodAgrup, 5, 2) & "-000"
                    End If
                    If sCodAgrup <> "" And sCodAgrup <> "0" And rowCC("NumCta") <> sCodAgrup Then
                        builderCC = New OleDbCommandBuilder(adCC)
                        Try
                            rowCC.BeginEdit()
                            rowCC("NumCta") = sCodAgrup
                            rowCC("F_Mod") = Today
                            rowCC.EndEdit()
                            adCC.Update(dsCC, "Catalogo_Cuentas")
                            dsCC.AcceptChanges()
                        Catch ex As Exception
                            sCodAgrup = ""
                            sMsg = "Error al verificar datos del Catalogo de Cuentas, NumCta: " & rowCC("NumCta")
                            MsgBox(sMsg & vbNewLine & ex.Message,
                                   MsgBoxStyle.Critical + MsgBoxStyle.OkOnly,
                                   "Catálogo de Cuentas")
                            ' On a failed update the edit is rolled back and this account's
                            ' children are skipped.
                            rowCC.RejectChanges()
                            Continue For
                        End Try
                        ' Each direct child's SubCtaDe is set to the parent's new number, so the
                        ' text reference matches NumCta again.
                        sSQL = "UPDATE Catalogo_Cuentas SET SubCtaDe = ? " &
                               "WHERE (IdSubCtaDe = ?)"
                        cmdCC = New OleDbCommand(sSQL, cnnEMA)
                        cmdCC.Parameters.AddWithValue("SubCtaDe", sCodAgrup)
                        cmdCC.Parameters.AddWithValue("IdSubCtaDe", rowCC("IdCta"))
                        cmdCC.ExecuteNonQuery()
                        If sCodAgrup <> "" Then
                            sSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas WHERE (IdSubCtaDe = ? AND CodAgrup = '0') " &
                                   "ORDER BY Catalogo_Cuentas.NumCta"
                            adCC_Aux = New OleDbDataAdapter(sSQL, cnnEMA)
                            adCC_Aux.SelectCommand.Parameters.AddWithValue("IdSubCtaDe", rowCC("IdCta"))
                            adCC_Aux.MissingSchemaAction = MissingSchemaAction.AddWithKey
                            dsCC_Aux = New DataSet
                            adCC_Aux.Fill(dsCC_Aux, "Catalogo_Cuentas")
                            NuevoNumCta = sCodAgrup
                            For Each rowCC_Aux In dsCC_Aux.Tables("Catalogo_Cuentas").Rows
                                NuevoNumCta = sCodAgrup
                                Try
                                    ' A subaccount without a code is renumbered only if its old
                                    ' number shares the first six characters with the parent's old
                                    ' number. It keeps the rest of its own number. For example,
                                    ' parent "110-01-000" becoming "102-01-000" turns child
                                    ' "110-01-005" into "102-01-005".
                                    If rowCC_Aux("CodAgrup") = "0" And Mid(sOldNumCta, 1, 6) = Mid(rowCC_Aux("NumCta"), 1, 6) Then
                                        NuevoNumCta = Mid(sCodAgrup, 1, 6) & Mid(rowCC_Aux("NumCta"), 7)
                                        builderCC_Aux = New OleDbCommandBuilder(adCC_Aux)
                                        rowCC_Aux.BeginEdit()
                                        rowCC_Aux("NumCta") = NuevoNumCta
                                        rowCC_Aux("F_Mod") = Today
                                        rowCC_Aux.EndEdit()
                                        adCC_Aux.Update(dsCC_Aux, "Catalogo_Cuentas")
                                        dsCC_Aux.AcceptChanges()
                                        ' The subaccount's own children get the new number in
                                        ' SubCtaDe. They are not renumbered themselves.
                                        sSQL = "UPDATE Catalogo_Cuentas SET SubCtaDe = ? " &
                                               "WHERE (IdSubCtaDe = ?)"
                                        cmdCC = New OleDbCommand(sSQL, cnnEMA)
                                        cmdCC.Parameters.AddWithValue("SubCtaDe", NuevoNumCta)
                                        cmdCC.Parameters.AddWithValue("IdSubCtaDe", rowCC_Aux("IdCta"))
                                        cmdCC.ExecuteNonQuery()
                                    End If
                                Catch ex As Exception
                                    sMsg = "Error al verificar datos del Catalogo de Cuentas, SubCuenta NumCta: " & rowCC_Aux("NumCta")
                                    MsgBox(sMsg & vbNewLine & ex.Message,
                                           MsgBoxStyle.Critical + MsgBoxStyle.OkOnly,
                                           "Catálogo de Cuentas")
                                    rowCC_Aux.RejectChanges()
                                End Try
                            Next
                            adCC_Aux.Dispose()
                            dsCC_Aux.Dispose()
                        End If

                    End If
                Next
                adCC.Dispose()
                dsCC.Dispose()
            End While
            adCC = Nothing
            dsCC = Nothing
            pfrCC_CambiarNumCta_aSAT = True

        Catch ex As Exception
            MsgBox(sMsg & vbNewLine & ex.Message,
                   MsgBoxStyle.Critical + MsgBoxStyle.OkOnly,
                   "Catálogo de Cuentas")
            pfrCC_CambiarNumCta_aSAT = False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Loads the active rows of Inversiones, ordered by Concepto, into the caller's adINV and
    ''' dsINV, which are both ByRef. The primary key is included so the caller can build update
    ''' commands on the same adapter. The result is False on success and True after an error has
    ''' been shown.
    ''' </summary>
    Public Function pfrINV_DataSet(ByRef adINV As OleDbDataAdapter, ByRef dsINV As DataSet) As Boolean
        Dim sMsg As String
        Dim sSQL As String

        On Error GoTo ErrUbic

        sMsg = "Error al verificar datos del Catalogo de Bancos del SAT"

        sSQL = "Select Inversiones.* FROM Inversiones WHERE (Inversiones.Activo = -1) ORDER BY Inversiones.Concepto"
        adINV = New OleDbDataAdapter(sSQL, cnnEMA)
        adINV.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsINV = New DataSet
        adINV.Fill(dsINV, "Inversiones")
        pfrINV_DataSet = False

CloseErr:
        Exit Function

ErrUbic:
        If Err.Number <> 0 Then
            sMsg &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Datos del Catalogo de Bancos del SAT")
        pfrINV_DataSet = True
        Resume CloseErr
    End Function

End Module
